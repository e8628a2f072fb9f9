' Builds statistics reports for a chosen store on a background thread while the caller's thread
' shows a waiting form. Each public method passes this instance's connections, window settings and
' caption to a new Listados_Estadisticas and sets the store and date fields on it. It then starts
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

        _reportWorker = New Listados_Estadisticas(_secondaryConnection, _accessConnection, WindowLocation, _formSize, _colorizer, _resizer, _reportTitle, Caption, IsSilent)

        ' These fields are assigned before Thread.Start, so the started method already sees the
        ' store and date when it runs.
        _reportWorker._storeSelection = tiendaSel
        _reportWorker._fromDate = desde

        _workerThread = New Thread(AddressOf _reportWorker.CrearListadoClientesPerdidos_Thr)
        _workerThread.Start()

        Dim Frm_espera As New frmEspera(_secondaryConnection, WindowLocation, _formSize, _colorizer, _resizer, _reportTitle, IsSilent)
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

    Public Sub CrearListadoRankingFacturacion(ByVal desde As Date, ByVal hasta As Date, ByVal List_Completo As Boolean, ByVal tiendaSel As String, ByVal XVisitas As Boolean)

        _reportWorker = New Listados_Estadisticas(_secondaryConnection, _accessConnection, WindowLocation, _formSize, _colorizer, _resizer, _reportTitle, Caption, IsSilent)

        _reportWorker._storeSelection = tiendaSel
        _reportWorker._fromDate = desde
        ' The ranking also needs an end date, whereas the lost-customers report sets only
        ' _fromDate and leaves _toDate at its default.
        _reportWorker._toDate = hasta


        _workerThread = New Thread(AddressOf _reportWorker.RebuildStatisticsTable)
        _workerThread.Start()

        Dim Frm_espera As New frmEspera(_secondaryConnection, WindowLocation, _formSize, _colorizer, _resizer, _reportTitle, IsSilent)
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

            If DatabaseQueries.IsSpecialCode(Caption) = True Then
                ShowReportWindow("Listado generado satisfactoriamente.")
            Else
                ShowReportWindow("Listado generado satisfactoriamente.")
            End If

        Else
            If DatabaseQueries.IsSpecialCode(Caption) = True Then
                ShowReportWindow("Listado generado satisfactoriamente.")
            Else
                ShowReportWindow("Listado generado satisfactoriamente.")
            End If

        End If
    End Sub
End Class
