' Fills the local table behind the hourly occupancy listing, then writes totals and logs the
' range, employee and store. ListadoOcupacionXHoras may first run the cash-register occupancy
' listing. It then loads the target table through an adapter on _reportsConnection and runs four
' to six queries through QueryConnection, all built with the same date, store and employee
' filters. Two to four of these fold consecutive records of one date into a single row with one
' slot per index value. Two others only add amounts into four running totals. After the adapter
' inserts the new rows, totals that pass their tests are written through Update_BD_Local. The
' method reads the fields that CrearListadoOcupacionXHoras sets before starting it on a thread.
Imports App.Queries
Imports App.Queries.StringTable

Partial Public Class Listados_Estadisticas

    Private Sub ListadoOcupacionXHoras()
        Dim Texto_Sql_frases As String
        Dim lector As DataTableReader
        ' The flags and the four running totals take their starting values from IntConstants. The
        ' sums read below are added on top of those values rather than to zero.
        Dim inicio_dia2 As Boolean = IntConstants.GetInt32(7196) <> 0
        Dim inicio_dia As Boolean = IntConstants.GetInt32(7200) <> 0
        Dim suplidos_realizados As Double = IntConstants.GetDouble(7204)
        Dim suplidos_utilizados As Double = IntConstants.GetDouble(7212)
        Dim tpv_efectivo As Double = IntConstants.GetDouble(7220)
        Dim tpv_tarjeta As Double = IntConstants.GetDouble(7228)
        WriteConnection.GrabacionBD(mensaje_estandar(10253))
        Dim tabla As DataTable
        Dim Adaptador As OleDb.OleDbDataAdapter
        Dim cb As OleDb.OleDbCommandBuilder
        Dim fechaComparar As Date
        Dim fila As DataRow
        Dim resultado_grabacion_bd, resultado_grabacion_bd2 As Double

        If ApplyCashFilter Then
            ' The helper listing runs when ApplyCashFilter is set and the comparison of _fromDate
            ' with LimitDate matches the constant tests, and then only if the helper reports
            ' continuar.
            If If(Date.Compare(_fromDate, LimitDate) > IntConstants.GetInt32(7236), 1, 0) = IntConstants.GetInt32(7240) Then
                Dim listadoCaja As New Listados_Caja_Ventas_Tpv.Listados_Estadisticas(_dataConnection, _reportsConnection, _language, _programType, _migration, _fromDate, _toDate, FullList, _storeSelection, IntConstants.GetInt32(7244))
                If listadoCaja.continuar Then listadoCaja.CrearListadoOcupacionXHoras()
            End If
        End If

        tabla = New DataTable
        Adaptador = New OleDb.OleDbDataAdapter(mensaje_estandar(10298), _reportsConnection)
        cb = New OleDb.OleDbCommandBuilder(Adaptador)
        Adaptador.InsertCommand = cb.GetInsertCommand(IntConstants.GetInt32(7248) <> 0)
        ' Fill loads the table's current rows, which stay Unchanged, so the Update near the end
        ' inserts only the rows added in this method.
        Adaptador.Fill(tabla)

        ' Each query joins a prefix, both dates formatted by DateFormat and a closing piece. A
        ' non-empty _storeSelection adds a store condition. An EmployeeCode above the threshold
        ' adds an employee condition, and CrearListadoOcupacionXHoras passes -1 when no employee
        ' is given.
        Texto_Sql_frases = mensaje_estandar(19388) + _
                            Format(_fromDate, DateFormat) + _
                            mensaje_estandar(11153) + _
                            Format(_toDate, DateFormat) + _
                            mensaje_estandar(18701)
        If _storeSelection <> "" Then Texto_Sql_frases += mensaje_estandar(19684) + _storeSelection + _
                                                          mensaje_estandar(11230)
        If EmployeeCode > IntConstants.GetInt32(7284) Then Texto_Sql_frases += mensaje_estandar(19757) + _
                                                                             CStr(EmployeeCode)
        Texto_Sql_frases += mensaje_estandar(19800)

        lector = QueryConnection.ConsultaBD_DataTableReader(Texto_Sql_frases)
        ' fila is created before the first read. On an empty result it stays blank, and inicio_dia
        ' keeps the value taken from 7200.
        fila = tabla.NewRow
        If lector.Read Then
            inicio_dia = IntConstants.GetInt32(7288) <> 0
            fechaComparar = lector(mensaje_estandar(17003))
            fila(mensaje_estandar(16990)) = lector(mensaje_estandar(17003))
            ' CallByName sets a slot through the member named by text 19925. The slot's name is
            ' text 19934 followed by the value under 19945 minus a constant, and it receives the
            ' value under 19964, so each distinct index fills its own slot in the same row.
            CallByName(fila, mensaje_estandar(19925), CallType.Let, mensaje_estandar(19934) & (lector(mensaje_estandar(19945)) - IntConstants.GetInt32(7300)), lector(mensaje_estandar(19964)))
            fila(mensaje_estandar(15671)) = lector(mensaje_estandar(19983))
            fila(mensaje_estandar(15715)) = IntConstants.GetInt32(7308)
        End If
        ' Records merge into one row only while the value under 17003 repeats on consecutive
        ' reads. Amounts under 19983 are summed, so three records of one date with 10, 5 and 7
        ' give a single row holding 22. A record with a different date makes a separate row, even
        ' if that date appeared earlier.
        While lector.Read
            If fechaComparar = lector(mensaje_estandar(17003)) Then
                CallByName(fila, mensaje_estandar(19925), CallType.Let, mensaje_estandar(19934) & (lector(mensaje_estandar(19945)) - IntConstants.GetInt32(7324)), lector(mensaje_estandar(19964)))
                fila(mensaje_estandar(15671)) += lector(mensaje_estandar(19983))
                fila(mensaje_estandar(15715)) = IntConstants.GetInt32(7332)
            Else
                ' A new date pushes the finished row into the table and starts a fresh one, so
                ' each row is added exactly once.
                tabla.Rows.Add(fila)
                fila = tabla.NewRow
                fechaComparar = lector(mensaje_estandar(17003))
                fila(mensaje_estandar(16990)) = lector(mensaje_estandar(17003))
                CallByName(fila, mensaje_estandar(19925), CallType.Let, mensaje_estandar(19934) & (lector(mensaje_estandar(19945)) - IntConstants.GetInt32(7344)), lector(mensaje_estandar(19964)))
                fila(mensaje_estandar(15671)) = lector(mensaje_estandar(19983))
                fila(mensaje_estandar(15715)) = IntConstants.GetInt32(7352)
            End If
        End While

        ' The last grouped row is never pushed inside the loop. It is added here, and only when
        ' inicio_dia is set.
        If inicio_dia Then tabla.Rows.Add(fila)

        ' The second grouping pass uses a different prefix and store piece (20308). Its rows go
        ' into the same table after those of the first pass.
        Texto_Sql_frases = mensaje_estandar(20008) + _
                            Format(_fromDate, DateFormat) + _
                            mensaje_estandar(11153) + _
                            Format(_toDate, DateFormat) + _
                            mensaje_estandar(18701)
        If _storeSelection <> "" Then Texto_Sql_frases += mensaje_estandar(20308) + _storeSelection + _
                                                          mensaje_estandar(11230)
        If EmployeeCode > IntConstants.GetInt32(7388) Then Texto_Sql_frases += mensaje_estandar(19757) + _
                                                                             CStr(EmployeeCode)
        Texto_Sql_frases += mensaje_estandar(19800)

        lector = QueryConnection.ConsultaBD_DataTableReader(Texto_Sql_frases)
        ' fila is replaced only when a record is read. With no records, inicio_dia2 keeps the
        ' value from 7392 and fila still refers to the row left by the first pass.
        inicio_dia2 = IntConstants.GetInt32(7392) <> 0
        If lector.Read Then
            inicio_dia2 = IntConstants.GetInt32(7396) <> 0
            fila = tabla.NewRow
            fechaComparar = lector(mensaje_estandar(17003))
            fila(mensaje_estandar(16990)) = lector(mensaje_estandar(17003))
            CallByName(fila, mensaje_estandar(19925), CallType.Let, mensaje_estandar(19934) & (lector(mensaje_estandar(19945)) - IntConstants.GetInt32(7408)), lector(mensaje_estandar(19964)))
            fila(mensaje_estandar(15671)) = lector(mensaje_estandar(19983))
            fila(mensaje_estandar(15715)) = IntConstants.GetInt32(7416)
        End If
        ' The folding works as in the first pass: slots are set by index, amounts are summed per
        ' run of equal dates, and a date change pushes the row.
        While lector.Read
            If fechaComparar = lector(mensaje_estandar(17003)) Then
                CallByName(fila, mensaje_estandar(19925), CallType.Let, mensaje_estandar(19934) & (lector(mensaje_estandar(19945)) - IntConstants.GetInt32(7432)), lector(mensaje_estandar(19964)))
                fila(mensaje_estandar(15671)) += lector(mensaje_estandar(19983))
                fila(mensaje_estandar(15715)) = IntConstants.GetInt32(7440)
            Else
                tabla.Rows.Add(fila)
                fila = tabla.NewRow
                fechaComparar = lector(mensaje_estandar(17003))
                fila(mensaje_estandar(16990)) = lector(mensaje_estandar(17003))
                CallByName(fila, mensaje_estandar(19925), CallType.Let, mensaje_estandar(19934) & (lector(mensaje_estandar(19945)) - IntConstants.GetInt32(7452)), lector(mensaje_estandar(19964)))
                fila(mensaje_estandar(15671)) = lector(mensaje_estandar(19983))
                fila(mensaje_estandar(15715)) = IntConstants.GetInt32(7460)
            End If
        End While
        If inicio_dia2 Then tabla.Rows.Add(fila)

        ' This query and the next share the prefix, filters and closing pieces and differ only in
        ' their middle piece, 20843 here and 21129 there. Neither adds rows to the table.
        Texto_Sql_frases = mensaje_estandar(20385) + _
                            Format(_fromDate, DateFormat) + _
                            mensaje_estandar(11153) + _
                            Format(_toDate, DateFormat) + _
                            mensaje_estandar(18701)
        If _storeSelection <> "" Then Texto_Sql_frases += mensaje_estandar(20713) + _storeSelection + _
                                                          mensaje_estandar(11230)
        If EmployeeCode > IntConstants.GetInt32(7496) Then Texto_Sql_frases += mensaje_estandar(19757) + _
                                                                             CStr(EmployeeCode)
        Texto_Sql_frases += mensaje_estandar(20782)
        Texto_Sql_frases += mensaje_estandar(20843)
        Texto_Sql_frases += mensaje_estandar(20936)

        lector = QueryConnection.ConsultaBD_DataTableReader(Texto_Sql_frases)
        inicio_dia2 = IntConstants.GetInt32(7500) <> 0
        If lector.Read Then
            inicio_dia2 = IntConstants.GetInt32(7504) <> 0
            ' Each record goes into one of two totals, chosen by whether its boolean under 21096
            ' equals the flag built from the constant. Its amount under 19983 is added to that
            ' total.
            If lector(mensaje_estandar(21096)) = (IntConstants.GetInt32(7508) <> 0) Then
                suplidos_realizados += lector(mensaje_estandar(19983))
            Else
                suplidos_utilizados += lector(mensaje_estandar(19983))
            End If
        End If
        While lector.Read
            If lector(mensaje_estandar(21096)) = (IntConstants.GetInt32(7516) <> 0) Then
                suplidos_realizados += lector(mensaje_estandar(19983))
            Else
                suplidos_utilizados += lector(mensaje_estandar(19983))
            End If
        End While

        Texto_Sql_frases = mensaje_estandar(20385) + _
                            Format(_fromDate, DateFormat) + _
                            mensaje_estandar(11153) + _
                            Format(_toDate, DateFormat) + _
                            mensaje_estandar(18701)
        If _storeSelection <> "" Then Texto_Sql_frases += mensaje_estandar(20713) + _storeSelection + _
                                                          mensaje_estandar(11230)
        If EmployeeCode > IntConstants.GetInt32(7556) Then Texto_Sql_frases += mensaje_estandar(19757) + _
                                                                             CStr(EmployeeCode)
        Texto_Sql_frases += mensaje_estandar(20782)
        Texto_Sql_frases += mensaje_estandar(21129)
        Texto_Sql_frases += mensaje_estandar(20936)

        lector = QueryConnection.ConsultaBD_DataTableReader(Texto_Sql_frases)
        inicio_dia2 = IntConstants.GetInt32(7560) <> 0
        If lector.Read Then
            inicio_dia2 = IntConstants.GetInt32(7564) <> 0
            ' The split works the same way, here into tpv_efectivo and tpv_tarjeta. An empty
            ' result leaves both totals at their starting values.
            If lector(mensaje_estandar(21096)) = (IntConstants.GetInt32(7568) <> 0) Then
                tpv_efectivo += lector(mensaje_estandar(19983))
            Else
                tpv_tarjeta += lector(mensaje_estandar(19983))
            End If
        End If
        While lector.Read
            If lector(mensaje_estandar(21096)) = (IntConstants.GetInt32(7576) <> 0) Then
                tpv_efectivo += lector(mensaje_estandar(19983))
            Else
                tpv_tarjeta += lector(mensaje_estandar(19983))
            End If
        End While

        ' This grouping pass runs only when _programType contains any of five texts. It writes
        ' rows in the same shape as the first two passes.
        If _programType.Contains(mensaje_estandar(21222)) Or _programType.Contains(mensaje_estandar(21239)) Or _programType.Contains(mensaje_estandar(21260)) Or _programType.Contains(mensaje_estandar(21267)) Or _programType.Contains(mensaje_estandar(21284)) Then

            Texto_Sql_frases = mensaje_estandar(21301) + Format(_fromDate, DateFormat) + _
                                mensaje_estandar(11153) + _
                                Format(_toDate, DateFormat) + _
                                mensaje_estandar(18701)
            If _storeSelection <> "" Then Texto_Sql_frases += mensaje_estandar(21607) + _storeSelection + _
                                                              mensaje_estandar(11230)
            If EmployeeCode > IntConstants.GetInt32(7616) Then Texto_Sql_frases += mensaje_estandar(19757) + _
                                                                                 CStr(EmployeeCode)
            Texto_Sql_frases += mensaje_estandar(19800)
            ' As in the second pass, fila is replaced only on a successful read, and inicio_dia2
            ' decides whether the last row is added.
            lector = QueryConnection.ConsultaBD_DataTableReader(Texto_Sql_frases)
            inicio_dia2 = IntConstants.GetInt32(7620) <> 0
            If lector.Read Then
                inicio_dia2 = IntConstants.GetInt32(7624) <> 0
                fila = tabla.NewRow
                fechaComparar = lector(mensaje_estandar(17003))
                fila(mensaje_estandar(16990)) = lector(mensaje_estandar(17003))
                CallByName(fila, mensaje_estandar(19925), CallType.Let, mensaje_estandar(19934) & (lector(mensaje_estandar(19945)) - IntConstants.GetInt32(7636)), lector(mensaje_estandar(19964)))
                fila(mensaje_estandar(15671)) = lector(mensaje_estandar(19983))
                fila(mensaje_estandar(15715)) = IntConstants.GetInt32(7644)
            End If
            While lector.Read
                If fechaComparar = lector(mensaje_estandar(17003)) Then
                    CallByName(fila, mensaje_estandar(19925), CallType.Let, mensaje_estandar(19934) & (lector(mensaje_estandar(19945)) - IntConstants.GetInt32(7660)), lector(mensaje_estandar(19964)))
                    fila(mensaje_estandar(15671)) += lector(mensaje_estandar(19983))
                    fila(mensaje_estandar(15715)) = IntConstants.GetInt32(7668)
                Else
                    tabla.Rows.Add(fila)
                    fila = tabla.NewRow
                    fechaComparar = lector(mensaje_estandar(17003))
                    fila(mensaje_estandar(16990)) = lector(mensaje_estandar(17003))
                    CallByName(fila, mensaje_estandar(19925), CallType.Let, mensaje_estandar(19934) & (lector(mensaje_estandar(19945)) - IntConstants.GetInt32(7680)), lector(mensaje_estandar(19964)))
                    fila(mensaje_estandar(15671)) = lector(mensaje_estandar(19983))
                    fila(mensaje_estandar(15715)) = IntConstants.GetInt32(7688)
                End If
            End While
            If inicio_dia2 Then tabla.Rows.Add(fila)
        End If

        ' With FullList one more grouping pass runs. Unlike the others, it leaves column 15715
        ' unset.
        If FullList Then
            Texto_Sql_frases = mensaje_estandar(21690) + Format(_fromDate, DateFormat) + _
                                mensaje_estandar(11153) + _
                                Format(_toDate, DateFormat) + _
                                mensaje_estandar(18701)
            If _storeSelection <> "" Then Texto_Sql_frases += mensaje_estandar(18197) + _storeSelection + _
                                                              mensaje_estandar(11230)
            If EmployeeCode > IntConstants.GetInt32(7724) Then Texto_Sql_frases += mensaje_estandar(19757) + _
                                                                                 CStr(EmployeeCode)
            Texto_Sql_frases += mensaje_estandar(19800)
            lector = QueryConnection.ConsultaBD_DataTableReader(Texto_Sql_frases)
            fila = tabla.NewRow
            ' inicio_dia2 starts False and turns True on the first read, so an empty result adds
            ' no row here.
            inicio_dia2 = False
            If lector.Read Then
                inicio_dia2 = True
                fechaComparar = lector(mensaje_estandar(17003))
                fila(mensaje_estandar(16990)) = lector(mensaje_estandar(17003))
                CallByName(fila, mensaje_estandar(19925), CallType.Let, mensaje_estandar(19934) & (lector(mensaje_estandar(19945)) - IntConstants.GetInt32(7736)), lector(mensaje_estandar(19964)))
                fila(mensaje_estandar(15671)) = lector(mensaje_estandar(19983))
            End If
            While lector.Read
                If fechaComparar = lector(mensaje_estandar(17003)) Then
                    CallByName(fila, mensaje_estandar(19925), CallType.Let, mensaje_estandar(19934) & (lector(mensaje_estandar(19945)) - IntConstants.GetInt32(7756)), lector(mensaje_estandar(19964)))
                    fila(mensaje_estandar(15671)) += lector(mensaje_estandar(19983))
                Else
                    tabla.Rows.Add(fila)
                    fila = tabla.NewRow
                    fechaComparar = lector(mensaje_estandar(17003))
                    fila(mensaje_estandar(16990)) = lector(mensaje_estandar(17003))
                    CallByName(fila, mensaje_estandar(19925), CallType.Let, mensaje_estandar(19934) & (lector(mensaje_estandar(19945)) - IntConstants.GetInt32(7772)), lector(mensaje_estandar(19964)))
                    fila(mensaje_estandar(15671)) = lector(mensaje_estandar(19983))
                End If
            End While
            If inicio_dia2 Then tabla.Rows.Add(fila)
        End If

        ' All rows added by the grouping passes are inserted in this single Update.
        Adaptador.Update(tabla)

        ' Each of the two totals from DatabaseQueries is written only when the equality test
        ' against its constant passes. The first is written with text 22253 and the second with
        ' 22276, and the value is wrapped between 22209 and 22250.
        resultado_grabacion_bd = DatabaseQueries.GetTotalBetweenDates(QueryConnection, _fromDate, _toDate, CStr(IntConstants.GetInt32(7780)), _storeSelection)
        If If(resultado_grabacion_bd = IntConstants.GetDouble(7784), 1, 0) = IntConstants.GetInt32(7792) Then
            WriteConnection.Update_BD_Local(mensaje_estandar(22192), mensaje_estandar(22209) + CStr(resultado_grabacion_bd) + mensaje_estandar(22250), "", IntConstants.GetInt32(7796) <> 0, mensaje_estandar(22253), IntConstants.GetInt32(7800) <> 0, "", "", "", CLng(IntConstants.GetInt32(7804)))
        End If

        resultado_grabacion_bd2 = DatabaseQueries.GetAccumulatedBetweenDates(QueryConnection, _fromDate, _toDate, CStr(IntConstants.GetInt32(7808)), _storeSelection)
        If If(resultado_grabacion_bd2 = IntConstants.GetDouble(7812), 1, 0) = IntConstants.GetInt32(7820) Then
            WriteConnection.Update_BD_Local(mensaje_estandar(22192), mensaje_estandar(22209) + CStr(resultado_grabacion_bd2) + mensaje_estandar(22250), "", IntConstants.GetInt32(7824) <> 0, mensaje_estandar(22276), IntConstants.GetInt32(7828) <> 0, "", "", "", CLng(IntConstants.GetInt32(7832)))
        End If

        ' Each of the four running totals is written only when it exceeds its threshold.
        ' suplidos_realizados and tpv_efectivo use 22253, while suplidos_utilizados and
        ' tpv_tarjeta use 22276. The suplidos lines start with 22209 and the tpv lines with 22299.
        If suplidos_realizados > IntConstants.GetDouble(7836) Then
            WriteConnection.Update_BD_Local(mensaje_estandar(22192), mensaje_estandar(22209) + CStr(suplidos_realizados) + mensaje_estandar(22250), "", IntConstants.GetInt32(7844) <> 0, mensaje_estandar(22253), IntConstants.GetInt32(7848) <> 0, "", "", "", CLng(IntConstants.GetInt32(7852)))
        End If
        If suplidos_utilizados > IntConstants.GetDouble(7856) Then
            WriteConnection.Update_BD_Local(mensaje_estandar(22192), mensaje_estandar(22209) + CStr(suplidos_utilizados) + mensaje_estandar(22250), "", IntConstants.GetInt32(7864) <> 0, mensaje_estandar(22276), IntConstants.GetInt32(7868) <> 0, "", "", "", CLng(IntConstants.GetInt32(7872)))
        End If
        If tpv_efectivo > IntConstants.GetDouble(7876) Then
            WriteConnection.Update_BD_Local(mensaje_estandar(22192), mensaje_estandar(22299) + CStr(tpv_efectivo) + mensaje_estandar(22250), "", IntConstants.GetInt32(7884) <> 0, mensaje_estandar(22253), IntConstants.GetInt32(7888) <> 0, "", "", "", CLng(IntConstants.GetInt32(7892)))
        End If
        If tpv_tarjeta > IntConstants.GetDouble(7896) Then
            WriteConnection.Update_BD_Local(mensaje_estandar(22192), mensaje_estandar(22299) + CStr(tpv_tarjeta) + mensaje_estandar(22250), "", IntConstants.GetInt32(7904) <> 0, mensaje_estandar(22276), IntConstants.GetInt32(7908) <> 0, "", "", "", CLng(IntConstants.GetInt32(7912)))
        End If

        ' _employeeText starts from text 22340 and gets the separator and EmployeeName only when
        ' the name is longer than the threshold.
        _employeeText = mensaje_estandar(22340)

        If EmployeeName.Length > IntConstants.GetInt32(7916) Then _employeeText = _employeeText + mensaje_estandar(15606) + _
                                                                          EmployeeName
        ' The log line joins _clientName, espacio, the employee text and both dates formatted with
        ' the pattern in text 12495. The store is logged on its own line only when one is
        ' selected.
        WriteConnection.GrabacionBD(mensaje_estandar(12221) + _clientName + mensaje_estandar(12282) + espacio + _
                                    mensaje_estandar(22379) + _employeeText + _
                                    mensaje_estandar(22446) + _fromDate.ToString(mensaje_estandar(12495)) + _
                                    mensaje_estandar(22513) + _toDate.ToString(mensaje_estandar(12495)) + _
                                    mensaje_estandar(11230))

        If _storeSelection <> "" Then
            WriteConnection.GrabacionBD(mensaje_estandar(12533) + _storeSelection + mensaje_estandar(11230))
        End If
    End Sub


End Class
