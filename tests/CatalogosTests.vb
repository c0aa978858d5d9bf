Imports System.Reflection

''' <summary>
''' The catalog screens opened as their menu items open them, behind the licence: A2 warehouses
''' (with the ledger account and its cost centres), A3 locations, A4 justified-cost concepts, and
''' the R1 consult screens that list and print what they saved.
''' </summary>
Public Class CatalogosTests
    Implements IDisposable

    ''' <summary>
    ''' Runs before each test. It answers Yes to every message box so that delete confirmations go
    ''' through. It clears modVecFac so that the warehouse form starts with the accounting link on
    ''' (A2_Almacenes checks for "Activada"). It then calls Dispose, so rows left by a run that
    ''' failed halfway cannot collide with the keys this test inserts.
    ''' </summary>
    Public Sub New()
        Preparar()
        modVecFac = Nothing
        ResponderMensajes(DialogResult.Yes)
        Dispose()
    End Sub

    ''' <summary>Removes the rows the tests make, before and after each.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' These keys cover every row that a test in this class inserts into BDOpe: warehouses 091,
        ' 092 and 097, branches 095 and 096, concept and customer 00042 (00043 is only looked up
        ' and never inserted), interface row 9799901, terminal 97 and PLU 99901.
        For Each strBorrar As String In {"OpeAlm WHERE OpeAlm_Clave IN ('091', '092', '097')", "OpeSuc WHERE OpeSuc_Cve IN ('095', '096')",
                                         "OpeJus WHERE OpeJus_Cve = '00042'", "OpeCli WHERE OpeCli_Cve IN ('00042', '00043')",
                                         "OpeIar WHERE OpeIar_Cve = '9799901'", "OpePos WHERE OpePos_Cve = '97'", "OpePlu WHERE OpePlu_Plu = '99901'"}
            Ejecutar(modstrBDOpe, "DELETE FROM " & strBorrar)
        Next
        ' Ledger rows live in the accounting database, so they are removed through modstrBDCnt;
        ' LIKE '1199%' takes the whole 1199 branch, from the major account down to 1199 0001 0002.
        For Each strBorrar As String In {"CntCat WHERE CntCat_Clave LIKE '1199%'", "CntCec WHERE CntCec_Clave = '012'", "CntCatSat WHERE CntCatSat_Cve = '101.01'"}
            Ejecutar(modstrBDCnt, "DELETE FROM " & strBorrar)
        Next
    End Sub

    ''' <summary>Clicks a button of an old-style ToolBar, which has no PerformClick.</summary>
    Private Shared Sub Tecla(ByVal ctl As Control, ByVal k As Keys)
        ' Calls the protected Control.OnKeyDown through reflection, so the control's KeyDown
        ' handling runs as if the key had been pressed; the tests send Enter to make a form look
        ' up the key typed so far.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, {New KeyEventArgs(k)})
    End Sub

    ''' <summary>Clicks btn; the dialog of type T it opens is handed to accion, which closes it.</summary>
    Private Shared Sub EnDialogo(Of T As Form)(ByVal btn As ToolStripButton, ByVal accion As Action(Of T))
        ' If the button shows T modally, PerformClick does not return until the dialog closes, so
        ' the dialog is handled from a timer that ticks inside the dialog's message loop and polls
        ' every 100 ms.
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim frm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                 ' Waits until a T is both open and visible, so accion works on a
                                 ' form that has already been shown and filled.
                                 If frm Is Nothing OrElse Not frm.Visible Then Return
                                 ' The timer is stopped before accion runs, because accion may
                                 ' click buttons that pump messages; a later tick could otherwise
                                 ' hand the same form over a second time.
                                 tmr.Stop()
                                 ' accion must close the dialog, or the PerformClick below never
                                 ' returns and the test hangs.
                                 accion(frm)
                             End Sub
        ' The timer is started before the click, because the click only returns once the dialog
        ' has closed.
        tmr.Start()
        btn.PerformClick()
    End Sub

    ''' <summary>The report that btn prints through frmIar_ImpReportes, as its viewer shows it.</summary>
    Private Shared Function Imprimir(ByVal btn As ToolStripButton) As String
        ' strReporte is filled inside the callback and returned after PerformClick comes back,
        ' which happens only once the viewer has been closed.
        Dim strReporte As String = ""
        EnDialogo(Of frmIar_ImpReportes)(btn, Sub(frm)
                                                  ' The text of the viewer's first child control is
                                                  ' taken as the rendered report, and the callers look
                                                  ' for record names in it.
                                                  strReporte = frm.crvReporte.Controls(0).Text
                                                  frm.Close()
                                              End Sub)
        Return strReporte
    End Function

    ''' <summary>
    ''' Returns an empty table when the key is not saved; the tests rely on this after refused saves
    ''' and after deletes.
    ''' </summary>
    Private Shared Function Almacen(ByVal strCve As String) As DataTable
        Return Leer(modstrBDOpe, "SELECT * FROM OpeAlm WHERE OpeAlm_Clave = @p0", strCve)
    End Function

    <Fact>
    Public Sub A2_Almacenes()
        ' Creates all three levels of account 1199, so that the form can check both the major
        ' account and whether an account is at its last level.
        For Each strCta As String In {"1199", "1199 0001", "1199 0001 0001"}
            Ejecutar(modstrBDCnt, "INSERT INTO CntCat (CntCat_Clave, CntCat_Nombre) VALUES (@p0, @p1)", strCta, "CUENTA " & strCta)
        Next
        Dim frm As New frmIar_AltaAlmacen
        frm.Show()
        Assert.Contains("Activada", frm.lblMsgBD.Text)

        ' Alta: name required, then the ledger account must exist in BDCnt at its last level.
        frm.txtCve.Text = "091"
        ' Toolbar button 8 acts as save in these tests (the checks after each press show a row
        ' written), and button 12 acts as delete.
        Entorno.PulsarBoton(frm.tbaPrincipal, 8)
        Assert.Equal("Este campo requiere información", frm.ErrorProv.GetError(frm.txtDesc))
        frm.txtDesc.Text = "ALMACEN DE PRUEBA"
        Entorno.PulsarBoton(frm.tbaPrincipal, 8)
        ' Between the save that had no account and the unknown major account 9999, both refusals
        ' reach Mensajes and no row is written.
        frm.txtCc1.Text = "9999"
        Assert.Contains(Mensajes, Function(s) s.Contains("No existe la cuenta contable"))
        Assert.Contains(Mensajes, Function(s) s.Contains("No existe la cuenta de mayor 9999"))
        Assert.Equal(0, Almacen("091").Rows.Count)
        ' 1199 0001 exists, but it has the child 1199 0001 0001, so it is not a last-level account
        ' and the save is refused.
        frm.txtCc1.Text = "1199"
        frm.txtCc2.Text = "0001"
        Entorno.PulsarBoton(frm.tbaPrincipal, 8)
        Assert.Contains(Mensajes, Function(s) s.Contains("Solo se permiten cuentas contables de último nivel"))
        ' With the third level the account is at its last level; the save stores the key in
        ' OpeAlm_Cta and copies the account's CntCat name into OpeAlm_Nom.
        frm.txtCc3.Text = "0001"
        Entorno.PulsarBoton(frm.tbaPrincipal, 8)
        Assert.Equal("1199 0001 0001", Almacen("091").Rows(0)("OpeAlm_Cta").ToString.Trim)
        Assert.Equal("CUENTA 1199 0001 0001", Almacen("091").Rows(0)("OpeAlm_Nom").ToString.Trim)

        ' Read back and changed: the key found is edited, never added twice.
        frm.txtCve.Text = "091"
        ' Typing an existing key is enough to load the saved row into the fields, including the
        ' account name shown in lblSub2.
        Assert.Equal("ALMACEN DE PRUEBA", frm.txtDesc.Text)
        Assert.Equal("CUENTA 1199 0001 0001", frm.lblSub2.Text)
        frm.txtDesc.Text = "ALMACEN CAMBIADO"
        Entorno.PulsarBoton(frm.tbaPrincipal, 8)
        ' Saving under the same key updates the description of the existing row.
        Assert.Equal("ALMACEN CAMBIADO", Almacen("091").Rows(0)("OpeAlm_Desc").ToString.Trim)

        ' R1 Almacenes lists and prints it.
        modStaRep = 1
        ' modStaRep is module-wide state; it is 1 only while the consult screen is in use and is
        ' put back to 0, so the forms that follow see the value they started with.
        Dim frmCon As New frmIar_ConsultaAlmacen
        frmCon.Show()
        ' Typing in the name filter narrows the grid's DataView, and "CAMBIADO" leaves the renamed
        ' warehouse as row 0.
        frmCon.txtNombre.Text = "CAMBIADO"
        Assert.Equal("091", CType(frmCon.grdAlm.DataSource, DataView)(0)("aCve").ToString.Trim)
        Assert.Contains("ALMACEN CAMBIADO", Imprimir(frmCon.tsImprimir))
        frmCon.Close()
        modStaRep = 0

        frm.txtCve.Text = "091"
        ' Button 12 deletes the loaded key; the Yes answer set in the constructor confirms the
        ' question, so the row is removed.
        Entorno.PulsarBoton(frm.tbaPrincipal, 12)
        Assert.Contains(Mensajes, Function(s) s.Contains("Desea borrar el registro?"))
        Assert.Equal(0, Almacen("091").Rows.Count)
        frm.Close()

        ' With the accounting link switched off in the parameters, no account is asked for.
        modVecFac = StrDup(10, "0")
        ' Mensajes is emptied so that the check below sees only what this second form raises; a
        ' vector of ten zeros makes the form report "Inactivada".
        Mensajes.Clear()
        frm = New frmIar_AltaAlmacen
        frm.Show()
        Assert.Contains("Inactivada", frm.lblMsgBD.Text)
        frm.txtCve.Text = "092"
        frm.txtDesc.Text = "SIN CUENTA"
        Entorno.PulsarBoton(frm.tbaPrincipal, 8)
        ' No message mentions an account and the column stays NULL, so with the link off the save
        ' neither asks for an account nor writes one.
        Assert.DoesNotContain(Mensajes, Function(s) s.Contains("cuenta"))
        Assert.True(IsDBNull(Almacen("092").Rows(0)("OpeAlm_Cta")))
        frm.Close()
    End Sub

    <Fact>
    Public Sub A2_Almacen_sin_interfase_conserva_su_cuenta_al_cambiar_el_nombre()
        ' The row is inserted already carrying an account and is then edited with the link off;
        ' the account must survive the rename, unlike 092 in A2_Almacenes, which was created
        ' without one and stays NULL.
        Ejecutar(modstrBDOpe, "INSERT INTO OpeAlm VALUES ('092', 'ALMACEN CON CUENTA', '1199 0001 0001', 'CUENTA 1199 0001 0001', '0')")
        modVecFac = StrDup(10, "0")
        Dim frm As New frmIar_AltaAlmacen
        frm.Show()
        frm.txtCve.Text = "092"
        frm.txtDesc.Text = "NOMBRE CAMBIADO"
        Entorno.PulsarBoton(frm.tbaPrincipal, 8)
        Assert.Equal("NOMBRE CAMBIADO", Almacen("092").Rows(0)("OpeAlm_Desc").ToString.Trim)
        Assert.Equal("1199 0001 0001", Almacen("092").Rows(0)("OpeAlm_Cta").ToString.Trim)
        frm.Close()
    End Sub

    <Fact>
    Public Sub A2_Cuenta_con_vector_de_centros_corto_se_graba()
        ' 101.01 is the grouping code given to the form in txtCodAgr before saving.
        Ejecutar(modstrBDCnt, "INSERT INTO CntCatSat VALUES ('101.01', '2', 'CAJA', '2')")
        For Each strCta As String In {"1199", "1199 0001"}
            Ejecutar(modstrBDCnt, "INSERT INTO CntCat (CntCat_Clave, CntCat_Nombre) VALUES (@p0, @p1)", strCta, "CUENTA " & strCta)
        Next
        ' The old account stores its cost-centre vector as the single character '1'. The save must
        ' still go through and write it back padded with zeros, so its first ten characters read
        ' 1000000000.
        Ejecutar(modstrBDCnt, "INSERT INTO CntCat (CntCat_Clave, CntCat_Nombre, CntCat_Cen, CntCat_CodAgr) VALUES ('1199 0001 0002', 'CUENTA VIEJA', '1', '101.01')")
        Dim frm As New frmIar_AltaCtaContab
        frm.Show()
        frm.txtCc1.Text = "1199"
        frm.txtCc2.Text = "0001"
        frm.txtCc3.Text = "0002"
        ' Enter in the fourth box makes the form look up the account typed in the first three;
        ' once the account is found, its name fills txtDesc.
        Tecla(frm.txtCc4, Keys.Enter)
        Assert.Equal("CUENTA VIEJA", frm.txtDesc.Text.Trim)
        frm.txtDesc.Text = "CUENTA CAMBIADA"
        frm.txtCodAgr.Text = "101.01"
        frm.GuardarToolStripButton.PerformClick()
        Dim datCta As DataTable = Leer(modstrBDCnt, "SELECT CntCat_Nombre, CntCat_Cen FROM CntCat WHERE CntCat_Clave = '1199 0001 0002'")
        Assert.Equal("CUENTA CAMBIADA", datCta.Rows(0)(0).ToString.Trim)
        Assert.Equal("1000000000", Left(datCta.Rows(0)(1).ToString, 10))
        frm.Close()
    End Sub

    <Fact>
    Public Sub A2_Cuenta_contable_con_centros_de_costo()
        ' Centre 012 and SAT code 101.01 exist only for this test, and Dispose deletes both.
        Ejecutar(modstrBDCnt, "INSERT INTO CntCec VALUES ('012', 'CENTRO DOCE')")
        Ejecutar(modstrBDCnt, "INSERT INTO CntCatSat VALUES ('101.01', '2', 'CAJA', '2')")
        For Each strCta As String In {"1199", "1199 0001"}
            Ejecutar(modstrBDCnt, "INSERT INTO CntCat (CntCat_Clave, CntCat_Nombre) VALUES (@p0, @p1)", strCta, "CUENTA " & strCta)
        Next
        Dim frm As New frmIar_AltaCtaContab
        frm.Show()

        ' A sub-account whose parent is missing is refused.
        frm.txtCc1.Text = "1199"
        ' CntCat has no 1199 0002, so 1199 0002 0001 has no parent and is refused.
        frm.txtCc2.Text = "0002"
        frm.txtCc3.Text = "0001"
        Tecla(frm.txtCc4, Keys.Enter)
        Assert.Contains(Mensajes, Function(s) s.Contains("No existe la estructura jerárquica"))

        ' 1199 0001 0002 is new, under the existing 1199 0001, so the form takes it as an
        ' addition.
        frm.txtCc1.Text = "1199"
        frm.txtCc2.Text = "0001"
        frm.txtCc3.Text = "0002"
        Tecla(frm.txtCc4, Keys.Enter)
        frm.txtDesc.Text = "CUENTA NUEVA"
        ' Centre 012 has no check box: frmIar_AsignarCec assigns it.
        EnDialogo(Of frmIar_AsignarCec)(frm.AsignarCCCCToolStripButton2,
            Sub(frmAsg)
                ' Centre 012 is found by its key rather than by row number, because its position
                ' depends on the other centres in BDCnt.
                Dim davCec As DataView = CType(frmAsg.grdCec.DataSource, DataView)
                For intR As Integer = 0 To davCec.Count - 1
                    If davCec(intR)("aCve").ToString.Trim = "012" Then frmAsg.grdCec.CurrentRowIndex = intR
                Next
                ' Asignar marks the selected centre, and Aceptar closes the dialog, which lets the
                ' PerformClick started by EnDialogo return.
                frmAsg.AsignarToolStripButton.PerformClick()
                frmAsg.AceptarToolStripButton.PerformClick()
            End Sub)
        frm.txtCodAgr.Text = "101.01"
        frm.GuardarToolStripButton.PerformClick()
        Dim datCta As DataTable = Leer(modstrBDCnt, "SELECT CntCat_Nombre, CntCat_Cen FROM CntCat WHERE CntCat_Clave = '1199 0001 0002'")
        Assert.Equal("CUENTA NUEVA", datCta.Rows(0)(0).ToString.Trim)
        ' Centre 012 is marked at position 12 of CntCat_Cen: eleven zeros followed by a 1.
        Assert.Equal("000000000001", Left(datCta.Rows(0)(1).ToString, 12))
        frm.Close()
    End Sub

    ''' <summary>An asterisk inside the name searched in the ledger accounts leaves the screen working.</summary>
    <Fact>
    Public Sub A2_Cuenta_buscada_con_asterisco()
        Ejecutar(modstrBDCnt, "INSERT INTO CntCat (CntCat_Clave, CntCat_Nombre) VALUES ('1199', 'CUENTA 1199')")
        Dim frm As New frmIar_CatCtaDesMay
        frm.Show()
        ' Sets the filter twice: first with an asterisk in the middle of the text, then with the
        ' plain name, which must still find exactly the one account 1199.
        frm.txtNombre.Text = "CUENTA*1199"
        frm.txtNombre.Text = "CUENTA 1199"
        Assert.Equal(1, CType(frm.grdCuenta.DataSource, DataView).Count)
        frm.Close()
    End Sub

    <Fact>
    Public Sub A3_Localizaciones()
        ' The branches the licence allows: as many as there are now, plus the one the test adds.
        modCnr = Leer(modstrBDOpe, "SELECT * FROM OpeSuc WHERE OpeSuc_Cve <> '000'").Rows.Count.ToString
        ' modCnr, set just above, holds the count as a string; if there are three branches besides
        ' 000, it is "3", and still 095 is accepted and 096 refused.
        Dim frm As New frmIar_AltaLoc
        frm.Show()

        frm.txtClave.Text = "095"
        frm.GuardarToolStripButton.PerformClick()
        ' Saving without a name marks cstrLoc1 through the ErrorProvider and writes nothing.
        Assert.Equal("Este campo requiere información", frm.ErrorProv.GetError(frm.cstrLoc1))
        frm.cstrLoc1.Text = "SUCURSAL DE PRUEBA"
        frm.ctxtIva.Text = "16"
        frm.GuardarToolStripButton.PerformClick()
        Dim datSuc As DataTable = Leer(modstrBDOpe, "SELECT * FROM OpeSuc WHERE OpeSuc_Cve = '095'")
        Assert.Equal("SUCURSAL DE PRUEBA", datSuc.Rows(0)("OpeSuc_Nom").ToString.Trim)

        ' Read back, changed, and listed by the lookup that Consultar opens.
        frm.txtClave.Text = "095"
        Assert.Equal("SUCURSAL DE PRUEBA", frm.cstrLoc1.Text)
        ' The IVA entered as 16 reads back as 16.0000, in the format the form gives the stored
        ' value.
        Assert.Equal("16.0000", frm.ctxtIva.Text)
        frm.cstrLoc1.Text = "SUCURSAL CAMBIADA"
        frm.GuardarToolStripButton.PerformClick()
        Assert.Equal("SUCURSAL CAMBIADA", Leer(modstrBDOpe, "SELECT OpeSuc_Nom FROM OpeSuc WHERE OpeSuc_Cve = '095'").Rows(0)(0).ToString.Trim)
        EnDialogo(Of frmIar_ConsultarLoc)(frm.ConsultarToolStripButton,
            Sub(frmLoc)
                ' Filters the lookup to the renamed branch, selects its first row and inserts it
                ' into the main form; this also closes the lookup, which EnDialogo needs.
                frmLoc.txtNombre.Text = "CAMBIADA"
                frmLoc.grdSuc.CurrentRowIndex = 0
                frmLoc.tsInsertar.PerformClick()
            End Sub)
        Assert.Equal("SUCURSAL CAMBIADA", frm.cstrLoc1.Text)
        ' Nuevo clears the form, so 096 is entered as a new branch rather than as an edit of 095.
        frm.NuevoToolStripButton.PerformClick()

        ' One branch more than the licence allows is refused.
        frm.txtClave.Text = "096"
        frm.cstrLoc1.Text = "OTRA SUCURSAL"
        frm.GuardarToolStripButton.PerformClick()
        ' The branch over the licence count raises this message, and the row is not written.
        Assert.Contains(Mensajes, Function(s) s.Contains("licencias de sucursal"))
        Assert.Equal(0, Leer(modstrBDOpe, "SELECT * FROM OpeSuc WHERE OpeSuc_Cve = '096'").Rows.Count)

        frm.txtClave.Text = "095"
        frm.BorrarToolStripButton.PerformClick()
        Assert.Equal(0, Leer(modstrBDOpe, "SELECT * FROM OpeSuc WHERE OpeSuc_Cve = '095'").Rows.Count)
        frm.Close()
    End Sub

    <Fact>
    Public Sub A4_Conceptos_de_costo_justificado()
        ' Customer 00042 exists so that key 42 is accepted; 43 is never inserted, so it stands for
        ' a missing customer.
        Ejecutar(modstrBDOpe, "INSERT INTO OpeCli (OpeCli_Cve, OpeCli_Nom) VALUES ('00042', 'COMIDA DEL PERSONAL')")
        Dim frm As New frmIar_AltConcCtoJus
        frm.Show()

        ' The key must be a customer.
        frm.txtCli.Text = "43"
        Tecla(frm.txtCli, Keys.Enter)
        ' An unknown customer is reported on txtCli through the ErrorProvider, not by a message
        ' box.
        Assert.Equal("No existe el cliente", frm.ErrorProv.GetError(frm.txtCli))
        frm.NuevoToolStripButton.PerformClick()

        ' Typed as 42, the key is taken as 00042, the customer inserted above, whose name then
        ' shows in lblCli.
        frm.txtCli.Text = "42"
        Tecla(frm.txtCli, Keys.Enter)
        Assert.Equal("COMIDA DEL PERSONAL", frm.lblCli.Text)
        frm.cmbTip.SelectedIndex = 1
        frm.GuardarToolStripButton.PerformClick()
        ' Combo index 1 is stored as type "1", the value the grid shows in aTip.
        Assert.Equal("1", CType(frm.grdConc.DataSource, DataView).Cast(Of DataRowView).Single(Function(r) r("aCve").ToString = "00042")("aTip").ToString)

        ' Saved again under the same key it is changed, not added.
        frm.txtCli.Text = "42"
        Tecla(frm.txtCli, Keys.Enter)
        frm.cmbTip.SelectedIndex = 0
        frm.GuardarToolStripButton.PerformClick()
        Dim datJus As DataTable = Leer(modstrBDOpe, "SELECT OpeJus_Tip FROM OpeJus WHERE OpeJus_Cve = '00042'")
        ' Single throws if the second save had added a row, so this proves the concept was updated
        ' in place with type 0.
        Assert.Equal("0", datJus.Rows.Cast(Of DataRow).Single()(0).ToString)

        ' R1 Conceptos lists and prints it.
        modStaRep = 1
        Dim frmCon As New frmIar_ConsultarConCtoJus
        frmCon.Show()
        ' The consult grid lists the concept by its key 00042.
        Assert.Contains(CType(frmCon.grdGpo.DataSource, DataView).Cast(Of DataRowView), Function(r) r("aCve").ToString = "00042")
        Assert.Contains("COMIDA DEL PERSONAL", Imprimir(frmCon.ImprimirToolStripButton))
        frmCon.Close()
        modStaRep = 0

        ' Consultar loads the concept picked in its lookup.
        EnDialogo(Of frmIar_ConsultarConCtoJus)(frm.ConsultarToolStripButton,
            Sub(frmJus)
                ' Filters by part of the customer name, picks the first row and inserts it back
                ' into the concept form.
                frmJus.txtNombre.Text = "PERSONAL"
                frmJus.grdGpo.CurrentRowIndex = 0
                frmJus.InsertarToolStripButton.PerformClick()
            End Sub)
        Assert.Equal("COMIDA DEL PERSONAL", frm.lblCli.Text)
        ' Deletes the concept loaded through the lookup; the constructor's Yes answer confirms.
        frm.BorrarToolStripButton.PerformClick()
        Assert.Equal(0, Leer(modstrBDOpe, "SELECT * FROM OpeJus WHERE OpeJus_Cve = '00042'").Rows.Count)
        frm.Close()
    End Sub

    <Fact>
    Public Sub A4_Concepto_de_un_cliente_que_no_existe_no_se_guarda()
        Dim frm As New frmIar_AltConcCtoJus
        frm.Show()
        frm.txtCli.Text = "43"
        Tecla(frm.txtCli, Keys.Enter)
        Assert.Equal("No existe el cliente", frm.ErrorProv.GetError(frm.txtCli))
        ' A missing customer leaves the save button disabled, so nothing can be written.
        Assert.False(frm.GuardarToolStripButton.Enabled)
        frm.Close()
    End Sub

    <Fact>
    Public Sub R1_Tabla_de_interfase()
        Ejecutar(modstrBDOpe, "INSERT INTO OpePos VALUES ('97', 'TERMINAL DE PRUEBA')")
        Ejecutar(modstrBDOpe, "INSERT INTO OpePlu (OpePlu_Plu, OpePlu_Nom) VALUES ('99901', 'PLU DE PRUEBA')")
        Ejecutar(modstrBDOpe, "INSERT INTO OpeAlm VALUES ('097', 'ALMACEN DE BARRA', NULL, NULL, '0')")
        ' The interface row ties terminal 97, PLU 99901 and warehouse 097 together; each is
        ' inserted first so that the consult and its report can show their names.
        Ejecutar(modstrBDOpe, "INSERT INTO OpeIar (OpeIar_Cve, OpeIar_Pos, OpeIar_Plu, OpeIar_Alm, OpeIar_Sta, OpeIar_NumSuc) VALUES ('9799901', '97', '99901', '097', '1', '000')")

        modStaRep = 1
        Dim frm As New frmIar_ConsultarTabRef
        frm.Show()
        frm.txtPos.Text = "97"
        frm.txtNombre.Text = "de prueba"
        ' The lower-case filter "de prueba" matches the upper-case names, and lblReg holds the
        ' resulting row count as text.
        Assert.Equal("1", frm.lblReg.Text)
        Dim strReporte As String = Imprimir(frm.tsImprimir)
        Assert.Contains("PLU DE PRUEBA", strReporte)
        Assert.Contains("ALMACEN DE BARRA", strReporte)
        frm.txtNombre.Text = "otro plu"
        ' A name with no match brings the count to 0.
        Assert.Equal("0", frm.lblReg.Text)
        frm.Close()
        modStaRep = 0

        ' A warehouse the interface table names cannot be deleted.
        Dim frmAlm As New frmIar_AltaAlmacen
        frmAlm.Show()
        frmAlm.txtCve.Text = "097"
        Entorno.PulsarBoton(frmAlm.tbaPrincipal, 12)
        ' 097 is named in OpeIar, so the delete is refused with this message and the row stays.
        Assert.Contains(Mensajes, Function(s) s.Contains("asignada en la tabla de referencia"))
        Assert.Equal(1, Almacen("097").Rows.Count)
        frmAlm.Close()
    End Sub

End Class
