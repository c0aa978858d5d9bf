Option Strict Off
Option Explicit On
Namespace JalnoLor
Partial Class frmIar_MsgTabRef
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
    Friend WithEvents lblTPos As System.Windows.Forms.Label
    Friend WithEvents lblPos As System.Windows.Forms.Label
    Friend WithEvents lblTPlus As System.Windows.Forms.Label
    Friend WithEvents lblPlus As System.Windows.Forms.Label
    Friend WithEvents lblTTotReg As System.Windows.Forms.Label
    Friend WithEvents lblTotReg As System.Windows.Forms.Label
    Friend WithEvents lblTReg As System.Windows.Forms.Label
    Friend WithEvents lblReg As System.Windows.Forms.Label
    Friend WithEvents lblTFal As System.Windows.Forms.Label
    Friend WithEvents lblFal As System.Windows.Forms.Label
    Friend WithEvents btnAceptar As System.Windows.Forms.Button

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede Modificarse utilizando el Diseñador de Windows Forms. 
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblTPos = New System.Windows.Forms.Label
        Me.lblPos = New System.Windows.Forms.Label
        Me.lblTPlus = New System.Windows.Forms.Label
        Me.lblPlus = New System.Windows.Forms.Label
        Me.lblTTotReg = New System.Windows.Forms.Label
        Me.lblTotReg = New System.Windows.Forms.Label
        Me.lblTReg = New System.Windows.Forms.Label
        Me.lblReg = New System.Windows.Forms.Label
        Me.lblTFal = New System.Windows.Forms.Label
        Me.lblFal = New System.Windows.Forms.Label
        Me.btnAceptar = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblTPos
        '
        Me.lblTPos.Location = New System.Drawing.Point(16, 16)
        Me.lblTPos.Name = "lblTPos"
        Me.lblTPos.Size = New System.Drawing.Size(150, 16)
        Me.lblTPos.Text = "Terminales pos"
        '
        'lblPos
        '
        Me.lblPos.Location = New System.Drawing.Point(176, 16)
        Me.lblPos.Name = "lblPos"
        Me.lblPos.Size = New System.Drawing.Size(80, 16)
        Me.lblPos.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTPlus
        '
        Me.lblTPlus.Location = New System.Drawing.Point(16, 40)
        Me.lblTPlus.Name = "lblTPlus"
        Me.lblTPlus.Size = New System.Drawing.Size(150, 16)
        Me.lblTPlus.Text = "Plus"
        '
        'lblPlus
        '
        Me.lblPlus.Location = New System.Drawing.Point(176, 40)
        Me.lblPlus.Name = "lblPlus"
        Me.lblPlus.Size = New System.Drawing.Size(80, 16)
        Me.lblPlus.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTTotReg
        '
        Me.lblTTotReg.Location = New System.Drawing.Point(16, 64)
        Me.lblTTotReg.Name = "lblTTotReg"
        Me.lblTTotReg.Size = New System.Drawing.Size(150, 16)
        Me.lblTTotReg.Text = "Registros esperados"
        '
        'lblTotReg
        '
        Me.lblTotReg.Location = New System.Drawing.Point(176, 64)
        Me.lblTotReg.Name = "lblTotReg"
        Me.lblTotReg.Size = New System.Drawing.Size(80, 16)
        Me.lblTotReg.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTReg
        '
        Me.lblTReg.Location = New System.Drawing.Point(16, 88)
        Me.lblTReg.Name = "lblTReg"
        Me.lblTReg.Size = New System.Drawing.Size(150, 16)
        Me.lblTReg.Text = "Registros en tabla"
        '
        'lblReg
        '
        Me.lblReg.Location = New System.Drawing.Point(176, 88)
        Me.lblReg.Name = "lblReg"
        Me.lblReg.Size = New System.Drawing.Size(80, 16)
        Me.lblReg.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTFal
        '
        Me.lblTFal.Location = New System.Drawing.Point(16, 112)
        Me.lblTFal.Name = "lblTFal"
        Me.lblTFal.Size = New System.Drawing.Size(150, 16)
        Me.lblTFal.Text = "Registros faltantes"
        '
        'lblFal
        '
        Me.lblFal.Location = New System.Drawing.Point(176, 112)
        Me.lblFal.Name = "lblFal"
        Me.lblFal.Size = New System.Drawing.Size(80, 16)
        Me.lblFal.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnAceptar
        '
        Me.btnAceptar.Location = New System.Drawing.Point(96, 136)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(80, 24)
        Me.btnAceptar.Text = "Aceptar"
        '
        'frmIar_MsgTabRef
        '
        Me.AcceptButton = Me.btnAceptar
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(272, 172)
        Me.Controls.Add(Me.lblTPos)
        Me.Controls.Add(Me.lblPos)
        Me.Controls.Add(Me.lblTPlus)
        Me.Controls.Add(Me.lblPlus)
        Me.Controls.Add(Me.lblTTotReg)
        Me.Controls.Add(Me.lblTotReg)
        Me.Controls.Add(Me.lblTReg)
        Me.Controls.Add(Me.lblReg)
        Me.Controls.Add(Me.lblTFal)
        Me.Controls.Add(Me.lblFal)
        Me.Controls.Add(Me.btnAceptar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_MsgTabRef"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema Interfase Pdv - Tabla de referencia"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
