Imports System.IO

''' <summary>
''' A6 Instalar venta: frmIar_AltInsVtaPdv takes the point of sale's day backup (BKyyyymmdd.zip
''' with BDPdv\BDPdvyyyymmdd_Data.mdf), attaches it through the SQL Server stand-in and writes the
''' sale into BDOpe. Each test makes its own backup from its own rows.
''' </summary>
Public Class InstalarVentaTests
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run before the constructor body, so the prefix is taken from the current
    ''' folder left behind when the instance is created, before Preparar changes folder.
    ''' </summary>
    Private ReadOnly strUnidad As String = Mid(CurDir(), 1, 2)
    Private ReadOnly datDia As New Date(2026, 3, 10)

    ' Catálogos de la operación: terminal 61, localización 6, almacén 601, tipo 1, la tabla de
    ' referencia del plu 61111, su receta 561111 (0.25 del insumo 100001 con 10% de desperdicio);
    ' sin valores, las filas que la venta de las pruebas deja.
    Private Shared ReadOnly strFilas As String()() = {
        New String() {"OpePos", "OpePos_Cve = '61'", "'61', 'CAJA 61'"},
        New String() {"OpeLoc", "OpeLoc_Cve = '6'", "'6', 'LOCAL 6'"},
        New String() {"OpeAlm", "OpeAlm_Clave = '601'", "'601', 'ALMACEN 601', '', '', '0'"},
        New String() {"OpeIar", "OpeIar_Cve = '6161111'", "'6161111', '61', '61111', '601', '6', '11', '111', '0', '000'"},
        New String() {"OpeRec", "OpeRec_Cve = '561111'", "'561111', 'ENSALADA', 'PZA', '', '', '', '', '', '1', '', 0, 116, 30, 0"},
        New String() {"OpeCdx", "OpeCdx_Cve = '561111'", Nothing},
        New String() {"OpeIns", "OpeIns_Cve IN ('100001', '100002')", Nothing},
        New String() {"OpePlu", "OpePlu_Plu = '61111'", Nothing},
        New String() {"OpePlu2", "OpePlu2_Plu = '61111'", Nothing},
        New String() {"OpeVta", "OpeVta_Cve = '6161111'", Nothing},
        New String() {"OpeVpl", "OpeVpl_Plu = '61111'", Nothing},
        New String() {"OpeCta", "OpeCta_Cta = 'C1'", Nothing},
        New String() {"OpeCua", "OpeCua_Alm = '601'", Nothing},
        New String() {"OpeAnv", "OpeAnv_Loc = '6'", Nothing},
        New String() {"OpeRot", "OpeRot_Fec IN ('20260310', '20260202', '20260203', '" & Format(Today, "yyyyMMdd") & "')", Nothing},
        New String() {"OpeDoc", "OpeDoc_Cve = 'PRUEBAA6'", Nothing}}

    Public Sub New()
        Entorno.Preparar()
        ' Points mInstLoc at the same server that Preparar put in the connection strings.
        mInstLoc = modSvrSql
        ' Clears what an earlier run may have left, such as folders and rows with these fixed
        ' keys. Without it, the inserts below could hit duplicate keys.
        Dispose()
        For Each strCarpeta As String In {"/TrfIar", "/SierraBDBak/Pdv", "/SierraDocs/Pdv"}
            Directory.CreateDirectory(strUnidad & strCarpeta)
        Next
        For Each strFila As String() In strFilas
            ' Only entries with a values string are inserted. The rest are only deleted in
            ' Dispose, since the sale or the lines below write them.
            If strFila(2) IsNot Nothing Then Ejecutar(modstrBDOpe, "INSERT INTO " & strFila(0) & " VALUES (" & strFila(2) & ")")
        Next
        ' Recipe 561111 takes 0.25 of supply 100001 with 10 per cent waste, the figures behind the
        ' 0.55 expected after installing.
        Ejecutar(modstrBDOpe, "INSERT INTO OpeCdx (OpeCdx_Cve, OpeCdx_Ins, OpeCdx_Vol, OpeCdx_Pde) VALUES ('561111', '100001', 0.25, 10)")
        Ejecutar(modstrBDOpe, "INSERT INTO OpeIns (OpeIns_Cve, OpeIns_Des, OpeIns_Pan, OpeIns_Upc, OpeIns_Iva) VALUES ('100001', 'LECHUGA', 20, '', '0')")
        ' This supply's UPC and its IVA '1' are what Verificar compares against the sold line's
        ' IVA.
        Ejecutar(modstrBDOpe, "INSERT INTO OpeIns (OpeIns_Cve, OpeIns_Des, OpeIns_Pan, OpeIns_Upc, OpeIns_Iva) VALUES ('100002', 'REFRESCO', 8, '750100000001', '1')")
    End Sub

    ''' <summary>Removes what the tests leave: their folders (backups, unpacked database, reports) and rows.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ChDir(AppDomain.CurrentDomain.BaseDirectory)
        For Each strCarpeta As String In {"/TrfIar", "/SierraBDBak", "/SierraDocs"}
            If Directory.Exists(strUnidad & strCarpeta) Then Directory.Delete(strUnidad & strCarpeta, True)
        Next
        For Each strFila As String() In strFilas
            Ejecutar(modstrBDOpe, "DELETE FROM " & strFila(0) & " WHERE " & strFila(1))
        Next
        ' Undoes the sale date the install writes, so one test's date does not satisfy another's
        ' OpePrm assert.
        Ejecutar(modstrBDOpe, "UPDATE OpePrm SET OpePrm_FecVta = NULL, OpePrm_UltNumSuc = NULL WHERE OpePrm_Cve = '0001'")
        ' Resets the column on every row, not only the test's own.
        Ejecutar(modstrBDOpe, "UPDATE OpeTip SET OpeTip_Plu = NULL")
    End Sub

    ''' <summary>
    ''' The point of sale's day database: one file (the .mdf is SQLite for the stand-in) with the
    ''' tables of BDPdv.sql and a sale of two salads on account C1.
    ''' </summary>
    Private Function BasePdv(ByVal strArchivo As String) As String
        Directory.CreateDirectory(Path.GetDirectoryName(strArchivo))
        ' An empty file is attached under a fixed name, and the tables are then created in it.
        File.WriteAllBytes(strArchivo, New Byte() {})
        Ejecutar("master", "EXEC sp_attach_db 'BDPdvPrueba', '" & strArchivo & "'")
        Try
            For Each strSql As String In Split(File.ReadAllText(Path.Combine(Environment.GetEnvironmentVariable("JALNOLOR_BD"), "BDPdv.sql")), vbLf & "GO")
                ' Keeps only batches that are not blank once "--" is removed and that contain
                ' CREATE, so that just the script's tables are built.
                If strSql.Replace("--", "").Trim <> "" AndAlso strSql.Contains("CREATE") Then Ejecutar("BDPdvPrueba", strSql)
            Next
            Ejecutar("BDPdvPrueba", "INSERT INTO PdvPlu (PdvPlu_Cve, PdvPlu_NomL, PdvPlu_NomC, PdvPlu_Mod, PdvPlu_Pre1) VALUES ('61111', 'ENSALADA VERDE', 'ENSALADA', '0', 116)")
            ' Two salads at 116, subtotal 232, are the sale that the install must turn into an
            ' OpeVta quantity of 2.
            Ejecutar("BDPdvPrueba", "INSERT INTO PdvCdx (PdvCdx_Ptr, PdvCdx_Pos, PdvCdx_Plu, PdvCdx_Hor, PdvCdx_Loc, PdvCdx_Can, PdvCdx_Sub, PdvCdx_SubCalc, PdvCdx_DscCalc, PdvCdx_IvaCalc, PdvCdx_Vod) VALUES ('C1', '61', '61111', '14:35', '6', 2, 232, 232, 0, 32, '0')")
            Ejecutar("BDPdvPrueba", "INSERT INTO PdvCta (PdvCta_Cta, PdvCta_Sub, PdvCta_Iva, PdvCta_Dsc) VALUES ('C1', 200, 32, 0)")
        Finally
            ' Detaching in Finally releases the name BDPdvPrueba even when a step fails, so the
            ' next call can attach again. It also leaves the file free to be zipped or attached as
            ' BDPdv.
            Ejecutar("master", "EXEC sp_detach_db 'BDPdvPrueba'")
        End Try
        Return strArchivo
    End Function

    ''' <summary>The day's backup BKyyyymmdd.zip in the Pdv backup folder.</summary>
    Private Sub Respaldo(ByVal datFecha As Date)
        Dim strDia As String = Format(datFecha, "yyyyMMdd")
        Dim strTemporal As String = Path.Combine(Path.GetTempPath(), "bk" & strDia)
        ' Removes a folder left by an earlier call, so nothing stale ends up in the zip.
        If Directory.Exists(strTemporal) Then Directory.Delete(strTemporal, True)
        BasePdv(strTemporal & "/BDPdv/BDPdv" & strDia & "_Data.mdf")
        ' An empty log file is placed beside the data file, so the zip holds the pair.
        File.WriteAllBytes(strTemporal & "/BDPdv/BDPdv" & strDia & "_Log.ldf", New Byte() {})
        ' ZipFile está en System.IO.Compression.FileSystem, que el programa ya carga.
        Type.GetType("System.IO.Compression.ZipFile, System.IO.Compression.FileSystem, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089") _
            .GetMethod("CreateFromDirectory", {GetType(String), GetType(String)}) _
            .Invoke(Nothing, New Object() {strTemporal, strUnidad & "/SierraBDBak/Pdv/BK" & strDia & ".zip"})
        ' Only the zip remains. The constructor's Dispose deletes SierraBDBak, so each test's
        ' CreateFromDirectory finds no zip already at the target.
        Directory.Delete(strTemporal, True)
    End Sub

    ''' <summary>The screen as its menu item opens it, on the given date.</summary>
    Private Function Pantalla(ByVal datFecha As Date) As frmIar_AltInsVtaPdv
        Dim frm As New frmIar_AltInsVtaPdv
        ' Show runs Load, and Esperar lets it finish. The date is set afterwards, so any date Load
        ' puts in the picker is replaced.
        frm.Show()
        Esperar()
        frm.dtpFecha.Value = datFecha
        Return frm
    End Function

    Private Function Cuenta(ByVal strSql As String, ByVal ParamArray objValores() As Object) As Integer
        ' Number of rows the query returns in the operations database.
        Return Leer(modstrBDOpe, strSql, objValores).Rows.Count
    End Function

    <Fact>
    Public Sub Instalar_registra_la_venta_del_dia_desde_su_respaldo()
        Respaldo(datDia)
        ' Emptied so that exactly one OpeAnv row for the day shows one install.
        Ejecutar(modstrBDOpe, "DELETE FROM OpeAnv WHERE OpeAnv_Fec = @p0", Format(datDia, "yyyyMMdd"))
        ResponderMensajes()
        Dim frm As frmIar_AltInsVtaPdv = Pantalla(datDia)
        frm.InstalarToolStripButton.PerformClick()
        Esperar()
        frm.Close()

        Dim datVta As DataTable = Leer(modstrBDOpe, "SELECT OpeVta_Can, OpeVta_Alm FROM OpeVta WHERE OpeVta_Cve = '6161111'")
        Assert.Equal(1, datVta.Rows.Count)
        Assert.Equal(2D, CDec(datVta.Rows(0)(0)))
        Assert.Equal("601", CStr(datVta.Rows(0)(1)))
        Assert.Equal(1, Cuenta("SELECT * FROM OpeAnv WHERE OpeAnv_Fec = @p0 AND OpeAnv_Loc = '6' AND OpeAnv_Alm = '601'", Format(datDia, "yyyyMMdd")))
        Assert.Equal(1, Cuenta("SELECT * FROM OpeCta WHERE OpeCta_Cta = 'C1'"))
        ' 2 ensaladas x 0.25 de lechuga x 1.10 de desperdicio
        Assert.Equal(0.55D, CDec(Leer(modstrBDOpe, "SELECT OpeCua_Can FROM OpeCua WHERE OpeCua_Cve = '61100001601'").Rows(0)(0)))
        Assert.Equal(1, Cuenta("SELECT * FROM OpePrm WHERE OpePrm_Cve = '0001' AND OpePrm_FecVta = @p0", Format(datDia, "yyyyMMdd")))
        ' ToShortDateString follows the current culture, as the activity text written by the
        ' screen is expected to.
        Assert.True(Cuenta("SELECT * FROM IarSeguridad WHERE IarSeguridad_Actividad LIKE @p0", "%Instalación de venta Loc%" & datDia.ToShortDateString & "%") > 0)
        Assert.Contains(Mensajes, Function(m) m.Contains("VENTA CUANTIFICADA CORRECTAMENTE"))
    End Sub

    ''' <summary>A recipe line without a waste percentage is quantified with none.</summary>
    <Fact>
    Public Sub Instalar_cuantifica_el_insumo_sin_porcentaje_de_desperdicio()
        Respaldo(datDia)
        Ejecutar(modstrBDOpe, "DELETE FROM OpeAnv WHERE OpeAnv_Fec = @p0", Format(datDia, "yyyyMMdd"))
        ' Sets the waste to NULL, not 0, so the quantity must come out as 2 × 0.25 = 0.5.
        Ejecutar(modstrBDOpe, "UPDATE OpeCdx SET OpeCdx_Pde = NULL WHERE OpeCdx_Cve = '561111'")
        ResponderMensajes()
        Dim frm As frmIar_AltInsVtaPdv = Pantalla(datDia)
        frm.InstalarToolStripButton.PerformClick()
        Esperar()
        frm.Close()

        ' 2 ensaladas x 0.25 de lechuga
        Assert.Equal(1, Cuenta("SELECT * FROM OpeCua WHERE OpeCua_Cve = '61100001601'"))
        Assert.Equal(0.5D, CDec(Leer(modstrBDOpe, "SELECT OpeCua_Can FROM OpeCua WHERE OpeCua_Cve = '61100001601'").Rows(0)(0)))
    End Sub

    ''' <summary>
    ''' S2: the unattended start opens the screen with mMet 1; its Load installs the day (mAud 1:
    ''' mdatFec1) with no message and closes.
    ''' </summary>
    <Fact>
    Public Sub Desatendido_instala_el_dia_y_cierra()
        Respaldo(datDia)
        Ejecutar(modstrBDOpe, "DELETE FROM OpeAnv WHERE OpeAnv_Fec = @p0", Format(datDia, "yyyyMMdd"))
        ResponderMensajes()
        mMet = 1
        mAud = 1
        ' In unattended mode Load installs this date by itself, without the Instalar button.
        mdatFec1 = datDia
        Dim frm As New frmIar_AltInsVtaPdv
        Try
            frm.Show()
            Esperar()
        Finally
            ' Restored in Finally, so later tests are not unattended even if Show throws.
            mMet = 0
            mAud = 0
        End Try

        ' Load closes the screen itself when it is done.
        Assert.True(frm.IsDisposed)
        Assert.Empty(Mensajes)
        Assert.Equal(2D, CDec(Leer(modstrBDOpe, "SELECT OpeVta_Can FROM OpeVta WHERE OpeVta_Cve = '6161111'").Rows(0)(0)))
        Assert.Equal(1, Cuenta("SELECT * FROM OpePrm WHERE OpePrm_Cve = '0001' AND OpePrm_FecVta = @p0", Format(datDia, "yyyyMMdd")))
    End Sub

    <Fact>
    Public Sub Instalar_sin_respaldo_del_dia_avisa_y_no_registra()
        ' Respaldo is not called for the day before, so no backup exists for it.
        Dim datSinRespaldo As Date = datDia.AddDays(-1)
        ResponderMensajes()
        Dim frm As frmIar_AltInsVtaPdv = Pantalla(datSinRespaldo)
        frm.InstalarToolStripButton.PerformClick()
        Esperar()
        frm.Close()

        Assert.Contains(Mensajes, Function(m) m.Contains("No localizó la venta solicitada"))
        Assert.Contains(Mensajes, Function(m) m.Contains("Error al instalar Venta del dia " & datSinRespaldo.ToShortDateString))
        Assert.Equal(0, Cuenta("SELECT * FROM OpeAnv WHERE OpeAnv_Fec = @p0", Format(datSinRespaldo, "yyyyMMdd")))
    End Sub

    <Fact>
    Public Sub Verificar_compara_el_iva_de_los_upc_vendidos_con_inventarios()
        Respaldo(datDia)
        ' Líneas de venta del punto de venta: el Upc 750100000001 con iva 0 (inventarios dice 1) y
        ' un Upc que no existe en inventarios.
        Dim strLinea1 As String = Space(125), strLinea2 As String
        ' Mid as a statement overwrites characters in place in the 125-space line. It writes
        ' fixed-width fields: the PLU at 31, the description at 37, the UPC at 49 and the IVA flag
        ' at 78.
        Mid(strLinea1, 9, 1) = "1"
        Mid(strLinea1, 31, 5) = "61222"
        Mid(strLinea1, 37, 12) = "REFRESCO"
        Mid(strLinea1, 49, 12) = "750100000001"
        ' IVA 0 against OpeIns's '1' for this UPC gives the "IVAS DIFERENTES" line.
        Mid(strLinea1, 78, 1) = "0"
        Mid(strLinea1, 80, 1) = "G"
        strLinea2 = strLinea1
        ' The second line differs only in a UPC that no OpeIns row has, which gives the "NO
        ' EXISTE" line.
        Mid(strLinea2, 49, 12) = "750199999999"
        File.WriteAllLines(strUnidad & "/TrfIar/order1.que", {strLinea1, strLinea2})
        ResponderMensajes(DialogResult.Yes)
        Dim frm As frmIar_AltInsVtaPdv = Pantalla(datDia)
        frm.VerificarToolStripButton.PerformClick()
        Esperar()
        frm.Close()

        Dim strIvas As String = File.ReadAllText(strUnidad & "/SierraDocs/Ivas.txt")
        Assert.Contains("IVAS DIFERENTES:   IVA UPC:0   IVA INS:1   PLU:61222", strIvas)
        Assert.Contains("NO EXISTE:  61222   750199999999", strIvas)
    End Sub

    <Fact>
    Public Sub Auditar_lista_las_ventas_instaladas_sin_registro_en_cardex()
        Dim datSinCardex As Date = New Date(2026, 2, 2), datConCardex As Date = New Date(2026, 2, 3)
        For Each datFecha As Date In {datSinCardex, datConCardex}
            Dim strFecha As String = Format(datFecha, "yyyyMMdd")
            ' Old rows for the date are deleted first, so a repeated run inserts no duplicates.
            ' Dispose also removes these OpeRot dates.
            Ejecutar(modstrBDOpe, "DELETE FROM OpeAnv WHERE OpeAnv_Fec = @p0", strFecha)
            Ejecutar(modstrBDOpe, "DELETE FROM OpeRot WHERE OpeRot_Fec = @p0", strFecha)
            Ejecutar(modstrBDOpe, "INSERT INTO OpeAnv VALUES (@p0, '6', '1', '601', 1, 1, 2, 200, 32, 0, 55, 0, 0, '000')", strFecha)
            Ejecutar(modstrBDOpe, "INSERT INTO OpeRot VALUES (@p0, '1', 1, 1, 100, 0)", strFecha)
        Next
        ' Only the second date gets a 'V' document, so the report must list the first date and not
        ' the second.
        Ejecutar(modstrBDOpe, "INSERT INTO OpeDoc (OpeDoc_Cve, OpeDoc_Tip, OpeDoc_Fec) VALUES ('PRUEBAA6', 'V', @p0)", Format(datConCardex, "yyyyMMdd"))
        ResponderMensajes(DialogResult.Yes)
        Dim frm As frmIar_AltInsVtaPdv = Pantalla(datDia)
        frm.AuditarToolStripButton.PerformClick()
        Esperar()
        frm.Close()

        Dim strReporte As String = File.ReadAllText(strUnidad & "/SierraDocs/VentasNoRegEnCdx.txt")
        Assert.Contains("VENTAS NO REGISTRADAS EN CARDEX", strReporte)
        Assert.Contains(datSinCardex.ToShortDateString, strReporte)
        Assert.DoesNotContain(datConCardex.ToShortDateString, strReporte)
        Assert.Contains(Mensajes, Function(m) m.Contains("no estan registradas en cardex"))
    End Sub

    <Fact>
    Public Sub Venta_de_hoy_se_instala_de_la_base_del_pdv_en_linea()
        Dim strBase As String = Path.Combine(Path.GetTempPath(), "BDPdvHoy.mdf")
        BasePdv(strBase)
        Try
            ' A BDPdv that is already attached is detached first. The error thrown when there is
            ' none is ignored.
            Ejecutar("master", "EXEC sp_detach_db 'BDPdv'")
        Catch ex As Exception
        End Try
        ' The file just built is attached as BDPdv, the database the "today" option reads the
        ' current sale from.
        Ejecutar("master", "EXEC sp_attach_db 'BDPdv', '" & strBase & "'")
        Ejecutar(modstrBDOpe, "DELETE FROM OpeAnv WHERE OpeAnv_Fec = @p0", Format(Today, "yyyyMMdd"))
        Try
            ResponderMensajes()
            Dim frm As frmIar_AltInsVtaPdv = Pantalla(datDia)
            ' Checking the option moves the picker to today, whatever Pantalla set.
            frm.chkVtaHoy.Checked = True
            Assert.Equal(Today, frm.dtpFecha.Value.Date)
            frm.InstalarToolStripButton.PerformClick()
            Esperar()
            frm.chkVtaHoy.Checked = False
            ' Unchecking moves the date back before today.
            Assert.True(frm.dtpFecha.Value.Date < Today)
            frm.Close()
        Finally
            Ejecutar("master", "EXEC sp_detach_db 'BDPdv'")
            File.Delete(strBase)
        End Try
        ' Checked after the Finally has detached BDPdv. It counts the OpeAnv row the install wrote
        ' for today.
        Assert.Equal(1, Cuenta("SELECT * FROM OpeAnv WHERE OpeAnv_Fec = @p0 AND OpeAnv_Loc = '6'", Format(Today, "yyyyMMdd")))
    End Sub

End Class
