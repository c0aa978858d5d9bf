' Lets the user pick a row from the vwAlm view in a searchable grid and passes its aCve key back
' through the shared modClaveAlm variable. On load the form clears the search box, reads every row
' of vwAlm once into a DataView bound to the grid, then resizes and centers itself and shows the
' logo and icon. Each change to the name box rebuilds that view's RowFilter, so searching happens
' in memory with no further database calls. Double-clicking a row or pressing insert stores the
' key and closes the form. Printing hands the view, with its current filter, to the report form
' and then logs the action.
Option Strict Off
Option Explicit On 
Namespace JalnoLor
Public Class frmIar_ConsultaAlmacen

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    Dim claExhibeLogo As New claseExhibeLogo
    Dim cnnBDOpe As New SqlClient.SqlConnection
    Dim dapAlm As New SqlClient.SqlDataAdapter
    Dim dasAlm As New DataSet
    Dim cmdAlm As New SqlClient.SqlCommand
    Dim strAlm As String
    Dim davAlm As New DataView
    Dim datAlm As New DataTable
    Dim claRegSeg As New claseRegistraSeguridad
    Dim strFiltro As String
    Dim strFilNombre As String

    Private Sub frmCnt_ConsultaAlm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The key is cleared first, so if the form closes with no row chosen the caller finds an
        ' empty key.
        modClaveAlm = ""
        Inicializar_filtros()
        Exhibe_grid()
        Tool_tips()

        modStrSort = ""
        txtNombre.Focus()
        ' When modStaRep is 1 the insert button is disabled, but a double-click on the grid still
        ' stores a key.
        If modStaRep = 1 Then
            tsInsertar.Enabled = False
        End If

        Dim claLogoSierra As claseLogoSierra
        Dim resForm As New claseResizeForm
        resForm.ResizeForm(Me, mWidht, mHeight)
        mGrd = Me.grdAlm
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

    ''' <summary>
    ''' This handles both Click and CurrentCellChanged, so keyboard moves highlight the whole row as
    ''' well as mouse clicks. CurrentRowIndex is -1 when the grid has no current row.
    ''' </summary>
    Private Sub grdAlm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdAlm.Click, grdAlm.CurrentCellChanged
        If Me.grdAlm.CurrentRowIndex <> -1 Then
            Me.grdAlm.Select(Me.grdAlm.CurrentRowIndex)
        End If
    End Sub

    Private Sub grdAlm_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdAlm.DoubleClick
        If Me.grdAlm.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    Private Sub Procesa_grid()
        Ejecuta_Proceso()
        grdAlm.DataSource = davAlm
    End Sub

    Private Sub Ejecuta_Proceso()
        ' For example, typing Sur gives the filter (aDes LIKE '*Sur*'). An empty box leaves the
        ' filter empty, which shows every row.
        strFilNombre = "(aDes LIKE '*" & EscapaLike(txtNombre.Text) & "*')"
        strFiltro = ""
        If txtNombre.Text <> "" Then
            strFiltro = strFilNombre
        End If
        davAlm.RowFilter = strFiltro
        modStrFiltro = strFiltro
    End Sub

    ''' <summary>
    ''' This escapes text for a DataView LIKE filter. Quotes are doubled, and the wildcard and
    ''' bracket characters are wrapped in brackets so they match literally. For example, a*b'
    ''' becomes a[*]b''.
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

    Private Sub Inactivar_campos()
        grdAlm.Enabled = False
        tsCancelar.Enabled = False
        tsInsertar.Enabled = False
    End Sub

    Private Sub Asigna_campos()
        ' CurrentRowIndex is taken as a position in the filtered and sorted view, because the grid
        ' is bound to that view rather than to the table.
        modClaveAlm = davAlm.Item(grdAlm.CurrentRowIndex).Item("aCve").ToString.Trim
    End Sub

    Private Sub Tool_tips()
        Me.ToolTip1.SetToolTip(grdAlm, "Doble click en registro para insertar" & Chr(13) & "Click en columna para ordenar")
    End Sub

    Private Sub Exhibe_grid()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            ' The connection is only needed while Fill runs. Later filtering works on the loaded
            ' table, and the Finally block closes the connection whether or not the query fails.
            strAlm = "SELECT * FROM vwAlm "
            dapAlm.SelectCommand = New SqlClient.SqlCommand(strAlm, cnnBDOpe)
            dasAlm = New DataSet
            dapAlm.Fill(dasAlm, "grdAlm")
            datAlm = dasAlm.Tables("grdAlm")
            If Not dasAlm Is Nothing Then
                davAlm = New DataView
                ' The table's DefaultView replaces the DataView created just above. Filters set in
                ' Ejecuta_Proceso act on this view.
                davAlm = dasAlm.Tables("grdAlm").DefaultView
                grdAlm.DataSource = davAlm
            End If

        Catch eEndProcess As System.Exception
            MessageBox.Show(eEndProcess.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapAlm.Dispose()
            dasAlm.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    Private Sub Inicializar_filtros()
        txtNombre.Text = ""
    End Sub

    ''' <summary>
    ''' Blank or all-space input returns the unquoted word NULL. Otherwise quotes are doubled and
    ''' the trimmed text is wrapped in quotes, so " O'Hara " becomes 'O''Hara'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        End If
        strValor = Replace(strValor, "'", "''")
        Return "'" & strValor.Trim & "'"
    End Function

    Private Sub tsCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsCancelar.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Inicializar_filtros()
        Procesa_grid()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub tsInsertar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsInsertar.Click
        Try
            Asigna_campos()
            Me.Close()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub tsImprimir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsImprimir.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Try
            ' These shared values are set before the report dialog opens. modDataView receives the
            ' same view the grid shows, with its current filter.
            modRep = 9
            modDataView = davAlm
            Dim frmImp As New frmIar_ImpReportes

            frmImp.ShowDialog()
            frmImp.Dispose()

            ' The log entry is written only after the report dialog has been closed and disposed.
            ' If the report throws, it is skipped.
            strTipo = "R"
            strActividad = "Reporte: Almacenes."
            Registra_seguridad()


        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
End Class
End Namespace
