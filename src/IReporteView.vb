' Report window: it raises LoadReporte and shows a data source with parameters.
Imports Microsoft.Reporting.WinForms
Public Interface IReporteView
    Sub ShowReporte(
                    ByVal reporte As ReportDataSource,
                    ByVal parametros As List(Of ReportParameter)
        )


    Event LoadReporte()
End Interface
