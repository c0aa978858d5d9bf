Imports System.Data.SqlClient

Namespace JalnoLor
''' <summary>
''' User login: looks the key up in SegUsuarios of BDSeg and compares the password. Leaves
''' modPassword True (-1) or False (0) and, on success, the user's key and name.
''' </summary>
Public Class frmIar_Acceso
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtUsuario As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnAceptar As System.Windows.Forms.Button
    Friend WithEvents btnCancelar As System.Windows.Forms.Button

    ''' <summary>
    ''' This one connection is reused on every Aceptar click. The Finally block closes it so that
    ''' the next attempt can open it again.
    ''' </summary>
    Private cnnBDSeg As New SqlConnection
    Private cmdUsuario As SqlCommand
    Private darUsuario As SqlDataReader
    Private strUsuario As String = "SELECT * FROM SegUsuarios WHERE SegUsuarios_ClaveUsuario = @Clave"

    Public Sub New()
        MyBase.New()
        ' MaxLength limits the user key to 4 characters.
        Me.txtUsuario = New System.Windows.Forms.TextBox With {.Location = New System.Drawing.Point(100, 16), .MaxLength = 4}
        Me.txtPassword = New System.Windows.Forms.TextBox With {.Location = New System.Drawing.Point(100, 44), .PasswordChar = "*"c}
        Me.btnAceptar = New System.Windows.Forms.Button With {.Location = New System.Drawing.Point(20, 80), .Text = "&Aceptar"}
        Me.btnCancelar = New System.Windows.Forms.Button With {.Location = New System.Drawing.Point(120, 80), .Text = "&Cancelar"}
        Me.Controls.Add(New System.Windows.Forms.Label With {.Location = New System.Drawing.Point(12, 18), .Text = "Usuario"})
        Me.Controls.Add(New System.Windows.Forms.Label With {.Location = New System.Drawing.Point(12, 46), .Text = "Contraseña"})
        Me.Controls.AddRange(New System.Windows.Forms.Control() {txtUsuario, txtPassword, btnAceptar, btnCancelar})
        ' Enter triggers btnAceptar and Escape triggers btnCancelar.
        Me.AcceptButton = btnAceptar
        Me.CancelButton = btnCancelar
        Me.ClientSize = New System.Drawing.Size(220, 116)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema Interfase Pdv - Acceso"
    End Sub

    Private Sub frmIar_Acceso_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The flag is cleared on every load, so a success from an earlier login does not carry
        ' over into this one.
        modPassword = 0
    End Sub

    Private Sub btnAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        Try
            cnnBDSeg.ConnectionString = modstrCnnBDSEG
            cnnBDSeg.Open()
            cmdUsuario = New SqlCommand(strUsuario, cnnBDSeg)
            cmdUsuario.Parameters.AddWithValue("@Clave", txtUsuario.Text.Trim)
            darUsuario = cmdUsuario.ExecuteReader
            ' AndAlso reads the password column only when a row was found. Both sides are trimmed,
            ' so a stored "abc  " matches a typed "abc".
            If darUsuario.Read AndAlso darUsuario("SegUsuarios_Password").ToString.Trim = txtPassword.Text.Trim Then
                modClaveUsuario = darUsuario("SegUsuarios_ClaveUsuario").ToString.Trim
                modNombreUsuario = darUsuario("SegUsuarios_NombreUsuario").ToString.Trim
                modClaveUsuarioAcceso = modClaveUsuario
                modNombreUsuarioAcceso = modNombreUsuario
                modPasswordAcceso = txtPassword.Text.Trim
                ' -1 is the numeric value of True in VB, and callers test modPassword for it.
                modPassword = -1
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The reader is closed before the connection, and both are closed even after an
            ' exception.
            If darUsuario IsNot Nothing Then darUsuario.Close()
            cnnBDSeg.Close()
        End Try
        ' The flag is still 0 after either a failed match or an exception. The form stays open
        ' with focus on the password box, so the user can retry.
        If modPassword = 0 Then
            Beep()
            MessageBox.Show("Usuario o contraseña incorrectos.", "Acceso no autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtPassword.Focus()
            Exit Sub
        End If
        Me.Close()
    End Sub

    Private Sub btnCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        ' Cancel sets the flag to failure explicitly before closing.
        modPassword = 0
        Me.Close()
    End Sub

End Class
End Namespace
