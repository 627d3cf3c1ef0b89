' Fills a report view for one career or plan change request. The presenter builds its own report
' service from a connection string and keeps the student, faculty and request it was given. It
' produces the report only when the view raises LoadReporte, passing the data source and
' parameters to the view in one ShowReporte call.
Imports Microsoft.Reporting.WinForms

Public Class ReportePresenter
    Implements IReportePresenter

    Private ReadOnly _reporteService As IReporteService
    Private ReadOnly _view As IReporteView
    Private ReadOnly _alumno As Alumno
    Private ReadOnly _facultad As String
    Private ReadOnly _solicitudCambio As SolicitudCambio

    ''' <summary>
    ''' The report service needs both a report query and a teacher query, each over its own
    ''' repository. The handler is attached last, so every field is already set if the view raises
    ''' LoadReporte.
    ''' </summary>
    Sub New(ByVal view As IReporteView, connectionString As String, alumno As Alumno, solicitudCambio As SolicitudCambio, facultad As String)

        Dim reporteRepository As New ReporteRepository(connectionString)
        Dim reporteQuery As New ReporteQuery(reporteRepository)
        Dim profesoresRepository As New ProfesoresRepository(connectionString)
        Dim profesoresQuery As New ProfesoresQuery(profesoresRepository)
        _reporteService = New ReporteService(reporteQuery, profesoresQuery)
        _view = view
        _alumno = alumno
        _facultad = facultad
        _solicitudCambio = solicitudCambio
        AddHandler _view.LoadReporte, AddressOf LoadReporte
    End Sub

    ''' <summary>
    ''' The report rows come only from the request's subject list. The parameters combine the
    ''' student, the faculty, the request's plan information and its change type.
    ''' </summary>
    Public Sub LoadReporte() Implements IReportePresenter.LoadReporte
        Dim reportDataSource As ReportDataSource = _reporteService.GetReporteCambiosCarreraPlan(_solicitudCambio.LSolicitudesMaterias)
        Dim reportParameters As List(Of ReportParameter) = _reporteService.GetParametrosReporte(_alumno, _facultad, _solicitudCambio.InformacionPlan, _solicitudCambio.TipoCambio)
        _view.ShowReporte(reportDataSource, reportParameters)
    End Sub
End Class
