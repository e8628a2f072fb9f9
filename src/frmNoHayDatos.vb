' Closes the notice on whichever comes first: losing focus or the first timer tick.
Imports System.Windows.Forms


Public Class frmNoHayDatos

    Sub New()

        ' Llamada necesaria para el Diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    Private Sub frmNoHayDatos_LostFocus(sender As System.Object, e As System.EventArgs) Handles Me.LostFocus
        Me.Close()
    End Sub

    ''' <summary>
    ''' tmrCierra starts enabled in InitializeComponent with a 3000 ms interval.
    ''' </summary>
    Private Sub tmrCierra_Tick(sender As System.Object, e As System.EventArgs) Handles tmrCierra.Tick
        Me.Close()
    End Sub
End Class
