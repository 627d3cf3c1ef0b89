Public Class Materia

    Public ReadOnly Property Clave As Integer
    Public ReadOnly Property Nombre As String
    Public ReadOnly Property Nivel As Short

    ''' <summary>
    ''' The empty subject: Clave -1 stands for "no subject chosen".
    ''' </summary>
    Public Sub New()
        Me.New(-1, String.Empty, 0)
    End Sub

    Public Sub New(clave As Integer, nombre As String, nivel As Short)
        _Clave = clave
        _Nombre = nombre
        _Nivel = nivel
    End Sub

End Class

''' <summary>
''' A subject of the new plan, offered as a revalidation option. ClaveMateriaOriginal is the subject
''' of the current plan it is equivalent to, -1 when none.
''' </summary>
Public Class MateriaNuevoPlan
    Inherits Materia

    Public ReadOnly Property ClaveMateriaOriginal As Integer

    Public Sub New()
        ClaveMateriaOriginal = -1
    End Sub

    Public Sub New(clave As Integer, nombre As String, nivel As Short, claveMateriaOriginal As Integer)
        MyBase.New(clave, nombre, nivel)
        Me.ClaveMateriaOriginal = claveMateriaOriginal
    End Sub

    ''' <summary>
    ''' Text of the option in the grid's combobox; empty for the empty subject.
    ''' </summary>
    Public ReadOnly Property NombreMostrar As String
        Get
            Return If(Clave = -1, String.Empty, $"{Clave} - {Nombre}")
        End Get
    End Property

End Class

''' <summary>
''' One kardex record of the student: a subject with the grade of one attempt and its record data.
''' </summary>
Public Class MateriaKardex
    Inherits Materia

    Public Property Calificacion As String = String.Empty
    Public Property Oportunidad As Short
    Public Property TipoExamen As New TipoExamen
    Public Property Ciclo As String = String.Empty
    Public Property Periodo As String = String.Empty
    Public Property Grupo As String
    Public Property RpeProfesor As Integer
    Public Property FechaActa As Date
    Public Property FechaEntregaCalificaciones As Date
    Public Property NumeroActa As Nullable(Of Long)
    Public Property EstadoMateria As String
    Public Property NumeroAsistencias As Short
    Public Property IdTipoModalidad As Short
    Public Property Mesregularizacion As Short
    Public Property IdModalidadSd As Short
    Public Property ClaveTipoAutorizacion As Short
    Public Property TipoRegistroKardex As Short

    Public Sub New()
    End Sub

    Public Sub New(clave As Integer, nombre As String, nivel As Short)
        MyBase.New(clave, nombre, nivel)
    End Sub

    ''' <summary>
    ''' A numeric grade of 6 or more, the passing mark on the 0 to 10 scale.
    ''' </summary>
    Public ReadOnly Property Aprobada As Boolean
        Get
            Dim valor As Double
            Return Double.TryParse(Calificacion, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, valor) AndAlso valor >= 6
        End Get
    End Property

End Class
