Namespace JalnoLor
Partial Class frmIar_ConsultarSeguridad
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

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents grdSeg As System.Windows.Forms.DataGrid
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents Fecha As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Hora As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Usuario As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Nombre As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Tipo As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Actividad As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents dtpFecha1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFecha2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtUsu As System.Windows.Forms.TextBox
    Friend WithEvents cmbTip As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblTot As System.Windows.Forms.Label
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents NuevoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImprimirToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents PicLogo As System.Windows.Forms.PictureBox

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.grdSeg = New System.Windows.Forms.DataGrid
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.Fecha = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Hora = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Usuario = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Nombre = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Tipo = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Actividad = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.dtpFecha1 = New System.Windows.Forms.DateTimePicker
        Me.dtpFecha2 = New System.Windows.Forms.DateTimePicker
        Me.txtUsu = New System.Windows.Forms.TextBox
        Me.cmbTip = New System.Windows.Forms.ComboBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblTot = New System.Windows.Forms.Label
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.NuevoToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ImprimirToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.PicLogo = New System.Windows.Forms.PictureBox
        Me.GroupBox2.SuspendLayout()
        CType(Me.grdSeg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.grdSeg)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 47)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(744, 450)
        Me.GroupBox2.TabIndex = 67
        Me.GroupBox2.TabStop = False
        '
        'grdSeg
        '
        Me.grdSeg.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdSeg.CaptionText = "SEGURIDAD"
        Me.grdSeg.CaptionVisible = False
        Me.grdSeg.DataMember = ""
        Me.grdSeg.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdSeg.Location = New System.Drawing.Point(8, 8)
        Me.grdSeg.Name = "grdSeg"
        Me.grdSeg.ReadOnly = True
        Me.grdSeg.Size = New System.Drawing.Size(728, 434)
        Me.grdSeg.TabIndex = 57
        Me.grdSeg.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.AlternatingBackColor = System.Drawing.SystemColors.InactiveBorder
        Me.DataGridTableStyle1.DataGrid = Me.grdSeg
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.Fecha, Me.Hora, Me.Usuario, Me.Nombre, Me.Tipo, Me.Actividad})
        Me.DataGridTableStyle1.HeaderBackColor = System.Drawing.Color.DodgerBlue
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.Window
        Me.DataGridTableStyle1.MappingName = "tabSeg"
        Me.DataGridTableStyle1.ReadOnly = True
        Me.DataGridTableStyle1.RowHeadersVisible = False
        '
        'Fecha
        '
        Me.Fecha.Format = "d"
        Me.Fecha.HeaderText = "Fecha"
        Me.Fecha.MappingName = "IarSeguridad_Fecha"
        Me.Fecha.NullText = ""
        Me.Fecha.ReadOnly = True
        Me.Fecha.Width = 70
        '
        'Hora
        '
        Me.Hora.HeaderText = "Hora"
        Me.Hora.MappingName = "IarSeguridad_Hora"
        Me.Hora.NullText = ""
        Me.Hora.ReadOnly = True
        Me.Hora.Width = 70
        '
        'Usuario
        '
        Me.Usuario.HeaderText = "Usuario"
        Me.Usuario.MappingName = "IarSeguridad_NumeroUsuario"
        Me.Usuario.NullText = ""
        Me.Usuario.ReadOnly = True
        Me.Usuario.Width = 45
        '
        'Nombre
        '
        Me.Nombre.HeaderText = "Nombre del usuario"
        Me.Nombre.MappingName = "IarSeguridad_NombreUsuario"
        Me.Nombre.NullText = ""
        Me.Nombre.ReadOnly = True
        Me.Nombre.Width = 150
        '
        'Tipo
        '
        Me.Tipo.HeaderText = "Tipo"
        Me.Tipo.MappingName = "IarSeguridad_Tipo"
        Me.Tipo.NullText = ""
        Me.Tipo.ReadOnly = True
        Me.Tipo.Width = 30
        '
        'Actividad
        '
        Me.Actividad.HeaderText = "Actividad"
        Me.Actividad.MappingName = "IarSeguridad_Actividad"
        Me.Actividad.NullText = ""
        Me.Actividad.ReadOnly = True
        Me.Actividad.Width = 340
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.dtpFecha1)
        Me.GroupBox1.Controls.Add(Me.dtpFecha2)
        Me.GroupBox1.Controls.Add(Me.txtUsu)
        Me.GroupBox1.Controls.Add(Me.cmbTip)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 503)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(400, 48)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.Text = "De fecha"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(96, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.Text = "A fecha"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(192, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.Text = "Usuario"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(256, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(136, 16)
        Me.Label6.Text = "Tipo"
        '
        'dtpFecha1
        '
        Me.dtpFecha1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFecha1.Location = New System.Drawing.Point(8, 24)
        Me.dtpFecha1.Name = "dtpFecha1"
        Me.dtpFecha1.Size = New System.Drawing.Size(88, 20)
        Me.dtpFecha1.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.dtpFecha1, "Fecha inicial")
        '
        'dtpFecha2
        '
        Me.dtpFecha2.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFecha2.Location = New System.Drawing.Point(96, 24)
        Me.dtpFecha2.Name = "dtpFecha2"
        Me.dtpFecha2.Size = New System.Drawing.Size(88, 20)
        Me.dtpFecha2.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.dtpFecha2, "Fecha final")
        '
        'txtUsu
        '
        Me.txtUsu.Location = New System.Drawing.Point(192, 24)
        Me.txtUsu.MaxLength = 4
        Me.txtUsu.Name = "txtUsu"
        Me.txtUsu.Size = New System.Drawing.Size(56, 20)
        Me.txtUsu.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.txtUsu, "Filtrar por número de usuario")
        '
        'cmbTip
        '
        Me.cmbTip.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTip.Items.AddRange(New Object() {"Todos", "E  Entrada", "S  Salida", "A  Alta", "B  Baja", "M  Modificación", "R  Reporte", "P  Proceso"})
        Me.cmbTip.Location = New System.Drawing.Point(256, 24)
        Me.cmbTip.Name = "cmbTip"
        Me.cmbTip.Size = New System.Drawing.Size(136, 21)
        Me.cmbTip.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cmbTip, "Filtrar por tipo de actividad")
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.lblTot)
        Me.GroupBox4.Location = New System.Drawing.Point(416, 503)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(64, 48)
        Me.GroupBox4.TabIndex = 109
        Me.GroupBox4.TabStop = False
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(8, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 16)
        Me.Label8.Text = "Registros"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTot
        '
        Me.lblTot.Location = New System.Drawing.Point(8, 24)
        Me.lblTot.Name = "lblTot"
        Me.lblTot.Size = New System.Drawing.Size(48, 20)
        Me.lblTot.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblTot, "Total Registros")
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(22, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NuevoToolStripButton, Me.ImprimirToolStripButton1})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(760, 44)
        Me.ToolStrip1.TabIndex = 169
        '
        'NuevoToolStripButton
        '
        Me.NuevoToolStripButton.Name = "NuevoToolStripButton"
        Me.NuevoToolStripButton.Size = New System.Drawing.Size(46, 41)
        Me.NuevoToolStripButton.Text = "&Nuevo"
        Me.NuevoToolStripButton.ToolTipText = "Leer de nuevo la seguridad"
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
        'frmIar_ConsultarSeguridad
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(760, 590)
        Me.Controls.Add(Me.PicLogo)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_ConsultarSeguridad"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema interfase Pdv - Consultar Seguridad"
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.grdSeg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
