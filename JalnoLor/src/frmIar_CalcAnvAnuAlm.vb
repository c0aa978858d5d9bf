' Shows an annual sales analysis per warehouse, read from the view vwAnvAnuAlm, and lets the user
' narrow it by warehouse and branch while derived margins and footer totals are shown. Exhibe_Cdx
' loads the view into the form-wide dasCdx/davCdx pair, Calcular_Porcentajes fills derived columns
' in memory, and Ejecuta_Proceso, Calcular_decTotImp and Exhibe_totales filter and total whatever
' the view exposes. The Calcular button first rebuilds table OpeVta from the fixed-width file
' Order1.que, then reloads the view and recosts each visible row from its recipe. Most state lives
' in instance fields and in module variables (mod*, m*) that these methods share, so the order of
' calls matters.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Windows.Forms.DataGrid
Imports Microsoft.VisualBasic
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Text
Namespace JalnoLor
Public Class frmIar_CalcAnvAnuAlm
    Inherits System.Windows.Forms.Form

    ' Instancia a la clase 
    Dim claExhibeLogo As New claseExhibeLogo
    ''' <summary>
    ''' Each loader sets ConnectionString, opens the connection, and then closes and disposes it in
    ''' Finally, so the string is reassigned before every Open. Lookups that run inside a loop, such
    ''' as those on cnnBDOpeIar, cnnBDOpePlu or cnnBDOpeRec, expect the calling loop to have opened
    ''' the field already.
    ''' </summary>
    Private cnnBDOpe As New SqlConnection
    Private cnnBDLoc As New SqlConnection
    Private cnnBDOpePos As New SqlConnection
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
    ' Declara variables sql, tto, posicion(pos)
    Private dapPos As New SqlDataAdapter
    Private cmdPos As New SqlCommand
    Private darPos As SqlDataReader
    Private dasPos As New DataSet
    Private strPos As String
    Private davPos As New DataView
    Private datPos As New DataTable
    ' Declara variables sql, tto, fecha
    Private dapFec As New SqlDataAdapter
    Private dasFec As New DataSet
    Private cmdFec As New SqlCommand
    Private strFec As String
    Private davFec As New DataView
    Private datFec As New DataTable
    ' Declara variables sql, tto, TipoTicket(Tip)
    Private dapTip As New SqlDataAdapter
    Private dasTip As New DataSet
    Private cmdTip As New SqlCommand
    Private strTip As String
    Private davTip As New DataView
    Private datTip As New DataTable
    ' Declara variables sql, tto, localidad(Loc)
    Private dapLoc As New SqlDataAdapter
    Private cmdLoc As New SqlCommand
    Private darLoc As SqlDataReader
    Private dasLoc As New DataSet
    Private strLoc As String
    Private davLoc As New DataView
    Private datLoc As New DataTable
    ' Declara variables sql, tto, convenio(Cdc)
    Private dapCdc As New SqlDataAdapter
    Private cmdCdc As New SqlCommand
    Private darCdc As SqlDataReader
    Private dasCdc As New DataSet
    Private strCdc As String
    Private davCdc As New DataView
    Private datCdc As New DataTable
    ' Declara variables sql, tto, Recetas(Rec)
    Private dapRec As New SqlDataAdapter
    Private dasRec As New DataSet
    Private cmdRec As New SqlCommand
    Private strRec As String
    Private davRec As New DataView
    Private datRec As New DataTable
    Private darRec As SqlDataReader
    ' Declara variables sql, tto, Ventas No Consideradas(Vnc)
    Private dapVnc As New SqlDataAdapter
    Private dasVnc As New DataSet
    Private cmdVnc As New SqlCommand
    Private strVnc As String
    Private davVnc As New DataView
    Private datVnc As New DataTable
    Private darVnc As SqlDataReader
    ' Declara variables sql, tto, Costos Basicos (Bas)
    Private dapBas As New SqlDataAdapter
    Private dasBas As New DataSet
    Private cmdBas As New SqlCommand
    Private darBas As SqlDataReader
    Private strBas As String
    Private davBas As New DataView
    Private datBas As New DataTable
    ' Declara variables sql, tto, plu(Plu)
    Private dapPlu As New SqlDataAdapter
    Private cmdPlu As New SqlCommand
    Private darPlu As SqlDataReader
    Private dasPlu As New DataSet
    Private strPlu As String
    Private davPlu As New DataView
    Private datPlu As New DataTable
    ' Declara variables sql, tto, plus(Plus)
    Private dapPlus As New SqlDataAdapter
    Private cmdPlus As New SqlCommand
    Private darPlus As SqlDataReader
    Private dasPlus As New DataSet
    Private strPlus As String
    Private davPlus As New DataView
    Private datPlus As New DataTable
    ' Declara variables sql, tto, almacen(Alm)
    Private dapAlm As New SqlDataAdapter
    Private cmdAlm As New SqlCommand
    Private darAlm As SqlDataReader
    Private dasAlm As New DataSet
    Private strAlm As String
    Private davAlm As New DataView
    Private datAlm As New DataTable
    ' Declara variables sql, tto, Inventario y costos de venta(Iar)
    Private dapIar As New SqlDataAdapter
    Private cmdIar As New SqlCommand
    Private darIar As SqlDataReader
    Private dasIar As New DataSet
    Private strIar As String
    Private davIar As New DataView
    Private datIar As New DataTable
    ' Declara variables sql, tto, analisis de la venta (Cdx)
    Private dapCdx As New SqlDataAdapter
    Private cmdCdx As New SqlCommand
    Private darCdx As SqlDataReader
    Private dasCdx As New DataSet
    Private strCdx As String
    Private davCdx As New DataView
    Private datCdx As New DataTable

    ' Declara variables sql, tto, analisis de la venta (Anv)
    Private dapAnv As New SqlDataAdapter
    Private cmdAnv As New SqlCommand
    Private darAnv As SqlDataReader
    Private dasAnv As New DataSet
    Private strAnv As String
    Private davAnv As New DataView
    Private datAnv As New DataTable

    ' Declara variables sql, tto, analisis de la venta (CdxPru)
    Private dapCdxPru As New SqlDataAdapter
    Private cmdCdxPru As New SqlCommand
    Private darCdxPru As SqlDataReader
    Private dasCdxPru As New DataSet
    Private strCdxPru As String
    Private davCdxPru As New DataView
    Private datCdxPru As New DataTable

    ' Declara variables sql, tto, Operaciones(Ope)
    Private dapOpe As New SqlDataAdapter
    Private dasOpe As New DataSet
    Private darOpe As SqlDataReader
    Private cmdOpe As New SqlCommand
    Private davOpe As New DataView
    Private strOpe As String
    Private strDatos As String
    Private cmdDatos As New SqlCommand
    ' Declara variable clase de costo basico
    Private claCtoBas As New claseCostoBasico

    ' Declara variables data row
    Private dr1, dr2 As DataRow

    ' Declara variables de trabajo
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
    Private strPosX, strPluX, strAlmX, strCveX As String
    Private strLocal As String
    Private strFilT As String
    Private strFilC As String
    Private strFilS As String
    Private strFilTip As String
    Private MsgErr(10) As String
    Private intI, intJ, intCve As Integer
    ''' <summary>
    ''' Keeps only the drive of the current directory, so a current directory of D:\Apps gives
    ''' D:\TrfIar. Order1.que and the POS-B marker are looked up there.
    ''' </summary>
    Private strPathOrder As String = Mid(CurDir(), 1, 2) & "\TrfIar"
    ''' <summary>
    ''' Read line by line inside strPathOrder, first by Calcular_registrosOrder1 to count the lines
    ''' and then by Calcular_Ventas to load them.
    ''' </summary>
    Private strOrder1 As String = "Order1.que"
    Private bolExistePosb As Boolean
    Private strPluToCsv As String = "PLUtoCSV.csv"
    Private proLoc As New System.Diagnostics.Process()

    Private strLinea As String
    Private strNumPlu As String
    Private strNomPlu As String
    Private strNcoPlu As String
    Private decPr1Plu As Decimal
    Private decPr2Plu As Decimal
    Private decPr3Plu As Decimal
    Private intK As Integer
    Private intLinea As Integer
    Private intReg As Integer
    Private intMax As Integer
    Private strPF As String
    Private strPathWget As String
    Private str1 As String
    Private str2 As String
    Private strPathCalc As String
    Private strDirSie As String = "\Soluciones Ejemplo"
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
    Private strFilFecha As String
    Private strFiltroX As String
    ''' <summary>
    ''' Read from OpeRec column 10 by Leer_Rec and applied as a percentage of decCtoMao in
    ''' Calcular_CostoUnitarioReceta.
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
    ''' <summary>
    ''' Divisor for a basic ingredient's cost, read from OpeBas column 9 by Leer_decFr. It is set to
    ''' 1 before each lookup, so a missing row leaves the cost undivided.
    ''' </summary>
    Private decFr As Decimal
    Private intRec As Integer
    Private bolExisteRec As Boolean
    Private strClavePos As String
    Private strTPos As String
    Private strCve As String
    Private strNumAlm As String
    Private strFecVta As String
    Private strFechag As String
    Private strPrm As String
    ''' <summary>
    ''' Key of the single OpePrm row read by both Leer_FechaVta2 and Leer_LocAsignada.
    ''' </summary>
    Private strClavePrm As String = "0001"
    Private datFecVta As Date
    Private intLoc As Integer
    Private intHor As Integer

    Private decSubPlu As Decimal
    Private decTotPlu As Decimal
    Private decSubVta As Decimal
    Private decTotVta As Decimal
    Private decSubImp As Decimal
    Private decTotImp As Decimal
    Private decTotPlus As Decimal
    Private decPlus As Decimal
    Private decDif As Decimal
    Private decPor As Decimal
    Private decCan As Decimal
    Private decVta As Decimal
    Private decTotCto As Decimal
    Private decTotDif As Decimal
    Private decTotPor As Decimal
    Private decPluDif As Decimal
    Private decTotPluDif As Decimal
    Private decAju As Decimal
    Private decTotAju As Decimal
    Private decTotIva As Decimal
    Private decVtaBruta As Decimal
    Private decAjuSiva As Decimal
    Private decTotCob As Decimal
    Private decTotVnc As Decimal
    Private decTotBruta As Decimal
    Private decNet As Decimal
    Private decMnu As Decimal
    Private decPlu As Decimal
    Private decPmn As Decimal
    Private decIva As Decimal
    Private decVnc As Decimal
    Private decIvaVnc As Decimal

    Private strFechaIni As String
    Private strFechaFin As String
    Private datFecha1 As Date
    Private datFecha2 As Date
    Private strFec1 As String
    Private strFec2 As String
    Private bolExisteSuc As Boolean
    Private strFilSuc As String
    Dim claRegSeg As New claseRegistraSeguridad

    ''' <summary>
    ''' Order matters here. Leer_LocAsignada must set modNumLoc before txtSuc receives it, and
    ''' Exhibe_Cdx must build davCdx before that assignment, because the branch box's TextChanged
    ''' handler filters davCdx.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        modClavePos = ""
        strPos = ""
        Msg_Error()
        ' With mMet 0, the POS-B file must exist in strPathOrder unless character 137 of modVecCom
        ' is "1"; if it is missing, bolExistePosb becomes False and a warning is shown. With mMet
        ' 1 the check is skipped, and any other value leaves bolExistePosb unchanged.
        Select Case mMet
            Case 0
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If Dir(strPathOrder & "\POS-B") = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." & Chr(13) & Chr(13) & "Instale la Venta.", "Venta, no instalada", MessageBoxButtons.OK, MessageBoxIcon.Warning)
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
        ' When modStaRep is 1 the recalculation button is hidden, which leaves only viewing,
        ' filtering and printing of the stored analysis.
        If modStaRep = 1 Then
            CalcularToolStripButton.Visible = False
        End If
        ' Supplies datFecVta, which is shown in lblFecVta and also formatted as yyyyMMdd into
        ' strFechag.
        Leer_FechaVta2()
        Inicializar_filtros()
        grdCdx.CaptionText = "ANALISIS  DE  LA  VENTA  ANUAL  POR  ALMACEN"
        lblFecVta.Text = datFecVta.ToShortDateString
        strFechag = Format(datFecVta.Date, "yyyyMMdd")
        ' Sets modNumLoc and modNomLoc, which the branch box below and the print header both use.
        Leer_LocAsignada()
        ' Ejecuta tabla de analisis de venta 
        strCdx = "SELECT * FROM vwAnvAnuAlm ORDER BY aMes, aAlm"
        Exhibe_Cdx()
        ' Branch filtering is offered only when character 89 of modVecFac is "1". If the assigned
        ' value differs from the current text, the assignment raises txtSuc_TextChanged, which
        ' validates the branch and runs Procesa_grid. Otherwise the box is hidden and emptied, so
        ' no branch filter applies.
        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If
        ' Instancia a la clase
        Dim Resize As New claseResizeForm
        Resize.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdCdx
        ' Redimensiona el grid
        Resize.ResizeGrid()
        ' Centra la forma a la pantalla
        Me.CenterToScreen()
        ' Instancia la clase logo 
        Dim logo As New claseLogoSierra
        logo.clase_ExhibeLogo()
        ' Logo and icon failures are ignored, so the form still opens without them.
        Try
            PicLogo.Image = logo.clase_picLogo1c
        Catch ex As Exception
        End Try
        Try 'icono del formulario
            Me.Icon = logo.clase_icon
        Catch ex As Exception
        End Try
        txtAlm.Focus()
    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    End Sub

    ''' <summary>
    ''' The lookup runs only once the text reaches MaxLength. A warehouse that is found applies the
    ''' filters, clears the error marker and enables printing. An unknown one sets the marker and
    ''' leaves the grid with its previous filter.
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

    ''' <summary>
    ''' Enter (13) or Down (40) pads the code on the left with zeros to three characters, so "7"
    ''' becomes "007". The resulting text change runs the lookup if that length equals MaxLength. An
    ''' empty box just keeps focus.
    ''' </summary>
    Private Sub txtAlm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyDown
        If e.KeyCode = 13 Or e.KeyCode = 40 Then
            If Len(txtAlm.Text) <> 0 Then
                txtAlm.Text = StrDup(3 - Len(txtAlm.Text), "0") & txtAlm.Text
            Else
                txtAlm.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter, Tab and Escape are swallowed so they produce no character. Digits and control keys
    ''' such as Backspace pass through, and every other key is rejected.
    ''' </summary>
    Private Sub txtAlm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlm.KeyPress
        'preguntamos si la tecla presionada es la correcta 
        If (e.KeyChar = ChrW(Keys.Enter)) Or (e.KeyChar = ChrW(Keys.Tab)) Or (e.KeyChar = ChrW(Keys.Escape)) Then
            e.Handled = True
        ElseIf ((Char.IsNumber(e.KeyChar)) Or (Char.IsControl(e.KeyChar))) Then
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtAlm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtAlm.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The warehouse picker returns its choice in modClaveAlm. Assigning that choice to txtAlm
    ''' raises TextChanged, which does the lookup and the filtering. An empty result leaves the box
    ''' untouched.
    ''' </summary>
    Private Sub mnuAlm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAlm.Click
        Dim strForma As New frmIar_ConsultaAlmacen
        strForma.ShowDialog()
        If modClaveAlm = "" Then
            txtAlm.Focus()
        Else
            txtAlm.Text = modClaveAlm
            txtAlm.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Applies the current filters and rebinds the grid to davCdx. When any row is visible, it
    ''' selects the first one and refreshes the totals. With no visible rows, CurrentRowIndex is -1
    ''' and the footer labels keep their earlier values.
    ''' </summary>
    Private Sub Procesa_grid()
        ' Ejecuta el proceso de filtros
        Ejecuta_Proceso()
        ' Registro default
        grdCdx.DataSource = davCdx
        If grdCdx.CurrentRowIndex = -1 Then
        Else
            grdCdx.Select(0)
            Exhibe_totales()
        End If
    End Sub

    ''' <summary>
    ''' Builds the DataView filter from both boxes. Warehouse "003" with branch "01" gives (aAlm =
    ''' '003') AND (aNumSuc LIKE '01*'). A branch alone gives just the LIKE part, and two empty
    ''' boxes give "", which shows every row.
    ''' </summary>
    Private Sub Ejecuta_Proceso()
        strFilAlm = "(aAlm = " & PreparaStr(txtAlm.Text) & ")"
        strFilSuc = "(aNumSuc LIKE " & PreparaStr(txtSuc.Text & "*") & ")"
        strFiltro = ""
        If txtAlm.Text <> "" Then
            strFiltro = strFilAlm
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
        davCdx.RowFilter = strFiltro
    End Sub

    ''' <summary>
    ''' Sums aNet, aAju, aIva, aCto, aCan and aPlu over the rows the filtered view exposes, into the
    ''' decTot* fields that Exhibe_totales displays. Because the loop moves grdCdx.CurrentRowIndex
    ''' through every row, the grid's current row ends on the last one.
    ''' </summary>
    Private Sub Calcular_decTotImp()
        ' calculo de totales
        intReg = davCdx.Count.ToString
        decSubImp = 0
        decTotImp = 0
        decTotCto = 0
        decTotPlus = 0
        decTotPluDif = 0
        decTotAju = 0
        decTotIva = 0
        If davCdx.Count > 0 Then
            ' intReg holds the view count, so the loop visits view positions 0 to Count-1 in
            ' filter order.
            For intI = 1 To intReg
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = davCdx(grdCdx.CurrentRowIndex)("aNet")
                decAju = davCdx(grdCdx.CurrentRowIndex)("aAju")
                decIva = davCdx(grdCdx.CurrentRowIndex)("aIva")
                decCto = davCdx(grdCdx.CurrentRowIndex)("aCto")
                decPlus = davCdx(grdCdx.CurrentRowIndex)("aCan")
                decPluDif = davCdx(grdCdx.CurrentRowIndex)("aPlu")
                decTotImp += decSubImp
                decTotAju += decAju
                decTotIva += decIva
                decTotCto += decCto
                decTotPlus += decPlus
                decTotPluDif += decPluDif
            Next
        End If
        ' decTotDif is net minus cost, and decTotPor is cost as a percentage of net. A net of 1000
        ' with a cost of 350 gives 35, or 65 when character 167 of modVecCom is "1". A zero net
        ' gives 0 instead of dividing.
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
    ''' Re-selects the clicked row so that it stays highlighted. -1 means there is no current row.
    ''' </summary>
    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        Dim intFila As Integer
        intFila = grdCdx.CurrentRowIndex
        If intFila = -1 Then
        Else
            grdCdx.Select(intFila)
        End If
    End Sub

    ''' <summary>
    ''' A double-click hands the row's keys back through modClavePos and modClavePlu and closes the
    ''' form. Load cleared modClavePos, so closing any other way leaves it empty.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        If grdCdx.CurrentRowIndex = -1 Then
        Else
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads from the view at the grid's current index, so it follows the active filter.
    ''' </summary>
    Private Sub Asigna_campos()
        modClavePos = davCdx(grdCdx.CurrentRowIndex)("aPos").ToString.Trim
        modClavePlu = davCdx(grdCdx.CurrentRowIndex)("aPlu").ToString.Trim
    End Sub

    ''' <summary>
    ''' Reloads strCdx into a new DataSet and DataView and rebinds the grid, which drops any filter
    ''' and any in-memory costing. Afterwards, printing is enabled only when rows exist and a
    ''' warehouse is typed. Calcular_Porcentajes then fills the derived columns and Exhibe_totales
    ''' refreshes the footer.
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
        If davCdx.Count > 0 Then
            If txtAlm.Text <> "" Then
                ImprimirToolStripButton1.Enabled = True
            Else
                ImprimirToolStripButton1.Enabled = False
            End If
        Else
            ImprimirToolStripButton1.Enabled = False
        End If
        Calcular_Porcentajes()
        ' Exhibe total
        Exhibe_totales()
    End Sub

    ''' <summary>
    ''' Walks the table rows by position for as many rows as the view holds. The two counts match
    ''' because Exhibe_Cdx calls this right after loading, before any filter is set. Example: aNet
    ''' 800 and aCto 200 give aDif 600 and aPor 25, or 75 when character 167 of modVecCom is "1". A
    ''' net of zero or less gives aPor 0.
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
                        ' aPmn is aPlu as a percentage of aMnu, so 30 of 120 gives 25. A zero aMnu
                        ' gives 0.
                        decPmn = (decPlu / decMnu) * 100
                    End If
                    dr1("aPor") = decPor
                    dr1("aPmn") = decPmn
                    ' Chains the totals: aNe2 = aNet + aVnc, aIvt = aIva + aIvn, aCot = aNe2 +
                    ' aIvt, aBru = aCot + aAju. With aNet 800, aVnc 50, aIva 128, aIvn 8 and aAju
                    ' 14 these are 850, 136, 986 and 1000. The order matters because each line
                    ' reads the value set just before it.
                    dr1("aNe2") = dr1("aNet") + dr1("aVnc")
                    dr1("aIvt") = dr1("aIva") + dr1("aIvn")
                    dr1("aCot") = dr1("aNe2") + dr1("aIvt")
                    dr1("aBru") = dr1("aCot") + dr1("aAju")
                Catch exc As Exception
                    MessageBox.Show(exc.Message.ToString)
                End Try
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Recomputes the filtered totals and then adds the amounts from vwVnc. Those amounts are
    ''' loaded whole and are not narrowed by the warehouse or branch filter.
    ''' </summary>
    Private Sub Exhibe_totales()
        Calcular_decTotImp()
        Leer_Vnc()
        Try
            ' Compute returns DBNull on an empty table, and assigning that to a Decimal throws, so
            ' the Catch yields 0.
            decVnc = datVnc.Compute("SUM(aImp)", "")
        Catch
            decVnc = 0
        End Try
        ' When modIvi is "1", the amounts already include tax, so the tax is split out: with
        ' modIva 16 and 116 summed, decIvaVnc is 16 and decVnc becomes 100. Otherwise tax is added
        ' on top: 100 gives decIvaVnc 16 and decVnc stays 100.
        If modIvi = "1" Then
            decIvaVnc = decVnc - (decVnc / (1 + (modIva / 100)))
            decVnc -= decIvaVnc
        Else
            decIvaVnc = decVnc * (modIva / 100)
        End If
        ' decVtaBruta is net plus tax plus adjustments for the filtered rows. decTotCob and
        ' decTotBruta also fold in decTotVnc and decVnc.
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
        ' This final text of lblVnc includes tax, so both branches of the example above display
        ' 116, replacing the label's earlier assignment.
        lblVnc.Text = Format(decVnc + decIvaVnc, "#,##0.00")
    End Sub

    ''' <summary>
    ''' Loads whatever query the caller placed in strPlus into dasPlus/davPlus. The caller reads
    ''' davPlus.Count afterwards.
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
    ''' Loads all of vwPos into dasPos/davPos, for Crear_TabRefTot to cross with the PLU list.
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
    ''' Fills validation messages 0 to 7 for use with ErrorProv. ValidaDesc uses message 0.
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
    ''' Rejects a description that is empty or starts with a space: it beeps, sets the error marker
    ''' and returns False. Otherwise it clears the marker and returns True.
    ''' </summary>
    Private Function ValidaDesc() As Boolean
        If txtDesc.Text = "" Or Len(txtDesc.Text) = 0 Or Mid(txtDesc.Text, 1, 1) = Chr(32) Then
            Beep()
            ErrorProv.SetError(txtDesc, MsgErr(0))
            Return False
        End If
        ErrorProv.SetError(txtDesc, "")
        Return True
    End Function

    ''' <summary>
    ''' Turns a value into a quoted literal: quotes are doubled, then the result is trimmed and
    ''' wrapped, so ab'c becomes 'ab''c'. Blank input becomes the bare word NULL. It feeds the
    ''' RowFilter expressions and the literal SQL in Crear_TabRefTot, Leer_FechaVta2 and
    ''' Leer_LocAsignada.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            Return "'" & strValor.Trim & "'"
        End If
    End Function

    ' Valor de parametro sql equivalente a PreparaStr
    Private Function ParametroStr(ByVal strValor As String) As Object
        ' Blank input becomes DBNull.Value, so the parameter is sent as SQL NULL. Other values are
        ' trimmed.
        If strValor.Trim = "" Then
            Return DBNull.Value
        Else
            Return strValor.Trim
        End If
    End Function

    ''' <summary>
    ''' With intMensaje 1 it asks for delete confirmation and stores the answer in Respuesta. With 2
    ''' it reports a related record, and any other value shows nothing.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        Select Case intMensaje
            Case 1 ' borrar
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            Case 2 ' registro relacionado
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select
    End Sub


    ''' <summary>
    ''' Deletes every row of OpeIar2 through Actualiza_datosOpe, which opens and closes cnnBDOpe
    ''' itself. It must therefore run before a caller opens cnnBDOpe for its own use.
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
    ''' Runs strDatos, with optional parameters, on cnnBDOpe, which the caller must already have
    ''' opened. Errors are shown and the calling loop carries on.
    ''' </summary>
    Private Sub Actualiza_datos2(Optional ByVal parDatos() As SqlParameter = Nothing)
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            If parDatos IsNot Nothing Then
                cmdDatos.Parameters.AddRange(parDatos)
            End If
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Strips single quotes and trims. Blank input returns the text NULL.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            Return Replace(strValor, "'", "").Trim
        End If
    End Function

    ''' <summary>
    ''' Opens and closes cnnBDOpe around strDatos itself. If the connection is already open, Open
    ''' throws, the error is shown, and Finally still closes the connection.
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
    ''' Recomputes aCto, aDif and aPor of each loaded row from its recipe, using the key "5" &amp;
    ''' PLU. The results stay in the in-memory table, and nothing here writes them back. Rows are
    ''' read through the view, so only the visible rows are costed.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()
        ' Both connections are opened once for the whole loop. Leer_Rec reads through cnnBDOpeRec
        ' and Calcular_CostoUnitarioReceta fills through cnnBDOpeCdxPru, and neither opens its
        ' own.
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()
        For intI = 0 To davCdx.Count - 1
            Try
                ' Rows are taken by view position, so the filter from Ejecuta_Proceso decides
                ' which rows are costed. The writes go to the underlying table row.
                dr1 = davCdx(intI).Row
                strClaveRec = "5" & dr1("aPlu")
                decCan = dr1("aCan")
                decVta = dr1("aImp")
                Leer_Rec()
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0
                Calcular_CostoUnitarioReceta()
                ' Unit cost times quantity: decCtoUni 12.5 and aCan 4 give aCto 50, and with aImp
                ' 80 that gives aDif 30 and aPor 62.5. Unlike Calcular_Porcentajes, aDif here uses
                ' aImp rather than aNet, and aPor is not inverted by character 167 of modVecCom.
                dr1("aCto") = decCtoUni * decCan
                dr1("aDif") = decVta - (decCtoUni * decCan)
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
    ''' Looks up the recipe for strClaveRec on the already open cnnBDOpeRec and reads columns 10 to
    ''' 13 by position. A null or non-decimal column becomes 0. When no row matches, bolExisteRec is
    ''' False and the four values keep what the previous call left.
    ''' </summary>
    Private Sub Leer_Rec()
        Try
            bolExisteRec = False
            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = @Cve"
            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            cmdRec.Parameters.AddWithValue("@Cve", ParametroStr(strClaveRec))
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)
            darRec = cmdRec.ExecuteReader
            If darRec.HasRows Then
                If darRec.Read Then
                    Try
                        decPmi = darRec.GetDecimal(10)
                    Catch e As Exception
                        decPmi = 0
                    End Try
                    Try
                        decPreVta = darRec.GetDecimal(11)
                    Catch e As Exception
                        decPreVta = 0
                    End Try
                    Try
                        decPorCto1 = darRec.GetDecimal(12)
                    Catch e As Exception
                        decPorCto1 = 0
                    End Try
                    Try
                        decPorCto2 = darRec.GetDecimal(13)
                    Catch e As Exception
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
    ''' Loads all of vwVnc into datVnc for Exhibe_totales, and is reloaded on every totals refresh.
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
    ''' Fetches the recipe's ingredient rows from vwCdx by strClaveRec and adds each ingredient's
    ''' cost to decCtoMap, decCtoMao or decCtoEqu according to the first character of aIns.
    ''' Percentage surcharges are then added to give decCtoUni. The caller must zero those fields
    ''' first and must run Leer_Rec beforehand, so that decPmi belongs to this recipe.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()
        Try
            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = @Cve"
            dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            dapCdxPru.SelectCommand.Parameters.AddWithValue("@Cve", ParametroStr(strClaveRec))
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
                            decPde = dr2("aPde")
                        Catch ex As Exception
                            decPde = 0
                        End Try
                        ' Codes starting with "4" take their unit cost from claseCostoBasico,
                        ' divided by the OpeBas factor. Because that first digit is 4, these
                        ' always land in decCtoMap.
                        If Mid(dr2("aIns"), 1, 1) = "4" Then
                            strClaveBas = dr2("aIns")
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            decFr = 1
                            Leer_decFr()
                            ' The quantity, raised by the waste percent, times the unit cost: aVol
                            ' 2, aPde 10, a basic cost of 30 and decFr 6 give 2 × 1.1 × 5 = 11. A
                            ' stored factor of 0 makes the division throw; the per-ingredient
                            ' handler reports it and that ingredient adds nothing.
                            decCto = (dr2("aVol") * (1 + (decPde / 100))) * (decCtoBas / decFr)
                            Select Case Val(Mid(dr2("aIns"), 1, 1))
                                Case 0, 1, 4
                                    decCtoMap += decCto
                                Case 2
                                    decCtoMao += decCto
                                Case 3
                                    decCtoEqu += decCto
                            End Select
                        Else
                            ' Other ingredients use their own price aPan, so aVol 2, aPde 10 and
                            ' aPan 5 also give 11. Failures here are ignored and add nothing.
                            ' Digits 5 to 9 match no case, while Val turns a non-digit first
                            ' character into 0, which counts toward decCtoMap.
                            Try
                                decCto = (dr2("aVol") * (1 + (decPde / 100))) * dr2("aPan")
                                Select Case Val(Mid(dr2("aIns"), 1, 1))
                                    Case 0, 1, 4
                                        decCtoMap += decCto
                                    Case 2
                                        decCtoMao += decCto
                                    Case 3
                                        decCtoEqu += decCto
                                End Select
                            Catch
                            End Try
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message.ToString)
                    End Try
                Next
                decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                ' decmanInt is decPmi percent of decCtoMao, decUsoHer is modDecUsoHer percent of
                ' decCtoMao, and decCtoInd is modDecInd percent of decCtoMap. With Map 10, Mao 4,
                ' Equ 1, decPmi 25, modDecUsoHer 5 and modDecInd 10 these are 1, 0.2 and 1, giving
                ' a decCtoUni of 17.2.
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
    ''' Reads the divisor for strClaveBas from OpeBas column 9, opening and disposing cnnBDOpe
    ''' itself for every basic ingredient. decFr keeps the caller's 1 when no row matches, and is
    ''' set to 1 when the column is not a decimal.
    ''' </summary>
    Private Sub Leer_decFr()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = @Cve"
            cmdBas = New SqlCommand(strBas, cnnBDOpe)
            cmdBas.Parameters.AddWithValue("@Cve", ParametroStr(strClaveBas))
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpe)
            darBas = cmdBas.ExecuteReader
            If darBas.HasRows Then
                If darBas.Read Then
                    Try
                        decFr = darBas.GetDecimal(9)
                    Catch e As Exception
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
    ''' Checks txtAlm against OpeAlm, puts the name from column 1 into lblAlm and sets bolExisteAlm.
    ''' If the name cannot be read, lblAlm keeps its earlier text.
    ''' </summary>
    Private Sub Leer_Alm()
        Try
            bolExisteAlm = False
            cnnBDOpeAlm.ConnectionString = modstrcnnBDOpe
            cnnBDOpeAlm.Open()
            strAlm = "SELECT * FROM OpeAlm WHERE OpeAlm_Clave = @Clave"
            cmdAlm = New SqlCommand(strAlm, cnnBDOpeAlm)
            cmdAlm.Parameters.AddWithValue("@Clave", ParametroStr(txtAlm.Text))
            dapAlm.SelectCommand = New SqlCommand(strAlm, cnnBDOpeAlm)
            darAlm = cmdAlm.ExecuteReader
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
    ''' Maps strClave to a warehouse through OpeIar, taking column 3 into strNumAlm. strNumAlm
    ''' starts at "001" and stays or reverts to "001" when the row or column is missing. It reads
    ''' through cnnBDOpeIar, which the caller must have opened.
    ''' </summary>
    Private Sub Leer_TabRef()
        Try
            strNumAlm = "001"
            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = @Cve"
            cmdIar = New SqlCommand(strIar, cnnBDOpeIar)
            cmdIar.Parameters.AddWithValue("@Cve", ParametroStr(strClave))
            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpeIar)
            darIar = cmdIar.ExecuteReader
            If darIar.HasRows Then
                If darIar.Read Then
                    Try
                        strNumAlm = darIar.GetString(3)
                    Catch e As Exception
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
    ''' Rebuilds OpeIar2 as the cross product of every vwPos row with every vwPlu row whose aLen is
    ''' 5, keyed by the position key followed by the PLU. For example, 3 positions and 40 PLUs give
    ''' 120 inserts. Nothing is inserted when either list is empty.
    ''' </summary>
    Private Sub Crear_TabRefTot()
        ' The deletion runs first because Actualiza_datosOpe opens and closes cnnBDOpe itself. The
        ' inserts below need this method to hold cnnBDOpe open.
        Borrar_TabRefTot()
        Cargar_Pos()
        modPos = davPos.Count
        ' PreparaStr(5) turns the number into the literal '5'.
        strPlus = "SELECT * FROM vwPlu WHERE aLen = " & PreparaStr(5)
        Cargar_plus()
        modTotPlus = davPlus.Count
        cnnBDOpe.ConnectionString = modstrcnnBDOpe
        cnnBDOpe.Open()
        If modPos > 0 And modTotPlus > 0 Then
            For intI = 0 To davPos.Count - 1
                Try
                    dr1 = dasPos.Tables("tabPos").Rows(intI)
                    strClavePos = dr1("aCve")
                    For intJ = 0 To davPlus.Count - 1
                        Try
                            dr2 = dasPlus.Tables("tabPlus").Rows(intJ)
                            strClaveRec = dr2("aPlu")
                            ' A failure on a single insert is swallowed, so the remaining
                            ' combinations are still written.
                            strClave = strClavePos & strClaveRec
                            Grabar_plu()
                        Catch
                        End Try
                    Next
                Catch ex As Exception
                    MessageBox.Show(ex.Message.ToString)
                End Try
            Next
        End If
        cnnBDOpe.Close()
        cnnBDOpe.Dispose()
    End Sub

    ''' <summary>
    ''' Sets each row's aSta to 1 when its aCve exists in OpeIar and to 0 otherwise, holding
    ''' cnnBDOpeIar open for all the lookups. Afterwards the grid goes back to its first row.
    ''' </summary>
    Private Sub Verifica_TabRef()
        cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
        cnnBDOpeIar.Open()
        intJ = Val(davCdx.Count.ToString)
        For intI = 1 To intJ
            grdCdx.CurrentRowIndex = intI - 1
            strClave = davCdx(grdCdx.CurrentRowIndex)("aCve").ToString.Trim
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intI - 1)
                Leer_TabRef()
                If bolExisteIar Then
                    dr1("aSta") = 1
                Else
                    dr1("aSta") = 0
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            End Try
        Next
        cnnBDOpeIar.Close()
        cnnBDOpeIar.Dispose()
        If grdCdx.CurrentRowIndex = -1 Then
        Else
            grdCdx.CurrentRowIndex = 0
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If
    End Sub

    ''' <summary>
    ''' Inserts one OpeIar2 row by position: the key, the position, the PLU, and the PLU's first
    ''' one, two and three characters, so PLU 12345 stores 1, 12 and 123. cnnBDOpe must already be
    ''' open.
    ''' </summary>
    Private Sub Grabar_plu()
        Try
            strPos = "INSERT INTO OpeIar2 VALUES (@Cve,@Pos,@Plu,@Pl1,@Pl2,@Pl3)"
            dapPos.InsertCommand = New SqlCommand(strPos, cnnBDOpe)
            strDatos = strPos
            Actualiza_datos2(New SqlParameter() {New SqlParameter("@Cve", ParametroStr(strClave)), New SqlParameter("@Pos", ParametroStr(strClavePos)), New SqlParameter("@Plu", ParametroStr(strClaveRec)), New SqlParameter("@Pl1", ParametroStr(Mid(strClaveRec, 1, 1))), New SqlParameter("@Pl2", ParametroStr(Mid(strClaveRec, 1, 2))), New SqlParameter("@Pl3", ParametroStr(Mid(strClaveRec, 1, 3)))})
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Counts the lines first and stops when the file is missing or empty; otherwise it clears
    ''' OpeVta and adds up each qualifying line by position type and PLU. cnnBDOpe carries the
    ''' writes from Actualiza_datos2, cnnBDOpePlu the OpeVta reads, and cnnBDOpeIar the OpeIar
    ''' reads.
    ''' </summary>
    Private Sub Calcular_Ventas()
        Calcular_registrosOrder1()
        If intMax = 0 Then
            Exit Sub
        End If
        ' Clearing happens before cnnBDOpe is opened below, because Actualiza_datosOpe opens and
        ' closes that same connection.
        Borrar_Ventas()
        ChDir(strPathOrder)
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()
            ' File number 3 stays open for the whole loop and is closed in Finally, together with
            ' the three connections.
            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input)
            intI = 0
            decTotVta = 0
            decTotPlu = 0
            Do While Not EOF(3)
                strLinea = LineInput(3)  'Leer una linea de order1
                intI += 1
                'TIPO DE INFORMACION
                If Mid(strLinea, 9, 1) = "1" Then
                    ' A line counts only when character 9 is "1", character 30 is not "V" and
                    ' character 31 is not "9". The PLU is then taken from characters 31 to 35.
                    If Mid(strLinea, 30, 1) <> "V" Then
                        If Mid(strLinea, 31, 1) <> "9" Then
                            strNumPlu = Mid(strLinea, 31, 5)
                            Try
                                Try
                                    ' Character 111 goes into strLocal. On a short line Mid
                                    ' returns "", and the range check turns that into "1", as it
                                    ' does any value outside "1" to "9".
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
                                ' Characters 17 and 18 give strTPos. String comparison sends
                                ' anything outside "01" to "09" to "05", including "12", "00" and
                                ' the empty result from a short line.
                                If strTPos < "01" Or strTPos > "09" Then
                                    strTPos = "05"
                                End If
                                ' When character 66 is a decimal point, the quantity is Val of
                                ' characters 61 to 68, so "   12.50" gives 12.5. Otherwise it is
                                ' the single digit at character 29. Val skips spaces, stops at the
                                ' first character it cannot read, and gives 0 when there are no
                                ' digits.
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
                                ' The amount comes from characters 70 to 77, read the same way
                                ' through Val.
                                decSubVta = Val(Mid(strLinea, 70, 8))
                                ' When character 80 is "m", the line is written only if character
                                ' 45 is also "m". Any other character 80 always writes the line.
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
    ''' The key is the position type followed by the PLU, so "05" and "12345" give "0512345".
    ''' Leer_TabRef maps the key to strNumAlm, Leer_PluVta loads any totals already stored for it,
    ''' and this line's values are added before writing back. An existing 3 and 45.00 plus 2 and
    ''' 30.00 are stored as 5 and 75.00.
    ''' </summary>
    Private Sub Crear_PluVta()
        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        Leer_TabRef()
        ' These are zeroed so that a key not yet in OpeVta starts from this line alone, since
        ' Leer_PluVta does not change them when no row matches.
        decTotPlu = 0
        decTotVta = 0
        Leer_PluVta()
        decTotPlu += decSubPlu
        decTotVta += decSubVta
        Grabar_PluVta()
    End Sub

    ''' <summary>
    ''' Deletes every OpeVta row so that the file is reloaded from scratch.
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
    ''' Counts the lines of Order1.que into intMax. The sale date comes from characters 41 to 46 of
    ''' the first line, read as month, day and two-digit year. A missing file is ignored and gives 0
    ''' lines, and a date that cannot be built falls back to today.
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
                intReg += 1
            Loop
        Catch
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

    Private Sub Leer_PluVta()
        Try
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = @Cve"
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Cve", ParametroStr(strCve))
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader
            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        decTotPlu = darPlu.GetDecimal(5)
                    Catch e As Exception
                        decTotPlu = 0
                    End Try
                    Try
                        decTotVta = darPlu.GetDecimal(6)
                    Catch e As Exception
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
    ''' Updates the row when Leer_PluVta found one, and otherwise inserts a new row whose values
    ''' must follow the table's column order. Both writes go through Actualiza_datos2 on the open
    ''' cnnBDOpe.
    ''' </summary>
    Private Sub Grabar_PluVta()
        Try
            If bolExistePlu = True Then
                strCdc = "UPDATE OpeVta SET OpeVta_Can = @Can ,OpeVta_Imp = @Imp WHERE OpeVta_Cve = @Cve"
                dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2(New SqlParameter() {New SqlParameter("@Can", ParametroStr(decTotPlu)), New SqlParameter("@Imp", ParametroStr(decTotVta)), New SqlParameter("@Cve", ParametroStr(strCve))})
            Else
                strCdc = "INSERT INTO OpeVta VALUES (@Cve,@TPos,@Plu,@Loc,@Alm,@Can,@Imp,@NumLoc)"
                dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2(New SqlParameter() {New SqlParameter("@Cve", ParametroStr(strCve)), New SqlParameter("@TPos", ParametroStr(strTPos)), New SqlParameter("@Plu", ParametroStr(strNumPlu)), New SqlParameter("@Loc", ParametroStr(strLocal)), New SqlParameter("@Alm", ParametroStr(strNumAlm)), New SqlParameter("@Can", ParametroStr(decTotPlu)), New SqlParameter("@Imp", ParametroStr(decTotVta)), New SqlParameter("@NumLoc", ParametroStr(modNumLoc))})
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Starts from today and replaces it with the date in OpePrm column 68 when the parameter row
    ''' exists and that column holds a date.
    ''' </summary>
    Private Sub Leer_FechaVta2()
        Try
            datFecVta = Today.Date
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader
            If darOpe.HasRows = True Then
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
            If darOpe IsNot Nothing Then
                darOpe.Close()
            End If
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Clears both filter boxes, the warehouse name, the error markers and the shared branch
    ''' fields, and disables printing until a warehouse is chosen.
    ''' </summary>
    Private Sub Inicializar_filtros()
        txtSuc.Text = ""
        mNumLocF = ""
        mNomLocF = ""
        ErrorProv.SetError(txtSuc, "")
        txtAlm.Text = ""
        lblAlm.Text = ""
        ErrorProv.SetError(txtAlm, "")
        ImprimirToolStripButton1.Enabled = False
    End Sub

    ''' <summary>
    ''' Looks up the branch once the text reaches MaxLength and flags unknown codes, but still moves
    ''' focus to txtAlm. The grid is refiltered on every change, including partial codes.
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
            txtAlm.Focus()
        End If
        Procesa_grid()
    End Sub

    ''' <summary>
    ''' Enter or Down trims the branch code and then pads it on the left with zeros to three
    ''' characters.
    ''' </summary>
    Private Sub txtSuc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSuc.KeyDown
        If e.KeyCode = 40 Or e.KeyCode = 13 Then
            txtSuc.Text = StrDup(3 - Len(txtSuc.Text.Trim), "0") & txtSuc.Text.Trim
        End If
    End Sub

    ''' <summary>
    ''' Follows the same key rules as txtAlm, but accepted keys are also passed to the form's own
    ''' KeyPress handling through OnKeyPress.
    ''' </summary>
    Private Sub txtSuc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSuc.KeyPress
        'preguntamos si la tecla presionada es la correcta 
        If (e.KeyChar = ChrW(Keys.Enter)) Or (e.KeyChar = ChrW(Keys.Tab)) Or (e.KeyChar = ChrW(Keys.Escape)) Then
            e.Handled = True
        ElseIf ((Char.IsNumber(e.KeyChar)) Or (Char.IsControl(e.KeyChar))) Then
            Me.OnKeyPress(e)
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Checks txtSuc against OpeSuc, stores the name from column 1 in mNomLocF and sets
    ''' bolExisteSuc.
    ''' </summary>
    Private Sub Leer_Suc()
        Try
            bolExisteSuc = False
            cnnBDLoc.ConnectionString = modstrcnnBDOpe
            cnnBDLoc.Open()
            strLoc = "SELECT * FROM OpeSuc WHERE OpeSuc_Cve = @Cve"
            cmdLoc = New SqlCommand(strLoc, cnnBDLoc)
            cmdLoc.Parameters.AddWithValue("@Cve", ParametroStr(txtSuc.Text))
            dapLoc.SelectCommand = New SqlCommand(strLoc, cnnBDLoc)
            darLoc = cmdLoc.ExecuteReader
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
            If darLoc IsNot Nothing Then
                darLoc.Close()
            End If
            cnnBDLoc.Close()
            cnnBDLoc.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' The picker returns its choice in modNumLoc and modNomLoc. A changed txtSuc value raises the
    ''' branch lookup and the refilter.
    ''' </summary>
    Private Sub ConsultarLocalizacionesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConsultarLocalizacionesToolStripMenuItem.Click
        Cursor.Current = Cursors.WaitCursor
        Dim strForma As New frmIar_ConsultarLoc
        strForma.ShowDialog()
        If modNumLoc <> "" Then
            txtSuc.Text = modNumLoc
            mNumLocF = modNumLoc
            mNomLocF = modNomLoc
        End If
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reads the assigned branch code and name from OpePrm columns 119 and 120. A code that cannot
    ''' be read becomes "000" and a missing name becomes "". Without a parameter row, mstrLoc,
    ''' modNumLoc and modNomLoc keep their previous values.
    ''' </summary>
    Private Sub Leer_LocAsignada()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader
            If darOpe.HasRows = True Then
                If darOpe.Read Then
                    Try
                        mstrLoc = darOpe.GetString(119).Trim
                    Catch e As Exception
                        mstrLoc = "000"
                    End Try
                    modNumLoc = mstrLoc
                    Try
                        modNomLoc = darOpe.GetString(120).Trim
                    Catch e As Exception
                        modNomLoc = ""
                    End Try
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            If darOpe IsNot Nothing Then
                darOpe.Close()
            End If
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Resets the filters and reloads the stored analysis without recalculating, then reapplies the
    ''' default branch in the same way as Load.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        Inicializar_filtros()
        strCdx = "SELECT * FROM vwAnvAnuAlm ORDER BY aMes, aAlm"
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

    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        ' OpeVta is rebuilt from Order1.que before the view is reloaded and recosted.
        Calcular_Ventas()
        ' Ejecuta tabla de analisis de venta 
        strCdx = "SELECT * FROM vwAnvAnuAlm ORDER BY aMes, aAlm"
        Exhibe_Cdx()
        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            ' Setting txtSuc.Text raises txtSuc_TextChanged only when the value changes, so the
            ' filters are reapplied below before the costing runs.
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If
        Ejecuta_Proceso()
        ' Runs after the filter and before the totals, so the footer sums the recomputed aCto
        ' values.
        Calcular_CostoDeVenta()
        ' Exhibe total
        Exhibe_totales()
    End Sub

    ''' <summary>
    ''' Passes the filtered view, the totals and a filter description to frmIar_ImpReportes through
    ''' module variables, with modRep set to 24. The action is then recorded through
    ''' Registra_seguridad with type "R".
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        Cursor.Current = Cursors.WaitCursor
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        ' The report receives ANUAL as its date caption.
        modFecVta = "ANUAL"
        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If txtAlm.Text <> "" Then
            modFiltros = modFiltros & "   - Almacen: " & txtAlm.Text & " " & Trim(lblAlm.Text)
        End If
        If Mid(modVecFac, 89, 1) = "1" Then
            modFiltros = modFiltros & "   -   " & mNumLocF & " " & mNomLocF
        End If
        ' The report takes the same percentage shown in lblPor, and mStaPv below carries the
        ' setting of character 167 of modVecCom that decides whether that percentage was inverted.
        modPorc = decTotPor
        modAju = lblAju.Text
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc
        modRep = 24
        modDataView = davCdx
        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If
        Dim strForma As New frmIar_ImpReportes
        strForma.ShowDialog()
        strTipo = "R"
        strActividad = "Reporte: Analisis de la venta anual.  -  " & modFiltros
        Registra_seguridad()
        Cursor.Current = Cursors.Default
    End Sub

End Class
End Namespace
