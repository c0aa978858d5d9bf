' Checks that two utility executables exist under Program Files and that a document image folder
' exists on the current drive. It stops at the first one that is missing. Each failure is reported
' by a message box or by a line appended to a log file, depending on mMet. mBolValUtiKeyDoc ends
' True on any failure and False only when all three checks pass.
Imports System

Namespace JalnoLor
Public Class claseValidaUtiKeyDoc

    Dim strDirUti As String = "\Utilerias Sierra\Utilerias de Base de Datos SQL\"
    Dim strDirKey As String = "\Utilerias SIERRA\Autorizar Licencia\"
    ''' <summary>
    ''' Built once when the instance is created. Mid takes the first two characters of the current
    ''' directory, so a current directory of D:\App yields a path starting with D:.
    ''' </summary>
    Dim strDirDoc As String = Mid(CurDir(), 1, 2) + "\SierraDocs\Imag"
    Dim strPF As String
    Dim strMsgLog As String

    Public Sub ValidarUtiKeyDoc()

        strPF = Environment.GetEnvironmentVariable("processor_architecture")

        ' On AMD64 the executables are looked up under the 32-bit Program Files folder, and any
        ' other architecture uses the plain Program Files folder. The subfolder fields start with
        ' a backslash so they join directly to it.
        If strPF = "AMD64" Then
            strPF = Environment.GetEnvironmentVariable("programfiles(x86)")
        Else
            strPF = Environment.GetEnvironmentVariable("programfiles")
        End If

        If System.IO.File.Exists(strPF + strDirUti + "SieIbd.exe") = False Then
            ' An mMet other than 0 or 1 reports nothing, but the flag below is still set to True.
            Select Case mMet
                Case 0
                    Beep()
                    MessageBox.Show("Debe instalar Utilerias de Base de datos SQL" + Chr(13), _
                                    "Acceso no autorizado...", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 1
                    strMsgLog = "Debe instalar Utilerias de Base de datos SQL"
                    Grabar_ErrLog()
            End Select

            mBolValUtiKeyDoc = True
            Return
        End If

        If System.IO.File.Exists(strPF + strDirKey + "SieKey.exe") = False Then
            Select Case mMet
                Case 0
                    Beep()
                    MessageBox.Show("Debe instalar Autorizar Licencia" + Chr(13), _
                                    "Acceso no autorizado...", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 1
                    strMsgLog = "Debe instalar Autorizar Licencia"
                    Grabar_ErrLog()
            End Select

            mBolValUtiKeyDoc = True
            Return
        End If

        If System.IO.Directory.Exists(strDirDoc) = False Then
            Select Case mMet
                Case 0
                    Beep()
                    MessageBox.Show("Debe instalar SierraDocs" + Chr(13), _
                                    "Acceso no autorizado...", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 1
                    strMsgLog = "Debe instalar SierraDocs"
                    Grabar_ErrLog()
            End Select

            mBolValUtiKeyDoc = True
            Return
        End If

        mBolValUtiKeyDoc = False

    End Sub

    Private Sub Grabar_ErrLog()
        Dim SW As System.IO.StreamWriter
        ' Opens the log in append mode on the same drive as the current directory. The timestamp
        ' format is uppercased, so the month abbreviation appears in capitals.
        SW = My.Computer.FileSystem.OpenTextFileWriter(Mid(CurDir(), 1, 2) + "\SierraDocs\Pdv\Bitacora_Iar.log", True)
        SW.WriteLine(Format(Now(), "dd-MMM-yyyy" & "  " & "HH:mm:ss" & "  ").ToUpper & strMsgLog, False)
        SW.Close()
    End Sub

End Class
End Namespace
