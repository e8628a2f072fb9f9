' Builds two report listings, appointments and vouchers, into the reporting database and then
' shows them. A public Crear method copies its parameters into a fresh instance and runs that
' instance's Citas or Bonos on a background thread. Meanwhile it shows a wait form and pumps UI
' messages until the thread ends. The worker reads from the main connection, writes detail rows
' through a data adapter on the reporting connection, then writes one header row. LanzarGrafico
' then runs on the calling thread and opens the report only when the reporting database reports
' data. The poll loop is what keeps LanzarGrafico from running before the worker has written its
' rows.
Imports Utilidades
Imports App.Queries

Public Class Listados_Agenda_Bonos
    Dim _nombreEmpresa As String = ""
    Dim _cifEmpresa As String = ""
    Dim _telefonoEmpresa As String = ""
    ''' <summary>
    ''' Holds the company's telephone and CIF joined by a separator; it is built once in the
    ''' constructor and used as the second header line of both reports.
    ''' </summary>
    Public espacio As String = ""
    Dim cx As System.Data.OleDb.OleDbConnection
    Dim c As ConexionBD
    Dim cInfo As ConexionBD
    Dim tipo_Programa As String
    Dim migracion As Boolean
    Dim cxInfo As System.Data.OleDb.OleDbConnection
    Dim _posicionEspera As Point
    Dim _tamañoEspera As Size
    Dim _colorEspera As Colorear
    Dim _tamEspera As Redimensionar

    Dim _idiomaTrad As String

    'Tienda 
    Dim hilo As Listados_Agenda_Bonos

    ''' <summary>
    ''' The background thread started by the Crear methods; the poll loop reads only its IsAlive
    ''' flag, never a result.
    ''' </summary>
    Dim tarea As System.Threading.Thread
    'Paramatros
    Dim _tiendas As String
    ''' <summary>
    ''' These parameter fields are set only on the fresh instance that runs on the thread, not on
    ''' the instance the caller holds.
    ''' </summary>
    Dim _desde As DateTime
    Dim _hasta As DateTime
    Dim _tipo As String

    Dim _activos As Boolean

    ''' <summary>
    ''' Default date format for SQL literals; the constructor replaces it when the main connection
    ''' string matches either of two markers.
    ''' </summary>
    Dim _FORMATO_FECHA As String = StringTable.GetString(15842)

    Dim _TPVMODERNO As Boolean = IntConstants.GetInt32(6756) <> 0

    ''' <summary>
    ''' Both connections are kept twice, raw for the wait form and data adapters and wrapped in
    ''' ConexionBD for queries and writes, so the caller can pass them on unchanged to each worker
    ''' instance.
    ''' </summary>
    Sub New(_conexion As OleDb.OleDbConnection, _conexionInformes As OleDb.OleDbConnection, _posicionEspera As Point, _tamañoEspera As Size, _colorEspera As Colorear, _tamEspera As Redimensionar, _idiomaTrad As String, _tipo_programa As String, _migracion As Boolean)
        c = New ConexionBD(_conexion)
        cInfo = New ConexionBD(_conexionInformes)

        cxInfo = _conexionInformes
        tipo_Programa = _tipo_programa
        migracion = _migracion
        cx = _conexion
        Me._posicionEspera = _posicionEspera
        Me._tamañoEspera = _tamañoEspera
        Me._colorEspera = _colorEspera
        Me._tamEspera = _tamEspera
        Me._idiomaTrad = _idiomaTrad
        Dim reader As DataTableReader
        ' Only the first row of the company query is used; if it returns nothing, name, CIF and
        ' telephone stay empty strings.
        reader = c.ConsultaBD_DataTableReader(StringTable.GetString(15863))

        If reader.Read() Then
            ' DBNull columns become empty strings so the concatenation into espacio and the header
            ' SQL never meets a null.
            _nombreEmpresa = IIf(IsDBNull(reader(StringTable.GetString(15593))), "", reader(StringTable.GetString(15593)))
            _cifEmpresa = IIf(IsDBNull(reader(StringTable.GetString(15982))), "", reader(StringTable.GetString(15982)))
            _telefonoEmpresa = IIf(IsDBNull(reader(StringTable.GetString(16001))), "", reader(StringTable.GetString(16001)))
        End If

        espacio = _telefonoEmpresa + StringTable.GetString(16008) + _cifEmpresa
        ' The connection string is lower-cased before the test, so the match on either marker
        ' ignores case; a match switches both the date format and the _TPVMODERNO flag.
        If LCase(c._conexion.ConnectionString).Contains(StringTable.GetString(16017)) Or LCase(c._conexion.ConnectionString).Contains(StringTable.GetString(16026)) Then
            _TPVMODERNO = IntConstants.GetInt32(6760) <> 0
            _FORMATO_FECHA = StringTable.GetString(16041)
        End If
    End Sub

    ''' <summary>
    ''' Runs on the calling thread after the worker has finished, and chooses between the report
    ''' viewer and the no-data form.
    ''' </summary>
    Private Sub LanzarGrafico(ByVal informe As String)

        Dim frmEspera As frmEspera
        frmEspera = New frmEspera(cx, _posicionEspera, _tamañoEspera, _colorEspera, _tamEspera, _idiomaTrad)

        ' ShowDialog blocks until this second wait form closes, so the data check below runs only
        ' after it.
        frmEspera.ShowDialog()

        ' Decides on the reporting connection alone, so it sees only what the worker wrote there;
        ' informe is the name of the embedded report definition handed to the viewer.
        If DatabaseQueries.HasPositiveValue(cInfo) Then
            Dim grafico As frmGrafico
            grafico = New frmGrafico()
            grafico.ReportViewer1.LocalReport.ReportEmbeddedResource = informe
            grafico.Show()
        Else

            Dim NoHayDatos As frmNoHayDatos
            NoHayDatos = New frmNoHayDatos
            ' Places the no-data form relative to the wait area's origin and size, with both sizes
            ' divided by values read from IntConstants.
            NoHayDatos.Top = _posicionEspera.Y + (_tamañoEspera.Height / IntConstants.GetDouble(6316) - NoHayDatos.Height / IntConstants.GetDouble(6324))
            NoHayDatos.Left = _posicionEspera.X + (_tamañoEspera.Width / IntConstants.GetDouble(6332) - NoHayDatos.Width / IntConstants.GetDouble(6340))
            NoHayDatos.BackColor = _colorEspera.ObtenercolorHijo
            NoHayDatos.Show()

        End If

    End Sub

#Region "Citas"

    ''' <summary>
    ''' Blocks the caller until the listing is built, but keeps the UI responsive by pumping
    ''' messages in a loop.
    ''' </summary>
    Public Sub CrearListadoCitas(modo As String, desde As DateTime, hasta As DateTime, ByVal tiendaSel As String)
        ' A new instance is used so the thread's parameters live apart from this one; its
        ' constructor queries the company row again on the same connections.
        hilo = New Listados_Agenda_Bonos(cx, cxInfo, _posicionEspera, _tamañoEspera, _colorEspera, _tamEspera, _idiomaTrad, tipo_Programa, migracion)
        Dim abierta As Boolean

        hilo._tiendas = tiendaSel
        hilo._desde = desde
        hilo._hasta = hasta
        hilo._tipo = modo

        ' The thread must be started before the poll loop below, since the loop ends as soon as
        ' IsAlive is false.
        tarea = New System.Threading.Thread(AddressOf hilo.Citas)
        'Ejecutamos el hilo 
        tarea.Start()

        'Llamamos al formulario de espera 
        Dim frmEspera As frmEspera
        frmEspera = New frmEspera(cx, _posicionEspera, _tamañoEspera, _colorEspera, _tamEspera, _idiomaTrad, migracion)
        frmEspera.Show()

        ' This starting value is overwritten on the loop's first pass, so the loop always runs at
        ' least once.
        abierta = IntConstants.GetInt32(6348) <> 0

        ' Each pass refreshes the alive flag, processes pending UI messages and closes the wait
        ' form when the flag equals a value from IntConstants; the loop ends once the thread is no
        ' longer alive.
        Do
            abierta = tarea.IsAlive

            Application.DoEvents()
            If (If(abierta, 1, 0) = IntConstants.GetInt32(6352)) Then
                frmEspera.StopAndClose()
            End If
        Loop While abierta

        LanzarGrafico(StringTable.GetString(10148))


    End Sub

    ''' <summary>
    ''' Runs on the background thread; it empties the report table, fills it from the main database
    ''' according to _tipo and then writes the header row.
    ''' </summary>
    Private Sub Citas()

        Dim sql As String
        Dim rd As DataTableReader
        Dim titulo As String = ""

        cInfo.GrabacionBD(StringTable.GetString(10253))

        Dim dt As New DataTable
        ' Fill against this select only loads the report table's current contents and schema, so
        ' NewRow gives rows with the right columns for the insert command built below.
        Dim da As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(StringTable.GetString(10298), cxInfo)
        Dim cb As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(da)
        da.InsertCommand = cb.GetInsertCommand(IntConstants.GetInt32(6356) <> 0)

        da.Fill(dt)

        Dim idVentaAnterior As Long = IntConstants.GetInt32(6360)
        ' Dates are formatted with _FORMATO_FECHA, so the literal matches whichever database the
        ' constructor detected.
        sql = StringTable.GetString(10343) & Format(_desde, _FORMATO_FECHA) & StringTable.GetString(11153) & Format(_hasta, _FORMATO_FECHA) & StringTable.GetString(11168)

        ' The store filter is added only when the list is longer than a length read from
        ' IntConstants; the list text is placed into the SQL as given.
        If _tiendas.Length > IntConstants.GetInt32(6388) Then

            sql += StringTable.GetString(11173) & _tiendas & StringTable.GetString(11230)

        End If

        ' _tipo selects the title and SQL suffix; if no branch matches, the title stays empty and
        ' the base query is used without a suffix.
        If _tipo = IntConstants.GetDouble(6392) Then
            titulo = StringTable.GetString(11233)
            sql += StringTable.GetString(11288)
        ElseIf _tipo = IntConstants.GetDouble(6400) Then
            titulo = StringTable.GetString(11321)
            sql += StringTable.GetString(11376)
        ElseIf _tipo = IntConstants.GetDouble(6408) Then
            titulo = StringTable.GetString(11411)
            ' This mode replaces the base query with one that uses the date range twice, so it
            ' appends its own store filter instead of keeping the earlier one.
            sql = StringTable.GetString(10343) & Format(_desde, _FORMATO_FECHA) & StringTable.GetString(11153) & Format(_hasta, _FORMATO_FECHA) & StringTable.GetString(11462) & Format(_desde, _FORMATO_FECHA) & StringTable.GetString(11153) & Format(_hasta, _FORMATO_FECHA) & StringTable.GetString(11652)
            If _tiendas.Length > IntConstants.GetInt32(6456) Then
                sql += StringTable.GetString(11173) & _tiendas & StringTable.GetString(11230)
            End If
            sql += StringTable.GetString(11709)
        ElseIf _tipo = IntConstants.GetDouble(6460) Then
            titulo = StringTable.GetString(11792)
            sql += StringTable.GetString(11849)
        End If


        sql += StringTable.GetString(11920)

        rd = c.ConsultaBD_DataTableReader(sql)
        While rd.Read
            ' Reset for every row; only the HasRecordForDate mode can change it, so in the other
            ' modes each row is added or skipped on this starting value alone.
            Dim anular As Boolean = IntConstants.GetInt32(6468) <> 0
            If _tipo = IntConstants.GetDouble(6472) Then
                If DatabaseQueries.HasRecordForDate(c, CLng(rd(StringTable.GetString(11975))), CDate(rd(StringTable.GetString(11990))), CLng(rd(StringTable.GetString(12001)))) Then
                    anular = IntConstants.GetInt32(6480) <> 0
                End If
            End If

            If anular Then
                Dim dr As DataRow
                dr = dt.NewRow
                dr(StringTable.GetString(12018)) = IIf(IsDBNull(rd(StringTable.GetString(12031))), "", rd(StringTable.GetString(12031)))
                ' Picks which source column fills the description, based on a comparison with a
                ' value from IntConstants.
                If rd(StringTable.GetString(12001)) <> IntConstants.GetInt32(6484) Then
                    dr(StringTable.GetString(12052)) = rd(StringTable.GetString(12063))
                Else
                    dr(StringTable.GetString(12052)) = rd(StringTable.GetString(12086))
                End If
                dr(StringTable.GetString(12099)) = Format(rd(StringTable.GetString(12114)), StringTable.GetString(12137))
                dr(StringTable.GetString(12148)) = rd(StringTable.GetString(12163))
                dr(StringTable.GetString(12176)) = rd(StringTable.GetString(12191))
                dr(StringTable.GetString(1524)) = rd(StringTable.GetString(11990))
                dr(StringTable.GetString(12208)) = rd(StringTable.GetString(12114))

                dt.Rows.Add(dr)
            End If
            ' In this mode rows of one sale are collapsed by comparing with the previous row only,
            ' so the order the query returns matters. For example, sale ids 5, 5, 7, 5 call
            ' buscarServicios for 5, 7 and 5 again, giving up to three report rows.
            If _tipo = IntConstants.GetDouble(6492) Then

                If rd(StringTable.GetString(12191)) <> idVentaAnterior Then
                    idVentaAnterior = rd(StringTable.GetString(12191))
                    Dim TotalServicios As String = buscarServicios(c, idVentaAnterior)


                    ' A sale whose services come back empty adds no row, because buscarServicios
                    ' returns an empty string when it finds nothing.
                    If TotalServicios.Length > IntConstants.GetInt32(6504) Then
                        Dim dr As DataRow
                        dr = dt.NewRow
                        dr(StringTable.GetString(12018)) = IIf(IsDBNull(rd(StringTable.GetString(12031))), "", rd(StringTable.GetString(12031)))
                        If rd(StringTable.GetString(12001)) <> IntConstants.GetInt32(6508) Then
                            dr(StringTable.GetString(12052)) = TotalServicios
                        End If

                        dr(StringTable.GetString(12099)) = Format(rd(StringTable.GetString(12114)), StringTable.GetString(12137))
                        dr(StringTable.GetString(12148)) = rd(StringTable.GetString(12163))
                        dr(StringTable.GetString(12176)) = rd(StringTable.GetString(12191))
                        dr(StringTable.GetString(1524)) = rd(StringTable.GetString(11990))
                        dr(StringTable.GetString(12208)) = rd(StringTable.GetString(12114))
                        dt.Rows.Add(dr)

                    End If
                End If
            End If
        End While

        ' The reader is closed before Update so the adapter writes only after reading has
        ' finished.
        rd.Close()
        ' Update sends only the rows added by NewRow and Rows.Add, using the insert command built
        ' from the adapter's select.
        da.Update(dt)
        ' Company name and espacio have each apostrophe doubled, so a name containing one is
        ' written with two inside the SQL literal.
        cInfo.GrabacionBD(StringTable.GetString(12221) & Replace(_nombreEmpresa, "'", "''") & StringTable.GetString(12282) & Replace(espacio, "'", "''") & StringTable.GetString(12349) & titulo & StringTable.GetString(12416) & Format(_desde, StringTable.GetString(12495)) & StringTable.GetString(12516) & Format(_hasta, StringTable.GetString(12495)) & StringTable.GetString(11230))

        ' Only in migration mode is the store list written to the reporting database as well.
        If migracion Then
            cInfo.GrabacionBD(StringTable.GetString(12533) & _tiendas & StringTable.GetString(11230))
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string when the sale has no row or the name field fails the test. Otherwise
    ''' it returns a prefix followed by the service names joined by a separator.
    ''' </summary>
    Private Function buscarServicios(c As ConexionBD, ByVal idVenta As Long) As String


        Dim nombreServicios As String = ""
        Dim sql As String = StringTable.GetString(12612) & CStr(idVenta)
        Dim reader As DataTableReader

        ' Only the first row of the sale's query is read.
        reader = c.ConsultaBD_DataTableReader(sql)

        If reader.Read Then
            Dim nombre As String = IIf(IsDBNull(reader(StringTable.GetString(13410))), String.Empty, reader(StringTable.GetString(13410)))
            ' The test compares a null-or-empty flag with a value from IntConstants, so the branch
            ' depends on that value as well as on the field.
            If If(String.IsNullOrEmpty(nombre), 1, 0) = IntConstants.GetInt32(6564) Then
                ' The field is split on a single character whose code comes from IntConstants; the
                ' parts are re-joined with another separator to build the service lookup query.
                Dim separadores As Char() = New Char() {ChrW(IntConstants.GetInt32(6576))}
                Dim partes As String() = nombre.Split(separadores)
                Dim s2 As String = String.Join(StringTable.GetString(13431), partes)
                sql = StringTable.GetString(13434) + s2 + StringTable.GetString(13527)
                Dim dtServicios As DataTable = c.ConsultaBD_DataTable(sql)

                ' Takes one column from every row of the lookup and joins the values, so an empty
                ' lookup leaves aux empty and only the prefix is returned.
                Dim aux As String = String.Join(StringTable.GetString(13530), (From row In dtServicios Select texto = row(StringTable.GetString(15593)).ToString()))

                nombreServicios = StringTable.GetString(13535) + aux
            End If

        End If

        ' The reader is closed on every path before returning.
        reader.Close()

        Return nombreServicios

    End Function

#End Region

#Region "Bonos"

    ''' <summary>
    ''' Follows the same thread, poll and report sequence as CrearListadoCitas, with the active flag
    ''' in place of the mode and dates.
    ''' </summary>
    Public Sub CrearListadoBonos(Activos As Boolean, ByVal tiendaSel As String)
        hilo = New Listados_Agenda_Bonos(cx, cxInfo, _posicionEspera, _tamañoEspera, _colorEspera, _tamEspera, _idiomaTrad, tipo_Programa, migracion)

        hilo._tiendas = tiendaSel
        hilo._activos = Activos
        'Creamos el nuevo thead han 
        tarea = New System.Threading.Thread(AddressOf hilo.Bonos)
        'Ejecutamos el hilo 
        tarea.Start()

        'Llamamos al formulario de espera 
        Dim frmEspera As frmEspera
        frmEspera = New frmEspera(cx, _posicionEspera, _tamañoEspera, _colorEspera, _tamEspera, _idiomaTrad, migracion)
        frmEspera.Show()

        ' Overwritten on the first pass of the loop, as in CrearListadoCitas.
        Dim abierta As Boolean = IntConstants.GetInt32(6580) <> 0

        Do
            abierta = tarea.IsAlive

            Application.DoEvents()
            If (If(abierta, 1, 0) = IntConstants.GetInt32(6584)) Then
                frmEspera.StopAndClose()
            End If
        Loop While abierta

        LanzarGrafico(StringTable.GetString(13570))

    End Sub

    ''' <summary>
    ''' Runs on the background thread; each voucher row from the main query can give one report row
    ''' per service line, and a voucher may also get one bare row without service data.
    ''' </summary>
    Private Sub Bonos()


        Dim sql As String
        Dim rd As DataTableReader
        Dim titulo As String = ""

        cInfo.GrabacionBD(StringTable.GetString(10253))
        Dim dtMaestro As New DataTable
        Dim da As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(StringTable.GetString(10298), cxInfo)
        Dim cb As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(da)
        da.InsertCommand = cb.GetInsertCommand(IntConstants.GetInt32(6588) <> 0)
        da.Fill(dtMaestro)


        ' The date range runs from the current date shifted by a day offset from IntConstants to
        ' the current date, so a run just after midnight covers a different range.
        sql = StringTable.GetString(13673) & Format(Date.Now.AddDays(IntConstants.GetDouble(6604)), _FORMATO_FECHA) & StringTable.GetString(14481) & Format(Date.Now, _FORMATO_FECHA) & StringTable.GetString(14524) & ""

        ' Here the store filter is added whenever the list is non-empty, unlike the length test in
        ' Citas.
        If _tiendas <> "" Then
            sql += StringTable.GetString(14529) & _tiendas & StringTable.GetString(11230)
        End If

        If _activos Then
            titulo = StringTable.GetString(14602)
            sql += StringTable.GetString(14651)
        Else
            titulo = StringTable.GetString(14712)
            sql += StringTable.GetString(14765)
        End If

        rd = c.ConsultaBD_DataTableReader(sql)

        While rd.Read

            ' Reset for each voucher and reassigned on every detail row, so after the inner loop
            ' its value depends on whether the detail query returned rows.
            Dim anular As Boolean = IntConstants.GetInt32(6632) <> 0


            ' Numbers the detail rows of a single voucher, so the label restarts for each voucher.
            Dim rowCounter As Integer = IntConstants.GetInt32(6636)
            sql = StringTable.GetString(14828) & rd(StringTable.GetString(15322))
            If _tiendas <> "" Then
                sql += StringTable.GetString(15337) & _tiendas & StringTable.GetString(11230)
            End If
            sql += StringTable.GetString(15406)


            ' Runs one detail query per voucher row, with the voucher's id and the same store
            ' filter.
            Dim rdserv As DataTableReader = c.ConsultaBD_DataTableReader(sql)

            While rdserv.Read()
                anular = IntConstants.GetInt32(6648) <> 0

                Dim dr As DataRow

                dr = dtMaestro.NewRow()

                dr(StringTable.GetString(12176)) = rd(StringTable.GetString(15322))
                dr(StringTable.GetString(1524)) = rd(StringTable.GetString(15572))
                dr(StringTable.GetString(12018)) = rd(StringTable.GetString(15593)) & StringTable.GetString(15606) & rd(StringTable.GetString(15609))


                ' Both tests can hold; when they do, the second assignment overwrites the first,
                ' so the later column wins.
                If rd(StringTable.GetString(12001)) <> IntConstants.GetInt32(6652) Then
                    dr(StringTable.GetString(12052)) = rd(StringTable.GetString(15628))
                End If

                If rd(StringTable.GetString(15643)) <> IntConstants.GetInt32(6660) Then
                    dr(StringTable.GetString(12052)) = rd(StringTable.GetString(15658))
                End If

                dr(StringTable.GetString(15671)) = rd(StringTable.GetString(15690))
                dr(StringTable.GetString(15715)) = rdserv(StringTable.GetString(15734))
                ' The label is a fixed prefix followed by the counter, which grows by a step from
                ' IntConstants after each row.
                dr(StringTable.GetString(15767)) = StringTable.GetString(15782) & rowCounter
                dr(StringTable.GetString(12208)) = rdserv(StringTable.GetString(15799))

                ' The second service field is cut to a length from IntConstants before being
                ' placed between fixed text.
                dr(StringTable.GetString(12148)) = rdserv(StringTable.GetString(12163)) & StringTable.GetString(15606) & Left(rdserv(StringTable.GetString(15826)), IntConstants.GetInt32(6668)) & StringTable.GetString(15839)

                rowCounter += IntConstants.GetInt32(6672)

                dtMaestro.Rows.Add(dr)
            End While

            ' Adds the bare voucher row only when the flag matches a value from IntConstants; its
            ' service columns get a value from IntConstants or empty strings.
            If If(anular, 1, 0) = IntConstants.GetInt32(6676) Then
                Dim dr As DataRow

                dr = dtMaestro.NewRow

                dr(StringTable.GetString(12176)) = rd(StringTable.GetString(15322))
                dr(StringTable.GetString(1524)) = rd(StringTable.GetString(15572))
                dr(StringTable.GetString(12018)) = rd(StringTable.GetString(15593)) & StringTable.GetString(15606) & rd(StringTable.GetString(15609))


                If rd(StringTable.GetString(12001)) <> IntConstants.GetInt32(6680) Then
                    dr(StringTable.GetString(12052)) = rd(StringTable.GetString(15628))
                End If

                If rd(StringTable.GetString(15643)) <> IntConstants.GetInt32(6688) Then
                    dr(StringTable.GetString(12052)) = rd(StringTable.GetString(15658))
                End If

                dr(StringTable.GetString(15671)) = rd(StringTable.GetString(15690))
                dr(StringTable.GetString(15715)) = IntConstants.GetInt32(6696)
                dr(StringTable.GetString(15767)) = ""

                dr(StringTable.GetString(12148)) = ""

                dtMaestro.Rows.Add(dr)
            End If
        End While

        ' Inserts all voucher and detail rows in one call after both loops end.
        da.Update(dtMaestro)

        ' The header date range is recomputed from the current time with its own offset from
        ' IntConstants, independent of the one used in the query.
        cInfo.GrabacionBD(StringTable.GetString(12221) & Replace(_nombreEmpresa, "'", "''") & StringTable.GetString(12282) & Replace(espacio, "'", "''") & StringTable.GetString(12349) & titulo & StringTable.GetString(12416) & Format(Date.Now.AddDays(IntConstants.GetDouble(6736)), StringTable.GetString(12495)) & StringTable.GetString(12516) & Format(Date.Now, StringTable.GetString(12495)) & StringTable.GetString(11230))

        If migracion Then
            cInfo.GrabacionBD(StringTable.GetString(12533) & _tiendas & StringTable.GetString(11230))
        End If

    End Sub

#End Region

End Class
