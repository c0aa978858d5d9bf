Namespace JalnoLor
''' <summary>
''' On leaving the main form, asks whether to close the user's session: mCerSes = 1 (yes) or 0.
''' </summary>
Public Class frmIar_CerrarSesion
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema Interfase Pdv - Cerrar sesión"
    End Sub

    Private Sub frmIar_CerrarSesion_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mCerSes = 0
        If MessageBox.Show("¿ Desea cerrar la sesión ?", "Cerrar sesión...", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            mCerSes = 1
        End If
        Me.Close()
    End Sub

End Class
End Namespace
