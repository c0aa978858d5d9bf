Imports System.IO
Imports System.Reflection
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' The report screens of the Reportes menu (R1 to R8): each is opened as its menu item opens it
''' (modStaRep 1), computes and shows the rows this class puts in BDOpe, is filtered through its
''' own boxes, and prints through frmIar_ImpReportes; the test reads the exported report.
''' </summary>
Public Class ReportesTests
    Implements IDisposable

    Private Shared ReadOnly datDia1 As New Date(2026, 3, 10)
    Private Shared ReadOnly datDia2 As New Date(2026, 3, 11)
    Private WithEvents tmrReporte As New Timer With {.Interval = 100}
    Private strReporte As String
    Private ReadOnly colVistos As New HashSet(Of Form)
    Private frmPantalla As Form
    Private ReadOnly strTrfIar As String = Mid(CurDir(), 1, 2) & "/TrfIar"
    Private ReadOnly bolTrfIar As Boolean = Not Directory.Exists(strTrfIar)
    Private ReadOnly lstCreados As New List(Of String)
    Private Shared ReadOnly strTablas() As String = {"OpeVta", "OpePlu", "OpeAlm", "OpePos", "OpeLoc", "OpeRec", "OpeIar", "OpeAnv",
                                                     "OpeRot", "OpeCua", "OpeIns", "OpeAju", "OpeVnc", "OpeJus", "OpeCli", "OpeSuc", "OpeCyd", "OpeIfi", "OpeCif"}

    Public Sub New()
        Preparar()
        ' Behind the licence the main form leaves these set from OpePrm and the branch.
        modVecCom = StrDup(136, "0") & "1" & StrDup(113, "0")
        modVecFac = StrDup(250, "0")
        modNumLoc = "001"
        modNomLoc = "SUCURSAL CENTRO"
        modIvi = "0"
        ' The start leaves the POS utilities in the TrfIar folder of the working drive.
        Directory.CreateDirectory(strTrfIar)
        For Each strArchivo As String In {"SNC_Export.exe", "posb"}
            If Not File.Exists(Path.Combine(strTrfIar, strArchivo)) Then File.WriteAllText(Path.Combine(strTrfIar, strArchivo), "") : lstCreados.Add(strArchivo)
        Next
        Sembrar()
        ResponderMensajes()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If frmPantalla IsNot Nothing Then frmPantalla.Close() : frmPantalla.Dispose()
        modStaRep = 0
        Ejecutar(modstrBDOpe, "UPDATE OpePrm SET OpePrm_Suc = '000', OpePrm_NomSuc = NULL")
        Ejecutar(modstrBDOpe, "UPDATE OpeTip SET OpeTip_Plu = NULL")
        For Each strTabla As String In strTablas
            Ejecutar(modstrBDOpe, "DELETE FROM " & strTabla)
        Next
        For Each strArchivo As String In lstCreados
            File.Delete(Path.Combine(strTrfIar, strArchivo))
        Next
        If bolTrfIar Then Directory.Delete(strTrfIar, True)
    End Sub

    ''' <summary>Two of everything: terminal 01 / location 1 / warehouse 001 / Alimentos (type 0) and
    ''' terminal 02 / location 2 / warehouse 002 / Bebidas (type 1), sold, quantified and analysed
    ''' on two days, with the inventory the leak screens read.</summary>
    Private Shared Sub Sembrar()
        For Each strTabla As String In strTablas
            Ejecutar(modstrBDOpe, "DELETE FROM " & strTabla)
        Next
        Dim O As String = modstrBDOpe
        Ejecutar(O, "UPDATE OpePrm SET OpePrm_Suc = '001', OpePrm_NomSuc = 'SUCURSAL CENTRO'")
        Ejecutar(O, "INSERT INTO OpeSuc (OpeSuc_Cve, OpeSuc_Nom) VALUES ('001', 'SUCURSAL CENTRO')")
        Ejecutar(O, "INSERT INTO OpePos VALUES ('01', 'CAJA BARRA'), ('02', 'CAJA TERRAZA')")
        Ejecutar(O, "INSERT INTO OpeLoc VALUES ('1', 'BARRA'), ('2', 'TERRAZA')")
        Ejecutar(O, "INSERT INTO OpeAlm VALUES ('001', 'ALMACEN BARRA', '', '', '0'), ('002', 'ALMACEN TERRAZA', '', '', '0')")
        Ejecutar(O, "UPDATE OpeTip SET OpeTip_Plu = CASE OpeTip_Cve WHEN '0' THEN 10 WHEN '1' THEN 5 END")
        Ejecutar(O, "INSERT INTO OpePlu (OpePlu_Plu, OpePlu_Nom, OpePlu_Tip) VALUES ('10001', 'PASTEL CHOCOLATE', '0'), ('20001', 'CAFE AMERICANO', '1')")
        Ejecutar(O, "INSERT INTO OpeRec (OpeRec_Cve, OpeRec_Des, OpeRec_Tip) VALUES ('010001', 'PASTEL', '0'), ('020001', 'CAFE', '1')")
        Ejecutar(O, "INSERT INTO OpeIar VALUES ('0110001', '01', '10001', '001', '1', '10', '100', '1', '001'), ('0220001', '02', '20001', '002', '2', '20', '200', '1', '001')")
        Ejecutar(O, "INSERT INTO OpeVta VALUES ('0110001', '01', '10001', '1', '001', 2, 116, 40, 60, 0, '010001', 0, 16, 0, '0', 0, '001', '1'), " &
                    "('0220001', '02', '20001', '2', '002', 5, 58, 10, 40, 0, '020001', 0, 8, 0, '0', 0, '001', '1')")
        Ejecutar(O, "INSERT INTO OpeIns (OpeIns_Cve, OpeIns_Des, OpeIns_Uco, OpeIns_Uan, OpeIns_Fco, OpeIns_Tip) VALUES ('100001', 'HARINA', 'KG', 'KG', 1, '0'), ('200001', 'CAFE GRANO', 'KG', 'KG', 1, '1')")
        Ejecutar(O, "INSERT INTO OpeCua VALUES ('01100001001', '01', '100001', '1', '001', 0.5, 20), ('02200001002', '02', '200001', '2', '002', 0.25, 10)")
        Ejecutar(O, "INSERT INTO OpeAju VALUES ('10001', 'PASTEL CHOCOLATE', 1, 58), ('20001', 'CAFE AMERICANO', 2, 23)")
        Ejecutar(O, "INSERT INTO OpeCli (OpeCli_Cve, OpeCli_Nom) VALUES ('00001', 'MERMA DE COCINA'), ('00002', 'CORTESIA GERENCIA')")
        Ejecutar(O, "INSERT INTO OpeJus VALUES ('00001', '1'), ('00002', '2')")
        Ejecutar(O, "INSERT INTO OpeCyd VALUES ('10001', 'PASTEL CHOCOLATE', 116, '', 100, 40, 0, 0, 0, 0, '1')")
        For Each strInv As String In {"OpeIfi", "OpeCif"}
            Ejecutar(O, "INSERT INTO " & strInv & " VALUES ('001100001', '001', '100001', 9, 9, 8, 7, 6, 5, 4, 3, 2, 1, 1, 1, 1), ('002200001', '002', '200001', 9, 9, 8, 7, 6, 5, 4, 3, 2, 1, 1, 1, 1)")
        Next
        For Each datDia As Date In {datDia1, datDia2}
            Ejecutar(O, "INSERT INTO OpeAnv VALUES (@p0, '1', '0', '001', 1, 10, 2, 100, 16, 0, 40, 0, 0, '001'), (@p0, '2', '1', '002', 1, 5, 5, 50, 8, 0, 10, 0, 0, '001')", datDia)
            Ejecutar(O, "INSERT INTO OpeRot VALUES (@p0, '0', 1, 10, 10, 0), (@p0, '1', 1, 5, 20, 0)", datDia)
        Next
    End Sub

    Private Shared Function Miembro(ByVal objDe As Object, ByVal strNombre As String) As Object
        Dim proMiembro As PropertyInfo = objDe.GetType.GetProperty(strNombre, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
        Return If(proMiembro Is Nothing, Nothing, proMiembro.GetValue(objDe))
    End Function

    ''' <summary>Opens the screen as its menu item does: modStaRep 1, then the form.</summary>
    Private Function Abrir(ByVal strForma As String) As Form
        If frmPantalla IsNot Nothing Then frmPantalla.Close() : frmPantalla.Dispose()
        modStaRep = 1
        frmPantalla = CType(Activator.CreateInstance(GetType(frmIar_ImpReportes).Assembly.GetType("JalnoLor." & strForma)), Form)
        frmPantalla.Show()
        Esperar()
        Return frmPantalla
    End Function

    ''' <summary>Clicks the screen's print button and returns the report frmIar_ImpReportes shows.</summary>
    Private Function Imprimir() As String
        strReporte = Nothing
        tmrReporte.Start()
        For Each strBoton As String In {"ImprimirToolStripButton1", "ImprimirToolStripButton", "tsImprimir"}
            If Miembro(frmPantalla, strBoton) IsNot Nothing Then CType(Miembro(frmPantalla, strBoton), ToolStripButton).PerformClick() : Exit For
        Next
        tmrReporte.Stop()
        Return strReporte
    End Function

    Private Sub tmrReporte_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrReporte.Tick
        For Each frmRep As frmIar_ImpReportes In Application.OpenForms.OfType(Of frmIar_ImpReportes).ToList()
            ' Read on the tick after it was first seen shown: by then ShowDialog is done building it.
            If Not frmRep.Visible OrElse frmRep.crvReporte.ReportSource Is Nothing OrElse colVistos.Add(frmRep) Then Continue For
            Dim strArchivo As String = Path.GetTempFileName()
            CType(frmRep.crvReporte.ReportSource, ReportDocument).ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, strArchivo)
            strReporte = File.ReadAllText(strArchivo)
            File.Delete(strArchivo)
            frmRep.Close()
            frmPantalla.Activate()
        Next
    End Sub

    ''' <summary>
    ''' A screen shows both sales, the filter box keeps one, and the printed report holds the kept
    ''' row and the filter line, not the other row.
    ''' </summary>
    Private Sub Reporte_con_filtro(ByVal strForma As String, ByVal strCaja As String, ByVal strValor As String, ByVal strClase As String,
                                   ByVal strQueda As String, ByVal strFuera As String, ByVal strLinea As String)
        Abrir(strForma)
        If strCaja <> "" Then CType(Miembro(frmPantalla, strCaja), Control).Text = strValor
        Esperar()
        Dim strTexto As String = Imprimir()
        Assert.NotNull(strTexto)
        Assert.StartsWith(strClase, strTexto)
        Assert.Contains(strQueda, strTexto)
        If strFuera <> "" Then Assert.DoesNotContain(strFuera, strTexto)
        Assert.Contains("Filtro=", strTexto)
        Assert.Contains(strLinea, strTexto.Substring(strTexto.IndexOf("Filtro=")).Split(CChar(vbCr))(0))
        Assert.Empty(Mensajes)
    End Sub

    ''' <summary>
    ''' The analyses by day, year and the leaks read OpeAnv: two days of two kinds; the day screens
    ''' are cut to the first day, and the report carries the period and the branch line.
    ''' </summary>
    Private Sub Analisis_del_periodo(ByVal strForma As String, ByVal strClase As String, ByVal strQueda As String)
        Abrir(strForma)
        Dim dtpFin As DateTimePicker = CType(Miembro(frmPantalla, "dtpFechaFin"), DateTimePicker)
        If dtpFin IsNot Nothing Then dtpFin.Value = datDia1
        Esperar()
        Dim strTexto As String = Imprimir()
        Assert.NotNull(strTexto)
        Assert.StartsWith(strClase, strTexto)
        Assert.Contains(strQueda, strTexto)
        Assert.Contains("001 SUCURSAL CENTRO", strTexto)
        If dtpFin IsNot Nothing Then
            Assert.Contains("FecVta=Del " & datDia1.ToShortDateString & " al " & datDia1.ToShortDateString, strTexto)
            Assert.DoesNotContain(datDia2.ToShortDateString & " ", strTexto.Substring(strTexto.IndexOf(vbCrLf & "aFec")))
        End If
        Assert.Empty(Mensajes)
    End Sub

    <Fact>
    Public Sub R1_Interfase_Pdv()
        Reporte_con_filtro("frmIar_ConsultaAlmacen", "txtNombre", "BARRA", "cyrAlmacen.rpt", "ALMACEN BARRA", "ALMACEN TERRAZA", "BARRA")
        Reporte_con_filtro("frmIar_ConsultarTerminalesPos", "txtNombre", "TERRAZA", "cyrTerminalesPos.rpt", "CAJA TERRAZA", "CAJA BARRA", "TERRAZA")
        Reporte_con_filtro("frmIar_ConsultarLocs", "txtNombre", "BARRA", "cyrLocalizaciones.rpt", "BARRA", "TERRAZA", "BARRA")
        Reporte_con_filtro("frmIar_ConsultarConCtoJus", "txtNombre", "MERMA", "cyrConCtoJus.rpt", "MERMA DE COCINA", "CORTESIA GERENCIA", "001 SUCURSAL CENTRO")
    End Sub

    <Fact>
    Public Sub R2_Venta_de_plus()
        Reporte_con_filtro("frmIar_CalcVtaPos", "txtPos", "01", "cyrVtaPluPos.rpt", "PASTEL CHOCOLATE", "CAFE AMERICANO", "01 CAJA BARRA")
        Reporte_con_filtro("frmIar_CalcVtaLoc", "txtLoc", "2", "cyrVtaPluPos2.rpt", "CAFE AMERICANO", "PASTEL CHOCOLATE", "2 TERRAZA")
        Reporte_con_filtro("frmIar_CalcVtaAlm", "txtAlm", "001", "cyrVtaPluAlm.rpt", "PASTEL CHOCOLATE", "CAFE AMERICANO", "001 ALMACEN BARRA")
        Reporte_con_filtro("frmIar_CalcVtaPlu", "txtPlu", "20001", "cyrVtaPluAlm2.rpt", "CAFE AMERICANO", "PASTEL CHOCOLATE", "20001")
    End Sub

    <Fact>
    Public Sub R3_Insumos_cuantificados()
        Reporte_con_filtro("frmIar_CuaVtaPos", "txtPos", "02", "cyrCuaInsPos.rpt", "CAFE GRANO", "HARINA", "02 CAJA TERRAZA")
        Reporte_con_filtro("frmIar_CuaVtaLoc", "txtLoc", "1", "cyrCuaInsLoc.rpt", "HARINA", "CAFE GRANO", "001 SUCURSAL CENTRO")
        Reporte_con_filtro("frmIar_CuaVtaAlm", "txtAlm", "002", "cyrCuaInsAlm.rpt", "CAFE GRANO", "HARINA", "002 ALMACEN TERRAZA")
        Reporte_con_filtro("frmIar_CuaVtaIns", "txtPlu", "100001", "cyrCuaInsIns.rpt", "HARINA", "CAFE GRANO", "100001")
    End Sub

    ''' <summary>
    ''' Insumos por almacén: with the grid filtered to one warehouse, "unidad de compra" converts the
    ''' row shown (0.25 KG at 2 per CAJA gives 0.125 CAJA), not the first row of the table.
    ''' </summary>
    <Fact>
    Public Sub R3_Unidad_de_compra_convierte_las_filas_filtradas()
        Ejecutar(modstrBDOpe, "UPDATE OpeIns SET OpeIns_Fco = 2, OpeIns_Uco = 'CAJA'")
        Abrir("frmIar_CuaVtaAlm")
        CType(Miembro(frmPantalla, "txtAlm"), Control).Text = "002"
        CType(Miembro(frmPantalla, "chkCom"), CheckBox).Checked = True
        Esperar()
        Dim davCua As DataView = CType(CType(Miembro(frmPantalla, "grdCdx"), DataGrid).DataSource, DataView)
        Assert.Equal(1, davCua.Count)
        Assert.Equal(0.125D, CDec(davCua(0)("aCan")))
        Assert.Equal("CAJA", CStr(davCua(0)("aUni")).Trim)
        Assert.Empty(Mensajes)
    End Sub

    <Fact>
    Public Sub R4_Analisis_de_la_venta()
        Reporte_con_filtro("frmIar_CalcAnvLocTip2", "", "", "cyrVtaLocaTip.rpt", "Alimentos", "", "POR LOCALIZACION")
        Reporte_con_filtro("frmIar_CalcAnvAlmTip", "", "", "cyrVtaAlmTip.rpt", "Bebidas", "", "POR ALMACEN")
        Reporte_con_filtro("frmIar_CalcAnvTip", "", "", "cyrVtaAlmTip3.rpt", "Alimentos", "", "POR CLASIFICACION")
    End Sub

    <Fact>
    Public Sub R5_Analisis_por_dia()
        Analisis_del_periodo("frmIar_CalcAnvDiaTot", "cyrAnvDiaTot.rpt", "VENTA TOTAL")
        Analisis_del_periodo("frmIar_CalcAnvDiaLoc", "cyrAnvDiaLoc.rpt", "TERRAZA")
        Analisis_del_periodo("frmIar_CalcAnvDiaAlm", "cyrAnvDiaLoc.rpt", "ALMACEN TERRAZA")
        Analisis_del_periodo("frmIar_CalcAnvDiaTip", "cyrVtaAlmTip3.rpt", "Alimentos")
    End Sub

    <Fact>
    Public Sub R6_Analisis_anual()
        Analisis_del_periodo("frmIar_CalcAnvAnuTot", "cyrAnvDiaTot.rpt", "ANUAL")
        Analisis_del_periodo("frmIar_CalcAnvAnuLoc", "cyrAnvDiaLoc.rpt", "TERRAZA")
        Analisis_del_periodo("frmIar_CalcAnvAnuAlm", "cyrAnvDiaLoc.rpt", "ALMACEN TERRAZA")
        Analisis_del_periodo("frmIar_CalcAnvAnuTip", "cyrVtaAlmTip3.rpt", "Alimentos")
    End Sub

    <Fact>
    Public Sub R7_Cortesias_ajustes_y_alto_movimiento()
        Reporte_con_filtro("frmIar_ConsultarAjustes", "", "", "cyrAju.rpt", "PASTEL CHOCOLATE", "", "001 SUCURSAL CENTRO")
        Reporte_con_filtro("frmIar_ConAnaAju", "", "", "cyrCyd.rpt", "PASTEL CHOCOLATE", "", "ANALISIS DE AJUSTES")
        Reporte_con_filtro("frmIar_ConsultarAltoMov", "txtPlu", "10001", "cyrAltoMov.rpt", "PASTEL CHOCOLATE", "CAFE AMERICANO", "10001 PASTEL CHOCOLATE")
    End Sub

    <Fact>
    Public Sub R8_Fugas_y_mermas()
        Analisis_del_periodo("frmIar_CalcFugAnuTot", "cyrFugAnuTot.rpt", "FUGAS ANUALES")
        Analisis_del_periodo("frmIar_CalcFugAnuTip", "cyrFugAnuTot.rpt", "ANUAL")
    End Sub

    ''' <summary>
    ''' Fugas y mermas and Análisis anual, total: the month counts each day's rotation once, however
    ''' many analysis rows the day has and though both days hold the same figures (2 plus, 6 lost).
    ''' </summary>
    <Fact>
    Public Sub R8_Rotacion_del_mes_una_vez_por_dia()
        Ejecutar(modstrBDOpe, "UPDATE OpeRot SET OpeRot_Per = 3")
        For Each strForma As String In {"frmIar_CalcFugAnuTot", "frmIar_CalcAnvAnuTot"}
            Dim davMes As DataView = CType(CType(Miembro(Abrir(strForma), "grdCdx"), DataGrid).DataSource, DataView)
            Assert.Equal(1, davMes.Count)
            Assert.Equal(4D, CDec(davMes(0)("aPlu")))
            Assert.Equal(12D, CDec(davMes(0)("aPer")))
        Next
        Assert.Empty(Mensajes)
    End Sub

    ''' <summary>"Todos" in the classification box lists every classification; one classification lists only its own.</summary>
    <Fact>
    Public Sub Todos_lista_cada_clasificacion()
        Abrir("frmIar_CalcAnvAnuTip")
        Dim cmbTip As ComboBox = CType(Miembro(frmPantalla, "cmbTip"), ComboBox)
        Dim Tipos = Function() CType(CType(Miembro(frmPantalla, "grdCdx"), DataGrid).DataSource, DataView).ToTable(True, "aTip").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("aTip"))).OrderBy(Function(s) s)
        cmbTip.SelectedIndex = cmbTip.Items.Count - 1
        Assert.Equal("Todos", cmbTip.Text)
        Assert.Equal({"0", "1"}, Tipos())
        cmbTip.SelectedIndex = 1
        Assert.Equal({"1"}, Tipos())
        Assert.Empty(Mensajes)
    End Sub

    ''' <summary>
    ''' The analyses by classification show the classification the box holds, on opening and after
    ''' Nuevo, though the branch box is left as it was.
    ''' </summary>
    <Fact>
    Public Sub Clasificacion_del_combo_filtra_al_abrir_y_con_nuevo()
        For Each strForma As String In {"frmIar_CalcAnvAnuTip", "frmIar_CalcAnvDiaTip", "frmIar_CalcFugAnuTip"}
            Abrir(strForma)
            Dim cmbTip As ComboBox = CType(Miembro(frmPantalla, "cmbTip"), ComboBox)
            Dim Tipos = Function() CType(CType(Miembro(frmPantalla, "grdCdx"), DataGrid).DataSource, DataView).ToTable(True, "aTip").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("aTip")))
            Assert.Equal({"0"}, Tipos())
            cmbTip.SelectedIndex = 1
            CType(Miembro(frmPantalla, "NuevoToolStripButton"), ToolStripButton).PerformClick()
            Esperar()
            Assert.Equal({CStr(cmbTip.SelectedIndex)}, Tipos())
        Next
        Assert.Empty(Mensajes)
    End Sub

    ''' <summary>
    ''' Venta por localización, the first time: the transfer folder lacks SNC_Export.exe, and the
    ''' screen copies it from the installation in Program Files.
    ''' </summary>
    <Fact>
    Public Sub R2_Venta_por_localizacion_copia_la_utileria_que_falta()
        Dim strPF As String = Mid(CurDir(), 1, 2) & "/ProgramFiles"
        Dim strInterfase As String = strPF & "/Software Ejemplo/interfase Pdv"
        Dim bolPF As Boolean = Not Directory.Exists(strPF)
        Environment.SetEnvironmentVariable("programfiles", strPF)
        Directory.CreateDirectory(strInterfase)
        File.WriteAllText(strInterfase & "/SNC_Export.exe", "utileria")
        File.Delete(Path.Combine(strTrfIar, "SNC_Export.exe"))
        Try
            Abrir("frmIar_CalcVtaLoc")
            Assert.Equal("utileria", File.ReadAllText(Path.Combine(strTrfIar, "SNC_Export.exe")))
            Assert.Empty(Mensajes)
        Finally
            Directory.Delete(If(bolPF, strPF, strPF & "/Software Ejemplo"), True)
        End Try
    End Sub

    ''' <summary>
    ''' A double-click on a row of Venta por almacén hands back its plu and closes the screen; so do
    ''' the screens whose view has no terminal.
    ''' </summary>
    <Fact>
    Public Sub Doble_clic_en_venta_por_almacen_devuelve_el_plu()
        For Each strForma As String In {"frmIar_CalcVtaAlm", "frmIar_CalcVtaLoc", "frmIar_CalcAnvAnuTip", "frmIar_CalcAnvDiaTip"}
            Abrir(strForma)
            modClavePlu = ""
            Dim grdCdx As DataGrid = CType(Miembro(frmPantalla, "grdCdx"), DataGrid)
            grdCdx.CurrentRowIndex = 0
            GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grdCdx, {EventArgs.Empty})
            Esperar()
            If strForma = "frmIar_CalcVtaAlm" Then Assert.Equal("10001", modClavePlu)
            Assert.NotEqual("", modClavePlu)
            Assert.False(frmPantalla.Visible)
        Next
        Assert.Empty(Mensajes)
    End Sub

    ''' <summary>With no sale installed (no POS-B file, position 137 off) the screen says so.</summary>
    <Fact>
    Public Sub Sin_venta_instalada_avisa()
        modVecCom = StrDup(250, "0")
        Abrir("frmIar_CalcAnvDiaTot")
        Assert.Contains(Mensajes, Function(m) m.Contains("No existe ninguna Venta instalada."))
    End Sub

End Class
