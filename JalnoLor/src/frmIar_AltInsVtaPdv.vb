' Declares the state of a Windows Forms form that imports OLE DB, ODBC, ADO.NET data and Crystal
' Reports types. For each data area it pairs a SqlDataReader field with a String field, and it
' adds a large set of counters, flags, Decimal amounts, strings, file-stream fields and the
' WithEvents controls of its interface. All of these are instance fields, so every method of the
' form shares the same values. A value left by one operation is still there when the next one
' starts unless it is reset. A reader holds a forward-only cursor that keeps its connection busy
' until it is closed.
Imports System.Data.OleDb
Imports System.Data
Imports System.Data.Odbc
Imports CrystalDecisions.CrystalReports.Engine
Namespace JalnoLor
Partial Public Class frmIar_AltInsVtaPdv
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Designer container; disposing it disposes every component that was added to it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    '*** Exhibe logotipo del sistema

    '*** Declaracion de DataAdapters, DataSets y DataViews
    '***INI ADO
    '*** Conexiones
    '*** Tipos de Pago
    Private darTip As System.Data.SqlClient.SqlDataReader
    ''' <summary>
    ''' The reader/string pairs below live as fields rather than locals, so a reader stays open
    ''' across method calls until it is explicitly closed. A connection without multiple active
    ''' result sets rejects a second open reader.
    ''' </summary>
    Private strTip As String
    '*** Parametros
    Private darPrm As System.Data.SqlClient.SqlDataReader
    ''' <summary>
    ''' Separate from the strPrm field declared further down; the two names are not interchangeable.
    ''' </summary>
    Private strPrm2 As String
    '*** Resumen de Venta
    Private strSum As String
    '*** IVA
    Private darIva As System.Data.SqlClient.SqlDataReader
    Private strIva As String
    '*** Tipos de Documento
    Private strDoc As String
    Private darDoc As System.Data.SqlClient.SqlDataReader
    '*** INS
    Private darIns As System.Data.SqlClient.SqlDataReader
    Private strIns As String
    '*** Operador
    Private darOpe As System.Data.SqlClient.SqlDataReader
    Private strOpe As String
    '*** OR1
    Private darOr1 As System.Data.SqlClient.SqlDataReader
    Private strOr1 As String
    '*** VNC
    Private strVnc As String
    Private darVnc As System.Data.SqlClient.SqlDataReader
    '*** Locales de la Cadena
    Private darLoc As System.Data.SqlClient.SqlDataReader
    Private strLoc As String
    '*** PDV's del Local
    Private darPos As System.Data.SqlClient.SqlDataReader
    Private strPos As String
    '*** pdv
    Private darPdv As System.Data.SqlClient.SqlDataReader
    Private strPdv As String
    '*** UPC
    Private darIar As System.Data.SqlClient.SqlDataReader
    Private strIar As String
    '***Status
    Private darSta As System.Data.SqlClient.SqlDataReader
    Private strStaI As String
    '*** PLU
    Private darPlu As System.Data.SqlClient.SqlDataReader
    Private strPlu As String
    '*** CDC
    Private darCdc As System.Data.SqlClient.SqlDataReader
    Private strCdc As String
    '*** CDX
    Private darCdx As System.Data.SqlClient.SqlDataReader
    Private strCdx As String
    '*** REC
    Private strRec As String
    Private darRec As System.Data.SqlClient.SqlDataReader
    '*** ANV
    Private strAnv As String
    Private darAnv As System.Data.SqlClient.SqlDataReader
    '*** BAS
    Private darBas As System.Data.SqlClient.SqlDataReader
    Private strBas As String
    '*** Cadexpru
    Private darCdxPru As System.Data.SqlClient.SqlDataReader
    Private strCdxPru As String
    '*** Ventas
    Private darVta As System.Data.SqlClient.SqlDataReader
    Private strVta As String
    '*** Cuenta 
    Private darCta As System.Data.SqlClient.SqlDataReader
    Private strCta As String
    '*** Recibos de pago
    Private darPag As System.Data.SqlClient.SqlDataReader
    Private strPag As String
    '*** Ajustes
    Private darAju As System.Data.SqlClient.SqlDataReader
    Private strAju As String
    '*** Datos Cajas
    Private strCua As String
    '*** Costeo Pasos de proceso físicos...
    'Recibo
    Private strInsRec As String
    Private darInsRec As System.Data.SqlClient.SqlDataReader
    'Realización
    Private strInsBas As String
    Private darInsBas As System.Data.SqlClient.SqlDataReader
    ''' <summary>
    ''' This reader/string pair has no section comment, unlike the others.
    ''' </summary>
    Private strInsC As String
    Private darInsC As System.Data.SqlClient.SqlDataReader
    ' Datos
    Private strDatos As String
    '***FIN ADO
    ''' <summary>
    ''' In a Dim with several As clauses, each name takes the type of the next As. Here bolError,
    ''' bolExisteLoc and bolExisteSta are Boolean, and strTemporal, strI and strTit are String.
    ''' </summary>
    Dim bolError, bolExisteLoc, bolExisteSta As Boolean, strTemporal, strI, strTit As String
    ''' <summary>
    ''' Dim at class level declares Private instance fields. Numeric fields start at zero and String
    ''' fields start at Nothing until assigned.
    ''' </summary>
    Dim intMax As Integer
    Dim intP As Integer
    Dim intPR As Integer
    Dim intPM As Integer
    Dim strMensaje As String
    Dim strLinea As String
    Dim strFolioDe As String
    Dim strFolioA As String
    Dim strFolioSt As String
    ''' <summary>
    ''' The single As clause types both intLinea and intReg as Integer.
    ''' </summary>
    Dim intLinea, intReg As Integer
    ''' <summary>
    ''' Every name up to the trailing As is Decimal, so money sums use exact base-10 arithmetic.
    ''' Adding 0.1 ten times gives exactly 1.0, which Double would not.
    ''' </summary>
    Dim decSubtotal, decTotal, decIva, decTotalIva, decPagos, decAbierto, decSubtotalx, decTotalx, decCambio, decPropina, decCancela As Decimal
    Dim decTem As Decimal
    Dim decTem2 As Decimal
    Dim decTem3 As Decimal
    Dim intLoc As Integer
    Dim intHor As Integer
    Dim intTotClientes As Integer
    Dim intClientes As Integer
    Dim intTotCuentas As Integer
    Dim intTotPlus As Integer
    Dim strFechag As String
    Dim strFechaBk As String
    Dim strB10 As String
    Dim strB40 As String
    Dim decB10 As Decimal
    Dim decP1 As Decimal
    Dim decP2 As Decimal
    Dim decP3 As Decimal
    Dim decP4 As Decimal
    Dim intI As Integer
    Dim intK As Integer
    Dim intJ As Integer
    Dim intR As Integer
    Dim strZip As String
    Dim strPF As String
    Dim strPathWget As String
    Dim intMensaje As Integer
    ''' <summary>
    ''' Typed Object, so any value can be stored here, and member calls on it bind late at run time.
    ''' </summary>
    Dim Respuesta As Object
    Dim strNumPlu As String
    Dim strNomPlu As String
    Dim strNcoPlu As String
    Dim strLocal As String
    Dim strTPos As String
    Dim strFecVta As String
    Dim strCve As String
    Dim strClave As String
    Dim strClaveRec As String
    Dim strClaveIns As String
    Dim strCveInsC As String
    Dim strPrm As String
    Dim strFiltro As String
    Dim strUpcAlt As String
    Dim strUpcAnt As String
    Dim strNumAlm As String
    Dim strClaveBas As String
    Dim strClavePos As String
    Dim strClaveLoc As String
    Dim strClaveAlm As String
    ''' <summary>
    ''' One trailing As clause makes all of these Decimal. A single slip of the As would change the
    ''' type of every earlier name in the list.
    ''' </summary>
    Dim decPr1Plu, decPr2Plu, decPr3Plu, decTotVta, decTotPlu, decSubPlu, decSubVta, decPor, decPreUni, decCan, decVta, decCtoMap, decCtoMao, decCtoEqu, decCtoDir, decCtoInd, decCtoUni, decUsoHer, decManInt, decTotPlus, decTotImp, decTotCto, decPmi, decPreVta, decPorCto1, decPorCto2, decCtoRec, decPde, decCto, decCtoBas, decSubImp, decPlus As Decimal
    Dim decTotDif, decTotPor, decFr, decCanRec, decCanBas, decPorDsp, decCanIns, decUnitIns, decCanA, decFar, decCtoVta As Decimal
    Dim decDif, decVnc, decPnc, decAju, DecNaj, decTotIva, decCor, decImp, decPorCor, decPorPlu, decAjuSiva, decCtoAju, decTotCtoAju, decTot, decTotMnu, decNet, decIvaVnc, decPlu, decMnu, decPer, decCtoUpc As Decimal
    ''' <summary>
    ''' intKB and intDia take the first As and are Integer; every name after it up to the second As
    ''' is Boolean and starts as False.
    ''' </summary>
    Dim intKB, intDia As Integer, bolExistePlu, bolExisteIar, bolExisteRec, bolExisteIns, bolExisteAju, bolExisteAnv, bolExisteUpc, bolExistePos, bolExisteArch As Boolean
    ''' <summary>
    ''' A Date field that is never assigned holds Date.MinValue, not the current date.
    ''' </summary>
    Dim datFecVta As Date
    ''' <summary>
    ''' DataRow fields start as Nothing, so reading a column through them before assignment throws
    ''' NullReferenceException.
    ''' </summary>
    Dim dr1 As DataRow
    Dim dr2 As DataRow
    Dim dr3 As DataRow
    Dim dr4 As DataRow
    Dim dr5 As DataRow
    Dim strFue As String
    Dim strDes As String
    Dim str1 As String
    Dim str2 As String
    Dim strPath As String
    Dim strUpc As String
    Dim strCveIns As String
    Dim strStaUpc As String
    Dim strCveUpc As String
    Dim strCveAnv As String
    Dim strNumPluX As String
    Dim strComent As String
    Dim strHora As String
    Dim strSta As String
    Dim strCveCta As String
    Dim strPtr As String
    Dim strAlm As String
    Dim strClaveAnv As String
    Dim strLinea2 As String
    Dim strTxt As String
    Dim strTp1 As String
    Dim strTp2 As String
    Dim strDesc As String
    Dim strUco As String
    Dim strTabIvaUpc As String
    Dim strNumSuc As String
    Dim strNomSuc As String
    Dim decPorRea, decPorIde, decPveVta, decPveIde, decPerdida, decPco, decPorIvaUpc, decIvaAnt, decPorIva, decSubIva, decToTotVta, decImpX, decAjuPlu, decIvaCta, decCorTot As Decimal
    ''' <summary>
    ''' Three As clauses split this line: the first three names are Decimal, intStaTxt is Integer,
    ''' and the remaining names are Decimal.
    ''' </summary>
    Dim decAjuAnt, decAjuTot, decAjuAntTot As Decimal, intStaTxt As Integer, decSubVtaIva, decAjuVtaIva, decTotCta, decAjuTotPlu, decVtaNet, decTotVtaPlu, decCorCta As Decimal
    ''' <summary>
    ''' Both As clauses are Decimal, so every name on this line is Decimal.
    ''' </summary>
    Dim decVal, decVtaA, decCtoA, decPorA, decVtaB, decCtoB, decPorB, decVtaAA, decCtoAA, decPorAA, decVtaBA, decCtoBA, decPorBA As Decimal, decAjuAB, decCtoAB, decIva2, decSum, decPorc As Decimal
    Dim strSistema As String
    Dim strTem As String
    Dim strArch As String
    Dim strRcd As String
    Dim strlin As String
    Dim strImp As String
    ''' <summary>
    ''' Stream fields outlive any single method. An open file stays locked until the stream is
    ''' closed.
    ''' </summary>
    Dim stmRuta As System.IO.Stream
    Dim fs As System.IO.FileStream
    ''' <summary>
    ''' A BinaryReader built over a stream closes that stream when it is disposed, so fs and br
    ''' share one lifetime.
    ''' </summary>
    Dim br As System.IO.BinaryReader
    ''' <summary>
    ''' intKont and intSubPlu are Integer, datFec is Date, and the four names after it are Boolean.
    ''' </summary>
    Dim intKont, intSubPlu As Integer, datFec As Date, bolExisteDoc, bolExistePluK, bolErrorF, bolSku As Boolean
    Dim StrQueFile As String
    Dim decN, decT, decCto1, decCto2, decPluTot, decPluVnc, decPluDif, decDsc As Decimal
    Dim decSubCalc, decIvaCalc, decDscCalc As Decimal
    ''' <summary>
    ''' All eleven names are String, typed by the one As clause at the end.
    ''' </summary>
    Dim strAaaammdd, strMsgLog, strConecBd, strDesconecBD, strCnnBd, strCnnBDm, strArchPdv, strMod, strTipX, strNumSku, strClavePlu As String
    Dim strVecPlu, strNolPlu, strNoc As String
    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls. Assigning a new object to a field
    ''' moves its handlers from the old object to the new one.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ErrorProv As System.Windows.Forms.ErrorProvider
    Friend WithEvents dtpFecha As System.Windows.Forms.DateTimePicker
    Friend WithEvents PBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents grdAju As System.Windows.Forms.DataGrid
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    ''' <summary>
    ''' Declared as a GroupBox despite its label-style name, so it acts as a container for other
    ''' controls, not as text.
    ''' </summary>
    Friend WithEvents lblLoc As System.Windows.Forms.GroupBox
    Friend WithEvents lblUrl As System.Windows.Forms.Label
    Friend WithEvents lblNumLoc As System.Windows.Forms.Label
    Friend WithEvents lblNombreLoc As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnLoc As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblUltfec As System.Windows.Forms.Label
    Friend WithEvents lblUltNom As System.Windows.Forms.Label
    Friend WithEvents lblUltNum As System.Windows.Forms.Label
    Friend WithEvents grdCdx As System.Windows.Forms.DataGrid
    ''' <summary>
    ''' CheckBox state is a Boolean Checked property that starts False unless set elsewhere.
    ''' </summary>
    Friend WithEvents chkVtaHoy As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' ToolStrip buttons raise Click events handled through the WithEvents fields that follow; the
    ''' separators only group them visually.
    ''' </summary>
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AyudaToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents InstalarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents VerificarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AuditarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' A PictureBox holding an image; it raises no data events and only displays.
    ''' </summary>
    Friend WithEvents PicLogo As System.Windows.Forms.PictureBox
End Class
End Namespace
