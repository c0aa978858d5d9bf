' Shows a filterable list of PLU records in grdIns and lets the user pick one, handing back its
' code and name through module-level variables before the form closes. On load it fills one shared
' DataView, either from a PdvPlu query or from vwPlu depending on a flag character in modVecCom,
' and binds it to the grid. Every filter control goes through Procesa_grid, which rebuilds a
' RowFilter expression on that view and recounts the visible rows by code length. Double-click or
' the insert button copies the current row out, and the print button passes the same filtered view
' to the report form.
Namespace JalnoLor
Public Class frmIar_ConsultaPlus
    Inherits System.Windows.Forms.Form
    Dim claExhibeLogo As New claseExhibeLogo
#Region " Código generado por el Diseñador de Windows Forms "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

#End Region
    ''' <summary>
    ''' Opened, closed and disposed inside Exhibe_grid; its connection string depends on which
    ''' source branch runs.
    ''' </summary>
    Dim cnnBDOpe As New SqlClient.SqlConnection
    Dim cnnBDOpeCdxIns As New SqlClient.SqlConnection
    Dim cnnBDOpeCdx As New SqlClient.SqlConnection
    Dim dapIns As New SqlClient.SqlDataAdapter
    Dim dasIns As New DataSet
    Dim cmdIns As New SqlClient.SqlCommand
    Dim strIns As String
    ''' <summary>
    ''' Shared view: Exhibe_grid replaces it with the loaded table's DefaultView, Ejecuta_Proceso
    ''' sets its RowFilter, Calcular_totales walks it, Asigna_campos reads the current row from it
    ''' and the print button hands it to the report form.
    ''' </summary>
    Dim davIns As New DataView
    Dim datIns As New DataTable

    Dim dapCdxIns As New SqlClient.SqlDataAdapter
    Dim dasCdxIns As New DataSet
    Dim cmdCdxIns As New SqlClient.SqlCommand
    Dim strCdxIns As String
    Dim davCdxIns As New DataView
    Dim datCdxIns As New DataTable


    Dim dapGpo As New SqlClient.SqlDataAdapter
    Dim cmdGpo As New SqlClient.SqlCommand
    Dim darGpo As SqlClient.SqlDataReader
    Dim dasGpo As New DataSet
    Dim strGpo As String

    Dim claRegSeg As New claseRegistraSeguridad
    Dim dr1 As DataRow
    Dim dr2 As DataRow
    Dim intI, intJ, intReg As Integer
    Dim strGpoDes As String

    Dim strNomImg As String

    Dim strFiltro, strFilNombre, strFilTip, strFilGpo As String
    Dim strFilSel, strFilPlu, strFilMod, strFilPag, strFilCat As String
    ''' <summary>
    ''' Visible-row counts by code length, filled by Calcular_totales and copied to mSup, mCat, mSub
    ''' and mPlu.
    ''' </summary>
    Dim intSup, intCat, intSub, intPlu As Integer


    Private Sub frmPru_ConsultaInsumos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Cleared so a caller reading modClaveIns after the form closes gets an empty value unless
        ' a row was chosen.
        modClaveIns = ""
        Inicializar_filtros()
        modstrBDPdv = "BDPdv"
        ' An empty server name falls back to the local default instance before the connection
        ' string is built.
        If mSvrPdv = "" Then
            mSvrPdv = "(local)"
        End If
        ' POOLING=FALSE means each Open in Exhibe_grid creates a new physical connection.
        modstrcnnBDPdv = "Data Source=" & mSvrPdv & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=" & modstrBDPdv & ";POOLING=FALSE"
        ' Exhibe_grid replaces davIns with a freshly loaded view, so the totals counted next cover
        ' every loaded row until a filter control changes and Procesa_grid runs.
        Exhibe_grid()
        Calcular_totales()
        Tool_tips()

        modStrSort = ""
        strGpoDes = ""

        ' When modStaRep is 1 only the insert button is turned off; double-clicking a row still
        ' returns a selection.
        If modStaRep = 1 Then
            InsertarToolStripButton.Enabled = False
        End If

        Dim clase_ResizeForm As New claseResizeForm
        Call clase_ResizeForm.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdIns
        Call clase_ResizeForm.ResizeGrid()
        CenterToScreen()

        Dim clase_LogoSierra As New claseLogoSierra
        Call clase_LogoSierra.clase_ExhibeLogo()
        ' Each assignment has its own Try, so a missing logo or icon neither stops the load nor
        ' blocks the other.
        Try : PicLogo.Image = clase_LogoSierra.clase_picLogo1c : Catch ex As Exception : End Try
        Try : Me.Icon = clase_LogoSierra.clase_icon : Catch ex As Exception : End Try

        txtNombre.Focus()
    End Sub

    Private Sub txtNombre_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNombre.TextChanged
        Procesa_grid()
    End Sub

    Private Sub ctxtPluIni_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtPluIni.TextChanged
        Procesa_grid()
    End Sub
    Private Sub ctxtPluFin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtPluFin.TextChanged
        Procesa_grid()
    End Sub
    Private Sub rad1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rad1.CheckedChanged
        Procesa_grid()
    End Sub
    Private Sub rad2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rad2.CheckedChanged
        Procesa_grid()
    End Sub
    Private Sub radP1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radP1.CheckedChanged
        Procesa_grid()
    End Sub
    Private Sub radP2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radP2.CheckedChanged
        Procesa_grid()
    End Sub
    Private Sub radC1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radC1.CheckedChanged
        Procesa_grid()
    End Sub
    Private Sub radC2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radC2.CheckedChanged
        Procesa_grid()
    End Sub

    ''' <summary>
    ''' Also handles CurrentCellChanged, so moving the cell by keyboard highlights the whole row
    ''' just as a click does.
    ''' </summary>
    Private Sub grdIns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdIns.Click, grdIns.CurrentCellChanged
        If grdIns.CurrentRowIndex = -1 Then Exit Sub
        grdIns.Select(grdIns.CurrentRowIndex)
    End Sub

    ''' <summary>
    ''' The row is copied to the module variables before Close, so the caller reads them after the
    ''' form is gone.
    ''' </summary>
    Private Sub grdIns_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdIns.DoubleClick
        If grdIns.CurrentRowIndex = -1 Then Exit Sub
        Asigna_campos()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Totals are recounted after every filter change. When a filter leaves no rows, the count
    ''' labels show zero.
    ''' </summary>
    Private Sub Procesa_grid()
        ' Ejecuta_Proceso only changes RowFilter; the rebind and recount follow so the grid and
        ' labels match the new filter.
        Ejecuta_Proceso()
        grdIns.DataSource = davIns
        Calcular_totales()
    End Sub

    Private Sub Ejecuta_Proceso()
        ' Single quotes in the typed name are doubled so the literal stays closed; the asterisks
        ' match the text anywhere in aNom, e.g. typing ab gives (aNom LIKE '*ab*').
        strFilNombre = "(aNom LIKE '*" & Replace(txtNombre.Text, "'", "''") & "*')"
        ' PreparaStr trims and quotes each bound, so the defaults from Inicializar_filtros give
        ' (aPlu >= '1' AND aPlu <= '99999'); an empty bound becomes NULL.
        strFilPlu = "(aPlu >= " & PreparaStr(ctxtPluIni.Text) & " AND aPlu <= " & PreparaStr(ctxtPluFin.Text) & ")"
        ' The integer arguments are converted to strings, so these three conditions compare
        ' against the quoted literals '0', '9' and '5'.
        strFilMod = "(aMo1 <> " & PreparaStr(0) & " AND aMo2 <> " & PreparaStr(0) & ")"
        strFilPag = "(aSup <> " & PreparaStr(9) & ")"
        strFilCat = "(aLen <> " & PreparaStr(5) & ")"

        strFiltro = ""
        ' The name condition is optional, but the PLU range below is always added, so strFiltro is
        ' never empty after that step.
        If txtNombre.Text <> "" Then
            strFiltro = strFilNombre
        End If

        ' plus
        If strFiltro = "" Then
            strFiltro = strFilPlu
        Else
            strFiltro = strFiltro & " AND " & strFilPlu
        End If
        'modificadores
        If rad1.Checked = False Then
            If strFiltro = "" Then
                strFiltro = strFilMod
            Else
                strFiltro = strFiltro & " AND " & strFilMod
            End If
        End If
        'Pagos
        If radP1.Checked = False Then
            If strFiltro = "" Then
                strFiltro = strFilPag
            Else
                strFiltro = strFiltro & " AND " & strFilPag
            End If
        End If
        'Categorias
        If radC1.Checked = True Then
            If strFiltro = "" Then
                strFiltro = strFilCat
            Else
                strFiltro = strFiltro & " AND " & strFilCat
            End If
        End If

        ' If the view rejects the expression, the exception is swallowed and modStrFiltro keeps
        ' its previous value, because it is assigned only after RowFilter accepts the string.
        Try
            davIns.RowFilter = strFiltro
            modStrFiltro = strFiltro
        Catch ex As System.Data.InvalidExpressionException
        End Try
    End Sub
    Private Sub Inactivar_campos()
        grdIns.Enabled = False
        NuevoToolStripButton.Enabled = False
        InsertarToolStripButton.Enabled = False
    End Sub

    Private Sub Asigna_campos()
        ' Indexes davIns by the grid's current row, relying on the grid showing davIns in the same
        ' order; with no current row (-1) the indexer throws, and the insert button's Try absorbs
        ' that so the form stays open.
        modClavePlu = davIns.Item(grdIns.CurrentRowIndex).Item("aPlu").ToString.Trim
        ' modClavePlu and modClaveIns both receive the same trimmed aPlu value.
        modClaveIns = davIns.Item(grdIns.CurrentRowIndex).Item("aPlu").ToString.Trim
        modClaveNom = davIns.Item(grdIns.CurrentRowIndex).Item("aNom").ToString.Trim
    End Sub
    Private Sub Tool_tips()
        ToolTip1.SetToolTip(grdIns, "Doble click en registro para insertar" & Chr(13) & "Click en columna para ordenar")
    End Sub

    Private Sub Exhibe_grid()
        ' Character 137 of modVecCom chooses the source: "1" reads PdvPlu through modstrcnnBDPdv
        ' and hides two group boxes, while any other value reads vwPlu through modstrcnnBDOpe.
        If Mid(modVecCom, 137, 1) = "1" Then
            GroupBox3.Visible = False
            GroupBox5.Visible = False
            Try
                cnnBDOpe.ConnectionString = modstrcnnBDPdv
                cnnBDOpe.Open()

                ' Columns are aliased to the a-prefixed names used by the filters and by
                ' Asigna_campos, and LEN of the code becomes aLen for the radC1 condition; only
                ' rows with PdvPlu_Mod '0' and codes not starting with 9, 88 or 89 are kept.
                strIns = "SELECT TOP (100) PERCENT PdvPlu.PdvPlu_Cve AS aPlu, PdvPlu.PdvPlu_NomL AS aNom, PdvPlu.PdvPlu_NomC AS aNoc, " & _
                         "PdvPlu.PdvPlu_Tab AS aTab, PdvTbt.PdvTbt_Des AS aTabDes, PdvPlu.PdvPlu_Mod AS aMod, PdvPlu.PdvPlu_Pre1 AS aPr1, " & _
                         "PdvPlu.PdvPlu_Pre2 AS aPr2, PdvPlu.PdvPlu_Pre3 AS aPr3, PdvPlu.PdvPlu_Pre4 AS aPr4, PdvPlu.PdvPlu_Pre5 AS aPr5, " & _
                         "PdvPlu.PdvPlu_Pre6 AS aPr6, PdvPlu.PdvPlu_Pre7 AS aPr7, PdvPlu.PdvPlu_Pre8 AS aPr8, PdvPlu.PdvPlu_Pre9 AS aPr9, " & _
                         "LEN(PdvPlu.PdvPlu_Cve) AS aLen" & _
                         ", PdvPlu.PdvPlu_Vec AS aVec, PdvPlu.PdvPlu_Inv AS aInv, PdvPlu.PdvPlu_TabIva AS aTabIva, PdvPlu.PdvPlu_Prk1 AS aPrk1, " & _
                         "PdvPlu.PdvPlu_Prk2 AS aPrk2, PdvPlu.PdvPlu_Prk3 AS aPrk3, PdvPlu.PdvPlu_Prk4 AS aPrk4, PdvPlu.PdvPlu_Prk5 AS aPrk5, " & _
                         "PdvPlu.PdvPlu_Prk6 AS aPrk6, PdvPlu.PdvPlu_Prk7 AS aPrk7, PdvPlu.PdvPlu_Prk8 AS aPrk8, PdvPlu.PdvPlu_Prk9 AS aPrk9 " & _
                         "FROM PdvPlu LEFT OUTER JOIN PdvTbt ON PdvPlu.PdvPlu_Tab = PdvTbt.PdvTbt_Cve " & _
                         "WHERE PdvPlu.PdvPlu_Mod = " & PreparaStr("0") & " AND NOT SUBSTRING(PdvPlu.PdvPlu_Cve,1,1) = " & PreparaStr("9") & _
                         " AND NOT SUBSTRING(PdvPlu.PdvPlu_Cve,1,2) = " & PreparaStr("88") & _
                         " AND NOT SUBSTRING(PdvPlu.PdvPlu_Cve,1,2) = " & PreparaStr("89") & _
                         " ORDER BY PdvPlu.PdvPlu_Cve"
                dapIns.SelectCommand = New SqlClient.SqlCommand(strIns, cnnBDOpe)
                dasIns = New DataSet()
                dapIns.Fill(dasIns, "grdIns")

                datIns = dasIns.Tables("grdIns")

                If dasIns IsNot Nothing Then
                    davIns = New DataView
                    ' The grid binds to the table's DefaultView; the New DataView created on the
                    ' line before is replaced at once.
                    davIns = dasIns.Tables("grdIns").DefaultView
                    grdIns.DataSource = davIns

                End If

            Catch ex As Exception
                ' On error the message is shown and davIns keeps whatever it held before, so the
                ' grid stays on the earlier view.
                MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                dapIns.Dispose()
                dasIns.Dispose()
                cnnBDOpe.Close()
                cnnBDOpe.Dispose()
            End Try
            ' Leaving here keeps the vwPlu branch from also running after the PdvPlu load.
            Exit Sub
        End If

        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            strIns = "SELECT * FROM vwPlu "

            dapIns.SelectCommand = New SqlClient.SqlCommand(strIns, cnnBDOpe)
            dasIns = New DataSet()
            dapIns.Fill(dasIns, "grdIns")

            datIns = dasIns.Tables("grdIns")

            If dasIns IsNot Nothing Then
                davIns = New DataView
                davIns = dasIns.Tables("grdIns").DefaultView
                grdIns.DataSource = davIns

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapIns.Dispose()
            dasIns.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub
    Private Sub Inicializar_filtros()
        txtNombre.Text = ""
        ' The start bound is "1" padded with four spaces, which PreparaStr trims back to '1'.
        ctxtPluIni.Text = "1" & Space(4)
        ctxtPluFin.Text = "99999"
        rad1.Checked = True
        radP1.Checked = True
        ' With these defaults no modifier, payment or length condition is added, so only the name
        ' and PLU range filter rows.
        radC2.Checked = True
    End Sub
    Private Sub Calcular_totales()
        intSup = 0
        intCat = 0
        intSub = 0
        intPlu = 0
        'para cada registro filtrado
        intJ = Val(davIns.Count.ToString)
        ' Each visible row is visited by moving the grid's current row and then unselecting it;
        ' rows are classified by trimmed aPlu length, e.g. "7" counts in intSup, "12" in intCat,
        ' "123" in intSub, and "12345" or any other length in intPlu.
        For intI = 1 To intJ ' Total de registros en el grid apartir del uno
            grdIns.CurrentRowIndex = intI - 1
            grdIns.UnSelect(grdIns.CurrentRowIndex)
            ' strIns is reused as scratch here; the SQL text it held was already run in
            ' Exhibe_grid.
            strIns = davIns.Item(grdIns.CurrentRowIndex).Item("aPlu").ToString.Trim
            If Len(strIns) = 1 Then
                intSup = intSup + 1
            ElseIf Len(strIns) = 2 Then
                intCat = intCat + 1
            ElseIf Len(strIns) = 3 Then
                intSub = intSub + 1
            Else
                intPlu = intPlu + 1
            End If
        Next

        lblTot.Text = davIns.Count.ToString
        lblSup.Text = Format(intSup, "###0").ToString
        lblCat.Text = Format(intCat, "###0").ToString
        lblSub.Text = Format(intSub, "###0").ToString
        lblPlu.Text = Format(intPlu, "###0").ToString

        ' Copied to module-level variables so the counts stay readable after this form closes.
        mSup = intSup
        mCat = intCat
        mSub = intSub
        mPlu = intPlu

        ' Bajo Mono un grid vacío reporta la fila 0 y no -1; fijarla sin renglones falla.
        If grdIns.CurrentRowIndex = -1 Or davIns.Count = 0 Then Exit Sub
        grdIns.CurrentRowIndex = 0
        grdIns.Select(grdIns.CurrentRowIndex)
    End Sub
    Private Function PreparaStr(ByVal strValor As String) As String
        ' Blank or whitespace input yields the unquoted word NULL; otherwise quotes are doubled
        ' and the trimmed value wrapped in single quotes, e.g. O'Hara becomes 'O''Hara'.
        If strValor.Trim() = "" Then
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            Return "'" & strValor.Trim() & "'"
        End If
    End Function

    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Resets every filter control to its default and reapplies, so the grid and totals return
        ' to the initial state.
        Inicializar_filtros()
        Procesa_grid()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub InsertarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertarToolStripButton.Click
        Try
            Asigna_campos()
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ImprimirToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' modRep, modFiltros and modDataView are set before the report form opens, so it receives
        ' exactly the rows currently visible.
        modRep = 44
        modFiltros = ""
        modDataView = davIns
        Dim frmImpRep As New frmIar_ImpReportes
        frmImpRep.ShowDialog()
        ' The security record is written only after the report dialog closes, with type R and a
        ' fixed activity text.
        strTipo = "R"
        strActividad = "Reporte: Catálogo de plus."
        Registra_seguridad()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

End Class
End Namespace
