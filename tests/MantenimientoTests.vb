Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' Mantenimiento (M1, M3, M4, M5) and the consult screens of R5, R6 and R7: each screen is opened
''' as its menu item opens it, works on the rows this class puts in BDOpe, and the test reads the
''' database, the screen or the report that frmIar_ImpReportes shows.
''' </summary>
Public Class MantenimientoTests
    Implements IDisposable

    ''' <summary>
    ''' Three consecutive days are used; the third lets the deletion test show that a row outside
    ''' the chosen range is left in place.
    ''' </summary>
    Private Shared ReadOnly datDia1 As New Date(2026, 3, 10)
    Private Shared ReadOnly datDia2 As New Date(2026, 3, 11)
    Private Shared ReadOnly datDia3 As New Date(2026, 3, 12)
    ''' <summary>
    ''' A WinForms timer with a 100 ms interval; WithEvents is what lets tmrReporte_Tick use
    ''' Handles. Its ticks run on the UI message loop, so they can fire while a print click is still
    ''' inside its handler.
    ''' </summary>
    Private WithEvents tmrReporte As New Timer With {.Interval = 100}
    Private strReporte As String
    ''' <summary>
    ''' Holds only the screen most recently opened by Abrir, and Dispose closes only that one.
    ''' </summary>
    Private frmPantalla As Form

    ''' <summary>
    ''' xUnit builds a new instance for each Fact, so this setup and Dispose run around every test.
    ''' </summary>
    Public Sub New()
        Preparar()
        modVecCom = StrDup(250, "0")
        modVecFac = StrDup(250, "0")
        ResponderMensajes()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If frmPantalla IsNot Nothing Then frmPantalla.Close() : frmPantalla.Dispose()
        modStaRep = 0
        ' These are the tables the tests seed, so each test starts from what it inserts itself and
        ' not from leftovers of another test.
        Vaciar("OpeAnv", "OpeRot", "OpeLoc", "OpeAlm", "IarSeguridad", "OpePlu", "OpeRec", "OpePos", "OpeIar", "OpeVnc")
    End Sub

    Private Shared Sub Vaciar(ByVal ParamArray strTablas() As String)
        For Each strTabla As String In strTablas
            Ejecutar(modstrBDOpe, "DELETE FROM " & strTabla)
        Next
    End Sub

    ''' <summary>Opens the screen as its menu item does (the report items with modStaRep 1).</summary>
    Private Function Abrir(Of T As {Form, New})(Optional ByVal intStaRep As Integer = 0) As T
        ' Set before New T so the value is already in place while the screen is built and shown.
        modStaRep = intStaRep
        frmPantalla = New T
        frmPantalla.Show()
        Esperar()
        Return CType(frmPantalla, T)
    End Function

    ''' <summary>Clicks the print button and returns the report frmIar_ImpReportes shows.</summary>
    Private Function Imprimir(ByVal btnImprimir As ToolStripButton) As String
        ' Reset first, so a click that shows no report returns an empty string rather than the
        ' previous report's text.
        strReporte = ""
        ' Started before the click because PerformClick returns only when the click handler does;
        ' if the report window is modal, only a tick can read it and close it.
        tmrReporte.Start()
        btnImprimir.PerformClick()
        tmrReporte.Stop()
        Return strReporte
    End Function

    Private Sub tmrReporte_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrReporte.Tick
        ' ToList copies the list first, because closing a form changes Application.OpenForms while
        ' it is being enumerated.
        For Each frmRep As frmIar_ImpReportes In Application.OpenForms.OfType(Of frmIar_ImpReportes).ToList()
            ' A number frmIar_ImpReportes does not know leaves the viewer empty: no report.
            If frmRep.crvReporte.ReportSource IsNot Nothing Then
                Dim strArchivo As String = Path.GetTempFileName()
                ' The viewer's source is exported to a temporary PDF so the test can search the
                ' report's text.
                CType(frmRep.crvReporte.ReportSource, ReportDocument).ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, strArchivo)
                strReporte = File.ReadAllText(strArchivo)
                File.Delete(strArchivo)
            End If
            ' Closed even when it holds no report, so the print click can return.
            frmRep.Close()
        Next
    End Sub

    ''' <summary>Two days of sales analysis: net 200 with a loss of 10, then net 100 with 4.</summary>
    Private Shared Sub Sembrar_Anv()
        Vaciar("OpeAnv", "OpeRot", "OpeLoc", "OpeAlm")
        Ejecutar(modstrBDOpe, "INSERT INTO OpeLoc VALUES ('1', 'BARRA')")
        Ejecutar(modstrBDOpe, "INSERT INTO OpeAlm VALUES ('001', 'ALMACEN BARRA', '', '', '0')")
        ' Each row's date is bound from datDia1 or datDia2 as @p0 and @p1. The 200 and 100 are the
        ' net sales that R5 and R6 add to 300.
        Ejecutar(modstrBDOpe, "INSERT INTO OpeAnv VALUES (@p0, '1', '1', '001', 1, 10, 4, 200, 32, 0, 80, 0, 0, '001'), (@p1, '1', '1', '001', 1, 10, 2, 100, 16, 0, 40, 0, 0, '001')", datDia1, datDia2)
        ' The last column holds the day's loss: 10 on the first day and 4 on the second.
        Ejecutar(modstrBDOpe, "INSERT INTO OpeRot VALUES (@p0, '1', 1, 10, 10, 10), (@p1, '1', 1, 10, 10, 4)", datDia1, datDia2)
    End Sub

    <Fact>
    Public Sub M1_Parametros_guardados_se_leen_de_nuevo()
        Dim strColumnas() As String = {"OpePrm_Suc", "OpePrm_NomSuc", "OpePrm_Iva", "OpePrm_Ivi", "OpePrm_VecCom", "OpePrm_SvrSmtp", "OpePrm_PtoSmtp"}
        ' OpePrm row 0001 is not emptied by Dispose, so the columns this test writes are saved
        ' here and written back in Finally.
        Dim datAntes As DataTable = Leer(modstrBDOpe, "SELECT " & String.Join(",", strColumnas) & " FROM OpePrm WHERE OpePrm_Cve = '0001'")
        Try
            Dim frm As frmIar_ManPrm = Abrir(Of frmIar_ManPrm)()
            frm.txtSuc.Text = "002" : frm.txtNomSuc.Text = "SUCURSAL NORTE" : frm.txtIva.Text = "8"
            frm.chkIvi.Checked = True : frm.chkCnt.Checked = True
            frm.txtSvrSmtp.Text = "127.0.0.1" : frm.txtPtoSmtp.Text = "2525"
            frm.GuardarToolStripButton.PerformClick()

            ' What the main form reads after the dialog, and the row itself.
            Assert.Equal("002", modNumLoc) : Assert.Equal("SUCURSAL NORTE", modNomLoc)
            ' Saving with chkCnt checked must leave "1" at character 10 of modVecCom, which the
            ' constructor set to all zeros.
            Assert.Equal("1", Mid(modVecCom, 10, 1))
            Dim datPrm As DataTable = Leer(modstrBDOpe, "SELECT * FROM OpePrm WHERE OpePrm_Cve = '0001'")
            Assert.Equal("002", CStr(datPrm.Rows(0)(119)).Trim)
            Assert.Equal("2525", CStr(datPrm.Rows(0)("OpePrm_PtoSmtp")).Trim)

            ' Reopening the screen shows the values it loads from the saved row, not what was
            ' typed into the first instance.
            frm = Abrir(Of frmIar_ManPrm)()
            Assert.Equal("SUCURSAL NORTE", frm.txtNomSuc.Text)
            Assert.True(frm.chkCnt.Checked And frm.chkIvi.Checked)
            Assert.Equal("127.0.0.1", frm.txtSvrSmtp.Text)
        Finally
            For Each strColumna As String In strColumnas
                ' Each saved column is written back as a parameter, so a NULL or a number is
                ' restored unchanged.
                Ejecutar(modstrBDOpe, "UPDATE OpePrm SET " & strColumna & " = @p0 WHERE OpePrm_Cve = '0001'", datAntes.Rows(0)(strColumna))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub M3_Borra_el_analisis_solo_de_los_dias_dados_y_con_confirmacion()
        Sembrar_Anv()
        ' A third day, outside the range chosen below, that must survive the deletion.
        Ejecutar(modstrBDOpe, "INSERT INTO OpeAnv VALUES (@p0, '1', '1', '001', 1, 10, 1, 50, 8, 0, 20, 0, 0, '001')", datDia3)
        Ejecutar(modstrBDOpe, "INSERT INTO OpeRot VALUES (@p0, '1', 1, 10, 10, 1)", datDia3)
        Dim frm As frmIar_ManBorAnv = Abrir(Of frmIar_ManBorAnv)()
        frm.dtpFecha1.Value = datDia1
        frm.dtpFecha2.Value = datDia2

        ' The confirmation is answered No, so all three analysis rows must remain.
        ResponderMensajes(DialogResult.No)
        frm.IniciarToolStripButton.PerformClick()
        Assert.Equal(3, Leer(modstrBDOpe, "SELECT * FROM OpeAnv").Rows.Count)

        ResponderMensajes(DialogResult.Yes)
        frm.IniciarToolStripButton.PerformClick()
        Dim datAnv As DataTable = Leer(modstrBDOpe, "SELECT OpeAnv_Fec FROM OpeAnv")
        ' Single() fails unless exactly one row is left, and that row must be the third day's.
        Assert.Equal(datDia3, CDate(datAnv.Rows.Cast(Of DataRow).Single()(0)).Date)
        ' The rotation rows are deleted for the same days, leaving only datDia3's.
        Assert.Equal(1, Leer(modstrBDOpe, "SELECT * FROM OpeRot").Rows.Count)
    End Sub

    <Fact>
    Public Sub M4_Seguridad_se_lista_filtra_imprime_y_se_borra()
        Vaciar("IarSeguridad")
        ' Three entries: user 0001 has two of them, and @p1 dates both the second and third rows.
        Ejecutar(modstrBDOpe, "INSERT INTO IarSeguridad (IarSeguridad_NumeroUsuario, IarSeguridad_NombreUsuario, IarSeguridad_Fecha, IarSeguridad_Hora, IarSeguridad_Tipo, IarSeguridad_Actividad) VALUES ('0001', 'ANA', @p0, '09:00', 'E', 'Entrada'), ('0002', 'LUIS', @p1, '10:00', 'R', 'Reporte: ventas'), ('0001', 'ANA', @p1, '18:00', 'S', 'Salida')", datDia1, datDia2)
        Dim frm As frmIar_ConsultarSeguridad = Abrir(Of frmIar_ConsultarSeguridad)()
        Assert.Equal("3", frm.lblTot.Text)
        frm.txtUsu.Text = "0001"
        ' Typing the user number filters at once, leaving ANA's two entries.
        Assert.Equal("2", frm.lblTot.Text)
        frm.cmbTip.SelectedIndex = 2
        ' Classification index 2 leaves one entry, and the report below shows it is the "Salida"
        ' entry, not the "Entrada".
        Assert.Equal("1", frm.lblTot.Text)
        Dim strRep As String = Imprimir(frm.ImprimirToolStripButton1)
        Assert.Contains("Salida", strRep)
        Assert.DoesNotContain("Entrada", strRep)

        Dim frmBor As frmIar_BorrarSeguridad = Abrir(Of frmIar_BorrarSeguridad)()
        ' Setting the range from MinDate to MaxDate puts every seeded date inside it.
        frmBor.dtpFecha1.Value = frmBor.dtpFecha1.MinDate
        frmBor.dtpFecha2.Value = frmBor.dtpFecha2.MaxDate
        ResponderMensajes(DialogResult.Yes)
        frmBor.IniciarToolStripButton.PerformClick()
        ' Only the entry of the purge itself may be left.
        Assert.Equal(0, Leer(modstrBDOpe, "SELECT * FROM IarSeguridad WHERE IarSeguridad_Tipo <> 'P'").Rows.Count)
    End Sub

    <Fact>
    Public Sub M5_Auditoria_cuenta_plus_sin_receta_y_faltantes_de_la_tabla_de_referencia()
        Vaciar("OpePlu", "OpeRec", "OpePos", "OpeIar", "OpeAlm")
        Ejecutar(modstrBDOpe, "INSERT INTO OpePlu (OpePlu_Plu, OpePlu_Nom) VALUES ('10001', 'PASTEL'), ('10002', 'FLAN')")
        Ejecutar(modstrBDOpe, "INSERT INTO OpeRec (OpeRec_Cve, OpeRec_Des) VALUES ('510001', 'PASTEL')")
        Ejecutar(modstrBDOpe, "INSERT INTO OpePos VALUES ('01', 'CAJA BARRA'), ('02', 'CAJA TERRAZA')")
        Ejecutar(modstrBDOpe, "INSERT INTO OpeAlm VALUES ('001', 'ALMACEN BARRA', '', '', '0')")
        Ejecutar(modstrBDOpe, "INSERT INTO OpeIar VALUES ('0110001', '01', '10001', '001', '1', '10', '100', '1', '001')")
        Dim frm As frmIar_AuditoriaIar = Abrir(Of frmIar_AuditoriaIar)()
        ' One of two codes has no recipe; 2 terminals x 2 codes expect 4 reference rows, 1 exists.
        Assert.Equal("1", frm.lblPlus.Text)
        Assert.Equal("3", frm.lblReg.Text)
        ' Both frames are shown because both counts above are non-zero.
        Assert.True(frm.fraRec.Visible And frm.fraTr.Visible)
    End Sub

    <Fact>
    Public Sub R5_Perdidas_por_dia_se_calculan_filtran_e_imprimen()
        Sembrar_Anv()
        Dim frm As frmIar_ConsultarPerdidasDiaTot = Abrir(Of frmIar_ConsultarPerdidasDiaTot)(1)
        Assert.Equal("2", frm.lblTot.Text)
        ' Losses 10 + 4 = 14, shown with two decimals.
        Assert.Equal("14.00", frm.lblPer.Text)
        ' Loss percentage 14 / (200 + 100) × 100 = 4.67, shown as 4.7.
        Assert.Equal("4.7", frm.lblPpe.Text)
        frm.dtpFechaIni.Value = datDia2
        ' Starting the range on the second day leaves 4 / 100 × 100 = 4.0.
        Assert.Equal("4.0", frm.lblPpe.Text)
        Dim strRep As String = Imprimir(frm.ImprimirToolStripButton1)
        Assert.Contains("PERDIDAS POR DIA", strRep)
        Assert.Contains(datDia2.ToString(), strRep)
        ' The first day must be gone from the printed report as well as from the screen.
        Assert.DoesNotContain(datDia1.ToString(), strRep)
    End Sub

    <Fact>
    Public Sub R6_Perdidas_anual_se_calculan_e_imprimen()
        Sembrar_Anv()
        Dim frm As frmIar_ConsultarPerdidasAnuTot = Abrir(Of frmIar_ConsultarPerdidasAnuTot)(1)
        ' Both days fall in one year, so they form a single row whose net is 200 + 100 = 300.00.
        Assert.Equal("1", frm.lblTot.Text)
        Assert.Equal("300.00", frm.lblNeta.Text)
        Assert.Equal("4.7", frm.lblPpe.Text)
        Assert.Contains("PERDIDAS ANUAL", Imprimir(frm.ImprimirToolStripButton1))
    End Sub

    <Fact>
    Public Sub R7_Ventas_no_consideradas_se_listan_filtran_e_imprimen()
        Vaciar("OpeVnc", "OpePos")
        Ejecutar(modstrBDOpe, "INSERT INTO OpePos VALUES ('01', 'CAJA BARRA'), ('02', 'CAJA TERRAZA')")
        Ejecutar(modstrBDOpe, "INSERT INTO OpeVnc VALUES ('01', '10001', 'PASTEL', 2, 58, ''), ('02', '20001', 'CAFE', 1, 20, '')")
        Dim frm As frmIar_ConsultarVnc = Abrir(Of frmIar_ConsultarVnc)(1)
        ' 58 + 20 = 78.00 over both terminals.
        Assert.Equal("78.00", frm.lblImp.Text)
        frm.txtPos.Text = "02"
        ' Filtering to terminal 02 leaves only CAFE's 20.00.
        Assert.Equal("20.00", frm.lblImp.Text)
        Dim strRep As String = Imprimir(frm.ImprimirToolStripButton1)
        ' The filter line prints the terminal code followed by its OpePos name.
        Assert.Contains("02 CAJA TERRAZA", strRep)
        Assert.Contains("CAFE", strRep)
        Assert.DoesNotContain("PASTEL", strRep)
    End Sub

End Class
