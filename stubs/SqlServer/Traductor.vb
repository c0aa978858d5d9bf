' Sustituto de SQL Server (que aqui no se puede tener): traduccion de T-SQL a SQLite, solo donde SQLite difiere y solo para
' las formas que mandan el programa, sus pasos de actualizacion y los scripts (TOP (100) PERCENT, LEFT, CAST(x AS Image),
' JOIN anidados, DELETE/INSERT sin FROM/INTO, tipos e IDENTITY de CREATE TABLE).

Friend Class claToken
    Public Tipo As Char     ' w palabra, s cadena, n numero, v variable, o operador, e espacio
    Public Texto As String

    Public Sub New(ByVal chrTipo As Char, ByVal strTexto As String)
        Tipo = chrTipo : Texto = strTexto
    End Sub

    ' Palabra en minusculas sin corchetes ni comillas ("" si no es palabra).
    Public ReadOnly Property Palabra As String
        Get
            If Tipo <> "w"c Then Return ""
            If Texto.StartsWith("[") OrElse Texto.StartsWith("""") Then Return Texto.Substring(1, Texto.Length - 2).ToLowerInvariant()
            Return Texto.ToLowerInvariant()
        End Get
    End Property

    Public ReadOnly Property Nombre As String
        Get
            If Texto.StartsWith("[") OrElse Texto.StartsWith("""") Then Return Texto.Substring(1, Texto.Length - 2)
            Return Texto
        End Get
    End Property

    ' Contenido de una cadena '...'.
    Public ReadOnly Property Cadena As String
        Get
            Return Texto.Substring(1, Texto.Length - 2).Replace("''", "'")
        End Get
    End Property

    Public Function Es(ByVal ParamArray arrPalabras() As String) As Boolean
        Return arrPalabras.Contains(Palabra)
    End Function

    Public Function EsOp(ByVal strOp As String) As Boolean
        Return Tipo = "o"c AndAlso Texto = strOp
    End Function
End Class

Module modTraductor

    Public Function Lexico(ByVal strTexto As String) As List(Of claToken)
        Dim lstTokens As New List(Of claToken)
        Dim i As Integer = 0, n As Integer = strTexto.Length
        While i < n
            Dim c As Char = strTexto(i), j As Integer = i + 1
            If Char.IsWhiteSpace(c) Then
                While j < n AndAlso Char.IsWhiteSpace(strTexto(j)) : j += 1 : End While
                lstTokens.Add(New claToken("e"c, strTexto.Substring(i, j - i)))
            ElseIf c = "-"c AndAlso j < n AndAlso strTexto(j) = "-"c Then
                While j < n AndAlso strTexto(j) <> vbLf : j += 1 : End While
                lstTokens.Add(New claToken("e"c, vbLf))
            ElseIf c = "'"c Then
                Dim intIni As Integer = i
                Do
                    While j < n AndAlso strTexto(j) <> "'"c : j += 1 : End While
                    If j + 1 < n AndAlso strTexto(j + 1) = "'"c Then j += 2 Else Exit Do
                Loop
                j = Math.Min(j + 1, n)
                lstTokens.Add(New claToken("s"c, strTexto.Substring(intIni, j - intIni)))
            ElseIf c = "["c OrElse c = """"c Then
                j = strTexto.IndexOf(If(c = "["c, "]"c, """"c), j)
                j = If(j < 0, n, j + 1)
                lstTokens.Add(New claToken("w"c, strTexto.Substring(i, j - i)))
            ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                While j < n AndAlso (Char.IsLetterOrDigit(strTexto(j)) OrElse strTexto(j) = "_"c) : j += 1 : End While
                lstTokens.Add(New claToken("w"c, strTexto.Substring(i, j - i)))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso j < n AndAlso Char.IsDigit(strTexto(j))) Then
                While j < n AndAlso (Char.IsDigit(strTexto(j)) OrElse strTexto(j) = "."c) : j += 1 : End While
                lstTokens.Add(New claToken("n"c, strTexto.Substring(i, j - i)))
            ElseIf c = "@"c Then
                While j < n AndAlso (Char.IsLetterOrDigit(strTexto(j)) OrElse strTexto(j) = "_"c) : j += 1 : End While
                lstTokens.Add(New claToken("v"c, strTexto.Substring(i, j - i)))
            Else
                If j < n AndAlso {">=", "<=", "<>"}.Contains(strTexto.Substring(i, 2)) Then j += 1
                lstTokens.Add(New claToken("o"c, strTexto.Substring(i, j - i)))
            End If
            i = j
        End While
        Return lstTokens
    End Function

    Public Function Texto(ByVal lst As IEnumerable(Of claToken)) As String
        Return String.Concat(lst.Select(Function(t) t.Texto))
    End Function

    ' Indice del siguiente token que no es espacio (o Count).
    Public Function Sig(ByVal lst As List(Of claToken), ByVal i As Integer) As Integer
        i += 1
        While i < lst.Count AndAlso lst(i).Tipo = "e"c : i += 1 : End While
        Return i
    End Function

    Public Function Ant(ByVal lst As List(Of claToken), ByVal i As Integer) As Integer
        i -= 1
        While i >= 0 AndAlso lst(i).Tipo = "e"c : i -= 1 : End While
        Return i
    End Function

    ' Indice del parentesis que cierra el que esta en i.
    Public Function Cierra(ByVal lst As List(Of claToken), ByVal i As Integer) As Integer
        Dim intNivel As Integer = 0
        For k As Integer = i To lst.Count - 1
            If lst(k).EsOp("(") Then intNivel += 1
            If lst(k).EsOp(")") Then intNivel -= 1 : If intNivel = 0 Then Return k
        Next
        Return lst.Count - 1
    End Function

    ' Separa en las comas de primer nivel.
    Public Function Comas(ByVal lst As List(Of claToken)) As List(Of List(Of claToken))
        Dim lstPartes As New List(Of List(Of claToken))
        Dim lstActual As New List(Of claToken)
        Dim intNivel As Integer = 0
        For Each tok As claToken In lst
            If tok.EsOp("(") Then intNivel += 1
            If tok.EsOp(")") Then intNivel -= 1
            If intNivel = 0 AndAlso tok.EsOp(",") Then
                lstPartes.Add(Recorta(lstActual)) : lstActual = New List(Of claToken)
            Else
                lstActual.Add(tok)
            End If
        Next
        lstPartes.Add(Recorta(lstActual))
        Return lstPartes
    End Function

    Public Function Recorta(ByVal lst As List(Of claToken)) As List(Of claToken)
        Dim lstNueva As New List(Of claToken)(lst)
        While lstNueva.Count > 0 AndAlso lstNueva(0).Tipo = "e"c : lstNueva.RemoveAt(0) : End While
        While lstNueva.Count > 0 AndAlso lstNueva(lstNueva.Count - 1).Tipo = "e"c : lstNueva.RemoveAt(lstNueva.Count - 1) : End While
        Return lstNueva
    End Function

    ' Reescribe las expresiones de una sentencia: LEFT( pasa a izquierda(, CAST(x AS Image) a CAST(x AS BLOB),
    ' TOP (100) PERCENT se quita y los JOIN anidados llevan parentesis.
    Private Function Expresiones(ByVal lst As List(Of claToken)) As List(Of claToken)
        Dim lstNueva As New List(Of claToken)
        For i As Integer = 0 To lst.Count - 1
            Dim k As Integer = Sig(lst, i)
            If lst(i).Es("left") AndAlso k < lst.Count AndAlso lst(k).EsOp("(") Then
                lstNueva.Add(New claToken("w"c, "izquierda"))
            ElseIf lst(i).Es("image") AndAlso Ant(lst, i) >= 0 AndAlso lst(Ant(lst, i)).Es("as") Then
                lstNueva.Add(New claToken("w"c, "BLOB"))
            Else
                lstNueva.Add(lst(i))
            End If
        Next
        Return Juntas(Top(lstNueva))
    End Function

    ' FROM A RIGHT JOIN B LEFT JOIN C ON x ON y (JOIN anidado sin parentesis, que SQLite no lee)
    ' -> FROM A RIGHT JOIN (B LEFT JOIN C ON x) ON y.
    Private Function Juntas(ByVal lst As List(Of claToken)) As List(Of claToken)
        Dim intDesde As Integer = 0
        Do
            intDesde = lst.FindIndex(intDesde, Function(t) t.Es("from"))
            If intDesde < 0 Then Return lst
            Dim intNivel As Integer = 0, intFin As Integer = lst.Count
            For m As Integer = intDesde + 1 To lst.Count - 1
                If lst(m).EsOp("(") Then intNivel += 1
                If lst(m).EsOp(")") Then intNivel -= 1 : If intNivel < 0 Then intFin = m : Exit For
                If intNivel = 0 AndAlso lst(m).Es("where", "group", "order", "having") Then intFin = m : Exit For
            Next
            Dim arrT As List(Of claToken) = lst.GetRange(intDesde + 1, intFin - intDesde - 1).Where(Function(t) t.Tipo <> "e"c).ToList()
            If arrT.Any(Function(t) t.Es("join")) Then
                Dim p As Integer = 0
                Dim strDesde As String = " " & Fuente(arrT, p) & " "
                lst = lst.Take(intDesde + 1).Concat({New claToken("w"c, strDesde)}).Concat(lst.Skip(intFin)).ToList()
            End If
            intDesde += 1
        Loop
    End Function

    ' Largo de la union (INNER|LEFT|RIGHT [OUTER] JOIN) que empieza en p, 0 si no hay.
    Private Function Union(ByVal t As List(Of claToken), ByVal p As Integer) As Integer
        Dim q As Integer = p
        If q < t.Count AndAlso t(q).Es("inner", "left", "right") Then q += 1
        If q < t.Count AndAlso t(q).Es("outer") Then q += 1
        If q < t.Count AndAlso t(q).Es("join") Then Return q - p + 1
        Return 0
    End Function

    ' Tabla o condicion que empieza en p, hasta la siguiente union u ON (una subconsulta entre parentesis va entera).
    Private Function Tramo(ByVal t As List(Of claToken), ByRef p As Integer) As String
        Dim intIni As Integer = p
        While p < t.Count AndAlso Union(t, p) = 0 AndAlso Not t(p).Es("on")
            If t(p).EsOp("(") Then p = Cierra(t, p)
            p += 1
        End While
        Return String.Join(" ", t.Skip(intIni).Take(p - intIni).Select(Function(x) x.Texto))
    End Function

    Private Function Fuente(ByVal t As List(Of claToken), ByRef p As Integer) As String
        Dim str As String = Tramo(t, p)
        While p < t.Count
            Dim intU As Integer = Union(t, p)
            If intU > 0 Then
                Dim strOp As String = String.Join(" ", t.Skip(p).Take(intU).Select(Function(x) x.Texto)) : p += intU
                str &= " " & strOp & " " & Lado(t, p)
                If p < t.Count AndAlso t(p).Es("on") Then p += 1 : str &= " ON " & Tramo(t, p)
            Else
                Exit While
            End If
        End While
        Return str
    End Function

    Private Function Lado(ByVal t As List(Of claToken), ByRef p As Integer) As String
        Dim str As String = Tramo(t, p)
        While p < t.Count AndAlso Union(t, p) > 0
            Dim intU As Integer = Union(t, p)
            Dim strOp As String = String.Join(" ", t.Skip(p).Take(intU).Select(Function(x) x.Texto)) : p += intU
            str = "(" & str & " " & strOp & " " & Lado(t, p)
            If p < t.Count AndAlso t(p).Es("on") Then p += 1 : str &= " ON " & Tramo(t, p)
            str &= ")"
        End While
        Return str
    End Function

    ' SELECT TOP (100) PERCENT ... -> SELECT ...
    Private Function Top(ByVal lst As List(Of claToken)) As List(Of claToken)
        ' Every TOP ... PERCENT is removed whatever its number, so TOP (50) PERCENT here gives all
        ' rows, unlike SQL Server, which gives half of them.
        Dim i As Integer = lst.FindIndex(Function(t) t.Es("top"))
        If i < 0 Then Return lst
        Dim p As Integer = lst.FindIndex(i, Function(t) t.Es("percent"))
        lst.RemoveRange(i, p - i + 1)
        Return Top(lst)
    End Function

    ' Sentencia comun (SELECT, INSERT, UPDATE, DELETE, CREATE VIEW, DROP VIEW/TABLE).
    Public Function Traduce(ByVal lst As List(Of claToken)) As String
        Dim lstNueva As List(Of claToken) = Expresiones(lst)
        Dim k As Integer = Sig(lstNueva, -1)
        Dim j As Integer = Sig(lstNueva, k)
        If lstNueva(k).Es("delete") AndAlso j < lstNueva.Count AndAlso Not lstNueva(j).Es("from") Then
            lstNueva.Insert(j, New claToken("w"c, "FROM "))
        ElseIf lstNueva(k).Es("insert") AndAlso j < lstNueva.Count AndAlso Not lstNueva(j).Es("into") Then
            lstNueva.Insert(j, New claToken("w"c, "INTO "))
        End If
        Return Texto(lstNueva)
    End Function

    ' Definicion de una columna para SQLite.
    Public Function Columna(ByVal lst As List(Of claToken)) As String
        Dim k As Integer = Sig(lst, 0)       ' tipo
        Dim strTipo As String = lst(k).Palabra
        Dim intFinTipo As Integer = k
        Dim p As Integer = Sig(lst, k)
        If p < lst.Count AndAlso lst(p).EsOp("(") Then intFinTipo = Cierra(lst, p)
        Dim strDecl As String = strTipo & Texto(lst.GetRange(k + 1, intFinTipo - k)).Replace(" ", "").ToLowerInvariant()
        Dim lstResto As List(Of claToken) = lst.GetRange(intFinTipo + 1, lst.Count - intFinTipo - 1)
        Dim strExtra As String = ""
        Dim intIdent As Integer = lstResto.FindIndex(Function(t) t.Es("identity"))
        If intIdent >= 0 Then
            ' "int PRIMARY KEY IDENTITY"
            lstResto.RemoveAt(intIdent)
            Dim intPk As Integer = lstResto.FindIndex(Function(t) t.Es("primary"))
            If intPk >= 0 Then lstResto.RemoveRange(intPk, Sig(lstResto, intPk) - intPk + 1)
            strDecl = "INTEGER"
            strExtra = " PRIMARY KEY AUTOINCREMENT"
        Else
            Select Case strTipo
                ' Lengths such as char(3) or varchar(10) stay only in the type name: SQLite
                ' neither pads nor checks them, unlike SQL Server, which pads char to its length
                ' and by default refuses longer values.
                Case "char", "varchar", "text" : strExtra = " COLLATE SQLSRV"
                Case "datetime"
                    ' Afinidad TEXT: '20240115' no se vuelve numero y se compara como fecha.
                    strDecl = strTipo & " text" : strExtra = " COLLATE FECHA"
                ' Unlike SQL Server's exact decimal, REAL affinity stores values as floating point
                ' and enforces no precision or scale; decimal(18,2) becomes decimal real(18,2),
                ' which SQLite reads only for its affinity.
                Case "decimal"
                    ' Afinidad REAL: los importes enteros siguen siendo decimales en las sumas.
                    strDecl = strTipo & " real" & strDecl.Substring(strTipo.Length)
            End Select
        End If
        Return lst(0).Texto & " " & strDecl & strExtra & Texto(lstResto)
    End Function

    Public Function EsRestriccion(ByVal lst As List(Of claToken)) As Boolean
        Return lst.Count > 0 AndAlso lst(0).Es("primary")
    End Function

    ' Partes de CREATE TABLE nombre ( ... ): devuelve el nombre y las definiciones.
    Public Function PartesTabla(ByVal lst As List(Of claToken), ByRef strNombre As String) As List(Of List(Of claToken))
        Dim intAbre As Integer = lst.FindIndex(Function(t) t.EsOp("("))
        strNombre = lst(Ant(lst, intAbre)).Nombre
        Dim lstPartes As New List(Of List(Of claToken))
        For Each lstParte As List(Of claToken) In Comas(lst.GetRange(intAbre + 1, Cierra(lst, intAbre) - intAbre - 1))
            ' "col char(3) PRIMARY KEY (col)" sin coma: se separa la restriccion.
            Dim intPk As Integer = -1
            If Not EsRestriccion(lstParte) Then
                For m As Integer = 0 To lstParte.Count - 1
                    If lstParte(m).Es("primary") Then
                        Dim q As Integer = Sig(lstParte, Sig(lstParte, m))
                        If q < lstParte.Count AndAlso lstParte(q).EsOp("(") Then intPk = m
                    End If
                Next
            End If
            If intPk > 0 Then
                lstPartes.Add(Recorta(lstParte.GetRange(0, intPk)))
                lstPartes.Add(Recorta(lstParte.GetRange(intPk, lstParte.Count - intPk)))
            ElseIf lstParte.Count > 0 Then
                lstPartes.Add(lstParte)
            End If
        Next
        Return lstPartes
    End Function

    ' CREATE TABLE de SQL Server a SQLite: las columnas, luego las restricciones.
    Public Function TablaSqlite(ByVal strNombre As String, ByVal lstPartes As List(Of List(Of claToken))) As String
        Dim lstDefs As New List(Of String)
        lstDefs.AddRange(lstPartes.Where(Function(l) Not EsRestriccion(l)).Select(Function(l) Columna(l)))
        lstDefs.AddRange(lstPartes.Where(Function(l) EsRestriccion(l)).Select(Function(l) Texto(l)))
        Return "CREATE TABLE """ & strNombre & """ (" & String.Join(", ", lstDefs) & ")"
    End Function

End Module
