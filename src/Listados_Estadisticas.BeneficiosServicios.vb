' Builds the surplus stock report by gathering stock movements for a date range into a table
' shaped by an insert query, then saving those rows and writing the report header lines. The
' movements come from three sources, read one after another: current movements, archived movements
' and returns to suppliers. When a site is selected, each source query is narrowed to it. After
' all rows are collected, one adapter update inserts them, and only then are the header, the
' optional site condition and the date-range text written.
Imports System.Data.OleDb

Partial Public Class Listados_Estadisticas
    ' Columns of the report table and of the MOV_ tables that the queries below read.
    Private Const REFERENCIA As String = "REFERENCIA"
    Private Const DESCRIPCION As String = "DESCRIPCION"
    Private Const LINEA_OBRA As String = "LINEA_OBRA"
    Private Const ESTADO As String = "ESTADO"
    Private Const IMPORTE1 As String = "IMPORTE1"
    Private Const IMPORTE2 As String = "IMPORTE2"
    Private Const FECHA_ENTRADA As String = "FECHA_ENTRADA"
    Private Const FECHA_SALIDA As String = "FECHA_SALIDA"
    Private Const MOV_NUM_ALBARAN As String = "NUM_ALBARAN"
    Private Const MOV_CONCEPTO As String = "CONCEPTO"
    Private Const MOV_OBRA As String = "OBRA"
    Private Const MOV_ART As String = "ART"
    Private Const MOV_CANT As String = "CANT"
    Private Const MOV_VALOR As String = "VALOR"
    Private Const MOV_VALOR_C As String = "VALOR_C"
    Private Const MOV_FECHA As String = "FECHA"
    Private Const ESPACIO_ESPACIO As String = "  "
    ' Texts of the report's SQL that the code keeps hidden: a job that reaches one stops there.
    Private ReadOnly Property INSERT_NO_RESERVAS As String
        Get
            Return My.Resources.Oculto("INSERT_NO_RESERVAS")
        End Get
    End Property
    Private ReadOnly Property INSERT_RESER_CAB As String
        Get
            Return My.Resources.Oculto("INSERT_RESER_CAB")
        End Get
    End Property
    Private ReadOnly Property CONDICION_OBRA As String
        Get
            Return My.Resources.Oculto("CONDICION_OBRA")
        End Get
    End Property
    Private ReadOnly Property INFORME_STOCK_EXCEDENTE_CRUZADA As String
        Get
            Return My.Resources.Oculto("INFORME_STOCK_EXCEDENTE_CRUZADA")
        End Get
    End Property

    Private Sub ListadoBeneficiosServicios()
        WriteConnection.GrabacionBD("")
        Dim rs_cruzada As DataTableReader
        Dim dataTable As New DataTable
        ' The command builder derives its insert command from this adapter's select query, so the
        ' insert must be generated before Update runs. Fill also gives the in-memory table the
        ' columns the new rows need.
        Dim adapter As New OleDbDataAdapter(INSERT_NO_RESERVAS, _reportsConnection)
        Dim builder As New OleDbCommandBuilder(adapter)
        adapter.InsertCommand = builder.GetInsertCommand(True)
        adapter.Fill(dataTable)
        Dim Cad_Cons_MOV_STOCK As String = ""
        ' Single quotes are doubled so the site value can sit inside SQL string literals; for
        ' example, O'NEIL becomes O''NEIL.
        Dim obraSql As String = Replace(_storeSelection, "'", "''")
        ' Access date literals go between # signs, and both ends of the range are inclusive. A
        ' movement counts when ENT_SAL is true or null and ART_OLD is null.
        Cad_Cons_MOV_STOCK = "SELECT MOV_STOCK.* FROM MOV_STOCK WHERE (MOV_STOCK.ENT_SAL=TRUE OR MOV_STOCK.ENT_SAL IS NULL) AND (MOV_STOCK.FECHA>=#" & Format(_fromDate, DateFormat) & "# AND MOV_STOCK.FECHA<=#" & Format(_toDate, DateFormat) & "#) AND MOV_STOCK.ART_OLD IS NULL"
        If _storeSelection <> "" Then
            Cad_Cons_MOV_STOCK = Cad_Cons_MOV_STOCK & " AND MOV_STOCK.OBRA='" & obraSql & "" & obraSql & "" & obraSql & "" & obraSql & "'"
        End If
        rs_cruzada = QueryConnection.ConsultaBD_DataTableReader(Cad_Cons_MOV_STOCK)
        ' Each row added with NewRow/Rows.Add is in the Added state, which is what makes
        ' adapter.Update insert it later.
        While rs_cruzada.Read
            Dim newRowRC As DataRow = dataTable.NewRow()
            newRowRC(REFERENCIA) = rs_cruzada(MOV_NUM_ALBARAN)
            newRowRC(DESCRIPCION) = rs_cruzada(MOV_CONCEPTO)
            newRowRC(LINEA_OBRA) = rs_cruzada(MOV_OBRA)
            newRowRC(ESTADO) = rs_cruzada(MOV_ART)
            newRowRC(IMPORTE1) = rs_cruzada(MOV_CANT)
            ' The amount is MOV_VALOR when it is present, otherwise MOV_VALOR_C, otherwise 0. For
            ' example, null and 12.5 give 12.5, and two nulls give 0.
            If IsDBNull(rs_cruzada(MOV_VALOR)) = False Then
                newRowRC(IMPORTE2) = IIf(IsDBNull(rs_cruzada(MOV_VALOR)), 0, rs_cruzada(MOV_VALOR))
            Else
                newRowRC(IMPORTE2) = IIf(IsDBNull(rs_cruzada(MOV_VALOR_C)), 0, rs_cruzada(MOV_VALOR_C))
            End If
            newRowRC("") = rs_cruzada("")
            ' The single movement date fills both the entry and the exit columns.
            newRowRC(FECHA_ENTRADA) = rs_cruzada(MOV_FECHA)
            newRowRC(FECHA_SALIDA) = rs_cruzada(MOV_FECHA)
            dataTable.Rows.Add(newRowRC)
        End While
        rs_cruzada.Close()
        ' The archived table is mapped the same way, so archived movements in the range are listed
        ' with the current ones.
        Cad_Cons_MOV_STOCK = "SELECT MOV_STOCK_OLD.* FROM MOV_STOCK_OLD WHERE (MOV_STOCK_OLD.ENT_SAL=TRUE OR MOV_STOCK_OLD.ENT_SAL IS NULL) AND (MOV_STOCK_OLD.FECHA>=#" & Format(_fromDate, DateFormat) & "# AND MOV_STOCK_OLD.FECHA<=#" & Format(_toDate, DateFormat) & "#) AND MOV_STOCK_OLD.ART_OLD IS NULL"
        If _storeSelection <> "" Then
            Cad_Cons_MOV_STOCK = Cad_Cons_MOV_STOCK & " AND MOV_STOCK_OLD.OBRA='" & obraSql & "" & obraSql & "" & obraSql & "" & obraSql & "'"
        End If
        rs_cruzada = QueryConnection.ConsultaBD_DataTableReader(Cad_Cons_MOV_STOCK)
        While rs_cruzada.Read
            Dim newRowR As DataRow = dataTable.NewRow()
            newRowR(REFERENCIA) = rs_cruzada(MOV_NUM_ALBARAN)
            newRowR(DESCRIPCION) = rs_cruzada(MOV_CONCEPTO)
            newRowR(LINEA_OBRA) = rs_cruzada(MOV_OBRA)
            newRowR(ESTADO) = rs_cruzada(MOV_ART)
            newRowR(IMPORTE1) = rs_cruzada(MOV_CANT)
            If IsDBNull(rs_cruzada(MOV_VALOR)) = False Then
                newRowR(IMPORTE2) = IIf(IsDBNull(rs_cruzada(MOV_VALOR)), 0, rs_cruzada(MOV_VALOR))
            Else
                newRowR(IMPORTE2) = IIf(IsDBNull(rs_cruzada(MOV_VALOR_C)), 0, rs_cruzada(MOV_VALOR_C))
            End If
            newRowR("") = rs_cruzada("")
            newRowR(FECHA_ENTRADA) = rs_cruzada(MOV_FECHA)
            newRowR(FECHA_SALIDA) = rs_cruzada(MOV_FECHA)
            dataTable.Rows.Add(newRowR)
        End While
        rs_cruzada.Close()
        ' Unlike the two queries above, this one requires ENT_SAL to be strictly true, so rows
        ' where it is null are excluded.
        Cad_Cons_MOV_STOCK = "SELECT MOV_DEV_OBRA_PROVEEDOR.* FROM MOV_DEV_OBRA_PROVEEDOR WHERE MOV_DEV_OBRA_PROVEEDOR.ENT_SAL=TRUE AND (MOV_DEV_OBRA_PROVEEDOR.FECHA>=#" & Format(_fromDate, DateFormat) & "# AND MOV_DEV_OBRA_PROVEEDOR.FECHA<=#" & Format(_toDate, DateFormat) & "#) AND MOV_DEV_OBRA_PROVEEDOR.ART_OLD IS NULL"
        If _storeSelection <> "" Then
            Cad_Cons_MOV_STOCK = Cad_Cons_MOV_STOCK & " AND MOV_DEV_OBRA_PROVEEDOR.OBRA='" & obraSql & "" & obraSql & "" & obraSql & "" & obraSql & "'"
        End If
        rs_cruzada = QueryConnection.ConsultaBD_DataTableReader(Cad_Cons_MOV_STOCK)
        While rs_cruzada.Read
            Dim newRowRD As DataRow = dataTable.NewRow()
            ' A null type becomes an empty string. An empty type keeps the quantity as read, and
            ' any other type negates it. For example, a quantity of 5 becomes -5, while the amount
            ' keeps its sign.
            Dim tipo As String = CStr(IIf(IsDBNull(rs_cruzada("")), "", rs_cruzada("")))
            newRowRD(REFERENCIA) = rs_cruzada(MOV_NUM_ALBARAN)
            newRowRD(DESCRIPCION) = rs_cruzada(MOV_CONCEPTO)
            newRowRD(LINEA_OBRA) = rs_cruzada(MOV_OBRA)
            newRowRD(ESTADO) = rs_cruzada(MOV_ART)
            If tipo = "" Then
                newRowRD(IMPORTE1) = rs_cruzada(MOV_CANT)
                If IsDBNull(rs_cruzada(MOV_VALOR)) = False Then
                    newRowRD(IMPORTE2) = IIf(IsDBNull(rs_cruzada(MOV_VALOR)), 0, rs_cruzada(MOV_VALOR))
                Else
                    newRowRD(IMPORTE2) = IIf(IsDBNull(rs_cruzada(MOV_VALOR_C)), 0, rs_cruzada(MOV_VALOR_C))
                End If
                newRowRD("") = rs_cruzada("")
            Else
                newRowRD(IMPORTE1) = -rs_cruzada(MOV_CANT)
                If IsDBNull(rs_cruzada(MOV_VALOR)) = False Then
                    newRowRD(IMPORTE2) = IIf(IsDBNull(rs_cruzada(MOV_VALOR)), 0, rs_cruzada(MOV_VALOR))
                Else
                    newRowRD(IMPORTE2) = IIf(IsDBNull(rs_cruzada(MOV_VALOR_C)), 0, rs_cruzada(MOV_VALOR_C))
                End If
                newRowRD("") = -rs_cruzada("")
            End If
            newRowRD(FECHA_ENTRADA) = rs_cruzada(MOV_FECHA)
            newRowRD(FECHA_SALIDA) = rs_cruzada(MOV_FECHA)
            dataTable.Rows.Add(newRowRD)
        End While
        rs_cruzada.Close()
        ' All collected rows are inserted here in one pass. If this throws, none of the header
        ' writes below run.
        adapter.Update(dataTable)
        ' The user name gets its quotes doubled before it is embedded in the header statement.
        WriteConnection.GrabacionBD(INSERT_RESER_CAB & Replace(_clientName, "'", "''") & "" & espacio & ";")
        ' The site condition is written only when a site is selected.
        If _storeSelection <> "" Then
            WriteConnection.GrabacionBD(CONDICION_OBRA & obraSql & "'" & ")")
        End If
        ' The dates are written in the current culture's short date format.
        WriteConnection.GrabacionBD(INFORME_STOCK_EXCEDENTE_CRUZADA & _fromDate.ToShortDateString & ESPACIO_ESPACIO & _toDate.ToShortDateString & "';")
    End Sub

End Class
