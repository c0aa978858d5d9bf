' Holds the daily backup transfer, the check that installed sales are registered in cardex, the
' quantified total and the toolbar commands of the sale installation form. The Instalar button
' refuses an audited month, then reads the location and asks before reinstalling a sale already
' installed. It then installs the sale and sums OpeCua, once or twice depending on a flag in
' modVecCom. Afterwards it either restores files or records the date and shows the totals. The
' flag bolErrTransf, set by the transfer routines, decides which of those branches runs. mMet
' picks how problems are reported: 0 shows a message box and 1 appends to Bitacora_Iar.log.
' Auditar fills the hidden grid from vwAnvTot, checks each row against OpeDoc and writes the rows
' not found to a text file that it opens in Notepad.
Imports System.Data.SqlClient
Imports System.IO

Namespace JalnoLor
Partial Public Class frmIar_AltInsVtaPdv
    Inherits System.Windows.Forms.Form

#Region "Respaldo del día"
    ''' <summary>
    ''' Copies the day's backup (strBKaaaammdd) from the Pdv backup folder to TrfIar, fetching it
    ''' first from the location's server when the folder lacks it. With no backup, bolExisteArch
    ''' ends False and bolErrTransf True.
    ''' </summary>
    Private Sub Copia_BKmmddaaaa()
        ProcesoTraer_archivos()
        If bolErrTransf Then
            bolExisteArch = False
        Else
            Try
                ' A failed copy is swallowed, so nothing here tells the caller that TrfIar lacks
                ' the file.
                FileCopy(strPathVenta & "\" & strBKaaaammdd, mstrPathIar & "\" & strBKaaaammdd)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills bolErrTransf, which Copia_BKmmddaaaa and the toolbar handlers read. bolError only
    ''' records the download's own outcome.
    ''' </summary>
    Private Sub Traer_archivos()
        'Se trae el respaldo del día del servidor de la localización a la carpeta de respaldos del Pdv
        bolError = False
        ' No separator is inserted between the three parts, so modPathUrl and strPathBKPdv must
        ' already end in "/" for the URL to be valid.
        strFue = modPathUrl & strPathBKPdv & strBKaaaammdd
        strDes = strPathVenta & "\" & strBKaaaammdd
        Try
            ' The arguments show progress UI, use a 500 ms timeout and overwrite an existing file.
            ' A user cancel throws, so a cancel counts as a failed transfer like a network error.
            My.Computer.Network.DownloadFile(strFue, strDes, "", "", True, 500, True, Microsoft.VisualBasic.FileIO.UICancelOption.ThrowException)
        Catch ex As Exception
            bolError = True
        End Try

        ' Either a caught exception or no file at the destination counts as a failure.
        If bolError Or Not File.Exists(strDes) Then
            ' Any mMet other than 0 or 1 reports nothing, but the failure is still flagged below.
            Select Case mMet
                Case 0
                    MessageBox.Show("No localizó la venta solicitada, o" & Chr(13) & _
                                    "No se estableció comunicación con el Servidor.", _
                                    "Status", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)
                Case 1
                    strMsgLog = "No localizó la venta solicitada " & strBKaaaammdd
                    Grabar_ErrLog()
            End Select
            Try
                ' Removes any partial download so a later copy can't pick up a truncated backup.
                ' When there is no file, the error is ignored.
                Kill(strDes)
            Catch ex As Exception
            End Try
            bolErrTransf = True
        Else
            bolErrTransf = False
        End If
    End Sub

    ''' <summary>
    ''' The folders are checked in this order: transfer, Pdv backups, documents. A folder that can't
    ''' be created is skipped silently, so later file operations in it fail on their own.
    ''' </summary>
    Private Sub Verificar_carpetas()
        'Valida la existencia de las carpetas de transferencia, de respaldos del Pdv y de documentos
        For Each strCarpeta As String In New String() {strPathIar, strPathVenta, strPathDocs}
            If Not System.IO.Directory.Exists(strCarpeta) Then
                Try
                    System.IO.Directory.CreateDirectory(strCarpeta)
                Catch ex As Exception
                End Try
            End If
        Next
    End Sub
#End Region

    Private Sub Reasignar_NombreLargo()
        'Los mnus no traen nombre largo: se les asigna el nombre corto
        If strNomPlu = "" Or strNomPlu = "NULL" Then
            strNomPlu = strNcoPlu
        End If
    End Sub

    Private Sub Grabar_ErrLog()
        ' Takes the drive part of the current directory: "C:\Sierra" gives "C:", so the log lands
        ' in C:\SierraDocs\Pdv.
        Dim strlRuta As String = Mid(CurDir(), 1, 2)
        Dim OpenBit As System.IO.StreamWriter
        ' Opens the log in append mode. There is no Try here, so a missing SierraDocs\Pdv folder
        ' raises the error to the caller.
        OpenBit = My.Computer.FileSystem.OpenTextFileWriter(strlRuta + "\SierraDocs\Pdv" & "\Bitacora_Iar.log", True)
        ' The upper-cased stamp puts the month abbreviation in capitals. Two spaces separate the
        ' stamp from strMsgLog.
        OpenBit.WriteLine((Format(Now, "dd-MMM-yyyy  HH:mm:ss  ")).ToUpper + strMsgLog)
        OpenBit.Close()
    End Sub

    ''' <summary>
    ''' Reads the branch row for strNumSuc by column position: 1 name, 2 URL, 3 vector, 5
    ''' IVA-included flag, 6 IVA rate. Column 4 is not read. Each column falls back to its own
    ''' default when the read fails, for example on NULL. The values are copied into modPathUrl,
    ''' modIvaSuc and modDecIvaSuc, which later steps use.
    ''' </summary>
    Private Sub Leer_Suc()

        strNomSuc = ""

        Try

            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()


            strLoc = "SELECT * FROM OpeSuc WHERE OpeSuc_Cve = " & PreparaStr(strNumSuc)
            cmdLoc = New SqlClient.SqlCommand(strLoc, cnnBDOpeLoc)
            dapLoc.SelectCommand = New SqlClient.SqlCommand(strLoc, cnnBDOpeLoc)
            darLoc = cmdLoc.ExecuteReader()

            If darLoc.HasRows Then
                If darLoc.Read Then

                    Try
                        strNomSuc = darLoc.GetString(1).Trim
                    Catch ex As Exception
                        strNomSuc = ""
                    End Try

                    Try
                        modUrl = darLoc.GetString(2).Trim
                    Catch ex As Exception
                        modUrl = ""
                    End Try

                    modPathUrl = modUrl

                    Try
                        modVecSup = darLoc.GetString(3).Trim
                    Catch ex As Exception
                        ' The fallback is "00000000", eight zero flags.
                        modVecSup = StrDup(8, "0")
                    End Try

                    Try
                        modIvi = darLoc.GetString(5).Trim
                    Catch ex As Exception
                        modIvi = "0"
                    End Try

                    modIvaSuc = modIvi

                    Try
                        modIva = darLoc.GetDecimal(6)
                    Catch ex As Exception
                        modIva = 0
                    End Try

                    modDecIvaSuc = modIva

                End If
            End If

        Catch ex As Exception
            ' Errors are shown and not rethrown, so the caller continues with strNomSuc as "" and
            ' the module values unchanged or defaulted.
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdLoc.Dispose()
            dapLoc.Dispose()
            darLoc.Close()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Loads vwAnvTot, ordered by date, into a new DataSet and binds its default view to grdCdx.
    ''' davCdx is the view that Verificar_Ventas walks afterwards.
    ''' </summary>
    Private Sub Exhibe_Grid()

        Try

            dasCdx.Clear()

            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()

            strCdx = "SELECT * FROM vwAnvTot ORDER BY aFec"

            dapCdx.SelectCommand = New SqlClient.SqlCommand(strCdx, cnnBDOpeCdx)

            dasCdx = New DataSet()

            ' The timeout applies only to this Fill.
            dapCdx.SelectCommand.CommandTimeout = mTimeOut

            dapCdx.Fill(dasCdx, "tabCdx")

            datCdx = dasCdx.Tables("tabCdx")

            If dasCdx IsNot Nothing Then

                davCdx = New DataView()
                davCdx = dasCdx.Tables("tabCdx").DefaultView

                ' Bajo Mono un DataGrid fija su fila actual sólo con su ventana creada, y grdCdx está oculto.
                Dim hndGrd As IntPtr = grdCdx.Handle
                grdCdx.DataSource = davCdx

                ' -1 means the view has no rows. Otherwise the first row is made current and
                ' selected.
                If grdCdx.CurrentRowIndex <> -1 Then

                    grdCdx.CurrentRowIndex = 0
                    grdCdx.Select(grdCdx.CurrentRowIndex)

                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try

    End Sub

#Region "Verifica venta instalada"
    ''' <summary>
    ''' For each row of vwAnvTot, moves the grid to that row, takes the date and branch, and asks
    ''' Leer_Doc whether a sale document exists. Rows without one go to strArchCdx. Example: with 10
    ''' rows of which 3 are missing, the file gets the heading plus 3 lines, and the message reads
    ''' "3 de 10 ventas".
    ''' </summary>
    Private Sub Verificar_Ventas()

        Exhibe_Grid()
        ' intMax is set before Parametros_ProgressBar so the bar can be sized to the row count.
        intMax = davCdx.Count
        Parametros_ProgressBar()
        intKont = 0

        Try
            ' Removes the previous report. A missing file is ignored.
            Kill(strArchCdx)
        Catch ex As Exception
        End Try

        ' File number 1 is used by every Print, PrintLine and FileClose below, so no other file
        ' may hold that number while this runs.
        FileOpen(1, strArchCdx, OpenMode.Output)
        Try

        ' The connection stays open across the loop because Leer_Doc runs its reader on it and
        ' does not open it itself.
        cnnBDOpeDoc.ConnectionString = modstrcnnBDOpe
        cnnBDOpeDoc.Open()

        For intI = 0 To davCdx.Count - 1
            grdCdx.CurrentRowIndex = intI
            PBar1.PerformStep()

            Try
                datFec = davCdx.Item(grdCdx.CurrentRowIndex)("aFec")
            Catch ex As Exception
                ' A row without a usable date is checked against today's date.
                datFec = Today
            End Try

            Try
                strNumSuc = davCdx.Item(grdCdx.CurrentRowIndex)("aNumSuc")
            Catch ex As Exception
                strNumSuc = ""
            End Try


            Leer_Doc()

            If bolExisteDoc = False Then
                ' intKont still at 0 means this is the first missing sale, so the heading is
                ' written only once.
                If intKont = 0 Then
                    strLinea = "VENTAS NO REGISTRADAS EN CARDEX"
                    Try
                        Print(1, strLinea)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message.ToString)
                    End Try
                    ' Print writes no line end, so PrintLine closes each record.
                    PrintLine(1)
                End If
                intKont = intKont + 1
                strLinea = ""
                strLinea = strLinea + datFec.ToShortDateString & "    "
                strLinea = strLinea + strNumSuc
                Try
                    Print(1, strLinea)
                Catch ex As Exception
                    MessageBox.Show(ex.Message.ToString)
                End Try
                PrintLine(1)
            End If

        Next intI

        cnnBDOpeDoc.Close()
        cnnBDOpeDoc.Dispose()
        Catch ex As Exception
            cnnBDOpeDoc.Close()
            FileClose(1)
            Throw
        End Try

        PBar1.Visible = False
        Dim bytArch(0) As Integer
        ' FileClose takes a ParamArray of file numbers; the one-element array closes file 1.
        bytArch(0) = 1
        FileClose(bytArch)

        Beep()
        If intKont = 0 Then
            MessageBox.Show("Las " + davCdx.Count.ToString + " ventas, estan registradas en cardex.", "Todo registrado...", MessageBoxButtons.OK)
        Else
            MessageBox.Show(intKont.ToString + " de " + davCdx.Count.ToString + " ventas, no estan registradas en cardex.", "Instalar ventas en cardex...", MessageBoxButtons.OK)
            Exhibe_archivo()
        End If

    End Sub

    ''' <summary>
    ''' Sets bolExisteDoc when OpeDoc has any type "V" document for datFec, formatted as 8 digits
    ''' year-month-day. The branch is added to the filter only when position 89 of modVecFac is "1"
    ''' and strNumSuc is not empty. Otherwise any branch matches. The caller must have cnnBDOpeDoc
    ''' open.
    ''' </summary>
    Private Sub Leer_Doc()

        Try
            bolExisteDoc = False
            dasDoc.Clear()

            strFechag = Format(datFec.Date, "yyyyMMdd")

            If Mid$(modVecFac, 89, 1) = "1" Then
                If strNumSuc = "" Then
                    strDoc = "SELECT * FROM OpeDoc WHERE OpeDoc_Fec = " + PreparaStr(strFechag) + " AND OpeDoc_Tip = " + PreparaStr("V")
                Else
                    strDoc = "SELECT * FROM OpeDoc WHERE OpeDoc_Fec = " + PreparaStr(strFechag) + " AND OpeDoc_Tip = " + PreparaStr("V") + " AND OpeDoc_NumSuc = " + PreparaStr(strNumSuc)
                End If
            Else
                strDoc = "SELECT * FROM OpeDoc WHERE OpeDoc_Fec = " + PreparaStr(strFechag) + " AND OpeDoc_Tip = " + PreparaStr("V")
            End If

            cmdDoc = New SqlCommand(strDoc, cnnBDOpeDoc)
            dapDoc.SelectCommand = New SqlCommand(strDoc, cnnBDOpeDoc)
            darDoc = cmdDoc.ExecuteReader()
            If darDoc.HasRows Then
                bolExisteDoc = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)

        Finally
            cmdDoc.Dispose()
            dapDoc.Dispose()
            ' The reader is closed so the next ExecuteReader on the same open connection can run,
            ' since a SqlConnection allows one open reader by default.
            If darDoc IsNot Nothing Then darDoc.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Opens the report in the notepad.exe found under strPF plus strDirUtiCdx. WaitForExit holds
    ''' this form until the user closes Notepad.
    ''' </summary>
    Private Sub Exhibe_archivo()

        Try
            proLoc = New Process()
            proLoc.StartInfo.FileName = strPF + strDirUtiCdx + "\notepad.exe"
            proLoc.StartInfo.Arguments = strArchCdx
            proLoc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            proLoc.Start()
            proLoc.WaitForExit()
            proLoc.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub
#End Region

#Region "Suma cuantificada"
    ''' <summary>
    ''' Leaves in decSum the total of OpeCua_Imp. The Open is outside the Try, so a connection
    ''' failure goes to the caller instead of zeroing decSum.
    ''' </summary>
    Private Sub Calcular_Cuantif()

        cnnBDSum.ConnectionString = modstrcnnBDOpe
        cnnBDSum.Open()

        strSum = "SELECT SUM(OpeCua_Imp) FROM OpeCua"
        cmdSum = New SqlCommand(strSum, cnnBDSum)

        Try
            ' SUM over an empty table returns NULL, which is taken as zero.
            Dim objSum As Object = cmdSum.ExecuteScalar()
            If IsDBNull(objSum) Then
                decSum = 0
            Else
                ' The object is converted implicitly to decSum's type.
                decSum = objSum
            End If
        Catch ex As Exception
            ' On a query error the total is taken as zero and reported according to mMet.
            decSum = 0
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        End Try

        cnnBDSum.Close()
        cnnBDSum.Dispose()

    End Sub
#End Region

#Region "Toolbars"
    Private Sub AyudaToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AyudaToolStripButton.Click
        Try
            Dim frmEspAyudIniDia As New frmIar_Información2
            frmEspAyudIniDia.ShowDialog()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub InstalarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InstalarToolStripButton.Click

        Try
            Dim stra As String = mMesAud
            ' mMesAud holds one flag per month, indexed by the chosen month: in March the third
            ' character is read. A short or empty string throws here; the error is ignored and
            ' installation goes on.
            If Mid(stra, dtpFecha.Value.Month, 1) = "1" Then
                Beep()
                MessageBox.Show("AVISO: El mes está auditado.  " + Chr(13) + "No se permite registrar movimientos.", "Mes auditado...", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Cursor.Current = Cursors.WaitCursor

        ' modNumLoc must be set before Leer_Loca and Leer_Anv, which read the location and the
        ' existing installation.
        modNumLoc = lblNumLoc.Text
        Leer_Loca()
        Leer_Anv()

        If bolExisteAnv = True Then
            Respuesta = MessageBox.Show("La fecha de venta " + dtpFecha.Value.Date.ToShortDateString + Chr(13) + lblNumLoc.Text + " " + lblNombreLoc.Text.Trim + Chr(13) + "ya fué instalada y registrada." + Chr(13) + "Desea volver a instalarla ?." + Chr(13) + Chr(13) + "Nota: Se sustituye, no se duplica", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
            ' MsgBoxResult.Yes and DialogResult.Yes share the value 6, so the comparison holds.
            If Respuesta <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If

        Instalar_Venta()

        Calcular_Cuantif()
        decCto1 = decSum
        ' With flag 132 of modVecCom on, the sale is installed and summed a second time. decCto1
        ' and decCto2 keep the two totals.
        If Mid$(modVecCom, 132, 1) = "1" Then
            Instalar_Venta()
            Calcular_Cuantif()
            decCto2 = decSum
        End If

        'Actividad del sistema
        If bolErrTransf = False Then
            strTipo = "P"
            strActividad = "Proceso automático: Instalación de venta Loc " + modNumLoc + " del " + dtpFecha.Value.ToShortDateString
            Registra_seguridad()
        End If

        ' A failed transfer restores the previous files. Otherwise the date is saved and totals
        ' computed; decPluVnc of 0 means every plus was quantified.
        If bolErrTransf = True Then
            Restaurar_archivos()
            MessageBox.Show("Error al instalar Venta del dia " + dtpFecha.Value.ToShortDateString + ".", "No se localizó la venta...", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Call Grabar_FechaVenta()

            Calcular_Vta()
            Calcular_Venta()

            Select Case decPluVnc
                Case 0
                    MessageBox.Show("                Venta del dia " + dtpFecha.Value.Date.ToShortDateString + Chr(13) + Chr(13) + "=== VENTA CUANTIFICADA CORRECTAMENTE ===" + Chr(13) + Chr(13) + "                " + Format(decT + decIva, "#,##0.00").ToString + "   Venta total" + Chr(13) + Chr(13) + "                " + Format(decPluTot, "##0").ToString + "   plus cuantificados" + Chr(13) + Chr(13), lblNumLoc.Text + " " + lblNombreLoc.Text, MessageBoxButtons.OK, MessageBoxIcon.None)
                Case Else
                    MessageBox.Show("                Venta del dia " + dtpFecha.Value.Date.ToShortDateString + Chr(13) + Chr(13) + "**************************************************" + Chr(13) + "***     DIFERENCIA EN VENTA CUANTIFICADA    ***" + Chr(13) + "**************************************************" + Chr(13) + Chr(13) + "                " + Format(decT + decIva, "#,##0.00").ToString + "   Venta total" + Chr(13) + Chr(13) + "                " + Format(decPluVnc, "##0").ToString + " de " + Format(decPluTot, "##0").ToString + "   plus no cuantificados" + Chr(13) + Chr(13), lblNumLoc.Text + " " + lblNombreLoc.Text, MessageBoxButtons.OK, MessageBoxIcon.None)
            End Select

        End If

        Cursor.Current = Cursors.Default
        ' modStaRep is 1 only while frmIar_ConsultarVnc is open, and is reset to 0 after it
        ' closes.
        If decVnc > 0 Then
            Cursor.Current = Cursors.WaitCursor
            Dim frmEsp2 As New frmIar_ConsultarVnc
            modStaRep = 1
            frmEsp2.ShowDialog()
            modStaRep = 0
            Cursor.Current = Cursors.Default
        End If

    End Sub

    Private Sub VerificarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerificarToolStripButton.Click

        Respuesta = MessageBox.Show("Este Proceso: " + Chr(13) + _
           "Verifica que la tabla de iva asignada al UPC, sea la misma que en inventarios." & Chr(13) & _
           Chr(13) + "1. Instala la venta del dia " + dtpFecha.Value.Date.ToShortDateString + Chr(13) + _
           "2. Verifica la tabla de iva de los Upc." + Chr(13), "Verificar tabla de iva...", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)

        If Respuesta = MsgBoxResult.Yes Then
            Verificar_IvaUpc()
            ' The same transfer flag as in Instalar decides whether files are restored. intStaTxt
            ' of 1 means a text file of mismatches was produced to show.
            If bolErrTransf = True Then
                Restaurar_archivos()
                MessageBox.Show("Error al instalar Venta del dia " + dtpFecha.Value.ToShortDateString + ".", "No se localizó la venta...", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                If intStaTxt = 1 Then
                    Beep()
                    Exhibe_ArchivoTxt()
                Else
                    MessageBox.Show("Las tablas de iva asignadas son correctas ", "Verificación correcta...", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End If

    End Sub

    Private Sub AuditarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuditarToolStripButton.Click
        Beep()
        Respuesta = MessageBox.Show("Este proceso verifica que las ventas instaladas," + Chr(13) + _
            "se encuentren registradas en cardex" + Chr(13), "Confirmar!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
        If Respuesta = MsgBoxResult.Yes Then

            Cursor.Current = Cursors.WaitCursor
            ' The wait cursor covers the whole check, including the time Notepad stays open.
            Verificar_Ventas()
            Cursor.Current = Cursors.Default

        End If
    End Sub

    ''' <summary>
    ''' Today's sale is read from the live Pdv database (no backup), so today's date is allowed;
    ''' unchecked, the usual date range comes back.
    ''' </summary>
    Private Sub chkVtaHoy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVtaHoy.CheckedChanged
        If chkVtaHoy.Checked Then
            ' MaxDate is raised before Value is set, so today is not rejected when the earlier
            ' range ended before today.
            dtpFecha.MaxDate = Today
            dtpFecha.Value = Today
            dtpFecha.Enabled = False
        Else
            Rango_Fecha()
            dtpFecha.Enabled = True
        End If
    End Sub
#End Region

End Class
End Namespace
