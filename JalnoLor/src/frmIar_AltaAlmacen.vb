' Maintains warehouse records in the OpeAlm table of the operations database through a Windows
' form, and can tie each warehouse to a four-level account from a separate accounting database.
' Typing or picking a key runs Leer_Almacen. Its bolExisteAlm result later makes Proceso_grabar
' issue an UPDATE or an INSERT, and a deletion first checks vwMov and vwIar for references. The
' four account segment boxes look up each level's name as they fill, and Verifica_Cc and
' ValidaCtaContab require an existing last-level account before a save. Account handling is gated
' by staCnx, set at load, and the methods pass SQL text, keys and lookup results through shared
' fields such as strAlm, strCtaContab, strDesc and strCtaM123 rather than through parameters.
Option Strict Off
Option Explicit On 
Imports System.Data.SqlClient
Namespace JalnoLor
Public Class frmIar_AltaAlmacen
    Private claExhibeLogo As New claseExhibeLogo
    Dim cnnBDOpe As New SqlConnection
    Dim dapAlm As New SqlDataAdapter
    Dim cmdAlm As New SqlCommand
    Dim darAlm As SqlDataReader
    Dim dasAlm As New DataSet
    Dim strAlm As String
    Dim strDatos As String
    Dim cmdDatos As New SqlCommand
    ''' <summary>
    ''' One lookup dialog is created with the form and reused for every lookup; after it closes, the
    ''' chosen key is read from modClaveAlm.
    ''' </summary>
    Dim frmConAlm As New frmIar_ConsultaAlmacen
    Dim frmAltCta As New frmIar_AltaCtaContab
    ''' <summary>
    ''' True when the current key matched a row. Leer_Almacen sets it and Proceso_grabar reads it to
    ''' choose UPDATE or INSERT. Existe_Almacen also overwrites it during the delete checks.
    ''' </summary>
    Dim bolExisteAlm As Boolean
    Dim intMensaje As Integer
    ''' <summary>
    ''' Untyped. It holds the button chosen in the delete prompt. Under Option Strict Off it is
    ''' compared with MsgBoxResult.Yes, which has the same numeric value as DialogResult.Yes.
    ''' </summary>
    Dim Respuesta
    Dim bolError As Boolean
    Dim strTemporal As String
    ''' <summary>
    ''' Msg_Error fills these texts at load, before any validation can read them.
    ''' </summary>
    Dim MsgErr(10) As String
    Dim intI As Integer
    Dim intJ As Integer
    Dim cnnBDCnt As New SqlConnection
    Dim cnnBDCnt2 As New SqlConnection
    Dim cnnBDCntNomCta As New SqlConnection
    Dim cmdNomCta As New SqlCommand
    Dim strNomCta As String
    Dim strCtaM123 As String
    Dim strCtaContab As String
    Dim strDesc As String 'Descripcion
    ''' <summary>
    ''' Holds the account name that is read from and saved to OpeAlm_Nom, next to the account key in
    ''' strCtaContab.
    ''' </summary>
    Dim strDescX As String 'Descripcion para manejar comillas
    Dim strClave As String
    Dim strCtaContabAnt As String
    Dim strCtaContabX As String
    ''' <summary>
    ''' "1" when the accounting interface is active and "0" when it is not. It is set only by
    ''' Conexion_a_Contabilidad, and it decides whether account fields are loaded, validated and
    ''' written.
    ''' </summary>
    Dim staCnx As String
    ''' <summary>
    ''' Set by Verifica_Cc and Leer_NivelInf. True means the entered account has a deeper level
    ''' below it, so it is refused.
    ''' </summary>
    Dim bolExisteNivInf As Boolean
    ''' <summary>
    ''' True only when Leer_CtaContab found the account currently in strCtaContab.
    ''' </summary>
    Dim bolExisteCnt As Boolean
    Dim dapCuenta As New SqlDataAdapter
    Dim cmdCuenta As New SqlCommand
    Dim darCuenta As SqlDataReader
    Dim strCuenta As String
    Dim dapNivInf As New SqlDataAdapter
    Dim cmdNivInf As New SqlCommand
    Dim darNivInf As SqlDataReader
    Dim strNivInf As String
    Dim intAut As Integer
    ''' <summary>
    ''' Upper bound of the ctrlMenu slots that Autoriza_Opciones walks. Slot 0 is never filled.
    ''' </summary>
    Dim intMaxOpc As Integer = 1
    Dim ctrlMenu(1) As MenuItem
    Dim dapCnt As New SqlDataAdapter
    Dim darCnt As SqlDataReader
    Dim cmdCnt As New SqlCommand
    Dim bolExisteRegistro As Boolean
    ''' <summary>
    ''' Key of the CntPrm row read by Leer_ParametrosCnt.
    ''' </summary>
    Dim strClaveCnt As String = "0001"
    Dim strPrm As String
    Dim strCtoVta As String
    Dim claRegSeg As New claseRegistraSeguridad

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' The order matters. Error texts are loaded before any validation, and only the key field is
    ''' left editable. staCnx is set before any record read, since Leer_Almacen and Proceso_grabar
    ''' test it. ctrlMenu is filled before Autoriza_Opciones indexes it.
    ''' </summary>
    Private Sub frmPru_AltaAlmacen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        claExhibeLogo.clase_ExhibeLogo()
        PicLogo.Image = claExhibeLogo.clase_imgLogo
        ' Clears the shared selection so a key left by an earlier dialog is not taken as a new
        ' pick.
        modClaveAlm = ""
        strAlm = ""

        Msg_Error()
        Inicializar_camposTxt()
        ActivarInactivar_campos(False)
        Inicializa_MensajeCuenta()

        Conexion_a_Contabilidad()
        Carga_controles()
        Autoriza_Opciones()
        txtCve.Focus()
    End Sub

    Private Sub frmPru_AltaAlmacen_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Inicializar_camposTxt()
        txtCve.Focus()
    End Sub

    ''' <summary>
    ''' Toolbar buttons are identified by their position in the Buttons collection: 2 lookup, 8
    ''' save, 10 cancel, 12 delete and 16 clear account. Exceptions in the wrapped branches are
    ''' swallowed without a message.
    ''' </summary>
    Private Sub tbaPrincipal_ButtonClick(ByVal sender As System.Object, _
                    ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) _
                    Handles tbaPrincipal.ButtonClick
        Select Case tbaPrincipal.Buttons.IndexOf(e.Button)
            Case 2
                Try
                    frmConAlm.ShowDialog()
                    ' An empty modClaveAlm means nothing was picked, so only the focus returns to
                    ' the key.
                    If modClaveAlm = "" Then
                        txtCve.Focus()
                    Else
                        txtCve.Text = modClaveAlm
                        Proceso_claveAlm()
                        txtDesc.Focus()
                    End If
                Catch exc As Exception

                End Try

            Case 8
                Try
                    Proceso_grabar()
                Catch exc As Exception

                End Try

            Case 10
                Try
                    Proceso_cancelar()
                Catch exc As Exception

                End Try

            Case 12
                ' A warehouse may not be deleted while any vwMov row uses it as aAlo or aAld. When
                ' that check passes, the vwIar reference table is checked too. Existe_Almacen runs
                ' whatever query is in strAlm.
                strAlm = "SELECT * FROM vwMov WHERE aAlo = " & PreparaStr(txtCve.Text) & " OR aAld = " & PreparaStr(txtCve.Text)
                Existe_Almacen()
                If bolExisteAlm = True Then
                    MessageBox.Show("No se permite la baja de este Almacen" & Chr(13) & txtCve.Text _
                                        & "  " & txtDesc.Text.Trim & Chr(13) & "Ya que está asignado a un registro de cardex. ", _
                                        "Baja no permitida...", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtDesc.Focus()
                Else
                    strAlm = "SELECT * FROM vwIar WHERE aAlm = " & PreparaStr(txtCve.Text)
                    Existe_Almacen()
                    If bolExisteAlm = True Then
                        MessageBox.Show("No se permite la baja de este Almacen" & Chr(13) & txtCve.Text _
                                        & "  " & txtDesc.Text.Trim & Chr(13) & "Ya que está asignada en la tabla de referencia. ", _
                                        "Baja no permitida...", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        txtDesc.Focus()
                    Else
                        Try
                            Proceso_borrar()
                        Catch exc As Exception

                        End Try
                        ' Runs whether the deletion was confirmed, refused or failed, so the form
                        ' always returns to key entry.
                        txtCve.Enabled = True
                        Proceso_cancelar()
                        txtCve.Focus()
                    End If
                End If

            Case 16
                ' Only the segments and their name labels are cleared. strCtaContab is rebuilt
                ' from the boxes by ValidaCtaContab when saving.
                txtCc1.Text = ""
                txtCc2.Text = ""
                txtCc3.Text = ""
                txtCc4.Text = ""
                Inicializa_MensajeCuenta()
                txtCc1.Focus()

        End Select
    End Sub

    Private Sub txtCve_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCve.TextChanged
        ' Acts only once the key is full length. For example, "045" loads warehouse 45, while
        ' "000" or "101" only sets the error icon and beeps.
        If Len(txtCve.Text) = txtCve.MaxLength Then
            If Val(txtCve.Text) < 1 Or Val(txtCve.Text) > 100 Then
                ErrorProv.SetError(txtCve, "Almacén inválido.  Solo de 001 a 100.")
                Beep()
                Exit Sub
            End If
            ErrorProv.SetError(txtCve, "")
            Proceso_claveAlm()
            ' Locks the key while its record is edited. Proceso_cancelar unlocks it.
            txtCve.Enabled = False
            txtDesc.Focus()
        End If
    End Sub

    Private Sub txtCve_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCve.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            If Len(txtCve.Text) = 0 Then
                txtCve.Focus()
            Else
                ' Left-pads with zeros, so "7" becomes "007". Setting Text raises TextChanged,
                ' which then loads the record. Three characters get zero padding and stay
                ' unchanged.
                txtCve.Text = StrDup(3 - Len(txtCve.Text), "0") & txtCve.Text
            End If
        End If
    End Sub

    Private Sub txtCve_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCve.KeyPress
        ' Enter, Tab and Escape characters are swallowed here, and movement between fields is done
        ' in the KeyDown and KeyUp handlers. Otherwise only digits and control keys such as
        ' Backspace reach the box.
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Or e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Tab) Or e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Escape) Then
            e.Handled = True
        Else
            If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
                Exit Sub
            Else
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtDesc_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDesc.KeyUp
        ' Up or Escape in the description abandons the edit and discards unsaved changes.
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            Proceso_cancelar()
        End If
    End Sub

    Private Sub txtDesc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDesc.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            txtCc1.Focus()
        End If
    End Sub

    Private Sub mnuConAlm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuConAlm.Click
        frmConAlm.ShowDialog()
        If modClaveAlm = "" Then
            txtCve.Focus()
        Else
            txtCve.Text = modClaveAlm
            Proceso_claveAlm()
            txtDesc.Focus()
        End If
    End Sub

    Private Sub mnuAltCtaContab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAltCtaContab.Click
        ' Opens the account-creation form modally so a missing account can be added before
        ' entering it in the segments.
        frmAltCta.ShowDialog()
        txtCc1.Focus()
    End Sub


    ''' <summary>
    ''' Also clears the cached description and account key, so a save after a reset cannot reuse
    ''' values from the previous record. bolExisteAlm is not touched here; the next Leer_Almacen
    ''' resets it.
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
    ''' Button 2 (lookup) is left out, so lookup stays available while no record is loaded.
    ''' </summary>
    Private Sub ActivarInactivar_campos(ByVal bolValor As Boolean)
        chkCtoVta.Enabled = bolValor
        txtDesc.Enabled = bolValor
        fraCuenta.Enabled = bolValor
        tbaPrincipal.Buttons(4).Enabled = bolValor
        tbaPrincipal.Buttons(8).Enabled = bolValor
        tbaPrincipal.Buttons(10).Enabled = bolValor
        tbaPrincipal.Buttons(12).Enabled = bolValor
        tbaPrincipal.Buttons(16).Enabled = bolValor
    End Sub

    Private Sub Proceso_claveAlm()
        ActivarInactivar_campos(True)
        Leer_Almacen()
        txtDesc.Focus()
    End Sub

    ''' <summary>
    ''' Column positions are fixed: 1 description, 2 account key, 3 account name, 4 the Scv flag.
    ''' The INSERT in Proceso_grabar writes the same order.
    ''' </summary>
    Private Sub Leer_Almacen()
        Try
            bolExisteAlm = False
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strAlm = "SELECT * FROM OpeAlm WHERE OpeAlm_Clave = " & PreparaStr(txtCve.Text)
            cmdAlm = New SqlCommand(strAlm, cnnBDOpe)
            dapAlm.SelectCommand = New SqlCommand(strAlm, cnnBDOpe)
            darAlm = cmdAlm.ExecuteReader
            If darAlm.HasRows Then
                If darAlm.Read Then
                    ' Has its own Try so that a NULL description, which makes GetString throw,
                    ' keeps the rest of the row loading; txtDesc then keeps its current text.
                    Try
                        txtDesc.Text = darAlm.GetString(1).Trim
                    Catch exc As Exception

                    End Try

                    ' GetString throws on NULL. If column 3 is NULL, the already-read account key
                    ' is blanked as well, so key and name are always loaded as a pair.
                    Try
                        strCtaContab = darAlm.GetString(2).Trim
                        strDescX = darAlm.GetString(3).Trim
                    Catch exc As Exception
                        strCtaContab = ""
                        strDescX = ""
                    End Try

                    ' Splits the spaced key at positions 1, 6, 11 and 16, which skips the
                    ' separators. "1101 0001 0002" fills three boxes and leaves the fourth empty.
                    ' Each assignment raises that box's TextChanged lookup, which fills its label.
                    If staCnx = "1" Then
                        Try
                            strCtaContabX = strCtaContab
                            txtCc1.Text = Mid(strCtaContabX, 1, 4)
                            txtCc2.Text = Mid(strCtaContabX, 6, 4)
                            txtCc3.Text = Mid(strCtaContabX, 11, 4)
                            txtCc4.Text = Mid(strCtaContabX, 16, 4)
                        Catch exc As Exception

                        End Try
                    End If

                    ' A NULL flag counts as "0". Any value other than "1" leaves the check box
                    ' unchecked.
                    Try
                        strCtoVta = darAlm.GetString(4).Trim
                    Catch exc As Exception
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
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            ' Leaves cnnBDOpe closed. Each method sets its connection string again, which an open
            ' connection would not allow.
            cmdAlm.Dispose()
            dapAlm.Dispose()
            If Not darAlm Is Nothing Then darAlm.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Validates the description, then the account when the interface is active. It builds the
    ''' account name and flag, then runs an UPDATE or INSERT through Actualiza_datos and audits it.
    ''' The form is reset whether the statement succeeded or not.
    ''' </summary>
    Private Sub Proceso_grabar()
        If ValidaDesc() = False Then
            txtDesc.Focus()
            Exit Sub
        End If

        ' With the interface off, an insert stores the account and account name as NULL through
        ' PreparaStr; an update leaves them as stored.
        If staCnx = "1" Then
            If ValidaCtaContab() = False Then
                Exit Sub
            End If
        Else
            strCtaContab = ""
            strDescX = ""
        End If

        If staCnx = "1" Then
            strDescX = ""
            ' The account name comes from strDesc, which the last-level lookup in
            ' txtCc4_TextChanged or Verifica_Cc filled. A 130-character name is cut to its first
            ' 100.
            strDescX = strDesc.Trim
            If Len(strDescX) > 100 Then
                strDescX = Mid(strDescX, 1, 100)
            End If
        End If

        If chkCtoVta.Checked Then
            strCtoVta = "1"
        Else
            strCtoVta = "0"
        End If

        Try
            If bolExisteAlm = True Then
                ' OpeAlm_Cta and OpeAlm_Nom are added only with the interface active. Otherwise
                ' only the description and the Scv flag change.
                strAlm = "UPDATE OpeAlm SET OpeAlm_Desc = " & PreparaStr(txtDesc.Text)
                If staCnx = "1" Then
                    strAlm = strAlm & " ,OpeAlm_Cta = " & PreparaStr(strCtaContab) _
                    & " ,OpeAlm_Nom = " & PreparaStr(strDescX)
                End If
                strAlm = strAlm & " ,OpeAlm_Scv = " & PreparaStr(strCtoVta) _
                & " WHERE OpeAlm_Clave = " & PreparaStr(txtCve.Text)
                dapAlm.UpdateCommand = New SqlCommand(strAlm, cnnBDOpe)
                ' Actualiza_datos executes strDatos, not the adapter command set just above.
                strDatos = strAlm
                ' Actualiza_datos raises any error, so the audit entry below is written only
                ' when the statement succeeded.
                Actualiza_datos()
                strTipo = "M"
                strActividad = "Modificación: Almacen, " & txtCve.Text & ", " & txtDesc.Text.Trim & _
                               ", Cv:" & strCtoVta
                Registra_seguridad()
                Beep()
            Else
                bolExisteAlm = True
                ' Positional INSERT. It depends on OpeAlm's column order matching the order read
                ' back in Leer_Almacen. Blank values go in as NULL through PreparaStr.
                strAlm = "INSERT INTO OpeAlm VALUES (" & PreparaStr(txtCve.Text) & _
                "," & PreparaStr(txtDesc.Text) & _
                "," & PreparaStr(strCtaContab) & _
                "," & PreparaStr(strDescX) & _
                "," & PreparaStr(strCtoVta) & _
                ")"
                dapAlm.InsertCommand = New SqlCommand(strAlm, cnnBDOpe)
                strDatos = strAlm
                Actualiza_datos()
                strTipo = "A"
                strActividad = "Alta: Almacen, " & txtCve.Text & ", " & txtDesc.Text.Trim & _
                               ", Cv:" & strCtoVta
                Registra_seguridad()
                Beep()
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapAlm.Dispose()
        End Try
        ' Runs after both success and failure, so on an error the typed data is cleared after the
        ' message.
        Proceso_cancelar()
    End Sub

    Private Sub Proceso_cancelar()
        Inicializar_camposTxt()
        ActivarInactivar_campos(False)
        txtCve.Enabled = True
        txtCve.Focus()
    End Sub

    ''' <summary>
    ''' intMensaje 1 makes Exhibe_mensaje ask for confirmation. Only a Yes answer deletes; either
    ''' way the form resets.
    ''' </summary>
    Private Sub Proceso_borrar()
        intMensaje = 1
        Exhibe_mensaje()
        If Respuesta = MsgBoxResult.Yes Then
            Try
                strAlm = "DELETE OpeAlm WHERE OpeAlm_Clave = " & PreparaStr(txtCve.Text)
                dapAlm.DeleteCommand = New SqlCommand(strAlm, cnnBDOpe)
                strDatos = strAlm
                Actualiza_datos()
                strTipo = "B"
                strActividad = "Baja: Almacen, " & txtCve.Text & ", " & txtDesc.Text.Trim
                Registra_seguridad()
                Beep()
            Catch Exc As Exception
                MessageBox.Show(Exc.Message.ToString)
            Finally
                dapAlm.Dispose()
            End Try
        End If
        Proceso_cancelar()
    End Sub


    ''' <summary>
    ''' Runs strAlm and sets bolExisteAlm when at least one row comes back. On an error the message
    ''' is shown and bolExisteAlm stays False.
    ''' </summary>
    Private Sub Existe_Almacen()
        Try
            bolExisteAlm = False
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdAlm = New SqlCommand(strAlm, cnnBDOpe)
            dapAlm.SelectCommand = New SqlCommand(strAlm, cnnBDOpe)
            darAlm = cmdAlm.ExecuteReader
            If darAlm.HasRows Then
                bolExisteAlm = True
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdAlm.Dispose()
            dapAlm.Dispose()
            If Not darAlm Is Nothing Then darAlm.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Executes strDatos on its own connection; errors are raised to the caller, which shows them.
    ''' </summary>
    Private Sub Actualiza_datos()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch exc As Exception
            ' A bare Throw keeps the original exception and stack trace. The Finally block still
            ' closes the connection before the caller sees the error.
            Throw
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    Private Sub Msg_Error()
        MsgErr(0) = "Este campo requiere información"
        MsgErr(1) = "No se permite la comilla"
        MsgErr(2) = "Solo números"
        MsgErr(3) = "Solo letras"
        MsgErr(4) = "Seleccione una fecha"
        MsgErr(5) = "Opción inválida"
        MsgErr(6) = "No existe la clave de ciudad"
        MsgErr(7) = "No existe la tabla de iva"
    End Sub

    ''' <summary>
    ''' Rejects an empty description or one starting with a space. " Almacen" fails, while trailing
    ''' spaces pass because PreparaStr trims on save. Only the message in MsgErr(0) is set on the
    ''' error icon.
    ''' </summary>
    Private Function ValidaDesc() As Boolean
        If txtDesc.Text = "" _
        Or Len(txtDesc.Text) = 0 _
        Or Mid(txtDesc.Text, 1, 1) = " " Then
            Beep()
            ErrorProv.SetError(txtDesc, MsgErr(0))
            Return False
        Else
            ErrorProv.SetError(txtDesc, "")
            Return True
        End If
    End Function

    Private Function ValidaCtaContab() As Boolean
        ' The spaced length shows the level: 4 for "1101", 9 for "1101 0001", 14 and 19 for three
        ' and four levels. A gap such as "1101", "", "0002" gives "1101  0002", length 10, which
        ' falls to Case Else and is rejected.
        strCtaContab = (txtCc1.Text & " " & txtCc2.Text & " " & txtCc3.Text & " " & txtCc4.Text).Trim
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
        ' VB string = treats Nothing as "", so a failed lookup and an empty name both count as
        ' missing. Only the deepest lookup run above decides.
        If strCtaM123 = Nothing Then
            MessageBox.Show("No existe la cuenta contable " & strCtaContab, _
            "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Else
            ' Verifica_Cc rebuilds strCtaContab from the boxes and loads strDesc for the full
            ' account. The account passes only if no deeper level exists; a four-digit major
            ' account always fails, since Verifica_Cc has no case that clears the flag for it.
            Verifica_Cc()
            If bolExisteNivInf Then
                MessageBox.Show("Solo se permiten cuentas contables de último nivel." & Chr(13) & _
                                "La cuenta " & Chr(13) & strCtaContab & " " & strDesc & _
                                Chr(13) & "tiene subcuentas. ", _
                "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Builds a SQL literal. A blank or whitespace-only value becomes unquoted NULL; otherwise
    ''' quotes are doubled, the value is trimmed and wrapped, so "O'Hara " becomes 'O''Hara'. The
    ''' argument must not be Nothing, since Trim is called on it.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            'Para manejar comillas
            strValor = Replace(strValor, "'", "''")
            Return "'" & strValor.Trim & "'"
        End If
    End Function

    Private Sub Exhibe_mensaje()
        ' Case 1 keeps the answer in Respuesta for Proceso_borrar. Case 2 only informs.
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", _
                           MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Select

    End Sub

    Private Sub txtCc1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc1.TextChanged
        ' When the major segment is full, sp_NomMayor returns its name. If nothing is found, the
        ' digits stay selected for retyping instead of being cleared as in the deeper segments.
        If Len(txtCc1.Text) = txtCc1.MaxLength Then
            strCtaContab = txtCc1.Text
            strNomCta = "EXEC sp_NomMayor " & PreparaStr(strCtaContab)
            Leer_NomCta()
            If strCtaM123 <> Nothing Then
                lblMayor.Text = strCtaM123.Trim
                txtCc2.Focus()
            Else
                MessageBox.Show("No existe la cuenta de mayor " & strCtaContab, _
                    "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtCc1.SelectAll()
                txtCc1.Focus()
            End If
        End If
    End Sub

    Private Sub txtCc1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc1.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            ' Moves on only with four digits. The major segment, unlike the others, is never
            ' zero-padded.
            If Len(txtCc1.Text) = 4 Then
                txtCc2.Focus()
            Else
                txtCc1.Focus()
            End If
        End If
    End Sub

    Private Sub txtCc1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCc1.KeyPress
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Or e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Tab) Or e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Escape) Then
            e.Handled = True
        Else
            If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
                Exit Sub
            Else
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtCc2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc2.TextChanged
        If Len(txtCc2.Text) = txtCc2.MaxLength Then
            ' A level key is the earlier segments joined by single spaces, for example "1101 0001"
            ' for sp_NomSub.
            strCtaContab = txtCc1.Text & " " & txtCc2.Text
            strNomCta = "EXEC sp_NomSub " & PreparaStr(strCtaContab)
            Leer_NomCta()
            If strCtaM123 <> Nothing Then
                lblSub1.Text = strCtaM123.Trim
                txtCc3.Focus()
            Else
                MessageBox.Show("No existe la cuenta contable " & strCtaContab, _
                    "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Clearing raises TextChanged again, but length 0 is below the maximum, so no
                ' lookup repeats.
                txtCc2.Text = ""
                txtCc2.SelectAll()
                txtCc2.Focus()
            End If
        End If
    End Sub

    Private Sub txtCc2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc2.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtCc1.Focus()
        End If
    End Sub


    Private Sub txtCc2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc2.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            ' Empty: reads the major account's name into strDesc and refuses it, since entries
            ' must go below the major level. One to three digits: zero-padded ("5" becomes
            ' "0005"), which raises the TextChanged lookup. Full: moves on.
            Dim intValor As Integer = Len(txtCc2.Text)
            Select Case intValor
                Case 0
                    strCtaContab = txtCc1.Text
                    Leer_CtaContab()
                    MessageBox.Show("No se permiten movimientos a nivel cuenta de mayor. " & Chr(13) & _
                    "La cuenta " & txtCc1.Text & " " & strDesc & Chr(13) & _
                    "es una cuenta de mayor. ", _
                    "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txtCc2.Focus()
                Case 1, 2, 3
                    txtCc2.Text = StrDup(4 - Len(txtCc2.Text), "0") & txtCc2.Text
                Case txtCc2.MaxLength
                    txtCc3.Focus()
            End Select
        End If
    End Sub

    Private Sub txtCc2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCc2.KeyPress
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Or e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Tab) Or e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Escape) Then
            e.Handled = True
        Else
            If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
                Exit Sub
            Else
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps entry left to right by sending focus back while the major segment is empty.
    ''' </summary>
    Private Sub txtCc2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc2.GotFocus
        If Len(txtCc1.Text) = 0 Then
            txtCc1.Focus()
        End If
    End Sub

    Private Sub txtCc3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc3.TextChanged
        If Len(txtCc3.Text) = txtCc3.MaxLength Then
            strCtaContab = txtCc1.Text & " " & txtCc2.Text & " " & txtCc3.Text
            ' Third-level key such as "1101 0001 0002", looked up through sp_NomSubSub.
            strNomCta = "EXEC sp_NomSubSub " & PreparaStr(strCtaContab)
            Leer_NomCta()
            If strCtaM123 <> Nothing Then
                lblSub2.Text = strCtaM123.Trim
                txtCc4.Focus()
            Else
                MessageBox.Show("No existe la cuenta contable " & strCtaContab, _
                    "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtCc3.Text = ""
                txtCc3.SelectAll()
                txtCc3.Focus()
            End If
        End If
    End Sub

    Private Sub txtCc3_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc3.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtCc2.Focus()
        End If
    End Sub

    Private Sub txtCc3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc3.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            Dim intValor As Integer = Len(txtCc3.Text)
            Select Case intValor
                Case 0
                    ' An empty third segment means the user stops at two levels. Verifica_Cc
                    ' queries for fourteen-character children of the nine-character key. The user
                    ' is refused if children exist and sent back to the second segment if the
                    ' account itself is missing; otherwise the two-level account stands.
                    Verifica_Cc()
                    If bolExisteNivInf Then
                        MessageBox.Show("Solo se permiten movimientos a último nivel." & Chr(13) & _
                                        "La cuenta " & Chr(13) & strCtaContab & " " & strDesc & _
                                        Chr(13) & "tiene subcuentas. ", _
                        "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        txtCc3.Focus()
                        Exit Sub
                    Else
                        If Not bolExisteCnt Then
                            MessageBox.Show("No existe la cuenta contable " & strCtaContab, _
                            "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            txtCc2.Text = ""
                            txtCc2.Focus()
                        End If
                        Exit Sub
                    End If

                Case 1, 2, 3
                    txtCc3.Text = StrDup(4 - Len(txtCc3.Text), "0") & txtCc3.Text
                Case txtCc3.MaxLength
                    txtCc4.Focus()
            End Select
        End If
    End Sub

    Private Sub txtCc3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCc3.KeyPress
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Or e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Tab) Or e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Escape) Then
            e.Handled = True
        Else
            If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
                Exit Sub
            Else
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtCc3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc3.GotFocus
        ' Redirects focus to the first segment that still needs input. A filled second segment
        ' with a major segment that is not four digits clears the second segment and returns
        ' there.
        If Len(txtCc2.Text) = 0 Then
            If Len(txtCc1.Text) = 0 Then
                txtCc1.Focus()
            Else
                Select Case Len(txtCc1.Text)
                    Case 4
                        txtCc2.Focus()
                    Case Else
                        txtCc2.Text = ""
                        txtCc2.Focus()
                End Select
            End If
        Else
            Select Case Len(txtCc1.Text)
                Case 4
                    txtCc3.Focus()
                Case Else
                    txtCc2.Text = ""
                    txtCc2.Focus()
            End Select
        End If
    End Sub

    Private Sub txtCc4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc4.TextChanged
        If Len(txtCc4.Text) = txtCc4.MaxLength Then
            strCtaContab = txtCc1.Text & " " & txtCc2.Text & " " & txtCc3.Text & " " & txtCc4.Text
            strNomCta = "EXEC sp_NomSubSubSub " & PreparaStr(strCtaContab)
            Leer_NomCta()
            If strCtaM123 <> Nothing Then
                lblSub3.Text = strCtaM123.Trim
                ' Last level, so its name is also kept in strDesc as the account name
                ' Proceso_grabar saves. Focus stays here.
                strDesc = strCtaM123.Trim
            Else
                MessageBox.Show("No existe la cuenta contable " & strCtaContab, _
                    "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtCc4.Text = ""
                txtCc4.SelectAll()
                txtCc4.Focus()
            End If
        End If
    End Sub

    Private Sub txtCc4_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc4.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            txtCc3.Focus()
        End If
    End Sub

    Private Sub txtCc4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc4.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            Dim intValor As Integer = Len(txtCc4.Text)
            Select Case intValor
                Case 0
                    ' Same as the third segment one level deeper. Twelve digits in the boxes make
                    ' Verifica_Cc look for nineteen-character children.
                    Verifica_Cc()
                    If bolExisteNivInf Then
                        MessageBox.Show("Solo se permiten movimientos a último nivel." & Chr(13) & _
                                        "La cuenta " & Chr(13) & strCtaContab & " " & strDesc & _
                                        Chr(13) & "tiene subcuentas. ", _
                        "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        txtCc4.Focus()
                        Exit Sub

                    Else
                        If Not bolExisteCnt Then
                            MessageBox.Show("No existe la cuenta contable " & strCtaContab, _
                            "Cuenta contable no autorizada", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            txtCc4.Text = ""
                            txtCc4.Focus()
                        End If
                        Exit Sub
                    End If
                Case 1, 2, 3
                    txtCc4.Text = StrDup(4 - Len(txtCc4.Text), "0") & txtCc4.Text
                Case txtCc4.MaxLength
                    ' With all sixteen digits present, Verifica_Cc clears the sublevel flag and
                    ' refreshes every label and strDesc.
                    Verifica_Cc()
            End Select
        End If
    End Sub

    Private Sub txtCc4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCc4.KeyPress
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Or e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Tab) Or e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Escape) Then
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            ' Accepted characters are also passed to the form's own OnKeyPress, which raises the
            ' form's KeyPress event.
            MyBase.OnKeyPress(e)
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtCc4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc4.GotFocus
        ' Acts only while the third segment is empty: Cc1 if it is also empty, Cc2 if only Cc1
        ' holds text, otherwise Cc3.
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

    Private Sub mniConCatCta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniConCatCta.Click
        Try
            Dim frmConCtaContable As New frmIar_CatCtaDesMay
            frmConCtaContable.ShowDialog()
            ' The catalog dialog returns its pick in modClaveCnt, with an empty value meaning
            ' none.
            If modClaveCnt = "" Then
                txtCc1.Focus()
            Else
                ' The spaced key is split at the same positions as in Leer_Almacen. Each
                ' assignment raises that box's TextChanged lookup.
                txtCc1.Text = Mid(modClaveCnt, 1, 4)
                txtCc2.Text = Mid(modClaveCnt, 6, 4)
                txtCc3.Text = Mid(modClaveCnt, 11, 4)
                txtCc4.Text = Mid(modClaveCnt, 16, 4)
                Inicializa_MensajeCuenta()
                strCtaContab = modClaveCnt
                ' Verifica_Cc overwrites strCtaContab, so the picked key is saved and restored
                ' around it. That way the length test below sees the spaced form, where 4, 9, 14
                ' and 19 map to one to four levels.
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
        Catch exc As Exception

        End Try
    End Sub

    Private Sub Leer_NomCta()
        ' Reset first, so a missing row or an error leaves Nothing, which the callers treat as not
        ' found.
        strCtaM123 = Nothing
        Try
            cnnBDCntNomCta.ConnectionString = modstrcnnBDCnt
            cnnBDCntNomCta.Open()
            cmdNomCta = New SqlCommand(strNomCta, cnnBDCntNomCta)
            ' ExecuteScalar returns the first column of the first row of whatever the procedure
            ' selects. Option Strict Off allows the assignment without a cast.
            strCtaM123 = cmdNomCta.ExecuteScalar
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdNomCta.Dispose()
            cnnBDCntNomCta.Close()
            cnnBDCntNomCta.Dispose()
        End Try
    End Sub

    Private Sub Leer_CtaContab()
        ' Clearing first means a missing account yields an empty strDesc together with
        ' bolExisteCnt False.
        strDesc = ""

        Try
            bolExisteCnt = False
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            strCuenta = "SELECT * FROM CntCat WHERE CntCat_Clave = " & PreparaStr(strCtaContab)
            cmdCuenta = New SqlCommand(strCuenta, cnnBDCnt)
            dapCuenta.SelectCommand = New SqlCommand(strCuenta, cnnBDCnt)
            darCuenta = cmdCuenta.ExecuteReader
            If darCuenta.HasRows Then
                If darCuenta.Read Then
                    ' Column 1 of CntCat holds the name shown in the labels and saved as the
                    ' account name.
                    strDesc = darCuenta.GetString(1).Trim
                    bolExisteCnt = True
                End If
            End If
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString)
        Finally
            cmdCuenta.Dispose()
            dapCuenta.Dispose()
            If Not darCuenta Is Nothing Then darCuenta.Close()
            cnnBDCnt.Close()
            cnnBDCnt.Dispose()
        End Try

    End Sub

    Private Sub Verifica_Cc()
        ' Digits only, no separators. For example "1101", "0001", "0002" and "" give
        ' "110100010002", length 12.
        strClave = (txtCc1.Text.Trim & txtCc2.Text.Trim & txtCc3.Text.Trim & txtCc4.Text.Trim).Trim
        If Len(strClave) = 0 Then
            txtCc1.Focus()
            Exit Sub
        Else
            Agregar_espacios()
            Inicializa_MensajeCuenta()
            ' Preset to True, so digit counts with no case below, such as 4, or partial ones such
            ' as 10, count as having sublevels and are refused.
            bolExisteNivInf = True
            Select Case Len(strClave)
                Case 8
                    ' Leer_CtaContab reads its key from strCtaContab. Each level saves the full
                    ' key in strCtaContabAnt, narrows strCtaContab to the prefix, reads the name
                    ' into a label, then restores it.
                    strCtaContabAnt = strCtaContab
                    strCtaContab = Mid(strCtaContab, 1, 4)
                    Leer_CtaContab()
                    lblMayor.Text = strDesc
                    strCtaContab = strCtaContabAnt
                    ' Looks for any catalog key of length 14 whose first nine characters equal
                    ' this two-level key, that is, a third-level child.
                    strNivInf = "SELECT * FROM CntCat WHERE LEFT(CntCat_Clave,9) = " & PreparaStr(strCtaContab) & _
                                " AND LEN(CntCat_Clave)= " & PreparaStr("14") & ""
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
                    strNivInf = "SELECT * FROM CntCat WHERE LEFT(CntCat_Clave,14) = " & PreparaStr(strCtaContab) & _
                             " AND LEN(CntCat_Clave)= " & PreparaStr("19") & ""
                    Leer_NivelInf()

                ' Four levels is the deepest, so no child query runs and the account counts as
                ' last-level.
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
                    strCtaContab = Mid(strCtaContab, 1, 4) _
                        & " " & Mid(strCtaContab, 6, 4) _
                        & " " & Mid(strCtaContab, 11, 4)
                    Leer_CtaContab()
                    lblSub2.Text = strDesc
                    strCtaContab = strCtaContabAnt
                    bolExisteNivInf = False
            End Select
            ' Final read of the full spaced account. It sets strDesc and bolExisteCnt for the
            ' callers.
            Leer_CtaContab()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the spaced key from the digits. Twelve digits "110100010002" become "1101 0001
    ''' 0002". Lengths 1, 2 and 4 keep up to the first four digits; any other unlisted length leaves
    ''' strCtaContab empty.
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
    ''' Runs strNivInf on its own connection and sets the flag when any row matches. An error shows
    ''' the message and leaves the flag False.
    ''' </summary>
    Private Sub Leer_NivelInf()
        Try
            bolExisteNivInf = False
            cnnBDCnt2.ConnectionString = modstrcnnBDCnt
            cnnBDCnt2.Open()
            cmdNivInf = New SqlCommand(strNivInf, cnnBDCnt2)
            dapNivInf.SelectCommand = New SqlCommand(strNivInf, cnnBDCnt2)
            darNivInf = cmdNivInf.ExecuteReader
            If darNivInf.HasRows() Then
                bolExisteNivInf = True
            End If
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString)
        Finally
            cmdNivInf.Dispose()
            dapNivInf.Dispose()
            If Not darNivInf Is Nothing Then darNivInf.Close()
            cnnBDCnt2.Close()
            cnnBDCnt2.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Each Exhibe_ routine rebuilds its level key from the boxes and overwrites strCtaContab and
    ''' strCtaM123. Callers that need the full key afterwards must rebuild it, as Verifica_Cc does.
    ''' A missing name blanks the label.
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

    Public Function PruebaConexion_BDCnt(Optional ByVal UserName As String = "", _
     Optional ByVal Password As String = "", Optional ByVal DataSource As String = "") _
     As String
        ' Returns "" when the connection opens, or is already open, and the exception text when it
        ' cannot. The Finally block closes it even after the successful Return.
        If cnnBDCnt.State <> ConnectionState.Open Then
            Try
                cnnBDCnt.ConnectionString = modstrcnnBDCnt
                cnnBDCnt.Open()
                Return ""
            Catch ex As Exception
                Return ex.Message
            Finally
                cnnBDCnt.Close()
                cnnBDCnt.Dispose()
            End Try
        Else
            Return ""
        End If

    End Function

    Private Sub Carga_controles()
        ' Slot 1 is the account-creation menu item, whose enablement depends on the user's
        ' options.
        ctrlMenu(1) = mnuAltCtaContab
    End Sub
    Private Sub Autoriza_Opciones()
        ' intJ is a field that Autoriza_opcion reads as the slot index, so it must be set before
        ' each call. Slot 1 uses character 46 of modOpciones.
        For intJ = 1 To intMaxOpc
            Select Case intJ
                Case 1
                    intAut = 46
                    Autoriza_opcion()
            End Select
        Next
    End Sub
    Private Sub Autoriza_opcion()
        ' "1" enables the menu item. Any other character disables it, as does a position past the
        ' end of the string, where Mid returns "".
        If Mid(modOpciones, intAut, 1) = "1" Then
            ctrlMenu(intJ).Enabled = True
        Else
            ctrlMenu(intJ).Enabled = False
        End If
    End Sub
    Private Sub Conexion_a_Contabilidad()
        ' The connection test decides first. A "0" at position 10 of modVecFac then turns the
        ' interface off even when the database answered. The result is also stored in modStaCnx.
        If PruebaConexion_BDCnt() <> "" Then
            lblMsgBD.ForeColor = Color.Red
            lblMsgBD.Text = "Interfase a Contabilidad Inactivada.  " & modstrBDCnt & " sin conexión."
            ToolTip1.SetToolTip(lblMsgBD, "Interfase a Contabilidad Inactivada." & Chr(13) & _
            "Sin conexión a la Base de Datos.")
            staCnx = "0"
        Else
            lblMsgBD.ForeColor = Color.Blue
            lblMsgBD.Text = "Interfase a Contabilidad Activada.  " & modstrBDCnt & " con conexión."
            ToolTip1.SetToolTip(lblMsgBD, "Interfase a Contabilidad Activada." & Chr(13) & _
            "Con conexión a la Base de Datos.")
            staCnx = "1"
        End If

        If Mid(modVecFac, 10, 1) = "0" Then
            lblMsgBD.ForeColor = Color.Red
            lblMsgBD.Text = "Interfase a Contabilidad Inactivada. m " & modstrBDCnt & " sin conexión."
            ToolTip1.SetToolTip(lblMsgBD, "Interfase a Contabilidad Inactivada." & Chr(13) & _
            "La conexión a la Base de Datos está " & Chr(13) & _
            "inactivada en forma manual." & Chr(13) & _
            "Opción en parámetros.")
            staCnx = "0"
        End If
        modStaCnx = staCnx
    End Sub
    ''' <summary>
    ''' Reads the CntPrm row whose key is strClaveCnt and copies column 2 into modVecAud. A NULL
    ''' there makes GetString throw, which shows the error and leaves bolExisteRegistro False and
    ''' modVecAud unchanged.
    ''' </summary>
    Private Sub Leer_ParametrosCnt()
        Dim strVecAud As String

        Try
            bolExisteRegistro = False
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            strPrm = "SELECT * FROM CntPrm WHERE CntPrm_Cve = " & PreparaStr(strClaveCnt)
            cmdCnt = New SqlCommand(strPrm, cnnBDCnt)
            dapCnt.SelectCommand = New SqlCommand(strPrm, cnnBDCnt)
            darCnt = cmdCnt.ExecuteReader
            If darCnt.HasRows() Then
                If darCnt.Read() Then
                    Try
                        strVecAud = darCnt.GetString(2)
                        modVecAud = strVecAud

                        bolExisteRegistro = True
                    Catch exc As Exception
                        MessageBox.Show(exc.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
            End If
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdCnt.Dispose()
            dapCnt.Dispose()
            If Not darCnt Is Nothing Then darCnt.Close()
            cnnBDCnt.Close()
            cnnBDCnt.Dispose()
        End Try
    End Sub
End Class
End Namespace
