Namespace JalnoLor
Partial Public Class frmIar_MenuPrincipal
    Inherits System.Windows.Forms.Form

    ' Alta de terminales pos: joins the build with frmIar_AltaTerminalesPos.

    Private Sub AltaTerminalesPosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AltaTerminalesPosToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_AltaTerminalesPos As New frmIar_AltaTerminalesPos
        frmIar_AltaTerminalesPos.ShowDialog()
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

End Class
End Namespace
