Namespace JalnoLor
Partial Public Class frmIar_MenuPrincipal
    Inherits System.Windows.Forms.Form

#Region " Altas "

    ''' <summary>
    ''' Each "Altas" handler shows a wait cursor, opens a new form modally and restores the default
    ''' cursor. ShowDialog blocks until the form is closed, so the default cursor is set back only
    ''' after the dialog is dismissed.
    ''' </summary>
    Private Sub AltaTerminalesPosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AltaTerminalesPosToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' A new instance is created on every click, so nothing typed in an earlier opening of the
        ' form carries over to the next one.
        Dim frmIar_AltaTerminalesPos As New frmIar_AltaTerminalesPos
        frmIar_AltaTerminalesPos.ShowDialog()
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub AltaAlmacenesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AltaAlmacenesToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_AltaAlmacen As New frmIar_AltaAlmacen
        frmIar_AltaAlmacen.ShowDialog()
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub AltaLocalizacionesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AltaLocalizacionesToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_AltaLoc As New frmIar_AltaLoc
        frmIar_AltaLoc.ShowDialog()
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Same pattern as the other Altas handlers. Only the form that opens differs.
    ''' </summary>
    Private Sub AltaConceptosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AltaConceptosToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_AltConcCtoJus As New frmIar_AltConcCtoJus
        frmIar_AltConcCtoJus.ShowDialog()
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub AltaTablaDeReferenciaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AltaTablaDeReferenciaToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_AltTabRef As New frmIar_AltTabRef
        frmIar_AltTabRef.ShowDialog()
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    '****************************************************************************
    '***** INSTALAR VENTA (Altas y Acceso directo) ******************************
    '****************************************************************************
    Private Sub AltaInstalarentaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AltaInstalarentaToolStripMenuItem.Click, InstalarVentaToolStripMenuItem.Click
        ' This one handler serves both the Altas menu item and the shortcut item, so both open the
        ' same form in the same way.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_AltInsVtaPdv As New frmIar_AltInsVtaPdv
        frmIar_AltInsVtaPdv.ShowDialog()
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Same pattern as the other Altas handlers, opening the frmIar_AltRegCdx form.
    ''' </summary>
    Private Sub AltaRegistrarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AltaRegistrarToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_AltRegCdx As New frmIar_AltRegCdx
        frmIar_AltRegCdx.ShowDialog()
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

#End Region

#Region " Reportes Interfase Pdv "

    Private Sub RepTerminalesPosToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepTerminalesPosToolStripMenuItem1.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_ConsultarTerminalesPos As New frmIar_ConsultarTerminalesPos
        ' modStaRep is raised to 1 just before the modal form opens and put back to 0 once it
        ' closes. The flag therefore reads 1 only while the dialog is open.
        modStaRep = 1
        frmIar_ConsultarTerminalesPos.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Same handling as the terminals report: modStaRep is 1 only while the warehouse query form is
    ''' open.
    ''' </summary>
    Private Sub RepAlmacenesToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepAlmacenesToolStripMenuItem1.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_ConsultaAlmacen As New frmIar_ConsultaAlmacen
        modStaRep = 1
        frmIar_ConsultaAlmacen.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Same handling again, for the locations query form.
    ''' </summary>
    Private Sub RepLocalizacionesToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepLocalizacionesToolStripMenuItem1.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_ConsultarLocs As New frmIar_ConsultarLocs
        modStaRep = 1
        frmIar_ConsultarLocs.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

#End Region

#Region " Mantenimiento, Acceso directo y Manuales "

    '****************************************************************************
    '***** DEFINIR PERIODO (Mantenimiento y Acceso directo) *********************
    '****************************************************************************
    Private Sub DefinirPeriodoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefinirPeriodoToolStripMenuItem.Click, PeríodoToolStripMenuItem1.Click
        ' This handler serves both the maintenance item and the period shortcut item.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_ManPer As New frmIar_ManPer()
        frmIar_ManPer.ShowDialog()
        ' The label is refreshed from modNomMes only after ShowDialog returns. A month changed in
        ' the period form then shows at once, but it shows only because this line comes after the
        ' dialog closes.
        lblNomMes.Text = modNomMes
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub ACercaDeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ACercaDeToolStripMenuItem.Click
        ' Chr(13) splits the message into three lines: the system name, the version from
        ' Application.ProductVersion, and the license key followed by the company name.
        MessageBox.Show("Sistema Interfase Pdv" & Chr(13) & "Versión " & Application.ProductVersion & Chr(13) & _
                        "Licencia " & modClaveLicencia & "  " & modNombreEmpresa, "Acerca de...", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub CalculadoraToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalculadoraToolStripMenuItem.Click
        ' GetEnvironmentVariable returns Nothing when windir is not set. The & operator treats
        ' Nothing as an empty string, so the path becomes "\system32\calc.exe" on the root of the
        ' current drive.
        strPathCalc = Environment.GetEnvironmentVariable("windir") & "\system32\calc.exe"
        Try
            ' The started process is kept in proLoc. If the start fails, for example because the
            ' file is not there, the exception message is shown under the title "Calculadora"
            ' instead of being raised.
            proLoc = Process.Start(strPathCalc)
        Catch ex As Exception
            ' Only the message text is shown. The exception is not logged or rethrown.
            MessageBox.Show(ex.Message.ToString, "Calculadora", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '****************************************************************************
    '***** MANUALES: se traen del servidor de documentos (claseManualUsuario) ***
    '****************************************************************************
    Private Sub ManualDeoperaciónToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManualDeoperaciónToolStripMenuItem.Click
        ' Proc_ManualUsuario is called without arguments, so modPathMan and modManualSis are set
        ' on every click, before the call.
        modPathMan = "/SierraDocs/Manuales/"
        modManualSis = "ManualIar.pdf"
        claManUsu.Proc_ManualUsuario()
    End Sub

    Private Sub ManualDeactualizacionesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManualDeactualizacionesToolStripMenuItem.Click
        modPathMan = "/SierraDocs/Manuales/"
        ' The folder is the same as for the operations manual; only the PDF name changes.
        modManualSis = "ActualizacionesIar.pdf"
        claManUsu.Proc_ManualUsuario()
    End Sub

#End Region

End Class
End Namespace
