' Loads every row of vwPos into a DataSet once, when the form opens, and then narrows the grid
' only through the DataView's RowFilter as the name box changes, without going back to the server.
' Double-clicking a row, or pressing Insertar, copies its aCve into modClavePos and closes the
' form. The same filter text is left in modStrFiltro for the report form. Printing passes that
' filtered view on to frmIar_ImpReportes.
Option Strict Off
Option Explicit On 
Namespace JalnoLor
''' <summary>
''' Lookup of the POS terminals (vwPos) in the form of frmIar_ConsultaAlmacen: the chosen key
''' goes back in modClavePos; Imprimir prints the list as report 3.
''' </summary>
Public Class frmIar_ConsultarTerminalesPos

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    Dim cnnBDOpe As New SqlClient.SqlConnection
    Dim dapPos As New SqlClient.SqlDataAdapter
    Dim dasPos As New DataSet
    Dim strPos As String
    Dim davPos As New DataView
    Dim strFiltro As String
    Dim strFilNombre As String

    Private Sub frmIar_ConsultarTerminalesPos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Cleared first so that a caller reading modClavePos after the form closes gets "" when no
        ' row was chosen.
        modClavePos = ""
        Inicializar_filtros()
        Exhibe_grid()
        Tool_tips()

        txtNombre.Focus()
        ' With modStaRep 1 only the Insertar button is disabled; a double-click on a row still
        ' assigns the key and closes the form.
        If modStaRep = 1 Then
            tsInsertar.Enabled = False
        End If

        Dim claLogoSierra As claseLogoSierra
        Dim resForm As New claseResizeForm
        resForm.ResizeForm(Me, mWidht, mHeight)
        mGrd = Me.grdPos
        resForm.ResizeGrid()
        CenterToScreen()
        claLogoSierra = New claseLogoSierra
        claLogoSierra.clase_ExhibeLogo()
        Try
            PicLogo.Image = claLogoSierra.clase_picLogo1c
        Catch ex As Exception
        End Try

        Try
            Icon = claLogoSierra.clase_icon
        Catch ex As Exception
        End Try

        txtNombre.Focus()
    End Sub

    Private Sub txtNombre_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.TextChanged
        Procesa_grid()
    End Sub

    Private Sub grdPos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdPos.Click, grdPos.CurrentCellChanged
        ' CurrentRowIndex is -1 when the grid has no current row. Selecting the whole row makes
        ' the highlight match the row Asigna_campos will read.
        If Me.grdPos.CurrentRowIndex <> -1 Then
            Me.grdPos.Select(Me.grdPos.CurrentRowIndex)
        End If
    End Sub

    Private Sub grdPos_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdPos.DoubleClick
        If Me.grdPos.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    Private Sub Procesa_grid()
        ' The filter is set on davPos first; rebinding afterwards shows the narrowed view.
        Ejecuta_Proceso()
        grdPos.DataSource = davPos
    End Sub

    Private Sub Ejecuta_Proceso()
        ' An empty box leaves the filter empty, so every row is shown.
        strFilNombre = "(aDes LIKE '*" & EscapaLike(txtNombre.Text) & "*')"
        strFiltro = ""
        If txtNombre.Text <> "" Then
            strFiltro = strFilNombre
        End If
        davPos.RowFilter = strFiltro
        ' frmIar_ImpReportes takes modStrFiltro as the Filtro parameter for report 3, so the
        ' printed heading shows the filter in force.
        modStrFiltro = strFiltro
    End Sub

    ''' <summary>
    ''' Makes typed text literal inside a RowFilter LIKE pattern. Wildcard characters are wrapped in
    ''' brackets and quotes are doubled; for example, "50%*" becomes "50[%][*]", and "x'y" becomes
    ''' "x''y", so the quoted pattern stays closed.
    ''' </summary>
    Private Function EscapaLike(ByVal strValor As String) As String
        Dim sbValor As New System.Text.StringBuilder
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

    Private Sub Asigna_campos()
        ' The grid is bound to davPos, so its current row index addresses the same row in the
        ' filtered view. With no current row this line throws.
        modClavePos = davPos.Item(grdPos.CurrentRowIndex).Item("aCve").ToString.Trim
    End Sub

    Private Sub Tool_tips()
        Me.ToolTip1.SetToolTip(grdPos, "Doble click en registro para insertar" & Chr(13) & "Click en columna para ordenar")
    End Sub

    Private Sub Exhibe_grid()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            strPos = "SELECT * FROM vwPos "
            dapPos.SelectCommand = New SqlClient.SqlCommand(strPos, cnnBDOpe)
            dasPos = New DataSet
            ' The table name "grdPos" must match DataGridTableStyle1.MappingName, or the styled
            ' columns are not applied.
            dapPos.Fill(dasPos, "grdPos")
            If Not dasPos Is Nothing Then
                davPos = New DataView
                davPos = dasPos.Tables("grdPos").DefaultView
                grdPos.DataSource = davPos
            End If

        Catch eEndProcess As System.Exception
            MessageBox.Show(eEndProcess.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPos.Dispose()
            dasPos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    Private Sub Inicializar_filtros()
        ' When the box held text, this raises TextChanged, so the filter is applied here and again
        ' by the caller's Procesa_grid.
        txtNombre.Text = ""
    End Sub

    ''' <summary>
    ''' Clears the name filter and shows every row again.
    ''' </summary>
    Private Sub tsCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsCancelar.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Inicializar_filtros()
        Procesa_grid()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub tsInsertar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsInsertar.Click
        Try
            ' If Asigna_campos throws, for example with no current row, the Catch skips Close and
            ' the form stays open with modClavePos unchanged.
            Asigna_campos()
            Me.Close()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub tsImprimir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsImprimir.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Try
            modRep = 3
            ' These are set before the print form opens. Passing davPos prints only the rows the
            ' current filter shows.
            modDataView = davPos
            Dim frmImp As New frmIar_ImpReportes

            ' Control stays here until the viewer closes; only then is the form disposed and the
            ' audit entry written.
            frmImp.ShowDialog()
            frmImp.Dispose()

            ' Any exception in this block skips the rest silently, so no audit entry is written
            ' when printing fails.
            strTipo = "R"
            strActividad = "Reporte: Terminales pos."
            Registra_seguridad()


        Catch ex As Exception

        End Try

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
End Class
End Namespace
