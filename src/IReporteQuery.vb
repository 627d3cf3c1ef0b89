''' <summary>
''' Reads the faculty name as a single string for reports.
''' </summary>
Interface IReporteQuery
    Function GetNombreFacultad() As String
End Interface
