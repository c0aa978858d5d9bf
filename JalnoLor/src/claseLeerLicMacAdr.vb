Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Namespace JalnoLor
Public Class claseLeerLicMacAdr

    Private ranNum As Random = New Random()
    Private intNumEnv As Integer
    Private intNumRec As Integer
    Private intLic As Integer
    Private intK As Integer


    Private strServ As String
    Private path As String
    Private strSta As String
    Private strLic As String


    Private strTabla(31) As String

    Private strPuerto As String = "9100"

    ''' <summary>
    ''' Clears mLicPc and mMsgLic first, so after a failed read mLicPc is empty and mMsgLic says
    ''' why. modCnx 0 or 2 queries this machine and 1 queries modNomSvrSql; other values do nothing.
    ''' </summary>
    Sub Leer_LicenciaMac()

        mLicPc = ""
        mMsgLic = ""

        Tablas()

        Select Case modCnx

            Case 0, 2
                strServ = System.Net.Dns.GetHostName()
                callservice()
            Case 1
                strServ = modNomSvrSql
                callservice()

        End Select

    End Sub

    ''' <summary>
    ''' Resolves the host, takes its first IPv4 address, connects on strPuerto, sends a random
    ''' number, reads one reply into strSta and hands it to strmac. With no IPv4 address, IPAdr
    ''' stays "", Connect throws, and the Catch sets the service message.
    ''' </summary>
    Sub callservice()

        Try

            Dim objTcpClient As New System.Net.Sockets.TcpClient
            Dim ipStructure As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(strServ)
            Dim IPAdr As String = ""

            For Each address As System.Net.IPAddress In ipStructure.AddressList
                If address.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                    Dim IPA As String = address.ToString
                    IPAdr = IPA
                    Exit For
                End If
            Next

            objTcpClient.Connect(IPAdr, strPuerto)

            Dim ServerStream As NetworkStream = objTcpClient.GetStream()

            If ServerStream.CanWrite And ServerStream.CanRead Then

                ' Gives 0 to 999,999,998; strmac expects the reply's first field to echo this
                ' value.
                intNumEnv = ranNum.Next(999999999)
                ' The integer is implicitly converted to its decimal text before encoding.
                Dim sendbytes As [Byte]() = Encoding.ASCII.GetBytes(intNumEnv)

                ServerStream.Write(sendbytes, 0, sendbytes.Length)

                ' The upper bound is ReceiveBufferSize, so the array is one byte longer; any bytes
                ' the read leaves unfilled stay zero and decode as NUL characters at the end of
                ' strReply.
                Dim bytesfrom(objTcpClient.ReceiveBufferSize) As Byte

                ServerStream.Read(bytesfrom, 0, (objTcpClient.ReceiveBufferSize))
                Dim strReply As String = Encoding.ASCII.GetString(bytesfrom)
                strSta = strReply

                strmac()

            Else

                If ServerStream.CanRead = False Then
                    mMsgLic = "No puede grabar en el stream"
                ElseIf ServerStream.CanWrite = False Then
                    mMsgLic = "No puede leer del stream"
                End If
            End If

            objTcpClient.Close()

        Catch ex As Exception

            mMsgLic = "Servicio Sierra no disponible"

        End Try

    End Sub

    ''' <summary>
    ''' The reply is ";"-separated. If the first field echoes the sent number, any 24-character
    ''' field whose characters 19 to 24 equal mLicAutPc is stored in mLicPc; otherwise mMsgLic gets
    ''' a reason.
    ''' </summary>
    Sub strmac()

        Dim oSplitStatus As String()
        Dim s1 As String
        Dim i As String

        s1 = strSta
        oSplitStatus = s1.Split(";")
        ' Converting a non-numeric first field throws; since strmac runs inside callservice's Try,
        ' that ends as "Servicio Sierra no disponible".
        intNumRec = oSplitStatus(0)

        If oSplitStatus(0) = intNumEnv Then

            intLic = 0

            For Each i In oSplitStatus

                strLic = i

                If Len(strLic) = 24 Then

                    strLic = Mid(i, 19, 6)

                    If strLic = mLicAutPc Then

                        mLicPc = strLic
                        mMsgLic = ""

                        Exit Sub

                    End If

                End If

            Next

            mMsgLic = "Licencia no autorizada"
            Exit Sub

        ElseIf intNumRec = "123456789" Then

            mMsgLic = "Lectura de licencia no autorizada"
            Exit Sub

        Else

            mMsgLic = "Instalar Servicio Sierra"
            Exit Sub

        End If

    End Sub


    ''' <summary>
    ''' The strings are used as numbers: "87" + 57 converts to numeric addition, so the entries are
    ''' 87, 144, 201 and so on, up to 87 + 57 × 31 = 1854 at index 31, each stored back as text.
    ''' </summary>
    Sub Tablas()

        Dim intP As Integer

        strTabla(0) = 87

        For intP = 1 To 31

            strTabla(intP) = strTabla(intP - 1) + 57

        Next

    End Sub

End Class
End Namespace
