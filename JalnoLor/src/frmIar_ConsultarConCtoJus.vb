' A lookup window that loads every row of the vwJus view into a grid once, then narrows it in
' memory as the user types text to match against the aDes column. Each text change rebuilds a
' RowFilter on the shared DataView davGpo; no new query is made. Double-click or the insert button
' copy the current row's aCve and aTip into module variables and close the window. The print
' button hands the same filtered view to a report form and then records a security entry.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Data.Sql
Imports System.Data.SqlDbType

Namespace JalnoLor
Partial Public Class frmIar_ConsultarConCtoJus
    Inherits System.Windows.Forms.Form
    Dim claExhibeLogo As New claseExhibeLogo
    Dim cnnBDOpe As New SqlConnection
    Dim dapGpo As New SqlDataAdapter
    Dim dasGpo As New DataSet
    Dim cmdGpo As New SqlCommand
    Dim strGpo As String
    Dim davGpo As New DataView
    Dim datGpo As New DataTable
    Dim claRegSeg As New claseRegistraSeguridad
    Dim strFiltro As String
    Dim strFilNombre As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' modClaveGpo is cleared first, so a caller reading it after the window closes without a
    ''' selection gets an empty key. Exhibe_grid must run before any filtering because davGpo is
    ''' only bound to the table there.
    ''' </summary>
    Private Sub frmOrd_ConsultaGpo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '---   inicializa variable cve de grupo
        modClaveGpo = ""

        '---  Inicailmente exhibe todos los REGs  
        Call Inicializar_filtros()
        Call Exhibe_grid()

        Call Tool_tips()

        modStrSort = ""

        ' A modStaRep value of 1 leaves only browsing and printing, with no way to return a row
        ' through the insert button.
        If modStaRep = 1 Then
            '--- En modo consulta no habilita botón de agregar 
            InsertarToolStripButton.Enabled = False
        End If

        ' The grid is handed over through mGrd before ResizeGrid is called, because ResizeGrid
        ' takes no arguments.
        Dim oResize As New claseResizeForm
        oResize.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdGpo
        oResize.ResizeGrid()
        CenterToScreen()

        '------------------------------------------------
        '---   Recupera formato de impresión del logo
        '------------------------------------------------       
        Dim LI As New claseLogoSierra
        LI.clase_ExhibeLogo()
        '------------------------------------------------------------
        '--- Carga el logo de la cadena en el picture
        '------------------------------------------------------------
        Try
            PicLogo.Image = LI.clase_picLogo1c
        Catch ex As Exception
        End Try

        '------------------------------------------------------------
        '--- Carga el icono de la cadena en el Form
        '------------------------------------------------------------
        Try
            Me.Icon = LI.clase_icon
        Catch ex As Exception
        End Try

        txtNombre.Focus()
    End Sub

    Private Sub txtNombre_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.TextChanged
        Call Procesa_grid()

    End Sub

    ''' <summary>
    ''' Handling CurrentCellChanged as well as Click keeps the whole row highlighted when the user
    ''' moves with the keyboard. A CurrentRowIndex of -1 means there is no current row, for example
    ''' when the filter leaves the grid empty.
    ''' </summary>
    Private Sub grdGpo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdGpo.Click, grdGpo.CurrentCellChanged
        If grdGpo.CurrentRowIndex <> -1 Then
            grdGpo.Select(grdGpo.CurrentRowIndex)
        End If
    End Sub

    Private Sub grdGpo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdGpo.DoubleClick
        '----------------------------------------------
        '---   Asigna valores a la ventana principal
        '----------------------------------------------

        If grdGpo.CurrentRowIndex <> -1 Then
            ' Asigna_campos indexes davGpo by CurrentRowIndex. This only works because the grid is
            ' bound to that same view, so grid rows and view rows line up after filtering and
            ' sorting.
            Call Asigna_campos()
            Me.Close()
        End If

    End Sub

    Private Sub Procesa_grid()
        '--- Inicialmente procesa condiciones del WHERE 
        Call Ejecuta_Proceso()
        grdGpo.DataSource = davGpo
    End Sub

    Private Sub Ejecuta_Proceso()
        '-----------------------------------------------------------
        '--- Procesa WHERE para filtrar                       
        '-----------------------------------------------------------
        '--- Procesa Condiciones de filtrado 
        '-----------------------------------------------------------
        Dim strTexto As String = ""
        ' Wrapping *, %, [ and ] in brackets makes them literal in a DataView LIKE, and doubling
        ' the quote keeps the literal closed. Typing 50%'s yields (aDes LIKE '*50[%]''s*').
        For Each chrCar As Char In txtNombre.Text
            Select Case chrCar
                Case "*"c, "%"c, "["c, "]"c
                    strTexto &= "[" & chrCar & "]"
                Case "'"c
                    strTexto &= "''"
                Case Else
                    strTexto &= chrCar
            End Select
        Next
        strFilNombre = "(aDes LIKE '*" & strTexto & "*')"

        strFiltro = ""

        ' Empty text gives an empty RowFilter, which shows every row. The filter text is also
        ' copied to modStrFiltro for use outside this form.
        If txtNombre.Text <> "" Then
            strFiltro = strFilNombre
        End If

        davGpo.RowFilter = strFiltro
        modStrFiltro = strFiltro
    End Sub

    Private Sub Inactivar_campos()
        grdGpo.Enabled = False
        NuevoToolStripButton.Enabled = False
        ImprimirToolStripButton.Enabled = False
    End Sub

    Private Sub Asigna_campos()
        '----------------------------------------------
        '---   Asigna valores a la ventana principal
        '----------------------------------------------
        '--- CVE DEL REG  
        modClaveGpo = davGpo(grdGpo.CurrentRowIndex).Item("aCve").ToString.Trim
        ' CInt throws when aTip is blank or not numeric. Indexing also throws when CurrentRowIndex
        ' is -1.
        modClaveTip = CInt(davGpo(grdGpo.CurrentRowIndex).Item("aTip").ToString.Trim)

    End Sub

    Private Sub Tool_tips()
        '-------------------------------------------------------------
        '--- Procesa descripcipción de controles
        '-------------------------------------------------------------
        ToolTip1.SetToolTip(Me.grdGpo, "Doble click en registro para insertar" & Chr(13) & _
                                       "Click en columna para ordenar")

    End Sub

    Private Sub Exhibe_grid()
        '-----------------------------------------------------------
        '--- Muestra contenido de la base de datos en el grid
        '-----------------------------------------------------------
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            ' The whole view is read once here. All later narrowing happens client-side on this
            ' table.
            strGpo = "SELECT * FROM vwJus "
            dapGpo.SelectCommand = New SqlCommand(strGpo, cnnBDOpe)

            dasGpo = New DataSet
            dapGpo.Fill(dasGpo, "grdGpo")

            datGpo = dasGpo.Tables("grdGpo")

            If Not (dasGpo Is Nothing) Then
                '--- crea el objeto DataView
                davGpo = New DataView

                '--- muestra los datos en el DataGrid
                davGpo = dasGpo.Tables("grdGpo").DefaultView

                grdGpo.DataSource = davGpo
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The adapter, dataset and connection are released after every attempt. The grid keeps
            ' working from the table that davGpo still refers to.
            dapGpo.Dispose()
            dasGpo.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub


    Private Sub Inicializar_filtros()
        '-------------------------------------------------------------
        '--- Inicializa campos de filtro en la ventana
        '-------------------------------------------------------------
        txtNombre.Text = ""

    End Sub


    ''' <summary>
    ''' Blank or whitespace-only input becomes the unquoted word NULL. Otherwise quotes are doubled
    ''' and the value is trimmed and quoted, so " O'Hara " becomes 'O''Hara'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        '*-----------------------------------------------------------------------*
        '*   Procedimiento : PreparaStr                                          *
        '*                                                                       *
        '*   Descripción   : Prepara la cadena para ser concatenada en un       *
        '*                   Statment SQL.                                       *
        '*                                                                       *
        '*-----------------------------------------------------------------------*

        If strValor.Trim = "" Then                          'Si es nulo.
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "''")         'Sustituye los ap. sencillos
            Return "'" & strValor.Trim & "'"                'por dobles y encierra la cadena.
        End If
    End Function

    ''' <summary>
    ''' Clearing the text and then applying the empty filter restores the full list.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        '---------------------------------------
        '--- limpiar controles    
        '---------------------------------------
        Call Inicializar_filtros()
        Call Procesa_grid()

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub InsertarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertarToolStripButton.Click
        Try
            '------------------------------------------------
            '--- Asigna valores de columna
            '------------------------------------------------
            Call Asigna_campos()
            ' If Asigna_campos throws, Close is skipped and the empty Catch keeps the window open
            ' with no message.
            Me.Close()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub ImprimirToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton.Click
        Dim ImpForma As frmIar_ImpReportes = Nothing

        Cursor.Current = Cursors.WaitCursor

        Try
            ' modRep, modDataView and modFiltros are all set before ShowDialog, so the report form
            ' sees the currently filtered view. modFiltros is cleared first so no text from a
            ' previous report carries over.
            modRep = 39

            modDataView = davGpo
            modFiltros = ""
            modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
            ImpForma = New frmIar_ImpReportes
            ImpForma.ShowDialog()

            '-- Registra seguridad
            strTipo = "R"
            strActividad = "Reporte: Concepto de costos justificados."
            Registra_seguridad()

        Catch exReportes As Exception
            MessageBox.Show(exReportes.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The report form is disposed whether or not showing it failed.
            If ImpForma IsNot Nothing Then
                ImpForma.Dispose()
            End If
        End Try

        Cursor.Current = Cursors.Default
    End Sub


End Class
End Namespace
