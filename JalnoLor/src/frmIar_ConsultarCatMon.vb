' A lookup form that loads every row of vwCatMon into a grid once, then filters those rows in
' memory as the user types a description. When the user double-clicks a row or presses Insertar,
' the row's aCve and aDes values go into module-level variables and the form closes. Printing
' hands the current view to frmIar_ImpReportes and then records a security entry. davConc is the
' single view shared by loading, filtering, row selection and printing, so Exhibe_grid must fill
' it before any filter or selection can work.
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Math

Namespace JalnoLor
Public Class frmIar_ConsultarCatMon

    Dim claExhibeLogo As New claseExhibeLogo

    Dim cnnBDCnt As New SqlConnection
    Dim dapConc As New SqlDataAdapter
    Dim dasConc As New DataSet
    Dim cmdConc As New SqlCommand
    Dim strConc As String
    Dim davConc As New DataView
    Dim datConc As New DataTable

    Dim claRegSeg As New claseRegistraSeguridad

    Dim strFiltro, strFilNombre, strSta As String
    Dim intI As Integer

    Private Sub frmCnt_ConsultaConc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Outputs are cleared first, so closing the form without choosing a row leaves them empty
        ' for the caller.
        modClaveConc = ""
        modDes = ""

        Inicializar_filtros()
        Exhibe_grid()
        Tool_tips()

        modStrSort = ""

        Dim res As New claseResizeForm

        res.ResizeForm(Me, mWidht, mHeight)

        ' ResizeGrid takes no grid argument, so grdConc is passed to it through mGrd, which is why
        ' this assignment comes first.
        mGrd = grdConc

        res.ResizeGrid()

        CenterToScreen()

        Dim UnClaseLogoSierra As New claseLogoSierra

        UnClaseLogoSierra.clase_ExhibeLogo()
        '------------
        Try
            PicLogo.Image = UnClaseLogoSierra.clase_picLogo1c
        Catch ex As Exception
        End Try
        '------------
        Try
            Me.Icon = UnClaseLogoSierra.clase_icon
        Catch ex As Exception
        End Try

        txtNombre.Focus()

    End Sub

    Private Sub txtNombre_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNombre.TextChanged
        Procesa_grid()
    End Sub

    Private Sub grdConc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdConc.Click, grdConc.CurrentCellChanged
        ' CurrentRowIndex is -1 when the grid has no current row. Otherwise the whole row is
        ' highlighted.
        If grdConc.CurrentRowIndex <> -1 Then
            grdConc.Select(grdConc.CurrentRowIndex)
        End If
    End Sub

    Private Sub grdConc_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdConc.DoubleClick
        If grdConc.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    Private Sub Procesa_grid()
        Ejecuta_Filtro()
        grdConc.DataSource = davConc
        lblReg.Text = davConc.Count.ToString

    End Sub

    Private Sub Ejecuta_Filtro()
        ' The typed text is matched anywhere in aDes. For example, 10%'s becomes (aDes LIKE
        ' '*10[%]''s*').
        strFilNombre = "(aDes LIKE '*" & EscapaFiltro(txtNombre.Text) & "*')"
        strFiltro = ""
        ' With an empty box the filter is empty, and every loaded row is shown.
        If txtNombre.Text <> "" Then strFiltro = strFilNombre
        davConc.RowFilter = strFiltro
        modStrFiltro = strFiltro
    End Sub

    ''' <summary>
    ''' Bracketing turns wildcard and bracket characters into literals in a RowFilter pattern, and a
    ''' single quote is doubled so it cannot end the string literal.
    ''' </summary>
    Private Function EscapaFiltro(ByVal strValor As String) As String
        Dim strRes As String = ""
        For Each c As Char In strValor
            If c = "*"c OrElse c = "%"c OrElse c = "["c OrElse c = "]"c Then
                strRes &= "[" & c & "]"
            ElseIf c = "'"c Then
                strRes &= "''"
            Else
                strRes &= c
            End If
        Next
        Return strRes
    End Function

    Private Sub Inactivar_campos()
        grdConc.Enabled = False
        NuevoToolStripButton.Enabled = False
        InsertarToolStripButton.Enabled = False
    End Sub

    Private Sub Asigna_campos()
        ' The index is taken from davConc, which the grid is bound to, so it points at the
        ' filtered and sorted row the user sees.
        modClaveConc = Me.davConc(grdConc.CurrentRowIndex).Item("aCve").ToString.Trim
        modDes = Me.davConc(grdConc.CurrentRowIndex).Item("aDes").ToString.Trim

        ' The same key is also published as modClaveCat.
        modClaveCat = modClaveConc
    End Sub

    Private Sub Tool_tips()
        ToolTip1.SetToolTip(grdConc, "Doble click en registro para insertar" & Chr(13) & "Click en columna para ordenar")
    End Sub
    Private Sub Exhibe_grid()
        Try
            ' The connection is open only while the view is read. After that, all filtering works
            ' on the rows in memory.
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            strConc = "SELECT * FROM vwCatMon"

            dapConc.SelectCommand = New SqlCommand(strConc, cnnBDCnt)

            dasConc = New DataSet
            dapConc.Fill(dasConc, "grdConc")
            datConc = dasConc.Tables("grdConc")

            If Not dasConc Is Nothing Then
                davConc = New DataView
                davConc = dasConc.Tables("grdConc").DefaultView
                grdConc.DataSource = davConc
            End If

        Catch Exp As Exception
            MessageBox.Show("Error al exhibir grid: " & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The connection is closed and disposed whether the load succeeded or failed. The grid
            ' keeps working from the table that was already filled.
            dapConc.Dispose()
            dasConc.Dispose()
            cnnBDCnt.Close()
            cnnBDCnt.Dispose()
        End Try
        ' This runs after Finally, so the label is set even when loading failed.
        lblReg.Text = davConc.Count.ToString
    End Sub
    Private Sub Inicializar_filtros()
        txtNombre.Text = ""
    End Sub

    ''' <summary>
    ''' Blank or whitespace-only input gives the bare SQL keyword NULL. Otherwise quotes are doubled
    ''' and the value is trimmed and wrapped in quotes, so " O'Neil " becomes 'O''Neil'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        End If
        strValor = Replace(strValor, "'", "''")
        Return "'" & strValor.Trim & "'"
    End Function

    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Clearing the box may already raise TextChanged, so Procesa_grid can run twice. The
        ' second call is harmless.
        Inicializar_filtros()
        Procesa_grid()

        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub InsertarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertarToolStripButton.Click
        Try
            ' With no current row, indexing davConc at -1 throws. The empty Catch then keeps the
            ' form open without a selection.
            Asigna_campos()
            Me.Close()
        Catch exp As Exception
            ' Salgo.
        End Try
    End Sub

    Private Sub ImprimirToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Try
            modRep = 5 : mRep = 2
            ' davConc is handed over with its current filter before the report dialog opens.
            modDataView = davConc
            Dim frmr As New frmIar_ImpReportes
            frmr.ShowDialog()

            ' The security record is written only after the dialog closes without an exception.
            strTipo = "R"
            strActividad = "Reporte: Catálogo de monedas SAT."
            Call Registra_seguridad()
        Catch exp As Exception
            MessageBox.Show("Error al imprimir reporte: " & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

End Class
End Namespace
