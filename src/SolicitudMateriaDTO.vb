''' <summary>
''' Row shape for one subject in a change request, filled column by column through MapFrom
''' attributes. It pairs the subject's key, name and level with those of its revalidated
''' counterpart. It also carries the record details: grade as text, cycle, period, group, exam type,
''' teacher rpe, record and grade-delivery dates, attempt number, subject state, Mesregularizacion,
''' modality and authorization codes, register type and attendance count. NumeroActa is the only
''' Nullable property, so it alone can hold no value; the other numeric and date properties are
''' plain value types.
''' </summary>
Friend Class SolicitudMateriaDTO
    <MapFromAttribute("clave_materia")> Public Property Clave As Integer
    <MapFromAttribute("nombre")> Public Property Nombre As String

    <MapFromAttribute("clave_materia_revalidada")> Public Property ClaveRevalidada As Integer
    <MapFromAttribute("nombre_revalidada")> Public Property NombreRevalidada As String
    <MapFromAttribute("nivel_revalidada")> Public Property NivelRevalidada As Short
    <MapFromAttribute("nivel")> Public Property Nivel As Short


    <MapFromAttribute("calificacion")> Public Property Calificacion As String
    <MapFromAttribute("clave_ciclo_escolar")> Public Property Ciclo As String
    <MapFromAttribute("periodo")> Public Property Periodo As String
    <MapFromAttribute("clave_grupo")> Public Property Grupo As String
    <MapFromAttribute("clave_tipo_examen")> Public Property ClaveTipoExamen As Short
    <MapFromAttribute("nombre_tipo_examen")> Public Property NombreTipoExamen As String
    <MapFromAttribute("rpe_profesor")> Public Property RpeProfesor As Integer
    <MapFromAttribute("fecha_acta")> Public Property FechaActa As Date
    <MapFromAttribute("fecha_entrega_calificaciones")> Public Property FechaEntregaCalificaciones As Date
    <MapFromAttribute("numero_oportunidad")> Public Property Oportunidad As Short
    <MapFromAttribute("estado_materia")> Public Property EstadoMateria As String
    <MapFromAttribute("mesregularizacion")> Public Property Mesregularizacion As Short
    <MapFromAttribute("numero_acta")> Public Property NumeroActa As Nullable(Of Long)
    <MapFromAttribute("id_modalidad_sd")> Public Property IdModalidadSd As Short
    <MapFromAttribute("clave_tipo_autorizacion")> Public Property ClaveTipoAutorizacion As Short
    <MapFromAttribute("tipo_registro_kardex")> Public Property TipoRegistroKardex As Short
    <MapFromAttribute("numero_asistencias")> Public Property NumeroAsistencias As Short
    <MapFromAttribute("id_tipo_modalidad")> Public Property IdTipoModalidad As Short
End Class
