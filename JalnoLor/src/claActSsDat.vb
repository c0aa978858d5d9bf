Namespace dllActualizaSsDat
''' <summary>
''' Written from its caller (the main form's Load, before Leer_SsDat): brings ss.dat from the
''' documents server (mPathUrl) into the database utilities folder. When it cannot, the ss.dat
''' already there stays. It makes no ss.dat of its own.
''' </summary>
Public Class claActSsDat

    Private strPF As String
    Private strPathSS As String

    Public Sub Instalar_SsDat()
        strPF = Environment.GetEnvironmentVariable("processor_architecture")
        If strPF = "AMD64" Then
            strPF = Environment.GetEnvironmentVariable("programfiles(x86)")
        Else
            strPF = Environment.GetEnvironmentVariable("programfiles")
        End If
        strPathSS = strPF & JalnoLor.modPathDirUti & "\"
        Try
            My.Computer.Network.DownloadFile(JalnoLor.mPathUrl & "/ss.dat", strPathSS & "ss.new", "", "", False, 500, True)
            FileCopy(strPathSS & "ss.new", strPathSS & "ss.dat")
        Catch ex As Exception
        End Try
        Try
            Kill(strPathSS & "ss.new")
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
