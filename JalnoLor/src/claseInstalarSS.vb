Option Explicit On
Option Strict On

Imports System.IO

Namespace JalnoLor
''' <summary>
''' Replaces the local encrypted settings file with a fresh download and loads its fixed-width
''' fields into shared module variables; the backup and restore steps keep the previous file if the
''' download fails.
''' </summary>
Public Class claseInstalarSS
    Private strPathSS As String
    Private strPF As String
    Private strVsft As String
    Private strFue As String
    Private strDes As String
    Private strVerSft As String
    Private strVerSvr As String
    Private strVsftSS As String
    Private strPswUsr As String
    Private strPswSft As String
    Private strDirUti As String = "\Utilerias Norvia\Utilerias de Base de Datos SQL\"
    Private strLinea As String
    Private objStreamReader As StreamReader
    Private objDesencriptado As Object
    Private objStreamWriter As StreamWriter
    Private objEncriptado As Object
    Private FuncCls As New EncDecMD5
    Private strPathUrl As String = "http://licserver.example"
    Public Sub Instalar_PswSS()
        ' When the variable reads AMD64, the utilities folder is looked for under the x86 Program
        ' Files folder; otherwise it is looked for under the plain one.
        strPF = Environment.GetEnvironmentVariable("processor_architecture")
        If strPF = "AMD64" Then
            strPF = Environment.GetEnvironmentVariable("programfiles(x86)")
        Else
            strPF = Environment.GetEnvironmentVariable("programfiles")
        End If
        strPathSS = strPF + strDirUti
        ChDir(strPathSS)
        ' Any old ss.bak is removed, then ss.dat is copied to ss.bak and deleted. Each step
        ' swallows its own error, so a missing file does not stop the sequence.
        Try
            Kill(strPathSS + "ss.bak")
        Catch ex As Exception
        End Try
        Try
            FileCopy(strPathSS + "ss.dat", strPathSS + "ss.bak")
        Catch ex As Exception
        End Try
        Try
            Kill(strPathSS + "ss.dat")
        Catch ex As Exception
        End Try

        '*** COPIAR PASSWORD DE SQL
        strPswUsr = ""
        strPswSft = ""
        strFue = strPathUrl + "/ss.dat"
        strDes = strPathSS + "ss.dat"
        Try
            ' No progress UI, a 500 ms timeout, overwrite allowed and cancellation raised as an
            ' exception, so every failure reaches the Catch; the outcome is stored as the string
            ' "True" or "False" and read back with CBool.
            My.Computer.Network.DownloadFile(strFue, strDes, strPswUsr, strPswSft, False, 500, True, FileIO.UICancelOption.ThrowException)
            mBolErrorSS = CStr(False)
        Catch ex As Exception
            mBolErrorSS = CStr(True)
        End Try
        ' After a failed download, the backup is copied back so the last good file stays in place;
        ' ss.bak is deleted afterwards in either case.
        If CBool(mBolErrorSS) Then
            Try
                Kill(strPathSS + "ss.dat")
            Catch ex As Exception
            End Try
            Try
                FileCopy(strPathSS + "ss.bak", strPathSS + "ss.dat")
            Catch ex As Exception
            End Try
        End If
        Try
            Kill(strPathSS + "ss.bak")
        Catch ex As Exception
        End Try

        ' Cleared so a failed read leaves these six empty; mPswBd, mPswSrv and mFecVal are not
        ' cleared and keep any earlier values.
        mPswUsr = ""
        mPswDoc = ""
        mPswSft = ""
        mPswUti = ""
        mPswSql = ""
        mPswLic = ""
        strVerSft = strPathSS + "ss.dat"
        Try
            objStreamReader = New StreamReader(strVerSft)
            strLinea = objStreamReader.ReadLine
            objDesencriptado = FuncCls.DecryptPassword(strLinea)
            strLinea = objDesencriptado.ToString
            ' The line holds nine 10-character fields, and Mid is 1-based, so field n starts at
            ' 10*(n-1)+1. For example, the third field starts at 21 and covers characters 21 to
            ' 30; a shorter line gives empty strings for the missing fields.
            mPswUsr = Mid(strLinea, 1, 10).Trim
            mPswDoc = Mid(strLinea, 11, 10).Trim
            mPswSft = Mid(strLinea, 21, 10).Trim
            mPswUti = Mid(strLinea, 31, 10).Trim
            mPswSql = Mid(strLinea, 41, 10).Trim
            mPswBd = Mid(strLinea, 51, 10).Trim
            mPswSrv = Mid(strLinea, 61, 10).Trim
            mPswLic = Mid(strLinea, 71, 10).Trim
            mFecVal = Mid(strLinea, 81, 10).Trim
            mstrPathSvrSqlSft = "http://" + mPswUsr + ":" + mPswSft + "@" + mSvr
            mstrUrl = "http://" + mPswUsr + ":" + mPswDoc + "@" + mSvr
            objStreamReader.Close()
        Catch ex As Exception
            If objStreamReader IsNot Nothing Then objStreamReader.Close()
        End Try
    End Sub
End Class
End Namespace
