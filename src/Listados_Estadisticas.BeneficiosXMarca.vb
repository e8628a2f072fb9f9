' Rebuilds TC_Ventas_Tickets in two passes over one date range, optionally narrowed by brand and
' store. Each pass runs a query and turns every row it returns into a new DataRow in one
' adapter-backed DataTable, and a single Update then writes all of those rows. The second pass
' negates two amount columns, so its rows offset the first pass's rows in any totals. When the
' program type marks a point-of-sale or pool listing, both passes switch to alternate queries, and each
' row also gets payment text and a payment-specific period. Finally, listing tables are cleared
' and refreshed from the same range.
Imports System.Data.OleDb
Imports App.Queries

Partial Public Class Listados_Estadisticas
    Private Sub ListadoBeneficiosXMarca()

        ' Clearing first keeps earlier results out of the rebuilt table; the rows added below are
        ' later sent as inserts.
        WriteConnection.GrabacionBD(" DELETE FROM TC_Ventas_Tickets;")

        Dim tabla As New DataTable
        Dim consultaOleDb As String
        Dim adp As New OleDbDataAdapter("SELECT * From TC_Ventas_Tickets;", _reportsConnection)
        Dim adpControl As New OleDbCommandBuilder(adp)
        ' Passing True names the generated insert parameters after the columns, so they line up
        ' with the DataRow fields set below.
        adp.InsertCommand = adpControl.GetInsertCommand(True)
        adp.Fill(tabla)
        consultaOleDb = ""

        ' The end bound gets " 23:59:00" appended so the whole last day is included; a range
        ' ending on 31 March covers up to 31 March 23:59:00.
        consultaOleDb = StringTable.GetString(66083) & Format(_fromDate, DateFormat) & StringTable.GetString(11153) & Format(_toDate, DateFormat) & " 23:59:00# "
        If _programType.Contains("TPV") Or _programType.Contains("PISCINA") Or _programType.Contains("TPV_BAR") Then
            consultaOleDb = StringTable.GetString(67256) & Format(_fromDate, DateFormat) & StringTable.GetString(11153) & Format(_toDate, DateFormat) & " 23:59:00# "
        End If

        If _brandId > 0 Then
            consultaOleDb &= StringTable.GetString(68494) & _brandId
        End If

        If _storeSelection <> "" Then
            ' Quotes in the store selection are doubled before it is inserted in four places; a
            ' value like O'Neil becomes O''Neil.
            consultaOleDb = consultaOleDb & StringTable.GetString(19684) & Replace(_storeSelection, "'", "''") & StringTable.GetString(25497) & Replace(_storeSelection, "'", "''") & StringTable.GetString(40763) & Replace(_storeSelection, "'", "''") & StringTable.GetString(68541) & Replace(_storeSelection, "'", "''") & "';"
        End If

        Dim drControlOleDb As DataTableReader


        drControlOleDb = QueryConnection.ConsultaBD_DataTableReader(consultaOleDb)

        Do While drControlOleDb.Read

            Dim row As DataRow = tabla.NewRow()
            row("idTpv") = drControlOleDb("idTpv")
            ' The alternative identifier replaces idTpv only when it is not null and its text is
            ' longer than one character, so a one-character value keeps the original idTpv.
            If IsDBNull(drControlOleDb(StringTable.GetString(40908))) = False Then
                If drControlOleDb(StringTable.GetString(40908)).ToString.Length > 1 Then
                    row("idTpv") = drControlOleDb(StringTable.GetString(40908))
                End If
            End If
            row("fecha") = drControlOleDb("Fecha")
            row(StringTable.GetString(23549)) = drControlOleDb(StringTable.GetString(68596))
            row(StringTable.GetString(15671)) = drControlOleDb(StringTable.GetString(68613))
            row(StringTable.GetString(15715)) = drControlOleDb(StringTable.GetString(17139))
            row("periodo") = drControlOleDb(StringTable.GetString(40990))
            row(StringTable.GetString(17186)) = drControlOleDb(StringTable.GetString(41024))
            row("tickets") = drControlOleDb("Tickets")
            ' The key starts as the ticket number alone; in point-of-sale mode it is replaced
            ' below by ticket plus payment.
            row("concatenaIdTPVTicketPago") = drControlOleDb("Tickets")
            'Importes de Tickets de Salida
            If _programType.Contains("TPV") Or _programType.Contains("PISCINA") Or _programType.Contains("TPV_BAR") Then
                Dim _periodo As Double = 0
                ' The returned text is appended to the date for display, and _periodo, which
                ' starts at 0, is what periodo takes when a payment value is present.
                Dim pagoSaldado As String = DatabaseQueries.GetNameAndAmount(QueryConnection, CLng(drControlOleDb("Tickets")), CStr(IIf(IsDBNull(drControlOleDb("pago")), "", drControlOleDb("pago"))), _periodo)
                row("fecha") = drControlOleDb("Fecha") & " - " & pagoSaldado
                If IsDBNull(drControlOleDb("pago")) = False Then
                    ' Only payment values longer than one character replace the queried periodo;
                    ' for a one-character or empty value, periodo keeps the query's value.
                    If drControlOleDb("pago").ToString.Length > 1 And drControlOleDb("pago") <> "" Then
                        row("periodo") = _periodo
                    End If
                End If

                ' Joining ticket and payment keeps a ticket split over several payments distinct;
                ' ticket 1052 with payment "EF" gives "1052EF".
                row("concatenaIdTPVTicketPago") = drControlOleDb("Tickets") & drControlOleDb("pago")

            End If
            tabla.Rows.Add(row)

        Loop

        ' Same range, brand and store rules as the first pass, but built from a different query.
        consultaOleDb = StringTable.GetString(68630) & Format(_fromDate, DateFormat) & StringTable.GetString(11153) & Format(_toDate, DateFormat) & " 23:59:00# "
        If _programType.Contains("TPV") Or _programType.Contains("PISCINA") Or _programType.Contains("TPV_BAR") Then
            consultaOleDb = StringTable.GetString(69752) & Format(_fromDate, DateFormat) & StringTable.GetString(11153) & Format(_toDate, DateFormat) & " 23:59:00# "
        End If

        If _brandId > 0 Then
            consultaOleDb &= StringTable.GetString(68494) & _brandId
        End If

        If _storeSelection <> "" Then
            consultaOleDb = consultaOleDb & StringTable.GetString(20713) & Replace(_storeSelection, "'", "''") & StringTable.GetString(46355) & Replace(_storeSelection, "'", "''") & StringTable.GetString(40763) & Replace(_storeSelection, "'", "''") & StringTable.GetString(68541) & Replace(_storeSelection, "'", "''") & "';"
        End If

        drControlOleDb = QueryConnection.ConsultaBD_DataTableReader(consultaOleDb)

        Do While drControlOleDb.Read

            Dim row As DataRow = tabla.NewRow()
            row("idTpv") = drControlOleDb("idTpv")
            If IsDBNull(drControlOleDb(StringTable.GetString(40908))) = False Then
                If drControlOleDb(StringTable.GetString(40908)).ToString.Length > 1 Then
                    row("idTpv") = drControlOleDb(StringTable.GetString(40908))
                End If
            End If
            row("fecha") = drControlOleDb("Fecha")
            row(StringTable.GetString(23549)) = drControlOleDb(StringTable.GetString(68596))
            row(StringTable.GetString(15671)) = drControlOleDb(StringTable.GetString(68613))
            ' Negated so these rows subtract from totals; an amount of 25.50 is stored as -25.50,
            ' and the column set two lines below is negated likewise.
            row(StringTable.GetString(15715)) = -drControlOleDb(StringTable.GetString(17139))
            row("periodo") = drControlOleDb(StringTable.GetString(40990))
            row(StringTable.GetString(17186)) = -drControlOleDb(StringTable.GetString(41024))
            row("tickets") = drControlOleDb("Tickets")
            row("concatenaIdTPVTicketPago") = drControlOleDb("Tickets")
            'Importes de Tickets de Entrada
            If _programType.Contains("TPV") Or _programType.Contains("PISCINA") Or _programType.Contains("TPV_BAR") Then
                Dim _periodo As Double = 0
                Dim pagoSaldado As String = DatabaseQueries.GetNameAndAmount(QueryConnection, CLng(drControlOleDb("Tickets")), CStr(IIf(IsDBNull(drControlOleDb("pago")), "", drControlOleDb("pago"))), _periodo)
                row("fecha") = drControlOleDb("Fecha") & " - " & pagoSaldado
                If IsDBNull(drControlOleDb("pago")) = False Then
                    If drControlOleDb("pago").ToString.Length > 1 And drControlOleDb("pago") <> "" Then
                        row("periodo") = _periodo
                    End If
                End If
                row("concatenaIdTPVTicketPago") = drControlOleDb("Tickets") & drControlOleDb("pago")

            End If
            tabla.Rows.Add(row)

        Loop

        ' All rows from both passes are still in the Added state, so one Update inserts them
        ' together through the generated insert command.
        adp.Update(tabla)

        WriteConnection.GrabacionBD(StringTable.GetString(46424) & Replace(_clientName, "'", "''") & StringTable.GetString(46483) & Replace(espacio, "'", "''") & "';")

        If _migration Then
            ' Runs only in migration mode, and removes the listing rows whose Familia matches the
            ' selected store text.
            WriteConnection.GrabacionBD(" DELETE FROM TC_Listados_Ventas WHERE Familia LIKE '" & Replace(_storeSelection, "'", "''") & "';")
        End If

        ' Uses DateFormat for the dates, as the queries above do, and keeps the same 23:59:00
        ' end-of-day bound.
        WriteConnection.GrabacionBD(StringTable.GetString(59472) & Format(_fromDate, DateFormat) & StringTable.GetString(18636) & Format(_toDate, DateFormat) & " 23:59:00# ")

    End Sub


End Class
