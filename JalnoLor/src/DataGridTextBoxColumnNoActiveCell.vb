Namespace JalnoLor
''' <summary>
''' Columna de texto para los estilos de DataGrid de consulta: no abre la caja de edición al
''' seleccionar una celda, así el clic y el doble clic llegan al grid.
''' </summary>
Public Class DataGridTextBoxColumnNoActiveCell
    Inherits DataGridTextBoxColumn

    Protected Overloads Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal bounds As Rectangle, ByVal [readOnly] As Boolean, ByVal displayText As String, ByVal cellIsVisible As Boolean)
    End Sub
End Class
End Namespace
