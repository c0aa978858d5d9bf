' These form routines move a day's sale backup archive (named by strBKmmddaaaa) between a download
' URL, the working folder mstrPathIar and BDrive\ZBack store folders, unpack it, and swap the
' POS-B files in the POS folder. When modNumLoc is "000" or empty the plain ZBack folder is used;
' otherwise the folder name is ZBack followed by modNumLoc. modCnx 0 or 2 selects local paths, and
' 1 selects the c share on the modNomSvrSql server. All of them reuse the fields strFue and strDes
' as scratch source and target, and report failure through bolError. Several use relative names,
' so the ChDir each routine makes decides where those files are read and deleted.
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports ControlTextBoxEntero.TextBoxEnteroControl
Imports ControlTextBoxString.TextBoxStringControl
Imports System.IO
Imports System.Configuration 'Libreria para la introducción de base de datos
Imports System.Management

Namespace JalnoLor
Partial Public Class frmIar_AltInsVta
    Inherits Form


    ''' <summary>
    ''' Downloads the archive into mstrPathIar, then copies it into the ZBack store. bolError marks
    ''' a failed download, and bolErrTransf records whether the file ended up present.
    ''' </summary>
    Private Sub Traer_archivos()
        'Este procedimiento se hace cuando el Kdt apunta al server y el Kdt apunta a LOCalhost
        'Se Traen los archivos del Kdx y el Bk del día actual

        bolError = False

        'Traer archivo del día 
        strFue = modPathUrl & strPathBK & strBKmmddaaaa
        strDes = mstrPathIar & "\" & strBKmmddaaaa

        Try
            ' The call passes an empty user and password, shows progress UI, uses a 500 ms timeout
            ' and overwrites any existing file; cancelling the UI throws, so a cancel lands in the
            ' Catch.
            My.Computer.Network.DownloadFile(strFue, strDes, "", "", True, 500, True, Microsoft.VisualBasic.FileIO.UICancelOption.ThrowException)

            ' Dir returns "" when nothing matches, so a download that returns without leaving the
            ' file is also treated as a failure.
            If Dir(strDes) = "" Then
                MessageBox.Show("No localizó la venta solicitada, o" & Chr(13) & _
                                "No se estableció comunicación con el Servidor.", _
                                "Status", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)

                bolError = True
            End If

        Catch ex As Exception

            'Muestra el error si se genera uno
            MessageBox.Show(ex.Message.ToString)

            bolError = True

        End Try

        ' Deleting the partial file on any error makes the File.Exists test below report the
        ' failure; a missing file makes Kill throw, which is ignored.
        If bolError Then
            Try
                Kill(strDes)
            Catch ex As Exception

            End Try
        End If

        'Se copia el respaldo de la venta en todas las carpetas BDrive
        If Not File.Exists(strDes) Then
            ' Both branches assign bolErrTransf, so no value survives from an earlier call.
            bolErrTransf = True
        Else
            bolErrTransf = False

            Try
                If modNumLoc = "000" Or modNumLoc = "" Then
                    Select Case modCnx
                        Case 0, 2
                            Try
                                ' The source is a bare file name, so it is resolved against the
                                ' process's current directory at this moment, not against the
                                ' mstrPathIar path built above.
                                strFue = strBKmmddaaaa
                                strDes = modPathVenta & "\" & strBKmmddaaaa
                                FileCopy(strFue, strDes)
                            Catch ex As Exception
                            End Try

                        Case 1
                            Try
                                strFue = strBKmmddaaaa
                                ' For a server named SVR this builds \\SVR\c\BDrive\ZBack\
                                ' followed by the archive name; copy errors are swallowed.
                                strDes = "\\" & modNomSvrSql & "\c\BDrive\ZBack" & "\" & strBKmmddaaaa
                                FileCopy(strFue, strDes)
                            Catch ex As Exception
                            End Try
                    End Select

                Else
                    Select Case modCnx
                        Case 0, 2
                            Try
                                strFue = strBKmmddaaaa
                                ' No separator is put between modPathVenta and modNumLoc, so
                                ' location 012 writes into a folder whose name ends in 012,
                                ' matching the ZBack-plus-number folders created in
                                ' Validar_CarpetaBDrive.
                                strDes = modPathVenta & modNumLoc & "\" & strBKmmddaaaa
                                FileCopy(strFue, strDes)
                            Catch ex As Exception
                            End Try

                        Case 1
                            Try
                                strFue = strBKmmddaaaa
                                strDes = "\\" & modNomSvrSql & "\c\BDrive\ZBack" & modNumLoc & "\" & strBKmmddaaaa
                                FileCopy(strFue, strDes)
                            Catch ex As Exception
                            End Try
                    End Select

                End If
            Catch ex As Exception

            End Try
        End If
    End Sub


    ''' <summary>
    ''' Opens the archive in mstrPathIar and extracts three named entries into that same folder; any
    ''' error sets bolError, and Finally closes the archive even when opening failed.
    ''' </summary>
    Private Sub Descompacta_Bk()
        ' Besides fixing the folder, this sets the current directory that later relative names
        ' depend on.
        ChDir(mstrPathIar)

        Try
            strZip = mstrPathIar & "\" & strBKmmddaaaa
            With ZipForge1
                .FileName = strZip
                .OpenArchive(FileMode.Open)
                .BaseDir = mstrPathIar
                ' The extractions run in order, so an exception on one skips the ones after it.
                .ExtractFiles(strOrder1)
                .ExtractFiles(strPosb)
                .ExtractFiles(strPosbxxx)
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            bolError = True

        Finally
            ZipForge1.CloseArchive()

        End Try

    End Sub

    ''' <summary>
    ''' Runs the hidden exporter in mstrPathIar, then copies strPluToCsv from strPathPos into
    ''' mstrPathIar.
    ''' </summary>
    Private Sub Crear_AscB()
        'Creación del archivo de artículos en el dir actual
        'obtenido del directorio asignado x el usuario

        'Proceso para exportar códigos
        ChDir(mstrPathIar)

        Try
            proLoc = New Process

            proLoc.StartInfo.FileName = "SNC_Export.exe"
            proLoc.StartInfo.Arguments = " XXX XXX -S POSB_CSV"
            proLoc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            proLoc.Start()

            ' WaitForExit blocks until the exporter ends, so the copy below reads its finished
            ' output.
            proLoc.WaitForExit()

            proLoc.Close()

        Catch ex As Exception
            ' An exporter failure is only shown and does not set bolError; the copy is still
            ' attempted, and only its failure sets the flag.
            MessageBox.Show(ex.Message)

        End Try

        'Se copia el archivo de artículos en el dir actual
        'obtenido del directorio asignado x el usuario
        Try
            strFue = strPathPos & "\" & strPluToCsv
            strDes = mstrPathIar & "\" & strPluToCsv

            FileCopy(strFue, strDes)

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            bolError = True

        End Try
    End Sub

    ''' <summary>
    ''' Saves the current POS-B and POS-B.XXX as BakPOS-B copies, then replaces them with the files
    ''' from TrfIar; Restaurar_PosB reverses this.
    ''' </summary>
    Private Sub Respaldar_PosB()
        ChDir(strPathPos)

        Try
            ' Old backups are deleted with errors ignored, so a first run with no backups goes on
            ' normally.
            Kill("BakPOS-B")
        Catch ex As Exception

        End Try

        Try
            Kill("BakPOS-B.XXX")
        Catch ex As Exception

        End Try

        Try
            ' Mid(CurDir(),1,2) keeps the drive and colon of the current directory, so "C:\POS"
            ' gives "C:" and the path becomes "C:\POS\POS-B".
            strFue = Mid(CurDir(), 1, 2) & "\POS\POS-B"
            strDes = Mid(CurDir(), 1, 2) & "\POS\BakPOS-B"

            FileCopy(strFue, strDes)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            bolError = True
            ' Leaving on a failed backup skips the deletes below, so the live POS-B files are not
            ' removed without a saved copy.
            Exit Sub
        End Try

        Try
            strFue = Mid(CurDir(), 1, 2) & "\POS\POS-B.xxx"
            strDes = Mid(CurDir(), 1, 2) & "\POS\BakPOS-B.xxx"

            FileCopy(strFue, strDes)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            bolError = True
            Exit Sub
        End Try

        Try
            ' These deletes run only when both backup copies succeeded.
            Kill("POS-B")
        Catch ex As Exception

        End Try

        Try
            Kill("POS-B.XXX")
        Catch ex As Exception

        End Try

        ' After this change, the drive prefix below comes from mstrPathIar's drive, not from
        ' strPathPos.
        ChDir(mstrPathIar)

        Try
            strFue = Mid(CurDir(), 1, 2) & "\TrfIar\POS-B"
            strDes = Mid(CurDir(), 1, 2) & "\POS\POS-B"

            ' Failures of these two copies are neither shown nor recorded in bolError.
            FileCopy(strFue, strDes)
        Catch ex As Exception

        End Try

        Try
            strFue = Mid(CurDir(), 1, 2) & "\TrfIar\POS-B.XXX"
            strDes = Mid(CurDir(), 1, 2) & "\POS\POS-B.XXX"

            FileCopy(strFue, strDes)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Puts the BakPOS-B copies back as POS-B and POS-B.xxx, then removes the backups.
    ''' </summary>
    Private Sub Restaurar_PosB()
        'Restora archivos para ie kdt.
        ChDir(strPathPos)

        Try
            Kill("POS-B")
        Catch ex As Exception

        End Try

        Try
            Kill("POS-B.XXX")
        Catch ex As Exception

        End Try

        Try
            strFue = Mid(CurDir(), 1, 2) & "\POS\BakPOS-B"
            strDes = Mid(CurDir(), 1, 2) & "\POS\POS-B"

            ' If a restore copy fails, the routine exits before the backups are deleted, so the
            ' BakPOS-B files remain.
            FileCopy(strFue, strDes)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            bolError = True
            Exit Sub
        End Try

        Try
            strFue = Mid(CurDir(), 1, 2) & "\POS\BakPOS-B.xxx"
            strDes = Mid(CurDir(), 1, 2) & "\POS\POS-B.xxx"

            FileCopy(strFue, strDes)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            bolError = True
            Exit Sub
        End Try

        Try
            Kill("BakPOS-B")
        Catch ex As Exception

        End Try

        Try
            Kill("BakPOS-B.XXX")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies the day's archive from the ZBack store into mstrPathIar; for a numbered location it
    ''' may also delete the stored copy and call Traer_archivos to fetch it again.
    ''' </summary>
    Private Sub Copia_BKmmddaaaa()
        If modNumLoc = "000" Or modNumLoc = "" Then
            Select Case modCnx
                Case 0, 2
                    Try
                        strFue = modPathVenta & "\" & strBKmmddaaaa
                        strDes = mstrPathIar & "\" & strBKmmddaaaa
                        FileCopy(strFue, strDes)
                    Catch ex As Exception
                    End Try

                Case 1
                    Try
                        strFue = "\\" & modNomSvrSql & "\c\BDrive\ZBack\" & strBKmmddaaaa
                        strDes = mstrPathIar & "\" & strBKmmddaaaa
                        FileCopy(strFue, strDes)
                    Catch ex As Exception
                    End Try
            End Select
        Else
            Select Case modCnx
                Case 0, 2
                    Try
                        strFue = modPathVenta & modNumLoc & "\" & strBKmmddaaaa
                        strDes = mstrPathIar & "\" & strBKmmddaaaa
                        FileCopy(strFue, strDes)
                    Catch ex As Exception
                    End Try

                Case 1
                    Try
                        strFue = "\\" & modNomSvrSql & "\c\BDrive\ZBack" & modNumLoc & "\" & strBKmmddaaaa
                        strDes = mstrPathIar & "\" & strBKmmddaaaa
                        FileCopy(strFue, strDes)
                    Catch ex As Exception
                    End Try
            End Select

            ' Mid is 1-based, so this tests the 51st character of modVecFac; when it is "1", the
            ' stored copy just used as source is deleted, forcing the download path below.
            If Mid(modVecFac, 51, 1) = "1" Then
                Try
                    Kill(strFue)
                Catch ex As Exception
                End Try
            End If


            'Si no existe el Archivo BKmmddaaa.kdt en la carpeta BDrive
            If Not File.Exists(strFue) Then
                ' Traer_archivos overwrites strFue and strDes and sets bolError and bolErrTransf
                ' for the caller to inspect.
                Traer_archivos()
            Else

                Try
                    ' The store copy exists, so it is copied to mstrPathIar again, with errors
                    ' ignored.
                    FileCopy(strFue, strDes)
                Catch ex As Exception
                End Try

            End If

        End If
    End Sub

    ''' <summary>
    ''' Makes sure BDrive and its ZBack folder exist on the local drive or on the server share;
    ''' creation errors are swallowed, so nothing here reports failure.
    ''' </summary>
    Private Sub Validar_CarpetaBDrive()
        If modNumLoc = "000" Or modNumLoc = "" Then
            Select Case modCnx
                Case 0, 2
                    ' The local branches take the drive from the current directory rather than
                    ' from modPathVenta, and build the path in strFue; the server branches use
                    ' strPath instead.
                    strFue = Mid(CurDir(), 1, 2) & "\BDrive"

                    If Not System.IO.Directory.Exists(strFue) Then
                        Try
                            System.IO.Directory.CreateDirectory(strFue)
                        Catch ex As Exception
                        End Try
                    End If

                    strFue = Mid(CurDir(), 1, 2) & "\BDrive\ZBack"

                    If Not System.IO.Directory.Exists(strFue) Then
                        Try
                            System.IO.Directory.CreateDirectory(strFue)
                        Catch ex As Exception
                        End Try
                    End If


                Case 1
                    strPath = "\\" & modNomSvrSql & "\c\BDrive"

                    If Not System.IO.Directory.Exists(strPath) Then
                        Try
                            System.IO.Directory.CreateDirectory(strPath)
                        Catch ex As Exception
                        End Try
                    End If

                    strPath = "\\" & modNomSvrSql & "\c\BDrive\ZBack"

                    If Not System.IO.Directory.Exists(strPath) Then
                        Try
                            System.IO.Directory.CreateDirectory(strPath)
                        Catch ex As Exception
                        End Try
                    End If

            End Select
            
        Else
            Select Case modCnx
                Case 0, 2
                    strFue = Mid(CurDir(), 1, 2) & "\BDrive"

                    If Not System.IO.Directory.Exists(strFue) Then
                        Try
                            System.IO.Directory.CreateDirectory(strFue)
                        Catch ex As Exception
                        End Try
                    End If

                    ' For a numbered location the folder is ZBack with modNumLoc appended, with no
                    ' separator, which is the folder the copy routines read and write.
                    strFue = Mid(CurDir(), 1, 2) & "\BDrive\ZBack" & modNumLoc

                    If Not System.IO.Directory.Exists(strFue) Then
                        Try
                            System.IO.Directory.CreateDirectory(strFue)

                        Catch ex As Exception
                        End Try
                    End If

                Case 1
                    strPath = "\\" & modNomSvrSql & "\c\BDrive"

                    If Not System.IO.Directory.Exists(strPath) Then
                        Try
                            System.IO.Directory.CreateDirectory(strPath)
                        Catch ex As Exception

                        End Try
                    End If

                    strPath = "\\" & modNomSvrSql & "\c\BDrive\ZBack" & modNumLoc

                    If Not System.IO.Directory.Exists(strPath) Then
                        Try
                            System.IO.Directory.CreateDirectory(strPath)

                        Catch ex As Exception
                        End Try
                    End If

            End Select

        End If
    End Sub
End Class
End Namespace
