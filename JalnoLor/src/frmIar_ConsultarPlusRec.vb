Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Namespace JalnoLor
''' <summary>
''' Lookup of the five-character plus with no recipe (a plu's recipe is the plu with a 5 in front
''' in OpeRec) or, with strPosFal, of the plus missing from that terminal's reference table. The
''' plu picked comes back in modClavePlu.
''' </summary>
Public Class frmIar_ConsultarPlusRec

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Empty selects the list of plus with no recipe; a terminal key selects the plus missing from
    ''' OpeIar for that terminal. Exhibe_grid reads it during Load, so a caller must set it before
    ''' the form is shown.
    ''' </summary>
    Friend strPosFal As String = ""
    Dim cnnBDOpe As New SqlConnection
    Dim dapPlu As New SqlDataAdapter
    Dim dasPlu As New DataSet
    Dim strPlu As String
    Dim davPlu As New DataView

    Private Sub frmIar_ConsultarPlusRec_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' La clave se limpia primero: cerrar sin elegir regresa una clave vacía.
        modClavePlu = ""
        txtNombre.Text = ""
        Exhibe_grid()
        ToolTip1.SetToolTip(grdPlu, "Doble click en registro para insertar" & Chr(13) & "Click en columna para ordenar")

        Dim resForm As New claseResizeForm
        resForm.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdPlu
        resForm.ResizeGrid()
        CenterToScreen()
        Dim claLogoSierra As New claseLogoSierra
        claLogoSierra.clase_ExhibeLogo()
        Try
            PicLogo.Image = claLogoSierra.clase_picLogo1c
        Catch ex As Exception
        End Try
        txtNombre.Focus()
    End Sub

    Private Sub txtNombre_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.TextChanged
        ' Quotes are doubled so the typed text stays inside the literal; an empty box yields LIKE
        ' '**', which keeps every row that has a name.
        davPlu.RowFilter = "(aNom LIKE '*" & Replace(txtNombre.Text, "'", "''") & "*')"
    End Sub

    ''' <summary>
    ''' Handling CurrentCellChanged as well makes keyboard moves select the whole row, not only
    ''' clicks.
    ''' </summary>
    Private Sub grdPlu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdPlu.Click, grdPlu.CurrentCellChanged
        If grdPlu.CurrentRowIndex <> -1 Then
            grdPlu.Select(grdPlu.CurrentRowIndex)
        End If
    End Sub

    Private Sub grdPlu_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdPlu.DoubleClick
        If grdPlu.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    Private Sub Asigna_campos()
        ' The grid is bound to davPlu, so CurrentRowIndex indexes the filtered view and takes the
        ' row the user sees.
        modClavePlu = davPlu.Item(grdPlu.CurrentRowIndex).Item("aPlu").ToString.Trim
    End Sub

    Private Sub Exhibe_grid()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            If strPosFal = "" Then
                Text = "Sistema Interfase Pdv - Consultar plus sin receta"
                ' Recipe keys are the plu with a leading 5, so SUBSTRING(OpeRec_Cve, 2, 5) strips
                ' that prefix: a recipe 512345 removes plu 12345 from the list. Plus starting with
                ' 9 are left out in both modes.
                strPlu = "SELECT * FROM vwPlu WHERE aLen = @Len AND SUBSTRING(aPlu, 1, 1) <> @Pag " & _
                         "AND aPlu NOT IN (SELECT SUBSTRING(OpeRec_Cve, 2, 5) FROM OpeRec WHERE SUBSTRING(OpeRec_Cve, 1, 1) = @Rec) ORDER BY aPlu"
            Else
                Text = "Sistema Interfase Pdv - Consultar registros faltantes, terminal " & strPosFal
                strPlu = "SELECT * FROM vwPlu WHERE aLen = @Len AND SUBSTRING(aPlu, 1, 1) <> @Pag " & _
                         "AND aPlu NOT IN (SELECT OpeIar_Plu FROM OpeIar WHERE OpeIar_Pos = @Pos) ORDER BY aPlu"
            End If
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpe)
            ' All four parameters are added on every load; each query text refers only to the ones
            ' it names.
            dapPlu.SelectCommand.Parameters.AddWithValue("@Len", 5)
            dapPlu.SelectCommand.Parameters.AddWithValue("@Pag", "9")
            dapPlu.SelectCommand.Parameters.AddWithValue("@Rec", "5")
            dapPlu.SelectCommand.Parameters.AddWithValue("@Pos", strPosFal)
            dasPlu = New DataSet
            ' "grdPlu" es el MappingName de DataGridTableStyle1.
            dapPlu.Fill(dasPlu, "grdPlu")
            davPlu = dasPlu.Tables("grdPlu").DefaultView
            grdPlu.DataSource = davPlu
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPlu.Dispose()
            dasPlu.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
        ' Outside the Try, so the count is shown even after an error, from whatever view davPlu
        ' then holds.
        lblTot.Text = davPlu.Count.ToString
    End Sub

    Private Sub tsCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsCancelar.Click
        ' Cancelar clears the name filter and then queries the database again, so rows changed
        ' meanwhile appear.
        txtNombre.Text = ""
        Exhibe_grid()
    End Sub

    Private Sub tsInsertar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsInsertar.Click
        ' With no current row the view lookup throws, the error is swallowed and the form stays
        ' open.
        Try
            Asigna_campos()
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
