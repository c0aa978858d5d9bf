' Windows form that creates, edits and deletes accounts in the CntCat chart of accounts. Keys are
' up to four 4-digit segments, or a top level of one or two digits, and are stored with single
' spaces between segments. As a segment box fills, its TextChanged handler looks up that level's
' name through a stored procedure; for the third and fourth segments of an unknown key it also
' refuses a parent with cardex movements, after which Verifica_Cc loads the account and
' Verifica_CuentaAnt checks its parent. Saving updates or inserts according to bolExisteCnt, left
' by the last Leer_CtaContab call; deleting requires no children and no cardex movements. State is
' shared through form fields such as strClave, strCtaContab and the bol flags, and through module
' variables such as modVecCC, whose first ten characters mirror the cost center checkboxes. Each
' database routine opens one of the SqlConnection fields with modstrcnnBDCnt and closes and
' disposes it in its Finally block.
Imports System.Data.SqlClient

Namespace JalnoLor
Public Class frmIar_AltaCtaContab

    Dim claExhibeLogo As New claseExhibeLogo
    ''' <summary>
    ''' The connection fields are reused across calls: each routine assigns ConnectionString from
    ''' modstrcnnBDCnt right before Open and disposes the connection in Finally, so the string is
    ''' set again on every use.
    ''' </summary>
    Dim cnnBDCnt As New SqlConnection          'Base de datos de catálogo de cuentas
    Dim cnnBDCntMon As New SqlConnection          'Base de datos de catálogo de monedas
    Dim cnnBDCnt2 As New SqlConnection          'Base de datos de catálogo de cuentas
    Dim cnnBDCec As New SqlConnection          'Base de datos de centros de costo
    Dim cnnBDCdx As New SqlConnection          'Base de datos de cardex
    Dim cnnBDCntTrans As New SqlConnection          'Base de datos de transacciones
    Dim cnnBDCntNomCta As New SqlConnection               'Base de datos para sacar nombre de cuenta
    Dim dapCuenta As New SqlDataAdapter
    Dim cmdCuenta As New SqlCommand
    Dim darCuenta As SqlDataReader
    Dim dasCuenta As New DataSet
    Dim strCuenta As String
    Dim cmdNomCta As New SqlCommand
    Dim strNomCta As String             'Para nombre de la cuenta contable
    Dim strCtaM123 As String
    Dim bolExisteCta As Boolean          'Operación completada
    Dim dapNivInf As New SqlDataAdapter
    Dim cmdNivInf As New SqlCommand
    Dim darNivInf As SqlDataReader
    Dim dasNivInf As New DataSet
    Dim strNivInf As String
    Dim dapCec As New SqlDataAdapter
    Dim dasCec As New DataSet
    Dim cmdCec As New SqlCommand
    Dim strCec As String
    Dim davCec As New DataView
    Dim datCec As New DataTable
    Dim darCec As SqlDataReader
    Dim dapMon As New SqlDataAdapter
    Dim dasMon As New DataSet
    Dim cmdMon As New SqlCommand
    Dim strMon As String
    Dim davMon As New DataView
    Dim datMon As New DataTable
    Dim darMon As SqlDataReader
    Dim dapCdx As New SqlDataAdapter
    Dim darCdx As SqlDataReader
    Dim cmdCdx As New SqlCommand
    Dim strCdx As String
    Dim dapTrans As New SqlDataAdapter
    Dim darTrans As SqlDataReader
    Dim cmdTrans As New SqlCommand
    Dim strTrans As String
    Dim bolExiste As Boolean
    Dim strDatos As String
    Dim cmdDatos As New SqlCommand
    ''' <summary>
    ''' Leer_CtaContab sets this when strCtaContab has a CntCat row, and Proceso_grabar reads it to
    ''' choose UPDATE over INSERT. The last Leer_CtaContab call before saving must therefore be for
    ''' the account being saved.
    ''' </summary>
    Dim bolExisteCnt As Boolean          'Registro encontrado cuenta
    ''' <summary>
    ''' Parent-exists flag. Callers set it True before Verifica_EstructuraJerarquica, and only
    ''' Leer_CtaContabAnt clears it. A one-character key has no parent to read, so it keeps True.
    ''' </summary>
    Dim bolExisteCntAnt As Boolean          'Registro encontrado cuenta
    Dim bolExisteNivInf As Boolean          'Nivel inferior
    Dim bolCdx As Boolean       'Verificar movtos en módulo de inventarios
    Dim bolBorrar As Boolean    'Borrar cuenta contable
    Dim intMensaje As Integer
    ''' <summary>
    ''' Untyped holder for a MessageBox answer. It is compared with MsgBoxResult.Yes, which has the
    ''' same underlying value as DialogResult.Yes.
    ''' </summary>
    Dim Respuesta
    Dim bolError As Boolean
    Dim strTemporal As String
    Dim strMoneda As String
    Dim MsgErr(10) As String
    Dim strClave As String              'clave de cuenta contable
    ''' <summary>
    ''' Key in its stored form, segments joined by single spaces, e.g. 1101 0001 0002; strClave
    ''' holds the same digits without spaces. Several routines cut it down to a parent key for a
    ''' moment and restore it from strCtaContabAnt.
    ''' </summary>
    Dim strCtaContab As String          'cuenta contable en proceso
    Dim strCtaContabAnt As String       'cuenta contable en proceso
    Dim strDesc As String               'Descripcion cuenta contable
    Dim strTip As String                'Tipo de cuenta
    Dim strNat As String                'Naturaleza
    Dim strMsg As String                'Mensaje
    Dim strCodAgr As String             'Código agrupador del SAT
    Dim strStaUuid As String             'Status Uuid
    Dim intI As Integer
    Dim intJ As Integer
    ''' <summary>
    ''' Asignar_CC fills slots 1 to 10 with CheckBox1 to CheckBox10; slot 0 stays empty. Character n
    ''' of modVecCC drives box n.
    ''' </summary>
    Dim ctrlCC(10) As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' intMax is the number of cost centers that have a checkbox; strMax is the same limit as a
    ''' three-character key, used to filter the grid query in Exhibe_grid.
    ''' </summary>
    Dim intMax As Integer = 10
    Dim strMax As String = "010"
    Dim strCC As String                 'Clave centro de costo
    ''' <summary>
    ''' A single space. PreparaStr trims it to empty and emits NULL, so columns written with strNul
    ''' are stored as NULL.
    ''' </summary>
    Dim strNul As String = " "
    ''' <summary>
    ''' Stays True while the form loads, so txtMon_TextChanged does not query currencies when the
    ''' initial clearing empties txtMon.
    ''' </summary>
    Dim bLoad As Boolean = True
    Dim claRegSeg As New claseRegistraSeguridad

    ''' <summary>
    ''' The order of these calls matters. Asignar_CC must fill ctrlCC before Inicializar_camposTxt,
    ''' whose Exhibir_VecCC call touches every checkbox. Exhibe_grid binds davCec before any
    ''' double-click indexes it. bLoad is cleared only after txtMon has been emptied. modClaveCnt is
    ''' emptied because the lookup handlers read it after their dialogs close.
    ''' </summary>
    Private Sub frmCnt_AltaCtaContab_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        modClaveCnt = ""
        strCuenta = ""
        Msg_Error()
        Tool_tips()
        Asignar_CC()
        Exhibe_grid()
        Inicializar_camposTxt()
        ActivarInactivar_campos(False)
        bLoad = False
        Dim oFra As claseResizeForm
        oFra = New claseResizeForm
        oFra.ResizeForm(Me, mWidht, mHeight)
        ' ResizeGrid works on the grid held in mGrd, so grdCen is assigned to it before the call.
        mGrd = grdCen
        oFra.ResizeGrid()
        Me.CenterToScreen()

        Dim oLogo As claseLogoSierra
        oLogo = New claseLogoSierra
        oLogo.clase_ExhibeLogo()

        ' Each logo assignment has its own empty Catch, so a missing image or icon keeps the
        ' default and does not stop the form from opening.
        Try
            PicLogo.Image = oLogo.clase_picLogo1c
        Catch eSys As Exception
        End Try
        Try
            Me.Icon = oLogo.clase_icon
        Catch eSys As Exception
        End Try

        txtCc1.Focus()
    End Sub

    ''' <summary>
    ''' Clears every field and the cost center flags when the form closes.
    ''' </summary>
    Private Sub frmCnt_AltaCtaContab_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Inicializar_camposTxt()
        txtCc1.Focus()
    End Sub

    ''' <summary>
    ''' Highlights the whole current row; -1 means no row is current, as in an empty grid.
    ''' </summary>
    Private Sub grdCen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCen.Click
        If grdCen.CurrentRowIndex <> -1 Then
            grdCen.Select(grdCen.CurrentRowIndex)
        End If
    End Sub

    Private Sub grdCen_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCen.DoubleClick
        If grdCen.CurrentRowIndex <> -1 Then
            ' grdCen is bound to davCec, so the current row index is used directly as an index
            ' into that view to read the cost center key. The key string is converted implicitly
            ' to an Integer to pick the checkbox, e.g. 4 toggles CheckBox4. Keys above intMax have
            ' no checkbox and are ignored.
            strCC = davCec(grdCen.CurrentRowIndex).Item("CntCec_Clave").ToString.Trim
            If Val(strCC) <= intMax Then
                If ctrlCC(strCC).Checked Then
                    ctrlCC(strCC).Checked = False
                Else
                    ctrlCC(strCC).Checked = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the SAT grouping-code catalog modally and reads the choice from modClaveConc after it
    ''' closes. An empty value leaves the typed code alone and returns focus to it. The error marker
    ''' is cleared first because a selection replaces whatever was typed.
    ''' </summary>
    Private Sub ConCatSat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ConCatSat.Click
        Dim fConCatSat As New frmIar_ConsultarCatSat
        fConCatSat.ShowDialog()
        Me.ErrorProv.SetError(Me.txtCodAgr, "")
        If modClaveConc = "" Then
            Me.txtCodAgr.Focus()
        Else
            Me.txtCodAgr.Text = modClaveConc
            Me.txtDesc.Focus()
        End If

    End Sub

    Private Sub ConsultarCatalogoDeMonedasSATToolStripMenuItem_Click _
    (ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ConsultarCatalogoDeMonedasSATToolStripMenuItem.Click
        Dim fConCatMon As New frmIar_ConsultarCatMon
        fConCatMon.ShowDialog()
        Me.ErrorProv.SetError(Me.txtMon, "")
        If modClaveConc = "" Then
            Me.txtMon.Focus()
        Else
            ' Setting txtMon.Text also raises txtMon_TextChanged, which validates the code again
            ' through Leer_Mon once it reaches MaxLength. lblDesMon gets modDes from the currency
            ' dialog.
            Me.txtMon.Text = modClaveConc
            Me.lblDesMon.Text = modDes
            Me.txtMon.Focus()
        End If

    End Sub

    Private Sub cmnuConCatCta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuConCatCta.Click
        Dim fConCta As New frmIar_CatCtaDesMay
        fConCta.ShowDialog()

        If modClaveCnt = "" Then
            txtCc1.Focus()
        Else

            ' modClaveCnt comes back in stored form, e.g. 1101 0001 0002 0003, so the segments
            ' start at positions 1, 6, 11 and 16. Each assignment raises that box's TextChanged
            ' handler, which looks up the level name and, when no name is found for the third or
            ' fourth segment, checks cardex movements.
            txtCc1.Text = Mid(modClaveCnt, 1, 4)
            txtCc2.Text = Mid(modClaveCnt, 6, 4)
            txtCc3.Text = Mid(modClaveCnt, 11, 4)
            txtCc4.Text = Mid(modClaveCnt, 16, 4)
            ' Assigned after the boxes because each TextChanged handler overwrote strCtaContab
            ' with its own partial key.
            strCtaContab = modClaveCnt

            Verifica_Cc()
            txtCodAgr.Text = mCodAgr
            txtCodAgr.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Fires on every change but acts only once the first segment is full. First segments of one or
    ''' two digits are handled on Enter in txtCc1_KeyDown.
    ''' </summary>
    Private Sub txtCc1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc1.TextChanged
        If Len(txtCc1.Text) = txtCc1.MaxLength Then
            strCtaContab = txtCc1.Text

            'Obtener nombre de la cuenta contable
            strNomCta = "EXEC sp_NomMayor " & Me.PreparaStr(strCtaContab)
            ' Leer_NomCta runs strNomCta through ExecuteScalar into strCtaM123. VB compares a
            ' String with Nothing as if it were empty, so both a missing name and an empty one
            ' clear the label.
            Me.Leer_NomCta()
            If strCtaM123 <> Nothing Then
                Me.lblMayor.Text = strCtaM123.Trim
            Else
                Me.lblMayor.Text = ""
            End If

            txtCc2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter with one or two digits treats the key as a top-level account: Verifica_Cc loads it and
    ''' Verifica_CuentaAnt checks that its parent exists, so a two-digit key needs its one-digit
    ''' parent. Three digits do nothing. Four digits only move on, because TextChanged has already
    ''' done the name lookup.
    ''' </summary>
    Private Sub txtCc1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc1.KeyDown

        If e.KeyCode = Keys.Enter Then

            Select Case Len(txtCc1.Text)
                Case 1, 2
                    Verifica_Cc()
                    Verifica_CuentaAnt()
                    txtCodAgr.Focus()
                Case 4
                    txtCc2.Focus()
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Enter, Tab and Escape are swallowed so they add no character; navigation happens in KeyDown
    ''' and KeyUp. Digits and control characters such as Backspace pass through, and anything else
    ''' is discarded, so a segment holds only digits.
    ''' </summary>
    Private Sub txtCc1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCc1.KeyPress
        If e.KeyChar = CType(ChrW(Keys.Return), Char) Or e.KeyChar = CType(ChrW(Keys.Tab), Char) Or e.KeyChar = CType(ChrW(Keys.Escape), Char) Then
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Builds the two-segment key with the separating space used in storage, e.g. 1101 and 0001
    ''' give 1101 0001, and asks sp_NomSub for its name.
    ''' </summary>
    Private Sub txtCc2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc2.TextChanged
        If Len(txtCc2.Text) = txtCc2.MaxLength Then
            strCtaContab = txtCc1.Text & " " & txtCc2.Text

            'Obtener nombre de la cuenta contable
            strNomCta = "EXEC sp_NomSub " & Me.PreparaStr(strCtaContab)
            Me.Leer_NomCta()
            If strCtaM123 <> Nothing Then
                Me.lblSub1.Text = strCtaM123.Trim
            Else
                Me.lblSub1.Text = ""
            End If

            txtCc3.Focus()
        End If
    End Sub

    Private Sub txtCc2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc2.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtCc1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter on an empty box ends the key at the first segment and verifies it. One to three digits
    ''' are left-padded with zeros, e.g. 7 becomes 0007; that fills the box, so TextChanged does the
    ''' lookup and moves focus on. A full box simply advances.
    ''' </summary>
    Private Sub txtCc2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc2.KeyDown
        If e.KeyCode = Keys.Enter Then

            Select Case Len(txtCc2.Text)
                Case 0
                    Verifica_Cc()
                    Verifica_CuentaAnt()
                    txtCodAgr.Focus()
                Case 1, 2, 3
                    txtCc2.Text = StrDup(4 - Len(txtCc2.Text), "0") & txtCc2.Text
                Case txtCc2.MaxLength
                    txtCc3.Focus()
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Same digit-only filter as txtCc1_KeyPress.
    ''' </summary>
    Private Sub txtCc2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCc2.KeyPress

        If e.KeyChar = CType(ChrW(Keys.Return), Char) Or e.KeyChar = CType(ChrW(Keys.Tab), Char) Or e.KeyChar = CType(ChrW(Keys.Escape), Char) Then
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps the segments in order by sending focus back to the first box while it is empty.
    ''' </summary>
    Private Sub txtCc2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc2.GotFocus
        If Len(txtCc1.Text) = 0 Then txtCc1.Focus()
    End Sub

    Private Sub txtCc3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc3.TextChanged
        If Len(txtCc3.Text) = txtCc3.MaxLength Then
            strCtaContab = txtCc1.Text & " " & txtCc2.Text & " " & txtCc3.Text

            'Obtener nombre de la cuenta contable
            strNomCta = "EXEC sp_NomSubSub " & Me.PreparaStr(strCtaContab)
            Me.Leer_NomCta()
            If strCtaM123 <> Nothing Then
                Me.lblSub2.Text = strCtaM123.Trim
            Else
                Me.lblSub2.Text = ""
                'No permite alta de cuenta si ya existe subcuenta y hay mvtos en cardex
                strCdx = "EXEC sp_CdxSub1 " & PreparaStr(Mid(strCtaContab, 1, 9))   'Subcuenta 1
                Me.Leer_Cdx()
                If bolCdx Then
                    MessageBox.Show("No se permite el alta de esta cuenta contable. " & Chr(13) & "La subcuenta " & Mid(strCtaContab, 1, 9) & " " & Me.lblSub1.Text & Chr(13) & "Tiene movimientos en cardex. ", "Alta no autorizada ", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    ' Clearing the box raises TextChanged again with short text, which does
                    ' nothing. Exit Sub keeps focus from moving on to the fourth segment.
                    txtCc3.Text = ""
                    txtCc3.SelectAll()
                    txtCc3.Focus()
                    Exit Sub
                End If
            End If
            txtCc4.Focus()
        End If
    End Sub

    Private Sub txtCc3_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc3.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtCc2.Focus()
        End If
    End Sub

    Private Sub txtCc3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc3.KeyDown
        If e.KeyCode = Keys.Enter Then

            Select Case Len(txtCc3.Text)
                Case 0
                    Verifica_Cc()
                    Verifica_CuentaAnt()
                    txtCodAgr.Focus()
                Case 1, 2, 3
                    txtCc3.Text = StrDup(4 - Len(txtCc3.Text), "0") & txtCc3.Text
                Case txtCc3.MaxLength
                    txtCc4.Focus()
            End Select

        End If
    End Sub

    Private Sub txtCc3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCc3.KeyPress
        If e.KeyChar = CType(ChrW(Keys.Return), Char) Or e.KeyChar = CType(ChrW(Keys.Tab), Char) Or e.KeyChar = CType(ChrW(Keys.Escape), Char) Then
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The third segment is entered only after a four-digit first segment and a non-empty second
    ''' one. If the first segment is shorter than four digits, the second box is cleared and
    ''' focused, e.g. a first segment of 11 with 0001 in the second sends the user back to an empty
    ''' second box.
    ''' </summary>
    Private Sub txtCc3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc3.GotFocus
        If Len(txtCc2.Text) = 0 Then
            If Len(txtCc1.Text) = 0 Then
                txtCc1.Focus()
            ElseIf Len(txtCc1.Text) = 4 Then
                txtCc2.Focus()
            Else
                txtCc2.Text = ""
                txtCc2.Focus()
            End If
        Else
            If Len(txtCc1.Text) = 4 Then
                txtCc3.Focus()
            Else
                txtCc2.Text = ""
                txtCc2.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' When sp_NomSubSubSub finds a name, the account already exists and is loaded for editing
    ''' without a parent check. Otherwise the three-segment parent is checked for cardex movements
    ''' through sp_CdxSub2. With no movements, the new key is loaded through Verifica_Cc and its
    ''' parent confirmed through Verifica_CuentaAnt.
    ''' </summary>
    Private Sub txtCc4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc4.TextChanged
        If Len(txtCc4.Text) = txtCc4.MaxLength Then
            strCtaContab = txtCc1.Text & " " & txtCc2.Text & " " & txtCc3.Text & " " & txtCc4.Text

            'Obtener nombre de la cuenta contable
            strNomCta = "EXEC sp_NomSubSubSub " & Me.PreparaStr(strCtaContab)
            Me.Leer_NomCta()
            If strCtaM123 <> Nothing Then
                Me.lblSub3.Text = strCtaM123.Trim()
                Verifica_Cc()
                txtCodAgr.Focus()
            Else
                Me.lblSub3.Text = ""
                'No permite alta de cuenta si ya existe subcuenta y hay mvtos en cardex
                strCdx = "EXEC sp_CdxSub2 " & PreparaStr(Mid(strCtaContab, 1, 14))   'Subcuenta 2
                Me.Leer_Cdx()
                If bolCdx Then
                    MessageBox.Show("No se permite el alta de esta cuenta contable. " & Chr(13) & "La subcuenta " & Mid(strCtaContab, 1, 14) & " " & Me.lblSub2.Text & Chr(13) & "Tiene movimientos en cardex. ", "Alta no autorizada ", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    txtCc4.Text = ""
                    txtCc4.SelectAll()
                    txtCc4.Focus()
                Else
                    Verifica_Cc()
                    Verifica_CuentaAnt()
                    txtCodAgr.Focus()
                End If
            End If

            txtCodAgr.Focus()
        End If
    End Sub

    Private Sub txtCc4_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc4.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtCc3.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same padding rule as the second segment. A full box also verifies the account here, because
    ''' no segment follows. Focus then goes to the grouping code.
    ''' </summary>
    Private Sub txtCc4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc4.KeyDown

        If e.KeyCode = Keys.Enter Then

            Select Case Len(txtCc4.Text)
                Case 0
                    Verifica_Cc()
                    Verifica_CuentaAnt()
                    txtCodAgr.Focus()
                Case 1, 2, 3
                    txtCc4.Text = StrDup(4 - Len(txtCc4.Text), "0") & txtCc4.Text
                Case txtCc4.MaxLength
                    Verifica_Cc()
                    Verifica_CuentaAnt()
                    txtCodAgr.Focus()
            End Select

            txtCodAgr.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Same filter as the other segment boxes, except that accepted keys are also passed to the
    ''' form's OnKeyPress, which raises the form's own KeyPress event.
    ''' </summary>
    Private Sub txtCc4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCc4.KeyPress
        If e.KeyChar = CType(ChrW(Keys.Return), Char) Or e.KeyChar = CType(ChrW(Keys.Tab), Char) Or e.KeyChar = CType(ChrW(Keys.Escape), Char) Then
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            MyBase.OnKeyPress(e)
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Sends focus to the earliest empty segment before this one. With the third box filled, focus
    ''' stays here.
    ''' </summary>
    Private Sub txtCc4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc4.GotFocus
        If Len(txtCc3.Text) = 0 Then
            If Len(txtCc2.Text) = 0 Then
                If Len(txtCc1.Text) = 0 Then
                    txtCc1.Focus()
                Else
                    txtCc2.Focus()
                End If
            Else
                txtCc3.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter validates the typed SAT grouping code through Leer_CodAgr, which leaves strCodAgr
    ''' empty when vwCatSat has no such code. An unknown code keeps focus and shows the error
    ''' marker; a known one moves on to the description.
    ''' </summary>
    Private Sub txtCodAgr_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles txtCodAgr.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.Leer_CodAgr()
            If strCodAgr = "" Or strCodAgr = Nothing Then
                Beep()
                Me.ErrorProv.SetError(Me.txtCodAgr, "No existe código agrupador en catálogo del SAT.")
                Me.txtCodAgr.Focus()
            Else
                Me.ErrorProv.SetError(Me.txtCodAgr, "")
                Me.txtDesc.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Like the segment filter, but dots and hyphens are accepted as well as digits.
    ''' </summary>
    Private Sub txtCodAgr_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles txtCodAgr.KeyPress
        If e.KeyChar = CType(ChrW(Keys.Return), Char) Or e.KeyChar = CType(ChrW(Keys.Tab), Char) Or e.KeyChar = CType(ChrW(Keys.Escape), Char) Then
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Or e.KeyChar = "."c Or e.KeyChar = "-"c Then
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Up or Escape abandons the current account without saving: fields are cleared, editing
    ''' controls disabled and the key boxes enabled again.
    ''' </summary>
    Private Sub txtDesc_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDesc.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            Inicializar_camposTxt()
            ActivarInactivar_campos(False)
            Activar_Cuenta(True)
            txtCc1.Focus()
        End If
    End Sub

    Private Sub txtDesc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDesc.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter moves to the next control in tab order by sending a Tab keystroke. The combo
            ' and currency handlers below use the same scheme, and there Up or Escape sends
            ' Shift+Tab to go back.
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub txtCen_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            SendKeys.Send("+{TAB}")
        End If
    End Sub

    Private Sub txtCen_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub cmbTip_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles cmbTip.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            SendKeys.Send("+{TAB}")
        End If

    End Sub

    Private Sub cmbTip_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles cmbTip.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        End If

    End Sub

    Private Sub cmbNat_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbNat.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            SendKeys.Send("+{TAB}")
        End If
    End Sub

    Private Sub txtMon_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles txtMon.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub txtMon_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles txtMon.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            SendKeys.Send("+{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' Validation waits until the code reaches MaxLength, so shorter text is neither accepted nor
    ''' flagged. Focus stays on txtMon either way, and the user moves on with Enter.
    ''' </summary>
    Private Sub txtMon_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles txtMon.TextChanged
        If bLoad = False Then
            If Len(txtMon.Text) = txtMon.MaxLength Then
                Leer_Mon()
                If bolExiste Then
                    Me.ErrorProv.SetError(Me.txtMon, "")
                Else
                    Me.ErrorProv.SetError(Me.txtMon, "No existe el código de moneda")
                End If
                Me.txtMon.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads the account whose digits are in the four boxes and switches the form from key entry to
    ''' editing. Agregar_espacios rebuilds strCtaContab from strClave. Habilitar_Cc enables only the
    ''' checkboxes of cost centers that exist in CntCec.
    ''' </summary>
    Private Sub Verifica_Cc()       'Verifica si cuenta contable existe
        strClave = (txtCc1.Text.Trim & txtCc2.Text.Trim & txtCc3.Text.Trim & txtCc4.Text.Trim).Trim
        If Len(strClave) <> 0 Then
            Activar_Cuenta(False)
            ActivarInactivar_campos(True)
            Habilitar_Cc()
            Agregar_espacios()
            'Obtener cuenta mayor
            If Len(strCtaContab) > 4 Then
                ' strCtaContabAnt keeps the full key while strCtaContab is cut to its first four
                ' characters, e.g. 1101 0001 becomes 1101, whose description goes to lblMayor.
                strCtaContabAnt = strCtaContab
                strCtaContab = Mid(strCtaContab, 1, 4)
                Leer_CtaContab()
                Me.lblMayor.Text = strDesc
                strCtaContab = strCtaContabAnt
            End If

            ' The account itself is read last because Leer_CtaContab resets and refills
            ' bolExisteCnt, strDesc, modVecCC and mCodAgr, and saving depends on those values.
            Leer_CtaContab()
            txtDesc.Text = strDesc
            Exhibir_VecCC()
            txtCodAgr.Text = mCodAgr
            txtCodAgr.Focus()
        Else
            txtCc1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Sets bolExisteNivInf to tell whether the account in the boxes has direct children. The digit
    ''' count of strClave picks the level: 1, 2, 4, 8 and 12 digits look for stored keys that start
    ''' with this one and are one level longer (2, 4, 9, 14 and 19 characters). Sixteen digits is
    ''' the deepest level and has no children.
    ''' </summary>
    Private Sub Verifica_nivelInf()
        'Verificar si tiene niveles inferiores la cuenta
        strClave = (txtCc1.Text.Trim & txtCc2.Text.Trim & txtCc3.Text.Trim & txtCc4.Text.Trim).Trim
        If Len(strClave) <> 0 Then
            Agregar_espacios()
            ' The flag starts True, so a digit count outside the listed cases counts as having
            ' children and BorrarToolStripButton_Click refuses the delete.
            bolExisteNivInf = True
            Select Case Len(strClave)
                Case 1
                    strNivInf = "SELECT * FROM CntCat WHERE LEFT(CntCat_Clave,1) = " & Me.PreparaStr(strCtaContab) _
                    & " AND LEN(CntCat_Clave)= " & Me.PreparaStr("2") & ""
                    Leer_NivelInf()
                Case 2
                    strNivInf = "SELECT * FROM CntCat WHERE LEFT(CntCat_Clave,2) = " & Me.PreparaStr(strCtaContab) _
                    & " AND LEN(CntCat_Clave)= " & Me.PreparaStr("4") & ""
                    Leer_NivelInf()
                Case 4
                    strNivInf = "SELECT * FROM CntCat WHERE LEFT(CntCat_Clave,4) = " & Me.PreparaStr(strCtaContab) _
                    & " AND LEN(CntCat_Clave)= " & Me.PreparaStr("9") & ""
                    Leer_NivelInf()
                Case 8
                    ' Example: strClave 11010001 gives strCtaContab 1101 0001, and its children
                    ' are 14-character keys that begin with those nine characters.
                    strNivInf = "SELECT * FROM CntCat WHERE LEFT(CntCat_Clave,9) = " & Me.PreparaStr(strCtaContab) _
                    & " AND LEN(CntCat_Clave)= " & Me.PreparaStr("14") & ""
                    Leer_NivelInf()
                Case 12
                    strNivInf = "SELECT * FROM CntCat WHERE LEFT(CntCat_Clave,14) = " & Me.PreparaStr(strCtaContab) _
                    & " AND LEN(CntCat_Clave)= " & Me.PreparaStr("19") & ""
                    Leer_NivelInf()
                Case 16
                    bolExisteNivInf = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Runs strNivInf and sets bolExisteNivInf when it returns any row; the row contents are not
    ''' read. On a query error the message is shown and the flag stays False.
    ''' </summary>
    Private Sub Leer_NivelInf()
        Try

            bolExisteNivInf = False
            cnnBDCnt2.ConnectionString = modstrcnnBDCnt
            cnnBDCnt2.Open()
            cmdNivInf = New SqlCommand(Me.strNivInf, Me.cnnBDCnt2)
            Me.dapNivInf.SelectCommand = New SqlCommand(Me.strNivInf, Me.cnnBDCnt2)
            Me.darNivInf = cmdNivInf.ExecuteReader()
            If Me.darNivInf.HasRows Then
                bolExisteNivInf = True
            End If

        Catch eSql As Exception
            MessageBox.Show(eSql.Message.ToString)
        Finally
            cmdNivInf.Dispose()
            dapNivInf.Dispose()
            darNivInf.Close()
            cnnBDCnt2.Close()
            cnnBDCnt2.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the stored form of the key from strClave, e.g. 1101000100020003 gives 1101 0001
    ''' 0002 0003. Keys of one, two or four digits are copied unchanged. Other lengths leave
    ''' strCtaContab empty.
    ''' </summary>
    Private Sub Agregar_espacios()
        strClave = (txtCc1.Text.Trim & txtCc2.Text.Trim & txtCc3.Text.Trim & txtCc4.Text.Trim).Trim
        strCtaContab = ""
        Select Case Len(strClave)
            Case 1, 2, 4
                strCtaContab = Mid(strClave, 1, 4)
            Case 8
                strCtaContab = Mid(strClave, 1, 4) & " " & Mid(strClave, 5, 4)
            Case 12
                strCtaContab = Mid(strClave, 1, 4) & " " & Mid(strClave, 5, 4) _
                & " " & Mid(strClave, 9, 4)
            Case 16
                strCtaContab = Mid(strClave, 1, 4) & " " & Mid(strClave, 5, 4) _
                & " " & Mid(strClave, 9, 4) & " " & Mid(strClave, 13, 4)
        End Select
    End Sub

    ''' <summary>
    ''' Reverse of Agregar_espacios: copies strClave into strCtaContab without any spaces, e.g. 1101
    ''' 0001 becomes 11010001. It uses the shared intI and intJ counters.
    ''' </summary>
    Private Sub Quitar_espacios()
        intI = Len(strClave)
        strCtaContab = ""
        For intJ = 1 To intI
            If Mid(strClave, intJ, 1) <> " " Then
                strCtaContab = strCtaContab & Mid(strClave, intJ, 1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Full reset for a new key entry, covering the boxes, labels, combos, error markers, mCodAgr
    ''' and the cost center flags.
    ''' </summary>
    Private Sub Inicializar_camposTxt()     'Inicializar campos y Crear Vector
        mCodAgr = ""
        strClave = ""
        strCtaContab = ""
        txtCc1.Text = ""
        txtCc2.Text = ""
        txtCc3.Text = ""
        txtCc4.Text = ""

        txtDesc.Text = ""
        txtMon.Text = ""
        lblDesMon.Text = ""
        txtCodAgr.Text = ""
        ' Index 0 of cmbStaUuid corresponds to N in Leer_CtaContab and in Proceso_grabar.
        cmbStaUuid.SelectedIndex = 0
        Me.lblMayor.Text = ""
        Me.lblSub1.Text = ""
        Me.lblSub2.Text = ""
        Me.lblSub3.Text = ""

        ErrorProv.SetError(txtDesc, "")
        ErrorProv.SetError(txtCodAgr, "")
        ErrorProv.SetError(txtMon, "")
        cmbTip.SelectedIndex = 0
        cmbNat.SelectedIndex = 0
        txtMon.Text = ""
        lblDesMon.Text = ""

        strDesc = ""
        ' modVecCC is reset to 100 zeros so every cost center flag is off, and Exhibir_VecCC then
        ' unchecks all ten boxes. This requires ctrlCC to be filled already.
        modVecCC = StrDup(100, "0")
        Exhibir_VecCC()
    End Sub

    ''' <summary>
    ''' Resets the values Leer_CtaContab fills, so a key with no CntCat row shows defaults instead
    ''' of data from the previous account. Unlike Inicializar_camposTxt, it leaves the key boxes and
    ''' labels alone.
    ''' </summary>
    Private Sub Inicializar_cuenta()    'Inicializar datos de cuenta contable
        strMoneda = ""
        strDesc = ""
        cmbTip.SelectedIndex = 0
        cmbNat.SelectedIndex = 0
        txtMon.Text = ""
        lblDesMon.Text = ""
        modVecCC = StrDup(100, "0")
    End Sub

    Private Sub Activar_Cuenta(ByVal bolValor As Boolean) 'Activar caja de texto cuenta contable
        txtCc1.Enabled = bolValor
        txtCc2.Enabled = bolValor
        txtCc3.Enabled = bolValor
        txtCc4.Enabled = bolValor
    End Sub

    ''' <summary>
    ''' Enables or disables the editing controls and toolbar buttons together. Tipo and naturaleza
    ''' are shown only when strClave has exactly four digits, the level for which Proceso_grabar
    ''' stores them, so strClave must be set before this is called.
    ''' </summary>
    Private Sub ActivarInactivar_campos(ByVal bolValor As Boolean)
        txtDesc.Enabled = bolValor
        txtCodAgr.Enabled = bolValor
        cmbStaUuid.Enabled = bolValor
        txtMon.Enabled = bolValor
        btnGrabarNivInf.Enabled = bolValor
        btnGrabarNivInfUuid.Enabled = bolValor
        'Mostrar tipo y naturaleza solo para cuentas mayores
        If Len(strClave) = 4 Then
            lblTip.Visible = True
            lblNat.Visible = True
            cmbTip.Visible = True
            cmbNat.Visible = True
        Else
            lblTip.Visible = False
            lblNat.Visible = False
            cmbTip.Visible = False
            cmbNat.Visible = False
        End If
        fraCC.Enabled = bolValor
        grdCen.Enabled = bolValor

        ConsultarToolStripButton.Enabled = bolValor
        GuardarToolStripButton.Enabled = bolValor
        BorrarToolStripButton.Enabled = bolValor
        AltaCCToolStripButton1.Enabled = bolValor
        AsignarCCCCToolStripButton2.Enabled = bolValor


    End Sub

    ''' <summary>
    ''' Enables editing and the existing cost centers, loads strCtaContab, then copies the grouping
    ''' code read by Leer_CtaContab into its box.
    ''' </summary>
    Private Sub Proceso_claveCnt()      'Alta de cuenta contable
        ActivarInactivar_campos(True)
        Habilitar_Cc()
        Leer_CtaContab()
        txtCodAgr.Text = mCodAgr
        txtCodAgr.Focus()
    End Sub

    ''' <summary>
    ''' Columns are read by position: 1 name, 2 tipo, 3 naturaleza, 4 cost center flags, 12 SAT
    ''' grouping code, 13 currency, 14 Uuid status. These positions match the value order of the
    ''' INSERT statements in Proceso_grabar. Each read has its own Try, so a NULL or unconvertible
    ''' value only leaves that field at its default.
    ''' </summary>
    Private Sub Leer_CtaContab()
        Me.Inicializar_cuenta()
        Try
            bolExisteCnt = False
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            strCuenta = "SELECT * FROM CntCat WHERE CntCat_Clave = " & Me.PreparaStr(strCtaContab) & ""
            cmdCuenta = New SqlCommand(Me.strCuenta, Me.cnnBDCnt)
            Me.dapCuenta.SelectCommand = New SqlCommand(Me.strCuenta, Me.cnnBDCnt)
            Me.darCuenta = cmdCuenta.ExecuteReader()
            If Me.darCuenta.HasRows Then
                If Me.darCuenta.Read Then
                    strDesc = darCuenta.GetString(1).Trim
                    Try
                        ' Tipo is stored as text holding a combo index, written from SelectedIndex
                        ' in Proceso_grabar, and is converted implicitly to an Integer here. A
                        ' NULL throws and the selection stays at the 0 set by Inicializar_cuenta.
                        Me.cmbTip.SelectedIndex = darCuenta.GetString(2)
                    Catch e As Exception
                    End Try
                    Try
                        Me.cmbNat.SelectedIndex = darCuenta.GetString(3)
                    Catch e As Exception
                    End Try
                    Try
                        modVecCC = darCuenta.GetString(4).Trim
                    Catch e As Exception
                        modVecCC = StrDup(100, "0")
                    End Try
                    Try
                        mCodAgr = darCuenta.GetString(12).Trim
                    Catch e As Exception
                        mCodAgr = ""
                    End Try
                    Try
                        txtMon.Text = darCuenta.GetString(13)
                    Catch e As Exception
                        txtMon.Text = ""
                    End Try
                    Try
                        strStaUuid = darCuenta.GetString(14)
                    Catch e As Exception
                        strStaUuid = ""
                    End Try
                    ' Only N and S select an entry. Any other value, including the empty string
                    ' left by a failed read, keeps the combo's current selection.
                    Select Case strStaUuid
                        Case "N"
                            cmbStaUuid.SelectedIndex = 0
                        Case "S"
                            cmbStaUuid.SelectedIndex = 1
                    End Select
                    ' Set only after a row has actually been read.
                    bolExisteCnt = True
                End If
            End If
        Catch eSql As Exception
            MessageBox.Show(eSql.Message.ToString)
        Finally
            cmdCuenta.Dispose()
            Me.dapCuenta.Dispose()
            Me.darCuenta.Close()
            Me.cnnBDCnt.Close()
            cnnBDCnt.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Looks up txtMon in CntCatMon. On a match it shows the description, copies it into mDes and
    ''' sets bolExiste. bolExiste is shared with Leer_Trans, so it reflects whichever of the two ran
    ''' last.
    ''' </summary>
    Private Sub Leer_Mon()
        Try
            bolExiste = False
            cnnBDCntMon.ConnectionString = modstrcnnBDCnt
            cnnBDCntMon.Open()
            strMon = "SELECT * FROM CntCatMon WHERE CntCatMon_Cve = " & Me.PreparaStr(txtMon.Text) & ""
            cmdMon = New SqlCommand(Me.strMon, Me.cnnBDCntMon)
            Me.dapMon.SelectCommand = New SqlCommand(Me.strMon, Me.cnnBDCntMon)
            Me.darMon = cmdMon.ExecuteReader()
            If Me.darMon.HasRows Then
                If Me.darMon.Read Then
                    Try
                        Me.lblDesMon.Text = Me.darMon.GetString(1).Trim
                    Catch eSys As Exception
                        Me.lblDesMon.Text = ""
                    End Try
                    mDes = Me.lblDesMon.Text
                    bolExiste = True
                End If
            End If

        Catch eSql As Exception
            MessageBox.Show(eSql.Message.ToString)
        Finally
            cmdMon.Dispose()
            dapMon.Dispose()
            darMon.Close()
            cnnBDCntMon.Close()
            cnnBDCntMon.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Existence-only check of strCtaContab in CntCat. It sets bolExisteCntAnt without touching the
    ''' form fields, so a parent key can be probed without overwriting what Leer_CtaContab loaded.
    ''' </summary>
    Private Sub Leer_CtaContabAnt()
        Try
            bolExisteCntAnt = False
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            strCuenta = "SELECT * FROM CntCat WHERE CntCat_Clave = " & Me.PreparaStr(strCtaContab) & ""
            cmdCuenta = New SqlCommand(Me.strCuenta, Me.cnnBDCnt)
            Me.dapCuenta.SelectCommand = New SqlCommand(Me.strCuenta, Me.cnnBDCnt)
            Me.darCuenta = cmdCuenta.ExecuteReader()
            If Me.darCuenta.HasRows Then
                If Me.darCuenta.Read Then
                    bolExisteCntAnt = True
                End If
            End If
        Catch eSql As Exception
            MessageBox.Show(eSql.Message.ToString)
        Finally
            cmdCuenta.Dispose()
            Me.dapCuenta.Dispose()
            Me.darCuenta.Close()
            Me.cnnBDCnt.Close()
            cnnBDCnt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Saves the account shown in the form. The SAT code must exist and the description must pass
    ''' ValidaCampos before anything is written. bolExisteCnt chooses UPDATE or INSERT, and a new
    ''' account also needs its parent. Once validation passes, the form is cleared and returned to
    ''' key entry whatever the outcome.
    ''' </summary>
    Private Sub Proceso_grabar()
        Leer_CodAgr()
        If strCodAgr = "" Or strCodAgr = Nothing Then
            Beep()
            Me.ErrorProv.SetError(Me.txtCodAgr, "No existe código agrupador en catálogo del SAT.")
            Exit Sub
        Else
            Me.ErrorProv.SetError(Me.txtCodAgr, "")
            If Me.ValidaCampos() = False Then
                Me.txtCodAgr.Focus()
                Exit Sub
            End If
        End If
        ' Tipo and naturaleza are stored as the combo index in text, e.g. index 1 is stored as
        ' '1', and only for four-character main accounts. Other levels get an empty string, which
        ' PreparaStr turns into NULL.
        If Len(strCtaContab) = 4 Then
            strTip = cmbTip.SelectedIndex
            strNat = cmbNat.SelectedIndex
        Else
            strTip = ""
            strNat = ""
        End If
        ' Writes the checkbox states into modVecCC before it goes into the statement.
        Asignar_VecCC()


        Try
            ' The value stored is the typed text. What Leer_CodAgr returned served only as the
            ' existence test.
            strCodAgr = txtCodAgr.Text.Trim
        Catch eSys As Exception
            strCodAgr = ""
        End Try
        Try
            strMoneda = Me.txtMon.Text.Trim
        Catch eSys As Exception
            strMoneda = ""
        End Try
        ' Maps the combo index to N or S; any other index keeps the strStaUuid left by the last
        ' read.
        Select Case cmbStaUuid.SelectedIndex
            Case 0
                strStaUuid = "N"
            Case 1
                strStaUuid = "S"
        End Select
        Try
            'Registro existe, hace modificación
            If bolExisteCnt Then
                strCuenta = "UPDATE CntCat SET CntCat_Nombre = " & Me.PreparaStr(txtDesc.Text) _
                & " ,CntCat_Tip = " & Me.PreparaStr(strTip) _
                & " ,CntCat_Nat = " & Me.PreparaStr(strNat) _
                & " ,CntCat_Cen = " & Me.PreparaStr(modVecCC) _
                & " ,CntCat_CodAgr = " & Me.PreparaStr(strCodAgr) _
                & " ,CntCat_Mon = " & Me.PreparaStr(strMoneda) _
                & " ,CntCat_Uuid = " & Me.PreparaStr(strStaUuid) _
                & " WHERE CntCat_Clave = " & Me.PreparaStr(strCtaContab) & ""
                Me.dapCuenta.UpdateCommand = New SqlCommand(Me.strCuenta, Me.cnnBDCnt)
                strDatos = strCuenta
                Me.Actualiza_datos()
                ' On a failed statement, Exit Try skips the audit entry. Actualiza_datos has
                ' already shown the error, and the form is still reset below.
                If bolError Then Exit Try
                modClaveCnt = strCtaContab
                ' strTipo and strActividad are set before Registra_seguridad is called; this form
                ' uses M for changes, A for new accounts and B for deletions.
                strTipo = "M"
                strActividad = "Modificación: Cuenta contable, " & Me.strCtaContab & ", " & Me.txtDesc.Text
                Call Registra_seguridad()

                Beep()
            Else    'Registro nuevo, hace alta, verifica estructura jerárquica antes de grabar
                ' The full key is parked in strCtaContabAnt because Verifica_EstructuraJerarquica
                ' cuts strCtaContab down to the parent. The True preset covers one-character keys,
                ' which have no parent to check. On failure the message shows the parent first and
                ' then the full key.
                strCtaContabAnt = strCtaContab
                bolExisteCntAnt = True
                Verifica_EstructuraJerarquica()
                If bolExisteCntAnt = False Then
                    MessageBox.Show("No existe la estructura jerárquica  " & Chr(13) & strCtaContab & "               de la cuenta contable " & Chr(13) & strCtaContabAnt, "Alta de cuenta no permitida", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Proceso_cancelar()
                    Exit Sub
                End If
                strCtaContab = strCtaContabAnt
                If Len(strCtaContab) = 4 Then
                    ' Values are positional and follow the CntCat column order that Leer_CtaContab
                    ' reads: key, name, tipo, naturaleza, cost center flags, six zeros, a NULL
                    ' from strNul, grouping code, currency, Uuid status, then eleven zeros, 26
                    ' values in all. PreparaStr(0) converts 0 to a string, so each zero is written
                    ' as the text literal '0'.
                    strCuenta = "INSERT INTO CntCat VALUES (" & Me.PreparaStr(Me.strCtaContab) & "," _
                    & Me.PreparaStr(txtDesc.Text) & "," _
                    & Me.PreparaStr(strTip) & "," _
                    & Me.PreparaStr(strNat) & "," _
                    & Me.PreparaStr(modVecCC) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(strNul) & "," _
                    & Me.PreparaStr(strCodAgr) & "," _
                    & Me.PreparaStr(strMoneda) & "," _
                    & Me.PreparaStr(strStaUuid) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & ")"

                Else
                    ' Lower levels differ from main accounts only in tipo and naturaleza, which
                    ' are strNul and so go in as NULL.
                    strCuenta = "INSERT INTO CntCat VALUES (" & Me.PreparaStr(Me.strCtaContab) & "," _
                    & Me.PreparaStr(txtDesc.Text) & "," _
                    & Me.PreparaStr(strNul) & "," _
                    & Me.PreparaStr(strNul) & "," _
                    & Me.PreparaStr(modVecCC) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(strNul) & "," _
                    & Me.PreparaStr(strCodAgr) & "," _
                    & Me.PreparaStr(strMoneda) & "," _
                    & Me.PreparaStr(strStaUuid) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & "," _
                    & Me.PreparaStr(0) & ")"

                End If

                Me.dapCuenta.InsertCommand = New SqlCommand(Me.strCuenta, Me.cnnBDCnt)
                strDatos = strCuenta
                Me.Actualiza_datos()
                If bolError Then Exit Try

                strTipo = "A"
                strActividad = "Alta: Cuenta contable, " & Me.strCtaContab & ", " & Me.txtDesc.Text
                Call Registra_seguridad()

                Beep()
            End If
        Catch eSql As Exception
            MessageBox.Show("Error al grabar cliente: " & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Finally
            Me.dapCuenta.Dispose()
        End Try
        Inicializar_camposTxt()
        ActivarInactivar_campos(False)
        Activar_Cuenta(True)
        txtCc1.Focus()

    End Sub

    ''' <summary>
    ''' Confirms that the parent of strCtaContab exists; if not, it warns and resets the form
    ''' through Proceso_cancelar. In both cases strCtaContab is restored from strCtaContabAnt and
    ''' Leer_CtaContab reloads it, which also refreshes bolExisteCnt.
    ''' </summary>
    Private Sub Verifica_CuentaAnt()
        strCtaContabAnt = strCtaContab
        bolExisteCntAnt = True
        Verifica_EstructuraJerarquica()
        If bolExisteCntAnt = False Then
            MessageBox.Show("No existe la estructura jerárquica  " & Chr(13) & strCtaContab & "               de la cuenta contable " & Chr(13) & strCtaContabAnt, "Alta de cuenta no permitida", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Proceso_cancelar()
        End If
        strCtaContab = strCtaContabAnt
        Me.Leer_CtaContab()

    End Sub


    ''' <summary>
    ''' Cuts strCtaContab to its parent by stored length and checks the parent with
    ''' Leer_CtaContabAnt: 2 becomes 1, 4 becomes 2, 9 becomes 4, 14 becomes 9, 19 becomes 14
    ''' characters. Example: 1101 0001 0002 is 14 characters, and dropping 5 gives 1101 0001. Other
    ''' lengths change nothing, so the caller's True preset stands. Callers must save strCtaContab
    ''' first, because it is left holding the parent.
    ''' </summary>
    Private Sub Verifica_EstructuraJerarquica()
        'Verificar si ya existe la cuenta superior de la cuenta contable (jerárquica)
        Select Case Len(strCtaContab)
            Case 2  'Sub cuenta
                strCtaContab = Mid(strCtaContab, 1, Len(strCtaContab) - 1)
                Me.Leer_CtaContabAnt()
            Case 4  'Sub sub cuenta
                strCtaContab = Mid(strCtaContab, 1, Len(strCtaContab) - 2)
                Me.Leer_CtaContabAnt()
            Case 9  'Sub sub sub cuenta
                strCtaContab = Mid(strCtaContab, 1, Len(strCtaContab) - 5)
                Me.Leer_CtaContabAnt()
            Case 14
                strCtaContab = Mid(strCtaContab, 1, Len(strCtaContab) - 5)
                Me.Leer_CtaContabAnt()
            Case 19
                strCtaContab = Mid(strCtaContab, 1, Len(strCtaContab) - 5)
                Me.Leer_CtaContabAnt()
        End Select
    End Sub

    ''' <summary>
    ''' Returns the form to the key-entry state. New uses it, as do Verifica_CuentaAnt and a refused
    ''' insert.
    ''' </summary>
    Private Sub Proceso_cancelar()
        Inicializar_camposTxt()
        ActivarInactivar_campos(False)
        Activar_Cuenta(True)
        txtCc1.Focus()
    End Sub

    ''' <summary>
    ''' Asks for confirmation through Exhibe_mensaje, then deletes the CntCat row for strCtaContab.
    ''' The child and cardex rules are checked by BorrarToolStripButton_Click before this runs.
    ''' </summary>
    Private Sub Proceso_borrar()

        intMensaje = 1
        Exhibe_mensaje()
        If Respuesta = MsgBoxResult.Yes Then
            Try
                strCuenta = "DELETE CntCat WHERE CntCat_Clave = " & Me.PreparaStr(strCtaContab) & ""
                Me.dapCuenta.DeleteCommand = New SqlCommand(Me.strCuenta, Me.cnnBDCnt)
                strDatos = strCuenta
                Me.Actualiza_datos()
                ' Exit Sub inside the Try still runs Finally, and a failed delete writes no audit
                ' entry.
                If bolError Then Exit Sub
                dapCuenta.Dispose()

                strTipo = "B"
                strActividad = "Baja: Cuenta contable, " & Me.strCtaContab & ", " & Me.txtDesc.Text
                Call Registra_seguridad()

                Beep()
            Catch eSql As Exception
                MessageBox.Show(eSql.Message.ToString)
            Finally
                Me.dapCuenta.Dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs the procedure call in strCdx and sets bolCdx when it returns any row. bolCdx is reset
    ''' first, so a query error leaves it False.
    ''' </summary>
    Private Sub Leer_Cdx()      'Verifica si la subcuenta tiene movtos en cardex
        bolCdx = False
        Try
            cnnBDCdx.ConnectionString = modstrcnnBDCnt
            cnnBDCdx.Open()
            cmdCdx = New SqlCommand(Me.strCdx, Me.cnnBDCdx)
            Me.dapCdx.SelectCommand = New SqlCommand(Me.strCdx, Me.cnnBDCdx)
            Me.darCdx = cmdCdx.ExecuteReader()
            If Me.darCdx.HasRows Then
                bolCdx = True
            End If
        Catch eSql As Exception
            MessageBox.Show(eSql.Message.ToString)
        Finally
            cmdCdx.Dispose()
            dapCdx.Dispose()
            darCdx.Close()
            cnnBDCdx.Close()
            cnnBDCdx.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Turns bolCdx into bolBorrar. strMsg, set by the caller, supplies the level name for the
    ''' refusal message.
    ''' </summary>
    Private Sub Verifica_Cdx()  'Si tiene movtos, no permite borrar cuenta
        If bolCdx Then
            MessageBox.Show("No se permite la baja de esta cuenta contable. " & Chr(13) & "La subcuenta " & strCtaContab & " " & strMsg & Chr(13) & "Tiene movimientos en cardex. ", "Baja no autorizada ", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            bolBorrar = False
        Else
            bolBorrar = True
        End If
    End Sub

    ''' <summary>
    ''' Runs strNomCta with ExecuteScalar, so only the first column of the first row is kept in
    ''' strCtaM123, and no row gives Nothing. bolExisteCta is set whenever the call does not throw,
    ''' whether or not a name was found.
    ''' </summary>
    Private Sub Leer_NomCta()   'Leer el nombre de la cuenta contable
        bolExisteCta = False
        Try
            cnnBDCntNomCta.ConnectionString = modstrcnnBDCnt
            Me.cnnBDCntNomCta.Open()
            Me.cmdNomCta = New SqlCommand(Me.strNomCta, Me.cnnBDCntNomCta)
            Me.strCtaM123 = cmdNomCta.ExecuteScalar
            bolExisteCta = True
        Catch eSql As Exception
            MessageBox.Show(eSql.Message.ToString)
        Finally
            Me.cmdNomCta.Dispose()
            Me.cnnBDCntNomCta.Close()
            Me.cnnBDCntNomCta.Dispose()

        End Try
    End Sub
    ''' <summary>
    ''' Used as the existence test for the typed code, through vwCatSat filtered on aCve.
    ''' </summary>
    Private Sub Leer_CodAgr()   'Para buscar código agrupador SAT
        strCodAgr = ""
        strNomCta = "SELECT * FROM vwCatSat WHERE aCve = " & Me.PreparaStr(txtCodAgr.Text)
        Try
            cnnBDCntNomCta.ConnectionString = modstrcnnBDCnt
            Me.cnnBDCntNomCta.Open()
            Me.cmdNomCta = New SqlCommand(Me.strNomCta, Me.cnnBDCntNomCta)
            Try
                ' ExecuteScalar returns Nothing when no row matches, and ToString on it throws.
                ' The inner Catch turns that into an empty strCodAgr, which callers read as an
                ' unknown code. A connection error also leaves it empty, and no message is shown.
                Me.strCodAgr = cmdNomCta.ExecuteScalar.ToString.Trim
            Catch eSome As Exception
                strCodAgr = ""
            End Try
            bolExisteCta = True
        Catch eSql As Exception
            strCodAgr = ""
        Finally
            Me.cmdNomCta.Dispose()
            Me.cnnBDCntNomCta.Close()
            Me.cnnBDCntNomCta.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Executes the statement held in strDatos on cnnBDCnt. Callers put the SQL in strDatos before
    ''' the call and test bolError afterwards.
    ''' </summary>
    Private Sub Actualiza_datos()
        bolError = False
        Try
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            Me.cnnBDCnt.Open()
            Me.cmdDatos = New SqlCommand(Me.strDatos, Me.cnnBDCnt)
            ' Errors are shown and not rethrown. bolError tells callers whether the statement failed.
            Me.cmdDatos.ExecuteNonQuery()
        Catch eSql As Exception
            bolError = True
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Finally
            Me.cmdDatos.Dispose()
            Me.cnnBDCnt.Close()
            Me.cnnBDCnt.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Fills MsgErr by index; ValidaCampos uses MsgErr(0) for a missing description.
    ''' </summary>
    Private Sub Msg_Error()
        MsgErr(0) = "Este campo requiere información"
        MsgErr(1) = "No se permite la comilla"
        MsgErr(2) = "Sólo números"
        MsgErr(3) = "Sólo letras"
        MsgErr(4) = "Seleccione una fecha"
        MsgErr(5) = "Opción inválida"
        MsgErr(6) = "No existe la clave de ciudad"
        MsgErr(7) = "No existe la tabla de iva"
    End Sub

    ''' <summary>
    ''' Rejects a description that is empty or starts with a space, e.g. ' Caja' fails while 'Caja '
    ''' passes. It sets or clears the error marker on txtDesc to match.
    ''' </summary>
    Private Function ValidaCampos() As Boolean
        If txtDesc.Text = "" Or Len(txtDesc.Text) = 0 Or Mid(txtDesc.Text, 1, 1) = " " Then
            Beep()
            ErrorProv.SetError(txtDesc, MsgErr(0))
            Return False
        Else
            ErrorProv.SetError(txtDesc, "")
            Return True
        End If
    End Function

    ''' <summary>
    ''' Builds a SQL literal. Blank or whitespace-only input becomes the keyword NULL. Otherwise
    ''' single quotes are doubled and the trimmed text is quoted, e.g. a'b becomes 'a''b'. Numbers
    ''' passed in, such as 0, are converted to String first and come out as '0'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        'Esta función prepara el valor de la cadena
        If strValor.Trim() = "" Then
            PreparaStr = "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            PreparaStr = "'" & strValor.Trim() & "'"
        End If
    End Function

    ''' <summary>
    ''' Same as PreparaStr but keeps leading and trailing spaces inside the quotes, e.g. ' ab '
    ''' stays ' ab '. Whitespace-only input still becomes NULL.
    ''' </summary>
    Private Function PreparaStr2(ByVal strValor As String) As String
        'Esta función prepara el valor de la cadena
        If strValor.Trim() = "" Then
            PreparaStr2 = "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            PreparaStr2 = "'" & strValor & "'"
        End If
    End Function

    ''' <summary>
    ''' intMensaje picks the message: 1 asks to confirm a delete and leaves the answer in Respuesta,
    ''' while 2 only informs. Any other value shows nothing and leaves Respuesta unchanged.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select
    End Sub

    ''' <summary>
    ''' Disables all ten checkboxes, then enables those whose key appears in CntCec, so only
    ''' existing cost centers can be ticked. Column 0 is taken as the key and converted implicitly
    ''' to the checkbox index, e.g. 7 enables CheckBox7. Keys above intMax are skipped.
    ''' </summary>
    Private Sub Habilitar_Cc()
        Inhabilitar_Cc()
        Try
            cnnBDCec.ConnectionString = modstrcnnBDCnt
            cnnBDCec.Open()
            strCec = "SELECT * FROM CntCec"
            cmdCec = New SqlCommand(Me.strCec, Me.cnnBDCec)
            Me.dapCec.SelectCommand = New SqlCommand(Me.strCec, Me.cnnBDCec)
            Me.darCec = cmdCec.ExecuteReader()
            If Me.darCec.HasRows Then
                Do While Me.darCec.Read
                    strCec = Me.darCec.GetString(0)
                    If Val(strCec) <= intMax Then
                        ctrlCC(strCec).Enabled = True
                    End If
                Loop
            End If
        Catch eSql As Exception
            MessageBox.Show(eSql.Message.ToString)
        Finally
            cmdCec.Dispose()
            dapCec.Dispose()
            darCec.Close()
            cnnBDCec.Close()
            cnnBDCec.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Checks CntCec for a row keyed by strClave and sets bolExiste. Quote doubling is done inline
    ''' here, so a blank strClave is compared as an empty string rather than as NULL.
    ''' </summary>
    Private Sub Leer_Trans()
        bolExiste = False
        Try
            cnnBDCntTrans.ConnectionString = modstrcnnBDCnt
            cnnBDCntTrans.Open()
            strTrans = "SELECT * FROM CntCec WHERE CntCec_Clave ='" & Replace(strClave, "'", "''") & "'"
            cmdTrans = New SqlCommand(Me.strTrans, Me.cnnBDCntTrans)
            Me.dapTrans.SelectCommand = New SqlCommand(Me.strTrans, Me.cnnBDCntTrans)
            Me.darTrans = cmdTrans.ExecuteReader()
            If Me.darTrans.HasRows Then
                bolExiste = True
            End If

        Catch eSql As Exception
            MessageBox.Show(eSql.Message.ToString)
        Finally
            cmdTrans.Dispose()
            dapTrans.Dispose()
            darTrans.Close()
            cnnBDCntTrans.Close()
            cnnBDCntTrans.Dispose()
        End Try
    End Sub

    Private Sub Inhabilitar_Cc()
        For intI = 1 To intMax
            ctrlCC(intI).Enabled = False
        Next
    End Sub

    ''' <summary>
    ''' Maps slots 1 to 10 to the checkboxes; it must run before any routine that walks ctrlCC.
    ''' </summary>
    Private Sub Asignar_CC()
        ctrlCC(1) = CheckBox1
        ctrlCC(2) = CheckBox2
        ctrlCC(3) = CheckBox3
        ctrlCC(4) = CheckBox4
        ctrlCC(5) = CheckBox5
        ctrlCC(6) = CheckBox6
        ctrlCC(7) = CheckBox7
        ctrlCC(8) = CheckBox8
        ctrlCC(9) = CheckBox9
        ctrlCC(10) = CheckBox10
    End Sub

    ''' <summary>
    ''' Character n of modVecCC checks box n when it is 1. Any other character, or a string shorter
    ''' than n (where Mid returns empty), unchecks it. Example: 0110000000 checks boxes 2 and 3.
    ''' </summary>
    Private Sub Exhibir_VecCC()
        For intI = 1 To intMax
            If Mid(modVecCC, intI, 1) = "1" Then
                ctrlCC(intI).Checked = True
            Else
                ctrlCC(intI).Checked = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Pads modVecCC with zeros to at least intMax characters, then overwrites positions 1 to 10 in
    ''' place with the Mid statement; characters beyond position 10 are kept. Example: a stored 01
    ''' becomes 0100000000 before the checkbox states are written over it.
    ''' </summary>
    Private Sub Asignar_VecCC()
        If Len(modVecCC) < intMax Then modVecCC = modVecCC & StrDup(intMax - Len(modVecCC), "0")
        For intI = 1 To intMax
            If ctrlCC(intI).Checked Then
                Mid(modVecCC, intI, 1) = "1"
            Else
                Mid(modVecCC, intI, 1) = "0"
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reloads the cost center grid from CntCec rows whose key is not above strMax. grdCen is bound
    ''' to the table's DefaultView, which is kept in davCec so a double-click can read the selected
    ''' key.
    ''' </summary>
    Private Sub Exhibe_grid()
        Try
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            'Centros de costo
            strCec = "SELECT * FROM CntCec WHERE CntCec_Clave <= " & Me.PreparaStr(strMax)
            dapCec.SelectCommand = New SqlCommand(Me.strCec, cnnBDCnt)
            Me.dasCec = New DataSet
            Me.dapCec.Fill(dasCec, "grdCen")
            Me.datCec = dasCec.Tables("grdCen")
            If Me.dasCec IsNot Nothing Then
                Me.davCec = New DataView
                Me.davCec = dasCec.Tables("grdCen").DefaultView
                grdCen.DataSource = davCec
            End If
        Catch eSql As Exception
            MessageBox.Show("Error al exhibir grid: " & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Finally
            dapCec.Dispose()
            dasCec.Dispose()
            cnnBDCnt.Close()
            cnnBDCnt.Dispose()
        End Try
    End Sub

    Private Sub Tool_tips()
        Me.ToolTip1.SetToolTip(grdCen, "Doble click en registro para seleccionar" & Chr(13) & "Click en columna para ordenar")
    End Sub


    ''' <summary>
    ''' Copies the account's SAT code to it and to every account below it. LEFT(CntCat_Clave, n) =
    ''' key, with n the key length, matches the key and all longer keys that begin with it, e.g.
    ''' 1101 matches 1101, 1101 0001 and 1101 0001 0002. For a four-character main account,
    ''' naturaleza and tipo are pushed down the same way. The code is validated first, but the
    ''' description is not required.
    ''' </summary>
    Private Sub btnGrabarNivInf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGrabarNivInf.Click
        Leer_CodAgr()
        If strCodAgr = "" Or strCodAgr = Nothing Then
            Beep()
            Me.ErrorProv.SetError(Me.txtCodAgr, "No existe código agrupador en catálogo del SAT.")
            Me.txtCodAgr.Focus()
            Exit Sub
        End If
        Me.ErrorProv.SetError(Me.txtCodAgr, "")
        Beep()
        Respuesta = MessageBox.Show("Desea grabar código agrupador del SAT, en todos" & Chr(13) & _
        "los niveles inferiores del catálogo de cuentas ? " & Chr(13) & _
        Chr(13) & "Confirmar....", "Confirmar...", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If Respuesta = MsgBoxResult.Yes Then
            strCuenta = "UPDATE CntCat SET CntCat_CodAgr = " & Me.PreparaStr(txtCodAgr.Text) _
            & " WHERE LEFT(CntCat_Clave, " & (Len(strCtaContab)) & _
            ") = " & Me.PreparaStr(strCtaContab)
            Me.dapCuenta.UpdateCommand = New SqlCommand(Me.strCuenta, Me.cnnBDCnt)
            strDatos = strCuenta
            Me.Actualiza_datos()
            ' Naturaleza and tipo go out as combo index text, the same form Proceso_grabar stores.
            If Len(strCtaContab) = 4 Then
                strNat = cmbNat.SelectedIndex.ToString
                strCuenta = "UPDATE CntCat SET CntCat_Nat = " & Me.PreparaStr(strNat) _
                & " WHERE LEFT(CntCat_Clave, " & (Len(strCtaContab)) & _
                ") = " & Me.PreparaStr(strCtaContab)
                Me.dapCuenta.UpdateCommand = New SqlCommand(Me.strCuenta, Me.cnnBDCnt)
                strDatos = strCuenta
                Me.Actualiza_datos()
            End If
            If Len(strCtaContab) = 4 Then
                strTip = cmbTip.SelectedIndex.ToString
                strCuenta = "UPDATE CntCat SET CntCat_Tip = " & Me.PreparaStr(strTip) _
                & " WHERE LEFT(CntCat_Clave, " & (Len(strCtaContab)) & _
                ") = " & Me.PreparaStr(strCtaContab)
                Me.dapCuenta.UpdateCommand = New SqlCommand(Me.strCuenta, Me.cnnBDCnt)
                strDatos = strCuenta
                Me.Actualiza_datos()
            End If

            Beep()
        End If
    End Sub

    ''' <summary>
    ''' Same prefix update, for the Uuid status only, using N or S from cmbStaUuid. Nothing else is
    ''' validated first.
    ''' </summary>
    Private Sub btnGrabarNivInfUuid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGrabarNivInfUuid.Click
        Beep()
        Respuesta = MessageBox.Show("Desea grabar status para solicitar Uuid al registrar pólizas, " & Chr(13) & _
        "en todos los niveles inferiores del catálogo de cuentas ? " & Chr(13) & _
        Chr(13) & "Confirmar....", "Confirmar...", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If Respuesta = MsgBoxResult.Yes Then
            Select Case cmbStaUuid.SelectedIndex
                Case 0
                    strStaUuid = "N"
                Case 1
                    strStaUuid = "S"
            End Select
            strCuenta = "UPDATE CntCat SET CntCat_Uuid = " & Me.PreparaStr(strStaUuid) _
            & " WHERE LEFT(CntCat_Clave, " & (Len(strCtaContab)) & _
            ") = " & Me.PreparaStr(strCtaContab)
            Me.dapCuenta.UpdateCommand = New SqlCommand(Me.strCuenta, Me.cnnBDCnt)
            strDatos = strCuenta
            Me.Actualiza_datos()

            Beep()
        End If

    End Sub

    ''' <summary>
    ''' Same lookup as cmnuConCatCta_Click. Any exception is swallowed, leaving the form as the
    ''' failing step left it.
    ''' </summary>
    Private Sub ConsultarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConsultarToolStripButton.Click
        Try
            Dim fConCta As New frmIar_CatCtaDesMay
            fConCta.ShowDialog()

            If modClaveCnt = "" Then
                txtCc1.Focus()
                Exit Sub
            Else

                txtCc1.Text = Mid(modClaveCnt, 1, 4)
                txtCc2.Text = Mid(modClaveCnt, 6, 4)
                txtCc3.Text = Mid(modClaveCnt, 11, 4)
                txtCc4.Text = Mid(modClaveCnt, 16, 4)
                strCtaContab = modClaveCnt

                Verifica_Cc()
                txtCodAgr.Text = mCodAgr
                txtCodAgr.Focus()
                Exit Sub
            End If
        Catch eSql As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Exceptions not handled inside Proceso_grabar reach the user here as a message box.
    ''' </summary>
    Private Sub GuardarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GuardarToolStripButton.Click
        Try
            Proceso_grabar()
        Catch eSql As Exception
            MessageBox.Show(eSql.Message.ToString)
        End Try
    End Sub

    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Try
            Proceso_cancelar()
        Catch eSql As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Deletes only an account without direct children. Levels of 1, 2 and 4 characters need
    ''' nothing more. Accounts of 9, 14 and 19 characters must also have no cardex movements,
    ''' checked through the sp_CdxSub procedure for their own level, with that level's label named
    ''' in any refusal. The form is reset afterwards whatever the outcome.
    ''' </summary>
    Private Sub BorrarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorrarToolStripButton.Click
        Verifica_nivelInf()
        If Not bolExisteNivInf Then
            ' Verifica_nivelInf has just rebuilt strCtaContab from the boxes, so these lengths are
            ' those of the stored, spaced form.
            Select Case Len(strCtaContab.Trim)
                Case 1, 2, 4    'Permite borrarse si no hay nivel inferior
                    bolBorrar = True
                Case 9          'Sub cuenta
                    strCdx = "EXEC sp_CdxSub1 " & Me.PreparaStr(strCtaContab)
                    Me.Leer_Cdx()
                    strMsg = Me.lblSub1.Text
                    Me.Verifica_Cdx()
                Case 14
                    strCdx = "EXEC sp_CdxSub2 " & Me.PreparaStr(strCtaContab)
                    Me.Leer_Cdx()
                    strMsg = Me.lblSub2.Text
                    Me.Verifica_Cdx()
                Case 19
                    strCdx = "EXEC sp_CdxSub3 " & Me.PreparaStr(strCtaContab)
                    Me.Leer_Cdx()
                    strMsg = Me.lblSub3.Text
                    Me.Verifica_Cdx()
            End Select
            If bolBorrar Then
                Proceso_borrar()
            End If
        Else
            MessageBox.Show("No se permite la baja de esta cuenta contable " & Chr(13) & strCtaContab & " " & Me.txtDesc.Text & Chr(13) & "Tiene subcuentas. ", "Baja no autorizada ", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End If
        Inicializar_camposTxt()
        ActivarInactivar_campos(False)
        Activar_Cuenta(True)
        txtCc1.Focus()
    End Sub

    ''' <summary>
    ''' Once the cost center dialog closes, the grid is reloaded so centers added there appear in
    ''' it.
    ''' </summary>
    Private Sub AltaCCToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AltaCCToolStripButton1.Click
        Dim fConCC As New frmIar_AltaCenCosto
        fConCC.ShowDialog()
        Call Exhibe_grid()
        txtCodAgr.Text = mCodAgr
        txtCodAgr.Focus()
    End Sub

    ''' <summary>
    ''' Passes the current key and description through modCta and modDes to the assignment dialog.
    ''' Afterwards it reloads the grid and redraws the checkboxes from modVecCC as it stands after
    ''' the dialog.
    ''' </summary>
    Private Sub AsignarCCCCToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AsignarCCCCToolStripButton2.Click
        modCta = strCtaContab
        modDes = Me.txtDesc.Text
        Dim fConCC As New frmIar_AsignarCec
        fConCC.ShowDialog()
        Call Exhibe_grid()
        Exhibir_VecCC()
        txtCodAgr.Text = mCodAgr
        txtCodAgr.Focus()

    End Sub

End Class
End Namespace
