' Sustituto de SQL Server (que aqui no se puede tener), su motor: cada sentencia va a SQLite (Mono.Data.Sqlite), un archivo por
' base de datos en la carpeta de datos. Aqui estan las sentencias que SQLite no tiene (CREATE/DROP DATABASE,
' ALTER TABLE ADD / ALTER COLUMN / DROP CONSTRAINT, procedimientos almacenados, sp_attach_db / sp_detach_db,
' DBCC CHECKIDENT, TRUNCATE) y el tipo de cada columna del resultado, sacado del tipo declarado.

Friend Class claColumna
    Public Nombre As String
    Public Tipo As String       ' char, varchar, int, dec, flt, datetime, bin
    Public Largo As Integer     ' caracteres (char/varchar, -1 = max), bytes (int, flt)
    Public Precision As Byte = 38
    Public Escala As Byte
End Class

Friend Class claResultado
    Public Columnas As List(Of claColumna)
    Public Filas As New List(Of Object())
    Public Cuenta As Long = -1
    Public Comando As Integer
End Class

Friend Class claErrorSql
    Inherits Exception
    Public Numero As Integer
    Public Sub New(ByVal intNumero As Integer, ByVal strMensaje As String)
        MyBase.New(strMensaje)
        Numero = intNumero
    End Sub
End Class

Friend Class claEstado
    Public Base As String = "master"
End Class

Module modMotor

    Public strCarpeta As String
    Public ReadOnly objCandado As New Object
    Private ReadOnly dicAdjuntas As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly dicConexiones As New Dictionary(Of String, SqliteConnection)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly dicEsquema As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly bolTraza As Boolean = Environment.GetEnvironmentVariable("SQLSERVER_TRAZA") = "1"

    Public Function RutaBase(ByVal strBase As String) As String
        If dicAdjuntas.ContainsKey(strBase) Then Return dicAdjuntas(strBase)
        Dim strRuta As String = Path.Combine(strCarpeta, strBase & ".db")
        If File.Exists(strRuta) Then Return strRuta
        For Each strArchivo As String In Directory.GetFiles(strCarpeta, "*.db")
            If String.Equals(Path.GetFileNameWithoutExtension(strArchivo), strBase, StringComparison.OrdinalIgnoreCase) Then Return strArchivo
        Next
        Return Nothing
    End Function

    Public Function Existe(ByVal strBase As String) As Boolean
        Return strBase.ToLowerInvariant() = "master" OrElse RutaBase(strBase) IsNot Nothing
    End Function

    Private Function Conexion(ByVal strBase As String) As SqliteConnection
        Dim cnn As SqliteConnection = Nothing
        If dicConexiones.TryGetValue(strBase, cnn) Then Return cnn
        Dim strRuta As String = RutaBase(strBase)
        If strRuta Is Nothing Then strRuta = Path.Combine(strCarpeta, strBase & ".db")
        cnn = New SqliteConnection("Data Source=" & strRuta & ";Version=3")
        cnn.Open()
        Using cmd As New SqliteCommand("PRAGMA synchronous = OFF", cnn)
            cmd.ExecuteNonQuery()
        End Using
        dicConexiones(strBase) = cnn
        Return cnn
    End Function

    Private Sub CierraBase(ByVal strBase As String)
        If dicConexiones.ContainsKey(strBase) Then dicConexiones(strBase).Close() : dicConexiones.Remove(strBase)
        dicEsquema.Remove(strBase)
    End Sub

    Public Sub CreaBase(ByVal strBase As String)
        ' Creating master raises nothing in this stub and only opens its connection, unlike SQL
        ' Server, which reports that master already exists.
        If Existe(strBase) AndAlso strBase.ToLowerInvariant() <> "master" Then Throw New claErrorSql(1801, "Database '" & strBase & "' already exists. Choose a different database name.")
        Conexion(strBase)
    End Sub

    Private Function Filas(ByVal strBase As String, ByVal strSql As String) As List(Of Object())
        Dim lst As New List(Of Object())
        Using cmd As New SqliteCommand(strSql, Conexion(strBase)), dar As SqliteDataReader = cmd.ExecuteReader()
            While dar.Read()
                Dim obj(dar.FieldCount - 1) As Object
                dar.GetValues(obj)
                lst.Add(obj)
            End While
        End Using
        Return lst
    End Function

    Private Function Lista(ByVal strBase As String, ByVal strSql As String) As List(Of String)
        Return Filas(strBase, strSql).Select(Function(o) CStr(o(0))).ToList()
    End Function

    Private Sub Ejecuta(ByVal strBase As String, ByVal strSql As String)
        If bolTraza Then Console.Error.WriteLine("  sqlite> " & strSql)
        Using cmd As New SqliteCommand(strSql, Conexion(strBase))
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ' Ejecuta un lote (una sentencia); los resultados hasta el error quedan en la lista.
    Public Function EjecutaLote(ByVal est As claEstado, ByVal strLote As String, ByVal dicParam As Dictionary(Of String, Object),
                                ByRef errSql As claErrorSql) As List(Of claResultado)
        Dim lstResultados As New List(Of claResultado)
        errSql = Nothing
        SyncLock objCandado
            Try
                Dim lst As List(Of claToken) = Recorta(Lexico(strLote))
                If bolTraza Then Console.Error.WriteLine("[" & est.Base & "] " & Texto(lst))
                Sentencia(est, lst, dicParam, lstResultados)
            Catch ex As claErrorSql
                errSql = ex
            Catch ex As SqliteException
                errSql = ErrorDe(ex)
            Catch ex As Exception
                errSql = New claErrorSql(50000, ex.Message)
            End Try
        End SyncLock
        If errSql IsNot Nothing AndAlso bolTraza Then Console.Error.WriteLine("  error " & errSql.Numero & ": " & errSql.Message)
        Return lstResultados
    End Function

    ' Mensajes de SQLite con el numero de SQL Server que les corresponde.
    Private Function ErrorDe(ByVal ex As SqliteException) As claErrorSql
        Dim strMsg As String = ex.Message.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(s) s.Trim() <> "SQLite error").DefaultIfEmpty(ex.Message).Last().Trim()
        Dim m As Text.RegularExpressions.Match
        ' Because this pattern is tried first, dropping a missing table gives 208 in this stub,
        ' while SQL Server gives 3701 for DROP TABLE of a missing table; the next pattern only
        ' catches missing views and indexes.
        m = Text.RegularExpressions.Regex.Match(strMsg, "no such table: (?:main\.)?(\S+)")
        If m.Success Then Return New claErrorSql(208, "Invalid object name '" & m.Groups(1).Value & "'.")
        m = Text.RegularExpressions.Regex.Match(strMsg, "no such (view|table|index): (?:main\.)?(\S+)")
        If m.Success Then Return New claErrorSql(3701, "Cannot drop the " & m.Groups(1).Value & " '" & m.Groups(2).Value & "', because it does not exist or you do not have permission.")
        m = Text.RegularExpressions.Regex.Match(strMsg, "no such column: (\S+)")
        If m.Success Then Return New claErrorSql(207, "Invalid column name '" & m.Groups(1).Value & "'.")
        m = Text.RegularExpressions.Regex.Match(strMsg, "(?:table|view|index) ""?([^"" ]+)""? already exists")
        If m.Success Then Return New claErrorSql(2714, "There is already an object named '" & m.Groups(1).Value & "' in the database.")
        m = Text.RegularExpressions.Regex.Match(strMsg, "duplicate column name: (\S+)")
        If m.Success Then Return New claErrorSql(2705, "Column names in each table must be unique. Column name '" & m.Groups(1).Value & "' is specified more than once.")
        ' Every unique failure, including one on a unique index that is not a primary key, becomes
        ' 2627 with a primary key message in this stub, unlike SQL Server, which reports a
        ' duplicate in a unique index as 2601.
        If strMsg.Contains("UNIQUE constraint failed") Then Return New claErrorSql(2627, "Violation of PRIMARY KEY constraint. Cannot insert duplicate key. (" & strMsg & ")")
        If strMsg.Contains("NOT NULL constraint failed") Then Return New claErrorSql(515, "Cannot insert the value NULL into column. (" & strMsg & ")")
        m = Text.RegularExpressions.Regex.Match(strMsg, "near ""([^""]*)"": syntax error")
        If m.Success Then Return New claErrorSql(102, "Incorrect syntax near '" & m.Groups(1).Value & "'.")
        Return New claErrorSql(50000, strMsg)
    End Function

    Private Sub Sentencia(ByVal est As claEstado, ByVal lst As List(Of claToken), ByVal dicParam As Dictionary(Of String, Object),
                          ByVal lstResultados As List(Of claResultado))
        Dim lstPal As List(Of claToken) = lst.Where(Function(t) t.Tipo <> "e"c).ToList()
        Dim str0 As String = lstPal(0).Palabra
        Dim str1 As String = If(lstPal.Count > 1, lstPal(1).Palabra, "")
        Dim res As New claResultado
        Select Case str0
            Case "create", "alter", "drop"
                Definicion(est, lstPal, lst, str0, str1)
            Case "exec"
                Exec(est, lstPal, lstResultados) : Return
            Case "dbcc"
                ' DBCC CHECKIDENT(tabla, RESEED, n)
                Dim strTabla As String = lstPal(3).Nombre
                Dim strValor As String = lstPal(7).Texto
                Dim cnn As SqliteConnection = Conexion(est.Base)
                Using cmd As New SqliteCommand("UPDATE sqlite_sequence SET seq = " & strValor & " WHERE name = @t COLLATE NOCASE", cnn)
                    cmd.Parameters.AddWithValue("@t", strTabla)
                    If cmd.ExecuteNonQuery() = 0 Then
                        cmd.CommandText = "INSERT INTO sqlite_sequence (name, seq) VALUES (@t, " & strValor & ")"
                        cmd.ExecuteNonQuery()
                    End If
                End Using
            Case "truncate"
                ' Rows are deleted but an autoincrement counter kept in sqlite_sequence stays as
                ' it was, unlike SQL Server, where TRUNCATE TABLE resets the identity to its seed.
                Ejecuta(est.Base, "DELETE FROM """ & lstPal(2).Nombre & """")
            Case Else
                If str0 = "insert" Then lst = SinIdentidad(est.Base, lst)
                res = Consulta(est, Compara(est.Base, Traduce(lst)), dicParam)
                Select Case str0
                    Case "insert" : res.Comando = &HC3
                    Case "update" : res.Comando = &HC5
                    Case "delete" : res.Comando = &HC4
                    Case Else : res.Comando = &HC1 : If res.Columnas Is Nothing Then res.Cuenta = -1
                End Select
        End Select
        lstResultados.Add(res)
    End Sub

    ' INSERT INTO t VALUES (...) sin lista de columnas: como SQL Server, se salta la columna IDENTITY
    ' (en SQLite "INTEGER PRIMARY KEY") si los valores son tantos como las demas columnas.
    Private Function SinIdentidad(ByVal strBase As String, ByVal lst As List(Of claToken)) As List(Of claToken)
        Dim lstPal As List(Of claToken) = lst.Where(Function(t) t.Tipo <> "e"c).ToList()
        Dim i As Integer = If(lstPal.Count > 1 AndAlso lstPal(1).Es("into"), 2, 1)
        If lstPal.Count < i + 3 OrElse Not lstPal(i + 1).Es("values") OrElse Not lstPal(i + 2).EsOp("(") Then Return lst
        Dim intAbre As Integer = lst.IndexOf(lstPal(i + 2))
        Dim intValores As Integer = Comas(lst.GetRange(intAbre + 1, Cierra(lst, intAbre) - intAbre - 1)).Count
        Dim lstCols As New List(Of String), bolIdentidad As Boolean = False
        For Each objCol As Object() In Filas(strBase, "PRAGMA table_info(""" & lstPal(i).Nombre & """)")
            If CStr(objCol(2)) = "INTEGER" AndAlso CLng(objCol(5)) > 0 Then bolIdentidad = True Else lstCols.Add("""" & CStr(objCol(1)) & """")
        Next
        If Not bolIdentidad OrElse lstCols.Count <> intValores Then Return lst
        Dim lstNueva As New List(Of claToken)(lst)
        lstNueva.Insert(lst.IndexOf(lstPal(i + 1)), New claToken("w"c, "(" & String.Join(", ", lstCols) & ") "))
        Return lstNueva
    End Function

    ' Comparacion de una cadena o un parametro ('14', @p) con un numero: SQL Server pasa la cadena a numero; SQLite no,
    ' si el otro lado no tiene afinidad (LEN(x), COUNT(*), una columna calculada de una vista): CAST(... AS NUMERIC).
    Private Function Compara(ByVal strBase As String, ByVal strSql As String) As String
        Dim lst As List(Of claToken) = Lexico(strSql)
        Dim bolCambio As Boolean = False
        For i As Integer = 0 To lst.Count - 1
            If lst(i).Tipo <> "o"c OrElse Not {"=", "<>", "!=", "<", ">", "<=", ">="}.Contains(lst(i).Texto) Then Continue For
            Dim a As Integer = Ant(lst, i), d As Integer = Sig(lst, i)
            If a < 0 OrElse d >= lst.Count Then Continue For
            Dim v As Integer, intIni As Integer, intFin As Integer
            If "sv".Contains(lst(d).Tipo) Then
                ' Operando a la izquierda: [nombre](...) o a.b
                v = d : intFin = a : intIni = a
                If lst(a).EsOp(")") Then
                    Dim intNivel As Integer = 0
                    For intIni = a To 0 Step -1
                        If lst(intIni).EsOp(")") Then intNivel += 1
                        If lst(intIni).EsOp("(") Then intNivel -= 1 : If intNivel = 0 Then Exit For
                    Next
                    If Ant(lst, intIni) >= 0 AndAlso lst(Ant(lst, intIni)).Tipo = "w"c Then intIni = Ant(lst, intIni)
                Else
                    While Ant(lst, intIni) > 0 AndAlso lst(Ant(lst, intIni)).EsOp(".") : intIni = Ant(lst, Ant(lst, intIni)) : End While
                End If
            ElseIf "sv".Contains(lst(a).Tipo) Then
                ' Operando a la derecha.
                v = a : intIni = d : intFin = d
                While Sig(lst, intFin) + 1 < lst.Count AndAlso lst(Sig(lst, intFin)).EsOp(".") : intFin = Sig(lst, Sig(lst, intFin)) : End While
                If Sig(lst, intFin) < lst.Count AndAlso lst(Sig(lst, intFin)).EsOp("(") AndAlso lst(intFin).Tipo = "w"c Then intFin = Cierra(lst, Sig(lst, intFin))
                If lst(intFin).EsOp("(") Then intFin = Cierra(lst, intFin)
            Else
                Continue For
            End If
            Dim col As claColumna = TipoDeExpresion(strBase, Texto(lst.GetRange(intIni, intFin - intIni + 1)), Fuentes(strSql), 0)
            If col Is Nothing OrElse Not {"int", "dec", "flt"}.Contains(col.Tipo) Then Continue For
            lst(v) = New claToken("w"c, "CAST(" & lst(v).Texto & " AS NUMERIC)")
            bolCambio = True
        Next
        Return If(bolCambio, Texto(lst), strSql)
    End Function

    ' Ejecuta en SQLite y arma el resultado con sus tipos.
    Private Function Consulta(ByVal est As claEstado, ByVal strSql As String, ByVal dicParam As Dictionary(Of String, Object)) As claResultado
        Dim res As New claResultado
        If bolTraza Then Console.Error.WriteLine("  sqlite> " & strSql)
        Using cmd As New SqliteCommand(strSql, Conexion(est.Base))
            If dicParam IsNot Nothing Then
                For Each kv As KeyValuePair(Of String, Object) In dicParam
                    If strSql.IndexOf(kv.Key, StringComparison.OrdinalIgnoreCase) >= 0 Then cmd.Parameters.AddWithValue(kv.Key, ValorSqlite(kv.Value))
                Next
            End If
            Using dar As SqliteDataReader = cmd.ExecuteReader()
                If dar.FieldCount = 0 Then
                    res.Cuenta = dar.RecordsAffected
                    Return res
                End If
                Dim dicSelect As Dictionary(Of String, String) = ListaSelect(strSql, Nothing)
                Dim lstFuentes As List(Of String) = Fuentes(strSql)
                Dim arrDecl(dar.FieldCount - 1) As String
                For i As Integer = 0 To dar.FieldCount - 1
                    Try
                        arrDecl(i) = dar.GetDataTypeName(i)
                    Catch ex As Exception
                        arrDecl(i) = ""
                    End Try
                Next
                While dar.Read()
                    Dim obj(dar.FieldCount - 1) As Object
                    For i As Integer = 0 To dar.FieldCount - 1
                        obj(i) = LeeValor(dar, i)
                    Next
                    res.Filas.Add(obj)
                End While
                res.Columnas = New List(Of claColumna)
                For i As Integer = 0 To dar.FieldCount - 1
                    Dim intCol As Integer = i
                    Dim col As claColumna = TipoDeclarado(arrDecl(i))
                    If col Is Nothing Then
                        ' Expresion: su tipo sale de sus columnas (SUM de un decimal es decimal) o de sus valores.
                        Dim strExpr As String = Nothing
                        If Not dicSelect.TryGetValue(dar.GetName(i), strExpr) Then strExpr = dar.GetName(i)
                        Dim colV As claColumna = TipoDeValores(res.Filas.Select(Function(f) f(intCol)))
                        col = TipoDeExpresion(est.Base, strExpr, lstFuentes, 0)
                        If col Is Nothing OrElse (res.Filas.Count > 0 AndAlso (colV.Tipo = "varchar" OrElse colV.Tipo = "bin" OrElse colV.Tipo = "datetime") AndAlso colV.Tipo <> col.Tipo) Then col = colV
                    End If
                    ' Expresion sin alias: SQL Server no le da nombre.
                    col.Nombre = If(dar.GetName(i).IndexOfAny("( +-*/'".ToCharArray()) >= 0, "", dar.GetName(i))
                    res.Columnas.Add(col)
                    For Each obj As Object() In res.Filas
                        obj(i) = Convierte(obj(i), col)
                    Next
                Next
                res.Cuenta = res.Filas.Count
            End Using
        End Using
        Return res
    End Function

    Private Function LeeValor(ByVal dar As SqliteDataReader, ByVal i As Integer) As Object
        Try
            Return dar.GetValue(i)
        Catch ex As Exception
            ' Valor que Mono.Data.Sqlite no pudo convertir al tipo declarado: se lee como texto.
            Try
                Return dar.GetString(i)
            Catch ex2 As Exception
                Return DBNull.Value
            End Try
        End Try
    End Function

    Private Function ValorSqlite(ByVal obj As Object) As Object
        If obj Is Nothing OrElse IsDBNull(obj) Then Return DBNull.Value
        If TypeOf obj Is DateTime Then Return CType(obj, DateTime).ToString(strFormatoFecha, CultureInfo.InvariantCulture)
        ' Decimal parameter values are passed as Double, so digits beyond Double precision are
        ' lost in this stub, unlike SQL Server, which keeps decimal parameters exact.
        If TypeOf obj Is Decimal Then Return CDbl(obj)
        Return obj
    End Function

    ' Tipo de la columna segun su tipo declarado en SQLite (Nothing si no lo tiene).
    Private Function TipoDeclarado(ByVal strDecl As String) As claColumna
        Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(If(strDecl, "").ToLowerInvariant(), "^\s*\[?(\w+)[^(]*(?:\(\s*(\d+)\s*(?:,\s*(\d+))?\s*\))?")
        If Not m.Success Then Return Nothing
        Dim intN As Integer = If(m.Groups(2).Success, CInt(Math.Min(CLng(m.Groups(2).Value), Integer.MaxValue)), 1)
        Dim col As New claColumna
        Select Case m.Groups(1).Value
            Case "char" : col.Tipo = "char" : col.Largo = intN
            Case "varchar" : col.Tipo = "varchar" : col.Largo = intN
            Case "text" : col.Tipo = "varchar" : col.Largo = -1
            Case "int", "integer" : col.Tipo = "int" : col.Largo = 4
            Case "decimal"
                col.Tipo = "dec" : col.Precision = CByte(If(m.Groups(2).Success, intN, 18)) : col.Escala = CByte(If(m.Groups(3).Success, CInt(m.Groups(3).Value), 0))
            Case "datetime" : col.Tipo = "datetime"
            Case "image" : col.Tipo = "bin" : col.Largo = -1
            Case Else : Return Nothing
        End Select
        Return col
    End Function

    ' Lista de una SELECT: alias -> expresion (strVista: "vista." delante de cada alias).
    Private Function ListaSelect(ByVal strSql As String, ByVal strVista As String) As Dictionary(Of String, String)
        Dim dic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim lst As List(Of claToken) = Lexico(strSql)
        Dim intSel As Integer = lst.FindIndex(Function(t) t.Es("select"))
        If intSel < 0 Then Return dic
        Dim intNivel As Integer = 0, intFin As Integer = lst.Count
        For m As Integer = intSel + 1 To lst.Count - 1
            If lst(m).EsOp("(") Then intNivel += 1
            If lst(m).EsOp(")") Then intNivel -= 1
            If intNivel = 0 AndAlso lst(m).Es("from") Then intFin = m : Exit For
        Next
        For Each lstItem As List(Of claToken) In Comas(lst.GetRange(intSel + 1, intFin - intSel - 1))
            Dim lstSin As List(Of claToken) = lstItem.Where(Function(t) t.Tipo <> "e"c).ToList()
            If lstSin.Count = 0 Then Continue For
            Dim strAlias As String = lstSin(lstSin.Count - 1).Nombre
            Dim intExpr As Integer = lstSin.Count
            If lstSin.Count >= 3 AndAlso lstSin(lstSin.Count - 2).Es("as") Then intExpr = lstSin.Count - 2
            Dim strExpr As String = String.Join(" ", lstSin.Take(intExpr).Select(Function(t) t.Texto))
            If strVista IsNot Nothing Then dic(strVista & "." & strAlias) = strExpr
            If Not dic.ContainsKey(strAlias) Then dic(strAlias) = strExpr
        Next
        Return dic
    End Function

    ' Columnas de las tablas (nombre -> tipo declarado) y alias de las vistas (-> "=" expresion).
    Private Function Esquema(ByVal strBase As String) As Dictionary(Of String, String)
        Dim dic As Dictionary(Of String, String) = Nothing
        If dicEsquema.TryGetValue(strBase, dic) Then Return dic
        dic = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each objFila As Object() In Filas(strBase, "SELECT type, name, sql FROM sqlite_master WHERE type IN ('table', 'view')")
            If CStr(objFila(0)) = "table" Then
                For Each objCol As Object() In Filas(strBase, "PRAGMA table_info(""" & CStr(objFila(1)) & """)")
                    dic(CStr(objFila(1)) & "." & CStr(objCol(1))) = CStr(objCol(2))
                    If Not dic.ContainsKey(CStr(objCol(1))) Then dic(CStr(objCol(1))) = CStr(objCol(2))
                Next
            Else
                Dim strFuentes As String = String.Join(",", Fuentes(CStr(objFila(2))).Where(Function(f) f <> CStr(objFila(1)).ToLowerInvariant()))
                For Each kv As KeyValuePair(Of String, String) In ListaSelect(CStr(objFila(2)), CStr(objFila(1)))
                    If Not dic.ContainsKey(kv.Key) Then dic(kv.Key) = "=" & kv.Value & vbTab & strFuentes
                Next
            End If
        Next
        dicEsquema(strBase) = dic
        Return dic
    End Function

    ' Tipo de una expresion sin tipo declarado, por las columnas que usa (Nothing si no se sabe).
    Private Function Fuentes(ByVal strSql As String) As List(Of String)
        Return Lexico(strSql).Where(Function(t) t.Tipo = "w"c).Select(Function(t) t.Palabra).Distinct().ToList()
    End Function

    Private Function TipoDeExpresion(ByVal strBase As String, ByVal strExpr As String, ByVal lstFuentes As List(Of String), ByVal intProf As Integer) As claColumna
        If intProf > 6 Then Return Nothing
        Dim e As String = strExpr.Trim().ToLowerInvariant()
        Dim m As Text.RegularExpressions.Match
        m = Text.RegularExpressions.Regex.Match(e, "^\[?(\w+)\]?(?:\s*\.\s*\[?(\w+)\]?)?$")
        If m.Success AndAlso Not Char.IsDigit(e(0)) Then
            Dim strDecl As String = Nothing
            Dim dic As Dictionary(Of String, String) = Esquema(strBase)
            Dim strCol As String = If(m.Groups(2).Success, m.Groups(2).Value, m.Groups(1).Value)
            If Not (m.Groups(2).Success AndAlso dic.TryGetValue(m.Groups(1).Value & "." & strCol, strDecl)) Then
                Dim strF As String = lstFuentes.FirstOrDefault(Function(f) dic.ContainsKey(f & "." & strCol))
                If strF IsNot Nothing Then strDecl = dic(strF & "." & strCol) Else If Not dic.TryGetValue(strCol, strDecl) Then Return Nothing
            End If
            If strDecl.StartsWith("=") Then
                Dim arr() As String = strDecl.Substring(1).Split(vbTab(0))
                If arr(0).Trim().ToLowerInvariant() = e Then Return Nothing
                Return TipoDeExpresion(strBase, arr(0), arr(1).Split(","c).ToList(), intProf + 1)
            End If
            Return TipoDeclarado(strDecl)
        End If
        m = Text.RegularExpressions.Regex.Match(e, "^(sum|max|min|avg)\s*\(\s*(?:distinct\s+)?([^()]+)\)$")
        If m.Success Then
            Dim colIn As claColumna = TipoDeExpresion(strBase, m.Groups(2).Value, lstFuentes, intProf + 1)
            If colIn IsNot Nothing AndAlso colIn.Tipo = "dec" Then colIn.Precision = 38
            Return colIn
        End If
        If Text.RegularExpressions.Regex.IsMatch(e, "^(count|month|len)\s*\(") Then Return New claColumna With {.Tipo = "int", .Largo = 4}
        If e.Contains("'") OrElse Text.RegularExpressions.Regex.IsMatch(e, "\b(izquierda|substring)\s*\(") Then Return New claColumna With {.Tipo = "varchar", .Largo = 4000}
        If e.Contains(" as blob") Then Return New claColumna With {.Tipo = "bin", .Largo = -1}
        If e.StartsWith("varp") Then Return New claColumna With {.Tipo = "flt", .Largo = 8}
        m = Text.RegularExpressions.Regex.Match(e, "^-?\d+(?:\.(\d*))?$")
        If m.Success Then
            If Not m.Groups(1).Success Then Return New claColumna With {.Tipo = "int", .Largo = 4}
            Return New claColumna With {.Tipo = "dec", .Escala = CByte(m.Groups(1).Value.Length)}
        End If
        ' Aritmetica: decimal si alguna columna lo es, entero si todas lo son.
        Dim colRes As claColumna = Nothing
        For Each mc As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(e, "[a-z_\[][\w\]]*(?:\s*\.\s*[\w\[\]]+)?|\d+\.\d+")
            Dim colIn As claColumna = TipoDeExpresion(strBase, mc.Value, lstFuentes, intProf + 1)
            If colIn Is Nothing OrElse (colIn.Tipo <> "dec" AndAlso colIn.Tipo <> "int") Then Return Nothing
            If colRes Is Nothing OrElse colIn.Tipo = "dec" AndAlso (colRes.Tipo = "int" OrElse colIn.Escala > colRes.Escala) Then colRes = colIn
        Next
        If colRes IsNot Nothing AndAlso colRes.Tipo = "dec" Then colRes.Precision = 38
        Return colRes
    End Function

    ' Tipo de una expresion, segun sus valores.
    Private Function TipoDeValores(ByVal valores As IEnumerable(Of Object)) As claColumna
        Dim col As New claColumna With {.Tipo = "int", .Largo = 4}
        Dim lst As List(Of Object) = valores.Where(Function(v) v IsNot Nothing AndAlso Not IsDBNull(v)).ToList()
        If lst.Count = 0 Then Return col
        If lst.Any(Function(v) TypeOf v Is Byte()) Then col.Tipo = "bin" : col.Largo = -1 : Return col
        If lst.Any(Function(v) TypeOf v Is String) Then
            Dim datFecha As DateTime
            If lst.All(Function(v) TypeOf v Is String AndAlso CStr(v).Length = 19 AndAlso DateTime.TryParseExact(CStr(v), strFormatoFecha, CultureInfo.InvariantCulture, DateTimeStyles.None, datFecha)) Then
                col.Tipo = "datetime"
            Else
                col.Tipo = "varchar"
                col.Largo = If(lst.Any(Function(v) Convert.ToString(v, CultureInfo.InvariantCulture).Length > 4000), -1, 4000)
            End If
            Return col
        End If
        If lst.All(Function(v) TypeOf v Is DateTime) Then col.Tipo = "datetime" : Return col
        If lst.Any(Function(v) TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal) Then
            col.Tipo = "dec"
            col.Escala = CByte(lst.Max(Function(v) (Decimal.GetBits(CDec(v))(3) >> 16) And &HFF))
            Return col
        End If
        If lst.Any(Function(v) CDec(v) > Integer.MaxValue OrElse CDec(v) < Integer.MinValue) Then col.Largo = 8
        Return col
    End Function

    Private Function Convierte(ByVal obj As Object, ByVal col As claColumna) As Object
        If obj Is Nothing OrElse IsDBNull(obj) Then Return DBNull.Value
        Try
            Select Case col.Tipo
                Case "char"
                    Dim str As String = Convert.ToString(obj, CultureInfo.InvariantCulture)
                    Return If(str.Length >= col.Largo, str.Substring(0, col.Largo), str.PadRight(col.Largo))
                Case "varchar" : Return If(TypeOf obj Is Byte(), Encoding.UTF8.GetString(CType(obj, Byte())), Convert.ToString(obj, CultureInfo.InvariantCulture))
                Case "int" : Return Convert.ToInt64(obj, CultureInfo.InvariantCulture)
                Case "dec" : Return Math.Round(Convert.ToDecimal(obj, CultureInfo.InvariantCulture), col.Escala, MidpointRounding.AwayFromZero)
                Case "flt" : Return Convert.ToDouble(obj, CultureInfo.InvariantCulture)
                Case "datetime"
                    Dim datFecha As DateTime
                    If LeeFecha(obj, datFecha) Then Return datFecha Else Return DBNull.Value
                Case Else : Return If(TypeOf obj Is Byte(), obj, Encoding.UTF8.GetBytes(Convert.ToString(obj, CultureInfo.InvariantCulture)))
            End Select
        Catch ex As Exception
            Return DBNull.Value
        End Try
    End Function

    ' CREATE / ALTER / DROP.
    Private Sub Definicion(ByVal est As claEstado, ByVal lstPal As List(Of claToken), ByVal lst As List(Of claToken), ByVal str0 As String, ByVal str1 As String)
        Dim strBase As String = est.Base
        dicEsquema.Remove(strBase)
        If str1 = "database" Then
            Dim strNombre As String = lstPal(2).Nombre
            If str0 = "create" Then CreaBase(strNombre) : Return
            If str0 = "drop" Then
                If Not Existe(strNombre) Then Throw New claErrorSql(3701, "Cannot drop the database '" & strNombre & "', because it does not exist or you do not have permission.")
                Dim strRuta As String = RutaBase(strNombre)
                CierraBase(strNombre) : dicAdjuntas.Remove(strNombre)
                File.Delete(strRuta)
                Return
            End If
        End If
        If str1 = "procedure" Then
            Ejecuta(strBase, "CREATE TABLE IF NOT EXISTS _proc (nombre TEXT PRIMARY KEY COLLATE NOCASE, parametros TEXT, cuerpo TEXT)")
            Procedimiento(strBase, NombreObjeto(lstPal, 2), lst)
            Return
        End If
        If str1 = "table" AndAlso str0 = "create" Then
            Dim strNombre As String = Nothing
            Dim lstPartes As List(Of List(Of claToken)) = PartesTabla(lst, strNombre)
            Ejecuta(strBase, TablaSqlite(strNombre, lstPartes))
            Disparadores(strBase, strNombre)
            Return
        End If
        If str1 = "table" AndAlso str0 = "alter" Then AlterTable(strBase, lst) : Return
        Ejecuta(strBase, Traduce(lst))
        dicEsquema.Remove(strBase)
    End Sub

    ' Nombre de un objeto a partir de la posicion i, sin dbo. ("[dbo].[sp_CliPorIns]").
    Private Function NombreObjeto(ByVal lstPal As List(Of claToken), ByVal i As Integer) As String
        If lstPal(i).Es("dbo") AndAlso lstPal(i + 1).EsOp(".") Then i += 2
        Return lstPal(i).Nombre
    End Function

    ' Triggers que guardan las fechas en una sola forma (yyyy-MM-dd HH:mm:ss); se rehacen tras ALTER TABLE.
    Private Sub Disparadores(ByVal strBase As String, ByVal strTabla As String)
        Ejecuta(strBase, "DROP TRIGGER IF EXISTS ""_fi_" & strTabla & """; DROP TRIGGER IF EXISTS ""_fu_" & strTabla & """")
        Dim lstFechas As New List(Of String)
        For Each objFila As Object() In Filas(strBase, "PRAGMA table_info(""" & strTabla & """)")
            If CStr(objFila(2)).StartsWith("datetime") Then lstFechas.Add("""" & CStr(objFila(1)) & """")
        Next
        If lstFechas.Count = 0 Then Return
        Dim strCuerpo As String = " BEGIN UPDATE """ & strTabla & """ SET " & String.Join(", ", lstFechas.Select(Function(c) c & " = fecha(" & c & ")")) & " WHERE rowid = NEW.rowid; END"
        Ejecuta(strBase, "CREATE TRIGGER ""_fi_" & strTabla & """ AFTER INSERT ON """ & strTabla & """" & strCuerpo)
        Ejecuta(strBase, "CREATE TRIGGER ""_fu_" & strTabla & """ AFTER UPDATE OF " & String.Join(", ", lstFechas) & " ON """ & strTabla & """" & strCuerpo)
    End Sub

    ' ALTER TABLE t ADD a tipo / ALTER COLUMN a tipo / DROP CONSTRAINT PK_t.
    Private Sub AlterTable(ByVal strBase As String, ByVal lst As List(Of claToken))
        Dim lstSin As List(Of claToken) = lst.Where(Function(t) t.Tipo <> "e"c).ToList()
        Dim strTabla As String = lstSin(2).Nombre
        Dim strAccion As String = lstSin(3).Palabra
        Dim lstResto As List(Of claToken) = Recorta(lst.Skip(lst.IndexOf(lstSin(3)) + 1).ToList())
        If strAccion = "add" Then
            Ejecuta(strBase, "ALTER TABLE """ & strTabla & """ ADD COLUMN " & Columna(lstResto))
        ElseIf strAccion = "alter" Then
            lstResto = Recorta(lstResto.Skip(1).ToList())      ' COLUMN
            Dim strCol As String = lstResto(0).Palabra
            Dim strDef As String = Columna(lstResto)
            Reconstruye(strBase, strTabla, Sub(l)
                                               Dim i As Integer = l.FindIndex(Function(s) Lexico(s)(0).Palabra = strCol)
                                               If i < 0 Then Throw New claErrorSql(4924, "ALTER TABLE ALTER COLUMN failed because column '" & strCol & "' does not exist in table '" & strTabla & "'.")
                                               l(i) = strDef
                                           End Sub)
        Else
            ' DROP CONSTRAINT de la llave primaria: "PRIMARY KEY (col)" o PRIMARY KEY en la definicion de la columna.
            Reconstruye(strBase, strTabla, Sub(l)
                                               ' The constraint name is never read: the first
                                               ' definition that EsRestriccion accepts is removed,
                                               ' or else PRIMARY KEY is stripped from each
                                               ' definition without AUTOINCREMENT; SQL Server
                                               ' instead raises an error when the named constraint
                                               ' does not exist on the table.
                                               Dim i As Integer = l.FindIndex(Function(s) EsRestriccion(Recorta(Lexico(s))))
                                               If i >= 0 Then
                                                   l.RemoveAt(i)
                                               Else
                                                   For k As Integer = 0 To l.Count - 1
                                                       If l(k).IndexOf("AUTOINCREMENT", StringComparison.OrdinalIgnoreCase) < 0 Then l(k) = Text.RegularExpressions.Regex.Replace(l(k), "\bprimary\s+key\b", "", Text.RegularExpressions.RegexOptions.IgnoreCase)
                                                   Next
                                               End If
                                           End Sub)
        End If
        Disparadores(strBase, strTabla)
    End Sub

    ' Rehace una tabla con sus definiciones cambiadas y copia sus filas.
    Private Sub Reconstruye(ByVal strBase As String, ByVal strTabla As String, ByVal subCambio As Action(Of List(Of String)))
        Dim lstSql As List(Of String) = Lista(strBase, "SELECT sql FROM sqlite_master WHERE type = 'table' AND name = '" & strTabla & "' COLLATE NOCASE")
        If lstSql.Count = 0 Then Throw New claErrorSql(4902, "Cannot find the object """ & strTabla & """ because it does not exist or you do not have permissions.")
        Dim lstTok As List(Of claToken) = Lexico(lstSql(0))
        Dim intAbre As Integer = lstTok.FindIndex(Function(t) t.EsOp("("))
        Dim lstDefs As List(Of String) = Comas(lstTok.GetRange(intAbre + 1, Cierra(lstTok, intAbre) - intAbre - 1)).Select(Function(l) Texto(l)).ToList()
        Dim lstAntes As List(Of String) = Lista(strBase, "SELECT name FROM pragma_table_info('" & strTabla & "')")
        subCambio(lstDefs)
        Dim lstCols As New List(Of String)
        For Each strDef As String In lstDefs
            Dim lstD As List(Of claToken) = Lexico(strDef)
            If Not EsRestriccion(Recorta(lstD)) Then lstCols.Add(Recorta(lstD)(0).Nombre)
        Next
        Dim strComunes As String = String.Join(", ", lstCols.Where(Function(c) lstAntes.Contains(c, StringComparer.OrdinalIgnoreCase)).Select(Function(c) """" & c & """"))
        Ejecuta(strBase, "PRAGMA legacy_alter_table = ON")
        Try
            Ejecuta(strBase, "BEGIN; CREATE TABLE ""_nueva"" (" & String.Join(", ", lstDefs) & "); " &
                    "INSERT INTO ""_nueva"" (" & strComunes & ") SELECT " & strComunes & " FROM """ & strTabla & """; " &
                    "DROP TABLE """ & strTabla & """; ALTER TABLE ""_nueva"" RENAME TO """ & strTabla & """; COMMIT")
        Catch ex As Exception
            Try
                Ejecuta(strBase, "ROLLBACK")
            Catch ex2 As Exception
            End Try
            Throw
        Finally
            Ejecuta(strBase, "PRAGMA legacy_alter_table = OFF")
        End Try
    End Sub

    ' CREATE / ALTER PROCEDURE nombre @p [AS] tipo, ... AS sentencia: se guarda en _proc.
    Private Sub Procedimiento(ByVal strBase As String, ByVal strNombre As String, ByVal lst As List(Of claToken))
        ' El AS del cuerpo (no el de "@p AS tipo").
        Dim intAs As Integer = -1
        For i As Integer = 0 To lst.Count - 1
            If lst(i).Es("as") AndAlso Not lst(Ant(lst, i)).Tipo = "v"c Then intAs = i : Exit For
        Next
        Dim lstParam As List(Of String) = lst.GetRange(0, intAs).Where(Function(t) t.Tipo = "v"c).Select(Function(t) t.Texto).ToList()
        ' INSERT OR REPLACE lets CREATE PROCEDURE overwrite an existing procedure and ALTER
        ' PROCEDURE create a missing one without error, unlike SQL Server, which raises an error
        ' in both cases.
        Using cmd As New SqliteCommand("INSERT OR REPLACE INTO _proc (nombre, parametros, cuerpo) VALUES (@n, @p, @c)", Conexion(strBase))
            cmd.Parameters.AddWithValue("@n", strNombre)
            cmd.Parameters.AddWithValue("@p", String.Join(vbLf, lstParam))
            cmd.Parameters.AddWithValue("@c", Texto(Recorta(lst.Skip(intAs + 1).ToList())))
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ' EXEC [dbo.]nombre 'valor', ...: sp_attach_db, sp_detach_db o un procedimiento guardado.
    Private Sub Exec(ByVal est As claEstado, ByVal lstPal As List(Of claToken), ByVal lstResultados As List(Of claResultado))
        Dim i As Integer = 1
        If lstPal(i).Es("dbo") AndAlso lstPal(i + 1).EsOp(".") Then i += 2
        Dim strNombre As String = lstPal(i).Nombre
        ' Only string literal arguments are kept, so numeric literals and variables passed to a
        ' procedure are dropped, and named @p = value arguments are still matched by position; SQL
        ' Server binds all of these.
        Dim lstArgs As List(Of String) = lstPal.Skip(i + 1).Where(Function(t) t.Tipo = "s"c).Select(Function(t) t.Cadena).ToList()
        Select Case strNombre.ToLowerInvariant()
            Case "sp_attach_db"
                Dim strBase As String = lstArgs(0)
                Dim strRuta As String = lstArgs(1).Replace("\", "/")
                If Existe(strBase) Then Throw New claErrorSql(1801, "Database '" & strBase & "' already exists. Choose a different database name.")
                If Not File.Exists(strRuta) Then Throw New claErrorSql(5120, "Unable to open the physical file """ & strRuta & """. Operating system error 2: ""2(The system cannot find the file specified.)"".")
                dicAdjuntas(strBase) = Path.GetFullPath(strRuta)
            Case "sp_detach_db"
                Dim strBase As String = lstArgs(0)
                If Not dicAdjuntas.ContainsKey(strBase) AndAlso Not Existe(strBase) Then Throw New claErrorSql(15010, "The database '" & strBase & "' does not exist. Supply a valid database name.")
                ' For a database file found in the data folder, detaching only closes its
                ' connection; the file stays, so Existe and RutaBase still find it, unlike SQL
                ' Server, where a detached database is no longer listed.
                CierraBase(strBase)
                dicAdjuntas.Remove(strBase)
            Case Else
                Dim lstFila As List(Of Object()) = Nothing
                Try
                    Using cmd As New SqliteCommand("SELECT parametros, cuerpo FROM _proc WHERE nombre = @n", Conexion(est.Base))
                        cmd.Parameters.AddWithValue("@n", strNombre)
                        Using dar As SqliteDataReader = cmd.ExecuteReader()
                            lstFila = New List(Of Object())
                            While dar.Read() : lstFila.Add({dar.GetString(0), dar.GetString(1)}) : End While
                        End Using
                    End Using
                Catch ex As SqliteException
                End Try
                If lstFila Is Nothing OrElse lstFila.Count = 0 Then Throw New claErrorSql(2812, "Could not find stored procedure '" & strNombre & "'.")
                ' Los valores van por posicion.
                Dim dicProc As New Dictionary(Of String, Object)
                Dim arrParam() As String = CStr(lstFila(0)(0)).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                For k As Integer = 0 To arrParam.Length - 1
                    ' A parameter with no matching argument gets NULL, and declared defaults are
                    ' not stored, unlike SQL Server, which uses the default or raises error 201
                    ' when a parameter without one is not supplied; every supplied value arrives
                    ' as a string.
                    dicProc(arrParam(k)) = If(k < lstArgs.Count, CObj(lstArgs(k)), DBNull.Value)
                Next
                Sentencia(est, Lexico(CStr(lstFila(0)(1))), dicProc, lstResultados)
                Return
        End Select
        lstResultados.Add(New claResultado)
    End Sub

End Module
