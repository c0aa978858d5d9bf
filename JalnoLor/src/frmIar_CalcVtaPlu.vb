' Shows per-PLU sales for the current sales date in grdCdx, filtered by a PLU prefix, with totals
' that also bring in the sums of the vwVnc and vwAju views. On load and on Nuevo it reads the date
' from OpePrm, fills the grid from vwVtaPlu, and works out the aPor column and the totals; typing
' in txtPlu only changes the view's RowFilter. The Calcular button empties OpeVta and rebuilds it
' from the fixed-width Order1.que file, keeping one row per terminal-and-PLU key that it reads,
' adds to and writes back. It then reloads the grid and prices each row from its recipe, using
' OpeRec, vwCdx, OpeBas and claseCostoBasico. Methods pass data through class fields rather than
' arguments, so a caller must set the key fields (strCdx, strClaveRec, strCve, strDatos) and open
' the connection a helper expects before calling it.
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine

Namespace JalnoLor
Public Class frmIar_CalcVtaPlu

    Private claExhibeLogo As New claseExhibeLogo

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' One SqlConnection per query family. Each use sets ConnectionString from modstrcnnBDOpe just
    ''' before Open, because the same field is closed and disposed at the end of its previous use.
    ''' </summary>
    Private cnnBDOpe As New SqlConnection
    Private cnnBDOpePos As New SqlConnection
    Private cnnBDOpeLoc As New SqlConnection
    Private cnnBDOpePlu As New SqlConnection
    Private cnnBDOpeVnc As New SqlConnection
    Private cnnBDOpeAju As New SqlConnection
    Private cnnBDOpeRec As New SqlConnection
    Private cnnBDOpeBas As New SqlConnection
    Private cnnBDOpePlus As New SqlConnection
    Private cnnBDOpeAlm As New SqlConnection

    ''' <summary>
    ''' cnnBDOpeIar is opened once by Calcular_Ventas and shared by every Leer_TabRef call in the
    ''' file loop. cnnBDOpeCdxPru is opened once by Calcular_CostoDeVenta for all recipe reads.
    ''' </summary>
    Private cnnBDOpeIar As New SqlConnection
    Private cnnBDOpeCdx As New SqlConnection
    Private cnnBDOpeCdc As New SqlConnection
    Private cnnBDOpeCdxPru As New SqlConnection

    ''' <summary>
    ''' Each suffix (Pos, Loc, Vnc, Aju and so on) has a matching group of adapter, command, reader,
    ''' dataset, SQL text, view and table fields. The loaders replace the dataset and view on every
    ''' call.
    ''' </summary>
    Private dapPos As New SqlDataAdapter
    Private cmdPos As New SqlCommand
    Private darPos As SqlDataReader
    Private dasPos As New DataSet
    Private strPos As String
    Private davPos As New DataView
    Private datPos As New DataTable

    Private dapLoc As New SqlDataAdapter
    Private cmdLoc As New SqlCommand
    Private darLoc As SqlDataReader
    Private dasLoc As New DataSet
    Private strLoc As String
    Private davLoc As New DataView
    Private datLoc As New DataTable

    Private dapVnc As New SqlDataAdapter
    Private dasVnc As New DataSet
    Private cmdVnc As New SqlCommand
    Private strVnc As String
    Private davVnc As New DataView
    Private datVnc As New DataTable
    Private darVnc As SqlDataReader

    Private dapAju As New SqlDataAdapter
    Private dasAju As New DataSet
    Private cmdAju As New SqlCommand
    Private strAju As String
    Private davAju As New DataView
    Private datAju As New DataTable
    Private darAju As SqlDataReader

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

    ''' <summary>
    ''' The Ope group serves the table-wide DELETE statements and the OpePrm read in Leer_FechaVta2.
    ''' </summary>
    Private dapOpe As New SqlDataAdapter
    Private dasOpe As New DataSet
    Private darOpe As SqlDataReader
    Private cmdOpe As New SqlCommand
    Private davOpe As New DataView
    Private strOpe As String

    ''' <summary>
    ''' strDatos holds the SQL text that Actualiza_datosOpe and Actualiza_datos2 run, so it must be
    ''' assigned right before either is called.
    ''' </summary>
    Private strDatos As String
    Private cmdDatos As New SqlCommand

    ''' <summary>
    ''' Set ClaveBasico, call Calcular_CostoBasico, then read CostoBasico.
    ''' Calcular_CostoUnitarioReceta uses it for ingredients whose key starts with "4".
    ''' </summary>
    Private claCtoBas As New claseCostoBasico
    ''' <summary>
    ''' dr1 is the current tabCdx row in the costing loop; dr2 is the current recipe line inside it.
    ''' </summary>
    Private dr1 As DataRow
    Private dr2 As DataRow

    Private bolExisteSel As Boolean
    Private intMensaje As Integer
    Private Respuesta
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
    Private MsgErr(10) As String
    Private intI As Integer
    Private intJ As Integer
    Private intCve As Integer
    Private strPrm As String
    ''' <summary>
    ''' Key of the OpePrm row that holds the sales date.
    ''' </summary>
    Private strClavePrm As String = "0001"
    ''' <summary>
    ''' Built once when the form is created from the first two characters of the current directory.
    ''' For example, a current directory of C:\App gives C:\TrfIar. The ChDir in Calcular_Ventas
    ''' does not change this field afterwards.
    ''' </summary>
    Private strPathOrder As String = Mid(CurDir(), 1, 2) & "\TrfIar"
    Private strOrder1 As String = "Order1.que"
    Private bolExistePosb As Boolean

    ''' <summary>
    ''' proLoc and the fields that follow are declared but not read by the methods here, apart from
    ''' those named in the comments of the methods that use them.
    ''' </summary>
    Private strPluToCsv As String = "PLUtoCSV.csv"
    Private proLoc As New System.Diagnostics.Process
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
    Private strDirSie As String = "\Programas Ejemplo"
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
    Private decPmi As Decimal 'Porcentaje de mano de obra
    Private decPreVta As Decimal
    Private decPorCto1 As Decimal
    Private decPorCto2 As Decimal
    ''' <summary>
    ''' Cost accumulators, sorted by the first digit of the ingredient key aIns: 0, 1 and 4 go to
    ''' decCtoMap, 2 to decCtoMao, 3 to decCtoEqu. Calcular_CostoDeVenta zeroes them for each sale
    ''' row, because the recipe method only adds to them.
    ''' </summary>
    Private decCtoMap As Decimal
    Private decCtoMao As Decimal
    Private decCtoEqu As Decimal
    Private decCtoDir As Decimal
    Private decmanInt As Decimal 'Mano de obra indirecta (gastos indirectos)
    Private decUsoHer As Decimal 'Uso de herrameintas
    Private decCtoInd As Decimal 'Costo indirecot (administración)
    Private decCtoUni As Decimal
    Private decCtoRec As Decimal
    ''' <summary>
    ''' Percentage read from aPde. It scales an ingredient volume by (1 + decPde/100).
    ''' </summary>
    Private decPde As Decimal
    Private decCto As Decimal
    Private decCtoBas As Decimal
    ''' <summary>
    ''' Divisor for a basic item's cost, read from OpeBas. It stays 1 when no row or value is found.
    ''' </summary>
    Private decFr As Decimal
    Private intRec As Integer
    Private bolExisteRec As Boolean
    Private strClavePos As String
    Private strTPos As String
    Private strCve As String
    Private strNumAlm As String
    Private strFecVta As String
    Private strFechag As String
    Private strTip As String
    Private datFecVta As DateTime
    Private intLoc As Integer
    Private intHor As Integer
    ''' <summary>
    ''' decSubPlu and decSubVta hold the quantity and amount of one Order1 line. decTotPlu and
    ''' decTotVta hold the running totals for one OpeVta key.
    ''' </summary>
    Private decSubPlu As Decimal
    Private decTotPlu As Decimal
    Private decSubVta As Decimal
    Private decTotVta As Decimal
    Private decSubImp As Decimal
    Private decTotImp As Decimal
    Private decTotPlus As Decimal
    Private decPlus As Decimal
    Private decDif As Decimal
    Private decPor As Decimal
    Private decCan As Decimal
    Private decVta As Decimal
    Private decTotCto As Decimal
    Private decTotDif As Decimal
    Private decTotPor As Decimal
    Private decNet As Decimal
    Private decVnc As Decimal
    Private decTotIva As Decimal
    Private decIvaVnc As Decimal
    Private decIva As Decimal
    Private decAju As Decimal

    Private claRegSeg As New claseRegistraSeguridad

    ''' <summary>
    ''' Load order matters: the sales date is read before the caption is built, and the grid is
    ''' filled before percentages and totals are worked out from it.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        modClavePos = ""
        strPos = ""

        Call Msg_Error()

        ' For mMet 0, a "1" at position 137 of modVecCom skips the check; otherwise the POS-B file
        ' must exist under strPathOrder. Other mMet values leave bolExistePosb unchanged.
        Select Case mMet
            Case 0
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If Dir(strPathOrder & "\POS-B") = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." & Chr(13) & Chr(13) & "Instale la Venta.", "Venta, no instalada", MessageBoxButtons.OK, MessageBoxIcon.Warning)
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

        ' With modStaRep equal to 1 the form becomes view-only, because the button that rebuilds
        ' OpeVta is hidden.
        If modStaRep = 1 Then
            Me.CalcularToolStripButton.Visible = False
        End If

        Call Inicializar_camposTxt()
        Call Leer_FechaVta2()
        ' Eight-digit year-month-day text of the sales date.
        strFechag = Format(datFecVta.Date, "yyyyMMdd")
        grdCdx.CaptionText = "VENTA  DE  PLUS" & ",    DEL  DIA  " & datFecVta.ToShortDateString
        lblFecVta.Text = datFecVta.ToShortDateString

        strCdx = "SELECT * FROM vwVtaPlu ORDER BY aPlu"
        Call Exhibe_Cdx()

        ' aPor is derived here from aCto and aNet rather than taken from the view, so that the
        ' position-167 flag of modVecCom applies.
        Call Calcular_Porcentajes()
        Call Exhibe_totales()

        Dim claResize As New claseResizeForm

        ' mGrd is assigned just before ResizeGrid, which is called with no arguments.
        claResize.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdCdx
        claResize.ResizeGrid()
        Me.CenterToScreen()

        'Logo de la barra de titulo
        Dim objLogo As New claseLogoSierra
        objLogo.clase_ExhibeLogo()
        ' A missing logo or icon is ignored so the form still opens.
        Try
            PicLogo.Image = objLogo.clase_picLogo1c
        Catch Exc As Exception
        End Try

        'Icono del sistema
        Try
            Me.Icon = objLogo.clase_icon
        Catch Exc As Exception
        End Try

        txtPlu.Focus()

    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    End Sub

#Region " Text box "

    ''' <summary>
    ''' Each keystroke reapplies the PLU prefix filter and refreshes the totals.
    ''' </summary>
    Private Sub txtPlu_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPlu.TextChanged
        Call Procesa_grid()
    End Sub

    ''' <summary>
    ''' Enter or Down arrow checks that the typed PLU exists in OpePlu, shows its name in lblPlu,
    ''' and flags the box through ErrorProv when it does not.
    ''' </summary>
    Private Sub txtPlu_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyDown
        If e.KeyCode = CType(Keys.Enter, System.Windows.Forms.Keys) Or e.KeyCode = CType(Keys.Down, System.Windows.Forms.Keys) Then

            Call Leer_Plu()
            If bolExistePlu = True Then
                Call Procesa_grid()
                ErrorProv.SetError(txtPlu, "")
                Me.txtPlu.Focus()
            Else
                ErrorProv.SetError(txtPlu, "No existe plu")
                Me.txtPlu.Focus()
            End If

            If Len(txtPlu.Text) = txtPlu.MaxLength Then
                Me.txtPlu.Focus()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Return, Tab and Escape are swallowed. Digits and control characters such as Backspace pass,
    ''' and every other key is dropped, so the box only ever holds digits.
    ''' </summary>
    Private Sub txtPlu_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPlu.KeyPress
        If e.KeyChar = Chr(Keys.Return) Or e.KeyChar = Chr(Keys.Tab) Or e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
        Else
            If Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) = True Then

            Else
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtPlu_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyUp
        If e.KeyCode = CType(Keys.Up, System.Windows.Forms.Keys) Or e.KeyCode = CType(Keys.Escape, System.Windows.Forms.Keys) Then
            Me.txtPlu.Focus()
        End If
    End Sub

#End Region

#Region " Menu "

    ''' <summary>
    ''' The lookup dialog returns its pick through modClavePlu; an empty value means nothing was
    ''' chosen. Setting txtPlu.Text also fires TextChanged, which filters the grid.
    ''' </summary>
    Private Sub mnuPlu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPlu.Click
        Dim frmIar_ConsultaPlus As New frmIar_ConsultaPlus
        frmIar_ConsultaPlus.ShowDialog()
        If modClavePlu = "" Then
            Me.txtPlu.Focus()
        Else
            txtPlu.Text = modClavePlu
            Call Leer_Plu()
            If bolExistePlu = True Then
                ErrorProv.SetError(txtPlu, "")
                Me.txtPlu.Focus()
            Else
                ErrorProv.SetError(txtPlu, "No existe plu")
                Me.txtPlu.Focus()
            End If

        End If
        If Len(txtPlu.Text) = txtPlu.MaxLength Then
            Me.txtPlu.Focus()
        End If

    End Sub

#End Region

#Region " Radio buttom "

    ''' <summary>
    ''' These three handlers carry no Handles clause; each one only reapplies the filter.
    ''' </summary>
    Private Sub radT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call Procesa_grid()
    End Sub

    Private Sub radC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call Procesa_grid()
    End Sub

    Private Sub radS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call Procesa_grid()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinding grdCdx to davCdx keeps the grid on the current view after the filter changes.
    ''' </summary>
    Private Sub Procesa_grid()

        Call Ejecuta_Proceso()
        grdCdx.DataSource = davCdx
        ' Totals are worked out again even when the filter leaves no row, so they drop to zero.
        Call Exhibe_totales()

    End Sub

    ''' <summary>
    ''' Only the PLU prefix reaches the filter. For example, "12" gives (aPlu LIKE '12*'), which
    ''' keeps 12, 120, 1234 and so on, and empty text gives an empty filter that shows every row.
    ''' PreparaStr doubles any single quote.
    ''' </summary>
    Private Sub Ejecuta_Proceso()

        strFilPlu = "(aPlu LIKE " & PreparaStr(txtPlu.Text & "*") & ")"
        strFilC = "(aSta = " & PreparaStr(1) & ")"
        strFilS = "(aSta <> " & PreparaStr(1) & ")"

        strFiltro = ""
        If txtPlu.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilPlu
            Else
                strFiltro = strFiltro & " AND " & strFilPlu
            End If
        End If

        davCdx.RowFilter = strFiltro

    End Sub

    ''' <summary>
    ''' Sums aNet, aCto, aIva and aCan over the rows visible through davCdx. It moves
    ''' grdCdx.CurrentRowIndex through each row, so the grid is left on the last row.
    ''' </summary>
    Private Sub Calcular_decTotImp()

        intReg = davCdx.Count.ToString
        decSubImp = 0
        decTotImp = 0
        decTotCto = 0
        decTotPlus = 0
        decTotIva = 0

        If davCdx.Count > 0 Then
            ' Each visible row needs numbers in aNet, aCto, aIva and aCan for the casts to
            ' Decimal.
            For intI = 1 To intReg
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = davCdx.Item(grdCdx.CurrentRowIndex)("aNet")
                decCto = davCdx.Item(grdCdx.CurrentRowIndex)("aCto")
                decIva = davCdx.Item(grdCdx.CurrentRowIndex)("aIva")
                decPlus = davCdx.Item(grdCdx.CurrentRowIndex)("aCan")
                decTotImp = decTotImp + decSubImp
                decTotIva = decTotIva + decIva
                decTotCto = decTotCto + decCto
                decTotPlus = decTotPlus + decPlus
            Next
        End If


        ' The margin is imports minus cost. decTotPor is cost as a share of imports, or its
        ' complement when position 167 of modVecCom is "1". For example, aNet 200 and aCto 50 give
        ' 25, or 75 with the flag. Zero imports give 0 instead of a division error.
        decTotDif = decTotImp - decTotCto

        If decTotImp = 0 Then
            decTotPor = 0
        Else
            decTotPor = (decTotCto / decTotImp) * 100
            If Mid(modVecCom, 167, 1) = "1" Then
                decTotPor = 100 - decTotPor
            End If
        End If


    End Sub

    Private Sub Inicializar_camposTxt()

        Me.txtPlu.Text = ""
        Me.lblPlu.Text = ""
        Me.ErrorProv.SetError(Me.txtPlu, "")

    End Sub

#Region " Data grid "

    ''' <summary>
    ''' A click on a cell selects the whole current row.
    ''' </summary>
    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click

        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(CType(grdCdx.CurrentRowIndex, Integer))
        End If

    End Sub

    ''' <summary>
    ''' A double click hands the row's aPos and aPlu back to the caller through module variables and
    ''' closes the form.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick

        If grdCdx.CurrentRowIndex <> -1 Then
            Call Asigna_campos()
            Me.Close()
        End If

    End Sub


    ''' <summary>
    ''' CurrentRowIndex indexes the filtered view, not the underlying table, so the keys come from
    ''' the row actually shown.
    ''' </summary>
    Private Sub Asigna_campos()

        modClavePos = davCdx.Item(Me.grdCdx.CurrentRowIndex)("aPos").ToString.Trim
        modClavePlu = davCdx.Item(Me.grdCdx.CurrentRowIndex)("aPlu").ToString.Trim

    End Sub

#End Region

    ''' <summary>
    ''' Looks up the trimmed txtPlu text in OpePlu on its own connection, opened and disposed here.
    ''' Blank text is sent as DBNull, which matches no row, so bolExistePlu stays False. The name is
    ''' read from column ordinal 1.
    ''' </summary>
    Private Sub Leer_Plu()
        Try
            bolExistePlu = False
            Me.lblPlu.Text = ""
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            strPlu = "SELECT * FROM OpePlu WHERE OpePlu_Plu = @Plu"
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Plu", ParametroStr(txtPlu.Text))
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader

            ' A name that cannot be read still counts as an existing PLU, with lblPlu left empty.
            If darPlu.HasRows = True Then
                If darPlu.Read Then
                    Try
                        Me.lblPlu.Text = darPlu.GetString(1).Trim
                    Catch ex As Exception
                    End Try
                    bolExistePlu = True
                End If
            End If

        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            If darPlu IsNot Nothing Then darPlu.Close()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()
        End Try

    End Sub

#Region " Refrescar Data Grid "

    ''' <summary>
    ''' Runs whatever query strCdx holds, so callers set it first. The grid is rebound to a new
    ''' DefaultView, and any earlier RowFilter does not carry over to it.
    ''' </summary>
    Private Sub Exhibe_Cdx()

        Try

            dasCdx.Clear()
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()

            dapCdx.SelectCommand = New SqlCommand(strCdx, cnnBDOpeCdx)
            dasCdx = New DataSet
            dapCdx.Fill(dasCdx, "tabCdx")
            datCdx = dasCdx.Tables("tabCdx")

            If Not dasCdx Is Nothing Then
                davCdx = New DataView
                davCdx = dasCdx.Tables("tabCdx").DefaultView
                grdCdx.DataSource = davCdx
            End If

        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try

        ' Printing is allowed only when the view has rows.
        If davCdx.Count > 0 Then
            ImprimirToolStripButton1.Enabled = True
        Else
            ImprimirToolStripButton1.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Grid totals come first. Then the vwVnc and vwAju views are summed whole, so those two
    ''' figures do not follow the PLU filter. Compute over an empty table yields DBNull, which fails
    ''' the Decimal conversion and is caught as 0.
    ''' </summary>
    Private Sub Exhibe_totales()

        Call Calcular_decTotImp()
        Call Leer_Vnc()
        Try
            decVnc = datVnc.Compute("SUM(aImp)", "")
        Catch Exc As Exception
            decVnc = 0
        End Try

        ' When modIvi is "1", the tax is taken out of decVnc; otherwise it is added on top. With
        ' modIva 16 and a sum of 116, the first case gives tax 16 and net 100. A sum of 100 in the
        ' second case gives tax 16 and leaves net 100.
        If modIvi = "1" Then
            decIvaVnc = decVnc - (decVnc / (1 + (modIva / 100)))
            decVnc = decVnc - decIvaVnc
        Else
            decIvaVnc = decVnc * (modIva / 100)
        End If
        ' The tax on vwVnc is added to the tax summed from the grid rows, and the total goes to
        ' the report as modDecIva.
        decTotIva = decTotIva + decIvaVnc
        Call Leer_Aju()
        Try
            decAju = datAju.Compute("SUM(aImp)", "")
        Catch Exc As Exception
            decAju = 0
        End Try

        Me.lblTot.Text = davCdx.Count.ToString
        Me.lblPlus.Text = Format(decTotPlus, "#,##0")
        Me.lblImp.Text = Format(decTotImp, "#,##0.00")
        Me.lblCto.Text = Format(decTotCto, "#,##0.0000")
        Me.lblDif.Text = Format(decTotDif, "#,##0.00")
        Me.lblPor.Text = Format(decTotPor, "##0.0")
        Me.lblAju.Text = Format(decAju, "#,##0.00")
        Me.lblVnc.Text = Format(decVnc, "#,##0.00")

    End Sub

#End Region

    ''' <summary>
    ''' Loads the query already placed in strPlus into davPlus. Unlike Exhibe_Cdx, it binds nothing
    ''' to the grid.
    ''' </summary>
    Private Sub Cargar_plus()

        Try

            dasPlus.Clear()
            cnnBDOpePlus.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlus.Open()

            dapPlus.SelectCommand = New SqlCommand(strPlus, cnnBDOpePlus)
            dasPlus = New DataSet
            dapPlus.Fill(dasPlus, "tabPlus")
            datPlus = dasPlus.Tables("tabPlus")

            If Not dasPlus Is Nothing Then
                davPlus = New DataView
                davPlus = dasPlus.Tables("tabPlus").DefaultView
            End If

        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPlus.Dispose()
            dasPlus.Dispose()
            cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Loads the whole of vwPos into davPos.
    ''' </summary>
    Private Sub Cargar_Pos()

        Try

            dasPos.Clear()
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            cnnBDOpePos.Open()

            strPos = "SELECT * FROM vwPos "
            dapPos.SelectCommand = New SqlCommand(strPos, cnnBDOpePos)
            dasPos = New DataSet
            dapPos.Fill(dasPos, "tabPos")
            datPos = dasPos.Tables("tabPos")

            If Not dasPos Is Nothing Then
                davPos = New DataView
                davPos = dasPos.Tables("tabPos").DefaultView
            End If

        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPos.Dispose()
            dasPos.Dispose()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Fills messages 0 to 7 of MsgErr; ValidaDesc uses message 0.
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

    ''' <summary>
    ''' Fails on empty text or text that starts with a space, beeping and showing message 0 on
    ''' txtDesc.
    ''' </summary>
    Private Function ValidaDesc() As Boolean

        If txtDesc.Text = "" Or Len(txtDesc.Text) = 0 Or Mid(txtDesc.Text, 1, 1) = Chr(32) Then
            Beep()
            ErrorProv.SetError(txtDesc, MsgErr(0))
            Return False
        End If

        ErrorProv.SetError(txtDesc, "")
        Return True

    End Function

    ''' <summary>
    ''' Turns a value into a quoted literal for DataView filter expressions. Blank or
    ''' whitespace-only input becomes the word NULL; otherwise quotes are doubled and the value
    ''' trimmed, so ab'c becomes 'ab''c'. Numbers passed in, such as 1, are converted to text first.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String

        If strValor.Trim = Nothing Then
            Return "NULL"
        End If

        strValor = Replace(strValor, "'", "''")
        Return "'" + strValor.Trim + "'"

    End Function

    ''' <summary>
    ''' Gives the value used for every SqlParameter here: DBNull for blank or whitespace-only text,
    ''' otherwise the trimmed text. Numeric fields are passed as text through CStr before reaching
    ''' it.
    ''' </summary>
    Private Function ParametroStr(ByVal strValor As String) As Object

        'Si el campo no trae valor, se envia null
        If strValor.Trim = Nothing Then
            Return DBNull.Value
        End If

        Return strValor.Trim

    End Function

    ''' <summary>
    ''' intMensaje selects the dialog to show. For case 1, the user's Yes/No answer is left in
    ''' Respuesta.
    ''' </summary>
    Private Sub Exhibe_mensaje()

        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select

    End Sub

    ''' <summary>
    ''' Empties OpeIar2 in one statement run through Actualiza_datosOpe, which opens and closes
    ''' cnnBDOpe itself.
    ''' </summary>
    Private Sub Borrar_TabRefTot()

        Try
            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)

            strDatos = strOpe
            Call Actualiza_datosOpe()

        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Runs strDatos with the given parameters on cnnBDOpe, which must already be open;
    ''' Calcular_Ventas keeps it open while it writes OpeVta. A failure shows a message and the
    ''' caller carries on with the next line.
    ''' </summary>
    Private Sub Actualiza_datos2(ByVal ParamArray prmDatos() As SqlParameter)

        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.Parameters.AddRange(prmDatos)
            cmdDatos.ExecuteNonQuery()
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        Finally
            cmdDatos.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Strips single quotes and trims. Blank input gives the text NULL.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String

        'Si el campo no trae valor, se almacena null
        If strValor.Trim = Nothing Then
            Return "NULL"
        End If

        strValor = Replace(strValor, "'", "")
        Return strValor.Trim

    End Function

    ''' <summary>
    ''' Opens cnnBDOpe, runs strDatos without parameters, shows the VB Err number and description on
    ''' failure, and closes the connection.
    ''' </summary>
    Private Sub Actualiza_datosOpe()

        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()

        Catch Exc As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Prices each loaded sale row from its recipe. The row count comes from davCdx and the rows
    ''' from the table, so this relies on Exhibe_Cdx having just reloaded an unfiltered, unsorted
    ''' view whose order matches the table. Both connections stay open for the whole loop, because
    ''' Leer_Rec and the recipe method do not open their own.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()

        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()

        For intI = 0 To davCdx.Count - 1

            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)

                ' The recipe key is "5" followed by the PLU, so aPlu 00123 looks up recipe 500123.
                strClaveRec = "5" & dr1.Item("aPlu")

                decCan = dr1.Item("aCan")
                decVta = dr1.Item("aImp")

                Call Leer_Rec()

                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0

                Call Calcular_CostoUnitarioReceta()

                ' Cost is unit cost times quantity sold; the margin is aImp minus that cost.
                ' Results go into the in-memory rows bound to the grid, and this method writes
                ' none of them to the database.
                dr1.Item("aCto") = decCtoUni * decCan
                dr1.Item("aDif") = decVta - (decCtoUni * decCan)

                ' As in Calcular_Porcentajes, used at Load, the percentage divides by aNet and
                ' follows position 167 of modVecCom. A zero or negative aNet gives 0 instead of a
                ' division error.
                If dr1.Item("aNet") <= 0 Then
                    dr1.Item("aPor") = 0
                Else
                    dr1.Item("aPor") = (dr1.Item("aCto") / dr1.Item("aNet")) * 100
                    If Mid(modVecCom, 167, 1) = "1" Then
                        dr1.Item("aPor") = 100 - dr1.Item("aPor")
                    End If
                End If
            Catch Exc As Exception
                MessageBox.Show(Exc.Message.ToString)
            End Try

        Next

        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()
        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()

    End Sub

    ''' <summary>
    ''' Reads the recipe header for strClaveRec on the already open cnnBDOpeRec. Ordinals 10 to 13
    ''' go to decPmi, decPreVta, decPorCto1 and decPorCto2, each falling back to 0 when it cannot be
    ''' read as Decimal.
    ''' </summary>
    Private Sub Leer_Rec()

        Try

            bolExisteRec = False
            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = @Cve"

            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            cmdRec.Parameters.AddWithValue("@Cve", ParametroStr(strClaveRec))
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)
            darRec = cmdRec.ExecuteReader

            If darRec.HasRows = True Then
                If darRec.Read Then
                    Try
                        decPmi = darRec.GetDecimal(10)
                    Catch Exc As Exception
                        decPmi = 0
                    End Try

                    Try
                        decPreVta = darRec.GetDecimal(11)
                    Catch Exc As Exception
                        decPreVta = 0
                    End Try
                    Try
                        decPorCto1 = darRec.GetDecimal(12)
                    Catch Exc As Exception
                        decPorCto1 = 0
                    End Try
                    Try
                        decPorCto2 = darRec.GetDecimal(13)
                    Catch Exc As Exception
                        decPorCto2 = 0
                    End Try

                    bolExisteRec = True
                End If
            End If
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString)
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            darRec.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Adds the cost of every vwCdx line of recipe strClaveRec into the three accumulators, then
    ''' sets decCtoUni. Each line costs aVol × (1 + aPde/100) × unit price. The unit price is the
    ''' basic item's cost divided by decFr when aIns starts with "4", and aPan otherwise; for
    ''' example, aVol 2, aPde 10 and aPan 5 give 11. Keys starting 5 to 9 add nothing.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()

        Try
            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = @Cve"
            dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            dapCdxPru.SelectCommand.Parameters.AddWithValue("@Cve", ParametroStr(strClaveRec))
            dasCdxPru = New DataSet
            dapCdxPru.Fill(dasCdxPru, "tabCdxPru")
            datCdxPru = dasCdxPru.Tables("tabCdxPru")

            If Not dasCdxPru Is Nothing Then
                davCdxPru = New DataView
                davCdxPru = dasCdxPru.Tables("tabCdxPru").DefaultView

                decCtoRec = 0

                For intJ = 0 To davCdxPru.Count - 1
                    Try


                        dr2 = dasCdxPru.Tables("tabCdxPru").Rows(intJ)
                        ' A missing or unreadable aPde counts as no surcharge.
                        Try
                            decPde = dr2.Item("aPde")
                        Catch Exc As Exception
                            decPde = 0
                        End Try

                        If Mid(dr2.Item("aIns"), 1, 1) = "4" Then
                            strClaveBas = dr2.Item("aIns")
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            decFr = 1
                            ' decFr is reset to 1 first, so it stays 1 when OpeBas has no row for
                            ' the key.
                            Call Leer_decFr()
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
                            ' A line whose aVol or aPan cannot be used as a number is passed over
                            ' without a message.
                            Try
                                decCto = dr2.Item("aVol") * (1 + (decPde / 100)) * dr2.Item("aPan")
                                Select Case Val(Mid(dr2.Item("aIns"), 1, 1))

                                    Case 0, 1, 4
                                        decCtoMap = decCtoMap + decCto
                                    Case 2
                                        decCtoMao = decCtoMao + decCto
                                    Case 3
                                        decCtoEqu = decCtoEqu + decCto
                                End Select
                            Catch Exc As Exception

                            End Try

                        End If
                    Catch Exc As Exception
                        MessageBox.Show(Exc.Message.ToString)
                    End Try
                Next

                ' The unit cost is the direct cost plus three surcharges: decPmi percent and
                ' modDecUsoHer percent of decCtoMao, and modDecInd percent of decCtoMap. With Map
                ' 10, Mao 4, Equ 1, decPmi 25, modDecUsoHer 5 and modDecInd 10, that is 15 + 1 +
                ' 0.2 + 1 = 17.2.
                decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                decmanInt = decCtoMao * (decPmi / 100)
                decUsoHer = decCtoMao * (modDecUsoHer / 100)
                decCtoInd = decCtoMap * (modDecInd / 100)

                decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decmanInt + decUsoHer + decCtoInd

            End If

        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString)
        Finally
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Reads the divisor for basic item strClaveBas from ordinal 9 of OpeBas, on cnnBDOpe, which it
    ''' opens and disposes itself. An unreadable value gives 1. A stored zero is kept as is, and the
    ''' division in the caller then raises an error that the caller's per-line Try reports.
    ''' </summary>
    Private Sub Leer_decFr()

        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = @Cve"

            cmdBas = New SqlCommand(strBas, cnnBDOpe)
            cmdBas.Parameters.AddWithValue("@Cve", ParametroStr(strClaveBas))
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpe)
            darBas = cmdBas.ExecuteReader

            If darBas.HasRows = True Then
                If darBas.Read Then
                    Try
                        decFr = darBas.GetDecimal(9)
                    Catch Exc As Exception
                        decFr = 1
                    End Try

                End If
            End If
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString)
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Finds the terminal-and-PLU key strClave in OpeIar on the cnnBDOpeIar connection opened by
    ''' Calcular_Ventas. It sets strNumAlm from ordinal 3, and strNumAlm falls back to "001" when no
    ''' row or value is found.
    ''' </summary>
    Private Sub Leer_TabRef()

        Try
            strNumAlm = "001"
            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = @Cve"

            cmdIar = New SqlCommand(strIar, cnnBDOpeIar)
            cmdIar.Parameters.AddWithValue("@Cve", ParametroStr(strClave))
            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpeIar)
            darIar = cmdIar.ExecuteReader

            If darIar.HasRows = True Then
                If darIar.Read Then
                    Try
                        strNumAlm = darIar.GetString(3)
                    Catch Exc As Exception
                        strNumAlm = "001"
                    End Try

                    bolExisteIar = True
                End If
            End If
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString)
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds OpeVta from Order1.que. OpeVta is emptied first so the sums do not add onto an
    ''' earlier run, the file is pre-read for its date and line count, and then each line is parsed
    ''' from fixed character positions. Only lines with "1" at position 9, no "V" at 30 and no "9"
    ''' at 31 are kept.
    ''' </summary>
    Private Sub Calcular_Ventas()
        Call Borrar_Ventas()

        'Leer los registros de Order1
        Call Calcular_registrosOrder1()
        ChDir(strPathOrder)

        Try

            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()

            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input)

            intI = 0
            decTotVta = 0
            decTotPlu = 0

            ' Any error while parsing or writing one line is swallowed, and that line is skipped.
            Do While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1

                'Procesar los registros de diferente terminal
                If Mid(strLinea, 9, 1) = "1" Then
                    If Mid(strLinea, 30, 1) <> "V" Then

                        If Mid(strLinea, 31, 1) <> "9" Then

                            strNumPlu = Mid(strLinea, 31, 5)
                            Try
                                Try
                                    ' Mid returns empty text past the end of a short line. The
                                    ' range checks that follow then force the local to "1" and the
                                    ' terminal to "05"; for example, a terminal field of 12 is
                                    ' also replaced by 05.
                                    strLocal = Mid(strLinea, 111, 1)
                                Catch ex As Exception
                                    strLocal = "1"
                                End Try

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

                                ' The quantity comes from positions 61 to 68 when position 66
                                ' holds a decimal point, and from the single character at 29
                                ' otherwise. Val reads the leading number and gives 0 for
                                ' non-numeric text.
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

                                ' An "m" at position 80 keeps the line only when position 45 also
                                ' holds "m"; lines without that "m" are always kept.
                                If Mid(strLinea, 80, 1) = "m" Then
                                    If Mid(strLinea, 45, 1) = "m" Then
                                        Call Crear_PluVta()
                                    End If
                                Else
                                    Call Crear_PluVta()
                                End If
                            Catch Exc As Exception
                            End Try


                        End If
                    End If
                End If

            Loop

        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        Finally
            FileClose(3)
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()
            cnnBDOpeIar.Close()
            cnnBDOpeIar.Dispose()

        End Try

        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' The key is the two-character terminal followed by the five-character PLU, for example 05 and
    ''' 00123 give 0500123. Totals are reset before Leer_PluVta, so a key not yet in OpeVta starts
    ''' from zero and an existing one adds this line's quantity and amount to what is stored.
    ''' </summary>
    Private Sub Crear_PluVta()

        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        Call Leer_TabRef()

        decTotPlu = 0
        decTotVta = 0
        Call Leer_PluVta()


        decTotPlu = decTotPlu + decSubPlu
        decTotVta = decTotVta + decSubVta

        Call Grabar_PluVta()

    End Sub

    ''' <summary>
    ''' Empties OpeVta so that Crear_PluVta accumulates only this file's lines.
    ''' </summary>
    Private Sub Borrar_Ventas()

        Try

            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)

            strDatos = strOpe
            Call Actualiza_datosOpe()

        Catch Exc As Exception

            MessageBox.Show(Exc.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Counts the lines of Order1.que into intReg and intMax and takes the sales date from
    ''' positions 41 to 46 of the first line. A missing or unreadable file leaves the count at 0 and
    ''' the date at today.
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

        Catch Exc1 As Exception

        Finally
            FileClose(1)
        End Try

        intMax = intReg

        Try
            If strFecVta = "" Then
                datFecVta = Today
            Else
                ' Characters 1 to 2 are the month, 3 to 4 the day and 5 to 6 a two-digit year,
                ' which DateSerial maps to 2000–2029 for 00–29 and to 1930–1999 otherwise. Invalid
                ' parts fall back to today.
                datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), Val(Mid(strFecVta, 1, 2)), Val(Mid(strFecVta, 3, 2)))
            End If
        Catch Exc2 As Exception
            datFecVta = Today
        End Try


    End Sub

    ''' <summary>
    ''' Reads the stored quantity (ordinal 5) and amount (ordinal 6) for key strCve on the
    ''' cnnBDOpePlu connection opened by Calcular_Ventas. It reuses bolExistePlu, which
    ''' Grabar_PluVta then reads to choose between update and insert.
    ''' </summary>
    Private Sub Leer_PluVta()

        Try

            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = @Cve"

            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Cve", ParametroStr(strCve))
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader

            If darPlu.HasRows = True Then
                If darPlu.Read Then
                    Try
                        decTotPlu = darPlu.GetDecimal(5)
                    Catch Exc As Exception
                        decTotPlu = 0
                    End Try
                    Try
                        decTotVta = darPlu.GetDecimal(6)
                    Catch Exc As Exception
                        decTotVta = 0
                    End Try

                    bolExistePlu = True
                End If
            End If

        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Writes the accumulated totals for strCve: an UPDATE when Leer_PluVta found the row,
    ''' otherwise an INSERT. The INSERT gives no column list, so its eight values must stay in
    ''' OpeVta's column order.
    ''' </summary>
    Private Sub Grabar_PluVta()

        Try

            If bolExistePlu = True Then

                'Si existe el registro, actualiza los valores correspondientes
                strCdc = "UPDATE OpeVta SET " _
                    & "OpeVta_Can = @Can" _
                     & " ,OpeVta_Imp = @Imp" _
                     & " WHERE OpeVta_Cve = @Cve"

                dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)

                strDatos = strCdc
                Call Actualiza_datos2(New SqlParameter("@Can", ParametroStr(CStr(decTotPlu))), _
                    New SqlParameter("@Imp", ParametroStr(CStr(decTotVta))), _
                    New SqlParameter("@Cve", ParametroStr(strCve)))

            Else

                strCdc = "INSERT INTO OpeVta VALUES (" _
                    & "@Cve," _
                    & "@Pos," _
                    & "@Plu," _
                    & "@Loc," _
                    & "@Alm," _
                    & "@Can," _
                    & "@Imp," _
                    & "@NumLoc" _
                    & ")"

                dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)

                strDatos = strCdc
                Call Actualiza_datos2(New SqlParameter("@Cve", ParametroStr(strCve)), _
                    New SqlParameter("@Pos", ParametroStr(strTPos)), _
                    New SqlParameter("@Plu", ParametroStr(strNumPlu)), _
                    New SqlParameter("@Loc", ParametroStr(strLocal)), _
                    New SqlParameter("@Alm", ParametroStr(strNumAlm)), _
                    New SqlParameter("@Can", ParametroStr(CStr(decTotPlu))), _
                    New SqlParameter("@Imp", ParametroStr(CStr(decTotVta))), _
                    New SqlParameter("@NumLoc", ParametroStr(modNumLoc)))

            End If

        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            dapCdc.Dispose()

        End Try


    End Sub

    ''' <summary>
    ''' The date comes from ordinal 68 of OpePrm row strClavePrm. When the row or value is missing,
    ''' today's date is kept.
    ''' </summary>
    Private Sub Leer_FechaVta2()
        'Asigna datFecVta con la fecha de venta

        Try

            datFecVta = Today.Date

            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = @Cve"

            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            cmdOpe.Parameters.AddWithValue("@Cve", ParametroStr(strClavePrm))
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader

            If darOpe.HasRows = True Then
                If darOpe.Read Then

                    Try
                        datFecVta = darOpe.GetDateTime(68)
                    Catch ex As Exception
                        datFecVta = Today.Date
                    End Try

                End If
            End If

        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Loads the whole of vwVnc into datVnc for the sum in Exhibe_totales.
    ''' </summary>
    Private Sub Leer_Vnc()

        Try

            dasVnc.Clear()
            cnnBDOpeVnc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeVnc.Open()

            strVnc = "SELECT * FROM vwVnc"
            dapVnc.SelectCommand = New SqlCommand(strVnc, cnnBDOpeVnc)
            dasVnc = New DataSet
            dapVnc.Fill(dasVnc, "tabVnc")
            datVnc = dasVnc.Tables("tabVnc")

            If Not dasVnc Is Nothing Then
                davVnc = New DataView
                davVnc = dasVnc.Tables("tabVnc").DefaultView
            End If

        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapVnc.Dispose()
            dasVnc.Dispose()
            cnnBDOpeVnc.Close()
            cnnBDOpeVnc.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Loads the whole of vwAju into datAju for the sum in Exhibe_totales.
    ''' </summary>
    Private Sub Leer_Aju()

        Try

            dasAju.Clear()
            cnnBDOpeAju.ConnectionString = modstrcnnBDOpe
            cnnBDOpeAju.Open()

            strAju = "SELECT * FROM vwAju"
            dapAju.SelectCommand = New SqlCommand(strAju, cnnBDOpeAju)
            dasAju = New DataSet
            dapAju.Fill(dasAju, "tabAju")
            datAju = dasAju.Tables("tabAju")

            If Not dasAju Is Nothing Then
                davAju = New DataView
                davAju = dasAju.Tables("tabAju").DefaultView
            End If

        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapAju.Dispose()
            dasAju.Dispose()
            cnnBDOpeAju.Close()
            cnnBDOpeAju.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Rewrites aPor for each visible row as aCto over aNet in percent, or its complement under the
    ''' position-167 flag. A missing aCto counts as 0, and aNet at or below 0 gives 0. A row whose
    ''' aNet cannot be read shows a message and keeps its old aPor.
    ''' </summary>
    Private Sub Calcular_Porcentajes()

        For intJ = 0 To davCdx.Count - 1

            Try

                decNet = davCdx.Item(intJ)("aNet")
                davCdx.Item(intJ)("aNet") = decNet

                Try
                    decCto = davCdx.Item(intJ)("aCto")
                Catch EXc As Exception
                    decCto = 0
                End Try

                If decNet <= 0 Then
                    decPor = 0
                Else
                    decPor = (decCto / decNet) * 100
                    If Mid(modVecCom, 167, 1) = "1" Then
                        decPor = 100 - decPor
                    End If

                End If
                davCdx.Item(intJ)("aPor") = decPor
            Catch Exc As Exception
                MessageBox.Show(Exc.Message.ToString)
            End Try

        Next

    End Sub

#Region " barra de herramientas "

    ''' <summary>
    ''' Reloads the grid and totals with the filter cleared. Unlike Load, it does not recompute
    ''' aPor, so that column keeps what vwVtaPlu returns.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Call Inicializar_camposTxt()
        strCdx = "SELECT * FROM vwVtaPlu ORDER BY aPlu"
        Call Exhibe_Cdx()

        Call Exhibe_totales()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        txtPlu.Focus()

    End Sub

    ''' <summary>
    ''' The order is fixed: rebuild OpeVta from the file, reload vwVtaPlu so the grid sees it, price
    ''' every row, then total.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        Call Calcular_Ventas()
        strCdx = "SELECT * FROM vwVtaPlu ORDER BY aPlu"
        Call Exhibe_Cdx()
        Call Calcular_CostoDeVenta()

        Call Exhibe_totales()

    End Sub

    ''' <summary>
    ''' Hands the report its data through module-level variables: the current, possibly filtered,
    ''' davCdx, the totals and the tax figures. mStaPv mirrors the position-167 flag. After the
    ''' dialog closes, the action is logged through Registra_seguridad.
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        modRep = 7
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If txtPlu.Text <> "" Then
            modFiltros = modFiltros & "  " & txtPlu.Text & " " & lblPlu.Text.Trim & ","
        End If
        modAju = lblAju.Text
        mTipRep = "0"
        modPorc = decTotPor

        modPorc = decTotPor
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc

        modDataView = davCdx

        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If

        Dim FrmIar_ImpReportes As New frmIar_ImpReportes
        FrmIar_ImpReportes.ShowDialog()

        'Datos para el registro de seguridad
        strTipo = "R"
        strActividad = "Reporte: " & "Venta de Plus."
        Call Registra_seguridad()

        System.Windows.Forms.Cursor.Current = Cursors.Default
        txtPlu.Focus()

    End Sub

#End Region

End Class
End Namespace
