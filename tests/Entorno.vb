Imports System.Data.SqlClient
Imports System.Reflection

' Windows Forms under Mono keeps one message loop: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the Module1 fields that the main form's Load sets once a licence has
''' passed (connection strings to the SQL Server stand-in, licence, year, user, options), plain
''' access to the stand-in's databases for a test's own rows, and an answer to the message boxes
''' that a screen shows.
''' </summary>
Public Module Entorno

    Public Const strLicencia As String = "000001"
    Public Const strAno As String = "2026"

    ''' <summary>Texts of the message boxes answered since the last Preparar.</summary>
    Public Mensajes As New List(Of String)

    Private WithEvents tmrMensajes As Timer
    Private resRespuesta As DialogResult = DialogResult.OK

    Public Function Cadena(ByVal strBD As String) As String
        Return "Data Source=" & modSvrSql & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=" & strBD & ";POOLING=FALSE"
    End Function

    ''' <summary>
    ''' Sets Module1 as the main form's Load leaves it behind the licence, and goes back to the
    ''' tests' working folder, which the screens change with ChDir.
    ''' </summary>
    Public Sub Preparar()
        ChDir(AppDomain.CurrentDomain.BaseDirectory)
        modSvrSql = Environment.GetEnvironmentVariable("JALNOLOR_SQL")
        If String.IsNullOrEmpty(modSvrSql) Then modSvrSql = "127.0.0.1,14330"
        modNomSvrSql = modSvrSql
        modPswSql = "prueba"
        mMet = 0
        modClaveLicencia = strLicencia
        modNombreEmpresa = "EMPRESA DE PRUEBA"
        modAno = strAno
        modstrBDSEG = "BDSeg"
        modstrCnnBDSEG = Cadena(modstrBDSEG)
        modstrBDOpe = "BDOpe_" & strLicencia & "_" & strAno
        modstrcnnBDOpe = Cadena(modstrBDOpe)
        modstrBDCnt = "BDCnt_" & strLicencia & "_" & strAno
        modstrcnnBDCnt = Cadena(modstrBDCnt)
        modstrBDPdv = "BDPdv"
        modstrcnnBDPdv = Cadena(modstrBDPdv)
        modClaveUsuario = "9999"
        modClaveUsuarioAcceso = "9999"
        modNombreUsuario = "SUPERVISOR"
        modNombreUsuarioAcceso = "SUPERVISOR"
        modOpciones = StrDup(200, "1")
        modAutorizaciones = StrDup(200, "1")
        modAccesoAutorizado = True
        Mensajes.Clear()
    End Sub

    ''' <summary>Runs one statement of the test's own on a database of the stand-in.</summary>
    Public Function Ejecutar(ByVal strBD As String, ByVal strSql As String, ByVal ParamArray objValores() As Object) As Integer
        Using cnn As New SqlConnection(Cadena(strBD)), cmd As New SqlCommand(strSql, cnn)
            For intP As Integer = 0 To objValores.Length - 1
                cmd.Parameters.AddWithValue("@p" & intP, objValores(intP))
            Next
            cnn.Open()
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Public Function Leer(ByVal strBD As String, ByVal strSql As String, ByVal ParamArray objValores() As Object) As DataTable
        Using cnn As New SqlConnection(Cadena(strBD)), cmd As New SqlCommand(strSql, cnn)
            For intP As Integer = 0 To objValores.Length - 1
                cmd.Parameters.AddWithValue("@p" & intP, objValores(intP))
            Next
            Dim datTabla As New DataTable
            Using dap As New SqlDataAdapter(cmd)
                dap.Fill(datTabla)
            End Using
            Return datTabla
        End Using
    End Function

    ''' <summary>Creates database strBD in the stand-in from one of the program's scripts (JalnoLor/src/BD).</summary>
    Public Sub CrearBase(ByVal strBD As String, ByVal strScript As String)
        Ejecutar("master", "CREATE DATABASE " & strBD)
        For Each strSql As String In Split(IO.File.ReadAllText(IO.Path.Combine(Environment.GetEnvironmentVariable("JALNOLOR_BD"), strScript)), vbLf & "GO")
            If strSql.Trim <> "" Then Ejecutar(strBD, strSql)
        Next
    End Sub

    Public Sub BorrarBase(ByVal strBD As String)
        Ejecutar("master", "DROP DATABASE " & strBD)
    End Sub

    ''' <summary>
    ''' From now on every message box is answered with resRespuesta (its button is clicked) and
    ''' its text kept in Mensajes. Under Mono a message box is an open form of its own.
    ''' </summary>
    Public Sub ResponderMensajes(Optional ByVal resBoton As DialogResult = DialogResult.OK)
        resRespuesta = resBoton
        If tmrMensajes Is Nothing Then
            tmrMensajes = New Timer With {.Interval = 100}
        End If
        tmrMensajes.Start()
    End Sub

    Private Sub tmrMensajes_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrMensajes.Tick
        For Each frm As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
            If frm.GetType().Name <> "MessageBoxForm" Then Continue For
            Dim strTexto As String = frm.Text
            For Each fld As FieldInfo In frm.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                If fld.FieldType Is GetType(String) Then strTexto &= " | " & CStr(fld.GetValue(frm))
            Next
            Mensajes.Add(strTexto)
            Dim bolPulsado As Boolean = False
            For Each ctl As Control In frm.Controls
                If TypeOf ctl Is Button AndAlso ctl.Text.Replace("&", "") = resRespuesta.ToString() Then
                    CType(ctl, Button).PerformClick()
                    bolPulsado = True
                    Exit For
                End If
            Next
            If Not bolPulsado Then frm.Close()
        Next
    End Sub

    ''' <summary>Clicks button intBoton of a ToolBar, as the user does.</summary>
    Public Sub PulsarBoton(ByVal tba As ToolBar, ByVal intBoton As Integer)
        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tba, {New ToolBarButtonClickEventArgs(tba.Buttons(intBoton))})
    End Sub

    ''' <summary>Lets the forms shown with Show run their pending events.</summary>
    Public Sub Esperar(Optional ByVal intMs As Integer = 200)
        Dim datFin As Date = Now.AddMilliseconds(intMs)
        Do While Now < datFin
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

End Module
