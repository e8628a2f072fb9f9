' Builds the profit-by-service report by handing the chosen store and date range to a second
' instance of this class and running its ListadoBeneficiosServicios on a new thread. The calling thread
' shows a wait window and polls the thread until it ends, then opens the report window.
Imports System.Data.OleDb
Imports Utilidades
Imports System.Threading

Partial Public Class Listados_Estadisticas



    Public Sub CrearListadoBeneficiosServicios(desde As Date, hasta As Date, tiendaSel As String)
        'Instanciamos el objeto
        _reportWorker = New Listados_Estadisticas(_dataConnection, _reportsConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _programType, _migration)
        'Asignamos al nuevo objeto el nombre de la tienda escogida en la pantalla de elección
        _reportWorker._storeSelection = tiendaSel
        ' The store and dates are assigned before Start, so ListadoBeneficiosServicios already has them
        ' when it runs.
        _reportWorker._fromDate = desde
        _reportWorker._toDate = hasta

        'Iniciamos thread, de manera que lanza la función que prepara los datos del listado
        _workerThread = New Thread(AddressOf _reportWorker.ListadoBeneficiosServicios)
        _workerThread.Start()

        'Mostramos pantalla de espera mientras se cargan los datos
        Dim frm As frmEspera
        frm = New frmEspera(_dataConnection, WindowLocation, _formSize, _colorizer, _resizer, _language, _migration)
        frm.Show()
        ' Application.DoEvents keeps the UI responsive while this loop blocks the calling thread.
        Dim me2Stop As Boolean = False
        Do
            me2Stop = _workerThread.IsAlive
            Application.DoEvents()

            ' The wait window closes in the same pass that ends the loop.
            If me2Stop = False Then frm.StopAndClose()
        Loop While me2Stop

        ' This runs only after the worker thread has finished, and it is called on this instance,
        ' not on _reportWorker.
        ShowReportWindow("")

    End Sub

End Class
