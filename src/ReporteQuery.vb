''' <summary>
''' Fetches the faculty name from ReporteRepository, returning an empty string when no table or no
''' rows come back, and otherwise the nombre column of the first row.
''' </summary>
Public Class ReporteQuery
    Implements IReporteQuery

    Private ReadOnly _repository As ReporteRepository

    Friend Sub New(repository As ReporteRepository)
        Me._repository = repository
    End Sub

    Friend Function GetNombreFacultad() As String Implements IReporteQuery.GetNombreFacultad

        Dim dtNombreFacultad As DataTable = _repository.GetNombreFacultad()

        If (dtNombreFacultad Is Nothing OrElse dtNombreFacultad.Rows.Count = 0) Then
            Return ""
        End If

        Return CType(dtNombreFacultad.Rows(0)("nombre"), String)

    End Function

End Class
