' Mediates between a career or study-plan change screen and CambioCarreraPlanFacade, reacting to
' view events wired in the constructor. A search resets state, loads the student, then loads any
' stored change request. A stored request opens in finalization mode; otherwise the user picks
' cycle, career, plan and professor, then loads the subjects for editing. The fields _alumno,
' _solicitudCambio, _cicloEscolar, _lMateriasOpciones and _orden are shared by every handler and
' replaced on each search. Most handlers send failures to ManageError, which shows the error and
' resets the whole screen.
Imports Calcular_Ciclo_Periodo
Imports Cambios_Carreras.enumeradores

Public Class SolicitudCambioPresenter
    Implements ISolicitudCambioPresenter
    Private ReadOnly _view As ICambioCarreraPlanView

    Private ReadOnly _cambioCarreraPlanFacade As CambioCarreraPlanFacade
    Private ReadOnly _connectionString As String
    Private ReadOnly _facultad As String
    Private ReadOnly _usuarioModifica As UsuarioModifica
    ''' <summary>
    ''' Fixed at construction; it decides the request type when the loaded request carries none and
    ''' is passed to every request lookup and reset.
    ''' </summary>
    Private ReadOnly _tipoCambio As enumeradores.TIPO_CAMBIO

    ''' <summary>
    ''' Mutable screen state, shared by every event handler below and rebuilt by InicializeBusqueda
    ''' on each search.
    ''' </summary>
    Private _alumno As Alumno
    Private _solicitudCambio As SolicitudCambio
    Private _cicloEscolar As CicloEscolar
    ''' <summary>
    ''' Filled together with the request's subject list by LoadMateriasSolicitud; GetOpcionesPorFila
    ''' and ChangeMateriaRevalidacion both depend on it being loaded first.
    ''' </summary>
    Private _lMateriasOpciones As List(Of MateriaNuevoPlan)
    ''' <summary>
    ''' Holds the current sort column and filter for the subject grid; recreated on every search, so
    ''' sorting and filtering start over.
    ''' </summary>
    Private _orden As Orden

    ''' <summary>
    ''' The request and cycle must exist before UpdateTitulo runs, because it reads
    ''' _solicitudCambio.TipoCambio. Event subscriptions come last, so no handler fires against
    ''' half-built state.
    ''' </summary>
    Sub New(view As ICambioCarreraPlanView, connectionString As String, facultad As String, usuario As String, grupo As String, ByVal carreraCoordinador As String, tipoCambio As enumeradores.TIPO_CAMBIO)
        _view = view
        _cambioCarreraPlanFacade = New CambioCarreraPlanFacade(connectionString)
        _connectionString = connectionString
        _facultad = facultad
        _usuarioModifica = New UsuarioModifica(usuario, grupo, carreraCoordinador)
        _tipoCambio = tipoCambio

        _solicitudCambio = New SolicitudCambio()
        _cicloEscolar = New CicloEscolar()
        UpdateTitulo()

        AddHandler _view.SearchAlumno, AddressOf SearchAlumno
        AddHandler _view.LoadNuevaSolicitud, AddressOf LoadNuevaSolicitud

        AddHandler _view.ChangeSeleccionCicloEscolar, AddressOf ChangeSeleccionCicloEscolar
        AddHandler _view.ChangeSeleccionProfesor, AddressOf ChangeSeleccionProfesor
        AddHandler _view.ChangeSeleccionCarrera, AddressOf ChangeSeleccionCarrera
        AddHandler _view.ChangeSeleccionPlan, AddressOf ChangeSeleccionPlan

        AddHandler _view.OrderByColumna, AddressOf OrderByColumna
        AddHandler _view.FilterMaterias, AddressOf FilterMaterias
        AddHandler _view.ToggleSolicitudesMaterias, AddressOf ToggleSolicitudesMaterias
        AddHandler _view.ProcessCambio, AddressOf ProcessCambio
        AddHandler _view.GenerateReporte, AddressOf GenerateReporte
        AddHandler _view.HandleCeldaCambiada, AddressOf HandleCeldaCambiada
    End Sub

    ''' <summary>
    ''' The order matters: state is reset, the student is loaded, and only then is the request
    ''' looked up with that student. A False primeraBusqueda (used after saving or deleting) keeps
    ''' the chosen cycle and suppresses the lookup's informational message.
    ''' </summary>
    Public Sub SearchAlumno(claveUnica As String, primeraBusqueda As Boolean) Implements ISolicitudCambioPresenter.SearchAlumno
        Try
            InicializeBusqueda(primeraBusqueda)
            LoadAlumno(claveUnica)
            SearchSolicitudCambio(primeraBusqueda)
        Catch ex As Exception
            ManageError(ex)
        End Try
    End Sub

#Region "Búsqueda"

    ''' <summary>
    ''' The school cycle survives re-searches so the user's choice stays in place. Cycle selection
    ''' is disabled here and re-enabled once the career combobox loads.
    ''' </summary>
    Private Sub InicializeBusqueda(primeraBusqueda As Boolean)
        _alumno = New Alumno()
        If primeraBusqueda Then _cicloEscolar = New CicloEscolar()
        _orden = New Orden()

        _solicitudCambio.Reset(_tipoCambio)

        _view.RestoreInformacionAlumno()
        _view.EnableSeleccionCiclosEscolares(False)
        _view.RestoreComboboxes()
        _view.RestoreDataGrid()
    End Sub
    Private Sub LoadAlumno(claveUnica As String)
        Dim oAlumnoResponse As AlumnoResponse = _cambioCarreraPlanFacade.GetInfoAlumno(claveUnica)
        If Not oAlumnoResponse.Estado Then
            _view.ShowMensaje(oAlumnoResponse.Mensaje)
        Else
            _alumno = oAlumnoResponse.Alumno
            _view.ShowInformacionAlumno(_alumno)
        End If
    End Sub
    ''' <summary>
    ''' The enum is tested as a Boolean, so a zero TipoCambio on the request counts as unset and the
    ''' presenter's own _tipoCambio picks the title instead.
    ''' </summary>
    Private Sub UpdateTitulo()
        Dim tipoCambioTitulo As enumeradores.TIPO_CAMBIO
        If _solicitudCambio.TipoCambio Then tipoCambioTitulo = _solicitudCambio.TipoCambio Else tipoCambioTitulo = _tipoCambio
        Dim titulo As String = If(tipoCambioTitulo = enumeradores.TIPO_CAMBIO.plan, "PLAN DE ESTUDIOS", "CARRERA")

        _view.UpdateTitulo($"CAMBIO DE {titulo}")
    End Sub
    ''' <summary>
    ''' On success the stored request replaces the current one, and its Guardado flag chooses the
    ''' screen: a saved request opens in finalization mode and an unsaved one opens in request
    ''' editing.
    ''' </summary>
    Private Sub SearchSolicitudCambio(primeraBusqueda As Boolean)
        Dim oSolicitudCambioResponse As SolicitudCambioResponse = _cambioCarreraPlanFacade.GetSolicitudCambio(_alumno, _tipoCambio)
        If Not oSolicitudCambioResponse.Estado Then
            _view.ShowMensaje(oSolicitudCambioResponse.Mensaje)
        Else
            _solicitudCambio = oSolicitudCambioResponse.SolicitudCambio
            UpdateTitulo()
            ' Shown only on the first search, so the message is not repeated after a save or
            ' delete triggers another search.
            If primeraBusqueda AndAlso oSolicitudCambioResponse.HayMensaje Then _view.ShowMensaje(oSolicitudCambioResponse.Mensaje)
            If _solicitudCambio.Guardado Then
                LoadPantallaSolicitudPendiente()
            Else
                LoadPantallaNuevaSolicitud()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Subjects must load before ConfigureDataGridMaterias, which builds the revalidation options
    ''' from _lMateriasOpciones and the request's subject list.
    ''' </summary>
    Private Sub LoadPantallaSolicitudPendiente()
        LoadComboboxes(True)
        LoadMateriasSolicitud(True)

        ChangeModoPantalla(enumeradores.PANTALLA.finalizacion)
        ConfigureDataGridMaterias()
    End Sub
    Private Sub LoadPantallaNuevaSolicitud()
        LoadComboboxes(False)

        ChangeModoPantalla(enumeradores.PANTALLA.edicionSolicitud)
    End Sub

#End Region

#Region "Cargar Nueva Solicitud"
    ''' <summary>
    ''' Each step shows its own message and returns False on failure, which stops the chain before
    ''' the subjects are loaded.
    ''' </summary>
    Private Sub LoadNuevaSolicitud() Implements ISolicitudCambioPresenter.LoadNuevaSolicitud
        Try
            'Cargar ciclo escolar y obtener informacion del plan de estudios
            If Not LoadDatosNuevaSolicitud() Then Return

            'Revisar actividad del alumno
            If Not ValidateActividadAlumno() Then Return

            LoadMateriasSolicitud(False)
            ChangeModoPantalla(enumeradores.PANTALLA.edicionMaterias)
            ConfigureDataGridMaterias()
        Catch ex As Exception
            ManageError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Declared without a return type, so the Boolean comes back as Object and the caller's If
    ''' converts it. The cycle is replaced only when the facade reports success, but any message is
    ''' shown either way.
    ''' </summary>
    Private Function LoadSeleccionCiclo()
        Dim oCicloEscolarResponse As CicloEscolarResponse = _cambioCarreraPlanFacade.GetSeleccionCiclo(_cicloEscolar)
        If oCicloEscolarResponse.HayMensaje Then _view.ShowMensaje(oCicloEscolarResponse.Mensaje)
        If oCicloEscolarResponse.Estado Then _cicloEscolar = oCicloEscolarResponse.CicloEscolar

        Return oCicloEscolarResponse.Estado
    End Function
    ''' <summary>
    ''' A failed call leaves the current _solicitudCambio untouched, so the career, plan and
    ''' professor choices already made are kept.
    ''' </summary>
    Private Function LoadDatosNuevaSolicitud() As Boolean
        Dim oSolicitudCambioResponse As SolicitudCambioResponse = _cambioCarreraPlanFacade.GetDatosNuevaSolicitud(_solicitudCambio, _cicloEscolar)
        If oSolicitudCambioResponse.HayMensaje Then _view.ShowMensaje(oSolicitudCambioResponse.Mensaje)
        If oSolicitudCambioResponse.Estado Then
            _solicitudCambio = oSolicitudCambioResponse.SolicitudCambio
        End If

        Return oSolicitudCambioResponse.Estado
    End Function
    ''' <summary>
    ''' The cycle is confirmed first because the activity check takes it as an argument. The same
    ''' gate runs before loading subjects, saving or deleting, applying the change and printing.
    ''' </summary>
    Private Function ValidateActividadAlumno()
        If Not LoadSeleccionCiclo() Then Return False

        Dim oResponse As Response = _cambioCarreraPlanFacade.ValidateActividad(_alumno.ClaveUnica, _cicloEscolar)
        If oResponse.Estado Then
            Return True
        Else
            _view.ShowMensaje(oResponse.Mensaje)
            Return False
        End If
    End Function

#End Region

#Region "Datos del Cambio"
    ''' <summary>
    ''' Throws on failure instead of showing a message, so the caller's Try block routes the problem
    ''' to ManageError, which resets the screen.
    ''' </summary>
    Public Sub LoadMateriasSolicitud(registroPendiente As Boolean)
        Dim oMateriasResponse As InfoMateriasResponse = _cambioCarreraPlanFacade.GetInfoMaterias(_alumno, _solicitudCambio.InformacionPlan.Carrera.Clave, _solicitudCambio.InformacionPlan.Plan, registroPendiente)
        If Not oMateriasResponse.Estado Then Throw New Exception(oMateriasResponse.Mensaje.Texto)

        _solicitudCambio.LSolicitudesMaterias = oMateriasResponse.LSolicitudesMaterias
        _lMateriasOpciones = oMateriasResponse.LMateriasOpciones
    End Sub

    ''' <summary>
    ''' Example: a new career change loads only the cycle and career lists; the professor and plan
    ''' lists wait until ChangeSeleccionCarrera loads them for the chosen career. A plan change, or
    ''' a pending career change, loads all four lists.
    ''' </summary>
    Private Sub LoadComboboxes(esSolicitudPendiente As Boolean)
        Dim puedeCambiarPlan As Boolean = (esSolicitudPendiente AndAlso
                                           _solicitudCambio.TipoCambio = enumeradores.TIPO_CAMBIO.carrera) OrElse
                                           _solicitudCambio.TipoCambio = enumeradores.TIPO_CAMBIO.plan

        CargarComboboxCiclosEscolares(esSolicitudPendiente)
        CargarComboboxCarreras(esSolicitudPendiente)

        If puedeCambiarPlan Then
            CargarComboboxProfesores(esSolicitudPendiente)
            CargarComboboxPlanes(esSolicitudPendiente)
        End If
    End Sub
    ''' <summary>
    ''' Options are fetched for the student's period type, and the current _cicloEscolar is the one
    ''' preselected.
    ''' </summary>
    Private Sub CargarComboboxCiclosEscolares(esSolicitudPendiente As Boolean)
        Dim oOpcionesResponse As OpcionesResponse(Of CicloEscolar) = _cambioCarreraPlanFacade.GetListCiclosEscolares(_alumno.InformacionPlan.TipoPeriodo)
        If oOpcionesResponse.HayMensaje Then _view.ShowMensaje(oOpcionesResponse.Mensaje)
        If Not oOpcionesResponse.Estado Then Return

        _view.LoadCiclosEscolares(oOpcionesResponse.LOpciones, _cicloEscolar)
    End Sub
    ''' <summary>
    ''' Pending requests and plan changes preselect the request's career; a new career change starts
    ''' with "" so nothing is chosen. This is also where cycle selection is re-enabled after
    ''' InicializeBusqueda disabled it.
    ''' </summary>
    Private Sub CargarComboboxCarreras(esSolicitudPendiente As Boolean)
        Dim oOpcionesResponse As OpcionesResponse(Of Carrera) = _cambioCarreraPlanFacade.GetListCarreras(_alumno.InformacionPlan.Carrera.Clave, _usuarioModifica, _solicitudCambio.TipoCambio)
        If oOpcionesResponse.HayMensaje Then _view.ShowMensaje(oOpcionesResponse.Mensaje)
        If Not oOpcionesResponse.Estado Then Return

        If esSolicitudPendiente OrElse _solicitudCambio.TipoCambio = enumeradores.TIPO_CAMBIO.plan Then
            _view.LoadCarreras(oOpcionesResponse.LOpciones, _solicitudCambio.InformacionPlan.Carrera.Clave)
        Else
            _view.LoadCarreras(oOpcionesResponse.LOpciones, "")
        End If

        _view.EnableSeleccionCiclosEscolares(True)
    End Sub
    ''' <summary>
    ''' A Nothing career key becomes an empty string before the facade call. New requests pass -1 in
    ''' place of the saved RpeAutoriza.
    ''' </summary>
    Private Sub CargarComboboxProfesores(esSolicitudPendiente As Boolean)
        Dim claveCarrera As String = If(_solicitudCambio.InformacionPlan.Carrera.Clave, String.Empty)
        Dim oOpcionesResponse As OpcionesResponse(Of ProfesorAutoriza) = _cambioCarreraPlanFacade.GetListProfesoresAutorizan(_usuarioModifica, claveCarrera)
        If oOpcionesResponse.HayMensaje Then _view.ShowMensaje(oOpcionesResponse.Mensaje)
        If Not oOpcionesResponse.Estado Then Return

        If esSolicitudPendiente Then
            _view.LoadProfesoresAutorizan(oOpcionesResponse.LOpciones, _solicitudCambio.RpeAutoriza)
        Else
            _view.LoadProfesoresAutorizan(oOpcionesResponse.LOpciones, -1)
        End If
    End Sub
    ''' <summary>
    ''' The plan list depends on the target career, the change type and the student's current plan.
    ''' New requests pass -1 in place of the request's plan.
    ''' </summary>
    Private Sub CargarComboboxPlanes(esSolicitudPendiente As Boolean)
        Dim claveCarrera As String = If(_solicitudCambio.InformacionPlan.Carrera.Clave, String.Empty)
        Dim oOpcionesResponse As OpcionesResponse(Of Short) = _cambioCarreraPlanFacade.GetListPlanesEstudios(claveCarrera, _solicitudCambio.TipoCambio, _alumno.InformacionPlan.Plan)
        If oOpcionesResponse.HayMensaje Then _view.ShowMensaje(oOpcionesResponse.Mensaje)
        If Not oOpcionesResponse.Estado Then Return

        If esSolicitudPendiente Then
            _view.LoadPlanesEstudios(oOpcionesResponse.LOpciones, _solicitudCambio.InformacionPlan.Plan)
        Else
            _view.LoadPlanesEstudios(oOpcionesResponse.LOpciones, -1)
        End If
    End Sub

#End Region

#Region "Modo de Pantalla"
    ''' <summary>
    ''' Each mode helper receives True only for its own screen, so calling all three turns the other
    ''' two off. The requests button is enabled in subject editing and finalization, but not in
    ''' request editing.
    ''' </summary>
    Private Sub ChangeModoPantalla(pantalla As enumeradores.PANTALLA)
        ModoPantallaEdicionSolicitud(pantalla = enumeradores.PANTALLA.edicionSolicitud)
        ModoPantallaEdicionMaterias(pantalla = enumeradores.PANTALLA.edicionMaterias)
        ModoPantallaFinalizacion(pantalla = enumeradores.PANTALLA.finalizacion)
        _view.EnableSeleccionCiclosEscolares(True)

        ChangeBotonSolicitudes(
            {enumeradores.PANTALLA.edicionMaterias, enumeradores.PANTALLA.finalizacion}.Contains(pantalla))
    End Sub
    ''' <summary>
    ''' The null-conditional ?. keeps a request with no career from throwing; in that case the
    ''' professor and plan lists stay disabled.
    ''' </summary>
    Private Sub ModoPantallaEdicionSolicitud(activo As Boolean)
        _view.EnableSeleccionCarreras(activo AndAlso _solicitudCambio.TipoCambio = enumeradores.TIPO_CAMBIO.carrera)
        _view.EnableSeleccionProfesores(activo AndAlso
                                        Not String.IsNullOrEmpty(_solicitudCambio.InformacionPlan.Carrera?.Clave))
        _view.EnableSeleccionPlanes(activo AndAlso Not String.IsNullOrEmpty(_solicitudCambio.InformacionPlan.Carrera?.Clave))
        _view.EnableBotonCargarMaterias(activo)
    End Sub
    ''' <summary>
    ''' Entering subject editing applies the todas filter, which also refreshes the grid and colours
    ''' the filter buttons. Leaving it resets both buttons to black.
    ''' </summary>
    Private Sub ModoPantallaEdicionMaterias(activo As Boolean)
        _view.EnableFiltros(activo)
        _view.EnableDataGrid(activo)

        If activo Then
            FilterMaterias(enumeradores.FILTRO.todas)
        Else
            _view.ChangeBotonesFiltro(Color.Black, Color.Black)
        End If

    End Sub
    ''' <summary>
    ''' Coordinators never get the apply button, whatever the mode.
    ''' </summary>
    Private Sub ModoPantallaFinalizacion(activo As Boolean)
        _view.EnableBotonAplicarCambio(If(_usuarioModifica.EsCoordinador, False, activo))
        _view.EnableBotonImprimir(activo)
    End Sub
    ''' <summary>
    ''' Guardado picks the button's mode (delete for a saved request, save otherwise), independent
    ''' of whether the button is enabled.
    ''' </summary>
    Private Sub ChangeBotonSolicitudes(activo As Boolean)
        _view.ChangeModoBotonSolicitudes(_solicitudCambio.Guardado)
        _view.EnableBotonSolicitud(activo)
    End Sub

#End Region

#Region "index changed"
    ''' <summary>
    ''' A rejected cycle is cleared to an empty CicloEscolar, so later activity checks never use the
    ''' rejected choice.
    ''' </summary>
    Private Sub ChangeSeleccionCicloEscolar(opcion As OpcionCbx(Of CicloEscolar)) Implements ISolicitudCambioPresenter.ChangeSeleccionCicloEscolar
        Try
            Dim oResponse As Response = _cambioCarreraPlanFacade.ValidateSeleccionCicloEscolar(opcion)
            If oResponse.HayMensaje Then _view.ShowMensaje(oResponse.Mensaje)
            If Not oResponse.Estado Then
                _view.RestoreSeleccionCicloEscolar()
                _cicloEscolar = New CicloEscolar()
            Else
                _cicloEscolar = opcion.Item
            End If
        Catch ex As Exception
            ManageError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' An accepted career reloads the plan and professor lists for that career with nothing
    ''' preselected. A rejected one resets the request's career and disables plan selection.
    ''' </summary>
    Private Sub ChangeSeleccionCarrera(opcion As OpcionCbx(Of Carrera)) Implements ISolicitudCambioPresenter.ChangeSeleccionCarrera
        Try
            Dim oResponse As Response = _cambioCarreraPlanFacade.ValidateSeleccionCarrera(opcion, _usuarioModifica)
            If oResponse.HayMensaje Then _view.ShowMensaje(oResponse.Mensaje)
            If Not oResponse.Estado Then
                _view.RestoreSeleccionCarreras()
                _view.EnableSeleccionPlanes(False)

                _solicitudCambio.InformacionPlan.ResetCarrera()
            Else
                _solicitudCambio.InformacionPlan.Carrera = opcion.Item

                CargarComboboxPlanes(False)
                CargarComboboxProfesores(False)
                _view.EnableSeleccionPlanes(True)
                _view.EnableSeleccionProfesores(True)
            End If
        Catch ex As Exception
            ManageError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' A rejected plan restores the combobox and clears the request's plan; an accepted one stores
    ''' the chosen Short.
    ''' </summary>
    Private Sub ChangeSeleccionPlan(opcion As OpcionCbx(Of Short)) Implements ISolicitudCambioPresenter.ChangeSeleccionPlan
        Try
            Dim oResponse As Response = _cambioCarreraPlanFacade.ValidateSeleccionPlan(opcion)
            If oResponse.HayMensaje Then _view.ShowMensaje(oResponse.Mensaje)
            If Not oResponse.Estado Then
                _view.RestoreSeleccionPlanEstudios()

                _solicitudCambio.InformacionPlan.ResetPlan()
            Else
                _solicitudCambio.InformacionPlan.Plan = opcion.Item
            End If

        Catch ex As Exception
            ManageError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The professor is validated against the request's current career; only the Rpe of the chosen
    ''' professor is kept on the request.
    ''' </summary>
    Private Sub ChangeSeleccionProfesor(opcion As OpcionCbx(Of ProfesorAutoriza)) Implements ISolicitudCambioPresenter.ChangeSeleccionProfesor
        Try
            Dim oResponse As Response = _cambioCarreraPlanFacade.ValidateSeleccionProfesor(opcion, _solicitudCambio.InformacionPlan.Carrera)
            If oResponse.HayMensaje Then _view.ShowMensaje(oResponse.Mensaje)
            If Not oResponse.Estado Then
                _view.RestoreSeleccionProfesores()
                _solicitudCambio.ResetRpeAutoriza()
            Else
                _solicitudCambio.RpeAutoriza = opcion.Item.Rpe
            End If
        Catch ex As Exception
            ManageError(ex)
        End Try
    End Sub

#End Region

#Region "Filtro de Materias"

    ''' <summary>
    ''' The revalidation and selection columns hold editable cells, so clicking their headers does
    ''' not sort. Revalidation options are reloaded after every grid rebuild, here and in
    ''' FilterMaterias.
    ''' </summary>
    Private Sub OrderByColumna(columna As enumeradores.ColumnasDGV)
        Try
            If {ColumnasDGV.MateriaRevalidacion, ColumnasDGV.Seleccionada}.Contains(columna) Then Return

            _orden.ColumnaSeleccionada = columna

            _view.UpdateDataGrid(_solicitudCambio.GetListadoSolicitudesFiltrado(_orden))

            LoadOpcionesPorFila()
            _view.SetIconoColumna(_orden)
        Catch ex As Exception
            ManageError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Only the active filter's button turns red: todas gives (Red, Black), aprobadas gives (Black,
    ''' Red), and any other filter leaves both black.
    ''' </summary>
    Private Sub FilterMaterias(filtro As enumeradores.FILTRO) Implements ISolicitudCambioPresenter.FilterMaterias
        Try
            _orden.Filtro = filtro

            _view.UpdateDataGrid(_solicitudCambio.GetListadoSolicitudesFiltrado(_orden))

            LoadOpcionesPorFila()
            _view.SetIconoColumna(_orden)

            _view.ChangeBotonesFiltro(If(_orden.Filtro = enumeradores.FILTRO.todas, Color.Red, Color.Black),
                                      If(_orden.Filtro = enumeradores.FILTRO.aprobadas, Color.Red, Color.Black))
        Catch ex As Exception
            ManageError(ex)
        End Try

    End Sub

#End Region

#Region "Materias"

    ''' <summary>
    ''' Options are fetched before the grid is touched, so a Nothing dictionary stops here without
    ''' configuring the grid. The view receives a new list built by ToList, not the request's own
    ''' collection.
    ''' </summary>
    Sub ConfigureDataGridMaterias()
        Dim dictMateriasOpciones As Dictionary(Of Integer, List(Of MateriaNuevoPlan)) = GetOpcionesPorFila()

        If dictMateriasOpciones Is Nothing Then Return


        Dim listSolicitudesMaterias As List(Of SolicitudMateria) = _solicitudCambio.LSolicitudesMaterias.ToList
        _view.ConfigureDataGridMaterias(listSolicitudesMaterias)
        _view.LoadOpcionesRevalidacion(dictMateriasOpciones)
    End Sub

    Private Sub LoadOpcionesPorFila()
        Dim dictMateriasOpciones As Dictionary(Of Integer, List(Of MateriaNuevoPlan)) = GetOpcionesPorFila()
        If dictMateriasOpciones Is Nothing Then Return

        _view.LoadOpcionesRevalidacion(dictMateriasOpciones)
    End Sub
    ''' <summary>
    ''' Throws when the facade fails, leaving the caller's Try to handle it; a warning message on a
    ''' successful call is still shown.
    ''' </summary>
    Private Function GetOpcionesPorFila() As Dictionary(Of Integer, List(Of MateriaNuevoPlan))
        Dim oOpcionesPorMateriaResponse As OpcionesPorMateriaResponse = _cambioCarreraPlanFacade.GetDictOpcionesPorMateria(_solicitudCambio.LSolicitudesMaterias, _lMateriasOpciones)

        If Not oOpcionesPorMateriaResponse.Estado Then Throw New Exception(oOpcionesPorMateriaResponse.Mensaje.Texto)
        If oOpcionesPorMateriaResponse.HayMensaje Then _view.ShowMensaje(oOpcionesPorMateriaResponse.Mensaje)

        Return oOpcionesPorMateriaResponse.DictMateriasOpciones
    End Function

    Private Sub HandleCeldaCambiada(rowIndex As Integer, columnIndex As Integer, solicitudMateria As SolicitudMateria, claveMateriaSeleccionada As Integer, seleccionada As Boolean) Implements ISolicitudCambioPresenter.HandleCeldaCambiada
        ' Only the revalidation and selection columns are handled; edits elsewhere are ignored.
        Select Case columnIndex
            Case ColumnasDGV.MateriaRevalidacion
                Dim deberiaCargar As Boolean = ChangeMateriaRevalidacion(rowIndex, solicitudMateria, claveMateriaSeleccionada)
                ' An accepted revalidation change makes every row's options be fetched again.
                If deberiaCargar Then LoadOpcionesPorFila()

            Case ColumnasDGV.Seleccionada
                ChangeSolicitudMarcada(rowIndex, solicitudMateria.MateriaKardex, claveMateriaSeleccionada, seleccionada)
        End Select
    End Sub
    ''' <summary>
    ''' When the facade rejects the mark, the row's check box is cleared in the view so the screen
    ''' matches the request.
    ''' </summary>
    Private Sub ChangeSolicitudMarcada(rowIndex As Integer, materiaKardex As MateriaKardex, claveMateriaSeleccionada As Integer, seleccionada As Boolean)
        Try
            Dim oResponse As Response = _cambioCarreraPlanFacade.ChangeSolicitudMarcada(_solicitudCambio.LSolicitudesMaterias, materiaKardex, claveMateriaSeleccionada, seleccionada)
            If oResponse.HayMensaje Then _view.ShowMensaje(oResponse.Mensaje)
            If Not oResponse.Estado Then _view.SetSeleccionada(rowIndex, False)
        Catch ex As Exception
            ManageError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' On rejection the revalidation cell is set to -1, and the row is unmarked by passing the
    ''' failed Estado (False). If an exception reaches ManageError, the function falls through and
    ''' returns the default False, so no reload follows.
    ''' </summary>
    Private Function ChangeMateriaRevalidacion(rowIndex As Integer, solicitudMateria As SolicitudMateria, claveMateriaSeleccionada As Integer) As Boolean
        Try
            Dim oResponse As Response = _cambioCarreraPlanFacade.ChangeMateriaRevalidacion(_solicitudCambio.LSolicitudesMaterias, _lMateriasOpciones, solicitudMateria.MateriaKardex.Clave, solicitudMateria.ClaveMateriaSeleccionada)
            If oResponse.HayMensaje Then _view.ShowMensaje(oResponse.Mensaje)
            If Not oResponse.Estado Then
                _view.SetMateriaRevalidada(rowIndex, -1)
                ChangeSolicitudMarcada(rowIndex, solicitudMateria.MateriaKardex, claveMateriaSeleccionada, oResponse.Estado)
            End If

            Return oResponse.Estado
        Catch ex As Exception
            ManageError(ex)
        End Try
    End Function

    ''' <summary>
    ''' The same button saves an unsaved request and deletes a saved one. Unlike ManageError, the
    ''' catch here only shows the error and does not reset the screen.
    ''' </summary>
    Private Sub ToggleSolicitudesMaterias() Implements ISolicitudCambioPresenter.ToggleSolicitudesMaterias
        Try
            'Revisar actividad del alumno
            If Not ValidateActividadAlumno() Then Return

            Dim result As Boolean

            If _solicitudCambio.Guardado Then
                result = DeleteSolicitudesMaterias()
            Else
                result = SaveSolicitudesCambioPendientes()
            End If

            ' Guardado ends True only when it was False and the save returned True.
            _solicitudCambio.Guardado = Not _solicitudCambio.Guardado AndAlso result
            ' A successful save or delete searches the student again as a non-first search, which
            ' keeps the cycle and reopens the screen in the matching mode.
            If result Then SearchAlumno(_alumno.ClaveUnica, False)
        Catch ex As Exception
            _view.ShowMensaje(New Mensaje(ex.Message, "ERROR", MessageBoxIcon.Hand))
        End Try
    End Sub
    ''' <summary>
    ''' There are two confirmation points, one for an empty selection and one for invalid act
    ''' numbers on the marked subjects; any answer but Yes cancels before anything is saved.
    ''' </summary>
    Private Function SaveSolicitudesCambioPendientes() As Boolean
        If _solicitudCambio.LSolicitudesMateriasMarcadas.Count = 0 Then
            Dim result As DialogResult = _view.ShowMensajePregunta(
                    New Mensaje("No ha seleccionado ninguna materia para revalidar. " &
                                          "¿Desea continuar de todos modos?", "ADVERTENCIA", MessageBoxIcon.Question))

            If Not result = DialogResult.Yes Then Return False
        End If

        Dim resp As Response = _cambioCarreraPlanFacade.NumerosDeActaValidos(_solicitudCambio.LSolicitudesMateriasMarcadas.Select(Function(s) s.MateriaKardex).ToList)
        If Not resp.Estado Then
            Dim result As DialogResult = _view.ShowMensajePregunta(resp.Mensaje)

            If Not result = DialogResult.Yes Then Return False
        End If


        Dim oResponse As Response = _cambioCarreraPlanFacade.SaveSolicitudesCambioPendientes(_alumno.ClaveUnica, _usuarioModifica.Nombre, _solicitudCambio)
        If oResponse.HayMensaje Then _view.ShowMensaje(oResponse.Mensaje)

        Return oResponse.Estado
    End Function

    ''' <summary>
    ''' Deletion is keyed by the student's ClaveUnica and the request's change type, and only runs
    ''' after a Yes answer.
    ''' </summary>
    Private Function DeleteSolicitudesMaterias() As Boolean
        Dim result As DialogResult = _view.ShowMensajePregunta(
                New Mensaje($"¿Está seguro de que desea eliminar los datos del cambio de {_solicitudCambio.TipoCambio}?",
                            "ELIMINAR SOLICITUD", MessageBoxIcon.Question))

        If Not result = DialogResult.Yes Then Return False

        Dim oResponse As Response = _cambioCarreraPlanFacade.DeleteSolicitudesCambioPendientes(_alumno.ClaveUnica, _solicitudCambio.TipoCambio)
        If oResponse.HayMensaje Then _view.ShowMensaje(oResponse.Mensaje)

        Return oResponse.Estado
    End Function

#End Region

#Region "Aplicación del Cambio"
    ''' <summary>
    ''' The change is irreversible, so it runs only after the activity check and an explicit Yes.
    ''' The result message is always shown; success disables both the apply and request buttons so
    ''' the change cannot be sent twice.
    ''' </summary>
    Private Sub ProcessCambio() Implements ISolicitudCambioPresenter.ProcessCambio
        Try
            'Revisar actividad del alumno
            If Not ValidateActividadAlumno() Then Return

            Dim result As DialogResult = _view.ShowMensajePregunta(
                    New Mensaje($"Una vez realizado el cambio de {_solicitudCambio.TipoCambio} este no se podra deshacer. " &
                                "¿Desea continuar de todos modos?", "ADVERTENCIA", MessageBoxIcon.Question))

            If Not result = DialogResult.Yes Then Return


            Dim oResponse As Response = _cambioCarreraPlanFacade.ProcessCambioCarreraPlan(_alumno.ClaveUnica, _alumno.InformacionPlan, _solicitudCambio.InformacionPlan, _solicitudCambio.TipoCambio)
            _view.ShowMensaje(oResponse.Mensaje)

            If oResponse.Estado Then _view.EnableBotonAplicarCambio(False)
            If oResponse.Estado Then _view.EnableBotonSolicitud(False)
        Catch ex As Exception
            _view.ShowMensaje(New Mensaje(ex.Message, "ERROR", MessageBoxIcon.Hand))
        End Try
    End Sub

#End Region

#Region "Agregar solicitud"

    ''' <summary>
    ''' The view builds the report itself from the connection string, student, request and faculty;
    ''' the presenter only gates it behind the activity check.
    ''' </summary>
    Private Sub GenerateReporte()
        Try
            'Revisar actividad del alumno
            If Not ValidateActividadAlumno() Then Return

            _view.ShowReporte(_connectionString, _alumno, _solicitudCambio, _facultad)
        Catch ex As Exception
            _view.ShowMensaje(New Mensaje(ex.Message, "ERROR", MessageBoxIcon.Hand))
        End Try
    End Sub

#End Region

#Region "Errores"

    ''' <summary>
    ''' Resets as if it were a first search, so the chosen cycle is also lost after any error.
    ''' </summary>
    Private Sub ManageError(ex As Exception)
        _view.ShowMensaje(New Mensaje(ex.Message, "ERROR", MessageBoxIcon.Hand))

        InicializeBusqueda(True)
    End Sub
#End Region

End Class
