' Builds an annual, month-by-month "fuga" analysis in a grid. Rows come from a database view and
' are enriched in memory with derived amounts and percentages, then summed into labels. Loading a
' view through Exhibe_Cdx is followed by Calcular_Porcentajes and Exhibe_totales; for each month
' the percentage pass queries inventory, purchases and justified movement costs. The Calcular
' button first rebuilds OpeVta from the fixed-column file Order1.que, reloads the grid and recosts
' visible rows from recipe ingredients. Most state lives in form-level fields shared between
' methods, so callers set values such as strTip, intMes or strClaveRec before calling the helper
' that reads them.
Imports System.Data.SqlClient

Namespace JalnoLor
Public Class frmIar_CalcFugAnuTot

    Private claExhibeLogo As New claseExhibeLogo
    ''' <summary>
    ''' Shared by several methods: some open and close it themselves, while Actualiza_datos2 writes
    ''' through it without opening it, so it must already be open when that runs, as Calcular_Ventas
    ''' arranges.
    ''' </summary>
    Private cnnBDOpe As New SqlConnection
    Private cnnBDLoc As New SqlConnection
    Private cnnBDOpePos As New SqlConnection
    Private cnnBDOpeCom As New SqlConnection
    Private cnnBDOpeJus As New SqlConnection
    Private cnnBDOpeMov As New SqlConnection
    Private cnnBDOpeIfi As New SqlConnection
    Private cnnBDOpeIni As New SqlConnection
    Private cnnBDOpeLoc As New SqlConnection
    Private cnnBDOpePlu As New SqlConnection
    Private cnnBDOpeVnc As New SqlConnection
    Private cnnBDOpeFec As New SqlConnection
    Private cnnBDOpeRec As New SqlConnection
    Private cnnBDOpeBas As New SqlConnection
    Private cnnBDOpePlus As New SqlConnection
    Private cnnBDOpeAlm As New SqlConnection
    Private cnnBDOpeIar As New SqlConnection
    Private cnnBDOpeCdx As New SqlConnection
    Private cnnBDOpeAnv As New SqlConnection
    Private cnnBDOpeCdc As New SqlConnection
    Private cnnBDOpeCdxPru As New SqlConnection
    ''' <summary>
    ''' Each query has its own adapter, command, reader, dataset, view, table and SQL-text fields;
    ''' the loaders rebuild them on every call, so between methods they only carry the latest
    ''' result.
    ''' </summary>
    Private dapPos As New SqlDataAdapter
    Private cmdPos As New SqlCommand
    Private darPos As SqlDataReader
    Private dasPos As New DataSet
    Private strPos As String
    Private davPos As New DataView
    Private datPos As New DataTable
    Private dapFec As New SqlDataAdapter
    Private dasFec As New DataSet
    Private cmdFec As New SqlCommand
    Private strFec As String
    Private davFec As New DataView
    Private datFec As New DataTable
    Private dapTip As New SqlDataAdapter
    Private dasTip As New DataSet
    Private cmdTip As New SqlCommand
    Private strTip As String
    Private davTip As New DataView
    Private datTip As New DataTable
    Private dapLoc As New SqlDataAdapter
    Private cmdLoc As New SqlCommand
    Private darLoc As SqlDataReader
    Private dasLoc As New DataSet
    Private strLoc As String
    Private davLoc As New DataView
    Private datLoc As New DataTable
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
    Private dapVnc As New SqlDataAdapter
    Private dasVnc As New DataSet
    Private cmdVnc As New SqlCommand
    Private strVnc As String
    Private davVnc As New DataView
    Private datVnc As New DataTable
    Private darVnc As SqlDataReader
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
    ''' <summary>
    ''' Holds the grid rows; Calcular_Porcentajes and Calcular_CostoDeVenta write computed columns
    ''' straight into its rows, and the grid shows them through davCdx.
    ''' </summary>
    Private dasCdx As New DataSet
    Private strCdx As String
    ''' <summary>
    ''' The grid's data source; its RowFilter carries the branch filter, and Calcular_decTotImp,
    ''' Calcular_CostoDeVenta and the report all read rows through it, so totals follow the filter.
    ''' </summary>
    Private davCdx As New DataView
    Private datCdx As New DataTable
    Private dapIni As New SqlDataAdapter
    Private dasIni As New DataSet
    Private cmdIni As New SqlCommand
    Private strIni As String
    Private davIni As New DataView
    Private datIni As New DataTable
    Private darIni As SqlDataReader
    Private dapIfi As New SqlDataAdapter
    Private cmdIfi As New SqlCommand
    Private darIfi As SqlDataReader
    Private dasIfi As New DataSet
    Private strIfi As String
    Private davIfi As New DataView
    Private datIfi As New DataTable
    Private dapAnv As New SqlDataAdapter
    Private cmdAnv As New SqlCommand
    Private darAnv As SqlDataReader
    Private dasAnv As New DataSet
    Private strAnv As String
    Private davAnv As New DataView
    Private datAnv As New DataTable
    Private dapJus As New SqlDataAdapter
    Private cmdJus As New SqlCommand
    Private darJus As SqlDataReader
    Private dasJus As New DataSet
    Private strJus As String
    Private davJus As New DataView
    Private datJus As New DataTable
    Private dapMov As New SqlDataAdapter
    Private cmdMov As New SqlCommand
    Private darMov As SqlDataReader
    Private dasMov As New DataSet
    Private strMov As String
    Private davMov As New DataView
    Private datMov As New DataTable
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
    Private dapCom As New SqlDataAdapter
    Private dasCom As New DataSet
    Private darCom As SqlDataReader
    Private cmdCom As New SqlCommand
    Private davCom As New DataView
    Private strCom As String
    Private strDatos As String
    Private cmdDatos As New SqlCommand
    Private frmConPos As New frmIar_ConsultarTerminalesPos
    Private frmConPlu As New frmIar_ConsultaPlus
    Private frmConLoc As New frmIar_ConsultarLocs
    Private frmConAlm As New frmIar_ConsultaAlmacen
    Private frmCalculando As New frmIar_Calculando
    Private claCtoBas As New claseCostoBasico
    Private frmMsgRec As New frmIar_MsgRecVer
    Private frmMsgTabRef As New frmIar_MsgTabRef
    Private dr1 As DataRow
    Private dr2 As DataRow
    ''' <summary>
    ''' dr5 holds the first row of vwCtoIfiMes, with one inventory column per month; it is Nothing
    ''' when that view gives no row, which makes Calcular_CtoVta use zero inventories.
    ''' </summary>
    Private dr3 As DataRow
    Private dr4 As DataRow
    Private dr5 As DataRow
    Private bolExisteSel As Boolean
    Private intMensaje As Integer
    Private Respuesta As Object
    Private bolError As Boolean
    ''' <summary>
    ''' Eleven slots, 0 to 10; Msg_Error fills 0 to 7.
    ''' </summary>
    Private MsgErr(10) As String
    ''' <summary>
    ''' Form-level loop counters: intI is driven by Calcular_decTotImp, Calcular_CostoDeVenta and
    ''' Calcular_Ventas, intJ by Calcular_Porcentajes and Calcular_CostoUnitarioReceta, intK by
    ''' Calcular_CtoJus, so a nested call must not reuse its caller's counter.
    ''' </summary>
    Private intI, intJ, intCve As Integer
    ''' <summary>
    ''' Drive of the current directory plus \TrfIar, e.g. a current directory of C:\Apps gives
    ''' C:\TrfIar; it is computed once when the form is created.
    ''' </summary>
    Private strPathOrder As String = Mid(CurDir(), 1, 2) & "\TrfIar"
    ''' <summary>
    ''' Fixed-column text file read by Calcular_registrosOrder1 and Calcular_Ventas.
    ''' </summary>
    Private strOrder1 As String = "Order1.que"
    Private strClavePos As String
    Private strTemporal, strVecPos As String
    Private strClave As String
    Private strCvePlu As String
    Private strPosX, strPluX, strAlmX, strCveX As String
    Private bolExistePos As Boolean
    Private bolExistePlu As Boolean
    Private bolExisteAlm As Boolean
    Private bolExisteIar As Boolean
    Private bolExisteLoc As Boolean
    Private strLocal As String
    Private strFilT, strFilC, strFilS As String
    Private strFilTip As String
    Private bolExistePosb As Boolean
    Private strPluToCsv As String = "PLUtoCSV.csv"
    Private proLoc As New System.Diagnostics.Process
    Private strLinea As String
    Private strNumPlu, strNomPlu, strNcoPlu As String
    Private decPr1Plu, decPr2Plu, decPr3Plu As Decimal
    Private intK, intLinea, intReg, intMax As Integer
    Private strPF As String
    Private strPathWget As String
    Private str1, str2 As String
    Private strPathCalc As String
    Private strDirSie As String = "\Sistemas SIERRA"
    Private strPathPos As String = "\Pos"
    Private strFue, strDes As String
    Private strClaveRec As String
    Private strClaveBas As String
    Private strFiltro, strFilPos, strFilPlu, strFilAlm, strFilLoc, strFilFecha As String
    Private strFiltroX As String
    Private decPmi, decPreVta, decPorCto1, decPorCto2 As Decimal
    Private decCtoMap, decCtoMao, decCtoEqu, decCtoDir As Decimal
    Private decmanInt, decUsoHer, decCtoInd As Decimal
    Private decCtoUni, decCtoRec, decPde As Decimal
    Private decCto, decCtoBas, decFr As Decimal
    Private intRec As Integer
    Private bolExisteRec As Boolean
    ''' <summary>
    ''' Key of the OpePrm row that supplies the sales date and the assigned location.
    ''' </summary>
    Private strClavePrm As String = "0001"
    Private strTPos, strCve, strNumAlm As String
    Private strFecVta, strFechag As String, strPrm As String
    Private datFecVta As Date
    Private intLoc, intHor, intMes As Integer
    Private decSubPlu, decTotPlu As Decimal
    Private decSubVta, decTotVta As Decimal
    Private decSubImp, decTotImp, decTotPlus As Decimal
    Private decPlus, decDif, decPor, decCan, decVta As Decimal
    Private decTotCto, decTotDif, decTotPor As Decimal
    Private decPluDif, decTotPluDif As Decimal
    Private decAju, decTotAju, decTotIva As Decimal
    Private decVtaBruta, decAjuSiva, decTotCob, decTotVnc As Decimal
    Private decTotBruta, decNet, decPer, decTotPer As Decimal
    Private decMnu, decPlu, decPmn, decIva, decVnc, decIvaVnc, decPpe As Decimal
    Private decCom, decIfiIni, decIfiFin, decCtoVta, decPorRea As Decimal
    Private decPorJus, decPorPer, decPorMer, decPorFug, decFug As Decimal
    Private decCtoPer, decCtoMer, decCtoJus As Decimal
    Private strFechaIni, strFechaFin, strNum As String
    Private datFecha1, datFecha2 As DateTime
    Private strFec1, strFec2 As String
    Private bolExisteSuc As Boolean
    Private strFilSuc As String
    Private claRegSeg As New claseRegistraSeguridad

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs once on open: checks whether the sale is installed, reads the sales date and assigned
    ''' location from OpePrm, loads vwAnvAnuTot, then sizes, centres and decorates the form.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        modClavePos = ""
        strPos = ""
        ' MsgErr must be filled before any validation reads it.
        Msg_Error()
        ' With mMet 0, unless character 137 of modVecCom is "1", the POS-B file must exist in
        ' strPathOrder (Dir returns an empty string when it does not); mMet 1 skips the check.
        ' Only bolExistePosb is set; loading continues either way.
        Select Case mMet
            Case 0  'EXISTE LA VENTA
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If Dir(strPathOrder & "\POS-B", FileAttribute.Normal) = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." & Chr(13) & _
                                        Chr(13) & "Instale la Venta.", "Venta, no instalada", MessageBoxButtons.OK, _
                                        MessageBoxIcon.Exclamation)
                        bolExistePosb = False
                    Else
                        bolExistePosb = True
                    End If
                Else
                    bolExistePosb = True
                End If
            Case 1 'NO EXISTE LA VENTA
                bolExistePosb = True
        End Select
        ' In consult mode (modStaRep 1) the Calcular button is hidden, so the stored sales cannot
        ' be rebuilt from this form.
        If modStaRep = 1 Then
            'consulta
            CalcularToolStripButton.Visible = False
        End If

        ' Changing the box fires txtSuc_TextChanged, which reapplies the grid filter and totals.
        txtSuc.Text = ""
        mNumLocF = "" : mNomLocF = ""
        ErrorProv.SetError(txtSuc, "")

        ' Sets datFecVta, which is shown in lblFecVta and kept as yyyyMMdd text in strFechag.
        Leer_FechaVta2()

        grdCdx.CaptionText = "ANALISIS  DE  LA  FUGA  ANUAL"
        lblFecVta.Text = datFecVta.ToShortDateString
        strFechag = Format(datFecVta.Date, "yyyyMMdd")

        ' Must run before the branch box is filled below, because that copies modNumLoc, which
        ' this call sets.
        Leer_LocAsignada()

        ' Opening reads vwAnvAnuTot, while the Nuevo and Calcular buttons reload from vwAnvTot.
        strCdx = "SELECT * FROM vwAnvAnuTot ORDER BY aMes"

        ' Loads the rows, computes the per-month derived columns and shows the totals.
        Exhibe_Cdx()

        ' When character 89 of modVecFac is "1", the branch box is shown and preset with the
        ' assigned location; setting the text fires TextChanged, which filters the grid to that
        ' prefix and recomputes the totals.
        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If

        'Redimensiona forma
        Dim FormResizer As New claseResizeForm
        ' mWidht and mHeight give the target size; the grid is registered in mGrd before
        ' ResizeGrid runs.
        FormResizer.ResizeForm(Me, mWidht, mHeight)

        'Redimensiona grid
        mGrd = grdCdx
        FormResizer.ResizeGrid()

        Me.CenterToScreen()


        'Instancia para claseLogoSierra
        Dim dtaDatosLogo As New claseLogoSierra
        dtaDatosLogo.clase_ExhibeLogo()
        ' Failures assigning the logo or the icon are swallowed so the form still opens.
        Try
            PicLogo.Image = dtaDatosLogo.clase_picLogo1c
        Catch ex As Exception
        End Try
        Try
            Me.Icon = dtaDatosLogo.clase_icon
        Catch ex As Exception
        End Try

    End Sub


    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub

    ''' <summary>
    ''' Reapplies the branch filter, rebinds the grid to the filtered view and refreshes the totals;
    ''' called on every change to the branch box.
    ''' </summary>
    Private Sub Procesa_grid()
        Ejecuta_Proceso()
        grdCdx.DataSource = davCdx
        Exhibe_totales()
    End Sub
    Private Sub Ejecuta_Proceso()

        ' Prefix match on aNumSuc: text 01 gives (aNumSuc LIKE '01*'), so every code starting with
        ' 01 stays visible. Empty text leaves strFiltro empty and shows all rows. PreparaStr
        ' doubles apostrophes, which DataView expressions also read as one quote.
        strFilSuc = "(aNumSuc LIKE " & PreparaStr(txtSuc.Text & "*") & ")"
        strFiltro = ""

        If txtSuc.Text <> "" Then
            strFiltro = strFilSuc
        End If

        davCdx.RowFilter = strFiltro

    End Sub


    ''' <summary>
    ''' Sums the visible rows of davCdx into form-level totals that Exhibe_totales formats;
    ''' decTotImp sums aNet rather than aImp, decTotPlus sums aCan and decTotPluDif sums aPlu.
    ''' </summary>
    Private Sub Calcular_decTotImp()

        ' Visible row count; the text from ToString is converted back to Integer on assignment.
        intReg = davCdx.Count.ToString
        ' Totals restart at zero on every call, so repeated refreshes do not double count; with no
        ' visible rows they all stay 0.
        decSubImp = 0 : decTotImp = 0 : decTotCto = 0 : decTotPlus = 0 : decTotPluDif = 0 : decTotAju = 0 : decTotIva = 0 : decTotPer = 0
        If davCdx.Count > 0 Then
            'toma los datos del Grid (CDX)
            For intI = 1 To intReg
                ' Moves the grid's current row through each visible row and leaves the last one
                ' selected; view and grid indexes agree because the grid is bound to davCdx.
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = davCdx.Item(grdCdx.CurrentRowIndex).Item("aNet")
                decAju = davCdx.Item(grdCdx.CurrentRowIndex).Item("aAju")
                decIva = davCdx.Item(grdCdx.CurrentRowIndex).Item("aIva")
                decCto = davCdx.Item(grdCdx.CurrentRowIndex).Item("aCto")
                decPlus = davCdx.Item(grdCdx.CurrentRowIndex).Item("aCan")
                decPluDif = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPlu")
                decPer = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPer")
                decTotImp = decTotImp + decSubImp
                decTotAju = decTotAju + decAju
                decTotIva = decTotIva + decIva
                decTotCto = decTotCto + decCto
                decTotPlus = decTotPlus + decPlus
                decTotPluDif = decTotPluDif + decPluDif
                decTotPer = decTotPer + decPer
            Next
        End If
        ' decTotPor is total cost over total net, e.g. 3000 over 10000 gives 30; zero net gives 0.
        ' Unlike the per-row percentages it is not reset to 0 outside 0 to 99.
        decTotDif = decTotImp - decTotCto
        If decTotImp = 0 Then
            decTotPor = 0
        Else
            decTotPor = (decTotCto / decTotImp) * 100
            If Mid(modVecCom, 167, 1) = "1" Then 'Si calcular porcentaje para total con frutas y verduras
                decTotPor = 100 - decTotPor
            End If
        End If
    End Sub
    ''' <summary>
    ''' Highlights the whole clicked row; CurrentRowIndex is -1 when the grid has no current row.
    ''' </summary>
    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click

        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If

    End Sub
    ''' <summary>
    ''' A double-click passes the row's aPos and aPlu to the module fields through Asigna_campos and
    ''' closes the form.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick

        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If

    End Sub
    Private Sub Asigna_campos()

        ' Trimmed text of the current row, read through the view so the filter is respected.
        modClavePos = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPos").ToString.Trim
        modClavePlu = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPlu").ToString.Trim

    End Sub

    ''' <summary>
    ''' Runs the query the caller placed in strCdx, binds it to the grid and enables printing only
    ''' when rows came back. It then recomputes derived columns and totals unconditionally,
    ''' including after a failed query.
    ''' </summary>
    Private Sub Exhibe_Cdx()
        Try
            dasCdx.Clear()
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()
            dapCdx.SelectCommand = New SqlCommand(strCdx, cnnBDOpeCdx)
            ' A fresh DataSet per call replaces the previous rows; davCdx becomes its table's
            ' DefaultView, so it starts without a row filter.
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
            ' The connection is closed and disposed after each fill; the filled table stays in
            ' memory for the calculations that follow.
            dapCdx.Dispose() : dasCdx.Dispose() : cnnBDOpeCdx.Close() : cnnBDOpeCdx.Dispose()
        End Try
        If davCdx.Count > 0 Then
            ImprimirToolStripButton1.Enabled = True
        Else
            ImprimirToolStripButton1.Enabled = False
        End If
        Calcular_Porcentajes()
        Exhibe_totales()

    End Sub
    ''' <summary>
    ''' For each month row, derives cost and aggregate columns, cost of sales from inventory and
    ''' purchases, the two justified costs chosen by strTip 0 and 1, and the resulting fuga, writing
    ''' them back into the row. Each row issues several queries, so runtime grows with months and
    ''' justification codes.
    ''' </summary>
    Private Sub Calcular_Porcentajes()
        dasIfi = New DataSet
        Cargar_InvFisMes()
        Try
            ' Only the first inventory row is used; if the view is empty, Rows(0) fails, the error
            ' is shown and dr5 stays Nothing.
            dr5 = dasIfi.Tables("tabIfi").Rows(0)
        Catch ex As Exception
            dr5 = Nothing
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Bound by the view count but reads table rows by position; right after Exhibe_Cdx the
        ' view has no filter, so both orders agree.
        For intJ = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intJ)
                Try
                    'Calcular costo y porcentaje
                    intMes = CInt(dr1.Item("aMes"))
                    decVta = CType(dr1.Item("aImp"), Decimal)
                    decCto = CType(dr1.Item("aCto"), Decimal)
                    decMnu = CType(dr1.Item("aMnu"), Decimal)
                    decPlu = CType(dr1.Item("aPlu"), Decimal)
                    decAju = CType(dr1.Item("aAju"), Decimal)
                    decIva = CType(dr1.Item("aIva"), Decimal)
                    decNet = CType(dr1.Item("aNet"), Decimal)
                    ' aDif is net minus cost, e.g. net 1000 and cost 300 give 700.
                    dr1.Item("aDif") = dr1.Item("aNet") - dr1.Item("aCto")
                    decPer = CType(dr1.Item("aPer"), Decimal)
                    decAjuSiva = decAju / (1 + (modIva / 100))
                    ' Zero or negative net gives 0 to avoid dividing by it.
                    If decNet <= 0 Then
                        decPor = 0
                    Else
                        ' Cost over net, e.g. 300 over 1000 gives 30, or 70 when the flag below is
                        ' on.
                        decPor = decCto / decNet * 100
                        If Mid(modVecCom, 167, 1) = "1" Then 'Si calcular porcentaje para total con frutas y verduras
                            decPor = 100 - decPor
                        End If
                        ' A result below 0 or above 99 is stored as 0; the same bound is used for
                        ' every per-row percentage.
                        If decPor < 0 Or decPor > 99 Then
                            decPor = 0
                        End If
                    End If
                    ' aPmn is aPlu as a percentage of aMnu, 0 when aMnu is 0, e.g. 25 over 200
                    ' gives 12.5.
                    If decMnu = 0 Then
                        decPmn = 0
                    Else
                        decPmn = decPlu / decMnu * 100
                    End If
                    'Calcular Plus porcentaje
                    If decNet <= 0 Then
                        decPpe = 0
                    Else
                        ' aPpe is aPer over net, e.g. 50 over 1000 gives 5.
                        decPpe = decPer / decNet * 100
                        If decPpe < 0 Or decPpe > 99 Then
                            decPpe = 0
                        End If
                    End If
                    dr1.Item("aPor") = decPor
                    dr1.Item("aPmn") = decPmn
                    ' Chained sums, each using the one before: net 1000, aVnc 100, aIva 160, aIvn
                    ' 16 and aAju 20 give aNe2 1100, aIvt 176, aCot 1276 and aBru 1296.
                    dr1.Item("aNe2") = dr1("aNet") + dr1("aVnc")
                    dr1.Item("aIvt") = dr1("aIva") + dr1("aIvn")
                    dr1.Item("aCot") = dr1("aNe2") + dr1("aIvt")
                    dr1.Item("aBru") = dr1("aCot") + dr1("aAju")
                    dr1.Item("aPpe") = decPpe

                    ' Needs intMes and dr5 and leaves its result in decCtoVta.
                    Calcular_CtoVta()

                    dr1.Item("aCov") = decCtoVta
                    If decNet = 0 Then
                        decPorRea = 0
                    Else
                        ' aPre is cost of sales over net, e.g. 450 over 1000 gives 45; zero net
                        ' gives 0.
                        decPorRea = decCtoVta / decNet * 100
                        If decPorRea < 0 Or decPorRea > 99 Then
                            decPorRea = 0
                        End If
                    End If
                    dr1.Item("aPre") = decPorRea

                    'Calcular Costo Personal
                    strTip = "0"
                    Calcular_CtoJus()
                    decCtoPer = decCtoJus
                    dr1.Item("aCop") = decCtoPer
                    If decNet = 0 Then
                        decPorPer = 0
                    Else
                        ' Justified cost over net, e.g. 30 over 1000 gives 3.
                        decPorPer = decCtoPer / decNet * 100
                        If decPorPer < 0 Or decPorPer > 99 Then
                            decPorPer = 0
                        End If
                    End If

                    dr1.Item("aPop") = decPorPer
                    'Calcular costo Merma
                    strTip = "1"
                    ' The second justified cost uses strTip "1" and the same month.
                    Calcular_CtoJus()
                    decCtoMer = decCtoJus
                    dr1.Item("aCme") = decCtoMer

                    If decNet = 0 Then
                        decPorMer = 0
                    Else
                        decPorMer = decCtoMer / decNet * 100
                        If decPorMer < 0 Or decPorMer > 99 Then
                            decPorMer = 0
                        End If
                    End If
                    dr1.Item("aPme") = decPorMer
                    ' aPju is the sum of the two justified percentages, e.g. 3 plus 2 gives 5,
                    ' stored as 0 outside 0 to 99.
                    decPorJus = decPorPer + decPorMer
                    If decPorJus < 0 Or decPorJus > 99 Then
                        decPorJus = 0
                    End If
                    dr1.Item("aPju") = decPorJus
                    ' The fuga percentage is what remains of aPre after the cost percentage and
                    ' the justified share: 45 − 30 − 5 gives 10; a negative remainder is stored as
                    ' 0.
                    decPorFug = decPorRea - decPor - decPorJus
                    If decPorFug < 0 Or decPorFug > 99 Then
                        decPorFug = 0
                    End If
                    ' aFug then turns it back into an amount: net 1000 at 10 percent gives 100.
                    dr1.Item("aPfu") = decPorFug

                    'Calcular la fuga
                    dr1.Item("aFug") = (decNet * decPorFug) / 100
                Catch ex As Exception
                    ' A failure in one month is shown and the loop continues with the next month.
                    MessageBox.Show(ex.Message.ToString)
                End Try
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Sums, over each vwJus row of type strTip, the aExt total of that code's vwMov movements for
    ''' month intMes; the result is decCtoJus. decCtoMer serves as the per-code scratch value. A
    ''' code with no movements gives a DBNull sum, which the conversion rejects, so it adds 0.
    ''' </summary>
    Private Sub Calcular_CtoJus()
        Cargar_CtoJus()
        decCtoJus = 0 : decCtoMer = 0
        For intK = 0 To davJus.Count - 1
            Try
                dr2 = dasJus.Tables("tabJus").Rows(intK)
                strNum = CStr(dr2.Item("aCve"))
                ' Overwrites strTip after Cargar_CtoJus has used it, so movements are read with
                ' aTip 'S'.
                strTip = "S"
                Cargar_Movs()
                Try
                    decCtoMer = CType(datMov.Compute("SUM(aExt)", ""), Decimal)
                Catch ex As Exception
                    decCtoMer = 0
                End Try
            Catch ex As Exception
            End Try
            decCtoJus = decCtoJus + decCtoMer
        Next
    End Sub
    Private Sub Cargar_CtoJus()
        Try
            dasJus.Clear()
            cnnBDOpeJus.ConnectionString = modstrcnnBDOpe
            cnnBDOpeJus.Open()
            ' The caller must set strTip first; a blank value becomes the bare word NULL in the
            ' query.
            strJus = "SELECT * FROM vwJus WHERE aTip = " & PreparaStr(strTip)
            dapJus.SelectCommand = New SqlCommand(strJus, cnnBDOpeJus)
            dasJus = New DataSet
            dapJus.Fill(dasJus, "tabJus")
            datJus = dasJus.Tables("tabJus")

            If dasJus IsNot Nothing Then
                davJus = New DataView
                davJus = dasJus.Tables("tabJus").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapJus.Dispose() : dasJus.Dispose() : cnnBDOpeJus.Close() : cnnBDOpeJus.Dispose()
        End Try
    End Sub

    Private Sub Cargar_Movs()
        Try
            dasMov.Clear()
            cnnBDOpeMov.ConnectionString = modstrcnnBDOpe
            cnnBDOpeMov.Open()
            ' Filters by strTip, strNum and intMes; the month is sent as quoted text, e.g. 3
            ' becomes '3'.
            strMov = "SELECT * FROM vwMov WHERE aTip = " & PreparaStr(strTip) & _
               " AND aNum = " & PreparaStr(strNum) & " AND aMes = " & PreparaStr(intMes.ToString)
            dapMov.SelectCommand = New SqlCommand(strMov, cnnBDOpeMov)
            dasMov = New DataSet
            dapMov.Fill(dasMov, "tabMov")
            datMov = dasMov.Tables("tabMov")

            If dasMov IsNot Nothing Then
                davMov = New DataView
                davMov = dasMov.Tables("tabMov").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapMov.Dispose() : dasMov.Dispose() : cnnBDOpeMov.Close() : cnnBDOpeMov.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Adds not-considered sales from vwVnc to the grid totals and writes every label. vwVnc is
    ''' summed over the whole view, not by the branch filter.
    ''' </summary>
    Private Sub Exhibe_totales()

        Calcular_decTotImp()
        'totales
        Leer_Vnc()
        Try
            decVnc = CType(datVnc.Compute("SUM(aImp)", ""), Decimal)
        Catch ex As Exception
            decVnc = 0
        End Try

        ' With modIvi "1" the vwVnc amount already includes tax and it is split out: 116 at modIva
        ' 16 gives 16 tax and 100 net; otherwise tax is added on top, so 100 gives 16.
        If modIvi = "1" Then 'Iva incluido en ventas no consideradas
            decIvaVnc = decVnc - decVnc / (1 + (modIva / 100))
            decVnc = decVnc - decIvaVnc
        Else
            decIvaVnc = decVnc * (modIva / 100)
        End If
        decTotIva = decTotIva + decIvaVnc ' Considerar mas el iva de las ventas no consideradas
        ' Gross sale is net, adjustments, all tax and not-considered sales, e.g. 10000 + 20 + 1616
        ' + 100 gives 11736.
        decVtaBruta = decTotImp + decTotAju + decTotIva + decVnc
        ' decTotCob and decTotBruta both include vwVnc; lblBruta is filled from decVtaBruta, not
        ' from decTotBruta.
        decTotCob = decTotVnc + decTotImp + decTotIva + decVnc ' Muestra total con ventas no consideradas
        decTotBruta = decTotCob + decTotAju ' Muestra total con ventas no consideradas

        ' The print handler reads several of these labels back with CDec, so these formats decide
        ' what the report receives.
        lblNeta.Text = Format(decTotImp, "#,##0.00")
        lblVnc.Text = Format(decVnc, "#,##0.00")
        lblNetVnc.Text = Format(decTotImp + decVnc, "#,##0.00")
        lblIva.Text = Format(decTotIva, "#,##0.00")
        lblCob.Text = Format(decTotCob, "#,##0.00")
        lblAju.Text = Format(decTotAju, "#,##0.00")
        lblBruta.Text = Format(decVtaBruta, "#,##0.00")
        lblPlus.Text = Format(decTotPlus, "#,##0")
        lblTot.Text = davCdx.Count.ToString
        ' Cost is shown with four decimals, the other amounts with two.
        lblCto.Text = Format(decTotCto, "#,##0.0000")
        lblDif.Text = Format(decTotDif, "#,##0.00")
        lblPor.Text = Format(decTotPor, "##0.0")
        lblBruta.Text = Format(decVtaBruta, "#,##0.00")

    End Sub
    ''' <summary>
    ''' Runs whatever query the caller placed in strPlus.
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
            dapPlus.Dispose() : dasPlus.Dispose() : cnnBDOpePlus.Close() : cnnBDOpePlus.Dispose()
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
            dapPos.Dispose() : dasPos.Dispose() : cnnBDOpePos.Close() : cnnBDOpePos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Messages for field validation, shown through ErrorProv.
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
    ''' Rejects an empty description or one starting with a space, flagging txtDesc with MsgErr(0)
    ''' and a beep.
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
    ''' Turns a value into a SQL literal: blank or space-only text gives the bare word NULL;
    ''' anything else has each apostrophe doubled, is trimmed and wrapped in quotes, e.g. a'b
    ''' becomes 'a''b'. Decimal arguments reach it as text by implicit conversion.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String

        If strValor.Trim() = "" Then
            Return "NULL"
        Else
            'Cambia apostrofes por 2 apostr. (escape string single quote)
            strValor = Replace(strValor, "'", "''")
            Return "'" & strValor.Trim() & "'"
        End If

    End Function
    ''' <summary>
    ''' intMensaje 1 asks for a delete confirmation and keeps the answer in Respuesta; 2 only warns
    ''' that the record is related.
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
    ''' Deletes every row of OpeIar2 through Actualiza_datosOpe, which opens and closes cnnBDOpe
    ''' itself.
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
    ''' Runs strDatos on cnnBDOpe without opening or closing it, so the caller must hold it open;
    ''' errors are shown and not passed on, so the caller carries on.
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
    ''' Drops apostrophes instead of escaping them, e.g. a'b gives ab; blank text gives NULL.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String

        If strValor.Trim() = "" Then
            Return "NULL"
        Else
            Return Replace(strValor, "'", "").Trim()
        End If

    End Function
    ''' <summary>
    ''' Opens cnnBDOpe, runs strDatos and closes it again; failures are shown with Err details and
    ''' the caller continues.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number() & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose() : cnnBDOpe.Close() : cmdDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Recomputes aCto, aDif and aPor of each visible row from its recipe. Both connections are
    ''' opened once here because Leer_Rec and Calcular_CostoUnitarioReceta use them without opening.
    ''' These values replace those set by Calcular_Porcentajes, and aDif here is based on aImp.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()
        For intI = 0 To davCdx.Count - 1
            Try
                ' Row reaches the table row through the view, so only rows passing the current
                ' filter are recosted.
                dr1 = davCdx.Item(intI).Row
                'Calcular costo

                strClaveRec = "5" & dr1.Item("aPlu")
                decCan = dr1.Item("aCan")
                decVta = dr1.Item("aImp")
                Leer_Rec()

                ' The buckets are reset per row because Calcular_CostoUnitarioReceta only adds to
                ' them.
                decCtoMap = 0 : decCtoMao = 0 : decCtoEqu = 0 : decCtoDir = 0
                decmanInt = 0 : decUsoHer = 0 : decCtoInd = 0 : decCtoUni = 0

                Calcular_CostoUnitarioReceta()
                ' Unit cost times quantity, e.g. 17.6 × 5 gives 88; with aImp 100, aDif becomes 12
                ' and aPor 88.
                dr1.Item("aCto") = decCtoUni * decCan ' Costo de ventas

                dr1.Item("aDif") = decVta - (decCtoUni * decCan) ' Utilidad

                ' Zero sales give a 0 percentage instead of dividing by zero.
                If dr1.Item("aImp") = 0 Then
                    dr1.Item("aPor") = 0
                Else
                    dr1.Item("aPor") = dr1.Item("aCto") / dr1.Item("aImp") * 100 ' Porcentaje de costo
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
    ''' <summary>
    ''' Reads columns 10 to 13 of the OpeRec row by position into decPmi, decPreVta, decPorCto1 and
    ''' decPorCto2; a null or non-decimal column gives 0. When no row matches, those fields keep
    ''' their earlier values and bolExisteRec stays False.
    ''' </summary>
    Private Sub Leer_Rec()
        Try
            bolExisteRec = False
            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = " & PreparaStr(strClaveRec)
            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)
            darRec = cmdRec.ExecuteReader()
            If darRec.HasRows Then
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
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdRec.Dispose() : dapRec.Dispose() : darRec.Close()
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
            dapVnc.Dispose() : dasVnc.Dispose() : cnnBDOpeVnc.Close() : cnnBDOpeVnc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Adds each vwCdx ingredient row of recipe strClaveRec into the cost buckets and derives
    ''' decCtoUni; it uses cnnBDOpeCdxPru, which the caller keeps open.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()

        Try
            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveRec)
            dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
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
                        ' Revisar que Pactores apliquen al precio de receta
                        Try
                            ' A missing or non-numeric aPde counts as 0 percent.
                            decPde = CType(dr2.Item("aPde"), Decimal)
                        Catch ex As Exception
                            decPde = 0
                        End Try
                        ' Ingredients whose code starts with 4 are priced from claCtoBas divided
                        ' by the OpeBas factor; all others use their own aPan price.
                        If Mid(CStr(dr2.Item("aIns")), 1, 1) = "4" Then
                            'Extraer clave
                            strClaveBas = CStr(dr2.Item("aIns"))
                            'Calcular costo basico
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            'Obtener factor de redimiento
                            decFr = 1
                            Leer_decFr()
                            ' Quantity grown by aPde percent times unit cost: aVol 2, aPde 10,
                            ' basic cost 10 and factor 2 give 2 × 1.1 × 5 = 11.
                            decCto = (dr2.Item("aVol") * (1 + (decPde / 100))) * (decCtoBas / decFr)
                            ' In this branch the first character is 4, so the cost always goes to
                            ' decCtoMap.
                            Select Case Val(Mid(CStr(dr2.Item("aIns")), 1, 1))
                                Case 0, 1, 4 ' Mapeo
                                    decCtoMap = decCtoMap + decCto
                                Case 2 ' Mano de obra
                                    decCtoMao = decCtoMao + decCto
                                Case 3 '   Equipo
                                    decCtoEqu = decCtoEqu + decCto
                            End Select
                        Else
                            Try
                                ' aVol 2, aPde 10 and aPan 5 give 11; a failure here skips the
                                ' ingredient without a message.
                                decCto = (dr2.Item("aVol") * (1 + (decPde / 100))) * dr2.Item("aPan")
                                ' Buckets by first code character: 0, 1 or 4, and any non-digit,
                                ' which Val reads as 0, go to decCtoMap; 2 to decCtoMao; 3 to
                                ' decCtoEqu; 5 to 9 add nothing.
                                Select Case Val(Mid(CStr(dr2.Item("aIns")), 1, 1))
                                    Case 0, 1, 4 '''Mapeo
                                        decCtoMap = decCtoMap + decCto
                                    Case 2 '''Mano de obra
                                        decCtoMao = decCtoMao + decCto
                                    Case 3 '''Equipo
                                        decCtoEqu = decCtoEqu + decCto
                                End Select
                            Catch ex As Exception

                            End Try
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message.ToString)
                    End Try
                Next
                decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                ' Extras are percentages of the buckets: decCtoMap 10, decCtoMao 4, decCtoEqu 1,
                ' decPmi 5, modDecUsoHer 10 and modDecInd 20 give 0.2, 0.4 and 2, so decCtoUni is
                ' 17.6.
                decmanInt = decCtoMao * (decPmi / 100)
                decUsoHer = decCtoMao * (modDecUsoHer / 100)
                decCtoInd = decCtoMap * (modDecInd / 100)
                decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decmanInt + decUsoHer + decCtoInd
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            dapCdxPru.Dispose() : dasCdxPru.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Reads column 9 of the OpeBas row for strClaveBas into decFr; a null column gives 1 and no
    ''' row leaves the caller's 1. It opens and closes cnnBDOpe on every call, once per basic
    ''' ingredient.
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
                If darBas.Read() Then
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
            cmdBas.Dispose() : dapBas.Dispose() : darBas.Close() : cnnBDOpe.Close() : cnnBDOpe.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Looks up strClave in OpeIar on the already-open cnnBDOpeIar; column 3 gives strNumAlm, which
    ''' otherwise stays "001".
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
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdIar.Dispose() : dapIar.Dispose() : darIar.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds OpeVta from Order1.que: clears the table, counts lines and reads the file date,
    ''' then opens the connections Crear_PluVta's helpers need and feeds each qualifying line to it.
    ''' Nothing happens when the file is absent.
    ''' </summary>
    Private Sub Calcular_Ventas()

        If Not System.IO.File.Exists(strPathOrder & "\" & strOrder1) Then
            MessageBox.Show("No existe ninguna Venta instalada." & Chr(13) & _
                            Chr(13) & "Instale la Venta.", "Venta, no instalada", MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' Clearing first makes the accumulation in Crear_PluVta start from zero for every key.
        Borrar_Ventas() 'Borra estructura Ope basica del negocio
        Calcular_registrosOrder1()
        ' Changes the process's current directory, which later CurDir calls will see.
        ChDir(strPathOrder)

        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()
            ' File number 3 differs from the 1 used by Calcular_registrosOrder1, and FileClose(3)
            ' in Finally releases it even after an error.
            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input)
            intI = 0
            decTotVta = 0 : decTotPlu = 0
            Do While Not EOF(3) ' Inicia la lectura de datos
                strLinea = LineInput(3)
                intI = intI + 1
                ' Fixed columns, counted from 1: character 9 must be 1, character 30 not V and
                ' character 31 not 9; the PLU number is characters 31 to 35.
                If Mid(strLinea, 9, 1) = "1" Then ' Select PLU venta
                    If Mid(strLinea, 30, 1) <> "V" Then 'Ventas PLU
                        If Mid(strLinea, 31, 1) <> "9" Then
                            strNumPlu = Mid(strLinea, 31, 5)
                            Try
                                Try
                                    ' Mid past the end of a short line returns an empty string
                                    ' rather than failing; an empty local then compares below "1"
                                    ' and falls back to 1.
                                    strLocal = Mid(strLinea, 111, 1) 'local
                                Catch ex As Exception
                                    strLocal = "1"
                                End Try
                                If strLocal < "1" Or strLocal > "9" Then
                                    strLocal = "1"
                                End If
                                Try
                                    ' Characters 17 and 18 give the POS type; anything outside 01
                                    ' to 09 as text, including empty, becomes 05.
                                    strTPos = Mid(strLinea, 17, 2) ' Tipo  POS
                                Catch ex As Exception
                                    strTPos = "1"
                                End Try
                                If strTPos < "01" Or strTPos > "09" Then
                                    strTPos = "05"
                                End If
                                ' When character 66 is a point, the quantity is the 8 characters
                                ' from 61, e.g. "   12.50" gives 12.5; otherwise it is the single
                                ' digit at 29. Val gives 0 for text without a leading number.
                                If Mid(strLinea, 66, 1) = "." Then
                                    Try
                                        decSubPlu = CType(Val(Mid(strLinea, 61, 8)), Decimal) 'Cantidad
                                    Catch ex As Exception
                                        decSubPlu = 0
                                    End Try
                                Else
                                    Try
                                        decSubPlu = CType(Val(Mid(strLinea, 29, 1)), Decimal) 'Cantidad
                                    Catch ex As Exception
                                        decSubPlu = 0
                                    End Try
                                End If
                                'Revisar "30" o " 30"
                                decSubVta = CType(Val(Mid(strLinea, 70, 8)), Decimal) 'Importe
                                ' The amount is the 8 characters from 70. When character 80 is m
                                ' the line is kept only if character 45 is also m; any other line
                                ' is kept.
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
            cnnBDOpe.Close() : cnnBDOpe.Dispose()
            cnnBDOpePlu.Close() : cnnBDOpePlu.Dispose()
            cnnBDOpeIar.Close() : cnnBDOpeIar.Dispose()
        End Try
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' The key is POS type plus PLU number, e.g. 03 and 00123 give 0300123. Stored totals for the
    ''' key are loaded, the line's quantity and amount added, and the row updated or inserted, so
    ''' lines accumulate: stored 2 and 40 plus a line of 1 and 20 save 3 and 60.
    ''' </summary>
    Private Sub Crear_PluVta()

        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        Leer_TabRef()
        ' Reset so a key not yet in OpeVta starts from the line's values alone.
        decTotPlu = 0 : decTotVta = 0
        Leer_PluVta()
        decTotPlu = decTotPlu + decSubPlu
        decTotVta = decTotVta + decSubVta
        Grabar_PluVta()


    End Sub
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
    ''' Counts the file's lines into intReg and intMax and takes characters 41 to 46 of the first
    ''' line as the sale date; a missing or unreadable file leaves the count at 0.
    ''' </summary>
    Private Sub Calcular_registrosOrder1()
        intReg = 0
        strFecVta = ""
        Try
            FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input)
            Do While Not EOF(1) ' Inicia 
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
            ' The six characters are read as month (1-2), day (3-4) and year (5-6), e.g. 031524
            ' gives month 3, day 15, year 24; if DateSerial throws, today is used.
            datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), Val(Mid(strFecVta, 1, 2)), Val(Mid(strFecVta, 3, 2)))
        Catch ex As Exception
            datFecVta = Today
        End Try
    End Sub
    ''' <summary>
    ''' On a match, columns 5 and 6 by position give the stored quantity and amount; bolExistePlu
    ''' tells Grabar_PluVta whether to update or insert.
    ''' </summary>
    Private Sub Leer_PluVta()
        Try
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = " & PreparaStr(strCve)
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader()
            If darPlu.HasRows Then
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
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdPlu.Dispose() : dapPlu.Dispose() : darPlu.Close()
        End Try
    End Sub
    Private Sub Grabar_PluVta()
        Try
            If bolExistePlu Then
                ' Both statements run through Actualiza_datos2 on cnnBDOpe, which Calcular_Ventas
                ' holds open.
                strCdc = "UPDATE OpeVta SET OpeVta_Can = " & PreparaStr(decTotPlu) & _
                " ,OpeVta_Imp = " & PreparaStr(decTotVta) & " WHERE OpeVta_Cve = " & PreparaStr(strCve)
                dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2()
            Else
                ' Values are listed by position without column names, so their order must match
                ' OpeVta's columns: key, POS type, PLU, local, strNumAlm, quantity, amount and
                ' modNumLoc.
                strCdc = "INSERT INTO OpeVta VALUES (" & _
                         PreparaStr(strCve) & "," & PreparaStr(strTPos) & "," & PreparaStr(strNumPlu) & "," & _
                         PreparaStr(strLocal) & "," & PreparaStr(strNumAlm) & "," & PreparaStr(decTotPlu) & "," & _
                         PreparaStr(decTotVta) & "," & PreparaStr(modNumLoc) & ")"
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
    ''' datFecVta starts as today and is replaced by column 68 of the OpePrm row when that column
    ''' holds a date.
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
                If darOpe.Read() Then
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
            cmdOpe.Dispose() : dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Fills dasIfi from vwCtoIfiMes; Calcular_Porcentajes reads its first row for the monthly
    ''' inventory columns.
    ''' </summary>
    Private Sub Cargar_InvFisMes()
        Try
            cnnBDOpeIfi.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIfi.Open()
            strIfi = "SELECT * FROM vwCtoIfiMes "
            dapIfi.SelectCommand = New SqlCommand(strIfi, cnnBDOpeIfi)
            dasIfi = New DataSet
            dapIfi.Fill(dasIfi, "tabIfi")
            datIfi = dasIfi.Tables("tabIfi")

            If dasIfi IsNot Nothing Then
                davIfi = New DataView
                davIfi = dasIfi.Tables("tabIfi").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapIfi.Dispose() : dasIfi.Dispose() : cnnBDOpeIfi.Close() : cnnBDOpeIfi.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Purchases for month intMes: column 2 of the first vwComAnuMes row, 0 when there is no row or
    ''' the value is null.
    ''' </summary>
    Private Sub Leer_Compras()
        decCom = 0
        Try
            cnnBDOpeCom.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCom.Open()
            strCom = "SELECT * FROM vwComAnuMes WHERE aMes = " & PreparaStr(CStr(intMes))
            cmdCom = New SqlCommand(strCom, cnnBDOpeCom)
            dapCom.SelectCommand = New SqlCommand(strCom, cnnBDOpeCom)
            darCom = cmdCom.ExecuteReader()
            If darCom.HasRows Then
                If darCom.Read() Then
                    Try
                        decCom = darCom.GetDecimal(2)
                    Catch ex As Exception
                        decCom = 0
                    End Try
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdCom.Dispose() : dapCom.Dispose() : darCom.Close()
            cnnBDOpeCom.Close()
            cnnBDOpeCom.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Cost of sales for intMes is opening inventory plus purchases minus closing inventory; the
    ''' opening value is the previous month's column, Ini for January. For month 3: Feb 1000 +
    ''' purchases 500 − Mar 700 gives 800.
    ''' </summary>
    Private Sub Calcular_CtoVta()
        decIfiIni = 0 : decIfiFin = 0
        ' With dr5 Nothing the case value is 0, no branch matches, both inventories stay 0 and the
        ' result is purchases alone.
        Select Case If(dr5 Is Nothing, 0, intMes)
            Case 1 'Enero
                decIfiIni = CType(dr5("Ini"), Decimal)
                decIfiFin = CType(dr5("Ene"), Decimal)
            Case 2 'Febrero
                'Consultar Venta de Enero
                decIfiIni = CType(dr5("Ene"), Decimal)
                decIfiFin = CType(dr5("Feb"), Decimal)
            Case 3 'Marzo
                'Consultar Venta de Febrero
                decIfiIni = CType(dr5("Feb"), Decimal)
                decIfiFin = CType(dr5("Mar"), Decimal)
            Case 4 'Abril
                'Consultar Venta de Marzo
                decIfiIni = CType(dr5("Mar"), Decimal)
                decIfiFin = CType(dr5("Abr"), Decimal)
            Case 5 'Mayo
                'Consultar Venta de Abril
                decIfiIni = CType(dr5("Abr"), Decimal)
                decIfiFin = CType(dr5("May"), Decimal)
            Case 6 'Junio
                'Consultar Venta de Mayo
                decIfiIni = CType(dr5("May"), Decimal)
                decIfiFin = CType(dr5("Jun"), Decimal)
            Case 7 'Julio
                'Consultar Venta de Junio
                decIfiIni = CType(dr5("Jun"), Decimal)
                decIfiFin = CType(dr5("Jul"), Decimal)
            Case 8 'Agosto
                'Consultar Venta de Julio
                decIfiIni = CType(dr5("Jul"), Decimal)
                decIfiFin = CType(dr5("Ago"), Decimal)
            Case 9 'Septiembre
                'Consultar Venta de Agosto
                decIfiIni = CType(dr5("Ago"), Decimal)
                decIfiFin = CType(dr5("Sep"), Decimal)
            Case 10 'Octubre
                'Consultar Venta de Septiembre
                decIfiIni = CType(dr5("Sep"), Decimal)
                decIfiFin = CType(dr5("Oct"), Decimal)
            Case 11 'Noviembre
                'Consultar Venta de Octubre
                decIfiIni = CType(dr5("Oct"), Decimal)
                decIfiFin = CType(dr5("Nov"), Decimal)
            Case 12 'Diciembre
                'Consultar Venta de Noviembre
                decIfiIni = CType(dr5("Nov"), Decimal)
                decIfiFin = CType(dr5("Dic"), Decimal)
        End Select
        ' Runs after the inventory lookup and uses the same intMes.
        Leer_Compras()
        decCtoVta = decIfiIni + decCom - decIfiFin

    End Sub

    ''' <summary>
    ''' On every change the grid is refiltered by prefix; once the text reaches MaxLength the branch
    ''' is also looked up in OpeSuc and the box is flagged when it is unknown.
    ''' </summary>
    Private Sub txtSuc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSuc.TextChanged
        If Len(txtSuc.Text) = txtSuc.MaxLength Then
            mNumLocF = txtSuc.Text
            Leer_Suc()
            If Not bolExisteSuc Then
                Beep()
                ErrorProv.SetError(txtSuc, "No existe sucursal")
            Else
                ErrorProv.SetError(txtSuc, "")
            End If
        End If

        Procesa_grid()
    End Sub

    Private Sub txtSuc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles txtSuc.KeyDown
        If (e.KeyCode = Keys.Down) Or (e.KeyCode = Keys.Enter) Then
            ' Down or Enter left-pads the code with zeros to three characters, e.g. 7 becomes 007;
            ' the new text fires TextChanged.
            txtSuc.Text = StrDup((3 - (Len(txtSuc.Text.Trim))), "0") & txtSuc.Text.Trim
        End If
    End Sub

    Private Sub txtSuc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles txtSuc.KeyPress
        ' Enter, Tab and Esc are swallowed; digits and control keys go on to the form's key
        ' handling; any other character is discarded.
        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Or e.KeyChar = Chr(27) Then
            e.Handled = True
            Return
        End If
        If Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) = True Then
            Me.OnKeyPress(e)
        Else
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Sets bolExisteSuc and, from column 1 of the OpeSuc row, mNomLocF, which the report header
    ''' uses.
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
                If darLoc.Read() Then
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
            cmdLoc.Dispose() : dapLoc.Dispose()
            If darLoc IsNot Nothing Then darLoc.Close()
            cnnBDLoc.Close() : cnnBDLoc.Dispose()
        End Try
    End Sub

    Private Sub ConsultarLocalizacionesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConsultarLocalizacionesToolStripMenuItem.Click
        Cursor.Current = Cursors.WaitCursor
        Dim frmSelLoc As New frmIar_ConsultarLoc
        frmSelLoc.ShowDialog()
        ' After the selection dialog closes, a non-empty modNumLoc goes into the box, refiltering
        ' the grid, and into mNumLocF and mNomLocF.
        If modNumLoc <> "" Then
            txtSuc.Text = modNumLoc
            mNumLocF = modNumLoc
            mNomLocF = modNomLoc
        End If

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Columns 119 and 120 of the OpePrm row give the assigned location number and name; a null
    ''' number becomes 000. modNumLoc changes only when the row exists.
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
                If darOpe.Read() Then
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
            cmdOpe.Dispose() : dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Clears the branch filter and reloads from vwAnvTot, which recomputes every derived column
    ''' and total.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        txtSuc.Text = ""
        mNumLocF = "" : mNomLocF = ""
        ErrorProv.SetError(txtSuc, "")

        strCdx = "SELECT * FROM vwAnvTot ORDER BY aMes"

        Exhibe_Cdx()

        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' The order matters: OpeVta is rebuilt, the grid reloaded from vwAnvTot with its derived
    ''' columns, the branch filter reapplied, and only then are recipe costs recomputed for the
    ''' visible rows before totals are redrawn.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        'Calcular Ventas y costo de ventas
        Calcular_Ventas()

        strCdx = "SELECT * FROM vwAnvTot ORDER BY aMes"

        Exhibe_Cdx()

        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If
        ' Applied here because Exhibe_Cdx left a fresh unfiltered view, and setting unchanged text
        ' fires no TextChanged.
        Ejecuta_Proceso()

        Calcular_CostoDeVenta()
        Exhibe_totales()

    End Sub

    ''' <summary>
    ''' Hands the filtered view and the totals to frmIar_ImpReportes through module fields, then
    ''' records the report.
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click

        Cursor.Current = Cursors.WaitCursor

        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modFecVta = "ANUAL"

        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        modFiltros = modFiltros & "   - FUGAS ANUALES "

        If Mid(modVecFac, 89, 1) = "1" Then
            modFiltros = modFiltros & "   -   " & mNumLocF & " " & mNomLocF
        End If

        modPorc = decTotPor

        ' Amounts are parsed back from the label text, so the report receives values rounded to
        ' two decimals, e.g. 1234.567 shown as 1,234.57.
        modAju = CDec(lblAju.Text)
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc
        modVtaNeta = CDec(lblNeta.Text)
        modVnc = CDec(lblVnc.Text)
        modNetVnc = CStr(CDec(lblNetVnc.Text))
        modDecIva = CDec(lblIva.Text)
        modAju = CDec(lblAju.Text)
        modVtaBruta = CStr(CDec(lblBruta.Text))
        modTotCob = CStr(CDec(lblCob.Text))


        ' chkRep picks report 37 or 38.
        If chkRep.Checked = False Then
            modRep = 37
        Else
            modRep = 38
        End If
        ' The same view object as the grid, so the report sees the current branch filter.
        modDataView = davCdx


        ' mStaPv follows the same modVecCom flag that flips the cost percentages.
        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If

        Dim frmRep As New frmIar_ImpReportes
        frmRep.ShowDialog()

        ' The report type R and a description with the filters are recorded by Registra_seguridad
        ' after the report window closes.
        strTipo = "R"
        strActividad = "Reporte: Fugas anual total.  -  " & modFiltros
        Registra_seguridad()

        Cursor.Current = Cursors.Default

    End Sub
End Class
End Namespace
