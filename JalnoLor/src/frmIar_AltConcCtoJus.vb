' Maintains OpeJus rows that pair a zero-padded client key with a type chosen by index in cmbTip,
' and lists every vwJus row in grdConc. A key reaches txtCli by typing, from a grid row or from a
' lookup dialog. Once its length equals MaxLength, TextChanged looks it up, and bolBanCto picks
' the source: vwJus loads the name and type, OpeCli loads only the name. Saving checks OpeJus for
' the key and then builds an UPDATE or an INSERT, while deleting asks for confirmation first. Both
' hand their SQL to Actualiza_datos through strDatos, write an audit entry through strTipo and
' strActividad when no error occurred, then reset the fields and reload the grid.
Option Explicit On 

Imports System.Data.SqlClient
Imports System.Text
Imports System.Data

Namespace JalnoLor
Public Class frmIar_AltConcCtoJus
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Private claExhibeLogo As New claseExhibeLogo

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region " Declaración de variables "
    ''' <summary>
    ''' Shared by the lookups and the writes. Every method that uses it closes and disposes it in
    ''' Finally, so each one sets ConnectionString again before calling Open.
    ''' </summary>
    Dim cnnBDOpe As New SqlConnection
    ''' <summary>
    ''' Separate connection used only by the grid load and the OpeJus existence check.
    ''' </summary>
    Dim cnnBDOpeConc As New SqlConnection
    Dim dapCli As New SqlDataAdapter
    Dim cmdCli As New SqlCommand
    Dim darCli As SqlDataReader
    Dim dasCli As New DataSet
    Dim strCli As String
    Dim datCli As New DataTable
    Dim davCli As New DataView

    Dim dapConc As New SqlDataAdapter
    Dim cmdConc As New SqlCommand
    Dim darConc As SqlDataReader
    Dim dasConc As New DataSet
    Dim datConc As New DataTable
    Dim davConc As New DataView
    Dim strConc As String
    Dim strDatos As String
    Dim cmdDatos As New SqlCommand
    ''' <summary>
    ''' Set by whichever of Leer_Cliente or Leer_CtoJus ran last. TextChanged uses it to enable
    ''' fields and the Save button.
    ''' </summary>
    Dim bolExisteCli As Boolean
    ''' <summary>
    ''' Chooses the lookup in TextChanged: True reads OpeCli for the name only, False reads vwJus
    ''' for the name and type. Enter/Down, a grid click and Consultar set it True; only the menu
    ''' lookup sets it False, and nothing else resets it.
    ''' </summary>
    Dim bolBanCto As Boolean
    Dim intMensaje As Integer
    ''' <summary>
    ''' Result of the delete prompt; only case 1 of Exhibe_mensaje assigns it.
    ''' </summary>
    Dim Respuesta As Object
    ''' <summary>
    ''' Set by Actualiza_datos when the write throws, which makes the callers skip the audit entry.
    ''' </summary>
    Dim bolError As Boolean
    ''' <summary>
    ''' Filled by Existe_Costo; True sends Proceso_grabar to the UPDATE branch instead of the
    ''' INSERT.
    ''' </summary>
    Dim bolExisteConc As Boolean
    Dim strTemporal As String
    Dim MsgErr(10) As String
    Dim intI As Integer
    Dim intJ As Integer
    Dim strClaveIns As String = ""
    Dim decCan As Decimal = 0
    Dim dr1 As DataRow

    Dim claRegSeg As New claseRegistraSeguridad
#End Region

#Region " Eventos del formulario "

    ''' <summary>
    ''' Fields are reset and the buttons disabled before the grid is filled. grdConc is stored in
    ''' mGrd before ResizeGrid, which takes no argument. Logo and icon failures are swallowed so the
    ''' form still opens without them.
    ''' </summary>
    Private Sub frmPru_AltaGrupo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ClaseLogoSierra1 As ClaseLogoSierra

        modClaveCli = ""
        strCli = ""
        Call Msg_Error()
        Call Inicializar_camposTxt()
        Call ActivarInactivar_campos(False)
        Call Exhibe_grid()

        Dim clase As New ClaseResizeForm
        clase.ResizeForm(Me, mWidht, mHeight)

        mGrd = grdConc
        clase.ResizeGrid()

        Me.CenterToScreen()

        ClaseLogoSierra1 = New ClaseLogoSierra
        Call ClaseLogoSierra1.clase_ExhibeLogo()

        Try
            Me.PicLogo.Image = ClaseLogoSierra1.clase_picLogo1c

        Catch exc As Exception

        End Try

        Try
            Me.Icon = ClaseLogoSierra1.clase_icon
        Catch exc As Exception

        End Try
        txtCli.Focus()

    End Sub
    Private Sub frmPru_AltaGrupo_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Call Inicializar_camposTxt()
        txtCli.Focus()
    End Sub

#End Region

#Region " Código del formulario "

    ''' <summary>
    ''' Fires on every change but does nothing until the length equals MaxLength, so a partly typed
    ''' key never queries the database. Setting Text from code (padding, a grid row, a dialog) fires
    ''' it too, and that is how those paths start the lookup.
    ''' </summary>
    Private Sub txtCli_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCli.TextChanged
        If Len(txtCli.Text) <> txtCli.MaxLength Then Exit Sub
        Call ActivarInactivar_campos(True)
        If Not bolBanCto = True Then
            Call Leer_CtoJus()
            If bolExisteCli Then
                txtCli.Enabled = False
                cmbTip.Enabled = True
                ' Leer_CtoJus left the vwJus rows in dasCli, and row 0 supplies the stored type
                ' and name. Val turns an aTip of "2" into index 2.
                dr1 = dasCli.Tables("tabCtoJus").Rows(0)
                cmbTip.SelectedIndex = Val(dr1.Item("aTip"))
                lblCli.Text = dr1.Item("aNom")
                ErrorProv.SetError(txtCli, String.Empty)
                cmbTip.Focus()
            Else
                ErrorProv.SetError(txtCli, "No existe el cliente")
                txtCli.Focus()
            End If
        Else
            Call Leer_Cliente()
            If bolExisteCli Then
                txtCli.Enabled = False
                cmbTip.Enabled = True
                ErrorProv.SetError(txtCli, String.Empty)
                cmbTip.Focus()
            Else
                ErrorProv.SetError(txtCli, "No existe el cliente")
                txtCli.Focus()
            End If
        End If
        ' Save stays enabled only when the client was found, overriding the True set at the top.
        GuardarToolStripButton.Enabled = bolExisteCli
    End Sub

    Private Sub txtCli_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCli.KeyDown
        ' Enter or Down left-pads the key to five digits, so "42" becomes "00042". The new Text
        ' fires TextChanged, which runs the lookup once the length reaches MaxLength.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            ' Len returns 0 for an empty box, which equals Nothing for an Integer, so the box just
            ' keeps focus.
            If Len(txtCli.Text) = Nothing Then
                txtCli.Focus()
            Else
                ' With the flag set, typed keys are checked against OpeCli, so a client without an
                ' OpeJus row can still be given one on save.
                bolBanCto = True
                txtCli.Text = StrDup(5 - Len(txtCli.Text), "0") + txtCli.Text
            End If
        End If
    End Sub

    Private Sub txtCli_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCli.KeyPress
        ' Enter, Tab and Escape are swallowed so they insert nothing. Digits and control keys such
        ' as Backspace pass through, and every other key is dropped, keeping the box numeric.
        If e.KeyChar = vbCr Or e.KeyChar = vbTab Or e.KeyChar = Chr(27) Then
            e.Handled = True
            Exit Sub
        ElseIf Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            Exit Sub
        Else
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' A CurrentRowIndex of -1 means no row is selected, so nothing happens. Otherwise the flag set
    ''' to True makes the Text assignment run the OpeCli lookup, and the combo is set afterwards
    ''' from aTip so the stored type is shown.
    ''' </summary>
    Private Sub grdConc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdConc.Click, grdConc.DoubleClick
        If grdConc.CurrentRowIndex = -1 Then Exit Sub
        grdConc.Select(grdConc.CurrentRowIndex)
        bolBanCto = True
        txtCli.Text = davConc.Item(grdConc.CurrentRowIndex).Item("aCve").ToString.Trim
        ' The trimmed aTip text is converted implicitly to the index, so it must be a number
        ' within the combo's item range.
        cmbTip.SelectedIndex = davConc.Item(grdConc.CurrentRowIndex).Item("aTip").ToString.Trim
    End Sub
#End Region

#Region " Procedimientos del formulario "

    Private Sub mnuConCli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConCli.Click
        Dim frmM As New frmIar_ConsultarConCtoJus

        frmM.ShowDialog()
        ' This path reads modClaveGpo and looks up through vwJus. The Consultar button reads it
        ' too and uses OpeCli.
        If modClaveGpo = "" Then
            txtCli.Focus()
        Else
            ' Later typed keys also take the vwJus path until Enter, a grid click or Consultar
            ' sets the flag back to True.
            bolBanCto = False
            txtCli.Text = modClaveGpo
        End If
    End Sub

    ''' <summary>
    ''' Returns the form to key entry: only txtCli is enabled, the combo is back on its first item
    ''' and both error marks are cleared.
    ''' </summary>
    Private Sub Inicializar_camposTxt()
        txtCli.Text = ""
        lblCli.Text = ""
        cmbTip.SelectedIndex = 0
        ErrorProv.SetError(txtCli, String.Empty)
        ErrorProv.SetError(cmbTip, String.Empty)
        txtCli.Enabled = True
        cmbTip.Enabled = False
    End Sub

    Private Sub ActivarInactivar_campos(ByVal bolValor As Boolean)
        GuardarToolStripButton.Enabled = bolValor
        NuevoToolStripButton.Enabled = bolValor
        BorrarToolStripButton.Enabled = bolValor
    End Sub

    ''' <summary>
    ''' Looks up txtCli in OpeCli with a parameterized reader. On a hit it puts the trimmed third
    ''' column into lblCli, ignoring a failed read such as a null, and sets bolExisteCli. Errors are
    ''' shown and leave bolExisteCli False.
    ''' </summary>
    Private Sub Leer_Cliente()
        Try
            bolExisteCli = False
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strCli = "SELECT * FROM OpeCli WHERE OpeCli_Cve = @Cve"
            cmdCli = New SqlCommand(strCli, cnnBDOpe)
            cmdCli.Parameters.AddWithValue("@Cve", ValorParam(txtCli.Text))
            dapCli.SelectCommand = New SqlCommand(strCli, cnnBDOpe)
            darCli = cmdCli.ExecuteReader
            If darCli.HasRows Then
                If darCli.Read Then
                    Try
                        lblCli.Text = darCli.GetString(2).Trim
                    Catch ex As Exception
                    End Try
                    bolExisteCli = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdCli.Dispose()
            dapCli.Dispose()
            If darCli IsNot Nothing Then darCli.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Fills table tabCtoJus in a new dasCli from vwJus for the key. bolExisteCli becomes True only
    ''' when at least one row came back, and TextChanged then reads row 0.
    ''' </summary>
    Private Sub Leer_CtoJus()
        Try
            bolExisteCli = False
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strCli = "SELECT * FROM vwJus WHERE aCve = @Cve"
            dapCli.SelectCommand = New SqlCommand(strCli, cnnBDOpe)
            dapCli.SelectCommand.Parameters.AddWithValue("@Cve", ValorParam(txtCli.Text))
            dasCli = New DataSet
            dapCli.Fill(dasCli, "tabCtoJus")
            datCli = dasCli.Tables("tabCtoJus")
            If Not dasCli Is Nothing AndAlso datCli.Rows.Count > 0 Then
                davCli = New DataView
                davCli = dasCli.Tables("tabCtoJus").DefaultView
                bolExisteCli = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            dasCli.Dispose()
            dapCli.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Existe_Costo must run first, because its bolExisteConc picks between updating OpeJus_Tip and
    ''' inserting a row. The type is the combo index as quoted text, so index 1 gives '1'. The
    ''' INSERT names no columns, so it depends on OpeJus holding exactly the key and the type in
    ''' that order.
    ''' </summary>
    Private Sub Proceso_grabar()
        Call Existe_Costo()
        Try
            If bolExisteConc Then
                strConc = "UPDATE OpeJus SET OpeJus_Tip = " + PreparaStr(cmbTip.SelectedIndex.ToString) + " WHERE OpeJus_Cve = @Cve"
                dapConc.UpdateCommand = New SqlCommand(strConc, cnnBDOpe)
                strDatos = strConc
                Call Actualiza_datos()
                ' M goes with the Modificación text. The insert branch pairs A with Alta, and the
                ' delete pairs B with Baja.
                strTipo = "M"
                strActividad = "Modificación: Concepto de costo justificado, " + txtCli.Text + " " + lblCli.Text.Trim + " " & cmbTip.SelectedItem
                If Not bolError Then Call Registra_seguridad()
                Beep()
            Else
                strCli = "INSERT INTO OpeJus VALUES (@Cve," + PreparaStr(cmbTip.SelectedIndex.ToString) + ")"
                dapCli.InsertCommand = New SqlCommand(strCli, cnnBDOpe)
                strDatos = strCli
                Call Actualiza_datos()
                strTipo = "A"
                strActividad = "Alta: Concepto de costo justificado, " + txtCli.Text + " " + lblCli.Text.Trim + " " & cmbTip.SelectedItem
                If Not bolError Then Call Registra_seguridad()
                Beep()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCli.Dispose()
        End Try
        Call Proceso_cancelar()
    End Sub

    Private Sub Proceso_cancelar()
        Inicializar_camposTxt()
        Call ActivarInactivar_campos(False)
        txtCli.Focus()

    End Sub

    ''' <summary>
    ''' Deletes the OpeJus row for the key only after a Yes. DialogResult.Yes and MsgBoxResult.Yes
    ''' share the same value, so the comparison works. Answering No still resets the fields.
    ''' </summary>
    Private Sub Proceso_borrar()
        intMensaje = 1
        Call Exhibe_mensaje()
        If Respuesta = MsgBoxResult.Yes Then
            Try
                strConc = "DELETE OpeJus WHERE OpeJus_Cve = @Cve"
                dapConc.DeleteCommand = New SqlCommand(strConc, cnnBDOpe)
                strDatos = strConc
                Call Actualiza_datos()
                strTipo = "B"
                strActividad = "Baja: Concepto de costo justificado, " + txtCli.Text + " " + lblCli.Text.Trim + " " & cmbTip.SelectedItem
                If Not bolError Then Call Registra_seguridad()
                Beep()
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            Finally
                dapConc.Dispose()
            End Try
        End If
        Call Proceso_cancelar()
    End Sub

    ''' <summary>
    ''' Reloads every vwJus row, ordered by aCve, into grdConc through davConc. grdConc_Click
    ''' indexes davConc by CurrentRowIndex, so the view must hold the same rows in the same order as
    ''' the grid.
    ''' </summary>
    Private Sub Exhibe_grid()
        Try
            cnnBDOpeConc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeConc.Open()
            strConc = "SELECT * FROM vwJus ORDER BY aCve"
            dapConc.SelectCommand = New SqlCommand(strConc, cnnBDOpeConc)
            dasConc = New DataSet
            dapConc.Fill(dasConc, "tabConc")
            datConc = dasConc.Tables("tabConc")
            If Not dasConc Is Nothing Then
                davConc = New DataView
                davConc = dasConc.Tables("tabConc").DefaultView
                grdConc.DataSource = davConc
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapConc.Dispose()
            dasConc.Dispose()
            cnnBDOpeConc.Close()
            cnnBDOpeConc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Sets bolExisteConc when OpeJus already has a row for the key; it only checks HasRows and
    ''' reads nothing. A failure is shown and leaves the flag False, which sends Proceso_grabar to
    ''' the INSERT branch.
    ''' </summary>
    Private Sub Existe_Costo()
        Try
            bolExisteConc = False
            cnnBDOpeConc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeConc.Open()
            strConc = "SELECT * FROM OpeJus WHERE OpeJus_Cve = @Cve"
            cmdConc = New SqlCommand(strConc, cnnBDOpeConc)
            cmdConc.Parameters.AddWithValue("@Cve", ValorParam(txtCli.Text))
            dapConc.SelectCommand = New SqlCommand(strConc, cnnBDOpeConc)
            darConc = cmdConc.ExecuteReader
            If darConc.HasRows Then
                bolExisteConc = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdConc.Dispose()
            dapConc.Dispose()
            If darConc IsNot Nothing Then darConc.Close()
            cnnBDOpeConc.Close()
            cnnBDOpeConc.Dispose()
        End Try
    End Sub

    Private Sub Actualiza_datos()
        bolError = False
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.Parameters.AddWithValue("@Cve", ValorParam(txtCli.Text))
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            bolError = True
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Fills slots 0 to 7 of the eleven-slot MsgErr array; slots 8 to 10 stay Nothing.
    ''' </summary>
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
    ''' Builds a SQL literal. Blank text becomes NULL; otherwise single quotes are doubled and the
    ''' trimmed text is quoted, so a'b becomes 'a''b'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        End If
        strValor = Replace(strValor, "'", "''")
        Return "'" + strValor.Trim + "'"
    End Function

    Private Function ValorParam(ByVal strValor As String) As Object
        If strValor.Trim = "" Then
            Return DBNull.Value
        End If
        Return strValor.Trim
    End Function

    ''' <summary>
    ''' intMensaje picks the dialog. 1 asks to confirm the deletion and stores the answer in
    ''' Respuesta. 2 only warns and leaves Respuesta as it was. Any other value shows nothing.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Select
    End Sub

    ''' <summary>
    ''' Exceptions from the save are swallowed so the reset and grid reload still run.
    ''' Proceso_grabar already resets the fields, and this resets them again before the reload shows
    ''' the change.
    ''' </summary>
    Private Sub GuardarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GuardarToolStripButton.Click
        Try
            Call Proceso_grabar()
        Catch ex As Exception
        End Try
        Call Proceso_cancelar()
        Call Exhibe_grid()
    End Sub

    ''' <summary>
    ''' Discards the current entry and reloads the grid.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Try
            Call Proceso_cancelar()
            Call Exhibe_grid()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The grid reloads only when Proceso_borrar returns normally; the reset runs either way.
    ''' </summary>
    Private Sub BorrarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorrarToolStripButton.Click
        Try
            Call Proceso_borrar()
            Call Exhibe_grid()
        Catch ex As Exception
        End Try
        Call Proceso_cancelar()
    End Sub

    ''' <summary>
    ''' Takes the same dialog as the menu entry but loads only the client name, leaving cmbTip at
    ''' whatever it held. An empty modClaveGpo just returns focus to the key.
    ''' </summary>
    Private Sub ConsultarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConsultarToolStripButton.Click
        Dim frmM As New frmIar_ConsultarConCtoJus

        frmM.ShowDialog()
        If modClaveGpo = "" Then
            txtCli.Focus()
        Else
            bolBanCto = True
            txtCli.Text = modClaveGpo
        End If
    End Sub
#End Region

End Class
End Namespace
