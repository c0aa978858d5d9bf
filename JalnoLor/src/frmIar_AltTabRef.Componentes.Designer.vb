Namespace JalnoLor
Partial Public Class frmIar_AltTabRef
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms. 
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIar_AltTabRef))
        Me.ErrorProv = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.cmnuPos = New System.Windows.Forms.ContextMenu
        Me.mnuConPos = New System.Windows.Forms.MenuItem
        Me.mnuAltPos = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuConRegFal = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkSta = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblAlm = New System.Windows.Forms.Label
        Me.txtAlm = New System.Windows.Forms.TextBox
        Me.cmnuAlm = New System.Windows.Forms.ContextMenu
        Me.mnuAlm = New System.Windows.Forms.MenuItem
        Me.mnuAltAlm = New System.Windows.Forms.MenuItem
        Me.lblPlu = New System.Windows.Forms.Label
        Me.txtPlu = New System.Windows.Forms.TextBox
        Me.cmnuPlu = New System.Windows.Forms.ContextMenu
        Me.mnuPlu = New System.Windows.Forms.MenuItem
        Me.mnuConPluRec = New System.Windows.Forms.MenuItem
        Me.lblPos = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblTitPlu = New System.Windows.Forms.Label
        Me.txtPos = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PBar1 = New System.Windows.Forms.ProgressBar
        Me.lblTot = New System.Windows.Forms.Label
        Me.lblTint = New System.Windows.Forms.Label
        Me.lblTplu = New System.Windows.Forms.Label
        Me.lblTpos = New System.Windows.Forms.Label
        Me.lblDif = New System.Windows.Forms.Label
        Me.chkBorTabRef = New System.Windows.Forms.CheckBox
        Me.lblUrl = New System.Windows.Forms.Label
        Me.lblNumLoc = New System.Windows.Forms.Label
        Me.lblNombreLoc = New System.Windows.Forms.Label
        Me.btnLoc = New System.Windows.Forms.Button
        Me.chkTodPos = New System.Windows.Forms.CheckBox
        Me.lblUltfec = New System.Windows.Forms.Label
        Me.lblUltNom = New System.Windows.Forms.Label
        Me.lblUltNum = New System.Windows.Forms.Label
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.grdCdx = New System.Windows.Forms.DataGrid
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lblLoc = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.NuevoToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.GuardarToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ImprimirToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.BorrarToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ExhibeToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.PlusToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.CargarToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.VerificarPluRecetaToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.TablaToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.PicLogo = New System.Windows.Forms.PictureBox
        Me.Pos = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Dpos = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Plu = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Dplu = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Alm = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Dalm = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Status = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.grdCdx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.lblLoc.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ErrorProv
        '
        Me.ErrorProv.ContainerControl = Me
        '
        'cmnuPos
        '
        Me.cmnuPos.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuConPos, Me.mnuAltPos, Me.MenuItem2, Me.mnuConRegFal, Me.MenuItem1})
        '
        'mnuConPos
        '
        Me.mnuConPos.Index = 0
        Me.mnuConPos.Text = "&Consultar terminales pos"
        '
        'mnuAltPos
        '
        Me.mnuAltPos.Index = 1
        Me.mnuAltPos.Text = "&Alta de terminales pos"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.Text = "-"
        '
        'mnuConRegFal
        '
        Me.mnuConRegFal.Index = 3
        Me.mnuConRegFal.Text = "Consultar registros faltantes"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 4
        Me.MenuItem1.Text = "-"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkSta)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lblAlm)
        Me.GroupBox1.Controls.Add(Me.txtAlm)
        Me.GroupBox1.Controls.Add(Me.lblPlu)
        Me.GroupBox1.Controls.Add(Me.txtPlu)
        Me.GroupBox1.Controls.Add(Me.lblPos)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.lblTitPlu)
        Me.GroupBox1.Controls.Add(Me.txtPos)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 141)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(792, 58)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'chkSta
        '
        Me.chkSta.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkSta.Location = New System.Drawing.Point(768, 16)
        Me.chkSta.Name = "chkSta"
        Me.chkSta.Size = New System.Drawing.Size(16, 32)
        Me.chkSta.TabIndex = 54
        Me.chkSta.Text = "S"
        Me.ToolTip1.SetToolTip(Me.chkSta, "No considerar para inventarios")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(512, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(248, 16)
        Me.Label1.TabIndex = 53
        Me.Label1.Text = "Almacén"
        '
        'lblAlm
        '
        Me.lblAlm.ForeColor = System.Drawing.Color.DimGray
        Me.lblAlm.Location = New System.Drawing.Point(536, 32)
        Me.lblAlm.Name = "lblAlm"
        Me.lblAlm.Size = New System.Drawing.Size(224, 20)
        Me.lblAlm.TabIndex = 52
        Me.lblAlm.Text = "ALMACEN"
        Me.lblAlm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAlm
        '
        Me.txtAlm.ContextMenu = Me.cmnuAlm
        Me.txtAlm.Location = New System.Drawing.Point(512, 32)
        Me.txtAlm.MaxLength = 3
        Me.txtAlm.Name = "txtAlm"
        Me.txtAlm.Size = New System.Drawing.Size(24, 20)
        Me.txtAlm.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.txtAlm, "Clic derecho para consultar almacenes")
        '
        'cmnuAlm
        '
        Me.cmnuAlm.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAlm, Me.mnuAltAlm})
        '
        'mnuAlm
        '
        Me.mnuAlm.Index = 0
        Me.mnuAlm.Text = "&Consultar almacenes"
        '
        'mnuAltAlm
        '
        Me.mnuAltAlm.Index = 1
        Me.mnuAltAlm.Text = "&Alta de almacenes"
        '
        'lblPlu
        '
        Me.lblPlu.ForeColor = System.Drawing.Color.DimGray
        Me.lblPlu.Location = New System.Drawing.Point(280, 32)
        Me.lblPlu.Name = "lblPlu"
        Me.lblPlu.Size = New System.Drawing.Size(224, 20)
        Me.lblPlu.TabIndex = 49
        Me.lblPlu.Text = "PLU"
        Me.lblPlu.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPlu
        '
        Me.txtPlu.ContextMenu = Me.cmnuPlu
        Me.txtPlu.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPlu.Location = New System.Drawing.Point(240, 32)
        Me.txtPlu.MaxLength = 5
        Me.txtPlu.Name = "txtPlu"
        Me.txtPlu.Size = New System.Drawing.Size(40, 20)
        Me.txtPlu.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtPlu, "Clic derecho para consultar plus")
        '
        'cmnuPlu
        '
        Me.cmnuPlu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPlu, Me.mnuConPluRec})
        '
        'mnuPlu
        '
        Me.mnuPlu.Index = 0
        Me.mnuPlu.Text = "&Consultar Plus"
        '
        'mnuConPluRec
        '
        Me.mnuConPluRec.Index = 1
        Me.mnuConPluRec.Text = "Consultar Plus sin &rececta"
        '
        'lblPos
        '
        Me.lblPos.ForeColor = System.Drawing.Color.DimGray
        Me.lblPos.Location = New System.Drawing.Point(32, 32)
        Me.lblPos.Name = "lblPos"
        Me.lblPos.Size = New System.Drawing.Size(200, 20)
        Me.lblPos.TabIndex = 47
        Me.lblPos.Text = "POS"
        Me.lblPos.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(224, 16)
        Me.Label5.TabIndex = 46
        Me.Label5.Text = "Terminal Pos"
        '
        'lblTitPlu
        '
        Me.lblTitPlu.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitPlu.Location = New System.Drawing.Point(240, 16)
        Me.lblTitPlu.Name = "lblTitPlu"
        Me.lblTitPlu.Size = New System.Drawing.Size(264, 16)
        Me.lblTitPlu.TabIndex = 40
        Me.lblTitPlu.Text = "Plu"
        '
        'txtPos
        '
        Me.txtPos.ContextMenu = Me.cmnuPos
        Me.txtPos.Location = New System.Drawing.Point(8, 32)
        Me.txtPos.MaxLength = 2
        Me.txtPos.Name = "txtPos"
        Me.txtPos.Size = New System.Drawing.Size(24, 20)
        Me.txtPos.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtPos, "Clic derecho para consultar terminales Pos")
        '
        'PBar1
        '
        Me.PBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PBar1.Location = New System.Drawing.Point(0, 652)
        Me.PBar1.Name = "PBar1"
        Me.PBar1.Size = New System.Drawing.Size(808, 16)
        Me.PBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.PBar1.TabIndex = 106
        Me.ToolTip1.SetToolTip(Me.PBar1, "Avance")
        Me.PBar1.Visible = False
        '
        'lblTot
        '
        Me.lblTot.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTot.Location = New System.Drawing.Point(184, 8)
        Me.lblTot.Name = "lblTot"
        Me.lblTot.Size = New System.Drawing.Size(48, 20)
        Me.lblTot.TabIndex = 71
        Me.lblTot.Text = "1"
        Me.lblTot.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblTot, "Total Registros actuales")
        '
        'lblTint
        '
        Me.lblTint.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTint.Location = New System.Drawing.Point(64, 8)
        Me.lblTint.Name = "lblTint"
        Me.lblTint.Size = New System.Drawing.Size(48, 20)
        Me.lblTint.TabIndex = 107
        Me.lblTint.Text = "1"
        Me.lblTint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblTint, "Total Registros de la Interfase (Deben ser)")
        '
        'lblTplu
        '
        Me.lblTplu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTplu.Location = New System.Drawing.Point(31, 8)
        Me.lblTplu.Name = "lblTplu"
        Me.lblTplu.Size = New System.Drawing.Size(32, 20)
        Me.lblTplu.TabIndex = 108
        Me.lblTplu.Text = "1"
        Me.lblTplu.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblTplu, "Plus")
        '
        'lblTpos
        '
        Me.lblTpos.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTpos.Location = New System.Drawing.Point(6, 8)
        Me.lblTpos.Name = "lblTpos"
        Me.lblTpos.Size = New System.Drawing.Size(24, 20)
        Me.lblTpos.TabIndex = 109
        Me.lblTpos.Text = "1"
        Me.lblTpos.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblTpos, "Terminales Pos")
        '
        'lblDif
        '
        Me.lblDif.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDif.ForeColor = System.Drawing.Color.Red
        Me.lblDif.Location = New System.Drawing.Point(128, 8)
        Me.lblDif.Name = "lblDif"
        Me.lblDif.Size = New System.Drawing.Size(48, 20)
        Me.lblDif.TabIndex = 110
        Me.lblDif.Text = "1"
        Me.lblDif.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblDif, "Faltan de registrar")
        '
        'chkBorTabRef
        '
        Me.chkBorTabRef.AutoSize = True
        Me.chkBorTabRef.Location = New System.Drawing.Point(119, 612)
        Me.chkBorTabRef.Name = "chkBorTabRef"
        Me.chkBorTabRef.Size = New System.Drawing.Size(145, 17)
        Me.chkBorTabRef.TabIndex = 112
        Me.chkBorTabRef.Text = "Borrar tabla de referencia"
        Me.ToolTip1.SetToolTip(Me.chkBorTabRef, "Borrar toda la tabla de referencia")
        Me.chkBorTabRef.UseVisualStyleBackColor = True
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
        Me.lblNumLoc.ForeColor = System.Drawing.Color.Red
        Me.lblNumLoc.Location = New System.Drawing.Point(56, 27)
        Me.lblNumLoc.Name = "lblNumLoc"
        Me.lblNumLoc.Size = New System.Drawing.Size(32, 20)
        Me.lblNumLoc.TabIndex = 35
        Me.lblNumLoc.Text = "1"
        Me.lblNumLoc.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        'chkTodPos
        '
        Me.chkTodPos.AutoSize = True
        Me.chkTodPos.Location = New System.Drawing.Point(119, 628)
        Me.chkTodPos.Name = "chkTodPos"
        Me.chkTodPos.Size = New System.Drawing.Size(222, 17)
        Me.chkTodPos.TabIndex = 143
        Me.chkTodPos.Text = "Crear tabla para todas las terminales pos. "
        Me.ToolTip1.SetToolTip(Me.chkTodPos, "Crear tabla para todas las terminales pos. ")
        Me.chkTodPos.UseVisualStyleBackColor = True
        '
        'lblUltfec
        '
        Me.lblUltfec.ForeColor = System.Drawing.Color.DimGray
        Me.lblUltfec.Location = New System.Drawing.Point(10, 36)
        Me.lblUltfec.Name = "lblUltfec"
        Me.lblUltfec.Size = New System.Drawing.Size(75, 20)
        Me.lblUltfec.TabIndex = 38
        Me.lblUltfec.Text = "ULT"
        Me.lblUltfec.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblUltfec, "Ultima fecha registrada")
        '
        'lblUltNom
        '
        Me.lblUltNom.ForeColor = System.Drawing.Color.DimGray
        Me.lblUltNom.Location = New System.Drawing.Point(42, 16)
        Me.lblUltNom.Name = "lblUltNom"
        Me.lblUltNom.Size = New System.Drawing.Size(306, 20)
        Me.lblUltNom.TabIndex = 37
        Me.lblUltNom.Text = "NOMBRE"
        Me.lblUltNom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblUltNom, "Nombre de la última localización asignada.")
        '
        'lblUltNum
        '
        Me.lblUltNum.ForeColor = System.Drawing.Color.Red
        Me.lblUltNum.Location = New System.Drawing.Point(10, 16)
        Me.lblUltNum.Name = "lblUltNum"
        Me.lblUltNum.Size = New System.Drawing.Size(32, 20)
        Me.lblUltNum.TabIndex = 36
        Me.lblUltNum.Text = "1"
        Me.lblUltNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblUltNum, "Número de la última localización asignada.")
        '
        'imlToolBar
        '
        Me.imlToolBar.ImageStream = CType(resources.GetObject("imlToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlToolBar.TransparentColor = System.Drawing.Color.Transparent
        Me.imlToolBar.Images.SetKeyName(0, "")
        Me.imlToolBar.Images.SetKeyName(1, "")
        Me.imlToolBar.Images.SetKeyName(2, "")
        Me.imlToolBar.Images.SetKeyName(3, "")
        Me.imlToolBar.Images.SetKeyName(4, "")
        Me.imlToolBar.Images.SetKeyName(5, "")
        Me.imlToolBar.Images.SetKeyName(6, "")
        Me.imlToolBar.Images.SetKeyName(7, "")
        Me.imlToolBar.Images.SetKeyName(8, "")
        Me.imlToolBar.Images.SetKeyName(9, "")
        Me.imlToolBar.Images.SetKeyName(10, "")
        Me.imlToolBar.Images.SetKeyName(11, "")
        Me.imlToolBar.Images.SetKeyName(12, "")
        Me.imlToolBar.Images.SetKeyName(13, "")
        Me.imlToolBar.Images.SetKeyName(14, "")
        Me.imlToolBar.Images.SetKeyName(15, "")
        Me.imlToolBar.Images.SetKeyName(16, "")
        Me.imlToolBar.Images.SetKeyName(17, "")
        Me.imlToolBar.Images.SetKeyName(18, "")
        Me.imlToolBar.Images.SetKeyName(19, "")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.grdCdx)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 211)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(792, 395)
        Me.GroupBox2.TabIndex = 67
        Me.GroupBox2.TabStop = False
        '
        'grdCdx
        '
        Me.grdCdx.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdCdx.CaptionForeColor = System.Drawing.Color.White
        Me.grdCdx.CaptionText = "TABLA DE REFERENCIA  -  interfase Pdv"
        Me.grdCdx.CaptionVisible = False
        Me.grdCdx.DataMember = ""
        Me.grdCdx.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdCdx.Location = New System.Drawing.Point(8, 8)
        Me.grdCdx.Name = "grdCdx"
        Me.grdCdx.ReadOnly = True
        Me.grdCdx.Size = New System.Drawing.Size(776, 380)
        Me.grdCdx.TabIndex = 57
        Me.grdCdx.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.AlternatingBackColor = System.Drawing.SystemColors.InactiveBorder
        Me.DataGridTableStyle1.DataGrid = Me.grdCdx
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.Pos, Me.Dpos, Me.Plu, Me.Dplu, Me.Alm, Me.Dalm, Me.Status})
        Me.DataGridTableStyle1.HeaderBackColor = System.Drawing.Color.DodgerBlue
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.Window
        Me.DataGridTableStyle1.MappingName = "tabCdx"
        Me.DataGridTableStyle1.ReadOnly = True
        Me.DataGridTableStyle1.RowHeadersVisible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblTpos)
        Me.GroupBox3.Controls.Add(Me.lblTint)
        Me.GroupBox3.Controls.Add(Me.lblTplu)
        Me.GroupBox3.Controls.Add(Me.lblDif)
        Me.GroupBox3.Controls.Add(Me.lblTot)
        Me.GroupBox3.Location = New System.Drawing.Point(560, 605)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(240, 32)
        Me.GroupBox3.TabIndex = 111
        Me.GroupBox3.TabStop = False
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
        Me.lblLoc.Location = New System.Drawing.Point(9, 47)
        Me.lblLoc.Name = "lblLoc"
        Me.lblLoc.Size = New System.Drawing.Size(427, 82)
        Me.lblLoc.TabIndex = 142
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
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.lblUltfec)
        Me.GroupBox4.Controls.Add(Me.lblUltNom)
        Me.GroupBox4.Controls.Add(Me.lblUltNum)
        Me.GroupBox4.Location = New System.Drawing.Point(442, 58)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(359, 58)
        Me.GroupBox4.TabIndex = 144
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Ultima venta registrada  -  Base de Datos"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(88, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(254, 13)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "Verifique tener instalada  la Base de Datos solicitada"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(22, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.NuevoToolStripButton, Me.GuardarToolStripButton, Me.ImprimirToolStripButton1, Me.BorrarToolStripButton, Me.ToolStripSeparator3, Me.ExhibeToolStripButton, Me.PlusToolStripButton1, Me.CargarToolStripButton1, Me.ToolStripSeparator1, Me.VerificarPluRecetaToolStripButton2, Me.TablaToolStripButton1, Me.ToolStripSeparator4})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(808, 44)
        Me.ToolStrip1.TabIndex = 150
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 44)
        '
        'NuevoToolStripButton
        '
        Me.NuevoToolStripButton.Image = CType(resources.GetObject("NuevoToolStripButton.Image"), System.Drawing.Image)
        Me.NuevoToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NuevoToolStripButton.Name = "NuevoToolStripButton"
        Me.NuevoToolStripButton.Size = New System.Drawing.Size(46, 41)
        Me.NuevoToolStripButton.Text = "&Nuevo"
        Me.NuevoToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'GuardarToolStripButton
        '
        Me.GuardarToolStripButton.Image = CType(resources.GetObject("GuardarToolStripButton.Image"), System.Drawing.Image)
        Me.GuardarToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GuardarToolStripButton.Name = "GuardarToolStripButton"
        Me.GuardarToolStripButton.Size = New System.Drawing.Size(53, 41)
        Me.GuardarToolStripButton.Text = "&Guardar"
        Me.GuardarToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ImprimirToolStripButton1
        '
        Me.ImprimirToolStripButton1.Image = CType(resources.GetObject("ImprimirToolStripButton1.Image"), System.Drawing.Image)
        Me.ImprimirToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ImprimirToolStripButton1.Name = "ImprimirToolStripButton1"
        Me.ImprimirToolStripButton1.Size = New System.Drawing.Size(57, 41)
        Me.ImprimirToolStripButton1.Text = "&Imprimir"
        Me.ImprimirToolStripButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ImprimirToolStripButton1.ToolTipText = "Imprimir"
        '
        'BorrarToolStripButton
        '
        Me.BorrarToolStripButton.Image = CType(resources.GetObject("BorrarToolStripButton.Image"), System.Drawing.Image)
        Me.BorrarToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BorrarToolStripButton.Name = "BorrarToolStripButton"
        Me.BorrarToolStripButton.Size = New System.Drawing.Size(43, 41)
        Me.BorrarToolStripButton.Text = "&Borrar"
        Me.BorrarToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 44)
        '
        'ExhibeToolStripButton
        '
        Me.ExhibeToolStripButton.Image = CType(resources.GetObject("ExhibeToolStripButton.Image"), System.Drawing.Image)
        Me.ExhibeToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExhibeToolStripButton.Name = "ExhibeToolStripButton"
        Me.ExhibeToolStripButton.Size = New System.Drawing.Size(45, 41)
        Me.ExhibeToolStripButton.Text = "&Exhibe"
        Me.ExhibeToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ExhibeToolStripButton.ToolTipText = "Exhibe en forma Pos-Plu"
        '
        'PlusToolStripButton1
        '
        Me.PlusToolStripButton1.Image = CType(resources.GetObject("PlusToolStripButton1.Image"), System.Drawing.Image)
        Me.PlusToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PlusToolStripButton1.Name = "PlusToolStripButton1"
        Me.PlusToolStripButton1.Size = New System.Drawing.Size(62, 41)
        Me.PlusToolStripButton1.Text = "&Sin receta"
        Me.PlusToolStripButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.PlusToolStripButton1.ToolTipText = "Plus que no tienen receta"
        '
        'CargarToolStripButton1
        '
        Me.CargarToolStripButton1.Image = CType(resources.GetObject("CargarToolStripButton1.Image"), System.Drawing.Image)
        Me.CargarToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CargarToolStripButton1.Name = "CargarToolStripButton1"
        Me.CargarToolStripButton1.Size = New System.Drawing.Size(54, 41)
        Me.CargarToolStripButton1.Text = "&Cat Plus"
        Me.CargarToolStripButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.CargarToolStripButton1.ToolTipText = "Cargar catálogo de plus local (POS-B)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 44)
        '
        'VerificarPluRecetaToolStripButton2
        '
        Me.VerificarPluRecetaToolStripButton2.Image = CType(resources.GetObject("VerificarPluRecetaToolStripButton2.Image"), System.Drawing.Image)
        Me.VerificarPluRecetaToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.VerificarPluRecetaToolStripButton2.Name = "VerificarPluRecetaToolStripButton2"
        Me.VerificarPluRecetaToolStripButton2.Size = New System.Drawing.Size(53, 41)
        Me.VerificarPluRecetaToolStripButton2.Text = "&Verificar"
        Me.VerificarPluRecetaToolStripButton2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.VerificarPluRecetaToolStripButton2.ToolTipText = "Verificar que todos los Plus tengan receta"
        '
        'TablaToolStripButton1
        '
        Me.TablaToolStripButton1.Image = CType(resources.GetObject("TablaToolStripButton1.Image"), System.Drawing.Image)
        Me.TablaToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TablaToolStripButton1.Name = "TablaToolStripButton1"
        Me.TablaToolStripButton1.Size = New System.Drawing.Size(39, 41)
        Me.TablaToolStripButton1.Text = "&Tabla"
        Me.TablaToolStripButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TablaToolStripButton1.ToolTipText = "Verificar tabla de referencia"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 44)
        '
        'PicLogo
        '
        Me.PicLogo.Image = CType(resources.GetObject("PicLogo.Image"), System.Drawing.Image)
        Me.PicLogo.Location = New System.Drawing.Point(9, 628)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(52, 22)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLogo.TabIndex = 157
        Me.PicLogo.TabStop = False
        '
        'Pos
        '
        Me.Pos.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.Pos.Format = ""
        Me.Pos.FormatInfo = Nothing
        Me.Pos.HeaderText = "Pos"
        Me.Pos.MappingName = "aPos"
        Me.Pos.NullText = ""
        Me.Pos.ReadOnly = True
        Me.Pos.Width = 35
        '
        'Dpos
        '
        Me.Dpos.Format = ""
        Me.Dpos.FormatInfo = Nothing
        Me.Dpos.HeaderText = "Terminal Pos"
        Me.Dpos.MappingName = "aDpo"
        Me.Dpos.NullText = ""
        Me.Dpos.ReadOnly = True
        Me.Dpos.Width = 222
        '
        'Plu
        '
        Me.Plu.Format = ""
        Me.Plu.FormatInfo = Nothing
        Me.Plu.HeaderText = "  Plu"
        Me.Plu.MappingName = "aPlu"
        Me.Plu.NullText = ""
        Me.Plu.ReadOnly = True
        Me.Plu.Width = 40
        '
        'Dplu
        '
        Me.Dplu.Format = ""
        Me.Dplu.FormatInfo = Nothing
        Me.Dplu.HeaderText = "Descripción del Plu"
        Me.Dplu.MappingName = "aDpl"
        Me.Dplu.NullText = ""
        Me.Dplu.ReadOnly = True
        Me.Dplu.Width = 205
        '
        'Alm
        '
        Me.Alm.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.Alm.Format = ""
        Me.Alm.FormatInfo = Nothing
        Me.Alm.HeaderText = "Alm"
        Me.Alm.MappingName = "aAlm"
        Me.Alm.NullText = ""
        Me.Alm.ReadOnly = True
        Me.Alm.Width = 35
        '
        'Dalm
        '
        Me.Dalm.Format = ""
        Me.Dalm.FormatInfo = Nothing
        Me.Dalm.HeaderText = "Almacén"
        Me.Dalm.MappingName = "aDal"
        Me.Dalm.NullText = ""
        Me.Dalm.ReadOnly = True
        Me.Dalm.Width = 202
        '
        'Status
        '
        Me.Status.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.Status.Format = ""
        Me.Status.FormatInfo = Nothing
        Me.Status.HeaderText = "S"
        Me.Status.MappingName = "aSta"
        Me.Status.NullText = ""
        Me.Status.ReadOnly = True
        Me.Status.Width = 20
        '
        'frmIar_AltTabRef
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(808, 668)
        Me.Controls.Add(Me.PicLogo)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.chkTodPos)
        Me.Controls.Add(Me.lblLoc)
        Me.Controls.Add(Me.chkBorTabRef)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.PBar1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_AltTabRef"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema interfase Pdv - Alta de Tabla de Referencia"
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.grdCdx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.lblLoc.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
