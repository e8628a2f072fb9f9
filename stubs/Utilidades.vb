' Stand-in for Utilidades, the maker's helper library that the calling program hands in. Only the
' members this library calls: ConexionBD runs the SQL it is given on the connection it was given,
' Colorear and Redimensionar colour and size the wait window, and Idiomas stands in for the
' translation of a form, whose texts live in the maker's tables and are not translated here.
Imports System.Data.OleDb

Namespace Global.Utilidades

    Public Class ConexionBD
        Public _conexion As OleDbConnection

        Public Sub New(ByVal conexion As OleDbConnection)
            _conexion = conexion
        End Sub

        Public Function ConsultaBD_DataTable(ByVal sql As String) As DataTable
            Dim tabla As New DataTable
            SyncLock _conexion
                Dim adaptador As New OleDbDataAdapter(sql, _conexion)
                adaptador.Fill(tabla)
            End SyncLock
            Return tabla
        End Function

        Public Function ConsultaBD_DataTableReader(ByVal sql As String) As DataTableReader
            Return ConsultaBD_DataTable(sql).CreateDataReader()
        End Function

        Public Function GrabacionBD(ByVal sql As String) As Integer
            SyncLock _conexion
                Dim abierta As Boolean = _conexion.State = ConnectionState.Open
                If Not abierta Then _conexion.Open()
                Try
                    Return New OleDbCommand(sql, _conexion).ExecuteNonQuery()
                Finally
                    If Not abierta Then _conexion.Close()
                End Try
            End SyncLock
        End Function

        ' Writes one line of the cash-book listing; the caller passes the texts and flags of the line.
        Public Sub Update_BD_Local(ByVal concepto As String, ByVal texto As String, ByVal texto2 As String, ByVal entrada As Boolean,
                                   ByVal importe As String, ByVal salida As Boolean, ByVal texto3 As String, ByVal texto4 As String,
                                   ByVal texto5 As String, ByVal orden As Long)
            Throw New NotSupportedException("Update_BD_Local writes to the maker's cash-book tables, which this stand-in does not hold.")
        End Sub
    End Class

    Public Class Colorear
        Private ReadOnly _fondo As Color
        Private ReadOnly _barras As Color
        Private ReadOnly _hijo As Color

        Public Sub New(ByVal fondo As Color, ByVal barras As Color, ByVal hijo As Color)
            _fondo = fondo
            _barras = barras
            _hijo = hijo
        End Sub

        Public Sub ColorearFormulario(ByVal formulario As Form)
            formulario.BackColor = _fondo
        End Sub

        Public Function ObtenerColor_Barras() As Color
            Return _barras
        End Function

        Public Function ObtenercolorHijo() As Color
            Return _hijo
        End Function
    End Class

    Public Class Redimensionar
        ' Scales the form and its controls from the designed size to the one asked for.
        Public Sub CambiarTamaño(ByVal formulario As Form, ByVal ancho As Integer, ByVal alto As Integer,
                                 ByVal nuevoAncho As Integer, ByVal nuevoAlto As Integer, ByVal margen As Integer)
            formulario.Scale(New SizeF(CSng(nuevoAncho / ancho), CSng(nuevoAlto / alto)))
        End Sub
    End Class

    Public Class Idiomas
        Public Sub TraducirFormulario(ByVal conexion As Object, ByVal formulario As Form)
        End Sub
    End Class

End Namespace
