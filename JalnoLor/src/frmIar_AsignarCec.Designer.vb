Namespace JalnoLor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIar_AsignarCec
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

    Friend WithEvents lblCta As System.Windows.Forms.Label
    Friend WithEvents grdCec As System.Windows.Forms.DataGrid
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents Clave As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Nombre As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Asignado As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents AsignarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AceptarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblCta = New System.Windows.Forms.Label
        Me.grdCec = New System.Windows.Forms.DataGrid
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.Clave = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Nombre = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Asignado = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.AsignarToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.AceptarToolStripButton = New System.Windows.Forms.ToolStripButton
        CType(Me.grdCec, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCta
        '
        Me.lblCta.Location = New System.Drawing.Point(8, 48)
        Me.lblCta.Name = "lblCta"
        Me.lblCta.Size = New System.Drawing.Size(440, 16)
        '
        'grdCec
        '
        Me.grdCec.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdCec.CaptionVisible = False
        Me.grdCec.DataMember = ""
        Me.grdCec.Location = New System.Drawing.Point(8, 72)
        Me.grdCec.Name = "grdCec"
        Me.grdCec.ReadOnly = True
        Me.grdCec.Size = New System.Drawing.Size(440, 360)
        Me.grdCec.TabIndex = 0
        Me.grdCec.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        Me.ToolTip1.SetToolTip(Me.grdCec, "Doble click en registro para asignar o quitar el centro de costo")
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.DataGrid = Me.grdCec
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.Clave, Me.Nombre, Me.Asignado})
        Me.DataGridTableStyle1.HeaderBackColor = System.Drawing.Color.DodgerBlue
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.Window
        Me.DataGridTableStyle1.MappingName = "grdCec"
        Me.DataGridTableStyle1.ReadOnly = True
        Me.DataGridTableStyle1.RowHeadersVisible = False
        '
        'Clave
        '
        Me.Clave.HeaderText = "Clave"
        Me.Clave.MappingName = "aCve"
        Me.Clave.NullText = ""
        Me.Clave.Width = 50
        '
        'Nombre
        '
        Me.Nombre.HeaderText = "Centro de costo"
        Me.Nombre.MappingName = "aNom"
        Me.Nombre.NullText = ""
        Me.Nombre.Width = 300
        '
        'Asignado
        '
        Me.Asignado.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.Asignado.HeaderText = "Asignado"
        Me.Asignado.MappingName = "aAsi"
        Me.Asignado.NullText = ""
        Me.Asignado.Width = 60
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AsignarToolStripButton, Me.AceptarToolStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(456, 44)
        '
        'AsignarToolStripButton
        '
        Me.AsignarToolStripButton.Name = "AsignarToolStripButton"
        Me.AsignarToolStripButton.Text = "Asignar"
        Me.AsignarToolStripButton.ToolTipText = "Asignar o quitar el centro de costo"
        '
        'AceptarToolStripButton
        '
        Me.AceptarToolStripButton.Name = "AceptarToolStripButton"
        Me.AceptarToolStripButton.Text = "Aceptar"
        Me.AceptarToolStripButton.ToolTipText = "Aceptar la asignación"
        '
        'frmIar_AsignarCec
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(456, 440)
        Me.Controls.Add(Me.grdCec)
        Me.Controls.Add(Me.lblCta)
        Me.Controls.Add(Me.ToolStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_AsignarCec"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema Interfase Pdv - Asignar centros de costo"
        CType(Me.grdCec, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
