' Sustituto de SQL Server (que aqui no se puede tener): funciones de SQL Server que SQLite no tiene,
' registradas en cada conexion SQLite del sustituto:
' intercalacion SQLSRV (texto sin distinguir mayusculas ni espacios finales), FECHA (fechas en
' las formas que manda el programa), MONTH, LEFT, LEN y VARP.

Module modFunciones

    Public Const strFormatoFecha As String = "yyyy-MM-dd HH:mm:ss"
    Private ReadOnly arrFormatos() As String = {strFormatoFecha, "yyyyMMdd"}

    ' Lee una fecha escrita en texto: la forma en que se guardan o 'yyyyMMdd'.
    Public Function LeeFecha(ByVal objValor As Object, ByRef datFecha As DateTime) As Boolean
        If TypeOf objValor Is DateTime Then datFecha = CType(objValor, DateTime) : Return True
        If Not TypeOf objValor Is String Then Return False
        ' Only these two text forms are read, so any other date text counts as unreadable in this
        ' stub, unlike SQL Server, which converts many other date string forms.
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

    <SqliteFunction(Name:="month", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class claMonth
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim datFecha As DateTime
            ' Unreadable date text gives NULL in this stub, unlike SQL Server, where MONTH raises
            ' a conversion error.
            If Not LeeFecha(args(0), datFecha) Then Return DBNull.Value
            Return CLng(datFecha.Month)
        End Function
    End Class

    ' LEFT es palabra reservada en SQLite: el traductor la cambia por izquierda.
    <SqliteFunction(Name:="izquierda", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public Class claLeft
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim strTexto As String = Texto(args(0))
            If strTexto Is Nothing OrElse Nulo(args(1)) Then Return DBNull.Value
            ' A negative length is clamped to zero and gives an empty string in this stub, unlike
            ' SQL Server, whose LEFT raises an invalid length error.
            Return strTexto.Substring(0, Math.Max(0, Math.Min(CInt(args(1)), strTexto.Length)))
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

End Module
