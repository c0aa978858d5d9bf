' Menu and toolbar handlers for the reference-table form: most open a modal lookup or entry
' dialog, then read the key it leaves in a shared module variable (modClavePlu, modClavePos or
' modClaveAlm), copy it into a text box, and either move focus or run Proceso_plu. An empty key
' means nothing was chosen. The table button loads terminals, plus and existing reference rows and
' stores their counts in module counters before showing a summary dialog. The load button rebuilds
' the plus catalog from either the BDPdv database or the local source, depending on a flag in
' modVecCom.
Imports System.Data.DataView
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.ComponentModel
Namespace JalnoLor
Partial Public Class frmIar_AltTabRef
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Each count taken in the table button is read from one of these views, right after the
    ''' matching Cargar_ call.
    ''' </summary>
    Dim davPos As New DataView
    Dim davPlus As New DataView
    Dim davIar As New DataView

    Private Sub TablaToolStripButton1_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles TablaToolStripButton1.Click
        Cursor.Current = Cursors.WaitCursor

        Cargar_Pos()
        modPos = davPos.Count

        ' strPlus is set before Cargar_plus runs, and limits the selection to vwPlu rows whose
        ' aLen matches PreparaStr(5).
        strPlus = "SELECT * FROM vwPlu WHERE aLen = " & PreparaStr(5)
        Cargar_plus()
        modTotPlus = davPlus.Count
        ' Expected number of reference rows is terminals times plus; for example, 4 terminals and
        ' 250 plus give 1000.
        modTotReg = modPos * modTotPlus

        Cargar_TabRef()
        modReg = davIar.Count

        Dim frm As New frmIar_MsgTabRef
        frm.ShowDialog()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub CargarToolStripButton1_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles CargarToolStripButton1.Click

        Cursor.Current = Cursors.WaitCursor
        ' Mid is 1-based, so this reads the 137th character of modVecCom; if the string is
        ' shorter, Mid returns an empty string and the local branch runs.
        If Mid(modVecCom, 137, 1) = "1" Then
            modstrBDPdv = "BDPdv"
            ' The connection string is built before the server check, but it is only used after
            ' mSvrPdv proves non-empty.
            modstrcnnBDPdv = _
            "Data Source=" & mSvrPdv & _
                ";User ID=sa" & _
                ";Password=" & modPswSql & _
            ";Initial Catalog=" & modstrBDPdv & _
                ";POOLING=FALSE"

            If mSvrPdv = "" Then
                Beep()
                MessageBox.Show("Debe ingresar instancia de BDPDV", "No autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub

            End If
            ' Any non-empty result from the connection test stops here, before the existing
            ' catalog is deleted.
            If PruebaConexion_BDPdv("", "", "") <> "" Then
                Exit Sub
            Else
                ' In both branches the old catalog is deleted before the new one is created.
                Borrar_Catalogo_plus()
                Crear_Catalogo_plusPdv()
            End If
        Else
            ' Crear_AscB runs only on the local path, ahead of the delete and create steps.
            Crear_AscB()
            Borrar_Catalogo_plus()
            Crear_Catalogo_plus()
        End If

        Beep()
        MessageBox.Show("Fin de proceso...", "Alta catálogo de plus...", _
        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub PlusToolStripButton1_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles PlusToolStripButton1.Click
        ' The dialog reports the chosen plu through modClavePlu; when it is empty, focus goes back
        ' to the terminal box.
        Dim frm As New frmIar_ConsultarPlusRec
        frm.ShowDialog()
        If modClavePlu = "" Then
            txtPos.Focus()
        Else
            txtPlu.Text = modClavePlu
            If Len(txtPlu.Text) <> 0 Then
                Proceso_plu()
            Else
                txtPlu.Focus()
            End If
        End If
    End Sub

    Private Sub mnuConPluRec_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles mnuConPluRec.Click
        Dim frm As New frmIar_ConsultarPlusRec
        frm.ShowDialog()
        If modClavePlu = "" Then
            txtPos.Focus()
        Else
            txtPlu.Text = modClavePlu
            If Len(txtPlu.Text) <> 0 Then
                Proceso_plu()
            Else
                txtPlu.Focus()
            End If
        End If
    End Sub

    Private Sub mnuConPos_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles mnuConPos.Click
        Dim frm As New frmIar_ConsultarTerminalesPos
        frm.ShowDialog()
        If modClavePos = "" Then
            txtPos.Focus()
        Else
            txtPos.Text = modClavePos
            txtPlu.Focus()
        End If
    End Sub

    Private Sub mnuAltPos_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles mnuAltPos.Click
        Dim frm As New frmIar_AltaTerminalesPos
        frm.ShowDialog()
        ' La alta deja en modClavePos la última terminal grabada o consultada.
        If modClavePos = "" Then
            txtPos.Focus()
        Else
            txtPos.Text = modClavePos
            txtPlu.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The trimmed terminal key reaches the dialog through its strPosFal field, set before the
    ''' dialog opens.
    ''' </summary>
    Private Sub mnuConRegFal_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles mnuConRegFal.Click
        ' Plus de la terminal que aún no están en la tabla de referencia.
        Dim frm As New frmIar_ConsultarPlusRec
        frm.strPosFal = txtPos.Text.Trim
        frm.ShowDialog()
        ' Unlike the general plus lookup, an empty choice here leaves focus on the plu box.
        If modClavePlu = "" Then
            txtPlu.Focus()
        Else
            txtPlu.Text = modClavePlu
            Proceso_plu()
        End If
    End Sub

    Private Sub mnuPlu_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles mnuPlu.Click
        Dim frm As New frmIar_ConsultaPlus
        frm.ShowDialog()
        If modClavePlu = "" Then
            txtPlu.Focus()
        Else
            txtPlu.Text = modClavePlu
            Proceso_plu()
        End If
    End Sub

    Private Sub mnuAlm_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles mnuAlm.Click
        ' The warehouse dialogs only fill txtAlm; no further processing follows the choice.
        Dim frm As New frmIar_ConsultaAlmacen
        frm.ShowDialog()
        If modClaveAlm = "" Then
            txtAlm.Focus()
        Else
            txtAlm.Text = modClaveAlm
        End If
    End Sub

    Private Sub mnuAltAlm_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles mnuAltAlm.Click
        Dim frm As New frmIar_AltaAlmacen
        frm.ShowDialog()
        If modClaveAlm = "" Then
            txtAlm.Focus()
        Else
            txtAlm.Text = modClaveAlm
        End If
    End Sub

End Class
End Namespace
