Imports System.Data.SqlClient
Namespace JalnoLor
Public Class frmIar_AltaCenCosto

    Dim claExhibeLogo As New claseExhibeLogo               'Objeto para exhibir logo

    'Declara cadenas de conexion
    Dim cnnBDCnt As SqlConnection = New SqlConnection
    Dim cnnBDCntTrans As SqlConnection = New SqlConnection

    'Declara variables para la tabla de centros de costo
    Dim dapCec As New SqlDataAdapter                    'Adaptador para centro de costos
    Dim cmdCec As New SqlCommand
    Dim darCec As SqlDataReader
    Dim dasCec As New DataSet
    Dim strCec As String
    Dim strDatos As String                              'Para result cadena de actualizacion
    Dim cmdDatos As New SqlCommand                      'Para comando de actualizacion
    ''' <summary>
    ''' Set only by Leer_CenCosto and by an insert. It decides whether saving sends an UPDATE or an
    ''' INSERT.
    ''' </summary>
    Dim bolExisteCec As Boolean                         'Si existe o no el registro

    'Declara variables de validacion y seguridad
    Dim intMensaje As Integer                           'Indica el tipo de mensaje
    Dim Respuesta                                       'Respuesta del mensaje
    Dim bolError As Boolean
    Dim strTemporal As String
    ''' <summary>
    ''' The array holds eleven entries, of which only 0 to 7 are set.
    ''' </summary>
    Dim MsgErr(10) As String                            'Define matriz de mensajes de error
    Dim intI As Integer
    Dim intJ As Integer
    Dim claRegSeg As New claseRegistraSeguridad         'Objeto para registrar actividades de seguridad


    Private Sub frmCnt_AltaCenCosto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Exhibe formaulario en un estado de ventana definida
        Dim X As New claseResizeForm
        X.ResizeForm(Me, mWidht, mHeight)

        Me.CenterToScreen()

        'Inicializa variable global que se ocupa para realizar busquedas
        modClaveCnt = ""

        'Limpia variables 
        strCec = ""

        'Lee los mensajes de error
        Msg_Error()

        'Inicializa formulario
        Inicializar_camposTxt()
        ' The description box and all toolbar buttons stay disabled until a full code has been
        ' entered.
        ActivarInactivar_campos(False)

        'Exhibe logo sierra
        Try
            ' Mid(CurDir(), 1, 2) gives the drive of the current directory, for example "C:" from
            ' "C:\Apps". A missing file keeps the designer image.
            PicLogo.Image = Image.FromFile(Mid(CurDir(), 1, 2) + "\SierraDocs\Logos\LogoSierra_1c.png")
        Catch ex As Exception
            'Omite error
        End Try
        Try
            Me.Icon = New System.Drawing.Icon((Mid(CurDir(), 1, 2) + "\SierraDocs\Logos\LogoSierra_4s.ico"))
        Catch ex As Exception
            'Omite error
        End Try

        'Cursor
        txtCc.Focus()

    End Sub

    Private Sub frmCnt_AltaCenCosto_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        'Inicializa formulario
        Inicializar_camposTxt()

        'Cursor
        txtCc.Focus()

    End Sub
    Private Sub ConsultarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

            'Abre formulario de consulta
            Dim ConsultaCec As New frmIar_ConsultaCec
            ConsultaCec.ShowDialog()

            'Valida que haya realizado busqueda
            If modClaveCnt = "" Then
                txtCc.Focus()       'Cursor
                Exit Sub
            Else
                txtCc.Text = modClaveCen
                txtDesc.Focus()     'Cursor
                Exit Sub
            End If

        Catch ex As Exception
            'Omite error
        End Try

    End Sub

    Private Sub GuardarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GuardarToolStripButton.Click

        'Graba registro
        Try
            Proceso_grabar()
        Catch ex As Exception
            'Omite error
        End Try

    End Sub

    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click

        'Cancela registro
        Try
            Proceso_cancelar()
        Catch ex As Exception
            'Omite error
        End Try

    End Sub

    Private Sub BorrarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorrarToolStripButton.Click

        'Borrar registro
        Proceso_borrar()

    End Sub

    Private Sub txtCc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCc.TextChanged

        ' The code is complete at three digits, the MaxLength of txtCc. The lookup runs here, and
        ' the key box is locked so the loaded record cannot change under the description. Only
        ' Proceso_cancelar unlocks it. Clearing the box to "" does not trigger this.
        If Len(txtCc.Text) = txtCc.MaxLength Then
            Proceso_claveCec()
            txtCc.Enabled = False
            txtDesc.Focus()      'Cursor
        End If

    End Sub
    Private Sub txtCc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCc.KeyDown

        If e.KeyCode = 13 Then        'Captura INTRO
            If Len(txtCc.Text) Then 'Evita datos vacios
                ' Left-pads a short code with zeros, for example "7" becomes "007" and "42"
                ' becomes "042". The padded text reaches three characters, so TextChanged runs the
                ' lookup.
                txtCc.Text = StrDup((3 - Len(txtCc.Text)), "0") + txtCc.Text
            Else
                txtCc.Focus()       'Cursor
            End If
        End If

    End Sub
    Private Sub txtCc_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCc.KeyPress

        ' Enter, Tab and Esc are swallowed here because Enter is acted on in KeyDown. Any other
        ' key that is not a digit or a control key is discarded.
        If e.KeyChar = ChrW(13) Or e.KeyChar = ChrW(9) Or e.KeyChar = ChrW(27) Then
            'Omite la tecla INTRO, TAB y ESC
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) = True Then
            'Comrprueba que sea un caracter numerico o de control
        Else
            'Decimaliza el caracter
            e.Handled = True
        End If

    End Sub
    Private Sub txtDesc_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDesc.KeyUp

        ' Up or Escape in the description abandons the record, the same as Nuevo.
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Escape Then
            Proceso_cancelar()
        End If

    End Sub

    Private Sub cmnuConCatCen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuConCatCen.Click

        'Abre formulario de consulta
        Dim ConsultaCec As New frmIar_ConsultaCec
        ConsultaCec.ShowDialog()

        'Valida que haya realizado busqueda
        If modClaveCec = "" Then
            txtCc.Focus()       'Cursor
        Else
            ' If the chosen code has three characters, setting the text fires TextChanged, which
            ' loads the record.
            txtCc.Text = modClaveCec
            txtDesc.Focus()      'Cursor
        End If

    End Sub
    Private Sub Inicializar_camposTxt()

        'Propósito: Inicializa los campos tipo textbox del formulario
        '****************************
        txtCc.Text = ""
        txtDesc.Text = ""
        ErrorProv.SetError(txtDesc, "")

    End Sub

    Private Sub ActivarInactivar_campos(ByVal bolValor As Boolean)

        'Activa o desactiva los campos
        txtDesc.Enabled = bolValor
        GuardarToolStripButton.Enabled = bolValor
        NuevoToolStripButton.Enabled = bolValor
        BorrarToolStripButton.Enabled = bolValor

    End Sub

    Private Sub Proceso_claveCec()

        'Propósito: Realiza el proceso al validar clave
        '------------------------------------------

        'Activa campos 
        ActivarInactivar_campos(True)

        'Si la clave existe, lee el registro
        Leer_CenCosto()

        txtDesc.Focus()             'Cursor

    End Sub

    Private Sub Leer_CenCosto()

        'Propósito: Lee las propiedades de la tabla de centros de costo
        '------------------------------------------
        Try
            bolExisteCec = False

            'Conecta con la base de datos
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            ' The connection is closed and disposed after every use, so its connection string is
            ' assigned again before each Open.
            cnnBDCnt.Open()

            'Construye cadena sql
            strCec = "SELECT * FROM CntCec WHERE " _
                   + "CntCec_Clave = @Clave"

            'Crea el comando
            cmdCec = New SqlCommand(strCec, cnnBDCnt)
            cmdCec.Parameters.AddWithValue("@Clave", PreparaStr(txtCc.Text))
            dapCec.SelectCommand = New SqlCommand(strCec, cnnBDCnt)

            'Ejecuta la consulta
            darCec = cmdCec.ExecuteReader()

            'Lee el registro 
            If darCec.HasRows = True Then
                If darCec.Read() Then

                    'Extrae los datos para visualizar
                    Try
                        ' The description is the second column of CntCec. A NULL or non-text value
                        ' throws, the error is ignored, and the box stays empty while the record
                        ' still counts as existing.
                        txtDesc.Text = darCec.GetString(1).Trim()
                    Catch ex As Exception
                        'NOOP
                    End Try

                    'Marca que si existe el registro
                    bolExisteCec = True

                End If
            End If

            Exit Sub

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdCec.Dispose()
            dapCec.Dispose()
            If darCec IsNot Nothing Then darCec.Close()
            cnnBDCnt.Close()
            cnnBDCnt.Dispose()
        End Try

    End Sub
    Private Sub Proceso_grabar()

        'Propósito: Realiza el proceso para validar y grabar
        '------------------------------------------------

        'Graba el registro
        If ValidaDesc() = False Then
            txtDesc.Focus()
            Exit Sub 'Evita error al cambiar foco
        End If

        Try

            'Graba el centro de costos
            If bolExisteCec = True Then
                strCec = "UPDATE CntCec SET CntCec_Nombre = @Nombre" _
                       + " WHERE CntCec_Clave = @Clave"

                'Coloca la cadena de actualizacion en Datatable
                dapCec.UpdateCommand = New SqlCommand(strCec, cnnBDCnt)
                ' Actualiza_datos runs the text in strDatos, not the adapter command.
                strDatos = strCec

                Actualiza_datos()

                'Actualiza los datos
                strTipo = "M"                                       'Indica que es modificación
                ' The audit text must be built before Proceso_cancelar clears the text boxes at
                ' the end.
                strActividad = "Modificación: Centro de costo, " + txtCc.Text + ", " + txtDesc.Text
                Registra_seguridad()                                'Registra movimiento

                'Exhibe el beep
                Beep()

            Else

                'Alta de centro de costo
                bolExisteCec = True
                strCec = "INSERT INTO CntCec VALUES (" _
                       + "@Clave" + "," _
                       + "@Nombre" + ")"

                'Coloca la cadena de actualizacion en Datatable
                dapCec.InsertCommand = New SqlCommand(strCec, cnnBDCnt)
                strDatos = strCec

                Actualiza_datos()

                'Actualiza los datos
                strTipo = "A"                                       'Indica que es nuevo
                strActividad = "Alta: Centro de costo, " + txtCc.Text + ", " + txtDesc.Text
                Registra_seguridad()                                'Registra movimiento

                'Exhibe el beep
                Beep()

            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("Error al grabar cliente: " + Err.Number.ToString() + " " + Err.Description, _
                "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
            dapCec.Dispose()
        End Try

        'Cancela el proceso
        Proceso_cancelar()

    End Sub
    Private Sub Proceso_cancelar()

        'Propósito: Realiza el proceso para cancelar cambios
        '------------------------------------------------

        'Inicializa campos
        Inicializar_camposTxt()
        ' Clearing txtCc raises TextChanged with length 0, so no lookup runs while resetting.
        ActivarInactivar_campos(False)

        'Activa y limpia textos
        txtCc.Enabled = True
        txtCc.Focus()               'Cursor


    End Sub
    Private Sub Proceso_borrar()

        'Propósito: Realiza el proceso de borrado
        '------------------------------------------------

        'Pone el mensaje
        intMensaje = 1
        Exhibe_mensaje()

        'Borra el registro
        If Respuesta = MsgBoxResult.Yes Then

            Try
                'Construye cadena sql
                strCec = "DELETE CntCec WHERE " _
                   + "CntCec_Clave = @Clave"
                dapCec.DeleteCommand = New SqlCommand(strCec, cnnBDCnt)
                strDatos = strCec

                'Borra el centro de costo
                Actualiza_datos()

                'Actualiza los datos
                strTipo = "B"                                       'Indica que es BAJA
                strActividad = "Baja: Centro de costo, " + txtCc.Text + ", " + txtDesc.Text
                Registra_seguridad()                                'Registra movimiento

                Beep()
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            Finally
                dapCec.Dispose()
            End Try

        End If

        'Inicializar el formulario
        Proceso_cancelar()


    End Sub
    Private Sub Actualiza_datos()

        'Objetivo: Realiza la conexión con la base de datos

        Try
            'Conecta con la base de datos
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()

            'Construye comando SQL
            cmdDatos = New SqlCommand(strDatos, cnnBDCnt)
            ' Both parameters are always added so the same routine serves INSERT, UPDATE and
            ' DELETE. DELETE uses only @Clave.
            cmdDatos.Parameters.AddWithValue("@Clave", PreparaStr(txtCc.Text))
            cmdDatos.Parameters.AddWithValue("@Nombre", PreparaStr(txtDesc.Text))

            'Instancia objeto de comando
            cmdDatos.ExecuteNonQuery()

            Exit Sub

        Catch ex As Exception
            'Rutina de error
            System.Windows.Forms.MessageBox.Show("Error al actualizar datos:" + Err.Number.ToString() + " " + Err.Description, _
                "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Throw
        Finally
            cmdDatos.Dispose()
            cnnBDCnt.Close()
            cnnBDCnt.Dispose()
        End Try

    End Sub
    Private Sub Msg_Error()

        'Propósito: Mensajes de error al llenar los datos del formulario
        '-------------------------------------------------------------
        MsgErr(0) = "Este campo requiere información"
        MsgErr(1) = "No se permite la comilla"
        MsgErr(2) = "Sólo números"
        MsgErr(3) = "Sólo letras"
        MsgErr(4) = "Seleccione una fecha"
        MsgErr(5) = "Opción inválida"
        MsgErr(6) = "No existe la clave de ciudad"
        MsgErr(7) = "No existe la tabla de iva"

    End Sub
    Private Function ValidaDesc() As Boolean

        'Propósito: Valida que el campo no esta vacio
        '-----------------------------------------

        If txtDesc.Text = "" Or Len(txtDesc.Text) = 0 Or Mid(txtDesc.Text, 1, 1) = " " Then
            'No ser permitio dejar el campo vacio
            Beep()                  'Emite el sonido de error
            ' MsgErr must already be filled by Msg_Error when the form loads.
            ErrorProv.SetError(txtDesc, MsgErr(0))
            Return False
        Else
            ErrorProv.SetError(txtDesc, "")
            Return True
        End If

    End Function
    ''' <summary>
    ''' Trims the value and sends NULL for a blank one. For example, "  Ventas " is sent as
    ''' "Ventas", and "   " is sent as DBNull.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As Object

        'Propósito: convierte campos para parámetros sql
        '-------------------------------------------

        'Coloca el valor NULL
        If strValor.Trim = "" Then
            Return DBNull.Value
        End If

        Return strValor.Trim

    End Function
    Private Sub Exhibe_mensaje()

        'Propósito: Exhibe el mensaje correspondiente
        '-------------------------------------------

        Select Case intMensaje

            'Exhibe mensaje de borrado
            Case 1
                ' Only this case sets Respuesta. Case 2 leaves the previous answer in place.
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)

            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub

        End Select

    End Sub

End Class
End Namespace
