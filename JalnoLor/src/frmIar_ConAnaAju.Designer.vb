Namespace JalnoLor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIar_ConAnaAju
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ErrorProv As System.Windows.Forms.ErrorProvider
    Friend WithEvents txtDesc As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents grdCdx As System.Windows.Forms.DataGrid
    Friend WithEvents cmnuPos As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuConPos As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuPlu As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuPlu As System.Windows.Forms.MenuItem
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblTot As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PorB As DataGridTextBoxColumnNoActiveCell
    Friend WithEvents VtaAB As DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Porc As DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblCto As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblDif As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblPor As System.Windows.Forms.Label
    Friend WithEvents cmnuAlm As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAlm As System.Windows.Forms.MenuItem
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblPlus As System.Windows.Forms.Label
    Friend WithEvents lblFecVta As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblAju As System.Windows.Forms.Label
    Friend WithEvents lblNeta As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblIva As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblBruta As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblVnc As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblCob As System.Windows.Forms.Label
    Friend WithEvents VtaA As DataGridTextBoxColumnNoActiveCell
    Friend WithEvents CtoA As DataGridTextBoxColumnNoActiveCell
    Friend WithEvents PorA As DataGridTextBoxColumnNoActiveCell
    Friend WithEvents VtaB As DataGridTextBoxColumnNoActiveCell
    Friend WithEvents CtoB As DataGridTextBoxColumnNoActiveCell
    Friend WithEvents chkRep1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRep2 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Friend WithEvents Plu As DataGridTextBoxColumnNoActiveCell
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAjuPlu As System.Windows.Forms.CheckBox
    Friend WithEvents CtoAB As DataGridTextBoxColumnNoActiveCell
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents lblLoc As System.Windows.Forms.Label
    Friend WithEvents txtLoc As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cmnusLoc As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ConsultarLocalizacionesToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NuevoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CalcularToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImprimirToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PicLogo As System.Windows.Forms.PictureBox
    Friend WithEvents Desc As DataGridTextBoxColumnNoActiveCell

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIar_ConAnaAju))
        Me.ErrorProv = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.cmnuPos = New System.Windows.Forms.ContextMenu()
        Me.mnuConPos = New System.Windows.Forms.MenuItem()
        Me.cmnuPlu = New System.Windows.Forms.ContextMenu()
        Me.mnuPlu = New System.Windows.Forms.MenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblPlus = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblTot = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblCob = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblVnc = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblBruta = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblIva = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblAju = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblNeta = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblPor = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblDif = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblCto = New System.Windows.Forms.Label()
        Me.lblFecVta = New System.Windows.Forms.Label()
        Me.chkRep1 = New System.Windows.Forms.CheckBox()
        Me.chkRep2 = New System.Windows.Forms.CheckBox()
        Me.chkAjuPlu = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.lblLoc = New System.Windows.Forms.Label()
        Me.txtLoc = New System.Windows.Forms.TextBox()
        Me.cmnusLoc = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ConsultarLocalizacionesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cmnuAlm = New System.Windows.Forms.ContextMenu()
        Me.mnuAlm = New System.Windows.Forms.MenuItem()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.grdCdx = New System.Windows.Forms.DataGrid()
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle()
        Me.Plu = New DataGridTextBoxColumnNoActiveCell()
        Me.Desc = New DataGridTextBoxColumnNoActiveCell()
        Me.VtaA = New DataGridTextBoxColumnNoActiveCell()
        Me.CtoA = New DataGridTextBoxColumnNoActiveCell()
        Me.PorA = New DataGridTextBoxColumnNoActiveCell()
        Me.VtaB = New DataGridTextBoxColumnNoActiveCell()
        Me.CtoB = New DataGridTextBoxColumnNoActiveCell()
        Me.PorB = New DataGridTextBoxColumnNoActiveCell()
        Me.VtaAB = New DataGridTextBoxColumnNoActiveCell()
        Me.CtoAB = New DataGridTextBoxColumnNoActiveCell()
        Me.Porc = New DataGridTextBoxColumnNoActiveCell()
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.NuevoToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.CalcularToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ImprimirToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.PicLogo = New System.Windows.Forms.PictureBox()
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.cmnusLoc.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.grdCdx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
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
        Me.cmnuPos.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuConPos})
        '
        'mnuConPos
        '
        Me.mnuConPos.Index = 0
        Me.mnuConPos.Text = "&Consultar terminales pos"
        '
        'cmnuPlu
        '
        Me.cmnuPlu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPlu})
        '
        'mnuPlu
        '
        Me.mnuPlu.Index = 0
        Me.mnuPlu.Text = "&Consultar Plus"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.lblPlus)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.lblTot)
        Me.GroupBox4.Location = New System.Drawing.Point(56, 562)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(112, 48)
        Me.GroupBox4.TabIndex = 109
        Me.GroupBox4.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox4, "Totales")
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(56, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 16)
        Me.Label6.TabIndex = 80
        Me.Label6.Text = "Cantidad"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label6, "Cantidad")
        '
        'lblPlus
        '
        Me.lblPlus.Location = New System.Drawing.Point(56, 24)
        Me.lblPlus.Name = "lblPlus"
        Me.lblPlus.Size = New System.Drawing.Size(48, 20)
        Me.lblPlus.TabIndex = 79
        Me.lblPlus.Text = "1"
        Me.lblPlus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblPlus, "Cantidad")
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(8, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 16)
        Me.Label8.TabIndex = 78
        Me.Label8.Text = "Regs"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label8, "Registros")
        '
        'lblTot
        '
        Me.lblTot.Location = New System.Drawing.Point(8, 24)
        Me.lblTot.Name = "lblTot"
        Me.lblTot.Size = New System.Drawing.Size(48, 20)
        Me.lblTot.TabIndex = 71
        Me.lblTot.Text = "1"
        Me.lblTot.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblTot, "Total Regsitros")
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.lblCob)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.lblVnc)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.lblBruta)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.lblIva)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.lblAju)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.lblNeta)
        Me.GroupBox3.Location = New System.Drawing.Point(168, 562)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(544, 48)
        Me.GroupBox3.TabIndex = 111
        Me.GroupBox3.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox3, "Totales")
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(272, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 16)
        Me.Label12.TabIndex = 94
        Me.Label12.Text = "Total Cobrado"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label12, "Total cobrado (Venta neta + Iva + Ventas no consideradas)")
        '
        'lblCob
        '
        Me.lblCob.Location = New System.Drawing.Point(272, 24)
        Me.lblCob.Name = "lblCob"
        Me.lblCob.Size = New System.Drawing.Size(88, 20)
        Me.lblCob.TabIndex = 93
        Me.lblCob.Text = "1.00"
        Me.lblCob.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblCob, "Total cobrado (Venta neta + Iva + Ventas no consideradas)")
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Red
        Me.Label10.Location = New System.Drawing.Point(8, 8)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 16)
        Me.Label10.TabIndex = 92
        Me.Label10.Text = "No consideradas"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label10, "Ventas No Consideradas")
        '
        'lblVnc
        '
        Me.lblVnc.ForeColor = System.Drawing.Color.Red
        Me.lblVnc.Location = New System.Drawing.Point(0, 24)
        Me.lblVnc.Name = "lblVnc"
        Me.lblVnc.Size = New System.Drawing.Size(88, 20)
        Me.lblVnc.TabIndex = 91
        Me.lblVnc.Text = "1.00"
        Me.lblVnc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblVnc, "Ventas No Consideradas")
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(448, 8)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 16)
        Me.Label11.TabIndex = 90
        Me.Label11.Text = "Venta Bruta"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label11, "Venta Bruta = Venta Neta + Iva + Ajustes + Ventas no consideradas")
        '
        'lblBruta
        '
        Me.lblBruta.Location = New System.Drawing.Point(448, 24)
        Me.lblBruta.Name = "lblBruta"
        Me.lblBruta.Size = New System.Drawing.Size(88, 20)
        Me.lblBruta.TabIndex = 89
        Me.lblBruta.Text = "1.00"
        Me.lblBruta.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblBruta, "Venta Bruta = Venta Neta + Iva + Ajustes + Ventas no consideradas")
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(184, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 16)
        Me.Label9.TabIndex = 88
        Me.Label9.Text = "Iva"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label9, "Iva")
        '
        'lblIva
        '
        Me.lblIva.Location = New System.Drawing.Point(184, 24)
        Me.lblIva.Name = "lblIva"
        Me.lblIva.Size = New System.Drawing.Size(88, 20)
        Me.lblIva.TabIndex = 87
        Me.lblIva.Text = "1.00"
        Me.lblIva.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblIva, "Iva")
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(360, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 16)
        Me.Label5.TabIndex = 86
        Me.Label5.Text = "Cortesías"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label5, "Cortesías y descuentos")
        '
        'lblAju
        '
        Me.lblAju.ForeColor = System.Drawing.Color.Red
        Me.lblAju.Location = New System.Drawing.Point(360, 24)
        Me.lblAju.Name = "lblAju"
        Me.lblAju.Size = New System.Drawing.Size(88, 20)
        Me.lblAju.TabIndex = 85
        Me.lblAju.Text = "1.00"
        Me.lblAju.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblAju, "Cortesías y descuentos")
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(96, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 78
        Me.Label1.Text = "Venta Neta"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label1, "Venta Neta")
        '
        'lblNeta
        '
        Me.lblNeta.Location = New System.Drawing.Point(96, 24)
        Me.lblNeta.Name = "lblNeta"
        Me.lblNeta.Size = New System.Drawing.Size(88, 20)
        Me.lblNeta.TabIndex = 71
        Me.lblNeta.Text = "1.00"
        Me.lblNeta.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblNeta, "Venta Neta")
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(184, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 16)
        Me.Label7.TabIndex = 84
        Me.Label7.Text = "Porc%"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label7, "Porcentaje de costo")
        '
        'lblPor
        '
        Me.lblPor.Location = New System.Drawing.Point(184, 24)
        Me.lblPor.Name = "lblPor"
        Me.lblPor.Size = New System.Drawing.Size(48, 20)
        Me.lblPor.TabIndex = 83
        Me.lblPor.Text = "1.0"
        Me.lblPor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblPor, "Porcentaje de costo")
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(96, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 82
        Me.Label4.Text = "Diferencia"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label4, "Utilidad ")
        '
        'lblDif
        '
        Me.lblDif.Location = New System.Drawing.Point(96, 24)
        Me.lblDif.Name = "lblDif"
        Me.lblDif.Size = New System.Drawing.Size(88, 20)
        Me.lblDif.TabIndex = 81
        Me.lblDif.Text = "1.00"
        Me.lblDif.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblDif, "Utilidad")
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 80
        Me.Label2.Text = "Costo"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label2, "Costo de acuerdo a su receta")
        '
        'lblCto
        '
        Me.lblCto.Location = New System.Drawing.Point(8, 24)
        Me.lblCto.Name = "lblCto"
        Me.lblCto.Size = New System.Drawing.Size(88, 20)
        Me.lblCto.TabIndex = 79
        Me.lblCto.Text = "1.00"
        Me.lblCto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblCto, "Costo de acuerdo a su receta")
        '
        'lblFecVta
        '
        Me.lblFecVta.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFecVta.ForeColor = System.Drawing.Color.Blue
        Me.lblFecVta.Location = New System.Drawing.Point(400, 634)
        Me.lblFecVta.Name = "lblFecVta"
        Me.lblFecVta.Size = New System.Drawing.Size(128, 24)
        Me.lblFecVta.TabIndex = 118
        Me.lblFecVta.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblFecVta, "Fecha de Venta")
        '
        'chkRep1
        '
        Me.chkRep1.Location = New System.Drawing.Point(8, 11)
        Me.chkRep1.Name = "chkRep1"
        Me.chkRep1.Size = New System.Drawing.Size(120, 16)
        Me.chkRep1.TabIndex = 120
        Me.chkRep1.Text = "Análisis de ajustes"
        Me.ToolTip1.SetToolTip(Me.chkRep1, "Análisis de cortesias y descuentos")
        '
        'chkRep2
        '
        Me.chkRep2.Location = New System.Drawing.Point(8, 27)
        Me.chkRep2.Name = "chkRep2"
        Me.chkRep2.Size = New System.Drawing.Size(120, 16)
        Me.chkRep2.TabIndex = 121
        Me.chkRep2.Text = "Consolidado"
        Me.ToolTip1.SetToolTip(Me.chkRep2, "Anélisis de la venta y Ajustes")
        '
        'chkAjuPlu
        '
        Me.chkAjuPlu.Checked = True
        Me.chkAjuPlu.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAjuPlu.Location = New System.Drawing.Point(8, 11)
        Me.chkAjuPlu.Name = "chkAjuPlu"
        Me.chkAjuPlu.Size = New System.Drawing.Size(158, 16)
        Me.chkAjuPlu.TabIndex = 120
        Me.chkAjuPlu.Text = "Análisis de ajustes por Plu"
        Me.ToolTip1.SetToolTip(Me.chkAjuPlu, "Análisis de cortesias y descuentos")
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.lblLoc)
        Me.GroupBox7.Controls.Add(Me.txtLoc)
        Me.GroupBox7.Controls.Add(Me.Label16)
        Me.GroupBox7.Location = New System.Drawing.Point(590, 616)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(184, 48)
        Me.GroupBox7.TabIndex = 124
        Me.GroupBox7.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox7, "Totales")
        '
        'lblLoc
        '
        Me.lblLoc.Location = New System.Drawing.Point(24, 24)
        Me.lblLoc.Name = "lblLoc"
        Me.lblLoc.Size = New System.Drawing.Size(152, 20)
        Me.lblLoc.TabIndex = 114
        Me.lblLoc.Text = "LOCA"
        Me.lblLoc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblLoc, "Localización")
        '
        'txtLoc
        '
        Me.txtLoc.ContextMenuStrip = Me.cmnusLoc
        Me.txtLoc.Location = New System.Drawing.Point(8, 24)
        Me.txtLoc.MaxLength = 1
        Me.txtLoc.Name = "txtLoc"
        Me.txtLoc.Size = New System.Drawing.Size(16, 20)
        Me.txtLoc.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtLoc, "Filtrar por Localización")
        '
        'cmnusLoc
        '
        Me.cmnusLoc.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConsultarLocalizacionesToolStripMenuItem1})
        Me.cmnusLoc.Name = "cmnusLoc"
        Me.cmnusLoc.Size = New System.Drawing.Size(202, 26)
        '
        'ConsultarLocalizacionesToolStripMenuItem1
        '
        Me.ConsultarLocalizacionesToolStripMenuItem1.Name = "ConsultarLocalizacionesToolStripMenuItem1"
        Me.ConsultarLocalizacionesToolStripMenuItem1.Size = New System.Drawing.Size(201, 22)
        Me.ConsultarLocalizacionesToolStripMenuItem1.Text = "&Consultar localizaciones"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(8, 8)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(168, 16)
        Me.Label16.TabIndex = 113
        Me.Label16.Text = "Localización"
        Me.ToolTip1.SetToolTip(Me.Label16, "Filtrar por Localización")
        '
        'cmnuAlm
        '
        Me.cmnuAlm.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAlm})
        '
        'mnuAlm
        '
        Me.mnuAlm.Index = 0
        Me.mnuAlm.Text = "&Consultar almacenes"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.grdCdx)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 47)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(944, 511)
        Me.GroupBox2.TabIndex = 67
        Me.GroupBox2.TabStop = False
        '
        'grdCdx
        '
        Me.grdCdx.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdCdx.CaptionForeColor = System.Drawing.Color.White
        Me.grdCdx.CaptionText = "CORTESIAS:  CORTESIAS  Y  DESCUENTOS"
        Me.grdCdx.CaptionVisible = False
        Me.grdCdx.DataMember = ""
        Me.grdCdx.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdCdx.Location = New System.Drawing.Point(8, 8)
        Me.grdCdx.Name = "grdCdx"
        Me.grdCdx.ReadOnly = True
        Me.grdCdx.Size = New System.Drawing.Size(928, 497)
        Me.grdCdx.TabIndex = 57
        Me.grdCdx.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.AlternatingBackColor = System.Drawing.SystemColors.InactiveBorder
        Me.DataGridTableStyle1.DataGrid = Me.grdCdx
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.Plu, Me.Desc, Me.VtaA, Me.CtoA, Me.PorA, Me.VtaB, Me.CtoB, Me.PorB, Me.VtaAB, Me.CtoAB, Me.Porc})
        Me.DataGridTableStyle1.HeaderBackColor = System.Drawing.Color.DodgerBlue
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.Window
        Me.DataGridTableStyle1.MappingName = "tabCdx"
        Me.DataGridTableStyle1.ReadOnly = True
        Me.DataGridTableStyle1.RowHeadersVisible = False
        '
        'Plu
        '
        Me.Plu.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.Plu.Format = ""
        Me.Plu.FormatInfo = Nothing
        Me.Plu.HeaderText = "Plu"
        Me.Plu.MappingName = "aPlu"
        Me.Plu.NullText = ""
        Me.Plu.ReadOnly = True
        Me.Plu.Width = 50
        '
        'Desc
        '
        Me.Desc.Format = ""
        Me.Desc.FormatInfo = Nothing
        Me.Desc.HeaderText = "Descripcion"
        Me.Desc.MappingName = "aDes"
        Me.Desc.NullText = ""
        Me.Desc.ReadOnly = True
        Me.Desc.Width = 142
        '
        'VtaA
        '
        Me.VtaA.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.VtaA.Format = "#,##0.00"
        Me.VtaA.FormatInfo = Nothing
        Me.VtaA.HeaderText = "Ventas Ali  ."
        Me.VtaA.MappingName = "aVtaA"
        Me.VtaA.NullText = ""
        Me.VtaA.ReadOnly = True
        Me.VtaA.Width = 95
        '
        'CtoA
        '
        Me.CtoA.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.CtoA.Format = "#,##0.00"
        Me.CtoA.FormatInfo = Nothing
        Me.CtoA.HeaderText = "Costo Ali  ."
        Me.CtoA.MappingName = "aCtoA"
        Me.CtoA.NullText = ""
        Me.CtoA.ReadOnly = True
        Me.CtoA.Width = 95
        '
        'PorA
        '
        Me.PorA.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.PorA.Format = "##0.00"
        Me.PorA.FormatInfo = Nothing
        Me.PorA.HeaderText = "Porc%  ."
        Me.PorA.MappingName = "aPorA"
        Me.PorA.NullText = ""
        Me.PorA.ReadOnly = True
        Me.PorA.Width = 50
        '
        'VtaB
        '
        Me.VtaB.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.VtaB.Format = "#,##0.00"
        Me.VtaB.FormatInfo = Nothing
        Me.VtaB.HeaderText = "Venta Beb  ."
        Me.VtaB.MappingName = "aVtaB"
        Me.VtaB.NullText = ""
        Me.VtaB.ReadOnly = True
        Me.VtaB.Width = 95
        '
        'CtoB
        '
        Me.CtoB.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.CtoB.Format = "#,##0.00"
        Me.CtoB.FormatInfo = Nothing
        Me.CtoB.HeaderText = "Costo Beb  ."
        Me.CtoB.MappingName = "aCtoB"
        Me.CtoB.NullText = ""
        Me.CtoB.ReadOnly = True
        Me.CtoB.Width = 95
        '
        'PorB
        '
        Me.PorB.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.PorB.Format = "##0.00"
        Me.PorB.FormatInfo = Nothing
        Me.PorB.HeaderText = "Porc%  ."
        Me.PorB.MappingName = "aPorB"
        Me.PorB.NullText = ""
        Me.PorB.ReadOnly = True
        Me.PorB.Width = 50
        '
        'VtaAB
        '
        Me.VtaAB.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.VtaAB.Format = "#,##0.00"
        Me.VtaAB.FormatInfo = Nothing
        Me.VtaAB.HeaderText = "Ventas AyB  ."
        Me.VtaAB.MappingName = "aVtaAB"
        Me.VtaAB.NullText = ""
        Me.VtaAB.ReadOnly = True
        Me.VtaAB.Width = 95
        '
        'CtoAB
        '
        Me.CtoAB.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.CtoAB.Format = ""
        Me.CtoAB.FormatInfo = Nothing
        Me.CtoAB.HeaderText = "Costo AyB  ."
        Me.CtoAB.MappingName = "aCtoAB"
        Me.CtoAB.NullText = ""
        Me.CtoAB.ReadOnly = True
        Me.CtoAB.Width = 95
        '
        'Porc
        '
        Me.Porc.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Porc.Format = "##0.00"
        Me.Porc.FormatInfo = Nothing
        Me.Porc.HeaderText = "Porc%   ."
        Me.Porc.MappingName = "aPorAB"
        Me.Porc.NullText = ""
        Me.Porc.ReadOnly = True
        Me.Porc.Width = 50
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblCto)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.lblDif)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.lblPor)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Location = New System.Drawing.Point(712, 562)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(240, 48)
        Me.GroupBox1.TabIndex = 119
        Me.GroupBox1.TabStop = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.chkRep1)
        Me.GroupBox5.Controls.Add(Me.chkRep2)
        Me.GroupBox5.Location = New System.Drawing.Point(168, 610)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(136, 48)
        Me.GroupBox5.TabIndex = 122
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Visible = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.chkAjuPlu)
        Me.GroupBox6.Location = New System.Drawing.Point(780, 616)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(172, 37)
        Me.GroupBox6.TabIndex = 123
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Visible = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(22, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.NuevoToolStripButton, Me.CalcularToolStripButton, Me.ImprimirToolStripButton1, Me.ToolStripSeparator1})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(958, 44)
        Me.ToolStrip1.TabIndex = 168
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
        'CalcularToolStripButton
        '
        Me.CalcularToolStripButton.Image = CType(resources.GetObject("CalcularToolStripButton.Image"), System.Drawing.Image)
        Me.CalcularToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CalcularToolStripButton.Name = "CalcularToolStripButton"
        Me.CalcularToolStripButton.Size = New System.Drawing.Size(54, 41)
        Me.CalcularToolStripButton.Text = "&Calcular"
        Me.CalcularToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.CalcularToolStripButton.ToolTipText = "Calcular ventas"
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
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 44)
        '
        'PicLogo
        '
        Me.PicLogo.Image = CType(resources.GetObject("PicLogo.Image"), System.Drawing.Image)
        Me.PicLogo.Location = New System.Drawing.Point(16, 638)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(52, 22)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLogo.TabIndex = 169
        Me.PicLogo.TabStop = False
        '
        'frmIar_ConAnaAju
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(958, 668)
        Me.Controls.Add(Me.PicLogo)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblFecVta)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_ConAnaAju"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema interfase Pdv - Consultar Análisis de Ajustes"
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.cmnusLoc.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.grdCdx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
