Namespace JalnoLor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIar_AuditoriaIar
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIar_AuditoriaIar))
        Me.lblMsgOk = New System.Windows.Forms.Label
        Me.lblMsgInc = New System.Windows.Forms.Label
        Me.fraRec = New System.Windows.Forms.GroupBox
        Me.lblLeyenda2 = New System.Windows.Forms.Label
        Me.lblPlus = New System.Windows.Forms.Label
        Me.fraPlus = New System.Windows.Forms.Label
        Me.fraTr = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblReg = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.picAud = New System.Windows.Forms.PictureBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PicLogo = New System.Windows.Forms.PictureBox
        Me.fraRec.SuspendLayout()
        Me.fraTr.SuspendLayout()
        CType(Me.picAud, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMsgOk
        '
        Me.lblMsgOk.BackColor = System.Drawing.Color.Transparent
        Me.lblMsgOk.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsgOk.ForeColor = System.Drawing.Color.Blue
        Me.lblMsgOk.Location = New System.Drawing.Point(5, 26)
        Me.lblMsgOk.Name = "lblMsgOk"
        Me.lblMsgOk.Size = New System.Drawing.Size(244, 24)
        Me.lblMsgOk.TabIndex = 124
        Me.lblMsgOk.Text = "INTERFASE CORRECTA"
        Me.lblMsgOk.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblMsgInc
        '
        Me.lblMsgInc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsgInc.ForeColor = System.Drawing.Color.Red
        Me.lblMsgInc.Location = New System.Drawing.Point(12, 9)
        Me.lblMsgInc.Name = "lblMsgInc"
        Me.lblMsgInc.Size = New System.Drawing.Size(176, 16)
        Me.lblMsgInc.TabIndex = 124
        Me.lblMsgInc.Text = "INTERFASE INCOMPLETA"
        Me.lblMsgInc.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fraRec
        '
        Me.fraRec.Controls.Add(Me.lblLeyenda2)
        Me.fraRec.Controls.Add(Me.lblPlus)
        Me.fraRec.Controls.Add(Me.fraPlus)
        Me.fraRec.Location = New System.Drawing.Point(104, 37)
        Me.fraRec.Name = "fraRec"
        Me.fraRec.Size = New System.Drawing.Size(88, 56)
        Me.fraRec.TabIndex = 118
        Me.fraRec.TabStop = False
        '
        'lblLeyenda2
        '
        Me.lblLeyenda2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLeyenda2.ForeColor = System.Drawing.Color.Blue
        Me.lblLeyenda2.Location = New System.Drawing.Point(6, 33)
        Me.lblLeyenda2.Name = "lblLeyenda2"
        Me.lblLeyenda2.Size = New System.Drawing.Size(72, 16)
        Me.lblLeyenda2.TabIndex = 121
        Me.lblLeyenda2.Text = "Plus sin receta"
        Me.lblLeyenda2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblLeyenda2, "Plus sin receta")
        '
        'lblPlus
        '
        Me.lblPlus.BackColor = System.Drawing.Color.Transparent
        Me.lblPlus.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPlus.ForeColor = System.Drawing.Color.Red
        Me.lblPlus.Location = New System.Drawing.Point(16, 13)
        Me.lblPlus.Name = "lblPlus"
        Me.lblPlus.Size = New System.Drawing.Size(56, 16)
        Me.lblPlus.TabIndex = 120
        Me.lblPlus.Text = "0000"
        Me.lblPlus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblPlus, "Plus sin receta")
        '
        'fraPlus
        '
        Me.fraPlus.Location = New System.Drawing.Point(8, 8)
        Me.fraPlus.Name = "fraPlus"
        Me.fraPlus.Size = New System.Drawing.Size(72, 40)
        Me.fraPlus.TabIndex = 119
        '
        'fraTr
        '
        Me.fraTr.Controls.Add(Me.Label1)
        Me.fraTr.Controls.Add(Me.lblReg)
        Me.fraTr.Controls.Add(Me.Label3)
        Me.fraTr.Location = New System.Drawing.Point(10, 37)
        Me.fraTr.Name = "fraTr"
        Me.fraTr.Size = New System.Drawing.Size(88, 56)
        Me.fraTr.TabIndex = 119
        Me.fraTr.TabStop = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(14, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 121
        Me.Label1.Text = "Faltan en TR"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.Label1, "Faltan en tabla de referencia")
        '
        'lblReg
        '
        Me.lblReg.BackColor = System.Drawing.Color.Transparent
        Me.lblReg.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReg.ForeColor = System.Drawing.Color.Red
        Me.lblReg.Location = New System.Drawing.Point(16, 13)
        Me.lblReg.Name = "lblReg"
        Me.lblReg.Size = New System.Drawing.Size(56, 16)
        Me.lblReg.TabIndex = 120
        Me.lblReg.Text = "0000"
        Me.lblReg.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblReg, "Faltan en tabla de referencia")
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 40)
        Me.Label3.TabIndex = 119
        '
        'picAud
        '
        Me.picAud.BackColor = System.Drawing.Color.Transparent
        Me.picAud.Image = CType(resources.GetObject("picAud.Image"), System.Drawing.Image)
        Me.picAud.Location = New System.Drawing.Point(182, 196)
        Me.picAud.Name = "picAud"
        Me.picAud.Size = New System.Drawing.Size(35, 40)
        Me.picAud.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picAud.TabIndex = 144
        Me.picAud.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblMsgInc)
        Me.Panel1.Controls.Add(Me.fraRec)
        Me.Panel1.Controls.Add(Me.fraTr)
        Me.Panel1.Location = New System.Drawing.Point(25, 64)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(200, 105)
        Me.Panel1.TabIndex = 145
        '
        'PicLogo
        '
        Me.PicLogo.Image = CType(resources.GetObject("PicLogo.Image"), System.Drawing.Image)
        Me.PicLogo.Location = New System.Drawing.Point(25, 214)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(52, 22)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLogo.TabIndex = 147
        Me.PicLogo.TabStop = False
        '
        'frmIar_AuditoriaIar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(254, 248)
        Me.Controls.Add(Me.PicLogo)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.picAud)
        Me.Controls.Add(Me.lblMsgOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_AuditoriaIar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.Text = "Auditoría de interfase"
        Me.fraRec.ResumeLayout(False)
        Me.fraTr.ResumeLayout(False)
        CType(Me.picAud, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblMsgOk As System.Windows.Forms.Label
    Friend WithEvents lblMsgInc As System.Windows.Forms.Label
    Friend WithEvents fraRec As System.Windows.Forms.GroupBox
    Friend WithEvents lblLeyenda2 As System.Windows.Forms.Label
    Friend WithEvents lblPlus As System.Windows.Forms.Label
    Friend WithEvents fraPlus As System.Windows.Forms.Label
    Friend WithEvents fraTr As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblReg As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents picAud As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PicLogo As System.Windows.Forms.PictureBox
End Class
End Namespace
