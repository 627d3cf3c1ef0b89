' Wraps the database calls behind a student's change of career or study plan, keyed by the
' student's clave unica. Each method builds a dictionary of named parameters and passes it, with a
' stored procedure name and True, to the inherited _consultor. The inline-SQL repositories pass
' False instead. Results are returned unchanged as DataTables, except for the bulk insert, which
' returns a Boolean. Rows written by SaveSolicitudesCambioPendientes carry clave_tipo_cambio and
' procesado columns, the same values DeleteSolicitudesCambioPendientes filters on.
Imports SqlHelper

Friend Class CambiosRepository
    Inherits SqlRepositoryBase

    'Declaraciones
    '************************************************

    Friend Sub New(connectionString As String)
        ' The base constructor creates the ConsultorSQL that every method in this class uses, so
        ' one instance holds one connection string for its whole life.
        MyBase.New(connectionString)
    End Sub

    'Metodos de consulta
    '************************************************
    ''' <summary>
    ''' Return the cambio de carrera first where nothing has been processed to be able to modify it
    ''' </summary>
    ''' <param name="claveUnica"></param>
    ''' <returns></returns>
    Friend Function GetSolicitudesCambioPendientes(claveUnica As Int64) As DataTable

        ' The result of Ejecutar is returned without checking for missing or empty tables, so
        ' callers must handle those cases themselves.
        Dim consultaEjecutar As String = "Regresa_Datos_Cambio_Carrera2"
        Dim parametros As New Dictionary(Of String, Object)
        parametros.Add("@clave_unica", claveUnica)

        Return _consultor.Ejecutar(consultaEjecutar, True, SqlHelper.Enumeradores.TipoResultado.DataTable, parametros)

    End Function

    ''' <summary>
    ''' Saves a temp table into the database for later processing
    ''' </summary>
    ''' <param name="dtSolicitudesMaterias"></param>
    Friend Function SaveSolicitudesCambioPendientes(dtSolicitudesMaterias As DataTable) As Boolean
        ' Every entry maps a column to the same name, so the DataTable passed in must use exactly
        ' these 31 destination column names. Renaming a column in the table or the caller means
        ' editing both sides of its entry here.
        Dim columnMap As New Dictionary(Of String, String) _
        From {
            {"clave_unica", "clave_unica"},
            {"clave_materia", "clave_materia"},
            {"clave_ciclo_escolar", "clave_ciclo_escolar"},
            {"periodo", "periodo"},
            {"clave_materia_revalidada", "clave_materia_revalidada"},
            {"calificacion", "calificacion"},
            {"clave_tipo_cambio", "clave_tipo_cambio"},
            {"clave_plan_estudios_nuevo", "clave_plan_estudios_nuevo"},
            {"clave_carrera_nueva", "clave_carrera_nueva"},
            {"procesado", "procesado"},
            {"generacion", "generacion"},
            {"rpe_profesor_autoriza", "rpe_profesor_autoriza"},
            {"nivel", "nivel"},
            {"calificacion_original", "calificacion_original"},
            {"fecha_proceso", "fecha_proceso"},
            {"fecha_acta", "fecha_acta"},
            {"fecha_entrega_calificaciones", "fecha_entrega_calificaciones"},
            {"rpe_autoriza", "rpe_autoriza"},
            {"clave_tipo_examen", "clave_tipo_examen"},
            {"numero_oportunidad", "numero_oportunidad"},
            {"clave_grupo", "clave_grupo"},
            {"rpe_profesor", "rpe_profesor"},
            {"numero_acta", "numero_acta"},
            {"estado_materia", "estado_materia"},
            {"numero_asistencias", "numero_asistencias"},
            {"modifico", "modifico"},
            {"id_tipo_modalidad", "id_tipo_modalidad"},
            {"mesregularizacion", "mesregularizacion"},
            {"id_modalidad_sd", "id_modalidad_sd"},
            {"clave_tipo_autorizacion", "clave_tipo_autorizacion"},
            {"tipo_registro_kardex", "tipo_registro_kardex"}
        }

        ' The Boolean from BulkInsert is returned as is, and no Try block is present, so any
        ' exception it raises reaches the caller.
        Return _consultor.BulkInsert("Cambios_Carrera_Plan_x_Procesar", dtSolicitudesMaterias, columnMap)

    End Function

    ''' <summary>
    ''' Delete data from Cambios_Carrera_Plan_x_Procesar table. Which has not been processed yet
    ''' (procesado = 0) for the given tipo de cambio
    ''' </summary>
    ''' <param name="claveUnica"></param>
    ''' <param name="tipoCambio"></param>
    ''' <returns></returns>
    Friend Function DeleteSolicitudesCambioPendientes(claveUnica As Int64,
                                                      tipoCambio As enumeradores.TIPO_CAMBIO) As DataTable

        ' The clave unica here is Int64, while ProcessCambioCarreraPlan and SendCorreoInformativo
        ' take it as a String.
        Dim consultaEjecutar As String = "Elimina_Cambios_Carrera_Plan_x_Procesar2"
        Dim parametros As New Dictionary(Of String, Object)
        parametros.Add("@clave_unica", claveUnica)
        parametros.Add("@clave_tipo_cambio", tipoCambio)
        ' Because procesado is fixed at 0, callers cannot use this method to remove rows whose
        ' procesado value is anything else.
        parametros.Add("@procesado", 0)

        Return _consultor.Ejecutar(consultaEjecutar, True, SqlHelper.Enumeradores.TipoResultado.DataTable, parametros)

    End Function

    ''' <summary>
    ''' Calls a stores procedure to start processing data on alumnos table to change its plan. Change degree process
    ''' </summary>
    ''' <param name="claveUnica"></param>
    ''' <param name="informacionPlanActual"></param>
    ''' <param name="informacionNuevoPlan"></param>
    ''' <returns></returns>
    Friend Function ProcessCambioCarreraPlan(claveUnica As String,
                                             informacionPlanActual As InformacionPlan,
                                             informacionNuevoPlan As InformacionPlan,
                                             tipoIngreso As Short) As DataTable

        ' Both InformacionPlan arguments and their Carrera members must be non-null, or the
        ' dereferences below throw NullReferenceException before the procedure runs. @generacion
        ' is taken only from the new plan.
        Dim consultaEjecutar As String = "Actualiza_Cambios_Carrera_Plan2"
        Dim parametros As New Dictionary(Of String, Object)
        parametros.Add("@clave_unica", claveUnica)
        parametros.Add("@carrera", informacionPlanActual.Carrera.Clave)
        parametros.Add("@plan", informacionPlanActual.Plan)
        parametros.Add("@carrera_nueva", informacionNuevoPlan.Carrera.Clave)
        parametros.Add("@plan_nuevo", informacionNuevoPlan.Plan)
        parametros.Add("@generacion", informacionNuevoPlan.Generacion)
        parametros.Add("@tipo_ingreso", tipoIngreso)


        Return _consultor.Ejecutar(consultaEjecutar, True, SqlHelper.Enumeradores.TipoResultado.DataTable, parametros)

    End Function

    ''' <summary>   
    ''' Sends an email to the alumno and academic coordinator with the info from the change of degree process
    ''' </summary>
    Friend Function SendCorreoInformativo(str_clave_unica As String,
                                         nombre As String,
                                         correo As String,
                                         ciclo As String,
                                         periodo As String,
                                         autorizo As String,
                                         hubo_cambios As Short,
                                         plan As Short,
                                         planNuevo As Short,
                                         generacion As Short,
                                         tipoProceso As Short,
                                         nombreCarrera As String,
                                         nombreCarreraNuevo As String) As DataTable

        ' Parameter names do not follow the argument names: str_clave_unica goes as @clave and
        ' correo as @email_envio. correo must not be Nothing, because Trim is called on it. The
        ' other strings are passed untrimmed.
        Dim consultaEjecutar As String = "Enviar_Correo_Informativo"
        Dim parametros As New Dictionary(Of String, Object)
        parametros.Add("@clave", str_clave_unica)
        parametros.Add("@email_envio", correo.Trim)
        parametros.Add("@alumno", nombre)
        parametros.Add("@ciclo", ciclo)
        parametros.Add("@periodo", periodo)
        parametros.Add("@autorizo", autorizo)
        parametros.Add("@hubo_cambios", hubo_cambios)
        parametros.Add("@plan", plan)
        parametros.Add("@planNuevo", planNuevo)
        parametros.Add("@generacion", generacion)
        parametros.Add("@tipoProceso", tipoProceso)
        parametros.Add("@nombreCarrera", nombreCarrera)
        parametros.Add("@nombreCarreraNuevo", nombreCarreraNuevo)

        Return _consultor.Ejecutar(consultaEjecutar, True, SqlHelper.Enumeradores.TipoResultado.DataTable, parametros)

    End Function

End Class
