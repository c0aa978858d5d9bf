Imports System.Data.SqlClient
Namespace JalnoLor
''' <summary>
''' Lists the IarSeguridad log, filtered by day range, user number and activity type, and prints
''' what the filter leaves.
''' </summary>
Public Class frmIar_ConsultarSeguridad

    Dim cnnBDOpe As New SqlConnection
    ''' <summary>
    ''' Limite_Fechas uses this second connection, opened and disposed inside its own call.
    ''' </summary>
    Dim cnnBDOpeFec As New SqlConnection
    Dim dapSeg As New SqlDataAdapter
    Dim dasSeg As New DataSet
    Dim strSeg As String
    Dim davSeg As New DataView
    Dim cmdOpe As New SqlCommand
    Dim strOpe As String
    ''' <summary>
    ''' First and last log dates, loaded into the two pickers.
    ''' </summary>
    Dim datFecha1 As Date
    Dim datFecha2 As Date
    Dim strFiltro As String

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    Private Sub frmIar_ConsultarSeguridad_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Exhibe_Seg()

        Dim clase As New claseResizeForm
        clase.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdSeg
        clase.ResizeGrid()
        Me.CenterToScreen()
        Dim clase_LogoSierra As New claseLogoSierra
        clase_LogoSierra.clase_ExhibeLogo()
        Try
            PicLogo.Image = clase_LogoSierra.clase_picLogo1c
        Catch xe As Exception
        End Try
        ' A failure loading the icon leaves the current icon in place.
        Try
            Me.Icon = clase_LogoSierra.clase_icon
        Catch xe As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Loads the whole log, sets the pickers to its first and last day and clears the filters.
    ''' </summary>
    Private Sub Exhibe_Seg()

        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strSeg = "SELECT * FROM IarSeguridad ORDER BY IarSeguridad_Con"
            dapSeg.SelectCommand = New SqlCommand(strSeg, cnnBDOpe)
            ' A new DataSet each time, so a reload replaces the view rather than adding rows to
            ' the old table.
            dasSeg = New DataSet
            dapSeg.Fill(dasSeg, "tabSeg")
            davSeg = dasSeg.Tables("tabSeg").DefaultView
            grdSeg.DataSource = davSeg
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapSeg.Dispose()
            dasSeg.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

        ' Each of these resets, and the picker changes in Limite_Fechas, fires Filtros_Changed
        ' against the freshly loaded view; the final Procesa_grid still applies the filter when
        ' none of the values actually changed.
        txtUsu.Text = ""
        ' Index 0 stands for no type filter, as Procesa_grid only adds the type when the index is
        ' above 0.
        cmbTip.SelectedIndex = 0
        Limite_Fechas()
        Procesa_grid()

    End Sub

    ''' <summary>
    ''' On an empty log MIN and MAX return DBNull and today's date is used instead.
    ''' </summary>
    Private Sub Limite_Fechas()

        Try
            cnnBDOpeFec.ConnectionString = modstrcnnBDOpe
            cnnBDOpeFec.Open()

            strOpe = "SELECT MIN(IarSeguridad_Fecha) FROM IarSeguridad"
            cmdOpe = New SqlCommand(strOpe, cnnBDOpeFec)
            Try
                ' ExecuteScalar returns an Object that is converted to Date on assignment.
                datFecha1 = cmdOpe.ExecuteScalar
            Catch exc As Exception
                datFecha1 = Today
            End Try

            strOpe = "SELECT MAX(IarSeguridad_Fecha) FROM IarSeguridad"
            cmdOpe = New SqlCommand(strOpe, cnnBDOpeFec)
            Try
                datFecha2 = cmdOpe.ExecuteScalar
            Catch exc As Exception
                datFecha2 = Today
            End Try

            ' Each assignment raises ValueChanged and so refilters the grid.
            dtpFecha1.Value = datFecha1
            dtpFecha2.Value = datFecha2
        Catch exc As Exception

        Finally
            cmdOpe.Dispose()
            cnnBDOpeFec.Close()
            cnnBDOpeFec.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' One handler for all four filters: any change rebuilds the whole filter string.
    ''' </summary>
    Private Sub Filtros_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFecha1.ValueChanged, dtpFecha2.ValueChanged, txtUsu.TextChanged, cmbTip.SelectedIndexChanged
        Procesa_grid()
    End Sub

    ''' <summary>
    ''' Both day ends are inclusive; the user and the type are only applied when given.
    ''' </summary>
    Private Sub Procesa_grid()

        ' Example: user box ' 7 ' and a type entry starting with R give the dates clause followed
        ' by AND (IarSeguridad_NumeroUsuario = '7') AND (IarSeguridad_Tipo = 'R').
        strFiltro = "(IarSeguridad_Fecha >= " & PreparaStr(dtpFecha1.Value.ToShortDateString) & " AND IarSeguridad_Fecha <= " & PreparaStr(dtpFecha2.Value.ToShortDateString) & ")"
        If txtUsu.Text.Trim <> "" Then
            strFiltro = strFiltro & " AND (IarSeguridad_NumeroUsuario = " & PreparaStr(txtUsu.Text) & ")"
        End If
        If cmbTip.SelectedIndex > 0 Then
            ' The type code is the first character of the selected entry's text.
            strFiltro = strFiltro & " AND (IarSeguridad_Tipo = " & PreparaStr(Mid(cmbTip.Text, 1, 1)) & ")"
        End If
        davSeg.RowFilter = strFiltro

        lblTot.Text = davSeg.Count.ToString
        ' Printing is only offered while the filter leaves at least one row.
        ImprimirToolStripButton1.Enabled = davSeg.Count > 0

    End Sub

    ''' <summary>
    ''' Builds a quoted filter literal: quotes are doubled, then the value is trimmed, so " O'Neil "
    ''' becomes 'O''Neil'. Blank input returns the bare word NULL.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            Return "'" & strValor.Trim & "'"
        End If
    End Function

    Private Sub NuevoToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        ' Nuevo reloads the log from the database and resets the dates, user and type filters.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Exhibe_Seg()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        modRep = 34
        ' modFiltros is the readable form of the filters for the report heading, e.g. Del <first
        ' day> al <last day>   Usuario 7.
        modFiltros = "Del " & dtpFecha1.Value.ToShortDateString & " al " & dtpFecha2.Value.ToShortDateString
        If txtUsu.Text.Trim <> "" Then
            modFiltros = modFiltros & "   Usuario " & txtUsu.Text.Trim
        End If
        If cmbTip.SelectedIndex > 0 Then
            modFiltros = modFiltros & "   Tipo " & cmbTip.Text
        End If
        ' The report receives the live view, so what the filters leave is what gets printed.
        modDataView = davSeg
        Dim frm As New frmIar_ImpReportes
        frm.ShowDialog()
        ' Set after the print dialog closes, for the Registra_seguridad call that follows.
        strTipo = "R"
        strActividad = "Reporte: Seguridad."
        Registra_seguridad()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

End Class
End Namespace
