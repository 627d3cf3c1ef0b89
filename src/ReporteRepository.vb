' Reads the nombre column of every row in the Facultad table with an inline, parameterless query.
Imports SqlHelper

Public Class ReporteRepository
    Inherits SqlRepositoryBase

    Friend Sub New(connectionString As String)
        MyBase.New(connectionString)
    End Sub

    Friend Function GetNombreFacultad() As DataTable
        Dim consultaEjecutar As String = "SELECT nombre FROM Facultad"
        Return _consultor.Ejecutar(consultaEjecutar, False, SqlHelper.Enumeradores.TipoResultado.DataTable, Nothing)
    End Function

End Class
