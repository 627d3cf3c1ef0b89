' Builds what a Microsoft Reporting WinForms report needs: a ReportDataSource from the subject
' requests, and ReportParameters from the student, faculty, new plan and change type.
Imports Microsoft.Reporting.WinForms
Interface IReporteService
    Function GetReporteCambiosCarreraPlan(
                            ByVal lSolicitudMaterias As List(Of SolicitudMateria)
                      ) As ReportDataSource


    Function GetParametrosReporte(ByVal alumno As Alumno,
                      ByVal facultad As String,
                      ByVal informacionNuevoPlan As InformacionPlan,
                      ByVal tipoCambio As TIPO_CAMBIO
                     ) As List(Of ReportParameter)
End Interface
