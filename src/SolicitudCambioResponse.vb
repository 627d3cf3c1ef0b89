''' <summary>
''' Extends Response with one SolicitudCambio. The parameterless constructor starts it as an empty
''' SolicitudCambio rather than Nothing, and only code in the same assembly can replace it.
''' </summary>
Public Class SolicitudCambioResponse
    Inherits Response

    Private _solicitudCambio As SolicitudCambio

    Public Sub New()
        _solicitudCambio = New SolicitudCambio
    End Sub

    Public Sub New(solicitudCambio As SolicitudCambio, mensaje As Mensaje, estado As Boolean)
        MyBase.New(mensaje, estado)
        _solicitudCambio = solicitudCambio
    End Sub

    Public Property SolicitudCambio As SolicitudCambio
        Get
            Return _solicitudCambio
        End Get
        Friend Set(value As SolicitudCambio)
            _solicitudCambio = value
        End Set
    End Property


End Class
