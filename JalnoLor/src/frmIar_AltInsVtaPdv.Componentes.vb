Imports System
Imports System.Drawing.Printing
Imports System.Data
Imports System.Data.DataSet
Imports System.Data.SqlClient
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ColumnHeader
Imports System.IO
Imports System.Diagnostics
Imports System.IO.Directory
Imports System.Management
Imports ZipForge1


Namespace JalnoLor
Partial Public Class frmIar_AltInsVtaPdv
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIar_AltInsVtaPdv))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.dtpFecha = New System.Windows.Forms.DateTimePicker
        Me.PBar1 = New System.Windows.Forms.ProgressBar
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblUrl = New System.Windows.Forms.Label
        Me.lblNumLoc = New System.Windows.Forms.Label
        Me.lblNombreLoc = New System.Windows.Forms.Label
        Me.btnLoc = New System.Windows.Forms.Button
        Me.lblUltNum = New System.Windows.Forms.Label
        Me.lblUltNom = New System.Windows.Forms.Label
        Me.lblUltfec = New System.Windows.Forms.Label
        Me.lblLoc = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.ErrorProv = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.grdAju = New System.Windows.Forms.DataGrid
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.grdCdx = New System.Windows.Forms.DataGrid
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkVtaHoy = New System.Windows.Forms.CheckBox
        Me.PicLogo = New System.Windows.Forms.PictureBox
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.AyudaToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.InstalarToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.VerificarToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.AuditarToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.GroupBox1.SuspendLayout()
        Me.lblLoc.SuspendLayout()
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdAju, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdCdx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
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
        Me.ImageList1.Images.SetKeyName(5, "{TEXT0.ICO")
        Me.ImageList1.Images.SetKeyName(6, "SETUP1.ICO")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.dtpFecha)
        Me.GroupBox1.Location = New System.Drawing.Point(173, 152)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(110, 64)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(11, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Fecha de Venta"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.Label1, "Fecha de Venta")
        '
        'dtpFecha
        '
        Me.dtpFecha.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFecha.Location = New System.Drawing.Point(11, 32)
        Me.dtpFecha.Name = "dtpFecha"
        Me.dtpFecha.Size = New System.Drawing.Size(88, 20)
        Me.dtpFecha.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.dtpFecha, "Fecha de venta")
        '
        'PBar1
        '
        Me.PBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PBar1.Location = New System.Drawing.Point(0, 307)
        Me.PBar1.Name = "PBar1"
        Me.PBar1.Size = New System.Drawing.Size(442, 16)
        Me.PBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.PBar1.TabIndex = 44
        Me.ToolTip1.SetToolTip(Me.PBar1, "Avance")
        Me.PBar1.Visible = False
        '
        'lblUrl
        '
        Me.lblUrl.ForeColor = System.Drawing.Color.DimGray
        Me.lblUrl.Location = New System.Drawing.Point(88, 47)
        Me.lblUrl.Name = "lblUrl"
        Me.lblUrl.Size = New System.Drawing.Size(333, 20)
        Me.lblUrl.TabIndex = 36
        Me.lblUrl.Text = "URL"
        Me.lblUrl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblUrl, "Dirección URL de la localización")
        '
        'lblNumLoc
        '
        Me.lblNumLoc.Location = New System.Drawing.Point(56, 27)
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
        Me.lblNombreLoc.Location = New System.Drawing.Point(88, 27)
        Me.lblNombreLoc.Name = "lblNombreLoc"
        Me.lblNombreLoc.Size = New System.Drawing.Size(333, 20)
        Me.lblNombreLoc.TabIndex = 4
        Me.lblNombreLoc.Text = "LOCA"
        Me.lblNombreLoc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblNombreLoc, "Nombre de la localización asignada.")
        '
        'btnLoc
        '
        Me.btnLoc.Image = CType(resources.GetObject("btnLoc.Image"), System.Drawing.Image)
        Me.btnLoc.Location = New System.Drawing.Point(8, 11)
        Me.btnLoc.Name = "btnLoc"
        Me.btnLoc.Size = New System.Drawing.Size(40, 40)
        Me.btnLoc.TabIndex = 34
        Me.ToolTip1.SetToolTip(Me.btnLoc, "Asignar localización.  000 = Local.")
        '
        'lblUltNum
        '
        Me.lblUltNum.ForeColor = System.Drawing.Color.Red
        Me.lblUltNum.Location = New System.Drawing.Point(83, 16)
        Me.lblUltNum.Name = "lblUltNum"
        Me.lblUltNum.Size = New System.Drawing.Size(32, 20)
        Me.lblUltNum.TabIndex = 36
        Me.lblUltNum.Text = "1"
        Me.lblUltNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblUltNum, "Número de la última localización asignada.")
        '
        'lblUltNom
        '
        Me.lblUltNom.ForeColor = System.Drawing.Color.Red
        Me.lblUltNom.Location = New System.Drawing.Point(115, 16)
        Me.lblUltNom.Name = "lblUltNom"
        Me.lblUltNom.Size = New System.Drawing.Size(306, 20)
        Me.lblUltNom.TabIndex = 37
        Me.lblUltNom.Text = "LOCA"
        Me.lblUltNom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblUltNom, "Nombre de la última localización asignada.")
        '
        'lblUltfec
        '
        Me.lblUltfec.ForeColor = System.Drawing.Color.Red
        Me.lblUltfec.Location = New System.Drawing.Point(8, 16)
        Me.lblUltfec.Name = "lblUltfec"
        Me.lblUltfec.Size = New System.Drawing.Size(75, 20)
        Me.lblUltfec.TabIndex = 38
        Me.lblUltfec.Text = "28/02/2025"
        Me.lblUltfec.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblUltfec, "Ultima fecha registrada")
        '
        'lblLoc
        '
        Me.lblLoc.Controls.Add(Me.lblUrl)
        Me.lblLoc.Controls.Add(Me.lblNumLoc)
        Me.lblLoc.Controls.Add(Me.lblNombreLoc)
        Me.lblLoc.Controls.Add(Me.Label6)
        Me.lblLoc.Controls.Add(Me.Label7)
        Me.lblLoc.Controls.Add(Me.Label8)
        Me.lblLoc.Controls.Add(Me.btnLoc)
        Me.lblLoc.Location = New System.Drawing.Point(9, 58)
        Me.lblLoc.Name = "lblLoc"
        Me.lblLoc.Size = New System.Drawing.Size(427, 88)
        Me.lblLoc.TabIndex = 141
        Me.lblLoc.TabStop = False
        '
        'Label6
        '
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(88, 67)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(224, 16)
        Me.Label6.TabIndex = 41
        Me.Label6.Text = "http://xxxxxxxxxxxxxxxxxx.no-ip.org:nnnn"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(88, 11)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(333, 16)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Localización"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(56, 11)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 16)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Num"
        '
        'ErrorProv
        '
        Me.ErrorProv.ContainerControl = Me
        '
        'grdAju
        '
        Me.grdAju.DataMember = ""
        Me.grdAju.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdAju.Location = New System.Drawing.Point(111, 294)
        Me.grdAju.Name = "grdAju"
        Me.grdAju.Size = New System.Drawing.Size(13, 10)
        Me.grdAju.TabIndex = 140
        Me.grdAju.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        Me.grdAju.Visible = False
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.DataGrid = Me.grdAju
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGridTableStyle1.MappingName = "tabAju"
        Me.DataGridTableStyle1.ReadOnly = True
        '
        'grdCdx
        '
        Me.grdCdx.CaptionForeColor = System.Drawing.Color.White
        Me.grdCdx.CaptionText = "ANALISIS  DE  LA  VENTA"
        Me.grdCdx.DataMember = ""
        Me.grdCdx.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdCdx.Location = New System.Drawing.Point(124, 291)
        Me.grdCdx.Name = "grdCdx"
        Me.grdCdx.ReadOnly = True
        Me.grdCdx.Size = New System.Drawing.Size(13, 13)
        Me.grdCdx.TabIndex = 143
        Me.grdCdx.TableStyles.Add(New System.Windows.Forms.DataGridTableStyle())
        Me.grdCdx.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblUltfec)
        Me.GroupBox2.Controls.Add(Me.lblUltNom)
        Me.GroupBox2.Controls.Add(Me.lblUltNum)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 222)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(427, 44)
        Me.GroupBox2.TabIndex = 142
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Ultima venta registrada"
        '
        'chkVtaHoy
        '
        Me.chkVtaHoy.AutoSize = True
        Me.chkVtaHoy.Location = New System.Drawing.Point(38, 184)
        Me.chkVtaHoy.Name = "chkVtaHoy"
        Me.chkVtaHoy.Size = New System.Drawing.Size(89, 17)
        Me.chkVtaHoy.TabIndex = 144
        Me.chkVtaHoy.Text = "Venta de hoy"
        Me.chkVtaHoy.UseVisualStyleBackColor = True
        '
        'PicLogo
        '
        Me.PicLogo.Image = CType(resources.GetObject("PicLogo.Image"), System.Drawing.Image)
        Me.PicLogo.Location = New System.Drawing.Point(17, 282)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(52, 22)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLogo.TabIndex = 153
        Me.PicLogo.TabStop = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(22, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.AyudaToolStripButton, Me.InstalarToolStripButton, Me.VerificarToolStripButton, Me.ToolStripSeparator3, Me.AuditarToolStripButton, Me.ToolStripSeparator1})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(442, 44)
        Me.ToolStrip1.TabIndex = 154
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
        'InstalarToolStripButton
        '
        Me.InstalarToolStripButton.Image = CType(resources.GetObject("InstalarToolStripButton.Image"), System.Drawing.Image)
        Me.InstalarToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.InstalarToolStripButton.Name = "InstalarToolStripButton"
        Me.InstalarToolStripButton.Size = New System.Drawing.Size(49, 41)
        Me.InstalarToolStripButton.Text = "&Instalar"
        Me.InstalarToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.InstalarToolStripButton.ToolTipText = "Instalar Venta"
        '
        'VerificarToolStripButton
        '
        Me.VerificarToolStripButton.Image = CType(resources.GetObject("VerificarToolStripButton.Image"), System.Drawing.Image)
        Me.VerificarToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.VerificarToolStripButton.Name = "VerificarToolStripButton"
        Me.VerificarToolStripButton.Size = New System.Drawing.Size(53, 41)
        Me.VerificarToolStripButton.Text = "&Verificar"
        Me.VerificarToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.VerificarToolStripButton.ToolTipText = "Verificar iva en Upc"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 44)
        '
        'AuditarToolStripButton
        '
        Me.AuditarToolStripButton.Image = CType(resources.GetObject("AuditarToolStripButton.Image"), System.Drawing.Image)
        Me.AuditarToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AuditarToolStripButton.Name = "AuditarToolStripButton"
        Me.AuditarToolStripButton.Size = New System.Drawing.Size(50, 41)
        Me.AuditarToolStripButton.Text = "&Auditar"
        Me.AuditarToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.AuditarToolStripButton.ToolTipText = "Verificar ventas no registradas en cardex"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 44)
        '
        'frmIar_AltInsVtaPdv
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(442, 323)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.PicLogo)
        Me.Controls.Add(Me.chkVtaHoy)
        Me.Controls.Add(Me.grdCdx)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.lblLoc)
        Me.Controls.Add(Me.grdAju)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_AltInsVtaPdv"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Interfase SiePdv - Instalar Venta"
        Me.ToolTip1.SetToolTip(Me, "Avance")
        Me.GroupBox1.ResumeLayout(False)
        Me.lblLoc.ResumeLayout(False)
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdAju, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdCdx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

  ''' <summary>
  ''' Before the mMet branch, the Load handler runs the message and date-range setup, builds the
  ''' transfer tool path, reads the assigned location, and fills the last-sale labels.
  ''' </summary>
  Private Sub frmCnt_ManCarVta_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Msg_Error()
    Rango_Fecha()
    ' When the architecture variable reads "AMD64", the tool path is built under the 32-bit
    ' Program Files folder; any other value uses the plain Program Files folder.
    strPF = Environment.GetEnvironmentVariable("processor_architecture")
    If strPF = "AMD64" Then
      strPF = Environment.GetEnvironmentVariable("programfiles(x86)")
    Else
      strPF = Environment.GetEnvironmentVariable("programfiles")
    End If
    strPathWget = strPF & "\Utilerias SIERRA\Utilerias de Base de Datos SQL\TrfHtp.exe"
    Inicializar_tipos()
    ' These empty names and today's date are what the last-sale labels show unless later calls
    ' replace them.
    strNumSuc = ""
    strNomSuc = ""
    datFecVta = Today
    Leer_LocAsignada()
    ' The 89th character of modVecFac must be "1" to let the user assign a location and to read
    ' the last registered sale.
    If Mid(modVecFac, 89, 1) = "1" Then
      btnLoc.Enabled = True
      Leer_Suc()
    Else
      btnLoc.Enabled = False
    End If
    lblUltNum.Text = strNumSuc
    lblUltNom.Text = strNomSuc
    lblUltfec.Text = datFecVta.ToShortDateString
    ' The folder check is skipped for an empty location number and for "000", which the location
    ' button's tooltip marks as local.
    If Not (modNumLoc = "000" Or modNumLoc = "") Then
      Verificar_carpetas()
    End If
    ' When mMet is 1 the form runs unattended: it installs the sale, records the date and closes
    ' without waiting for the user.
    Select Case mMet
      Case 0
      Case 1
        mVta = 0
        Select Case mAud
          Case 0
            ' With mAud 0 the unattended run installs yesterday's sale, and with 1 it installs the
            ' sale for mdatFec1.
            dtpFecha.Value = Today.AddDays(-1)
          Case 1
            dtpFecha.Value = mdatFec1
        End Select
        ' The chosen date goes to both datFecVta and modDatVenta, and the label's number becomes
        ' modNumLoc, before the install chain runs; the sale date is recorded last, after the
        ' install and its quantification.
        datFecVta = dtpFecha.Value
        modDatVenta = datFecVta
        modNumLoc = lblNumLoc.Text
        Leer_Loca()
        Leer_Anv()
        Instalar_Venta()
        Calcular_Cuantif()
        Grabar_FechaVenta()
        ' Close does not stop this method, so the resize and logo steps below still run.
        Close()
    End Select
    ' The form is resized to mWidht by mHeight before it is centered, so centering uses the new
    ' size.
    Dim objLogo As claseLogoSierra
    Dim objResize As New claseResizeForm
    objResize.ResizeForm(Me, mWidht, mHeight)
    CenterToScreen()
    objLogo = New claseLogoSierra
    objLogo.clase_ExhibeLogo()
    ' Each logo assignment has its own Try, so a failed picture still lets the icon be set and
    ' either failure is ignored.
    Try
      PicLogo.Image = objLogo.clase_picLogo1c
    Catch ex As Exception
    End Try
    Try
      Icon = objLogo.clase_icon
    Catch ex As Exception
    End Try
  End Sub
  ''' <summary>
  ''' Opens its own connection on modstrcnnBDOpe and reads two totals into decSum and decPluVnc;
  ''' each query has its own Try, so a failure in the first still lets the second run before the
  ''' connection is closed.
  ''' </summary>
  Private Sub Calcular_Vta()
    cnnBDSum.ConnectionString = modstrcnnBDOpe
    cnnBDSum.Open()
    '////////////////////////////////////////////////////////////

    '//  Preparamos la Sentencia

    strSum = "SELECT SUM(OpeVta_Imp) FROM OpeVta"
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      ' SUM over an empty table returns NULL, which is taken as zero.
      Dim objSum As Object = cmdSum.ExecuteScalar
      If IsDBNull(objSum) Then
        decSum = 0
      Else
        decSum = CDec(objSum)
      End If
    Catch ex As Exception
      decSum = 0
      Select Case mMet
        Case 0
          MessageBox.Show(ex.Message.ToString)
        Case 1
          strMsgLog = ex.Message.ToString
          Grabar_ErrLog()
      End Select
    End Try
    strSum = "SELECT SUM(OpeVnc_Can) FROM OpeVnc"
    cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
    Try
      ' Here a NULL result makes CDec throw and the catch sets zero, so an empty OpeVnc also gives
      ' zero, but with no message or log.
      decPluVnc = CDec(cmdSum.ExecuteScalar)
    Catch ex As Exception
      decPluVnc = 0
    End Try
    cnnBDSum.Close()
    cnnBDSum.Dispose()
  End Sub
  ''' <summary>
  ''' Reads the file strOrder1 under strPathIar line by line, adding item quantities to decT, item
  ''' prices to decPluTot and tax amounts to decIva; the totals are reset first, so a missing file
  ''' leaves all three at zero.
  ''' </summary>
  Public Sub Calcular_Venta()
    ''// PROCEDIMIENTO PARA LEER LOS MOVIMIENTOS DEL ARCHIVO DE VENTA
    StrQueFile = strPathIar & "\" & strOrder1
    decT = 0
    decIva = 0
    decPluTot = 0
    If File.Exists(StrQueFile) Then
      For Each strReadLine As String In File.ReadAllLines(StrQueFile)
        Try
          ' The ninth character sets the record type: "1" is an item line and "0" is a tax line.
          If strReadLine.Substring(8, 1) = "1" Then

            ' Ignoramos los ajustes
            '// ignora servicios 9
            '// ignora errores

            If strReadLine.Substring(30, 5).StartsWith("9") Or strReadLine.Substring(29, 1) = "V" Or strReadLine.Substring(121, 1) = "f" Then Continue For

            ' Obtenemos cantidad 
            Decimal.TryParse(strReadLine.Substring(69, 8), decN)
            ' A quantity that fails to parse leaves decN at zero, so the line adds nothing and is
            ' skipped.
            decT += decN
            If decN = 0 Then Continue For

            ' Obtenemos el precio con IVA 
            If strReadLine.Substring(65, 1) = "." Then
              Decimal.TryParse(strReadLine.Substring(60, 8), decN)
            Else
              Decimal.TryParse(strReadLine.Substring(28, 1), decN)
            End If

            ' The price is added once per line, not multiplied by the quantity read above.
            decPluTot += decN
          ElseIf strReadLine.Substring(8, 1) = "0" Then
            'Acumulamos el IVA
            Decimal.TryParse(strReadLine.Substring(53, 8), decN)
            ' A tax field that fails to parse leaves decN at its previous value.
            decIva += decN

          End If
        Catch ex As Exception
          ' A line too short for these offsets lands here and is skipped after a message box, even
          ' in unattended runs.
          MsgBox(ex.Message)
        End Try
      Next
    End If

  End Sub
  ''' <summary>
  ''' Loads every row of vwCta through strCnnBd into table "tabCta" of dasCta, then exposes it as
  ''' datCta and through davCta, the table's default view.
  ''' </summary>
  Private Sub Cargar_Ctas()
    Try
      cnnBDPdv.ConnectionString = strCnnBd
      cnnBDPdv.Open()

      '// CONSULTA

      strCta = "SELECT * FROM vwCta "
      dapCta.SelectCommand = New SqlClient.SqlCommand(strCta, cnnBDPdv)
      dasCta = New DataSet()
      dapCta.Fill(dasCta, "tabCta")

      '//

      datCta = dasCta.Tables("tabCta")

      '/////////////////////////////////////////////////////////////////////////////////

      If dasCta IsNot Nothing Then
        davCta = New DataView
        davCta = dasCta.Tables("tabCta").DefaultView
      End If
      ' Return still runs Finally, which closes the connection.
      Return
      '/////////////////////////////////////////////////////////////////////////////////
    Catch ex As Exception
      ' Unattended runs write the error to the log instead of showing a dialog.
      Select Case mMet
        Case 0
          MessageBox.Show(ex.Message.ToString)
        Case 1
          strMsgLog = ex.Message.ToString
          Grabar_ErrLog()
      End Select
    Finally   '//  LIMPIA BUFFER Y VARIABLES
      ' This cleanup runs after success, after an error and after the early Return alike.
      dapCta.Dispose()
      dasCta.Dispose()
      cnnBDPdv.Close()
      cnnBDPdv.Dispose()
    End Try

  End Sub
End Class
End Namespace
