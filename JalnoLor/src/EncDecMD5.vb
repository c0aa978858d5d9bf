Namespace JalnoLor
Public Class EncDecMD5

    ''' <summary>
    ''' Hands the password and the fixed SysKey to claseEncryptDecrypt.EncryptPasswordMD5 and
    ''' returns its result; if that call throws, the empty string set before the Try is returned
    ''' instead.
    ''' </summary>
    Public Function EncryptPassword(ByVal Password As String) As String

        Dim SysKey As String
        Dim EncPassword As String

        SysKey = "<SYSTEM_KEY>"
        EncPassword = ""

        Try

            EncPassword = claseEncryptDecrypt.EncryptPasswordMD5(Password, SysKey)

        Catch ex As Exception

            Return EncPassword

        End Try

        Return EncPassword

    End Function

    ''' <summary>
    ''' Same pattern as EncryptPassword, passing the same key to DecryptPasswordMD5; an exception
    ''' yields the empty string.
    ''' </summary>
    Public Function DecryptPassword(ByVal Password As String) As String

        Dim DecrPassword As String
        Dim SysKey As String

        SysKey = "<SYSTEM_KEY>"
        DecrPassword = ""

        Try

            DecrPassword = claseEncryptDecrypt.DecryptPasswordMD5(Password, SysKey)

        Catch ex As Exception

            Return DecrPassword

        End Try

        Return DecrPassword


    End Function

End Class
End Namespace
