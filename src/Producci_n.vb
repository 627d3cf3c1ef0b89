' Reads a student's data and subject lists from SQL Server, turns the rows into domain objects and
' checks whether the student may go through a change. Each repository builds SQL text, or names a
' stored procedure, with a parameter dictionary and runs it through the inherited _consultor,
' getting a DataTable back. The query classes map that table to DTOs with MiniMapper and then to
' domain objects with a mapping profile. AlumnoService wraps the query results in response objects
' that carry a state flag and a message for the user. Empty results differ by class: AlumnoQuery
' returns Nothing, while MateriasQuery returns an empty list.
Imports Calcular_Ciclo_Periodo
#Region " Tradicional "
Friend NotInheritable Class SolicitudCambioMappingProfile

    ''' <summary>
    ''' The new plan's data comes straight from the DTO, except the fifth InformacionPlan argument,
    ''' which is always zero here whatever the DTO holds.
    ''' </summary>
    Public Shared Function Map(dto As SolicitudCambioDTO) As SolicitudCambio
        Dim informacionPlanNuevo As New InformacionPlan(dto.ClaveCarrera, dto.NombreCarrera, dto.ClavePlan, dto.Generacion, 0S, dto.TipoPeriodo)
        Dim solicitudCambio As New SolicitudCambio(dto.RpeAutoriza, dto.TipoCambio, dto.Guardado, informacionPlanNuevo)
        Return solicitudCambio
    End Function

    ''' <summary>
    ''' Makes one SolicitudCambio per DTO, in the same order. A Nothing list makes the For Each
    ''' throw NullReferenceException.
    ''' </summary>
    Friend Shared Function MapList(lDto As List(Of SolicitudCambioDTO)) As List(Of SolicitudCambio)
        Dim listReturn As New List(Of SolicitudCambio)
        For Each dto In lDto
            listReturn.Add(Map(dto))
        Next
        Return listReturn
    End Function

End Class

Public Module ComboBoxUtils
    ''' <summary>
    ''' The result always has one more entry than lista. The first entry is built from factory, then
    ''' each item gives one entry from its value and text selectors. For example, three items give
    ''' four options, and an empty list gives only the factory option.
    ''' </summary>
    Public Function GenerarListaCombobox(Of T)(lista As List(Of T), selectorValor As Func(Of T, Object), selectorTexto As Func(Of T, String), factory As Func(Of T)) As List(Of OpcionCbx(Of T))
        'Crear la primera opción usando la funcion factory
        Dim lbox As New List(Of OpcionCbx(Of T)) From {New OpcionCbx(Of T)(factory)}
        'Crear el resto de objetos necesarios
        For Each item As T In lista
            lbox.Add(New OpcionCbx(Of T)(selectorValor(item), selectorTexto(item), item))
        Next
        Return lbox
    End Function

End Module

Public Class AlumnoQuery
    Implements IAlumnoQuery
    Private ReadOnly _repository As AlumnoRepository

    Friend Sub New(repository As AlumnoRepository)
        _repository = repository
    End Sub
    ''' <summary>
    ''' Returns Nothing, not an empty list, when the student has no matching rows. More than one row
    ''' can come back, one per active career and plan match, and AlumnoService treats that case as
    ''' an error.
    ''' </summary>
    Friend Function GetAlumnos(claveUnica As String) As List(Of Alumno) Implements IAlumnoQuery.GetAlumnos
        Dim dt As DataTable = _repository.GetDatosAlumno(claveUnica)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
        Dim lstDto As List(Of AlumnoDTO) = MiniMapper.MapList(Of AlumnoDTO)(dt)
        Return AlumnoMappingProfile.MapList(lstDto)
    End Function
    ''' <summary>
    ''' claveUnica is handed to a repository parameter typed Long, so it has to convert to a number
    ''' at this call.
    ''' </summary>
    Friend Function GetActividad(claveUnica As String, cicloEscolar As CicloEscolar) As Actividad Implements IAlumnoQuery.GetActividad
        Dim dt As DataTable = _repository.GetActividad(claveUnica, cicloEscolar)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
        Dim lstDto = MiniMapper.MapList(Of ActividadDTO)(dt)
        ' Only the first row is read. The query's final SELECT has no FROM, so it returns exactly
        ' one row of two flags.
        Return ActividadMappingProfile.Map(lstDto(0))
    End Function
End Class

Friend Class AlumnoRepository
    Inherits SqlRepositoryBase
    Friend Sub New(connectionString As String)
        MyBase.New(connectionString)
    End Sub
    ''' <summary>
    ''' Rows come only from careers marked active (activo = 1) whose study plan also matches on
    ''' career, plan and specialization area. A student with no such plan gives zero rows.
    ''' </summary>
    Friend Function GetDatosAlumno(claveUnica As String) As DataTable
        Dim sql As String =
                       "SELECT 
                                      A.clave_unica
                                      ,CONCAT (A.apellido_paterno , ' ' , A.apellido_materno , ' ' + A.nombre) AS nombre_alumno
                                      ,AC.clave_carrera
                                      ,C.nombre AS nombre_carrera
                                      ,AC.clave_plan_estudios
                                      ,AC.generacion
                                 	 ,PE.clave_tipo_periodo
                                      ,AC.Clave_area_especializacion
                                      ,A.fotografia
                                      ,A.sexo	
                                  FROM 
                                      Alumnos A 
                                      INNER JOIN AlumnosCarreras AC ON AC.clave_unica = A.clave_unica
                                 	                                 AND AC.activo = 1
                                      INNER JOIN Carreras C ON C.clave_carrera = AC.clave_carrera
                                 	 INNER JOIN PlanesEstudios PE ON PE.clave_carrera = AC.clave_carrera
                                 								 AND PE.clave_plan_estudios = AC.clave_plan_estudios
                                 								 AND PE.Area_Especializacion = AC.Clave_area_especializacion
                                  WHERE  
                                      A.clave_unica = @clave_unica"

        Dim params As New Dictionary(Of String, Object) From {
            {"@clave_unica", claveUnica}
        }

        ' The second argument is False here because sql holds query text, while the calls in
        ' MateriasRepository that pass a stored procedure name pass True.
        Return _consultor.Ejecutar(sql, False, SqlHelper.Enumeradores.TipoResultado.DataTable, params)
    End Function
    Friend Function GetActividad(claveUnica As Long, cicloEscolar As CicloEscolar)
        ' CEOrdenados numbers every cycle and period pair from newest to oldest, first by cycle
        ' key and then by period order, so rn = 1 is the latest. CEVerificar keeps the pairs whose
        ' rn is no greater than that of the requested pair, which means the requested period and
        ' every later one. For example, if the request ranks at rn 3, the pairs at rn 1, 2 and 3
        ' are checked. If the requested pair does not exist, the subquery yields NULL, no rows
        ' pass the filter, and both flags come back as 0.
        Dim sql As String = ";WITH CEOrdenados AS
	                            (	
		                            SELECT 
		                             CE.clave_ciclo_escolar
		                            ,CE.periodo
		                            ,ROW_NUMBER() OVER (
			                            ORDER BY CE.clave_ciclo_escolar DESC, DP.orden DESC
		                             ) AS rn
		                            FROM CiclosEscolares CE
		                            INNER JOIN DetallesPeriodos DP ON DP.periodo = CE.periodo
	                            )
	                            ,CEVerificar AS
	                            (
		                            SELECT *
		                            FROM CEOrdenados
		                            WHERE rn <= (
			                            SELECT rn
			                            FROM CEOrdenados
			                            WHERE clave_ciclo_escolar = @ciclo
			                              AND periodo = @periodo
		                            )
	                            )
	                            SELECT 
                                CASE 
                                    WHEN EXISTS (
                                        SELECT 1
                                        FROM AlumnosPre_Inscripciones AP
                                        INNER JOIN CEVerificar CEV 
                                            ON CEV.clave_ciclo_escolar = AP.clave_ciclo_escolar
                                           AND CEV.periodo = AP.periodo
                                        WHERE AP.clave_unica = @clave_unica
                                    ) THEN 1 ELSE 0 
                                END AS preinscripciones_activas,

                                CASE 
                                    WHEN EXISTS (
                                        SELECT 1
                                        FROM AlumnosInscripciones AI
                                        INNER JOIN CEVerificar CEV 
                                            ON CEV.clave_ciclo_escolar = AI.clave_ciclo_escolar
                                           AND CEV.periodo = AI.periodo
                                        WHERE AI.clave_unica = @clave_unica
                                    ) THEN 1 ELSE 0 
                                END AS inscripciones_activas;"
        ' Ciclo and Periodo are needed together to locate the requested pair's rank in the query.
        Dim params As New Dictionary(Of String, Object) From {
            {"@clave_unica", claveUnica},
            {"@ciclo", cicloEscolar.Ciclo},
            {"@periodo", cicloEscolar.Periodo}
        }

        Return _consultor.Ejecutar(sql, False, SqlHelper.Enumeradores.TipoResultado.DataTable, params)
    End Function
End Class

Public Class MateriasQuery
    Implements IMateriasQuery
    Private ReadOnly _repository As MateriasRepository
    Friend Sub New(repository As MateriasRepository)
        _repository = repository
    End Sub
    ''' <summary>
    ''' Returns an empty list instead of Nothing when there are no rows, so callers can iterate the
    ''' result without checking for null.
    ''' </summary>
    Friend Function GetListSolicitudesMaterias(alumno As Alumno, carreraNueva As String, planNuevo As Short, cambioPendiente As Boolean) As List(Of SolicitudMateria) Implements IMateriasQuery.GetListSolicitudesMaterias
        Dim lstDto As DataTable = _repository.GetListMateriasSolicitud(alumno, carreraNueva, planNuevo, cambioPendiente)
        If lstDto Is Nothing OrElse lstDto.Rows.Count = 0 Then Return New List(Of SolicitudMateria)
        Dim dtoList = MiniMapper.MapList(Of SolicitudMateriaDTO)(lstDto)
        Dim materias As List(Of SolicitudMateria) = SolicitudMateriaMappingProfile.MapList(dtoList)
        Return materias
    End Function
    ''' <summary>
    ''' Follows the same rule as above: an empty table gives an empty list, never Nothing.
    ''' </summary>
    Friend Function GetListMateriasNuevaCarreraPlan(alumno As Alumno, claveCarreraNueva As String, planNuevo As Short) As List(Of MateriaNuevoPlan) Implements IMateriasQuery.GetListMateriasNuevaCarreraPlan
        Dim dt As DataTable = _repository.GetListMateriasNuevaCarreraPlan(alumno, claveCarreraNueva, planNuevo)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return New List(Of MateriaNuevoPlan)

        Dim lstDto As List(Of MateriaNuevoPlanDTO) = MiniMapper.MapList(Of MateriaNuevoPlanDTO)(dt)
        Dim materias As List(Of MateriaNuevoPlan) = MateriaNuevoPlanMappingProfile.MapList(lstDto)


        Return materias
    End Function


End Class

Friend Class MateriasRepository
    Inherits SqlRepositoryBase
    Friend Sub New(connectionString As String)
        MyBase.New(connectionString)
    End Sub
    ''' <summary>
    ''' The stored procedure receives the student's current career, plan, area and generation, the
    ''' target career and plan, and the pending-change flag.
    ''' </summary>
    Friend Function GetListMateriasSolicitud(alumno As Alumno, nuevaCarrera As String, nuevoPlan As Short, cambioPendiente As Boolean) As DataTable
        Dim sp As String = "sp_MateriasCambioCarreraPlan"


        Dim params As New Dictionary(Of String, Object) From {
            {"@cve_unica", alumno.ClaveUnica},
            {"@carrera", alumno.InformacionPlan.Carrera.Clave},
            {"@plan", alumno.InformacionPlan.Plan},
            {"@area_especializacion", alumno.InformacionPlan.AreaEspecializacion},
            {"@generacion", alumno.InformacionPlan.Generacion},
            {"@carrera_nueva", nuevaCarrera},
            {"@plan_nuevo", nuevoPlan},
            {"@cambio_pendiente", cambioPendiente}
        }
        ' The second argument is True because sp names a stored procedure rather than holding SQL
        ' text.
        Return _consultor.Ejecutar(sp, True, SqlHelper.Enumeradores.TipoResultado.DataTable, params)

    End Function

    ''' <summary>
    ''' Unlike the request above, this one sends neither the student key nor the generation. Only
    ''' the current career, plan and area are paired with the target career and plan.
    ''' </summary>
    Friend Function GetListMateriasNuevaCarreraPlan(alumno As Alumno, claveCarreraNueva As String, planNuevo As Short) As DataTable
        Dim sp As String = "Regresa_Plan_estudio_Revalidado"

        Dim params As New Dictionary(Of String, Object) From {
            {"@carrera", alumno.InformacionPlan.Carrera.Clave},
            {"@plan", alumno.InformacionPlan.Plan},
            {"@area_especializacion", alumno.InformacionPlan.AreaEspecializacion},
            {"@carrera_nueva", claveCarreraNueva},
            {"@plan_nuevo", planNuevo}
        }
        Return _consultor.Ejecutar(sp, True, SqlHelper.Enumeradores.TipoResultado.DataTable, params)
    End Function
End Class
#End Region
    
    Friend Class AlumnoService
    Implements IAlumnoService

    ''' <summary>
    ''' Set only in the constructor, and every lookup in this class goes through it.
    ''' </summary>
    Private ReadOnly Property _alumnoQuery As IAlumnoQuery
    Public Sub New(alumnoQuery As IAlumnoQuery)
        _alumnoQuery = alumnoQuery
    End Sub
    Public Function GetInfoAlumno(claveUnica As String) As AlumnoResponse Implements IAlumnoService.GetInfoAlumno
        Return GetAlumno(claveUnica)
    End Function

    ''' <summary>
    ''' Exactly one active plan gives Estado True with Alumno set. Zero plans, or more than one,
    ''' give Estado False with a warning and no Alumno.
    ''' </summary>
    Private Function GetAlumno(claveUnica As String) As AlumnoResponse
        Try
            Dim objetoRetorno As New AlumnoResponse
            Dim lAlumnos = _alumnoQuery.GetAlumnos(claveUnica)
            If lAlumnos Is Nothing OrElse lAlumnos.Count = 0 Then
                objetoRetorno.Mensaje = New Mensaje($"El alumno {claveUnica} no cuenta con ningún plan de estudios activo. " & "Favor de revisar la información del alumno en el sistema.", "ALUMNO SIN PLAN ACTIVO", MessageBoxIcon.Warning)
                objetoRetorno.Estado = False
                Return objetoRetorno
            ElseIf lAlumnos.Count > 1 Then
                ' The count is put into the message, so two active plans produce "cuenta con 2
                ' planes".
                objetoRetorno.Mensaje = New Mensaje($"El alumno {claveUnica} cuenta con {lAlumnos.Count} planes de estudios activos. " & "Favor de revisar la información del alumno en el sistema.", "ALUMNO CON MULTIPLES PLANE ACTIVOS", MessageBoxIcon.Warning)
                objetoRetorno.Estado = False
                Return objetoRetorno
            End If
            objetoRetorno.Alumno = lAlumnos(0)
            objetoRetorno.Estado = True
            Return objetoRetorno
        Catch ex As Exception
            ' Any failure, including one raised by the query or the database, is rethrown with the
            ' original kept as the inner exception.
            Throw New Exception($"Ocurrió error al obtener la información del alumno con clave única {claveUnica}. Inténtelo nuevamente o consulte con el administrador.", ex)
        End Try
    End Function

    ''' <summary>
    ''' The checks run in a fixed order: a missing result first, then enrollments, then
    ''' pre-enrollments. If both flags are set, only the enrollment message is returned. Estado is
    ''' True only when all three checks pass.
    ''' </summary>
    Public Function ValidateActividad(claveUnica As String, cicloEscolar As CicloEscolar) As Response Implements IAlumnoService.ValidateActividad
        Try
            Dim actividad = _alumnoQuery.GetActividad(claveUnica, cicloEscolar)
            Dim objetoRetorno As New Response
            ' GetActividad returns Nothing only when the table comes back empty, so this branch
            ' reports that the check could not be made rather than reporting a student state.
            If actividad Is Nothing Then
                objetoRetorno.Mensaje = New Mensaje($"No se pudo validar si el alumno tiene inscripciones y/o preinscripciones activas {claveUnica}. Inténtelo nuevamente o consulte con el administrador.", "ERROR", MessageBoxIcon.Error)
                objetoRetorno.Estado = False
                Return objetoRetorno
            End If
            If actividad.InscripcionesActivas Then
                objetoRetorno.Mensaje = New Mensaje("El alumno cuenta con inscripciones activas. Debe eliminarlas para poder realizar el proceso, o bien, cambiar el ciclo escolar en el que se aplicará el cambio.", "INSCRIPCIONES ACTIVAS", MessageBoxIcon.Warning)
                objetoRetorno.Estado = False
                Return objetoRetorno
            End If
            If actividad.PreinscripcionesActivas Then
                objetoRetorno.Mensaje = New Mensaje("El alumno cuenta con preinscripciones activas. Debe eliminarlas para poder realizar el proceso, o bien, cambiar el ciclo escolar en el que se aplicará el cambio.", "INSCRIPCIONES ACTIVAS", MessageBoxIcon.Warning)
                objetoRetorno.Estado = False
                Return objetoRetorno
            End If
            objetoRetorno.Estado = True
            Return objetoRetorno
        Catch ex As Exception
            Throw New Exception("Ocurrió error al validar si el alumno tiene inscripciones y/o preinscripciones activas. Inténtelo nuevamente o consulte con el administrador.", ex)
        End Try
    End Function
End Class
