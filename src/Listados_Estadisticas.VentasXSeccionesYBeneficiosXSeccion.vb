' Builds statistics listings for a date range and store selection by handing the request to a
' fresh Listados_Estadisticas instance and running that instance's generator method on a new
' thread. The calling thread shows a wait window and polls the thread, pumping window messages,
' until it ends. It then opens the report window.
Partial Public Class Listados_Estadisticas

    Public Sub CrearListadoVentasXSecciones(desde As Date, hasta As Date, List_Completo As Boolean, tiendaSel As String)
        _reportWorker = New Listados_Estadisticas(_dataConnection, _reportsConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _programType, _migration)
        With _reportWorker
            ._storeSelection = tiendaSel
            ._fromDate = desde
            ._toDate = hasta
            .FullList = List_Completo

            ' All request fields are assigned before Start, so the worker method finds them set
            ' when it begins.
            _workerThread = New System.Threading.Thread(AddressOf .GenerarListadoVentasPorSecciones)
            _workerThread.Start()

            Dim VentanaEspera As New frmEspera(_dataConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _migration)
            VentanaEspera.Show()
            Dim terminado As Boolean = vbFalse
            ' Polls IsAlive and calls DoEvents so the wait window keeps repainting; the window is
            ' closed and the loop ends the first time the thread is seen finished.
            Do
                terminado = _workerThread.IsAlive
                Application.DoEvents()
                If terminado = vbFalse Then VentanaEspera.StopAndClose()
            Loop While terminado
            ' ShowReportWindow has no leading dot, so it runs on this instance, not on
            ' _reportWorker.
            ShowReportWindow(My.Resources.Texto.Terminado)
        End With
    End Sub

    ' Writes to informes one row a section with the total of its sales from _fromDate to _toDate,
    ' of the selected store when there is one.
    Private Sub GenerarListadoVentasPorSecciones()
        WriteConnection.GrabacionBD("delete from informes")
        Dim tabla As New DataTable
        Dim adaptador As New OleDb.OleDbDataAdapter("SELECT * FROM informes", _reportsConnection)
        Dim generador As New OleDb.OleDbCommandBuilder(adaptador)
        adaptador.InsertCommand = generador.GetInsertCommand(True)
        adaptador.Fill(tabla)
        Dim totales As New Dictionary(Of String, Double)
        Dim lector As DataTableReader = QueryConnection.ConsultaBD_DataTableReader("SELECT ventas.seccion, ventas.fecha, ventas.importe, ventas.tienda FROM ventas")
        While lector.Read
            If lector("fecha") >= _fromDate And lector("fecha") <= _toDate And (_storeSelection = "" Or lector("tienda").ToString = _storeSelection) Then
                Dim seccion As String = lector("seccion").ToString
                totales(seccion) = If(totales.ContainsKey(seccion), totales(seccion), 0) + IIf(IsDBNull(lector("importe")), 0, lector("importe"))
            End If
        End While
        lector.Close()
        For Each total In totales
            Dim fila As DataRow = tabla.NewRow
            fila("codigo") = total.Key
            fila("entrada") = total.Value
            tabla.Rows.Add(fila)
        Next
        adaptador.Update(tabla)
    End Sub

    Public Sub CrearListadoBeneficiosXSeccion(desde As Date, hasta As Date, seccion As Long, tiendaSel As String)
        _reportWorker = New Listados_Estadisticas(_dataConnection, _reportsConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _programType, _migration)
        With _reportWorker
            ._storeSelection = tiendaSel
            ._fromDate = desde
            ._toDate = hasta
            ' FullList is not assigned here.
            ._sectionId = seccion
            _workerThread = New System.Threading.Thread(AddressOf .ListadoBeneficiosXSeccion)
            _workerThread.Start()

            Dim VentanaEspera As New frmEspera(_dataConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _migration)
            VentanaEspera.Show()
            Dim terminado As Boolean = vbFalse
            Do
                terminado = _workerThread.IsAlive
                Application.DoEvents()
                If terminado = vbFalse Then VentanaEspera.StopAndClose()
            Loop While terminado
            ShowReportWindow(My.Resources.Texto.Terminado)
        End With
    End Sub

End Class
