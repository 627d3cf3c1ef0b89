' Supplies and validates the combobox choices of a change request: cycles, careers, plans and
' authorizing teachers. Each list comes back wrapped in an OpcionesResponse, and each selection
' check returns a Response. Career options depend on the current career, the modifying user and
' the change type. Plan options depend on the chosen career, the change type and the current plan.
Imports Calcular_Ciclo_Periodo
Public Interface IOpcionesService
    Function GetListCiclosEscolares(ByVal tipoPeriodo As Short) As OpcionesResponse(Of CicloEscolar)
    Function GetOpcionesCarreras(ByVal claveCarreraActual As String, ByVal usuarioModifica As UsuarioModifica, ByVal tipoCambio As TIPO_CAMBIO) As OpcionesResponse(Of Carrera)
    Function GetOpcionesPlanesEstudios(ByVal claveCarrera As String, ByVal tipoCambio As TIPO_CAMBIO, ByVal planActual As Short) As OpcionesResponse(Of Short)
    Function GetOpcionesProfesoresAutorizan(ByVal usuarioModifica As UsuarioModifica, ByVal carreraCoordinador As String) As OpcionesResponse(Of ProfesorAutoriza)
    Function ValidateSeleccionCicloEscolar(ByVal opcion As OpcionCbx(Of CicloEscolar)) As Response
    Function ValidateSeleccionCarrera(ByVal opcion As OpcionCbx(Of Carrera), ByVal usuarioModifica As UsuarioModifica) As Response
    Function ValidateSeleccionPlan(ByVal opcion As OpcionCbx(Of Short)) As Response
    ''' <summary>
    ''' Takes the chosen Carrera too, so a career value must be at hand whenever the teacher is
    ''' validated.
    ''' </summary>
    Function ValidateSeleccionProfesor(ByVal opcion As OpcionCbx(Of ProfesorAutoriza), ByVal opcionCarrera As Carrera) _
        As Response

    Function GetSeleccionCiclo(cicloEscolarSeleccionado As CicloEscolar) As CicloEscolarResponse
    ''' <summary>
    ''' Builds the new request's data from the existing SolicitudCambio and the selected cycle.
    ''' </summary>
    Function GetDatosNuevaSolicitud(
            ByVal solicitudCambio As SolicitudCambio,
            ByVal cicloEscolarSeleccionado As CicloEscolar
        ) As SolicitudCambioResponse
End Interface
