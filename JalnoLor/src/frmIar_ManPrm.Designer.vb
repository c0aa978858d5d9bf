Namespace JalnoLor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIar_ManPrm
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents tbaPrincipal As System.Windows.Forms.ToolStrip
    Friend WithEvents GuardarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents fraLoc As System.Windows.Forms.GroupBox
    Friend WithEvents txtSuc As System.Windows.Forms.TextBox
    Friend WithEvents txtNomSuc As System.Windows.Forms.TextBox
    Friend WithEvents fraIva As System.Windows.Forms.GroupBox
    Friend WithEvents txtIva As System.Windows.Forms.TextBox
    Friend WithEvents chkIvi As System.Windows.Forms.CheckBox
    Friend WithEvents fraVec As System.Windows.Forms.GroupBox
    Friend WithEvents txtVecCom As System.Windows.Forms.TextBox
    Friend WithEvents txtVecSup As System.Windows.Forms.TextBox
    Friend WithEvents chkCnt As System.Windows.Forms.CheckBox
    Friend WithEvents fraUrl As System.Windows.Forms.GroupBox
    Friend WithEvents txtUrl As System.Windows.Forms.TextBox
    Friend WithEvents txtUrlSvrCorp As System.Windows.Forms.TextBox
    Friend WithEvents fraEma As System.Windows.Forms.GroupBox
    Friend WithEvents txtSvrSmtp As System.Windows.Forms.TextBox
    Friend WithEvents txtPtoSmtp As System.Windows.Forms.TextBox
    Friend WithEvents chkSegSmtp As System.Windows.Forms.CheckBox
    Friend WithEvents chkCveSmtp As System.Windows.Forms.CheckBox
    Friend WithEvents txtDeEmi As System.Windows.Forms.TextBox
    Friend WithEvents txtPswEmi As System.Windows.Forms.TextBox
    Friend WithEvents txtAsuEmi As System.Windows.Forms.TextBox
    Friend WithEvents txtCopia As System.Windows.Forms.TextBox
    Friend WithEvents txtMsgEmi As System.Windows.Forms.TextBox
    Friend WithEvents PicLogo As System.Windows.Forms.PictureBox

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tbaPrincipal = New System.Windows.Forms.ToolStrip
        Me.GuardarToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.fraLoc = New System.Windows.Forms.GroupBox
        Me.txtSuc = New System.Windows.Forms.TextBox
        Me.txtNomSuc = New System.Windows.Forms.TextBox
        Me.fraIva = New System.Windows.Forms.GroupBox
        Me.txtIva = New System.Windows.Forms.TextBox
        Me.chkIvi = New System.Windows.Forms.CheckBox
        Me.fraVec = New System.Windows.Forms.GroupBox
        Me.txtVecCom = New System.Windows.Forms.TextBox
        Me.txtVecSup = New System.Windows.Forms.TextBox
        Me.chkCnt = New System.Windows.Forms.CheckBox
        Me.fraUrl = New System.Windows.Forms.GroupBox
        Me.txtUrl = New System.Windows.Forms.TextBox
        Me.txtUrlSvrCorp = New System.Windows.Forms.TextBox
        Me.fraEma = New System.Windows.Forms.GroupBox
        Me.txtSvrSmtp = New System.Windows.Forms.TextBox
        Me.txtPtoSmtp = New System.Windows.Forms.TextBox
        Me.chkSegSmtp = New System.Windows.Forms.CheckBox
        Me.chkCveSmtp = New System.Windows.Forms.CheckBox
        Me.txtDeEmi = New System.Windows.Forms.TextBox
        Me.txtPswEmi = New System.Windows.Forms.TextBox
        Me.txtAsuEmi = New System.Windows.Forms.TextBox
        Me.txtCopia = New System.Windows.Forms.TextBox
        Me.txtMsgEmi = New System.Windows.Forms.TextBox
        Me.PicLogo = New System.Windows.Forms.PictureBox
        Me.tbaPrincipal.SuspendLayout()
        Me.fraLoc.SuspendLayout()
        Me.fraIva.SuspendLayout()
        Me.fraVec.SuspendLayout()
        Me.fraUrl.SuspendLayout()
        Me.fraEma.SuspendLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbaPrincipal
        '
        Me.tbaPrincipal.ImageScalingSize = New System.Drawing.Size(22, 22)
        Me.tbaPrincipal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GuardarToolStripButton})
        Me.tbaPrincipal.Location = New System.Drawing.Point(0, 0)
        Me.tbaPrincipal.Name = "tbaPrincipal"
        Me.tbaPrincipal.Size = New System.Drawing.Size(520, 44)
        Me.tbaPrincipal.TabIndex = 42
        '
        'GuardarToolStripButton
        '
        Me.GuardarToolStripButton.Name = "GuardarToolStripButton"
        Me.GuardarToolStripButton.Size = New System.Drawing.Size(53, 41)
        Me.GuardarToolStripButton.Text = "&Guardar"
        Me.GuardarToolStripButton.ToolTipText = "Guardar parámetros"
        '
        'fraLoc
        '
        Me.fraLoc.Controls.Add(Me.txtSuc)
        Me.fraLoc.Controls.Add(Me.txtNomSuc)
        Me.fraLoc.Location = New System.Drawing.Point(8, 47)
        Me.fraLoc.Name = "fraLoc"
        Me.fraLoc.Size = New System.Drawing.Size(504, 48)
        Me.fraLoc.TabIndex = 0
        Me.fraLoc.TabStop = False
        Me.fraLoc.Text = "Localización asignada"
        '
        'txtSuc
        '
        Me.txtSuc.Location = New System.Drawing.Point(8, 20)
        Me.txtSuc.MaxLength = 3
        Me.txtSuc.Name = "txtSuc"
        Me.txtSuc.Size = New System.Drawing.Size(40, 20)
        Me.txtSuc.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtSuc, "Número de localización")
        '
        'txtNomSuc
        '
        Me.txtNomSuc.Location = New System.Drawing.Point(56, 20)
        Me.txtNomSuc.MaxLength = 80
        Me.txtNomSuc.Name = "txtNomSuc"
        Me.txtNomSuc.Size = New System.Drawing.Size(440, 20)
        Me.txtNomSuc.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtNomSuc, "Nombre de la localización")
        '
        'fraIva
        '
        Me.fraIva.Controls.Add(Me.txtIva)
        Me.fraIva.Controls.Add(Me.chkIvi)
        Me.fraIva.Location = New System.Drawing.Point(8, 99)
        Me.fraIva.Name = "fraIva"
        Me.fraIva.Size = New System.Drawing.Size(504, 48)
        Me.fraIva.TabIndex = 1
        Me.fraIva.TabStop = False
        Me.fraIva.Text = "Iva"
        '
        'txtIva
        '
        Me.txtIva.Location = New System.Drawing.Point(8, 20)
        Me.txtIva.MaxLength = 8
        Me.txtIva.Name = "txtIva"
        Me.txtIva.Size = New System.Drawing.Size(56, 20)
        Me.txtIva.TabIndex = 0
        Me.txtIva.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.txtIva, "Porcentaje de iva")
        '
        'chkIvi
        '
        Me.chkIvi.Location = New System.Drawing.Point(80, 20)
        Me.chkIvi.Name = "chkIvi"
        Me.chkIvi.Size = New System.Drawing.Size(240, 20)
        Me.chkIvi.TabIndex = 1
        Me.chkIvi.Text = "Precios de venta con iva incluido"
        '
        'fraVec
        '
        Me.fraVec.Controls.Add(Me.txtVecCom)
        Me.fraVec.Controls.Add(Me.txtVecSup)
        Me.fraVec.Controls.Add(Me.chkCnt)
        Me.fraVec.Location = New System.Drawing.Point(8, 151)
        Me.fraVec.Name = "fraVec"
        Me.fraVec.Size = New System.Drawing.Size(504, 72)
        Me.fraVec.TabIndex = 2
        Me.fraVec.TabStop = False
        Me.fraVec.Text = "Vectores de operación"
        '
        'txtVecCom
        '
        Me.txtVecCom.Location = New System.Drawing.Point(8, 20)
        Me.txtVecCom.MaxLength = 250
        Me.txtVecCom.Name = "txtVecCom"
        Me.txtVecCom.Size = New System.Drawing.Size(488, 20)
        Me.txtVecCom.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtVecCom, "Vector de opciones (250 posiciones, 0 o 1)")
        '
        'txtVecSup
        '
        Me.txtVecSup.Location = New System.Drawing.Point(8, 44)
        Me.txtVecSup.MaxLength = 8
        Me.txtVecSup.Name = "txtVecSup"
        Me.txtVecSup.Size = New System.Drawing.Size(72, 20)
        Me.txtVecSup.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtVecSup, "Vector de superdivisiones (8 posiciones)")
        '
        'chkCnt
        '
        Me.chkCnt.Location = New System.Drawing.Point(96, 44)
        Me.chkCnt.Name = "chkCnt"
        Me.chkCnt.Size = New System.Drawing.Size(240, 20)
        Me.chkCnt.TabIndex = 2
        Me.chkCnt.Text = "Interfase a contabilidad activada"
        '
        'fraUrl
        '
        Me.fraUrl.Controls.Add(Me.txtUrl)
        Me.fraUrl.Controls.Add(Me.txtUrlSvrCorp)
        Me.fraUrl.Location = New System.Drawing.Point(8, 227)
        Me.fraUrl.Name = "fraUrl"
        Me.fraUrl.Size = New System.Drawing.Size(504, 72)
        Me.fraUrl.TabIndex = 3
        Me.fraUrl.TabStop = False
        Me.fraUrl.Text = "Url de la localización y del servidor corporativo"
        '
        'txtUrl
        '
        Me.txtUrl.Location = New System.Drawing.Point(8, 20)
        Me.txtUrl.MaxLength = 80
        Me.txtUrl.Name = "txtUrl"
        Me.txtUrl.Size = New System.Drawing.Size(488, 20)
        Me.txtUrl.TabIndex = 0
        '
        'txtUrlSvrCorp
        '
        Me.txtUrlSvrCorp.Location = New System.Drawing.Point(8, 44)
        Me.txtUrlSvrCorp.MaxLength = 80
        Me.txtUrlSvrCorp.Name = "txtUrlSvrCorp"
        Me.txtUrlSvrCorp.Size = New System.Drawing.Size(488, 20)
        Me.txtUrlSvrCorp.TabIndex = 1
        '
        'fraEma
        '
        Me.fraEma.Controls.Add(Me.txtSvrSmtp)
        Me.fraEma.Controls.Add(Me.txtPtoSmtp)
        Me.fraEma.Controls.Add(Me.chkSegSmtp)
        Me.fraEma.Controls.Add(Me.chkCveSmtp)
        Me.fraEma.Controls.Add(Me.txtDeEmi)
        Me.fraEma.Controls.Add(Me.txtPswEmi)
        Me.fraEma.Controls.Add(Me.txtAsuEmi)
        Me.fraEma.Controls.Add(Me.txtCopia)
        Me.fraEma.Controls.Add(Me.txtMsgEmi)
        Me.fraEma.Location = New System.Drawing.Point(8, 303)
        Me.fraEma.Name = "fraEma"
        Me.fraEma.Size = New System.Drawing.Size(504, 168)
        Me.fraEma.TabIndex = 4
        Me.fraEma.TabStop = False
        Me.fraEma.Text = "Correo electrónico"
        '
        'txtSvrSmtp
        '
        Me.txtSvrSmtp.Location = New System.Drawing.Point(8, 20)
        Me.txtSvrSmtp.MaxLength = 40
        Me.txtSvrSmtp.Name = "txtSvrSmtp"
        Me.txtSvrSmtp.Size = New System.Drawing.Size(232, 20)
        Me.txtSvrSmtp.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtSvrSmtp, "Servidor smtp")
        '
        'txtPtoSmtp
        '
        Me.txtPtoSmtp.Location = New System.Drawing.Point(248, 20)
        Me.txtPtoSmtp.MaxLength = 5
        Me.txtPtoSmtp.Name = "txtPtoSmtp"
        Me.txtPtoSmtp.Size = New System.Drawing.Size(48, 20)
        Me.txtPtoSmtp.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtPtoSmtp, "Puerto smtp")
        '
        'chkSegSmtp
        '
        Me.chkSegSmtp.Location = New System.Drawing.Point(304, 20)
        Me.chkSegSmtp.Name = "chkSegSmtp"
        Me.chkSegSmtp.Size = New System.Drawing.Size(88, 20)
        Me.chkSegSmtp.TabIndex = 2
        Me.chkSegSmtp.Text = "Ssl"
        '
        'chkCveSmtp
        '
        Me.chkCveSmtp.Location = New System.Drawing.Point(392, 20)
        Me.chkCveSmtp.Name = "chkCveSmtp"
        Me.chkCveSmtp.Size = New System.Drawing.Size(104, 20)
        Me.chkCveSmtp.TabIndex = 3
        Me.chkCveSmtp.Text = "Autenticación"
        '
        'txtDeEmi
        '
        Me.txtDeEmi.Location = New System.Drawing.Point(8, 44)
        Me.txtDeEmi.MaxLength = 80
        Me.txtDeEmi.Name = "txtDeEmi"
        Me.txtDeEmi.Size = New System.Drawing.Size(352, 20)
        Me.txtDeEmi.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.txtDeEmi, "Cuenta del remitente")
        '
        'txtPswEmi
        '
        Me.txtPswEmi.Location = New System.Drawing.Point(368, 44)
        Me.txtPswEmi.MaxLength = 20
        Me.txtPswEmi.Name = "txtPswEmi"
        Me.txtPswEmi.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPswEmi.Size = New System.Drawing.Size(128, 20)
        Me.txtPswEmi.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.txtPswEmi, "Contraseña del remitente")
        '
        'txtAsuEmi
        '
        Me.txtAsuEmi.Location = New System.Drawing.Point(8, 68)
        Me.txtAsuEmi.MaxLength = 80
        Me.txtAsuEmi.Name = "txtAsuEmi"
        Me.txtAsuEmi.Size = New System.Drawing.Size(488, 20)
        Me.txtAsuEmi.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.txtAsuEmi, "Asunto")
        '
        'txtCopia
        '
        Me.txtCopia.Location = New System.Drawing.Point(8, 92)
        Me.txtCopia.MaxLength = 80
        Me.txtCopia.Name = "txtCopia"
        Me.txtCopia.Size = New System.Drawing.Size(488, 20)
        Me.txtCopia.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.txtCopia, "Con copia a")
        '
        'txtMsgEmi
        '
        Me.txtMsgEmi.Location = New System.Drawing.Point(8, 116)
        Me.txtMsgEmi.Multiline = True
        Me.txtMsgEmi.Name = "txtMsgEmi"
        Me.txtMsgEmi.Size = New System.Drawing.Size(488, 44)
        Me.txtMsgEmi.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.txtMsgEmi, "Mensaje")
        '
        'PicLogo
        '
        Me.PicLogo.Location = New System.Drawing.Point(12, 479)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(52, 22)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLogo.TabIndex = 156
        Me.PicLogo.TabStop = False
        '
        'frmIar_ManPrm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(520, 510)
        Me.Controls.Add(Me.PicLogo)
        Me.Controls.Add(Me.tbaPrincipal)
        Me.Controls.Add(Me.fraLoc)
        Me.Controls.Add(Me.fraIva)
        Me.Controls.Add(Me.fraVec)
        Me.Controls.Add(Me.fraUrl)
        Me.Controls.Add(Me.fraEma)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_ManPrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema Interfase Pdv - Parámetros"
        Me.tbaPrincipal.ResumeLayout(False)
        Me.tbaPrincipal.PerformLayout()
        Me.fraLoc.ResumeLayout(False)
        Me.fraLoc.PerformLayout()
        Me.fraIva.ResumeLayout(False)
        Me.fraIva.PerformLayout()
        Me.fraVec.ResumeLayout(False)
        Me.fraVec.PerformLayout()
        Me.fraUrl.ResumeLayout(False)
        Me.fraUrl.PerformLayout()
        Me.fraEma.ResumeLayout(False)
        Me.fraEma.PerformLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
