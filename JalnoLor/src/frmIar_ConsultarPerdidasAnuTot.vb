Namespace JalnoLor
''' <summary>
''' Loss analysis of the year: the monthly totals of vwAnvAnuTot2 (net sale, cost and the losses
''' the sale installation wrote to OpeRot) with the loss as a percentage of the net sale, filtered
''' by branch, and printed.
''' </summary>
Public Class frmIar_ConsultarPerdidasAnuTot
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared by Leer_FechaVta2 and Leer_LocAsignada. Each one sets the connection string, opens it
    ''' and closes it in its own Finally block.
    ''' </summary>
    Dim cnnBDOpe As New SqlClient.SqlConnection
    ''' <summary>
    ''' Used only by Exhibe_Cdx, which opens it and disposes it on every load, including each reload
    ''' from NuevoToolStripButton.
    ''' </summary>
    Dim cnnBDOpeCdx As New SqlClient.SqlConnection
    'Query para Análisis anual
    Dim dapCdx As New SqlClient.SqlDataAdapter
    Dim dasCdx As New DataSet
    Dim strCdx As String
    ''' <summary>
    ''' The view drives the RowFilter, the visible totals and the printout. Exhibe_Cdx replaces it
    ''' with a fresh DefaultView that has no filter, so Procesa_grid must run after every load.
    ''' </summary>
    Dim davCdx As New DataView
    'Query para OpePrm
    Dim darOpe As SqlClient.SqlDataReader
    Dim cmdOpe As New SqlClient.SqlCommand
    Dim strPrm As String
    ''' <summary>
    ''' Key of the OpePrm row that both readers fetch.
    ''' </summary>
    Dim strClavePrm As String = "0001"
    Dim datFecVta As Date
    Dim strFiltro, strFilSuc As String
    Dim intJ As Integer
    ''' <summary>
    ''' Scratch values for the per-row loop in Calcular_Porcentajes, overwritten on each row.
    ''' </summary>
    Dim decNet, decCto, decPer, decPor, decPpe As Decimal
    ''' <summary>
    ''' decTotPpe stays a field because Imprimir_reporte passes it to the report as modPorc.
    ''' </summary>
    Dim decTotNet, decTotPer, decTotPpe As Decimal

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmIar_ConsultarPerdidasAnuTot_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Leer_FechaVta2()
        grdCdx.CaptionText = "PERDIDAS  ANUAL"
        lblFecVta.Text = datFecVta.ToShortDateString
        ' This overwrites modNumLoc and modNomLoc. The branch box below takes modNumLoc, and the
        ' report heading uses both.
        Leer_LocAsignada()

        strCdx = "SELECT * FROM vwAnvAnuTot2 ORDER BY aMes"
        Exhibe_Cdx()

        ' Character 89 of modVecFac decides whether the branch box appears. When it is hidden, the
        ' box is emptied so no branch condition applies.
        If Mid(modVecFac, 89, 1) = "1" Then
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If
        ' Setting txtSuc.Text raises TextChanged only when the text changes. This call covers the
        ' case where it stays empty, so totals are shown either way.
        Procesa_grid()

        Dim clase_resizeBoton = New claseResizeForm
        clase_resizeBoton.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdCdx
        clase_resizeBoton.ResizeGrid()
        Me.CenterToScreen()

        Dim claLogo As New claseLogoSierra()
        claLogo.clase_ExhibeLogo()
        Try
            PicLogo.Image = claLogo.clase_picLogo1c
        Catch expLogo As Exception
        End Try
        Try
            Me.Icon = claLogo.clase_icon
        Catch expicono As Exception
        End Try

    End Sub

    Private Sub Filtros_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSuc.TextChanged
        Procesa_grid()
    End Sub

    Private Sub Procesa_grid()
        ' LIKE with a trailing "*" matches the branch by prefix; an empty branch box removes the
        ' filter.
        strFilSuc = "(aNumSuc LIKE " & PreparaStr(txtSuc.Text + "*") & ")"
        strFiltro = ""
        If txtSuc.Text <> "" Then strFiltro = strFilSuc
        davCdx.RowFilter = strFiltro
        Exhibe_totales()
    End Sub

    Private Sub Exhibe_Cdx()
        Try
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()
            dapCdx.SelectCommand = New SqlClient.SqlCommand(strCdx, cnnBDOpeCdx)
            dasCdx = New DataSet
            dapCdx.Fill(dasCdx, "tabCdx")
            ' The new view starts with no RowFilter, so Calcular_Porcentajes below reaches every
            ' loaded row, not just those of the current branch.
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

        Calcular_Porcentajes()

    End Sub

    ''' <summary>
    ''' Fills the derived columns of every row: profit, cost percentage and the loss percentage of
    ''' the net sale. A net of zero or below gives 0.
    ''' </summary>
    Private Sub Calcular_Porcentajes()
        ' Each row has its own Try, so a row with an unusable value shows a message and the loop
        ' goes on to the next row.
        For intJ = 0 To davCdx.Count - 1
            Try
                decNet = davCdx.Item(intJ).Item("aNet")
                decCto = davCdx.Item(intJ).Item("aCto")
                decPer = davCdx.Item(intJ).Item("aPer")
                If decNet <= 0 Then
                    decPor = 0
                    decPpe = 0
                Else
                    ' Example: cost 700 on net 1000 gives 70. When character 167 of modVecCom is
                    ' "1", it becomes 100 minus that, which is 30.
                    decPor = (decCto / decNet) * 100
                    If Mid(modVecCom, 167, 1) = "1" Then decPor = 100 - decPor
                    ' Example: loss 30 on net 1000 is 3.0.
                    decPpe = (decPer / decNet) * 100
                End If
                ' aDif is set even when net is zero or below. Example: net 0 and cost 50 give -50.
                davCdx.Item(intJ).Item("aDif") = decNet - decCto
                davCdx.Item(intJ).Item("aPor") = decPor
                davCdx.Item(intJ).Item("aPpe") = decPpe
            Catch ExCalPor As Exception
                MessageBox.Show(ExCalPor.Message.ToString)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Totals cover only the rows the current RowFilter leaves visible.
    ''' </summary>
    Private Sub Exhibe_totales()
        decTotNet = 0
        decTotPer = 0
        ' A For Each over the DataView yields only the rows the filter leaves. Values are summed
        ' as loaded, with no null check.
        For Each drvCdx As DataRowView In davCdx
            decTotNet = decTotNet + drvCdx("aNet")
            decTotPer = decTotPer + drvCdx("aPer")
        Next
        ' Guards against division by zero. Example: total loss 50 on total net 2000 gives 2.5,
        ' shown with one decimal.
        If decTotNet = 0 Then
            decTotPpe = 0
        Else
            decTotPpe = (decTotPer / decTotNet) * 100
        End If

        lblTot.Text = davCdx.Count.ToString
        lblNeta.Text = Format(decTotNet, "#,##0.00")
        lblPer.Text = Format(decTotPer, "#,##0.00")
        lblPpe.Text = Format(decTotPpe, "##0.0")
        ' With no visible rows, nothing can be printed.
        ImprimirToolStripButton1.Enabled = davCdx.Count > 0
    End Sub

    ''' <summary>
    ''' Blank text gives the bare word NULL. Otherwise quotes are doubled and the text is wrapped.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        ' Procesa_grid always adds "*" before calling, so this branch is not reached from there.
        ' For example, branch " 12" becomes '12*' after trimming.
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            Return "'" + strValor.Trim + "'"
        End If
    End Function

    ''' <summary>
    ''' The sale date is column 68 of OpePrm row "0001", read by position; the assigned location
    ''' and its name are columns 119 and 120.
    ''' </summary>
    Private Sub Leer_FechaVta2()
        Try
            ' Today is set before the read, so a missing row or a failed query still leaves a date
            ' to show.
            datFecVta = Today.Date
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = @Cve"
            cmdOpe = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            cmdOpe.Parameters.AddWithValue("@Cve", strClavePrm)
            darOpe = cmdOpe.ExecuteReader()
            ' No matching row leaves the default date. Only the first row is read.
            If darOpe.HasRows AndAlso darOpe.Read() Then
                Try
                    ' The inner Catch covers a null or non-date value in that column.
                    datFecVta = darOpe.GetDateTime(68)
                Catch
                    datFecVta = Today.Date
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            ' The reader may be Nothing if the failure comes before ExecuteReader runs.
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    Private Sub Leer_LocAsignada()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = @Cve"
            cmdOpe = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            cmdOpe.Parameters.AddWithValue("@Cve", strClavePrm)
            darOpe = cmdOpe.ExecuteReader()
            If darOpe.HasRows AndAlso darOpe.Read() Then
                Try
                    ' A null or non-text value in column 119 falls back to "000".
                    mstrLoc = darOpe.GetString(119).Trim
                Catch
                    mstrLoc = "000"
                End Try
                ' This is set only when the row exists. Otherwise modNumLoc keeps whatever value
                ' it already had.
                modNumLoc = mstrLoc
                Try
                    modNomLoc = darOpe.GetString(120).Trim
                Catch
                    modNomLoc = ""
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

    ''' <summary>
    ''' The report form gets all its data through module variables, which must be set before
    ''' ShowDialog.
    ''' </summary>
    Private Sub Imprimir_reporte()
        Cursor.Current = Cursors.WaitCursor
        ' For the yearly report, the heading gets the word ANUAL instead of a date.
        modFecVta = "ANUAL"

        modFiltros = ""
        ' Example: location 001, name CENTRO and branch filter 001 give "   001 CENTRO   -
        ' PERDIDAS ANUAL    -   001".
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        modFiltros = modFiltros & "   - PERDIDAS ANUAL "
        If txtSuc.Text <> "" Then
            modFiltros = modFiltros & "   -   " & txtSuc.Text
        End If

        modPorc = decTotPpe
        modRep = 28
        ' Passing the view prints only the rows the branch filter leaves, in the view's current
        ' order.
        modDataView = davCdx
        ' The report gets the same modVecCom flag that turned aPor into 100 minus the cost
        ' percentage.
        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If

        Dim frm = New frmIar_ImpReportes()
        frm.ShowDialog()

        ' The activity is recorded after the dialog closes and includes the filters text.
        strTipo = "R"
        strActividad = "Reporte: Pérdidas anual.  -  " & modFiltros
        Registra_seguridad()

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        'Obtener nuevos datos del servidor
        Cursor.Current = Cursors.WaitCursor
        ' The reload resets the view. Procesa_grid then reapplies the branch filter and the
        ' totals, so the two calls must stay in this order.
        Exhibe_Cdx()
        Procesa_grid()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        Imprimir_reporte()
    End Sub
End Class
End Namespace
