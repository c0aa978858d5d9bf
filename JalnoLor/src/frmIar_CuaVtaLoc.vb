' Shows the insumo quantities per location from vwCuaInsLoc in a grid, filters them by insumo,
' warehouse and location, totals their amounts and passes them to the report form, and can rebuild
' them from the day's sales. The rebuild loads vwVta, empties OpeCua and expands each sale through
' its recipe lines in vwCdx. Lines whose key starts with 4 are expanded once more through their
' own lines, and quantity and amount accumulate per aPos and insumo. Other routines read a
' fixed-width sales file into OpeVta and cost recipes into the loaded rows. The routines share
' form-level fields for SQL text, commands, readers, rows and running values, so a helper's inputs
' are set in fields before it is called, and statements run through strDatos and parDatos; with
' mMet 1 the form prints the report on load and closes.
Option Strict Off
Option Explicit On 

Imports System.Data.SqlClient


Namespace JalnoLor
''' <summary>
''' Each database helper keeps its SQL text, command, reader, adapter and data set in fields rather
''' than locals, so helpers that share a group of fields (for example the Plu group used by
''' Leer_Plu, Leer_Ins and Leer_PluVta) must not run nested inside one another.
''' </summary>
Public Class frmIar_CuaVtaLoc

    'Clase que determina si existe un logo para desplegar en pantalla
    Dim claExhibeLogo As New claseExhibeLogo()

    ''' <summary>
    ''' Each lookup and load has its own connection object. Most helpers assign modstrcnnBDOpe,
    ''' open, and then close and dispose in Finally. Leer_Rec, Calcular_CostoUnitarioReceta,
    ''' Leer_TabRef, Leer_PluVta and Actualiza_datos2 instead run on a connection their caller has
    ''' already opened.
    ''' </summary>
    Private cnnBDOpe As New System.Data.SqlClient.SqlConnection()
    Private cnnBDOpePos As New System.Data.SqlClient.SqlConnection()
    Private cnnBDOpeInsC As New System.Data.SqlClient.SqlConnection()
    Private cnnBDOpeVta As New System.Data.SqlClient.SqlConnection()
    Private cnnBDOpeLoc As New System.Data.SqlClient.SqlConnection()
    Private cnnBDOpePlu As New System.Data.SqlClient.SqlConnection()
    Private cnnBDOpeRec As New System.Data.SqlClient.SqlConnection()
    Private cnnBDOpeBas As New System.Data.SqlClient.SqlConnection()
    Private cnnBDOpePlus As New System.Data.SqlClient.SqlConnection()
    Private cnnBDOpeAlm As New System.Data.SqlClient.SqlConnection()
    Private cnnBDOpeIar As New System.Data.SqlClient.SqlConnection()
    Private cnnBDOpeCdx As New System.Data.SqlClient.SqlConnection()
    Private cnnBDOpeCdc As New System.Data.SqlClient.SqlConnection()
    Private cnnBDOpeCdxPru As New System.Data.SqlClient.SqlConnection()

    Private cnnBDOpeInsRec As New System.Data.SqlClient.SqlConnection()
    Private cnnBDOpeInsBas As New System.Data.SqlClient.SqlConnection()
    Private davInsRec As New System.Data.DataView
    Private dapInsRec As New SqlDataAdapter
    Private dasInsRec As New DataSet()
    Private datInsRec As New DataTable
    Private strInsRec As String
    Private cmdInsRec As New SqlCommand
    Private darInsRec As SqlDataReader
    Private davInsBas As New System.Data.DataView
    Private dapInsBas As New SqlDataAdapter
    Private dasInsBas As New DataSet()
    Private datInsBas As New DataTable
    Private strInsBas As String
    Private cmdInsBas As New SqlCommand
    Private darInsBas As SqlDataReader
    Private davInsC As New System.Data.DataView
    Private davInsCA As New System.Data.DataView
    ''' <summary>
    ''' The InsC group reads and writes OpeCua rows keyed by strCveInsC, through Leer_InsumoCuant,
    ''' Modifica_InsumoCuant and Alta_InsumoCuant.
    ''' </summary>
    Private dapInsC As New SqlDataAdapter
    Private dasInsC As New DataSet()
    Private datInsC As New DataTable
    Private strInsC As String
    Private cmdInsC As New SqlCommand
    Private darInsC As SqlDataReader

    'POS
    Private dapPos As New SqlDataAdapter
    Private cmdPos As New SqlCommand
    Private darPos As SqlDataReader
    Dim dasPos As New DataSet
    Private strPos As String
    Private davPos As New DataView
    Private datPos As New DataTable

    'TIR - Ventas
    Private dapVta As New SqlDataAdapter
    Private cmdVta As New SqlCommand
    Private darVta As SqlDataReader
    Dim dasVta As New DataSet
    Private strVta As String
    Private davVta As New DataView
    Private datVta As New DataTable

    'Ope - Loc
    Dim dapLoc As New SqlDataAdapter
    Dim cmdLoc As New SqlCommand
    Dim darLoc As SqlDataReader
    Dim dasLoc As New DataSet
    Dim strLoc As String
    Dim davLoc As New DataView
    Dim datLoc As New DataTable

    'Cuantificacion
    Private dapCua As New SqlDataAdapter

    'Cuantificacion de Compra
    Private strCua As String
    ''' <summary>
    ''' Holds the OpeVta update or insert that Grabar_PluVta builds before handing the text to
    ''' strDatos.
    ''' </summary>
    Private dapCdc As New SqlDataAdapter
    Private cmdCdc As New SqlCommand
    Private darCdc As SqlDataReader
    Dim dasCdc As New DataSet
    Private strCdc As String
    Private davCdc As New DataView
    Private datCdc As New DataTable

    ''' <summary>
    ''' Rec group used by Leer_Rec to read the OpeRec row of a recipe during costing.
    ''' </summary>
    Private dapRec As New SqlDataAdapter
    Private dasRec As New DataSet
    Private cmdRec As New SqlCommand
    Private strRec As String
    Private davRec As New DataView
    Private datRec As New DataTable
    Private darRec As SqlDataReader

    ''' <summary>
    ''' Bas group shared by Leer_decFr and Leer_Bas, which both read column 9 of an OpeBas row.
    ''' </summary>
    Private dapBas As New SqlDataAdapter
    Private dasBas As New DataSet
    Private cmdBas As New SqlCommand
    Private darBas As SqlDataReader
    Private strBas As String
    Private davBas As New DataView
    Private datBas As New DataTable

    'Plus
    Private dapPlu As New SqlDataAdapter
    Private cmdPlu As New SqlCommand
    Private darPlu As SqlDataReader
    Dim dasPlu As New DataSet
    Private strPlu As String
    Private davPlu As New DataView
    Private datPlu As New DataTable

    'Plus
    Private dapPlus As New SqlDataAdapter
    Private cmdPlus As New SqlCommand
    Private darPlus As SqlDataReader
    Dim dasPlus As New DataSet
    Private strPlus As String
    Private davPlus As New DataView
    Private datPlus As New DataTable

    'Almacen
    Private dapAlm As New SqlDataAdapter
    Private cmdAlm As New SqlCommand
    Private darAlm As SqlDataReader
    Dim dasAlm As New DataSet
    Private strAlm As String
    Private davAlm As New DataView
    Private datAlm As New DataTable

    'Ope - Iar
    Private dapIar As New SqlDataAdapter
    Private cmdIar As New SqlCommand
    Private darIar As SqlDataReader
    Dim dasIar As New DataSet
    Private strIar As String
    Private davIar As New DataView
    Private datIar As New DataTable

    'Cuantificacion
    Private dapCdx As New SqlDataAdapter
    ''' <summary>
    ''' davCdx is the view bound to grdCdx. Exhibe_Cdx replaces it on each load, so its RowFilter
    ''' has to be applied again afterwards, which Procesa_grid does.
    ''' </summary>
    Private cmdCdx As New SqlCommand
    Private darCdx As SqlDataReader
    Dim dasCdx As New DataSet
    Private strCdx As String
    Private davCdx As New DataView
    Private datCdx As New DataTable

    ''' <summary>
    ''' CdxPru group holds the recipe lines that Calcular_CostoUnitarioReceta walks while costing.
    ''' </summary>
    Private dapCdxPru As New SqlDataAdapter
    Private cmdCdxPru As New SqlCommand
    Private darCdxPru As SqlDataReader
    Dim dasCdxPru As New DataSet
    Private strCdxPru As String
    Private davCdxPru As New DataView
    Private datCdxPru As New DataTable

    Private dapOpe As New SqlDataAdapter
    Private dasOpe As New DataSet
    Private darOpe As SqlDataReader
    Private cmdOpe As New SqlCommand
    Private davOpe As New DataView
    Private strOpe As String

    ''' <summary>
    ''' strDatos and parDatos are the statement and parameter array handed to Actualiza_datos and
    ''' Actualiza_datos2. Both reset parDatos to Nothing after running, so each caller builds a
    ''' fresh array before each call.
    ''' </summary>
    Private strDatos As String
    Private cmdDatos As New SqlCommand
    Private parDatos As SqlParameter()

    ''' <summary>
    ''' Gives the cost of a basic (keys starting with 4): ClaveBasico is set, Calcular_CostoBasico
    ''' runs, and CostoBasico is read back.
    ''' </summary>
    Dim claCtoBas As New claseCostoBasico

    ''' <summary>
    ''' Row fields shared across loops: dr1 for sales or loaded rows, dr2 for recipe lines, dr3 for
    ''' unit conversion, dr4 for lines of a basic.
    ''' </summary>
    Private dr1 As DataRow
    Private dr2 As DataRow
    Private dr3 As DataRow
    Private dr4 As DataRow
    Private dr5 As DataRow

    Private bolExisteSel As Boolean
    Dim intMensaje As Integer
    Dim Respuesta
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
    Private strPosX As String
    Private strPluX As String
    Private strAlmX As String
    Private strCveX As String
    Private strLocal As String
    Private strFilT As String
    Private strFilC As String
    Private strFilS As String
    ''' <summary>
    ''' Validation texts filled by Msg_Error; indexes 0 to 7 are set, and ValidaDesc uses index 0.
    ''' </summary>
    Private MsgErr(10) As String
    Private intI As Integer
    Private intJ As Integer
    Private intCve As Integer
    ''' <summary>
    ''' Folder of the sales files, built from the first two characters of the current directory, so
    ''' a current directory on drive C gives C:\TrfIar; it is fixed when the form is created.
    ''' </summary>
    Private strPathOrder As String = Mid(CurDir(), 1, 2) & "\TrfIar"
    ''' <summary>
    ''' Fixed-width sales file that Calcular_registrosOrder1, Obtener_fecha and Calcular_Ventas read
    ''' line by line from strPathOrder.
    ''' </summary>
    Private strOrder1 As String = "Order1.que"
    Private bolExistePosb As Boolean
    Private strPluToCsv As String = "PLUtoCSV.csv"
    Private proLoc As New Process()
    Private strLinea As String
    Private strNumPlu As String
    Private strNomPlu As String
    Private strNcoPlu As String
    Private decPr1Plu As Decimal
    Private decPr2Plu As Decimal
    Private decPr3Plu As Decimal
    Private intK As Integer
    Dim intLinea As Integer
    Dim intReg As Integer
    Dim intMax As Integer
    Dim strPF As String
    Dim strPathWget As String
    Dim str1 As String
    Dim str2 As String
    Private strPathCalc As String
    Private strDirSie As String = "\Programas Ejemplo"
    Private strClaveRec As String
    Private strClaveBas As String
    Private strFiltro As String
    Private strFilPos As String
    Private strFilPlu As String
    Private strFilAlm As String
    Private strFilLoc As String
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
    Private decFr As Decimal
    Private intRec As Integer
    Private intR As Integer
    Private bolExisteRec As Boolean
    Private strClavePos As String
    Private strTPos As String
    Private strCve As String
    Private strNumAlm As String
    Private strFecVta As String
    Private datFecVta As Date
    Private strPrm As String
    ''' <summary>
    ''' Key of the OpePrm row from which Leer_FechaVta2 takes the sales date.
    ''' </summary>
    Private strClavePrm As String = "0001"
    Private intLoc As Integer
    Private intHor As Integer
    Private intKB As Integer
    Private decSubPlu As Decimal
    Private decTotPlu As Decimal
    Private decSubVta As Decimal
    Private decTotVta As Decimal
    Private decSubImp As Decimal
    Private decTotImp As Decimal
    Private decDif As Decimal
    Private decPor As Decimal
    Private decCan As Decimal
    Private decVta As Decimal
    Private decTotCto As Decimal
    Private decTotDif As Decimal
    Private decTotPor As Decimal
    Private decCanRec As Decimal
    Private decCanBas As Decimal
    Private decPorDsp As Decimal
    Private decCanIns As Decimal
    Private decUnitIns As Decimal
    Private decFar As Decimal
    Private decCanA As Decimal
    Private decFco As Decimal
    Private strClaveIns As String
    Private strCveInsC As String
    Private strCvePos As String
    Private strClaveLoc As String
    Private strClaveAlm As String
    Private strTip As String
    Private bolExisteIns As Boolean
    Private strFue As String
    Private strDes As String
    Private strPathPos As String = "\Pos"
    Private claRegSeg As New claseRegistraSeguridad

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Loads and totals the quantities, then reads the sales date for the caption. With mMet 0 it
    ''' waits for input; with mMet 1 it prints the report and closes. In mMet 0 a warning appears
    ''' when character 137 of modVecCom is not 1 and strPathOrder holds no POS-B entry, and
    ''' bolExistePosb records the outcome.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        modClavePos = ""
        strPos = ""
        Msg_Error()
        Select Case mMet
            Case 0
                ' Dir returns an empty string when nothing matches, which is how the missing POS-B
                ' entry is detected.
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If Dir(strPathOrder & "\POS-B") = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." & Chr(13) & _
                                        Chr(13) & _
                                        "Instale la Venta.", _
                                        "Venta, no instalada", _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Exclamation)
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

        ' With modStaRep 1 the button that rebuilds the quantities is hidden, so only viewing and
        ' printing remain.
        If modStaRep = 1 Then
            CalcularToolStripButton.Visible = False
        End If

        ' Totals come after Exhibe_Cdx because Exhibe_totales sums the rows of the freshly bound
        ' davCdx.
        strCdx = "SELECT * FROM vwCuaInsLoc ORDER BY aLoc, aIns"
        Exhibe_Cdx()
        Exhibe_totales()

        ' Clearing the boxes raises their TextChanged handlers, which apply an empty filter to the
        ' view just loaded.
        Inicializar_camposTxt()

        ' The caption and date label below need datFecVta, so the date is read before they are
        ' set.
        Leer_FechaVta2()

        grdCdx.CaptionText = "INSUMOS CUANTIFICADOS  en  unidad  de  análisis,    DEL  DIA  " & datFecVta.ToShortDateString
        lblFecVta.Text = datFecVta.ToShortDateString

        txtPlu.Focus()

        ' In mMet 1 the boxes were just cleared, so the report printed here covers every loaded
        ' row.
        Select Case mMet
            Case 0
            Case 1
                Imprimir_reporte()
                Me.Close()
        End Select

        'Forma
        ''Variable para redimensionar el form y el grid
        Dim redimFormGrid As New claseResizeForm
        ''Redimensionamiento del form
        redimFormGrid.ResizeForm(Me, mWidht, mHeight)
        ''Grid que se va a redimensionar
        mGrd = grdCdx
        ''Redimensionamiento del grid
        redimFormGrid.ResizeGrid()
        ''Centrar el formulario
        Me.CenterToScreen()

        'Logo
        'Variable que carga la clase del logo
        Dim LogoSistemas As claseLogoSierra
        'Se instancia la clase
        LogoSistemas = New claseLogoSierra
        'Se llama al método de la clase que exhibe el logo
        LogoSistemas.clase_ExhibeLogo()
        'Se carga el logo al objeto imagen
        Try
            ' Logo and icon failures are ignored so the form still opens without them.
            PicLogo.Image = LogoSistemas.clase_picLogo1c
        Catch ex As Exception

        End Try

        'Icono
        Try
            Me.Icon = LogoSistemas.clase_icon
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub

    ''' <summary>
    ''' Only a complete location code (length equal to MaxLength) is checked against OpeLoc. A
    ''' shorter one still refilters, and because the location filter uses equality, a partial code
    ''' matches no rows and the totals drop to zero.
    ''' </summary>
    Private Sub txtLoc_TextChanged(sender As Object, e As EventArgs) Handles txtLoc.TextChanged
        If Len(txtLoc.Text) = txtLoc.MaxLength Then
            Leer_Loc()
            If bolExisteLoc Then
                Procesa_grid()
                ErrorProv.SetError(txtLoc, "")
                txtPlu.Focus()
            Else
                ErrorProv.SetError(txtLoc, "No existe la localización")
                txtLoc.Focus()
            End If
        Else
            Procesa_grid()
            txtPlu.Focus()
        End If
    End Sub

    Private Sub txtLoc_KeyDown(sender As Object, e As KeyEventArgs) Handles txtLoc.KeyDown
        ' Enter or Down only moves on; the location is validated in TextChanged, not here.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            txtPlu.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Blocks Enter, Tab and Escape and every character that is neither a digit nor a control key,
    ''' so Backspace still works.
    ''' </summary>
    Private Sub txtLoc_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLoc.KeyPress
        ''No acepta el Enter, el Tab, el Esc ni las comillas
        If e.KeyChar = ChrW(Keys.Enter) Or _
                e.KeyChar = ChrW(Keys.Tab) Or _
                e.KeyChar = ChrW(Keys.Escape) Then

            e.Handled = True
            ''Revisar condición para Número
        ElseIf Char.IsNumber(e.KeyChar) Or _
            Char.IsControl(e.KeyChar) Then

        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtLoc_KeyUp(sender As Object, e As KeyEventArgs) Handles txtLoc.KeyUp
    End Sub

    ''' <summary>
    ''' Each keystroke refilters by prefix; the code is checked against OpeIns only on Enter or
    ''' Down.
    ''' </summary>
    Private Sub txtPlu_TextChanged(sender As Object, e As EventArgs) Handles txtPlu.TextChanged
        Procesa_grid()
    End Sub

    Private Sub txtPlu_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPlu.KeyDown
        ' Validation uses Leer_Ins, so the description in lblPlu comes from OpeIns. Focus moves to
        ' the warehouse box only when the code fills MaxLength.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then

            Leer_Ins()
            If bolExisteIns Then
                Procesa_grid()
                ErrorProv.SetError(txtPlu, "")
                txtPlu.Focus()
            Else
                ErrorProv.SetError(txtPlu, "No existe el insumo")
                txtPlu.Focus()
            End If
            If Len(txtPlu.Text) = txtPlu.MaxLength Then
                txtAlm.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same digit-only rule as the location box.
    ''' </summary>
    Private Sub txtPlu_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPlu.KeyPress
        ''No acepta el Enter, el Tab, el Esc ni las comillas
        If e.KeyChar = ChrW(Keys.Enter) Or _
                e.KeyChar = ChrW(Keys.Tab) Or _
                e.KeyChar = ChrW(Keys.Escape) Then

            e.Handled = True
            ''Revisar condición para Número
        ElseIf Char.IsNumber(e.KeyChar) Or _
            Char.IsControl(e.KeyChar) Then

        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtPlu_KeyUp(sender As Object, e As KeyEventArgs) Handles txtPlu.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtLoc.Focus()
        End If
    End Sub

    ''' <summary>
    ''' A warehouse code is checked against OpeAlm only once complete. Clearing the box removes the
    ''' warehouse filter, while a partial code leaves the current filter in place.
    ''' </summary>
    Private Sub txtAlm_TextChanged(sender As Object, e As EventArgs) Handles txtAlm.TextChanged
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
        ElseIf txtAlm.Text = "" Then
            Procesa_grid()
        End If
    End Sub

    Private Sub txtAlm_KeyDown(sender As Object, e As KeyEventArgs) Handles txtAlm.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            If Len(txtAlm.Text) <> 0 Then
                ' Left-pads with zeros to three characters, so 7 becomes 007; assigning Text
                ' raises txtAlm_TextChanged for the padded value.
                txtAlm.Text = StrDup(3 - Len(txtAlm.Text), "0") & txtAlm.Text
            Else
                txtAlm.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same digit-only rule as the location box.
    ''' </summary>
    Private Sub txtAlm_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtAlm.KeyPress
        ''No acepta el Enter, el Tab, el Esc ni las comillas
        If e.KeyChar = ChrW(Keys.Enter) Or _
                e.KeyChar = ChrW(Keys.Tab) Or _
                e.KeyChar = ChrW(Keys.Escape) Then

            e.Handled = True
            ''Revisar condición para Número
        ElseIf Char.IsNumber(e.KeyChar) Or _
            Char.IsControl(e.KeyChar) Then

        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtAlm_KeyUp(sender As Object, e As KeyEventArgs) Handles txtAlm.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtPlu.Focus()
        End If
    End Sub

    ''' <summary>
    ''' modTip 1 is set before the lookup opens. The lookup returns its choice in modClaveIns, which
    ''' is empty when nothing was chosen, and assigning txtPlu.Text also refilters through
    ''' txtPlu_TextChanged.
    ''' </summary>
    Private Sub mnuPlu_Click(sender As Object, e As EventArgs) Handles mnuPlu.Click
        modTip = 1
        Dim consulta As New frmIar_ConsultaPlus()
        consulta.ShowDialog()
        If modClaveIns = "" Then
            txtPlu.Focus()
        Else
            txtPlu.Text = modClaveIns
            Leer_Ins()
            If bolExisteIns Then
                ErrorProv.SetError(txtPlu, "")
                txtAlm.Focus()
            Else
                ErrorProv.SetError(txtPlu, "No existe el insumo")
                txtPlu.Focus()
            End If
        End If
        If Len(txtPlu.Text) = txtPlu.MaxLength Then
            txtAlm.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The chosen code arrives in modClaveAlm; assigning it to txtAlm.Text runs the validation in
    ''' txtAlm_TextChanged.
    ''' </summary>
    Private Sub mnuAlm_Click(sender As Object, e As EventArgs) Handles mnuAlm.Click
        Dim consulta As New frmIar_ConsultaAlmacen()
        consulta.ShowDialog()
        If modClaveAlm = "" Then
            txtAlm.Focus()
        Else
            txtAlm.Text = modClaveAlm
            txtLoc.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The chosen code arrives in modClaveLoc; assigning it to txtLoc.Text runs the validation and
    ''' refilter in txtLoc_TextChanged.
    ''' </summary>
    Private Sub mnuConLoc_Click(sender As Object, e As EventArgs) Handles mnuConLoc.Click
        Dim consulta As New frmIar_ConsultarLocs()
        consulta.ShowDialog()
        If modClaveLoc = "" Then
            txtLoc.Focus()
        Else
            txtLoc.Text = modClaveLoc
            txtPlu.Focus()
        End If
    End Sub

    Private Sub radT_CheckedChanged(sender As Object, e As EventArgs)
        Procesa_grid()
    End Sub

    Private Sub radC_CheckedChanged(sender As Object, e As EventArgs)
        Procesa_grid()
    End Sub

    Private Sub radS_CheckedChanged(sender As Object, e As EventArgs)
        Procesa_grid()
    End Sub

    ''' <summary>
    ''' Applies the typed filters and rebinds the grid; it runs after every filter change and after
    ''' each reload.
    ''' </summary>
    Private Sub Procesa_grid()
        Ejecuta_Proceso()
        grdCdx.DataSource = davCdx
        ' Totals are recomputed when the grid has a current row, or when nothing matches so the
        ' labels drop to zero.
        If grdCdx.CurrentRowIndex <> -1 Or davCdx.Count = 0 Then
            Exhibe_totales()
        End If
    End Sub

    ''' <summary>
    ''' Builds the RowFilter from the non-empty boxes joined with AND: insumo and warehouse match by
    ''' prefix, location exactly. With insumo 12, no warehouse and location 3 the filter is (aIns
    ''' LIKE '12*') AND (aLoc = '3'), and with every box empty the filter is empty and all rows
    ''' show.
    ''' </summary>
    Private Sub Ejecuta_Proceso()

        strFilPlu = "(aIns LIKE " & PreparaStr(txtPlu.Text & "*") & ")"
        strFilAlm = "(aAlm LIKE " & PreparaStr(txtAlm.Text & "*") & ")"
        strFilLoc = "(aLoc = " & PreparaStr(txtLoc.Text) & ")"
        strFilC = "(aSta = " & PreparaStr(1) & ")"
        strFilS = "(aSta <> " & PreparaStr(1) & ")"
        strFiltro = ""

        If txtPlu.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilPlu
            Else
                strFiltro = strFiltro & " AND " & strFilPlu
            End If
        End If
        If txtAlm.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilAlm
            Else
                strFiltro = strFiltro & " AND " & strFilAlm
            End If
        End If
        If txtLoc.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilLoc
            Else
                strFiltro = strFiltro & " AND " & strFilLoc
            End If
        End If

        davCdx.RowFilter = strFiltro

    End Sub

    ''' <summary>
    ''' Sums aImp over the filtered rows by moving the grid's current row through each one, so the
    ''' grid ends on the last visible row. For amounts 10.5, 20 and 4.25 the total is 34.75.
    ''' </summary>
    Private Sub Calcular_decTotImp()

        intReg = davCdx.Count.ToString
        decSubImp = 0
        decTotImp = 0
        decTotCto = 0

        If davCdx.Count > 0 Then
            For intI = 1 To intReg
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = davCdx(grdCdx.CurrentRowIndex)("aImp")
                decTotImp = decTotImp + decSubImp
            Next intI
        End If

        decTotDif = decTotImp - decTotCto

        ' The percentage is set to 0 when the total amount is 0, so the division below never runs
        ' with a zero divisor.
        If decTotImp = 0 Then
            decTotPor = 0
        Else
            decTotPor = (decTotCto / decTotImp) * 100
        End If

    End Sub

    ''' <summary>
    ''' Assigning empty text raises the TextChanged handlers, so the filter is cleared as well.
    ''' </summary>
    Private Sub Inicializar_camposTxt()
        txtPlu.Text = ""
        lblPlu.Text = ""
        txtAlm.Text = ""
        lblAlm.Text = ""
        txtLoc.Text = ""
        lblLoc.Text = ""
        ErrorProv.SetError(txtPlu, "")
        ErrorProv.SetError(txtAlm, "")
    End Sub

    ''' <summary>
    ''' Highlights the whole current row after a click.
    ''' </summary>
    Private Sub grdCdx_Click(sender As Object, e As EventArgs) Handles grdCdx.Click
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If
    End Sub

    ''' <summary>
    ''' A double click hands the row's aPos and aPlu back through modClavePos and modClavePlu and
    ''' closes the form. The load sets modClavePos to empty, so a caller finds it empty when no row
    ''' was picked.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(sender As Object, e As EventArgs) Handles grdCdx.DoubleClick
        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Close()
        End If
    End Sub

    Private Sub Asigna_campos()
        modClavePos = davCdx(grdCdx.CurrentRowIndex)("aPos").ToString.Trim
        modClavePlu = davCdx(grdCdx.CurrentRowIndex)("aPlu").ToString.Trim
    End Sub

    ''' <summary>
    ''' Looks up the typed location in OpeLoc with a parameter. On a match, lblLoc gets the second
    ''' column trimmed and bolExisteLoc becomes True; a column that cannot be read as text leaves
    ''' the label unchanged but still counts as found. Database errors are shown and leave
    ''' bolExisteLoc False.
    ''' </summary>
    Private Sub Leer_Loc()
        Try
            bolExisteLoc = False
            ' The connection string is assigned on every call because the same connection object
            ' is closed and disposed at the end of each call.
            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()
            strLoc = "SELECT * FROM OpeLoc WHERE OpeLoc_Cve = @Cve"
            cmdLoc = New SqlCommand(strLoc, cnnBDOpeLoc)
            cmdLoc.Parameters.AddWithValue("@Cve", ValorParam(txtLoc.Text))
            dapLoc.SelectCommand = New SqlCommand(strLoc, cnnBDOpeLoc)
            darLoc = cmdLoc.ExecuteReader()
            If darLoc.HasRows Then
                If darLoc.Read Then
                    Try
                        lblLoc.Text = darLoc.GetString(1).Trim
                    Catch ex As Exception

                    End Try
                    bolExisteLoc = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdLoc.Dispose()
            dapLoc.Dispose()
            If darLoc IsNot Nothing Then darLoc.Close()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as Leer_Loc against OpePlu, setting lblPlu and bolExistePlu.
    ''' </summary>
    Private Sub Leer_Plu()
        Try
            bolExistePlu = False
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            strPlu = "SELECT * FROM OpePlu WHERE OpePlu_Plu = @Plu"
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Plu", ValorParam(txtPlu.Text))
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader()
            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        lblPlu.Text = darPlu.GetString(1).Trim
                    Catch ex As Exception

                    End Try
                    bolExistePlu = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            If darPlu IsNot Nothing Then darPlu.Close()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Validates the insumo box against OpeIns, reusing the Plu connection, command and reader
    ''' fields. It sets bolExisteIns, the same flag that Leer_InsumoCuant sets during
    ''' quantification.
    ''' </summary>
    Private Sub Leer_Ins()
        Try
            bolExisteIns = False
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            strPlu = "SELECT * FROM OpeIns WHERE OpeIns_Cve = @Cve"
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Cve", ValorParam(txtPlu.Text))
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader()
            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        lblPlu.Text = darPlu.GetString(1).Trim
                    Catch ex As Exception

                    End Try
                    bolExisteIns = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            If darPlu IsNot Nothing Then darPlu.Close()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Validates the warehouse box against OpeAlm, filling lblAlm from the second column.
    ''' </summary>
    Private Sub Leer_Alm()
        Try
            bolExisteAlm = False
            cnnBDOpeAlm.ConnectionString = modstrcnnBDOpe
            cnnBDOpeAlm.Open()
            strAlm = "SELECT * FROM OpeAlm WHERE OpeAlm_Clave = @Clave"
            cmdAlm = New SqlCommand(strAlm, cnnBDOpeAlm)
            cmdAlm.Parameters.AddWithValue("@Clave", ValorParam(txtAlm.Text))
            dapAlm.SelectCommand = New SqlCommand(strAlm, cnnBDOpeAlm)
            darAlm = cmdAlm.ExecuteReader()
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
            If darAlm IsNot Nothing Then darAlm.Close()
            cnnBDOpeAlm.Close()
            cnnBDOpeAlm.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Runs the query in strCdx, replaces davCdx with the new table's default view and binds it, so
    ''' any earlier RowFilter and unit conversion are gone after the call. Printing is enabled only
    ''' when rows came back.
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
                davCdx = New System.Data.DataView()
                davCdx = dasCdx.Tables("tabCdx").DefaultView
                grdCdx.DataSource = davCdx
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdx.Dispose()
            ' Disposing the adapter and data set here does not remove the filled table, which
            ' stays reachable through davCdx and dasCdx for the later filters and adjustments.
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try

        If davCdx.Count > 0 Then
            ImprimirToolStripButton1.Enabled = True
            Exhibe_Unidad()
        Else
            ImprimirToolStripButton1.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Labels the unit from the check box, matching what Ajustar_UnidadCompra has done to the rows.
    ''' </summary>
    Private Sub Exhibe_Unidad()
        If chkCom.Checked Then
            lblUnidad.Text = "Unidad de Compra"
        Else
            lblUnidad.Text = "Unidad de Análisis"
        End If
    End Sub

    ''' <summary>
    ''' Shows the row count and the aImp total with four decimals, so 1234.5 appears as 1,234.5000.
    ''' </summary>
    Private Sub Exhibe_totales()
        Calcular_decTotImp()
        lblTot.Text = davCdx.Count.ToString
        lblImp.Text = Format(decTotImp, "#,##0.0000")

    End Sub

    ''' <summary>
    ''' Loads the query held in strPlus into dasPlus and davPlus.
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
                davPlus = New System.Data.DataView()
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
    ''' Loads vwPos into dasPos and davPos.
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
                davPos = New System.Data.DataView()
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
    ''' Runs strDatos with parDatos on its own connection and sets bolError when it fails;
    ''' Cuantifica_Vta checks that flag after emptying OpeCua. parDatos is cleared in Finally, since
    ''' a SqlParameter already held by one command's collection cannot be added to another.
    ''' </summary>
    Private Sub Actualiza_datos()
        Try
            bolError = False
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            If parDatos IsNot Nothing Then
                cmdDatos.Parameters.AddRange(parDatos)
            End If
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            bolError = True
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            parDatos = Nothing
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Fills MsgErr with the validation texts; Load calls it first so ValidaDesc can use them.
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
    ''' Fails with the required-field message when the description is empty or starts with a space.
    ''' </summary>
    Private Function ValidaDesc() As Boolean
        If txtDesc.Text = "" Or Len(txtDesc.Text) = 0 Or Mid(txtDesc.Text, 1, 1) = " " Then
            Beep()
            ErrorProv.SetError(txtDesc, MsgErr(0))
            Return (False)
        Else
            ErrorProv.SetError(txtDesc, "")
            Return (True)
        End If
    End Function

    ''' <summary>
    ''' Turns a value into a quoted SQL literal for filters and queries. Blank text becomes NULL
    ''' without quotes, and otherwise single quotes are doubled and the value trimmed, so a'b
    ''' becomes 'a''b'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        'Descripción       :   Prepara los valores para ser consutidos en SQL Server
        'Recibe            :   Recibe un parámetro de tipo cadena
        'Entrega           :   retorna un valor de tipo cadena

        If (strValor.Trim = "") Then
            PreparaStr = "NULL"
            Exit Function
        End If
        strValor = Replace(strValor, "'", "''")
        PreparaStr = "'" & strValor.Trim & "'"

    End Function

    ''' <summary>
    ''' Blank text becomes DBNull.Value so the parameter is sent as SQL NULL; other text is trimmed,
    ''' so ' 12 ' is sent as 12.
    ''' </summary>
    Private Function ValorParam(ByVal strValor As String) As Object
        'Descripción       :   Prepara el valor de un parámetro de SQL Server
        'Recibe            :   Recibe un parámetro de tipo cadena
        'Entrega           :   retorna el valor sin espacios, o NULL si está vacío

        If (strValor.Trim = "") Then
            Return DBNull.Value
        End If
        Return strValor.Trim

    End Function

    ''' <summary>
    ''' intMensaje selects the message; for 1 the Yes or No answer is kept in Respuesta.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        'Muestra un mensaje
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", _
                          "Aviso!", _
                          MessageBoxButtons.YesNo, _
                          MessageBoxIcon.Exclamation)
            Case 2
                MessageBox.Show("El registro está relacionado", _
                          "Opción no permitida!", _
                          MessageBoxButtons.OK, _
                          MessageBoxIcon.Exclamation)
        End Select
    End Sub

    ''' <summary>
    ''' Empties OpeIar2; the statement runs through strDatos and Actualiza_datosOpe.
    ''' </summary>
    Private Sub Borrar_TabRefTot()
        Try
            'Se borra la tabla
            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike Actualiza_datos, it neither opens nor closes a connection. cnnBDOpe must already be
    ''' open, as Calcular_Ventas keeps it around its loop, and failures are only shown, with no
    ''' bolError.
    ''' </summary>
    Private Sub Actualiza_datos2()
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            If parDatos IsNot Nothing Then
                cmdDatos.Parameters.AddRange(parDatos)
            End If
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            parDatos = Nothing
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Strips single quotes and trims; blank input yields the text NULL.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String
        'Descripción       :   Elimina las comillas procedentes del CSV
        'Recibe            :   Recibe un parámetro de tipo cadena
        'Entrega           :   retorna un valor de tipo cadena

        If strValor.Trim = "" Then
            EliminaComillas = "NULL"
            Exit Function
        End If
        EliminaComillas = Replace(strValor, "'", "").Trim

    End Function

    ''' <summary>
    ''' Runs strDatos without parameters on its own opening of cnnBDOpe. Borrar_Ventas calls it
    ''' before Calcular_Ventas opens cnnBDOpe, and opening a connection that is already open fails.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & _
                Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Costs every loaded row: the recipe key is 5 plus aPlu, the unit cost comes from
    ''' Calcular_CostoUnitarioReceta, and aCto, aDif and aPor are written into the row. With aCan 4,
    ''' unit cost 12.5 and aImp 200, aCto is 50, aDif 150 and aPor 25.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()

        ' Both connections stay open for the whole loop because Leer_Rec and
        ' Calcular_CostoUnitarioReceta use them without opening.
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()

        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()

        For intI = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                strClaveRec = "5" & dr1("aPlu")
                decCan = dr1("aCan")
                decVta = dr1("aImp")
                Leer_Rec()

                ' The cost buckets are zeroed for each row because Calcular_CostoUnitarioReceta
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

                ' aPor is 0 when the sale amount is 0, which avoids dividing by zero.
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
    ''' Reads columns 10 to 13 of the recipe's OpeRec row, and each unreadable column becomes 0.
    ''' When no row exists, the values from the previous call stay in the fields. decPmi is the
    ''' percentage of decCtoMao that becomes decmanInt.
    ''' </summary>
    Private Sub Leer_Rec()
        Try
            bolExisteRec = False
            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = @Cve"
            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            cmdRec.Parameters.AddWithValue("@Cve", ValorParam(strClaveRec))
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
            darRec.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Walks the recipe's lines from vwCdx and adds each line's cost to a bucket chosen by the
    ''' first digit of aIns: 0, 1 and 4 go to decCtoMap, 2 to decCtoMao, 3 to decCtoEqu, and any
    ''' other digit is left out. A line with aVol 2, aPde 10 and aPan 5 costs 2 × 1.1 × 5 = 11.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()
        Try
            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = @Cve"
            dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            dapCdxPru.SelectCommand.Parameters.AddWithValue("@Cve", ValorParam(strClaveRec))
            dasCdxPru = New DataSet()
            dapCdxPru.Fill(dasCdxPru, "tabCdxPru")
            datCdxPru = dasCdxPru.Tables("tabCdxPru")

            If Not dasCdxPru Is Nothing Then
                davCdxPru = New System.Data.DataView()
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
                        ' A key starting with 4 is a basic. Its cost comes from claseCostoBasico
                        ' divided by decFr from OpeBas, which stays 1 when that row or column is
                        ' missing.
                        If Mid(dr2("aIns"), 1, 1) = "4" Then
                            strClaveBas = dr2("aIns")
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            decFr = 1
                            Leer_decFr()
                            decCto = dr2("aVol") * (1 + decPde / 100) * (decCtoBas / decFr)
                            ' Within this branch the first digit is always 4, so the cost lands in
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
                            Try
                                ' When the multiplication fails, for example on a null aPan, the
                                ' line adds nothing and no message is shown.
                                decCto = dr2("aVol") * (1 + decPde / 100) * dr2("aPan")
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
                        MessageBox.Show(ex.Message.ToString)
                    End Try
                Next
                ' decmanInt is decPmi percent of decCtoMao, decUsoHer is modDecUsoHer percent of
                ' decCtoMao, and decCtoInd is modDecInd percent of decCtoMap. With Map 100, Mao
                ' 40, Equ 10, decPmi 5, modDecUsoHer 2 and modDecInd 10, the unit cost is 150 + 2
                ' + 0.8 + 10 = 162.8.
                decCtoDir = decCtoMap + decCtoMao + decCtoEqu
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
    ''' Reads the divisor of a basic from column 9 of its OpeBas row on its own opening of cnnBDOpe.
    ''' The caller presets decFr to 1, and that value stays when there is no row.
    ''' </summary>
    Private Sub Leer_decFr()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = @Cve"
            cmdBas = New SqlCommand(strBas, cnnBDOpe)
            cmdBas.Parameters.AddWithValue("@Cve", ValorParam(strClaveBas))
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
    ''' Looks up the warehouse for strClave in column 3 of OpeIar on the connection Calcular_Ventas
    ''' holds open; with no row or an unreadable column, strNumAlm is 001.
    ''' </summary>
    Private Sub Leer_TabRef()
        Try
            strNumAlm = "001"
            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = @Cve"
            cmdIar = New SqlCommand(strIar, cnnBDOpeIar)
            cmdIar.Parameters.AddWithValue("@Cve", ValorParam(strClave))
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
    ''' Rebuilds OpeVta from the fixed-width sales file: the table is emptied, the file is counted
    ''' and its date read, then each qualifying line is added into OpeVta through Crear_PluVta.
    ''' Three connections stay open for the whole pass because the helpers inside the loop use them
    ''' without opening.
    ''' </summary>
    Private Sub Calcular_Ventas()

        Borrar_Ventas()

        Calcular_registrosOrder1()

        ' ChDir makes the sales folder the current directory for the rest of the run.
        ChDir(strPathOrder)

        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()

            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()

            ' File number 3 is used here while the counting pass uses 1, and Finally closes it
            ' even when the loop fails.
            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input)

            intI = 0
            decTotVta = 0
            decTotPlu = 0

            Do While Not EOF(3)

                strLinea = LineInput(3)
                intI = intI + 1

                ' Only lines with 1 in position 9 count, and of those only lines whose position 30
                ' is not V and position 31 is not 9; positions 31 to 35 form the product number.
                If Mid(strLinea, 9, 1) = "1" Then
                    If Mid(strLinea, 30, 1) <> "V" AndAlso Mid(strLinea, 31, 1) <> "9" Then

                        strNumPlu = Mid(strLinea, 31, 5)

                        Try

                            Try
                                ' Mid returns an empty string past the end of a short line rather
                                ' than failing. An empty or non-digit value falls outside 1 to 9
                                ' in the text comparison below and becomes 1.
                                strLocal = (Mid(strLinea, 111, 1))
                            Catch ex As Exception
                                strLocal = "1"
                            End Try
                            If strLocal < "1" Or strLocal > "9" Then
                                strLocal = "1"
                            End If
                            Try
                                strTPos = (Mid(strLinea, 17, 2))
                            Catch ex As Exception
                                strTPos = "1"
                            End Try
                            ' The type is compared as text, so only 01 to 09 are kept. Anything
                            ' else, including the single 1 set by the Catch, becomes 05.
                            If strTPos < "01" Or strTPos > "09" Then
                                strTPos = "05"
                            End If

                            ' When position 66 holds a decimal point, the quantity is read from
                            ' positions 61 to 68; otherwise it comes from the single digit at
                            ' position 29. Val stops at the first character it cannot read and
                            ' gives 0 for text with no leading number.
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

                            ' The sale amount of a qualifying line comes from positions 70 to 77.
                            decSubVta = Val(Mid(strLinea, 70, 8))

                            ' A line with m in position 80 is recorded only when position 45 also
                            ' holds m; a line without m in position 80 is always recorded.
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
    ''' Adds one file line to its OpeVta row, keyed by type plus product number. The totals are
    ''' zeroed, replaced by the stored ones when the row exists, then this line's quantity and
    ''' amount are added and written back. A stored 3 and 45.00 plus a line of 2 and 30.00 give 5
    ''' and 75.00.
    ''' </summary>
    Private Sub Crear_PluVta()

        ' The same key goes to strCve for the OpeVta row and to strClave for the OpeIar lookup.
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
    ''' Empties OpeVta before Calcular_Ventas adds the file's lines.
    ''' </summary>
    Private Sub Borrar_Ventas()
        Try
            'Se borra la tabla
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Counts the lines of the sales file into intReg and intMax and takes the sales date from
    ''' positions 41 to 46 of the first line. DateSerial reads that text as two-digit month, day and
    ''' year. A missing file leaves the count at 0, and a date DateSerial rejects falls back to
    ''' today.
    ''' </summary>
    Private Sub Calcular_registrosOrder1()
        'Descripción:   Para obtener el número de registros del Orders.que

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
            datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), Val(Mid(strFecVta, 1, 2)), Val(Mid(strFecVta, 3, 2)))
        Catch ex As Exception
            datFecVta = Today()
        End Try

    End Sub

    ''' <summary>
    ''' Reads only the date from the first line and leaves the loop at once, so intReg and intMax
    ''' stay 0.
    ''' </summary>
    Private Sub Obtener_fecha()
        'Descripción:   Para obtener el número de registros del Orders.que y la fecha de venta

        intReg = 0
        strFecVta = ""
        Try
            FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input)
            Do While Not EOF(1)
                strLinea = LineInput(1)
                If intReg = 0 Then
                    strFecVta = Mid(strLinea, 41, 6)
                    Exit Do
                End If
                intReg = intReg + 1
            Loop
        Catch ex As Exception
        Finally
            FileClose(1)
        End Try

        intMax = intReg

        Try
            datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), Val(Mid(strFecVta, 1, 2)), Val(Mid(strFecVta, 3, 2)))

        Catch ex As Exception
            datFecVta = Today()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the running quantity and amount of an OpeVta row from columns 5 and 6; bolExistePlu
    ''' tells Grabar_PluVta whether to update or insert.
    ''' </summary>
    Private Sub Leer_PluVta()
        Try
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = @Cve"
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Cve", ValorParam(strCve))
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

    ''' <summary>
    ''' Updates the existing OpeVta row, or inserts a new one with the values in table column order,
    ''' through Actualiza_datos2 on the connection Calcular_Ventas holds open. Decimals are passed
    ''' as their text through CStr.
    ''' </summary>
    Private Sub Grabar_PluVta()
        Try
            If bolExistePlu Then
                strCdc = "UPDATE OpeVta SET OpeVta_Can = @Can" & _
                    " ,OpeVta_Imp = @Imp" & _
                    " WHERE OpeVta_Cve = @Cve"
                dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                parDatos = New SqlParameter() { _
                    New SqlParameter("@Can", ValorParam(CStr(decTotPlu))), _
                    New SqlParameter("@Imp", ValorParam(CStr(decTotVta))), _
                    New SqlParameter("@Cve", ValorParam(strCve))}
                Actualiza_datos2()
            Else
                strCdc = "INSERT INTO OpeVta VALUES (" & _
                                        "@Cve," & _
                                        "@TPos," & _
                                        "@NumPlu," & _
                                        "@Local," & _
                                        "@NumAlm," & _
                                        "@Can," & _
                                        "@Imp," & _
                                        "@NumLoc)"
                dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                parDatos = New SqlParameter() { _
                    New SqlParameter("@Cve", ValorParam(strCve)), _
                    New SqlParameter("@TPos", ValorParam(strTPos)), _
                    New SqlParameter("@NumPlu", ValorParam(strNumPlu)), _
                    New SqlParameter("@Local", ValorParam(strLocal)), _
                    New SqlParameter("@NumAlm", ValorParam(strNumAlm)), _
                    New SqlParameter("@Can", ValorParam(CStr(decTotPlu))), _
                    New SqlParameter("@Imp", ValorParam(CStr(decTotVta))), _
                    New SqlParameter("@NumLoc", ValorParam(modNumLoc))}
                Actualiza_datos2()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads vwVta into dasVta and davVta, the rows Cuantifica_Vta walks.
    ''' </summary>
    Private Sub Cargar_Vta()
        Try
            dasVta.Clear()
            cnnBDOpeVta.ConnectionString = modstrcnnBDOpe
            cnnBDOpeVta.Open()
            strVta = "SELECT * FROM vwVta "
            dapVta.SelectCommand = New SqlCommand(strVta, cnnBDOpeVta)
            dasVta = New DataSet()
            dapVta.Fill(dasVta, "tabVta")
            datVta = dasVta.Tables("tabVta")
            If Not dasVta Is Nothing Then
                davVta = New System.Data.DataView()
                davVta = dasVta.Tables("tabVta").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapVta.Dispose()
            dasVta.Dispose()
            cnnBDOpeVta.Close()
            cnnBDOpeVta.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds OpeCua from the loaded sales. When there are no sales nothing happens and OpeCua
    ''' keeps its old content. Otherwise OpeCua is emptied, the run stops if that fails, and each
    ''' sales row is expanded by Cuantifica_Receta, which gets the row index through intR.
    ''' </summary>
    Private Sub Cuantifica_Vta()

        intMax = davVta.Count

        If davVta.Count > 0 Then

            Borrar_CuantVta()
            If bolError = True Then Exit Sub
            For intI = 0 To davVta.Count - 1
                intR = intI
                Cuantifica_Receta()
            Next intI
        End If

    End Sub

    Private Sub Borrar_CuantVta()
        Try
            strCua = "DELETE FROM OpeCua "
            dapCua.InsertCommand = New SqlCommand(strCua, cnnBDOpe)
            strDatos = strCua
            Actualiza_datos()
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCua.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Expands one sale into insumo quantities in OpeCua. A plain line adds sold × aVol × (1 +
    ''' aPde/100): for 3 sold, aVol 0.2 and aPde 5 that is 0.63, which with 1.5 already stored
    ''' becomes 2.13. The amount is aPan × the new total, so aPan 40 gives 85.2. Lines whose key
    ''' starts with 4 are basics, expanded by Cuantifica_Basico.
    ''' </summary>
    Private Sub Cuantifica_Receta()

        Try
            dr1 = dasVta.Tables("tabVta").Rows(intR)
            Try
                strClaveRec = "5" & dr1("aPlu")
                strClavePos = dr1("aPos")
                strClaveLoc = dr1("aLoc")
                strClaveAlm = dr1("aAlm")
                decCanRec = dr1("aCan")
                Carga_Receta()
                ' A recipe with no lines adds nothing.
                If datInsRec.Rows.Count = 0 Then

                Else
                    For intK = 0 To davInsRec.Count - 1
                        dr2 = dasInsRec.Tables("tabInsRec").Rows(intK)
                        Try
                            strClaveIns = dr2("aIns")
                            ' decCanBas and decPorDsp keep the basic's volume and waste for
                            ' Cuantifica_Basico, and Leer_Bas sets its divisor decFar.
                            If Mid(strClaveIns, 1, 1) = "4" Then
                                strClaveBas = strClaveIns
                                decCanBas = dr2("aVol")
                                Try
                                    decPorDsp = dr2("aPde")
                                Catch ex As Exception
                                    decPorDsp = 0
                                End Try
                                Leer_Bas()
                                Cuantifica_Basico()
                            Else
                                decCanIns = dr2("aVol")
                                decUnitIns = dr2("aPan")
                                Try
                                    decPorDsp = dr2("aPde")
                                Catch ex As Exception
                                    decPorDsp = 0
                                End Try
                                ' The OpeCua key joins aPos and the insumo, so one insumo used
                                ' under several aPos values gets one row per aPos.
                                strCveInsC = strClavePos & strClaveIns
                                Leer_InsumoCuant()
                                If bolExisteIns Then
                                    decCanIns = decCanA + ((decCanRec * decCanIns) * (1 + (decPorDsp / 100)))

                                    ' The amount is recomputed from the unit price and the whole
                                    ' accumulated quantity, not added to the stored amount.
                                    decUnitIns = decUnitIns * decCanIns
                                    Modifica_InsumoCuant()
                                Else
                                    decCanIns = (decCanRec * decCanIns) * (1 + (decPorDsp / 100))
                                    decUnitIns = decUnitIns * decCanIns
                                    Alta_InsumoCuant()
                                End If
                            End If
                        Catch ex As Exception
                            MessageBox.Show(ex.Message.ToString)
                        End Try

                    Next
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            End Try

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Expands a basic used in a recipe. Each of its lines adds sold × basic volume × aVol × (1 +
    ''' waste/100) ÷ decFar, where the waste is the basic's own waste on the recipe line, not the
    ''' sub-line's. For 2 sold, basic volume 0.5, aVol 3, waste 10 and decFar 1.5, that is 2.2.
    ''' Sub-lines are booked directly, whatever their first digit.
    ''' </summary>
    Private Sub Cuantifica_Basico()

        Carga_Basico()
        If datInsBas.Rows.Count = 0 Then
        Else

            For intKB = 0 To davInsBas.Count - 1
                dr4 = dasInsBas.Tables("tabInsBas").Rows(intKB)
                Try
                    strClaveIns = dr4("aIns")
                    decCanIns = dr4("aVol")
                    decUnitIns = dr4("aPan")
                    strCveInsC = strClavePos & strClaveIns
                    Leer_InsumoCuant()
                    If bolExisteIns Then
                        ' A divisor of 0 books a quantity of 0 instead of dividing.
                        If decFar = 0 Then
                            decCanIns = 0
                        Else
                            decCanIns = decCanA + ((decCanRec * decCanBas * decCanIns) * (1 + (decPorDsp / 100))) * (1 / decFar)
                        End If
                        decUnitIns = decUnitIns * decCanIns
                        Modifica_InsumoCuant()
                    Else
                        If decFar = 0 Then
                            decCanIns = 0
                        Else
                            decCanIns = ((decCanRec * decCanBas * decCanIns) * (1 + (decPorDsp / 100))) * (1 / decFar)
                        End If
                        decUnitIns = decUnitIns * decCanIns
                        Alta_InsumoCuant()

                    End If

                Catch ex As Exception
                    MessageBox.Show(ex.Message.ToString)
                End Try

            Next
        End If

    End Sub

    ''' <summary>
    ''' Loads the lines of recipe strClaveRec from vwCdx into davInsRec; Carga_Basico reads basics
    ''' from the same view.
    ''' </summary>
    Private Sub Carga_Receta()
        Try
            cnnBDOpeInsRec.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsRec.Open()
            strInsRec = "SELECT * FROM vwCdx WHERE aCve = @Cve"
            dapInsRec.SelectCommand = New SqlCommand(strInsRec, cnnBDOpeInsRec)
            dapInsRec.SelectCommand.Parameters.AddWithValue("@Cve", ValorParam(strClaveRec))
            dasInsRec = New DataSet()
            dapInsRec.Fill(dasInsRec, "tabInsRec")
            datInsRec = dasInsRec.Tables("tabInsRec")
            If Not dasInsRec Is Nothing Then
                davInsRec = New System.Data.DataView()
                davInsRec = dasInsRec.Tables("tabInsRec").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapInsRec.Dispose()
            dasInsRec.Dispose()
            cnnBDOpeInsRec.Close()
            cnnBDOpeInsRec.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' decFar starts at 1 and keeps that value when the OpeBas row or its column 9 is missing.
    ''' </summary>
    Private Sub Leer_Bas()
        decFar = 1
        Try
            cnnBDOpeBas.ConnectionString = modstrcnnBDOpe
            cnnBDOpeBas.Open()
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = @Cve"
            cmdBas = New SqlCommand(strBas, cnnBDOpeBas)
            cmdBas.Parameters.AddWithValue("@Cve", ValorParam(strClaveBas))
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpeBas)
            darBas = cmdBas.ExecuteReader()
            If darBas.HasRows Then
                If darBas.Read Then
                    Try
                        decFar = darBas.GetDecimal(9)
                    Catch ex As Exception
                        decFar = 1
                    End Try
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()
            cnnBDOpeBas.Close()
            cnnBDOpeBas.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Any error is passed on to the caller, which reports it and skips that line. If the
    ''' row exists but column 5 cannot be read, the stored quantity counts as 0.
    ''' </summary>
    Private Sub Leer_InsumoCuant()
        ' When the row exists, decCanA holds its stored quantity for the caller to add the new
        ' usage to.
        Try
            bolExisteIns = False
            cnnBDOpeInsC.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsC.Open()
            strInsC = "SELECT * FROM OpeCua " & " WHERE OpeCua_Cve = @Cve"
            cmdInsC = New SqlCommand(strInsC, cnnBDOpeInsC)
            cmdInsC.Parameters.AddWithValue("@Cve", ValorParam(strCveInsC))
            dapInsC.SelectCommand = New SqlCommand(strInsC, cnnBDOpeInsC)
            darInsC = cmdInsC.ExecuteReader()
            If darInsC.HasRows Then
                If darInsC.Read Then
                    Try
                        decCanA = darInsC.GetDecimal(5)
                    Catch ex As Exception
                        decCanA = 0
                    End Try
                End If
                bolExisteIns = True
            End If
        Catch ex As Exception
            Throw
        Finally
            cmdInsC.Dispose()
            dapInsC.Dispose()
            If darInsC IsNot Nothing Then darInsC.Close()
            cnnBDOpeInsC.Close()
            cnnBDOpeInsC.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the accumulated quantity and amount back to the OpeCua row through Actualiza_datos,
    ''' which opens its own connection.
    ''' </summary>
    Private Sub Modifica_InsumoCuant()
        Try
            strInsC = "UPDATE OpeCua SET OpeCua_Can = @Can" & _
                " ,OpeCua_Imp = @Imp" & _
                " WHERE OpeCua_Cve = @Cve"
            dapInsC.UpdateCommand = New SqlCommand(strInsC, cnnBDOpe)
            strDatos = strInsC
            parDatos = New SqlParameter() { _
                New SqlParameter("@Can", ValorParam(CStr(decCanIns))), _
                New SqlParameter("@Imp", ValorParam(CStr(decUnitIns))), _
                New SqlParameter("@Cve", ValorParam(strCveInsC))}
            Actualiza_datos()
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapInsC.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a new OpeCua row with values in table column order: key, aPos, insumo, location,
    ''' warehouse, quantity, amount.
    ''' </summary>
    Private Sub Alta_InsumoCuant()
        Try
            strInsC = "INSERT INTO OpeCua VALUES (" & _
                                    "@Cve," & _
                                    "@Pos," & _
                                    "@Ins," & _
                                    "@Loc," & _
                                    "@Alm," & _
                                    "@Can," & _
                                    "@Imp)"
            dapInsC.InsertCommand = New SqlCommand(strInsC, cnnBDOpe)
            strDatos = strInsC
            parDatos = New SqlParameter() { _
                New SqlParameter("@Cve", ValorParam(strCveInsC)), _
                New SqlParameter("@Pos", ValorParam(strClavePos)), _
                New SqlParameter("@Ins", ValorParam(strClaveIns)), _
                New SqlParameter("@Loc", ValorParam(strClaveLoc)), _
                New SqlParameter("@Alm", ValorParam(strClaveAlm)), _
                New SqlParameter("@Can", ValorParam(CStr(decCanIns))), _
                New SqlParameter("@Imp", ValorParam(CStr(decUnitIns)))}
            Actualiza_datos()
        Catch ex As Exception
            MessageBox.Show("Error al insertar ciudad: " & Err.Number & " " & _
                Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapInsC.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the lines of basic strClaveBas from vwCdx into davInsBas for Cuantifica_Basico.
    ''' </summary>
    Private Sub Carga_Basico()
        Try
            cnnBDOpeInsBas.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsBas.Open()
            strInsBas = "SELECT * FROM vwCdx WHERE aCve = @Cve"
            dapInsBas.SelectCommand = New SqlCommand(strInsBas, cnnBDOpeInsBas)
            dapInsBas.SelectCommand.Parameters.AddWithValue("@Cve", ValorParam(strClaveBas))
            dasInsBas = New DataSet()
            dapInsBas.Fill(dasInsBas, "tabInsBas")
            datInsBas = dasInsBas.Tables("tabInsBas")
            If Not dasInsBas Is Nothing Then
                davInsBas = New System.Data.DataView()
                davInsBas = dasInsBas.Tables("tabInsBas").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapInsBas.Dispose()
            dasInsBas.Dispose()
            cnnBDOpeInsBas.Close()
            cnnBDOpeInsBas.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Converts the loaded rows in place to purchase units: aCan is divided by aFco and aUni takes
    ''' aUco, so aCan 2500 with aFco 1000 becomes 2.5. An aFco of 0, or one that cannot be read,
    ''' counts as 1. A second run divides again, so the way back to analysis units is a reload.
    ''' </summary>
    Private Sub Ajustar_UnidadCompra()

        If dasCdx.Tables("tabCdx").Rows.Count > 0 Then

            For intK = 0 To dasCdx.Tables("tabCdx").Rows.Count - 1
                Try
                    dr3 = dasCdx.Tables("tabCdx").Rows(intK)
                    Try
                        strClaveIns = dr3("aIns")
                        Try
                            decFco = dr3("aFco")
                        Catch ex As Exception
                            decFco = 1
                        End Try
                        If decFco = 0 Then
                            decFco = 1
                        End If
                        dr3("aCan") = dr3("aCan") / decFco
                        dr3("aUni") = dr3("aUco")
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    MessageBox.Show(ex.Message.ToString)
                End Try

            Next
        End If

    End Sub

    Private Sub chkCom_CheckedChanged(sender As Object, e As EventArgs) Handles chkCom.CheckedChanged
        ' The rows are converted inside the view already bound, so the typed filter stays in
        ' force.
        If chkCom.Checked Then
            grdCdx.CaptionText = "INSUMOS CUANTIFICADOS  en  unidad  de  Compra,    DEL  DIA  " & datFecVta.ToShortDateString
            Ajustar_UnidadCompra()
        Else
            grdCdx.CaptionText = "INSUMOS CUANTIFICADOS  en  unidad  de  Análisis,    DEL  DIA  " & datFecVta.ToShortDateString
            ' Analysis units come back only by reloading; Procesa_grid then applies the typed
            ' filter to the new view.
            strCdx = "SELECT * FROM vwCuaInsLoc ORDER BY aLoc, aIns"
            Exhibe_Cdx()
            Procesa_grid()
        End If
        Exhibe_Unidad()
    End Sub

    ''' <summary>
    ''' Reads the sales date from column 68 of the OpePrm row keyed by strClavePrm; today's date is
    ''' used when the row, the column or the connection is unavailable.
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
    ''' Hands the filtered view to the report form through modDataView, with report number 11, a
    ''' date line and a filter summary, then logs the printing through Registra_seguridad. The
    ''' summary includes the location, the insumo with its description, and the warehouse only when
    ''' each was typed.
    ''' </summary>
    Private Sub Imprimir_reporte()

        Cursor.Current = Cursors.WaitCursor

        modRep = 11
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString

        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If chkCom.Checked Then
            modFiltros = modFiltros & "  - En unidad de Compra."
        Else
            modFiltros = modFiltros & "  - En unidad de Análisis."
        End If
        If txtLoc.Text <> "" Then
            modFiltros = modFiltros & "  Loc " & txtLoc.Text & ","
        End If
        If txtPlu.Text <> "" Then
            modFiltros = modFiltros & "  " & txtPlu.Text & " " & lblPlu.Text.Trim & ","
        End If
        If txtAlm.Text <> "" Then
            modFiltros = modFiltros & "  " & txtAlm.Text & " " & lblAlm.Text.Trim
        End If
        ' The report gets davCdx itself, so it prints exactly the rows the current filter shows.
        modDataView = davCdx

        ''Carga la forma frmIar_ImpReportes
        Dim formImpReportes As New frmIar_ImpReportes
        formImpReportes.ShowDialog()

        'Registra actividad
        strTipo = "R"
        strActividad = "Reporte: Cuantificación de insumos por localización. " + modFiltros
        Registra_seguridad()

        Cursor.Current = Cursors.Default

        txtPlu.Focus()

    End Sub

    ''' <summary>
    ''' Clears the filters, reloads the quantities and converts them again when purchase units are
    ''' selected, so the grid matches the check box.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(sender As Object, e As EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        Inicializar_camposTxt()

        strCdx = "SELECT * FROM vwCuaInsLoc ORDER BY aLoc, aIns"

        Exhibe_Cdx()
        If chkCom.Checked Then Ajustar_UnidadCompra()
        Exhibe_totales()

        Cursor.Current = Cursors.Default

        txtPlu.Focus()
    End Sub

    ''' <summary>
    ''' Recalculates OpeCua from vwVta, then reloads and redisplays; the filter is applied again at
    ''' the end because Exhibe_Cdx replaced the view.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(sender As Object, e As EventArgs) Handles CalcularToolStripButton.Click
        Cargar_Vta()
        Cuantifica_Vta()
        strCdx = "SELECT * FROM vwCuaInsLoc ORDER BY aLoc, aIns"
        Exhibe_Cdx()
        If chkCom.Checked Then Ajustar_UnidadCompra()
        Procesa_grid()
    End Sub

    ''' <summary>
    ''' Same steps as Imprimir_reporte, started from the toolbar.
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(sender As Object, e As EventArgs) Handles ImprimirToolStripButton1.Click

        Cursor.Current = Cursors.WaitCursor

        modRep = 11
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString

        'Arma el string que se pasa para Filtros del reporte
        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If chkCom.Checked Then
            modFiltros = modFiltros & "  - En unidad de Compra."
        Else
            modFiltros = modFiltros & "  - En unidad de Análisis."
        End If
        If txtLoc.Text <> "" Then
            modFiltros = modFiltros & "  Loc " & txtLoc.Text & ","
        End If
        If txtPlu.Text <> "" Then
            modFiltros = modFiltros & "  " & txtPlu.Text & " " & lblPlu.Text.Trim & ","
        End If
        If txtAlm.Text <> "" Then
            modFiltros = modFiltros & "  " & txtAlm.Text & " " & lblAlm.Text.Trim
        End If

        modDataView = davCdx

        ''Carga la forma frmIar_ImpReportes
        Dim formImpReportes As New frmIar_ImpReportes
        formImpReportes.ShowDialog()

        'Registra actividad
        strTipo = "R"
        strActividad = "Reporte: Cuantificación de insumos por localización. " + modFiltros
        Registra_seguridad()

        Cursor.Current = Cursors.Default

        txtPlu.Focus()

    End Sub


End Class
End Namespace
