Namespace JalnoLor
''' <summary>
''' Help on the interface's daily processes: Instalar venta and Registrar en cardex.
''' </summary>
Public Class frmIar_Información2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the fixed help text, built with Chr(13) line breaks.
    ''' </summary>
    Friend WithEvents lblInformacion As System.Windows.Forms.Label
    ''' <summary>
    ''' As AcceptButton with DialogResult OK, Enter or a click closes the dialog.
    ''' </summary>
    Friend WithEvents btnAceptar As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblInformacion = New System.Windows.Forms.Label
        Me.btnAceptar = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblInformacion
        '
        Me.lblInformacion.Location = New System.Drawing.Point(12, 12)
        Me.lblInformacion.Name = "lblInformacion"
        Me.lblInformacion.Size = New System.Drawing.Size(416, 216)
        Me.lblInformacion.Text = "PROCESO DIARIO DE LA INTERFASE PDV" & Chr(13) & Chr(13) & _
            "1. Instalar venta: toma el respaldo del día del punto de venta (BKaaaammdd.zip), " & _
            "lo adjunta y registra la venta en la base de operación: ventas por plu, análisis " & _
            "de la venta, cortesías y descuentos, ventas no consideradas y cuantificación de insumos." & Chr(13) & _
            "   Venta de hoy: toma la venta del día en curso directamente de la base del punto de venta." & Chr(13) & _
            "   Verificar: compara la tabla de iva de los Upc vendidos con la de inventarios." & Chr(13) & _
            "   Auditar: lista las ventas instaladas que no están registradas en cardex." & Chr(13) & Chr(13) & _
            "2. Registrar en cardex: registra en el cardex de inventarios el consumo cuantificado " & _
            "de la venta instalada."
        '
        'btnAceptar
        '
        Me.btnAceptar.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnAceptar.Location = New System.Drawing.Point(353, 236)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(75, 23)
        Me.btnAceptar.Text = "&Aceptar"
        '
        'frmIar_Información2
        '
        Me.AcceptButton = Me.btnAceptar
        Me.ClientSize = New System.Drawing.Size(440, 271)
        Me.Controls.Add(Me.lblInformacion)
        Me.Controls.Add(Me.btnAceptar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_Información2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Información acerca de este proceso"
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace
