' One test a job, through the library as the example joins it, on fresh databases made from the
' shipped schema and seed; then the rules that the jobs rest on. Run under xvfb-run: the jobs open
' the wait window.
Imports System.IO
Imports Mono.Data.Sqlite
Imports Utilidades

''' <summary>
''' Each test builds its job through Crear, so both database files are deleted and reseeded before
''' it runs.
''' </summary>
Public Class ListadosTests

    ' The library's OleDb connection type (its stand-in), named through the library's assembly
    ' because System.Data.dll holds one of the same name.
    Private Shared Function Conexion(ByVal fichero As String, Optional ByVal proveedor As String = "") As Object
        ' File.Delete does nothing when the file is missing, so the first run and later runs both
        ' start from an empty file.
        File.Delete(fichero)
        Using sqlite As New SqliteConnection("Data Source=" & fichero)
            sqlite.Open()
            ' The schema runs before the seed, so the seed's tables exist when it fills them; both
            ' files are read from the working directory.
            For Each sql In {"esquema.sql", "semilla.sql"}
                Using comando As New SqliteCommand(File.ReadAllText(sql), sqlite)
                    comando.ExecuteNonQuery()
                End Using
            Next
        End Using
        ' The SQLite connection is already closed here, so the library's connection is the only
        ' one holding the file; an empty provider leaves just "Data Source=file".
        Return Activator.CreateInstance(GetType(Listados_Stock).Assembly.GetType("System.Data.OleDb.OleDbConnection"), proveedor & "Data Source=" & fichero)
    End Function

    Private Shared Function Crear(ByVal clase As Type, Optional ByVal proveedor As String = "") As Object
        ' Arguments are evaluated left to right, so datos.db is rebuilt with the given provider
        ' and then informes.db with none; a constructor that throws comes back wrapped in
        ' TargetInvocationException, which the last test relies on.
        Return Activator.CreateInstance(clase, Conexion("datos.db", proveedor), Conexion("informes.db"), New Point(100, 100), New Size(400, 120),
                                        New Colorear(Color.White, Color.SteelBlue, Color.LightYellow), New Redimensionar(), "es-ES", "Stocks", False)
    End Function

    ' The rows of a query on informes.db, each as its columns joined by "|".
    Private Shared Function Filas(ByVal consulta As String) As List(Of String)
        Dim resultado As New List(Of String)
        Using sqlite As New SqliteConnection("Data Source=informes.db")
            sqlite.Open()
            Using lector = New SqliteCommand(consulta, sqlite).ExecuteReader()
                While lector.Read
                    ' The invariant culture makes decimals print with a point, as 0.1 and 1.25,
                    ' and a DateTime print month first, as 03/10/2026 00:00:00.
                    resultado.Add(String.Join("|", Enumerable.Range(0, lector.FieldCount).Select(Function(i) Convert.ToString(lector(i), Globalization.CultureInfo.InvariantCulture))))
                End While
            End Using
        End Using
        Return resultado
    End Function

    ' A job ends at hidden text that this build does not hold: the clear failure names it.
    Private Shared Sub TerminaEnTextoOculto(ByVal oculto As String, ByVal trabajo As Action)
        ' Assert.Throws matches the exact type, so a subclass of InvalidOperationException fails
        ' the test.
        Dim fallo = Assert.Throws(Of InvalidOperationException)(trabajo)
        Assert.Contains(oculto, fallo.Message)
    End Sub

    <Fact>
    Public Sub Stock_writes_received_goods_then_stops_at_the_hidden_report_check()
        Dim stock As Listados_Stock = Crear(GetType(Listados_Stock))
        ' VB date literals are month first, so this range runs from 10 March to 31 December 2026.
        TerminaEnTextoOculto("c64fdf6c01357da43f1d0ea83f58e1d2e", Sub() stock.CrearListadoStock("0", #3/10/2026#, #12/31/2026#, ""))
        ' CAST to TEXT turns the stored quantity into text, so it compares as 0.1 rather than as a
        ' floating value.
        Assert.Equal({"A1|Tornillo|0.1|ProveedorFerreteria|1", "A2|Tuerca|1.25|ProveedorFerreteria|1"},
                     Filas("SELECT codigo, nombre, CAST(entrada AS TEXT), nombre2, descripcion FROM informes ORDER BY codigo"))
        Assert.Equal({"EUR|Agenda - Datos|03/10/2026 00:00:00|12/31/2026 00:00:00"}, Filas("SELECT DIVISA, nombre1, Desde, Hasta FROM configura"))
    End Sub

    <Fact>
    Public Sub Stock_transfers_name_their_destination_store()
        Dim stock As Listados_Stock = Crear(GetType(Listados_Stock))
        TerminaEnTextoOculto("c64fdf6c01357da43f1d0ea83f58e1d2e", Sub() stock.CrearListadoStock("1", #1/1/2026#, #12/31/2026#, ""))
        ' Type "1" lists only the transfer, and nombre2 carries the destination store.
        Assert.Equal({"A2|4|ALMACEN 3|2"}, Filas("SELECT codigo, entrada, nombre2, descripcion FROM informes"))
    End Sub

    <Fact>
    Public Sub Stock_date_bounds_are_both_inclusive_and_an_unlisted_type_matches_nothing()
        Dim stock As Listados_Stock = Crear(GetType(Listados_Stock))
        TerminaEnTextoOculto("c64fdf6c01357da43f1d0ea83f58e1d2e", Sub() stock.CrearListadoStock("0", #3/10/2026#, #4/2/2026#, ""))
        ' Both articles appear with the range cut to 10 March to 2 April, which the test name
        ' takes as movements on both bounds being kept.
        Assert.Equal({"A1", "A2"}, Filas("SELECT codigo FROM informes ORDER BY codigo"))
        ' The same job object and informes.db are reused, so the empty result after type "6" also
        ' shows that the job clears the rows the first call wrote.
        TerminaEnTextoOculto("c64fdf6c01357da43f1d0ea83f58e1d2e", Sub() stock.CrearListadoStock("6", #1/1/2025#, #12/31/2026#, ""))
        Assert.Empty(Filas("SELECT codigo FROM informes"))
    End Sub

    <Fact>
    Public Sub Lost_customers_are_those_whose_last_sale_is_before_the_date()
        Dim estadisticas As Listados_Estadisticas = Crear(GetType(Listados_Estadisticas))
        TerminaEnTextoOculto("c64fdf6c01357da43f1d0ea83f58e1d2e", Sub() estadisticas.CrearListadoClientesPerdidos(#1/1/2026#, ""))
        Assert.Equal({"1|Ana"}, Filas("SELECT codigo, nombre FROM informes"))
    End Sub

    <Fact>
    Public Sub Sales_by_section_total_each_section_in_the_range_then_stop_at_hidden_text()
        Dim estadisticas As Listados_Estadisticas = Crear(GetType(Listados_Estadisticas))
        ' This job's failure message names Texto.Terminado rather than the hash used by the other
        ' jobs.
        TerminaEnTextoOculto("Texto.Terminado", Sub() estadisticas.CrearListadoVentasXSecciones(#1/1/2026#, #12/31/2026#, False, "Norte"))
        Assert.Equal({"Taller|20", "Tienda|15"}, Filas("SELECT codigo, entrada FROM informes ORDER BY codigo"))
    End Sub

    ' On a Jet connection too, whose date literals are month first; a threshold with decimals.
    <Fact>
    Public Sub Clients_by_amount_are_workshop_and_bodywork_clients_whose_lines_in_the_range_reach_it()
        ' The Jet provider is prefixed only to datos.db; informes.db keeps the plain connection.
        Dim estadisticas As Listados_Estadisticas = Crear(GetType(Listados_Estadisticas), "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Engine Type=5;")
        TerminaEnTextoOculto("c64fdf6c01357da43f1d0ea83f58e1d2e", Sub() estadisticas.CrearListadoClientesXImporte(#1/1/2026#, #12/31/2026#, 10.5))
        Assert.Equal({"Talleres Sur|C1 - Pepe|OL-10|15"}, Filas("SELECT Empresa, tienda, orden, importe FROM TablaTemporal"))
        ' The threshold 10.5 is written back unchanged, and the Desde row shows the range month
        ' first.
        Assert.Equal({"Cliente|Central Perteneciente a Norte|10.5", "Desde|01/01/2026|12/31/2026"}, Filas("SELECT * FROM TablaFiltrosTemporal"))
    End Sub

    ' A job whose worker thread stops (at hidden text, or at given SQL that the engine does not
    ' take) ends its process, so each of these runs in the example, as the program starts it.
    <Theory>
    <InlineData("CrearListadoDescuentosRealizados 2026-01-01 2026-12-31 True """"", "Hidden text 10253")>
    <InlineData("CrearListadoGastos 2026-01-01 2026-12-31 """"", "near ""MSG""")>
    <InlineData("CrearListadoOcupacionXHoras 2026-01-01 2026-12-31 True """"", "Hidden number 7196")>
    <InlineData("CrearListadoRankingFacturacion 2026-01-01 2026-12-31 True """" False", "near ""Declare""")>
    <InlineData("CrearListadoBeneficiosXSeccion 2026-01-01 2026-12-31 1 """"", "Hidden text 27647")>
    <InlineData("CrearListadoBeneficiosServicios 2026-01-01 2026-12-31 """"", "Empty SQL statement")>
    <InlineData("CrearListadoBeneficiosAutores 2026-01-01 2026-12-31 1 """"", "Hidden text 27647")>
    <InlineData("CrearListadoBeneficiosXMarca 2026-01-01 2026-12-31 1 """"", "Hidden text 66083")>
    <InlineData("CrearListadoArreglos 2026-01-01 2026-12-31 1 """"", "near ""Asociado""")>
    <InlineData("CrearListadoBeneficios 2026-01-01 2026-12-31 1 """"", "near ""CreacionTablasMemorialistados""")>
    Public Sub Statistics_jobs_reach_their_worker_and_stop_there(ByVal argumentos As String, ByVal parada As String)
        ' Each job runs in its own mono process, so a job whose worker thread stops ends that
        ' process and not the test runner.
        Using proceso = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", "Example.exe " & argumentos) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            ' Stderr is read asynchronously while stdout is read to the end, so neither pipe can
            ' fill and block the child while the other is drained.
            Dim errores = proceso.StandardError.ReadToEndAsync()
            Dim salida As String = proceso.StandardOutput.ReadToEnd() & errores.Result
            proceso.WaitForExit()
            ' The stop marker may be in either stream, since both outputs are joined.
            Assert.Contains(parada, salida)
        End Using
    End Sub

    <Fact>
    Public Sub Agenda_and_vouchers_stop_at_the_hidden_date_format()
        ' The constructor itself throws, and Activator wraps the failure, so the number is looked
        ' for in the inner exception.
        Dim fallo = Assert.Throws(Of Reflection.TargetInvocationException)(Function() Crear(GetType(Listados_Agenda_Bonos)))
        Assert.Contains("15842", fallo.InnerException.Message)
    End Sub

End Class
