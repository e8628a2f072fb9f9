' Builds two statistics listings for a date range: repair-order totals per associated workshop,
' and clients whose billing reaches a minimum amount. Each public CrearListado method copies its
' parameters into a second instance of the class, runs that instance's Build method on a worker
' thread, and keeps a wait window alive on the calling thread until the worker ends. Each Build
' method empties TablaTemporal, reads rows with QueryConnection, inserts them through an
' OleDbDataAdapter on _reportsConnection, and writes the filter values to TablaFiltrosTemporal. The
' report is opened only after the thread has finished, so the temporary tables are complete by
' then.
Imports System.Data.OleDb
Imports Utilidades
Imports System.Threading

Partial Public Class Listados_Estadisticas

    ''' <summary>
    ''' Runs ListadoArreglos on a worker thread, keeps the UI responsive with a wait window
    ''' while it runs, then opens the report over TablaTemporal.
    ''' </summary>
    Public Sub CrearListadoArreglos(desde As Date, hasta As Date, taller As Long, ByVal tiendaSel As String)
        ' A fresh worker instance per call, so the temporary-table work does not touch the state
        ' of the form that started it.
        _reportWorker = New Listados_Estadisticas(_dataConnection, _reportsConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _programType, _migration)
        _reportWorker._storeSelection = tiendaSel
        _reportWorker._fromDate = desde
        _reportWorker._toDate = hasta
        _reportWorker.WorkshopId = taller
        ' All fields are assigned before Start, so the new thread sees them.
        _workerThread = New Thread(AddressOf _reportWorker.ListadoArreglos)
        _workerThread.Start()
        Dim miEspera As New frmEspera(_dataConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _migration)
        miEspera.Show()
        Dim hayEspera As Boolean = True
        ' Polls the thread and pumps UI messages with DoEvents until the worker ends; the wait
        ' window is closed on the same pass that first sees the thread finished.
        Do
            hayEspera = _workerThread.IsAlive()
            Application.DoEvents()
            If hayEspera = False Then
                miEspera.StopAndClose()
            End If
        Loop Until hayEspera = False
        ' Runs only after the loop, when TablaTemporal has been fully written.
        ShowReportWindow("ListadoELLETECPedidosPendientesXMarca.rpt")
    End Sub

    ''' <summary>
    ''' Refills TablaTemporal with the workshop listing; it runs on the worker thread started by
    ''' CrearListadoArreglos.
    ''' </summary>
    Private Sub ListadoArreglos()
        ' Empties the table first, so the report shows only this run's rows.
        WriteConnection.GrabacionBD("DELETE * FROM [TablaTemporal]")
        Dim rr As DataTableReader
        Dim dt As New DataTable
        ' An empty fill loads the table schema (idEmpresa, Orden, Total_C_User and so on), so
        ' NewRow creates rows with the right columns.
        Dim da5 As New OleDbDataAdapter("SELECT * FROM [TablaTemporal]", _reportsConnection)
        Dim dbcb As New OleDbCommandBuilder(da5)
        ' With True, the generated insert command uses column names for its parameter names.
        da5.InsertCommand = dbcb.GetInsertCommand(True)
        da5.Fill(dt)
        Dim consulta As String = ""

        ' The date range is concatenated into the SQL text using DateFormat; each aliased column
        ' below is read by that alias.
        consulta = "SELECT ''Taller Asociado '', ELLETEC_EMPRESA.EMPRESA_Razon_Social," & _
                   "    ''Orden'', ELLETEC_CUENTA.ORDEN_CUENTA," & _
                   "    ''Cliente'', ELLETEC_CUENTA.CLIENTE_CUENTA," & _
                   "    ''Desde'', #" & Format(_fromDate, DateFormat) & "#," & _
                   "    ''Hasta'', #" & Format(_toDate, DateFormat) & "#," & _
                   "    ''Total S/User'', [Sum([Precio_Total])]," & _
                   "    ''Total C/User'', [Sum((SELECT Sum(ELLETEC_LINEAS.Precio_Total) FROM ELLETEC_LINEAS WHERE ELLETEC_LINEAS.ID_CUENTA=ELLETEC_CUENTA.ORDEN_CUENTA AND ((ELLETEC_LINEAS.Confirmado)=Yes)) + (SELECT Sum(ELLETEC_LINEAS_PRESUPUESTO.Precio_Linea) FROM ELLETEC_LINEAS_PRESUPUESTO, ELLETEC_CUENTA WHERE ELLETEC_CUENTA.ORDEN_CUENTA=ELLETEC_LINEAS_PRESUPUESTO.ID_CUENTA AND ((ELLETEC_LINEAS_PRESUPUESTO.Borrada)=Yes)))]" & _
                   " FROM ELLETEC_CUENTA, ELLETEC_EMPRESA, ELLETEC_LINEAS" & _
                   " WHERE ELLETEC_CUENTA.ORDEN_CUENTA=ELLETEC_LINEAS.ID_CUENTA AND ELLETEC_CUENTA.EMPRESA_Alamcen_ELLETEC=ELLETEC_EMPRESA.ID_Empresa" & _
                   " GROUP BY ELLETEC_EMPRESA.EMPRESA_Razon_Social, ELLETEC_CUENTA.ORDEN_CUENTA, ELLETEC_CUENTA.CLIENTE_CUENTA" & _
                   " ORDER BY ELLETEC_CUENTA.ORDEN_CUENTA;"
        rr = QueryConnection.ConsultaBD_DataTableReader(consulta)
        Dim dr As DataRow
        While rr.Read()
            dr = dt.NewRow()
            ' The column is read by an alias that ends in a space, so that trailing space has to
            ' stay.
            dr("idEmpresa") = rr("Taller Asociado ")
            dr("nomEmpresa") = rr("EMPRESA_Razon_Social")
            dr("Orden") = rr("Orden")
            dr("Cliente") = rr("Cliente")
            ' Desde is formatted as day/month/year text; Hasta is copied as read.
            dr("Desde") = Format(rr("Desde"), "dd/MM/yyyy")
            dr("Hasta") = rr("Hasta")
            dr("Total_S_User") = rr("Total S/User")
            dr("Total_C_User") = rr("Total C/User")
            dt.Rows.Add(dr)
        End While

        consulta = "SELECT ''Taller Asociado '', ELLETEC_EMPRESA.EMPRESA_Razon_Social," & _
                   "    ''Orden'', ELLETEC_CUENTA.ORDEN_CUENTA," & _
                   "    ''Cliente'', ELLETEC_CUENTA.CLIENTE_CUENTA," & _
                   "    ''Desde'', #" & Format(_fromDate, DateFormat) & "#," & _
                   "    ''Hasta'', #" & Format(_toDate, DateFormat) & "#," & _
                   "    ''Total S/User'', [Sum([Precio_Total])]," & _
                   "    ''Total C/User'', [Sum((SELECT Sum(ELLETEC_LINEAS.Precio_Total) FROM ELLETEC_LINEAS WHERE ELLETEC_LINEAS.ID_CUENTA=ELLETEC_CUENTA.ORDEN_CUENTA AND ((ELLETEC_LINEAS.Confirmado)=Yes)) + (SELECT Sum(ELLETEC_LINEAS_PRESUPUESTO.Precio_Linea) FROM ELLETEC_LINEAS_PRESUPUESTO, ELLETEC_CUENTA WHERE ELLETEC_CUENTA.ORDEN_CUENTA=ELLETEC_LINEAS_PRESUPUESTO.ID_CUENTA AND ((ELLETEC_LINEAS_PRESUPUESTO.Borrada)=Yes)))]" & _
                   " FROM ELLETEC_CUENTA, ELLETEC_EMPRESA, ELLETEC_LINEAS" & _
                   " WHERE ELLETEC_CUENTA.ORDEN_CUENTA=ELLETEC_LINEAS.ID_CUENTA AND ELLETEC_CUENTA.EMPRESA_Alamcen_ELLETEC=ELLETEC_EMPRESA.ID_Empresa" & _
                   " GROUP BY ELLETEC_EMPRESA.EMPRESA_Razon_Social, ELLETEC_CUENTA.ORDEN_CUENTA, ELLETEC_CUENTA.CLIENTE_CUENTA" & _
                   " ORDER BY ELLETEC_CUENTA.ORDEN_CUENTA;"
        ' The second pass runs the same query text, and its rows are appended to dt after the
        ' first pass's rows.
        rr = QueryConnection.ConsultaBD_DataTableReader(consulta)


        While rr.Read()
            dr = dt.NewRow()
            dr("idEmpresa") = rr("Taller Asociado ")
            dr("nomEmpresa") = rr("EMPRESA_Razon_Social")
            dr("Orden") = rr("Orden")
            dr("Cliente") = rr("Cliente")
            dr("Desde") = Format(rr("Desde"), "dd/MM/yyyy")
            dr("Hasta") = rr("Hasta")
            dr("Total_S_User") = rr("Total S/User")
            dr("Total_C_User") = rr("Total C/User")
            dt.Rows.Add(dr)
        End While
        ' Inserts every row added above through InsertCommand, since all of them are in the Added
        ' state.
        da5.Update(dt)
        ' Single quotes are doubled so the user name and the espacio text stay inside their SQL
        ' string literals.
        WriteConnection.GrabacionBD("INSERT INTO TablaFiltrosTemporal (Filtro,[Valor_Filtro],[Valor_Filtro2]) VALUES ('" & Replace(_clientName, "'", "''") & "','" & Replace(espacio, "'", "''") & "','')")
        WriteConnection.GrabacionBD("INSERT INTO TablaFiltrosTemporal (Filtro,[Valor_Filtro],[Valor_Filtro2]) VALUES ('Desde','" & _fromDate.ToShortDateString() & "','" & _toDate.ToShortDateString() & "')")
    End Sub

    ''' <summary>
    ''' Same thread-and-wait flow as CrearListadoArreglos, but for clients whose billing in the
    ''' range reaches facturacion.
    ''' </summary>
    Public Sub CrearListadoClientesXImporte(desde As Date, hasta As Date, facturacion As Double)
        _reportWorker = New Listados_Estadisticas(_dataConnection, _reportsConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _programType, _migration)
        _reportWorker._fromDate = desde
        _reportWorker._toDate = hasta
        ' Sets the threshold on the worker instance, because BuildClientsByAmountReport reads it
        ' from its own fields.
        _reportWorker.FacturacionSuperior = facturacion
        _workerThread = New Thread(AddressOf _reportWorker.BuildClientsByAmountReport)
        _workerThread.Start()
        Dim miEspera As New frmEspera(_dataConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _migration)
        miEspera.Show()
        Dim hayEspera As Boolean = True
        Do
            hayEspera = _workerThread.IsAlive()
            Application.DoEvents()
            If hayEspera = False Then
                miEspera.StopAndClose()
            End If
        Loop Until hayEspera = False
        ' Opens the clients report after the worker has filled TablaTemporal and
        ' TablaFiltrosTemporal.
        ShowReportWindow("ListadoClientesFacturacionSuperior.rpt")
    End Sub

    ''' <summary>
    ''' Fills TablaTemporal with one row per company, client and long order number whose line total
    ''' in the range is at least FacturacionSuperior.
    ''' </summary>
    Friend Sub BuildClientsByAmountReport()
        WriteConnection.GrabacionBD("DELETE * FROM [TablaTemporal]")
        Dim dt As New DataTable
        Dim da5 As New OleDbDataAdapter("SELECT * FROM [TablaTemporal]", _reportsConnection)
        Dim dbcb As New OleDbCommandBuilder(da5)
        da5.InsertCommand = dbcb.GetInsertCommand(True)
        da5.Fill(dt)
        Dim costeProducto1, costeProducto2, costeProducto3 As Double
        Dim idCampana As Long
        Dim costeActual1, costeActual2 As Double
        costeProducto1 = 18
        costeProducto2 = 26
        costeProducto3 = 34
        idCampana = 1
        costeActual1 = 18
        costeActual2 = 26

        Dim consulta As String
        ' Joins clients, companies, orders, lines and material lines, and keeps only lines dated
        ' within the inclusive range whose client grouping is Carroceria or Taller. The HAVING
        ' threshold is written with a decimal point, as SQL takes it: 1500.5 stays "1500.5".
        Dim subconsulta As String = "SELECT ELLETEC_Empresa.Empresa_Razon_Social, ELLETEC_CUENTA.Cliente_Cuenta, ELLETEC_CLIENTE.Nombre_Cliente, ELLETEC_CUENTA.Orden_Larga_Cuenta, Sum(ELLETEC_LINEAS.Precio_Total) AS Total" & _
                                    " FROM ELLETEC_CLIENTE INNER JOIN ((ELLETEC_Empresa INNER JOIN ELLETEC_CUENTA ON ELLETEC_Empresa.ID_Empresa = ELLETEC_CUENTA.empresa_alamcen_elletec) INNER JOIN (ELLETEC_LINEAS INNER JOIN ELLETEC_LINEAS_MATERIALES ON (ELLETEC_LINEAS.ID_Linea = ELLETEC_LINEAS_MATERIALES.ID_Linea) AND (ELLETEC_LINEAS.ID_CUENTA = ELLETEC_LINEAS_MATERIALES.ID_CUENTA)) ON ELLETEC_CUENTA.Orden_Cuenta = ELLETEC_LINEAS.ID_CUENTA) ON (ELLETEC_CLIENTE.Empresa_Trabajo_Cliente = ELLETEC_Empresa.Almacen_Defecto_Empresa) AND (ELLETEC_CLIENTE.Cliente_Cliente = ELLETEC_CUENTA.Cliente_Cuenta)" & _
                                    " Where ((ELLETEC_LINEAS.Fecha >= #" & Format(_fromDate, DateFormat) & "#) And (ELLETEC_LINEAS.Fecha <= #" & Format(_toDate, DateFormat) & "#)) AND ((ELLETEC_CLIENTE.Agrupacion_Cliente='Carroceria') Or (ELLETEC_CLIENTE.Agrupacion_Cliente='Taller'))" & _
                                    " GROUP BY ELLETEC_Empresa.Empresa_Razon_Social, ELLETEC_CUENTA.Cliente_Cuenta, ELLETEC_CLIENTE.Nombre_Cliente, ELLETEC_CUENTA.Orden_Larga_Cuenta" & _
                                    " HAVING Sum(ELLETEC_LINEAS.Precio_Total) >= " & FacturacionSuperior.ToString(Globalization.CultureInfo.InvariantCulture)
        ' The outer query wraps the grouped subquery only to sort it, by company name and then by
        ' client code.
        consulta = "SELECT * FROM (" & subconsulta & ") ORDER BY Empresa_Razon_Social, Cliente_Cuenta"
        Dim rr As DataTableReader = QueryConnection.ConsultaBD_DataTableReader(consulta)
        Dim drT As DataRow
        While rr.Read()
            drT = dt.NewRow()
            ' A null company name is stored as an empty string.
            drT("Empresa") = IIf(IsDBNull(rr("Empresa_Razon_Social")), "", rr("Empresa_Razon_Social"))
            ' Client code and name are joined, for example 123 and "Lopez" become "123 - Lopez".
            drT("tienda") = rr("Cliente_Cuenta") & " - " & rr("Nombre_Cliente")
            drT("orden") = rr("Orden_Larga_Cuenta")
            drT("importe") = rr("Total")
            dt.Rows.Add(drT)
        End While
        rr.Close()

        ' Inserts the added rows into TablaTemporal through InsertCommand.
        da5.Update(dt)
        WriteConnection.GrabacionBD("INSERT INTO TablaFiltrosTemporal (Filtro,[Valor_Filtro],[Valor_Filtro2]) VALUES ('" & Replace(_clientName, "'", "''") & "','" & Replace(espacio, "'", "''") & "','')")
        ' With no WHERE clause, this sets Valor_Filtro2 on every row of TablaFiltrosTemporal that
        ' exists at this point, including the user row inserted just before.
        WriteConnection.GrabacionBD("UPDATE TablaFiltrosTemporal SET [Valor_Filtro2]=" & FacturacionSuperior.ToString(Globalization.CultureInfo.InvariantCulture))
        ' Inserted after the UPDATE, so this date row does not receive the amount.
        WriteConnection.GrabacionBD("INSERT INTO TablaFiltrosTemporal (Filtro,[Valor_Filtro],[Valor_Filtro2]) VALUES ('Desde','" & _fromDate.ToShortDateString() & "','" & _toDate.ToShortDateString() & "')")

    End Sub


End Class
