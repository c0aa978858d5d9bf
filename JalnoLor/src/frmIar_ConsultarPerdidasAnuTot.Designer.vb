Namespace JalnoLor
Partial Class frmIar_ConsultarPerdidasAnuTot
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents grdCdx As System.Windows.Forms.DataGrid
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents Mes As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Neta As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Costo As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Perdida As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents PorcPer As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents NumSuc As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents fraSuc As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSuc As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblTot As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblNeta As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblPer As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblPpe As System.Windows.Forms.Label
    Friend WithEvents lblFecVta As System.Windows.Forms.Label
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents NuevoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImprimirToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents PicLogo As System.Windows.Forms.PictureBox

    ' This form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.grdCdx = New System.Windows.Forms.DataGrid
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.Mes = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Neta = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Costo = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Perdida = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.PorcPer = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.NumSuc = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.fraSuc = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtSuc = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblTot = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblNeta = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblPer = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblPpe = New System.Windows.Forms.Label
        Me.lblFecVta = New System.Windows.Forms.Label
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.NuevoToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ImprimirToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.PicLogo = New System.Windows.Forms.PictureBox
        Me.GroupBox2.SuspendLayout()
        CType(Me.grdCdx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraSuc.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.grdCdx)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 47)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(528, 450)
        Me.GroupBox2.TabIndex = 67
        Me.GroupBox2.TabStop = False
        '
        'grdCdx
        '
        Me.grdCdx.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdCdx.CaptionForeColor = System.Drawing.Color.White
        Me.grdCdx.DataMember = ""
        Me.grdCdx.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdCdx.Location = New System.Drawing.Point(8, 8)
        Me.grdCdx.Name = "grdCdx"
        Me.grdCdx.ReadOnly = True
        Me.grdCdx.Size = New System.Drawing.Size(512, 434)
        Me.grdCdx.TabIndex = 57
        Me.grdCdx.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.AlternatingBackColor = System.Drawing.SystemColors.InactiveBorder
        Me.DataGridTableStyle1.DataGrid = Me.grdCdx
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.Mes, Me.Neta, Me.Costo, Me.Perdida, Me.PorcPer, Me.NumSuc})
        Me.DataGridTableStyle1.HeaderBackColor = System.Drawing.Color.DodgerBlue
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.Window
        Me.DataGridTableStyle1.MappingName = "tabCdx"
        Me.DataGridTableStyle1.ReadOnly = True
        Me.DataGridTableStyle1.RowHeadersVisible = False
        '
        'Mes
        '
        Me.Mes.HeaderText = "Mes  ."
        Me.Mes.MappingName = "aMes"
        Me.Mes.NullText = ""
        Me.Mes.ReadOnly = True
        Me.Mes.Width = 75
        '
        'Neta
        '
        Me.Neta.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Neta.Format = "#,##0.00"
        Me.Neta.HeaderText = "Venta Neta  ."
        Me.Neta.MappingName = "aNet"
        Me.Neta.NullText = ""
        Me.Neta.ReadOnly = True
        Me.Neta.Width = 95
        '
        'Costo
        '
        Me.Costo.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Costo.Format = "#,##0.00"
        Me.Costo.HeaderText = "Costo  ."
        Me.Costo.MappingName = "aCto"
        Me.Costo.NullText = ""
        Me.Costo.ReadOnly = True
        Me.Costo.Width = 95
        '
        'Perdida
        '
        Me.Perdida.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Perdida.Format = "#,##0.00"
        Me.Perdida.HeaderText = "Pérdida  ."
        Me.Perdida.MappingName = "aPer"
        Me.Perdida.NullText = ""
        Me.Perdida.ReadOnly = True
        Me.Perdida.Width = 95
        '
        'PorcPer
        '
        Me.PorcPer.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.PorcPer.Format = "##0.0"
        Me.PorcPer.HeaderText = "Porc%   ."
        Me.PorcPer.MappingName = "aPpe"
        Me.PorcPer.NullText = ""
        Me.PorcPer.ReadOnly = True
        Me.PorcPer.Width = 60
        '
        'NumSuc
        '
        Me.NumSuc.HeaderText = "Suc"
        Me.NumSuc.MappingName = "aNumSuc"
        Me.NumSuc.NullText = ""
        Me.NumSuc.ReadOnly = True
        Me.NumSuc.Width = 40
        '
        'fraSuc
        '
        Me.fraSuc.Controls.Add(Me.Label3)
        Me.fraSuc.Controls.Add(Me.txtSuc)
        Me.fraSuc.Location = New System.Drawing.Point(8, 503)
        Me.fraSuc.Name = "fraSuc"
        Me.fraSuc.Size = New System.Drawing.Size(64, 48)
        Me.fraSuc.TabIndex = 1
        Me.fraSuc.TabStop = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 16)
        Me.Label3.Text = "Suc"
        '
        'txtSuc
        '
        Me.txtSuc.Location = New System.Drawing.Point(8, 24)
        Me.txtSuc.MaxLength = 3
        Me.txtSuc.Name = "txtSuc"
        Me.txtSuc.Size = New System.Drawing.Size(40, 20)
        Me.txtSuc.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtSuc, "Filtrar por sucursal")
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.lblTot)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.lblNeta)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.lblPer)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.lblPpe)
        Me.GroupBox3.Location = New System.Drawing.Point(272, 503)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(264, 48)
        Me.GroupBox3.TabIndex = 111
        Me.GroupBox3.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox3, "Totales")
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 16)
        Me.Label8.Text = "Meses"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTot
        '
        Me.lblTot.Location = New System.Drawing.Point(8, 24)
        Me.lblTot.Name = "lblTot"
        Me.lblTot.Size = New System.Drawing.Size(40, 20)
        Me.lblTot.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(48, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.Text = "Venta Neta"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblNeta
        '
        Me.lblNeta.Location = New System.Drawing.Point(48, 24)
        Me.lblNeta.Name = "lblNeta"
        Me.lblNeta.Size = New System.Drawing.Size(80, 20)
        Me.lblNeta.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(128, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 16)
        Me.Label2.Text = "Pérdida"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblPer
        '
        Me.lblPer.Location = New System.Drawing.Point(128, 24)
        Me.lblPer.Name = "lblPer"
        Me.lblPer.Size = New System.Drawing.Size(80, 20)
        Me.lblPer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(208, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 16)
        Me.Label7.Text = "Porc%"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblPpe
        '
        Me.lblPpe.Location = New System.Drawing.Point(208, 24)
        Me.lblPpe.Name = "lblPpe"
        Me.lblPpe.Size = New System.Drawing.Size(48, 20)
        Me.lblPpe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFecVta
        '
        Me.lblFecVta.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFecVta.ForeColor = System.Drawing.Color.Blue
        Me.lblFecVta.Location = New System.Drawing.Point(208, 560)
        Me.lblFecVta.Name = "lblFecVta"
        Me.lblFecVta.Size = New System.Drawing.Size(128, 24)
        Me.lblFecVta.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblFecVta, "Fecha de Venta")
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(22, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NuevoToolStripButton, Me.ImprimirToolStripButton1})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(544, 44)
        Me.ToolStrip1.TabIndex = 169
        '
        'NuevoToolStripButton
        '
        Me.NuevoToolStripButton.Name = "NuevoToolStripButton"
        Me.NuevoToolStripButton.Size = New System.Drawing.Size(46, 41)
        Me.NuevoToolStripButton.Text = "&Nuevo"
        '
        'ImprimirToolStripButton1
        '
        Me.ImprimirToolStripButton1.Name = "ImprimirToolStripButton1"
        Me.ImprimirToolStripButton1.Size = New System.Drawing.Size(57, 41)
        Me.ImprimirToolStripButton1.Text = "&Imprimir"
        Me.ImprimirToolStripButton1.ToolTipText = "Imprimir"
        '
        'PicLogo
        '
        Me.PicLogo.Location = New System.Drawing.Point(16, 560)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(52, 22)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLogo.TabIndex = 180
        Me.PicLogo.TabStop = False
        '
        'frmIar_ConsultarPerdidasAnuTot
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 590)
        Me.Controls.Add(Me.PicLogo)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.lblFecVta)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.fraSuc)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_ConsultarPerdidasAnuTot"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema interfase Pdv - Consultar Pérdidas Anual"
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.grdCdx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraSuc.ResumeLayout(False)
        Me.fraSuc.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
