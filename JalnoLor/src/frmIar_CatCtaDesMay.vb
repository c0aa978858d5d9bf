' A lookup dialog that loads the account catalogue from a SQL view once, shows it in a grid, and
' narrows it in memory as the user types. Load tests the connection, resets the filters and fills
' the data; after that, every change to the account box, the name box or the combo rebuilds a
' RowFilter expression on the same DataView, without querying the database again. A double click
' or the insert button copies the current row's account and name into modClaveCnt and modNomCta,
' then closes the form. Print hands the currently filtered view to the report form and logs the
' activity.
Imports JalnoLor
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.Win32

Namespace JalnoLor
Public Class frmIar_CatCtaDesMay
    Inherits System.Windows.Forms.Form

#Region " Declaraciones relativas a este form "

    Private claExhibeLogo As New claseExhibeLogo

    '
    '============================== Variables diversas ==================================
    ' cnnBDCnt: se usa como conexion
    ' dapCuenta: se usa como dataadapter
    ' dasCuenta: se usa como datset
    ' cmdCuenta: se usa como comando que ejecuta procedimiento almacenado o similar
    ' strCuenta: se usa en instrucciones insert o update
    Private cnnBDCnt As New SqlConnection
    Private dapCuenta As New SqlDataAdapter
    Private dasCuenta As New DataSet
    Private cmdCuenta As New SqlCommand
    Private strCuenta As String
    ' davCuenta: dataview principal del grid
    Private davCuenta As New DataView
    ' datCuenta: datatable principal del grid
    Private datCuenta As New DataTable

    Private claRegSeg As New claseRegistraSeguridad

    Private strFiltro As String
    Private strFilNombre, strFilCta As String
    Private strFilBal, strFilRes As String

#End Region

    Private Sub frmCnt_ConsultarCatCtaDesMay_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Cleared first so that a caller sees an empty key when the form closes without a choice
        ' or on a connection failure.
        modClaveCnt = ""

        ' PruebaConexion_BDCnt returns "" on success and the error message otherwise, and it
        ' closes and disposes cnnBDCnt, so Exhibe_grid assigns the connection string again before
        ' reopening the same object.
        If PruebaConexion_BDCnt() <> "" Then
            MessageBox.Show("Interfase a Contabilidad Inactivada." & ControlChars.Cr & modstrBDCnt & " sin conexión.", "Consulta no autorizada...", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Close()
            Exit Sub
        End If

        Inicializar_filtros()

        Exhibe_grid()

        Tool_tips()

        '########################################################

        Dim cmkResizeForm As New claseResizeForm

        ' mGrd is set to this grid before ResizeGrid is called.
        cmkResizeForm.ResizeForm(Me, mWidht, mHeight)
        mGrd = Me.grdCuenta
        cmkResizeForm.ResizeGrid()

        CenterToScreen()

        '########################################################
        Dim clogosierra As New claseLogoSierra
        clogosierra.clase_ExhibeLogo()
        '########################################################

        Try
            ' Logo and icon failures are ignored so the form still opens.
            PicLogo.Image = clogosierra.clase_picLogo1c
        Catch ex As Exception
        End Try

        Try
            Me.Icon = clogosierra.clase_icon
        Catch ex As Exception
        End Try

        '########################################################

        modStrSort = ""

        txtNombre.Focus()
    End Sub

    '============================================================
    '============================== Filtros
    '============================================================
    Private Sub txtNombre_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.TextChanged
        Procesa_grid()
    End Sub
    Private Sub txtCta_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCta.TextChanged
        Procesa_grid()
    End Sub
    Private Sub cmbMay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMay.SelectedIndexChanged
        ' The index is kept as text and read back with Val in Ejecuta_Proceso: 1 limits to aRub
        ' 1-3, 2 limits to aRub 4-5, and any other index applies no aRub limit.
        modBalRes = CStr(cmbMay.SelectedIndex)
        Procesa_grid()
    End Sub

    '============================================================
    '============================== Eventos de grid
    '============================================================
    Private Sub grdCuenta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCuenta.Click, grdCuenta.CurrentCellChanged
        ' Highlights the whole current row so that clicks and keyboard moves show which account
        ' will be returned.
        If grdCuenta.CurrentRowIndex <> -1 Then
            grdCuenta.Select(grdCuenta.CurrentRowIndex)
        End If
    End Sub
    Private Sub grdCuenta_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCuenta.DoubleClick
        If grdCuenta.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Close()
        End If
    End Sub

    '============================================================
    '============================== Inicia procesos
    '============================================================
    Private Sub Procesa_grid()
        ' Only the in-memory view is refiltered; the grid is rebound to it afterwards.
        Ejecuta_Proceso()
        grdCuenta.DataSource = davCuenta
    End Sub

    '============================================================
    '============================== Procedimientos locales
    '============================================================
    '
    Private Sub Ejecuta_Proceso()
        ' Example: account "110", name "caja" and combo index 1 give (aCta LIKE '110*') AND (aNom
        ' LIKE '*caja*') AND (aRub = '1' OR aRub = '2' OR aRub = '3'). The account matches as a
        ' prefix and the name as a contained fragment. Quotes are doubled so a typed quote doesn't
        ' end the literal.
        strFilCta = "(aCta LIKE " + PreparaStr((Me.txtCta.Text) & "*") + ")"
        strFilNombre = "(aNom LIKE '*" & Replace(Me.txtNombre.Text, "'", "''") & "*')"
        strFilBal = "(aRub = '1' OR aRub = '2' OR aRub = '3')"
        strFilRes = "(aRub = '4' OR aRub = '5')"
        strFiltro = ""

        If Me.txtCta.Text <> "" Then
            strFiltro = strFilCta
        End If
        If Me.txtNombre.Text <> "" Then
            If strFiltro = "" Then
                strFiltro = strFilNombre
            Else
                strFiltro = strFiltro & " AND " & strFilNombre
            End If
        End If

        ' Each clause is appended with AND only when one is already present, so an empty box adds
        ' nothing and empty boxes with index 0 leave the filter as "", which shows every row.
        Select Case Val(modBalRes)
            Case 1
                If strFiltro = "" Then
                    strFiltro = strFilBal
                Else
                    strFiltro = strFiltro & " AND " & strFilBal
                End If
            Case 2
                If strFiltro = "" Then
                    strFiltro = strFilRes
                Else
                    strFiltro = strFiltro & " AND " & strFilRes
                End If
        End Select

        ' A bad pattern, such as a "*" typed in the middle of the name, makes the assignment
        ' throw. The exception is swallowed and modStrFiltro keeps the last expression that was
        ' accepted.
        Try
            davCuenta.RowFilter = strFiltro
            modStrFiltro = strFiltro
        Catch ex As System.Data.InvalidExpressionException
        End Try
    End Sub

    Private Sub Inactivar_campos()
        grdCuenta.Enabled = False
        Me.NuevoToolStripButton.Enabled = False
        Me.ImprimirToolStripButton.Enabled = False
    End Sub

    Private Sub Asigna_campos()
        ' Indexing through davCuenta uses the filtered, sorted order the grid shows, so the row
        ' matches what the user clicked. When there is no valid row, the insert button's Try
        ' swallows the error and leaves the form open.
        modClaveCnt = davCuenta.Item(grdCuenta.CurrentRowIndex)("aCta").ToString().Trim()
        modNomCta = davCuenta.Item(grdCuenta.CurrentRowIndex)("aNom").ToString().Trim()
    End Sub

    Private Sub Tool_tips()
        '  Agregar tool tips para ayudar al usuario.
        ToolTip1.SetToolTip(Me.grdCuenta, "Doble click en registro para insertar" & Chr(13) & "Click en columna para ordenar")
    End Sub

    ''' <summary>
    ''' Runs once at load: it fills the DataSet and binds its table's default view. In Finally, the
    ''' adapter, the DataSet and the connection are closed or disposed, and the grid goes on using
    ''' the filled table.
    ''' </summary>
    Private Sub Exhibe_grid()
        '##################################################################################################################
        Try
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()

            '==================================== Consulta
            strCuenta = "SELECT * FROM vwCatCtaM123 "

            '==================================== Llena dataset
            dapCuenta.SelectCommand = New SqlCommand(strCuenta, cnnBDCnt)

            '==================================== Llena dataset
            dasCuenta = New DataSet()
            dapCuenta.Fill(dasCuenta, "grdCuenta")
            '==================================== Crea datatable a partir del
            '==================================== dataset (en el load)
            datCuenta = dasCuenta.Tables("grdCuenta")

            '==================================== Llena grid
            If Not dasCuenta Is Nothing Then
                '==================================== Crea dataview a partir del
                '==================================== datatable (en el load)
                davCuenta = New DataView
                ' The default view replaces the DataView made on the line above, and it is the
                ' view that every later RowFilter changes.
                davCuenta = dasCuenta.Tables("grdCuenta").DefaultView
                grdCuenta.DataSource = davCuenta
            End If
            '########################################################

        Catch ex As Exception
            ' Err.Number and Err.Description report the same exception through the VB error
            ' object.
            MessageBox.Show("Error al exhibir grid: " & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            'Ejecuta siempre que se sale de error o not error
            dapCuenta.Dispose()
            dasCuenta.Dispose()
            cnnBDCnt.Close()
            cnnBDCnt.Dispose()
        End Try
    End Sub

    Private Sub Inicializar_filtros()
        txtCta.Text = ""
        txtNombre.Text = ""
        ' Index 0 is the choice without an aRub limit. Setting it raises SelectedIndexChanged only
        ' when the index actually changes, and that handler resets modBalRes.
        cmbMay.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Example: " ab'c* " becomes 'ab''c*', because quotes are doubled and the value is trimmed and
    ''' wrapped in quotes. A blank value gives the bare word NULL.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        'Esta funcion recibe un valor string y lo
        'acondiciona para concatenar a sql statement

        'Si valor vacio, genera NULL
        If strValor.Trim = "" Then
            PreparaStr = "NULL"
            Exit Function
        End If

        strValor = Replace$(strValor, "'", "''")
        PreparaStr = "'" & strValor.Trim & "'"
    End Function

    ''' <summary>
    ''' If the connection is already open it returns "" without testing.
    ''' </summary>
    Public Function PruebaConexion_BDCnt(Optional ByVal UserName As String = "", Optional ByVal Password As String = "", Optional ByVal DataSource As String = "") As String
        ' "" = Si conecta
        ' Cualquier otro valor es error y falla conexion

        If cnnBDCnt.State <> ConnectionState.Open Then
            Try
                cnnBDCnt.ConnectionString = modstrcnnBDCnt
                cnnBDCnt.Open()

                Return ""

            Catch ex As Exception
                Return ex.Message
            Finally
                ' Finally runs even after Return, so the test connection is closed and disposed
                ' whether the open worked or failed.
                cnnBDCnt.Close()
                cnnBDCnt.Dispose()
            End Try
        Else
            Return ""
        End If

    End Function

    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor

        ' If the fields are already empty, resetting them raises no change events, so Procesa_grid
        ' is called explicitly to reapply the cleared filter.
        Inicializar_filtros()

        Procesa_grid()

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub InsertarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertarToolStripButton.Click
        Try
            Asigna_campos()
            Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ImprimirToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor

        Try

            modRep = 41
            ' Both module values are set before the report form is shown, and the view passed in
            ' carries the current RowFilter, so the report holds the same rows as the grid.
            modDataView = davCuenta

            Dim frm_Rpt As New frmIar_ImpReportes
            frm_Rpt.ShowDialog()

            ' The activity is logged only after the report dialog has closed with no exception.
            strTipo = "R"
            strActividad = "Reporte: Catálogo de cuentas. Desde Mayores. "
            Registra_seguridad()

        Catch ex As Exception
            MessageBox.Show("Error al imprimir reporte: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Cursor.Current = Cursors.Default
    End Sub

End Class
End Namespace
