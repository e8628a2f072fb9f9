' Reads single values and short joined lists from the database, each function taking a ConexionBD
' whose ConsultaBD_DataTableReader runs the query text it is handed and returns a DataTableReader.
' Query texts are built by concatenating resource strings with the ids and caller strings passed
' in, and the functions share no state beyond the connection object given to them. Single-value
' functions read only the first row and keep a default (empty text, 0, False or a resource date)
' when no row comes back. List functions loop over every row and join the rows with resource
' separators before cutting one character off an end. Date queries choose their date format by
' checking the connection string first.
Imports Listados_Estadisticas_Stock_Agenda_Bonos
Imports Utilidades

Namespace Global.App.Queries
Module DatabaseQueries
    ''' <summary>
    ''' Maps kind to a column name, builds the query around that name and id, and returns that
    ''' column from the first row, or empty text when there is no row. Several kinds share one
    ''' column name, so adding a kind means adding a Case that picks one of the existing or new
    ''' names.
    ''' </summary>
    Friend Function GetTextField(DbQuery As ConexionBD, id As Long, kind As String) As String
        Dim result As String = ""
        Dim fieldName As String = ""

        ' A kind that matches no Case leaves fieldName as empty text, and the query is still built
        ' and sent with it.
        Select Case kind
            Case My.Resources.c10551fe3d30b06476acd08d90ed93e72
                fieldName = My.Resources.c646b73bf60536c7d19ed02cb3039c7b1
            Case My.Resources.cb8ae0acbb2efdcb0b9c11bb65c4c6c01
                fieldName = My.Resources.c646b73bf60536c7d19ed02cb3039c7b1
            Case My.Resources.c32bce73177cad3f45d8c308fab319175, My.Resources.cb7bcfe0fba52e22960ac002e47ae2d5a, My.Resources.cd704c9071a42df46483409ec72d9a1f1
                fieldName = My.Resources.cb3d918ad9f2420d3dcb44eb6f1e71e3f
            Case My.Resources.c16569ac595276343207bf8f7292d41bb
                fieldName = My.Resources.c6b2de867c88962af84e90f1fa103b044
            Case My.Resources.c41f7e92dd9ebee974fccae17d40e4c57
                fieldName = My.Resources.cb3d918ad9f2420d3dcb44eb6f1e71e3f
            Case My.Resources.cfe2087bf4c80b491c3d953633bb5d7b6
                fieldName = My.Resources.c649e6286ab9dd67fde1f1c6bb32e967a
            Case My.Resources.cd1dee77f2b3c2d2f58cf14e9b57dabd8
                fieldName = My.Resources.cb267060fa8108560fd0c40d0e2d94bfe
            Case My.Resources.c68d1e81e04c0325b6c666322c2bfc4b4
                fieldName = My.Resources.cdf87deff34a0cd0379e3ce8e1f40d594
            Case My.Resources.c8da7d1dffcea4a24162469b4812a81ff
                fieldName = My.Resources.c6c567bb7d2015b485d383f519e8fbd53
            Case My.Resources.c332d2a164943931ffdc32a169394dd97
                fieldName = My.Resources.ced88c31d41cbafcd5251435dd8e2ad18
            Case My.Resources.cc5ca32ef68bd9ed9b5ef3f1d45201a25
                fieldName = My.Resources.c7d7eadb29d0b9e41985892323b881fd9
            Case My.Resources.c0fe3456a6eb3c8ccd01849c25db55bc2, My.Resources.c599f607515a7bfce1175db10ab7a3fd3
                fieldName = My.Resources.cf8a46c55ef48b1e0f9c660462d78bea0
            Case My.Resources.c240a7c21f13ab66c4ea87f2c963b4c90
                fieldName = My.Resources.c1deeb5bb23ceb97f8035e915bec052ce
            Case My.Resources.c0d81bcac0137833266a990c5f50c9a4b
                fieldName = My.Resources.cccdc1eb238e82bbf41d7a48dc456772c
            Case My.Resources.c87b1aa2c022e9140f1eeaea2a8b94ca6
                fieldName = My.Resources.c03229d597b1c7170107af7eb78b00ffd
            Case My.Resources.c3f7fad990819eb357ae4c8800aeeb3e3
                fieldName = My.Resources.ccdd3d154998938fe6d6b9a159aeb537f
            Case My.Resources.cf0caf25c3ab03aaadf9422ae63fc1d63
                fieldName = My.Resources.c3e78cb54713d6f31b804c7e86d339217
            Case My.Resources.c0b80d3a027c41809cf4a0abc25f0f63b
                fieldName = My.Resources.cf50b6ab683219a566aa53e83db8f31a4
        End Select

        ' Seven pieces are joined in order: two resource parts, the chosen column name, more
        ' resource parts, then id, which becomes its decimal text when stored in the String array
        ' (42 becomes "42").
        Dim arrStr(6) As String
        arrStr(0) = My.Resources.ce488d136b2981a7b5315439d1599570d
        arrStr(1) = My.Resources.c56e3e5c623777f6f26ad5b2fa7c5152c
        arrStr(2) = fieldName
        arrStr(3) = My.Resources.c56e3e5c623777f6f26ad5b2fa7c5152c
        arrStr(4) = My.Resources.cfc0a677e6e062f5cde133f68e4bd0589
        arrStr(5) = My.Resources.c56e3e5c623777f6f26ad5b2fa7c5152c
        arrStr(6) = id
        Dim sql As String = String.Concat(arrStr)
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        ' Only the first row is used; any further rows are ignored.
        If reader.Read Then result = reader.Item(My.Resources.c88eb46a053bbb5c1bd673cf6b3c2da19)
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        Return result
    End Function
    ''' <summary>
    ''' Without a filter this sends the same query as GetTotal and reads the same column. Any filter
    ''' other than the one resource value replaces the whole query with a second form that places id
    ''' and then filter inside it.
    ''' </summary>
    Friend Function GetAmount(DbQuery As ConexionBD, id As Long, filter As String) As Double
        Dim result As Double = 0
        Dim sql As String = My.Resources.cfc904ed035b58cd33ace4d244e578898 & id
        ' The comparison is against a resource text, not against empty text, so an empty filter
        ' still takes the filtered branch.
        If filter <> My.Resources.c13b36fafd64c013ce50e7e9403d1607a Then
            Dim arrStr(4) As String
            arrStr(0) = My.Resources.c4fa51d84354c79d7d2dd11735e8acf5d
            arrStr(1) = id
            arrStr(2) = My.Resources.ca02cb7b5af2d8403874311ab514d5a44
            arrStr(3) = filter
            arrStr(4) = My.Resources.c56e3e5c623777f6f26ad5b2fa7c5152c
            sql = String.Concat(arrStr)
        End If
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        If reader.Read Then result = reader.Item(My.Resources.cffe60a5aac192e42cebb1a006ccf5a1c)
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        Return result
    End Function
    ''' <summary>
    ''' Returns the first row's column as text and maps a database null to empty text. IIf evaluates
    ''' both branches, so the column is read twice whichever branch is taken.
    ''' </summary>
    Friend Function GetStringValue(DbQuery As ConexionBD, id As Long) As String
        Dim result As String = ""
        Dim sql As String = My.Resources.cf6aaf970d3f502eef4c12640f46c40e2 & id
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        If reader.Read Then
            result = IIf(IsDBNull(reader.Item(My.Resources.c88eb46a053bbb5c1bd673cf6b3c2da19)), "", reader.Item(My.Resources.c88eb46a053bbb5c1bd673cf6b3c2da19))
        End If
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        Return result
    End Function
    ''' <summary>
    ''' Same query and column as the unfiltered path of GetAmount, and 0 when no row comes back.
    ''' </summary>
    Friend Function GetTotal(DbQuery As ConexionBD, id As Long) As Double
        Dim result As Double = 0
        Dim sql As String = My.Resources.cfc904ed035b58cd33ace4d244e578898 & id
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        If reader.Read Then result = reader.Item(My.Resources.cffe60a5aac192e42cebb1a006ccf5a1c)
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        Return result
    End Function
    ''' <summary>
    ''' The first row's column is converted to Integer when it is assigned; with no row the result
    ''' stays 0.
    ''' </summary>
    Friend Function GetIntegerValue(DbQuery As ConexionBD, id As Long) As Integer
        Dim result As Integer = 0
        Dim sql As String = My.Resources.c8e7c1fe685fbfd7e4668298e9e80030a & id
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        If reader.Read Then result = reader.Item(My.Resources.c5e5f088f4cba23f0ba93ee820f0021c2)
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        Return result
    End Function
    ''' <summary>
    ''' The first row's column is converted to Boolean when it is assigned; with no row the result
    ''' stays False.
    ''' </summary>
    Friend Function GetFlag(DbQuery As ConexionBD, id As Long) As Boolean
        Dim result As Boolean = False
        Dim sql As String = My.Resources.c40aff61222b8b99ef38fa9dcf95275fe & id
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        If reader.Read Then result = reader.Item(My.Resources.c037381627447ab63a5e8bafd2e81514a)
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        Return result
    End Function
    ''' <summary>
    ''' Builds one string from every matching row: the first column, a separator, at most the first
    ''' seven characters of the second column (null read as empty), then a trailing resource text. A
    ''' second column of "ABCDEFGHIJ" contributes "ABCDEFG"; a shorter value is kept whole.
    ''' </summary>
    Friend Function JoinNames(DbQuery As ConexionBD, id As Long, secondId As Long, kind As String) As String
        Dim result As String = ""
        Dim arrStr(6) As String
        arrStr(0) = My.Resources.c597a0bb480dfb3d193fdd6afb9017e92
        arrStr(1) = id
        arrStr(2) = My.Resources.c37be7818ab8d1c96d826766d76e462dc
        arrStr(3) = secondId
        arrStr(4) = My.Resources.c2e5a2afd5138c7589888e8cef8e8d7b0
        arrStr(5) = kind
        arrStr(6) = My.Resources.c9ad235dce7c543c3ff96c6a7343b3df5
        Dim sql As String = String.Concat(arrStr)
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        Do While reader.Read
            result = result & reader.Item(My.Resources.c88eb46a053bbb5c1bd673cf6b3c2da19) & My.Resources.cbb643948cbc9c117fe972e91fbccd0f5 & Left(IIf(IsDBNull(reader.Item(My.Resources.c38b7a6266e0a4f858d972c1bf1f4b022)), "", reader.Item(My.Resources.c38b7a6266e0a4f858d972c1bf1f4b022)), 7) & My.Resources.c67a7b1f99aeabee8cccec5c1f3faefd4
        Loop
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        ' Removes only the final character of the joined string, and an empty result (no rows) is
        ' left untouched, which avoids a negative Substring length.
        If result.Length > 0 Then result = result.Substring(0, result.Length - 1)
        Return result
    End Function
    ''' <summary>
    ''' Collects one column per row into the return value and a second column into detail, each
    ''' value preceded by the same resource text. detail is reset first, so the caller never sees
    ''' its previous content.
    ''' </summary>
    Friend Function JoinValues(DbQuery As ConexionBD, id As Long, secondId As Long, kind As String, ByRef detail As String) As String
        detail = ""
        Dim result As String = ""
        Dim arrStr(6) As String
        arrStr(0) = My.Resources.c0e76bb7e2c085bc3bdc9dafc4047ecb1
        arrStr(1) = id
        arrStr(2) = My.Resources.c37be7818ab8d1c96d826766d76e462dc
        arrStr(3) = secondId
        arrStr(4) = My.Resources.c2e5a2afd5138c7589888e8cef8e8d7b0
        arrStr(5) = kind
        arrStr(6) = My.Resources.c6a3236d7aac663715d4d3a0d7dbfcfda
        Dim sql As String = String.Concat(arrStr)
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        Do While reader.Read
            result = result & My.Resources.c67a7b1f99aeabee8cccec5c1f3faefd4 & reader.Item(My.Resources.c2ce857533772ca3e20d4e7c278838fac)
            detail = detail & My.Resources.c67a7b1f99aeabee8cccec5c1f3faefd4 & reader.Item(My.Resources.c8249badb43a23fd386af4691608fa0d9)
        Loop
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        ' Mid(s, 2) drops exactly the first character. When the joined result is 7 characters or
        ' fewer, the return value becomes a fixed resource text while detail keeps what the loop
        ' built, leading character included.
        If result.Length > 7 Then
            result = Mid(result, 2)
            detail = Mid(detail, 2)
        Else
            result = My.Resources.c13b36fafd64c013ce50e7e9403d1607a
        End If
        Return result 'Y también devolvemos el detalle
    End Function
    ''' <summary>
    ''' Returns True whenever a row exists, even if its value is null, in which case amount is set
    ''' to 0. With no row amount is not touched, so the caller's earlier value remains.
    ''' </summary>
    Friend Function TryGetAmount(DbQuery As ConexionBD, id As Long, ByRef amount As Double) As Boolean
        Dim result As Boolean = False
        Dim sql As String = My.Resources.cc3cf97a8fdad18e33122ce701cf1989d & id
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        If reader.Read Then
            result = True
            amount = IIf(IsDBNull(reader.Item(My.Resources.ca93fd532030f69e950dec0fabd87ad15)), 0, reader.Item(My.Resources.ca93fd532030f69e950dec0fabd87ad15))
        End If
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        Return result
    End Function
    ''' <summary>
    ''' secondId goes into the query text before firstId; a database null or a missing row gives 0.
    ''' </summary>
    Friend Function GetBalance(DbQuery As ConexionBD, firstId As Long, secondId As Long) As Double
        Dim result As Double = 0
        Dim sql As String = My.Resources.c8b4c9faee892b3b1dda28051df45d558 & secondId & My.Resources.c1bbb20e7ff6fe0e5077872ac95d0ee39 & firstId
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        If reader.Read Then result = IIf(IsDBNull(reader.Item(My.Resources.c3569c7025d742657ae5f82824b789d2a)), 0, reader.Item(My.Resources.c3569c7025d742657ae5f82824b789d2a))
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        Return result
    End Function
    ''' <summary>
    ''' The filter clause is added only for non-empty filter text. Each row's value gets a resource
    ''' text in front of it, and Mid(result, 2) cuts the first character; on an empty result Mid
    ''' returns empty text instead of failing.
    ''' </summary>
    Friend Function GetNamesByFilter(DbQuery As ConexionBD, id As Long, filter As String) As String
        Dim result As String = ""
        Dim sql As String = My.Resources.c5bbb325ece0442272353d343b5413f52 & id
        If filter <> "" Then sql = sql & My.Resources.c79bf4e7da396cfefacf17ac27832a57b & filter & My.Resources.c56e3e5c623777f6f26ad5b2fa7c5152c
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        Do While reader.Read
            result = result & My.Resources.c66468be5cea48ee8f9dec65d2dcf5478 & reader.Item(My.Resources.c57b7740796eb4edeb03756a13c9650cd)
        Loop
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        result = Mid(result, 2)
        Return result
    End Function
    ''' <summary>
    ''' Returns the first row's column, with a database null or a missing row giving 0.
    ''' </summary>
    Friend Function GetQuantity(DbQuery As ConexionBD, id As Long) As Double
        Dim result As Double = 0
        Dim sql As String = My.Resources.cae103139373997b20b937a52c58b5c3d & id
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        If reader.Read Then result = IIf(IsDBNull(reader.Item(My.Resources.c2a0936c354fe9b3d00d1408f2e060af7)), 0, reader.Item(My.Resources.c2a0936c354fe9b3d00d1408f2e060af7))
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        Return result
    End Function
    ''' <summary>
    ''' The default date is a resource text converted to Date on assignment, so that text must parse
    ''' under the current culture or the function throws before any query runs. A null column falls
    ''' back to the same converted text.
    ''' </summary>
    Public Function GetDate(DbQuery As ConexionBD, id As Long) As Date
        Dim result As Date = My.Resources.c8ed38cdaef0fc8f3817f3fdc69e55abf
        Dim sql As String = My.Resources.cfc0779e80a64ec7475b187c253549ea2 & id
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        If reader.Read Then result = IIf(IsDBNull(reader.Item(My.Resources.ca1b13828807a69d1e9071efc73206354)), My.Resources.c8ed38cdaef0fc8f3817f3fdc69e55abf, reader.Item(My.Resources.ca1b13828807a69d1e9071efc73206354))
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        Return result
    End Function
    ''' <summary>
    ''' True when the query returns at least one row for id, the formatted date and otherId's
    ''' resource clause; no column is read.
    ''' </summary>
    Friend Function HasRecordForDate(DbQuery As ConexionBD, id As Long, dateValue As Date, otherId As Long) As Boolean
        Dim result As Boolean = False
        Dim dateFormat As String = My.Resources.cc173fd10139e0e80a6291ff3ec0135cd
        ' The connection string is lowercased and checked for either of two resource texts, and a
        ' match switches to the second date format. Or evaluates both Contains calls.
        If LCase(DbQuery._conexion.ConnectionString).Contains(My.Resources.ce9cb70ec99a471128c4cb71bd8145b99) Or LCase(DbQuery._conexion.ConnectionString).Contains(My.Resources.c40188096115b1ebce95c083bbb56360a) Then dateFormat = My.Resources.c08a46c1fae197a0e9bd88e3e69b668e2
        Dim sql As String = My.Resources.cdfda1dc431411442fe4eac56375cd8d3 & id & My.Resources.cda99693c720679d23a8908f60685c0e0 & Format(dateValue, dateFormat) & My.Resources.c12af459c0c12620c4eda78e6a5bb0c5d
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        If reader.Read Then
            result = True
        End If
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        Return result
    End Function
    ''' <summary>
    ''' True exactly when code equals one of four resource texts. Each comparison is already
    ''' Boolean, so the "= True" parts do not change the outcome.
    ''' </summary>
    Public Function IsSpecialCode(ByVal code As String) As Boolean
        If code <> My.Resources.c372c2b9b3df4f92c27bb8a9e7a6ee19d = True And code <> My.Resources.cd68248f02da2d0412ea8d8c88ef819e4 = True And code <> My.Resources.c19968d557250aacbd4138a05f3c7aee3 = True And code <> My.Resources.c648af983eef8cbca2a883b094973a3d7 = True Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Runs a fixed query with no parameters and reports True only when the first row's column is
    ''' greater than 0; zero, a negative value or no row gives False.
    ''' </summary>
    Friend Function HasPositiveValue(connection As ConexionBD) As Boolean
        Dim result As Boolean = False
        Dim reader As Data.DataTableReader = connection.ConsultaBD_DataTableReader(My.Resources.c64fdf6c01357da43f1d0ea83f58e1d2e) 'PARA TRABAJAR CON LA BD
        If reader.Read Then
            If reader.Item(My.Resources.cd7b165f0bde6c73bd2353ce7e58e6866) > 0 Then result = True
        End If
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        Return result
    End Function

    ''' <summary>
    ''' amount is reset to 0 before the query, so a missing row gives 0 and empty text. With a row,
    ''' the result is two columns joined by a resource separator, and amount takes a third column.
    ''' </summary>
    Friend Function GetNameAndAmount(DbQuery As ConexionBD, id As Long, code As String, ByRef amount As Double) As String
        amount = 0
        Dim result As String = ""
        Dim arrStr(4) As String
        arrStr(0) = My.Resources.c743dc6db12ce19003b081afeb9bd7f5e
        arrStr(1) = id
        arrStr(2) = My.Resources.c2d8d9437d0102d00867e2b5b66476c3d
        arrStr(3) = code
        arrStr(4) = My.Resources.c56e3e5c623777f6f26ad5b2fa7c5152c
        Dim sql As String = String.Concat(arrStr)
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        If reader.Read Then
            result = reader.Item(My.Resources.c43c4ebc3c2180d67f9e03267cab3262d) & My.Resources.c66468be5cea48ee8f9dec65d2dcf5478 & reader.Item(My.Resources.c88eb46a053bbb5c1bd673cf6b3c2da19)
            amount = reader.Item(My.Resources.cffe60a5aac192e42cebb1a006ccf5a1c)
        End If
        reader.Close()
        Return result
    End Function
    ''' <summary>
    ''' Sums over the date range from fromDate to toDate, formatting both dates with the format
    ''' chosen from the connection string, as in HasRecordForDate.
    ''' </summary>
    Public Function GetTotalBetweenDates(DbQuery As ConexionBD, fromDate As Date, toDate As Date, codeValue As String, filter As String) As Double
        Dim result As Double = 0
        Dim dateFormat As String = My.Resources.cc173fd10139e0e80a6291ff3ec0135cd
        If LCase(DbQuery._conexion.ConnectionString).Contains(My.Resources.ce9cb70ec99a471128c4cb71bd8145b99) Or LCase(DbQuery._conexion.ConnectionString).Contains(My.Resources.c40188096115b1ebce95c083bbb56360a) Then dateFormat = My.Resources.c08a46c1fae197a0e9bd88e3e69b668e2
        ' CDbl(codeValue) throws for empty or non-numeric text. A value of "0" or less adds no
        ' code clause, while "12" adds the clause with 12 inside it; IIf builds both branches
        ' either way.
        Dim sql As String = My.Resources.c058978117e6417292edc3116ad02882 & Format(fromDate, dateFormat) & My.Resources.cae610a9f12c70d6e06bbc21aa6b4dbb6 & Format(toDate, dateFormat) & My.Resources.c12af459c0c12620c4eda78e6a5bb0c5d & IIf((CDbl(codeValue) > 0), My.Resources.ce2a88eb172dfed898c8170497cc97a74 & codeValue & My.Resources.c56e3e5c623777f6f26ad5b2fa7c5152c, "")
        ' The filter clause is appended only for non-empty filter text and closes with its own
        ' resource text.
        If filter <> "" Then sql = sql & My.Resources.c90ac7ea194b18404c32a73534b74d98d & filter & My.Resources.c8c03b703d815dbc64d7305f5c3ecf483
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        If reader.Read Then result = IIf(IsDBNull(reader.Item(My.Resources.c8bc4032ca8755c498c929fcd9ae97e34)), 0, reader.Item(My.Resources.c8bc4032ca8755c498c929fcd9ae97e34))
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        Return result
    End Function
    ''' <summary>
    ''' Same shape as GetTotalBetweenDates but with its own query start, code clause and filter
    ''' clause. result starts at 0, so adding the single first-row value gives that value, and a
    ''' null counts as 0.
    ''' </summary>
    Public Function GetAccumulatedBetweenDates(DbQuery As ConexionBD, fromDate As Date, toDate As Date, codeValue As String, filter As String) As Double
        Dim result As Double = 0
        Dim dateFormat As String = My.Resources.cc173fd10139e0e80a6291ff3ec0135cd
        If LCase(DbQuery._conexion.ConnectionString).Contains(My.Resources.ce9cb70ec99a471128c4cb71bd8145b99) Or LCase(DbQuery._conexion.ConnectionString).Contains(My.Resources.c40188096115b1ebce95c083bbb56360a) Then dateFormat = My.Resources.c08a46c1fae197a0e9bd88e3e69b668e2
        Dim sql As String = My.Resources.c9f8ad2f6e4adf7d49d0381aab4183063 & Format(fromDate, dateFormat) & My.Resources.cae610a9f12c70d6e06bbc21aa6b4dbb6 & Format(toDate, dateFormat) & My.Resources.c12af459c0c12620c4eda78e6a5bb0c5d & IIf((CDbl(codeValue) > 0), My.Resources.ceb1598ce393c9dd8ecf6aa7ba9503c84 & codeValue & My.Resources.c56e3e5c623777f6f26ad5b2fa7c5152c, "")
        If filter <> "" Then sql = sql & My.Resources.c99ffc4bebad230fc891af0dd4f40b67b & filter & My.Resources.c8c03b703d815dbc64d7305f5c3ecf483
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        If reader.Read Then result = result + IIf(IsDBNull(reader.Item(My.Resources.c8bc4032ca8755c498c929fcd9ae97e34)), 0, reader.Item(My.Resources.c8bc4032ca8755c498c929fcd9ae97e34))
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        Return result
    End Function
    ''' <summary>
    ''' id sits between two resource texts in the query, and the first row's column is returned as
    ''' text, or empty text when there is no row.
    ''' </summary>
    Friend Function GetDescription(DbQuery As ConexionBD, id As Long) As String
        Dim result As String = ""
        Dim sql As String = My.Resources.c826a6181996d4f363e61f12e8e984ea0 & id & My.Resources.c9995d67943e0bd92100bc2bf332ecc95
        Dim reader As Data.DataTableReader = DbQuery.ConsultaBD_DataTableReader(sql) 'PARA TRABAJAR CON LA BD
        If reader.Read Then result = reader.Item(My.Resources.cd8fbc6c03ce2a79e90c2b342df3567b7)
        reader.Close() 'Siempre que utilices el datareader lo tienes que cerrar...
        Return result
    End Function
End Module
End Namespace
