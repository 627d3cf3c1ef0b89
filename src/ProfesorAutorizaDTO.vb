''' <summary>
''' Teacher row mapped by column name: rpe, name, position, plus the career key.
''' </summary>
Public Class ProfesorAutorizaDTO
    <MapFromAttribute("rpe")> Public Property Rpe As Long
    <MapFromAttribute("profesor")> Public Property Nombre As String
    <MapFromAttribute("cargo")> Public Property Descripcion As String
    <MapFromAttribute("clave_carrera")> Public Property ClaveCarrera As String
End Class
