Imports System.Data.SqlClient
Imports System.IO
Imports System.Environment

Namespace JalnoLor
Partial Public Class frmIar_AltInsVta
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private decIva As Decimal
    ''' <summary>
    ''' Cleared in Load, then shown in lblUltNum and lblUltNom after the location and branch reads.
    ''' </summary>
    Private strNumSuc, strNomSuc As String
    ''' <summary>
    ''' Holds the total of OpeVta_Imp computed by Calcular_Vta. It is 0 when the table is empty or
    ''' the query fails.
    ''' </summary>
    Private decSum As Decimal

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIar_AltInsVta))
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
        Me.GroupBox1.Location = New System.Drawing.Point(172, 153)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(110, 64)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(11, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Fecha de Venta"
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
        Me.PBar1.Location = New System.Drawing.Point(0, 311)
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
        Me.lblNumLoc.ForeColor = System.Drawing.Color.DimGray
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
        Me.lblLoc.Location = New System.Drawing.Point(8, 59)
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
        Me.grdAju.Location = New System.Drawing.Point(110, 295)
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
        Me.grdCdx.Location = New System.Drawing.Point(123, 292)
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
        Me.GroupBox2.Location = New System.Drawing.Point(8, 223)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(427, 44)
        Me.GroupBox2.TabIndex = 142
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Ultima venta registrada"
        '
        'PicLogo
        '
        Me.PicLogo.Image = CType(resources.GetObject("PicLogo.Image"), System.Drawing.Image)
        Me.PicLogo.Location = New System.Drawing.Point(8, 283)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(52, 22)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLogo.TabIndex = 152
        Me.PicLogo.TabStop = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(22, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.AyudaToolStripButton, Me.InstalarToolStripButton, Me.VerificarToolStripButton, Me.ToolStripSeparator3, Me.AuditarToolStripButton, Me.ToolStripSeparator1})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(442, 44)
        Me.ToolStrip1.TabIndex = 153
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
        'frmIar_AltInsVta
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(442, 327)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.PicLogo)
        Me.Controls.Add(Me.grdCdx)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.lblLoc)
        Me.Controls.Add(Me.grdAju)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIar_AltInsVta"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "interfase Pdv - Instalar Venta"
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

    Private Sub frmCnt_ManCarVta_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles MyBase.Load

        'Mostrar carga de ventas.
        Msg_Error()
        Rango_Fecha()
        strPF = System.Environment.GetEnvironmentVariable("processor_architecture")
        ' A 64-bit process reports AMD64 and reads the x86 Program Files folder, so the tool path
        ' is the same for 32-bit and 64-bit runs.
        If strPF = "AMD64" Then
            strPF = System.Environment.GetEnvironmentVariable("programfiles(x86)")
        Else
            strPF = System.Environment.GetEnvironmentVariable("programfiles")
        End If


        ' On 64-bit Windows this resolves to the x86 Program Files folder plus "\Utilerias
        ' SIERRA\Utilerias de Base de Datos SQL\TrfHtp.exe".
        strPathWget = strPF & "\Utilerias SIERRA\Utilerias de Base de Datos SQL\TrfHtp.exe"

        Inicializar_tipos()

        strNumSuc = ""
        strNomSuc = ""
        ' Starts as today's date, so lblUltfec shows today unless a later call changes datFecVta.
        datFecVta = Today

        Leer_LocAsignada()
        ' Only a "1" at position 89 of modVecFac enables picking a location and reading the branch
        ' list.
        If Mid(modVecFac, 89, 1) = "1" Then
            btnLoc.Enabled = True
            Leer_Suc()
        Else
            btnLoc.Enabled = False
        End If
        ' These show the defaults set above unless the calls before change them.
        lblUltNum.Text = strNumSuc
        lblUltNom.Text = strNomSuc
        lblUltfec.Text = datFecVta.ToShortDateString

        ' The resize runs before CenterToScreen, so centering uses the final size of the form.
        Dim nr As New claseResizeForm
        nr.ResizeForm(Me, mWidht, mHeight)

        'Centrar en pantalla
        CenterToScreen()


        '-------configuraciones de interfaz--------------------------------------------
        'marcas en la forma

        Dim no_logo As New claseLogoSierra
        ' clase_ExhibeLogo runs first, before clase_picLogo1c and clase_icon are read below.
        no_logo.clase_ExhibeLogo()

        ' A missing logo or icon is ignored so the form still opens.
        Try

            PicLogo.Image = no_logo.clase_picLogo1c

        Catch ex As Exception

        End Try

        Try
            Me.Icon = no_logo.clase_icon
        Catch ex As Exception

        End Try
        '-----------------------------------------------------------------------------------

    End Sub

    Private Sub Calcular_Vta()

        ' cnnBDSum must already hold a connection object; this sub only sets its connection
        ' string.
        cnnBDSum.ConnectionString = modstrcnnBDOpe
        cnnBDSum.Open()

        strSum = "SELECT SUM(OpeVta_Imp) FROM OpeVta"
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            ' With no rows SUM returns DBNull, and CDec then throws, so an empty table gives 0.
            decSum = CDec(cmdSum.ExecuteScalar())
        Catch ex As InvalidCastException
            ' The DBNull from an empty table is replaced by 0 without any message. Other failures
            ' are shown to the user.
            decSum = 0
        Catch ex As Exception
            decSum = 0
            MessageBox.Show(ex.Message)
        End Try

        strSum = "SELECT SUM(OpeVnc_Can) FROM OpeVnc"
        cmdSum = New SqlCommand(strSum, cnnBDSum)
        Try
            ' Total quantity from OpeVnc. Any failure, including an empty table, gives 0 with no
            ' message.
            decPluVnc = CDec(cmdSum.ExecuteScalar())
        Catch ex As Exception
            decPluVnc = 0
        End Try

        cnnBDSum.Close()
        cnnBDSum.Dispose()

    End Sub

    Public Sub Calcular_Venta()

        Dim Renglon As String

        ' The file read here is strOrder1 in the folder strPathIar.
        StrQueFile = strPathIar & "\" & strOrder1

        ' Totals restart on every call, so a missing file leaves all three at zero.
        decT = 0
        decIva = 0
        decPluTot = 0
        '------------------------------------------------------------------------------------------------------------------------
        'Verificar si archivo existe.
        'Cuenta Diferentes pluus y su rango de capturas
        If Not File.Exists(StrQueFile) Then
            Exit Sub
        End If

        ' The whole file is read at once. Each line has its own Try, so one bad line does not stop
        ' the lines after it.
        For Each Renglon In System.IO.File.ReadAllLines(StrQueFile)
            Try
                ' Column 9 holds the line type: "1" lines are items that add to the amount and
                ' quantity totals, "0" lines add only to decIva.
                If Renglon.Substring(8, 1) = "1" Then
                    ' Or evaluates all three tests, so every item line must be at least 122
                    ' characters long. A shorter line throws, shows a message and adds nothing.
                    If Renglon.Substring(30, 5).StartsWith("9") Or _
                      Renglon.Substring(29, 1) = "V" Or Renglon.Substring(121, 1) = "f" Then
                        ' GoTo SIGREG jumps to the end of the item branch, so a line that matches
                        ' any of the three tests adds to neither decT nor decPluTot.
                        GoTo SIGREG
                    End If

                    ' TryParse leaves decN at 0 when the text does not parse, so such a line adds
                    ' nothing to decT and is then skipped by the zero check.
                    Decimal.TryParse(Renglon.Substring(69, 8), decN)

                    ' The amount comes from the 8 characters starting at index 69. For example,
                    ' "00012.50" adds 12.50 to decT.
                    decT = Decimal.Add(decT, decN)

                    If decN = 0 Then GoTo SIGREG
                    ' A "." at index 65 means a decimal quantity in columns 61-68, e.g. "00001.50"
                    ' gives 1.50. Otherwise the single digit at index 28 is the quantity, e.g. "3"
                    ' gives 3.
                    If Renglon.Substring(65, 1) = "." Then
                        Decimal.TryParse(Renglon.Substring(60, 8), decN)
                    Else
                        Decimal.TryParse(Renglon.Substring(28, 1), decN)
                    End If

                    decPluTot = Decimal.Add(decPluTot, decN)
SIGREG:
                ElseIf Renglon.Substring(8, 1) = "0" Then
                    ' On a "0" line, the 8 characters starting at index 53 are added to decIva.
                    ' For example, "00001.60" adds 1.60.
                    Decimal.TryParse(Renglon.Substring(53, 8), decN)
                    decIva = Decimal.Add(decIva, decN)
                End If

            Catch ex As Exception
                ' One message appears per failing line, for example a line too short for a
                ' Substring call. The loop then goes on with the next line.
                MsgBox(ex.Message)
            End Try

        Next Renglon

        '------------------------------------------------------------------------------------------------------------------------
    End Sub

End Class
End Namespace
