' Declares the shared state of a Windows Forms form class split across partial files, together
' with its constructor and disposal. The fields come in groups keyed by a short suffix: one
' SqlConnection per suffix, plus data adapters, commands, datasets, views and tables for many of
' the same suffixes. File names and folder paths are fixed here, several of them rooted at the
' drive of the process's current directory when the form is created. Decimal and integer arrays
' with fixed bounds hold totals, along with a ZipForge instance and two Process objects.
Imports ComponentAce.Compression.Libs.ZLib
Imports System.Data.SqlClient
Imports dllInstServSierra.ClaseInstServ
Imports ComponentAce.Compression.ZipForge
Imports ComponentAce.Compression.Archiver
Imports System.Management
Imports Microsoft.Win32


Namespace JalnoLor
Partial Public Class frmIar_AltInsVtaPdv
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Both helper objects are public and created with the form, so callers outside the class can
    ''' reach the same instances the form uses.
    ''' </summary>
    Public claExhibeLogo As New claseExhibeLogo
    Public claCtoBas As New claseCostoBasico


    ''' <summary>
    ''' Each connection is built with the parameterless constructor, so it has no connection string
    ''' and stays closed until code assigns one and opens it; every suffix gets its own connection
    ''' object.
    ''' </summary>
    Dim cnnBDOpe As New SqlConnection
    Dim cnnBDPrm As New SqlConnection
    Dim cnnBDPdv As New SqlConnection
    Dim cnnBDSum As New SqlConnection
    Dim cnnBDOr1 As New SqlConnection
    Dim cnnBDSta As New SqlConnection
    Dim cnnBDOpeDoc As New SqlConnection
    Dim cnnBDRec As New SqlConnection
    Dim cnnBDUpc As New SqlConnection
    Dim cnnBDOpeLoc As New SqlConnection
    Dim cnnBDOpePos As New SqlConnection
    Dim cnnBDOpeIva As New SqlConnection
    Dim cnnBDOpeCua As New SqlConnection
    Dim cnnBDOpePlu As New SqlConnection
    Dim cnnBDOpeIns As New SqlConnection
    Dim cnnBDOpeIar As New SqlConnection
    Dim cnnBDOpeCdx As New SqlConnection
    Dim cnnBDOpeVnc As New SqlConnection
    Dim cnnBDOpeAnv As New SqlConnection
    Dim cnnBDOpeRec As New SqlConnection
    Dim cnnBDOpeCdxPru As New SqlConnection
    Dim cnnBDOpeVta As New SqlConnection
    Dim cnnBDOpeCta As New SqlConnection
    Dim cnnBDOpeAju As New SqlConnection
    Dim cnnBDOpeInsRec As New SqlConnection
    Dim cnnBDOpeInsBas As New SqlConnection
    Dim cnnBDOpeInsC As New SqlConnection
    Dim cnnBDOpeBas As New SqlConnection
    Dim cnnBD As New SqlConnection
    ''' <summary>
    ''' For each suffix the pattern is adapter, command, dataset, view and table, but not every
    ''' suffix has all five: cmdSum and dapCua stand alone, and davSta is declared as a DataTable
    ''' rather than a DataView.
    ''' </summary>
    Dim dapTip As New SqlDataAdapter
    Dim cmdTip As New SqlCommand
    Dim dasTip As New DataSet
    Dim davTip As New DataView
    Dim datTip As New DataTable
    Dim dapPrm As New SqlDataAdapter
    Dim cmdPrm As New SqlCommand
    Dim dasPrm As New DataSet
    Dim davPrm As New DataView
    Dim datPrm As New DataTable
    Dim cmdSum As New SqlCommand
    Dim dapIva As New SqlDataAdapter
    Dim cmdIva As New SqlCommand
    Dim dasIva As New DataSet
    Dim davDoc As New DataView
    Dim dapDoc As New SqlDataAdapter
    Dim dasDoc As New DataSet
    Dim datDoc As New DataTable
    Dim cmdDoc As New SqlCommand
    Dim dapIns As New SqlDataAdapter
    Dim cmdIns As New SqlCommand
    Dim dasIns As New DataSet
    Dim datIns As New DataTable
    Dim davIns As New DataView
    Dim dapOpe As New SqlDataAdapter
    Dim dasOpe As New DataSet
    Dim cmdOpe As New SqlCommand
    Dim davOpe As New DataView
    Dim dapOr1 As New SqlDataAdapter
    Dim dasOr1 As New DataSet
    Dim cmdOr1 As New SqlCommand
    Dim davOr1 As New DataView
    Dim dapVnc As New SqlDataAdapter
    Dim dasVnc As New DataSet
    Dim cmdVnc As New SqlCommand
    Dim davVnc As New DataView
    Dim datVnc As New DataTable
    Dim dapLoc As New SqlDataAdapter
    Dim cmdLoc As New SqlCommand
    Dim dasLoc As New DataSet
    Dim davLoc As New DataView
    Dim datLoc As New DataTable
    Dim dapPos As New SqlDataAdapter
    Dim cmdPos As New SqlCommand
    Dim dasPos As New DataSet
    Dim davPos As New DataView
    Dim datPos As New DataTable
    Dim cmdPdv As New SqlCommand
    Dim dasPdv As New DataSet
    Dim dapPdv As New SqlDataAdapter
    Dim davPdv As New DataView
    Dim datPdv As New DataTable
    Dim dapIar As New SqlDataAdapter
    Dim cmdIar As New SqlCommand
    Dim dasIar As New DataSet
    Dim davIar As New DataView
    Dim datIar As New DataTable
    Dim dapSta As New SqlDataAdapter
    Dim cmdSta As New SqlCommand
    Dim dasSta As New DataSet
    Dim davSta As New DataTable
    Dim dapPlu As New SqlDataAdapter
    Dim cmdPlu As New SqlCommand
    Dim dasPlu As New DataSet
    Dim davPlu As New DataView
    Dim datPlu As New DataTable
    Dim dapCdc As New SqlDataAdapter
    Dim cmdCdc As New SqlCommand
    Dim dasCdc As New DataSet
    Dim davCdc As New DataView
    Dim datCdc As New DataTable
    Dim dapCdx As New SqlDataAdapter
    Dim cmdCdx As New SqlCommand
    Dim dasCdx As New DataSet
    Dim davCdx As New DataView
    Dim datCdx As New DataTable
    Dim dapRec As New SqlDataAdapter
    Dim dasRec As New DataSet
    Dim cmdRec As New SqlCommand
    Dim davRec As New DataView
    Dim datRec As New DataTable
    Dim dapAnv As New SqlDataAdapter
    Dim dasAnv As New DataSet
    Dim cmdAnv As New SqlCommand
    Dim davAnv As New DataView
    Dim datAnv As New DataTable
    Dim dapBas As New SqlDataAdapter
    Dim dasBas As New DataSet
    Dim cmdBas As New SqlCommand
    Dim davBas As New DataView
    Dim datBas As New DataTable
    Dim dapCdxPru As New SqlDataAdapter
    Dim cmdCdxPru As New SqlCommand
    Dim dasCdxPru As New DataSet
    Dim davCdxPru As New DataView
    Dim datCdxPru As New DataTable
    Dim dapVta As New SqlDataAdapter
    Dim cmdVta As New SqlCommand
    Dim dasVta As New DataSet
    Dim davVta As New DataView
    Dim datVta As New DataTable
    Dim dapCta As New SqlDataAdapter
    Dim cmdCta As New SqlCommand
    Dim dasCta As New DataSet
    Dim davCta As New DataView
    Dim datCta As New DataTable
    Dim dapPag As New SqlDataAdapter
    Dim cmdPag As New SqlCommand
    Dim dasPag As New DataSet
    Dim davPag As New DataView
    Dim datPag As New DataTable
    Dim dapAju As New SqlDataAdapter
    Dim cmdAju As New SqlCommand
    Dim dasAju As New DataSet
    Dim davAju As New DataView
    Dim datAju As New DataTable
    Dim dapCua As New SqlDataAdapter
    Dim davInsRec As New DataView
    Dim dapInsRec As New SqlDataAdapter
    Dim dasInsRec As New DataSet
    Dim datInsRec As New DataTable
    Dim cmdInsRec As New SqlCommand
    Dim davInsBas As New DataView
    Dim dapInsBas As New SqlDataAdapter
    Dim dasInsBas As New DataSet
    Dim datInsBas As New DataTable
    Dim cmdInsBas As New SqlCommand
    Dim davInsC As New DataView
    Dim davInsCA As New DataView
    Dim dapInsC As New SqlDataAdapter
    Dim dasInsC As New DataSet
    Dim datInsC As New DataTable
    Dim cmdInsC As New SqlCommand

    '---Para posicionarse en UpcOpe.
    Dim cmdDatos As New SqlCommand

    'Instanciar el mensaje de error
    Dim MsgErr() As String = New String(10) {}
    ''' <summary>
    ''' These values are plain literals. strPathBK and strPathBKPdv start with "/" and carry no
    ''' drive prefix, unlike the paths built from CurDir below.
    ''' </summary>
    Dim strPosb As String = "pos-b"
    Dim strPosbxxx As String = "pos-b.xxx"
    Dim strPluToCsv As String = "PLUtoCSV.csv"
    Dim strOrder1 As String = "order1.que"
    Dim strBKaaaammdd As String = "BKaaaammdd.zip"
    Dim strPathBK As String = "/bdrive/zback/"
    Dim strPathBKPdv As String = "/SierraBDBak/Pdv/"
    ''' <summary>
    ''' Mid(CurDir(), 1, 2) keeps the first two characters of the current directory, for example
    ''' "C:\Apps\Sierra" gives "C:", so this becomes "C:\TrfIar". It is evaluated once, when the
    ''' instance's field initializers run, so a later change of current directory does not alter it.
    ''' </summary>
    Dim strPathIar As String = Mid(CurDir(), 1, 2) + "\TrfIar"
    Dim strPathPos As String = "\Pos"

#Region "Declaración de variables"
    ''' <summary>
    ''' This has no initial value and stays Nothing until assigned.
    ''' </summary>
    Dim strArchPosb As String
    'Arreglo de pagos por tip.
    Dim decTip(5) As Decimal
    'Arreglo de totales por locales.
    Dim decTotalLoc(9) As Decimal
    ''' <summary>
    ''' VB array bounds are inclusive: decTotalHor(24) has 25 slots, indexed 0 to 24, and
    ''' decTotalPago(9) has 10. decTotalSup, decSupP and strSupT share the bound 8, so one index
    ''' from 0 to 8 addresses matching entries in all three.
    ''' </summary>
    Dim decTotalHor(24) As Decimal
    Dim decTotalPago(9) As Decimal
    Dim decTotalSup(8) As Decimal
    Dim decSupP(8) As Decimal
    Dim strSupT(8) As String
    ''' <summary>
    ''' Starts False for every new form instance.
    ''' </summary>
    Dim bolErrTransf As Boolean = False


    'Instancias para Zip.
    Dim ZipForge1 As New ZipForge

    ''' <summary>
    ''' proLoc and proProc are separate Process objects with no start information set here, so each
    ''' must be configured before it is started.
    ''' </summary>
    Dim proLoc As New System.Diagnostics.Process

    ''' <summary>
    ''' These are path fragments without a drive, which code has to join to a root before using
    ''' them.
    ''' </summary>
    Dim strDirSie As String = "\Sistemas SIERRA"
    Dim strDirUti As String = "\Utilerias SIERRA\Utilerias de Base de datos SQL"
    ''' <summary>
    ''' Built the same way as strPathIar, so with a current directory on drive D: this becomes
    ''' "D:\SierraBDBak\Pdv".
    ''' </summary>
    Dim strPathVenta As String = Mid(CurDir(), 1, 2) + "\SierraBDBak\Pdv"
    Dim strClavePrm As String = "0001"
    ''' <summary>
    ''' Bound 5 gives six elements, 0 to 5, the same size as decTip.
    ''' </summary>
    Dim intMnuTip(5) As Integer
    Dim strVacio As String = ""

#End Region

    ''' <summary>
    ''' Gets the same two-character drive prefix as the other CurDir-based paths.
    ''' </summary>
    Dim strPathDocs As String = Mid(CurDir(), 1, 2) + "\SierraDocs"

    ''' <summary>
    ''' One record instance is created per form and lives as long as the form.
    ''' </summary>
    Dim strRegTem As Module1.RegistroTem = New Module1.RegistroTem

    Dim opfExplorador As New OpenFileDialog

    Dim proProc As New System.Diagnostics.Process

    ''' <summary>
    ''' Both the file path and its folder come from the same drive prefix as strPathDocs, so with
    ''' drive C: the file sits under "C:\SierraDocs".
    ''' </summary>
    Dim strArchCdx As String = Mid(CurDir(), 1, 2) + "\SierraDocs\VentasNoRegEnCdx.txt"
    Dim strDirUtiCdx As String = "\Utilerias SIERRA\Utilerias de Base de Datos SQL"

    '--Status.
    Dim bolStatus As Boolean = False

    '--Tiempo de espera.
    Dim intSleep As Integer = 5000

    ''' <summary>
    ''' The field initializers above run before this body, so every path string and array already
    ''' exists when InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Child components are released only on an explicit Dispose, where disposing is True. When
        ' disposing is False they are not touched, because they may already have been finalized.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base Form cleanup runs in both cases and comes after the components are released.
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms

End Class
End Namespace
