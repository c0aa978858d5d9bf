Imports System.IO
Imports System.Reflection

''' <summary>
''' A1 Terminales Pos (frmIar_AltaTerminalesPos) and A5 Tabla de referencia (frmIar_AltTabRef): the
''' terminal and a PLU from the point of sale's catalog tied to a warehouse, saved, read back,
''' changed and deleted; the context-menu lookups hand their key back; a missing warehouse is refused.
''' </summary>
Public Class TablaReferenciaTests

    ''' <summary>
    ''' Runs accAccion on the form named strForma (a dialog shown with ShowDialog) one tick after it is
    ''' seen, once its Load has ended. Each call has its own timer, so dialogs can be nested.
    ''' </summary>
    Private Shared Sub AlAbrir(ByVal strForma As String, ByVal accAccion As Action(Of Form))
        ' The 150 ms timer is started before the caller opens the dialog, because ShowDialog
        ' blocks; its ticks then run inside the dialog's own message loop, so the action can reach
        ' the form while it is modal.
        Dim tmr As New Timer With {.Interval = 150}
        ' The first tick that finds the form only sets this flag, and the action runs on a later
        ' tick. That guarantees at least one full interval after the form became visible, so its
        ' Load handler has finished filling its controls.
        Dim bolVisto As Boolean = False
        AddHandler tmr.Tick, Sub()
                                 ' Forms are matched by type name and visibility only, so a hidden
                                 ' instance of the same form is ignored until it is shown.
                                 Dim frm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = strForma AndAlso f.Visible)
                                 If frm Is Nothing Then Return
                                 If Not bolVisto Then
                                     bolVisto = True
                                     Return
                                 End If
                                 ' The timer is disposed before the action runs. The action can
                                 ' open further modal dialogs whose message loops would tick this
                                 ' timer again and repeat the action on the same form.
                                 tmr.Dispose()
                                 accAccion(frm)
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>In a lookup: makes the row whose strColumna is strClave current and clicks Insertar.</summary>
    Private Shared Sub Elegir(ByVal frm As Form, ByVal strColumna As String, ByVal strClave As String)
        ' Uses the first DataGrid found in the depth-first walk, so a lookup form is expected to
        ' have that grid as its only or outermost grid.
        Dim grd As DataGrid = Controles(frm).OfType(Of DataGrid)().First()
        Dim dav As DataView = CType(grd.DataSource, DataView)
        ' Every matching row becomes current in turn, so the last match wins. When nothing
        ' matches, the current row stays where it was and Insertar is still clicked.
        For intI As Integer = 0 To dav.Count - 1
            If dav(intI)(strColumna).ToString.Trim = strClave Then grd.CurrentRowIndex = intI
        Next
        ' Clicks the first button on the first ToolStrip whose text contains Insertar, which
        ' closes the lookup with the chosen row.
        Controles(frm).OfType(Of ToolStrip)().First().Items.OfType(Of ToolStripButton)().First(Function(b) b.Text.Contains("Insertar")).PerformClick()
    End Sub

    ''' <summary>
    ''' Walks the control tree depth first, yielding each control and then all of its descendants,
    ''' so nested panels and tool strips are found too.
    ''' </summary>
    Private Shared Function Controles(ByVal ctl As Control) As IEnumerable(Of Control)
        Return ctl.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Controles(c)))
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, trimmed, or an empty string when no row comes
    ''' back; the tests use the empty string to mean the row is gone.
    ''' </summary>
    Private Shared Function Valor(ByVal strSql As String, ByVal ParamArray objValores() As Object) As String
        Dim datTabla As DataTable = Leer(modstrBDOpe, strSql, objValores)
        Return If(datTabla.Rows.Count = 0, "", datTabla.Rows(0)(0).ToString.Trim)
    End Function

    <Fact>
    Public Sub A1_Alta_cambio_y_baja_de_terminal_pos()
        Preparar()
        ResponderMensajes(DialogResult.Yes)
        Dim frm As New frmIar_AltaTerminalesPos
        frm.Show()
        Try
            frm.txtCve.Text = "98"
            frm.txtDesc.Text = "CAJA NOVENTA Y OCHO"
            ' The tests use button index 4 as save, shown by the row read back right after it.
            Entorno.PulsarBoton(frm.tbaPrincipal, 4)
            Assert.Equal("CAJA NOVENTA Y OCHO", Valor("SELECT OpePos_Des FROM OpePos WHERE OpePos_Cve = @p0", "98"))
            ' Typing the key again makes the form read the record back, which the next assert
            ' checks through the description box.
            frm.txtCve.Text = "98"
            Assert.Equal("CAJA NOVENTA Y OCHO", frm.txtDesc.Text)
            frm.txtDesc.Text = "CAJA 98"
            Entorno.PulsarBoton(frm.tbaPrincipal, 4)
            Assert.Equal("CAJA 98", Valor("SELECT OpePos_Des FROM OpePos WHERE OpePos_Cve = @p0", "98"))
            frm.txtCve.Text = "98"
            ' Index 8 deletes the record for the key in the box.
            Entorno.PulsarBoton(frm.tbaPrincipal, 8)
            Assert.Equal("", Valor("SELECT OpePos_Cve FROM OpePos WHERE OpePos_Cve = @p0", "98"))
        Finally
            frm.Close()
            ' The cleanup runs even when an assert fails, so a later run does not find terminal 98
            ' already stored.
            Ejecutar(modstrBDOpe, "DELETE FROM OpePos WHERE OpePos_Cve = @p0", "98")
        End Try
    End Sub

    <Fact>
    Public Sub A5_Plu_del_punto_de_venta_ligado_a_terminal_y_almacen()
        Preparar()
        modVecFac = StrDup(200, "0")
        modVecCom = StrDup(200, "0")
        modVecSup = "12345678"
        ' The current directory is saved here and restored in the Finally block, so a directory
        ' change during loading cannot leak into other tests.
        Dim strDir As String = CurDir()
        Ejecutar(modstrBDOpe, "INSERT INTO OpeAlm (OpeAlm_Clave, OpeAlm_Desc) VALUES ('901', 'COCINA')")
        Ejecutar(modstrBDOpe, "INSERT INTO OpeAlm (OpeAlm_Clave, OpeAlm_Desc) VALUES ('902', 'BARRA')")
        ' The point of sale: its catalog POS-B in \POS and its export program in the interface folder.
        Directory.CreateDirectory(mstrPathIar)
        ' Mid(CurDir(), 1, 2) keeps only the drive, for example C:, so the catalog lives at
        ' C:\POS\POS-B.
        Directory.CreateDirectory(Mid(CurDir(), 1, 2) & "\POS")
        ' The catalog has two pipe-separated records; the load asserts expect only 12345 to be
        ' imported and 10500 to be left out.
        File.WriteAllText(Mid(CurDir(), 1, 2) & "\POS\POS-B", "10500|CAT|CATEGORIA|0|0|0" & vbLf & "12345|HAMB|HAMBURGUESA SENCILLA|55.50|60|0" & vbLf)
        ' Climbs four levels above the test assembly's folder to reach the repository root that
        ' holds the stubs folder.
        Dim strRaiz As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(TablaReferenciaTests).Assembly.Location), "..", "..", "..", ".."))
        ' Copies the first SNC_Export.exe found under the stub's bin tree into the interface
        ' folder, overwriting any earlier copy.
        File.Copy(Directory.GetFiles(Path.Combine(strRaiz, "stubs", "SncExport", "bin"), "SNC_Export.exe", SearchOption.AllDirectories).First(), mstrPathIar & "\SNC_Export.exe", True)
        ResponderMensajes(DialogResult.Yes)
        Dim frm As New frmIar_AltTabRef
        frm.Show()
        Try
            frm.CargarToolStripButton1.PerformClick()
            Assert.Equal("HAMBURGUESA SENCILLA", Valor("SELECT OpePlu_Nom FROM OpePlu WHERE OpePlu_Plu = @p0", "12345"))
            Assert.Equal("", Valor("SELECT OpePlu_Nom FROM OpePlu WHERE OpePlu_Plu = @p0", "10500"))

            ' The new terminal, from the Pos context menu; its key comes back.
            AlAbrir("frmIar_AltaTerminalesPos", Sub(f)
                                                    Dim frmPos As frmIar_AltaTerminalesPos = CType(f, frmIar_AltaTerminalesPos)
                                                    frmPos.txtCve.Text = "97"
                                                    frmPos.txtDesc.Text = "CAJA PRUEBA"
                                                    Entorno.PulsarBoton(frmPos.tbaPrincipal, 4)
                                                    frmPos.Close()
                                                End Sub)
            frm.mnuAltPos.PerformClick()
            Assert.Equal("97", frm.txtPos.Text)
            Assert.Equal("CAJA PRUEBA", frm.lblPos.Text)

            ' Lookups hand their key back.
            AlAbrir("frmIar_ConsultaPlus", Sub(f) Elegir(f, "aPlu", "12345"))
            frm.mnuPlu.PerformClick()
            Assert.Equal("12345", frm.txtPlu.Text)
            ' Both the text box and modClavePlu are cleared so the next lookup has to supply 12345
            ' itself rather than leave the earlier value in place.
            frm.txtPlu.Text = ""
            modClavePlu = ""
            AlAbrir("frmIar_ConsultarPlusRec", Sub(f) Elegir(f, "aPlu", "12345"))
            frm.mnuConRegFal.PerformClick()
            Assert.Equal("12345", frm.txtPlu.Text)
            AlAbrir("frmIar_ConsultaAlmacen", Sub(f) Elegir(f, "aCve", "901"))
            frm.mnuAlm.PerformClick()
            Assert.Equal("901", frm.txtAlm.Text)
            ' Nested dialogs: inside the warehouse form a second timer is armed before its own
            ' lookup menu opens, and 902 travels back through both forms.
            AlAbrir("frmIar_AltaAlmacen", Sub(f)
                                              AlAbrir("frmIar_ConsultaAlmacen", Sub(g) Elegir(g, "aCve", "902"))
                                              CType(f, frmIar_AltaAlmacen).mnuConAlm.PerformClick()
                                              f.Close()
                                          End Sub)
            frm.mnuAltAlm.PerformClick()
            Assert.Equal("902", frm.txtAlm.Text)
            AlAbrir("frmIar_ConsultarTerminalesPos", Sub(f) Elegir(f, "aCve", "97"))
            ' Cleared first so the 97 asserted below has to come from the lookup.
            frm.txtPos.Text = ""
            frm.mnuConPos.PerformClick()
            Assert.Equal("97", frm.txtPos.Text)

            ' A missing warehouse is refused.
            frm.txtPlu.Text = "12345"
            ' Warehouse 999 was never inserted, so the save must be refused; key 9712345 is
            ' terminal 97 followed by PLU 12345.
            frm.txtAlm.Text = "999"
            frm.GuardarToolStripButton.PerformClick()
            Assert.Contains(Mensajes, Function(m) m.Contains("No existe el almacen 999"))
            Assert.Equal("", Valor("SELECT OpeIar_Alm FROM OpeIar WHERE OpeIar_Cve = @p0", "9712345"))

            ' Saved, read back, changed, deleted.
            For Each strAlm As String In {"901", "902"}
                frm.txtPos.Text = "97"
                frm.txtPlu.Text = "12345"
                frm.txtAlm.Text = strAlm
                frm.GuardarToolStripButton.PerformClick()
                Assert.Equal(strAlm, Valor("SELECT OpeIar_Alm FROM OpeIar WHERE OpeIar_Cve = @p0", "9712345"))
            Next
            ' Setting the terminal fills the grid with one row whose description is BARRA, showing
            ' the second save updated the row rather than adding one.
            frm.txtPos.Text = "97"
            Dim dav As DataView = CType(frm.grdCdx.DataSource, DataView)
            Assert.Equal(1, dav.Count)
            Assert.Equal("BARRA", dav(0)("aDal").ToString.Trim)
            frm.txtPlu.Text = "12345"
            frm.txtAlm.Text = "902"
            frm.BorrarToolStripButton.PerformClick()
            Assert.Equal("", Valor("SELECT OpeIar_Alm FROM OpeIar WHERE OpeIar_Cve = @p0", "9712345"))
        Finally
            frm.Close()
            ChDir(strDir)
            Ejecutar(modstrBDOpe, "DELETE FROM OpeIar WHERE OpeIar_Pos = '97'")
            Ejecutar(modstrBDOpe, "DELETE FROM OpePos WHERE OpePos_Cve = '97'")
            Ejecutar(modstrBDOpe, "DELETE FROM OpeAlm WHERE OpeAlm_Clave IN ('901', '902')")
            ' Every OpePlu and OpePlu2 row is removed, not only those this test loaded.
            Ejecutar(modstrBDOpe, "DELETE FROM OpePlu")
            Ejecutar(modstrBDOpe, "DELETE FROM OpePlu2")
            Directory.Delete(mstrPathIar, True)
            Directory.Delete(Mid(CurDir(), 1, 2) & "\POS", True)
        End Try
    End Sub

End Class
