Namespace JalnoLor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIar_CuaVta
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ErrorProv As System.Windows.Forms.ErrorProvider
    Friend WithEvents txtDesc As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PicLogo As System.Windows.Forms.PictureBox
    Friend WithEvents grdCdx As System.Windows.Forms.DataGrid
    Friend WithEvents cmnuPos As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuConPos As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuPlu As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuPlu As System.Windows.Forms.MenuItem
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents Pos As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Plu As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Dplu As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents tbaPrincipal As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ExhibeTodo As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Insertar As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Imprimir As System.Windows.Forms.ToolBarButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblPlu As System.Windows.Forms.Label
    Friend WithEvents txtPlu As System.Windows.Forms.TextBox
    Friend WithEvents lblPos As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblTitPlu As System.Windows.Forms.Label
    Friend WithEvents txtPos As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblTot As System.Windows.Forms.Label
    Friend WithEvents Cant As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Importe As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents PBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblImp As System.Windows.Forms.Label
    Friend WithEvents Local As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents DescAlm As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Alm As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblAlm As System.Windows.Forms.Label
    Friend WithEvents txtAlm As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmnuAlm As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAlm As System.Windows.Forms.MenuItem
    Friend WithEvents txtLoc As System.Windows.Forms.TextBox
    Friend WithEvents lblLoc As System.Windows.Forms.Label
    Friend WithEvents cmnuLoc As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuConLoc As System.Windows.Forms.MenuItem
    Friend WithEvents imlToolBar As System.Windows.Forms.ImageList
    Friend WithEvents Unidad As JalnoLor.DataGridTextBoxColumnNoActiveCell
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkCom As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents chkCua As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIar_CuaVta))
        Me.ErrorProv = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.cmnuPos = New System.Windows.Forms.ContextMenu
        Me.mnuConPos = New System.Windows.Forms.MenuItem
        Me.cmnuPlu = New System.Windows.Forms.ContextMenu
        Me.mnuPlu = New System.Windows.Forms.MenuItem
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtPlu = New System.Windows.Forms.TextBox
        Me.txtPos = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblTitPlu = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblTot = New System.Windows.Forms.Label
        Me.PBar1 = New System.Windows.Forms.ProgressBar
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblImp = New System.Windows.Forms.Label
        Me.lblPlu = New System.Windows.Forms.Label
        Me.lblPos = New System.Windows.Forms.Label
        Me.lblAlm = New System.Windows.Forms.Label
        Me.txtAlm = New System.Windows.Forms.TextBox
        Me.cmnuAlm = New System.Windows.Forms.ContextMenu
        Me.mnuAlm = New System.Windows.Forms.MenuItem
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.lblLoc = New System.Windows.Forms.Label
        Me.txtLoc = New System.Windows.Forms.TextBox
        Me.cmnuLoc = New System.Windows.Forms.ContextMenu
        Me.mnuConLoc = New System.Windows.Forms.MenuItem
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkCom = New System.Windows.Forms.CheckBox
        Me.chkCua = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.PicLogo = New System.Windows.Forms.PictureBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.grdCdx = New System.Windows.Forms.DataGrid
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.Pos = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Local = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Alm = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.DescAlm = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Plu = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Dplu = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Cant = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Unidad = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.Importe = New JalnoLor.DataGridTextBoxColumnNoActiveCell
        Me.tbaPrincipal = New System.Windows.Forms.ToolBar
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.ExhibeTodo = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton
        Me.Insertar = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.Imprimir = New System.Windows.Forms.ToolBarButton
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.grdCdx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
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
        Me.mnuPlu.Text = "&Consultar insumos"
        '
        'txtPlu
        '
        Me.txtPlu.ContextMenu = Me.cmnuPlu
        Me.txtPlu.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPlu.Location = New System.Drawing.Point(192, 24)
        Me.txtPlu.MaxLength = 6
        Me.txtPlu.Name = "txtPlu"
        Me.txtPlu.Size = New System.Drawing.Size(48, 20)
        Me.txtPlu.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtPlu, "Clic derecho para consultar insumos")
        '
        'txtPos
        '
        Me.txtPos.ContextMenu = Me.cmnuPos
        Me.txtPos.Location = New System.Drawing.Point(8, 24)
        Me.txtPos.MaxLength = 2
        Me.txtPos.Name = "txtPos"
        Me.txtPos.Size = New System.Drawing.Size(24, 20)
        Me.txtPos.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtPos, "Clic derecho para consultar terminales Pos")
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(8, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(176, 16)
        Me.Label5.TabIndex = 46
        Me.Label5.Text = "Terminal Pos"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.Label5, "Filtrar por terminal pos")
        '
        'lblTitPlu
        '
        Me.lblTitPlu.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTitPlu.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitPlu.Location = New System.Drawing.Point(192, 8)
        Me.lblTitPlu.Name = "lblTitPlu"
        Me.lblTitPlu.Size = New System.Drawing.Size(280, 16)
        Me.lblTitPlu.TabIndex = 40
        Me.lblTitPlu.Text = "Insumo"
        Me.lblTitPlu.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblTitPlu, "Filtrar por insumos")
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.lblTot)
        Me.GroupBox4.Location = New System.Drawing.Point(728, 598)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(64, 48)
        Me.GroupBox4.TabIndex = 109
        Me.GroupBox4.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox4, "Totales")
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(8, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 16)
        Me.Label8.TabIndex = 78
        Me.Label8.Text = "Registros"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.Label8, "Total Registros")
        '
        'lblTot
        '
        Me.lblTot.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTot.Location = New System.Drawing.Point(8, 24)
        Me.lblTot.Name = "lblTot"
        Me.lblTot.Size = New System.Drawing.Size(48, 20)
        Me.lblTot.TabIndex = 71
        Me.lblTot.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblTot, "Total Registros")
        '
        'PBar1
        '
        Me.PBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PBar1.Location = New System.Drawing.Point(0, 652)
        Me.PBar1.Name = "PBar1"
        Me.PBar1.Size = New System.Drawing.Size(902, 16)
        Me.PBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.PBar1.TabIndex = 110
        Me.ToolTip1.SetToolTip(Me.PBar1, "Avance")
        Me.PBar1.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.lblImp)
        Me.GroupBox3.Location = New System.Drawing.Point(792, 598)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(104, 48)
        Me.GroupBox3.TabIndex = 111
        Me.GroupBox3.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox3, "Totales")
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 78
        Me.Label1.Text = "Costo"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.Label1, "Costo")
        '
        'lblImp
        '
        Me.lblImp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblImp.Location = New System.Drawing.Point(8, 24)
        Me.lblImp.Name = "lblImp"
        Me.lblImp.Size = New System.Drawing.Size(88, 20)
        Me.lblImp.TabIndex = 71
        Me.lblImp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblImp, "Costo")
        '
        'lblPlu
        '
        Me.lblPlu.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPlu.Location = New System.Drawing.Point(240, 24)
        Me.lblPlu.Name = "lblPlu"
        Me.lblPlu.Size = New System.Drawing.Size(232, 20)
        Me.lblPlu.TabIndex = 49
        Me.lblPlu.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblPlu, "Descirpción del Plu")
        '
        'lblPos
        '
        Me.lblPos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPos.Location = New System.Drawing.Point(32, 24)
        Me.lblPos.Name = "lblPos"
        Me.lblPos.Size = New System.Drawing.Size(160, 20)
        Me.lblPos.TabIndex = 47
        Me.lblPos.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblPos, "Terminal Pos")
        '
        'lblAlm
        '
        Me.lblAlm.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAlm.Location = New System.Drawing.Point(496, 24)
        Me.lblAlm.Name = "lblAlm"
        Me.lblAlm.Size = New System.Drawing.Size(184, 20)
        Me.lblAlm.TabIndex = 55
        Me.lblAlm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblAlm, "Almacén")
        '
        'txtAlm
        '
        Me.txtAlm.ContextMenu = Me.cmnuAlm
        Me.txtAlm.Location = New System.Drawing.Point(472, 24)
        Me.txtAlm.MaxLength = 3
        Me.txtAlm.Name = "txtAlm"
        Me.txtAlm.Size = New System.Drawing.Size(24, 20)
        Me.txtAlm.TabIndex = 54
        Me.ToolTip1.SetToolTip(Me.txtAlm, "Clic derecho para consultar almacenes")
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
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.lblLoc)
        Me.GroupBox5.Controls.Add(Me.txtLoc)
        Me.GroupBox5.Controls.Add(Me.Label10)
        Me.GroupBox5.Location = New System.Drawing.Point(56, 550)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(152, 48)
        Me.GroupBox5.TabIndex = 112
        Me.GroupBox5.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox5, "Totales")
        '
        'lblLoc
        '
        Me.lblLoc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLoc.Location = New System.Drawing.Point(24, 24)
        Me.lblLoc.Name = "lblLoc"
        Me.lblLoc.Size = New System.Drawing.Size(120, 20)
        Me.lblLoc.TabIndex = 114
        Me.lblLoc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblLoc, "Localización")
        '
        'txtLoc
        '
        Me.txtLoc.ContextMenu = Me.cmnuLoc
        Me.txtLoc.Location = New System.Drawing.Point(8, 24)
        Me.txtLoc.MaxLength = 1
        Me.txtLoc.Name = "txtLoc"
        Me.txtLoc.Size = New System.Drawing.Size(16, 20)
        Me.txtLoc.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.txtLoc, "Filtrar por Localización")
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
        'Label10
        '
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Location = New System.Drawing.Point(8, 8)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(136, 16)
        Me.Label10.TabIndex = 113
        Me.Label10.Text = "Localización"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.Label10, "Filtrar por Localización")
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(16, 16)
        Me.Label2.TabIndex = 114
        Me.Label2.Text = "C"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.Label2, "En unidad de compra")
        '
        'chkCom
        '
        Me.chkCom.Location = New System.Drawing.Point(10, 28)
        Me.chkCom.Name = "chkCom"
        Me.chkCom.Size = New System.Drawing.Size(16, 16)
        Me.chkCom.TabIndex = 113
        Me.ToolTip1.SetToolTip(Me.chkCom, "En unidad de compra")
        '
        'chkCua
        '
        Me.chkCua.Location = New System.Drawing.Point(26, 28)
        Me.chkCua.Name = "chkCua"
        Me.chkCua.Size = New System.Drawing.Size(16, 16)
        Me.chkCua.TabIndex = 116
        Me.ToolTip1.SetToolTip(Me.chkCua, "Cuantificar por Almacén / Plu")
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(24, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(16, 16)
        Me.Label4.TabIndex = 117
        Me.Label4.Text = "A"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.Label4, "Cuantificar por Almacén / Plu")
        '
        'PicLogo
        '
        Me.PicLogo.Location = New System.Drawing.Point(8, 606)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(96, 32)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PicLogo.TabIndex = 41
        Me.PicLogo.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.grdCdx)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 24)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(888, 520)
        Me.GroupBox2.TabIndex = 67
        Me.GroupBox2.TabStop = False
        '
        'grdCdx
        '
        Me.grdCdx.CaptionForeColor = System.Drawing.Color.White
        Me.grdCdx.CaptionText = "INSUMOS  CUANTIFICADOS  en  unidad de análisis"
        Me.grdCdx.DataMember = ""
        Me.grdCdx.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdCdx.Location = New System.Drawing.Point(8, 8)
        Me.grdCdx.Name = "grdCdx"
        Me.grdCdx.ReadOnly = True
        Me.grdCdx.Size = New System.Drawing.Size(872, 506)
        Me.grdCdx.TabIndex = 57
        Me.grdCdx.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.DataGrid = Me.grdCdx
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.Pos, Me.Local, Me.Alm, Me.DescAlm, Me.Plu, Me.Dplu, Me.Cant, Me.Unidad, Me.Importe})
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGridTableStyle1.MappingName = "tabCdx"
        Me.DataGridTableStyle1.ReadOnly = True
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
        'Local
        '
        Me.Local.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.Local.Format = ""
        Me.Local.FormatInfo = Nothing
        Me.Local.HeaderText = "Loc"
        Me.Local.MappingName = "aLoc"
        Me.Local.NullText = ""
        Me.Local.ReadOnly = True
        Me.Local.Width = 30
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
        Me.Alm.Width = 30
        '
        'DescAlm
        '
        Me.DescAlm.Format = ""
        Me.DescAlm.FormatInfo = Nothing
        Me.DescAlm.HeaderText = "    Almacén"
        Me.DescAlm.MappingName = "aDal"
        Me.DescAlm.NullText = ""
        Me.DescAlm.ReadOnly = True
        Me.DescAlm.Width = 130
        '
        'Plu
        '
        Me.Plu.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.Plu.Format = ""
        Me.Plu.FormatInfo = Nothing
        Me.Plu.HeaderText = "Insumo"
        Me.Plu.MappingName = "aIns"
        Me.Plu.NullText = ""
        Me.Plu.ReadOnly = True
        Me.Plu.Width = 50
        '
        'Dplu
        '
        Me.Dplu.Format = ""
        Me.Dplu.FormatInfo = Nothing
        Me.Dplu.HeaderText = "     Descripción del insumo"
        Me.Dplu.MappingName = "aDin"
        Me.Dplu.NullText = ""
        Me.Dplu.ReadOnly = True
        Me.Dplu.Width = 281
        '
        'Cant
        '
        Me.Cant.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Cant.Format = "##0.0000"
        Me.Cant.FormatInfo = Nothing
        Me.Cant.HeaderText = "Cantidad  ."
        Me.Cant.MappingName = "aCan"
        Me.Cant.NullText = ""
        Me.Cant.ReadOnly = True
        Me.Cant.Width = 85
        '
        'Unidad
        '
        Me.Unidad.Format = ""
        Me.Unidad.FormatInfo = Nothing
        Me.Unidad.HeaderText = "   Unidad"
        Me.Unidad.MappingName = "aUni"
        Me.Unidad.NullText = ""
        Me.Unidad.ReadOnly = True
        Me.Unidad.Width = 80
        '
        'Importe
        '
        Me.Importe.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.Importe.Format = "#,##0.0000"
        Me.Importe.FormatInfo = Nothing
        Me.Importe.HeaderText = "Importe  ."
        Me.Importe.MappingName = "aImp"
        Me.Importe.NullText = ""
        Me.Importe.ReadOnly = True
        Me.Importe.Width = 95
        '
        'tbaPrincipal
        '
        Me.tbaPrincipal.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton1, Me.ToolBarButton3, Me.ExhibeTodo, Me.ToolBarButton4, Me.Insertar, Me.ToolBarButton2, Me.Imprimir})
        Me.tbaPrincipal.DropDownArrows = True
        Me.tbaPrincipal.ImageList = Me.imlToolBar
        Me.tbaPrincipal.Location = New System.Drawing.Point(0, 0)
        Me.tbaPrincipal.Name = "tbaPrincipal"
        Me.tbaPrincipal.ShowToolTips = True
        Me.tbaPrincipal.Size = New System.Drawing.Size(902, 28)
        Me.tbaPrincipal.TabIndex = 107
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.Name = "ToolBarButton3"
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ExhibeTodo
        '
        Me.ExhibeTodo.ImageIndex = 3
        Me.ExhibeTodo.Name = "ExhibeTodo"
        Me.ExhibeTodo.ToolTipText = "Exhibe Todo"
        '
        'ToolBarButton4
        '
        Me.ToolBarButton4.Name = "ToolBarButton4"
        Me.ToolBarButton4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Insertar
        '
        Me.Insertar.ImageIndex = 2
        Me.Insertar.Name = "Insertar"
        Me.Insertar.ToolTipText = "Calcular Venta de Plus"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Name = "ToolBarButton2"
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Imprimir
        '
        Me.Imprimir.ImageIndex = 1
        Me.Imprimir.Name = "Imprimir"
        Me.Imprimir.ToolTipText = "Imprimir"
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
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.lblAlm)
        Me.GroupBox1.Controls.Add(Me.txtAlm)
        Me.GroupBox1.Controls.Add(Me.lblPlu)
        Me.GroupBox1.Controls.Add(Me.txtPlu)
        Me.GroupBox1.Controls.Add(Me.lblPos)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.lblTitPlu)
        Me.GroupBox1.Controls.Add(Me.txtPos)
        Me.GroupBox1.Location = New System.Drawing.Point(208, 550)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(688, 48)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(472, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(208, 16)
        Me.Label3.TabIndex = 56
        Me.Label3.Text = "Almacén"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label4)
        Me.GroupBox6.Controls.Add(Me.Label2)
        Me.GroupBox6.Controls.Add(Me.chkCom)
        Me.GroupBox6.Controls.Add(Me.chkCua)
        Me.GroupBox6.Location = New System.Drawing.Point(8, 550)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(48, 48)
        Me.GroupBox6.TabIndex = 115
        Me.GroupBox6.TabStop = False
        '
        'frmIar_CuaVta
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(902, 668)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.PBar1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.tbaPrincipal)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.PicLogo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_CuaVta"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema Interfase Argus - Cuantificar Insumos"
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.grdCdx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
