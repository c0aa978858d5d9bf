' Shows, for one sales day, the item quantities per warehouse stored in OpeCua and read through
' vwCuaInsAlm. The grid can be filtered by item and warehouse prefixes, totalled and printed.
' Calcular rebuilds OpeCua: each vwVta sale row is expanded through its vwCdx recipe rows, and any
' row whose item key starts with "4" is expanded again through its own vwCdx rows, adding each
' amount to an existing OpeCua row. Most working values are class-level fields that one method
' sets and the next reads, so the order of calls inside each routine matters.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Namespace JalnoLor
''' <summary>
''' Form with two modes chosen by mMet. With 0 it stays open for browsing and filtering. With 1 it
''' prints the report while loading and then closes itself.
''' </summary>
Public Class frmIar_CuaVtaAlm

#Region " VARIABELS"

    'Logo
    Private claExhibeLogo As New claseExhibeLogo

    'Proceso
    Private cnnBDOpe, cnnBDOpePos, cnnBDOpeInsC, cnnBDOpeVta, cnnBDOpeLoc As New SqlConnection
    ''' <summary>
    ''' With "As New" on a list of names, each name gets its own SqlConnection. Every method sets
    ''' ConnectionString from modstrcnnBDOpe and opens its connection just before use.
    ''' </summary>
    Private cnnBDOpePlu, cnnBDOpeRec, cnnBDOpeBas, cnnBDOpePlus As New SqlConnection
    Private cnnBDOpeAlm, cnnBDOpeIar As New SqlConnection
    Private cnnBDOpeCdx, cnnBDOpeCdc, cnnBDOpeCdxPru As New SqlConnection

    ''' <summary>
    ''' Separate connections for Carga_Receta and Carga_Basico. A basic's rows can therefore be
    ''' loaded while the outer recipe's rows are still being walked.
    ''' </summary>
    Private cnnBDOpeInsRec, cnnBDOpeInsBas As New SqlConnection
    ''' <summary>
    ''' View over the vwCdx rows of the recipe for the current sale. Cuantifica_Receta uses its
    ''' Count as the loop bound but reads the rows by index from dasInsRec.
    ''' </summary>
    Private davInsRec As New DataView
    Private dapInsRec As New SqlDataAdapter
    Private dasInsRec As New DataSet
    Private datInsRec As New DataTable
    Private strInsRec As String
    Private cmdInsRec As New SqlCommand
    Private darInsRec As SqlDataReader

    ''' <summary>
    ''' Same role as the InsRec fields, but for the rows of a "4" basic. Cuantifica_Basico walks
    ''' them while the outer recipe loop is paused.
    ''' </summary>
    Private davInsBas As New DataView
    Private dapInsBas As New SqlDataAdapter
    Private dasInsBas As New DataSet
    Private datInsBas As New DataTable
    Private strInsBas As String
    Private cmdInsBas As New SqlCommand
    Private darInsBas As SqlDataReader

    Private davInsC, davInsCA As New DataView
    Private dapInsC As New SqlDataAdapter
    Private dasInsC As New DataSet
    Private datInsC As New DataTable
    Private strInsC As String
    Private cmdInsC As New SqlCommand
    Private darInsC As SqlDataReader


    'Tablas de referencia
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

    'Reportes
    Private dapCdx As New SqlDataAdapter
    Private cmdCdx As New SqlCommand
    Private darCdx As SqlDataReader
    Private dasCdx As New DataSet
    Private strCdx As String
    ''' <summary>
    ''' The grid's data source and the single view that filtering, totals, double-click selection
    ''' and printing all read. Exhibe_Cdx replaces it with a fresh DefaultView on every reload.
    ''' </summary>
    Private davCdx As New DataView
    Private datCdx As New DataTable

    ''' <summary>
    ''' Holds the vwCdx rows of one recipe while Calcular_CostoUnitarioReceta prices them.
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
    Private strDatos As String
    Private cmdDatos As New SqlCommand

    ''' <summary>
    ''' Supplies the cost of a basic key: set ClaveBasico, call Calcular_CostoBasico, then read
    ''' CostoBasico.
    ''' </summary>
    Private claCtoBas As New claseCostoBasico


    'Dataviews
    Private dr1, dr2, dr3, dr4, dr5 As DataRow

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

    Private strFilT, strFilC, strFilS As String


    ''' <summary>
    ''' Eleven slots, indexes 0 to 10. Msg_Error fills 0 to 7.
    ''' </summary>
    Private MsgErr(10) As String
    Private intI, intJ, intCve As Integer

    'Venta del día order1.que
    Private strPathOrder As String = Mid(CurDir(), 1, 2) + "\TrfIar"
    ''' <summary>
    ''' strPathOrder takes the drive letter and colon from the current directory, for example "C:",
    ''' and appends \TrfIar. It is evaluated when the form is constructed. Order1.que is read from
    ''' that folder.
    ''' </summary>
    Private strOrder1 As String = "Order1.que"

    Private bolExistePosb As Boolean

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

    'Fecha de la venta procesada
    Private intReg, intMax As Integer

    'Adjunta Pdmix1.pak a BDOpe
    Private strPF As String

    'Traer wget desde el SIC
    Private strPathWget As String
    Private str1, str2 As String
    Private strPathCalc As String

    'Instala pdv
    Private strDirSie As String = "\Grupo Orbe"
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
    ''' Cost accumulators for Calcular_CostoUnitarioReceta. Leer_Rec fills decPmi, decPreVta,
    ''' decPorCto1 and decPorCto2 from the OpeRec row.
    ''' </summary>
    Private decPmi As Decimal
    Private decPreVta As Decimal
    Private decPorCto1 As Decimal
    Private decPorCto2 As Decimal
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

    Private decFr As Decimal
    Private intRec, intR As Integer
    Private bolExisteRec As Boolean

    Private strClavePos As String
    Private strTPos As String
    Private strCve As String
    Private strNumAlm As String
    Private strFecVta As String
    Private strTip As String
    Private strPrm As String
    ''' <summary>
    ''' Key of the OpePrm row from which Leer_FechaVta2 takes the sales date.
    ''' </summary>
    Private strClavePrm As String = "0001"
    Private datFecVta As Date

    Private intLoc As Integer
    Private intHor As Integer
    Private intKB As Integer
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
    Private decCanRec As Decimal
    Private decCanBas As Decimal
    Private decPorDsp As Decimal
    Private decCanIns As Decimal
    Private decUnitIns As Decimal
    ''' <summary>
    ''' Divisor read from OpeBas by Leer_Bas. It scales how much of a basic's ingredients one unit
    ''' of the basic uses.
    ''' </summary>
    Private decFar As Decimal
    ''' <summary>
    ''' Quantity already stored in the matching OpeCua row. Leer_InsumoCuant sets it, and the
    ''' quantifying loops add to it.
    ''' </summary>
    Private decCanA As Decimal
    ''' <summary>
    ''' Purchase-unit factor from aFco. Ajustar_UnidadCompra divides quantities by it.
    ''' </summary>
    Private decFco As Decimal

    Private strClaveIns As String
    Private strCveInsC As String
    Private strCvePos As String
    Private strClaveLoc As String
    Private strClaveAlm As String
    Private bolExisteIns As Boolean

    'Registra seguridad
    Private claRegSeg As New claseRegistraSeguridad

#End Region

    ''' <summary>
    ''' Builds the designer controls only. Data is loaded in the Load handler.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Form Base"

    ''' <summary>
    ''' Order matters here. The grid is loaded before totals and before the text boxes are reset,
    ''' because a text change calls Procesa_grid, which reads davCdx. The sales date is read before
    ''' the caption that shows it. Printing in mode 1 needs both the data and the date.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts the returned key empty, so a caller that closes the form without a double-click
        ' receives "".
        modClavePos = ""
        strPos = ""
        Msg_Error()

        ' Mode 0 checks for an installed sale. Mode 1 assumes one and skips the check.
        Select Case mMet
            Case 0
                ' When character 137 of modVecCom is "1", the POS-B file check is skipped and the
                ' sale is taken as present.
                If Mid(modVecCom, 137, 1) = "1" Then
                    bolExistePosb = True
                ElseIf Dir$(strPathOrder & "\POS-B") = "" Then
                    ' Dir$ returns "" when the POS-B file is absent in strPathOrder. In that case
                    ' the user is warned and the flag is cleared.
                    MessageBox.Show("No existe ninguna Venta instalada." & Chr(13) & _
                                    Chr(13) & _
                                    "Instale la Venta.", "Venta, no instalada", _
                                   MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    bolExistePosb = False
                Else : bolExistePosb = True
                End If

            Case 1
                bolExistePosb = True
        End Select
        ' When modStaRep is 1 the recalculation button is hidden, so OpeCua can only be viewed,
        ' not rebuilt, from this form.
        If modStaRep = 1 Then CalcularToolStripButton.Visible = False


        ' Ordering by aAlm, then aIns, groups the grid and the printed list by warehouse.
        strCdx = "SELECT * FROM vwCuaInsAlm ORDER BY aAlm, aIns"

        Exhibe_Cdx()
        Exhibe_totales()
        Inicializar_camposTxt()

        Leer_FechaVta2()
        grdCdx.CaptionText = "INSUMOS CUANTIFICADOS  en  unidad  de  análisis,    DEL  DIA  " & datFecVta.ToShortDateString
        lblFecVta.Text = datFecVta.ToShortDateString

        ' Focus goes to the item box because it is the first filter.
        txtPlu.Focus()

        Select Case mMet
            Case 0

            Case 1
                ' In mode 1 the report is printed from unfiltered data, since the boxes were just
                ' cleared. The form then closes while still loading.
                Imprimir_reporte()
                Me.Close()
        End Select

        ' Scales the form and then its grid to mWidht and mHeight. The grid is passed through mGrd
        ' before ResizeGrid is called.
        Dim frmMain As New claseResizeForm
        frmMain.ResizeForm(Me, mWidht, mHeight)
        mGrd = Me.grdCdx
        frmMain.ResizeGrid()

        Me.CenterToScreen()
        'Exhibir logo
        Dim ObjLogo As New claseLogoSierra
        ObjLogo.clase_ExhibeLogo()
        ' A logo or icon that cannot be loaded is ignored, and the form keeps its designer image
        ' and icon.
        Try
            PicLogo.Image = ObjLogo.clase_picLogo1c
        Catch excep As Exception
        End Try

        'Icono forma
        Try
            Me.Icon = ObjLogo.clase_icon
        Catch excep As Exception
        End Try

    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub

#End Region

#Region "Filtros"

    Private Sub txtPlu_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPlu.TextChanged
        ' Every keystroke reapplies the prefix filter, so the grid narrows while the user types.
        Procesa_grid()
    End Sub

    Private Sub txtPlu_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyDown
        ' Return or Down checks the typed code against OpeIns and shows or clears the error mark.
        ' A code that fills MaxLength then moves focus on to the warehouse box.
        If e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            Leer_Ins()
            If bolExisteIns Then
                Procesa_grid()
                ErrorProv.SetError(txtPlu, "")
                txtPlu.Focus()
            Else
                ErrorProv.SetError(txtPlu, "No existe el insumo")
                txtPlu.Focus()
            End If

            If Len(txtPlu.Text) = txtPlu.MaxLength Then
                txtAlm.Focus()
            End If
        End If

    End Sub

    Private Sub txtPlu_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPlu.KeyPress
        ' Return, Tab and Escape are swallowed here because KeyDown and KeyUp handle the moves.
        ' Otherwise only digits and control keys such as Backspace reach the text.
        If e.KeyChar = Chr(Keys.Return) Or e.KeyChar = Chr(Keys.Tab) Or e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) = True Then
            'Permitir numeros y teclas de control
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtPlu_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyUp
        ' Up or Escape jumps to the warehouse box. txtAlm_KeyUp jumps back, so the two boxes
        ' cycle.
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtAlm.Focus()
        End If
    End Sub

    Private Sub txtAlm_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAlm.TextChanged
        ' The lookup runs only once the code reaches MaxLength, so partial codes do not raise the
        ' error mark. Emptying the box refilters, which removes the warehouse condition.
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
        ElseIf txtAlm.Text = "" Then
            Procesa_grid()
        End If

    End Sub

    Private Sub txtAlm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyDown
        If e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            ' Left-pads the code to three characters with zeros, for example "7" becomes "007"
            ' using two zeros. The changed text fires txtAlm_TextChanged, which then looks up the
            ' full code.
            If Len(txtAlm.Text) <> 0 Then
                txtAlm.Text = StrDup(3 - Len(txtAlm.Text), "0") + txtAlm.Text
            Else
                txtAlm.Focus()
            End If
        End If
    End Sub

    Private Sub txtAlm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlm.KeyPress
        ' Same key rules as the item box: navigation keys are swallowed, and only digits and
        ' control keys pass.
        If e.KeyChar = Chr(Keys.Return) Or e.KeyChar = Chr(Keys.Tab) Or e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) = True Then
            'Permitir numeros y teclas de control
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtAlm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyUp
        ' Mirror of txtPlu_KeyUp.
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtPlu.Focus()
        End If
    End Sub

    Private Sub mnuPlu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPlu.Click
        ' modTip is set before the lookup form opens. The chosen key comes back in modClaveIns,
        ' and "" means nothing was chosen.
        modTip = 1
        Dim frmForma As New frmIar_ConsultarInsumos
        frmForma.ShowDialog()
        If modClaveIns = "" Then
            txtPlu.Focus()
        Else
            ' Setting the text fires txtPlu_TextChanged, so the grid is refiltered before the code
            ' is validated.
            txtPlu.Text = modClaveIns
            Leer_Ins()
            If bolExisteIns Then
                ErrorProv.SetError(txtPlu, "")
                txtAlm.Focus()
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
        ' The chosen warehouse returns in modClaveAlm. Assigning it to txtAlm triggers the
        ' full-length lookup in txtAlm_TextChanged.
        Dim frmForma As New frmIar_ConsultaAlmacen
        frmForma.ShowDialog()
        If modClaveAlm = "" Then
            txtAlm.Focus() : Exit Sub
        End If
        txtAlm.Text = modClaveAlm

        txtPlu.Focus()
    End Sub

    Private Sub radT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Each radio change rebuilds the filter and the totals.
        Procesa_grid()
    End Sub

    Private Sub radC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Procesa_grid()
    End Sub

    Private Sub radS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Procesa_grid()
    End Sub

    Private Sub Procesa_grid()
        ' The filter is applied first, then the grid is rebound and totalled from the filtered
        ' view.
        Ejecuta_Proceso()

        grdCdx.DataSource = davCdx
        ' Totals are refreshed even on an empty result, so they show zero.
        Exhibe_totales()
    End Sub

    Private Sub Ejecuta_Proceso()
        ' Builds prefix filters using the DataView LIKE wildcard "*". PreparaStr trims the value
        ' and quotes it. With txtPlu "12" and txtAlm "003", the result is "(aIns LIKE '12*') AND
        ' (aAlm LIKE '003*')".
        strFilPlu = "(aIns LIKE " & PreparaStr(txtPlu.Text & "*") & ")"
        strFilAlm = "(aAlm LIKE " & PreparaStr(txtAlm.Text & "*") & ")"

        ' PreparaStr receives the integer 1 converted to text, giving '1'.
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

        If txtAlm.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilAlm
            Else
                strFiltro = strFiltro & " AND " & strFilAlm
            End If
        End If

        ' When both boxes are empty the filter is "", which shows every loaded row.
        davCdx.RowFilter = strFiltro

    End Sub

    ''' <summary>
    ''' Sums aImp over the rows visible through the current filter, so the total follows what the
    ''' grid shows. For example, rows of 10.5, 2 and 0.25 give 12.75.
    ''' </summary>
    Private Sub Calcular_decTotImp()
        ' Count is turned into text and back into an Integer when it is stored in intReg.
        intReg = davCdx.Count.ToString

        decSubImp = 0 : decTotImp = 0 : decTotCto = 0
        If davCdx.Count > 0 Then
            For intI = 1 To intReg
                ' Moves the grid's current row on each pass. After the loop the last visible row
                ' stays selected.
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = davCdx.Item(grdCdx.CurrentRowIndex)("aImp")

                decTotImp = decTotImp + decSubImp
            Next
        End If

        ' decTotCto is set to 0 above and nothing is added to it here, so decTotDif equals
        ' decTotImp, and decTotPor is 0 in both branches.
        decTotDif = decTotImp - decTotCto
        If decTotImp = 0 Then
            decTotPor = 0
        Else
            decTotPor = (decTotCto / decTotImp) * 100
        End If

    End Sub

    Private Sub Inicializar_camposTxt()
        ' Clearing the boxes fires their TextChanged handlers, which refilter the grid.
        txtPlu.Text = ""
        lblPlu.Text = ""
        txtAlm.Text = ""
        lblAlm.Text = ""
        ErrorProv.SetError(txtPlu, "")
        ErrorProv.SetError(txtAlm, "")
    End Sub

    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        ' A click highlights the whole current row. -1 means the grid has no current row.
        If grdCdx.CurrentRowIndex <> -1 Then grdCdx.Select(grdCdx.CurrentRowIndex)
    End Sub

    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        ' Double-clicking a row returns its aPos and aPlu through modClavePos and modClavePlu and
        ' closes the form.
        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    Private Sub Asigna_campos()
        modClavePos = davCdx(grdCdx.CurrentRowIndex)("aPos").ToString.Trim
        modClavePlu = davCdx(grdCdx.CurrentRowIndex)("aPlu").ToString.Trim
    End Sub


    ''' <summary>
    ''' Looks up the typed code in OpePlu. The second column, ordinal 1, goes into lblPlu. If that
    ''' column cannot be read as a string, the label is left as it was, but the code still counts as
    ''' found.
    ''' </summary>
    Private Sub Leer_Plu()
        Try
            bolExistePlu = False
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            strPlu = "SELECT * FROM OpePlu WHERE OpePlu_Plu = " & PreparaStr(txtPlu.Text)
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader()
            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        lblPlu.Text = darPlu.GetString(1).Trim

                    Catch ex As Exception
                    End Try
                    bolExistePlu = True
                End If
            End If

        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString)

        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Same lookup against OpeIns, sharing cnnBDOpePlu and cmdPlu with Leer_Plu. The result flag
    ''' bolExisteIns is also the flag the quantifying code uses for OpeCua rows.
    ''' </summary>
    Private Sub Leer_Ins()
        Try
            bolExisteIns = False
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            strPlu = "SELECT * FROM OpeIns WHERE OpeIns_Cve = " & PreparaStr(txtPlu.Text)
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader()
            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        lblPlu.Text = darPlu.GetString(1).Trim

                    Catch ex As Exception
                    End Try
                    bolExisteIns = True
                End If
            End If

        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString)

        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            If darPlu IsNot Nothing Then darPlu.Close()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Looks up the warehouse code in OpeAlm and shows its second column in lblAlm. bolExisteAlm
    ''' decides whether txtAlm_TextChanged filters or marks an error.
    ''' </summary>
    Private Sub Leer_Alm()
        Try
            bolExisteAlm = False
            cnnBDOpeAlm.ConnectionString = modstrcnnBDOpe
            cnnBDOpeAlm.Open()
            strAlm = "SELECT * FROM OpeAlm WHERE OpeAlm_Clave = " & PreparaStr(txtAlm.Text)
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

        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString)

        Finally
            cmdAlm.Dispose()
            dapAlm.Dispose()
            If darAlm IsNot Nothing Then darAlm.Close()
            cnnBDOpeAlm.Close()
            cnnBDOpeAlm.Dispose()

        End Try
    End Sub

#End Region

#Region "Cargar DataView Cdx"

    ''' <summary>
    ''' Runs strCdx into a new DataSet and binds the grid to that table's DefaultView. The new view
    ''' has no RowFilter and the rows are in analysis units, so callers run Procesa_grid and, if
    ''' needed, Ajustar_UnidadCompra afterwards. If the query fails, the previous view stays bound.
    ''' </summary>
    Private Sub Exhibe_Cdx()
        'Muestra  el contenido de la tabla de pos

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

        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString, _
                            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try

        ' Printing is enabled only when the reload returned rows.
        If davCdx.Count > 0 Then
            ImprimirToolStripButton1.Enabled = True
            Exhibe_Unidad()
        Else : ImprimirToolStripButton1.Enabled = False
        End If

    End Sub

    Private Sub Exhibe_Unidad()
        ' The label follows chkCom, matching the units Ajustar_UnidadCompra leaves in aCan.
        If chkCom.Checked Then
            lblUnidad.Text = "Unidad de Compra"
        Else
            lblUnidad.Text = "Unidad de Análisis"
        End If
    End Sub

    Private Sub Exhibe_totales()
        Calcular_decTotImp()
        lblTot.Text = davCdx.Count.ToString
        ' Four decimals with thousands separators, for example 1234.5 shows as "1,234.5000".
        lblImp.Text = Format(decTotImp, "#,##0.0000")
    End Sub

    ''' <summary>
    ''' Loads whatever query strPlus holds into davPlus, using its own connection.
    ''' </summary>
    Private Sub Cargar_plus()
        'Muestra  el contenido de la tabla de Plus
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

        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString, _
                            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            dapPlus.Dispose()
            dasPlus.Dispose()
            cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()
        End Try

    End Sub

#End Region

#Region "Cargar DataView Pos"

    ''' <summary>
    ''' Loads all of vwPos into davPos.
    ''' </summary>
    Private Sub Cargar_Pos()
        'Muestra  el contenido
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

        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString, _
                            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            dapPos.Dispose()
            dasPos.Dispose()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()

        End Try

    End Sub

#End Region

#Region "Actualizar datos"

    ''' <summary>
    ''' Runs strDatos on a connection opened and disposed here. A failure sets bolError, and
    ''' Cuantifica_Vta checks it after clearing OpeCua.
    ''' </summary>
    Private Sub Actualiza_datos()
        Try
            bolError = False
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()

        Catch Except As Exception
            bolError = True
            MessageBox.Show(Except.Message.ToString(), _
                            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)


        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Fills the messages used by the error marks. ValidaDesc uses MsgErr(0).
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

#End Region

#Region "Validaciones de información"

    ''' <summary>
    ''' Rejects an empty description or one that starts with a space, and marks txtDesc with
    ''' MsgErr(0).
    ''' </summary>
    Private Function ValidaDesc() As Boolean
        If txtDesc.Text = "" Or Len(txtDesc.Text) = 0 Or _
            Mid(txtDesc.Text, 1, 1) = " " Then
            Beep() : ErrorProv.SetError(txtDesc, MsgErr(0)) : Return False
            Exit Function
        End If
        ErrorProv.SetError(txtDesc, "") : Return True
    End Function

    ''' <summary>
    ''' Builds a SQL literal. Blank or all-space input becomes an unquoted NULL. Otherwise single
    ''' quotes are doubled and the value is trimmed and quoted, so "a'b " becomes 'a''b'. Numbers
    ''' reach here after VB converts them to text, so their decimal separator follows the current
    ''' culture.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        End If
        strValor = Replace(strValor, "'", "''")
        Return "'" & strValor.Trim & "'"
    End Function

    Private Sub Exhibe_mensaje()
        ' Case 1 stores the Yes/No answer in Respuesta. Case 2 only shows a notice.
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)


            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Select

    End Sub


    ''' <summary>
    ''' Empties OpeIar2. Assigning DeleteCommand does not execute anything; the statement runs
    ''' through strDatos and Actualiza_datosOpe.
    ''' </summary>
    Private Sub Borrar_TabRefTot()
        Try
            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)

            strDatos = strOpe
            Actualiza_datosOpe()
        Catch Except As Exception
            MessageBox.Show(Except.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike Actualiza_datos, this runs strDatos on cnnBDOpe without opening it, so the caller
    ''' must already hold cnnBDOpe open. Calcular_Ventas opens it before Grabar_PluVta runs.
    ''' </summary>
    Private Sub Actualiza_datos2()
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()

        Catch Except As Exception
            MessageBox.Show(Except.Message)


        Finally
            cmdDatos.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Removes single quotes instead of doubling them and returns the bare text without quotes.
    ''' Blank input gives "NULL".
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        End If
        Return Replace(strValor, "'", "").Trim
    End Function

    ''' <summary>
    ''' Opens cnnBDOpe, runs strDatos, and closes the connection in Finally without disposing it.
    ''' The message text comes from the Err object.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()


        Catch Except As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, _
                            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)


        Finally

            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Costs each row of dasCdx. aCto is unit cost times aCan, aDif is aImp minus that cost, and
    ''' aPor is cost as a percentage of aImp. For example, unit cost 2.5 with aCan 4 and aImp 20
    ''' gives 10, 10 and 50. The loop bound comes from the view, but rows are taken by index from
    ''' the table.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()
        ' Both connections stay open for the whole loop, because Leer_Rec and
        ' Calcular_CostoUnitarioReceta use them without opening them.
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()

        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()


        For intI = 0 To davCdx.Count - 1
            Try
                'Asigna valores del record en turno
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                ' The recipe key is "5" followed by aPlu, for example aPlu "0123" gives "50123".
                strClaveRec = "5" & dr1("aPlu")
                decCan = dr1("aCan")
                decVta = dr1("aImp")

                'Busca si el código existe
                Leer_Rec()
                ' Calcular_CostoUnitarioReceta adds into these accumulators, so they are reset for
                ' each row. Without the reset, one row's cost would carry into the next.
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0

                Calcular_CostoUnitarioReceta()
                dr1("aCto") = decCtoUni * decCan
                dr1("aDif") = decVta - (decCtoUni * decCan)
                If dr1("aImp") = 0 Then
                    dr1("aPor") = 0
                Else
                    dr1("aPor") = dr1("aCto") / dr1("aImp") * 100
                End If

            Catch Except As Exception
                MessageBox.Show(Except.Message.ToString)


            End Try
        Next

        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()

        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()

    End Sub

    ''' <summary>
    ''' Reads ordinals 10 to 13 of the OpeRec row into decPmi, decPreVta, decPorCto1 and decPorCto2.
    ''' A null or non-decimal value in any of them gives 0. cnnBDOpeRec must already be open.
    ''' </summary>
    Private Sub Leer_Rec()
        Try
            bolExisteRec = False
            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = " & PreparaStr(strClaveRec)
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

        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString)

        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            darRec.Close()

        End Try

    End Sub

    ''' <summary>
    ''' Prices every vwCdx row of strClaveRec as aVol × (1 + aPde/100) × unit price. For example,
    ''' aVol 2, aPde 10 and aPan 3 give 6.6. The first digit of aIns chooses the bucket: 0, 1 or 4
    ''' add to decCtoMap, 2 to decCtoMao, and 3 to decCtoEqu.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()
        Try
            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveRec)
            dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            dasCdxPru = New DataSet
            dapCdxPru.Fill(dasCdxPru, "tabCdxPru")
            datCdxPru = dasCdxPru.Tables("tabCdxPru")

            If Not dasCdxPru Is Nothing Then
                davCdxPru = New DataView
                davCdxPru = dasCdxPru.Tables("tabCdxPru").DefaultView

                decCtoRec = 0
                For intJ = 0 To davCdxPru.Count - 1
                    Try
                        'Asigna valores del record en turno
                        dr2 = dasCdxPru.Tables("tabCdxPru").Rows(intJ)

                        Try
                            decPde = dr2("aPde")
                        Catch ex As Exception
                            decPde = 0
                        End Try

                        ' For a key starting with "4", the unit price is the basic's cost from
                        ' claCtoBas divided by the OpeBas factor, instead of aPan.
                        If Mid(dr2("aIns"), 1, 1) = "4" Then
                            strClaveBas = dr2("aIns")
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico

                            'Calcula factor
                            decFr = 1
                            ' decFr starts at 1, so a missing OpeBas row leaves the basic's cost
                            ' undivided.
                            Leer_decFr()
                            decCto = dr2("aVol") * (1 + (decPde / 100)) * (decCtoBas / decFr)
                            ' Inside this branch the first digit is always 4, so the cost always
                            ' lands in decCtoMap.
                            Select Case Val(Mid(dr2("aIns"), 1, 1))
                                Case 0, 1, 4 : decCtoMap = decCtoMap + decCto
                                Case 2 : decCtoMao = decCtoMao + decCto
                                Case 3 : decCtoEqu = decCtoEqu + decCto

                            End Select
                        Else
                            Try
                                ' A row whose aVol or aPan cannot be converted raises an error
                                ' here. It is skipped silently and adds nothing.
                                decCto = dr2("aVol") * (1 + (decPde / 100)) * dr2("aPan")
                                Select Case Val(Mid(dr2("aIns"), 1, 1))
                                    Case 0, 1, 4 : decCtoMap = decCtoMap + decCto
                                    Case 2 : decCtoMao = decCtoMao + decCto
                                    Case 3 : decCtoEqu = decCtoEqu + decCto
                                End Select

                            Catch Except As Exception
                            End Try

                        End If

                    Catch Except As Exception
                        MessageBox.Show(Except.Message.ToString)

                    End Try

                Next

                '***** COSTO DIRECTO
                decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                ' Surcharges are percentages of the buckets. With Map 100, Mao 20, Equ 5, decPmi
                ' 10, modDecUsoHer 5 and modDecInd 8, the unit cost is 100 + 20 + 5 + 2 + 1 + 8 =
                ' 136.
                decmanInt = decCtoMao * (decPmi / 100)
                decUsoHer = decCtoMao * (modDecUsoHer / 100)
                decCtoInd = decCtoMap * (modDecInd / 100)
                '***** COSTO UNITARIO
                decCtoUni = decCtoMap + decCtoMao + decCtoEqu + _
                            decmanInt + decUsoHer + decCtoInd

            End If

        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString)

        Finally
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Reads OpeBas ordinal 9 into decFr on cnnBDOpe, which is opened and disposed here. A null or
    ''' non-decimal value resets decFr to 1.
    ''' </summary>
    Private Sub Leer_decFr()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = " & PreparaStr(strClaveBas)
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

        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString)

        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()

            cnnBDOpe.Close()
            cnnBDOpe.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Finds the warehouse for strClave in OpeIar ordinal 3 and falls back to "001" when there is
    ''' no row or the value is unreadable. cnnBDOpeIar must already be open.
    ''' </summary>
    Private Sub Leer_TabRef()
        Try
            strNumAlm = "001"
            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = " & PreparaStr(strClave)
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

        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString)

        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()

        End Try
    End Sub

    ''' <summary>
    ''' Inserts into OpeIar2 the key, the POS, the recipe key and the recipe key's first 1, 2 and 3
    ''' characters. For example "51234" adds "5", "51" and "512". cnnBDOpe must be open, because
    ''' Actualiza_datos2 does not open it.
    ''' </summary>
    Private Sub Grabar_plu()
        Try
            strPos = "INSERT INTO OpeIar2 VALUES (" & PreparaStr(strClave) & "," & _
                        PreparaStr(strClavePos) & "," & PreparaStr(strClaveRec) & "," & _
                        PreparaStr(Mid(strClaveRec, 1, 1)) & "," & PreparaStr(Mid(strClaveRec, 1, 2)) & "," & _
                        PreparaStr(Mid(strClaveRec, 1, 3)) & ")"
            dapPos.InsertCommand = New SqlCommand(strPos, cnnBDOpe)
            'Actualiza datos
            strDatos = strPos
            Actualiza_datos2()

        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)


        Finally
            dapPos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds OpeVta from Order1.que. It empties the table, reads the line count and date, then
    ''' accumulates each qualifying line by key. The three connections are opened once for the whole
    ''' loop, because Leer_TabRef, Leer_PluVta and Actualiza_datos2 only use them.
    ''' </summary>
    Private Sub Calcular_Ventas()
        Borrar_Ventas()
        Calcular_registrosOrder1()
        ' Changes the process's current directory to the order folder, and it stays changed after
        ' this routine ends.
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
            decTotVta = 0 : decTotPlu = 0
            Do Until EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1

                'Toma solo las ventas y acumulados
                If Mid(strLinea, 9, 1) = "1" And Mid(strLinea, 30, 1) <> "V" _
                    And Mid(strLinea, 31, 1) <> "9" Then

                    ' Five characters starting at position 31 form the item number in the key.
                    strNumPlu = Mid(strLinea, 31, 5)

                    ' A failure while handling one line drops only that line, and reading
                    ' continues with the next.
                    Try
                        Try : strLocal = Mid(strLinea, 111, 1)
                        Catch ex As Exception : strLocal = "1"
                        End Try
                        ' This is a text comparison. A line shorter than 111 characters gives "",
                        ' which sorts below "1" and becomes "1".
                        If strLocal < "1" Or strLocal > "9" Then strLocal = "1"

                        Try : strTPos = Mid(strLinea, 17, 2)
                        Catch ex As Exception : strTPos = "1"
                        End Try
                        ' Two characters compared as text. Anything outside "01" to "09", such as
                        ' "12", is replaced with "05".
                        If strTPos < "01" Or strTPos > "09" Then strTPos = "05"

                        ' When position 66 holds ".", the quantity is the 8 characters from
                        ' position 61, for example "   2.500" gives 2.5. Otherwise it is the
                        ' single digit at position 29. Val returns 0 for text that does not start
                        ' with a number, so a bad field gives 0.
                        If Mid(strLinea, 66, 1) = "." Then
                            Try : decSubPlu = Val(Mid(strLinea, 61, 8)) 'Cantidad
                            Catch ex As Exception : decSubPlu = 0
                            End Try
                        Else
                            Try : decSubPlu = Val(Mid(strLinea, 29, 1)) 'Cantidad
                            Catch ex As Exception : decSubPlu = 0
                            End Try
                        End If

                        decSubVta = Val(Mid(strLinea, 70, 8)) 'Importe

                        ' When position 80 is "m", the line counts only if position 45 is also
                        ' "m". Every other qualifying line counts.
                        If Mid(strLinea, 80, 1) = "m" Then
                            If Mid(strLinea, 45, 1) = "m" Then
                                Crear_PluVta()
                            End If
                        Else
                            Crear_PluVta()
                        End If

                    Catch Except As Exception

                    End Try
                End If
            Loop

        Catch Except As Exception
            MessageBox.Show(Except.Message)


        Finally
            FileClose(3)

            cnnBDOpe.Close()
            cnnBDOpe.Dispose()

            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()

            cnnBDOpeIar.Close()
            cnnBDOpeIar.Dispose()

        End Try

        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Crear_PluVta()
        ' The key is the two-character POS followed by the item number, for example "03" and
        ' "01234" give "0301234".
        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        Leer_TabRef()

        ' Totals are reset, then Leer_PluVta reloads the amounts already stored for this key, so
        ' repeated keys add up across lines. For example, stored 4 units and 80, plus a line of 1
        ' unit and 20, gives 5 and 100.
        decTotPlu = 0 : decTotVta = 0
        Leer_PluVta()
        decTotPlu = decTotPlu + decSubPlu
        decTotVta = decTotVta + decSubVta

        Grabar_PluVta()

    End Sub


    ''' <summary>
    ''' Empties OpeVta through Actualiza_datosOpe before the file is reread, so accumulation starts
    ''' from zero.
    ''' </summary>
    Private Sub Borrar_Ventas()
        Try
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()

        Catch Except As Exception
            MessageBox.Show(Except.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Counts the lines of Order1.que into intReg and intMax. It also takes the date from positions
    ''' 41 to 46 of the first line, read as month, day and two-digit year. For example "031524"
    ''' gives month 3 and day 15. If the date cannot be built, today's date is used.
    ''' </summary>
    Private Sub Calcular_registrosOrder1()
        intReg = 0 : strFecVta = ""
        Try
            FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input)
            Do Until EOF(1)
                strLinea = LineInput(1)
                If intReg = 0 Then strFecVta = Mid(strLinea, 41, 6)
                intReg = intReg + 1
            Loop
        Catch : End Try

        ' The file is closed even when opening it failed, because the empty Catch above lets
        ' execution reach this line.
        FileClose(1)
        intMax = intReg
        Try
            datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), Val(Mid(strFecVta, 1, 2)), Val(Mid(strFecVta, 3, 2)))
        Catch Except As Exception
            datFecVta = Today
        End Try

    End Sub


    ''' <summary>
    ''' Same date parsing as Calcular_registrosOrder1, but it stops at the first line. Exit Do runs
    ''' before the increment, so intReg and intMax end at 0.
    ''' </summary>
    Private Sub Obtener_fecha()
        intReg = 0 : strFecVta = ""
        Try
            FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input)
            Do Until EOF(1)
                strLinea = LineInput(1)
                If intReg = 0 Then strFecVta = Mid(strLinea, 41, 6) : Exit Do
                intReg = intReg + 1
            Loop
        Catch : End Try

        FileClose(1)
        intMax = intReg
        Try
            datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), Val(Mid(strFecVta, 1, 2)), Val(Mid(strFecVta, 3, 2)))
        Catch Except As Exception
            datFecVta = Today
        End Try

    End Sub

    ''' <summary>
    ''' Loads the stored quantity (ordinal 5) and amount (ordinal 6) for strCve from OpeVta, with 0
    ''' for unreadable values. cnnBDOpePlu must already be open.
    ''' </summary>
    Private Sub Leer_PluVta()
        Try
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = " & PreparaStr(strCve)
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader()

            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        decTotPlu = darPlu.GetDecimal(5)
                    Catch Except As Exception
                        decTotPlu = 0
                    End Try

                    Try
                        decTotVta = darPlu.GetDecimal(6)
                    Catch Except As Exception
                        decTotVta = 0
                    End Try

                    bolExistePlu = True
                End If

            End If

        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString)

        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()

        End Try

    End Sub

    Private Sub Grabar_PluVta()
        Try
            ' An existing key has its totals overwritten with the accumulated values. A new key
            ' gets a full row in column order: key, POS, item, local, warehouse, quantity, amount
            ' and modNumLoc.
            If bolExistePlu Then
                strCdc = "UPDATE OpeVta SET OpeVta_Can = " & PreparaStr(decTotPlu) & _
                                         " ,OpeVta_Imp = " & PreparaStr(decTotVta) & _
                            " WHERE OpeVta_Cve = " & PreparaStr(strCve)

                dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2()

            Else
                strCdc = "INSERT INTO OpeVta VALUES (" & PreparaStr(strCve) & "," & _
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

        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)


        Finally
            dapCdc.Dispose()
        End Try

    End Sub

#End Region

#Region "Cargar DataView Vta"

    ''' <summary>
    ''' Loads every vwVta sale row into dasVta and davVta. Cuantifica_Vta reads them from there.
    ''' </summary>
    Private Sub Cargar_Vta()
        '    Muestra  el contenido
        Try

            dasVta.Clear()
            cnnBDOpeVta.ConnectionString = modstrcnnBDOpe
            cnnBDOpeVta.Open()
            strVta = "SELECT * FROM vwVta "
            dapVta.SelectCommand = New SqlCommand(strVta, cnnBDOpeVta)
            dasVta = New DataSet
            dapVta.Fill(dasVta, "tabVta")
            datVta = dasVta.Tables("tabVta")
            If Not dasVta Is Nothing Then
                davVta = New DataView
                davVta = dasVta.Tables("tabVta").DefaultView

            End If


        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString, _
                            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            dapVta.Dispose()
            dasVta.Dispose()
            cnnBDOpeVta.Close()
            cnnBDOpeVta.Dispose()

        End Try

    End Sub

    Private Sub Cuantifica_Vta()
        ' With no sale rows OpeCua is left as it was. Otherwise OpeCua is cleared and each sale
        ' row is quantified in turn.
        intMax = davVta.Count

        If davVta.Count > 0 Then
            Borrar_CuantVta()
            ' Stops when clearing OpeCua failed, so new amounts are not added on top of old ones.
            If bolError = True Then Exit Sub
            For intI = 0 To davVta.Count - 1
                ' Cuantifica_Receta reads its row index from the shared field intR rather than
                ' from a parameter.
                intR = intI
                Cuantifica_Receta()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Empties OpeCua through Actualiza_datos, which sets bolError on failure. The InsertCommand
    ''' assignment does not execute anything.
    ''' </summary>
    Private Sub Borrar_CuantVta()
        Try
            strCua = "DELETE FROM OpeCua "
            dapCua.InsertCommand = New SqlCommand(strCua, cnnBDOpe)
            strDatos = strCua
            Actualiza_datos()


        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            dapCua.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Expands one sale row into OpeCua. For each recipe row, usage is quantity sold × aVol × (1 +
    ''' aPde/100), added to the amount already stored for the POS and item. A row whose item key
    ''' starts with "4" is expanded again through Cuantifica_Basico.
    ''' </summary>
    Private Sub Cuantifica_Receta()
        Try
            dr1 = dasVta.Tables("tabVta").Rows(intR)
            Try
                'Lee datos
                strClaveRec = "5" & dr1("aPlu")
                strClavePos = dr1("aPos")
                strClaveLoc = dr1("aLoc")
                strClaveAlm = dr1("aAlm")

                decCanRec = dr1("aCan")
                Carga_Receta()

                ' A nonzero row count converts to True, so a recipe with no rows is skipped.
                If datInsRec.Rows.Count Then
                    For intK = 0 To davInsRec.Count - 1
                        dr2 = dasInsRec.Tables("tabInsRec").Rows(intK)
                        Try
                            'Lee datos del insumo
                            strClaveIns = dr2("aIns")

                            If Mid(strClaveIns, 1, 1) = "4" Then
                                strClaveBas = strClaveIns
                                decCanBas = dr2("aVol")
                                Try
                                    decPorDsp = dr2("aPde")
                                Catch ex As Exception
                                    decPorDsp = 0
                                End Try

                                ' Leer_Bas must run first, because Cuantifica_Basico divides by
                                ' the decFar it sets.
                                Leer_Bas()
                                Cuantifica_Basico()
                            Else
                                decCanIns = dr2("aVol")
                                decUnitIns = dr2("aPan")
                                Try
                                    decPorDsp = dr2("aPde")
                                Catch ex As Exception
                                    decPorDsp = 0
                                End Try

                                ' One OpeCua row per POS and item, for example POS "03" and item
                                ' "10045" give "0310045". Sales from different products that use
                                ' the same item add into the same row.
                                strCveInsC = strClavePos & strClaveIns

                                'Lee acumulado hasta el momento
                                Leer_InsumoCuant()
                                ' True when OpeCua already has a row for this key. A failed read
                                ' raises an error, and this ingredient is skipped.
                                If bolExisteIns Then
                                    ' For example, stored 3, sold 4, aVol 0.25 and aPde 10 give 3
                                    ' + 4 × 0.25 × 1.1 = 4.1. The amount is then aPan × 4.1,
                                    ' recomputed from the whole quantity instead of added.
                                    decCanIns = (decCanA + (decCanRec * decCanIns * (1 + (decPorDsp / 100))))
                                    decUnitIns = decUnitIns * decCanIns

                                    Modifica_InsumoCuant()
                                Else
                                    decCanIns = (decCanRec * decCanIns * (1 + (decPorDsp / 100)))
                                    decUnitIns = decUnitIns * decCanIns
                                    Alta_InsumoCuant()
                                End If

                            End If


                        Catch Except As Exception
                            MessageBox.Show(Except.Message.ToString)

                        End Try
                    Next
                End If

            Catch Except As Exception
                MessageBox.Show(Except.Message.ToString)

            End Try

        Catch Except As Exception

            MessageBox.Show(Except.Message.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Expands a basic named by a recipe row. It uses decCanRec, decCanBas and decPorDsp set by
    ''' Cuantifica_Receta and decFar set by Leer_Bas. The waste percentage applied is the one from
    ''' the outer recipe row, and the inner rows' aPde is not read.
    ''' </summary>
    Private Sub Cuantifica_Basico()
        Carga_Basico()
        If datInsBas.Rows.Count Then
            ' Uses intKB and dr4 instead of intK and dr2, so the outer recipe loop's counter and
            ' current row are not overwritten.
            For intKB = 0 To davInsBas.Count - 1
                dr4 = dasInsBas.Tables("tabInsBas").Rows(intKB)
                Try
                    'Lee datos del insumo
                    strClaveIns = dr4("aIns")
                    decCanIns = dr4("aVol")
                    decUnitIns = dr4("aPan")
                    strCveInsC = strClavePos & strClaveIns

                    'Lee acumulado hasta el momento
                    Leer_InsumoCuant()
                    If bolExisteIns Then
                        ' Usage is sale quantity × basic quantity × ingredient quantity × waste,
                        ' divided by the factor from Leer_Bas. For example, 10 × 0.5 × 0.2 × 1.05
                        ' ÷ 2 = 0.525. A factor of 0 adds nothing instead of a division by zero.
                        If decFar = 0 Then decCanIns = decCanA Else _
                        decCanIns = (decCanA + (decCanRec * decCanBas * decCanIns * (1 + (decPorDsp / 100)) * (1 / decFar)))
                        decUnitIns = decUnitIns * decCanIns
                        Modifica_InsumoCuant()
                    Else
                        ' For a new row, a zero factor stores a quantity of 0. Otherwise the same
                        ' formula applies without a prior amount.
                        If decFar = 0 Then decCanIns = 0 Else _
                        decCanIns = (decCanRec * decCanBas * decCanIns * (1 + (decPorDsp / 100)) * (1 / decFar))
                        decUnitIns = decUnitIns * decCanIns
                        Alta_InsumoCuant()
                    End If

                Catch Except As Exception
                    MessageBox.Show(Except.Message.ToString)

                End Try

            Next
        End If

    End Sub

    ''' <summary>
    ''' Loads the vwCdx rows of strClaveRec into dasInsRec. On failure, datInsRec and davInsRec keep
    ''' the rows of the previous recipe.
    ''' </summary>
    Private Sub Carga_Receta()
        Try
            cnnBDOpeInsRec.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsRec.Open()
            strInsRec = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveRec)
            dapInsRec.SelectCommand = New SqlCommand(strInsRec, cnnBDOpeInsRec)
            dasInsRec = New DataSet
            dapInsRec.Fill(dasInsRec, "tabInsRec")
            datInsRec = dasInsRec.Tables("tabInsRec")
            If Not dasInsRec Is Nothing Then

                davInsRec = New DataView
                davInsRec = dasInsRec.Tables("tabInsRec").DefaultView

            End If


        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString, _
                            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            dapInsRec.Dispose()
            dasInsRec.Dispose()
            cnnBDOpeInsRec.Close()
            cnnBDOpeInsRec.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' decFar is set to 1 before the query, so a missing OpeBas row or an unreadable ordinal 9
    ''' gives 1. A stored 0 stays 0, and Cuantifica_Basico treats that as adding nothing.
    ''' </summary>
    Private Sub Leer_Bas()
        decFar = 1
        Try
            cnnBDOpeBas.ConnectionString = modstrcnnBDOpe
            cnnBDOpeBas.Open()
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = " & PreparaStr(strClaveBas)
            cmdBas = New SqlCommand(strBas, cnnBDOpeBas)
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpeBas)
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

        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString)

        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()

            cnnBDOpeBas.Close()
            cnnBDOpeBas.Dispose()

        End Try
    End Sub


    ''' <summary>
    ''' Sets bolExisteIns when OpeCua already has strCveInsC and reads the stored quantity at
    ''' ordinal 5, which is where Alta_InsumoCuant puts the quantity. Errors are rethrown so the
    ''' caller skips the item instead of inserting a duplicate.
    ''' </summary>
    Private Sub Leer_InsumoCuant()
        Try
            bolExisteIns = False
            cnnBDOpeInsC.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsC.Open()
            strInsC = "SELECT * FROM OpeCua " & _
                      " WHERE OpeCua_Cve = " & PreparaStr(strCveInsC)
            cmdInsC = New SqlCommand(strInsC, cnnBDOpeInsC)
            dapInsC.SelectCommand = New SqlCommand(strInsC, cnnBDOpeInsC)
            darInsC = cmdInsC.ExecuteReader()

            If darInsC.HasRows Then
                If darInsC.Read Then
                    Try
                        decCanA = darInsC.GetDecimal(5)
                    Catch Except As Exception
                        decCanA = 0
                    End Try


                End If
                bolExisteIns = True

            End If

        Catch Except As Exception
            Throw

        Finally
            cmdInsC.Dispose()
            dapInsC.Dispose()
            If darInsC IsNot Nothing Then darInsC.Close()

            cnnBDOpeInsC.Close()
            cnnBDOpeInsC.Dispose()

        End Try

    End Sub

    Private Sub Modifica_InsumoCuant()
        Try
            ' Overwrites both quantity and amount with the totals the caller computed. No
            ' arithmetic is done in SQL.
            strInsC = "UPDATE OpeCua SET OpeCua_Can = " & PreparaStr(decCanIns) & _
                                       " ,OpeCua_Imp = " & PreparaStr(decUnitIns) & _
                        " WHERE OpeCua_Cve = " & PreparaStr(strCveInsC)

            dapInsC.UpdateCommand = New SqlCommand(strInsC, cnnBDOpe)

            strDatos = strInsC
            Actualiza_datos()

        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            dapInsC.Dispose()

        End Try

    End Sub

    Private Sub Alta_InsumoCuant()
        Try
            ' Column order: key, POS, item, local, warehouse, quantity, amount. The quantity sits
            ' at ordinal 5, which Leer_InsumoCuant reads back.
            strInsC = "INSERT INTO OpeCua VALUES (" & PreparaStr(strCveInsC) & "," & _
                                        PreparaStr(strClavePos) & "," & _
                                        PreparaStr(strClaveIns) & "," & _
                                        PreparaStr(strClaveLoc) & "," & _
                                        PreparaStr(strClaveAlm) & "," & _
                                        PreparaStr(decCanIns) & "," & _
                                        PreparaStr(decUnitIns) & ")"
            dapInsC.InsertCommand = New SqlCommand(strInsC, cnnBDOpe)
            strDatos = strInsC
            Actualiza_datos()

        Catch Except As Exception
            MessageBox.Show("Error al insertar ciudad: " & Err.Number & " " & Err.Description, _
                            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)


        Finally
            dapInsC.Dispose()

        End Try
    End Sub


    ''' <summary>
    ''' Loads the vwCdx rows keyed by the basic's own key, without the "5" prefix used for recipes,
    ''' into dasInsBas.
    ''' </summary>
    Private Sub Carga_Basico()
        Try
            cnnBDOpeInsBas.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsBas.Open()
            strInsBas = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveBas)
            dapInsBas.SelectCommand = New SqlCommand(strInsBas, cnnBDOpeInsBas)
            dasInsBas = New DataSet
            dapInsBas.Fill(dasInsBas, "tabInsBas")
            datInsBas = dasInsBas.Tables("tabInsBas")
            If Not dasInsBas Is Nothing Then

                davInsBas = New DataView
                davInsBas = dasInsBas.Tables("tabInsBas").DefaultView

            End If


        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString, _
                            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            dapInsBas.Dispose()
            dasInsBas.Dispose()
            cnnBDOpeInsBas.Close()
            cnnBDOpeInsBas.Dispose()

        End Try
    End Sub

#End Region

#Region "Todos los eventos"

    ''' <summary>
    ''' Divides every loaded row's aCan by aFco and copies aUco into aUni. For example, aCan 2500
    ''' with aFco 1000 gives 2.5. A null or zero factor counts as 1. Running it twice divides twice,
    ''' so it is only called right after a reload or while the rows are still in analysis units.
    ''' </summary>
    Private Sub Ajustar_UnidadCompra()
        'Ajusta cantidad a unidad de compra
        If davCdx.Table.Rows.Count > 0 Then
            ' Walks the table rather than the view, so filtered-out rows are converted too and
            ' stay consistent when the filter changes.
            For intK = 0 To davCdx.Table.Rows.Count - 1
                Try
                    dr3 = davCdx.Table.Rows(intK)


                    Try
                        strClaveIns = dr3("aIns")
                        Try
                            decFco = dr3("aFco")
                        Catch
                            decFco = 1
                        End Try
                        If decFco = 0 Then decFco = 1
                        dr3("aCan") = dr3("aCan") / decFco
                        dr3("aUni") = dr3("aUco")

                    Catch
                    End Try

                Catch Except As Exception
                    MessageBox.Show(Except.Message.ToString)


                End Try

            Next
        End If

    End Sub

#End Region

#Region "Proceso"

    Private Sub chkCom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCom.CheckedChanged
        ' Checking converts the rows already loaded. Unchecking reloads from vwCuaInsAlm to undo
        ' the division. So the rows are in analysis units whenever the box is unchecked.
        If chkCom.Checked Then
            grdCdx.CaptionText = "INSUMOS CUANTIFICADOS  en  unidad  de  Compra,    DEL  DIA  " & datFecVta.ToShortDateString
            Ajustar_UnidadCompra()
        Else
            grdCdx.CaptionText = "INSUMOS CUANTIFICADOS  en  unidad  de  Análisis,    DEL  DIA  " & datFecVta.ToShortDateString
            strCdx = "SELECT * FROM vwCuaInsAlm ORDER BY aAlm, aIns"
            Exhibe_Cdx()
            Procesa_grid()
        End If
        Exhibe_Unidad()

    End Sub

    ''' <summary>
    ''' Takes the sales date from ordinal 68 of the OpePrm row with key strClavePrm. Today's date is
    ''' used when the row is missing, the value is unreadable or the query fails.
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
                    Catch Except As Exception
                        datFecVta = Today.Date
                    End Try
                End If
            End If

        Catch Except As Exception
            MessageBox.Show(Except.Message.ToString, "Status", _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)


        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()

            cnnBDOpe.Close()
            cnnBDOpe.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Hands the report form its inputs through module fields: report number 12, the date line, a
    ''' filter description and the current davCdx. The report therefore prints exactly the filtered
    ''' rows and units on screen. The action is then logged with type "R".
    ''' </summary>
    Private Sub Imprimir_reporte()
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        modRep = 12
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modFiltros = ""
        ' The description starts with the local number and name, then adds the unit and any item
        ' or warehouse code with its label.
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If chkCom.Checked Then
            modFiltros = modFiltros & "  - En unidad de Compra."
        Else
            modFiltros = modFiltros & "  - En unidad de Análisis."
        End If

        If txtPlu.Text <> "" Then
            modFiltros = modFiltros & "  " & txtPlu.Text & " " & lblPlu.Text.Trim & ","
        End If

        If txtAlm.Text <> "" Then
            modFiltros = modFiltros & "  " & txtAlm.Text & " " & lblAlm.Text.Trim
        End If

        modDataView = davCdx
        Dim frmLis As New frmIar_ImpReportes

        ' Opened minimized, because this path runs during Load in mode 1.
        frmLis.WindowState = FormWindowState.Minimized
        frmLis.ShowDialog()
        'Registro de seguridad
        strTipo = "R"
        strActividad = "Reporte: Cuantificacion de in sumos por almacen. " & modFiltros
        Registra_seguridad()


        Cursor.Current = System.Windows.Forms.Cursors.Default
        txtPlu.Focus()

    End Sub

    ''' <summary>
    ''' Clears the filters and reloads OpeCua. The boxes are cleared first, so the new unfiltered
    ''' view matches them. The purchase-unit conversion is reapplied when chkCom is checked.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Inicializar_camposTxt()
        strCdx = "SELECT * FROM vwCuaInsAlm ORDER BY aAlm, aIns"
        Exhibe_Cdx()
        If chkCom.Checked Then Ajustar_UnidadCompra()
        Exhibe_totales()
        Cursor.Current = System.Windows.Forms.Cursors.Default
        txtPlu.Focus()

    End Sub

    ''' <summary>
    ''' Order matters: vwVta is loaded, OpeCua is rebuilt from it, the grid is reloaded from
    ''' vwCuaInsAlm, units are converted if chosen, and finally the current filter and totals are
    ''' reapplied.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        Cargar_Vta()
        Cuantifica_Vta()
        strCdx = "SELECT * FROM vwCuaInsAlm ORDER BY aAlm, aIns"
        Exhibe_Cdx()
        If chkCom.Checked Then Ajustar_UnidadCompra()
        Procesa_grid()


    End Sub

    ''' <summary>
    ''' Same report preparation as Imprimir_reporte, but the report window opens at normal size for
    ''' interactive use.
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        modRep = 12
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If chkCom.Checked Then
            modFiltros = modFiltros & "  - En unidad de Compra."
        Else
            modFiltros = modFiltros & "  - En unidad de Análisis."
        End If

        If txtPlu.Text <> "" Then
            modFiltros = modFiltros & "  " & txtPlu.Text & " " & lblPlu.Text.Trim & ","
        End If

        If txtAlm.Text <> "" Then
            modFiltros = modFiltros & "  " & txtAlm.Text & " " & lblAlm.Text.Trim
        End If

        modDataView = davCdx
        Dim frmLis As New frmIar_ImpReportes

        frmLis.ShowDialog()
        'Registro de seguridad
        strTipo = "R"
        strActividad = "Reporte: Cuantificacion de in sumos por almacen. " & modFiltros

        Registra_seguridad()

        Cursor.Current = System.Windows.Forms.Cursors.Default
        txtPlu.Focus()

    End Sub

#End Region

End Class
End Namespace
