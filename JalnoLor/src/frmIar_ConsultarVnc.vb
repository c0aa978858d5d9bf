Imports System.Data.SqlClient
Namespace JalnoLor
''' <summary>
''' Lists the sales of the installed day that were not considered (vwVnc: products with no row in
''' the reference table), with their totals, filtered by terminal, and prints them.
''' </summary>
Public Class frmIar_ConsultarVnc

    ''' <summary>
    ''' Each query method has its own connection, opened and disposed within that method's call.
    ''' </summary>
    Private cnnBDOpe As New SqlClient.SqlConnection
    Private cnnBDOpePos As New SqlClient.SqlConnection
    Private cnnBDOpeCdx As New SqlClient.SqlConnection
    Private cmdPos As New SqlClient.SqlCommand
    Private darPos As SqlClient.SqlDataReader
    Private strPos As String
    Private dapCdx As New SqlDataAdapter
    Private dasCdx As New DataSet
    Private strCdx As String
    Private davCdx As New DataView
    Private cmdOpe As New SqlClient.SqlCommand
    Private darOpe As SqlClient.SqlDataReader
    Private strPrm As String
    ''' <summary>
    ''' Key of the OpePrm row that holds the sale date.
    ''' </summary>
    Private strClavePrm As String = "0001"
    ''' <summary>
    ''' Sale date shown in the caption and the report heading; Leer_FechaVta2 defaults it to today.
    ''' </summary>
    Private datFecVta As Date
    Private strFiltro As String
    Private strFilPos As String
    ''' <summary>
    ''' Set by Leer_Pos: True only when OpePos holds the typed key.
    ''' </summary>
    Private bolExistePos As Boolean
    ''' <summary>
    ''' Sums of aImp and aCan over the rows the view currently shows, recomputed by
    ''' Calcular_decTotImp.
    ''' </summary>
    Private decTotImp As Decimal
    Private decTotPlus As Decimal

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    Private Sub frmIar_ConsultarVnc_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        modClavePos = ""
        ' strCdx must hold the query before Exhibe_Cdx runs, as Exhibe_Cdx builds its command from
        ' it.
        strCdx = "SELECT * FROM vwVnc ORDER BY aPos, aPlu"
        Exhibe_Cdx()
        Exhibe_totales()
        Inicializar_camposTxt()
        ' Read before the caption and label below, which show datFecVta.
        Leer_FechaVta2()
        grdCdx.CaptionText = "VENTA  DE  PLUS  NO  CONSIDERADAS,    DEL  DIA  " & datFecVta.ToShortDateString
        lblFecVta.Text = datFecVta.ToShortDateString
        Dim clase As New claseResizeForm
        clase.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdCdx
        clase.ResizeGrid()
        Me.CenterToScreen()
        Dim clase_LogoSierra As New claseLogoSierra
        clase_LogoSierra.clase_ExhibeLogo()
        Try
            PicLogo.Image = clase_LogoSierra.clase_picLogo1c
        Catch xe As Exception
        End Try
        Try
            Me.Icon = clase_LogoSierra.clase_icon
        Catch xe As Exception
        End Try
        txtPos.Focus()

    End Sub

    ''' <summary>
    ''' The lookup runs only when the box holds MaxLength characters, which is 2. Shorter input
    ''' waits for Enter or Down to pad it; an empty box shows every terminal.
    ''' </summary>
    Private Sub txtPos_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPos.TextChanged

        ' Example: typing 3 does nothing yet; Enter pads it to 03, which raises TextChanged again
        ' with length 2 and runs the lookup.
        If Len(txtPos.Text) = txtPos.MaxLength Then
            Leer_Pos()
            If bolExistePos Then
                Procesa_grid()
                ErrorProv.SetError(txtPos, "")
            Else
                ' An unknown key leaves the previous filter and totals in place and only flags the
                ' box.
                ErrorProv.SetError(txtPos, "No existe terminal pos")
            End If
        ElseIf txtPos.Text = "" Then
            lblPos.Text = ""
            Procesa_grid()
        End If

    End Sub

    Private Sub txtPos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPos.KeyDown

        If e.KeyCode = System.Windows.Forms.Keys.Enter Or e.KeyCode = System.Windows.Forms.Keys.Down Then
            If Len(txtPos.Text) <> 0 Then
                ' Left-pads with zeros to two characters, e.g. 7 becomes 07; at full length StrDup
                ' gets 0 and the text is unchanged.
                txtPos.Text = StrDup(2 - Len(txtPos.Text), "0") & txtPos.Text
            End If
        End If

    End Sub

    Private Sub txtPos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPos.KeyPress

        ' Enter, Tab and Escape characters are swallowed (Enter is handled in KeyDown); other keys
        ' pass only if they are digits or control keys such as Backspace.
        If e.KeyChar = Chr(Keys.Enter) Or e.KeyChar = Chr(Keys.Tab) Or e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
        ElseIf Not (Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If

    End Sub

    Private Sub mnuConPos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuConPos.Click

        ' The lookup clears modClavePos when it loads, so an empty key means nothing was chosen;
        ' assigning a key raises TextChanged, which validates it and filters.
        Dim frm As New frmIar_ConsultarTerminalesPos
        frm.ShowDialog()
        If modClavePos <> "" Then
            txtPos.Text = modClavePos
        End If
        txtPos.Focus()

    End Sub

    Private Sub Procesa_grid()

        ' Built on every call but used only when the box has text, e.g. 07 gives (aPos = '07'); an
        ' empty box clears the filter.
        strFilPos = "(aPos = " & PreparaStr(txtPos.Text) & ")"
        strFiltro = ""
        If txtPos.Text <> "" Then strFiltro = strFilPos
        davCdx.RowFilter = strFiltro
        ' Totals are recomputed from the newly filtered rows.
        Exhibe_totales()

    End Sub

    Private Sub Calcular_decTotImp()

        decTotImp = 0
        decTotPlus = 0
        ' Iterating the DataView visits only rows that pass its RowFilter.
        For Each drvVnc As DataRowView In davCdx
            decTotImp = decTotImp + CDec(drvVnc("aImp"))
            decTotPlus = decTotPlus + CDec(drvVnc("aCan"))
        Next

    End Sub

    Private Sub Inicializar_camposTxt()

        txtPos.Text = ""
        lblPos.Text = ""
        ErrorProv.SetError(txtPos, "")

    End Sub

    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click

        ' Only Click is handled here, so moving with the keyboard does not select the whole row.
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If

    End Sub

    ''' <summary>
    ''' Leer_Pos opens and disposes its own connection. The terminal name comes from column ordinal
    ''' 1, and lblPos keeps its old text if that read fails.
    ''' </summary>
    Private Sub Leer_Pos()

        Try
            ' Reset first, so a failed connection or query reports the terminal as missing.
            bolExistePos = False
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            cnnBDOpePos.Open()
            strPos = "SELECT * FROM OpePos WHERE OpePos_Cve = @Cve"
            cmdPos = New SqlClient.SqlCommand(strPos, cnnBDOpePos)
            cmdPos.Parameters.AddWithValue("@Cve", txtPos.Text.Trim)
            darPos = cmdPos.ExecuteReader()
            ' Read is only called when a row exists, and that first row decides.
            If darPos.HasRows AndAlso darPos.Read Then
                Try
                    lblPos.Text = darPos.GetString(1).Trim
                Catch ex As Exception
                End Try
                bolExistePos = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdPos.Dispose()
            ' The reader is never created if the query fails, hence the Nothing check; it is
            ' closed before its connection.
            If darPos IsNot Nothing Then darPos.Close()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try

    End Sub

    Private Sub Exhibe_Cdx()

        Try
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()
            dapCdx.SelectCommand = New SqlClient.SqlCommand(strCdx, cnnBDOpeCdx)
            dasCdx = New DataSet
            dapCdx.Fill(dasCdx, "tabCdx")
            ' Replaces davCdx, so any terminal filter on the old view is lost; Load and Nuevo
            ' clear txtPos afterwards.
            davCdx = dasCdx.Tables("tabCdx").DefaultView
            grdCdx.DataSource = davCdx
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try
        ' Printing is enabled only when the reloaded view has rows.
        ImprimirToolStripButton1.Enabled = davCdx.Count > 0

    End Sub

    Private Sub Exhibe_totales()

        Calcular_decTotImp()
        lblTot.Text = davCdx.Count.ToString
        ' Example: 1234.5 shows as 1,234.50 and a quantity of 12.0 as 12.
        lblImp.Text = Format(decTotImp, "#,##0.00")
        lblCan.Text = Format(decTotPlus, "#,##0")

    End Sub

    ''' <summary>
    ''' Quotes are doubled and the value trimmed, so ' 07 ' becomes '07'; blank returns NULL, a
    ''' value Procesa_grid builds but never applies.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            Return "'" & strValor.Trim & "'"
        End If
    End Function

    ''' <summary>
    ''' Reads the sale date from OpePrm key "0001" by column ordinal 68 and falls back to today when
    ''' there is no row or the value is not a date.
    ''' </summary>
    Private Sub Leer_FechaVta2()

        Try
            ' Today is set before connecting, so a connection error also leaves today's date.
            datFecVta = Today.Date
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = @Cve"
            cmdOpe = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            cmdOpe.Parameters.AddWithValue("@Cve", strClavePrm)
            darOpe = cmdOpe.ExecuteReader()
            If darOpe.HasRows AndAlso darOpe.Read Then
                Try
                    datFecVta = darOpe.GetDateTime(68)
                Catch ex As Exception
                    datFecVta = Today.Date
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub

    Private Sub NuevoToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Reload, then clear the box; clearing a non-empty box already refilters and re-totals,
        ' and the explicit Exhibe_totales covers a box that was already empty.
        Exhibe_Cdx()
        Inicializar_camposTxt()
        Exhibe_totales()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        txtPos.Focus()

    End Sub

    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        modRep = 31
        ' Values for the report heading: the sale date, then the store number and name and, if a
        ' terminal is filtered, its key and name, e.g. '   <store> <name>  07 <terminal name>,'.
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If txtPos.Text <> "" Then
            modFiltros = modFiltros & "  " & txtPos.Text & " " & lblPos.Text.Trim & ","
        End If
        ' The report receives the live view, so any terminal filter in effect is what gets
        ' printed.
        modDataView = davCdx
        Dim frm As New frmIar_ImpReportes
        frm.ShowDialog()
        ' Set after the print dialog closes, for the Registra_seguridad call that follows.
        strTipo = "R"
        strActividad = "Reporte: Ventas no consideradas."
        Registra_seguridad()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        txtPos.Focus()

    End Sub

End Class
End Namespace
