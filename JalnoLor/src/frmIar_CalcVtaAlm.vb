' Windows form that shows a day's sales grouped by plu and almacen, with cost, margin percentage
' and totals, and can rebuild the sales table from a fixed-width order file. On load it reads the
' sale date from OpePrm, fills davCdx from a grouped query, derives per-row percentages and unit
' costs, then sums the filtered view into the total labels. The Calcular button runs
' Calcular_Ventas, Exhibe_Cdx, Calcular_CostoDeVenta, Ejecuta_Proceso and Exhibe_totales in that
' order, because each step reads state the previous one leaves in class fields. Selections and
' report parameters leave the form through module-level variables such as modClavePlu, modDataView
' and modFiltros.
Imports System.Security.Cryptography
Imports System.Text
Imports System.Data.SqlClient
Imports System.Math
Imports CrystalDecisions

Namespace JalnoLor
Public Class frmIar_CalcVtaAlm
    Inherits System.Windows.Forms.Form
    Dim claExhibeLogo As New claseExhibeLogo
    ''' <summary>
    ''' Each SqlConnection serves one query path. cnnBDOpePlu, cnnBDOpeIar, cnnBDOpeRec and
    ''' cnnBDOpeCdxPru, and cnnBDOpe for Actualiza_datos2, are opened by a calling routine and then
    ''' used by helper readers that never open them, so those helpers work only inside that caller.
    ''' </summary>
    Dim cnnBDOpe As New SqlConnection
    Dim cnnBDOpePos As New SqlConnection
    Dim cnnBDOpeLoc As New SqlConnection
    Dim cnnBDOpePlu As New SqlConnection
    Dim cnnBDOpeVnc As New SqlConnection
    Dim cnnBDOpeAju As New SqlConnection
    Dim cnnBDOpeRec As New SqlConnection
    Dim cnnBDOpeBas As New SqlConnection
    Dim cnnBDOpePlus As New SqlConnection
    Dim cnnBDOpeAlm As New SqlConnection
    Dim cnnBDOpeIar As New SqlConnection
    Dim cnnBDOpeCdx As New SqlConnection
    Dim cnnBDOpeCdc As New SqlConnection
    Dim cnnBDOpeCdxPru As New SqlConnection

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

    Dim dapVnc As New SqlDataAdapter
    Dim dasVnc As New DataSet
    Dim cmdVnc As New SqlCommand
    Dim strVnc As String
    Dim davVnc As New DataView
    Dim datVnc As New DataTable
    Dim darVnc As SqlDataReader

    Dim dapAju As New SqlDataAdapter
    Dim dasAju As New DataSet
    Dim cmdAju As New SqlCommand
    Dim strAju As String
    Dim davAju As New DataView
    Dim datAju As New DataTable
    Dim darAju As SqlDataReader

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

    Dim dapCdx As New SqlDataAdapter
    Dim cmdCdx As New SqlCommand
    Dim darCdx As SqlDataReader
    Dim dasCdx As New DataSet
    Dim strCdx As String
    ''' <summary>
    ''' davCdx, the view over table tabCdx, is the form's central state: the grid is bound to it,
    ''' the filter is applied to it, and totals, percentages and the report all read from it.
    ''' </summary>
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
    Dim strOpe As String
    Dim strDatos As String
    Dim cmdDatos As New SqlCommand

    Dim claCtoBas As New claseCostoBasico

    ''' <summary>
    ''' dr1 and dr2 hold the current row of the sales table and of the recipe-component table while
    ''' the cost loops run.
    ''' </summary>
    Dim dr1 As DataRow
    Dim dr2 As DataRow

    Dim bolExisteSel As Boolean
    Dim intMensaje As Integer
    Dim Respuesta As Object
    Dim bolError As Boolean

    Dim bolExistePos As Boolean
    Dim bolExistePlu As Boolean
    Dim bolExisteAlm As Boolean
    Dim bolExisteIar As Boolean
    Dim bolExisteLoc As Boolean

    Dim strTemporal As String
    Dim strVecPos As String
    Dim strClave As String
    Dim strCvePlu As String
    Dim strPosX As String
    Dim strPluX As String
    Dim strAlmX As String
    Dim strCveX As String
    Dim strLocal As String

    Dim strFilT As String
    Dim strFilC As String
    Dim strFilS As String
    ''' <summary>
    ''' MsgErr has eleven slots; Msg_Error fills indexes 0 to 7.
    ''' </summary>
    Dim MsgErr(10) As String
    Dim intI As Integer
    Dim intJ As Integer
    Dim intCve As Integer
    Dim strPrm As String
    ''' <summary>
    ''' Key of the single OpePrm row that Leer_FechaVta2 reads the sale date from.
    ''' </summary>
    Dim strClavePrm As String = "0001"
    ''' <summary>
    ''' Mid(CurDir(), 1, 2) keeps only the drive of the current directory, so with a current
    ''' directory on drive C the folder is "C:\TrfIar"; the order file and the POS-B marker are
    ''' looked for there.
    ''' </summary>
    Dim strPathOrder As String = Mid(CurDir(), 1, 2) & "\TrfIar"
    ''' <summary>
    ''' Fixed-width order file that is read twice per calculation: once to count lines and take the
    ''' date, once to build OpeVta.
    ''' </summary>
    Dim strOrder1 As String = "Order1.que"

    ''' <summary>
    ''' Set on load; Calcular_Ventas exits at once while it is False.
    ''' </summary>
    Dim bolExistePosb As Boolean

    Dim strPluToCsv As String = "PLUtoCSV.csv"

    Dim proLoc As New Process

    Dim strLinea As String
    Dim strNumPlu As String
    Dim strNomPlu As String
    Dim strNcoPlu As String
    Dim decPr1Plu As Decimal
    Dim decPr2Plu As Decimal
    Dim decPr3Plu As Decimal

    Dim intK As Integer
    Dim intLinea As Integer
    Dim intReg As Integer
    Dim intMax As Integer

    Dim strPF As String

    Dim strPathWget As String
    Dim str1 As String
    Dim str2 As String
    Dim strPathCalc As String

    Dim strDirSie As String = "\Software Ejemplo"
    Dim strFue As String
    Dim strDes As String
    Dim strPathPos As String = "\Pos"

    Dim strClaveRec As String
    Dim strClaveBas As String

    Dim strFiltro As String
    Dim strFilPos As String
    Dim strFilPlu As String
    Dim strFilAlm As String
    Dim strFilLoc As String

    ''' <summary>
    ''' Filled from the current recipe row by Leer_Rec; decPmi is the percentage applied to
    ''' decCtoMao in Calcular_CostoUnitarioReceta.
    ''' </summary>
    Dim decPmi As Decimal
    Dim decPreVta As Decimal
    Dim decPorCto1 As Decimal
    Dim decPorCto2 As Decimal

    ''' <summary>
    ''' Cost accumulators for one recipe; Calcular_CostoDeVenta zeroes them before each
    ''' Calcular_CostoUnitarioReceta call, which only adds into them.
    ''' </summary>
    Dim decCtoMap As Decimal
    Dim decCtoMao As Decimal
    Dim decCtoEqu As Decimal
    Dim decCtoDir As Decimal
    Dim decmanInt As Decimal
    Dim decUsoHer As Decimal
    Dim decCtoInd As Decimal
    Dim decCtoUni As Decimal
    Dim decCtoRec As Decimal

    Dim decPde As Decimal
    Dim decCto As Decimal
    Dim decCtoBas As Decimal
    Dim decFr As Decimal

    Dim intRec As Integer
    Dim bolExisteRec As Boolean
    Dim strClavePos As String
    Dim strTPos As String
    Dim strCve As String
    Dim strNumAlm As String
    Dim strFecVta As String
    Dim strFechag As String
    Dim strTip As String
    Dim datFecVta As Date
    Dim intLoc As Integer
    Dim intHor As Integer


    Dim decSubPlu As Decimal
    Dim decTotPlu As Decimal

    Dim decSubVta As Decimal
    Dim decTotVta As Decimal

    Dim decSubImp As Decimal
    Dim decTotImp As Decimal
    Dim decTotPlus As Decimal

    Dim decPlus As Decimal

    Dim decDif As Decimal
    Dim decPor As Decimal

    Dim decCan As Decimal
    Dim decVta As Decimal
    Dim decTotCto As Decimal
    Dim decTotDif As Decimal
    Dim decTotPor As Decimal
    Dim decNet As Decimal

    Dim decVnc As Decimal
    Dim decTotIva As Decimal
    Dim decIvaVnc As Decimal

    Dim decAju As Decimal
    Dim decIva As Decimal

    Dim claRegSeg As New claseRegistraSeguridad

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmPru_AltTabRef_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Cleared so a caller reading modClavePos after the form closes sees an empty key unless a
        ' row was double-clicked.
        modClavePos = ""

        strPos = ""
        Msg_Error()

        ' In mode 0 the Calcular step is allowed only when position 137 of modVecCom is "1" or the
        ' POS-B marker exists under strPathOrder; Dir$ returns an empty string when the file is
        ' absent. Mode 1 always allows it.
        Select Case mMet
            Case 0
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If Dir$(strPathOrder & "\POS-B") = "" Then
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
        ' modStaRep = 1 hides the Calcular button, leaving the form for viewing and printing.
        If modStaRep = 1 Then
            CalcularToolStripButton.Visible = False
        End If
        Inicializar_camposTxt()

        ' Must run before the caption and label below, which show the date it sets; it falls back
        ' to today when OpePrm has no usable value.
        Leer_FechaVta2()

        strFechag = Format(datFecVta.Date, "yyyyMMdd")

        grdCdx.CaptionText = "VENTA  DE  PLUS  POR  LOCALIZACION,    DEL  DIA  " & datFecVta.ToShortDateString

        lblFecVta.Text = datFecVta.ToShortDateString

        strCdx = "SELECT * FROM vwVtaAlm ORDER BY aAlm, aPlu"
        ' Only this second assignment takes effect at load: it groups vwVta by plu, almacen and
        ' aTip with their descriptions, summing the amounts, and adds aCtoUni and aDscNet as zero
        ' columns that Calcular_Porcentajes fills afterwards.
        strCdx = "SELECT TOP (100) PERCENT aAlm, aDal, aPlu, aDpl, SUM(aCan) AS aCan, SUM(aImp) AS aImp, SUM(aCto) AS aCto, SUM(aDif) AS aDif, SUM(aPor) AS aPor, aTip, aDti, SUM(aAju) AS aAju, SUM(aIva) AS aIva, SUM(aNet) AS aNet, SUM(aCob) AS aCob, SUM(aCaj) AS aCaj, 0.0000 AS aCtoUni, 0.00 AS aDscNet FROM vwVta GROUP BY aPlu, aDpl, aAlm, aDal, aTip, aDti ORDER BY aAlm, aPlu "

        Exhibe_Cdx()

        ' Needs the rows Exhibe_Cdx just loaded; it writes aPor, aCtoUni and aDscNet into the view
        ' in place before the totals are shown.
        Calcular_Porcentajes()

        Exhibe_totales()

        txtPlu.Focus()

        ' Mode 1 runs unattended: it prints the report with the values computed above and closes
        ' the form from within Load.
        Select Case mMet
            Case 0

            Case 1
                Imprimir_reporte()
                Me.Close()
        End Select

        ' mGrd is assigned before ResizeGrid is called, as that call takes no grid argument.
        Dim claResize As New claseResizeForm
        claResize.ResizeForm(Me, mWidht, mHeight)

        mGrd = grdCdx
        claResize.ResizeGrid()

        Me.CenterToScreen()

        Dim clalogo As New claseLogoSierra
        clalogo.clase_ExhibeLogo()
        ' Failures loading the logo or the icon are ignored so the form still opens without them.
        Try
            PicLogo.Image = clalogo.clase_picLogo1c
        Catch ex As Exception

        End Try

        Try
            Me.Icon = clalogo.clase_icon
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    End Sub

    ''' <summary>
    ''' Every keystroke re-filters the grid by plu prefix and recomputes the totals.
    ''' </summary>
    Private Sub txtPlu_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPlu.TextChanged
        Procesa_grid()
    End Sub

    Private Sub txtPlu_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyDown
        ' Enter or Down arrow validates the typed plu against OpePlu and marks the box when no row
        ' matches; once the box is full, focus moves to the almacen box.
        If e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            Leer_Plu()
            If bolExistePlu Then
                Procesa_grid()
                ErrorProv.SetError(txtPlu, "")
                txtPlu.Focus()
            Else
                ErrorProv.SetError(txtPlu, "No existe plu")
                txtPlu.Focus()
            End If

            If Len(txtPlu.Text) = txtPlu.MaxLength Then
                txtAlm.Focus()
            End If

        End If

    End Sub

    Private Sub txtPlu_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPlu.KeyPress
        ' Enter, Tab and Esc are swallowed so they never reach the TextBox; other keys pass only
        ' if they are digits or control characters, so letters and punctuation never enter the
        ' box.
        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Or e.KeyChar = Chr(27) Then
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtPlu_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtPlu.Focus()
        End If
    End Sub

    Private Sub txtAlm_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlm.TextChanged
        ' Partial input neither looks up nor re-filters; only a full-length key does, and the grid
        ' is filtered only when that key exists in OpeAlm.
        If Len(txtAlm.Text) = txtAlm.MaxLength Then
            Leer_Alm()
            If bolExisteAlm Then
                Procesa_grid()
                ErrorProv.SetError(txtAlm, "")
                txtAlm.Focus()
            Else
                ErrorProv.SetError(txtAlm, "No existe el almacen")
                txtAlm.Focus()
            End If
        End If
    End Sub

    Private Sub txtAlm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyDown
        If e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            ' Left-pads the code with zeros to three characters, so "7" becomes "007"; assigning
            ' Text raises TextChanged, which performs the lookup when that length equals
            ' MaxLength.
            If Len(txtAlm.Text) <> 0 Then
                txtAlm.Text = StrDup(3 - Len(txtAlm.Text), "0") & txtAlm.Text
            Else
                txtAlm.Focus()
            End If
        End If
    End Sub

    Private Sub txtAlm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlm.KeyPress
        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Or e.KeyChar = Chr(27) Then
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtAlm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyUp
        ' Up or Esc returns focus to the plu box.
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtPlu.Focus()
        End If
    End Sub

    Private Sub mnuPlu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPlu.Click
        ' The lookup dialog reports its choice through modClavePlu; an empty value means nothing
        ' was picked. Assigning txtPlu.Text also raises TextChanged, which re-filters the grid.
        Dim frmP As New frmIar_ConsultaPlus
        frmP.ShowDialog()
        If modClavePlu = "" Then
            txtPlu.Focus()
        Else
            txtPlu.Text = modClavePlu
            Leer_Plu()
            If bolExistePlu Then
                ErrorProv.SetError(txtPlu, "")
                txtAlm.Focus()
            Else
                ErrorProv.SetError(txtPlu, "No existe plu")
                txtPlu.Focus()
            End If
        End If
        If Len(txtPlu.Text) = txtPlu.MaxLength Then
            txtAlm.Focus()
        End If
    End Sub

    Private Sub mnuAlm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAlm.Click
        ' Llama a la forma frmIar_ConsultaAlmacen
        Dim frmA As New frmIar_ConsultaAlmacen
        ' Same pattern through modClaveAlm; the TextChanged handler then does the lookup and the
        ' filtering.
        frmA.ShowDialog()
        If modClaveAlm = "" Then
            txtAlm.Focus()
        Else
            txtAlm.Text = modClaveAlm
            txtPlu.Focus()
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
    ''' Totals are recomputed only when the grid has a current row, so a filter that matches nothing
    ''' leaves the previous totals on screen.
    ''' </summary>
    Private Sub Procesa_grid()
        Ejecuta_Proceso()

        grdCdx.DataSource = davCdx

        If grdCdx.CurrentRowIndex <> -1 Then
            Exhibe_totales()
        End If
    End Sub

    Private Sub Ejecuta_Proceso()

        ' PreparaStr quotes the text with a trailing *, so typing 12 gives (aPlu LIKE '12*'), a
        ' prefix match in DataView filter syntax.
        strFilPlu = "(aPlu LIKE " & PreparaStr(txtPlu.Text & "*") & ")"
        strFilAlm = "(aAlm LIKE " & PreparaStr(txtAlm.Text & "*") & ")"

        strFilC = "(aSta = " & PreparaStr(1) & ")"
        strFilS = "(aSta <> " & PreparaStr(1) & ")"

        strFiltro = ""

        ' Each non-empty box adds its clause, joined by AND; with both boxes empty the filter is
        ' an empty string and the view shows every row.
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

        davCdx.RowFilter = strFiltro


    End Sub

    ''' <summary>
    ''' Walks the filtered view by moving grdCdx.CurrentRowIndex, so the grid must be bound to
    ''' davCdx, and it is left on the last row. Amounts are taken from aNet, not aImp, and intReg is
    ''' overwritten here.
    ''' </summary>
    Private Sub Calcular_decTotImp()
        intReg = CInt(davCdx.Count.ToString)

        decSubImp = 0
        decTotImp = 0
        decTotCto = 0
        decTotPlus = 0
        decTotIva = 0

        If davCdx.Count > 0 Then
            For intI = 1 To intReg
                grdCdx.CurrentRowIndex = intI - 1

                decSubImp = davCdx(grdCdx.CurrentRowIndex).Item("aNet")
                decIva = davCdx(grdCdx.CurrentRowIndex).Item("aIva")

                decCto = davCdx(grdCdx.CurrentRowIndex).Item("aCto")
                decPlus = davCdx(grdCdx.CurrentRowIndex).Item("aCan")

                decTotImp = decTotImp + decSubImp
                decTotIva = decTotIva + decIva

                decTotCto = decTotCto + decCto
                decTotPlus = decTotPlus + decPlus

            Next
        End If

        ' Example: net 200 and cost 50 give 25; when position 167 of modVecCom is "1" the
        ' complement 75 is kept instead. A zero net gives 0 rather than a division.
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

    ''' <summary>
    ''' Clears both filter boxes, their description labels and their error marks.
    ''' </summary>
    Private Sub Inicializar_camposTxt()
        txtPlu.Text = ""
        lblPlu.Text = ""
        txtAlm.Text = ""
        lblAlm.Text = ""
        ErrorProv.SetError(txtPlu, "")
        ErrorProv.SetError(txtAlm, "")
    End Sub

    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If
    End Sub

    ''' <summary>
    ''' Double-click hands the selected row back through module variables and closes, so the form
    ''' also works as a picker.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()

            Me.Close()
        End If
    End Sub

    Private Sub Asigna_campos()

        ' The grouped load query has no aPos column, so modClavePos is filled only when the
        ' current source provides it; otherwise it keeps the empty value set on load.
        If davCdx.Table.Columns.Contains("aPos") Then modClavePos = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPos").ToString.Trim
        modClavePlu = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPlu").ToString.Trim

    End Sub
    ''' <summary>
    ''' Looks up the typed plu in OpePlu, shows the second column in lblPlu and sets bolExistePlu.
    ''' It opens and disposes cnnBDOpePlu itself, unlike Leer_PluVta, which uses that connection
    ''' while Calcular_Ventas holds it open.
    ''' </summary>
    Private Sub Leer_Plu()
        Try
            bolExistePlu = False
            lblPlu.Text = ""
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe

            cnnBDOpePlu.Open()

            strPlu = "SELECT * FROM OpePlu " & _
                         "WHERE OpePlu_Plu = " & PreparaStr(txtPlu.Text)

            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)

            darPlu = cmdPlu.ExecuteReader()
            ' A null or non-string second column leaves the label blank but the plu still counts
            ' as found.
            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        lblPlu.Text = darPlu.GetString(1).Trim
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
    ''' Same lookup for OpeAlm by OpeAlm_Clave, filling lblAlm and bolExisteAlm.
    ''' </summary>
    Private Sub Leer_Alm()
        Try
            bolExisteAlm = False
            cnnBDOpeAlm.ConnectionString = modstrcnnBDOpe

            cnnBDOpeAlm.Open()

            strAlm = "SELECT * FROM OpeAlm " & _
                         "WHERE OpeAlm_Clave = " & PreparaStr(txtAlm.Text)

            cmdAlm = New SqlCommand(strAlm, cnnBDOpeAlm)
            dapAlm.SelectCommand = New SqlCommand(strAlm, cnnBDOpeAlm)

            darAlm = cmdAlm.ExecuteReader()
            If darAlm.HasRows Then
                If darAlm.Read Then
                    Try
                        lblAlm.Text = darAlm.GetString(1).Trim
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
            darAlm.Close()

            cnnBDOpeAlm.Close()
            cnnBDOpeAlm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs whatever query is in strCdx into a fresh DataSet and rebinds davCdx to the new table's
    ''' default view, which drops any earlier RowFilter; callers re-apply it through
    ''' Ejecuta_Proceso. The old rows are cleared first, so a failing query leaves the view empty
    ''' rather than stale.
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

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try

        ' The print button is enabled only when the query returned rows.
        If davCdx.Count > 0 Then
            ImprimirToolStripButton1.Enabled = True
        Else
            ImprimirToolStripButton1.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Sums the filtered rows, then adds two figures read from whole views whatever the filter: the
    ''' vwVnc amounts and the vwAju amounts.
    ''' </summary>
    Private Sub Exhibe_totales()
        Calcular_decTotImp()

        Leer_Vnc()
        Try
            ' Compute returns DBNull when vwVnc has no rows, and the cast then throws, so the
            ' Catch turns that case into 0.
            decVnc = CType(datVnc.Compute("SUM(aImp)", ""), Decimal)
        Catch

            decVnc = 0
        End Try

        ' With modIvi "1" the vwVnc amount already contains tax at modIva percent and it is split
        ' out: 116 at 16 gives 16 of tax and 100 net. Otherwise tax is computed on top: 100 at 16
        ' gives 16 and the amount stays 100.
        If modIvi = "1" Then
            decIvaVnc = decVnc - (decVnc / (1 + (modIva / 100)))
            decVnc = decVnc - decIvaVnc
        Else
            decIvaVnc = decVnc * (modIva / 100)
        End If
        ' The vwVnc tax joins the row tax summed in Calcular_decTotImp, and the report reads the
        ' combined value.
        decTotIva = decTotIva + decIvaVnc

        Leer_Aju()
        Try
            decAju = CType(datAju.Compute("SUM(aImp)", ""), Decimal)
        Catch ex As Exception
            decAju = 0
        End Try

        ' lblTot counts the rows visible after filtering; lblPlus holds the summed aCan
        ' quantities.
        lblTot.Text = davCdx.Count.ToString
        lblPlus.Text = Format(decTotPlus, "#,##0")

        lblImp.Text = Format(decTotImp, "#,##0.00")
        lblCto.Text = Format(decTotCto, "#,##0.0000")
        lblDif.Text = Format(decTotDif, "#,##0.00")
        lblPor.Text = Format(decTotPor, "##0.0")
        lblAju.Text = Format(decAju, "#,##0.00")
        lblVnc.Text = Format(decVnc, "#,##0.00")

    End Sub

    ''' <summary>
    ''' Fills davPlus from the query held in strPlus, which the caller must assign first.
    ''' </summary>
    Private Sub Cargar_plus()
        Try
            dasPlus.Clear()

            cnnBDOpePlus.ConnectionString = modstrcnnBDOpe

            cnnBDOpePlus.Open()
            dapPlus.SelectCommand = New _
                SqlCommand(strPlus, cnnBDOpePlus)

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
    ''' <summary>
    ''' Fills davPos with every row of vwPos.
    ''' </summary>
    Private Sub Cargar_Pos()
        Try
            dasPos.Clear()

            cnnBDOpePos.ConnectionString = modstrcnnBDOpe

            cnnBDOpePos.Open()

            strPos = "SELECT * FROM vwPos "

            dapPos.SelectCommand = New _
                SqlCommand(strPos, cnnBDOpePos)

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

    ''' <summary>
    ''' Fills the validation messages used with the error provider; index 0 is the one ValidaDesc
    ''' shows.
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
        ' A blank box or one starting with a space fails and is marked with MsgErr(0).
        If txtDesc.Text = "" Or Len(txtDesc.Text) = 0 _
            Or Mid(txtDesc.Text, 1, 1) = " " Then

            Beep()
            ErrorProv.SetError(txtDesc, MsgErr(0))
            Return False
        Else
            ErrorProv.SetError(txtDesc, "")
            Return True
        End If
    End Function

    ''' <summary>
    ''' Turns a value into a SQL literal: blank or whitespace input becomes the bare word NULL;
    ''' otherwise apostrophes are doubled, the value trimmed and wrapped in quotes, so "ab'c "
    ''' becomes 'ab''c'. Numeric arguments arrive through implicit string conversion, so numbers are
    ''' quoted too.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            Return "'" & strValor.Trim & "'"
        End If
    End Function

    ''' <summary>
    ''' intMensaje selects the message: 1 asks for delete confirmation and stores the pressed button
    ''' in Respuesta, 2 warns that the record is related.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", _
                      "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)

            Case 2
                MessageBox.Show("El registro está relacionado", _
                      "Opción no permitida!", MessageBoxButtons.OK, _
                      MessageBoxIcon.Exclamation)

        End Select
    End Sub

    ''' <summary>
    ''' Empties OpeIar2 completely, running the statement through strDatos and Actualiza_datosOpe.
    ''' </summary>
    Private Sub Borrar_TabRefTot()
        Try
            ' Borra registros de la tabla OpeIar2
            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New _
                SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Executes strDatos on cnnBDOpe without opening it, so it works only while Calcular_Ventas
    ''' holds that connection open; an error is shown and the caller carries on.
    ''' </summary>
    Private Sub Actualiza_datos2()
        ' Efectuar acciones de alta/baja/cambio
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Unlike PreparaStr, removes apostrophes instead of doubling them and adds no quotes; blank
    ''' input still yields "NULL".
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String
        ' Remueve el apostrofe que no se permite en una cadena
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            Return Replace(strValor, "'", "").Trim
        End If
    End Function

    ''' <summary>
    ''' Opens cnnBDOpe, runs strDatos and closes it, for statements issued outside Calcular_Ventas
    ''' such as the table wipes; the connection is closed here but not disposed.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        ' Efectuar acciones de alta/baja/cambio
        Try

            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show("Error al actualizar datos:" & _
                       Err.Number & " " & Err.Description, "Error", _
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes cost, difference and percentage for every sales row from its recipe. Both
    ''' connections stay open for the whole loop because Leer_Rec and Calcular_CostoUnitarioReceta
    ''' use them without opening them.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()

        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()

        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()

        ' The index walks table rows using the view's count, which match only while no RowFilter
        ' is applied; the Calcular button therefore calls this right after Exhibe_Cdx and before
        ' Ejecuta_Proceso.
        For intI = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows.Item(intI)

                ' The recipe key is "5" followed by the plu, so plu 00123 gives 500123.
                strClaveRec = "5" & dr1("aPlu")
                decCan = dr1("aCan")
                decVta = dr1("aImp")
                Leer_Rec()

                ' Zeroed here because the unit-cost routine only adds into these accumulators.
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0

                Calcular_CostoUnitarioReceta()
                ' Example: unit cost 3.5 and quantity 4 give aCto 14; with aImp 20, aDif is 6 and
                ' aPor 70. A row with aImp 0 gets aPor 0. Unlike Calcular_Porcentajes, no
                ' complement by modVecCom is applied.
                dr1("aCto") = decCtoUni * decCan
                dr1("aDif") = decVta - (decCtoUni * decCan)

                If dr1("aImp") = 0 Then
                    dr1("aPor") = 0
                Else
                    dr1("aPor") = (dr1("aCto") / dr1("aImp")) * 100
                End If

            Catch ex As Exception
                ' A failing row shows its message and the loop continues with the next row.
                MessageBox.Show(ex.Message.ToString)
            End Try
        Next

        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()

        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the OpeRec row for strClaveRec by column ordinals 10 to 13; a null or non-decimal
    ''' value in any of them becomes 0. Runs on cnnBDOpeRec, which the caller keeps open.
    ''' </summary>
    Private Sub Leer_Rec()
        Try
            bolExisteRec = False

            strRec = "SELECT * FROM OpeRec " & _
                         "WHERE OpeRec_Cve = " & PreparaStr(strClaveRec)

            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)

            darRec = cmdRec.ExecuteReader()
            If darRec.HasRows Then
                If darRec.Read Then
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
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            darRec.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Sums component costs from vwCdx for the recipe key into three groups chosen by the first
    ''' character of aIns, then adds overheads. Example: groups 20, 10 and 5, decPmi 10,
    ''' modDecUsoHer 5 and modDecInd 20 give 20 + 10 + 5 + 1 + 0.5 + 4 = 40.5.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()

        Try
            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveRec)
            dapCdxPru.SelectCommand = New _
                SqlCommand(strCdxPru, cnnBDOpeCdxPru)

            dasCdxPru = New DataSet
            dapCdxPru.Fill(dasCdxPru, "tabCdxPru")
            datCdxPru = dasCdxPru.Tables("tabCdxPru")

            If Not dasCdxPru Is Nothing Then
                davCdxPru = New DataView
                davCdxPru = dasCdxPru.Tables("tabCdxPru").DefaultView

                decCtoRec = 0

                For intJ = 0 To davCdxPru.Count - 1
                    Try
                        dr2 = dasCdxPru.Tables("tabCdxPru").Rows.Item(intJ)

                        Try
                            ' A missing aPde counts as 0, so the volume is not increased.
                            decPde = dr2("aPde")
                        Catch ex As Exception
                            decPde = 0
                        End Try

                        ' Components whose aIns starts with "4" are priced through
                        ' claseCostoBasico and the OpeBas factor, and always land in decCtoMap
                        ' since 4 falls in the first Case. Example: aVol 2, aPde 10, cost 30,
                        ' factor 3 give 2 × 1.1 × 10 = 22. A zero factor throws, and the per-row
                        ' Catch shows it and skips the row.
                        If Mid(dr2("aIns"), 1, 1) = "4" Then
                            strClaveBas = dr2("aIns")
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico

                            ' Reset to 1 before the lookup, so a missing OpeBas row leaves the
                            ' cost undivided.
                            decFr = 1
                            Leer_decFr()

                            decCto = (dr2("aVol") * (1 + (decPde / 100))) * (decCtoBas / decFr)

                            Select Case Val(Mid(dr2("aIns"), 1, 1))
                                Case 0, 1, 4
                                    decCtoMap = decCtoMap + decCto

                                Case 2
                                    decCtoMao = decCtoMao + decCto

                                Case 3
                                    decCtoEqu = decCtoEqu + decCto

                            End Select
                            Continue For

                        Else
                            Try
                                ' Other components use aPan as the price. Val of a non-digit first
                                ' character is 0, so such rows go to decCtoMap; first digits 5 to
                                ' 9 match no Case and add nothing. Any error here, such as a null
                                ' aPan, drops the component without a message.
                                decCto = dr2("aVol") * (1 + (decPde / 100)) * dr2("aPan")

                                Select Case Val(Mid(dr2("aIns"), 1, 1))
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
                    Catch ex As Exception
                        MessageBox.Show(ex.Message.ToString)
                    End Try
                Next

                decCtoDir = decCtoMap + decCtoMao + decCtoEqu

                ' decPmi and modDecUsoHer apply to decCtoMao and modDecInd to decCtoMap; decCtoEqu
                ' receives no overhead.
                decmanInt = decCtoMao * (decPmi / 100)
                decUsoHer = decCtoMao * (modDecUsoHer / 100)
                decCtoInd = decCtoMap * (modDecInd / 100)
                decCtoUni = decCtoMap + decCtoMao + decCtoEqu + _
                            decmanInt + decUsoHer + decCtoInd
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the OpeBas row for strClaveBas and takes column ordinal 9 as the divisor. It opens,
    ''' closes and disposes cnnBDOpe itself, so it must not run while another routine is using that
    ''' connection.
    ''' </summary>
    Private Sub Leer_decFr()
        Try

            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            strBas = "SELECT * FROM OpeBas " & _
                         "WHERE OpeBas_Cve = " & PreparaStr(strClaveBas)

            cmdBas = New SqlCommand(strBas, cnnBDOpe)
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpe)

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

    ''' <summary>
    ''' Finds the almacen for strClave in OpeIar at column ordinal 3, defaulting to "001" when the
    ''' row or the value is missing. Uses cnnBDOpeIar opened by Calcular_Ventas.
    ''' </summary>
    Private Sub Leer_TabRef()
        Try
            strNumAlm = "001"

            bolExisteIar = False

            strIar = "SELECT * FROM OpeIar " & _
                         "WHERE OpeIar_Cve = " & PreparaStr(strClave)

            cmdIar = New SqlCommand(strIar, cnnBDOpeIar)
            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpeIar)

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

    ''' <summary>
    ''' Rebuilds OpeVta from the order file: wipes it, reads the file once for date and line count,
    ''' then reads it again and accumulates each qualifying line per key. Nothing happens when the
    ''' load-time check failed or the file is absent.
    ''' </summary>
    Private Sub Calcular_Ventas()
        If Not bolExistePosb OrElse Not System.IO.File.Exists(strPathOrder & "\" & strOrder1) Then Exit Sub
        Borrar_Ventas()

        Calcular_registrosOrder1()

        ' Changes the process's current directory for the rest of the session; strPathOrder was
        ' fixed when the form was created, so it is unaffected.
        ChDir(strPathOrder)

        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            ' These connections stay open across the loop for the helper routines: cnnBDOpe for
            ' Actualiza_datos2, cnnBDOpePlu for Leer_PluVta and cnnBDOpeIar for Leer_TabRef.
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()

            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()

            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
            intI = 0
            decTotVta = 0
            decTotPlu = 0
            While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                ' Positions are 1-based. A line counts only if character 9 is "1", character 30 is
                ' not "V" and character 31 is not "9"; the plu is characters 31 to 35.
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
                                ' String comparison: anything outside "1" to "9", including the
                                ' empty string Mid returns for a short line, falls back to "1".
                                If strLocal < "1" Or strLocal > "9" Then
                                    strLocal = "1"
                                End If
                                Try
                                    strTPos = Mid(strLinea, 17, 2)
                                Catch ex As Exception
                                    strTPos = "1"
                                End Try
                                ' Two-character type taken from columns 17 and 18; values outside
                                ' "01" to "09" become "05".
                                If strTPos < "01" Or strTPos > "09" Then
                                    strTPos = "05"
                                End If

                                ' A decimal point at column 66 means a quantity field in columns
                                ' 61 to 68, so "   12.50" gives 12.5; otherwise the single digit
                                ' at column 29 is the quantity. Val stops at the first non-numeric
                                ' character and returns 0 for blank text.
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
                                ' Sale amount taken from columns 70 to 77.
                                decSubVta = Val(Mid(strLinea, 70, 8))

                                ' When column 80 holds "m", the line is kept only if column 45
                                ' also holds "m"; lines without "m" at column 80 are always kept.
                                If Mid(strLinea, 80, 1) = "m" Then
                                    If Mid(strLinea, 45, 1) = "m" Then
                                        Crear_PluVta()
                                        Continue While
                                    End If
                                Else
                                    Crear_PluVta()
                                End If


                            Catch ex As Exception

                            End Try
                        End If

                    End If

                End If
            End While

        Catch ex As Exception
            MessageBox.Show(ex.Message)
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
    ''' Adds one file line into OpeVta under the key strTPos &amp; strNumPlu, so "05" and "00123"
    ''' give "0500123". Totals are reloaded from the existing row before the line is added, so two
    ''' lines of 2 and 3 units for one key produce an insert of 2, then an update to 5.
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

    ''' <summary>
    ''' Wipes every OpeVta row before a rebuild so accumulation starts from zero.
    ''' </summary>
    Private Sub Borrar_Ventas()
        Try
            ' Borra registros de la tabla OpeVta
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New _
                SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Counts file lines into intReg and intMax and takes characters 41 to 46 of the first line as
    ''' the sale date, read as month, day and two-digit year in that order. If the file cannot be
    ''' read the count stays 0; if DateSerial throws, today is used.
    ''' </summary>
    Private Sub Calcular_registrosOrder1()
        intReg = 0
        strFecVta = ""
        Try

            FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
            While Not EOF(1)
                strLinea = LineInput(1)
                If intReg = 0 Then

                    strFecVta = Mid(strLinea, 41, 6)
                End If
                intReg = intReg + 1
            End While
        Catch ex As Exception
        Finally
            FileClose(1)
        End Try

        intMax = intReg

        Try

            datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), Val(Mid(strFecVta, 1, 2)), Val(Mid(strFecVta, 3, 2)))

        Catch ex As Exception
            datFecVta = Today

        End Try
    End Sub

    ''' <summary>
    ''' Fills decTotPlu and decTotVta from columns 5 and 6 of the existing OpeVta row and sets
    ''' bolExistePlu, which Grabar_PluVta uses to choose UPDATE or INSERT; the flag is shared with
    ''' Leer_Plu.
    ''' </summary>
    Private Sub Leer_PluVta()
        ' Lee la venta acumulada del plu (OpeVta)

        Try
            bolExistePlu = False

            strPlu = "SELECT * FROM OpeVta " & _
                         "WHERE OpeVta_Cve = " & PreparaStr(strCve)

            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)

            darPlu = cmdPlu.ExecuteReader()
            If darPlu.HasRows Then
                If darPlu.Read Then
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
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
        End Try
    End Sub

    ''' <summary>
    ''' UPDATE changes only quantity and amount; INSERT writes eight values positionally, so
    ''' OpeVta's columns must be in the order key, type, plu, local, almacen, quantity, amount and
    ''' modNumLoc.
    ''' </summary>
    Private Sub Grabar_PluVta()
        ' Actualiza registros en la tabla OpeVta
        Try


            If bolExistePlu Then
                strCdc = "UPDATE OpeVta SET OpeVta_Can = " & _
                         PreparaStr(decTotPlu) & _
                         " ,OpeVta_Imp = " & _
                         PreparaStr(decTotVta) & _
                         " WHERE OpeVta_Cve = " & PreparaStr(strCve)
                dapCdc.UpdateCommand = New _
                SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2()

            Else
                strCdc = "INSERT INTO OpeVta " & _
                         "VALUES (" & _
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

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the sale date from column ordinal 68 of the OpePrm row keyed strClavePrm; today's date
    ''' is kept when the row is missing or the value is not a date.
    ''' </summary>
    Private Sub Leer_FechaVta2()
        Try

            datFecVta = Today.Date

            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)

            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)

            darOpe = cmdOpe.ExecuteReader()
            If darOpe.HasRows Then
                If darOpe.Read Then
                    Try
                        datFecVta = darOpe.GetDateTime(68)
                    Catch ex As Exception
                        datFecVta = Today.Date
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

    ''' <summary>
    ''' Loads all of vwVnc; Exhibe_totales sums its aImp column.
    ''' </summary>
    Private Sub Leer_Vnc()
        Try
            dasVnc.Clear()

            cnnBDOpeVnc.ConnectionString = modstrcnnBDOpe

            cnnBDOpeVnc.Open()

            strVnc = "SELECT * FROM vwVnc"
            dapVnc.SelectCommand = New _
                SqlCommand(strVnc, cnnBDOpeVnc)

            dasVnc = New DataSet
            dapVnc.Fill(dasVnc, "tabVnc")
            datVnc = dasVnc.Tables("tabVnc")

            If Not dasVnc Is Nothing Then
                davVnc = New DataView
                davVnc = dasVnc.Tables("tabVnc").DefaultView
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapVnc.Dispose()
            dasVnc.Dispose()

            cnnBDOpeVnc.Close()
            cnnBDOpeVnc.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Loads all of vwAju; Exhibe_totales sums its aImp column into lblAju.
    ''' </summary>
    Private Sub Leer_Aju()
        Try
            dasAju.Clear()

            cnnBDOpeAju.ConnectionString = modstrcnnBDOpe

            cnnBDOpeAju.Open()

            strAju = "SELECT * FROM vwAju"
            dapAju.SelectCommand = New _
                SqlCommand(strAju, cnnBDOpeAju)

            dasAju = New DataSet
            dapAju.Fill(dasAju, "tabAju")
            datAju = dasAju.Tables("tabAju")

            If Not dasAju Is Nothing Then
                davAju = New DataView
                davAju = dasAju.Tables("tabAju").DefaultView
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapAju.Dispose()
            dasAju.Dispose()

            cnnBDOpeAju.Close()
            cnnBDOpeAju.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' For each visible row writes aPor as cost over net, aCtoUni as cost per unit and aDscNet as a
    ''' copy of aAju; the edits go into the DataTable behind the view.
    ''' </summary>
    Private Sub Calcular_Porcentajes()
        For intJ = 0 To davCdx.Count - 1
            Try
                Try
                    decNet = davCdx(intJ).Item("aNet")

                    Try
                        decCto = davCdx(intJ).Item("aCto")

                    Catch ex As Exception
                        decCto = 0

                    End Try

                    ' A net at or below zero gives 0 rather than a negative or undefined
                    ' percentage.
                    If decNet <= 0 Then
                        decPor = 0
                    Else

                        decPor = (decCto / decNet) * 100

                        If Mid(modVecCom, 167, 1) = "1" Then
                            decPor = 100 - decPor
                        End If

                    End If

                    davCdx(intJ).Item("aPor") = decPor

                    Try
                        decCan = davCdx(intJ).Item("aCan")
                    Catch ex As Exception
                        decCan = 0
                    End Try

                    ' Decimal division by a zero quantity throws, so aCtoUni becomes 0. Round uses
                    ' banker's rounding to four places, so 10 over 3 gives 3.3333.
                    Try
                        decCtoUni = decCto / decCan
                    Catch ex As Exception
                        decCtoUni = 0
                    End Try

                    decCtoUni = Round(decCtoUni, 4)

                    davCdx(intJ).Item("aCtoUni") = decCtoUni

                    Try
                        decAju = davCdx(intJ).Item("aAju")
                    Catch ex As Exception
                        decAju = 0
                    End Try
                    davCdx(intJ).Item("aDscNet") = decAju

                Catch ex As Exception
                    MessageBox.Show(ex.Message.ToString)

                End Try
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Passes report number 6, the date caption, a filter description, totals and davCdx to
    ''' frmIar_ImpReportes through module variables, opens it minimized and modal, then logs the
    ''' action with Registra_seguridad. Exhibe_totales must have run first, since the totals are
    ''' read from its fields.
    ''' </summary>
    Private Sub Imprimir_reporte()
        Cursor.Current = Cursors.WaitCursor

        Dim frmI As frmIar_ImpReportes

        modRep = 6


        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modFecVta = modFecVta


        modFiltros = ""
        ' The description starts with the local's number and name, then adds the plu and almacen
        ' filters when they are set.
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If txtPlu.Text <> "" Then
            modFiltros = modFiltros & "  " & txtPlu.Text & " " & lblPlu.Text.Trim & ","
        End If

        If txtAlm.Text <> "" Then
            modFiltros = modFiltros & "  " & txtAlm.Text & " " & lblAlm.Text.Trim
        End If

        modAju = lblAju.Text

        mTipRep = "0"
        modPorc = decTotPor

        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc

        modDataView = davCdx


        frmI = New frmIar_ImpReportes
        frmI.WindowState = FormWindowState.Minimized

        ' mStaPv mirrors the same position-167 flag of modVecCom that switches percentages to
        ' their complement.
        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If

        frmI.ShowDialog()

        strTipo = "R"
        strActividad = "Reporte: Venta de Plus por Almacén."
        Registra_seguridad()

        Cursor.Current = Cursors.Default
        txtPlu.Focus()
    End Sub

    ''' <summary>
    ''' Clears the filters and reloads from vwVtaAlm instead of the grouped load query;
    ''' Calcular_Porcentajes is not run here, so aPor, aCtoUni and aDscNet come as that view
    ''' supplies them.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click

        Cursor.Current = Cursors.WaitCursor

        Inicializar_camposTxt()

        strCdx = "SELECT * FROM vwVtaAlm ORDER BY aAlm, aPlu"

        Exhibe_Cdx()
        Exhibe_totales()
        Cursor.Current = Cursors.Default

        txtPlu.Focus()
    End Sub

    ''' <summary>
    ''' Order matters: OpeVta is rebuilt first, the view reloaded, costs written into the unfiltered
    ''' rows, and the user's filter restored before the totals are summed.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        Calcular_Ventas()

        strCdx = "SELECT * FROM vwVtaAlm ORDER BY aAlm, aPlu"

        Exhibe_Cdx()

        Calcular_CostoDeVenta()

        Ejecuta_Proceso()

        Exhibe_totales()
    End Sub

    ''' <summary>
    ''' Same parameter hand-off as Imprimir_reporte, but the report form opens at its normal size.
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click

        Cursor.Current = Cursors.WaitCursor

        Dim frmI As frmIar_ImpReportes

        modRep = 6


        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modFecVta = modFecVta


        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If txtPlu.Text <> "" Then
            modFiltros = modFiltros & "  " & txtPlu.Text & " " & lblPlu.Text.Trim & ","
        End If

        If txtAlm.Text <> "" Then
            modFiltros = modFiltros & "  " & txtAlm.Text & " " & lblAlm.Text.Trim
        End If

        modAju = lblAju.Text


        mTipRep = "0"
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

        frmI = New frmIar_ImpReportes


        frmI.ShowDialog()

        strTipo = "R"
        strActividad = "Reporte: Venta de Plus por Almacén."
        Registra_seguridad()

        Cursor.Current = Cursors.Default
        txtPlu.Focus()
    End Sub
End Class
End Namespace
