' Shows a yearly leakage analysis per month and classification. Rows come from the view
' vwAnvAnuTip into the grid grdCdx. Calcular_Porcentajes adds cost, inventory-based cost of sales,
' personnel, shrink and leakage percentages to each row, and Exhibe_totales sums the filtered rows
' into the labels. The classification combo and the branch text box only change a RowFilter on
' davCdx. The Calcular button first imports the sales file Order1.que into OpeVta and then recosts
' the filtered rows from recipes. Helpers pass data through form fields such as intMes, strCla,
' strTip and dr5 rather than through parameters, so their call order matters.
Option Strict Off
Option Explicit On
Imports System.Convert
Imports System.Data.SqlClient
Imports System.Management
Namespace JalnoLor
Public Class frmIar_CalcFugAnuTip
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    Dim claExhibeLogo As New claseExhibeLogo

    ''' <summary>
    ''' Each query family has its own SqlConnection so that readers can stay open side by side;
    ''' Calcular_Ventas keeps cnnBDOpe, cnnBDOpePlu and cnnBDOpeIar open at once while reading the
    ''' sales file. Methods set ConnectionString again before every Open because each use ends by
    ''' disposing the shared object.
    ''' </summary>
    Dim cnnBDOpe As New SqlConnection
    Dim cnnBDLoc As New SqlConnection
    Dim cnnBDOpePos As New SqlConnection
    Dim cnnBDOpeCom As New SqlConnection
    Dim cnnBDOpeJus As New SqlConnection
    Dim cnnBDOpeMov As New SqlConnection
    Dim cnnBDOpeIfi As New SqlConnection
    Dim cnnBDOpeIni As New SqlConnection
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

    ''' <summary>
    ''' Each query family has a set of adapter, command, reader, DataSet, SQL text, view and table
    ''' fields. The loaders replace the DataSet and view on every call, so these fields hold the
    ''' result of the latest successful load of that family.
    ''' </summary>
    Dim dapPos As New SqlDataAdapter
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
    Dim dapCdx As New SqlDataAdapter
    Dim cmdCdx As New SqlCommand
    Dim darCdx As SqlDataReader
    Dim dasCdx As New DataSet
    Dim strCdx As String
    Dim davCdx As New DataView
    Dim datCdx As New DataTable
    Dim dapIni As New SqlDataAdapter
    Dim dasIni As New DataSet
    Dim cmdIni As New SqlCommand
    Dim strIni As String
    Dim davIni As New DataView
    Dim datIni As New DataTable
    Dim darIni As SqlDataReader

    Dim dapIfi As New SqlDataAdapter
    Dim cmdIfi As New SqlCommand
    Dim darIfi As SqlDataReader
    Dim dasIfi As New DataSet
    Dim strIfi As String
    Dim davIfi As New DataView
    Dim datIfi As New DataTable
    Dim dapAnv As New SqlDataAdapter
    Dim cmdAnv As New SqlCommand
    Dim darAnv As SqlDataReader
    Dim dasAnv As New DataSet
    Dim strAnv As String
    Dim davAnv As New DataView
    Dim datAnv As New DataTable

    Dim dapJus As New SqlDataAdapter
    Dim cmdJus As New SqlCommand
    Dim darJus As SqlDataReader
    Dim dasJus As New DataSet
    Dim strJus As String
    Dim davJus As New DataView
    Dim datJus As New DataTable

    Dim dapMov As New SqlDataAdapter
    Dim cmdMov As New SqlCommand
    Dim darMov As SqlDataReader
    Dim dasMov As New DataSet
    Dim strMov As String
    Dim davMov As New DataView
    Dim datMov As New DataTable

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
    Dim dapCom As New SqlDataAdapter
    Dim dasCom As New DataSet
    Dim darCom As SqlDataReader
    Dim cmdCom As New SqlCommand
    Dim davCom As New DataView
    Dim strCom As String

    ''' <summary>
    ''' SQL text handed to Actualiza_datosOpe or Actualiza_datos2; callers set it right before the
    ''' call.
    ''' </summary>
    Dim strDatos As String
    Dim cmdDatos As New SqlCommand

    Dim frmConPos As New frmIar_ConsultarTerminalesPos
    Dim frmConPlu As New frmIar_ConsultaPlus
    Dim frmConLoc As New frmIar_ConsultarLocs
    Dim frmConAlm As New frmIar_ConsultaAlmacen
    Dim frmCalculando As New frmIar_Calculando
    Dim claCtoBas As New claseCostoBasico
    Dim frmMsgRec As New frmIar_MsgRecVer
    Dim frmMsgTabRef As New frmIar_MsgTabRef

    ''' <summary>
    ''' Shared row slots. dr1 is the current grid or combo row in several loops, dr2 is the inner
    ''' row of the justification and recipe loops, and dr5 is the inventory row that
    ''' Calcular_Porcentajes loads and Calcular_CtoVta reads.
    ''' </summary>
    Dim dr1 As DataRow
    Dim dr2 As DataRow
    Dim dr3 As DataRow
    Dim dr4 As DataRow
    Dim dr5 As DataRow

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

    Dim MsgErr(10) As String
    ''' <summary>
    ''' Shared loop counters. Nested methods use different ones: Calcular_Porcentajes (intJ) calls
    ''' Calcular_CtoJus (intK), and Calcular_CostoDeVenta (intI) calls Calcular_CostoUnitarioReceta
    ''' (intJ). Reusing the outer counter inside the inner method would move the outer loop.
    ''' </summary>
    Dim intI As Integer
    Dim intJ As Integer
    Dim intCve As Integer

    ''' <summary>
    ''' Built from the drive of the current directory when the form is created; for example, "C:"
    ''' &amp; "\TrfIar" gives "C:\TrfIar". Calcular_Ventas later changes the current directory to
    ''' this path with ChDir.
    ''' </summary>
    Dim strPathOrder As String = Mid(CurDir(), 1, 2) & "\TrfIar"
    Dim strOrder1 As String = "Order1.que"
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
    Dim strDirSie As String = "\Soluciones Delta"
    Dim strPathPos As String = "\Pos"
    Dim strFue As String
    Dim strDes As String

    Dim strClaveRec As String
    Dim strClaveBas As String
    Dim strFiltro As String
    Dim strFilPos As String
    Dim strFilPlu As String
    Dim strFilAlm As String
    Dim strFilLoc As String
    Dim strFilFecha As String
    Dim strFiltroX As String
    ''' <summary>
    ''' Accumulators for the recipe cost. Leer_Rec and Calcular_CostoUnitarioReceta fill them, and
    ''' Calcular_CostoDeVenta resets them before each recipe.
    ''' </summary>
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
    ''' Key of the OpePrm row read by Leer_FechaVta2 and Leer_LocAsignada.
    ''' </summary>
    Dim strClavePrm As String = "0001"
    Dim datFecVta As Date
    Dim intLoc As Integer
    Dim intHor As Integer
    Dim intMes As Integer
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
    Dim decPer As Decimal
    Dim decTotPer As Decimal
    Dim decMnu As Decimal
    Dim decPlu As Decimal
    Dim decPmn As Decimal
    Dim decIva As Decimal
    Dim decVnc As Decimal
    Dim decIvaVnc As Decimal
    Dim decPpe As Decimal
    Dim decCom As Decimal
    Dim decIfiIni As Decimal
    Dim decIfiFin As Decimal
    Dim decCtoVta As Decimal
    Dim decPorRea As Decimal
    Dim decPorJus As Decimal
    Dim decPorPer As Decimal
    Dim decPorMer As Decimal
    Dim decPorFug As Decimal
    Dim decFug As Decimal
    Dim decCtoPer As Decimal
    Dim decCtoMer As Decimal
    Dim decCtoJus As Decimal
    Dim strFechaIni As String
    Dim strFechaFin As String
    Dim strNum As String
    Dim strCla As String

    Dim datFecha1 As Date
    Dim datFecha2 As Date
    Dim strFec1 As String
    Dim strFec2 As String
    Dim bolExisteSuc As Boolean

    Dim strFilSuc As String
    Dim claRegSeg As New claseRegistraSeguridad


    Private Sub frmPru_AltTabRef_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Cleared so that a caller sees an empty key unless a row is picked by double-click, which
        ' sets it in Asigna_campos.
        modClavePos = ""
        strPos = ""
        ' Fills MsgErr before any validation can read it.
        Msg_Error()
        Select Case mMet
            Case 0
                ' With mMet 0 and position 137 of modVecCom not "1", the form checks that the
                ' POS-B folder exists under strPathOrder and warns when it does not; in the other
                ' cases no check is made.
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If Dir(strPathOrder & "\POS-B", FileAttribute.Normal) = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." & Chr(13) & Chr(13) & _
                         "Instale la Venta.", _
                         "Venta, no instalada", MessageBoxButtons.OK, MessageBoxIcon.Warning)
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
        ' When modStaRep is 1 the import-and-recost button is hidden, so only the stored figures
        ' can be viewed.
        If modStaRep = 1 Then
            CalcularToolStripButton.Visible = False
        End If
        ' Must run before the label and strFechag below, which read datFecVta. Cargar_CmbTip must
        ' fill the combo before Inicializar_filtros selects index 0.
        Leer_FechaVta2()
        Cargar_CmbTip()
        ' Selecting index 0 raises SelectedIndexChanged, which sets a filter on the current
        ' davCdx. Exhibe_Cdx then replaces davCdx with a fresh view, which Procesa_grid filters
        ' again after the txtSuc assignment below.
        Inicializar_filtros()
        grdCdx.CaptionText = "ANALISIS  DE  LA  FUGA  ANUAL  POR  LOCALIZACION"
        lblFecVta.Text = datFecVta.ToShortDateString()
        strFechag = Format(datFecVta.Date, "yyyyMMdd")
        ' Sets modNumLoc, which the branch box takes below when position 89 of modVecFac is "1".
        ' Assigning txtSuc.Text raises TextChanged, which looks the branch up once the text
        ' reaches MaxLength and then refilters the grid.
        Leer_LocAsignada()
        strCdx = "SELECT * FROM vwAnvAnuTip ORDER BY aMes"
        Exhibe_Cdx()
        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If
        ' Applies the classification and branch filter and fills the total labels from the
        ' filtered rows.
        Procesa_grid()
        ' Scales the controls to mWidht and mHeight; the grid is passed through the shared mGrd
        ' before ResizeGrid.
        Dim frmResizeForm As New claseResizeForm
        frmResizeForm.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdCdx
        frmResizeForm.ResizeGrid()
        Me.CenterToScreen()
        Dim varLogo As New claseLogoSierra
        varLogo.clase_ExhibeLogo()
        ' Logo and icon failures are ignored so the form still opens without them.
        Try
            PicLogo.Image = varLogo.clase_picLogo1c
        Catch ex As Exception
        End Try
        Try
            Me.Icon = varLogo.clase_icon
        Catch ex As Exception
        End Try
        cmbTip.Focus()
    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub

    ''' <summary>
    ''' Filters davCdx, rebinds it and refreshes the totals. When the filter leaves no row the grid
    ''' has no current row, and the labels keep their earlier values.
    ''' </summary>
    Private Sub Procesa_grid()
        Ejecuta_Proceso()
        grdCdx.DataSource = davCdx
        If grdCdx.CurrentRowIndex <> -1 Then
            Exhibe_totales()
        End If
    End Sub

    Private Sub Ejecuta_Proceso()
        ' The combo index itself is the aTip code: index 2 with branch "003" gives (aTip = '2')
        ' AND (aNumSuc LIKE '003*'). The * makes the branch a prefix match, so "01" also matches
        ' "010".
        strFilTip = "(aTip = " & PreparaStr(cmbTip.SelectedIndex.ToString()) & ")"
        strFilSuc = "(aNumSuc LIKE " & PreparaStr(txtSuc.Text & "*") & ")"
        strFiltro = ""
        If cmbTip.SelectedIndex <> 5 Then
            strFiltro = strFilTip
        End If
        If strFiltro = "" Then
            If txtSuc.Text <> "" Then
                strFiltro = strFilSuc
            End If
        Else
            If txtSuc.Text <> "" Then
                strFiltro = strFiltro & " AND " & strFilSuc
            End If
        End If
        ' An empty string removes the filter and shows every row.
        davCdx.RowFilter = strFiltro
    End Sub

    ''' <summary>
    ''' Walks every row of the filtered view by moving grdCdx.CurrentRowIndex, so the grid ends on
    ''' the last row. The net amount aNet, not aImp, feeds decTotImp.
    ''' </summary>
    Private Sub Calcular_decTotImp()
        ' Count is turned into text and back into an Integer, which Option Strict Off allows.
        intReg = davCdx.Count.ToString()
        decSubImp = 0.0
        decTotImp = 0.0
        decTotCto = 0.0
        decTotPlus = 0.0
        decTotPluDif = 0.0
        decTotAju = 0.0
        decTotIva = 0.0
        decTotPer = 0.0
        If davCdx.Count > 0 Then
            For intI = 1 To intReg
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = davCdx(grdCdx.CurrentRowIndex)("aNet")
                decAju = davCdx(grdCdx.CurrentRowIndex)("aAju")
                decIva = davCdx(grdCdx.CurrentRowIndex)("aIva")
                decCto = davCdx(grdCdx.CurrentRowIndex)("aCto")
                decPlus = davCdx(grdCdx.CurrentRowIndex)("aCan")
                decPluDif = davCdx(grdCdx.CurrentRowIndex)("aPlu")
                decPer = davCdx(grdCdx.CurrentRowIndex)("aPer")
                decTotImp = decTotImp + decSubImp
                decTotAju = decTotAju + decAju
                decTotIva = decTotIva + decIva
                decTotCto = decTotCto + decCto
                decTotPlus = decTotPlus + decPlus
                decTotPluDif = decTotPluDif + decPluDif
                decTotPer = decTotPer + decPer
            Next
        End If
        ' decTotPor is cost over net: net 1000 and cost 350 give 35.0, or 65.0 when position 167
        ' of modVecCom is "1". A zero net gives 0 instead of dividing.
        decTotDif = decTotImp - decTotCto
        If decTotImp = 0.0 Then
            decTotPor = 0.0
        Else
            decTotPor = (decTotCto / decTotImp) * 100
            If Mid(modVecCom, 167, 1) = "1" Then
                decTotPor = 100 - decTotPor
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each new classification refilters the grid and recomputes the totals.
    ''' </summary>
    Private Sub cmbTip_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTip.SelectedIndexChanged
        Procesa_grid()
        ImprimirToolStripButton1.Enabled = True
        cmbTip.Focus()
    End Sub

    ''' <summary>
    ''' Highlights the whole current row on a click.
    ''' </summary>
    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If
    End Sub

    ''' <summary>
    ''' A double-click returns the row's aPos and aPlu through modClavePos and modClavePlu, then
    ''' closes the form.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    Private Sub Asigna_campos()
        modClavePos = davCdx(grdCdx.CurrentRowIndex)("aPos").ToString.Trim()
        modClavePlu = davCdx(grdCdx.CurrentRowIndex)("aPlu").ToString.Trim()
    End Sub

    ''' <summary>
    ''' Reloads the rows for strCdx, which every caller sets first, into a fresh DataSet and binds
    ''' its DefaultView. The new view has no RowFilter, so Calcular_Porcentajes, which indexes table
    ''' rows up to davCdx.Count, covers every row. Filtering happens afterwards in Procesa_grid or
    ''' Ejecuta_Proceso.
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
                davCdx = New DataView
                davCdx = dasCdx.Tables("tabCdx").DefaultView
                grdCdx.DataSource = davCdx
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The rows stay reachable through davCdx and datCdx after the adapter and DataSet are
            ' disposed.
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try
        ' Printing is enabled only when the query returned rows.
        If davCdx.Count > 0 Then
            If cmbTip.SelectedIndex.ToString() <> "" Then
                ImprimirToolStripButton1.Enabled = True
            Else
                ImprimirToolStripButton1.Enabled = False
            End If
        Else
            ImprimirToolStripButton1.Enabled = False
        End If
        ' The percentages must be written into the rows before the totals read them.
        Calcular_Porcentajes()
        Exhibe_totales()
    End Sub


    ''' <summary>
    ''' Fills the derived columns of every loaded row. Net, cost and percentage columns come
    ''' straight from the row. Cost of sales, personnel cost and shrink cost take extra queries per
    ''' row, keyed by the row's month intMes and classification strCla, which the helpers read from
    ''' the fields. Each percentage is set to 0 when the net is not positive or the result falls
    ''' outside 0 to 99.
    ''' </summary>
    Private Sub Calcular_Porcentajes()
        For intJ = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intJ)
                Try
                    intMes = dr1("aMes")
                    strCla = dr1("aTip")
                    decVta = dr1("aImp")
                    decCto = dr1("aCto")
                    decMnu = dr1("aMnu")
                    decPlu = dr1("aPlu")
                    decAju = dr1("aAju")
                    decIva = dr1("aIva")
                    decNet = dr1("aNet")
                    dr1("aDif") = dr1("aNet") - dr1("aCto")
                    decPer = dr1("aPer")
                    decAjuSiva = decAju / (1 + (modIva / 100))
                    If decNet <= 0 Then
                        decPor = 0
                    Else
                        ' Cost over net, turned into 100 minus it when position 167 of modVecCom
                        ' is "1", the same switch the totals use; net 2000 and cost 600 give 30,
                        ' or 70 with the switch.
                        decPor = (decCto / decNet) * 100
                        If Mid(modVecCom, 167, 1) = "1" Then
                            decPor = 100 - decPor
                        End If
                        If decPor < 0 Or decPor > 99 Then
                            decPor = 0
                        End If
                    End If
                    If decMnu = 0 Then
                        decPmn = 0
                    Else
                        ' aPmn is aPlu over aMnu. It has no 0 to 99 limit, so 150 over 100 stores
                        ' 150.
                        decPmn = (decPlu / decMnu) * 100
                    End If

                    If decNet <= 0 Then
                        decPpe = 0
                    Else
                        decPpe = (decPer / decNet) * 100
                        If decPpe < 0 Or decPpe > 99 Then
                            decPpe = 0
                        End If
                    End If
                    dr1("aPor") = decPor
                    dr1("aPmn") = decPmn
                    ' Chained amounts: aNe2 adds aVnc to the net, aIvt adds aIvn to aIva, aCot is
                    ' their sum, and aBru adds aAju to it.
                    dr1("aNe2") = dr1("aNet") + dr1("aVnc")
                    dr1("aIvt") = dr1("aIva") + dr1("aIvn")
                    dr1("aCot") = dr1("aNe2") + dr1("aIvt")
                    dr1("aBru") = dr1("aCot") + dr1("aAju")
                    dr1("aPpe") = decPpe
                    ' Loads the inventory values for the row's classification; only the first row
                    ' is kept in dr5. If that query returns no row, the empty Catch leaves dr5 as
                    ' it was.
                    Cargar_InvFisMes()
                    Try
                        dr5 = dasIfi.Tables("tabIfi").Rows(0)
                    Catch ex As Exception

                    End Try
                    ' Cost of sales comes from inventory and purchases; net 10000 and decCtoVta
                    ' 3800 give aPre 38.
                    Calcular_CtoVta()
                    dr1("aCov") = decCtoVta
                    If decNet = 0 Then
                        decPorRea = 0
                    Else
                        decPorRea = (decCtoVta / decNet) * 100
                        If decPorRea < 0 Or decPorRea > 99 Then
                            decPorRea = 0
                        End If
                    End If
                    dr1("aPre") = decPorRea
                    'Calcula personal
                    strTip = "0"
                    ' The strTip set just above picks the justification type for Cargar_CtoJus. It
                    ' must be set again before each call, because Calcular_CtoJus overwrites it
                    ' with "S".
                    Calcular_CtoJus()
                    decCtoPer = decCtoJus
                    dr1("aCop") = decCtoPer
                    If decNet = 0 Then
                        decPorPer = 0
                    Else
                        decPorPer = (decCtoPer / decNet) * 100
                        If decPorPer < 0 Or decPorPer > 99 Then
                            decPorPer = 0
                        End If
                    End If
                    dr1("aPop") = decPorPer
                    'Calcula merma
                    strTip = "1"
                    Calcular_CtoJus()
                    decCtoMer = decCtoJus
                    dr1("aCme") = decCtoMer
                    If decNet = 0 Then
                        decPorMer = 0
                    Else
                        decPorMer = (decCtoMer / decNet) * 100
                        If decPorMer < 0 Or decPorMer > 99 Then
                            decPorMer = 0
                        End If
                    End If
                    dr1("aPme") = decPorMer
                    ' The justified percentage is personnel plus shrink, again limited to 0 to 99.
                    decPorJus = decPorPer + decPorMer
                    If decPorJus < 0 Or decPorJus > 99 Then
                        decPorJus = 0
                    End If
                    dr1("aPju") = decPorJus
                    ' Leakage is how far the realised cost exceeds the expected cost plus
                    ' justified losses. aPre 38, aPor 30 and aPju 5 give 3, and with net 10000
                    ' aFug is 300. A negative result, such as aPre 30 against aPor 32, becomes 0.
                    decPorFug = decPorRea - decPor - decPorJus
                    If decPorFug < 0 Or decPorFug > 99 Then
                        decPorFug = 0
                    End If
                    dr1("aPfu") = decPorFug
                    dr1("aFug") = (decNet * decPorFug) / 100
                Catch ex As Exception
                    ' A failure in this row shows its message and the loop goes on with the next
                    ' row; the columns not yet written keep their old values for this row.
                    MessageBox.Show(ex.Message.ToString())
                End Try
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString())
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Adds up, over all justifications of type strTip, the sum of aExt of their movements of type
    ''' "S" for the current month and classification, and returns it in decCtoJus. Here decCtoMer is
    ''' only the per-justification subtotal, and callers reuse the field afterwards.
    ''' </summary>
    Private Sub Calcular_CtoJus()
        Cargar_CtoJus()
        decCtoJus = 0.0
        decCtoMer = 0.0
        For intK = 0 To davJus.Count - 1
            Try
                dr2 = dasJus.Tables("tabJus").Rows(intK)
                strNum = dr2("aCve")
                strTip = "S"
                Cargar_Movs()
                Try
                    ' SUM over no rows yields DBNull, whose conversion to Decimal fails, so a
                    ' justification without movements adds 0.
                    decCtoMer = datMov.Compute("SUM(aExt)", "")
                Catch ex As Exception
                    decCtoMer = 0.0
                End Try
            Catch ex As Exception

            End Try
            decCtoJus = decCtoJus + decCtoMer
        Next
    End Sub
    ''' <summary>
    ''' Loads vwJus for the type in strTip into davJus. On a database error the message is shown and
    ''' davJus keeps the previous list.
    ''' </summary>
    Private Sub Cargar_CtoJus()
        Try
            dasJus.Clear()
            cnnBDOpeJus.ConnectionString = modstrcnnBDOpe
            cnnBDOpeJus.Open()
            strJus = "SELECT * FROM vwJus WHERE aTip = " & PreparaStr(strTip)
            dapJus.SelectCommand = New SqlCommand(strJus, cnnBDOpeJus)
            dasJus = New DataSet()
            dapJus.Fill(dasJus, "tabJus")
            datJus = dasJus.Tables("tabJus")
            If Not dasJus Is Nothing Then
                davJus = New DataView
                davJus = dasJus.Tables("tabJus").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapJus.Dispose()
            dasJus.Dispose()
            cnnBDOpeJus.Close()
            cnnBDOpeJus.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the movements of type strTip and number strNum for classification strCla and month
    ''' intMes. With strTip "S", strNum "0003", strCla "2" and intMes 4, the WHERE becomes aTip =
    ''' 'S' AND aNum = '0003' AND aTii = '2' AND aMes = '4'.
    ''' </summary>
    Private Sub Cargar_Movs()
        Try
            Try
                dasMov.Clear()
                cnnBDOpeMov.ConnectionString = modstrcnnBDOpe
                cnnBDOpeMov.Open()
                strMov = "SELECT * FROM vwMov WHERE aTip = " & PreparaStr(strTip) & _
                       " AND aNum = " & PreparaStr(strNum) & _
                       " AND aTii = " & PreparaStr(strCla) & _
                       " AND aMes = " & PreparaStr(intMes.ToString())
                dapMov.SelectCommand = New SqlCommand(strMov, cnnBDOpeMov)
                dasMov = New DataSet()
                dapMov.Fill(dasMov, "tabMov")
                datMov = dasMov.Tables("tabMov")
                If Not dasMov Is Nothing Then
                    davMov = New DataView
                    davMov = dasMov.Tables("tabMov").DefaultView
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Finally
            dapMov.Dispose()
            dasMov.Dispose()
            cnnBDOpeMov.Close()
            cnnBDOpeMov.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Combines the grid totals with the vwVnc amount, which is summed over the whole view
    ''' regardless of the classification and branch filters.
    ''' </summary>
    Private Sub Exhibe_totales()
        Calcular_decTotImp()
        Leer_Vnc()
        Try
            decVnc = datVnc.Compute("SUM(aImp)", "")
        Catch ex As Exception
            decVnc = 0.0
        End Try
        ' With modIvi "1" the vwVnc amounts already include tax: at modIva 16, 116 splits into 100
        ' net and 16 tax. Otherwise the tax is added on top, so 100 gives 16.
        If modIvi = "1" Then
            decIvaVnc = decVnc - (decVnc / (1 + (modIva / 100)))
            decVnc = decVnc - decIvaVnc
        Else
            decIvaVnc = decVnc * (modIva / 100)
        End If
        decTotIva = decTotIva + decIvaVnc
        ' The gross sale is net plus adjustments plus tax plus the vwVnc amount; 1000, 50, 176 and
        ' 100 give 1326.
        decVtaBruta = decTotImp + decTotAju + decTotIva + decVnc
        decTotCob = decTotVnc + decTotImp + decTotIva + decVnc
        decTotBruta = decTotCob + decTotAju
        lblNeta.Text = Format(decTotImp, "#,##0.00")
        lblVnc.Text = Format(decVnc, "#,##0.00")
        lblNetVnc.Text = Format(decTotImp + decVnc, "#,##0.00")
        lblIva.Text = Format(decTotIva, "#,##0.00")
        lblCob.Text = Format(decTotCob, "#,##0.00")
        lblAju.Text = Format(decTotAju, "#,##0.00")
        lblBruta.Text = Format(decVtaBruta, "#,##0.00")
        lblPlus.Text = Format(decTotPlus, "#,##0")
        lblTot.Text = davCdx.Count.ToString()
        lblCto.Text = Format(decTotCto, "#,##0.0000")
        lblDif.Text = Format(decTotDif, "#,##0.00")
        lblPor.Text = Format(decTotPor, "##0.0")
        lblBruta.Text = Format(decVtaBruta, "#,##0.00")
    End Sub

    ''' <summary>
    ''' Loads the query in strPlus, which the caller must set, into davPlus. It follows the same
    ''' open, fill and dispose pattern as the other loaders.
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
    ''' Loads every row of vwPos into davPos.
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
    ''' Index 0 is the required-field message read by ValidaDesc; slots 8 to 10 stay Nothing.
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
    ''' Rejects an empty description or one starting with a space, beeping and showing MsgErr(0)
    ''' beside txtDesc; a valid value clears the error mark.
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
    ''' Turns a value into an SQL literal. Blank or spaces-only text becomes the bare word NULL;
    ''' anything else has its quotes doubled, is trimmed and is wrapped in quotes, so "O'Neil "
    ''' becomes 'O''Neil'. Numeric arguments are converted to text by the implicit conversion that
    ''' Option Strict Off allows.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim() = "" Then
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            Return "'" & strValor.Trim() & "'"
        End If
    End Function
    ''' <summary>
    ''' Respuesta holds the Yes or No answer for message 1; message 2 only informs.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Select
    End Sub
    ''' <summary>
    ''' Empties OpeIar2 through Actualiza_datosOpe. The DeleteCommand assignment runs nothing; the
    ''' text in strDatos is what executes.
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
    ''' Runs strDatos on cnnBDOpe without opening it, so it only works while a caller such as
    ''' Calcular_Ventas holds cnnBDOpe open.
    ''' </summary>
    Private Sub Actualiza_datos2()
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
    ''' Unlike PreparaStr, it drops quotes instead of doubling them, and returns the text NULL
    ''' unquoted for blank input.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String
        If strValor.Trim() = "" Then
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "")
            Return (strValor.Trim())
        End If
    End Function

    ''' <summary>
    ''' Opens cnnBDOpe itself, runs strDatos and closes the connection, so it must not be called
    ''' while cnnBDOpe is already open. Calcular_Ventas calls Borrar_Ventas before it opens
    ''' cnnBDOpe, which keeps this order valid.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Replaces aCto, aDif and aPor of each shown row with a recipe-based cost. The recipe key is
    ''' "5" followed by aPlu. cnnBDOpeRec and cnnBDOpeCdxPru are opened here and kept open for the
    ''' loop because Leer_Rec and Calcular_CostoUnitarioReceta use them without opening them. This
    ''' runs after Exhibe_Cdx, so the leakage columns already in the rows were worked out from the
    ''' aCto that came from the view.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()
        ' Walks the filtered view, so only rows that pass the current filter get a recipe cost.
        For intI = 0 To davCdx.Count - 1
            Try
                dr1 = davCdx(intI).Row
                ' The recipe key is "5" plus the PLU, so aPlu "01234" reads recipe "501234".
                strClaveRec = "5" & dr1("aPlu")
                decCan = dr1("aCan")
                decVta = dr1("aImp")
                Leer_Rec()
                ' Calcular_CostoUnitarioReceta only adds to these, so they are zeroed for every
                ' recipe.
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0
                Calcular_CostoUnitarioReceta()
                ' decCtoUni 12.5 and aCan 40 give aCto 500; with aImp 1600, aDif is 1100 and aPor
                ' is 31.25. A zero aImp stores 0 instead of dividing.
                dr1("aCto") = decCtoUni * decCan
                dr1("aDif") = decVta - (decCtoUni * decCan)
                If dr1("aImp") = 0 Then
                    dr1("aPor") = 0
                Else
                    dr1("aPor") = (dr1("aCto") / dr1("aImp")) * 100
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString())
            End Try
        Next
        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()
        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()
    End Sub
    ''' <summary>
    ''' Reads the first OpeRec row for strClaveRec on cnnBDOpeRec, which Calcular_CostoDeVenta
    ''' opened. Ordinals 10 to 13 are read as decimals, each becoming 0 when null or of another
    ''' type; decPmi is the one Calcular_CostoUnitarioReceta uses. When no row matches, bolExisteRec
    ''' stays False and the four values are left unchanged.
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
            MessageBox.Show(ex.Message.ToString())
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            darRec.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Loads every row of vwVnc; Exhibe_totales sums its aImp.
    ''' </summary>
    Private Sub Leer_Vnc()
        Try
            dasVnc.Clear()
            cnnBDOpeVnc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeVnc.Open()
            strVnc = "SELECT * FROM vwVnc"
            dapVnc.SelectCommand = New SqlCommand(strVnc, cnnBDOpeVnc)
            dasVnc = New DataSet()
            dapVnc.Fill(dasVnc, "tabVnc")
            datVnc = dasVnc.Tables("tabVnc")
            If Not dasVnc Is Nothing Then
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

    ''' <summary>
    ''' Prices one recipe. Each ingredient row of vwCdx for strClaveRec costs aVol times (1 +
    ''' aPde/100) times a unit price, and is added to a bucket chosen by the first character of
    ''' aIns: 0, 1 and 4 go to decCtoMap, 2 to decCtoMao, and 3 to decCtoEqu. The unit cost then
    ''' adds three surcharges taken as percentages of those buckets.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()
        Try
            Try
                strCdxPru = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveRec)
                dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
                dasCdxPru = New DataSet()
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
                                decPde = dr2("aPde")
                            Catch ex As Exception
                                decPde = 0.0
                            End Try
                            ' Ingredients whose key starts with 4 get their unit price from
                            ' claseCostoBasico divided by the factor from OpeBas; a factor of 0
                            ' raises a division error that the row's Catch shows. Other
                            ' ingredients use aPan directly.
                            If Mid(dr2("aIns"), 1, 1) = "4" Then
                                strClaveBas = dr2("aIns")
                                claCtoBas.ClaveBasico = strClaveBas
                                claCtoBas.Calcular_CostoBasico()
                                decCtoBas = claCtoBas.CostoBasico
                                decFr = 1
                                Leer_decFr()
                                ' aVol 2, aPde 10 and a unit price of 5 give 2 × 1.1 × 5 = 11.
                                decCto = dr2("aVol") * (1 + (decPde / 100)) * (decCtoBas / decFr)
                                Select Case Val(Mid(dr2("aIns"), 1, 1))
                                    Case 0, 1, 4
                                        decCtoMap = decCtoMap + decCto
                                    Case 2
                                        decCtoMao = decCtoMao + decCto
                                    Case 3
                                        decCtoEqu = decCtoEqu + decCto
                                End Select
                            Else
                                ' An ingredient whose values cannot be converted is skipped
                                ' without a message.
                                Try
                                    decCto = dr2("aVol") * (1 + (decPde / 100)) * dr2("aPan")
                                    Select Case Val(Mid(dr2("aIns"), 1, 1))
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
                            MessageBox.Show(ex.Message.ToString())
                        End Try
                    Next
                    ' With decCtoMap 11, decCtoMao 4, decCtoEqu 0, decPmi 5, modDecUsoHer 10 and
                    ' modDecInd 20, the surcharges are 0.2, 0.4 and 2.2, so decCtoUni is 17.8.
                    decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                    decmanInt = decCtoMao * (decPmi / 100)
                    decUsoHer = decCtoMao * (modDecUsoHer / 100)
                    decCtoInd = decCtoMap * (modDecInd / 100)
                    decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decmanInt + decUsoHer + decCtoInd
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString())
            End Try
        Finally
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Reads the factor at ordinal 9 of OpeBas for strClaveBas into decFr. The caller presets decFr
    ''' to 1, which stays when no row exists, and a null value also gives 1. It opens and disposes
    ''' cnnBDOpe itself, which is closed during Calcular_CostoDeVenta.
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
    ''' Looks up the OpeIar row for strClave on cnnBDOpeIar, held open by Calcular_Ventas, and takes
    ''' the text at ordinal 3 into strNumAlm. It falls back to "001" when the row or value is
    ''' missing.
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
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString())
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Imports the sales file: clears OpeVta, reads the header date, then adds each qualifying
    ''' line's quantity and amount to the OpeVta row keyed by terminal and PLU. Nothing happens when
    ''' the file is missing. Borrar_Ventas runs before cnnBDOpe is opened because Actualiza_datosOpe
    ''' opens that connection itself; the three connections then stay open for the reads and writes
    ''' inside the loop.
    ''' </summary>
    Private Sub Calcular_Ventas()
        If Not System.IO.File.Exists(strPathOrder & "\" & strOrder1) Then Exit Sub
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
            intI = 0
            decTotVta = 0
            decTotPlu = 0
            Do While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                ' Only lines with "1" at position 9, no "V" at 30 and no "9" at 31 are used; the
                ' PLU number is positions 31 to 35.
                If Mid(strLinea, 9, 1) = "1" Then
                    If Mid(strLinea, 30, 1) <> "V" Then
                        If Mid(strLinea, 31, 1) <> "9" Then
                            strNumPlu = Mid(strLinea, 31, 5)
                            Try
                                Try
                                    ' A line too short for position 111 yields an empty string,
                                    ' which the range test below turns into local "1".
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
                                ' Terminal codes are compared as text, so any value outside "01"
                                ' to "09", such as "12" or two spaces, becomes "05".
                                If strTPos < "01" Or strTPos > "09" Then
                                    strTPos = "05"
                                End If
                                ' A dot at position 66 marks a decimal quantity in positions 61 to
                                ' 68; otherwise the single digit at position 29 is the quantity.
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
                                ' also holds "m"; lines without it are always recorded.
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
    ''' Merges one sales line into OpeVta. The key joins terminal and PLU, so "05" and "01234" give
    ''' "0501234". Leer_PluVta loads any stored totals, the line's quantity and amount are added,
    ''' and Grabar_PluVta writes them back; stored 3 and 45.00 plus a line of 2 and 30.00 become 5
    ''' and 75.00.
    ''' </summary>
    Private Sub Crear_PluVta()
        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        Leer_TabRef()
        decTotPlu = 0.0
        decTotVta = 0.0
        Leer_PluVta()
        decTotPlu = decTotPlu + decSubPlu
        decTotVta = decTotVta + decSubVta
        Grabar_PluVta()
    End Sub

    ''' <summary>
    ''' Empties OpeVta before every import so that totals start from zero.
    ''' </summary>
    Private Sub Borrar_Ventas()
        Try
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Counts the file's lines into intReg and intMax and reads the date from positions 41 to 46 of
    ''' the first line as month, day and year; "041523" gives DateSerial(23, 4, 15). If DateSerial
    ''' fails, today's date is used.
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
        Catch ex As Exception
        Finally
            FileClose(1)
        End Try
        intMax = intReg
        Try
            datFecVta = DateSerial(CInt(Val(Mid(strFecVta, 5, 2))), CInt(Val(Mid(strFecVta, 1, 2))), CInt(Val(Mid(strFecVta, 3, 2))))
        Catch ex As Exception
            datFecVta = Today
        End Try
    End Sub
    ''' <summary>
    ''' Reads the stored quantity (ordinal 5) and amount (ordinal 6) for strCve on cnnBDOpePlu, held
    ''' open by Calcular_Ventas. A null value gives 0, and bolExistePlu tells Grabar_PluVta whether
    ''' to update or insert.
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
            MessageBox.Show(ex.Message.ToString())
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Writes the running totals: an UPDATE when Leer_PluVta found the key, otherwise a positional
    ''' INSERT whose value order must match the OpeVta columns (key, terminal, PLU, local,
    ''' strNumAlm, quantity, amount, modNumLoc). Both go through Actualiza_datos2 on the open
    ''' cnnBDOpe.
    ''' </summary>
    Private Sub Grabar_PluVta()
        Try
            If bolExistePlu Then
                strCdc = "UPDATE OpeVta SET OpeVta_Can = " & PreparaStr(decTotPlu) & _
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
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the date at ordinal 68 of the OpePrm row strClavePrm into datFecVta, keeping today's
    ''' date when the row is missing or the value is null.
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
            MessageBox.Show(ex.Message.ToString(), "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Loads the inventory values for classification strCla from vwCtoIfiMesTip; Calcular_CtoVta
    ''' reads the first row's Ini and monthly columns through dr5.
    ''' </summary>
    Private Sub Cargar_InvFisMes()
        Try
            cnnBDOpeIfi.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIfi.Open()
            strIfi = "SELECT * FROM vwCtoIfiMesTip WHERE aTip = " & PreparaStr(strCla)
            dapIfi.SelectCommand = New SqlCommand(strIfi, cnnBDOpeIfi)
            dasIfi = New DataSet()
            dapIfi.Fill(dasIfi, "tabIfi")
            datIfi = dasIfi.Tables("tabIfi")
            If Not dasIfi Is Nothing Then
                davIfi = New DataView
                davIfi = dasIfi.Tables("tabIfi").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapIfi.Dispose()
            dasIfi.Dispose()
            cnnBDOpeIfi.Close()
            cnnBDOpeIfi.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Takes the purchase total at ordinal 3 for type "C", month intMes and classification strCla
    ''' from the first matching row; no row or a null value leaves 0.
    ''' </summary>
    Private Sub Leer_Compras()
        decCom = 0.0
        Try
            cnnBDOpeCom.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCom.Open()
            strCom = "SELECT * FROM vwCompras WHERE aTip = " & PreparaStr("C") & _
                   " AND aMes = " & PreparaStr(intMes) & _
                   " AND aTii = " & PreparaStr(strCla)
            cmdCom = New SqlCommand(strCom, cnnBDOpeCom)
            dapCom.SelectCommand = New SqlCommand(strCom, cnnBDOpeCom)
            darCom = cmdCom.ExecuteReader()
            If darCom.HasRows Then
                If darCom.Read Then
                    Try
                        decCom = darCom.GetDecimal(3)
                    Catch ex As Exception
                        decCom = 0
                    End Try
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString(), "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdCom.Dispose()
            dapCom.Dispose()
            darCom.Close()
            cnnBDOpeCom.Close()
            cnnBDOpeCom.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Cost of sales for month intMes is the inventory before the month plus purchases minus the
    ''' inventory at its end, with January starting from Ini. For March, Feb 5000, purchases 3000
    ''' and Mar 4200 give 3800. A month outside 1 to 12 gives just the purchases.
    ''' </summary>
    Private Sub Calcular_CtoVta()
        decIfiIni = 0.0
        decIfiFin = 0.0
        Select Case intMes
            Case 1
                decIfiIni = dr5("Ini")
                decIfiFin = dr5("Ene")
            Case 2
                decIfiIni = dr5("Ene")
                decIfiFin = dr5("Feb")
            Case 3
                decIfiIni = dr5("Feb")
                decIfiFin = dr5("Mar")
            Case 4
                decIfiIni = dr5("Mar")
                decIfiFin = dr5("Abr")
            Case 5
                decIfiIni = dr5("Abr")
                decIfiFin = dr5("May")
            Case 6
                decIfiIni = dr5("May")
                decIfiFin = dr5("Jun")
            Case 7
                decIfiIni = dr5("Jun")
                decIfiFin = dr5("Jul")
            Case 8
                decIfiIni = dr5("Jul")
                decIfiFin = dr5("Ago")
            Case 9
                decIfiIni = dr5("Ago")
                decIfiFin = dr5("Sep")
            Case 10
                decIfiIni = dr5("Sep")
                decIfiFin = dr5("Oct")
            Case 11
                decIfiIni = dr5("Oct")
                decIfiFin = dr5("Nov")
            Case 12
                decIfiIni = dr5("Nov")
                decIfiFin = dr5("Dic")
        End Select
        Leer_Compras()
        decCtoVta = decIfiIni + decCom - decIfiFin
    End Sub

    ''' <summary>
    ''' Loads vwTipos, then fills the combo from it. It uses strTip as its SQL text, a field that
    ''' Calcular_Porcentajes later reuses as a type code.
    ''' </summary>
    Private Sub Cargar_CmbTip()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strTip = "SELECT * FROM vwTipos "
            dapTip.SelectCommand = New SqlCommand(strTip, cnnBDOpe)
            dasTip = New DataSet()
            dapTip.Fill(dasTip, "tblTip")
            datTip = dasTip.Tables("tblTip")
            If Not dasTip Is Nothing Then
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

    ''' <summary>
    ''' Clears the branch filter and its globals before the first filtering. Setting SelectedIndex
    ''' to 0 fails when the combo is empty, and that failure is ignored.
    ''' </summary>
    Private Sub Inicializar_filtros()
        txtSuc.Text = ""
        mNumLocF = ""
        mNomLocF = ""
        ErrorProv.SetError(txtSuc, "")
        Try
            cmbTip.SelectedIndex = 0
        Catch ex As Exception
        End Try
        ImprimirToolStripButton1.Enabled = False
    End Sub

    ''' <summary>
    ''' Item order follows vwTipos, and Ejecuta_Proceso uses the item index as the aTip value, so
    ''' the view's row order has to match the classification codes. A row whose ades cannot be added
    ''' is skipped, which shifts the later indexes.
    ''' </summary>
    Private Sub Carga_CmbTip()
        cmbTip.Items.Clear()

        For intI = 0 To davTip.Count - 1
            Try
                dr1 = dasTip.Tables("tblTip").Rows(intI)
                cmbTip.Items.Add(dr1("ades"))
            Catch ex As Exception

            End Try
        Next
        cmbTip.Items.Add("Todos")
    End Sub

    ''' <summary>
    ''' Every change refilters the grid. The branch is looked up only once the text has MaxLength
    ''' characters, and the box is marked when OpeSuc has no such key.
    ''' </summary>
    Private Sub txtSuc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSuc.TextChanged
        If Len(txtSuc.Text) = txtSuc.MaxLength Then
            mNumLocF = txtSuc.Text
            Leer_Suc()
            If bolExisteSuc = False Then
                Beep()
                ErrorProv.SetError(txtSuc, "No existe sucursal")
            Else
                ErrorProv.SetError(txtSuc, "")
            End If
        End If
        Procesa_grid()
    End Sub


    Private Sub txtSuc_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSuc.KeyDown
        ' Down or Enter left-pads the branch to three digits, so "7" becomes "007". A text longer
        ' than three characters makes the StrDup count negative, which StrDup rejects.
        If e.KeyCode = Keys.Down Or e.KeyCode = 13 Then
            txtSuc.Text = StrDup(3 - Len(txtSuc.Text.Trim()), "0") & txtSuc.Text.Trim()
        End If
    End Sub


    Private Sub txtSuc_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSuc.KeyPress
        ' Enter, Tab and Escape are swallowed; digits and control keys such as Backspace pass on
        ' to the form's KeyPress; anything else is dropped.
        If e.KeyChar = Microsoft.VisualBasic.ChrW(13) Or e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Tab) Or e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Escape) Then
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            Me.OnKeyPress(e)
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Checks txtSuc against OpeSuc and keeps the name at ordinal 1 in mNomLocF for the printed
    ''' filter text.
    ''' </summary>
    Private Sub Leer_Suc()
        Try
            bolExisteSuc = False
            cnnBDLoc.ConnectionString = modstrcnnBDOpe
            cnnBDLoc.Open()
            strLoc = "SELECT * FROM OpeSuc WHERE OpeSuc_Cve = " & PreparaStr(txtSuc.Text)
            cmdLoc = New SqlCommand(strLoc, cnnBDLoc)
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
            MessageBox.Show(ex.Message.ToString())
        Finally
            cmdLoc.Dispose()
            dapLoc.Dispose()
            darLoc.Close()
            cnnBDLoc.Close()
            cnnBDLoc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' After the picker closes, a non-empty modNumLoc replaces the branch text, which raises
    ''' TextChanged and refilters the grid.
    ''' </summary>
    Private Sub ConsultarLocalizacionesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConsultarLocalizacionesToolStripMenuItem.Click
        Cursor.Current = Cursors.WaitCursor
        Dim frmLoc As New frmIar_ConsultarLoc
        frmLoc.ShowDialog()
        If modNumLoc <> "" Then
            txtSuc.Text = modNumLoc
            mNumLocF = modNumLoc
            mNomLocF = modNomLoc
        End If
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reads the assigned location from ordinals 119 and 120 of the OpePrm row into mstrLoc,
    ''' modNumLoc and modNomLoc, with "000" and empty text as fallbacks.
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
            MessageBox.Show(ex.Message.ToString(), "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the stored rows and recomputes their derived columns without importing sales, then
    ''' restores the branch and reapplies the filter.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        strCdx = "SELECT * FROM vwAnvAnuTip ORDER BY aMes"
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
    ''' These steps must run in this order: Calcular_Ventas refreshes OpeVta, Exhibe_Cdx reloads the
    ''' rows and fills the percentage columns, Ejecuta_Proceso filters, and Calcular_CostoDeVenta
    ''' recosts only the filtered rows before the totals are redrawn.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        Calcular_Ventas()
        strCdx = "SELECT * FROM vwAnvAnuTip ORDER BY aMes"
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
    ''' Hands the figures to frmIar_ImpReportes through module fields. Where a field is assigned
    ''' twice, the report gets the later value taken from the label text, and modFecVta ends as
    ''' ANUAL.
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        Cursor.Current = Cursors.WaitCursor
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString()
        modFecVta = "ANUAL"
        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If cmbTip.Text <> "" Then
            ' The filter text shows the combo index beside the item's name.
            modFiltros = modFiltros & "   - Clasificación: " & cmbTip.SelectedIndex.ToString() & " " & cmbTip.Text.Trim()
        End If
        If Mid(modVecFac, 89, 1) = "1" Then
            modFiltros = modFiltros & "   -   " & mNumLocF & " " & mNomLocF
        End If
        modPorc = decTotPor
        modAju = lblAju.Text
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc
        modVtaNeta = lblNeta.Text
        modVnc = lblVnc.Text
        modNetVnc = CDec(lblNetVnc.Text)
        modDecIva = lblIva.Text
        modAju = lblAju.Text
        modVtaBruta = CDec(lblBruta.Text)
        modTotCob = CDec(lblCob.Text)
        ' The checkbox chooses report 37 or 38. mStaPv passes on the same position-167 switch that
        ' turns cost percentages into 100 minus cost.
        If chkRep.Checked = False Then
            modRep = 37
        Else
            modRep = 38
        End If
        modDataView = davCdx
        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If
        Dim frmImp As New frmIar_ImpReportes
        frmImp.ShowDialog()
        ' The print is logged with type "R" and the filter text.
        strTipo = "R"
        strActividad = "Reporte: Fugas anual total.  -  " & modFiltros
        Registra_seguridad()
        Cursor.Current = Cursors.Default

    End Sub


End Class
End Namespace
