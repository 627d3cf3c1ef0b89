''' <summary>
''' Row shape for a stored change request, with each property filled from the column named in its
''' MapFrom attribute. It holds the target career and plan, generation, change type, authorizing
''' rpe, period type and saved flag.
''' </summary>
Friend Class SolicitudCambioDTO

    <MapFromAttribute("clave_carrera")> Public Property ClaveCarrera As String
    <MapFromAttribute("nombre_carrera")> Public Property NombreCarrera As String
    <MapFromAttribute("clave_plan_estudios")> Public Property ClavePlan As Short
    <MapFromAttribute("generacion")> Public Property Generacion As Short
    <MapFromAttribute("clave_tipo_cambio")> Public Property TipoCambio As Short
    <MapFromAttribute("rpe_autoriza")> Public Property RpeAutoriza As Long
    <MapFromAttribute("clave_tipo_periodo")> Public Property TipoPeriodo As Short
    <MapFromAttribute("guardado")> Public Property Guardado As Boolean

End Class
