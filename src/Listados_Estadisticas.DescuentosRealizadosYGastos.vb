' Builds the rows of the discounts report and starts the expenses report on a worker thread.
' ListadoDescuentosRealizados may first run the cash-register discounts listing. It then fills a
' DataTable through an adapter on _reportsConnection and appends rows built from one or two
' queries read through QueryConnection. It saves those new rows through the same adapter and logs
' the date range and store through WriteConnection. CrearListadoGastos copies its arguments into a
' fresh instance, runs that instance's ListadoGastos on a thread and keeps the UI pumping behind a
' frmEspera window until the thread ends, then calls ShowReportWindow.
Imports System.Data.OleDb
Imports Utilidades

Partial Public Class Listados_Estadisticas



    Private Sub ListadoDescuentosRealizados()
        WriteConnection.GrabacionBD(idioma.DevuelveTexto(10253))

        Dim consulta As String
        Dim dtrDatos As DataTableReader

        ' The helper listing runs only when ApplyCashFilter is set and _fromDate is later than
        ' LimitDate, and then only if the helper reports continuar.
        If ApplyCashFilter Then
            If _fromDate > LimitDate Then
                Dim frmListadoVentas As New Listados_Caja_Ventas_Tpv.Listados_Estadisticas(_dataConnection, _reportsConnection, _language, _programType, _migration, _fromDate, _toDate, FullList, _storeSelection, 1)
                If frmListadoVentas.continuar = True Then
                    frmListadoVentas.CrearListadoDescuentosRealizados()

                End If
            End If
        End If

        Dim dtaOpersDescuento As DataTable = New DataTable()
        Dim adpOpersDescuento As New OleDbDataAdapter(idioma.DevuelveTexto(10298), _reportsConnection)
        Dim OleDbCommandBuilder As New OleDbCommandBuilder(adpOpersDescuento)
        ' GetInsertCommand(True) names the insert parameters after the columns. Fill gives the
        ' table its schema and its current rows.
        adpOpersDescuento.InsertCommand = OleDbCommandBuilder.GetInsertCommand(True)
        adpOpersDescuento.Fill(dtaOpersDescuento)

        ' The query is joined from text pieces, with both dates formatted by DateFormat. A
        ' non-empty _storeSelection is spliced in twice, and an empty one adds no store condition.
        consulta = idioma.DevuelveTexto(16192) & Format(_fromDate, DateFormat) & idioma.DevuelveTexto(11153) & Format(_toDate, DateFormat) & idioma.DevuelveTexto(16698)

        If _storeSelection <> "" Then
            consulta = consulta & idioma.DevuelveTexto(16769) & _storeSelection & idioma.DevuelveTexto(16840) & _storeSelection & idioma.DevuelveTexto(11230)
        End If

        consulta = consulta & idioma.DevuelveTexto(16915)
        dtrDatos = QueryConnection.ConsultaBD_DataTableReader(consulta)
        Do While dtrDatos.Read

            Dim rowDescuentos As DataRow = dtaOpersDescuento.NewRow()
            rowDescuentos(idioma.DevuelveTexto(16990)) = dtrDatos.Item(idioma.DevuelveTexto(17003))
            rowDescuentos(idioma.DevuelveTexto(12018)) = dtrDatos.Item(idioma.DevuelveTexto(17024))
            rowDescuentos(idioma.DevuelveTexto(17047)) = dtrDatos.Item(idioma.DevuelveTexto(17068))
            rowDescuentos(idioma.DevuelveTexto(15767)) = dtrDatos.Item(idioma.DevuelveTexto(17091))
            rowDescuentos(idioma.DevuelveTexto(17120)) = dtrDatos.Item(idioma.DevuelveTexto(17139))
            rowDescuentos(idioma.DevuelveTexto(17156)) = dtrDatos.Item(idioma.DevuelveTexto(17169))
            rowDescuentos(idioma.DevuelveTexto(17186)) = dtrDatos.Item(idioma.DevuelveTexto(17205))
            ' This column holds the product of the values read under 17205 and 17139, so 12.5 and
            ' 4 give 50.
            rowDescuentos(idioma.DevuelveTexto(17228)) = dtrDatos.Item(idioma.DevuelveTexto(17205)) * dtrDatos.Item(idioma.DevuelveTexto(17139))
            rowDescuentos(idioma.DevuelveTexto(1111)) = dtrDatos.Item(idioma.DevuelveTexto(17247))
            Dim Cantidad As Integer = CInt(dtrDatos.Item(idioma.DevuelveTexto(17247)))
            Dim PrecioM As Integer = CInt(dtrDatos.Item(idioma.DevuelveTexto(17205)))
            Dim Descuento As Integer = 0
            Descuento = CInt(dtrDatos.Item(idioma.DevuelveTexto(17205)) - dtrDatos.Item(idioma.DevuelveTexto(17247)))
            rowDescuentos(idioma.DevuelveTexto(15715)) = dtrDatos.Item(idioma.DevuelveTexto(17260))

            Dim PorcDesc As Integer = 0
            ' The percentage is computed only when the integer under 17247 is positive and the
            ' value under 17205 is non-zero, and is 0 otherwise. With 50 under 17205 and 40 under
            ' 17247 it is (50 - 40) / 50 * 100 = 20, rounded to two decimals.
            If Cantidad > 0 And dtrDatos.Item(idioma.DevuelveTexto(17205)) <> 0 Then
                PorcDesc = CInt(((dtrDatos.Item(idioma.DevuelveTexto(17205)) - dtrDatos.Item(idioma.DevuelveTexto(17247))) / dtrDatos.Item(idioma.DevuelveTexto(17205))) * 100)
                rowDescuentos(idioma.DevuelveTexto(17279)) = Math.Round(((dtrDatos.Item(idioma.DevuelveTexto(17205)) - dtrDatos.Item(idioma.DevuelveTexto(17247))) / dtrDatos.Item(idioma.DevuelveTexto(17205))) * 100, 2)
            Else
                PorcDesc = 0
                rowDescuentos(idioma.DevuelveTexto(17279)) = 0
            End If
            dtaOpersDescuento.Rows.Add(rowDescuentos)
        Loop

        ' With FullList a second query adds more rows, but only records where the value under
        ' 17139 times the value under 18490 exceeds the value under 17247.
        If FullList Then
            consulta = idioma.DevuelveTexto(17309) & Format(_fromDate, DateFormat) & idioma.DevuelveTexto(11153) & Format(_toDate, DateFormat) & idioma.DevuelveTexto(18009)
            If _storeSelection <> "" Then
                consulta = consulta & idioma.DevuelveTexto(18197) & _storeSelection & idioma.DevuelveTexto(18294) & _storeSelection & idioma.DevuelveTexto(11230)
            End If
            consulta = consulta + idioma.DevuelveTexto(18391)
            dtrDatos = QueryConnection.ConsultaBD_DataTableReader(consulta)
            Do While dtrDatos.Read()
                If dtrDatos.Item(idioma.DevuelveTexto(17139)) * dtrDatos.Item(idioma.DevuelveTexto(18490)) > dtrDatos.Item(idioma.DevuelveTexto(17247)) Then
                    Dim rowDescuentos As DataRow = dtaOpersDescuento.NewRow()
                    rowDescuentos(idioma.DevuelveTexto(16990)) = dtrDatos.Item(idioma.DevuelveTexto(17003))
                    rowDescuentos(idioma.DevuelveTexto(12018)) = dtrDatos.Item(idioma.DevuelveTexto(17024))
                    rowDescuentos(idioma.DevuelveTexto(17047)) = dtrDatos.Item(idioma.DevuelveTexto(17068))
                    rowDescuentos(idioma.DevuelveTexto(15767)) = dtrDatos.Item(idioma.DevuelveTexto(17091))
                    rowDescuentos(idioma.DevuelveTexto(15715)) = dtrDatos.Item(idioma.DevuelveTexto(17260))

                    Dim vRegalo As Double = CDbl(dtrDatos.Item(idioma.DevuelveTexto(18490)))
                    ' When the value under 18513 is 1, column 15715 becomes the value under 17260
                    ' raised by the percentage under 18546, so 10 with 21 gives 10 + 2.1 = 12.1.
                    If dtrDatos.Item(idioma.DevuelveTexto(18513)) = 1 Then
                        rowDescuentos(idioma.DevuelveTexto(15715)) = dtrDatos.Item(idioma.DevuelveTexto(17260)) + (dtrDatos.Item(idioma.DevuelveTexto(17260)) * (dtrDatos.Item(idioma.DevuelveTexto(18546)) / 100))
                        vRegalo = CDbl(dtrDatos.Item(idioma.DevuelveTexto(18490)) + dtrDatos.Item(idioma.DevuelveTexto(17260)))
                    End If

                    rowDescuentos(idioma.DevuelveTexto(15671)) = dtrDatos.Item(idioma.DevuelveTexto(17247))

                    Dim vPrecioOrig As Double
                    ' Here the percentage is the share of the value under 17260 in the sum of
                    ' 17247 and 17260, and it is not rounded. For example, 80 and 20 give 20 / 100
                    ' * 100 = 20. A sum of zero or less leaves the percentage at 0.
                    vPrecioOrig = CDbl(dtrDatos.Item(idioma.DevuelveTexto(17247)) + dtrDatos.Item(idioma.DevuelveTexto(17260)))
                    Dim vPorcentaje As Double = 0

                    If vPrecioOrig > 0 Then
                        vPorcentaje = dtrDatos.Item(idioma.DevuelveTexto(17260)) / vPrecioOrig
                        vPorcentaje = vPorcentaje * 100
                    End If

                    rowDescuentos(idioma.DevuelveTexto(17279)) = vPorcentaje

                    rowDescuentos(idioma.DevuelveTexto(17186)) = vPrecioOrig
                    dtaOpersDescuento.Rows.Add(rowDescuentos)
                End If

            Loop

        End If
        ' Rows loaded by Fill stay Unchanged, so only the rows added by the two loops are sent as
        ' inserts.
        adpOpersDescuento.Update(dtaOpersDescuento)

        ' The range is logged with short dates in the current culture. The store line is written
        ' only when a store is selected.
        WriteConnection.GrabacionBD(idioma.DevuelveTexto(12221) + _clientName + idioma.DevuelveTexto(12282) + espacio + idioma.DevuelveTexto(18571) + _fromDate.ToShortDateString + idioma.DevuelveTexto(18636) + _toDate.ToShortDateString + idioma.DevuelveTexto(18701))

        If _storeSelection <> "" Then
            WriteConnection.GrabacionBD(idioma.DevuelveTexto(12533) + _storeSelection + idioma.DevuelveTexto(11230))
        End If


    End Sub
    ''' <summary>
    ''' The arguments go into the new instance's fields because the thread is started with no
    ''' argument.
    ''' </summary>
    Public Sub CrearListadoGastos(ByVal desde As Date, ByVal hasta As Date, ByVal tiendaSel As String)
        _reportWorker = New Listados_Estadisticas(_dataConnection, _reportsConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _programType, _migration)
        _reportWorker._storeSelection = tiendaSel
        _reportWorker._fromDate = desde
        _reportWorker._toDate = hasta
        _workerThread = New System.Threading.Thread(AddressOf _reportWorker.ListadoGastos)
        _workerThread.Start()
        Dim f As New frmEspera(_dataConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _migration)
        f.Show()
        ' The inner While spins DoEvents until the thread ends, so the outer Do runs only once.
        ' That pass closes the waiting window and exits, and the report window opens only after
        ' the worker has finished.
        Do
            While _workerThread.IsAlive
                System.Windows.Forms.Application.DoEvents()
            End While
            If _workerThread.IsAlive = False Then
                f.StopAndClose()
                Exit Do
            End If
        Loop
        ShowReportWindow(idioma.DevuelveTexto(18704))
    End Sub


End Class
