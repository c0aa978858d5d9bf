Imports System.Drawing.Printing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports ZipForge

Namespace JalnoLor
Partial Public Class frmIar_MenuPrincipal
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        ' Objetos que usa el Load antes de cualquier validación
        claValUtiKeyDoc = New claseValidaUtiKeyDoc
        InstServSierra = New dllInstServSierra.claInstServSierra
        ActualizaSsDat = New dllActualizaSsDat.claActSsDat
        ActualizaSskey = New dllActualizaSsKey.claActSsKey
        ActualizaBDope = New dllActualizaBDOpe.claActBDOpe
        FuncCls = New EncDecMD5
        claLeerSSkey = New claseLeerSSkey
        claLeerLicmacAdr = New claseLeerLicMacAdr
        claLicMacAdr = New claseMacAdr
        claLicMacAdrVista = New claseMacAdrVista
        claLic = New claseLicenciamiento
        claVersionAut = New claseVersionAutorizada
        claValFormatoFecha = New claseValidarFormatoFecha
        claManUsu = New claseManualUsuario
        InstalaLicencia = New claseInstalaLicencia
        frmAcceso = New frmIar_Acceso
        frmAnoOperacion = New frmIar_AnoOperacion
        frmAuditar = New frmIar_MsgAuditando
        frmMsgConecSql = New frmIar_MsgConecSql

        cnnBDAut = New SqlConnection
        cnnBDSEG = New SqlConnection
        cnnBDOpe = New SqlConnection
        cnnBDPdv = New SqlConnection
        cnnBDMes = New SqlConnection
        dapMes = New SqlDataAdapter
        dapOpe = New SqlDataAdapter
        dapEmp = New SqlDataAdapter

        ' Opciones del menú (Autoriza_Opciones, posiciones 1 a 44) y la que permite elegir el año
        intMaxOpc = 44
        intAA = 45
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Mono asigna MainMenu1 a la ventana después del Load; si el Load cerró la forma, ya no hay ventana
        Me.Menu = Nothing
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
End Namespace
