' Builds the people lookups used around a change of career. One lookup is a stored procedure for
' authorising teachers. The others are inline SQL queries for the current coordinator, the
' school-services secretary and a joined e-mail list of a faculty's authorities. Each query
' restricts assignments to those whose fecha_inicio to fecha_termino range contains GETDATE(), so
' results depend on the server clock. Every method returns the DataTable from _consultor without
' interpreting it, and ProfesoresQuery does the mapping.
Imports SqlHelper

Friend Class ProfesoresRepository
    Inherits SqlRepositoryBase

    'Declaraciones
    '************************************************

    Friend Sub New(connectionString As String)
        MyBase.New(connectionString)
    End Sub

    'Metodos de consulta
    '************************************************

    ''' <summary>
    ''' Return all the teachers wich are automatically eligible to authorize change of Carrera/plan process
    ''' </summary>
    ''' <param name="tipoGrupo"></param>
    ''' <param name="carrera"></param>
    ''' <returns></returns>
    Friend Function GetProfesoresAutorizan(tipoGrupo As String, carrera As String) As DataTable

        ' This is a stored procedure call (True), unlike the inline queries below.
        Dim consultaEjecutar As String = "Regresa_Profesores_Autorizan2"
        Dim parametros As New Dictionary(Of String, Object)
        parametros.Add("@tipoGrupo", tipoGrupo)
        parametros.Add("@carrera", carrera)

        Return _consultor.Ejecutar(consultaEjecutar, True, SqlHelper.Enumeradores.TipoResultado.DataTable, parametros)

    End Function

    Friend Function GetCoordinadorCarrera(facultad As String, carrera As String) As DataTable

        ' The profesor name is built with + concatenation. Under SQL Server's default null
        ' handling, a NULL abreviatura or surname makes the whole name NULL. The method parameter
        ' carrera is bound under the name @carrera_nueva.
        Dim consultaEjecutar As String = "SELECT 
	                            	 B.rpe_profesor AS rpe
	                                ,P.abreviatura + ' ' + P.nombre + ' ' + P.apellido_paterno + ' ' + P.apellido_materno AS profesor
	                                ,A.nombre_autoridad_cargo AS cargo
	                            FROM 
	                            	AutoridadesCargos A
	                            	INNER JOIN AutoridadesXCargos B On A.id_autoridad_cargo = B.id_autoridad_cargo
	                            	INNER JOIN Profesores P On P.rpe_profesor = B.rpe_profesor
	                            WHERE 
	                            	A.clave_entidad = @facultad
	                            	And clave_carrera = @carrera_nueva
	                            	And GETDATE() BETWEEN B.fecha_inicio And  B.fecha_termino"

        Dim parametros As New Dictionary(Of String, Object)
        parametros.Add("@facultad", facultad)
        parametros.Add("@carrera_nueva", carrera)

        Return _consultor.Ejecutar(consultaEjecutar, False, SqlHelper.Enumeradores.TipoResultado.DataTable, parametros)

    End Function

    ''' <summary>
    ''' Looks for the secretario de servicios escolares who is responsible for changes in heja
    ''' </summary>
    ''' <returns></returns>
    Friend Function GetSecretariosServiciosEscolares() As DataTable

        ' The LEFT JOINs keep assignments that lack a matching Profesores or AutoridadesCargos
        ' row, and their profesor or cargo then come back NULL. DISTINCT removes duplicate rows.
        ' The name puts the surnames first, unlike the coordinator query.
        Dim consultaEjecutar As String = "SELECT DISTINCT 
                                       AXC.rpe_profesor AS rpe
	                                   ,P.apellido_paterno + ' ' + P.apellido_materno + ' ' + P.nombre  AS profesor
	                                   ,AC.nombre_autoridad_cargo AS cargo
                                  FROM  
                                        AutoridadesXCargos AS AXC 
                                        LEFT JOIN Profesores AS P ON AXC.rpe_profesor = P.rpe_profesor 
                                        LEFT JOIN AutoridadesCargos AC on AC.id_autoridad_cargo = AXC.id_autoridad_cargo
                                  WHERE  
                                        autoriza_permisos = 1 and AXC.id_autoridad_cargo  = 9
	                                    AND GETDATE() BETWEEN fecha_inicio AND fecha_termino"

        Return _consultor.Ejecutar(consultaEjecutar, False, SqlHelper.Enumeradores.TipoResultado.DataTable, Nothing)

    End Function

    Friend Function GetCorreosProfesores(idFacultad As String) As DataTable

        ' The inner SELECT prefixes each distinct address with '; ', FOR XML PATH with TYPE and
        ' value joins them into one NVARCHAR, and STUFF deletes one character at position 1. For
        ' example, '; x; y' becomes ' x; y'. The outer SELECT has no FROM, so it always returns
        ' exactly one row, and emails is NULL when nothing matches.
        Dim consultaEjecutar As String = "SELECT 
                                  STUFF((
                                      SELECT DISTINCT '; ' + PDP2.email_jalvivio
                                      FROM ProfesoresDatosParticulares PDP2
                                      INNER JOIN AutoridadesXCargos AXC2  
                                          ON PDP2.rpe_profesor = AXC2.rpe_profesor
                                          AND GETDATE() BETWEEN AXC2.fecha_inicio AND AXC2.fecha_termino   
                                      INNER JOIN AutoridaDESCargos ADC2 
                                          ON ADC2.id_autoridad_cargo = AXC2.id_autoridad_cargo
                                          AND ADC2.clave_entidad = @facultad
                                          AND ADC2.id_autoridad_cargo IN (6,7,8)
                                      FOR XML PATH(''), TYPE
                                  ).VALUE('.', 'NVARCHAR(MAX)'), 1, 1, '') AS emails;"

        Dim parametros As New Dictionary(Of String, Object)
        parametros.Add("@facultad", idFacultad)

        Return _consultor.Ejecutar(consultaEjecutar, False, SqlHelper.Enumeradores.TipoResultado.DataTable, parametros)

    End Function


End Class
