Namespace JalnoLor
''' <summary>
''' The system's exit screen. The main form declares it (frmfin) and does not open it.
''' </summary>
Public Class frmIar_Fin
    Inherits System.Windows.Forms.Form

End Class
End Namespace
