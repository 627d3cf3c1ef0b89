''' <summary>
''' For a student and a target career and plan, returns the subject requests and the new plan's
''' subjects; cambioPendiente flags an already pending change.
''' </summary>
Public Interface IMateriasQuery
    Function GetListSolicitudesMaterias(
        ByVal alumno As Alumno,
        ByVal carreraNueva As String,
        ByVal planNuevo As Short,
        ByVal cambioPendiente As Boolean) As List(Of SolicitudMateria)

    Function GetListMateriasNuevaCarreraPlan(
        ByVal alumno As Alumno,
        ByVal claveCarreraNueva As String,
        ByVal planNuevo As Short
    ) As List(Of MateriaNuevoPlan)

End Interface
