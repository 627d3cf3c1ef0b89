' Presenter that receives the change window's actions, from student search and combobox changes
' through grid edits, filtering, the requests toggle and the final change. Its members mirror the
' view's events, with the same argument types.
Imports Calcular_Ciclo_Periodo
Public Interface ISolicitudCambioPresenter
    ''' <summary>
    ''' Unlike the rest, claveUnica here is a String, while the view's SearchAlumno event passes a
    ''' Long, so the handler must convert between them.
    ''' </summary>
    Sub SearchAlumno(claveUnica As String, primeraBusqueda As Boolean)
    Sub ChangeSeleccionCicloEscolar(ByVal opcion As OpcionCbx(Of CicloEscolar))
    Sub ChangeSeleccionProfesor(ByVal opcion As OpcionCbx(Of ProfesorAutoriza))
    Sub ChangeSeleccionCarrera(ByVal opcion As OpcionCbx(Of Carrera))
    Sub ChangeSeleccionPlan(ByVal opcion As OpcionCbx(Of Short))
    Sub FilterMaterias(ByVal filtro As FILTRO)
    Sub LoadNuevaSolicitud()
    Sub HandleCeldaCambiada(ByVal rowIndex As Integer,
                            ByVal columnIndex As Integer,
                            ByVal solicitudMateria As SolicitudMateria,
                            ByVal claveMateriaSeleccionada As Integer,
                            ByVal seleccionado As Boolean)

    Sub ToggleSolicitudesMaterias()
    Sub ProcessCambio()
End Interface
