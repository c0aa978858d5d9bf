Namespace ControlTextBoxDecimal
''' <summary>
''' Caja de captura de importes: acepta dígitos, un solo punto decimal y teclas de control.
''' </summary>
Public Class clase_TextBoxDecimal
    Inherits ControlTextBoxString.clase_TextBoxString

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If e.KeyChar = "."c Then
            ' El punto se acepta una vez; si ya está fuera de la selección, se descarta.
            If InStr(Me.Text.Remove(Me.SelectionStart, Me.SelectionLength), ".") > 0 Then
                e.Handled = True
            End If
        ElseIf Not (Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
        MyBase.OnKeyPress(e)
    End Sub
End Class
End Namespace
