' Rebuilds one day's sales by plu from a fixed-width text file, costs each sold item from its
' recipe, and shows the result as a filterable grid with totals and a printable report. The
' calculate button reads Order1.que under strPathOrder and merges each sale line into OpeVta by
' terminal plus plu. It then reloads vwVta into dasCdx/davCdx, fills aCto, aDif and aPor for every
' row from vwCdx recipe lines and claseCostoBasico, reapplies the box filters and totals the
' visible rows. The location, terminal, plu and warehouse boxes look their codes up in OpeLoc,
' OpePos, OpePlu and OpeAlm and narrow davCdx through its RowFilter. Methods share state through
' form fields (davCdx, dasCdx, the decTot values, the bolExiste flags) and through module-level
' mod values read by the dialogs and the report.
Imports System.Drawing.Printing
Imports System.Text
Imports System.Diagnostics.Process
Imports System.Data.SqlClient


Namespace JalnoLor
Public Class frmIar_CalcVtaCdx
    ''' <summary>
    ''' Supplies the logo image placed in PicLogo when the form loads.
    ''' </summary>
    Dim claExhibeLogo As New claseExhibeLogo

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'Declaración de varibles para conexión a la base de datos
    '   1 conexión
    '   2 adaptador
    '   1 Comando para ejecutar instrucciones sql
    '   4 Datasets, uno por cada tabla que se vaya a manipular
    'La instruccion de sql
    '   1 Funciones
    '   1 Lector de datos
    '   1 Vista de datos
    '   1 Tabla por cada tabla que se vaya a manipular
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Dim cnnBDOpe, cnnBDOpePos, cnnBDOpeLoc As New SqlConnection
    ''' <summary>
    ''' Calcular_Ventas opens cnnBDOpe, cnnBDOpePlu and cnnBDOpeIar once for its whole file loop,
    ''' and Calcular_CostoDeVenta opens cnnBDOpeRec and cnnBDOpeCdxPru once for its row loop; the
    ''' helpers those loops call reuse the open connections instead of opening their own.
    ''' </summary>
    Dim cnnBDOpePlu, cnnBDOpeRec, cnnBDOpeBas As New SqlConnection
    Dim cnnBDOpePlus, cnnBDOpeAlm As New SqlConnection
    Dim cnnBDOpeIar, cnnBDOpeCdx As New SqlConnection
    Dim cnnBDOpeCdc, cnnBDOpeCdxPru As New SqlConnection

    ''' <summary>
    ''' Each table gets its own set of adapter, command, reader, dataset, query text, view and
    ''' table, and each lookup or load method works only with its own set.
    ''' </summary>
    Dim dapPos As New SqlDataAdapter
    Dim cmdPos As New SqlCommand
    Dim darPos As SqlDataReader
    Dim dasPos As New DataSet
    Dim strPos As String
    Dim davPos As New DataView
    Dim datPos As New DataTable

    Dim dapLoc As New SqlDataAdapter
    Dim cmdLoc As New SqlCommand
    Dim darLoc As SqlDataReader
    Dim dasLoc As New DataSet
    Dim strLoc As String
    Dim davLoc As New DataView
    Dim datLoc As New DataTable

    Dim dapCdc As New SqlDataAdapter
    Dim cmdCdc As New SqlCommand
    Dim darCdc As SqlDataReader
    Dim dasCdc As New DataSet
    Dim strCdc As String
    Dim davCdc As New DataView
    Dim datCdc As New DataTable

    Dim dapRec As New SqlDataAdapter
    Dim dasRec As New DataSet
    Dim cmdRec As New SqlCommand
    Dim strRec As String
    Dim davRec As New DataView
    Dim datRec As New DataTable
    Dim darRec As SqlDataReader

    Dim dapBas As New SqlDataAdapter
    Dim dasBas As New DataSet
    Dim cmdBas As New SqlCommand
    Dim darBas As SqlDataReader
    Dim strBas As String
    Dim davBas As New DataView
    Dim datBas As New DataTable

    Dim dapPlu As New SqlDataAdapter
    Dim cmdPlu As New SqlCommand
    Dim darPlu As SqlDataReader
    Dim dasPlu As New DataSet
    Dim strPlu As String
    Dim davPlu As New DataView
    Dim datPlu As New DataTable

    Dim dapPlus As New SqlDataAdapter
    Dim cmdPlus As New SqlCommand
    Dim darPlus As SqlDataReader
    Dim dasPlus As New DataSet
    Dim strPlus As String
    Dim davPlus As New DataView
    Dim datPlus As New DataTable

    Dim dapAlm As New SqlDataAdapter
    Dim cmdAlm As New SqlCommand
    Dim darAlm As SqlDataReader
    Dim dasAlm As New DataSet
    Dim strAlm As String
    Dim davAlm As New DataView
    Dim datAlm As New DataTable

    Dim dapIar As New SqlDataAdapter
    Dim cmdIar As New SqlCommand
    Dim darIar As SqlDataReader
    Dim dasIar As New DataSet
    Dim strIar As String
    Dim davIar As New DataView
    Dim datIar As New DataTable

    ''' <summary>
    ''' davCdx is the view that the grid, the filters, the totals and the report all read;
    ''' Exhibe_Cdx replaces it on every reload, and dasCdx holds the table whose rows the cost pass
    ''' writes into.
    ''' </summary>
    Dim dapCdx As New SqlDataAdapter
    Dim cmdCdx As New SqlCommand
    Dim darCdx As SqlDataReader
    Dim dasCdx As New DataSet
    Dim strCdx As String
    Dim davCdx As New DataView
    Dim datCdx As New DataTable

    Dim dapCdxPru As New SqlDataAdapter
    Dim cmdCdxPru As New SqlCommand
    Dim darCdxPru As SqlDataReader
    Dim dasCdxPru As New DataSet
    Dim strCdxPru As String
    Dim davCdxPru As New DataView
    Dim datCdxPru As New DataTable

    Dim dapOpe As New SqlDataAdapter
    Dim dasOpe As New DataSet
    Dim darOpe As SqlDataReader
    Dim cmdOpe As New SqlCommand
    Dim davOpe As New DataView
    Dim strOpe, strDatos As String
    Dim cmdDatos As New SqlCommand

    ''' <summary>
    ''' The dialogs are created once with the form and reused on each menu click; they hand their
    ''' picks back through module-level mod fields.
    ''' </summary>
    Dim frmConPos As New frmIar_ConsultarTerminalesPos
    Dim frmConPlu As New frmIar_ConsultaPlus
    Dim frmConLoc As New frmIar_ConsultarLocs
    Dim frmConAlm As New frmIar_ConsultaAlmacen
    Dim frmImp As New frmIar_ImpReportes
    Dim frmCalculando As New frmIar_Calculando
    Dim claCtoBas As New claseCostoBasico
    Dim frmMsgRec As New frmIar_MsgRecVer
    Dim frmMsgTabRef As New frmIar_MsgTabRef

    ''' <summary>
    ''' During the cost pass dr1 is the current sale row and dr2 the current recipe ingredient row.
    ''' </summary>
    Dim dr1, dr2 As DataRow
    Dim bolExisteSel As Boolean '-- da la indicación que el registro ya se borro
    Dim intMensaje As Integer
    Dim Respuesta As Object
    Dim bolError As Boolean
    ''' <summary>
    ''' bolExistePlu has two uses: Leer_Plu sets it for the plu box, and during Calcular_Ventas
    ''' Leer_PluVta sets it to tell Grabar_PluVta whether to update or insert, so it reflects
    ''' whichever ran last.
    ''' </summary>
    Dim bolExistePos, bolExistePlu, bolExisteAlm, bolExisteIar As Boolean
    Dim bolExisteLoc As Boolean

    Dim strTemporal As String
    Dim strVecPos, strClave, strCvePlu As String
    Dim strPosX, strPluX, strAlmX, strCveX As String
    Dim strLocal, strFilT, strFilC, strFilS As String
    Dim MsgErr(10) As String
    ''' <summary>
    ''' intI and intJ are loop counters shared across methods; intI also counts the lines read in
    ''' Calcular_Ventas.
    ''' </summary>
    Dim intI, intJ, intCve As Integer

    ''' <summary>
    ''' Mid(CurDir, 1, 2) keeps only the drive part of the working directory at the moment the form
    ''' is created, so a working directory on drive C gives C:\TrfIar; both the sales file and the
    ''' POS-B check are looked for here.
    ''' </summary>
    Private strPathOrder As String = Mid(CurDir, 1, 2) & "\TrfIar"
    Dim strOrder1 As String = "Order1.que"
    Dim bolExistePosb As Boolean

    'Vars para separar plu.txt
    Dim strPluToCsv As String = "PLUtoCSV.csv"
    ''' <summary>
    ''' Values parsed from one line of the sales file; Calcular_Ventas overwrites them for each line
    ''' before Crear_PluVta reads them.
    ''' </summary>
    Dim strLinea, strNumPlu, strNomPlu, strNcoPlu As String
    Dim decPr1Plu, decPr2Plu, decPr3Plu As Decimal

    Dim proLoc As New System.Diagnostics.Process()
    Dim intK As Integer

    Dim intLinea As Integer
    ''' <summary>
    ''' intReg holds the line count of the sales file and is reused as the visible row count in
    ''' Calcular_decTotImp; intMax is the progress bar maximum.
    ''' </summary>
    Dim intReg, intMax As Integer
    Dim strPF, strPathWget As String
    Dim str1, str2, strPathCalc As String
    Dim strDirSie As String = "\Software Ejemplo"
    Dim strFue, strDes As String
    Dim strPathPos As String = "\Pos"

    Dim strClaveRec, strClaveBas, strFiltro As String
    Dim strFilPos, strFilPlu, strFilAlm, strFilLoc As String
    ''' <summary>
    ''' decPmi comes from the recipe row read by Leer_Rec and sets the indirect labour percentage in
    ''' Calcular_CostoUnitarioReceta.
    ''' </summary>
    Dim decPmi, decPreVta, decPorCto1, decPorCto2 As Decimal
    ''' <summary>
    ''' Cost buckets rebuilt for each sold item: Calcular_CostoDeVenta zeroes them, and
    ''' Calcular_CostoUnitarioReceta adds ingredient costs into decCtoMap, decCtoMao or decCtoEqu
    ''' and derives the rest from those.
    ''' </summary>
    Dim decCtoMap, decCtoMao, decCtoEqu, decCtoDir As Decimal
    Dim decmanInt, decUsoHer, decCtoInd, decCtoUni As Decimal
    Dim decCtoRec, decPde, decCto, decCtoBas, decFr As Decimal
    Dim intRec As Integer
    Dim bolExisteRec As Boolean

    ''' <summary>
    ''' Parts of the sales row being written: strCve is strTPos followed by strNumPlu, strNumAlm
    ''' comes from Leer_TabRef, and datFecVta is parsed from the first file line to label the
    ''' report.
    ''' </summary>
    Dim strClavePos, strTPos, strCve, strNumAlm, strFecVta, strTip As String
    Dim datFecVta As DateTime
    Dim intLoc, intHor As Integer

    ''' <summary>
    ''' decTotPlu and decTotVta hold the running quantity and amount for one key while Crear_PluVta
    ''' merges a line into OpeVta; decTotImp, decTotCto, decTotDif and decTotPor are the grid totals
    ''' from Calcular_decTotImp.
    ''' </summary>
    Dim decSubPlu, decTotPlu, decSubVta, decTotVta As Decimal
    Dim decSubImp, decTotImp, decDif, decPor As Decimal
    Dim decCan, decVta, decTotCto, decTotDif As Decimal
    Dim decTotPor As Decimal

    Private claRegSeg As New claseRegistraSeguridad

    ''' <summary>
    ''' Shows the logo and clears modClavePos, so a pick left from an earlier use of frmConPos is
    ''' not reused; MsgErr is filled before any validation can read it.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        claExhibeLogo.clase_ExhibeLogo()
        Me.PicLogo.Image = claExhibeLogo.clase_imgLogo

        '+++++++++++++++++++++
        modClavePos = ""

        strPos = ""
        Msg_Error()

        ' With mMet 0 the POS-B file under strPathOrder must exist unless position 137 of
        ' modVecCom is "1"; a missing file only warns and sets bolExistePosb False, and the form
        ' still opens. mMet 1 skips the check, and any other value leaves bolExistePosb at its
        ' default False.
        Select Case mMet
            Case 0
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If Dir(strPathOrder & "\POS-B", FileAttribute.Normal) = "" Then
                        MessageBox.Show("No existe la Base de Datos de ventas " & _
                        "POS-B." & vbCr & vbCr & "Este sistema tiene interfase con Ventas." & _
                        vbCr & "Instale la Base de Datos POS-B, en la carpeta \POS.", "Base " & _
                        "de datos de ventas, no instalada", MessageBoxButtons.OK, _
                        MessageBoxIcon.Warning)
                        bolExistePosb = False
                    Else : bolExistePosb = True


                    End If
                Else : bolExistePosb = True
                End If

            Case 1 : bolExistePosb = True
        End Select

        ' With modStaRep equal to 1 the calculate button is disabled, so the form can only browse
        ' and print what vwVta already holds.
        If modStaRep = 1 Then
            tbaPrincipal.Buttons(4).Enabled = False
        Else : End If

        ' Loads only the rows whose aCve equals this literal key, which binds the grid to the
        ' view's columns; the full list appears only after the reload or calculate button is
        ' pressed.
        strCdx = "SELECT * FROM vwVta WHERE aCve = " & PreparaStr("0000000")
        Exhibe_Cdx()
        Inicializar_camposTxt()
        txtPos.Focus()
    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    End Sub

    ''' <summary>
    ''' Button 2 clears the filters and reloads vwVta, button 4 rebuilds sales and costs, and button
    ''' 6 prints the filtered view. IndexOf counts every toolbar button, so adding or moving one
    ''' shifts these cases.
    ''' </summary>
    Private Sub tbaPrincipal_ButtonClick_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbaPrincipal.ButtonClick
        Select Case Me.tbaPrincipal.Buttons.IndexOf(e.Button)
            Case 2
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                ' Clearing the boxes raises their TextChanged handlers, but the reload that
                ' follows replaces davCdx, so no filter survives either way.
                Inicializar_camposTxt()
                strCdx = "SELECT * FROM vwVta ORDER BY aCve"
                Exhibe_Cdx()
                Exhibe_totales()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                txtPos.Focus()
            Case 4
                ' The order matters: Calcular_Ventas refills OpeVta, Exhibe_Cdx reloads vwVta as
                ' an unfiltered view, and Calcular_CostoDeVenta walks that view by index into the
                ' same table. Only then does Ejecuta_Proceso put the box filters back before the
                ' totals. Costing after filtering would pair the view count with the wrong table
                ' rows.
                Calcular_Ventas()
                strCdx = "SELECT * FROM vwVta ORDER BY aCve"
                Exhibe_Cdx()
                Calcular_CostoDeVenta()
                Ejecuta_Proceso()
                Exhibe_totales()
            Case 6
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                ' Report settings travel through module-level fields set before frmImp opens.
                ' modDataView is davCdx itself, so the current RowFilter carries over, and modPorc
                ' takes the percentage from the last totals.
                modRep = 46
                ' datFecVta is the date parsed by Calcular_registrosOrder1; until a calculation
                ' has run it still holds the field's default.
                modFecVta = "Venta del día: " & datFecVta.ToShortDateString()
                modFiltros = ""

                ' Each non-empty box adds its code, plus its label for terminal, plu and
                ' warehouse, to modFiltros, separated by commas. A location of 2 alone gives "
                ' Loc 2,".
                If txtLoc.Text <> "" Then
                    modFiltros = modFiltros & "  Loc " & txtLoc.Text & ","
                Else : End If

                If txtPos.Text <> "" Then
                    modFiltros = modFiltros & "  " & txtPos.Text & " " & _
                    lblPos.Text.Trim & ","
                Else : End If

                If txtPlu.Text <> "" Then
                    modFiltros = modFiltros & "  " & txtPlu.Text & " " & _
                    lblPlu.Text.Trim & ","
                Else : End If

                If txtAlm.Text <> "" Then
                    modFiltros = modFiltros & "  " & txtAlm.Text & " " & _
                    lblAlm.Text.Trim
                Else : End If

                modPorc = decTotPor
                modDataView = davCdx
                frmImp.ShowDialog()

                ' strTipo and strActividad are set for Registra_seguridad, which is called after
                ' the report dialog closes.
                strTipo = "R"
                strActividad = "Reporte: Venta de Plus."
                Registra_seguridad()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                txtPos.Focus()

        End Select
    End Sub

    '+++++++++++++
    Private Sub txtLoc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLoc.TextChanged
        ' A lookup runs only when the box holds MaxLength characters. Anything shorter, including
        ' the empty text left by Inicializar_camposTxt, just moves focus to txtPos without
        ' filtering.
        If Len(txtLoc.Text) = txtLoc.MaxLength Then
            Leer_Loc()
            ' A known location refilters the grid; an unknown one marks the box and leaves the
            ' previous RowFilter in place.
            If bolExisteLoc = True Then
                Procesa_grid()
                Me.ErrorProv.SetError(txtLoc, "")
                txtPos.Focus()
            Else
                Me.ErrorProv.SetError(txtLoc, "No existe la localización")
                txtLoc.Focus()
            End If
        Else
            txtPos.Focus()
        End If
    End Sub

    '++++++++++++++++++++++
    Private Sub txtLoc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLoc.KeyDown
        ' Enter or Down moves on to the terminal box; the KeyPress handler below swallows the
        ' Enter character so it does not beep.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            txtPos.Focus()
        End If
    End Sub

    '+++++++++++++++++++++++
    Private Sub txtLoc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLoc.KeyPress
        ' Only digits and control keys reach the box; Enter, Tab and Escape are marked handled so
        ' they neither beep nor insert anything.
        If e.KeyChar = Chr(Keys.Enter) Or e.KeyChar = Chr(Keys.Tab) Or e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
        Else
            If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            Else
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtPos_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPos.TextChanged
        ' At full length the terminal code is looked up in OpePos; a match shows its name in
        ' lblPos, refilters and moves on to txtPlu.
        If Len(txtPos.Text) = txtPos.MaxLength Then
            Leer_Pos()
            If bolExistePos Then
                Procesa_grid()
                Me.ErrorProv.SetError(Me.txtPos, "")
                txtPlu.Focus()
            Else
                Me.ErrorProv.SetError(Me.txtPos, "No existe terminal pos")
                txtPos.Focus()
            End If
        End If
    End Sub

    Private Sub txtPos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPos.KeyDown
        ' Left-pads the code with zeros to two characters, so "3" becomes "03". Assigning Text
        ' raises TextChanged, which then runs the lookup when two is the box's MaxLength.
        If (e.KeyCode = Keys.Enter) Or (e.KeyCode = Keys.Down) Then
            If Len(txtPos.Text) <> 0 Then
                txtPos.Text = StrDup(2 - Len(txtPos.Text), "0") & txtPos.Text
            Else : txtPos.Focus()
            End If
        End If
    End Sub

    Private Sub txtPos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPos.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Or e.KeyChar = Chr(Keys.Tab) Or e.KeyChar = Chr(Keys.Escape) Then
            'if they press <enter> set e.handled to
            'true so that they will not hear the
            'default beep.
            e.Handled = True
        Else
            'if the character is not a number and is not
            'a control key then set e.handled to true
            'so that the character they typed is ignored
            'and they will hear the beep that indicates
            'that what they typed is not valid.
            If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
                'you don't need to do anything here
                'if you get in this part of the else,
                'then the character they typed is a
                'number or a control key and it will
                'not set e.handled to true so it will
                'be handled
            Else
                'if the character is not a number and not
                'a control key then they will not see the
                'character typed, and they will hear the
                'windows default beep
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtPos_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPos.KeyUp
        ' Up or Escape walks back through the boxes in the order location, terminal, plu,
        ' warehouse.
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtLoc.Focus()
        End If
    End Sub

    Private Sub txtPlu_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPlu.TextChanged
        ' Plu codes filter as a prefix, so every keystroke refilters without a lookup; the OpePlu
        ' lookup waits for Enter or Down.
        Procesa_grid()
    End Sub

    Private Sub txtPlu_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyDown
        If (e.KeyCode = Keys.Enter) Or (e.KeyCode = Keys.Down) Then
            ' The lookup checks the exact plu in OpePlu, but the grid filter stays a prefix match,
            ' so a partial code still narrows the rows while the box is marked unknown.
            Leer_Plu()
            If bolExistePlu Then
                Procesa_grid()
                Me.ErrorProv.SetError(Me.txtPlu, "")
                If Len(txtPos.Text) = Me.txtPos.MaxLength Then
                    txtPlu.Focus()
                Else
                    txtPlu.Focus()
                End If
            Else
                Me.ErrorProv.SetError(Me.txtPlu, "No existe plu")
                txtPlu.Focus()
            End If
            ' A full-length plu moves focus on to txtAlm whether or not the lookup found it.
            If Len(txtPlu.Text) = Me.txtPlu.MaxLength Then
                txtAlm.Focus()
            End If
        End If
    End Sub

    Private Sub txtPlu_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPlu.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Or e.KeyChar = Chr(Keys.Tab) Or e.KeyChar = Chr(Keys.Escape) Then
            'if they press <enter> set e.handled to
            'true so that they will not hear the
            'default beep.
            e.Handled = True
        Else
            'if the character is not a number and is not
            'a control key then set e.handled to true
            'so that the character they typed is ignored
            'and they will hear the beep that indicates
            'that what they typed is not valid.
            If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
                'you don't need to do anything here
                'if you get in this part of the else,
                'then the character they typed is a
                'number or a control key and it will
                'not set e.handled to true so it will
                'be handled
            Else
                'if the character is not a number and not
                'a control key then they will not see the
                'character typed, and they will hear the
                'windows default beep
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtPlu_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtPos.Focus()
        End If
    End Sub

    Private Sub txtAlm_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlm.TextChanged
        ' At full length the warehouse is looked up in OpeAlm; the grid filter on aAlm is a prefix
        ' match.
        If Len(txtAlm.Text) = txtAlm.MaxLength Then
            Leer_Alm()
            If bolExisteAlm Then
                Procesa_grid()
                Me.ErrorProv.SetError(Me.txtAlm, "")
                txtAlm.Focus()
            Else
                Me.ErrorProv.SetError(Me.txtAlm, "No existe el almacen")
                txtAlm.Focus()
            End If
        End If
    End Sub

    Private Sub txtAlm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyDown
        If (e.KeyCode = Keys.Enter) Or (e.KeyCode = Keys.Down) Then
            If Len(txtAlm.Text) <> 0 Then
                ' Pads to three characters, so "7" becomes "007"; the assignment raises
                ' TextChanged and its lookup.
                txtAlm.Text = StrDup(3 - Len(txtAlm.Text), "0") & txtAlm.Text
            Else : txtAlm.Focus()
            End If
        End If
    End Sub

    Private Sub txtAlm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlm.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Or e.KeyChar = Chr(Keys.Tab) Or e.KeyChar = Chr(Keys.Escape) Then
            'if they press <enter> set e.handled to
            'true so that they will not hear the
            'default beep.
            e.Handled = True
        Else
            'if the character is not a number and is not
            'a control key then set e.handled to true
            'so that the character they typed is ignored
            'and they will hear the beep that indicates
            'that what they typed is not valid.
            If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
                'you don't need to do anything here
                'if you get in this part of the else,
                'then the character they typed is a
                'number or a control key and it will
                'not set e.handled to true so it will
                'be handled
            Else
                'if the character is not a number and not
                'a control key then they will not see the
                'character typed, and they will hear the
                'windows default beep
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtAlm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtPlu.Focus()
        End If
    End Sub

    Private Sub mnuConPos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConPos.Click
        ' frmConPos returns its pick in modClavePos, and an empty value means nothing was chosen.
        ' Setting txtPos.Text raises TextChanged, which looks the code up and filters.
        frmConPos.ShowDialog()
        If modClavePos = "" Then
            txtPos.Focus()
        Else : txtPos.Text = modClavePos
            txtPlu.Focus()
        End If
    End Sub

    Private Sub mnuPlu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPlu.Click
        ' Setting txtPlu.Text refilters through TextChanged. The explicit Leer_Plu then fills
        ' lblPlu and the error mark, because plu lookups do not run on TextChanged.
        frmConPlu.ShowDialog()
        If modClavePlu = "" Then
            txtPlu.Focus()
        Else : txtPlu.Text = modClavePlu
            Leer_Plu()
            If bolExistePlu Then
                Me.ErrorProv.SetError(Me.txtPlu, "")
                txtPos.Focus()
            Else : Me.ErrorProv.SetError(Me.txtPlu, "No existe plu")
                txtPlu.Focus()
            End If
        End If
        If Len(txtPlu.Text) = Me.txtPlu.MaxLength Then
            txtAlm.Focus()
        End If
    End Sub

    Private Sub mnuAlm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAlm.Click
        ' A picked warehouse goes into txtAlm, whose TextChanged runs the lookup; focus then moves
        ' to txtLoc.
        frmConAlm.ShowDialog()
        If modClaveAlm = "" Then
            txtAlm.Focus()
        Else : txtAlm.Text = modClaveAlm
            txtLoc.Focus()
        End If
    End Sub

    Private Sub mnuConLoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuConLoc.Click
        ' A picked location goes into txtLoc, whose TextChanged looks it up and filters once the
        ' code is full length.
        frmConLoc.ShowDialog()
        If modClaveLoc = "" Then
            txtLoc.Focus()
        Else : txtLoc.Text = modClaveLoc
            txtPos.Focus()
        End If
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub radT_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Procesa_grid()
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub radC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Procesa_grid()
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub radS_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Procesa_grid()
    End Sub

    '***++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '***++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Private Sub Procesa_grid()
        ' Sets the RowFilter, rebinds the grid to davCdx, selects the first visible row if there
        ' is one, and recomputes the totals over the filtered rows only.
        Ejecuta_Proceso()
        Me.grdCdx.DataSource = davCdx
        ' With no matching rows, CurrentRowIndex is -1 and no row is selected.
        If Me.grdCdx.CurrentRowIndex <> -1 Then
            Me.grdCdx.Select(0)

        End If
        Exhibe_totales()
    End Sub

    'Ejecuta_Proceso()
    '********************++************++
    Private Sub Ejecuta_Proceso()
        '++++++++++++++++++++++++++++++++++++++++++++1-
        'El filtro es por posición
        strFilPos = "(aPos = " & PreparaStr(txtPos.Text) & ")"

        ' A trailing * with LIKE makes plu and warehouse prefix matches, while terminal and
        ' location must match exactly. Only boxes with text are joined with AND, and an empty
        ' strFiltro clears the RowFilter so every row shows. For example, txtPos 03 with txtPlu 12
        ' gives (aPos = '03') AND (aPlu LIKE '12*').
        strFilPlu = "(aPlu LIKE " & PreparaStr(txtPlu.Text & "*") & ")"

        '++++++++++++++++++++++++++++++++++++++++++++1-
        strFilAlm = "(aAlm LIKE " & PreparaStr(txtAlm.Text & "*") & ")"
        strFilLoc = "(aLoc = " & PreparaStr(txtLoc.Text) & ")"
        strFilC = "(aSta = " & PreparaStr(1) & ")"
        strFilS = "(aSta <> " & PreparaStr(1) & ")"

        strFiltro = ""

        '++++++++++++++++++++++++++++++++++++++++++++1-
        'txtPos
        If txtPos.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilPos

            Else : strFiltro = strFiltro & " AND " & strFilPos
            End If
        End If


        '++++++++++++++++++++++++++++++++++++++++++++1-
        'txtPlu
        If txtPlu.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilPlu

            Else : strFiltro = strFiltro & " AND " & strFilPlu
            End If
        End If


        '++++++++++++++++++++++++++++++++++++++++++++2-
        'txtAlm
        If txtAlm.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilAlm

            Else : strFiltro = strFiltro & " AND " & strFilAlm
            End If
        End If

        '++++++++++++++++++++++++++++++++++++++++++++2-
        'txtLoc
        If txtLoc.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilLoc

            Else : strFiltro = strFiltro & " AND " & strFilLoc
            End If
        End If
        ' RowFilter uses the DataColumn expression syntax, so PreparaStr's quote doubling keeps a
        ' quote inside a value from ending the literal.
        davCdx.RowFilter = strFiltro
    End Sub

    'Calcular_decTotImp()
    '********************++************++
    Private Sub Calcular_decTotImp()
        ' intReg is reused here as the number of rows the current filter leaves visible.
        intReg = CInt(davCdx.Count.ToString)
        decSubImp = 0
        decTotImp = 0
        decTotCto = 0

        If davCdx.Count > 0 Then
            For intI = 1 To intReg
                ' Moves the grid's current row to each visible row in turn and reads the matching
                ' davCdx row. Grid and view indexes line up because the grid is bound to davCdx,
                ' and the last row is left current when the loop ends.
                Me.grdCdx.CurrentRowIndex = intI - 1

                decSubImp = davCdx.Item(Me.grdCdx.CurrentRowIndex)("aImp")
                decCto = davCdx.Item(Me.grdCdx.CurrentRowIndex)("aCto")

                decTotImp = decTotImp + decSubImp
                decTotCto = decTotCto + decCto
            Next intI
        End If
        ' For example, amounts 100 and 60 with costs 30 and 18 give decTotImp 160, decTotCto 48,
        ' decTotDif 112 and decTotPor 30.
        decTotDif = decTotImp - decTotCto

        ' A zero amount total gives a 0 percentage instead of dividing a Decimal by zero, which
        ' would throw.
        If decTotImp = 0 Then
            decTotPor = 0
        Else : decTotPor = (decTotCto / decTotImp) * 100
        End If
    End Sub

    '+++++++++++++++++++++++
    Private Sub Inicializar_camposTxt()
        ' Clearing the boxes raises their TextChanged handlers: txtPlu's refilters the grid and
        ' txtLoc's moves focus to txtPos.
        txtPos.Text = ""
        lblPos.Text = ""
        txtPlu.Text = ""
        lblPlu.Text = ""
        txtAlm.Text = ""
        lblAlm.Text = ""
        txtLoc.Text = ""
        lblLoc.Text = ""

        Me.ErrorProv.SetError(Me.txtPos, "")
        Me.ErrorProv.SetError(Me.txtPlu, "")
        Me.ErrorProv.SetError(Me.txtAlm, "")
        Me.ErrorProv.SetError(Me.txtLoc, "")

    End Sub
    '+++++++++++++++
    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        ' Highlights the whole clicked row; CurrentRowIndex is -1 when the view is empty.
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If
    End Sub

    '+++++++++++++++++++++++++
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        ' A double-clicked row hands its terminal and plu back through modClavePos and
        ' modClavePlu, then closes the form.
        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub
    '++++++++++++++++++++++++++++++
    Private Sub Asigna_campos()
        ' CurrentRowIndex indexes the filtered view the grid is bound to, so the values come from
        ' the row the user sees.
        modClavePos = davCdx.Item(grdCdx.CurrentRowIndex)("aPos").ToString.Trim '//ok
        modClavePlu = davCdx.Item(grdCdx.CurrentRowIndex)("aPlu").ToString.Trim '//ok

    End Sub
    '*******************************************************************************
    '+++++++++++++++++++++++++
    Private Sub Leer_Loc()
        ' Looks the code up by parameter, and ValorParam sends a blank box as NULL, which the
        ' equality test never matches. Only the first row is read: column 1 fills lblLoc, and a
        ' value that cannot be read as a string leaves the label as it was but still counts as
        ' found.
        Try
            bolExisteLoc = False
            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()

            strLoc = "SELECT * FROM OpeLoc WHERE OpeLoc_Cve = @Cve"
            cmdLoc = New SqlCommand(strLoc, cnnBDOpeLoc)
            cmdLoc.Parameters.AddWithValue("@Cve", ValorParam(txtLoc.Text))
            dapLoc.SelectCommand = New SqlCommand(strLoc, cnnBDOpeLoc)

            darLoc = cmdLoc.ExecuteReader()

            If darLoc.HasRows Then
                If darLoc.Read Then
                    Try : lblLoc.Text = darLoc.GetString(1).Trim
                    Catch exc As Exception

                    End Try
                    bolExisteLoc = True
                End If
            Else

            End If

        Catch exc As Exception
            ' A connection or query error is shown and leaves bolExisteLoc False, so the caller
            ' marks the box as unknown.
            MessageBox.Show(exc.Message.ToString)
        Finally
            ' The connection is closed and disposed on every call; the next lookup sets
            ' ConnectionString again before opening it.
            cmdLoc.Dispose()
            dapLoc.Dispose()
            If Not darLoc Is Nothing Then darLoc.Close()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as Leer_Loc against OpePos, filling lblPos and bolExistePos.
    ''' </summary>
    Private Sub Leer_Pos()
        Try
            bolExistePos = False
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            cnnBDOpePos.Open()

            strPos = "SELECT * FROM OpePos WHERE OpePos_Cve = @Cve"
            cmdPos = New SqlCommand(strPos, cnnBDOpePos)
            cmdPos.Parameters.AddWithValue("@Cve", ValorParam(txtPos.Text))
            dapPos.SelectCommand = New SqlCommand(strPos, cnnBDOpePos)

            darPos = cmdPos.ExecuteReader()

            If darPos.HasRows Then
                If darPos.Read Then
                    Try : lblPos.Text = darPos.GetString(1).Trim
                    Catch exc As Exception

                    End Try
                    bolExistePos = True
                End If
            Else

            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdPos.Dispose()
            dapPos.Dispose()
            If Not darPos Is Nothing Then darPos.Close()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern against OpePlu keyed on OpePlu_Plu, filling lblPlu and bolExistePlu.
    ''' </summary>
    Private Sub Leer_Plu()
        Try
            bolExistePlu = False
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()

            strPlu = "SELECT * FROM OpePlu WHERE OpePlu_Plu = @Plu"
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Plu", ValorParam(txtPlu.Text))
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)

            darPlu = cmdPlu.ExecuteReader()

            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try : lblPlu.Text = darPlu.GetString(1).Trim
                    Catch exc As Exception
                    End Try
                    bolExistePlu = True
                End If
            Else
            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            If Not darPlu Is Nothing Then darPlu.Close()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()
        End Try
    End Sub
    '++++++++++++++++
    Private Sub Leer_Alm()
        ' Same pattern against OpeAlm keyed on OpeAlm_Clave, filling lblAlm and bolExisteAlm.
        Try
            bolExisteAlm = False
            cnnBDOpeAlm.ConnectionString = modstrcnnBDOpe
            cnnBDOpeAlm.Open()

            strAlm = "SELECT * FROM OpeAlm WHERE OpeAlm_Clave = @Clave"
            cmdAlm = New SqlCommand(strAlm, cnnBDOpeAlm)
            cmdAlm.Parameters.AddWithValue("@Clave", ValorParam(txtAlm.Text))
            dapAlm.SelectCommand = New SqlCommand(strAlm, cnnBDOpeAlm)

            darAlm = cmdAlm.ExecuteReader()

            If darAlm.HasRows Then
                If darAlm.Read Then
                    Try : lblAlm.Text = darAlm.GetString(1).Trim
                    Catch exc As Exception
                    End Try
                    bolExisteAlm = True
                End If
            Else
            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdAlm.Dispose()
            dapAlm.Dispose()
            If Not darAlm Is Nothing Then darAlm.Close()
            cnnBDOpeAlm.Close()
            cnnBDOpeAlm.Dispose()
        End Try
    End Sub
    'Carga y exhibe el grid con los datos de la instruccion de sql
    '*********************++++++++++
    'Creado       :                  *****
    'Modificado   : 08/05/02       *****
    '**************************
    Private Sub Exhibe_Cdx()
        ' Runs whatever query strCdx holds, so callers set strCdx first. The dataset and view are
        ' rebuilt, so earlier cost figures, the RowFilter and the grid position are lost and the
        ' grid is rebound to the new view.
        Try
            dasCdx.Clear()
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()
            dapCdx.SelectCommand = New SqlCommand(strCdx, cnnBDOpeCdx)

            dasCdx = New DataSet
            ' Fill names the table tabCdx; Calcular_CostoDeVenta later reaches the same rows
            ' through dasCdx.Tables("tabCdx").
            dapCdx.Fill(dasCdx, "tabCdx")
            datCdx = dasCdx.Tables("tabCdx")

            'Ahora creamos una nueva vista de datos (DataView)
            If Not dasCdx Is Nothing Then
                ' Replacing davCdx drops any RowFilter set by Procesa_grid. Filters are applied
                ' again when a filter box changes or after a calculation.
                davCdx = New DataView

                'Al objeto DataView le asignamos la tabla de registros 
                davCdx = dasCdx.Tables("tabCdx").DefaultView
                grdCdx.DataSource = davCdx

                ' CurrentRowIndex is -1 for an empty result; otherwise the first row is made
                ' current and highlighted.
                If grdCdx.CurrentRowIndex <> -1 Then
                    grdCdx.CurrentRowIndex = 0
                    grdCdx.Select(grdCdx.CurrentRowIndex)
                End If
            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, _
            MessageBoxIcon.Error)
        Finally
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try

        ' The print button is enabled only when the loaded view has rows.
        If davCdx.Count > 0 Then
            tbaPrincipal.Buttons(6).Enabled = True
        Else : tbaPrincipal.Buttons(6).Enabled = False
        End If
    End Sub

    'Exhibe_totales()
    '********************++++++++++
    Private Sub Exhibe_totales()
        ' Totals follow the current RowFilter because Calcular_decTotImp walks davCdx. Amounts
        ' show two decimals, cost four and the percentage one, so 30 shows as 30.0.
        Calcular_decTotImp()
        lblTot.Text = davCdx.Count.ToString
        lblImp.Text = Format(decTotImp, "#,##0.00")
        lblCto.Text = Format(decTotCto, "#,##0.0000")
        lblDif.Text = Format(decTotDif, "#,##0.00")
        lblPor.Text = Format(decTotPor, "##0.0")
    End Sub

    'Carga los datos de la instruccion de sql
    '*********************++++++++++
    'Creado       :                  *****
    'Modificado   : 08/05/02       *****
    '**************************
    Private Sub Cargar_plus()
        ' Loads the query held in strPlus into davPlus using the same clear, fill and view steps
        ' as Exhibe_Cdx, without touching the grid.
        Try
            dasPlus.Clear()
            cnnBDOpePlus.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlus.Open()
            dapPlus.SelectCommand = New SqlCommand(strPlus, cnnBDOpePlus)

            dasPlus = New DataSet
            dapPlus.Fill(dasPlus, "tabPlus")
            datPlus = dasPlus.Tables("tabPlus")

            'Ahora creamos una nueva vista de datos (DataView)
            If Not dasPlus Is Nothing Then
                davPlus = New DataView

                'Al objeto DataView le asignamos la tabla de registros 
                davPlus = dasPlus.Tables("tabPlus").DefaultView

            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, _
            MessageBoxIcon.Error)
        Finally
            dapPlus.Dispose()
            dasPlus.Dispose()
            cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()
        End Try
    End Sub

    'Carga los datos de la instruccion de sql
    '*********************++++++++++
    'Creado       :                  *****
    'Modificado   : 08/05/02       *****
    '**************************
    Private Sub Cargar_Pos()
        ' Loads every row of vwPos into davPos with the same steps as Cargar_plus.
        Try
            dasPos.Clear()
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            cnnBDOpePos.Open()
            strPos = "SELECT * FROM vwPos "
            dapPos.SelectCommand = New SqlCommand(strPos, cnnBDOpePos)

            dasPos = New DataSet
            dapPos.Fill(dasPos, "tabPos")
            datPos = dasPos.Tables("tabPos")

            'Ahora creamos una nueva vista de datos (DataView)
            If Not dasPos Is Nothing Then
                davPos = New DataView

                'Al objeto DataView le asignamos la tabla de registros 
                davPos = dasPos.Tables("tabPos").DefaultView

            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, _
            MessageBoxIcon.Error)
        Finally
            dapPos.Dispose()
            dasPos.Dispose()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try

    End Sub

    '*********************++++++++++
    'Creado       :                  *****
    'Modificado   : 08/05/02       *****
    '**************************
    Private Sub Msg_Error()
        'Direcciones de los mensajes de error
        'MsgErr(0 al 6) = campos generales
        'MsgErr(10 al 19) = s_Cat_Art
        'MsgErr(20 al 29) = s_Mae_Cte
        'MsgErr(30 al 39) = s_Chp_Art
        'MsgErr(40 al 49) = s_Mae_Prv
        'MsgErr(50 al 59) = s_Mae_Tcs
        'MsgErr(60 al 69) = s_Tda_Adm
        MsgErr(0) = "Este campo requiere información"
        ' Indices 0 through 7 are filled, inside the array's bounds of 0 to 10; ValidaDesc shows
        ' index 0.
        MsgErr(1) = "No se permite la comilla"
        MsgErr(2) = "Solo números"
        MsgErr(3) = "Solo letras"
        MsgErr(4) = "Seleccione una fecha"
        MsgErr(5) = "Opción inválida"

        MsgErr(6) = "No existe la clave de ciudad"
        MsgErr(7) = "No existe la tabla de iva"

    End Sub

    '*********************++++++++++
    'Creado       :                  *****
    'Modificado   : 08/05/02       *****
    '**************************
    Private Function ValidaDesc() As Boolean
        ' Rejects an empty description or one that begins with a space, beeping and marking
        ' txtDesc with MsgErr(0). Inner or trailing spaces pass.
        If (txtDesc.Text = "") Or (Len(txtDesc.Text) = 0) Or _
        (Mid(txtDesc.Text, 1, 1) = " ") Then
            Beep()
            Me.ErrorProv.SetError(Me.txtDesc, MsgErr(0))
            Return False
        Else
            Me.ErrorProv.SetError(Me.txtDesc, "")
            Return True
        End If
    End Function

    '*********************++++++++++
    'Creado       :                  *****
    'Modificado   : 08/05/02       *****
    '**************************
    Private Function PreparaStr(ByVal strValor As String) As String
        ' Builds a string literal for SQL text or RowFilter: single quotes are doubled, the value
        ' is trimmed and quoted, so a'b becomes 'a''b'. Blank or all-space input returns the bare
        ' word NULL.
        If Not (strValor.Trim = "") Then
            strValor = Replace(strValor, "'", "''")
            Return "'" & strValor.Trim & "'"
        Else
            Return "NULL"
        End If
    End Function

    'Valor de un parámetro de sql, vacío = NULL
    Private Function ValorParam(ByVal strValor As String) As Object
        ' Non-blank values are passed trimmed. Blank ones become DBNull.Value, which the equality
        ' tests in these queries never match, so an empty key finds nothing, and Grabar_PluVta
        ' stores a blank key part as NULL.
        If Not (strValor.Trim = "") Then
            Return strValor.Trim
        Else
            Return DBNull.Value
        End If
    End Function

    '*********************++++++++++
    'Creado       :                  *****
    'Modificado   : 08/05/02       *****
    '**************************
    Private Sub Exhibe_mensaje()
        ' intMensaje picks the prompt: 1 asks Yes/No and leaves the answer in Respuesta, 2 only
        ' informs, and any other value shows nothing.
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", _
                "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                Exit Select
            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", _
                MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Exit Select
        End Select
    End Sub

    '*********************++++++++++
    'Creado       :                  *****
    'Modificado   : 04/07/01       *****
    '**************************
    Private Sub Borrar_TabRefTot()
        ' Empties OpeIar2 through Actualiza_datosOpe, which opens and closes cnnBDOpe itself.
        Try
            strOpe = "DELETE FROM OpeIar2"

            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()

        Catch exc As Exception
            MessageBox.Show(exc.Message)
        End Try
    End Sub

    '*********************++++++++++
    'Creado       :                  *****
    'Modificado   : 04/07/01       *****
    '**************************
    Private Sub Actualiza_datos2(ByVal ParamArray parDatos() As SqlParameter)
        ' Runs strDatos with the given parameters on cnnBDOpe, which the caller must already have
        ' open; here that is Calcular_Ventas, around Grabar_PluVta. An error is shown and the file
        ' loop goes on with the next line.
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.Parameters.AddRange(parDatos)
            cmdDatos.ExecuteNonQuery()

        Catch exc As Exception
            MessageBox.Show(exc.Message)
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub

    'Funcion para eliminar comilla simple de un campo
    Private Function EliminaComillas(ByVal strValor As String) As String
        ' Removes single quotes instead of doubling them and trims, so a'b becomes ab; blank input
        ' returns the text NULL.
        If Not (strValor.Trim = "") Then
            Return Replace(strValor, "'", "").Trim
        Else
            Return "NULL"
        End If
    End Function

    'Procedimiento para actualizar la base de datos
    '*********************++++++++++
    'Creado       :                  *****
    'Modificado   : 04/05/08           *****
    '**************************
    Private Sub Actualiza_datosOpe()
        ' Opens cnnBDOpe itself and closes it afterwards, so it must not run while cnnBDOpe is
        ' already open; Calcular_Ventas therefore calls Borrar_Ventas before opening that
        ' connection. Errors are reported through Err.Number and Err.Description.
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()

        Catch exc As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & _
            Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub Calcular_CostoDeVenta()

        ' The recipe connections stay open for the whole loop. Leer_Rec and
        ' Calcular_CostoUnitarioReceta use them without opening, while Leer_decFr opens and closes
        ' cnnBDOpe on its own.
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()

        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()

        ' The loop counts davCdx but reads tabCdx rows by the same index. These line up only
        ' because Exhibe_Cdx has just made davCdx an unfiltered, unsorted view of that table.
        For intI = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                ' The recipe key is the plu with "5" in front, so plu 12 looks up recipe 512.
                strClaveRec = "5" & dr1("aPlu") '//ojo
                decCan = dr1("aCan")
                decVta = dr1("aImp")

                'Busqueda receta
                Leer_Rec()

                ' The buckets are zeroed for each row so that one item's ingredient costs do not
                ' carry into the next.
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0

                'Calcular costo unitario según receta
                Calcular_CostoUnitarioReceta()
                ' For example, decCtoUni 12.5 and aCan 3 give aCto 37.5; with aImp 100, aDif is
                ' 62.5 and aPor 37.5, and a zero aImp gives aPor 0. The values go into the loaded
                ' table's rows and show in the grid through davCdx.
                dr1("aCto") = decCtoUni * decCan
                dr1("aDif") = (decVta - (decCtoUni * decCan))
                If dr1("aImp") = 0 Then
                    dr1("aPor") = 0
                Else : dr1("aPor") = (dr1("aCto") / dr1("aImp")) * 100
                End If


            Catch exc As Exception
                ' An error on one row is shown, and the loop moves to the next row, leaving that
                ' row's cost columns as they were loaded.
                MessageBox.Show(exc.Message.ToString)
            End Try
        Next
        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()
        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()
    End Sub

    Private Sub Leer_Rec()
        Try
            bolExisteRec = False
            ' Reads the recipe header for strClaveRec on the already open cnnBDOpeRec. Columns 10
            ' to 13 go to decPmi, decPreVta, decPorCto1 and decPorCto2, and each falls back to 0
            ' when it cannot be read as a decimal, such as a NULL.
            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = @Cve"
            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            cmdRec.Parameters.AddWithValue("@Cve", ValorParam(strClaveRec))
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)

            darRec = cmdRec.ExecuteReader()

            If darRec.HasRows Then
                If darRec.Read Then
                    Try : decPmi = darRec.GetDecimal(10)
                    Catch exc As Exception
                        decPmi = 0
                    End Try

                    Try : decPreVta = darRec.GetDecimal(11)
                    Catch exc As Exception
                        decPreVta = 0
                    End Try

                    Try : decPorCto1 = darRec.GetDecimal(12)
                    Catch exc As Exception
                        decPorCto1 = 0
                    End Try

                    Try : decPorCto2 = darRec.GetDecimal(13)
                    Catch exc As Exception
                        decPorCto2 = 0
                    End Try
                    bolExisteRec = True
                End If
            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            darRec.Close()
        End Try
    End Sub

    '*********************++++++++++
    'Creado       :                  *****
    'Modificado   : 17/07/01          *****
    '**************************
    Private Sub Calcular_CostoUnitarioReceta()
        Try
            'Exhibir recetas
            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = @Cve"
            ' Fetches every ingredient row of the recipe from vwCdx on the open cnnBDOpeCdxPru. A
            ' recipe with no rows leaves every bucket at 0, so decCtoUni ends at 0.
            dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            dapCdxPru.SelectCommand.Parameters.AddWithValue("@Cve", ValorParam(strClaveRec))
            dasCdxPru = New DataSet
            dapCdxPru.Fill(dasCdxPru, "tabCdxPru")
            datCdxPru = dasCdxPru.Tables("tabCdxPru")

            ' Create a new DataView object.
            If Not dasCdxPru Is Nothing Then
                davCdxPru = New DataView
                davCdxPru = dasCdxPru.Tables("tabCdxPru").DefaultView

                decCtoRec = 0

                For intJ = 0 To davCdxPru.Count - 1
                    Try
                        dr2 = dasCdxPru.Tables("tabCdxPru").Rows(intJ)

                        ' A missing or NULL aPde counts as 0 percent.
                        Try : decPde = dr2("aPde")
                        Catch excPde As Exception
                            decPde = 0
                        End Try

                        'Calcular costo básico
                        If Mid(dr2("aIns"), 1, 1) = "4" Then
                            strClaveBas = dr2("aIns")
                            claCtoBas.ClaveBasico = strClaveBas

                            'Calculo costo básico
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            decFr = 1
                            Leer_decFr()
                            decCto = (dr2("aVol") * (1 + (decPde / 100))) * (decCtoBas / _
                            decFr)

                            'Distribuyendo costo según el sector del ingrediente (basico, receta)
                            Select Case Val(Mid(dr2("aIns"), 1, 1))
                                Case 0, 1, 4
                                    decCtoMap = decCtoMap + decCto
                                Case 2
                                    decCtoMao = decCtoMao + decCto
                                Case 3
                                    decCtoEqu = decCtoEqu + decCto
                            End Select
                        Else

                            ' Other ingredients use aPan as the unit cost, so aVol 0.5, aPde 0 and
                            ' aPan 40 give 20. A value that cannot be multiplied, such as a NULL,
                            ' skips that ingredient without a message.
                            Try
                                decCto = (dr2("aVol") * (1 + (decPde / 100))) * _
                                dr2("aPan")
                                'Distribuyendo costo según el sector del ingrediente (basico, receta)
                                Select Case Val(Mid(dr2("aIns"), 1, 1))
                                    Case 0, 1, 4
                                        decCtoMap = decCtoMap + decCto
                                    Case 2
                                        decCtoMao = decCtoMao + decCto
                                    Case 3
                                        decCtoEqu = decCtoEqu + decCto
                                End Select
                            Catch excCto As Exception

                            End Try
                        End If

                    Catch exc As Exception
                        MessageBox.Show(exc.Message.ToString)
                    End Try
                Next
                'Acumulado directo
                decCtoDir = decCtoMap + decCtoMao + decCtoEqu


                'Mano de obra indirecta
                decmanInt = decCtoMao * (decPmi / 100)

                'Uso,depreciación y herramienta
                decUsoHer = decCtoMao * (modDecUsoHer / 100)

                'Casa y aduana
                decCtoInd = decCtoMap * (modDecInd / 100)

                ' Indirect labour is decPmi percent of decCtoMao, tool use is modDecUsoHer percent
                ' of decCtoMao, and overhead is modDecInd percent of decCtoMap. For example, Map
                ' 20, Mao 10, Equ 5, decPmi 10, modDecUsoHer 5 and modDecInd 8 give 1, 0.5 and
                ' 1.6, so decCtoUni is 38.1.
                decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decmanInt + _
                decUsoHer + decCtoInd
            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()

        End Try
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++23
    Private Sub Leer_decFr()
        ' Reads column 9 of the OpeBas row for strClaveBas into decFr, opening and closing
        ' cnnBDOpe itself, since that connection is free during the cost pass. With no matching
        ' row or an unreadable value, decFr stays 1.
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = @Cve"
            cmdBas = New SqlCommand(strBas, cnnBDOpe)
            cmdBas.Parameters.AddWithValue("@Cve", ValorParam(strClaveBas))
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpe)

            darBas = cmdBas.ExecuteReader()

            If darBas.HasRows Then
                If darBas.Read Then
                    Try : decFr = darBas.GetDecimal(9)
                    Catch exc As Exception
                        decFr = 1
                    End Try
                End If
            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()

        End Try
    End Sub

    '*******************************************************************************
    '*******************************************************************************
    '*******************************************************************************
    Private Sub Leer_TabRef()
        ' Finds the warehouse for the sales key strClave from column 3 of OpeIar on the open
        ' cnnBDOpeIar. The value stays "001" when no row matches or the column is not a string.
        Try
            strNumAlm = "001"
            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = @Cve"
            cmdIar = New SqlCommand(strIar, cnnBDOpeIar)
            cmdIar.Parameters.AddWithValue("@Cve", ValorParam(strClave))
            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpeIar)

            darIar = cmdIar.ExecuteReader()

            If darIar.HasRows Then
                If darIar.Read Then
                    Try : strNumAlm = darIar.GetString(3)
                    Catch exc As Exception
                        strNumAlm = "001"
                    End Try
                    bolExisteIar = True
                End If
            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()

        End Try
    End Sub

    Private Sub Parametros_ProgressBar()
        ' intMax must already hold the line count from Calcular_registrosOrder1, so each line read
        ' advances the bar by one step and the last line fills it.
        PBar1.Visible = True
        PBar1.Minimum = 0
        PBar1.Maximum = intMax
        PBar1.Value = 0
        PBar1.Step = 1
    End Sub

    '___________________________________________________________________
    '*********************++++++++++
    'Creado       :                  *****
    'Modificado   :                  *****
    '**************************
    Private Sub Calcular_Ventas()
        ' ChDir changes the process working directory. It runs first so that a missing folder
        ' stops the run before OpeVta is emptied. strPathOrder was fixed when the form was
        ' created and does not change.
        Try
            ChDir(strPathOrder)
        Catch exc As Exception
            MessageBox.Show(exc.Message)
            Exit Sub
        End Try
        ' OpeVta is emptied before cnnBDOpe is opened below, because Actualiza_datosOpe opens that
        ' same connection itself; the table is then rebuilt from the file alone.
        Borrar_Ventas()
        ' Counting the lines first sets the progress range and datFecVta. A file that cannot be
        ' opened leaves the count at 0 and the date at today, and the open below then fails into
        ' the outer handler.
        Calcular_registrosOrder1()

        Parametros_ProgressBar()

        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()

            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()

            ' File number 3 differs from the number 1 used by Calcular_registrosOrder1, which
            ' closes its file before this one opens.
            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input)
            intI = 0
            decTotVta = 0
            decTotPlu = 0
            While Not (EOF(3))
                strLinea = LineInput(3)
                intI = intI + 1
                PBar1.PerformStep()

                ' Only lines with "1" in column 9 are sales; every other line just advances the
                ' progress bar.
                If Mid(strLinea, 9, 1) = "1" Then   'Venta
                    'Paso 1. Cuenta los plus vendidos y la venta total
                    If (Mid(strLinea, 30, 1) <> "V" AndAlso Mid(strLinea, 31, 1) _
                    <> "9") Then   'Detecta plus heridos
                        ' A line is used only when column 30 is not "V" and column 31 is not "9";
                        ' the plu is the five characters starting at column 31.
                        strNumPlu = Mid(strLinea, 31, 5)
                        Try
                            Try
                                ' Mid returns a shorter or empty string on a short line instead of
                                ' failing, so the checks below supply the defaults: an empty or
                                ' out-of-range local becomes "1".
                                strLocal = Mid(strLinea, 111, 1)
                            Catch exc As Exception
                                strLocal = "1"
                            End Try
                            If strLocal < "1" Or strLocal > "9" Then
                                strLocal = "1"
                            Else

                            End If

                            'Calcula la posicion de id posicion desde 1 así:01,02,03,04,05,06,07,08,09 
                            Try
                                strTPos = Mid(strLinea, 17, 2)
                            Catch exc As Exception
                                strTPos = "1"
                            End Try
                            ' The comparison is on text, so "01" to "09" pass and anything else
                            ' becomes "05", including an empty or one-character part; "12" sorts
                            ' above "09" and becomes "05".
                            If (strTPos < "01" Or strTPos > "09") Then
                                strTPos = "05"
                            Else

                            End If


                            ' A "." in column 66 marks a quantity with decimals, read by Val from
                            ' columns 61 to 68; otherwise the quantity is the single character in
                            ' column 29. Val stops at the first character that is not part of a
                            ' number and gives 0 for blank text.
                            If Mid(strLinea, 66, 1) = "." Then
                                'Detecta el total del Plu 1
                                Try
                                    decSubPlu = Val(Mid(strLinea, 61, 8))
                                Catch exc As Exception
                                    decSubPlu = 0
                                End Try
                            Else
                                'Detecta el total del Plu sin 2 decimales
                                Try
                                    decSubPlu = Val(Mid(strLinea, 29, 1))
                                Catch exc As Exception
                                    decSubPlu = 0
                                End Try
                            End If

                            'Detecta la venta
                            decSubVta = Val(Mid(strLinea, 70, 8))



                            ' The amount comes from columns 70 to 77. When column 80 holds "m",
                            ' the line is written only if column 45 also holds "m"; any other sale
                            ' line is always written.
                            If Mid(strLinea, 80, 1) = "m" Then 'Pregunta si es multimedios
                                If Mid(strLinea, 45, 1) = "m" Then
                                    Crear_PluVta()
                                End If
                            Else : Crear_PluVta()
                            End If

                        Catch exc As Exception
                        End Try '///Fin lectura por linea

                    End If
                End If
            End While                            '///Fin lectura de plu.txt

        Catch exc As Exception
            ' A failure here ends the whole pass, and rows already written to OpeVta stay.
            MessageBox.Show(exc.Message)
        Finally
            ' Runs even when the loop stops early, hiding the bar and releasing the file and all
            ' three connections.
            PBar1.Visible = False
            FileClose(3)

            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()
            cnnBDOpeIar.Close()
            cnnBDOpeIar.Dispose()
        End Try
        Cursor.Current = Cursors.Default
    End Sub
    '___________________________________________________________________
    '*********************++++++++++
    'Creado       :                  *****
    'Modificado   :                  *****
    '**************************
    Private Sub Crear_PluVta()
        ' Merges one sale line into OpeVta under a key made of the terminal part and the plu, so
        ' "03" and "01234" give "0301234". Several lines with the same key end as one row holding
        ' their summed quantity and amount.
        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        Leer_TabRef()
        ' Zeroing first matters because Leer_PluVta overwrites these only when a row exists, so a
        ' new key starts from the line's own values. For example, stored values 2 and 50 plus a
        ' line of 1 and 25 write 3 and 75.
        decTotPlu = 0
        decTotVta = 0

        Leer_PluVta()
        decTotPlu = decTotPlu + decSubPlu
        decTotVta = decTotVta + decSubVta

        Grabar_PluVta()
    End Sub

    '*********************++++++++++
    'Creado       :                  *****
    'Modificado   : 04/05/08       *****
    '**************************
    Private Sub Borrar_Ventas()
        ' Empties OpeVta so that each calculation starts from nothing but the current file.
        Try
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()

        Catch exc As Exception
            MessageBox.Show(exc.Message)
        End Try
    End Sub


    '*******************************************************************************
    '*******************************************************************************
    'Toma l.ea del renglon del archivo de texto y valida que no se hayan repetido
    'los plus,esto dejandolos en el archivo
    '*******************************************************************************
    Private Sub Calcular_registrosOrder1()
        ' Counts every line of the sales file for the progress bar and keeps columns 41 to 46 of
        ' the first line as the sale date.
        intReg = 0
        strFecVta = ""

        Try
            FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input)

            'Detecta el número de registros
            While Not (EOF(1))
                strLinea = LineInput(1)
                If intReg = 0 Then
                    strFecVta = Mid(strLinea, 41, 6)
                Else
                End If
                intReg = intReg + 1
            End While
        Catch exc As Exception
        Finally
            ' Runs after a read error too, which is otherwise ignored; the count gathered so far
            ' is kept.
            FileClose(1)

        End Try

        intMax = intReg

        Try
            ' The parts are read as month (1–2), day (3–4) and two-digit year (5–6). DateSerial
            ' rolls out-of-range parts over instead of failing and maps the two-digit year through
            ' the system window. Today is used when the date is missing or short, or when
            ' DateSerial throws.
            If Len(strFecVta) < 6 Then
                datFecVta = Today
            Else
                datFecVta = DateSerial(CInt(Val(Mid(strFecVta, 5, 2))), CInt(Val(Mid _
                (strFecVta, 1, 2))), CInt(Val(Mid(strFecVta, 3, 2))))
            End If
        Catch exc As Exception
            datFecVta = Today
        End Try

        '*******************************************************************************
    End Sub
    '*********************++++++++++
    'Creado       :                  *****
    'Modificado   :                  *****
    '**************************
    Private Sub Leer_PluVta()
        '*******************++++++++++++
        Try
            ' Reads the stored quantity (column 5) and amount (column 6) for strCve on the open
            ' cnnBDOpePlu and sets bolExistePlu, which Grabar_PluVta uses to choose UPDATE or
            ' INSERT. An unreadable value counts as 0, but the row still counts as existing.
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = @Cve"
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Cve", ValorParam(strCve))
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader()

            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try : decTotPlu = darPlu.GetDecimal(5)
                    Catch exc As Exception
                        decTotPlu = 0
                    End Try

                    Try : decTotVta = darPlu.GetDecimal(6)
                    Catch exc As Exception
                        decTotVta = 0
                    End Try
                    bolExistePlu = True
                End If

            Else

            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
        End Try
    End Sub

    '===============================================================================
    Private Sub Grabar_PluVta()
        Try
            ' The update writes absolute totals, not increments, because Crear_PluVta has already
            ' added the stored values to the line's.
            If bolExistePlu Then
                strCdc = "UPDATE OpeVta SET " & _
                "OpeVta_Can = @Can " & _
                ",OpeVta_Imp = @Imp " & _
                "WHERE OpeVta_Cve = @Cve"

                dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc                               'Grabando strDatosuario
                Actualiza_datos2(New SqlParameter("@Can", decTotPlu), _
                New SqlParameter("@Imp", decTotVta), _
                New SqlParameter("@Cve", ValorParam(strCve)))    'Se llama la actualización
            Else

                ' The INSERT names no columns, so OpeVta's columns must be in the same order as
                ' these eight parameters; modNumLoc fills the last one.
                strCdc = "INSERT INTO OpeVta VALUES (" & _
                "@Cve," & _
                "@TPos," & _
                "@NumPlu," & _
                "@Local," & _
                "@NumAlm," & _
                "@Can," & _
                "@Imp," & _
                "@NumLoc)"

                dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc                           'Grabando strDatosuario
                Actualiza_datos2(New SqlParameter("@Cve", ValorParam(strCve)), _
                New SqlParameter("@TPos", ValorParam(strTPos)), _
                New SqlParameter("@NumPlu", ValorParam(strNumPlu)), _
                New SqlParameter("@Local", ValorParam(strLocal)), _
                New SqlParameter("@NumAlm", ValorParam(strNumAlm)), _
                New SqlParameter("@Can", decTotPlu), _
                New SqlParameter("@Imp", decTotVta), _
                New SqlParameter("@NumLoc", ValorParam(modNumLoc)))    'Se llama la actualización
            End If

        Catch exc As Exception
            ' An error is shown for this line only, and the file loop continues.
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, _
            MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()
        End Try
    End Sub

End Class
End Namespace
