' Stand-in for the Report Viewer control (Microsoft.Reporting.WinForms), which NuGet does not serve
' here; a report renderer is not rebuilt. RefreshReport shows the parameters and the data rows as
' plain text, in the order the embedded report definition declares them.
Imports System.Xml.Linq

Namespace Microsoft.Reporting.WinForms

    Public Enum DisplayMode
        PrintLayout
    End Enum

    Public Class ReportDataSource
        Public Property Name As String
        Public Property Value As Object

        Public Sub New()
        End Sub

        Public Sub New(name As String, value As Object)
            Me.Name = name
            Me.Value = value
        End Sub
    End Class

    Public Class ReportParameter
        Public ReadOnly Property Name As String
        Public ReadOnly Property Value As String

        Public Sub New(name As String, value As String)
            _Name = name
            _Value = value
        End Sub
    End Class

    Public Class LocalReport
        Public Property ReportEmbeddedResource As String
        Public ReadOnly Property DataSources As New List(Of ReportDataSource)
        Friend ReadOnly Property Parametros As New List(Of ReportParameter)

        Public Sub SetParameters(parametros As IEnumerable(Of ReportParameter))
            For Each parametro In parametros
                Me.Parametros.RemoveAll(Function(p) p.Name = parametro.Name)
                Me.Parametros.Add(parametro)
            Next
        End Sub

        Friend Function GetDefinicion() As XDocument
            Dim ensamblado = AppDomain.CurrentDomain.GetAssemblies().
                Where(Function(a) Not a.IsDynamic).
                First(Function(a) a.GetManifestResourceNames().Contains(ReportEmbeddedResource))
            Using flujo = ensamblado.GetManifestResourceStream(ReportEmbeddedResource)
                Return XDocument.Load(flujo)
            End Using
        End Function
    End Class

    Public Class ReportViewer
        Inherits TextBox

        Public ReadOnly Property LocalReport As New LocalReport
        ''' <summary>
        ''' Stored but never read in this stub, unlike the Report Viewer control, where it shows or
        ''' hides the button of the parameter prompt area.
        ''' </summary>
        Public Property ShowPromptAreaButton As Boolean

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            ScrollBars = ScrollBars.Both
        End Sub

        ' The text has one layout, so the mode changes nothing.
        Public Sub SetDisplayMode(mode As DisplayMode)
        End Sub

        ''' <summary>
        ''' Throws for a parameter or a data source that the report definition does not declare.
        ''' </summary>
        Public Sub RefreshReport()
            Dim definicion = LocalReport.GetDefinicion()
            Dim declarados = Function(tipo As String) definicion.Descendants().
                Where(Function(e) e.Name.LocalName = tipo).
                ToDictionary(Function(e) e.Attribute("Name").Value)
            Dim parametros = declarados("ReportParameter")
            Dim dataSets = declarados("DataSet")

            For Each nombre In LocalReport.Parametros.Select(Function(p) p.Name).Where(Function(n) Not parametros.ContainsKey(n))
                Throw New InvalidOperationException($"The report parameter '{nombre}' is not defined in the report.")
            Next
            For Each nombre In LocalReport.DataSources.Select(Function(d) d.Name).Where(Function(n) Not dataSets.ContainsKey(n))
                Throw New InvalidOperationException($"The data source '{nombre}' is not defined in the report.")
            Next

            Dim texto As New Text.StringBuilder
            For Each nombre In parametros.Keys
                texto.AppendLine($"{nombre}: {LocalReport.Parametros.FirstOrDefault(Function(p) p.Name = nombre)?.Value}")
            Next
            For Each dataSet In dataSets
                Dim campos = dataSet.Value.Descendants().Where(Function(e) e.Name.LocalName = "DataField").Select(Function(e) e.Value).ToList()
                texto.AppendLine(dataSet.Key).AppendLine(String.Join(" | ", campos))
                ' A data source whose Value is not a DataTable prints its header with no rows in
                ' this stub, whereas the Report Viewer control also takes other collections, such
                ' as an IEnumerable of objects.
                Dim tabla = TryCast(LocalReport.DataSources.FirstOrDefault(Function(d) d.Name = dataSet.Key)?.Value, DataTable)
                If tabla Is Nothing Then Continue For
                For Each fila As DataRow In tabla.Rows
                    texto.AppendLine(String.Join(" | ", campos.Select(Function(c) fila(c).ToString())))
                Next
            Next
            Text = texto.ToString()
        End Sub
    End Class

End Namespace
