' Shows one day's PLU sales from vwVtaPluAlto in a grid, narrowed by a PLU prefix and a type
' chosen in a combo, with a footer of totals that also includes non-PLU sales (vwVnc) and
' adjustments (vwAju). On load and on "Nuevo" it reads the rows, fills the cost, percentage and
' loss columns of each row in memory, and totals the visible rows. "Calcular" first rebuilds
' OpeVta from the fixed-width text file Order1.que, then reloads the grid, recalculates each row's
' cost from its recipe, and recomputes everything. Almost all state sits in form fields shared
' between methods: reused connections, the current row view davCdx, and running decimal totals.
' Many methods therefore depend on which connection a caller has already opened and which totals
' it has already zeroed.
Option Strict Off
Option Explicit On
Namespace JalnoLor
Public Class frmIar_ConsultarAltoMov

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent

    End Sub

    Private claExhibeLogo As New claseExhibeLogo
    ''' <summary>
    ''' Several methods use this connection in different ways. Actualiza_datosOpe, Leer_decFr,
    ''' Leer_FechaVta2 and Cargar_CmbTip open and close it themselves, while Actualiza_datos2
    ''' expects it to be open already. A caller must never have it open when it calls one of the
    ''' self-opening methods.
    ''' </summary>
    Private cnnBDOpe As New SqlClient.SqlConnection()
    Private cnnBDOpePos As New SqlClient.SqlConnection
    Private cnnBDOpeLoc As New SqlClient.SqlConnection
    Private cnnBDOpePlu As New SqlClient.SqlConnection
    Private cnnBDOpeVnc As New SqlClient.SqlConnection
    Private cnnBDOpeAju As New SqlClient.SqlConnection
    Private cnnBDOpeRec As New SqlClient.SqlConnection
    Private cnnBDOpeBas As New SqlClient.SqlConnection
    Private cnnBDOpePlus As New SqlClient.SqlConnection
    Private cnnBDOpeAlm As New SqlClient.SqlConnection
    Private cnnBDOpeIar As New SqlClient.SqlConnection
    Private cnnBDOpeCdx As New SqlClient.SqlConnection
    Private cnnBDOpeCdc As New SqlClient.SqlConnection
    Private cnnBDOpeCdxPru As New SqlClient.SqlConnection
    Private dapPos As New SqlClient.SqlDataAdapter
    Private cmdPos As New SqlClient.SqlCommand
    ''' <summary>
    ''' Each source (Pos, Loc, Tip, Vnc, Aju, Cdc, Rec, Bas, Plu, Plus, Alm, Iar, Cdx, CdxPru) has
    ''' its own set of adapter, command, reader, data set, SQL text, view and table, so loading one
    ''' source never disturbs another's results.
    ''' </summary>
    Private darPos As SqlClient.SqlDataReader
    Private dasPos As New DataSet
    Private strPos As String
    ''' <summary>
    ''' davPos, like the other dav fields, is replaced by the table's DefaultView whenever its
    ''' source is reloaded, so any RowFilter set earlier is dropped at that point.
    ''' </summary>
    Private davPos As New DataView
    Private datPos As New DataTable
    Private dapLoc As New SqlClient.SqlDataAdapter
    Private cmdLoc As New SqlClient.SqlCommand
    Private darLoc As SqlClient.SqlDataReader
    Private dasLoc As New DataSet
    Private strLoc As String
    Private davLoc As New DataView
    Private datLoc As New DataTable
    Private dapTip As New SqlClient.SqlDataAdapter
    Private dasTip As New DataSet
    Private cmdTip As New SqlClient.SqlCommand
    Private strTip As String
    Private davTip As New DataView
    Private datTip As New DataTable
    Private dapVnc As New SqlClient.SqlDataAdapter
    Private dasVnc As New DataSet
    Private cmdVnc As New SqlClient.SqlCommand
    Private strVnc As String
    Private davVnc As New DataView
    Private datVnc As New DataTable
    Private darVnc As SqlClient.SqlDataReader
    Private dapAju As New SqlClient.SqlDataAdapter
    Private dasAju As New DataSet
    Private cmdAju As New SqlClient.SqlCommand
    Private strAju As String
    Private davAju As New DataView
    Private datAju As New DataTable
    Private darAju As SqlClient.SqlDataReader
    Private dapCdc As New SqlClient.SqlDataAdapter
    Private cmdCdc As New SqlClient.SqlCommand
    Private darCdc As SqlClient.SqlDataReader
    Private dasCdc As New DataSet
    Private strCdc As String
    Private davCdc As New DataView
    Private datCdc As New DataTable
    Private dapRec As New SqlClient.SqlDataAdapter
    Private dasRec As New DataSet
    Private cmdRec As New SqlClient.SqlCommand
    Private strRec As String
    Private davRec As New DataView
    Private datRec As New DataTable
    Private darRec As SqlClient.SqlDataReader
    Private dapBas As New SqlClient.SqlDataAdapter
    Private dasBas As New DataSet
    Private cmdBas As New SqlClient.SqlCommand
    Private darBas As SqlClient.SqlDataReader
    Private strBas As String
    Private davBas As New DataView
    Private datBas As New DataTable
    Private dapPlu As New SqlClient.SqlDataAdapter
    Private cmdPlu As New SqlClient.SqlCommand
    Private darPlu As SqlClient.SqlDataReader
    Private dasPlu As New DataSet
    Private strPlu As String
    Private davPlu As New DataView
    Private datPlu As New DataTable
    Private dapPlus As New SqlClient.SqlDataAdapter
    Private cmdPlus As New SqlClient.SqlCommand
    Private darPlus As SqlClient.SqlDataReader
    Private dasPlus As New DataSet
    Private strPlus As String
    Private davPlus As New DataView
    Private datPlus As New DataTable
    Private dapAlm As New SqlClient.SqlDataAdapter
    Private cmdAlm As New SqlClient.SqlCommand
    Private darAlm As SqlClient.SqlDataReader
    Private dasAlm As New DataSet
    Private strAlm As String
    Private davAlm As New DataView
    Private datAlm As New DataTable
    Private dapIar As New SqlClient.SqlDataAdapter
    Private cmdIar As New SqlClient.SqlCommand
    Private darIar As SqlClient.SqlDataReader
    Private dasIar As New DataSet
    Private strIar As String
    Private davIar As New DataView
    Private datIar As New DataTable
    Private dapCdx As New SqlClient.SqlDataAdapter
    Private cmdCdx As New SqlClient.SqlCommand
    Private darCdx As SqlClient.SqlDataReader
    Private dasCdx As New DataSet
    Private strCdx As String
    Private davCdx As New DataView
    ''' <summary>
    ''' datCdx and davCdx hold the grid rows; Exhibe_Cdx replaces them, and Ejecuta_Proceso,
    ''' Calcular_Porcentajes and the totals all work on davCdx.
    ''' </summary>
    Private datCdx As New DataTable
    Private dapCdxPru As New SqlClient.SqlDataAdapter
    Private cmdCdxPru As New SqlClient.SqlCommand
    Private darCdxPru As SqlClient.SqlDataReader
    Private dasCdxPru As New DataSet
    Private strCdxPru As String
    Private davCdxPru As New DataView
    Private datCdxPru As New DataTable
    Private dapOpe As New SqlClient.SqlDataAdapter()
    Private dasOpe As New DataSet()
    Private darOpe As SqlClient.SqlDataReader
    Private cmdOpe As New SqlClient.SqlCommand()
    Private davOpe As New DataView()
    Private strOpe As String
    Private strDatos As String
    Private cmdDatos As New SqlClient.SqlCommand
    Private claCtoBas As New claseCostoBasico
    ''' <summary>
    ''' These shared row holders are reused: Carga_CmbTip and Calcular_CostoDeVenta both use dr1, so
    ''' neither may run while the other is part-way through its loop.
    ''' </summary>
    Private dr1, dr2, dr3 As DataRow
    Private bolExisteSel As Boolean
    Private intMensaje As Integer
    Private Respuesta As Object
    Private bolError As Boolean
    Private bolExistePos As Boolean
    ''' <summary>
    ''' Both Leer_Plu and Leer_PluVta set this flag, and it holds whichever lookup ran last.
    ''' Grabar_PluVta depends on it still holding the result of Leer_PluVta.
    ''' </summary>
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
    Private MsgErr(10) As String
    Private intI As Integer
    Private intJ As Integer
    Private intP As Integer
    Private intCve As Integer
    Private strPrm As String
    ''' <summary>
    ''' Key of the OpePrm row that Leer_FechaVta2 reads to get the sales date.
    ''' </summary>
    Private strClavePrm As String = "0001"
    ''' <summary>
    ''' Folder built from the drive of the current directory, so a current directory on C: gives
    ''' "C:\TrfIar". Both the POS-B check and Order1.que are looked for here.
    ''' </summary>
    Private strPathOrder As String = Mid(CurDir, 1, 2) & "\TrfIar"
    Private strOrder1 As String = "Order1.que"
    Private bolExistePosb As Boolean
    Private strPluToCsv As String = "PLUtoCSV.csv"
    Private proLoc As New Process()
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
    Private str1, str2 As String
    Private strPathCalc As String
    Private strDirSie As String = "\Programas Demo"
    Private strFue, strDes As String
    Private strPathPos As String = "\Pos"
    Private strClaveRec, strClaveBas As String
    Private strFiltro, strFilPos, strFilPlu, strFilAlm, strFilLoc, strFilTip As String
    ''' <summary>
    ''' Leer_Rec fills decPmi, decPreVta and the cost percentages. Calcular_CostoUnitarioReceta adds
    ''' into decCtoMap, decCtoMao and decCtoEqu without resetting them, so every caller zeroes these
    ''' before each recipe.
    ''' </summary>
    Private decPmi, decPreVta, decPorCto1, decPorCto2, decCtoMap, decCtoMao, decCtoEqu As Decimal
    Private decCtoDir, decmanInt, decUsoHer, decCtoInd, decCtoUni As Decimal
    Private decCtoRec, decPde, decCto, decCtoBas, decFr As Decimal
    Private intRec As Integer
    Private bolExisteRec As Boolean
    Private strClavePos, strTPos, strCve, strNumAlm, strFecVta, strFechag As String
    Private datFecVta As Date
    Private intLoc, intHor As Integer
    ''' <summary>
    ''' Running totals that belong to the footer or to the import, shared between
    ''' Calcular_decTotImp, Exhibe_totales and Calcular_Ventas.
    ''' </summary>
    Private decSubPlu, decTotPlu, decSubVta, decTotVta, decSubImp, decTotImp, decTotPlus, decPlus As Decimal
    Private decDif, decPor, decCan, decVta, decTotCto, decTotDif, decTotPor, decNet As Decimal
    Private decVnc, decTotIva, decIvaVnc, decIva, decAju, decPorRea, decPorIde, decPveIde, decPerdida, decPer As Decimal
    Private claRegSeg As New claseRegistraSeguridad


    Private Sub frmPru_AltTabRef_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Clearing the returned POS key first means that closing the form without a double click
        ' hands an empty key back to the caller.
        modClavePos = ""
        strPos = ""
        Msg_Error()
        ' Mode 0 only warns, and clears bolExistePosb, when the flag at position 137 of modVecCom
        ' is not "1" and no POS-B file exists in strPathOrder. Mode 1 always marks the sale as
        ' present.
        Select Case mMet
            Case 0
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If Dir(strPathOrder & "\POS-B", vbNormal) = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." & vbCr & vbCr & _
                         "Instale la Venta.", _
                         "Venta, no instalada", MessageBoxButtons.OK, _
                         MessageBoxIcon.Exclamation)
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
        ' With modStaRep equal to 1 the import button is hidden, so this form can only view the
        ' rows already imported.
        If modStaRep = 1 Then
            CalcularToolStripButton.Visible = False
        End If
        ' Runs before the type list is loaded, which is why Inicializar_camposTxt guards its
        ' SelectedIndex assignment with a Try.
        Inicializar_camposTxt()
        ' The date read here is what the caption, the label and strFechag show until an import
        ' replaces it with the date taken from the file.
        Leer_FechaVta2()
        Cargar_CmbTip()
        strFechag = Format(datFecVta.Date, "yyyyMMdd")
        grdCdx.CaptionText = "VENTA  DE  PLUS,    DEL  DIA  " & datFecVta.ToShortDateString
        lblFecVta.Text = datFecVta.ToShortDateString
        ' The first load reads the view unsorted; the Nuevo and Calcular buttons reload it ordered
        ' by aCan.
        strCdx = "SELECT * FROM vwVtaPluAlto "
        Exhibe_Cdx()
        ' Must follow Exhibe_Cdx directly: at that point the view has no RowFilter and no Sort, so
        ' view position and table row position point to the same row.
        Calcular_Porcentajes()
        Exhibe_totales()
        ' Setting the index raises SelectedIndexChanged, which applies the filter and recomputes
        ' the footer through Procesa_grid. Ejecuta_Proceso treats index 5 as no type filter.
        cmbTip.SelectedIndex = 5
        ' 6 para dejarlo en todos
        ' --------------------------------------------------------------------------------
        Dim NewFrm As New claseResizeForm
        NewFrm.ResizeForm(Me, mWidht, mHeight)
        ' mGrd is assigned the grid before ResizeGrid is called.
        mGrd = Me.grdCdx
        NewFrm.ResizeGrid()
        ' --------------------------------------------------------------------------------------------
        ' Centra el formulario
        ' --------------------------------------------------------------------------------------------
        Me.CenterToScreen()
        Dim cla_logoSierra As New claseLogoSierra
        cla_logoSierra.clase_ExhibeLogo()
        ' If the logo or icon cannot be loaded, the form keeps its designer defaults rather than
        ' failing to open.
        Try
            Me.PicLogo.Image = cla_logoSierra.clase_picLogo1c
        Catch ex As Exception
        End Try
        Try
            Me.Icon = cla_logoSierra.clase_icon
        Catch ex As Exception
        End Try
        txtPlu.Focus()
    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    End Sub

    ''' <summary>
    ''' Rows marked with aUpc "1" are given type "3" and the description "Tienda", so the type
    ''' filter groups them together. Calcular_Porcentajes then prices these rows from their own
    ''' sales amounts instead of a recipe.
    ''' </summary>
    Private Sub Asignar_Upc()
        For intI = 0 To davCdx.Count - 1
            If davCdx.Item(intI).Item("aUpc") = "1" Then
                davCdx.Item(intI).Item("aTip") = "3"
                davCdx.Item(intI).Item("aDti") = "Tienda"
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each keystroke looks up the PLU to refresh its name label and the error marker, then
    ''' refilters the grid by the typed prefix and recomputes the footer.
    ''' </summary>
    Private Sub txtPlu_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPlu.TextChanged
        Leer_Plu()
        If bolExistePlu = True Then
            Procesa_grid()
            ErrorProv.SetError(txtPlu, "")
            txtPlu.Focus()
        Else
            lblPlu.Text = ""
            Procesa_grid()
            ErrorProv.SetError(txtPlu, "No existe plu")
            txtPlu.Focus()
        End If
        If Len(txtPlu.Text) = txtPlu.MaxLength Then
            txtPlu.Focus()
        End If
    End Sub

    Private Sub txtPlu_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            txtPlu.Focus()
        End If
    End Sub

    Private Sub txtPlu_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPlu.KeyPress
        ' Enter, Tab and Escape are marked handled so they never reach the text box, and any other
        ' key that is neither a digit nor a control key is rejected. Only digits can therefore be
        ' typed, although pasted text is not filtered here.
        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Or e.KeyChar = Chr(27) Then
            e.Handled = True
        Else
            If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            Else
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtPlu_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtPlu.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The lookup dialog returns its choice in the global modClavePlu. Assigning txtPlu.Text also
    ''' raises TextChanged, which looks up the PLU and refilters before the explicit lookup below
    ''' runs again.
    ''' </summary>
    Private Sub mnuPlu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPlu.Click
        Dim frm As New frmIar_ConsultaPlus
        frm.ShowDialog()
        If modClavePlu = "" Then
            txtPlu.Focus()
        Else
            txtPlu.Text = modClavePlu
            Leer_Plu()
            If bolExistePlu = True Then
                ErrorProv.SetError(txtPlu, "")
                txtPlu.Focus()
            Else
                ErrorProv.SetError(txtPlu, "No existe plu")
                txtPlu.Focus()
            End If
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

    Private Sub cmbTip_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTip.SelectedIndexChanged
        Procesa_grid()
        cmbTip.Focus()
    End Sub

    ''' <summary>
    ''' After the filter is applied, a current row index of -1 means no row is visible, so the
    ''' footer is set to zeros instead of being summed.
    ''' </summary>
    Private Sub Procesa_grid()
        Ejecuta_Proceso()
        grdCdx.DataSource = davCdx
        If grdCdx.CurrentRowIndex <> -1 Then
            Exhibe_totales()
        Else
            lblTot.Text = davCdx.Count.ToString()
            lblPlus.Text = Format(0, "#,##0")
            lblImp.Text = Format(0, "#,##0.00")
            lblCto.Text = Format(0, "#,##0.0000")
            lblDif.Text = Format(0, "#,##0.00")
            lblPor.Text = Format(0, "##0.0")
            lblPer.Text = Format(0, "#,##0.00")
        End If
    End Sub

    Private Sub Ejecuta_Proceso()
        ' Builds DataView filter fragments. For example, typing "12" gives "(aPlu LIKE '12*')", a
        ' prefix match, and type index 3 gives "(aTip = '3')". aTip is compared with the combo
        ' position, so the order of vwTipos rows must match the type codes starting at 0.
        strFilPlu = "(aPlu LIKE " & PreparaStr(txtPlu.Text & "*") & ")"
        strFilTip = "(aTip = " & PreparaStr(cmbTip.SelectedIndex.ToString) & ")"
        ' strFilC and strFilS are built here, but only the PLU and type fragments are joined into
        ' strFiltro.
        strFilC = "(aSta = " & PreparaStr(1) & ")"
        strFilS = "(aSta <> " & PreparaStr(1) & ")"
        strFiltro = ""
        ' The fragments are joined with AND. An empty box together with index 5 leaves the filter
        ' empty, which shows every row.
        If txtPlu.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilPlu
            Else
                strFiltro = strFiltro & " AND " & strFilPlu
            End If
        End If
        If cmbTip.SelectedIndex <> 5 Then
            If strFiltro = "" Then
                strFiltro = strFilTip
            Else
                strFiltro = strFiltro & " AND " & strFilTip
            End If
        End If
        davCdx.RowFilter = strFiltro
    End Sub

    ''' <summary>
    ''' Sums the visible rows by moving the grid's current row to each one in turn, so the grid is
    ''' left positioned on the last row. With modIvi "1" the amount is taken from aNet, otherwise
    ''' from aCob.
    ''' </summary>
    Private Sub Calcular_decTotImp()
        ' Under Option Strict Off the count's string is converted back to an integer.
        intReg = davCdx.Count.ToString()
        decSubImp = 0
        decTotImp = 0
        decTotCto = 0
        decTotPlus = 0
        decTotIva = 0
        decPer = 0
        decPerdida = 0
        If davCdx.Count > 0 Then
            For intI = 1 To intReg
                grdCdx.CurrentRowIndex = intI - 1
                If modIvi = "1" Then
                    decSubImp = davCdx.Item(grdCdx.CurrentRowIndex).Item("aNet")
                Else
                    decSubImp = davCdx.Item(grdCdx.CurrentRowIndex).Item("aCob")
                End If
                decCto = davCdx.Item(grdCdx.CurrentRowIndex).Item("aCto")
                decIva = davCdx.Item(grdCdx.CurrentRowIndex).Item("aIva")
                decPlus = davCdx.Item(grdCdx.CurrentRowIndex).Item("aCan")
                decPer = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPer")
                decTotImp = decTotImp + decSubImp
                decTotIva = decTotIva + decIva
                decTotCto = decTotCto + decCto
                decTotPlus = decTotPlus + decPlus
                decPerdida = decPerdida + decPer
            Next intI
        End If
        ' For example, a total amount of 200 and a total cost of 50 give a difference of 150 and a
        ' cost percentage of 25. A zero amount gives 0% rather than a division error.
        decTotDif = decTotImp - decTotCto
        If decTotImp = 0 Then
            decTotPor = 0
        Else
            decTotPor = (decTotCto / decTotImp) * 100
        End If
    End Sub

    Private Sub Inicializar_camposTxt()
        txtPlu.Text = ""
        lblPlu.Text = ""
        ErrorProv.SetError(txtPlu, "")
        Try
            ' On the first call from Load the combo is still empty and setting index 5 throws; the
            ' empty Catch keeps the form loading.
            cmbTip.SelectedIndex = 5
        Catch ex As Exception
        End Try
    End Sub

    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If
    End Sub

    ''' <summary>
    ''' A double click on a row returns its POS and PLU keys through module globals and closes the
    ''' form, so the form works as a picker for whoever opened it.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    Private Sub Asigna_campos()
        modClavePos = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPos").ToString().Trim
        modClavePlu = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPlu").ToString().Trim
    End Sub

    ''' <summary>
    ''' Uses a parameterised query on its own short-lived connection. An empty box sends DBNull, and
    ''' under SQL Server's default ANSI null handling "= NULL" matches no row, so the PLU counts as
    ''' not found. The name comes from the second column of the row.
    ''' </summary>
    Private Sub Leer_Plu()
        Try
            bolExistePlu = False
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            strPlu = "SELECT * FROM OpePlu WHERE OpePlu_Plu = @Plu"
            cmdPlu = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Plu", IIf(txtPlu.Text.Trim = "", DBNull.Value, txtPlu.Text.Trim))
            dapPlu.SelectCommand = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader()
            If darPlu.HasRows = True Then
                If darPlu.Read() Then
                    Try
                        lblPlu.Text = darPlu.GetString(1).Trim
                    Catch ex As Exception
                    End Try
                    bolExistePlu = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString())
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the rows selected by strCdx, which the caller sets, into a new data set and binds the
    ''' grid to its default view. Print is enabled only when rows exist, and the Asignar_Upc
    ''' retagging is applied on every reload.
    ''' </summary>
    Private Sub Exhibe_Cdx()
        Try
            dasCdx.Clear()
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()
            dapCdx.SelectCommand = New SqlClient.SqlCommand(strCdx, cnnBDOpeCdx)
            dasCdx = New DataSet
            dapCdx.Fill(dasCdx, "tabCdx")
            datCdx = dasCdx.Tables("tabCdx")
            If dasCdx Is Nothing Then
            Else
                davCdx = New DataView
                davCdx = dasCdx.Tables("tabCdx").DefaultView
                grdCdx.DataSource = davCdx
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try
        If davCdx.Count > 0 Then
            ImprimirToolStripButton1.Enabled = True
        Else
            ImprimirToolStripButton1.Enabled = False
        End If
        Asignar_Upc()
    End Sub

    ''' <summary>
    ''' Combines the visible PLU rows with the separately stored non-PLU sales and adjustments,
    ''' which are summed over their whole views and are not affected by the grid filter.
    ''' </summary>
    Private Sub Exhibe_totales()
        Calcular_decTotImp()
        Leer_Vnc()
        Try
            ' Compute returns DBNull when the table has no rows, and assigning that to a Decimal
            ' throws; the Catch turns this, or a table that failed to load, into 0.
            decVnc = datVnc.Compute("SUM(aImp)", "")
        Catch ex As Exception
            decVnc = 0
        End Try
        ' With modIvi "1" the amounts include tax, so the tax is taken out: with modIva 16, 116
        ' gives 116 - 116/1.16 = 16 of tax and 100 net. Otherwise tax is added on top, so 100
        ' gives 16.
        If modIvi = "1" Then
            decIvaVnc = decVnc - (decVnc / (((modIva / 100) + 1)))
            decVnc = decVnc - decIvaVnc
        Else
            decIvaVnc = decVnc * (modIva / 100)
        End If
        ' decTotIva already holds the tax of the PLU rows from Calcular_decTotImp, and the tax on
        ' non-PLU sales is added to it; the print handler reads this total.
        decTotIva = decTotIva + decIvaVnc
        Leer_Aju()
        Try
            decAju = datAju.Compute("SUM(aImp)", "")
        Catch ex As Exception
            decAju = 0
        End Try
        lblTot.Text = davCdx.Count.ToString()
        lblPlus.Text = Format(decTotPlus, "#,##0")
        lblImp.Text = Format(decTotImp, "#,##0.00")
        lblCto.Text = Format(decTotCto, "#,##0.0000")
        lblDif.Text = Format(decTotDif, "#,##0.00")
        lblPor.Text = Format(decTotPor, "##0.0")
        lblAju.Text = Format(decAju, "#,##0.00")
        lblVnc.Text = Format(decVnc, "#,##0.00")
        lblPer.Text = Format(decPerdida, "#,##0.00")
    End Sub

    ''' <summary>
    ''' Loads whatever query is held in strPlus into davPlus; the caller must set strPlus before
    ''' calling.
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
            If dasPlus Is Nothing Then
            Else
                davPlus = New DataView
                davPlus = dasPlus.Tables("tabPlus").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPlus.Dispose()
            dasPlus.Dispose()
            cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads all of vwPos into davPos, using the same load pattern as Exhibe_Cdx.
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
            If dasPos Is Nothing Then
            Else
                davPos = New DataView
                davPos = dasPos.Tables("tabPos").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPos.Dispose()
            dasPos.Dispose()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the shared message table; entry 0 is used by ValidaDesc.
    ''' </summary>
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

    Private Function ValidaDesc() As Boolean
        ' A description that is empty or starts with a space is rejected, with a beep and an error
        ' marker.
        If txtDesc.Text = "" Or Len(txtDesc.Text) = 0 Or Mid(txtDesc.Text, 1, 1) = " " Then
            Call Beep()
            ErrorProv.SetError(txtDesc, MsgErr(0))
            Return False
        Else
            ErrorProv.SetError(txtDesc, "")
            Return True
        End If
    End Function

    ''' <summary>
    ''' Turns a value into a quoted SQL literal. "it's" becomes 'it''s' with surrounding quotes, and
    ''' blank input becomes the unquoted word NULL. Numbers passed in, such as 1, are converted to
    ''' text first and come out as '1'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        ' --------------------------------------------------------------------------------------------
        ' Prepara una cadena de caracteres para una instrucción INSERT
        ' --------------------------------------------------------------------------------------------
        If strValor.Trim = "" Then
            Return "NULL"
        End If
        strValor = Replace(strValor, "'", "''")
        Return "'" & strValor.Trim & "'"
    End Function

    ''' <summary>
    ''' For case 1 the Yes/No answer is kept in Respuesta for the caller to read; case 2 only
    ''' informs.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        Select Case intMensaje
            Case 1 'Borrar
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, _
                               (MessageBoxIcon.Exclamation))
            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, _
                               MessageBoxIcon.Exclamation)
        End Select
    End Sub

    ''' <summary>
    ''' Empties OpeIar2. The statement runs through strDatos and Actualiza_datosOpe; assigning the
    ''' adapter's DeleteCommand does not run it.
    ''' </summary>
    Private Sub Borrar_TabRefTot()
        Try
            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs strDatos on cnnBDOpe without opening it, so it only works while a caller such as
    ''' Calcular_Ventas holds that connection open.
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
    ''' Unlike PreparaStr this removes quotes rather than doubling them ("a'b" becomes "ab") and
    ''' adds no surrounding quotes; blank input still gives "NULL".
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String
        ' --------------------------------------------------------------------------------------------
        ' Prepara una cadena de caracteres para una instrucción INSERT
        ' --------------------------------------------------------------------------------------------
        If strValor.Trim = "" Then
            Return "NULL"
        End If
        Return Replace(strValor, "'", "").Trim
    End Function

    ''' <summary>
    ''' Opens cnnBDOpe itself and closes it afterwards, so it must not be called while that
    ''' connection is already open.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlClient.SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, (MessageBoxIcon.Error))
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Recalculates cost, margin and cost percentage for every row from its recipe, whose key is
    ''' "5" followed by the PLU. For example, a unit cost of 4 and aCan of 5 give aCto 20, and with
    ''' aImp 50 that gives aDif 30 and aPor 40. Both connections used by Leer_Rec and
    ''' Calcular_CostoUnitarioReceta are opened once here for the whole loop.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()
        For intI = 0 To davCdx.Count - 1
            Try
                ' Indexes table rows by view position, which is only valid because Exhibe_Cdx has
                ' just created an unfiltered, unsorted view.
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                strClaveRec = "5" & dr1.Item("aPlu")
                decCan = dr1.Item("aCan")
                decVta = dr1.Item("aImp")
                Leer_Rec()
                ' The recipe totals are shared fields that Calcular_CostoUnitarioReceta adds into,
                ' so they are zeroed before each row; without this, one recipe's cost would carry
                ' into the next.
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0
                Calcular_CostoUnitarioReceta()
                dr1.Item("aCto") = decCtoUni * decCan
                dr1.Item("aDif") = decVta - (decCtoUni * decCan)
                If dr1.Item("aImp") = 0 Then
                    dr1.Item("aPor") = 0
                Else
                    dr1.Item("aPor") = (dr1.Item("aCto") / dr1.Item("aImp")) * 100
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString())
            End Try
        Next intI
        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()
        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the recipe header on the caller's open cnnBDOpeRec. Columns 10 to 13 supply decPmi,
    ''' decPreVta, decPorCto1 and decPorCto2, and each falls back to 0 if it cannot be read. A
    ''' missing recipe leaves all four at 0.
    ''' </summary>
    Private Sub Leer_Rec()
        Try
            bolExisteRec = False
            decPmi = 0
            decPreVta = 0
            decPorCto1 = 0
            decPorCto2 = 0
            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = " & PreparaStr(strClaveRec)
            cmdRec = New SqlClient.SqlCommand(strRec, cnnBDOpeRec)
            dapRec.SelectCommand = New SqlClient.SqlCommand(strRec, cnnBDOpeRec)
            darRec = cmdRec.ExecuteReader()
            If darRec.HasRows = True Then
                If darRec.Read() Then
                    Try
                        decPmi = darRec.GetDecimal(10)
                    Catch ex As Exception
                        decPmi = 0
                    End Try
                    Try
                        decPreVta = darRec.GetDecimal(11)
                    Catch ex As Exception
                        decPreVta = 0
                    End Try
                    Try
                        decPorCto1 = darRec.GetDecimal(12)
                    Catch ex As Exception
                        decPorCto1 = 0
                    End Try
                    Try
                        decPorCto2 = darRec.GetDecimal(13)
                    Catch ex As Exception
                        decPorCto2 = 0
                    End Try
                    bolExisteRec = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString())
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            darRec.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Adds up one recipe's ingredient lines from vwCdx into material, labour and equipment costs
    ''' according to the first character of aIns, then adds overheads. For example, aVol 2 with aPde
    ''' 10 and aPan 5 costs 2 × 1.1 × 5 = 11.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()
        Try
            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveRec)
            dapCdxPru.SelectCommand = New SqlClient.SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            dasCdxPru = New DataSet
            dapCdxPru.Fill(dasCdxPru, "tabCdxPru")
            datCdxPru = dasCdxPru.Tables("tabCdxPru")
            If dasCdxPru Is Nothing Then
            Else
                davCdxPru = New DataView
                davCdxPru = dasCdxPru.Tables("tabCdxPru").DefaultView
                decCtoRec = 0
                For intJ = 0 To davCdxPru.Count - 1
                    Try
                        dr2 = dasCdxPru.Tables("tabCdxPru").Rows(intJ)
                        Try
                            decPde = dr2.Item("aPde")
                        Catch ex As Exception
                            decPde = 0
                        End Try
                        ' Ingredients whose key begins with "4" are priced from the cost that
                        ' claseCostoBasico calculates, divided by decFr from OpeBas. For example,
                        ' a cost of 30 with decFr 3 and aVol 2 at aPde 10 gives 2 × 1.1 × 10 = 22,
                        ' which is added to material cost.
                        If Mid(dr2.Item("aIns"), 1, 1) = "4" Then
                            strClaveBas = dr2.Item("aIns")
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            decFr = 1
                            Leer_decFr()
                            decCto = dr2.Item("aVol") * (1 + (decPde / 100)) * (decCtoBas / decFr)
                            Select Case Val(Mid(dr2.Item("aIns"), 1, 1))
                                Case 0, 1, 4
                                    decCtoMap = decCtoMap + decCto
                                Case 2
                                    decCtoMao = decCtoMao + decCto
                                Case 3
                                    decCtoEqu = decCtoEqu + decCto
                                Case Else
                            End Select
                        Else
                            ' An ingredient line that cannot be priced (for example, with a
                            ' missing aVol or aPan) is skipped silently and adds nothing.
                            Try
                                decCto = dr2.Item("aVol") * (1 + (decPde / 100)) * dr2.Item("aPan")
                                Select Case Val(Mid(dr2.Item("aIns"), 1, 1))
                                    Case 0, 1, 4
                                        decCtoMap = decCtoMap + decCto
                                    Case 2
                                        decCtoMao = decCtoMao + decCto
                                    Case 3
                                        decCtoEqu = decCtoEqu + decCto
                                    Case Else
                                End Select
                            Catch ex As Exception
                            End Try
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message.ToString())
                    End Try
                Next intJ
                decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                ' Overheads are percentages of the direct costs. For example, labour of 10 with
                ' decPmi 5 adds 0.5, labour is also charged modDecUsoHer%, and materials are
                ' charged modDecInd%. The unit cost is the sum of the direct costs and these three
                ' overheads.
                decmanInt = decCtoMao * decPmi / 100
                decUsoHer = decCtoMao * modDecUsoHer / 100
                decCtoInd = decCtoMap * modDecInd / 100
                decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decmanInt + decUsoHer + decCtoInd
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString())
        Finally
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opens cnnBDOpe on its own for each ingredient, which is possible because neither cost loop
    ''' holds that connection. decFr stays at the 1 set by the caller when no OpeBas row exists,
    ''' which keeps the division above defined.
    ''' </summary>
    Private Sub Leer_decFr()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = " & PreparaStr(strClaveBas)
            cmdBas = New SqlClient.SqlCommand(strBas, cnnBDOpe)
            dapBas.SelectCommand = New SqlClient.SqlCommand(strBas, cnnBDOpe)
            darBas = cmdBas.ExecuteReader()
            If darBas.HasRows = True Then
                If darBas.Read() Then
                    Try
                        decFr = darBas.GetDecimal(9)
                    Catch ex As Exception
                        decFr = 1
                    End Try
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString())
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the OpeIar row for strClave on the caller's open cnnBDOpeIar and takes strNumAlm
    ''' from its fourth column, defaulting to "001".
    ''' </summary>
    Private Sub Leer_TabRef()
        Try
            strNumAlm = "001"
            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = " & PreparaStr(strClave)
            cmdIar = New SqlClient.SqlCommand(strIar, cnnBDOpeIar)
            dapIar.SelectCommand = New SqlClient.SqlCommand(strIar, cnnBDOpeIar)
            darIar = cmdIar.ExecuteReader()
            If darIar.HasRows = True Then
                If darIar.Read() Then
                    Try
                        strNumAlm = darIar.GetString(3)
                    Catch ex As Exception
                        strNumAlm = "001"
                    End Try
                    bolExisteIar = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString())
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()
        End Try
    End Sub

    Private Sub Calcular_Ventas()
        ' -----------------------------------------------------------------------------------------------------------
        ' Importa registros de Ventas del Pdv
        ' -----------------------------------------------------------------------------------------------------------
        ' Borrar_Ventas empties OpeVta once the file is open, so every run rebuilds it from the
        ' file alone and a second run does not double the figures. This pass also sets datFecVta
        ' from the first line and the line count in intMax.
        Calcular_registrosOrder1()
        ' Changing to the folder makes strPathOrder the current directory for whatever runs
        ' afterwards.
        ChDir(strPathOrder)
        Try
            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
            ' Must come before cnnBDOpe is opened below, because Actualiza_datosOpe opens and
            ' closes that same connection itself.
            Borrar_Ventas()
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()
            intI = 0
            decTotVta = 0
            decTotPlu = 0
            Do While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                ' Only lines with "1" at position 9, no "V" at position 30 and no "9" at position
                ' 31 are imported. The PLU is the five characters starting at position 31.
                If Mid(strLinea, 9, 1) = "1" Then
                    If Mid(strLinea, 30, 1) <> "V" Then
                        If Mid(strLinea, 31, 1) <> "9" Then
                            strNumPlu = Mid(strLinea, 31, 5)
                            Try
                                Try
                                    strLocal = Mid(strLinea, 111, 1)
                                Catch ex As Exception
                                    strLocal = "1"
                                End Try
                                ' A short line gives an empty Mid, which sorts before "1", so the
                                ' local becomes "1". The POS type, for example "12", is outside
                                ' the text range "01" to "09" and becomes "05".
                                If strLocal < "1" Or strLocal > "9" Then
                                    strLocal = "1"
                                End If
                                Try
                                    strTPos = Mid(strLinea, 17, 2)
                                Catch ex As Exception
                                    strTPos = "1"
                                End Try
                                If strTPos < "01" Or strTPos > "09" Then
                                    strTPos = "05"
                                End If
                                ' When position 66 holds a decimal point, the quantity is the
                                ' number in the 8 characters starting at position 61; otherwise it
                                ' is the single character at position 29. The amount always comes
                                ' from the 8 characters starting at position 70.
                                If Mid(strLinea, 66, 1) = "." Then
                                    Try
                                        decSubPlu = Val(Mid(strLinea, 61, 8))
                                    Catch ex As Exception
                                        decSubPlu = 0
                                    End Try
                                Else
                                    Try
                                        decSubPlu = Val(Mid(strLinea, 29, 1))
                                    Catch ex As Exception
                                        decSubPlu = 0
                                    End Try
                                End If
                                decSubVta = Val(Mid(strLinea, 70, 8))
                                ' A line with "m" at position 80 is recorded only when position 45
                                ' also holds "m"; every other line that reached this point is
                                ' recorded.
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
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Accumulates one file line into OpeVta under the key formed from the POS type and the PLU,
    ''' for example "05" &amp; "00123" = "0500123". Totals are reset and then loaded from any
    ''' existing row, so three units already stored plus a line of two give five.
    ''' </summary>
    Private Sub Crear_PluVta()
        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        Leer_TabRef()
        decTotPlu = 0
        decTotVta = 0
        Leer_PluVta()
        decTotPlu = decTotPlu + decSubPlu
        decTotVta = decTotVta + decSubVta
        Grabar_PluVta()
    End Sub

    Private Sub Borrar_Ventas()
        Try
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' First pass over the file: counts the lines into intMax and takes the sales date from
    ''' positions 41 to 46 of the first line. These are read as month, day and year in pairs and
    ''' passed to DateSerial as year, month and day.
    ''' </summary>
    Private Sub Calcular_registrosOrder1()
        intReg = 0
        strFecVta = ""
        Try
            FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
            Do While Not EOF(1)
                strLinea = LineInput(1)
                If intReg = 0 Then
                    strFecVta = Mid(strLinea, 41, 6)
                End If
                intReg = intReg + 1
            Loop
        Catch exc As Exception
        Finally
            FileClose(1)
        End Try
        intMax = intReg
        Try
            ' An empty file, or a date that DateSerial rejects, gives today's date instead.
            If Len(strFecVta) < 6 Then
                datFecVta = Today
            Else
                datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), Val(Mid(strFecVta, 1, 2)), Val(Mid(strFecVta, 3, 2)))
            End If
        Catch ex As Exception
            datFecVta = Today
        End Try
    End Sub

    ''' <summary>
    ''' Reads the stored quantity and amount for strCve from columns 5 and 6 on the caller's open
    ''' cnnBDOpePlu. Grabar_PluVta uses the flag set here to choose between UPDATE and INSERT.
    ''' </summary>
    Private Sub Leer_PluVta()
        Try
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = " & PreparaStr(strCve)
            cmdPlu = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader()
            If darPlu.HasRows = True Then
                If darPlu.Read() Then
                    Try
                        decTotPlu = darPlu.GetDecimal(5)
                    Catch ex As Exception
                        decTotPlu = 0
                    End Try
                    Try
                        decTotVta = darPlu.GetDecimal(6)
                    Catch ex As Exception
                        decTotVta = 0
                    End Try
                    bolExistePlu = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString())
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
        End Try
    End Sub

    Private Sub Grabar_PluVta()
        Try
            If bolExistePlu = True Then
                ' The decimal totals are converted to text and quoted by PreparaStr. The INSERT
                ' gives values by position, so it depends on OpeVta having exactly these eight
                ' columns in this order.
                strCdc = "UPDATE OpeVta SET OpeVta_Can = " & PreparaStr(decTotPlu) & " ,OpeVta_Imp = " & _
                PreparaStr(decTotVta) & " WHERE OpeVta_Cve = " & PreparaStr(strCve)
                dapCdc.UpdateCommand = New SqlClient.SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2()
            Else
                strCdc = "INSERT INTO OpeVta VALUES (" & PreparaStr(strCve) & "," & PreparaStr(strTPos) & "," & _
                PreparaStr(strNumPlu) & "," & PreparaStr(strLocal) & "," & PreparaStr(strNumAlm) & "," & _
                PreparaStr(decTotPlu) & "," & PreparaStr(decTotVta) & "," & PreparaStr(modNumLoc) & ")"
                dapCdc.InsertCommand = New SqlClient.SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Starts from today and replaces it with the date in column 68 of the parameter row when that
    ''' column can be read as a date.
    ''' </summary>
    Private Sub Leer_FechaVta2()
        Try
            datFecVta = Today.Date
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader()
            If darOpe.HasRows = True Then
                If darOpe.Read() Then
                    Try
                        datFecVta = darOpe.GetDateTime(68)
                    Catch ex As Exception
                        datFecVta = Today.Date
                    End Try
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString(), "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            ' The reader is null-checked because it was never created if opening or querying
            ' failed.
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    Private Sub Leer_Vnc()
        Try
            dasVnc.Clear()
            cnnBDOpeVnc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeVnc.Open()
            strVnc = "SELECT * FROM vwVnc"
            dapVnc.SelectCommand = New SqlClient.SqlCommand(strVnc, cnnBDOpeVnc)
            dasVnc = New DataSet
            dapVnc.Fill(dasVnc, "tabVnc")
            datVnc = dasVnc.Tables("tabVnc")
            If dasVnc Is Nothing Then
            Else
                davVnc = New DataView
                davVnc = dasVnc.Tables("tabVnc").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapVnc.Dispose()
            dasVnc.Dispose()
            cnnBDOpeVnc.Close()
            cnnBDOpeVnc.Dispose()
        End Try
    End Sub

    Private Sub Leer_Aju()
        Try
            dasAju.Clear()
            cnnBDOpeAju.ConnectionString = modstrcnnBDOpe
            cnnBDOpeAju.Open()
            strAju = "SELECT * FROM vwAju"
            dapAju.SelectCommand = New SqlClient.SqlCommand(strAju, cnnBDOpeAju)
            dasAju = New DataSet
            dapAju.Fill(dasAju, "tabAju")
            datAju = dasAju.Tables("tabAju")
            If dasAju Is Nothing Then
            Else
                davAju = New DataView
                davAju = dasAju.Tables("tabAju").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapAju.Dispose()
            dasAju.Dispose()
            cnnBDOpeAju.Close()
            cnnBDOpeAju.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the price, cost, percentage and loss columns of each row in memory. Rows with aUpc "0"
    ''' are costed from their recipe; all other rows derive a unit price and unit cost by dividing
    ''' aNet and aCto by aCan.
    ''' </summary>
    Private Sub Calcular_Porcentajes()
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()
        For intP = 0 To davCdx.Count - 1
            ' Mixes view positions and table rows, which refer to the same row only because
            ' Exhibe_Cdx has just created an unfiltered, unsorted view.
            If davCdx.Item(intP).Item("aUpc") = "0" Then
                Try
                    dr3 = dasCdx.Tables("tabCdx").Rows(intP)
                    Try
                        strClaveRec = "5" & dr3.Item("aPlu")
                        Leer_Rec()
                        decCtoMap = 0
                        decCtoMao = 0
                        decCtoEqu = 0
                        decCtoDir = 0
                        decmanInt = 0
                        decUsoHer = 0
                        decCtoInd = 0
                        decCtoUni = 0
                        Calcular_CostoUnitarioReceta()
                        decNet = davCdx.Item(intP).Item("aNet")
                        decCto = davCdx.Item(intP).Item("aCto")
                        If decNet <= 0 Then
                            decPor = 0
                        Else
                            decPor = (decCto / decNet) * 100
                        End If
                        davCdx.Item(intP).Item("aPor") = decPor
                        davCdx.Item(intP).Item("aPre") = decPreVta
                        davCdx.Item(intP).Item("aCre") = decCtoUni
                        davCdx.Item(intP).Item("aDre") = decPreVta - decCtoUni
                        davCdx.Item(intP).Item("aPor") = decPor
                        davCdx.Item(intP).Item("aPre") = decPreVta
                        davCdx.Item(intP).Item("aCre") = decCtoUni
                        davCdx.Item(intP).Item("aDre") = decPreVta - decCtoUni
                        If decPreVta = 0 Then
                            davCdx.Item(intP).Item("aRea") = 0
                        Else
                            ' aRea is the recipe cost as a percentage of the recipe price, and
                            ' aIde is the target percentage decPorCto1. For example, a price of 10
                            ' and a cost of 4 give 40.
                            davCdx.Item(intP).Item("aRea") = (decCtoUni / decPreVta) * 100
                        End If
                        davCdx.Item(intP).Item("aIde") = decPorCto1
                        decPorRea = davCdx.Item(intP).Item("aRea")
                        decPorIde = davCdx.Item(intP).Item("aIde")
                        ' Loss is recorded only when the actual percentage is above the target.
                        ' For example, price 10, cost 4, aCan 5, actual 40 and target 30 give
                        ' (10-4) × 5 × (40-30)/100 = 3.
                        If decPorRea > decPorIde Then
                            If decPorIde = 0 Then
                                decPveIde = 0
                            Else
                                decPveIde = decCtoUni / ((decPorIde / 100))
                            End If
                            decPreVta = Math.Round(decPreVta, 2)
                            decCtoUni = Math.Round(decCtoUni, 4)
                            decPorRea = Math.Round(decPorRea, 2)
                            decPerdida = Math.Round(decPreVta - decCtoUni, 2)
                            decCan = davCdx.Item(intP).Item("aCan")
                            decPor = (decPorRea - decPorIde) / 100
                            decPerdida = decPerdida * decCan * decPor
                        Else
                            decPerdida = 0
                        End If
                        davCdx.Item(intP).Item("aPer") = decPerdida
                    Catch ex As Exception
                        MessageBox.Show(ex.Message.ToString())
                    End Try
                Catch ex As Exception
                    MessageBox.Show(ex.Message.ToString())
                End Try
                ' Skips the price-from-sales branch below, which is meant only for rows not costed
                ' from a recipe.
                Continue For
            End If
            davCdx = davCdx
            Try
                ' A quantity of zero makes the division fail, and the Catch then sets the unit
                ' price (and, below, the unit cost) to 0, which in turn makes aRea 0.
                decPreVta = davCdx.Item(intP).Item("aNet") / davCdx.Item(intP).Item("aCan")
            Catch ex As Exception
                decPreVta = 0
            End Try
            Try
                decCtoUni = davCdx.Item(intP).Item("aCto") / davCdx.Item(intP).Item("aCan")
            Catch ex As Exception
                decCtoUni = 0
            End Try
            decNet = davCdx.Item(intP).Item("aNet")
            decCto = davCdx.Item(intP).Item("aCto")
            If decNet <= 0 Then
                decPor = 0
            Else
                decPor = (decCto / decNet) * 100
            End If
            davCdx.Item(intP).Item("aPor") = decPor
            davCdx.Item(intP).Item("aPre") = decPreVta
            davCdx.Item(intP).Item("aCre") = decCtoUni
            davCdx.Item(intP).Item("aDre") = decPreVta - decCtoUni
            If decPreVta = 0 Then
                davCdx.Item(intP).Item("aRea") = 0
            Else
                davCdx.Item(intP).Item("aRea") = (decCtoUni / decPreVta) * 100
            End If
            ' For these rows the target is fixed at 0 and aPer is written as 0, so they never add
            ' to the loss total in the footer.
            davCdx.Item(intP).Item("aIde") = 0
            decPorRea = davCdx.Item(intP).Item("aRea")
            decPorIde = davCdx.Item(intP).Item("aIde")
            If decPorRea > decPorIde Then
                If decPorIde = 0 Then
                    decPveIde = 0
                Else
                    decPveIde = decCtoUni / ((decPorIde / 100))
                End If
                decPerdida = ((decPreVta - decCtoUni) * davCdx.Item(intP).Item("aCan") * (decPorRea - decPorIde)) / 100
            Else
                decPerdida = 0
            End If
            davCdx.Item(intP).Item("aPer") = 0
        Next intP
        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()
        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()
    End Sub

    ''' <summary>
    ''' Fills davTip from vwTipos and then rebuilds the combo. The combo's item positions become the
    ''' type codes that Ejecuta_Proceso filters on.
    ''' </summary>
    Private Sub Cargar_CmbTip()
        ' --------------------------------------------------------------------------------------------
        ' Carga tabla de tipos en davTip y el cmbTip
        ' --------------------------------------------------------------------------------------------
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strTip = "SELECT * FROM vwTipos "
            dapTip.SelectCommand = New SqlClient.SqlCommand(strTip, cnnBDOpe)
            dasTip = New DataSet
            dapTip.Fill(dasTip, "tblTip")
            datTip = dasTip.Tables("tblTip")
            If dasTip Is Nothing Then
            Else
                davTip = New DataView
                davTip = dasTip.Tables("tblTip").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapTip.Dispose()
            dasTip.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
        Carga_CmbTip()
    End Sub

    Private Sub Carga_CmbTip()
        cmbTip.Items.Clear()
        For intI = 0 To davTip.Count - 1
            Try
                dr1 = dasTip.Tables("tblTip").Rows(intI)
                cmbTip.Items.Add(dr1!ades)
            Catch ex As Exception
            End Try
        Next intI
        cmbTip.Items.Add("Todos")
    End Sub

    ''' <summary>
    ''' Reloads and recomputes from the rows already stored, without importing again; the PLU box
    ''' and type are reset to their starting values first.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        Inicializar_camposTxt()
        strCdx = "SELECT * FROM vwVtaPluAlto ORDER BY aCan"
        Exhibe_Cdx()
        Calcular_Porcentajes()
        Exhibe_totales()
        Cursor.Current = Cursors.Default
        txtPlu.Focus()

    End Sub

    ''' <summary>
    ''' Full recalculation in the required order: import the file, reload the view, recalculate
    ''' recipe costs on the table rows, then fill the percentage and loss columns and the footer.
    ''' Calcular_CostoDeVenta and Calcular_Porcentajes both depend on the freshly reloaded,
    ''' unfiltered view.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        Calcular_Ventas()
        strCdx = "SELECT * FROM vwVtaPluAlto ORDER BY aCan"
        Exhibe_Cdx()
        Calcular_CostoDeVenta()
        Calcular_Porcentajes()
        Exhibe_totales()

    End Sub

    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        Cursor.Current = Cursors.WaitCursor
        ' Passes the report number, the footer labels, the filter description and the filtered
        ' view to frmIar_ImpReportes through module globals, so these must be set before the
        ' dialog opens.
        modRep = 27
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If txtPlu.Text <> "" Then
            modFiltros = modFiltros & "  " & txtPlu.Text & " " & lblPlu.Text.Trim
        End If
        If cmbTip.SelectedIndex <> 5 Then
            modFiltros = modFiltros & "  " & cmbTip.SelectedIndex.ToString & " " & cmbTip.SelectedItem
        End If
        modVtaNeta = lblImp.Text
        modCosto = lblCto.Text
        modDif = lblDif.Text
        ' lblPor holds text formatted as "##0.0", and CDec turns it back into a number using the
        ' current culture.
        modPorc = CDec(lblPor.Text)
        modAju = lblAju.Text
        modVnc = lblVnc.Text
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc
        modDataView = davCdx
        Dim frm As frmIar_ImpReportes
        frm = New frmIar_ImpReportes
        frm.ShowDialog()
        ' After the report dialog closes, the printing is recorded through Registra_seguridad with
        ' type "R".
        strTipo = "R"
        strActividad = "Reporte: Alto movimiento."
        Registra_seguridad()
        Cursor.Current = Cursors.Default
        txtPlu.Focus()
    End Sub

End Class
End Namespace
