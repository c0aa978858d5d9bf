Namespace dllActualizaSsKey
''' <summary>
''' Written from its caller (the main form's Load): brings the licence key authorized for this PC
''' (SS&lt;licencia&gt;_&lt;licencia pc&gt;.key) from the documents server into the licences folder, to
''' the server's share when the database is shared (010110), and to WinLic\SS000000.key. When it
''' cannot, the key already there stays. It makes no key of its own.
''' </summary>
Public Class claActSsKey

    Private strFue As String
    Private strDes As String
    Private strBak As String

    Public Sub AutSsKey(ByVal strKey As String, ByVal strAccBD As String, ByVal strClaveLicencia As String, ByVal strNomSvrSql As String)
        strDes = JalnoLor.modPathLics & "\SS" & strClaveLicencia & ".key"
        strBak = strDes & ".bak"
        strFue = JalnoLor.mPathUrl & "/SierraLics/SS" & strKey & ".key"
        Try
            FileCopy(strDes, strBak)
        Catch ex As Exception
        End Try
        Try
            My.Computer.Network.DownloadFile(strFue, strDes, JalnoLor.mPswUsr, JalnoLor.mPswLic, False, 500, True)
        Catch ex As Exception
            ' No se pudo traer: queda la llave anterior
            Try
                FileCopy(strBak, strDes)
            Catch exc As Exception
            End Try
            Exit Sub
        End Try
        If strAccBD = "010110" Then
            Try
                FileCopy(strDes, "\\" & strNomSvrSql & "\c\SierraLics\SS" & strClaveLicencia & ".key")
            Catch ex As Exception
            End Try
        End If
        Try
            FileCopy(strDes, Mid(CurDir(), 1, 2) & "\WinLic\SS000000.key")
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
