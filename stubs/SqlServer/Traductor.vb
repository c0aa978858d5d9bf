' Sustituto de SQL Server (que aqui no se puede tener): traduccion de T-SQL a SQLite, solo donde SQLite difiere y solo para
' las formas que manda el programa (TOP, CAST/CONVERT, LEFT/RIGHT, ISNULL, dbo., N'..', + de textos,
' DELETE/INSERT sin FROM/INTO, tipos e IDENTITY de CREATE TABLE).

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

    Private ReadOnly arrOpciones() As String = {"fmtonly", "nocount", "no_browsetable", "ansi_nulls", "ansi_padding", "ansi_warnings", "ansi_null_dflt_on",
        "quoted_identifier", "concat_null_yields_null", "arithabort", "textsize", "dateformat", "identity_insert", "transaction", "xact_abort",
        "language", "datefirst", "implicit_transactions", "cursor_close_on_commit", "lock_timeout", "deadlock_priority", "rowcount", "numeric_roundabort"}
    Private ReadOnly arrInicios() As String = {"create", "alter", "drop", "insert", "update", "delete", "exec", "execute", "use", "dbcc", "truncate", "print"}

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
            ElseIf c = "/"c AndAlso j < n AndAlso strTexto(j) = "*"c Then
                j = strTexto.IndexOf("*/", j + 1)
                j = If(j < 0, n, j + 2)
                lstTokens.Add(New claToken("e"c, " "))
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso j < n AndAlso strTexto(j) = "'"c) Then
                Dim intIni As Integer = If(c = "'"c, i, i + 1)
                j = intIni + 1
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
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                While j < n AndAlso (Char.IsLetterOrDigit(strTexto(j)) OrElse "_#$".IndexOf(strTexto(j)) >= 0) : j += 1 : End While
                lstTokens.Add(New claToken("w"c, strTexto.Substring(i, j - i)))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso j < n AndAlso Char.IsDigit(strTexto(j))) Then
                While j < n AndAlso (Char.IsDigit(strTexto(j)) OrElse strTexto(j) = "."c) : j += 1 : End While
                lstTokens.Add(New claToken("n"c, strTexto.Substring(i, j - i)))
            ElseIf c = "@"c Then
                While j < n AndAlso (Char.IsLetterOrDigit(strTexto(j)) OrElse "_#$@".IndexOf(strTexto(j)) >= 0) : j += 1 : End While
                lstTokens.Add(New claToken("v"c, strTexto.Substring(i, j - i)))
            Else
                If j < n AndAlso {">=", "<=", "<>", "!=", "||", "!<", "!>"}.Contains(strTexto.Substring(i, 2)) Then j += 1
                lstTokens.Add(New claToken("o"c, strTexto.Substring(i, j - i)))
            End If
            i = j
        End While
        Return lstTokens
    End Function

    ' Parte un lote en sentencias: en ';' y en una palabra de inicio al comienzo de una linea.
    ' CREATE PROCEDURE toma el resto del lote.
    Public Function Divide(ByVal strLote As String) As List(Of List(Of claToken))
        Dim lstSentencias As New List(Of List(Of claToken))
        Dim lstActual As New List(Of claToken)
        Dim intNivel As Integer = 0
        Dim tokAnterior As claToken = Nothing
        Dim lstTok As List(Of claToken) = Lexico(strLote)
        For i As Integer = 0 To lstTok.Count - 1
            Dim tok As claToken = lstTok(i)
            Dim bolProc As Boolean = EsProcedimiento(lstActual)
            If tok.EsOp("(") Then intNivel += 1
            If tok.EsOp(")") Then intNivel -= 1
            If Not bolProc AndAlso intNivel <= 0 AndAlso tok.EsOp(";") Then
                Agrega(lstSentencias, lstActual) : lstActual = New List(Of claToken)
            Else
                Dim bolSet As Boolean = tok.Es("set") AndAlso i + 2 < lstTok.Count AndAlso lstTok(i + 2).Es(arrOpciones)
                If Not bolProc AndAlso intNivel <= 0 AndAlso lstActual.Count > 0 AndAlso (bolSet OrElse (tok.Tipo = "w"c AndAlso arrInicios.Contains(tok.Palabra) AndAlso
                   tokAnterior IsNot Nothing AndAlso tokAnterior.Tipo = "e"c AndAlso tokAnterior.Texto.Contains(vbLf))) Then
                    Agrega(lstSentencias, lstActual) : lstActual = New List(Of claToken)
                End If
                lstActual.Add(tok)
            End If
            tokAnterior = tok
        Next
        Agrega(lstSentencias, lstActual)
        Return lstSentencias
    End Function

    Private Function EsProcedimiento(ByVal lst As List(Of claToken)) As Boolean
        Dim lstPal As List(Of String) = lst.Where(Function(t) t.Tipo <> "e"c).Take(2).Select(Function(t) t.Palabra).ToList()
        Return lstPal.Count = 2 AndAlso (lstPal(0) = "create" OrElse lstPal(0) = "alter") AndAlso (lstPal(1) = "proc" OrElse lstPal(1) = "procedure")
    End Function

    Private Sub Agrega(ByVal lstSentencias As List(Of List(Of claToken)), ByVal lst As List(Of claToken))
        While lst.Count > 0 AndAlso lst(0).Tipo = "e"c : lst.RemoveAt(0) : End While
        While lst.Count > 0 AndAlso lst(lst.Count - 1).Tipo = "e"c : lst.RemoveAt(lst.Count - 1) : End While
        If lst.Count > 0 Then lstSentencias.Add(lst)
    End Sub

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

    ' Tipo de SQLite para CAST/CONVERT; "fecha" si es una fecha.
    Private Function TipoCast(ByVal strTipo As String) As String
        Select Case strTipo
            Case "image", "varbinary", "binary" : Return "BLOB"
            Case "char", "varchar", "nchar", "nvarchar", "text", "ntext" : Return "TEXT"
            Case "int", "bigint", "smallint", "tinyint", "bit" : Return "INTEGER"
            Case "datetime", "smalldatetime", "date", "datetime2" : Return "fecha"
            Case Else : Return "REAL"
        End Select
    End Function

    ' Reescribe las expresiones de una sentencia. hsTexto: nombres de columnas de texto de la base.
    Public Function Expresiones(ByVal lst As List(Of claToken), ByVal hsTexto As HashSet(Of String)) As List(Of claToken)
        Dim lstNueva As New List(Of claToken)
        Dim i As Integer = 0
        While i < lst.Count
            Dim tok As claToken = lst(i)
            Dim k As Integer = Sig(lst, i)
            Dim bolParen As Boolean = k < lst.Count AndAlso lst(k).EsOp("(")
            If tok.Es("dbo") AndAlso k < lst.Count AndAlso lst(k).EsOp(".") Then
                i = k + 1 : Continue While
            ElseIf tok.Es("isnull") AndAlso bolParen Then
                lstNueva.Add(New claToken("w"c, "ifnull"))
            ElseIf tok.Es("left") AndAlso bolParen Then
                lstNueva.Add(New claToken("w"c, "izquierda"))
            ElseIf tok.Es("right") AndAlso bolParen Then
                lstNueva.Add(New claToken("w"c, "derecha"))
            ElseIf tok.Es("scope_identity") AndAlso bolParen Then
                lstNueva.Add(New claToken("w"c, "last_insert_rowid"))
            ElseIf tok.Tipo = "v"c AndAlso tok.Texto.ToLowerInvariant() = "@@identity" Then
                lstNueva.Add(New claToken("w"c, "last_insert_rowid()"))
            ElseIf tok.Tipo = "v"c AndAlso tok.Texto.ToLowerInvariant() = "@@rowcount" Then
                lstNueva.Add(New claToken("w"c, "changes()"))
            ElseIf tok.Es("cast", "convert") AndAlso bolParen Then
                Dim intFin As Integer = Cierra(lst, k)
                Dim lstDentro As List(Of claToken) = lst.GetRange(k + 1, intFin - k - 1)
                Dim lstExpr As List(Of claToken), strTipo As String
                If tok.Es("cast") Then
                    Dim intAs As Integer = -1, intNivel As Integer = 0
                    For m As Integer = 0 To lstDentro.Count - 1
                        If lstDentro(m).EsOp("(") Then intNivel += 1
                        If lstDentro(m).EsOp(")") Then intNivel -= 1
                        If intNivel = 0 AndAlso lstDentro(m).Es("as") Then intAs = m
                    Next
                    lstExpr = lstDentro.GetRange(0, intAs)
                    strTipo = lstDentro(Sig(lstDentro, intAs)).Palabra
                Else
                    Dim lstPartes As List(Of List(Of claToken)) = Comas(lstDentro)
                    lstExpr = lstPartes(1)
                    strTipo = lstPartes(0)(0).Palabra
                End If
                Dim strExpr As String = Texto(Expresiones(lstExpr, hsTexto))
                strTipo = TipoCast(strTipo)
                lstNueva.Add(New claToken("w"c, If(strTipo = "fecha", "fecha(" & strExpr & ")", "CAST(" & strExpr & " AS " & strTipo & ")")))
                i = intFin + 1 : Continue While
            ElseIf tok.EsOp("+") Then
                Dim a As Integer = Ant(lst, i)
                If (a >= 0 AndAlso EsTexto(lst(a), hsTexto)) OrElse (k < lst.Count AndAlso EsTexto(lst(k), hsTexto)) Then
                    lstNueva.Add(New claToken("o"c, "||"))
                Else
                    lstNueva.Add(tok)
                End If
            Else
                lstNueva.Add(tok)
            End If
            i += 1
        End While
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
                If intNivel = 0 AndAlso lst(m).Es("where", "group", "order", "having", "union", "limit", "except", "intersect") Then intFin = m : Exit For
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

    ' Largo de la union (INNER|LEFT|RIGHT|FULL|CROSS [OUTER] JOIN) que empieza en p, 0 si no hay.
    Private Function Union(ByVal t As List(Of claToken), ByVal p As Integer) As Integer
        Dim q As Integer = p
        If q < t.Count AndAlso t(q).Es("inner", "left", "right", "full", "cross") Then q += 1
        If q < t.Count AndAlso t(q).Es("outer") Then q += 1
        If q < t.Count AndAlso t(q).Es("join") Then Return q - p + 1
        Return 0
    End Function

    Private Function Tramo(ByVal t As List(Of claToken), ByRef p As Integer, ByVal bolCondicion As Boolean) As String
        Dim intIni As Integer = p
        While p < t.Count AndAlso Union(t, p) = 0 AndAlso Not t(p).Es("on") AndAlso Not t(p).EsOp(",")
            If t(p).EsOp("(") Then p = Cierra(t, p)
            p += 1
            If Not bolCondicion AndAlso p < t.Count AndAlso t(p).EsOp(".") Then p += 1 : If p < t.Count Then p += 1
        End While
        Return String.Join(" ", t.Skip(intIni).Take(p - intIni).Select(Function(x) x.Texto))
    End Function

    Private Function Fuente(ByVal t As List(Of claToken), ByRef p As Integer) As String
        Dim str As String = Tramo(t, p, False)
        While p < t.Count
            Dim intU As Integer = Union(t, p)
            If t(p).EsOp(",") Then
                p += 1 : str &= ", " & Tramo(t, p, False)
            ElseIf intU > 0 Then
                Dim strOp As String = String.Join(" ", t.Skip(p).Take(intU).Select(Function(x) x.Texto)) : p += intU
                str &= " " & strOp & " " & Lado(t, p)
                If p < t.Count AndAlso t(p).Es("on") Then p += 1 : str &= " ON " & Tramo(t, p, True)
            Else
                Exit While
            End If
        End While
        Return str
    End Function

    Private Function Lado(ByVal t As List(Of claToken), ByRef p As Integer) As String
        Dim str As String = Tramo(t, p, False)
        While p < t.Count AndAlso Union(t, p) > 0
            Dim intU As Integer = Union(t, p)
            Dim strOp As String = String.Join(" ", t.Skip(p).Take(intU).Select(Function(x) x.Texto)) : p += intU
            str = "(" & str & " " & strOp & " " & Lado(t, p)
            If p < t.Count AndAlso t(p).Es("on") Then p += 1 : str &= " ON " & Tramo(t, p, True)
            str &= ")"
        End While
        Return str
    End Function

    Private Function EsTexto(ByVal tok As claToken, ByVal hsTexto As HashSet(Of String)) As Boolean
        Return tok.Tipo = "s"c OrElse (tok.Tipo = "w"c AndAlso hsTexto IsNot Nothing AndAlso hsTexto.Contains(tok.Palabra))
    End Function

    ' SELECT TOP n ... -> SELECT ... LIMIT n; TOP (100) PERCENT se quita.
    Private Function Top(ByVal lst As List(Of claToken)) As List(Of claToken)
        For i As Integer = 0 To lst.Count - 1
            If Not lst(i).Es("top") Then Continue For
            Dim a As Integer = Ant(lst, i)
            If a < 0 OrElse Not lst(a).Es("select", "distinct", "all") Then Continue For
            Dim k As Integer = Sig(lst, i), intFin As Integer, strCan As String
            If k < lst.Count AndAlso lst(k).EsOp("(") Then
                intFin = Cierra(lst, k)
                strCan = Texto(lst.GetRange(k + 1, intFin - k - 1)).Trim()
            Else
                intFin = k
                strCan = lst(k).Texto
            End If
            Dim bolPorciento As Boolean = False
            Dim p As Integer = Sig(lst, intFin)
            If p < lst.Count AndAlso lst(p).Es("percent") Then intFin = p : bolPorciento = True
            ' Fin de esta SELECT: el parentesis que cierra su nivel o el final.
            Dim intNivel As Integer = 0, intCierre As Integer = lst.Count
            For m As Integer = intFin + 1 To lst.Count - 1
                If lst(m).EsOp("(") Then intNivel += 1
                If lst(m).EsOp(")") Then intNivel -= 1 : If intNivel < 0 Then intCierre = m : Exit For
            Next
            Dim lstNueva As New List(Of claToken)(lst.GetRange(0, i))
            lstNueva.AddRange(lst.GetRange(intFin + 1, intCierre - intFin - 1))
            If Not bolPorciento Then lstNueva.Add(New claToken("w"c, " LIMIT " & strCan & " "))
            lstNueva.AddRange(lst.GetRange(intCierre, lst.Count - intCierre))
            Return Top(lstNueva)
        Next
        Return lst
    End Function

    ' Sentencia comun (SELECT, INSERT, UPDATE, DELETE, CREATE VIEW/INDEX, DROP ...).
    Public Function Traduce(ByVal lst As List(Of claToken), ByVal hsTexto As HashSet(Of String)) As String
        Dim lstNueva As List(Of claToken) = Expresiones(lst, hsTexto)
        Dim k As Integer = Sig(lstNueva, -1)
        Dim j As Integer = Sig(lstNueva, k)
        If lstNueva(k).Es("delete") AndAlso j < lstNueva.Count AndAlso Not lstNueva(j).Es("from") Then
            lstNueva.Insert(j, New claToken("w"c, "FROM "))
        ElseIf lstNueva(k).Es("insert") AndAlso j < lstNueva.Count AndAlso Not lstNueva(j).Es("into") Then
            lstNueva.Insert(j, New claToken("w"c, "INTO "))
        ElseIf lstNueva(k).Es("create") Then
            ' CREATE [UNIQUE] [NONCLUSTERED] INDEX ... ON [PRIMARY]
            lstNueva.RemoveAll(Function(t) t.Es("clustered", "nonclustered"))
        End If
        Return Texto(lstNueva)
    End Function

    ' Definicion de una columna para SQLite. strIdentidad recibe el nombre si es IDENTITY.
    Public Function Columna(ByVal lst As List(Of claToken), ByRef strIdentidad As String) As String
        Dim lstCol As New List(Of claToken)(lst)
        lstCol.RemoveAll(Function(t) t.Es("clustered", "nonclustered", "rowguidcol"))
        Dim k As Integer = Sig(lstCol, 0)       ' tipo
        Dim strTipo As String = lstCol(k).Palabra
        Dim intFinTipo As Integer = k
        Dim p As Integer = Sig(lstCol, k)
        If p < lstCol.Count AndAlso lstCol(p).EsOp("(") Then intFinTipo = Cierra(lstCol, p)
        Dim strDecl As String = strTipo & Texto(lstCol.GetRange(k + 1, intFinTipo - k)).Replace(" ", "").ToLowerInvariant().Replace("max", "2147483647")
        Dim lstResto As List(Of claToken) = lstCol.GetRange(intFinTipo + 1, lstCol.Count - intFinTipo - 1)
        ' COLLATE de SQL Server fuera; se pone la intercalacion propia.
        Dim c As Integer = lstResto.FindIndex(Function(t) t.Es("collate"))
        If c >= 0 Then lstResto.RemoveRange(c, Sig(lstResto, c) - c + 1)
        ' DEFAULT (getdate())
        Dim d As Integer = lstResto.FindIndex(Function(t) t.Es("default"))
        If d >= 0 AndAlso Texto(lstResto.Skip(d)).ToLowerInvariant().Contains("getdate") Then
            Dim e As Integer = Sig(lstResto, d)
            Dim f As Integer = If(lstResto(e).EsOp("("), Cierra(lstResto, e), Sig(lstResto, Sig(lstResto, e)))
            lstResto.RemoveRange(e, f - e + 1)
            lstResto.Insert(e, New claToken("w"c, "(datetime('now', 'localtime'))"))
        End If
        Dim strExtra As String = ""
        Dim intIdent As Integer = lstResto.FindIndex(Function(t) t.Es("identity"))
        If intIdent >= 0 Then
            Dim f As Integer = Sig(lstResto, intIdent)
            If f < lstResto.Count AndAlso lstResto(f).EsOp("(") Then lstResto.RemoveRange(intIdent, Cierra(lstResto, f) - intIdent + 1) Else lstResto.RemoveAt(intIdent)
            Dim intPk As Integer = lstResto.FindIndex(Function(t) t.Es("primary"))
            If intPk >= 0 Then lstResto.RemoveRange(intPk, Sig(lstResto, intPk) - intPk + 1)
            strIdentidad = lstCol(0).Nombre
            strDecl = "INTEGER"
            strExtra = " PRIMARY KEY AUTOINCREMENT"
        Else
            Select Case strTipo
                Case "char", "varchar", "nchar", "nvarchar", "text", "ntext", "sysname" : strExtra = " COLLATE SQLSRV"
                Case "datetime", "smalldatetime", "date", "datetime2"
                    ' Afinidad TEXT: '20240115' no se vuelve numero y se compara como fecha.
                    strDecl = strTipo & " text" : strExtra = " COLLATE FECHA"
                Case "decimal", "numeric", "money", "smallmoney"
                    ' Afinidad REAL: los importes enteros siguen siendo decimales en las sumas.
                    strDecl = strTipo & " real" & strDecl.Substring(strTipo.Length)
            End Select
        End If
        Return lstCol(0).Texto & " " & strDecl & strExtra & Texto(lstResto)
    End Function

    Public Function EsRestriccion(ByVal lst As List(Of claToken)) As Boolean
        Return lst.Count > 0 AndAlso lst(0).Es("constraint", "primary", "unique", "check", "foreign")
    End Function

    ' Partes de CREATE TABLE nombre ( ... ): devuelve el nombre y las definiciones.
    Public Function PartesTabla(ByVal lst As List(Of claToken), ByRef strNombre As String) As List(Of List(Of claToken))
        Dim intAbre As Integer = lst.FindIndex(Function(t) t.EsOp("("))
        Dim lstNombre As List(Of claToken) = lst.GetRange(0, intAbre).Where(Function(t) t.Tipo = "w"c).ToList()
        strNombre = lstNombre(lstNombre.Count - 1).Nombre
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
                If intPk > 0 Then
                    Dim a As Integer = Ant(lstParte, Ant(lstParte, intPk))
                    If a >= 0 AndAlso lstParte(a).Es("constraint") Then intPk = a
                End If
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

    ' CREATE TABLE de SQL Server a SQLite.
    Public Function TablaSqlite(ByVal strNombre As String, ByVal lstPartes As List(Of List(Of claToken))) As String
        Dim lstDefs As New List(Of String)
        Dim strIdentidad As String = Nothing
        For Each lstParte As List(Of claToken) In lstPartes
            If Not EsRestriccion(lstParte) Then lstDefs.Add(Columna(lstParte, strIdentidad))
        Next
        For Each lstParte As List(Of claToken) In lstPartes
            If Not EsRestriccion(lstParte) Then Continue For
            Dim lstLimpia As New List(Of claToken)(lstParte)
            lstLimpia.RemoveAll(Function(t) t.Es("clustered", "nonclustered"))
            ' WITH (...) y ON [PRIMARY] de las restricciones fuera.
            Dim w As Integer = lstLimpia.FindIndex(Function(t) t.Es("with", "on"))
            If w > 0 Then lstLimpia = lstLimpia.GetRange(0, w)
            Dim intPk As Integer = lstLimpia.FindIndex(Function(t) t.Es("primary"))
            If strIdentidad IsNot Nothing AndAlso intPk >= 0 Then
                Dim intAbre As Integer = lstLimpia.FindIndex(Function(t) t.EsOp("("))
                Dim lstCols As List(Of List(Of claToken)) = Comas(lstLimpia.GetRange(intAbre + 1, Cierra(lstLimpia, intAbre) - intAbre - 1))
                If lstCols.Count = 1 AndAlso lstCols(0)(0).Palabra = strIdentidad.ToLowerInvariant() Then Continue For
                lstLimpia(intPk) = New claToken("w"c, "UNIQUE")
                lstLimpia.RemoveAt(Sig(lstLimpia, intPk))
            End If
            lstDefs.Add(Texto(Recorta(lstLimpia)))
        Next
        Return "CREATE TABLE """ & strNombre & """ (" & String.Join(", ", lstDefs) & ")"
    End Function

End Module
