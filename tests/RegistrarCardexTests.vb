''' <summary>
''' A7 Registrar en cardex: frmIar_AltRegCdx posts the consumption of the installed sale day
''' (OpeCua through vwCuaInsAlm) to a type "V" document in OpeDoc and its lines in OpeMov.
''' </summary>
Public Class RegistrarCardexTests
    Implements IDisposable

    Private Const strBDOpe As String = "BDOpe_" & Entorno.strLicencia & "_" & Entorno.strAno
    Private Shared ReadOnly datVenta As New Date(2026, 3, 15)

    ''' <summary>The installed day: branch 001, warehouse 001, 2.5 KG of one item worth 50.</summary>
    Private Shared Sub Instalar_Dia(ByVal bolConVenta As Boolean)
        Entorno.Preparar()
        modVecCom = StrDup(250, "0") ' interfase a contabilidad inactivada (posición 10)
        modVecFac = StrDup(250, "0")
        mMesAud = StrDup(12, "0")
        modCveCli = "00001"
        Vaciar()
        Entorno.Ejecutar(strBDOpe, "UPDATE OpePrm SET OpePrm_FecVta = @p0, OpePrm_UltNumSuc = @p1 WHERE OpePrm_Cve = '0001'",
                         datVenta, If(bolConVenta, "001", ""))
        Entorno.Ejecutar(strBDOpe, "INSERT INTO OpeSuc (OpeSuc_Cve, OpeSuc_Nom) VALUES ('001', 'SUCURSAL CENTRO')")
        Entorno.Ejecutar(strBDOpe, "INSERT INTO OpeIva (OpeIva_Clave, OpeIva_Por) VALUES ('1', 16)")
        Entorno.Ejecutar(strBDOpe, "INSERT INTO OpeAlm (OpeAlm_Clave, OpeAlm_Desc) VALUES ('001', 'COCINA')")
        Entorno.Ejecutar(strBDOpe, "INSERT INTO OpeIns (OpeIns_Cve, OpeIns_Des, OpeIns_Uco, OpeIns_Iva) VALUES ('100001', 'TOMATE', 'KG', '1')")
        Entorno.Ejecutar(strBDOpe, "INSERT INTO OpeCua VALUES ('05100001', '05', '100001', '1', '001', 2.5, 50)")
    End Sub

    ''' <summary>Opens the screen as its menu item does, answers its messages and registers.</summary>
    Private Shared Sub Registrar(ByVal resRespuesta As DialogResult)
        Entorno.ResponderMensajes(resRespuesta)
        Dim frm As New frmIar_AltRegCdx
        frm.Show()
        Entorno.Esperar(500)
        If Not frm.IsDisposed Then
            frm.RegistrarToolStripButton.PerformClick()
            Entorno.Esperar(500)
            If Not frm.IsDisposed Then frm.Close()
        End If
    End Sub

    ''' <summary>The tables the day and its posting fill, emptied.</summary>
    Private Shared Sub Vaciar()
        For Each strTabla As String In {"OpeMov", "OpeDoc", "OpeCua", "OpeIns", "OpeAlm", "OpeSuc", "OpeIva"}
            Entorno.Ejecutar(strBDOpe, "DELETE FROM " & strTabla)
        Next
    End Sub

    ''' <summary>Removes the test's rows, the day it set and the log folder SierraDocs\Pdv that the screen makes.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Vaciar()
        Entorno.Ejecutar(strBDOpe, "UPDATE OpePrm SET OpePrm_FecVta = NULL, OpePrm_UltNumSuc = NULL WHERE OpePrm_Cve = '0001'")
        Dim strPath As String = Mid(CurDir(), 1, 2) & "\SierraDocs"
        If IO.Directory.Exists(strPath) Then IO.Directory.Delete(strPath, True)
    End Sub

    <Fact>
    Public Sub Registra_el_consumo_del_dia_en_documento_y_cardex()
        Instalar_Dia(True)
        Registrar(DialogResult.OK)
        Dim datDoc As DataTable = Entorno.Leer(strBDOpe, "SELECT * FROM OpeDoc")
        Assert.Equal(1, datDoc.Rows.Count)
        Assert.Equal("V", CStr(datDoc.Rows(0)("OpeDoc_Tip")).Trim)
        Assert.Equal("000001", CStr(datDoc.Rows(0)("OpeDoc_Fac")).Trim)
        Assert.Equal(datVenta, CDate(datDoc.Rows(0)("OpeDoc_Fec")).Date)
        Dim datMov As DataTable = Entorno.Leer(strBDOpe, "SELECT * FROM OpeMov")
        Assert.Equal(1, datMov.Rows.Count)
        Assert.Equal(CStr(datDoc.Rows(0)("OpeDoc_Cve")).Trim, CStr(datMov.Rows(0)("OpeMov_Cve")).Trim)
        Assert.Equal(2.5D, CDec(datMov.Rows(0)("OpeMov_Can")))
        Assert.Equal(20D, CDec(datMov.Rows(0)("OpeMov_Uni")))
        Assert.Contains(Entorno.Mensajes, Function(s) s.Contains("registrada"))
    End Sub

    <Fact>
    Public Sub Registrar_otra_vez_el_mismo_dia_sustituye_sin_duplicar()
        Instalar_Dia(True)
        Registrar(DialogResult.OK)
        Registrar(DialogResult.Yes)
        Assert.Contains(Entorno.Mensajes, Function(s) s.Contains("ya fué registrada"))
        Assert.Equal(1, Entorno.Leer(strBDOpe, "SELECT * FROM OpeDoc").Rows.Count)
        Assert.Equal(1, Entorno.Leer(strBDOpe, "SELECT * FROM OpeMov").Rows.Count)
    End Sub

    <Fact>
    Public Sub Sin_venta_instalada_avisa_y_no_registra()
        Instalar_Dia(False)
        Registrar(DialogResult.OK)
        Assert.Contains(Entorno.Mensajes, Function(s) s.Contains("Primero debe instalar la venta."))
        Assert.Equal(0, Entorno.Leer(strBDOpe, "SELECT * FROM OpeDoc").Rows.Count)
    End Sub

End Class
