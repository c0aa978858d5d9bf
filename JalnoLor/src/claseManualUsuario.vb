' Opens the system's user manual as a local document, offering to fetch it from the Sierra server
' first. Proc_ManualUsuario checks that the SierraDocs folder exists, then asks whether to install
' a missing document or refresh an existing one, and calls Traer_Documento when the user answers
' Yes. If the user declines an update, it launches the local file and waits for that program to
' close. Traer_Documento downloads into the same path held in strDoc, so Proc_ManualUsuario must
' set strDoc before calling it.
Imports System
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.IO

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

Namespace JalnoLor
Public Class claseManualUsuario

    Dim ExisteCarpeta As Boolean
    Dim bolError As Boolean
    ''' <summary>
    ''' Mid(CurDir,1,2) keeps the drive letter and colon of the current directory when the object is
    ''' created, so "D:" gives "D:\SierraDocs".
    ''' </summary>
    Dim strPathDocs As String = Mid(CurDir(), 1, 2) & "\" & "SierraDocs"
    Dim strDoc As String
    Dim strFue As String
    Dim strDes As String
    Dim Respuesta
    Dim proProc As New Process


    Public Sub Proc_ManualUsuario()

        ExisteCarpeta = System.IO.Directory.Exists(strPathDocs)
        If ExisteCarpeta = False Then
            MessageBox.Show("No tiene instalado SierraDocs.", "SierraDocs no instalado...", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' Moving into modPathPdf lets the launch below use the bare file name in modManualSis.
        ChDir(modPathPdf)
        strDoc = modPathPdf & "\" & modManualSis
        If Not System.IO.File.Exists(strDoc) Then
            Respuesta = MessageBox.Show("¿ Desea instalarlo del Servidor Sierra ?" & Chr(13) & "Nota: Requiere servicio de internet" & Chr(13) & "Confirmar...", "Documento no disponible...", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button2)
            If Respuesta = vbYes Then
                Try
                    ' Deleting first clears any old copy; when no file exists the error is
                    ' ignored.
                    Kill(strDoc)
                Catch Excep As Exception
                End Try
                Traer_Documento()
            End If
        Else
            Respuesta = MessageBox.Show("¿ Desea actualizar el documento del Servidor Sierra ?" & Chr(13) & "Nota: Requiere servicio de internet" & Chr(13) & "Confirmar...", "Documento disponible...", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button2)
            If Respuesta = vbYes Then
                Try
                    Kill(strDoc)
                Catch Excep As Exception
                End Try
                Traer_Documento()
            Else
                Try
                    proProc = New Process
                    proProc.StartInfo.FileName = (modManualSis)
                    proProc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                    proProc.Start()
                    ' This call blocks until the program showing the manual exits.
                    proProc.WaitForExit()
                    proProc.Close()
                Catch excEP As Exception
                    MessageBox.Show(excEP.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End If

    End Sub

    Private Sub Traer_Documento()

        ' The URL is joined with no separators added, so mPathUrl and modPathMan must carry their
        ' own.
        strFue = mPathUrl & modPathMan & modManualSis
        strDes = strDoc
        Try
            ' Waits 500 ms to connect and overwrites strDes; any failure throws into the catch. No
            ' progress dialog: Mono's runtime has none (it throws).
            My.Computer.Network.DownloadFile(strFue, strDes, mPswUsr, mPswDoc, False, 500, True, Microsoft.VisualBasic.FileIO.UICancelOption.ThrowException)
            ' Dir returns an empty string when the file is absent, so a download that did not
            ' throw but left no file is reported as not found.
            If Dir(strDes, FileAttribute.Normal) = "" Then
                MessageBox.Show("No localizó el documento solicitado..." & Chr(13) & "El documento no está disponible, o" & Chr(13) & "No se estableció comunicación con el Servidor Sierra.", "Status", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Documento instalado" & Chr(13) & "Ya puede consultarlo", "Satus", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            bolError = False
        Catch ex As Exception
            MessageBox.Show("Operación cancelada...", "Status...")
            bolError = True
        End Try
        ' After a failed or cancelled download, any partial file is deleted so the next run does
        ' not find it and treat it as installed.
        If bolError Then
            Try
                Kill(strDes)
            Catch Excep As Exception
            End Try
        End If

    End Sub

End Class
End Namespace
