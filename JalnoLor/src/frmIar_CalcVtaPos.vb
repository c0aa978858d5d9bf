' Shows one day's point-of-sale sales per terminal and PLU in a grid. The user can narrow the grid
' by location, terminal, PLU and warehouse, and can rebuild the sales from the Order1.que text
' file and then cost them from recipes. On load, the sale date comes from OpePrm, the vwVta rows
' are loaded into davCdx, each row gets its cost percentage, and the totals labels are worked out
' from the visible rows. The Calcular button runs the rebuild in a fixed order: OpeVta is emptied,
' the file's detail lines are added into OpeVta by terminal type and PLU, vwVta is reloaded, and
' each loaded row gets its cost, margin and percentage. Nearly all working values are form fields
' shared between methods, including loop counters, keys, existence flags and SQL text, so a caller
' sets fields such as strCdx, strClaveRec or strCve before calling the routine that reads them.
Imports System.Data.SqlClient
Namespace JalnoLor
''' <summary>
''' Working state is kept in the fields below rather than in locals, so results pass between
''' routines through shared names. A method read alone does not show which fields it depends on or
''' overwrites.
''' </summary>
Public Class frmIar_CalcVtaPos
#Region " Variables "

    'Dim clases
    Dim claExhibeLogo As New claseExhibeLogo

    'Conexiones a bases de datos
    Dim cnnBDOpe As New SqlConnection
    ''' <summary>
    ''' Database routines keep separate connection fields, and each routine assigns ConnectionString
    ''' from modstrcnnBDOpe right before its Open rather than once at creation. Some routines open
    ''' their own connection, while Leer_Rec, Leer_TabRef, Leer_PluVta and Actualiza_datos2 expect
    ''' the caller to have opened theirs already.
    ''' </summary>
    Dim cnnBDOpePos As New SqlConnection
    Dim cnnBDOpeLoc As New SqlConnection
    Dim cnnBDOpePlu As New SqlConnection
    Dim cnnBDOpeVnc As New SqlConnection
    Dim cnnBDOpeAju As New SqlConnection
    Dim cnnBDOpeRec As New SqlConnection
    Dim cnnBDOpeBas As New SqlConnection
    Dim cnnBDOpePlus As New SqlConnection
    Dim cnnBDOpeAlm As New SqlConnection
    Dim cnnBDOpeIar As New SqlConnection
    Dim cnnBDOpeCdx As New SqlConnection
    Dim cnnBDOpeCdc As New SqlConnection
    Dim cnnBDOpeCdxPru As New SqlConnection

    'Adaptadores para buscar información
    Dim dapPos As New SqlDataAdapter
    Dim cmdPos As New SqlCommand
    Dim darPos As SqlDataReader

    'Dataset para el datagrid
    Dim dasPos As New DataSet
    ''' <summary>
    ''' Holds SQL text for terminal queries. Leer_Pos and Cargar_Pos overwrite it, and the load
    ''' handler blanks it.
    ''' </summary>
    Dim strPos As String

    'Dataview
    Dim davPos As New DataView
    Dim datPos As New DataTable

    'Adaptadores para buscar información
    Dim dapLoc As New SqlDataAdapter
    Dim cmdLoc As New SqlCommand
    Dim darLoc As SqlDataReader

    'Dataset para el datagrid
    Dim dasLoc As New DataSet
    Dim strLoc As String

    'Dataview
    Dim davLoc As New DataView
    Dim datLoc As New DataTable

    'Adaptadores para buscar información
    Dim dapCdc As New SqlDataAdapter
    Dim cmdCdc As New SqlCommand
    Dim darCdc As SqlDataReader

    'Dataset para el datagrid
    Dim dasCdc As New DataSet
    Dim strCdc As String

    'Dataview
    Dim davCdc As New DataView
    Dim datCdc As New DataTable

    'Adaptadores para buscar información
    Dim dapVnc As New SqlDataAdapter
    Dim dasVnc As New DataSet
    Dim cmdVnc As New SqlCommand
    Dim strVnc As String
    Dim davVnc As New DataView
    Dim datVnc As New DataTable
    Dim darVnc As SqlDataReader

    'Adaptadores para buscar información
    Dim dapAju As New SqlDataAdapter
    Dim dasAju As New DataSet
    Dim cmdAju As New SqlCommand
    Dim strAju As String
    Dim davAju As New DataView
    Dim datAju As New DataTable
    Dim darAju As SqlDataReader

    'Adaptadores para buscar información
    Dim dapRec As New SqlDataAdapter
    Dim dasRec As New DataSet
    Dim cmdRec As New SqlCommand
    Dim strRec As String
    Dim davRec As New DataView
    Dim datRec As New DataTable
    Dim darRec As SqlDataReader

    'Adaptadores para buscar información
    Dim dapBas As New SqlDataAdapter
    Dim dasBas As New DataSet
    Dim cmdBas As New SqlCommand
    Dim darBas As SqlDataReader
    Dim strBas As String
    Dim davBas As New DataView
    Dim datBas As New DataTable

    'Adaptadores para buscar información
    Dim dapPlu As New SqlDataAdapter
    Dim cmdPlu As New SqlCommand
    Dim darPlu As SqlDataReader

    'Dataset para el datagrid
    Dim dasPlu As New DataSet
    Dim strPlu As String

    'Dataview
    Dim davPlu As New DataView
    Dim datPlu As New DataTable

    Dim dapPlus As New SqlDataAdapter
    Dim cmdPlus As New SqlCommand
    Dim darPlus As SqlDataReader
    Dim dasPlus As New DataSet
    Dim strPlus As String
    Dim davPlus As New DataView
    Dim datPlus As New DataTable

    'Adaptadores para buscar información
    Dim dapAlm As New SqlDataAdapter
    Dim cmdAlm As New SqlCommand
    Dim darAlm As SqlDataReader

    'Dataset para el datagrid
    Dim dasAlm As New DataSet
    Dim strAlm As String

    'Dataview
    Dim davAlm As New DataView
    Dim datAlm As New DataTable

    'Adaptadores para buscar información
    Dim dapIar As New SqlDataAdapter
    Dim cmdIar As New SqlCommand
    Dim darIar As SqlDataReader

    'Dataset para el datagrid
    Dim dasIar As New DataSet
    Dim strIar As String

    'Dataview
    Dim davIar As New DataView
    Dim datIar As New DataTable

    'Adaptadores para buscar información
    Dim dapCdx As New SqlDataAdapter
    Dim cmdCdx As New SqlCommand
    Dim darCdx As SqlDataReader

    'Dataset para el datagrid
    Dim dasCdx As New DataSet
    Dim strCdx As String

    'Dataview
    Dim davCdx As New DataView
    Dim datCdx As New DataTable

    'Adaptadores para buscar información
    Dim dapCdxPru As New SqlDataAdapter
    Dim cmdCdxPru As New SqlCommand
    Dim darCdxPru As SqlDataReader

    'Dataset para el datagrid
    Dim dasCdxPru As New DataSet
    Dim strCdxPru As String

    'Dataview
    Dim davCdxPru As New DataView
    Dim datCdxPru As New DataTable

    'Para actualizar
    Dim dapOpe As New SqlDataAdapter
    Dim dasOpe As New DataSet
    Dim darOpe As SqlDataReader
    Dim cmdOpe As New SqlCommand
    Dim davOpe As New DataView
    Dim strOpe As String

    'Comandos para actualizar
    Dim strDatos As String
    Dim cmdDatos As New SqlCommand

    'Clases
    Dim claCtoBas As New claseCostoBasico

    'Variables para los datarows, del database
    Dim dr1 As DataRow
    ''' <summary>
    ''' dr1 points at the sale row being costed in Calcular_CostoDeVenta, and dr2 at the ingredient
    ''' row in Calcular_CostoUnitarioReceta. Values written through dr1 change the in-memory table
    ''' behind davCdx and the grid.
    ''' </summary>
    Dim dr2 As DataRow

    'Variables generales para la venta de plus por pos
    Dim bolExisteSel As Boolean
    Dim intMensaje As Integer
    Dim Respuesta
    Dim bolError As Boolean
    Dim bolExistePos As Boolean
    ''' <summary>
    ''' Shared by Leer_Plu, which checks a typed PLU against OpePlu, and by Leer_PluVta, which
    ''' checks for an existing OpeVta row. Grabar_PluVta decides between update and insert from the
    ''' value Leer_PluVta leaves, so nothing may call Leer_Plu between those two.
    ''' </summary>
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
    Dim MsgErr(10) As String
    ''' <summary>
    ''' Loop counters are fields. Calcular_CostoDeVenta loops on intI while the recipe routine it
    ''' calls loops on intJ, so the two loops must keep using different counters.
    ''' </summary>
    Dim intI As Integer
    Dim intJ As Integer

    'Variables para procesar PC-Order
    Dim intCve As Integer
    ''' <summary>
    ''' Takes the drive part of the current directory when the form is created. For example, a
    ''' current directory of D:\Apps\Bin gives "D:", and the folder becomes D:\TrfIar.
    ''' </summary>
    Dim strPathOrder As String = Mid(CurDir(), 1, 2) + "\TrfIar"
    ''' <summary>
    ''' Read twice per rebuild: first to count lines and take the date, then to load the detail
    ''' lines.
    ''' </summary>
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
    ''' <summary>
    ''' Reused for two counts: the file's line count in Calcular_registrosOrder1 and the visible row
    ''' count in Calcular_decTotImp.
    ''' </summary>
    Dim intReg As Integer
    Dim intMax As Integer
    Dim strPF As String
    Dim strPathWget As String
    Dim str1 As String
    Dim str2 As String
    Dim strPathCalc As String
    Dim strDirSie As String = "\AppEjemplo"
    Dim strPathPos As String = "\Pos"
    Dim strFue As String
    Dim strDes As String

    'Variables para el cálculo de la venta del Pdv
    Dim strClaveRec As String
    Dim strClaveBas As String
    Dim strFiltro As String
    Dim strFilPos As String
    Dim strFilPlu As String
    Dim strFilAlm As String
    Dim strFilLoc As String

    'Variables para el costo unitario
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
    ''' <summary>
    ''' Yield factor that divides a base item's cost. Calcular_CostoUnitarioReceta resets it to 1
    ''' before Leer_decFr, so an ingredient with no OpeBas row is divided by 1 rather than by the
    ''' previous ingredient's factor.
    ''' </summary>
    Dim decFr As Decimal
    Dim intRec As Integer
    Dim bolExisteRec As Boolean
    Dim strClavePos As String
    Dim strTPos As String
    Dim strCve As String
    Dim strNumAlm As String
    Dim strFecVta As String
    Dim strFechag As String
    Dim strTip As String
    Dim strPrm As String
    ''' <summary>
    ''' Key of the OpePrm row from which Leer_FechaVta2 takes the sale date.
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
    Dim decAju As Decimal
    Dim decVnc As Decimal
    Dim decTotIva As Decimal
    Dim DecIvaVnc As Decimal
    Dim decIva As Decimal
    Dim decNet As Decimal
    Dim decAjuNet As Decimal
    Dim decAjuBru As Decimal

    'Estas dos líneas se crearon el 20-feb-2004
    Dim claRegSeg As New claseRegistraSeguridad
#End Region

#Region " Métodos "

    ''' <summary>
    ''' Order matters on load. Msg_Error fills the messages before any validation, Leer_FechaVta2
    ''' sets datFecVta before the caption and label use it, and Exhibe_Cdx must load davCdx before
    ''' Calcular_Porcentajes and Exhibe_totales read its rows.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        modClavePos = ""
        strPos = ""

        'Mensajes de error
        Msg_Error()

        'Bajar catálogos e ir por el archivo de Order1
        Select Case mMet 'Indica si: 0 Ventas, 1 Existencias
            ' mMet picks the mode. Mode 0 checks whether a sale is installed, and mode 1 marks it
            ' present without looking. Any other value leaves bolExistePosb as it was.
            Case 0 'Ir por archivo Order1
                'Revisar que exista venta instalada
                If Mid(modVecCom, 137, 1) <> "1" Then
                    'Si no hay Venta, entra la siguiente, 4=instalada
                    If Dir(strPathOrder & "\POS-B", FileAttribute.Normal) = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." & vbCr & vbCr & _
                        "Instale la Venta.", "Venta, no instalada", _
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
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

        ' With modStaRep at 1 the recalculation button is hidden, so the form can only show and
        ' print what is already in vwVta.
        If modStaRep = 1 Then
            CalcularToolStripButton.Visible = False
        End If

        ' Clearing the boxes here runs their TextChanged handlers before davCdx has been loaded.
        Inicializar_camposTxt()

        'Leer fecha de venta
        Leer_FechaVta2()

        ' The caption and the label below both depend on datFecVta having been set just before.
        grdCdx.CaptionText = "VENTA  DE  PLUS  POR  TERMINAL  POS,    DEL  DIA  " & datFecVta.ToShortDateString

        'Exhibir fecha en el formulario (label)
        lblFecVta.Text = datFecVta.ToShortDateString

        ' The yyyyMMdd pattern gives an eight-digit string of the sale date, year first, with no
        ' separators.
        strFechag = Format(datFecVta.Date, "yyyyMMdd")

        'Exhibir las ventas dls día
        strCdx = "SELECT * FROM vwVta ORDER BY aCve"
        ' strCdx must hold the query before Exhibe_Cdx runs, because Exhibe_Cdx reads it. The same
        ' SELECT is set again wherever the grid is reloaded.
        Exhibe_Cdx()

        'Calcular los porcentajes de cada plu
        Calcular_Porcentajes()

        'Exhibir totales
        Exhibe_totales()

        'Propios
        Dim claResize As New claseResizeForm
        ' The resize helper takes the module sizes mWidht and mHeight. mGrd is given the grid
        ' before ResizeGrid, which takes no argument.
        claResize.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdCdx
        claResize.ResizeGrid()

        'Centrar form
        Me.CenterToScreen()
        Dim clLogoSierra As New claseLogoSierra
        clLogoSierra.clase_ExhibeLogo()
        ' Each assignment sits in its own empty Try, so a missing logo or icon is skipped and
        ' loading continues.
        Try : PicLogo.Image = clLogoSierra.clase_picLogo1c : Catch ex As Exception : End Try
        Try : Me.Icon = clLogoSierra.clase_icon : Catch ex As Exception : End Try

        txtPos.Focus()
    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub

#End Region

#Region " Cajas de texto, botones de acción y validaciones "

    ''' <summary>
    ''' The lookup fires only when the box reaches MaxLength, so partial typing never queries
    ''' OpeLoc. A found location reapplies the grid filter, and an unknown one shows the error
    ''' marker. The last focus call runs in both cases, so focus ends on txtPos.
    ''' </summary>
    Private Sub txtLoc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLoc.TextChanged
        If Len(txtLoc.Text) = txtLoc.MaxLength Then
            Leer_Loc()
            If bolExisteLoc Then
                Procesa_grid()

                ErrorProv.SetError(txtLoc, "")
                txtPos.Focus()
            Else
                ErrorProv.SetError(txtLoc, "No existe la localización")
                txtLoc.Focus()
            End If
        End If
        txtPos.Focus()
    End Sub

    Private Sub txtLoc_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLoc.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            txtPos.Focus()
        End If
    End Sub

    Private Sub txtLoc_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLoc.KeyPress
        ' Enter, Tab and Escape are swallowed so they insert nothing; navigation is left to
        ' KeyDown and KeyUp. Digits and control keys such as Backspace pass through, and
        ' everything else is dropped. Char.IsNumber also accepts non-ASCII numeric characters.
        If e.KeyChar = ChrW(13) Or e.KeyChar = ChrW(9) Or e.KeyChar = ChrW(Keys.Escape) Then 'ENTER TAMBIÉN DETECTA 13
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            'No hacer nada, todas las demás teclas se desechan 
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtPos_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPos.TextChanged
        ' As in the location box, the lookup and refilter happen only at full length. An unknown
        ' terminal does not refilter the grid, so the previous filter stays in place.
        If Len(txtPos.Text) = txtPos.MaxLength Then
            Leer_Pos()
            If bolExistePos Then
                Procesa_grid()
                ErrorProv.SetError(txtPos, "")
                txtPlu.Focus()
            Else
                ErrorProv.SetError(txtPos, "No existe terminal pos")
                txtPos.Focus()
            End If
        End If
    End Sub

    Private Sub txtPos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPos.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            If Len(txtPos.Text) <> 0 Then
                ' Pads the terminal key to two characters with leading zeros, so "7" becomes "07".
                ' Changing Text fires txtPos_TextChanged, which then looks the terminal up once
                ' the padded text reaches MaxLength.
                txtPos.Text = StrDup(2 - Len(txtPos.Text), "0") & txtPos.Text
            Else
                txtPos.Focus()
            End If
        End If
    End Sub

    Private Sub txtPos_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPos.KeyPress
        If e.KeyChar = ChrW(13) Or e.KeyChar = ChrW(9) Or e.KeyChar = ChrW(Keys.Escape) Then 'ENTER TAMBIÉN DETECTA 13
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            'No hacer nada, todas las demás teclas se desechan 
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtPos_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPos.KeyUp
        ' Up or Escape steps back to the previous box. The PLU and warehouse boxes do the same
        ' toward txtPos and txtPlu.
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtLoc.Focus()
        End If
    End Sub

    Private Sub txtPlu_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPlu.TextChanged
        ' Refilters on every keystroke, unlike the terminal and warehouse boxes. The PLU condition
        ' is a prefix LIKE, so typing 12 already keeps only PLUs that begin with 12.
        Procesa_grid()
    End Sub

    Private Sub txtPlu_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            ' Enter or Down checks the PLU against OpePlu and fills its description label, and the
            ' grid is refiltered only when the PLU exists. Focus moves on to the warehouse box
            ' only once the PLU has its full length.
            Leer_Plu()
            If bolExistePlu Then
                Procesa_grid()
                ErrorProv.SetError(txtPlu, "")
                If Len(txtPos.Text) = txtPos.MaxLength Then
                    txtPlu.Focus()
                Else
                    txtPlu.Focus()
                End If
            Else
                ErrorProv.SetError(txtPlu, "No existe plu")
                txtPlu.Focus()
            End If
            If Len(txtPlu.Text) = txtPlu.MaxLength Then
                txtAlm.Focus()
            End If
        End If
    End Sub

    Private Sub txtPlu_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPlu.KeyPress
        If e.KeyChar = ChrW(13) Or e.KeyChar = ChrW(9) Or e.KeyChar = ChrW(Keys.Escape) Then 'ENTER TAMBIÉN DETECTA 13
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            'No hacer nada, todas las demás teclas se desechan 
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtPlu_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtPos.Focus()
        End If
    End Sub

    Private Sub txtAlm_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAlm.TextChanged
        ' Checks the warehouse at full length. Focus stays in txtAlm whether or not it is found.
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
        End If
    End Sub

    Private Sub txtAlm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            If Len(txtAlm.Text) <> 0 Then
                ' Pads the warehouse key to three characters, so "4" becomes "004". The change
                ' fires txtAlm_TextChanged, which looks it up.
                txtAlm.Text = StrDup(3 - Len(txtAlm.Text), "0") & txtAlm.Text
            Else
                txtAlm.Focus()
            End If
        End If
    End Sub

    Private Sub txtAlm_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlm.KeyPress
        If e.KeyChar = ChrW(13) Or e.KeyChar = ChrW(9) Or e.KeyChar = ChrW(Keys.Escape) Then 'ENTER TAMBIÉN DETECTA 13
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            'No hacer nada, todas las demás teclas se desechan 
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtAlm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtPlu.Focus()
        End If
    End Sub

    Private Sub mnuConPos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConPos.Click
        ' Opens the terminal lookup modally, and the choice comes back in modClavePos. An empty
        ' value leaves the box alone. Assigning the value to txtPos fires its TextChanged handler,
        ' which validates and refilters.
        Dim frmModal As New frmIar_ConsultarTerminalesPos
        frmModal.ShowDialog()

        If modClavePos = "" Then
            txtPos.Focus()
        Else
            txtPos.Text = modClavePos
            txtPlu.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Because the PLU box's TextChanged handler only refilters, this handler calls Leer_Plu itself
    ''' to fill the label and the error marker.
    ''' </summary>
    Private Sub mnuPlu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPlu.Click
        Dim frmModal As New frmIar_ConsultaPlus
        frmModal.ShowDialog()

        If modClavePlu = "" Then
            txtPlu.Focus()
        Else
            txtPlu.Text = modClavePlu
            Leer_Plu()
            If bolExistePlu Then
                ErrorProv.SetError(txtPlu, "")
                txtPos.Focus()
            Else
                ErrorProv.SetError(txtPlu, "No existe plu")
                txtPlu.Focus()
            End If
        End If
        If Len(txtPlu.Text) = txtPlu.MaxLength Then
            txtAlm.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Setting txtAlm.Text fires the warehouse check. Focus then goes to the location box.
    ''' </summary>
    Private Sub mnuAlm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAlm.Click
        Dim frmModal As New frmIar_ConsultaAlmacen
        frmModal.ShowDialog()

        If modClaveAlm = "" Then
            txtAlm.Focus()
        Else
            txtAlm.Text = modClaveAlm
            txtLoc.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Setting txtLoc.Text fires the location check and refilter. Focus then goes to the terminal
    ''' box.
    ''' </summary>
    Private Sub mnuConLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConLoc.Click
        Dim frmModal As New frmIar_ConsultarLocs
        frmModal.ShowDialog()

        If modClaveLoc = "" Then
            txtLoc.Focus()
        Else
            txtLoc.Text = modClaveLoc
            txtPos.Focus()
        End If
    End Sub

    Private Sub radT_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Procesa_grid()
    End Sub

    Private Sub radC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Procesa_grid()
    End Sub

    Private Sub radS_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Procesa_grid()
    End Sub

    ''' <summary>
    ''' Reapplies the filter built from the four boxes, rebinds the grid and refreshes the totals.
    ''' </summary>
    Private Sub Procesa_grid()
        'Campos determinados
        'aPos,aLoc,aAlm,aPlu,aNin,aArt,aCan,aNet,aCto,aFec,aHor,aSta,aMes,aDia,aUsu,aId_,aPde,aDif,aPor,aIva

        'Crear filtros de terminal pos y número del plu
        Ejecuta_Proceso()

        grdCdx.DataSource = davCdx
        ' Totals are recomputed when the grid has a current row or when the filter left no rows.
        ' Calcular_decTotImp walks the grid's current row, so the grid has to be bound to davCdx
        ' first.
        If grdCdx.CurrentRowIndex <> -1 OrElse davCdx.Count = 0 Then
            Exhibe_totales()
        End If
    End Sub

    ''' <summary>
    ''' Builds a DataView filter expression in which each non-empty box adds one condition, joined
    ''' with AND. Terminal and location need an exact match, while PLU and warehouse use LIKE with
    ''' the * wildcard as a prefix match. For example, txtPos "03" and txtPlu "12" give (aPos =
    ''' '03') AND (aPlu LIKE '12*').
    ''' </summary>
    Private Sub Ejecuta_Proceso()
        'Ejecutar búsqueda para filtrar datos
        strFilPos = "(aPos = " & PreparaStr(txtPos.Text) & ")"
        strFilPlu = "(aPlu LIKE " & PreparaStr(txtPlu.Text & "*") & ")"
        strFilAlm = "(aAlm LIKE " & PreparaStr(txtAlm.Text & "*") & ")"
        strFilLoc = "(aLoc = " & PreparaStr(txtLoc.Text) & ")"

        strFilC = "(aSta = " & PreparaStr(1) & ")"
        strFilS = "(aSta <> " & PreparaStr(1) & ")"

        strFiltro = ""
        If txtPos.Text <> "" Then
            If strFiltro = "" Then strFiltro = strFilPos Else strFiltro = strFiltro & " AND " & strFilPos
        End If
        If txtPlu.Text <> "" Then
            If strFiltro = "" Then strFiltro = strFilPlu Else strFiltro = strFiltro & " AND " & strFilPlu
        End If
        If txtAlm.Text <> "" Then
            If strFiltro = "" Then strFiltro = strFilAlm Else strFiltro = strFiltro & " AND " & strFilAlm
        End If
        If txtLoc.Text <> "" Then
            If strFiltro = "" Then strFiltro = strFilLoc Else strFiltro = strFiltro & " AND " & strFilLoc
        End If

        ' An empty expression removes the filter, so clearing every box shows all rows again.
        davCdx.RowFilter = strFiltro

    End Sub

    ''' <summary>
    ''' Sums net, tax, cost and quantity over the rows the filter leaves visible. The cost
    ''' percentage is cost over net times 100: net 200 and cost 50 give 25, or 75 when position 167
    ''' of modVecCom is "1". The difference is then 150. A zero total net gives 0 instead of
    ''' dividing.
    ''' </summary>
    Private Sub Calcular_decTotImp()
        'Calcular el total de la venta
        intReg = davCdx.Count.ToString
        decSubImp = 0
        decTotImp = 0
        decTotCto = 0
        decTotPlus = 0
        decTotIva = 0
        If davCdx.Count > 0 Then
            For intI = 1 To intReg
                ' Each row is read through the grid's current index, which leaves the grid sitting
                ' on the last row afterwards.
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = davCdx.Item(grdCdx.CurrentRowIndex)("aNet")
                decIva = davCdx.Item(grdCdx.CurrentRowIndex)("aIva")
                decCto = davCdx.Item(grdCdx.CurrentRowIndex)("aCto")
                decPlus = davCdx.Item(grdCdx.CurrentRowIndex)("aCan")
                decTotImp = decTotImp + decSubImp
                decTotIva = decTotIva + decIva
                decTotCto = decTotCto + decCto
                decTotPlus = decTotPlus + decPlus
            Next
        End If
        ' The difference and the percentage use the sums above, not an average of the per-row aPor
        ' values.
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
    ''' Clearing a box that held text fires its TextChanged handler, and for txtPlu that means a
    ''' refilter. The location box's error marker is not reset here.
    ''' </summary>
    Private Sub Inicializar_camposTxt()
        txtPos.Text = ""
        lblPos.Text = ""
        txtPlu.Text = ""
        lblPlu.Text = ""
        txtAlm.Text = ""
        lblAlm.Text = ""
        txtLoc.Text = ""
        lblLoc.Text = ""
        ErrorProv.SetError(txtPos, "")
        ErrorProv.SetError(txtPlu, "")
        ErrorProv.SetError(txtAlm, "")
    End Sub

    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a row passes its terminal and PLU back through module variables and closes
    ''' the form.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads the keys from the view by the grid's current index and trims them.
    ''' </summary>
    Private Sub Asigna_campos()
        modClavePos = davCdx.Item(grdCdx.CurrentRowIndex)("aPos").ToString.Trim
        modClavePlu = davCdx.Item(grdCdx.CurrentRowIndex)("aPlu").ToString.Trim

    End Sub

    ''' <summary>
    ''' Looks up the typed location in OpeLoc on its own connection. bolExisteLoc starts False and
    ''' turns True only after a row is read. Errors are shown in a message box and not rethrown, so
    ''' the flag is the caller's only signal of success.
    ''' </summary>
    Private Sub Leer_Loc()
        'Abrir el datareader
        Try
            bolExisteLoc = False

            'Conectarse a la base de datos
            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()

            'Se define el select con la clave dada
            strLoc = "SELECT * FROM OpeLoc WHERE OpeLoc_Cve = @Cve"

            'Lee los datos
            cmdLoc = New SqlCommand(strLoc, cnnBDOpeLoc)
            ' ParamStr turns a blank box into DBNull. The = comparison then matches no row under
            ' default ANSI null handling, so the flag stays False.
            cmdLoc.Parameters.AddWithValue("@Cve", ParamStr(txtLoc.Text))
            dapLoc.SelectCommand = New SqlCommand(strLoc, cnnBDOpeLoc)

            'Leer los datos
            darLoc = cmdLoc.ExecuteReader()

            'Asignar los datos si encuentra el registro
            If darLoc.HasRows Then
                ' Only the first matching row is used, and its column 1 (the second column)
                ' becomes the description. If that column cannot be read as a string, the label
                ' keeps its old text but the location still counts as found.
                If darLoc.Read() Then
                    'Asignar campos de texto
                    Try : lblLoc.Text = darLoc.GetString(1).Trim : Catch ex As Exception : End Try
                    'Todo bien, se leyó un registro
                    bolExisteLoc = True
                End If
            End If
        Catch Excep As Exception
            MessageBox.Show(Excep.Message.ToString)
        Finally
            ' The command, reader and connection are released here whatever happened above.
            cmdLoc.Dispose()
            dapLoc.Dispose()
            darLoc.Close()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Same lookup pattern as Leer_Loc, against OpePos by OpePos_Cve, filling lblPos and
    ''' bolExistePos.
    ''' </summary>
    Private Sub Leer_Pos()
        'Abrir el datareader
        Try
            bolExistePos = False

            'Conectarse a la base de datos
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            cnnBDOpePos.Open()

            'Se define el select con la clave dada
            strPos = "SELECT * FROM OpePos WHERE OpePos_Cve = @Cve"

            'Lee los datos
            cmdPos = New SqlCommand(strPos, cnnBDOpePos)
            cmdPos.Parameters.AddWithValue("@Cve", ParamStr(txtPos.Text))
            dapPos.SelectCommand = New SqlCommand(strPos, cnnBDOpePos)

            'Leer los datos
            darPos = cmdPos.ExecuteReader()

            'Asignar los datos si encuentra el registro
            If darPos.HasRows Then
                If darPos.Read() Then
                    'Asignar campos de texto
                    Try : lblPos.Text = darPos.GetString(1).Trim : Catch ex As Exception : End Try

                    'Todo bien, se leyó un registro
                    bolExistePos = True
                End If
            End If
        Catch Excep As Exception
            MessageBox.Show(Excep.Message.ToString)
        Finally
            cmdPos.Dispose()
            dapPos.Dispose()
            darPos.Close()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Fills aPor on every row of davCdx as cost over net times 100. For example, net 80 and cost
    ''' 20 give 25, or 75 when position 167 of modVecCom is "1".
    ''' </summary>
    Private Sub Calcular_Porcentajes()
        For intJ = 0 To davCdx.Count - 1
            Try

                decNet = davCdx.Item(intJ)("aNet")

                'Calular el porcentaje del costo
                Try
                    ' A null or unreadable cost counts as zero, so such a row gets 0 percent, or
                    ' 100 when the inversion flag is on.
                    decCto = davCdx.Item(intJ)("aCto")
                Catch ex As Exception
                    decCto = 0
                End Try

                ' A net of zero or less gives 0 instead of dividing.
                If decNet <= 0 Then
                    decPor = 0
                Else
                    decPor = (decCto / decNet) * 100
                    If Mid(modVecCom, 167, 1) = "1" Then
                        decPor = 100 - decPor
                    End If
                End If

                ' The value is written to the in-memory row only; nothing here saves aPor to the
                ' database.
                davCdx.Item(intJ)("aPor") = decPor

            Catch Excep As Exception
                ' A row whose aNet cannot be converted ends up here. The message shows and the
                ' loop moves on, leaving that row's aPor unchanged.
                MessageBox.Show(Excep.Message.ToString)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Same lookup pattern as Leer_Loc, against OpePlu by OpePlu_Plu, filling lblPlu and
    ''' bolExistePlu.
    ''' </summary>
    Private Sub Leer_Plu()
        'Abrir el datareader
        Try
            bolExistePlu = False

            'Conectarse a la base de datos
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()

            'Se define el select con la clave dada
            strPlu = "SELECT * FROM OpePlu WHERE OpePlu_Plu = @Plu"

            'Lee los datos
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Plu", ParamStr(txtPlu.Text))
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)

            'Leer los datos
            darPlu = cmdPlu.ExecuteReader()

            'Asignar los datos si encuentra el registro
            If darPlu.HasRows Then
                If darPlu.Read() Then
                    'Asignar campos de texto
                    Try : lblPlu.Text = darPlu.GetString(1).Trim : Catch ex As Exception : End Try

                    'Todo bien, se leyó un registro
                    bolExistePlu = True
                End If
            End If
        Catch Excep As Exception
            MessageBox.Show(Excep.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same lookup pattern as Leer_Loc, against OpeAlm by OpeAlm_Clave, filling lblAlm and
    ''' bolExisteAlm.
    ''' </summary>
    Private Sub Leer_Alm()
        'Abrir el datareader
        Try
            bolExisteAlm = False

            'Conectarse a la base de datos
            cnnBDOpeAlm.ConnectionString = modstrcnnBDOpe
            cnnBDOpeAlm.Open()

            'Se define el select con la clave dada
            strAlm = "SELECT * FROM OpeAlm WHERE OpeAlm_Clave = @Clave"

            'Lee los datos
            cmdAlm = New SqlCommand(strAlm, cnnBDOpeAlm)
            cmdAlm.Parameters.AddWithValue("@Clave", ParamStr(txtAlm.Text))
            dapAlm.SelectCommand = New SqlCommand(strAlm, cnnBDOpeAlm)

            'Leer los datos
            darAlm = cmdAlm.ExecuteReader()

            'Asignar los datos si encuentra el registro
            If darAlm.HasRows Then
                If darAlm.Read() Then
                    'Asignar campos de texto
                    Try : lblAlm.Text = darAlm.GetString(1).Trim : Catch ex As Exception : End Try

                    'Todo bien, se leyó un registro
                    bolExisteAlm = True
                End If
            End If
        Catch Excep As Exception
            MessageBox.Show(Excep.Message.ToString)
        Finally
            cmdAlm.Dispose()
            dapAlm.Dispose()
            darAlm.Close()
            cnnBDOpeAlm.Close()
            cnnBDOpeAlm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs the query held in strCdx into table tabCdx and binds the grid to its DefaultView.
    ''' datCdx, dasCdx and davCdx all end up referring to that same table.
    ''' </summary>
    Private Sub Exhibe_Cdx()
        'Procedimiento que exhibe las diferencias
        Try
            dasCdx.Clear()
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()

            'Recuperar todos los tabrefs
            dapCdx.SelectCommand = New SqlCommand(strCdx, cnnBDOpeCdx)

            ' A fresh DataSet and a new DefaultView replace the old ones. Any RowFilter set
            ' earlier is gone, so the grid shows every row until Procesa_grid runs again.
            dasCdx = New DataSet
            dapCdx.Fill(dasCdx, "tabCdx")
            datCdx = dasCdx.Tables("tabCdx")

            If Not dasCdx Is Nothing Then
                davCdx = New DataView
                davCdx = dasCdx.Tables("tabCdx").DefaultView
                grdCdx.DataSource = davCdx
            End If

        Catch excep As Exception
            MessageBox.Show(excep.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try

        ' Printing is enabled only when the loaded view has rows.
        If davCdx.Count > 0 Then
            ImprimirToolStripButton1.Enabled = True
        Else
            ImprimirToolStripButton1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Calcular_decTotImp runs first because it resets decTotIva before the tax on excluded sales
    ''' is added. This keeps repeated calls from piling tax onto tax.
    ''' </summary>
    Private Sub Exhibe_totales()
        Calcular_decTotImp()

        'Leer ventas no consideradas en el cálculo
        Leer_Vnc()

        Try
            ' Compute over an empty table returns DBNull, which cannot convert to Decimal. The
            ' catch turns that, or a missing table, into 0.
            decVnc = datVnc.Compute("SUM(aImp)", "")
        Catch excep As Exception
            decVnc = 0
        End Try
        ' Take modIva as 16 and a vwVnc sum of 116. When modIvi is "1", the tax is 116 minus
        ' 116/1.16, which is 16, and the shown amount becomes 100. Otherwise the tax is 18.56 and
        ' the amount stays 116.
        If modIvi = "1" Then
            DecIvaVnc = decVnc - decVnc / (1 + (modIva / 100))
            decVnc = decVnc - DecIvaVnc
        Else
            DecIvaVnc = decVnc * (modIva / 100)
        End If

        'Sumar el iva de la venta
        decTotIva = decTotIva + DecIvaVnc

        'Leer cortesias y descuentos
        Leer_Aju()

        Try
            ' The sum of adjustments from vwAju follows the same empty-table rule and falls back
            ' to 0.
            decAju = datAju.Compute("SUM(aImp)", "")
        Catch excep As Exception
            decAju = 0
        End Try

        'Exhibir totales
        lblTot.Text = davCdx.Count.ToString
        ' Units are shown without decimals, money with two, cost with four and the percentage with
        ' one.
        lblPlus.Text = Format(decTotPlus, "#,##0")
        lblImp.Text = Format(decTotImp, "#,##0.00")
        lblCto.Text = Format(decTotCto, "#,##0.0000")
        lblDif.Text = Format(decTotDif, "#,##0.00")
        lblPor.Text = Format(decTotPor, "##0.0")
        lblAju.Text = Format(decAju, "#,##0.00")
        lblVnc.Text = Format(decVnc, "#,##0.00")

    End Sub

    ''' <summary>
    ''' Loads whatever query strPlus holds into datPlus and davPlus, so strPlus must be set before
    ''' the call.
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

        Catch excep As Exception
            MessageBox.Show(excep.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPlus.Dispose()
            dasPlus.Dispose()
            cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads every vwPos row into davPos, reusing strPos for the query text.
    ''' </summary>
    Private Sub Cargar_Pos()
        'Procedimiento que exhibe el pos
        Try
            dasPos.Clear()
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            cnnBDOpePos.Open()

            'Recuperar todos los registros
            strPos = "SELECT * FROM vwPos "
            dapPos.SelectCommand = New SqlCommand(strPos, cnnBDOpePos)

            dasPos = New DataSet
            dapPos.Fill(dasPos, "tabPos")
            datPos = dasPos.Tables("tabPos")

            If Not dasPos Is Nothing Then
                davPos = New DataView
                davPos = dasPos.Tables("tabPos").DefaultView
            End If

        Catch excep As Exception
            MessageBox.Show(excep.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPos.Dispose()
            dasPos.Dispose()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Fills slots 0 to 7 of MsgErr, and slots 8 to 10 stay Nothing. The load handler calls this
    ''' first so that ValidaDesc has its message text.
    ''' </summary>
    Private Sub Msg_Error()
        'Cargar el vector con los mensajes de error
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
    ''' Fails, beeps and marks the box when it is empty or starts with a space. A leading space is
    ''' rejected even if other text follows.
    ''' </summary>
    Private Function ValidaDesc() As Boolean
        If txtDesc.Text = "" Or Len(txtDesc.Text) = 0 Or Mid(txtDesc.Text, 1, 1) = " " Then
            Beep()
            ErrorProv.SetError(txtDesc, MsgErr(0))
            ValidaDesc = False
            Exit Function
        Else
            ErrorProv.SetError(txtDesc, "")
            Return True
        End If
    End Function

    ''' <summary>
    ''' Turns a value into a quoted SQL literal for string-built SQL and filter expressions. A blank
    ''' value gives the bare word NULL; otherwise single quotes are doubled and the trimmed text is
    ''' wrapped in quotes, so a'b becomes 'a''b'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        'Procedemiento que pone al valor a guardar las comillas
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            PreparaStr = "'" & strValor.Trim & "'"
        End If
    End Function

    ''' <summary>
    ''' Gives the value for a command parameter: DBNull for blank text, otherwise the trimmed text.
    ''' Numbers are passed as strings through CStr, so the server converts them to the column type.
    ''' </summary>
    Private Function ParamStr(ByVal strValor As String) As Object
        'Valor para un parámetro de comando, NULL si está vacío
        If strValor.Trim = "" Then
            Return DBNull.Value
        Else
            Return strValor.Trim
        End If
    End Function

    ''' <summary>
    ''' intMensaje chooses the message. For 1, the Yes/No answer is left in Respuesta for the
    ''' caller; other values show nothing.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        'Esribe mensajes al usuario
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!",
                MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!",
                 MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select
    End Sub

    ''' <summary>
    ''' Empties OpeIar2 by running strDatos through Actualiza_datosOpe, which opens and closes
    ''' cnnBDOpe itself.
    ''' </summary>
    Private Sub Borrar_TabRefTot()
        Try
            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch Excp As Exception
            MessageBox.Show(Excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs strDatos with the given parameters on cnnBDOpe without opening it, so the caller must
    ''' already have it open, as Calcular_Ventas does. Errors are shown and not rethrown, so one
    ''' failed write does not stop the file loop.
    ''' </summary>
    Private Sub Actualiza_datos2(Optional ByVal parDatos() As SqlParameter = Nothing)
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            If parDatos IsNot Nothing Then cmdDatos.Parameters.AddRange(parDatos)
            cmdDatos.ExecuteNonQuery()
        Catch Excp As Exception
            MessageBox.Show(Excp.Message)
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Strips single quotes instead of escaping them. A blank value returns the text NULL.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String
        'Procedemiento que quita las comillas al valor a guardar
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            EliminaComillas = Replace(strValor, "'", "").Trim
        End If
    End Function

    ''' <summary>
    ''' Opens cnnBDOpe itself, runs strDatos and closes it. Calling it while cnnBDOpe is already
    ''' open would make Open throw, which is why Calcular_Ventas calls Borrar_Ventas before opening
    ''' that connection.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        Try
            'Conectarse a la base de datos
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch Excp As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number.ToString & " " & Err.Description,
             "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try

    End Sub

#End Region

#Region " Procedimiento para buscar y guardar la venta"

#Region " Procedimiento para calcular al costo por unidad "

    ''' <summary>
    ''' Costs each row now in davCdx from its recipe: unit cost times quantity into aCto, sale
    ''' amount minus that into aDif, and the percentage into aPor. The results go into the in-memory
    ''' rows shown in the grid; no write back to the database happens here.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()
        'Recorrer el dataview con las ventas (aplus) para buscar el costo unitario
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        ' cnnBDOpeRec and cnnBDOpeCdxPru stay open for the whole loop, because Leer_Rec and
        ' Calcular_CostoUnitarioReceta use them without opening them.
        cnnBDOpeRec.Open()

        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()

        For intI = 0 To davCdx.Count - 1
            Try
                ' Rows are taken from the table by the view's index. The positions agree because
                ' Exhibe_Cdx has just put an unfiltered, unsorted view in place.
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)

                ' The recipe key is "5" followed by the PLU, so PLU 00123 looks up recipe 500123.
                strClaveRec = "5" & dr1("aPlu")
                decCan = dr1("aCan")
                decVta = dr1("aImp")

                'Buscar el costo unitario de la receta
                Leer_Rec()
                ' The component totals are reset for each row because Calcular_CostoUnitarioReceta
                ' adds into them.
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0
                ' Take a unit cost of 12.5 with aCan 3 and aImp 90: aCto becomes 37.5 and aDif
                ' 52.5. With aNet 80 the percentage below is 46.875.
                Calcular_CostoUnitarioReceta()

                'Multiplicar cantidad por el costo
                dr1("aCto") = decCtoUni * decCan

                'Obtener la diferencia y porcentaje de utilidad
                dr1("aDif") = decVta - (decCtoUni * decCan)

                ' The cost percentage here is cost over aNet, as in Calcular_Porcentajes. A net of
                ' zero or less gives 0 instead of a division error.
                decNet = dr1("aNet")
                If decNet <= 0 Then
                    dr1("aPor") = 0
                Else
                    decPor = (dr1("aCto") / decNet) * 100
                    If Mid(modVecCom, 167, 1) = "1" Then
                        decPor = 100 - decPor
                    End If
                    dr1("aPor") = decPor
                End If

            Catch Excep As Exception
                ' A failing row shows its error and the loop continues with the next row.
                MessageBox.Show(Excep.Message.ToString)
            End Try
        Next

        ' Both connections were opened before the loop and are closed only after every row is
        ' done.
        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()

        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()

    End Sub

    ''' <summary>
    ''' Reads the recipe header for strClaveRec on the already open cnnBDOpeRec. It fills decPmi and
    ''' three other rates and sets bolExisteRec when a row is found.
    ''' </summary>
    Private Sub Leer_Rec()
        'Abrir el datareader
        Try
            bolExisteRec = False

            'Se define el select con la clave dada
            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = @Cve"

            'Lee los datos
            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            cmdRec.Parameters.AddWithValue("@Cve", ParamStr(strClaveRec))
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)

            'Leer los datos
            darRec = cmdRec.ExecuteReader()

            'Asignar los datos si encuentra el registro
            If darRec.HasRows Then
                If darRec.Read() Then
                    'Asignar campos de texto
                    'OpeRec_Cve ,OpeRec_Des ,OpeRec_Atr ,OpeRec_Rec ,OpeRec_Lot ,OpeRec_Pat ,OpeRec_Par
                    'OpeRec_Mrc ,OpeRec_Mrm ,OpeRec_Mre ,OpeRec_Pmi ,OpeRec_Pmv ,OpeRec_Dv1 ,OpeRec_Dv2 ,OpeRec_Dir
                    Try : decPmi = darRec.GetDecimal(10) : Catch ex As Exception : decPmi = 0 : End Try
                    ' Columns 10 to 13 are read by position, following the column list above, and
                    ' a null or non-decimal value becomes 0. decPmi later sets the indirect labour
                    ' charge in Calcular_CostoUnitarioReceta.
                    Try : decPreVta = darRec.GetDecimal(11) : Catch ex As Exception : decPreVta = 0 : End Try
                    Try : decPorCto1 = darRec.GetDecimal(12) : Catch ex As Exception : decPorCto1 = 0 : End Try
                    Try : decPorCto2 = darRec.GetDecimal(13) : Catch ex As Exception : decPorCto2 = 0 : End Try

                    'Todo bien, se leyó un registro
                    bolExisteRec = True
                End If
            End If
        Catch Excep As Exception
            MessageBox.Show(Excep.Message.ToString)
        Finally
            ' Only the command, adapter and reader are released; cnnBDOpeRec stays open for the
            ' next row.
            cmdRec.Dispose()
            dapRec.Dispose()
            darRec.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Adds up a recipe's ingredient costs into three buckets (decCtoMap, decCtoMao, decCtoEqu) and
    ''' then adds surcharges. The surcharges are decPmi percent and modDecUsoHer percent of
    ''' decCtoMao, plus modDecInd percent of decCtoMap. For example, buckets of 10, 4 and 1 with
    ''' rates of 25, 5 and 10 add 1, 0.2 and 1, giving a unit cost of 17.2. It runs on
    ''' cnnBDOpeCdxPru, which the caller opened.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()
        Try
            'Buscar los insumos del plu o receta
            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = @Cve"

            dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            ' The ingredients are the vwCdx rows whose aCve equals the recipe key built by the
            ' caller.
            dapCdxPru.SelectCommand.Parameters.AddWithValue("@Cve", ParamStr(strClaveRec))

            dasCdxPru = New DataSet
            dapCdxPru.Fill(dasCdxPru, "tabCdxPru")
            datCdxPru = dasCdxPru.Tables("tabCdxPru")

            If Not dasCdxPru Is Nothing Then
                davCdxPru = New DataView
                davCdxPru = dasCdxPru.Tables("tabCdxPru").DefaultView

                'Recorrer los ingredientes
                decCtoRec = 0
                ' For each ingredient, the quantity including waste is aVol times (1 + aPde/100);
                ' a missing aPde counts as no waste.
                For intJ = 0 To davCdxPru.Count - 1
                    Try
                        dr2 = dasCdxPru.Tables("tabCdxPru").Rows(intJ)

                        'Calcular producto
                        '--Aumento decimales 28-sep-2004
                        Try : decPde = dr2("aPde") : Catch ex As Exception : decPde = 0 : End Try

                        ' An ingredient key starting with 4 is a base item priced by claCtoBas and
                        ' divided by its yield factor. For example, aVol 0.5, no waste, a base
                        ' cost of 40 and a factor of 2 give 0.5 × 40 / 2 = 10.
                        If Mid(dr2("aIns"), 1, 1) = "4" Then
                            strClaveBas = dr2("aIns")

                            'Llamar al procedimiento de costo basico
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico

                            'Buscar el factor de rendimiento
                            decFr = 1
                            ' decFr was set to 1 just before this call, so Leer_decFr changes it
                            ' only when the OpeBas row supplies a factor.
                            Leer_decFr()

                            '--Aumento decimales 28-sep-2004
                            decCto = (dr2("aVol") * (1 + decPde / 100)) * (decCtoBas / decFr)
                            ' In this branch aIns starts with 4, so the amount always lands in
                            ' decCtoMap.
                            Select Case Val(Mid(dr2("aIns"), 1, 1))
                                Case 0, 1, 4
                                    decCtoMap = decCtoMap + decCto
                                Case 2
                                    decCtoMao = decCtoMao + decCto
                                Case 3
                                    decCtoEqu = decCtoEqu + decCto
                            End Select
                        Else
                            ' Other ingredients are costed as quantity with waste times aPan: aVol
                            ' 2, aPde 10 and aPan 5 give 2 × 1.1 × 5 = 11. A null aVol or aPan
                            ' throws, and the empty catch drops that ingredient without a message.
                            Try
                                '--Aumento decimales 28-sep-2004
                                decCto = (dr2("aVol") * (1 + decPde / 100)) * dr2("aPan")
                                ' The first digit of aIns picks the bucket: 0, 1 and 4 go to
                                ' decCtoMap, 2 to decCtoMao and 3 to decCtoEqu. Other digits add
                                ' nothing.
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

                    Catch Excep As Exception
                        MessageBox.Show(Excep.Message.ToString)
                    End Try
                Next

                'Calcular porcentajes de dos bases
                decCtoDir = decCtoMap + decCtoMao + decCtoEqu

                'Calcular mano de obra indirecta
                decmanInt = decCtoMao * (decPmi / 100)

                'Calcular uso de herramientas
                decUsoHer = decCtoMao * (modDecUsoHer / 100)

                'Calcular indirectos
                decCtoInd = decCtoMap * (modDecInd / 100)

                'CostoUnitario
                decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decmanInt + decUsoHer + decCtoInd

            End If
        Catch Excep As Exception
            MessageBox.Show(Excep.Message.ToString)
        Finally
            ' Only the adapter and DataSet are released; the connection belongs to
            ' Calcular_CostoDeVenta.
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opens and disposes cnnBDOpe itself, apart from the two connections the costing loop holds
    ''' open. Column 9 of the OpeBas row is the factor; an unreadable value gives 1, and a missing
    ''' row leaves the caller's 1.
    ''' </summary>
    Private Sub Leer_decFr()
        'Abrir el datareader
        Try
            'Conectarse a la base de datos
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            'Se define el select con la clave dada
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = @Cve"

            'Lee los datos
            cmdBas = New SqlCommand(strBas, cnnBDOpe)
            cmdBas.Parameters.AddWithValue("@Cve", ParamStr(strClaveBas))
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpe)

            'Leer los datos
            darBas = cmdBas.ExecuteReader()

            'Asignar los datos si encuentra el registro
            If darBas.HasRows Then
                If darBas.Read Then
                    Try : decFr = darBas.GetDecimal(9) : Catch ex As Exception : decFr = 1 : End Try
                End If
            End If
        Catch Excep As Exception
            MessageBox.Show(Excep.Message.ToString)
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Looks up the warehouse for the current terminal type and PLU in OpeIar, on cnnBDOpeIar,
    ''' which Calcular_Ventas keeps open.
    ''' </summary>
    Private Sub Leer_TabRef()
        'No: Me interesa grabar el numero de tablaref con el total
        'Si: Grabar almacen del plu

        'Abrir el datareader
        Try
            ' Reset to 001 on every call, so a key with no OpeIar row never inherits the previous
            ' line's warehouse.
            strNumAlm = "001"
            bolExisteIar = False

            'Se define el select con la clave dada
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = @Cve"

            'Lee los datos
            cmdIar = New SqlCommand(strIar, cnnBDOpeIar)
            ' strClave is set by Crear_PluVta to the terminal type followed by the PLU.
            cmdIar.Parameters.AddWithValue("@Cve", ParamStr(strClave))
            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpeIar)

            'Leer los datos
            darIar = cmdIar.ExecuteReader()

            'Asignar los datos si encuentra el registro
            If darIar.HasRows Then
                If darIar.Read() Then
                    'Campos de dett
                    Try : strNumAlm = darIar.GetString(3) : Catch ex As Exception : strNumAlm = "001" : End Try

                    'Todo bien, se leyó un registro
                    bolExisteIar = True
                End If
            End If
        Catch Excep As Exception
            MessageBox.Show(Excep.Message.ToString)
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds OpeVta from Order1.que: each usable detail line becomes an addition to the OpeVta
    ''' row for its terminal type and PLU.
    ''' </summary>
    Private Sub Calcular_Ventas()

        ' OpeVta is emptied first because Crear_PluVta adds each line onto any existing row with
        ' the same key, so a second run would otherwise add the file on top of the first. This
        ' step must also come before cnnBDOpe is opened below, because Actualiza_datosOpe opens
        ' that connection itself.
        Borrar_Ventas()

        'Calcular registros del archivo order1
        Calcular_registrosOrder1()

        ' Changes the whole process's current directory to the order folder. Any later CurDir
        ' call, such as the one that builds strPathOrder for a new form, sees that folder.
        ChDir(strPathOrder)

        Try
            'Abrir conexiones
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            ' These three connections stay open for the whole file: Grabar_PluVta writes on
            ' cnnBDOpe, Leer_PluVta reads on cnnBDOpePlu and Leer_TabRef reads on cnnBDOpeIar.
            cnnBDOpe.Open()
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()

            ' File number 3 is used here, while Calcular_registrosOrder1 uses number 1 and closes
            ' it before this point.
            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input)

            intI = 0
            decTotVta = 0
            decTotPlu = 0
            Do Until EOF(3)
                strLinea = LineInput(3) 'Lee order1.que
                intI = intI + 1

                ' Only lines with "1" at position 9 are detail lines. Both tests must differ for a
                ' line to be used, so a line is skipped when position 30 is "V" or position 31 is
                ' "9".
                If Mid(strLinea, 9, 1) = "1" Then 'Registro de detalle
                    If Mid(strLinea, 30, 1) <> "V" AndAlso Mid(strLinea, 31, 1) <> "9" Then
                        'Iniciar los campos
                        strNumPlu = Mid(strLinea, 31, 5)
                        ' Positions below are 1-based Mid offsets into the fixed-width line. Mid
                        ' returns an empty string past the end of a short line instead of failing,
                        ' so the range checks that follow supply the defaults.
                        Try
                            Try
                                strLocal = Mid(strLinea, 111, 1)
                            Catch ex As Exception
                                strLocal = "1"
                            End Try
                            ' A blank or out-of-range location becomes "1"; an empty string
                            ' compares below "1".
                            If strLocal < "1" Or strLocal > "9" Then
                                strLocal = "1"
                            End If

                            'Tipo de POS
                            Try
                                strTPos = Mid(strLinea, 17, 2)
                            Catch ex As Exception
                                strTPos = "1"
                            End Try
                            ' The check is a string comparison, so "03" passes while "12" or two
                            ' blanks fall outside 01 to 09 and become "05".
                            If strTPos < "01" Or strTPos > "09" Then
                                strTPos = "05"
                            End If

                            ' A "." at position 66 marks a decimal quantity in positions 61 to 68,
                            ' so "    2.50" reads as 2.5. Otherwise the quantity is the single
                            ' digit at position 29. Val returns 0 for text without a leading
                            ' number rather than failing.
                            If Mid(strLinea, 66, 1) = "." Then
                                'Nuevo para multiplicar lo vendido por un número decimal
                                Try
                                    decSubPlu = Val(Mid(strLinea, 61, 8))
                                Catch Excp As Exception
                                    decSubPlu = 0
                                End Try
                            Else
                                Try
                                    decSubPlu = Val(Mid(strLinea, 29, 1))
                                Catch Excp As Exception
                                    decSubPlu = 0
                                End Try
                            End If

                            ' The sale amount is taken from positions 70 to 77.
                            decSubVta = Val(Mid(strLinea, 70, 8))

                            ' When position 80 is "m", the line counts only if position 45 is also
                            ' "m". A line without "m" at position 80 always counts.
                            If Mid(strLinea, 80, 1) = "m" Then
                                If Mid(strLinea, 45, 1) <> "m" Then
                                    'No hacer nada
                                Else
                                    Crear_PluVta()
                                End If
                            Else
                                Crear_PluVta()
                            End If
                        Catch ex As Exception
                        End Try

                    End If
                End If
            Loop
        Catch Excep As Exception
            ' An error outside the per-line catch, such as a failed Open, ends the load here. Rows
            ' already written to OpeVta remain.
            MessageBox.Show(Excep.Message)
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
    ''' Merges the current line into OpeVta under the terminal type followed by the PLU, so "03" and
    ''' "00125" give key "0300125". If a first line holds quantity 2 and amount 30 and a second
    ''' holds 1 and 15, the row is inserted as 2 and 30 and then updated to 3 and 45.
    ''' </summary>
    Private Sub Crear_PluVta()
        'Si ya existe el plu, sumar las cantidades
        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        Leer_TabRef()

        ' The totals are cleared so that a key with no OpeVta row starts from zero. Leer_PluVta
        ' replaces them with the stored values when the row exists.
        decTotPlu = 0
        decTotVta = 0

        Leer_PluVta()
        decTotPlu = decTotPlu + decSubPlu
        decTotVta = decTotVta + decSubVta

        Grabar_PluVta()

    End Sub

    ''' <summary>
    ''' Deletes every OpeVta row so the rebuild starts from empty.
    ''' </summary>
    Private Sub Borrar_Ventas()
        Try
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch Excp As Exception
            MessageBox.Show(Excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Counts the file's lines into intReg and intMax and takes six characters at position 41 of
    ''' the first line as the sale date. A missing or unreadable file is swallowed, leaving a count
    ''' of 0 and today's date.
    ''' </summary>
    Private Sub Calcular_registrosOrder1()
        intReg = 0
        strFecVta = ""
        Try
            FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input)
            Do Until EOF(1)
                strLinea = LineInput(1) 'Lee order1.que
                ' Only the first line supplies the date; the later lines are only counted.
                If intReg = 0 Then strFecVta = Mid(strLinea, 41, 6)
                intReg = intReg + 1
            Loop
        Catch ex As Exception
        Finally
            FileClose(1)
        End Try
        ' intMax keeps the count after intReg is reused elsewhere.
        intMax = intReg
        Try
            ' The first line's six characters are read as month (1-2), day (3-4) and a two-digit
            ' year (5-6) and passed to DateSerial. If the date is missing or short, or that throws,
            ' today's date is used instead.
            If Len(strFecVta) < 6 Then
                datFecVta = Today
            Else
                datFecVta = DateSerial(CInt(Val(Mid(strFecVta, 5, 2))), CInt(Val(Mid(strFecVta, 1, 2))), CInt(Val(Mid(strFecVta, 3, 2))))
            End If
        Catch ex As Exception
            datFecVta = Today
        End Try
    End Sub

    ''' <summary>
    ''' Reads the stored quantity and amount for strCve from OpeVta on cnnBDOpePlu, which the caller
    ''' opened. bolExistePlu then tells Grabar_PluVta whether to update or insert.
    ''' </summary>
    Private Sub Leer_PluVta()
        'Abrir el datareader
        Try
            bolExistePlu = False

            'Se define el select con la clave dada
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = @Cve"

            'Lee los datos
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Cve", ParamStr(strCve))
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)

            'Leer los datos
            darPlu = cmdPlu.ExecuteReader()

            'Asignar los datos si encuentra el registro
            If darPlu.HasRows Then
                ' Only the first row is read. Columns 5 and 6 are taken by position as quantity
                ' and amount, and an unreadable value counts as 0.
                If darPlu.Read Then
                    'Asignar campos de texto
                    'OpeVta_Cve ,OpeVta_Tip ,OpeVta_Plu ,OpeVta_Loc ,OpeVta_Alm ,OpeVta_Can ,OpeVta_Imp ,OpeVta_Aut
                    Try : decTotPlu = darPlu.GetDecimal(5) : Catch ex As Exception : decTotPlu = 0 : End Try
                    Try : decTotVta = darPlu.GetDecimal(6) : Catch ex As Exception : decTotVta = 0 : End Try

                    'Todo bien, se leyó un registro
                    bolExistePlu = True
                End If
            End If
        Catch Excep As Exception
            MessageBox.Show(Excep.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Writes the accumulated decTotPlu and decTotVta for strCve through Actualiza_datos2 on the
    ''' open cnnBDOpe. An existing row is updated; otherwise a full row is inserted.
    ''' </summary>
    Private Sub Grabar_PluVta()
        'Actualizar las ventas de plus
        Try
            'Guardar los campos
            If bolExistePlu Then
                strCdc = "UPDATE OpeVta SET " & _
                "OpeVta_Can = @Can ," & _
                "OpeVta_Imp = @Imp " & _
                "WHERE OpeVta_Cve = @Cve"

                dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)

                'Guardar los datos
                strDatos = strCdc
                Actualiza_datos2(New SqlParameter() { _
                    New SqlParameter("@Can", ParamStr(CStr(decTotPlu))), _
                    New SqlParameter("@Imp", ParamStr(CStr(decTotVta))), _
                    New SqlParameter("@Cve", ParamStr(strCve))})

            Else 'Es nuevo
                ' The INSERT has no column list, so the values must follow OpeVta's column order:
                ' key, terminal type, PLU, location, warehouse, quantity, amount, then modNumLoc.
                strCdc = "INSERT INTO OpeVta VALUES (" & _
                "@Cve," & _
                "@Tip," & _
                "@Plu," & _
                "@Loc," & _
                "@Alm," & _
                "@Can," & _
                "@Imp," & _
                "@Aut)"

                dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)

                strDatos = strCdc
                Actualiza_datos2(New SqlParameter() { _
                    New SqlParameter("@Cve", ParamStr(strCve)), _
                    New SqlParameter("@Tip", ParamStr(strTPos)), _
                    New SqlParameter("@Plu", ParamStr(strNumPlu)), _
                    New SqlParameter("@Loc", ParamStr(strLocal)), _
                    New SqlParameter("@Alm", ParamStr(strNumAlm)), _
                    New SqlParameter("@Can", ParamStr(CStr(decTotPlu))), _
                    New SqlParameter("@Imp", ParamStr(CStr(decTotVta))), _
                    New SqlParameter("@Aut", ParamStr(modNumLoc))})

            End If

        Catch Excp As Exception
            MessageBox.Show(Excp.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Sets datFecVta to today, then replaces it with the date stored in the OpePrm row keyed by
    ''' strClavePrm.
    ''' </summary>
    Private Sub Leer_FechaVta2()
        Try
            datFecVta = Today.Date

            'Se define el select con la clave dada
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)

            'Lee los datos
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)

            'Leer los datos
            darOpe = cmdOpe.ExecuteReader()

            'Asignar los datos si encuentra el registro
            If darOpe.HasRows Then
                ' Column 68 of OpePrm is read by position as the sale date, and a null or non-date
                ' value falls back to today.
                If darOpe.Read() Then
                    'Asignar la fecha de venta
                    Try : datFecVta = darOpe.GetDateTime(68) : Catch ex As Exception : datFecVta = Today.Date : End Try
                End If
            End If
        Catch Excp As Exception
            MessageBox.Show(Excp.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            ' The reader is checked for Nothing because a failed Open or query may leave it
            ' unassigned.
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Loads every vwVnc row into datVnc, which Exhibe_totales sums by aImp.
    ''' </summary>
    Private Sub Leer_Vnc()
        'Procedimiento que lee las ventas no consideradas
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

        Catch excep As Exception
            MessageBox.Show(excep.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapVnc.Dispose()
            dasVnc.Dispose()
            cnnBDOpeVnc.Close()
            cnnBDOpeVnc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads every vwAju row into datAju, which Exhibe_totales sums by aImp.
    ''' </summary>
    Private Sub Leer_Aju()
        'Procedimiento que exhibe los ajustes cortesias y descuentos
        Try
            dasAju.Clear()
            cnnBDOpeAju.ConnectionString = modstrcnnBDOpe
            cnnBDOpeAju.Open()
            strAju = "SELECT * FROM vwAju"
            dapAju.SelectCommand = New SqlCommand(strAju, cnnBDOpeAju)
            dasAju = New DataSet
            dapAju.Fill(dasAju, "tabAju")
            datAju = dasAju.Tables("tabAju")

            If Not dasAju Is Nothing Then
                davAju = New DataView
                davAju = dasAju.Tables("tabAju").DefaultView
            End If

        Catch excep As Exception
            MessageBox.Show(excep.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapAju.Dispose()
            dasAju.Dispose()
            cnnBDOpeAju.Close()
            cnnBDOpeAju.Dispose()
        End Try
    End Sub

#End Region

#Region " Botones de accion "

    ''' <summary>
    ''' Clears the filter boxes, reloads vwVta into the grid and recomputes the totals.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor

        Inicializar_camposTxt()

        'Exhibir las ventas dls día
        strCdx = "SELECT * FROM vwVta ORDER BY aCve"
        Exhibe_Cdx()
        Exhibe_totales()

        Cursor.Current = Cursors.Default
        txtPos.Focus()

    End Sub

    ''' <summary>
    ''' Calcular_Ventas rewrites OpeVta, and Exhibe_Cdx then reloads vwVta so the grid holds the new
    ''' rows in an unfiltered view. Calcular_CostoDeVenta needs that view and costs the rows, and
    ''' the totals come last so they include the new costs.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click

        'Calcular ventas a terminales pos
        Calcular_Ventas()

        'Exhibir las ventas dls día
        strCdx = "SELECT * FROM vwVta ORDER BY aCve"
        Exhibe_Cdx()

        'Calcular costo de venta
        Calcular_CostoDeVenta()

        'Exhibir totales
        Exhibe_totales()

    End Sub

    ''' <summary>
    ''' Fills the module variables the report form reads, converts row adjustments to net when
    ''' position 174 of modVecCom is "1", and shows the report form modally.
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click

        Cursor.Current = Cursors.WaitCursor

        'Armar las variables para el reporte
        modRep = 4
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString

        modFiltros = ""
        ' The filter text starts with the local number and name, then adds each non-empty box with
        ' its description, separated by a comma and two spaces.
        modFiltros = modNumLoc & " " & modNomLoc
        If txtLoc.Text <> "" Then
            If modFiltros = "" Then
                modFiltros = txtLoc.Text & " " & lblLoc.Text.Trim
            Else
                modFiltros = modFiltros & ",  " & txtLoc.Text & " " & lblLoc.Text.Trim
            End If
        End If
        If txtPos.Text <> "" Then
            If modFiltros = "" Then
                modFiltros = txtPos.Text & " " & lblPos.Text.Trim
            Else
                modFiltros = modFiltros & ",  " & txtPos.Text & " " & lblPos.Text.Trim
            End If
        End If
        If txtPlu.Text <> "" Then
            If modFiltros = "" Then
                modFiltros = txtPlu.Text & " " & lblPlu.Text.Trim
            Else
                modFiltros = modFiltros & ",  " & txtPlu.Text & " " & lblPlu.Text.Trim
            End If
        End If
        If txtAlm.Text <> "" Then
            If modFiltros = "" Then
                modFiltros = txtAlm.Text & " " & lblAlm.Text.Trim
            Else
                modFiltros = modFiltros & ",  " & txtAlm.Text & " " & lblAlm.Text.Trim
            End If
        End If
        ' modAju is set from the label here and replaced by the gross adjustment total after the
        ' loop.
        modAju = lblAju.Text
        mTipRep = "0"

        modPorc = decTotPor
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = DecIvaVnc

        'Ajuste en un todo bien neto
        decAjuNet = 0
        decAjuBru = 0
        For intI = 0 To davCdx.Count - 1
            ' Reading the Original version gives aAju as loaded. The net value written into the
            ' row below therefore does not feed into another print of the same data. If that
            ' version cannot be read, the amount counts as 0.
            Try : decAju = davCdx.Item(intI).Row("aAju", DataRowVersion.Original) : Catch ex As Exception : decAju = 0 : End Try
            If decAju > 0 Then
                decAjuBru = decAjuBru + decAju
                If Mid(modVecCom, 174, 1) = "1" Then
                    Try : decIva = davCdx.Item(intI)("aIva") : Catch ex As Exception : decIva = 0 : End Try
                    Try : decNet = davCdx.Item(intI)("aNet") : Catch ex As Exception : decNet = 0 : End Try
                    ' The row's tax rate is aIva over aNet, and the adjustment is divided by one
                    ' plus that rate. For example, aAju 58 with aIva 16 and aNet 100 gives a rate
                    ' of 0.16 and a net adjustment of 50. A zero net throws, becomes a rate of 0,
                    ' and leaves the row unchanged.
                    Try : decPor = decIva / decNet : Catch ex As Exception : decPor = 0 : End Try
                    If decPor > 0 Then
                        decAju = decAju / (1 + decPor)
                        davCdx.Item(intI)("aAju") = decAju
                        decAjuNet = decAjuNet + decAju
                    End If
                End If
            End If
        Next

        modAju = decAjuBru
        ' The report receives davCdx with the current filter and the adjusted aAju values.
        modDataView = davCdx

        'Validar que muestre el reporte y teng avanzada
        If Mid(modVecCom, 167, 1) = "1" Then
            ' mStaPv follows the same position 167 of modVecCom that inverts the cost percentages.
            mStaPv = 1
        Else
            mStaPv = 0
        End If

        'Obtener parmetros, para el encabezado del reporte
        Dim frmmodal As New frmIar_ImpReportes
        frmmodal.ShowDialog()

        ' Records the report action through Registra_seguridad with type "R" and a description of
        ' the activity.
        strTipo = "R"
        strActividad = "Reporte: Venta de Plus por terminal pos."
        Registra_seguridad()

        Cursor.Current = Cursors.Default
        txtPos.Focus()

    End Sub

#End Region

End Class
End Namespace
