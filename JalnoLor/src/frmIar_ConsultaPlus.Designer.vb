Namespace JalnoLor
Partial Class frmIar_ConsultaPlus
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

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtNombre As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Clave As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Nombre As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents grdIns As System.Windows.Forms.DataGrid
    Friend WithEvents Nomb As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents cmnuSel As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuConSel As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuConGpo As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuGpo As System.Windows.Forms.MenuItem
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ctxtPluIni As ControlTextBoxEntero.clase_TextBoxEntero
    Friend WithEvents ctxtPluFin As ControlTextBoxEntero.clase_TextBoxEntero
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblTot As System.Windows.Forms.Label
    Friend WithEvents lblSup As System.Windows.Forms.Label
    Friend WithEvents lblCat As System.Windows.Forms.Label
    Friend WithEvents lblSub As System.Windows.Forms.Label
    Friend WithEvents lblPlu As System.Windows.Forms.Label
    Friend WithEvents Plu As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents NombCto As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Pre1 As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Pre2 As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Pre3 As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rad1 As System.Windows.Forms.RadioButton
    Friend WithEvents rad2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents radP2 As System.Windows.Forms.RadioButton
    Friend WithEvents radP1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents radC2 As System.Windows.Forms.RadioButton
    Friend WithEvents radC1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents Plux As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents DescPlu As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents NomCort As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Prec1 As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Prec2 As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NuevoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImprimirToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents InsertarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PicLogo As System.Windows.Forms.PictureBox
    Friend WithEvents Prec3 As JalnoLor.DataGridTextBoxColumnNoActiveCell

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede modificarse usando el Diseñador de Windows Forms.
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIar_ConsultaPlus))
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtNombre = New System.Windows.Forms.TextBox
        Me.lblTot = New System.Windows.Forms.Label
        Me.lblSup = New System.Windows.Forms.Label
        Me.lblCat = New System.Windows.Forms.Label
        Me.lblSub = New System.Windows.Forms.Label
        Me.lblPlu = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.ctxtPluIni = New ControlTextBoxEntero.clase_TextBoxEntero
        Me.ctxtPluFin = New ControlTextBoxEntero.clase_TextBoxEntero
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.rad1 = New System.Windows.Forms.RadioButton
        Me.rad2 = New System.Windows.Forms.RadioButton
        Me.radP2 = New System.Windows.Forms.RadioButton
        Me.radP1 = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.radC2 = New System.Windows.Forms.RadioButton
        Me.radC1 = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.cmnuConGpo = New System.Windows.Forms.ContextMenu
        Me.cmnuGpo = New System.Windows.Forms.MenuItem
        Me.cmnuSel = New System.Windows.Forms.ContextMenu
        Me.mnuConSel = New System.Windows.Forms.MenuItem
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.grdIns = New System.Windows.Forms.DataGrid
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.Plux = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.DescPlu = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.NomCort = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Prec1 = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Prec2 = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Prec3 = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.NuevoToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ImprimirToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.InsertarToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.PicLogo = New System.Windows.Forms.PictureBox
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.grdIns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'imlToolBar
        '
        Me.imlToolBar.ImageStream = CType(resources.GetObject("imlToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlToolBar.TransparentColor = System.Drawing.Color.Transparent
        Me.imlToolBar.Images.SetKeyName(0, "")
        Me.imlToolBar.Images.SetKeyName(1, "")
        Me.imlToolBar.Images.SetKeyName(2, "")
        Me.imlToolBar.Images.SetKeyName(3, "")
        '
        'txtNombre
        '
        Me.txtNombre.Location = New System.Drawing.Point(8, 24)
        Me.txtNombre.MaxLength = 60
        Me.txtNombre.Name = "txtNombre"
        Me.txtNombre.Size = New System.Drawing.Size(200, 20)
        Me.txtNombre.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtNombre, "Nombre")
        '
        'lblTot
        '
        Me.lblTot.Location = New System.Drawing.Point(8, 24)
        Me.lblTot.Name = "lblTot"
        Me.lblTot.Size = New System.Drawing.Size(80, 16)
        Me.lblTot.TabIndex = 71
        Me.lblTot.Text = "1.00"
        Me.lblTot.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblTot, "Total de registros")
        '
        'lblSup
        '
        Me.lblSup.Location = New System.Drawing.Point(96, 24)
        Me.lblSup.Name = "lblSup"
        Me.lblSup.Size = New System.Drawing.Size(48, 16)
        Me.lblSup.TabIndex = 70
        Me.lblSup.Text = "1"
        Me.lblSup.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblSup, "SuperCategorias")
        '
        'lblCat
        '
        Me.lblCat.Location = New System.Drawing.Point(144, 24)
        Me.lblCat.Name = "lblCat"
        Me.lblCat.Size = New System.Drawing.Size(48, 16)
        Me.lblCat.TabIndex = 69
        Me.lblCat.Text = "1"
        Me.lblCat.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblCat, "Categorias")
        '
        'lblSub
        '
        Me.lblSub.Location = New System.Drawing.Point(192, 24)
        Me.lblSub.Name = "lblSub"
        Me.lblSub.Size = New System.Drawing.Size(48, 16)
        Me.lblSub.TabIndex = 72
        Me.lblSub.Text = "1"
        Me.lblSub.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblSub, "SubCategorias")
        '
        'lblPlu
        '
        Me.lblPlu.Location = New System.Drawing.Point(240, 24)
        Me.lblPlu.Name = "lblPlu"
        Me.lblPlu.Size = New System.Drawing.Size(48, 16)
        Me.lblPlu.TabIndex = 73
        Me.lblPlu.Text = "1"
        Me.lblPlu.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblPlu, "Plus")
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(48, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 16)
        Me.Label7.TabIndex = 82
        Me.Label7.Text = "Plu final"
        Me.ToolTip1.SetToolTip(Me.Label7, "Plu final")
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(8, 8)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(40, 16)
        Me.Label10.TabIndex = 79
        Me.Label10.Text = "Plu inic"
        Me.ToolTip1.SetToolTip(Me.Label10, "Plu inicial")
        '
        'ctxtPluIni
        '
        Me.ctxtPluIni.Location = New System.Drawing.Point(8, 24)
        Me.ctxtPluIni.MaxLength = 5
        Me.ctxtPluIni.Name = "ctxtPluIni"
        Me.ctxtPluIni.Size = New System.Drawing.Size(40, 20)
        Me.ctxtPluIni.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.ctxtPluIni, "Plu inicial")
        '
        'ctxtPluFin
        '
        Me.ctxtPluFin.Location = New System.Drawing.Point(48, 24)
        Me.ctxtPluFin.MaxLength = 5
        Me.ctxtPluFin.Name = "ctxtPluFin"
        Me.ctxtPluFin.Size = New System.Drawing.Size(40, 20)
        Me.ctxtPluFin.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.ctxtPluFin, "Plu final")
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(96, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 16)
        Me.Label9.TabIndex = 77
        Me.Label9.Text = "Sup"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label9, "Supercategorias")
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(144, 8)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 16)
        Me.Label11.TabIndex = 76
        Me.Label11.Text = "Cat"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label11, "Categorias")
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(192, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(48, 16)
        Me.Label12.TabIndex = 75
        Me.Label12.Text = "Sub"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label12, "Subcategorias")
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(240, 8)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(48, 16)
        Me.Label13.TabIndex = 74
        Me.Label13.Text = "Plus"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label13, "Plus")
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 76
        Me.Label1.Text = "Modificador"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.Label1, "Modificadores")
        '
        'rad1
        '
        Me.rad1.Checked = True
        Me.rad1.Location = New System.Drawing.Point(8, 27)
        Me.rad1.Name = "rad1"
        Me.rad1.Size = New System.Drawing.Size(32, 16)
        Me.rad1.TabIndex = 0
        Me.rad1.TabStop = True
        Me.rad1.Text = "S"
        Me.ToolTip1.SetToolTip(Me.rad1, "Si incluir modificadores")
        '
        'rad2
        '
        Me.rad2.Location = New System.Drawing.Point(40, 27)
        Me.rad2.Name = "rad2"
        Me.rad2.Size = New System.Drawing.Size(32, 16)
        Me.rad2.TabIndex = 1
        Me.rad2.Text = "N"
        Me.ToolTip1.SetToolTip(Me.rad2, "No incluir modificadores")
        '
        'radP2
        '
        Me.radP2.Location = New System.Drawing.Point(40, 27)
        Me.radP2.Name = "radP2"
        Me.radP2.Size = New System.Drawing.Size(32, 16)
        Me.radP2.TabIndex = 1
        Me.radP2.Text = "N"
        Me.ToolTip1.SetToolTip(Me.radP2, "No incluir plus de pago")
        '
        'radP1
        '
        Me.radP1.Checked = True
        Me.radP1.Location = New System.Drawing.Point(8, 27)
        Me.radP1.Name = "radP1"
        Me.radP1.Size = New System.Drawing.Size(32, 16)
        Me.radP1.TabIndex = 0
        Me.radP1.TabStop = True
        Me.radP1.Text = "S"
        Me.ToolTip1.SetToolTip(Me.radP1, "Si incluir plus de pago")
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 76
        Me.Label3.Text = "Plu de pago"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.Label3, "Plu de pago")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.txtNombre)
        Me.GroupBox2.Location = New System.Drawing.Point(494, 563)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(216, 48)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox2, "Filtro por nombre")
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Búsqueda por nombre"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.lblTot)
        Me.GroupBox4.Controls.Add(Me.lblSup)
        Me.GroupBox4.Controls.Add(Me.lblCat)
        Me.GroupBox4.Controls.Add(Me.lblSub)
        Me.GroupBox4.Controls.Add(Me.lblPlu)
        Me.GroupBox4.Location = New System.Drawing.Point(414, 611)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(296, 48)
        Me.GroupBox4.TabIndex = 67
        Me.GroupBox4.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox4, "Totales")
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(8, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 16)
        Me.Label8.TabIndex = 78
        Me.Label8.Text = "Total"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rad2)
        Me.GroupBox3.Controls.Add(Me.rad1)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Location = New System.Drawing.Point(254, 563)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(80, 48)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox3, "Filtro para excluir modificadores")
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.radP2)
        Me.GroupBox5.Controls.Add(Me.radP1)
        Me.GroupBox5.Controls.Add(Me.Label3)
        Me.GroupBox5.Location = New System.Drawing.Point(334, 563)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(80, 48)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox5, "Filtro para excluir formas de pago")
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.radC2)
        Me.GroupBox6.Controls.Add(Me.radC1)
        Me.GroupBox6.Controls.Add(Me.Label4)
        Me.GroupBox6.Location = New System.Drawing.Point(414, 563)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(80, 48)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox6, "Filtro para incluir solo categorias")
        '
        'radC2
        '
        Me.radC2.Checked = True
        Me.radC2.Location = New System.Drawing.Point(40, 27)
        Me.radC2.Name = "radC2"
        Me.radC2.Size = New System.Drawing.Size(32, 16)
        Me.radC2.TabIndex = 1
        Me.radC2.TabStop = True
        Me.radC2.Text = "N"
        Me.ToolTip1.SetToolTip(Me.radC2, "No incluir todo")
        '
        'radC1
        '
        Me.radC1.Location = New System.Drawing.Point(8, 27)
        Me.radC1.Name = "radC1"
        Me.radC1.Size = New System.Drawing.Size(32, 16)
        Me.radC1.TabIndex = 0
        Me.radC1.Text = "S"
        Me.ToolTip1.SetToolTip(Me.radC1, "Si incluir solo categorias")
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.TabIndex = 76
        Me.Label4.Text = "Categorias"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.Label4, "Categorias")
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label7)
        Me.GroupBox7.Controls.Add(Me.Label10)
        Me.GroupBox7.Controls.Add(Me.ctxtPluIni)
        Me.GroupBox7.Controls.Add(Me.ctxtPluFin)
        Me.GroupBox7.Location = New System.Drawing.Point(158, 563)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(96, 48)
        Me.GroupBox7.TabIndex = 4
        Me.GroupBox7.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox7, "Filtro por rango de plus")
        '
        'cmnuConGpo
        '
        Me.cmnuConGpo.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuGpo})
        '
        'cmnuGpo
        '
        Me.cmnuGpo.Index = 0
        Me.cmnuGpo.Text = "&Consultar grupos"
        '
        'cmnuSel
        '
        Me.cmnuSel.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuConSel})
        '
        'mnuConSel
        '
        Me.mnuConSel.Index = 0
        Me.mnuConSel.Text = "&Consultar selecciones"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.grdIns)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 53)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(704, 504)
        Me.GroupBox1.TabIndex = 66
        Me.GroupBox1.TabStop = False
        '
        'grdIns
        '
        Me.grdIns.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdIns.CaptionForeColor = System.Drawing.Color.White
        Me.grdIns.CaptionVisible = False
        Me.grdIns.DataMember = ""
        Me.grdIns.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdIns.Location = New System.Drawing.Point(8, 8)
        Me.grdIns.Name = "grdIns"
        Me.grdIns.ReadOnly = True
        Me.grdIns.Size = New System.Drawing.Size(688, 488)
        Me.grdIns.TabIndex = 57
        Me.grdIns.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.AlternatingBackColor = System.Drawing.SystemColors.InactiveBorder
        Me.DataGridTableStyle1.DataGrid = Me.grdIns
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.Plux, Me.DescPlu, Me.NomCort, Me.Prec1, Me.Prec2, Me.Prec3})
        Me.DataGridTableStyle1.HeaderBackColor = System.Drawing.Color.DodgerBlue
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.Window
        Me.DataGridTableStyle1.MappingName = "grdIns"
        Me.DataGridTableStyle1.ReadOnly = True
        Me.DataGridTableStyle1.RowHeadersVisible = False
        '
        'Plux
        '
        Me.Plux.Format = ""
        Me.Plux.FormatInfo = Nothing
        Me.Plux.HeaderText = "  Plu"
        Me.Plux.MappingName = "aPlu"
        Me.Plux.NullText = ""
        Me.Plux.ReadOnly = True
        Me.Plux.Width = 45
        '
        'DescPlu
        '
        Me.DescPlu.Format = ""
        Me.DescPlu.FormatInfo = Nothing
        Me.DescPlu.HeaderText = "                         Nombre de Plu"
        Me.DescPlu.MappingName = "aNom"
        Me.DescPlu.NullText = ""
        Me.DescPlu.ReadOnly = True
        Me.DescPlu.Width = 235
        '
        'NomCort
        '
        Me.NomCort.Format = ""
        Me.NomCort.FormatInfo = Nothing
        Me.NomCort.HeaderText = "Nombre corto"
        Me.NomCort.MappingName = "aNoc"
        Me.NomCort.NullText = ""
        Me.NomCort.ReadOnly = True
        Me.NomCort.Width = 77
        '
        'Prec1
        '
        Me.Prec1.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Prec1.Format = "#,##0.00"
        Me.Prec1.FormatInfo = Nothing
        Me.Prec1.HeaderText = "Precio 1  ."
        Me.Prec1.MappingName = "aPr1"
        Me.Prec1.NullText = ""
        Me.Prec1.ReadOnly = True
        Me.Prec1.Width = 105
        '
        'Prec2
        '
        Me.Prec2.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Prec2.Format = "#,##0.00"
        Me.Prec2.FormatInfo = Nothing
        Me.Prec2.HeaderText = "Precio 2  ."
        Me.Prec2.MappingName = "aPr2"
        Me.Prec2.NullText = ""
        Me.Prec2.ReadOnly = True
        Me.Prec2.Width = 105
        '
        'Prec3
        '
        Me.Prec3.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Prec3.Format = "#,##0.00"
        Me.Prec3.FormatInfo = Nothing
        Me.Prec3.HeaderText = "Precio 3  ."
        Me.Prec3.MappingName = "aPr3"
        Me.Prec3.NullText = ""
        Me.Prec3.ReadOnly = True
        Me.Prec3.Width = 105
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(22, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1, Me.NuevoToolStripButton, Me.ImprimirToolStripButton, Me.InsertarToolStripButton, Me.ToolStripSeparator2})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(718, 44)
        Me.ToolStrip1.TabIndex = 178
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 44)
        '
        'NuevoToolStripButton
        '
        Me.NuevoToolStripButton.Image = CType(resources.GetObject("NuevoToolStripButton.Image"), System.Drawing.Image)
        Me.NuevoToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NuevoToolStripButton.Name = "NuevoToolStripButton"
        Me.NuevoToolStripButton.Size = New System.Drawing.Size(46, 41)
        Me.NuevoToolStripButton.Text = "&Nuevo"
        Me.NuevoToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.NuevoToolStripButton.ToolTipText = "Nuevo agente"
        '
        'ImprimirToolStripButton
        '
        Me.ImprimirToolStripButton.Image = CType(resources.GetObject("ImprimirToolStripButton.Image"), System.Drawing.Image)
        Me.ImprimirToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ImprimirToolStripButton.Name = "ImprimirToolStripButton"
        Me.ImprimirToolStripButton.Size = New System.Drawing.Size(57, 41)
        Me.ImprimirToolStripButton.Text = "&Imprimir"
        Me.ImprimirToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'InsertarToolStripButton
        '
        Me.InsertarToolStripButton.Image = CType(resources.GetObject("InsertarToolStripButton.Image"), System.Drawing.Image)
        Me.InsertarToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.InsertarToolStripButton.Name = "InsertarToolStripButton"
        Me.InsertarToolStripButton.Size = New System.Drawing.Size(50, 41)
        Me.InsertarToolStripButton.Text = "&Insertar"
        Me.InsertarToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 44)
        '
        'PicLogo
        '
        Me.PicLogo.Image = CType(resources.GetObject("PicLogo.Image"), System.Drawing.Image)
        Me.PicLogo.Location = New System.Drawing.Point(16, 637)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(52, 22)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLogo.TabIndex = 179
        Me.PicLogo.TabStop = False
        '
        'frmIar_ConsultaPlus
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(718, 668)
        Me.Controls.Add(Me.PicLogo)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_ConsultaPlus"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema interfase Pdv - Consultar Plus"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.grdIns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
