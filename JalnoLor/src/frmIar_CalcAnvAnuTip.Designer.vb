Namespace JalnoLor
Partial Class frmIar_CalcAnvAnuTip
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

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms. 
    'No lo modifique con el editor de código.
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
    Friend WithEvents Cant As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Costo As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Dif As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Porc As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblCto As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblDif As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblPor As System.Windows.Forms.Label
    Friend WithEvents cmnuAlm As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAlm As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuLoc As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuConLoc As System.Windows.Forms.MenuItem
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblPlus As System.Windows.Forms.Label
    Friend WithEvents lblFecVta As System.Windows.Forms.Label
    Friend WithEvents Tip As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Tipo As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Plus As JalnoLor.DataGridTextBoxColumnNoActiveCell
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
    Friend WithEvents Neta As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Iva As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Cobrado As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Ajustes As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Bruta As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents NomLoc As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Loca As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Alm As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents NomAlm As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Vnc As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Total As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents NetaVnc As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents lblNetVnc As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cmbTip As System.Windows.Forms.ComboBox
    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Friend WithEvents Mes As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Perdida As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents fraSuc As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtSuc As System.Windows.Forms.TextBox
    Friend WithEvents cmsConSuc As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ConsultarLocalizacionesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumSuc As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NuevoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CalcularToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImprimirToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PicLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lblPer As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIar_CalcAnvAnuTip))
        Me.ErrorProv = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.cmnuPos = New System.Windows.Forms.ContextMenu
        Me.mnuConPos = New System.Windows.Forms.MenuItem
        Me.cmnuPlu = New System.Windows.Forms.ContextMenu
        Me.mnuPlu = New System.Windows.Forms.MenuItem
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblPlus = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblTot = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblPer = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.lblNetVnc = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.lblBruta = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.lblIva = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblAju = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblNeta = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.lblVnc = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblPor = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblDif = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblCto = New System.Windows.Forms.Label
        Me.lblFecVta = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.cmbTip = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtSuc = New System.Windows.Forms.TextBox
        Me.cmsConSuc = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ConsultarLocalizacionesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuAlm = New System.Windows.Forms.ContextMenu
        Me.mnuAlm = New System.Windows.Forms.MenuItem
        Me.cmnuLoc = New System.Windows.Forms.ContextMenu
        Me.mnuConLoc = New System.Windows.Forms.MenuItem
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.grdCdx = New System.Windows.Forms.DataGrid
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.Mes = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Loca = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.NomLoc = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Tip = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Tipo = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Alm = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.NomAlm = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Plus = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Cant = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Neta = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Vnc = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.NetaVnc = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Iva = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Cobrado = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Ajustes = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Bruta = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Costo = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Dif = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Porc = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Total = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Perdida = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.NumSuc = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.fraSuc = New System.Windows.Forms.GroupBox
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.NuevoToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.CalcularToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ImprimirToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.PicLogo = New System.Windows.Forms.PictureBox
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.cmsConSuc.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.grdCdx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.fraSuc.SuspendLayout()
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
        Me.GroupBox4.Location = New System.Drawing.Point(840, 611)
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
        Me.Label8.Text = "Meses"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label8, "Total Meses")
        '
        'lblTot
        '
        Me.lblTot.Location = New System.Drawing.Point(8, 24)
        Me.lblTot.Name = "lblTot"
        Me.lblTot.Size = New System.Drawing.Size(48, 20)
        Me.lblTot.TabIndex = 71
        Me.lblTot.Text = "1"
        Me.lblTot.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblTot, "Total Meses")
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.lblPer)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.lblNetVnc)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.lblBruta)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.lblIva)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.lblAju)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.lblNeta)
        Me.GroupBox3.Location = New System.Drawing.Point(64, 563)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(544, 48)
        Me.GroupBox3.TabIndex = 111
        Me.GroupBox3.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox3, "Totales")
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(448, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 100
        Me.Label3.Text = "Perdidas"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label3, "Perdidas por la diferencia entre costo real y costo ideal")
        '
        'lblPer
        '
        Me.lblPer.ForeColor = System.Drawing.Color.Red
        Me.lblPer.Location = New System.Drawing.Point(448, 24)
        Me.lblPer.Name = "lblPer"
        Me.lblPer.Size = New System.Drawing.Size(88, 20)
        Me.lblPer.TabIndex = 99
        Me.lblPer.Text = "1.00"
        Me.lblPer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblPer, "Perdidas por diferencia de costo real e ideal")
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(184, 8)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(88, 16)
        Me.Label18.TabIndex = 96
        Me.Label18.Text = "Vta Neta + Iva"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label18, "Venta Neta + Iva")
        '
        'lblNetVnc
        '
        Me.lblNetVnc.Location = New System.Drawing.Point(184, 24)
        Me.lblNetVnc.Name = "lblNetVnc"
        Me.lblNetVnc.Size = New System.Drawing.Size(88, 20)
        Me.lblNetVnc.TabIndex = 95
        Me.lblNetVnc.Text = "1.00"
        Me.lblNetVnc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblNetVnc, "Venta Neta + Iva")
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(360, 8)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 16)
        Me.Label11.TabIndex = 90
        Me.Label11.Text = "Venta Bruta"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label11, "Venta Bruta = Venta Neta + Iva + Ajustes + Ventas no consideradas")
        '
        'lblBruta
        '
        Me.lblBruta.Location = New System.Drawing.Point(360, 24)
        Me.lblBruta.Name = "lblBruta"
        Me.lblBruta.Size = New System.Drawing.Size(88, 20)
        Me.lblBruta.TabIndex = 89
        Me.lblBruta.Text = "1.00"
        Me.lblBruta.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblBruta, "Venta Bruta = Venta Neta + Iva + Ajustes")
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(96, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 16)
        Me.Label9.TabIndex = 88
        Me.Label9.Text = "Iva"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label9, "Iva")
        '
        'lblIva
        '
        Me.lblIva.Location = New System.Drawing.Point(96, 24)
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
        Me.Label5.Location = New System.Drawing.Point(272, 8)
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
        Me.lblAju.Location = New System.Drawing.Point(272, 24)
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
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 78
        Me.Label1.Text = "Venta Neta"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label1, "Venta Neta")
        '
        'lblNeta
        '
        Me.lblNeta.Location = New System.Drawing.Point(8, 24)
        Me.lblNeta.Name = "lblNeta"
        Me.lblNeta.Size = New System.Drawing.Size(88, 20)
        Me.lblNeta.TabIndex = 71
        Me.lblNeta.Text = "1.00"
        Me.lblNeta.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblNeta, "Venta Neta")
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
        Me.lblVnc.Location = New System.Drawing.Point(8, 24)
        Me.lblVnc.Name = "lblVnc"
        Me.lblVnc.Size = New System.Drawing.Size(88, 20)
        Me.lblVnc.TabIndex = 91
        Me.lblVnc.Text = "1.00"
        Me.lblVnc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblVnc, "Ventas No Consideradas")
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
        Me.lblPor.Text = "1.00"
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
        Me.lblFecVta.Location = New System.Drawing.Point(232, 635)
        Me.lblFecVta.Name = "lblFecVta"
        Me.lblFecVta.Size = New System.Drawing.Size(128, 24)
        Me.lblFecVta.TabIndex = 118
        Me.lblFecVta.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblFecVta, "Fecha de Venta")
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(8, 8)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(72, 16)
        Me.Label15.TabIndex = 125
        Me.Label15.Text = "Tipo"
        Me.ToolTip1.SetToolTip(Me.Label15, "Tipo de Plu")
        '
        'cmbTip
        '
        Me.cmbTip.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTip.Location = New System.Drawing.Point(8, 24)
        Me.cmbTip.Name = "cmbTip"
        Me.cmbTip.Size = New System.Drawing.Size(72, 21)
        Me.cmbTip.TabIndex = 124
        Me.ToolTip1.SetToolTip(Me.cmbTip, "Clasificación contable")
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(6, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(24, 16)
        Me.Label12.TabIndex = 125
        Me.Label12.Text = "Suc"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label12, "Sucursal")
        '
        'txtSuc
        '
        Me.txtSuc.AllowDrop = True
        Me.txtSuc.ContextMenuStrip = Me.cmsConSuc
        Me.txtSuc.Location = New System.Drawing.Point(6, 25)
        Me.txtSuc.MaxLength = 3
        Me.txtSuc.Name = "txtSuc"
        Me.txtSuc.Size = New System.Drawing.Size(24, 20)
        Me.txtSuc.TabIndex = 124
        Me.txtSuc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.txtSuc, "Clic derecho para consultar localizaciones")
        '
        'cmsConSuc
        '
        Me.cmsConSuc.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConsultarLocalizacionesToolStripMenuItem})
        Me.cmsConSuc.Name = "cmsConSuc"
        Me.cmsConSuc.Size = New System.Drawing.Size(202, 26)
        '
        'ConsultarLocalizacionesToolStripMenuItem
        '
        Me.ConsultarLocalizacionesToolStripMenuItem.Name = "ConsultarLocalizacionesToolStripMenuItem"
        Me.ConsultarLocalizacionesToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.ConsultarLocalizacionesToolStripMenuItem.Text = "&Consultar localizaciones"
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
        'cmnuLoc
        '
        Me.cmnuLoc.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuConLoc})
        '
        'mnuConLoc
        '
        Me.mnuConLoc.Index = 0
        Me.mnuConLoc.Text = "&Consultar localizaciones"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.grdCdx)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 47)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(944, 513)
        Me.GroupBox2.TabIndex = 67
        Me.GroupBox2.TabStop = False
        '
        'grdCdx
        '
        Me.grdCdx.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdCdx.CaptionForeColor = System.Drawing.Color.White
        Me.grdCdx.CaptionText = "ANALISIS  DE  LA  VENTA"
        Me.grdCdx.CaptionVisible = False
        Me.grdCdx.DataMember = ""
        Me.grdCdx.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdCdx.Location = New System.Drawing.Point(8, 8)
        Me.grdCdx.Name = "grdCdx"
        Me.grdCdx.ReadOnly = True
        Me.grdCdx.Size = New System.Drawing.Size(928, 498)
        Me.grdCdx.TabIndex = 57
        Me.grdCdx.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.AlternatingBackColor = System.Drawing.SystemColors.InactiveBorder
        Me.DataGridTableStyle1.DataGrid = Me.grdCdx
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.Mes, Me.Loca, Me.NomLoc, Me.Tip, Me.Tipo, Me.Alm, Me.NomAlm, Me.Plus, Me.Cant, Me.Neta, Me.Vnc, Me.NetaVnc, Me.Iva, Me.Cobrado, Me.Ajustes, Me.Bruta, Me.Costo, Me.Dif, Me.Porc, Me.Total, Me.Perdida, Me.NumSuc})
        Me.DataGridTableStyle1.HeaderBackColor = System.Drawing.Color.DodgerBlue
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.Window
        Me.DataGridTableStyle1.MappingName = "tabCdx"
        Me.DataGridTableStyle1.ReadOnly = True
        Me.DataGridTableStyle1.RowHeadersVisible = False
        '
        'Mes
        '
        Me.Mes.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Mes.Format = ""
        Me.Mes.FormatInfo = Nothing
        Me.Mes.HeaderText = "Mes  ."
        Me.Mes.MappingName = "aMes"
        Me.Mes.NullText = ""
        Me.Mes.ReadOnly = True
        Me.Mes.Width = 40
        '
        'Loca
        '
        Me.Loca.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.Loca.Format = ""
        Me.Loca.FormatInfo = Nothing
        Me.Loca.HeaderText = "Loc"
        Me.Loca.MappingName = "aLoc"
        Me.Loca.NullText = ""
        Me.Loca.ReadOnly = True
        Me.Loca.Width = 35
        '
        'NomLoc
        '
        Me.NomLoc.Format = ""
        Me.NomLoc.FormatInfo = Nothing
        Me.NomLoc.HeaderText = "Localización"
        Me.NomLoc.MappingName = "aDlo"
        Me.NomLoc.NullText = ""
        Me.NomLoc.ReadOnly = True
        Me.NomLoc.Width = 135
        '
        'Tip
        '
        Me.Tip.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.Tip.Format = ""
        Me.Tip.FormatInfo = Nothing
        Me.Tip.HeaderText = "Cla"
        Me.Tip.MappingName = "aTip"
        Me.Tip.NullText = ""
        Me.Tip.ReadOnly = True
        Me.Tip.Width = 35
        '
        'Tipo
        '
        Me.Tipo.Format = ""
        Me.Tipo.FormatInfo = Nothing
        Me.Tipo.HeaderText = "Clasificación"
        Me.Tipo.MappingName = "aDti"
        Me.Tipo.NullText = ""
        Me.Tipo.ReadOnly = True
        Me.Tipo.Width = 80
        '
        'Alm
        '
        Me.Alm.Format = ""
        Me.Alm.FormatInfo = Nothing
        Me.Alm.HeaderText = "Alm"
        Me.Alm.MappingName = "aAlm"
        Me.Alm.NullText = ""
        Me.Alm.ReadOnly = True
        Me.Alm.Width = 50
        '
        'NomAlm
        '
        Me.NomAlm.Format = ""
        Me.NomAlm.FormatInfo = Nothing
        Me.NomAlm.HeaderText = "  Almacén"
        Me.NomAlm.MappingName = "aDal"
        Me.NomAlm.NullText = ""
        Me.NomAlm.ReadOnly = True
        Me.NomAlm.Width = 95
        '
        'Plus
        '
        Me.Plus.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Plus.Format = "##0"
        Me.Plus.FormatInfo = Nothing
        Me.Plus.HeaderText = "Plus  ."
        Me.Plus.MappingName = "aPlu"
        Me.Plus.NullText = ""
        Me.Plus.ReadOnly = True
        Me.Plus.Width = 60
        '
        'Cant
        '
        Me.Cant.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Cant.Format = "##0"
        Me.Cant.FormatInfo = Nothing
        Me.Cant.HeaderText = "Cantidad  ."
        Me.Cant.MappingName = "aCan"
        Me.Cant.NullText = ""
        Me.Cant.ReadOnly = True
        Me.Cant.Width = 60
        '
        'Neta
        '
        Me.Neta.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Neta.Format = "#,##0.00"
        Me.Neta.FormatInfo = Nothing
        Me.Neta.HeaderText = "Venta Neta  ."
        Me.Neta.MappingName = "aNet"
        Me.Neta.NullText = ""
        Me.Neta.ReadOnly = True
        Me.Neta.Width = 95
        '
        'Vnc
        '
        Me.Vnc.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Vnc.Format = "#,##0.00"
        Me.Vnc.FormatInfo = Nothing
        Me.Vnc.HeaderText = "Vnc  ."
        Me.Vnc.MappingName = "aVnc"
        Me.Vnc.NullText = ""
        Me.Vnc.ReadOnly = True
        Me.Vnc.Width = 95
        '
        'NetaVnc
        '
        Me.NetaVnc.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.NetaVnc.Format = "#,##0.00"
        Me.NetaVnc.FormatInfo = Nothing
        Me.NetaVnc.HeaderText = "VNeta + Vnc  ."
        Me.NetaVnc.MappingName = "aNe2"
        Me.NetaVnc.NullText = ""
        Me.NetaVnc.ReadOnly = True
        Me.NetaVnc.Width = 95
        '
        'Iva
        '
        Me.Iva.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Iva.Format = "#,##0.00"
        Me.Iva.FormatInfo = Nothing
        Me.Iva.HeaderText = "Iva  ."
        Me.Iva.MappingName = "aIvt"
        Me.Iva.NullText = ""
        Me.Iva.ReadOnly = True
        Me.Iva.Width = 95
        '
        'Cobrado
        '
        Me.Cobrado.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Cobrado.Format = "#,##0.00"
        Me.Cobrado.FormatInfo = Nothing
        Me.Cobrado.HeaderText = "Total Cobrado  ."
        Me.Cobrado.MappingName = "aCot"
        Me.Cobrado.NullText = ""
        Me.Cobrado.ReadOnly = True
        Me.Cobrado.Width = 95
        '
        'Ajustes
        '
        Me.Ajustes.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Ajustes.Format = "#,##0.00"
        Me.Ajustes.FormatInfo = Nothing
        Me.Ajustes.HeaderText = "Cortesías  ."
        Me.Ajustes.MappingName = "aAju"
        Me.Ajustes.NullText = ""
        Me.Ajustes.ReadOnly = True
        Me.Ajustes.Width = 95
        '
        'Bruta
        '
        Me.Bruta.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Bruta.Format = "#,##0.00"
        Me.Bruta.FormatInfo = Nothing
        Me.Bruta.HeaderText = "Ventas  ."
        Me.Bruta.MappingName = "aBru"
        Me.Bruta.NullText = ""
        Me.Bruta.ReadOnly = True
        Me.Bruta.Width = 95
        '
        'Costo
        '
        Me.Costo.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Costo.Format = "#,##0.0000"
        Me.Costo.FormatInfo = Nothing
        Me.Costo.HeaderText = "Costo  ."
        Me.Costo.MappingName = "aCto"
        Me.Costo.NullText = ""
        Me.Costo.ReadOnly = True
        Me.Costo.Width = 95
        '
        'Dif
        '
        Me.Dif.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Dif.Format = "#,##0.00"
        Me.Dif.FormatInfo = Nothing
        Me.Dif.HeaderText = "Utilidad  ."
        Me.Dif.MappingName = "aDif"
        Me.Dif.NullText = ""
        Me.Dif.ReadOnly = True
        Me.Dif.Width = 85
        '
        'Porc
        '
        Me.Porc.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Porc.Format = "##0.0"
        Me.Porc.FormatInfo = Nothing
        Me.Porc.HeaderText = "Porc%   ."
        Me.Porc.MappingName = "aPor"
        Me.Porc.NullText = ""
        Me.Porc.ReadOnly = True
        Me.Porc.Width = 50
        '
        'Total
        '
        Me.Total.Format = "#,##0.00"
        Me.Total.FormatInfo = Nothing
        Me.Total.HeaderText = "Venta Total"
        Me.Total.NullText = ""
        Me.Total.ReadOnly = True
        Me.Total.Width = 95
        '
        'Perdida
        '
        Me.Perdida.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Perdida.Format = "#,##0.00"
        Me.Perdida.FormatInfo = Nothing
        Me.Perdida.HeaderText = "Pérdida  ."
        Me.Perdida.MappingName = "aPer"
        Me.Perdida.NullText = ""
        Me.Perdida.ReadOnly = True
        Me.Perdida.Width = 95
        '
        'NumSuc
        '
        Me.NumSuc.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumSuc.Format = ""
        Me.NumSuc.FormatInfo = Nothing
        Me.NumSuc.HeaderText = "Suc"
        Me.NumSuc.MappingName = "aNumSuc"
        Me.NumSuc.NullText = ""
        Me.NumSuc.ReadOnly = True
        Me.NumSuc.Width = 40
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
        Me.GroupBox1.Location = New System.Drawing.Point(608, 563)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(240, 48)
        Me.GroupBox1.TabIndex = 119
        Me.GroupBox1.TabStop = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.lblVnc)
        Me.GroupBox5.Controls.Add(Me.Label10)
        Me.GroupBox5.Location = New System.Drawing.Point(848, 563)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(104, 48)
        Me.GroupBox5.TabIndex = 124
        Me.GroupBox5.TabStop = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label15)
        Me.GroupBox6.Controls.Add(Me.cmbTip)
        Me.GroupBox6.Location = New System.Drawing.Point(752, 611)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(88, 48)
        Me.GroupBox6.TabIndex = 127
        Me.GroupBox6.TabStop = False
        '
        'fraSuc
        '
        Me.fraSuc.Controls.Add(Me.Label12)
        Me.fraSuc.Controls.Add(Me.txtSuc)
        Me.fraSuc.Location = New System.Drawing.Point(702, 611)
        Me.fraSuc.Name = "fraSuc"
        Me.fraSuc.Size = New System.Drawing.Size(48, 48)
        Me.fraSuc.TabIndex = 128
        Me.fraSuc.TabStop = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(22, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.NuevoToolStripButton, Me.CalcularToolStripButton, Me.ImprimirToolStripButton1, Me.ToolStripSeparator1})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(958, 44)
        Me.ToolStrip1.TabIndex = 154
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
        Me.PicLogo.Location = New System.Drawing.Point(16, 637)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(52, 22)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLogo.TabIndex = 175
        Me.PicLogo.TabStop = False
        '
        'frmIar_CalcAnvAnuTip
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(958, 668)
        Me.Controls.Add(Me.PicLogo)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.fraSuc)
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
        Me.Name = "frmIar_CalcAnvAnuTip"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema interfase Pdv - Consultar Análisis de la Venta Anual - POR CLASIFICACION"
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.cmsConSuc.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.grdCdx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.fraSuc.ResumeLayout(False)
        Me.fraSuc.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
