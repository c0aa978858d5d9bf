' Startup and shutdown helpers for the main menu form. Leer_Opciones loads the user's option
' string into modOpciones, and Autoriza_botones reads flag characters from it, so it needs a prior
' load. Verificar_FechasAnt points modstrcnnBDOpe at the current year's database, reads this
' month's sales and opens the sales dialog for each past day with none, then restores the
' connection string. The other members read the years vector, check the PC licence, run the SQL in
' strDatos, and work out month names and month lengths. In every reader, mMet chooses how errors
' are reported: 0 shows a message box and 1 logs through Grabar_ErrLog.
Imports System.Security.Cryptography
Imports System.Text
Imports Microsoft
Imports Microsoft.Win32
Imports System.Resources
Imports System.ComponentModel
Imports ZipForge
Imports System.Management

Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Windows

Namespace JalnoLor
Partial Public Class frmIar_MenuPrincipal
    Inherits System.Windows.Forms.Form

#Region "Declaraciones"
    ' Lectura de opciones del Usuario
    ' Participación de opciones
    'Lic pc registrada
#End Region

#Region "Verificar_FechasAnt"
    ''' <summary>
    ''' Does nothing on the first of the month, because no earlier day exists. Otherwise it runs
    ''' only when character 137 of modVecCom is "1".
    ''' </summary>
    Private Sub Verificar_FechasAnt()
        ' SI NO ES PRIMERO DE MES
        If Today.Day <> 1 Then
            ' SI DEBE AUDITAR
            If Mid(modVecCom, 137, 1) = "1" Then
                mAud = 1
                ' guardar cadena de conexion de base de datos

                modstrcnnBDOPEant = modstrcnnBDOpe
                ' cadena de conexión
                strBDOpe = "BDOpe_" & modClaveLicencia & "_" & Today.Year
                ' Builds a connection to the database named BDOpe_<licence key>_<current year>,
                ' with pooling off. The previous string was saved just above so it can be put back
                ' on every exit path.
                modstrcnnBDOpe = "Data Source=" & strSvrSql & _
                              ";User ID=sa;Password=" & modPswSql & _
                              ";Initial Catalog=" & strBDOpe & ";POOLING=FALSE"

                ' Leer_VentasDelMes leaves davMes as Nothing when the read fails, so the saved
                ' connection is restored before leaving early.
                Leer_VentasDelMes()
                If davMes Is Nothing Then
                    modstrcnnBDOpe = modstrcnnBDOPEant
                    Exit Sub
                End If

                ' Checks each day from the 1st to today against every aFec in the view. A match
                ' needs an exact DateTime, so an aFec with a time part never matches.
                For intI = 1 To Today.Day
                    ' fecha x
                    datFecX = DateSerial(Today.Year, Today.Month, intI)

                    ' Reset for each day so that a match on one day does not carry over to the
                    ' next.
                    bolMes = False
                    For intJ = 0 To davMes.Count - 1
                        ' fecha y
                        datFecY = davMes(intJ).Item("aFec")
                        ' comparar fecha x con fecha y
                        If datFecX = datFecY Then
                            bolMes = True
                            Exit For
                        End If
                    Next intJ
                    If bolMes = False Then
                        ' A missing day equal to today or yesterday ends the whole loop. For
                        ' example, on the 15th, missing days 1 to 13 each get a dialog, but a
                        ' missing 14th stops the loop and the 15th is not checked either.
                        If intI = Today.Day Or intI = Today.Day - 1 Then
                            Exit For
                        End If

                        ' fecha de alta ventas
                        mdatFec1 = datFecX
                        ' fecha de actualización
                        mdatFec2 = datFecX

                        ' desplegar formulario
                        Cursor.Current = Cursors.WaitCursor
                        ' Both mdatFec1 and mdatFec2 hold the missing day for the modal dialog. It
                        ' is disposed after it closes, and the loop then moves on to the next day.
                        Dim aFrmVtas As New frmIar_AltInsVtaPdv
                        aFrmVtas.ShowDialog()
                        aFrmVtas.Dispose()
                        Cursor.Current = Cursors.Default
                    End If
                Next intI

                ' restaurar base de datos
                modstrcnnBDOpe = modstrcnnBDOPEant
            End If
        End If
    End Sub
#End Region

#Region "Conecciones de datos"
    ''' <summary>
    ''' Uses whatever modstrcnnBDOpe holds at call time, which is the swapped year database when
    ''' called from Verificar_FechasAnt. It fills davMes with the current month's rows from
    ''' vwAnvTot.
    ''' </summary>
    Private Sub Leer_VentasDelMes()
        Try

            '----------- VENTAS DEL MES -----------------------------------
            cnnBDMes.ConnectionString = modstrcnnBDOpe
            cnnBDMes.Open()
            intMes = Today.Month

            ' The month is only compared with MONTH(aFec), with no year filter. PreparaStr quotes
            ' the number, so March becomes '3'.
            strMes = "SELECT * FROM vwAnvTot WHERE MONTH(aFec) = " _
                      & PreparaStr(intMes)

            dapMes.SelectCommand = New SqlCommand(strMes, cnnBDMes)
            dasMes = New DataSet()

            dapMes.Fill(dasMes, "tabMes")
            datMes = dasMes.Tables("tabMes")

            If Not dasMes Is Nothing Then
                davMes = New DataView()
                ' The DataView replaces the one created just above it. Callers read davMes, not
                ' datMes.
                davMes = dasMes.Tables("tabMes").DefaultView
            End If

        Catch exc As Exception
            ' Nothing is the failure signal that Verificar_FechasAnt checks.
            davMes = Nothing
            Select Case mMet
                Case Is = 0
                    MessageBox.Show(exc.Message.ToString)
                Case Is = 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select

        Finally
            dapMes.Dispose()
            dasMes.Dispose()
            cnnBDMes.Close()
            cnnBDMes.Dispose()
        End Try
    End Sub
#End Region

#Region "Salida_Aplicacion"
    ''' <summary>
    ''' When the form closes interactively (mMet 0), it shows the close-session dialog. A result of
    ''' mCerSes = 1 deletes the stored user file, and the outcome "Si" or "No" is written to the
    ''' security log.
    ''' </summary>
    Private Sub frmIar_MenuPrincipal_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Mensaje
        Beep()

        ' Cerrar sesion
        If mMet = 0 Then
            Cursor.Current = Cursors.WaitCursor
            Dim aFrmCerSes As New frmIar_CerrarSesion
            aFrmCerSes.ShowDialog()
            aFrmCerSes.Dispose()
            Cursor.Current = Cursors.Default

            strSiNo = "No"
            If mCerSes = 1 Then
                ' borrar archivo user.dat
                Try
                    ' Mid(CurDir$, 1, 2) takes the drive of the current directory, for example
                    ' "C:", so the path becomes C:\SierraDocs\User.dat. Any error, such as a
                    ' missing file, is swallowed so that closing continues.
                    Kill(Mid(CurDir$, 1, 2) & "\SierraDocs\User.dat")
                Catch ex As Exception
                End Try
                strSiNo = "Si"
            End If
        Else
            strSiNo = "No"
        End If

        ' Registrar seguridades
        If modAccesoAutorizado = True Then
            strTipo = "S"
            ' The exit entry records whether the session was closed, for example "Salida  -
            ' CS:Si".
            strActividad = "Salida  -  CS:" & strSiNo
            Registra_seguridad()
        End If

        ' Cerrar forma
        Me.Visible = False

        Beep()
    End Sub
#End Region

#Region "Autoriza_botones"
    ''' <summary>
    ''' Only the character "1" enables an item. If modOpciones is shorter than the position, Mid
    ''' returns an empty string and the item is disabled. Leer_Opciones pads a missing vector to 100
    ''' zeros.
    ''' </summary>
    Private Sub Autoriza_botones()
        ' INSTALAR VENTA EN PDV
        If Mid(modOpciones, 6, 1) = "1" Then
            InstalarVentaToolStripMenuItem.Enabled = True
        Else
            InstalarVentaToolStripMenuItem.Enabled = False
        End If

        ' DEFINIR PERIODO DE OPERACION
        If Mid(modOpciones, 40, 1) = "1" Then
            DefinirPeriodoToolStripMenuItem.Enabled = True
        Else
            DefinirPeriodoToolStripMenuItem.Enabled = False
        End If

    End Sub
#End Region

#Region "Lee vector OPCIONES"
    ''' <summary>
    ''' Reads the SegAnos row whose key is strClaveAnos and copies its second column into both
    ''' strVectorAnos and modVectorAnos. These keep their previous values when no row is found.
    ''' </summary>
    Private Sub Leer_VectorAnos()
        Try
            cnnBDSEG.ConnectionString = modstrCnnBDSEG
            cnnBDSEG.Open()

            strAnos = "SELECT * FROM SegAnos WHERE SegAnos_Clave = @Clave"

            cmdDatos = New SqlCommand(strAnos, cnnBDSEG)
            ' A blank key becomes DBNull through PreparaParam.
            cmdDatos.Parameters.AddWithValue("@Clave", PreparaParam(strClaveAnos.ToString()))
            darTemp = cmdDatos.ExecuteReader

            If darTemp.HasRows Then

                If darTemp.Read Then
                    ' GetString throws on a NULL column, and the Catch below then reports it like
                    ' a read error.
                    strVectorAnos = darTemp.GetString(1)
                    modVectorAnos = strVectorAnos
                Else
                    Select Case mMet
                        Case Is = 0
                            MessageBox.Show("Error al leer registro: " & Err.Number & " " & Err.Description, _
                                    "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Case Is = 1
                            strMsgLog = "Error al leer vector SegAnos"
                            Grabar_ErrLog()
                    End Select
                End If
            Else
                Select Case mMet
                    Case Is = 0
                        MessageBox.Show("No existe: " & Err.Number & " " & Err.Description, _
                                        "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Case Is = 1
                        strMsgLog = "Error al leer vector SegAnos"
                        Grabar_ErrLog()
                End Select
            End If

        Catch exc As Exception
            Select Case mMet
                Case Is = 0
                    MessageBox.Show("Error al leer registro: " & Err.Number & " " & Err.Description, _
                                    "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case Is = 1
                    strMsgLog = "Error al leer vector SegAnos"
                    Grabar_ErrLog()
            End Select
        Finally
            ' The reader is closed before its connection, which it depends on.
            cmdDatos.Dispose()
            darTemp.Close()
            cnnBDSEG.Close()
            cnnBDSEG.Dispose()
        End Try
    End Sub
#End Region

#Region "Actualiza_datos"
    ''' <summary>
    ''' Runs the statement the caller left in strDatos against the security database. No row count
    ''' or result is returned, and failures are only reported according to mMet.
    ''' </summary>
    Private Sub Actualiza_datos()
        Try
            cnnBDSEG.ConnectionString = modstrCnnBDSEG
            cnnBDSEG.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDSEG)
            cmdDatos.ExecuteNonQuery()

        Catch exc As Exception
            Select Case mMet
                Case Is = 0
                    MessageBox.Show(exc.Message.ToString)
                Case Is = 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select

        Finally
            cmdDatos.Dispose()
            cnnBDSEG.Close()
            cmdDatos.Dispose()
        End Try
    End Sub
#End Region

#Region "Actualiza_datosOpe"
    ''' <summary>
    ''' Same as Actualiza_datos but against modstrcnnBDOpe, so it reaches the year database if
    ''' called while Verificar_FechasAnt has it swapped.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()

        Catch exc As Exception
            Select Case mMet
                Case Is = 0
                    MessageBox.Show(exc.Message.ToString)
                Case Is = 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select

        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try
    End Sub
#End Region

#Region "Prepara cadena para insert/update"
    ' 18/09/2012
    Private Function PreparaStr(ByVal strValor As String) As String
        ' El apostrofe lo remplazo por doble apostrofe
        If strValor.Trim = "" Then
            ' A blank value becomes the unquoted keyword NULL for direct use in SQL text.
            PreparaStr = "NULL"
        Else
            ' Apostrophes are doubled before trimming and quoting, so " l'a " becomes 'l''a'.
            strValor = Replace(strValor, "'", "''")
            PreparaStr = "'" & strValor.Trim & "'"
        End If
    End Function

    ' Valor de parámetro: vacío como NULL, texto recortado
    Private Function PreparaParam(ByVal strValor As String) As Object
        ' For command parameters, no escaping is needed: blank text becomes DBNull and other text
        ' is passed trimmed.
        If strValor.Trim = "" Then
            PreparaParam = DBNull.Value
        Else
            PreparaParam = strValor.Trim
        End If
    End Function
#End Region

#Region "Parámetros de Imagenes"
    ''' <summary>
    ''' Only composes file paths under modPathImag. Whether the files exist is not checked here.
    ''' </summary>
    Private Sub Carga_ParametrosImagenes()
        modLogoChico = modPathImag & "\Sierra1x.png"
        modLogoGrande = modPathImag & "\Sierra1.png"
        modLogoSolo = modPathImag & "\Sierra6.jpg"
        modLogoSierra = modPathImag & "\Sierra4.jpg"
        modSierraNet = modPathImag & "\SierraNet.png"
    End Sub
#End Region

#Region "Leer_mLicPc"
    ''' <summary>
    ''' bolExisteLicPc starts false and becomes true on a match with mLicPc. When modCnx is 1, the
    ''' PC is accepted without any check.
    ''' </summary>
    Private Sub Leer_mLicPc()
        bolExisteLicPc = False

        If modCnx <> 1 Then
            ' After this call, slots 1 to 10 of modLicMacAdr are compared with mLicPc. The first
            ' match returns at once.
            claLicMacAdr.Licencia_MacAdr()

            For intI = 1 To 10
                If modLicMacAdr(intI) = mLicPc Then
                    bolExisteLicPc = True
                    Exit Sub
                End If
            Next intI

            ' strVerSO is compared as text with "6". When it passes, a second routine refills
            ' modLicMacAdr and the same ten slots are checked again.
            If strVerSO >= "6" Then
                claLicMacAdrVista.Licencia_MacAdrVista()
                For intI = 1 To 10
                    If modLicMacAdr(intI) = mLicPc Then
                        bolExisteLicPc = True
                        Exit For
                    End If
                Next intI
            End If
        Else
            bolExisteLicPc = True
        End If
    End Sub
#End Region

#Region "Otros procedimientos"
    ''' <summary>
    ''' Loads the user's name and option string from SegOpciones. Afterwards it always sets
    ''' modOpciones, using 100 zeros when no usable record was found.
    ''' </summary>
    Private Sub Leer_Opciones()
        Try
            cnnBDSEG.ConnectionString = modstrCnnBDSEG

            cnnBDSEG.Open()

            ' lee las opciones del usuario
            strOpciones = "SELECT * FROM SegOpciones WHERE SegOpciones_ClaveUsuarioSistema = @Usuario"
            cmdDatos = New SqlCommand(strOpciones, cnnBDSEG)
            cmdDatos.Parameters.AddWithValue("@Usuario", PreparaParam(strUsuarioSistema.ToString()))
            darTemp = cmdDatos.ExecuteReader

            If darTemp.HasRows() Then
                If darTemp.Read Then
                    strNombre = darTemp.GetString(1).Trim()
                    strVectorOpciones = darTemp.GetString(2)
                    intOpc = 0
                    ' Espera cadena de constantes a 1 
                    For intI = 1 To intMaxOpc
                        ' Val of one character gives its digit, or 0 for a non-digit or past the
                        ' end. For "1011" with intMaxOpc 4, intOpc becomes 3, which is the count
                        ' of enabled options when the string holds only 0s and 1s.
                        intOpc = intOpc + Val(Mid(strVectorOpciones, intI, 1))
                    Next
                Else
                    Select Case mMet
                        Case Is = 0
                            MessageBox.Show("Error al leer registro: " & Err.Number & " " & Err.Description, _
                                        "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Case Is = 1
                            strMsgLog = "Error al leer SegOpciones"
                            Grabar_ErrLog()
                    End Select
                End If
            Else
                ' No matching user means no enabled options.
                intOpc = 0
            End If

        Catch exc As Exception
            Select Case mMet
                Case Is = 0
                    MessageBox.Show(exc.Message.ToString)
                Case Is = 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            cmdDatos.Dispose()
            darTemp.Close()
            cnnBDSEG.Close()
            cnnBDSEG.Dispose()
        End Try

        ' An empty strNombre, or a Nothing one since VB compares it as empty, means no record.
        ' Either way an empty vector is replaced by 100 zeros so that later Mid lookups read "0".
        If strNombre = "" Then
            bolExisteRegistro = False
            strVectorOpciones = StrDup(100, "0")
        Else
            bolExisteRegistro = True
            If strVectorOpciones = "" Then
                strVectorOpciones = StrDup(100, "0")
            End If
        End If

        modOpciones = strVectorOpciones
    End Sub

    ''' <summary>
    ''' Turns modMesOpe (text such as "3") into a Spanish month name. Values outside 1 to 12 leave
    ''' modNomMes unchanged.
    ''' </summary>
    Private Sub Nombre_Mes()
        Select Case Val(modMesOpe)
            Case Is = 1
                modNomMes = "Enero"
            Case Is = 2
                modNomMes = "Febrero"
            Case Is = 3
                modNomMes = "Marzo"
            Case Is = 4
                modNomMes = "Abril"
            Case Is = 5
                modNomMes = "Mayo"
            Case Is = 6
                modNomMes = "Junio"
            Case Is = 7
                modNomMes = "Julio"
            Case Is = 8
                modNomMes = "Agosto"
            Case Is = 9
                modNomMes = "Septiembre"
            Case Is = 10
                modNomMes = "Octubre"
            Case Is = 11
                modNomMes = "Noviembre"
            Case Is = 12
                modNomMes = "Diciembre"
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Sets modDia to the last day of month modMesOpe. Values outside 1 to 12 leave it unchanged.
    ''' </summary>
    Private Sub Calcular_UltDia()
        Select Case Val(modMesOpe)
            Case Is = 1, 3, 5, 7, 8, 10, 12
                modDia = 31
            Case Is = 4, 6, 9, 11
                modDia = 30
            Case Is = 2
                ' Since 1900 is divisible by 4, this gives 29 for any modAno divisible by 4 and 28
                ' otherwise.
                If (Val(modAno) - 1900) Mod 4 = 0 Then
                    modDia = 29
                Else
                    modDia = 28
                End If
            Case Else
        End Select
    End Sub

#End Region

End Class
End Namespace
