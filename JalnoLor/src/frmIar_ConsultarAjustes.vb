' Shows the rows of the vwAju view in a grid, lets the user narrow them to one POS terminal, and
' totals amount, quantity and cost for the visible rows. The Calcular button rebuilds the OpeVta
' sales table from the fixed-width Order1.que file, reloads the view, then works out each row's
' recipe cost, difference and cost percentage in memory from OpeRec, vwCdx and OpeBas. Methods
' pass data through form-level fields rather than arguments: a caller sets strings such as strCdx,
' strClaveRec, strCve or strDatos, and the results land in fields such as davCdx, decPmi or
' decTotPlu. Some helpers open and close their own connection while others expect the caller to
' have opened it, so the call order inside Calcular_Ventas and Calcular_CostoDeVenta matters.
' Double-clicking a row hands its terminal and PLU back through module variables and closes the
' form.
Imports System.Data.SqlClient
Namespace JalnoLor
Public Class frmIar_ConsultarAjustes

    Private claExhibeLogo As New claseExhibeLogo
    ''' <summary>
    ''' One connection per area. Each loader assigns modstrcnnBDOpe to its connection before opening
    ''' it, so every area talks to the same database.
    ''' </summary>
    Private cnnBDOpe As New SqlClient.SqlConnection
    Private cnnBDOpePos As New SqlClient.SqlConnection
    Private cnnBDOpeLoc As New SqlClient.SqlConnection
    Private cnnBDOpePlu As New SqlClient.SqlConnection
    Private cnnBDOpeRec As New SqlClient.SqlConnection
    Private cnnBDOpeBas As New SqlClient.SqlConnection
    Private cnnBDOpePlus As New SqlClient.SqlConnection
    Private cnnBDOpeAlm As New SqlClient.SqlConnection
    Private cnnBDOpeIar As New SqlClient.SqlConnection
    Private cnnBDOpeCdx As New SqlClient.SqlConnection
    Private cnnBDOpeCdc As New SqlClient.SqlConnection
    Private cnnBDOpeCdxPru As New SqlClient.SqlConnection
    ''' <summary>
    ''' Each area prefix has its own set of adapter, command, reader, dataset, query string, view
    ''' and table fields. The loaders below replace these objects on every call instead of reusing
    ''' them.
    ''' </summary>
    Private dapPos As New SqlDataAdapter
    Private cmdPos As New SqlClient.SqlCommand
    Private darPos As SqlClient.SqlDataReader
    Private dasPos As New DataSet
    Private strPos As String
    Private davPos As New DataView
    Private datPos As New DataTable
    Private dapLoc As New SqlDataAdapter
    Private cmdLoc As New SqlClient.SqlCommand
    Private darLoc As SqlClient.SqlDataReader
    Private dasLoc As New DataSet
    Private strLoc As String
    Private davLoc As New DataView
    Private datLoc As New DataTable
    Private dapCdc As New SqlDataAdapter
    Private cmdCdc As New SqlClient.SqlCommand
    Private darCdc As SqlClient.SqlDataReader
    Private dasCdc As New DataSet
    Private strCdc As String
    Private davCdc As New DataView
    Private datCdc As New DataTable
    Private dapRec As New SqlClient.SqlDataAdapter
    Private dasRec As New DataSet
    Private cmdRec As New SqlClient.SqlCommand
    Private strRec As String
    Private davRec As New DataView
    Private datRec As New DataTable
    Private darRec As SqlDataReader
    Private dapBas As New SqlClient.SqlDataAdapter
    Private dasBas As New DataSet
    Private cmdBas As New SqlClient.SqlCommand
    Private darBas As SqlClient.SqlDataReader
    Private strBas As String
    Private davBas As New DataView
    Private datBas As New DataTable
    Private dapPlu As New SqlClient.SqlDataAdapter
    Private cmdPlu As New SqlClient.SqlCommand
    Private darPlu As SqlClient.SqlDataReader
    Private dasPlu As New DataSet
    Private strPlu As String
    Private davPlu As New DataView
    Private datPlu As New DataTable
    Private dapPlus As New SqlClient.SqlDataAdapter
    Private cmdPlus As New SqlClient.SqlCommand
    Private darPlus As SqlClient.SqlDataReader
    Private dasPlus As New DataSet
    Private strPlus As String
    Private davPlus As New DataView
    Private datPlus As New DataTable
    Private dapAlm As New SqlClient.SqlDataAdapter
    Private cmdAlm As New SqlClient.SqlCommand
    Private darAlm As SqlClient.SqlDataReader
    Private dasAlm As New DataSet
    Private strAlm As String
    Private davAlm As New DataView
    Private datAlm As New DataTable
    Private dapIar As New SqlClient.SqlDataAdapter
    Private cmdIar As New SqlClient.SqlCommand
    Private darIar As SqlClient.SqlDataReader
    Private dasIar As New DataSet
    Private strIar As String
    Private davIar As New DataView
    Private datIar As New DataTable
    Private dapCdx As New SqlClient.SqlDataAdapter
    Private cmdCdx As New SqlClient.SqlCommand
    Private darCdx As SqlClient.SqlDataReader
    Private dasCdx As New DataSet
    Private strCdx As String
    Private davCdx As New DataView
    Private datCdx As New DataTable
    Private dapCdxPru As New SqlClient.SqlDataAdapter
    Private cmdCdxPru As New SqlClient.SqlCommand
    Private darCdxPru As SqlClient.SqlDataReader
    Private dasCdxPru As New DataSet
    Private strCdxPru As String
    Private davCdxPru As New DataView
    Private datCdxPru As New DataTable
    Private dapOpe As New SqlClient.SqlDataAdapter
    Private dasOpe As New DataSet
    Private darOpe As SqlClient.SqlDataReader
    Private cmdOpe As New SqlClient.SqlCommand
    Private davOpe As New DataView
    Private strOpe As String
    Private strDatos As String
    Private cmdDatos As New SqlClient.SqlCommand
    Private claCtoBas As New claseCostoBasico
    ''' <summary>
    ''' Row cursors: dr1 walks the rows of the grid's dataset and dr2 walks a recipe's ingredient
    ''' rows during the cost calculation.
    ''' </summary>
    Private dr1 As DataRow
    Private dr2 As DataRow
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
    Private strPosX As String
    Private strPluX As String
    Private strAlmX As String
    Private strCveX As String
    Private strLocal As String
    Private strFilT As String      'filtro para todos
    Private strFilC As String      'filtro para completos
    Private strFilS As String      'filtro para incompletos 
    Private MsgErr(10) As String
    Private intI As Integer
    Private intJ As Integer
    Private intCve As Integer
    ''' <summary>
    ''' Mid(CurDir(), 1, 2) keeps only the drive part of the current directory, so a current
    ''' directory on drive C: gives C:\TrfIar for the sale file and the POS-B marker.
    ''' </summary>
    Private strPathOrder As String = Mid(CurDir(), 1, 2) & "\TrfIar"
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
    Private intK As Integer
    Private intLinea As Integer
    Private intReg As Integer
    Private intMax As Integer
    Private strPF As String
    Private strPathWget As String
    Private str1 As String
    Private str2 As String
    Private strPathCalc As String
    Private strDirSie As String = "\Soluciones Demo"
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
    Private intRec As Integer
    Private bolExisteRec As Boolean
    Private strClavePos As String
    Private strTPos As String
    Private strCve As String
    Private strNumAlm As String
    Private strFecVta As String
    Private strTip As String
    Private strPrm As String
    ''' <summary>
    ''' Key of the single OpePrm parameter row that Leer_FechaVta2 reads the sale date from.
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
    Private claRegSeg As New claseRegistraSeguridad

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Checks that a sale is installed, loads and totals vwAju, reads the sale date for the
    ''' caption, then sizes the form and applies the logo. Exhibe_Cdx must run before the grid is
    ''' resized, because the resize works on the grid held in mGrd.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Clearing the shared modClavePos makes an empty value after mnuConPos's dialog mean that
        ' no terminal was picked.
        modClavePos = ""
        strPos = ""
        Msg_Error()
        ' When mMet is 0 and the flag at position 137 of modVecCom is not "1", the sale counts as
        ' installed only if the POS-B file exists under strPathOrder. mMet 1 and a set flag skip
        ' the file check.
        Select Case mMet
            Case 0
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If Dir(strPathOrder & "\POS-B", FileAttribute.Normal) = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." & Chr(13) & Chr(13) & "Instale la Venta.", "Venta, no instalada", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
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
        ' Report-only mode hides the button that rebuilds sales and costs, so this form only
        ' displays the stored rows.
        If modStaRep = 1 Then
            CalcularToolStripButton.Visible = False
        End If
        strCdx = "SELECT * FROM vwAju ORDER BY aPlu"
        Exhibe_Cdx()
        Exhibe_totales()
        Inicializar_camposTxt()
        Leer_FechaVta2()
        grdCdx.CaptionText = "VENTA  DE  PLUS  NO  CONSIDERADAS,    DEL  DIA  " & datFecVta.ToShortDateString
        lblFecVta.Text = datFecVta.ToShortDateString
        Dim clase_LogoSierra As claseLogoSierra
        Dim clase As New claseResizeForm
        clase.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdCdx
        clase.ResizeGrid()
        Me.CenterToScreen()
        clase_LogoSierra = New claseLogoSierra
        clase_LogoSierra.clase_ExhibeLogo()
        ' The logo and icon are optional. Any failure to assign them is swallowed so that the form
        ' still opens.
        Try
            PicLogo.Image = clase_LogoSierra.clase_picLogo1c
        Catch xe As Exception
        End Try
        Try
            Me.Icon = clase_LogoSierra.clase_icon
        Catch xe As Exception
        End Try
        txtPos.Focus()

    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub

    ''' <summary>
    ''' The lookup runs only once the typed or padded text reaches the box's MaxLength. A shorter
    ''' entry gives no feedback until it is padded by txtPos_KeyDown.
    ''' </summary>
    Private Sub txtPos_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPos.TextChanged

        If Len(txtPos.Text) = txtPos.MaxLength Then
            Leer_Pos()
            ' A known terminal filters the grid and recomputes the totals. An unknown one leaves
            ' the previous filter in place and only shows the error marker.
            If bolExistePos Then
                Procesa_grid()
                ErrorProv.SetError(txtPos, "")
                txtPos.Focus()
            Else
                ErrorProv.SetError(txtPos, "No existe terminal pos")
                txtPos.Focus()
            End If
        End If

    End Sub

    Private Sub txtPos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPos.KeyDown

        ' Enter or Down left-pads a single digit to two, so "5" becomes "05". The change raises
        ' TextChanged, which runs the lookup when the length then equals MaxLength. Two-character
        ' text is left as it is, because StrDup(0, ...) is empty.
        If e.KeyCode = System.Windows.Forms.Keys.Enter Or e.KeyCode = System.Windows.Forms.Keys.Down Then
            If Len(txtPos.Text) <> 0 Then
                txtPos.Text = StrDup(2 - Len(txtPos.Text), "0") & txtPos.Text
            Else
                txtPos.Focus()
            End If
        End If

    End Sub

    Private Sub txtPos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPos.KeyPress

        ' Enter, Tab and Escape are swallowed so they cause no beep or focus change. Other keys
        ' pass only if they are digits or control characters such as Backspace.
        If e.KeyChar = Chr(Keys.Enter) Or e.KeyChar = Chr(Keys.Tab) Or e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
        Else
            If Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) = True Then
            Else
                e.Handled = True
            End If
        End If

    End Sub

    Private Sub txtPos_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPos.KeyUp

        If e.KeyCode = System.Windows.Forms.Keys.Up Or e.KeyCode = System.Windows.Forms.Keys.Escape Then
            txtPos.Focus()
        End If

    End Sub

    Private Sub mnuConPos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuConPos.Click

        ' The picker dialog hands its choice back through modClavePos. Putting the choice into
        ' txtPos fires TextChanged, so the terminal is looked up and the grid filtered without a
        ' further step.
        Dim frm As New frmIar_ConsultarTerminalesPos
        frm.ShowDialog()
        If modClavePos = "" Then
            txtPos.Focus()
        Else
            txtPos.Text = modClavePos
            txtPos.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Applies the terminal filter, rebinds the grid to the filtered view and refreshes the totals,
    ''' which are computed only over the rows that pass the filter.
    ''' </summary>
    Private Sub Procesa_grid()

        Ejecuta_Proceso()
        grdCdx.DataSource = davCdx
        Exhibe_totales()

    End Sub

    ''' <summary>
    ''' Builds a DataView RowFilter on aPos from the terminal box. Empty text leaves strFiltro as
    ''' "", which shows every row. For input 05 the filter is (aPos = '05').
    ''' </summary>
    Private Sub Ejecuta_Proceso()

        strFilPos = "(aPos = " & PreparaStr(txtPos.Text) & ")"
        strFilC = ("(aSta = " & PreparaStr(1) & ")")
        strFilS = ("(aSta <> " & PreparaStr(1) & ")")
        strFiltro = ""
        If txtPos.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilPos
            Else
                strFiltro = strFiltro & " AND " & strFilPos
            End If
        End If
        davCdx.RowFilter = strFiltro

    End Sub

    ''' <summary>
    ''' Totals amount (aImp), quantity (aCan) and cost (aCto) over the rows visible in davCdx. It
    ''' moves the grid's current row to each index, so the selection ends on the last row. aCto is
    ''' added only when the column exists and the cell is not null, which before Calcular runs
    ''' usually leaves the cost at 0.
    ''' </summary>
    Private Sub Calcular_decTotImp()

        intReg = CInt(davCdx.Count.ToString)
        decSubImp = 0
        decTotImp = 0
        decTotCto = 0
        decTotPlus = 0
        If davCdx.Count > 0 Then
            For intI = 1 To intReg
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = CDec(davCdx.Item(grdCdx.CurrentRowIndex)("aImp"))
                decPlus = CDec(davCdx.Item(grdCdx.CurrentRowIndex)("aCan"))
                decTotImp = decTotImp + decSubImp
                If davCdx.Table.Columns.Contains("aCto") AndAlso Not IsDBNull(davCdx.Item(grdCdx.CurrentRowIndex)("aCto")) Then
                    decTotCto = decTotCto + CDec(davCdx.Item(grdCdx.CurrentRowIndex)("aCto"))
                End If
                decTotPlus = decTotPlus + decPlus
            Next
        End If
        ' Difference is amount minus cost, and the percentage is cost over amount. For amount 200
        ' and cost 50 this gives a difference of 150 and 25%. A zero amount gives 0% rather than a
        ' division error.
        decTotDif = decTotImp - decTotCto
        If decTotImp = 0 Then
            decTotPor = 0
        Else
            decTotPor = (decTotCto / decTotImp) * 100
        End If

    End Sub
    ''' <summary>
    ''' Clears the terminal entry, its name label and its error marker. Clearing txtPos also raises
    ''' TextChanged, but an empty text never reaches MaxLength, so no lookup follows.
    ''' </summary>
    Private Sub Inicializar_camposTxt()

        txtPos.Text = ""
        lblPos.Text = ""
        ErrorProv.SetError(txtPos, "")

    End Sub

    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click

        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If

    End Sub

    ''' <summary>
    ''' Double-click returns the clicked row's terminal and PLU through modClavePos and modClavePlu,
    ''' then closes, so the caller reads those module variables after the dialog returns.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick

        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If

    End Sub

    Private Sub Asigna_campos()

        modClavePos = davCdx.Item(grdCdx.CurrentRowIndex)("aPos").ToString.Trim
        modClavePlu = davCdx.Item(grdCdx.CurrentRowIndex)("aPlu").ToString.Trim

    End Sub

    ''' <summary>
    ''' Looks up the typed terminal in OpePos. bolExistePos is True only when a row is read. The
    ''' name in column 1 goes to lblPos, and a non-string or null name is ignored while the terminal
    ''' still counts as found. The connection is opened and disposed within this call.
    ''' </summary>
    Private Sub Leer_Pos()

        Try
            bolExistePos = False
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            cnnBDOpePos.Open()
            strPos = "SELECT * FROM OpePos " & _
                     "WHERE OpePos_Cve = @Cve"
            cmdPos = New SqlClient.SqlCommand(strPos, cnnBDOpePos)
            cmdPos.Parameters.AddWithValue("@Cve", ValorParametro(txtPos.Text))
            dapPos.SelectCommand = New SqlClient.SqlCommand(strPos, cnnBDOpePos)
            darPos = cmdPos.ExecuteReader()
            If darPos.HasRows Then
                If darPos.Read Then
                    Try
                        lblPos.Text = darPos.GetString(1).Trim
                    Catch ex As Exception
                    End Try
                    bolExistePos = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdPos.Dispose()
            dapPos.Dispose()
            If Not darPos Is Nothing Then darPos.Close()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Refills the dataset from whatever query is in strCdx and binds the grid to the table's
    ''' default view, which drops any earlier RowFilter. The Imprimir button is enabled only when at
    ''' least one row came back.
    ''' </summary>
    Private Sub Exhibe_Cdx()

        Try
            dasCdx.Clear()
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()
            dapCdx.SelectCommand = New SqlClient.SqlCommand(strCdx, cnnBDOpeCdx)
            ' A fresh DataSet is created on every load, so the dasCdx.Clear above only empties the
            ' previous instance. Rows that Calcular_CostoDeVenta edits live in this new instance.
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
            ImprimirToolStripButton1.Enabled = True
        Else
            ImprimirToolStripButton1.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Recomputes the totals and writes the visible row count, the amount with two decimals and the
    ''' quantity with no decimals to the labels. For example, 1234.5 shows as 1,234.50.
    ''' </summary>
    Private Sub Exhibe_totales()

        Calcular_decTotImp()
        lblTot.Text = davCdx.Count.ToString
        lblImp.Text = Format(decTotImp, "#,##0.00")
        lblCan.Text = Format(decTotPlus, "#,##0")

    End Sub

    ''' <summary>
    ''' Loads whatever query the caller put in strPlus into davPlus, using the same open, fill and
    ''' dispose pattern as Exhibe_Cdx but without touching the grid.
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
    ''' Loads every row of vwPos into davPos on a connection it opens and disposes itself.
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
    ''' Fills slots 0 to 7 of the eleven-slot message array. The validators index these slots
    ''' directly, so the slot numbers must stay stable.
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
    ''' Rejects an empty description or one that starts with a space, setting the error marker with
    ''' message slot 0. A valid text clears the marker.
    ''' </summary>
    Private Function ValidaDesc() As Boolean

        If txtDesc.Text = "" Or Len(txtDesc.Text) = 0 Or Mid(txtDesc.Text, 1, 1) = " " Then
            Beep()
            ErrorProv.SetError(txtDesc, MsgErr(0))
            Return False
        End If
        ErrorProv.SetError(txtDesc, "")
        Return True

    End Function

    ''' <summary>
    ''' Turns a value into a SQL literal for text that is concatenated into a query or filter. Blank
    ''' input becomes the bare word NULL. Otherwise single quotes are doubled and the trimmed value
    ''' is wrapped in quotes, so a'b becomes 'a''b'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String

        If strValor.Trim = "" Then
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            Return "'" & strValor.Trim & "'"
        End If

    End Function

    ''' <summary>
    ''' Value used for SqlParameter values. Nothing or blank text becomes DBNull.Value, so the
    ''' parameter sends SQL NULL; other text is sent trimmed.
    ''' </summary>
    Private Function ValorParametro(ByVal strValor As String) As Object

        If strValor Is Nothing OrElse strValor.Trim = "" Then
            Return DBNull.Value
        Else
            Return strValor.Trim
        End If

    End Function

    ''' <summary>
    ''' Shows the prompt chosen by intMensaje. Case 1 stores the Yes/No answer in Respuesta for the
    ''' caller to test, case 2 is only a warning, and any other value shows nothing.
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
    ''' Runs an unfiltered DELETE that empties OpeIar2 through Actualiza_datosOpe, which opens and
    ''' closes cnnBDOpe itself.
    ''' </summary>
    Private Sub Borrar_TabRefTot()

        Try
            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub Actualiza_datos2(ByVal ParamArray objValores() As Object)

        Try
            cmdDatos = New SqlClient.SqlCommand(strDatos, cnnBDOpe)
            For intP As Integer = 0 To objValores.Length - 1
                cmdDatos.Parameters.AddWithValue("@p" & intP, objValores(intP))
            Next
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            cmdDatos.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Unlike PreparaStr, this removes single quotes instead of escaping them and adds no
    ''' surrounding quotes. Blank input still becomes the word NULL.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String

        If strValor.Trim = "" Then
            Return "NULL"
        Else
            Return Replace(strValor, "'", "").Trim
        End If

    End Function

    ''' <summary>
    ''' Executes strDatos on cnnBDOpe, opening and then closing the connection within the call. It
    ''' must therefore run while cnnBDOpe is closed, which is why Borrar_Ventas is called before
    ''' Calcular_Ventas opens that connection.
    ''' </summary>
    Private Sub Actualiza_datosOpe()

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
    ''' For each loaded row, builds the recipe key by prefixing "5" to the PLU, reads the recipe's
    ''' percentages, and writes cost, difference and percentage back into the in-memory row. Both
    ''' connections stay open for the whole loop, because Leer_Rec and Calcular_CostoUnitarioReceta
    ''' expect them open. A failing row shows its error and the loop moves on.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()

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
                ' The cost accumulators must be zeroed for each row, because
                ' Calcular_CostoUnitarioReceta adds into them instead of resetting them.
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0
                Calcular_CostoUnitarioReceta()
                ' For aCan 3, a unit cost of 12.50 and aImp 100, this gives aCto 37.50, aDif 62.50
                ' and aPor 37.5. A zero aImp stores 0% so there is no division by zero.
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
    ''' Reads the recipe row for strClaveRec on the already-open cnnBDOpeRec. Columns 10 to 13 fill
    ''' decPmi, decPreVta, decPorCto1 and decPorCto2, each falling back to 0 when the value is null
    ''' or not decimal. When no row is found, the fields keep their previous values. Only the reader
    ''' is closed, so the connection stays open for the next row.
    ''' </summary>
    Private Sub Leer_Rec()

        Try
            bolExisteRec = False
            strRec = "SELECT * FROM OpeRec " & _
                     "WHERE OpeRec_Cve = @Cve"
            cmdRec = New SqlClient.SqlCommand(strRec, cnnBDOpeRec)
            cmdRec.Parameters.AddWithValue("@Cve", ValorParametro(strClaveRec))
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
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            If Not darRec Is Nothing Then darRec.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Sums the cost of every ingredient row for strClaveRec in vwCdx into three groups chosen by
    ''' the first character of aIns, then adds overheads to get decCtoUni. It runs on the
    ''' already-open cnnBDOpeCdxPru.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()

        Try
            strCdxPru = "SELECT * FROM vwCdx " & _
                  "WHERE aCve = @Cve"
            dapCdxPru.SelectCommand = New SqlClient.SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            dapCdxPru.SelectCommand.Parameters.AddWithValue("@Cve", ValorParametro(strClaveRec))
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
                            ' aPde is a waste percentage that inflates the quantity. A missing or
                            ' non-numeric value counts as no waste.
                            decPde = dr2("aPde")
                        Catch ex As Exception
                            decPde = 0
                        End Try
                        ' An ingredient whose key starts with "4" is priced through
                        ' claseCostoBasico and divided by its factor from OpeBas. Because this
                        ' branch only runs for "4", its Select always adds to decCtoMap.
                        If Mid(dr2("aIns"), 1, 1) = "4" Then
                            strClaveBas = dr2("aIns")
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            decFr = 1
                            Leer_decFr()
                            ' For aVol 2, aPde 10, a basic cost of 30 and a factor of 3, the cost
                            ' is 2 × 1.10 × 10 = 22. decFr is reset to 1 first, so a missing
                            ' OpeBas row leaves the cost undivided.
                            decCto = dr2("aVol") * (1 + (decPde / 100)) * (decCtoBas / decFr)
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
                                ' Other ingredients use their unit price aPan. For aVol 2, aPde 10
                                ' and aPan 5, the cost is 2 × 1.10 × 5 = 11. Keys starting with 0
                                ' or 1 go to decCtoMap, 2 to decCtoMao and 3 to decCtoEqu, and any
                                ' other leading digit is added to no group. A failure here
                                ' silently skips the ingredient.
                                decCto = dr2("aVol") * (1 + (decPde / 100)) * dr2("aPan")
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
                ' Overheads are percentages: decPmi from the recipe applies to the decCtoMao
                ' group, modDecUsoHer also applies to decCtoMao, and modDecInd applies to
                ' decCtoMap. With decCtoMap 20, decCtoMao 10, decCtoEqu 0 and rates of 5, 2 and
                ' 10, the unit cost is 20 + 10 + 0 + 0.5 + 0.2 + 2 = 32.7.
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
    ''' Reads the divisor for a basic ingredient from column 9 of its OpeBas row. A null or
    ''' non-decimal value gives 1. This helper opens and disposes cnnBDOpe itself on every call,
    ''' which happens once per basic ingredient.
    ''' </summary>
    Private Sub Leer_decFr()

        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strBas = "SELECT * FROM OpeBas " & _
                      "WHERE OpeBas_Cve = @Cve"
            cmdBas = New SqlClient.SqlCommand(strBas, cnnBDOpe)
            cmdBas.Parameters.AddWithValue("@Cve", ValorParametro(strClaveBas))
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
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            If Not darBas Is Nothing Then darBas.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Finds the warehouse number for strClave in column 3 of OpeIar, on cnnBDOpeIar that
    ''' Calcular_Ventas keeps open. It defaults to "001" when there is no row or the value cannot be
    ''' read as a string.
    ''' </summary>
    Private Sub Leer_TabRef()

        Try
            strNumAlm = "001"
            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar " & _
                     "WHERE OpeIar_Cve = @Cve"
            cmdIar = New SqlClient.SqlCommand(strIar, cnnBDOpeIar)
            cmdIar.Parameters.AddWithValue("@Cve", ValorParametro(strClave))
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
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            If Not darIar Is Nothing Then darIar.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds OpeVta from Order1.que. It empties the table, counts the lines and takes the sale
    ''' date from the first line, then reads each qualifying line and adds its quantity and amount
    ''' into the row for its terminal and PLU. The order matters: Borrar_Ventas must run before
    ''' cnnBDOpe is opened here, because it opens that connection itself. A missing file stops the
    ''' method before anything is deleted.
    ''' </summary>
    Private Sub Calcular_Ventas()

        If Not System.IO.File.Exists(strPathOrder & "\" & strOrder1) Then
            MessageBox.Show("No existe el archivo de venta.", "Venta, no instalada", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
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
            Do While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                ' Only lines with "1" at column 9, no "V" at column 30 and no "9" at column 31 are
                ' taken. The PLU number is columns 31 to 35.
                If Mid(strLinea, 9, 1) = "1" Then
                    If Mid(strLinea, 30, 1) <> "V" Then
                        If Mid(strLinea, 31, 1) <> "9" Then
                            strNumPlu = Mid(strLinea, 31, 5)
                            Try
                                Try
                                    ' Mid returns "" for a line shorter than 111 characters. The
                                    ' string range check then turns "", letters and "0" into local
                                    ' "1".
                                    strLocal = Mid(strLinea, 111, 1)
                                Catch ex As Exception
                                    strLocal = "1"
                                End Try
                                If strLocal < "1" Or strLocal > "9" Then strLocal = "1"
                                Try
                                    ' The terminal code is columns 17 and 18. Anything outside the
                                    ' string range "01" to "09", such as "10", "0A" or a blank, is
                                    ' replaced by "05".
                                    strTPos = Mid(strLinea, 17, 2)
                                Catch ex As Exception
                                    strTPos = "1"
                                End Try
                                If strTPos < "01" Or strTPos > "09" Then strTPos = "05"
                                ' A "." at column 66 marks a decimal quantity in columns 61 to 68.
                                ' Otherwise the quantity is the single digit at column 29. Val
                                ' reads leading numeric text and gives 0 for text that is not
                                ' numeric.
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
                                decSubVta = Val(Mid(strLinea, 70, 8))
                                ' A line with "m" at column 80 is stored only when column 45 is
                                ' also "m". Lines without that mark are always stored. Any error
                                ' while handling a line skips just that line.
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
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub


    ''' <summary>
    ''' Adds one file line into the OpeVta row keyed by terminal plus PLU. For terminal "05" and PLU
    ''' "01234" the key is "0501234". Existing totals are read back first, so two lines of 2 and 3
    ''' units for the same key end as 5. A new key starts from 0.
    ''' </summary>
    Private Sub Crear_PluVta()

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
    ''' Empties OpeVta so the file is loaded from scratch and totals are not added onto an earlier
    ''' run.
    ''' </summary>
    Private Sub Borrar_Ventas()

        Try
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Counts the lines of Order1.que into intReg and intMax and keeps columns 41 to 46 of the
    ''' first line as the sale date. A file that cannot be read leaves the count at the lines read
    ''' so far.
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
                intReg = intReg + 1
            Loop
        Catch ex As Exception
        Finally
            FileClose(1)
        End Try
        intMax = intReg
        Try
            ' The six digits are read as month, day and two-digit year. DateSerial maps years 00
            ' to 29 to 2000 to 2029. Non-digit text, a 00 month or day, or an invalid date falls
            ' back to today.
            If Not strFecVta Like "######" OrElse Mid(strFecVta, 1, 2) = "00" OrElse Mid(strFecVta, 3, 2) = "00" Then
                datFecVta = Today
            Else
                datFecVta = DateSerial(CInt(Val(Mid(strFecVta, 5, 2))), CInt(Val(Mid(strFecVta, 1, 2))), CInt(Val(Mid(strFecVta, 3, 2))))
            End If
        Catch ex As Exception
            datFecVta = Today
        End Try

    End Sub

    ''' <summary>
    ''' Reads the running quantity and amount for strCve from columns 5 and 6 of OpeVta on the
    ''' already-open cnnBDOpePlu. bolExistePlu decides whether Grabar_PluVta updates or inserts.
    ''' </summary>
    Private Sub Leer_PluVta()

        Try
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta " & _
                    "WHERE OpeVta_Cve = @Cve"
            cmdPlu = New SqlClient.SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Cve", ValorParametro(strCve))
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
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            If Not darPlu Is Nothing Then darPlu.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Writes the accumulated totals. An existing key gets an UPDATE. A new key gets an INSERT of
    ''' eight positional values: key, terminal, PLU, local, warehouse, quantity, amount and
    ''' modNumLoc, which must match the column order of OpeVta. The decimal totals are sent as
    ''' strings through ValorParametro.
    ''' </summary>
    Private Sub Grabar_PluVta()

        Try
            If bolExistePlu = True Then
                strCdc = "UPDATE OpeVta SET" & _
                " OpeVta_Can = @p0 ," & _
                "OpeVta_Imp = @p1 WHERE OpeVta_Cve = @p2"
                dapCdc.UpdateCommand = New SqlClient.SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2(ValorParametro(CStr(decTotPlu)), ValorParametro(CStr(decTotVta)), ValorParametro(strCve))
            Else
                strCdc = "INSERT INTO OpeVta VALUES (" & _
                "@p0," & _
                "@p1," & _
                "@p2," & _
                "@p3," & _
                "@p4," & _
                "@p5," & _
                "@p6," & _
                "@p7)"
                dapCdc.InsertCommand = New SqlClient.SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2(ValorParametro(strCve), _
                                 ValorParametro(strTPos), _
                                 ValorParametro(strNumPlu), _
                                 ValorParametro(strLocal), _
                                 ValorParametro(strNumAlm), _
                                 ValorParametro(CStr(decTotPlu)), _
                                 ValorParametro(CStr(decTotVta)), _
                                 ValorParametro(modNumLoc))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Takes the displayed sale date from column 68 of the OpePrm row keyed by strClavePrm. It uses
    ''' today when there is no row or the value is not a date.
    ''' </summary>
    Private Sub Leer_FechaVta2()

        Try
            datFecVta = Today.Date
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm " & _
                          "WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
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
            If Not darOpe Is Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Clears the terminal entry, reloads vwAju unfiltered and refreshes the totals, with a wait
    ''' cursor while the query runs.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Inicializar_camposTxt()
        strCdx = "SELECT * FROM vwAju ORDER BY aPlu"
        Exhibe_Cdx()
        Exhibe_totales()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        txtPos.Focus()

    End Sub

    ''' <summary>
    ''' The steps run in this order on purpose: rebuild OpeVta from the file, reload the grid's
    ''' rows, compute costs into those rows, apply the terminal filter, then total. Computing costs
    ''' before the reload would write into rows that the reload then discards.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click

        Calcular_Ventas()
        strCdx = "SELECT * FROM vwAju ORDER BY aPlu"
        Exhibe_Cdx()
        Calcular_CostoDeVenta()
        Ejecuta_Proceso()
        Exhibe_totales()

    End Sub

    ''' <summary>
    ''' Passes the report number, sale date, location and terminal filter text, cost percentage and
    ''' the filtered view to the report form through module variables, then records the action with
    ''' type "R" once the report dialog closes.
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        modRep = 16
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If txtPos.Text <> "" Then
            modFiltros = modFiltros & "  " & txtPos.Text & " " & lblPos.Text.Trim & ","
        End If
        modPorc = decTotPor
        modDataView = davCdx
        Dim frm As New frmIar_ImpReportes
        frm.ShowDialog()
        strTipo = "R"
        strActividad = "Reporte: Cortesias y descuentos."
        Registra_seguridad()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        txtPos.Focus()

    End Sub

End Class
End Namespace
