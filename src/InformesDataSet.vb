' The report data set that frmGrafico shows: the Informes and SubInformes tables, each filled by its
' table adapter with all the rows of the table of that name in the reports database of My.Settings.
Imports System.Data.OleDb

Public Class InformesDataSet
    Inherits DataSet

    Public ReadOnly Property Informes As New DataTable("Informes")
    Public ReadOnly Property SubInformes As New DataTable("SubInformes")

    Public Sub New()
        Tables.Add(Informes)
        Tables.Add(SubInformes)
    End Sub
End Class

Namespace InformesDataSetTableAdapters

    Public Class InformesTableAdapter
        Public Property ClearBeforeFill As Boolean

        Protected Overridable ReadOnly Property Tabla As String = "Informes"

        Public Function Fill(ByVal dataTable As DataTable) As Integer
            If ClearBeforeFill Then dataTable.Clear()
            Return New OleDbDataAdapter("SELECT * FROM " & Tabla, New OleDbConnection(My.Settings.ConexionInformes)).Fill(dataTable)
        End Function
    End Class

    Public Class SubInformesTableAdapter
        Inherits InformesTableAdapter

        Protected Overrides ReadOnly Property Tabla As String = "SubInformes"
    End Class

End Namespace
