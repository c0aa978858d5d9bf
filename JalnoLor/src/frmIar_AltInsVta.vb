' Holds the state of a Windows Forms form: its controls (group boxes, labels, two DataGrid grids,
' a date picker, a progress bar, a toolbar with several buttons, an image list, a tooltip, an
' error provider and a logo picture box) and a large set of private working fields. Most data
' fields come in pairs that share a suffix, a SqlDataReader and a String, with many more Decimal,
' Integer, Boolean, String and Date scratch values. All of them are instance fields, so every
' member of the form reads and writes the same values, and a value left by one call is still there
' for the next.
Imports System.IO
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared


Namespace JalnoLor
Partial Public Class frmIar_AltInsVta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' An IContainer collects components added to it, and disposing the container disposes each of
    ''' them.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls, and assigning a new object to the
    ''' field moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ErrorProv As System.Windows.Forms.ErrorProvider
    Friend WithEvents dtpFecha As System.Windows.Forms.DateTimePicker
    Friend WithEvents PBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents grdAju As System.Windows.Forms.DataGrid
    ''' <summary>
    ''' A DataGridTableStyle only applies to the grid's table whose name matches its MappingName.
    ''' Otherwise the DataGrid falls back to default columns.
    ''' </summary>
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    ''' <summary>
    ''' lblLoc is declared as a GroupBox, not a Label, so it can contain other controls.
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
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AyudaToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents InstalarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents VerificarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AuditarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PicLogo As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' A SqlDataReader is forward-only and keeps its connection busy until it is closed. Unless
    ''' multiple active result sets are enabled, another command on that connection fails while any
    ''' of these readers is still open.
    ''' </summary>
    Private darTip As SqlClient.SqlDataReader
    Private strTip As String
    Private strSum As String
    Private darIva As SqlClient.SqlDataReader
    Private strIva As String
    Private strDoc As String
    Private darDoc As SqlClient.SqlDataReader
    Private darIns As SqlClient.SqlDataReader
    Private strIns As String
    Private darOpe As SqlClient.SqlDataReader
    Private strOpe As String
    Private darOr1 As SqlClient.SqlDataReader
    Private strOr1 As String
    Private strVnc As String
    Private darVnc As SqlClient.SqlDataReader
    Private darLoc As SqlClient.SqlDataReader
    Private strLoc As String
    Private darPos As SqlClient.SqlDataReader
    Private strPos As String
    Private darIar As SqlClient.SqlDataReader
    Private strIar As String
    Private darSta As SqlClient.SqlDataReader
    Private strStaI As String
    Private darPlu As SqlClient.SqlDataReader
    Private strPlu As String
    Private darCdc As SqlClient.SqlDataReader
    Private strCdc As String
    Private darCdx As SqlClient.SqlDataReader
    Private strCdx As String
    Private strRec As String
    Private darRec As SqlClient.SqlDataReader
    Private strAnv As String
    Private darAnv As SqlClient.SqlDataReader
    Private darBas As SqlClient.SqlDataReader
    Private strBas As String
    Private darCdxPru As SqlClient.SqlDataReader
    Private strCdxPru As String
    Private darVta As SqlClient.SqlDataReader
    Private strVta As String
    Private darCta As SqlClient.SqlDataReader
    Private strCta As String
    Private darAju As SqlClient.SqlDataReader
    Private strAju As String
    Private strCua As String
    Private strInsRec As String
    Private darInsRec As SqlClient.SqlDataReader
    Private strInsBas As String
    Private darInsBas As SqlClient.SqlDataReader
    Private strInsC As String
    Private darInsC As SqlClient.SqlDataReader

    Private strDatos As String
    ''' <summary>
    ''' In VB each name in a list ending in one As clause gets that type, so all three are Boolean
    ''' and start as False.
    ''' </summary>
    Private bolError, bolExisteLoc, bolExisteSta As Boolean
    Private strTemporal, strI, strTit As String
    ''' <summary>
    ''' All four are Integer and start at 0 until assigned.
    ''' </summary>
    Private intMax, intP, intPR, intPM As Integer
    Private strMensaje As String
    Private strLinea, strFolioDe, strFolioA, strFolioSt As String
    Private intLinea, intReg As Integer

    ''' <summary>
    ''' The underscore continues the declaration, so every name through decCancela is Decimal.
    ''' Decimal keeps base-10 values such as 0.1 exact, and each starts at 0D.
    ''' </summary>
    Private decSubtotal, decTotal, decIva, decTotalIva, decPagos, _
    decAbierto, decSubtotalx, decTotalx, decCambio, decPropina, decCancela As Decimal

    ''' <summary>
    ''' These arrays have no size, so each is Nothing until it is assigned or given bounds with
    ''' ReDim. Indexing one before that throws a NullReferenceException.
    ''' </summary>
    Private decTip(), decTotalLoc(), decTotalHor(), _
            decTotalPago(), decTotalSup(), decSupP() As Decimal

    ''' <summary>
    ''' These three Decimal fields start at 0D.
    ''' </summary>
    Private decTem, decTem2, decTem3 As Decimal

    Private intLoc, intHor, intTotClientes, intClientes, intTotCuentas, _
    intTotPlus As Integer

    Private strFechag, strFechaBk, strB10, strB40 As String
    Private decB10, decP1, decP2, decP3, decP4 As Decimal

    ''' <summary>
    ''' These four Integer fields start at 0.
    ''' </summary>
    Private intI, intK, intJ, intR As Integer


    Private strZip As String

    Private strPF, strPathWget As String
    Private intMensaje As Integer

    ''' <summary>
    ''' Respuesta is typed Object, so any value stored in it is boxed, and member access on it is
    ''' late-bound.
    ''' </summary>
    Private Respuesta As Object

    Private strNumPlu, strNomPlu, strNcoPlu, strLocal, strTPos, _
    strFecVta, strCve, strClave, strClaveRec, strClaveIns, _
    strCveInsC, strPrm, strFiltro, strUpcAlt, strUpcAnt, _
    strNumAlm, strClaveBas, strClavePos, strClaveLoc, _
    strClaveAlm As String

    Private decPr1Plu, decPr2Plu, decPr3Plu, decTotVta, _
    decTotPlu, decSubPlu, decSubVta, decPor As Decimal

    Private decPreUni, decCan, decVta, decCtoMap, _
    decCtoMao, decCtoEqu, decCtoDir, decCtoInd, _
    decCtoUni, decUsoHer, decManInt, decTotPlus, decTotImp, _
    decTotCto, decPmi, decPreVta, decPorCto1, decPorCto2, _
    decCtoRec, decPde, decCto, decCtoBas, decSubImp, decPlus, _
    decTotDif, decTotPor, decFr, decCanRec, decCanBas, _
    decPorDsp, decCanIns, decUnitIns, decCanA, decFar, _
    decCtoVta, decDif, decVnc, decPnc, decAju, DecNaj, _
    decTotIva, decCor, decImp, decPorCor, decPorPlu, _
    decAjuSiva, decCtoAju, decTotCtoAju, decTot, decTotMnu, _
    decNet, decIvaVnc, decPlu, decMnu, decPer, decCtoUpc As Decimal

    Private intKB As Integer


    Private bolExistePlu, bolExisteIar, bolExisteRec, bolExisteIns, _
    bolExisteAju, bolExisteAnv, bolExisteUpc, bolExistePos As Boolean

    ''' <summary>
    ''' A Date field starts as Date.MinValue, not Nothing, so "not yet set" cannot be told apart
    ''' from a real minimum date.
    ''' </summary>
    Private datFecVta As Date

    ''' <summary>
    ''' These DataRow fields stay Nothing until assigned, and reading a column through one before
    ''' then throws.
    ''' </summary>
    Private dr1, dr2, dr3, dr4, dr5 As DataRow
    Private strFue As String
    Private strDes As String
    Private str1 As String
    Private str2 As String
    Private strPath As String

    Private strUpc, strCveIns, strStaUpc, strCveUpc, strCveAnv, _
    strNumPluX, strComent, strHora, strSta, strCveCta, strPtr, _
    strAlm, strClaveAnv, strLinea2, strTxt, strTp1, strTp2, _
    strDesc, strUco, strTabIvaUpc, _
    strNumSuc, strNomSuc As String

    Private decPorRea, decPorIde, decPveVta, decPveIde, decPerdida, _
            decPco, decPorIvaUpc, decIvaAnt, decPorIva, decSubIva, _
            decToTotVta, decImpX, decAjuPlu, decIvaCta, decCorTot, _
            decAjuAnt, decAjuTot, decAjuAntTot As Decimal

    Private intStaTxt As Integer


    Private decSubVtaIva, decAjuVtaIva, decTotCta, decAjuTotPlu, _
            decVtaNet, decTotVtaPlu, decCorCta As Decimal

    Private decVal, decVtaA, decCtoA, decPorA, decVtaB, decCtoB, _
    decPorB, decVtaAA, decCtoAA, decPorAA, decVtaBA, decCtoBA, _
    decPorBA, decAjuAB, decCtoAB, decIva2, decSum, decPorc As Decimal


    Private strSistema, strTem, strArch, strRcd, strlin, strImp, _
    strPathDocs As String

    ''' <summary>
    ''' A BinaryReader over a FileStream closes that stream by default when the reader is closed or
    ''' disposed. As fields, all three stay open between calls until something closes them, which
    ''' keeps the file handle locked.
    ''' </summary>
    Private stmRuta As Stream
    Private fs As FileStream
    Private br As BinaryReader

    Private intKont As Integer
    Private intSubPlu As Integer

    Private datFec As Date

    ''' <summary>
    ''' All three are Boolean and start as False.
    ''' </summary>
    Private bolExisteDoc, bolExistePluK, bolErrorF As Boolean

    Private StrQueFile As String

    ''' <summary>
    ''' Every name in this list is Decimal and starts at 0D.
    ''' </summary>
    Private decN, decT, decCto1, decCto2, decPluTot, decPluVnc, decPluDif As Decimal

End Class
End Namespace
