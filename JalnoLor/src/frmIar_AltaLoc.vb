' Maintains branch location rows in the OpeSuc table. The user types a three-digit key, and the
' form loads the matching row or starts a new one. Saving updates an existing row or inserts a new
' one, and an insert must first pass a licence count. Eight slot buttons and labels edit an
' eight-digit vector: each digit is the position of a type picked in cmbTipo, and the vector is
' stored in OpeSuc_Sup. SQL is built as text through PreparaStr and each statement opens its own
' connection from modstrcnnBDOpe. Shared fields carry state between handlers; for example,
' Leer_Loc sets bolExisteRegistro, which later decides update versus insert.
Imports System.Data.SqlClient

Namespace JalnoLor
Partial Public Class frmIar_AltaLoc

    ''' <summary>
    ''' Used both for reading the current row and, through Actualiza_datos, for every write; each
    ''' use sets the connection string and opens it again.
    ''' </summary>
    Private cnnBDAvt As New SqlClient.SqlConnection
    Private cnnBDLoc As New SqlClient.SqlConnection
    ''' <summary>
    ''' Holds the vwTipos load that fills cmbTipo; the second connection below serves Leer_Tipo.
    ''' </summary>
    Private cnnBDAvtTip As New SqlClient.SqlConnection
    Private cnnBDAvtTip2 As New SqlClient.SqlConnection

    Private cnnBDTip As New SqlClient.SqlConnection
    Private cnnBDHor As New SqlClient.SqlConnection
    Private cnnBDTvt As New SqlClient.SqlConnection

    Private cmdLoc As New SqlClient.SqlCommand
    Private dasLoc As New DataSet
    Private dapLoc As New SqlClient.SqlDataAdapter
    Private davLoc As New DataView
    Private DarLoc As SqlClient.SqlDataReader
    ''' <summary>
    ''' Last SQL text built for OpeSuc; Calcular_localizaciones also reuses it.
    ''' </summary>
    Private strLoc As String
    Private strPrm As String

    Private cmdDatos As New SqlClient.SqlCommand
    Private strDatos As String

    Private dapTip As New SqlDataAdapter
    Private dasTip As New DataSet
    Private cmdTip As New SqlCommand
    Private strTip As String
    Private davTip As New DataView
    Private datTip As New DataTable

    Private dapTip2 As New SqlClient.SqlDataAdapter
    Private dasTip2 As New DataSet
    Private darTip2 As SqlClient.SqlDataReader
    Private cmdTip2 As New SqlCommand
    Private strTip2 As String
    Private davTip2 As New DataView
    Private datTip2 As New DataTable


    Private dapHor As New SqlDataAdapter
    Private dasHor As New DataSet
    Private cmdHor As New SqlCommand
    Private strHor As String
    Private davHor As New DataView
    Private datHor As New DataTable

    Private dapTvt As New SqlDataAdapter
    Private dasTvt As New DataSet
    Private cmdTvt As New SqlCommand
    Private strTvt As String
    Private davTvt As New DataView
    Private datTvt As New DataTable


    ''' <summary>
    ''' Set only by Leer_Loc; Proceso_grabar uses it to choose UPDATE over INSERT.
    ''' </summary>
    Private bolExisteRegistro As Boolean
    ''' <summary>
    ''' Picks which count Calcular_localizaciones runs: False counts all rows, True counts only key
    ''' "000".
    ''' </summary>
    Private BolSta As Boolean


    Private intMensaje As Integer
    Private Respuesta As Object

    Private bolError As Boolean
    Private strTemporal As String
    ''' <summary>
    ''' Eleven slots, of which Msg_Error fills 0 to 7; the ErrorProvider texts index into it.
    ''' </summary>
    Private MsgErr(10) As String

    ''' <summary>
    ''' Selected slot, 1 to 8; 0 means no slot is selected, so Asigna_color changes nothing visible.
    ''' </summary>
    Private intColor As Integer
    Private intI As Integer
    Private intJ As Integer
    Private intNumLoc As Integer

    Private intMax As Integer = 8
    ''' <summary>
    ''' One-based arrays: index 0 is never filled, which is why every loop runs from 1 to 8.
    ''' </summary>
    Private ctrlBtnS(8) As Control
    Private ctrlLblS(8) As Control

    Private dr1 As DataRow
    Private toolTip As New ToolTip

    Private strNumLoc As String
    Private strFechag As String
    Private strHorag As String
    Private strCve As String
    Private strDesc As String

    ''' <summary>
    ''' Position n holds the type digit for slot n; "00000000" is the empty vector.
    ''' </summary>
    Private strVecSup As String '8 dígitos 
    Private strHoi As String
    Private strHof As String
    Private strPlu As String
    Private strCarp As String
    Private strSelCarp As String ' 0 - Standard o 1 - Respaldo
    Private strCarpVta As String ' 0 - Standard en BDAvt o 1 - Respaldo 
    Private strNumLoc0 As String

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The order matters: the control arrays must exist before Asigna_color and
    ''' Inicializar_camposTxt index them, and cmbTipo must hold items before SelectedIndex is set to
    ''' 0.
    ''' </summary>
    Private Sub frmCnr_AltaLoc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' A missing image file is ignored, and the Logo class assignment below replaces this
            ' picture anyway.
            PicLogo.Image = Image.FromFile(modPathImag & "\sierra1x.png")
        Catch ex As Exception
        End Try
        modClave = ""
        ' The arrays are filled before Asigna_color runs; with intColor still 0 its label write
        ' finds ctrlLblS(0) empty, and the error is swallowed.
        Carga_controles()
        Asigna_color()
        Cargar_CmbTip()
        Inicializar_camposTxt()
        ActivarInactivar_controles(False)

        Msg_Error()
        Tool_tips()

        intColor = 0
        cmbTipo.SelectedIndex = 0

        Dim Pantalla As New claseResizeForm
        Pantalla.ResizeForm(Me, mWidht, mHeight)
        Me.CenterToScreen()

        Dim Logo As New claseLogoSierra
        Logo.clase_ExhibeLogo()
        Try
            PicLogo.Image = Logo.clase_picLogo1c
        Catch ex As Exception
        End Try
        Try
            Me.Icon = Logo.clase_icon
        Catch ex As Exception
        End Try
        txtClave.Focus()

    End Sub

    ''' <summary>
    ''' Leaves the form in its initial, key-entry state.
    ''' </summary>
    Private Sub frmCnr_AltaLoc_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Inicializar_camposTxt()
        ActivarInactivar_controles(False)
        txtClave.Enabled = True
        txtClave.Focus()

    End Sub

    ''' <summary>
    ''' Acts only once the key reaches exactly three characters, typed or padded by KeyDown.
    ''' </summary>
    Private Sub txtClave_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtClave.TextChanged
        If Len(txtClave.Text) = 3 Then
            If Valida_clave() = False Then Return
            ActivarInactivar_controles(True)
            Leer_Loc()
            ' Locks the key while a row is being edited; it unlocks only through reset paths such
            ' as Up/Escape, New, save or delete.
            txtClave.Enabled = False
            ' Key "000" keeps no URL and cannot be deleted from here.
            If txtClave.Text = "000" Then
                cStrUrl.Text = ""
                cStrUrl.Enabled = False
                BorrarToolStripButton.Enabled = False
            End If
            cstrLoc1.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Left-pads with zeros so the length reaches 3 and TextChanged loads the row; for example "7"
    ''' becomes "007", and an empty box becomes "000".
    ''' </summary>
    Private Sub txtClave_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtClave.KeyDown
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Enter Then
            txtClave.Text = StrDup(3 - Len(txtClave.Text.Trim), "0") & txtClave.Text.Trim
        End If

    End Sub

    Private Sub txtClave_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtClave.KeyPress
        ' Enter, Tab and Escape are swallowed (codes 13, 9 and 27). Digits and control keys such
        ' as Backspace go on to the form, and any other character is rejected.
        If e.KeyChar = Microsoft.VisualBasic.ChrW(13) Or e.KeyChar = Microsoft.VisualBasic.ChrW(9) Or e.KeyChar = Microsoft.VisualBasic.ChrW(27) Then
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) = True Then
            Me.OnKeyPress(e)
        Else
            e.Handled = True
        End If


    End Sub

    Private Sub cstrLoc1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cstrLoc1.KeyUp

        ' Up or Escape in the name field abandons the edit without saving and returns to the key.
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            Inicializar_camposTxt()
            ActivarInactivar_controles(False)
            txtClave.Enabled = True
            txtClave.Focus()
        End If

    End Sub

    Private Sub mnuConLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConLoc.Click
        Proceso_consulta_localizaciones()

    End Sub

    ''' <summary>
    ''' Saves the location currently loaded. It validates the name, turns the radio and checkbox
    ''' into the "0"/"1" flags that the SQL stores, and then updates or inserts. On every path it
    ''' ends by clearing the form.
    ''' </summary>
    Private Sub Proceso_grabar()
        If ValidaCampos() = False Then Exit Sub
        ' The selected folder also updates the shared sales paths used elsewhere in the program.
        If rad0.Checked = True Then
            modPathVenta = modPathVentaStd
            modPathVenta2 = modPathVentaStd2
            strCarp = "Standard"
            strSelCarp = "0"
        Else
            modPathVenta = modPathVentaRes
            modPathVenta2 = modPathVentaRes2
            strCarp = "Respaldo"
            strSelCarp = "1"
        End If

        If chkIva.Checked Then
            modIvaSuc = "1"
        Else
            modIvaSuc = "0"
        End If

        ' If the text cannot convert, the IVA rate falls back to 0 instead of stopping the save.
        Try
            modDecIvaSuc = ctxtIva.Text
        Catch ex As Exception
            modDecIvaSuc = 0
        End Try

        ' Holds the same "0"/"1" value as strSelCarp; the UPDATE below writes strSelCarp and
        ' Alta_Localizacion writes this one.
        If rad0.Checked Then
            strCarpVta = "0"
        Else
            strCarpVta = "1"
        End If
        modIvi = modIvaSuc
        modIva = modDecIvaSuc
        modNumLoc = txtClave.Text
        If bolExisteRegistro = True Then

            Try
                strLoc = "UPDATE OpeSuc SET " & _
                            "OpeSuc_Nom = " & PreparaStr(cstrLoc1.Text.Trim) & " ," & _
                            "OpeSuc_Url = " & PreparaStr(cStrUrl.Text.Trim) & " ," & _
                            "OpeSuc_Sup = " & PreparaStr(strVecSup) & " ," & _
                            "OpeSuc_CarpVta = " & PreparaStr(strSelCarp) & " ," & _
                            "OpeSuc_IvaInc = " & PreparaStr(modIvaSuc) & " ," & _
                            "OpeSuc_Iva = " & PreparaStr(modDecIvaSuc) & _
                         " WHERE OpeSuc_Cve = " & PreparaStr(txtClave.Text)
                dapLoc.UpdateCommand = New SqlCommand(strLoc, cnnBDAvt)
                ' Actualiza_datos runs whatever is in strDatos, so this assignment must come right
                ' before the call.
                strDatos = strLoc : Actualiza_datos()
                ' A failed write skips the audit record.
                If bolError Then Exit Try
                modClave = txtClave.Text
                strTipo = "M"
                strActividad = "Modificación localización " & txtClave.Text.Trim & " " & cstrLoc1.Text.Trim & " " & cStrUrl.Text.Trim
                ' Logs the change through strTipo and strActividad, with "M" for a modification.
                Registra_seguridad()
            Catch Exc As System.Exception
                MessageBox.Show(Exc.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                dapLoc.Dispose() : Beep()
            End Try

        Else

            ' Inicio de validaciones
            'if clave = 000 valida
            If txtClave.Text = "000" Then
                ' Key "000" is inserted without the licence count.
                Alta_Localizacion()
                GoTo escape
            End If
            ' The two calls fill strNumLoc (all rows) and then strNumLoc0 (rows with key "000"),
            ' in that order.
            BolSta = False
            Calcular_localizaciones()
            BolSta = True
            Calcular_localizaciones()
            If Val(strNumLoc) >= 0 Then
                ' Leaves out the "000" row. Example: 4 rows including "000" gives 4 - 1 = 3.
                If Val(strNumLoc0) <> 0 Then
                    intNumLoc = Val(strNumLoc) - Val(strNumLoc0)
                    strNumLoc = intNumLoc.ToString
                End If
            End If
            ' The count is taken before the insert. With modCnr "3", 3 existing rows pass and a
            ' fourth is added, matching the modCnr + 1 licences in the message.
            If Val(strNumLoc) > Val(modCnr) Then
                MessageBox.Show("Sólo tiene autorizadas " & (Val(modCnr) + 1).ToString & " licencias de sucursal." & Chr(13) & Chr(13) & _
                "Comuniquese a Ejemplo Sistemas...", "Alta no autorizada ", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GoTo escape
            Else
                Alta_Localizacion()
            End If

        End If
escape:
        Inicializar_camposTxt()
        ActivarInactivar_controles(False)
        txtClave.Enabled = True
        txtClave.Focus()
    End Sub

    ''' <summary>
    ''' Builds a positional INSERT, so the value order must match the OpeSuc column order. That
    ''' order is key, name, URL, vector, folder, IVA flag and rate, the same ordinals Leer_Loc
    ''' reads.
    ''' </summary>
    Private Sub Alta_Localizacion()
        Try
            ' These date and time values are computed here but are not part of the INSERT text.
            strFechag = Format(Today.Date, "yyyyMMdd")
            strHorag = TimeOfDay.ToLongTimeString.ToString
            strLoc = "INSERT INTO OpeSuc VALUES (" _
                   & PreparaStr(txtClave.Text) & "," _
                   & PreparaStr(cstrLoc1.Text) & "," _
                   & PreparaStr(cStrUrl.Text) & "," _
                   & PreparaStr(strVecSup) & "," _
                   & PreparaStr(strCarpVta) & "," _
                   & PreparaStr(modIvaSuc) & "," _
                   & PreparaStr(modDecIvaSuc) & ")"
            dapLoc.InsertCommand = New SqlCommand(strLoc, cnnBDAvt)
            ' The write goes through Actualiza_datos; the InsertCommand set just above is not
            ' executed here.
            strDatos = strLoc : Actualiza_datos()
            If bolError Then Exit Try
            modClave = txtClave.Text
            ' "A" marks an addition in the audit record.
            strTipo = "A"
            strActividad = "Alta localización " & txtClave.Text.Trim & " " & cstrLoc1.Text.Trim & " " & cStrUrl.Text.Trim
            Registra_seguridad()
        Catch Exc As System.Exception
            MessageBox.Show(Exc.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapLoc.Dispose() : Beep()
        End Try
    End Sub

    ''' <summary>
    ''' Runs one COUNT query chosen by BolSta and stores the result as text in strNumLoc or
    ''' strNumLoc0. On an error it shows the message, and the target keeps its previous value.
    ''' </summary>
    Private Sub Calcular_localizaciones()
        Dim bolTemp As Boolean = True
        Try


            ' The connection string is set on every call because the Finally below closes and
            ' disposes this same connection object.
            cnnBDLoc.ConnectionString = modstrcnnBDOpe
            cnnBDLoc.Open()

            Select Case BolSta

                Case False
                    strLoc = "SELECT COUNT(OpeSuc_Cve) FROM OpeSuc"
                ' bolTemp is always True, so this case matches when BolSta is True.
                Case bolTemp
                    strLoc = "SELECT COUNT(OpeSuc_Cve) FROM OpeSuc" _
                           & " WHERE OpeSuc_Cve = " & PreparaStr("000")
            End Select

            cmdLoc = New SqlCommand(strLoc, cnnBDLoc)

            Select Case BolSta

                Case False
                    ' COUNT always returns one row, so ExecuteScalar gives a number here, never
                    ' Nothing.
                    strNumLoc = cmdLoc.ExecuteScalar().ToString

                Case bolTemp
                    strNumLoc0 = cmdLoc.ExecuteScalar().ToString

            End Select

        Catch Exc As System.Exception
            MessageBox.Show(Exc.Message.ToString())
        Finally
            cmdLoc.Dispose()
            cnnBDLoc.Close()
            cnnBDLoc.Dispose()
        End Try
    End Sub

    Private Sub Proceso_cancelar()
        Inicializar_camposTxt()
        ActivarInactivar_controles(False)
        txtClave.Enabled = True
        txtClave.Focus()
    End Sub

    ''' <summary>
    ''' Asks for confirmation through Exhibe_mensaje case 1 and deletes only on Yes. The form is
    ''' cleared whether or not anything was deleted.
    ''' </summary>
    Private Sub Proceso_borrar()
        intMensaje = 1 : Exhibe_mensaje()
        If Respuesta = MsgBoxResult.Yes Then
            Try
                strLoc = "DELETE FROM OpeSuc WHERE OpeSuc_Cve = " & PreparaStr(txtClave.Text)
                ' The deletion itself runs through Actualiza_datos, which reports its own errors,
                ' so this Catch handles only errors from building the command.
                dapLoc.DeleteCommand = New SqlCommand(strLoc, cnnBDAvt)
                strDatos = strLoc : Actualiza_datos()
            Catch Exc As System.Exception
                MessageBox.Show("Error al borrar: " & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                dapLoc.Dispose() : Beep()
            End Try
        End If
        Inicializar_camposTxt()
        ActivarInactivar_controles(False)
        txtClave.Enabled = True
        txtClave.Focus()
    End Sub

    ''' <summary>
    ''' Opens the lookup dialog modally. The dialog leaves its choice in modNumLoc, and putting that
    ''' key in txtClave raises TextChanged, which loads the row.
    ''' </summary>
    Private Sub Proceso_consulta_localizaciones()
        Dim frmTemp As New frmIar_ConsultarLoc
        frmTemp.ShowDialog()
        If Len(modNumLoc) = 0 Then
            modNumLoc = ""
        Else
            txtClave.Text = modNumLoc
        End If
        cstrLoc1.Focus()
    End Sub

    ''' <summary>
    ''' Loads the row for the current key into the controls and sets bolExisteRegistro. Columns are
    ''' read by position (1 name, 2 URL, 3 vector, 4 folder, 5 IVA flag, 6 rate). Each read has its
    ''' own fallback, so a NULL or mistyped column resets only that field.
    ''' </summary>
    Private Sub Leer_Loc()
        Try
            ' Cleared first, so a missing row or any read error leaves the form in insert mode.
            bolExisteRegistro = False
            cnnBDAvt.ConnectionString = modstrcnnBDOpe
            cnnBDAvt.Open()
            strLoc = "SELECT * FROM OpeSuc WHERE OpeSuc_Cve = " & PreparaStr(txtClave.Text)
            cmdLoc = New SqlCommand(strLoc, cnnBDAvt)
            dapLoc.SelectCommand = New SqlCommand(strLoc, cnnBDAvt)
            DarLoc = cmdLoc.ExecuteReader()
            If DarLoc.HasRows Then
                If DarLoc.Read() Then

                    Try
                        cstrLoc1.Text = DarLoc.GetString(1).Trim
                    Catch ex As Exception
                        cstrLoc1.Text = ""
                    End Try

                    Try
                        cStrUrl.Text = DarLoc.GetString(2).Trim
                    Catch ex As Exception
                        cStrUrl.Text = ""
                    End Try

                    Try
                        strVecSup = DarLoc.GetString(3).Trim
                    Catch ex As Exception
                        ' With no stored vector, all eight slots start at type "0".
                        strVecSup = StrDup(8, "0")
                    End Try
                    ' Runs while this reader is still open; that works because Leer_Tipo uses its
                    ' own connection.
                    Exhibe_strVecSup()

                    Try
                        strSelCarp = DarLoc.GetString(4).Trim
                    Catch ex As Exception
                        strSelCarp = "0"
                    End Try
                    If strSelCarp = "0" Then
                        rad0.Checked = True
                    Else
                        rad1.Checked = True
                    End If

                    Try
                        modIvaSuc = DarLoc.GetString(5).Trim
                    Catch ex As Exception
                        modIvaSuc = "0"
                    End Try

                    If modIvaSuc = "1" Then
                        chkIva.Checked = True
                    Else
                        chkIva.Checked = False
                    End If

                    Try
                        modDecIvaSuc = DarLoc.GetDecimal(6)
                    Catch ex As Exception
                        modDecIvaSuc = 0
                    End Try

                    ' Shows four decimals; for example, 16 is shown as "16.0000".
                    ctxtIva.Text = Format(modDecIvaSuc, "##0.0000")


                    bolExisteRegistro = True
                End If
            End If
        Catch Exc As System.Exception
            MessageBox.Show(Exc.Message.ToString())
        Finally
            cmdLoc.Dispose()
            dapLoc.Dispose()
            If DarLoc IsNot Nothing Then DarLoc.Close()
            cnnBDAvt.Close()
            cnnBDAvt.Dispose()
        End Try
        ' Delete is offered only for a row that already exists.
        If bolExisteRegistro = True Then
            BorrarToolStripButton.Enabled = True
        Else
            BorrarToolStripButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' For each of the eight positions, takes one digit, looks it up as an OpeTip key and shows the
    ''' description in the matching label. Example: "30000000" shows type 3 in slot 1 and type 0 in
    ''' slots 2 to 8. A non-digit counts as 0 through Val.
    ''' </summary>
    Private Sub Exhibe_strVecSup()
        ' Asigna descripcion de tipos ctrlLblS
        intI = 1
        Do While intI <= 8
            intJ = Val(Mid(strVecSup, intI, 1))
            strCve = intJ.ToString
            ' Leer_Tipo reads strCve and returns its result through strTipo; each of the eight
            ' calls opens its own connection.
            Leer_Tipo()
            ctrlLblS(intI).Text = strTipo
            intI = intI + 1
        Loop
    End Sub

    ''' <summary>
    ''' Errors are shown and not rethrown; bolError is set on failure so callers skip modClave
    ''' and Registra_seguridad.
    ''' </summary>
    Private Sub Actualiza_datos()
        ' Reset on every call, so callers see only the result of this statement.
        bolError = False
        Try
            cnnBDAvt.ConnectionString = modstrcnnBDOpe
            cnnBDAvt.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDAvt)
            cmdDatos.ExecuteNonQuery()
        Catch Exc As System.Exception
            bolError = True
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDAvt.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Does not touch txtClave; callers enable or disable it themselves.
    ''' </summary>
    Private Sub ActivarInactivar_controles(ByVal bolValor As Boolean)

        cstrLoc1.Enabled = bolValor
        cStrUrl.Enabled = bolValor
        ctxtIva.Enabled = bolValor
        chkIva.Enabled = bolValor

        cmbTipo.Enabled = bolValor
        intI = 1
        Do While intI <= 8
            ctrlBtnS(intI).Enabled = bolValor
            intI = intI + 1
        Loop

        GuardarToolStripButton.Enabled = bolValor
        NuevoToolStripButton.Enabled = bolValor
        ' Leer_Loc and the "000" branch of TextChanged adjust Delete again after this call.
        BorrarToolStripButton.Enabled = bolValor

    End Sub

    ''' <summary>
    ''' Returns every field and the slot vector to their empty state. Buttons are repainted blue
    ''' here; this is the only shown place where a red slot turns back.
    ''' </summary>
    Private Sub Inicializar_camposTxt()
        txtClave.Text = ""
        txtClave.Enabled = True
        cstrLoc1.Text = ""
        cStrUrl.Text = ""
        ctxtIva.Text = ""
        chkIva.Checked = False
        rad0.Checked = True
        strVecSup = StrDup(8, "0")
        Limpiar_ErrorProv()
        ' This needs cmbTipo to contain items, which Cargar_CmbTip provides at load.
        cmbTipo.SelectedIndex = 0
        intI = 1
        Do While intI <= 8
            ctrlLblS(intI).Text = ""
            ctrlBtnS(intI).BackColor = Color.Blue
            ctrlBtnS(intI).ForeColor = Color.White

            intI = intI + 1
        Loop

    End Sub

    ''' <summary>
    ''' Turns a value into an SQL literal. Blank or whitespace-only text becomes NULL; any other
    ''' text has its quotes doubled, is trimmed and is wrapped in quotes. Example: " O'Neil" becomes
    ''' 'O''Neil'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            strValor = Microsoft.VisualBasic.Replace(strValor, "'", "''")
            Return "'" & strValor.Trim & "'"
        End If
    End Function

    ''' <summary>
    ''' The location name is the only field required before saving.
    ''' </summary>
    Private Function ValidaCampos() As Boolean
        If cstrLoc1.Text = "" Then
            Beep()
            ErrorProv.SetError(cstrLoc1, MsgErr(0))
            Return False
        Else
            ErrorProv.SetError(cstrLoc1, "")
            strTemporal = cstrLoc1.Text.Trim
        End If

        Return True
    End Function

    ''' <summary>
    ''' An empty key fails; length and digit rules come from the KeyPress and KeyDown handlers.
    ''' </summary>
    Private Function Valida_clave() As Boolean
        If txtClave.Text = "" Then
            Beep()
            ErrorProv.SetError(txtClave, MsgErr(0))
            Return False
        Else
            ErrorProv.SetError(txtClave, "")
        End If
        Return True

    End Function

    Private Sub Limpiar_ErrorProv()
        ErrorProv.SetError(txtClave, "")
        ErrorProv.SetError(cstrLoc1, "")
        ErrorProv.SetError(cStrUrl, "")
    End Sub

    ''' <summary>
    ''' Puts the missing-city message on the key box when the name is empty.
    ''' </summary>
    Private Function Valida_RegistroCiudad() As Boolean
        If cstrLoc1.Text = "" Then
            Beep()
            ErrorProv.SetError(txtClave, MsgErr(6))
            Return False
        Else
            ErrorProv.SetError(txtClave, "")
        End If
        Return True
    End Function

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

    Private Sub Tool_tips()
        ToolTip1.SetToolTip(txtClave, "Click en boton secundario," & Chr(13) & _
                            "para consultar localizaciones")
    End Sub

    ''' <summary>
    ''' Case 1 stores the Yes/No answer in Respuesta for Proceso_borrar; case 2 only informs the
    ''' user.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        Select Case intMensaje
            Case 1 : Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            Case 2 : MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select
    End Sub

    ''' <summary>
    ''' Each slot button sets its number in intColor, and Asigna_color then writes the current type
    ''' into that slot.
    ''' </summary>
    Private Sub btnS1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS1.Click
        intColor = 1 : Asigna_color()
    End Sub

    Private Sub btnS2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2.Click
        intColor = 2
        Asigna_color()
    End Sub

    Private Sub btnS3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS3.Click
        intColor = 3
        Asigna_color()
    End Sub

    Private Sub btnS4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS4.Click
        intColor = 4
        Asigna_color()
    End Sub

    Private Sub btnS5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS5.Click
        intColor = 5
        Asigna_color()
    End Sub

    Private Sub btnS6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS6.Click
        intColor = 6
        Asigna_color()
    End Sub

    Private Sub btnS7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS7.Click
        intColor = 7
        Asigna_color()
    End Sub

    Private Sub btnS8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS8.Click
        intColor = 8
        Asigna_color()
    End Sub

    ''' <summary>
    ''' Paints the selected slot red. It then copies the combo text into the slot label and writes
    ''' the combo index into the same position of strVecSup. Example: slot 3 with index 2 turns
    ''' "00000000" into "00200000". Other buttons keep their colours.
    ''' </summary>
    Private Sub Asigna_color()
        ' asignacion de color
        intI = 1
        Do While intI <= 8
            If intColor = intI Then
                ctrlBtnS(intI).BackColor = Color.Red
                ctrlBtnS(intI).ForeColor = Color.White
            End If
            intI = intI + 1
        Loop

        Try
            ctrlLblS(intColor).Text = cmbTipo.SelectedItem
            ' A Mid statement replaces exactly one character, the slot position. Exhibe_strVecSup
            ' later reads that digit as an OpeTip key, so combo order has to match the type keys.
            Mid(strVecSup, intColor, 1) = cmbTipo.SelectedIndex.ToString
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Fills positions 1 to 8 so the slots can be handled by index in loops.
    ''' </summary>
    Private Sub Carga_controles()
        ctrlBtnS(1) = btnS1
        ctrlBtnS(2) = btnS2
        ctrlBtnS(3) = btnS3
        ctrlBtnS(4) = btnS4
        ctrlBtnS(5) = btnS5
        ctrlBtnS(6) = btnS6
        ctrlBtnS(7) = btnS7
        ctrlBtnS(8) = btnS8

        ctrlLblS(1) = lblS1
        ctrlLblS(2) = lblS2
        ctrlLblS(3) = lblS3
        ctrlLblS(4) = lblS4
        ctrlLblS(5) = lblS5
        ctrlLblS(6) = lblS6
        ctrlLblS(7) = lblS7
        ctrlLblS(8) = lblS8

    End Sub

    Private Sub cmbTipo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTipo.SelectedIndexChanged
        strTip = cmbTipo.SelectedIndex.ToString()
    End Sub

    ''' <summary>
    ''' Loads vwTipos into dasTip and davTip, then fills the combo from them. The combo fill runs
    ''' after the Finally, so it reads tables that were loaded before the dispose calls.
    ''' </summary>
    Private Sub Cargar_CmbTip()

        Try
            cnnBDAvtTip.ConnectionString = modstrcnnBDOpe
            cnnBDAvtTip.Open()

            strTip = "SELECT * FROM vwTipos "

            dapTip.SelectCommand = New SqlCommand(strTip, cnnBDAvtTip)
            dasTip = New DataSet
            dapTip.Fill(dasTip, "tblTip")
            datTip = dasTip.Tables("tblTip")

            If Not dasTip Is Nothing Then
                davTip = New DataView
                davTip = dasTip.Tables("tblTip").DefaultView
            End If

        Catch Exc As System.Exception
            MessageBox.Show(Exc.Message.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapTip.Dispose()
            dasTip.Dispose()
            cnnBDAvtTip.Close()
            cnnBDAvtTip.Dispose()
        End Try

        Carga_CmbTip()
    End Sub

    ''' <summary>
    ''' Adds each row's aDes value in table order, so combo index n matches row n. A failing row is
    ''' skipped without a message.
    ''' </summary>
    Private Sub Carga_CmbTip()
        cmbTipo.Items.Clear()

        For intI = 0 To davTip.Count - 1

            Try
                dr1 = dasTip.Tables("tblTip").Rows(intI)

                cmbTipo.Items.Add(dr1.Item("aDes"))

            Catch ex As Exception
            End Try

        Next
    End Sub

    ''' <summary>
    ''' Puts the OpeTip description for key strCve into strTipo. strTipo is cleared first, so a
    ''' missing key leaves the label blank.
    ''' </summary>
    Private Sub Leer_Tipo()
        Try
            strTipo = ""
            cnnBDAvtTip2.ConnectionString = modstrcnnBDOpe
            cnnBDAvtTip2.Open()
            strPrm = "SELECT * FROM OpeTip WHERE OpeTip_Cve = " & PreparaStr(strCve)
            cmdTip2 = New SqlCommand(strPrm, cnnBDAvtTip2)
            dapTip2.SelectCommand = New SqlCommand(strPrm, cnnBDAvtTip2)
            darTip2 = cmdTip2.ExecuteReader()
            If darTip2.HasRows Then
                If darTip2.Read() Then
                    Try
                        strTipo = darTip2.GetString(1).Trim
                    Catch ex As Exception
                        strTipo = ""
                    End Try

                End If
            End If
        Catch Exc As System.Exception
            MessageBox.Show(Exc.Message.ToString(), "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdTip2.Dispose()
            dapTip2.Dispose()
            darTip2.Close()
            cnnBDAvtTip2.Close()
            cnnBDAvtTip2.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Normalizes a numeric IVA entry to four decimals. Non-numeric text is left as it is and
    ''' becomes 0 when saved.
    ''' </summary>
    Private Sub ctxtIva_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ctxtIva.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            If IsNumeric(ctxtIva.Text) Then
                ctxtIva.Text = Format(CDec(ctxtIva.Text), "##0.0000")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the same lookup as the menu entry, then applies the chosen key again.
    ''' </summary>
    Private Sub ConsultarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConsultarToolStripButton.Click
        Proceso_consulta_localizaciones()
        If Len(modNumLoc) <> 0 Then
            txtClave.Text = modNumLoc
        Else
            modNumLoc = ""
        End If
        cstrLoc1.Focus()

    End Sub

    Private Sub GuardarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GuardarToolStripButton.Click
        Proceso_grabar()
    End Sub

    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Proceso_cancelar()
    End Sub

    Private Sub BorrarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorrarToolStripButton.Click
        Proceso_borrar()
    End Sub

End Class
End Namespace
