' Lookup dialog that loads every row of vwCatCec into a grid once, filters that in-memory DataView
' by name as the user types, and on double-click or Insert copies the current row's key and name
' into module-level variables before closing. davCec is the shared hub: it is bound to the grid
' and used for counting, selection and printing. Results leave the form only through module
' variables (modClaveCec, modNomCec, modStrFiltro), which the caller reads after the form closes.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine

Namespace JalnoLor
Partial Public Class frmIar_ConsultaCec
    Inherits System.Windows.Forms.Form
    Dim claExhibeLogo As New claseExhibeLogo
    'data
    Dim cnnBDCnt As New SqlConnection
    Dim dapCec As New SqlDataAdapter
    Dim dasCec As New DataSet
    Dim cmdCec As New SqlCommand
    Dim strCec As String
    ''' <summary>
    ''' View over the filled table. Filtering, row counts, selection and printing all read it, so it
    ''' must stay the grid's DataSource.
    ''' </summary>
    Dim davCec As New DataView
    Dim datCec As New DataTable
    'objetos de las clases
    Dim claRegSeg As New claseRegistraSeguridad

    'Variables para optimización de queries 
    Dim strFiltro, strFilNombre As String

#Region " Código generado por el Diseñador de Windows Forms "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

#End Region

    Private Sub frmCnt_ConsultaCec_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Clearing the key first means a caller that reads it after the form closes without a
        ' selection sees no key left from an earlier use.
        modClaveCec = ""
        Inicializar_filtros()

        Exhibe_grid()

        Tool_tips()

        modStrSort = ""

        Dim Resize As New claseResizeForm
        ' ResizeGrid works on the grid held in mGrd, so mGrd must be assigned before that call.
        Resize.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdCec
        Resize.ResizeGrid()
        'centrar el formulario 
        Me.CenterToScreen()
        'exhibir logo
        Dim pic As New claseLogoSierra
        pic.clase_ExhibeLogo()
        ' Logo and icon failures are swallowed so a missing image never stops the form from
        ' opening.
        Try
            Me.PicLogo.Image = pic.clase_picLogo1c
        Catch ex As Exception
        End Try
        Try
            Me.Icon = pic.clase_icon
        Catch ex As Exception
        End Try
        Me.txtNombre.Focus()

    End Sub

    Private Sub txtNombre_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNombre.TextChanged
        Procesa_grid()
    End Sub

    Private Sub grdCec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCec.Click, grdCec.CurrentCellChanged
        ' -1 means there is no current row, as when the filter matches nothing.
        If grdCec.CurrentRowIndex <> -1 Then
            grdCec.Select(grdCec.CurrentRowIndex)
        End If
    End Sub

    Private Sub grdCec_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCec.DoubleClick
        If grdCec.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

#Region " Grid "

    Private Sub Procesa_grid()
        Ejecuta_Proceso()
        grdCec.DataSource = davCec
        lblReg.Text = davCec.Count.ToString
    End Sub

#End Region

#Region " Aplicar filtro "

    ''' <summary>
    ''' Builds a contains-match filter. Typing ab'c yields (aNom LIKE '*ab''c*'), and doubling the
    ''' quote keeps the expression well formed.
    ''' </summary>
    Private Sub Ejecuta_Proceso()
        'variables locales
        strFilNombre = "(" & "aNom LIKE " & "'" + "*" & Replace(txtNombre.Text, "'", "''") & "*'" & ")"
        'inicializar filtro
        strFiltro = ""

        ' Empty text leaves the filter blank, so all loaded rows show.
        If txtNombre.Text <> "" Then
            strFiltro = strFilNombre
        End If
        ' Text such as an unmatched [ can make an invalid LIKE pattern. The exception is
        ' swallowed, so the previous filter and modStrFiltro stay as they were.
        Try
            davCec.RowFilter = strFiltro
            modStrFiltro = strFiltro
        Catch ex As System.Data.InvalidExpressionException
        End Try
    End Sub

#End Region

#Region " Métodos estandar "

    Private Sub Inactivar_campos()
        'inactivar grid y toolstrip
        grdCec.Enabled = False
        'inhabilitar el menu
        NuevoToolStripButton.Enabled = False
        InsertarToolStripButton.Enabled = False
    End Sub

    ''' <summary>
    ''' The grid's row index is used on davCec. This picks the right record only because the grid is
    ''' bound to that same view, so the two share filtering and sorting.
    ''' </summary>
    Private Sub Asigna_campos()
        'Variables para valores default o buscados por clave primaria
        modClaveCec = davCec.Item(grdCec.CurrentRowIndex).Item("aCve").ToString.Trim
        modNomCec = davCec.Item(grdCec.CurrentRowIndex).Item("aNom").ToString.Trim
    End Sub

    Private Sub Tool_tips()
        ToolTip1.SetToolTip(grdCec, "Doble click en registro para insertar" & vbCr & "Click en columna para ordenar")
    End Sub

    ''' <summary>
    ''' The whole view is read once here. Later filtering happens in memory, so database changes are
    ''' not seen until the form is reopened.
    ''' </summary>
    Private Sub Exhibe_grid()
        Try
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            strCec = "SELECT * FROM vwCatCec "
            dapCec.SelectCommand = New SqlCommand(strCec, cnnBDCnt)
            dasCec = New DataSet()
            dapCec.Fill(dasCec, "grdCec")
            datCec = dasCec.Tables("grdCec")
            If Not dasCec Is Nothing Then
                davCec = New DataView()
                davCec = dasCec.Tables("grdCec").DefaultView
                grdCec.DataSource = davCec
            End If
        Catch ex As Exception
            MessageBox.Show("Error al exhibir grid: " & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The connection is closed and disposed whether or not the fill succeeded, so the form
            ' keeps no open connection.
            dapCec.Dispose()
            dasCec.Dispose()
            cnnBDCnt.Close()
            cnnBDCnt.Dispose()
        End Try

        lblReg.Text = davCec.Count.ToString

    End Sub

    Private Sub Inicializar_filtros()
        txtNombre.Text = ""
    End Sub

    ''' <summary>
    ''' Blank input becomes the SQL literal NULL. Otherwise embedded quotes are doubled and the
    ''' trimmed value is quoted: " ab'c " gives 'ab''c'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            Return "'" & strValor.Trim & "'"
        End If
    End Function

#End Region

#Region " Barra de Tareas "

    ''' <summary>
    ''' Clears the name filter and reapplies it, showing all loaded rows again without going back to
    ''' the database.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Inicializar_filtros()
        Procesa_grid()
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub InsertarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertarToolStripButton.Click
        ' With no current row, Asigna_campos throws. The exception is swallowed before Close runs,
        ' so the form stays open.
        Try
            Asigna_campos()
            Me.Close()
        Catch abc As Exception
        End Try
    End Sub

    Private Sub ImprimirToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Try
            ' Report settings pass through module variables, and the currently filtered view is
            ' what gets printed. The security record is written only after the report dialog
            ' closes without an exception.
            mTipRep = CStr(1)
            modRep = 2
            modDataView = davCec
            Dim frmTmp As New frmIar_ImpReportes
            frmTmp.ShowDialog()
            'aquí va lo de la seguridad 
            strTipo = "R"
            strActividad = "Reporte: Centros de costo."
            Registra_seguridad()
        Catch ex As Exception
            MessageBox.Show("Error al imprimir: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub


#End Region

End Class
End Namespace
