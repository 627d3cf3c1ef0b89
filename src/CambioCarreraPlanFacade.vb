''' <summary>
''' Gives callers one entry point for changing a student's career or study plan, and forwards every
''' public method unchanged to one of four services. The constructor takes a single connection
''' string and uses it to build five repositories, wrapping each in a query object. It then builds
''' the services on top of those queries. Some instances are shared: CambiosService and
''' OpcionesService use the same carrera-plan query, and CambiosService also receives the materias
''' service itself. Because of this, the services must be built after the queries, and the materias
''' service must be built before CambiosService. Several methods take objects that other methods of
''' this class produce, such as Alumno, SolicitudCambio and OpcionCbx selections.
''' </summary>
Public Class CambioCarreraPlanFacade
    ''' <summary>
    ''' Kept after construction only because the constructor reads it again for every repository and
    ''' passes it directly to OpcionesService.
    ''' </summary>
    Private ReadOnly _connectionString As String

    ''' <summary>
    ''' Read-only auto-properties, so they can be assigned only in the constructor; each query wraps
    ''' a repository that nothing else holds.
    ''' </summary>
    Private ReadOnly Property _materiasQuery As IMateriasQuery
    Private ReadOnly Property _alumnoQuery As IAlumnoQuery
    Private ReadOnly Property _cambiosQuery As ICambiosQuery
    Private ReadOnly Property _carreraPlanQuery As ICarreraPlanQuery
    Private ReadOnly Property _profesoresQuery As IProfesoresQuery

    ''' <summary>
    ''' Business services built from the queries above; all facade methods go through one of these
    ''' four.
    ''' </summary>
    Private ReadOnly Property _solicitudesMateriasService As ISolicitudesMateriasService
    Private ReadOnly Property _alumnoService As IAlumnoService
    Private ReadOnly Property _cambiosService As ICambiosService
    Private ReadOnly Property _opcionesService As IOpcionesService


    ''' <summary>
    ''' Builds the whole object graph eagerly, so every repository, query and service exists as soon
    ''' as the facade does.
    ''' </summary>
    Public Sub New(connectionString As String)
        Me._connectionString = connectionString
        Dim materiasRepository As New MateriasRepository(Me._connectionString)
        _materiasQuery = New MateriasQuery(materiasRepository)
        Dim alumnoRepository As New AlumnoRepository(Me._connectionString)
        _alumnoQuery = New AlumnoQuery(alumnoRepository)
        Dim cambiosRepository As New CambiosRepository(Me._connectionString)
        _cambiosQuery = New CambiosQuery(cambiosRepository)
        Dim carreraPlanRepository As New CarreraPlanRepository(Me._connectionString)
        _carreraPlanQuery = New CarreraPlanQuery(carreraPlanRepository)
        Dim profesoresRepository As New ProfesoresRepository(Me._connectionString)
        _profesoresQuery = New ProfesoresQuery(profesoresRepository)

        ' Services are created after the queries because they receive them as arguments; assigning
        ' them earlier would pass Nothing.
        _alumnoService = New AlumnoService(Me._alumnoQuery)
        _solicitudesMateriasService = New SolicitudesMateriasService(Me._materiasQuery)
        ' Unlike the other services, OpcionesService receives the raw connection string as well as
        ' two queries.
        _opcionesService = New OpcionesService(Me._connectionString, Me._carreraPlanQuery, Me._profesoresQuery)
        ' Must follow the SolicitudesMateriasService assignment, since that instance is passed in
        ' here; it also shares _carreraPlanQuery with OpcionesService.
        _cambiosService = New CambiosService(Me._cambiosQuery, Me._carreraPlanQuery, Me._solicitudesMateriasService)
    End Sub

    Public Function GetInfoAlumno(claveUnica As String) As AlumnoResponse
        Return Me._alumnoService.GetInfoAlumno(claveUnica)
    End Function

    Public Function GetSolicitudCambio(alumno As Alumno, tipoCambioDefault As enumeradores.TIPO_CAMBIO) As SolicitudCambioResponse
        Return Me._cambiosService.GetSolicitudCambio(alumno, tipoCambioDefault)
    End Function

    ''' <summary>
    ''' The cambioPendiente flag is not interpreted here; it is passed unchanged to the materias
    ''' service.
    ''' </summary>
    Public Function GetInfoMaterias(alumno As Alumno, claveCarreraNueva As String, planNuevo As Short, cambioPendiente As Boolean) As InfoMateriasResponse
        Return Me._solicitudesMateriasService.GetInfoMaterias(alumno, claveCarreraNueva, planNuevo, cambioPendiente)
    End Function

    Public Function GetDictOpcionesPorMateria(lSolicitudesMaterias As List(Of SolicitudMateria), lMateriasOpciones As List(Of MateriaNuevoPlan)) As OpcionesPorMateriaResponse
        Return Me._solicitudesMateriasService.GetDictOpcionesPorMateria(lSolicitudesMaterias, lMateriasOpciones)
    End Function

    ''' <summary>
    ''' Lists are passed by reference, so the service works on the same SolicitudMateria list object
    ''' the caller holds.
    ''' </summary>
    Public Function ChangeSolicitudMarcada(lSolicitudesMaterias As List(Of SolicitudMateria), materiaKardex As MateriaKardex, claveMateriaSeleccionada As Integer, seleccionada As Boolean) As Response
        Return Me._solicitudesMateriasService.ChangeSolicitudMarcada(lSolicitudesMaterias, materiaKardex, claveMateriaSeleccionada, seleccionada)
    End Function

    ''' <summary>
    ''' Both lists go to the service as the caller's own instances; claveMateria identifies the
    ''' entry and claveMateriaRevalidacion the replacement chosen for it.
    ''' </summary>
    Public Function ChangeMateriaRevalidacion(lSolicitudesMaterias As List(Of SolicitudMateria), ByVal lMateriasOpciones As List(Of MateriaNuevoPlan), claveMateria As Integer, claveMateriaRevalidacion As Integer) As Response
        Return Me._solicitudesMateriasService.ChangeMateriaRevalidacion(lSolicitudesMaterias, lMateriasOpciones, claveMateria, claveMateriaRevalidacion)
    End Function

    Public Function GetListCiclosEscolares(tipoPeriodo As Short) As OpcionesResponse(Of Calcular_Ciclo_Periodo.CicloEscolar)
        Return Me._opcionesService.GetListCiclosEscolares(tipoPeriodo)
    End Function

    ''' <summary>
    ''' The facade's GetList names map to the service's GetOpciones methods; only the ciclos method
    ''' keeps the same name.
    ''' </summary>
    Public Function GetListProfesoresAutorizan(usuarioModifica As UsuarioModifica, carreraCoordinador As String) As OpcionesResponse(Of ProfesorAutoriza)
        Return Me._opcionesService.GetOpcionesProfesoresAutorizan(usuarioModifica, carreraCoordinador)
    End Function

    Public Function GetListCarreras(claveCarreraActual As String, usuarioModifica As UsuarioModifica, tipoCambio As enumeradores.TIPO_CAMBIO) As OpcionesResponse(Of Carrera)
        Return Me._opcionesService.GetOpcionesCarreras(claveCarreraActual, usuarioModifica, tipoCambio)
    End Function

    Public Function GetListPlanesEstudios(claveCarrera As String, tipoCambio As enumeradores.TIPO_CAMBIO, planActual As Short) As OpcionesResponse(Of Short)
        Return Me._opcionesService.GetOpcionesPlanesEstudios(claveCarrera, tipoCambio, planActual)
    End Function

    Public Function ValidateSeleccionCicloEscolar(opcion As OpcionCbx(Of Calcular_Ciclo_Periodo.CicloEscolar))
        Return Me._opcionesService.ValidateSeleccionCicloEscolar(opcion)
    End Function

    Public Function ValidateSeleccionCarrera(opcion As OpcionCbx(Of Carrera), usuarioModifica As UsuarioModifica) As Response
        Return Me._opcionesService.ValidateSeleccionCarrera(opcion, usuarioModifica)
    End Function

    Public Function ValidateSeleccionPlan(opcion As OpcionCbx(Of Short)) As Response
        Return Me._opcionesService.ValidateSeleccionPlan(opcion)
    End Function

    Public Function ValidateSeleccionProfesor(opcion As OpcionCbx(Of ProfesorAutoriza), opcionCarrera As Carrera) As Response
        Return Me._opcionesService.ValidateSeleccionProfesor(opcion, opcionCarrera)
    End Function

    Public Function GetSeleccionCiclo(cicloEscolarSeleccionado As Calcular_Ciclo_Periodo.CicloEscolar) As CicloEscolarResponse
        Return Me._opcionesService.GetSeleccionCiclo(cicloEscolarSeleccionado)
    End Function

    Public Function GetDatosNuevaSolicitud(solicitudCambio As SolicitudCambio, cicloEscolarSeleccionado As Calcular_Ciclo_Periodo.CicloEscolar) As SolicitudCambioResponse
        Return Me._opcionesService.GetDatosNuevaSolicitud(solicitudCambio, cicloEscolarSeleccionado)
    End Function

    Public Function ValidateActividad(claveUnica As String, cicloescolar As Calcular_Ciclo_Periodo.CicloEscolar) As Response
        Return Me._alumnoService.ValidateActividad(claveUnica, cicloescolar)
    End Function

    ''' <summary>
    ''' claveUnica is a Long here and in DeleteSolicitudesCambioPendientes, but a String in
    ''' GetInfoAlumno, ValidateActividad and ProcessCambioCarreraPlan, so callers must convert
    ''' between the two.
    ''' </summary>
    Public Function SaveSolicitudesCambioPendientes(claveUnica As Long, nombreUsuarioModifica As String, solicitudCambio As SolicitudCambio) As Response
        Return Me._cambiosService.SaveSolicitudesCambioPendientes(claveUnica, nombreUsuarioModifica, solicitudCambio)
    End Function

    Public Function DeleteSolicitudesCambioPendientes(claveUnica As Long, tipoCambio As enumeradores.TIPO_CAMBIO) As Response
        Return Me._cambiosService.DeleteSolicitudesCambioPendientes(claveUnica, tipoCambio)
    End Function

    Public Function NumerosDeActaValidos(lMateriasKardex As List(Of MateriaKardex)) As Response
        Return Me._cambiosService.NumerosDeActaValidos(lMateriasKardex)
    End Function

    ''' <summary>
    ''' Receives both the current and the new plan information in the same call and leaves all the
    ''' work to CambiosService.
    ''' </summary>
    Public Function ProcessCambioCarreraPlan(claveUnica As String, informacionPlanActual As InformacionPlan, informacionNuevoPlan As InformacionPlan, tipoCambio As enumeradores.TIPO_CAMBIO) As Response
        Return Me._cambiosService.ProcessCambioCarreraPlan(claveUnica, informacionPlanActual, informacionNuevoPlan, tipoCambio)
    End Function
End Class
