' Fills a per-customer statistics table for the period from _fromDate up to, but not including,
' _toDate, then writes the report's parameter rows. It may first run a billing ranking report. It
' then reads "Solucion" sales sorted by customer and folds each run of rows for one customer into
' a single row of receipt count, total, cash and other amounts. When FullList is set, a second
' pass does the same over ventasBonos and appends further rows. The adapter's Update inserts all
' the rows at the end.
Partial Public Class Listados_Estadisticas
    Private Sub ListadoRankingFacturacion()
        Dim consulta As String
        Dim reader As System.Data.DataTableReader
        Dim ticket As Integer = 0
        ' Declares the @Ventas layout (cliente, nombre, ventas, acumulado, efectivo, otros). The
        ' adapter below reads these column names, and NewRow uses them.
        WriteConnection.GrabacionBD("Declare @Ventas TABLE (cliente BigInt, nombre varchar(200),ventas int, acumulado numeric(10,2), efectivo numeric(10,2), otros numeric(10,2))")
        Dim dt As DataTable
        Dim dataAdapter As OleDb.OleDbDataAdapter
        Dim commandBuilder As OleDb.OleDbCommandBuilder
        Dim valor As Long
        Dim fila As DataRow = Nothing
        ' The ranking report runs only when ApplyCashFilter is set, the period starts after
        ' LimitDate and the new object's continuar flag is true.
        If ApplyCashFilter Then
            If _fromDate > LimitDate Then
                Dim ListadoBD As New Listados_Caja_Ventas_Tpv.Listados_Estadisticas(_dataConnection, _reportsConnection, _language, _programType, _migration, _fromDate, _toDate, FullList, _storeSelection, 0)
                If ListadoBD.continuar Then
                    ListadoBD.CrearListadoRankingFacturacion()
                End If
            End If
        End If
        dt = New DataTable
        ' Fill is called here only to give dt the @Ventas schema. The command builder's insert
        ' command, which uses column names for its parameters, is what Update relies on later.
        dataAdapter = New OleDb.OleDbDataAdapter("select * from @Ventas order by nombre", _reportsConnection)
        commandBuilder = New OleDb.OleDbCommandBuilder(dataAdapter)
        dataAdapter.InsertCommand = commandBuilder.GetInsertCommand(True)
        dataAdapter.Fill(dt)

        ' Dates are compared as formatted strings, from inclusive to exclusive. Sorting by
        ' idCliente and then ticket keeps each customer's rows together, which the loop below
        ' depends on.
        consulta = "select ventas.idCliente, ventas.idCliente as cliente, clientes.razon, ventas.ticket, ventas.formaPago, ventas.importe as sol from ventas inner join clientes on clientes.idCliente=ventas.idCliente where ventas.concepto='Solucion' and ventas.cant>0 and ventas.fecha>='" & Format(_fromDate, DateFormat) & "' and ventas.fecha<'" & Format(_toDate, DateFormat) & "'"
        If _storeSelection <> "" Then
            ' A row passes the store filter if either the sale's store or the customer's store
            ' matches. Quotes are doubled to keep the literal intact.
            consulta = consulta & " and (ventas.tienda='" & Replace(_storeSelection, "'", "''") & "' or clientes.tienda='" & Replace(_storeSelection, "'", "''") & "')"
        End If
        consulta = consulta & " order by ventas.idCliente, ventas.ticket"
        valor = 0
        reader = QueryConnection.ConsultaBD_DataTableReader(consulta)
        ' The first row opens a row for its customer. A null ticket is remembered as 0.
        If reader.Read Then
            valor = CLng(reader.Item("idCliente"))
            fila = dt.NewRow
            fila.Item("Cliente") = reader.Item("cliente")
            fila.Item("nombre") = reader.Item("RAZON")
            fila.Item("ventas") = 0
            fila.Item("acumulado") = reader.Item("sol")
            If reader.Item("formaPago") = "Efectivo" Then
                fila.Item("efectivo") = reader.Item("sol")
            Else
                fila.Item("otros") = reader.Item("sol")
            End If
            ticket = CInt(IIf(IsDBNull(reader.Item("ticket")), 0, reader.Item("ticket")))
        End If
        While reader.Read
            ' For the same customer, nombre keeps the greater RAZON by comparison. The count rises
            ' only when the ticket differs from the previous row. For tickets 5, 5, 7 the count
            ' goes 0, 0, 1.
            If reader.Item("idCliente") = valor Then
                fila.Item("nombre") = IIf(reader.Item("RAZON") > fila.Item("nombre"), reader.Item("RAZON"), fila.Item("nombre"))
                If reader.Item("ticket") <> ticket Then
                    fila.Item("ventas") = fila.Item("ventas") + 1
                    ticket = CInt(reader.Item("ticket"))
                End If
                fila.Item("acumulado") = fila.Item("acumulado") + reader.Item("sol")
                If reader.Item("formaPago") = "Efectivo" Then
                    ' efectivo and otros may still be DBNull if this customer's first row went to
                    ' the other column, so null is treated as 0 before adding.
                    fila.Item("efectivo") = IIf(IsDBNull(fila.Item("efectivo")), 0, fila.Item("efectivo")) + reader.Item("sol")
                Else
                    fila.Item("otros") = IIf(IsDBNull(fila.Item("otros")), 0, fila.Item("otros")) + reader.Item("sol")
                End If
            Else
                ' A new idCliente closes the current row and starts a fresh one. A customer whose
                ' rows were not contiguous would get a second row.
                dt.Rows.Add(fila)
                fila = dt.NewRow
                valor = CLng(reader.Item("idCliente"))
                ticket = CInt(IIf(IsDBNull(reader.Item("ticket")), 0, reader.Item("ticket")))
                fila = dt.NewRow
                fila.Item("Cliente") = reader.Item("cliente")
                fila.Item("nombre") = reader.Item("RAZON")
                fila.Item("ventas") = 0
                fila.Item("acumulado") = reader.Item("sol")
                If reader.Item("formaPago") = "Efectivo" Then
                    fila.Item("efectivo") = reader.Item("sol")
                Else
                    fila.Item("otros") = reader.Item("sol")
                End If
            End If
        End While
        ' Adds the last customer's row, which the loop never closes. Resetting fila stops the
        ' second pass from adding it again.
        If fila Is Nothing = False Then
            dt.Rows.Add(fila)
            fila = Nothing
        End If
        If FullList Then
            ' ventasBonos has no ticket column here, so the count below rises on every row after a
            ' customer's first. The store filter uses clientes.tiendaBono instead of
            ' clientes.tienda.
            consulta = "select ventas.idCliente, ventas.idCliente as cliente, clientes.razon, ventas.formaPago, ventas.importe as sol from ventasBonos ventas inner join clientes on clientes.idCliente=ventas.idCliente where ventas.fecha>='" & Format(_fromDate, DateFormat) & "' and ventas.fecha<'" & Format(_toDate, DateFormat) & "'"
            If _storeSelection <> "" Then
                consulta = consulta & " and (ventas.tienda='" & Replace(_storeSelection, "'", "''") & "' or clientes.tiendaBono='" & Replace(_storeSelection, "'", "''") & "')"
            End If
            consulta = consulta & " order by ventas.idCliente"
            reader = QueryConnection.ConsultaBD_DataTableReader(consulta)
            If reader.Read Then
                valor = CLng(reader.Item("idCliente"))
                fila = dt.NewRow
                fila.Item("Cliente") = reader.Item("cliente")
                fila.Item("nombre") = reader.Item("RAZON")
                fila.Item("ventas") = 0
                fila.Item("acumulado") = reader.Item("sol")
                If reader.Item("formaPago") = "Efectivo" Then
                    fila.Item("efectivo") = reader.Item("sol")
                Else
                    fila.Item("otros") = reader.Item("sol")
                End If
            End If
            While reader.Read
                ' The accumulation mirrors the first pass. These rows are appended to the same dt,
                ' so a customer found in both sources ends up with separate rows.
                If reader.Item("idCliente") = valor Then
                    fila.Item("nombre") = IIf(reader.Item("RAZON") > fila.Item("nombre"), reader.Item("RAZON"), fila.Item("nombre"))
                    fila.Item("ventas") = fila.Item("ventas") + 1
                    fila.Item("acumulado") = fila.Item("acumulado") + reader.Item("sol")
                    If reader.Item("formaPago") = "Efectivo" Then
                        fila.Item("efectivo") = IIf(IsDBNull(fila.Item("efectivo")), 0, fila.Item("efectivo")) + reader.Item("sol")
                    Else
                        fila.Item("otros") = IIf(IsDBNull(fila.Item("otros")), 0, fila.Item("otros")) + reader.Item("sol")
                    End If
                Else
                    dt.Rows.Add(fila)
                    fila = dt.NewRow
                    valor = CLng(reader.Item("idCliente"))
                    fila = dt.NewRow
                    fila.Item("Cliente") = reader.Item("cliente")
                    fila.Item("nombre") = reader.Item("RAZON")
                    fila.Item("ventas") = 0
                    fila.Item("acumulado") = reader.Item("sol")
                    If reader.Item("formaPago") = "Efectivo" Then
                        fila.Item("efectivo") = reader.Item("sol")
                    Else
                        fila.Item("otros") = reader.Item("sol")
                    End If
                End If
            End While
            ' fila is set here only if the bonos query returned rows, because it was reset after
            ' the first pass or never assigned.
            If fila Is Nothing = False Then
                dt.Rows.Add(fila)
            End If
        End If
        ' Every row was added with Rows.Add, so Update sends each one through the generated insert
        ' command into @Ventas.
        dataAdapter.Update(dt)

        ' Brackets in _clientName are doubled so the table name stays inside its brackets.
        WriteConnection.GrabacionBD("INSERT INTO [" & Replace(_clientName, "]", "]]") & "] (Concepto) values('" & Replace(espacio, "'", "''") & "')")
        ' ToShortDateString formats the period with the current culture's short date pattern.
        WriteConnection.GrabacionBD("INSERT INTO ListadoParametros (Concepto,Cantidad) values('Periodo','Entre " & _fromDate.ToShortDateString & " y " & _toDate.ToShortDateString & "')")
        ' The store filter is recorded as a parameter only when a store is selected.
        If _storeSelection <> "" Then
            WriteConnection.GrabacionBD("INSERT INTO ListadoParametros (Concepto,Cantidad) values('Solo para Tipo: ','" & Replace(_storeSelection, "'", "''") & "')")
        End If
    End Sub
End Class
