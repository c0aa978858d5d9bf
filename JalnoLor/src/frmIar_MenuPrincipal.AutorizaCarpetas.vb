' Enables or disables the main form's menu items from a string of flag characters, and makes sure
' the working folders and helper files used for exporting and importing exist before they are
' needed. Autoriza_Opciones reads only strVectorOpciones. The three Validar_ routines read shared
' path and mode fields (strPF, strDirSie, strPathOrder, strPathPos, modCnx, modNomSvrSql,
' modNumLoc) and reuse the scratch strings strFue, strPath, str1 and str2, so their values after a
' call are leftovers and mean nothing to callers. Validar_CarpetaTrfIar closes the form when a
' required source file is missing, while the other two routines catch and ignore every failure.
Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Directory
Imports System.Management
Imports dllInstServSierra
Imports dllActualizaSsDat
Imports dllActualizaSsKey
Imports dllActualizaBDOpe
Namespace JalnoLor
Partial Public Class frmIar_MenuPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps character positions 1 to 44 of strVectorOpciones one-to-one onto menu items, in the
    ''' order tested below. Only the character "1" enables an item, and any other character disables
    ''' it. Mid returns an empty string for a position past the end, so a short string disables
    ''' every remaining item. For example, "1011" enables items 1, 3 and 4 and disables item 2 and
    ''' items 5 through 44. Every item is set explicitly, so calling this again after the string
    ''' changes fully resets the menu.
    ''' </summary>
    Private Sub Autoriza_Opciones()
        ' Position 1 is the first flag; Mid counts from 1, not 0.
        If Mid(strVectorOpciones, 1, 1) = "1" Then
            AltaTerminalesPosToolStripMenuItem.Enabled = True
        Else
            AltaTerminalesPosToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 2, 1) = "1" Then
            AltaAlmacenesToolStripMenuItem.Enabled = True
        Else
            AltaAlmacenesToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 3, 1) = "1" Then
            AltaLocalizacionesToolStripMenuItem.Enabled = True
        Else
            AltaLocalizacionesToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 4, 1) = "1" Then
            AltaConceptosToolStripMenuItem.Enabled = True
        Else
            AltaConceptosToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 5, 1) = "1" Then
            AltaTablaDeReferenciaToolStripMenuItem.Enabled = True
        Else
            AltaTablaDeReferenciaToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 6, 1) = "1" Then
            AltaInstalarentaToolStripMenuItem.Enabled = True
        Else
            AltaInstalarentaToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 7, 1) = "1" Then
            AltaRegistrarToolStripMenuItem.Enabled = True
        Else
            AltaRegistrarToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 8, 1) = "1" Then
            RepTerminalesPosToolStripMenuItem1.Enabled = True
        Else
            RepTerminalesPosToolStripMenuItem1.Enabled = False
        End If
        If Mid(strVectorOpciones, 9, 1) = "1" Then
            RepAlmacenesToolStripMenuItem1.Enabled = True
        Else
            RepAlmacenesToolStripMenuItem1.Enabled = False
        End If
        If Mid(strVectorOpciones, 10, 1) = "1" Then
            RepLocalizacionesToolStripMenuItem1.Enabled = True
        Else
            RepLocalizacionesToolStripMenuItem1.Enabled = False
        End If
        If Mid(strVectorOpciones, 11, 1) = "1" Then
            RepTablaToolStripMenuItem1.Enabled = True
        Else
            RepTablaToolStripMenuItem1.Enabled = False
        End If
        If Mid(strVectorOpciones, 12, 1) = "1" Then
            RepConceptosToolStripMenuItem1.Enabled = True
        Else
            RepConceptosToolStripMenuItem1.Enabled = False
        End If
        ' Positions 13 to 16 control the second block of report items, and the pattern continues
        ' unchanged.
        If Mid(strVectorOpciones, 13, 1) = "1" Then
            RepVtaTerminalesPosToolStripMenuItem.Enabled = True
        Else
            RepVtaTerminalesPosToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 14, 1) = "1" Then
            RepVtaLocalizacionoolStripMenuItem.Enabled = True
        Else
            RepVtaLocalizacionoolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 15, 1) = "1" Then
            RepVtaAlmacenToolStripMenuItem.Enabled = True
        Else
            RepVtaAlmacenToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 16, 1) = "1" Then
            RepVtaPlusToolStripMenuItem.Enabled = True
        Else
            RepVtaPlusToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 17, 1) = "1" Then
            RepInsTerminalPosToolStripMenuItem.Enabled = True
        Else
            RepInsTerminalPosToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 18, 1) = "1" Then
            RepInsLocalizacionToolStripMenuItem.Enabled = True
        Else
            RepInsLocalizacionToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 19, 1) = "1" Then
            RepInsAlmacenToolStripMenuItem.Enabled = True
        Else
            RepInsAlmacenToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 20, 1) = "1" Then
            RepInsInsumoToolStripMenuItem.Enabled = True
        Else
            RepInsInsumoToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 21, 1) = "1" Then
            RepAnaPorLocalizaciónToolStripMenuItem.Enabled = True
        Else
            RepAnaPorLocalizaciónToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 22, 1) = "1" Then
            RepAnaPorAlmacenToolStripMenuItem.Enabled = True
        Else
            RepAnaPorAlmacenToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 23, 1) = "1" Then
            RepAnaPorClasificaciónToolStripMenuItem.Enabled = True
        Else
            RepAnaPorClasificaciónToolStripMenuItem.Enabled = False
        End If
        ' Each flag is independent: enabling a later item never depends on an earlier one, and
        ' parent menus are not touched here.
        If Mid(strVectorOpciones, 24, 1) = "1" Then
            RepAnaDiaTotalToolStripMenuItem.Enabled = True
        Else
            RepAnaDiaTotalToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 25, 1) = "1" Then
            RepAnaDiaPorLocalizaciónToolStripMenuItem.Enabled = True
        Else
            RepAnaDiaPorLocalizaciónToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 26, 1) = "1" Then
            RepAnaDiaPorAlmacenToolStripMenuItem.Enabled = True
        Else
            RepAnaDiaPorAlmacenToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 27, 1) = "1" Then
            RepAnaDiaPorClasificaciónToolStripMenuItem.Enabled = True
        Else
            RepAnaDiaPorClasificaciónToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 28, 1) = "1" Then
            RepAnaDiaPérdidasToolStripMenuItem.Enabled = True
        Else
            RepAnaDiaPérdidasToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 29, 1) = "1" Then
            RepAnaAnuTotalToolStripMenuItem.Enabled = True
        Else
            RepAnaAnuTotalToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 30, 1) = "1" Then
            RepAnaAnuPorLocalizaciónToolStripMenuItem.Enabled = True
        Else
            RepAnaAnuPorLocalizaciónToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 31, 1) = "1" Then
            RepAnaAnuPorAlmacenToolStripMenuItem.Enabled = True
        Else
            RepAnaAnuPorAlmacenToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 32, 1) = "1" Then
            RepAnaAnuPorClasificaciónToolStripMenuItem.Enabled = True
        Else
            RepAnaAnuPorClasificaciónToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 33, 1) = "1" Then
            RepAnaAnuPérdidasToolStripMenuItem.Enabled = True
        Else
            RepAnaAnuPérdidasToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 34, 1) = "1" Then
            RepCortesiasToolStripMenuItem.Enabled = True
        Else
            RepCortesiasToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 35, 1) = "1" Then
            RepAnálisisDeAjustesToolStripMenuItem.Enabled = True
        Else
            RepAnálisisDeAjustesToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 36, 1) = "1" Then
            RepVentasNoConsideradasToolStripMenuItem.Enabled = True
        Else
            RepVentasNoConsideradasToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 37, 1) = "1" Then
            RepAltoMovimientoToolStripMenuItem.Enabled = True
        Else
            RepAltoMovimientoToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 38, 1) = "1" Then
            RepFugTotalToolStripMenuItem.Enabled = True
        Else
            RepFugTotalToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 39, 1) = "1" Then
            RepFugPorClasificaciónToolStripMenuItem.Enabled = True
        Else
            RepFugPorClasificaciónToolStripMenuItem.Enabled = False
        End If
        ' Positions 40 to 44 are the last flags read, and any characters beyond position 44 are
        ' ignored.
        If Mid(strVectorOpciones, 40, 1) = "1" Then
            ParámetrosToolStripMenuItem.Enabled = True
        Else
            ParámetrosToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 41, 1) = "1" Then
            DefinirPeriodoToolStripMenuItem.Enabled = True
        Else
            DefinirPeriodoToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 42, 1) = "1" Then
            BorrarAnalisisToolStripMenuItem.Enabled = True
        Else
            BorrarAnalisisToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 43, 1) = "1" Then
            ConsultarSeguridadToolStripMenuItem.Enabled = True
        Else
            ConsultarSeguridadToolStripMenuItem.Enabled = False
        End If
        If Mid(strVectorOpciones, 44, 1) = "1" Then
            BorrarSeguridadToolStripMenuItem.Enabled = True
        Else
            BorrarSeguridadToolStripMenuItem.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Validar la existencia de la carpeta TrfIar en el drive d:
    ''' </summary>
    ''' <remarks>Hay que crear el siguiente directorio:
    ''' d:\TrfIar\posb para poder importar los registros generados
    ''' por las terminales.</remarks>
    Private Sub Validar_CarpetaTrfIar()

        ' CreateDirectory also creates any missing parent folders, so strPathOrder may name a
        ' nested path.
        If Not System.IO.Directory.Exists(strPathOrder) Then
            System.IO.Directory.CreateDirectory(strPathOrder)
        End If
        ' The backup subfolder is checked on its own, because the parent may already exist without
        ' it.
        If Not System.IO.Directory.Exists(strPathOrder & "\Bak") Then
            System.IO.Directory.CreateDirectory(strPathOrder & "\Bak")
        End If

        ' The source path is plain concatenation with no separator added between strPF and
        ' strDirSie, so one of them must supply the backslash.
        strFue = strPF & strDirSie & "\Interfase Argus\SNC_Export.exe"
        If File.Exists(strFue) = False Then
            ' mMet selects how the failure is reported: 0 shows a dialog and 1 sets strMsgLog
            ' before calling Grabar_ErrLog, which reads it. Any other value reports nothing, but
            ' the form still closes.
            Select Case mMet
                Case 0 'MessageBox
                    MessageBox.Show("No exite la utileria SNC_Export.exe" _
                    & Chr(13) & "Reinstale el software.", _
                    "Proceso cancelado...", MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)
                Case 1 'Windows eventsLog
                    strMsgLog = "No exite la utileria SNC_Export.exe"
                    Call Grabar_ErrLog()
            End Select
            ' Closing and leaving here means none of the copies below run when a source file is
            ' missing.
            Me.Close()
            Exit Sub
        End If
        ' This is the second required source file. The posb source has no such check, so if it is
        ' missing, the FileCopy below raises an exception that this method does not catch.
        strFue = strPF & strDirSie & "\Interfase Argus\POSB_CSV"
        If File.Exists(strFue) = False Then
            Select Case mMet
                Case 0 'MessageBox
                    MessageBox.Show("No exite el archivo POSB_CSV" _
                    & Chr(13) & "Reinstale el software.", _
                    "Proceso cancelado...", MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)
                Case 1 'Windows eventsLog
                    strMsgLog = "No exite el archivo POSB_CSV"
                    Call Grabar_ErrLog()
            End Select
            Me.Close()
            Exit Sub
        End If

        ' Dir returns an empty string when nothing matches, so a file is copied only when the
        ' destination is absent. An existing copy is never overwritten, even if the source has
        ' changed.
        If Dir((strPathOrder & "\SNC_Export.exe")) = "" Then
            str1 = strPF & strDirSie & "\Interfase Argus\SNC_Export.exe"
            str2 = strPathOrder & "\SNC_Export.exe"
            FileCopy(str1, str2)
        End If

        If Dir((strPathOrder & "\posb")) = "" Then
            str1 = strPF & strDirSie & "\Interfase Argus\posb"
            str2 = strPathOrder & "\posb"
            FileCopy(str1, str2)
        End If

        ' POSB_CSV is copied into strPathOrder only; the current-drive copies below cover just the
        ' other two files.
        If Dir((strPathOrder & "\POSB_CSV")) = "" Then
            str1 = strPF & strDirSie & "\Interfase Argus\POSB_CSV"
            str2 = strPathOrder & "\POSB_CSV"
            FileCopy(str1, str2)
        End If
        ' Mid(CurDir(), 1, 2) keeps the drive letter and colon of the current directory. For
        ' example, "D:\Apps" becomes "D:" and the target becomes "D:\TrfIar\SNC_Export.exe". This
        ' folder is not created here, so the copy fails with an uncaught exception unless it
        ' already exists, for example when it is the same folder as strPathOrder.
        If Dir((Mid(CurDir(), 1, 2) & _
        "\TrfIar\SNC_Export.exe")) = "" Then
            str1 = strPF & strDirSie & "\Interfase Argus\SNC_Export.exe"
            str2 = Mid(CurDir(), 1, 2) & _
            "\TrfIar\SNC_Export.exe"
            FileCopy(str1, str2)
        End If
        ' This is the same test-then-copy pattern for posb on the current drive's TrfIar folder.
        If Dir((Mid(CurDir(), 1, 2) & _
        "\TrfIar\posb")) = "" Then
            str1 = strPF & strDirSie & "\Interfase Argus\posb"
            str2 = Mid(CurDir(), 1, 2) & _
            "\TrfIar\posb"
            FileCopy(str1, str2)
        End If
    End Sub
    ''' <summary>
    ''' Creates the strPathPos folder and places SNC_Export.exe and posb in \Pos on the current
    ''' drive. When modCnx is 1, it mirrors the same folder and files onto the server share. Every
    ''' step runs inside its own Try with an empty Catch, so a failure skips only that step and the
    ''' caller is never told.
    ''' </summary>
    Private Sub Validar_CarpetaPos()
        'Validar la existencia de la carpeta Pos en el drive d:
        'Hay que crear el siguiente directorio:
        'd:\Pos para poder generar y rvisar la tablas que se
        'exporta y las que se importa.
        'A su ves de copiar el sistema SNC_Export.exe, y el archivo
        'posb para que pueda ser Seleccionable
        If Not System.IO.Directory.Exists(strPathPos) Then
            'Validamos si esta creada la carpeta
            Try
                'si no esta la creamos
                System.IO.Directory.CreateDirectory(strPathPos)
            Catch ex As Exception
            End Try
        End If
        'Preguntamos si exite el aplicativo SNC_Export
        strFue = Mid(CurDir(), 1, 2) & "\Pos\SNC_Export.exe"
        ' The file checks use the fixed folder \Pos on the current drive rather than strPathPos.
        ' They match the folder created above only when strPathPos names that same place.
        If Not File.Exists(strFue) Then
            'si no existe
            str1 = strPF & strDirSie & "\Interfase Argus\SNC_Export.exe"
            str2 = Mid(CurDir(), 1, 2) & _
            "\Pos\SNC_Export.exe"
            Try
                ' If the source is missing or the folder could not be created, the copy fails
                ' silently and the file stays absent.
                FileCopy(str1, str2)
            Catch ex As Exception
            End Try
        End If
        strFue = Mid(CurDir(), 1, 2) & "\Pos\posb"
        If Not File.Exists(strFue) Then
            'si no existe
            str1 = strPF & strDirSie & "\Interfase Argus\posb"
            str2 = Mid(CurDir(), 1, 2) & _
            "\Pos\posb"
            Try
                FileCopy(str1, str2)
            Catch ex As Exception
            End Try
        End If
        ' Modes 0 and 2 have empty branches and do nothing more. Only mode 1 works on the share
        ' "\\" plus modNomSvrSql plus "\c". Any other value also does nothing.
        Select Case modCnx
            Case 0
            Case 2
            Case 1
                ' strPathPos is appended directly after "\c", so it must begin with a backslash.
                ' For example, server "SRV01" with "\Pos" gives "\\SRV01\c\Pos".
                strPath = "\\" & modNomSvrSql & "\c" & strPathPos
                If Not System.IO.Directory.Exists(strPath) Then
                    'Validamos si esta creada la carpeta en el servidor
                    Try
                        'si no esta la creamos
                        System.IO.Directory.CreateDirectory(strPath)
                    Catch ex As Exception
                    End Try
                End If
                'Preguntamos si exite el aplicativo SNC_Export
                strFue = "\\" & modNomSvrSql & "\c\Pos\SNC_Export.exe"
                ' The server-side check uses the fixed \c\Pos path, like the local check, and
                ' copies from the local installation folder.
                If Not File.Exists(strFue) Then
                    'si no existe
                    str1 = strPF & strDirSie & "\Interfase Argus\" & _
                    "SNC_Export.exe"
                    str2 = "\\" & modNomSvrSql & _
                    "\c\Pos\SNC_Export.exe"
                    Try
                        FileCopy(str1, str2)
                    Catch ex As Exception
                    End Try
                End If
                ' posb is handled independently of SNC_Export.exe, so one can be copied even if
                ' the other fails.
                strFue = "\\" & modNomSvrSql & "\c\Pos\posb"
                If Not File.Exists(strFue) Then
                    'si no existe
                    str1 = strPF & strDirSie & "\Interfase Argus\posb"
                    str2 = "\\" & modNomSvrSql & _
                    "\c\Pos\posb"
                    Try
                        FileCopy(str1, str2)
                    Catch ex As Exception
                    End Try
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Makes sure a BDrive folder and a ZBack subfolder exist, either on the current drive (modCnx
    ''' 0 or 2) or on the server share (modCnx 1). Any other modCnx value creates nothing. A
    ''' modNumLoc of "000" or empty gets a plain ZBack folder. Any other value gets ZBack with
    ''' modNumLoc appended, so each location number has its own folder. All errors are swallowed.
    ''' </summary>
    Private Sub Validar_CarpetaBDrive()
        'Validar el respaldo de archivos en el drive d:
        'Hay que crear el siguiente directorio:

        If modNumLoc = "000" Or modNumLoc = "" Then
            'estación servidor
            Select Case modCnx
                ' Modes 0 and 2 share one branch and work on the current drive.
                Case 0, 2
                    ' The drive comes from the current directory, as elsewhere: "D:\Apps" gives
                    ' "D:\BDrive".
                    strFue = Mid(CurDir(), 1, 2) & _
                    "\BDrive"
                    If Not System.IO.Directory.Exists(strFue) Then
                        Try
                            System.IO.Directory.CreateDirectory(strFue)
                        Catch ex As Exception
                        End Try
                    End If
                    ' The parent and child each have their own Try, so a failed parent still lets
                    ' the child attempt run. CreateDirectory would build the parent anyway.
                    strFue = Mid(CurDir(), 1, 2) & _
                    "\BDrive\ZBack"
                    If Not System.IO.Directory.Exists(strFue) Then
                        Try
                            System.IO.Directory.CreateDirectory(strFue)
                        Catch ex As Exception
                        End Try
                    End If
                ' Mode 1 builds the same two folders under the server's \c share instead of the
                ' local drive.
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
            'estación
            Select Case modCnx
                ' For other locations the folder layout is the same, and only the ZBack name
                ' changes.
                Case 0, 2
                    strFue = Mid(CurDir(), 1, 2) & "\BDrive"
                    If Not System.IO.Directory.Exists(strFue) Then
                        Try
                            System.IO.Directory.CreateDirectory(strFue)
                        Catch ex As Exception
                        End Try
                    End If
                    ' The location number is appended with no separator. For example, modNumLoc
                    ' "012" on drive D gives "D:\BDrive\ZBack012".
                    strFue = Mid(CurDir(), 1, 2) & _
                    "\BDrive\ZBack" & modNumLoc
                    If Not System.IO.Directory.Exists(strFue) Then
                        Try
                            System.IO.Directory.CreateDirectory(strFue)
                        Catch ex As Exception
                        End Try
                    End If

                ' On the server share each location also gets its own ZBack folder, so several
                ' locations can share one BDrive.
                Case 1
                    strPath = "\\" & modNomSvrSql & "\c\BDrive"
                    If Not System.IO.Directory.Exists(strPath) Then
                        Try
                            System.IO.Directory.CreateDirectory(strPath)
                        Catch ex As Exception
                        End Try
                    End If
                    ' The server name and location number go straight into the path. An empty or
                    ' unexpected server name makes the path invalid, and the failure is caught and
                    ' ignored.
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
