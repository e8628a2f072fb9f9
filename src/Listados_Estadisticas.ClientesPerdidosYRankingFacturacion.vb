' Builds statistics reports for a chosen store on a background thread while the caller's thread
' shows a waiting form. Each public method passes this instance's connections, window settings and
' program type to a new Listados_Estadisticas and sets the store and date fields on it. It then starts
' one of that copy's methods on a new thread and polls until the thread ends. Finally it closes
' frmEspera and calls ShowReportWindow.
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Threading
Imports System.Windows.Forms
Imports App.Queries
Imports Utilidades
Partial Public Class Listados_Estadisticas


    Public Sub CrearListadoClientesPerdidos(ByVal desde As Date, ByVal tiendaSel As String)

        _reportWorker = New Listados_Estadisticas(_dataConnection, _reportsConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _programType, _migration)

        ' These fields are assigned before Thread.Start, so the started method already sees the
        ' store and date when it runs.
        _reportWorker._storeSelection = tiendaSel
        _reportWorker._fromDate = desde

        _workerThread = New Thread(AddressOf _reportWorker.CrearListadoClientesPerdidos_Thr)
        _workerThread.Start()

        Dim Frm_espera As New frmEspera(_dataConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _migration)
        Frm_espera.Show()
        Dim hilo_vivo As Boolean = True
        ' The loop ends only once IsAlive reads false. Application.DoEvents lets the waiting form
        ' keep processing messages while this thread polls. StopAndClose runs in that same final
        ' pass, so the form is closed before the result message appears.
        Do
            hilo_vivo = _workerThread.IsAlive
            Application.DoEvents()
            If hilo_vivo = False Then
                Frm_espera.StopAndClose()
            End If
        Loop While hilo_vivo

        ShowReportWindow("Listado generado satisfactoriamente.")

    End Sub

    ' Lists in informes the customers whose last sale is before _fromDate, of the selected store
    ' when there is one.
    Private Sub CrearListadoClientesPerdidos_Thr()
        WriteConnection.GrabacionBD("delete from informes")
        Dim tabla As New DataTable
        Dim adaptador As New OleDbDataAdapter("SELECT * FROM informes", _reportsConnection)
        Dim generador As New OleDbCommandBuilder(adaptador)
        adaptador.InsertCommand = generador.GetInsertCommand(True)
        adaptador.Fill(tabla)
        Dim lector As DataTableReader = QueryConnection.ConsultaBD_DataTableReader("SELECT clientes.idCliente, clientes.nombre, clientes.tienda, MAX(ventas.fecha) AS ultima FROM clientes INNER JOIN ventas ON ventas.idCliente=clientes.idCliente GROUP BY clientes.idCliente, clientes.nombre, clientes.tienda")
        While lector.Read
            If CDate(lector("ultima")) < _fromDate And (_storeSelection = "" Or lector("tienda").ToString = _storeSelection) Then
                Dim fila As DataRow = tabla.NewRow
                fila("codigo") = lector("idCliente")
                fila("nombre") = lector("nombre")
                fila("fecha") = lector("ultima")
                tabla.Rows.Add(fila)
            End If
        End While
        lector.Close()
        adaptador.Update(tabla)
    End Sub

    Public Sub CrearListadoRankingFacturacion(ByVal desde As Date, ByVal hasta As Date, ByVal List_Completo As Boolean, ByVal tiendaSel As String, ByVal XVisitas As Boolean)

        _reportWorker = New Listados_Estadisticas(_dataConnection, _reportsConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _programType, _migration)

        _reportWorker._storeSelection = tiendaSel
        _reportWorker._fromDate = desde
        ' The ranking also needs an end date, whereas the lost-customers report sets only
        ' _fromDate and leaves _toDate at its default.
        _reportWorker._toDate = hasta
        _reportWorker.FullList = List_Completo


        _workerThread = New Thread(AddressOf _reportWorker.ListadoRankingFacturacion)
        _workerThread.Start()

        Dim Frm_espera As New frmEspera(_dataConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _migration)
        Frm_espera.Show()
        Dim hilo_vivo As Boolean = True
        Do
            hilo_vivo = _workerThread.IsAlive
            Application.DoEvents()
            If hilo_vivo = False Then
                Frm_espera.StopAndClose()
            End If
        Loop While hilo_vivo
        If XVisitas = True Then

            If DatabaseQueries.IsSpecialCode(_programType) = True Then
                ShowReportWindow("Listado generado satisfactoriamente.")
            Else
                ShowReportWindow("Listado generado satisfactoriamente.")
            End If

        Else
            If DatabaseQueries.IsSpecialCode(_programType) = True Then
                ShowReportWindow("Listado generado satisfactoriamente.")
            Else
                ShowReportWindow("Listado generado satisfactoriamente.")
            End If

        End If
    End Sub
End Class
