Option Explicit On
Imports System.Data.SqlClient

Namespace JalnoLor
''' <summary>
''' Reads the single OpePrm row with key strClave (assigned location, iva, operation vectors, urls
''' and e-mail), lets the user change it, saves it and leaves the new values in Module1, where the
''' main form reads the location and the accounting switch (position 10 of modVecCom) after the
''' dialog closes.
''' </summary>
Public Class frmIar_ManPrm   '(Mantenimiento de Parámetros)

#Region " Conexión a la base de datos "

    Dim cnnBDOpe As New SqlConnection
    Dim darOpe As SqlDataReader
    Dim cmdOpe As New SqlCommand
    Dim strPrm As String

#End Region

    Dim strClave As String = "0001"

    Private Sub frmIar_ManPrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Leer_Parametros()

        ' Dismanuye las dimensiones para que se ajuste a cualquier resolución de video
        ' y centra la forma en la pantalla
        Dim objResize As New claseResizeForm
        objResize.ResizeForm(Me, mWidht, mHeight)
        CenterToScreen()

        'LOGOTIPOS IZQUIERDO Y DERECHO EN DISPOSITIVOS TOOLSTRIP Y PANEL (Arriba y Abajo)
        Dim objLogo As New claseLogoSierra
        objLogo.clase_ExhibeLogo()
        Try
            PicLogo.Image = objLogo.clase_picLogo1c
        Catch ecc As Exception
            'Ignora cualquier error en el logotipo
        End Try
        Try
            Me.Icon = objLogo.clase_icon
        Catch ex As Exception
            'Ignora cualquier error del icon de la pantalla
        End Try

    End Sub

    Private Sub Leer_Parametros()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = @Cve"
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            cmdOpe.Parameters.AddWithValue("@Cve", strClave)
            darOpe = cmdOpe.ExecuteReader

            If darOpe.HasRows AndAlso darOpe.Read Then
                txtSuc.Text = Campo("OpePrm_Suc")
                txtNomSuc.Text = Campo("OpePrm_NomSuc")
                txtIva.Text = Campo("OpePrm_Iva")
                chkIvi.Checked = (Campo("OpePrm_Ivi") = "1")
                txtVecCom.Text = Campo("OpePrm_VecCom")
                txtVecSup.Text = Campo("OpePrm_VecSup")
                ' Position 10 of the vector is the manual switch of the accounting interface.
                chkCnt.Checked = (Mid(txtVecCom.Text, 10, 1) = "1")
                txtUrl.Text = Campo("OpePrm_Url")
                txtUrlSvrCorp.Text = Campo("OpePrm_UrlSvrCorp")
                txtSvrSmtp.Text = Campo("OpePrm_SvrSmtp")
                txtPtoSmtp.Text = Campo("OpePrm_PtoSmtp")
                chkSegSmtp.Checked = (Campo("OpePrm_SegSmtp") = "1")
                chkCveSmtp.Checked = (Campo("OpePrm_CveSmtp") = "1")
                txtDeEmi.Text = Campo("OpePrm_DeEmi")
                txtPswEmi.Text = Campo("OpePrm_PswEmi")
                txtAsuEmi.Text = Campo("OpePrm_AsuEmi")
                txtCopia.Text = Campo("OpePrm_Copia")
                txtMsgEmi.Text = Campo("OpePrm_MsgEmi")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            If darOpe IsNot Nothing Then
                darOpe.Close()
            End If
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The column's value as trimmed text; NULL gives "".
    ''' </summary>
    Private Function Campo(ByVal strColumna As String) As String
        If IsDBNull(darOpe(strColumna)) Then Return ""
        Return CStr(darOpe(strColumna)).Trim
    End Function

    Private Sub Grabar_parametros()
        ' The vector is completed with "0" to its 250 positions so that the switch has its place.
        Dim strVecCom As String = Mid(txtVecCom.Text.Trim & StrDup(250, "0"), 1, 250)
        Mid(strVecCom, 10, 1) = IIf(chkCnt.Checked, "1", "0")
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            strPrm = "UPDATE OpePrm SET OpePrm_Suc = @Suc, OpePrm_NomSuc = @NomSuc, OpePrm_Iva = @Iva, OpePrm_Ivi = @Ivi, " & _
                     "OpePrm_VecCom = @VecCom, OpePrm_VecSup = @VecSup, OpePrm_Url = @Url, OpePrm_UrlSvrCorp = @UrlSvrCorp, " & _
                     "OpePrm_SvrSmtp = @SvrSmtp, OpePrm_PtoSmtp = @PtoSmtp, OpePrm_SegSmtp = @SegSmtp, OpePrm_CveSmtp = @CveSmtp, " & _
                     "OpePrm_DeEmi = @DeEmi, OpePrm_PswEmi = @PswEmi, OpePrm_AsuEmi = @AsuEmi, OpePrm_Copia = @Copia, OpePrm_MsgEmi = @MsgEmi " & _
                     "WHERE OpePrm_Cve = @Cve"
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            cmdOpe.Parameters.AddWithValue("@Suc", txtSuc.Text.Trim)
            cmdOpe.Parameters.AddWithValue("@NomSuc", txtNomSuc.Text.Trim)
            cmdOpe.Parameters.AddWithValue("@Iva", CDec(Val(txtIva.Text)))
            cmdOpe.Parameters.AddWithValue("@Ivi", IIf(chkIvi.Checked, "1", "0"))
            cmdOpe.Parameters.AddWithValue("@VecCom", strVecCom)
            cmdOpe.Parameters.AddWithValue("@VecSup", txtVecSup.Text.Trim)
            cmdOpe.Parameters.AddWithValue("@Url", txtUrl.Text.Trim)
            cmdOpe.Parameters.AddWithValue("@UrlSvrCorp", txtUrlSvrCorp.Text.Trim)
            cmdOpe.Parameters.AddWithValue("@SvrSmtp", txtSvrSmtp.Text.Trim)
            cmdOpe.Parameters.AddWithValue("@PtoSmtp", txtPtoSmtp.Text.Trim)
            cmdOpe.Parameters.AddWithValue("@SegSmtp", IIf(chkSegSmtp.Checked, "1", "0"))
            cmdOpe.Parameters.AddWithValue("@CveSmtp", IIf(chkCveSmtp.Checked, "1", "0"))
            cmdOpe.Parameters.AddWithValue("@DeEmi", txtDeEmi.Text.Trim)
            cmdOpe.Parameters.AddWithValue("@PswEmi", txtPswEmi.Text.Trim)
            cmdOpe.Parameters.AddWithValue("@AsuEmi", txtAsuEmi.Text.Trim)
            cmdOpe.Parameters.AddWithValue("@Copia", txtCopia.Text.Trim)
            cmdOpe.Parameters.AddWithValue("@MsgEmi", txtMsgEmi.Text.Trim)
            cmdOpe.Parameters.AddWithValue("@Cve", strClave)
            cmdOpe.ExecuteNonQuery()

            ' The main form reads the location and the accounting switch when the dialog closes.
            modNumLoc = txtSuc.Text.Trim
            modNomLoc = txtNomSuc.Text.Trim
            modVecCom = strVecCom

            Beep()
        Catch ex As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    Private Sub GuardarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GuardarToolStripButton.Click
        Grabar_parametros()
        strTipo = "M"
        strActividad = "Modificación: parámetros"
        Registra_seguridad()
        Me.Close()
    End Sub

End Class
End Namespace
