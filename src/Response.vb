' Wraps each facade result in one envelope: a message plus a success flag, with subclasses that
' add a single payload each (an option list, a student, a school cycle, or a map of subject
' options). The setters are Friend, so only code in the same assembly fills a response. The
' presenter reads Estado to decide whether to use the payload and HayMensaje to decide whether to
' show the message, and those checks are independent: a successful response can still carry a
' message.
Imports Calcular_Ciclo_Periodo

Public Class Response
    Private _mensaje As Mensaje
    Private _estado As Boolean

    Public Property Mensaje As Mensaje
        Get
            Return _mensaje
        End Get
        Friend Set(value As Mensaje)
            _mensaje = value
        End Set
    End Property

    Public Property Estado As Boolean
        Get
            Return _estado
        End Get
        Friend Set(value As Boolean)
            _estado = value
        End Set
    End Property

    ''' <summary>
    ''' Also covers a Nothing message passed to the two-argument constructor, as well as a message
    ''' with empty text.
    ''' </summary>
    Public ReadOnly Property HayMensaje As Boolean
        Get
            Return _mensaje IsNot Nothing AndAlso Not String.IsNullOrEmpty(_mensaje.Texto)
        End Get
    End Property

    ''' <summary>
    ''' Defaults to failure with an empty Mensaje instance, so a response that is never filled in
    ''' reads as unsuccessful rather than throwing on access.
    ''' </summary>
    Public Sub New()
        _mensaje = New Mensaje()
        _estado = False
    End Sub

    Public Sub New(mensaje As Mensaje, estado As Boolean)
        _mensaje = mensaje
        _estado = estado
    End Sub
End Class

Public Class OpcionesResponse(Of T)
    Inherits Response

    Private _lOpciones As List(Of OpcionCbx(Of T))
    Public Property LOpciones As List(Of OpcionCbx(Of T))
        Get
            Return _lOpciones
        End Get
        Friend Set(value As List(Of OpcionCbx(Of T)))
            _lOpciones = value
        End Set
    End Property
End Class

Public Class AlumnoResponse
    Inherits Response

    Private _alumno As Alumno
    Public Property Alumno As Alumno
        Get
            Return _alumno
        End Get
        Friend Set(value As Alumno)
            _alumno = value
        End Set
    End Property

End Class

Public Class CicloEscolarResponse
    Inherits Response

    Private _cicloEscolar As CicloEscolar
    Public Property CicloEscolar As CicloEscolar
        Get
            Return _cicloEscolar
        End Get
        Friend Set(value As CicloEscolar)
            _cicloEscolar = value
        End Set
    End Property
End Class

Public Class OpcionesPorMateriaResponse
    Inherits Response

    ''' <summary>
    ''' The presenter hands this whole dictionary to the view to fill the revalidation choices; it
    ''' never reads individual entries itself.
    ''' </summary>
    Private _dictMateriasOpciones As Dictionary(Of Integer, List(Of MateriaNuevoPlan))
    Public Property DictMateriasOpciones As Dictionary(Of Integer, List(Of MateriaNuevoPlan))
        Get
            Return _dictMateriasOpciones
        End Get
        Friend Set(value As Dictionary(Of Integer, List(Of MateriaNuevoPlan)))
            _dictMateriasOpciones = value
        End Set
    End Property

End Class
