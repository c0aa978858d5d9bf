Imports System.Data.SqlClient

Namespace JalnoLor
Public Class claseVersionAutorizada

    Private strPF As String

    Private strCnnBDAut As String
    ''' <summary>
    ''' A single connection object is shared by the connection test, the two server reads and the
    ''' server update. Each of them sets the connection string, opens the connection and then closes
    ''' and disposes it.
    ''' </summary>
    Private cnnBDAut As New SqlConnection
    Private strDatos As String
    Private cmdDatos As New SqlCommand
    Private dapLic As New SqlDataAdapter
    Private cmdLic As New SqlCommand
    Private darLic As SqlDataReader
    Private strLic As String
    Private strVsft As String = "vSft.dat"

    ''' <summary>
    ''' Both tables are indexed by the numeric system code (0 to 99) and filled by Carga_PathSis.
    ''' Codes that are never assigned stay Nothing.
    ''' </summary>
    Private strPathSis2(99) As String
    Private strSis(99) As String
    Private strVerFecPc As String
    Private strVerNumPc As String
    Private strPrg As String
    Private strVerAut As String
    ''' <summary>
    ''' Holds 50 fixed slots of 23 characters each, 1150 characters in all. Within a slot,
    ''' characters 1-2 are the two-digit system number, 3-13 the authorized version and 14-23 the
    ''' authorized date.
    ''' </summary>
    Private strVecAut As String
    Private strVerAutSvr As String
    Private strVerAutPc As String
    Private StrCveLicSie As String
    Private strCveLicPc As String
    Private strNumSis As String
    Private strCve As String
    Private strLicAut As String
    Private strmsgLog As String
    Private strCveLicSieLoc As String
    Private strCveLicPcLoc As String
    Private strActSft As String
    Private strFechaG As String
    Private strVerFecAut As String
    Private datVerAut As Date
    Private datVerAutSvr As Date
    Private datVerAutPc As Date

    Private intSis As Integer
    Private intI As Integer
    ''' <summary>
    ''' Set to True only when Leer_VerAutSvr finds a row for strCve on the server. It chooses
    ''' between the server path and the local-file path in Validar_VersionAut.
    ''' </summary>
    Private BolExisteLicEnSieAut As Boolean
    Private bolCnxOk As Boolean
    Private strSvrSqlCnx As String = "orbisoft-server.example,1433"

    Private strLinea As String

    Private objStreamReader As System.IO.StreamReader
    Private objDesencriptado As Object
    Private objStreamWriter As System.IO.StreamWriter
    Private objEncriptado As Object

    Private FuncCls As New EncDecMD5
    ''' <summary>
    ''' Takes the first two characters of the current directory, the drive such as "C:", and appends
    ''' the docs folder, so the .ver file and the log sit on the drive the program runs from.
    ''' </summary>
    Private strPathDocs As String = Mid(CurDir(), 1, 2) & "\OrbisoftDocs" & "\"

    ''' <summary>
    ''' Decides modAccesoAutorizado for the running system. It prefers the server record and falls
    ''' back to the encrypted local .ver file when there is no connection or no server row. When
    ''' access is granted on the server path, it syncs the local file and server with the installed
    ''' version.
    ''' </summary>
    Public Sub Validar_VersionAut()
        'Para clientes con pólizas de asesoría que actualizan sus software
        '31Julio2021
        modAccesoAutorizado = False 'inicializar
        ' A 64-bit process reports AMD64, and the installed programs are looked up under the x86
        ' Program Files folder in that case.
        strPF = Environment.GetEnvironmentVariable("processor_architecture")
        If strPF = "AMD64" Then
            strPF = Environment.GetEnvironmentVariable("programfiles(x86)")
        Else
            strPF = Environment.GetEnvironmentVariable("programfiles")
        End If
        ' The tables must be loaded and intSis set before Leer_VersionPc, which builds the
        ' executable path from strPF and both tables.
        Carga_PathSis()
        Me.strCnnBDAut = "Data Source=" & strSvrSqlCnx & _
                          ";User ID=sa;" & _
                          "Password=" & modPswSql & _
                          ";Initial Catalog=BDAut"

        bolCnxOk = True
        ' Any error message from the test marks the server as unreachable, and the server read is
        ' then skipped.
        If PruebaConexion_BDAut() <> "" Then
            bolCnxOk = False
        End If

        intSis = Val(modSistema)
        Leer_VersionPc()
        Me.StrCveLicSie = modClaveLicencia
        Me.strCveLicPc = mLicAutPc
        ' Pads the system code to two digits, so code 5 becomes "05" and code 25 stays "25".
        Me.strNumSis = StrDup(2 - Len(intSis.ToString.Trim), "0") & intSis.ToString.Trim
        ' The server key is the server license key, the PC key and the two-digit system number
        ' joined with no separator, so each system has its own row per license and PC.
        Me.strCve = Me.StrCveLicSie + Me.strCveLicPc + Me.strNumSis
        BolExisteLicEnSieAut = False
        If bolCnxOk Then
            Leer_VerAutSvr()
        End If
        ' The local file name is the server license key and the PC key joined by an underscore,
        ' with a .ver extension.
        strLicAut = StrCveLicSie & "_" & Me.strCveLicPc & ".ver"
        If Not System.IO.File.Exists(strPathDocs & Me.strLicAut) Then
            ' A missing file is created with an all-zero vector whose slots are numbered 1 to 50.
            ' Every system's authorized version is therefore zeros until it is filled.
            strVecAut = StrDup(50 * 23, "0")
            Asignar_Sistemas()
            strLinea = StrCveLicSie & Me.strCveLicPc & Me.strVecAut
            Grabar_VerAutLoc()
        End If
        If BolExisteLicEnSieAut Then
            Verificar_Poliza()
            ' A policy flag of "1" grants access whatever version is installed.
            If Me.strActSft = "1" Then
                modAccesoAutorizado = True
            Else
                ' At this point strVerAut holds the version read from the server row. The
                ' comparison is an ordinary string comparison.
                If Me.strVerNumPc <= Me.strVerAut Then
                    modAccesoAutorizado = True
                Else
                    modAccesoAutorizado = False
                    Mensaje_NoAutorizado2()
                End If
            End If
        Else
            Leer_AutLoc()
            ' Both keys stored in the local file must match the current ones. If the server key
            ' matches but the PC key does not, no branch runs, and access stays False with no
            ' message shown.
            If Me.strCveLicSieLoc = Me.StrCveLicSie Then
                If Me.strCveLicPcLoc = Me.strCveLicPc Then
                    Try
                        ' Slot offsets for intSis = 3: 23*2 = 46, so the version is taken from
                        ' characters 49-59 and the date from 60-69. Mid returns an empty string
                        ' rather than failing when the vector is shorter.
                        strVerAut = Mid(strVecAut, 23 * (intSis - 1) + 3, 11)
                    Catch ex As Exception
                        strVerAut = ""
                    End Try
                    strVerAutPc = strVerAut
                    Try
                        ' An empty or invalid date text fails the conversion and is replaced by
                        ' today's date.
                        datVerAut = Mid(strVecAut, 23 * (intSis - 1) + 14, 10)
                    Catch ex As Exception
                        datVerAut = Today
                    End Try
                    datVerAutPc = datVerAut
                    If Me.strVerNumPc <= Me.strVerAutPc Then
                        modAccesoAutorizado = True
                    Else
                        modAccesoAutorizado = False
                        Mensaje_NoAutorizado3()
                    End If
                End If
            Else
                modAccesoAutorizado = False
                Mensaje_NoAutorizado3()
            End If
        End If
        If modAccesoAutorizado Then
            If BolExisteLicEnSieAut Then
                ' Reloads the vector from the local file, which may have just been created, so the
                ' stored slot can be compared with the installed version.
                Leer_AutLoc()
                Try
                    strVerAut = Mid(strVecAut, 23 * (intSis - 1) + 3, 11)
                Catch ex As Exception
                    strVerAut = ""
                End Try

                Try
                    datVerAut = Mid(strVecAut, 23 * (intSis - 1) + 14, 10)
                Catch ex As Exception
                    datVerAut = Today
                End Try

                strVerFecAut = datVerAut.ToShortDateString
                ' The local slot is rewritten when the installed version or its file date differs
                ' from what is stored.
                If Me.strVerNumPc <> strVerAut Then
                    Actualizar_LicLocal()
                Else
                    If Me.strVerFecPc <> strVerFecAut Then
                        Actualizar_LicLocal()
                    End If
                End If
                If Me.strVerNumPc > strVerAut Then
                    Actualizar_LicLocal()
                End If
                ' The server is only moved forward, when the installed version compares greater
                ' than the server's version.
                If Me.strVerNumPc > strVerAutSvr Then
                    Actualizar_LicEnSvrSierra()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Overwrites only this system's slot in place; Mid assignment never changes the vector's
    ''' length. It then re-encrypts the whole line, keys included, over the local file.
    ''' </summary>
    Private Sub Actualizar_LicLocal()
        Mid(strVecAut, 23 * (intSis - 1) + 3, 11) = strVerNumPc
        Mid(strVecAut, 23 * (intSis - 1) + 14, 10) = strVerFecPc
        strLinea = StrCveLicSie & Me.strCveLicPc & Me.strVecAut
        Grabar_VerAutLoc()
    End Sub

    Private Sub Actualizar_LicEnSvrSierra()
        cnnBDAut.ConnectionString = Me.strCnnBDAut
        cnnBDAut.Open()
        ' Parses the installed file's short date with the current culture and reformats it, so 5
        ' March 2021 becomes "20210305".
        strFechaG = Format(CDate(strVerFecPc), "yyyyMMdd").ToString
        strLic = "UPDATE AutAut " & _
                 "SET AutAut_VerAut = @VerAut" & _
                 " ,AutAut_FecAut = @FecAut" & _
                 " WHERE AutAut_Cve = @Cve"
        ' Only the adapter's update command is assigned here; the statement actually runs through
        ' cmdDatos.
        dapLic.UpdateCommand = New SqlClient.SqlCommand(strLic, Me.cnnBDAut)
        strDatos = strLic
        Try
            cmdDatos = New SqlClient.SqlCommand(strDatos, Me.cnnBDAut)
            cmdDatos.Parameters.AddWithValue("@VerAut", PreparaStr(Me.strVerNumPc))
            cmdDatos.Parameters.AddWithValue("@FecAut", PreparaStr(Me.strFechaG))
            cmdDatos.Parameters.AddWithValue("@Cve", PreparaStr(strCve))
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
        Finally
            cmdDatos.Dispose()
        End Try
        cnnBDAut.Close()
        cnnBDAut.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the file version and last write date of the executable for intSis. These are the
    ''' installed values compared against every authorized value.
    ''' </summary>
    Private Sub Leer_VersionPc()
        strPrg = strPF & strPathSis2(intSis) & "\" & strSis(intSis)
        Dim fecPrg As New IO.FileInfo(strPrg)
        strVerNumPc = FileVersionInfo.GetVersionInfo(strPrg).FileVersion
        strVerFecPc = fecPrg.LastWriteTime.ToShortDateString
    End Sub

    ''' <summary>
    ''' Resets the server values to empty and today before the query, so they keep those defaults
    ''' when the read fails or finds no row.
    ''' </summary>
    Private Sub Leer_VerAutSvr()
        Me.strVerAutSvr = ""
        datVerAut = Today.Date
        strVerAut = ""
        datVerAutSvr = Today
        BolExisteLicEnSieAut = False
        Try
            cnnBDAut.ConnectionString = strCnnBDAut
            cnnBDAut.Open()
            strLic = "SELECT * FROM AutAut " & _
                           "WHERE AutAut_Cve = @Cve"
            cmdLic = New SqlClient.SqlCommand(strLic, cnnBDAut)
            cmdLic.Parameters.AddWithValue("@Cve", PreparaStr(Me.strCve))
            dapLic.SelectCommand = New SqlClient.SqlCommand(strLic, cnnBDAut)
            darLic = cmdLic.ExecuteReader
            ' The query uses SELECT *, so the column positions 6 (version) and 7 (date) depend on
            ' the table's column order.
            If darLic.HasRows AndAlso darLic.Read Then
                Try
                    strVerAut = darLic.GetString(6).Trim
                Catch ex As Exception
                    strVerAut = ""
                End Try
                Me.strVerAutSvr = strVerAut
                Try
                    datVerAut = darLic.GetDateTime(7)
                Catch ex As Exception
                    datVerAut = Today.Date
                End Try
                datVerAutSvr = datVerAut
                BolExisteLicEnSieAut = True
            End If
        Catch ex As Exception
        Finally
            cmdLic.Dispose()
            dapLic.Dispose()
            darLic.Close()
            Me.cnnBDAut.Close()
            Me.cnnBDAut.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Looks up the license row for the server key and PC key, without the system number, and reads
    ''' the policy flag. The flag stays "0" on any failure or when there is no row.
    ''' </summary>
    Private Sub Verificar_Poliza()
        strActSft = "0"
        Try
            cnnBDAut.ConnectionString = Me.strCnnBDAut
            cnnBDAut.Open()
            strLic = "SELECT * FROM AutLicencias " & _
                           "WHERE AutLicencias_Cve = @Cve"
            cmdLic = New SqlClient.SqlCommand(strLic, Me.cnnBDAut)
            cmdLic.Parameters.AddWithValue("@Cve", PreparaStr(Me.StrCveLicSie + Me.strCveLicPc))
            dapLic.SelectCommand = New SqlClient.SqlCommand(strLic, Me.cnnBDAut)
            darLic = cmdLic.ExecuteReader
            If darLic.HasRows AndAlso darLic.Read Then
                Try
                    ' Column 33 is read by position, so it relies on the table's column order.
                    strActSft = darLic.GetString(33).Trim
                Catch ex As Exception
                    strActSft = "0"
                End Try
            End If
        Catch ex As Exception
        Finally
            cmdLic.Dispose()
            dapLic.Dispose()
            darLic.Close()
            cnnBDAut.Close()
            cnnBDAut.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Decrypts the single line of the .ver file. Characters 1-6 are the server license key, 7-12
    ''' the PC key, and the rest is the slot vector. Any read or decrypt error leaves the previous
    ''' field values untouched.
    ''' </summary>
    Private Sub Leer_AutLoc()
        'Leer_AutLoc
        Try
            objStreamReader = New System.IO.StreamReader(strPathDocs + strLicAut)
            strLinea = objStreamReader.ReadLine()
            objDesencriptado = FuncCls.DecryptPassword(strLinea)
            strLinea = objDesencriptado.ToString
            Me.strCveLicSieLoc = Mid(strLinea, 1, 6)
            Me.strCveLicPcLoc = Mid(strLinea, 7, 6)
            Me.strVecAut = Mid(strLinea, 13, 1150).Trim
            objStreamReader.Close()
        Catch ex As Exception
            If objStreamReader IsNot Nothing Then
                objStreamReader.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Encrypts strLinea and overwrites the local file with it. Append is False, so only one line
    ''' is ever kept.
    ''' </summary>
    Private Sub Grabar_VerAutLoc()
        Try
            objStreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strPathDocs + strLicAut, False)
            strLinea = Me.strLinea
            objEncriptado = FuncCls.EncryptPassword(strLinea)
            objStreamWriter.WriteLine(objEncriptado.ToString)
            objStreamWriter.Close()
        Catch ex As Exception
            If objStreamWriter IsNot Nothing Then
                objStreamWriter.Close()
            End If
        End Try
    End Sub

    Private Sub Asignar_Sistemas()
        For intI = 1 To 50
            ' Writes the two-digit number into the first two characters of each slot, for example
            ' 7 becomes "07" at positions 139-140.
            Mid(strVecAut, 23 * (intI - 1) + 1, 2) = StrDup(2 - Len(intI.ToString.Trim), "0") & intI.ToString.Trim
        Next
    End Sub

    ''' <summary>
    ''' mMet selects the output: 0 shows a message box, 1 appends to the log, and any other value
    ''' reports nothing. It is used when the server record rejects the installed version.
    ''' </summary>
    Private Sub Mensaje_NoAutorizado2()
        '31Julio2021
        Select Case mMet
            Case 0
                Beep()
                MessageBox.Show("Esta versión de software no está autorizada." & vbCr & _
                                "Fue instalada sin autorización" & vbCr & vbCr & _
                                Me.strVerNumPc & "  " & Me.strVerFecPc & "  Versión instalada" & vbCr & _
                                Me.strVerAut & "  " & Me.datVerAut.ToShortDateString & "  Versión autorizada" & vbCr & vbCr & _
                                "NOTA: Debe desinstalar esta versión e instalar su versión autorizada." & vbCr & vbCr & _
                                "*** Actualizaciones disponibles, sólo para clientes con póliza ***" & vbCr & vbCr & _
                                "Pregunte por nuestra póliza de asesoría, incluye: " & vbCr & _
                                "1. Asesoría y capacitación requerida," & vbCr & _
                                "2. Actualizaciones al software Net," & vbCr & _
                                "3. Cambios de licencia Net." & vbCr & vbCr & _
                                "Comuníquese a Orbisoft...", _
                                                            "Versión de software no autorizada...", _
                                                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Case 1
                Me.strmsgLog = "Versión de software no está autorizada.  Instalada " & Me.strVerNumPc & _
                                 "  _  Autorizada " & Me.strVerAut
                Grabar_ErrLog()
        End Select
    End Sub

    ''' <summary>
    ''' The same two outputs as Mensaje_NoAutorizado2. It is used on the local-file path, whose
    ''' message also mentions a missing connection or license.
    ''' </summary>
    Private Sub Mensaje_NoAutorizado3()
        'Agosto 2020
        Select Case mMet
            Case 0
                Beep()
                MessageBox.Show("No tiene internet. No existe su licencia, o  " & vbCr & _
                                "ésta versión fue instalada sin autorización." & vbCr & vbCr & _
                                Me.strVerNumPc & "  " & Me.strVerFecPc & "  Versión instalada" & vbCr & _
                                Me.strVerAut & "  " & Me.datVerAut.ToShortDateString & "  Versión autorizada" & vbCr & vbCr & _
                                "NOTA: Debe desinstalar esta versión e instalar su versión autorizada." & vbCr & vbCr & _
                                "*** Actualizaciones disponibles, sólo para clientes con póliza ***" & vbCr & vbCr & _
                                "Pregunte por nuestra póliza de asesoría, incluye: " & vbCr & _
                                "1. Asesoría y capacitación requerida," & vbCr & _
                                "2. Actualizaciones al software Net," & vbCr & _
                                "3. Cambios de licencia Net." & vbCr & vbCr & _
                                "Comuníquese a Orbisoft...", _
                                "Versión de software no autorizada...", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Case 1
                Me.strmsgLog = "Versión de software no está autorizada.  Instalada " & Me.strVerNumPc & _
                                 "  _  Autorizada " & Me.strVerAut
                Grabar_ErrLog()
        End Select
    End Sub

    ''' <summary>
    ''' Maps each system code to its install folder under Program Files and to its executable name.
    ''' Leer_VersionPc joins the two, so a code whose entries are missing from both tables gives no
    ''' usable path.
    ''' </summary>
    Private Sub Carga_PathSis()
        '31Julio2021
        strPathSis2(25) = "\Orbisoft\Ventas Pos"
        strPathSis2(17) = "\Orbisoft\Análisis de Ventas"
        strPathSis2(18) = "\Orbisoft\Cliente Frecuente"
        strPathSis2(28) = "\Orbisoft\Certificados"
        strPathSis2(20) = "\Orbisoft\Facturación Rfc"
        strPathSis2(27) = "\Orbisoft\Comunicación Remota"
        strPathSis2(21) = "\Orbisoft\Clubes Sociales y Deportivos"
        strPathSis2(10) = "\Orbisoft\Brazaletes"
        strPathSis2(30) = "\Orbisoft\Auditoria de Ventas"
        strPathSis2(11) = "\Orbisoft\Costos"
        strPathSis2(14) = "\Orbisoft\Inventarios"
        strPathSis2(12) = "\Orbisoft\Compras"
        strPathSis2(15) = "\Orbisoft\interfase Argus"
        strPathSis2(23) = "\Orbisoft\Análisis de Rendimiento"
        strPathSis2(22) = "\Orbisoft\Programación de Producción"
        strPathSis2(13) = "\Orbisoft\Ordenes de Compra"
        strPathSis2(19) = "\Orbisoft\Facturación"
        strPathSis2(16) = "\Orbisoft\Presupuestos"
        strPathSis2(29) = "\Orbisoft\Auditoria de Operación"
        strPathSis2(81) = "\Orbisoft\Administrador Orbisoft"
        strPathSis2(1) = "\Orbisoft\Contabilidad"
        strPathSis2(2) = "\Orbisoft\Cheques Póliza"
        strPathSis2(3) = "\Orbisoft\Cuentas por Cobrar"
        strPathSis2(4) = "\Orbisoft\Cuentas por Pagar"
        strPathSis2(5) = "\Orbisoft\Conciliación Bancaria"
        strPathSis2(24) = "\Orbisoft\Identificación de Depósitos"
        strPathSis2(6) = "\Orbisoft\Nomina"
        strPathSis2(8) = "\Orbisoft\Activos Fijos"
        strPathSis2(9) = "\Orbisoft\Análisis Financiero"
        strPathSis2(7) = "\Orbisoft\Entradas y Salidas"
        strPathSis2(26) = "\Orbisoft\Seguridad"
        strPathSis2(31) = "\Orbisoft\Respaldos"
        strPathSis2(32) = "\Orbisoft\Control de Servicios"
        strPathSis2(33) = "\Orbisoft\Diot"
        strPathSis2(36) = "\Orbisoft\Identificación de depósitos"
        strPathSis2(37) = "\Orbisoft\Asesoria Telefónica"
        strPathSis2(38) = "\Orbisoft\Ventas"
        strPathSis2(39) = "\Orbisoft\Solicitud de Licencias"
        strPathSis2(40) = "\Orbisoft\Solicitud Modificación al Software"

        strSis(25) = "SiePosN.exe"
        strSis(17) = "SieAnv.exe"
        strSis(18) = "SieVip.exe"
        strSis(28) = "SieCer.exe"
        strSis(20) = "SieRfc.exe"
        strSis(27) = "SieCnr.exe"
        strSis(21) = "SieCsd.exe"
        strSis(10) = "SieBra.exe"
        strSis(30) = "SieAvt.exe"
        strSis(11) = "SiePru.exe"
        strSis(14) = "SieInv.exe"
        strSis(12) = "SieCom.exe"
        strSis(15) = "JalnoLor.exe"
        strSis(23) = "SieAnr.exe"
        strSis(22) = "SiePdp.exe"
        strSis(13) = "SieOrd.exe"
        strSis(19) = "SieFac.exe"
        strSis(16) = "SiePre.exe"
        strSis(29) = "SieAud.exe"
        strSis(81) = "SieSis.exe"
        strSis(1) = "SieCnt.exe"
        strSis(2) = "SieChp.exe"
        strSis(3) = "SieCxc.exe"
        strSis(4) = "SieCxp.exe"
        strSis(5) = "SieCba.exe"
        strSis(24) = "SieIde.exe"
        strSis(6) = "SieNom.exe"
        strSis(8) = "SieAct.exe"
        strSis(9) = "SieAnf.exe"
        strSis(7) = "SieEys.exe"
        strSis(26) = "SieSeg.exe"
        strSis(31) = "SieBak.exe"
        strSis(32) = "SiePol.exe"
        strSis(33) = "SieDot.exe"
        strSis(37) = "SieTel.exe"
        strSis(38) = "SieVen.exe"
        strSis(39) = "SieLic.exe"
        strSis(40) = "SiePol.exe"
    End Sub

    ''' <summary>
    ''' Blank or whitespace-only values are sent to SQL as DBNull; any other value is trimmed first.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As Object
        If strValor.Trim = "" Then
            Return DBNull.Value
        End If
        Return strValor.Trim
    End Function

    ''' <summary>
    ''' Returns an empty string on success or the exception message on failure. The optional
    ''' parameters are not used.
    ''' </summary>
    Public Function PruebaConexion_BDAut( _
    Optional ByVal UserName As String = "", _
    Optional ByVal Password As String = "", _
    Optional ByVal DataSource As String = "") As String
        ' An already open connection is reported as successful without a new attempt.
        If cnnBDAut.State <> ConnectionState.Open Then
            Try
                cnnBDAut.ConnectionString = Me.strCnnBDAut
                cnnBDAut.Open()
                Return ""
            Catch x As Exception
                Return x.Message
            Finally
                cnnBDAut.Close()
                cnnBDAut.Dispose()
            End Try
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Appends one line to a log file on the current drive, prefixed with the current time in upper
    ''' case, for example "05-MAR-2021  14:30:00  ".
    ''' </summary>
    Private Sub Grabar_ErrLog()
        Dim Archivo As System.IO.StreamWriter
        Archivo = My.Computer.FileSystem.OpenTextFileWriter( _
                                    Mid(CurDir(), 1, 2) & "\OrbisoftDocs\Pdv\Bitacora_Iar.log", True)
        Archivo.WriteLine((Format(Now, "dd-MMM-yyyy  HH:mm:ss  ").ToUpper & Me.strmsgLog), False)
        Archivo.Close()
    End Sub

End Class
End Namespace
