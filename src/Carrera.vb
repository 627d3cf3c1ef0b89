Public Class Carrera

    Public ReadOnly Property Clave As String
    Public ReadOnly Property Nombre As String

    ''' <summary>
    ''' The empty career: no key and no name.
    ''' </summary>
    Public Sub New()
        Me.New(String.Empty, String.Empty)
    End Sub

    Public Sub New(clave As String, nombre As String)
        _Clave = clave
        _Nombre = nombre
    End Sub

End Class
