''' <summary>
''' Career, study plan and generation of a student or of a request. Plan -1 means no plan chosen.
''' </summary>
Public Class InformacionPlan

    Public Property Carrera As Carrera
    Public Property Plan As Short
    Public Property Generacion As Short
    Public Property AreaEspecializacion As Short
    Public Property TipoPeriodo As Short

    Public Sub New()
        Me.New(New Carrera, -1)
    End Sub

    Public Sub New(carrera As Carrera, plan As Short)
        Me.Carrera = carrera
        Me.Plan = plan
    End Sub

    Public Sub New(claveCarrera As String, nombreCarrera As String, plan As Short, generacion As Short, areaEspecializacion As Short, tipoPeriodo As Short)
        Me.New(New Carrera(claveCarrera, nombreCarrera), plan)
        Me.Generacion = generacion
        Me.AreaEspecializacion = areaEspecializacion
        Me.TipoPeriodo = tipoPeriodo
    End Sub

    Public Sub ResetCarrera()
        Carrera = New Carrera
    End Sub

    Public Sub ResetPlan()
        Plan = -1
    End Sub

End Class
