Namespace JalnoLor
''' <summary>
''' Stand-in del cifrado del fabricante (EncDecMD5 lo llama con "&lt;SYSTEM_KEY&gt;"). Ese cifrado
''' no se tiene aquí: no cifra ni descifra nada, siempre rechaza, y EncDecMD5 devuelve "".
''' Así ningún ss.dat, licencia o llave se puede leer ni escribir.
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
