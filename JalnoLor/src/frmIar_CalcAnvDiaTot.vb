' Shows a per-day sales analysis from the vwAnvTot view in a grid, filtered by a date range and a
' branch-number prefix, with footer labels totalling net sales, VAT, adjustments, cost and margin
' over the visible rows. Load reads the sale date and assigned location from OpePrm, bounds the
' date pickers by the OpeAnv dates, fills the grid and its derived columns, then the totals; with
' mMet 1 it prints and closes. Calculate rebuilds OpeVta from the Order1.que export, reloads, and
' costs each row from its recipe. Methods pass data through class-level fields, so call order
' matters.
Namespace JalnoLor
''' <summary>
''' Working values such as strClaveRec, decCtoMap, intI and intJ are class fields shared by several
''' methods. Calcular_CostoDeVenta sets strClaveRec for Leer_Rec and Calcular_CostoUnitarioReceta,
''' and Leer_PluVta sets bolExistePlu and the running totals that Grabar_PluVta then writes, so a
''' caller must set these fields before each call.
''' </summary>
Public Class frmIar_CalcAnvDiaTot
    Inherits System.Windows.Forms.Form
    Dim claExhibeLogo As New claseExhibeLogo
    ''' <summary>
    ''' Shared by Leer_FechaVta2, Leer_LocAsignada, Leer_decFr and Actualiza_datosOpe, which each
    ''' open and close it themselves, and by Actualiza_datos2, which expects it already open, as
    ''' Calcular_Ventas leaves it during the file import.
    ''' </summary>
    Dim cnnBDOpe As New SqlClient.SqlConnection
    Dim cnnBDLoc As New SqlClient.SqlConnection
    Dim cnnBDOpePos As New SqlClient.SqlConnection
    Dim cnnBDOpeLoc As New SqlClient.SqlConnection
    Dim cnnBDOpePlu As New SqlClient.SqlConnection
    Dim cnnBDOpeVnc As New SqlClient.SqlConnection
    Dim cnnBDOpeFec As New SqlClient.SqlConnection
    Dim cnnBDOpeRec As New SqlClient.SqlConnection
    Dim cnnBDOpeBas As New SqlClient.SqlConnection
    Dim cnnBDOpePlus As New SqlClient.SqlConnection
    Dim cnnBDOpeAlm As New SqlClient.SqlConnection
    Dim cnnBDOpeIar As New SqlClient.SqlConnection
    Dim cnnBDOpeCdx As New SqlClient.SqlConnection
    Dim cnnBDOpeAnv As New SqlClient.SqlConnection
    Dim cnnBDOpeCdc As New SqlClient.SqlConnection
    Dim cnnBDOpeCdxPru As New SqlClient.SqlConnection
    Dim dapPos As New SqlClient.SqlDataAdapter
    Dim cmdPos As New SqlClient.SqlCommand
    Dim darPos As SqlClient.SqlDataReader
    Dim dasPos As New DataSet
    Dim strPos As String
    Dim davPos As New DataView
    Dim datPos As New DataTable
    'Query para fechas
    Dim dapFec As New SqlClient.SqlDataAdapter
    Dim dasFec As New DataSet
    Dim cmdFec As New SqlClient.SqlCommand
    Dim strFec As String
    Dim davFec As New DataView
    Dim datFec As New DataTable
    'Query para Tipos de Plus
    Dim dapTip As New SqlClient.SqlDataAdapter
    Dim dasTip As New DataSet
    Dim cmdTip As New SqlClient.SqlCommand
    Dim strTip As String
    Dim davTip As New DataView
    Dim datTip As New DataTable
    Dim dapLoc As New SqlClient.SqlDataAdapter
    Dim cmdLoc As New SqlClient.SqlCommand
    Dim darLoc As SqlClient.SqlDataReader
    Dim dasLoc As New DataSet
    Dim strLoc As String
    Dim davLoc As New DataView
    Dim datLoc As New DataTable
    Dim dapCdc As New SqlClient.SqlDataAdapter
    Dim cmdCdc As New SqlClient.SqlCommand
    Dim darCdc As SqlClient.SqlDataReader
    Dim dasCdc As New DataSet
    Dim strCdc As String
    Dim davCdc As New DataView
    Dim datCdc As New DataTable
    'Costo unitario de la receta
    Dim dapRec As New SqlClient.SqlDataAdapter
    Dim dasRec As New DataSet
    Dim cmdRec As New SqlClient.SqlCommand
    Dim strRec As String
    Dim davRec As New DataView
    Dim datRec As New DataTable
    Dim darRec As SqlClient.SqlDataReader
    'Manejo de ventas no consideradas
    Dim dapVnc As New SqlClient.SqlDataAdapter
    Dim dasVnc As New DataSet
    Dim cmdVnc As New SqlClient.SqlCommand
    Dim strVnc As String
    Dim davVnc As New DataView
    Dim datVnc As New DataTable
    Dim darVnc As SqlClient.SqlDataReader
    'Costeo
    Dim dapBas As New SqlClient.SqlDataAdapter
    Dim dasBas As New DataSet
    Dim cmdBas As New SqlClient.SqlCommand
    Dim darBas As SqlClient.SqlDataReader
    Dim strBas As String
    Dim davBas As New DataView
    Dim datBas As New DataTable
    'Query para Plus
    Dim dapPlu As New SqlClient.SqlDataAdapter
    Dim cmdPlu As New SqlClient.SqlCommand
    Dim darPlu As SqlClient.SqlDataReader
    Dim dasPlu As New DataSet
    Dim strPlu As String
    Dim davPlu As New DataView
    Dim datPlu As New DataTable
    Dim dapPlus As New SqlClient.SqlDataAdapter
    Dim cmdPlus As New SqlClient.SqlCommand
    Dim darPlus As SqlClient.SqlDataReader
    Dim dasPlus As New DataSet
    Dim strPlus As String
    Dim davPlus As New DataView
    Dim datPlus As New DataTable
    'Query para cargar el Almacen
    Dim dapAlm As New SqlClient.SqlDataAdapter
    Dim cmdAlm As New SqlClient.SqlCommand
    Dim darAlm As SqlClient.SqlDataReader
    Dim dasAlm As New DataSet
    Dim strAlm As String
    Dim davAlm As New DataView
    Dim datAlm As New DataTable
    'Query para tabla de referencia
    Dim dapIar As New SqlClient.SqlDataAdapter
    Dim cmdIar As New SqlClient.SqlCommand
    Dim darIar As SqlClient.SqlDataReader
    Dim dasIar As New DataSet
    Dim strIar As String
    Dim davIar As New DataView
    Dim datIar As New DataTable
    'Query para Análisis del día
    Dim dapCdx As New SqlClient.SqlDataAdapter
    Dim cmdCdx As New SqlClient.SqlCommand
    Dim darCdx As SqlClient.SqlDataReader
    Dim dasCdx As New DataSet
    Dim strCdx As String
    Dim davCdx As New DataView
    Dim datCdx As New DataTable
    Dim dapAnv As New SqlClient.SqlDataAdapter
    Dim cmdAnv As New SqlClient.SqlCommand
    Dim darAnv As SqlClient.SqlDataReader
    Dim dasAnv As New DataSet
    Dim strAnv As String
    Dim davAnv As New DataView
    Dim datAnv As New DataTable
    'Costo de venta
    Dim dapCdxPru As New SqlClient.SqlDataAdapter
    Dim cmdCdxPru As New SqlClient.SqlCommand
    Dim darCdxPru As SqlClient.SqlDataReader
    Dim dasCdxPru As New DataSet
    Dim strCdxPru As String
    Dim davCdxPru As New DataView
    Dim datCdxPru As New DataTable
    'Query para OpePrm
    Dim dapOpe As New SqlClient.SqlDataAdapter
    Dim dasOpe As New DataSet
    Dim darOpe As SqlClient.SqlDataReader
    Dim cmdOpe As New SqlClient.SqlCommand
    Dim davOpe As New DataView
    Dim strOpe As String
    'Query para Actualizar tablas de operacion
    Dim strDatos As String
    Dim cmdDatos As New SqlClient.SqlCommand
    Dim frmConPos As New frmIar_ConsultarTerminalesPos
    Dim frmConPlu As New frmIar_ConsultaPlus
    Dim frmConLoc As New frmIar_ConsultarLocs
    Dim frmConAlm As New frmIar_ConsultaAlmacen
    Dim frmCalculando As New frmIar_Calculando
    Dim claCtoBas As New claseCostoBasico
    Dim frmMsgRec As New frmIar_MsgRecVer
    Dim frmMsgTabRef As New frmIar_MsgTabRef
    ''' <summary>
    ''' dr1 is the grid-table row being costed in Calcular_CostoDeVenta; dr2 is the recipe component
    ''' row inside Calcular_CostoUnitarioReceta.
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
    Dim strFilT, strFilC, strFilS, strFilTip As String
    ''' <summary>
    ''' Validation messages filled by Msg_Error when the form loads; only indices 0 to 7 are
    ''' assigned.
    ''' </summary>
    Dim MsgErr(10) As String
    Dim intI As Integer
    Dim intJ As Integer
    Dim intCve As Integer
    ''' <summary>
    ''' Import folder on the drive of the current directory: Mid keeps the first two characters, so
    ''' a current directory of C:\Apps gives C:\TrfIar. The value is fixed when the form is
    ''' constructed.
    ''' </summary>
    Dim strPathOrder As String = Mid(CurDir(), 1, 2) + "\TrfIar"
    Dim strOrder1 As String = "Order1.que"
    Dim bolExistePosb As Boolean
    Dim strPluToCsv As String = "PLUtoCSV.csv"
    Dim proLoc As New System.Diagnostics.Process
    Dim strLinea As String
    Dim strNumPlu, strNomPlu, strNcoPlu As String
    Dim decPr1Plu, decPr2Plu, decPr3Plu As Decimal
    Dim intK As Integer
    Dim intLinea As Integer
    Dim intReg, intMax As Integer
    Dim strPF As String
    Dim strPathWget As String
    Dim str1, str2 As String
    Dim strPathCalc As String
    Dim strDirSie As String = "\Soluciones Demo"
    Dim strFue As String
    Dim strDes As String
    Dim strPathPos As String = "\Pos"
    Dim strClaveRec, strClaveBas, strFiltro As String
    Dim strFilPos, strFilPlu, strFilAlm, strFilLoc, strFilFecha, strFiltroX As String
    Dim decPmi, decPreVta, decPorCto1, decPorCto2, decCtoMap As Decimal
    Dim decCtoMao, decCtoEqu, decCtoDir, decmanInt As Decimal
    Dim decUsoHer, decCtoInd, decCtoUni, decCtoRec, decPde As Decimal
    Dim decCto, decCtoBas, decFr As Decimal
    Dim intRec As Integer
    Dim bolExisteRec, bolExisteSuc As Boolean
    Dim strClavePos As String
    Dim strTPos, strCve, strNumAlm As String
    Dim strFecVta As String
    Dim strFechag As String
    Dim strPrm As String
    ''' <summary>
    ''' Key of the single OpePrm row read by Leer_FechaVta2 and Leer_LocAsignada.
    ''' </summary>
    Dim strClavePrm As String = "0001"
    Dim datFecVta As Date
    Dim intLoc, intHor As Integer
    ''' <summary>
    ''' Running sums shared between methods: decTotPlu and decTotVta carry one OpeVta key's
    ''' accumulated quantity and amount from Leer_PluVta to Grabar_PluVta, while decTotImp and the
    ''' other decTot values hold the grid footer totals.
    ''' </summary>
    Dim decSubPlu, decTotPlu, decSubVta, decTotVta, decSubImp, decTotImp, decTotPlus, decPlus, decDif, decPor, decCan, decVta As Decimal
    Dim decTotCto, decTotDif, decTotPor, decPluDif, decTotPluDif As Decimal
    Dim decAju, decTotAju, decTotIva As Decimal
    Dim decVtaBruta, decAjuSiva As Decimal
    Dim decTotCob, decTotVnc As Decimal
    Dim decTotBruta As Decimal
    Dim decNet, decMnu, decPlu, decPmn, decIva As Decimal
    Dim decVnc, decIvaVnc As Decimal
    Dim strFechaIni, strFechaFin As String
    Dim datFecha1, datFecha2 As Date
    Dim strFec1, strFec2, strFecha1, strFecha2, strFilSuc As String
    Dim claRegSeg As New claseRegistraSeguridad

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Order matters here: Leer_FechaVta2 sets datFecVta before the label shows it,
    ''' Inicializar_filtros sets the date pickers before the data is loaded, and Leer_LocAsignada
    ''' sets modNumLoc before it is copied into txtSuc.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        modClavePos = ""
        strPos = ""
        Msg_Error()
        Select Case mMet
            Case 0
                ' In mode 0, unless position 137 of modVecCom is "1", the form checks that a POS-B
                ' entry exists in the import folder and warns when it does not; bolExistePosb
                ' records the result. Mode 1 skips the check.
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If FileSystem.Dir(strPathOrder & "\POS-B") = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." & Chr(13) & Chr(13) &
                                    "Instale la Venta.", "Venta, no instalada", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bolExistePosb = False
                    Else
                        bolExistePosb = True
                    End If
                Else
                    bolExistePosb = True
                End If
            Case 1 : bolExistePosb = True
        End Select

        ' When modStaRep is 1 the Calculate button is hidden, leaving only viewing and printing.
        If modStaRep = 1 Then CalcularToolStripButton.Visible = False
        Leer_FechaVta2()
        Inicializar_filtros()
        grdCdx.CaptionText = "ANALISIS  DE  LA  VENTA  POR  DIA"
        lblFecVta.Text = datFecVta.ToShortDateString
        strFechag = Format(datFecVta.Date, "yyyyMMdd")
        Leer_LocAsignada()

        ' Full reload with no WHERE clause; date and branch narrowing happens afterwards in memory
        ' through davCdx.RowFilter.
        strCdx = "SELECT * FROM vwAnvTot ORDER BY aFec"
        Exhibe_Cdx()
        Exhibe_totales()

        ' The branch box is shown only when position 89 of modVecFac is "1". Assigning txtSuc.Text
        ' raises TextChanged, which reapplies the filter and the totals, so the grid opens limited
        ' to the assigned branch.
        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If

        ' Mode 1 runs unattended: it prints the report with the preset date range and closes
        ' before the form is sized or its logo loaded.
        Select Case mMet
            Case 0
            Case 1
                Imprimir_reporte()
                Me.Close()
        End Select

        Dim claLogo As claseLogoSierra

        ' Scales the form and the grid to mWidht and mHeight; mGrd must point at grdCdx before
        ' ResizeGrid runs.
        Dim clase_resizeBoton = New claseResizeForm
        clase_resizeBoton.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdCdx
        clase_resizeBoton.ResizeGrid()
        Me.CenterToScreen()

        claLogo = New claseLogoSierra()
        claLogo.clase_ExhibeLogo()

        ' A missing logo or icon is ignored so the form still opens.
        Try
            PicLogo.Image = claLogo.clase_picLogo1c
        Catch expLogo As Exception

        End Try

        Try
            Me.Icon = claLogo.clase_icon
        Catch expicono As Exception

        End Try

    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub

    ''' <summary>
    ''' Any change of either date re-filters the view and recomputes the footer; the picker values
    ''' set in Limite_Fechas also arrive here.
    ''' </summary>
    Private Sub dtpFechaIni_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaIni.ValueChanged
        Procesa_grid()
    End Sub

    Private Sub dtpFechaFin_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaFin.ValueChanged
        Procesa_grid()
    End Sub

    ''' <summary>
    ''' Rebinds the grid to davCdx after filtering. When the filter leaves no current row,
    ''' Exhibe_totales is not called and the labels keep their previous values.
    ''' </summary>
    Private Sub Procesa_grid()
        Ejecuta_Proceso()
        grdCdx.DataSource = davCdx

        If grdCdx.CurrentRowIndex <> -1 Then
            Exhibe_totales()
        End If
    End Sub
    ''' <summary>
    ''' Builds the RowFilter from the two date pickers, inclusive at both ends, plus a prefix match
    ''' on aNumSuc when txtSuc is not empty: for txtSuc 02 the filter ends with aNumSuc LIKE '02*'.
    ''' strFecha1 and strFecha2 get the same dates as eight-digit year-month-day text.
    ''' </summary>
    Private Sub Ejecuta_Proceso()
        'Leer valores de entrada
        strFecha1 = Format(dtpFechaIni.Value.Date, "yyyyMMdd")
        strFecha2 = Format(dtpFechaFin.Value.Date, "yyyyMMdd")

        strFilFecha = "(aFec >= " & PreparaStr(dtpFechaIni.Value.ToShortDateString) & " AND aFec <= " & PreparaStr(dtpFechaFin.Value.ToShortDateString) & ")"
        strFilSuc = "(aNumSuc LIKE " & PreparaStr(txtSuc.Text + "*") & ")"
        strFiltro = strFilFecha
        If txtSuc.Text <> "" Then strFiltro = strFiltro & " AND " & strFilSuc

        davCdx.RowFilter = strFiltro

    End Sub
    ''' <summary>
    ''' Sums the rows currently visible in davCdx by stepping the grid's current row through them,
    ''' so the grid must be bound to davCdx and ends positioned on the last row. aCan feeds
    ''' decTotPlus and aPlu feeds decTotPluDif. With no visible rows every total stays at zero.
    ''' </summary>
    Private Sub Calcular_decTotImp()
        intReg = CInt(davCdx.Count.ToString)
        decSubImp = 0
        decTotVnc = 0
        decTotImp = 0
        decTotCto = 0
        decTotPlus = 0
        decTotPluDif = 0
        decTotAju = 0
        decTotIva = 0

        If davCdx.Count > 0 Then
            For intI = 1 To intReg
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = davCdx.Item(grdCdx.CurrentRowIndex).Item("aNet")
                decVnc = davCdx.Item(grdCdx.CurrentRowIndex).Item("aVnc")
                decAju = davCdx.Item(grdCdx.CurrentRowIndex).Item("aAju")
                decIva = davCdx.Item(grdCdx.CurrentRowIndex).Item("aIva")
                decCto = davCdx.Item(grdCdx.CurrentRowIndex).Item("aCto")
                decPlus = davCdx.Item(grdCdx.CurrentRowIndex).Item("aCan")
                decPluDif = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPlu")

                decTotImp = decTotImp + decSubImp
                decTotVnc = decTotVnc + decVnc
                decTotAju = decTotAju + decAju
                decTotIva = decTotIva + decIva
                decTotCto = decTotCto + decCto
                decTotPlus = decTotPlus + decPlus
                decTotPluDif = decTotPluDif + decPluDif

            Next intI
        End If

        'Calcular utilidad total
        decTotDif = decTotImp - decTotCto

        ' Cost as a percentage of net, or its complement when position 167 of modVecCom is "1":
        ' cost 300 over net 1200 gives 25, or 75 with the flag. Zero net gives 0 instead of
        ' dividing by zero.
        If decTotImp = 0 Then
            decTotPor = 0
        Else
            decTotPor = (decTotCto / decTotImp) * 100
            If Mid(modVecCom, 167, 1) = "1" Then decTotPor = 100 - decTotPor
        End If

    End Sub

    ''' <summary>
    ''' Highlights the whole current row when the user clicks inside the grid.
    ''' </summary>
    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click

        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If

    End Sub

    ''' <summary>
    ''' Double-click hands the chosen row back to the caller through modClavePos and modClavePlu and
    ''' closes the form.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If

    End Sub
    Private Sub Asigna_campos()

        modClavePos = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPos").ToString.Trim
        modClavePlu = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPlu").ToString.Trim

    End Sub

    ''' <summary>
    ''' Runs strCdx into a fresh DataSet and replaces davCdx with that table's DefaultView, so any
    ''' RowFilter set earlier is gone until Ejecuta_Proceso runs again. The connection is closed and
    ''' disposed in Finally whether or not the fill worked. Print is enabled only when rows came
    ''' back, and Calcular_Porcentajes then fills the derived columns of every row.
    ''' </summary>
    Private Sub Exhibe_Cdx()
        Try

            dasCdx.Clear()

            'Definicion del query
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()

            dapCdx.SelectCommand = New SqlClient.SqlCommand(strCdx, cnnBDOpeCdx)
            dasCdx = New DataSet
            dapCdx.Fill(dasCdx, "tabCdx")

            'Se asigna el contenido del DataSet al DataTable 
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

        If davCdx.Count > 0 Then
            ImprimirToolStripButton1.Enabled = True
        Else
            ImprimirToolStripButton1.Enabled = False
        End If

        Calcular_Porcentajes()

    End Sub
    ''' <summary>
    ''' Fills derived columns of each row in the view, in memory only. The sums build on each other,
    ''' so their order matters: aNe2 = aNet + aVnc, aIvt = aIva + aIvn, aCot = aNe2 + aIvt, aBru =
    ''' aCot + aAju. With aNet 100, aVnc 10, aIva 16, aIvn 1.6 and aAju 5 this gives 110, 17.6,
    ''' 127.6 and 132.6. A row that fails, for instance on a null value, shows a message and the
    ''' loop goes on.
    ''' </summary>
    Private Sub Calcular_Porcentajes()
        For intJ = 0 To davCdx.Count - 1
            Try
                decVta = davCdx.Item(intJ).Item("aImp")
                decCto = davCdx.Item(intJ).Item("aCto")
                decMnu = davCdx.Item(intJ).Item("aMnu")
                decPlu = davCdx.Item(intJ).Item("aPlu")
                decAju = davCdx.Item(intJ).Item("aAju")
                decIva = davCdx.Item(intJ).Item("aIva")
                decNet = davCdx.Item(intJ).Item("aNet")

                davCdx.Item(intJ).Item("aDif") = davCdx.Item(intJ).Item("aNet") - davCdx.Item(intJ).Item("aCto")
                decAjuSiva = decAju / (1 + (modIva / 100))
                ' aPor follows the footer rule: cost over net times 100, turned into 100 minus it
                ' when position 167 of modVecCom is "1"; zero or negative net gives 0.
                If decNet <= 0 Then
                    decPor = 0
                Else
                    decPor = (decCto / decNet) * 100
                    If Mid(modVecCom, 167, 1) = "1" Then decPor = 100 - decPor
                End If

                ' aPmn is aPlu as a percentage of aMnu: 30 over 120 gives 25; zero aMnu gives 0.
                If decMnu = 0 Then
                    decPmn = 0
                Else
                    decPmn = (decPlu / decMnu) * 100
                End If

                davCdx.Item(intJ).Item("aPor") = decPor
                davCdx.Item(intJ).Item("aPmn") = decPmn
                davCdx.Item(intJ).Item("aNe2") = davCdx.Item(intJ).Item("aNet") + davCdx.Item(intJ).Item("aVnc")
                davCdx.Item(intJ).Item("aIvt") = davCdx.Item(intJ).Item("aIva") + davCdx.Item(intJ).Item("aIvn")
                davCdx.Item(intJ).Item("aCot") = davCdx.Item(intJ).Item("aNe2") + davCdx.Item(intJ).Item("aIvt")
                davCdx.Item(intJ).Item("aBru") = davCdx.Item(intJ).Item("aCot") + davCdx.Item(intJ).Item("aAju")


            Catch ExCalPor As Exception
                MessageBox.Show(ExCalPor.Message.ToString)
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Recomputes the grid totals first, then reloads vwVnc into davVnc, and only after that folds
    ''' the VAT of the aVnc total into decTotIva and builds the derived figures.
    ''' </summary>
    Private Sub Exhibe_totales()
        Calcular_decTotImp()
        Leer_Vnc()
        ' With modIvi "1" the VAT is taken out of decTotVnc, e.g. 116 at 16% gives 116 − 100 = 16.
        ' Otherwise it is added on top of decTotVnc, e.g. 100 × 0.16 = 16.
        If modIvi = "1" Then
            decIvaVnc = decTotVnc - (decTotVnc / (1 + (modIva / 100)))
            decVnc = decTotVnc - decIvaVnc
        Else
            decIvaVnc = decTotVnc * (modIva / 100)
            decVnc = decTotVnc
        End If
        ' Example with modIvi "1" at 16%: decTotImp 1000, decTotIva 160, decTotVnc 232 and
        ' decTotAju 20 give decIvaVnc 32, decVnc 200, decTotIva 192, decTotCob 1392 and
        ' decVtaBruta 1412.
        decTotIva = decTotIva + decIvaVnc

        decVtaBruta = decTotImp + decTotAju + decTotIva + decVnc

        decTotCob = decTotImp + decTotIva + decVnc
        decTotBruta = decTotCob + decTotAju

        ' lblVnc shows decTotVnc as summed from the rows, while lblNetVnc adds the VAT-free decVnc
        ' to net sales.
        lblNeta.Text = Format(decTotImp, "#,##0.00")
        lblVnc.Text = Format(decTotVnc, "#,##0.00")
        lblNetVnc.Text = Format(decTotImp + decVnc, "#,##0.00")
        lblIva.Text = Format(decTotIva, "#,##0.00")
        lblCob.Text = Format(decTotCob, "#,##0.00")
        lblAju.Text = Format(decTotAju, "#,##0.00")
        lblBruta.Text = Format(decVtaBruta, "#,##0.00")

        lblPlus.Text = Format(decTotPlus, "#,##0")
        lblTot.Text = davCdx.Count.ToString
        ' Cost is shown with four decimals, the percentage with one.
        lblCto.Text = Format(decTotCto, "#,##0.0000")
        lblDif.Text = Format(decTotDif, "#,##0.00")
        lblPor.Text = Format(decTotPor, "##0.0")

        lblBruta.Text = Format(decVtaBruta, "#,##0.00")

    End Sub

    ''' <summary>
    ''' Runs whatever query the caller left in strPlus and exposes the result as davPlus, so strPlus
    ''' must be set first.
    ''' </summary>
    Private Sub Cargar_plus()
        'Se cargan las Plus
        Try

            dasPlus.Clear()

            'Definicion del query
            cnnBDOpePlus.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlus.Open()

            dapPlus.SelectCommand = New SqlClient.SqlCommand(strPlus, cnnBDOpePlus)
            dasPlus = New DataSet
            dapPlus.Fill(dasPlus, "tabPlus")

            'Se asigna el contenido del DataSet al DataTable 
            datPlus = dasPlus.Tables("tabPlus")

            If Not dasPlus Is Nothing Then
                davPlus = New DataView
                davPlus = dasPlus.Tables("tabPlus").DefaultView

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            'Se cierran las conexiones para evitar errores
            dapPlus.Dispose()
            dasPlus.Dispose()
            cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Loads every row of vwPos into davPos on its own connection, closed in Finally.
    ''' </summary>
    Private Sub Cargar_Pos()
        Try

            dasPos.Clear()

            'Definicion del query
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            cnnBDOpePos.Open()
            strPos = "SELECT * FROM vwPos "
            dapPos.SelectCommand = New SqlClient.SqlCommand(strPos, cnnBDOpePos)

            dasPos = New DataSet
            dapPos.Fill(dasPos, "tabPos")
            'Se asigna el contenido del DataSet al DataTable 
            datPos = dasPos.Tables("tabPos")

            If Not dasPos Is Nothing Then
                davPos = New DataView
                davPos = dasPos.Tables("tabPos").DefaultView

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            'Se cierran las conexiones para evitar errores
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

    ''' <summary>
    ''' Rejects an empty description or one that starts with a space, beeping and flagging txtDesc;
    ''' a valid value clears the flag.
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
    ''' Turns text into a quoted literal for SQL or RowFilter text: quotes are doubled, then the
    ''' value is trimmed and wrapped, so it's becomes 'it''s'. Blank input becomes the bare word
    ''' NULL.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            Return "'" + strValor.Trim + "'"
        End If
    End Function

    ''' <summary>
    ''' Used for every SqlParameter in this form, so blank keys and values reach the database as
    ''' NULL.
    ''' </summary>
    Private Function ValorParam(ByVal strValor As String) As Object
        'Valor de un parametro: NULL si esta vacio, si no el texto sin espacios
        If strValor.Trim = "" Then
            Return DBNull.Value
        Else
            Return strValor.Trim
        End If
    End Function

    ''' <summary>
    ''' intMensaje 1 asks for delete confirmation and leaves the answer in Respuesta; 2 only tells
    ''' the user the record is related; other values show nothing.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        'Exhibir msg para saber si quiere borrar el registro
        Select Case intMensaje
            Case 1 : Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            Case 2 : MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select
    End Sub

    ''' <summary>
    ''' Empties OpeIar2 through Actualiza_datosOpe, which opens cnnBDOpe itself, so cnnBDOpe must be
    ''' closed when this is called.
    ''' </summary>
    Private Sub Borrar_TabRefTot()
        Try
            'Borrar los datos de operación
            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Runs strDatos with the given parameters on cnnBDOpe, which the caller must have opened; this
    ''' method neither opens nor closes it. A failure is shown and swallowed, so the caller carries
    ''' on.
    ''' </summary>
    Private Sub Actualiza_datos2(ByVal ParamArray parametros() As SqlClient.SqlParameter)
        'Actualizamos datos
        Try
            cmdDatos = New SqlClient.SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.Parameters.AddRange(parametros)
            cmdDatos.ExecuteNonQuery()
        Catch expUpd As Exception
            MessageBox.Show(expUpd.Message)
        Finally
            cmdDatos.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Strips every single quote and trims; blank input gives the text NULL.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String
        'Funcion que elimina la comilla de un codigo o valor capturado
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "")
            Return strValor.Trim
        End If
    End Function
    ''' <summary>
    ''' Opens cnnBDOpe, runs strDatos without parameters and closes it again. Because it opens the
    ''' connection itself it must run while cnnBDOpe is closed, which is why Calcular_Ventas calls
    ''' Borrar_Ventas before opening it.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        'Actualizamos datos
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            cmdDatos = New SqlClient.SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch expUpd As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Costs each grid row from its recipe. The recipe key is 5 followed by aPlu, so aPlu 123 gives
    ''' 5123. Both recipe connections stay open for the whole loop because Leer_Rec and
    ''' Calcular_CostoUnitarioReceta use them without opening them. Results go to the DataSet rows
    ''' only, not to the database.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()
        'Efectuar el calculo de utilidad para cada registro
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()

        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()

        ' Walks every row of the table by index, whatever filter the view has, so rows hidden by
        ' the current filter are costed as well.
        For intI = 0 To dasCdx.Tables("tabCdx").Rows.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                strClaveRec = "5" & dr1.Item("aPlu")
                decCan = dr1.Item("aCan")
                decVta = dr1.Item("aImp")

                ' Leer_Rec must come first: it sets decPmi, the percentage
                ' Calcular_CostoUnitarioReceta applies to decCtoMao.
                Leer_Rec()

                ' The buckets are zeroed here because Calcular_CostoUnitarioReceta only adds to
                ' them; without this each row would carry the previous row's costs.
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0

                Calcular_CostoUnitarioReceta()
                ' Example: decCtoUni 17.6 and aCan 3 give aCto 52.8; with aImp 100, aDif is 47.2
                ' and aPor 52.8. These replace the aNet-based aDif and aPor set earlier by
                ' Calcular_Porcentajes, and aPor here is not turned into its complement by the
                ' modVecCom flag.
                dr1.Item("aCto") = decCtoUni * decCan
                dr1.Item("aDif") = decVta - (decCtoUni * decCan)

                If dr1.Item("aImp") = 0 Then
                    dr1.Item("aPor") = 0
                Else
                    dr1.Item("aPor") = (dr1.Item("aCto") / dr1.Item("aImp")) * 100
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
    ''' Looks up the recipe in OpeRec by strClaveRec on the already open cnnBDOpeRec and reads
    ''' ordinals 10 to 13; a value that cannot be read as Decimal becomes 0. decPmi is reset first
    ''' so a missing recipe adds no percentage cost, while decPreVta, decPorCto1 and decPorCto2 keep
    ''' whatever they held before.
    ''' </summary>
    Private Sub Leer_Rec()
        Try
            bolExisteRec = False
            decPmi = 0

            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = @Cve"
            cmdRec = New SqlClient.SqlCommand(strRec, cnnBDOpeRec)
            cmdRec.Parameters.AddWithValue("@Cve", ValorParam(strClaveRec))
            dapRec.SelectCommand = New SqlClient.SqlCommand(strRec, cnnBDOpeRec)
            darRec = cmdRec.ExecuteReader()
            If darRec.HasRows = True Then
                If darRec.Read() = True Then
                    Try
                        decPmi = darRec.GetDecimal(10)
                    Catch
                        decPmi = Nothing
                    End Try
                    Try
                        decPreVta = darRec.GetDecimal(11)
                    Catch
                        decPreVta = Nothing
                    End Try
                    Try
                        decPorCto1 = darRec.GetDecimal(12)
                    Catch
                        decPorCto1 = Nothing
                    End Try
                    Try
                        decPorCto2 = darRec.GetDecimal(13)
                    Catch
                        decPorCto2 = Nothing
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
    ''' Loads vwVnc into davVnc with its own connection, closed in Finally.
    ''' </summary>
    Private Sub Leer_Vnc()
        Try

            dasVnc.Clear()

            'Definicion del query
            cnnBDOpeVnc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeVnc.Open()
            strVnc = "SELECT * FROM vwVnc"
            dapVnc.SelectCommand = New SqlClient.SqlCommand(strVnc, cnnBDOpeVnc)
            dasVnc = New DataSet
            dapVnc.Fill(dasVnc, "tabVnc")
            'Se asigna el contenido del DataSet al DataTable 
            datVnc = dasVnc.Tables("tabVnc")

            If Not dasVnc Is Nothing Then
                davVnc = New DataView
                davVnc = dasVnc.Tables("tabVnc").DefaultView

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            'Se cierran las conexiones para evitar errores
            dapVnc.Dispose()
            dasVnc.Dispose()
            cnnBDOpeVnc.Close()
            cnnBDOpeVnc.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Reads the recipe's components from vwCdx on the open cnnBDOpeCdxPru and adds each one's cost
    ''' by the first digit of aIns: 0, 1 or 4 to decCtoMap, 2 to decCtoMao, 3 to decCtoEqu; other
    ''' digits add nothing. The caller must zero those three beforehand.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()
        Try
            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = @Cve"
            dapCdxPru.SelectCommand = New SqlClient.SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            dapCdxPru.SelectCommand.Parameters.AddWithValue("@Cve", ValorParam(strClaveRec))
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
                        Try
                            ' A null aPde becomes 0, so the quantity is not raised.
                            decPde = dr2.Item("aPde")
                        Catch expPde As Exception
                            decPde = Nothing
                        End Try

                        ' Components whose aIns starts with 4 take their unit cost from claCtoBas
                        ' divided by the factor Leer_decFr reads, 1 when none is found; since the
                        ' first digit is 4 here, the Select below always adds to decCtoMap.
                        If Mid(dr2.Item("aIns"), 1, 1) = "4" Then
                            strClaveBas = dr2.Item("aIns")
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            decFr = 1
                            Leer_decFr()

                            ' Quantity aVol raised by aPde percent, times unit cost: aVol 2, aPde
                            ' 10 and a unit cost of 5 give 2 × 1.1 × 5 = 11.
                            decCto = (dr2.Item("aVol") * (1 + (decPde / 100))) * (decCtoBas / decFr)

                            Select Case Val(Mid(dr2.Item("aIns"), 1, 1))
                                Case 0, 1, 4 : decCtoMap = decCtoMap + decCto
                                Case 2 : decCtoMao = decCtoMao + decCto
                                Case 3 : decCtoEqu = decCtoEqu + decCto
                            End Select
                        Else
                            Try
                                ' Other components use aPan as unit cost; a row whose values
                                ' cannot be converted is skipped silently and adds nothing.
                                decCto = (dr2.Item("aVol") * (1 + (decPde / 100))) * dr2.Item("aPan")
                                Select Case Val(Mid(dr2.Item("aIns"), 1, 1))
                                    Case 0, 1, 4 : decCtoMap = decCtoMap + decCto
                                    Case 2 : decCtoMao = decCtoMao + decCto
                                    Case 3 : decCtoEqu = decCtoEqu + decCto
                                End Select
                            Catch
                            End Try
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message.ToString())
                    End Try

                Next

                ' decCtoUni adds three percentage charges to the direct cost: decPmi and
                ' modDecUsoHer percent of decCtoMao and modDecInd percent of decCtoMap. With
                ' decCtoMap 10, decCtoMao 4, decCtoEqu 1, decPmi 5, modDecUsoHer 10 and modDecInd
                ' 20: 15 + 0.2 + 0.4 + 2 = 17.6.
                decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                decmanInt = decCtoMao * (decPmi / 100)
                decUsoHer = decCtoMao * (modDecUsoHer / 100)
                decCtoInd = decCtoMap * (modDecInd / 100)
                decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decmanInt + decUsoHer + decCtoInd

            End If

        Catch expCdxPru As Exception
            MessageBox.Show(expCdxPru.Message.ToString())
        Finally
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads ordinal 9 of the OpeBas row for strClaveBas into decFr. The caller sets decFr to 1
    ''' first, so a missing row leaves 1, and an unreadable value also gives 1. cnnBDOpe is opened
    ''' and closed on every call.
    ''' </summary>
    Private Sub Leer_decFr()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = @Cve"
            cmdBas = New SqlClient.SqlCommand(strBas, cnnBDOpe)
            cmdBas.Parameters.AddWithValue("@Cve", ValorParam(strClaveBas))
            dapBas.SelectCommand = New SqlClient.SqlCommand(strBas, cnnBDOpe)
            darBas = cmdBas.ExecuteReader()
            If darBas.HasRows = True Then
                If darBas.Read() = True Then
                    Try
                        decFr = darBas.GetDecimal(9)
                    Catch expFr As Exception
                        decFr = 1
                    End Try
                End If
            End If
        Catch exBas As Exception
            MessageBox.Show(exBas.Message.ToString())
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Finds the OpeIar row for strClave on cnnBDOpeIar, which Calcular_Ventas keeps open, and
    ''' takes ordinal 3 into strNumAlm; "001" is kept when the row is missing or the value
    ''' unreadable.
    ''' </summary>
    Private Sub Leer_TabRef()
        Try
            strNumAlm = "001"
            bolExisteIar = False

            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = @Cve"
            cmdIar = New SqlClient.SqlCommand(strIar, cnnBDOpeIar)
            cmdIar.Parameters.AddWithValue("@Cve", ValorParam(strClave))
            dapIar.SelectCommand = New SqlClient.SqlCommand(strIar, cnnBDOpeIar)
            darIar = cmdIar.ExecuteReader()
            If darIar.HasRows = True Then
                If darIar.Read() = True Then
                    Try
                        strNumAlm = darIar.GetString(3)
                    Catch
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
    ''' Inserts into OpeIar2 strClave, strClavePos, strClaveRec and the first one, two and three
    ''' characters of strClaveRec; for 5123 these are 5, 51 and 512. cnnBDOpe must be open, since
    ''' Actualiza_datos2 does not open it.
    ''' </summary>
    Private Sub Grabar_plu()
        'Grabar registro
        Try
            strPos = "INSERT INTO OpeIar2 VALUES (@Cve,@Pos,@Rec,@Rec1,@Rec2,@Rec3)"
            dapPos.InsertCommand = New SqlClient.SqlCommand(strPos, cnnBDOpe)
            strDatos = strPos
            Actualiza_datos2(New SqlClient.SqlParameter("@Cve", ValorParam(strClave)),
                             New SqlClient.SqlParameter("@Pos", ValorParam(strClavePos)),
                             New SqlClient.SqlParameter("@Rec", ValorParam(strClaveRec)),
                             New SqlClient.SqlParameter("@Rec1", ValorParam(Mid(strClaveRec, 1, 1))),
                             New SqlClient.SqlParameter("@Rec2", ValorParam(Mid(strClaveRec, 1, 2))),
                             New SqlClient.SqlParameter("@Rec3", ValorParam(Mid(strClaveRec, 1, 3))))
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPos.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds OpeVta from the Order1.que file and does nothing when the file is absent. OpeVta is
    ''' emptied first while cnnBDOpe is still closed, then the three connections used by
    ''' Leer_TabRef, Leer_PluVta and Grabar_PluVta are opened for the whole read and closed in
    ''' Finally, along with the file.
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

            While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                ' Only lines with 1 at column 9 are used; of those, lines with V at column 30 or 9
                ' at column 31 are skipped. Columns 31 to 35 hold the item number.
                If Mid(strLinea, 9, 1) = "1" Then
                    If Mid(strLinea, 30, 1) <> "V" Then
                        If Mid(strLinea, 31, 1) <> "9" Then
                            strNumPlu = Mid(strLinea, 31, 5)
                            Try
                                Try   'Obtiene el local
                                    strLocal = Mid(strLinea, 111, 1)
                                Catch
                                    strLocal = "1"
                                End Try
                                ' Text comparison: a blank or non-digit location becomes "1".
                                If strLocal < "1" Or strLocal > "9" Then strLocal = "1"

                                Try
                                    strTPos = Mid(strLinea, 17, 2)
                                Catch
                                    strTPos = "1"
                                End Try
                                ' Also a text comparison: any code outside "01" to "09", such as
                                ' "12" or two blanks, becomes "05".
                                If strTPos < "01" Or strTPos > "09" Then strTPos = "05"

                                ' When column 66 holds a decimal point, quantity is the eight
                                ' characters from column 61; otherwise it is the single digit at
                                ' column 29. Val stops at the first character it cannot read, so a
                                ' malformed field gives a partial number or 0 rather than an
                                ' error.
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

                                ' Amount is the eight characters starting at column 70.
                                decSubVta = Val(Mid(strLinea, 70, 8))

                                ' A line with m at column 80 is recorded only if column 45 also
                                ' holds m; all other lines are recorded.
                                If Mid(strLinea, 80, 1) = "m" Then
                                    If Mid(strLinea, 45, 1) = "m" Then
                                        Crear_PluVta()
                                    End If
                                Else
                                    Crear_PluVta()
                                End If

                            Catch expPlU As Exception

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
    ''' The key is position code plus item number, so 05 and 00123 give 0500123. The totals are
    ''' zeroed, Leer_PluVta loads what is already stored for that key, this line's figures are added
    ''' and Grabar_PluVta writes the sum back, so repeated lines for one key accumulate: quantities
    ''' 2 and 3 end as 5.
    ''' </summary>
    Private Sub Crear_PluVta()

        'Definir la clave de alimento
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
    ''' Deletes all of OpeVta so the import starts from an empty table.
    ''' </summary>
    Private Sub Borrar_Ventas()
        Try
            'Borrar los datos de operación
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Counts the file's lines into intReg and intMax and takes six characters from column 41 of
    ''' the first line as the sale date. An unreadable file leaves the count at 0.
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
        Catch
        Finally
            FileClose(1)
        End Try

        intMax = intReg

        Try
            ' Characters 1 and 2 are passed to DateSerial as the month, 3 and 4 as the day and 5
            ' and 6 as the year; any failure falls back to today.
            datFecVta = DateSerial(CInt(Val(Mid(strFecVta, 5, 2))), CInt(Val(Mid(strFecVta, 1, 2))), CInt(Val(Mid(strFecVta, 3, 2))))
        Catch
            datFecVta = Today
        End Try

    End Sub
    ''' <summary>
    ''' Reads the stored quantity and amount, ordinals 5 and 6, for strCve on cnnBDOpePlu, which
    ''' must be open. bolExistePlu tells Grabar_PluVta whether to update or insert; with no row the
    ''' totals stay at the zero Crear_PluVta set.
    ''' </summary>
    Private Sub Leer_PluVta()

        Try
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = @Cve"
            cmdPlu = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Cve", ValorParam(strCve))
            dapPlu.SelectCommand = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader()
            If darPlu.HasRows = True Then
                If darPlu.Read() = True Then
                    Try
                        decTotPlu = darPlu.GetDecimal(5)
                    Catch
                        decTotPlu = Nothing
                    End Try
                    Try
                        decTotVta = darPlu.GetDecimal(6)
                    Catch
                        decTotVta = Nothing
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
    ''' Updates quantity and amount of an existing key, or inserts a full row with position code,
    ''' item, location, the strNumAlm found by Leer_TabRef and modNumLoc as branch. Both decimals
    ''' are passed as text through CStr.
    ''' </summary>
    Private Sub Grabar_PluVta()
        'Grabar venta
        Try
            Dim parCdc() As SqlClient.SqlParameter

            If bolExistePlu = True Then
                strCdc = "UPDATE OpeVta SET OpeVta_Can = @Can ,OpeVta_Imp = @Imp WHERE OpeVta_Cve = @Cve"
                dapCdc.UpdateCommand = New SqlClient.SqlCommand(strCdc, cnnBDOpe)
                parCdc = New SqlClient.SqlParameter() {
                    New SqlClient.SqlParameter("@Can", ValorParam(CStr(decTotPlu))),
                    New SqlClient.SqlParameter("@Imp", ValorParam(CStr(decTotVta))),
                    New SqlClient.SqlParameter("@Cve", ValorParam(strCve))}
            Else

                strCdc = "INSERT INTO OpeVta VALUES (@Cve,@TPos,@Plu,@Loc,@Alm,@Can,@Imp,@Suc)"
                dapCdc.InsertCommand = New SqlClient.SqlCommand(strCdc, cnnBDOpe)
                parCdc = New SqlClient.SqlParameter() {
                    New SqlClient.SqlParameter("@Cve", ValorParam(strCve)),
                    New SqlClient.SqlParameter("@TPos", ValorParam(strTPos)),
                    New SqlClient.SqlParameter("@Plu", ValorParam(strNumPlu)),
                    New SqlClient.SqlParameter("@Loc", ValorParam(strLocal)),
                    New SqlClient.SqlParameter("@Alm", ValorParam(strNumAlm)),
                    New SqlClient.SqlParameter("@Can", ValorParam(CStr(decTotPlu))),
                    New SqlClient.SqlParameter("@Imp", ValorParam(CStr(decTotVta))),
                    New SqlClient.SqlParameter("@Suc", ValorParam(modNumLoc))}
            End If

            strDatos = strCdc
            Actualiza_datos2(parCdc)

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Sets datFecVta from ordinal 68 of the OpePrm row keyed by strClavePrm; today's date is kept
    ''' when the row is missing or the value is not a date.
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
                If darOpe.Read() = True Then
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
    ''' Bounds the start picker to the earliest and latest OpeAnv_Fec and presets both pickers to
    ''' that span; an empty table or failed query gives today for either end. The modAno year limits
    ''' set first are then replaced.
    ''' </summary>
    Private Sub Limite_Fechas()
        'Leer primer y última fecha de operación
        Try
            cnnBDOpeFec.ConnectionString = modstrcnnBDOpe
            cnnBDOpeFec.Open()
            dtpFechaIni.MinDate = DateSerial(modAno, "01", "01")
            dtpFechaIni.MaxDate = DateSerial(modAno, "12", "31")
            strFec = "SELECT MIN(OpeAnv_Fec) FROM OpeAnv"
            cmdFec = New SqlClient.SqlCommand(strFec, cnnBDOpeFec)
            Try
                datFecha1 = CType(cmdFec.ExecuteScalar(), Date)
            Catch ex As Exception
                datFecha1 = Today
            End Try

            strFec = "SELECT MAX(OpeAnv_Fec) FROM OpeAnv"
            cmdFec = New SqlClient.SqlCommand(strFec, cnnBDOpeFec)
            Try
                datFecha2 = CType(cmdFec.ExecuteScalar(), Date)
            Catch ex As Exception
                datFecha2 = Today
            End Try

            ' MinDate is widened first because a DateTimePicker rejects a MaxDate below its
            ' MinDate; after that MaxDate and then MinDate can take the data range whatever the
            ' year limits were.
            dtpFechaIni.MinDate = DateTimePicker.MinimumDateTime
            dtpFechaIni.MaxDate = datFecha2
            dtpFechaIni.MinDate = datFecha1
            ' Setting the Text of each picker raises ValueChanged, which re-filters the grid.
            dtpFechaIni.Text = datFecha1.ToShortDateString
            dtpFechaFin.Text = datFecha2.ToShortDateString
        Catch
        Finally
            cnnBDOpeFec.Close()
            cnnBDOpeFec.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Clears the branch filter and its name and error mark, then sets the date range.
    ''' </summary>
    Private Sub Inicializar_filtros()
        txtSuc.Text = ""

        mNumLocF = ""
        mNomLocF = ""

        ErrorProv.SetError(txtSuc, "")
        Limite_Fechas()

    End Sub
    ''' <summary>
    ''' Once the box holds MaxLength characters the branch is looked up in OpeSuc and flagged if
    ''' unknown, and focus moves to the start date. The grid is re-filtered on every change, even
    ''' partial input, since the filter is a prefix match.
    ''' </summary>
    Private Sub txtSuc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSuc.TextChanged
        If Len(txtSuc.Text) = txtSuc.MaxLength Then
            mNumLocF = txtSuc.Text
            Leer_Suc()

            If bolExisteSuc = False Then
                Beep()
                ErrorProv.SetError(txtSuc, "No existe sucursal")
            Else
                ErrorProv.SetError(txtSuc, "")
            End If

            dtpFechaIni.Focus()
        End If

        Procesa_grid()

    End Sub

    ''' <summary>
    ''' Down or Enter left-pads the branch with zeros to three characters: 7 becomes 007.
    ''' </summary>
    Private Sub txtSuc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSuc.KeyDown
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Enter Then
            txtSuc.Text = StrDup(3 - Len(txtSuc.Text.Trim), "0") & txtSuc.Text.Trim
        End If
    End Sub

    ''' <summary>
    ''' Enter, Tab and Escape are swallowed; digits and control keys such as Backspace are passed
    ''' on; every other character is blocked.
    ''' </summary>
    Private Sub txtSuc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSuc.KeyPress

        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Or e.KeyChar = Chr(27) Then 'Chr(9) es la tecla del tabulador
            e.Handled = True '¿Bloque esa tecla? 
        ElseIf Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) = True Then
            Me.OnKeyPress(e)
        Else

            e.Handled = True '¿Bloque esa tecla? 

        End If

    End Sub
    ''' <summary>
    ''' Sets bolExisteSuc and mNomLocF from the OpeSuc row whose key equals txtSuc.Text; a name that
    ''' cannot be read becomes empty.
    ''' </summary>
    Private Sub Leer_Suc()
        Try
            bolExisteSuc = False

            cnnBDLoc.ConnectionString = modstrcnnBDOpe
            cnnBDLoc.Open()

            strLoc = "SELECT * FROM OpeSuc WHERE OpeSuc_Cve = @Cve"
            cmdLoc = New SqlClient.SqlCommand(strLoc, cnnBDLoc)
            cmdLoc.Parameters.AddWithValue("@Cve", ValorParam(txtSuc.Text))
            dapLoc.SelectCommand = New SqlClient.SqlCommand(strLoc, cnnBDLoc)
            darLoc = cmdLoc.ExecuteReader()
            If darLoc.HasRows = True Then
                If darLoc.Read() = True Then
                    Try
                        mNomLocF = darLoc.GetString(1).Trim
                    Catch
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
            If darLoc IsNot Nothing Then darLoc.Close()
            cnnBDLoc.Close()
            cnnBDLoc.Dispose()


        End Try

    End Sub

    ''' <summary>
    ''' Opens the location picker modally; when it leaves a number in modNumLoc, that number fills
    ''' txtSuc, which re-filters the grid, and becomes the branch shown in report headings.
    ''' </summary>
    Private Sub ConsultarLocalizacionesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConsultarLocalizacionesToolStripMenuItem.Click

        Cursor.Current = Cursors.WaitCursor

        Dim mLoc = New frmIar_ConsultarLoc()
        mLoc.ShowDialog()

        If modNumLoc <> "" Then
            txtSuc.Text = modNumLoc

            mNumLocF = modNumLoc
            mNomLocF = modNomLoc
        End If
        Cursor.Current = Cursors.Default

    End Sub
    ''' <summary>
    ''' Sets modNumLoc from ordinal 119 of the OpePrm row, "000" when unreadable, and modNomLoc from
    ''' ordinal 120, empty when unreadable.
    ''' </summary>
    Private Sub Leer_LocAsignada()
        'Leer la localizacion asignada al usuario
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader()
            If darOpe.HasRows = True Then
                If darOpe.Read() = True Then
                    Try
                        mstrLoc = darOpe.GetString(119).Trim
                    Catch
                        mstrLoc = "000"
                    End Try
                    modNumLoc = mstrLoc
                    Try
                        modNomLoc = darOpe.GetString(120).Trim
                    Catch
                        modNomLoc = ""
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
    ''' Hands the report form its inputs through module variables: heading text, modFiltros, footer
    ''' totals, modRep 21 and davCdx itself, so the report shows the same filtered rows as the grid.
    ''' modFecVta is first set from datFecVta and then overwritten with the picker range.
    ''' </summary>
    Private Sub Imprimir_reporte()
        Cursor.Current = Cursors.WaitCursor
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString

        'Definir parámetros de imprresión
        strFec1 = Format(dtpFechaIni.Value.Date, "yyyyMMdd").ToString
        strFec2 = Format(dtpFechaFin.Value.Date, "yyyyMMdd").ToString
        modFecVta = "Del " & dtpFechaIni.Value.ToShortDateString & " al " & dtpFechaFin.Value.ToShortDateString

        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        modFiltros = modFiltros & "   - VENTA TOTAL "
        If Mid(modVecFac, 89, 1) = "1" Then
            modFiltros = modFiltros & "   -   " & mNumLocF & " " & mNomLocF
        End If

        modPorc = decTotPor

        ' modAju is parsed back from the label text, so it carries the label's two-decimal
        ' rounding.
        modAju = CDec(Me.lblAju.Text)
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc

        modRep = 21
        modDataView = davCdx

        Dim frm = New frmIar_ImpReportes()
        ' The report form opens minimized on this path, which Load uses for unattended printing.
        frm.WindowState = FormWindowState.Minimized
        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If

        frm.ShowDialog()

        ' The report run is recorded through Registra_seguridad with type R and the filters in the
        ' activity text.
        strTipo = "R"
        strActividad = "Reporte: Analisis de la venta diaria total.  -  " & modFiltros
        Registra_seguridad()

        Cursor.Current = Cursors.Default

        ' Size and logo are applied here too because in mode 1 Load calls this before reaching its
        ' own sizing and then closes.
        Dim clase_resizeBoton = New claseResizeForm
        clase_resizeBoton.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdCdx
        clase_resizeBoton.ResizeGrid()
        Me.CenterToScreen()

        Dim claLogo As New claseLogoSierra()
        claLogo.clase_ExhibeLogo()

        Try
            PicLogo.Image = claLogo.clase_picLogo1c
        Catch expLogo As Exception

        End Try

        Try
            Me.Icon = claLogo.clase_icon
        Catch expicono As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reloads vwAnvTot. Exhibe_Cdx leaves a new unfiltered view; the filter comes back only if
    ''' assigning txtSuc.Text actually changes the text and so raises TextChanged.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        'Obtener nuevos datos del servidor
        Cursor.Current = Cursors.WaitCursor

        strCdx = "SELECT * FROM vwAnvTot ORDER BY aFec"
        Exhibe_Cdx()
        If Mid(modVecFac, 89, 1) = "1" Then
            txtSuc.Enabled = True
            txtSuc.Text = modNumLoc
        Else
            txtSuc.Enabled = False
            txtSuc.Text = ""
        End If

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Order: import the file into OpeVta, reload the view, re-filter explicitly because assigning
    ''' the same branch text raises no TextChanged, cost every table row, then total the visible
    ''' rows with the new costs.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        Calcular_Ventas()
        strCdx = "SELECT * FROM vwAnvTot ORDER BY aFec"
        Exhibe_Cdx()
        If Mid(modVecFac, 89, 1) = "1" Then
            txtSuc.Enabled = True
            txtSuc.Text = modNumLoc
        Else
            txtSuc.Enabled = False
            txtSuc.Text = ""
        End If
        Ejecuta_Proceso()

        Calcular_CostoDeVenta()
        Exhibe_totales()

    End Sub

    ''' <summary>
    ''' Same hand-off as Imprimir_reporte, with the report form shown normally and no resizing
    ''' afterwards.
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        Cursor.Current = Cursors.WaitCursor
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString

        'Definir parámetros de imprresión
        strFec1 = Format(dtpFechaIni.Value.Date, "yyyyMMdd").ToString
        strFec2 = Format(dtpFechaFin.Value.Date, "yyyyMMdd").ToString
        modFecVta = "Del " & dtpFechaIni.Value.ToShortDateString & " al " & dtpFechaFin.Value.ToShortDateString

        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        modFiltros = modFiltros & "   - VENTA TOTAL "
        If Mid(modVecFac, 89, 1) = "1" Then
            modFiltros = modFiltros & "   -   " & mNumLocF & " " & mNomLocF
        End If

        modPorc = decTotPor

        modAju = CDec(Me.lblAju.Text)
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc

        modRep = 21
        modDataView = davCdx

        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If

        Dim frm = New frmIar_ImpReportes()
        frm.ShowDialog()

        strTipo = "R"
        strActividad = "Reporte: Analisis de la venta diaria total.  -  " & modFiltros
        Registra_seguridad()

        Cursor.Current = Cursors.Default

    End Sub
End Class
End Namespace
