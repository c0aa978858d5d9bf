' Lets the user delete security log rows from the IarSeguridad table between two dates. On load,
' the two date pickers are limited to the oldest and newest dates in the table, and the whole
' range is preselected. The button handler asks for confirmation and runs the DELETE through
' Actualiza_datos. If no rows remain, it reseeds the table's identity counter, then logs the
' action and fills the one-step progress bar. Each database routine has its own connection field,
' opened and closed within that routine's call; bolError, bolExisteInfo and Respuesta pass results
' back to the caller.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Object
Imports System.Security.Permissions
Imports System.Convert

Namespace JalnoLor
Public Class frmIar_BorrarSeguridad
    Inherits System.Windows.Forms.Form

    'Instancia la clase para exhibir logotipo
    Dim claExhibeLogo As New claseExhibeLogo

    ''' <summary>
    ''' cnnBDOpe serves Actualiza_datos, cnnBDOpe2 serves Verifica_Seguridad and cnnBDOpeFec serves
    ''' Limite_Fechas; each is opened with modstrcnnBDOpe at the start of its routine and closed in
    ''' that routine's Finally.
    ''' </summary>
    Dim cnnBDOpe As New SqlConnection
    Dim cnnBDOpe2 As New SqlConnection
    Dim dapSeguridad As New SqlDataAdapter
    Dim cmdSeguridad As New SqlCommand
    Dim darSeguridad As SqlDataReader
    Dim cnnBDOpeFec As New SqlConnection
    Dim cmdOpe As New SqlCommand
    Dim strOpe As String
    ''' <summary>
    ''' Oldest and newest IarSeguridad_Fecha values found by Limite_Fechas, or Today when a query
    ''' fails; they bound both date pickers.
    ''' </summary>
    Dim datFecha1 As Date
    Dim datFecha2 As Date
    'Tabla
    Dim dapTabla As New SqlDataAdapter
    Dim strTabla As String
    Dim datTabla As DataTable
    '
    Dim bolExisteInfo As Boolean
    '
    Dim strFiltro As String
    Dim strFecha As String
    Dim strFecha1 As String
    Dim strFecha2 As String
    '
    Dim strDatos As String 'Datos para actualizar
    Dim cmdDatos As New SqlCommand
    '
    Dim strSeguridad As String 'Datos para actualizar
    Dim strLicencia As String
    Dim strLicenciaSS As String
    '
    Dim bolError As Boolean
    '
    Dim bolExisteLicencia As Boolean
    '
    Dim strDir As String
    Dim strLic As String
    Dim strEmp As String
    Dim strCod As String
    '
    Dim strEmpresa As String
    Dim strCodigo As String
    '
    Dim intMax As Integer
    Dim intMensaje As Integer
    ''' <summary>
    ''' Untyped, so it holds whatever Exhibe_mensaje's MessageBox.Show returns; it keeps its
    ''' previous value when intMensaje matches no case.
    ''' </summary>
    Dim Respuesta ' Define la variable (Respuesta)

#Region " Código generado por el Diseñador de Windows Forms "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

#End Region

    Private Sub frmCom_BorrarSeguridad_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Path de logotipos
        Carga_ParametrosImagenes()

        ' Must be set before Parametros_ProgressBar, which copies it into the bar's Maximum; with
        ' 1, a single PerformStep fills the bar.
        intMax = 1

        'Para uso de la barra de progreso
        Parametros_ProgressBar()

        lblFinProceso.Text = ""

        ' Runs before the user can press the button, so the pickers are already limited to dates
        ' that exist in the table.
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
        ' Image and icon are set in separate Try blocks, so a failure in one still lets the other
        ' be applied; both failures are ignored.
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

    Private Sub Verifica_Seguridad()

        Try

            ' Reset first so the flag reflects only this query; it stays False if the query
            ' throws.
            bolExisteInfo = False

            cnnBDOpe2.ConnectionString = modstrcnnBDOpe
            cnnBDOpe2.Open()
            'Cosulta establecida
            strSeguridad = "SELECT * FROM IarSeguridad "

            cmdSeguridad = New SqlCommand(strSeguridad, cnnBDOpe2)
            darSeguridad = cmdSeguridad.ExecuteReader

            'Existe informacion
            If darSeguridad.HasRows = True Then
                bolExisteInfo = True
            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdSeguridad.Dispose()
            If darSeguridad IsNot Nothing Then darSeguridad.Close()
            cnnBDOpe2.Close()
            cnnBDOpe2.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Passes the statement in strTabla to Actualiza_datos by copying it into strDatos; database
    ''' errors are reported inside Actualiza_datos and set bolError.
    ''' </summary>
    Private Sub Inicializar_consecutivo()

        Try

            dapTabla.DeleteCommand = New SqlCommand(strTabla, cnnBDOpe)

            'Actualiza datos
            strDatos = strTabla
            Actualiza_datos()

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapTabla.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Executes whatever text is in strDatos as a non-query on cnnBDOpe. Errors are shown from the
    ''' VB Err object, which the Catch fills, and are not rethrown, so callers must check bolError.
    ''' </summary>
    Private Sub Actualiza_datos()

        Try

            'Procesa consulta 
            bolError = False
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            '5.-Procesa consulta 
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()

        Catch exc As Exception
            bolError = True
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub

    Private Sub Carga_ParametrosImagenes()

        '*************************************************
        'Path de logotipos
        '*************************************************
        modLogoChico = modPathImag & "\" & "Sierra1x.png"
        modLogoGrande = modPathImag & "\" & "Sierra1.png"
        modLogoSolo = modPathImag & "\" & "Sierra6.jpg"
        modLogoSierra = modPathImag & "\" & "Sierra4.jpg"

    End Sub

    Private Sub Parametros_ProgressBar()

        'Para uso de la barra de progreso

        pBar1.Visible = True                    ' Hace visible la barra
        pBar1.Minimum = 0           ' Establece el valor minimo
        pBar1.Maximum = intMax              ' Establece el valor maximo
        pBar1.Value = 0                 ' Establece el valor por default
        pBar1.Step = 1              ' Establece el valor por loop

    End Sub

    Private Sub Exhibe_mensaje()

        ' Only code 3 shows a dialog; its default button is No (Button2), so pressing Enter does
        ' not confirm the deletion.
        Select Case intMensaje

            Case 3
                Respuesta = MessageBox.Show("Desea borrar todos los registros?", _
                    "Cuidado!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)

        End Select

    End Sub
    Private Sub Limite_Fechas()

        Try

            cnnBDOpeFec.ConnectionString = modstrcnnBDOpe
            cnnBDOpeFec.Open()

            'Debe de crear la consulta requerida
            strOpe = "SELECT MIN(IarSeguridad_Fecha) " & _
                    "FROM IarSeguridad"

            '
            cmdOpe = New SqlCommand(strOpe, cnnBDOpeFec)
            Try
                ' On an empty table MIN returns DBNull, which cannot convert to Date, so the
                ' assignment throws and the inner Catch falls back to Today.
                datFecha1 = cmdOpe.ExecuteScalar
            Catch exc As Exception
                datFecha1 = Today
            End Try

            '
            strOpe = "SELECT MAX(IarSeguridad_Fecha) " & _
                "FROM IarSeguridad"

            '
            cmdOpe = New SqlCommand(strOpe, cnnBDOpeFec)
            Try
                datFecha2 = cmdOpe.ExecuteScalar
            Catch exc As Exception
                datFecha2 = Today
            End Try

            ' MinDate is set before MaxDate for each picker; any error here is swallowed by the
            ' outer Catch and the pickers keep their previous limits.
            dtpFecha1.MinDate = datFecha1
            dtpFecha1.MaxDate = datFecha2
            dtpFecha2.MinDate = datFecha1
            dtpFecha2.MaxDate = datFecha2

            ' Setting Text selects the bounds themselves, so by default the whole stored range is
            ' selected for deletion.
            dtpFecha1.Text = CDate(datFecha1).ToShortDateString
            dtpFecha2.Text = CDate(datFecha2).ToShortDateString
        Catch exc As Exception

        Finally
            cmdOpe.Dispose()
            cnnBDOpeFec.Close()
            cnnBDOpeFec.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Builds a SQL literal: blank or all-space input gives the bare word NULL, and otherwise
    ''' single quotes are doubled and the trimmed text is quoted, e.g. "O'Neil " becomes 'O''Neil'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String

        If strValor.Trim = "" Then
            Return "NULL"
        End If

        '
        strValor = Replace(strValor, "'", "''")
        Return "'" & strValor.Trim & "'"

    End Function


    Private Sub IniciarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IniciarToolStripButton.Click

        'Pide confirmacion
        intMensaje = 3
        Exhibe_mensaje()
        '
        If Respuesta = MsgBoxResult.Yes Then

            Try

                'Carga parametros
                strFecha1 = Format(dtpFecha1.Value().Date, "yyyyMMdd")
                strFecha2 = Format(dtpFecha2.Value().Date, "yyyyMMdd")
                strFecha = "IarSeguridad_Fecha >= " & PreparaStr(dtpFecha1.Value().ToShortDateString) & " AND IarSeguridad_Fecha <= " & PreparaStr(dtpFecha2.Value().ToShortDateString) & ")"

                strSeguridad = "DELETE FROM IarSeguridad " & _
                              "WHERE IarSeguridad_Fecha >= " & PreparaStr(strFecha1) & " " & _
                                "AND IarSeguridad_Fecha <= " & PreparaStr(strFecha2)

                dapSeguridad.DeleteCommand = New SqlCommand(strSeguridad, cnnBDOpe)

                'Actualiza datos
                strDatos = strSeguridad
                ' Actualiza_datos shows its own errors and does not rethrow; a failed delete
                ' stops the process here.
                Actualiza_datos()
                ' Exit Sub inside Try still runs the Finally block (dispose and Beep), but it
                ' skips the progress bar step and the end-of-process label.
                If bolError Then Exit Sub

                'Verifica informacion
                Call Verifica_Seguridad()

                ' The identity counter is reseeded only when the delete left the table empty, so
                ' remaining rows never collide with reused identity values.
                If bolExisteInfo = False Then

                    ' Reseeding to 0 on a table that already held rows makes the next insert get 0
                    ' plus the identity increment, e.g. 1 for an increment of 1.
                    strTabla = "DBCC CHECKIDENT(IarSeguridad,RESEED,0)"

                    'Actualiza datos
                    Call Inicializar_consecutivo()

                End If

                'Registra en seguridad
                strTipo = "P"
                ' The text uses the same two picker values that bounded the DELETE, shown in
                ' short-date form.
                strActividad = "Proceso automático: Fueron borrados los dias del " & dtpFecha1.Value().ToShortDateString & " al " & dtpFecha2.Value().ToShortDateString
                Call Registra_seguridad()

            Catch exc As Exception
                'Muestra mensaje de error
                MessageBox.Show(exc.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                dapSeguridad.Dispose()
                Beep()
            End Try

            'Muestra avance de la barra
            pBar1.PerformStep()
            lblFinProceso.Text = "Fin de proceso..."

        End If

    End Sub

End Class
End Namespace
