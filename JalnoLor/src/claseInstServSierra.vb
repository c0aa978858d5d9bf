Option Explicit On
Option Strict On

Imports System.IO
Imports System.ServiceProcess

Namespace JalnoLor
''' <summary>
''' Checks the Windows service named in strServicio and acts on its state: a stopped service is
''' started, and a missing one is registered through sc and then started. Instalar_ServicioSierra is
''' the entry point. It finds SieSvc.exe, asks VerificarServicioEnEjecucion for the state, and then
''' calls IniciarServicio or Instalar_Servicio.
''' </summary>
Public Class claseInstServSierra
    Private binpath As String
    Private strPF As String
    Private strPathDirUti As String = "\Utilerias NORVIA\Utilerias de Base de Datos SQL"
    Private strServicio As String = "Servicio Norvia"
    Private strDesc As String = "Requerido para Software Norvia"
    Private bolBan As Boolean
    Dim p As Process
    ''' <summary>
    ''' Used by IniciarServicio. VerificarServicioEnEjecucion declares its own local controller of
    ''' the same name, so it never touches this field.
    ''' </summary>
    Dim controller As New ServiceController
    Public Sub Instalar_ServicioSierra()
        strPF = Environment.GetEnvironmentVariable("processor_architecture")
        ' A process that reports AMD64 looks in the x86 Program Files folder, so SieSvc.exe is
        ' looked for in the same place on 32-bit and 64-bit Windows.
        If strPF = "AMD64" Then
            strPF = Environment.GetEnvironmentVariable("programfiles(x86)")
        Else
            strPF = Environment.GetEnvironmentVariable("programfiles")
        End If
        binpath = strPF + strPathDirUti + "\SieSvc.exe"
        ' When SieSvc.exe is absent, nothing is checked, started or installed.
        If File.Exists(binpath) Then
            ' Code 2 (running) needs nothing. Any other state, such as a pending start, returns 0,
            ' which matches no case, so it is also left alone.
            Select Case VerificarServicioEnEjecucion(strServicio)
                Case Is = 1
                    IniciarServicio(strServicio)
                Case Is = 2
                Case Is = 3
                    Instalar_Servicio(strServicio)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Returns 1 for a stopped service and 2 for a running one. It returns 3 when the
    ''' ServiceController throws, which is what reading Status does for a service that is not
    ''' installed.
    ''' </summary>
    Public Function VerificarServicioEnEjecucion(ByVal serviceName As String) As Integer
        Try
            Dim controller As New ServiceController(serviceName)
            If controller.Status = ServiceControllerStatus.Stopped Then
                Return 1
            ElseIf controller.Status = ServiceControllerStatus.Running Then
                Return 2
            End If
        Catch ex As Exception
            bolBan = False
            Return 3
        End Try
    End Function
    Private Sub IniciarServicio(ByVal serv As String)
        controller.MachineName = "."
        controller.ServiceName = serv
        Try
            Dim a As String = controller.Status.ToString
            controller.Start()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Instalar_Servicio(ByVal serv As String)
        Dim output As String
        p = New Process
        p.StartInfo.FileName = "sc"
        ' For example, this gives: create "Servicio Norvia" binpath= "<x86 Program
        ' Files>\Utilerias NORVIA\...\SieSvc.exe" start= auto. sc needs the space after each "=".
        p.StartInfo.Arguments = "create """ + serv + """ binpath= """ + binpath + """ start= auto"
        p.StartInfo.UseShellExecute = False
        p.StartInfo.RedirectStandardError = True
        p.StartInfo.RedirectStandardInput = True
        p.StartInfo.RedirectStandardOutput = True
        p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        p.StartInfo.CreateNoWindow = True
        Try
            p.Start()
            ' Reading all of the output before WaitForExit keeps sc from blocking on a full pipe.
            output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            ' The same Process object runs a second time with new arguments, which set the service
            ' description.
            p.StartInfo.Arguments = "description """ + serv + """ """ + strDesc + """"
            p.Start()
            output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
        Catch ex As Exception
            output = ex.ToString
            ' When either sc run fails to start, the method leaves without trying to start the
            ' service.
            Exit Sub
        End Try
        IniciarServicio(strServicio)
    End Sub
End Class
End Namespace
