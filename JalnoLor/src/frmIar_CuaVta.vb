' Turns the day's sales into ingredient quantities per terminal, then lets the user browse,
' filter, convert to purchase units and print the result. Cuantifica_Vta takes each sales row that
' Cargar_Vta loaded and expands its recipe into the OpeCua table. A recipe line whose key starts
' with "4" is a basic sub-recipe and is expanded one level further. The grid is then reloaded from
' a view over that table. The location, terminal, ingredient and warehouse boxes only rebuild a
' RowFilter on the loaded DataView, and the totals are summed again over the visible rows.
' Separate paths import the sales file Order1.que into OpeVta and work out a recipe cost for each
' grid row; these methods pass keys, quantities, open connections and loop counters through shared
' form fields, so the order of calls matters.
Imports System.Data.SqlClient

Namespace JalnoLor
Public Class frmIar_CuaVta
    Inherits System.Windows.Forms.Form

    Private claExhibeLogo As New claseExhibeLogo
    ''' <summary>
    ''' There is one connection per query area. Most methods set ConnectionString, open the
    ''' connection, and close and dispose it at the end. Disposing clears the connection string, so
    ''' every use assigns modstrcnnBDOpe again before Open. Some connections, such as cnnBDOpeRec,
    ''' cnnBDOpeCdxPru, cnnBDOpeIar and cnnBDOpePlu during the import, are opened by a caller and
    ''' only used by its helpers.
    ''' </summary>
    Private cnnBDOpe As New SqlConnection
    Private cnnBDOpePos As New SqlConnection
    Private cnnBDOpeInsC As New SqlConnection
    Private cnnBDOpeVta As New SqlConnection
    Private cnnBDOpeLoc As New SqlConnection
    Private cnnBDOpePlu As New SqlConnection
    Private cnnBDOpeRec As New SqlConnection
    Private cnnBDOpeBas As New SqlConnection
    Private cnnBDOpePlus As New SqlConnection
    Private cnnBDOpeAlm As New SqlConnection
    Private cnnBDOpeIar As New SqlConnection
    Private cnnBDOpeCdx As New SqlConnection
    Private cnnBDOpeCdc As New SqlConnection
    Private cnnBDOpeCdxPru As New SqlConnection
    Private cnnBDOpeInsRec As New SqlConnection
    Private cnnBDOpeInsBas As New SqlConnection
    'INICIO INSUMOS CANTIDAD RECETA
    Private davInsRec As New DataView
    Private dapInsRec As New SqlDataAdapter
    Private dasInsRec As New DataSet
    Private datInsRec As New DataTable
    Private strInsRec As String
    Private cmdInsRec As New SqlCommand
    Private darInsRec As SqlDataReader
    'INICIO INSUMOS BASICOS
    Private davInsBas As New DataView
    Private dapInsBas As New SqlDataAdapter
    Private dasInsBas As New DataSet
    Private datInsBas As New DataTable
    Private strInsBas As String
    Private cmdInsBas As New SqlCommand
    Private darInsBas As SqlDataReader
    'INICIO INSUMOS CUANTIFICADOS
    Private davInsC As New DataView
    Private davInsCA As New DataView
    Private dapInsC As New SqlDataAdapter
    Private dasInsC As New DataSet
    Private datInsC As New DataTable
    Private strInsC As String
    Private cmdInsC As New SqlCommand
    Private darInsC As SqlDataReader
    Private dapPos As New SqlDataAdapter
    Private cmdPos As New SqlCommand
    Private darPos As SqlDataReader
    Private dasPos As New DataSet
    Private strPos As String
    Private davPos As New DataView
    Private datPos As New DataTable

    Private dapVta As New SqlDataAdapter
    Private cmdVta As New SqlCommand
    Private darVta As SqlDataReader
    Private dasVta As New DataSet
    Private strVta As String
    Private davVta As New DataView
    Private datVta As New DataTable
    Private dapLoc As New SqlDataAdapter
    Private cmdLoc As New SqlCommand
    Private darLoc As SqlDataReader
    Private dasLoc As New DataSet
    Private strLoc As String
    Private davLoc As New DataView
    Private datLoc As New DataTable
    'INICIO CUANTIFICACION
    Private dapCua As New SqlDataAdapter
    Private strCua As String
    Private dapCdc As New SqlDataAdapter
    Private cmdCdc As New SqlCommand
    Private darCdc As SqlDataReader
    Private dasCdc As New DataSet
    Private strCdc As String
    Private davCdc As New DataView
    Private datCdc As New DataTable

    Private dapRec As New SqlDataAdapter
    Private dasRec As New DataSet
    Private cmdRec As New SqlCommand
    Private strRec As String
    Private davRec As New DataView
    Private datRec As New DataTable
    Private darRec As SqlDataReader
    Private dapBas As New SqlDataAdapter
    Private dasBas As New DataSet
    Private cmdBas As New SqlCommand
    Private darBas As SqlDataReader
    Private strBas As String
    Private davBas As New DataView
    Private datBas As New DataTable
    Private dapPlu As New SqlDataAdapter
    Private cmdPlu As New SqlCommand
    Private darPlu As SqlDataReader
    Private dasPlu As New DataSet
    Private strPlu As String
    Private davPlu As New DataView
    Private datPlu As New DataTable
    Private dapPlus As New SqlDataAdapter
    Private cmdPlus As New SqlCommand
    Private darPlus As SqlDataReader
    Private dasPlus As New DataSet
    Private strPlus As String
    Private davPlus As New DataView
    Private datPlus As New DataTable
    Private dapAlm As New SqlDataAdapter
    Private cmdAlm As New SqlCommand
    Private darAlm As SqlDataReader
    Private dasAlm As New DataSet
    Private strAlm As String
    Private davAlm As New DataView
    Private datAlm As New DataTable
    Private dapIar As New SqlDataAdapter
    Private cmdIar As New SqlCommand
    Private darIar As SqlDataReader
    Private dasIar As New DataSet
    Private strIar As String
    Private davIar As New DataView
    Private datIar As New DataTable
    Private dapCdx As New SqlDataAdapter
    Private cmdCdx As New SqlCommand
    Private darCdx As SqlDataReader
    Private dasCdx As New DataSet
    Private strCdx As String
    Private davCdx As New DataView
    Private datCdx As New DataTable
    Private dapCdxPru As New SqlDataAdapter
    Private cmdCdxPru As New SqlCommand
    Private darCdxPru As SqlDataReader
    Private dasCdxPru As New DataSet
    Private strCdxPru As String
    Private davCdxPru As New DataView
    Private datCdxPru As New DataTable

    Private dapOpe As New SqlDataAdapter
    Private dasOpe As New DataSet
    Private darOpe As SqlDataReader
    Private cmdOpe As New SqlCommand
    Private davOpe As New DataView
    Private strOpe As String
    Private strDatos As String
    Private cmdDatos As New SqlCommand

    ''' <summary>
    ''' These dialogs are created once with the form and shown again on each use. They return the
    ''' user's choice through module variables such as modClavePos, modClaveIns, modClaveAlm and
    ''' modClaveLoc, not through a return value.
    ''' </summary>
    Private frmConPos As New frmIar_ConsultarTerminalesPos
    Private frmConPlu As New frmIar_ConsultarInsumos
    Private frmConLoc As New frmIar_ConsultarLocs
    Private frmConAlm As New frmIar_ConsultaAlmacen
    Private frmImp As New frmIar_ImpReportes
    Private frmCalculando As New frmIar_Calculando
    ''' <summary>
    ''' Calcular_CostoUnitarioReceta uses this object in three steps: set ClaveBasico, call
    ''' Calcular_CostoBasico, then read CostoBasico.
    ''' </summary>
    Private claCtoBas As New claseCostoBasico
    Private frmMsgRec As New frmIar_MsgRecVer
    Private frmMsgTabRef As New frmIar_MsgTabRef

    ''' <summary>
    ''' These are shared row variables. dr1 holds the current sales or grid row in both
    ''' Cuantifica_Receta and Calcular_CostoDeVenta, dr2 a recipe line, dr3 a grid row being
    ''' converted to purchase units, and dr4 a component of a basic.
    ''' </summary>
    Private dr1, dr2, dr3, dr4 As DataRow
    Private dr5 As DataRow
    Private bolExisteSel As Boolean
    Private intMensaje As Integer
    Private Respuesta As Object
    Private bolError As Boolean
    Private bolExistePos, bolExistePlu, bolExisteAlm, bolExisteIar As Boolean
    Private bolExisteLoc As Boolean
    Private strTemporal, strVecPos, strClave, strCvePlu, strPosX, strPluX, strAlmX, strCveX As String
    Private strLocal, strFilT, strFilC, strFilS As String
    ''' <summary>
    ''' Slots 0 to 10 exist; Msg_Error fills slots 0 to 7.
    ''' </summary>
    Private MsgErr(10) As String
    ''' <summary>
    ''' Loop counters are form fields, so each nested loop uses its own counter: intI outer, then
    ''' intJ, intK and intKB. A helper that reused an outer counter would move that loop.
    ''' </summary>
    Private intI, intJ, intCve As Integer
    ''' <summary>
    ''' The value is fixed when the form is created: the first two characters of the current
    ''' directory (the drive, for example "D:") plus "\TrfIar". Order1.que and the POS-B check are
    ''' both looked up there.
    ''' </summary>
    Private strPathOrder As String = Mid(CurDir(), 1, 2) & "\TrfIar"
    Private strOrder1 As String = "Order1.que"
    Private bolExistePosb As Boolean
    Private strPluToCsv As String = "PLUtoCSV.csv"
    Private proLoc As New Process
    Private strLinea, strNumPlu, strNomPlu, strNcoPlu As String
    Private decPr1Plu, decPr2Plu, decPr3Plu As Decimal
    Private intK, intLinea, intReg, intMax As Integer
    Private strPF, strPathWget, str1, str2, strPathCalc As String
    Private strFue, strDes As String
    Private strDirSie As String = "\Soluciones Norte"
    Private strPathPos As String = "\Pos"
    Private strClaveRec, strClaveBas As String
    Private strFiltro, strFilPos, strFilPlu, strFilAlm, strFilLoc As String
    ''' <summary>
    ''' These are recipe-cost accumulators and rates. Calcular_CostoDeVenta resets them for each
    ''' row, and Calcular_CostoUnitarioReceta adds to them.
    ''' </summary>
    Private decPmi, decPreVta, decPorCto1, decPorCto2, decCtoMap, decCtoMao As Decimal
    Private decCtoEqu, decCtoDir, decmanInt, decUsoHer, decCtoInd, decCtoUni As Decimal
    Private decCtoRec, decPde, decCto, decCtoBas, decFr As Decimal
    Private intRec, intR As Integer
    Private bolExisteRec As Boolean
    Private strClavePos, strTPos, strCve, strNumAlm, strFecVta, strTip As String
    Private datFecVta As Date
    Private intLoc, intHor, intKB As Integer
    ''' <summary>
    ''' Running totals used by the sales import and by the grid totals.
    ''' </summary>
    Private decSubPlu, decTotPlu, decSubVta, decTotVta, decSubImp, decTotImp, decDif, decPor As Decimal
    Private decCan, decVta, decTotCto, decTotDif, decTotPor, decCanRec, decCanBas, decPorDsp As Decimal
    ''' <summary>
    ''' decCanA is the quantity already stored in OpeCua for the current key. decFar is the yield
    ''' factor of a basic, and decFco the purchase-unit conversion factor of a grid row.
    ''' </summary>
    Private decCanIns, decUnitIns, decFar, decCanA, decFco As Decimal
    Private strClaveIns, strCveInsC, strCvePos, strClaveLoc, strClaveAlm As String
    Private bolExisteIns As Boolean
    Private claRegSeg As New claseRegistraSeguridad

#Region " Load "

    ''' <summary>
    ''' On opening, the form checks for the sales database file, loads a first grid, clears the
    ''' filters, loads the sales to be quantified and reads the sales date. No filter is applied
    ''' until the user types one.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        claExhibeLogo.clase_ExhibeLogo()
        PicLogo.Image = claExhibeLogo.clase_imgLogo

        modClavePos = ""
        strPos = ""
        Msg_Error()
        ' When mMet is 0, the POS-B file must exist in strPathOrder, unless character 137 of
        ' modVecCom is "1", which skips the check. When mMet is 1, the file is taken as present.
        Select Case mMet
            Case 0
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If Dir(strPathOrder & "\POS-B") = "" Then
                        MessageBox.Show("No existe la Base de Datos de ventas POS-B." & Chr(13) & Chr(13) & "Este sistema tiene interfase con Ventas." & Chr(13) & "Instale la Base de Datos POS-B, en la carpeta \POS.", "Base de datos de ventas, no instalada", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bolExistePosb = False
                    Else
                        bolExistePosb = True
                    End If
                Else
                    bolExistePosb = True
                End If
            Case 1
                bolExistePosb = True
        End Select
        If modStaRep = 1 Then
            ' Button 4 starts the quantification, so it is disabled when modStaRep is 1.
            tbaPrincipal.Buttons(4).Enabled = False
        End If
        ' The first load asks vwCua only for key '00000000'. The full view is loaded by the
        ' refresh and quantify buttons.
        strCdx = "SELECT * FROM vwCua WHERE aCve = " & PreparaStr("00000000")
        Exhibe_Cdx()
        Inicializar_camposTxt()
        ' Cuantifica_Vta works from davVta, which is filled only here. Sales added after the form
        ' opens are not seen until it is opened again.
        Cargar_Vta()
        Obtener_fecha()
        txtPos.Focus()

    End Sub

#End Region

#Region " Closed "

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    End Sub

#End Region

#Region " Botones del Toolbar "

    Private Sub tbaPrincipal_ButtonClick_1(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbaPrincipal.ButtonClick

        Select Case tbaPrincipal.Buttons.IndexOf(e.Button)

            ' Refresh. Clearing the filter boxes fires their TextChanged refilters before the
            ' reload. After the reload the rows are back in analysis units, so they are converted
            ' again when chkCom is checked.
            Case 2
                Cursor.Current = Cursors.WaitCursor
                Inicializar_camposTxt()
                If chkCua.Checked Then strCdx = "SELECT * FROM vwCuaInsAlm" Else strCdx = "SELECT * FROM vwCua ORDER BY aCve"
                Exhibe_Cdx()
                If chkCom.Checked Then Ajustar_UnidadCompra()
                Exhibe_totales()
                Cursor.Current = Cursors.Default
                txtPos.Focus()
            Case 4
                ' Quantify. This rebuilds OpeCua from the loaded sales, then reloads the grid and
                ' keeps whatever filter the boxes still hold.
                Cuantifica_Vta()
                If chkCua.Checked Then strCdx = "SELECT * FROM vwCuaInsAlm" Else strCdx = "SELECT * FROM vwCua ORDER BY aCve"
                Exhibe_Cdx()
                If chkCom.Checked Then Ajustar_UnidadCompra()
                Procesa_grid()
            Case 6
                Cursor.Current = Cursors.WaitCursor
                ' Report 47. The header text is built from the sales date, the local, the chosen
                ' unit and each filter box that is not empty, and the same text goes into the
                ' security log.
                modRep = 47
                modFecVta = "Venta del día: " & datFecVta.ToShortDateString
                modFiltros = ""
                modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
                If chkCom.Checked = True Then
                    modFiltros = modFiltros & " - En unidad de Compra."
                Else
                    modFiltros = modFiltros & " - En unidad de Análisis."

                End If
                If txtLoc.Text <> "" Then

                    modFiltros = modFiltros & "  Loc " & txtLoc.Text & ","
                End If
                If txtPos.Text <> "" Then
                    modFiltros = modFiltros & "  " & txtPos.Text & " " & lblPos.Text.Trim & ","
                End If
                If txtPlu.Text <> "" Then
                    modFiltros = modFiltros & "  " & txtPlu.Text & " " & lblPlu.Text.Trim & ","
                End If

                If txtAlm.Text <> "" Then
                    modFiltros = modFiltros & "  " & txtAlm.Text & " " & lblAlm.Text.Trim
                End If

                ' The report dialog reads the view through modDataView, so it prints exactly the
                ' filtered, possibly converted rows on screen.
                modDataView = davCdx
                frmImp.ShowDialog()

                'REGISTRA SEGURIDAD
                strTipo = "R"
                strActividad = "Reporte: Cuantifiación de insumos. " & modFiltros
                Registra_seguridad()

                Cursor.Current = Cursors.Default
                txtPos.Focus()
        End Select

    End Sub

#End Region

#Region " Codigo de localizaicon "

    Private Sub txtLoc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLoc.TextChanged

        ' A lookup runs only when the text reaches MaxLength. A shorter text, including each
        ' keystroke before that, just refilters and moves focus to txtPos.
        If Len(txtLoc.Text) = txtLoc.MaxLength Then
            Leer_Loc()
            If bolExisteLoc = True Then

                Procesa_grid()
                ErrorProv.SetError(txtLoc, "")
                txtPos.Focus()
            Else
                ErrorProv.SetError(txtLoc, "No existe la localización")
                txtLoc.Focus()
            End If
        Else
            Procesa_grid()
            txtPos.Focus()
        End If

    End Sub

    Private Sub txtLoc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLoc.KeyDown

        ' Enter or Down moves on to the terminal box.
        If (e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down) Then
            txtPos.Focus()
        End If

    End Sub

    Private Sub txtLoc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLoc.KeyPress

        ' Enter, Tab and Esc are swallowed so they add no character. Otherwise only digits and
        ' control keys such as Backspace get through; Char.IsNumber also accepts other Unicode
        ' numeric characters.
        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Or e.KeyChar = Chr(27) Then
            e.Handled = True
        Else
            If Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) = True Then

            Else
                e.Handled = True
            End If
        End If

    End Sub

    Private Sub txtLoc_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLoc.KeyUp
    End Sub

#End Region

#Region " Codigo de terminal pos "

    Private Sub txtPos_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPos.TextChanged

        ' At full length the terminal key is looked up in OpePos and the grid is filtered only if
        ' it exists. Clearing the box refilters without the terminal condition.
        If Len(txtPos.Text) = txtPos.MaxLength Then
            Leer_Pos()
            If bolExistePos = True Then

                Procesa_grid()
                ErrorProv.SetError(txtPos, "")
                txtPlu.Focus()
            Else
                ErrorProv.SetError(txtPos, "No existe terminal pos")
                txtPos.Focus()
            End If
        ElseIf txtPos.Text = "" Then
            Procesa_grid()
        End If

    End Sub

    Private Sub txtPos_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPos.KeyDown

        If (e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down) Then
            If Len(txtPos.Text) <> 0 Then
                ' Pads the key with zeros to two digits, so "3" becomes "03". Setting Text fires
                ' TextChanged, which does the lookup once the text reaches MaxLength.
                txtPos.Text = StrDup((2 - Len(txtPos.Text)), "0") & txtPos.Text
            Else
                txtPos.Focus()
            End If
        End If

    End Sub

    Private Sub txtPos_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPos.KeyPress

        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Or e.KeyChar = Chr(27) Then
            e.Handled = True
        Else
            'Si no es numero o tecla de control
            If Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) = True Then
                'Tecla valida
            Else
                e.Handled = True
            End If
        End If

    End Sub

    Private Sub txtPos_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPos.KeyUp

        ' Up or Esc goes back to the previous box. The other boxes use the same key handling in
        ' their own order.
        If (e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape) Then
            txtLoc.Focus()
        End If

    End Sub

#End Region

#Region " Plu "

    Private Sub txtPlu_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPlu.TextChanged
        ' Each keystroke refilters, because the ingredient filter is a prefix match (aIns LIKE
        ' 'text*'). Partial keys narrow the grid without a lookup.
        Procesa_grid()
    End Sub

    Private Sub txtPlu_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyDown

        If (e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down) Then

            ' Enter or Down checks the key against OpeIns and shows its name in lblPlu. The grid
            ' filter itself does not depend on the lookup result.
            Leer_Ins()
            If bolExisteIns = True Then

                Procesa_grid()
                ErrorProv.SetError(txtPlu, "")
                If Len(txtPos.Text) = txtPos.MaxLength Then
                    txtPlu.Focus()
                Else
                    txtPlu.Focus()
                End If
            Else
                ErrorProv.SetError(txtPlu, "No existe el insumo")
                txtPlu.Focus()
            End If
            ' A full-length ingredient key moves focus on to the warehouse box.
            If Len(txtPlu.Text) = txtPlu.MaxLength Then
                txtAlm.Focus()
            End If
        End If

    End Sub

    Private Sub txtPlu_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPlu.KeyPress

        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Or e.KeyChar = Chr(27) Then
            e.Handled = True
        Else
            'Si no es numero o tecla de control
            If Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) = True Then
                'Tecla valida
            Else
                e.Handled = True
            End If
        End If

    End Sub

    Private Sub txtPlu_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyUp

        If (e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape) Then
            txtPos.Focus()
        End If

    End Sub

#End Region

#Region " Alamacén "

    Private Sub txtAlm_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAlm.TextChanged

        ' At full length the warehouse key is looked up in OpeAlm. Clearing the box refilters
        ' without the warehouse condition.
        If Len(txtAlm.Text) = txtAlm.MaxLength Then
            Leer_Alm()
            If bolExisteAlm = True Then

                Procesa_grid()
                ErrorProv.SetError(txtAlm, "")
                txtAlm.Focus()
            Else
                ErrorProv.SetError(txtAlm, "No existe el almacen")
                txtAlm.Focus()

            End If
        ElseIf txtAlm.Text = "" Then
            Procesa_grid()
        End If

    End Sub

    Private Sub txtAlm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyDown

        If (e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down) Then

            If Len(txtAlm.Text) <> 0 Then
                ' Pads the key with zeros to three digits, so "7" becomes "007". The TextChanged
                ' lookup then runs once the text reaches MaxLength.
                txtAlm.Text = StrDup((3 - Len(txtAlm.Text)), "0") & txtAlm.Text
            Else
                txtAlm.Focus()
            End If
        End If

    End Sub

    Private Sub txtAlm_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlm.KeyPress

        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Or e.KeyChar = Chr(27) Then
            e.Handled = True
        Else
            'Si no es numero o tecla de control
            If Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) = True Then
                'Tecla valida
            Else
                e.Handled = True
            End If
        End If

    End Sub

    Private Sub txtAlm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyUp

        If (e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape) Then
            txtPlu.Focus()
        End If

    End Sub

#End Region

#Region " Consulta filtros "

    Private Sub mnuConPos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConPos.Click

        ' The search dialog leaves modClavePos empty when nothing is chosen. Otherwise, setting
        ' txtPos.Text fires the lookup and refilter.
        frmConPos.ShowDialog()
        If modClavePos = "" Then
            txtPos.Focus()
        Else
            txtPos.Text = modClavePos
            txtPlu.Focus()
        End If

    End Sub

    Private Sub mnuPlu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPlu.Click

        ' modTip is set to 1 before the ingredient search dialog opens. A chosen key is put in the
        ' box and checked against OpeIns at once.
        modTip = 1
        frmConPlu.ShowDialog()
        If modClaveIns = "" Then
            txtPlu.Focus()
        Else
            txtPlu.Text = modClaveIns
            Leer_Ins()
            If bolExisteIns = True Then

                ErrorProv.SetError(txtPlu, "")
                txtPos.Focus()
            Else
                ErrorProv.SetError(txtPlu, "No existe el insumo")
                txtPlu.Focus()
            End If
        End If

        If Len(txtPlu.Text) = txtPlu.MaxLength Then
            txtAlm.Focus()
        End If

    End Sub

    Private Sub mnuAlm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAlm.Click

        ' Setting txtAlm.Text from the chosen key fires the warehouse lookup and refilter.
        frmConAlm.ShowDialog()
        If modClaveAlm = "" Then
            txtAlm.Focus()
        Else
            txtAlm.Text = modClaveAlm
            txtLoc.Focus()
        End If

    End Sub

    Private Sub mnuConLoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuConLoc.Click

        ' Setting txtLoc.Text from the chosen key fires the location lookup and refilter.
        frmConLoc.ShowDialog()
        If modClaveLoc = "" Then
            txtLoc.Focus()
        Else
            txtLoc.Text = modClaveLoc
            txtPos.Focus()
        End If

    End Sub

#End Region

#Region " Busqueda de Registros "

    Private Sub radT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Procesa_grid()
    End Sub

    Private Sub radC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Procesa_grid()
    End Sub

    Private Sub radS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Procesa_grid()
    End Sub

    ''' <summary>
    ''' Reapplies the filter and refreshes the totals.
    ''' </summary>
    Private Sub Procesa_grid()
        ' Runs after every filter change: rebuild the RowFilter, rebind the grid, select its first
        ' row and recount the totals. Exhibe_totales moves the grid's current row, so it must come
        ' after the selection.
        Ejecuta_Proceso()
        grdCdx.DataSource = davCdx
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(0)
        End If
        Exhibe_totales()

    End Sub

    ''' <summary>
    ''' Builds a DataView RowFilter from each filter box that is not empty, joined with AND. For
    ''' example, txtPos "03" and txtPlu "12" give "(aPos = '03') AND (aIns LIKE '12*')". When all
    ''' boxes are empty the filter is empty and every loaded row shows.
    ''' </summary>
    Private Sub Ejecuta_Proceso()
        'POS
        strFilPos = "(aPos = " & PreparaStr(txtPos.Text) & ")"
        ' The ingredient and warehouse conditions are prefix matches, using the DataView LIKE
        ' wildcard "*". The terminal and location conditions are exact matches.
        strFilPlu = "(aIns LIKE " & PreparaStr(txtPlu.Text & "*") & ")"
        strFilAlm = "(aAlm LIKE " & PreparaStr(txtAlm.Text & "*") & ")"
        strFilLoc = "(aLoc = " & PreparaStr(txtLoc.Text) & ")"

        strFilC = "(aSta = " & PreparaStr(1) & ")"
        strFilS = "(aSta <> " & PreparaStr(1) & ")"
        strFiltro = ""

        'POS
        If txtPos.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilPos
            Else
                strFiltro = strFiltro & " AND " & strFilPos
            End If
        End If


        'INSUMO
        If txtPlu.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilPlu
            Else
                strFiltro = strFiltro & " AND " & strFilPlu
            End If
        End If

        'ALM
        If txtAlm.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilAlm
            Else
                strFiltro = strFiltro & " AND " & strFilAlm
            End If
        End If

        'Loc
        If txtLoc.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilLoc
            Else
                strFiltro = strFiltro & " AND " & strFilLoc
            End If
        End If

        davCdx.RowFilter = strFiltro
    End Sub

    ''' <summary>
    ''' Sums aImp over the rows visible through the filter by moving the grid's current row to each
    ''' index in turn. It leaves the grid positioned on the last visible row.
    ''' </summary>
    Private Sub Calcular_decTotImp()
        intReg = davCdx.Count.ToString
        decSubImp = 0.0
        decTotImp = 0.0
        decTotCto = 0.0

        If davCdx.Count > 0 Then
            For intI = 1 To intReg
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = davCdx.Item(grdCdx.CurrentRowIndex).Item("aImp")
                decTotImp = decTotImp + decSubImp
            Next
        End If

        'dif
        decTotDif = decTotImp - decTotCto
        'porcentaje
        If decTotImp = 0 Then
            ' decTotCto stays at zero in this method, so the difference equals the total and the
            ' percentage works out to 0 in both branches.
            decTotPor = 0.0
        Else
            decTotPor = (decTotCto / decTotImp) * 100
        End If


    End Sub

    ''' <summary>
    ''' Clearing the boxes fires each TextChanged handler, so the grid is refiltered as a side
    ''' effect. Error marks are cleared for the terminal, ingredient and warehouse boxes.
    ''' </summary>
    Private Sub Inicializar_camposTxt()
        txtPos.Text = ""
        lblPos.Text = ""
        txtPlu.Text = ""
        lblPlu.Text = ""
        txtAlm.Text = ""
        lblAlm.Text = ""

        txtLoc.Text = ""
        lblLoc.Text = ""

        ErrorProv.SetError(txtPos, "")
        ErrorProv.SetError(txtPlu, "")
        ErrorProv.SetError(txtAlm, "")
    End Sub

#End Region

#Region " Doble click en el grid "

    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        ' Highlights the whole current row after a click.
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If

    End Sub

    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        ' A double-click returns the current row's terminal and PLU through modClavePos and
        ' modClavePlu, then closes the form.
        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    Private Sub Asigna_campos()

        ' CurrentRowIndex indexes the filtered view, not the underlying table, so the values come
        ' from the row the user sees.
        modClavePos = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPos").ToString.Trim()
        modClavePlu = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPlu").ToString.Trim()

    End Sub

#End Region

#Region " Leer Localizacion"

    ''' <summary>
    ''' Looks up the typed key in OpeLoc. When a row exists it sets bolExisteLoc and shows column 1,
    ''' trimmed, in lblLoc. A failure to read the name is ignored and still counts as found.
    ''' </summary>
    Private Sub Leer_Loc()
        Try
            bolExisteLoc = False
            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()

            strLoc = "SELECT * FROM OpeLoc WHERE OpeLoc_Cve = " & PreparaStr(txtLoc.Text)
            cmdLoc = New SqlClient.SqlCommand(strLoc, cnnBDOpeLoc)
            dapLoc.SelectCommand = New SqlClient.SqlCommand(strLoc, cnnBDOpeLoc)
            darLoc = cmdLoc.ExecuteReader()
            If darLoc.HasRows Then
                If darLoc.Read Then
                    Try
                        lblLoc.Text = darLoc.GetString(1).Trim()
                    Catch ex As Exception

                    End Try
                    bolExisteLoc = True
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

#End Region

#Region " Leer terminales pos "

    ''' <summary>
    ''' Same lookup pattern against OpePos for the terminal box, setting bolExistePos and lblPos.
    ''' </summary>
    Private Sub Leer_Pos()
        Try
            bolExistePos = False
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            cnnBDOpePos.Open()

            strPos = "SELECT * FROM OpePos WHERE OpePos_Cve = " & PreparaStr(txtPos.Text)
            cmdPos = New SqlClient.SqlCommand(strPos, cnnBDOpePos)
            dapPos.SelectCommand = New SqlClient.SqlCommand(strPos, cnnBDOpePos)
            darPos = cmdPos.ExecuteReader()
            If darPos.HasRows Then
                If darPos.Read Then
                    Try
                        lblPos.Text = darPos.GetString(1).Trim()
                    Catch ex As Exception

                    End Try
                    bolExistePos = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdPos.Dispose()
            dapPos.Dispose()
            If darPos IsNot Nothing Then darPos.Close()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()

        End Try

    End Sub

#End Region

#Region " Leer insumos "

    ''' <summary>
    ''' Lookup against OpePlu by OpePlu_Plu, setting bolExistePlu and lblPlu.
    ''' </summary>
    Private Sub Leer_Plu()
        Try
            bolExistePlu = False
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()

            strPlu = "SELECT * FROM OpePlu WHERE OpePlu_Plu = " & PreparaStr(txtPlu.Text)
            cmdPlu = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader()
            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        lblPlu.Text = darPlu.GetString(1).Trim()
                    Catch ex As Exception

                    End Try
                    bolExistePlu = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Looks up the ingredient box in OpeIns. It shares the Plu connection and command fields with
    ''' Leer_Plu and Leer_PluVta, so these must not overlap.
    ''' </summary>
    Private Sub Leer_Ins()

        Try
            bolExisteIns = False
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()

            strPlu = "SELECT * FROM OpeIns WHERE OpeIns_Cve = " & PreparaStr(txtPlu.Text)
            cmdPlu = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader()
            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        lblPlu.Text = darPlu.GetString(1).Trim()
                    Catch ex As Exception

                    End Try
                    bolExisteIns = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            If darPlu IsNot Nothing Then darPlu.Close()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()

        End Try

    End Sub


#End Region

#Region " Leer almacen "

    ''' <summary>
    ''' Lookup against OpeAlm by OpeAlm_Clave, setting bolExisteAlm and lblAlm.
    ''' </summary>
    Private Sub Leer_Alm()
        Try
            bolExisteAlm = False
            cnnBDOpeAlm.ConnectionString = modstrcnnBDOpe
            cnnBDOpeAlm.Open()

            strAlm = "SELECT * FROM OpeAlm WHERE OpeAlm_Clave = " & PreparaStr(txtAlm.Text)
            cmdAlm = New SqlClient.SqlCommand(strAlm, cnnBDOpeAlm)
            dapAlm.SelectCommand = New SqlClient.SqlCommand(strAlm, cnnBDOpeAlm)
            darAlm = cmdAlm.ExecuteReader()
            If darAlm.HasRows Then
                If darAlm.Read Then
                    Try
                        lblAlm.Text = darAlm.GetString(1).Trim()
                    Catch ex As Exception

                    End Try
                    bolExisteAlm = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdAlm.Dispose()
            dapAlm.Dispose()
            If darAlm IsNot Nothing Then darAlm.Close()
            cnnBDOpeAlm.Close()
            cnnBDOpeAlm.Dispose()

        End Try

    End Sub

#End Region

#Region " Exhibe cuantificacion "

    ''' <summary>
    ''' Runs whatever query strCdx holds and replaces dasCdx, datCdx and davCdx with the new result.
    ''' Ajustar_UnidadCompra and Calcular_CostoDeVenta then work on those rows in memory. A reload
    ''' sets the grid back to the database values and drops any filter, because the new view has no
    ''' RowFilter.
    ''' </summary>
    Private Sub Exhibe_Cdx()

        Try
            ' Clearing first empties the tables behind the previous view. If the query then fails,
            ' the grid shows no rows and the report button is disabled.
            dasCdx.Clear()
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()

            dapCdx.SelectCommand = New SqlClient.SqlCommand(strCdx, cnnBDOpeCdx)
            dasCdx = New DataSet

            dapCdx.Fill(dasCdx, "tabCdx")
            datCdx = dasCdx.Tables("tabCdx")
            If Not dasCdx Is Nothing Then
                davCdx = New DataView
                davCdx = dasCdx.Tables("tabCdx").DefaultView
                grdCdx.DataSource = davCdx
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
        ' The report button is enabled only when the loaded result has at least one row.
        If davCdx.Count > 0 Then
            tbaPrincipal.Buttons(6).Enabled = True
        Else
            tbaPrincipal.Buttons(6).Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Shows the number of visible rows and the summed import to four decimals, so 1234.5 is shown
    ''' as "1,234.5000".
    ''' </summary>
    Private Sub Exhibe_totales()

        Calcular_decTotImp()
        lblTot.Text = davCdx.Count.ToString
        lblImp.Text = Format(decTotImp, "#,##0.0000")

    End Sub

#End Region

#Region " Carga plus "

    ''' <summary>
    ''' Loads whatever query strPlus holds into davPlus. The caller must set strPlus first.
    ''' </summary>
    Private Sub Cargar_plus()
        Try
            dasPlus.Clear()
            cnnBDOpePlus.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlus.Open()

            dapPlus.SelectCommand = New SqlClient.SqlCommand(strPlus, cnnBDOpePlus)
            dasPlus = New DataSet

            dapPlus.Fill(dasPlus, "tabPlus")
            datPlus = dasPlus.Tables("tabPlus")
            If Not dasPlus Is Nothing Then
                davPlus = New DataView
                davPlus = dasPlus.Tables("tabPlus").DefaultView
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPlus.Dispose()
            dasPlus.Dispose()
            cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()

        End Try

    End Sub

#End Region

#Region " Cargar pos "

    ''' <summary>
    ''' Loads every row of vwPos into davPos.
    ''' </summary>
    Private Sub Cargar_Pos()
        Try
            dasPos.Clear()
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            cnnBDOpePos.Open()

            strPos = "SELECT * FROM vwPos "
            dapPos.SelectCommand = New SqlClient.SqlCommand(strPos, cnnBDOpePos)
            dasPos = New DataSet

            dapPos.Fill(dasPos, "tabPos")
            datPos = dasPos.Tables("tabPos")
            If Not dasPos Is Nothing Then
                davPos = New DataView
                davPos = dasPos.Tables("tabPos").DefaultView
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPos.Dispose()
            dasPos.Dispose()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()

        End Try

    End Sub

#End Region

#Region " Actualiza datos "

    ''' <summary>
    ''' Runs strDatos as a non-query on its own connection. bolError records whether it failed, and
    ''' Cuantifica_Vta checks it after the OpeCua delete.
    ''' </summary>
    Private Sub Actualiza_datos()
        Try
            bolError = False
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlClient.SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()

        Catch ex As Exception
            bolError = True
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

#End Region

#Region " Validar Descripcion y Prepara String "

    Private Sub Msg_Error()

        ' Index 0 is the message that ValidaDesc uses.
        MsgErr(0) = "Este campo requiere información"
        MsgErr(1) = "No se permite la comilla"
        MsgErr(2) = "Solo números"
        MsgErr(3) = "Solo letras"
        MsgErr(4) = "Seleccione una fecha"
        MsgErr(5) = "Opción inválida"
        MsgErr(6) = "No existe la clave de ciudad"
        MsgErr(7) = "No existe la tabla de iva"

    End Sub

    ''' <summary>
    ''' Rejects a description that is empty or starts with a space, and marks txtDesc with
    ''' MsgErr(0).
    ''' </summary>
    Private Function ValidaDesc() As Boolean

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
    ''' Turns a value into an SQL literal. Blank or all-space text becomes the unquoted word NULL.
    ''' Otherwise single quotes are doubled, the value is trimmed and it is wrapped in quotes, so "
    ''' O'Ro " becomes 'O''Ro'. Numbers passed in are converted to text first, so 1 becomes '1'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String

        If strValor.Trim = "" Then
            Return "NULL"
        Else
            'CAMBIA LAS COMILLAS SIMPLES POR DOBLES
            strValor = Replace(strValor, "'", "''")
            Return "'" & strValor.Trim & "'"
        End If

    End Function

#End Region

#Region " Exhibe mensajes "

    Private Sub Exhibe_mensaje()

        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Select

    End Sub

#End Region

#Region " Borrar "

    ''' <summary>
    ''' Deletes every row of OpeIar2. Only the text in strDatos is executed; the adapter's
    ''' DeleteCommand is only assigned here, not run.
    ''' </summary>
    Private Sub Borrar_TabRefTot()

        Try
            'Borrar OpeIar2
            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Runs strDatos on cnnBDOpe without opening it, so the caller must already hold that
    ''' connection open, as Calcular_Ventas does.
    ''' </summary>
    Private Sub Actualiza_datos2()
        Try
            cmdDatos = New SqlClient.SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Blank text becomes the unquoted word NULL. Otherwise single quotes are removed rather than
    ''' doubled, and the result is not wrapped in quotes.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String

        If strValor.Trim = "" Then
            Return "NULL"
        Else
            'ELIMINA LAS COMILLAS SIMPLES
            strValor = Replace(strValor, "'", "")
            Return strValor.Trim
        End If

    End Function

    ''' <summary>
    ''' Opens cnnBDOpe, runs strDatos and closes it again. Unlike Actualiza_datos it leaves bolError
    ''' unchanged.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlClient.SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try
    End Sub

#End Region

#Region " Calcular costo de receta "

    ''' <summary>
    ''' Works out a cost, a margin and a cost percentage for grid rows in memory. Both connections
    ''' are opened once here, because Leer_Rec and Calcular_CostoUnitarioReceta use them without
    ''' opening them. The loop count comes from the view, while rows are taken from the table by
    ''' position.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()

        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()

        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()

        For intI = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                ' A recipe key is "5" followed by the row's PLU.
                strClaveRec = "5" & dr1.Item("aPlu")
                decCan = dr1.Item("aCan")
                decVta = dr1.Item("aImp")
                Leer_Rec()
                'DECLARANDO VARIABLES EN CERO
                decCtoMap = 0.0
                decCtoMao = 0.0
                decCtoEqu = 0.0
                decCtoDir = 0.0
                decmanInt = 0.0
                decUsoHer = 0.0
                decCtoInd = 0.0
                decCtoUni = 0.0
                'CALCULANDO EL COSTO UNITARIO
                Calcular_CostoUnitarioReceta()
                ' Example: a unit cost of 12.5 and a quantity of 4 give aCto 50. With aImp 200,
                ' aDif is 150 and aPor is 25. aPor is 0 when aImp is 0, to avoid dividing by zero.
                dr1.Item("aCto") = decCtoUni * decCan
                dr1.Item("aDif") = decVta - (decCtoUni * decCan)
                If dr1.Item("aImp") = 0 Then
                    dr1.Item("aPor") = 0
                Else
                    dr1.Item("aPor") = (dr1.Item("aCto") / dr1.Item("aImp")) * 100

                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            End Try
        Next
        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()
        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()

    End Sub

#End Region

#Region " Leer tablas de venta y cuant para calculo "

    ''' <summary>
    ''' Reads the recipe's decPmi from column 10, decPreVta from 11 and decPorCto1 and decPorCto2
    ''' from 12 and 13, each falling back to 0 when it cannot be read. When no recipe row exists,
    ''' these fields keep the values set for the previous grid row.
    ''' </summary>
    Private Sub Leer_Rec()
        Try
            bolExisteRec = False
            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = " & PreparaStr(strClaveRec)

            cmdRec = New SqlClient.SqlCommand(strRec, cnnBDOpeRec)
            dapRec.SelectCommand = New SqlClient.SqlCommand(strRec, cnnBDOpeRec)

            darRec = cmdRec.ExecuteReader()
            If darRec.HasRows Then
                If darRec.Read Then
                    Try
                        decPmi = darRec.GetDecimal(10)
                    Catch ex As Exception
                        decPmi = 0.0
                    End Try
                    Try
                        decPreVta = darRec.GetDecimal(11)
                    Catch ex As Exception
                        decPreVta = 0.0
                    End Try
                    Try
                        decPorCto1 = darRec.GetDecimal(12)
                    Catch ex As Exception
                        decPorCto1 = 0.0
                    End Try
                    Try
                        decPorCto2 = darRec.GetDecimal(13)
                    Catch ex As Exception
                        decPorCto2 = 0.0
                    End Try

                    bolExisteRec = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            darRec.Close()

        End Try
    End Sub

    ''' <summary>
    ''' Prices each line of the recipe in strClaveRec and sorts it by the first digit of the
    ''' ingredient key. Digits 0, 1 and 4 go to decCtoMap, 2 to decCtoMao and 3 to decCtoEqu; any
    ''' other digit adds nothing. Example: Map 10, Mao 4, Equ 1, decPmi 5, modDecUsoHer 10 and
    ''' modDecInd 20 give 0.2 + 0.4 + 2 on top of 15, so decCtoUni is 17.6.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()
        Try

            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveRec)
            dapCdxPru.SelectCommand = New SqlClient.SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            dasCdxPru = New DataSet

            dapCdxPru.Fill(dasCdxPru, "tabCdxPru")
            datCdxPru = dasCdxPru.Tables("tabCdxPru")
            If Not dasCdxPru Is Nothing Then
                davCdxPru = New DataView
                davCdxPru = dasCdxPru.Tables("tabCdxPru").DefaultView
                decCtoRec = 0.0
                For intJ = 0 To davCdxPru.Count - 1
                    Try
                        dr2 = dasCdxPru.Tables("tabCdxPru").Rows(intJ)
                        Try
                            ' A missing or null waste percentage counts as 0.
                            decPde = dr2.Item("aPde")
                        Catch ex As Exception
                            decPde = 0.0
                        End Try
                        ' A key starting with "4" is a basic. Its cost comes from claseCostoBasico
                        ' divided by the yield factor from OpeBas, rather than from the line's
                        ' aPan.
                        If Mid(dr2.Item("aIns"), 1, 1) = "4" Then
                            strClaveBas = dr2.Item("aIns")
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            decFr = 1
                            'Leer faccor de rendimiento
                            Leer_decFr()
                            ' Example: aVol 2, aPde 10, basic cost 30 and decFr 3 give 2 × 1.1 ×
                            ' 10 = 22. A decFr of 0 raises a division error, which the per-line
                            ' catch reports, and the line adds nothing.
                            decCto = dr2.Item("aVol") * (1 + (decPde / 100)) * (decCtoBas / decFr)
                            Select Case Val(Mid(dr2.Item("aIns"), 1, 1))
                                Case 0, 1, 4
                                    decCtoMap = decCtoMap + decCto
                                Case 2
                                    decCtoMao = decCtoMao + decCto
                                Case 3
                                    decCtoEqu = decCtoEqu + decCto
                            End Select
                        Else
                            Try
                                ' Example: aVol 0.5, aPde 20 and aPan 8 give 0.5 × 1.2 × 8 = 4.8.
                                ' Any error on this line is dropped silently.
                                decCto = dr2.Item("aVol") * (1 + (decPde / 100)) * dr2.Item("aPan")
                                Select Case Val(Mid(dr2.Item("aIns"), 1, 1))
                                    Case 0, 1, 4
                                        decCtoMap = decCtoMap + decCto
                                    Case 2
                                        decCtoMao = decCtoMao + decCto
                                    Case 3
                                        decCtoEqu = decCtoEqu + decCto
                                End Select
                            Catch ex As Exception

                            End Try
                        End If

                    Catch ex As Exception
                        MessageBox.Show(ex.Message.ToString)
                    End Try
                Next
                'CALCULAR COSTO UNITARIO
                'Calcular costo directo
                decCtoDir = decCtoMap + decCtoMao + decCtoEqu

                'Calcular deprec mano de obra
                decmanInt = decCtoMao * (decPmi / 100)

                '' Calcular deprec Equipo
                decUsoHer = decCtoMao * (modDecUsoHer / 100)

                'Calcular gastos indirectos
                decCtoInd = decCtoMap * (modDecInd / 100)

                'Calcular costo unitario
                decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decmanInt + decUsoHer + decCtoInd

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Reads the yield factor into decFr from column 9 of OpeBas, using its own cnnBDOpe
    ''' connection. The caller sets decFr to 1 first, which is kept when no row is found; a read
    ''' error also gives 1.
    ''' </summary>
    Private Sub Leer_decFr()
        'LEE EL Factor de Rendimiento de la tabla de Bas
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = " & PreparaStr(strClaveBas)

            cmdBas = New SqlClient.SqlCommand(strBas, cnnBDOpe)
            dapBas.SelectCommand = New SqlClient.SqlCommand(strBas, cnnBDOpe)

            darBas = cmdBas.ExecuteReader()
            If darBas.HasRows Then
                If darBas.Read Then
                    Try
                        decFr = darBas.GetDecimal(9)
                    Catch ex As Exception
                        decFr = 1
                    End Try
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub

#End Region

#Region "Lee tabla de referencia"

    ''' <summary>
    ''' Finds the warehouse for the current terminal-plus-PLU key in OpeIar, column 3. "001" is used
    ''' when no row exists or the value cannot be read. It runs on cnnBDOpeIar, which
    ''' Calcular_Ventas holds open.
    ''' </summary>
    Private Sub Leer_TabRef()

        Try
            strNumAlm = "001"
            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = " & PreparaStr(strClave)
            cmdIar = New SqlClient.SqlCommand(strIar, cnnBDOpeIar)
            dapIar.SelectCommand = New SqlClient.SqlCommand(strIar, cnnBDOpeIar)
            darIar = cmdIar.ExecuteReader()
            If darIar.HasRows Then
                If darIar.Read Then
                    Try
                        strNumAlm = darIar.GetString(3)
                    Catch ex As Exception
                        strNumAlm = "001"
                    End Try
                    bolExisteIar = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdIar.Dispose()

            dapIar.Dispose()
            darIar.Close()

        End Try

    End Sub

#End Region

#Region "Parametros progressbar"

    ''' <summary>
    ''' The bar runs from 0 to intMax in steps of 1. The caller sets intMax to the number of items
    ''' it will step through.
    ''' </summary>
    Private Sub Parametros_ProgressBar()
        PBar1.Visible = True
        PBar1.Minimum = 0
        PBar1.Maximum = intMax
        PBar1.Value = 0
        PBar1.Step = 1
    End Sub


#End Region

#Region " Calcular ventas "

    ''' <summary>
    ''' Imports Order1.que into OpeVta, one running total of quantity and amount per
    ''' terminal-plus-PLU key. OpeVta is emptied first through Actualiza_datosOpe, which opens and
    ''' closes cnnBDOpe itself. That has to happen before the Try below opens cnnBDOpe, or the
    ''' second Open would fail. The file is read once to count lines for the progress bar, then
    ''' again line by line.
    ''' </summary>
    Private Sub Calcular_Ventas()
        Borrar_Ventas()
        'ABRIR ARCHIVO PARA OBTENER EL NÚMERO DE REGISTROS
        Calcular_registrosOrder1()
        'PARAMETROS PROGRESSBAR
        Parametros_ProgressBar()
        'Abrir archivo Order1 en formato secuencial
        ChDir(strPathOrder)
        ' The three connections stay open for the whole loop, because Leer_TabRef, Leer_PluVta and
        ' Actualiza_datos2 use them without opening them.
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()

            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()

            FileOpen(3, strPathOrder + "\" & strOrder1, OpenMode.Input, , )
            intI = 0
            decTotVta = 0.0
            decTotPlu = 0.0
            Do While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                ' The bar steps once per line read, so it reaches intMax, the line count, at the
                ' end of the file.
                PBar1.PerformStep()
                'SÓLO LOS TICKETS DE VENTAS
                If Mid(strLinea, 9, 1) = "1" Then
                    ' A line is kept only when character 9 is "1", character 30 is not "V" and
                    ' character 31 is not "9". The PLU is then taken from characters 31 to 35.
                    If Mid(strLinea, 30, 1) <> "V" Then
                        If Mid(strLinea, 31, 1) <> "9" Then
                            'obtener datos del plu
                            strNumPlu = Mid(strLinea, 31, 5)
                            Try
                                Try
                                    ' Mid returns an empty string when the line is shorter than
                                    ' the start position, so a short line gives an empty value
                                    ' here rather than an exception.
                                    strLocal = Mid(strLinea, 111, 1)
                                Catch ex As Exception
                                    strLocal = "1"
                                End Try
                                ' The comparison is on strings: a local outside "1" to "9",
                                ' including an empty one, becomes "1".
                                If strLocal < "1" Or strLocal > "9" Then
                                    strLocal = "1"
                                End If
                                Try
                                    strTPos = Mid(strLinea, 17, 2)
                                Catch ex As Exception
                                    strTPos = "1"
                                End Try
                                ' A terminal outside "01" to "09" by string comparison becomes
                                ' "05". For example, "12" and " 3" both become "05".
                                If strTPos < "01" Or strTPos > "09" Then
                                    strTPos = "05"
                                End If
                                ' When character 66 is a decimal point, the quantity is Val of
                                ' characters 61 to 68, so "   2.000" gives 2. Otherwise it is the
                                ' single digit at character 29.
                                If Mid(strLinea, 66, 1) = "." Then
                                    Try
                                        decSubPlu = Val(Mid(strLinea, 61, 8))
                                    Catch ex As Exception
                                        decSubPlu = 0.0
                                    End Try
                                Else
                                    Try
                                        decSubPlu = Val(Mid(strLinea, 29, 1))
                                    Catch ex As Exception
                                        decSubPlu = 0.0
                                    End Try
                                End If
                                ' Val reads the leading number of characters 70 to 77 and stops at
                                ' the first character that is not numeric, giving 0 if there is
                                ' none.
                                decSubVta = Val(Mid(strLinea, 70, 8))
                                ' A line with "m" at character 80 is recorded only when character
                                ' 45 is also "m". Any other line is recorded.
                                If Mid(strLinea, 80, 1) = "m" Then
                                    If Mid(strLinea, 45, 1) = "m" Then
                                        Crear_PluVta()
                                    End If
                                Else
                                    Crear_PluVta()
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                End If
            Loop

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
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

    ''' <summary>
    ''' The key is the two-digit terminal followed by the five-character PLU, for example "03" and
    ''' "00125" give "0300125". The warehouse is looked up first, because an insert stores
    ''' strNumAlm.
    ''' </summary>
    Private Sub Crear_PluVta()

        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        'LEE EL NUMERO DE ALMACEN
        Leer_TabRef()
        ' The totals are reset, then replaced by the stored totals when the key already exists,
        ' and this line is added. Two lines for one key with quantities 2 and 3 leave 5 in OpeVta.
        decTotPlu = 0.0
        decTotVta = 0.0
        Leer_PluVta()
        decTotPlu = decTotPlu + decSubPlu
        decTotVta = decTotVta + decSubVta
        'GRABAR PLU
        Grabar_PluVta()
    End Sub

    ''' <summary>
    ''' Empties OpeVta before an import, so totals are never added on top of an earlier run.
    ''' </summary>
    Private Sub Borrar_Ventas()

        Try
            'Borrar OpeVta
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Counts the lines of Order1.que into intMax and takes the sales date from characters 41 to 46
    ''' of the first line. If the file cannot be read, the count stays at what was reached and the
    ''' error is ignored.
    ''' </summary>
    Private Sub Calcular_registrosOrder1()
        'abre el archivo order1 para obtener la fecha de ventas
        intReg = 0
        strFecVta = ""
        Try
            FileOpen(1, strPathOrder + "\" & strOrder1, OpenMode.Input, , )
            Do While Not EOF(1)
                strLinea = LineInput(1)
                If intReg = 0 Then
                    'fecha de ventas
                    strFecVta = Mid(strLinea, 41, 6)
                End If

                intReg = intReg + 1
            Loop
        Catch
        Finally
            FileClose(1)
        End Try
        intMax = intReg

        Try
            ' The six characters are read as month, day and two-digit year, in that order.
            ' DateSerial maps a two-digit year the usual Visual Basic way. If it throws, today's
            ' date is used.
            datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), (Val(Mid(strFecVta, 1, 2))), Val(Mid(strFecVta, 3, 2)))
        Catch ex As Exception
            datFecVta = Today
        End Try

    End Sub

    ''' <summary>
    ''' Reads only the first line of Order1.que for the sales date shown in the report header. It
    ''' leaves intReg and intMax at zero.
    ''' </summary>
    Private Sub Obtener_fecha()

        'abre el archivo order1 para obtener la fecha de ventas
        intReg = 0
        strFecVta = ""
        Try
            FileOpen(1, strPathOrder + "\" & strOrder1, OpenMode.Input, , )
            Do While Not EOF(1)
                strLinea = LineInput(1)
                If intReg = 0 Then
                    'fecha de ventas
                    strFecVta = Mid(strLinea, 41, 6)
                    Exit Do
                End If

                intReg = intReg + 1
            Loop
        Catch
        Finally
            FileClose(1)
        End Try
        intMax = intReg

        Try
            datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), (Val(Mid(strFecVta, 1, 2))), Val(Mid(strFecVta, 3, 2)))
        Catch ex As Exception
            datFecVta = Today
        End Try
    End Sub

#End Region

#Region "Leer plu de venta"

    ''' <summary>
    ''' Loads the stored quantity (column 5) and amount (column 6) for strCve from OpeVta on the
    ''' shared Plu connection. When the key is absent, the totals stay as Crear_PluVta reset them.
    ''' </summary>
    Private Sub Leer_PluVta()
        Try
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = " & PreparaStr(strCve)
            cmdPlu = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader()
            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        decTotPlu = darPlu.GetDecimal(5)
                    Catch ex As Exception
                        decTotPlu = 0.0
                    End Try
                    Try
                        decTotVta = darPlu.GetDecimal(6)
                    Catch ex As Exception
                        decTotVta = 0.0
                    End Try
                    bolExistePlu = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()

        End Try
    End Sub

    ''' <summary>
    ''' Updates the existing row's quantity and amount, or inserts a new row. The warehouse and
    ''' local are written only on insert, so the first line seen for a key decides them.
    ''' </summary>
    Private Sub Grabar_PluVta()
        Try
            If bolExistePlu = True Then
                strCdc = "UPDATE OpeVta SET OpeVta_Can = " & _
                        PreparaStr(decTotPlu) & " ,OpeVta_Imp = " & _
                        PreparaStr(decTotVta) & _
                        " WHERE OpeVta_Cve = " & _
                        PreparaStr(strCve)
                dapCdc.UpdateCommand = New SqlClient.SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2()
            Else
                ' The values follow OpeVta's column order positionally: key, terminal, PLU, local,
                ' warehouse, quantity, amount, then modNumLoc.
                strCdc = "INSERT INTO OpeVta VALUES (" & _
                PreparaStr(strCve) & "," & _
                PreparaStr(strTPos) & "," & _
                PreparaStr(strNumPlu) & "," & _
                PreparaStr(strLocal) & "," & _
                PreparaStr(strNumAlm) & "," & _
                PreparaStr(decTotPlu) & "," & _
                PreparaStr(decTotVta) & "," & _
                PreparaStr(modNumLoc) & ")"
                dapCdc.InsertCommand = New SqlClient.SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()

        End Try
    End Sub

#End Region

#Region " Cargar ventas a cuantificar "

    Private Sub Cargar_Vta()
        Try
            dasVta.Clear()
            cnnBDOpeVta.ConnectionString = modstrcnnBDOpe
            cnnBDOpeVta.Open()

            strVta = "SELECT * FROM vwVta "
            dapVta.SelectCommand = New SqlClient.SqlCommand(strVta, cnnBDOpeVta)
            dasVta = New DataSet

            dapVta.Fill(dasVta, "tabVta")
            datVta = dasVta.Tables("tabVta")
            If Not dasVta Is Nothing Then
                davVta = New DataView
                davVta = dasVta.Tables("tabVta").DefaultView
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapVta.Dispose()
            dasVta.Dispose()
            cnnBDOpeVta.Close()
            cnnBDOpeVta.Dispose()

        End Try

    End Sub

#End Region

#Region "Cuantificar Ventas"

    ''' <summary>
    ''' Rebuilds OpeCua from every loaded sales row. When davVta is empty, nothing is deleted and
    ''' OpeCua keeps its previous contents.
    ''' </summary>
    Private Sub Cuantifica_Vta()
        intMax = davVta.Count
        Parametros_ProgressBar()

        If davVta.Count > 0 Then
            Borrar_CuantVta()
            ' The loop adds to rows already in OpeCua, so it must not run when the delete failed;
            ' otherwise the new quantities would be added to the previous run's.
            If bolError = True Then PBar1.Visible = False : Exit Sub
            For intI = 0 To davVta.Count - 1
                PBar1.PerformStep()
                ' intR carries the row index into Cuantifica_Receta, which reads its row from the
                ' table by position.
                intR = intI
                Cuantifica_Receta()
            Next
        End If
        PBar1.Visible = False

    End Sub

    ''' <summary>
    ''' Deletes every OpeCua row through Actualiza_datos, which sets bolError for the caller.
    ''' </summary>
    Private Sub Borrar_CuantVta()

        Try
            strCua = "DELETE FROM OpeCua "
            dapCua.InsertCommand = New SqlClient.SqlCommand(strCua, cnnBDOpe)
            strDatos = strCua
            Actualiza_datos()

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCua.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Expands one sale into ingredient quantities. The sale's terminal, location, warehouse and
    ''' quantity are kept in fields that Cuantifica_Basico, Alta_InsumoCuant and
    ''' Modifica_InsumoCuant read. Each ingredient is accumulated under the key terminal plus
    ''' ingredient, so the same ingredient from different PLUs on one terminal adds into one OpeCua
    ''' row.
    ''' </summary>
    Private Sub Cuantifica_Receta()

        Try
            dr1 = dasVta.Tables("tabVta").Rows(intR)
            Try
                strClaveRec = "5" & dr1.Item("aPlu")
                strClavePos = dr1.Item("aPos")
                strClaveLoc = dr1.Item("aLoc")
                strClaveAlm = dr1.Item("aAlm")
                decCanRec = dr1.Item("aCan")

                'Leer la receta
                Carga_Receta()
                ' A PLU with no recipe lines in vwCdx adds nothing.
                If datInsRec.Rows.Count <> 0 Then
                    For intK = 0 To davInsRec.Count - 1
                        dr2 = dasInsRec.Tables("tabInsRec").Rows(intK)
                        Try
                            strClaveIns = dr2.Item("aIns")
                            ' For a basic, its volume and waste percentage are kept in decCanBas
                            ' and decPorDsp. Leer_Bas must run before Cuantifica_Basico, because
                            ' it sets the decFar that Cuantifica_Basico divides by.
                            If Mid(strClaveIns, 1, 1) = "4" Then
                                strClaveBas = strClaveIns
                                decCanBas = dr2.Item("aVol")
                                Try
                                    decPorDsp = dr2.Item("aPde")
                                Catch ex As Exception
                                    decPorDsp = 0.0
                                End Try

                                Leer_Bas()
                                Cuantifica_Basico()
                            Else
                                decCanIns = dr2.Item("aVol")
                                decUnitIns = dr2.Item("aPan")
                                Try
                                    decPorDsp = dr2.Item("aPde")
                                Catch ex As Exception
                                    decPorDsp = 0.0
                                End Try
                                strCveInsC = strClavePos & strClaveIns
                                Leer_InsumoCuant()
                                If bolExisteIns = True Then
                                    ' Example: a sale of 3, aVol 0.2 and waste 10 add 3 × 0.2 ×
                                    ' 1.1 = 0.66; with 1.0 already stored, the row becomes 1.66.
                                    ' The amount is aPan times the whole new quantity, so with
                                    ' aPan 20 it becomes 33.2, not an addition to the old amount.
                                    decCanIns = decCanA + decCanRec * decCanIns * (1 + (decPorDsp / 100))
                                    decUnitIns = decUnitIns * decCanIns
                                    Modifica_InsumoCuant()
                                Else
                                    decCanIns = decCanRec * decCanIns * (1 + (decPorDsp / 100))
                                    decUnitIns = decUnitIns * decCanIns
                                    Alta_InsumoCuant()
                                End If
                            End If
                        Catch ex As Exception
                            MessageBox.Show(ex.Message.ToString)
                        End Try
                    Next
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Expands the basic in strClaveBas into its components for the current sale. The basic's own
    ''' waste percentage in decPorDsp is applied to every component, and the components' own aPde is
    ''' not read. Component keys are not checked for the "4" prefix, so each is recorded as a plain
    ''' ingredient.
    ''' </summary>
    Private Sub Cuantifica_Basico()

        'Leer la receta
        Carga_Basico()
        If datInsBas.Rows.Count <> 0 Then
            For intKB = 0 To davInsBas.Count - 1
                dr4 = dasInsBas.Tables("tabInsBas").Rows(intKB)
                Try
                    strClaveIns = dr4.Item("aIns")
                    decCanIns = dr4.Item("aVol")
                    decUnitIns = dr4.Item("aPan")
                    ' Components are accumulated under terminal plus component key, the same key
                    ' Cuantifica_Receta uses, so a component shared with direct recipe lines adds
                    ' into the same row.
                    strCveInsC = strClavePos & strClaveIns
                    Leer_InsumoCuant()
                    If bolExisteIns = True Then
                        ' A zero yield adds nothing for this line instead of dividing by zero.
                        If decFar = 0 Then
                            decCanIns = decCanA
                        Else
                            ' Example: sale 2, basic volume 0.5, component aVol 4, waste 10 and
                            ' decFar 2 give 2 × 0.5 × 4 × 1.1 ÷ 2 = 2.2, added to the stored
                            ' quantity.
                            decCanIns = decCanA + (decCanRec * decCanBas * decCanIns * (1 + (decPorDsp / 100)) * (1 / decFar))
                        End If
                        decUnitIns = decUnitIns * decCanIns
                        Modifica_InsumoCuant()
                    Else
                        If decFar = 0 Then
                            decCanIns = 0.0
                        Else
                            decCanIns = (decCanRec * decCanBas * decCanIns * (1 + (decPorDsp / 100)) * (1 / decFar))
                        End If
                        decUnitIns = decUnitIns * decCanIns
                        Alta_InsumoCuant()
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message.ToString)
                End Try
            Next
        End If


    End Sub

#End Region

#Region " Cargar receta "

    ''' <summary>
    ''' Loads the recipe lines of strClaveRec from vwCdx into datInsRec and davInsRec. On failure
    ''' the previous recipe's tables are left in place.
    ''' </summary>
    Private Sub Carga_Receta()
        Try
            cnnBDOpeInsRec.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsRec.Open()

            strInsRec = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveRec)
            dapInsRec.SelectCommand = New SqlClient.SqlCommand(strInsRec, cnnBDOpeInsRec)
            dasInsRec = New DataSet

            dapInsRec.Fill(dasInsRec, "tabInsRec")
            datInsRec = dasInsRec.Tables("tabInsRec")
            If Not dasInsRec Is Nothing Then
                davInsRec = New DataView
                davInsRec = dasInsRec.Tables("tabInsRec").DefaultView
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapInsRec.Dispose()
            dasInsRec.Dispose()
            cnnBDOpeInsRec.Close()
            cnnBDOpeInsRec.Dispose()
        End Try
    End Sub

#End Region

#Region " Leer factor de rendimiento de insumo básico "

    ''' <summary>
    ''' Reads the basic's yield factor into decFar from column 9 of OpeBas. It is set to 1 before
    ''' the query, so a missing row or an unreadable value keeps 1; a stored 0 is handled by
    ''' Cuantifica_Basico.
    ''' </summary>
    Private Sub Leer_Bas()
        'LEE EL Factor de Rendimiento de la tabla de Bas
        decFar = 1
        Try
            cnnBDOpeBas.ConnectionString = modstrcnnBDOpe
            cnnBDOpeBas.Open()

            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = " & PreparaStr(strClaveBas)

            cmdBas = New SqlClient.SqlCommand(strBas, cnnBDOpeBas)
            dapBas.SelectCommand = New SqlClient.SqlCommand(strBas, cnnBDOpeBas)

            darBas = cmdBas.ExecuteReader()
            If darBas.HasRows Then
                If darBas.Read Then
                    Try
                        decFar = darBas.GetDecimal(9)
                    Catch ex As Exception
                        decFar = 1
                    End Try
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()
            cnnBDOpeBas.Close()
            cnnBDOpeBas.Dispose()
        End Try

    End Sub

#End Region

#Region " Leer insumos cuantificados "

    ''' <summary>
    ''' Checks whether strCveInsC already has a row in OpeCua and loads its quantity (column 5) into
    ''' decCanA. decCanA is not reset when the key is absent; callers read it only when bolExisteIns
    ''' is true.
    ''' </summary>
    Private Sub Leer_InsumoCuant()

        Try
            bolExisteIns = False
            cnnBDOpeInsC.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsC.Open()

            strInsC = "SELECT * FROM OpeCua  WHERE OpeCua_Cve = " & PreparaStr(strCveInsC)

            cmdInsC = New SqlClient.SqlCommand(strInsC, cnnBDOpeInsC)
            dapInsC.SelectCommand = New SqlClient.SqlCommand(strInsC, cnnBDOpeInsC)

            darInsC = cmdInsC.ExecuteReader()
            If darInsC.HasRows Then
                If darInsC.Read Then
                    Try
                        decCanA = darInsC.GetDecimal(5)
                    Catch ex As Exception
                        decCanA = 0.0
                    End Try
                End If
                ' Found is decided by HasRows. Any error goes to the caller, which reports it and
                ' skips the line.
                bolExisteIns = True
            End If

        Catch ex As Exception
            Throw
        Finally
            cmdInsC.Dispose()
            dapInsC.Dispose()
            If darInsC IsNot Nothing Then darInsC.Close()
            cnnBDOpeInsC.Close()
            cnnBDOpeInsC.Dispose()
        End Try
    End Sub

#End Region

#Region " Modificar insumo cuantificado "

    ''' <summary>
    ''' Overwrites the quantity and amount of the row for strCveInsC with the totals the caller just
    ''' computed.
    ''' </summary>
    Private Sub Modifica_InsumoCuant()
        Try
            strInsC = "UPDATE OpeCua SET OpeCua_Can = " & _
                        PreparaStr(decCanIns) & " ,OpeCua_Imp = " & _
                        PreparaStr(decUnitIns) & _
                        " WHERE OpeCua_Cve = " & _
                        PreparaStr(strCveInsC)
            dapInsC.UpdateCommand = New SqlClient.SqlCommand(strInsC, cnnBDOpe)
            strDatos = strInsC
            Actualiza_datos()

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapInsC.Dispose()
        End Try
    End Sub

#End Region

#Region " Alta insumo cuantificado"

    ''' <summary>
    ''' The values follow OpeCua's column order positionally: key, terminal, ingredient, location,
    ''' warehouse, quantity, amount. The quantity sits in column 5, which Leer_InsumoCuant reads
    ''' back.
    ''' </summary>
    Private Sub Alta_InsumoCuant()
        Try
            strInsC = "INSERT INTO OpeCua VALUES (" & _
                PreparaStr(strCveInsC) & "," & _
                PreparaStr(strClavePos) & "," & _
                PreparaStr(strClaveIns) & "," & _
                PreparaStr(strClaveLoc) & "," & _
                PreparaStr(strClaveAlm) & "," & _
                PreparaStr(decCanIns) & "," & _
                PreparaStr(decUnitIns) & ")"
            dapInsC.InsertCommand = New SqlClient.SqlCommand(strInsC, cnnBDOpe)
            strDatos = strInsC
            Actualiza_datos()

        Catch ex As Exception
            MessageBox.Show("Error al insertar ciudad: " & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapInsC.Dispose()
        End Try
    End Sub

#End Region

#Region " Cargar basico "

    ''' <summary>
    ''' Loads the component lines of the basic strClaveBas from the same vwCdx view used for
    ''' recipes.
    ''' </summary>
    Private Sub Carga_Basico()
        Try
            cnnBDOpeInsBas.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsBas.Open()

            strInsBas = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveBas)
            dapInsBas.SelectCommand = New SqlClient.SqlCommand(strInsBas, cnnBDOpeInsBas)
            dasInsBas = New DataSet

            dapInsBas.Fill(dasInsBas, "tabInsBas")
            datInsBas = dasInsBas.Tables("tabInsBas")
            If Not dasInsBas Is Nothing Then
                davInsBas = New DataView
                davInsBas = dasInsBas.Tables("tabInsBas").DefaultView
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapInsBas.Dispose()
            dasInsBas.Dispose()
            cnnBDOpeInsBas.Close()
            cnnBDOpeInsBas.Dispose()
        End Try
    End Sub

#End Region

#Region " Ajust parar en unidad de compra "

    ''' <summary>
    ''' Converts the loaded grid rows in memory from analysis units to purchase units: aCan is
    ''' divided by aFco and aUni is replaced by aUco. Running it twice divides again, so only a
    ''' reload through Exhibe_Cdx returns the rows to analysis units.
    ''' </summary>
    Private Sub Ajustar_UnidadCompra()
        If datCdx.Rows.Count > 0 Then
            For intK = 0 To datCdx.Rows.Count - 1
                Try
                    dr3 = dasCdx.Tables("tabCdx").Rows(intK)
                    Try
                        strClaveIns = dr3.Item("aIns")
                        Try
                            decFco = dr3.Item("aFco")
                        Catch ex As Exception
                            decFco = 1
                        End Try
                        ' A missing or zero factor counts as 1, so the quantity is left unchanged
                        ' rather than divided by zero.
                        If decFco = 0 Then
                            decFco = 1
                        End If
                        ' Example: aCan 2500 with aFco 1000 becomes 2.5. A row whose columns
                        ' cannot be read is skipped silently.
                        dr3.Item("aCan") = dr3.Item("aCan") / decFco
                        dr3.Item("aUni") = dr3.Item("aUco")
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                    MessageBox.Show(ex.Message.ToString)
                End Try
            Next
        End If
    End Sub

#End Region

#Region " Cambio de chkCom "

    Private Sub chkCom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCom.CheckedChanged
        ' Switching to purchase units converts the rows already loaded. Switching back reloads
        ' from the database and reapplies the filters, because the division cannot be undone in
        ' memory.
        If chkCom.Checked Then
            Me.Text = "INSUMOS CUANTIFICADOS  en  unidad de Compra"
            Ajustar_UnidadCompra()
        Else
            Me.Text = "INSUMOS CUANTIFICADOS  en  unidad de Análisis"
            If chkCua.Checked Then
                strCdx = "SELECT * FROM vwCuaInsAlm"
            Else
                strCdx = "SELECT * FROM vwCua ORDER BY aCve"
            End If
            Exhibe_Cdx()
            Procesa_grid()

        End If
    End Sub


#End Region

#Region " Cambio de chkCua "

    Private Sub chkCua_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCua.CheckedChanged
        ' Switches between vwCuaInsAlm and vwCua ordered by aCve. After a reload the rows are in
        ' analysis units, so they are converted again when chkCom is checked.
        If chkCua.Checked Then
            strCdx = "SELECT * FROM vwCuaInsAlm"
            Exhibe_Cdx()
            If chkCom.Checked Then
                Ajustar_UnidadCompra()
                Exhibe_totales()
            End If
        Else
            strCdx = "SELECT * FROM vwCua ORDER BY aCve"
            Exhibe_Cdx()
            Exhibe_totales()
        End If
    End Sub

#End Region

End Class
End Namespace
