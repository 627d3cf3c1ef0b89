''' <summary>
''' Same teacher columns as ProfesorAutorizaDTO without the career, visible only inside the
''' assembly.
''' </summary>
Friend Class ProfesorDTO
    <MapFromAttribute("rpe")> Public Property Rpe As Long
    <MapFromAttribute("profesor")> Public Property Nombre As String
    <MapFromAttribute("cargo")> Public Property Descripcion As String
End Class
