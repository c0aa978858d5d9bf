' Sustituto de SQL Server (que aqui no se puede tener): una conexion de cliente y el protocolo TDS 7.4 (MS-TDS) que usa el
' SqlClient de Mono: PRELOGIN sin cifrado, LOGIN7, lotes SQL, RPC sp_executesql con parametros,
' y las respuestas COLMETADATA/ROW/DONE/ERROR/ENVCHANGE/LOGINACK.

Imports System.Net.Sockets

Friend Class claSesion

    Private ReadOnly cliente As TcpClient
    Private ReadOnly flujo As NetworkStream
    Private ReadOnly est As New claEstado
    Private intPaquete As Integer = 4096
    Private ReadOnly arrColacion() As Byte = {&H9, &H4, &HD0, &H0, &H34}   ' Latin1_General CI_AS, LCID 1033
    Private Shared ReadOnly datBase As New DateTime(1900, 1, 1)

    Public Sub New(ByVal cli As TcpClient)
        cliente = cli
        flujo = cli.GetStream()
    End Sub

    Public Sub Atiende()
        Try
            Do
                Dim bytTipo As Byte
                Dim arrDatos() As Byte = LeeMensaje(bytTipo)
                If arrDatos Is Nothing Then Exit Do
                Select Case bytTipo
                    ' The client's PRELOGIN payload is ignored and the same fixed options are sent
                    ' back every time, so encryption is never negotiated. SQL Server reads the
                    ' client's options and can switch to TLS.
                    Case &H12 : Prelogin()
                    Case &H10 : If Not Login(arrDatos) Then Exit Do
                    ' Batches and RPCs are answered even when no LOGIN7 has succeeded, using
                    ' whatever database est already holds. SQL Server refuses requests on a
                    ' connection that has not logged in.
                    Case &H1 : Lote(arrDatos)
                    Case &H3 : Rpc(arrDatos)
                    ' Attention only gets a DONE with the attention flag (0x20). Each request has
                    ' already run to completion before the next message is read, so nothing is
                    ' left to cancel here, whereas SQL Server stops the request that is running.
                    Case &H6
                        Dim ms As New MemoryStream
                        Done(ms, &HFD, &H20, 0, 0)
                        Envia(ms)
                End Select
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine("SqlServer: " & ex.ToString())
        Finally
            cliente.Close()
        End Try
    End Sub

    ' ---- paquetes ----

    Private Sub LeeExacto(ByVal arr() As Byte, ByVal intCan As Integer)
        Dim intLeidos As Integer = 0
        While intLeidos < intCan
            Dim n As Integer = flujo.Read(arr, intLeidos, intCan - intLeidos)
            If n <= 0 Then Throw New IOException("conexion cerrada")
            intLeidos += n
        End While
    End Sub

    Private Function LeeMensaje(ByRef bytTipo As Byte) As Byte()
        Dim ms As New MemoryStream
        Dim arrCab(7) As Byte
        Do
            Try
                LeeExacto(arrCab, 8)
            Catch ex As IOException
                Return Nothing
            End Try
            bytTipo = arrCab(0)
            Dim intLargo As Integer = (CInt(arrCab(2)) << 8) Or arrCab(3)
            Dim arr(intLargo - 9) As Byte
            LeeExacto(arr, intLargo - 8)
            ms.Write(arr, 0, arr.Length)
            If (arrCab(1) And 1) = 1 Then Exit Do
        Loop
        Return ms.ToArray()
    End Function

    Private Sub Envia(ByVal ms As MemoryStream, Optional ByVal bytTipo As Byte = &H4)
        Dim arr() As Byte = ms.ToArray()
        Dim intPos As Integer = 0, bytNum As Byte = 1
        Do
            Dim intCan As Integer = Math.Min(intPaquete - 8, arr.Length - intPos)
            Dim bolFin As Boolean = intPos + intCan >= arr.Length
            Dim arrPaq(intCan + 7) As Byte
            arrPaq(0) = bytTipo
            arrPaq(1) = CByte(If(bolFin, 1, 0))
            arrPaq(2) = CByte((intCan + 8) >> 8) : arrPaq(3) = CByte((intCan + 8) And &HFF)
            arrPaq(6) = bytNum
            Array.Copy(arr, intPos, arrPaq, 8, intCan)
            flujo.Write(arrPaq, 0, arrPaq.Length)
            intPos += intCan
            bytNum = CByte((bytNum + 1) Mod 256)
            If bolFin Then Exit Do
        Loop
        flujo.Flush()
    End Sub

    ' ---- escritura de tokens ----

    Private Shared Sub Pon(ByVal ms As MemoryStream, ByVal ParamArray arr() As Byte)
        ms.Write(arr, 0, arr.Length)
    End Sub

    Private Shared Sub PonU16(ByVal ms As MemoryStream, ByVal v As Integer)
        Pon(ms, CByte(v And &HFF), CByte((v >> 8) And &HFF))
    End Sub

    Private Shared Sub PonI32(ByVal ms As MemoryStream, ByVal v As Integer)
        Pon(ms, BitConverter.GetBytes(v))
    End Sub

    Private Shared Sub PonBVarchar(ByVal ms As MemoryStream, ByVal str As String)
        Pon(ms, CByte(str.Length))
        Pon(ms, Encoding.Unicode.GetBytes(str))
    End Sub

    Private Shared Sub PonUsVarchar(ByVal ms As MemoryStream, ByVal str As String)
        PonU16(ms, str.Length)
        Pon(ms, Encoding.Unicode.GetBytes(str))
    End Sub

    ' Token con su largo de 2 bytes delante del cuerpo.
    Private Shared Sub PonToken(ByVal ms As MemoryStream, ByVal bytToken As Byte, ByVal msCuerpo As MemoryStream)
        Pon(ms, bytToken)
        PonU16(ms, CInt(msCuerpo.Length))
        Pon(ms, msCuerpo.ToArray())
    End Sub

    Private Shared Sub Done(ByVal ms As MemoryStream, ByVal bytToken As Byte, ByVal intEstado As Integer, ByVal intComando As Integer, ByVal lngCuenta As Long)
        Pon(ms, bytToken)
        PonU16(ms, intEstado)
        PonU16(ms, intComando)
        Pon(ms, BitConverter.GetBytes(lngCuenta))
    End Sub

    Private Shared Sub ErrorTds(ByVal ms As MemoryStream, ByVal intNumero As Integer, ByVal bytClase As Byte, ByVal strMensaje As String)
        Dim msC As New MemoryStream
        PonI32(msC, intNumero)
        Pon(msC, 1, bytClase)
        PonUsVarchar(msC, strMensaje)
        PonBVarchar(msC, "SqlServer")
        PonBVarchar(msC, "")
        ' The server name "SqlServer", the empty procedure name and line number 1 are fixed, where
        ' SQL Server reports the real procedure and the line of the batch that failed.
        PonI32(msC, 1)
        PonToken(ms, &HAA, msC)
    End Sub

    Private Shared Sub EnvChange(ByVal ms As MemoryStream, ByVal bytTipo As Byte, ByVal strNuevo As String, ByVal strViejo As String)
        Dim msC As New MemoryStream
        Pon(msC, bytTipo)
        PonBVarchar(msC, strNuevo)
        PonBVarchar(msC, strViejo)
        PonToken(ms, &HE3, msC)
    End Sub

    ' ---- PRELOGIN y LOGIN7 ----

    Private Sub Prelogin()
        ' VERSION, ENCRYPTION (2 = no se admite), INSTOPT, THREADID, MARS
        Dim arrOpc()() As Byte = {New Byte() {11, 0, 8, &H34, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim ms As New MemoryStream
        Dim intPos As Integer = arrOpc.Length * 5 + 1
        For i As Integer = 0 To arrOpc.Length - 1
            Pon(ms, CByte(i), CByte(intPos >> 8), CByte(intPos And &HFF), 0, CByte(arrOpc(i).Length))
            intPos += arrOpc(i).Length
        Next
        Pon(ms, &HFF)
        For Each arr As Byte() In arrOpc : Pon(ms, arr) : Next
        Envia(ms)
    End Sub

    Private Shared Function Cadena(ByVal arr() As Byte, ByVal intPos As Integer) As String
        Dim intIni As Integer = BitConverter.ToUInt16(arr, intPos)
        Dim intCan As Integer = BitConverter.ToUInt16(arr, intPos + 2)
        Return Encoding.Unicode.GetString(arr, intIni, intCan * 2)
    End Function

    Private Function Login(ByVal arr() As Byte) As Boolean
        Dim intPedido As Integer = BitConverter.ToInt32(arr, 8)
        Dim strBase As String = Cadena(arr, 68)
        Dim strUsuario As String = Cadena(arr, 40)
        If strBase = "" Then strBase = "master"
        Dim ms As New MemoryStream
        ' No password or user check is made: any login succeeds once the database file exists,
        ' unlike SQL Server, which authenticates the user. The only refusal is the pair of errors
        ' 4060 and 18456 for a database that does not exist.
        SyncLock objCandado
            If Not Existe(strBase) Then
                ErrorTds(ms, 4060, 11, "Cannot open database """ & strBase & """ requested by the login. The login failed.")
                ErrorTds(ms, 18456, 14, "Login failed for user '" & strUsuario & "'.")
                Done(ms, &HFD, 2, 0, 0)
                Envia(ms)
                Return False
            End If
        End SyncLock
        est.Base = strBase
        If intPedido >= 512 AndAlso intPedido <= 32767 Then intPaquete = intPedido
        EnvChange(ms, 1, strBase, "master")
        Dim msC As New MemoryStream
        Pon(msC, 7, 5)
        Pon(msC, arrColacion)
        Pon(msC, 0)
        PonToken(ms, &HE3, msC)
        EnvChange(ms, 2, "us_english", "")
        msC = New MemoryStream
        ' LOGINACK always claims TDS 7.4 and version 11.0, whatever TDS version the client's
        ' LOGIN7 asked for, while SQL Server reports its own version.
        Pon(msC, 1, &H74, 0, 0, 4)
        PonBVarchar(msC, "Microsoft SQL Server")
        Pon(msC, 11, 0, 8, &H34)
        PonToken(ms, &HAD, msC)
        EnvChange(ms, 4, intPaquete.ToString(), "4096")
        Done(ms, &HFD, 0, 0, 0)
        Envia(ms)
        Return True
    End Function

    ' ---- lotes y RPC ----

    Private Sub Lote(ByVal arr() As Byte)
        Dim intCab As Integer = BitConverter.ToInt32(arr, 0)
        Dim strLote As String = Encoding.Unicode.GetString(arr, intCab, arr.Length - intCab)
        Dim errSql As claErrorSql = Nothing
        Dim lst As List(Of claResultado) = EjecutaLote(est, strLote, Nothing, errSql)
        Responde(lst, errSql, False)
    End Sub

    Private Sub Rpc(ByVal arr() As Byte)
        Dim intPos As Integer = BitConverter.ToInt32(arr, 0)
        Dim intLargo As Integer = BitConverter.ToUInt16(arr, intPos) : intPos += 2
        ' El procedimiento (por numero o por nombre) es sp_executesql, el unico que manda el SqlClient.
        intPos += If(intLargo = &HFFFF, 2, intLargo * 2)
        intPos += 2     ' OptionFlags
        Dim lstParam As New List(Of KeyValuePair(Of String, Object))
        While intPos < arr.Length AndAlso arr(intPos) <> &H80 AndAlso arr(intPos) <> &HFF
            Dim intNom As Integer = arr(intPos) : intPos += 1
            Dim strNom As String = Encoding.Unicode.GetString(arr, intPos, intNom * 2) : intPos += intNom * 2
            intPos += 1     ' StatusFlags
            lstParam.Add(New KeyValuePair(Of String, Object)(strNom, LeeParametro(arr, intPos)))
        End While
        ' sp_executesql: el texto, la declaracion de los parametros y sus valores.
        Dim errSql As claErrorSql = Nothing
        Dim dicParam As New Dictionary(Of String, Object)
        For i As Integer = 2 To lstParam.Count - 1
            dicParam(lstParam(i).Key) = lstParam(i).Value
        Next
        Responde(EjecutaLote(est, CStr(lstParam(0).Value), dicParam, errSql), errSql, True)
    End Sub

    ' TYPE_INFO y valor de un parametro RPC: los tipos que manda el SqlClient para los valores del programa
    ' (Integer, Date, Decimal, String y SqlDbType.Char).
    Private Function LeeParametro(ByVal arr() As Byte, ByRef p As Integer) As Object
        Dim bytTipo As Byte = arr(p) : p += 1
        Select Case bytTipo
            Case &H26, &H6F                                                           ' INTN, DATETIMEN
                p += 1
                Dim intCan As Integer = arr(p) : p += 1
                If intCan = 0 Then Return DBNull.Value
                Dim obj As Object = ValorFijo(bytTipo, arr, p, intCan)
                p += intCan
                Return obj
            Case &H6C                                                                 ' NUMERICN
                p += 1
                Dim bytEscala As Byte = arr(p + 1) : p += 2
                Dim intCan As Integer = arr(p) : p += 1
                If intCan = 0 Then Return DBNull.Value
                Dim arrMag(15) As Byte
                Array.Copy(arr, p + 1, arrMag, 0, intCan - 1)
                Dim decValor As New Decimal(BitConverter.ToInt32(arrMag, 0), BitConverter.ToInt32(arrMag, 4), BitConverter.ToInt32(arrMag, 8), arr(p) = 0, bytEscala)
                p += intCan
                Return decValor
            Case &HAF, &HE7                                                           ' BIGCHAR, NVARCHAR
                Dim intMax As Integer = BitConverter.ToUInt16(arr, p) : p += 2
                p += 5      ' intercalacion
                Dim arrV() As Byte
                If intMax = &HFFFF Then
                    arrV = LeePlp(arr, p)
                Else
                    Dim intCan As Integer = BitConverter.ToUInt16(arr, p) : p += 2
                    If intCan = &HFFFF Then arrV = Nothing Else arrV = arr.Skip(p).Take(intCan).ToArray() : p += intCan
                End If
                If arrV Is Nothing Then Return DBNull.Value
                Return If(bytTipo = &HE7, Encoding.Unicode.GetString(arrV), Encoding.GetEncoding(1252).GetString(arrV))
            Case Else
                ' Rpc does not catch this exception, so it reaches Atiende, which logs it and
                ' closes the connection. SQL Server would send an error token instead and keep the
                ' session open.
                Throw New claErrorSql(8009, "The incoming tabular data stream (TDS) remote procedure call (RPC) protocol stream is incorrect. Type 0x" & bytTipo.ToString("X2") & " is not supported.")
        End Select
    End Function

    Private Shared Function LeePlp(ByVal arr() As Byte, ByRef p As Integer) As Byte()
        Dim lngTotal As ULong = BitConverter.ToUInt64(arr, p) : p += 8
        If lngTotal = ULong.MaxValue Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim intCan As Integer = BitConverter.ToInt32(arr, p) : p += 4
            If intCan = 0 Then Exit Do
            ms.Write(arr, p, intCan) : p += intCan
        Loop
        Return ms.ToArray()
    End Function

    Private Shared Function ValorFijo(ByVal bytTipo As Byte, ByVal arr() As Byte, ByVal p As Integer, ByVal intCan As Integer) As Object
        Select Case bytTipo
            Case &H6F
                Return datBase.AddDays(BitConverter.ToInt32(arr, p)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(arr, p + 4) / 0.3))
            Case Else
                Select Case intCan
                    Case 4 : Return CLng(BitConverter.ToInt32(arr, p))
                    Case Else : Return BitConverter.ToInt64(arr, p)
                End Select
        End Select
    End Function

    ' ---- respuesta ----

    Private Sub Responde(ByVal lst As List(Of claResultado), ByVal errSql As claErrorSql, ByVal bolRpc As Boolean)
        Dim ms As New MemoryStream
        Dim bytDone As Byte = If(bolRpc, &HFF, &HFD)
        For i As Integer = 0 To lst.Count - 1
            Dim res As claResultado = lst(i)
            Dim bolUltimo As Boolean = Not bolRpc AndAlso errSql Is Nothing AndAlso i = lst.Count - 1
            Dim intEstado As Integer = If(bolUltimo, 0, 1)
            If res.Columnas IsNot Nothing Then
                Metadatos(ms, res.Columnas)
                For Each obj As Object() In res.Filas
                    Fila(ms, res.Columnas, obj)
                Next
                Done(ms, bytDone, intEstado Or &H10, &HC1, res.Filas.Count)
            Else
                Done(ms, bytDone, intEstado Or If(res.Cuenta >= 0, &H10, 0), res.Comando, Math.Max(0, res.Cuenta))
            End If
        Next
        If errSql IsNot Nothing Then ErrorTds(ms, errSql.Numero, 16, errSql.Message)
        If bolRpc Then
            Pon(ms, &H79) : PonI32(ms, If(errSql Is Nothing, 0, -6))
            Done(ms, &HFE, If(errSql Is Nothing, 0, 2), &HE0, 0)
        ElseIf errSql IsNot Nothing OrElse lst.Count = 0 Then
            Done(ms, &HFD, If(errSql Is Nothing, 0, 2), 0, 0)
        End If
        Envia(ms)
    End Sub

    Private Sub Metadatos(ByVal ms As MemoryStream, ByVal lstCols As List(Of claColumna))
        Pon(ms, &H81)
        PonU16(ms, lstCols.Count)
        For Each col As claColumna In lstCols
            PonI32(ms, 0)           ' UserType
            ' Every column is flagged nullable and updateable whatever its definition, where SQL
            ' Server reports each column's real nullability.
            PonU16(ms, &H9)         ' Nullable, Updateable
            Select Case col.Tipo
                Case "char", "varchar"
                    Dim bolMax As Boolean = col.Largo < 0 OrElse col.Largo > 4000
                    Pon(ms, CByte(If(col.Tipo = "char" AndAlso Not bolMax, &HEF, &HE7)))
                    PonU16(ms, If(bolMax, &HFFFF, col.Largo * 2))
                    Pon(ms, arrColacion)
                Case "int" : Pon(ms, &H26, CByte(col.Largo))
                Case "dec" : Pon(ms, &H6A, 17, col.Precision, col.Escala)
                Case "flt" : Pon(ms, &H6D, CByte(col.Largo))
                Case "datetime" : Pon(ms, &H6F, 8)
                Case Else : Pon(ms, &HA5) : PonU16(ms, &HFFFF)
            End Select
            PonBVarchar(ms, col.Nombre)
        Next
    End Sub

    Private Shared Sub PonPlp(ByVal ms As MemoryStream, ByVal arrV() As Byte)
        If arrV Is Nothing Then Pon(ms, BitConverter.GetBytes(ULong.MaxValue)) : Return
        Pon(ms, BitConverter.GetBytes(CULng(arrV.Length)))
        If arrV.Length > 0 Then PonI32(ms, arrV.Length) : Pon(ms, arrV)
        PonI32(ms, 0)
    End Sub

    Private Sub Fila(ByVal ms As MemoryStream, ByVal lstCols As List(Of claColumna), ByVal arrValores() As Object)
        Pon(ms, &HD1)
        For i As Integer = 0 To lstCols.Count - 1
            Dim col As claColumna = lstCols(i)
            Dim obj As Object = arrValores(i)
            Dim bolNulo As Boolean = obj Is Nothing OrElse IsDBNull(obj)
            Select Case col.Tipo
                Case "char", "varchar", "bin"
                    Dim arrV() As Byte = Nothing
                    If Not bolNulo Then arrV = If(col.Tipo = "bin", CType(obj, Byte()), Encoding.Unicode.GetBytes(CStr(obj)))
                    If col.Largo < 0 OrElse col.Largo > 4000 Then
                        PonPlp(ms, arrV)
                    ElseIf arrV Is Nothing Then
                        PonU16(ms, &HFFFF)
                    Else
                        PonU16(ms, arrV.Length) : Pon(ms, arrV)
                    End If
                Case "int"
                    If bolNulo Then Pon(ms, 0) Else Pon(ms, CByte(col.Largo)) : Pon(ms, BitConverter.GetBytes(CLng(obj)).Take(col.Largo).ToArray())
                Case "dec"
                    If bolNulo Then
                        Pon(ms, 0)
                    Else
                        Dim decV As Decimal = CDec(obj)
                        Dim decEntero As Decimal = Decimal.Truncate(Math.Abs(decV) * CDec(Math.Pow(10, col.Escala)))
                        Dim arrBits() As Integer = Decimal.GetBits(decEntero)
                        Pon(ms, 17, CByte(If(decV < 0, 0, 1)))
                        PonI32(ms, arrBits(0)) : PonI32(ms, arrBits(1)) : PonI32(ms, arrBits(2)) : PonI32(ms, 0)
                    End If
                Case "flt"
                    If bolNulo Then
                        Pon(ms, 0)
                    ElseIf col.Largo = 4 Then
                        Pon(ms, 4) : Pon(ms, BitConverter.GetBytes(CSng(obj)))
                    Else
                        Pon(ms, 8) : Pon(ms, BitConverter.GetBytes(CDbl(obj)))
                    End If
                Case "datetime"
                    If bolNulo Then
                        Pon(ms, 0)
                    Else
                        Dim datV As DateTime = CDate(obj)
                        Dim intDias As Integer = (datV.Date - datBase).Days
                        Dim lngTics As Long = CLng(Math.Round(datV.TimeOfDay.TotalMilliseconds * 0.3))
                        If lngTics >= 25920000 Then intDias += 1 : lngTics = 0
                        Pon(ms, 8) : PonI32(ms, intDias) : PonI32(ms, CInt(lngTics))
                    End If
            End Select
        Next
    End Sub

End Class
