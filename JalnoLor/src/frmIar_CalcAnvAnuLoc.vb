' Windows form that shows an annual sales analysis by location from the view vwAnvAnuLoc and lets
' the user narrow it by location and branch. It can also rebuild the OpeVta sales table from the
' Order1.que file and then cost each shown row from its recipe. On load it reads the sale date and
' the assigned branch from OpePrm. Exhibe_Cdx then loads the grid, Calcular_Porcentajes fills the
' derived columns and Exhibe_totales fills the total labels. Typing in txtLoc or txtSuc becomes a
' RowFilter on the shared DataView davCdx, and the totals, the cost pass and the report all read
' only the rows that filter leaves.
Imports System.Data.SqlClient
Namespace JalnoLor
Public Class frmIar_CalcAnvAnuLoc
    Private claExhibeLogo As New claseExhibeLogo

#Region "Conexiones a la BD"
    ''' <summary>
    ''' One SqlConnection per purpose. Each helper sets ConnectionString from modstrcnnBDOpe before
    ''' opening, because the same field is reopened after earlier calls have closed and disposed it.
    ''' </summary>
    Dim cnnBDOpe As New SqlConnection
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
#End Region

#Region "Conexiones"

    Dim dapPos As New SqlDataAdapter, cmdPos As New SqlCommand
    Dim darPos As SqlDataReader
    Dim dasPos As New DataSet, strPos As String, davPos As New DataView
    Dim datPos As New DataTable

    Private dapFec As New SqlDataAdapter
    Private dasFec As New DataSet, cmdFec As New SqlCommand
    Private strFec As String, davFec As New DataView
    Private datFec As New DataTable

    Private dapTip As New SqlDataAdapter
    Private dasTip As New DataSet, cmdTip As New SqlCommand
    Private strTip As String, davTip As New DataView
    Private datTip As New DataTable

    Dim dapLoc As New SqlDataAdapter, cmdLoc As New SqlCommand
    Dim darLoc As SqlDataReader
    Dim dasLoc As New DataSet, strLoc As String, davLoc As New DataView
    Dim datLoc As New DataTable

    Dim dapCdc As New SqlDataAdapter, cmdCdc As New SqlCommand
    Dim darCdc As SqlDataReader
    Dim dasCdc As New DataSet, strCdc As String, davCdc As New DataView
    Dim datCdc As New DataTable

    Private dapRec As New SqlDataAdapter
    Private dasRec As New DataSet, cmdRec As New SqlCommand
    Private strRec As String, davRec As New DataView
    Private datRec As New DataTable, darRec As SqlDataReader

    Private dapVnc As New SqlDataAdapter
    Private dasVnc As New DataSet, cmdVnc As New SqlCommand
    Private strVnc As String, davVnc As New DataView
    Private datVnc As New DataTable, darVnc As SqlDataReader

    Private dapBas As New SqlDataAdapter
    Private dasBas As New DataSet, cmdBas As New SqlCommand
    Private darBas As SqlDataReader
    Private strBas As String, davBas As New DataView
    Private datBas As New DataTable

    Dim dapPlu As New SqlDataAdapter, cmdPlu As New SqlCommand
    Dim darPlu As SqlDataReader
    Dim dasPlu As New DataSet, strPlu As String, davPlu As New DataView
    Dim datPlu As New DataTable

    Dim dapPlus As New SqlDataAdapter, cmdPlus As New SqlCommand
    Dim darPlus As SqlDataReader
    Dim dasPlus As New DataSet, strPlus As String, davPlus As New DataView
    Dim datPlus As New DataTable

    Dim dapAlm As New SqlDataAdapter, cmdAlm As New SqlCommand
    Dim darAlm As SqlDataReader
    Dim dasAlm As New DataSet, strAlm As String, davAlm As New DataView
    Dim datAlm As New DataTable

    Dim dapIar As New SqlDataAdapter, cmdIar As New SqlCommand
    Dim darIar As SqlDataReader
    Dim dasIar As New DataSet, strIar As String, davIar As New DataView
    Dim datIar As New DataTable
    ''' <summary>
    ''' davCdx is the view behind grdCdx. Its RowFilter decides which rows the totals, the cost pass
    ''' and the report use.
    ''' </summary>
    Dim dapCdx As New SqlDataAdapter, cmdCdx As New SqlCommand
    Dim darCdx As SqlDataReader
    Dim dasCdx As New DataSet, strCdx As String, davCdx As New DataView
    Dim datCdx As New DataTable

    Dim dapAnv As New SqlDataAdapter, cmdAnv As New SqlCommand
    Dim darAnv As SqlDataReader
    Dim dasAnv As New DataSet, strAnv As String, davAnv As New DataView
    Dim datAnv As New DataTable
    ''' <summary>
    ''' Used once per recipe by Calcular_CostoUnitarioReceta, over cnnBDOpeCdxPru, which
    ''' Calcular_CostoDeVenta opens.
    ''' </summary>
    Private dapCdxPru As New SqlDataAdapter, cmdCdxPru As New SqlCommand
    Private darCdxPru As SqlDataReader
    Private dasCdxPru As New DataSet, strCdxPru As String, davCdxPru As New DataView
    Private datCdxPru As New DataTable
    Private dapOpe As New SqlDataAdapter
    Private dasOpe As New DataSet, darOpe As SqlDataReader, cmdOpe As New SqlCommand
    Private davOpe As New DataView, strOpe As String, strDatos As String
    ''' <summary>
    ''' Shared claseCostoBasico instance. For each basic ingredient, Calcular_CostoUnitarioReceta
    ''' sets ClaveBasico, calls Calcular_CostoBasico and reads CostoBasico from it.
    ''' </summary>
    Private cmdDatos As New SqlCommand, claCtoBas As New claseCostoBasico
    ''' <summary>
    ''' dr1 holds the analysis row being processed and dr2 the recipe line being processed.
    ''' </summary>
    Private dr1, dr2 As DataRow, bolExisteSel As Boolean, intMensaje As Integer
    Private Respuesta As Object, bolError As Boolean

    Dim bolExistePos As Boolean, bolExistePlu As Boolean, bolExisteAlm As Boolean
    Dim bolExisteIar As Boolean, bolExisteLoc As Boolean, strTemporal As String
    Dim strVecPos As String, strClave As String, strCvePlu As String, strPosX As String
    Dim strPluX As String, strAlmX As String, strCveX As String, strLocal As String
    Dim strFilT As String, strFilC As String, strFilS As String, strFilTip As String
    ''' <summary>
    ''' MsgErr has eleven slots, and Msg_Error fills indexes 0 to 7.
    ''' </summary>
    Dim MsgErr(10) As String
    Dim intI As Integer, intJ As Integer, intCve As Integer

    ''' <summary>
    ''' Set once when the form is created, from the first two characters of the current directory
    ''' plus \TrfIar. A current directory of D:\work gives D:\TrfIar. The later ChDir in
    ''' Calcular_Ventas does not change this value.
    ''' </summary>
    Dim strPathOrder As String = Mid(CurDir(), 1, 2) & "\TrfIar"
    Dim strOrder1 As String = "Order1.que"
    Dim bolExistePosb As Boolean
    Dim strPluToCsv As String = "PLUtoCSV.csv"
    Dim proLoc As New Process
    Dim strLinea As String, strNumPlu As String, strNomPlu As String, strNcoPlu As String
    Dim decPr1Plu As Decimal, decPr2Plu As Decimal, decPr3Plu As Decimal
    Dim intK As Integer, intLinea As Integer, intReg As Integer, intMax As Integer
    Dim strPF As String, strPathWget As String, str1 As String, str2 As String, strPathCalc As String
    Dim strDirSie As String = "\Programas Delta"
    Dim strFue As String, strDes As String
    Dim strPathPos As String = "\Pos"
    Dim strClaveRec As String, strClaveBas As String
    Dim strFiltro As String, strFilPos As String, strFilPlu As String, strFilAlm As String
    Dim strFilLoc As String, strFilFecha As String, strFiltroX As String
    Dim decPmi As Decimal, decPreVta As Decimal, decPorCto1 As Decimal, decPorCto2 As Decimal
    Dim decCtoMap As Decimal, decCtoMao As Decimal, decCtoEqu As Decimal, decCtoDir As Decimal
    Dim decmanInt As Decimal, decUsoHer As Decimal, decCtoInd As Decimal, decCtoUni As Decimal
    Dim decCtoRec As Decimal, decPde As Decimal, decCto As Decimal, decCtoBas As Decimal, decFr As Decimal
    Dim intRec As Integer
    Dim bolExisteRec As Boolean
    Dim strClavePos As String, strTPos As String, strCve As String, strNumAlm As String
    Dim strFecVta As String, strFechag As String, strPrm As String
    ''' <summary>
    ''' Key of the single OpePrm row that supplies the sale date and the assigned branch.
    ''' </summary>
    Dim strClavePrm As String = "0001"
    ''' <summary>
    ''' Set on load by Leer_FechaVta2 and again by Calcular_registrosOrder1 when sales are
    ''' recalculated. lblFecVta shows it only on load.
    ''' </summary>
    Dim datFecVta As Date
    Dim intLoc As Integer, intHor As Integer
    Dim decSubPlu As Decimal, decTotPlu As Decimal, decSubVta As Decimal, decTotVta As Decimal
    Dim decSubImp As Decimal, decTotImp As Decimal, decTotPlus As Decimal, decPlus As Decimal
    Dim decDif As Decimal, decPor As Decimal, decCan As Decimal, decVta As Decimal
    Dim decTotCto As Decimal, decTotDif As Decimal, decTotPor As Decimal, decPluDif As Decimal
    Dim decTotPluDif As Decimal, decAju As Decimal, decTotAju As Decimal, decTotIva As Decimal
    Dim decVtaBruta As Decimal, decAjuSiva As Decimal, decTotCob As Decimal, decTotVnc As Decimal
    Dim decTotBruta As Decimal, decNet As Decimal, decMnu As Decimal, decPlu As Decimal
    Dim decPmn As Decimal, decIva As Decimal, decVnc As Decimal, decIvaVnc As Decimal
    Dim strFechaIni As String, strFechaFin As String
    Dim datFecha1 As Date, datFecha2 As Date
    Dim strFec1 As String, strFec2 As String
    Dim bolExisteSuc As Boolean
    Dim strFilSuc As String
    Dim claRegSeg As New claseRegistraSeguridad
#End Region

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Private Sub frmPru_AltTabRef_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Clearing modClavePos first means a caller sees an empty key unless the user picks a row
        ' by double-click.
        modClavePos = ""
        strPos = ""

        Msg_Error()

        ' bolExistePosb gates Calcular_Ventas. With mMet 0 and character 137 of modVecCom not '1',
        ' it needs a POS-B entry under strPathOrder. In every other case it is set true without
        ' checking.
        Select Case mMet
            Case 0
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If Dir(strPathOrder & "\POS-B") = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." & Chr(13) & Chr(13) & _
                        "Instale la Venta.", "Venta, no instalada", _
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

        '--- Quitar la opción de calcular la venta
        If modStaRep = 1 Then CalcularToolStripButton.Visible = False

        ' The sale date is read before the filters are cleared. Leer_LocAsignada must run before
        ' modNumLoc is copied into txtSuc further down.
        Leer_FechaVta2()
        Inicializar_filtros()

        grdCdx.CaptionText = "ANALISIS  DE  LA  VENTA  ANUAL  POR  LOCALIZACION"

        lblFecVta.Text = datFecVta.ToShortDateString
        strFechag = Format(datFecVta.Date, "yyyyMMdd")
        Leer_LocAsignada()
        strCdx = "SELECT * FROM vwAnvAnuLoc ORDER BY aMes, aLoc"
        ' Loads every row ordered by month, then location. No filter applies until txtLoc or
        ' txtSuc change.
        Exhibe_Cdx()

        ' Character 89 of modVecFac decides whether the branch filter is shown. When it is, the
        ' box starts with the assigned branch, and setting the text raises txtSuc_TextChanged,
        ' which refilters the grid.
        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If

        Dim frmAjustable As New claseResizeForm
        frmAjustable.ResizeForm(Me, mWidht, mHeight)
        ' mGrd is assigned just before ResizeGrid, which is called with no argument.
        mGrd = Me.grdCdx
        frmAjustable.ResizeGrid()

        Me.CenterToScreen()
        Dim claLogoSierra As New claseLogoSierra
        Call claLogoSierra.clase_ExhibeLogo()
        ' Logo and icon failures are swallowed so the form still opens without them.
        Try
            Me.PicLogo.Image = claLogoSierra.clase_picLogo1c
        Catch ex As Exception
        End Try
        Try
            Me.Icon = claLogoSierra.clase_icon
        Catch ex As Exception
        End Try

        Me.txtLoc.Focus()
    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub

    Private Sub txtLoc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLoc.TextChanged
        'Si la longitud del texto de la Clave es igual a la longitud maxima validad si exise
        If Len(Me.txtLoc.Text) = txtLoc.MaxLength Then
            Leer_Loc()

            ' Only a known location refilters the grid and enables printing. An unknown one keeps
            ' the previous filter and shows the error mark.
            If bolExisteLoc Then
                Procesa_grid()
                ErrorProv.SetError(txtLoc, "")
                Me.ImprimirToolStripButton1.Enabled = True
                txtLoc.Focus()
            Else
                ErrorProv.SetError(txtLoc, "No existe la localización")
                txtLoc.Focus()
            End If
        End If
        txtLoc.Focus()
    End Sub

    Private Sub txtLoc_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLoc.KeyDown
        If e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then
            txtLoc.Focus()
        End If
    End Sub

    Private Sub txtLoc_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLoc.KeyPress
        ' Return, Tab and Escape are swallowed, and only digits and control keys such as Backspace
        ' reach the box, so the key stays numeric.
        If e.KeyChar = ChrW(Keys.Return) Or e.KeyChar = ChrW(Keys.Tab) Or e.KeyChar = ChrW(Keys.Escape) Then
            e.Handled = True
            Exit Sub
        End If

        If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the location lookup. A chosen key in modClaveLoc is copied into txtLoc, whose
    ''' TextChanged validates it and filters the grid once it is full length.
    ''' </summary>
    Private Sub mnuConLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmCon As New frmIar_ConsultarLocs

        frmCon.ShowDialog()

        If modClaveLoc = "" Then
            txtLoc.Focus()
        Else
            txtLoc.Text = modClaveLoc
            txtLoc.Focus()
        End If
    End Sub
    Private Sub Procesa_grid()
        ' Filters davCdx, rebinds it and recomputes the total labels, in that order, so the totals
        ' cover only the visible rows.
        Ejecuta_Proceso()
        grdCdx.DataSource = davCdx
        Exhibe_totales()
    End Sub

    Private Sub Ejecuta_Proceso()

        ' Builds the RowFilter from both boxes. txtLoc '12' and txtSuc '3' give (aLoc = '12') AND
        ' (aNumSuc LIKE '3*'), and two empty boxes give an empty filter that shows all rows.
        strFilLoc = "(aLoc = " & PreparaStr(txtLoc.Text) & ")"
        ' The trailing * lets a partial branch key match as a prefix.
        strFilSuc = "(aNumSuc LIKE " & PreparaStr(txtSuc.Text & "*") & ")"
        strFiltro = ""

        If txtLoc.Text <> "" Then strFiltro = strFilLoc
        If strFiltro = "" Then
            If txtSuc.Text <> "" Then strFiltro = strFilSuc
        Else
            If txtSuc.Text <> "" Then strFiltro = strFiltro & " AND " & strFilSuc
        End If

        davCdx.RowFilter = strFiltro

    End Sub

    Private Sub Calcular_decTotImp()
        ' Sums net, adjustment, IVA, cost, aCan and aPlu over the rows davCdx currently shows. It
        ' moves the grid's current row to each row in turn, so the last visible row is current
        ' afterwards.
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

                decSubImp = davCdx.Item(grdCdx.CurrentRowIndex).Item("aNet")
                decAju = davCdx.Item(grdCdx.CurrentRowIndex).Item("aAju")
                decIva = davCdx.Item(grdCdx.CurrentRowIndex).Item("aIva")
                decCto = davCdx.Item(grdCdx.CurrentRowIndex).Item("aCto")
                decPlus = davCdx.Item(grdCdx.CurrentRowIndex).Item("aCan")
                decPluDif = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPlu")

                decTotImp = decTotImp + decSubImp
                decTotAju = decTotAju + decAju
                decTotIva = decTotIva + decIva
                decTotCto = decTotCto + decCto
                decTotPlus = decTotPlus + decPlus
                decTotPluDif = decTotPluDif + decPluDif
            Next
        End If
        ' The margin is total net minus total cost. The percentage is cost over net: 400 over 1000
        ' gives 40, which becomes 60 when character 167 of modVecCom is '1'. A zero net gives 0
        ' instead of dividing.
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

    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        ' Selects the whole current row so the highlight matches the row a double-click will hand
        ' back.
        If Me.grdCdx.CurrentRowIndex <> -1 Then Me.grdCdx.Select(Me.grdCdx.CurrentRowIndex)
    End Sub

    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        ' A double-click hands the row's aPos and aPlu keys to the caller through modClavePos and
        ' modClavePlu, then closes the form.
        If Me.grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    Private Sub Asigna_campos()
        modClavePos = davCdx.Item(Me.grdCdx.CurrentRowIndex).Item("aPos").ToString.Trim
        modClavePlu = davCdx.Item(Me.grdCdx.CurrentRowIndex).Item("aPlu").ToString.Trim
    End Sub

    Private Sub Leer_Iar2()
        ' Sets bolExisteIar when OpeIar has a row for strCveX. cnnBDOpeIar must already be open,
        ' because this method never opens it.
        Try
            bolExisteIar = False

            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = " & PreparaStr(strCveX)
            cmdIar = New SqlCommand(strIar, cnnBDOpeIar)
            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpeIar)
            darIar = cmdIar.ExecuteReader
            If darIar.HasRows Then bolExisteIar = True

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()
        End Try
    End Sub
    'Exhibe filtrado
    Private Sub Exhibe_Cdx()
        ' Runs whatever query is in strCdx, so callers set it first. The result replaces dasCdx
        ' and davCdx, which drops any previous RowFilter.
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
        Catch Exp As Exception
            MessageBox.Show(Exp.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try

        ' Printing needs at least one row and a typed location key.
        If davCdx.Count > 0 Then
            If txtLoc.Text <> "" Then
                ImprimirToolStripButton1.Enabled = True
            Else
                ImprimirToolStripButton1.Enabled = False
            End If
        Else
            ImprimirToolStripButton1.Enabled = False
        End If

        ' The derived columns must be filled before Exhibe_totales sums them.
        Calcular_Porcentajes()

        Exhibe_totales()

    End Sub
    Private Sub Calcular_Porcentajes()
        ' Fills the derived columns of each tabCdx row. aDif is net minus cost, aPor is cost over
        ' net as a percentage, and aPmn is aPlu over aMnu as a percentage, so aPlu 5 with aMnu 20
        ' gives 25.
        For intJ = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intJ)
                Try
                    decVta = dr1.Item("aImp")
                    decCto = dr1.Item("aCto")
                    decMnu = dr1.Item("aMnu")
                    decPlu = dr1.Item("aPlu")
                    decAju = dr1.Item("aAju")
                    decIva = dr1.Item("aIva")
                    decNet = dr1.Item("aNet")

                    dr1.Item("aDif") = dr1.Item("aNet") - dr1.Item("aCto")
                    decAjuSiva = decAju / (1 + (modIva / 100))

                    'Cálculo del porcentaje
                    If decNet <= 0 Then
                        decPor = 0
                    Else
                        decPor = (decCto / decNet) * 100
                        If Mid(modVecCom, 167, 1) = "1" Then
                            decPor = 100 - decPor
                        End If
                    End If

                    ' A zero aMnu gives 0 instead of dividing.
                    If decMnu = 0 Then
                        decPmn = 0
                    Else
                        decPmn = (decPlu / decMnu) * 100
                    End If

                    dr1.Item("aPor") = decPor
                    dr1.Item("aPmn") = decPmn

                    ' These must be written in this order, because aCot reads the aNe2 and aIvt
                    ' just written and aBru reads aCot. aNet 100, aVnc 10, aIva 16, aIvn 1.6 and
                    ' aAju 5 give aNe2 110, aIvt 17.6, aCot 127.6 and aBru 132.6.
                    dr1.Item("aNe2") = dr1.Item("aNet") + dr1.Item("aVnc")
                    dr1.Item("aIvt") = dr1.Item("aIva") + dr1.Item("aIvn")
                    dr1.Item("aCot") = dr1.Item("aNe2") + dr1.Item("aIvt")
                    dr1.Item("aBru") = dr1.Item("aCot") + dr1.Item("aAju")

                Catch Exp As Exception
                    MessageBox.Show(Exp.Message.ToString)
                End Try

            Catch Exp As Exception
                MessageBox.Show(Exp.Message.ToString)
            End Try
        Next

    End Sub
    Private Sub Exhibe_totales()
        ' Column totals come from the visible rows, but the vwVnc amount is added whole, because
        ' this form never filters vwVnc by location or branch.
        Calcular_decTotImp()

        Leer_Vnc()
        Try
            ' Compute over an empty table returns DBNull, which CDec rejects, so an empty vwVnc
            ' lands in the Catch and counts as 0.
            decVnc = CDec(datVnc.Compute("SUM(aImp)", ""))
        Catch Exp As Exception
            decVnc = 0
        End Try
        ' When modIvi is '1' the vwVnc amount already includes IVA and is split: 116 with modIva
        ' 16 gives IVA 16 and net 100. Otherwise IVA is added on top, so 100 gives 16.
        If modIvi = "1" Then
            decIvaVnc = decVnc - (decVnc / (1 + (modIva / 100)))
            decVnc = decVnc - decIvaVnc
        Else
            decIvaVnc = decVnc * (modIva / 100)
        End If

        ' The gross sale is net plus IVA plus adjustments over the visible rows.
        decVtaBruta = decTotImp + decTotIva + decTotAju

        decTotCob = decTotVnc + decTotImp + decTotIva + decVnc
        decTotBruta = decTotCob + decTotAju

        'Exhibe los totales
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
        ' This later assignment replaces the earlier one, so lblVnc shows the vwVnc amount with
        ' its IVA included.
        lblVnc.Text = Format(decVnc + decIvaVnc, "#,##0.00")
    End Sub

#Region " Procedimientos para la Clave de Máquina "

    Private Sub Cargar_plus()
        ' Loads the query held in strPlus into davPlus. strPlus must be set beforehand, because
        ' this method only reads it.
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

        Catch Exp As Exception
            MessageBox.Show(Exp.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            dapPlus.Dispose()
            dasPlus.Dispose()
            cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()
        End Try
    End Sub
    Private Sub Cargar_Pos()
        ' Loads all of vwPos into davPos over its own connection, which is opened and closed here.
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

        Catch Exp As Exception
            MessageBox.Show(Exp.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            dapPos.Dispose()
            dasPos.Dispose()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try
    End Sub

#End Region

#Region "Procedimientos para la CLAVE"
    ''' <summary>
    ''' Fills the shared message table that validation methods such as ValidaDesc index into.
    ''' </summary>
    Private Sub Msg_Error()
        'Arreglo con los mensajes de error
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
    ''' Fails, beeps and marks txtDesc when the description is empty or starts with a space. Only
    ''' the first character is checked, so inner spaces pass.
    ''' </summary>
    Private Function ValidaDesc() As Boolean
        'Validar la Descripcion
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
    ''' Turns a value into a SQL literal for the concatenated statements. Blank or all-space text
    ''' becomes the bare word NULL. Otherwise quotes are doubled and the trimmed text is wrapped, so
    ''' a'b becomes 'a''b'. Decimals passed in are converted to text first.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        ' SI el texto = "", regresar NULL
        If strValor.Trim = "" Then Return "NULL"
        'Si no es nulo evitar separador de texto en el valor y encerrar todo el valor ente comillas simples
        strValor = Replace(strValor, "'", "''")
        Return "'" & strValor.Trim & "'"
    End Function
    Private Sub Exhibe_mensaje()
        ' intMensaje 1 asks a Yes/No question and leaves the answer in Respuesta. 2 only warns,
        ' and any other value shows nothing.
        Select Case intMensaje
            Case 1 ' Mensaje para verificar si se borra o no
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            Case 2 ' Mensaje de registro relacionado
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select
    End Sub
    Private Sub Borrar_Catalogo_plus()
        ' Empties OpePlu completely, since there is no WHERE clause. The statement runs through
        ' strDatos in Actualiza_datosOpe.
        Try

            strOpe = "DELETE FROM OpePlu"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()

        Catch Exp As Exception
            MessageBox.Show(Exp.Message)

        End Try
    End Sub
    Private Sub Borrar_TabRefTot()
        ' Empties OpeIar2 completely in the same way, through strDatos.
        Try

            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()

        Catch Exp As Exception
            MessageBox.Show(Exp.Message)

        End Try
    End Sub

#End Region

#Region "Actualiza datos en la BD"

    Private Sub Actualiza_datos2()
        ' Runs strDatos on cnnBDOpe without opening or closing it, so it works only while a caller
        ' such as Calcular_Ventas holds that connection open.
        Try

            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch Exp As Exception
            MessageBox.Show(Exp.Message)
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Blank input returns the text NULL. Otherwise single quotes are removed outright rather than
    ''' doubled, so a'b becomes ab.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String
        ' SI el texto = "", regresar NULL
        If strValor.Trim = "" Then Return "NULL"
        'Si no es nulo quitar las comillas simples del valor
        Return Replace(strValor, "'", "").Trim
    End Function
    Private Sub Actualiza_datosOpe()
        ' Opens cnnBDOpe itself, runs strDatos and closes the connection again in Finally, even
        ' after an error.
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch ExSql As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' For each row that the filtered view shows, fills aCto, aDif and aPor from the recipe whose
    ''' key is "5" plus the row's aPlu. Both connections are opened here because Leer_Rec and
    ''' Calcular_CostoUnitarioReceta use them without opening them.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()
        'Abrir BD de Recetas
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()

        'Segundo cursor
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()

        'Calcular costo
        For intI = 0 To davCdx.Count - 1
            Try

                ' Rows come from the filtered view, so only the rows that pass the current filter
                ' get costed. The writes land in the underlying table row.
                dr1 = davCdx.Item(intI).Row

                ' Recipe keys are '5' followed by the PLU, so aPlu 00123 gives 500123.
                strClaveRec = "5" & dr1.Item("aPlu")
                decCan = dr1.Item("aCan")
                decVta = dr1.Item("aImp")

                'Buscar la clave de la receta
                Leer_Rec()
                'Calcular costo de mano de obra
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0
                ' Called with every accumulator zeroed above, because it adds into them rather
                ' than assigning. Without the reset, the previous row's recipe would carry over.
                Calcular_CostoUnitarioReceta()

                ' Cost is unit cost times quantity sold, so unit 12.5 and aCan 4 give 50, and aDif
                ' is aImp minus that cost. The percentage here divides by aImp, and the character
                ' 167 flag of modVecCom is not applied.
                dr1.Item("aCto") = decCtoUni * decCan
                dr1.Item("aDif") = decVta - (decCtoUni * decCan)
                If dr1.Item("aImp") = 0 Then
                    dr1.Item("aPor") = 0
                Else
                    dr1.Item("aPor") = (dr1.Item("aCto") / dr1.Item("aImp")) * 100
                End If
            Catch Exp As Exception
                MessageBox.Show(Exp.Message.ToString)
            End Try
        Next

        'Cerrar BD de recetas
        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()

        'cerrar BD segundo grid
        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()

    End Sub
    Private Sub Leer_Rec()
        ' Reads columns 10 to 13 of the OpeRec row for strClaveRec into decPmi, decPreVta,
        ' decPorCto1 and decPorCto2. Each falls back to 0 when null or not a decimal. Needs
        ' cnnBDOpeRec open.
        Try
            bolExisteRec = False

            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = " & PreparaStr(strClaveRec)
            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)
            darRec = cmdRec.ExecuteReader

            If darRec.HasRows Then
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
        Catch Exp As Exception
            MessageBox.Show(Exp.Message.ToString)
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            darRec.Close()
        End Try
    End Sub
    Private Sub Leer_Vnc()
        ' Reloads all of vwVnc into datVnc on every call, so each refresh of the totals runs this
        ' query again.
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

        Catch Exp As Exception
            MessageBox.Show(Exp.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            dapVnc.Dispose()
            dasVnc.Dispose()
            cnnBDOpeVnc.Close()
            cnnBDOpeVnc.Dispose()
        End Try
    End Sub
    Private Sub Calcular_CostoUnitarioReceta()
        ' Builds a unit cost from the recipe's lines in vwCdx, read over cnnBDOpeCdxPru, which the
        ' caller opens. Each line costs aVol raised by its aPde percentage, times a price.
        Try

            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveRec)
            dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            dasCdxPru = New DataSet
            dapCdxPru.Fill(dasCdxPru, "tabCdxPru")
            datCdxPru = dasCdxPru.Tables("tabCdxPru")

            If Not dasCdxPru Is Nothing Then
                davCdxPru = New DataView
                davCdxPru = dasCdxPru.Tables("tabCdxPru").DefaultView
                'Buscar costo de insumos
                decCtoRec = 0
                For intJ = 0 To davCdxPru.Count - 1
                    Try
                        dr2 = dasCdxPru.Tables("tabCdxPru").Rows(intJ)
                        Try
                            decPde = dr2.Item("aPde")
                        Catch Exc As Exception
                            decPde = 0
                        End Try
                        ' Ingredient keys starting with '4' use the claseCostoBasico cost divided
                        ' by the OpeBas factor: aVol 2, aPde 0, basic cost 30 and factor 3 give
                        ' 20. All other keys use aPan: aVol 2, aPde 10 and aPan 5 give 11.
                        If Mid(dr2.Item("aIns"), 1, 1) = "4" Then
                            strClaveBas = dr2.Item("aIns")
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            ' decFr starts at 1, so a missing OpeBas row leaves the basic cost
                            ' undivided.
                            decFr = 1
                            Leer_decFr()
                            decCto = dr2.Item("aVol") * (1 + (decPde / 100)) * (decCtoBas / decFr)
                            ' Inside this branch the first character is always '4', so the cost
                            ' always goes to decCtoMap.
                            Select Case Val(Mid(dr2.Item("aIns"), 1, 1))
                                Case 0, 1, 4
                                    decCtoMap = decCtoMap + decCto
                                Case 2
                                    decCtoMao = decCtoMao + decCto
                                Case 3
                                    decCtoEqu = decCtoEqu + decCto
                            End Select
                        Else
                            Try
                                decCto = dr2.Item("aVol") * (1 + (decPde / 100)) * dr2.Item("aPan")
                                ' The leading digit picks the bucket: 0, 1 and 4 go to decCtoMap,
                                ' 2 to decCtoMao and 3 to decCtoEqu. Any other leading character
                                ' is costed but not added. A failure in this arithmetic, such as a
                                ' null aPan, skips the line silently.
                                Select Case Val(Mid(dr2.Item("aIns"), 1, 1))
                                    Case 0, 1, 4
                                        decCtoMap = decCtoMap + decCto
                                    Case 2
                                        decCtoMao = decCtoMao + decCto
                                    Case 3
                                        decCtoEqu = decCtoEqu + decCto
                                End Select
                            Catch exL As Exception
                            End Try
                        End If
                    Catch Exp As Exception
                        MessageBox.Show(Exp.Message.ToString)
                    End Try
                Next

                ' Surcharges are decPmi percent of decCtoMao, modDecUsoHer percent of decCtoMao
                ' and modDecInd percent of decCtoMap. Map 50, Mao 20, Equ 10, decPmi 10,
                ' modDecUsoHer 5 and modDecInd 20 give 2, 1 and 10, so the unit cost is 93.
                decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                decmanInt = decCtoMao * (decPmi / 100)
                decUsoHer = decCtoMao * (modDecUsoHer / 100)
                decCtoInd = decCtoMap * (modDecInd / 100)

                decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decmanInt + decUsoHer + decCtoInd
            End If

        Catch Exp As Exception
            MessageBox.Show(Exp.Message.ToString)

        Finally
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()
        End Try
    End Sub
    Private Sub Leer_decFr()
        ' Opens and closes cnnBDOpe itself and reads column 9 of the OpeBas row for strClaveBas
        ' into decFr. A null or non-decimal value becomes 1.
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = " & PreparaStr(strClaveBas)
            cmdBas = New SqlCommand(strBas, cnnBDOpe)
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpe)
            darBas = cmdBas.ExecuteReader

            If darBas.HasRows Then
                If darBas.Read Then
                    Try
                        decFr = darBas.GetDecimal(9)
                    Catch Exc As Exception
                        decFr = 1
                    End Try
                End If
            End If
        Catch Exp As Exception
            MessageBox.Show(Exp.Message.ToString)
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()

            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    Private Sub Leer_TabRef()
        ' Reads column 3 of the OpeIar row for strClave into strNumAlm, keeping '001' when the row
        ' or value is missing. Needs cnnBDOpeIar open, as Calcular_Ventas leaves it during its
        ' loop.
        Try
            strNumAlm = "001"

            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = " & PreparaStr(strClave)
            cmdIar = New SqlCommand(strIar, cnnBDOpeIar)
            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpeIar)
            darIar = cmdIar.ExecuteReader

            If darIar.HasRows Then
                If darIar.Read Then
                    Try
                        strNumAlm = darIar.GetString(3)
                    Catch Exp As Exception
                        strNumAlm = "001"
                    End Try
                    bolExisteIar = True
                End If
            End If
        Catch Exp As Exception
            MessageBox.Show(Exp.Message.ToString)
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()
        End Try
    End Sub

    Private Sub Calcular_Ventas()

        ' Leaves silently unless bolExistePosb is set and Order1.que exists.
        If Not bolExistePosb OrElse Dir(strPathOrder & "\" & strOrder1) = "" Then Exit Sub

        ' OpeVta is emptied first, so each run rebuilds it from the file alone. The count pass
        ' then also sets datFecVta from the first line.
        Borrar_Ventas()
        Calcular_registrosOrder1()

        ChDir(strPathOrder)

        Try
            ' All three connections stay open for the whole loop, because Leer_TabRef, Leer_PluVta
            ' and Actualiza_datos2 use them without opening them.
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

                ' Only lines with '1' at position 9, no 'V' at 30 and no '9' at 31 are taken. The
                ' PLU is the five characters starting at 31.
                If Mid(strLinea, 9, 1) = "1" Then
                    If Mid(strLinea, 30, 1) <> "V" Then
                        If Mid(strLinea, 31, 1) <> "9" Then
                            strNumPlu = Mid(strLinea, 31, 5)
                            Try
                                Try
                                    strLocal = Mid(strLinea, 111, 1)
                                Catch Exp As Exception
                                    strLocal = "1"
                                End Try

                                ' This is a string comparison, so any character outside '1' to
                                ' '9', including the empty one from a short line, becomes '1'.
                                If strLocal < "1" Or strLocal > "9" Then
                                    strLocal = "1"
                                End If

                                Try
                                    strTPos = Mid(strLinea, 17, 2)
                                Catch Exp As Exception
                                    strTPos = "1"
                                End Try
                                ' A type outside '01' to '09' becomes '05'. '10' and two spaces
                                ' both give '05'.
                                If strTPos < "01" Or strTPos > "09" Then
                                    strTPos = "05"
                                End If

                                ' A '.' at position 66 means the quantity is the eight characters
                                ' from 61 read by Val. Otherwise the single character at 29 is the
                                ' quantity.
                                If Mid(strLinea, 66, 1) = "." Then
                                    Try
                                        decSubPlu = Val(Mid(strLinea, 61, 8))
                                    Catch Exc As Exception
                                        decSubPlu = 0
                                    End Try

                                Else
                                    Try
                                        decSubPlu = Val(Mid(strLinea, 29, 1))
                                    Catch Exc As Exception
                                        decSubPlu = 0
                                    End Try

                                End If
                                ' The amount is the eight characters from 70. Val skips spaces and
                                ' stops at the first non-numeric character, so a blank field gives
                                ' 0.
                                decSubVta = Val(Mid(strLinea, 70, 8))

                                ' With 'm' at position 80, the line is recorded only when position
                                ' 45 is also 'm'. Without it, every line that reaches here is
                                ' recorded.
                                If Mid(strLinea, 80, 1) = "m" Then
                                    If Mid(strLinea, 45, 1) = "m" Then
                                        Crear_PluVta()
                                    End If
                                Else
                                    Crear_PluVta()
                                End If

                            Catch Exc As Exception
                            End Try
                        End If
                    End If
                End If
            Loop
        Catch Exp As Exception
            MessageBox.Show(Exp.Message)
        Finally
            ' File number 3 is closed and all three connections are released even when the loop
            ' throws.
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
    Private Sub Crear_PluVta()

        ' The key is the two-character type plus the five-character PLU, so '05' and '00123' give
        ' '0500123'.
        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        Leer_TabRef()
        ' Totals are zeroed before Leer_PluVta, so a new key starts from 0 while an existing key
        ' resumes from its stored quantity and amount. The line's values are then added and
        ' written back.
        decTotPlu = 0
        decTotVta = 0
        Leer_PluVta()

        decTotPlu = decTotPlu + decSubPlu
        decTotVta = decTotVta + decSubVta
        Grabar_PluVta()

    End Sub
    Private Sub Borrar_Ventas()
        Try

            ' Runs before the file pass through Actualiza_datosOpe, which opens and closes
            ' cnnBDOpe itself.
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()

        Catch Exp As Exception
            MessageBox.Show(Exp.Message)

        End Try
    End Sub
    Private Sub Calcular_registrosOrder1()


        ' Counts the lines of Order1.que into intReg and intMax, and takes positions 41 to 46 of
        ' the first line as the sale date.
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
        Catch

        Finally
            FileClose(1)
        End Try

        intMax = intReg
        Try
            ' The six characters are month, day and year, two digits each. If DateSerial throws,
            ' the date falls back to today.
            datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), Val(Mid(strFecVta, 1, 2)), Val(Mid(strFecVta, 3, 2)))
        Catch
            datFecVta = Today
        End Try

    End Sub
    Private Sub Leer_PluVta()
        ' Looks up strCve in OpeVta over cnnBDOpePlu. Columns 5 and 6 become the running quantity
        ' and amount, and bolExistePlu tells Grabar_PluVta whether to update or insert.
        Try
            'Localizar la clave del plu
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = " & PreparaStr(strCve)
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader

            If darPlu.HasRows Then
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
        Catch Exp As Exception
            MessageBox.Show(Exp.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
        End Try
    End Sub

    Private Sub Grabar_PluVta()
        Try
            If bolExistePlu = True Then

                ' The update overwrites quantity and amount with the accumulated totals rather
                ' than adding to them in SQL.
                strCdc = "UPDATE OpeVta SET OpeVta_Can = " & PreparaStr(decTotPlu) & _
 " ,OpeVta_Imp = " & PreparaStr(decTotVta) & _
 " WHERE OpeVta_Cve = " & PreparaStr(strCve)


                dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)

                strDatos = strCdc
                ' Runs on cnnBDOpe, which Calcular_Ventas holds open during the loop.
                Actualiza_datos2()

            Else

                ' The insert relies on the column order of OpeVta: key, type, PLU, local,
                ' strNumAlm, quantity, amount and modNumLoc.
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

        Catch Exp As Exception
            MessageBox.Show(Exp.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)


        Finally
            dapCdc.Dispose()
        End Try
    End Sub
    Private Sub Leer_FechaVta2()
        Try

            ' Today is kept when the OpePrm row is missing or column 68 does not hold a date.
            datFecVta = Today.Date

            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)

            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader

            If darOpe.HasRows Then
                If darOpe.Read Then
                    Try
                        datFecVta = darOpe.GetDateTime(68)

                    Catch Exc As Exception
                        datFecVta = Today.Date
                    End Try
                End If

            End If

        Catch Exp As Exception
            MessageBox.Show(Exp.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    Private Sub Leer_Loc()
        Try

            bolExisteLoc = False

            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()

            ' Looks up the typed key in OpeLoc through a parameter, sending a blank key as DBNull
            ' rather than an empty string. On a hit, column 1 goes into lblLoc and bolExisteLoc is
            ' set.
            strLoc = "SELECT * FROM OpeLoc WHERE OpeLoc_Cve = @Cve"
            cmdLoc = New SqlCommand(strLoc, cnnBDOpeLoc)
            If txtLoc.Text.Trim = "" Then
                cmdLoc.Parameters.AddWithValue("@Cve", DBNull.Value)
            Else
                cmdLoc.Parameters.AddWithValue("@Cve", txtLoc.Text.Trim)
            End If
            dapLoc.SelectCommand = New SqlCommand(strLoc, cnnBDOpeLoc)
            darLoc = cmdLoc.ExecuteReader

            If darLoc.HasRows Then
                If darLoc.Read Then
                    Try
                        lblLoc.Text = darLoc.GetString(1).Trim
                    Catch Exc As Exception
                    End Try
                    bolExisteLoc = True
                End If
            End If
        Catch Exp As Exception
            MessageBox.Show(Exp.Message.ToString)
        Finally
            cmdLoc.Dispose()
            dapLoc.Dispose()
            If darLoc IsNot Nothing Then darLoc.Close()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()
        End Try
    End Sub
    Private Sub Inicializar_filtros()

        ' Clears both filter boxes, the branch globals, the location name and the error marks, and
        ' disables printing until a location is confirmed.
        txtSuc.Text = ""
        mNumLocF = ""
        mNomLocF = ""
        ErrorProv.SetError(txtSuc, "")

        txtLoc.Text = ""
        lblLoc.Text = ""
        ErrorProv.SetError(txtLoc, "")

        ImprimirToolStripButton1.Enabled = False

    End Sub

    Private Sub txtSuc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSuc.TextChanged
        ' Unlike txtLoc, every change refilters the grid, and partial keys match as prefixes
        ' through LIKE. At full length the key is checked against OpeSuc and kept in mNumLocF for
        ' the report header.
        If Len(Me.txtSuc.Text) = txtSuc.MaxLength Then
            mNumLocF = txtSuc.Text
            Leer_Suc()
            If Not bolExisteSuc Then
                Beep()
                ErrorProv.SetError(txtSuc, "No existe sucursal")
            Else
                ErrorProv.SetError(Me.txtSuc, "")
            End If
        End If
        Procesa_grid()
    End Sub

    Private Sub txtSuc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSuc.KeyDown
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Return Then
            ' Pads with zeros to three characters, so '7' becomes '007'.
            txtSuc.Text = StrDup(3 - Len(txtSuc.Text.Trim), "0") & txtSuc.Text.Trim
        End If
    End Sub

    Private Sub txtSuc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSuc.KeyPress
        'Define las teclas aceptadas
        If e.KeyChar = ChrW(Keys.Return) Or e.KeyChar = ChrW(Keys.Tab) Or e.KeyChar = ChrW(Keys.Escape) Then
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            ' Accepted keys are passed on to the form's own OnKeyPress.
            OnKeyPress(e)
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub Leer_Suc()
        Try
            ' Same pattern as Leer_Loc, but against OpeSuc over cnnBDLoc, reusing the cmdLoc,
            ' dapLoc and darLoc fields. The branch name from column 1 goes into mNomLocF.
            bolExisteSuc = False

            cnnBDLoc.ConnectionString = modstrcnnBDOpe
            cnnBDLoc.Open()
            strLoc = "SELECT * FROM OpeSuc WHERE OpeSuc_Cve = @Cve"
            cmdLoc = New SqlCommand(strLoc, cnnBDLoc)
            If txtSuc.Text.Trim = "" Then
                cmdLoc.Parameters.AddWithValue("@Cve", DBNull.Value)
            Else
                cmdLoc.Parameters.AddWithValue("@Cve", txtSuc.Text.Trim)
            End If
            dapLoc.SelectCommand = New SqlCommand(strLoc, cnnBDLoc)
            darLoc = cmdLoc.ExecuteReader

            If darLoc.HasRows Then
                If darLoc.Read Then
                    Try
                        mNomLocF = darLoc.GetString(1).Trim()
                    Catch Exc As Exception
                        mNomLocF = ""
                    End Try

                    bolExisteSuc = True
                End If
            End If
        Catch Exp As Exception
            MessageBox.Show(Exp.Message.ToString)
        Finally
            cmdLoc.Dispose()
            dapLoc.Dispose()
            If darLoc IsNot Nothing Then darLoc.Close()
            cnnBDLoc.Close()
            cnnBDLoc.Dispose()
        End Try
    End Sub

    Private Sub Leer_LocAsignada()
        Try

            ' Reads the assigned branch from columns 119 and 120 of OpePrm row '0001' into
            ' modNumLoc and modNomLoc. A missing number becomes '000' and a missing name ''.
            ' Without the row, both globals keep their earlier values.
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)

            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader

            If darOpe.HasRows Then
                If darOpe.Read Then

                    Try
                        mstrLoc = darOpe.GetString(119).Trim
                    Catch Exc As Exception
                        mstrLoc = "000"
                    End Try
                    modNumLoc = mstrLoc
                    Try
                        modNomLoc = darOpe.GetString(120).Trim
                    Catch Exc As Exception
                        modNomLoc = ""
                    End Try

                End If

            End If
        Catch Exp As Exception
            MessageBox.Show(Exp.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    Private Sub ConsultarLocalizacionesToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConsultarLocalizacionesToolStripMenuItem1.Click
        ' After the lookup dialog, a non-empty modNumLoc goes into txtSuc, which refilters the
        ' grid. It is also copied, with its name, into the branch globals the report header uses.
        Cursor.Current = Cursors.WaitCursor

        Dim frmNvoRep As New frmIar_ConsultarLoc
        frmNvoRep.ShowDialog()

        If modNumLoc <> "" Then
            txtSuc.Text = modNumLoc
            mNumLocF = modNumLoc
            mNomLocF = modNomLoc
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        ' Resets the filters and reloads every row. When character 89 of modVecFac is '1', it then
        ' restores the assigned branch.
        Cursor.Current = Cursors.WaitCursor

        Inicializar_filtros()
        strCdx = "SELECT * FROM vwAnvAnuLoc ORDER BY aMes, aLoc"
        Exhibe_Cdx()

        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If

        txtLoc.Focus()

        Cursor.Current = Cursors.Default
    End Sub
    Private Sub CalcularToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        ' Order matters: OpeVta is rebuilt from the file, the view is reloaded, the filter is
        ' applied again, and only then are the visible rows costed and the totals recomputed. The
        ' costs written here live only in the loaded table until the next reload.
        Calcular_Ventas()
        strCdx = "SELECT * FROM vwAnvAnuLoc ORDER BY aMes, aLoc"
        Exhibe_Cdx()
        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If
        ' Reapplies the filter so the cost pass covers only the rows the filters select.
        Ejecuta_Proceso()

        Calcular_CostoDeVenta()
        Exhibe_totales()
    End Sub

    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        Cursor.Current = Cursors.WaitCursor

        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        ' The second assignment wins, so the report receives 'ANUAL'.
        modFecVta = "ANUAL"
        modFiltros = ""

        Dim frmImpReportes As frmIar_ImpReportes

        'filtros generales
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If txtLoc.Text <> "" Then
            modFiltros = modFiltros & "   - Localización: " & txtLoc.Text & " " & lblLoc.Text.Trim
        End If

        If Mid(modVecFac, 89, 1) = "1" Then
            modFiltros = modFiltros & "   -   " & mNumLocF & " " & mNomLocF
        End If

        ' Report totals are handed over through module globals. modAju is parsed back from the
        ' formatted label text.
        modPorc = decTotPor
        modAju = CDec(lblAju.Text)
        modVnc = decVnc

        modDecIva = decTotIva
        modIvaVnc = decIvaVnc

        modRep = 24
        ' The report receives davCdx itself, so it sees exactly the filtered rows with their
        ' derived and costed columns.
        modDataView = davCdx

        ' mStaPv mirrors the character 167 flag of modVecCom that inverts the percentages.
        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If

        frmImpReportes = New frmIar_ImpReportes
        frmImpReportes.ShowDialog()
        ' Once the report dialog closes, the action is logged through Registra_seguridad with the
        ' filter text.
        strTipo = "R"
        strActividad = "Reporte: Analisis de la venta por localización  -  " & modFiltros
        Registra_seguridad()

        Cursor.Current = Cursors.Default

    End Sub


End Class
End Namespace
