' Brings the operations database's tables and catalogs up to date in numbered steps and reports
' the outcome to the caller. AutVerOpe stores the two connection strings in fields and runs
' Verifica_Version. For each step, Verifica_Version reads the version vector and runs the step if
' its position is not "1". It then sets that position and saves the vector through
' Actualiza_Vector. The steps share state through class fields, and their order matters because a
' later step alters a table that an earlier step creates.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class claActBDOpe
    Private cnnBDOpe As New SqlClient.SqlConnection
    Private cnnBDOpeDat As New SqlClient.SqlConnection

    Private dapVersion As New SqlClient.SqlDataAdapter
    Private dasVersion As New DataSet
    Private cmdVersion As New SqlCommand
    Private darVersion As SqlClient.SqlDataReader
    Private strVersion As String
    Private strVector As String
    Private strVectorZero As String

    Private dapOpe As New SqlClient.SqlDataAdapter
    Private dasOpe As New DataSet
    Private darOpe As SqlClient.SqlDataReader
    Private cmdOpe As New SqlCommand
    Private davOpe As New DataView

    Private strOpe As String


    Private dapBco As New SqlClient.SqlDataAdapter
    Private dasBco As New DataSet
    Private cmdBco As New SqlCommand
    Private strBcoX As String
    Private davBco As New DataView
    Private datBco As New DataTable

    Private dapDat As New SqlClient.SqlDataAdapter
    Private dasDat As New DataSet
    Private cmdDat As New SqlCommand
    Private darDat As SqlClient.SqlDataReader
    Private strDat As String
    Private strDatos As String
    Private cmdDatos As New SqlCommand
    Private dapDatos As New SqlClient.SqlDataAdapter

    Private intVer As Integer
    Private intKont As Integer
    Private intI As Integer

    Private strClave As String = "0001"
    Private bolError As Boolean

    Private strCve As String
    Private strDes As String
    Private strSta As String
    Private strOrd As String
    Private strNum As String
    Private strPrm As String

    Private decImp As Decimal
    Private decTc As Decimal
    Private strLoc As String
    Private strNomLoc As String
    Private strUrl As String
    Private strVecSup As String
    Private strIvi As String
    Private strVecFac As String
    Private strVecLoc As String
    Private strVecCom As String

    Private decIva As Decimal
    Private intLoc As Integer

    ''' <summary>
    ''' strCveBS and strDesBS each have indexes 0 to 92, so 93 slots, and intMaxBan holds that same
    ''' upper bound of 92.
    ''' </summary>
    Private strCveBS(92) As String
    Private strDesBS(92) As String
    Private intMaxBan As Integer = 92

    Private modstrcnnBDCnt As String
    Private modstrcnnBDOpe As String

    Private bolDllAutVersion As Boolean

    Private bolFol As Boolean
    Private strDllMsg As String

    Private strArch As String
    Private strPF As String
    Private strLinea As String
    Private strNom As String
    Private strRfc As String
    Private strCveBcoSat As String
    Private strRfcBco As String
    Private intFol As Integer
    Private intLin As Integer
    ''' <summary>
    ''' Returns bolError, the flag left by Verifica_Version, in its String form ("True" or "False")
    ''' because the function is typed As String.
    ''' </summary>
    Public Function AutVerOpe(ByVal modstrcnnBDCntIn As String, ByVal modstrcnnBDOpeIn As String) As String
        modstrcnnBDCnt = modstrcnnBDCntIn
        modstrcnnBDOpe = modstrcnnBDOpeIn
        ' On an AMD64 processor strPF takes the 32-bit Program Files folder from
        ' programfiles(x86); on any other value it takes programfiles.
        strPF = System.Environment.GetEnvironmentVariable("processor_architecture")
        If strPF = "AMD64" Then
            strPF = System.Environment.GetEnvironmentVariable("programfiles(x86)")
        Else
            strPF = System.Environment.GetEnvironmentVariable("programfiles")
        End If
        Verifica_Version()
        bolDllAutVersion = bolError
        Return bolDllAutVersion
    End Function
    ''' <summary>
    ''' Positions 1 to 34 of the vector belong to the steps of claseActualizaBDOpe; this library owns
    ''' positions 35 to 44. Each step runs only while its position is not "1" and marks it last.
    ''' </summary>
    Private Sub Verifica_Version()
        'CATALOGO DE COBROS
        Leer_TablaVersion()
        ' Mid$ reads the one character at 1-based position 35, and any value other than "1", a
        ' blank included, lets the step run.
        If Mid$(strVector, 35, 1) <> "1" Then
            Alta_Cobros()
            ' As a statement, Mid$ overwrites one character in place without changing strVector's
            ' length. The flag is set only after the step's calls return, so a run that stops
            ' earlier leaves the position unmarked.
            Mid$(strVector, 35, 1) = "1"
            Actualiza_Vector()
        End If
        'COLUMNAS DEL REPORTE
        Leer_TablaVersion()
        If Mid$(strVector, 36, 1) <> "1" Then
            ' strNum is rebuilt as two digits on each pass before Alta_Col is called, so 7 gives
            ' "07" and 12 gives "12".
            For intKont = 1 To 12
                strNum = Format(intKont, "00")
                Alta_Col()
            Next
            Mid$(strVector, 36, 1) = "1"
            Actualiza_Vector()
        End If
        'VECTORES DE PARAMETROS A 250 POSICIONES
        Leer_TablaVersion()
        If Mid$(strVector, 37, 1) <> "1" Then
            Leer_Parametros()
            Grabar_parametros()
            Mid$(strVector, 37, 1) = "1"
            Actualiza_Vector()
        End If
        'CATALOGO DE BANCOS SAT
        Leer_TablaVersion()
        If Mid$(strVector, 38, 1) <> "1" Then
            ' strVersion carries the DDL text that Actualiza_BDOpe runs. OpeSatBan is created here
            ' at position 38, before position 43 adds columns to it.
            strVersion = "CREATE TABLE OpeSatBan (OpeSatBan_Cve char(3) NOT NULL, OpeSatBan_Nom char(80), PRIMARY KEY (OpeSatBan_Cve))"
            Actualiza_BDOpe()
            Alta_BancosSat()
            Mid$(strVector, 38, 1) = "1"
            Actualiza_Vector()
        End If
        Leer_TablaVersion()
        If Mid$(strVector, 39, 1) <> "1" Then
            Actualizar_CatBanSat()
            Mid$(strVector, 39, 1) = "1"
            Actualiza_Vector()
        End If
        'CATALOGO DE PRODUCTOS Y SERVICIOS SAT
        Leer_TablaVersion()
        If Mid$(strVector, 40, 1) <> "1" Then
            ' OpeSatProdServ is created before Alta_CatSatProdServ runs, and position 41 comes
            ' after it in the same sequence.
            strVersion = "CREATE TABLE OpeSatProdServ (OpeSatProdServ_Cve char(8) NOT NULL, OpeSatProdServ_Des char(180), PRIMARY KEY (OpeSatProdServ_Cve))"
            Actualiza_BDOpe()
            Alta_CatSatProdServ()
            Mid$(strVector, 40, 1) = "1"
            Actualiza_Vector()
        End If
        Leer_TablaVersion()
        If Mid$(strVector, 41, 1) <> "1" Then
            Crear_CatalogoProductosSat()
            Mid$(strVector, 41, 1) = "1"
            Actualiza_Vector()
        End If
        'CATALOGO DE UNIDADES SAT
        Leer_TablaVersion()
        If Mid$(strVector, 42, 1) <> "1" Then
            Crear_CatalogoUnidadesSat()
            Mid$(strVector, 42, 1) = "1"
            Actualiza_Vector()
        End If
        'CATALOGO DE BANCOS SAT CON RAZON SOCIAL Y RFC
        Leer_TablaVersion()
        If Mid$(strVector, 43, 1) <> "1" Then
            ' The two ALTER statements run one at a time, each through Actualiza_BDOpe, before
            ' Alta_CatBanSat.
            strVersion = "ALTER TABLE OpeSatBan ADD OpeSatBan_Des char(180)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeSatBan ADD OpeSatBan_Rfc char(13)"
            Actualiza_BDOpe()
            Alta_CatBanSat()
            Mid$(strVector, 43, 1) = "1"
            Actualiza_Vector()
        End If
        Leer_TablaVersion()
        If Mid$(strVector, 44, 1) <> "1" Then
            Actualizar_BcoSat()
            Mid$(strVector, 44, 1) = "1"
            Actualiza_Vector()
        End If
        ' Validar_Version runs after every position has been checked, whether or not any step ran
        ' on this call.
        Validar_Version()
    End Sub
    ''' <summary>
    ''' Stores strVector in every OpeVersion row, the way each step records its position.
    ''' </summary>
    Private Sub Actualiza_Vector()
        Try
            ' The connection string is assigned on every call before Open, because the same field
            ' connection is closed and disposed at the end of each call.
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdVersion = New SqlCommand("UPDATE OpeVersion SET OpeVersion_Vector = @Vector", cnnBDOpe)
            ' The vector is sent as a query parameter instead of being joined into the SQL text.
            cmdVersion.Parameters.AddWithValue("@Vector", strVector)
            cmdVersion.ExecuteNonQuery()
        Catch ex As Exception
            ' A failure only beeps and sets no flag, so the caller is not told. The stored vector
            ' then keeps its old value, and the step runs again on the next call.
            Beep()
        Finally
            ' Finally disposes the command and closes and disposes the connection on both the
            ' success and failure paths.
            cmdVersion.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
End Class
