Namespace JalnoLor
Partial Public Class frmIar_MenuPrincipal
    Inherits System.Windows.Forms.Form

    ' Menu handlers moved from frmIar_MenuPrincipal.6.vb whose screens (frmIar_ConsultarPerdidasDiaTot,
    ' frmIar_ConsultarPerdidasAnuTot, frmIar_ConsultarVnc, frmIar_ManPrm, frmIar_ManBorAnv,
    ' frmIar_ConsultarSeguridad) are not written yet; this piece joins the build with them.

    '****************************************************************************
    '***** REPORTES DE ANALISIS DIA PERDIDAS ************************************
    '****************************************************************************
    Private Sub RepAnaDiaPérdidasToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepAnaDiaPérdidasToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_ConsultarPerdidasDiaTot As New frmIar_ConsultarPerdidasDiaTot
        modStaRep = 1
        frmIar_ConsultarPerdidasDiaTot.ShowDialog()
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


    Private Sub RepVentasNoConsideradasToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepVentasNoConsideradasToolStripMenuItem.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_ConsultarVnc As New frmIar_ConsultarVnc
        modStaRep = 1
        frmIar_ConsultarVnc.ShowDialog()
        modStaRep = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub


    '****************************************************************************
    '***** Parametros ***********************************************************
    '****************************************************************************

    Private Sub ParámetrosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParámetrosToolStripMenuItem.Click

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_ManPrm As New frmIar_ManPrm()
        frmIar_ManPrm.ShowDialog()

        ' These are read only after ShowDialog returns, so the labels show whatever location
        ' values the parameters dialog left behind. Moving them above the dialog would show the
        ' values from before the edit.
        lblNumLoc.Text = modNumLoc
        lblNombreLoc.Text = modNomLoc

        'conexion de la contabilidad
        Conexion_a_Contabilidad()
        ' The cursor is restored only after the accounting reconnection above, so the wait cursor
        ' covers that call as well as the dialog.
        Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub


    '****************************************************************************
    '***** BORRAR ANALISIS Del D-1 Al D-(VEC_NUMERO) ****************************
    '****************************************************************************
    Private Sub BorrarAnalisisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorrarAnalisisToolStripMenuItem.Click

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' This handler passes no range or location to the dialog. Whatever analyses are removed is
        ' decided inside it.
        Dim frmIar_ManBorAnv As New frmIar_ManBorAnv()
        frmIar_ManBorAnv.ShowDialog()
        Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub



    '****************************************************************************
    '***** CONSULTA SEGURIDAD ***************************************************
    '****************************************************************************
    Private Sub ConsultarSeguridadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConsultarSeguridadToolStripMenuItem.Click

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim frmIar_ConsultarSeguridad As New frmIar_ConsultarSeguridad()
        frmIar_ConsultarSeguridad.ShowDialog()
        Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub


End Class
End Namespace
