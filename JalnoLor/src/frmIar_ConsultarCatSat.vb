' Lookup dialog that loads the SAT grouping-code catalog view into a grid, filters it by
' description as the user types, and hands the chosen code back through module-level variables. On
' load the return keys are cleared, the grid is filled once and the descriptions are indented by
' status level. The shared DataView davConc is the single source for filtering, selection, the row
' count and printing, so Exhibe_grid must run before any of them. Printing passes the current view
' to a report form and then records a security entry.
Imports System.Management
Imports ZipForge
Namespace JalnoLor
Public Class frmIar_ConsultarCatSat
    Private claExhibeLogo As New claseExhibeLogo
    'Objetos para conexion datos
    Dim cnnBDCnt As New SqlClient.SqlConnection
    Dim dapConc As New SqlClient.SqlDataAdapter
    Dim dasConc As New DataSet
    Dim cmdConc As New SqlClient.SqlCommand
    Dim strConc As String
    ''' <summary>
    ''' Replaced in Exhibe_grid by the loaded table's DefaultView; every later filter, selection and
    ''' print works on that instance.
    ''' </summary>
    Dim davConc As New DataView
    Dim datConc As New DataTable
    Dim claRegSeg As New claseRegistraSeguridad
    Dim strFiltro As String
    Dim strFilNombre As String
    Dim strSta As String
    Dim intI As Integer

    Private Sub frmCnt_ConsultaConc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both return keys start empty, so if the dialog closes without a selection the caller
        ' sees empty keys.
        modClaveConc = ""
        modClaveCat = ""
        Call Inicializar_filtros()
        Call Exhibe_grid()
        Call Tool_tips()
        modStrSort = ""
        Dim claLogoSierra As claseLogoSierra
        Dim mResizeForm As New claseResizeForm
        mResizeForm.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdConc
        mResizeForm.ResizeGrid()
        Me.CenterToScreen()
        ' Inicializar variables auxiliares para exhibir logotipo
        claLogoSierra = New claseLogoSierra
        Call claLogoSierra.clase_ExhibeLogo()
        ' Exhibir logotipo
        Try
            Me.PicLogo.Image = claLogoSierra.clase_picLogo1c
        Catch objException As Exception
        End Try
        Try
            Me.Icon = claLogoSierra.clase_icon
        Catch objException As Exception
        End Try
        Me.txtNombre.Focus()
    End Sub

    Private Sub txtNombre_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNombre.TextChanged
        Call Procesa_grid()
    End Sub

    ''' <summary>
    ''' Handling both events highlights the whole row whenever the current cell moves; -1 means the
    ''' view has no current row.
    ''' </summary>
    Private Sub grdConc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdConc.Click, grdConc.CurrentCellChanged
        If Me.grdConc.CurrentRowIndex <> -1 Then
            Me.grdConc.Select(grdConc.CurrentRowIndex)
        End If
    End Sub

    Private Sub grdConc_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdConc.DoubleClick
        If Me.grdConc.CurrentRowIndex <> -1 Then
            Call Asigna_campos()
            Me.Close()
        End If
    End Sub

    Private Sub Procesa_grid()
        Call Ejecuta_Filtro()
        grdConc.DataSource = davConc
        lblReg.Text = davConc.Count().ToString()
    End Sub

    Private Sub Ejecuta_Filtro()
        ' Escapar comillas y comodines del texto de búsqueda
        Dim strBusca As String = ""
        ' Quotes are doubled and [ ] * % are wrapped in brackets so they match literally inside
        ' the LIKE expression; for example "50%" becomes the filter (aDes LIKE '*50[%]*').
        For Each chrCar As Char In txtNombre.Text
            Select Case chrCar
                Case "'"c : strBusca &= "''"
                Case "["c, "]"c, "*"c, "%"c : strBusca &= "[" & chrCar & "]"
                Case Else : strBusca &= chrCar
            End Select
        Next
        strFilNombre = "(aDes LIKE '*" & strBusca & "*')"
        strFiltro = ""

        ' Empty text leaves the filter blank, which shows every row.
        If txtNombre.Text <> "" Then
            strFiltro = strFilNombre
        End If

        davConc.RowFilter = strFiltro
        modStrFiltro = strFiltro
    End Sub

    Private Sub Inactivar_campos()
        grdConc.Enabled = False
        NuevoToolStripButton.Enabled = False
        InsertarToolStripButton.Enabled = False
    End Sub

    Private Sub Asigna_campos()
        ' CurrentRowIndex indexes the filtered and sorted view, so the row read matches what the
        ' user sees. Rows with status 0 or 1 had aCve blanked on load, so picking one returns an
        ' empty key.
        modClaveConc = davConc(grdConc.CurrentRowIndex).Item("aCve").ToString().Trim()
        modClaveCat = modClaveConc
    End Sub

    Private Sub Tool_tips()
        ToolTip1.SetToolTip(grdConc, "Doble click en registro para insertar" & Chr(13) & "Click en columna para ordenar")
    End Sub

    Private Sub Exhibe_grid()
        'Conexion entre BD y DataAdapter
        Try
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()

            ' Crear SELECT para exhibir catálogo SAT
            strConc = "SELECT * FROM vwCatSat "

            ' Cargar DataAdapter
            dapConc.SelectCommand = New SqlClient.SqlCommand(strConc, cnnBDCnt)

            'Conexion entre DataAdapter y DataSet
            dasConc = New DataSet
            ' The connection is already open here; rows land in a table named "grdConc", which the
            ' following lines look up by that name.
            dapConc.Fill(dasConc, "grdConc")

            datConc = dasConc.Tables("grdConc")

            'Conexion entre DataSet y DataView
            If Not dasConc Is Nothing Then
                'Insertar DataView en DataSet
                davConc = New DataView
                davConc = dasConc.Tables("grdConc").DefaultView
                grdConc.DataSource = davConc
            End If

        Catch objException As Exception

            ' Informar sobre error
            MessageBox.Show("Error al exhibir grid: " & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            ' Liberar recursos
            dapConc.Dispose()
            dasConc.Dispose()
            ' Finally closes the connection whether the load succeeded or failed.
            cnnBDCnt.Close()
            cnnBDCnt.Dispose()

        End Try

        ' Builds an indented outline in memory. Status 0 loses its key, 1 loses its key and gets 6
        ' leading spaces, 2 gets 12 and 3 gets 18. For example, a status "2" row "Bancos" shows as
        ' twelve spaces plus "Bancos". The leading-wildcard filter still matches these indented
        ' descriptions.
        If davConc.Count > 0 Then
            For intI = 0 To davConc.Count - 1
                grdConc.CurrentRowIndex() = intI
                grdConc.UnSelect(grdConc.CurrentRowIndex())
                strSta = davConc(grdConc.CurrentRowIndex).Item("aSta").ToString().Trim()
                Select Case strSta
                    Case "0" : davConc(grdConc.CurrentRowIndex).Item("aCve") = ""
                    Case "1" : davConc(grdConc.CurrentRowIndex).Item("aCve") = "" : davConc(grdConc.CurrentRowIndex).Item("aDes") = Space(6) & davConc(grdConc.CurrentRowIndex).Item("aDes")
                    Case "2" : davConc(grdConc.CurrentRowIndex).Item("aDes") = Space(12) & davConc(grdConc.CurrentRowIndex).Item("aDes")
                    Case "3" : davConc(grdConc.CurrentRowIndex).Item("aDes") = Space(18) & davConc(grdConc.CurrentRowIndex).Item("aDes")
                End Select
            Next intI
        End If
        lblReg.Text = davConc.Count().ToString()
    End Sub

    Private Sub Inicializar_filtros()
        txtNombre.Text = ""
    End Sub

    ''' <summary>
    ''' Blank or whitespace input yields the literal NULL; otherwise quotes are doubled and the
    ''' trimmed value is quoted, so "a'b " becomes 'a''b'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String

        ' Modificar cadena para cumplir formato
        If strValor.Trim() = "" Then
            PreparaStr = "NULL"
        Else
            ' Reemplazar ' por '' para que no marque error y guarde comilla simple 
            strValor = Replace(strValor, "'", "''")
            ' Dar formato
            PreparaStr = "'" & strValor.Trim() & "'"
        End If

    End Function

    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        ' Clearing the text removes the filter; Procesa_grid then reapplies the empty filter and
        ' refreshes the count.
        Inicializar_filtros()
        Procesa_grid()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub InsertarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertarToolStripButton.Click
        ' If there is no valid current row, Asigna_campos throws; the error is swallowed and the
        ' dialog stays open.
        Try
            Asigna_campos()
            Me.Close()
        Catch objException As Exception

        End Try
    End Sub

    Private Sub ImprimirToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        Try
            modRep = 55
            mRep = 1
            ' The report receives the current view, so it prints only the rows left by the active
            ' filter.
            modDataView = davConc
            Dim frmImprimir As New frmIar_ImpReportes()
            frmImprimir.ShowDialog()
            strTipo = "R"
            strActividad = "Reporte: Catálogo de códigos agrupadores SAT."
            ' The security entry is written only after the report dialog returns; any exception is
            ' swallowed.
            Call Registra_seguridad()
        Catch objException As Exception

        End Try
        Cursor.Current = Cursors.Default
    End Sub
End Class
End Namespace
