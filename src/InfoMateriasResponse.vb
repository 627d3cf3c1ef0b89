''' <summary>
''' Extends Response with a list of SolicitudMateria and a list of MateriaNuevoPlan. Both start as
''' empty lists rather than Nothing, the getters hand back the stored list itself, and only code in
''' the same assembly can replace either list.
''' </summary>
Public Class InfoMateriasResponse
    Inherits Response

    Private _lSolicitudesMaterias As New List(Of SolicitudMateria)
    Private _lMateriasOpciones As New List(Of MateriaNuevoPlan)

    Public Property LSolicitudesMaterias As List(Of SolicitudMateria)
        Get
            Return _lSolicitudesMaterias
        End Get
        Friend Set(value As List(Of SolicitudMateria))
            _lSolicitudesMaterias = value
        End Set
    End Property

    Public Property LMateriasOpciones As List(Of MateriaNuevoPlan)
        Get
            Return _lMateriasOpciones
        End Get
        Friend Set(value As List(Of MateriaNuevoPlan))
            _lMateriasOpciones = value
        End Set
    End Property

End Class
