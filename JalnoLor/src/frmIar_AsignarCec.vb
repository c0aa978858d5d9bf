Imports System.Data.SqlClient

Namespace JalnoLor
''' <summary>
''' Assigns cost centres to the account that frmIar_AltaCtaContab leaves in modCta (its name in
''' modDes). Works on a copy of modVecCC, one character a centre (position i is centre i, "1"
''' assigned); Aceptar hands the copy back in modVecCC, and the account form saves it with the
''' account. Closing without Aceptar leaves modVecCC as it was.
''' </summary>
Public Class frmIar_AsignarCec

    Dim cnnBDCnt As New SqlConnection
    Dim dapCec As New SqlDataAdapter
    Dim dasCec As New DataSet
    Dim strCec As String
    Dim davCec As New DataView
    Dim strVecCC As String

    Private Sub frmIar_AsignarCec_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblCta.Text = modCta & "  " & modDes
        strVecCC = modVecCC
        Exhibe_grid()

        Dim claResize As New claseResizeForm
        claResize.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdCec
        claResize.ResizeGrid()
        Me.CenterToScreen()
        grdCec.Focus()
    End Sub

    Private Sub grdCec_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCec.DoubleClick, AsignarToolStripButton.Click
        Asigna_centro()
    End Sub

    Private Sub AceptarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AceptarToolStripButton.Click
        modVecCC = strVecCC
        Me.Close()
    End Sub

    Private Sub Exhibe_grid()
        Try
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            strCec = "SELECT * FROM vwCatCec "
            dapCec.SelectCommand = New SqlCommand(strCec, cnnBDCnt)
            dasCec = New DataSet
            ' The table name must match DataGridTableStyle1.MappingName.
            dapCec.Fill(dasCec, "grdCec")
            dasCec.Tables("grdCec").Columns.Add("aAsi", GetType(String))
            davCec = dasCec.Tables("grdCec").DefaultView
            Exhibe_VecCC()
            grdCec.DataSource = davCec
        Catch ex As Exception
            MessageBox.Show("Error al exhibir grid: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCec.Dispose()
            cnnBDCnt.Close()
            cnnBDCnt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Marks with "X" each centre whose position in the vector holds "1".
    ''' </summary>
    Private Sub Exhibe_VecCC()
        Dim intCen As Integer
        For Each drvCec As DataRowView In davCec
            intCen = Val(drvCec("aCve"))
            If intCen >= 1 AndAlso Mid(strVecCC, intCen, 1) = "1" Then
                drvCec("aAsi") = "X"
            Else
                drvCec("aAsi") = ""
            End If
        Next
    End Sub

    ''' <summary>
    ''' Switches the current row's centre on or off. Keys outside the vector's 1 to 100 are skipped.
    ''' </summary>
    Private Sub Asigna_centro()
        If grdCec.CurrentRowIndex = -1 Then Exit Sub
        Dim intCen As Integer = Val(davCec(grdCec.CurrentRowIndex)("aCve"))
        If intCen < 1 Or intCen > Len(strVecCC) Then Exit Sub
        If Mid(strVecCC, intCen, 1) = "1" Then
            Mid(strVecCC, intCen, 1) = "0"
        Else
            Mid(strVecCC, intCen, 1) = "1"
        End If
        Exhibe_VecCC()
    End Sub

End Class
End Namespace
