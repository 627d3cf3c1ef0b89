' Gives each derived repository its own ConsultorSQL, built from the connection string passed to
' its constructor.
Imports SqlHelper

Public MustInherit Class SqlRepositoryBase
    Protected ReadOnly _consultor As ConsultorSQL

    Protected Sub New(connectionString As String)
        _consultor = New ConsultorSQL(connectionString)
    End Sub
End Class
