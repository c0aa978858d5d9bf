' Sustituto de SQL Server (que aqui no se puede tener): funciones de SQL Server que SQLite no tiene,
' registradas en cada conexion SQLite del sustituto:
' intercalacion SQLSRV (texto sin distinguir mayusculas ni espacios finales), FECHA (fechas en
' cualquiera de las formas que manda el programa), MONTH, YEAR, DAY, LEFT, RIGHT, LEN, GETDATE,
' CHARINDEX, SPACE, VARP y LIKE con las reglas de SQL Server.

Imports System.Text.RegularExpressions

Module modFunciones

    Public Const strFormatoFecha As String = "yyyy-MM-dd HH:mm:ss"
    Private ReadOnly arrFormatos() As String = {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd", "yyyyMMdd",
        "yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm",
        "M/d/yyyy", "M/d/yyyy H:mm:ss", "M/d/yyyy h:mm:ss tt", "M/d/yyyy H:mm", "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss",
        "d-MMM-yyyy", "d-MMM-yyyy HH:mm:ss", "MMM d yyyy", "MMM d yyyy h:mmtt"}

    ' Lee una fecha de SQL Server escrita en texto (formas 'yyyyMMdd', 'yyyy-MM-dd ...', 'MM/dd/yyyy' ...).
    Public Function LeeFecha(ByVal objValor As Object, ByRef datFecha As DateTime) As Boolean
        If TypeOf objValor Is DateTime Then datFecha = CType(objValor, DateTime) : Return True
        If Not TypeOf objValor Is String Then Return False
        Return DateTime.TryParseExact(CStr(objValor).Trim(), arrFormatos, CultureInfo.InvariantCulture,
                                      DateTimeStyles.AllowWhiteSpaces, datFecha)
    End Function

    ' Forma unica en que se guardan las fechas.
    Public Function NormalFecha(ByVal objValor As Object) As Object
        Dim datFecha As DateTime
        If LeeFecha(objValor, datFecha) Then Return datFecha.ToString(strFormatoFecha, CultureInfo.InvariantCulture)
        Return objValor
    End Function

    Public Sub RegistraFunciones()
        For Each typTipo As Type In GetType(modFunciones).Assembly.GetTypes()
            If typTipo.IsSubclassOf(GetType(SqliteFunction)) Then SqliteFunction.RegisterFunction(typTipo)
        Next
    End Sub

    Private Function Texto(ByVal objValor As Object) As String
        If objValor Is Nothing OrElse IsDBNull(objValor) Then Return Nothing
        If TypeOf objValor Is Double Then Return CDbl(objValor).ToString(CultureInfo.InvariantCulture)
        Return Convert.ToString(objValor, CultureInfo.InvariantCulture)
    End Function

    Private Function Nulo(ByVal objValor As Object) As Boolean
        Return objValor Is Nothing OrElse IsDBNull(objValor)
    End Function

    <SqliteFunction(Name:="SQLSRV", FuncType:=FunctionType.Collation)>
    Public Class claColSqlSrv
        Inherits SqliteFunction
        Public Overrides Function Compare(ByVal param1 As String, ByVal param2 As String) As Integer
            Return String.Compare(param1.TrimEnd(" "c), param2.TrimEnd(" "c), CultureInfo.InvariantCulture, CompareOptions.IgnoreCase)
        End Function
    End Class

    <SqliteFunction(Name:="FECHA", FuncType:=FunctionType.Collation)>
    Public Class claColFecha
        Inherits SqliteFunction
        Public Overrides Function Compare(ByVal param1 As String, ByVal param2 As String) As Integer
            Return String.CompareOrdinal(CStr(NormalFecha(param1)), CStr(NormalFecha(param2)))
        End Function
    End Class

    <SqliteFunction(Name:="fecha", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class claFecha
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Return NormalFecha(args(0))
        End Function
    End Class

    Private Function ParteFecha(ByVal objValor As Object, ByVal strParte As String) As Object
        Dim datFecha As DateTime
        If Not LeeFecha(objValor, datFecha) Then Return DBNull.Value
        Select Case strParte
            Case "m" : Return CLng(datFecha.Month)
            Case "y" : Return CLng(datFecha.Year)
            Case Else : Return CLng(datFecha.Day)
        End Select
    End Function

    <SqliteFunction(Name:="month", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class claMonth
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Return ParteFecha(args(0), "m")
        End Function
    End Class

    <SqliteFunction(Name:="year", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class claYear
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Return ParteFecha(args(0), "y")
        End Function
    End Class

    <SqliteFunction(Name:="day", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class claDay
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Return ParteFecha(args(0), "d")
        End Function
    End Class

    <SqliteFunction(Name:="getdate", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Public Class claGetDate
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Return Now.ToString(strFormatoFecha, CultureInfo.InvariantCulture)
        End Function
    End Class

    ' LEFT y RIGHT son palabras reservadas en SQLite: el traductor las cambia por izquierda/derecha.
    <SqliteFunction(Name:="izquierda", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public Class claLeft
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim strTexto As String = Texto(args(0))
            If strTexto Is Nothing OrElse Nulo(args(1)) Then Return DBNull.Value
            Return strTexto.Substring(0, Math.Max(0, Math.Min(CInt(args(1)), strTexto.Length)))
        End Function
    End Class

    <SqliteFunction(Name:="derecha", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public Class claRight
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim strTexto As String = Texto(args(0))
            If strTexto Is Nothing OrElse Nulo(args(1)) Then Return DBNull.Value
            Dim intCan As Integer = Math.Max(0, Math.Min(CInt(args(1)), strTexto.Length))
            Return strTexto.Substring(strTexto.Length - intCan)
        End Function
    End Class

    ' LEN no cuenta los espacios finales.
    <SqliteFunction(Name:="len", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class claLen
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim strTexto As String = Texto(args(0))
            If strTexto Is Nothing Then Return DBNull.Value
            Return CLng(strTexto.TrimEnd(" "c).Length)
        End Function
    End Class

    <SqliteFunction(Name:="charindex", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public Class claCharIndex
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If Nulo(args(0)) OrElse Nulo(args(1)) Then Return DBNull.Value
            Return CLng(Texto(args(1)).IndexOf(Texto(args(0)), StringComparison.OrdinalIgnoreCase) + 1)
        End Function
    End Class

    <SqliteFunction(Name:="space", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class claSpace
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If Nulo(args(0)) Then Return DBNull.Value
            Return New String(" "c, Math.Max(0, CInt(args(0))))
        End Function
    End Class

    ' VARP: varianza de la poblacion.
    <SqliteFunction(Name:="varp", Arguments:=1, FuncType:=FunctionType.Aggregate)>
    Public Class claVarP
        Inherits SqliteFunction
        Public Overrides Sub [Step](ByVal args() As Object, ByVal stepNumber As Integer, ByRef contextData As Object)
            If contextData Is Nothing Then contextData = New List(Of Double)
            If Not Nulo(args(0)) Then CType(contextData, List(Of Double)).Add(Convert.ToDouble(args(0), CultureInfo.InvariantCulture))
        End Sub
        Public Overrides Function Final(ByVal contextData As Object) As Object
            Dim lstValores As List(Of Double) = TryCast(contextData, List(Of Double))
            If lstValores Is Nothing OrElse lstValores.Count = 0 Then Return DBNull.Value
            Dim dblMedia As Double = lstValores.Average()
            Return lstValores.Sum(Function(d) (d - dblMedia) * (d - dblMedia)) / lstValores.Count
        End Function
    End Class

    ' LIKE de SQL Server: sin distinguir mayusculas, clases [..], espacios finales del valor ignorados.
    ' SQLite llama like(patron, valor).
    <SqliteFunction(Name:="like", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public Class claLike
        Inherits SqliteFunction
        Private Shared ReadOnly dicPatrones As New Dictionary(Of String, Regex)
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If Nulo(args(0)) OrElse Nulo(args(1)) Then Return DBNull.Value
            Dim strPatron As String = Texto(args(0)), strValor As String = Texto(args(1))
            Dim rgxPatron As Regex = Nothing
            SyncLock dicPatrones
                If Not dicPatrones.TryGetValue(strPatron, rgxPatron) Then
                    Dim sbRegex As New StringBuilder("^")
                    Dim intPos As Integer = 0
                    While intPos < strPatron.Length
                        Dim chrCar As Char = strPatron(intPos)
                        If chrCar = "%"c Then
                            sbRegex.Append(".*")
                        ElseIf chrCar = "_"c Then
                            sbRegex.Append(".")
                        ElseIf chrCar = "["c AndAlso strPatron.IndexOf("]"c, intPos + 1) > intPos Then
                            Dim intFin As Integer = strPatron.IndexOf("]"c, intPos + 1)
                            Dim strClase As String = strPatron.Substring(intPos + 1, intFin - intPos - 1)
                            If strClase.StartsWith("^") Then strClase = "^" & strClase.Substring(1).Replace("\", "\\").Replace("[", "\[") Else strClase = strClase.Replace("\", "\\").Replace("[", "\[")
                            sbRegex.Append("[" & strClase & "]")
                            intPos = intFin
                        Else
                            sbRegex.Append(Regex.Escape(chrCar.ToString()))
                        End If
                        intPos += 1
                    End While
                    sbRegex.Append("$")
                    rgxPatron = New Regex(sbRegex.ToString(), RegexOptions.IgnoreCase Or RegexOptions.Singleline Or RegexOptions.CultureInvariant)
                    dicPatrones(strPatron) = rgxPatron
                End If
            End SyncLock
            Return If(rgxPatron.IsMatch(strValor) OrElse rgxPatron.IsMatch(strValor.TrimEnd(" "c)), 1L, 0L)
        End Function
    End Class

End Module
