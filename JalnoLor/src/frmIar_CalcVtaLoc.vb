' Computes and shows one day's sales by location and PLU, with the cost of sale and cost
' percentage for each row, and passes the filtered result to a shared report form. On load it
' reads the sale date from OpePrm, loads vwVtaLoc into davCdx, which the grid binds to, derives a
' percentage for each row and fills the totals labels; when mMet is 1 it prints the report and
' closes at once. The Calcular button rebuilds OpeVta from the Order1.que text file, reloads the
' view, prices each row from its recipe through vwCdx, OpeRec and claseCostoBasico, then filters
' and totals again. Nearly all methods work through form-level fields (the current key, the
' connections and the running totals), so a caller must set those fields, and open any connection
' a helper expects to find open, before calling it.
Namespace JalnoLor
Public Class frmIar_CalcVtaLoc
    Inherits System.Windows.Forms.Form

    Dim claExhibeLogo As New claseExhibeLogo

    ''' <summary>
    ''' Each lookup or load has its own connection field. Most helpers set the connection string,
    ''' open it and close and dispose it themselves. Calcular_Ventas and Calcular_CostoDeVenta
    ''' instead open some of these connections once for a whole loop, and the helpers they call
    ''' expect those connections to be open already.
    ''' </summary>
    Dim cnnBDOpe As New SqlClient.SqlConnection 'Conexion con la BD
    Dim cnnBDOpePos As New SqlClient.SqlConnection 'Conexion con la BD
    Dim cnnBDOpeLoc As New SqlClient.SqlConnection 'Conexion con la BD
    Dim cnnBDOpePlu As New SqlClient.SqlConnection 'Conexion con la BD
    Dim cnnBDOpeVnc As New SqlClient.SqlConnection 'Conexion con la BD
    Dim cnnBDOpeAju As New SqlClient.SqlConnection 'Conexion con la BD
    Dim cnnBDOpeRec As New SqlClient.SqlConnection
    Dim cnnBDOpeBas As New SqlClient.SqlConnection
    Dim cnnBDOpePlus As New SqlClient.SqlConnection
    Dim cnnBDOpeAlm As New SqlClient.SqlConnection
    Dim cnnBDOpeIar As New SqlClient.SqlConnection
    Dim cnnBDOpeCdx As New SqlClient.SqlConnection
    Dim cnnBDOpeCdc As New SqlClient.SqlConnection
    Dim cnnBDOpeCdxPru As New SqlClient.SqlConnection 'Conexion con la BD
    Dim dapPos As New SqlClient.SqlDataAdapter
    Dim cmdPos As New SqlClient.SqlCommand
    Dim darPos As SqlClient.SqlDataReader
    Dim dasPos As New DataSet
    Dim strPos As String
    Dim davPos As New DataView
    Dim datPos As New DataTable

    Dim dapLoc As New SqlClient.SqlDataAdapter
    Dim cmdLoc As New SqlClient.SqlCommand
    Dim darLoc As SqlClient.SqlDataReader
    Dim dasLoc As New DataSet
    Dim strLoc As String
    Dim davLoc As New DataView
    Dim datLoc As New DataTable

    ''' <summary>
    ''' Only the OpeVta update and insert commands built in Grabar_PluVta use this group; the
    ''' statement actually runs through strDatos and Actualiza_datos2.
    ''' </summary>
    Dim dapCdc As New SqlClient.SqlDataAdapter
    Dim cmdCdc As New SqlClient.SqlCommand
    Dim darCdc As SqlClient.SqlDataReader
    Dim dasCdc As New DataSet
    Dim strCdc As String
    Dim davCdc As New DataView
    Dim datCdc As New DataTable

    Dim dapVnc As New SqlClient.SqlDataAdapter 'Maneja al comando (Insert, Select, Update y Delete) Fisicamente en la BD
    Dim dasVnc As New DataSet 'Arma la estructura de las tablas del Select
    Dim cmdVnc As New SqlClient.SqlCommand 'Comando a ejecutar tipo SQL que reside en el servidor
    Dim strVnc As String 'Query a ejecutar en caadena
    Dim davVnc As New DataView 'Almacena datos del Select para exhibir en cuadriculas
    Dim datVnc As New DataTable 'Almacena datos del Select para acceso por programa
    Dim darVnc As SqlClient.SqlDataReader

    Dim dapAju As New SqlClient.SqlDataAdapter 'Maneja al comando (Insert, Select, Update y Delete) Fisicamente en la BD
    Dim dasAju As New DataSet 'Arma la estructura de las tablas del Select
    Dim cmdAju As New SqlClient.SqlCommand 'Comando a ejecutar tipo SQL que reside en el servidor
    Dim strAju As String 'Query a ejecutar en caadena
    Dim davAju As New DataView 'Almacena datos del Select para exhibir en cuadriculas
    Dim datAju As New DataTable 'Almacena datos del Select para acceso por programa
    Dim darAju As SqlClient.SqlDataReader

    Dim dapRec As New SqlClient.SqlDataAdapter
    Dim dasRec As New DataSet
    Dim cmdRec As New SqlClient.SqlCommand
    Dim strRec As String
    Dim davRec As New DataView
    Dim datRec As New DataTable
    Dim darRec As SqlClient.SqlDataReader

    Dim dapBas As New SqlClient.SqlDataAdapter
    Dim dasBas As New DataSet
    Dim cmdBas As New SqlClient.SqlCommand
    Dim darBas As SqlClient.SqlDataReader
    Dim strBas As String
    Dim davBas As New DataView
    Dim datBas As New DataTable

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

    Dim dapAlm As New SqlClient.SqlDataAdapter
    Dim cmdAlm As New SqlClient.SqlCommand
    Dim darAlm As SqlClient.SqlDataReader
    Dim dasAlm As New DataSet
    Dim strAlm As String
    Dim davAlm As New DataView
    Dim datAlm As New DataTable

    Dim dapIar As New SqlClient.SqlDataAdapter
    Dim cmdIar As New SqlClient.SqlCommand
    Dim darIar As SqlClient.SqlDataReader
    Dim dasIar As New DataSet
    Dim strIar As String
    Dim davIar As New DataView
    Dim datIar As New DataTable

    ''' <summary>
    ''' davCdx is the default view of the loaded vwVtaLoc table. The grid, the row filter, the
    ''' totals and the report all read this same view, so when Exhibe_Cdx replaces it any filter is
    ''' gone until Ejecuta_Proceso sets one again.
    ''' </summary>
    Dim dapCdx As New SqlClient.SqlDataAdapter 'Maneja al comando (Insert, Select, Update y Delete) Fisicamente en la BD
    Dim cmdCdx As New SqlClient.SqlCommand 'Comando a ejecutar tipo SQL que reside en el servidor
    Dim darCdx As SqlClient.SqlDataReader
    Dim dasCdx As New DataSet 'Arma la estructura de las tablas del Select
    Dim strCdx As String 'Query a ejecutar en caadena
    Dim davCdx As New DataView 'Almacena datos del Select para exhibir en cuadriculas
    Dim datCdx As New DataTable 'Almacena datos del Select para acceso por programa

    ''' <summary>
    ''' Refilled for each sale row by Calcular_CostoUnitarioReceta with that row's recipe
    ''' ingredients from vwCdx.
    ''' </summary>
    Dim dapCdxPru As New SqlClient.SqlDataAdapter 'Maneja al comando (Insert, Select, Update y Delete) Fisicamente en la BD
    Dim cmdCdxPru As New SqlClient.SqlCommand 'Comando a ejecutar tipo SQL que reside en el servidor
    Dim darCdxPru As SqlClient.SqlDataReader
    Dim dasCdxPru As New DataSet 'Arma la estructura de las tablas del Select
    Dim strCdxPru As String 'Query a ejecutar en caadena
    Dim davCdxPru As New DataView 'Almacena datos del Select para exhibir en cuadriculas
    Dim datCdxPru As New DataTable 'Almacena datos del Select para acceso por programa

    Dim dapOpe As New SqlClient.SqlDataAdapter
    Dim dasOpe As New DataSet
    Dim darOpe As SqlClient.SqlDataReader
    Dim cmdOpe As New SqlClient.SqlCommand
    Dim davOpe As New DataView
    Dim strOpe As String 'Query a ejecutar en caadena

    Dim strDatos As String 'Query a ejecutar en caadena
    Dim cmdDatos As New SqlClient.SqlCommand 'Comando a ejecutar tipo SQL que reside en el servidor

    Dim claCtoBas As New claseCostoBasico
    ''' <summary>
    ''' dr1 walks the rows of the sales table in Calcular_CostoDeVenta; dr2 walks the ingredient
    ''' rows of one recipe.
    ''' </summary>
    Dim dr1, dr2 As DataRow

    Dim bolExisteSel As Boolean, strTemporal As String
    Dim intMensaje As Integer
    Dim Respuesta As Object
    Dim bolError As Boolean
    Dim bolExistePos As Boolean
    Dim bolExistePlu As Boolean
    Dim bolExisteAlm As Boolean
    Dim bolExisteIar As Boolean
    Dim bolExisteLoc As Boolean
    ''' <summary>
    ''' MsgErr has eleven slots, indexes 0 to 10; Msg_Error fills 0 through 7.
    ''' </summary>
    Dim MsgErr(10), strVecPos, strClave As String
    Dim strCvePlu, strPosX, strPluX, strAlmX, strCveX As String
    Dim strLocal, strFilT, strFilC, strFilS As String


    Dim intI, intJ, intCve As Integer
    Dim strPrm As String
    ''' <summary>
    ''' Key of the OpePrm row that Leer_FechaVta2 reads the sale date from.
    ''' </summary>
    Dim strClavePrm As String = "0001"
    ''' <summary>
    ''' Built from the drive of the current directory when the form is created, so a current
    ''' directory of "D:\App" gives "D:\TrfIar". Order1.que, POS-B and the copied helper files are
    ''' all looked up in this folder.
    ''' </summary>
    Dim strPathOrder As String = Mid(CurDir, 1, 2) + "\TrfIar"
    Dim strOrder1 As String = "Order1.que"
    Dim bolExistePosb As Boolean
    Dim strPluToCsv As String = "PLUtoCSV.csv"
    Dim proLoc As New Process
    Dim strLinea As String, strNumPlu, strNomPlu, strNcoPlu As String
    Dim decPr1Plu, decPr2Plu, decPr3Plu As Decimal
    Dim intK, intLinea, intReg, intMax As Integer

    '---------------------------------------------------------------------------
    'Declara constantes para el proceso de traasferencia de informacion
    '---------------------------------------------------------------------------
    Dim strPF As String
    Dim strPathWget As String
    Dim str1 As String
    Dim str2 As String
    Dim strPathCalc As String
    Dim strDirSie As String = "\Software Ejemplo"
    Dim strPathPos As String = "\Pos"
    Dim decPmi, decPreVta As Decimal
    ''' <summary>
    ''' Cost accumulators for a single recipe. Calcular_CostoDeVenta zeroes them before each row,
    ''' and Calcular_CostoUnitarioReceta adds to them and derives decCtoUni from them.
    ''' </summary>
    Dim decPorCto1, decPorCto2, decCtoMap, decCtoMao, decCtoEqu As Decimal
    Dim decCtoDir, decmanInt, decUsoHer, decCtoInd, decCtoUni As Decimal
    Dim decCtoRec, decPde, decCto, decCtoBas, decFr As Decimal
    Dim intRec As Integer, bolExisteRec As Boolean
    Dim strClaveRec, strClavePos, strFue, strDes, strClaveBas As String
    Dim strTPos, strCve, strNumAlm, strFecVta, strFechag, strTip As String
    Dim datFecVta As Date
    Dim intLoc, intHor As Integer
    ''' <summary>
    ''' decTotPlu and decTotVta hold the quantity and amount of one OpeVta row while Crear_PluVta
    ''' merges a file line into it. decTotImp, decTotCto, decTotPlus and decTotIva hold the grid
    ''' totals built by Calcular_decTotImp.
    ''' </summary>
    Dim decSubPlu, decTotPlu, decSubVta, decTotVta, decSubImp, decTotImp, decTotPlus, decPlus As Decimal
    Dim decDif, decPor, decCan, decVta As Decimal
    Dim decTotCto, decTotDif, decTotPor, decVnc, decTotIva, decIvaVnc, decAju, decIva, decNet, decAjuNet, decAjuBru As Decimal
    Dim strFiltro, strFilPos, strFilPlu, strFilAlm, strFilLoc As String

    Dim claRegSeg As New claseRegistraSeguridad

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmPru_AltTabRef_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Cleared so that a caller reading modClavePos after this form closes sees a terminal only
        ' if Asigna_campos set one from a double-clicked row.
        modClavePos = ""
        strPos = ""

        '----------------------------------------------------------------------------
        ' Llena los mensajes que emite el proceso del programa
        '----------------------------------------------------------------------------
        Msg_Error()

        ' The transfer folder and its helper files must exist before the POS-B check below and any
        ' later read of Order1.que.
        Validar_CarpetaTrfIar()
        '-----------------------------------------------------------------------------------------------
        'Verifica que exista una venta instalada
        '-----------------------------------------------------------------------------------------------
        Select Case mMet
            ' In interactive mode (mMet 0), when character 137 of modVecCom is not "1", a POS-B
            ' file must exist in the transfer folder. A missing file only raises a warning and
            ' records the result in bolExistePosb; loading goes on either way.
            Case 0
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If Dir(strPathOrder + "\POS-B") = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." + Chr(13) + Chr(13) _
                                + "Instale la Venta.", _
                                "Venta, no instalada", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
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
        '--------------------------------------------------------------------------------
        'Oculta el botón de actualziar cuando esta en modo de visualización
        '--------------------------------------------------------------------------------
        If modStaRep = 1 Then
            CalcularToolStripButton.Visible = False
        End If

        '-----------------------------------------------------------------------------------------------
        'Inicializa los campos
        '-----------------------------------------------------------------------------------------------
        Inicializar_camposTxt()
        '-----------------------------------------------------------------------------------------------
        ' Lee la fecha de cierre Posb
        '-----------------------------------------------------------------------------------------------
        Leer_FechaVta2()
        ' The sale date in yyyyMMdd form; the caption and the date label use the short-date form
        ' instead.
        strFechag = Format(datFecVta.Date, "yyyyMMdd")
        grdCdx.CaptionText = "VENTA  DE  PLUS  POR  LOCALIZACION" + _
        ",    DEL  DIA  " + datFecVta.ToShortDateString()
        lblFecVta.Text = datFecVta.ToShortDateString()
        ' The same query text is set again by the Nuevo and Calcular buttons, because Exhibe_Cdx
        ' reads strCdx rather than taking a parameter.
        strCdx = "SELECT * FROM vwVtaLoc ORDER BY aLoc, aPlu"
        Exhibe_Cdx()
        '-----------------------------------------------------------------------------------
        ' Calcula los porcentajes em base a los valores de venta neta y costo
        '-----------------------------------------------------------------------------------
        Calcular_Porcentajes()
        '-----------------------------------------------------------------------------------
        ' Exhibe totales
        '-----------------------------------------------------------------------------------
        Exhibe_totales()
        txtPlu.Focus()
        '-----------------------------------------------------------------------------------------------
        'Si entra en modo reporte imprime el reporte
        '-----------------------------------------------------------------------------------------------
        Select Case mMet
            ' With mMet 1 the report is built from the unfiltered view as soon as it is loaded,
            ' and the form closes without waiting for input.
            Case 0
            Case 1
                Imprimir_reporte()
                Close()
        End Select

        ' ResizeGrid works on mGrd, so the grid must be assigned to that module field between the
        ' two calls.
        Dim objResize As New claseResizeForm
        objResize.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdCdx
        objResize.ResizeGrid()
        Me.CenterToScreen()

        'Manda exhibir la imagen del logo
        Dim cLogo As New claseLogoSierra
        cLogo.clase_ExhibeLogo()

        ' A failure loading the logo image or the icon is ignored, so the form still opens without
        ' them.
        Try
            Me.PicLogo.Image = cLogo.clase_picLogo1c
        Catch ex As Exception

        End Try

        Try
            Me.Icon = cLogo.clase_icon
        Catch ex As Exception

        End Try

    End Sub
    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub

    Private Sub txtLoc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLoc.TextChanged
        ' The location is looked up only when the text reaches MaxLength, so a partial key neither
        ' filters nor raises an error.
        If Len(txtLoc.Text) = txtLoc.MaxLength Then
            Leer_Loc()
            If bolExisteLoc = True Then
                Procesa_grid()
                ErrorProv.SetError(Me.txtLoc, "")
                txtPlu.Focus()
            Else
                ErrorProv.SetError(Me.txtLoc, "No existe la localización")
                txtLoc.Focus()
            End If
        End If
        ' With OrElse, a partial key sends focus to txtPlu without reading bolExisteLoc. Focus
        ' stays in txtLoc only when a full-length key was not found.
        If Len(txtLoc.Text) <> txtLoc.MaxLength OrElse bolExisteLoc = True Then
            txtPlu.Focus()
        End If
    End Sub
    Private Sub txtLoc_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLoc.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            txtPlu.Focus()
        End If
    End Sub
    Private Sub txtLoc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLoc.KeyPress
        ' Enter, Tab and Escape characters are swallowed here because KeyDown and KeyUp already
        ' handle navigation. Any other non-digit is rejected unless it is a control character such
        ' as Backspace, so the box only ever holds digits.
        If e.KeyChar = ChrW(Keys.Enter) Or e.KeyChar = ChrW(Keys.Tab) Or e.KeyChar = ChrW(Keys.Escape) Then
            e.Handled = True
            Exit Sub
        End If
        If Char.IsNumber(e.KeyChar) = False Then
            If Char.IsControl(e.KeyChar) = False Then
                e.Handled = True
            End If
        End If
    End Sub
    Private Sub txtLoc_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLoc.KeyUp

    End Sub

    Private Sub txtPlu_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPlu.TextChanged
        ' The grid is filtered again on every keystroke, and the PLU filter is a prefix match, so
        ' typing "12" narrows the grid to PLUs that start with 12.
        Procesa_grid()
    End Sub
    Private Sub txtPlu_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            ' Enter or Down checks the PLU against OpePlu and shows the name or an error. A
            ' full-length key moves on to txtAlm whether or not it was found.
            Leer_Plu()
            If bolExistePlu = True Then
                Procesa_grid()
                ErrorProv.SetError(Me.txtPlu, "")
                txtPlu.Focus()
            Else
                ErrorProv.SetError(Me.txtPlu, "No existe plu")
                txtPlu.Focus()
            End If
            If Len(txtPlu.Text) = txtPlu.MaxLength Then
                txtAlm.Focus()
            End If
        End If
    End Sub
    Private Sub txtPlu_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPlu.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Or e.KeyChar = ChrW(Keys.Tab) Or e.KeyChar = ChrW(Keys.Escape) Then
            e.Handled = True
            Exit Sub
        End If
        If Char.IsNumber(e.KeyChar) = False Then
            If Char.IsControl(e.KeyChar) = False Then
                e.Handled = True
            End If
        End If
    End Sub
    Private Sub txtPlu_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtPlu.Focus()
        End If

    End Sub

    Private Sub txtAlm_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAlm.TextChanged
        ' The warehouse is looked up only at full length; a key that is not found keeps focus here
        ' with the error shown.
        If Len(txtAlm.Text) = txtAlm.MaxLength Then
            Leer_Alm()
            If bolExisteAlm = True Then
                Procesa_grid()
                ErrorProv.SetError(Me.txtAlm, "")
                txtAlm.Focus()
            Else
                ErrorProv.SetError(Me.txtAlm, "No existe el almacen")
                txtAlm.Focus()
            End If
        End If
    End Sub
    Private Sub txtAlm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            If Len(txtAlm.Text) <> 0 Then
                ' Pads the key with zeros to three digits, so "7" becomes "007". Changing Text
                ' raises txtAlm_TextChanged, which then performs the lookup once the text reaches
                ' MaxLength.
                txtAlm.Text = StrDup(3 - Len(txtAlm.Text), "0") + txtAlm.Text
            Else
                txtAlm.Focus()
            End If
        End If
    End Sub
    Private Sub txtAlm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlm.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Or e.KeyChar = ChrW(Keys.Tab) Or e.KeyChar = ChrW(Keys.Escape) Then
            e.Handled = True
            Exit Sub
        End If
        If Char.IsNumber(e.KeyChar) = False Then
            If Char.IsControl(e.KeyChar) = False Then
                e.Handled = True
            End If
        End If
    End Sub
    Private Sub txtAlm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlm.KeyUp
        ' Up or Escape sends focus back to the PLU box.
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtPlu.Focus()
        End If
    End Sub

    Private Sub mnuPlu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPlu.Click

        ' The search dialog returns its choice through modClavePlu, and an empty value means
        ' nothing was picked. Setting txtPlu.Text raises TextChanged, which filters the grid
        ' before the lookup fills the name label.
        Dim frmFrm As New frmIar_ConsultaPlus
        frmFrm.ShowDialog()
        If modClavePlu = "" Then
            txtPlu.Focus()
        Else
            txtPlu.Text = modClavePlu
            Leer_Plu()
            If bolExistePlu = True Then
                ErrorProv.SetError(Me.txtPlu, "")
                txtAlm.Focus()
            Else
                ErrorProv.SetError(Me.txtPlu, "No existe plu")
                txtPlu.Focus()
            End If
        End If
        If Len(txtPlu.Text) = txtPlu.MaxLength Then
            txtAlm.Focus()
        End If
    End Sub
    Private Sub mnuAlm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAlm.Click
        ' The chosen warehouse comes back in modClaveAlm. Setting the text starts the same lookup
        ' as typing a full key.
        Dim frmFrm As New frmIar_ConsultaAlmacen
        frmFrm.ShowDialog()
        If modClaveAlm = "" Then
            txtAlm.Focus()
        Else
            txtAlm.Text = modClaveAlm
            txtLoc.Focus()
        End If
    End Sub
    Private Sub mnuConLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConLoc.Click
        ' The chosen location comes back in modClaveLoc, and setting txtLoc.Text raises its
        ' TextChanged lookup.
        Dim frmFrm As New frmIar_ConsultarLocs
        frmFrm.ShowDialog()
        If modClaveLoc = "" Then
            txtLoc.Focus()
        Else
            txtLoc.Text = modClaveLoc
            txtPlu.Focus()
        End If
    End Sub

    Private Sub radT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Procesa_grid()
    End Sub
    Private Sub radC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Procesa_grid()
    End Sub
    Private Sub radS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Procesa_grid()
    End Sub
    ''' <summary>
    ''' Ejecuta_Proceso only sets the filter; the grid is bound again and totals are recomputed only
    ''' while a row is current. When the filter leaves no rows, the labels keep the values from the
    ''' last total.
    ''' </summary>
    Private Sub Procesa_grid()
        Ejecuta_Proceso()
        grdCdx.DataSource = davCdx
        If grdCdx.CurrentRowIndex <> -1 Then
            Exhibe_totales()
        End If
    End Sub
    Private Sub Ejecuta_Proceso()
        ' An empty PreparaStr input would become NULL, but the appended "*" keeps the input
        ' non-empty; txtPlu "12" gives (aPlu LIKE '12*').
        strFilPlu = "(aPlu LIKE " + PreparaStr(txtPlu.Text + "*") + ")"
        strFilAlm = "(aAlm LIKE " + PreparaStr(txtAlm.Text + "*") + ")"
        ' The location uses an exact match, unlike the prefix matches for PLU and warehouse.
        strFilLoc = "(aLoc = " + PreparaStr(txtLoc.Text) + ")"
        strFilC = "(aSta = " + PreparaStr(1) + ")"
        strFilS = "(aSta <> " + PreparaStr(1) + ")"

        ' Only non-empty boxes contribute, joined with AND; PLU "12" and location "3" give (aPlu
        ' LIKE '12*') AND (aLoc = '3').
        strFiltro = ""
        If txtPlu.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilPlu
            Else
                strFiltro = strFiltro + " AND " + strFilPlu
            End If
        End If
        If txtAlm.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilAlm
            Else
                strFiltro = strFiltro + " AND " + strFilAlm
            End If
        End If
        If txtLoc.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilLoc
            Else
                strFiltro = strFiltro + " AND " + strFilLoc
            End If
        End If
        ' An empty filter string shows every row of the view.
        davCdx.RowFilter = strFiltro

    End Sub
    Private Sub Calcular_decTotImp()

        ' Walks the filtered rows by moving the grid's current row, so afterwards the grid's
        ' current row is the last visible row. Net, IVA, cost and quantity come from aNet, aIva,
        ' aCto and aCan.
        intReg = davCdx.Count.ToString()
        decSubImp = 0
        decTotImp = 0
        decTotCto = 0
        decTotPlus = 0
        decTotIva = 0
        If davCdx.Count > 0 Then
            For intI = 1 To intReg
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = davCdx(grdCdx.CurrentRowIndex)("aNet")
                decIva = davCdx(grdCdx.CurrentRowIndex)("aIva")
                decCto = davCdx(grdCdx.CurrentRowIndex)("aCto")
                decPlus = davCdx(grdCdx.CurrentRowIndex)("aCan")
                decTotImp = decTotImp + decSubImp
                decTotIva = decTotIva + decIva
                decTotCto = decTotCto + decCto
                decTotPlus = decTotPlus + decPlus
            Next
        End If
        '----------------------------------------------------------------------
        'Calculo de totales
        '----------------------------------------------------------------------
        decTotDif = decTotImp - decTotCto
        ' Percentage of cost over net sales: net 200 and cost 50 give 25. When character 167 of
        ' modVecCom is "1" the complement is shown instead, 75. Zero net gives 0 to avoid dividing
        ' by zero.
        If decTotImp = 0 Then
            decTotPor = 0
        Else
            decTotPor = (decTotCto / decTotImp) * 100
            If Mid(modVecCom, 167, 1) = "1" Then
                decTotPor = 100 - decTotPor
            End If
        End If
    End Sub
    Private Sub Inicializar_camposTxt()

        txtPlu.Text = ""
        lblPlu.Text = ""
        txtAlm.Text = ""
        lblAlm.Text = ""
        txtLoc.Text = ""
        lblLoc.Text = ""
        ErrorProv.SetError(Me.txtPlu, "")
        ErrorProv.SetError(Me.txtAlm, "")

    End Sub
    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If

    End Sub
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        ' A double-click on a row returns that row's keys through Asigna_campos and closes the
        ' form.
        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' The chosen row's PLU, and its terminal where the view has one, are passed back through
    ''' module fields before the double-click closes the form.
    ''' </summary>
    Private Sub Asigna_campos()

        If davCdx.Table.Columns.Contains("aPos") Then modClavePos = davCdx(grdCdx.CurrentRowIndex)("aPos").ToString.Trim
        modClavePlu = davCdx(grdCdx.CurrentRowIndex)("aPlu").ToString.Trim

    End Sub
    ''' <summary>
    ''' Looks up the typed location. bolExisteLoc is true only when a row is read, and lblLoc gets
    ''' that row's second column.
    ''' </summary>
    Private Sub Leer_Loc()
        Try
            bolExisteLoc = False
            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()
            strLoc = "SELECT * FROM OpeLoc WHERE OpeLoc_Cve = @Cve"
            cmdLoc = New SqlClient.SqlCommand(strLoc, cnnBDOpeLoc)
            ' A blank key becomes DBNull, and "= NULL" matches no row in SQL, so an empty box
            ' always reads as not found.
            cmdLoc.Parameters.AddWithValue("@Cve", PreparaPrm(txtLoc.Text))
            dapLoc.SelectCommand = New SqlClient.SqlCommand(strLoc, cnnBDOpeLoc)
            darLoc = cmdLoc.ExecuteReader()
            If darLoc.HasRows Then
                If darLoc.Read Then
                    Try
                        ' If the second column cannot be read as a string, the label keeps its old
                        ' text, but the location still counts as found.
                        lblLoc.Text = darLoc.GetString(1).Trim
                    Catch ex As Exception
                    End Try
                    bolExisteLoc = True
                End If
            End If
        Catch e As Exception
            MessageBox.Show(e.Message.ToString)
        Finally
            ' The connection field is disposed after each call; the next call sets its connection
            ' string again before opening it.
            cmdLoc.Dispose()
            dapLoc.Dispose()
            darLoc.Close()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Same lookup as Leer_Loc against OpePlu. bolExistePlu is shared with Leer_PluVta, which
    ''' overwrites it during Calcular_Ventas.
    ''' </summary>
    Private Sub Leer_Plu()
        Try
            bolExistePlu = False
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            strPlu = "SELECT * FROM OpePlu WHERE OpePlu_Plu = @Plu"
            cmdPlu = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Plu", PreparaPrm(txtPlu.Text))
            dapPlu.SelectCommand = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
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
        Catch e As Exception
            MessageBox.Show(e.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Same lookup pattern against OpeAlm by warehouse key, setting bolExisteAlm and lblAlm.
    ''' </summary>
    Private Sub Leer_Alm()
        Try
            bolExisteAlm = False
            cnnBDOpeAlm.ConnectionString = modstrcnnBDOpe
            cnnBDOpeAlm.Open()
            strAlm = "SELECT * FROM OpeAlm WHERE OpeAlm_Clave = @Clave"
            cmdAlm = New SqlClient.SqlCommand(strAlm, cnnBDOpeAlm)
            cmdAlm.Parameters.AddWithValue("@Clave", PreparaPrm(txtAlm.Text))
            dapAlm.SelectCommand = New SqlClient.SqlCommand(strAlm, cnnBDOpeAlm)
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
        Catch e As Exception
            MessageBox.Show(e.Message.ToString)
        Finally
            cmdAlm.Dispose()
            dapAlm.Dispose()
            darAlm.Close()
            cnnBDOpeAlm.Close()
            cnnBDOpeAlm.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Only checks whether an OpeIar row exists for strClave; no column is read.
    ''' </summary>
    Private Sub Leer_Iar()
        Try
            bolExisteIar = False
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = @Cve"
            cmdIar = New SqlClient.SqlCommand(strIar, cnnBDOpeIar)
            cmdIar.Parameters.AddWithValue("@Cve", PreparaPrm(strClave))
            dapIar.SelectCommand = New SqlClient.SqlCommand(strIar, cnnBDOpeIar)
            darIar = cmdIar.ExecuteReader()
            If darIar.HasRows Then
                bolExisteIar = True
            End If
        Catch e As Exception
            MessageBox.Show(e.Message.ToString)
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()
            cnnBDOpeIar.Close()
            cnnBDOpeIar.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Unlike Leer_Iar it does not open cnnBDOpeIar, so the caller must have opened it. The key
    ''' comes from strCveX.
    ''' </summary>
    Private Sub Leer_Iar2()
        Try
            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = @Cve"
            cmdIar = New SqlClient.SqlCommand(strIar, cnnBDOpeIar)
            cmdIar.Parameters.AddWithValue("@Cve", PreparaPrm(strCveX))
            dapIar.SelectCommand = New SqlClient.SqlCommand(strIar, cnnBDOpeIar)
            darIar = cmdIar.ExecuteReader()
            If darIar.HasRows Then
                bolExisteIar = True
            End If
        Catch e As Exception
            MessageBox.Show(e.Message.ToString)
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()
        End Try
    End Sub
    Private Sub Exhibe_Cdx()
        '-----------------------------------------------------------------------
        'Exhibe las ventas por localización existentes en la BD
        '-----------------------------------------------------------------------
        Try
            ' Runs whatever query is in strCdx, so callers set strCdx first. The dataset, table
            ' and view fields are all replaced and the grid is bound to the new view, which
            ' carries no filter.
            dasCdx.Clear()
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()
            dapCdx.SelectCommand = New SqlClient.SqlCommand(strCdx, cnnBDOpeCdx)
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
        '---------------------------------------------------------------------
        ' Habilita o deshabilita el botón para imprimir
        '---------------------------------------------------------------------
        If davCdx.Count > 0 Then
            ImprimirToolStripButton1.Enabled = True
        Else
            ImprimirToolStripButton1.Enabled = False
        End If
    End Sub
    Private Sub Exhibe_totales()
        '----------------------------------------------------------------------
        'Pasa Datos a Totales
        '----------------------------------------------------------------------
        Calcular_decTotImp()

        ' Sales that did not go through a location (vwVnc) are summed separately. An empty table
        ' makes SUM return DBNull, and converting that throws, so the total falls back to 0.
        Leer_Vnc()
        Try
            decVnc = datVnc.Compute("SUM(aImp)", "")
        Catch ex As Exception
            decVnc = 0
        End Try
        ' With modIvi "1" the amount includes tax, which is split out: 116 at modIva 16 gives IVA
        ' 116 - 116/1.16 = 16 and net 100. Otherwise IVA is added on top, so 100 gives 16.
        If modIvi = "1" Then
            decIvaVnc = decVnc - (decVnc / (1 + (modIva / 100)))
            decVnc = decVnc - decIvaVnc
        Else
            decIvaVnc = decVnc * (modIva / 100)
        End If
        ' Added to the IVA summed from the grid rows, so the IVA total covers both sources.
        decTotIva = decTotIva + decIvaVnc
        Leer_Aju()
        Try
            ' Adjustments from vwAju are shown as a total only; they are not subtracted from any
            ' other label.
            decAju = datAju.Compute("SUM(aImp)", "")
        Catch ex As Exception
            decAju = 0
        End Try
        '----------------------------------------------------------------------
        'Pasa Datos a Totales
        '----------------------------------------------------------------------
        lblTot.Text = davCdx.Count.ToString
        lblPlus.Text = Format(decTotPlus, "#,##0")
        lblImp.Text = Format(decTotImp, "#,##0.00")
        lblCto.Text = Format(decTotCto, "#,##0.0000")
        lblDif.Text = Format(decTotDif, "#,##0.00")
        lblPor.Text = Format(decTotPor, "##0.0")
        lblAju.Text = Format(decAju, "#,##0.00")
        lblVnc.Text = Format(decVnc, "#,##0.00")

    End Sub
    ''' <summary>
    ''' Loads whatever query the caller placed in strPlus into datPlus and davPlus.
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
    ''' Loads vwPos into datPlus's counterparts datPos and davPos, with its own connection.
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
    ''' Loads vwIar into datIar and davIar, opening and disposing cnnBDOpeIar within the call.
    ''' </summary>
    Private Sub Cargar_TabRef()
        '-----------------------------------------------------------------------
        'Carga las tablas de referencia existentes en la BD
        '-----------------------------------------------------------------------
        Try
            dasIar.Clear()
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()
            strIar = "SELECT * FROM vwIar "
            dapIar.SelectCommand = New SqlClient.SqlCommand(strIar, cnnBDOpeIar)
            dasIar = New DataSet
            dapIar.Fill(dasIar, "tabIar")
            datIar = dasIar.Tables("tabIar")
            If Not dasIar Is Nothing Then
                davIar = New DataView
                davIar = dasIar.Tables("tabIar").DefaultView()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapIar.Dispose()
            dasIar.Dispose()
            cnnBDOpeIar.Close()
            cnnBDOpeIar.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Runs strDatos without parameters on cnnBDOpe, opening and disposing the connection itself.
    ''' </summary>
    Private Sub Actualiza_datos()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlClient.SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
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
        ' Fails when the description is empty or starts with a space, and shows MsgErr(0) next to
        ' txtDesc.
        If txtDesc.Text = "" Or Len(txtDesc.Text) = 0 Or Mid(txtDesc.Text, 1, 1) = " " Then
            Beep()
            ErrorProv.SetError(txtDesc, MsgErr(0))
            ValidaDesc = False
            Return ValidaDesc
            Exit Function
        Else
            ErrorProv.SetError(txtDesc, "")
            ValidaDesc = True 'No hay error
            Return ValidaDesc
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Builds a quoted SQL literal for filter strings: "O'Hara" becomes 'O''Hara'. Blank input
    ''' gives the bare word NULL.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String

        If strValor.Trim = "" Then
            PreparaStr = "NULL"
            Return PreparaStr
            Exit Function
        End If
        strValor = Replace(strValor, "'", "''")
        PreparaStr = "'" + strValor.Trim + "'"
        Return PreparaStr

    End Function
    ''' <summary>
    ''' Parameter value: blank or spaces-only input becomes DBNull; anything else is passed trimmed.
    ''' </summary>
    Private Function PreparaPrm(ByVal strValor As String) As Object

        If strValor.Trim = "" Then
            Return DBNull.Value
        End If
        Return strValor.Trim

    End Function
    Private Sub Exhibe_mensaje()

        ' For case 1 the Yes/No result is left in Respuesta for the caller; case 2 only informs.
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", _
                        MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select

    End Sub
    Private Sub Borrar_TabRefTot()
        Try
            ' Deletes every row of OpeIar2. Actualiza_datosOpe opens and closes cnnBDOpe itself,
            ' so cnnBDOpe must not already be open.
            strOpe = "DELETE FROM OpeIar2"

            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            '---------------------------------------------------------------------------
            ' El código hace posible que el registro se pueda borrar físicamente
            '---------------------------------------------------------------------------
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch e As Exception
            MessageBox.Show(e.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike Actualiza_datosOpe this neither opens nor closes cnnBDOpe, so it works only inside
    ''' Calcular_Ventas, which holds that connection open. Parameters are matched to strDatos by
    ''' name.
    ''' </summary>
    Private Sub Actualiza_datos2(ByVal ParamArray prmDatos() As SqlClient.SqlParameter)
        Try
            cmdDatos = New SqlClient.SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.Parameters.AddRange(prmDatos)
            cmdDatos.ExecuteNonQuery()
        Catch e As Exception
            MessageBox.Show(e.Message)
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub
    Private Sub Validar_CarpetaTrfIar()

        ' On a 64-bit processor architecture the helper files are taken from the x86 Program Files
        ' folder.
        strPF = System.Environment.GetEnvironmentVariable("processor_architecture")
        If strPF = "AMD64" Then
            strPF = System.Environment.GetEnvironmentVariable("programfiles(x86)")
        Else
            strPF = System.Environment.GetEnvironmentVariable("programfiles")
        End If
        ' The transfer folder is created if absent, and each of the two helper files is copied
        ' from the installed interface folder only when it is not already there.
        If System.IO.Directory.Exists(strPathOrder) = False Then
            System.IO.Directory.CreateDirectory(strPathOrder)
        End If
        If Dir(strPathOrder + "\SNC_Export.exe") = "" Then
            str1 = strPF + strDirSie + "\interfase Pdv\SNC_Export.exe"
            str2 = strPathOrder + "\SNC_Export.exe"
            FileCopy(str1, str2)
        End If
        If Dir(strPathOrder + "\posb") = "" Then
            str1 = strPF + strDirSie + "\interfase Pdv\posb"
            str2 = strPathOrder + "\posb"
            FileCopy(str1, str2)
        End If

    End Sub
    ''' <summary>
    ''' Removes quotes rather than doubling them: "a'b" becomes "ab". Blank input gives the text
    ''' NULL.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String

        If strValor.Trim = "" Then
            EliminaComillas = "NULL"
            Return EliminaComillas
            Exit Function
        End If
        EliminaComillas = Replace(strValor, "'", "")
        EliminaComillas = EliminaComillas.Trim
        Return EliminaComillas

    End Function
    ''' <summary>
    ''' Runs strDatos on cnnBDOpe, opening and closing it within the call; errors are reported
    ''' through Err.
    ''' </summary>
    Private Sub Actualiza_datosOpe()

        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlClient.SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, _
                                "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Sets aCto, aDif and aPor for every loaded sale row from its recipe's unit cost. The recipe
    ''' and ingredient connections are opened once here and used by Leer_Rec and
    ''' Calcular_CostoUnitarioReceta on every pass.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()

        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()
        For intI = 0 To davCdx.Count - 1
            Try
                ' Rows are taken from the table by position while the loop bound comes from the
                ' view. The two agree only while the view is unfiltered and unsorted, which holds
                ' when this runs right after Exhibe_Cdx and before Ejecuta_Proceso.
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                ' The recipe key is "5" followed by the PLU, so PLU 00123 gives recipe key 500123;
                ' the same key selects the ingredients in vwCdx.
                strClaveRec = "5" & dr1("aPlu")
                decCan = dr1("aCan")
                decVta = dr1("aImp")
                Leer_Rec()
                ' The unit-cost routine adds to these fields instead of assigning them, so they
                ' must be zeroed for each row.
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0
                Calcular_CostoUnitarioReceta()

                ' Unit cost 34.9 and quantity 2 with amount 100 give cost 69.8 and difference
                ' 30.2.
                dr1("aCto") = decCtoUni * decCan
                dr1("aDif") = decVta - (decCtoUni * decCan)
                ' This percentage uses the gross amount aImp; Calcular_Porcentajes, which runs
                ' afterwards, recomputes aPor from aNet.
                If dr1("aImp") = 0 Then
                    dr1("aPor") = 0
                Else
                    dr1("aPor") = dr1("aCto") / dr1("aImp") * 100
                End If
            Catch e As Exception
                MessageBox.Show(e.Message.ToString)
            End Try
        Next
        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()
        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()
    End Sub
    ''' <summary>
    ''' Reads the recipe header on the already open cnnBDOpeRec. Columns 10 to 13 give the
    ''' maintenance percentage, sale price and two cost percentages; each value that cannot be read
    ''' falls back to 0.
    ''' </summary>
    Private Sub Leer_Rec()
        Try
            bolExisteRec = False
            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = @Cve"
            cmdRec = New SqlClient.SqlCommand(strRec, cnnBDOpeRec)
            cmdRec.Parameters.AddWithValue("@Cve", PreparaPrm(strClaveRec))
            dapRec.SelectCommand = New SqlClient.SqlCommand(strRec, cnnBDOpeRec)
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
        Catch e As Exception
            MessageBox.Show(e.Message.ToString)
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            darRec.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Prices one unit of the recipe in strClaveRec by summing its ingredients from vwCdx on the
    ''' open cnnBDOpeCdxPru, then adding the overhead percentages.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()
        Try
            '----------------------------------------------------------------------------------------
            ' Costo por insumo 
            '----------------------------------------------------------------------------------------
            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = @Cve"
            dapCdxPru.SelectCommand = New SqlClient.SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            dapCdxPru.SelectCommand.Parameters.AddWithValue("@Cve", PreparaPrm(strClaveRec))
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
                            ' A missing or null waste percentage counts as 0.
                            decPde = dr2("aPde")
                        Catch ex As Exception
                            decPde = 0
                        End Try
                        ' Ingredients whose key starts with "4" are priced through
                        ' claseCostoBasico and divided by the conversion factor from OpeBas.
                        ' Volume 2, waste 10, basic cost 30 and factor 3 give 2 × 1.1 × 10 = 22.
                        If Mid(dr2("aIns"), 1, 1) = "4" Then
                            strClaveBas = dr2("aIns")
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            ' Preset to 1 so that a missing OpeBas row or an unreadable factor
                            ' leaves the cost undivided.
                            decFr = 1
                            Leer_decFr()
                            decCto = dr2("aVol") * (1 + (decPde / 100)) * (decCtoBas / decFr)
                            ' Only keys starting with "4" reach this branch, so the cost always
                            ' lands in decCtoMap here.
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
                                ' Other ingredients use their own unit price aPan: volume 2, waste
                                ' 10 and price 5 give 2 × 1.1 × 5 = 11. An error in this
                                ' calculation skips the ingredient silently.
                                decCto = dr2("aVol") * (1 + (decPde / 100)) * dr2("aPan")
                                ' The first digit of the ingredient key picks the bucket: 0, 1 and
                                ' 4 go to decCtoMap, 2 to decCtoMao and 3 to decCtoEqu. Any other
                                ' digit adds nothing.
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

                    Catch e As Exception
                        MessageBox.Show(e.Message.ToString)
                    End Try
                Next
                ' With map 22, mao 10, equ 0, decPmi 5, modDecUsoHer 2 and modDecInd 10:
                ' maintenance 0.5, tool use 0.2, indirect 2.2, so the unit cost is 34.9.
                decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                decmanInt = decCtoMao * (decPmi / 100)
                decUsoHer = decCtoMao * (modDecUsoHer / 100)
                decCtoInd = decCtoMap * (modDecInd / 100)
                decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decmanInt + decUsoHer + decCtoInd
            End If

        Catch e As Exception
            MessageBox.Show(e.Message.ToString)
        Finally
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()

        End Try

    End Sub
    ''' <summary>
    ''' Reads the conversion factor of the basic ingredient strClaveBas from column 9 of OpeBas,
    ''' using its own open and close of cnnBDOpe.
    ''' </summary>
    Private Sub Leer_decFr()

        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = @Cve"
            cmdBas = New SqlClient.SqlCommand(strBas, cnnBDOpe)
            cmdBas.Parameters.AddWithValue("@Cve", PreparaPrm(strClaveBas))
            dapBas.SelectCommand = New SqlClient.SqlCommand(strBas, cnnBDOpe)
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
        Catch e As Exception
            MessageBox.Show(e.Message.ToString)
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the OpeIar row for strClave on the connection Calcular_Ventas holds open, taking
    ''' the warehouse from column 3. The warehouse is "001" when the row is missing or the column
    ''' cannot be read.
    ''' </summary>
    Private Sub Leer_TabRef()
        Try
            strNumAlm = "001"

            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = @Cve"
            cmdIar = New SqlClient.SqlCommand(strIar, cnnBDOpeIar)
            cmdIar.Parameters.AddWithValue("@Cve", PreparaPrm(strClave))
            dapIar.SelectCommand = New SqlClient.SqlCommand(strIar, cnnBDOpeIar)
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
        Catch e As Exception
            MessageBox.Show(e.Message.ToString)
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()
        End Try

    End Sub
    Private Sub Calcular_Ventas()
        '----------------------------------------------------------------------------------
        ' Lee las ventas del archivo order1.que y las acumula por plu en la BD
        '----------------------------------------------------------------------------------

        Calcular_registrosOrder1()
        ' If Order1.que could not be read, nothing is deleted and OpeVta keeps its previous
        ' contents.
        If bolError = True Then
            Exit Sub
        End If

        ' OpeVta is rebuilt from scratch on every run. The delete has to come before cnnBDOpe is
        ' opened below, because Actualiza_datosOpe opens and closes that same connection itself.
        Borrar_Ventas()

        ' Changes the process's current directory to the transfer folder.
        ChDir(strPathOrder)

        Try
            ' cnnBDOpe carries the OpeVta writes from Actualiza_datos2, cnnBDOpePlu the OpeVta
            ' reads from Leer_PluVta, and cnnBDOpeIar the OpeIar reads from Leer_TabRef; all three
            ' stay open for the whole file.
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()
            '-----------------------------------------------------------------------------------------------
            'Lee el archivo order1.que
            '-----------------------------------------------------------------------------------------------
            FileOpen(3, strPathOrder + "\" + strOrder1, OpenMode.Input)
            intI = 0
            decTotVta = 0
            decTotPlu = 0
            Do While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                ' A line is used only if character 9 is "1", character 30 is not "V" and character
                ' 31 is not "9"; all other lines are skipped.
                If Mid(strLinea, 9, 1) = "1" Then
                    If Mid(strLinea, 30, 1) <> "V" AndAlso Mid(strLinea, 31, 1) <> "9" Then

                        strNumPlu = Mid(strLinea, 31, 5)
                        ' Any error inside one line is swallowed, so a bad line drops only that
                        ' sale and reading continues.
                        Try

                            Try
                                strLocal = Mid(strLinea, 111, 1)
                            Catch ex As Exception
                                strLocal = "1"
                            End Try
                            ' Mid past the end of a short line returns an empty string, which
                            ' sorts below "1", so short lines and anything outside "1" to "9"
                            ' count as local 1.
                            If strLocal < "1" Or strLocal > "9" Then
                                strLocal = "1"
                            End If

                            Try
                                strTPos = Mid(strLinea, 17, 2)
                            Catch ex As Exception
                                strTPos = "1"
                            End Try
                            ' This is a string comparison: a terminal such as "12", or a
                            ' one-character value such as "1", falls outside "01" to "09" and
                            ' becomes "05".
                            If strTPos < "01" Or strTPos > "09" Then
                                strTPos = "05"
                            End If

                            ' When character 66 is a period the quantity is the eight characters
                            ' from 61; otherwise it is the single digit at 29. Val returns 0 for
                            ' text that is not numeric.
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
                            ' The amount is the eight characters from 70; Val reads the leading
                            ' number and gives 0 for blank text.
                            decSubVta = Val(Mid(strLinea, 70, 8))

                            ' A line marked "m" at 80 is recorded only if it is also marked "m" at
                            ' 45; unmarked lines are always recorded.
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

        ' Resets the cursor once the whole file has been processed.
        Cursor.Current = Cursors.Default

    End Sub
    Private Sub Crear_PluVta()

        ' The OpeVta key is terminal plus PLU, so terminal "03" and PLU "00123" give "0300123";
        ' strClave gets the same value for the OpeIar lookup.
        strCve = strTPos + strNumPlu
        strClave = strTPos + strNumPlu
        Leer_TabRef()
        ' Zeroed before the read so that a PLU not yet in OpeVta starts from nothing. Existing
        ' quantity 2 and amount 50 plus a line of 1 and 25 are written back as 3 and 75.
        decTotPlu = 0
        decTotVta = 0
        Leer_PluVta()
        decTotPlu = decTotPlu + decSubPlu
        decTotVta = decTotVta + decSubVta
        Grabar_PluVta()

    End Sub
    Private Sub Borrar_Ventas()
        Try
            strOpe = "DELETE FROM OpeVta"

            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            '---------------------------------------------------------------------------
            ' El código hace posible que el registro se pueda borrar físicamente
            '---------------------------------------------------------------------------
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch e As Exception
            MessageBox.Show(e.Message)
        End Try
    End Sub
    Private Sub Calcular_registrosOrder1()
        ' Counts the lines of Order1.que into intReg and intMax and keeps characters 41 to 46 of
        ' the first line for the date. bolError tells Calcular_Ventas to stop.
        intReg = 0
        strFecVta = ""
        bolError = False
        Try
            FileOpen(1, strPathOrder + "\" + strOrder1, OpenMode.Input)

            Do While Not EOF(1)
                strLinea = LineInput(1)
                If intReg = 0 Then
                    strFecVta = Mid(strLinea, 41, 6)
                End If
                intReg = intReg + 1
            Loop
        Catch ex As Exception
            bolError = True
            MessageBox.Show(ex.Message)
        Finally
            FileClose(1)
        End Try

        intMax = intReg

        Try
            ' The first line carries the date as six characters: month in 1-2, day in 3-4, year in
            ' 5-6. If the date is missing or short, or building it throws, today is used instead.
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
    ''' Reads the current quantity and amount, columns 5 and 6, of OpeVta row strCve on the open
    ''' cnnBDOpePlu. bolExistePlu then tells Grabar_PluVta whether to update or insert.
    ''' </summary>
    Private Sub Leer_PluVta()
        Try
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = @Cve"
            cmdPlu = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Cve", PreparaPrm(strCve))
            dapPlu.SelectCommand = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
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
        Catch e As Exception
            MessageBox.Show(e.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
        End Try
    End Sub
    Private Sub Grabar_PluVta()
        Try
            ' An existing row has its quantity and amount replaced with the merged totals;
            ' otherwise a new row is inserted.
            If bolExistePlu = True Then
                strCdc = "UPDATE OpeVta SET OpeVta_Can = @Can" _
                        + " ,OpeVta_Imp = @Imp" _
                        + " WHERE OpeVta_Cve = @Cve"
                dapCdc.UpdateCommand = New SqlClient.SqlCommand(strCdc, cnnBDOpe)

                strDatos = strCdc

                Actualiza_datos2(New SqlClient.SqlParameter("@Can", decTotPlu), _
                                 New SqlClient.SqlParameter("@Imp", decTotVta), _
                                 New SqlClient.SqlParameter("@Cve", PreparaPrm(strCve)))
            Else
                ' The insert lists no columns, so these eight values must match the column order
                ' of OpeVta: key, terminal, PLU, local, warehouse, quantity, amount and location
                ' number.
                strCdc = "INSERT INTO OpeVta VALUES (@Cve,@TPos,@NumPlu," + _
                "@Local,@NumAlm," + _
                "@Can,@Imp," + _
                "@NumLoc)"
                dapCdc.InsertCommand = New SqlClient.SqlCommand(strCdc, cnnBDOpe)

                strDatos = strCdc

                Actualiza_datos2(New SqlClient.SqlParameter("@Cve", PreparaPrm(strCve)), _
                                 New SqlClient.SqlParameter("@TPos", PreparaPrm(strTPos)), _
                                 New SqlClient.SqlParameter("@NumPlu", PreparaPrm(strNumPlu)), _
                                 New SqlClient.SqlParameter("@Local", PreparaPrm(strLocal)), _
                                 New SqlClient.SqlParameter("@NumAlm", PreparaPrm(strNumAlm)), _
                                 New SqlClient.SqlParameter("@Can", decTotPlu), _
                                 New SqlClient.SqlParameter("@Imp", decTotVta), _
                                 New SqlClient.SqlParameter("@NumLoc", PreparaPrm(modNumLoc)))
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the sale date as a DateTime from column 68 of OpePrm row strClavePrm. It stays as
    ''' today when the row is missing or the column cannot be read.
    ''' </summary>
    Private Sub Leer_FechaVta2()

        Try
            datFecVta = Today.Date
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = @Cve"
            cmdOpe = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            cmdOpe.Parameters.AddWithValue("@Cve", PreparaPrm(strClavePrm))
            dapOpe.SelectCommand = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader()
            If darOpe.HasRows Then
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
            If darOpe IsNot Nothing Then
                darOpe.Close()
            End If
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Loads vwVnc into datVnc for Exhibe_totales, which sums its aImp column.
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
    ''' Loads vwAju into datAju for Exhibe_totales, which sums its aImp column.
    ''' </summary>
    Private Sub Leer_Aju()
        Try
            dasAju.Clear()
            cnnBDOpeAju.ConnectionString = modstrcnnBDOpe
            cnnBDOpeAju.Open()
            strAju = "SELECT * FROM vwAju"
            dapAju.SelectCommand = New SqlClient.SqlCommand(strAju, cnnBDOpeAju)
            dasAju = New DataSet
            dapAju.Fill(dasAju, "tabAju")
            datAju = dasAju.Tables("tabAju")
            If Not dasAju Is Nothing Then
                davAju = New DataView
                davAju = dasAju.Tables("tabAju").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapAju.Dispose()
            dasAju.Dispose()
            cnnBDOpeAju.Close()
            cnnBDOpeAju.Dispose()
        End Try
    End Sub
    Private Sub Calcular_Porcentajes()
        '--------------------------------------------------------------------------------
        ' Recorre todos los registros y calcula el porcentaje de costo
        '--------------------------------------------------------------------------------
        For intJ = 0 To davCdx.Count - 1
            Try
                Try
                    decNet = davCdx(intJ)("aNet")
                    Try
                        decCto = davCdx(intJ)("aCto")
                    Catch ex As Exception
                        decCto = 0
                    End Try
                    ' Rows with zero or negative net get 0. Net 80 and cost 20 give 25, or 75 when
                    ' character 167 of modVecCom is "1". A missing cost counts as 0.
                    If decNet <= 0 Then
                        decPor = 0
                    Else
                        decPor = (decCto / decNet) * 100
                        If Mid(modVecCom, 167, 1) = "1" Then
                            decPor = 100 - decPor
                        End If
                    End If
                    ' Writes through the view into the table row, so the grid and the report show
                    ' the new value.
                    davCdx(intJ)("aPor") = decPor
                Catch ex As Exception
                    MessageBox.Show(ex.Message.ToString)
                End Try
            Catch e As Exception
                MessageBox.Show(e.Message.ToString)
            End Try
        Next
    End Sub
    Private Sub Imprimir_reporte()
        '-----------------------------------------------------------------------------
        'Inicializa las variables
        '-----------------------------------------------------------------------------
        Cursor.Current = Cursors.WaitCursor
        ' The report form reads everything it prints from these module fields, so they must be set
        ' before the dialog opens.
        modRep = 5
        modFecVta = "Venta del día: " + datFecVta.ToShortDateString
        modFiltros = ""
        ' modFiltros starts with the location number and name joined by a space, so it is never
        ' empty here and each filter is appended after a comma: "01 A,  003 B".
        modFiltros = modNumLoc + " " + modNomLoc

        If txtLoc.Text <> "" Then
            If modFiltros = "" Then
                modFiltros = txtLoc.Text + " " + lblLoc.Text.Trim
            Else
                modFiltros = modFiltros + ",  " + txtLoc.Text + " " + lblLoc.Text.Trim
            End If
        End If
        If txtPlu.Text <> "" Then
            If modFiltros = "" Then
                modFiltros = txtPlu.Text + " " + lblPlu.Text.Trim
            Else
                modFiltros = modFiltros + ",  " + txtPlu.Text + " " + lblPlu.Text.Trim
            End If
        End If
        If txtAlm.Text <> "" Then
            If modFiltros = "" Then
                modFiltros = txtAlm.Text + " " + lblAlm.Text.Trim
            Else
                modFiltros = modFiltros + ",  " + txtAlm.Text + " " + lblAlm.Text.Trim
            End If
        End If

        modAju = lblAju.Text
        mTipRep = "0"
        modPorc = decTotPor
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc

        ' The view is passed as is, so the report shows only the rows the current filter leaves.
        modDataView = davCdx
        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If
        Dim frmFrm As New frmIar_ImpReportes
        frmFrm.ShowDialog()

        ' Records in the security log that the report was issued.
        strTipo = "R"
        strActividad = "Reporte: Venta de Plus por Localización."
        Registra_seguridad()

        Cursor.Current = Cursors.Default
        txtPlu.Focus()
    End Sub
    ''' <summary>
    ''' Clears every filter box, reloads the view and recomputes the totals.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click

        Cursor.Current = Cursors.WaitCursor
        Inicializar_camposTxt()
        strCdx = "SELECT * FROM vwVtaLoc ORDER BY aLoc, aPlu"
        Exhibe_Cdx()
        Exhibe_totales()

        Cursor.Current = Cursors.Default
        txtPlu.Focus()

    End Sub

    ''' <summary>
    ''' The order matters: the sales table is rebuilt first, then the view is reloaded unfiltered so
    ''' Calcular_CostoDeVenta's row positions line up, then percentages are derived from aNet, and
    ''' only then is the filter applied again before totalling.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click

        Calcular_Ventas()
        strCdx = "SELECT * FROM vwVtaLoc ORDER BY aLoc, aPlu"
        Exhibe_Cdx()
        Calcular_CostoDeVenta()
        Calcular_Porcentajes()
        Ejecuta_Proceso()
        Exhibe_totales()

    End Sub

    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click

        Cursor.Current = Cursors.WaitCursor
        modRep = 5
        modFecVta = "Venta del día: " + datFecVta.ToShortDateString
        modFiltros = ""
        modFiltros = modNumLoc + " " + modNomLoc

        If txtLoc.Text <> "" Then
            If modFiltros = "" Then
                modFiltros = txtLoc.Text + " " + lblLoc.Text.Trim
            Else
                modFiltros = modFiltros + ",  " + txtLoc.Text + " " + lblLoc.Text.Trim
            End If
        End If
        If txtPlu.Text <> "" Then
            If modFiltros = "" Then
                modFiltros = txtPlu.Text + " " + lblPlu.Text.Trim
            Else
                modFiltros = modFiltros + ",  " + txtPlu.Text + " " + lblPlu.Text.Trim
            End If
        End If
        If txtAlm.Text <> "" Then
            If modFiltros = "" Then
                modFiltros = txtAlm.Text + " " + lblAlm.Text.Trim
            Else
                modFiltros = modFiltros + ",  " + txtAlm.Text + " " + lblAlm.Text.Trim
            End If
        End If

        modAju = lblAju.Text
        mTipRep = "0"
        modPorc = decTotPor
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc

        decAjuNet = 0
        decAjuBru = 0
        ' A separate table copy, so adjusted values can be written for the report without changing
        ' the rows bound to the grid. It keeps the view's row order, so index intI matches in
        ' both.
        Dim davImp As DataView = davCdx.ToTable().DefaultView
        For intI = 0 To davCdx.Count - 1
            Try
                decAju = davCdx(intI)("aAju")
            Catch ex As Exception
                decAju = 0
            End Try
            ' Only positive adjustments are counted; all of them are summed gross into decAjuBru.
            If decAju > 0 Then
                decAjuBru = decAjuBru + decAju

                ' When character 174 of modVecCom is "1", the adjustment is taken net of the row's
                ' tax rate: aAju 116 with aIva 16 and aNet 100 gives rate 0.16 and 116 / 1.16 =
                ' 100. A zero net throws and leaves the adjustment unchanged.
                If Mid(modVecCom, 174, 1) = "1" Then
                    Try
                        decIva = davCdx(intI)("aIva")
                    Catch ex As Exception
                        decIva = 0
                    End Try
                    Try
                        decNet = davCdx(intI)("aNet")
                    Catch ex As Exception
                        decNet = 0
                    End Try

                    Try
                        decPor = decIva / decNet
                    Catch ex As Exception
                        decPor = 0
                    End Try
                    If decPor > 0 Then
                        decAju = decAju / (1 + decPor)
                        davImp(intI)("aAju") = decAju
                        decAjuNet = decAjuNet + decAju
                    End If
                End If
            End If
        Next
        ' The report receives the gross adjustment total, replacing the label text assigned
        ' earlier, together with the copied view.
        modAju = decAjuBru
        modDataView = davImp
        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If
        Dim frmFrm As New frmIar_ImpReportes
        frmFrm.ShowDialog()

        strTipo = "R"
        strActividad = "Reporte: Venta de Plus por Localización."
        Registra_seguridad()

        Cursor.Current = Cursors.Default
        txtPlu.Focus()
    End Sub

End Class
End Namespace
