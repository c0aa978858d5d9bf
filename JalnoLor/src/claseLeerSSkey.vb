#Region "Imports"

Imports System
Imports System.IO
Imports System.IO.StreamWriter
Imports System.IO.StreamReader

#End Region

Namespace JalnoLor
''' <summary>
''' Reads the first line of the SS license key file, decrypts it and copies fixed-position fields
''' into module-level settings. Failures are reported by message box or log line, depending on mMet.
''' </summary>
Public Class claseLeerSSkey
    Private strClaveLicencia As String
    Private strLicencia As String
    Private strValid As String
    Private strRegistroLicencia As RegistroLicencia
    Private FuncCls As New EncDecMD5
    Private objStreamReader As StreamReader
    Private strLinea As String
    Private strMsgLog As String
    Private objDesencriptado As Object

    Public Sub LeerSSkey()
        strLicencia = modPathLics & "\SS" & modClaveLicencia & ".key"
        Try
            objStreamReader = New StreamReader(strLicencia)

            strLinea = objStreamReader.ReadLine
            objDesencriptado = FuncCls.DecryptPassword(strLinea)
            strLinea = objDesencriptado.ToString()

            ' Mid positions are 1-based, so this field spans characters 103 to 152, and the demo
            ' field starts right after it at 153.
            modAutorizaciones = Mid(strLinea, 103, 50).Trim
            modAutorizacionesDemo = Mid(strLinea, 153, 50).Trim

            modCnr = Mid(strLinea, 707, 3).Trim
            modLicPc = Mid(strLinea, 710, 6).Trim

            ' Unlike the other fields, this one is not trimmed, so its padding carries into
            ' modAccBD2.
            modCnx = Mid(strLinea, 810, 6)
            modAccBD2 = modCnx

            mCod = Mid(strLinea, 87, 8).Trim
            mCve = Mid(strLinea, 95, 8).Trim

            objStreamReader.Close()
        Catch ex As Exception
            ' Only 0 and 1 are handled, so any other mMet value swallows the error.
            Select Case mMet
                Case 0 ' MENSAJES
                    MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 1 'LOG
                    ' Must be set before the call, since Grabar_ErrLog reads this field.
                    strMsgLog = "Error al leer licencia SS" & modClaveLicencia & ".key"
                    Grabar_ErrLog()

            End Select
        End Try
    End Sub

    Private Sub Grabar_ErrLog()
        Dim sw As StreamWriter

        ' The first two characters of the current directory give the drive, for example "C:" from
        ' "C:\Pos", and the log is opened for appending.
        sw = My.Computer.FileSystem.OpenTextFileWriter(Mid(CurDir, 1, 2) & "\NorteDocs\Pdv\Bitacora_Iar.log", True)
        sw.WriteLine(Format(Now, "dd-MMM-yyyy  HH:mm:ss  ").ToUpper & strMsgLog, False)
        sw.Close()
    End Sub

    Public Sub New()
    End Sub
End Class
End Namespace
