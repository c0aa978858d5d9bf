' Checks that each installed sale listed in the grid has a matching OpeDoc sales document, and
' handles the form's toolbar buttons for installing a day's sale, verifying IVA tables and
' auditing. Verificar_Ventas walks the grid rows, calls Leer_Doc on one shared open connection for
' each row, and writes every unmatched date and branch to a text report through file number 1.
' Exhibe_archivo then opens that report in a viewer. Values pass between methods through
' form-level fields such as datFec, strNumSuc, bolExisteDoc, strLinea and decSum. Registra_error
' and Registra_error2 also print to file number 1, so that file must already be open when they are
' called.
Imports System.Data.SqlClient

Namespace JalnoLor
Partial Public Class frmIar_AltInsVta
    Inherits System.Windows.Forms.Form

#Region "Declara datos"
    ''' <summary>
    ''' Checked right after Leer_Anv in the install handler; when True, the user must confirm before
    ''' the sale is installed again.
    ''' </summary>
    Private bolExisteAnv As Boolean
    ''' <summary>
    ''' Scratch buffer that holds one right-aligned amount column while Registra_error and
    ''' Registra_error2 build a line.
    ''' </summary>
    Private strImp As String

#End Region

#Region "Verifica venta instalada"
    ''' <summary>
    ''' Counts in intKont the grid rows with no OpeDoc document of type "V". It writes each of those
    ''' rows to the report file, then shows a summary and opens the report when the count is not
    ''' zero.
    ''' </summary>
    Private Sub Verificar_Ventas()

        Exhibe_Grid()
        intMax = davCdx.Count
        Parametros_ProgressBar()
        intKont = 0

        ' Removes the previous report so it starts empty; a failure, such as the file not
        ' existing, is ignored.
        Try
            Kill(strArchCdx)
        Catch ex As Exception
        End Try

        ' File number 1 stays open for the whole loop, and every Print and PrintLine below writes
        ' to it.
        FileOpen(1, strArchCdx, OpenMode.Output)
        Try

        ' Leer_Doc runs its query on this connection, so it must be open before the loop and stay
        ' open until the loop ends.
        cnnBDOpeDoc.ConnectionString = modstrcnnBDOpe
        cnnBDOpeDoc.Open()

        For intI = 0 To davCdx.Count - 1
            ' Rows are read through CurrentRowIndex, which is kept equal to intI.
            grdCdx.CurrentRowIndex = intI
            PBar1.PerformStep()

            Try
                ' A missing or unreadable date falls back to today, so the row is still checked
                ' rather than skipped.
                datFec = davCdx.Item(grdCdx.CurrentRowIndex)("aFec")
            Catch ex As Exception
                datFec = Today
            End Try

            Try
                ' An empty branch number makes Leer_Doc leave out the branch filter.
                strNumSuc = davCdx.Item(grdCdx.CurrentRowIndex)("aNumSuc")
            Catch ex As Exception
                strNumSuc = ""
            End Try


            Leer_Doc()

            If bolExisteDoc = False Then
                ' The heading is written only once, before the first missing sale, while intKont
                ' is still zero.
                If intKont = 0 Then
                    strLinea = "VENTAS NO REGISTRADAS EN CARDEX"
                    Try
                        Print(1, strLinea)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message.ToString)
                    End Try
                    PrintLine(1)
                End If
                intKont = intKont + 1
                strLinea = ""
                ' The line holds the short date, four spaces, then the branch number.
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
            ' Closes the connection and the report file, then rethrows the error, so the summary
            ' messages below never run after a failure.
            cnnBDOpeDoc.Close()
            FileClose(1)
            Throw
        End Try

        PBar1.Visible = False
        ' FileClose takes a list of file numbers; this array holds only 1, so only the report file
        ' is closed.
        Dim bytArch(0) As Integer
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
    ''' Sets bolExisteDoc to True when at least one OpeDoc row of type "V" exists for datFec. A
    ''' query error is shown and leaves the flag False, so Verificar_Ventas reports that row as
    ''' unregistered.
    ''' </summary>
    Private Sub Leer_Doc()

        Try
            bolExisteDoc = False
            dasDoc.Clear()

            ' The date becomes eight digits for year, month and day with no separators, which is
            ' then compared to OpeDoc_Fec.
            strFechag = Format(datFec.Date, "yyyyMMdd")

            ' The branch filter is added only when position 89 of modVecFac is "1" and a branch
            ' number is present.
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
            ' Closing the reader in Finally frees the shared connection for the next row, because
            ' a SqlConnection allows only one open data reader at a time.
            cmdDoc.Dispose()
            dapDoc.Dispose()
            If darDoc IsNot Nothing Then darDoc.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Opens the report with notepad.exe from the strPF plus strDirUtiCdx folder and blocks until
    ''' the viewer is closed; any launch error is shown.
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

#Region "Crea tabla Or1"
    ''' <summary>
    ''' Builds an INSERT of strRcd and strLinea and hands it to Actualiza_datos2 through strDatos;
    ''' any error is shown.
    ''' </summary>
    Private Sub Grabar_Or1()

        Try
            ' OpeOr1_Rcd is the primary key, so inserting an strRcd value that already exists
            ' fails and the error message is shown.
            strOr1 = "INSERT INTO OpeOr1 VALUES (" + PreparaStr(strRcd) + "," + PreparaStr(strLinea) + ")"
            dapOr1.InsertCommand = New SqlCommand(strOr1, cnnBDOpe)
            strDatos = strOr1
            Actualiza_datos2()

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapOr1.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Tries to create OpeOr1 and ignores any error, such as the table already existing, then
    ''' truncates the table so it starts empty.
    ''' </summary>
    Private Sub Crear_TablaOr1()

        strOr1 = "CREATE TABLE OpeOr1 (OpeOr1_Rcd char(5) NOT NULL, OpeOr1_Lin char(126), PRIMARY KEY (OpeOr1_Rcd))"
        dapOr1.InsertCommand = New SqlCommand(strOr1, cnnBDOpe)
        strDatos = strOr1
        Try
            cnnBDOr1.ConnectionString = modstrcnnBDOpe
            cnnBDOr1.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOr1)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
        Finally
            cmdDatos.Dispose()
            cnnBDOr1.Close()
            cnnBDOr1.Dispose()
        End Try

        Try
            ' The TRUNCATE statement runs through Actualiza_datos2, which receives it in strDatos.
            strOr1 = "TRUNCATE TABLE OpeOr1"
            dapOr1.DeleteCommand = New SqlCommand(strPlu, cnnBDOpe)
            strDatos = strOr1
            Actualiza_datos2()

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapOr1.Dispose()

        End Try


    End Sub
#End Region

#Region "Registra error"
    ''' <summary>
    ''' Writes one line to file 1: the current timestamp, the selected date, then three amounts,
    ''' each 13 characters wide: the total with IVA, the quantified sum, and their difference. For
    ''' example, decT 1000, decIva 160 and decSum 1150 give 1,160.00, 1,150.00 and 10.00.
    ''' </summary>
    Private Sub Registra_error()
        strLinea = ""
        strLinea = strLinea + Format(Now, "dd/MM/yyyy HH:mm:ss").ToString + "  "
        strLinea = strLinea + dtpFecha.Value.ToShortDateString + "  "

        strImp = Format(decT + decIva, "#,##0.00").ToString
        ' Pads on the left to 13 characters; for example, "1,160.00" has 8 characters and gets 5
        ' spaces.
        strImp = StrDup((13 - Len(strImp)), " ") + strImp
        strLinea = strLinea + strImp + "   "

        strImp = Format(decSum, "#,##0.00").ToString
        strImp = StrDup((13 - Len(strImp)), " ") + strImp
        strLinea = strLinea + strImp + "   "

        strImp = Format(decT + decIva - decSum, "#,##0.00").ToString
        strImp = StrDup((13 - Len(strImp)), " ") + strImp
        strLinea = strLinea + strImp + "   "

        ' Print errors are ignored, so a failed write does not stop the caller.
        Try
            Print(1, strLinea)
        Catch ex As Exception
        End Try
        PrintLine(1)
    End Sub

    ''' <summary>
    ''' Same layout as Registra_error, but compares decCto1 with decCto2 and shows their difference.
    ''' </summary>
    Private Sub Registra_error2()
        strLinea = ""
        strLinea = strLinea + Format(Now, "dd/MM/yyyy HH:mm:ss").ToString + "  "
        strLinea = strLinea + dtpFecha.Value.ToShortDateString + "  "

        strImp = Format(decCto1, "#,##0.00").ToString
        strImp = StrDup((13 - Len(strImp)), " ") + strImp
        strLinea = strLinea + strImp + "   "

        strImp = Format(decCto2, "#,##0.00").ToString
        strImp = StrDup((13 - Len(strImp)), " ") + strImp
        strLinea = strLinea + strImp + "   "

        strImp = Format(decCto1 - decCto2, "#,##0.00").ToString
        strImp = StrDup((13 - Len(strImp)), " ") + strImp
        strLinea = strLinea + strImp + "   "

        Try
            Print(1, strLinea)
        Catch ex As Exception
        End Try
        PrintLine(1)
    End Sub
#End Region

#Region "Suma cuantificada"
    ''' <summary>
    ''' Stores the total of OpeCua_Imp in decSum. When the table is empty, SUM returns NULL, the
    ''' conversion fails, and decSum becomes 0.
    ''' </summary>
    Private Sub Calcular_Cuantif()

        cnnBDSum.ConnectionString = modstrcnnBDOpe
        cnnBDSum.Open()

        strSum = "SELECT SUM(OpeCua_Imp) FROM OpeCua"
        cmdSum = New SqlCommand(strSum, cnnBDSum)

        Try
            decSum = cmdSum.ExecuteScalar()
        Catch ex As Exception
            decSum = 0
        End Try

        cnnBDSum.Close()
        cnnBDSum.Dispose()

    End Sub
#End Region

#Region "Toolbars"
    Private Sub AyudaToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AyudaToolStripButton.Click
        ' Any error while opening the help dialog is ignored.
        Try
            Dim frmEspAyudIniDia As New frmIar_Información2
            frmEspAyudIniDia.ShowDialog()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Blocks installing in an audited month, asks before reinstalling, installs the sale, compares
    ''' the quantified sums, then reports the result.
    ''' </summary>
    Private Sub InstalarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InstalarToolStripButton.Click

        Try
            Dim stra As String = mMesAud
            ' mMesAud holds one character per month, so March checks position 3; "1" means the
            ' month is audited. An error here does not block installing.
            If Mid(stra, dtpFecha.Value.Month, 1) = "1" Then
                Beep()
                MessageBox.Show("AVISO: El mes está auditado.  " + Chr(13) + "No se permite registrar movimientos.", "Mes auditado...", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Cursor.Current = Cursors.WaitCursor

        modNumLoc = lblNumLoc.Text
        Leer_Loca()
        Leer_Anv()

        If bolExisteAnv = True Then
            Respuesta = MessageBox.Show("La fecha de venta " + dtpFecha.Value.Date.ToShortDateString + Chr(13) + lblNumLoc.Text + " " + lblNombreLoc.Text.Trim + Chr(13) + "ya fué instalada y registrada." + Chr(13) + "Desea volver a instalarla ?." + Chr(13) + Chr(13) + "Nota: Se sustituye, no se duplica", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
            ' No is the default button, so pressing Enter cancels the reinstall.
            If Respuesta <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If

        Instalar_Venta()

        ' The sum after the first install goes to decCto1. When position 132 of modVecCom is "1",
        ' the sale is installed again and the new sum goes to decCto2.
        Calcular_Cuantif()
        decCto1 = decSum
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

        ' After a failed transfer the files are restored and no sale date is recorded.
        If bolErrTransf = True Then
            Restaurar_archivos()
            MessageBox.Show("Error al instalar Venta del dia " + dtpFecha.Value.ToShortDateString + ".", "No se localizó la venta...", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Call Grabar_FechaVenta()

            Calcular_Vta()
            Calcular_Venta()

            ' A decPluVnc of zero means every PLU was quantified; otherwise the message shows the
            ' unquantified count out of decPluTot.
            Select Case decPluVnc
                Case 0
                    MessageBox.Show("                Venta del dia " + dtpFecha.Value.Date.ToShortDateString + Chr(13) + Chr(13) + "=== VENTA CUANTIFICADA CORRECTAMENTE ===" + Chr(13) + Chr(13) + "                " + Format(decT + decIva, "#,##0.00").ToString + "   Venta total" + Chr(13) + Chr(13) + "                " + Format(decPluTot, "##0").ToString + "   plus cuantificados" + Chr(13) + Chr(13), lblNumLoc.Text + " " + lblNombreLoc.Text, MessageBoxButtons.OK, MessageBoxIcon.None)
                Case Else
                    MessageBox.Show("                Venta del dia " + dtpFecha.Value.Date.ToShortDateString + Chr(13) + Chr(13) + "**************************************************" + Chr(13) + "***     DIFERENCIA EN VENTA CUANTIFICADA    ***" + Chr(13) + "**************************************************" + Chr(13) + Chr(13) + "                " + Format(decT + decIva, "#,##0.00").ToString + "   Venta total" + Chr(13) + Chr(13) + "                " + Format(decPluVnc, "##0").ToString + " de " + Format(decPluTot, "##0").ToString + "   plus no cuantificados" + Chr(13) + Chr(13), lblNumLoc.Text + " " + lblNombreLoc.Text, MessageBoxButtons.OK, MessageBoxIcon.None)
            End Select

        End If

        Cursor.Current = Cursors.Default
        ' modStaRep is 1 only while the dialog is open and is reset to 0 after it closes.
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

        ' Verificar_IvaUpc installs the day's sale first, so a transfer error is handled the same
        ' way as in the install handler.
        If Respuesta = MsgBoxResult.Yes Then
            Verificar_IvaUpc()
            If bolErrTransf = True Then
                Restaurar_archivos()
                MessageBox.Show("Error al instalar Venta del dia " + dtpFecha.Value.ToShortDateString + ".", "No se localizó la venta...", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                ' An intStaTxt value of 1 means mismatches were found and a text file is shown;
                ' any other value reports success.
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
        ' No is the default button, so the check runs only on an explicit Yes.
        If Respuesta = MsgBoxResult.Yes Then

            Cursor.Current = Cursors.WaitCursor
            Verificar_Ventas()
            Cursor.Current = Cursors.Default

        End If
    End Sub
#End Region

End Class
End Namespace
