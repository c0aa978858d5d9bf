Option Strict Off
Option Explicit On
Namespace JalnoLor
Partial Class frmIar_MsgAuditando
    Inherits System.Windows.Forms.Form

#Region "Código generado por el Diseñador de Windows Forms "

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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
    Friend WithEvents picAud As System.Windows.Forms.PictureBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede Modificarse utilizando el Diseñador de Windows Forms. Para modificarlo,
    'no lo haga con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIar_MsgAuditando))
        Me.lblStatus = New System.Windows.Forms.Label
        Me.picAud = New System.Windows.Forms.PictureBox
        CType(Me.picAud, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(67, 46)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(144, 16)
        Me.lblStatus.TabIndex = 2
        Me.lblStatus.Text = "Auditando Base de Datos..."
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picAud
        '
        Me.picAud.BackColor = System.Drawing.Color.Transparent
        Me.picAud.Image = CType(resources.GetObject("picAud.Image"), System.Drawing.Image)
        Me.picAud.Location = New System.Drawing.Point(12, 36)
        Me.picAud.Name = "picAud"
        Me.picAud.Size = New System.Drawing.Size(35, 40)
        Me.picAud.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picAud.TabIndex = 138
        Me.picAud.TabStop = False
        '
        'frmIar_MsgAuditando
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(217, 112)
        Me.ControlBox = False
        Me.Controls.Add(Me.picAud)
        Me.Controls.Add(Me.lblStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_MsgAuditando"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Status"
        CType(Me.picAud, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
