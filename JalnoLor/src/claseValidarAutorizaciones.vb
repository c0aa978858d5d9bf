Imports System.Data.SqlClient
Imports System.IO

Namespace JalnoLor
''' <summary>
''' Compares the license record in the authorization database with values held in module variables
''' and, on a difference, fetches a new license key file, copies it onward and rereads it.
''' </summary>
Public Class claseValidarAutorizaciones
    ' ============================================================
    ' TABLA DE AutLicencias
    ' ============================================================
    Dim dapLic As New SqlDataAdapter
    Dim cmdLic As New SqlCommand
    Dim darLic As SqlDataReader
    Dim strLic As String
    Dim cnnBDAut As New SqlConnection
    Dim strCnnBDAut As String
    Dim strFue As String, strDes As String
    Private strAutSs As String
    Private strActSft As String
    Dim strClaveLicencia As String
    Private strAutSsDemo As String
    Private strCnrSs As String
    Dim strCodSs As String
    Dim strCveSs As String
    Private datFecVigSs As Date
    Dim bolError As Boolean
    Dim ExisteCarpeta As Boolean
    Private strSvrSqlCnx As String = "licserver.example,1433"
    Dim claLeerSSkey As New claseLeerSSkey
    Public Sub Validar_Autorizaciones()
        strCnnBDAut = "Data Source=" & strSvrSqlCnx & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=BDAut"
        ' Runs only when the test connection returns no error message. The key searched for is the
        ' license code followed by the PC code, so "ABC" and "01" give "ABC01".
        If PruebaConexion_BDAut() = "" Then ' Primer intento de conexión
            strClaveLicencia = modClaveLicencia + modLicPc
            ' **********************************************************************************************
            Leer_Licencia()
            ' **********************************************************************************************
            If Not bolError Then
                ' The fields are compared in order. The first difference triggers a single update
                ' and ends the method. If no row was read, nothing is updated.
                If strAutSs <> modAutorizaciones Then Actualizar_LicenciaSS() : Exit Sub
                If strAutSsDemo <> modAutorizacionesDemo Then Actualizar_LicenciaSS() : Exit Sub
                If strCnrSs <> modCnr Then Actualizar_LicenciaSS() : Exit Sub
                If strCodSs <> mCod Then Actualizar_LicenciaSS() : Exit Sub
                If strCveSs <> mCve Then Actualizar_LicenciaSS() : Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Backs up the current key file and downloads the one for this license and PC. If the download
    ''' fails, the backup is restored; otherwise the new file is copied onward and reread.
    ''' </summary>
    Private Sub Actualizar_LicenciaSS()
        Dim Archivo As String
        Dim ArchivoBak As String
        Dim BakDirectory As String

        ' All three branches build the same paths. The drive is the first two characters of the
        ' current directory, so a current directory of D:\App puts the files on D:.
        Select Case modAccBD
            Case Is = "010010", "011010"
                Archivo = Mid(CurDir(), 1, 2) + "\NorviaLics\SS" & modClaveLicencia + ".key"
                ArchivoBak = Mid(CurDir(), 1, 2) + "\NorviaLics\Bak\SS" & modClaveLicencia + ".key"
                BakDirectory = Mid(CurDir(), 1, 2) + "\NorviaLics\Bak"
            Case Is = "010110"
                Archivo = Mid(CurDir(), 1, 2) + "\NorviaLics\SS" & modClaveLicencia + ".key"
                ArchivoBak = Mid(CurDir(), 1, 2) + "\NorviaLics\Bak\SS" & modClaveLicencia + ".key"
                BakDirectory = Mid(CurDir(), 1, 2) + "\NorviaLics\Bak"
            Case Else
                Archivo = Mid(CurDir(), 1, 2) + "\NorviaLics\SS" & modClaveLicencia + ".key"
                ArchivoBak = Mid(CurDir(), 1, 2) + "\NorviaLics\Bak\SS" & modClaveLicencia + ".key"
                BakDirectory = Mid(CurDir(), 1, 2) + "\NorviaLics\Bak"
        End Select

        ' The backup folder is created when it is missing. Errors while creating it or copying
        ' into it are ignored.
        ExisteCarpeta = Directory.Exists(BakDirectory)
        If Not (ExisteCarpeta) Then
            Try
                MkDir(BakDirectory)
            Catch ex As Exception
            End Try
        End If
        Try
            FileCopy(Archivo, ArchivoBak)
        Catch ex As Exception
        End Try
        ' The remote name adds an underscore and the PC code, while the local name has only the
        ' license code, so the PC's own file lands under the shared local name. The credentials
        ' are the shared variables that Instalar_PswSS fills.
        strFue = mPathUrl + "/NorviaLics/SS" + modClaveLicencia + "_" + modLicPc + ".key"
        strDes = Mid(CurDir(), 1, 2) + "\NorviaLics\SS" + modClaveLicencia + ".key"
        Try
            My.Computer.Network.DownloadFile(strFue, strDes, mPswUsr, mPswLic, False, 500, True, FileIO.UICancelOption.ThrowException)
            bolError = False
        Catch ex As Exception
            Beep()
            bolError = True
        End Try
        ' On failure the earlier key file is copied back, and the method returns before the WinLic
        ' copy and the reread.
        If bolError Then
            ' ***************************************************************************
            ' NO HUBO POSIBILIDAD DE ACTUALIZAR LA LICENCIA
            ' ***************************************************************************
            Try
                FileCopy(ArchivoBak, Archivo)
            Catch ex As Exception
            End Try
            Exit Sub
        Else
            ' Only access mode 010110 also copies the new file to the c share of the SQL server
            ' machine.
            Select Case modAccBD
                Case Is = "010010", "011010"
                Case Is = "010110"
                    Try
                        strFue = Mid(CurDir(), 1, 2) + "\NorviaLics\SS" + modClaveLicencia + ".key"
                        strDes = "\\" + modNomSvrSql + "\c\NorviaLics\SS" + modClaveLicencia + ".key"
                        FileCopy(strFue, strDes)
                    Catch ex As Exception
                    End Try
            End Select
        End If
        ' The new file is also stored under the fixed name SS000000.key in WinLic. LeerSSkey is
        ' then called so the new values are read in.
        Try
            strFue = Mid(CurDir(), 1, 2) + "\NorviaLics\SS" + modClaveLicencia + ".key"
            strDes = Mid(CurDir(), 1, 2) + "\WinLic\SS000000.key"
            FileCopy(strFue, strDes)
        Catch ex As Exception
        End Try

        claLeerSSkey.LeerSSkey()
    End Sub
    ''' <summary>
    ''' Returns an empty string when the connection opens or is already open, and the exception
    ''' message otherwise. The Finally closes and disposes the connection on both paths, even after
    ''' the early Return.
    ''' </summary>
    Private Function PruebaConexion_BDAut(Optional ByVal UserName As String = "", Optional ByVal Password As String = "", Optional ByVal DataSource As String = "") As String
        'AL Hacer las pruebas de conexion se debe enviar blanco 
        'En el usuario,password y servidor 
        If cnnBDAut.State <> ConnectionState.Open Then
            Try
                cnnBDAut.ConnectionString = strCnnBDAut
                cnnBDAut.Open()
                Return ""
            Catch ex As Exception
                Return (ex.Message)
            Finally
                cnnBDAut.Close()
                cnnBDAut.Dispose()
            End Try
        End If
        Return ""
    End Function
    Private Sub Leer_Licencia()
        ' bolError starts True and is cleared only after a row is read. A connection failure, a
        ' query error or a missing row therefore all leave it set, which stops the comparisons in
        ' Validar_Autorizaciones.
        bolError = True
        Try
            Try
                cnnBDAut.ConnectionString = strCnnBDAut
                cnnBDAut.Open()
                strLic = "SELECT * FROM AutLicencias WHERE AutLicencias_Cve = @Cve"
                cmdLic = New SqlCommand(strLic, cnnBDAut)
                ' A blank key is sent as DBNull; with default ANSI null handling, "= NULL" matches
                ' no row.
                If strClaveLicencia.Trim = "" Then
                    cmdLic.Parameters.AddWithValue("@Cve", DBNull.Value)
                Else
                    cmdLic.Parameters.AddWithValue("@Cve", strClaveLicencia.Trim)
                End If
                dapLic.SelectCommand = New SqlCommand(strLic, cnnBDAut)
                darLic = cmdLic.ExecuteReader

                ' Si se puede leer, significa que ya existe 
                If darLic.HasRows Then
                    ' Only the first row is used. Each column is read by position in its own Try,
                    ' so a null or a type mismatch falls back to a default ("0" for the status,
                    ' column 21 and column 33, "" for the other text fields) instead of dropping
                    ' the row.
                    If darLic.Read Then
                        Try
                            mSta = darLic.GetInt16(1).ToString
                        Catch ex As Exception
                            mSta = "0"
                        End Try
                        Try
                            datFecVigSs = darLic.GetDateTime(2)
                        Catch ex As Exception
                            datFecVigSs = CDate("")
                        End Try
                        Try
                            strAutSs = darLic.GetString(13).Trim
                        Catch ex As Exception
                            strAutSs = ""
                        End Try
                        Try
                            strAutSsDemo = darLic.GetString(14).Trim
                        Catch ex As Exception
                            strAutSsDemo = ""
                        End Try
                        Try
                            strCodSs = darLic.GetString(16).Trim
                        Catch ex As Exception
                            strCodSs = ""
                        End Try
                        Try
                            strCveSs = darLic.GetString(17).Trim
                        Catch ex As Exception
                            strCveSs = ""
                        End Try
                        Try
                            strCnrSs = darLic.GetString(21).Trim
                        Catch ex As Exception
                            strCnrSs = "0"
                        End Try
                        Try
                            strActSft = darLic.GetString(33).Trim
                        Catch ex As Exception
                            strActSft = "0"
                        End Try
                        bolError = False
                    End If
                End If
            Catch ex As Exception
            End Try
        Finally
            ' Runs after success and after swallowed errors alike, releasing the command, adapter
            ' and connection.
            cmdLic.Dispose()
            dapLic.Dispose()
            cnnBDAut.Close()
            cnnBDAut.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Turns a value into a SQL literal. A blank value becomes NULL; otherwise single quotes are
    ''' doubled and the value is trimmed and quoted, so "O'Neil " gives 'O''Neil'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        End If
        strValor = Replace(strValor, "'", "''")
        Return "'" + strValor.Trim + "'"
    End Function
End Class
End Namespace
