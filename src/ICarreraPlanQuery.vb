''' <summary>
''' Reads all careers and, for a given career key, its plan numbers.
''' </summary>
Interface ICarreraPlanQuery
    Function GetCarreras() As List(Of Carrera)
    Function GetPlanesEstudios(carrera As String) As List(Of Short)
End Interface
