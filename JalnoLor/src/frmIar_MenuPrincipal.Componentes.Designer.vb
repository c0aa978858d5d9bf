Namespace JalnoLor
Partial Class frmIar_MenuPrincipal
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIar_MenuPrincipal))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblMsgBD = New System.Windows.Forms.Label
        Me.picAud = New System.Windows.Forms.PictureBox
        Me.lblNumLoc = New System.Windows.Forms.Label
        Me.lblNombreLoc = New System.Windows.Forms.Label
        Me.lblVer = New System.Windows.Forms.Label
        Me.lblNomMes = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.sbaPrincipal = New System.Windows.Forms.StatusBar
        Me.sbpNumeroEmpresa = New System.Windows.Forms.StatusBarPanel
        Me.sbpNombreEmpresa = New System.Windows.Forms.StatusBarPanel
        Me.sbpNumeroUsuario = New System.Windows.Forms.StatusBarPanel
        Me.sbpNombreUsuario = New System.Windows.Forms.StatusBarPanel
        Me.Conexion = New System.Windows.Forms.StatusBarPanel
        Me.sbpServidorAutorizado = New System.Windows.Forms.StatusBarPanel
        Me.sbpLicenciaPc = New System.Windows.Forms.StatusBarPanel
        Me.PicSierra = New System.Windows.Forms.PictureBox
        Me.PicLogo = New System.Windows.Forms.PictureBox
        Me.PicLogoF = New System.Windows.Forms.PictureBox
        Me.picNet = New System.Windows.Forms.PictureBox
        Me.picLogoM = New System.Windows.Forms.PictureBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.AltasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AltaTerminalesPosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AltaAlmacenesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AltaLocalizacionesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AltaConceptosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.AltaTablaDeReferenciaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.AltaInstalarentaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AltaRegistrarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ReportesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InterfasePToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepTerminalesPosToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.RepAlmacenesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.RepLocalizacionesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator
        Me.RepConceptosToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.RepTablaToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.VentaDePlusToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.RepVtaTerminalesPosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepVtaLocalizacionoolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepVtaAlmacenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepVtaPlusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator
        Me.InsumosCuantificadosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepInsTerminalPosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepInsLocalizacionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepInsAlmacenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepInsInsumoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AnalisisDeVentaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepAnaPorLocalizaciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepAnaPorAlmacenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepAnaPorClasificaciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.RepAnaPorDíaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepAnaDiaTotalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.RepAnaDiaPorLocalizaciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepAnaDiaPorAlmacenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepAnaDiaPorClasificaciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.RepAnaDiaPérdidasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.RepAnaAnualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepAnaAnuTotalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.RepAnaAnuPorLocalizaciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepAnaAnuPorAlmacenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepAnaAnuPorClasificaciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.RepAnaAnuPérdidasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator
        Me.RepCortesiasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator
        Me.RepAnálisisDeAjustesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepVentasNoConsideradasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepAltoMovimientoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepFugasYMermasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepFugTotalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RepFugPorClasificaciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MantenimientoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ParámetrosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DefinirPeriodoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripSeparator
        Me.BorrarAnalisisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripSeparator
        Me.ConsultarSeguridadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BorrarSeguridadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripSeparator
        Me.AuditoríaDeInterfaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ACercaDeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpcionesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InstalarVentaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PeríodoToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.CalculadoraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ManualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ManualDeoperaciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ManualDeactualizacionesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.picAud, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpNumeroEmpresa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpNombreEmpresa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpNumeroUsuario, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpNombreUsuario, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Conexion, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpServidorAutorizado, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpLicenciaPc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicSierra, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicLogoF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picNet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLogoM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer2
        '
        Me.Timer2.Interval = 1000
        '
        'lblMsgBD
        '
        Me.lblMsgBD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMsgBD.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsgBD.ForeColor = System.Drawing.Color.Red
        Me.lblMsgBD.Location = New System.Drawing.Point(114, 477)
        Me.lblMsgBD.Name = "lblMsgBD"
        Me.lblMsgBD.Size = New System.Drawing.Size(168, 26)
        Me.lblMsgBD.TabIndex = 117
        Me.lblMsgBD.Text = "Interfase a Contabilidad inactivada.  BDCnt_000999_2008 sin conexión."
        Me.ToolTip1.SetToolTip(Me.lblMsgBD, "Interfase a Contabilidad inactivada.")
        Me.lblMsgBD.Visible = False
        '
        'picAud
        '
        Me.picAud.BackColor = System.Drawing.Color.Transparent
        Me.picAud.Image = CType(resources.GetObject("picAud.Image"), System.Drawing.Image)
        Me.picAud.Location = New System.Drawing.Point(593, 532)
        Me.picAud.Name = "picAud"
        Me.picAud.Size = New System.Drawing.Size(35, 40)
        Me.picAud.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picAud.TabIndex = 137
        Me.picAud.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picAud, "Corregir todas las observaciones, es importante para controlar su costo.")
        '
        'lblNumLoc
        '
        Me.lblNumLoc.BackColor = System.Drawing.Color.Transparent
        Me.lblNumLoc.Font = New System.Drawing.Font("Roboto", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumLoc.ForeColor = System.Drawing.Color.DodgerBlue
        Me.lblNumLoc.Location = New System.Drawing.Point(8, 555)
        Me.lblNumLoc.Name = "lblNumLoc"
        Me.lblNumLoc.Size = New System.Drawing.Size(32, 20)
        Me.lblNumLoc.TabIndex = 35
        Me.lblNumLoc.Text = "000"
        Me.lblNumLoc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblNumLoc, "Número de localización asignada.")
        '
        'lblNombreLoc
        '
        Me.lblNombreLoc.BackColor = System.Drawing.Color.Transparent
        Me.lblNombreLoc.Font = New System.Drawing.Font("Roboto", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNombreLoc.ForeColor = System.Drawing.Color.DodgerBlue
        Me.lblNombreLoc.Location = New System.Drawing.Point(46, 555)
        Me.lblNombreLoc.Name = "lblNombreLoc"
        Me.lblNombreLoc.Size = New System.Drawing.Size(296, 20)
        Me.lblNombreLoc.TabIndex = 4
        Me.lblNombreLoc.Text = "CASA DEL PUERTO"
        Me.lblNombreLoc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblNombreLoc, "Nombre de la localización asignada.")
        '
        'lblVer
        '
        Me.lblVer.AutoSize = True
        Me.lblVer.BackColor = System.Drawing.Color.Transparent
        Me.lblVer.Font = New System.Drawing.Font("Roboto", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVer.ForeColor = System.Drawing.Color.DodgerBlue
        Me.lblVer.Location = New System.Drawing.Point(61, 532)
        Me.lblVer.Name = "lblVer"
        Me.lblVer.Size = New System.Drawing.Size(144, 18)
        Me.lblVer.TabIndex = 140
        Me.lblVer.Text = "Versión  1.1.2.10501"
        Me.ToolTip1.SetToolTip(Me.lblVer, "Versión")
        '
        'lblNomMes
        '
        Me.lblNomMes.AutoSize = True
        Me.lblNomMes.BackColor = System.Drawing.Color.Transparent
        Me.lblNomMes.Font = New System.Drawing.Font("Roboto", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNomMes.ForeColor = System.Drawing.Color.DodgerBlue
        Me.lblNomMes.Location = New System.Drawing.Point(250, 532)
        Me.lblNomMes.Name = "lblNomMes"
        Me.lblNomMes.Size = New System.Drawing.Size(84, 18)
        Me.lblNomMes.TabIndex = 141
        Me.lblNomMes.Text = "Septiembre"
        Me.ToolTip1.SetToolTip(Me.lblNomMes, "Mes de operación")
        '
        'Timer1
        '
        Me.Timer1.Interval = 10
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
        Me.imlToolBar.Images.SetKeyName(15, "REFBAR.ICO")
        '
        'sbaPrincipal
        '
        Me.sbaPrincipal.Location = New System.Drawing.Point(0, 553)
        Me.sbaPrincipal.Name = "sbaPrincipal"
        Me.sbaPrincipal.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbpNumeroEmpresa, Me.sbpNombreEmpresa, Me.sbpNumeroUsuario, Me.sbpNombreUsuario, Me.Conexion, Me.sbpServidorAutorizado, Me.sbpLicenciaPc})
        Me.sbaPrincipal.ShowPanels = True
        Me.sbaPrincipal.Size = New System.Drawing.Size(640, 22)
        Me.sbaPrincipal.SizingGrip = False
        Me.sbaPrincipal.TabIndex = 23
        Me.sbaPrincipal.Visible = False
        '
        'sbpNumeroEmpresa
        '
        Me.sbpNumeroEmpresa.Icon = CType(resources.GetObject("sbpNumeroEmpresa.Icon"), System.Drawing.Icon)
        Me.sbpNumeroEmpresa.Name = "sbpNumeroEmpresa"
        Me.sbpNumeroEmpresa.ToolTipText = "Número de licencia autorizada"
        Me.sbpNumeroEmpresa.Width = 65
        '
        'sbpNombreEmpresa
        '
        Me.sbpNombreEmpresa.Name = "sbpNombreEmpresa"
        Me.sbpNombreEmpresa.ToolTipText = "Nombre de empresa autorizada"
        Me.sbpNombreEmpresa.Width = 230
        '
        'sbpNumeroUsuario
        '
        Me.sbpNumeroUsuario.Icon = CType(resources.GetObject("sbpNumeroUsuario.Icon"), System.Drawing.Icon)
        Me.sbpNumeroUsuario.Name = "sbpNumeroUsuario"
        Me.sbpNumeroUsuario.ToolTipText = "Número de usuario"
        Me.sbpNumeroUsuario.Width = 55
        '
        'sbpNombreUsuario
        '
        Me.sbpNombreUsuario.Name = "sbpNombreUsuario"
        Me.sbpNombreUsuario.ToolTipText = "Nombre de usuario"
        Me.sbpNombreUsuario.Width = 230
        '
        'Conexion
        '
        Me.Conexion.Icon = CType(resources.GetObject("Conexion.Icon"), System.Drawing.Icon)
        Me.Conexion.Name = "Conexion"
        Me.Conexion.ToolTipText = "Conexión"
        Me.Conexion.Width = 70
        '
        'sbpServidorAutorizado
        '
        Me.sbpServidorAutorizado.Icon = CType(resources.GetObject("sbpServidorAutorizado.Icon"), System.Drawing.Icon)
        Me.sbpServidorAutorizado.Name = "sbpServidorAutorizado"
        Me.sbpServidorAutorizado.ToolTipText = "Servidor Autorizado"
        Me.sbpServidorAutorizado.Width = 200
        '
        'sbpLicenciaPc
        '
        Me.sbpLicenciaPc.Name = "sbpLicenciaPc"
        Me.sbpLicenciaPc.ToolTipText = "Licencia Pc autorizada"
        Me.sbpLicenciaPc.Width = 50
        '
        'PicSierra
        '
        Me.PicSierra.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PicSierra.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicSierra.Image = CType(resources.GetObject("PicSierra.Image"), System.Drawing.Image)
        Me.PicSierra.Location = New System.Drawing.Point(24, 376)
        Me.PicSierra.Name = "PicSierra"
        Me.PicSierra.Size = New System.Drawing.Size(0, 98)
        Me.PicSierra.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicSierra.TabIndex = 24
        Me.PicSierra.TabStop = False
        Me.PicSierra.Visible = False
        '
        'PicLogo
        '
        Me.PicLogo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PicLogo.Image = CType(resources.GetObject("PicLogo.Image"), System.Drawing.Image)
        Me.PicLogo.Location = New System.Drawing.Point(12, 441)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(96, 88)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PicLogo.TabIndex = 25
        Me.PicLogo.TabStop = False
        Me.PicLogo.Visible = False
        '
        'PicLogoF
        '
        Me.PicLogoF.Image = CType(resources.GetObject("PicLogoF.Image"), System.Drawing.Image)
        Me.PicLogoF.Location = New System.Drawing.Point(114, 450)
        Me.PicLogoF.Name = "PicLogoF"
        Me.PicLogoF.Size = New System.Drawing.Size(80, 24)
        Me.PicLogoF.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLogoF.TabIndex = 26
        Me.PicLogoF.TabStop = False
        Me.PicLogoF.Visible = False
        '
        'picNet
        '
        Me.picNet.Image = CType(resources.GetObject("picNet.Image"), System.Drawing.Image)
        Me.picNet.Location = New System.Drawing.Point(230, 497)
        Me.picNet.Name = "picNet"
        Me.picNet.Size = New System.Drawing.Size(56, 32)
        Me.picNet.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picNet.TabIndex = 135
        Me.picNet.TabStop = False
        Me.picNet.Visible = False
        '
        'picLogoM
        '
        Me.picLogoM.BackColor = System.Drawing.Color.Transparent
        Me.picLogoM.BackgroundImage = CType(resources.GetObject("picLogoM.BackgroundImage"), System.Drawing.Image)
        Me.picLogoM.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picLogoM.Location = New System.Drawing.Point(59, 225)
        Me.picLogoM.Name = "picLogoM"
        Me.picLogoM.Size = New System.Drawing.Size(204, 85)
        Me.picLogoM.TabIndex = 138
        Me.picLogoM.TabStop = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.DodgerBlue
        Me.Label4.ImageList = Me.imlToolBar
        Me.Label4.Location = New System.Drawing.Point(4, 161)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(322, 48)
        Me.Label4.TabIndex = 139
        Me.Label4.Text = "INTERFASE PDV"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AltasToolStripMenuItem, Me.ReportesToolStripMenuItem, Me.MantenimientoToolStripMenuItem, Me.ACercaDeToolStripMenuItem, Me.OpcionesToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(640, 27)
        Me.MenuStrip1.TabIndex = 144
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'AltasToolStripMenuItem
        '
        Me.AltasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AltaTerminalesPosToolStripMenuItem, Me.AltaAlmacenesToolStripMenuItem, Me.AltaLocalizacionesToolStripMenuItem, Me.AltaConceptosToolStripMenuItem, Me.ToolStripMenuItem1, Me.AltaTablaDeReferenciaToolStripMenuItem, Me.ToolStripMenuItem3, Me.AltaInstalarentaToolStripMenuItem, Me.AltaRegistrarToolStripMenuItem, Me.ToolStripSeparator1})
        Me.AltasToolStripMenuItem.Image = CType(resources.GetObject("AltasToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AltasToolStripMenuItem.Name = "AltasToolStripMenuItem"
        Me.AltasToolStripMenuItem.Size = New System.Drawing.Size(67, 23)
        Me.AltasToolStripMenuItem.Text = "&Altas"
        '
        'AltaTerminalesPosToolStripMenuItem
        '
        Me.AltaTerminalesPosToolStripMenuItem.Image = CType(resources.GetObject("AltaTerminalesPosToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AltaTerminalesPosToolStripMenuItem.Name = "AltaTerminalesPosToolStripMenuItem"
        Me.AltaTerminalesPosToolStripMenuItem.Size = New System.Drawing.Size(264, 24)
        Me.AltaTerminalesPosToolStripMenuItem.Text = "&Terminales Pos"
        Me.AltaTerminalesPosToolStripMenuItem.ToolTipText = "Terminales Pos"
        '
        'AltaAlmacenesToolStripMenuItem
        '
        Me.AltaAlmacenesToolStripMenuItem.Image = CType(resources.GetObject("AltaAlmacenesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AltaAlmacenesToolStripMenuItem.Name = "AltaAlmacenesToolStripMenuItem"
        Me.AltaAlmacenesToolStripMenuItem.Size = New System.Drawing.Size(264, 24)
        Me.AltaAlmacenesToolStripMenuItem.Text = "&Almacenes"
        Me.AltaAlmacenesToolStripMenuItem.ToolTipText = "Almacenes"
        '
        'AltaLocalizacionesToolStripMenuItem
        '
        Me.AltaLocalizacionesToolStripMenuItem.Image = CType(resources.GetObject("AltaLocalizacionesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AltaLocalizacionesToolStripMenuItem.Name = "AltaLocalizacionesToolStripMenuItem"
        Me.AltaLocalizacionesToolStripMenuItem.Size = New System.Drawing.Size(264, 24)
        Me.AltaLocalizacionesToolStripMenuItem.Text = "&Localizaciones"
        Me.AltaLocalizacionesToolStripMenuItem.ToolTipText = "Localizacionnnnnnnnnnnnnnnnnnnnnnnnnnnnnnnnnnnnnnnnnnnnnn"
        '
        'AltaConceptosToolStripMenuItem
        '
        Me.AltaConceptosToolStripMenuItem.Image = CType(resources.GetObject("AltaConceptosToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AltaConceptosToolStripMenuItem.Name = "AltaConceptosToolStripMenuItem"
        Me.AltaConceptosToolStripMenuItem.Size = New System.Drawing.Size(264, 24)
        Me.AltaConceptosToolStripMenuItem.Text = "&Conceptos de costo justificado"
        Me.AltaConceptosToolStripMenuItem.ToolTipText = "Conceptos de costo justificado"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(261, 6)
        '
        'AltaTablaDeReferenciaToolStripMenuItem
        '
        Me.AltaTablaDeReferenciaToolStripMenuItem.Image = CType(resources.GetObject("AltaTablaDeReferenciaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AltaTablaDeReferenciaToolStripMenuItem.Name = "AltaTablaDeReferenciaToolStripMenuItem"
        Me.AltaTablaDeReferenciaToolStripMenuItem.Size = New System.Drawing.Size(264, 24)
        Me.AltaTablaDeReferenciaToolStripMenuItem.Text = "&Tabla de referencia"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(261, 6)
        '
        'AltaInstalarentaToolStripMenuItem
        '
        Me.AltaInstalarentaToolStripMenuItem.Image = CType(resources.GetObject("AltaInstalarentaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AltaInstalarentaToolStripMenuItem.Name = "AltaInstalarentaToolStripMenuItem"
        Me.AltaInstalarentaToolStripMenuItem.Size = New System.Drawing.Size(264, 24)
        Me.AltaInstalarentaToolStripMenuItem.Text = "&Instalar venta"
        Me.AltaInstalarentaToolStripMenuItem.ToolTipText = "Instalar venta"
        '
        'AltaRegistrarToolStripMenuItem
        '
        Me.AltaRegistrarToolStripMenuItem.Image = CType(resources.GetObject("AltaRegistrarToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AltaRegistrarToolStripMenuItem.Name = "AltaRegistrarToolStripMenuItem"
        Me.AltaRegistrarToolStripMenuItem.Size = New System.Drawing.Size(264, 24)
        Me.AltaRegistrarToolStripMenuItem.Text = "&Registrar en cardex"
        Me.AltaRegistrarToolStripMenuItem.ToolTipText = "Registrar en cardex"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(261, 6)
        '
        'ReportesToolStripMenuItem
        '
        Me.ReportesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InterfasePToolStripMenuItem, Me.ToolStripMenuItem2, Me.VentaDePlusToolStripMenuItem1, Me.ToolStripMenuItem5, Me.InsumosCuantificadosToolStripMenuItem, Me.AnalisisDeVentaToolStripMenuItem, Me.ToolStripMenuItem6, Me.RepCortesiasToolStripMenuItem, Me.ToolStripMenuItem7, Me.RepAnálisisDeAjustesToolStripMenuItem, Me.RepVentasNoConsideradasToolStripMenuItem, Me.RepAltoMovimientoToolStripMenuItem, Me.RepFugasYMermasToolStripMenuItem})
        Me.ReportesToolStripMenuItem.Image = CType(resources.GetObject("ReportesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ReportesToolStripMenuItem.Name = "ReportesToolStripMenuItem"
        Me.ReportesToolStripMenuItem.Size = New System.Drawing.Size(91, 23)
        Me.ReportesToolStripMenuItem.Text = "&Reportes"
        '
        'InterfasePToolStripMenuItem
        '
        Me.InterfasePToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RepTerminalesPosToolStripMenuItem1, Me.RepAlmacenesToolStripMenuItem1, Me.RepLocalizacionesToolStripMenuItem1, Me.ToolStripMenuItem4, Me.RepConceptosToolStripMenuItem1, Me.RepTablaToolStripMenuItem1, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9})
        Me.InterfasePToolStripMenuItem.Image = CType(resources.GetObject("InterfasePToolStripMenuItem.Image"), System.Drawing.Image)
        Me.InterfasePToolStripMenuItem.Name = "InterfasePToolStripMenuItem"
        Me.InterfasePToolStripMenuItem.Size = New System.Drawing.Size(224, 24)
        Me.InterfasePToolStripMenuItem.Text = "&Interfase Pdv"
        '
        'RepTerminalesPosToolStripMenuItem1
        '
        Me.RepTerminalesPosToolStripMenuItem1.Image = CType(resources.GetObject("RepTerminalesPosToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.RepTerminalesPosToolStripMenuItem1.Name = "RepTerminalesPosToolStripMenuItem1"
        Me.RepTerminalesPosToolStripMenuItem1.Size = New System.Drawing.Size(264, 24)
        Me.RepTerminalesPosToolStripMenuItem1.Text = "&Terminales Pos"
        '
        'RepAlmacenesToolStripMenuItem1
        '
        Me.RepAlmacenesToolStripMenuItem1.Image = CType(resources.GetObject("RepAlmacenesToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.RepAlmacenesToolStripMenuItem1.Name = "RepAlmacenesToolStripMenuItem1"
        Me.RepAlmacenesToolStripMenuItem1.Size = New System.Drawing.Size(264, 24)
        Me.RepAlmacenesToolStripMenuItem1.Text = "&Almacenes"
        '
        'RepLocalizacionesToolStripMenuItem1
        '
        Me.RepLocalizacionesToolStripMenuItem1.Image = CType(resources.GetObject("RepLocalizacionesToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.RepLocalizacionesToolStripMenuItem1.Name = "RepLocalizacionesToolStripMenuItem1"
        Me.RepLocalizacionesToolStripMenuItem1.Size = New System.Drawing.Size(264, 24)
        Me.RepLocalizacionesToolStripMenuItem1.Text = "&Localizaciones"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(261, 6)
        '
        'RepConceptosToolStripMenuItem1
        '
        Me.RepConceptosToolStripMenuItem1.Image = CType(resources.GetObject("RepConceptosToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.RepConceptosToolStripMenuItem1.Name = "RepConceptosToolStripMenuItem1"
        Me.RepConceptosToolStripMenuItem1.Size = New System.Drawing.Size(264, 24)
        Me.RepConceptosToolStripMenuItem1.Text = "&Conceptos de costo justificado"
        '
        'RepTablaToolStripMenuItem1
        '
        Me.RepTablaToolStripMenuItem1.Image = CType(resources.GetObject("RepTablaToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.RepTablaToolStripMenuItem1.Name = "RepTablaToolStripMenuItem1"
        Me.RepTablaToolStripMenuItem1.Size = New System.Drawing.Size(264, 24)
        Me.RepTablaToolStripMenuItem1.Text = "&Tabla de interfase"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(261, 6)
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(261, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(221, 6)
        '
        'VentaDePlusToolStripMenuItem1
        '
        Me.VentaDePlusToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RepVtaTerminalesPosToolStripMenuItem, Me.RepVtaLocalizacionoolStripMenuItem, Me.RepVtaAlmacenToolStripMenuItem, Me.RepVtaPlusToolStripMenuItem, Me.ToolStripMenuItem13})
        Me.VentaDePlusToolStripMenuItem1.Image = CType(resources.GetObject("VentaDePlusToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.VentaDePlusToolStripMenuItem1.Name = "VentaDePlusToolStripMenuItem1"
        Me.VentaDePlusToolStripMenuItem1.Size = New System.Drawing.Size(224, 24)
        Me.VentaDePlusToolStripMenuItem1.Text = "Venta de &Plus"
        '
        'RepVtaTerminalesPosToolStripMenuItem
        '
        Me.RepVtaTerminalesPosToolStripMenuItem.Image = CType(resources.GetObject("RepVtaTerminalesPosToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepVtaTerminalesPosToolStripMenuItem.Name = "RepVtaTerminalesPosToolStripMenuItem"
        Me.RepVtaTerminalesPosToolStripMenuItem.Size = New System.Drawing.Size(178, 24)
        Me.RepVtaTerminalesPosToolStripMenuItem.Text = "Por &Terminal Pos"
        '
        'RepVtaLocalizacionoolStripMenuItem
        '
        Me.RepVtaLocalizacionoolStripMenuItem.Image = CType(resources.GetObject("RepVtaLocalizacionoolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepVtaLocalizacionoolStripMenuItem.Name = "RepVtaLocalizacionoolStripMenuItem"
        Me.RepVtaLocalizacionoolStripMenuItem.Size = New System.Drawing.Size(178, 24)
        Me.RepVtaLocalizacionoolStripMenuItem.Text = "Por &Localización"
        '
        'RepVtaAlmacenToolStripMenuItem
        '
        Me.RepVtaAlmacenToolStripMenuItem.Image = CType(resources.GetObject("RepVtaAlmacenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepVtaAlmacenToolStripMenuItem.Name = "RepVtaAlmacenToolStripMenuItem"
        Me.RepVtaAlmacenToolStripMenuItem.Size = New System.Drawing.Size(178, 24)
        Me.RepVtaAlmacenToolStripMenuItem.Text = "Por &Almacen"
        '
        'RepVtaPlusToolStripMenuItem
        '
        Me.RepVtaPlusToolStripMenuItem.Image = CType(resources.GetObject("RepVtaPlusToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepVtaPlusToolStripMenuItem.Name = "RepVtaPlusToolStripMenuItem"
        Me.RepVtaPlusToolStripMenuItem.Size = New System.Drawing.Size(178, 24)
        Me.RepVtaPlusToolStripMenuItem.Text = "Por &Plu"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(175, 6)
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(221, 6)
        '
        'InsumosCuantificadosToolStripMenuItem
        '
        Me.InsumosCuantificadosToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RepInsTerminalPosToolStripMenuItem, Me.RepInsLocalizacionToolStripMenuItem, Me.RepInsAlmacenToolStripMenuItem, Me.RepInsInsumoToolStripMenuItem})
        Me.InsumosCuantificadosToolStripMenuItem.Image = CType(resources.GetObject("InsumosCuantificadosToolStripMenuItem.Image"), System.Drawing.Image)
        Me.InsumosCuantificadosToolStripMenuItem.Name = "InsumosCuantificadosToolStripMenuItem"
        Me.InsumosCuantificadosToolStripMenuItem.Size = New System.Drawing.Size(224, 24)
        Me.InsumosCuantificadosToolStripMenuItem.Text = "Insumos &Cuantificados"
        '
        'RepInsTerminalPosToolStripMenuItem
        '
        Me.RepInsTerminalPosToolStripMenuItem.Image = CType(resources.GetObject("RepInsTerminalPosToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepInsTerminalPosToolStripMenuItem.Name = "RepInsTerminalPosToolStripMenuItem"
        Me.RepInsTerminalPosToolStripMenuItem.Size = New System.Drawing.Size(178, 24)
        Me.RepInsTerminalPosToolStripMenuItem.Text = "Por &Terminal Pos"
        '
        'RepInsLocalizacionToolStripMenuItem
        '
        Me.RepInsLocalizacionToolStripMenuItem.Image = CType(resources.GetObject("RepInsLocalizacionToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepInsLocalizacionToolStripMenuItem.Name = "RepInsLocalizacionToolStripMenuItem"
        Me.RepInsLocalizacionToolStripMenuItem.Size = New System.Drawing.Size(178, 24)
        Me.RepInsLocalizacionToolStripMenuItem.Text = "Por &Localización"
        '
        'RepInsAlmacenToolStripMenuItem
        '
        Me.RepInsAlmacenToolStripMenuItem.Image = CType(resources.GetObject("RepInsAlmacenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepInsAlmacenToolStripMenuItem.Name = "RepInsAlmacenToolStripMenuItem"
        Me.RepInsAlmacenToolStripMenuItem.Size = New System.Drawing.Size(178, 24)
        Me.RepInsAlmacenToolStripMenuItem.Text = "Por &Almacen"
        '
        'RepInsInsumoToolStripMenuItem
        '
        Me.RepInsInsumoToolStripMenuItem.Image = CType(resources.GetObject("RepInsInsumoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepInsInsumoToolStripMenuItem.Name = "RepInsInsumoToolStripMenuItem"
        Me.RepInsInsumoToolStripMenuItem.Size = New System.Drawing.Size(178, 24)
        Me.RepInsInsumoToolStripMenuItem.Text = "Por &Insumo"
        '
        'AnalisisDeVentaToolStripMenuItem
        '
        Me.AnalisisDeVentaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RepAnaPorLocalizaciónToolStripMenuItem, Me.RepAnaPorAlmacenToolStripMenuItem, Me.RepAnaPorClasificaciónToolStripMenuItem, Me.ToolStripSeparator2, Me.RepAnaPorDíaToolStripMenuItem, Me.RepAnaAnualToolStripMenuItem, Me.ToolStripSeparator3})
        Me.AnalisisDeVentaToolStripMenuItem.Image = CType(resources.GetObject("AnalisisDeVentaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AnalisisDeVentaToolStripMenuItem.Name = "AnalisisDeVentaToolStripMenuItem"
        Me.AnalisisDeVentaToolStripMenuItem.Size = New System.Drawing.Size(224, 24)
        Me.AnalisisDeVentaToolStripMenuItem.Text = "&Análisis de la &Venta"
        '
        'RepAnaPorLocalizaciónToolStripMenuItem
        '
        Me.RepAnaPorLocalizaciónToolStripMenuItem.Image = CType(resources.GetObject("RepAnaPorLocalizaciónToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepAnaPorLocalizaciónToolStripMenuItem.Name = "RepAnaPorLocalizaciónToolStripMenuItem"
        Me.RepAnaPorLocalizaciónToolStripMenuItem.Size = New System.Drawing.Size(175, 24)
        Me.RepAnaPorLocalizaciónToolStripMenuItem.Text = "Por &Localización"
        '
        'RepAnaPorAlmacenToolStripMenuItem
        '
        Me.RepAnaPorAlmacenToolStripMenuItem.Image = CType(resources.GetObject("RepAnaPorAlmacenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepAnaPorAlmacenToolStripMenuItem.Name = "RepAnaPorAlmacenToolStripMenuItem"
        Me.RepAnaPorAlmacenToolStripMenuItem.Size = New System.Drawing.Size(175, 24)
        Me.RepAnaPorAlmacenToolStripMenuItem.Text = "Por &Almacen"
        '
        'RepAnaPorClasificaciónToolStripMenuItem
        '
        Me.RepAnaPorClasificaciónToolStripMenuItem.Image = CType(resources.GetObject("RepAnaPorClasificaciónToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepAnaPorClasificaciónToolStripMenuItem.Name = "RepAnaPorClasificaciónToolStripMenuItem"
        Me.RepAnaPorClasificaciónToolStripMenuItem.Size = New System.Drawing.Size(175, 24)
        Me.RepAnaPorClasificaciónToolStripMenuItem.Text = "Por &Clasificación"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(172, 6)
        '
        'RepAnaPorDíaToolStripMenuItem
        '
        Me.RepAnaPorDíaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RepAnaDiaTotalToolStripMenuItem, Me.ToolStripSeparator4, Me.RepAnaDiaPorLocalizaciónToolStripMenuItem, Me.RepAnaDiaPorAlmacenToolStripMenuItem, Me.RepAnaDiaPorClasificaciónToolStripMenuItem, Me.ToolStripSeparator5, Me.RepAnaDiaPérdidasToolStripMenuItem, Me.ToolStripSeparator6})
        Me.RepAnaPorDíaToolStripMenuItem.Image = CType(resources.GetObject("RepAnaPorDíaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepAnaPorDíaToolStripMenuItem.Name = "RepAnaPorDíaToolStripMenuItem"
        Me.RepAnaPorDíaToolStripMenuItem.Size = New System.Drawing.Size(175, 24)
        Me.RepAnaPorDíaToolStripMenuItem.Text = "Por &Día"
        '
        'RepAnaDiaTotalToolStripMenuItem
        '
        Me.RepAnaDiaTotalToolStripMenuItem.Image = CType(resources.GetObject("RepAnaDiaTotalToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepAnaDiaTotalToolStripMenuItem.Name = "RepAnaDiaTotalToolStripMenuItem"
        Me.RepAnaDiaTotalToolStripMenuItem.Size = New System.Drawing.Size(175, 24)
        Me.RepAnaDiaTotalToolStripMenuItem.Text = "&Total"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(172, 6)
        '
        'RepAnaDiaPorLocalizaciónToolStripMenuItem
        '
        Me.RepAnaDiaPorLocalizaciónToolStripMenuItem.Image = CType(resources.GetObject("RepAnaDiaPorLocalizaciónToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepAnaDiaPorLocalizaciónToolStripMenuItem.Name = "RepAnaDiaPorLocalizaciónToolStripMenuItem"
        Me.RepAnaDiaPorLocalizaciónToolStripMenuItem.Size = New System.Drawing.Size(175, 24)
        Me.RepAnaDiaPorLocalizaciónToolStripMenuItem.Text = "Por &Localización"
        '
        'RepAnaDiaPorAlmacenToolStripMenuItem
        '
        Me.RepAnaDiaPorAlmacenToolStripMenuItem.Image = CType(resources.GetObject("RepAnaDiaPorAlmacenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepAnaDiaPorAlmacenToolStripMenuItem.Name = "RepAnaDiaPorAlmacenToolStripMenuItem"
        Me.RepAnaDiaPorAlmacenToolStripMenuItem.Size = New System.Drawing.Size(175, 24)
        Me.RepAnaDiaPorAlmacenToolStripMenuItem.Text = "Por &Almacen"
        '
        'RepAnaDiaPorClasificaciónToolStripMenuItem
        '
        Me.RepAnaDiaPorClasificaciónToolStripMenuItem.Image = CType(resources.GetObject("RepAnaDiaPorClasificaciónToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepAnaDiaPorClasificaciónToolStripMenuItem.Name = "RepAnaDiaPorClasificaciónToolStripMenuItem"
        Me.RepAnaDiaPorClasificaciónToolStripMenuItem.Size = New System.Drawing.Size(175, 24)
        Me.RepAnaDiaPorClasificaciónToolStripMenuItem.Text = "Por &Clasificación"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(172, 6)
        '
        'RepAnaDiaPérdidasToolStripMenuItem
        '
        Me.RepAnaDiaPérdidasToolStripMenuItem.Image = CType(resources.GetObject("RepAnaDiaPérdidasToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepAnaDiaPérdidasToolStripMenuItem.Name = "RepAnaDiaPérdidasToolStripMenuItem"
        Me.RepAnaDiaPérdidasToolStripMenuItem.Size = New System.Drawing.Size(175, 24)
        Me.RepAnaDiaPérdidasToolStripMenuItem.Text = "&Pérdidas"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(172, 6)
        '
        'RepAnaAnualToolStripMenuItem
        '
        Me.RepAnaAnualToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RepAnaAnuTotalToolStripMenuItem, Me.ToolStripSeparator8, Me.RepAnaAnuPorLocalizaciónToolStripMenuItem, Me.RepAnaAnuPorAlmacenToolStripMenuItem, Me.RepAnaAnuPorClasificaciónToolStripMenuItem, Me.ToolStripSeparator7, Me.RepAnaAnuPérdidasToolStripMenuItem, Me.ToolStripSeparator9})
        Me.RepAnaAnualToolStripMenuItem.Image = CType(resources.GetObject("RepAnaAnualToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepAnaAnualToolStripMenuItem.Name = "RepAnaAnualToolStripMenuItem"
        Me.RepAnaAnualToolStripMenuItem.Size = New System.Drawing.Size(175, 24)
        Me.RepAnaAnualToolStripMenuItem.Text = "A&nual"
        '
        'RepAnaAnuTotalToolStripMenuItem
        '
        Me.RepAnaAnuTotalToolStripMenuItem.Image = CType(resources.GetObject("RepAnaAnuTotalToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepAnaAnuTotalToolStripMenuItem.Name = "RepAnaAnuTotalToolStripMenuItem"
        Me.RepAnaAnuTotalToolStripMenuItem.Size = New System.Drawing.Size(175, 24)
        Me.RepAnaAnuTotalToolStripMenuItem.Text = "&Total"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(172, 6)
        '
        'RepAnaAnuPorLocalizaciónToolStripMenuItem
        '
        Me.RepAnaAnuPorLocalizaciónToolStripMenuItem.Image = CType(resources.GetObject("RepAnaAnuPorLocalizaciónToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepAnaAnuPorLocalizaciónToolStripMenuItem.Name = "RepAnaAnuPorLocalizaciónToolStripMenuItem"
        Me.RepAnaAnuPorLocalizaciónToolStripMenuItem.Size = New System.Drawing.Size(175, 24)
        Me.RepAnaAnuPorLocalizaciónToolStripMenuItem.Text = "Por &Localización"
        '
        'RepAnaAnuPorAlmacenToolStripMenuItem
        '
        Me.RepAnaAnuPorAlmacenToolStripMenuItem.Image = CType(resources.GetObject("RepAnaAnuPorAlmacenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepAnaAnuPorAlmacenToolStripMenuItem.Name = "RepAnaAnuPorAlmacenToolStripMenuItem"
        Me.RepAnaAnuPorAlmacenToolStripMenuItem.Size = New System.Drawing.Size(175, 24)
        Me.RepAnaAnuPorAlmacenToolStripMenuItem.Text = "Por &Almacen"
        '
        'RepAnaAnuPorClasificaciónToolStripMenuItem
        '
        Me.RepAnaAnuPorClasificaciónToolStripMenuItem.Image = CType(resources.GetObject("RepAnaAnuPorClasificaciónToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepAnaAnuPorClasificaciónToolStripMenuItem.Name = "RepAnaAnuPorClasificaciónToolStripMenuItem"
        Me.RepAnaAnuPorClasificaciónToolStripMenuItem.Size = New System.Drawing.Size(175, 24)
        Me.RepAnaAnuPorClasificaciónToolStripMenuItem.Text = "Por &Clasificación"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(172, 6)
        '
        'RepAnaAnuPérdidasToolStripMenuItem
        '
        Me.RepAnaAnuPérdidasToolStripMenuItem.Image = CType(resources.GetObject("RepAnaAnuPérdidasToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepAnaAnuPérdidasToolStripMenuItem.Name = "RepAnaAnuPérdidasToolStripMenuItem"
        Me.RepAnaAnuPérdidasToolStripMenuItem.Size = New System.Drawing.Size(175, 24)
        Me.RepAnaAnuPérdidasToolStripMenuItem.Text = "&Pérdidas"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(172, 6)
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(172, 6)
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(221, 6)
        '
        'RepCortesiasToolStripMenuItem
        '
        Me.RepCortesiasToolStripMenuItem.Image = CType(resources.GetObject("RepCortesiasToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepCortesiasToolStripMenuItem.Name = "RepCortesiasToolStripMenuItem"
        Me.RepCortesiasToolStripMenuItem.Size = New System.Drawing.Size(224, 24)
        Me.RepCortesiasToolStripMenuItem.Text = "&Cortesías y Descuentos"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(221, 6)
        '
        'RepAnálisisDeAjustesToolStripMenuItem
        '
        Me.RepAnálisisDeAjustesToolStripMenuItem.Image = CType(resources.GetObject("RepAnálisisDeAjustesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepAnálisisDeAjustesToolStripMenuItem.Name = "RepAnálisisDeAjustesToolStripMenuItem"
        Me.RepAnálisisDeAjustesToolStripMenuItem.Size = New System.Drawing.Size(224, 24)
        Me.RepAnálisisDeAjustesToolStripMenuItem.Text = "Análisis de &Ajustes"
        '
        'RepVentasNoConsideradasToolStripMenuItem
        '
        Me.RepVentasNoConsideradasToolStripMenuItem.Image = CType(resources.GetObject("RepVentasNoConsideradasToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepVentasNoConsideradasToolStripMenuItem.Name = "RepVentasNoConsideradasToolStripMenuItem"
        Me.RepVentasNoConsideradasToolStripMenuItem.Size = New System.Drawing.Size(224, 24)
        Me.RepVentasNoConsideradasToolStripMenuItem.Text = "Ventas &No consideradas"
        '
        'RepAltoMovimientoToolStripMenuItem
        '
        Me.RepAltoMovimientoToolStripMenuItem.Image = CType(resources.GetObject("RepAltoMovimientoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepAltoMovimientoToolStripMenuItem.Name = "RepAltoMovimientoToolStripMenuItem"
        Me.RepAltoMovimientoToolStripMenuItem.Size = New System.Drawing.Size(224, 24)
        Me.RepAltoMovimientoToolStripMenuItem.Text = "Alto &Movimiento"
        '
        'RepFugasYMermasToolStripMenuItem
        '
        Me.RepFugasYMermasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RepFugTotalToolStripMenuItem, Me.RepFugPorClasificaciónToolStripMenuItem})
        Me.RepFugasYMermasToolStripMenuItem.Image = CType(resources.GetObject("RepFugasYMermasToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepFugasYMermasToolStripMenuItem.Name = "RepFugasYMermasToolStripMenuItem"
        Me.RepFugasYMermasToolStripMenuItem.Size = New System.Drawing.Size(224, 24)
        Me.RepFugasYMermasToolStripMenuItem.Text = "&Fugas y Mermas"
        '
        'RepFugTotalToolStripMenuItem
        '
        Me.RepFugTotalToolStripMenuItem.Image = CType(resources.GetObject("RepFugTotalToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepFugTotalToolStripMenuItem.Name = "RepFugTotalToolStripMenuItem"
        Me.RepFugTotalToolStripMenuItem.Size = New System.Drawing.Size(175, 24)
        Me.RepFugTotalToolStripMenuItem.Text = "&Total"
        '
        'RepFugPorClasificaciónToolStripMenuItem
        '
        Me.RepFugPorClasificaciónToolStripMenuItem.Image = CType(resources.GetObject("RepFugPorClasificaciónToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RepFugPorClasificaciónToolStripMenuItem.Name = "RepFugPorClasificaciónToolStripMenuItem"
        Me.RepFugPorClasificaciónToolStripMenuItem.Size = New System.Drawing.Size(175, 24)
        Me.RepFugPorClasificaciónToolStripMenuItem.Text = "Por &Clasificación"
        '
        'MantenimientoToolStripMenuItem
        '
        Me.MantenimientoToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ParámetrosToolStripMenuItem, Me.DefinirPeriodoToolStripMenuItem, Me.ToolStripMenuItem11, Me.BorrarAnalisisToolStripMenuItem, Me.ToolStripMenuItem14, Me.ConsultarSeguridadToolStripMenuItem, Me.BorrarSeguridadToolStripMenuItem, Me.ToolStripMenuItem15, Me.AuditoríaDeInterfaseToolStripMenuItem, Me.ToolStripMenuItem16})
        Me.MantenimientoToolStripMenuItem.Image = CType(resources.GetObject("MantenimientoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.MantenimientoToolStripMenuItem.Name = "MantenimientoToolStripMenuItem"
        Me.MantenimientoToolStripMenuItem.Size = New System.Drawing.Size(131, 23)
        Me.MantenimientoToolStripMenuItem.Text = "&Mantenimiento"
        '
        'ParámetrosToolStripMenuItem
        '
        Me.ParámetrosToolStripMenuItem.Image = CType(resources.GetObject("ParámetrosToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ParámetrosToolStripMenuItem.Name = "ParámetrosToolStripMenuItem"
        Me.ParámetrosToolStripMenuItem.Size = New System.Drawing.Size(223, 24)
        Me.ParámetrosToolStripMenuItem.Text = "Parámetros"
        '
        'DefinirPeriodoToolStripMenuItem
        '
        Me.DefinirPeriodoToolStripMenuItem.Image = CType(resources.GetObject("DefinirPeriodoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DefinirPeriodoToolStripMenuItem.Name = "DefinirPeriodoToolStripMenuItem"
        Me.DefinirPeriodoToolStripMenuItem.Size = New System.Drawing.Size(223, 24)
        Me.DefinirPeriodoToolStripMenuItem.Text = "&Definir Período"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(220, 6)
        '
        'BorrarAnalisisToolStripMenuItem
        '
        Me.BorrarAnalisisToolStripMenuItem.Image = CType(resources.GetObject("BorrarAnalisisToolStripMenuItem.Image"), System.Drawing.Image)
        Me.BorrarAnalisisToolStripMenuItem.Name = "BorrarAnalisisToolStripMenuItem"
        Me.BorrarAnalisisToolStripMenuItem.Size = New System.Drawing.Size(223, 24)
        Me.BorrarAnalisisToolStripMenuItem.Text = "&Borrar Análisis de Venta"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(220, 6)
        '
        'ConsultarSeguridadToolStripMenuItem
        '
        Me.ConsultarSeguridadToolStripMenuItem.Image = CType(resources.GetObject("ConsultarSeguridadToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ConsultarSeguridadToolStripMenuItem.Name = "ConsultarSeguridadToolStripMenuItem"
        Me.ConsultarSeguridadToolStripMenuItem.Size = New System.Drawing.Size(223, 24)
        Me.ConsultarSeguridadToolStripMenuItem.Text = "&Consultar Seguridad"
        '
        'BorrarSeguridadToolStripMenuItem
        '
        Me.BorrarSeguridadToolStripMenuItem.Image = CType(resources.GetObject("BorrarSeguridadToolStripMenuItem.Image"), System.Drawing.Image)
        Me.BorrarSeguridadToolStripMenuItem.Name = "BorrarSeguridadToolStripMenuItem"
        Me.BorrarSeguridadToolStripMenuItem.Size = New System.Drawing.Size(223, 24)
        Me.BorrarSeguridadToolStripMenuItem.Text = "Borrar &Seguridad"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(220, 6)
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(220, 6)
        '
        'AuditoríaDeInterfaseToolStripMenuItem
        '
        Me.AuditoríaDeInterfaseToolStripMenuItem.Image = CType(resources.GetObject("AuditoríaDeInterfaseToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AuditoríaDeInterfaseToolStripMenuItem.Name = "AuditoríaDeInterfaseToolStripMenuItem"
        Me.AuditoríaDeInterfaseToolStripMenuItem.Size = New System.Drawing.Size(223, 24)
        Me.AuditoríaDeInterfaseToolStripMenuItem.Text = "&Auditoría de interfase"
        '
        'ACercaDeToolStripMenuItem
        '
        Me.ACercaDeToolStripMenuItem.Image = CType(resources.GetObject("ACercaDeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ACercaDeToolStripMenuItem.Name = "ACercaDeToolStripMenuItem"
        Me.ACercaDeToolStripMenuItem.Size = New System.Drawing.Size(158, 23)
        Me.ACercaDeToolStripMenuItem.Text = "A&cerca De               "
        '
        'OpcionesToolStripMenuItem
        '
        Me.OpcionesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InstalarVentaToolStripMenuItem, Me.PeríodoToolStripMenuItem1, Me.CalculadoraToolStripMenuItem, Me.ManualToolStripMenuItem})
        Me.OpcionesToolStripMenuItem.Image = CType(resources.GetObject("OpcionesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.OpcionesToolStripMenuItem.Name = "OpcionesToolStripMenuItem"
        Me.OpcionesToolStripMenuItem.Size = New System.Drawing.Size(125, 23)
        Me.OpcionesToolStripMenuItem.Text = "Acceso &directo"
        '
        'InstalarVentaToolStripMenuItem
        '
        Me.InstalarVentaToolStripMenuItem.Image = CType(resources.GetObject("InstalarVentaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.InstalarVentaToolStripMenuItem.Name = "InstalarVentaToolStripMenuItem"
        Me.InstalarVentaToolStripMenuItem.Size = New System.Drawing.Size(162, 24)
        Me.InstalarVentaToolStripMenuItem.Text = "&Instalar Venta"
        '
        'PeríodoToolStripMenuItem1
        '
        Me.PeríodoToolStripMenuItem1.Image = CType(resources.GetObject("PeríodoToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.PeríodoToolStripMenuItem1.Name = "PeríodoToolStripMenuItem1"
        Me.PeríodoToolStripMenuItem1.Size = New System.Drawing.Size(162, 24)
        Me.PeríodoToolStripMenuItem1.Text = "&Período"
        '
        'CalculadoraToolStripMenuItem
        '
        Me.CalculadoraToolStripMenuItem.Image = CType(resources.GetObject("CalculadoraToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CalculadoraToolStripMenuItem.Name = "CalculadoraToolStripMenuItem"
        Me.CalculadoraToolStripMenuItem.Size = New System.Drawing.Size(162, 24)
        Me.CalculadoraToolStripMenuItem.Text = "&Calculadora"
        '
        'ManualToolStripMenuItem
        '
        Me.ManualToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ManualDeoperaciónToolStripMenuItem, Me.ManualDeactualizacionesToolStripMenuItem})
        Me.ManualToolStripMenuItem.Image = CType(resources.GetObject("ManualToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ManualToolStripMenuItem.Name = "ManualToolStripMenuItem"
        Me.ManualToolStripMenuItem.Size = New System.Drawing.Size(162, 24)
        Me.ManualToolStripMenuItem.Text = "&Manuales"
        '
        'ManualDeoperaciónToolStripMenuItem
        '
        Me.ManualDeoperaciónToolStripMenuItem.Image = CType(resources.GetObject("ManualDeoperaciónToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ManualDeoperaciónToolStripMenuItem.Name = "ManualDeoperaciónToolStripMenuItem"
        Me.ManualDeoperaciónToolStripMenuItem.Size = New System.Drawing.Size(237, 24)
        Me.ManualDeoperaciónToolStripMenuItem.Text = "Manual del &usuario"
        '
        'ManualDeactualizacionesToolStripMenuItem
        '
        Me.ManualDeactualizacionesToolStripMenuItem.Image = CType(resources.GetObject("ManualDeactualizacionesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ManualDeactualizacionesToolStripMenuItem.Name = "ManualDeactualizacionesToolStripMenuItem"
        Me.ManualDeactualizacionesToolStripMenuItem.Size = New System.Drawing.Size(237, 24)
        Me.ManualDeactualizacionesToolStripMenuItem.Text = "Manual de &actualizaciones"
        '
        'frmIar_MenuPrincipal
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(640, 575)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.lblNomMes)
        Me.Controls.Add(Me.lblVer)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.picLogoM)
        Me.Controls.Add(Me.lblNumLoc)
        Me.Controls.Add(Me.lblNombreLoc)
        Me.Controls.Add(Me.picAud)
        Me.Controls.Add(Me.picNet)
        Me.Controls.Add(Me.lblMsgBD)
        Me.Controls.Add(Me.PicLogoF)
        Me.Controls.Add(Me.PicSierra)
        Me.Controls.Add(Me.sbaPrincipal)
        Me.Controls.Add(Me.PicLogo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "frmIar_MenuPrincipal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Interfase Pdv - Menú Principal"
        CType(Me.picAud, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpNumeroEmpresa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpNombreEmpresa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpNumeroUsuario, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpNombreUsuario, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Conexion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpServidorAutorizado, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpLicenciaPc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicSierra, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicLogoF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picNet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLogoM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
