' Builds a profit-by-brand report on a worker thread, then shows it. A fresh Listados_Estadisticas
' instance carries the dates, brand and store into ListadoBeneficiosXMarca, while the calling
' thread keeps a frmEspera window up and pumps messages until the worker ends.
Imports System.Data.OleDb
Imports Utilidades
Imports Listados_Caja_Ventas_Tpv
Imports App.Queries

Partial Public Class Listados_Estadisticas
#Region "Listado de beneficios por marca"

    Public Sub CrearListadoBeneficiosXMarca(ByVal desde As Date, ByVal hasta As Date, ByVal marca As Long, ByVal tiendaSel As String)

        ' The dates, brand and store go into the new instance's fields because the thread is
        ' started with no argument.
        _reportWorker = New Listados_Estadisticas(_dataConnection, _reportsConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _programType, _migration)
        _reportWorker._storeSelection = tiendaSel
        _reportWorker._fromDate = desde
        _reportWorker._toDate = hasta
        _reportWorker._brandId = marca

        _workerThread = New Threading.Thread(AddressOf _reportWorker.ListadoBeneficiosXMarca)
        _workerThread.Start()
        Dim frm As New frmEspera(_dataConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _migration)
        frm.Show()


        Dim pasos As Boolean = IntConstants.GetInt(11732) <> 0
        Do
            ' This polls until the worker thread ends, and DoEvents keeps the waiting window and
            ' the rest of the UI responsive in the meantime.
            pasos = _workerThread.IsAlive
            Application.DoEvents()
            If If(pasos, 1, 0) = IntConstants.GetInt(11736) Then
                frm.StopAndClose()
            End If
        Loop While pasos
        ' This line is reached only after the worker thread has stopped.
        ShowReportWindow(StringTable.GetString(65958))
    End Sub
#End Region

End Class
