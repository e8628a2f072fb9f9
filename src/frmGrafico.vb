' Fills the report and sub-report tables when the window loads and shows the embedded chart
' report, feeding every sub-report from the same data set.
Public Class frmGrafico

    Public Sub New()
        Call lanzarPrincipal()
    End Sub

    Public Sub lanzarPrincipal()
        InitializeComponent()
    End Sub
	
    Private Sub frmGrafico_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both tables are filled before the refresh because the sub-report handler reads the
        ' already-filled SubInformes table.
        Me.InformesTableAdapter.Fill(Me.InformesDataSet.Informes)
        Me.SubInformesTableAdapter.Fill(Me.InformesDataSet.SubInformes)

        ' Registered before RefreshReport so the handler is in place when sub-reports are
        ' processed.
        AddHandler ReportViewer1.LocalReport.SubreportProcessing, AddressOf infoParametros

        Dim reportDataSource As New Microsoft.Reporting.WinForms.ReportDataSource()
        reportDataSource.Name = "DataSet1"
        reportDataSource.Value = Me.InformesDataSet.Informes

        Me.ReportViewer1.LocalReport.DataSources.Add(reportDataSource)

        Me.ReportViewer1.RefreshReport()
    End Sub

    Public Sub infoParametros(ByVal sender As Object, ByVal e As Microsoft.Reporting.WinForms.SubreportProcessingEventArgs)

        ' Every sub-report gets the whole SubInformes table under the name DataSet1, with no
        ' filtering by its parameters.
        Dim reportDataSource As New Microsoft.Reporting.WinForms.ReportDataSource()
        reportDataSource.Name = "DataSet1"
        reportDataSource.Value = Me.InformesDataSet.SubInformes

        e.DataSources.Add(reportDataSource)

    End Sub

End Class
