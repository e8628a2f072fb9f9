' Shows a borderless waiting window at a caller-given position and size, whose progress bar steps
' on each timer tick and then restarts from zero or closes when full. Each constructor stores the
' helpers before lanzarPrincipal, which uses them, and translates only afterwards, once the
' controls exist.
Public Class frmEspera
	Private colores As Utilidades.Colorear
	Private redimension As Utilidades.Redimensionar
	Private idioma As String
	Private cerrarAlFinal As Boolean

	Public Sub New(ByVal con As OleDb.OleDbConnection, ByVal posicion As System.Drawing.Point, ByVal tamaño As Size, ByVal _col As Utilidades.Colorear, ByVal _tam As Utilidades.Redimensionar, ByVal _idioma As String)

		colores = _col
		redimension = _tam
		' Shown with ShowDialog and nothing to call StopAndClose, a window built this way closes
		' itself once its bar is full.
		cerrarAlFinal = True
		idioma = _idioma

		Call lanzarPrincipal(tamaño, posicion)
		traducir(con)
	End Sub

	Public Sub New(ByVal con As OleDb.OleDbConnection, ByVal posicion As System.Drawing.Point, ByVal tamaño As Size, ByVal _col As Utilidades.Colorear, ByVal _tam As Utilidades.Redimensionar, ByVal _idioma As String, ByVal _fin As Boolean)

		colores = _col
		redimension = _tam

		idioma = _idioma
		cerrarAlFinal = _fin

		Call lanzarPrincipal(tamaño, posicion)
		traducir(con)
	End Sub

	Private Sub traducir(ByVal con As Object)
		' The designer texts are Spanish, so es-ES needs no translation.
		If idioma <> "es-ES" Then
			Dim grupoIdiomas As New Utilidades.Idiomas
			grupoIdiomas.TraducirFormulario(con, Me)
		End If
	End Sub

	Public Sub lanzarPrincipal(ByVal tamaño As Size, ByVal posicion As System.Drawing.Point)
		InitializeComponent()

		colores.ColorearFormulario(Me)
		redimension.CambiarTamaño(Me, Me.Width, Me.Height, tamaño.Width, tamaño.Height, 0)

		Me.Top = posicion.Y
		Me.Left = posicion.X

		Panel1.BackColor = colores.ObtenerColor_Barras

	End Sub

	Private Sub tmrEspera_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrEspera.Tick
		' With the default maximum of 100 and a 50 ms interval, a full bar takes about five
		' seconds.
		If (progreso.Value = progreso.Maximum) Then
			If (cerrarAlFinal = True) Then
				tmrEspera.Enabled = False
				Me.Close()
			Else
				progreso.Value = 0
			End If
		Else
			progreso.Value += 1
		End If
	End Sub


	Friend Sub StopAndClose()
		' The timer is stopped first so that no tick runs on the closing form.
		tmrEspera.Enabled = False
		Me.Close()
	End Sub
End Class
