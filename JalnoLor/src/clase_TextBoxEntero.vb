Namespace ControlTextBoxEntero
''' <summary>
''' Caja de captura de números enteros: sólo acepta dígitos y teclas de control.
''' </summary>
Public Class clase_TextBoxEntero
    Inherits ControlTextBoxString.clase_TextBoxString

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If Not (Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
        MyBase.OnKeyPress(e)
    End Sub
End Class
End Namespace
