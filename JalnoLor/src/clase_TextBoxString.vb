Namespace ControlTextBoxString
''' <summary>
''' Caja de texto de captura: Enter o flecha abajo pasan al control siguiente, flecha arriba o Escape
''' regresan al anterior. Acepta cualquier texto.
''' </summary>
Public Class clase_TextBoxString
    Inherits TextBox

    ''' <summary>
    ''' True en las cajas que dejan flecha arriba y Escape a la forma (clase_TextBoxStringNup).
    ''' </summary>
    Protected bolNup As Boolean

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            Me.FindForm().SelectNextControl(Me, True, True, True, True)
        End If
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        If Not bolNup And (e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape) Then
            Me.FindForm().SelectNextControl(Me, False, True, True, True)
        End If
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        ' Enter, Tab y Escape no se escriben en la caja.
        If e.KeyChar = vbCr Or e.KeyChar = vbTab Or e.KeyChar = Chr(27) Then
            e.Handled = True
        End If
        MyBase.OnKeyPress(e)
    End Sub
End Class
End Namespace
