Namespace ControlTextBoxStringNup
''' <summary>
''' Caja de texto como clase_TextBoxString, sin regreso al control anterior: flecha arriba y Escape
''' quedan para el KeyUp de la forma (abandonar la captura).
''' </summary>
Public Class clase_TextBoxStringNup
    Inherits ControlTextBoxString.clase_TextBoxString

    Public Sub New()
        bolNup = True
    End Sub
End Class
End Namespace
