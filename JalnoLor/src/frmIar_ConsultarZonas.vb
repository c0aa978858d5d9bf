' Runs a zone lookup window. On load it fills a grid once from vwZon, and typing in the name box
' then narrows those rows in memory through the DataView's RowFilter. Double-clicking a row or
' pressing Insert copies that row's aCve into modClaveZon and closes the form, so the caller reads
' the choice from that shared variable. Print hands the currently filtered view to the report form
' and then logs the activity.
Imports System.Data.SqlClient
Namespace JalnoLor
Public Class frmIar_ConsultarZonas
    Private claExhibeLogo As New claseExhibeLogo

    ''' <summary>
    ''' These ADO.NET objects serve only the one-time load in Exhibe_grid; davGpo outlives it as the
    ''' filter and report source.
    ''' </summary>
    Private cnnBDOpe As New SqlConnection
    Private dapGpo As New SqlDataAdapter
    Private dasGpo As New DataSet
    Private cmdGpo As New SqlCommand
    Private strGpo As String
    Private davGpo As New DataView
    Private datGpo As New DataTable


    Private claRegSeg As New claseRegistraSeguridad


    Private strFiltro As String
    Private strFilNombre As String

    Private Sub frmCnt_ConsultaGpo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        modClaveGpo = ""
        Inicializar_filtros()
        Exhibe_grid()
        Tool_tips()
        modStrSort = ""
        txtNombre.Focus()
        If modStaRep = 1 Then
            InsertarToolStripButton.Enabled = False
        End If
        'Resize Form
        Dim clase_RF As New claseResizeForm
        clase_RF.ResizeForm(Me, mWidht, mHeight)

        ' mGrd is set before ResizeGrid is called, because that call takes no grid argument.
        mGrd = grdGpo
        clase_RF.ResizeGrid()
        CenterToScreen()

        'Conseguir Logo y mostrarlo
        Dim cla As New claseLogoSierra
        cla.clase_ExhibeLogo()
        ' Failures while loading the logo or the icon are ignored, so the form still opens without
        ' them.
        Try
            PicLogo.Image = cla.clase_picLogo1c
        Catch ex As Exception

        End Try

        Try
            Me.Icon = cla.clase_icon
        Catch ex As Exception

        End Try
        txtNombre.Focus()

    End Sub

    Private Sub txtNombre_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNombre.TextChanged
        Procesa_grid()
    End Sub

    ''' <summary>
    ''' This handler runs for both clicks and current-cell changes, so the whole current row stays
    ''' highlighted; -1 means there is no current row, as in an empty grid.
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
    ''' Builds a DataView LIKE expression on aDes. Wildcards and brackets are wrapped in brackets so
    ''' they match literally, and quotes are doubled. For example, typing 50% gives (aDes LIKE
    ''' '*50[%]*'). An empty box gives an empty filter, which shows all rows.
    ''' </summary>
    Private Sub Ejecuta_Proceso()
        Dim strTexto As String = ""
        For Each ch As Char In txtNombre.Text
            Select Case ch
                Case "*"c, "%"c, "["c, "]"c
                    strTexto &= "[" & ch & "]"
                Case "'"c
                    strTexto &= "''"
                Case Else
                    strTexto &= ch
            End Select
        Next
        strFilNombre = ("(aDes" & " " & "LIKE " & "'" & "*" & strTexto & "*" & "'" & ")")

        strFiltro = ""
        If txtNombre.Text <> "" Then
            strFiltro = strFilNombre
        End If

        davGpo.RowFilter = strFiltro
        ' The same filter string is published in modStrFiltro for use outside this form.
        modStrFiltro = strFiltro

    End Sub

    Private Sub Inactivar_campos()
        grdGpo.Enabled = False
        NuevoToolStripButton.Enabled = False
        InsertarToolStripButton.Enabled = False
    End Sub

    Private Sub Asigna_campos()
        ' The index points into davGpo, so it follows the filtered, sorted rows the grid shows. If
        ' no row is current, the -1 index throws.
        modClaveZon = davGpo(grdGpo.CurrentRowIndex).Item("aCve").ToString.Trim
    End Sub

    Private Sub Tool_tips()
        ToolTip1.SetToolTip(grdGpo, "Doble click en registro para insertar" & Chr(13) & "Click en columna para ordenar")
    End Sub

    ''' <summary>
    ''' Opens the connection just long enough to fill the DataSet. The Finally block always closes
    ''' it, so later filtering runs entirely in memory. On error the message is shown and the grid
    ''' stays unbound.
    ''' </summary>
    Private Sub Exhibe_grid()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strGpo = "SELECT * FROM vwZon "
            dapGpo.SelectCommand = New SqlClient.SqlCommand(strGpo, cnnBDOpe)
            dasGpo = New DataSet
            dapGpo.Fill(dasGpo, "grdGpo")
            datGpo = dasGpo.Tables("grdGpo")
            If Not dasGpo Is Nothing Then
                davGpo = New DataView
                davGpo = dasGpo.Tables("grdGpo").DefaultView
                grdGpo.DataSource = davGpo
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapGpo.Dispose()
            dasGpo.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub

    Private Sub Inicializar_filtros()
        txtNombre.Text = ""
    End Sub

    ''' <summary>
    ''' Returns the SQL literal NULL for blank or whitespace input. Otherwise it doubles quotes,
    ''' trims and wraps the value, so " ab'c " becomes 'ab''c'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            PreparaStr = "NULL"
            Exit Function
        End If

        strValor = Replace(strValor, "'", "''")
        PreparaStr = "'" & strValor.Trim & "'"
    End Function

    ''' <summary>
    ''' Clears the name box and reapplies the now-empty filter, so every row shows again.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        Inicializar_filtros()
        Procesa_grid()
        Cursor.Current = Cursors.Default
    End Sub


    ''' <summary>
    ''' Any exception, such as one from having no current row, is swallowed, so the form simply
    ''' stays open.
    ''' </summary>
    Private Sub InsertarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertarToolStripButton.Click
        Try
            Asigna_campos()
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ImprimirToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        Try
            modRep = 51
            ' The report receives the view with its current RowFilter, so it prints only the rows
            ' the user sees.
            modDataView = davGpo
            Dim frmRep As New frmIar_ImpReportes
            frmRep.ShowDialog()
            frmRep.Dispose()
            ' Logging runs only after the report window closes; an exception before it skips the
            ' log and is shown to the user.
            strTipo = "R"
            strActividad = "Reporte: Zonas."
            Registra_seguridad()
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Cursor.Current = Cursors.Default

    End Sub
End Class
End Namespace
