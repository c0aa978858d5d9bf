Namespace JalnoLor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIar_ManBorAnv
#Region "Código generado por el Diseñador de Windows Forms "
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblFinProceso As System.Windows.Forms.Label
    Friend WithEvents pBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dtpFecha1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFecha2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents IniciarToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents IniciarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PicLogo As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblFinProceso = New System.Windows.Forms.Label
        Me.pBar1 = New System.Windows.Forms.ProgressBar
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.dtpFecha1 = New System.Windows.Forms.DateTimePicker
        Me.dtpFecha2 = New System.Windows.Forms.DateTimePicker
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.IniciarToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.IniciarToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.PicLogo = New System.Windows.Forms.PictureBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.IniciarToolStrip1.SuspendLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblFinProceso)
        Me.GroupBox1.Controls.Add(Me.pBar1)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 58)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(392, 72)
        Me.GroupBox1.TabIndex = 126
        Me.GroupBox1.TabStop = False
        '
        'lblFinProceso
        '
        Me.lblFinProceso.ForeColor = System.Drawing.Color.Blue
        Me.lblFinProceso.Location = New System.Drawing.Point(8, 48)
        Me.lblFinProceso.Name = "lblFinProceso"
        Me.lblFinProceso.Size = New System.Drawing.Size(112, 16)
        Me.lblFinProceso.TabIndex = 3
        '
        'pBar1
        '
        Me.pBar1.Location = New System.Drawing.Point(8, 16)
        Me.pBar1.Name = "pBar1"
        Me.pBar1.Size = New System.Drawing.Size(376, 32)
        Me.pBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pBar1.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.dtpFecha1)
        Me.GroupBox2.Controls.Add(Me.dtpFecha2)
        Me.GroupBox2.Location = New System.Drawing.Point(204, 136)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(192, 48)
        Me.GroupBox2.TabIndex = 129
        Me.GroupBox2.TabStop = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(96, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 125
        Me.Label3.Text = "A fecha"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 124
        Me.Label2.Text = "De fecha"
        '
        'dtpFecha1
        '
        Me.dtpFecha1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFecha1.Location = New System.Drawing.Point(8, 24)
        Me.dtpFecha1.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.dtpFecha1.Name = "dtpFecha1"
        Me.dtpFecha1.Size = New System.Drawing.Size(88, 20)
        Me.dtpFecha1.TabIndex = 121
        Me.ToolTip1.SetToolTip(Me.dtpFecha1, "Fecha inicial")
        Me.dtpFecha1.Value = New Date(2006, 7, 7, 0, 0, 0, 0)
        '
        'dtpFecha2
        '
        Me.dtpFecha2.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFecha2.Location = New System.Drawing.Point(96, 24)
        Me.dtpFecha2.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.dtpFecha2.Name = "dtpFecha2"
        Me.dtpFecha2.Size = New System.Drawing.Size(88, 20)
        Me.dtpFecha2.TabIndex = 123
        Me.ToolTip1.SetToolTip(Me.dtpFecha2, "Fecha Final")
        Me.dtpFecha2.Value = New Date(2006, 7, 7, 0, 0, 0, 0)
        '
        'IniciarToolStrip1
        '
        Me.IniciarToolStrip1.ImageScalingSize = New System.Drawing.Size(22, 22)
        Me.IniciarToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IniciarToolStripButton})
        Me.IniciarToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.IniciarToolStrip1.Name = "IniciarToolStrip1"
        Me.IniciarToolStrip1.Size = New System.Drawing.Size(408, 44)
        Me.IniciarToolStrip1.TabIndex = 170
        Me.IniciarToolStrip1.Text = "Iniciar"
        Me.ToolTip1.SetToolTip(Me.IniciarToolStrip1, "Iniciar borrado del análisis de venta")
        '
        'IniciarToolStripButton
        '
        Me.IniciarToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.IniciarToolStripButton.Name = "IniciarToolStripButton"
        Me.IniciarToolStripButton.Size = New System.Drawing.Size(43, 41)
        Me.IniciarToolStripButton.Text = "&Iniciar"
        Me.IniciarToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.IniciarToolStripButton.ToolTipText = "Iniciar borrado del análisis de venta"
        '
        'PicLogo
        '
        Me.PicLogo.Location = New System.Drawing.Point(15, 211)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(52, 22)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLogo.TabIndex = 171
        Me.PicLogo.TabStop = False
        '
        'frmIar_ManBorAnv
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(408, 245)
        Me.Controls.Add(Me.PicLogo)
        Me.Controls.Add(Me.IniciarToolStrip1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_ManBorAnv"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema interfase Pdv - Borrar análisis de venta"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.IniciarToolStrip1.ResumeLayout(False)
        Me.IniciarToolStrip1.PerformLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

End Class
End Namespace
