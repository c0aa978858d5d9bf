' Maintains the OpeAlm table, whose rows are keyed by a three-digit code from 001 to 100, and can
' link each row to a four-part account code held in a second database reached through
' modstrcnnBDCnt. Typing or picking a key runs Proceso_claveAlm, and its Leer_Almacen call sets
' bolExisteAlm, which Proceso_grabar later reads to choose between UPDATE and INSERT. Account
' parts are checked as they are typed through stored procedures and CntCat queries, and
' Verifica_Cc rejects codes that still have child accounts. Most methods pass data through
' form-level fields such as strCtaContab, strCtaM123, strDesc and bolExisteNivInf rather than
' through parameters, so a value holds only until the next call that writes it, and call order
' matters. Conexion_a_Contabilidad runs at load and sets staCnx, which decides whether any account
' handling happens.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports ControlTextBoxString

Namespace JalnoLor
Public Class frmIar_AltaAmacen
    Inherits System.Windows.Forms.Form

    Dim claExhibeLogo As New claseExhibeLogo

    ''' <summary>
    ''' Opened and closed inside each of Leer_Almacen, Existe_Almacen and Actualiza_datos, which
    ''' assign ConnectionString again before every Open because each of them closes and disposes the
    ''' connection when it finishes.
    ''' </summary>
    Dim cnnBDOpe As New SqlClient.SqlConnection
    ''' <summary>
    ''' Unlike cnnBDOpe, this connection stays open for the whole key scan in mnuAsgNumAlm_Click,
    ''' and Existe_Alm2 relies on finding it already open.
    ''' </summary>
    Dim cnnBDOpeAlm2 As New SqlClient.SqlConnection

    Dim dapAlm As New SqlClient.SqlDataAdapter
    Dim cmdAlm As New SqlClient.SqlCommand
    Dim darAlm As SqlClient.SqlDataReader
    Dim dasAlm As New DataSet
    ''' <summary>
    ''' Holds SQL text. BorrarToolStripButton_Click writes the vwMov query here, and Existe_Almacen
    ''' runs whatever this field holds at the time it is called.
    ''' </summary>
    Dim strAlm As String

    Dim dapAlm2 As New SqlClient.SqlDataAdapter
    Dim cmdAlm2 As New SqlClient.SqlCommand
    Dim darAlm2 As SqlClient.SqlDataReader
    Dim dasAlm2 As New DataSet
    Dim strAlm2 As String

    Dim strDatos As String
    Dim cmdDatos As New SqlClient.SqlCommand
    ''' <summary>
    ''' Set by Leer_Almacen when the key's row exists, and read by Proceso_grabar to pick UPDATE or
    ''' INSERT; Existe_Almacen and Existe_Alm2 reuse it for their own existence checks and overwrite
    ''' it.
    ''' </summary>
    Dim bolExisteAlm As Boolean
    Dim intMensaje As Integer
    ''' <summary>
    ''' Untyped; Exhibe_mensaje stores the DialogResult of the delete confirmation here, and
    ''' Proceso_borrar compares it with vbYes.
    ''' </summary>
    Dim Respuesta
    Dim bolError As Boolean
    Dim strTemporal As String
    ''' <summary>
    ''' Msg_Error fills indexes 0 to 7; ValidaDesc uses index 0.
    ''' </summary>
    Dim MsgErr(10) As String
    Dim intI As Integer
    Dim intJ As Integer

    Dim cnnBDCnt As New SqlClient.SqlConnection
    Dim cnnBDCnt2 As New SqlClient.SqlConnection

    Dim cnnBDCntNomCta As New SqlClient.SqlConnection
    Dim cmdNomCta As New SqlClient.SqlCommand
    Dim strNomCta As String
    ''' <summary>
    ''' Holds what the last Leer_NomCta call returned: an account name, or Nothing when the
    ''' procedure returned no row. Callers test it with &lt;&gt; Nothing or = Nothing, and VB treats
    ''' an empty string as equal to Nothing in those tests.
    ''' </summary>
    Dim strCtaM123 As String
    ''' <summary>
    ''' The account code in spaced form, for example "1101 0001 0002 0003". The Exhibe_* methods,
    ''' Verifica_Cc and the txtCc*_TextChanged handlers all overwrite it as scratch space, which is
    ''' why some callers save it in strCtaContabAnt or strCtaContabX and restore it afterwards.
    ''' </summary>
    Dim strCtaContab As String
    Dim strDesc As String
    ''' <summary>
    ''' Value written to OpeAlm_Nom: the account description, cut to 100 characters, or empty when
    ''' accounting is off.
    ''' </summary>
    Dim strDescX As String
    ''' <summary>
    ''' Shared by two flows: mnuAsgNumAlm_Click puts the candidate key here, while Verifica_Cc and
    ''' Agregar_espacios put the account digits here with the spaces removed.
    ''' </summary>
    Dim strClave As String
    Dim strCtaContabAnt As String
    Dim strCtaContabX As String
    ''' <summary>
    ''' "1" only when Conexion_a_Contabilidad found the accounting database reachable and not
    ''' switched off; Leer_Almacen and Proceso_grabar skip all account handling when it is "0".
    ''' </summary>
    Dim staCnx As String

    ''' <summary>
    ''' True means the account has sub-accounts, so it cannot be used. Verifica_Cc presets it to
    ''' True, so any code length that Verifica_Cc does not explicitly check is treated as rejected.
    ''' </summary>
    Dim bolExisteNivInf As Boolean
    ''' <summary>
    ''' Set only by Leer_CtaContab: True when CntCat has a row whose key exactly matches
    ''' strCtaContab.
    ''' </summary>
    Dim bolExisteCnt As Boolean
    Dim dapCuenta As New SqlClient.SqlDataAdapter
    Dim cmdCuenta As New SqlClient.SqlCommand
    Dim darCuenta As SqlClient.SqlDataReader
    Dim strCuenta As String

    Dim dapNivInf As New SqlClient.SqlDataAdapter
    Dim cmdNivInf As New SqlClient.SqlCommand
    Dim darNivInf As SqlClient.SqlDataReader
    Dim strNivInf As String

    Dim intAut As Integer
    ''' <summary>
    ''' Number of permission-controlled menu options. Autoriza_Opciones loops from 1 to this value,
    ''' and ctrlMenu is indexed from 1 to match, so element 0 stays empty.
    ''' </summary>
    Dim intMaxOpc As Integer = 1
    Dim ctrlMenu(1) As MenuItem
    ''' <summary>
    ''' "1" or "0", mirroring chkCtoVta; it is stored in OpeAlm_Scv.
    ''' </summary>
    Dim strCtoVta As String

    Dim claRegSeg As New claseRegistraSeguridad

    ''' <summary>
    ''' The call order matters: Msg_Error must run before any validation reads MsgErr.
    ''' ActivarInactivar_campos runs before Conexion_a_Contabilidad, so the account frame's first
    ''' state follows whatever mintCnt held beforehand, until the next call refreshes it.
    ''' </summary>
    Private Sub frmPru_AltaAlmacen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ClaseResize As New claseResizeForm
        ClaseResize.ResizeForm(Me, mWidht, mHeight)
        Me.CenterToScreen()

        ' Cleared so that a later lookup dialog result is not confused with a key left over from
        ' an earlier use.
        modClaveAlm = ""
        strAlm = ""

        Msg_Error()
        Inicializar_camposTxt()
        ActivarInactivar_campos(False)
        Inicializa_MensajeCuenta()
        Carga_Controles()
        Autoriza_Opciones()
        Conexion_a_Contabilidad()

        Try
            ' Mid(CurDir(), 1, 2) keeps only the drive, for example "D:" from "D:\Apps\Bin", so
            ' the logo is looked up on the same drive. If loading fails, the form keeps its
            ' designer image.
            PicLogo.Image = System.Drawing.Image.FromFile(Mid(CurDir(), 1, 2) + "\SierraDocs\Logos\LogoSierra_1c.png")
        Catch ex As Exception
        End Try

        Try
            Me.Icon = New System.Drawing.Icon(Mid(CurDir(), 1, 2) + "\SierraDocs\Logos\LogoSierra_4s.ico")
        Catch ex As Exception
        End Try

        txtCve.Focus()

    End Sub

    Private Sub frmPru_AltaAlmacen_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Inicializar_camposTxt()
        txtCve.Focus()
    End Sub

    ''' <summary>
    ''' Opens the lookup dialog modally; the dialog is expected to leave the chosen key in
    ''' modClaveAlm, or an empty string when nothing is chosen. Setting txtCve.Text raises
    ''' txtCve_TextChanged, which already runs Proceso_claveAlm for a valid three-digit key, so here
    ''' the record is read a second time.
    ''' </summary>
    Private Sub ConsultarToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim frmIar_ConsultaAlmacen As New JalnoLor.frmIar_ConsultaAlmacen
            frmIar_ConsultaAlmacen.ShowDialog()
            If modClaveAlm = "" Then
                txtCve.Focus()
            Else
                txtCve.Text = modClaveAlm
                Proceso_claveAlm()
                txtDesc.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub GuardarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GuardarToolStripButton.Click
        Try
            Proceso_grabar()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Try
            Proceso_cancelar()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deletion is refused while vwMov holds any row whose aAlo or aAld equals this key. The query
    ''' is placed in strAlm for Existe_Almacen to run.
    ''' </summary>
    Private Sub BorrarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorrarToolStripButton.Click

        strAlm = "SELECT * FROM vwMov " _
               & "WHERE aAlo = " & PreparaStr(txtCve.Text) _
               & " OR aAld = " & PreparaStr(txtCve.Text)
        Existe_Almacen()

        If bolExisteAlm = True Then
            MessageBox.Show("No se permite la baja de este Almacén" & Chr(13) & txtCve.Text & "  " & txtDesc.Text.Trim & Chr(13) & "Ya que está asignado a un registro de cardex. ", "Baja no permitida...", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtDesc.Focus()
        Else
            Try
                Proceso_borrar()
            Catch ex As Exception

            End Try
            ' Proceso_borrar already resets the form; txtCve is re-enabled here as well because
            ' txtCve_TextChanged disabled it when the key was accepted.
            txtCve.Enabled = True
            Proceso_cancelar()
            txtCve.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Clears only the four account parts and their name labels; the warehouse key and the
    ''' description stay as they are.
    ''' </summary>
    Private Sub BorrarCtaToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorrarCtaToolStripButton.Click
        txtCc1.Text = ""
        txtCc2.Text = ""
        txtCc3.Text = ""
        txtCc4.Text = ""
        Inicializa_MensajeCuenta()
        txtCc1.Focus()
    End Sub

    Private Sub txtCve_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCve.TextChanged
        ' The lookup waits for all three characters. A shorter entry is padded by KeyDown on
        ' Enter, which changes Text and fires this handler again. Val("000") is 0, which this
        ' range test rejects.
        If Len(txtCve.Text) = txtCve.MaxLength Then
            If Val(txtCve.Text) < 1 Or Val(txtCve.Text) > 100 Then
                ErrorProv.SetError(txtCve, "Almacén inválido.  Sólo de 001 a 100.")
                Beep()
            Else
                ' Disabling txtCve locks the key while the record is edited; only Proceso_cancelar
                ' or the delete path enable it again.
                ErrorProv.SetError(txtCve, "")
                Proceso_claveAlm()
                txtCve.Enabled = False
                txtDesc.Focus()
            End If
        End If
    End Sub

    Private Sub txtCve_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCve.KeyDown
        If e.KeyCode = Keys.Enter Then
            If Len(txtCve.Text) <> 0 Then
                ' Example: typing "7" and pressing Enter gives StrDup(2, "0") & "7" = "007". With
                ' three characters, StrDup(0, "0") adds nothing.
                txtCve.Text = (StrDup(3 - Len(txtCve.Text), "0")) & txtCve.Text
            Else
                txtCve.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter, Tab and Escape are swallowed so they never reach the text box as characters.
    ''' Otherwise only digits and control characters such as Backspace get through.
    ''' </summary>
    Private Sub txtCve_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCve.KeyPress

        If e.KeyChar = Chr(Keys.Enter) Or _
           e.KeyChar = Chr(Keys.Tab) Or _
           e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
            Exit Sub
        End If
        If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
        Else
            e.Handled = True
        End If


    End Sub

    ''' <summary>
    ''' Up arrow or Escape in the description abandons the current record without saving.
    ''' </summary>
    Private Sub txtDesc_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDesc.KeyUp
        If e.KeyCode = Keys.Up Or _
           e.KeyCode = Keys.Escape Then
            Proceso_cancelar()
        End If
    End Sub

    Private Sub txtDesc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDesc.KeyDown

        If e.KeyCode = Keys.Enter Then
            txtCc1.Focus()
        End If

    End Sub

    Private Sub mnuConAlm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConAlm.Click
        Dim frmIar_ConsultaAlmacen As New JalnoLor.frmIar_ConsultaAlmacen
        frmIar_ConsultaAlmacen.ShowDialog()

        If modClaveAlm = "" Then
            txtCve.Focus()
        Else
            txtCve.Text = modClaveAlm
            Proceso_claveAlm()
            txtDesc.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Scans keys 001 to 999 and proposes the first one that has no OpeAlm row. For example, if 001
    ''' and 002 exist, it proposes "003". The proposal goes into txtCve, so txtCve_TextChanged still
    ''' applies its 001 to 100 range check to it.
    ''' </summary>
    Private Sub mnuAsgNumAlm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAsgNumAlm.Click
        cnnBDOpeAlm2.ConnectionString = modstrcnnBDOpe
        cnnBDOpeAlm2.Open()
        For intI = 1 To 999
            ' Pads to three digits: 7 becomes "007" and 42 becomes "042".
            strClave = (StrDup(3 - Len(intI.ToString.Trim), "0")) & intI.ToString.Trim
            Existe_Alm2()
            If bolExisteAlm = False Then
                txtCve.Text = strClave
                txtCve.Focus()
                cnnBDOpeAlm2.Close()
                cnnBDOpeAlm2.Dispose()
                Exit Sub
            End If
        Next
        MessageBox.Show("No hay espacio disponible", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        txtCve.Focus()
        cnnBDOpeAlm2.Close()
        cnnBDOpeAlm2.Dispose()
    End Sub

    Private Sub mnuAltCtaContab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAltCtaContab.Click
        Dim frmIar_AltaCtaContab As New frmIar_AltaCtaContab
        frmIar_AltaCtaContab.ShowDialog()
        txtCc1.Focus()
    End Sub

    ''' <summary>
    ''' Works on cnnBDOpeAlm2, which the caller must already have opened. The reader is closed in
    ''' Finally because the next loop pass opens another reader on the same connection.
    ''' </summary>
    Private Sub Existe_Alm2()
        Try
            bolExisteAlm = False
            strAlm2 = "SELECT * FROM OpeAlm WHERE OpeAlm_Clave = " & PreparaStr(strClave)
            cmdAlm2 = New SqlClient.SqlCommand(strAlm2, cnnBDOpeAlm2)
            dapAlm2.SelectCommand = New SqlClient.SqlCommand(strAlm2, cnnBDOpeAlm2)
            darAlm2 = cmdAlm2.ExecuteReader
            If darAlm2.HasRows Then
                bolExisteAlm = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdAlm2.Dispose()
            dapAlm2.Dispose()
            If darAlm2 IsNot Nothing Then darAlm2.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Clearing txtCve raises its TextChanged with length 0, which skips the lookup.
    ''' </summary>
    Private Sub Inicializar_camposTxt()
        chkCtoVta.Checked = False
        txtCve.Text = ""
        txtDesc.Text = ""
        txtCc1.Text = ""
        txtCc2.Text = ""
        txtCc3.Text = ""
        txtCc4.Text = ""
        Inicializa_MensajeCuenta()
        strDesc = ""
        strCtaContab = ""
        ErrorProv.SetError(txtCve, "")
        ErrorProv.SetError(txtCc1, "")
        ErrorProv.SetError(txtDesc, "")

    End Sub

    ''' <summary>
    ''' bolValor drives the other controls, but the account frame's final state depends only on
    ''' mintCnt, which Conexion_a_Contabilidad sets.
    ''' </summary>
    Private Sub ActivarInactivar_campos(ByVal bolValor As Boolean)
        chkCtoVta.Enabled = bolValor
        txtDesc.Enabled = bolValor
        fraCuenta.Enabled = bolValor
        If mintCnt = 1 Then
            fraCuenta.Enabled = True
        Else
            fraCuenta.Enabled = False
        End If

        GuardarToolStripButton.Enabled = bolValor
        BorrarToolStripButton.Enabled = bolValor

    End Sub

    Private Sub Proceso_claveAlm()
        ActivarInactivar_campos(True)
        Leer_Almacen()
        txtDesc.Focus()
    End Sub

    ''' <summary>
    ''' SELECT * is read by position: 1 is the description, 2 the account, 3 the account name, and 4
    ''' the flag, so these ordinals depend on OpeAlm's column order. Each read has its own Try so a
    ''' NULL column, which GetString cannot read, leaves its default. When no row exists,
    ''' bolExisteAlm stays False and a save inserts.
    ''' </summary>
    Private Sub Leer_Almacen()
        Try
            bolExisteAlm = False
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strAlm = "SELECT * FROM OpeAlm WHERE OpeAlm_Clave = " & PreparaStr(txtCve.Text)
            cmdAlm = New SqlClient.SqlCommand(strAlm, cnnBDOpe)
            dapAlm.SelectCommand = New SqlClient.SqlCommand(strAlm, cnnBDOpe)
            darAlm = cmdAlm.ExecuteReader
            If darAlm.HasRows Then
                If darAlm.Read Then

                    Try
                        txtDesc.Text = darAlm.GetString(1).Trim
                    Catch ex As Exception
                    End Try

                    Try
                        strCtaContab = darAlm.GetString(2).Trim
                        strDescX = darAlm.GetString(3).Trim
                    Catch ex As Exception
                        strCtaContab = ""
                        strDescX = ""
                    End Try

                    If staCnx = "1" Then
                        Try
                            strCtaContabX = strCtaContab
                            ' Splits the stored spaced code at positions 1, 6, 11 and 16. For
                            ' example, "1101 0001 0002 0003" gives "1101", "0001", "0002" and
                            ' "0003". Each assignment raises that box's TextChanged, which looks
                            ' up and shows the account name.
                            txtCc1.Text = Mid(strCtaContabX, 1, 4)
                            txtCc2.Text = Mid(strCtaContabX, 6, 4)
                            txtCc3.Text = Mid(strCtaContabX, 11, 4)
                            txtCc4.Text = Mid(strCtaContabX, 16, 4)
                        Catch ex As Exception
                        End Try
                    End If

                    Try
                        strCtoVta = darAlm.GetString(4).Trim
                    Catch ex As Exception
                        strCtoVta = "0"
                    End Try
                    If strCtoVta = "1" Then
                        chkCtoVta.Checked = True
                    Else
                        chkCtoVta.Checked = False
                    End If
                    bolExisteAlm = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdAlm.Dispose()
            dapAlm.Dispose()
            If darAlm IsNot Nothing Then darAlm.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Steps run in this order: check the description; check the account when accounting is linked,
    ''' otherwise blank it; derive the account name, flag and SQL; run the SQL; log it. The form is
    ''' reset afterwards in every case except a failed validation.
    ''' </summary>
    Private Sub Proceso_grabar()
        If ValidaDesc() = False Then
            txtDesc.Focus()
            Exit Sub
        End If

        If staCnx = "1" Then
            If ValidaCtaContab() = False Then
                Exit Sub
            End If
        Else
            ' With accounting off, both values are blank, and PreparaStr turns blank values into
            ' SQL NULL.
            strCtaContab = ""
            strDescX = ""
        End If

        If staCnx = "1" Then
            strDescX = ""
            ' After ValidaCtaContab, strDesc holds the CntCat description that Verifica_Cc read
            ' for the full code. Example: a 130-character description keeps only its first 100
            ' characters.
            strDescX = strDesc.Trim
            If Len(strDescX) > 100 Then
                strDescX = Mid(strDescX, 1, 100)
            End If

        End If

        If chkCtoVta.Checked = True Then
            strCtoVta = "1"
        Else
            strCtoVta = "0"
        End If

        Try
            ' bolExisteAlm comes from the Leer_Almacen call made when the key was entered. The
            ' statement is executed through strDatos in Actualiza_datos, which shows and absorbs
            ' its own errors, so the logging steps after it run either way.
            If bolExisteAlm = True Then
                strAlm = "UPDATE OpeAlm SET OpeAlm_Desc = " & PreparaStr(txtDesc.Text) & " ," _
                                         & "OpeAlm_Cta = " & PreparaStr(strCtaContab) & " ," _
                                         & "OpeAlm_Nom = " & PreparaStr(strDescX) & " ," _
                                         & "OpeAlm_Scv = " & PreparaStr(strCtoVta) & " " _
                       & "WHERE OpeAlm_Clave = " & PreparaStr(txtCve.Text)
                dapAlm.UpdateCommand = New SqlClient.SqlCommand(strAlm, cnnBDOpe)
                strDatos = strAlm
                Actualiza_datos()
                ' strTipo and strActividad are assigned just before Registra_seguridad is called.
                ' This form uses "M" for an update, "A" for an insert and "B" for a delete.
                strTipo = "M"
                strActividad = "Modificación: Almacén, " & txtCve.Text & ", " & txtDesc.Text.Trim
                Registra_seguridad()
                Beep()
            Else
                bolExisteAlm = True
                ' VALUES has no column list, so the order (key, description, account, account
                ' name, flag) must match OpeAlm's column order.
                strAlm = "INSERT INTO OpeAlm " _
                       & "VALUES (" _
                       & PreparaStr(txtCve.Text) & "," _
                       & PreparaStr(txtDesc.Text) & "," _
                       & PreparaStr(strCtaContab) & "," _
                       & PreparaStr(strDescX) & "," _
                       & PreparaStr(strCtoVta) & ")"
                dapAlm.InsertCommand = New SqlClient.SqlCommand(strAlm, cnnBDOpe)
                strDatos = strAlm
                Actualiza_datos()
                strTipo = "A"
                strActividad = "Alta: Almacén, " & txtCve.Text & ", " & txtDesc.Text.Trim
                Registra_seguridad()
                Beep()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapAlm.Dispose()
        End Try
        Proceso_cancelar()
    End Sub

    Private Sub Proceso_cancelar()
        Inicializar_camposTxt()
        ActivarInactivar_campos(False)
        txtCve.Enabled = True
        txtCve.Focus()
    End Sub

    ''' <summary>
    ''' Deletes only when the user answers Yes in the dialog that Exhibe_mensaje shows for
    ''' intMensaje = 1. The form is reset whatever the answer.
    ''' </summary>
    Private Sub Proceso_borrar()
        intMensaje = 1
        Exhibe_mensaje()
        If Respuesta = vbYes Then
            Try
                strAlm = "DELETE OpeAlm WHERE OpeAlm_Clave = " & PreparaStr(txtCve.Text)
                dapAlm.DeleteCommand = New SqlClient.SqlCommand(strAlm, cnnBDOpe)
                strDatos = strAlm
                Actualiza_datos()
                strTipo = "B"
                strActividad = "Baja: Almacén, " & txtCve.Text & ", " & txtDesc.Text.Trim
                Registra_seguridad()
                Beep()
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            Finally
                dapAlm.Dispose()
            End Try
        End If
        Proceso_cancelar()
    End Sub

    ''' <summary>
    ''' Runs the query the caller left in strAlm and sets bolExisteAlm to True if it returns at
    ''' least one row. No row, or a failed query, leaves it False.
    ''' </summary>
    Private Sub Existe_Almacen()
        Try
            bolExisteAlm = False
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdAlm = New SqlClient.SqlCommand(strAlm, cnnBDOpe)
            dapAlm.SelectCommand = New SqlClient.SqlCommand(strAlm, cnnBDOpe)
            darAlm = cmdAlm.ExecuteReader
            If darAlm.HasRows Then
                bolExisteAlm = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdAlm.Dispose()
            dapAlm.Dispose()
            If darAlm IsNot Nothing Then darAlm.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Executes the statement in strDatos on its own connection. Errors are shown to the user and
    ''' are not passed back to the caller.
    ''' </summary>
    Private Sub Actualiza_datos()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlClient.SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    Private Sub Msg_Error()
        MsgErr(0) = "Este campo requiere información"
        MsgErr(1) = "No se permite la comilla"
        MsgErr(2) = "Sólo números"
        MsgErr(3) = "Sólo letras"
        MsgErr(4) = "Seleccione una fecha"
        MsgErr(5) = "Opción inválida"
        MsgErr(6) = "No existe la clave de ciudad"
        MsgErr(7) = "No existe la tabla de iva"
    End Sub

    ''' <summary>
    ''' Rejects an empty description or one that starts with a space. " Norte" fails, while "Norte "
    ''' passes and is stored as "Norte" because PreparaStr trims.
    ''' </summary>
    Private Function ValidaDesc() As Boolean
        If txtDesc.Text = "" Or _
           Len(txtDesc.Text) = 0 Or _
           Mid(txtDesc.Text, 1, 1) = " " Then
            Beep()
            ErrorProv.SetError(txtDesc, MsgErr(0))
            Return False
        End If
        ErrorProv.SetError(txtDesc, "")
        Return True
    End Function

    Private Function ValidaCtaContab() As Boolean

        ' Joins only the first three parts and trims the result. For example, "1101", "0001" and
        ' "" give "1101 0001", whose length of 9 selects the Mayor and Sub1 lookups. A blank
        ' account has length 0 and is reported as missing, so with accounting linked an account is
        ' required.
        strCtaContab = (txtCc1.Text & " " & txtCc2.Text & " " & txtCc3.Text).Trim

        Select Case Len(strCtaContab)
            Case 4
                Exhibe_Mayor()
            Case 9
                Exhibe_Mayor()
                Exhibe_Sub1()
            Case 14
                Exhibe_Mayor()
                Exhibe_Sub1()
                Exhibe_Sub2()
            Case 19
                Exhibe_Mayor()
                Exhibe_Sub1()
                Exhibe_Sub2()
                Exhibe_Sub3()
            Case Else
                strCtaM123 = ""
        End Select

        ' strCtaM123 holds the result of the last Exhibe_* lookup. An empty string also satisfies
        ' this test, so a code whose length matches no case is rejected too.
        If strCtaM123 = Nothing Then
            MessageBox.Show("No existe la cuenta contable " & strCtaContab, "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        ' Verifica_Cc rebuilds strCtaContab from all four parts and reads its description into
        ' strDesc, so these are the values Proceso_grabar saves. Only a code with no sub-accounts
        ' passes; a lone four-digit major account always fails here because Verifica_Cc leaves the
        ' flag True for it.
        Verifica_Cc()
        If bolExisteNivInf = True Then
            MessageBox.Show("Sólo se permiten cuentas contables de último nivel." & Chr(13) & "La cuenta " & Chr(13) & strCtaContab & " " & strDesc & Chr(13) & "tiene subcuentas. ", "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Blank or whitespace-only input becomes the bare word NULL. Otherwise single quotes are
    ''' doubled, the value is trimmed and then wrapped in quotes. For example, "O'Neil " becomes
    ''' 'O''Neil'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        End If
        strValor = Replace(strValor, "'", "''")
        Return ("'" & strValor.Trim & "'")
    End Function

    ''' <summary>
    ''' For case 1, the user's Yes/No answer is stored in Respuesta for Proceso_borrar to check.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        Select Case intMensaje
            Case 1 'Mensaje para borrar
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Select
    End Sub

    ''' <summary>
    ''' Once the first part reaches MaxLength, sp_NomMayor looks up its name. On success focus moves
    ''' on to the second part; otherwise the text is selected so it can be retyped.
    ''' </summary>
    Private Sub txtCc1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc1.TextChanged
        If Len(txtCc1.Text) = txtCc1.MaxLength Then
            strCtaContab = txtCc1.Text
            strNomCta = "EXEC sp_NomMayor " & PreparaStr(strCtaContab)
            Leer_NomCta()
            If strCtaM123 <> Nothing Then
                lblMayor.Text = strCtaM123.Trim
                txtCc2.Focus()
            Else
                MessageBox.Show("No existe la cuenta de mayor " & strCtaContab, "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtCc1.SelectAll()
                txtCc1.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter moves on only when the first part has exactly four digits. Unlike the other three
    ''' parts, this one is not zero-padded.
    ''' </summary>
    Private Sub txtCc1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc1.KeyDown
        If e.KeyCode = Keys.Enter Then
            If Len(txtCc1.Text) = 4 Then
                txtCc2.Focus()
            Else
                txtCc1.Focus()
            End If
        End If
    End Sub

    Private Sub txtCc1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCc1.KeyPress

        If e.KeyChar = Chr(Keys.Enter) Or _
           e.KeyChar = Chr(Keys.Tab) Or _
           e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
            Exit Sub
        End If
        If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
        Else
            e.Handled = True
        End If


    End Sub

    ''' <summary>
    ''' Looks up the two-part code, for example "1101 0001", through sp_NomSub. On a miss the part
    ''' is cleared, which raises TextChanged again with length 0, and that call does nothing.
    ''' </summary>
    Private Sub txtCc2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc2.TextChanged
        If Len(txtCc2.Text) = txtCc2.MaxLength Then
            strCtaContab = txtCc1.Text & " " & txtCc2.Text
            strNomCta = "EXEC sp_NomSub " & PreparaStr(strCtaContab)
            Leer_NomCta()
            If strCtaM123 <> Nothing Then
                lblSub1.Text = strCtaM123.Trim
                txtCc3.Focus()
            Else
                MessageBox.Show("No existe la cuenta contable " & strCtaContab, "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtCc2.Text = ""
                txtCc2.SelectAll()
                txtCc2.Focus()
            End If
        End If
    End Sub

    Private Sub txtCc2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc2.KeyUp
        If e.KeyCode = Keys.Up Or _
           e.KeyCode = Keys.Escape Then
            txtCc1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter on an empty second part reads the major account's description only to show it in the
    ''' refusal message, because a four-digit major account cannot be used. One to three digits are
    ''' zero-padded, for example "12" becomes "0012", and that change raises TextChanged to run the
    ''' lookup.
    ''' </summary>
    Private Sub txtCc2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc2.KeyDown

        If e.KeyCode = Keys.Enter Then
            Select Case Len(txtCc2.Text)
                Case 0
                    strCtaContab = txtCc1.Text
                    Leer_CtaContab()
                    MessageBox.Show("No se permiten movimientos a nivel cuenta de mayor. " & Chr(13) & _
                                    "La cuenta " & txtCc1.Text & " " & strDesc & Chr(13) & _
                                    "es una cuenta de mayor. ", "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txtCc2.Focus()

                Case 1, 2, 3
                    txtCc2.Text = StrDup(4 - Len(txtCc2.Text), "0") & txtCc2.Text

                Case txtCc2.MaxLength
                    txtCc3.Focus()

            End Select

        End If

    End Sub

    Private Sub txtCc2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCc2.KeyPress

        If e.KeyChar = Chr(Keys.Enter) Or _
           e.KeyChar = Chr(Keys.Tab) Or _
           e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
            Exit Sub
        End If
        If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
        Else
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Sends focus back to the first part while it is empty, so the parts are filled from left to
    ''' right.
    ''' </summary>
    Private Sub txtCc2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc2.GotFocus
        If Len(txtCc1.Text) = 0 Then
            txtCc1.Focus()
        End If
    End Sub

    Private Sub txtCc3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc3.TextChanged
        If Len(txtCc3.Text) = txtCc3.MaxLength Then
            strCtaContab = txtCc1.Text & " " & txtCc2.Text & " " & txtCc3.Text
            strNomCta = "EXEC sp_NomSubSub " & PreparaStr(strCtaContab)
            Leer_NomCta()
            If strCtaM123 <> Nothing Then
                lblSub2.Text = strCtaM123.Trim
                txtCc4.Focus()
            Else
                MessageBox.Show("No existe la cuenta contable " & strCtaContab, "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtCc3.Text = ""
                txtCc3.SelectAll()
                txtCc3.Focus()
            End If
        End If
    End Sub

    Private Sub txtCc3_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc3.KeyUp
        If e.KeyCode = Keys.Up Or _
           e.KeyCode = Keys.Escape Then
            txtCc2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter on an empty third part checks the two-part code. Verifica_Cc's length-8 case looks for
    ''' four-part children, meaning codes of length 14 starting with those 9 characters. With no
    ''' children and an exact CntCat row, nothing happens, which accepts the code. With no row, the
    ''' second part is cleared; with children, the user is refused.
    ''' </summary>
    Private Sub txtCc3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc3.KeyDown

        If e.KeyCode = Keys.Enter Then
            Select Case Len(txtCc3.Text)
                Case 0
                    Verifica_Cc()
                    If bolExisteNivInf = False Then
                        If bolExisteCnt = True Then
                        Else
                            MessageBox.Show("No existe la cuenta contable " & strCtaContab, "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            txtCc2.Text = ""
                            txtCc2.Focus()
                        End If
                    Else
                        MessageBox.Show("Sólo se permiten movimientos a último nivel." & Chr(13) & "La cuenta " & Chr(13) & strCtaContab & " " & strDesc & Chr(13) & "tiene subcuentas. ", "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        txtCc3.Focus()
                    End If

                Case 1, 2, 3
                    txtCc3.Text = StrDup(4 - Len(txtCc3.Text), "0") & txtCc3.Text

                Case txtCc3.MaxLength
                    txtCc4.Focus()

            End Select

        End If

    End Sub

    Private Sub txtCc3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCc3.KeyPress

        If e.KeyChar = Chr(Keys.Enter) Or _
           e.KeyChar = Chr(Keys.Tab) Or _
           e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
            Exit Sub
        End If
        If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
        Else
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' When part 2 is empty, focus goes to the earliest part that needs input. When part 2 is
    ''' filled but part 1 is not four digits, part 2 is cleared and refilled.
    ''' </summary>
    Private Sub txtCc3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc3.GotFocus
        If Len(txtCc2.Text) = 0 Then
            If Len(txtCc1.Text) = 0 Then
                txtCc1.Focus()
            Else
                If Len(txtCc1.Text) = 4 Then
                    txtCc2.Focus()
                Else
                    txtCc2.Text = ""
                    txtCc2.Focus()
                End If
            End If
        Else
            If Len(txtCc1.Text) = 4 Then
                txtCc3.Focus()
            Else
                txtCc2.Text = ""
                txtCc2.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks up the full four-part code through sp_NomSubSubSub. On success the name is also kept
    ''' in strDesc, which the refusal messages use.
    ''' </summary>
    Private Sub txtCc4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc4.TextChanged
        If Len(txtCc4.Text) = txtCc4.MaxLength Then
            strCtaContab = txtCc1.Text & " " & txtCc2.Text & " " & txtCc3.Text & " " & txtCc4.Text
            strNomCta = "EXEC sp_NomSubSubSub " & PreparaStr(strCtaContab)
            Leer_NomCta()
            If strCtaM123 <> Nothing Then
                lblSub3.Text = strCtaM123.Trim
                strDesc = strCtaM123.Trim
            Else
                MessageBox.Show("No existe la cuenta contable " & strCtaContab, "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtCc4.Text = ""
                txtCc4.SelectAll()
                txtCc4.Focus()
            End If
        End If
    End Sub

    Private Sub txtCc4_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc4.KeyUp
        If e.KeyCode = Keys.Up Or _
           e.KeyCode = Keys.Escape Then
            txtCc3.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter on an empty fourth part checks the three-part code. Verifica_Cc's length-12 case looks
    ''' for children of length 19 that share its first 14 characters. A full part runs Verifica_Cc's
    ''' 16-digit case, which only refreshes the labels and clears the sub-account flag.
    ''' </summary>
    Private Sub txtCc4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc4.KeyDown

        If e.KeyCode = Keys.Enter Then
            Select Case Len(txtCc4.Text)
                Case 0
                    Verifica_Cc()
                    If bolExisteNivInf = False Then
                        If bolExisteCnt = True Then
                        Else
                            MessageBox.Show("No existe la cuenta contable " & strCtaContab, "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            txtCc4.Text = ""
                            txtCc4.Focus()
                        End If
                    Else
                        MessageBox.Show("Sólo se permiten movimientos a último nivel." & Chr(13) & "La cuenta " & Chr(13) & strCtaContab & " " & strDesc & Chr(13) & "tiene subcuentas. ", "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        txtCc4.Focus()
                    End If

                Case 1, 2, 3
                    txtCc4.Text = StrDup(4 - Len(txtCc4.Text), "0") & txtCc4.Text

                Case txtCc4.MaxLength
                    Verifica_Cc()
            End Select
        End If

    End Sub

    Private Sub txtCc4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCc4.KeyPress

        If e.KeyChar = Chr(Keys.Enter) Or _
           e.KeyChar = Chr(Keys.Tab) Or _
           e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
        Else
            If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
                ' Unlike the other parts' handlers, this one passes accepted characters to the
                ' form's OnKeyPress, which raises the form's KeyPress event as well.
                MyBase.OnKeyPress(e)
            Else
                e.Handled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Acts only while the third part is empty, sending focus to the first empty part before it.
    ''' </summary>
    Private Sub txtCc4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc4.GotFocus
        If Len(txtCc3.Text) = 0 Then
            If Len(txtCc2.Text) = 0 Then
                If Len(txtCc1.Text) = 0 Then
                    txtCc1.Focus()
                Else
                    txtCc2.Focus()
                End If
            Else
                txtCc3.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The catalogue dialog is expected to leave a spaced code in modClaveCnt, which is split at
    ''' positions 1, 6, 11 and 16. Verifica_Cc overwrites strCtaContab, so the code is saved in
    ''' strCtaContabX and restored, and the label refresh then follows the original code's length,
    ''' for example 14 for three parts.
    ''' </summary>
    Private Sub mniConCatCta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniConCatCta.Click

        Try
            Dim frmIar_CatCtaDesMay As New frmIar_CatCtaDesMay
            frmIar_CatCtaDesMay.ShowDialog()
            If modClaveCnt = "" Then
                txtCc1.Focus()
            Else
                txtCc1.Text = Mid(modClaveCnt, 1, 4)
                txtCc2.Text = Mid(modClaveCnt, 6, 4)
                txtCc3.Text = Mid(modClaveCnt, 11, 4)
                txtCc4.Text = Mid(modClaveCnt, 16, 4)
                Inicializa_MensajeCuenta()
                strCtaContab = modClaveCnt

                strCtaContabX = strCtaContab
                Verifica_Cc()
                strCtaContab = strCtaContabX

                Select Case Len(strCtaContab)
                    Case 4
                        Exhibe_Mayor()
                    Case 9
                        Exhibe_Mayor()
                        Exhibe_Sub1()
                    Case 14
                        Exhibe_Mayor()
                        Exhibe_Sub1()
                        Exhibe_Sub2()
                    Case 19
                        Exhibe_Mayor()
                        Exhibe_Sub1()
                        Exhibe_Sub2()
                        Exhibe_Sub3()
                    Case Else
                        strCtaM123 = ""
                End Select
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Runs the stored-procedure call in strNomCta against the accounting database. ExecuteScalar
    ''' returns the first column of the first row, or Nothing when there is no row; Option Strict
    ''' Off lets that object be assigned straight to the String field.
    ''' </summary>
    Private Sub Leer_NomCta()
        Try
            cnnBDCntNomCta.ConnectionString = modstrcnnBDCnt
            cnnBDCntNomCta.Open()
            cmdNomCta = New SqlClient.SqlCommand(strNomCta, cnnBDCntNomCta)
            strCtaM123 = cmdNomCta.ExecuteScalar
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdNomCta.Dispose()
            cnnBDCntNomCta.Close()
            cnnBDCntNomCta.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' strDesc and bolExisteCnt are reset before the query so a miss never leaves the previous
    ''' account's values behind. Column 1 of CntCat is read as the description.
    ''' </summary>
    Private Sub Leer_CtaContab()
        strDesc = ""
        Try
            bolExisteCnt = False
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            strCuenta = "SELECT * FROM CntCat WHERE CntCat_Clave = " & PreparaStr(strCtaContab)
            cmdCuenta = New SqlClient.SqlCommand(strCuenta, cnnBDCnt)
            dapCuenta.SelectCommand = New SqlClient.SqlCommand(strCuenta, cnnBDCnt)
            darCuenta = cmdCuenta.ExecuteReader
            If darCuenta.HasRows Then
                If darCuenta.Read Then
                    strDesc = darCuenta.GetString(1).Trim
                    bolExisteCnt = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdCuenta.Dispose()
            dapCuenta.Dispose()
            If darCuenta IsNot Nothing Then darCuenta.Close()
            cnnBDCnt.Close()
            cnnBDCnt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' strClave holds the digits without spaces, so its length is 8, 12 or 16 for two, three or
    ''' four complete parts. Example: "1101" plus "0001" gives "11010001", so case 8 runs with
    ''' strCtaContab equal to "1101 0001". For lengths other than 8, 12 or 16, bolExisteNivInf stays
    ''' True.
    ''' </summary>
    Private Sub Verifica_Cc()
        strClave = (txtCc1.Text.Trim & txtCc2.Text.Trim & txtCc3.Text.Trim & txtCc4.Text.Trim).Trim
        If Len(strClave) <> 0 Then
            Agregar_espacios()
            Inicializa_MensajeCuenta()
            bolExisteNivInf = True
            Select Case Len(strClave)
                Case 8
                    strCtaContabAnt = strCtaContab
                    strCtaContab = Mid(strCtaContab, 1, 4)
                    Leer_CtaContab()
                    lblMayor.Text = strDesc
                    strCtaContab = strCtaContabAnt
                    ' Children of a two-part code are the three-part codes, which are 14
                    ' characters long and start with its 9 characters.
                    strNivInf = "SELECT * FROM CntCat " _
                              & "WHERE LEFT(CntCat_Clave,9) = " & PreparaStr(strCtaContab) _
                              & " AND LEN(CntCat_Clave)= " & PreparaStr("14") & ""
                    Leer_NivelInf()

                Case 12
                    strCtaContabAnt = strCtaContab
                    strCtaContab = Mid(strCtaContab, 1, 4)
                    Leer_CtaContab()
                    lblMayor.Text = strDesc
                    strCtaContab = strCtaContabAnt

                    strCtaContabAnt = strCtaContab
                    strCtaContab = Mid(strCtaContab, 1, 4) & " " & Mid(strCtaContab, 6, 4)
                    Leer_CtaContab()
                    lblSub1.Text = strDesc
                    strCtaContab = strCtaContabAnt
                    strNivInf = "SELECT * FROM CntCat " _
                              & "WHERE LEFT(CntCat_Clave,14) = " & PreparaStr(strCtaContab) _
                              & " AND LEN(CntCat_Clave)= " & PreparaStr("19") & ""
                    Leer_NivelInf()

                Case 16
                    strCtaContabAnt = strCtaContab
                    strCtaContab = Mid(strCtaContab, 1, 4)
                    Leer_CtaContab()
                    lblMayor.Text = strDesc
                    strCtaContab = strCtaContabAnt
                    strCtaContabAnt = strCtaContab
                    strCtaContab = Mid(strCtaContab, 1, 4) & " " & Mid(strCtaContab, 6, 4)
                    Leer_CtaContab()
                    lblSub1.Text = strDesc
                    strCtaContab = strCtaContabAnt
                    strCtaContabAnt = strCtaContab
                    strCtaContab = Mid(strCtaContab, 1, 4) & " " & Mid(strCtaContab, 6, 4) & " " & Mid(strCtaContab, 11, 4)
                    Leer_CtaContab()
                    lblSub2.Text = strDesc
                    strCtaContab = strCtaContabAnt
                    ' Four parts are the deepest level, so no child query runs.
                    bolExisteNivInf = False
            End Select
            ' Reads the full code's own CntCat row, which sets strDesc and bolExisteCnt for the
            ' callers that test them.
            Leer_CtaContab()
        Else
            txtCc1.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Re-inserts the spaces between groups of four digits. For example, "110100010002" becomes
    ''' "1101 0001 0002". A length of 1, 2 or 4 keeps at most the first four characters, and any
    ''' other length leaves strCtaContab empty.
    ''' </summary>
    Private Sub Agregar_espacios()
        strClave = (txtCc1.Text.Trim & txtCc2.Text.Trim & txtCc3.Text.Trim & txtCc4.Text.Trim).Trim
        strCtaContab = ""
        Select Case Len(strClave)
            Case 1, 2, 4
                strCtaContab = Mid(strClave, 1, 4)
            Case 8
                strCtaContab = Mid(strClave, 1, 4) & " " & Mid(strClave, 5, 4)
            Case 12
                strCtaContab = Mid(strClave, 1, 4) & " " & Mid(strClave, 5, 4) & " " & Mid(strClave, 9, 4)
            Case 16
                strCtaContab = Mid(strClave, 1, 4) & " " & Mid(strClave, 5, 4) & " " & Mid(strClave, 9, 4) & " " & Mid(strClave, 13, 4)
        End Select
    End Sub

    Private Sub Inicializa_MensajeCuenta()
        lblMayor.Text = ""
        lblSub1.Text = ""
        lblSub2.Text = ""
        lblSub3.Text = ""
    End Sub

    ''' <summary>
    ''' Sets the flag to True if strNivInf returns any row. It is reset first, so a failed query
    ''' leaves it False after the error message.
    ''' </summary>
    Private Sub Leer_NivelInf()
        Try
            bolExisteNivInf = False
            cnnBDCnt2.ConnectionString = modstrcnnBDCnt
            cnnBDCnt2.Open()
            cmdNivInf = New SqlClient.SqlCommand(strNivInf, cnnBDCnt2)
            dapNivInf.SelectCommand = New SqlClient.SqlCommand(strNivInf, cnnBDCnt2)
            darNivInf = cmdNivInf.ExecuteReader
            If darNivInf.HasRows Then
                bolExisteNivInf = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdNivInf.Dispose()
            dapNivInf.Dispose()
            If darNivInf IsNot Nothing Then darNivInf.Close()
            cnnBDCnt2.Close()
            cnnBDCnt2.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Each Exhibe_* method rebuilds strCtaContab from the text boxes up to its own level,
    ''' overwriting whatever was there, then shows the name or blanks the label.
    ''' </summary>
    Private Sub Exhibe_Mayor()
        strCtaContab = txtCc1.Text
        strNomCta = "EXEC sp_NomMayor " & PreparaStr(strCtaContab)
        Leer_NomCta()
        If strCtaM123 <> Nothing Then
            lblMayor.Text = strCtaM123.Trim
        Else
            lblMayor.Text = ""
        End If
    End Sub

    Private Sub Exhibe_Sub1()
        strCtaContab = txtCc1.Text & " " & txtCc2.Text
        strNomCta = "EXEC sp_NomSub " & PreparaStr(strCtaContab)
        Leer_NomCta()
        If strCtaM123 <> Nothing Then
            lblSub1.Text = strCtaM123.Trim
        Else
            lblSub1.Text = ""
        End If
    End Sub

    Private Sub Exhibe_Sub2()
        strCtaContab = txtCc1.Text & " " & txtCc2.Text & " " & txtCc3.Text
        strNomCta = "EXEC sp_NomSubSub " & PreparaStr(strCtaContab)
        Leer_NomCta()
        If strCtaM123 <> Nothing Then
            lblSub2.Text = strCtaM123.Trim
        Else
            lblSub2.Text = ""
        End If
    End Sub

    Private Sub Exhibe_Sub3()
        strCtaContab = txtCc1.Text & " " & txtCc2.Text & " " & txtCc3.Text & " " & txtCc4.Text
        strNomCta = "EXEC sp_NomSubSubSub " & PreparaStr(strCtaContab)
        Leer_NomCta()
        If strCtaM123 <> Nothing Then
            lblSub3.Text = strCtaM123.Trim
        Else
            lblSub3.Text = ""
        End If
    End Sub



    ''' <summary>
    ''' Returns an empty string on success, or when the connection is already open; otherwise it
    ''' returns the error message. The connection is closed and disposed in both cases.
    ''' </summary>
    Public Function PruebaConexion_BDCnt(Optional ByVal UserName As String = "", Optional ByVal Password As String = "", Optional ByVal DataSource As String = "") As String
        If cnnBDCnt.State <> ConnectionState.Open Then
            Try
                cnnBDCnt.ConnectionString = modstrcnnBDCnt
                cnnBDCnt.Open()
                Return ""
            Catch err As System.Exception
                Return (err.Message)
            Finally
                cnnBDCnt.Close()
                cnnBDCnt.Dispose()
            End Try
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Index 1 must match the intJ value in Autoriza_Opciones that enables or disables this menu
    ''' item.
    ''' </summary>
    Private Sub Carga_controles()
        ctrlMenu(1) = mnuAltCtaContab
    End Sub

    Private Sub Autoriza_Opciones()
        For intJ = 1 To intMaxOpc
            Select Case intJ
                Case 1
                    intAut = 46 'Alta de Almacenes
                    Autoriza_opcion()
            End Select
        Next intJ
    End Sub

    Private Sub Autoriza_opcion()
        ' Example: when character 46 of modOpciones is "1", the menu is enabled. Any other
        ' character, or a string shorter than 46, where Mid returns "", disables it.
        If Mid(modOpciones, intAut, 1) = "1" Then
            ctrlMenu(intJ).Enabled = True
        Else
            ctrlMenu(intJ).Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' First sets the state from whether the connection test succeeds. Then a "0" at position 10 of
    ''' modVecCom switches accounting off even when the connection works, while a shorter string
    ''' leaves the state unchanged. staCnx, modintCnx and mintCnt always end up matching, and
    ''' modStaCnx publishes the result.
    ''' </summary>
    Private Sub Conexion_a_Contabilidad()
        If PruebaConexion_BDCnt() <> "" Then
            lblMsgBD.ForeColor = Color.Red
            lblMsgBD.Text = "Interfase a Contabilidad Inactivada.  " & modstrBDCnt & " sin conexión."
            ToolTip1.SetToolTip(lblMsgBD, "Interfase a Contabilidad Inactivada." & Chr(13) _
                            & "Sin conexión a la Base de Datos.")
            ToolTip1.SetToolTip(PictureBox1, "Conexión a Contabilidad Inactivada.  " & Chr(13) & modstrBDCnt)
            staCnx = "0"
            modintCnx = 0
            mintCnt = 0
            lblBDCnt.ForeColor = Color.Red
        Else
            lblMsgBD.ForeColor = Color.Blue
            lblMsgBD.Text = "Interfase a Contabilidad Activada.  " & modstrBDCnt & " con conexión."
            ToolTip1.SetToolTip(lblMsgBD, "Interfase a Contabilidad Activada." & Chr(13) _
                            & "Con conexión a la Base de Datos.")
            ToolTip1.SetToolTip(PictureBox1, "Conexión a Contabilidad Activada.  " & Chr(13) & modstrBDCnt)
            staCnx = "1"
            modintCnx = 1
            mintCnt = 1
            lblBDCnt.ForeColor = Color.Green
        End If
        If Mid(modVecCom, 10, 1) = "0" Then  'CNT
            lblMsgBD.ForeColor = Color.Red
            lblMsgBD.Text = "Interfase a Contabilidad Inactivada. m " & modstrBDCnt & " sin conexión."
            ToolTip1.SetToolTip(lblMsgBD, "Interfase a Contabilidad Inactivada." & Chr(13) _
                            & "La conexión a la Base de Datos está " & Chr(13) _
                            & "inactivada en forma manual." & Chr(13) _
                            & "Opción en parámetros.")
            ToolTip1.SetToolTip(PictureBox1, "Conexión a Contabilidad Inactivada.  " & Chr(13) & modstrBDCnt)
            staCnx = "0"
            modintCnx = 0
            mintCnt = 0
            lblBDCnt.ForeColor = Color.Red
        End If

        modStaCnx = staCnx

    End Sub

End Class
End Namespace
