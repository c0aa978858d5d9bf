' Loads the per-day, per-classification sales analysis from the view vwAnvTip into a grid and
' works out difference, percentage and running-total columns in memory. It then narrows the rows
' by date range, classification and branch through the view's RowFilter. Load reads the sale date
' and assigned location from OpePrm, fills the classification combo, bounds the date pickers from
' OpeAnv and queries the view. After that, every filter control reruns Procesa_grid, which
' refilters and recomputes the total labels. The Calcular button first rebuilds OpeVta from the
' Order1.que text file, reloads the view and overwrites cost columns of the shown rows from recipe
' data. Connections, data sets, views and running totals are form-level fields, so each helper
' leaves state that the next call reads, and printing hands the filtered view and totals to a
' report form through module variables.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient

Namespace JalnoLor
Public Class frmIar_CalcAnvDiaTip

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    Dim claExhibeLogo As New claseExhibeLogo

    'Declaracion de conexiones
    Dim cnnBDOpe As New SqlConnection
    ''' <summary>
    ''' Each connection is assigned modstrcnnBDOpe immediately before it is opened, and most loaders
    ''' close and dispose it in their Finally block, so the same field object is prepared again on
    ''' the next call.
    ''' </summary>
    Dim cnnBDLoc As New SqlConnection
    Dim cnnBDOpePos As New SqlConnection
    Dim cnnBDOpeLoc As New SqlConnection
    Dim cnnBDOpePlu As New SqlConnection
    Dim cnnBDOpeVnc As New SqlConnection
    Dim cnnBDOpeFec As New SqlConnection
    Dim cnnBDOpeRec As New SqlConnection
    Dim cnnBDOpeBas As New SqlConnection
    Dim cnnBDOpePlus As New SqlConnection
    Dim cnnBDOpeAlm As New SqlConnection
    Dim cnnBDOpeIar As New SqlConnection
    Dim cnnBDOpeCdx As New SqlConnection
    Dim cnnBDOpeAnv As New SqlConnection
    Dim cnnBDOpeCdc As New SqlConnection
    Dim cnnBDOpeCdxPru As New SqlConnection

    'Declaracion de datadapters
    Dim dapPos As New SqlDataAdapter
    ''' <summary>
    ''' Each query family keeps its own adapter, command, reader, SQL text, DataSet, DataView and
    ''' DataTable as fields; the loaders replace the DataSet and DataView on every call instead of
    ''' reusing them.
    ''' </summary>
    Dim cmdPos As New SqlCommand
    Dim darPos As SqlDataReader
    Dim dasPos As New DataSet
    Dim strPos As String
    Dim davPos As New DataView
    Dim datPos As New DataTable

    Dim dapFec As New SqlDataAdapter
    Dim dasFec As New DataSet
    Dim cmdFec As New SqlCommand
    Dim strFec As String
    Dim davFec As New DataView
    Dim datFec As New DataTable

    Dim dapTip As New SqlDataAdapter
    Dim dasTip As New DataSet
    Dim cmdTip As New SqlCommand
    Dim strTip As String
    Dim davTip As New DataView
    Dim datTip As New DataTable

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

    Dim dapVnc As New SqlDataAdapter
    Dim dasVnc As New DataSet
    Dim cmdVnc As New SqlCommand
    Dim strVnc As String
    Dim davVnc As New DataView
    Dim datVnc As New DataTable
    Dim darVnc As SqlDataReader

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
    ''' davCdx is the view bound to grdCdx: its RowFilter carries the current filters, and the
    ''' totals, the cost pass and the report all read the rows it exposes.
    ''' </summary>
    Dim dapCdx As New SqlDataAdapter
    Dim cmdCdx As New SqlCommand
    Dim darCdx As SqlDataReader
    Dim dasCdx As New DataSet
    Dim strCdx As String
    Dim davCdx As New DataView
    Dim datCdx As New DataTable

    Dim dapAnv As New SqlDataAdapter
    Dim cmdAnv As New SqlCommand
    Dim darAnv As SqlDataReader
    Dim dasAnv As New DataSet
    Dim strAnv As String
    Dim davAnv As New DataView
    Dim datAnv As New DataTable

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

    Dim frmConPos As New frmIar_ConsultarTerminalesPos

    Dim frmConPlu As New frmIar_ConsultaPlus
    Dim frmConLoc As New frmIar_ConsultarLocs
    Dim frmConAlm As New frmIar_ConsultaAlmacen

    Dim frmCalculando As New frmIar_Calculando
    ''' <summary>
    ''' Shared calculator used by Calcular_CostoUnitarioReceta for ingredient keys starting with 4;
    ''' ClaveBasico is set before each Calcular_CostoBasico call and CostoBasico read right after
    ''' it.
    ''' </summary>
    Dim claCtoBas As New claseCostoBasico

    Dim frmMsgRec As New frmIar_MsgRecVer
    Dim frmMsgTabRef As New frmIar_MsgTabRef

    ''' <summary>
    ''' dr1 holds the current grid or combo row in the outer loops and dr2 the current recipe line,
    ''' so the nested cost loop never overwrites the row it is writing to.
    ''' </summary>
    Dim dr1, dr2 As DataRow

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

    Dim strFilTip As String
    ''' <summary>
    ''' Declared with eleven slots; Msg_Error fills indexes 0 to 7.
    ''' </summary>
    Dim MsgErr(10) As String
    ''' <summary>
    ''' Shared loop counters: Calcular_decTotImp, Calcular_CostoDeVenta, Calcular_Ventas and
    ''' Carga_CmbTip loop on intI, while Calcular_Porcentajes and Calcular_CostoUnitarioReceta loop
    ''' on intJ, so a method looping on one counter must only call methods that loop on the other.
    ''' </summary>
    Dim intI, intJ As Integer

    Dim intCve As Integer
    ''' <summary>
    ''' Drive letter and colon of the current directory at form creation followed by \TrfIar; a
    ''' current directory of C:\App gives C:\TrfIar, under which Order1.que and the POS-B marker are
    ''' looked up.
    ''' </summary>
    Dim strPathOrder As String = Mid(CurDir(), 1, 2) & "\TrfIar"
    Dim strOrder1 As String = "Order1.que"
    Dim bolExistePosb As Boolean
    Dim strPluToCsv As String = "PLUtoCSV.csv"
    Dim proLoc As New System.Diagnostics.Process
    Dim strLinea As String
    Dim strNumPlu As String
    Dim strNomPlu As String
    Dim strNcoPlu As String
    Dim decPr1Plu, decPr2Plu, decPr3Plu As Decimal
    Dim intK As Integer
    Dim intLinea As Integer
    Dim intReg As Integer
    Dim intMax As Integer
    Dim strPF As String
    Dim strPathWget As String
    Dim str1, str2 As String
    Dim strPathCalc As String
    Dim strDirSie As String = "\Soft Orion"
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
    Dim strFilFecha As String
    Dim strFiltroX As String
    Dim decPmi As Decimal
    Dim decPreVta As Decimal
    Dim decPorCto1 As Decimal
    Dim decPorCto2 As Decimal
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
    Dim strPrm As String
    ''' <summary>
    ''' Key of the single OpePrm row read by both Leer_FechaVta2 and Leer_LocAsignada.
    ''' </summary>
    Dim strClavePrm As String = "0001"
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
    Dim decPluDif As Decimal
    Dim decTotPluDif As Decimal
    Dim decAju As Decimal
    Dim decTotAju As Decimal
    Dim decTotIva As Decimal
    Dim decVtaBruta As Decimal
    Dim decAjuSiva As Decimal
    Dim decTotCob As Decimal
    Dim decTotVnc As Decimal
    Dim decTotBruta As Decimal
    Dim decNet As Decimal
    Dim decMnu As Decimal
    Dim decPlu As Decimal
    Dim decPmn As Decimal
    Dim decIva As Decimal
    Dim decVnc As Decimal
    Dim decIvaVnc As Decimal
    Dim decPer As Decimal
    Dim decTotPer As Decimal

    Dim strFechaIni As String
    Dim strFechaFin As String
    Dim strFecha1 As String
    Dim strFecha2 As String
    Dim datFecha1 As Date
    Dim datFecha2 As Date
    Dim strFec1, strFec2 As String
    Dim bolExisteSuc As Boolean
    Dim strFilSuc As String
    '-----------------------------------------------------
    Dim claRegSeg As New claseRegistraSeguridad()
    '-----------------------------------------------------
    Private Sub frmPru_AltTabRef_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim clase As claseLogoSierra
        ' Cleared on load so a close without double-click returns no terminal; Asigna_campos sets
        ' it again only from a chosen row.
        modClavePos = ""
        strPos = ""
        ' MsgErr must be filled before ValidaDesc can show its messages.
        Msg_Error()
        ' In mode 0 the POS-B marker file is required unless position 137 of modVecCom is 1; mode
        ' 1 skips the check. The outcome only sets bolExistePosb, and loading goes on either way.
        Select Case mMet
            Case 0
                'Verificamos que exista POS-B
                If (Mid(modVecCom, 137, 1) <> "1") Then
                    ' Dir returns an empty string when no file matches the path.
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
        ' With modStaRep = 1 the Calcular button is hidden, so the form only shows data already in
        ' the view.
        If modStaRep = 1 Then
            CalcularToolStripButton.Visible = False
        End If
        ' Leer_FechaVta2 must run before lblFecVta and strFechag are taken from datFecVta, and
        ' Cargar_CmbTip must fill the combo before Inicializar_filtros selects index 0.
        Leer_FechaVta2()
        Cargar_CmbTip()
        Inicializar_filtros()
        grdCdx.CaptionText = "ANALISIS  DE  LA  VENTA  POR  DIA"
        lblFecVta.Text = datFecVta.ToShortDateString
        strFechag = Format(datFecVta.Date, "yyyyMMdd")
        ' Sets modNumLoc, which presets the branch box a few lines below.
        Leer_LocAsignada()
        strCdx = "SELECT * FROM vwAnvTip ORDER BY aFec, aTip"
        ' Exhibe_Cdx replaces davCdx, so it must come before Procesa_grid, which filters that new
        ' view.
        Exhibe_Cdx()

        ' Position 89 of modVecFac turns branch capture on; when it is off the box is emptied,
        ' which drops the branch term from the filter.
        If Mid(modVecFac, 89, 1) = "1" Then 'Capturar sucursal
            ' Changing txtSuc.Text raises TextChanged, which itself reruns Procesa_grid.
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If
        Procesa_grid()
        Dim resize As New claseResizeForm
        resize.ResizeForm(Me, mWidht, mHeight)
        ' mGrd must be set before ResizeGrid, which resizes that module-level grid.
        mGrd = grdCdx
        resize.ResizeGrid()
        Me.CenterToScreen()


        'Exhibe logo
        clase = New claseLogoSierra
        clase.clase_ExhibeLogo()
        Try
            PicLogo.Image = clase.clase_picLogo1c
        Catch ex As Exception
        End Try

        'Icono
        Try
            Me.Icon = clase.clase_icon
        Catch ex As Exception
        End Try

        cmbTip.Focus()
    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub

    ''' <summary>
    ''' Also fires when code sets SelectedIndex, as Inicializar_filtros does, so resetting the
    ''' filters refreshes the grid; printing is enabled here even if the new filter leaves no rows.
    ''' </summary>
    Private Sub cmbTip_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTip.SelectedIndexChanged
        Procesa_grid()
        ImprimirToolStripButton1.Enabled = True
        cmbTip.Focus()
    End Sub

    ''' <summary>
    ''' Fires also when Limite_Fechas sets the picker text, so setting the date limits refreshes the
    ''' grid.
    ''' </summary>
    Private Sub dtpFechaIni_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaIni.ValueChanged
        Procesa_grid()
    End Sub

    Private Sub dtpFechaFin_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaFin.ValueChanged
        Procesa_grid()
    End Sub

    ''' <summary>
    ''' Refilters and rebinds; totals are recomputed only when the grid has a current row, so when
    ''' CurrentRowIndex is -1 the labels keep their previous values.
    ''' </summary>
    Private Sub Procesa_grid()
        Ejecuta_Proceso()
        grdCdx.DataSource = davCdx
        If grdCdx.CurrentRowIndex <> -1 Then
            Exhibe_totales()
        End If
    End Sub

    ''' <summary>
    ''' Builds the RowFilter from the controls: start and end dates, classification index 2 and
    ''' branch text 00 give (aFec &gt;= 'start' AND aFec &lt;= 'end') AND (aTip = '2') AND (aNumSuc
    ''' LIKE '00*').
    ''' </summary>
    Private Sub Ejecuta_Proceso()
        strFecha1 = Format(dtpFechaIni.Value.Date, "yyyyMMdd")
        strFecha2 = Format(dtpFechaFin.Value.Date, "yyyyMMdd")
        ' The dates pass through PreparaStr, so they enter the filter quoted in the current
        ' culture's short-date form and the DataView compares them with aFec.
        strFilFecha = "(" & "aFec >= " & PreparaStr(dtpFechaIni.Value.ToShortDateString) & " AND " & _
                            "aFec <= " & PreparaStr(dtpFechaFin.Value.ToShortDateString) & ")"

        ' The combo index is used directly as the aTip code, so the row order of vwTipos must
        ' match the classification values stored in the view.
        strFilTip = "(" & "aTip = " & PreparaStr(cmbTip.SelectedIndex.ToString) & ")"
        ' The trailing * makes a prefix match: typing 0 matches branches 001 and 012 alike, and
        ' the full three digits match one branch.
        strFilSuc = "(" & "aNumSuc LIKE " & PreparaStr(txtSuc.Text & "*") & ")"
        strFiltro = strFilFecha
        ' "Todos" (index 5, after the classifications) adds no classification filter.
        If cmbTip.SelectedIndex <> 5 Then
            strFiltro = strFiltro & " AND " & strFilTip
        End If
        ' An empty branch box adds no branch term.
        If txtSuc.Text <> "" Then
            strFiltro = strFiltro & " AND " & strFilSuc
        End If
        davCdx.RowFilter = strFiltro
    End Sub

    ''' <summary>
    ''' Sums net, adjustment, VAT, cost, aCan, aPlu and aPer over every row of the filtered view
    ''' into the decTot fields by moving the grid's current row through each index, which leaves the
    ''' grid positioned on the last row.
    ''' </summary>
    Private Sub Calcular_decTotImp()
        intReg = davCdx.Count.ToString()
        decSubImp = 0
        decTotImp = 0
        decTotCto = 0
        decTotPlus = 0
        decTotPluDif = 0
        decTotAju = 0
        decTotIva = 0
        decTotPer = 0
        If davCdx.Count > 0 Then
            For intI = 1 To intReg
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = davCdx.Item(grdCdx.CurrentRowIndex)("aNet")
                decAju = davCdx.Item(grdCdx.CurrentRowIndex)("aAju")
                decIva = davCdx.Item(grdCdx.CurrentRowIndex)("aIva")
                decCto = davCdx.Item(grdCdx.CurrentRowIndex)("aCto")
                decPlus = davCdx.Item(grdCdx.CurrentRowIndex)("aCan")
                decPluDif = davCdx.Item(grdCdx.CurrentRowIndex)("aPlu")
                decPer = davCdx.Item(grdCdx.CurrentRowIndex)("aPer")
                decTotImp = decTotImp + decSubImp
                decTotAju = decTotAju + decAju
                decTotIva = decTotIva + decIva
                decTotCto = decTotCto + decCto
                decTotPlus = decTotPlus + decPlus
                decTotPluDif = decTotPluDif + decPluDif
                decTotPer = decTotPer + decPer
            Next
        End If
        ' Difference and percentage come from the totals, not from row percentages: net 1000 and
        ' cost 350 give 35.0, or 65.0 when position 167 of modVecCom is 1.
        decTotDif = decTotImp - decTotCto
        ' A zero net total gives 0 percent instead of dividing by zero.
        If decTotImp = 0 Then
            decTotPor = 0
        Else
            decTotPor = (decTotCto / decTotImp) * 100
            If Mid(modVecCom, 167, 1) = "1" Then    'Primer tipo de porcentaje
                decTotPor = 100 - decTotPor
            End If
        End If
    End Sub

    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        ' Selection is only set when a row is current, so a click on an empty grid does nothing.
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If
    End Sub

    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        ' Passes the row's keys back through module variables and closes the form; with no current
        ' row the double-click is ignored.
        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub
    Private Sub Asigna_campos()
        ' aPos is read only when the view has that column, while aPlu is read from every chosen
        ' row.
        If davCdx.Table.Columns.Contains("aPos") Then modClavePos = davCdx.Item(grdCdx.CurrentRowIndex)("aPos").ToString.Trim
        modClavePlu = davCdx.Item(grdCdx.CurrentRowIndex)("aPlu").ToString.Trim
    End Sub

    ''' <summary>
    ''' Runs strCdx into a new DataSet, binds its default view to the grid, then writes the derived
    ''' columns and refreshes the totals; after the Finally the table and view are still reached
    ''' through datCdx and davCdx.
    ''' </summary>
    Private Sub Exhibe_Cdx()
        Try
            ' Clears the rows under the previous view before the new set replaces it.
            dasCdx.Clear()
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()
            dapCdx.SelectCommand = New SqlCommand(strCdx, cnnBDOpeCdx)
            dasCdx = New DataSet
            dapCdx.Fill(dasCdx, "tabCdx")
            datCdx = dasCdx.Tables("tabCdx")
            If dasCdx IsNot Nothing Then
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
        ' SelectedIndex.ToString gives -1 when nothing is selected, so printing in practice
        ' follows only whether the view has rows.
        If davCdx.Count > 0 Then
            If cmbTip.SelectedIndex.ToString <> "" Then
                ImprimirToolStripButton1.Enabled = True
            Else
                ImprimirToolStripButton1.Enabled = False
            End If
        Else
            ImprimirToolStripButton1.Enabled = False
        End If
        ' Derived columns are written into the table before the totals and the grid show them.
        Calcular_Porcentajes()
        Exhibe_totales()
    End Sub

    ''' <summary>
    ''' Walks the table by row position up to the view count; Exhibe_Cdx calls it right after the
    ''' fill, when the default view has no filter and both counts match. It writes aDif, aPor, aPmn
    ''' and the chained totals aNe2, aIvt, aCot and aBru into each row.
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
                    dr1("aDif") = dr1("aNet") - dr1("aCto")
                    ' modIva is a percentage: an adjustment of 116 with modIva 16 gives 100
                    ' without VAT.
                    decAjuSiva = decAju / (1 + (modIva / 100))
                    ' Zero or negative net gives 0 percent instead of a division by zero or a
                    ' negative share.
                    If decNet <= 0 Then
                        decPor = 0
                    Else
                        ' Cost 30 on net 120 gives 25, or 75 when position 167 of modVecCom is 1.
                        decPor = (decCto / decNet) * 100
                        If Mid(modVecCom, 167, 1) = "1" Then    'Primer tipo de porcentaje
                            decPor = 100 - decPor
                        End If
                    End If
                    ' aPlu 40 over aMnu 200 gives 20; an aMnu of 0 gives 0.
                    If decMnu = 0 Then decPmn = 0 Else decPmn = (decPlu / decMnu) * 100
                    dr1("aPor") = decPor
                    dr1("aPmn") = decPmn
                    ' Each total builds on the previous one, so the order matters: net 100, aVnc
                    ' 20, aIva 16, aIvn 3.2 and aAju 5 give aNe2 120, aIvt 19.2, aCot 139.2 and
                    ' aBru 144.2.
                    dr1("aNe2") = dr1("aNet") + dr1("aVnc")
                    dr1("aIvt") = dr1("aIva") + dr1("aIvn")
                    dr1("aCot") = dr1("aNe2") + dr1("aIvt")
                    dr1("aBru") = dr1("aCot") + dr1("aAju")
                Catch eg As Exception
                    MessageBox.Show(eg.Message.ToString)
                End Try
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Recomputes the filtered totals and then adds the vwVnc amount, which is summed over the
    ''' whole view with no date, classification or branch filter.
    ''' </summary>
    Private Sub Exhibe_totales()
        Calcular_decTotImp()

        ' vwVnc is reloaded from the database on every totals refresh, that is on each filter
        ' change.
        Leer_Vnc()
        Try
            ' SUM over an empty table yields DBNull, which fails the conversion to Decimal and
            ' falls into the catch as 0.
            decVnc = datVnc.Compute("SUM(aImp)", "")
        Catch ex As Exception
            decVnc = 0
        End Try
        ' With modIvi 1 the amount includes VAT: 116 with modIva 16 gives decIvaVnc 16 and leaves
        ' decVnc 100; otherwise 100 stays and 16 is computed on top.
        If modIvi = "1" Then    'Iva incluido
            decIvaVnc = decVnc - (decVnc / (1 + (modIva / 100)))
            decVnc = decVnc - decIvaVnc
        Else
            decIvaVnc = decVnc * (modIva / 100)
        End If
        ' Gross sale is net plus VAT plus adjustments over the filtered rows.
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
        ' Cost is shown with four decimals, the other amounts with two.
        lblCto.Text = Format(decTotCto, "#,##0.0000")
        lblDif.Text = Format(decTotDif, "#,##0.00")
        lblPor.Text = Format(decTotPor, "##0.0")
        lblPlus.Text = Format(decTotPlus, "#,##0")
        ' This second assignment is the one displayed, so lblVnc shows the amount including VAT.
        lblVnc.Text = Format(decVnc + decIvaVnc, "#,##0.00")
        lblPer.Text = Format(decTotPer, "#,##0.00")
    End Sub


    ''' <summary>
    ''' Runs whatever SQL strPlus holds at call time into tabPlus and exposes it through davPlus.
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
            If dasPlus IsNot Nothing Then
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
    ''' Loads the whole vwPos view into tabPos and davPos.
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
            If dasPos IsNot Nothing Then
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
        ' Empty text or a leading space fails; trailing spaces pass.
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
    ''' Turns a value into a quoted literal for SQL text or a RowFilter: blank gives an unquoted
    ''' NULL, otherwise single quotes are doubled and the trimmed text wrapped, so a'b becomes
    ''' 'a''b'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        End If
        strValor = Replace(strValor, "'", "''")
        Return "'" & strValor.Trim & "'"
    End Function
    ''' <summary>
    ''' Parameter value helper: Nothing or blank becomes DBNull.Value, which under standard NULL
    ''' rules matches no key in the WHERE clauses below; anything else is sent trimmed.
    ''' </summary>
    Private Function ValorParametro(ByVal strValor As String) As Object
        If strValor Is Nothing OrElse strValor.Trim = "" Then
            Return DBNull.Value
        End If
        Return strValor.Trim
    End Function
    Private Sub Exhibe_mensaje()
        '**************************************************************************
        '*** MOSTRAR MENSAJES DE ACUERDO AL VALOR DE LA VARIABLE intMensaje     ***
        '**************************************************************************
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select
    End Sub
    ''' <summary>
    ''' Deletes every OpeIar2 row; the statement actually executed is strDatos, run by
    ''' Actualiza_datosOpe on its own freshly opened connection.
    ''' </summary>
    Private Sub Borrar_TabRefTot()
        Try
            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs strDatos with the given parameters on cnnBDOpe, which the caller must have opened
    ''' already, as Calcular_Ventas does before Grabar_PluVta gets here. Errors are shown and not
    ''' rethrown, so the caller cannot tell that a write failed.
    ''' </summary>
    Private Sub Actualiza_datos2(ByVal ParamArray parametros() As SqlParameter)
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.Parameters.AddRange(parametros)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Removes quotes instead of escaping them; blank gives the text NULL.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        End If
        Return Replace(strValor, "'", "").Trim
    End Function
    ''' <summary>
    ''' Opens cnnBDOpe itself and closes it afterwards, so it must not be called while that
    ''' connection is open; Borrar_Ventas calls it before Calcular_Ventas opens cnnBDOpe.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            ' The message uses the VB Err object's number and description of the exception just
            ' caught.
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Fills aCto, aDif and aPor of the shown rows from recipe cost. The results live only in the
    ''' in-memory table, and Exhibe_Cdx replaces them with the view's values. Leer_Rec and
    ''' Calcular_CostoUnitarioReceta expect the two connections opened here.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()
        ' The recipe and recipe-line readers run once per row on these two connections, so they
        ' stay open for the whole loop.
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()

        ' Only rows passing the current filter get recipe costs, which is why the Calcular handler
        ' calls Ejecuta_Proceso just before this.
        For intI = 0 To davCdx.Count - 1
            Try
                ' Takes the underlying DataRow so the writes land in the table the grid shows.
                dr1 = davCdx(intI).Row
                ' The recipe key is 5 followed by the aPlu value, so aPlu 01234 gives 501234.
                strClaveRec = "5" & dr1("aPlu")
                decCan = dr1("aCan")
                decVta = dr1("aImp")
                ' When no recipe row exists, decPmi and the other recipe fields keep the values
                ' from the previous row.
                Leer_Rec()
                ' The component sums are reset per row because Calcular_CostoUnitarioReceta adds
                ' into them.
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0
                Calcular_CostoUnitarioReceta()
                ' Unit cost 12.5 times 4 sold gives aCto 50; with aImp 200 that gives aDif 150 and
                ' aPor 25. Here the difference is taken from aImp, while Calcular_Porcentajes
                ' takes it from aNet.
                dr1("aCto") = decCtoUni * decCan
                dr1("aDif") = decVta - (decCtoUni * decCan)
                If dr1("aImp") = 0 Then
                    dr1("aPor") = 0
                Else
                    dr1("aPor") = (dr1("aCto") / dr1("aImp")) * 100
                End If
            Catch eg As Exception
                MessageBox.Show(eg.Message.ToString)
            End Try
        Next
        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()
        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the recipe row for strClaveRec on the open cnnBDOpeRec. Columns 10 to 13 are read by
    ''' position, so OpeRec's column order matters; a null or non-decimal value falls back to 0.
    ''' </summary>
    Private Sub Leer_Rec()
        Try
            bolExisteRec = False
            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = @Cve"
            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            cmdRec.Parameters.AddWithValue("@Cve", ValorParametro(strClaveRec))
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
            ' Closing the reader in Finally frees the connection for the next row's query.
            darRec.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Loads all of vwVnc into tabVnc for the sum in Exhibe_totales.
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
            If dasVnc IsNot Nothing Then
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
    ''' Sums the vwCdx lines of recipe strClaveRec into decCtoMap (aIns starting 0, 1 or 4),
    ''' decCtoMao (2) and decCtoEqu (3); lines with any other first character add to none. It then
    ''' adds decmanInt and decUsoHer as percentages of decCtoMao and decCtoInd as a percentage of
    ''' decCtoMap.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()
        Try
            Try
                strCdxPru = "SELECT * FROM vwCdx WHERE aCve = @Cve"

                dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
                ' The recipe key goes in as a parameter, so the SQL text stays constant for every
                ' row.
                dapCdxPru.SelectCommand.Parameters.AddWithValue("@Cve", ValorParametro(strClaveRec))
                dasCdxPru = New DataSet
                dapCdxPru.Fill(dasCdxPru, "tabCdxPru")
                datCdxPru = dasCdxPru.Tables("tabCdxPru")
                If dasCdxPru IsNot Nothing Then
                    davCdxPru = New DataView
                    davCdxPru = dasCdxPru.Tables("tabCdxPru").DefaultView
                    decCtoRec = 0
                    For intJ = 0 To davCdxPru.Count - 1
                        Try
                            dr2 = dasCdxPru.Tables("tabCdxPru").Rows(intJ)
                            Try
                                ' A missing or unreadable aPde counts as 0 percent.
                                decPde = dr2("aPde")
                            Catch ex As Exception
                                decPde = 0
                            End Try
                            ' Keys starting with 4 take their value from claCtoBas divided by the
                            ' OpeBas factor; all others use the line's own aPan.
                            If Mid(dr2("aIns"), 1, 1) = "4" Then
                                strClaveBas = dr2("aIns")

                                claCtoBas.ClaveBasico = strClaveBas
                                claCtoBas.Calcular_CostoBasico()
                                decCtoBas = claCtoBas.CostoBasico
                                ' decFr starts at 1 so a missing OpeBas row divides by 1; a stored
                                ' factor of 0 makes the division throw, and the outer catch shows
                                ' it and skips the line.
                                decFr = 1
                                Leer_decFr()
                                ' aVol 2, aPde 10, decCtoBas 50 and decFr 5 give 2 × 1.1 × 10 =
                                ' 22.
                                decCto = dr2("aVol") * (1 + (decPde / 100)) * (decCtoBas / decFr)
                                ' Inside this branch the first character is always 4, so only the
                                ' 0, 1, 4 case can match.
                                Select Case Val(Mid(dr2("aIns"), 1, 1))
                                    Case 0, 1, 4
                                        decCtoMap = decCtoMap + decCto
                                    Case 2
                                        decCtoMao = decCtoMao + decCto
                                    Case 3
                                        decCtoEqu = decCtoEqu + decCto
                                End Select
                            Else
                                Try
                                    ' aVol 3, aPde 0 and aPan 4 give 12; a conversion error here
                                    ' is dropped silently and that line adds nothing.
                                    decCto = dr2("aVol") * (1 + (decPde / 100)) * dr2("aPan")
                                    Select Case Val(Mid(dr2("aIns"), 1, 1))
                                        Case 0, 1, 4
                                            decCtoMap = decCtoMap + decCto
                                        Case 2
                                            decCtoMao = decCtoMao + decCto
                                        Case 3
                                            decCtoEqu = decCtoEqu + decCto
                                    End Select
                                Catch ef As Exception

                                End Try

                            End If
                        Catch eg As Exception
                            MessageBox.Show(eg.Message.ToString)
                        End Try
                    Next
                    decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                    decmanInt = decCtoMao * (decPmi / 100)
                    decUsoHer = decCtoMao * (modDecUsoHer / 100)
                    decCtoInd = decCtoMap * (modDecInd / 100)
                    ' decCtoMap 100, decCtoMao 50, decCtoEqu 10 with decPmi 10, modDecUsoHer 4 and
                    ' modDecInd 5 give 100 + 50 + 10 + 5 + 2 + 5 = 172.
                    decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decmanInt + decUsoHer + decCtoInd
                End If
            Catch eh As Exception
                MessageBox.Show(eh.Message.ToString)
            End Try
        Finally
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opens and disposes cnnBDOpe on each call, once per base-ingredient line, and reads the
    ''' factor from column 9 of OpeBas by position; with no row decFr keeps the caller's 1.
    ''' </summary>
    Private Sub Leer_decFr()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = @Cve"
            cmdBas = New SqlCommand(strBas, cnnBDOpe)
            cmdBas.Parameters.AddWithValue("@Cve", ValorParametro(strClaveBas))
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
    ''' Looks up strClave in OpeIar on cnnBDOpeIar, which Calcular_Ventas holds open, and takes
    ''' strNumAlm from column 3; with no row or an unreadable value it stays 001.
    ''' </summary>
    Private Sub Leer_TabRef()
        Try
            strNumAlm = "001"
            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = @Cve"
            cmdIar = New SqlCommand(strIar, cnnBDOpeIar)
            cmdIar.Parameters.AddWithValue("@Cve", ValorParametro(strClave))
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
    ''' Rebuilds OpeVta from Order1.que, folding qualifying lines into one row per strTPos plus
    ''' strNumPlu key. If the file is missing it returns at once and leaves OpeVta untouched.
    ''' </summary>
    Private Sub Calcular_Ventas()
        If Not System.IO.File.Exists(strPathOrder & "\" & strOrder1) Then Exit Sub
        'borrar la tabla de ventas
        Borrar_Ventas()
        'obtener la fecha de venta
        Calcular_registrosOrder1()
        ChDir(strPathOrder)
        Try
            'Ventas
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
            While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                ' Only lines with 1 at column 9, no V at column 30 and no 9 at column 31 are
                ' taken; columns are 1-based as Mid counts them.
                If Mid(strLinea, 9, 1) = "1" Then
                    If Mid(strLinea, 30, 1) <> "V" Then
                        If Mid(strLinea, 31, 1) <> "9" Then
                            strNumPlu = Mid(strLinea, 31, 5)
                            Try
                                Try
                                    ' Mid returns shorter or empty text on short lines instead of
                                    ' throwing, so an empty or non-digit value is turned into 1 by
                                    ' the string range test below.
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
                                ' String comparison: anything outside 01 to 09, blank included,
                                ' becomes 05.
                                If strTPos < "01" Or strTPos > "09" Then
                                    strTPos = "05"
                                End If
                                'Buscar Plu y acumular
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
                                ' The amount comes from columns 70 to 77, and Val stops at the
                                ' first character that is not part of a number.
                                decSubVta = Val(Mid(strLinea, 70, 8))
                                ' A line with m at column 80 is kept only when column 45 is also
                                ' m; lines without that mark are always kept.
                                If Mid(strLinea, 80, 1) = "m" Then  'se anuló
                                    If Mid(strLinea, 45, 1) = "m" Then  'menú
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
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub Crear_PluVta()
        ' strTPos 05 and strNumPlu 01234 give the key 0501234 for both the OpeIar and OpeVta
        ' lookups.
        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        Leer_TabRef()
        ' The totals are zeroed because Leer_PluVta overwrites them only when the key already
        ' exists; the line's values are then added, so repeated keys accumulate.
        decTotPlu = 0
        decTotVta = 0
        Leer_PluVta()
        decTotPlu = decTotPlu + decSubPlu
        decTotVta = decTotVta + decSubVta
        Grabar_PluVta()
    End Sub
    Private Sub Borrar_Ventas()
        Try
            ' Every OpeVta row is removed so the file read starts from empty totals.
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Counts the lines into intReg and intMax and takes six characters from column 41 of the first
    ''' line as the sale date: characters 1 to 2 are the month, 3 to 4 the day and 5 to 6 the year
    ''' passed to DateSerial.
    ''' </summary>
    Private Sub Calcular_registrosOrder1()
        intReg = 0
        strFecVta = ""
        Try
            FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input)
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
            ' If DateSerial throws on the extracted text, the sale date falls back to today.
            datFecVta = Today
        End Try
    End Sub
    ''' <summary>
    ''' Reads the current totals for strCve from columns 5 and 6 by position; bolExistePlu then
    ''' decides between update and insert in Grabar_PluVta.
    ''' </summary>
    Private Sub Leer_PluVta()
        Try
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = @Cve"
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Cve", ValorParametro(strCve))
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
    Private Sub Grabar_PluVta()
        Try
            ' Existing keys only get their quantity and amount replaced with the accumulated
            ' totals.
            If bolExistePlu Then
                strCdc = "UPDATE OpeVta SET OpeVta_Can = @Can ," &
                         "OpeVta_Imp = @Imp " &
                         "WHERE OpeVta_Cve = @Cve"
                dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2(New SqlParameter("@Can", decTotPlu), _
                                 New SqlParameter("@Imp", decTotVta), _
                                 New SqlParameter("@Cve", ValorParametro(strCve)))
            Else
                ' The INSERT has no column list, so these eight values must follow OpeVta's column
                ' order exactly.
                strCdc = "INSERT INTO OpeVta VALUES (" & _
                "@Cve,@TPos,@NumPlu," & _
                "@Local,@NumAlm,@Can," & _
                "@Imp,@NumLoc)"
                dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2(New SqlParameter("@Cve", ValorParametro(strCve)), _
                                 New SqlParameter("@TPos", ValorParametro(strTPos)), _
                                 New SqlParameter("@NumPlu", ValorParametro(strNumPlu)), _
                                 New SqlParameter("@Local", ValorParametro(strLocal)), _
                                 New SqlParameter("@NumAlm", ValorParametro(strNumAlm)), _
                                 New SqlParameter("@Can", decTotPlu), _
                                 New SqlParameter("@Imp", decTotVta), _
                                 New SqlParameter("@NumLoc", ValorParametro(modNumLoc)))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Takes the sale date from column 68 of OpePrm row 0001; it stays today when the row is
    ''' missing or the value is null.
    ''' </summary>
    Private Sub Leer_FechaVta2()
        Try
            datFecVta = Today.Date
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            ' The key is embedded as a quoted literal through PreparaStr rather than as a
            ' parameter.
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
            darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Sets year bounds first, then narrows the start picker to the earliest and latest OpeAnv_Fec,
    ''' and sets both pickers' text, which raises ValueChanged and refreshes the grid. Any exception
    ''' in these steps is swallowed, leaving the pickers as far as they got.
    ''' </summary>
    Private Sub Limite_Fechas()
        Try
            cnnBDOpeFec.ConnectionString = modstrcnnBDOpe
            cnnBDOpeFec.Open()
            dtpFechaIni.MinDate = DateSerial(modAno, "01", "01")
            dtpFechaIni.MaxDate = DateSerial(modAno, "12", "31")

            strFec = "SELECT MIN(OpeAnv_Fec) FROM OpeAnv"
            cmdFec = New SqlCommand(strFec, cnnBDOpeFec)
            Try
                ' MIN over an empty table returns DBNull, which fails the Date conversion and
                ' falls back to today; the same holds for MAX below.
                datFecha1 = cmdFec.ExecuteScalar
            Catch EX As Exception
                datFecha1 = Today
            End Try

            strFec = "SELECT MAX(OpeAnv_Fec) FROM OpeAnv"
            cmdFec = New SqlCommand(strFec, cnnBDOpeFec)
            Try
                datFecha2 = cmdFec.ExecuteScalar
            Catch ex As Exception
                datFecha2 = Today
            End Try
            ' Only dtpFechaIni gets the data limits; dtpFechaFin keeps its own.
            dtpFechaIni.MinDate = datFecha1
            dtpFechaIni.MaxDate = datFecha2
            dtpFechaIni.Text = datFecha1.ToShortDateString
            dtpFechaFin.Text = datFecha2.ToShortDateString
        Catch ex As Exception

        Finally
            cnnBDOpeFec.Close()
            cnnBDOpeFec.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Loads vwTipos and then fills the combo from it, so the combo reflects the view's row order.
    ''' </summary>
    Private Sub Cargar_CmbTip()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strTip = "SELECT * FROM vwTipos "
            dapTip.SelectCommand = New SqlCommand(strTip, cnnBDOpe)
            dasTip = New DataSet
            dapTip.Fill(dasTip, "tblTip")
            datTip = dasTip.Tables("tblTip")
            If dasTip IsNot Nothing Then
                davTip = New DataView
                davTip = dasTip.Tables("tblTip").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapTip.Dispose()
            dasTip.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
        Carga_CmbTip()
    End Sub
    Private Sub Inicializar_filtros()
        ' Clearing the branch box raises TextChanged, which refilters the grid before the dates
        ' are reset.
        txtSuc.Text = ""
        mNumLocF = ""
        mNomLocF = ""
        Try
            cmbTip.SelectedIndex = 0
        Catch ex As Exception
        End Try
        ImprimirToolStripButton1.Enabled = False
        ' Runs last so the date pickers settle after the classification and branch resets.
        Limite_Fechas()
    End Sub

    Private Sub Carga_CmbTip()
        cmbTip.Items.Clear()
        For intI = 0 To davTip.Count - 1
            Try
                dr1 = dasTip.Tables("tblTip").Rows(intI)
                ' A row whose ades cannot be read is skipped, which shifts every later index by
                ' one.
                cmbTip.Items.Add(dr1("ades"))
            Catch ex As Exception

            End Try
        Next
        cmbTip.Items.Add("Todos")
    End Sub

    Private Sub txtSuc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSuc.TextChanged
        ' Once the box holds MaxLength characters the branch is looked up and unknown keys are
        ' flagged; the grid is refiltered on every change, full or not.
        If Len(txtSuc.Text) = txtSuc.MaxLength Then
            mNumLocF = txtSuc.Text
            Leer_Suc()
            If bolExisteSuc Then
                ErrorProv.SetError(txtSuc, "")
            Else
                Beep()
                ErrorProv.SetError(txtSuc, "No existe sucursal")
            End If
            dtpFechaIni.Focus()

        End If
        Procesa_grid()
    End Sub

    Private Sub txtSuc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSuc.KeyDown
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Enter Then

            ' Left-pads to three digits on Down or Enter, so 7 becomes 007; setting Text raises
            ' TextChanged and the lookup.
            txtSuc.Text = StrDup(3 - Len(txtSuc.Text.Trim), "0") & txtSuc.Text.Trim
        End If
    End Sub


    Private Sub txtSuc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSuc.KeyPress
        Select Case e.KeyChar
            ' Enter, Tab and Escape are swallowed; digits and control keys pass, and every other
            ' key is blocked.
            Case ChrW(13), ChrW(9), ChrW(27)
                e.Handled = True 'Do Nothing
            Case Else
                If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
                    MyBase.OnKeyPress(e)
                Else
                    e.Handled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Looks up txtSuc.Text in OpeSuc and takes the name from column 1 into mNomLocF; bolExisteSuc
    ''' reports whether the row exists.
    ''' </summary>
    Private Sub Leer_Suc()
        Try
            bolExisteSuc = False
            cnnBDLoc.ConnectionString = modstrcnnBDOpe
            cnnBDLoc.Open()
            strLoc = "SELECT * FROM OpeSuc WHERE OpeSuc_Cve = @Cve"
            cmdLoc = New SqlCommand(strLoc, cnnBDLoc)
            cmdLoc.Parameters.AddWithValue("@Cve", ValorParametro(txtSuc.Text))
            dapLoc.SelectCommand = New SqlCommand(strLoc, cnnBDLoc)
            darLoc = cmdLoc.ExecuteReader()
            If darLoc.HasRows Then
                If darLoc.Read Then
                    Try
                        mNomLocF = darLoc.GetString(1).Trim
                    Catch ex As Exception
                        mNomLocF = ""
                    End Try
                    bolExisteSuc = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdLoc.Dispose()
            dapLoc.Dispose()
            darLoc.Close()
            cnnBDLoc.Close()
            cnnBDLoc.Dispose()
        End Try
    End Sub

    Private Sub ConsultarLocalizacionesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConsultarLocalizacionesToolStripMenuItem.Click
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim li As New frmIar_ConsultarLoc
        li.ShowDialog()
        ' The lookup form returns its choice through modNumLoc and modNomLoc, so whatever
        ' modNumLoc holds after the dialog, including the assigned location, is copied into the
        ' box when it is not empty.
        If modNumLoc <> "" Then
            txtSuc.Text = modNumLoc
            mNumLocF = modNumLoc
            mNomLocF = modNomLoc
        End If
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reads the assigned location from columns 119 and 120 of OpePrm row 0001 into mstrLoc,
    ''' modNumLoc and modNomLoc, with 000 and an empty name as fallbacks.
    ''' </summary>
    Private Sub Leer_LocAsignada()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader()
            If darOpe.HasRows Then
                If darOpe.Read Then
                    Try
                        mstrLoc = darOpe.GetString(119).Trim
                    Catch ex As Exception
                        mstrLoc = "000"
                    End Try
                    modNumLoc = mstrLoc
                    Try
                        modNomLoc = darOpe.GetString(120).Trim
                    Catch ex As Exception
                        modNomLoc = ""
                    End Try
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Resets the filters, reloads the view and presets the branch box exactly as Load does,
        ' without reading the file.
        Inicializar_filtros()
        strCdx = "SELECT * FROM vwAnvTip ORDER BY aFec, aTip"
        Exhibe_Cdx()
        If Mid(modVecFac, 89, 1) = "1" Then 'Capturar sucursal
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If
        Procesa_grid()
        cmbTip.Focus()
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        ' Order matters: rebuild OpeVta from the file, reload vwAnvTip, set the branch box, apply
        ' the filter, then overwrite costs of the filtered rows and recompute totals so they
        ' include the recipe costs.
        Calcular_Ventas()
        strCdx = "SELECT * FROM vwAnvTip ORDER BY aFec, aTip"
        Exhibe_Cdx()
        If Mid(modVecFac, 89, 1) = "1" Then 'Capturar sucursal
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

    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' modFecVta is set again below, and the date-range text is what the report receives.
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        strFec1 = Format(dtpFechaIni.Value.Date, "yyyyMMdd").ToString
        strFec2 = Format(dtpFechaFin.Value.Date, "yyyyMMdd").ToString
        modFecVta = "Del " & dtpFechaIni.Value.ToShortDateString & " al " & dtpFechaFin.Value.ToShortDateString

        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If cmbTip.Text <> "" Then
            ' The filter line shows the classification index followed by its name.
            modFiltros = modFiltros & "   - Clasificación: " & cmbTip.SelectedIndex.ToString & " " & cmbTip.Text.Trim
        End If
        If Mid(modVecFac, 89, 1) = "1" Then 'Capturar sucursal
            modFiltros = modFiltros & "   -   " & mNumLocF & " " & mNomLocF
        End If
        modPorc = decTotPor
        ' modAju receives the formatted label text, while the other totals are passed as numbers.
        modAju = lblAju.Text
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc
        ' Report 32 reads the filtered davCdx and the totals from these module variables, and
        ' mStaPv carries the percentage mode taken from position 167 of modVecCom.
        modRep = 32
        modDataView = davCdx
        If Mid(modVecCom, 167, 1) = "1" Then    'Primer tipo de porcentaje
            mStaPv = 1
        Else
            mStaPv = 0
        End If
        Dim a As New frmIar_ImpReportes
        a.ShowDialog()
        ' After the report dialog closes the action is logged as type R with the filter text.
        strTipo = "R"
        strActividad = "Reporte: Analisis de la venta diaria por clasificación.  -  " & modFiltros
        Registra_seguridad()
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
End Class
End Namespace
