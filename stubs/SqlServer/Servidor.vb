' Sustituto de Microsoft SQL Server (un servidor que no se puede tener en esta maquina).
' Escucha en 127.0.0.1 en el puerto dado y habla el TDS que necesita el SqlClient de Mono; cada
' sentencia la hace SQLite (Mono.Data.Sqlite), un archivo <base>.db por base de datos en la carpeta
' de datos. Nada de respuestas fijas: todo resultado sale de SQLite.
'
' Uso: mono SqlServer.exe <puerto> <carpeta de datos> [base=script.sql ...]
'   base=script.sql: al arrancar, si la base no tiene archivo, la crea y corre el script de T-SQL
'   (lotes separados por lineas GO) por el mismo camino que las sentencias de los clientes.
' SQLSERVER_TRAZA=1 escribe cada sentencia y su traduccion en stderr.

Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading

Module modServidor

    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("Uso: mono SqlServer.exe <puerto> <carpeta de datos> [base=script.sql ...]")
            Return 2
        End If
        Dim intPuerto As Integer = CInt(args(0))
        strCarpeta = Path.GetFullPath(args(1))
        Directory.CreateDirectory(strCarpeta)
        RegistraFunciones()

        For Each strArg As String In args.Skip(2)
            Dim intIgual As Integer = strArg.IndexOf("="c)
            Dim strBase As String = strArg.Substring(0, intIgual)
            Dim strScript As String = strArg.Substring(intIgual + 1)
            If Existe(strBase) Then Continue For
            CreaBase(strBase)
            Dim est As New claEstado With {.Base = strBase}
            Dim intErrores As Integer = 0
            For Each strLote As String In Regex.Split(File.ReadAllText(strScript), "^\s*GO\s*;?\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                If strLote.Trim() = "" Then Continue For
                Dim errSql As claErrorSql = Nothing
                EjecutaLote(est, strLote, Nothing, errSql)
                If errSql IsNot Nothing Then
                    intErrores += 1
                    Console.Error.WriteLine(strScript & ": error " & errSql.Numero & ": " & errSql.Message & vbLf & "  en: " & strLote.Trim())
                End If
            Next
            Console.WriteLine("Base " & strBase & " creada con " & strScript & If(intErrores > 0, " (" & intErrores & " errores)", ""))
        Next

        Dim lsnServidor As New TcpListener(IPAddress.Loopback, intPuerto)
        lsnServidor.Start()
        Console.WriteLine("SqlServer escuchando en 127.0.0.1:" & intPuerto & ", datos en " & strCarpeta)
        Do
            Dim cli As TcpClient = lsnServidor.AcceptTcpClient()
            cli.NoDelay = True
            Dim thr As New Thread(AddressOf New claSesion(cli).Atiende)
            thr.IsBackground = True
            thr.Start()
        Loop
    End Function

End Module
