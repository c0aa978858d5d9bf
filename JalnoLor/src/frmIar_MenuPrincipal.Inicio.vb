Imports System.IO
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Namespace JalnoLor
Partial Public Class frmIar_MenuPrincipal
    Inherits System.Windows.Forms.Form

#Region "Modo de operación y bitácora"
    ''' <summary>
    ''' mMet 1 (unattended) when the first line of NortevaDocs\mMet.txt is 1; otherwise 0.
    ''' </summary>
    Private Sub Leer_mMet()
        ' Mid keeps only the drive of the current directory, so "C:\Apps" gives "C:\NortevaDocs".
        ' mMet is set to 0 before the Try, so a missing or unreadable file leaves the form in
        ' interactive mode.
        strPathDocs = Mid(CurDir(), 1, 2) & "\NortevaDocs"
        mMet = 0
        Try
            objStreamReader = New StreamReader(strPathDocs & "\mMet.txt")
            ' Val reads the leading number of the first line. Any other number it yields is stored
            ' as it is, and the Select Case blocks elsewhere act only on 0 and 1.
            mMet = Val(objStreamReader.ReadLine())
            objStreamReader.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Grabar_ErrLog()
        Dim objBitacora As StreamWriter
        ' Opened in append mode and closed on every call, so each message adds one line. Nothing
        ' here catches an error from opening the file, so a missing SierraDocs\Pdv folder throws
        ' to the caller.
        objBitacora = My.Computer.FileSystem.OpenTextFileWriter(Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv\Bitacora_Iar.log", True)
        ' The stamp is the day, the month abbreviation in upper case, the four-digit year and the
        ' 24-hour time, each followed by two spaces before the message.
        objBitacora.WriteLine(Format(Now, "dd-MMM-yyyy  HH:mm:ss  ").ToUpper & strMsgLog)
        objBitacora.Close()
    End Sub
#End Region

#Region "Licencia"
    ''' <summary>
    ''' Reads the passwords and the validity date from ss.dat in the database utilities folder.
    ''' </summary>
    Private Sub Leer_SsDat()
        ' strPF and modPathDirUti are joined as they stand, so the file path is strPF, then the
        ' folder, then "\ss.dat".
        strDirUti = modPathDirUti & "\"
        mPswUsr = ""
        mFecVal = ""
        Try
            objStreamReader = New StreamReader(strPF & strDirUti & "ss.dat")
            ' Only the first line of ss.dat is decrypted. It holds every value as fixed
            ' 10-character fields.
            strLinea = FuncCls.DecryptPassword(objStreamReader.ReadLine)
            objStreamReader.Close()
            ' Field n starts at 10*(n-1)+1: for example the SQL password is characters 41 to 50
            ' and the validity date is 81 to 90. A shorter line gives empty strings for the fields
            ' past its end.
            mPswUsr = Mid(strLinea, 1, 10).Trim
            ' Only mPswUsr and mFecVal are cleared before the Try. If the read fails, these two
            ' are empty and the other passwords keep their earlier values.
            mPswDoc = Mid(strLinea, 11, 10).Trim
            mPswSft = Mid(strLinea, 21, 10).Trim
            mPswUti = Mid(strLinea, 31, 10).Trim
            mPswSql = Mid(strLinea, 41, 10).Trim
            mPswBd = Mid(strLinea, 51, 10).Trim
            mPswSrv = Mid(strLinea, 61, 10).Trim
            mPswLic = Mid(strLinea, 71, 10).Trim
            mFecVal = Mid(strLinea, 81, 10).Trim
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Leer_LicenciaTemporal()
        claLic.Leer_LicenciaTemporal()
    End Sub

    Private Sub Leer_Licencia_SSkey()
        claLic.Leer_Licencia_SSkey()
        ' Copies modAutorizaciones as it stands right after the claLic call.
        strAutorizacionesSS = modAutorizaciones
    End Sub

    ''' <summary>
    ''' Licence status in BDAut (cnnBDAut already open): mSta "0" is inactive.
    ''' </summary>
    Private Sub Leer_StatusActivo()
        ' The key is the licence key joined directly to the pc licence, with no separator.
        cmdLic = New SqlCommand("SELECT * FROM AutLicencias WHERE AutLicencias_Cve = @Cve", cnnBDAut)
        cmdLic.Parameters.AddWithValue("@Cve", modClaveLicencia & modLicPc)
        darLic = cmdLic.ExecuteReader
        ' Only the first row is read. With no row, mSta keeps its previous value. GetInt16 needs
        ' the second column to be a smallint, and no Try here catches a cast error.
        If darLic.Read Then
            mSta = darLic.GetInt16(1).ToString
        End If
        darLic.Close()
    End Sub

    ''' <summary>
    ''' Records in BDAut that the licence was used on this pc (once a day).
    ''' </summary>
    Private Sub Verificar_Uso()
        ' Today.Date is midnight, so the count matches a row stored for the calendar day.
        cmdLic = New SqlCommand("SELECT COUNT(*) FROM AutUso WHERE AutUso_Cve = @Cve AND AutUso_Fec = @Fec", cnnBDAut)
        cmdLic.Parameters.AddWithValue("@Cve", modClaveLicencia & modLicPc)
        cmdLic.Parameters.AddWithValue("@Fec", Today.Date)
        ' ExecuteScalar returns an Object, so the comparison with 0 is resolved at run time.
        bolexisteUso = cmdLic.ExecuteScalar > 0
        If Not bolexisteUso Then
            ' Only the text changes. The command keeps @Cve and @Fec, so the insert reuses the
            ' same key and date, and the table gets at most one row per key per day from this
            ' path.
            cmdLic.CommandText = "INSERT INTO AutUso (AutUso_Cve, AutUso_Fec) VALUES (@Cve, @Fec)"
            cmdLic.ExecuteNonQuery()
        End If
    End Sub
#End Region

#Region "Conexiones"
    ''' <summary>
    ''' SQL server of the licence (WinLic\LicSvr.key) and the security database.
    ''' </summary>
    Private Sub Define_conexion()
        claLic.Leer_servidor()
        modstrBDSEG = "BDSeg"
        ' The string is built from modSvrSql and modPswSql as they are when this line runs.
        ' POOLING=FALSE makes each Open a new physical connection.
        modstrCnnBDSEG = "Data Source=" & modSvrSql & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=" & modstrBDSEG & ";POOLING=FALSE"
    End Sub

    Private Function PruebaConexion_BDSeg(Optional ByVal UserName As String = "", Optional ByVal Password As String = "", Optional ByVal DataSource As String = "") As String
        ' Index 1 means a successful open marks the first character of mVecCnx. BDOpe uses 2,
        ' BDPdv 3 and accounting 4.
        Return Probar_Conexion(modstrCnnBDSEG, modstrBDSEG, 1)
    End Function

    Private Function PruebaConexion_BDOpe(Optional ByVal UserName As String = "", Optional ByVal Password As String = "", Optional ByVal DataSource As String = "") As String
        Return Probar_Conexion(modstrcnnBDOpe, modstrBDOpe, 2)
    End Function

    Private Function PruebaConexion_BDPdv(Optional ByVal UserName As String = "", Optional ByVal Password As String = "", Optional ByVal DataSource As String = "") As String
        Return Probar_Conexion(modstrcnnBDPdv, modstrBDPdv, 3)
    End Function

    ''' <summary>
    ''' "" when the database opens, else the error, shown or logged (BDPdv is not: Load logs it).
    ''' Marks position intCnx of mVecCnx.
    ''' </summary>
    Private Function Probar_Conexion(ByVal strCnn As String, ByVal strBD As String, ByVal intCnx As Integer) As String
        Dim cnnPrueba As New SqlConnection
        Probar_Conexion = ""
        Try
            cnnPrueba.ConnectionString = strCnn
            cnnPrueba.Open()
            ' Mid assignment replaces one character in place, so mVecCnx must already be at least
            ' intCnx characters long. A failed test leaves that position as it was.
            Mid(mVecCnx, intCnx, 1) = "1"
        Catch ex As Exception
            Probar_Conexion = ex.Message
            ' Accounting (4) is still reported here, like BDSeg and BDOpe.
            If intCnx <> 3 Then
                Select Case mMet
                    Case 0
                        MessageBox.Show("No puede abrir la Base de Datos " & strBD, "Error...", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Case 1
                        strMsgLog = "No puede abrir la Base de Datos " & strBD
                        Call Grabar_ErrLog()
                End Select
            End If
        Finally
            cnnPrueba.Close()
            cnnPrueba.Dispose()
        End Try
    End Function

    Private Sub Conexion_a_Contabilidad()
        staCnx = "0"
        ' And evaluates both sides, so the accounting database is always tested and any error is
        ' shown or logged, even when position 10 of modVecCom is "0". An empty modVecCom gives ""
        ' there, which counts as enabled.
        If Probar_Conexion(modstrcnnBDCnt, modstrBDCnt, 4) = "" And Mid(modVecCom, 10, 1) <> "0" Then
            staCnx = "1"
        End If
        If staCnx = "1" Then
            lblMsgBD.ForeColor = Color.Blue
            lblMsgBD.Text = "Interfase a Contabilidad Activada.  " & modstrBDCnt & " con conexión."
        Else
            lblMsgBD.ForeColor = Color.Red
            lblMsgBD.Text = "Interfase a Contabilidad Inactivada.  " & modstrBDCnt & " sin conexión."
        End If
        ' The three globals all mirror staCnx: 1 when the interface is active, 0 when it is not.
        modintCnx = Val(staCnx)
        mintCnt = Val(staCnx)
        modStaCnx = staCnx
    End Sub
#End Region

#Region "Usuario"
    ''' <summary>
    ''' Session opened today: SierraDocs\User.dat holds the user's key, name and date (intUsr 1).
    ''' Closing the session deletes it.
    ''' </summary>
    Private Sub Verifica_Usr()
        intUsr = 0
        Try
            ' The file must hold three lines: key, name and date. A missing line makes ReadLine
            ' return Nothing, and Trim then throws into the Catch, so intUsr stays 0.
            objStreamReader = New StreamReader(Mid(CurDir(), 1, 2) & "\SierraDocs\User.dat")
            strClave = objStreamReader.ReadLine.Trim
            ' strNombre is the same field Leer_Opciones tests for a record. The name read here
            ' stays in it even when the stored date is not today.
            strNombre = objStreamReader.ReadLine.Trim
            ' CDate uses the current culture. Actualiza_Usr writes the date as yyyy-MM-dd.
            datFecUsr = CDate(objStreamReader.ReadLine)
            objStreamReader.Close()
            If datFecUsr = Today.Date Then
                modClaveUsuario = strClave
                modNombreUsuario = strNombre
                modClaveUsuarioAcceso = strClave
                modNombreUsuarioAcceso = strNombre
                intUsr = 1
            End If
        Catch ex As Exception
            ' Every read error happens before the Close above, so the reader is closed here. A
            ' file missing from the start gives a reader left from an earlier use, or Nothing.
            If objStreamReader IsNot Nothing Then objStreamReader.Close()
        End Try
    End Sub

    Private Sub Actualiza_Usr()
        Try
            ' False overwrites the file, so it always holds exactly the current user's three
            ' lines.
            objStreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Mid(CurDir(), 1, 2) & "\SierraDocs\User.dat", False)
            objStreamWriter.WriteLine(modClaveUsuarioAcceso)
            objStreamWriter.WriteLine(modNombreUsuarioAcceso)
            objStreamWriter.WriteLine(Format(Today, "yyyy-MM-dd"))
            objStreamWriter.Close()
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Parámetros"
    ''' <summary>
    ''' Operation parameters (OpePrm "0001"): options vector, period and mail; and the interface
    ''' folders.
    ''' </summary>
    Private Sub Leer_Parametros()
        ' These three are set before the Try, so they take effect even when OpePrm cannot be read.
        strPathOrder = mstrPathIar
        strPathPos = "\Pos"
        strDirSie = modPathDirSie
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdPrm = New SqlCommand("SELECT * FROM OpePrm WHERE OpePrm_Cve = @Cve", cnnBDOpe)
            cmdPrm.Parameters.AddWithValue("@Cve", "0001")
            darPrm = cmdPrm.ExecuteReader
            If darPrm.Read Then
                ' modVecCom is not trimmed, because callers read it by position (10 and 137). A
                ' DBNull column becomes "" through ToString. With no "0001" row, every field keeps
                ' its previous value.
                modVecCom = darPrm("OpePrm_VecCom").ToString
                modMesOpe = darPrm("OpePrm_Per").ToString.Trim
                mSvrSmtp = darPrm("OpePrm_SvrSmtp").ToString.Trim
                mCveSmtp = darPrm("OpePrm_CveSmtp").ToString.Trim
                mSegSmtp = darPrm("OpePrm_SegSmtp").ToString.Trim
                mPtoSmtp = darPrm("OpePrm_PtoSmtp").ToString.Trim
                mDeEmi = darPrm("OpePrm_DeEmi").ToString.Trim
                mPswEmi = darPrm("OpePrm_PswEmi").ToString.Trim
                mAsuEmi = darPrm("OpePrm_AsuEmi").ToString.Trim
                mMsgEmi = darPrm("OpePrm_MsgEmi").ToString
                mCopia = darPrm("OpePrm_Copia").ToString.Trim
            End If
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 1
                    strMsgLog = "Error al leer OpePrm"
                    Call Grabar_ErrLog()
            End Select
        Finally
            ' The reader is closed, and the connection is only closed, so the same cnnBDOpe can be
            ' reopened by the next method.
            If darPrm IsNot Nothing Then darPrm.Close()
            cnnBDOpe.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Location assigned to this interface (OpePrm_Suc / OpePrm_NomSuc).
    ''' </summary>
    Private Sub Leer_LocAsignada()
        ' These defaults remain on an error or a missing row. A blank OpePrm_Suc also keeps "000",
        ' while the name is taken even when it is blank.
        modNumLoc = "000"
        modNomLoc = ""
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdPrm = New SqlCommand("SELECT OpePrm_Suc, OpePrm_NomSuc FROM OpePrm WHERE OpePrm_Cve = @Cve", cnnBDOpe)
            cmdPrm.Parameters.AddWithValue("@Cve", "0001")
            darPrm = cmdPrm.ExecuteReader
            If darPrm.Read Then
                If darPrm(0).ToString.Trim <> "" Then modNumLoc = darPrm(0).ToString.Trim
                modNomLoc = darPrm(1).ToString.Trim
            End If
        Catch ex As Exception
        Finally
            If darPrm IsNot Nothing Then darPrm.Close()
            cnnBDOpe.Close()
        End Try
    End Sub

    ''' <summary>
    ''' One field of the point of sale parameters (PdvPrm in BDPdv); "" when there is none.
    ''' </summary>
    Private Function Leer_CampoPdv(ByVal strCampo As String) As String
        Leer_CampoPdv = ""
        Try
            cnnBDPdv.ConnectionString = modstrcnnBDPdv
            cnnBDPdv.Open()
            ' Each call opens its own connection and reads only the first row of PdvPrm, so
            ' Leer_Instancias makes four separate round trips.
            cmdPdv = New SqlCommand("SELECT * FROM PdvPrm", cnnBDPdv)
            darPdv = cmdPdv.ExecuteReader
            ' A column name not present in the row throws, and the empty Catch leaves the result
            ' as "".
            If darPdv.Read Then Leer_CampoPdv = darPdv(strCampo).ToString.Trim
        Catch ex As Exception
        Finally
            If darPdv IsNot Nothing Then darPdv.Close()
            cnnBDPdv.Close()
        End Try
    End Function

    ''' <summary>
    ''' Licence and server of the accounting and payables databases of the point of sale.
    ''' </summary>
    Private Sub Leer_Instancias()
        strLicCnt = Leer_CampoPdv("PdvPrm_LicCnt")
        strSvrCnt = Leer_CampoPdv("PdvPrm_SvrCnt")
        strLicCxp = Leer_CampoPdv("PdvPrm_LicCxp")
        strSvrCxp = Leer_CampoPdv("PdvPrm_SvrCxp")
    End Sub

    ''' <summary>
    ''' Point of sale tasks vector (46: scheduled mail, 148: make the reports).
    ''' </summary>
    Private Sub Leer_VectorPdv()
        strVecPdv = Leer_CampoPdv("PdvPrm_Vec")
    End Sub

    ''' <summary>
    ''' Licence and server of the operations database the point of sale feeds.
    ''' </summary>
    Private Sub Leer_PrmPdv()
        strLicOpe = Leer_CampoPdv("PdvPrm_LicOpe")
        strSvrSql = Leer_CampoPdv("PdvPrm_SvrOpe")
    End Sub
#End Region

#Region "Carpetas, auditoría y versión"
    ''' <summary>
    ''' Folder of the year's sales PDF reports.
    ''' </summary>
    Private Sub Crear_carpeta()
        ' The folder is per year, under the current drive. CreateDirectory also makes NortevaDocs
        ' and Ventas when they are missing, and any error is ignored.
        strCarpReport = Mid(CurDir(), 1, 2) & "\NortevaDocs\Ventas\" & modAno
        ExisteCarpeta = Directory.Exists(strCarpReport)
        If Not ExisteCarpeta Then
            Try
                Directory.CreateDirectory(strCarpReport)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The interface audit (frmIar_AuditoriaIar): picAud stays visible when plus lack a recipe or
    ''' the reference table lacks rows.
    ''' </summary>
    Private Sub Auditar()
        Dim frmAuditoria As New frmIar_AuditoriaIar
        frmAuditoria.Auditar()
        frmAuditoria.Dispose()
        ' The globals are read after the audit call. For example, modTotReg 120 and modReg 118
        ' give 2 > 0, so picAud shows even with modPlus 0.
        picAud.Visible = modPlus > 0 Or modTotReg - modReg > 0
    End Sub

    Private Sub Verifica_Version()
        Dim claActBDOpe As New claseActualizaBDOpe
        claActBDOpe.Verifica_Version()
        If claActBDOpe.bolAutVersion Then
            Select Case mMet
                Case 0
                    Beep()
                    MessageBox.Show("La Base de Datos " & modstrBDOpe & " no tiene la versión de este software.", "Versión de Base de Datos", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 1
                    strMsgLog = "La Base de Datos " & modstrBDOpe & " no tiene la versión de este software"
                    Call Grabar_ErrLog()
            End Select
            ' Me.Close raises the Closed event, so frmIar_MenuPrincipal_Closed runs its session
            ' and security logging steps.
            Me.Close()
        End If
    End Sub
#End Region

#Region "Reportes y correo del proceso desatendido"
    ''' <summary>
    ''' Yesterday's sale reports as PDF in mPathPdf: AnvDiaTot_yyyymmdd.pdf and Aju_yyyymmdd.pdf.
    ''' </summary>
    Private Sub Generar_Reportes()
        ' AddDays crosses month and year bounds, so on the first of a month this gives the last
        ' day of the previous month.
        strFecVta = Format(Today.AddDays(-1), "yyyyMMdd")
        Try
            ' mPathPdf is joined directly to the file names below, so it must end with a path
            ' separator.
            Directory.CreateDirectory(mPathPdf)
        Catch ex As Exception
        End Try
        Exportar_Reporte(New cyrAnvDiaTot, "SELECT * FROM vwAnvTot WHERE aFec = @Fec", "AnvDiaTot")
        ' Exportar_Reporte always adds @Fec. This query does not use the parameter.
        Exportar_Reporte(New cyrAju, "SELECT * FROM vwAju", "Aju")
    End Sub

    Private Sub Exportar_Reporte(ByVal rptReporte As ReportDocument, ByVal strSql As String, ByVal strNombre As String)
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdOpe = New SqlCommand(strSql, cnnBDOpe)
            ' strFecVta must already hold yyyyMMdd text, or ParseExact throws into the Catch and
            ' no PDF is written.
            cmdOpe.Parameters.AddWithValue("@Fec", DateTime.ParseExact(strFecVta, "yyyyMMdd", Nothing))
            dasOpe = New DataSet
            dapOpe.SelectCommand = cmdOpe
            ' The table is named after the report. Each report gets a new DataSet, so the first
            ' report's rows do not reach the second.
            dapOpe.Fill(dasOpe, strNombre)
            rptReporte.SetDataSource(dasOpe)
            ' For example, "AnvDiaTot" gives mPathPdf & "AnvDiaTot_" & eight digits & ".pdf", the
            ' same name Enviar_Email looks for.
            rptReporte.ExportToDisk(ExportFormatType.PortableDocFormat, mPathPdf & strNombre & "_" & strFecVta & ".pdf")
        Catch ex As Exception
            ' Errors are logged whatever mMet is, and a failed report does not stop the next one.
            strMsgLog = "Error al generar el reporte " & strNombre & ": " & ex.Message
            Call Grabar_ErrLog()
        Finally
            cnnBDOpe.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Companies that receive the scheduled reports (PdvEmp in BDPdv).
    ''' </summary>
    Private Sub Exhibe_Emp()
        Try
            cnnBDPdv.ConnectionString = modstrcnnBDPdv
            cnnBDPdv.Open()
            dapEmp.SelectCommand = New SqlCommand("SELECT PdvEmp_Cve AS aCve, PdvEmp_Vec AS aVec, PdvEmp_Ema AS aEmail FROM PdvEmp", cnnBDPdv)
            dasEmp = New DataSet
            dapEmp.Fill(dasEmp, "tabEmp")
            davEmp = dasEmp.Tables("tabEmp").DefaultView
        Catch ex As Exception
            ' On failure an empty view is returned instead of Nothing, so a loop over davEmp runs
            ' zero times.
            davEmp = New DataView(New DataTable)
            strMsgLog = "Error al leer las empresas: " & ex.Message
            Call Grabar_ErrLog()
        Finally
            cnnBDPdv.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Date of the last installed sale (OpePrm_FecVta): that of the reports to send.
    ''' </summary>
    Private Sub Leer_FechaVenta()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdPrm = New SqlCommand("SELECT OpePrm_FecVta FROM OpePrm WHERE OpePrm_Cve = @Cve", cnnBDOpe)
            cmdPrm.Parameters.AddWithValue("@Cve", "0001")
            ' A NULL or missing row makes CDate throw. The empty Catch then leaves strFecVta with
            ' its previous value.
            strFecVta = Format(CDate(cmdPrm.ExecuteScalar), "yyyyMMdd")
        Catch ex As Exception
        Finally
            cnnBDOpe.Close()
        End Try
        ' Rearranges yyyyMMdd into dd/MM/yyyy: characters 7-8 are the day, 5-6 the month and 1-4
        ' the year. An empty strFecVta gives "//".
        strFechaVta = Mid(strFecVta, 7, 2) & "/" & Mid(strFecVta, 5, 2) & "/" & Mid(strFecVta, 1, 4)
    End Sub

    ''' <summary>
    ''' Mails strEmail1 the scheduled reports of the sale date: position 1 of mMetVec attaches
    ''' AnvDiaTot and position 2 Aju. bolInter is True once the SMTP server took it.
    ''' </summary>
    Private Sub Enviar_Email()
        Dim strReportes() As String = {"AnvDiaTot", "Aju"}
        Try
            Using mailMsg As New System.Net.Mail.MailMessage(mDeEmi, strEmail1)
                If mCopia <> "" Then mailMsg.CC.Add(mCopia)
                mailMsg.Subject = mAsuEmi & " " & modNombreEmpresa & " " & strFechaVta
                mailMsg.Body = mMsgEmi
                ' intRep reads position intRep of mMetVec and element intRep - 1 of the array, so
                ' position 1 pairs with AnvDiaTot.
                For intRep = 1 To strReportes.Length
                    strPdf = mPathPdf & strReportes(intRep - 1) & "_" & strFecVta & ".pdf"
                    ' A PDF that was not generated is skipped, so the mail can go out with no
                    ' attachments.
                    If Mid(mMetVec, intRep, 1) = "1" And File.Exists(strPdf) Then
                        mailMsg.Attachments.Add(New System.Net.Mail.Attachment(strPdf))
                    End If
                Next
                ' Val turns an empty or non-numeric port into 0.
                Dim smtCorreo As New System.Net.Mail.SmtpClient(mSvrSmtp, Val(mPtoSmtp))
                smtCorreo.EnableSsl = (mSegSmtp = "1")
                ' When credentials are used, the user name is the sender address.
                If mCveSmtp = "1" Then smtCorreo.Credentials = New System.Net.NetworkCredential(mDeEmi, mPswEmi)
                smtCorreo.Send(mailMsg)
            End Using
            ' Set only after Send returns. A failure leaves bolInter as it was, and the Using
            ' block disposes the message in both cases.
            bolInter = True
        Catch ex As Exception
            strMsgLog = "Error al enviar correo a " & strEmail1 & ": " & ex.Message
            Call Grabar_ErrLog()
        End Try
    End Sub
#End Region

End Class
End Namespace
