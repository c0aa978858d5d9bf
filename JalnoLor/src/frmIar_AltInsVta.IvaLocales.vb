' Checks the tax (IVA) code on each sales record of a dated transfer file against the code stored
' for the matching supply in OpeIns, and can then push the file's codes back into that table.
' Verificar_IvaUpc prepares the files from the backup zip, scans the order file and writes
' mismatches and unknown items to Ivas.txt through Grabar_ArchivoTxt; Exhibe_ArchivoTxt opens that
' report. Actualizar_TablaDeIva repeats the same scan but reuses intReg and strOrder1 from the
' verification pass, so it must run after it. The remaining routines load branch data from OpePrm
' and OpeSuc into shared module variables and labels, and fill a grid from a view.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System.Management

Namespace JalnoLor
Partial Public Class frmIar_AltInsVta
    Inherits System.Windows.Forms.Form

    Dim strPrm As String

    ''' <summary>
    ''' Read right after each Leer_Upc call as the found or not-found result of the query left in
    ''' strIns.
    ''' </summary>
    Dim bolExisteUpc As Boolean

    ''' <summary>
    ''' Supply key shown in the mismatch report next to the matched supply's description.
    ''' </summary>
    Dim strCveIns As String
    ''' <summary>
    ''' Supply key derived from an all-zero-prefixed UPC; see the lookup choice in the scan loops.
    ''' </summary>
    Dim strCveUpc As String

    ''' <summary>
    ''' One report line, built by the scan and written by Grabar_ArchivoTxt.
    ''' </summary>
    Dim strLinea2 As String
    Dim strTxt As String
    Dim strDesc As String

    ''' <summary>
    ''' Tax code of the matched supply; Actualizar_TablaDeIva overwrites it with the file's code
    ''' before building the UPDATE.
    ''' </summary>
    Dim strTabIvaUpc As String

    Dim strArch As String

    '----------------------------------------------------
    Private Sub Verificar_IvaUpc()
        ' Builds the backup name as two-digit month, two-digit day, then the year, so month 3 and
        ' day 5 give "0305" followed by the year, wrapped as "BK...zip"; strFechag holds the same
        ' date as yyyyMMdd.
        strFechaBk = Format(dtpFecha.Value.Month, "00") & Format(dtpFecha.Value.Day, "00") & dtpFecha.Value.Year
        strBKmmddaaaa = "BK" & strFechaBk & ".zip"
        strFechag = Format(dtpFecha.Value.Date, "yyyyMMdd")

        ' These preparation steps run in this fixed order before the Try, so the Finally below
        ' does not cover them.
        Call Respaldar_archivos()
        Call Borrar_archivos()

        Call Validar_CarpetaBDrive()

        Call Copia_BKmmddaaaa()

        Call Descompacta_Bk()

        Try
        ' If the transferred files fail validation, no scan runs and bolErrTransf stays True for
        ' the caller.
        If Valida_archivosTrfIar() Then

            bolErrTransf = False

            Call Respaldar_PosB()
            Call Cargar_tabla_Plus()
            Call Restaurar_PosB()

            ' intReg from Calcular_registrosOrder1 becomes the progress bar maximum, and each line
            ' read steps the bar once.
            Call Calcular_registrosOrder1()
            intMax = intReg
            Call Parametros_ProgressBar()

            ChDir(strPathIar)
            ' File number 3 is the order file being scanned; file number 1 below is the report,
            ' which Grabar_ArchivoTxt writes by number, so both must be open before the loop.
            FileOpen(3, strPathIar & "\" & strOrder1, OpenMode.Input)

            intI = 0
            ' Set to 1 whenever a report line is written, so after the loop it tells whether the
            ' report has any content.
            intStaTxt = 0

            strArch = strPathDocs & "\Ivas.txt"
            ' Deleting a missing file throws, which is ignored; opening for Output would also
            ' start the report empty.
            Try
                Kill(strArch)
            Catch ex As Exception

            End Try
            FileOpen(1, strArch, OpenMode.Output)


            ' Both connections are opened once for the whole scan and closed together in the
            ' Finally.
            cnnBDOpeIns.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIns.Open()

            cnnBDOpeIva.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIva.Open()

            Do While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                PBar1.PerformStep()

                ' Mid is 1-based and returns an empty string past the end of a line, so a short
                ' line fails the first test instead of throwing. A record passes only with "1" at
                ' column 9, not "V" at 30, not "9" at 31 and not "f" at 122.
                If Mid(strLinea, 9, 1) = "1" And Mid(strLinea, 30, 1) <> "V" And Mid(strLinea, 31, 1) <> "9" And Mid(strLinea, 122, 1) <> "f" Then
                    If Mid(strLinea, 80, 1) <> "a" And Mid(strLinea, 80, 1) <> "?" Then
                        ' Only records whose column 80 is "G" or "R" reach the supply lookup.
                        If Mid(strLinea, 80, 1) = "G" Or Mid(strLinea, 80, 1) = "R" Then

                            ' The UPC occupies columns 49 to 60.
                            strUpc = Mid(strLinea, 49, 12)

                            ' When position 65 of modVecFac is "1" the lookup is always by UPC.
                            ' Otherwise a UPC starting with six zeros is looked up by supply key:
                            ' "000000123456" gives Mid from position 8 = "23456", so the key is
                            ' "023456".
                            If Mid(modVecFac, 65, 1) = "1" Then
                                strIns = "SELECT * FROM OpeIns WHERE OpeIns_Upc = " & PreparaStr(strUpc.Trim)

                            ElseIf Mid(strUpc, 1, 6) = "000000" Then

                                strCveUpc = "0" & Mid(strUpc.Trim, 8, 5)
                                strIns = "SELECT * FROM OpeIns WHERE OpeIns_Cve = " & PreparaStr(strCveUpc)
                            Else
                                strIns = "SELECT * FROM OpeIns WHERE OpeIns_Upc = " & PreparaStr(strUpc.Trim)
                            End If

                            Call Leer_Upc()

                            If bolExisteUpc Then

                                ' Column 78 holds the record's tax code; only a difference from
                                ' the supply's code is reported.
                                If strTabIvaUpc <> Mid(strLinea, 78, 1) Then

                                    strPlu = Mid(strLinea, 31, 5)
                                    strNomPlu = Mid(strLinea, 37, 12)

                                    ' Mid caps each field at its padded width, so the StrDup
                                    ' counts never go negative and the report columns line up.
                                    strPlu = strPlu.Trim & StrDup(5 - (Len(strPlu.Trim)), " ")
                                    strUpc = strUpc.Trim & StrDup(12 - Len(strUpc.Trim), " ")
                                    strNomPlu = strNomPlu.Trim & StrDup(12 - Len(strNomPlu.Trim), " ")

                                    strLinea2 = "IVAS DIFERENTES:   IVA UPC:" & Mid(strLinea, 78, 1) & "   IVA INS:" & strTabIvaUpc & "   PLU:" & strPlu & "   UPC:" & strUpc & " " & strNomPlu & "   INSUMO:" & strCveIns & " " & strDesc.Trim

                                    Call Grabar_ArchivoTxt()
                                    intStaTxt = 1

                                End If
                            Else
                                ' Unknown items are written with the raw, unpadded fields.
                                strPlu = Mid(strLinea, 31, 5)
                                strNomPlu = Mid(strLinea, 37, 12)
                                strLinea2 = "NO EXISTE:  " & strPlu & "   " & strUpc & "   " & strNomPlu
                                Call Grabar_ArchivoTxt()
                                intStaTxt = 1
                            End If
                        End If
                    End If
                End If

            Loop
        Else

            bolErrTransf = True

        End If

        Finally

        ' Runs on every path, including when validation failed and the connections and files were
        ' never opened.
        cnnBDOpeIns.Close()
        cnnBDOpeIns.Dispose()
        cnnBDOpeIva.Close()
        cnnBDOpeIva.Dispose()

        PBar1.Visible = False
        FileClose(1)
        FileClose(3)
        End Try

    End Sub
    '-------------------------------------------------------
    Private Sub Grabar_ArchivoTxt()

        ' Not used for writing; output goes to file number 1, opened by Verificar_IvaUpc.
        strArch = strPathDocs & "\Ivas.txt"

        Try
            ' If Print fails the message is shown, but PrintLine still tries to end the line.
            Print(1, strLinea2)
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        End Try

        PrintLine(1)

    End Sub
    '----------------------------------------------------------------
    Private Sub Exhibe_ArchivoTxt()

        ' Changing directory lets the bare "Ivas.txt" argument resolve to strPathDocs.
        ChDir(strPathDocs)
        strTxt = "Ivas.txt"

        Try
            proProc = New Process()
            proProc.StartInfo.FileName = strPF & strDirUti & "\notepad.exe"
            proProc.StartInfo.Arguments = strTxt
            proProc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            proProc.Start()
            ' Blocks this form until the editor window is closed.
            proProc.WaitForExit()
            proProc.Close()

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        End Try

    End Sub
    '----------------------------------------------------------------
    Private Sub Actualizar_TablaDeIva()

        ' All three connections are opened before the Try, so an Open failure skips the Finally
        ' cleanup.
        cnnBDOpeIns.ConnectionString = modstrcnnBDOpe
        cnnBDOpeIns.Open()

        cnnBDOpeIva.ConnectionString = modstrcnnBDOpe
        cnnBDOpeIva.Open()

        cnnBDUpc.ConnectionString = modstrcnnBDOpe
        cnnBDUpc.Open()
        Try

        ' Uses intReg and strOrder1 left by the verification pass; nothing here recounts or
        ' reselects the file.
        intMax = intReg
        Call Parametros_ProgressBar()

        FileOpen(3, strPathIar & "\" & strOrder1, OpenMode.Input)

        intI = 0

        Do While Not EOF(3)
            strLinea = LineInput(3)
            intI = intI + 1
            PBar1.PerformStep()

            ' Same filters and key choice as Verificar_IvaUpc, so it acts on the records that scan
            ' would report as differing.
            If Mid(strLinea, 9, 1) = "1" And Mid(strLinea, 30, 1) <> "V" And Mid(strLinea, 31, 1) <> "9" And Mid(strLinea, 122, 1) <> "f" Then
                If Mid(strLinea, 80, 1) <> "a" And Mid(strLinea, 80, 1) <> "?" Then
                    If Mid(strLinea, 80, 1) = "G" Or Mid(strLinea, 80, 1) = "R" Then

                        strUpc = Mid(strLinea, 49, 12)

                        If Mid(modVecFac, 65, 1) = "1" Then
                            strIns = "SELECT * FROM OpeIns WHERE OpeIns_Upc = " & PreparaStr(strUpc.Trim)

                        ElseIf Mid(strUpc, 1, 6) = "000000" Then

                            strCveUpc = "0" & Mid(strUpc.Trim, 8, 5)
                            strIns = "SELECT * FROM OpeIns WHERE OpeIns_Cve = " & PreparaStr(strCveUpc)
                        Else
                            strIns = "SELECT * FROM OpeIns WHERE OpeIns_Upc = " & PreparaStr(strUpc.Trim)
                        End If

                        Call Leer_Upc()

                        If bolExisteUpc Then

                            If strTabIvaUpc <> Mid(strLinea, 78, 1) Then

                                ' The file's column 78 code replaces the supply's code and is the
                                ' value written by the UPDATE.
                                strTabIvaUpc = Mid(strLinea, 78, 1)

                                '---inicia actualizacion tabla insumos
                                If Mid(modVecFac, 65, 1) = "1" Then
                                    strDatos = "UPDATE OpeIns SET OpeIns_Iva = " & PreparaStr(strTabIvaUpc) & " WHERE OpeIns_Upc = " & PreparaStr(strUpc.Trim)
                                ElseIf Mid(strUpc, 1, 6) = "000000" Then

                                    strCveUpc = "0" & Mid(strUpc.Trim, 8, 5)
                                    strDatos = "UPDATE OpeIns SET OpeIns_Iva = " & PreparaStr(strTabIvaUpc) & " WHERE OpeIns_Cve = " & PreparaStr(strCveUpc)

                                Else
                                    strDatos = "UPDATE OpeIns SET OpeIns_Iva = " & PreparaStr(strTabIvaUpc) & " WHERE OpeIns_Upc = " & PreparaStr(strUpc.Trim)
                                End If

                                ' The statement is handed over through the shared strDatos
                                ' variable.
                                Call Actualizar_PrecioUpc()

                                '--- termina actualizacion tabla insumos

                            End If
                        End If
                    End If
                End If
            End If

        Loop

        Finally
        cnnBDOpeIns.Close()
        cnnBDOpeIns.Dispose()

        cnnBDOpeIva.Close()
        cnnBDOpeIva.Dispose()

        cnnBDUpc.Close()
        cnnBDUpc.Dispose()

        FileClose(3)
        End Try

        ' Sits after the Finally, so it runs only when the loop completes without an exception.
        PBar1.Visible = False

    End Sub
    '-------------------------------------------------------
    Private Sub btnLoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoc.Click

        Cursor.Current = Cursors.WaitCursor

        ' The dialog reports its choice through modNumLoc, modNomLoc and modUrl.
        Dim f As New frmIar_ConsultarLoc

        f.ShowDialog()

        ' An empty modNumLoc leaves the labels unchanged, and Leer_Loca then re-reads whatever
        ' branch the label already shows.
        If modNumLoc <> "" Then
            lblNumLoc.Text = modNumLoc
            lblNombreLoc.Text = modNomLoc
            lblUrl.Text = modUrl

        End If

        Leer_Loca()

        Cursor.Current = Cursors.Default

    End Sub
    '--------------------------------------------------------
    Private Sub Leer_Loca()

        Try

            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()

            ' Looks up the branch shown in lblNumLoc; columns are read by position (1, 2, 3, 5,
            ' 6).
            strLoc = "SELECT * FROM OpeSuc WHERE OpeSuc_Cve = " & PreparaStr(lblNumLoc.Text)
            cmdLoc = New SqlClient.SqlCommand(strLoc, cnnBDOpeLoc)
            dapLoc.SelectCommand = New SqlClient.SqlCommand(strLoc, cnnBDOpeLoc)
            darLoc = cmdLoc.ExecuteReader()

            If darLoc.HasRows Then
                If darLoc.Read Then

                    modNumLoc = lblNumLoc.Text

                    ' Each column has its own Try, so a null or mistyped value falls back to its
                    ' default without losing the others.
                    Try
                        modNomLoc = darLoc.GetString(1).Trim
                    Catch ex As Exception
                        modNomLoc = ""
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
                        ' Default is eight "0" characters.
                        modVecSup = StrDup(8, "0")
                    End Try

                    Try
                        modIvi = darLoc.GetString(5).Trim
                    Catch ex As Exception
                        modIvi = "0"
                    End Try

                    Try
                        modIva = darLoc.GetDecimal(6)
                    Catch ex As Exception
                        modIva = 0
                    End Try


                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdLoc.Dispose()
            dapLoc.Dispose()
            If darLoc IsNot Nothing Then darLoc.Close()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()
        End Try

    End Sub
    '-------------------------------------------------------
    Private Sub Leer_LocAsignada()

        Try

            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            ' Reads the parameter row for strClavePrm by fixed column positions and fills both the
            ' module variables and the labels.
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader()

            If darOpe.HasRows Then
                If darOpe.Read Then

                    Try
                        mstrLoc = darOpe.GetString(119).Trim
                    Catch ex As Exception
                        ' Falls back to branch "000" when the column cannot be read.
                        mstrLoc = "000"
                    End Try

                    modNumLoc = mstrLoc
                    lblNumLoc.Text = mstrLoc

                    Try
                        modNomLoc = darOpe.GetString(120).Trim
                    Catch ex As Exception
                        modNomLoc = ""
                    End Try

                    lblNombreLoc.Text = modNomLoc

                    Try
                        modPathUrl = darOpe.GetString(71).Trim
                    Catch ex As Exception
                        modPathUrl = ""
                    End Try

                    lblUrl.Text = modPathUrl

                    Try
                        modVecSup = darOpe.GetString(69).Trim
                    Catch ex As Exception
                        modVecSup = "00000000"
                    End Try

                    Try
                        modIvi = darOpe.GetString(4).Trim
                    Catch ex As Exception
                        modIvi = "0"
                    End Try

                    ' The branch tax flag and rate are copied into modIvaSuc and modDecIvaSuc,
                    ' which Leer_Loca does not set.
                    modIvaSuc = modIvi

                    Try
                        modIva = darOpe.GetDecimal(3)
                    Catch ex As Exception
                        modIva = 0
                    End Try

                    modDecIvaSuc = modIva

                    Try
                        ' Defaults to today when the stored date cannot be read.
                        datFecVta = darOpe.GetDateTime(68)
                    Catch ex As Exception
                        datFecVta = Today.Date
                    End Try

                    Try
                        ' Leer_Suc looks up this value, so this routine must run before it.
                        strNumSuc = darOpe.GetString(122).Trim
                    Catch ex As Exception
                        strNumSuc = ""
                    End Try

                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub
    '-------------------------------------------------------
    Private Sub Leer_Suc()

        ' Cleared first so a missing OpeSuc row leaves the name empty rather than holding the
        ' previous branch.
        strNomSuc = ""

        Try

            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()


            ' Same column layout as Leer_Loca, but keyed by strNumSuc and also filling modIvaSuc
            ' and modDecIvaSuc.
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
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdLoc.Dispose()
            dapLoc.Dispose()
            If darLoc IsNot Nothing Then darLoc.Close()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()
        End Try

    End Sub
    '-------------------------------------------
    Private Sub Exhibe_Grid()

        Try

            ' The previous dataset is cleared before a new one replaces it.
            dasCdx.Clear()

            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()

            ' Rows come ordered by aFec.
            strCdx = "SELECT * FROM vwAnvTot ORDER BY aFec"

            dapCdx.SelectCommand = New SqlClient.SqlCommand(strCdx, cnnBDOpeCdx)

            dasCdx = New DataSet()

            ' mTimeOut bounds how long the fill may run.
            dapCdx.SelectCommand.CommandTimeout = mTimeOut

            dapCdx.Fill(dasCdx, "tabCdx")

            datCdx = dasCdx.Tables("tabCdx")

            If dasCdx IsNot Nothing Then

                davCdx = New DataView()
                davCdx = dasCdx.Tables("tabCdx").DefaultView

                grdCdx.DataSource = davCdx

                ' When the grid has a current row after binding, selection is moved to the first
                ' row.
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
    '----------------------------------------------


End Class
End Namespace
