' Stand-in for Listados_Caja_Ventas_Tpv, the maker's cash-register listings that the jobs run first
' for sales past the file date. No caller shows what they write, so this plain stand-in never
' goes on: continuar stays False and nothing is written.
Imports System.Data.OleDb

Namespace Global.Listados_Caja_Ventas_Tpv

    Public Class Listados_Estadisticas
        Public continuar As Boolean = False

        Public Sub New(ByVal conexion As OleDbConnection, ByVal conexionInformes As OleDbConnection, ByVal idioma As String,
                       ByVal tipoPrograma As String, ByVal migracion As Boolean, ByVal desde As Date, ByVal hasta As Date,
                       ByVal listadoCompleto As Boolean, ByVal tiendaSel As String, ByVal tipo As Integer)
        End Sub

        Public Sub CrearListadoBeneficios()
        End Sub

        Public Sub CrearListadoDescuentosRealizados()
        End Sub

        Public Sub CrearListadoGastos()
        End Sub

        Public Sub CrearListadoOcupacionXHoras()
        End Sub

        Public Sub CrearListadoRankingFacturacion()
        End Sub
    End Class

    Public Class Listados_Stock
        Public continuar As Boolean = False

        Public Sub New(ByVal conexion As OleDbConnection, ByVal conexionInformes As OleDbConnection, ByVal idioma As String,
                       ByVal tipoPrograma As String, ByVal migracion As Boolean, ByVal desde As Date, ByVal hasta As Date,
                       ByVal tipoMov As String)
        End Sub

        Public Sub CrearListadoStock()
        End Sub
    End Class

End Namespace
