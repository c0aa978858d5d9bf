' Runs a lookup form that loads every row of SegUsuarios into a grid and lets the user pick one
' user, handing the choice back through shared module variables before closing. Loading fills the
' status bar, clears the earlier selection, binds the grid, then sizes and centers the form and
' sets its logo. The grid's current row index is read against the table's default view. Printing
' sends that same view to the report form and records the action.
Imports System.Data.SqlClient
Namespace JalnoLor
Public Class frmIar_ConsultarUsuarios
    Inherits System.Windows.Forms.Form
    Dim claExhibeLogo As New claseExhibeLogo

    Dim cnnBDSEG As New SqlConnection
    Dim dapUsuarios As New SqlDataAdapter
    Dim dasUsuarios As New DataSet
    Dim cmdUsuarios As New SqlCommand
    Dim strUsuarios As String
    Dim davUsuarios As New DataView
    Dim intMensaje As Integer
    Dim intRenglon As Integer = -1
    Dim intCol As Integer = -1
    Dim intColAnt As Integer = -1
    Dim strColSort As String

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub frmVip_ConsultarUsuarios_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sbaPrincipal.Panels(0).Text = modClaveLicencia
        sbaPrincipal.Panels(1).Text = modNombreEmpresa
        sbaPrincipal.Panels(2).Text = modClaveUsuarioAcceso
        sbaPrincipal.Panels(3).Text = modNombreUsuarioAcceso
        ' Blanks the shared selection values, so a caller that reads modClave after the form
        ' closes gets an empty key when nothing was chosen.
        modClaveUsuario = ""
        modStrFiltro = ""
        modStrSort = ""
        modClave = ""
        Exhibe_grid()
        Tool_tips()
        Dim CResizeform As New claseResizeForm
        CResizeform.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdUsuarios
        CResizeform.ResizeGrid()
        CenterToScreen()
        Dim myObj As New claseLogoSierra
        myObj.clase_ExhibeLogo()
        Try
            PicLogo.Image = myObj.clase_picLogo1c
        Catch ex As Exception
        End Try
        Try
            Me.Icon = myObj.clase_icon
        Catch ex As Exception
        End Try
        modStrSort = ""
    End Sub

    Private Sub grdUsuarios_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdUsuarios.Click, grdUsuarios.CurrentCellChanged, grdUsuarios.DoubleClick, grdUsuarios.DoubleClick
        ' CurrentRowIndex is -1 when the grid has no rows, so nothing is highlighted for an empty
        ' table.
        If grdUsuarios.CurrentRowIndex <> -1 Then
            grdUsuarios.Select(grdUsuarios.CurrentRowIndex)
        End If
    End Sub
    Private Sub grdUsuarios_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdUsuarios.DoubleClick
        ' A double-click on a row copies the row's values out and closes the form, which ends the
        ' lookup.
        If grdUsuarios.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    Private Sub Asigna_campos()
        ' davUsuarios is the DefaultView that the bound grid sorts when a column header is
        ' clicked, so the grid's row index still points to the same record after sorting.
        modClave = davUsuarios(grdUsuarios.CurrentRowIndex).Item("SegUsuarios_ClaveUsuario").ToString.Trim
        modNol = davUsuarios(grdUsuarios.CurrentRowIndex).Item("SegUsuarios_NombreUsuario").ToString.Trim
        modNoc = davUsuarios(grdUsuarios.CurrentRowIndex).Item("SegUsuarios_NombreCorto").ToString.Trim
    End Sub

    Private Sub Tool_tips()
        ToolTip1.SetToolTip(Me.grdUsuarios, "Doble click en registro para insertar" & Chr(13) & _
            "Click en columna para ordenar")
    End Sub
    Private Sub Exhibe_grid()
        Try
            ' The connection is opened only for the fill. The Finally block closes and disposes it
            ' whether the query works or fails.
            cnnBDSEG.ConnectionString = modstrCnnBDSEG
            cnnBDSEG.Open()
            strUsuarios = "SELECT * FROM SegUsuarios "
            dapUsuarios = New SqlDataAdapter(strUsuarios, cnnBDSEG)
            dasUsuarios = New DataSet
            dapUsuarios.Fill(dasUsuarios, "SegUsuarios")
            If Not dasUsuarios Is Nothing Then
                grdUsuarios.DataSource = dasUsuarios.Tables("SegUsuarios")
                davUsuarios = dasUsuarios.Tables("SegUsuarios").DefaultView
                ' Selecting row 0 runs only when the table returned at least one row.
                If grdUsuarios.CurrentRowIndex <> -1 Then
                    grdUsuarios.Select(0)
                End If
            End If
        Catch ex As Exception
            ' A failed query shows the error number and description, and the grid stays empty.
            MessageBox.Show("Error al exhibir grid:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapUsuarios.Dispose()
            dasUsuarios.Dispose()
            cnnBDSEG.Close()
            cnnBDSEG.Dispose()
        End Try
    End Sub
    Private Sub InsertarToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsertarToolStripButton.Click
        ' If no row is current, the exception stops the code before Close, so the form stays open.
        Try
            Asigna_campos()
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ImprimirToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        Try
            ' The report form reads modDataView and modRep, so it prints the rows in the order the
            ' grid currently shows.
            modDataView = davUsuarios
            modRep = 91
            Dim CFrmReportes As New frmIar_ImpReportes
            CFrmReportes.ShowDialog()
            ' The access is logged as a report action only after the report dialog has closed.
            strTipo = "R"
            strActividad = "Reporte: Catálogo de usuarios"
            Registra_seguridad()
        Catch ex As Exception
        End Try
        Cursor.Current = Cursors.Default
    End Sub

End Class
End Namespace
