' Opens the report and maintenance dialogs behind the main form's menu items. Each report handler
' sets a wait cursor and builds a new instance of its dialog form. It then raises the shared flag
' modStaRep to 1, shows the dialog modally, lowers the flag to 0 and restores the default cursor,
' so the flag is 1 only while a report dialog is open. Utility handlers use the same cursor and
' modal steps but leave modStaRep alone. After its dialog closes, the parameters handler also
' refreshes the location labels from modNumLoc and modNomLoc and reconnects to accounting.
Option Strict Off
Option Explicit On 

Imports System.Data.SqlClient
Namespace JalnoLor
Partial Public Class frmIar_MenuPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because it is nested in the form, other code refers to this structure as
    ''' frmIar_MenuPrincipal.CARPETA; it holds a single text field.
    ''' </summary>
    Public Structure CARPETA
        ''' <summary>
        ''' VBFixedString(2) makes the Visual Basic file functions such as FilePut and FileGet treat
        ''' Linea as exactly two characters, padding or truncating it. Ordinary assignments in code
        ''' do not enforce that length.
        ''' </summary>
        <VBFixedString(2)> Dim Linea As String
    End Structure

#Region " Reportes "

    '****************************************************************************
    '***** CONSULTAR Diccionario de Conceptos Justificables/No Justificables ***
    '****************************************************************************
    Private Sub RepConceptosToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepConceptosToolStripMenuItem1.Click
        ' Cursor.Current holds only until the next messages are processed, so the wait cursor
        ' mainly covers constructing the dialog on the next line. Once ShowDialog starts pumping
        ' messages, the dialog's own cursor takes over.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' A fresh instance is made on every click, so no field values or selections carry over
        ' from an earlier opening. The local variable reuses the class name, which Visual Basic
        ' allows.
        Dim frmIar_ConsultarConCtoJus As New frmIar_ConsultarConCtoJus
        ' The flag is raised after the constructor has already run, so the dialog's constructor
        ' sees the earlier value, normally 0. Its Load handler and any code running while it is
        ' open see 1.
        modStaRep = 1
        ' ShowDialog blocks this handler until the dialog closes, and the menu form cannot be used
        ' meanwhile, so only one report dialog can be open from here at a time.
        frmIar_ConsultarConCtoJus.ShowDialog()
        ' ShowDialog returns the same way for OK, Cancel or the close box, so the flag goes back
        ' to 0 however the dialog was closed.
        modStaRep = 0
        ' Puts back the default cursor in case the wait cursor is still set when the handler
        ' returns.
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    '****************************************************************************
    '***** CONSULTAR Diccionario de Tabla de Referencia *************************
    '****************************************************************************
    Private Sub RepTablaToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepTablaToolStripMenuItem1.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Each handler keeps its dialog in its own local variable, so nothing on the menu form
        ' points to the dialog after this handler ends.
        Dim frmIar_ConsultarTabRef As New frmIar_ConsultarTabRef
        ' The flag is set to 1 and back to 0, not counted up and down. That is enough only because
        ' the modal call keeps a second report dialog from opening while one is shown.
        modStaRep = 1
        frmIar_ConsultarTabRef.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    '****************************************************************************
    '***** REPORTES DE VTAS POR TERMINAL, LOCALIZACION, ALMACEN, Y CONCEPTO PLUS
    '****************************************************************************
    Private Sub RepVtaTerminalesPosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepVtaTerminalesPosToolStripMenuItem.Click
        ' The sales handlers differ only in the form they construct. The flag and cursor steps are
        ' written out in each handler, so any change to those steps must be repeated in every
        ' handler of this region.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CalcVtaPos As New frmIar_CalcVtaPos
        modStaRep = 1
        frmIar_CalcVtaPos.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' The Handles clause must keep the menu item's field name exactly as spelled,
    ''' RepVtaLocalizacionoolStripMenuItem, or the code no longer compiles. The sub's own name can
    ''' change freely.
    ''' </summary>
    Private Sub RepVtaLocalizacionoolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepVtaLocalizacionoolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CalcVtaLoc As New frmIar_CalcVtaLoc
        modStaRep = 1
        frmIar_CalcVtaLoc.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' sender and e are ignored. The dialog is told nothing about which item was clicked, and
    ''' everything it needs comes from its own code and shared values such as modStaRep.
    ''' </summary>
    Private Sub RepVtaAlmacenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepVtaAlmacenToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CalcVtaAlm As New frmIar_CalcVtaAlm
        modStaRep = 1
        frmIar_CalcVtaAlm.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub RepVtaPlusToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepVtaPlusToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CalcVtaPlu As New frmIar_CalcVtaPlu
        modStaRep = 1
        frmIar_CalcVtaPlu.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    '****************************************************************************
    '***** REPORTES DE INSUMOS POR TERMINAL, LOCALIZACION, ALMACEN, E INSUMO*****
    '****************************************************************************
    Private Sub RepInsTerminalPosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepInsTerminalPosToolStripMenuItem.Click
        ' The input handlers below follow the same steps as the sales handlers, using the
        ' frmIar_CuaVta forms in place of the frmIar_CalcVta forms.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CuaVtaPos As New frmIar_CuaVtaPos
        modStaRep = 1
        frmIar_CuaVtaPos.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub RepInsLocalizacionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepInsLocalizacionToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CuaVtaLoc As New frmIar_CuaVtaLoc
        modStaRep = 1
        frmIar_CuaVtaLoc.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub RepInsAlmacenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepInsAlmacenToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CuaVtaAlm As New frmIar_CuaVtaAlm
        modStaRep = 1
        frmIar_CuaVtaAlm.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Each input-report form is declared with As New, so its constructor runs on that line, before
    ''' modStaRep is raised on the next one.
    ''' </summary>
    Private Sub RepInsInsumoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepInsInsumoToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CuaVtaIns As New frmIar_CuaVtaIns
        modStaRep = 1
        frmIar_CuaVtaIns.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    '****************************************************************************
    '***** REPORTES DE ANALISIS DE ANVS POR LOC, ALMACEN, Y CLASIFICACION Y FUGA
    '****************************************************************************
    Private Sub RepAnaPorLocalizaciónToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepAnaPorLocalizaciónToolStripMenuItem.Click
        ' Which form appears is decided only by the New expression, not by the menu item's name.
        ' The localization entry opens frmIar_CalcAnvLocTip2, while the warehouse and
        ' classification entries open frmIar_CalcAnvAlmTip and frmIar_CalcAnvTip.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CalcAnvLocTip2 As New frmIar_CalcAnvLocTip2
        modStaRep = 1
        frmIar_CalcAnvLocTip2.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub RepAnaPorAlmacenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepAnaPorAlmacenToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CalcAnvAlmTip As New frmIar_CalcAnvAlmTip
        modStaRep = 1
        frmIar_CalcAnvAlmTip.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub RepAnaPorClasificaciónToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepAnaPorClasificaciónToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CalcAnvTip As New frmIar_CalcAnvTip
        modStaRep = 1
        frmIar_CalcAnvTip.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    '****************************************************************************
    '***** REPORTES DE ANALISIS DIA POR LOC, ALMACEN, Y CLASIFICACION ***********
    '****************************************************************************
    Private Sub RepAnaDiaTotalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepAnaDiaTotalToolStripMenuItem.Click
        ' The daily group starts with a total entry, frmIar_CalcAnvDiaTot, before its
        ' localization, warehouse and classification entries. All four raise and lower modStaRep
        ' the same way.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CalcAnvDiaTot As New frmIar_CalcAnvDiaTot
        modStaRep = 1
        frmIar_CalcAnvDiaTot.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub RepAnaDiaPorLocalizaciónToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepAnaDiaPorLocalizaciónToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CalcAnvDiaLoc As New frmIar_CalcAnvDiaLoc
        modStaRep = 1
        frmIar_CalcAnvDiaLoc.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub RepAnaDiaPorAlmacenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepAnaDiaPorAlmacenToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CalcAnvDiaAlm As New frmIar_CalcAnvDiaAlm
        modStaRep = 1
        frmIar_CalcAnvDiaAlm.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub RepAnaDiaPorClasificaciónToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepAnaDiaPorClasificaciónToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CalcAnvDiaTip As New frmIar_CalcAnvDiaTip
        modStaRep = 1
        frmIar_CalcAnvDiaTip.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    '****************************************************************************
    '***** REPORTES DE ANALISIS DIA PERDIDAS ************************************
    '****************************************************************************
    Private Sub RepAnaDiaPérdidasToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepAnaDiaPérdidasToolStripMenuItem.Click
        ' The daily loss report uses a Consultar form rather than a Calc form, but it is still
        ' opened with modStaRep raised, like the calculated reports.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_ConsultarPerdidasDiaTot As New frmIar_ConsultarPerdidasDiaTot
        modStaRep = 1
        frmIar_ConsultarPerdidasDiaTot.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    '****************************************************************************
    '***** REPORTES DE ANALISIS ANUAL POR LOC, ALMACEN, Y CLASIFICACION *********
    '****************************************************************************
    Private Sub RepAnaAnuTotalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepAnaAnuTotalToolStripMenuItem.Click
        ' The annual group mirrors the daily group form for form, swapping Dia for Anu in each
        ' class name. A new breakdown added to one group needs its own handler in the other.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CalcAnvAnuTot As New frmIar_CalcAnvAnuTot
        modStaRep = 1
        frmIar_CalcAnvAnuTot.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub RepAnaAnuPorLocalizaciónToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepAnaAnuPorLocalizaciónToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CalcAnvAnuLoc As New frmIar_CalcAnvAnuLoc
        modStaRep = 1
        frmIar_CalcAnvAnuLoc.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub RepAnaAnuPorAlmacenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepAnaAnuPorAlmacenToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CalcAnvAnuAlm As New frmIar_CalcAnvAnuAlm
        modStaRep = 1
        frmIar_CalcAnvAnuAlm.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub RepAnaAnuPorClasificaciónToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepAnaAnuPorClasificaciónToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CalcAnvAnuTip As New frmIar_CalcAnvAnuTip
        modStaRep = 1
        frmIar_CalcAnvAnuTip.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    '****************************************************************************
    '***** REPORTES DE ANALISIS ANUA PERDIDAS ************************************
    '****************************************************************************
    Private Sub RepAnaAnuPérdidasToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepAnaAnuPérdidasToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_ConsultarPerdidasAnuTot As New frmIar_ConsultarPerdidasAnuTot
        modStaRep = 1
        frmIar_ConsultarPerdidasAnuTot.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    '****************************************************************************
    '***** REPORTES DE CORTESIAS, VENTAS NO CORSIDERADAS, Y ALTO MOVIMIENTO *****
    '****************************************************************************
    Private Sub RepCortesiasToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepCortesiasToolStripMenuItem.Click
        ' The courtesies entry opens frmIar_ConsultarAjustes, and the adjustment analysis entry
        ' below opens a separate form, frmIar_ConAnaAju. Both are flagged as reports.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_ConsultarAjustes As New frmIar_ConsultarAjustes
        modStaRep = 1
        frmIar_ConsultarAjustes.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub RepAnálisisDeAjustesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepAnálisisDeAjustesToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_ConAnaAju As New frmIar_ConAnaAju
        modStaRep = 1
        frmIar_ConAnaAju.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub RepVentasNoConsideradasToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepVentasNoConsideradasToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_ConsultarVnc As New frmIar_ConsultarVnc
        modStaRep = 1
        frmIar_ConsultarVnc.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' The high-movement report is the last handler in this group that raises modStaRep before the
    ''' leak reports.
    ''' </summary>
    Private Sub RepAltoMovimientoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepAltoMovimientoToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_ConsultarAltoMov As New frmIar_ConsultarAltoMov
        modStaRep = 1
        frmIar_ConsultarAltoMov.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    '****************************************************************************
    '***** REPORTES DE ANALISIS DE FUGA POR CLASIFICACION *********
    '****************************************************************************
    Private Sub RepFugTotalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepFugTotalToolStripMenuItem.Click
        ' The leak reports are grouped under an annual total, frmIar_CalcFugAnuTot, and a
        ' by-classification breakdown, frmIar_CalcFugAnuTip.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CalcFugAnuTot As New frmIar_CalcFugAnuTot
        modStaRep = 1
        frmIar_CalcFugAnuTot.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub RepFugPorClasificaciónToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepFugPorClasificaciónToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_CalcFugAnuTip As New frmIar_CalcFugAnuTip
        modStaRep = 1
        frmIar_CalcFugAnuTip.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

#End Region

#Region " Utilerias "

    '****************************************************************************
    '***** Parametros ***********************************************************
    '****************************************************************************

    Private Sub ParámetrosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParámetrosToolStripMenuItem.Click

        ' Unlike the report handlers, this one does not touch modStaRep. The parameters dialog
        ' therefore sees whatever value the flag already has, normally 0, since every report
        ' handler lowers it on close.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The empty parentheses after the type name make no difference to how the dialog is
        ' constructed.
        Dim frmIar_ManPrm As New frmIar_ManPrm()
        frmIar_ManPrm.ShowDialog()

        ' The labels are refreshed only after ShowDialog returns, taking modNumLoc and modNomLoc
        ' as the dialog left them. This also happens when the user cancels, and then the labels
        ' simply show the unchanged values. With Option Strict Off, a value that is not a String
        ' is converted implicitly.
        lblNumLoc.Text = modNumLoc
        lblNombreLoc.Text = modNomLoc

        'conexion de la contabilidad
        Conexion_a_Contabilidad()
        ' The cursor is reset after Conexion_a_Contabilidad, so the wait cursor stays up while the
        ' reconnect runs. The reconnect happens on every close of the parameters dialog, whether
        ' or not any parameter changed.
        Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    '****************************************************************************
    '***** BORRAR ANALISIS Del D-1 Al D-(VEC_NUMERO) ****************************
    '****************************************************************************
    Private Sub BorrarAnalisisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorrarAnalisisToolStripMenuItem.Click

        ' Deleting analysis data is handled entirely inside frmIar_ManBorAnv. This handler passes
        ' it nothing and refreshes nothing on the menu form after it closes.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_ManBorAnv As New frmIar_ManBorAnv()
        frmIar_ManBorAnv.ShowDialog()
        Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub


    '****************************************************************************
    '***** CONSULTA SEGURIDAD ***************************************************
    '****************************************************************************
    Private Sub ConsultarSeguridadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConsultarSeguridadToolStripMenuItem.Click

        ' The security consultation opens with modStaRep left as it is, unlike the report entries,
        ' even though it only consults data.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_ConsultarSeguridad As New frmIar_ConsultarSeguridad()
        frmIar_ConsultarSeguridad.ShowDialog()
        Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    '****************************************************************************
    '***** BORRAR SEGURIDAD *****************************************************
    '****************************************************************************
    Private Sub BorrarSeguridadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorrarSeguridadToolStripMenuItem.Click
        ' This handler asks for no confirmation before opening the delete-security dialog; the
        ' click goes straight to the modal form.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_BorrarSeguridad As New frmIar_BorrarSeguridad()
        frmIar_BorrarSeguridad.ShowDialog()
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    '****************************************************************************
    '***** AUDITORIA DE INTERFASE ***********************************************
    '****************************************************************************
    Private Sub AuditoríaDeInterfaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuditoríaDeInterfaseToolStripMenuItem.Click
        ' The audit dialog is modal like the others, so the menu form stays blocked until it
        ' closes, and nothing on the menu form is updated afterwards.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_AuditoriaIar As New frmIar_AuditoriaIar()
        frmIar_AuditoriaIar.ShowDialog()
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub


#End Region

End Class
End Namespace
