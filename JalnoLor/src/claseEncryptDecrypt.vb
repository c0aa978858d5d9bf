Namespace JalnoLor
''' <summary>
''' Stand-in for the maker's cipher (EncDecMD5 calls it with "&lt;SYSTEM_KEY&gt;"). That cipher is
''' not available here: it neither encrypts nor decrypts, always refuses, and EncDecMD5 returns "".
''' So no ss.dat, licence or key can be read or written.
''' </summary>
Public Class claseEncryptDecrypt

    Public Shared Function EncryptPasswordMD5(ByVal Password As String, ByVal SysKey As String) As String
        Throw New NotSupportedException("Cifrado del fabricante no disponible")
    End Function

    Public Shared Function DecryptPasswordMD5(ByVal Password As String, ByVal SysKey As String) As String
        Throw New NotSupportedException("Cifrado del fabricante no disponible")
    End Function

End Class
End Namespace
