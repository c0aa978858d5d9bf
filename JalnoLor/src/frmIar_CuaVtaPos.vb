' Shows, for one sales day, how much of each input item the point-of-sale terminals consumed, and
' what it cost. The rows come from vwCuaInsPos into grdCdx through davCdx, and the location,
' terminal, item and warehouse boxes narrow them through a RowFilter. The Calcular button rebuilds
' OpeCua: Cargar_Vta loads the sold lines from vwVta, then Cuantifica_Vta empties OpeCua and
' expands each sold line into its vwCdx component rows, keyed by terminal plus item. Components
' whose key starts with "4" are expanded one level further through their own vwCdx rows. The
' routines pass keys, quantities and found flags to each other through shared fields rather than
' parameters, so the order of calls matters. Some readers and writers run on a connection that
' their caller has already opened.
Imports System.Data.SqlClient
Imports System.Diagnostics
Namespace JalnoLor
Public Class frmIar_CuaVtaPos
    Private claExhibeLogo As New claseExhibeLogo

    ''' <summary>
    ''' Each lookup has its own connection, so a routine can open one while its caller holds another
    ''' open, as Calcular_CostoDeVenta does with cnnBDOpeRec and cnnBDOpeCdxPru. Every use sets
    ''' ConnectionString to modstrcnnBDOpe just before Open.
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

    ''' <summary>
    ''' Hold the vwCdx component rows of the sale line being quantified. Carga_Receta fills them and
    ''' Cuantifica_Receta walks them by index.
    ''' </summary>
    Private davInsRec As New DataView
    Private dapInsRec As New SqlDataAdapter
    Private dasInsRec As New DataSet
    Private datInsRec As New DataTable
    Private strInsRec As String
    Private cmdInsRec As New SqlCommand
    Private darInsRec As SqlDataReader

    ''' <summary>
    ''' Hold the vwCdx component rows of a component whose key starts with "4". Carga_Basico fills
    ''' them and Cuantifica_Basico walks them.
    ''' </summary>
    Private davInsBas As New DataView
    Private dapInsBas As New SqlDataAdapter
    Private dasInsBas As New DataSet
    Private datInsBas As New DataTable
    Private strInsBas As String
    Private cmdInsBas As New SqlCommand
    Private darInsBas As SqlDataReader

    ''' <summary>
    ''' Read and write OpeCua, the per-terminal table of quantified items, through Leer_InsumoCuant,
    ''' Modifica_InsumoCuant and Alta_InsumoCuant.
    ''' </summary>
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


    ''' <summary>
    ''' dasVta holds the vwVta sale lines loaded by Cargar_Vta. Cuantifica_Receta reads its rows by
    ''' position intR.
    ''' </summary>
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

    ''' <summary>
    ''' Holds the DELETE that Borrar_CuantVta builds. The statement actually runs through strDatos
    ''' and Actualiza_datos.
    ''' </summary>
    Private dapCua As New SqlDataAdapter
    Private strCua As String

    ''' <summary>
    ''' dapCdc carries the OpeVta UPDATE or INSERT built by Grabar_PluVta. The statement itself runs
    ''' through strDatos.
    ''' </summary>
    Private dapCdc As New SqlDataAdapter
    Private cmdCdc As New SqlCommand
    Private darCdc As SqlDataReader
    Private dasCdc As New DataSet
    Private strCdc As String
    Private davCdc As New DataView
    Private datCdc As New DataTable

    ''' <summary>
    ''' Read OpeRec by the key "5" plus the sold code. Leer_Rec relies on cnnBDOpeRec already being
    ''' open.
    ''' </summary>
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

    ''' <summary>
    ''' Shared by Leer_Plu, Leer_Ins and Leer_PluVta. Each call replaces cmdPlu and darPlu, so these
    ''' calls must not overlap.
    ''' </summary>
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

    ''' <summary>
    ''' Used by Leer_TabRef on cnnBDOpeIar, which Calcular_Ventas opens before its read loop.
    ''' </summary>
    Private dapIar As New SqlDataAdapter
    Private cmdIar As New SqlCommand
    Private darIar As SqlDataReader
    Private dasIar As New DataSet
    Private strIar As String
    Private davIar As New DataView
    Private datIar As New DataTable

    ''' <summary>
    ''' davCdx is the view bound to grdCdx. Its RowFilter carries the box filters, and Exhibe_Cdx
    ''' replaces it whenever the data is reloaded.
    ''' </summary>
    Private dapCdx As New SqlDataAdapter
    Private cmdCdx As New SqlCommand
    Private darCdx As SqlDataReader
    Private dasCdx As New DataSet
    Private strCdx As String
    Private davCdx As New DataView
    Private datCdx As New DataTable

    ''' <summary>
    ''' Fetch the components of one recipe key for the cost calculation, on cnnBDOpeCdxPru, which
    ''' Calcular_CostoDeVenta opens.
    ''' </summary>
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

    ''' <summary>
    ''' The SQL text that the Actualiza_datos routines run. Callers set it just before each call, so
    ''' the last assignment wins.
    ''' </summary>
    Private strDatos As String
    Private cmdDatos As New SqlCommand

    ''' <summary>
    ''' Supplies CostoBasico for components whose key starts with "4" in
    ''' Calcular_CostoUnitarioReceta, after ClaveBasico has been set.
    ''' </summary>
    Private claCtoBas As New claseCostoBasico

    ''' <summary>
    ''' Shared current-row slots. dr1 is the outer sale or grid row, dr2 an inner component row, dr3
    ''' a row being unit-converted and dr4 a row of a "4" component.
    ''' </summary>
    Private dr1 As DataRow
    Private dr2 As DataRow
    Private dr3 As DataRow
    Private dr4 As DataRow
    Private dr5 As DataRow

    Private bolExisteSel As Boolean
    Private intMensaje As Integer
    Private Respuesta As Object
    Private bolError As Boolean
    Private bolExistePos As Boolean
    Private bolExistePlu As Boolean
    Private bolExisteAlm As Boolean
    Private bolExisteIar As Boolean
    Private bolExisteLoc As Boolean
    Private strTemporal As String
    Private strVecPos As String
    Private strClave As String
    Private strCvePlu As String
    Private strPosX As String
    Private strPluX As String
    Private strAlmX As String
    Private strCveX As String
    Private strLocal As String
    Private strFilT As String
    Private strFilC As String
    Private strFilS As String
    ''' <summary>
    ''' Eleven slots, indexes 0 to 10. Msg_Error fills 0 through 7 when the form loads.
    ''' </summary>
    Private MsgErr(10) As String
    Private intI As Integer
    Private intJ As Integer
    Private intCve As Integer
    ''' <summary>
    ''' Takes the first two characters of the current directory, the drive such as "C:", and appends
    ''' "\TrfIar". The result is computed once, when the form object is built, and is where the
    ''' POS-B marker and Order1.que are looked for.
    ''' </summary>
    Private strPathOrder As String = Mid(CurDir(), 1, 2) & "\TrfIar"
    Private strOrder1 As String = "Order1.que"
    Private bolExistePosb As Boolean
    Private strPluToCsv As String = "PLUtoCSV.csv"
    Private proLoc As New Process
    Private strLinea As String
    Private strNumPlu As String
    Private strNomPlu As String
    Private strNcoPlu As String
    Private decPr1Plu As Decimal
    Private decPr2Plu As Decimal
    Private decPr3Plu As Decimal
    Private intK As Integer
    Private intLinea As Integer
    Private intReg As Integer
    Private intMax As Integer
    Private strPF As String
    Private strPathWget As String
    Private str1 As String
    Private str2 As String
    Private strPathCalc As String
    Private strDirSie As String = "\Delta Soft"
    Private strFue As String
    Private strDes As String
    Private strPathPos As String = "\Pos"
    Private strClaveRec As String
    Private strClaveBas As String
    Private strFiltro As String
    Private strFilPos As String
    Private strFilPlu As String
    Private strFilAlm As String
    Private strFilLoc As String
    ''' <summary>
    ''' Percentages read from OpeRec by Leer_Rec, at ordinals 10 to 13. decPmi feeds decmanInt in
    ''' the unit-cost calculation.
    ''' </summary>
    Private decPmi As Decimal
    Private decPreVta As Decimal
    Private decPorCto1 As Decimal
    Private decPorCto2 As Decimal
    ''' <summary>
    ''' Running cost buckets for one recipe. Calcular_CostoUnitarioReceta only adds to the first
    ''' three, so the caller zeroes them first.
    ''' </summary>
    Private decCtoMap As Decimal
    Private decCtoMao As Decimal
    Private decCtoEqu As Decimal
    Private decCtoDir As Decimal
    Private decmanInt As Decimal
    Private decUsoHer As Decimal
    Private decCtoInd As Decimal
    Private decCtoUni As Decimal
    Private decCtoRec As Decimal
    Private decPde As Decimal
    Private decCto As Decimal
    Private decCtoBas As Decimal
    ''' <summary>
    ''' Divisor from OpeBas ordinal 9 that scales CostoBasico in the cost calculation. Callers
    ''' preset it to 1.
    ''' </summary>
    Private decFr As Decimal
    Private intRec As Integer
    Private intR As Integer
    Private bolExisteRec As Boolean
    Private strClavePos As String
    Private strTPos As String
    Private strCve As String
    Private strNumAlm As String
    Private strFecVta As String
    Private strTip As String
    Private datFecVta As Date
    Private strPrm As String
    Private strClavePrm As String = "0001"
    Private intLoc As Integer
    Private intHor As Integer
    Private intKB As Integer
    ''' <summary>
    ''' decSubPlu and decSubVta are the quantity and amount of one Order1.que line. decTotPlu and
    ''' decTotVta accumulate the stored OpeVta totals plus that line.
    ''' </summary>
    Private decSubPlu As Decimal
    Private decTotPlu As Decimal
    Private decSubVta As Decimal
    Private decTotVta As Decimal
    Private decSubImp As Decimal
    Private decTotImp As Decimal
    Private decDif As Decimal
    Private decPor As Decimal
    Private decCan As Decimal
    Private decVta As Decimal
    Private decTotCto As Decimal
    Private decTotDif As Decimal
    Private decTotPor As Decimal
    ''' <summary>
    ''' decCanRec is the sold quantity of the current vwVta line. decCanBas is the volume of a "4"
    ''' component, and decPorDsp is that component's aPde percentage.
    ''' </summary>
    Private decCanRec As Decimal
    Private decCanBas As Decimal
    Private decPorDsp As Decimal
    Private decCanIns As Decimal
    Private decUnitIns As Decimal
    ''' <summary>
    ''' OpeBas ordinal 9 for the current "4" component. Leer_Bas resets it to 1 before each read,
    ''' and it divides the sub-component quantities.
    ''' </summary>
    Private decFar As Decimal
    ''' <summary>
    ''' Quantity already stored in OpeCua for the current key, as read by Leer_InsumoCuant.
    ''' </summary>
    Private decCanA As Decimal
    Private decFco As Decimal
    Private strClaveIns As String
    Private strCveInsC As String
    Private strCvePos As String
    Private strClaveLoc As String
    Private strClaveAlm As String
    Private bolExisteIns As Boolean

    Private claRegSeg As New claseRegistraSeguridad

    ''' <summary>
    ''' The setup steps run in a fixed order: check the installed sales, load and total the grid,
    ''' clear the boxes, read the sales date, then size the form and show the logo.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The lookup dialogs hand their choice back through modClavePos, so it starts blank.
        modClavePos = "" : strPos = ""
        Msg_Error()
        ' With mMet 0, the POS-B marker under strPathOrder is required unless position 137 of
        ' modVecCom is "1". When the marker is missing, the user is warned and bolExistePosb is
        ' False. With mMet 1 the check is skipped.
        Select Case mMet
            Case 0
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If Dir(strPathOrder & "\POS-B") = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." & Chr(13) & Chr(13) & "Instale la Venta.", "Venta, no instalada", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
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

        ' When modStaRep is 1, the Calcular button is hidden, so OpeCua can't be rebuilt from this
        ' form.
        If modStaRep = 1 Then
            CalcularToolStripButton.Visible = False
        End If

        ' Analysis-unit rows sorted by terminal, then item. Exhibe_Cdx runs whatever strCdx holds.
        strCdx = "SELECT * FROM vwCuaInsPos ORDER BY aPos, aIns"
        Exhibe_Cdx()
        Exhibe_totales()
        ' Clearing the boxes fires their TextChanged handlers, which reapply an empty filter.
        Inicializar_camposTxt()

        ' Must run before the captions, which print datFecVta.
        Leer_FechaVta2()
        grdCdx.CaptionText = "INSUMOS CUANTIFICADOS  en  unidad  de  análisis,    DEL  DIA  " & datFecVta.ToShortDateString
        lblFecVta.Text = datFecVta.ToShortDateString

        Dim objLogo As claseLogoSierra

        Dim clase_ResizeForm As New claseResizeForm
        clase_ResizeForm.ResizeForm(Me, mWidht, mHeight)

        ' ResizeGrid works on mGrd, so mGrd must point at grdCdx before it runs.
        mGrd = grdCdx
        clase_ResizeForm.ResizeGrid()

        CenterToScreen()

        objLogo = New claseLogoSierra
        objLogo.clase_ExhibeLogo()
        ' A missing logo image or icon is ignored, and the form opens without it.
        Try
            PicLogo.Image = objLogo.clase_picLogo1c
        Catch exc As Exception
        End Try
        Try
            Me.Icon = objLogo.clase_icon
        Catch exc As Exception
        End Try


        txtPos.Focus()

    End Sub
    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    End Sub

    ''' <summary>
    ''' A full-length key is checked against OpeLoc before filtering. Any other length refilters at
    ''' once. Because aLoc is matched with "=", a partial key shows only rows whose aLoc equals it
    ''' exactly, and a blank box drops the condition.
    ''' </summary>
    Private Sub txtLoc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLoc.TextChanged
        If Len(txtLoc.Text) = txtLoc.MaxLength Then
            Leer_Loc()
            If bolExisteLoc = True Then
                Procesa_grid()
                Me.ErrorProv.SetError(txtLoc, "")
                txtPos.Focus()
            Else
                Me.ErrorProv.SetError(txtLoc, "No existe la localización")
                txtLoc.Focus()
            End If
        Else
            Procesa_grid()
            txtPos.Focus()
        End If
    End Sub

    Private Sub txtLoc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLoc.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            txtPos.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Return, Tab and Escape are swallowed so they add no character; navigation is handled in
    ''' KeyDown and KeyUp. Otherwise only digits and control keys such as Backspace get through.
    ''' </summary>
    Private Sub txtLoc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLoc.KeyPress
        If e.KeyChar = Chr(Keys.Return) Or e.KeyChar = Chr(Keys.Tab) Or e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
        Else
            If Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) Then
            Else
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only a full-length key, which must exist in OpePos, or an empty box refilters. A partial
    ''' entry leaves the previous filter and rows on screen.
    ''' </summary>
    Private Sub txtPos_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPos.TextChanged
        If Len(txtPos.Text) = txtPos.MaxLength Then
            Leer_Pos()
            If bolExistePos = True Then
                Procesa_grid()
                Me.ErrorProv.SetError(txtPos, "")
                txtPlu.Focus()
            Else
                Me.ErrorProv.SetError(txtPos, "No existe terminal pos")
                txtPos.Focus()
            End If
        ElseIf txtPos.Text = "" Then
            Procesa_grid()
        End If
    End Sub
    ''' <summary>
    ''' Left-pads to two digits: "7" becomes "07". With two characters, StrDup gets zero and the
    ''' text stays the same. A changed text fires TextChanged, which runs the full-key check.
    ''' </summary>
    Private Sub txtPos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPos.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            If Len(txtPos.Text) <> 0 Then
                txtPos.Text = StrDup(2 - Len(txtPos.Text), "0") & txtPos.Text
            Else
                txtPos.Focus()
            End If
        End If
    End Sub

    Private Sub txtPos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPos.KeyPress
        If e.KeyChar = Chr(Keys.Return) Or e.KeyChar = Chr(Keys.Tab) Or e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
        Else
            If Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) Then
            Else
                e.Handled = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Up or Escape steps back to the location box. Together with the KeyDown handlers this gives a
    ''' location, terminal, item, warehouse order.
    ''' </summary>
    Private Sub txtPos_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPos.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtLoc.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Refilters on every keystroke. The item filter is a prefix LIKE, so typing "12" keeps items
    ''' such as "123" and "129" and narrows further with each digit.
    ''' </summary>
    Private Sub txtPlu_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPlu.TextChanged
        Procesa_grid()
    End Sub

    ''' <summary>
    ''' Enter or Down checks the typed key against OpeIns, which also fills lblPlu. Focus moves on
    ''' to the warehouse box only when the key has reached MaxLength.
    ''' </summary>
    Private Sub txtPlu_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            Leer_Ins()
            If bolExisteIns = True Then
                Procesa_grid()
                Me.ErrorProv.SetError(txtPlu, "")
                If Len(txtPos.Text) = txtPos.MaxLength Then
                    Me.txtPlu.Focus()
                Else
                    Me.txtPlu.Focus()
                End If
            Else
                Me.ErrorProv.SetError(txtPlu, "No existe el insumo")
                Me.txtPlu.Focus()
            End If
            If Len(txtPlu.Text) = txtPlu.MaxLength Then
                Me.txtAlm.Focus()
            End If
        End If
    End Sub
    Private Sub txtPlu_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPlu.KeyPress
        If e.KeyChar = Chr(Keys.Return) Or e.KeyChar = Chr(Keys.Tab) Or e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
        Else
            If Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) Then
            Else
                e.Handled = True
            End If
        End If
    End Sub
    Private Sub txtPlu_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            Me.txtPos.Focus()
        End If
    End Sub

    ''' <summary>
    ''' A full-length key must exist in OpeAlm before filtering. Clearing the box also refilters.
    ''' The warehouse condition is a prefix LIKE, so a partial key still matches while typing, but
    ''' this handler only refilters on full length or empty.
    ''' </summary>
    Private Sub txtAlm_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlm.TextChanged
        If Len(txtAlm.Text) = txtAlm.MaxLength Then
            Leer_Alm()
            If bolExisteAlm = True Then
                Procesa_grid()
                Me.ErrorProv.SetError(txtAlm, "")
                Me.txtAlm.Focus()
            Else
                Me.ErrorProv.SetError(txtAlm, "No existe el almacen")
                Me.txtAlm.Focus()
            End If
        ElseIf txtAlm.Text = "" Then
            Procesa_grid()
        End If
    End Sub

    ''' <summary>
    ''' Left-pads to three digits: "5" becomes "005", and "42" becomes "042".
    ''' </summary>
    Private Sub txtAlm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            If Len(txtAlm.Text) <> 0 Then
                txtAlm.Text = StrDup(3 - Len(txtAlm.Text), "0") & txtAlm.Text
            Else
                txtAlm.Focus()
            End If
        End If
    End Sub
    Private Sub txtAlm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlm.KeyPress
        If e.KeyChar = Chr(Keys.Return) Or e.KeyChar = Chr(Keys.Tab) Or e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
        Else
            If Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) Then
            Else
                e.Handled = True
            End If
        End If
    End Sub
    Private Sub txtAlm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtPlu.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The dialog returns its pick in modClavePos, and blank means nothing was chosen. Setting
    ''' txtPos.Text fires txtPos_TextChanged, which validates and filters.
    ''' </summary>
    Private Sub mnuConPos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConPos.Click
        Dim frmFrm As New frmIar_ConsultarTerminalesPos
        frmFrm.ShowDialog()
        If modClavePos = "" Then
            txtPos.Focus()
        Else
            txtPos.Text = modClavePos
            txtPlu.Focus()
        End If

    End Sub
    ''' <summary>
    ''' modTip is set to 1 before the dialog opens, and the choice comes back in modClaveIns.
    ''' Setting the text already refilters through TextChanged, and Leer_Ins then fills lblPlu and
    ''' sets the error mark.
    ''' </summary>
    Private Sub mnuPlu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPlu.Click
        modTip = 1
        Dim frmFrm As New frmIar_ConsultaPlus
        frmFrm.ShowDialog()
        If modClaveIns = "" Then
            txtPlu.Focus()
        Else
            txtPlu.Text = modClaveIns
            Leer_Ins()
            If bolExisteIns = True Then
                Me.ErrorProv.SetError(txtPlu, "")
                Me.txtPos.Focus()
            Else
                Me.ErrorProv.SetError(txtPlu, "No existe el insumo")
                Me.txtPlu.Focus()
            End If
        End If
        If Len(txtPlu.Text) = txtPlu.MaxLength Then
            Me.txtAlm.Focus()
        End If
    End Sub
    ''' <summary>
    ''' The chosen warehouse comes back in modClaveAlm. Assigning it fires txtAlm_TextChanged, which
    ''' validates and filters.
    ''' </summary>
    Private Sub mnuAlm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAlm.Click
        Dim frmFrm As New frmIar_ConsultaAlmacen
        frmFrm.ShowDialog()
        If modClaveAlm = "" Then
            Me.txtAlm.Focus()
        Else
            Me.txtAlm.Text = modClaveAlm
            Me.txtLoc.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The chosen location comes back in modClaveLoc. Assigning it triggers txtLoc_TextChanged.
    ''' </summary>
    Private Sub mnuConLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConLoc.Click
        Dim frmFrm As New frmIar_ConsultarLocs
        frmFrm.ShowDialog()
        If modClaveLoc = "" Then
            txtLoc.Focus()
        Else
            txtLoc.Text = modClaveLoc
            txtPos.Focus()
        End If
    End Sub

    Private Sub radT_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Procesa_grid()
    End Sub
    Private Sub radC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Procesa_grid()
    End Sub
    Private Sub radS_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Procesa_grid()
    End Sub

    ''' <summary>
    ''' Applies the filters and rebinds. Totals are refreshed when the grid reports a current row,
    ''' or when no row is left, so they drop to zero.
    ''' </summary>
    Private Sub Procesa_grid()
        Ejecuta_Proceso()
        ' Rebinding makes the grid pick up the new RowFilter before the current-row check below.
        grdCdx.DataSource = davCdx
        If grdCdx.CurrentRowIndex <> -1 Or davCdx.Count = 0 Then Exhibe_totales()
    End Sub

    ''' <summary>
    ''' Joins one condition per non-blank box with AND. For example, txtPos "03", txtPlu "12" and
    ''' the other boxes blank give "(aPos = '03') AND (aIns LIKE '12*')". Terminal and location must
    ''' match exactly, while item and warehouse match as prefixes.
    ''' </summary>
    Private Sub Ejecuta_Proceso()

        ' PreparaStr quotes the value and doubles any apostrophe, so the text is valid inside the
        ' DataView filter expression.
        strFilPos = "(aPos = " & PreparaStr(txtPos.Text) & ")"
        strFilPlu = "(aIns LIKE " & PreparaStr(txtPlu.Text & "*") & ")"
        strFilAlm = "(aAlm LIKE " & PreparaStr(txtAlm.Text & "*") & ")"
        strFilLoc = "(aLoc = " & PreparaStr(txtLoc.Text) & ")"
        strFilC = "(aSta = " & PreparaStr(1) & ")"
        strFilS = "(aSta <> " & PreparaStr(1) & ")"
        strFiltro = ""
        If txtPos.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilPos
            Else
                strFiltro = strFiltro & " AND " & strFilPos
            End If
        End If
        If txtPlu.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilPlu
            Else
                strFiltro = strFiltro & " AND " & strFilPlu
            End If
        End If
        If txtAlm.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilAlm
            Else
                strFiltro = strFiltro & " AND " & strFilAlm
            End If
        End If
        If txtLoc.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilLoc
            Else
                strFiltro = strFiltro & " AND " & strFilLoc
            End If
        End If
        ' An empty string removes the filter, so every loaded row is shown.
        davCdx.RowFilter = strFiltro
    End Sub


    ''' <summary>
    ''' Sums aImp over the rows currently visible by moving the grid's current row to each one in
    ''' turn. The grid is therefore left on the last row. With three visible rows of 10, 2.5 and
    ''' 0.25, decTotImp is 12.75.
    ''' </summary>
    Private Sub Calcular_decTotImp()
        intReg = CType(davCdx.Count.ToString, Integer)
        decSubImp = 0
        decTotImp = 0
        decTotCto = 0


        If davCdx.Count > 0 Then
            For intI = 1 To intReg
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = CType(davCdx(grdCdx.CurrentRowIndex).Item("aImp"), Decimal)
                decTotImp = decTotImp + decSubImp
            Next
        End If
        decTotDif = decTotImp - decTotCto


        ' A zero total leaves the percentage at 0 instead of dividing by zero.
        If decTotImp = 0 Then
            decTotPor = 0
        Else
            decTotPor = (decTotCto / decTotImp) * 100
        End If
    End Sub
    ''' <summary>
    ''' The labels are cleared together with the boxes because the lookups only write a label when a
    ''' key is found, so an old name would otherwise stay.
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
        Me.ErrorProv.SetError(txtPos, "")
        Me.ErrorProv.SetError(txtPlu, "")
        Me.ErrorProv.SetError(txtAlm, "")
    End Sub

    ''' <summary>
    ''' Highlights the whole row under the cursor. With no rows, CurrentRowIndex is -1 and nothing
    ''' is selected.
    ''' </summary>
    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If
    End Sub

    ''' <summary>
    ''' A double-click on a row hands its terminal and sold code back through modClavePos and
    ''' modClavePlu, then closes the form for the caller to read them.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    Private Sub Asigna_campos()
        modClavePos = davCdx(grdCdx.CurrentRowIndex).Item("aPos").ToString.Trim
        modClavePlu = davCdx(grdCdx.CurrentRowIndex).Item("aPlu").ToString.Trim
    End Sub
    ''' <summary>
    ''' A parameterised lookup. ValorParametro sends a blank key as DBNull, and since "= NULL"
    ''' matches no row in SQL, blank reports not found. bolExisteLoc is cleared first, so an
    ''' exception also leaves it False.
    ''' </summary>
    Private Sub Leer_Loc()
        Try
            bolExisteLoc = False
            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()
            strLoc = "SELECT * FROM OpeLoc " & _
            "WHERE OpeLoc_Cve = @Cve"
            cmdLoc = New SqlCommand(strLoc, cnnBDOpeLoc)
            cmdLoc.Parameters.AddWithValue("@Cve", ValorParametro(Me.txtLoc.Text))
            dapLoc.SelectCommand = New SqlCommand(strLoc, cnnBDOpeLoc)
            darLoc = cmdLoc.ExecuteReader
            If darLoc.HasRows Then
                If darLoc.Read Then
                    Try
                        ' Column 1 is shown as the name. If reading it fails, the key still counts
                        ' as found.
                        lblLoc.Text = darLoc.GetString(1).Trim
                    Catch exc As Exception
                    End Try
                    bolExisteLoc = True
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString())
        Finally
            ' The reader, command and connection are released on every path, so the next lookup
            ' can reopen cnnBDOpeLoc.
            cmdLoc.Dispose()
            dapLoc.Dispose()
            If darLoc IsNot Nothing Then darLoc.Close()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as Leer_Loc against OpePos. bolExistePos decides whether the terminal filter is
    ''' applied, and column 1 fills lblPos.
    ''' </summary>
    Private Sub Leer_Pos()
        Try
            bolExistePos = False
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            cnnBDOpePos.Open()
            strPos = "SELECT * FROM OpePos " & _
            "WHERE OpePos_Cve = @Cve"
            cmdPos = New SqlCommand(strPos, cnnBDOpePos)
            cmdPos.Parameters.AddWithValue("@Cve", ValorParametro(Me.txtPos.Text))
            dapPos.SelectCommand = New SqlCommand(strPos, cnnBDOpePos)
            darPos = cmdPos.ExecuteReader
            If darPos.HasRows Then
                If darPos.Read Then
                    Try
                        lblPos.Text = darPos.GetString(1).Trim
                    Catch exc As Exception
                    End Try
                    bolExistePos = True
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString())
        Finally
            cmdPos.Dispose()
            dapPos.Dispose()
            If darPos IsNot Nothing Then darPos.Close()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Looks up OpePlu by txtPlu and sets bolExistePlu. lblPlu gets column 1 when a row is found.
    ''' </summary>
    Private Sub Leer_Plu()
        Try
            bolExistePlu = False
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            strPlu = "SELECT * FROM OpePlu " & _
            "WHERE OpePlu_Plu = @Plu"
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Plu", ValorParametro(Me.txtPlu.Text))
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader
            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        lblPlu.Text = darPlu.GetString(1).Trim
                    Catch exc As Exception
                    End Try
                    bolExistePlu = True
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString())
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Checks the item key against OpeIns and reuses the OpePlu command objects. It sets
    ''' bolExisteIns, the same flag Leer_InsumoCuant sets, so the flag reflects whichever ran last.
    ''' </summary>
    Private Sub Leer_Ins()
        Try
            bolExisteIns = False
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            strPlu = "SELECT * FROM OpeIns " & _
            "WHERE OpeIns_Cve = @Cve"
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Cve", ValorParametro(Me.txtPlu.Text))
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader
            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        lblPlu.Text = darPlu.GetString(1).Trim
                    Catch exc As Exception
                    End Try
                    bolExisteIns = True
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString())
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            If darPlu IsNot Nothing Then darPlu.Close()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Checks the warehouse key against OpeAlm and puts column 1 of the row into lblAlm.
    ''' </summary>
    Private Sub Leer_Alm()
        Try
            bolExisteAlm = False
            cnnBDOpeAlm.ConnectionString = modstrcnnBDOpe
            cnnBDOpeAlm.Open()
            strAlm = "SELECT * FROM OpeAlm " & _
            "WHERE OpeAlm_Clave = @Clave"
            cmdAlm = New SqlCommand(strAlm, cnnBDOpeAlm)
            cmdAlm.Parameters.AddWithValue("@Clave", ValorParametro(Me.txtAlm.Text))
            dapAlm.SelectCommand = New SqlCommand(strAlm, cnnBDOpeAlm)
            darAlm = cmdAlm.ExecuteReader
            If darAlm.HasRows Then
                If darAlm.Read Then
                    Try
                        lblAlm.Text = darAlm.GetString(1).Trim
                    Catch exc As Exception
                    End Try
                    bolExisteAlm = True
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString())
        Finally
            cmdAlm.Dispose()
            dapAlm.Dispose()
            If darAlm IsNot Nothing Then darAlm.Close()
            cnnBDOpeAlm.Close()
            cnnBDOpeAlm.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Runs strCdx into a new DataSet and binds its DefaultView. Because davCdx is replaced, any
    ''' earlier RowFilter is lost, and callers run Procesa_grid afterwards to reapply the boxes. If
    ''' the query fails, davCdx keeps the previous view.
    ''' </summary>
    Private Sub Exhibe_Cdx()
        Try
            dasCdx.Clear()

            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()

            dapCdx.SelectCommand = New SqlCommand(strCdx, cnnBDOpeCdx)
            dasCdx = New DataSet()
            dapCdx.Fill(dasCdx, "tabCdx")

            datCdx = dasCdx.Tables("tabCdx")

            If Not dasCdx Is Nothing Then
                davCdx = New DataView()
                davCdx = dasCdx.Tables("tabCdx").DefaultView
                grdCdx.DataSource = davCdx
            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try
        ' Printing is only offered when at least one row was loaded.
        If davCdx.Count > 0 Then
            ImprimirToolStripButton1.Enabled = True
            Exhibe_Unidad()
        Else
            ImprimirToolStripButton1.Enabled = False
        End If
    End Sub
    Private Sub Exhibe_Unidad()
        If chkCom.Checked = True Then
            lblUnidad.Text = "Unidad de Compra"
        Else
            lblUnidad.Text = "Unidad de Análisis"
        End If
    End Sub

    ''' <summary>
    ''' Shows the visible row count and the summed amount to four decimals. For example, 1234.5 is
    ''' shown as "1,234.5000", with separators following the current culture.
    ''' </summary>
    Private Sub Exhibe_totales()
        Calcular_decTotImp()
        lblTot.Text = davCdx.Count.ToString
        lblImp.Text = Format(decTotImp, "#,##0.0000")
    End Sub

    ''' <summary>
    ''' Runs whatever query strPlus holds into davPlus, on its own connection.
    ''' </summary>
    Private Sub Cargar_plus()
        Try
            dasPlus.Clear()

            cnnBDOpePlus.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlus.Open()

            dapPlus.SelectCommand = New SqlCommand(strPlus, cnnBDOpePlus)
            dasPlus = New DataSet()
            dapPlus.Fill(dasPlus, "tabPlus")

            datPlus = dasPlus.Tables("tabPlus")

            If Not dasPlus Is Nothing Then
                davPlus = New DataView()
                davPlus = dasPlus.Tables("tabPlus").DefaultView
            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPlus.Dispose()
            dasPlus.Dispose()
            cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Loads vwPos into davPos, a separate view that isn't bound to the grid.
    ''' </summary>
    Private Sub Cargar_Pos()
        Try
            dasPos.Clear()

            cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            cnnBDOpePos.Open()

            strPos = "SELECT * FROM vwPos "
            dapPos.SelectCommand = New SqlCommand(strPos, cnnBDOpePos)
            dasPos = New DataSet()
            dapPos.Fill(dasPos, "tabPos")

            datPos = dasPos.Tables("tabPos")

            If Not dasPos Is Nothing Then
                davPos = New DataView()
                davPos = dasPos.Tables("tabPos").DefaultView
            End If


        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPos.Dispose()
            dasPos.Dispose()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Runs strDatos on its own connection and reports the outcome in bolError. Cuantifica_Vta
    ''' checks that flag after Borrar_CuantVta to stop before quantifying into a table that wasn't
    ''' emptied.
    ''' </summary>
    Private Sub Actualiza_datos()
        Try
            bolError = False
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch exc As Exception
            bolError = True
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    Private Sub Msg_Error()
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
    ''' Rejects an empty description or one that starts with a space, beeping and marking txtDesc
    ''' with MsgErr(0).
    ''' </summary>
    Private Function ValidaDesc() As Boolean
        If txtDesc.Text = "" Or Len(txtDesc.Text) = 0 Or Mid(txtDesc.Text, 1, 1) = " " Then
            Beep()
            Me.ErrorProv.SetError(txtDesc, MsgErr(0))
            Return False
        Else
            Me.ErrorProv.SetError(txtDesc, "")
            Return True
        End If
    End Function
    ''' <summary>
    ''' Turns a value into a SQL literal: blank becomes the bare word NULL, and anything else is
    ''' wrapped in quotes after apostrophes are doubled. "O'Neil" becomes 'O''Neil'. Decimals are
    ''' converted to text with the current culture, so 2.5 becomes '2.5', and the server converts it
    ''' back.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            strValor = "'" & strValor.Trim & "'"
            Return strValor
        End If
    End Function
    ''' <summary>
    ''' A blank key becomes DBNull for a parameter; anything else is sent trimmed.
    ''' </summary>
    Private Function ValorParametro(ByVal strValor As String) As Object
        If strValor.Trim = "" Then
            Return DBNull.Value
        Else
            Return strValor.Trim
        End If
    End Function
    ''' <summary>
    ''' With intMensaje 1, the Yes/No answer is kept in Respuesta for the caller. With 2, only a
    ''' notice is shown.
    ''' </summary>
    Private Sub Exhibe_mensaje()

        'Manejo de mensajes'
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select
    End Sub
    ''' <summary>
    ''' Empties OpeIar2. Only strDatos is executed; the DeleteCommand assignment just holds the
    ''' command.
    ''' </summary>
    Private Sub Borrar_TabRefTot()
        Try
            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()

        Catch exc As Exception
            MessageBox.Show(exc.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Does not open cnnBDOpe, so it relies on the caller having opened it, as Calcular_Ventas does
    ''' around Grabar_PluVta.
    ''' </summary>
    Private Sub Actualiza_datos2()
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Drops apostrophes instead of escaping them. Blank input gives the text "NULL".
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            Return Replace(strValor, "'", "").Trim
        End If
    End Function
    ''' <summary>
    ''' Opens cnnBDOpe itself, runs strDatos, and reports any failure through the Err object's
    ''' number and description.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch exc As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' For each grid row, computes the recipe cost and writes aCto, aDif and aPor back into the
    ''' loaded table. The two connections are opened once before the loop because Leer_Rec and
    ''' Calcular_CostoUnitarioReceta use them without opening them.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()

        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()


        For intI = 0 To davCdx.Count - 1
            Try

                dr1 = dasCdx.Tables("tabCdx").Rows(intI)

                ' The recipe key is "5" followed by the sold code, so aPlu "00123" becomes
                ' "500123".
                strClaveRec = CType("5" & dr1.Item("aPlu"), String)
                decCan = CType(dr1.Item("aCan"), Decimal)
                decVta = CType(dr1.Item("aImp"), Decimal)

                Leer_Rec()

                ' The buckets are zeroed here because Calcular_CostoUnitarioReceta only adds to
                ' them.
                decCtoMap = 0 : decCtoMao = 0 : decCtoEqu = 0 : decCtoDir = 0 : decmanInt = 0
                decUsoHer = 0 : decCtoInd = 0 : decCtoUni = 0
                Calcular_CostoUnitarioReceta()


                ' Worked case: a unit cost of 4, aCan 3 and aImp 20 give aCto 12, aDif 8 and aPor
                ' 60.
                dr1.Item("aCto") = decCtoUni * decCan
                dr1.Item("aDif") = decVta - (decCtoUni * decCan)

                If dr1.Item("aImp") = 0 Then
                    dr1.Item("aPor") = 0
                Else
                    dr1.Item("aPor") = (dr1.Item("aCto") / dr1.Item("aImp")) * 100
                End If


            Catch exc As Exception
                MessageBox.Show(exc.Message.ToString)
            End Try
        Next
        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()

        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()

    End Sub
    ''' <summary>
    ''' Reads the OpeRec row for strClaveRec on the already open cnnBDOpeRec. Ordinals 10 to 13 are
    ''' read one by one, and each falls back to 0 if it is null or not a decimal.
    ''' </summary>
    Private Sub Leer_Rec()
        Try
            bolExisteRec = False
            strRec = "SELECT * FROM OpeRec " & _
            "WHERE OpeRec_Cve = " & PreparaStr(strClaveRec)
            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)
            darRec = cmdRec.ExecuteReader
            If darRec.HasRows Then
                If darRec.Read Then
                    Try
                        decPmi = darRec.GetDecimal(10)
                    Catch exc As Exception
                        decPmi = 0
                    End Try
                    Try
                        decPreVta = darRec.GetDecimal(11)
                    Catch exc As Exception
                        decPreVta = 0
                    End Try
                    Try
                        decPorCto1 = darRec.GetDecimal(12)
                    Catch exc As Exception
                        decPorCto1 = 0
                    End Try
                    Try
                        decPorCto2 = darRec.GetDecimal(13)
                    Catch exc As Exception
                        decPorCto2 = 0
                    End Try
                    bolExisteRec = True
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString())
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            darRec.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Prices each component as aVol × (1 + aPde/100) × unit price. The price is aPan, or
    ''' CostoBasico/decFr for keys starting "4". Each cost goes into a bucket by the key's first
    ''' digit: 0, 1 and 4 go to decCtoMap, 2 to decCtoMao and 3 to decCtoEqu. Any other first digit
    ''' adds nothing.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()
        Try
            strCdxPru = "SELECT * FROM vwCdx " & _
            "WHERE aCve = " & PreparaStr(strClaveRec)
            dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            dasCdxPru = New DataSet()
            dapCdxPru.Fill(dasCdxPru, "tabCdxPru")

            datCdxPru = dasCdxPru.Tables("tabCdxPru")

            If Not dasCdxPru Is Nothing Then
                davCdxPru = New DataView()
                davCdxPru = dasCdxPru.Tables("tabCdxPru").DefaultView
                decCtoRec = 0
                For intJ = 0 To davCdxPru.Count - 1
                    Try
                        dr2 = dasCdxPru.Tables("tabCdxPru").Rows(intJ)

                        Try
                            decPde = CType(dr2.Item("aPde"), Decimal)
                        Catch exc As Exception
                            decPde = 0
                        End Try

                        If Mid(CType(dr2.Item("aIns"), String), 1, 1) = "4" Then
                            strClaveBas = CType(dr2.Item("aIns"), String)
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            ' decFr is set to 1 before the read so a missing OpeBas row leaves the
                            ' divisor at 1.
                            decFr = 1 : Leer_decFr()
                            decCto = dr2.Item("aVol") * (1 + (decPde / 100)) * (decCtoBas / decFr)
                            Select Case Val(Mid(CType(dr2.Item("aIns"), String), 1, 1))
                                Case 0, 1, 4
                                    decCtoMap = decCtoMap + decCto
                                Case 2
                                    decCtoMao = decCtoMao + decCto
                                Case 3
                                    decCtoEqu = decCtoEqu + decCto
                            End Select
                        Else
                            Try
                                ' For example, aVol 2, aPde 10 and aPan 5 on a key starting "1"
                                ' add 2 × 1.1 × 5 = 11 to decCtoMap. If this line fails, the
                                ' component contributes nothing and no message is shown.
                                decCto = dr2.Item("aVol") * (1 + (decPde / 100)) * dr2.Item("aPan")
                                Select Case Val(Mid(CType(dr2.Item("aIns"), String), 1, 1))
                                    Case 0, 1, 4
                                        decCtoMap = decCtoMap + decCto
                                    Case 2
                                        decCtoMao = decCtoMao + decCto
                                    Case 3
                                        decCtoEqu = decCtoEqu + decCto
                                End Select
                            Catch exc As Exception
                            End Try
                        End If
                    Catch exc As Exception
                        MessageBox.Show(exc.Message.ToString)
                    End Try
                Next

                ' Surcharges come after the loop. With Map 11, Mao 4, Equ 0, decPmi 5,
                ' modDecUsoHer 10 and modDecInd 20, the surcharges are 0.2, 0.4 and 2.2, giving a
                ' unit cost of 17.8.
                decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                decmanInt = decCtoMao * (decPmi / 100)
                decUsoHer = decCtoMao * (modDecUsoHer / 100)
                decCtoInd = decCtoMap * (modDecInd / 100)
                decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decmanInt + decUsoHer + decCtoInd
            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Unlike Leer_Rec, this opens and disposes cnnBDOpe on every call. It reads OpeBas ordinal 9
    ''' into decFr and keeps the caller's 1 when no row matches.
    ''' </summary>
    Private Sub Leer_decFr()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strBas = "SELECT * FROM OpeBas " & _
            "WHERE OpeBas_Cve = " & PreparaStr(strClaveBas)
            cmdBas = New SqlCommand(strBas, cnnBDOpe)
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpe)
            darBas = cmdBas.ExecuteReader
            If darBas.HasRows Then
                If darBas.Read Then
                    Try
                        decFr = darBas.GetDecimal(9)
                    Catch exc As Exception
                        decFr = 1
                    End Try
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString())
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Finds the warehouse for strClave, terminal plus code, in OpeIar ordinal 3. It gives "001"
    ''' when there is no row or the column can't be read, and runs on cnnBDOpeIar, which
    ''' Calcular_Ventas opens.
    ''' </summary>
    Private Sub Leer_TabRef()
        Try
            strNumAlm = "001"
            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar " & _
            "WHERE OpeIar_Cve = " & PreparaStr(strClave)
            cmdIar = New SqlCommand(strIar, cnnBDOpeIar)
            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpeIar)
            darIar = cmdIar.ExecuteReader
            If darIar.HasRows Then
                If darIar.Read Then
                    Try
                        strNumAlm = darIar.GetString(3)
                    Catch exc As Exception
                        strNumAlm = "001"
                    End Try
                    bolExisteIar = True
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString())
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds OpeVta from Order1.que. OpeVta is emptied first, the line count and sales date are
    ''' read next, and then each qualifying line is added to the OpeVta row keyed by terminal plus
    ''' code. The three connections stay open for the whole loop because the readers and writers
    ''' called in it use them without opening them.
    ''' </summary>
    Private Sub Calcular_Ventas()
        Borrar_Ventas()
        Calcular_registrosOrder1()


        ChDir(strPathOrder)
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()

            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()


            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input)
            intI = 0 : decTotVta = 0 : decTotPlu = 0
            Do While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                ' A line is taken when column 9 is "1", column 30 is not "V" and column 31 is not
                ' "9". The code is the five characters from column 31.
                If Mid(strLinea, 9, 1) = "1" Then
                    If Mid(strLinea, 30, 1) <> "V" AndAlso Mid(strLinea, 31, 1) <> "9" Then
                        strNumPlu = Mid(strLinea, 31, 5)
                        Try
                            Try
                                ' Mid returns "" when the line is shorter than the start column.
                                ' The range check below then replaces that empty text with "1".
                                strLocal = Mid(strLinea, 111, 1)
                            Catch exc As Exception
                                strLocal = "1"
                            End Try
                            If strLocal < "1" Or strLocal > "9" Then
                                strLocal = "1"
                            End If
                            Try
                                strTPos = Mid(strLinea, 17, 2)
                            Catch exc As Exception
                                strTPos = "1"
                            End Try
                            ' This is a text comparison, so anything outside "01" to "09",
                            ' including "" from a short line, becomes "05".
                            If strTPos < "01" Or strTPos > "09" Then
                                strTPos = "05"
                            End If
                            ' When column 66 holds ".", the quantity is Val of the eight
                            ' characters from column 61, so "  12.500" gives 12.5. Otherwise it is
                            ' the single digit in column 29.
                            If Mid(strLinea, 66, 1) = "." Then
                                Try
                                    decSubPlu = Val(Mid(strLinea, 61, 8))
                                Catch exc As Exception
                                    decSubPlu = 0
                                End Try

                            Else
                                Try
                                    decSubPlu = Val(Mid(strLinea, 29, 1))
                                Catch exc As Exception
                                    decSubPlu = 0
                                End Try
                            End If
                            decSubVta = Val(Mid(strLinea, 70, 8))
                            ' A line with "m" in column 80 is recorded only if column 45 is also
                            ' "m". Any other line is always recorded.
                            If Mid(strLinea, 80, 1) = "m" Then
                                If Mid(strLinea, 45, 1) = "m" Then
                                    Crear_PluVta()
                                End If
                            Else
                                Crear_PluVta()
                            End If
                        Catch exc As Exception
                        End Try

                    End If
                End If
            Loop

        Catch exc As Exception
            MessageBox.Show(exc.Message)
        Finally
            FileClose(3)
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()

            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()

            cnnBDOpeIar.Close()
            cnnBDOpeIar.Dispose()
        End Try
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' The key joins terminal and code: "03" and "00123" give "0300123". Stored totals are reloaded
    ''' and this line is added, so stored 2 and 30 plus a line of 1 and 15 are written back as 3 and
    ''' 45.
    ''' </summary>
    Private Sub Crear_PluVta()
        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        Leer_TabRef()
        ' Zeroing first means a key with no OpeVta row starts from this line alone.
        decTotPlu = 0 : decTotVta = 0
        Leer_PluVta()
        decTotPlu = decTotPlu + decSubPlu
        decTotVta = decTotVta + decSubVta
        Grabar_PluVta()
    End Sub
    ''' <summary>
    ''' Empties OpeVta before the reload so that totals are not carried over from a previous import.
    ''' </summary>
    Private Sub Borrar_Ventas()
        Try
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Counts the lines into intReg and intMax and takes six characters at column 41 of the first
    ''' line as the date. Characters 1-2 are the month, 3-4 the day and 5-6 the year. If DateSerial
    ''' throws, today's date is used.
    ''' </summary>
    Private Sub Calcular_registrosOrder1()
        intReg = 0
        strFecVta = ""
        Try
            FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input)
            Do While Not EOF(1)
                strLinea = LineInput(1)
                If intReg = 0 Then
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
            datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), Val(Mid(strFecVta, 1, 2)), Val(Mid(strFecVta, 3, 2)))
        Catch exc As Exception
            datFecVta = Today
        End Try


    End Sub
    ''' <summary>
    ''' Same date reading as Calcular_registrosOrder1, but it stops after the first line, so intReg
    ''' and intMax stay 0.
    ''' </summary>
    Private Sub Obtener_fecha()
        intReg = 0
        strFecVta = ""
        Try
            FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input)
            Do While Not EOF(1)
                strLinea = LineInput(1)
                If intReg = 0 Then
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
            datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), Val(Mid(strFecVta, 1, 2)), Val(Mid(strFecVta, 3, 2)))
        Catch exc As Exception
            datFecVta = Today
        End Try
    End Sub

    ''' <summary>
    ''' Reads the stored quantity and amount for strCve from OpeVta ordinals 5 and 6, on cnnBDOpePlu
    ''' opened by Calcular_Ventas. bolExistePlu then chooses between update and insert.
    ''' </summary>
    Private Sub Leer_PluVta()
        Try
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta " & _
            "WHERE OpeVta_Cve = " & PreparaStr(strCve)
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader
            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        decTotPlu = darPlu.GetDecimal(5)
                    Catch exc As Exception
                        decTotPlu = 0
                    End Try
                    Try
                        decTotVta = darPlu.GetDecimal(6)
                    Catch exc As Exception
                        decTotVta = 0
                    End Try
                    bolExistePlu = True
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString())
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Updates the row when it exists and inserts it otherwise. The INSERT is positional: key,
    ''' terminal, code, local, warehouse, quantity, amount and modNumLoc. This puts quantity and
    ''' amount at ordinals 5 and 6, where Leer_PluVta reads them.
    ''' </summary>
    Private Sub Grabar_PluVta()
        Try
            If bolExistePlu = True Then
                strCdc = "UPDATE OpeVta SET " & _
                    "OpeVta_Can = " & PreparaStr(decTotPlu) & _
                    " ,OpeVta_Imp = " & PreparaStr(decTotVta) & _
                    " WHERE OpeVta_Cve = " & PreparaStr(strCve)

                dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2()
            Else
                strCdc = "INSERT INTO OpeVta VALUES (" & _
                PreparaStr(strCve) & "," & _
                PreparaStr(strTPos) & "," & _
                PreparaStr(strNumPlu) & "," & _
                PreparaStr(strLocal) & "," & _
                PreparaStr(strNumAlm) & "," & _
                PreparaStr(decTotPlu) & "," & _
                PreparaStr(decTotVta) & "," & _
                PreparaStr(modNumLoc) & ")"
                dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2()
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Loads every vwVta sale line into dasVta for Cuantifica_Vta.
    ''' </summary>
    Private Sub Cargar_Vta()
        Try
            dasVta.Clear()

            cnnBDOpeVta.ConnectionString = modstrcnnBDOpe
            cnnBDOpeVta.Open()

            strVta = "SELECT * FROM vwVta "
            dapVta.SelectCommand = New SqlCommand(strVta, cnnBDOpeVta)
            dasVta = New DataSet()
            dapVta.Fill(dasVta, "tabVta")

            datVta = dasVta.Tables("tabVta")

            If Not dasVta Is Nothing Then
                davVta = New DataView()
                davVta = dasVta.Tables("tabVta").DefaultView
            End If


        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapVta.Dispose()
            dasVta.Dispose()
            cnnBDOpeVta.Close()
            cnnBDOpeVta.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Empties OpeCua, then quantifies each sale line in order. If vwVta is empty, OpeCua is left
    ''' as it was. A failed delete stops the run before any line is processed.
    ''' </summary>
    Private Sub Cuantifica_Vta()
        intMax = davVta.Count
        If davVta.Count > 0 Then
            Borrar_CuantVta()
            If bolError = True Then Exit Sub
            For intI = 0 To davVta.Count - 1
                intR = intI
                Cuantifica_Receta()
            Next
        End If
    End Sub
    Private Sub Borrar_CuantVta()
        Try
            strCua = "DELETE FROM OpeCua "
            dapCua.InsertCommand = New SqlCommand(strCua, cnnBDOpe)
            strDatos = strCua
            Actualiza_datos()
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCua.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Expands one sale line into OpeCua. Components starting "4" go through Cuantifica_Basico. The
    ''' others add decCanRec × aVol × (1 + aPde/100) to the row keyed by terminal plus item, so
    ''' terminal "03" and item "10045" give the key "0310045".
    ''' </summary>
    Private Sub Cuantifica_Receta()
        Try
            dr1 = dasVta.Tables("tabVta").Rows(intR)
            Try
                strClaveRec = CType("5" & dr1.Item("aPlu"), String)
                strClavePos = CType(dr1.Item("aPos"), String)
                strClaveLoc = CType(dr1.Item("aLoc"), String)
                strClaveAlm = CType(dr1.Item("aAlm"), String)
                ' Sold quantity of this line. Every component quantity below is scaled by it.
                decCanRec = CType(dr1.Item("aCan"), Decimal)

                Carga_Receta()

                If datInsRec.Rows.Count <> 0 Then
                    For intK = 0 To davInsRec.Count - 1

                        dr2 = dasInsRec.Tables("tabInsRec").Rows(intK)
                        Try
                            strClaveIns = CType(dr2.Item("aIns"), String)

                            If Mid(strClaveIns, 1, 1) = "4" Then ' Componente del plu es un basico

                                strClaveBas = strClaveIns
                                decCanBas = CType(dr2.Item("aVol"), Decimal)
                                Try
                                    decPorDsp = CType(dr2.Item("aPde"), Decimal)
                                Catch exc As Exception
                                    decPorDsp = 0
                                End Try
                                Leer_Bas()
                                Cuantifica_Basico()
                            Else
                                decCanIns = CType(dr2.Item("aVol"), Decimal)
                                decUnitIns = CType(dr2.Item("aPan"), Decimal)
                                Try
                                    decPorDsp = CType(dr2.Item("aPde"), Decimal)
                                Catch exc As Exception
                                    decPorDsp = 0
                                End Try
                                ' The key has no location or warehouse, so lines from different
                                ' locations for the same terminal and item add into one row. That
                                ' row keeps the location and warehouse of the first insert.
                                strCveInsC = strClavePos & strClaveIns
                                Leer_InsumoCuant()

                                If bolExisteIns = True Then
                                    ' Example: sold 3, aVol 0.2 and aPde 10 give 0.66. If OpeCua
                                    ' already held 1.34, the new quantity is 2.0, and with aPan 50
                                    ' the amount becomes 100. The amount is recomputed from the
                                    ' running quantity rather than added.
                                    decCanIns = decCanA + ((decCanRec * decCanIns) * (1 + (decPorDsp / 100)))
                                    decUnitIns = decUnitIns * decCanIns
                                    Modifica_InsumoCuant()
                                Else
                                    decCanIns = (decCanRec * decCanIns) * (1 + (decPorDsp / 100))
                                    decUnitIns = decUnitIns * decCanIns
                                    Alta_InsumoCuant()
                                End If
                            End If

                        Catch exc As Exception
                            MessageBox.Show(exc.Message.ToString)
                        End Try

                    Next
                End If
            Catch exc As Exception
                MessageBox.Show(exc.Message.ToString)
            End Try

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Expands a "4" component one level. Each sub-component gets decCanRec × decCanBas × aVol × (1
    ''' + decPorDsp/100) / decFar. decPorDsp is the outer component's percentage, not the
    ''' sub-component's. Example: sold 2, basic volume 0.5, aVol 4, a percentage of 0 and decFar 2
    ''' give 2.
    ''' </summary>
    Private Sub Cuantifica_Basico()

        Carga_Basico()

        If datInsBas.Rows.Count <> 0 Then
            For intKB = 0 To davInsBas.Count - 1

                dr4 = dasInsBas.Tables("tabInsBas").Rows(intKB)
                Try
                    strClaveIns = CType(dr4.Item("aIns"), String)
                    decCanIns = CType(dr4.Item("aVol"), Decimal)
                    decUnitIns = CType(dr4.Item("aPan"), Decimal)

                    strCveInsC = strClavePos & strClaveIns
                    Leer_InsumoCuant()

                    If bolExisteIns = True Then
                        ' A zero decFar skips the division and keeps the previous quantity.
                        If decFar = 0 Then
                            decCanIns = decCanA
                        Else
                            decCanIns = decCanA + ((decCanRec * decCanBas) * decCanIns) * (1 + (decPorDsp / 100)) * (1 / decFar)
                        End If
                        decUnitIns = decUnitIns * decCanIns
                        Modifica_InsumoCuant()
                    Else
                        ' A new key with decFar 0 is still inserted, with quantity 0 and amount 0.
                        If decFar = 0 Then
                            decCanIns = 0
                        Else
                            decCanIns = ((decCanRec * decCanBas) * decCanIns) * (1 + (decPorDsp / 100)) * (1 / decFar)
                        End If
                        decUnitIns = decUnitIns * decCanIns
                        Alta_InsumoCuant()
                    End If
                Catch exc As Exception
                    MessageBox.Show(exc.Message.ToString)
                End Try

            Next

        End If

    End Sub
    ''' <summary>
    ''' Loads the vwCdx rows whose aCve is strClaveRec into davInsRec. An empty result makes
    ''' Cuantifica_Receta skip the line.
    ''' </summary>
    Private Sub Carga_Receta()
        Try
            cnnBDOpeInsRec.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsRec.Open()

            strInsRec = "SELECT * FROM vwCdx " & _
            "WHERE aCve = " & PreparaStr(strClaveRec)
            dapInsRec.SelectCommand = New SqlCommand(strInsRec, cnnBDOpeInsRec)
            dasInsRec = New DataSet()
            dapInsRec.Fill(dasInsRec, "tabInsRec")

            datInsRec = dasInsRec.Tables("tabInsRec")

            If Not dasInsRec Is Nothing Then
                davInsRec = New DataView()
                davInsRec = dasInsRec.Tables("tabInsRec").DefaultView
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapInsRec.Dispose()
            dasInsRec.Dispose()
            cnnBDOpeInsRec.Close()
            cnnBDOpeInsRec.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' decFar is set to 1 before the query, so a missing OpeBas row or an unreadable column leaves
    ''' a divisor of 1. This routine opens its own connection.
    ''' </summary>
    Private Sub Leer_Bas()
        decFar = 1
        Try
            cnnBDOpeBas.ConnectionString = modstrcnnBDOpe
            cnnBDOpeBas.Open()
            strBas = "SELECT * FROM OpeBas " & _
            "WHERE OpeBas_Cve = " & PreparaStr(strClaveBas)
            cmdBas = New SqlCommand(strBas, cnnBDOpeBas)
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpeBas)
            darBas = cmdBas.ExecuteReader
            If darBas.HasRows Then
                If darBas.Read Then
                    Try
                        decFar = darBas.GetDecimal(9)
                    Catch exc As Exception
                        decFar = 1
                    End Try
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString())
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()
            cnnBDOpeBas.Close()
            cnnBDOpeBas.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' bolExisteIns is set when OpeCua already holds the key, and decCanA gets ordinal 5, the
    ''' quantity value written by Alta_InsumoCuant. Any error goes to the caller, which reports it
    ''' and skips the line.
    ''' decCanA keeps its old value when the key is absent; callers use it only when bolExisteIns is
    ''' True.
    ''' </summary>
    Private Sub Leer_InsumoCuant()
        Try
            bolExisteIns = False
            cnnBDOpeInsC.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsC.Open()
            ' Opens and closes a connection for each lookup, so every component line makes its own
            ' round trip to OpeCua.
            strInsC = "SELECT * FROM OpeCua  " & _
            "WHERE OpeCua_Cve = " & PreparaStr(strCveInsC)
            cmdInsC = New SqlCommand(strInsC, cnnBDOpeInsC)
            dapInsC.SelectCommand = New SqlCommand(strInsC, cnnBDOpeInsC)
            darInsC = cmdInsC.ExecuteReader
            If darInsC.HasRows Then
                If darInsC.Read Then
                    Try
                        decCanA = darInsC.GetDecimal(5)
                    Catch exc As Exception
                        decCanA = 0
                    End Try
                End If
                bolExisteIns = True
            End If
        Catch exc As Exception
            Throw
        Finally
            cmdInsC.Dispose()
            dapInsC.Dispose()
            If darInsC IsNot Nothing Then darInsC.Close()
            cnnBDOpeInsC.Close()
            cnnBDOpeInsC.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Overwrites the quantity and amount of an existing OpeCua row with the values already
    ''' accumulated by the caller. It runs through Actualiza_datos on its own connection.
    ''' </summary>
    Private Sub Modifica_InsumoCuant()
        Try
            strInsC = "UPDATE OpeCua SET " & _
            "OpeCua_Can = " & PreparaStr(decCanIns) & _
                    " ,OpeCua_Imp = " & PreparaStr(decUnitIns) & _
                    " WHERE OpeCua_Cve = " & PreparaStr(strCveInsC)

            dapInsC.UpdateCommand = New SqlCommand(strInsC, cnnBDOpe)
            strDatos = strInsC
            Actualiza_datos()
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapInsC.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Positional insert of key, terminal, item, location, warehouse, quantity and amount. This
    ''' puts the quantity at ordinal 5, which Leer_InsumoCuant reads back.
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
            dapInsC.InsertCommand = New SqlCommand(strInsC, cnnBDOpe)
            strDatos = strInsC
            Actualiza_datos()

        Catch exc As Exception
            MessageBox.Show("Error al insertar ciudad: " & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapInsC.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Loads the vwCdx rows of the "4" component in strClaveBas into davInsBas for
    ''' Cuantifica_Basico.
    ''' </summary>
    Private Sub Carga_Basico()
        Try
            cnnBDOpeInsBas.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsBas.Open()

            strInsBas = "SELECT * FROM vwCdx " & _
            "WHERE aCve = " & PreparaStr(strClaveBas)
            dapInsBas.SelectCommand = New SqlCommand(strInsBas, cnnBDOpeInsBas)
            dasInsBas = New DataSet()
            dapInsBas.Fill(dasInsBas, "tabInsBas")

            datInsBas = dasInsBas.Tables("tabInsBas")

            If Not dasInsBas Is Nothing Then
                davInsBas = New DataView()
                davInsBas = dasInsBas.Tables("tabInsBas").DefaultView
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapInsBas.Dispose()
            dasInsBas.Dispose()
            cnnBDOpeInsBas.Close()
            cnnBDOpeInsBas.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Converts every loaded row, filtered or not, to purchase units. aCan is divided by aFco, with
    ''' null or zero read as 1, and aUni takes aUco. For example, aCan 2500 with aFco 1000 becomes
    ''' 2.5. aImp is unchanged. A row that fails is left as it was, and running this twice would
    ''' divide again.
    ''' </summary>
    Private Sub Ajustar_UnidadCompra()
        If davCdx.Table.Rows.Count > 0 Then
            For intK = 0 To davCdx.Table.Rows.Count - 1
                Try
                    dr3 = davCdx.Table.Rows(intK)
                    Try
                        strClaveIns = CType(dr3.Item("aIns"), String)

                        Try
                            decFco = CType(dr3.Item("aFco"), Decimal)
                        Catch exc As Exception
                            decFco = 1
                        End Try

                        If decFco = 0 Then
                            decFco = 1
                        End If
                        dr3.Item("aCan") = dr3("aCan") / decFco
                        dr3("aUni") = dr3("aUco")

                    Catch exc As Exception
                    End Try
                Catch exc As Exception
                    MessageBox.Show(exc.Message.ToString)
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Checking converts the rows already loaded. Unchecking reloads from vwCuaInsPos to restore
    ''' analysis units instead of reversing the division, then applies the box filters again.
    ''' </summary>
    Private Sub chkCom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCom.CheckedChanged
        If chkCom.Checked = True Then
            grdCdx.CaptionText = "INSUMOS CUANTIFICADOS  en  unidad  de  Compra,    DEL  DIA  " & datFecVta.ToShortDateString
            ' Totals are not refreshed here because only aCan and aUni change, and the totals
            ' count rows and sum aImp.
            Ajustar_UnidadCompra()
        Else
            grdCdx.CaptionText = "INSUMOS CUANTIFICADOS  en  unidad  de  Análisis,    DEL  DIA  " & datFecVta.ToShortDateString
            strCdx = "SELECT * FROM vwCuaInsPos ORDER BY aPos, aIns"
            Exhibe_Cdx()
            Procesa_grid()
        End If
        Exhibe_Unidad()
    End Sub
    ''' <summary>
    ''' Reads ordinal 68 of the OpePrm row with key strClavePrm as the sales date. When the row or
    ''' value is missing, today's date is used.
    ''' </summary>
    Private Sub Leer_FechaVta2()
        Try
            datFecVta = Today.Date
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            strPrm = "SELECT * FROM OpePrm " & _
            "WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)

            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)

            darOpe = cmdOpe.ExecuteReader
            If darOpe.HasRows Then
                If darOpe.Read Then
                    Try
                        datFecVta = darOpe.GetDateTime(68)
                    Catch exc As Exception
                        datFecVta = Today.Date
                    End Try
                End If
            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Clears the filters and reloads from the database, in purchase units again when that box is
    ''' checked.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Clearing the boxes first means the reload below starts with no filter. The clearing also
        ' refilters the old view through the TextChanged handlers.
        Inicializar_camposTxt()
        strCdx = "SELECT * FROM vwCuaInsPos ORDER BY aPos, aIns"
        Exhibe_Cdx()
        If chkCom.Checked = True Then Ajustar_UnidadCompra()
        Exhibe_totales()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        txtPos.Focus()
    End Sub
    ''' <summary>
    ''' Rebuilds OpeCua from vwVta, then reloads the grid from vwCuaInsPos. It converts to purchase
    ''' units if that box is checked, and Procesa_grid reapplies the box filters and refreshes the
    ''' totals.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        Cargar_Vta()
        Cuantifica_Vta()
        strCdx = "SELECT * FROM vwCuaInsPos ORDER BY aPos, aIns"
        Exhibe_Cdx()
        If chkCom.Checked = True Then Ajustar_UnidadCompra()
        Procesa_grid()
    End Sub
    ''' <summary>
    ''' Hands the report its data through module fields: modRep 10, the date line, a filter
    ''' description and davCdx. The view is passed as shown, filtered and possibly converted. After
    ''' the dialog closes, the report is logged through Registra_seguridad with type "R".
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        modRep = 10
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If chkCom.Checked = True Then
            modFiltros = modFiltros & "  - En unidad de Compra."
        Else
            modFiltros = modFiltros & "  - En unidad de Análisis."
        End If
        ' Each non-blank box adds its key and label to modFiltros, so the printed header repeats
        ' the grid's current filter.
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
        modDataView = davCdx

        Dim frmFrm As New frmIar_ImpReportes
        frmFrm.ShowDialog()

        strTipo = "R"
        strActividad = "Reporte: Cuantificación de insumos por terminal pos. " & modFiltros
        Registra_seguridad()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        txtPos.Focus()

    End Sub

End Class
End Namespace
