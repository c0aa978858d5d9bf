' Copies license key files from the SQL server machine to the local drive. Traer_LicsSvr lists
' every SS*.key file in the SierraLics folder of the server's C share and copies each into the
' SierraLics folder on the drive of the current directory. The server tests and the share path
' both come from module-level values, so those must be set before the call.
Imports System
Imports Microsoft.Win32
Imports System.Data.SqlClient

Namespace JalnoLor
Public Class claseLicsServidor

    Dim strSvr As String
    Dim intI As Integer

    Dim strPathLics As String
    Dim strLicSS As String

    Dim strFue As String
    Dim strDes As String

    Public WriteOnly Property NombreServer() As String
        Set(ByVal value As String)
            strSvr = value
        End Set
    End Property

    Public Sub Traer_LicsSvr()

        ' Nothing is copied when no server is configured or when it is "(local)".
        If Not (Len(modSvrSql) = 0) And Not (modSvrSql = "(local)") Then
            strPathLics = "\\" & modNomSvrSql & "\c\SierraLics\SS*.key"
            intI = 0
            ' Dir with a pattern returns the first match, and each later Dir() with no argument
            ' continues the same listing, so the first file is handled here and the rest in the
            ' loop.
            strLicSS = Dir(strPathLics, FileAttribute.Normal)
            If Not (Len(strLicSS) = 0) Then
                intI = intI + 1
                Try
                    strFue = "\\" & modNomSvrSql & "\c\SierraLics\" & strLicSS
                    strDes = Mid(CurDir, 1, 2) & "\SierraLics\" & strLicSS
                    ' A failed copy, such as a missing local folder or a locked file, is swallowed
                    ' and the listing goes on.
                    FileCopy(strFue, strDes)
                Catch ex As Exception
                End Try
                Do Until Len(strLicSS) = 0
                    strLicSS = Dir()
                    If Not (Len(strLicSS) = 0) Then
                        intI = intI + 1
                        Try
                            strFue = "\\" & modNomSvrSql & "\c\SierraLics\" & strLicSS
                            strDes = Mid(CurDir, 1, 2) & "\SierraLics\" & strLicSS
                            FileCopy(strFue, strDes)
                        Catch ex As Exception
                        End Try
                    End If
                Loop
            End If
        End If

    End Sub


End Class
End Namespace
