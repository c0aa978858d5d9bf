' Lets the user pick a group from a searchable list and hands its key back through module-level
' variables. On load it reads the group view into a DataView bound to the grid. Each keystroke in
' the name box turns that view's RowFilter into a substring match. A double-click or the insert
' button stores the chosen row's key in modClaveGpo and closes the form. Printing passes the same
' filtered view to the report form.
Imports System.Data.SqlClient
Namespace JalnoLor
Public Class frmIar_ConsultaGrupos
    Private claExhibeLogo As New claseExhibeLogo
    Private cnnBDOpe As New SqlConnection
    Private dapGpo As New SqlDataAdapter
    Private dasGpo As New DataSet
    Private cmdGpo As New SqlCommand
    Private strGpo As String
    Private davGpo As New DataView
    Private datGpo As New DataTable
    Dim claRegSeg As New claseRegistraSeguridad
    Dim strFiltro As String
    Dim strFilNombre As String

    Private Sub frmCnt_ConsultaGpo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Cleared first so that closing the form without choosing a row leaves the key empty.
        modClaveGpo = ""
        Inicializar_filtros()
        Exhibe_grid()
        Tool_tips()
        modStrSort = ""
        If modStaRep = 1 Then
            InsertarToolStripButton.Enabled = False
        End If
        'Redimensionamiento del formulario
        Dim claResizeForm As New claseResizeForm
        claResizeForm.ResizeForm(Me, mWidht, mHeight)
        'Redimensionamiento del grid
        mGrd = grdGpo
        claResizeForm.ResizeGrid()
        ' Centra el formulario en la pantalla
        Me.CenterToScreen()
        ' Despliega el logo en pantalla
        Dim claLogoSierra As New claseLogoSierra
        claLogoSierra.clase_ExhibeLogo()
        Try
            PicLogo.Image = claLogoSierra.clase_picLogo1c
        Catch ex As Exception
        End Try
        Try
            Me.Icon = claLogoSierra.clase_icon
        Catch ex As Exception
        End Try
        ' Pone el foco en el campo nombre
        txtNombre.Focus()
    End Sub

    Private Sub txtNombre_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.TextChanged
        Procesa_grid()
    End Sub
    ''' <summary>
    ''' Handling CurrentCellChanged as well as Click makes keyboard navigation highlight the whole
    ''' row, not just the clicked one.
    ''' </summary>
    Private Sub grdGpo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdGpo.Click, grdGpo.CurrentCellChanged
        If grdGpo.CurrentRowIndex <> -1 Then
            grdGpo.Select(grdGpo.CurrentRowIndex)
        End If
    End Sub

    Private Sub grdGpo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdGpo.DoubleClick
        If grdGpo.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    Private Sub Procesa_grid()
        Ejecuta_Proceso()
        grdGpo.DataSource = davGpo
    End Sub
    ''' <summary>
    ''' Builds a DataView RowFilter, not SQL, so only the view's wildcard and quote rules matter.
    ''' </summary>
    Private Sub Ejecuta_Proceso()
        ' Escapa comillas y comodines del texto de búsqueda
        Dim sbTexto As New System.Text.StringBuilder
        For Each chrTexto As Char In txtNombre.Text
            Select Case chrTexto
                ' In RowFilter LIKE, * and % are wildcards. Wrapping them, and brackets, in []
                ' makes them match literally, so typing a*b gives (aDes LIKE '*a[*]b*').
                Case "*"c, "%"c, "["c, "]"c
                    sbTexto.Append("[").Append(chrTexto).Append("]")
                ' A single quote would end the filter's string literal early, so it is doubled.
                Case "'"c
                    sbTexto.Append("''")
                Case Else
                    sbTexto.Append(chrTexto)
            End Select
        Next
        strFilNombre = "(aDes LIKE '*" & sbTexto.ToString() & "*')"
        strFiltro = ""
        ' With an empty box the filter stays blank and every row shows.
        If txtNombre.Text <> "" Then
            strFiltro = strFilNombre
        End If
        davGpo.RowFilter = strFiltro
        ' Copied to modStrFiltro so other code can see the filter currently applied.
        modStrFiltro = strFiltro
    End Sub
    Private Sub Inactivar_campos()
        grdGpo.Enabled = False
        NuevoToolStripButton.Enabled = False
        InsertarToolStripButton.Enabled = False
    End Sub
    Private Sub Asigna_campos()
        ' CurrentRowIndex is a position in the grid, and the grid is bound to davGpo, so the same
        ' index is used on the view. With no current row the index is -1 and this line throws.
        modClaveGpo = davGpo.Item(grdGpo.CurrentRowIndex).Item("aCve").ToString.Trim
    End Sub
    Private Sub Tool_tips()
        Me.ToolTip1.SetToolTip(Me.grdGpo, "Doble click en registro para insertar" & Chr(13) & "Click en columna para ordenar")
    End Sub

    Private Sub Exhibe_grid()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strGpo = "SELECT * FROM vwGpo "
            dapGpo.SelectCommand = New SqlCommand(strGpo, cnnBDOpe)
            dasGpo = New DataSet
            'Llena el dataset
            dapGpo.Fill(dasGpo, "grdGpo")
            'Llena el datatable
            datGpo = dasGpo.Tables("grdGpo")
            If Not dasGpo Is Nothing Then
                davGpo = New DataView
                ' Llena el dataview
                davGpo = dasGpo.Tables("grdGpo").DefaultView
                grdGpo.DataSource = davGpo
            End If
        Catch exc As Exception
            ' On a connection or query failure the message is shown and the grid stays unfilled.
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapGpo.Dispose()
            dasGpo.Dispose()
            ' The connection is closed after a single fill. Searching only filters the rows
            ' already in memory.
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub

    Private Sub Inicializar_filtros()
        txtNombre.Text = ""
    End Sub
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            PreparaStr = "NULL"
            Exit Function
        End If
        strValor = Replace(strValor, "'", "''")
        PreparaStr = "'" & strValor.Trim & "'"
    End Function

    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        Inicializar_filtros()
        Procesa_grid()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub InsertarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertarToolStripButton.Click
        ' If no row is current, Asigna_campos throws. The exception is swallowed and the form
        ' stays open.
        Try
            Asigna_campos()
            Me.Close()
        Catch exc As Exception
        End Try
    End Sub
    Private Sub ImprimirToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        Dim frmImpRep As frmIar_ImpReportes = Nothing
        Try
            ' modRep and modDataView are set before the report dialog opens, so the report
            ' receives the current filtered and sorted view.
            modRep = 1
            modDataView = davGpo
            frmImpRep = New frmIar_ImpReportes
            frmImpRep.ShowDialog()
            strTipo = "R"
            strActividad = "Reporte: Grupos."
            ' ShowDialog is modal, so the report activity is logged only after the dialog has
            ' closed.
            Registra_seguridad()
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If frmImpRep IsNot Nothing Then frmImpRep.Dispose()
        End Try
        Cursor.Current = Cursors.Default
    End Sub
End Class
End Namespace
