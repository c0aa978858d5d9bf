' Dialog for choosing the working year. On load it fills the year list with 2000 to 2099, sets up
' the error texts, shows the current year and operations database, resizes the form, and applies
' the logo. Picking a year rewrites the module-level database names by keeping their first 13
' characters and appending the year. Accept validates the year, rebuilds the operations database
' name and connection string from the license key and year, and probes the connection. The form
' closes only when the probe succeeds; otherwise the error provider flags the year.
Imports System.Data.SqlClient
Namespace JalnoLor
Public Class frmIar_AnoOperacion
    ''' <summary>
    ''' Used only by PruebaConexion_BDOpe to probe modstrcnnBDOpe.
    ''' </summary>
    Dim cnnBDOpe As New SqlConnection
    Dim claExhibeLogo As New claseExhibeLogo
    Dim intI, intAno As Integer
    ''' <summary>
    ''' Eleven slots; Msg_Error fills indices 0 to 6.
    ''' </summary>
    Dim MsgErr(10) As String
    Dim strTemporal As String
    Dim bolError As Boolean
    Dim strBDOpe As String
    Dim strDir As String
#Region " Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
#End Region
    Private Sub frmCom_AnoOperacion_Load(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles MyBase.Load

        Carga_anos()
        ' Must run before any validation, which reads these texts.
        Msg_Error()

        lblAno.Text = modAno
        cmbAno.Text = modAno
        lblBDOpe.Text = modstrBDOpe

        Dim clase As New claseResizeForm
        clase.ResizeForm(Me, mWidht, mHeight)
        Me.CenterToScreen()

        Dim claLog As New claseLogoSierra
        claLog.clase_ExhibeLogo()
        Try
            PicLogo.Image = claLog.clase_picLogo1c
        Catch ex As Exception
        End Try
        Try
            Me.Icon = claLog.clase_icon
        Catch ex As Exception
        End Try

        btnAceptar.Focus()
    End Sub
    Private Sub cmbAno_SelectedIndexChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cmbAno.SelectedIndexChanged
        lblAno.Text = cmbAno.Text
        modAno = lblAno.Text
        Try
            ' Keeps the first 13 characters and appends the year; for example, BDOpe_123456_2023
            ' with 2024 picked becomes BDOpe_123456_2024.
            modstrBDOpe = Mid(modstrBDOpe, 1, 13) & modAno
        Catch ex As Exception
        End Try
        Try
            modstrBDCnt = Mid(modstrBDCnt, 1, 13) & modAno
        Catch ex As Exception
        End Try
        Try
            modstrBDCxp = Mid(modstrBDCxp, 1, 13) & modAno
        Catch ex As Exception
        End Try
        lblBDOpe.Text = modstrBDOpe
    End Sub
    Private Sub btnAceptar_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles btnAceptar.Click
        If ValidaCampos() = False Then
            Exit Sub
        End If

        modAno = cmbAno.Text
        ' The name is rebuilt from the license key here, replacing whatever the selection handler
        ' produced.
        modstrBDOpe = "BDOpe_" & modClaveLicencia & "_" & modAno

        modstrcnnBDOpe = _
        "Data Source=" & modSvrSql & _
            ";User ID=sa" & _
            ";Password=" & modPswSql & _
        ";Initial Catalog=" & modstrBDOpe & _
            ";POOLING=FALSE"

        ' An empty string from the probe means the database opened; anything else keeps the form
        ' open with MsgErr(6).
        If PruebaConexion_BDOpe() = "" Then
            Me.Close()
        Else
            Beep()
            ErrorProv.SetError(cmbAno, MsgErr(6))
            cmbAno.Focus()
        End If
    End Sub
    Function PruebaConexion_BDOpe(Optional ByVal UserName As String = "", _
    Optional ByVal Password As String = "", _
    Optional ByVal DataSource As String = "") As String

        Dim strErr As String

        ' An already open connection counts as success, and no new test is made.
        If cnnBDOpe.State <> ConnectionState.Open Then
            Try
                cnnBDOpe.ConnectionString = modstrcnnBDOpe
                cnnBDOpe.Open()
                strErr = ""
            Catch Ex As Exception
                MessageBox.Show("No puede abrir la Base de Datos " & Chr(13) & _
                cnnBDOpe.Database, "Error...", MessageBoxButtons.OK, MessageBoxIcon.Error)
                strErr = Ex.Message
            Finally
                ' The connection is closed even after a successful open, so this method only
                ' checks reachability.
                cnnBDOpe.Close()
                cnnBDOpe.Dispose()
            End Try
        Else
            Return ""
        End If

        Return strErr
    End Function
    Private Sub Carga_anos()
        intI = 0
        intAno = 2000
        ' Adds one item per year, 100 in all, ending after 2099.
        Do
            cmbAno.Items.Add(intAno.ToString)
            intI = intI + 1
            intAno = intAno + 1
        Loop Until intAno = 2099 + 1
    End Sub
    Private Function ValidaCampos() As Boolean
        ' An empty year gets MsgErr(0); otherwise the format check follows, and each passing check
        ' clears the provider's message.
        If cmbAno.Text = "" Then
            Beep()
            ErrorProv.SetError(cmbAno, MsgErr(0))
            Return False
        Else
            ErrorProv.SetError(cmbAno, "")
        End If

        ' Like needs exactly four characters, 20 followed by two digits, so 2105 and 20a5 both
        ' fail with MsgErr(5).
        If Not (cmbAno.Text Like "20##") Or cmbAno.Text < "2000" Or cmbAno.Text > "2099" Then
            Beep()
            ErrorProv.SetError(cmbAno, MsgErr(5))
            Return False
        Else
            ErrorProv.SetError(cmbAno, "")
        End If

        Return True
    End Function
    Private Sub Msg_Error()
        MsgErr(0) = "Este campo requiere información"
        MsgErr(1) = "No se permite la comilla"
        MsgErr(2) = "Sólo números"
        MsgErr(3) = "Sólo letras"

        MsgErr(4) = "Seleccione una fecha"
        MsgErr(5) = "Año inválido"
        MsgErr(6) = "No existe la base de datos"

    End Sub
End Class
End Namespace
