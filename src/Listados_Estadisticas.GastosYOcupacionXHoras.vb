' Copies the expenses of a date range into the local gastos table and logs the range used, and
' builds an hourly occupancy report on a worker thread. ListadoGastos first runs the optional
' cash-register expense listing. It then reads matching Gastos rows through QueryConnection and
' inserts them through an adapter on _reportsConnection. Finally it records the range in a table
' named by _clientName. CrearListadoOcupacionXHoras copies its arguments into a second instance, runs
' that instance's ListadoOcupacionXHoras on a thread, keeps the UI pumping while a waiting window
' shows, and then calls ShowReportWindow.
Imports Utilidades
Partial Public Class Listados_Estadisticas
    Private Sub ListadoGastos()
        WriteConnection.GrabacionBD("MSG-INICIO-GASTOS")
        'Llamamos al listado de gastos
        If ApplyCashFilter AndAlso _fromDate <= LimitDate Then
            ' Reached only when ApplyCashFilter is set and _fromDate is on or before LimitDate.
            ' CrearListadoGastos runs only if the helper reports continuar.
            Dim clGastos = New Listados_Caja_Ventas_Tpv.Listados_Estadisticas(_dataConnection, _reportsConnection, _language, _programType, _migration, _fromDate, _toDate, FullList, _storeSelection, True)
            If clGastos.continuar Then
                clGastos.CrearListadoGastos()
            End If
        End If
        'haciendo todo lo que tiene que ver con gastos pendientes en sqlite
        Dim dtgtos_sqlite As New DataTable()
        ' Selects every gastos row so the table gets its schema. GetInsertCommand(True) names the
        ' insert parameters after the columns.
        Dim dafila_sqlite As New OleDb.OleDbDataAdapter("SELECT gtos.* FROM gastos as gtos", _reportsConnection)
        Dim bldfila_sqlite As New OleDb.OleDbCommandBuilder(dafila_sqlite)
        dafila_sqlite.InsertCommand = bldfila_sqlite.GetInsertCommand(True)
        dafila_sqlite.Fill(dtgtos_sqlite)
        Dim fechas(0 To 4) As String
        ' Uses an inclusive BETWEEN against bounds in the same year-month-day digit layout as the
        ' SQL expression. Totalbase is added as a zero column.
        fechas(0) = "select *, Truedecimal(0) as Totalbase from Gastos where ((cast(format(Gastos.fecha,'yyyy') & format(gastos.fecha,'mm') & format(gastos.fecha,'dd') as decimal)) between '"
        fechas(1) = Format(_fromDate, "yyyyMMdd")
        fechas(2) = "' and '"
        fechas(3) = Format(_toDate, "yyyyMMdd")
        fechas(4) = "')"
        Dim StrCadena_sqlite As String = String.Concat(fechas)
        ' An empty selection means no filter. Otherwise both CajadeVenta and Tienda must equal it,
        ' with single quotes doubled.
        If _storeSelection <> "" Then StrCadena_sqlite &= " and gastos.CajadeVenta='" & Replace(_storeSelection, "'", "''") & "' and gastos.Tienda='" & Replace(_storeSelection, "'", "''") & "'"
        StrCadena_sqlite &= " order by gastos.fecha"


        Dim dr As DataTableReader = QueryConnection.ConsultaBD_DataTableReader(StrCadena_sqlite)
        Dim fila_sqlite As DataRow
        Do While dr.Read()
            fila_sqlite = dtgtos_sqlite.NewRow()
            fila_sqlite.Item("Concepto") = dr.Item("Concepto")
            ' Appends a space and the first character of NumDocumento, so "Efectivo" with "T123"
            ' becomes "Efectivo T".
            fila_sqlite.Item("Formadepago") = dr.Item("Formadepago") & " " & Left(dr.Item("NumDocumento"), 1)
            fila_sqlite.Item("Total") = dr.Item("Total")
            fila_sqlite.Item("Fecha") = dr.Item("fecha")
            dtgtos_sqlite.Rows.Add(fila_sqlite)
        Loop
        ' Rows loaded by Fill are Unchanged, so only the rows added in the loop are sent as
        ' inserts.
        dafila_sqlite.Update(dtgtos_sqlite)
        With WriteConnection
            ' _clientName is concatenated unquoted as the table name. The dates use the current
            ' culture's short date format.
            .GrabacionBD("insert into " & _clientName & " (espacio,FechaInicio,Fechafin) values('" & Replace(espacio, "'", "''") & "','" & _fromDate.ToShortDateString & "','" & _toDate.ToShortDateString & "')")
        End With
        If _migration Then
            ' Has no WHERE clause, so in migration mode every albaranclientes row gets the store
            ' selection.
            WriteConnection.GrabacionBD("update albaranclientes set actualizadebase='" & Replace(_storeSelection, "'", "''") & "'")
        End If
    End Sub
#Region "LISTADO OCUPACION POR HORAS EN TRABAJOS"
    Public Sub CrearListadoOcupacionXHoras(ByVal desde As Date, ByVal hasta As Date, ByVal List_Completo As Boolean, ByVal tiendaSel As String, Optional ByVal _CodEmpleado As Long = -1, Optional _NomEmp As String = "")
        _reportWorker = New Listados_Estadisticas(_dataConnection, _reportsConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _programType, _migration)
        _reportWorker._storeSelection = tiendaSel
        _reportWorker._fromDate = desde
        _reportWorker._toDate = hasta
        _reportWorker.FullList = List_Completo
        _reportWorker.EmployeeCode = _CodEmpleado
        _reportWorker.EmployeeName = _NomEmp
        'Instanciamos el hilo que se ejecutara en segundo plano   
        _workerThread = New System.Threading.Thread(AddressOf _reportWorker.ListadoOcupacionXHoras)
        'Lanzamos el proceso
        _workerThread.Start()
        'Creamos la pantalla de Espera hasta que termine el hilo
        Dim espera As New frmEspera(_dataConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _migration)
        ' Shown only after the thread has started, so the wait covers the whole rebuild.
        espera.Show()
        'Vamos a esperar a que el hilo acabe, entre tanto cada 100 ms
        'nos aseguramos que la caja de texto donde aparece la información se
        'va actualizando y que la ventana no se queda congelada
        Dim estado As Boolean = True
        ' Polls IsAlive and calls DoEvents on each pass so the window keeps repainting. When the
        ' thread ends, the waiting window is closed once and the loop exits.
        Do
            estado = _workerThread.IsAlive
            Application.DoEvents()
            If Not estado Then
                espera.StopAndClose()
            End If
        Loop While estado
        ' Reached only after the worker thread has finished.
        ShowReportWindow("transitorio")
    End Sub
#End Region
End Class
