' Shows an annual sales analysis by month from vwAnvAnuTot2 in grdCdx, filtered by branch number,
' with totals and a printable report, and can rebuild sales data from a text file. Exhibe_Cdx
' loads tabCdx from strCdx, Calcular_Porcentajes fills derived columns in its rows, and
' Exhibe_totales sums the filtered view and adds the vwVnc amounts; that order holds wherever the
' grid is reloaded. The calculate button first runs Calcular_Ventas, which deletes OpeVta and
' refills it line by line from Order1.que, then recosts each grid row from its recipe ingredients.
' Methods pass values through many form-level fields and module fields such as modNumLoc, so each
' helper expects the fields its caller set, and several expect their connection already open.
Imports System.data.SqlClient
Namespace JalnoLor
Public Class frmIar_CalcAnvAnuTot
    Dim claExhibeLogo As New claseExhibeLogo
    'Declara conecciones para conectar con la base de datos
    Dim cnnBDOpe As New SqlConnection
    ''' <summary>
    ''' Each connection is opened and closed by the method that uses it, but Calcular_Ventas and
    ''' Calcular_CostoDeVenta open some of them up front and the helpers they call (Leer_TabRef,
    ''' Leer_PluVta, Leer_Rec, Actualiza_datos2) only run commands on them, so those helpers need
    ''' their connection already open.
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
    'Declara variables para archivo OpePos
    Dim dapPos As New SqlDataAdapter
    Dim cmdPos As New SqlCommand()
    Dim darPos As SqlDataReader
    Dim dasPos As New DataSet()
    Dim strPos As String
    Dim davPos As New DataView
    Dim datPos As New DataTable
    'Declara variables para archivo OpeFec
    Dim dapFec As New SqlDataAdapter
    Dim dasFec As New DataSet()
    Dim cmdFec As New SqlCommand()
    Dim strFec As String
    Dim davFec As New DataView
    Dim datFec As New DataTable
    'Declara variables para archivo OpeTip
    Dim dapTip As New SqlDataAdapter
    Dim dasTip As New DataSet()
    Dim cmdTip As New SqlCommand()
    Dim strTip As String
    Dim davTip As New DataView
    Dim datTip As New DataTable
    'Declara variables para archivo OpeLoc
    Dim dapLoc As New SqlDataAdapter
    Dim cmdLoc As New SqlCommand()
    Dim darLoc As SqlDataReader
    Dim dasLoc As New DataSet()
    Dim strLoc As String
    Dim davLoc As New DataView
    Dim datLoc As New DataTable
    'Declara variables para archivo OpeCdc
    Dim dapCdc As New SqlDataAdapter
    Dim cmdCdc As New SqlCommand()
    Dim darCdc As SqlDataReader
    Dim dasCdc As New DataSet()
    Dim strCdc As String
    Dim davCdc As New DataView
    Dim datCdc As New DataTable
    'Declara variables para archivo OpeRec
    Dim dapRec As New SqlDataAdapter
    Dim dasRec As New DataSet()
    Dim cmdRec As New SqlCommand()
    Dim strRec As String
    Dim davRec As New DataView
    Dim datRec As New DataTable
    Dim darRec As SqlDataReader
    'Declara variables para archivo OpeVnc
    Dim dapVnc As New SqlDataAdapter
    Dim dasVnc As New DataSet()
    Dim cmdVnc As New SqlCommand()
    Dim strVnc As String
    Dim davVnc As New DataView
    Dim datVnc As New DataTable
    Dim darVnc As SqlDataReader
    'Declara variables para archivo OpeBas
    Dim dapBas As New SqlDataAdapter
    Dim dasBas As New DataSet()
    Dim cmdBas As New SqlCommand()
    Dim darBas As SqlDataReader
    Dim strBas As String
    Dim davBas As New DataView
    Dim datBas As New DataTable
    'Declara variables para archivo OpePlu
    Dim dapPlu As New SqlDataAdapter
    Dim cmdPlu As New SqlCommand()
    Dim darPlu As SqlDataReader
    Dim dasPlu As New DataSet()
    Dim strPlu As String
    Dim davPlu As New DataView
    Dim datPlu As New DataTable
    'Declara variables para archivo OpePlus
    Dim dapPlus As New SqlDataAdapter
    Dim cmdPlus As New SqlCommand()
    Dim darPlus As SqlDataReader
    Dim dasPlus As New DataSet()
    Dim strPlus As String
    Dim davPlus As New DataView
    Dim datPlus As New DataTable
    'Declara variables para archivo OpeAlm
    Dim dapAlm As New SqlDataAdapter
    Dim cmdAlm As New SqlCommand()
    Dim darAlm As SqlDataReader
    Dim dasAlm As New DataSet()
    Dim strAlm As String
    Dim davAlm As New DataView
    Dim datAlm As New DataTable
    'Declara variables para archivo OpeIar
    Dim dapIar As New SqlDataAdapter
    Dim cmdIar As New SqlCommand()
    Dim darIar As SqlDataReader
    Dim dasIar As New DataSet()
    Dim strIar As String
    Dim davIar As New DataView
    Dim datIar As New DataTable
    'VARIABLES PARA LA CONSULTA DE EXHIBICION
    Dim dapCdx As New SqlDataAdapter
    ''' <summary>
    ''' dasCdx holds table tabCdx filled from strCdx, and davCdx is its default view bound to
    ''' grdCdx; Calcular_Porcentajes and Calcular_CostoDeVenta write computed columns into those
    ''' same rows in memory, while totals and printing read through the filtered view.
    ''' </summary>
    Dim cmdCdx As New SqlCommand()
    Dim darCdx As SqlDataReader
    Dim dasCdx As New DataSet()
    Dim strCdx As String
    Dim davCdx As New DataView
    Dim datCdx As New DataTable
    'Declara variables para archivo OpeAnv
    Dim dapAnv As New SqlDataAdapter
    Dim cmdAnv As New SqlCommand()
    Dim darAnv As SqlDataReader
    Dim dasAnv As New DataSet()
    Dim strAnv As String
    Dim davAnv As New DataView
    Dim datAnv As New DataTable
    'Declara variables para archivo OpeCdx
    Dim dapCdxPru As New SqlDataAdapter
    ''' <summary>
    ''' Holds the ingredient rows of one recipe at a time; Calcular_CostoUnitarioReceta refills it
    ''' for every sales row.
    ''' </summary>
    Dim cmdCdxPru As New SqlCommand()
    Dim darCdxPru As SqlDataReader
    Dim dasCdxPru As New DataSet()
    Dim strCdxPru As String
    Dim davCdxPru As New DataView
    Dim datCdxPru As New DataTable
    'PARAMETROS PARA LEER DESDE LA TABLA DE PARAMETROS
    Dim dapOpe As New SqlDataAdapter
    Dim dasOpe As New DataSet
    Dim darOpe As SqlDataReader
    Dim cmdOpe As New SqlCommand
    Dim davOpe As New DataView
    Dim strOpe As String
    Dim strDatos As String
    Dim cmdDatos As New SqlCommand()
    'Declara ventana frmIar_ConsultarTerminalesPos
    Dim frmConPos As New frmIar_ConsultarTerminalesPos
    Dim frmConPlu As New frmIar_ConsultaPlus
    Dim frmConLoc As New frmIar_ConsultarLocs
    Dim frmConAlm As New frmIar_ConsultaAlmacen
    Dim frmCalculando As New frmIar_Calculando
    Dim claCtoBas As New claseCostoBasico
    Dim frmMsgRec As New frmIar_MsgRecVer
    Dim frmMsgTabRef As New frmIar_MsgTabRef
    'DECLARA VARIABLES
    Dim strFue, strDes As String, dr1, dr2 As DataRow
    Dim strPathPos As String = "\Pos"
    Dim bolExisteSel As Boolean
    Dim intMensaje As Integer
    Dim Respuesta As Object
    Dim bolError As Boolean
    Dim bolExistePos As Boolean
    Dim bolExistePlu As Boolean
    Dim bolExisteAlm As Boolean
    Dim bolExisteIar As Boolean
    Dim bolExisteLoc As Boolean
    Dim strTemporal, strVecPos, strClave As String, strCvePlu As String
    Dim strPosX As String, strPluX As String, strAlmX As String, strCveX As String, strLocal As String
    Dim strFilT As String, strFilC As String, strFilS As String, strFilTip As String
    ''' <summary>
    ''' MsgErr is filled at load by Msg_Error with indices 0 to 7. intI and intJ are form-level
    ''' counters, so a loop that calls another method must not share its counter:
    ''' Calcular_CostoDeVenta loops on intI while the recipe costing it calls loops on intJ.
    ''' </summary>
    Dim MsgErr(10) As String, intI, intJ, intCve As Integer
    ''' <summary>
    ''' Built from the drive of the current directory, so a current directory on drive C gives
    ''' C:\TrfIar; it is evaluated when the form is created, and Calcular_Ventas later changes the
    ''' current directory to this folder.
    ''' </summary>
    Dim strPathOrder As String = Mid(CurDir(), 1, 2) + "\TrfIar"
    ''' <summary>
    ''' Text file of sales lines read by Calcular_registrosOrder1 and Calcular_Ventas; if it is
    ''' missing, Calcular_Ventas returns at once.
    ''' </summary>
    Dim strOrder1 As String = "Order1.que"
    Dim bolExistePosb As Boolean, strPluToCsv As String = "PLUtoCSV.csv"
    Dim proLoc As New Process
    Dim strLinea, strNumPlu, strNomPlu, strNcoPlu As String
    Dim decPr1Plu, decPr2Plu, decPr3Plu As Decimal
    Dim intK, intLinea, intReg, intMax As Integer
    Dim strPF, strPathWget As String, strDirSie As String = "\Soluciones Ejemplo"
    Dim str1, str2, strPathCalc As String, strClaveRec, strClaveBas As String
    'Declara variables para ejecutar procesos dentro del evento Proceso_Grid
    Dim strFiltro, strFilPos, strFilPlu, strFilAlm, strFilLoc, strFilFecha As String
    Dim strFiltroX As String
    ''' <summary>
    ''' Cost accumulators for one recipe: Calcular_CostoDeVenta resets them before each sales row
    ''' and Calcular_CostoUnitarioReceta adds into them. decPmi comes from the recipe row read by
    ''' Leer_Rec.
    ''' </summary>
    Dim decPmi, decPreVta, decPorCto1, decPorCto2, decCtoMap, decCtoMao, decCtoEqu, decCtoDir, decmanInt, decUsoHer, decCtoInd As Decimal
    Dim decCtoUni, decCtoRec, decPde, decCto, decCtoBas, decFr As Decimal
    Dim intRec As Integer, bolExisteRec As Boolean
    Dim strClavePos, strTPos, strCve, strNumAlm As String
    Dim strFecVta As String, strFechag As String
    Dim strPrm As String
    ''' <summary>
    ''' Key of the single OpePrm parameter row read by Leer_FechaVta2 and Leer_LocAsignada.
    ''' </summary>
    Dim strClavePrm As String = "0001"
    Dim datFecVta As Date
    Dim intLoc, intHor As Integer
    Dim decSubPlu, decTotPlu, decSubVta, decTotVta As Decimal
    Dim decSubImp, decTotImp, decTotPlus, decPlus, decDif, decPor, decCan, decVta As Decimal
    Dim decTotCto, decTotDif, decTotPor, decPluDif, decTotPluDif As Decimal
    ''' <summary>
    ''' decTotIva is reset by Calcular_decTotImp and then increased by the tax on the vwVnc amounts
    ''' in Exhibe_totales, so the two always run in that order and repeated calls do not double the
    ''' tax.
    ''' </summary>
    Dim decAju, decTotAju, decTotIva, decVtaBruta, decAjuSiva, decTotCob, decTotVnc, decTotBruta, decNet, decPer, decTotPer As Decimal
    Dim decMnu, decPlu, decPmn, decIva, decVnc, decIvaVnc, decPpe As Decimal
    Dim strFechaIni, strFechaFin As String
    Dim datFecha1, datFecha2 As Date
    Dim strFec1, strFec2 As String
    'DECLARA VARIABLES PARA FILTRAR SUCURSALES
    Dim bolExisteSuc As Boolean, strFilSuc As String
    Dim claRegSeg As New claseRegistraSeguridad
    ''' <summary>
    ''' Sets datFecVta to today, then replaces it with the date in column 68 of the OpePrm row
    ''' strClavePrm when that row exists and the column reads as a date; a null or non-date value
    ''' keeps today. It opens and disposes cnnBDOpe itself, so it is called with that connection
    ''' closed.
    ''' </summary>
    Private Sub Leer_FechaVta2()
        Try
            datFecVta = Today.Date
            'Busca fecha de la venta en la tabla de fecha
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm " _
                  + "WHERE OpePrm_Cve = " + PreparaStr(strClavePrm)
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader()

            'Si encuentra parámetros, obtiene los datos
            If darOpe.HasRows Then
                If darOpe.Read Then
                    Try
                        datFecVta = darOpe.GetDateTime(68)
                    Catch ex As Exception
                        datFecVta = Today.Date
                    End Try
                Else
                End If
            End If

        Catch expLec As Exception
            MessageBox.Show(expLec.Message.ToString(), "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            ' darOpe can still be Nothing if Open or ExecuteReader failed, hence the guard before
            ' Close.
            If Not darOpe Is Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Loads in a fixed order: error texts, the install check, the sale date, the assigned location
    ''' (which sets modNumLoc used below), the grid via strCdx and Exhibe_Cdx, and only then the
    ''' branch filter, so there are rows and totals before the filter reapplies them. With mMet 1
    ''' the form prints the report straight away and closes without waiting for the user.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        modClavePos = ""
        strPos = ""

        'Muestra los mensajes de error en vector
        Msg_Error()

        ' For mMet 0, flag character 137 of modVecCom set to 1 skips the check; otherwise a POS-B
        ' entry must exist under strPathOrder, and Dir returns an empty string when it doesn't,
        ' which shows the warning.
        Select Case mMet
            Case 0

                'Verifica que el equipo esté registrado en la Netwoop
                If Mid(modVecCom, 137, 1) = "1" Then
                    bolExistePosb = True
                Else
                    If Dir(strPathOrder + "\POS-B") = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." + Chr(13) _
                                       + Chr(13) + "Instale la Venta.", "Venta, no instalada", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        bolExistePosb = False
                    Else
                        bolExistePosb = True
                    End If


                End If
            Case 1
                bolExistePosb = True

        End Select

        ' With modStaRep 1 the calculate button is hidden, so the form only shows and prints the
        ' data already stored.
        If modStaRep = 1 Then
            CalcularToolStripButton.Visible = False
        End If

        'Variables locales
        txtSuc.Text = ""
        mNumLocF = ""
        mNomLocF = ""
        ErrorProv.SetError(txtSuc, "")

        Leer_FechaVta2()

        grdCdx.CaptionText = "ANALISIS  DE  LA  VENTA  ANUAL"
        lblFecVta.Text = datFecVta.ToShortDateString
        strFechag = Format(datFecVta.Date, "yyyyMMdd")

        'Carga la localizacion
        Leer_LocAsignada()

        'Variables para grid
        strCdx = "SELECT * FROM vwAnvAnuTot2 ORDER BY aMes"

        'Exhibe en reporte
        Exhibe_Cdx()

        ' Flag character 89 of modVecFac shows the branch frame and preloads txtSuc with
        ' modNumLoc. Changing the text raises txtSuc_TextChanged, which filters the grid and
        ' recomputes the totals.
        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If

        'Si se va a mandar a procesar imprimir el reporte
        Select Case mMet
            Case 0

            Case 1
                ' Printing comes after the grid and totals are loaded above, because
                ' Imprimir_reporte copies decTotPor, decVnc and lblAju into the report fields.
                Imprimir_reporte()
                Me.Close()

        End Select

        'Redimensiona la ventana
        Dim frm As New claseResizeForm
        Dim Logo As claseLogoSierra

        frm.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdCdx
        frm.ResizeGrid()
        Me.CenterToScreen()

        ' CODIGO PARA MOSTRAR EL LOGOTIPO EN EL TITULO 
        Logo = New claseLogoSierra
        Logo.clase_ExhibeLogo()

        ' muestra el logotipo 
        Try
            PicLogo.Image = Logo.clase_picLogo1c
        Catch ex As Exception
        End Try

        'muestra el icono   
        Try
            Me.Icon = Logo.clase_icon
        Catch ex As Exception
        End Try

    End Sub
    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub
    ''' <summary>
    ''' Totals are recalculated when the filtered view has a current row or has no rows at all.
    ''' </summary>
    Private Sub Procesa_grid()
        'Procesar filtro para lista
        Ejecuta_Proceso()
        ' Rebinding after the RowFilter change keeps the grid on the same view the totals are
        ' summed from.
        grdCdx.DataSource = davCdx
        If grdCdx.CurrentRowIndex <> -1 Or davCdx.Count = 0 Then
            Exhibe_totales()
        End If
    End Sub
    ''' <summary>
    ''' Builds a DataView RowFilter on aNumSuc. The * wildcard makes it a prefix match, so txtSuc 00
    ''' gives (aNumSuc LIKE '00*') and keeps every branch starting with 00. An empty box clears the
    ''' filter so all rows show.
    ''' </summary>
    Private Sub Ejecuta_Proceso()
        'ESTABLECE LOS FILTROS
        strFilSuc = "(aNumSuc LIKE " + PreparaStr(txtSuc.Text + "*") + ")"
        'PREPARA EL FILTRO
        strFiltro = ""
        If txtSuc.Text <> "" Then
            strFiltro = strFilSuc
        End If
        davCdx.RowFilter = strFiltro
    End Sub

    ''' <summary>
    ''' Sums the rows visible through the filtered davCdx into the form-level totals: aNet into
    ''' decTotImp, aCto into decTotCto, aCan into decTotPlus and aPlu into decTotPluDif, plus
    ''' adjustments, tax and aPer. It moves the grid's current row to each row in turn, so the grid
    ''' must be bound to davCdx, and it is left on the last row. Example: rows with aNet 600 and 400
    ''' and aCto 250 and 100 give decTotImp 1000, decTotDif 650 and decTotPor 35, or 65 when flag
    ''' character 167 of modVecCom is 1.
    ''' </summary>
    Private Sub Calcular_decTotImp()

        intReg = davCdx.Count.ToString

        ' Every total restarts at zero so repeated calls, one per change in txtSuc, don't
        ' accumulate.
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

        decTotDif = decTotImp - decTotCto

        ' A zero net total gives 0 percent instead of dividing by zero.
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
    ''' Highlights the clicked row. CurrentRowIndex is -1 when the grid has no current row, and then
    ''' nothing is selected.
    ''' </summary>
    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        'Se situa en la fila en donde se da el click
        If grdCdx.CurrentRowIndex = -1 Then
        Else
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If

    End Sub
    ''' <summary>
    ''' Double-clicking a row hands its aPos and aPlu back through module fields and closes the
    ''' form; with no current row nothing happens.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        If grdCdx.CurrentRowIndex = -1 Then
        Else
            Asigna_campos()
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' The index is the grid's current row in the filtered davCdx, not a position in tabCdx.
    ''' </summary>
    Private Sub Asigna_campos()
        modClavePos = davCdx(grdCdx.CurrentRowIndex)("aPos").ToString.Trim
        modClavePlu = davCdx(grdCdx.CurrentRowIndex)("aPlu").ToString.Trim
    End Sub
    ''' <summary>
    ''' Reloads tabCdx from whatever query is in strCdx, rebinds the grid, and enables printing only
    ''' when rows came back. Calcular_Porcentajes runs before Exhibe_totales because it fills the
    ''' derived columns such as aDif and aPor that the grid shows. If the query fails the message is
    ''' shown and davCdx keeps its previous rows.
    ''' </summary>
    Private Sub Exhibe_Cdx()
        '******************************
        'EXHIBE GRID PARA CONSULTAR
        '******************************
        Try
            dasCdx.Clear()
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()
            dapCdx.SelectCommand = New SqlCommand(strCdx, cnnBDOpeCdx)
            dasCdx = New DataSet()

            dapCdx.Fill(dasCdx, "tabCdx")
            datCdx = dasCdx.Tables("tabCdx")
            'Associa los datos obtenidos al DataView
            If Not dasCdx Is Nothing Then
                davCdx = New DataView()
                davCdx = dasCdx.Tables("tabCdx").DefaultView
                grdCdx.DataSource = davCdx
            End If
        Catch expCdx As Exception
            MessageBox.Show(expCdx.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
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
        Exhibe_totales()
    End Sub
    ''' <summary>
    ''' Walks tabCdx by position and writes derived columns into each row: aDif = aNet - aCto, aPor
    ''' = aCto / aNet * 100 (turned into 100 minus that when flag character 167 of modVecCom is 1),
    ''' aPmn = aPlu / aMnu * 100 and aPpe = aPer / aNet * 100. A zero or negative aNet gives 0 for
    ''' aPor and aPpe, and a zero aMnu gives 0 for aPmn. It runs right after Exhibe_Cdx refills the
    ''' table, when the new view has no filter, so davCdx.Count equals the table's row count.
    ''' </summary>
    Private Sub Calcular_Porcentajes()
        For intJ = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intJ)
                Try
                    decVta = dr1("aImp")
                    decCto = dr1("aCto")
                    decMnu = CDec(dr1("aMnu"))
                    decPlu = CDec(dr1("aPlu"))
                    decAju = dr1("aAju")
                    decIva = dr1("aIva")
                    decNet = CDec(dr1("aNet"))
                    dr1("aDif") = dr1("aNet") - dr1("aCto")
                    decPer = dr1("aPer")

                    decAjuSiva = decAju / (1 + (modIva / 100))

                    If decNet <= 0 Then
                        decPor = 0
                    Else
                        decPor = (decCto / decNet) * 100
                        If Mid(modVecCom, 167, 1) = "1" Then
                            decPor = 100 - decPor
                        End If
                    End If

                    If decMnu = 0 Then
                        decPmn = 0
                    Else
                        decPmn = (decPlu / (decMnu)) * 100
                    End If

                    If decNet <= 0 Then
                        decPpe = 0
                    Else
                        decPpe = (decPer / decNet) * 100
                    End If
                    dr1("aPor") = decPor
                    dr1("aPmn") = decPmn
                    ' The chained columns build on each other in this order: aNe2 = aNet + aVnc,
                    ' aIvt = aIva + aIvn, aCot = aNe2 + aIvt and aBru = aCot + aAju. Example: aNet
                    ' 1000, aVnc 50, aIva 160, aIvn 8 and aAju 20 give aNe2 1050, aIvt 168, aCot
                    ' 1218 and aBru 1238.
                    dr1("aNe2") = dr1("aNet") + dr1("aVnc")
                    dr1("aIvt") = dr1("aIva") + dr1("aIvn")
                    dr1("aCot") = dr1("aNe2") + dr1("aIvt")
                    dr1("aBru") = dr1("aCot") + dr1("aAju")
                    dr1("aPpe") = decPpe
                Catch ex As Exception
                    ' A null or non-numeric column raises inside this row; the message is shown,
                    ' the row's remaining columns keep their old values, and the loop continues
                    ' with the next row.
                    MessageBox.Show(ex.Message.ToString)
                End Try

            Catch datEx As Exception
                MessageBox.Show(datEx.Message.ToString)
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Recomputes the row totals, then adds the vwVnc amounts, which are summed over the whole view
    ''' and are not narrowed by the branch filter. When modIvi is 1 those amounts include tax, so
    ''' the tax is split out: 116 at modIva 16 gives decIvaVnc 16 and decVnc 100. Otherwise the tax
    ''' is added on top, so 100 gives decIvaVnc 16 and decVnc stays 100. decTotIva then includes
    ''' that tax.
    ''' </summary>
    Private Sub Exhibe_totales()
        'Calcular total de superdivision
        Calcular_decTotImp()
        Leer_Vnc()
        Try
            ' Compute returns DBNull when tabVnc has no rows; the conversion then fails and decVnc
            ' becomes 0.
            decVnc = datVnc.Compute("SUM(aImp)", "")
        Catch ex As Exception
            decVnc = 0
        End Try

        'Si incluye IVI, descuenta su IVI al total de ventas no consideradas
        If modIvi = "1" Then
            decIvaVnc = decVnc - (decVnc / (1 + (modIva / 100)))
            decVnc = decVnc - decIvaVnc
        Else
            decIvaVnc = decVnc * (modIva / 100)
        End If

        decTotIva = decTotIva + decIvaVnc
        ' Example: decTotImp 1000, decTotAju 20, decTotIva 176 and decVnc 100 give decVtaBruta
        ' 1296. decTotCob adds decTotVnc and leaves the adjustments out, and decTotBruta adds them
        ' back.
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
        lblTot.Text = davCdx.Count.ToString
        lblCto.Text = Format(decTotCto, "#,##0.0000")
        lblDif.Text = Format(decTotDif, "#,##0.00")
        lblPor.Text = Format(decTotPor, "##0.0")
        lblBruta.Text = Format(decVtaBruta, "#,##0.00")

    End Sub
    ''' <summary>
    ''' Loads tabPlus from the query already placed in strPlus, which this method does not set, and
    ''' exposes it as davPlus; it opens and disposes its own connection.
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
            'Asocia los datos obtenidos al DataView
            If Not dasPlus Is Nothing Then
                davPlus = New DataView()
                davPlus = dasPlus.Tables("tabPlus").DefaultView
            End If
        Catch expPlus As Exception
            MessageBox.Show(expPlus.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPlus.Dispose()
            dasPlus.Dispose()
            cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Loads every row of vwPos into tabPos and exposes it as davPos, using and disposing its own
    ''' connection.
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
            'Asocia los datos obtenidos al DataView
            If Not dasPos Is Nothing Then
                davPos = New DataView()
                davPos = dasPos.Tables("tabPos").DefaultView
            End If
        Catch expPos As Exception
            MessageBox.Show(expPos.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPos.Dispose()
            dasPos.Dispose()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' MsgErr holds the validation texts by index; ValidaDesc uses index 0.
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
    ''' Rejects an empty description or one starting with a space, marking txtDesc through ErrorProv
    ''' with MsgErr(0); a valid value clears the mark. Trailing spaces are allowed.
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
    ''' Turns a value into a SQL literal for the concatenated statements. Blank or all-space input
    ''' becomes the unquoted word NULL; anything else has each single quote doubled, is trimmed and
    ''' is wrapped in quotes, so O'Neil becomes 'O''Neil'. Callers also pass decimals, which become
    ''' their text form first and so reach the database as quoted text.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim() = "" Then
            Return "NULL"
        End If

        'Inserta caracter escape en donde se encuentra comilla sencilla en el texto

        strValor = Replace(strValor, "'", "''")
        Return "'" & strValor.Trim() & "'"

    End Function
    ''' <summary>
    ''' intMensaje picks the message: 1 asks a yes/no question and stores the answer in Respuesta, 2
    ''' only warns, and other values show nothing.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        'Saca mensaje preguntando si está seguro de borrar el registro
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Select
    End Sub
    ''' <summary>
    ''' Empties the whole OpeIar2 table. The statement runs through strDatos in Actualiza_datosOpe;
    ''' the adapter's DeleteCommand is only assigned.
    ''' </summary>
    Private Sub Borrar_TabRefTot()
        'Borrar el registro
        Try

            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand() = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()

        Catch expBor As Exception
            MessageBox.Show(expBor.Message())
        End Try
    End Sub
    ''' <summary>
    ''' Runs strDatos on cnnBDOpe without opening or closing it, so the caller must already have
    ''' cnnBDOpe open; Grabar_PluVta reaches it only from inside the Calcular_Ventas loop, which
    ''' holds that connection open.
    ''' </summary>
    Private Sub Actualiza_datos2()
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()

        Catch expAct As Exception
            MessageBox.Show(expAct.Message())
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Blank input becomes the text NULL; otherwise single quotes are removed rather than doubled
    ''' and the result is trimmed, so O'Neil becomes ONeil.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String
        If strValor.Trim() = "" Then
            Return "NULL"
        End If

        'Elimina caracter de las comillas

        strValor = Replace(strValor, "'", "")
        Return strValor.Trim()

    End Function
    ''' <summary>
    ''' Opens cnnBDOpe itself, runs strDatos and closes it again, so unlike Actualiza_datos2 it
    ''' needs the connection closed beforehand; Borrar_Ventas uses it before Calcular_Ventas opens
    ''' that connection.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        'ACTUALIZA DATOS
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch expDat As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Replaces aCto, aDif and aPor of every tabCdx row with a cost rebuilt from the product's
    ''' recipe. The recipe key is 5 followed by aPlu, and the unit cost from
    ''' Calcular_CostoUnitarioReceta is multiplied by the quantity aCan. Example: unit cost 12.50
    ''' and aCan 4 give aCto 50; with aImp 200, aDif is 150 and aPor 25. The changes stay in the
    ''' in-memory rows. cnnBDOpeRec stays open for the whole loop because Leer_Rec runs its reader
    ''' without opening it.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()
        'Abre conexion con la base de datos
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()
        For intI = 0 To dasCdx.Tables("tabCdx").Rows.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                strClaveRec = "5" & dr1("aPlu")
                decCan = dr1("aCan")
                decVta = dr1("aImp")
                Leer_Rec()

                ' The accumulators are zeroed before each row because Calcular_CostoUnitarioReceta
                ' only adds to them.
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

                ' Here aPor is cost over aImp rather than over aNet as in Calcular_Porcentajes; a
                ' zero aImp gives 0.
                If dr1("aImp") = 0 Then
                    dr1("aPor") = 0
                Else
                    dr1("aPor") = (dr1("aCto") / dr1("aImp")) * 100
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
    ''' Reads the OpeRec row for strClaveRec on the already open cnnBDOpeRec and takes columns 10 to
    ''' 13 into decPmi, decPreVta, decPorCto1 and decPorCto2, each falling back to 0 when null or
    ''' not decimal. bolExisteRec tells whether a row was found.
    ''' </summary>
    Private Sub Leer_Rec()
        '*********************************
        'LEER ARCHIVO RECETA
        '*********************************
        Try
            bolExisteRec = False
            strRec = "SELECT * FROM OpeRec " _
                    + "WHERE OpeRec_Cve = " + PreparaStr(strClaveRec)
            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)

            darRec = cmdRec.ExecuteReader()

            'request para el status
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
                Else

                End If
            End If

        Catch expLec As Exception
            MessageBox.Show(expLec.Message.ToString())
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            darRec.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reloads all of vwVnc into tabVnc on every call, using and disposing its own connection;
    ''' Exhibe_totales calls it each time totals are shown, including on every change in txtSuc.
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
            'Associa los datos obtenidos al DataView
            If Not dasVnc Is Nothing Then
                davVnc = New DataView()
                davVnc = dasVnc.Tables("tabVnc").DefaultView
            End If
        Catch expVnc As Exception
            MessageBox.Show(expVnc.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapVnc.Dispose()
            dasVnc.Dispose()
            cnnBDOpeVnc.Close()
            cnnBDOpeVnc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the ingredient rows of recipe strClaveRec from vwCdx and adds each ingredient's cost
    ''' into decCtoMap, decCtoMao or decCtoEqu by the first character of aIns: 0, 1 or 4 go to
    ''' decCtoMap, 2 to decCtoMao and 3 to decCtoEqu, while other digits add nothing. Each cost is
    ''' aVol grossed up by the percentage aPde, times a unit price. It then adds decPmi and
    ''' modDecUsoHer percent of decCtoMao, plus modDecInd percent of decCtoMap, to get decCtoUni.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()
        'Lee de OpeCdx
        'Calcula el costo unitario
        Try
            Try
                strCdxPru = "SELECT * FROM vwCdx " _
                          + "WHERE aCve = " + PreparaStr(strClaveRec)
                dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
                dasCdxPru = New DataSet()
                dapCdxPru.Fill(dasCdxPru, "tabCdxPru")
                datCdxPru = dasCdxPru.Tables("tabCdxPru")
                'Asocia los datos obtenidos al DataView
                If Not dasCdxPru Is Nothing Then
                    davCdxPru = New DataView()
                    davCdxPru = dasCdxPru.Tables("tabCdxPru").DefaultView
                    decCtoRec = 0
                    For intJ = 0 To davCdxPru.Count - 1

                        Try
                            dr2 = dasCdxPru.Tables("tabCdxPru").Rows(intJ)
                            Try
                                ' A null or non-numeric aPde counts as no extra percentage.
                                decPde = CDec(dr2("aPde"))

                            Catch exPde As Exception
                                decPde = 0
                            End Try

                            ' An aIns starting with 4 takes its price from claCtoBas, divided by
                            ' the fraction Leer_decFr reads from OpeBas. decFr is set to 1 first,
                            ' so a missing OpeBas row leaves the price undivided. Example: aVol 2,
                            ' aPde 10, CostoBasico 30 and decFr 3 give 2 × 1.1 × 10 = 22.
                            If Mid(dr2("aIns"), 1, 1) = "4" Then
                                strClaveBas = dr2("aIns")

                                claCtoBas.ClaveBasico = strClaveBas
                                claCtoBas.Calcular_CostoBasico()
                                decCtoBas = claCtoBas.CostoBasico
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
                            Else
                                Try
                                    ' Other ingredients use their own price aPan: aVol 2, aPde 10
                                    ' and aPan 5 give 2 × 1.1 × 5 = 11. A failure here, such as a
                                    ' null aVol or aPan, is ignored silently and the ingredient
                                    ' adds nothing.
                                    decCto = (dr2("aVol") * (1 + (decPde / 100))) * dr2("aPan")
                                    Select Case Val(Mid(dr2("aIns"), 1, 1))
                                        Case 0, 1, 4
                                            decCtoMap = decCtoMap + decCto
                                        Case 2
                                            decCtoMao = decCtoMao + decCto
                                        Case 3
                                            decCtoEqu = decCtoEqu + decCto
                                    End Select
                                Catch expAct As Exception

                                End Try
                            End If

                        Catch ex As Exception
                            MessageBox.Show(ex.Message.ToString)
                        End Try

                    Next
                    ' Example: decCtoMap 30, decCtoMao 10, decCtoEqu 5, decPmi 20, modDecUsoHer 10
                    ' and modDecInd 5 give extras of 2, 1 and 1.5 and a decCtoUni of 49.5.
                    decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                    decmanInt = decCtoMao * (decPmi / 100)
                    decUsoHer = decCtoMao * (modDecUsoHer / 100)
                    decCtoInd = decCtoMap * (modDecInd / 100)
                    decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decmanInt + decUsoHer + decCtoInd
                End If
            Catch exPru As Exception
                MessageBox.Show(exPru.Message.ToString)
            End Try
        Finally
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()

        End Try

    End Sub
    ''' <summary>
    ''' Opens cnnBDOpe, reads column 9 of the OpeBas row for strClaveBas into decFr, then closes and
    ''' disposes the connection, once per basic ingredient. A null or non-decimal value sets 1; no
    ''' row leaves the value the caller set.
    ''' </summary>
    Private Sub Leer_decFr()
        'Busca fraccion de compra de arreglo en la tabla referenciada de insumos
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strBas = "SELECT * FROM OpeBas " _
                  + "WHERE OpeBas_Cve = " + PreparaStr(strClaveBas)
            cmdBas = New SqlCommand(strBas, cnnBDOpe)
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpe)
            darBas = cmdBas.ExecuteReader()

            'request para el status
            If darBas.HasRows Then
                If darBas.Read Then
                    Try
                        decFr = darBas.GetDecimal(9)
                    Catch ex As Exception
                        decFr = 1
                    End Try
                Else

                End If
            End If
        Catch expNom As Exception
            MessageBox.Show(expNom.Message.ToString())
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Looks up the OpeIar row for strClave on the already open cnnBDOpeIar and takes its column 3
    ''' as the warehouse number strNumAlm, defaulting to 001 when there is no row or the value isn't
    ''' a string. Grabar_PluVta writes strNumAlm into a new OpeVta row.
    ''' </summary>
    Private Sub Leer_TabRef()
        '*****************************
        'LEER ARCHIVO TABREF PARA VER SI EXISTE
        '*****************************
        Try
            strNumAlm = "001"
            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar " _
                  + "WHERE OpeIar_Cve = " + PreparaStr(strClave)
            cmdIar = New SqlCommand(strIar, cnnBDOpeIar)
            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpeIar)
            darIar = cmdIar.ExecuteReader()

            'request para el status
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
        Catch expNom As Exception
            MessageBox.Show(expNom.Message.ToString())
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds OpeVta from the Order1.que file. It deletes all OpeVta rows, counts the file's
    ''' lines and reads its date, then reads each line and accumulates quantity and amount per
    ''' terminal and PLU key through Crear_PluVta. cnnBDOpe, cnnBDOpePlu and cnnBDOpeIar stay open
    ''' for the whole file because the helpers use them without opening them. A line that fails to
    ''' parse is skipped silently; any other failure ends the read with a message.
    ''' </summary>
    Private Sub Calcular_Ventas()
        If Not System.IO.File.Exists(strPathOrder & "\" & strOrder1) Then Exit Sub
        'Borrar registros de ventas
        Borrar_Ventas()
        'Calcula el número de registros que tiene la orden 1
        Calcular_registrosOrder1()

        ' Changes the process's current directory to the order folder, and it stays that way after
        ' this method returns.
        ChDir(strPathOrder)

        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()
            FileOpen(3, strPathOrder + "\" + strOrder1, OpenMode.Input)
            intI = 0
            decTotVta = 0
            decTotPlu = 0
            Do While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                ' Only lines with 1 at position 9, anything but V at position 30 and anything but
                ' 9 at position 31 are taken; the PLU number is positions 31 to 35.
                If Mid(strLinea, 9, 1) = "1" Then
                    If Mid(strLinea, 30, 1) <> "V" Then
                        If Mid(strLinea, 31, 1) <> "9" Then

                            'Mostrar los datos de la venta
                            strNumPlu = Mid(strLinea, 31, 5)
                            Try
                                Try
                                    ' Mid returns an empty string instead of failing when the line
                                    ' is shorter than the start position, and an empty or
                                    ' non-digit value falls outside 1 to 9 and becomes 1.
                                    strLocal = Mid(strLinea, 111, 1)
                                Catch ex As Exception
                                    strLocal = "1"
                                End Try
                                If strLocal < "1" Or strLocal > "9" Then
                                    strLocal = "1"
                                End If
                                Try
                                    strTPos = Mid(strLinea, 17, 2)
                                Catch exPos As Exception
                                    strTPos = "1"
                                End Try
                                ' The terminal code is compared as text, so anything outside 01 to
                                ' 09, such as 12 or the empty string from a short line, becomes
                                ' 05.
                                If strTPos < "01" Or strTPos > "09" Then
                                    strTPos = "05"
                                End If

                                'TOMAR EN CUENTA QUE HAY POS MAYORES A 10 y que TIENEN TECLA NUMERICA U OPERADORA
                                If Mid(strLinea, 66, 1) = "." Then
                                    ' With a decimal point at position 66 the quantity is the
                                    ' eight characters from position 61; otherwise it is the
                                    ' single character at position 29. Val stops at the first
                                    ' character it can't read, so a field with trailing text still
                                    ' yields its leading number.
                                    Try
                                        decSubPlu = CDec(Val(Mid(strLinea, 61, 8)))

                                    Catch exDec As Exception
                                        decSubPlu = 0
                                    End Try

                                Else

                                    Try
                                        decSubPlu = CDec(Val(Mid(strLinea, 29, 1)))
                                    Catch exDec1 As Exception
                                        decSubPlu = 0
                                    End Try

                                End If

                                ' The amount is positions 70 to 77. A line with m at position 80
                                ' is recorded only when position 45 is also m; every other line is
                                ' recorded.
                                decSubVta = CDec(Val(Mid(strLinea, 70, 8)))
                                If Mid(strLinea, 80, 1) = "m" Then
                                    If Mid(strLinea, 45, 1) = "m" Then
                                        Crear_PluVta()
                                    End If
                                Else
                                    Crear_PluVta()
                                End If

                            Catch exCon As Exception
                            End Try
                        End If
                    End If
                End If
            Loop
        Catch expCon As Exception
            MessageBox.Show(expCon.Message)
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
    ''' The OpeVta key is the two-character terminal code followed by the five-character PLU, so
    ''' terminal 03 and PLU 00125 give 0300125. The stored totals for that key are read, the current
    ''' line is added and the result is written, so lines for one key accumulate: a stored 4 units
    ''' and 100.00 plus a line of 2 units and 50.00 become 6 and 150.00. Both totals are zeroed
    ''' first so a new key starts from the line alone.
    ''' </summary>
    Private Sub Crear_PluVta()
        'Convierte la clave del local
        strCve = strTPos + strNumPlu
        strClave = strCve
        'Busca si está el plu en Tabref
        Leer_TabRef()
        decTotPlu = 0
        decTotVta = 0
        Leer_PluVta()
        decTotPlu = decTotPlu + decSubPlu
        decTotVta = decTotVta + decSubVta
        Grabar_PluVta()
    End Sub
    ''' <summary>
    ''' Empties OpeVta so each Calcular_Ventas run starts from zero; it runs before cnnBDOpe is
    ''' opened there, since Actualiza_datosOpe opens and closes that connection itself.
    ''' </summary>
    Private Sub Borrar_Ventas()
        'Borrar el registro
        Try

            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand() = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()

        Catch expBor As Exception
            MessageBox.Show(expBor.Message())
        End Try
    End Sub
    ''' <summary>
    ''' Counts the file's lines into intReg and intMax and keeps positions 41 to 46 of the first
    ''' line as the sale date, read as month in positions 1-2, day in 3-4 and two-digit year in 5-6.
    ''' An unreadable file gives zero lines, and a date DateSerial can't build falls back to today.
    ''' </summary>
    Private Sub Calcular_registrosOrder1()
        'Revisar Fecha de venta del día
        intReg = 0
        strFecVta = ""
        Try
            FileOpen(1, strPathOrder + "\" + strOrder1, OpenMode.Input)
            Do While Not EOF(1)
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
            datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), Val(Mid(strFecVta, 1, 2)), Val(Mid(strFecVta, 3, 2)))
        Catch err2 As Exception
            datFecVta = Today
        End Try

    End Sub
    ''' <summary>
    ''' Reads the stored quantity (column 5) and amount (column 6) for key strCve from OpeVta on the
    ''' open cnnBDOpePlu; a null or non-decimal column reads as 0. bolExistePlu decides between
    ''' update and insert in Grabar_PluVta.
    ''' </summary>
    Private Sub Leer_PluVta()
        '*******************************
        'LEER ARCHIVO OpeVta
        '*******************************
        Try
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta " _
                   + "WHERE OpeVta_Cve = " + PreparaStr(strCve)
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader()

            'request para el status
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
                Else

                End If
            End If
        Catch expNom As Exception
            MessageBox.Show(expNom.Message.ToString())
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Writes the accumulated totals: an existing key is updated, and a new one is inserted with
    ''' values in table column order: key, terminal, PLU, local digit, warehouse, quantity, amount
    ''' and modNumLoc. Numbers go through PreparaStr and so are sent as quoted text. It runs on the
    ''' open cnnBDOpe through Actualiza_datos2.
    ''' </summary>
    Private Sub Grabar_PluVta()
        Try
            'Actualiza
            If bolExistePlu Then
                strCdc = "UPDATE OpeVta SET OpeVta_Can = " & PreparaStr(decTotPlu) _
                       & " ,OpeVta_Imp = " & PreparaStr(decTotVta) _
                       & " WHERE OpeVta_Cve = " & PreparaStr(strCve)
                dapCdc.UpdateCommand() = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc

                Actualiza_datos2()
            Else
                'Inserta
                strCdc = "INSERT INTO OpeVta VALUES (" _
                    & PreparaStr(strCve) & "," _
                    & PreparaStr(strTPos) & "," _
                    & PreparaStr(strNumPlu) & "," _
                    & PreparaStr(strLocal) & "," _
                    & PreparaStr(strNumAlm) & "," _
                    & PreparaStr(decTotPlu) & "," _
                    & PreparaStr(decTotVta) + "," _
                    & PreparaStr(modNumLoc) _
                    & ")"
                dapCdc.InsertCommand() = New SqlCommand(strCdc, cnnBDOpe)

                strDatos = strCdc
                Actualiza_datos2()
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()
        End Try
    End Sub
    Private Sub txtSuc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSuc.TextChanged

        ' The branch is looked up only when the box is full, so a partial entry filters by prefix
        ' without a missing-branch error; every change, full or not, reapplies the filter and
        ' recomputes the totals.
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

    ''' <summary>
    ''' Down or Enter left-pads the entry with zeros to three characters, so 7 becomes 007; the text
    ''' change then triggers the lookup and the filter.
    ''' </summary>
    Private Sub txtSuc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSuc.KeyDown
        'Preparando formato para cuando se teclee una tecla de desplazamiento
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Enter Then
            txtSuc.Text = StrDup(3 - Len(txtSuc.Text.Trim()), "0") + txtSuc.Text.Trim()
        End If
    End Sub

    Private Sub txtSuc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSuc.KeyPress

        ' Enter, Tab and Escape characters are swallowed before reaching the box; digits and other
        ' control keys such as Backspace pass on, and every other character is discarded.
        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Or e.KeyChar = Chr(27) Then
            e.Handled = True
            Exit Sub
        End If

        If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            Me.OnKeyPress(e)
        Else
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Looks up txtSuc's text in OpeSuc on its own connection; a found row sets bolExisteSuc and
    ''' stores its column 1, trimmed, as mNomLocF, which later goes into the printed filter line.
    ''' </summary>
    Private Sub Leer_Suc()
        '*******************************
        'LEER ARCHIVO Locs
        '*******************************
        bolExisteSuc = False
        Try
            cnnBDLoc.ConnectionString = modstrcnnBDOpe
            cnnBDLoc.Open()
            strLoc = "SELECT * FROM OpeSuc " _
                   + "WHERE OpeSuc_Cve = " + PreparaStr(txtSuc.Text)
            cmdLoc = New SqlCommand(strLoc, cnnBDLoc)
            dapLoc.SelectCommand = New SqlCommand(strLoc, cnnBDLoc)
            darLoc = cmdLoc.ExecuteReader()

            'request para el status
            If darLoc.HasRows Then
                If darLoc.Read Then
                    Try
                        mNomLocF = darLoc.GetString(1).Trim
                    Catch ex As Exception
                        mNomLocF = ""
                    End Try
                    bolExisteSuc = True
                Else

                End If
            End If
        Catch expNom As Exception
            MessageBox.Show(expNom.Message.ToString())
        Finally
            cmdLoc.Dispose()
            dapLoc.Dispose()
            If Not darLoc Is Nothing Then darLoc.Close()
            cnnBDLoc.Close()
            cnnBDLoc.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the location picker and, if modNumLoc is non-empty afterwards, copies it and modNomLoc
    ''' into the branch filter fields; setting txtSuc reruns the filter.
    ''' </summary>
    Private Sub ConsultarLocalizacionesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConsultarLocalizacionesToolStripMenuItem.Click
        Cursor.Current = Cursors.WaitCursor

        Dim frm As New frmIar_ConsultarLoc

        frm.ShowDialog()

        'Si escogio alguna 
        If modNumLoc <> "" Then
            txtSuc.Text = modNumLoc
            mNumLocF = modNumLoc
            mNomLocF = modNomLoc
        End If

        Cursor.Current = Cursors.Default

    End Sub
    ''' <summary>
    ''' Reads the OpePrm parameter row and sets mstrLoc and modNumLoc from column 119, defaulting to
    ''' 000, and modNomLoc from column 120, defaulting to empty. Load runs it before the branch
    ''' block that copies modNumLoc into txtSuc.
    ''' </summary>
    Private Sub Leer_LocAsignada()
        '*****************************
        'LEER PARAMETRO DE LOCALIZACION ASIGNADA
        '*****************************
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm " _
                  + "WHERE OpePrm_Cve = " + PreparaStr(strClavePrm)
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader()

            'Si encuentra parámetros, obtiene los datos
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
                    Catch ex2 As Exception
                        modNomLoc = ""
                    End Try
                End If
            End If
        Catch expLec As Exception
            MessageBox.Show(expLec.Message.ToString(), "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            If Not darOpe Is Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Passes the report its data through module fields: the filtered davCdx, the totals from the
    ''' last Exhibe_totales, report number 23 and a filter line such as '   001 Name   - VENTA TOTAL
    ''' ', followed by the chosen branch when branches are enabled. modAju is parsed back from the
    ''' formatted lblAju text. The report window opens minimized for the mMet 1 path in Load, and
    ''' the run is logged through Registra_seguridad with type R.
    ''' </summary>
    Private Sub Imprimir_reporte()
        Cursor.Current = Cursors.WaitCursor
        modFecVta = "Venta del día: " + datFecVta.ToShortDateString
        modFecVta = "ANUAL"
        modFiltros = ""
        modFiltros = modFiltros + "   " + modNumLoc + " " + modNomLoc
        modFiltros = modFiltros + "   - VENTA TOTAL "

        'Si trabaja con sucursales
        If Mid(modVecFac, 89, 1) = "1" Then
            modFiltros = modFiltros + "   -   " + mNumLocF + " " + mNomLocF
        End If

        modPorc = decTotPor
        modAju = CDec(lblAju.Text)
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc

        modRep = 23
        modDataView = davCdx
        Dim frmImpReportes As New frmIar_ImpReportes
        frmImpReportes.WindowState = FormWindowState.Minimized
        'Si va a calcular la plantilla con precios de venta
        If Mid(modVecCom, 167, 1) = "1" Then
            ' mStaPv mirrors flag character 167 of modVecCom, the same flag that turns the
            ' percentages into 100 minus the cost share.
            mStaPv = 1
        Else
            mStaPv = 0
        End If
        frmImpReportes.ShowDialog()

        'Succes Audit
        strTipo = "R"
        strActividad = "Reporte: Analisis de la venta anual total.  -  " + modFiltros
        Registra_seguridad()
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Clears the branch entry, reloads the grid from vwAnvAnuTot2 and restores the default branch
    ''' the same way Load does, which discards any costs Calcular_CostoDeVenta put into the rows.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor

        txtSuc.Text = ""
        mNumLocF = ""
        mNomLocF = ""
        ErrorProv.SetError(txtSuc, "")
        'Variables para grid
        strCdx = "SELECT * FROM vwAnvAnuTot2 ORDER BY aMes"

        'Exhibe en reporte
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
    ''' Rebuilds OpeVta from the sales file, reloads the annual view, restores the branch filter,
    ''' then recosts every row from its recipe and recomputes the totals. Calcular_CostoDeVenta must
    ''' come after Exhibe_Cdx, because a reload discards its aCto, aDif and aPor, and Exhibe_totales
    ''' must follow it so the totals use the recipe costs.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        Calcular_Ventas()
        'Variables para grid
        strCdx = "SELECT * FROM vwAnvAnuTot2 ORDER BY aMes"

        'Exhibe en reporte
        Exhibe_Cdx()
        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If
        ' Ejecuta_Proceso reapplies the filter to the newly created view because txtSuc may keep
        ' the same text, and then no TextChanged fires.
        Ejecuta_Proceso()
        Calcular_CostoDeVenta()
        Exhibe_totales()
    End Sub

    ''' <summary>
    ''' Prepares the report the same way as Imprimir_reporte, but the report window opens at normal
    ''' size for the user.
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        Cursor.Current = Cursors.WaitCursor
        modFecVta = "Venta del día: " + datFecVta.ToShortDateString
        modFecVta = "ANUAL"
        modFiltros = ""
        modFiltros = modFiltros + "   " + modNumLoc + " " + modNomLoc
        modFiltros = modFiltros + "   - VENTA TOTAL "

        'Si trabaja con sucursales
        If Mid(modVecFac, 89, 1) = "1" Then
            modFiltros = modFiltros + "   -   " + mNumLocF + " " + mNomLocF
        End If

        modPorc = decTotPor
        modAju = CDec(lblAju.Text)
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc

        modRep = 23
        modDataView = davCdx
        'Si calcula con precios de venta
        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If
        Dim frmImpReportes As New frmIar_ImpReportes
        frmImpReportes.ShowDialog()

        'Succes Audit
        strTipo = "R"
        strActividad = "Reporte: Analisis de la venta anual total.  -  " + modFiltros
        Registra_seguridad()
        Cursor.Current = Cursors.Default
    End Sub

End Class
End Namespace
