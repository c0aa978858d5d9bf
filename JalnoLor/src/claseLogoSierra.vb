' Loads two logo images and an icon from the Compras Logos folder under Program Files into public
' fields, which callers read after clase_ExhibeLogo runs. Each load has its own Try, so a missing
' or unreadable file leaves only that field Nothing.
Imports System
Imports Microsoft.Win32
Imports System.Data.SqlClient

Namespace JalnoLor
Public Class claseLogoSierra

    Public clase_picLogo1c As Image
    Public clase_picLogo2m As Image
    Public clase_icon As Icon

    Dim strPF As String

    Public Sub clase_ExhibeLogo()

        strPF = Environment.GetEnvironmentVariable("processor_architecture")
        ' A 64-bit process reads the 32-bit Program Files folder instead of the default one.
        If strPF = "AMD64" Then
            strPF = Environment.GetEnvironmentVariable("programfiles(x86)")
        Else
            strPF = Environment.GetEnvironmentVariable("programfiles")
        End If
        Try
            clase_picLogo1c = Image.FromFile(strPF & "\Sistemas SIERRA\Compras\Logos\LogoSierra_1c.png")
        Catch ex As Exception
        End Try
        Try
            clase_picLogo2m = Image.FromFile(strPF & "\Sistemas SIERRA\Compras\Logos\LogoSierra_2m.png")
        Catch ex As Exception
        End Try
        Try
            clase_icon = New Icon(strPF & "\Sistemas SIERRA\Compras\Logos\LogoSierra_4s.ico")
        Catch ex As Exception
        End Try

    End Sub

End Class
End Namespace
