''' <summary>
''' One option of a combobox: the value bound as ValueMember, the text shown as DisplayMember and
''' the item it stands for.
''' </summary>
Public Class OpcionCbx(Of T)

    Public ReadOnly Property Valor As Object
    Public ReadOnly Property Texto As String
    Public ReadOnly Property Item As T

    ''' <summary>
    ''' The "nothing chosen" option: Valor -1, empty text, and the empty item the factory builds.
    ''' </summary>
    Public Sub New(factory As Func(Of T))
        Me.New(-1, String.Empty, factory())
    End Sub

    Public Sub New(valor As Object, texto As String, item As T)
        _Valor = valor
        _Texto = texto
        _Item = item
    End Sub

    Public Overrides Function ToString() As String
        Return Texto
    End Function

End Class
