' Start-up runs as one long chain of checks, in a fixed order: single instance, the ss.dat file
' and its password, the machine date, date format, database access, license files, license status,
' PC license, authorized version, user and options. The first check that fails closes the form.
' The run mode mMet decides how each failure is reported: mode 0 shows message boxes and dialogs,
' and mode 1 writes strMsgLog through Grabar_ErrLog and uses a fixed supervisor identity. After
' the checks pass, connection strings for the operation, accounting and point-of-sale databases
' are built from the license key, server and year, the entry is registered, and the status bar,
' labels, size and logo are set. In mode 1 it then runs the sale and register dialogs, sends
' report mails per company and ends the application with Application.Exit. Steps pass results to
' each other through shared fields such as mMet, modCnx, modAno and modClaveLicencia.
Imports System.Data.SqlClient
Imports System.Drawing.Color
Imports Microsoft.Win32
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Math
Imports ControlTextBoxEntero.TextBoxEntero
Imports ControlTextBoxString.TextBoxString
Imports ControlTextBoxStringNup.TextBoxStringNup
Imports ControlTextBoxDecimal.TextBoxDecimal
Imports System.IO
Imports System.Data.OleDb
Imports CrystalDecisions.Windows.Forms
Imports ActualizaSsDat.clsActSsDat
Imports ActualizaSskey.clsActSsKey
Imports dllInstServSierra.clsInstServSierra
Imports System.Security.Cryptography

Namespace JalnoLor
Partial Public Class frmIar_MenuPrincipal
    Inherits System.Windows.Forms.Form

#Region "DEFINICION VARIABLES GLOBALES"

#End Region

#Region "CARGAR MENU PRINCIPAL"

    ''' <summary>
    ''' Each gate ends with Me.Close followed by Exit Sub, so later steps never run on the state
    ''' left by a failed step; moving a step changes which values the steps after it find already
    ''' set.
    ''' </summary>
    Private Sub frmIar_MenuPrincipal_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' mVecCnx starts as ten "0" characters before any other step runs.
        mVecCnx = StrDup(10, "0")
        ' Leer_mMet fills mMet; every later Select Case mMet chooses between the dialog branch (0)
        ' and the logging branch (1).
        Call Leer_mMet()
        Select Case mMet
            Case 0
                ' When the marker file exists in strPathDocs, the single-instance test is skipped.
                If File.Exists(strPathDocs & "\norteva.txt") Then
                Else
                    Dim strSistema As String
                    'Extraer el nombre del proceso que se está ejecutando (Ej. test)
                    'Si el proceso esta doble v ya está en ejecución esstatus es mayor a 1 no se debe operar esta interfase
                    Dim esStatus As Integer
                    strSistema = System.Diagnostics.Process.GetCurrentProcess.ProcessName
                    ' The count includes this process, so 1 means it is alone; one other copy
                    ' running gives 2, which is greater than 1 and closes this one.
                    esStatus = System.Diagnostics.Process.GetProcessesByName(strSistema).Length
                    If esStatus > 1 Then
                        Beep()
                        MessageBox.Show("Este sistema ya está en ejecución...", "interfase Pdv", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Me.Close()
                        Return
                    End If
                End If
            ' Mode 1 does no instance test.
            Case 1
        End Select

        ' strPF becomes the 32-bit Program Files folder; it is combined with strDirUti to locate
        ' ss.dat and later with strPath to read the executable version.
        strPF = Environment.GetEnvironmentVariable("processor_architecture")
        If strPF = "AMD64" Then
            strPF = Environment.GetEnvironmentVariable("programfiles(x86)")
        Else
            strPF = Environment.GetEnvironmentVariable("programfiles")
        End If

        ' The check reports through mBolValUtiKeyDoc; True stops start-up.
        claValUtiKeyDoc.ValidarUtiKeyDoc()
        If mBolValUtiKeyDoc Then
            Me.Close()
            Exit Sub
        End If

        InstServSierra.Instalar_ServicioSierra()

        ' mPathUrl is built from mSvr before Instalar_SsDat runs, and Leer_SsDat comes after the
        ' install, so its values come from the file just installed.
        mPathUrl = "http://" & mSvr
        ActualizaSsDat.Instalar_SsDat()
        Call Leer_SsDat()

        ' A missing ss.dat ends start-up in both modes; only the way it is reported differs.
        strPathSsDat = strPF & strDirUti & "ss.dat"
        If File.Exists(strPathSsDat) Then ' permite el uso del programa 
        Else
            Select Case mMet
                Case 0
                    Beep()
                    MessageBox.Show("No localizó el archivo ss.dat" & Chr(13) & "Comuniquese a Norteva...", "No autorizado", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 1
                    strMsgLog = "No localizó el archivo ss.dat"
                    Call Grabar_ErrLog()
            End Select
            Me.Close()
            Exit Sub
        End If

        ' An empty mPswUsr is reported with the same text as a missing file, so the two causes
        ' look alike to the user and in the log.
        If mPswUsr = "" Then
            Select Case mMet
                Case 0
                    Beep()
                    MessageBox.Show("No localizó el archivo ss.dat" & Chr(13) & "Comuniquese a Norteva...", "No autorizado", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 1
                    strMsgLog = "No localizó el archivo ss.dat"
                    Call Grabar_ErrLog()
            End Select
            Me.Close()
            Exit Sub
        End If

        '#################################################################

        Dim dtmFechaActual As DateTime
        ' If mFecVal cannot convert to a date, today is used instead, so the clock test below
        ' passes.
        Try
            dtmFechaActual = mFecVal
        Catch ex As Exception
            dtmFechaActual = Today.Date()
        End Try

        ' A stored date later than today means the clock runs behind; stored day 10 with today day
        ' 9 gives 9 < 10 and closes.
        If Today.Date() < dtmFechaActual Then
            Select Case mMet
                Case 0
                    Beep()
                    MessageBox.Show("La fecha de su computadora es incorrecta..." & Chr(13) & "Comuniquese a Norteva...", "No autorizado", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 1
                    strMsgLog = "La fecha de su computadora es incorrecta"
                    Call Grabar_ErrLog()
            End Select
            Me.Close()
            Exit Sub
        End If

        windir = Environment.GetEnvironmentVariable("windir")

        ' strClaveAnos and a 200-space modVectorAnos are preset before the connection and
        ' date-format steps.
        strVerSO = Environment.OSVersion.Version.Major
        strClaveAnos = "0001"
        modVectorAnos = Space(200)

        '########################################################################

        Call Define_conexion()
        ' The result is copied into bolAutorizafecha; False closes the form.
        claValFormatoFecha.ValidaFormatoFecha()
        bolAutorizafecha = claValFormatoFecha.bolAutorizaFecha
        If Not bolAutorizafecha Then
            Me.Close()
            Exit Sub
        End If


        '****************************************************************
        'Prueba de Conexion a Base de Datos
        '****************************************************************
        If PruebaConexion_BDSeg("", "", "") <> "" Then
            ' Any non-empty string returned by PruebaConexion_BDSeg counts as a failed connection.
            modAccesoAutorizado = False
            Me.Close()
            Exit Sub
        End If
        '****************************************************************
        '  Lee el dir para insertar imágenes de los logos
        '****************************************************************
        Call Carga_ParametrosImagenes()
        '****************************************************************
        ' Lee la licencia temporal
        '****************************************************************
        Call Leer_LicenciaTemporal()

        '*****************************************************************************
        'Verifica que exista el archivo de licencia de ss.key
        '*****************************************************************************
        Call Leer_Licencia_SSkey()
        ' Without the ss.key license, start-up stops before SSkey.ini is written.
        If mExisteLicSs = False Then
            Me.Close()
            Exit Sub
        End If

        ' Creación del archivo SSkey.ini que incluye la licencia que está autorizada
        strKey = modClaveLicencia & "_" & modLicPc
        ' The key joins the license key and the PC license with "_", so "K1" and "P7" give
        ' "K1_P7"; LeerSSkey then reads the file and its result reaches modAutorizaciones through
        ' strAutorizacionesSS.
        ActualizaSskey.AutSsKey(strKey, modAccBD, modClaveLicencia, modNomSvrSql)
        claLeerSSkey.LeerSSkey()
        ' Lee la licencia y la versión de la opción que están autorizadas en el SSkey.ini 
        ' que se crea en la C con la clave de la licencia de la computadora

        modAutorizaciones = strAutorizacionesSS
        ' Lee el vector de cada licencia que está dado de alta en SegInterfase
        Select Case modCnx
            ' Mode 2 connections have no extra step here.
            Case 2
        End Select

        ' Instala license.lum - que depende de cada licencia ------------------------
        InstalaLicencia.Instala_licencia()
        '----------------------------------------------------------------------------

        strCnx = modCnx
        '****************************************************************************
        '  Verifica el status de la licencia en BDAut
        '****************************************************************************
        mSta = "1"
        ' mSta is preset to "1", so when the BDAut connection or the read throws, the empty Catch
        ' leaves the license counted as active; a "0" status is reported but start-up continues.
        Try
            strCnnBDAut = "Data Source=licencias.example,1433;User ID=sa;Password=" & modPswSql & ";Initial Catalog=BDAut"
            cnnBDAut.ConnectionString = strCnnBDAut
            cnnBDAut.Open()
            Leer_StatusActivo()
            If mSta = "0" Then
                Select Case mMet
                    Case 0
                        MessageBox.Show("Su licencia no está activa." & Chr(13) & "Comuniquese a Norteva...", "No autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Case 1
                        strMsgLog = "Su licencia no está activa"
                        Call Grabar_ErrLog()
                End Select
            End If
            ' Verificar_Uso runs while cnnBDAut is still open, before it is closed and disposed.
            Verificar_Uso()
            cnnBDAut.Close()
            cnnBDAut.Dispose()
        Catch ex As Exception
        End Try
        ' modCnx is restored from the value saved in strCnx, then replaced at once by the mapping
        ' from modAccBD.
        modCnx = strCnx
        ' Lee el acceso a la Base de Datos 
        Select Case modAccBD
            ' The mapping is "010010" to 0, "010110" to 1 and "011010" to 2, with any other value
            ' falling back to 0; later, modCnx picks the local or network PDF folder and the entry
            ' activity text.
            Case "010010"
                modCnx = 0
            Case "010110"
                modCnx = 1
            Case "011010"
                modCnx = 2
            Case Else
                modCnx = 0
        End Select

        '****************************************************************************
        '  Lectura de Licencia y Direccion MAC
        '****************************************************************************
        claLeerLicmacAdr.Leer_LicenciaMac()

        '------------------------------------------------------------------------------
        '*******************************************************************************
        'Verifica licencia de la PC autorizada
        '******************************************************************************
        If mLicPc <> mLicAutPc Then
            ' mLicPc and mLicAutPc come from Leer_LicenciaMac; any difference closes the form, and
            ' mode 0 shows this PC's license in the message.
            Select Case mMet
                Case 0
                    MessageBox.Show("Este sistema no está autorizado" & Chr(13) & "para operar en esta pc." & Chr(13) & "La licencia de esta pc es " & mLicPc.ToString & "", "Sistema no autorizado ", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 1
                    strMsgLog = "Este sistema no está autorizado"
                    Call Grabar_ErrLog()
            End Select
            Me.Close()
            Exit Sub
        End If
        ' Panel 6 receives the PC license only after it matched the authorized one.
        sbaPrincipal.Panels(6).Text = mLicPc

        '##########################################################################

        modAutorizaLicencia = False
        ' All four properties must be set before Autoriza_Licencia; the outcome is read back from
        ' bolAutorizaLicencia.
        claLic.ClaveLicencia = modClaveLicencia
        claLic.NombreFiscal = modNombreEmpresa
        claLic.Codigo = modCodigo
        claLic.Sistema = modSistema
        claLic.Autoriza_Licencia()
        bolAutorizaLicencia = claLic.bolAutorizaLicencia
        If Not bolAutorizaLicencia Then
            modAccesoAutorizado = False
            Me.Close()
            Exit Sub
        End If

        '  Validación de la versión autorizada
        claVersionAut.Validar_VersionAut()
        ' Validar_VersionAut reports only through modAccesoAutorizado.
        If Not modAccesoAutorizado Then
            Me.Close()
            Exit Sub
        End If
        ' Verifica si el usuario ya existe
        Select Case mMet
            ' intUsr = 0 means Verifica_Usr found no user, so the access dialog runs, and the user
            ' is stored only after modPassword comes back True.
            Case 0
                Call Verifica_Usr()
                If intUsr = 0 Then
                    frmAcceso.ShowDialog()
                    If Not modPassword Then
                        modAccesoAutorizado = False
                        Me.Close()
                        Exit Sub
                    End If
                    Call Actualiza_Usr()
                End If
            Case 1
                ' Mode 1 has no login; every key and name is set to the fixed supervisor identity.
                modClaveUsuario = "9999"
                modClaveUsuarioAcceso = "9999"
                modNombreUsuario = "SUPERVISOR"
                modNombreUsuarioAcceso = "SUPERVISOR"
        End Select

        ' Timer2 starts only after the user is known.
        Timer2.Enabled = True

        ' Status bar panels 0 to 3 show license key, company, user key and user name.
        sbaPrincipal.Panels(0).Text = modClaveLicencia
        sbaPrincipal.Panels(1).Text = modNombreEmpresa
        sbaPrincipal.Panels(2).Text = modClaveUsuarioAcceso
        sbaPrincipal.Panels(3).Text = modNombreUsuarioAcceso

        ' strUsuarioSistema concatenates the user key and system number, e.g. "9999" and 3 give
        ' "99993".
        strUsuarioSistema = modClaveUsuario & modSistema
        Select Case mMet
            Case 0
                ' Leer_Opciones sets intOpc and modOpciones; zero options closes the form.
                Call Leer_Opciones()
                If intOpc = 0 Then
                    Select Case mMet
                        Case 0
                            MessageBox.Show("No tiene opciones asignadas." & Chr(13) & "El supervisor debe autorizarle opciones, " & Chr(13) & "en el Sistema de Seguridad.", "Status", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Case 1
                            strMsgLog = "No tiene opciones asignadas"
                            Call Grabar_ErrLog()
                    End Select
                    Me.Close()
                    Exit Sub
                End If
            Case 1
                ' Mode 1 enables all 200 option flags.
                modOpciones = StrDup(200, "1")
        End Select

        ' strVectorOpciones keeps the option flags for the year check and later button
        ' authorizations.
        strVectorOpciones = modOpciones
        Call Leer_VectorAnos()
        '*******************************************************************

        modAno = Mid(strVectorAnos, 4 * (modSistema - 1) + 1, 4)

        ' modAno was taken four characters per system from strVectorAnos: system 3 starts at 4 *
        ' (3 - 1) + 1 = 9 and reads characters 9 to 12. The database name follows the pattern
        ' BDOpe_<license>_<year>.
        modstrBDOpe = "BDOpe_" & modClaveLicencia & "_" & modAno
        modstrcnnBDOpe = "Data Source=" & modSvrSql & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=" & modstrBDOpe & ";POOLING=FALSE"
        modstrBDPdv = "BDPdv"


        '####################################################
        ' lee la ubicación de BDPdv de InstPdv.txt
        '####################################################
        Try
            ' Mid(CurDir(), 1, 2) keeps the drive, e.g. "D:\App" gives "D:"; only the first line
            ' of InstPdv.txt is read, and an empty or missing file leaves strLinea2 empty.
            strLinea2 = ""
            strLinea = Mid(CurDir(), 1, 2) & "\NortevaDocs\InstPdv.txt"
            objStreamReader = New StreamReader(strLinea)
            strLinea2 = objStreamReader.ReadLine()
            objStreamReader.Close()
        Catch ex As Exception
            objStreamReader.Close()
        End Try

        ' An empty line uses modSvrSql as the BDPdv server; otherwise the line is the server name.
        If strLinea2 = "" Then
            modstrcnnBDPdv = "Data Source=" & modSvrSql & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=" & modstrBDPdv & ";POOLING=FALSE"
        Else
            modstrcnnBDPdv = "Data Source=" & strLinea2 & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=" & modstrBDPdv & ";POOLING=FALSE"
        End If

        '####################################################
        ' lee licencia y server de contabilidad
        '####################################################
        If PruebaConexion_BDPdv("", "", "") <> "" Then
            ' A failed BDPdv test clears the license and server strings so the defaults below
            ' apply.
            strLicCnt = ""
            strLicCxp = ""
            strSvrCxp = ""
            strSvrCnt = ""
        Else
            Leer_Instancias()  ' Lee las seccion de BDPdv
            Leer_VectorPdv()
        End If

        ' Accounting license and server default to the main license key and SQL server.
        If strLicCnt = "" Then
            strLicCnt = modClaveLicencia
        End If

        If strSvrCnt = "" Then
            strSvrCnt = modSvrSql
        End If

        ' The accounting database follows the same name pattern as BDOpe, with the year from
        ' modAno.
        modstrBDCnt = "BDCnt_" & modClaveLicencia & "_" & modAno
        modstrcnnBDCnt = "Data Source=" & modSvrSql & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=" & modstrBDCnt & ";POOLING=FALSE"
        Select Case mMet
            Case 0
                ' The flag at position intAA of the option vector enables year selection; a new
                ' user chooses in frmAnoOperacion, and others get the current year.
                If Mid(strVectorOpciones, intAA, 1) = "1" Then
                    If intUsr = 0 Then
                        frmAnoOperacion.ShowDialog()
                    Else
                        modAno = Today.Year.ToString
                        Try
                            ' Mid(..., 1, 13) keeps the first 13 characters and appends the year,
                            ' e.g. "BDOpe_123456_" plus the current year; the 13 fits "BDOpe_" (6
                            ' characters), a 6-character license and "_".
                            modstrBDOpe = Mid(modstrBDOpe, 1, 13) & modAno
                        Catch ex As Exception
                        End Try
                        Try
                            modstrBDCnt = Mid(modstrBDCnt, 1, 13) & modAno
                        Catch ex As Exception
                        End Try
                        Try
                            modstrBDCxp = Mid(modstrBDCxp, 1, 13) & modAno
                        Catch ex As Exception
                        End Try
                    End If
                    ' Only the BDOpe and BDCnt connection strings are rebuilt with the new year;
                    ' modstrBDCxp gets its name changed without a connection string.
                    modstrcnnBDOpe = "Data Source=" & modSvrSql & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=" & modstrBDOpe & ";POOLING=FALSE"
                    modstrcnnBDCnt = "Data Source=" & modSvrSql & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=" & modstrBDCnt & ";POOLING=FALSE"
                End If
            Case 1
        End Select


        '----------------------------------------------------------------------------------
        ' Si existe la empresa en el VectorBD del seg_supervisor.ssf
        '----------------------------------------------------------------------------------
        '**********************************************************
        'Prueba de Conexion a Base de Datos del año de operación 
        '**********************************************************
        If PruebaConexion_BDOpe("", "", "") <> "" Then
            ' A failed test against the year's operation database closes the connection message
            ' form and denies access.
            frmMsgConecSql.Close()
            modAccesoAutorizado = False
            Me.Close()
            Exit Sub
        End If

        Call Leer_Parametros()

        '>>>>>>>>>>> ¿Instalar ultima version de la BD? <<<<<<<<<<<<<<<
        ' Lee la ubicación de instalación para definir si se 
        ' Instala Dll y links de barra
        '*************************************************************
        Try
            ' The first line of InstLoc.txt on the current drive becomes mInstLoc. On a read
            ' error, mode 0 shows the message and leaves Load with the form open, while mode 1
            ' logs and closes.
            objStreamReader = New StreamReader(Mid(CurDir(), 1, 2) & "\NortevaDocs\InstLoc.txt")
            mInstLoc = objStreamReader.ReadLine()
            objStreamReader.Close()
        Catch ex As Exception
            objStreamReader.Close()
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString())
                    Exit Sub
                Case 1
                    strMsgLog = "Error en InstLoc.txtl"
                    Call Grabar_ErrLog()
                    Me.Close()
                    Exit Sub
            End Select
        End Try

        ' An empty location falls back to the SQL server name.
        If mInstLoc = "" Then
            mInstLoc = modSvrSql
        End If

        '********************************
        ' AutVerOpe llama a la dll que verifica las versiones
        '********************************
        bolError = ActualizaBDope.AutVerOpe(modstrcnnBDCnt, modstrcnnBDOpe)
        If bolError Then
            Select Case mMet
                Case 0
                    Beep()
                    MessageBox.Show("La versión instalada de su software no puede operar con esta Base de Datos." & Chr(13) & "Instale la versión mas actualizada de software.", "Versión de software no compatible")
                Case 1
                    strMsgLog = "La versión instalada de su software no puede operar con esta Base de Datos"
                    Call Grabar_ErrLog()
            End Select
            Me.Close()
            Exit Sub
        End If


        '########################
        'llamada a la funcion para cargar las opciones ya autorizadas en el SSkey.ini
        Call Autoriza_Opciones()

        ' Type "E" marks an entry; with modCnx = 2 the activity text gets a trailing period, and
        ' only after Registra_seguridad is access marked authorized.
        strTipo = "E"
        If modCnx = 2 Then
            strActividad = "Entrada."
        Else
            strActividad = "Entrada"
        End If
        Registra_seguridad()
        modAccesoAutorizado = True


        ' Genera la fecha de la ultima entrada por si falta capturar ventas o compras
        Call Nombre_Mes()
        ' The month name and last day are computed before Autoriza_botones, and lblNomMes shows
        ' modNomMes.
        Call Calcular_UltDia()
        Call Autoriza_botones()
        lblNomMes.Text = modNomMes


        '*********************************************************************************
        ' Verificación de la versión del Terminal Server y el directorio para la ubicacion
        ' del cliente del Terminal de licencias remotas
        '*********************************************************************************

        strPF = Environment.GetEnvironmentVariable("processor_architecture")
        ' Recomputed the same way as at the start of Load.
        If strPF = "AMD64" Then
            strPF = Environment.GetEnvironmentVariable("programfiles(x86)")
        Else
            strPF = Environment.GetEnvironmentVariable("programfiles")
        End If

        '############################################
        '  Conexión al Archivo PDF de Contabilidad
        '############################################
        Call Conexion_a_Contabilidad()

        '  Instalación y Actualización de trigger de Bitácora
        '  en todos las tablas de todas las Bases de Datos creadas
        Select Case mMet
            Case 0
                ' Character 49 of modVecCom set to "1" skips the audit and hides picAud; otherwise
                ' Auditar runs behind the progress form.
                If Mid(modVecCom, 49, 1) <> "1" Then
                    frmAuditar.Show("Auditando Base de Datos...")
                    Call Auditar()
                    frmAuditar.Close()
                Else
                    picAud.Visible = False
                End If
            Case 1
        End Select


        ' The four folder checks run after the databases are known.
        Call Validar_CarpetaTrfIar()
        Call Crear_carpeta()
        Call Validar_CarpetaPos()
        Call Validar_CarpetaBDrive()

        ' Exhibe versión de software
        strPath = "\Norteva\interfase Argus\"
        strSft = "JalnoLor.Exe"
        ' The version shown comes from the installed JalnoLor.Exe under strPF, not from the running
        ' process.
        strSft = strPF & strPath & strSft

        ' lblVer shows the FileVersion string of that file.
        lblVer.Text = FileVersionInfo.GetVersionInfo(strSft).FileVersion

        ' Lee la ubicación asignada
        Call Leer_LocAsignada()
        ' The location labels show modNumLoc and modNomLoc after Leer_LocAsignada.
        lblNumLoc.Text = modNumLoc
        lblNombreLoc.Text = modNomLoc

        ' Verifica la última version instalada en el Server y en terminal 
        Call Verifica_Version()


        '*********************************************************************
        'Define direcciones de archivos a donde se exportarán los archivos PDF 
        '*********************************************************************
        Select Case modCnx
            ' PDF output goes to a Ventas folder for modAno: modCnx 0 or 2 use the current drive,
            ' e.g. "D:" plus the path, and modCnx 1 uses a UNC share on modNomSvrSql.
            Case 0, 2
                mPathPdf = Mid(CurDir(), 1, 2) & "\NortevaDocs\Ventas\" & modAno & "\"
            Case 1
                mPathPdf = "\\" & modNomSvrSql & "\c\NortevaDocs\Ventas\" & modAno & "\"
        End Select

        ' The BDPdv connection is rebuilt against modSvrSql, which replaces any server read from
        ' InstPdv.txt.
        modstrBDPdv = "BDPdv"
        modstrcnnBDPdv = "Data Source=" & modSvrSql & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=" & modstrBDPdv & ";POOLING=FALSE"
        ' Each mCnx string is a display text in the form "database  -  server".
        mCnxPdv = modstrBDPdv & "  -  " & modSvrSql
        mCnxOpe = modstrBDOpe & "  -  " & modSvrSql
        mCnxCxp = modstrBDCxp & "  -  " & strSvrCxp
        mCnxCnt = modstrBDCnt & "  -  " & strSvrCnt

        ' The title appends 20 spaces, the user key and the user name.
        Me.Text = "Sistema Interfase Pdv - Menú Principal" & StrDup(20, " ") & modClaveUsuarioAcceso & "  " & modNombreUsuarioAcceso

#Region "CODIGO PARA CARGAR PROPIEDADES DEL FORMA"
        ''*********************************************************************************
        ' Propiedades del Formulario
        '*********************************************************************************
        Dim claResizeForma As New claseResizeForm
        ' The form is resized to mWidht and mHeight before it is centered.
        claResizeForma.ResizeForm(Me, mWidht, mHeight)
        Me.CenterToScreen()
#End Region

        '**********************************************************************************

        '             Figuras Globales
#Region "CODIGO PARA INSERTAR IMAGENES"

        ' Each image assignment has its own Try, so a missing logo or icon leaves the default and
        ' the other one still applies.
        Dim claLogoSierra As New claseLogoSierra
        claLogoSierra.clase_ExhibeLogo()

        Try
            picLogoM.Image = claLogoSierra.clase_picLogo2m
        Catch ex As Exception
        End Try
        Try
            Me.Icon = claLogoSierra.clase_icon
        Catch ex As Exception
        End Try
#End Region
        ' mAud is reset to 0.
        mAud = 0
        Select Case mMet
            Case 0
            Case 1
                ' In mode 1 the point-of-sale database is required, and without it the run ends
                ' after logging.
                If PruebaConexion_BDPdv("", "", "") <> "" Then
                    strMsgLog = "No hay conexión a BDPdv"
                    Call Grabar_ErrLog()
                    frmMsgConecSql.Close()
                    modAccesoAutorizado = False
                    Me.Close()
                    Exit Sub
                End If
                Leer_PrmPdv()
                ' On the first day of the first month modAno becomes the previous year, so that
                ' run stays in the prior year's operation database.
                If Today.Day = 1 And Today.Month = 1 Then
                    modAno = (Today().Year - 1).ToString
                End If

                ' An empty operation license or server falls back to the main license and
                ' modSvrSql before BDOpe is rebuilt.
                If strLicOpe = "" Then
                    strLicOpe = modClaveLicencia
                End If

                If strSvrSql = "" Then
                    strSvrSql = modSvrSql
                End If

                modstrBDOpe = "BDOpe_" & strLicOpe & "_" & modAno
                modstrcnnBDOpe = "Data Source=" & strSvrSql & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=" & modstrBDOpe & ";POOLING=FALSE"
                '**********************************************
                '  Lectura del vector de las tareas habilitadas a PDV
                '**********************************************
                Leer_VectorPdv()
                '**********************************************
                ' Abre formulario de Venta + Cta x Cobrar + Cobro
                '**********************************************
                Cursor.Current = Cursors.WaitCursor
                ' mVta is reset to 0 before the sale dialog; a value of 1 afterwards, or flag 148
                ' of strVecPdv, leads to reports and the register dialog.
                mVta = 0
                Dim frmAltInsVtaPdv As New frmIar_AltInsVtaPdv
                frmAltInsVtaPdv.ShowDialog()
                Cursor.Current = Cursors.Default
                If mVta = 1 Or Mid(strVecPdv, 148, 1) = "1" Then
                    Call Generar_Reportes()
                    Exhibe_Emp()
                    '************************************************************
                    ' Abre Formulario para registrar Cdx
                    '************************************************************
                    Cursor.Current = Cursors.WaitCursor
                    Dim frmAltRgcdx As New frmIar_AltRegCdx
                    frmAltRgcdx.ShowDialog()
                    Cursor.Current = Cursors.Default

                    ' Flag 46 of strVecPdv enables the per-company mail pass; Verificar_FechasAnt
                    ' runs on every branch.
                    If Mid(strVecPdv, 46, 1) = "1" Then

                        ' Each field of a davEmp row is read in its own Try. A missing aVec gives
                        ' all-zero flags, and characters 181 to 189 of aVec are the nine report
                        ' flags copied to mMetVec.
                        For intEmp = 0 To davEmp.Count - 1
                            Try
                                Try
                                    strNumEmp = davEmp.Item(intEmp).Item("aCve")
                                Catch ex As Exception
                                    strNumEmp = ""
                                End Try

                                Try
                                    strVecEmp = davEmp.Item(intEmp).Item("aVec")
                                    strVecRep = Mid(strVecEmp, 181, 9)
                                Catch ex As Exception
                                    strVecEmp = StrDup(200, "0")
                                    strVecRep = StrDup(9, "0")
                                End Try

                                mMetVec = strVecRep
                                Try
                                    strEmail1 = davEmp.Item(intEmp).Item("aEmail").trim
                                Catch ex As Exception
                                    strEmail1 = ""
                                End Try
                            Catch ex As Exception
                            End Try
                            ' No envia mensaje si esta en blanco
                            If strEmail1 <> "" Then
                                ' bolInter is cleared before each send; if it is still False after
                                ' Enviar_Email, the failure is logged.
                                bolInter = False
                                modNombreEmpresa = modNombreEmpresa.Trim

                                '  Verifica si hay reportes automáticos para esta empresa

                                If strVecRep <> StrDup(9, "0") Then   ' Si hay reportes programados 

                                    Call Leer_FechaVenta()   ' Revisa si es necesario generar el reporte

                                    '   Puede ser alguno de la venta, del cdx, de compras o de inventario

                                    Call Enviar_Email() ' verifica si el status del correo esta y si es necesario generar 
                                    'el reporte para adjuntar

                                    mMsgEmi = mMsgEmi.Trim

                                    If Not bolInter Then
                                        Beep()
                                        strMensaje = "No se envió correo.  Error en internet - Iar."
                                        strMsgLog = " No se envió correo.  Error en internet - Iar"
                                        Call Grabar_ErrLog()
                                    Else
                                        strMensaje = ""
                                    End If
                                End If
                            End If

                        Next
                        Call Verificar_FechasAnt()
                    Else
                        Call Verificar_FechasAnt()
                    End If

                Else
                    Call Verificar_FechasAnt()
                End If

                ' Mode 1 ends the whole application here, after the dialogs and mails.
                Application.Exit()
        End Select

    End Sub

#End Region

End Class
End Namespace
