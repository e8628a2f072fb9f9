' Builds a "discounts applied" chart report for a date range and shop, running the work on a
' background thread while a wait window is shown. The constructor reads three name columns from
' Parametros and flags Jet or MSPersist connections. For the Stocks program on other providers, it
' also reads the latest discount-card end date. CrearListadoDescuentosRealizados copies its
' arguments into a fresh instance of this class, runs that instance's ListadoDescuentosRealizados on a new
' thread and pumps messages until the thread ends. It then calls ShowReportWindow, which shows a
' modal wait form and afterwards either the chart viewer or a centred no-data window.
Option Compare Text

Imports Utilidades

Partial Public Class Listados_Estadisticas

    Private _clientName As String = ""
    Private _shopName As String = ""
    Private _warehouseName As String = ""
    Public espacio As String = ""

    Private _reportsConnection As OleDb.OleDbConnection
    Private QueryConnection As Utilidades.ConexionBD
    Private WriteConnection As Utilidades.ConexionBD
    Private _programType As String
    Private _migration As Boolean
    Private _dataConnection As OleDb.OleDbConnection

    Private WindowLocation As Point
    Private _formSize As Size
    Private _colorizer As Colorear
    Private _resizer As Redimensionar
    Private _language As String

    Private _supplierId As Long = 0
    Private _sectionId As Long = 0
    Private _authorId As Long = 0
    Private EmployeeCode As Long = 0
    Private EmployeeName As String = ""
    Private _employeeText As String = ""
    Private _brandId As Long = 0
    Private WorkshopId As Long = 0
    ''' <summary>
    ''' Separate instance that the background thread works on, so the date range, shop and list flag
    ''' are kept apart from this instance's fields.
    ''' </summary>
    Dim _reportWorker As Listados_Estadisticas
    Dim _workerThread As Threading.Thread
    Dim _storeSelection As String
    Dim _fromDate As Date
    Dim _toDate As Date
    Dim FullList As Boolean
    Dim DateFormat As String = ""
    Dim _isAccessProvider As Boolean = False
    Dim LimitDate As Date
    Dim ApplyCashFilter As Boolean = False

    Public impuestoincluido As Boolean = False

    Public FacturacionSuperior As Double = 0

    Public Sub New(ByVal _conexion As OleDb.OleDbConnection,
                   ByVal _conexionInformes As OleDb.OleDbConnection,
                   ByVal _posicionEspera As Point,
                   ByVal _tamañoEspera As Size,
                   ByVal _colorEspera As Utilidades.Colorear,
                   ByVal _tamEspera As Utilidades.Redimensionar,
                   ByVal _idiomaTrad As String,
                   ByVal _tipo_programa As String,
                   ByVal _migracion As Boolean)
        QueryConnection = New Utilidades.ConexionBD(_conexion)
        WriteConnection = New Utilidades.ConexionBD(_conexionInformes)
        _reportsConnection = _conexionInformes
        _programType = _tipo_programa
        _migration = _migracion
        _dataConnection = _conexion

        WindowLocation = _posicionEspera
        _formSize = _tamañoEspera
        _colorizer = _colorEspera
        _resizer = _tamEspera
        _language = _idiomaTrad

        ' Only the first row of Parametros is used, and DBNull columns become empty strings.
        Dim rs As DataTableReader = QueryConnection.ConsultaBD_DataTableReader("SELECT NombreCliente,NombreTienda,NombreAlmacen,tipoFactura FROM Parametros")
        If rs.Read Then
            Me._clientName = IIf(IsDBNull(rs!NombreCliente), "", rs!NombreCliente)
            Me._shopName = IIf(IsDBNull(rs!nombreTienda), "", rs!nombreTienda)
            Me._warehouseName = IIf(IsDBNull(rs!NombreAlmacen), "", rs!NombreAlmacen)
            Me.impuestoincluido = IIf(IsDBNull(rs!tipoFactura), False, rs!tipoFactura)
        End If
        ' For example, a warehouse name "Central" and a shop name "Norte" give "Central
        ' Perteneciente a Norte".
        Me.espacio = _warehouseName & " Perteneciente a " & _shopName

        ' String.Contains is case-sensitive regardless of Option Compare Text, so the connection
        ' string is lowercased before the provider names are matched.
        If LCase(QueryConnection._conexion.ConnectionString).Contains("jet oledb") Or
            LCase(QueryConnection._conexion.ConnectionString).Contains("mspersist adapter provider") Then
            Me._isAccessProvider = True
            Me.DateFormat = "MM/dd/yyyy"
        End If

        ' Under Option Compare Text the _programType test ignores case, and a connection matched only
        ' by the MSPersist test still enters this branch.
        If _programType = "Stocks" AndAlso LCase(QueryConnection._conexion.ConnectionString).Contains("jet oledb") = False Then
            rs = QueryConnection.ConsultaBD_DataTableReader("SELECT TOP 1 FechaFin FROM Tarjetas_Descuentos ORDER BY FechaFin DESC")
            If rs.Read Then
                If IsDBNull(rs.Item("FechaFin")) Then
                Else
                    If rs.Item("FechaFin").ToString.Length > 0 Then
                        ' ParseExact throws FormatException unless the value's text is exactly
                        ' year-month-day with hyphens under the invariant culture, and the cash
                        ' filter is turned on only after a successful parse.
                        Me.LimitDate = Date.ParseExact(rs.Item("FechaFin"), "yyyy-MM-dd", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                        Me.ApplyCashFilter = True
                    End If
                End If
            End If
            rs.Close()
        End If

    End Sub

    Private Sub ShowReportWindow(ByVal Informe As String)
        Dim Espera As frmEspera
        Espera = New frmEspera(_dataConnection, WindowLocation, _formSize, _colorizer, _resizer, _language)
        ' ShowDialog blocks until the wait form closes, so the row check below runs only
        ' afterwards.
        Espera.ShowDialog()

        If App.Queries.DatabaseQueries.HasPositiveValue(WriteConnection) Then
            'sólo mostramos el informe cuando exista alguna fila en la tabla temporal
            Dim mostrargrafico As New frmGrafico
            ' Informe must name a report resource embedded in the assembly, because the viewer
            ' loads it by that name.
            mostrargrafico.ReportViewer1.LocalReport.ReportEmbeddedResource = Informe
            mostrargrafico.Show()

        Else
            Dim mostrargrafico As New frmNoHayDatos
            ' Centres the notice over the saved window area: a height of 600 and a notice height
            ' of 200 give Top = Y + (300 - 100) = Y + 200. The division yields a Double, which is
            ' rounded when assigned.
            mostrargrafico.Top = WindowLocation.Y + (_formSize.Height / 2 - mostrargrafico.Height / 2)
            mostrargrafico.Left = WindowLocation.X + (_formSize.Width / 2 - mostrargrafico.Width / 2)
            mostrargrafico.BackColor = Me._colorizer.ObtenercolorHijo
            mostrargrafico.Show()
        End If
    End Sub

    Public Sub CrearListadoDescuentosRealizados(ByVal desde As Date, ByVal hasta As Date, ByVal List_Completo As Boolean, ByVal tiendaSel As String)
        ' Building the worker through the constructor runs the Parametros and provider queries
        ' again for that instance.
        _reportWorker = New Listados_Estadisticas(_dataConnection, _reportsConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _programType, _migration)
        ' The worker's fields are set before Start, so they are already in place when the thread
        ' begins.
        _reportWorker._storeSelection = tiendaSel
        _reportWorker._fromDate = desde
        _reportWorker._toDate = hasta
        _reportWorker.FullList = List_Completo
        _workerThread = New Threading.Thread(AddressOf _reportWorker.ListadoDescuentosRealizados)
        _workerThread.Start()
        Dim EsperaEstado As New frmEspera(_dataConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _migration)
        EsperaEstado.Show()
        Dim Seguir As Boolean = True
        ' DoEvents keeps the UI and the wait form responsive while IsAlive is polled. Once the
        ' thread has ended, the wait form is stopped and closed and the loop exits.
        Do
            Seguir = _workerThread.IsAlive()
            Application.DoEvents()
            If Seguir = False Then
                EsperaEstado.StopAndClose()
            End If
        Loop Until Seguir = False
        ' This is reached only after the worker thread has ended, so the row check in
        ' ShowReportWindow sees the state left by the worker.
        ShowReportWindow("ListadoDescuentosRealizados")
    End Sub

End Class
