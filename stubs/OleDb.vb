' Stand-in for System.Data.OleDb: Mono has no OLE DB, so these classes keep the names and members
' that the library calls and hand each command on to SQLite through Mono.Data.Sqlite, on the file
' that the connection string's Data Source names (its Provider part is left out). On the way in a
' command gets what the OLE DB engine does and SQLite does not: #date# literals, TOP n and
' CONVERT(NVARCHAR(n),x). A result with two columns of one name names the plain ones table.column.
Imports System.Data.Common
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Friend ReadOnly Sqlite As New SqliteConnection()
        Private _cadena As String

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString As String
            Get
                Return _cadena
            End Get
            Set(ByVal value As String)
                _cadena = value
                Dim constructor As New DbConnectionStringBuilder With {.ConnectionString = value}
                ' The Provider part is dropped before the string goes to SQLite; the real
                ' OleDbConnection rejects a connection string that has no Provider, as the ones in
                ' Program and Settings have.
                constructor.Remove("Provider")
                Sqlite.ConnectionString = constructor.ConnectionString
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return Sqlite.State
            End Get
        End Property

        Public Sub Open()
            Sqlite.Open()
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Friend ReadOnly Sqlite As SqliteCommand

        Public Sub New(ByVal commandText As String, ByVal connection As OleDbConnection)
            Sqlite = New SqliteCommand(Jet.Traducir(commandText), connection.Sqlite)
        End Sub

        Friend Sub New(ByVal comando As SqliteCommand)
            Sqlite = comando
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Return Sqlite.ExecuteNonQuery()
        End Function
    End Class

    Public Class OleDbDataAdapter
        Friend ReadOnly Sqlite As SqliteDataAdapter
        Private ReadOnly _conexion As OleDbConnection
        Private _insercion As OleDbCommand

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            _conexion = selectConnection
            Sqlite = New SqliteDataAdapter(Jet.Traducir(selectCommandText), selectConnection.Sqlite)
        End Sub

        Public Property InsertCommand As OleDbCommand
            Get
                Return _insercion
            End Get
            Set(ByVal value As OleDbCommand)
                _insercion = value
                Sqlite.InsertCommand = value.Sqlite
            End Set
        End Property

        ' Loads the rows as they come, with the column names that the OLE DB engine gives them.
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Dim abierta As Boolean = _conexion.State <> ConnectionState.Open
            If abierta Then _conexion.Open()
            Try
                Using lector As SqliteDataReader = Sqlite.SelectCommand.ExecuteReader()
                    Dim esquema As DataTable = lector.GetSchemaTable()
                    Dim nombres(lector.FieldCount - 1) As String
                    For i As Integer = 0 To lector.FieldCount - 1
                        nombres(i) = lector.GetName(i)
                    Next
                    For i As Integer = 0 To lector.FieldCount - 1
                        Dim tabla As Object = esquema.Rows(i)("BaseTableName")
                        Dim repetido As Boolean = nombres.Count(Function(n) String.Equals(n, nombres(i), StringComparison.OrdinalIgnoreCase)) > 1
                        If repetido AndAlso Not IsDBNull(tabla) AndAlso nombres(i) = esquema.Rows(i)("BaseColumnName").ToString() Then
                            nombres(i) = tabla & "." & nombres(i)
                        End If
                        If Not dataTable.Columns.Contains(nombres(i)) Then
                            dataTable.Columns.Add(nombres(i), If(lector.GetDataTypeName(i) = "", GetType(Object), lector.GetFieldType(i)))
                        End If
                    Next
                    Dim filas As Integer = 0
                    ' Every row read is added as a new row; the real Fill, when the table has a
                    ' primary key, updates the existing row with a matching key, where this loop
                    ' adds a duplicate and the table throws.
                    While lector.Read()
                        Dim fila As DataRow = dataTable.NewRow()
                        For i As Integer = 0 To lector.FieldCount - 1
                            fila(nombres(i)) = lector.GetValue(i)
                        Next
                        dataTable.Rows.Add(fila)
                        fila.AcceptChanges()
                        filas += 1
                    End While
                    Return filas
                End Using
            Finally
                If abierta Then _conexion.Close()
            End Try
        End Function

        Public Function Update(ByVal dataTable As DataTable) As Integer
            Return Sqlite.Update(dataTable)
        End Function
    End Class

    Public Class OleDbCommandBuilder
        Private ReadOnly _constructor As SqliteCommandBuilder

        Public Sub New(ByVal adapter As OleDbDataAdapter)
            _constructor = New SqliteCommandBuilder(adapter.Sqlite)
        End Sub

        Public Function GetInsertCommand(ByVal useColumnsForParameterNames As Boolean) As OleDbCommand
            Return New OleDbCommand(_constructor.GetInsertCommand(useColumnsForParameterNames))
        End Function
    End Class

    ' What the OLE DB engine takes and SQLite does not, turned into SQLite's form.
    Friend Module Jet
        Private ReadOnly Fechas As New Regex("#([0-9/:. -]+)#")
        Private ReadOnly Top As New Regex("^\s*SELECT\s+TOP\s+(\d+)\s+", RegexOptions.IgnoreCase)
        Private ReadOnly Convert As New Regex("CONVERT\(\s*N?VARCHAR\(\d+\)\s*,\s*([^()]+?)\)", RegexOptions.IgnoreCase)

        Friend Function Traducir(ByVal sql As String) As String
            sql = Fechas.Replace(sql, Function(m) "'" & Fecha(m.Groups(1).Value).ToString("yyyy-MM-dd HH:mm:ss") & "'")
            sql = Convert.Replace(sql, "CAST($1 AS TEXT)")
            sql = Regex.Replace(sql, "^\s*DELETE\s+\*\s+FROM", "DELETE FROM", RegexOptions.IgnoreCase)
            Dim limite As Match = Top.Match(sql)
            If limite.Success Then sql = "SELECT " & sql.Substring(limite.Length) & " LIMIT " & limite.Groups(1).Value
            Return sql
        End Function

        ' A date literal is read month first; when that is no date, day first, as the engine does.
        Private Function Fecha(ByVal texto As String) As Date
            Dim resultado As Date
            For Each formato In {"M/d/yyyy", "d/M/yyyy", "yyyy-M-d"}
                For Each hora In {"", " H:m", " H:m:s"}
                    If Date.TryParseExact(texto.Trim(), formato & hora, CultureInfo.InvariantCulture, DateTimeStyles.None, resultado) Then Return resultado
                Next
            Next
            Throw New FormatException("'" & texto & "' is not a date literal.")
        End Function
    End Module

End Namespace
