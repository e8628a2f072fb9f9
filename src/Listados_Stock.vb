' Produces a stock-movement report for one movement type and date range. The constructor stores
' the connections and the waiting-window layout, reads company settings, and in "Ventas" mode
' reads a cut-off date. CrearListadoStock copies its parameters onto a second instance and runs
' that instance's LanzaThread on a worker thread. LanzaThread empties the informes table and fills
' it from compras rows of the chosen type, then writes header values to configura. Meanwhile the
' caller pumps UI messages until the thread ends, then LanzarGrafico opens the matching embedded
' report or a no-data notice.
Imports Utilidades
Imports System.Data.OleDb
Imports System.Threading
Imports App.Queries
Public Class Listados_Stock
    Private divisa As String = ""
    Private dataNom As String = ""
    Private servidor As String = ""
    Public espacio As String = ""

    Private conexion_Informes As OleDbConnection
    Private conexionBD As ConexionBD
    Private conexionBD_Informes As ConexionBD
    Private tipo_programa As String
    Private migracion As Boolean
    Private conexion As OleDbConnection
    Private objetoPosicion As Point
    Private objetoTamaño As Size
    Private objetoColor As Colorear
    Private objetoRedimension As Redimensionar
    Private idiomaTrad As String
    'variable para usar los hilos con este formulario
    Dim hilo As Listados_Stock

    Dim thread As System.Threading.Thread

    Private tiendaSel As String
    Private desde As Date
    Private hasta As Date
    Private tipoMov As String
    ' The Jet date literal layout, month first.
    Private Const formatoSQLJet As String = "MM/dd/yyyy"
    ''' <summary>
    ''' Used as the Format pattern for the date bounds in the compras query; the constructor
    ''' replaces it with the day-first "dd/MM/yyyy" for some connections.
    ''' </summary>
    Private formatoSQL As String = formatoSQLJet
    Dim formato_fecha_rallada As Boolean
    Dim fecha_prueba As DateTime
    Dim continuar_ventas As Boolean

    Sub New(ByVal _conexion As OleDbConnection, ByVal _conexionInformes As OleDbConnection, _
            ByVal _posicionEspera As Point, ByVal _tamañoEspera As Size, ByVal _colorEspera As Colorear, _
            ByVal _tamEspera As Redimensionar, ByVal _idiomaTrad As String, ByVal _tipo_programa As String, ByVal _migracion As Boolean)

        formato_fecha_rallada = False
        continuar_ventas = False

        conexionBD = New ConexionBD(_conexion)
        conexionBD_Informes = New ConexionBD(_conexionInformes)
        conexion_Informes = _conexionInformes
        tipo_programa = _tipo_programa
        migracion = _migracion

        'informaciones que nos pasan desde el principal, para lanzar las
        'ventanas de espera y gráfico
        conexion = _conexion

        objetoPosicion = _posicionEspera
        objetoTamaño = _tamañoEspera
        objetoColor = _colorEspera
        objetoRedimension = _tamEspera
        idiomaTrad = _idiomaTrad

        Dim reader As DataTableReader
        'coger datos de configuracion
        reader = conexionBD.ConsultaBD_DataTableReader("Select * from configura")

        ' If configura has no row, the three values stay empty and espacio becomes " - ".
        If reader.Read = True Then


            divisa = IIf(IsDBNull(reader.Item("DIVISA")), "", reader.Item("DIVISA"))
            dataNom = IIf(IsDBNull(reader.Item("Nombre")), "", reader.Item("Nombre"))
            servidor = IIf(IsDBNull(reader.Item("Servidor")), "", reader.Item("Servidor"))
        End If
        espacio = servidor + " - " + dataNom

        ' When the connection string names either of two particular hosts, the SQL date format is
        ' switched and the rallada flag is set.
        If (LCase(conexionBD._conexion.ConnectionString).Contains("192.168.0.5") Or _
        LCase(conexionBD._conexion.ConnectionString).Contains("192.168.0.192")) Then

            formato_fecha_rallada = True
            formatoSQL = "dd/MM/yyyy"
        End If

        If tipo_programa = "Ventas" Then
            reader = conexionBD.ConsultaBD_DataTableReader("SELECT FechaFichero FROM Configuracion_Tpv")

            If reader.Read = True Then
                If Not IsDBNull(reader.Item("FechaFichero")) Then


                    ' The value must parse exactly as dd/MM/yyyy, or ParseExact throws; short
                    ' values are skipped and continuar_ventas stays False.
                    If reader.Item("FechaFichero").ToString.Length > 5 Then
                        fecha_prueba = Date.ParseExact(reader.Item("FechaFichero"), "dd/MM/yyyy", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                        continuar_ventas = True
                    End If
                End If
            End If
            reader.Close()
        End If


    End Sub


    Public Sub CrearListadoStock(ByVal tipoMov As String, ByVal desde As Date, ByVal hasta As Date, ByVal tiendaSel As String)


        ' The new instance repeats the constructor work, so it reads configura and FechaFichero
        ' again on its own.
        hilo = New Listados_Stock(conexion, conexion_Informes, objetoPosicion, objetoTamaño, _
                                 objetoColor, objetoRedimension, idiomaTrad, tipo_programa, migracion)


        hilo.tiendaSel = tiendaSel
        hilo.desde = desde
        hilo.hasta = hasta
        hilo.tipoMov = tipoMov


        ' LanzaThread runs against hilo's fields, not this instance's, which is why the four
        ' filters are copied onto hilo first.
        thread = New Thread(AddressOf hilo.LanzaThread)
        thread.Start()

        'lanzar ventana de espera
        Dim espera As New frmEspera(conexion, objetoPosicion, objetoTamaño, _
                                    objetoColor, objetoRedimension, idiomaTrad, migracion)


        espera.Show()


        Dim bandera As Boolean = True

        ' Polls the worker thread and calls DoEvents so the waiting window keeps repainting; the
        ' window is closed on the pass that finds the thread finished.
        Do While bandera = True
            bandera = thread.IsAlive
            Application.DoEvents()
            If bandera = False Then
                espera.StopAndClose()
            End If
        Loop

        ' Codes 3, 4 and 9 (regularizations, initial and final inventory, all group "4") use
        ' IRecibidos.rpt; every other code uses ITraslados.rpt.
        If tipoMov = "3" Or tipoMov = "4" Or tipoMov = "9" Then
            LanzarGrafico("IRecibidos.rpt")
        Else
            LanzarGrafico("ITraslados.rpt")
        End If

    End Sub

    Private Sub LanzaThread()

        Dim textoTipoMov As String = ""
        Dim prefijoNombre2 As String = ""
        Dim grupo As String = ""

        ' Maps the code to the compras.tipo_mov text, the nombre2 prefix and the group stored in
        ' descripcion. An unlisted code leaves all three empty, so the query matches tipo_mov=''.
        Select Case tipoMov
            Case "1"
                textoTipoMov = "TRASPASOS ENTRE ALMACENES"
                prefijoNombre2 = ""
                grupo = "2"
            Case "0"
                textoTipoMov = "RECIBIDOS"
                prefijoNombre2 = "Proveedor"
                grupo = "1"
            Case "2"
                textoTipoMov = "DEVOLUCIONES"
                prefijoNombre2 = "Proveedor"
                grupo = "3"
            Case "9"
                textoTipoMov = "INVENTARIO FINAL"
                prefijoNombre2 = ""
                grupo = "4"
            Case "4"
                textoTipoMov = "INVENTARIO INICIAL"
                prefijoNombre2 = ""
                grupo = "4"
            Case "3"
                textoTipoMov = "REGULARIZACIONES"
                prefijoNombre2 = ""
                grupo = "4"
            Case "5"
                textoTipoMov = "AJUSTES"
                prefijoNombre2 = ""
                grupo = "5"
            Case "7"
                textoTipoMov = "CONSUMOS"
                prefijoNombre2 = ""
                grupo = "7"
            Case "8"
                textoTipoMov = "SALIDA OTROS ALMACENES"
                prefijoNombre2 = ""
                grupo = "8"
        End Select

        ' The report table is cleared before any rows are written, so rows left by an earlier run
        ' never mix with this one.
        conexionBD_Informes.GrabacionBD("delete from informes")

        ' In "Ventas" mode, with a start date later than FechaFichero, the sales listing class
        ' writes its own rows into informes first.
        If continuar_ventas Then
            If desde > fecha_prueba Then

                Dim ventas_normales As New Listados_Caja_Ventas_Tpv.Listados_Stock(conexion, conexion_Informes, idiomaTrad, tipo_programa, migracion, _
                                                                         desde, hasta, tipoMov)

                If ventas_normales.continuar Then
                    ventas_normales.CrearListadoStock()
                End If
            End If
        End If


        ' Fill loads whatever is already in informes, and the command builder derives the INSERT
        ' from its schema. Update later inserts only the rows added in the loop.
        Dim Datatable1 As New DataTable
        Dim adaptador As New OleDbDataAdapter("SELECT * FROM informes", conexion_Informes)
        Dim gener As New OleDbCommandBuilder(adaptador)
        adaptador.InsertCommand = gener.GetInsertCommand(True)
        adaptador.Fill(Datatable1)


        Dim consulta As String

        ' The zero literals give the row the same column names the report table expects; the dates
        ' bound both ends inclusively.
        consulta = "SELECT articulo.id,articulo.codigo," _
        & "articulo.nombre, " _
        & "articulo.iva AS [DIVISA]," _
        & "compras.precio," _
        & "orden.nombre as [Nombre]," _
        & "compras.fecha ," _
        & "compras.descripcion ," _
        & "compras.id ," _
        & "CONVERT(NVARCHAR(255),0) AS [Literal1]," _
        & "CONVERT(NVARCHAR(255),0) AS [Literal2], " _
        & "0 AS [NumeroCestas], " _
        & "0 AS [Pagado]  " _
        & "From articulo,compras,almacen,orden where " _
        & "orden.id=compras.proveedor and articulo.id=compras.idart and almacen.id=compras.almacen " _
        & "and compras.tipo_mov='" & textoTipoMov & "' And compras.fecha >=#" & Format(desde, formatoSQL) & "# And compras.fecha <=#" & Format(hasta, formatoSQL) & "# "


        Dim reader As DataTableReader
        reader = conexionBD.ConsultaBD_DataTableReader(consulta)


        Dim linea As DataRow
        'rellenar tabla temporal con columnas necesarias
        Do While reader.Read = True
            linea = Datatable1.NewRow

            Dim codigo As String


            ' An empty article code falls back to the GetDescription value for the article id,
            ' then to the article name.
            codigo = IIf(IsDBNull(reader.Item("codigo")), "", reader.Item("codigo"))
            If codigo.Length = 0 Then
                codigo = DatabaseQueries.GetDescription(conexionBD, CLng(reader.Item("id")))
                If codigo.Length > 0 Then
                    linea.Item("codigo") = codigo
                Else
                    linea.Item("codigo") = IIf(IsDBNull(reader.Item("articulo.nombre")), "", reader.Item("articulo.nombre"))
                End If
            Else
                linea.Item("codigo") = codigo
            End If


            linea.Item("nombre") = reader.Item("articulo.nombre")
            linea.Item("iva") = reader.Item("DIVISA")
            linea.Item("entrada") = reader.Item("precio")
            linea.Item("fecha") = reader.Item("fecha")

            linea.Item("nombre2") = prefijoNombre2

            ' Receipts and returns show the joined orden name after "Proveedor"; others keep the
            ' fixed prefix from the Select Case.
            If tipoMov = "0" Or tipoMov = "2" Then
                linea.Item("nombre2") = prefijoNombre2 & reader.Item("nombre")
            End If
            linea.Item("descripcion") = grupo

            ' For transfers a positive numeric descripcion names the destination store, e.g. 3
            ' gives "ALMACEN 3"; zero or null keeps the empty prefix.
            If tipoMov = "1" Then
                Dim desc_almacen As Long = IIf(IsDBNull(reader.Item("descripcion")), 0, reader.Item("descripcion"))
                If desc_almacen > 0 Then
                    linea.Item("nombre2") = "ALMACEN " & CStr(desc_almacen)

                End If
            End If
            ' Adjustments, consumptions and outputs to other stores show compras.descripcion as it
            ' stands.
            If tipoMov = "5" Or tipoMov = "7" Or tipoMov = "8" Then
                linea.Item("nombre2") = reader.Item("descripcion")

            End If

            linea.Item("literal1") = reader.Item("Literal1")
            linea.Item("idioma") = IIf(IsDBNull(reader.Item("Literal2")), "", reader.Item("Literal2"))

            Datatable1.Rows.Add(linea)
        Loop
        reader.Close()


        adaptador.Update(Datatable1)


        ' Header values for the report: currency, the "server - name" caption and the range.
        ' Single quotes are doubled so the names cannot end the SQL string.
        conexionBD_Informes.GrabacionBD("UPDATE configura SET " _
        & "DIVISA='" & Replace(divisa, "'", "''") & "',nombre1='" & Replace(espacio, "'", "''") & "'," _
        & "Desde=#" & Format(desde, formatoSQLJet) & "#,Hasta=#" & Format(hasta, formatoSQLJet) & "#")

        If migracion = True Then

            ' The table name is wrapped in brackets, so a name containing "]" is not dropped.
            If InStr(tiendaSel, "]") = 0 Then
                conexionBD_Informes.GrabacionBD("Drop Table [" + tiendaSel + "#]")
            End If
        End If



    End Sub

    ''' <summary>
    ''' Runs on the caller after the worker thread has finished, so informes is already filled when
    ''' it is checked.
    ''' </summary>
    Private Sub LanzarGrafico(ByVal informe As String)

        Dim espera As New frmEspera(conexion, objetoPosicion, objetoTamaño, _
                                     objetoColor, objetoRedimension, idiomaTrad)


        espera.ShowDialog()


        ' The report form opens only when HasPositiveValue returns True for the report connection;
        ' otherwise the no-data notice appears.
        If DatabaseQueries.HasPositiveValue(conexionBD_Informes) Then
            Dim grafico As New frmGrafico

            grafico.ReportViewer1.LocalReport.ReportEmbeddedResource = informe

            grafico.Show()
        Else

            Dim NoHayDatos As New frmNoHayDatos


            ' Centers the notice over the main window's area. Example: Y=100, height 600, notice
            ' height 200 gives Top = 100 + (300 − 100) = 300.
            NoHayDatos.Top = objetoPosicion.Y + (objetoTamaño.Height / 2 - NoHayDatos.Height / 2)
            NoHayDatos.Left = objetoPosicion.X + (objetoTamaño.Width / 2 - NoHayDatos.Width / 2)

            NoHayDatos.BackColor = objetoColor.ObtenercolorHijo

            NoHayDatos.Show()
        End If

    End Sub

End Class
