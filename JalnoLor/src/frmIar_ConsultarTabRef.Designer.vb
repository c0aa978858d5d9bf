Namespace JalnoLor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIar_ConsultarTabRef
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPos As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtNombre As System.Windows.Forms.TextBox
    Friend WithEvents lblReg As System.Windows.Forms.Label
    Friend WithEvents grdIar As System.Windows.Forms.DataGrid
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents Pos As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Dpos As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Plu As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Dplu As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Alm As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Dalm As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Loc As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsCancelar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsImprimir As System.Windows.Forms.ToolStripButton

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPos = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtNombre = New System.Windows.Forms.TextBox
        Me.lblReg = New System.Windows.Forms.Label
        Me.grdIar = New System.Windows.Forms.DataGrid
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.Pos = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Dpos = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Plu = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Dplu = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Alm = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Dalm = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Loc = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tsCancelar = New System.Windows.Forms.ToolStripButton
        Me.tsImprimir = New System.Windows.Forms.ToolStripButton
        CType(Me.grdIar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 560)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.Text = "Terminal Pos"
        '
        'txtPos
        '
        Me.txtPos.Location = New System.Drawing.Point(8, 576)
        Me.txtPos.MaxLength = 3
        Me.txtPos.Name = "txtPos"
        Me.txtPos.Size = New System.Drawing.Size(80, 20)
        Me.txtPos.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtPos, "Clave de la terminal pos")
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(96, 560)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(240, 16)
        Me.Label2.Text = "Búsqueda por descripción del Plu"
        '
        'txtNombre
        '
        Me.txtNombre.Location = New System.Drawing.Point(96, 576)
        Me.txtNombre.MaxLength = 60
        Me.txtNombre.Name = "txtNombre"
        Me.txtNombre.Size = New System.Drawing.Size(240, 20)
        Me.txtNombre.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtNombre, "Descripción del Plu")
        '
        'lblReg
        '
        Me.lblReg.Location = New System.Drawing.Point(700, 576)
        Me.lblReg.Name = "lblReg"
        Me.lblReg.Size = New System.Drawing.Size(76, 16)
        Me.lblReg.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grdIar
        '
        Me.grdIar.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdIar.CaptionVisible = False
        Me.grdIar.DataMember = ""
        Me.grdIar.Location = New System.Drawing.Point(8, 48)
        Me.grdIar.Name = "grdIar"
        Me.grdIar.ReadOnly = True
        Me.grdIar.Size = New System.Drawing.Size(776, 500)
        Me.grdIar.TabIndex = 2
        Me.grdIar.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        Me.ToolTip1.SetToolTip(Me.grdIar, "Click en columna para ordenar")
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.DataGrid = Me.grdIar
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.Pos, Me.Dpos, Me.Plu, Me.Dplu, Me.Alm, Me.Dalm, Me.Loc})
        Me.DataGridTableStyle1.HeaderBackColor = System.Drawing.Color.DodgerBlue
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.Window
        Me.DataGridTableStyle1.MappingName = "grdIar"
        Me.DataGridTableStyle1.ReadOnly = True
        Me.DataGridTableStyle1.RowHeadersVisible = False
        '
        'Pos
        '
        Me.Pos.HeaderText = "Pos"
        Me.Pos.MappingName = "aPos"
        Me.Pos.NullText = ""
        Me.Pos.Width = 40
        '
        'Dpos
        '
        Me.Dpos.HeaderText = "Terminal Pos"
        Me.Dpos.MappingName = "aDpo"
        Me.Dpos.NullText = ""
        Me.Dpos.Width = 150
        '
        'Plu
        '
        Me.Plu.HeaderText = "  Plu"
        Me.Plu.MappingName = "aPlu"
        Me.Plu.NullText = ""
        Me.Plu.Width = 60
        '
        'Dplu
        '
        Me.Dplu.HeaderText = "Descripción del Plu"
        Me.Dplu.MappingName = "aDpl"
        Me.Dplu.NullText = ""
        Me.Dplu.Width = 230
        '
        'Alm
        '
        Me.Alm.HeaderText = "Alm"
        Me.Alm.MappingName = "aAlm"
        Me.Alm.NullText = ""
        Me.Alm.Width = 40
        '
        'Dalm
        '
        Me.Dalm.HeaderText = "Almacén"
        Me.Dalm.MappingName = "aDal"
        Me.Dalm.NullText = ""
        Me.Dalm.Width = 150
        '
        'Loc
        '
        Me.Loc.HeaderText = "Loc"
        Me.Loc.MappingName = "aNumSuc"
        Me.Loc.NullText = ""
        Me.Loc.Width = 40
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsCancelar, Me.tsImprimir})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(792, 44)
        '
        'tsCancelar
        '
        Me.tsCancelar.Name = "tsCancelar"
        Me.tsCancelar.Text = "Nuevo"
        Me.tsCancelar.ToolTipText = "Nuevo"
        '
        'tsImprimir
        '
        Me.tsImprimir.Name = "tsImprimir"
        Me.tsImprimir.Text = "Imprimir"
        Me.tsImprimir.ToolTipText = "Imprimir"
        '
        'frmIar_ConsultarTabRef
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 608)
        Me.Controls.Add(Me.grdIar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtPos)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtNombre)
        Me.Controls.Add(Me.lblReg)
        Me.Controls.Add(Me.ToolStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_ConsultarTabRef"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema Interfase Pdv - Consultar tabla de interfase"
        CType(Me.grdIar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
