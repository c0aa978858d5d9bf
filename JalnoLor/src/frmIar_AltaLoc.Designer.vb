Namespace JalnoLor
Partial Class frmIar_AltaLoc
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ErrorProv As System.Windows.Forms.ErrorProvider
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtClave As System.Windows.Forms.TextBox
    Friend WithEvents cStrUrl As ControlTextBoxString.clase_TextBoxString
    Friend WithEvents cstrLoc As ControlTextBoxStringNup.clase_TextBoxStringNup
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuConLoc As System.Windows.Forms.MenuItem
    Friend WithEvents cstrLoc1 As ControlTextBoxStringNup.clase_TextBoxStringNup
    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkIva As System.Windows.Forms.CheckBox
    Friend WithEvents ctxtIva As ControlTextBoxDecimal.clase_TextBoxDecimal
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents cmbTipo As System.Windows.Forms.ComboBox
    Friend WithEvents lblS8 As System.Windows.Forms.Label
    Friend WithEvents lblS7 As System.Windows.Forms.Label
    Friend WithEvents lblS6 As System.Windows.Forms.Label
    Friend WithEvents lblS5 As System.Windows.Forms.Label
    Friend WithEvents lblS4 As System.Windows.Forms.Label
    Friend WithEvents lblS3 As System.Windows.Forms.Label
    Friend WithEvents lblS2 As System.Windows.Forms.Label
    Friend WithEvents lblS1 As System.Windows.Forms.Label
    Friend WithEvents btnS8 As System.Windows.Forms.Button
    Friend WithEvents btnS7 As System.Windows.Forms.Button
    Friend WithEvents btnS6 As System.Windows.Forms.Button
    Friend WithEvents btnS5 As System.Windows.Forms.Button
    Friend WithEvents btnS4 As System.Windows.Forms.Button
    Friend WithEvents btnS3 As System.Windows.Forms.Button
    Friend WithEvents btnS2 As System.Windows.Forms.Button
    Friend WithEvents btnS1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents rad1 As System.Windows.Forms.RadioButton
    Friend WithEvents rad0 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NuevoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents GuardarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents BorrarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ConsultarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PicLogo As System.Windows.Forms.PictureBox
    Friend WithEvents Label11 As System.Windows.Forms.Label

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede modificarse usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIar_AltaLoc))
        Me.ErrorProv = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.cstrLoc1 = New ControlTextBoxStringNup.clase_TextBoxStringNup
        Me.cStrUrl = New ControlTextBoxString.clase_TextBoxString
        Me.txtClave = New System.Windows.Forms.TextBox
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.mnuConLoc = New System.Windows.Forms.MenuItem
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.rad1 = New System.Windows.Forms.RadioButton
        Me.rad0 = New System.Windows.Forms.RadioButton
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ctxtIva = New ControlTextBoxDecimal.clase_TextBoxDecimal
        Me.cmbTipo = New System.Windows.Forms.ComboBox
        Me.lblS8 = New System.Windows.Forms.Label
        Me.lblS7 = New System.Windows.Forms.Label
        Me.lblS6 = New System.Windows.Forms.Label
        Me.lblS5 = New System.Windows.Forms.Label
        Me.lblS4 = New System.Windows.Forms.Label
        Me.lblS3 = New System.Windows.Forms.Label
        Me.lblS2 = New System.Windows.Forms.Label
        Me.lblS1 = New System.Windows.Forms.Label
        Me.btnS8 = New System.Windows.Forms.Button
        Me.btnS7 = New System.Windows.Forms.Button
        Me.btnS6 = New System.Windows.Forms.Button
        Me.btnS5 = New System.Windows.Forms.Button
        Me.btnS4 = New System.Windows.Forms.Button
        Me.btnS3 = New System.Windows.Forms.Button
        Me.btnS2 = New System.Windows.Forms.Button
        Me.btnS1 = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.chkIva = New System.Windows.Forms.CheckBox
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.NuevoToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.GuardarToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.BorrarToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ConsultarToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.PicLogo = New System.Windows.Forms.PictureBox
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ErrorProv
        '
        Me.ErrorProv.ContainerControl = Me
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label27)
        Me.GroupBox1.Controls.Add(Me.cstrLoc1)
        Me.GroupBox1.Controls.Add(Me.cStrUrl)
        Me.GroupBox1.Controls.Add(Me.txtClave)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 47)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(431, 117)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Label27
        '
        Me.Label27.ForeColor = System.Drawing.Color.Red
        Me.Label27.Location = New System.Drawing.Point(104, 24)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(308, 20)
        Me.Label27.TabIndex = 5
        Me.Label27.Text = "000 = Reservada por el sistema para LOCAL."
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.Label27, "000 = Esta PC")
        '
        'cstrLoc1
        '
        Me.cstrLoc1.Location = New System.Drawing.Point(80, 44)
        Me.cstrLoc1.MaxLength = 80
        Me.cstrLoc1.Name = "cstrLoc1"
        Me.cstrLoc1.Size = New System.Drawing.Size(332, 20)
        Me.cstrLoc1.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.cstrLoc1, "Nombre de la localización")
        '
        'cStrUrl
        '
        Me.cStrUrl.Location = New System.Drawing.Point(80, 64)
        Me.cStrUrl.MaxLength = 80
        Me.cStrUrl.Name = "cStrUrl"
        Me.cStrUrl.Size = New System.Drawing.Size(332, 20)
        Me.cStrUrl.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.cStrUrl, "Dirección URL ")
        '
        'txtClave
        '
        Me.txtClave.AllowDrop = True
        Me.txtClave.ContextMenu = Me.ContextMenu1
        Me.txtClave.Location = New System.Drawing.Point(80, 24)
        Me.txtClave.MaxLength = 3
        Me.txtClave.Name = "txtClave"
        Me.txtClave.Size = New System.Drawing.Size(24, 20)
        Me.txtClave.TabIndex = 0
        Me.txtClave.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuConLoc})
        '
        'mnuConLoc
        '
        Me.mnuConLoc.Index = 0
        Me.mnuConLoc.Text = "Consultar localizaciones"
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(77, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(224, 16)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "http://xxxxxxxxxxxxxxxxxx.no-ip.org:nnnnn"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 20)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "URL"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Localización"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Clave"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(303, 390)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(104, 20)
        Me.Label11.TabIndex = 52
        Me.Label11.Text = "Carpeta de ventas"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label11.Visible = False
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.rad1)
        Me.GroupBox8.Controls.Add(Me.rad0)
        Me.GroupBox8.Controls.Add(Me.PictureBox4)
        Me.GroupBox8.Controls.Add(Me.PictureBox1)
        Me.GroupBox8.Location = New System.Drawing.Point(161, 422)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(248, 40)
        Me.GroupBox8.TabIndex = 51
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Visible = False
        '
        'rad1
        '
        Me.rad1.Location = New System.Drawing.Point(168, 16)
        Me.rad1.Name = "rad1"
        Me.rad1.Size = New System.Drawing.Size(72, 16)
        Me.rad1.TabIndex = 1
        Me.rad1.Text = "Respaldo"
        Me.ToolTip1.SetToolTip(Me.rad1, "Carpeta de ventas respaldo del sistema")
        '
        'rad0
        '
        Me.rad0.Checked = True
        Me.rad0.Location = New System.Drawing.Point(40, 16)
        Me.rad0.Name = "rad0"
        Me.rad0.Size = New System.Drawing.Size(72, 16)
        Me.rad0.TabIndex = 0
        Me.rad0.TabStop = True
        Me.rad0.Text = "Standard"
        Me.ToolTip1.SetToolTip(Me.rad0, "Carpeta de ventas del sistema")
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(144, 16)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox4.TabIndex = 50
        Me.PictureBox4.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(16, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.TabIndex = 43
        Me.PictureBox1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox1, "Carpeta de ventas")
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
        '
        'ctxtIva
        '
        Me.ctxtIva.Location = New System.Drawing.Point(8, 8)
        Me.ctxtIva.MaxLength = 7
        Me.ctxtIva.Name = "ctxtIva"
        Me.ctxtIva.Size = New System.Drawing.Size(61, 20)
        Me.ctxtIva.TabIndex = 0
        Me.ctxtIva.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.ctxtIva, "Porcentaje de iva")
        '
        'cmbTipo
        '
        Me.cmbTipo.DisplayMember = "0"
        Me.cmbTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTipo.Items.AddRange(New Object() {"Alimentos", "Bebidas", "Cover", "Tienda", "Otros"})
        Me.cmbTipo.Location = New System.Drawing.Point(112, 40)
        Me.cmbTipo.Name = "cmbTipo"
        Me.cmbTipo.Size = New System.Drawing.Size(88, 21)
        Me.cmbTipo.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.cmbTipo, "Tipo de plu")
        Me.cmbTipo.ValueMember = "0"
        '
        'lblS8
        '
        Me.lblS8.ForeColor = System.Drawing.Color.DimGray
        Me.lblS8.Location = New System.Drawing.Point(40, 208)
        Me.lblS8.Name = "lblS8"
        Me.lblS8.Size = New System.Drawing.Size(73, 24)
        Me.lblS8.TabIndex = 15
        Me.lblS8.Text = "8"
        Me.lblS8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblS8, "Tipo de plu asignado")
        '
        'lblS7
        '
        Me.lblS7.ForeColor = System.Drawing.Color.DimGray
        Me.lblS7.Location = New System.Drawing.Point(40, 184)
        Me.lblS7.Name = "lblS7"
        Me.lblS7.Size = New System.Drawing.Size(73, 24)
        Me.lblS7.TabIndex = 14
        Me.lblS7.Text = "7"
        Me.lblS7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblS7, "Tipo de plu asignado")
        '
        'lblS6
        '
        Me.lblS6.ForeColor = System.Drawing.Color.DimGray
        Me.lblS6.Location = New System.Drawing.Point(40, 160)
        Me.lblS6.Name = "lblS6"
        Me.lblS6.Size = New System.Drawing.Size(73, 24)
        Me.lblS6.TabIndex = 13
        Me.lblS6.Text = "6"
        Me.lblS6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblS6, "Tipo de plu asignado")
        '
        'lblS5
        '
        Me.lblS5.ForeColor = System.Drawing.Color.DimGray
        Me.lblS5.Location = New System.Drawing.Point(40, 136)
        Me.lblS5.Name = "lblS5"
        Me.lblS5.Size = New System.Drawing.Size(73, 24)
        Me.lblS5.TabIndex = 12
        Me.lblS5.Text = "5"
        Me.lblS5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblS5, "Tipo de plu asignado")
        '
        'lblS4
        '
        Me.lblS4.ForeColor = System.Drawing.Color.DimGray
        Me.lblS4.Location = New System.Drawing.Point(40, 112)
        Me.lblS4.Name = "lblS4"
        Me.lblS4.Size = New System.Drawing.Size(73, 24)
        Me.lblS4.TabIndex = 11
        Me.lblS4.Text = "4"
        Me.lblS4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblS4, "Tipo de plu asignado")
        '
        'lblS3
        '
        Me.lblS3.ForeColor = System.Drawing.Color.DimGray
        Me.lblS3.Location = New System.Drawing.Point(40, 88)
        Me.lblS3.Name = "lblS3"
        Me.lblS3.Size = New System.Drawing.Size(73, 24)
        Me.lblS3.TabIndex = 10
        Me.lblS3.Text = "3"
        Me.lblS3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblS3, "Tipo de plu asignado")
        '
        'lblS2
        '
        Me.lblS2.ForeColor = System.Drawing.Color.DimGray
        Me.lblS2.Location = New System.Drawing.Point(40, 64)
        Me.lblS2.Name = "lblS2"
        Me.lblS2.Size = New System.Drawing.Size(73, 24)
        Me.lblS2.TabIndex = 9
        Me.lblS2.Text = "2"
        Me.lblS2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblS2, "Tipo de plu asignado")
        '
        'lblS1
        '
        Me.lblS1.ForeColor = System.Drawing.Color.DimGray
        Me.lblS1.Location = New System.Drawing.Point(40, 40)
        Me.lblS1.Name = "lblS1"
        Me.lblS1.Size = New System.Drawing.Size(73, 24)
        Me.lblS1.TabIndex = 8
        Me.lblS1.Text = "1"
        Me.lblS1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblS1, "Tipo de plu asignado")
        '
        'btnS8
        '
        Me.btnS8.Location = New System.Drawing.Point(8, 208)
        Me.btnS8.Name = "btnS8"
        Me.btnS8.Size = New System.Drawing.Size(24, 24)
        Me.btnS8.TabIndex = 8
        Me.btnS8.Text = "8"
        Me.ToolTip1.SetToolTip(Me.btnS8, "Supercategoria.  Clic para asignar tipo de plu.")
        '
        'btnS7
        '
        Me.btnS7.Location = New System.Drawing.Point(8, 184)
        Me.btnS7.Name = "btnS7"
        Me.btnS7.Size = New System.Drawing.Size(24, 24)
        Me.btnS7.TabIndex = 7
        Me.btnS7.Text = "7"
        Me.ToolTip1.SetToolTip(Me.btnS7, "Supercategoria.  Clic para asignar tipo de plu.")
        '
        'btnS6
        '
        Me.btnS6.Location = New System.Drawing.Point(8, 160)
        Me.btnS6.Name = "btnS6"
        Me.btnS6.Size = New System.Drawing.Size(24, 24)
        Me.btnS6.TabIndex = 6
        Me.btnS6.Text = "6"
        Me.ToolTip1.SetToolTip(Me.btnS6, "Supercategoria.  Clic para asignar tipo de plu.")
        '
        'btnS5
        '
        Me.btnS5.Location = New System.Drawing.Point(8, 136)
        Me.btnS5.Name = "btnS5"
        Me.btnS5.Size = New System.Drawing.Size(24, 24)
        Me.btnS5.TabIndex = 5
        Me.btnS5.Text = "5"
        Me.ToolTip1.SetToolTip(Me.btnS5, "Supercategoria.  Clic para asignar tipo de plu.")
        '
        'btnS4
        '
        Me.btnS4.Location = New System.Drawing.Point(8, 112)
        Me.btnS4.Name = "btnS4"
        Me.btnS4.Size = New System.Drawing.Size(24, 24)
        Me.btnS4.TabIndex = 4
        Me.btnS4.Text = "4"
        Me.ToolTip1.SetToolTip(Me.btnS4, "Supercategoria.  Clic para asignar tipo de plu.")
        '
        'btnS3
        '
        Me.btnS3.Location = New System.Drawing.Point(8, 88)
        Me.btnS3.Name = "btnS3"
        Me.btnS3.Size = New System.Drawing.Size(24, 24)
        Me.btnS3.TabIndex = 3
        Me.btnS3.Text = "3"
        Me.ToolTip1.SetToolTip(Me.btnS3, "Supercategoria.  Clic para asignar tipo de plu.")
        '
        'btnS2
        '
        Me.btnS2.Location = New System.Drawing.Point(8, 64)
        Me.btnS2.Name = "btnS2"
        Me.btnS2.Size = New System.Drawing.Size(24, 24)
        Me.btnS2.TabIndex = 2
        Me.btnS2.Text = "2"
        Me.ToolTip1.SetToolTip(Me.btnS2, "Supercategoria.  Clic para asignar tipo de plu.")
        '
        'btnS1
        '
        Me.btnS1.Location = New System.Drawing.Point(8, 40)
        Me.btnS1.Name = "btnS1"
        Me.btnS1.Size = New System.Drawing.Size(24, 24)
        Me.btnS1.TabIndex = 1
        Me.btnS1.Text = "1"
        Me.ToolTip1.SetToolTip(Me.btnS1, "Supercategoria.  Clic para asignar tipo de plu.")
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ctxtIva)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.chkIva)
        Me.GroupBox3.Location = New System.Drawing.Point(225, 170)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(215, 34)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(71, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 20)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "% Iva"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkIva
        '
        Me.chkIva.Location = New System.Drawing.Point(129, 12)
        Me.chkIva.Name = "chkIva"
        Me.chkIva.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIva.Size = New System.Drawing.Size(80, 16)
        Me.chkIva.TabIndex = 1
        Me.chkIva.Text = "Iva incluido"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label28)
        Me.GroupBox7.Controls.Add(Me.cmbTipo)
        Me.GroupBox7.Controls.Add(Me.lblS8)
        Me.GroupBox7.Controls.Add(Me.lblS7)
        Me.GroupBox7.Controls.Add(Me.lblS6)
        Me.GroupBox7.Controls.Add(Me.lblS5)
        Me.GroupBox7.Controls.Add(Me.lblS4)
        Me.GroupBox7.Controls.Add(Me.lblS3)
        Me.GroupBox7.Controls.Add(Me.lblS2)
        Me.GroupBox7.Controls.Add(Me.lblS1)
        Me.GroupBox7.Controls.Add(Me.btnS8)
        Me.GroupBox7.Controls.Add(Me.btnS7)
        Me.GroupBox7.Controls.Add(Me.btnS6)
        Me.GroupBox7.Controls.Add(Me.btnS5)
        Me.GroupBox7.Controls.Add(Me.btnS4)
        Me.GroupBox7.Controls.Add(Me.btnS3)
        Me.GroupBox7.Controls.Add(Me.btnS2)
        Me.GroupBox7.Controls.Add(Me.btnS1)
        Me.GroupBox7.Location = New System.Drawing.Point(9, 170)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(208, 240)
        Me.GroupBox7.TabIndex = 6
        Me.GroupBox7.TabStop = False
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(8, 16)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(192, 16)
        Me.Label28.TabIndex = 17
        Me.Label28.Text = "Asignar tipo de plu a supercategoria"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(22, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.NuevoToolStripButton, Me.GuardarToolStripButton, Me.BorrarToolStripButton, Me.ToolStripSeparator3, Me.ConsultarToolStripButton, Me.ToolStripSeparator1})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(446, 44)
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
        'ConsultarToolStripButton
        '
        Me.ConsultarToolStripButton.Image = CType(resources.GetObject("ConsultarToolStripButton.Image"), System.Drawing.Image)
        Me.ConsultarToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ConsultarToolStripButton.Name = "ConsultarToolStripButton"
        Me.ConsultarToolStripButton.Size = New System.Drawing.Size(62, 41)
        Me.ConsultarToolStripButton.Text = "&Consultar"
        Me.ConsultarToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ConsultarToolStripButton.ToolTipText = "Consultar localizaciones"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 44)
        '
        'PicLogo
        '
        Me.PicLogo.Image = CType(resources.GetObject("PicLogo.Image"), System.Drawing.Image)
        Me.PicLogo.Location = New System.Drawing.Point(9, 440)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(52, 22)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLogo.TabIndex = 151
        Me.PicLogo.TabStop = False
        '
        'frmIar_AltaLoc
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(446, 472)
        Me.Controls.Add(Me.PicLogo)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_AltaLoc"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema interfase Pdv - Alta de localizaciones"
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
