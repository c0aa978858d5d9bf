Imports System.Data.SqlClient

Namespace JalnoLor
''' <summary>
''' Report screen of the interface table (OpeIar through vwIar): lists it, filters it by POS
''' terminal and PLU description, and prints the rows shown through frmIar_ImpReportes with the
''' same report as frmIar_AltTabRef (modRep 1).
''' </summary>
Public Class frmIar_ConsultarTabRef

    Dim cnnBDOpe As New SqlConnection
    Dim dapIar As New SqlDataAdapter
    Dim dasIar As New DataSet
    Dim strIar As String
    Dim davIar As New DataView
    ''' <summary>
    ''' Last filter string built by Ejecuta_Proceso, also copied to modStrFiltro.
    ''' </summary>
    Dim strFiltro As String

    Private Sub frmIar_ConsultarTabRef_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Clearing first makes the empty boxes match the unfiltered view that Exhibe_grid creates.
        Inicializar_filtros()
        Exhibe_grid()
        modStrSort = ""

        Dim resForm As New claseResizeForm
        resForm.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdIar
        resForm.ResizeGrid()
        CenterToScreen()
        Dim claLogoSierra As New claseLogoSierra
        claLogoSierra.clase_ExhibeLogo()
        Try
            Icon = claLogoSierra.clase_icon
        Catch ex As Exception
        End Try
        txtPos.Focus()
    End Sub

    ''' <summary>
    ''' Both boxes share this handler; every keystroke rebuilds the filter from both of them.
    ''' </summary>
    Private Sub txtFiltro_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPos.TextChanged, txtNombre.TextChanged
        Procesa_grid()
    End Sub

    Private Sub Procesa_grid()
        Ejecuta_Proceso()
        ' Rebinding and the count label follow the filter change, so lblReg shows the visible
        ' rows.
        grdIar.DataSource = davIar
        lblReg.Text = davIar.Count.ToString
    End Sub

    ''' <summary>
    ''' Terminal matches its key exactly, the PLU description anywhere in the text; empty boxes
    ''' filter nothing.
    ''' </summary>
    Private Sub Ejecuta_Proceso()
        strFiltro = ""
        ' Tested before trimming: a box holding only spaces still adds aPos = '', which matches
        ' only empty terminal keys.
        If txtPos.Text <> "" Then
            strFiltro = "(aPos = '" & EscapaLike(txtPos.Text.Trim) & "')"
        End If
        If txtNombre.Text <> "" Then
            ' AND joins the two clauses only when both boxes have text, e.g. (aPos = '03') AND
            ' (aDpl LIKE '*pan*').
            If strFiltro <> "" Then strFiltro = strFiltro & " AND "
            strFiltro = strFiltro & "(aDpl LIKE '*" & EscapaLike(txtNombre.Text) & "*')"
        End If
        davIar.RowFilter = strFiltro
        modStrFiltro = strFiltro
    End Sub

    ''' <summary>
    ''' Doubles quotes and brackets the wildcards, as in frmIar_ConsultaAlmacen.
    ''' </summary>
    Private Function EscapaLike(ByVal strValor As String) As String
        Dim sbValor As New System.Text.StringBuilder
        ' Example: 10*2's becomes 10[*]2''s, so the star is matched literally and the quote does
        ' not close the literal.
        For Each chrValor As Char In strValor
            Select Case chrValor
                Case "'"c
                    sbValor.Append("''")
                Case "*"c, "%"c, "["c, "]"c
                    sbValor.Append("[").Append(chrValor).Append("]")
                Case Else
                    sbValor.Append(chrValor)
            End Select
        Next
        Return sbValor.ToString
    End Function

    Private Sub Exhibe_grid()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strIar = "SELECT * FROM vwIar ORDER BY aPos, aPlu"
            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpe)
            ' Exhibe_grid runs only on Load; later filtering works on this one view without
            ' returning to the database.
            dasIar = New DataSet
            ' The table name must match DataGridTableStyle1.MappingName.
            dapIar.Fill(dasIar, "grdIar")
            davIar = dasIar.Tables("grdIar").DefaultView
            grdIar.DataSource = davIar
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapIar.Dispose()
            dasIar.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
        ' Outside the Try, so the label is updated even when loading fails.
        lblReg.Text = davIar.Count.ToString
    End Sub

    Private Sub Inicializar_filtros()
        txtPos.Text = ""
        txtNombre.Text = ""
    End Sub

    Private Sub tsCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsCancelar.Click
        ' Cancelar only clears the boxes and refilters the loaded view; it does not query again.
        Inicializar_filtros()
        Procesa_grid()
    End Sub

    Private Sub tsImprimir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsImprimir.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Try
            ' These shared values are filled before frmIar_ImpReportes is created and shown.
            modRep = 1
            modFiltros = "Registrados"
            ' The report prints the rows the current filter shows.
            modDataView = davIar
            Dim frmImp As New frmIar_ImpReportes
            frmImp.ShowDialog()
            ' Disposed once the modal dialog returns.
            frmImp.Dispose()

            ' Reached only if printing raised no error; any exception skips the security record
            ' and is swallowed.
            strTipo = "R"
            strActividad = "Reporte: Tabla de interfase."
            Registra_seguridad()
        Catch ex As Exception
        End Try
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

End Class
End Namespace
