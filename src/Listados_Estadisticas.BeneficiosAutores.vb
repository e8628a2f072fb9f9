' Builds a report table from three queries over one date range, each optionally narrowed by author
' and store, adding one new row per result. An adapter loads the table so its columns and
' generated insert command match the target. The third pass negates two amounts so its rows offset
' the others in totals. When the program type contains either of two marker texts, the first two
' queries switch to alternate texts and every row gets account text, a possible replacement amount
' and a combined key. One adapter update then inserts all rows, and only after that are the
' header, store and date-range lines written.
Imports System.Drawing.Color
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Utilidades
Imports Microsoft.Reporting.WinForms
Imports Listados_Caja_Ventas_Tpv
Imports App.Queries

Partial Public Class Listados_Estadisticas

    Private Sub ListadoBeneficiosAutores()


        ' This statement runs through the write connection before the table is loaded, so it
        ' precedes every insert made below.
        WriteConnection.GrabacionBD(StringTable.Get(27647))
        Dim oDt1 As New DataTable, oAdap As OleDbDataAdapter
        ' The command builder derives its insert command from this adapter's select text, so the
        ' select must name the columns that the rows below fill.
        oAdap = New OleDbDataAdapter(StringTable.Get(10298), _reportsConnection)
        Dim CmBd As OleDbCommandBuilder = New OleDbCommandBuilder(oAdap)

        ' The argument is whether a configured constant differs from zero, and it chooses between
        ' column-named and positional insert parameters.
        oAdap.InsertCommand = CmBd.GetInsertCommand(IntConstants.Get(11284) <> 0) ' <-- Esto es necesario

        ' Fill gives the in-memory table the columns the new rows are written into, and
        ' GetInsertCommand must already have run before Update needs it.
        oAdap.Fill(oDt1)

        Dim sentencia As String = ""

        ' Both date bounds use DateFormat, so the query text depends on that format matching what
        ' the database parses.
        sentencia = StringTable.Get(59658) & Format(_fromDate, DateFormat) _
                    & StringTable.Get(11153) & Format(_toDate, DateFormat) _
                    & StringTable.Get(18701)


        ' This replaces the query start rather than appending to it, so the default text built
        ' above is discarded in this mode.
        If _programType.Contains(StringTable.Get(29161)) Or _programType.Contains(StringTable.Get(29182)) Then
            sentencia = StringTable.Get(60836) & Format(_fromDate, DateFormat) _
                      & StringTable.Get(11153) & Format(_toDate, DateFormat) _
                      & StringTable.Get(18701)
        End If

        sentencia &= StringTable.Get(62112)
        ' The author filter is added only when _authorId exceeds a configured constant, so smaller
        ' ids list every author.
        If _authorId > IntConstants.Get(11336) Then
            sentencia &= StringTable.Get(62147) & _authorId
        End If

        ' The store selection is placed into four fragments, and the filter is skipped entirely
        ' when the selection is empty.
        If _storeSelection <> "" Then
            sentencia &= StringTable.Get(19684) & _storeSelection _
                      & StringTable.Get(25497) & _storeSelection _
                      & StringTable.Get(40763) & _storeSelection _
                      & StringTable.Get(62194) & _storeSelection _
                      & StringTable.Get(11230)
        End If

        Dim dataReader As DataTableReader = QueryConnection.ConsultaBD_DataTableReader(sentencia)

        'RECORRE FILAS DEL DATAREADER
        While dataReader.Read

            ' Rows made with NewRow and added to the table are in the Added state, which is what
            ' lets the final adapter update insert them.
            Dim oDR As DataRow = oDt1.NewRow
            oDR(StringTable.Get(12018)) = dataReader(StringTable.Get(40881))

            ' The null test yields 1 for a null field and 0 otherwise, and is compared with a
            ' configured constant; only on a match, and when the text is longer than another
            ' configured length, does this field replace the one set just above.
            If If(IsDBNull(dataReader(StringTable.Get(62247))), 1, 0) = IntConstants.Get(11392) Then
                If dataReader(StringTable.Get(62247)).ToString.Length > IntConstants.Get(11396) Then
                    oDR(StringTable.Get(12018)) = dataReader(StringTable.Get(62247))
                End If

            End If

            ' Each source field is copied as read, with no conversion, so column types must be
            ' compatible or the assignment throws.
            oDR(StringTable.Get(30186)) = dataReader(StringTable.Get(40933))
            oDR(StringTable.Get(23549)) = dataReader(StringTable.Get(62256))
            oDR(StringTable.Get(15671)) = dataReader(StringTable.Get(62273))
            oDR(StringTable.Get(15715)) = dataReader(StringTable.Get(17139))
            oDR(StringTable.Get(17279)) = dataReader(StringTable.Get(40990))
            oDR(StringTable.Get(17186)) = dataReader(StringTable.Get(41024))
            ' The same source field fills two target columns; the second is the one overwritten
            ' with a combined key in the alternate mode below.
            oDR(StringTable.Get(17120)) = dataReader(StringTable.Get(41047))
            oDR(StringTable.Get(17156)) = dataReader(StringTable.Get(41047))

            If _programType.Contains(StringTable.Get(29161)) Or _programType.Contains(StringTable.Get(29182)) Then
                ' TotalLiquidacion starts from a configured value and is passed to the lookup
                ' together with the row's key and the second field.
                Dim TotalLiquidacion As Double = IntConstants.GetDouble(11400)
                ' CLng throws when the key field is null or not numeric, while a null second field
                ' is passed as an empty string.
                Dim cuentacontable As String = DatabaseQueries.GetNameAndAmount(QueryConnection, CLng(dataReader(StringTable.Get(41047))), CStr(IIf(IsDBNull(dataReader(StringTable.Get(30339))), "", dataReader(StringTable.Get(30339)))), TotalLiquidacion)
                ' The lookup's returned text is joined to the original field with a separator, so
                ' the column shows both.
                oDR(StringTable.Get(30186)) = dataReader(StringTable.Get(40933)) & StringTable.Get(15606) & cuentacontable
                If If(IsDBNull(dataReader(StringTable.Get(30339))), 1, 0) = IntConstants.Get(11408) Then
                    ' The amount column takes TotalLiquidacion only when the field passes the
                    ' null-flag test, is longer than a configured length and differs from one
                    ' excluded text.
                    If dataReader(StringTable.Get(30339)).ToString.Length > IntConstants.Get(11412) And dataReader(StringTable.Get(30339)) <> StringTable.Get(30374) Then
                        oDR(StringTable.Get(17279)) = TotalLiquidacion
                    End If
                End If

                ' Joining the key and the second field keeps entries that share a key apart; for
                ' example, key 1052 with "EF" gives "1052EF".
                oDR(StringTable.Get(17156)) = dataReader(StringTable.Get(41047)) & dataReader(StringTable.Get(30339))
            End If

            oDt1.Rows.Add(oDR)
        End While


        ' Second pass: same date, author and store rules and the same row mapping, but different
        ' query texts and store fragments.
        sentencia = StringTable.Get(62290) & Format(_fromDate, DateFormat) _
                    & StringTable.Get(11153) & Format(_toDate, DateFormat) _
                    & StringTable.Get(18701)

        If _programType.Contains(StringTable.Get(29161)) Or _programType.Contains(StringTable.Get(29182)) Then
            sentencia = StringTable.Get(63516) & Format(_fromDate, DateFormat) _
                         & StringTable.Get(11153) & Format(_toDate, DateFormat) _
                         & StringTable.Get(18701)
        End If

        sentencia &= StringTable.Get(62112)
        If _authorId > IntConstants.Get(11468) Then
            sentencia &= StringTable.Get(62147) & _authorId
        End If

        If _storeSelection <> "" Then
            sentencia &= StringTable.Get(20308) & _storeSelection _
                      & StringTable.Get(43750) & _storeSelection _
                      & StringTable.Get(40763) & _storeSelection _
                      & StringTable.Get(62194) & _storeSelection _
                      & StringTable.Get(11230)
        End If

        ' The reader variable is reassigned here, so the first pass's reader is no longer
        ' referenced after this point.
        dataReader = QueryConnection.ConsultaBD_DataTableReader(sentencia)

        'RECORRE FILAS DEL DATAREADER
        While dataReader.Read

            Dim oDR As DataRow = oDt1.NewRow
            oDR(StringTable.Get(12018)) = dataReader(StringTable.Get(40881))

            If If(IsDBNull(dataReader(StringTable.Get(62247))), 1, 0) = IntConstants.Get(11524) Then
                If dataReader(StringTable.Get(62247)).ToString.Length > IntConstants.Get(11528) Then
                    oDR(StringTable.Get(12018)) = dataReader(StringTable.Get(62247))
                End If

            End If

            oDR(StringTable.Get(30186)) = dataReader(StringTable.Get(40933))
            oDR(StringTable.Get(23549)) = dataReader(StringTable.Get(62256))
            oDR(StringTable.Get(15671)) = dataReader(StringTable.Get(62273))
            oDR(StringTable.Get(15715)) = dataReader(StringTable.Get(17139))
            oDR(StringTable.Get(17279)) = dataReader(StringTable.Get(40990))
            oDR(StringTable.Get(17186)) = dataReader(StringTable.Get(41024))
            oDR(StringTable.Get(17120)) = dataReader(StringTable.Get(41047))
            oDR(StringTable.Get(17156)) = dataReader(StringTable.Get(41047))

            If _programType.Contains(StringTable.Get(29161)) Or _programType.Contains(StringTable.Get(29182)) Then
                Dim TotalLiquidacion As Double = IntConstants.GetDouble(11532)
                Dim cuentacontable As String = DatabaseQueries.GetNameAndAmount(QueryConnection, CLng(dataReader(StringTable.Get(41047))), CStr(IIf(IsDBNull(dataReader(StringTable.Get(30339))), "", dataReader(StringTable.Get(30339)))), TotalLiquidacion)
                oDR(StringTable.Get(30186)) = dataReader(StringTable.Get(40933)) & StringTable.Get(15606) & cuentacontable
                If If(IsDBNull(dataReader(StringTable.Get(30339))), 1, 0) = IntConstants.Get(11540) Then
                    If dataReader(StringTable.Get(30339)).ToString.Length > IntConstants.Get(11544) And dataReader(StringTable.Get(30339)) <> StringTable.Get(30374) Then
                        oDR(StringTable.Get(17279)) = TotalLiquidacion
                    End If
                End If

                oDR(StringTable.Get(17156)) = dataReader(StringTable.Get(41047)) & dataReader(StringTable.Get(30339))
            End If

            oDt1.Rows.Add(oDR)
        End While

        ' Third pass, mapped like the others except for the two negated amounts below.
        sentencia = StringTable.Get(64812) & Format(_fromDate, DateFormat) _
                    & StringTable.Get(11153) & Format(_toDate, DateFormat) _
                    & StringTable.Get(18701)

        If _programType.Contains(StringTable.Get(29161)) Or _programType.Contains(StringTable.Get(29182)) Then
            sentencia = StringTable.Get(64812) & Format(_fromDate, DateFormat) _
                         & StringTable.Get(11153) & Format(_toDate, DateFormat) _
                         & StringTable.Get(18701)
        End If

        sentencia &= StringTable.Get(62112)
        If _authorId > IntConstants.Get(11600) Then
            sentencia &= StringTable.Get(62147) & _authorId
        End If

        If _storeSelection <> "" Then
            sentencia &= StringTable.Get(20713) & _storeSelection _
                      & StringTable.Get(46355) & _storeSelection _
                      & StringTable.Get(40763) & _storeSelection _
                      & StringTable.Get(62194) & _storeSelection _
                      & StringTable.Get(11230)
        End If

        dataReader = QueryConnection.ConsultaBD_DataTableReader(sentencia)

        'RECORRE FILAS DEL DATAREADER
        While dataReader.Read

            Dim oDR As DataRow = oDt1.NewRow
            oDR(StringTable.Get(12018)) = dataReader(StringTable.Get(40881))

            If If(IsDBNull(dataReader(StringTable.Get(62247))), 1, 0) = IntConstants.Get(11656) Then
                If dataReader(StringTable.Get(62247)).ToString.Length > IntConstants.Get(11660) Then
                    oDR(StringTable.Get(12018)) = dataReader(StringTable.Get(62247))
                End If

            End If

            oDR(StringTable.Get(30186)) = dataReader(StringTable.Get(40933))
            oDR(StringTable.Get(23549)) = dataReader(StringTable.Get(62256))
            oDR(StringTable.Get(15671)) = dataReader(StringTable.Get(62273))
            ' Negated so these rows subtract from totals; for example, 25.50 is stored as -25.50,
            ' and the column two lines down is negated likewise.
            oDR(StringTable.Get(15715)) = -dataReader(StringTable.Get(17139))
            oDR(StringTable.Get(17279)) = dataReader(StringTable.Get(40990))
            oDR(StringTable.Get(17186)) = -dataReader(StringTable.Get(41024))
            oDR(StringTable.Get(17120)) = dataReader(StringTable.Get(41047))
            oDR(StringTable.Get(17156)) = dataReader(StringTable.Get(41047))

            If _programType.Contains(StringTable.Get(29161)) Or _programType.Contains(StringTable.Get(29182)) Then
                Dim TotalLiquidacion As Double = IntConstants.GetDouble(11664)
                Dim cuentacontable As String = DatabaseQueries.GetNameAndAmount(QueryConnection, CLng(dataReader(StringTable.Get(41047))), CStr(IIf(IsDBNull(dataReader(StringTable.Get(30339))), "", dataReader(StringTable.Get(30339)))), TotalLiquidacion)
                oDR(StringTable.Get(30186)) = dataReader(StringTable.Get(40933)) & StringTable.Get(15606) & cuentacontable
                If If(IsDBNull(dataReader(StringTable.Get(30339))), 1, 0) = IntConstants.Get(11672) Then
                    If dataReader(StringTable.Get(30339)).ToString.Length > IntConstants.Get(11676) And dataReader(StringTable.Get(30339)) <> StringTable.Get(30374) Then
                        oDR(StringTable.Get(17279)) = TotalLiquidacion
                    End If
                End If

                oDR(StringTable.Get(17156)) = dataReader(StringTable.Get(41047)) & dataReader(StringTable.Get(30339))
            End If

            oDt1.Rows.Add(oDR)
        End While

        'FIN RECORRE FILAS


        oAdap.Update(oDt1)

        ' These header writes run only after the adapter update has inserted every collected row,
        ' so a failing update stops them.
        WriteConnection.GrabacionBD(StringTable.Get(46424) & _clientName & StringTable.Get(46483) & espacio & StringTable.Get(11230))
        ' The store line is written only when a store is selected, matching the query filters
        ' above.
        If _storeSelection <> "" Then
            WriteConnection.GrabacionBD(StringTable.Get(46508) & _storeSelection & StringTable.Get(11230))
        End If

        ' Unlike the queries, these dates use the current culture's short date format rather than
        ' DateFormat.
        WriteConnection.GrabacionBD(StringTable.Get(59472) & _fromDate.ToShortDateString _
                                    & StringTable.Get(18636) & _toDate.ToShortDateString _
                                    & StringTable.Get(18701))

    End Sub


End Class
