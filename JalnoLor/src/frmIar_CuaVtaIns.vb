' Shows one day's ingredient quantification, stored in OpeCua, in a grid that can be filtered by
' an ingredient key prefix and shown in analysis or purchase units. The Calculate button rebuilds
' OpeCua. Cargar_Vta loads the sales from vwVta. Cuantifica_Vta empties OpeCua, then runs
' Cuantifica_Receta for each sale. Cuantifica_Receta expands the sale's recipe from vwCdx;
' base-recipe lines go through Cuantifica_Basico, and every ingredient is read, added to and
' updated or inserted through Leer_InsumoCuant, Modifica_InsumoCuant and Alta_InsumoCuant. These
' steps pass their data only through form fields (intR, strClavePos, decCanRec, decPorDsp, decFar,
' decCanA, bolExisteIns, parDatos), so they must run in this order. The display side reloads
' vwCuaInsIns into davCdx, applies the prefix filter, and sums aImp for the totals.
Imports System.Data.SqlClient
Imports System.Threading.Thread
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Namespace JalnoLor
Public Class frmIar_CuaVtaIns
    Private claExhibeLogo As New claseExhibeLogo
    ''' <summary>
    ''' Each read or write sets ConnectionString from modstrcnnBDOpe before Open, because the
    ''' Finally blocks close and dispose these same connection objects after every use.
    ''' </summary>
    Private cnnBDOpe As New SqlConnection
    Private cnnBDOpePos As New SqlConnection
    'Caso manejado desde Pdv
    Private cnnBDOpeInsC As New SqlConnection
    Private cnnBDOpeVta As New SqlConnection
    Private cnnBDOpeLoc As New SqlConnection
    Private cnnBDOpePlu As New SqlConnection
    Private cnnBDOpeRec As New SqlConnection
    Private cnnBDOpeBas As New SqlConnection
    Private cnnBDOpePlus As New SqlConnection
    Private cnnBDOpeAlm As New SqlConnection
    Private cnnBDOpeIar As New SqlConnection
    Private cnnBDOpeCdx As New SqlConnection
    Private cnnBDOpeCdc As New SqlConnection
    Private cnnBDOpeCdxPru As New SqlConnection
    Private cnnBDOpeInsRec As New SqlConnection
    Private cnnBDOpeInsBas As New SqlConnection
    Private davInsRec As New DataView
    Private dapInsRec As New SqlDataAdapter
    Private dasInsRec As New DataSet
    Private datInsRec As New DataTable
    Private strInsRec As String
    Private cmdInsRec As New SqlCommand
    Private darInsRec As SqlDataReader
    Private davInsBas As New DataView
    Private dapInsBas As New SqlDataAdapter
    Private dasInsBas As New DataSet
    Private datInsBas As New DataTable
    Private strInsBas As String
    Private cmdInsBas As New SqlCommand
    Private darInsBas As SqlDataReader
    Private davInsC As New DataView
    Private davInsCA As New DataView
    Private dapInsC As New SqlDataAdapter
    Private dasInsC As New DataSet
    Private datInsC As New DataTable
    Private strInsC As String
    Private cmdInsC As New SqlCommand
    Private darInsC As SqlDataReader
    Private dapPos As New SqlDataAdapter
    Private cmdPos As New SqlCommand
    Private darPos As SqlDataReader
    Private dasPos As New DataSet
    Private strPos As String
    Private davPos As New DataView
    Private datPos As New DataTable
    Private dapVta As New SqlDataAdapter
    Private cmdVta As New SqlCommand
    Private darVta As SqlDataReader
    Private dasVta As New DataSet
    Private strVta As String
    Private davVta As New DataView
    Private datVta As New DataTable
    Private dapLoc As New SqlDataAdapter
    Private cmdLoc As New SqlCommand
    Private darLoc As SqlDataReader
    Private dasLoc As New DataSet
    Private strLoc As String
    Private davLoc As New DataView
    Private datLoc As New DataTable
    Private dapCua As New SqlDataAdapter
    Private strCua As String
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
    Private dasCdx As New DataSet
    Private strCdx As String
    Private davCdx As New DataView
    Private datCdx As New DataTable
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
    Private strDatos As String
    Private cmdDatos As New SqlCommand
    ''' <summary>
    ''' Filled by Modifica_InsumoCuant and Alta_InsumoCuant just before Actualiza_datos.
    ''' Actualiza_datos attaches the list to its command and then clears it, so each statement
    ''' starts with an empty list.
    ''' </summary>
    Private parDatos As New List(Of SqlParameter)
    Private claCtoBas As New claseCostoBasico
    Private dr1 As DataRow
    Private dr2 As DataRow
    Private dr3 As DataRow
    Private dr4 As DataRow
    Private dr5 As DataRow
    Private bolExisteSel As Boolean
    Private intMensaje As Int32
    Private Respuesta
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
    ''' Msg_Error fills indexes 0 to 7; ValidaDesc uses index 0.
    ''' </summary>
    Private MsgErr(10) As String
    Private intI As Int32
    Private intJ As Int32
    Private intCve As Int32
    ''' <summary>
    ''' The first two characters of the current directory, normally the drive and colon, followed by
    ''' "\TrfIar"; for a current directory of D:\Apps this gives D:\TrfIar. Load looks for the POS-B
    ''' file there.
    ''' </summary>
    Private strPathOrder As String = Mid(CurDir(), 1, 2) + "\" + "TrfIar"
    Private strOrder1 As String = "Order1.que"
    Private bolExistePosb As Boolean
    Private strPluToCsv As String = "PLUtoCSV.csv"
    Private proLoc As New Process
    Private strLinea As String
    Private strNumPlu As String
    Private strNomPlu As String
    Private strNcoPlu As String
    Private decPr1Plu As Decimal
    Private decPr2Plu As Decimal
    Private decPr3Plu As Decimal
    Private intK As Int32
    Private intLinea As Int32
    Private intReg As Int32
    Private intMax As Int32
    Private strPF As String
    Private strPathWget As String
    Private str1 As String
    Private str2 As String
    Private strPathCalc As String
    Private strDirSie As String = "\Programas Ejemplo"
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
    Private intRec As Int32
    Private intR As Int32
    Private bolExisteRec As Boolean
    Private strClavePos As String
    Private strTPos As String
    Private strCve As String
    Private strNumAlm As String
    Private strFecVta As String
    Private strTip As String
    Private strPrm As String
    ''' <summary>
    ''' Key of the OpePrm row that Leer_FechaVta2 reads the sales date from.
    ''' </summary>
    Private strClavePrm As String = "0001"
    ''' <summary>
    ''' Sales date set by Leer_FechaVta2. It is used in the grid caption, the date label and the
    ''' report header.
    ''' </summary>
    Private datFecVta As Date
    Private intLoc As Int32
    Private intHor As Int32
    Private intKB As Int32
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
    ''' <summary>
    ''' Divisor for base-recipe quantities, read from column 9 of OpeBas by Leer_Bas; it defaults to
    ''' 1.
    ''' </summary>
    Private decFar As Decimal
    ''' <summary>
    ''' Quantity already stored in OpeCua for the current key, loaded by Leer_InsumoCuant before it
    ''' is added to.
    ''' </summary>
    Private decCanA As Decimal
    Private decFco As Decimal
    Private strClaveIns As String
    Private strCveInsC As String
    Private strCvePos As String
    Private strClaveLoc As String
    Private strClaveAlm As String
    Private bolExisteIns As Boolean
    Private claRegSeg As New claseRegistraSeguridad

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Under mMet 0, when character 137 of modVecCom is not "1", the form checks for a POS-B file.
    ''' It records the result in bolExistePosb and only warns; the grid still loads afterwards.
    ''' Under mMet 1 the check is skipped.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        modClavePos = ""
        strPos = ""
        Msg_Error()
        Select Case mMet
            Case 0  'Mantenimiento
                'Verficar la versión completa
                If Mid(modVecCom, 137, 1) <> "1" Then   ' NO lleva módulo de PosB
                    ' Dir returns an empty string when no normal file named POS-B exists in
                    ' strPathOrder.
                    If Dir(strPathOrder & "\" + "POS-B", FileAttribute.Normal) = "" Then   ' No existe POS-B - Instalarlo
                        MessageBox.Show("No existe ninguna Venta instalada." & vbCr + vbCr & _
                        "Instale la Venta.", "Venta, no instalada", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bolExistePosb = False
                    Else ' Existe - Continuar 
                        bolExistePosb = True
                    End If
                Else
                    bolExistePosb = True
                End If
            Case 1  ' Seguridad
                bolExistePosb = True
        End Select
        ' With modStaRep = 1 the Calculate button is hidden, so OpeCua cannot be rebuilt from this
        ' form and only the stored quantification is shown.
        If modStaRep = 1 Then
            'ocultar botones usados para cambiar de status
            CalcularToolStripButton.Visible = False
        End If

        ' Loads the stored quantification first, so that Exhibe_totales and Inicializar_camposTxt
        ' work on a filled davCdx.
        strCdx = "SELECT * FROM vwCuaInsIns ORDER BY aIns"
        Exhibe_Cdx()
        Exhibe_totales()
        Inicializar_camposTxt()

        ' The date must be read before the caption and label are built. Otherwise datFecVta still
        ' holds the default Date value.
        Leer_FechaVta2()
        'Exhibir mensaje del grid
        grdCdx.CaptionText = "INSUMOS CUANTIFICADOS  en  unidad  de  análisis,    DEL  DIA  " & datFecVta.ToShortDateString
        lblFecVta.Text = datFecVta.ToShortDateString
        'Ajusta controles al área de trabajo 
        Dim clase1 As New claseResizeForm
        clase1.ResizeForm(Me, mWidht, mHeight)
        'Mandar el control a ajustar
        mGrd = grdCdx  'pasar el arreglo
        'Mandar ajustar controles.
        clase1.ResizeGrid()
        'Posicionamiento en la pantalla
        Me.CenterToScreen()

        Dim claLogo As New claseLogoSierra

        claLogo.clase_ExhibeLogo()
        ' A failure while loading the logo or the icon is ignored, so the form still opens without
        ' them.
        Try
            Me.PicLogo.Image = claLogo.clase_picLogo1c
        Catch ex As Exception

        End Try
        Try
            Me.Icon = claLogo.clase_icon
        Catch ex As Exception

        End Try

        txtPlu.Focus()
    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    End Sub

    ''' <summary>
    ''' Every change to the key, typed or set from code, refilters the grid by prefix and recomputes
    ''' the totals.
    ''' </summary>
    Private Sub txtPlu_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPlu.TextChanged
        Procesa_grid()
    End Sub

    ''' <summary>
    ''' Enter or Down checks the typed key against OpeIns. When it is found, lblPlu shows column 1
    ''' of that row and the error is cleared. When it is not found, the label keeps its previous
    ''' text and the error icon is shown.
    ''' </summary>
    Private Sub txtPlu_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            Leer_Ins()
            If bolExisteIns = True Then
                Procesa_grid()
                ErrorProv.SetError(txtPlu, "")
                txtPlu.Focus()
            Else
                ErrorProv.SetError(txtPlu, "No existe el insumo")
                txtPlu.Focus()
            End If
            If Len(txtPlu.Text) = txtPlu.MaxLength Then      'one more key will raise KeyChar event and ovwrite what in there at cursor position 
                txtPlu.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enter, Tab and Escape are swallowed. All other keys pass only if they are digits or control
    ''' characters such as Backspace, so keys can contain only digits.
    ''' </summary>
    Private Sub txtPlu_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPlu.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then         ' Prevent the annoying beep 
            e.Handled = True
        ElseIf e.KeyChar = Chr(Keys.Tab) Then
            e.Handled = True
        ElseIf e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
        Else
            ' Process all other KeyChar events. 
            If Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) = True Then
            Else
                e.Handled = True
            End If
        End If
    End Sub
    Private Sub txtPlu_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPlu.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtPlu.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Opens the ingredient lookup with modTip = 1 and reads the chosen key from modClaveIns.
    ''' Assigning txtPlu.Text fires TextChanged, so the grid is filtered before Leer_Ins validates
    ''' the key.
    ''' </summary>
    Private Sub mnuPlu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPlu.Click
        modTip = 1
        Dim forma As New frmIar_ConsultarInsumos
        forma.ShowDialog()
        If modClaveIns = "" Then   ' No hay nada seleccionado
            txtPlu.Focus()
        Else    'Hay una selección
            txtPlu.Text = modClaveIns
            Leer_Ins()
            If bolExisteIns = True Then
                ErrorProv.SetError(txtPlu, "")
                txtPlu.Focus()
            Else
                ErrorProv.SetError(txtPlu, "No existe el insumo")
                txtPlu.Focus()
            End If
        End If
        If Len(txtPlu.Text) = txtPlu.MaxLength Then      'one more key will raise KeyChar event and ovwrite what in there at cursor position 
            txtPlu.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Refilters and recomputes totals in the same way as the key text box.
    ''' </summary>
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
    ''' Ejecuta_Proceso sets the RowFilter on davCdx. Then the view is rebound and the totals are
    ''' recomputed when the grid has a current row.
    ''' </summary>
    Private Sub Procesa_grid()
        Ejecuta_Proceso()
        grdCdx.DataSource = davCdx
        ' With no rows left after filtering, the totals are recalculated to zero.
        If grdCdx.CurrentRowIndex <> -1 Or davCdx.Count = 0 Then
            Exhibe_totales()
        End If
    End Sub
    ''' <summary>
    ''' Builds a prefix filter from the key, for example "12" gives (aIns LIKE '12*'). An empty key
    ''' leaves the filter as "", which shows every row.
    ''' </summary>
    Private Sub Ejecuta_Proceso()
        ' PreparaStr doubles any quote and wraps the text in quotes. The * is the DataView LIKE
        ' wildcard, so the filter matches keys that start with the typed digits.
        strFilPlu = "(aIns LIKE " & PreparaStr(txtPlu.Text & "*") & ")"
        strFilC = "(aSta = " & PreparaStr(1) & ")"
        strFilS = "(aSta <> " & PreparaStr(1) & ")"
        'Configurar filtro estándar
        strFiltro = ""

        If txtPlu.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilPlu
            Else
                strFiltro = strFiltro + " AND " & strFilPlu
            End If
        End If

        davCdx.RowFilter = strFiltro
    End Sub
    ''' <summary>
    ''' Sums aImp over the rows visible in davCdx into decTotImp; for example, rows with 2.5 and
    ''' 1.25 give 3.75. decTotCto is set to 0 here and not changed, so decTotDif equals decTotImp
    ''' and decTotPor ends at 0.
    ''' </summary>
    Private Sub Calcular_decTotImp()
        intReg = davCdx.Count.ToString
        'Verificar si hay datos
        decSubImp = 0
        decTotImp = 0
        decTotCto = 0
        If davCdx.Count > 0 Then
            ' intReg holds the row count converted back from text. Rows are indexed from intI - 1,
            ' so the loop covers indexes 0 to Count - 1.
            For intI = 1 To intReg
                ' Each row is reached by moving the grid's current row, so after the loop the grid
                ' cursor stays on the last row.
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = davCdx.Item(grdCdx.CurrentRowIndex)("aImp")
                decTotImp = decTotImp + decSubImp
            Next
        End If
        decTotDif = decTotImp - decTotCto
        ' A zero total would divide by zero, so the percentage is set to 0 instead.
        If decTotImp = 0 Then
            decTotPor = 0
        Else
            decTotPor = (decTotCto / decTotImp) * 100
        End If
    End Sub
    ''' <summary>
    ''' Clearing txtPlu.Text fires TextChanged, so this also removes the grid filter and recomputes
    ''' the totals.
    ''' </summary>
    Private Sub Inicializar_camposTxt()
        txtPlu.Text = ""
        lblPlu.Text = ""
        ErrorProv.SetError(txtPlu, "")
    End Sub
    ''' <summary>
    ''' Selects the whole clicked row.
    ''' </summary>
    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If
    End Sub

    ''' <summary>
    ''' Load sets modClavePos to "", so it stays empty unless a row is double-clicked here before
    ''' the form closes.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Copies the Pos and Plu keys of the current row, trimmed, into the module fields modClavePos
    ''' and modClavePlu.
    ''' </summary>
    Private Sub Asigna_campos()
        modClavePos = davCdx.Item(grdCdx.CurrentRowIndex)("aPos").ToString.Trim
        modClavePlu = davCdx.Item(grdCdx.CurrentRowIndex)("aPlu").ToString.Trim
    End Sub
    ''' <summary>
    ''' Looks up OpePlu by the typed key. It sets bolExistePlu and shows column 1 in lblPlu when a
    ''' row is found. If column 1 cannot be read as text, the label keeps its old value but the row
    ''' still counts as found.
    ''' </summary>
    Private Sub Leer_Plu()
        Try
            bolExistePlu = False
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            'Crear el comando SELECT.
            strPlu = "SELECT * FROM OpePlu WHERE OpePlu_Plu = @Plu"
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Plu", ParametroStr(txtPlu.Text))
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader
            If darPlu.HasRows = True Then
                If darPlu.Read = True Then
                    Try
                        lblPlu.Text = darPlu.GetString(1).Trim
                    Catch exc As Exception
                    End Try
                    bolExistePlu = True
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Same lookup as Leer_Plu, against OpeIns. bolExisteIns is also set by Leer_InsumoCuant during
    ''' calculation, so its value reflects whichever of the two ran last.
    ''' </summary>
    Private Sub Leer_Ins()
        Try
            bolExisteIns = False
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            'Crear el comando SELECT.
            strPlu = "SELECT * FROM OpeIns WHERE OpeIns_Cve = @Cve"
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Cve", ParametroStr(txtPlu.Text))
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader
            If darPlu.HasRows = True Then
                If darPlu.Read = True Then
                    Try
                        lblPlu.Text = darPlu.GetString(1).Trim
                    Catch exc As Exception
                    End Try
                    bolExisteIns = True
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            If darPlu IsNot Nothing Then darPlu.Close()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Runs strCdx into a new DataSet and binds the table's DefaultView. A new view has no
    ''' RowFilter, so any key filter is lost until Procesa_grid runs again. datCdx and davCdx keep
    ''' referring to the loaded table after the DataSet is disposed; Ajustar_UnidadCompra edits that
    ''' table.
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
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try
        ' If the fill failed, davCdx is still the previous view. Printing is enabled only when the
        ' view has rows.
        If davCdx.Count > 0 Then
            ImprimirToolStripButton1.Enabled = True
            Exhibe_Unidad()
        Else
            ImprimirToolStripButton1.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Sets the unit caption to match the checkbox.
    ''' </summary>
    Private Sub Exhibe_Unidad()
        If chkCom.Checked = True Then
            lblUnidad.Text = "Unidad de Compra"
        Else
            lblUnidad.Text = "Unidad de Análisis"
        End If
    End Sub
    ''' <summary>
    ''' Shows the number of visible rows and the summed amount with four decimals; for example,
    ''' 1234.5 displays as 1,234.5000, with separators from the current culture.
    ''' </summary>
    Private Sub Exhibe_totales()
        Calcular_decTotImp()
        lblTot.Text = davCdx.Count.ToString
        lblImp.Text = Format(decTotImp, "#,##0.0000")
    End Sub
    ''' <summary>
    ''' Fills davPlus from strPlus, which must be set before the call.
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
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPlus.Dispose()
            dasPlus.Dispose()
            cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Loads vwPos into davPos, using the same fill-and-view pattern as Exhibe_Cdx.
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
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPos.Dispose()
            dasPos.Dispose()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Runs strDatos with the parameters queued in parDatos. A failure shows a message and sets
    ''' bolError, which Cuantifica_Vta checks after the delete. The parameter list is cleared even
    ''' on failure, so a failed statement does not leave parameters behind for the next one.
    ''' </summary>
    Private Sub Actualiza_datos()
        Try
            bolError = False
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.Parameters.AddRange(parDatos.ToArray)
            cmdDatos.ExecuteNonQuery()
        Catch exc As Exception
            bolError = True
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            parDatos.Clear()
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Fills the shared validation messages that ErrorProv shows.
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
    ''' Fails when the description is empty or starts with a space. It then beeps and flags the
    ''' field with MsgErr(0).
    ''' </summary>
    Private Function ValidaDesc() As Boolean

        If (txtDesc.Text = "") Or (Len(txtDesc.Text) = 0) Or (Mid(txtDesc.Text, 1, 1)) = " " Then
            Beep()
            ErrorProv.SetError(txtDesc, MsgErr(0))
            Return False
        End If
        ErrorProv.SetError(txtDesc, "")
        Return True
    End Function
    ''' <summary>
    ''' Turns text into a quoted SQL or RowFilter literal, for example ab'c becomes 'ab''c'. Blank
    ''' or space-only text gives the bare word NULL. Trimming happens after the quotes are doubled.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        End If
        strValor = Replace(strValor, "'", "''")
        Return "'" & strValor.Trim & "'"
    End Function
    ''' <summary>
    ''' Blank text becomes DBNull so the parameter is sent as SQL NULL; any other text is sent
    ''' trimmed.
    ''' </summary>
    Private Function ParametroStr(ByVal strValor As String) As Object
        If strValor.Trim = "" Then
            Return DBNull.Value
        End If
        Return strValor.Trim
    End Function
    ''' <summary>
    ''' Case 1 stores the Yes or No answer in Respuesta. Case 2 only shows a warning.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        Select Case intMensaje
            Case 1  'Mensaje de borrado
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            Case 2  'Mensjae de regsitro relacionado
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select
    End Sub
    ''' <summary>
    ''' Deletes every row of OpeIar2 through Actualiza_datosOpe. The command assigned to dapOpe only
    ''' holds the text; the statement itself runs through strDatos.
    ''' </summary>
    Private Sub Borrar_TabRefTot()
        Try
            'Borrar todas las Bases
            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Runs strDatos on cnnBDOpe without opening it, so the caller must have cnnBDOpe open. It does
    ''' not use parDatos.
    ''' </summary>
    Private Sub Actualiza_datos2()
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Removes single quotes instead of doubling them, for example a'b becomes ab. Blank input
    ''' returns the literal text NULL.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        End If
        strValor = Replace(strValor, "'", "")
        Return strValor.Trim
    End Function
    ''' <summary>
    ''' Opens cnnBDOpe and runs strDatos without parameters. It reports failures through Err but
    ''' does not set bolError.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch exc As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Looks up OpeIar by strClave on cnnBDOpeIar without opening it, so the caller must open that
    ''' connection. strNumAlm is "001" unless column 3 of the row reads as text.
    ''' </summary>
    Private Sub Leer_TabRef()
        Try
            strNumAlm = "001"
            bolExisteIar = False
            'Crear el comando SELECT.
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = @Cve"
            cmdIar = New SqlCommand(strIar, cnnBDOpeIar)
            cmdIar.Parameters.AddWithValue("@Cve", ParametroStr(strClave))
            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpeIar)
            darIar = cmdIar.ExecuteReader
            If darIar.HasRows = True Then
                If darIar.Read = True Then
                    Try
                        strNumAlm = darIar.GetString(3)
                    Catch exc As Exception
                        strNumAlm = "001"
                    End Try
                    bolExisteIar = True
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the day's sales into dasVta and davVta. dasVta is kept rather than disposed because
    ''' Cuantifica_Receta reads its rows by index.
    ''' </summary>
    Private Sub Cargar_Vta()
        Try
            cnnBDOpeVta.ConnectionString = modstrcnnBDOpe
            cnnBDOpeVta.Open()
            strVta = "SELECT * FROM vwVta "
            dapVta.SelectCommand = New SqlCommand(strVta, cnnBDOpeVta)
            dasVta = New DataSet
            dapVta.Fill(dasVta, "tabVta")
            datVta = dasVta.Tables("tabVta")
            davVta = dasVta.Tables("tabVta").DefaultView
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapVta.Dispose()
            cnnBDOpeVta.Close()
            cnnBDOpeVta.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' When there are no sales, OpeCua is not emptied and keeps the previous quantification. When
    ''' there are sales, a failed delete stops the run before anything is added to old data.
    ''' </summary>
    Private Sub Cuantifica_Vta()
        intMax = davVta.Count
        If davVta.Count > 0 Then
            Borrar_CuantVta()
            If bolError = True Then Exit Sub
            ' intR passes the row index to Cuantifica_Receta through a field. Sales that share a
            ' Pos and ingredient add up into one OpeCua row.
            For intI = 0 To davVta.Count - 1
                intR = intI
                Cuantifica_Receta()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Empties OpeCua before it is rebuilt. Actualiza_datos catches its own errors and sets
    ''' bolError, which is the flag Cuantifica_Vta checks. The command assigned to dapCua only holds
    ''' the text.
    ''' </summary>
    Private Sub Borrar_CuantVta()
        Try
            strCua = "DELETE FROM OpeCua "
            dapCua.InsertCommand = New SqlCommand(strCua, cnnBDOpe)
            strDatos = strCua
            Actualiza_datos()
        Catch exc As Exception
            bolError = True
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCua.Dispose()
        End Try
    End Sub
    Private Sub Cuantifica_Receta()
        'Funciona como el hilo de la lógica para: Car recetas,llamar al proceso de Basicos.
        'Carga la receta por la clave de venta
        'Carga los insumos de la receta
        Try
            dr1 = dasVta.Tables("tabVta").Rows(intR)
            Try
                ' The recipe key is "5" followed by the sale's Plu; for example, aPlu 0123 gives
                ' 50123.
                strClaveRec = "5" & dr1.Item("aPlu")
                strClavePos = dr1.Item("aPos")
                strClaveLoc = dr1.Item("aLoc")
                strClaveAlm = dr1.Item("aAlm")
                ' Quantity sold. It scales every recipe line, including the base-recipe lines
                ' handled in Cuantifica_Basico.
                decCanRec = dr1.Item("aCan")
                Carga_Receta()
                ' A recipe with no rows in vwCdx adds nothing for this sale.
                If datInsRec.Rows.Count = 0 Then  'La receta no tiene insumos
                Else
                    ' davInsRec is the table's unfiltered default view, so its count matches the
                    ' table rows read here by index.
                    For intK = 0 To davInsRec.Count - 1
                        dr2 = dasInsRec.Tables("tabInsRec").Rows(intK)
                        Try
                            strClaveIns = dr2.Item("aIns")
                            ' A line key that starts with 4 is a base recipe. It is expanded
                            ' through Cuantifica_Basico, which reuses decCanRec, decCanBas and
                            ' decPorDsp from here and decFar from Leer_Bas.
                            If Mid(strClaveIns, 1, 1) = "4" Then
                                'Básico
                                strClaveBas = strClaveIns
                                decCanBas = dr2.Item("aVol")
                                Try
                                    ' A null or missing aPde cannot convert to Decimal, so the
                                    ' waste percentage falls back to 0.
                                    decPorDsp = dr2.Item("aPde")
                                Catch ex As Exception
                                    decPorDsp = 0
                                End Try
                                Leer_Bas()
                                Cuantifica_Basico()
                            Else
                                'Insumo
                                decCanIns = dr2.Item("aVol")
                                decUnitIns = dr2.Item("aPan")
                                Try
                                    decPorDsp = dr2.Item("aPde")
                                Catch ex As Exception
                                    decPorDsp = 0
                                End Try
                                ' The OpeCua key is the Pos key followed by the ingredient key,
                                ' for example 01 and 1001 give 011001. The same ingredient is
                                ' therefore summed per Pos across all sales.
                                strCveInsC = strClavePos + strClaveIns
                                Leer_InsumoCuant()
                                If bolExisteIns = True Then
                                    'Update
                                    decCanIns = decCanA + (decCanRec * decCanIns * (1 + decPorDsp / 100))
                                    ' The amount is aPan times the whole accumulated quantity, not
                                    ' added to the stored amount; for example, aPan 20 gives 20 ×
                                    ' 3.65 = 73.
                                    decUnitIns = decUnitIns * decCanIns
                                    Modifica_InsumoCuant()
                                Else
                                    'Alta
                                    decCanIns = decCanRec * decCanIns * (1 + decPorDsp / 100)
                                    decUnitIns = decUnitIns * decCanIns
                                    Alta_InsumoCuant()
                                End If
                            End If
                        Catch ex As Exception
                            MessageBox.Show(ex.Message.ToString)
                        End Try
                    Next
                End If
            Catch exc As Exception
                MessageBox.Show(exc.Message.ToString)
            End Try
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Each line of the base recipe adds sold × base volume × line volume × (1 + waste/100) ÷
    ''' decFar. For example, 2 sold, base volume 0.25, aVol 4, waste 0 and decFar 2 give 1. The
    ''' waste percentage is the one from the recipe line that named the base. A line inside a base
    ''' recipe is always written as an ingredient, even if its key starts with 4.
    ''' </summary>
    Private Sub Cuantifica_Basico()
        Carga_Basico()
        If datInsBas.Rows.Count = 0 Then  'El básico no tiene insumos
        Else
            For intKB = 0 To davInsBas.Count - 1
                dr4 = dasInsBas.Tables("tabInsBas").Rows(intKB)
                Try
                    strClaveIns = dr4.Item("aIns")
                    decCanIns = dr4.Item("aVol")
                    decUnitIns = dr4.Item("aPan")
                    strCveInsC = strClavePos + strClaveIns

                    Leer_InsumoCuant()
                    If bolExisteIns = True Then
                        'Update
                        If decFar = 0 Then
                            decCanIns = decCanA
                        Else
                            decCanIns = decCanA + (decCanRec * decCanBas * decCanIns * (1 + decPorDsp / 100)) * (1 / decFar)
                        End If
                        decUnitIns = decUnitIns * decCanIns
                        Modifica_InsumoCuant()
                    Else
                        'Alta
                        If decFar = 0 Then
                            decCanIns = 0
                        Else
                            decCanIns = (decCanRec * decCanBas * decCanIns * (1 + decPorDsp / 100)) * (1 / decFar)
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
    ''' Loads the recipe lines from vwCdx for strClaveRec into dasInsRec. datInsRec and davInsRec
    ''' keep the loaded table after the DataSet is disposed.
    ''' </summary>
    Private Sub Carga_Receta()
        'Carga la receta por la clave Plu recibida
        Try
            cnnBDOpeInsRec.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsRec.Open()
            'Crear el comando SELECT.
            strInsRec = "SELECT * FROM vwCdx WHERE aCve = @Cve"
            dapInsRec.SelectCommand = New SqlCommand(strInsRec, cnnBDOpeInsRec)
            dapInsRec.SelectCommand.Parameters.AddWithValue("@Cve", ParametroStr(strClaveRec))
            dasInsRec = New DataSet
            dapInsRec.Fill(dasInsRec, "tabInsRec")
            datInsRec = dasInsRec.Tables("tabInsRec")
            If Not dasInsRec Is Nothing Then
                davInsRec = New DataView
                davInsRec = dasInsRec.Tables("tabInsRec").DefaultView
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapInsRec.Dispose()
            dasInsRec.Dispose()
            cnnBDOpeInsRec.Close()
            cnnBDOpeInsRec.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' decFar is set to 1 before the query, so a missing OpeBas row or an unreadable column 9 still
    ''' leaves a divisor of 1.
    ''' </summary>
    Private Sub Leer_Bas()
        decFar = 1
        Try
            cnnBDOpeBas.ConnectionString = modstrcnnBDOpe
            cnnBDOpeBas.Open()
            'Crear el comando SELECT.
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = @Cve"
            cmdBas = New SqlCommand(strBas, cnnBDOpeBas)
            cmdBas.Parameters.AddWithValue("@Cve", ParametroStr(strClaveBas))
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpeBas)
            darBas = cmdBas.ExecuteReader
            If darBas.HasRows = True Then
                If darBas.Read = True Then
                    Try
                        decFar = darBas.GetDecimal(9)
                    Catch exc As Exception
                        decFar = 1
                    End Try
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()
            cnnBDOpeBas.Close()
            cnnBDOpeBas.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Sets bolExisteIns when an OpeCua row exists for strCveInsC and loads its current quantity
    ''' into decCanA. Errors go to the caller, which reports them and skips the line.
    ''' </summary>
    Private Sub Leer_InsumoCuant()
        Try
            bolExisteIns = False
            cnnBDOpeInsC.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsC.Open()
            'Crear el comando SELECT.
            strInsC = "SELECT * FROM OpeCua  WHERE OpeCua_Cve = @Cve"
            cmdInsC = New SqlCommand(strInsC, cnnBDOpeInsC)
            cmdInsC.Parameters.AddWithValue("@Cve", ParametroStr(strCveInsC))
            dapInsC.SelectCommand = New SqlCommand(strInsC, cnnBDOpeInsC)
            darInsC = cmdInsC.ExecuteReader
            If darInsC.HasRows = True Then
                If darInsC.Read = True Then
                    Try
                        ' Index 5 is the sixth value written by Alta_InsumoCuant, @Can. An
                        ' unreadable value counts as 0.
                        decCanA = darInsC.GetDecimal(5)
                    Catch exc As Exception
                        decCanA = 0
                    End Try
                End If
                bolExisteIns = True
            End If
        Catch exc As Exception
            ' The error is rethrown so the line's Try in Cuantifica_Receta or Cuantifica_Basico
            ' shows it and moves on to the next line.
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
    ''' Overwrites the quantity and amount rather than adding to them, because the caller has
    ''' already added decCanA to decCanIns.
    ''' </summary>
    Private Sub Modifica_InsumoCuant()
        Try
            strInsC = "UPDATE OpeCua SET OpeCua_Can = @Can" & _
            " ,OpeCua_Imp = @Imp" & _
            " WHERE OpeCua_Cve = @Cve"
            parDatos.Add(New SqlParameter("@Can", decCanIns))
            parDatos.Add(New SqlParameter("@Imp", decUnitIns))
            parDatos.Add(New SqlParameter("@Cve", ParametroStr(strCveInsC)))
            dapInsC.UpdateCommand = New SqlCommand(strInsC, cnnBDOpe)
            strDatos = strInsC
            Actualiza_datos()
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapInsC.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The INSERT has no column list, so the values must follow OpeCua's column order: key, Pos,
    ''' ingredient, Loc, Alm, quantity, amount.
    ''' </summary>
    Private Sub Alta_InsumoCuant()
        Try
            strInsC = "INSERT INTO OpeCua VALUES (" & _
                "@Cve" & "," & _
                "@Pos" & "," & _
                "@Ins" & "," & _
                "@Loc" & "," & _
                "@Alm" & "," & _
                "@Can" & "," & _
                "@Imp" & ")"
            parDatos.Add(New SqlParameter("@Cve", ParametroStr(strCveInsC)))
            parDatos.Add(New SqlParameter("@Pos", ParametroStr(strClavePos)))
            parDatos.Add(New SqlParameter("@Ins", ParametroStr(strClaveIns)))
            parDatos.Add(New SqlParameter("@Loc", ParametroStr(strClaveLoc)))
            parDatos.Add(New SqlParameter("@Alm", ParametroStr(strClaveAlm)))
            parDatos.Add(New SqlParameter("@Can", decCanIns))
            parDatos.Add(New SqlParameter("@Imp", decUnitIns))
            dapInsC.InsertCommand = New SqlCommand(strInsC, cnnBDOpe)
            strDatos = strInsC
            Actualiza_datos()
        Catch exc As Exception
            MessageBox.Show("Error al insertar ciudad: " & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapInsC.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Loads the lines of the base recipe strClaveBas from the same vwCdx view used for recipes.
    ''' </summary>
    Private Sub Carga_Basico()
        'Carga el basico por la clave básico recibida
        Try
            cnnBDOpeInsBas.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsBas.Open()
            'Crear el comando SELECT.
            strInsBas = "SELECT * FROM vwCdx WHERE aCve = @Cve"
            dapInsBas.SelectCommand = New SqlCommand(strInsBas, cnnBDOpeInsBas)
            dapInsBas.SelectCommand.Parameters.AddWithValue("@Cve", ParametroStr(strClaveBas))
            dasInsBas = New DataSet
            dapInsBas.Fill(dasInsBas, "tabInsBas")
            datInsBas = dasInsBas.Tables("tabInsBas")
            If Not dasInsBas Is Nothing Then
                davInsBas = New DataView
                davInsBas = dasInsBas.Tables("tabInsBas").DefaultView
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapInsBas.Dispose()
            dasInsBas.Dispose()
            cnnBDOpeInsBas.Close()
            cnnBDOpeInsBas.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Converts the loaded rows to purchase units in memory only; OpeCua is not changed. For
    ''' example, aCan 12 with aFco 6 shows 2. aImp is not touched, so the totals do not change.
    ''' Unchecking the box reloads the view to return to analysis units.
    ''' </summary>
    Private Sub Ajustar_UnidadCompra()
        'Recalcular la cuantificación. Según el factor de conversión. 
        If datCdx.Rows.Count <= 0 Then
            'No hay datos
        Else
            For intK = 0 To datCdx.Rows.Count - 1
                Try
                    dr3 = datCdx.Rows(intK)
                    Try
                        strClaveIns = dr3.Item("aIns")
                        'Dividir entre el factor de conversión para ver cuánto es en unidades de compra
                        Try
                            decFco = dr3.Item("aFco")
                        Catch ex As Exception
                            decFco = 1
                        End Try
                        ' A factor of zero is treated as 1, which leaves the quantity unchanged
                        ' instead of dividing by zero.
                        If decFco = 0 Then
                            decFco = 1
                        End If
                        dr3.Item("aCan") = dr3.Item("aCan") / decFco
                        dr3.Item("aUni") = dr3.Item("aUco")
                    Catch ex As Exception
                        'No tiene unidad de compra configurada
                    End Try
                Catch exc As Exception
                    MessageBox.Show(exc.Message.ToString)
                End Try
            Next
        End If
    End Sub
    ''' <summary>
    ''' Checking the box converts the rows already loaded. Unchecking reloads from the database and
    ''' reapplies the key filter, because the reload replaces the view.
    ''' </summary>
    Private Sub chkCom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCom.CheckedChanged
        If chkCom.Checked = True Then
            grdCdx.CaptionText = "INSUMOS CUANTIFICADOS  en  unidad  de  Compra,    DEL  DIA  " & datFecVta.ToShortDateString
            Ajustar_UnidadCompra()
        Else
            grdCdx.CaptionText = "INSUMOS CUANTIFICADOS  en  unidad  de  Análisis,    DEL  DIA  " & datFecVta.ToShortDateString
            strCdx = "SELECT * FROM vwCuaInsIns ORDER BY aIns"
            Exhibe_Cdx()
            Procesa_grid()
        End If
        Exhibe_Unidad()
    End Sub
    ''' <summary>
    ''' The sales date comes from column 68 of the OpePrm row keyed strClavePrm. If the row is
    ''' missing or the column cannot be read as a date, today's date is used.
    ''' </summary>
    Private Sub Leer_FechaVta2()
        Try
            datFecVta = Today.Date
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            'Crear el comando SELECT.
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = @Cve"
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            cmdOpe.Parameters.AddWithValue("@Cve", ParametroStr(strClavePrm))
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader
            If darOpe.HasRows = True Then
                If darOpe.Read = True Then
                    Try
                        datFecVta = darOpe.GetDateTime(68)
                    Catch exc As Exception
                        datFecVta = Today.Date
                    End Try
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Clears the key before reloading, so the filter and totals are reset. The purchase-unit
    ''' conversion is applied again when the box is checked.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        Inicializar_camposTxt()
        strCdx = "SELECT * FROM vwCuaInsIns ORDER BY aIns"
        Exhibe_Cdx()
        If chkCom.Checked = True Then Ajustar_UnidadCompra()
        Exhibe_totales()
        Cursor.Current = Cursors.Default
        txtPlu.Focus()
    End Sub

    ''' <summary>
    ''' Rebuilds OpeCua from the sales, then reloads the grid in the selected unit and recomputes the
    ''' totals.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        Cargar_Vta()
        Cuantifica_Vta() 'Realiza todo el proceso
        strCdx = "SELECT * FROM vwCuaInsIns ORDER BY aIns"
        Exhibe_Cdx()
        ' The reload brings back analysis units, so the conversion is applied again. Procesa_grid
        ' then restores the key filter that the new view dropped.
        If chkCom.Checked = True Then Ajustar_UnidadCompra()
        Procesa_grid()
    End Sub

    ''' <summary>
    ''' Passes report 13, a header with the sales date, and a description of the local, unit and key
    ''' filter to the report form through module fields. davCdx is passed as shown, filtered and
    ''' converted. After the dialog closes, the action is logged as a report through
    ''' Registra_seguridad.
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        Dim forma As frmIar_ImpReportes
        Cursor.Current = Cursors.WaitCursor
        modRep = 13
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If chkCom.Checked = True Then
            modFiltros = modFiltros & " - En unidad de Compra."
        Else
            modFiltros = modFiltros & " - En unidad de Análisis."
        End If

        If txtPlu.Text <> "" Then
            modFiltros = modFiltros & "  " & txtPlu.Text & " " & lblPlu.Text.Trim & ","
        End If
        modDataView = davCdx
        forma = New frmIar_ImpReportes
        forma.ShowDialog()
        strTipo = "R"  'Reporte
        strActividad = "Reporte: Cuantifiación de insumos." & modFiltros
        Registra_seguridad()
        Cursor.Current = Cursors.Default
        txtPlu.Focus()
    End Sub

End Class
End Namespace
