' Builds the author profit report for a date range and store off the UI thread. The method copies
' this form's connections, window settings and the report parameters into a new
' Listados_Estadisticas instance, then runs that instance's ListadoBeneficiosAutores on a new
' thread. Meanwhile it shows a wait window and pumps UI messages until the thread ends, then opens
' the report window.
Imports System.Data.OleDb
Imports Utilidades
Imports Listados_Caja_Ventas_Tpv
Imports App.Queries

Partial Public Class Listados_Estadisticas

    Public Sub CrearListadoBeneficiosAutores(ByVal desde As Date, ByVal hasta As Date, ByVal autor As Long, tiendaSel As String)
        _reportWorker = New Listados_Estadisticas(_dataConnection, _reportsConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _programType, _migration)
        ' The parameters must be set before the thread starts, since the thread reads them from
        ' the worker instance.
        _reportWorker._storeSelection = tiendaSel
        _reportWorker._fromDate = desde
        _reportWorker._toDate = hasta
        _reportWorker._authorId = autor
        _workerThread = New System.Threading.Thread(AddressOf _reportWorker.ListadoBeneficiosAutores)
        _workerThread.Start()
        Dim Espera As New frmEspera(_dataConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _migration)

        Espera.Show()
        Dim SalirDoLoop As Boolean = IntConstants.GetValue(11276) <> 0
        Do
            ' The loop runs as long as the worker thread is alive and stops once it exits.
            SalirDoLoop = _workerThread.IsAlive
            ' Lets the wait window repaint and respond, since this thread stays busy in the loop.
            Application.DoEvents()
            ' Closes the wait window when the alive flag, taken as 1 or 0, equals the configured
            ' constant.
            If If(SalirDoLoop, 1, 0) = IntConstants.GetValue(11280) Then
                Espera.StopAndClose()
            End If
        Loop While SalirDoLoop
        ' Runs only after the worker thread has finished.
        ShowReportWindow(StringTable.GetString(59531))

    End Sub

End Class
