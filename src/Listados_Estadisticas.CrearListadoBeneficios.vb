' Builds a profit listing by copying this form's connections and layout settings into a second
' Listados_Estadisticas instance and running its ListadoBeneficios on a new thread. Meanwhile
' the calling thread shows a waiting window and pumps messages until that thread ends, then opens
' the report window.
Imports App.Queries

Partial Public Class Listados_Estadisticas

    Public Sub CrearListadoBeneficios(ByVal desde As Date, hasta As Date, ByVal proveedor As Long, ByVal tiendaSel As String)
        _reportWorker = New Listados_Estadisticas(_dataConnection, _reportsConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _programType, _migration)
        ' ListadoBeneficios takes no arguments, so the worker's fields must be set before the
        ' thread starts.
        _reportWorker._storeSelection = tiendaSel
        _reportWorker._fromDate = desde
        _reportWorker._toDate = hasta
        _reportWorker._supplierId = proveedor
        Me._workerThread = New System.Threading.Thread(AddressOf _reportWorker.ListadoBeneficios)
        Me._workerThread.Start()
        Dim waitForm As New frmEspera(_dataConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _migration)
        waitForm.Show()
        Dim running As Boolean = IntConstants.GetInt(10388) <> 0
        ' The starting value of running is overwritten on the first pass; DoEvents keeps the UI
        ' responsive while IsAlive is polled.
        Do
            running = Me._workerThread.IsAlive
            System.Windows.Forms.Application.DoEvents()
            ' Closes the waiting window when the running flag, as 0 or 1, equals the looked-up
            ' constant.
            If If(running, 1, 0) = IntConstants.GetInt(10392) Then waitForm.StopAndClose()
        Loop While running
        ' Runs only after the worker thread has finished.
        ShowReportWindow(StringTable.GetString(46737))
    End Sub

End Class
