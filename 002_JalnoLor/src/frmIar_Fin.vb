Namespace JalnoLor
''' <summary>
''' Pantalla de salida del sistema. El menú principal la declara (frmfin) y no la abre.
''' </summary>
Public Class frmIar_Fin
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema Interfase Pdv - Fin"
    End Sub

End Class
End Namespace
