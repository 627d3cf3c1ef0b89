Imports Calcular_Ciclo_Periodo

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test view for SolicitudCambioPresenter: records what the presenter shows, answers its questions
''' with Respuesta, and plays the grid's part (a cell written in code raises HandleCeldaCambiada, as
''' the form's CellValueChanged does). The methods after the interface are the user's actions.
''' </summary>
Friend Class VistaPrueba
    Implements ICambioCarreraPlanView

    ''' <summary>
    ''' The stand-in database, unless ESCOLAR_CONNECTION names another.
    ''' </summary>
    Public Shared ReadOnly Conexion As String = If(Environment.GetEnvironmentVariable("ESCOLAR_CONNECTION"),
                                                   "Host=127.0.0.1;Port=55432;Database=escolar;Username=postgres")

    ''' <summary>
    ''' Each ShowMensaje is added in call order, and tests read the reason of a refusal from First
    ''' or Last.
    ''' </summary>
    Public ReadOnly Mensajes As New List(Of Mensaje)
    ''' <summary>
    ''' Questions are kept apart from Mensajes, so Titulos and Assert.Empty(Mensajes) count only
    ''' plain messages.
    ''' </summary>
    Public ReadOnly Preguntas As New List(Of Mensaje)
    ''' <summary>
    ''' ShowMensajePregunta returns this value as the answer to every question, and a test may
    ''' change it between actions.
    ''' </summary>
    Public Respuesta As DialogResult = DialogResult.Yes
    ''' <summary>
    ''' A control's key exists only after the presenter first calls its Enable method, so reading a
    ''' key that was never set throws KeyNotFoundException.
    ''' </summary>
    Public ReadOnly Habilitado As New Dictionary(Of String, Boolean)
    Public Titulo As String
    Public Alumno As Alumno
    Public Ciclos As List(Of OpcionCbx(Of CicloEscolar))
    Public Carreras As List(Of OpcionCbx(Of Carrera))
    Public Profesores As List(Of OpcionCbx(Of ProfesorAutoriza))
    Public Planes As List(Of OpcionCbx(Of Short))
    ''' <summary>
    ''' Grid indexes are positions in this list, and Fila, SetSeleccionada and SetMateriaRevalidada
    ''' all work with them.
    ''' </summary>
    Public Filas As New List(Of SolicitudMateria)
    Public Opciones As Dictionary(Of Integer, List(Of MateriaNuevoPlan))
    Public Orden As Orden
    Public Guardado As Boolean
    Public Reporte As String
    Private ReadOnly _presentador As SolicitudCambioPresenter

    Public Sub New(Optional tipoCambio As TIPO_CAMBIO = TIPO_CAMBIO.carrera, Optional grupo As String = "supervisoresescolarvisual",
                   Optional carreraCoordinador As String = "")
        ' The presenter receives this instance as its view, together with the shared connection
        ' and the group, coordinator career and change type chosen by the test.
        _presentador = New SolicitudCambioPresenter(Me, Conexion, "15", "pruebas", grupo, carreraCoordinador, tipoCambio)
    End Sub

    Public ReadOnly Property Titulos As List(Of String)
        Get
            ' A new list is built on each read, so a list taken earlier does not change when more
            ' messages arrive.
            Return Mensajes.Select(Function(m) m.Titulo).ToList()
        End Get
    End Property

    ''' <summary>
    ''' The rows of the stand-in database that a SELECT with @parameters returns.
    ''' </summary>
    Public Shared Function Consultar(sql As String, ParamArray parametros() As Object) As DataRowCollection
        ' Parameters are named by position, so Consultar("... @p0", 100001) binds 100001 to @p0,
        ' and a second value would go to @p1.
        Dim valores = parametros.Select(Function(v, i) New KeyValuePair(Of String, Object)($"@p{i}", v)).ToDictionary(Function(p) p.Key, Function(p) p.Value)
        ' The query is run for a DataTable, and only its rows are returned.
        Return New SqlHelper.ConsultorSQL(Conexion).Ejecutar(sql, False, SqlHelper.TipoResultado.DataTable, valores).Rows
    End Function

#Region "ICambioCarreraPlanView"
    ''' <summary>
    ''' These events are raised only by the user actions and the two cell setters below, and
    ''' RaiseEvent does nothing while no handler is attached.
    ''' </summary>
    Public Event SearchAlumno(claveUnica As Long, primeraBusqueda As Boolean) Implements ICambioCarreraPlanView.SearchAlumno
    Public Event LoadNuevaSolicitud() Implements ICambioCarreraPlanView.LoadNuevaSolicitud
    Public Event ChangeSeleccionCicloEscolar(opcion As OpcionCbx(Of CicloEscolar)) Implements ICambioCarreraPlanView.ChangeSeleccionCicloEscolar
    Public Event ChangeSeleccionProfesor(opcion As OpcionCbx(Of ProfesorAutoriza)) Implements ICambioCarreraPlanView.ChangeSeleccionProfesor
    Public Event ChangeSeleccionCarrera(opcion As OpcionCbx(Of Carrera)) Implements ICambioCarreraPlanView.ChangeSeleccionCarrera
    Public Event ChangeSeleccionPlan(opcion As OpcionCbx(Of Short)) Implements ICambioCarreraPlanView.ChangeSeleccionPlan
    Public Event HandleCeldaCambiada(rowIndex As Integer, columnIndex As Integer, solicitud As SolicitudMateria, claveMateriaSeleccionada As Integer, seleccionado As Boolean) Implements ICambioCarreraPlanView.HandleCeldaCambiada
    Public Event OrderByColumna(columna As ColumnasDGV) Implements ICambioCarreraPlanView.OrderByColumna
    Public Event FilterMaterias(filtro As FILTRO) Implements ICambioCarreraPlanView.FilterMaterias
    Public Event ToggleSolicitudesMaterias() Implements ICambioCarreraPlanView.ToggleSolicitudesMaterias
    Public Event ProcessCambio() Implements ICambioCarreraPlanView.ProcessCambio
    Public Event GenerateReporte() Implements ICambioCarreraPlanView.GenerateReporte

    Public Sub ShowMensaje(mensaje As Mensaje) Implements ICambioCarreraPlanView.ShowMensaje
        Mensajes.Add(mensaje)
    End Sub
    Public Function ShowMensajePregunta(mensaje As Mensaje) As DialogResult Implements ICambioCarreraPlanView.ShowMensajePregunta
        Preguntas.Add(mensaje)
        ' The question is recorded before the answer is given, so Preguntas.Last() is the question
        ' the presenter just asked.
        Return Respuesta
    End Function
    Public Sub ShowInformacionAlumno(alumno As Alumno) Implements ICambioCarreraPlanView.ShowInformacionAlumno
        Me.Alumno = alumno
    End Sub
    Public Sub RestoreInformacionAlumno() Implements ICambioCarreraPlanView.RestoreInformacionAlumno
        Alumno = Nothing
    End Sub
    Public Sub RestoreComboboxes() Implements ICambioCarreraPlanView.RestoreComboboxes
        ' After this call the lists are Nothing until the presenter loads them again, so
        ' LlenarSolicitud would throw NullReferenceException on a view in that state.
        Ciclos = Nothing : Carreras = Nothing : Profesores = Nothing : Planes = Nothing
    End Sub
    Public Sub UpdateTitulo(titulo As String) Implements ICambioCarreraPlanView.UpdateTitulo
        Me.Titulo = titulo
    End Sub
    Public Sub LoadCiclosEscolares(lCiclosEscolares As List(Of OpcionCbx(Of CicloEscolar)), Optional cicloEscolar As CicloEscolar = Nothing) Implements ICambioCarreraPlanView.LoadCiclosEscolares
        ' The preselected term is ignored, because tests choose a term only by raising
        ' ChangeSeleccionCicloEscolar.
        Ciclos = lCiclosEscolares
    End Sub
    Public Sub LoadProfesoresAutorizan(lProfesores As List(Of OpcionCbx(Of ProfesorAutoriza)), Optional rpeProfesorSeleccionado As Long = -1) Implements ICambioCarreraPlanView.LoadProfesoresAutorizan
        Profesores = lProfesores
    End Sub
    Public Sub LoadCarreras(lCarreras As List(Of OpcionCbx(Of Carrera)), Optional claveCarreraSeleccionada As String = "") Implements ICambioCarreraPlanView.LoadCarreras
        Carreras = lCarreras
    End Sub
    Public Sub LoadPlanesEstudios(lPlanes As List(Of OpcionCbx(Of Short)), Optional planSeleccionado As Short = -1) Implements ICambioCarreraPlanView.LoadPlanesEstudios
        Planes = lPlanes
    End Sub
    ''' <summary>
    ''' The view keeps no selection of its own, so the restore-selection calls have nothing to undo.
    ''' </summary>
    Public Sub RestoreSeleccionCicloEscolar() Implements ICambioCarreraPlanView.RestoreSeleccionCicloEscolar
    End Sub
    Public Sub RestoreSeleccionCarreras() Implements ICambioCarreraPlanView.RestoreSeleccionCarreras
    End Sub
    Public Sub RestoreSeleccionProfesores() Implements ICambioCarreraPlanView.RestoreSeleccionProfesores
    End Sub
    Public Sub RestoreSeleccionPlanEstudios() Implements ICambioCarreraPlanView.RestoreSeleccionPlanEstudios
    End Sub
    Public Sub RestoreDataGrid() Implements ICambioCarreraPlanView.RestoreDataGrid
        ' The list is emptied in place, so its indexes start again from zero.
        Filas.Clear()
    End Sub
    Public Sub SetIconoColumna(orden As Orden) Implements ICambioCarreraPlanView.SetIconoColumna
        Me.Orden = orden
    End Sub
    Public Sub EnableSeleccionCiclosEscolares(activo As Boolean) Implements ICambioCarreraPlanView.EnableSeleccionCiclosEscolares
        Habilitado("Ciclos") = activo
    End Sub
    Public Sub EnableSeleccionProfesores(activo As Boolean) Implements ICambioCarreraPlanView.EnableSeleccionProfesores
        Habilitado("Profesores") = activo
    End Sub
    Public Sub EnableSeleccionCarreras(activo As Boolean) Implements ICambioCarreraPlanView.EnableSeleccionCarreras
        Habilitado("Carreras") = activo
    End Sub
    Public Sub EnableSeleccionPlanes(activo As Boolean) Implements ICambioCarreraPlanView.EnableSeleccionPlanes
        Habilitado("Planes") = activo
    End Sub
    Public Sub EnableBotonCargarMaterias(activo As Boolean) Implements ICambioCarreraPlanView.EnableBotonCargarMaterias
        Habilitado("CargarMaterias") = activo
    End Sub
    Public Sub EnableFiltros(activo As Boolean) Implements ICambioCarreraPlanView.EnableFiltros
        Habilitado("Filtros") = activo
    End Sub
    Public Sub ConfigureDataGridMaterias(lMateriasSolicitud As List(Of SolicitudMateria)) Implements ICambioCarreraPlanView.ConfigureDataGridMaterias
        ' Filas becomes the list the presenter passes, so the grid shows that list's rows in that
        ' list's order.
        Filas = lMateriasSolicitud
    End Sub
    Public Sub LoadOpcionesRevalidacion(dictMateriasOpciones As Dictionary(Of Integer, List(Of MateriaNuevoPlan))) Implements ICambioCarreraPlanView.LoadOpcionesRevalidacion
        Opciones = dictMateriasOpciones
    End Sub
    Public Sub SetSeleccionada(rowIndex As Integer, seleccionada As Boolean) Implements ICambioCarreraPlanView.SetSeleccionada
        ' The cell is written before the event is raised, as in a grid whose CellValueChanged
        ' fires after the value changes, so the presenter sees the new flag and may reset it.
        Filas(rowIndex).Seleccionada = seleccionada
        ' The event carries the row's current subject choice with the new flag, so the presenter
        ' can refuse a mark that has no option.
        RaiseEvent HandleCeldaCambiada(rowIndex, ColumnasDGV.Seleccionada, Filas(rowIndex), Filas(rowIndex).ClaveMateriaSeleccionada, seleccionada)
    End Sub
    Public Sub SetMateriaRevalidada(rowIndex As Integer, claveMateriaRevalidada As Integer) Implements ICambioCarreraPlanView.SetMateriaRevalidada
        ' The new subject key is written first, and the row keeps its mark, which is sent along
        ' unchanged.
        Filas(rowIndex).ClaveMateriaSeleccionada = claveMateriaRevalidada
        RaiseEvent HandleCeldaCambiada(rowIndex, ColumnasDGV.MateriaRevalidacion, Filas(rowIndex), claveMateriaRevalidada, Filas(rowIndex).Seleccionada)
    End Sub
    Public Sub UpdateDataGrid(lSolicitudesMaterias As List(Of SolicitudMateria)) Implements ICambioCarreraPlanView.UpdateDataGrid
        ' Filas is cleared and refilled instead of replaced, so the same list object stays in use
        ' across updates.
        Filas.Clear()
        Filas.AddRange(lSolicitudesMaterias)
    End Sub
    Public Sub EnableDataGrid(habilitado As Boolean) Implements ICambioCarreraPlanView.EnableDataGrid
        Me.Habilitado("Materias") = habilitado
    End Sub
    ''' <summary>
    ''' Filter colours are not recorded, and tests check filtering through Filas.
    ''' </summary>
    Public Sub ChangeBotonesFiltro(colorTodas As Color, colorAprobadas As Color) Implements ICambioCarreraPlanView.ChangeBotonesFiltro
    End Sub
    Public Sub EnableBotonAplicarCambio(activo As Boolean) Implements ICambioCarreraPlanView.EnableBotonAplicarCambio
        Habilitado("Aplicar") = activo
    End Sub
    Public Sub EnableBotonImprimir(activo As Boolean) Implements ICambioCarreraPlanView.EnableBotonImprimir
        Habilitado("Imprimir") = activo
    End Sub
    Public Sub ChangeModoBotonSolicitudes(guardado As Boolean) Implements ICambioCarreraPlanView.ChangeModoBotonSolicitudes
        ' Guardado records which mode the presenter gave the request button, and a test reads it
        ' after GuardarOEliminar.
        Me.Guardado = guardado
    End Sub
    Public Sub EnableBotonSolicitud(activo As Boolean) Implements ICambioCarreraPlanView.EnableBotonSolicitud
        Habilitado("Solicitud") = activo
    End Sub

    ''' <summary>
    ''' Opens the letter as the form does, and keeps the text its report viewer shows.
    ''' </summary>
    Public Sub ShowReporte(connectionString As String, alumno As Alumno, solicitudCambio As SolicitudCambio, facultad As String) Implements ICambioCarreraPlanView.ShowReporte
        ' The form is disposed when Using ends, so the viewer text is read while the form is still
        ' open.
        Using frmSol As New FReporte(connectionString, alumno, solicitudCambio, facultad)
            frmSol.Show()
            Reporte = frmSol.ReportViewer1.Text
        End Using
    End Sub
#End Region

#Region "Acciones del usuario"
    Public Sub Buscar(claveUnica As Long)
        ' A search from the user is always sent as the first search.
        RaiseEvent SearchAlumno(claveUnica, True)
    End Sub

    ''' <summary>
    ''' Picks the term at posicion (1 the current, 2 the previous), the career when given, the plan
    ''' and the authorizing teacher, as the user does in the combos.
    ''' </summary>
    Public Sub LlenarSolicitud(posicionCiclo As Integer, claveCarrera As String, plan As Short, rpe As Long)
        ' Ciclos is indexed directly, so position 1 is the current term and 2 the previous one,
        ' and the combos are driven in order: term, career, plan, teacher.
        RaiseEvent ChangeSeleccionCicloEscolar(Ciclos(posicionCiclo))
        ' Nothing skips the career, for example when a plan change has disabled that combo.
        If claveCarrera IsNot Nothing Then RaiseEvent ChangeSeleccionCarrera(Carreras.First(Function(o) o.Item.Clave = claveCarrera))
        ' First throws InvalidOperationException when no option matches, for example a plan the
        ' presenter did not offer.
        RaiseEvent ChangeSeleccionPlan(Planes.First(Function(o) o.Item = plan))
        RaiseEvent ChangeSeleccionProfesor(Profesores.First(Function(o) o.Item.Rpe = rpe))
    End Sub

    Public Sub CargarMaterias()
        RaiseEvent LoadNuevaSolicitud()
    End Sub

    Public Sub Filtrar(filtro As FILTRO)
        RaiseEvent FilterMaterias(filtro)
    End Sub

    Public Sub Ordenar(columna As ColumnasDGV)
        RaiseEvent OrderByColumna(columna)
    End Sub

    Public Function Fila(claveMateria As Integer, Optional oportunidad As Short = 1) As Integer
        ' Rows are matched on both subject key and opportunity, with opportunity 1 by default, and
        ' -1 is returned when no row matches.
        Return Filas.FindIndex(Function(s) s.Clave = claveMateria AndAlso s.Oportunidad = oportunidad)
    End Function

    Public Sub GuardarOEliminar()
        ' One event serves saving, and ChangeModoBotonSolicitudes reports which mode the button is
        ' in afterwards.
        RaiseEvent ToggleSolicitudesMaterias()
    End Sub

    Public Sub Aplicar()
        RaiseEvent ProcessCambio()
    End Sub

    Public Sub Imprimir()
        RaiseEvent GenerateReporte()
    End Sub
#End Region

End Class
