Imports Microsoft.Reporting.WinForms
Partial Friend Class FReporte
    Implements IReporteView

    Public Sub New()

        ' Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub
    Dim _presenter As IReportePresenter
    ''' <summary>
    ''' This constructor creates the presenter before Load fires, so LoadReporte has a listener. The
    ''' parameterless one leaves _presenter empty.
    ''' </summary>
    Public Sub New(connectionString As String, alumno As Alumno, solicitudCambio As SolicitudCambio, facultad As String)

        ' Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()
        _presenter = New ReportePresenter(Me, connectionString, alumno, solicitudCambio, facultad)
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().


    End Sub

    Private Sub FReporte_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        RaiseEvent LoadReporte()
    End Sub

    Public Event LoadReporte() Implements IReporteView.LoadReporte

    Public Sub ShowReporte(reporte As ReportDataSource, parametros As System.Collections.Generic.List(Of Microsoft.Reporting.WinForms.ReportParameter)) Implements IReporteView.ShowReporte
        ' Clearing first drops the two data sources set in the designer, so only the supplied one
        ' is bound when the report refreshes.
        ReportViewer1.LocalReport.DataSources.Clear()
        ReportViewer1.LocalReport.DataSources().Add(reporte)
        ReportViewer1.LocalReport.SetParameters(parametros)
        ReportViewer1.RefreshReport()
    End Sub

    Private Sub FReporte_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.Cursor = Cursors.Arrow
        ' Print layout is set only once the form is visible, and the report is refreshed again in
        ' that mode.
        ReportViewer1.SetDisplayMode(Microsoft.Reporting.WinForms.DisplayMode.PrintLayout)
        ReportViewer1.ShowPromptAreaButton = True
        ReportViewer1.RefreshReport()
    End Sub
End Class
