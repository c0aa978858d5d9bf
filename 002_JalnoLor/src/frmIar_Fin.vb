Namespace JalnoLor
''' <summary>
''' Pantalla de salida del sistema. El menú principal la declara (frmfin) y no la abre.
''' </summary>
Public Class frmIar_Fin
    Inherits System.Windows.Forms.Form

End Class
End Namespace
