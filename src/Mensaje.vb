''' <summary>
''' Text, title and icon of a message box the view shows. The empty message has no text, so a
''' Response holding it has no message to show.
''' </summary>
Public Class Mensaje

    Public ReadOnly Property Texto As String
    Public ReadOnly Property Titulo As String
    Public ReadOnly Property Icono As MessageBoxIcon

    Public Sub New()
        Me.New(String.Empty, String.Empty, MessageBoxIcon.None)
    End Sub

    Public Sub New(texto As String, titulo As String, icono As MessageBoxIcon)
        _Texto = texto
        _Titulo = titulo
        _Icono = icono
    End Sub

End Class
