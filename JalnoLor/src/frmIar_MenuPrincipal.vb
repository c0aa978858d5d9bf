' Holds the form-level state of a Windows Forms main window. That state includes SQL Server
' connections, the adapters, commands, readers, datasets, views and tables that work through them,
' string, flag and decimal working values, and designer controls such as menus, status bar panels,
' timers and picture boxes. Because these are fields, a value written by one method stays visible
' to the next until overwritten. Every field starts at its type default: Nothing for objects,
' arrays and strings, zero for numbers and False for flags. So code that reads a connection,
' reader or helper must run after code that assigns it. Option Strict Off permits implicit
' narrowing conversions and late-bound calls on Object fields, so mismatches there fail at run
' time instead of compile time.
Option Strict Off
Option Explicit On 

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports dllActualizaBDOpe
Imports dllActualizaSsDat
Imports dllActualizaSsKey

Imports dllInstServSierra


Namespace JalnoLor
Partial Public Class frmIar_MenuPrincipal
    Inherits System.Windows.Forms.Form


#Region " Declararacion de Variables: "

    ''' <summary>
    ''' Instances of other forms and helper classes, each Nothing until constructed; keeping them in
    ''' fields lets one instance be reused across methods instead of being rebuilt per call.
    ''' </summary>
    Private frmMsgConecSql As frmIar_MsgConecSql
    Private claExhibeLogo As claseExhibeLogo
    Private claLicMacAdr As claseMacAdr
    Private claLicMacAdrVista As claseMacAdrVista
    Private claLeerSSkey As claseLeerSSkey

    Private frmSplash As frmIar_Splash
    Private frmAcceso As frmIar_Acceso
    Private frmfin As frmIar_Fin
    Private frmAnoOperacion As frmIar_AnoOperacion
    Private frmAuditar As frmIar_MsgAuditando
    Private claValFormatoFecha As claseValidarFormatoFecha
    Private claLicsServidor As claseLicsServidor
    Private InstalaLicencia As claseInstalaLicencia

    ''' <summary>
    ''' Each declaration spells out its library namespace in full, so these types resolve even
    ''' without the matching Imports at the top.
    ''' </summary>
    Private ActualizaBDope As dllActualizaBDOpe.claActBDOpe
    Private ActualizaSsDat As dllActualizaSsDat.claActSsDat
    Private ActualizaSskey As dllActualizaSsKey.claActSsKey
    Private InstServSierra As dllInstServSierra.claInstServSierra

    Private claVersionAut As claseVersionAutorizada

    ''' <summary>
    ''' One SqlConnection per database. Without multiple active result sets enabled, a connection
    ''' can carry only one open SqlDataReader at a time, so reading two databases at once needs two
    ''' connections.
    ''' </summary>
    Private cnnBDOpe As SqlConnection
    Private cnnBDPdv As SqlConnection
    Private cnnBDEmp As SqlConnection
    Private cnnBDCnt As SqlConnection
    ''' <summary>
    ''' A plain String kept beside the connections, not a connection itself.
    ''' </summary>
    Private strcnnBDOpe As String
    Private cnnBDOpeCdx As SqlConnection
    Private cnnBDOpeRec As SqlConnection
    Private cnnBDOpePlus As SqlConnection
    Private cnnBDOpePos As SqlConnection
    Private cnnBDOpeIar As SqlConnection
    Private cnnBDMes As SqlConnection
    ''' <summary>
    ''' From here, fields come in families sharing a suffix: adapter, DataSet, command, often a
    ''' reader, a String, a DataView and a DataTable. SqlDataAdapter.Fill opens and closes a closed
    ''' connection on its own, whereas a reader needs its connection already open.
    ''' </summary>
    Private dapCiudades As SqlDataAdapter
    Private dasCiudades As DataSet
    Private cmdCiudades As SqlCommand
    Private strCiudades As String

    Private windir As String
    Private strBDOpe As String
    Private strDir As String

    Private dapMes As SqlDataAdapter
    ''' <summary>
    ''' Readers are forward-only and read-only. Held in a field, a reader left open across methods
    ''' keeps its connection busy, and the next ExecuteReader on that connection throws
    ''' InvalidOperationException.
    ''' </summary>
    Private darMes As SqlDataReader
    Private dasMes As DataSet
    Private cmdMes As SqlCommand
    Private strMes As String
    ''' <summary>
    ''' A DataView shows the rows of its DataTable through RowFilter and Sort without copying them,
    ''' so edits made through the view change the table.
    ''' </summary>
    Private davMes As DataView
    Private datMes As DataTable
    Private dapOpe As SqlDataAdapter
    Private dasOpe As DataSet
    Private darOpe As SqlDataReader
    Private cmdOpe As SqlCommand
    Private davOpe As DataView
    Private strOpe As String
    Private dapCnt As SqlDataAdapter
    Private darCnt As SqlDataReader
    Private cmdCnt As SqlCommand
    Private dapPdv As SqlDataAdapter
    Private darPdv As SqlDataReader
    Private dasPdv As DataSet
    Private cmdPdv As SqlCommand
    Private strPdv As String
    Private davPdv As DataView
    Private datPdv As DataTable
    Private dapPlus As SqlDataAdapter
    Private cmdPlus As SqlCommand
    Private darPlus As SqlDataReader
    Private dasPlus As DataSet
    Private strPlus As String
    Private davPlus As DataView
    Private datPlus As DataTable
    Private dapPos As SqlDataAdapter
    Private cmdPos As SqlCommand
    Private darPos As SqlDataReader
    Private dasPos As DataSet
    Private strPos As String
    Private davPos As DataView
    Private datPos As DataTable

    Private dapEmp As SqlDataAdapter
    Private darEmp As SqlDataReader
    Private dasEmp As DataSet
    Private cmdEmp As SqlCommand
    Private strEmp As String
    Private davEmp As DataView
    Private datEmp As DataTable
    Private dapIar As SqlDataAdapter
    Private cmdIar As SqlCommand
    Private darIar As SqlDataReader
    Private dasIar As DataSet
    Private strIar As String
    Private davIar As DataView
    Private datIar As DataTable

    Private dapCdx As SqlDataAdapter
    Private dasCdx As DataSet
    Private cmdCdx As SqlCommand
    Private strCdx As String
    Private davCdx As DataView
    Private datCdx As DataTable
    Private dapRec As SqlDataAdapter
    Private dasRec As DataSet
    Private cmdRec As SqlCommand
    Private strRec As String
    Private davRec As DataView
    Private datRec As DataTable

    ''' <summary>
    ''' Joins the Rec family declared above; its position among the declarations has no effect on
    ''' behavior.
    ''' </summary>
    Private darRec As SqlDataReader

    Private dapBas As SqlDataAdapter
    Private dasBas As DataSet
    Private cmdBas As SqlCommand
    Private darBas As SqlDataReader
    Private strBas As String
    Private davBas As DataView
    Private datBas As DataTable
    Private dapIns As SqlDataAdapter
    Private dasIns As DataSet
    Private cmdIns As SqlCommand
    Private darIns As SqlDataReader
    Private strIns As String
    Private davIns As DataView
    Private datIns As DataTable
    Private dapPlu As SqlDataAdapter
    Private dasPlu As DataSet
    Private cmdPlu As SqlCommand
    Private darPlu As SqlDataReader
    Private strPlu As String
    Private davPlu As DataView
    Private datPlu As DataTable
    Private dapParametros As SqlDataAdapter
    Private dasParametros As DataSet
    Private darParametros As SqlDataReader
    Private cmdParametros As SqlCommand
    Private strParametros As String
    Private dapPrm As SqlDataAdapter
    Private dasPrm As DataSet
    Private darPrm As SqlDataReader
    Private cmdPrm As SqlCommand
    Private strPrm As String
    Private strPrmReg As String
    Private dapOpciones As SqlDataAdapter
    Private dasOpciones As DataSet
    Private strOpciones As String
    Private strNombre As String
    Private strVectorOpciones As String

    Private cnnBDSEG As SqlConnection
    Private dapAnos As SqlDataAdapter
    Private dasAnos As DataSet
    Private darTemp As SqlDataReader
    Private strAnos As String
    Private cmdAnos As SqlCommand
    Private strClaveAnos As String
    '//Version de Base de Datos
    Private dapVersion As SqlDataAdapter
    Private dasVersion As DataSet
    Private cmdVersion As SqlCommand
    Private darVersion As SqlDataReader
    Private strVersion As String
    ''' <summary>
    ''' Two declarators on one line, each typed String. Both start as Nothing: Len() on them returns
    ''' 0, but calling .Length throws until they are assigned.
    ''' </summary>
    Private strVector As String, strVectorZero As String
    ''' <summary>
    ''' Integers start at 0, so a counter used without being reset continues from its last value on
    ''' later calls.
    ''' </summary>
    Private intVer As Integer, intKont As Integer
    Private strDatos As String
    Private cmdDatos As SqlCommand


    Private intIr As Integer, intJr As Integer
    Private intSegundos As Integer
    Private strRota As String

    ''' <summary>
    ''' These flags read False until some code sets them, and they keep whatever value was set for
    ''' the life of the form.
    ''' </summary>
    Private bolExisteRegistro As Boolean
    Private bolAutorizaLicencia As Boolean
    Private bolAutorizafecha As Boolean
    Private bolErrLicPc As Boolean

    Private strClaveLicencia As String
    Private strVectorAnos As String
    Private strUsuarioSistema As String
    Private strManual As String
    ''' <summary>
    ''' Despite the str prefix, these two are typed RegistroLicencia and LicenciaTemporal, not
    ''' String.
    ''' </summary>
    Private strRegistroLicencia As RegistroLicencia
    Private strLicenciaTemporal As LicenciaTemporal
    Private strLicencia As String
    Private strLicenciaSS As String
    Private strNombreFiscalSS As String
    Private strCodigoSS As String
    Private strClaveSS As String
    Private strAutorizacionesSS As String
    Private strStatusPruebaSS As String
    Private strFechaPruebaSS As String
    Private strNumeroAutSS As String
    Private strNumeroStaSS As String

    ''' <summary>
    ''' A DataRow is a reference type, so these fields point at rows inside their tables rather than
    ''' holding copies of the values.
    ''' </summary>
    Private dr1 As DataRow
    Private dr2 As DataRow

    Private strClaveRec As String

    Private strClaveBas As String

    Private strFiltro As String, strFilRad As String

    ''' <summary>
    ''' Decimal keeps base-ten values exact, so 0.1 + 0.2 stores exactly 0.3. With Option Strict
    ''' Off, assigning a Double here converts implicitly and rounds to Decimal precision.
    ''' </summary>
    Private decPmi As Decimal, decPreVta As Decimal
    Private decPorCto1 As Decimal, decPorCto2 As Decimal

    Private decCtoRec As Decimal, decPde As Decimal
    Private decCtoBas As Decimal, decCto As Decimal
    Private decFr As Decimal, decCtoMap As Decimal
    Private decCtoMao As Decimal, decCtoEqu As Decimal
    Private decCtoDir As Decimal, decManInt As Decimal
    Private decUsoHer As Decimal, decCtoInd As Decimal
    Private decCtoUni As Decimal

    Private intJ As Integer, intI As Integer
    Private intOpc As Integer, intMaxOpc As Integer
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until ReDim or assignment. Its element type
    ''' is the classic MenuItem, which belongs with the MainMenu field below, not with the ToolStrip
    ''' items.
    ''' </summary>
    Private ctrlMenu() As MenuItem

    Private strClave As String, strClaveCnt As String
    Private intAA As Integer
    ''' <summary>
    ''' Typed Object, so any value fits. Comparisons against it are resolved at run time under
    ''' Option Strict Off.
    ''' </summary>
    Private Respuesta As Object
    ''' <summary>
    ''' Process fields keep their reference after the process they describe exits, until reassigned.
    ''' </summary>
    Private proLoc As Process
    Private strUrl As String
    Private strPathFs As String
    Private strDirSie As String
    Private strPF As String
    Private strPathWget As String, str1 As String, str2 As String
    Private strPathCalc As String
    Private strRegistro As String

    Private strServidor As String
    ''' <summary>
    ''' A typed field, not a String, like the other fields whose names start with Reg.
    ''' </summary>
    Private RegSvr As RegistroServidor

    Private bolExisteLicPc As Boolean
    Private strSelCarp As String
    Private strPathPos As String
    Private strPathTrfOpe As String
    Private strPathBdriveZBack As String
    Private strPathBdriveZBack2 As String
    Private strClaveInt As String
    Private proProc As Process
    Private intRec As Integer
    Private bolExisteRec As Boolean
    Private bolError As Boolean
    Private bolSsl As Boolean
    Private bolEmail As Boolean
    Private intK As Integer
    Private intLinea As Integer, intReg As Integer, intMax As Integer
    ''' <summary>
    ''' An undimensioned String array, Nothing until assigned, so indexing it first throws
    ''' NullReferenceException.
    ''' </summary>
    Private strSupT() As String
    Private strPathOrder As String
    Private strPluToCsv As String
    Private strOrder1 As String
    Private strNumPlu As String
    Private strNomPlu As String
    Private strNcoPlu As String
    ''' <summary>
    ''' Despite its prefix, this is a String.
    ''' </summary>
    Private staCnx As String
    Private strPath As String
    Private strVecPdv As String
    Private decPr1Plu As Decimal
    Private decPr2Plu As Decimal
    Private decPr3Plu As Decimal
    Private strSistema As String
    Private strArchivo As String
    Private strMensaje As String
    Private strArch As String, strTem As String
    Private strSftstrPdf As String
    Private strSft As String
    ''' <summary>
    ''' Typed RegistroTem despite the str prefix; RegCarpeta below is likewise typed CARPETA.
    ''' </summary>
    Private strRegTem As RegistroTem
    Private strTip2 As String
    Private strTipDat As String
    Private RegCarpeta As CARPETA
    Private strPathDocs As String, strCarpReport As String
    Private intSel As Integer
    Private strVerSO As String
    Private strLinea As String
    Private strCnx As String
    Private ExisteCarpeta As Boolean
    Private strManualSis As String
    Private strPathManOpe As String
    Private strDirUti As String
    Private claValUtiKeyDoc As claseValidaUtiKeyDoc
    Private FuncCls As EncDecMD5

    Private strNomSvr As String
    Private strPathSsDat As String
    ''' <summary>
    ''' An open reader or writer held in a field keeps its file handle until closed. A
    ''' StreamWriter's buffered text reaches the file only on Flush or Close.
    ''' </summary>
    Private objStreamReader As StreamReader
    ''' <summary>
    ''' Object fields, so members called on them bind late and a wrong member name fails only at run
    ''' time.
    ''' </summary>
    Private objDesencriptado As Object
    Private objStreamWriter As StreamWriter
    Private objEncriptado As Object
    ''' <summary>
    ''' A connection paired with its own connection string, following the same pattern as cnnBDOpe
    ''' and strcnnBDOpe.
    ''' </summary>
    Private cnnBDAut As SqlConnection
    Private strCnnBDAut As String
    Private claManUsu As claseManualUsuario
    Private claLic As claseLicenciamiento
    Private claLeerLicmacAdr As claseLeerLicMacAdr

    Private dapLic As SqlDataAdapter
    Private cmdLic As SqlCommand
    Private darLic As SqlDataReader
    Private strLic As String
    Private strAutSs As String
    Private strActSft As String
    Private strFue As String
    Private strDes As String, strDoc As String

    Private strNumEmp As String
    Private strMsgLog As String
    Private strKey As String
    Private strVerSft As String
    Private strVecEmp As String, strVecRep As String
    Private strEmail1 As String
    Private strPdf As String

    Private strPath1 As String
    Private strFecVta As String

    Private strSvrSql As String
    Private strSvrSqlCnx As String
    Private strLicOpe As String
    Private strRuta As String
    Private strFechaVta As String

    Private intEmp As Integer, intR As Integer, intRep As Integer, intSsl As Integer
    Private intMes As Integer
    Private bolInter As Boolean
    Private bolMes As Boolean
    ''' <summary>
    ''' Date fields start at Date.MinValue (January 1 of year 1), not at the current date.
    ''' </summary>
    Private datFecX As Date, datFecY As Date
    ''' <summary>
    ''' Like the other fields, these keep the last value set until a method overwrites them.
    ''' </summary>
    Private intUsr As Integer, datFecUsr As Date
    Private strLinea2 As String
    Private strSiNo As String
    Private strLicCnt As String, strLicCxp As String
    Private strSvrCnt As String, strSvrCxp As String
    Private strSis As String
    Private bolexisteUso As Boolean

#End Region

#Region " Diseñador de Windows Forms "

    '=== fin de declaración de variables.

    Friend WithEvents ManualDeactualizacionesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Friend allows any code in the same assembly to reach these controls. WithEvents lets Handles
    ''' clauses bind their events; assigning a new object to such a field detaches those handlers
    ''' from the old object and attaches them to the new one.
    ''' </summary>
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RepInsAlmacenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepInsInsumoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepAnaPorLocalizaciónToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepAnaPorAlmacenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepAnaPorClasificaciónToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RepAnaPorDíaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepAnaDiaTotalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RepAnaDiaPorLocalizaciónToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepAnaDiaPorAlmacenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepAnaDiaPorClasificaciónToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RepAnaDiaPérdidasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepAnaAnualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RepAnaAnuTotalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RepAnaAnuPorLocalizaciónToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepAnaAnuPorAlmacenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepAnaAnuPorClasificaciónToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RepAnaAnuPérdidasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RepAnálisisDeAjustesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepVentasNoConsideradasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepAltoMovimientoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepFugasYMermasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepFugTotalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RepFugPorClasificaciónToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Menu items raise Click only when Enabled is True; Visible False hides them from the menu.
    ''' </summary>
    Friend WithEvents DefinirPeriodoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InstalarVentaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AuditoríaDeInterfaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A PictureBox scales its Image according to SizeMode.
    ''' </summary>
    Friend WithEvents picAud As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' A classic MainMenu, shown only when assigned to the form's Menu property. The
    ''' ToolStripMenuItem fields above belong to a different menu API and appear only when added to
    ''' a ToolStrip or MenuStrip.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread and only while Enabled, so a slow Tick
    ''' handler freezes the window. Interval is in milliseconds.
    ''' </summary>
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    ''' <summary>
    ''' StatusBar panels are drawn only while ShowPanels is True; otherwise the bar shows its single
    ''' Text.
    ''' </summary>
    Friend WithEvents sbaPrincipal As System.Windows.Forms.StatusBar
    Friend WithEvents sbpNumeroEmpresa As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpNombreEmpresa As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpNumeroUsuario As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpNombreUsuario As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Conexion As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpServidorAutorizado As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpLicenciaPc As System.Windows.Forms.StatusBarPanel
    Friend WithEvents PicSierra As System.Windows.Forms.PictureBox
    Friend WithEvents PicLogo As System.Windows.Forms.PictureBox
    Friend WithEvents PicLogoF As System.Windows.Forms.PictureBox
    Friend WithEvents lblMsgBD As System.Windows.Forms.Label
    ''' <summary>
    ''' An ImageList holds images by index or key, and all of its images share one ImageSize.
    ''' </summary>
    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList

    ''' <summary>
    ''' Disposing this container disposes every component added to it, such as timers, tooltips and
    ''' image lists.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

#End Region

End Class
End Namespace
