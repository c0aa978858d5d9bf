Imports System.IO
Imports System.Reflection

''' <summary>
''' S1-S3, M2, M6, M7 and the menu items of frmIar_MenuPrincipal. The start runs on the install that
''' start.sh lays out (Program Files in env programfiles, SierraDocs and NortevaDocs on the working
''' folder's drive), with no ss.dat and no licence.
''' </summary>
Public Class InicioTests
    Implements IDisposable

    ''' <summary>
    ''' Matches the operations database name that Preparar builds for modstrBDOpe, so the tests' own
    ''' reads and writes reach the same database as the screens.
    ''' </summary>
    Private Const strBDOpe As String = "BDOpe_" & Entorno.strLicencia & "_" & Entorno.strAno
    Private ReadOnly strCarpeta As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' The first two characters of the tests' folder. Instalar prefixes ProgramFiles with the same
    ''' two characters, and the checks below look for SierraDocs and NortevaDocs under them.
    ''' </summary>
    Private ReadOnly strUnidad As String = Mid(strCarpeta, 1, 2)
    ''' <summary>
    ''' lstAbiertas holds the type names of the screens seen since it was last cleared, in the order
    ''' first seen. lstPrevias holds the forms already open before an action, which the timer
    ''' ignores.
    ''' </summary>
    Private lstAbiertas As New List(Of String), lstPrevias As New List(Of Form)
    ''' <summary>
    ''' Ticks only while messages are pumped. M2 asserts right after PerformClick, so the screen
    ''' must be handled while the menu item's click is still running.
    ''' </summary>
    Private WithEvents tmrPantallas As New Timer With {.Interval = 150}
    ''' <summary>
    ''' Set by each test to act on the screen it opens, for example closing it or filling it and
    ''' saving.
    ''' </summary>
    Private accPantalla As Action(Of Form)

    Public Sub New()
        ' xUnit builds a new instance for every test and calls Dispose after it. Each test
        ' therefore starts from Preparar's Module1 values and a freshly laid out install.
        Entorno.Preparar()
        Instalar()
    End Sub

    ''' <summary>
    ''' What an installation leaves on disk, laid out by start.sh itself on the tests' drive and in
    ''' their Program Files folder (env programfiles).
    ''' </summary>
    Friend Shared Sub Instalar()
        Dim strBin As String = AppDomain.CurrentDomain.BaseDirectory
        ' The program reads its Program Files folder from this variable. The variable is set
        ' before start.sh runs, and start.sh lays the folder out at the same path.
        Environment.SetEnvironmentVariable("programfiles", Mid(strBin, 1, 2) & "/ProgramFiles")
        ' The start.sh path is the tests' folder plus four levels up. The server from Preparar is
        ' passed on, and WaitForExit makes sure the layout exists before the test starts.
        Process.Start(New ProcessStartInfo("bash", String.Format("""{0}"" layout ""{1}"" {2}", Path.GetFullPath(Path.Combine(strBin, "../../../../start.sh")), strBin, modSvrSql)) With {.UseShellExecute = False}).WaitForExit()
    End Sub

    ''' <summary>Removes that layout, with what the tests added to it.</summary>
    Friend Shared Sub Desinstalar()
        For Each strCarpeta As String In {"/ProgramFiles", "/SierraDocs", "/NortevaDocs"}
            ' The delete is recursive, so files a test wrote there are removed too, such as
            ' mMet.txt and the log.
            Directory.Delete(Mid(AppDomain.CurrentDomain.BaseDirectory, 1, 2) & strCarpeta, True)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the timer keeps a later tick from acting on another test's forms with this
        ' test's accPantalla.
        tmrPantallas.Stop()
        ChDir(strCarpeta)
        ' S1 and S2 leave mMet at 1. Resetting it keeps the next test from running unattended.
        mMet = 0
        Desinstalar()
    End Sub

    ''' <summary>Each screen the menu opens (not a message box) is recorded and handed to accPantalla.</summary>
    Private Sub tmrPantallas_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrPantallas.Tick
        ' Iterates over a copy because accPantalla may close a form, which would change OpenForms
        ' during the loop.
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            ' Message boxes are not in the JalnoLor namespace, so they are left to Entorno's
            ' timer. The menu and any form open before the action are skipped as well.
            If frm.GetType().Namespace = "JalnoLor" AndAlso Not TypeOf frm Is JalnoLor.frmIar_MenuPrincipal AndAlso Not lstPrevias.Contains(frm) Then
                If Not lstAbiertas.Contains(frm.GetType().Name) Then lstAbiertas.Add(frm.GetType().Name)
                ' Only a visible form is handed over. A form recorded while not yet shown gets its
                ' turn on a later tick.
                If frm.Visible Then accPantalla(frm)
            End If
        Next
    End Sub

    Private Function Arrancar() As frmIar_MenuPrincipal
        ' False sends Load through the licence check instead of skipping it.
        modAccesoAutorizado = False
        Entorno.Mensajes.Clear()
        Entorno.ResponderMensajes()
        Dim frm As New frmIar_MenuPrincipal
        frm.Show()
        ' Load runs on Show. The 1.5 seconds of pumping let it reach its message boxes and Entorno
        ' answer them with OK.
        Entorno.Esperar(1500)
        Return frm
    End Function

    <Fact>
    Public Sub S1_S2_sin_ss_dat_avisa_o_lo_escribe_en_la_bitacora_y_cierra()
        Dim frm As frmIar_MenuPrincipal = Arrancar()
        Assert.Contains(Entorno.Mensajes, Function(m) m.Contains("No localizó el archivo ss.dat"))
        Assert.Contains(Entorno.Mensajes, Function(m) m.Contains("cerrar la sesión"))
        ' The menu ends up hidden once the session is closed, because there is no ss.dat.
        Assert.False(frm.Visible)

        ' Unattended (NortevaDocs\mMet.txt): the same check writes to the error log and asks nothing.
        File.WriteAllText(strUnidad & "/NortevaDocs/mMet.txt", "1")
        ' A new form so that Load runs again, this time reading mMet.txt.
        frm = Arrancar()
        Assert.Empty(Entorno.Mensajes)
        Assert.Contains("No localizó el archivo ss.dat", File.ReadAllText(strUnidad & "/SierraDocs/Pdv/Bitacora_Iar.log"))
        Assert.False(frm.Visible)
    End Sub

    ''' <summary>
    ''' Behind the licence the unattended Load reads the POS tasks and companies (BDPdv), makes the
    ''' day's reports and mails each company its scheduled ones. Load reaches this only past the
    ''' licence, so the test calls its members in Load's order; the day's import is
    ''' frmIar_AltInsVtaPdv's own job (InstalarVentaTests).
    ''' </summary>
    <Fact>
    Public Sub S2_reportes_del_dia_en_pdf_y_por_correo()
        ' Random.Next excludes its upper bound, so the port falls in 30000 to 39999; a random port
        ' keeps a port left busy elsewhere from colliding with this one. The -u flag keeps the
        ' server's output unbuffered, so each mail it prints reaches the pipe read below.
        Dim intPuerto As Integer = New Random().Next(30000, 40000)
        Dim proCorreo As Process = Process.Start(New ProcessStartInfo("python3", "-u -m smtpd -n -c DebuggingServer 127.0.0.1:" & intPuerto) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Entorno.Preparar()
        Entorno.CrearBase("BDPdv", "BDPdv.sql")
        Try
            ' Gives the mail server time to listen before anything connects.
            Threading.Thread.Sleep(1500)
            ' Unattended mode, so the members invoked below ask nothing.
            mMet = 1
            mPathPdf = strUnidad & "\NortevaDocs\Ventas\" & Entorno.strAno & "\"
            ' Tasks 46 (scheduled mail) and 148 (reports); the company asks for report 1 (vector 181).
            Entorno.Ejecutar("BDPdv", "INSERT INTO PdvPrm (PdvPrm_Vec) VALUES (@p0)", StrDup(45, "0") & "1" & StrDup(101, "0") & "1" & StrDup(102, "0"))
            Entorno.Ejecutar("BDPdv", "INSERT INTO PdvEmp (PdvEmp_Cve, PdvEmp_Vec, PdvEmp_Ema) VALUES ('001', @p0, 'gerente@example.com')", StrDup(180, "0") & "1" & StrDup(19, "0"))
            ' The sale date is set to yesterday, so the reports and their PDF names use
            ' yesterday's date, as the asserts expect.
            Entorno.Ejecutar(strBDOpe, "UPDATE OpePrm SET OpePrm_SvrSmtp = '127.0.0.1', OpePrm_PtoSmtp = @p0, OpePrm_SegSmtp = '0', OpePrm_CveSmtp = '0', OpePrm_DeEmi = 'interfase@example.com', OpePrm_FecVta = @p1 WHERE OpePrm_Cve = '0001'", intPuerto.ToString, Today.AddDays(-1))
            ' The form is never shown, so its Load does not run. The private members are invoked
            ' by reflection instead.
            Dim frm As New frmIar_MenuPrincipal
            Dim tipFrm As Type = GetType(frmIar_MenuPrincipal)
            ' Returns the FieldInfo of a private instance field of the form, used to read or set
            ' it.
            Dim Campo = Function(strCampo As String) tipFrm.GetField(strCampo, BindingFlags.NonPublic Or BindingFlags.Instance)
            For Each strMetodo As String In {"Leer_Parametros", "Leer_VectorPdv", "Generar_Reportes", "Exhibe_Emp"}
                tipFrm.GetMethod(strMetodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
            Next
            ' What Load's loop takes from each company of davEmp before it mails.
            Dim davEmp As DataView = Campo("davEmp").GetValue(frm)
            ' Sets what Load's company loop sets before Enviar_Email: the first company's trimmed
            ' address and its nine flags from position 181.
            Campo("strEmail1").SetValue(frm, davEmp(0)("aEmail").ToString.Trim)
            mMetVec = Mid(davEmp(0)("aVec"), 181, 9)
            ' Leer_FechaVenta must come before Enviar_Email, as in Load.
            For Each strMetodo As String In {"Leer_FechaVenta", "Enviar_Email"}
                tipFrm.GetMethod(strMetodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
            Next
            ' Both PDFs are written, but the company's flags ask only for report 1. The mail must
            ' therefore carry AnvDiaTot and not the Aju file.
            Dim strPdf As String = "AnvDiaTot_" & Format(Today.AddDays(-1), "yyyyMMdd") & ".pdf"
            Assert.True(File.Exists(mPathPdf & strPdf))
            Assert.True(File.Exists(mPathPdf & "Aju_" & Format(Today.AddDays(-1), "yyyyMMdd") & ".pdf"))
            Assert.True(Campo("bolInter").GetValue(frm))
            ' The debugging server never exits by itself. It is killed so that ReadToEnd can
            ' return, with all the mails it printed.
            proCorreo.Kill()
            Dim strCorreo As String = proCorreo.StandardOutput.ReadToEnd()
            Assert.Contains("To: gerente@example.com", strCorreo)
            Assert.Contains(strPdf, strCorreo)
            Assert.DoesNotContain("Aju_", strCorreo)
        Finally
            ' Runs when an assert failed before the kill above. Dropping BDPdv lets a later
            ' CrearBase create it again.
            If Not proCorreo.HasExited Then proCorreo.Kill()
            Entorno.BorrarBase("BDPdv")
        End Try
    End Sub

    <Fact>
    Public Sub S3_al_salir_registra_la_salida_en_seguridad()
        Entorno.Preparar()
        ' Emptied first so that exactly one row, the exit, is counted.
        Entorno.Ejecutar(strBDOpe, "DELETE FROM IarSeguridad")
        Entorno.ResponderMensajes(DialogResult.Yes)
        Dim frm As New frmIar_MenuPrincipal
        ' Invokes the Closed handler directly, with the form as sender. The Yes answer goes to the
        ' question the handler asks.
        GetType(frmIar_MenuPrincipal).GetMethod("frmIar_MenuPrincipal_Closed", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {frm, EventArgs.Empty})
        Dim datSeg As DataTable = Entorno.Leer(strBDOpe, "SELECT * FROM IarSeguridad")
        ' The rows are removed before the asserts, so a failed assert does not leave them for
        ' other tests.
        Entorno.Ejecutar(strBDOpe, "DELETE FROM IarSeguridad")
        Assert.Equal(1, datSeg.Rows.Count)
        Assert.Equal("S", CStr(datSeg.Rows(0)("IarSeguridad_Tipo")).Trim)
        Assert.Equal("Salida  -  CS:Si", CStr(datSeg.Rows(0)("IarSeguridad_Actividad")).Trim)
    End Sub

    <Fact>
    Public Sub M2_definir_periodo_graba_el_mes()
        Entorno.Preparar()
        Entorno.ResponderMensajes()
        ' Starts from period 01, so a saved change is visible. Index 4 is the fifth month, stored
        ' as "5" and shown as "Mayo".
        Entorno.Ejecutar(strBDOpe, "UPDATE OpePrm SET OpePrm_Per = '01' WHERE OpePrm_Cve = '0001'")
        accPantalla = Sub(frmPer)
                          Dim frmManPer As frmIar_ManPer = frmPer
                          frmManPer.cmbMes.SelectedIndex = 4
                          frmManPer.GuardarToolStripButton.PerformClick()
                      End Sub
        ' Snapshot taken before the click, so only the screen this menu item opens is recorded.
        lstPrevias = Application.OpenForms.Cast(Of Form)().ToList()
        tmrPantallas.Start()
        Dim frm As New frmIar_MenuPrincipal
        frm.DefinirPeriodoToolStripMenuItem.PerformClick()
        Assert.Equal(New List(Of String) From {"frmIar_ManPer"}, lstAbiertas)
        Assert.Equal("5", CStr(Entorno.Leer(strBDOpe, "SELECT OpePrm_Per FROM OpePrm WHERE OpePrm_Cve = '0001'").Rows(0)(0)).Trim)
        Assert.Equal("Mayo", frm.lblNomMes.Text)
    End Sub

    <Fact>
    Public Sub M6_acerca_de()
        Entorno.Preparar()
        Entorno.ResponderMensajes()
        Dim frm As New frmIar_MenuPrincipal
        frm.ACercaDeToolStripMenuItem.PerformClick()
        Assert.Contains(Entorno.Mensajes, Function(m) m.Contains("Sistema Interfase Pdv") And m.Contains(Entorno.strLicencia))
    End Sub

    <Fact>
    Public Sub M7_manual_del_usuario_se_baja_del_servidor_de_documentos()
        Dim strSitio As String = Path.Combine(Path.GetTempPath(), "jalnolor-docs")
        Directory.CreateDirectory(strSitio & "/SierraDocs/Manuales")
        File.WriteAllText(strSitio & "/SierraDocs/Manuales/ManualIar.pdf", "%PDF manual")
        ' Next excludes 30000, so the port falls in 20000 to 29999, apart from S2's range.
        Dim intPuerto As Integer = New Random().Next(20000, 30000)
        ' Serves the temporary folder over HTTP. The program downloads the manual from its
        ' SierraDocs/Manuales path.
        Dim proSitio As Process = Process.Start(New ProcessStartInfo("python3", "-m http.server " & intPuerto & " --bind 127.0.0.1 --directory " & strSitio) With {.UseShellExecute = False})
        Try
            ' Gives the web server time to start listening before the menu item downloads.
            Threading.Thread.Sleep(1500)
            Entorno.Preparar()
            mSvr = "127.0.0.1:" & intPuerto
            ' Both globals are pointed at the local server, because the download uses them.
            mPathUrl = "http://" & mSvr
            ' Yes answers the question the menu item asks before it installs the document.
            Entorno.ResponderMensajes(DialogResult.Yes)
            Dim frm As New frmIar_MenuPrincipal
            frm.ManualDeoperaciónToolStripMenuItem.PerformClick()
            Assert.Equal("%PDF manual", File.ReadAllText(modPathPdf & "/ManualIar.pdf"))
            Assert.Contains(Entorno.Mensajes, Function(m) m.Contains("Documento instalado"))
        Finally
            ' Restores a host that is not the local server, so later tests do not download from a
            ' server that is being stopped.
            mSvr = "mainhost.example"
            proSitio.Kill()
            Directory.Delete(strSitio, True)
        End Try
    End Sub

    <Fact>
    Public Sub Cada_opcion_del_menu_abre_su_pantalla()
        Entorno.Preparar()
        Entorno.ResponderMensajes()
        ' What the screens need to stay open besides the script's classifications: an installed sale day.
        Entorno.Ejecutar(strBDOpe, "UPDATE OpePrm SET OpePrm_FecVta = @p0, OpePrm_UltNumSuc = '001' WHERE OpePrm_Cve = '0001'", Today.AddDays(-1))
        ' Each screen is closed once recorded, so the next menu item starts with no leftover
        ' screen.
        accPantalla = Sub(frmAbierta) frmAbierta.Close()
        tmrPantallas.Start()
        Dim frm As New frmIar_MenuPrincipal
        Dim lstOpciones As New Dictionary(Of ToolStripMenuItem, String) From {
            {frm.AltaTerminalesPosToolStripMenuItem, "frmIar_AltaTerminalesPos"}, {frm.AltaAlmacenesToolStripMenuItem, "frmIar_AltaAlmacen"},
            {frm.AltaLocalizacionesToolStripMenuItem, "frmIar_AltaLoc"}, {frm.AltaConceptosToolStripMenuItem, "frmIar_AltConcCtoJus"},
            {frm.AltaTablaDeReferenciaToolStripMenuItem, "frmIar_AltTabRef"}, {frm.AltaInstalarentaToolStripMenuItem, "frmIar_AltInsVtaPdv"},
            {frm.InstalarVentaToolStripMenuItem, "frmIar_AltInsVtaPdv"}, {frm.AltaRegistrarToolStripMenuItem, "frmIar_AltRegCdx"},
            {frm.RepTerminalesPosToolStripMenuItem1, "frmIar_ConsultarTerminalesPos"}, {frm.RepAlmacenesToolStripMenuItem1, "frmIar_ConsultaAlmacen"},
            {frm.RepLocalizacionesToolStripMenuItem1, "frmIar_ConsultarLocs"}, {frm.RepAltoMovimientoToolStripMenuItem, "frmIar_ConsultarAltoMov"},
            {frm.DefinirPeriodoToolStripMenuItem, "frmIar_ManPer"}, {frm.PeríodoToolStripMenuItem1, "frmIar_ManPer"}}
        Dim lstEsperadas As New List(Of String), lstVistas As New List(Of String)
        For Each kvOpcion In lstOpciones
            ' Cleared for each item. FirstOrDefault then gives the first screen this item opened,
            ' or Nothing if none opened.
            lstAbiertas.Clear()
            lstPrevias = Application.OpenForms.Cast(Of Form)().ToList()
            Try
                kvOpcion.Key.PerformClick()
            Catch ex As Exception
                ' An exception takes the first slot, with its stack trace, so the final comparison
                ' shows where an item failed instead of stopping the loop.
                lstAbiertas.Insert(0, ex.GetType().Name & " " & ex.StackTrace)
            End Try
            lstEsperadas.Add(kvOpcion.Key.Name & ": " & kvOpcion.Value)
            lstVistas.Add(kvOpcion.Key.Name & ": " & lstAbiertas.FirstOrDefault())
        Next
        ' Compares whole lists, so a single run reports every menu item whose screen differs.
        Assert.Equal(lstEsperadas, lstVistas)
    End Sub

End Class
