Namespace JalnoLor
''' <summary>
''' Presentación del sistema. El menú principal la declara (frmSplash) y no la abre.
''' </summary>
Public Class frmIar_Splash
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema Interfase Pdv"
    End Sub

End Class
End Namespace
