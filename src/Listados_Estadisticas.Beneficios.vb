' Builds the rows of a customer statistics listing for a date range and writes them to the listing
' tables. When the cash filter is on and the start date is after LimitDate, a profit listing runs
' first. The listing table is then loaded through an OleDb adapter. Three queries follow: header
' records, line records, and budget lines priced by customer type. Each switches to sales, TPV
' sales and hour vouchers when the program type carries a voucher-day marker, and every result row
' becomes one new DataRow. Only after all three loops does a single Update insert those rows. The
' saved listing query is then copied into the table named by _clientName, and the copied rows are
' stamped with the range.
Imports Microsoft.Reporting.WinForms
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Utilidades
Imports App.Queries


Partial Public Class Listados_Estadisticas


    ''' <summary>
    ''' Takes no parameters; dates, store selection, program type, connections and mode flags all come
    ''' from the class fields, so they must be set before the call.
    ''' </summary>
    Private Sub ListadoBeneficios()

        WriteConnection.GrabacionBD("CreacionTablasMemorialistados")

        Dim rsProdServ As DataTableReader
        Dim sSql As String
        Dim dtMemoria As DataTable
        Dim adpMemoria As OleDbDataAdapter
        Dim cbMemoria As OleDbCommandBuilder

        ' The profit listing needs both conditions: ApplyCashFilter must be True and _fromDate
        ' must be strictly later than LimitDate; otherwise it is skipped without notice.
        If ApplyCashFilter = True Then
            'Primero calculo el resultado total
            If _fromDate > LimitDate Then
                ' Passes the same range and store selection on, with _supplierId converted by
                ' CInt, which raises OverflowException for values outside the Int32 range.
                Dim objEstad As New Listados_Caja_Ventas_Tpv.Listados_Estadisticas(_dataConnection, _reportsConnection, _language, _programType, _migration, _fromDate, _toDate, FullList, _storeSelection, _
                                                                                            CInt(_supplierId))
                ' CrearListadoBeneficios runs only if the constructor left continuar set to True.
                If (objEstad.continuar = True) Then
                    objEstad.CrearListadoBeneficios()
                End If

            End If
        End If

        'Creo una tabla en blanco, que será la utilizada
        dtMemoria = New DataTable
        adpMemoria = New OleDbDataAdapter("MemorialistadosSelectCamposTodos", _reportsConnection)
        cbMemoria = New OleDbCommandBuilder(adpMemoria)
        adpMemoria.InsertCommand = cbMemoria.GetInsertCommand(True)
        adpMemoria.Fill(dtMemoria)

        'Y Ahora relleno la tabla memorialistados con los artículos que existen en este rango de fechas,
        ' para que salgan en el listado aunque estén a 0

        sSql = ""
        ' Dates are written between # delimiters as Access date literals in DateFormat, and both
        ' bounds are inclusive.
        sSql = String.Concat("Select clientes.nif as nif, clientes.nombre as nomCliente, averias.idCliente as idCliente" _
           & " from averias inner join clientes on averias.idCliente=clientes.idCliente " _
           & " where averias.fecha>=#", Format(_fromDate, DateFormat), "# and averias.fecha<=#", Format(_toDate, DateFormat), "#")
        ' Either spelling of the voucher-day marker in _programType switches the source from averias to
        ' ventas joined with ventastpv, filtered on the TPV date.
        If _programType.Contains(":/(Bonos: Días)/") Or _programType.Contains(":/(Bono[Días])/") Then
            sSql = String.Concat("Select clientes.nif as nif, clientes.nombre as nomCliente, ventas.idCliente as idCliente" _
           & " from (ventas inner join ventastpv on ventas.idVenta=ventastpv.idVenta) inner join clientes on ventas.idCliente=clientes.idCliente " _
           & " where ventastpv.fecha>=#", Format(_fromDate, DateFormat), "# and ventastpv.fecha<=#", Format(_toDate, DateFormat), "#")
        End If
        ' A positive _supplierId appends a fechaLimiteBono condition with its value as text after
        ' a # delimiter; zero or a negative value adds nothing.
        If _supplierId > 0 Then sSql = String.Concat(sSql, " and fechaLimiteBono>=#", CStr(_supplierId))

        ' An empty store selection leaves the query as is; otherwise the selection text is
        ' concatenated after " and " into the condition.
        If _storeSelection = "" Then : Else : sSql = String.Concat(sSql, " and ", _storeSelection, "", _storeSelection, "", _storeSelection, "", _storeSelection, "")
        End If

        ' Each of the three queries replaces rsProdServ with a new reader, read to its end by the
        ' loop that follows.
        rsProdServ = QueryConnection.ConsultaBD_DataTableReader(sSql)
        ' One listing row per result row, with no grouping, so a customer with several records in
        ' range appears once per record.
        While rsProdServ.Read
            Dim NewFila As DataRow = dtMemoria.NewRow
            NewFila("rc") = rsProdServ("nomCliente")
            If IsDBNull(rsProdServ("codigo")) = False Then

                ' DataTable column lookup ignores case when no column with the exact case exists,
                ' so RC normally addresses the rc column, replacing the customer name with codigo
                ' when codigo is non-empty.
                If rsProdServ("codigo").ToString.Length > 0 Then NewFila("RC") = rsProdServ("codigo")
            End If
            NewFila("categoria") = rsProdServ("nif")
            NewFila("IdProdServ") = rsProdServ("idCliente")

            NewFila("eventosProdserv") = rsProdServ("idCliente")
            NewFila("eventos") = rsProdServ("tpv_sm")

            If IsDBNull(rsProdServ("tpv_sm")) = False Then
                ' IIf evaluates both of its arguments before choosing; here the non-null branch
                ' copies tpv_sm.
                NewFila("nombreEventosProdserv") = IIf(IsDBNull(rsProdServ("tpv_sm")), 0, (rsProdServ("tpv_sm")))
            Else
                NewFila("nombreEventosProdserv") = IIf(IsDBNull(rsProdServ("")), 0, (rsProdServ("")))
            End If


            NewFila("nombreProdServ") = rsProdServ("nomCliente")
            NewFila("") = rsProdServ("idCliente")
            NewFila("eventosProdserv") = rsProdServ("idCliente")


            ' In voucher mode GetNameAndAmount receives the customer id and tpv_sm as text and
            ' fills resultado by reference. The returned name is appended to nif in categoria, and
            ' resultado replaces nombreEventosProdserv only when tpv_sm is non-null and non-empty.
            If _programType.Contains(":/(Bonos: Días)/") Or _programType.Contains(":/(Bono[Días])/") Then
                Dim resultado As Double = 0
                Dim nombre As String = DatabaseQueries.GetNameAndAmount(QueryConnection, CLng(rsProdServ("idCliente")), CStr(IIf(IsDBNull(rsProdServ("tpv_sm")), "", rsProdServ("tpv_sm"))), resultado)
                NewFila("categoria") = rsProdServ("nif") & "" & nombre
                If IsDBNull(rsProdServ("tpv_sm")) = False Then
                    If rsProdServ("tpv_sm").ToString().Length > 0 And rsProdServ("tpv_sm") <> "" Then
                        NewFila("nombreEventosProdserv") = resultado
                    End If
                End If


                ' The key joins id and tpv_sm as text, e.g. idCliente 15 and tpv_sm "A2" give
                ' "15A2".
                NewFila("eventosProdserv") = rsProdServ("idCliente") & rsProdServ("tpv_sm")


            End If


            ' Added rows stay in memory until the single Update after the third loop.
            dtMemoria.Rows.Add(NewFila)
        End While


        'Y Ahora relleno la tabla memorialistados con los artículos que existen en este rango de fechas,
        ' para que salgan en el listado aunque estén a 0, en cajasLineas que estén en las ventas tpv
        ' entre pagos agrupados y los de pendientes de cobro fecha anterior
        sSql = String.Concat("Select clientes.nif as nif, clientes.nombre as nomCliente, averiaslineas.idCliente as idCliente" _
         & " from ((averias inner join averiaslineas on averias.idAveria=averiasLineas.idAveria) inner join clientes on averias.idCliente=clientes.idCliente) " _
         & " where averias.fecha>=#", Format(_fromDate, DateFormat), "# and averias.fecha<=#", Format(_toDate, DateFormat), "#")
        ' This second pass reads line-level records, averiaslineas or, in voucher mode,
        ' ventaslineas joined to ventastpv, under the same date, limit and store conditions.
        If _programType.Contains(":/(Bonos: Días)/") Or _programType.Contains(":/(Bono[Días])/") Then
            sSql = String.Concat("Select clientes.nif as nif, clientes.nombre as nomCliente, ventaslineas.idCliente as idCliente" _
             & " from ((ventas inner join ventaslineas on ventas.idVenta=ventasLineas.idVenta) " _
             & "inner join ventastpv on ventas.idVenta=ventastpv.idVenta) inner join clientes on ventas.idCliente=clientes.idCliente " _
             & " where ventastpv.fecha>=#", Format(_fromDate, DateFormat), "# and ventastpv.fecha<=#", Format(_toDate, DateFormat), "#")
        End If
        If _supplierId > 0 Then sSql = String.Concat(sSql, " and fechaLimiteBono>=#", CStr(_supplierId))

        If _storeSelection = "" Then : Else : sSql = String.Concat(sSql, " and ", _storeSelection, "", _storeSelection, "", _storeSelection, "", _storeSelection, "")
        End If


        rsProdServ = QueryConnection.ConsultaBD_DataTableReader(sSql)
        ' Maps each row exactly as the first loop does, so a record present at both header and
        ' line level yields two rows.
        While rsProdServ.Read

            Dim NewFila As DataRow = dtMemoria.NewRow
            NewFila("rc") = rsProdServ("nomCliente")
            If IsDBNull(rsProdServ("codigo")) = False Then

                If rsProdServ("codigo").ToString.Length > 0 Then NewFila("RC") = rsProdServ("codigo")
            End If
            NewFila("categoria") = rsProdServ("nif")
            NewFila("IdProdServ") = rsProdServ("idCliente")

            NewFila("eventosProdserv") = rsProdServ("idCliente")
            NewFila("eventos") = rsProdServ("tpv_sm")

            If IsDBNull(rsProdServ("tpv_sm")) = False Then
                NewFila("nombreEventosProdserv") = IIf(IsDBNull(rsProdServ("tpv_sm")), 0, (rsProdServ("tpv_sm")))
            Else
                NewFila("nombreEventosProdserv") = IIf(IsDBNull(rsProdServ("")), 0, (rsProdServ("")))
            End If


            NewFila("nombreProdServ") = rsProdServ("nomCliente")
            NewFila("") = rsProdServ("idCliente")
            NewFila("eventosProdserv") = rsProdServ("idCliente")


            If _programType.Contains(":/(Bonos: Días)/") Or _programType.Contains(":/(Bono[Días])/") Then
                Dim resultado As Double = 0
                Dim nombre As String = DatabaseQueries.GetNameAndAmount(QueryConnection, CLng(rsProdServ("idCliente")), CStr(IIf(IsDBNull(rsProdServ("tpv_sm")), "", rsProdServ("tpv_sm"))), resultado)
                NewFila("categoria") = rsProdServ("nif") & "" & nombre
                If IsDBNull(rsProdServ("tpv_sm")) = False Then
                    If rsProdServ("tpv_sm").ToString().Length > 0 And rsProdServ("tpv_sm") <> "" Then
                        NewFila("nombreEventosProdserv") = resultado
                    End If
                End If


                NewFila("eventosProdserv") = rsProdServ("idCliente") & rsProdServ("tpv_sm")


            End If


            dtMemoria.Rows.Add(NewFila)
        End While


        'Y Ahora relleno la tabla memorialistados con los artículos que existen en este rango de fechas,
        ' para que salgan en el listado aunque estén a 0, en cajasLineas que estén en las ventas tpv
        ' entre pagos agrupados y los de pendientes de cobro fecha anterior
        sSql = String.Concat("Select * " _
         & " from productoservicio inner join presupuestolineas on" _
          & " productoServicio.IdProdServ=presupuestoLineas.IdProdServ Inner join precios on " _
          & " precios.idArticulo=presupuestoLineas.idProdServ, presupuestos, clientes " _
          & " where presupuestos.idPresupuesto=presupuestoLineas.idPresupuesto" _
         & "  and precios.idTipoCliente=clientes.idTipoCliente and presupuestos.idCliente=clientes.idCliente" _
         & " and presupuestos.fecha >=#", Format(_fromDate, DateFormat), "# and presupuestos.fecha<=#", Format(_toDate, DateFormat), "#")
        ' In voucher mode the price join by customer type is replaced with bonosHoras rows whose
        ' idT matches the budget line.
        If _programType.Contains(":/(Bonos: Días)/") Or _programType.Contains(":/(Bono[Días])/") Then
            sSql = String.Concat("Select * " _
             & " from productoservicio inner join presupuestolineas on" _
              & " productoServicio.IdProdServ=presupuestoLineas.IdProdServ Inner join bonoshoras on " _
              & " bonosHoras.idT=presupuestoLineas.idPresupuestoLinea, presupuestos, clientes " _
              & " where presupuestos.idPresupuesto=presupuestoLineas.idPresupuesto" _
             & "  and presupuestos.idCliente=clientes.idCliente" _
             & " and presupuestos.fecha >=#", Format(_fromDate, DateFormat), "# and presupuestos.fecha<=#", Format(_toDate, DateFormat), "#")
        End If
        If _supplierId > 0 Then sSql = String.Concat(sSql, " and fechaLimiteBono>=#", CStr(_supplierId))

        If _storeSelection = "" Then : Else : sSql = String.Concat(sSql, " and ", _storeSelection, "", _storeSelection, "", _storeSelection, "", _storeSelection, "")
        End If
        rsProdServ = QueryConnection.ConsultaBD_DataTableReader(sSql)


        While rsProdServ.Read
            Dim NewFila As DataRow = dtMemoria.NewRow
            ' A null description becomes "", so the branch below treats missing and empty
            ' descriptions alike.
            Dim descripcion As String = CStr(IIf(IsDBNull(rsProdServ("descripcion")), "", (rsProdServ("descripcion"))))
            NewFila("rc") = rsProdServ("nomCliente")
            If IsDBNull(rsProdServ("codigo")) = False Then

                If rsProdServ("codigo").ToString.Length > 0 Then NewFila("RC") = rsProdServ("codigo")
            End If
            NewFila("categoria") = rsProdServ("nif")
            NewFila("IdProdServ") = rsProdServ("idCliente")

            NewFila("eventosProdserv") = rsProdServ("idCliente")

            ' Without a description, a negative nomCliente zeroes nombreEventosProdserv and forces
            ' eventos negative through -Abs, so tpv_sm 3 or -3 both give -3.
            If descripcion = "" Then
                NewFila("nombreProdServ") = rsProdServ("nomCliente")
                If rsProdServ("nomCliente") < 0 Then
                    NewFila("nombreEventosProdserv") = 0
                    NewFila("eventos") = Math.Abs(rsProdServ("tpv_sm")) * -1
                Else
                    If IsDBNull(rsProdServ("tpv_sm")) = False Then
                        NewFila("nombreEventosProdserv") = IIf(IsDBNull(rsProdServ("tpv_sm")), 0, (rsProdServ("tpv_sm")))
                    Else
                        NewFila("nombreEventosProdserv") = IIf(IsDBNull(rsProdServ("")), 0, (rsProdServ("")))
                    End If
                    NewFila("eventos") = rsProdServ("tpv_sm")
                End If
            Else
                ' With a description both eventos and nombreProdServ are negated outright, so 3
                ' becomes -3 and -3 becomes 3.
                NewFila("eventos") = -rsProdServ("tpv_sm")
                If IsDBNull(rsProdServ("tpv_sm")) = False Then
                    NewFila("nombreEventosProdserv") = IIf(IsDBNull(rsProdServ("tpv_sm")), 0, (rsProdServ("tpv_sm")))
                Else
                    NewFila("nombreEventosProdserv") = IIf(IsDBNull(rsProdServ("")), 0, (rsProdServ("")))
                End If
                NewFila("nombreProdServ") = -rsProdServ("nomCliente")
            End If

            NewFila("") = rsProdServ("idCliente")
            NewFila("eventosProdserv") = rsProdServ("idCliente")


            ' Unlike the first two loops, the voucher lookup here runs only when tpv_sm is
            ' non-null, and the row otherwise keeps the values set above.
            If _programType.Contains(":/(Bonos: Días)/") Or _programType.Contains(":/(Bono[Días])/") Then
                If IsDBNull(rsProdServ("tpv_sm")) = False Then
                    Dim resultado As Double = 0
                    Dim nombre As String = DatabaseQueries.GetNameAndAmount(QueryConnection, CLng(rsProdServ("idCliente")), CStr(rsProdServ("tpv_sm")), resultado)
                    NewFila("categoria") = rsProdServ("nif") & "" & nombre
                    If rsProdServ("tpv_sm").ToString().Length > 0 And rsProdServ("tpv_sm") <> "" Then
                        NewFila("nombreEventosProdserv") = resultado
                    End If
                    NewFila("eventosProdserv") = rsProdServ("idCliente") & rsProdServ("tpv_sm")
                End If
            End If


            dtMemoria.Rows.Add(NewFila)
        End While

        ' A single Update writes every row added by the three loops, which is why it comes after
        ' the last loop and before the copy below.
        adpMemoria.Update(dtMemoria)


        ' Appends the saved query's rows, ordered by tpv_sm, to the table named by _clientName, with
        ' espacio placed before the query name; it must follow Update so the inserted rows are
        ' included.
        WriteConnection.GrabacionBD(String.Concat("insert into ", _clientName, " Select * from ", espacio, "MemorialistadosSelectCamposTodos order by tpv_sm;"))

        ' Only in migration mode: rows whose nombreProdServ contains "Al Contado", matched with
        ' Access Like and * wildcards, get the store selection text in eventosDtoExtra.
        If _migration = True Then WriteConnection.GrabacionBD("update  set eventosDtoExtra= '" & _storeSelection & "' where ((([].[nombreProdServ] ) Like ""*Al Contado*""));")

        ' Stamps all rows with fecha and fechaHasta as short date strings in the current culture's
        ' format, with no where clause limiting the rows.
        WriteConnection.GrabacionBD("update  set fecha='" & _fromDate.ToShortDateString & "',fechaHasta='" & _toDate.ToShortDateString & "';")
End Sub

End Class
