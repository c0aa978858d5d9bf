Namespace JalnoLor
Partial Class frmIar_ConsultarVnc
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ErrorProv As System.Windows.Forms.ErrorProvider
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents grdCdx As System.Windows.Forms.DataGrid
    Friend WithEvents cmnuPos As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuConPos As System.Windows.Forms.MenuItem
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents Pos As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Plu As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Dplu As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblTot As System.Windows.Forms.Label
    Friend WithEvents Cant As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Importe As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblImp As System.Windows.Forms.Label
    Friend WithEvents lblFecVta As System.Windows.Forms.Label
    Friend WithEvents lblTitCant As System.Windows.Forms.Label
    Friend WithEvents lblCan As System.Windows.Forms.Label
    Friend WithEvents lblPos As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtPos As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents NuevoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImprimirToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents PicLogo As System.Windows.Forms.PictureBox

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ErrorProv = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.cmnuPos = New System.Windows.Forms.ContextMenu
        Me.mnuConPos = New System.Windows.Forms.MenuItem
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblTot = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lblTitCant = New System.Windows.Forms.Label
        Me.lblCan = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblImp = New System.Windows.Forms.Label
        Me.lblFecVta = New System.Windows.Forms.Label
        Me.lblPos = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtPos = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.grdCdx = New System.Windows.Forms.DataGrid
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.Pos = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Plu = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Dplu = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Cant = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Importe = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.NuevoToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ImprimirToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.PicLogo = New System.Windows.Forms.PictureBox
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.grdCdx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ErrorProv
        '
        Me.ErrorProv.ContainerControl = Me
        '
        'cmnuPos
        '
        Me.cmnuPos.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuConPos})
        '
        'mnuConPos
        '
        Me.mnuConPos.Index = 0
        Me.mnuConPos.Text = "&Consultar terminales pos"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.lblTot)
        Me.GroupBox4.Location = New System.Drawing.Point(200, 567)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(64, 48)
        Me.GroupBox4.TabIndex = 109
        Me.GroupBox4.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox4, "Totales")
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(8, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 16)
        Me.Label8.TabIndex = 78
        Me.Label8.Text = "Registros"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label8, "Total Registros")
        '
        'lblTot
        '
        Me.lblTot.Location = New System.Drawing.Point(8, 24)
        Me.lblTot.Name = "lblTot"
        Me.lblTot.Size = New System.Drawing.Size(48, 20)
        Me.lblTot.TabIndex = 71
        Me.lblTot.Text = "1"
        Me.lblTot.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblTot, "Total Registros")
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblTitCant)
        Me.GroupBox3.Controls.Add(Me.lblCan)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.lblImp)
        Me.GroupBox3.Location = New System.Drawing.Point(264, 567)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(192, 48)
        Me.GroupBox3.TabIndex = 111
        Me.GroupBox3.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox3, "Totales")
        '
        'lblTitCant
        '
        Me.lblTitCant.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitCant.Location = New System.Drawing.Point(96, 8)
        Me.lblTitCant.Name = "lblTitCant"
        Me.lblTitCant.Size = New System.Drawing.Size(88, 16)
        Me.lblTitCant.TabIndex = 80
        Me.lblTitCant.Text = "Cantidad"
        Me.lblTitCant.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.lblTitCant, "Cantidad")
        '
        'lblCan
        '
        Me.lblCan.Location = New System.Drawing.Point(96, 24)
        Me.lblCan.Name = "lblCan"
        Me.lblCan.Size = New System.Drawing.Size(88, 20)
        Me.lblCan.TabIndex = 79
        Me.lblCan.Text = "1.00"
        Me.lblCan.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblCan, "Cantidad")
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 78
        Me.Label1.Text = "Venta"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label1, "Importe de la venta no considerada")
        '
        'lblImp
        '
        Me.lblImp.Location = New System.Drawing.Point(8, 24)
        Me.lblImp.Name = "lblImp"
        Me.lblImp.Size = New System.Drawing.Size(88, 20)
        Me.lblImp.TabIndex = 71
        Me.lblImp.Text = "1.00"
        Me.lblImp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblImp, "Importe de la venta no considerada")
        '
        'lblFecVta
        '
        Me.lblFecVta.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFecVta.ForeColor = System.Drawing.Color.Blue
        Me.lblFecVta.Location = New System.Drawing.Point(168, 631)
        Me.lblFecVta.Name = "lblFecVta"
        Me.lblFecVta.Size = New System.Drawing.Size(128, 24)
        Me.lblFecVta.TabIndex = 118
        Me.lblFecVta.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblFecVta, "Fecha de Venta")
        '
        'lblPos
        '
        Me.lblPos.Location = New System.Drawing.Point(32, 24)
        Me.lblPos.Name = "lblPos"
        Me.lblPos.Size = New System.Drawing.Size(112, 20)
        Me.lblPos.TabIndex = 47
        Me.lblPos.Text = "POS"
        Me.lblPos.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblPos, "Terminal Pos")
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(136, 16)
        Me.Label5.TabIndex = 46
        Me.Label5.Text = "Terminal Pos"
        Me.ToolTip1.SetToolTip(Me.Label5, "Filtrar por terminal pos")
        '
        'txtPos
        '
        Me.txtPos.ContextMenu = Me.cmnuPos
        Me.txtPos.Location = New System.Drawing.Point(8, 24)
        Me.txtPos.MaxLength = 2
        Me.txtPos.Name = "txtPos"
        Me.txtPos.Size = New System.Drawing.Size(24, 20)
        Me.txtPos.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtPos, "Clic derecho para consultar terminales Pos")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.grdCdx)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 47)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(448, 514)
        Me.GroupBox2.TabIndex = 67
        Me.GroupBox2.TabStop = False
        '
        'grdCdx
        '
        Me.grdCdx.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdCdx.CaptionForeColor = System.Drawing.Color.White
        Me.grdCdx.CaptionText = "VENTAS  NO  CONSIDERADAS"
        Me.grdCdx.CaptionVisible = False
        Me.grdCdx.DataMember = ""
        Me.grdCdx.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdCdx.Location = New System.Drawing.Point(8, 8)
        Me.grdCdx.Name = "grdCdx"
        Me.grdCdx.ReadOnly = True
        Me.grdCdx.Size = New System.Drawing.Size(432, 498)
        Me.grdCdx.TabIndex = 57
        Me.grdCdx.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.AlternatingBackColor = System.Drawing.SystemColors.InactiveBorder
        Me.DataGridTableStyle1.DataGrid = Me.grdCdx
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.Pos, Me.Plu, Me.Dplu, Me.Cant, Me.Importe})
        Me.DataGridTableStyle1.HeaderBackColor = System.Drawing.Color.DodgerBlue
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.Window
        Me.DataGridTableStyle1.MappingName = "tabCdx"
        Me.DataGridTableStyle1.ReadOnly = True
        Me.DataGridTableStyle1.RowHeadersVisible = False
        '
        'Pos
        '
        Me.Pos.Format = ""
        Me.Pos.FormatInfo = Nothing
        Me.Pos.HeaderText = "Pos"
        Me.Pos.MappingName = "aPos"
        Me.Pos.NullText = ""
        Me.Pos.ReadOnly = True
        Me.Pos.Width = 30
        '
        'Plu
        '
        Me.Plu.Format = ""
        Me.Plu.FormatInfo = Nothing
        Me.Plu.HeaderText = "  Plu"
        Me.Plu.MappingName = "aPlu"
        Me.Plu.NullText = ""
        Me.Plu.ReadOnly = True
        Me.Plu.Width = 40
        '
        'Dplu
        '
        Me.Dplu.Format = ""
        Me.Dplu.FormatInfo = Nothing
        Me.Dplu.HeaderText = "Descripción del Plu"
        Me.Dplu.MappingName = "aDpl"
        Me.Dplu.NullText = ""
        Me.Dplu.ReadOnly = True
        Me.Dplu.Width = 220
        '
        'Cant
        '
        Me.Cant.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Cant.Format = "##0"
        Me.Cant.FormatInfo = Nothing
        Me.Cant.HeaderText = "Cantidad  ."
        Me.Cant.MappingName = "aCan"
        Me.Cant.NullText = ""
        Me.Cant.ReadOnly = True
        Me.Cant.Width = 60
        '
        'Importe
        '
        Me.Importe.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Importe.Format = "#,##0.00"
        Me.Importe.FormatInfo = Nothing
        Me.Importe.HeaderText = "Importe  ."
        Me.Importe.MappingName = "aImp"
        Me.Importe.NullText = ""
        Me.Importe.ReadOnly = True
        Me.Importe.Width = 95
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblPos)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtPos)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 567)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(152, 48)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(22, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NuevoToolStripButton, Me.ImprimirToolStripButton1})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(462, 44)
        Me.ToolStrip1.TabIndex = 169
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'NuevoToolStripButton
        '
        Me.NuevoToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NuevoToolStripButton.Name = "NuevoToolStripButton"
        Me.NuevoToolStripButton.Size = New System.Drawing.Size(46, 41)
        Me.NuevoToolStripButton.Text = "&Nuevo"
        Me.NuevoToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ImprimirToolStripButton1
        '
        Me.ImprimirToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ImprimirToolStripButton1.Name = "ImprimirToolStripButton1"
        Me.ImprimirToolStripButton1.Size = New System.Drawing.Size(57, 41)
        Me.ImprimirToolStripButton1.Text = "&Imprimir"
        Me.ImprimirToolStripButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ImprimirToolStripButton1.ToolTipText = "Imprimir"
        '
        'PicLogo
        '
        Me.PicLogo.Location = New System.Drawing.Point(16, 634)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(52, 22)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLogo.TabIndex = 180
        Me.PicLogo.TabStop = False
        '
        'frmIar_ConsultarVnc
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(462, 668)
        Me.Controls.Add(Me.PicLogo)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.lblFecVta)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_ConsultarVnc"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema interfase Pdv - Consultar Ventas no Consideradas"
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.grdCdx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
