' Builds the combo-box option lists for a change request (school cycles, careers, study plans and
' authorizing professors) and validates what the user picks from them. The list builders fetch
' data from the injected query objects or from the cycle facade and filter it by change type and
' coordinator role. They then return the options from ComboBoxUtils.GenerarListaCombobox with
' Estado True, or return Estado False with a warning Mensaje when nothing is left. The current and
' previous cycles are cached in instance fields after the first lookup and reused by later calls.
' The validators treat option value -1 as no selection, and GetDatosNuevaSolicitud checks cycle,
' career, plan and authorizer in that order before copying them into a fresh SolicitudCambio.
Imports System.Windows.Forms
Imports Calcular_Ciclo_Periodo

Friend Class OpcionesService
    Implements IOpcionesService


    Private ReadOnly _connectionString As String
    ''' <summary>
    ''' Unlike the two query objects, this is built here from the connection string rather than
    ''' injected, and it is the only source of school cycles.
    ''' </summary>
    Private ReadOnly _calcularCicloPeriodo As CiclosEscolaresFacade
    Private ReadOnly _carreraPlanQuery As ICarreraPlanQuery
    Private ReadOnly _profesoresQuery As IProfesoresQuery
    ''' <summary>
    ''' These two fields cache the current and previous cycles for the lifetime of this instance;
    ''' GetCicloEscolarActualYAnterior fills them and GetListCiclosEscolares reads them.
    ''' </summary>
    Private _cicloEscolarActual As CicloEscolar
    Private _cicloEscolarAnterior As CicloEscolar

    Public Sub New(connectionString As String, carreraPlanQuery As ICarreraPlanQuery, profesoresQuery As IProfesoresQuery)
        Me._connectionString = connectionString
        Me._calcularCicloPeriodo = New CiclosEscolaresFacade(connectionString)
        Me._carreraPlanQuery = carreraPlanQuery
        Me._profesoresQuery = profesoresQuery
    End Sub

    ''' <summary>
    ''' Always builds exactly two entries, the cached current cycle followed by the previous one.
    ''' Each option's value is a running index, not a key taken from the cycle.
    ''' </summary>
    Public Function GetListCiclosEscolares(tipoPeriodo As Short) As OpcionesResponse(Of CicloEscolar) Implements IOpcionesService.GetListCiclosEscolares
        Try
            Dim Response As New OpcionesResponse(Of CicloEscolar)

            GetCicloEscolarActualYAnterior(tipoPeriodo)

            Dim cont As Integer = 0

            Dim lciclos As New List(Of CicloEscolar) From
                {
                      _cicloEscolarActual,
                      _cicloEscolarAnterior
                }

            If (lciclos.Count = 0) Then
                Response.Mensaje = New Mensaje("No se pudieron encontrar ciclos escolares para el listado. Consulte con el administrador.",
                                            "SIN CICLOS ESCOLARES",
                                            MessageBoxIcon.Exclamation)
                Response.Estado = False
                Return Response
            End If

            ' Each call of the value lambda returns the captured cont and then increments it, so
            ' successive calls give 0, 1 and so on. With one call per item in list order, the
            ' current cycle gets 0 and the previous cycle gets 1.
            Response.LOpciones = ComboBoxUtils.GenerarListaCombobox(lciclos,
                                                                    Function(c)
                                                                        Dim valor As Integer = cont
                                                                        cont += 1
                                                                        Return valor
                                                                    End Function,
                                                                    Function(c) c.ToString,
                                                                    Function() New CicloEscolar)
            Response.Estado = True
            Return Response
        Catch ex As Exception
            ' As in the other list builders, any failure, including one from the facade, is
            ' rethrown as a general Exception with a user-facing message, and the original is kept
            ' as InnerException.
            Throw New Exception("Ocurrió error al generar el listado de ciclos escolares. Inténtelo nuevamente o consulte con el administrador.", ex)
        End Try
    End Function

    ''' <summary>
    ''' Calls the facade with today's date only when neither cached cycle has a non-empty Ciclo; if
    ''' either one is already filled, nothing is reloaded. The cache is not keyed by tipoPeriodo, so
    ''' later calls with another period type reuse the first result.
    ''' </summary>
    Private Sub GetCicloEscolarActualYAnterior(tipoPeriodo As Short)
        If _cicloEscolarActual Is Nothing OrElse String.IsNullOrEmpty(_cicloEscolarActual.Ciclo) Then
            If _cicloEscolarAnterior Is Nothing OrElse String.IsNullOrEmpty(_cicloEscolarAnterior.Ciclo) Then

                Dim res = Me._calcularCicloPeriodo.GetCicloEscolarActualYAnterior(
                                                                tipoPeriodo,
                                                                Date.Today,
                                                                True)
                _cicloEscolarActual = res.CicloEscolarActual
                _cicloEscolarAnterior = res.CicloEscolarAnterior
            End If
        End If

    End Sub

    ''' <summary>
    ''' Removes entries only for a career change; other change types get the full list from the
    ''' query object. An empty result comes back as Estado False with a warning instead of an
    ''' exception.
    ''' </summary>
    Public Function GetOpcionesCarreras(claveCarreraActual As String, usuarioModifica As UsuarioModifica,
                                        tipoCambio As enumeradores.TIPO_CAMBIO) As OpcionesResponse(Of Carrera) Implements IOpcionesService.GetOpcionesCarreras
        Try
            Dim Response As New OpcionesResponse(Of Carrera)
            'Carreras que pertenecen al usuario.
            Dim lCarreras As List(Of Carrera) = Me._carreraPlanQuery.GetCarreras()

            'Si el cambio es de carrera
            'No debe que aparecer la carrera actual del alumno.
            If tipoCambio = enumeradores.TIPO_CAMBIO.carrera Then
                If usuarioModifica.EsCoordinador Then
                    ' Coordinators keep only their own career. With careers A, B and C and
                    ' coordinator career B, only B remains, even when B is the student's current
                    ' career.
                    lCarreras.RemoveAll(Function(c) c.Clave <> usuarioModifica.Carrera)
                Else
                    ' Everyone else loses just the student's current career: with current career
                    ' B, only A and C remain.
                    lCarreras.RemoveAll(Function(c) c.Clave = claveCarreraActual)
                End If
            End If

            If (lCarreras.Count = 0) Then
                Response.Mensaje = New Mensaje("No se pudieron encontrar carreras para el listado. Consulte con el administrador.",
                                            "SIN CARRERAS",
                                            MessageBoxIcon.Exclamation)
                Response.Estado = False
                Return Response
            End If

            ' Each option uses the career Clave as its value and Nombre as its text.
            Response.LOpciones = ComboBoxUtils.GenerarListaCombobox(lCarreras, Function(c) c.Clave, Function(c) c.Nombre, Function() New Carrera)
            Response.Estado = True
            Return Response
        Catch ex As Exception
            Throw New Exception("Ocurrió error al generar el listado de carreras. Inténtelo nuevamente o consulte con el administrador.", ex)
        End Try
    End Function

    ''' <summary>
    ''' Plan numbers come from the query object for the given career. Only a plan change filters
    ''' them, and it keeps only plans strictly greater than planActual.
    ''' </summary>
    Public Function GetOpcionesPlanesEstudios(claveCarrera As String,
                                              tipoCambio As enumeradores.TIPO_CAMBIO, planActual As Short) As OpcionesResponse(Of Short) Implements IOpcionesService.GetOpcionesPlanesEstudios
        Try
            Dim Response As New OpcionesResponse(Of Short)
            Dim lPlanes As List(Of Short) = Me._carreraPlanQuery.GetPlanesEstudios(claveCarrera)

            'Si el cambio es de plan
            'No deben aparecer el plan actual del alumno ni los anteriores.
            If tipoCambio = enumeradores.TIPO_CAMBIO.plan Then
                ' Example: plans 2003, 2010 and 2018 with planActual 2010 leave only 2018. If 2018
                ' is the current plan, the list becomes empty and the warning response is
                ' returned.
                lPlanes.RemoveAll(Function(p) p <= planActual)
            End If

            If (lPlanes.Count = 0) Then
                Response.Mensaje = New Mensaje("No se pudieron encontrar planes de estudios para el listado. Consulte con el administrador.",
                                            "SIN PLANES DE ESTUDIOS",
                                            MessageBoxIcon.Exclamation)
                Response.Estado = False
                Return Response
            End If

            ' The plan number serves as both value and text. The -1S from the last lambda matches
            ' the -1 that ValidateSeleccionPlan and GetDatosNuevaSolicitud read as no plan
            ' selected.
            Response.LOpciones = ComboBoxUtils.GenerarListaCombobox(lPlanes, Function(c) c, Function(c) CStr(c), Function() -1S)
            Response.Estado = True
            Return Response
        Catch ex As Exception
            Throw New Exception("Ocurrió error al generar el listado de planes de estudios. Inténtelo nuevamente o consulte con el administrador.", ex)
        End Try
    End Function

    Public Function GetOpcionesProfesoresAutorizan(usuarioModifica As UsuarioModifica, carreraCoordinador As String) As OpcionesResponse(Of ProfesorAutoriza) Implements IOpcionesService.GetOpcionesProfesoresAutorizan
        Try
            Dim Response As New OpcionesResponse(Of ProfesorAutoriza)
            ' The filter below keeps every professor whose ClaveCarrera is Nothing and drops those
            ' tagged with another career. With carreraCoordinador X, professors tagged X or
            ' untagged remain, and those tagged Y are removed.
            Dim lProfesores As List(Of ProfesorAutoriza) = _profesoresQuery.GetProfesoresAutorizan(usuarioModifica.Tipo, carreraCoordinador)
            'Si el usuario logeado tiene privilegio de coordinador, sólo mostrar a si mismo como opción autoriza cambio
            lProfesores.RemoveAll(Function(p) p.ClaveCarrera IsNot Nothing AndAlso p.ClaveCarrera <> carreraCoordinador)
            If (lProfesores.Count = 0) Then
                Response.Mensaje = New Mensaje("No se pudieron encontrar profesores para el listado. Consulte con el administrador.",
                                            "SIN PROFESORES",
                                            MessageBoxIcon.Exclamation)
                Response.Estado = False
                Return Response
            End If

            Response.LOpciones = ComboBoxUtils.GenerarListaCombobox(lProfesores, Function(p) p.Rpe, Function(p) p.Nombre, Function() New ProfesorAutoriza)
            Response.Estado = True
            Return Response
        Catch ex As Exception
            Throw New Exception("Ocurrió error al generar el listado de profesores. Inténtelo nuevamente o consulte con el administrador.", ex)
        End Try
    End Function

    ''' <summary>
    ''' This method is private, so it is reachable only through IOpcionesService. Value -1 yields
    ''' Estado False with no Mensaje, so the caller has nothing to show, while a coordinator who
    ''' picks a career other than usuarioModifica.Carrera gets a warning.
    ''' </summary>
    Private Function ValidateSeleccionCarrera(opcion As OpcionCbx(Of Carrera), usuarioModifica As UsuarioModifica) As Response Implements IOpcionesService.ValidateSeleccionCarrera
        Dim carreraOpcion As Carrera = opcion.Item
        Dim resp As New Response

        If opcion.Valor = -1 Then
            resp.Estado = False
        Else
            If usuarioModifica.EsCoordinador AndAlso usuarioModifica.Carrera <> carreraOpcion.Clave Then
                resp.Estado = False
                resp.Mensaje = New Mensaje("No es posible hacer un cambio a otra carrera que no sea la del coordinador", "CARRERA INVÁLIDA", MessageBoxIcon.Exclamation)
            Else
                resp.Estado = True
            End If
        End If

        Return resp
    End Function

    Private Function ValidateSeleccionCicloEscolar(opcion As OpcionCbx(Of CicloEscolar)) As Response Implements IOpcionesService.ValidateSeleccionCicloEscolar
        Dim resp As New Response
        ' Passes when an option exists and its ToString text is non-empty. Unlike the other
        ' validators, it ignores Valor and never sets a Mensaje.
        resp.Estado = opcion IsNot Nothing AndAlso Not String.IsNullOrEmpty(opcion.ToString)
        Return resp
    End Function

    Private Function ValidateSeleccionPlan(opcion As OpcionCbx(Of Short)) As Response Implements IOpcionesService.ValidateSeleccionPlan
        Dim resp As New Response
        ' Any plan number of 0 or more passes; only -1 fails, and it does so without a Mensaje.
        resp.Estado = opcion.Valor > -1
        Return resp
    End Function

    Private Function ValidateSeleccionProfesor(opcion As OpcionCbx(Of ProfesorAutoriza), carreraSeleccionada As Carrera) As Response Implements IOpcionesService.ValidateSeleccionProfesor
        Dim resp As New Response
        Dim profesor As ProfesorAutoriza = opcion.Item

        If opcion.Valor = -1 Then
            resp.Estado = False
        Else
            ' Uses the same rule as the professor filter in GetOpcionesProfesoresAutorizan, but
            ' compares against the selected career instead of the coordinator's. An untagged
            ' professor always passes, and a tagged one passes only when its ClaveCarrera equals
            ' carreraSeleccionada.Clave.
            If profesor.ClaveCarrera IsNot Nothing AndAlso profesor.ClaveCarrera <> carreraSeleccionada.Clave Then
                resp.Estado = False
                resp.Mensaje = New Mensaje("No es posible seleccionar a otro usuario que no sea el coordinador o los secretarios", "COORDINADOR NO VÁLIDO", MessageBoxIcon.Exclamation)
            Else
                resp.Estado = True
            End If
        End If

        Return resp
    End Function

    ''' <summary>
    ''' Fails with a warning when the cycle is Nothing or has an empty Ciclo. Otherwise it returns
    ''' the same instance in CicloEscolar.
    ''' </summary>
    Private Function GetSeleccionCiclo(cicloEscolarSeleccionado As CicloEscolar) As CicloEscolarResponse Implements IOpcionesService.GetSeleccionCiclo
        Dim respuesta As New CicloEscolarResponse

        If cicloEscolarSeleccionado Is Nothing OrElse String.IsNullOrEmpty(cicloEscolarSeleccionado.Ciclo) Then
            respuesta.Mensaje = New Mensaje("Es necesario seleccionar un ciclo escolar.",
                                            "CICLO NO SELECCIONADO",
                                            MessageBoxIcon.Exclamation)
            respuesta.Estado = False
            Return respuesta
        End If

        respuesta.CicloEscolar = cicloEscolarSeleccionado
        respuesta.Estado = True

        Return respuesta
    End Function

    ''' <summary>
    ''' Checks stop at the first failure, in the order cycle, career, plan, authorizer, so only one
    ''' message reaches the user at a time. Plan and RpeAutoriza both use -1 to mean not selected.
    ''' </summary>
    Private Function GetDatosNuevaSolicitud(solicitudCambio As SolicitudCambio, cicloEscolarSeleccionado As CicloEscolar) As SolicitudCambioResponse Implements IOpcionesService.GetDatosNuevaSolicitud
        Dim respuesta As New SolicitudCambioResponse()
        Dim resp = GetSeleccionCiclo(cicloEscolarSeleccionado)

        ' On failure, the response keeps the empty SolicitudCambio created by its parameterless
        ' constructor. The validated cycle is never copied into the new request.
        If Not resp.Estado Then
            respuesta.Mensaje = resp.Mensaje
            respuesta.Estado = resp.Estado
            Return respuesta
        End If

        If solicitudCambio.InformacionPlan.Carrera Is Nothing OrElse String.IsNullOrEmpty(solicitudCambio.InformacionPlan.Carrera.Clave) Then
            respuesta.Mensaje = New Mensaje("Es necesario seleccionar una carrera.",
                                           "CARRERA NO SELECCIONADA",
                                           MessageBoxIcon.Exclamation)
            respuesta.Estado = False
            Return respuesta
        End If

        If solicitudCambio.InformacionPlan.Plan = -1 Then
            respuesta.Mensaje = New Mensaje("Es necesario seleccionar un plan de estudios.",
                                           "PLAN DE ESTUDIOS NO SELECCIONADO",
                                           MessageBoxIcon.Exclamation)
            respuesta.Estado = False
            Return respuesta
        End If

        If solicitudCambio.RpeAutoriza = -1 Then
            respuesta.Mensaje = New Mensaje("Es necesario seleccionar un profesor que autorice el cambio.",
                                           "PROFESOR NO SELECCIONADO",
                                           MessageBoxIcon.Exclamation)
            respuesta.Estado = False
            Return respuesta
        End If

        ' The career, the plan, the generation, RpeAutoriza and the change type are copied into a
        ' new request. Other data in the incoming request is not carried over.
        respuesta.SolicitudCambio = New SolicitudCambio With {
                                            .InformacionPlan = New InformacionPlan(solicitudCambio.InformacionPlan.Carrera,
                                                                                   solicitudCambio.InformacionPlan.Plan) With {
                                                                   .Generacion = solicitudCambio.InformacionPlan.Generacion},
                                            .RpeAutoriza = solicitudCambio.RpeAutoriza,
                                            .TipoCambio = solicitudCambio.TipoCambio
                                                         }

        respuesta.Estado = True
        Return respuesta
    End Function

End Class
