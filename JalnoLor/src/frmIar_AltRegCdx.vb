Imports System.Data.SqlClient
Imports System.io
Imports System.Math
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Namespace JalnoLor
Partial Public Class frmIar_AltRegCdx
    Inherits System.Windows.Forms.Form

#Region " Código generado por el Diseñador de Windows Forms "

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ErrorProv As System.Windows.Forms.ErrorProvider
    Friend WithEvents PBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents lblLoc As System.Windows.Forms.GroupBox
    Friend WithEvents lblUrl As System.Windows.Forms.Label
    Friend WithEvents lblNumLoc As System.Windows.Forms.Label
    Friend WithEvents lblNombreLoc As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Hidden at start; its red text about the inactive accounting interface shows only once
    ''' something sets Visible.
    ''' </summary>
    Friend WithEvents lblMsgBD As System.Windows.Forms.Label
    Friend WithEvents grdCdx2 As System.Windows.Forms.DataGrid
    Friend WithEvents PicLogo As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AyudaToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RegistrarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents panCnt As System.Windows.Forms.Panel
    Friend WithEvents lblBDCnt As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblFecVta As System.Windows.Forms.Label

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIar_AltRegCdx))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.PBar1 = New System.Windows.Forms.ProgressBar
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblFecVta = New System.Windows.Forms.Label
        Me.lblLoc = New System.Windows.Forms.GroupBox
        Me.lblUrl = New System.Windows.Forms.Label
        Me.lblNumLoc = New System.Windows.Forms.Label
        Me.lblNombreLoc = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblMsgBD = New System.Windows.Forms.Label
        Me.grdCdx2 = New System.Windows.Forms.DataGrid
        Me.lblBDCnt = New System.Windows.Forms.Label
        Me.ErrorProv = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PicLogo = New System.Windows.Forms.PictureBox
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.AyudaToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.RegistrarToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.panCnt = New System.Windows.Forms.Panel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblLoc.SuspendLayout()
        CType(Me.grdCdx2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.panCnt.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        '
        'PBar1
        '
        Me.PBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PBar1.Location = New System.Drawing.Point(0, 247)
        Me.PBar1.Name = "PBar1"
        Me.PBar1.Size = New System.Drawing.Size(363, 16)
        Me.PBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.PBar1.TabIndex = 44
        Me.ToolTip1.SetToolTip(Me.PBar1, "Avance")
        Me.PBar1.Visible = False
        '
        'lblFecVta
        '
        Me.lblFecVta.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFecVta.ForeColor = System.Drawing.Color.Blue
        Me.lblFecVta.Location = New System.Drawing.Point(7, 32)
        Me.lblFecVta.Name = "lblFecVta"
        Me.lblFecVta.Size = New System.Drawing.Size(128, 24)
        Me.lblFecVta.TabIndex = 119
        Me.lblFecVta.Text = "28-Feb-2025"
        Me.ToolTip1.SetToolTip(Me.lblFecVta, "Fecha de Venta a registrar")
        '
        'lblLoc
        '
        Me.lblLoc.Controls.Add(Me.lblUrl)
        Me.lblLoc.Controls.Add(Me.lblNumLoc)
        Me.lblLoc.Controls.Add(Me.lblNombreLoc)
        Me.lblLoc.Controls.Add(Me.Label6)
        Me.lblLoc.Controls.Add(Me.Label7)
        Me.lblLoc.Controls.Add(Me.Label8)
        Me.lblLoc.Location = New System.Drawing.Point(8, 47)
        Me.lblLoc.Name = "lblLoc"
        Me.lblLoc.Size = New System.Drawing.Size(347, 88)
        Me.lblLoc.TabIndex = 142
        Me.lblLoc.TabStop = False
        Me.ToolTip1.SetToolTip(Me.lblLoc, "Se utiliza para instalar ventas en multiempresas")
        '
        'lblUrl
        '
        Me.lblUrl.ForeColor = System.Drawing.Color.DimGray
        Me.lblUrl.Location = New System.Drawing.Point(40, 49)
        Me.lblUrl.Name = "lblUrl"
        Me.lblUrl.Size = New System.Drawing.Size(296, 20)
        Me.lblUrl.TabIndex = 36
        Me.lblUrl.Text = "UR"
        Me.lblUrl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblUrl, "Dirección URL de la localización")
        '
        'lblNumLoc
        '
        Me.lblNumLoc.Location = New System.Drawing.Point(8, 29)
        Me.lblNumLoc.Name = "lblNumLoc"
        Me.lblNumLoc.Size = New System.Drawing.Size(32, 20)
        Me.lblNumLoc.TabIndex = 35
        Me.lblNumLoc.Text = "1"
        Me.lblNumLoc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblNumLoc, "Número de localización asignada.")
        '
        'lblNombreLoc
        '
        Me.lblNombreLoc.ForeColor = System.Drawing.Color.DimGray
        Me.lblNombreLoc.Location = New System.Drawing.Point(40, 29)
        Me.lblNombreLoc.Name = "lblNombreLoc"
        Me.lblNombreLoc.Size = New System.Drawing.Size(296, 20)
        Me.lblNombreLoc.TabIndex = 4
        Me.lblNombreLoc.Text = "LOCA"
        Me.lblNombreLoc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblNombreLoc, "Nombre de la localización asignada.")
        '
        'Label6
        '
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(40, 69)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(224, 16)
        Me.Label6.TabIndex = 41
        Me.Label6.Text = "http://xxxxxxxxxxxxxxxxxx.no-ip.org:nnnn"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(40, 13)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(296, 16)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Localización"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 13)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 16)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Num"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(7, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Fecha de Venta"
        Me.ToolTip1.SetToolTip(Me.Label1, "Fecha de Venta")
        '
        'lblMsgBD
        '
        Me.lblMsgBD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMsgBD.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsgBD.ForeColor = System.Drawing.Color.Red
        Me.lblMsgBD.Location = New System.Drawing.Point(88, 221)
        Me.lblMsgBD.Name = "lblMsgBD"
        Me.lblMsgBD.Size = New System.Drawing.Size(168, 26)
        Me.lblMsgBD.TabIndex = 144
        Me.lblMsgBD.Text = "Interfase a Contabilidad inactivada.  BDCnt_000999_2008 sin conexión."
        Me.ToolTip1.SetToolTip(Me.lblMsgBD, "Interfase a Contabilidad inactivada.")
        Me.lblMsgBD.Visible = False
        '
        'grdCdx2
        '
        Me.grdCdx2.AllowSorting = False
        Me.grdCdx2.CaptionBackColor = System.Drawing.Color.Orange
        Me.grdCdx2.CaptionForeColor = System.Drawing.Color.White
        Me.grdCdx2.CaptionText = "Aplicación   Contable"
        Me.grdCdx2.DataMember = ""
        Me.grdCdx2.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdCdx2.Location = New System.Drawing.Point(70, 231)
        Me.grdCdx2.Name = "grdCdx2"
        Me.grdCdx2.ReadOnly = True
        Me.grdCdx2.Size = New System.Drawing.Size(16, 16)
        Me.grdCdx2.TabIndex = 145
        Me.grdCdx2.TabStop = False
        Me.ToolTip1.SetToolTip(Me.grdCdx2, "Aplicación contable")
        Me.grdCdx2.Visible = False
        '
        'lblBDCnt
        '
        Me.lblBDCnt.Location = New System.Drawing.Point(1, 3)
        Me.lblBDCnt.Name = "lblBDCnt"
        Me.lblBDCnt.Size = New System.Drawing.Size(46, 16)
        Me.lblBDCnt.TabIndex = 45
        Me.lblBDCnt.Text = "BDCnt"
        Me.lblBDCnt.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblBDCnt, "Base de datos de contabilidad")
        '
        'ErrorProv
        '
        Me.ErrorProv.ContainerControl = Me
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lblFecVta)
        Me.GroupBox1.Location = New System.Drawing.Point(117, 141)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(141, 66)
        Me.GroupBox1.TabIndex = 143
        Me.GroupBox1.TabStop = False
        '
        'PicLogo
        '
        Me.PicLogo.Image = CType(resources.GetObject("PicLogo.Image"), System.Drawing.Image)
        Me.PicLogo.Location = New System.Drawing.Point(12, 225)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(52, 22)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLogo.TabIndex = 156
        Me.PicLogo.TabStop = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(22, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.AyudaToolStripButton, Me.RegistrarToolStripButton, Me.ToolStripSeparator3})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(363, 44)
        Me.ToolStrip1.TabIndex = 157
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 44)
        '
        'AyudaToolStripButton
        '
        Me.AyudaToolStripButton.Image = CType(resources.GetObject("AyudaToolStripButton.Image"), System.Drawing.Image)
        Me.AyudaToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AyudaToolStripButton.Name = "AyudaToolStripButton"
        Me.AyudaToolStripButton.Size = New System.Drawing.Size(45, 41)
        Me.AyudaToolStripButton.Text = "&Ayuda"
        Me.AyudaToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.AyudaToolStripButton.ToolTipText = "Información acerca de este proceso"
        '
        'RegistrarToolStripButton
        '
        Me.RegistrarToolStripButton.Image = CType(resources.GetObject("RegistrarToolStripButton.Image"), System.Drawing.Image)
        Me.RegistrarToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RegistrarToolStripButton.Name = "RegistrarToolStripButton"
        Me.RegistrarToolStripButton.Size = New System.Drawing.Size(57, 41)
        Me.RegistrarToolStripButton.Text = "&Registrar"
        Me.RegistrarToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RegistrarToolStripButton.ToolTipText = "Registrar en cardex"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 44)
        '
        'panCnt
        '
        Me.panCnt.Controls.Add(Me.lblBDCnt)
        Me.panCnt.Controls.Add(Me.PictureBox1)
        Me.panCnt.Location = New System.Drawing.Point(307, 202)
        Me.panCnt.Name = "panCnt"
        Me.panCnt.Size = New System.Drawing.Size(48, 45)
        Me.panCnt.TabIndex = 158
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 19)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 44
        Me.PictureBox1.TabStop = False
        '
        'frmIar_AltRegCdx
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(363, 263)
        Me.Controls.Add(Me.panCnt)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.PicLogo)
        Me.Controls.Add(Me.grdCdx2)
        Me.Controls.Add(Me.lblMsgBD)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PBar1)
        Me.Controls.Add(Me.lblLoc)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_AltRegCdx"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "interfase Pdv - Registrar en cardex"
        Me.ToolTip1.SetToolTip(Me, "Avance")
        Me.lblLoc.ResumeLayout(False)
        CType(Me.grdCdx2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.panCnt.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Only the designer container is released here; ImageList1, ToolTip1 and ErrorProv were
    ''' created with Me.components, so they go with it.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "Declaraciones"

    ''' <summary>
    ''' Created with the form but given a connection string only in Load, and only when a branch
    ''' number was read; Load opens, uses and disposes it in one pass.
    ''' </summary>
    Private cnnBDOpeIva As New SqlConnection
    Private decIva As Decimal
    Private strPF As String
    Private strPathWget As String
    ''' <summary>
    ''' Held as Object and compared with vbYes after the replace prompt in Load.
    ''' </summary>
    Private Respuesta As Object
    ''' <summary>
    ''' Read after Leer_Doc to decide whether a manual run must ask before replacing an existing
    ''' record.
    ''' </summary>
    Private bolExisteDoc As Boolean
    Private datFecVta As Date
    Private strNomCli As String
    Private strTabIva As String
    Private strFec As String
    Private strTpol As String
    Private strCveCli As String
    Private strClavePol As String
    Private strNumSuc As String
    Private strNomSuc As String

    Private strUrlSuc As String
    Private strVecSupSuc As String
    Private strIvaSuc As String
    Private decIvaSuc As Decimal
    Private strDescPol As String

    Private strMesOpe As String
    Private strMsgLog As String
    ''' <summary>
    ''' VB gives the upper bound, so this array holds eleven slots, 0 to 10.
    ''' </summary>
    Private MsgErr(10) As String
#End Region
    ''' <summary>
    ''' Runs the whole flow on load. It builds the helper path, reads the sale date and branch,
    ''' calls Leer_Iva on the operations connection, connects to accounting, and builds the month
    ''' and date keys. It then checks whether the document exists and, by mMet, either leaves the
    ''' form open for the user (0) or processes at once and closes (1).
    ''' </summary>
    Private Sub frmCnt_ManCarVta_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Msg_Error()
        ' AMD64 means a 64-bit process, where the utility sits under the 32-bit Program Files
        ' folder; otherwise the plain programfiles folder is used.
        strPF = Environment.GetEnvironmentVariable("processor_architecture")
        If strPF = "AMD64" Then
            strPF = Environment.GetEnvironmentVariable("programfiles(x86)")
        Else
            strPF = Environment.GetEnvironmentVariable("programfiles")
        End If
        ' Only the folder prefix depends on the architecture; the rest of the helper path is
        ' fixed, and Verifica_Carpeta runs right after it is set.
        strPathWget = strPF & "\Utilerias SIERRA\Utilerias de Base de Datos SQL\TrfHtp.exe"
        Verifica_Carpeta()

        ' These fields are cleared before Leer_FechaVta2, so only that call can make strNumSuc
        ' non-empty for the test below.
        strNumSuc = "" : strNomSuc = "" : strUrlSuc = ""
        ' Reset the branch fields before reading them; the default flag vector is eight zeros,
        ' "00000000".
        strVecSupSuc = StrDup(8, "0") : strIvaSuc = "0" : decIvaSuc = 0

        Leer_FechaVta2()
        ' An empty branch number stops manual mode with a warning, but batch mode only logs it and
        ' goes on.
        If strNumSuc <> "" Then
            Leer_Loc()
            lblNumLoc.Text = strNumSuc
            lblNombreLoc.Text = strNomSuc
            lblUrl.Text = strUrlSuc
            lblFecVta.Text = datFecVta.ToShortDateString
            strCveCli = modCveCli
            strNomCli = "Venta del Dia"
            ' Mid is 1-based, so this takes the second character of modVecFac as the tax table.
            strTabIva = Mid(modVecFac, 2, 1)
            cnnBDOpeIva.ConnectionString = modstrcnnBDOpe
            ' Opened just before Leer_Iva, which is the only call made while it is open.
            cnnBDOpeIva.Open()
            Leer_Iva()
            ' The connection is only needed to read the tax, so it is closed and disposed at once.
            cnnBDOpeIva.Close() : cnnBDOpeIva.Dispose()
            decIva = 0
            strClavePol = ""
        Else
            ' Any mMet other than 0 or 1 neither warns nor logs and carries on with the rest of
            ' Load.
            Select Case mMet
                Case 0
                    Beep()
                    MessageBox.Show("Primero debe instalar la venta.", "No Autorizado....",
                              MessageBoxButtons.OK)
                    ' Exit Sub is needed because Close does not stop this handler; without it the
                    ' accounting and document steps would still run.
                    Me.Close()
                    Exit Sub
                Case 1
                    strMsgLog = "No localizó el archivo ss.dat"
                    Grabar_ErrLog()
            End Select
        End If
        ' Runs in both branches, so batch mode reaches accounting even when no branch number was
        ' read.
        Conexion_a_Contabilidad()

        ' Pad the month to two digits, e.g. month 3 gives "03" and month 11 gives "11".
        strMesOpe = StrDup(2 - Len(datFecVta.Month.ToString), "0") & datFecVta.Month.ToString.Trim
        ' Datos para grabar en contabilidad.
        '----------------------------------
        strTpol = "SA" : strDescPol = "POLIZA DE SALIDAS DE ALMACEN"
        ' The date is parsed back from the label, e.g. 28-Feb-2025 gives "20250228", so the label
        ' must hold a date that CDate can read.
        strFec = Format(CDate(lblFecVta.Text), "yyyyMMdd")
        '----------------------------------
        '..Verifica existencia del documento
        Leer_Doc()
        ' When no record exists, both modes go straight on without asking.
        If bolExisteDoc Then
            ' In batch mode an existing record is replaced without asking.
            Select Case mMet
                Case 1 ' Carga de archivo
                Case 0 ' operación manul
                    ' The default button is No, so pressing Enter does not replace the recorded
                    ' date.
                    Respuesta = MessageBox.Show("La fecha de venta " & lblFecVta.Text _
                          & vbCr & "Loc: " & lblNumLoc.Text & " " & lblNombreLoc.Text.Trim _
                          & vbCr & "ya fué registrada en inventarios." _
                          & vbCr & "Desea volver a registrarla ?." + vbCr _
                          & vbCr & "Nota: Se sustituye, no se duplica",
                          "Aviso!", MessageBoxButtons.YesNo,
                          MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                    ' Any answer but Yes leaves Load here, so the form stays open without the
                    ' resize, centring and logo steps below.
                    If Respuesta <> vbYes Then
                        Exit Sub
                    End If
            End Select
        End If
        ' Manual mode does nothing at this point; the form stays open for the user to act.
        Select Case mMet
            Case 0 ' Manual
            Case 1 ' Carga de archivo
                ' Batch mode processes at once and closes the form, so it skips the resize and
                ' logo steps below.
                Iniciar_Proceso()
                Me.Close()
        End Select

        ' Reached in manual mode, and also after the batch branch, because Me.Close does not
        ' return from Load.
        Dim clRszFrm As New claseResizeForm
        clRszFrm.ResizeForm(Me, mWidht, mHeight)
        Me.CenterToScreen()
        '-------------
        Dim cs As New claseLogoSierra
        ' The logo object is prepared before its picture and icon are read. Each of those two
        ' reads sits in its own empty Try, so a failure keeps the image and icon the form already
        ' has.
        cs.clase_ExhibeLogo()
        ' PicLogo
        Try : PicLogo.Image = cs.clase_picLogo1c : Catch ex As Exception : End Try
        ' ícono
        Try : Me.Icon = cs.clase_icon : Catch p As Exception : End Try
        '------------
    End Sub

End Class
End Namespace
