' Fills a report table with rows collected by three queries over the _fromDate to _toDate range,
' then writes header details. Each pass builds its SQL from looked-up text pieces. It switches to
' another query when _programType contains either of two looked-up markers, and it narrows the
' query by _sectionId and _storeSelection when those are set. Every reader row is copied into a
' new row of dt. The third pass negates two amounts, so its rows carry the opposite sign of the
' first two passes in those columns. Rows reach the database only at da.Update, after all three
' passes, and the closing writes then go through WriteConnection.
Imports App.Queries
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class Listados_Estadisticas
    ''' <summary>
    ''' Takes no arguments and reads _fromDate, _toDate, _sectionId, _storeSelection, _programType,
    ''' _clientName and _migration from this instance, so those fields must be set before it runs;
    ''' that also lets it serve directly as a thread start method.
    ''' </summary>
    Private Sub ListadoBeneficiosXSeccion()
        ' Runs a looked-up statement through WriteConnection before the table is filled, so the
        ' Fill below sees whatever rows that statement leaves behind.
        WriteConnection.GrabacionBD(StringTable.GetString(27647))
        Dim dr As DataTableReader
        Dim dt As New DataTable
        Dim da As New OleDb.OleDbDataAdapter(StringTable.GetString(10298), _reportsConnection)
        Dim dcb As New OleDb.OleDbCommandBuilder(da)
        ' The flag passed to GetInsertCommand chooses whether parameter names follow column names;
        ' the command is fixed here so the single da.Update at the end can insert every row added
        ' with Rows.Add.
        da.InsertCommand = dcb.GetInsertCommand(IntConstants.GetInt(9904) <> 0)
        ' Fill loads the column schema that the dw(...) assignments below index by name; the rows
        ' it loads are left Unchanged, so Update does not insert them a second time.
        da.Fill(dt)
        '
        Dim sql As String = ""
        ' The array length and every slot index come from IntConstants; String.Concat joins the
        ' slots in index order, and a slot left unset is Nothing and contributes an empty string.
        Dim cadena1(IntConstants.GetInt(9908) - 1) As String
        cadena1(IntConstants.GetInt(9912)) = StringTable.GetString(38100)
        ' Both bounds are formatted with DateFormat, so the query text relies on that format being
        ' one the database parses as a date.
        cadena1(IntConstants.GetInt(9916)) = Format(_fromDate, DateFormat)
        cadena1(IntConstants.GetInt(9920)) = StringTable.GetString(11153)
        cadena1(IntConstants.GetInt(9924)) = Format(_toDate, DateFormat)
        cadena1(IntConstants.GetInt(9928)) = StringTable.GetString(18701)
        sql = String.Concat(cadena1)
        ' Or rather than OrElse, so both Contains calls always run; when either matches, the
        ' alternative query replaces sql entirely instead of extending it.
        If _programType.Contains(StringTable.GetString(29161)) Or _programType.Contains(StringTable.GetString(29182)) Then
            Dim cadena2(IntConstants.GetInt(9932) - 1) As String
            cadena2(IntConstants.GetInt(9936)) = StringTable.GetString(39364)
            cadena2(IntConstants.GetInt(9940)) = Format(_fromDate, DateFormat)
            cadena2(IntConstants.GetInt(9944)) = StringTable.GetString(11153)
            cadena2(IntConstants.GetInt(9948)) = Format(_toDate, DateFormat)
            cadena2(IntConstants.GetInt(9952)) = StringTable.GetString(18701)
            sql = String.Concat(cadena2)
        End If
        ' The section filter is appended only when _sectionId exceeds the looked-up bound, with
        ' CStr writing the number straight into the SQL text.
        If _sectionId > IntConstants.GetInt(9956) Then sql = sql & StringTable.GetString(40712) & CStr(_sectionId)
        ' CompareString returns -1, 0 or 1, and the third argument selects text comparison when
        ' its constant is nonzero; masking with &HFFFFFFFF turns -1 into 4294967295, so both sides
        ' compare as unsigned 32-bit values. An empty _storeSelection gives 0.
        If (CLng(Operators.CompareString(_storeSelection, "", IntConstants.GetInt(9960) <> 0)) And &HFFFFFFFFL) > (CLng(IntConstants.GetInt(9964)) And &HFFFFFFFFL) Then
            Dim cadena3(IntConstants.GetInt(9968) - 1) As String
            ' sql, already carrying any section filter, fills one slot, and the same
            ' _storeSelection text is spliced in four times between looked-up pieces, so the store
            ' filter extends rather than replaces the query.
            cadena3(IntConstants.GetInt(9972)) = sql
            cadena3(IntConstants.GetInt(9976)) = StringTable.GetString(19684)
            cadena3(IntConstants.GetInt(9980)) = _storeSelection
            cadena3(IntConstants.GetInt(9984)) = StringTable.GetString(25497)
            cadena3(IntConstants.GetInt(9988)) = _storeSelection
            cadena3(IntConstants.GetInt(9992)) = StringTable.GetString(40763)
            cadena3(IntConstants.GetInt(9996)) = _storeSelection
            cadena3(IntConstants.GetInt(10000)) = StringTable.GetString(40824)
            cadena3(IntConstants.GetInt(10004)) = _storeSelection
            cadena3(IntConstants.GetInt(10008)) = StringTable.GetString(11230)
            sql = String.Concat(cadena3)
        End If
        ' Every row this reader returns becomes one new row of dt; nothing is skipped or merged.
        dr = QueryConnection.ConsultaBD_DataTableReader(sql)
        While dr.Read
            Dim dw As DataRow = dt.NewRow
            dw(StringTable.GetString(12018)) = dr(StringTable.GetString(40881))
            ' The first target column starts from one source field, and a second field overrides
            ' it only when the null test, as 1 or 0, matches a looked-up constant and that field's
            ' text is longer than a looked-up length.
            If If(IsDBNull(dr(StringTable.GetString(40908))), 1, 0) = IntConstants.GetInt(10012) Then
                If dr(StringTable.GetString(40908)).ToString.Length > IntConstants.GetInt(10016) Then dw(StringTable.GetString(12018)) = dr(StringTable.GetString(40908))
            End If
            dw(StringTable.GetString(30186)) = dr(StringTable.GetString(40933))
            dw(StringTable.GetString(23549)) = dr(StringTable.GetString(40948))
            dw(StringTable.GetString(15671)) = dr(StringTable.GetString(40969))
            dw(StringTable.GetString(15715)) = dr(StringTable.GetString(17139))
            ' The same style of null test picks which of two source fields feeds the target
            ' column; IIf evaluates both value arguments, and a null in the chosen field yields a
            ' looked-up constant instead.
            If If(IsDBNull(dr(StringTable.GetString(40990))), 1, 0) = IntConstants.GetInt(10020) Then
                dw(StringTable.GetString(17279)) = IIf(IsDBNull(dr(StringTable.GetString(40990))), IntConstants.GetInt(10024), dr(StringTable.GetString(40990)))
            Else
                dw(StringTable.GetString(17279)) = IIf(IsDBNull(dr(StringTable.GetString(41001))), IntConstants.GetInt(10028), dr(StringTable.GetString(41001)))
            End If
            dw(StringTable.GetString(17186)) = dr(StringTable.GetString(41024))
            ' Both columns start from the same source field; in the alternative program mode the
            ' second is later rewritten as that field joined to another.
            dw(StringTable.GetString(17120)) = dr(StringTable.GetString(41047))
            dw(StringTable.GetString(17156)) = dr(StringTable.GetString(41047))
            If _programType.Contains(StringTable.GetString(29161)) Or _programType.Contains(StringTable.GetString(29182)) Then
                ' importe starts from a looked-up double and is passed to GetNameAndAmount; the
                ' row uses whatever value importe holds after that call.
                Dim importe As Double = IntConstants.GetDouble(10032)
                ' A null field becomes an empty string before CStr, so GetNameAndAmount always
                ' receives a string here.
                Dim nombre As String = DatabaseQueries.GetNameAndAmount(QueryConnection, CLng(dr(StringTable.GetString(41047))), CStr(IIf(IsDBNull(dr(StringTable.GetString(30339))), "", dr(StringTable.GetString(30339)))), importe)
                dw(StringTable.GetString(30186)) = dr(StringTable.GetString(40933)) & StringTable.GetString(15606) & nombre
                If If(IsDBNull(dr(StringTable.GetString(30339))), 1, 0) = IntConstants.GetInt(10040) Then
                    ' And rather than AndAlso, so both tests run; the amount from the lookup
                    ' replaces the target column only when the field's text is longer than a
                    ' looked-up length and differs from a looked-up string.
                    If CBool((dr(StringTable.GetString(30339)).ToString.Length > IntConstants.GetInt(10044)) And Operators.CompareObjectNotEqual(dr(StringTable.GetString(30339)), StringTable.GetString(30374), IntConstants.GetInt(10048) <> 0)) Then dw(StringTable.GetString(17279)) = importe
                End If
                dw(StringTable.GetString(17156)) = dr(StringTable.GetString(41047)) & dr(StringTable.GetString(30339))
            End If
            dt.Rows.Add(dw)
        End While
        '
        Dim cadena4(IntConstants.GetInt(10052) - 1) As String
        ' The second pass repeats the first pass's construction with different looked-up base text
        ' and store-filter pieces, and its rows are appended after the first pass's rows with the
        ' same column mapping.
        cadena4(IntConstants.GetInt(10056)) = StringTable.GetString(41062)
        cadena4(IntConstants.GetInt(10060)) = Format(_fromDate, DateFormat)
        cadena4(IntConstants.GetInt(10064)) = StringTable.GetString(11153)
        cadena4(IntConstants.GetInt(10068)) = Format(_toDate, DateFormat)
        cadena4(IntConstants.GetInt(10072)) = StringTable.GetString(18701)
        sql = String.Concat(cadena4)
        If _programType.Contains(StringTable.GetString(29161)) Or _programType.Contains(StringTable.GetString(29182)) Then
            Dim cadena5(IntConstants.GetInt(10076) - 1) As String
            cadena5(IntConstants.GetInt(10080)) = StringTable.GetString(42362)
            cadena5(IntConstants.GetInt(10084)) = Format(_fromDate, DateFormat)
            cadena5(IntConstants.GetInt(10088)) = StringTable.GetString(11153)
            cadena5(IntConstants.GetInt(10092)) = Format(_toDate, DateFormat)
            cadena5(IntConstants.GetInt(10096)) = StringTable.GetString(18701)
            sql = String.Concat(cadena5)
        End If
        If _sectionId > IntConstants.GetInt(10100) Then sql = sql & StringTable.GetString(40712) & CStr(_sectionId)
        If (CLng(Operators.CompareString(_storeSelection, "", IntConstants.GetInt(10104) <> 0)) And &HFFFFFFFFL) > (CLng(IntConstants.GetInt(10108)) And &HFFFFFFFFL) Then
            Dim cadena6(IntConstants.GetInt(10112) - 1) As String
            cadena6(IntConstants.GetInt(10116)) = sql
            ' This store filter uses a different leading piece from the first pass but the same
            ' closing pieces, again splicing _storeSelection four times.
            cadena6(IntConstants.GetInt(10120)) = StringTable.GetString(20308)
            cadena6(IntConstants.GetInt(10124)) = _storeSelection
            cadena6(IntConstants.GetInt(10128)) = StringTable.GetString(43750)
            cadena6(IntConstants.GetInt(10132)) = _storeSelection
            cadena6(IntConstants.GetInt(10136)) = StringTable.GetString(40763)
            cadena6(IntConstants.GetInt(10140)) = _storeSelection
            cadena6(IntConstants.GetInt(10144)) = StringTable.GetString(40824)
            cadena6(IntConstants.GetInt(10148)) = _storeSelection
            cadena6(IntConstants.GetInt(10152)) = StringTable.GetString(11230)
            sql = String.Concat(cadena6)
        End If
        dr = QueryConnection.ConsultaBD_DataTableReader(sql)
        While dr.Read
            Dim dw As DataRow = dt.NewRow
            dw(StringTable.GetString(12018)) = dr(StringTable.GetString(40881))
            If If(IsDBNull(dr(StringTable.GetString(40908))), 1, 0) = IntConstants.GetInt(10156) Then
                If dr(StringTable.GetString(40908)).ToString.Length > IntConstants.GetInt(10160) Then dw(StringTable.GetString(12018)) = dr(StringTable.GetString(40908))
            End If
            dw(StringTable.GetString(30186)) = dr(StringTable.GetString(40933))
            dw(StringTable.GetString(23549)) = dr(StringTable.GetString(40948))
            dw(StringTable.GetString(15671)) = dr(StringTable.GetString(40969))
            dw(StringTable.GetString(15715)) = dr(StringTable.GetString(17139))
            If If(IsDBNull(dr(StringTable.GetString(40990))), 1, 0) = IntConstants.GetInt(10164) Then
                dw(StringTable.GetString(17279)) = IIf(IsDBNull(dr(StringTable.GetString(40990))), IntConstants.GetInt(10168), dr(StringTable.GetString(40990)))
            Else
                dw(StringTable.GetString(17279)) = IIf(IsDBNull(dr(StringTable.GetString(41001))), IntConstants.GetInt(10172), dr(StringTable.GetString(41001)))
            End If
            dw(StringTable.GetString(17186)) = dr(StringTable.GetString(41024))
            dw(StringTable.GetString(17120)) = dr(StringTable.GetString(41047))
            dw(StringTable.GetString(17156)) = dr(StringTable.GetString(41047))
            If _programType.Contains(StringTable.GetString(29161)) Or _programType.Contains(StringTable.GetString(29182)) Then
                Dim importe As Double = IntConstants.GetDouble(10176)
                Dim nombre As String = DatabaseQueries.GetNameAndAmount(QueryConnection, CLng(dr(StringTable.GetString(41047))), CStr(IIf(IsDBNull(dr(StringTable.GetString(30339))), "", dr(StringTable.GetString(30339)))), importe)
                dw(StringTable.GetString(30186)) = dr(StringTable.GetString(40933)) & StringTable.GetString(15606) & nombre
                If If(IsDBNull(dr(StringTable.GetString(30339))), 1, 0) = IntConstants.GetInt(10184) Then
                    If CBool((dr(StringTable.GetString(30339)).ToString.Length > IntConstants.GetInt(10188)) And Operators.CompareObjectNotEqual(dr(StringTable.GetString(30339)), StringTable.GetString(30374), IntConstants.GetInt(10192) <> 0)) Then dw(StringTable.GetString(17279)) = importe
                End If
                dw(StringTable.GetString(17156)) = dr(StringTable.GetString(41047)) & dr(StringTable.GetString(30339))
            End If
            dt.Rows.Add(dw)
        End While
        '
        Dim cadena7(IntConstants.GetInt(10196) - 1) As String
        ' The third pass builds its query the same way, and its rows differ in sign and in how the
        ' lookup is guarded.
        cadena7(IntConstants.GetInt(10200)) = StringTable.GetString(43827)
        cadena7(IntConstants.GetInt(10204)) = Format(_fromDate, DateFormat)
        cadena7(IntConstants.GetInt(10208)) = StringTable.GetString(11153)
        cadena7(IntConstants.GetInt(10212)) = Format(_toDate, DateFormat)
        cadena7(IntConstants.GetInt(10216)) = StringTable.GetString(18701)
        sql = String.Concat(cadena7)
        If _programType.Contains(StringTable.GetString(29161)) Or _programType.Contains(StringTable.GetString(29182)) Then
            Dim cadena8(IntConstants.GetInt(10220) - 1) As String
            cadena8(IntConstants.GetInt(10224)) = StringTable.GetString(45051)
            cadena8(IntConstants.GetInt(10228)) = Format(_fromDate, DateFormat)
            cadena8(IntConstants.GetInt(10232)) = StringTable.GetString(11153)
            cadena8(IntConstants.GetInt(10236)) = Format(_toDate, DateFormat)
            cadena8(IntConstants.GetInt(10240)) = StringTable.GetString(18701)
            sql = String.Concat(cadena8)
        End If
        If _sectionId > IntConstants.GetInt(10244) Then sql = sql & StringTable.GetString(40712) & CStr(_sectionId)
        If (CLng(Operators.CompareString(_storeSelection, "", IntConstants.GetInt(10248) <> 0)) And &HFFFFFFFFL) > (CLng(IntConstants.GetInt(10252)) And &HFFFFFFFFL) Then
            Dim cadena9(IntConstants.GetInt(10256) - 1) As String
            cadena9(IntConstants.GetInt(10260)) = sql
            cadena9(IntConstants.GetInt(10264)) = StringTable.GetString(20713)
            cadena9(IntConstants.GetInt(10268)) = _storeSelection
            cadena9(IntConstants.GetInt(10272)) = StringTable.GetString(46355)
            cadena9(IntConstants.GetInt(10276)) = _storeSelection
            cadena9(IntConstants.GetInt(10280)) = StringTable.GetString(40763)
            cadena9(IntConstants.GetInt(10284)) = _storeSelection
            cadena9(IntConstants.GetInt(10288)) = StringTable.GetString(40824)
            cadena9(IntConstants.GetInt(10292)) = _storeSelection
            cadena9(IntConstants.GetInt(10296)) = StringTable.GetString(11230)
            sql = String.Concat(cadena9)
        End If
        dr = QueryConnection.ConsultaBD_DataTableReader(sql)
        While dr.Read
            Dim dw As DataRow = dt.NewRow
            dw(StringTable.GetString(12018)) = dr(StringTable.GetString(40881))
            If If(IsDBNull(dr(StringTable.GetString(40908))), 1, 0) = IntConstants.GetInt(10300) Then
                If dr(StringTable.GetString(40908)).ToString.Length > IntConstants.GetInt(10304) Then dw(StringTable.GetString(12018)) = dr(StringTable.GetString(40908))
            End If
            dw(StringTable.GetString(30186)) = dr(StringTable.GetString(40933))
            dw(StringTable.GetString(23549)) = dr(StringTable.GetString(40948))
            dw(StringTable.GetString(15671)) = dr(StringTable.GetString(40969))
            ' Unary minus on the field's value gives these rows the opposite sign from the
            ' matching column in the first two passes; the same happens further down for the
            ' second negated column.
            dw(StringTable.GetString(15715)) = -dr(StringTable.GetString(17139))
            If If(IsDBNull(dr(StringTable.GetString(40990))), 1, 0) = IntConstants.GetInt(10308) Then
                dw(StringTable.GetString(17279)) = IIf(IsDBNull(dr(StringTable.GetString(40990))), IntConstants.GetInt(10312), dr(StringTable.GetString(40990)))
            Else
                dw(StringTable.GetString(17279)) = IIf(IsDBNull(dr(StringTable.GetString(41001))), IntConstants.GetInt(10316), dr(StringTable.GetString(41001)))
            End If
            dw(StringTable.GetString(17186)) = -dr(StringTable.GetString(41024))
            dw(StringTable.GetString(17120)) = dr(StringTable.GetString(41047))
            dw(StringTable.GetString(17156)) = dr(StringTable.GetString(41047))
            If _programType.Contains(StringTable.GetString(29161)) Or _programType.Contains(StringTable.GetString(29182)) Then
                ' Unlike the earlier passes, the lookup, the name suffix and the second-column
                ' rewrite all sit inside the null test, so a row that fails it keeps the plain
                ' values set above.
                If If(IsDBNull(dr(StringTable.GetString(30339))), 1, 0) = IntConstants.GetInt(10320) Then
                    Dim importe As Double = IntConstants.GetDouble(10324)
                    ' CStr is applied to the field directly here, with no empty-string
                    ' substitution, because the enclosing test already decided on its null state.
                    Dim nombre As String = DatabaseQueries.GetNameAndAmount(QueryConnection, CLng(dr(StringTable.GetString(41047))), CStr(dr(StringTable.GetString(30339))), importe)
                    dw(StringTable.GetString(30186)) = dr(StringTable.GetString(40933)) & StringTable.GetString(15606) & nombre
                    If CBool((dr(StringTable.GetString(30339)).ToString.Length > IntConstants.GetInt(10332)) And Operators.CompareObjectNotEqual(dr(StringTable.GetString(30339)), StringTable.GetString(30374), IntConstants.GetInt(10336) <> 0)) Then dw(StringTable.GetString(17279)) = importe
                    dw(StringTable.GetString(17156)) = dr(StringTable.GetString(41047)) & dr(StringTable.GetString(30339))
                End If
            End If
            dt.Rows.Add(dw)
        End While
        ' Update runs once, after all three passes; only rows added since Fill are in the Added
        ' state and go through the InsertCommand built at the start.
        da.Update(dt)
        '
        Dim cadena10(IntConstants.GetInt(10340) - 1) As String
        ' Writes _clientName and espacio through a statement assembled the same way as the
        ' queries.
        cadena10(IntConstants.GetInt(10344)) = StringTable.GetString(46424)
        cadena10(IntConstants.GetInt(10348)) = _clientName
        cadena10(IntConstants.GetInt(10352)) = StringTable.GetString(46483)
        cadena10(IntConstants.GetInt(10356)) = espacio
        cadena10(IntConstants.GetInt(10360)) = StringTable.GetString(11230)
        WriteConnection.GrabacionBD(String.Concat(cadena10))
        ' The extra statement carrying _storeSelection runs only when _migration is set.
        If _migration Then WriteConnection.GrabacionBD(StringTable.GetString(46508) & _storeSelection & StringTable.GetString(11230))
        Dim cadena11(IntConstants.GetInt(10364) - 1) As String
        cadena11(IntConstants.GetInt(10368)) = StringTable.GetString(46585)
        ' These dates use ToShortDateString, which follows the current culture, unlike the
        ' DateFormat used in the queries above.
        cadena11(IntConstants.GetInt(10372)) = _fromDate.ToShortDateString()
        cadena11(IntConstants.GetInt(10376)) = StringTable.GetString(46658)
        cadena11(IntConstants.GetInt(10380)) = _toDate.ToShortDateString()
        cadena11(IntConstants.GetInt(10384)) = StringTable.GetString(11230)
        WriteConnection.GrabacionBD(String.Concat(cadena11))
    End Sub
End Class
