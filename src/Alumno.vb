Public Class Alumno

    Public ReadOnly Property ClaveUnica As Long
    Public ReadOnly Property Nombre As String
    Public ReadOnly Property Sexo As String
    Public ReadOnly Property Fotografia As Byte()
    Public ReadOnly Property InformacionPlan As InformacionPlan

    ''' <summary>
    ''' The empty student, with an empty plan, kept while no student is loaded.
    ''' </summary>
    Public Sub New()
        Me.New(0, String.Empty, String.Empty, Nothing, New InformacionPlan)
    End Sub

    Public Sub New(claveUnica As Long, nombre As String, sexo As String, fotografia As Byte(), informacionPlan As InformacionPlan)
        _ClaveUnica = claveUnica
        _Nombre = nombre
        _Sexo = sexo
        _Fotografia = fotografia
        _InformacionPlan = informacionPlan
    End Sub

End Class
