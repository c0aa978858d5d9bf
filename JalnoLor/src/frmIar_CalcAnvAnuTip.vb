' Shows an annual sales analysis grouped by classification, loaded from the view vwAnvAnuTip, and
' lets the user narrow it by a classification combo and an optional branch code. Both filters are
' applied as a RowFilter on one shared DataView, and the total labels are recomputed from whatever
' rows stay visible. The Calcular button rebuilds the OpeVta table from the fixed-width sales file
' Order1.que, reloads the view, and recosts each visible row from its recipe lines. Most
' intermediate values travel between methods through form-level fields rather than parameters, so
' several methods only work when called in the order the handlers use. A double-click hands the
' chosen row's keys back through module variables, and Print passes the view and totals to a
' report form.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Namespace JalnoLor
Public Class frmIar_CalcAnvAnuTip

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

#Region " Variables "
    ''' <summary>
    ''' Each query family gets its own SqlConnection because a SqlConnection carries only one open
    ''' data reader at a time by default; Calcular_Ventas, for example, keeps readers open on
    ''' cnnBDOpePlu and cnnBDOpeIar while it writes over cnnBDOpe.
    ''' </summary>
    Dim claExhibeLogo As New claseExhibeLogo
    Dim cnnBDOpe As New SqlConnection, cnnBDLoc As New SqlConnection
    Dim cnnBDOpePos As New SqlConnection, cnnBDOpeLoc As New SqlConnection
    Dim cnnBDOpePlu As New SqlConnection, cnnBDOpeVnc As New SqlConnection
    Dim cnnBDOpeFec As New SqlConnection, cnnBDOpeRec As New SqlConnection
    Dim cnnBDOpeBas As New SqlConnection, cnnBDOpePlus As New SqlConnection
    Dim cnnBDOpeAlm As New SqlConnection, cnnBDOpeIar As New SqlConnection
    Dim cnnBDOpeCdx As New SqlConnection, cnnBDOpeAnv As New SqlConnection
    Dim cnnBDOpeCdc As New SqlConnection
    Dim cnnBDOpeCdxPru As New SqlConnection
    ''' <summary>
    ''' Each prefix (Pos, Fec, Tip, Cdx and so on) has its own adapter, command, reader, DataSet,
    ''' DataView and DataTable fields; each load method overwrites its own set on every call, so no
    ''' value survives from one load to the next.
    ''' </summary>
    Dim dapPos As New SqlDataAdapter, cmdPos As New SqlCommand
    Dim darPos As SqlDataReader, dasPos As New DataSet, strPos As String
    Dim davPos As New DataView, datPos As New DataTable
    Dim dapFec As New SqlDataAdapter, dasFec As New DataSet
    Dim cmdFec As New SqlCommand, strFec As String
    Dim davFec As New DataView, datFec As New DataTable
    Dim dapTip As New SqlDataAdapter, dasTip As New DataSet
    Dim cmdTip As New SqlCommand, strTip As String
    Dim davTip As New DataView, datTip As New DataTable
    Dim dapLoc As New SqlDataAdapter
    Dim cmdLoc As New SqlCommand, darLoc As SqlDataReader
    Dim dasLoc As New DataSet, strLoc As String
    Dim davLoc As New DataView, datLoc As New DataTable
    Dim dapCdc As New SqlDataAdapter
    Dim cmdCdc As New SqlCommand, darCdc As SqlDataReader
    Dim dasCdc As New DataSet, strCdc As String
    Dim davCdc As New DataView, datCdc As New DataTable
    Dim dapRec As New SqlDataAdapter, dasRec As New DataSet
    Dim cmdRec As New SqlCommand, strRec As String
    Dim davRec As New DataView, datRec As New DataTable
    Dim darRec As SqlDataReader
    Dim dapVnc As New SqlDataAdapter
    Dim dasVnc As New DataSet, cmdVnc As New SqlCommand
    Dim strVnc As String, davVnc As New DataView, datVnc As New DataTable
    Dim darVnc As SqlDataReader
    Dim dapBas As New SqlDataAdapter, dasBas As New DataSet
    Dim cmdBas As New SqlCommand, darBas As SqlDataReader
    Dim strBas As String, davBas As New DataView, datBas As New DataTable
    Dim dapPlu As New SqlDataAdapter
    Dim cmdPlu As New SqlCommand, darPlu As SqlDataReader
    Dim dasPlu As New DataSet, strPlu As String
    Dim davPlu As New DataView, datPlu As New DataTable
    Dim dapPlus As New SqlDataAdapter
    Dim cmdPlus As New SqlCommand, darPlus As SqlDataReader
    Dim dasPlus As New DataSet, strPlus As String
    Dim davPlus As New DataView, datPlus As New DataTable
    Dim dapAlm As New SqlDataAdapter
    Dim cmdAlm As New SqlCommand, darAlm As SqlDataReader
    Dim dasAlm As New DataSet, strAlm As String
    Dim davAlm As New DataView, datAlm As New DataTable
    Dim dapIar As New SqlDataAdapter
    Dim cmdIar As New SqlCommand, darIar As SqlDataReader
    Dim dasIar As New DataSet, strIar As String
    Dim davIar As New DataView, datIar As New DataTable
    Dim dapCdx As New SqlDataAdapter
    Dim cmdCdx As New SqlCommand, darCdx As SqlDataReader
    Dim dasCdx As New DataSet, strCdx As String
    Dim davCdx As New DataView, datCdx As New DataTable
    Dim dapAnv As New SqlDataAdapter
    Dim cmdAnv As New SqlCommand, darAnv As SqlDataReader
    Dim dasAnv As New DataSet, strAnv As String
    Dim davAnv As New DataView, datAnv As New DataTable
    Dim dapCdxPru As New SqlDataAdapter
    Dim cmdCdxPru As New SqlCommand, darCdxPru As SqlDataReader
    Dim dasCdxPru As New DataSet, strCdxPru As String
    Dim davCdxPru As New DataView, datCdxPru As New DataTable
    Dim dapOpe As New SqlDataAdapter, dasOpe As New DataSet
    Dim darOpe As SqlDataReader, cmdOpe As New SqlCommand
    Dim davOpe As New DataView, strOpe As String
    Dim strDatos As String, cmdDatos As New SqlCommand
    Dim frmConPos As New frmIar_ConsultarTerminalesPos
    Dim frmConPlu As New frmIar_ConsultaPlus
    Dim frmConLoc As New frmIar_ConsultarLocs
    Dim frmConAlm As New frmIar_ConsultaAlmacen
    Dim frmCalculando As New frmIar_Calculando
    Dim claCtoBas As New claseCostoBasico
    Dim frmMsgRec As New frmIar_MsgRecVer
    Dim frmMsgTabRef As New frmIar_MsgTabRef


    ''' <summary>
    ''' Shared row cursors: dr1 serves the loops over the main table and the combo source, and dr2
    ''' serves the recipe lines read inside Calcular_CostoUnitarioReceta, which runs while dr1 is
    ''' still in use by its caller.
    ''' </summary>
    Dim dr1, dr2 As DataRow
    Dim bolExisteSel As Boolean, intMensaje As Integer, Respuesta As Object
    Dim bolError As Boolean, bolExistePos, bolExistePlu, bolExisteAlm As Boolean
    Dim bolExisteIar, bolExisteLoc As Boolean
    Dim strTemporal, strVecPos, strClave, strCvePlu As String
    Dim strPosX, strPluX, strAlmX, strCveX, strLocal As String
    Dim strFilT, strFilC, strFilS, strFilTip As String
    ''' <summary>
    ''' intI and intJ are form-level loop counters; nested calls must use different ones, as
    ''' Calcular_CostoDeVenta (intI) and Calcular_CostoUnitarioReceta (intJ) do.
    ''' </summary>
    Dim MsgErr(10) As String, intI, intJ, intCve As Integer
    ''' <summary>
    ''' Evaluated once when the form is built, from the first two characters of the current
    ''' directory, for example "C:" giving "C:\TrfIar"; the later ChDir in Calcular_Ventas does not
    ''' change it.
    ''' </summary>
    Dim strPathOrder As String = Mid(CurDir(), 1, 2) & "\TrfIar"
    Dim strOrder1 As String = "Order1.que"
    Dim bolExistePosb As Boolean
    Dim strPluToCsv As String = "PLUtoCSV.csv", proLoc As New Process
    Dim strLinea, strNumPlu, strNomPlu, strNcoPlu As String
    Dim decPr1Plu, decPr2Plu, decPr3Plu As Decimal
    Dim intK, intLinea, intReg, intMax As Integer
    Dim strPF, strPathWget, str1, str2, strPathCalc As String
    Dim strDirSie As String = "\Programas Ejemplo"
    Dim strFue, strDes As String
    Dim strPathPos As String = "\Pos"
    Dim strClaveRec, strClaveBas As String
    Dim strFiltro, strFilPos, strFilPlu, strFilAlm, strFilLoc, strFilFecha As String
    Dim strFiltroX As String
    Dim decPmi, decPreVta, decPorCto1, decPorCto2, decCtoMap, decCtoMao As Decimal
    Dim decCtoEqu, decCtoDir, decmanInt, decUsoHer, decCtoInd, decCtoUni, decCtoRec As Decimal
    Dim decPde, decCto, decCtoBas, decFr As Decimal
    Dim intRec As Integer, bolExisteRec As Boolean
    Dim strClavePos, strTPos, strCve, strNumAlm As String
    Dim strFecVta, strFechag, strPrm As String
    ''' <summary>
    ''' Key of the single OpePrm row that both Leer_FechaVta2 and Leer_LocAsignada read.
    ''' </summary>
    Dim strClavePrm As String = "0001"
    ''' <summary>
    ''' Set from OpePrm at load, then replaced by the date found in the sales file whenever
    ''' Calcular_registrosOrder1 runs.
    ''' </summary>
    Dim datFecVta As Date
    Dim intLoc, intHor As Integer
    Dim decSubPlu, decTotPlu As Decimal, decSubVta, decTotVta As Decimal
    Dim decSubImp, decTotImp, decTotPlus, decPlus As Decimal
    Dim decDif, decPor, decCan, decVta As Decimal
    Dim decTotCto, decTotDif, decTotPor, decPluDif, decTotPluDif As Decimal
    Dim decAju, decTotAju, decTotIva As Decimal, decVtaBruta, decAjuSiva As Decimal
    Dim decTotCob, decTotVnc, decTotBruta, decNet, decMnu, decPlu As Decimal
    Dim decPmn, decIva, decVnc, decIvaVnc, decPer, decTotPer As Decimal
    Dim strFechaIni, strFechaFin As String
    Dim datFecha1, datFecha2 As Date, strFec1, strFec2 As String

    Dim bolExisteSuc As Boolean
    Dim strFilSuc As String
    Dim claRegSeg As New claseRegistraSeguridad
#End Region

    ''' <summary>
    ''' The order here matters: the combo is filled before Inicializar_filtros selects index 0,
    ''' Leer_LocAsignada sets modNumLoc before it is copied into txtSuc, and Exhibe_Cdx loads the
    ''' view before Procesa_grid filters it.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Cleared so that a caller reading modClavePos after the form closes sees an empty key
        ' unless a row was double-clicked.
        modClavePos = ""
        strPos = ""
        Msg_Error()
        ' With mMet 0, the POS-B marker under strPathOrder is checked only when the flag at
        ' position 137 of modVecCom is not "1"; Dir returns an empty string when the path does not
        ' exist, which triggers the warning.
        Select Case mMet
            Case 0
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If Dir(strPathOrder & "\POS-B") = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." & vbCr _
                        & vbCr & "Instale la Venta.", "Venta, no instalada", _
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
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
        ' With modStaRep equal to 1 the recalculation button is hidden, so the form only displays
        ' the stored data.
        If modStaRep = 1 Then CalcularToolStripButton.Visible = False
        Leer_FechaVta2()
        Cargar_CmbTip()
        Inicializar_filtros()
        grdCdx.CaptionText = "ANALISIS  DE  LA  VENTA  ANUAL  POR  CLASIFICACION"

        lblFecVta.Text = datFecVta.ToShortDateString
        strFechag = Format(datFecVta.Date, "yyyyMMdd")
        Leer_LocAsignada()
        strCdx = "SELECT * FROM vwAnvAnuTip ORDER BY aMes, aTip"
        Exhibe_Cdx()
        ' Setting txtSuc.Text raises TextChanged when the text changes, and a three-character value
        ' looks up the branch. Procesa_grid then filters the fresh view by both boxes.
        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If
        Procesa_grid()
        ' The grid is published through mGrd just before ResizeGrid, which is called with no
        ' argument.
        Dim claResizeForm As New claseResizeForm
        claResizeForm.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdCdx
        claResizeForm.ResizeGrid()
        Me.CenterToScreen()
        Dim clase_LogoSierra As New claseLogoSierra
        clase_LogoSierra.clase_ExhibeLogo()
        ' Logo and icon are set in separate Try blocks, so a failure in one does not stop the
        ' other or abort the load.
        Try
            PicLogo.Image = clase_LogoSierra.clase_picLogo1c
        Catch ex As Exception
        End Try
        Try
            Me.Icon = clase_LogoSierra.clase_icon
        Catch ex As Exception
        End Try
        cmbTip.Focus()
    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.Closed
    End Sub

    ''' <summary>
    ''' Changing the classification reapplies both filters and refreshes the totals for the rows
    ''' that remain.
    ''' </summary>
    Private Sub cmbTip_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTip.SelectedIndexChanged
        Procesa_grid()
        ImprimirToolStripButton1.Enabled = True
        cmbTip.Focus()
    End Sub

    ''' <summary>
    ''' The filter is set before the grid is rebound, and totals are recomputed only when the grid
    ''' reports a current row, that is, an index other than -1.
    ''' </summary>
    Private Sub Procesa_grid()
        Ejecuta_Proceso()
        grdCdx.DataSource = davCdx
        If grdCdx.CurrentRowIndex <> -1 Then Exhibe_totales()
    End Sub

    Private Sub Ejecuta_Proceso()
        ' The combo's index is used directly as the aTip value: index 2 gives "(aTip = '2')", and
        ' with nothing selected the index -1 gives "(aTip = '-1')".
        strFilTip = "(aTip = " & PreparaStr(cmbTip.SelectedIndex.ToString) & ")"
        ' The trailing asterisk makes this a prefix match, so a partial code such as "01" becomes
        ' "(aNumSuc LIKE '01*')" and matches every branch starting with 01.
        strFilSuc = "(aNumSuc LIKE " & PreparaStr(txtSuc.Text & "*") & ")"
        strFiltro = ""
        If cmbTip.SelectedIndex <> 5 Then strFiltro = strFilTip

        ' With index 2 and branch "001" the result is "(aTip = '2') AND (aNumSuc LIKE '001*')";
        ' with index 5 and an empty box it stays empty.
        If strFiltro = "" Then
            If txtSuc.Text <> "" Then strFiltro = strFilSuc
        Else
            If txtSuc.Text <> "" Then strFiltro = strFiltro & " AND " & strFilSuc
        End If
        ' An empty RowFilter shows every row of the table.
        davCdx.RowFilter = strFiltro
    End Sub

    ''' <summary>
    ''' Sums net, adjustment, VAT, cost, quantity, aPlu and aPer over the filtered rows, then
    ''' derives the margin and the cost percentage from the sums.
    ''' </summary>
    Private Sub Calcular_decTotImp()
        intReg = davCdx.Count.ToString
        decSubImp = 0 : decTotImp = 0
        decTotCto = 0 : decTotPlus = 0 : decTotPluDif = 0 : decTotAju = 0 : decTotIva = 0 : decTotPer = 0
        If davCdx.Count > 0 Then
            ' intReg receives the row count through an implicit string-to-integer conversion,
            ' which Option Strict Off allows.
            For intI = 1 To intReg
                ' Each row is reached by moving the grid's current row to it and then indexing
                ' davCdx with that position, which relies on the grid being bound to davCdx; the
                ' grid is left positioned on the last row.
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = davCdx(grdCdx.CurrentRowIndex)("aNet")
                decAju = davCdx(grdCdx.CurrentRowIndex)("aAju")
                decIva = davCdx(grdCdx.CurrentRowIndex)("aIva")
                decCto = davCdx(grdCdx.CurrentRowIndex)("aCto")
                decPlus = davCdx(grdCdx.CurrentRowIndex)("aCan")
                decPluDif = davCdx(grdCdx.CurrentRowIndex)("aPlu")
                decPer = davCdx(grdCdx.CurrentRowIndex)("aPer")
                decTotImp += decSubImp
                decTotAju += decAju
                decTotIva += decIva
                decTotCto += decCto
                decTotPlus += decPlus
                decTotPluDif += decPluDif
                decTotPer += decPer
            Next
        End If
        decTotDif = decTotImp - decTotCto
        ' A zero net total gives 0 percent instead of dividing by zero; otherwise net 1000 and
        ' cost 350 give 35.0, or 65.0 when the flag at position 167 of modVecCom is "1".
        If decTotImp = 0 Then
            decTotPor = 0
        Else
            decTotPor = decTotCto / decTotImp * 100
            If Mid(modVecCom, 167, 1) = "1" Then decTotPor = 100 - decTotPor
        End If
    End Sub

    ''' <summary>
    ''' Selects the whole row under the cursor so the highlight matches the row a double-click would
    ''' return.
    ''' </summary>
    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If
    End Sub

    ''' <summary>
    ''' A double-click on a real row returns its keys through module variables and closes the form;
    ''' with no current row nothing happens.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
   Handles grdCdx.DoubleClick
        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The row's PLU key, and its POS key where the view has one, are handed back through module
    ''' variables before the form closes.
    ''' </summary>
    Private Sub Asigna_campos()
        If davCdx.Table.Columns.Contains("aPos") Then modClavePos = davCdx(grdCdx.CurrentRowIndex)("aPos").ToString.Trim
        modClavePlu = davCdx(grdCdx.CurrentRowIndex)("aPlu").ToString.Trim
    End Sub

    ''' <summary>
    ''' Runs the query in strCdx into a new DataSet and binds the table's default view to the grid,
    ''' then fills the derived columns and totals; on a query error a message is shown and the
    ''' method still goes on to the print-button check and the totals.
    ''' </summary>
    Private Sub Exhibe_Cdx()
        Try
            dasCdx.Clear()
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe : cnnBDOpeCdx.Open()
            dapCdx.SelectCommand = New System.Data.SqlClient.SqlCommand(strCdx, cnnBDOpeCdx)
            dasCdx = New DataSet
            dapCdx.Fill(dasCdx, "tabCdx") : datCdx = dasCdx.Tables("tabCdx")
            If Not (dasCdx Is Nothing) Then
                davCdx = New DataView : davCdx = dasCdx.Tables("tabCdx").DefaultView
                grdCdx.DataSource = davCdx
            End If
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdx.Dispose() : dasCdx.Dispose() : cnnBDOpeCdx.Close() : cnnBDOpeCdx.Dispose()
        End Try
        ' Printing is enabled only when the loaded view has rows.
        If davCdx.Count > 0 Then
            If cmbTip.SelectedIndex.ToString <> "" Then
                ImprimirToolStripButton1.Enabled = True
            Else
                ImprimirToolStripButton1.Enabled = False
            End If
        Else
            ImprimirToolStripButton1.Enabled = False
        End If
        ' The derived columns are written into the table before the totals are shown, so the grid
        ' and the labels come from the same load.
        Calcular_Porcentajes()
        Exhibe_totales()
    End Sub

    ''' <summary>
    ''' Walks the table by row position up to the view's count; the two match here because this runs
    ''' right after the load, before any RowFilter is applied to the fresh default view.
    ''' </summary>
    Private Sub Calcular_Porcentajes()
        For intJ = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intJ)
                Try
                    decVta = dr1("aImp")
                    decCto = dr1("aCto")
                    decMnu = dr1("aMnu")
                    decPlu = dr1("aPlu")
                    decAju = dr1("aAju")
                    decIva = dr1("aIva")
                    decNet = dr1("aNet")
                    ' Worked example: aNet 200, aCto 50, aVnc 20, aIva 32, aIvn 3.2, aAju 10 give
                    ' aDif 150, aPor 25, aNe2 220, aIvt 35.2, aCot 255.2 and aBru 265.2.
                    dr1("aDif") = dr1("aNet") - dr1("aCto")
                    decAjuSiva = decAju / (1 + (modIva / 100))
                    ' A zero or negative net gives 0 percent; otherwise the cost share is taken,
                    ' or its complement to 100 when the flag at position 167 of modVecCom is "1".
                    If decNet <= 0 Then
                        decPor = 0
                    Else
                        decPor = decCto / decNet * 100
                        If Mid(modVecCom, 167, 1) = "1" Then decPor = 100 - decPor
                    End If
                    ' aPmn is aPlu as a percentage of aMnu, and a zero aMnu gives 0 instead of a
                    ' division error.
                    If decMnu = 0 Then
                        decPmn = 0
                    Else
                        decPmn = decPlu / decMnu * 100
                    End If
                    dr1("aPor") = decPor
                    dr1("aPmn") = decPmn
                    dr1("aNe2") = dr1("aNet") + dr1("aVnc")
                    dr1("aIvt") = dr1("aIva") + dr1("aIvn")
                    dr1("aCot") = dr1("aNe2") + dr1("aIvt")
                    dr1("aBru") = dr1("aCot") + dr1("aAju")
                Catch expArgs As Exception
                    ' A failing row, for example one with a DBNull in a column used in arithmetic,
                    ' is reported and the loop moves on to the next row.
                    MessageBox.Show(expArgs.Message.ToString)
                End Try
            Catch expArgs As Exception
                MessageBox.Show(expArgs.Message.ToString)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Recomputes the view totals, then reloads vwVnc and adds its amount, split into net and VAT,
    ''' to the labels.
    ''' </summary>
    Private Sub Exhibe_totales()
        Calcular_decTotImp()
        Leer_Vnc()
        Try
            ' Compute returns DBNull when vwVnc has no rows, and datVnc can be Nothing if Leer_Vnc
            ' failed; both end in the exception branch, which uses 0.
            decVnc = datVnc.Compute("SUM(aImp)", "")
        Catch expArgs As Exception
            decVnc = 0
        End Try
        ' With modIvi "1" the amount already includes VAT and is split: at modIva 16, 116 becomes
        ' VAT 16 and net 100; otherwise VAT is added on top, so 100 gets VAT 16.
        If modIvi = "1" Then
            decIvaVnc = decVnc - (decVnc / (1 + (modIva / 100)))
            decVnc = decVnc - decIvaVnc
        Else
            decIvaVnc = decVnc * (modIva / 100)
        End If
        ' Gross sale is net plus VAT plus adjustments, all taken from the filtered rows.
        decVtaBruta = decTotImp + decTotIva + decTotAju
        decTotCob = decTotVnc + decTotImp + decTotIva + decVnc
        decTotBruta = decTotCob + decTotAju
        lblNeta.Text = Format(decTotImp, "#,##0.00")
        lblIva.Text = Format(decTotIva, "#,##0.00")
        lblVnc.Text = Format(decVnc, "#,##0.00")
        lblNetVnc.Text = Format(decTotImp + decTotIva, "#,##0.00")
        lblAju.Text = Format(decTotAju, "#,##0.00")
        lblBruta.Text = Format(decVtaBruta, "#,##0.00")
        lblTot.Text = davCdx.Count.ToString
        ' Cost is shown with four decimals, unlike the two used for the money labels.
        lblCto.Text = Format(decTotCto, "#,##0.0000")
        lblDif.Text = Format(decTotDif, "#,##0.00")
        lblPor.Text = Format(decTotPor, "##0.0")
        lblPlus.Text = Format(decTotPlus, "#,##0")
        ' This second assignment is what lblVnc ends up showing: the amount plus its VAT, 116 in
        ' the example above.
        lblVnc.Text = Format(decVnc + decIvaVnc, "#,##0.00")
        lblPer.Text = Format(decTotPer, "#,##0.00")
    End Sub

    ''' <summary>
    ''' Runs whatever query strPlus holds, so the caller must set strPlus first.
    ''' </summary>
    Private Sub Cargar_plus()
        Try
            dasPlus.Clear()
            cnnBDOpePlus.ConnectionString = modstrcnnBDOpe : cnnBDOpePlus.Open()
            dapPlus.SelectCommand = New System.Data.SqlClient.SqlCommand(strPlus, cnnBDOpePlus)
            dasPlus = New DataSet
            dapPlus.Fill(dasPlus, "tabPlus") : datPlus = dasPlus.Tables("tabPlus")
            If Not (dasPlus Is Nothing) Then
                davPlus = New DataView : davPlus = dasPlus.Tables("tabPlus").DefaultView
            End If
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPlus.Dispose() : dasPlus.Dispose() : cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads every row of vwPos into davPos, replacing the previous DataSet.
    ''' </summary>
    Private Sub Cargar_Pos()
        Try
            dasPos.Clear()
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe : cnnBDOpePos.Open()
            strPos = "SELECT * FROM vwPos "
            dapPos.SelectCommand = New System.Data.SqlClient.SqlCommand(strPos, cnnBDOpePos)
            dasPos = New DataSet
            dapPos.Fill(dasPos, "tabPos") : datPos = dasPos.Tables("tabPos")
            If Not (dasPos Is Nothing) Then
                davPos = New DataView : davPos = dasPos.Tables("tabPos").DefaultView
            End If
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPos.Dispose() : dasPos.Dispose() : cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Fills entries 0 to 7 of MsgErr; ValidaDesc uses entry 0.
    ''' </summary>
    Private Sub Msg_Error()
        MsgErr(0) = "Este campo requiere información" : MsgErr(1) = "No se permite la comilla"
        MsgErr(2) = "Solo números" : MsgErr(3) = "Solo letras"
        MsgErr(4) = "Seleccione una fecha" : MsgErr(5) = "Opción inválida"
        MsgErr(6) = "No existe la clave de ciudad"
        MsgErr(7) = "No existe la tabla de iva"
    End Sub

    ''' <summary>
    ''' A description that is empty or starts with a space is rejected with a beep and an error icon
    ''' next to txtDesc.
    ''' </summary>
    Private Function ValidaDesc() As Boolean
        If txtDesc.Text = "" Or Len(txtDesc.Text) = 0 Or Mid(txtDesc.Text, 1, 1) = " " Then
            Beep() : Me.ErrorProv.SetError(Me.txtDesc, MsgErr(0)) : Return False
        Else
            Me.ErrorProv.SetError(Me.txtDesc, "")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Turns a value into a SQL literal: blank text becomes unquoted NULL, single quotes are
    ''' doubled, and the result is trimmed and quoted, so "O'Hara " becomes 'O''Hara'. Decimal
    ''' arguments are converted to text implicitly under Option Strict Off, so 0 becomes '0', not
    ''' NULL.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then Return "NULL"
        strValor = Replace(strValor, "'", "''")
        Return "'" & strValor.Trim & "'"
    End Function

    ''' <summary>
    ''' intMensaje picks the prompt; only case 1 stores the user's answer, in Respuesta.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", _
                 MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            Case 2 : MessageBox.Show("El registro está relacionado", "Opción no permitida!", _
             MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Select
    End Sub

    ''' <summary>
    ''' Deletes every row of OpeIar2; the statement actually runs because it is copied to strDatos,
    ''' which Actualiza_datosOpe executes, not through the adapter's DeleteCommand.
    ''' </summary>
    Private Sub Borrar_TabRefTot()
        Try
            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New System.Data.SqlClient.SqlCommand(strOpe, cnnBDOpe) : strDatos = strOpe
            Actualiza_datosOpe()
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs strDatos on cnnBDOpe as it is and does not open it, so cnnBDOpe must already be open,
    ''' as it is inside Calcular_Ventas.
    ''' </summary>
    Private Sub Actualiza_datos2()
        Try
            cmdDatos = New System.Data.SqlClient.SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message)
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Unlike PreparaStr, this removes single quotes instead of doubling them and returns the text
    ''' unquoted.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String
        If strValor.Trim = "" Then Return "NULL"
        Return Replace(strValor, "'", "").Trim
    End Function

    ''' <summary>
    ''' Opens cnnBDOpe itself and closes it afterwards, so it must not be called while cnnBDOpe is
    ''' already open; Borrar_Ventas runs it before Calcular_Ventas opens that connection.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe : cnnBDOpe.Open()
            cmdDatos = New System.Data.SqlClient.SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch expArgs As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & _
            Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close() : cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Recosts every row that passes the current RowFilter and writes the results into the
    ''' in-memory table. Both connections stay open for the whole loop because Leer_Rec and
    ''' Calcular_CostoUnitarioReceta expect them open.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe : cnnBDOpeRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe : cnnBDOpeCdxPru.Open()
        For intI = 0 To davCdx.Count - 1
            Try
                dr1 = davCdx(intI).Row
                ' Recipe keys are the PLU prefixed with "5", so aPlu "00123" looks up recipe
                ' "500123".
                strClaveRec = "5" & dr1("aPlu")
                decCan = dr1("aCan")
                decVta = dr1("aImp")
                Leer_Rec()
                ' These accumulators must be cleared for each row because
                ' Calcular_CostoUnitarioReceta adds into them with +=; otherwise one row's cost
                ' would carry into the next.
                decCtoMap = 0 : decCtoMao = 0 : decCtoEqu = 0 : decCtoDir = 0
                decmanInt = 0 : decUsoHer = 0 : decCtoInd = 0 : decCtoUni = 0
                Calcular_CostoUnitarioReceta()
                ' With a unit cost of 2.5, quantity 40 and aImp 250, aCto becomes 100, aDif 150
                ' and aPor 40.
                dr1("aCto") = decCtoUni * decCan
                dr1("aDif") = decVta - (decCtoUni * decCan)
                ' Here the percentage is based on aImp rather than aNet and is not complemented,
                ' and a zero aImp gives 0.
                If dr1("aImp") = 0 Then
                    dr1("aPor") = 0
                Else
                    dr1("aPor") = (dr1("aCto") / dr1("aImp")) * 100
                End If
            Catch expArgs As Exception
                MessageBox.Show(expArgs.Message.ToString)
            End Try
        Next
        cnnBDOpeRec.Close() : cnnBDOpeRec.Dispose()
        cnnBDOpeCdxPru.Close() : cnnBDOpeCdxPru.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the recipe header for strClaveRec over cnnBDOpeRec, which the caller opens. Columns 10
    ''' to 13 are read by position, each falling back to 0 on a null or type mismatch. When no row
    ''' matches, bolExisteRec stays False and decPmi keeps the value from the previous call.
    ''' </summary>
    Private Sub Leer_Rec()
        Try
            bolExisteRec = False
            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = " & PreparaStr(strClaveRec)
            cmdRec = New System.Data.SqlClient.SqlCommand(strRec, cnnBDOpeRec)
            dapRec.SelectCommand = New System.Data.SqlClient.SqlCommand(strRec, cnnBDOpeRec)
            darRec = cmdRec.ExecuteReader
            If darRec.HasRows Then
                If darRec.Read Then
                    Try
                        decPmi = darRec.GetDecimal(10)
                    Catch expArgs As Exception
                        decPmi = 0
                    End Try
                    Try
                        decPreVta = darRec.GetDecimal(11)
                    Catch expArgs As Exception
                        decPreVta = 0
                    End Try
                    Try
                        decPorCto1 = darRec.GetDecimal(12)
                    Catch expArgs As Exception
                        decPorCto1 = 0
                    End Try
                    Try
                        decPorCto2 = darRec.GetDecimal(13)
                    Catch expArgs As Exception
                        decPorCto2 = 0
                    End Try
                    bolExisteRec = True
                End If
            End If
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message.ToString)
        Finally
            cmdRec.Dispose() : dapRec.Dispose() : darRec.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the whole vwVnc view each time the totals are refreshed, on its own connection.
    ''' </summary>
    Private Sub Leer_Vnc()
        Try
            dasVnc.Clear()
            cnnBDOpeVnc.ConnectionString = modstrcnnBDOpe : cnnBDOpeVnc.Open()
            strVnc = "SELECT * FROM vwVnc"
            dapVnc.SelectCommand = New System.Data.SqlClient.SqlCommand(strVnc, cnnBDOpeVnc)
            dasVnc = New DataSet : dapVnc.Fill(dasVnc, "tabVnc")
            datVnc = dasVnc.Tables("tabVnc")
            If Not (dasVnc Is Nothing) Then
                davVnc = New DataView
                davVnc = dasVnc.Tables("tabVnc").DefaultView
            End If
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapVnc.Dispose() : dasVnc.Dispose()
            cnnBDOpeVnc.Close() : cnnBDOpeVnc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Sums the cost of each recipe line from vwCdx into material (first ingredient digit 0, 1 or
    ''' 4), labour (2) or equipment (3), then adds indirect, maintenance and tool-use shares. Lines
    ''' whose ingredient code starts with any other character are not added.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()
        Try
            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveRec)
            dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            dasCdxPru = New DataSet : dapCdxPru.Fill(dasCdxPru, "tabCdxPru")
            datCdxPru = dasCdxPru.Tables("tabCdxPru")
            If Not (dasCdxPru Is Nothing) Then
                davCdxPru = New DataView
                davCdxPru = dasCdxPru.Tables("tabCdxPru").DefaultView
                ' Only decCtoRec is reset here; the three group accumulators rely on the caller
                ' having zeroed them.
                decCtoRec = 0
                For intJ = 0 To davCdxPru.Count - 1
                    Try
                        dr2 = dasCdxPru.Tables("tabCdxPru").Rows(intJ)
                        Try
                            decPde = dr2("aPde")
                        Catch expArgs As Exception
                            decPde = 0
                        End Try
                        ' Codes starting with "4" get their unit price from claseCostoBasico
                        ' divided by the OpeBas factor; all other codes use the line's own aPan
                        ' price.
                        If Mid(dr2("aIns"), 1, 1) = "4" Then
                            strClaveBas = dr2("aIns")
                            claCtoBas.ClaveBasico = strClaveBas : claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            ' Preset to 1 so that a missing OpeBas row or a failed read leaves the
                            ' base cost undivided.
                            decFr = 1
                            Leer_decFr()
                            ' Line cost is volume times (1 + waste percent) times unit price: aVol
                            ' 2, aPde 10 and a price of 5 give 11.
                            decCto = dr2("aVol") * (1 + (decPde / 100)) * (decCtoBas / decFr)
                            ' Inside this branch the first digit is always 4, so the cost always
                            ' goes to material.
                            Select Case Val(Mid(dr2("aIns"), 1, 1))
                                Case 0, 1, 4 : decCtoMap += decCto
                                Case 2 : decCtoMao += decCto
                                Case 3 : decCtoEqu += decCto
                            End Select
                        Else
                            Try
                                ' A line whose volume or price cannot be used in the product is
                                ' skipped without a message.
                                decCto = dr2("aVol") * (1 + (decPde / 100)) * dr2("aPan")
                                Select Case Val(Mid(dr2("aIns"), 1, 1))
                                    Case 0, 1, 4 : decCtoMap += decCto
                                    Case 2 : decCtoMao += decCto
                                    Case 3 : decCtoEqu += decCto
                                End Select
                            Catch expArgs1 As Exception

                            End Try
                        End If
                    Catch expArgs As Exception
                        MessageBox.Show(expArgs.Message.ToString)
                    End Try
                Next
                ' Example: material 10, labour 4, equipment 1, decPmi 5, modDecUsoHer 10 and
                ' modDecInd 20 give maintenance 0.2, tool use 0.4 and indirect 2, for a unit cost
                ' of 17.6.
                decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                decmanInt = decCtoMao * (decPmi / 100)
                decUsoHer = decCtoMao * (modDecUsoHer / 100)
                decCtoInd = decCtoMap * (modDecInd / 100)
                decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decmanInt + decUsoHer + decCtoInd
            End If
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message.ToString)
        Finally
            ' cnnBDOpeCdxPru is left open here because the caller owns it and closes it after the
            ' last row.
            dapCdxPru.Dispose() : dasCdxPru.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the conversion factor at position 9 of OpeBas for strClaveBas. Because it opens and
    ''' closes cnnBDOpe itself, it must not run while cnnBDOpe is already open.
    ''' </summary>
    Private Sub Leer_decFr()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe : cnnBDOpe.Open()
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = " & PreparaStr(strClaveBas)
            cmdBas = New System.Data.SqlClient.SqlCommand(strBas, cnnBDOpe)
            dapBas.SelectCommand = New System.Data.SqlClient.SqlCommand(strBas, cnnBDOpe)
            darBas = cmdBas.ExecuteReader
            If darBas.HasRows Then
                If darBas.Read Then
                    Try
                        decFr = darBas.GetDecimal(9)
                    Catch expArgs As Exception
                        decFr = 1
                    End Try
                End If
            End If
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message.ToString)
        Finally
            cmdBas.Dispose() : dapBas.Dispose() : darBas.Close() : cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Looks up strClave in OpeIar over cnnBDOpeIar, which Calcular_Ventas opens, to get the
    ''' warehouse number; "001" is used when there is no row or the column cannot be read as text.
    ''' </summary>
    Private Sub Leer_TabRef()
        Try
            strNumAlm = "001" : bolExisteIar = False
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = " & PreparaStr(strClave)
            cmdIar = New System.Data.SqlClient.SqlCommand(strIar, cnnBDOpeIar)
            dapIar.SelectCommand = New System.Data.SqlClient.SqlCommand(strIar, cnnBDOpeIar)
            darIar = cmdIar.ExecuteReader
            If darIar.HasRows Then
                If darIar.Read Then
                    Try
                        strNumAlm = darIar.GetString(3)
                    Catch expArgs As Exception
                        strNumAlm = "001"
                    End Try
                    bolExisteIar = True
                End If
            End If
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message.ToString)
        Finally
            cmdIar.Dispose() : dapIar.Dispose() : darIar.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The order matters. With the sales file there, all of OpeVta is deleted first, then the file
    ''' is counted and its date read, then every line is parsed and accumulated. The recalculation
    ''' replaces all stored sales, whatever filters are on screen.
    ''' </summary>
    Private Sub Calcular_Ventas()
        ' When the file is missing the method returns before anything is deleted, so the stored
        ' sales stay as they were.
        If Not System.IO.File.Exists(strPathOrder & "\" & strOrder1) Then Exit Sub
        Borrar_Ventas()
        Calcular_registrosOrder1()
        ' ChDir changes the process's working directory, and it stays changed after this method
        ' returns.
        ChDir(strPathOrder)
        Try
            ' cnnBDOpe carries the writes, cnnBDOpePlu the OpeVta lookup reader and cnnBDOpeIar
            ' the OpeIar reader, so no connection has to hold two readers at once.
            cnnBDOpe.ConnectionString = modstrcnnBDOpe : cnnBDOpe.Open()
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe : cnnBDOpePlu.Open()
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe : cnnBDOpeIar.Open()
            ' File number 3 is used while Calcular_registrosOrder1 uses 1 and has already closed
            ' it.
            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input)
            intI = 0 : decTotVta = 0 : decTotPlu = 0
            Do While Not EOF(3)
                strLinea = LineInput(3)
                intI += 1
                ' Only lines with "1" at column 9, not "V" at column 30 and not "9" at column 31
                ' count as sales; the PLU is the five characters starting at column 31.
                If Mid(strLinea, 9, 1) = "1" And Mid(strLinea, 30, 1) <> "V" And Mid(strLinea, 31, 1) <> "9" Then
                    strNumPlu = Mid(strLinea, 31, 5)
                    Try
                        Try
                            strLocal = Mid(strLinea, 111, 1)
                        Catch expArgs As Exception
                            strLocal = "1"
                        End Try
                        ' Mid returns an empty string for lines shorter than 111 characters, and
                        ' "" sorts below "1", so such lines, like any non-digit, are assigned
                        ' local "1".
                        If strLocal < "1" Or strLocal > "9" Then strLocal = "1"
                        Try
                            strTPos = Mid(strLinea, 17, 2)
                        Catch expArgs As Exception
                            strTPos = "1"
                        End Try
                        ' The terminal is compared as text: "01" to "09" are kept, and anything
                        ' else, such as "10" or "  ", becomes "05".
                        If strTPos < "01" Or strTPos > "09" Then strTPos = "05"
                        ' A decimal point at column 66 marks a quantity in the eight characters
                        ' from column 61; otherwise the single digit at column 29 is used. Val
                        ' returns 0 for non-numeric text, so "  12.500" gives 12.5 and "abc" gives
                        ' 0.
                        If Mid(strLinea, 66, 1) = "." Then
                            Try
                                decSubPlu = Val(Mid(strLinea, 61, 8))
                            Catch expArgs As Exception
                                decSubPlu = 0
                            End Try
                        Else
                            Try
                                decSubPlu = Val(Mid(strLinea, 29, 1))
                            Catch expArgs As Exception
                                decSubPlu = 0
                            End Try
                        End If
                        decSubVta = Val(Mid(strLinea, 70, 8))
                        ' Lines marked "m" at column 80 are recorded only when column 45 is also
                        ' "m"; lines without that mark are always recorded.
                        If Mid(strLinea, 80, 1) = "m" Then
                            If Mid(strLinea, 45, 1) = "m" Then Crear_PluVta()
                        Else
                            Crear_PluVta()
                        End If
                    Catch expArgs As Exception

                    End Try
                End If
            Loop
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message)
        Finally
            FileClose(3) : cnnBDOpe.Close() : cnnBDOpe.Dispose()
            cnnBDOpePlu.Close() : cnnBDOpePlu.Dispose() : cnnBDOpeIar.Close() : cnnBDOpeIar.Dispose()
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' The key is the terminal plus the PLU, so "05" and "00123" give "0500123". Existing quantity
    ''' and amount are read, this line is added, and the row is updated or inserted, so two lines of
    ''' quantity 1 and amount 10 end as 2 and 20.
    ''' </summary>
    Private Sub Crear_PluVta()
        strCve = strTPos & strNumPlu : strClave = strTPos & strNumPlu
        Leer_TabRef()
        ' Reset first because Leer_PluVta only overwrites these when a row exists, so a new key
        ' starts from zero.
        decTotPlu = 0 : decTotVta = 0
        Leer_PluVta()
        decTotPlu += decSubPlu : decTotVta += decSubVta
        Grabar_PluVta()
    End Sub

    ''' <summary>
    ''' Deletes every row of OpeVta through Actualiza_datosOpe, which opens and closes cnnBDOpe
    ''' itself.
    ''' </summary>
    Private Sub Borrar_Ventas()
        Try
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New System.Data.SqlClient.SqlCommand(strOpe, cnnBDOpe) : strDatos = strOpe
            Actualiza_datosOpe()
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Counts the file's lines into intReg and intMax, and takes the sales date from columns 41 to
    ''' 46 of the first line.
    ''' </summary>
    Private Sub Calcular_registrosOrder1()
        intReg = 0 : strFecVta = ""
        Try
            FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input)
            Do While Not EOF(1)
                strLinea = LineInput(1)
                If intReg = 0 Then strFecVta = Mid(strLinea, 41, 6)
                intReg += 1
            Loop
        Catch expArgs As Exception
        Finally
            FileClose(1)
        End Try
        intMax = intReg
        Try
            ' The six characters are read as month, day and year pairs, so "031524" gives
            ' DateSerial(24, 3, 15); if DateSerial throws, today's date is used.
            datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), Val(Mid(strFecVta, 1, 2)), Val(Mid(strFecVta, 3, 2)))
        Catch expArgs As Exception
            datFecVta = Today
        End Try
    End Sub

    ''' <summary>
    ''' Reads the stored quantity and amount at positions 5 and 6 of OpeVta for strCve; unreadable
    ''' values count as 0, and bolExistePlu tells Grabar_PluVta whether to update or insert.
    ''' </summary>
    Private Sub Leer_PluVta()
        Try
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = " & PreparaStr(strCve)
            cmdPlu = New System.Data.SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New System.Data.SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader
            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        decTotPlu = darPlu.GetDecimal(5)
                    Catch expArgs As Exception
                        decTotPlu = 0
                    End Try
                    Try
                        decTotVta = darPlu.GetDecimal(6)
                    Catch expArgs As Exception
                        decTotVta = 0
                    End Try
                    bolExistePlu = True
                End If
            End If
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message.ToString)
        Finally
            cmdPlu.Dispose() : dapPlu.Dispose() : darPlu.Close()
        End Try
    End Sub

    ''' <summary>
    ''' An existing key is updated in place; a new one is inserted with values in the table's column
    ''' order: key, terminal, PLU, local, warehouse, quantity, amount and modNumLoc. The statement
    ''' runs through Actualiza_datos2 on the cnnBDOpe that Calcular_Ventas holds open.
    ''' </summary>
    Private Sub Grabar_PluVta()
        Try
            If bolExistePlu Then
                strCdc = "UPDATE OpeVta SET OpeVta_Can = " & PreparaStr(decTotPlu) & " ,OpeVta_Imp = " & PreparaStr(decTotVta) & " WHERE OpeVta_Cve = " & PreparaStr(strCve)
                dapCdc.UpdateCommand = New System.Data.SqlClient.SqlCommand(strCdc, cnnBDOpe) : strDatos = strCdc
            Else
                strCdc = "INSERT INTO OpeVta VALUES (" & PreparaStr(strCve) & "," & PreparaStr(strTPos) & "," & PreparaStr(strNumPlu) & "," & PreparaStr(strLocal) & "," & PreparaStr(strNumAlm) & "," & PreparaStr(decTotPlu) & "," & PreparaStr(decTotVta) & "," & PreparaStr(modNumLoc) & ")"
                dapCdc.InsertCommand = New System.Data.SqlClient.SqlCommand(strCdc, cnnBDOpe) : strDatos = strCdc
            End If
            Actualiza_datos2()
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the sales date at position 68 of the OpePrm row; today's date is used when the row or
    ''' the value is missing.
    ''' </summary>
    Private Sub Leer_FechaVta2()
        Try
            datFecVta = Today.Date
            cnnBDOpe.ConnectionString = modstrcnnBDOpe : cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New System.Data.SqlClient.SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New System.Data.SqlClient.SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader
            If darOpe.HasRows Then
                If darOpe.Read Then
                    Try
                        datFecVta = darOpe.GetDateTime(68)
                    Catch expArgs As Exception
                        datFecVta = Today.Date
                    End Try
                End If
            End If
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose() : dapOpe.Dispose() : darOpe.Close()
            cnnBDOpe.Close() : cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads vwTipos and then rebuilds the combo items from it.
    ''' </summary>
    Private Sub Cargar_CmbTip()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe : cnnBDOpe.Open()
            strTip = "SELECT * FROM vwTipos "
            dapTip.SelectCommand = New System.Data.SqlClient.SqlCommand(strTip, cnnBDOpe)
            dasTip = New DataSet
            dapTip.Fill(dasTip, "tblTip") : datTip = dasTip.Tables("tblTip")
            If Not (dasTip Is Nothing) Then
                davTip = New DataView : davTip = dasTip.Tables("tblTip").DefaultView
            End If
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapTip.Dispose() : dasTip.Dispose() : cnnBDOpe.Close() : cnnBDOpe.Dispose()
        End Try
        Carga_CmbTip()
    End Sub

    ''' <summary>
    ''' Clearing txtSuc and selecting index 0 both raise change events that run Procesa_grid; the
    ''' Try covers an empty combo, where index 0 does not exist.
    ''' </summary>
    Private Sub Inicializar_filtros()
        txtSuc.Text = ""
        mNumLocF = "" : mNomLocF = "" : ErrorProv.SetError(txtSuc, "")
        Try
            cmbTip.SelectedIndex = 0
        Catch expArgs As Exception
        End Try
        ImprimirToolStripButton1.Enabled = False
    End Sub

    Private Sub Carga_CmbTip()
        cmbTip.Items.Clear()
        For intI = 0 To davTip.Count - 1
            Try
                dr1 = dasTip.Tables("tblTip").Rows(intI)
                cmbTip.Items.Add(dr1("ades"))
            Catch expArgs As Exception

            End Try
        Next
        cmbTip.Items.Add("Todos")
    End Sub

    ''' <summary>
    ''' The branch is looked up only when the text reaches MaxLength, but the grid is refiltered on
    ''' every change, so partial codes act as prefix filters.
    ''' </summary>
    Private Sub txtSuc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSuc.TextChanged
        If Len(txtSuc.Text) = txtSuc.MaxLength Then
            mNumLocF = txtSuc.Text
            Leer_Suc()
            If Not bolExisteSuc Then
                Beep() : ErrorProv.SetError(txtSuc, "No existe sucursal")
            Else
                ErrorProv.SetError(txtSuc, "")
            End If
            cmbTip.Focus()
        End If

        Procesa_grid()
    End Sub

    ''' <summary>
    ''' Down or Enter left-pads the code with zeros to three characters, so "7" becomes "007", which
    ''' in turn raises TextChanged.
    ''' </summary>
    Private Sub txtSuc_KeyDown(ByVal sender As System.Object, _
             ByVal e As System.Windows.Forms.KeyEventArgs) _
             Handles txtSuc.KeyDown
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Enter Then
            txtSuc.Text = StrDup(3 - Len(txtSuc.Text.Trim), "0") & txtSuc.Text.Trim
        End If
    End Sub

    ''' <summary>
    ''' Enter, Tab and Escape are swallowed; otherwise only digits and control keys such as
    ''' Backspace reach the box.
    ''' </summary>
    Private Sub txtSuc_KeyPress(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles txtSuc.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Enter), ControlChars.Tab, Chr(Keys.Escape)
                e.Handled = True
            Case Else
                If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
                    MyBase.OnKeyPress(e)   'Teclas numéricas y de control 
                Else
                    e.Handled = True 'Cancela la pulsación de teclas 
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Looks up the typed branch in OpeSuc and keeps its name from position 1 in mNomLocF for the
    ''' report filter text.
    ''' </summary>
    Private Sub Leer_Suc()
        Try
            bolExisteSuc = False
            cnnBDLoc.ConnectionString = modstrcnnBDOpe : cnnBDLoc.Open()
            strLoc = "SELECT * FROM OpeSuc WHERE OpeSuc_Cve = " & PreparaStr(txtSuc.Text)
            cmdLoc = New System.Data.SqlClient.SqlCommand(strLoc, cnnBDLoc)
            dapLoc.SelectCommand = New System.Data.SqlClient.SqlCommand(strLoc, cnnBDLoc)
            darLoc = cmdLoc.ExecuteReader
            If darLoc.HasRows Then
                If darLoc.Read Then
                    Try
                        mNomLocF = darLoc.GetString(1).Trim
                    Catch expArgs As Exception
                        mNomLocF = ""
                    End Try
                    bolExisteSuc = True
                End If
            End If
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message.ToString)
        Finally
            cmdLoc.Dispose() : dapLoc.Dispose()
            darLoc.Close() : cnnBDLoc.Close() : cnnBDLoc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' After the lookup dialog, the check sees whatever modNumLoc holds, including a value set
    ''' earlier by Leer_LocAsignada; assigning txtSuc raises TextChanged, which refilters the grid.
    ''' </summary>
    Private Sub ConsultarLocalizacionesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConsultarLocalizacionesToolStripMenuItem.Click
        Cursor.Current = Cursors.WaitCursor
        Dim modalframConLoc As New frmIar_ConsultarLoc
        modalframConLoc.ShowDialog()
        If modNumLoc <> "" Then
            txtSuc.Text = modNumLoc : mNumLocF = modNumLoc : mNomLocF = modNomLoc
        End If
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reads the assigned branch code and name at positions 119 and 120 of OpePrm into modNumLoc
    ''' and modNomLoc; an unreadable code becomes "000", and with no row both keep their previous
    ''' values.
    ''' </summary>
    Private Sub Leer_LocAsignada()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe : cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New System.Data.SqlClient.SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New System.Data.SqlClient.SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader
            If darOpe.HasRows Then
                If darOpe.Read Then
                    Try
                        mstrLoc = darOpe.GetString(119).Trim
                    Catch expArgs As Exception
                        mstrLoc = "000"
                    End Try
                    modNumLoc = mstrLoc
                    Try
                        modNomLoc = darOpe.GetString(120).Trim
                    Catch expArgs As Exception
                        modNomLoc = ""
                    End Try
                End If
            End If
        Catch expArgs As Exception
            MessageBox.Show(expArgs.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose() : dapOpe.Dispose() : darOpe.Close()
            cnnBDOpe.Close() : cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Resets both filters, reloads the view, then restores the assigned branch when the flag at
    ''' position 89 of modVecFac is "1".
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        Inicializar_filtros()
        strCdx = "SELECT * FROM vwAnvAnuTip ORDER BY aMes, aTip"
        Exhibe_Cdx()
        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If
        Procesa_grid()
        cmbTip.Focus()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' The order matters: OpeVta is rebuilt first, the view is reloaded, the branch and
    ''' classification filters are applied, and only then are the visible rows recosted, so the
    ''' final Exhibe_totales shows the recalculated costs.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        Calcular_Ventas()
        strCdx = "SELECT * FROM vwAnvAnuTip ORDER BY aMes, aTip"
        Exhibe_Cdx()
        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If
        Ejecuta_Proceso()
        Calcular_CostoDeVenta()
        Exhibe_totales()
    End Sub

    ''' <summary>
    ''' Passes the report's inputs through module variables: the totals, the filter description and
    ''' the view itself. The second assignment to modFecVta replaces the first, so the report
    ''' receives "ANUAL".
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modFecVta = "ANUAL"
        modFiltros = "" : modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If cmbTip.Text <> "" Then modFiltros = modFiltros & "   - Clasificación: " & cmbTip.SelectedIndex.ToString & " " & cmbTip.Text.Trim

        If Mid(modVecFac, 89, 1) = "1" Then modFiltros = modFiltros & "   -   " & mNumLocF & " " & mNomLocF
        modPorc = decTotPor : modAju = lblAju.Text : modVnc = decVnc
        modDecIva = decTotIva : modIvaVnc = decIvaVnc : modRep = 33
        modDataView = davCdx
        ' mStaPv follows the same flag at position 167 of modVecCom that switches the percentages
        ' to their complement.
        If Mid(modVecCom, 167, 1) = "1" Then mStaPv = 1 Else mStaPv = 0
        Dim frmModal As New frmIar_ImpReportes
        frmModal.ShowDialog()
        ' After the report dialog closes, the printed report and its filters are logged through
        ' Registra_seguridad.
        strTipo = "R"
        strActividad = "Reporte: Analisis de la venta anual por clasificación.  -  " & modFiltros
        Registra_seguridad()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub
End Class
End Namespace
