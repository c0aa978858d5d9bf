' Declares the shared state for a Windows Forms form whose logic lives in other partial files of
' the same class. Each data area gets its own SqlConnection and, in most cases, a matching group
' of adapter, command, DataSet, DataView and DataTable. Alongside these sit accumulator arrays,
' fixed file and folder names, and helper objects for zip compression and process launching. Every
' field is created by its initializer when the form is constructed, so the rest of the class can
' use them without creating them first; the constructor then builds the designer controls, and
' Dispose releases them.
Imports CrystalDecisions.CrystalReports.Engine
Imports ComponentAce.Compression.ZipForge
Imports System.Security.Cryptography
Imports System.Drawing.Printing
Namespace JalnoLor
Partial Public Class frmIar_AltInsVta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These helper instances are created together with the form and live as long as it does.
    ''' </summary>
    Private claExhibeLogo As New claseExhibeLogo
    Private claCtoBas As New claseCostoBasico

    ''' <summary>
    ''' None of these connections gets a connection string here, so other code must configure and
    ''' open each one before any command bound to it is executed.
    ''' </summary>
    Dim cnnBDOpe As New SqlClient.SqlConnection
    Dim cnnBDSum As New SqlClient.SqlConnection
    Dim cnnBDOr1 As New SqlClient.SqlConnection
    Dim cnnBDSta As New SqlClient.SqlConnection
    Dim cnnBDOpeDoc As New SqlClient.SqlConnection
    Dim cnnBDRec As New SqlClient.SqlConnection
    Dim cnnBDUpc As New SqlClient.SqlConnection
    Dim cnnBDOpeLoc As New SqlClient.SqlConnection
    Dim cnnBDOpePos As New SqlClient.SqlConnection
    Dim cnnBDOpeIva As New SqlClient.SqlConnection
    Dim cnnBDOpeCua As New SqlClient.SqlConnection
    Dim cnnBDOpePlu As New SqlClient.SqlConnection
    Dim cnnBDOpeIns As New SqlClient.SqlConnection
    Dim cnnBDOpeIar As New SqlClient.SqlConnection
    Dim cnnBDOpeCdx As New SqlClient.SqlConnection
    Dim cnnBDOpeVnc As New SqlClient.SqlConnection
    Dim cnnBDOpeAnv As New SqlClient.SqlConnection
    Dim cnnBDOpeRec As New SqlClient.SqlConnection
    Dim cnnBDOpeCdxPru As New SqlClient.SqlConnection
    Dim cnnBDOpeVta As New SqlClient.SqlConnection
    Dim cnnBDOpeCta As New SqlClient.SqlConnection
    Dim cnnBDOpeAju As New SqlClient.SqlConnection
    Dim cnnBDOpeInsRec As New SqlClient.SqlConnection
    Dim cnnBDOpeInsBas As New SqlClient.SqlConnection
    Dim cnnBDOpeInsC As New SqlClient.SqlConnection
    Dim cnnBDOpeBas As New SqlClient.SqlConnection

    ''' <summary>
    ''' The data areas follow one pattern: an adapter, a command, a DataSet to fill, and a DataView
    ''' and DataTable over the results, all sharing the area's suffix.
    ''' </summary>
    Dim dapTip As New SqlClient.SqlDataAdapter
    Dim cmdTip As New SqlClient.SqlCommand
    Dim dasTip As New DataSet
    Dim davTip As New DataView
    Dim datTip As New DataTable

    ''' <summary>
    ''' This command has no adapter or DataSet of its own.
    ''' </summary>
    Dim cmdSum As New SqlClient.SqlCommand

    Dim dapIva As New SqlClient.SqlDataAdapter
    Dim cmdIva As New SqlClient.SqlCommand
    Dim dasIva As New DataSet
    ''' <summary>
    ''' This is the DataView for the Doc area; the Doc group below declares none.
    ''' </summary>
    Dim davDoc As New DataView

    Dim dapDoc As New SqlClient.SqlDataAdapter
    Dim dasDoc As New DataSet
    Dim datDoc As New DataTable
    Dim cmdDoc As New SqlClient.SqlCommand

    Dim dapIns As New SqlClient.SqlDataAdapter
    Dim cmdIns As New SqlClient.SqlCommand
    Dim dasIns As New DataSet

    Dim dapOpe As New SqlClient.SqlDataAdapter
    Dim dasOpe As New DataSet
    Dim cmdOpe As New SqlClient.SqlCommand
    Dim davOpe As New DataView

    Dim dapOr1 As New SqlClient.SqlDataAdapter
    Dim dasOr1 As New DataSet
    Dim cmdOr1 As New SqlClient.SqlCommand
    Dim davOr1 As New DataView

    Dim dapVnc As New SqlClient.SqlDataAdapter
    Dim dasVnc As New DataSet
    Dim cmdVnc As New SqlClient.SqlCommand
    Dim davVnc As New DataView
    Dim datVnc As New DataTable

    Dim dapLoc As New SqlClient.SqlDataAdapter
    Dim cmdLoc As New SqlClient.SqlCommand
    Dim dasLoc As New DataSet
    Dim davLoc As New DataView
    Dim datLoc As New DataTable

    Dim dapPos As New SqlClient.SqlDataAdapter
    Dim cmdPos As New SqlClient.SqlCommand
    Dim dasPos As New DataSet
    Dim davPos As New DataView
    Dim datPos As New DataTable

    Dim dapIar As New SqlClient.SqlDataAdapter
    Dim cmdIar As New SqlClient.SqlCommand
    Dim dasIar As New DataSet
    Dim davIar As New DataView
    Dim datIar As New DataTable

    Dim dapSta As New SqlClient.SqlDataAdapter
    Dim cmdSta As New SqlClient.SqlCommand
    Dim dasSta As New DataSet
    ''' <summary>
    ''' Unlike the other dav fields, this one is a DataTable rather than a DataView.
    ''' </summary>
    Dim davSta As New DataTable

    Dim dapPlu As New SqlClient.SqlDataAdapter
    Dim cmdPlu As New SqlClient.SqlCommand
    Dim dasPlu As New DataSet
    Dim davPlu As New DataView
    Dim datPlu As New DataTable

    Dim dapCdc As New SqlClient.SqlDataAdapter
    Dim cmdCdc As New SqlClient.SqlCommand
    Dim dasCdc As New DataSet
    Dim davCdc As New DataView
    Dim datCdc As New DataTable

    Dim dapCdx As New SqlClient.SqlDataAdapter
    Dim cmdCdx As New SqlClient.SqlCommand
    Dim dasCdx As New DataSet
    Dim davCdx As New DataView
    Dim datCdx As New DataTable

    Dim dapRec As New SqlClient.SqlDataAdapter
    Dim dasRec As New DataSet
    Dim cmdRec As New SqlClient.SqlCommand
    Dim davRec As New DataView
    Dim datRec As New DataTable

    Dim dapAnv As New SqlClient.SqlDataAdapter
    Dim dasAnv As New DataSet
    Dim cmdAnv As New SqlClient.SqlCommand
    Dim davAnv As New DataView
    Dim datAnv As New DataTable

    Dim dapBas As New SqlClient.SqlDataAdapter
    Dim dasBas As New DataSet
    Dim cmdBas As New SqlClient.SqlCommand
    Dim davBas As New DataView
    Dim datBas As New DataTable

    Dim dapCdxPru As New SqlClient.SqlDataAdapter
    Dim cmdCdxPru As New SqlClient.SqlCommand
    Dim dasCdxPru As New DataSet
    Dim davCdxPru As New DataView
    Dim datCdxPru As New DataTable

    Dim dapVta As New SqlClient.SqlDataAdapter
    Dim cmdVta As New SqlClient.SqlCommand
    Dim dasVta As New DataSet
    Dim davVta As New DataView
    Dim datVta As New DataTable

    Dim dapCta As New SqlClient.SqlDataAdapter
    Dim cmdCta As New SqlClient.SqlCommand
    Dim dasCta As New DataSet
    Dim davCta As New DataView
    Dim datCta As New DataTable

    Dim dapAju As New SqlClient.SqlDataAdapter
    Dim cmdAju As New SqlClient.SqlCommand
    Dim dasAju As New DataSet
    Dim davAju As New DataView
    Dim datAju As New DataTable
    ''' <summary>
    ''' The Cua area has only this adapter, plus the connection cnnBDOpeCua declared above.
    ''' </summary>
    Dim dapCua As New SqlClient.SqlDataAdapter

    Dim davInsRec As New DataView
    Dim dapInsRec As New SqlClient.SqlDataAdapter
    Dim dasInsRec As New DataSet
    Dim datInsRec As New DataTable
    Dim cmdInsRec As New SqlClient.SqlCommand

    Dim davInsBas As New DataView
    Dim dapInsBas As New SqlClient.SqlDataAdapter
    Dim dasInsBas As New DataSet
    Dim datInsBas As New DataTable
    Dim cmdInsBas As New SqlClient.SqlCommand


    Dim davInsC As New DataView
    ''' <summary>
    ''' The InsC area keeps two separate views over its data.
    ''' </summary>
    Dim davInsCA As New DataView
    Dim dapInsC As New SqlClient.SqlDataAdapter
    Dim dasInsC As New DataSet
    Dim datInsC As New DataTable
    Dim cmdInsC As New SqlClient.SqlCommand

    Dim cmdDatos As New SqlClient.SqlCommand

    ''' <summary>
    ''' VB array bounds are upper indices, so this holds 11 slots, from 0 through 10.
    ''' </summary>
    Dim MsgErr(10) As String

    ''' <summary>
    ''' These hold bare file names with no folder, so code that uses them must combine them with a
    ''' directory.
    ''' </summary>
    Dim strPosb As String = "pos-b"
    Dim strPosbxxx As String = "pos-b.xxx"
    Dim strPluToCsv As String = "PLUtoCSV.csv"
    Dim strOrder1 As String = "order1.que"
    Dim strBKmmddaaaa As String = "BKddmmaaaa.zip"
    Dim strPathBK As String = "/bdrive/zback/"
    ''' <summary>
    ''' Mid(CurDir(), 1, 2) keeps the first two characters of the current directory. For example,
    ''' "C:\Apps" gives "C:", so this becomes "C:\TrfIar". It is evaluated once, at construction, so
    ''' a later change of directory does not move it.
    ''' </summary>
    Dim strPathIar As String = Mid(CurDir(), 1, 2) + "\TrfIar"
    ''' <summary>
    ''' Unlike strPathIar, this path carries no drive letter.
    ''' </summary>
    Dim strPathPos As String = "\Pos"

    Dim strTitMsg As String

    ''' <summary>
    ''' The declared upper bound sets each size: decTip has 6 slots, decTotalLoc and decTotalPago
    ''' have 10, decTotalHor has 25, and the three Sup arrays have 9 each.
    ''' </summary>
    Dim decTip(5) As Decimal
    Dim intIndex As Integer
    Dim decTotalLoc(9) As Decimal
    Dim intTotalDocs As Integer
    Dim decTotalHor(24) As Decimal
    Dim decTotalPago(9) As Decimal
    Dim decTotalSup(8) As Decimal
    Dim decSupP(8) As Decimal
    Dim strSupT(8) As String
    ''' <summary>
    ''' Starts False for each new form instance.
    ''' </summary>
    Dim bolErrTransf As Boolean = False
    ''' <summary>
    ''' The zip component is created with the form and reused, rather than being created per
    ''' operation.
    ''' </summary>
    Dim ZipForge1 As New ZipForge
    Dim proLoc As New Process
    ''' <summary>
    ''' Folder names begin with a backslash and carry no drive, so callers must prefix a root
    ''' themselves.
    ''' </summary>
    Dim strDirSie As String = "\Sistemas SIERRA"
    Dim strDirUti As String = "\Utilerias SIERRA\Utilerias de Base de datos SQL"
    Dim strClavePrm As String = "0001"
    Dim intMnuTip(5) As Integer
    Dim strVacio As String = ""
    ''' <summary>
    ''' Built the same way as strPathIar, on the drive of the directory that is current at
    ''' construction.
    ''' </summary>
    Dim strPathDocs As String = Mid(CurDir(), 1, 2) + "\SierraDocs"
    Dim strRegTem As New RegistroTem
    Dim opfExplorador As New OpenFileDialog
    Dim proProc As New Process
    ''' <summary>
    ''' Points to a text file inside the same SierraDocs folder as strPathDocs.
    ''' </summary>
    Dim strArchCdx As String = Mid(CurDir(), 1, 2) + "\SierraDocs\VentasNoRegEnCdx.txt"
    Dim strDirUtiCdx As String = "\Utilerias SIERRA\Utilerias de Base de Datos SQL"
    Dim bolStatus As Boolean = False

    ''' <summary>
    ''' VB runs field initializers before the constructor body, so every field above already exists
    ''' when InitializeComponent creates the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Components are touched only when disposing is True, meaning an explicit Dispose call. The
    ''' base class is called in both cases, so it can release the window handle.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
