Namespace JalnoLor
''' <summary>
''' Presentación del sistema. El menú principal la declara (frmSplash) y no la abre.
''' </summary>
Public Class frmIar_Splash
    Inherits System.Windows.Forms.Form

End Class
End Namespace
