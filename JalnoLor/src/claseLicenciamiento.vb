Namespace JalnoLor
''' <summary>
''' Checks a license key: it reads encrypted one-line key files, cuts each decrypted line into
''' fixed-width fields, and compares those fields with values the caller supplies. Many results are
''' stored in module-level variables (the mod* and m* names) rather than returned. The outcome of
''' Autoriza_Licencia is exposed through bolAutorizaLicencia, and ExhibeMensaje reports it either in
''' a dialog or in a log file.
''' </summary>
Public Class claseLicenciamiento
    Private strRegistroLicencia As New RegistroLicencia
    Private strLicencia As String
    Private strClaveLicencia As String
    Private strNombreFiscal As String
    Private strCodigo As String
    Private strLicenciaTe As String
    Private strNombreFiscalTe As String
    Private strCodigoTe As String
    Private bolAutLicencia As Boolean
    Private intLongReg As Integer = 1024

    Private intMensaje As Integer
    Private intDias As Integer

    ''' <summary>
    ''' The SS-suffixed fields hold the fields parsed from the decrypted SS key line by
    ''' Leer_LicenciaSS, and Valida_Acceso compares against them.
    ''' </summary>
    Private strLicenciaSS As String
    Private strNombreFiscalSS As String
    Private strCodigoSS As String
    Private strClaveSS As String
    Private strAutorizacionesSS As String
    Private strStatusPruebaSS As String
    Private strFechaPruebaSS As String
    Private strNumAutSS As String
    Private strNumStaSS As String
    Private strRemAutSS As String
    Private datFechaSS As Date

    ''' <summary>
    ''' These are the working fields for decoding the base-40 key into the expiry date; they pass
    ''' data between Calcula_FechaVigencia and Calcula_Base10.
    ''' </summary>
    Private strBase10 As String
    Private strBase40 As String
    Private strBase40F As String
    Private dblBase10 As Double
    Private dblE1 As Double
    Private dblE2 As Double
    Private dblE3 As Double
    Private dblE4 As Double
    Private bolErrorLicencia As Boolean

    Private bolErrorAutoriza As Boolean
    Private intDiasPrueba As Integer
    Private intSistema As Integer
    Private intNumAut As Integer
    Private intNumSta As Integer
    Private intI As Integer
    Private strNumAut As String
    Private strNumSta As String
    Private strFechaPrueba As String
    Private strMsgLog As String
    Private DatFechaPrueba As Date
    ''' <summary>
    ''' intNum and intMax are inputs and strBin is the output of Convierte_Decimal_a_Binario;
    ''' callers set the inputs before each call and read strBin afterwards.
    ''' </summary>
    Private intK As Long
    Private intNum As Long
    Private intMax As Long
    Private strBin As String
    ''' <summary>
    ''' strValid is the check string taken from offset 716 of the key line. Slices of it are
    ''' compared with bit strings of other fields, and interleaved characters of it rebuild the key
    ''' and the code.
    ''' </summary>
    Private strValid As String

    Private strFue As String
    Private strRegistro As String
    Private strServidor As String
    Private bolErrorLicPc As Boolean
    Private RegLicPc As New RegistroLicPc
    Private RegSvr As New RegistroServidor
    ''' <summary>
    ''' Mid(CurDir, 1, 2) keeps only the drive of the current directory, for example "C:", so the
    ''' path becomes C:\WinLic\LicSvr.key on that drive. The path is evaluated once, when the
    ''' instance is created.
    ''' </summary>
    Private strSvr As String = Mid(CurDir, 1, 2) & "\WinLic\LicSvr.key"

    Private strPathLicSie As String = Mid(CurDir, 1, 2) & "\WinLic\SS000000.key"


    '------------- Method Wrappers ------------------------
    ' Properties

    Public ReadOnly Property bolAutorizaLicencia() As Boolean
        Get
            ' This stays False until Autoriza_Licencia has run, and afterwards it holds the
            ' outcome of the latest call.
            bolAutorizaLicencia = bolAutLicencia
        End Get
    End Property

    ''' <summary>
    ''' ClaveLicencia, NombreFiscal and Codigo must be set before Autoriza_Licencia, because that
    ''' method copies them into the Te fields at its start.
    ''' </summary>
    Public WriteOnly Property ClaveLicencia() As String
        Set(ByVal Value As String)
            strClaveLicencia = Value
        End Set
    End Property
    Public WriteOnly Property NombreFiscal() As String
        Set(ByVal Value As String)
            strNombreFiscal = Value
        End Set
    End Property
    Public WriteOnly Property Codigo() As String
        Set(ByVal Value As String)
            strCodigo = Value
        End Set
    End Property
    Public WriteOnly Property Sistema() As String
        Set(ByVal Value As String)
            ' The string is converted implicitly to Integer, and Valida_Acceso uses it as a
            ' 1-based position into the per-system flag strings. For example, a value of 3 reads
            ' the third flag.
            intSistema = Value
        End Set
    End Property
    ' Write Property
    Public WriteOnly Property NombreServer() As String
        Set(ByVal Value As String)
            strServidor = Value
        End Set
    End Property

    ' -------------- Acessors --------------------

    ' Read property for error on Licencia Pc
    Public ReadOnly Property bolLicPc() As Boolean
        Get
            bolLicPc = bolErrorLicPc
        End Get
    End Property

    ' Read property para validar servidor
    Public ReadOnly Property bolValidaSvr() As Boolean
        Get
            ' BolErrorSvr is declared As String further down, so its value is converted to Boolean
            ' when this property is read.
            bolValidaSvr = BolErrorSvr
        End Get
    End Property

    ' ------------ Methods ----------------------------
    Private Sub Leer_LicenciaSS()

        ' This reads a fixed file name, SS000000.key, from WinLic on the current drive.
        ' strLicencia is reused here to hold the path.
        strLicencia = Mid(CurDir(), 1, 2) & "\WinLic\SS000000.key"

        Try

            ' Only the first line of the file is read, and it is decrypted in full before any
            ' fields are cut from it.
            objStreamReader = New System.IO.StreamReader(strLicencia)
            strLinea = objStreamReader.ReadLine

            objDesencriptado = FuncCls.DecryptPassword(strLinea)
            strLinea = objDesencriptado.ToString

            ' The fixed layout is: 1-6 license, 7-86 fiscal name, 87-94 code, 95-102 base-40 key,
            ' 103-152 authorization flags, 153-202 trial flags, 203-702 trial dates (10 characters
            ' per system), 703-704 authorization count, 705-706 trial count, 707-709 remaining
            ' authorizations, 710-715 PC license, 716-809 check string. A short line yields
            ' shorter or empty fields, not an exception.
            strLicenciaSS = Mid$(strLinea, 1, 6).Trim
            strNombreFiscalSS = Mid$(strLinea, 7, 80).Trim
            strCodigoSS = Mid$(strLinea, 87, 8).Trim
            strClaveSS = Mid$(strLinea, 95, 8).Trim
            strAutorizacionesSS = Mid$(strLinea, 103, 50).Trim
            strStatusPruebaSS = Mid$(strLinea, 153, 50).Trim
            strFechaPruebaSS = Mid$(strLinea, 203, 500).Trim
            strNumAutSS = Mid$(strLinea, 703, 2).Trim
            strNumStaSS = Mid$(strLinea, 705, 2).Trim
            strRemAutSS = Mid$(strLinea, 707, 3).Trim
            mLicAutPc = Mid$(strLinea, 710, 6).Trim
            strValid = Mid$(strLinea, 716, 94).Trim

            objStreamReader.Close()
            bolErrorLicencia = False

        Catch ex As Exception
            ' Any failure, such as a missing file or a decryption error, sets this flag, and
            ' Autoriza_Licencia then denies access without running Valida_Acceso.
            bolErrorLicencia = True

        End Try

    End Sub

    Public Sub Leer_LicenciaPc()
        Dim ex As Exception

        ' 0=Local, 1=Compartido,2=Remoto, 3=VPN
        Select Case modCnx
            Case 0
                strFue = Mid(CurDir(), 1, 2) & "\WinLic\LicPc.key"
            Case 1
                ' In shared mode the file is read over a UNC path to the server name that
                ' Leer_servidor derives, so Leer_servidor must run first or the path has an empty
                ' host.
                strFue = "\\" & modNomSvrSql & "\c\WinLic\LicPc.key"
            Case 2
                strFue = Mid(CurDir(), 1, 2) & "\WinLic\LicPc.key"
            Case Else
                strFue = Mid(CurDir(), 1, 2) & "\WinLic\LicPc.key"
        End Select

        Try

            objStreamReader = New System.IO.StreamReader(strFue)

            ' se lee el registro
            strLinea = objStreamReader.ReadLine

            objDesencriptado = FuncCls.DecryptPassword(strLinea)
            strLinea = objDesencriptado.ToString

            ' Only the first six characters of the decrypted line are kept, as the PC license
            ' number.
            mLicPc = Mid(strLinea, 1, 6).Trim()

            objStreamReader.Close()
            bolErrorLicPc = False

        Catch ex
            ' The failure is logged, and callers can detect it through the bolLicPc property.
            strMsgLog = "Error al leer licencia sskey"
            Grabar_ErrLog()
            bolErrorLicPc = True
        End Try

    End Sub

    Public Sub Leer_servidor()

        ' The globals are cleared first, so that a failed read leaves them empty instead of
        ' holding values from an earlier read.
        modSvrSql = ""
        modPswSql = ""
        modAccBD = ""
        modAccBD2 = ""
        modNomSvrSql = ""
        Try

            objStreamReader = New System.IO.StreamReader(strSvr)
            strLinea = objStreamReader.ReadLine
            objDesencriptado = FuncCls.DecryptPassword(strLinea)
            strLinea = objDesencriptado.ToString

            ' The layout is: 1-50 server, 51-58 password, 59-64 and 65-70 two six-character access
            ' fields.
            modSvrSql = Mid$(strLinea, 1, 50).Trim()
            modPswSql = Mid$(strLinea, 51, 8).Trim()
            modPswSql = mPswSql
            modAccBD = Mid$(strLinea, 59, 6).Trim()
            modAccBD2 = Mid$(strLinea, 65, 6).Trim()
            modNomSvrSql = modSvrSql
            ' This cuts the server name at the first backslash, so "HOST\INSTANCE" becomes "HOST"
            ' while a name without a backslash is kept whole. Leer_LicenciaPc uses the result as
            ' the UNC host.
            For intI = 1 To Len(modNomSvrSql)
                If Mid$(modNomSvrSql, intI, 1) = "\" Then
                    modNomSvrSql = Mid$(modNomSvrSql, 1, intI - 1)
                    Exit For
                End If
            Next

            ' mErrorLeerSvr is the only success or failure signal from this method.
            mErrorLeerSvr = False


            ' Cerrando el archivo de lectura
            objStreamReader.Close()

        Catch ex As Exception
            mErrorLeerSvr = True

            If objStreamReader IsNot Nothing Then objStreamReader.Close()
        End Try

    End Sub
    Public Sub Leer_LicenciaTemporal()

        Try

            ' This reads the same fixed SS000000.key file as Leer_LicenciaSS, but publishes only
            ' the first three fields to module globals. Leer_Licencia_SSkey later builds its file
            ' name from modClaveLicencia.
            objStreamReader = New System.IO.StreamReader(strPathLicSie)
            strLinea = objStreamReader.ReadLine

            objDesencriptado = FuncCls.DecryptPassword(strLinea)
            strLinea = objDesencriptado.ToString

            modClaveLicencia = Mid$(strLinea, 1, 6).Trim
            modNombreEmpresa = Mid$(strLinea, 7, 80).Trim
            modCodigo = Mid$(strLinea, 87, 8).Trim

            objStreamReader.Close()

        Catch ex As Exception
            strMsgLog = "Error al leer licencia temporal"
            ' A failure is only logged and sets no flag, so the three globals keep whatever values
            ' they held before.
            Grabar_ErrLog()

        End Try

    End Sub

    Public Sub Leer_Licencia_SSkey()

        strClaveLicencia = modClaveLicencia

        ' The file name is built from the license key. For example, a key of "000123" gives
        ' modPathLics & "\SS000123.key".
        strLicencia = modPathLics & "\SS" & strClaveLicencia & ".key"
        Try
            objStreamReader = New System.IO.StreamReader(strLicencia)
            strLinea = objStreamReader.ReadLine

            objDesencriptado = FuncCls.DecryptPassword(strLinea)
            strLinea = objDesencriptado.ToString
            strLicenciaSS = Mid$(strLinea, 1, 6).Trim
            strNombreFiscalSS = Mid$(strLinea, 7, 80).Trim
            strCodigoSS = Mid$(strLinea, 87, 8).Trim
            strClaveSS = Mid$(strLinea, 95, 8).Trim
            strAutorizacionesSS = Mid$(strLinea, 103, 50).Trim
            strStatusPruebaSS = Mid$(strLinea, 153, 50).Trim
            strFechaPruebaSS = Mid$(strLinea, 203, 500).Trim
            strNumeroAutSS = Mid$(strLinea, 703, 2).Trim
            strNumeroStaSS = Mid$(strLinea, 705, 2).Trim
            ' This uses the same layout as Leer_LicenciaSS, but also copies fields into module
            ' globals. Positions 707-709 go to modCnr here, and the counts go to strNumeroAutSS
            ' and strNumeroStaSS.
            mLicAutPc = Mid$(strLinea, 710, 6).Trim
            modLicPc = Mid$(strLinea, 710, 6).Trim
            modAutorizaciones = Mid$(strLinea, 103, 50).Trim
            modAutorizacionesDemo = Mid$(strLinea, 153, 50).Trim
            modCnr = Mid$(strLinea, 707, 3).Trim

            mCod = Mid$(strLinea, 87, 8).Trim
            mCve = Mid$(strLinea, 95, 8).Trim

            objStreamReader.Close()

            ' mExisteLicSs tells callers whether a per-license key file was found and parsed.
            mExisteLicSs = True
        Catch ex As Exception
            mExisteLicSs = False
            strMsgLog = "Error al leer licencia SS" & strClaveLicencia & ".key"
            Grabar_ErrLog()
        End Try

    End Sub

    Public Sub Autoriza_Licencia()

        ' The caller's values are copied into the Te fields before the file is read, and
        ' Valida_Acceso compares these copies with the file contents.
        strLicenciaTe = strClaveLicencia
        strNombreFiscalTe = strNombreFiscal
        strCodigoTe = strCodigo

        ' Leer el registro de licencia

        Leer_LicenciaSS()

        If bolErrorLicencia = False Then

            '-----------------------------------------------------
            ' Se valida que sea la misma licencia y que el tiempo
            ' de prueba o autorización todavía esté vigente
            '-----------------------------------------------------

            Valida_Acceso()

        Else
            bolAutLicencia = False
        End If

    End Sub

    ''' <summary>
    ''' The check order matters: counts and the expiry date are derived first, then identity checks,
    ''' then the trial or authorized branch for the system at position intSistema. Every denial sets
    ''' bolAutLicencia to False and exits.
    ''' </summary>
    Private Sub Valida_Acceso()


        ' This must run first, because strNumAut and strNumSta feed the count check below, and
        ' Calcula_FechaVigencia sets datFechaSS for the authorized branch.
        Calcula_NumeroAutSta()

        strBase40 = strClaveSS
        Calcula_FechaVigencia()

        '------------------
        ' Si se trata del numero de autorizaciones y sta or sistemas 
        ' Debe de ser autorizada la licencia
        '------------------
        If strNumStaSS <> strNumSta And strNumAutSS = strNumAut Then
            ' The stored trial count must equal the count recomputed from the flags whenever the
            ' authorization counts agree. For example, trial flags "0110" sum to "02", so a stored
            ' "03" denies access with message 8.
            intMensaje = 8
            ExhibeMensaje()
            bolAutLicencia = False
            Exit Sub
        End If


        ' The fiscal name is compared after trimming both sides, while the code below is compared
        ' as given.
        If Trim(strNombreFiscalTe) <> Trim(strNombreFiscalSS) Then
            intMensaje = 8
            ExhibeMensaje()
            bolAutLicencia = False
            Exit Sub
        End If

        If strCodigoTe <> strCodigoSS Then
            intMensaje = 8
            ExhibeMensaje()
            bolAutLicencia = False
            Exit Sub
        End If

        ' The trial branch is chosen when the flag at position intSistema in the trial-status
        ' string is 1. A trial takes precedence over the authorization flag.
        If Mid(strStatusPruebaSS, intSistema, 1) = 1 Then

            ' Each system has a 10-character date slot. For system 3 the slot starts at (3-1)*10+1
            ' = 21; day, month and year are read from offsets 1-2, 4-5 and 7-10.
            strFechaPrueba = Mid(strFechaPruebaSS, (intSistema - 1) * 10 + 1, 10)

            DatFechaPrueba = DateSerial(Val(Mid(strFechaPrueba, 7, 4)), Val(Mid(strFechaPrueba, 4, 2)), Val(Mid(strFechaPrueba, 1, 2)))

            ' This counts the days from today to the trial end. A value of 1 means the last day,
            ' greater than 1 shows the days left, and 0 or less ends the trial.
            intDiasPrueba = DateDiff(DateInterval.Day, Today(), DatFechaPrueba)

            If intDiasPrueba > 0 Then

                If intDiasPrueba = 1 Then
                    intMensaje = 1
                    ExhibeMensaje()
                    bolAutLicencia = True

                Else
                    intMensaje = 2
                    ExhibeMensaje()
                    bolAutLicencia = True

                End If

            Else
                intMensaje = 3
                ExhibeMensaje()
                bolAutLicencia = False

            End If

        Else

            If Mid(strAutorizacionesSS, intSistema, 1) = 1 Then

                ' Here intDias is the number of days until the expiry date decoded from the key. A
                ' value of 0 or less denies access.
                intDias = DateDiff(DateInterval.Day, Today(), datFechaSS)
                If intDias <= 0 Then
                    intMensaje = 6
                    ExhibeMensaje()
                    bolAutLicencia = False
                    Exit Sub
                End If

                ' With 1 to 7 days left, access is granted with a warning, and the integrity
                ' checks below are not run. Only 8 or more days reach those checks.
                If intDias < 8 Then

                    If intDias = 1 Then
                        intMensaje = 4
                        ExhibeMensaje()
                        bolAutLicencia = True
                    Else
                        intMensaje = 5
                        ExhibeMensaje()
                        bolAutLicencia = True
                    End If

                Else

                    ' Se valida el # de autorizacion
                    intMax = 7
                    ' With intMax 7 the conversion yields 7 bits. For example, "05" gives 5, the
                    ' bits 00000101 drop their leading bit, and the result "0000101" must match
                    ' characters 1-7 of strValid.
                    intNum = Val(strNumAutSS)
                    Convierte_Decimal_a_Binario()

                    If strBin <> Mid(strValid, 1, 7) Then
                        Licencia_Modificada()
                        Exit Sub

                    End If

                    ' Se valida el numero de status
                    intMax = 7
                    intNum = Val(strNumStaSS)
                    Convierte_Decimal_a_Binario()

                    If strBin <> Mid(strValid, 8, 7) Then
                        Licencia_Modificada()
                        Exit Sub

                    End If

                    ' Se valida la licencia del sistema
                    intMax = 20
                    ' Twenty-bit strings are used for the PC license (characters 15-34) and the
                    ' license number (35-54), and a 10-bit string for the remaining authorizations
                    ' (55-64).
                    intNum = Val(mLicAutPc)
                    Convierte_Decimal_a_Binario()

                    If strBin <> Mid(strValid, 15, 20) Then
                        Licencia_Modificada()
                        Exit Sub

                    End If

                    intMax = 20
                    intNum = Val(strLicenciaSS)
                    Convierte_Decimal_a_Binario()

                    If strBin <> Mid(strValid, 35, 20) Then
                        Licencia_Modificada()
                        Exit Sub

                    End If

                    ' Se valida el numero de autorizaciones que quedan
                    intMax = 10
                    intNum = Val(strRemAutSS)
                    Convierte_Decimal_a_Binario()

                    If strBin <> Mid(strValid, 55, 10) Then
                        Licencia_Modificada()
                        Exit Sub

                    End If

                    ' Se valida la clave del sistema
                    strBin = Mid(strValid, 92, 1) & Mid(strValid, 90, 1) & Mid(strValid, 87, 1) & Mid(strValid, 85, 1) & Mid(strValid, 82, 1) _
                    & Mid(strValid, 80, 1) & Mid(strValid, 77, 1) & Mid(strValid, 75, 1)

                    ' The key is rebuilt from the check string's characters 92, 90, 87, 85, 82,
                    ' 80, 77 and 75, in that order, and must equal the stored key. The next check
                    ' uses the neighbouring positions to rebuild the code.
                    If strBin <> strClaveSS Then
                        Licencia_Modificada()
                        Exit Sub

                    End If

                    strBin = Mid(strValid, 93, 1) & Mid(strValid, 91, 1) & Mid(strValid, 88, 1) & Mid(strValid, 86, 1) & Mid(strValid, 83, 1) _
                    & Mid(strValid, 81, 1) & Mid(strValid, 78, 1) & Mid(strValid, 76, 1)

                    If strBin <> strCodigoSS Then
                        Licencia_Modificada()
                        Exit Sub

                    End If

                    ' Access is granted on this path only after all seven integrity comparisons
                    ' have matched.
                    bolAutLicencia = True

                End If

            Else

                ' The system is flagged neither as in trial nor as authorized.
                intMensaje = 7
                ExhibeMensaje()
                bolAutLicencia = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' This is the common denial for identity mismatches and every failed integrity comparison:
    ''' message 8, then not authorized.
    ''' </summary>
    Private Sub Licencia_Modificada()

        intMensaje = 8
        ExhibeMensaje()
        bolAutLicencia = False

    End Sub

    ''' <summary>
    ''' This reads intNum and intMax and writes strBin. It builds intMax+1 bits, most significant
    ''' first, and then drops the leading 2^intMax bit, so only values below 2^intMax are fully
    ''' represented; with intMax 7 that is 0-127.
    ''' </summary>
    Private Sub Convierte_Decimal_a_Binario()
        ' Cadena para saber cuantos sg. estan habilitados
        intNum = Val(intNum)
        strBin = ""
        For intK = intMax To 0 Step -1
            If intNum And 2 ^ intK Then
                strBin = strBin & "1"
            Else
                strBin = strBin & "0"
            End If
        Next
        strBin = Mid$(strBin, 2)

    End Sub

    Private Sub Calcula_NumeroAutSta()

        intNumAut = 0
        intNumSta = 0
        ' This sums the digit values of the first modMaxSistemas flags. Non-digits count as 0, and
        ' a digit above 1 adds its own value.
        For intI = 1 To modMaxSistemas
            intNumAut = intNumAut + Val(Mid(strAutorizacionesSS, intI, 1))
            intNumSta = intNumSta + Val(Mid(strStatusPruebaSS, intI, 1))
        Next

        ' The counts are formatted as two digits so that they compare as text with the
        ' two-character fields from the file.
        strNumAut = Format(intNumAut, "00")
        strNumSta = Format(intNumSta, "00")

    End Sub

    Private Sub Calcula_FechaVigencia()

        ' Se inicia la interpretacion de la clave y la fecha
        ' Se cambia de orden los 8 digitos base 40

        Try

            ' This permutes the eight key characters to the order 4,6,8,1,7,5,2,3, and only the
            ' last four are kept. For example, "ABCDEFGH" becomes "DFHAGEBC", and then "GEBC".
            strBase40 = Mid(strBase40, 4, 1) & Mid(strBase40, 6, 1) & Mid(strBase40, 8, 1) & Mid(strBase40, 1, 1) & _
                        Mid(strBase40, 7, 1) & Mid(strBase40, 5, 1) & Mid(strBase40, 2, 1) & Mid(strBase40, 3, 1)

            strBase40F = Mid(strBase40, 5, 4)
            strBase40 = strBase40F

            Calcula_Base10()

            ' Convierte la cadena de caracteres a la fecha directamente
            strBase40F = strBase10
            ' The six base-10 digits are read as day (1-2), month (3-4) and year (5-6). If this
            ' fails, datFechaSS keeps its previous value, which is Date's default on the first
            ' call.
            datFechaSS = DateSerial((Mid(strBase40F, 5, 2)), (Mid(strBase40F, 3, 2)), (Mid(strBase40F, 1, 2)))

        Catch ex As Exception
            ' Nada tan solo que no chase la variable

        End Try


    End Sub

    Private Sub Calcula_Base10()

        ' Se inicia la interpretacion de la clave y los numeros
        ' Se cambia la clave a base 10 

        Try

            ' Each character's code minus 48 is its digit value, so '0' is 0 and '1' is 1, and the
            ' first character is the most significant. For example, "0012" gives 1*40 + 2 = 42.
            dblE4 = Asc(Mid(strBase40, 1, 1)) - 48
            dblE3 = Asc(Mid(strBase40, 2, 1)) - 48
            dblE2 = Asc(Mid(strBase40, 3, 1)) - 48
            dblE1 = Asc(Mid(strBase40, 4, 1)) - 48
            dblBase10 = dblE1 * (40 ^ 0) + dblE2 * (40 ^ 1) + dblE3 * (40 ^ 2) + dblE4 * (40 ^ 3)
            ' Str puts a leading space before non-negative numbers, and Mid from position 2
            ' removes it. Only one zero is added, so 5 digits become 6, but "42" becomes only
            ' "042".
            strBase10 = Mid(Str(dblBase10), 2)

            If Len(strBase10) <> 6 Then
                strBase10 = "0" & strBase10
            End If
        Catch ex As Exception
            ' Nada tan solo que no chase la variable
        End Try

    End Sub

    Private Sub ExhibeMensaje()
        ' The intMensaje codes are 1-8. mMet 0 shows a dialog and mMet 1 writes the text to the
        ' log, and any other mMet value reports nothing. Codes 2 and 5 print intDiasPrueba and
        ' intDias, so those values must be set first.
        Select Case intMensaje

            Case 1
                Select Case mMet
                    Case 0
                        MessageBox.Show("Hoy es el último día de prueba", "Acceso de prueba autorizado!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Case 1
                        strMsgLog = "Hoy es el último día de prueba"
                        Grabar_ErrLog()
                End Select
            Case 2
                Select Case mMet
                    Case 0
                        MessageBox.Show("Sistema en prueba. Quedan " & intDiasPrueba & " días de prueba", "Acceso autorizado!", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Case 1
                        strMsgLog = "Sistema en prueba. Quedan " & intDiasPrueba & " días de prueba"
                        Grabar_ErrLog()

                End Select
            Case 3
                Select Case mMet
                    Case 0
                        MessageBox.Show("El período de prueba terminó. Comuníquese a Orbalia.", "Acceso no autorizado!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Case 1
                        strMsgLog = "El período de prueba terminó"
                        Grabar_ErrLog()

                End Select

            Case 4
                Select Case mMet
                    Case 0
                        MessageBox.Show("Hoy es el último día de operación. Comuníquese a Orbalia.", "Acceso autorizado!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Case 1
                        strMsgLog = "Hoy es el último día de operación"
                        Grabar_ErrLog()

                End Select
            Case 5
                Select Case mMet
                    Case 0
                        MessageBox.Show("Quedan " & intDias & " días de operación. Comuníquese a Orbalia.", "Acceso autorizado!", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Case 1
                        strMsgLog = "Quedan " & intDias & " días de operación"
                        Grabar_ErrLog()

                End Select
            Case 6
                Select Case mMet
                    Case 0
                        MessageBox.Show("El tiempo autorizado terminó. Comuníquese a Orbalia.", "Acceso no autorizado!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Case 1
                        strMsgLog = "El tiempo autorizado terminó"
                        Grabar_ErrLog()

                End Select
            Case 7
                Select Case mMet
                    Case 0
                        MessageBox.Show("Sistema no autorizado. Comuníquese a Orbalia.", "Acceso no autorizado!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Case 1
                        strMsgLog = "Sistema no autorizado"
                        Grabar_ErrLog()

                End Select
            Case 8
                Select Case mMet
                    Case 0
                        MessageBox.Show("Licencia modificada. Comuníquese a Orbalia.", "Acceso no autorizado!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Case 1
                        strMsgLog = "Licencia modificada"
                        Grabar_ErrLog()

                End Select

        End Select

    End Sub

    Private Sub Grabar_ErrLog()

        ' The log file is opened in append mode on the current drive and closed after each entry.
        Dim objErrStp As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Mid(CurDir(), 1, 2) & "\OrbaliaDocs\Pdv\Bitacora_Iar.log", True)
        ' The timestamp is upper-cased, so the month abbreviation appears in capitals before the
        ' message.
        objErrStp.WriteLine(Format(Now(), "dd-MMM-yyyy  HH:mm:ss  ").ToUpper & strMsgLog, False)
        objErrStp.Close()

    End Sub

    ' Atributos lectura de licencia
    Private strNomSvr As String = "(local)"
    ''' <summary>
    ''' These two fields are filled only by Leer_Licencia_SSkey, while Valida_Acceso reads
    ''' strNumAutSS and strNumStaSS.
    ''' </summary>
    Private strNumeroAutSS As String
    Private strNumeroStaSS As String
    Private strPathSsDat As String
    Private BolErrorSvr As String
    ' Atributos Encriptacion
    ' Declaración de los objetos necesarios
    Private objStreamReader As System.IO.StreamReader
    ''' <summary>
    ''' This holds the object returned by DecryptPassword, and every reader converts it with
    ''' ToString.
    ''' </summary>
    Dim objDesencriptado As Object
    Private objStreamWriter As System.IO.StreamWriter
    Dim objEncriptado As Object
    ' Creación de las clases necesarias
    Private FuncCls As New EncDecMD5
    ''' <summary>
    ''' This buffer is shared by every reading method, and each one overwrites it with its own
    ''' decrypted line.
    ''' </summary>
    Private strLinea As String
    Private strCnx As String

End Class
End Namespace
