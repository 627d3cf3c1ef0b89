''' <summary>
''' Defines a passive window for a career or plan change. The caller pushes state in through the
''' Show, Load, Enable, Restore and Update methods, and the window reports user actions through its
''' events. Each Load method takes a list of OpcionCbx items plus an optional preselection that
''' defaults to Nothing, -1 or an empty string when the caller gives none. Grid rows are addressed
''' by rowIndex, the same index HandleCeldaCambiada raises along with the column, the
''' SolicitudMateria, the chosen subject key and the checked state. ShowMensajePregunta returns a
''' DialogResult so the caller can branch on the user's answer.
''' </summary>
Public Interface ICambioCarreraPlanView
    Sub ShowMensaje(mensaje As Mensaje)
    Function ShowMensajePregunta(mensaje As Mensaje) As DialogResult
    Sub ShowInformacionAlumno(alumno As Alumno)
    Sub RestoreInformacionAlumno()
    Sub RestoreComboboxes()
    Sub UpdateTitulo(titulo As String)
    Sub LoadCiclosEscolares(ByVal lCiclosEscolares As List(Of OpcionCbx(Of Calcular_Ciclo_Periodo.CicloEscolar)),
                    Optional ByVal cicloEscolar As Calcular_Ciclo_Periodo.CicloEscolar = Nothing)

    Sub LoadProfesoresAutorizan(ByVal lProfesores As List(Of OpcionCbx(Of ProfesorAutoriza)),
                                       Optional ByVal rpeProfesorSeleccionado As Long = -1)

    Sub LoadCarreras(ByVal lCarreras As List(Of OpcionCbx(Of Carrera)),
                     Optional ByVal claveCarreraSeleccionada As String = "")

    Sub LoadPlanesEstudios(ByVal lPlanes As List(Of OpcionCbx(Of Short)), Optional ByVal planSeleccionado As Short = -1)

    Sub RestoreSeleccionCicloEscolar()
    Sub RestoreSeleccionCarreras()
    Sub RestoreSeleccionProfesores()
    Sub RestoreSeleccionPlanEstudios()
    Sub RestoreDataGrid()
    Sub SetIconoColumna(ByVal orden As Orden)
    Sub EnableSeleccionCiclosEscolares(ByVal activo As Boolean)
    Sub EnableSeleccionProfesores(ByVal activo As Boolean)
    Sub EnableSeleccionCarreras(ByVal activo As Boolean)
    Sub EnableSeleccionPlanes(ByVal activo As Boolean)
    Sub EnableBotonCargarMaterias(ByVal activo As Boolean)
    Sub EnableFiltros(ByVal activo As Boolean)
    Sub ConfigureDataGridMaterias(ByVal lMateriasSolicitud As List(Of SolicitudMateria))
    Sub LoadOpcionesRevalidacion(ByVal dictMateriasOpciones As Dictionary(Of Integer, List(Of MateriaNuevoPlan)))
    Sub SetSeleccionada(ByVal rowIndex As Integer, ByVal seleccionada As Boolean)
    Sub SetMateriaRevalidada(ByVal rowIndex As Integer, ByVal claveMateriaRevalidada As Integer)
    Sub UpdateDataGrid(ByVal lSolicitudesMaterias As List(Of SolicitudMateria))
    Sub EnableDataGrid(ByVal habilitado As Boolean)
    Sub ChangeBotonesFiltro(ByVal colorTodas As Color, ByVal colorAprobadas As Color)
    Sub EnableBotonAplicarCambio(ByVal activo As Boolean)
    Sub EnableBotonImprimir(ByVal activo As Boolean)
    Sub ChangeModoBotonSolicitudes(ByVal guardado As Boolean)
    Sub EnableBotonSolicitud(ByVal activo As Boolean)
    Sub ShowReporte(
                ByVal connectionString As String,
                ByVal alumno As Alumno,
                ByVal solicitudCambio As SolicitudCambio,
                ByVal facultad As String)

    Event SearchAlumno(claveUnica As Long, primeraBusqueda As Boolean)
    Event LoadNuevaSolicitud()
    Event ChangeSeleccionCicloEscolar(ByVal opcion As OpcionCbx(Of Calcular_Ciclo_Periodo.CicloEscolar))
    Event ChangeSeleccionProfesor(ByVal opcion As OpcionCbx(Of ProfesorAutoriza))
    Event ChangeSeleccionCarrera(ByVal opcion As OpcionCbx(Of Carrera))
    Event ChangeSeleccionPlan(ByVal opcion As OpcionCbx(Of Short))
    Event HandleCeldaCambiada(ByVal rowIndex As Integer,
                                      ByVal columnIndex As Integer,
                                      ByVal solicitud As SolicitudMateria,
                                      ByVal claveMateriaSeleccionada As Integer,
                                      ByVal seleccionado As Boolean)

    Event OrderByColumna(ByVal columna As ColumnasDGV)
    Event FilterMaterias(ByVal filtro As FILTRO)
    Event ToggleSolicitudesMaterias()
    Event ProcessCambio()
    Event GenerateReporte()

End Interface
