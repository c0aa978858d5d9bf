Namespace JalnoLor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIar_AltaCtaContab
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDesc As System.Windows.Forms.TextBox
    Friend WithEvents ErrorProv As System.Windows.Forms.ErrorProvider
    Friend WithEvents fraCta As System.Windows.Forms.GroupBox
    Friend WithEvents txtCc4 As System.Windows.Forms.TextBox
    Friend WithEvents txtCc3 As System.Windows.Forms.TextBox
    Friend WithEvents txtCc2 As System.Windows.Forms.TextBox
    Friend WithEvents txtCc1 As System.Windows.Forms.TextBox
    Friend WithEvents cmnCatCta As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuConCatCta As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbTip As System.Windows.Forms.ComboBox
    Friend WithEvents cmbNat As System.Windows.Forms.ComboBox
    Friend WithEvents lblNat As System.Windows.Forms.Label
    Friend WithEvents lblTip As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents fraCC As System.Windows.Forms.GroupBox
    Friend WithEvents grdCen As System.Windows.Forms.DataGrid
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents Clave As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Nombre As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents lblSub2 As System.Windows.Forms.Label
    Friend WithEvents lblSub1 As System.Windows.Forms.Label
    Friend WithEvents lblMayor As System.Windows.Forms.Label
    Friend WithEvents txtCodAgr As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmsCatSat As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ConCatSat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnGrabarNivInf As System.Windows.Forms.Button
    Friend WithEvents lblMon As System.Windows.Forms.Label
    Friend WithEvents txtMon As System.Windows.Forms.TextBox
    Friend WithEvents cmsCatMon As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ConsultarCatalogoDeMonedasSATToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblDesMon As System.Windows.Forms.Label
    Friend WithEvents cmbStaUuid As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnGrabarNivInfUuid As System.Windows.Forms.Button
    Friend WithEvents PicLogo As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NuevoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents GuardarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents BorrarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ConsultarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AltaCCToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents AsignarCCCCToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblSub3 As System.Windows.Forms.Label

    'El Diseñador de Windows Forms requiere el siguiente método
    'Puede modificarse utilizando el Diseñador de Windows Forms. No lo 
    'modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIar_AltaCtaContab))
        Me.txtDesc = New System.Windows.Forms.TextBox
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ErrorProv = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.fraCta = New System.Windows.Forms.GroupBox
        Me.txtCc1 = New System.Windows.Forms.TextBox
        Me.cmnCatCta = New System.Windows.Forms.ContextMenu
        Me.cmnuConCatCta = New System.Windows.Forms.MenuItem
        Me.txtCc4 = New System.Windows.Forms.TextBox
        Me.txtCc3 = New System.Windows.Forms.TextBox
        Me.txtCc2 = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmbTip = New System.Windows.Forms.ComboBox
        Me.cmbNat = New System.Windows.Forms.ComboBox
        Me.CheckBox10 = New System.Windows.Forms.CheckBox
        Me.CheckBox9 = New System.Windows.Forms.CheckBox
        Me.CheckBox8 = New System.Windows.Forms.CheckBox
        Me.CheckBox7 = New System.Windows.Forms.CheckBox
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.lblSub2 = New System.Windows.Forms.Label
        Me.lblSub1 = New System.Windows.Forms.Label
        Me.lblMayor = New System.Windows.Forms.Label
        Me.lblSub3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtCodAgr = New System.Windows.Forms.TextBox
        Me.cmsCatSat = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ConCatSat = New System.Windows.Forms.ToolStripMenuItem
        Me.btnGrabarNivInf = New System.Windows.Forms.Button
        Me.lblMon = New System.Windows.Forms.Label
        Me.txtMon = New System.Windows.Forms.TextBox
        Me.cmsCatMon = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ConsultarCatalogoDeMonedasSATToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.lblDesMon = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmbStaUuid = New System.Windows.Forms.ComboBox
        Me.btnGrabarNivInfUuid = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblMsg = New System.Windows.Forms.Label
        Me.grdCen = New System.Windows.Forms.DataGrid
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.Clave = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Nombre = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.fraCC = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblTip = New System.Windows.Forms.Label
        Me.lblNat = New System.Windows.Forms.Label
        Me.PicLogo = New System.Windows.Forms.PictureBox
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.NuevoToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.GuardarToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.BorrarToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ConsultarToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.AltaCCToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.AsignarCCCCToolStripButton2 = New System.Windows.Forms.ToolStripButton
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraCta.SuspendLayout()
        Me.cmsCatSat.SuspendLayout()
        Me.cmsCatMon.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.grdCen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraCC.SuspendLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtDesc
        '
        Me.txtDesc.Location = New System.Drawing.Point(104, 96)
        Me.txtDesc.MaxLength = 80
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(432, 20)
        Me.txtDesc.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.txtDesc, "Descripción de la cuenta contable")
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
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 20)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "Cuenta contable"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 20)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = "Descripción"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ErrorProv
        '
        Me.ErrorProv.ContainerControl = Me
        '
        'fraCta
        '
        Me.fraCta.Controls.Add(Me.txtCc1)
        Me.fraCta.Controls.Add(Me.txtCc4)
        Me.fraCta.Controls.Add(Me.txtCc3)
        Me.fraCta.Controls.Add(Me.txtCc2)
        Me.fraCta.Location = New System.Drawing.Point(104, 16)
        Me.fraCta.Name = "fraCta"
        Me.fraCta.Size = New System.Drawing.Size(144, 32)
        Me.fraCta.TabIndex = 0
        Me.fraCta.TabStop = False
        '
        'txtCc1
        '
        Me.txtCc1.ContextMenu = Me.cmnCatCta
        Me.txtCc1.Location = New System.Drawing.Point(8, 8)
        Me.txtCc1.MaxLength = 4
        Me.txtCc1.Name = "txtCc1"
        Me.txtCc1.Size = New System.Drawing.Size(32, 20)
        Me.txtCc1.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtCc1, "Clic derecho para consultar cuentas")
        '
        'cmnCatCta
        '
        Me.cmnCatCta.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuConCatCta})
        '
        'cmnuConCatCta
        '
        Me.cmnuConCatCta.Index = 0
        Me.cmnuConCatCta.Text = "Consultar catálogo de cuentas"
        '
        'txtCc4
        '
        Me.txtCc4.Location = New System.Drawing.Point(104, 8)
        Me.txtCc4.MaxLength = 4
        Me.txtCc4.Name = "txtCc4"
        Me.txtCc4.Size = New System.Drawing.Size(32, 20)
        Me.txtCc4.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtCc4, "SubCuenta3")
        '
        'txtCc3
        '
        Me.txtCc3.Location = New System.Drawing.Point(72, 8)
        Me.txtCc3.MaxLength = 4
        Me.txtCc3.Name = "txtCc3"
        Me.txtCc3.Size = New System.Drawing.Size(32, 20)
        Me.txtCc3.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.txtCc3, "SubCuenta2")
        '
        'txtCc2
        '
        Me.txtCc2.Location = New System.Drawing.Point(40, 8)
        Me.txtCc2.MaxLength = 4
        Me.txtCc2.Name = "txtCc2"
        Me.txtCc2.Size = New System.Drawing.Size(32, 20)
        Me.txtCc2.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtCc2, "SubCuenta1")
        '
        'cmbTip
        '
        Me.cmbTip.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTip.Items.AddRange(New Object() {"Balance", "Resultados", "Orden"})
        Me.cmbTip.Location = New System.Drawing.Point(104, 202)
        Me.cmbTip.Name = "cmbTip"
        Me.cmbTip.Size = New System.Drawing.Size(88, 21)
        Me.cmbTip.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.cmbTip, "Tipo de cuenta")
        '
        'cmbNat
        '
        Me.cmbNat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNat.Items.AddRange(New Object() {"Deudora", "Acreedora"})
        Me.cmbNat.Location = New System.Drawing.Point(200, 202)
        Me.cmbNat.Name = "cmbNat"
        Me.cmbNat.Size = New System.Drawing.Size(80, 21)
        Me.cmbNat.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.cmbNat, "Naturaleza de la cuenta")
        '
        'CheckBox10
        '
        Me.CheckBox10.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckBox10.Location = New System.Drawing.Point(149, 6)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(24, 33)
        Me.CheckBox10.TabIndex = 58
        Me.CheckBox10.Text = "10"
        Me.CheckBox10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.CheckBox10, "Centro de costo")
        '
        'CheckBox9
        '
        Me.CheckBox9.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckBox9.Location = New System.Drawing.Point(133, 6)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(16, 33)
        Me.CheckBox9.TabIndex = 57
        Me.CheckBox9.Text = "9"
        Me.CheckBox9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.CheckBox9, "Centro de costo")
        '
        'CheckBox8
        '
        Me.CheckBox8.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckBox8.Location = New System.Drawing.Point(117, 6)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(16, 33)
        Me.CheckBox8.TabIndex = 56
        Me.CheckBox8.Text = "8"
        Me.CheckBox8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.CheckBox8, "Centro de costo")
        '
        'CheckBox7
        '
        Me.CheckBox7.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckBox7.Location = New System.Drawing.Point(101, 6)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(16, 33)
        Me.CheckBox7.TabIndex = 55
        Me.CheckBox7.Text = "7"
        Me.CheckBox7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.CheckBox7, "Centro de costo")
        '
        'CheckBox6
        '
        Me.CheckBox6.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckBox6.Location = New System.Drawing.Point(85, 6)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(16, 33)
        Me.CheckBox6.TabIndex = 54
        Me.CheckBox6.Text = "6"
        Me.CheckBox6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.CheckBox6, "Centro de costo")
        '
        'CheckBox5
        '
        Me.CheckBox5.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckBox5.Location = New System.Drawing.Point(69, 6)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(16, 33)
        Me.CheckBox5.TabIndex = 53
        Me.CheckBox5.Text = "5"
        Me.CheckBox5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.CheckBox5, "Centro de costo")
        '
        'CheckBox4
        '
        Me.CheckBox4.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckBox4.Location = New System.Drawing.Point(53, 6)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(16, 33)
        Me.CheckBox4.TabIndex = 52
        Me.CheckBox4.Text = "4"
        Me.CheckBox4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.CheckBox4, "Centro de costo")
        '
        'CheckBox3
        '
        Me.CheckBox3.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckBox3.Location = New System.Drawing.Point(37, 6)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(16, 33)
        Me.CheckBox3.TabIndex = 51
        Me.CheckBox3.Text = "3"
        Me.CheckBox3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.CheckBox3, "Centro de costo")
        '
        'CheckBox2
        '
        Me.CheckBox2.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckBox2.Location = New System.Drawing.Point(21, 6)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(16, 33)
        Me.CheckBox2.TabIndex = 50
        Me.CheckBox2.Text = "2"
        Me.CheckBox2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.CheckBox2, "Centro de costo")
        '
        'CheckBox1
        '
        Me.CheckBox1.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckBox1.Location = New System.Drawing.Point(109, 136)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(16, 32)
        Me.CheckBox1.TabIndex = 49
        Me.CheckBox1.Text = "1"
        Me.CheckBox1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.CheckBox1, "Centro de costo")
        '
        'lblSub2
        '
        Me.lblSub2.AutoSize = True
        Me.lblSub2.ForeColor = System.Drawing.Color.Green
        Me.lblSub2.Location = New System.Drawing.Point(256, 53)
        Me.lblSub2.Name = "lblSub2"
        Me.lblSub2.Size = New System.Drawing.Size(111, 13)
        Me.lblSub2.TabIndex = 55
        Me.lblSub2.Text = "MONEDA NACIONAL"
        Me.lblSub2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblSub2, "Sub Cuenta 2")
        '
        'lblSub1
        '
        Me.lblSub1.AutoSize = True
        Me.lblSub1.ForeColor = System.Drawing.Color.Blue
        Me.lblSub1.Location = New System.Drawing.Point(256, 38)
        Me.lblSub1.Name = "lblSub1"
        Me.lblSub1.Size = New System.Drawing.Size(48, 13)
        Me.lblSub1.TabIndex = 54
        Me.lblSub1.Text = "MATRIZ"
        Me.lblSub1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblSub1, "Sub Cuenta 1")
        '
        'lblMayor
        '
        Me.lblMayor.AutoSize = True
        Me.lblMayor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMayor.ForeColor = System.Drawing.Color.DarkOrange
        Me.lblMayor.Location = New System.Drawing.Point(256, 24)
        Me.lblMayor.Name = "lblMayor"
        Me.lblMayor.Size = New System.Drawing.Size(57, 13)
        Me.lblMayor.TabIndex = 53
        Me.lblMayor.Text = "BANCOS"
        Me.lblMayor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblMayor, "Cuenta de Mayor")
        '
        'lblSub3
        '
        Me.lblSub3.AutoSize = True
        Me.lblSub3.ForeColor = System.Drawing.Color.Red
        Me.lblSub3.Location = New System.Drawing.Point(256, 69)
        Me.lblSub3.Name = "lblSub3"
        Me.lblSub3.Size = New System.Drawing.Size(59, 13)
        Me.lblSub3.TabIndex = 56
        Me.lblSub3.Text = "BANAMEX"
        Me.lblSub3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblSub3, "Sub Cuenta 3")
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 50)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 20)
        Me.Label4.TabIndex = 57
        Me.Label4.Text = "Código Agrup SAT"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.Label4, "Codigo agupador del SAT")
        '
        'txtCodAgr
        '
        Me.txtCodAgr.ContextMenuStrip = Me.cmsCatSat
        Me.txtCodAgr.Location = New System.Drawing.Point(112, 50)
        Me.txtCodAgr.MaxLength = 80
        Me.txtCodAgr.Name = "txtCodAgr"
        Me.txtCodAgr.Size = New System.Drawing.Size(42, 20)
        Me.txtCodAgr.TabIndex = 4
        Me.txtCodAgr.Text = "252.17"
        Me.ToolTip1.SetToolTip(Me.txtCodAgr, "Clic derecho para consultar catálogo de código agrupador del SAT")
        '
        'cmsCatSat
        '
        Me.cmsCatSat.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConCatSat})
        Me.cmsCatSat.Name = "cmsCatSat"
        Me.cmsCatSat.Size = New System.Drawing.Size(217, 26)
        '
        'ConCatSat
        '
        Me.ConCatSat.Name = "ConCatSat"
        Me.ConCatSat.Size = New System.Drawing.Size(216, 22)
        Me.ConCatSat.Text = "Consultar catálogo del SAT"
        '
        'btnGrabarNivInf
        '
        Me.btnGrabarNivInf.Image = CType(resources.GetObject("btnGrabarNivInf.Image"), System.Drawing.Image)
        Me.btnGrabarNivInf.Location = New System.Drawing.Point(157, 48)
        Me.btnGrabarNivInf.Name = "btnGrabarNivInf"
        Me.btnGrabarNivInf.Size = New System.Drawing.Size(32, 23)
        Me.btnGrabarNivInf.TabIndex = 58
        Me.ToolTip1.SetToolTip(Me.btnGrabarNivInf, "Grabar código agrupador SAT en todos los niveles inferiores")
        Me.btnGrabarNivInf.UseVisualStyleBackColor = True
        '
        'lblMon
        '
        Me.lblMon.Location = New System.Drawing.Point(8, 245)
        Me.lblMon.Name = "lblMon"
        Me.lblMon.Size = New System.Drawing.Size(96, 20)
        Me.lblMon.TabIndex = 59
        Me.lblMon.Text = "Moneda"
        Me.lblMon.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblMon, "Moneda")
        '
        'txtMon
        '
        Me.txtMon.ContextMenuStrip = Me.cmsCatMon
        Me.txtMon.Location = New System.Drawing.Point(104, 245)
        Me.txtMon.MaxLength = 3
        Me.txtMon.Name = "txtMon"
        Me.txtMon.Size = New System.Drawing.Size(40, 20)
        Me.txtMon.TabIndex = 60
        Me.txtMon.Text = "MXN"
        Me.ToolTip1.SetToolTip(Me.txtMon, "Clave moneda SAT.  Clic derecho para consultar catálogo de monedas SAT")
        '
        'cmsCatMon
        '
        Me.cmsCatMon.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConsultarCatalogoDeMonedasSATToolStripMenuItem})
        Me.cmsCatMon.Name = "cmsCatMon"
        Me.cmsCatMon.Size = New System.Drawing.Size(266, 26)
        '
        'ConsultarCatalogoDeMonedasSATToolStripMenuItem
        '
        Me.ConsultarCatalogoDeMonedasSATToolStripMenuItem.Name = "ConsultarCatalogoDeMonedasSATToolStripMenuItem"
        Me.ConsultarCatalogoDeMonedasSATToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.ConsultarCatalogoDeMonedasSATToolStripMenuItem.Text = "&Consultar catálogo de monedas SAT"
        '
        'lblDesMon
        '
        Me.lblDesMon.ForeColor = System.Drawing.Color.DarkGray
        Me.lblDesMon.Location = New System.Drawing.Point(144, 245)
        Me.lblDesMon.Name = "lblDesMon"
        Me.lblDesMon.Size = New System.Drawing.Size(392, 20)
        Me.lblDesMon.TabIndex = 61
        Me.lblDesMon.Text = "PESOS"
        Me.lblDesMon.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblDesMon, "Descripción de moneda")
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 70)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 20)
        Me.Label6.TabIndex = 62
        Me.Label6.Text = "Solicitar Uuid"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.Label6, "Requisito del SAT cuando solicita auxiliar de folios")
        '
        'cmbStaUuid
        '
        Me.cmbStaUuid.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStaUuid.FormattingEnabled = True
        Me.cmbStaUuid.Items.AddRange(New Object() {"No", "Si"})
        Me.cmbStaUuid.Location = New System.Drawing.Point(112, 69)
        Me.cmbStaUuid.Name = "cmbStaUuid"
        Me.cmbStaUuid.Size = New System.Drawing.Size(42, 21)
        Me.cmbStaUuid.TabIndex = 63
        Me.ToolTip1.SetToolTip(Me.cmbStaUuid, "Solicitar Uuid")
        '
        'btnGrabarNivInfUuid
        '
        Me.btnGrabarNivInfUuid.Image = CType(resources.GetObject("btnGrabarNivInfUuid.Image"), System.Drawing.Image)
        Me.btnGrabarNivInfUuid.Location = New System.Drawing.Point(157, 69)
        Me.btnGrabarNivInfUuid.Name = "btnGrabarNivInfUuid"
        Me.btnGrabarNivInfUuid.Size = New System.Drawing.Size(32, 23)
        Me.btnGrabarNivInfUuid.TabIndex = 64
        Me.ToolTip1.SetToolTip(Me.btnGrabarNivInfUuid, "Grabar status de solicitar Uuid en todos los niveles inferiores")
        Me.btnGrabarNivInfUuid.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnGrabarNivInfUuid)
        Me.GroupBox1.Controls.Add(Me.cmbStaUuid)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.lblDesMon)
        Me.GroupBox1.Controls.Add(Me.txtMon)
        Me.GroupBox1.Controls.Add(Me.CheckBox1)
        Me.GroupBox1.Controls.Add(Me.lblMon)
        Me.GroupBox1.Controls.Add(Me.btnGrabarNivInf)
        Me.GroupBox1.Controls.Add(Me.txtCodAgr)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.lblSub3)
        Me.GroupBox1.Controls.Add(Me.lblSub2)
        Me.GroupBox1.Controls.Add(Me.lblSub1)
        Me.GroupBox1.Controls.Add(Me.lblMayor)
        Me.GroupBox1.Controls.Add(Me.lblMsg)
        Me.GroupBox1.Controls.Add(Me.grdCen)
        Me.GroupBox1.Controls.Add(Me.fraCC)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.fraCta)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtDesc)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.lblTip)
        Me.GroupBox1.Controls.Add(Me.cmbTip)
        Me.GroupBox1.Controls.Add(Me.cmbNat)
        Me.GroupBox1.Controls.Add(Me.lblNat)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 47)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(545, 276)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(248, 21)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(288, 67)
        Me.lblMsg.TabIndex = 52
        '
        'grdCen
        '
        Me.grdCen.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdCen.CaptionForeColor = System.Drawing.Color.White
        Me.grdCen.CaptionVisible = False
        Me.grdCen.DataMember = ""
        Me.grdCen.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdCen.Location = New System.Drawing.Point(288, 128)
        Me.grdCen.Name = "grdCen"
        Me.grdCen.ReadOnly = True
        Me.grdCen.SelectionBackColor = System.Drawing.SystemColors.ActiveBorder
        Me.grdCen.Size = New System.Drawing.Size(248, 111)
        Me.grdCen.TabIndex = 51
        Me.grdCen.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.DataGridTableStyle1.DataGrid = Me.grdCen
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.Clave, Me.Nombre})
        Me.DataGridTableStyle1.HeaderBackColor = System.Drawing.Color.DodgerBlue
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.Window
        Me.DataGridTableStyle1.MappingName = "grdCen"
        Me.DataGridTableStyle1.ReadOnly = True
        Me.DataGridTableStyle1.RowHeadersVisible = False
        '
        'Clave
        '
        Me.Clave.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.Clave.Format = ""
        Me.Clave.FormatInfo = Nothing
        Me.Clave.HeaderText = "Clave"
        Me.Clave.MappingName = "CntCec_Clave"
        Me.Clave.NullText = ""
        Me.Clave.ReadOnly = True
        Me.Clave.Width = 40
        '
        'Nombre
        '
        Me.Nombre.Format = ""
        Me.Nombre.FormatInfo = Nothing
        Me.Nombre.HeaderText = "Centros de costo"
        Me.Nombre.MappingName = "CntCec_Nombre"
        Me.Nombre.NullText = ""
        Me.Nombre.ReadOnly = True
        Me.Nombre.Width = 195
        '
        'fraCC
        '
        Me.fraCC.Controls.Add(Me.CheckBox10)
        Me.fraCC.Controls.Add(Me.CheckBox9)
        Me.fraCC.Controls.Add(Me.CheckBox8)
        Me.fraCC.Controls.Add(Me.CheckBox7)
        Me.fraCC.Controls.Add(Me.CheckBox6)
        Me.fraCC.Controls.Add(Me.CheckBox5)
        Me.fraCC.Controls.Add(Me.CheckBox4)
        Me.fraCC.Controls.Add(Me.CheckBox3)
        Me.fraCC.Controls.Add(Me.CheckBox2)
        Me.fraCC.Location = New System.Drawing.Point(104, 129)
        Me.fraCC.Name = "fraCC"
        Me.fraCC.Size = New System.Drawing.Size(187, 48)
        Me.fraCC.TabIndex = 49
        Me.fraCC.TabStop = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 152)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 20)
        Me.Label5.TabIndex = 46
        Me.Label5.Text = "Centros de costo"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTip
        '
        Me.lblTip.Location = New System.Drawing.Point(104, 186)
        Me.lblTip.Name = "lblTip"
        Me.lblTip.Size = New System.Drawing.Size(88, 16)
        Me.lblTip.TabIndex = 42
        Me.lblTip.Text = "Tipo de cuenta"
        '
        'lblNat
        '
        Me.lblNat.Location = New System.Drawing.Point(200, 186)
        Me.lblNat.Name = "lblNat"
        Me.lblNat.Size = New System.Drawing.Size(80, 16)
        Me.lblNat.TabIndex = 44
        Me.lblNat.Text = "Naturaleza"
        '
        'PicLogo
        '
        Me.PicLogo.Image = CType(resources.GetObject("PicLogo.Image"), System.Drawing.Image)
        Me.PicLogo.Location = New System.Drawing.Point(12, 380)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(52, 22)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLogo.TabIndex = 148
        Me.PicLogo.TabStop = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(22, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.NuevoToolStripButton, Me.GuardarToolStripButton, Me.BorrarToolStripButton, Me.ConsultarToolStripButton, Me.ToolStripSeparator3, Me.AltaCCToolStripButton1, Me.AsignarCCCCToolStripButton2})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(563, 44)
        Me.ToolStrip1.TabIndex = 149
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
        'BorrarToolStripButton
        '
        Me.BorrarToolStripButton.Image = CType(resources.GetObject("BorrarToolStripButton.Image"), System.Drawing.Image)
        Me.BorrarToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BorrarToolStripButton.Name = "BorrarToolStripButton"
        Me.BorrarToolStripButton.Size = New System.Drawing.Size(43, 41)
        Me.BorrarToolStripButton.Text = "&Borrar"
        Me.BorrarToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ConsultarToolStripButton
        '
        Me.ConsultarToolStripButton.Image = CType(resources.GetObject("ConsultarToolStripButton.Image"), System.Drawing.Image)
        Me.ConsultarToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ConsultarToolStripButton.Name = "ConsultarToolStripButton"
        Me.ConsultarToolStripButton.Size = New System.Drawing.Size(62, 41)
        Me.ConsultarToolStripButton.Text = "&Consultar"
        Me.ConsultarToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ConsultarToolStripButton.ToolTipText = "Consultar cuentas contables"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 44)
        '
        'AltaCCToolStripButton1
        '
        Me.AltaCCToolStripButton1.Image = CType(resources.GetObject("AltaCCToolStripButton1.Image"), System.Drawing.Image)
        Me.AltaCCToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AltaCCToolStripButton1.Name = "AltaCCToolStripButton1"
        Me.AltaCCToolStripButton1.Size = New System.Drawing.Size(51, 41)
        Me.AltaCCToolStripButton1.Text = "Alta CC"
        Me.AltaCCToolStripButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.AltaCCToolStripButton1.ToolTipText = "Alta centros de costo"
        '
        'AsignarCCCCToolStripButton2
        '
        Me.AsignarCCCCToolStripButton2.Image = CType(resources.GetObject("AsignarCCCCToolStripButton2.Image"), System.Drawing.Image)
        Me.AsignarCCCCToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AsignarCCCCToolStripButton2.Name = "AsignarCCCCToolStripButton2"
        Me.AsignarCCCCToolStripButton2.Size = New System.Drawing.Size(70, 41)
        Me.AsignarCCCCToolStripButton2.Text = "Asignar CC"
        Me.AsignarCCCCToolStripButton2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.AsignarCCCCToolStripButton2.ToolTipText = "Asignar centros de costo"
        '
        'frmIar_AltaCtaContab
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(563, 414)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PicLogo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_AltaCtaContab"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema Interfase Pdv - Alta de Cuenta Contable"
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraCta.ResumeLayout(False)
        Me.fraCta.PerformLayout()
        Me.cmsCatSat.ResumeLayout(False)
        Me.cmsCatMon.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.grdCen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraCC.ResumeLayout(False)
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
