Public Class Profesor

    Public ReadOnly Property Rpe As Long
    Public ReadOnly Property Nombre As String
    Public ReadOnly Property Descripcion As String

    ''' <summary>
    ''' The empty teacher, as a query returns it when no row is found.
    ''' </summary>
    Public Sub New()
        Me.New(-1, String.Empty, String.Empty)
    End Sub

    Public Sub New(rpe As Long, nombre As String, descripcion As String)
        _Rpe = rpe
        _Nombre = nombre
        _Descripcion = descripcion
    End Sub

End Class
