' Lets the user review daily sales analysis rows from the vwAnvAlm view, filtered by date range,
' warehouse and branch, with running totals, and optionally rebuild the sales table from a
' fixed-width Order1 text file. On load, parameters are read from OpePrm, the full view is loaded
' into davCdx, and every later filter change only rewrites davCdx.RowFilter and recomputes totals
' from the visible rows. The Calcular button rebuilds OpeVta line by line from Order1, reloads the
' view, and replaces each row's cost with a recipe-based cost built from ingredient rows, base
' costs and overhead percentages. Totals, filters and the view are finally handed to the report
' dialog through module-level variables.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.ComponentModel
Namespace JalnoLor
''' <summary>
''' Nearly all working state lives in private fields shared across methods, including loop counters
''' such as intI and intJ, so a method called from inside a loop must not reuse the counter that
''' loop is driving.
''' </summary>
Public Class frmIar_CalcAnvDiaAlm

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each group of queries has its own SqlConnection; the loaders set its connection string, open
    ''' it, and close and dispose it in their Finally blocks, so the connection string is assigned
    ''' again before every Open.
    ''' </summary>
    Private claExhibeLogo As New claseExhibeLogo
    Private cnnBDOpe, cnnBDLoc, cnnBDOpePos, cnnBDOpeLoc As New SqlClient.SqlConnection
    Private cnnBDOpePlu, cnnBDOpeVnc, cnnBDOpeFec, cnnBDOpeRec As New SqlClient.SqlConnection
    Private cnnBDOpeBas, cnnBDOpePlus, cnnBDOpeAlm, cnnBDOpeIar, cnnBDOpeCdx As New SqlClient.SqlConnection
    Private cnnBDOpeAnv, cnnBDOpeCdc As New SqlClient.SqlConnection
    Private cnnBDOpeCdxPru As New SqlClient.SqlConnection
    Private dapPos As New SqlClient.SqlDataAdapter  ''SELECT 
    Private cmdPos As New SqlClient.SqlCommand
    Private darPos As SqlClient.SqlDataReader
    Private dasPos As New DataSet
    Private strPos As String
    Private davPos As New DataView
    Private datPos As New DataTable
    Private dapFec As New SqlClient.SqlDataAdapter  ''SELECT 
    Private dasFec As New DataSet
    Private cmdFec As New SqlClient.SqlCommand
    Private strFec As String
    Private davFec As New DataView
    Private datFec As New DataTable
    Private dapTip As New SqlClient.SqlDataAdapter  ''SELECT 
    Private dasTip As New DataSet
    Private cmdTip As New SqlClient.SqlCommand
    Private strTip As String
    Private davTip As New DataView
    Private datTip As New DataTable
    Private dapLoc As New SqlClient.SqlDataAdapter  ''SELECT 
    Private cmdLoc As New SqlClient.SqlCommand
    Private darLoc As SqlClient.SqlDataReader
    Private dasLoc As New DataSet
    Private strLoc As String
    Private davLoc As New DataView
    Private datLoc As New DataTable
    Private dapCdc As New SqlClient.SqlDataAdapter  ''SELECT 
    Private cmdCdc As New SqlClient.SqlCommand
    Private darCdc As SqlClient.SqlDataReader
    Private dasCdc As New DataSet
    Private strCdc As String
    Private davCdc As New DataView
    Private datCdc As New DataTable
    Private dapRec As New SqlClient.SqlDataAdapter  ''SELECT 
    Private dasRec As New DataSet
    Private cmdRec As New SqlClient.SqlCommand
    Private strRec As String
    Private davRec As New DataView
    Private datRec As New DataTable
    Private darRec As SqlClient.SqlDataReader
    Private dapVnc As New SqlClient.SqlDataAdapter  ''SELECT 
    Private dasVnc As New DataSet
    Private cmdVnc As New SqlClient.SqlCommand
    Private strVnc As String
    Private davVnc As New DataView
    Private datVnc As New DataTable
    Private darVnc As SqlClient.SqlDataReader
    Private dapBas As New SqlClient.SqlDataAdapter  ''SELECT 
    Private dasBas As New DataSet
    Private cmdBas As New SqlClient.SqlCommand
    Private darBas As SqlClient.SqlDataReader
    Private strBas As String
    Private davBas As New DataView
    Private datBas As New DataTable
    Private dapPlu As New SqlClient.SqlDataAdapter  ''SELECT 
    Private cmdPlu As New SqlClient.SqlCommand
    Private darPlu As SqlClient.SqlDataReader
    Private dasPlu As New DataSet
    Private strPlu As String
    Private davPlu As New DataView
    Private datPlu As New DataTable
    Private dapPlus As New SqlClient.SqlDataAdapter  ''SELECT 
    Private cmdPlus As New SqlClient.SqlCommand
    Private darPlus As SqlClient.SqlDataReader
    Private dasPlus As New DataSet
    Private strPlus As String
    Private davPlus As New DataView
    Private datPlus As New DataTable
    Private dapAlm As New SqlClient.SqlDataAdapter  ''SELECT 
    Private cmdAlm As New SqlClient.SqlCommand
    Private darAlm As SqlClient.SqlDataReader
    Private dasAlm As New DataSet
    Private strAlm As String
    Private davAlm As New DataView
    Private datAlm As New DataTable
    Private dapIar As New SqlClient.SqlDataAdapter  ''SELECT 
    Private cmdIar As New SqlClient.SqlCommand
    Private darIar As SqlClient.SqlDataReader
    Private dasIar As New DataSet
    Private strIar As String
    Private davIar As New DataView
    Private datIar As New DataTable
    Private dapCdx As New SqlClient.SqlDataAdapter  ''SELECT 
    Private dasCdx As New DataSet
    Private cmdCdx As New SqlClient.SqlCommand
    Private darCdx As SqlClient.SqlDataReader
    Private strCdx As String
    Private davCdx As New DataView
    Private datCdx As New DataTable
    Private dapAnv As New SqlClient.SqlDataAdapter  ''SELECT 
    Private dasAnv As New DataSet
    Private cmdAnv As New SqlClient.SqlCommand
    Private darAnv As SqlClient.SqlDataReader
    Private strAnv As String
    Private davAnv As New DataView
    Private datAnv As New DataTable
    Private dapCdxPru As New SqlClient.SqlDataAdapter  ''SELECT 
    Private cmdCdxPru As New SqlClient.SqlCommand
    Private darCdxPru As SqlClient.SqlDataReader
    Private dasCdxPru As New DataSet
    Private strCdxPru As String
    Private davCdxPru As New DataView
    Private datCdxPru As New DataTable
    Private dapOpe As New SqlClient.SqlDataAdapter  ''SELECT 
    Private dasOpe As New DataSet
    Private darOpe As SqlClient.SqlDataReader
    Private cmdOpe As New SqlClient.SqlCommand
    Private davOpe As New DataView
    Private strOpe, strDatos As String
    Private cmdDatos As New SqlClient.SqlCommand 'Para altas , bajas y cambios
    Private claCtoBas As New claseCostoBasico
    Private dr1, dr2 As DataRow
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
    Private strClave, strCvePlu, strPosX, strPluX, strAlmX, strCveX, strLocal As String
    Private strFilT, strFilC, strFilS, strFilTip As String
    Private MsgErr(10) As String
    Private intI, intJ, intCve As Integer
    ''' <summary>
    ''' Built once per form instance from the drive letter of the current directory, e.g. a current
    ''' directory under drive C gives "C:\TrfIar"; the later ChDir into this folder does not change
    ''' it.
    ''' </summary>
    Private strPathOrder As String = Mid(CurDir(), 1, 2) & "\TrfIar"
    Private strOrder1 As String = "Order1.que"
    Private bolExistePosb As Boolean
    Private strPluToCsv As String = "PLUtoCSV.csv"
    Private proLoc As Process = New Process
    Private strLinea, strNumPlu, strNomPlu, strNcoPlu As String
    Private decPr1Plu, decPr2Plu, decPr3Plu As Decimal
    Private intK, intLinea, intReg, intMax As Integer
    Private strPF As String
    Private strPathWget As String
    Private str1, str2 As String
    Private strPathCalc As String
    Private strDirSie As String = "\Sistemas SIERRA"
    Private strFue, strDes As String
    Private strPathPos As String = "\Pos"
    Private strClaveRec, strClaveBas As String
    Private strFiltro, strFilPos, strFilPlu, strFilAlm, strFilLoc, strFilFecha, strFiltroX As String
    Private decPmi, decPreVta, decPorCto1, decPorCto2 As Decimal
    Private decCtoMap, decCtoMao, decCtoEqu, decCtoDir, decmanInt, decUsoHer, decCtoInd, decCtoUni, decCtoRec As Decimal
    Private decPde, decCto, decCtoBas, decFr As Decimal
    Private intRec As Integer
    Private bolExisteRec As Boolean
    Private strClavePos, strTPos, strCve, strNumAlm, strFecVta As String
    Private strFechag As String
    Private strPrm As String
    ''' <summary>
    ''' Key of the single OpePrm row that supplies the sales date and the assigned location.
    ''' </summary>
    Private strClavePrm As String = "0001"
    Private datFecVta As Date
    Private intLoc, intHor As Integer
    Private decSubPlu, decTotPlu, decSubVta, decTotVta, decSubImp, decTotImp, decTotPlus, decPlus As Decimal
    Private decDif, decPor, decCan As Decimal
    Private decVta, decTotCto, decTotDif, decTotPor, decPluDif, decTotPluDif, decAju, decTotAju As Decimal
    Private decTotIva, decVtaBruta, decAjuSiva As Decimal
    Private decTotCob, decTotVnc, decTotBruta As Decimal
    Private decNet, decMnu, decPlu, decPmn, decIva, decVnc, decIvaVnc As Decimal
    Private strFechaIni, strFechaFin, strFecha1, strFecha2 As String
    Private datFecha1, datFecha2 As Date
    Private strFec1, strFec2 As String
    Private bolExisteSuc As Boolean
    Private strFilSuc As String
    Private claRegSeg As claseRegistraSeguridad = New claseRegistraSeguridad

    ''' <summary>
    ''' The calls in this handler run in an order that matters: the sales date is read before it is
    ''' shown, the filters and picker limits are set before the grid is filled, and the assigned
    ''' location is read before txtSuc is filled from modNumLoc.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Se dispara al cargar el formulario
        'modClavePos= Requerimos en la consulta de pluvta que no venga cargada una clave de pos
        modClavePos = ""
        strPos = ""
        Msg_Error()
        ' The Calcular path needs bolExistePosb; with mMet 0 the POS-B marker file in the TrfIar
        ' folder is checked unless character 137 of modVecCom is "1", and any other mMet value
        ' leaves the flag untouched.
        Select Case mMet
            Case 0  'Para las tablas de posybini 
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If Dir(strPathOrder & "\" & "POS-B") = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." & vbCr & (vbCr) & _
                        "Instale la Venta.", "Venta, no instalada", _
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bolExistePosb = False
                    Else
                        bolExistePosb = True
                    End If
                Else
                    bolExistePosb = True
                End If
            Case 1  'Para algunas tablas de la barra 
                bolExistePosb = True
        End Select
        ' With modStaRep equal to 1 the form only views and prints, since hiding this button
        ' removes the only path to Calcular_Ventas.
        If modStaRep = 1 Then
            CalcularToolStripButton.Visible = False
        End If
        Leer_FechaVta2()
        Cargar_CmbTip()
        Inicializar_filtros()
        grdCdx.CaptionText = "ANALISIS  DE  LA  VENTA  POR  DIA"
        lblFecVta.Text = datFecVta.ToShortDateString
        ' Shown date and strFechag both come from the OpePrm date read above, or today when that
        ' read fails.
        strFechag = Format(datFecVta.Date, "yyyyMMdd")
        Leer_LocAsignada()
        strCdx = "SELECT * FROM vwAnvAlm ORDER BY aFec, aAlm"
        Exhibe_Cdx()
        ' Character 89 of modVecFac turns the branch filter on; when on, the branch box starts
        ' with the assigned location, and its TextChanged handler immediately refilters the grid.
        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If
        'Forma de ajustar los controles
        Dim oResizeForm As New claseResizeForm
        oResizeForm.ResizeForm(Me, mWidht, mHeight)

        'Forma de ajustar grid
        mGrd = grdCdx
        oResizeForm.ResizeGrid()
        Me.CenterToScreen()

        'Forma de cargar el logo 
        Dim oLogoSistemaFenvotra As New claseLogoSierra
        oLogoSistemaFenvotra.clase_ExhibeLogo()
        ' Logo and icon failures are ignored so that a missing image never stops the form from
        ' opening.
        Try
            PicLogo.Image = oLogoSistemaFenvotra.clase_picLogo1c
        Catch ePicLogo As System.Exception

        End Try
        Try
            Me.Icon = oLogoSistemaFenvotra.clase_icon
        Catch eIcon As System.Exception

        End Try
        txtAlm.Focus()
    End Sub
    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    End Sub
    ''' <summary>
    ''' Lookup waits until the text reaches MaxLength, so partial entries never query the database;
    ''' on success the grid is refiltered and printing is enabled, otherwise an error marker is set
    ''' and the filter is left as it was.
    ''' </summary>
    Private Sub txtAlm_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlm.TextChanged
        If Len(txtAlm.Text) = txtAlm.MaxLength Then
            Leer_Alm()
            If bolExisteAlm = True Then
                Procesa_grid()
                ErrorProv.SetError(txtAlm, "")
                ImprimirToolStripButton1.Enabled = True
                txtAlm.Focus()
            Else
                ErrorProv.SetError(txtAlm, "No existe el almacen")
                txtAlm.Focus()
            End If
        End If
    End Sub
    Private Sub txtAlm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            ' Left-pads with zeros to three characters, e.g. "7" becomes "007"; changing the text
            ' fires TextChanged, which runs the warehouse lookup once the length equals MaxLength.
            If Len(txtAlm.Text) <> 0 Then
                txtAlm.Text = StrDup(3 - (Len(txtAlm.Text)), "0") & txtAlm.Text
            Else
                txtAlm.Focus()
            End If
        End If
    End Sub
    Private Sub txtAlm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlm.KeyPress
        ' Enter, Tab and Escape are swallowed so they produce no character, and any other key that
        ' is neither a digit nor a control character is rejected.
        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Or e.KeyChar = Chr(27) Then
            e.Handled = True
        Else
            If (Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar)) = False Then e.Handled = True
        End If
    End Sub
    Private Sub txtAlm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtAlm.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Warehouse picker returns its choice through modClaveAlm; assigning it to txtAlm fires
    ''' TextChanged, which validates it and refilters the grid.
    ''' </summary>
    Private Sub mnuAlm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAlm.Click
        Dim frmEnviaAlm As New frmIar_ConsultaAlmacen
        frmEnviaAlm.ShowDialog()
        If modClaveAlm = "" Then
            txtAlm.Focus()
        Else
            txtAlm.Text = modClaveAlm
            txtAlm.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Every change of either date picker refilters the already loaded rows; no new query is run.
    ''' </summary>
    Private Sub dtpFechaIni_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaIni.ValueChanged
        Procesa_grid()
    End Sub
    Private Sub dtpFechaFin_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaFin.ValueChanged
        Procesa_grid()
    End Sub
    ''' <summary>
    ''' Filter first, then totals; totals are skipped when the grid has no current row, so the
    ''' labels keep their previous values after a filter that matches nothing.
    ''' </summary>
    Private Sub Procesa_grid()
        Ejecuta_Proceso()
        grdCdx.DataSource = davCdx
        If grdCdx.CurrentRowIndex <> -1 Then
            Exhibe_totales()
        End If
    End Sub
    Private Sub Ejecuta_Proceso()
        ' Compact date strings for the range are stored here, while the filter itself compares
        ' aFec against the quoted short-date text of each picker.
        strFecha1 = Format(dtpFechaIni.Value.Date, "yyyyMMdd")
        strFecha2 = Format(dtpFechaFin.Value.Date, "yyyyMMdd")
        ' Example with warehouse "007" and branch "01": the filter becomes the date range AND
        ' (aAlm = '007') AND (aNumSuc LIKE '01*'), where the trailing asterisk makes the branch
        ' test a prefix match.
        strFilFecha = "(aFec >= " & PreparaStr(dtpFechaIni.Value.ToShortDateString) & " AND " _
                    & "aFec <= " & PreparaStr(dtpFechaFin.Value.ToShortDateString) & ")"
        strFilAlm = "(aAlm = " & PreparaStr(txtAlm.Text) & ")"
        strFilSuc = ""
        ' Branch pattern is never blank because of the appended asterisk, so PreparaStr always
        ' quotes it; it is only added when txtSuc has text.
        strFilSuc = "(aNumSuc LIKE " & PreparaStr(txtSuc.Text & "*") & ")"
        strFiltro = strFilFecha
        ' Warehouse test is added only when text is present, because PreparaStr would otherwise
        ' turn the blank into the unquoted word NULL.
        If txtAlm.Text <> "" Then
            strFiltro = strFiltro & " AND " & strFilAlm
        End If
        If txtSuc.Text <> "" Then
            strFiltro = strFiltro & " AND " & strFilSuc
        End If
        davCdx.RowFilter = strFiltro

    End Sub
    ''' <summary>
    ''' Sums the columns of the rows that pass the current filter by moving the grid's current row
    ''' through every view index, which leaves the grid positioned on the last row.
    ''' </summary>
    Private Sub Calcular_decTotImp()

        intReg = davCdx.Count.ToString
        decSubImp = 0
        decTotImp = 0
        decTotCto = 0
        decTotPlus = 0
        decTotPluDif = 0
        decTotAju = 0
        decTotIva = 0
        If davCdx.Count > 0 Then
            For intI = 1 To intReg
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = davCdx(grdCdx.CurrentRowIndex)("aNet")
                decAju = davCdx(grdCdx.CurrentRowIndex)("aAju")
                decIva = davCdx(grdCdx.CurrentRowIndex)("aIva")
                decCto = davCdx(grdCdx.CurrentRowIndex)("aCto")
                decPlus = davCdx(grdCdx.CurrentRowIndex)("aCan")
                decPluDif = davCdx(grdCdx.CurrentRowIndex)("aPlu")
                decTotImp = decTotImp + decSubImp
                decTotAju = decTotAju + decAju
                decTotIva = decTotIva + decIva
                decTotCto = decTotCto + decCto
                decTotPlus = decTotPlus + decPlus
                decTotPluDif = decTotPluDif + decPluDif
            Next intI
        End If

        ' Example: net 200 and cost 50 give a difference of 150 and a percentage of 25, or 75 when
        ' character 167 of modVecCom is "1"; a zero net total gives 0 instead of dividing.
        decTotDif = decTotImp - decTotCto
        If decTotImp = 0 Then
            decTotPor = 0
        Else
            decTotPor = decTotCto / decTotImp * 100
            'Para cuando hay utilidad la sacamos en 100 positivos
            If Mid(modVecCom, 167, 1) = "1" Then decTotPor = 100 - decTotPor
        End If
    End Sub
    ''' <summary>
    ''' Clicking highlights the whole current row.
    ''' </summary>
    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If
    End Sub
    ''' <summary>
    ''' Double-click picks a row: its aPos and aPlu go to the module variables read by the caller
    ''' and the form closes.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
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
    ''' Reloads the full result of strCdx into a new DataSet and binds its default view, so any
    ''' earlier RowFilter is dropped; the adapter, DataSet and connection are released afterwards
    ''' while the filled table keeps its rows for the view.
    ''' </summary>
    Private Sub Exhibe_Cdx()
        'se usa para exhibir los registros en el grid
        Try
            dasCdx.Clear()
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()
            dapCdx.SelectCommand = New SqlClient.SqlCommand(strCdx, cnnBDOpeCdx)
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
        ' Printing is allowed only when rows exist and a warehouse has been entered.
        If davCdx.Count > 0 Then
            If txtAlm.Text <> "" Then
                ImprimirToolStripButton1.Enabled = True
            Else
                ImprimirToolStripButton1.Enabled = False
            End If
        Else
            ImprimirToolStripButton1.Enabled = False
        End If
        ' Derived columns must be filled before the totals are summed from them.
        Calcular_Porcentajes()
        Exhibe_totales()
    End Sub
    ''' <summary>
    ''' Fills the derived columns of every loaded row; it runs right after a fresh fill, when the
    ''' view and the table hold the same rows in the same order, so index intJ addresses the same
    ''' row in both.
    ''' </summary>
    Private Sub Calcular_Porcentajes()
        For intJ = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intJ)
                Try
                    decVta = dr1("aImp")
                    decCto = dr1("aCto")        'Costo de la receta = aCan * aCto 
                    decMnu = dr1("aMnu")        'Menudeo
                    decPlu = dr1("aPlu")        'Contador de plus
                    decAju = dr1("aAju")        'Descuentos 
                    decIva = dr1("aIva")        'Iva
                    decNet = dr1("aNet")        'Neta  
                    ' Each derived column builds on the previous one; example: aNet 100, aVnc 10,
                    ' aIva 16, aIvn 2 and aAju 5 give aNe2 110, aIvt 18, aCot 128 and aBru 133.
                    dr1("aDif") = dr1("aNet") - dr1("aCto")                     'Utilidad
                    decAjuSiva = decAju / (1 + (modIva / 100))                     'Ajustes antes de iva
                    ' Percentage of cost over net, e.g. cost 30 over net 120 gives 25; a net of
                    ' zero or less stores 0 rather than dividing or producing a negative ratio.
                    If decNet <= 0 Then
                        decPor = 0                               'Porcentaje
                    Else
                        decPor = decCto / decNet * 100           'Porcentaje a sacar
                        'Para cuando hay utilidad la sacamos en 100 positivos
                        If Mid(modVecCom, 167, 1) = "1" Then decPor = 100 - decPor
                    End If
                    ' Percentage of aPlu over aMnu, e.g. 15 over 60 gives 25, with 0 when aMnu is
                    ' zero.
                    If decMnu = 0 Then
                        decPmn = 0                               'Porcentaje de menudeo
                    Else
                        decPmn = decPlu / decMnu * 100
                    End If
                    dr1("aPor") = decPor                        'Para guardar Porcentaje
                    dr1("aPmn") = decPmn                        'Para guardar Porcentaje de menudeo
                    dr1("aNe2") = dr1("aNet") + dr1("aVnc")     'Venta Neta + Vnc
                    dr1("aIvt") = dr1("aIva") + dr1("aIvn")     'Iva total
                    dr1("aCot") = dr1("aNe2") + dr1("aIvt")
                    dr1("aBru") = dr1("aCot") + dr1("aAju")
                Catch exi As Exception
                    MessageBox.Show(exi.Message.ToString)
                End Try
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            End Try
        Next intJ
    End Sub
    ''' <summary>
    ''' Combines the filtered row totals with the aImp total of every row in vwVnc; that second sum
    ''' ignores the grid's date, warehouse and branch filters.
    ''' </summary>
    Private Sub Exhibe_totales()
        Calcular_decTotImp()
        Leer_Vnc()
        Try
            ' Compute returns DBNull when vwVnc has no rows, and the failed conversion falls back
            ' to 0.
            decVnc = datVnc.Compute("SUM(aImp)", "")
        Catch
            decVnc = 0
        End Try
        ' When modIvi is "1" the vwVnc amount already includes tax: 116 with modIva 16 splits into
        ' 100 and 16; otherwise tax is added on top, so 100 gives 16 of tax and the amount stays
        ' 100.
        If modIvi = "1" Then
            decIvaVnc = decVnc - (decVnc / (1 + (modIva / 100)))
            decVnc = decVnc - decIvaVnc
        Else
            decIvaVnc = decVnc * (modIva / 100)
        End If

        ' Gross sales are net plus tax plus adjustments, e.g. 1,000 + 160 + 50 = 1,210.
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
        lblCto.Text = Format(decTotCto, "#,##0.0000")
        lblDif.Text = Format(decTotDif, "#,##0.00")
        lblPor.Text = Format(decTotPor, "##0.0")
        lblPlus.Text = Format(decTotPlus, "#,##0")
        ' lblVnc is written twice; this later value, the vwVnc amount including its tax, is the
        ' one shown.
        lblVnc.Text = Format(decVnc + decIvaVnc, "#,##0.00")
    End Sub
    ''' <summary>
    ''' Loads the query held in strPlus into davPlus, using the same open, fill, default-view and
    ''' release pattern as Exhibe_Cdx.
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
    ''' Loads all of vwPos into davPos with the same fill-and-release pattern.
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
    ''' <summary>
    ''' Only indices 0 to 7 of the eleven-slot array are filled; index 0 is the message used by
    ''' ValidaDesc.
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
        ' Rejects empty text and text that starts with a space, beeping and marking the field.
        If txtDesc.Text = "" Or Len(txtDesc.Text) = 0 Or Mid(txtDesc.Text, 1, 1) = " " Then
            Beep()
            ErrorProv.SetError(txtDesc, MsgErr(0))
            Return False
        Else
            ErrorProv.SetError(txtDesc, "")
            Return True
        End If
    End Function
    Private Function PreparaStr(ByVal strValor As String) As String
        'Propósito : Convertir las cadenas comilla sencilla  
        '            para poder ser manejadas en sql server
        'Regresa   : String preparado, el valor recibido
        If strValor.Trim = "" Then PreparaStr = "NULL" : Exit Function
        ' Single quotes are doubled and the trimmed value is wrapped in quotes, e.g. a'b becomes
        ' 'a''b'.
        strValor = Replace(strValor, "'", "''")
        PreparaStr = "'" & strValor.Trim & "'"
    End Function
    ''' <summary>
    ''' For case 1 the Yes/No answer is left in Respuesta for the caller to test.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Select
    End Sub
    ''' <summary>
    ''' Empties OpeIar2 through Actualiza_datosOpe, which opens and closes its own connection.
    ''' </summary>
    Private Sub Borrar_TabRefTot()
        'Borra todos los registros de la tabla de referencia
        Try
            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe : Actualiza_datosOpe()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs strDatos on cnnBDOpe without opening it, so the connection must already be open, as it
    ''' is inside the Calcular_Ventas loop.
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
    Private Function EliminaComillas(ByVal strValor As String) As String
        'Propósito : Eliminar las comillas sencillas  
        '            para poder ser manejadas en sql server
        'Regresa   : String preparado, el valor recibido
        If strValor.Trim = "" Then EliminaComillas = "NULL" : Exit Function
        EliminaComillas = Replace(strValor, "'", "").Trim
    End Function
    ''' <summary>
    ''' Opens cnnBDOpe itself, so it must not be called while that connection is already open;
    ''' Borrar_Ventas uses it before Calcular_Ventas opens the connection.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        'Sub para actualizar la base de sql server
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
    ''' <summary>
    ''' Replaces the cost of every loaded row, filtered or not, with a recipe cost; both connections
    ''' are opened once here because Leer_Rec and Calcular_CostoUnitarioReceta expect them open and
    ''' are called once per row.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()
        For intI = 0 To dasCdx.Tables("tabCdx").Rows.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                ' Recipe key is "5" followed by the row's aPlu, e.g. aPlu 00123 looks up recipe
                ' 500123.
                strClaveRec = "5" & dr1("aPlu")
                decCan = dr1("aCan")
                decVta = dr1("aImp")
                Leer_Rec()
                ' Cost buckets are zeroed per row because Calcular_CostoUnitarioReceta adds to
                ' them rather than assigning.
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0
                Calcular_CostoUnitarioReceta()
                ' Example: unit cost 12.5 and quantity 4 give aCto 50; with aImp 200, aDif is 150
                ' and aPor 25; unlike Calcular_Porcentajes these use aImp and the 100-minus option
                ' is not applied.
                dr1("aCto") = decCtoUni * decCan
                dr1("aDif") = decVta - (decCtoUni * decCan)
                If dr1("aImp") = 0 Then
                    dr1("aPor") = 0
                Else
                    dr1("aPor") = dr1("aCto") / dr1("aImp") * 100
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
    ''' Needs cnnBDOpeRec open; each of the four decimal columns read here falls back to 0 when it
    ''' is null or not a decimal, and decPmi is what the unit-cost step later uses.
    ''' </summary>
    Private Sub Leer_Rec()
        Try
            'Leemos Recetas para obtener el Tipo de Recetas
            bolExisteRec = False
            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = " & PreparaStr(strClaveRec)
            cmdRec = New SqlClient.SqlCommand(strRec, cnnBDOpeRec)
            dapRec.SelectCommand = New SqlClient.SqlCommand(strRec, cnnBDOpeRec)
            darRec = cmdRec.ExecuteReader
            If darRec.HasRows = True Then
                If darRec.Read Then
                    Try : decPmi = darRec.GetDecimal(10) : Catch ex As Exception : decPmi = 0 : End Try
                    Try : decPreVta = darRec.GetDecimal(11) : Catch ex As Exception : decPreVta = 0 : End Try
                    Try : decPorCto1 = darRec.GetDecimal(12) : Catch ex As Exception : decPorCto1 = 0 : End Try
                    Try : decPorCto2 = darRec.GetDecimal(13) : Catch ex As Exception : decPorCto2 = 0 : End Try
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
    ''' Reloads all of vwVnc on every call, so each refilter of the grid also queries the database.
    ''' </summary>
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
    ''' Sums the cost of each ingredient row in vwCdx for strClaveRec into three buckets by the
    ''' first digit of aIns, then adds overhead; it needs cnnBDOpeCdxPru open and the buckets zeroed
    ''' by the caller.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()
        Try
            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveRec)
            dapCdxPru.SelectCommand = New SqlClient.SqlCommand(strCdxPru, cnnBDOpeCdxPru)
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
                        ' Missing or non-numeric aPde counts as 0 percent.
                        Try : decPde = dr2("aPde") : Catch ex As Exception : decPde = 0 : End Try
                        ' Ingredients whose aIns starts with "4" are priced from the base cost
                        ' divided by the OpeBas factor; because the digit is 4 they always fall
                        ' into the first bucket.
                        If Mid(dr2("aIns"), 1, 1) = "4" Then    'Si es equipo
                            strClaveBas = dr2("aIns")
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            ' Factor starts at 1 so that a missing OpeBas row leaves the base cost
                            ' undivided.
                            decFr = 1
                            Leer_decFr()
                            ' Example: aVol 2, aPde 10, base cost 30 and factor 3 give 2 × 1.1 ×
                            ' 10 = 22.
                            decCto = dr2("aVol") * (1 + (decPde / 100)) * (decCtoBas / decFr)
                            Select Case Val(Mid(dr2("aIns"), 1, 1))
                                Case 0, 1, 4 : decCtoMap = decCtoMap + decCto
                                Case 2 : decCtoMao = decCtoMao + decCto
                                Case 3 : decCtoEqu = decCtoEqu + decCto
                            End Select

                        Else                                    'Si no es equipo
                            Try
                                ' Other ingredients use aPan directly, e.g. aVol 0.5, aPde 0 and
                                ' aPan 40 give 20; leading digits other than 0 to 4 add to no
                                ' bucket, and a row that fails here is skipped without a message.
                                decCto = dr2("aVol") * (1 + (decPde / 100)) * dr2("aPan")
                                Select Case Val(Mid(dr2("aIns"), 1, 1))
                                    Case 0, 1, 4 : decCtoMap = decCtoMap + decCto
                                    Case 2 : decCtoMao = decCtoMao + decCto
                                    Case 3 : decCtoEqu = decCtoEqu + decCto
                                End Select
                            Catch
                            End Try
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message.ToString)
                    End Try
                Next
                'Calculamos los totales de los costos
                decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                ' Example: buckets 100, 50 and 10 with decPmi 10, modDecUsoHer 4 and modDecInd 5
                ' add 5, 2 and 5, giving a unit cost of 172.
                decmanInt = decCtoMao * (decPmi / 100)
                decUsoHer = decCtoMao * (modDecUsoHer / 100)
                decCtoInd = decCtoMap * (modDecInd / 100)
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
    ''' Opens and disposes cnnBDOpe on its own for each equipment ingredient; a stored factor of
    ''' zero makes the decimal division in the caller throw, which is reported and adds nothing for
    ''' that ingredient.
    ''' </summary>
    Private Sub Leer_decFr()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = " & PreparaStr(strClaveBas)
            cmdBas = New SqlClient.SqlCommand(strBas, cnnBDOpe)
            dapBas.SelectCommand = New SqlClient.SqlCommand(strBas, cnnBDOpe)
            darBas = cmdBas.ExecuteReader
            If darBas.HasRows = True Then
                If darBas.Read Then
                    ' Null or non-decimal factor falls back to 1.
                    Try : decFr = darBas.GetDecimal(9) : Catch ex As Exception : decFr = 1 : End Try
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
    ''' Parameterized lookup of txtAlm; a blank box sends DBNull, which an equality test in SQL
    ''' never matches, so bolExisteAlm stays False.
    ''' </summary>
    Private Sub Leer_Alm()
        Try
            bolExisteAlm = False
            cnnBDOpeAlm.ConnectionString = modstrcnnBDOpe
            cnnBDOpeAlm.Open()
            strAlm = "SELECT * FROM OpeAlm WHERE OpeAlm_Clave = @Clave"
            cmdAlm = New SqlClient.SqlCommand(strAlm, cnnBDOpeAlm)
            cmdAlm.Parameters.AddWithValue("@Clave", If(txtAlm.Text.Trim = "", CObj(DBNull.Value), CObj(txtAlm.Text.Trim)))
            dapAlm.SelectCommand = New SqlClient.SqlCommand(strAlm, cnnBDOpeAlm)
            darAlm = cmdAlm.ExecuteReader
            If darAlm.HasRows = True Then
                If darAlm.Read Then
                    ' Warehouse name from the second column goes to lblAlm; if it cannot be read
                    ' the label keeps its old text but the warehouse still counts as found.
                    Try : lblAlm.Text = darAlm.GetString(1).Trim : Catch ex As Exception : End Try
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
    ''' Needs cnnBDOpeIar open; sets strNumAlm from the fourth column of the matching OpeIar row, or
    ''' "001" when there is no row or the value cannot be read.
    ''' </summary>
    Private Sub Leer_TabRef()
        Try
            strNumAlm = "001"
            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = " & PreparaStr(strClave)
            cmdIar = New SqlClient.SqlCommand(strIar, cnnBDOpeIar)
            dapIar.SelectCommand = New SqlClient.SqlCommand(strIar, cnnBDOpeIar)
            darIar = cmdIar.ExecuteReader
            If darIar.HasRows = True Then
                If darIar.Read Then
                    Try : strNumAlm = darIar.GetString(3) : Catch ex As Exception : strNumAlm = "001" : End Try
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
    ''' Rebuilds OpeVta from Order1: the file is opened and closed once as an existence check so a
    ''' missing file exits before any delete, then OpeVta is emptied, the date and line count are
    ''' read, and each qualifying line is added to OpeVta.
    ''' </summary>
    Private Sub Calcular_Ventas()
        'SUB PARA LEER Order1 Y ASIGNARLO A LA TABLA DE VENTAS
        Try
            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)
            FileClose(3)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try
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
            ' cnnBDOpe, cnnBDOpePlu and cnnBDOpeIar stay open for the whole loop because the
            ' per-line helpers use them without opening them.
            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)
            intI = 0
            decTotVta = 0                          'Venta acumulada
            decTotPlu = 0                          'Plus acumulados
            While Not EOF(3)
                strLinea = LineInput(3) : intI = intI + 1
                ' A line counts only when character 9 is "1", character 30 is not "V" and
                ' character 31 is not "9"; characters 31 to 35 give the item number.
                If Mid(strLinea, 9, 1) = "1" Then                                   'Registro de detalle
                    If Mid(strLinea, 30, 1) <> "V" Then
                        If Mid(strLinea, 31, 1) <> "9" Then
                            strNumPlu = Mid(strLinea, 31, 5)                        'Numero de Plu
                            Try
                                ' Out-of-range values fall back to defaults: a location outside
                                ' "1" to "9", including the empty text Mid returns past the end of
                                ' a short line, becomes "1", and a type outside "01" to "09"
                                ' becomes "05".
                                Try : strLocal = Mid(strLinea, 111, 1) : Catch : strLocal = "1" : End Try       'Local
                                If strLocal < "1" Or strLocal > "9" Then strLocal = "1"
                                Try : strTPos = Mid(strLinea, 17, 2) : Catch ex As Exception : strTPos = "1" : End Try  'Tipo de pos
                                If strTPos < "01" Or strTPos > "09" Then strTPos = "05"
                                ' Quantity comes from characters 61 to 68 when character 66 is a
                                ' decimal point, otherwise from the single character 29; Val turns
                                ' non-numeric text into 0.
                                If Mid(strLinea, 66, 1) = "." Then
                                    Try : decSubPlu = Val(Mid(strLinea, 61, 8)) : Catch ex As Exception : decSubPlu = 0 : End Try
                                Else
                                    Try : decSubPlu = Val(Mid(strLinea, 29, 1)) : Catch ex As Exception : decSubPlu = 0 : End Try
                                End If
                                decSubVta = Val(Mid(strLinea, 70, 8))           'Venta resta
                                ' When character 80 is "m" the line is recorded only if character
                                ' 45 is also "m"; any other line that got this far is recorded.
                                If Mid(strLinea, 80, 1) = "m" Then
                                    If Mid(strLinea, 45, 1) = "m" Then
                                        Crear_PluVta()                          'Actualiza Vta 
                                    End If
                                Else
                                    Crear_PluVta()                              'Actualiza Vta 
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
            cnnBDOpe.Close() : cnnBDOpe.Dispose()
            cnnBDOpePlu.Close() : cnnBDOpePlu.Dispose()
            cnnBDOpeIar.Close() : cnnBDOpeIar.Dispose()
        End Try
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Key is the type followed by the item number, e.g. "03" and "12345" give "0312345"; the
    ''' stored quantity and amount are read back and the line's values added, so 3 units and 45.00
    ''' plus a line of 2 and 30.00 store 5 and 75.00.
    ''' </summary>
    Private Sub Crear_PluVta()
        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        Leer_TabRef()
        'Buscar la clave en la tabla de referencia
        decTotPlu = 0
        decTotVta = 0
        Leer_PluVta()
        decTotPlu = decTotPlu + decSubPlu
        decTotVta = decTotVta + decSubVta
        Grabar_PluVta()
    End Sub
    Private Sub Borrar_Ventas()
        'Borra todos los registros de la tabla de ventas
        Try
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe : Actualiza_datosOpe()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Counts Order1's lines into intReg and intMax and takes characters 41 to 46 of the first line
    ''' as the sales date: month from its characters 1 to 2, day from 3 to 4 and year from 5 to 6.
    ''' </summary>
    Private Sub Calcular_registrosOrder1()
        intReg = 0
        strFecVta = ""
        Try
            FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)
            While Not EOF(1)
                strLinea = LineInput(1)
                If intReg = 0 Then
                    strFecVta = Mid(strLinea, 41, 6)
                End If
                intReg = intReg + 1
            End While
        Catch
        Finally

            FileClose(1)
        End Try
        intMax = intReg
        Try
            ' An empty or unparsable date text falls back to today.
            datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), Val(Mid(strFecVta, 1, 2)), Val(Mid(strFecVta, 3, 2)))
        Catch ex As Exception
            datFecVta = Today
        End Try
    End Sub
    ''' <summary>
    ''' Needs cnnBDOpePlu open; loads the stored quantity and amount from the sixth and seventh
    ''' columns into the running totals, or leaves them as the caller reset them when the key is
    ''' new.
    ''' </summary>
    Private Sub Leer_PluVta()
        Try
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = " & PreparaStr(strCve)
            cmdPlu = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader
            If darPlu.HasRows = True Then
                If darPlu.Read Then
                    Try : decTotPlu = darPlu.GetDecimal(5) : Catch ex As Exception : decTotPlu = 0 : End Try
                    Try : decTotVta = darPlu.GetDecimal(6) : Catch ex As Exception : decTotVta = 0 : End Try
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
    ''' Updates the row when Leer_PluVta found the key and inserts it otherwise, running on the
    ''' already open cnnBDOpe through Actualiza_datos2.
    ''' </summary>
    Private Sub Grabar_PluVta()
        'Para procesar las modificaciones en la tabla de ventas
        Try
            If bolExistePlu Then
                strCdc = "UPDATE OpeVta SET OpeVta_Can = " & PreparaStr(CStr(decTotPlu)) & " ," &
                "OpeVta_Imp = " & PreparaStr(CStr(decTotVta)) & " WHERE OpeVta_Cve = " & PreparaStr(strCve)
                dapCdc.UpdateCommand = New SqlClient.SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc : Actualiza_datos2()
            Else
                ' Values are positional, in table column order: key, type, item, location,
                ' warehouse, quantity, amount and the assigned location; numbers are sent as
                ' quoted text produced by CStr.
                strCdc = "INSERT INTO OpeVta VALUES (" & PreparaStr(strCve) & "," & PreparaStr(strTPos) & "," & PreparaStr(strNumPlu) &
                "," & PreparaStr(strLocal) &
                "," & PreparaStr(strNumAlm) &
                "," & PreparaStr(CStr(decTotPlu)) & "," & PreparaStr(CStr(decTotVta)) &
                "," & PreparaStr(modNumLoc) & ")"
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
    ''' <summary>
    ''' Starts from today and replaces it with the date-time in column 68 of the OpePrm row; a
    ''' missing row or unreadable value keeps today.
    ''' </summary>
    Private Sub Leer_FechaVta2()
        'Leer la fecha de Venta 
        Try
            datFecVta = Today.Date
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader
            If darOpe.HasRows = True Then
                If darOpe.Read Then
                    Try
                        datFecVta = darOpe.GetDateTime(68)
                    Catch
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
    ''' Sets the start picker's range to the first and last OpeAnv_Fec and shows those dates;
    ''' assigning the picker text fires ValueChanged and refilters the grid.
    ''' </summary>
    Private Sub Limite_Fechas()
        Try
            cnnBDOpeFec.ConnectionString = modstrcnnBDOpe
            cnnBDOpeFec.Open()
            dtpFechaIni.MinDate = DateSerial(modAno, "01", "01")
            dtpFechaIni.MaxDate = DateSerial(modAno, "12", "31")

            strFec = "SELECT MIN(OpeAnv_Fec) FROM OpeAnv"
            cmdFec = New SqlClient.SqlCommand(strFec, cnnBDOpeFec)
            Try
                ' An empty OpeAnv makes MIN return NULL, the conversion fails and today is used;
                ' MAX below falls back the same way.
                datFecha1 = cmdFec.ExecuteScalar()
            Catch
                datFecha1 = Today
            End Try
            strFec = "SELECT MAX(OpeAnv_Fec) FROM OpeAnv"
            cmdFec = New SqlClient.SqlCommand(strFec, cnnBDOpeFec)
            Try
                datFecha2 = cmdFec.ExecuteScalar()
            Catch ex As Exception
                datFecha2 = Today
            End Try
            ' MaxDate is widened first so that setting MinDate can never exceed the current
            ' MaxDate, which the picker rejects with an exception.
            dtpFechaIni.MaxDate = DateTimePicker.MaximumDateTime
            dtpFechaIni.MinDate = datFecha1
            dtpFechaIni.MaxDate = datFecha2
            dtpFechaIni.Text = datFecha1.ToShortDateString
            dtpFechaFin.Text = datFecha2.ToShortDateString
        Catch
        Finally
            cnnBDOpeFec.Close()
            cnnBDOpeFec.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Loads vwTipos into davTip with the same fill-and-release pattern, opening cnnBDOpe on its
    ''' own.
    ''' </summary>
    Private Sub Cargar_CmbTip()

        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strTip = "SELECT * FROM vwTipos "
            dapTip.SelectCommand = New SqlClient.SqlCommand(strTip, cnnBDOpe)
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
    End Sub
    ''' <summary>
    ''' Clearing txtSuc fires its TextChanged and refilters the grid; the picker limits are reset
    ''' last.
    ''' </summary>
    Private Sub Inicializar_filtros()
        txtSuc.Text = ""
        mNumLocF = ""
        mNomLocF = ""
        txtAlm.Text = ""
        lblAlm.Text = ""
        ErrorProv.SetError(txtAlm, "")
        ImprimirToolStripButton1.Enabled = False
        Limite_Fechas()
    End Sub
    ''' <summary>
    ''' Lookup runs only when the entry reaches MaxLength, but the grid is refiltered on every
    ''' change, including partial and invalid entries.
    ''' </summary>
    Private Sub txtSuc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSuc.TextChanged
        If Len(txtSuc.Text) = txtSuc.MaxLength Then
            mNumLocF = txtSuc.Text
            Leer_Suc()
            If Not bolExisteSuc Then
                Beep() : ErrorProv.SetError(txtSuc, "No existe sucursal")
            Else
                ErrorProv.SetError(txtSuc, "")
            End If
            dtpFechaIni.Focus()
        End If
        Procesa_grid()
    End Sub
    Private Sub txtSuc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSuc.KeyDown
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Enter Then
            ' Left-pads the trimmed branch to three characters, e.g. "4" becomes "004".
            txtSuc.Text = StrDup(3 - (Len(txtSuc.Text.Trim)), "0") & txtSuc.Text.Trim
        End If
    End Sub
    Private Sub txtSuc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSuc.KeyPress
        ' Enter, Tab and Escape are swallowed; digits and control characters are also passed to
        ' the form's own KeyPress handling; anything else is rejected.
        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Or e.KeyChar = Chr(27) Then
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            Me.OnKeyPress(e)
        Else : e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Parameterized lookup of txtSuc in OpeSuc; the name from the second column goes to mNomLocF
    ''' for the printed filter text, or empty when it cannot be read.
    ''' </summary>
    Private Sub Leer_Suc()
        'Leer la sucursal
        Try
            bolExisteSuc = False
            cnnBDLoc.ConnectionString = modstrcnnBDOpe
            cnnBDLoc.Open()
            strLoc = "SELECT * FROM OpeSuc WHERE OpeSuc_Cve = @Clave"
            cmdLoc = New SqlClient.SqlCommand(strLoc, cnnBDLoc)
            cmdLoc.Parameters.AddWithValue("@Clave", If(txtSuc.Text.Trim = "", CObj(DBNull.Value), CObj(txtSuc.Text.Trim)))
            dapLoc.SelectCommand = New SqlClient.SqlCommand(strLoc, cnnBDLoc)
            darLoc = cmdLoc.ExecuteReader
            If darLoc.HasRows = True Then
                If darLoc.Read Then
                    Try : mNomLocF = darLoc.GetString(1).Trim : Catch ex As Exception : mNomLocF = "" : End Try
                    bolExisteSuc = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString())
        Finally
            cmdLoc.Dispose()
            dapLoc.Dispose()
            If darLoc IsNot Nothing Then darLoc.Close()
            cnnBDLoc.Close()
            cnnBDLoc.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Picker result comes back through modNumLoc and modNomLoc; assigning txtSuc fires its
    ''' TextChanged, which validates and refilters.
    ''' </summary>
    Private Sub ConsultarLocalizacionesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConsultarLocalizacionesToolStripMenuItem.Click
        Cursor.Current = Cursors.WaitCursor
        Dim mFrmCon As New frmIar_ConsultarLoc
        mFrmCon.ShowDialog()
        If modNumLoc <> "" Then
            txtSuc.Text = modNumLoc
            'Para filtros
            mNumLocF = modNumLoc
            mNomLocF = modNomLoc
        End If
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Column 119 of the OpePrm row gives the assigned location, "000" when it cannot be read, and
    ''' column 120 its name; when no row exists, modNumLoc and modNomLoc keep their earlier values.
    ''' </summary>
    Private Sub Leer_LocAsignada()
        'Leer la localización asignada
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader
            If darOpe.HasRows = True Then
                If darOpe.Read Then
                    Try
                        mstrLoc = darOpe.GetString(119).Trim                           'Leemos la localizacion 
                    Catch
                        mstrLoc = "000"
                    End Try
                    modNumLoc = mstrLoc
                    Try : modNomLoc = darOpe.GetString(120).Trim : Catch ex As Exception : modNomLoc = "" : End Try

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
    ''' Resets every filter and reloads the full view, leaving the form as it was after loading.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        Inicializar_filtros()
        strCdx = "SELECT * FROM vwAnvAlm ORDER BY aFec, aAlm"
        Exhibe_Cdx()
        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If
        txtAlm.Focus()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Rebuilds sales from Order1, reloads the view, reapplies the filters and then overwrites
    ''' every row's cost before recomputing totals, so the displayed cost columns come from recipes
    ''' rather than from the view.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        Calcular_Ventas()
        strCdx = "SELECT * FROM vwAnvAlm ORDER BY aFec, aAlm"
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

    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        Cursor.Current = Cursors.WaitCursor
        ' Header text is set twice; the later "Del ... al ..." range is the one passed on.
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        strFec1 = Format(dtpFechaIni.Value.Date, "yyyyMMdd").ToString
        strFec2 = Format(dtpFechaFin.Value.Date, "yyyyMMdd").ToString
        modFecVta = "Del " & dtpFechaIni.Value.ToShortDateString & " al " & dtpFechaFin.Value.ToShortDateString
        modFiltros = ""
        ' Filter line starts with the assigned location, adds the warehouse when one is entered
        ' and the chosen branch when the branch filter is on.
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If txtAlm.Text <> "" Then
            modFiltros = modFiltros & "   - Almacen: " & txtAlm.Text & " " & lblAlm.Text.Trim
        End If
        If Mid(modVecFac, 89, 1) = "1" Then
            modFiltros = modFiltros & "   -   " & mNumLocF & " " & mNomLocF
        End If
        ' Totals and the filtered view reach the report dialog only through these module
        ' variables, so they must be set before the dialog opens; mStaPv follows the same
        ' 100-minus option as the percentages.
        modPorc = decTotPor
        modAju = lblAju.Text
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc
        modRep = 26             'Reporte de analisis de la venta
        modDataView = davCdx    'Para enviar el datagrid
        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If
        'Preguntar por que reporte
        Dim frmEnviaImp As New frmIar_ImpReportes
        frmEnviaImp.ShowDialog()
        ' After the report dialog closes, the action is logged with its filter description through
        ' Registra_seguridad.
        strTipo = "R"
        strActividad = "Reporte: Analisis de la venta diaria por almacén. " & " -  " & modFiltros
        Registra_seguridad()
        Cursor.Current = Cursors.Default
    End Sub
End Class
End Namespace
