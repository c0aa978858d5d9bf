Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Namespace JalnoLor
''' <summary>
''' Registers the point of sale's terminals (OpePos: a two-digit key and a name), in the form of
''' frmIar_AltaAlmacen. The terminal saved or looked up is left in modClavePos.
''' </summary>
Public Class frmIar_AltaTerminalesPos
    Private claExhibeLogo As New claseExhibeLogo
    Dim cnnBDOpe As New SqlConnection
    Dim cmdPos As New SqlCommand
    Dim darPos As SqlDataReader
    Dim strPos As String
    Dim strDesPos As String
    Dim strDatos As String
    Dim cmdDatos As New SqlCommand
    ''' <summary>
    ''' Set by Existe_Pos for whatever query strPos holds, and set to True by an insert. After a
    ''' lookup in OpePos it decides whether saving sends an UPDATE or an INSERT.
    ''' </summary>
    Dim bolExistePos As Boolean
    Dim Respuesta
    ''' <summary>
    ''' The array has eleven entries, but only entry 0 is filled, by Msg_Error.
    ''' </summary>
    Dim MsgErr(10) As String

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    Private Sub frmIar_AltaTerminalesPos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        claExhibeLogo.clase_ExhibeLogo()
        PicLogo.Image = claExhibeLogo.clase_imgLogo
        ' Cleared here because mnuConPos_Click reads modClavePos after the lookup dialog to tell
        ' whether a terminal was chosen.
        modClavePos = ""

        Msg_Error()
        Inicializar_camposTxt()
        ' The description box and the save, cancel and delete buttons stay disabled until a full
        ' key has been entered.
        ActivarInactivar_campos(False)
        txtCve.Focus()
    End Sub

    Private Sub tbaPrincipal_ButtonClick(ByVal sender As System.Object, _
                    ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) _
                    Handles tbaPrincipal.ButtonClick
        ' Índices en tbaPrincipal.Buttons, separadores incluidos: 2 consultar, 4 grabar,
        ' 6 cancelar, 8 borrar.
        Select Case tbaPrincipal.Buttons.IndexOf(e.Button)
            Case 2
                mnuConPos_Click(sender, e)

            Case 4
                Proceso_grabar()

            Case 6
                Proceso_cancelar()

            Case 8
                ' No se da de baja una terminal que la tabla de referencia usa.
                strPos = "SELECT * FROM vwIar WHERE aPos = @Cve"
                ' Existe_Pos runs whatever text is in strPos, so here it checks the view instead
                ' of OpePos. In this branch, bolExistePos = True means the terminal is referenced.
                Existe_Pos()
                If bolExistePos = True Then
                    MessageBox.Show("No se permite la baja de esta terminal" & Chr(13) & txtCve.Text _
                                    & "  " & txtDesc.Text.Trim & Chr(13) & "Ya que está asignada en la tabla de referencia. ", _
                                    "Baja no permitida...", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtDesc.Focus()
                Else
                    Proceso_borrar()
                End If

        End Select
    End Sub

    Private Sub txtCve_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCve.TextChanged
        ' The key is complete at MaxLength characters. The lookup runs then, and the key box is
        ' locked so the loaded record cannot change under the description. Only Proceso_cancelar
        ' unlocks it. Clearing the box to "" does not trigger this.
        If Len(txtCve.Text) = txtCve.MaxLength Then
            Proceso_clavePos()
            txtCve.Enabled = False
            txtDesc.Focus()
        End If
    End Sub

    Private Sub txtCve_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCve.KeyDown
        ' An empty box is left alone. A key that is already full gets StrDup(0, "0") = "", so its
        ' text does not change and TextChanged does not fire again.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            If Len(txtCve.Text) <> 0 Then
                ' "5" se vuelve "05" y TextChanged lee la terminal.
                txtCve.Text = StrDup(2 - Len(txtCve.Text), "0") & txtCve.Text
            End If
        End If
    End Sub

    Private Sub txtCve_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCve.KeyPress
        ' Enter, Tab and Esc are swallowed because Enter and Down are acted on in KeyDown. Any
        ' other key that is not a digit or a control key is discarded.
        If e.KeyChar = ChrW(Keys.Return) Or e.KeyChar = ChrW(Keys.Tab) Or e.KeyChar = ChrW(Keys.Escape) Then
            e.Handled = True
        ElseIf Not (Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtDesc_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDesc.KeyUp
        ' Up or Escape in the description abandons the record, the same as the cancel button.
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            Proceso_cancelar()
        End If
    End Sub

    Private Sub mnuConPos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuConPos.Click
        Dim frmConPos As New frmIar_ConsultarTerminalesPos
        frmConPos.ShowDialog()
        If modClavePos = "" Then
            txtCve.Focus()
        Else
            ' If the chosen key has MaxLength characters, assigning it already runs the lookup
            ' through TextChanged, and the next line reads the terminal again.
            txtCve.Text = modClavePos
            Proceso_clavePos()
            txtDesc.Focus()
        End If
    End Sub

    Private Sub Inicializar_camposTxt()
        txtCve.Text = ""
        txtDesc.Text = ""
        ErrorProv.SetError(txtDesc, "")
    End Sub

    Private Sub ActivarInactivar_campos(ByVal bolValor As Boolean)
        txtDesc.Enabled = bolValor
        ' These indexes count separators and match the cases in tbaPrincipal_ButtonClick. Button
        ' 2, the lookup, is never disabled here.
        tbaPrincipal.Buttons(4).Enabled = bolValor
        tbaPrincipal.Buttons(6).Enabled = bolValor
        tbaPrincipal.Buttons(8).Enabled = bolValor
    End Sub

    Private Sub Proceso_clavePos()
        ActivarInactivar_campos(True)
        ' For a key that is not found, the description stays empty after Inicializar_camposTxt,
        ' and a later save inserts a new terminal.
        Leer_Pos()
        txtDesc.Focus()
    End Sub

    ''' <summary>
    ''' Fills the name from OpePos and sets bolExistePos when the terminal exists, which decides
    ''' between UPDATE and INSERT.
    ''' </summary>
    Private Sub Leer_Pos()
        strPos = "SELECT * FROM OpePos WHERE OpePos_Cve = @Cve"
        Existe_Pos()
        If bolExistePos Then
            txtDesc.Text = strDesPos
        End If
    End Sub

    Private Sub Proceso_grabar()
        If ValidaDesc() = False Then
            txtDesc.Focus()
            Exit Sub
        End If
        If bolExistePos = True Then
            strDatos = "UPDATE OpePos SET OpePos_Des = @Des WHERE OpePos_Cve = @Cve"
            strTipo = "M"
            strActividad = "Modificación: Terminal pos, " & txtCve.Text & ", " & txtDesc.Text.Trim
        Else
            bolExistePos = True
            strDatos = "INSERT INTO OpePos (OpePos_Cve, OpePos_Des) VALUES (@Cve, @Des)"
            strTipo = "A"
            strActividad = "Alta: Terminal pos, " & txtCve.Text & ", " & txtDesc.Text.Trim
        End If
        ' The key is sent as typed and the description trimmed. strActividad is built above
        ' because Proceso_cancelar clears both boxes at the end.
        Actualiza_datos(New SqlParameter("@Cve", txtCve.Text), New SqlParameter("@Des", txtDesc.Text.Trim))
        Registra_seguridad()
        modClavePos = txtCve.Text
        Beep()
        Proceso_cancelar()
    End Sub

    Private Sub Proceso_cancelar()
        Inicializar_camposTxt()
        ActivarInactivar_campos(False)
        txtCve.Enabled = True
        txtCve.Focus()
    End Sub

    Private Sub Proceso_borrar()
        Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", _
                   MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
        ' Respuesta is untyped, and DialogResult.Yes and MsgBoxResult.Yes both have the value 6,
        ' so this comparison catches the Yes button.
        If Respuesta = MsgBoxResult.Yes Then
            strDatos = "DELETE FROM OpePos WHERE OpePos_Cve = @Cve"
            Actualiza_datos(New SqlParameter("@Cve", txtCve.Text))
            strTipo = "B"
            strActividad = "Baja: Terminal pos, " & txtCve.Text & ", " & txtDesc.Text.Trim
            Registra_seguridad()
            ' Cleared so that a deleted terminal is not left as the last key chosen.
            modClavePos = ""
            Beep()
        End If
        Proceso_cancelar()
    End Sub

    ''' <summary>
    ''' Runs strPos with @Cve = txtCve; bolExistePos tells whether a row came back and strDesPos
    ''' keeps its second column.
    ''' </summary>
    Private Sub Existe_Pos()
        Try
            bolExistePos = False
            ' The connection is closed and disposed after every use, so its connection string is
            ' assigned again before each Open.
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdPos = New SqlCommand(strPos, cnnBDOpe)
            cmdPos.Parameters.AddWithValue("@Cve", txtCve.Text)
            darPos = cmdPos.ExecuteReader
            ' Only the first row is read. If the second column is NULL or not text, GetString
            ' throws, and strDesPos becomes "" while the terminal still counts as existing.
            If darPos.Read Then
                bolExistePos = True
                Try : strDesPos = darPos.GetString(1).Trim : Catch exc As Exception : strDesPos = "" : End Try
            End If
            darPos.Close()
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdPos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs strDatos with its parameters on its own connection; an error is shown, not passed on.
    ''' </summary>
    Private Sub Actualiza_datos(ByVal ParamArray parDatos() As SqlParameter)
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            ' The ParamArray lets the same routine serve all three statements: a save passes @Cve
            ' and @Des, and a delete passes only @Cve.
            cmdDatos.Parameters.AddRange(parDatos)
            cmdDatos.ExecuteNonQuery()
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    Private Sub Msg_Error()
        MsgErr(0) = "Este campo requiere información"
    End Sub

    Private Function ValidaDesc() As Boolean
        ' Rejects an empty description or one that starts with a space. For example, " Caja" is
        ' refused, while "Caja " passes and is trimmed when saved. MsgErr(0) must already be
        ' filled by Msg_Error when the form loads.
        If txtDesc.Text = "" Or Mid(txtDesc.Text, 1, 1) = " " Then
            Beep()
            ErrorProv.SetError(txtDesc, MsgErr(0))
            Return False
        Else
            ErrorProv.SetError(txtDesc, "")
            Return True
        End If
    End Function
End Class
End Namespace
