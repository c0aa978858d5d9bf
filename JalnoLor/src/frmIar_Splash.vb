Namespace JalnoLor
''' <summary>
''' The system's splash screen. The main form declares it (frmSplash) and does not open it.
''' </summary>
Public Class frmIar_Splash
    Inherits System.Windows.Forms.Form

End Class
End Namespace
