Imports System.Data.SqlClient

Namespace JalnoLor
''' <summary>
''' Deletes the sales analysis that the sale installation writes per day (OpeAnv and OpeRot) for
''' the days from dtpFecha1 to dtpFecha2, both inclusive, after the user confirms.
''' </summary>
Public Class frmIar_ManBorAnv
    Inherits System.Windows.Forms.Form

    Dim cnnBDOpe As New SqlConnection
    Dim cnnBDOpeFec As New SqlConnection
    Dim cmdOpe As New SqlCommand
    Dim strOpe As String
    Dim datFecha1 As Date
    Dim datFecha2 As Date
    Dim strFecha1 As String
    Dim strFecha2 As String
    '
    Dim intMax As Integer
    Dim intMensaje As Integer
    Dim Respuesta ' Define la variable (Respuesta)

#Region " Código generado por el Diseñador de Windows Forms "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

#End Region

    Private Sub frmIar_ManBorAnv_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' One step for OpeAnv and one for OpeRot.
        intMax = 2

        'Para uso de la barra de progreso
        Parametros_ProgressBar()

        lblFinProceso.Text = ""

        Limite_Fechas()

        '
        Dim miResizeForm As New claseResizeForm
        miResizeForm.ResizeForm(Me, mWidht, mHeight)
        '
        Me.CenterToScreen()

        '***********************************************
        'Exhibe logotipos en el formulario
        '***********************************************
        Dim mLogoSierra As New claseLogoSierra
        Call mLogoSierra.clase_ExhibeLogo()
        Try
            PicLogo.Image = mLogoSierra.clase_picLogo1c
        Catch exc As Exception
        End Try
        Try
            Me.Icon = mLogoSierra.clase_icon
        Catch exc As Exception
        End Try
        '***********************************************

    End Sub

    Private Sub Parametros_ProgressBar()

        pBar1.Visible = True
        pBar1.Minimum = 0
        pBar1.Maximum = intMax
        pBar1.Value = 0
        pBar1.Step = 1

    End Sub

    Private Sub Exhibe_mensaje()

        Select Case intMensaje

            Case 3
                ' Button2 (No) is the default, so pressing Enter does not delete anything.
                Respuesta = MessageBox.Show("Desea borrar el análisis de venta del " & dtpFecha1.Value.ToShortDateString & " al " & dtpFecha2.Value.ToShortDateString & "?", _
                    "Cuidado!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)

        End Select

    End Sub

    ''' <summary>
    ''' Limits both pickers to the first and last day with analysis. On an empty table MIN and MAX
    ''' return DBNull and today's date is used instead.
    ''' </summary>
    Private Sub Limite_Fechas()

        Try

            cnnBDOpeFec.ConnectionString = modstrcnnBDOpe
            cnnBDOpeFec.Open()

            strOpe = "SELECT MIN(OpeAnv_Fec) FROM OpeAnv"
            cmdOpe = New SqlCommand(strOpe, cnnBDOpeFec)
            Try
                datFecha1 = cmdOpe.ExecuteScalar
            Catch exc As Exception
                datFecha1 = Today
            End Try

            strOpe = "SELECT MAX(OpeAnv_Fec) FROM OpeAnv"
            cmdOpe = New SqlCommand(strOpe, cnnBDOpeFec)
            Try
                datFecha2 = cmdOpe.ExecuteScalar
            Catch exc As Exception
                datFecha2 = Today
            End Try

            ' The limits are widened first so that the new ones never cross the old ones.
            dtpFecha1.MinDate = DateTimePicker.MinimumDateTime
            dtpFecha1.MaxDate = DateTimePicker.MaximumDateTime
            dtpFecha2.MinDate = DateTimePicker.MinimumDateTime
            dtpFecha2.MaxDate = DateTimePicker.MaximumDateTime
            dtpFecha1.Value = datFecha1
            dtpFecha2.Value = datFecha2
            dtpFecha1.MinDate = datFecha1
            dtpFecha1.MaxDate = datFecha2
            dtpFecha2.MinDate = datFecha1
            dtpFecha2.MaxDate = datFecha2
        Catch exc As Exception

        Finally
            cmdOpe.Dispose()
            cnnBDOpeFec.Close()
            cnnBDOpeFec.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Runs strOpe with the two day bounds (and the location when given) on a freshly opened
    ''' connection.
    ''' </summary>
    Private Sub Actualiza_datos(Optional ByVal strNumSuc As String = "")

        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            cmdOpe = New SqlCommand(strOpe, cnnBDOpe)
            cmdOpe.Parameters.AddWithValue("@Fec1", strFecha1)
            cmdOpe.Parameters.AddWithValue("@Fec2", strFecha2)
            If strNumSuc <> "" Then cmdOpe.Parameters.AddWithValue("@NumSuc", strNumSuc)
            cmdOpe.ExecuteNonQuery()

        Catch exc As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

        'Muestra avance de la barra
        pBar1.PerformStep()

    End Sub

    Private Sub IniciarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IniciarToolStripButton.Click

        'Pide confirmacion
        intMensaje = 3
        Exhibe_mensaje()
        '
        If Respuesta = MsgBoxResult.Yes Then

            pBar1.Value = 0
            ' Both bounds are inclusive and go as yyyyMMdd text, as the installation writes them.
            strFecha1 = Format(dtpFecha1.Value().Date, "yyyyMMdd")
            strFecha2 = Format(dtpFecha2.Value().Date, "yyyyMMdd")

            ' Flag 89 of modVecFac works by location, as the installation does: only the rows of
            ' the assigned location are removed from OpeAnv.
            If Mid(modVecFac, 89, 1) = "1" Then
                strOpe = "DELETE FROM OpeAnv WHERE OpeAnv_Fec >= @Fec1 AND OpeAnv_Fec <= @Fec2 AND OpeAnv_NumSuc = @NumSuc"
                Actualiza_datos(modNumLoc)
            Else
                strOpe = "DELETE FROM OpeAnv WHERE OpeAnv_Fec >= @Fec1 AND OpeAnv_Fec <= @Fec2"
                Actualiza_datos()
            End If

            strOpe = "DELETE FROM OpeRot WHERE OpeRot_Fec >= @Fec1 AND OpeRot_Fec <= @Fec2"
            Actualiza_datos()

            'Registra en seguridad
            strTipo = "P"
            strActividad = "Proceso: Borrado el análisis de venta del " & dtpFecha1.Value().ToShortDateString & " al " & dtpFecha2.Value().ToShortDateString
            Call Registra_seguridad()

            Beep()
            lblFinProceso.Text = "Fin de proceso..."
            Limite_Fechas()

        End If

    End Sub

End Class
End Namespace
