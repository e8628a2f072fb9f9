' Stand-in for the report viewer control (Microsoft.Reporting.WinForms): no served package of it
' loads under Mono. It is not a renderer. RefreshReport reads the embedded report definition that
' the caller names, raises SubreportProcessing for each sub-report it declares and shows every
' data source it is given in a grid.
Imports System.Collections.ObjectModel
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Xml.Linq

Namespace Global.Microsoft.Reporting.WinForms

    Public Class ReportViewer
        Inherits UserControl

        Public ReadOnly Property LocalReport As New LocalReport

        Public Sub RefreshReport()
            Controls.Clear()
            Dim definicion As XDocument = LocalReport.LeerDefinicion()
            Dim fuentes As New List(Of ReportDataSource)(LocalReport.DataSources)
            For Each subinforme In definicion.Descendants().Where(Function(x) x.Name.LocalName = "Subreport")
                ' Each Subreport element raises the event once, with its Name attribute as
                ' ReportPath; the real LocalReport raises it as each subreport instance is
                ' processed, with the path taken from the element's ReportName.
                Dim e As New SubreportProcessingEventArgs(subinforme.Attribute("Name").Value)
                LocalReport.OnSubreportProcessing(e)
                fuentes.AddRange(e.DataSources)
            Next
            For Each fuente In fuentes
                Dim rejilla As New DataGridView With {.Dock = DockStyle.Top, .Height = Height \ Math.Max(fuentes.Count, 1),
                    .ReadOnly = True, .AllowUserToAddRows = False, .Name = fuente.Name, .DataSource = fuente.Value}
                Controls.Add(rejilla)
            Next
        End Sub
    End Class

    Public Class LocalReport
        Private _recurso As String
        Private _ensamblado As Assembly

        Public ReadOnly Property DataSources As New Collection(Of ReportDataSource)

        Public Event SubreportProcessing As SubreportProcessingEventHandler

        Public Property ReportEmbeddedResource As String
            Get
                Return _recurso
            End Get
            <MethodImpl(MethodImplOptions.NoInlining)>
            Set(ByVal value As String)
                _recurso = value
                _ensamblado = Assembly.GetCallingAssembly()
            End Set
        End Property

        Friend Function LeerDefinicion() As XDocument
            Dim flujo = If(_ensamblado Is Nothing OrElse String.IsNullOrEmpty(_recurso), Nothing, _ensamblado.GetManifestResourceStream(_recurso))
            If flujo Is Nothing Then Throw New InvalidOperationException("The report definition '" & _recurso & "' is not embedded.")
            Using flujo
                Return XDocument.Load(flujo)
            End Using
        End Function

        Friend Sub OnSubreportProcessing(ByVal e As SubreportProcessingEventArgs)
            RaiseEvent SubreportProcessing(Me, e)
        End Sub
    End Class

    Public Class ReportDataSource
        Public Property Name As String
        Public Property Value As Object
    End Class

    Public Delegate Sub SubreportProcessingEventHandler(ByVal sender As Object, ByVal e As SubreportProcessingEventArgs)

    Public Class SubreportProcessingEventArgs
        Inherits EventArgs

        Public ReadOnly Property ReportPath As String
        Public ReadOnly Property DataSources As New Collection(Of ReportDataSource)

        Public Sub New(ByVal reportPath As String)
            Me.ReportPath = reportPath
        End Sub
    End Class

End Namespace
