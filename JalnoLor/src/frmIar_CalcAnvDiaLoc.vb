Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Runtime.InteropServices

Namespace JalnoLor
Public Class frmIar_CalcAnvDiaLoc

    Private claExhibeLogo As New claseExhibeLogo
    Dim cnnBDOpe As New SqlConnection ' objeto conexion OpeCaja
    Dim cnnBDLoc As New SqlConnection ' objeto conexion OpeLoc
    Dim cnnBDOpePos As New SqlConnection ' objeto conexion OpePos
    Dim cnnBDOpeLoc As New SqlConnection ' objeto conexion OpeLoc
    Dim cnnBDOpePlu As New SqlConnection ' objeto conexion OpePlu
    Dim cnnBDOpeVnc As New SqlConnection ' objeto conexion OpeVnc
    Dim cnnBDOpeFec As New SqlConnection ' objeto conexion OpeFec
    Dim cnnBDOpeRec As New SqlConnection ' objeto conexion OpeRec
    Dim cnnBDOpeBas As New SqlConnection ' objeto conexion OpeBas
    Dim cnnBDOpePlus As New SqlConnection ' objeto conexion OpePlus
    Dim cnnBDOpeAlm As New SqlConnection ' objeto conexion OpeAlm
    Dim cnnBDOpeIar As New SqlConnection ' objeto conexion OpeIar
    Dim cnnBDOpeCdx As New SqlConnection ' objeto conexion OpeCdx
    Dim cnnBDOpeAnv As New SqlConnection ' objeto conexion OpeAnv
    Dim cnnBDOpeCdc As New SqlConnection ' objeto conexion OpeCdc
    Dim cnnBDOpeCdxPru As New SqlConnection ' objeto conexion OpeCdx

    Dim dapPos As New SqlDataAdapter ' DataAdapter Pos
    Dim cmdPos As New SqlCommand ' Commando Pos
    Dim darPos As SqlDataReader ' DataReader Pos
    Dim dasPos As New DataSet  ' DataSet Pos
    Dim strPos As String ' Cadena de seleccion Pos
    Dim davPos As New DataView  ' DataView Pos
    Dim datPos As New DataTable ' DataTable Pos

    Dim dapFec As New SqlDataAdapter ' DataAdapter Fec
    Dim dasFec As New DataSet  ' DataSet Fec
    Dim cmdFec As New SqlCommand ' Commando Fec
    Dim strFec As String ' Cadena de seleccion Fec
    Dim davFec As New DataView  ' DataView Fec
    Dim datFec As New DataTable ' DataTable Fec

    Dim dapTip As New SqlDataAdapter ' DataAdapter Tip
    Dim dasTip As New DataSet  ' DataSet Tip
    Dim cmdTip As New SqlCommand ' Commando Tip
    Dim strTip As String ' Cadena de seleccion Tip
    Dim davTip As New DataView  ' DataView Tip
    Dim datTip As New DataTable ' DataTable Tip
    'Localidades
    Dim dapLoc As New SqlDataAdapter ' DataAdapter Loc
    Dim cmdLoc As New SqlCommand ' Commando Loc
    Dim darLoc As SqlDataReader ' DataReader Loc
    Dim dasLoc As New DataSet  ' DataSet Loc
    Dim strLoc As String ' Cadena de seleccion Loc
    Dim davLoc As New DataView  ' DataView Loc
    Dim datLoc As New DataTable ' DataTable Loc

    Dim dapCdc As New SqlDataAdapter ' DataAdapter Cdc
    Dim cmdCdc As New SqlCommand ' Commando Cdc
    Dim darCdc As SqlDataReader ' DataReader Cdc
    Dim dasCdc As New DataSet  ' DataSet Cdc
    Dim strCdc As String ' Cadena de seleccion Cdc
    Dim davCdc As New DataView  ' DataView Cdc
    Dim datCdc As New DataTable ' DataTable Cdc

    Dim dapRec As New SqlDataAdapter ' DataAdapter Rec
    Dim dasRec As New DataSet  ' DataSet Rec
    Dim cmdRec As New SqlCommand ' Commando Rec
    Dim strRec As String ' Cadena de seleccion Rec
    Dim davRec As New DataView  ' DataView Rec
    Dim datRec As New DataTable ' DataTable Rec
    Dim darRec As SqlDataReader ' DataReader Rec

    Dim dapVnc As New SqlDataAdapter ' DataAdapter Vnc
    Dim dasVnc As New DataSet  ' DataSet Vnc
    Dim cmdVnc As New SqlCommand ' Commando Vnc
    Dim strVnc As String ' Cadena de seleccion Vnc
    Dim davVnc As New DataView  ' DataView Vnc
    Dim datVnc As New DataTable ' DataTable Vnc
    Dim darVnc As SqlDataReader ' DataReader Vnc

    Dim dapBas As New SqlDataAdapter ' DataAdapter Bas
    Dim dasBas As New DataSet  ' DataSet Bas
    Dim cmdBas As New SqlCommand ' Commando Bas
    Dim darBas As SqlDataReader ' DataReader Bas
    Dim strBas As String ' Cadena de seleccion Bas
    Dim davBas As New DataView  ' DataView Bas
    Dim datBas As New DataTable ' DataTable Bas

    Dim dapPlu As New SqlDataAdapter ' DataAdapter Plu
    Dim cmdPlu As New SqlCommand ' Commando Plu
    Dim darPlu As SqlDataReader ' DataReader Plu
    Dim dasPlu As New DataSet  ' DataSet Plu
    Dim strPlu As String ' Cadena de seleccion Plu
    Dim davPlu As New DataView  ' DataView Plu
    Dim datPlu As New DataTable ' DataTable Plu

    Dim dapPlus As New SqlDataAdapter ' DataAdapter Plus
    Dim cmdPlus As New SqlCommand ' Commando Plus
    Dim darPlus As SqlDataReader ' DataReader Plus
    Dim dasPlus As New DataSet  ' DataSet Plus
    Dim strPlus As String ' Cadena de seleccion Plus
    Dim davPlus As New DataView  ' DataView Plus
    Dim datPlus As New DataTable ' DataTable Plus

    Dim dapAlm As New SqlDataAdapter ' DataAdapter Alm
    Dim cmdAlm As New SqlCommand ' Commando Alm
    Dim darAlm As SqlDataReader ' DataReader Alm
    Dim dasAlm As New DataSet  ' DataSet Alm
    Dim strAlm As String ' Cadena de seleccion Alm
    Dim davAlm As New DataView  ' DataView Alm
    Dim datAlm As New DataTable ' DataTable Alm

    Dim dapIar As New SqlDataAdapter ' DataAdapter Iar
    Dim cmdIar As New SqlCommand ' Commando Iar
    Dim darIar As SqlDataReader ' DataReader Iar
    Dim dasIar As New DataSet  ' DataSet Iar
    Dim strIar As String ' Cadena de seleccion Iar
    Dim davIar As New DataView  ' DataView Iar
    Dim datIar As New DataTable ' DataTable Iar

    Dim dapCdx As New SqlDataAdapter ' DataAdapter Cdv
    Dim cmdCdx As New SqlCommand ' Commando Cdv
    Dim darCdx As SqlDataReader ' DataReader Cdv
    Dim dasCdx As New DataSet  ' DataSet Cdv
    Dim strCdx As String ' Cadena de seleccion Cdv
    Dim davCdx As New DataView  ' DataView Cdv
    Dim datCdx As New DataTable ' DataTable Cdv

    Dim dapAnv As New SqlDataAdapter ' DataAdapter Anv
    Dim cmdAnv As New SqlCommand ' Commando Anv
    Dim darAnv As SqlDataReader ' DataReader Anv
    Dim dasAnv As New DataSet  ' DataSet Anv
    Dim strAnv As String ' Cadena de seleccion Anv
    Dim davAnv As New DataView  ' DataView Anv
    Dim datAnv As New DataTable ' DataTable Anv

    Dim dapCdxPru As New SqlDataAdapter ' DataAdapter Cdv
    Dim cmdCdxPru As New SqlCommand ' Commando Cdv
    Dim darCdxPru As SqlDataReader ' DataReader Cdv
    Dim dasCdxPru As New DataSet  ' DataSet Cdv
    Dim strCdxPru As String ' Cadena de seleccion Cdv
    Dim davCdxPru As New DataView  ' DataView Cdv
    Dim datCdxPru As New DataTable ' DataTable Cdv

    Dim dapOpe As New SqlDataAdapter ' DataAdapter Opec
    Dim dasOpe As New DataSet  ' DataSet Opec
    Dim darOpe As SqlDataReader ' DataReader Opec
    Dim cmdOpe As New SqlCommand ' Commando Opec
    Dim davOpe As New DataView  ' DataView Opec
    Dim strOpe As String ' Cadena de seleccion Opec

    Dim strDatos As String
    Dim cmdDatos As New SqlCommand ' Commando para actualizar datos

    Dim claCtoBas As New claseCostoBasico

    Dim dr1 As DataRow
    Dim dr2 As DataRow

    'Rutinas para el manejo del grid
    Private bolExisteSel As Boolean
    'Rutinas de mensajes y disparo de eventos =========================
    Dim intMensaje As Integer 'Indice para las opciones que muestra el mensaje
    Dim Respuesta As Object 'Respuesta recibida del mensaje
    Dim bolError As Boolean ' Indica si hay error en la validación
    Dim bolExistePos As Boolean
    Dim bolExistePlu As Boolean
    Dim bolExisteAlm As Boolean
    Dim bolExisteIar As Boolean
    Dim bolExisteLoc As Boolean
    Dim strTemporal As String
    Dim strVecPos As String

    Dim strClave As String
    Dim strCvePlu As String
    Dim strPosX As String
    Dim strPluX As String
    Dim strAlmX As String
    Dim strCveX As String
    Dim strLocal As String

    Dim MsgErr(10) As String ' Declaración de la variable para almacenar los mensajes a mostrar

    Dim strFilT As String ' Cadena para almacenar el filtro del Fax
    Dim strFilC As String ' Cadena para almacenar el filtro del Proveedor
    Dim strFilS As String ' Cadena para almacenar el filtro del subtotal
    Dim strFilTip As String
    Dim intI As Integer
    Dim intJ As Integer
    Dim intCve As Integer
    ''' <summary>
    ''' The first two characters of the current directory are its drive, for example "C:" gives
    ''' "C:\TrfIar". This is evaluated once, when the form is constructed.
    ''' </summary>
    Dim strPathOrder As String = Mid(CurDir(), 1, 2) + "\TrfIar"
    Dim strOrder1 As String = "Order1.que"

    'Rutinas de calculo =======================================
    Dim bolExistePosb As Boolean 'Indica si existe Posb instalado
    Dim strPluToCsv As String = "PLUtoCSV.csv" 'Archivo temporal para dbf a csv
    Dim proLoc As New Process() 'Objeto para facilitar el llamado por proceso

    Dim strLinea As String
    Dim strNumPlu As String
    Dim strNomPlu As String
    Dim strNcoPlu As String
    Dim decPr1Plu As Decimal
    Dim decPr2Plu As Decimal
    Dim decPr3Plu As Decimal
    Dim intK As Integer
    Dim intLinea As Integer
    Dim intReg As Integer
    Dim intMax As Integer

    Dim strPF As String

    'Rutinas para la actualización del programa =======================
    Dim strPathWget As String ' Ruta para el programa wget
    Dim str1 As String
    Dim str2 As String
    Dim strPathCalc As String ' Ruta para el programa para calcular el check sum
    Dim strDirSie As String = "\Programas Ejemplo" ' Directorio de whets
    Dim strFue As String ' Nombre del archivo fuente
    Dim strDes As String ' Nombre del archivo destino
    Dim strPathPos As String = "\Pos" ' Macheador para determinar el numero de puerto para el POS
    '===========================================================
    '=== Variables para el costo de venta
    Dim strClavePos As String
    Dim strTPos As String
    ' Variables para almacenar mensaje de Anvocio
    Dim strCve As String
    Dim strNumAlm As String
    Dim strFecVta As String
    Dim strFechag As String
    Dim strPrm As String
    ''' <summary>
    ''' This is the key of the single OpePrm row that holds the sale date and the assigned branch.
    ''' </summary>
    Dim strClavePrm As String = "0001"
    '==
    Dim datFecVta As Date
    Dim intLoc As Integer
    Dim intHor As Integer
    Dim decSubPlu As Decimal
    Dim decTotPlu As Decimal
    Dim decSubVta As Decimal
    Dim decTotVta As Decimal
    Dim decSubImp As Decimal
    Dim decTotImp As Decimal

    Dim strClaveRec As String
    Dim strClaveBas As String
    Dim strFiltro As String
    Dim strFilPos As String
    Dim strFilPlu As String
    Dim strFilAlm As String
    Dim strFilLoc As String
    Dim strFilFecha As String

    Dim strFiltroX As String

    Dim decPmi As Decimal
    Dim decPreVta As Decimal
    Dim decPorCto1 As Decimal
    Dim decPorCto2 As Decimal ' Porcentajes de costo de la receta
    Dim decCtoMap As Decimal
    Dim decCtoMao As Decimal
    Dim decCtoEqu As Decimal
    Dim decCtoDir As Decimal
    Dim decmanInt As Decimal
    Dim decUsoHer As Decimal
    Dim decCtoInd As Decimal
    Dim decCtoUni As Decimal
    Dim decCtoRec As Decimal
    Dim decPde As Decimal
    Dim decCto As Decimal
    Dim decCtoBas As Decimal
    Dim decFr As Decimal
    Dim intRec As Integer
    Dim bolExisteRec As Boolean
    'Acumuladores
    Dim decPlus As Decimal
    Dim decDif As Decimal
    Dim decPor As Decimal
    Dim decCan As Decimal
    Dim decVta As Decimal
    Dim decTotCto As Decimal
    Dim decTotDif As Decimal
    Dim decTotPor As Decimal
    Dim decPluDif As Decimal
    Dim decTotPluDif As Decimal
    Dim decAju As Decimal
    Dim decTotAju As Decimal
    Dim decTotIva As Decimal

    Dim decVtaBruta As Decimal
    Dim decAjuSiva As Decimal

    Dim decTotCob As Decimal
    Dim decTotVnc As Decimal
    Dim decTotBruta As Decimal

    Dim decNet As Decimal
    Dim decMnu As Decimal
    Dim decPlu As Decimal
    Dim decPmn As Decimal
    Dim decIva As Decimal
    Dim decVnc As Decimal
    Dim decIvaVnc As Decimal
    Dim decTotPlus As Decimal
    Dim strFechaIni As String
    Dim strFechaFin As String

    Dim strFecha1 As String
    Dim strFecha2 As String
    Dim datFecha1 As Date
    Dim datFecha2 As Date
    Dim strFec1 As String
    Dim strFec2 As String

    Dim bolExisteSuc As Boolean
    Dim strFilSuc As String

    Dim claRegSeg As New claseRegistraSeguridad

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The order of the steps matters. The sale date is read before it is displayed, the date
    ''' limits are set before the grid loads, and Leer_LocAsignada fills modNumLoc before txtSuc
    ''' receives it. Setting txtSuc.Text fires TextChanged, which refilters the grid, so the data
    ''' view must already exist.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        modClavePos = ""
        strPos = ""

        Msg_Error() 'Inicializa el vector de mensajes
        Select Case mMet
            Case 0  'Actualización de la Venta
                ' Unless flag 137 is set, mode 0 requires a POS-B file under the order folder.
                ' Only a warning is shown when it is missing.
                If Mid(modVecCom, 137, 1) <> "1" Then 'No instala el Modulo Rest
                    If Dir(strPathOrder + "\POS-B", vbNormal) = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." & Chr(13) & Chr(13) & _
                                        "Instale la Venta.", "Venta, no instalada", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bolExistePosb = False
                    Else
                        bolExistePosb = True
                    End If
                Else
                    bolExistePosb = True
                End If
                'Consultar Ventas
            Case 1 'Actualización de la Rest
                bolExistePosb = True
        End Select

        ' With modStaRep = 1 the screen is query-only, and the button that re-imports sales is
        ' hidden.
        If modStaRep = 1 Then ' Ejecuta procedimiento para la asignación de la fecha del sistema operativo
            CalcularToolStripButton.Visible = False
        End If
        Leer_FechaVta2()
        Cargar_CmbTip() ' Carga el combo de Tipos
        Inicializar_filtros() ' Despliega las fechas con los rangos  de las ventar
        grdCdx.CaptionText = "ANALISIS  DE  LA  VENTA  POR  DIA"

        lblFecVta.Text = datFecVta.ToShortDateString()

        strFechag = Format(datFecVta.Date, "yyyyMMdd")

        Leer_LocAsignada()

        strCdx = "SELECT * FROM vwAnvLoc ORDER BY aFec, aLoc"
        Exhibe_Cdx() ' Carga el dataview
        If Mid(modVecFac, 89, 1) = "1" Then ' Usa multifacturación
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else ' No usa multifacturación
            fraSuc.Visible = False
            txtSuc.Text = ""
        End If

        Dim objResizeForm As New claseResizeForm ' Crea objeto para cambiar el tamaño
        objResizeForm.ResizeForm(Me, mWidht, mHeight) ' Carga el tamaño

        mGrd = grdCdx
        objResizeForm.ResizeGrid()

        Me.CenterToScreen() ' Centrar el formulario

        Dim objLogoSierra As New claseLogoSierra ' Crea objeto para cargar el logo

        objLogoSierra.clase_ExhibeLogo() ' Evoca el método para mostrar el logo

        Try 'Logo
            PicLogo.Image = objLogoSierra.clase_picLogo1c ' Asigna el logo
        Catch exc As Exception

        End Try
        Try 'Icono
            Me.Icon = objLogoSierra.clase_icon ' Asigna el icono
        Catch exc As Exception

        End Try

        txtLoc.Focus()

    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    End Sub

    '=== Localización
    Private Sub txtLoc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLoc.TextChanged


        ' txtLoc accepts one character, so validation and refiltering run as soon as a digit is
        ' typed. Clearing the box does not refilter here.
        If Len(txtLoc.Text) = txtLoc.MaxLength Then
            Leer_Loc() ' Valida que exista la localizacion
            If bolExisteLoc = True Then
                Procesa_grid()
                ErrorProv.SetError(txtLoc, "")
                ImprimirToolStripButton1.Enabled = True
                txtLoc.Focus()
            Else ' Si no existe la localizacion
                ErrorProv.SetError(txtLoc, "No existe la localización") ' muestra el messaje de no existe
                txtLoc.Focus()
            End If
        End If
        txtLoc.Focus()

    End Sub
    'Ingresar indicando localización =================================
    Private Sub txtLoc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLoc.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            txtLoc.Focus()
        End If
    End Sub

    Private Sub txtLoc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLoc.KeyPress
        ' Enter, Tab and Escape are swallowed so they do not reach the box. Only digits and
        ' control keys such as Backspace pass.
        If e.KeyChar = Chr(Keys.Enter) Or e.KeyChar = Chr(Keys.Tab) Or e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
        Else
            If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            Else
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub mnuConLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConLoc.Click
        Dim frmIar_Loc As New frmIar_ConsultarLocs ' Crea objeto del formulario de apoyo forza

        frmIar_Loc.ShowDialog() ' Carga el formulario de consulta forza de acuerdo a la selección del menú

        ' The lookup dialog leaves modClaveLoc empty when cancelled. Assigning a chosen location
        ' fires TextChanged, which validates it and refilters the grid.
        If modClaveLoc = "" Then ' Si se cancela la captura, 

            txtLoc.Focus()

        Else ' Si se selecciono una Localidad, 

            txtLoc.Text = modClaveLoc ' Asigna la localidad seleccionada

            txtLoc.Focus()

        End If

    End Sub

    Private Sub dtpFechaIni_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaIni.ValueChanged
        Procesa_grid() ' Rutina para procesar el grid
    End Sub

    Private Sub dtpFechaFin_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaFin.ValueChanged
        Procesa_grid()
    End Sub
    Private Sub Procesa_grid() ' Rutina para procesar el grid

        Ejecuta_Proceso() ' Aplica los filtros ala información
        grdCdx.DataSource = davCdx

        If Not grdCdx.CurrentRowIndex = -1 Then ' Si existe información
            Exhibe_totales() ' Totaliza 
        End If

    End Sub
    Private Sub Ejecuta_Proceso() ' RUTINA PARA EJECUTAR EL PROCESO

        strFecha1 = Format(dtpFechaIni.Value.Date, "yyyyMMdd") ' Guarda la fecha inicial para el filtro de fecha
        strFecha2 = Format(dtpFechaFin.Value.Date, "yyyyMMdd") ' Guarda la fecha final para el filtro de fecha

        ' The RowFilter is built as text. PreparaStr quotes each value and doubles embedded
        ' quotes, so a typed value stays one literal. A blank value becomes the bare word NULL.
        strFilFecha = "(aFec >= " + PreparaStr(dtpFechaIni.Value.ToShortDateString) + " AND aFec <= " + PreparaStr(dtpFechaFin.Value.ToShortDateString) + ")"
        strFilLoc = "(aLoc = " + PreparaStr(txtLoc.Text) + ")"
        strFilSuc = ""
        ' LIKE with a trailing "*" matches branches by prefix. For example, "0" matches "001" and
        ' "012" while the 3-digit code is still being typed.
        strFilSuc = "(aNumSuc LIKE " + PreparaStr(txtSuc.Text + "*") + ")"

        strFiltro = strFilFecha ' Arma la cadena de filtros

        ' The location and branch conditions are only added when their boxes are filled, so an
        ' empty box means all.
        If txtLoc.Text <> "" Then ' Si capturo filtro por localización

            strFiltro = strFiltro + " AND " + strFilLoc ' Agrega al filtro

        End If
        If txtSuc.Text <> "" Then ' Si capturo filtro por sucursal

            strFiltro = strFiltro + " AND " + strFilSuc ' Agrega al filtro

        End If

        davCdx.RowFilter = strFiltro ' Asigna el filtro

    End Sub

    ''' <summary>
    ''' This sums only the rows that pass the current RowFilter. It walks them by moving the grid's
    ''' current row, so it leaves the grid on the last row.
    ''' </summary>
    Private Sub Calcular_decTotImp() ' totaliza el importe
        intReg = davCdx.Count.ToString
        decSubImp = 0
        decTotImp = 0
        decTotCto = 0
        decTotPlus = 0
        decTotPluDif = 0

        decTotAju = 0
        decTotIva = 0


        If davCdx.Count > 0 Then ' Si existe informacion
            For intI = 1 To intReg ' Ciclo para recorrer el dataview

                grdCdx.CurrentRowIndex = intI - 1 ' Asigna el registro del grid

                decSubImp = davCdx(grdCdx.CurrentRowIndex)("aNet") ' Venta neta
                decAju = davCdx(grdCdx.CurrentRowIndex)("aAju") ' Ajustes
                decIva = davCdx(grdCdx.CurrentRowIndex)("aIva") ' IVa
                decCto = davCdx(grdCdx.CurrentRowIndex)("aCto") ' Costo
                decPlus = davCdx(grdCdx.CurrentRowIndex)("aCan")
                decPluDif = davCdx(grdCdx.CurrentRowIndex)("aPlu")

                decTotImp = decTotImp + decSubImp ' Total de la venta neta 
                decTotAju = decTotAju + decAju ' Total de los ajustes
                decTotIva = decTotIva + decIva
                decTotCto = decTotCto + decCto
                decTotPlus = decTotPlus + decPlus
                decTotPluDif = decTotPluDif + decPluDif
            Next intI
        End If
        decTotDif = decTotImp - decTotCto ' total utilidad
        If decTotImp = 0 Then ' si total importe = 0 
            decTotPor = 0 ' Deja el porcentaje como 0
        Else ' de otro modo
            ' Same rule as per row: cost over net × 100, complemented when flag 167 is set. A zero
            ' total gives 0.
            decTotPor = decTotCto / decTotImp * 100 ' Calcula el porcentaje
            If Mid(modVecCom, 167, 1) = "1" Then
                decTotPor = 100 - decTotPor
            End If
        End If
    End Sub


    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click

        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If

    End Sub

    ''' <summary>
    ''' The selected row's keys are returned through modClavePos and modClavePlu. Load clears
    ''' modClavePos, so closing without a double-click leaves it empty.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    Private Sub Asigna_campos()
        modClavePos = davCdx(grdCdx.CurrentRowIndex)("aPos").ToString.Trim
        modClavePlu = davCdx(grdCdx.CurrentRowIndex)("aPlu").ToString.Trim

    End Sub

    '=======================================
    Private Sub Exhibe_Cdx()
        Try
            dasCdx.Clear()  ' Libera el DataSet para Cdxe
            ' Each use of these shared connections ends with Close and Dispose, so the connection
            ' string is assigned again before every Open.
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe ' Asigna cadena de conexion para ConceptoEncargado
            cnnBDOpeCdx.Open() ' Abre la conexion del ConceptoEncargado
            dapCdx.SelectCommand = New SqlCommand(strCdx, cnnBDOpeCdx) ' Asigna las instrucciones SLQ
            dasCdx = New DataSet ' Crea la instancia para el DataSet
            dapCdx.Fill(dasCdx, "tabCdx") ' Llena el dadaset
            datCdx = dasCdx.Tables("tabCdx")

            If Not (dasCdx Is Nothing) Then ' Si existe la instancia
                davCdx = New DataView ' Crea la instancia 
                davCdx = dasCdx.Tables("tabCdx").DefaultView
                grdCdx.DataSource = davCdx ' Llena el DataGrid
            End If

        Catch exc As Exception ' Si existe algun error 
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally ' Cerramos la conexiones
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try
        ' Printing needs both rows and a location. Without a location the report would not be
        ' filtered by location.
        If davCdx.Count > 0 Then
            If txtLoc.Text <> "" Then
                ImprimirToolStripButton1.Enabled = True
            Else
                ImprimirToolStripButton1.Enabled = False
            End If
        Else
            ImprimirToolStripButton1.Enabled = False
        End If

        Calcular_Porcentajes() ' Calcular porcentajes
        Exhibe_totales()
    End Sub

    ''' <summary>
    ''' This runs right after a fresh fill with no RowFilter yet set, so davCdx.Count equals the
    ''' table's row count and row intJ is valid. Each derived column is stored in the row so the
    ''' grid and the report show it.
    ''' </summary>
    Private Sub Calcular_Porcentajes()
        For intJ = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intJ)
                Try

                    decVta = dr1("aImp")
                    decCto = dr1("aCto") ' Costo
                    decMnu = dr1("aMnu") ' Menudeo
                    decPlu = dr1("aPlu") ' Unidades

                    decAju = dr1("aAju")
                    decIva = dr1("aIva")
                    decNet = dr1("aNet")

                    dr1("aDif") = dr1("aNet") - dr1("aCto")
                    decAjuSiva = decAju / (1 + (modIva / 100))
                    ' Example: net 200 and cost 70 give 35.0. With flag 167 set the result shows
                    ' the complement, 65.0. A net of zero or less gives 0 instead of dividing.
                    If decNet <= 0 Then
                        decPor = 0
                    Else
                        decPor = (decCto / decNet) * 100
                        If Mid(modVecCom, 167, 1) = "1" Then
                            decPor = 100 - decPor
                        End If
                    End If

                    If decMnu = 0 Then
                        decPmn = 0
                    Else
                        decPmn = (decPlu / decMnu) * 100
                    End If

                    dr1("aPor") = decPor
                    dr1("aPmn") = decPmn

                    ' Example: aNet 100, aVnc 10, aIva 16, aIvn 1.6 give aNe2 110, aIvt 17.6 and
                    ' aCot 127.6. With aAju 5, aBru is 132.6. aNe2 and aIvt must be assigned
                    ' before aCot and aBru read them.
                    dr1("aNe2") = dr1("aNet") + dr1("aVnc") ' Neta más vnc
                    dr1("aIvt") = dr1("aIva") + dr1("aIvn") ' Iva total
                    dr1("aCot") = dr1("aNe2") + dr1("aIvt") ' cobrado
                    dr1("aBru") = dr1("aCot") + dr1("aAju") ' Bruta

                Catch exc As Exception
                    MessageBox.Show(exc.Message.ToString)
                End Try
            Catch exc As Exception
                MessageBox.Show(exc.Message.ToString)
            End Try
        Next intJ
    End Sub

    Private Sub Exhibe_totales()
        Calcular_decTotImp() ' Calcula el total de la venta neta
        Leer_Vnc()
        Try
            ' This sums every row of vwVnc; the grid's date, location and branch filters do not
            ' apply to it. On an empty view Compute returns DBNull, the conversion throws, and the
            ' value becomes 0.
            decVnc = datVnc.Compute("SUM(aImp)", "")
        Catch
            decVnc = 0
        End Try

        ' With modIvi "1" the amount includes tax. For example, 116 at 16% splits into 16 tax and
        ' 100 net. Otherwise tax is added on top, so 100 gives 16.
        If modIvi = "1" Then
            decIvaVnc = decVnc - (decVnc / (1 + (modIva / 100)))
            decVnc = decVnc - decIvaVnc
        Else
            decIvaVnc = decVnc * (modIva / 100)
        End If

        decVtaBruta = decTotImp + decTotIva + decTotAju


        decTotCob = decTotVnc + decTotImp + decTotIva + decVnc
        decTotBruta = decTotCob + decTotAju


        lblNeta.Text = Format(decTotImp, "#,##0.00") ' importe
        lblIva.Text = Format(decTotIva, "#,##0.00")
        lblVnc.Text = Format(decVnc, "#,##0.00") ' Vnc

        lblNetVnc.Text = Format(decTotImp + decTotIva, "#,##0.00") ' Neta + Vnc

        lblAju.Text = Format(decTotAju, "#,##0.00") ' Ajustes
        lblBruta.Text = Format(decVtaBruta, "#,##0.00") ' Bruta

        lblTot.Text = davCdx.Count.ToString ' Registros
        lblCto.Text = Format(decTotCto, "#,##0.0000") ' Costo
        lblDif.Text = Format(decTotDif, "#,##0.00") ' Utilidad

        lblPor.Text = Format(decTotPor, "##0.0") ' Porcentaje

        lblPlus.Text = Format(decTotPlus, "#,##0")

        ' This replaces the value set above, so the label shows the uncounted sales including
        ' their tax.
        lblVnc.Text = Format(decVnc + decIvaVnc, "#,##0.00")


    End Sub

    '=======================================
    Private Sub Cargar_plus()

        Try
            dasPlus.Clear()  ' Libera el DataSet para Pluse
            cnnBDOpePlus.ConnectionString = modstrcnnBDOpe ' Asigna cadena de conexion para ConceptoEncargado
            cnnBDOpePlus.Open() ' Abre la conexion del ConceptoEncargado
            dapPlus.SelectCommand = New SqlCommand(strPlus, cnnBDOpePlus) ' Asigna las instrucciones SLQ
            dasPlus = New DataSet ' Crea la instancia para el DataSet
            dapPlus.Fill(dasPlus, "tabPlus") ' Llena el dadaset
            datPlus = dasPlus.Tables("tabPlus")

            If Not (dasPlus Is Nothing) Then ' Si existe la instancia
                davPlus = New DataView ' Crea la instancia 
                davPlus = dasPlus.Tables("tabPlus").DefaultView
            End If

        Catch exc As Exception ' Si existe algun error 
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally ' Cerramos la conexiones
            dapPlus.Dispose()
            dasPlus.Dispose()
            cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()
        End Try

    End Sub

    '=======================================
    Private Sub Cargar_Pos()

        Try
            dasPos.Clear()  ' Libera el DataSet para Pose
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe ' Asigna cadena de conexion para ConceptoEncargado
            cnnBDOpePos.Open() ' Abre la conexion del ConceptoEncargado
            strPos = "SELECT * FROM vwPos "
            dapPos.SelectCommand = New SqlCommand(strPos, cnnBDOpePos) ' Asigna las instrucciones SLQ
            dasPos = New DataSet ' Crea la instancia para el DataSet
            dapPos.Fill(dasPos, "tabPos") ' Llena el dadaset
            datPos = dasPos.Tables("tabPos")

            If Not (dasPos Is Nothing) Then ' Si existe la instancia
                davPos = New DataView ' Crea la instancia 
                davPos = dasPos.Tables("tabPos").DefaultView
            End If
        Catch exc As Exception ' Si existe algun error 
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally ' Cerramos la conexiones
            dapPos.Dispose()
            dasPos.Dispose()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try

    End Sub

    '=== Configuración  de los mensajes de error

    Private Sub Msg_Error()
        MsgErr(0) = "Este campo requiere información"
        MsgErr(1) = "No se permite la comilla"
        MsgErr(2) = "Solo números"
        MsgErr(3) = "Solo letras"
        MsgErr(4) = "Seleccione una fecha"
        MsgErr(5) = "Opción inválida"
        MsgErr(6) = "No existe la clave de ciudad"
        MsgErr(7) = "No existe la tabla de iva"
    End Sub
    '=== Funciones de Validación de control 

    Private Function ValidaDesc() As Boolean
        If txtDesc.Text = "" Or Len(txtDesc.Text) = 0 Or Mid(txtDesc.Text, 1, 1) = " " Then
            Beep()
            ErrorProv.SetError(txtDesc, MsgErr(0))

            Return False
        Else
            ErrorProv.SetError(txtDesc, "")

            Return True
        End If
    End Function

    ''' <summary>
    ''' A blank value gives unquoted NULL for SQL text. Otherwise the value is trimmed and single
    ''' quotes are doubled, for example a'b becomes 'a''b'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            Return "'" & strValor.Trim & "'"
        End If

    End Function

    ''' <summary>
    ''' A blank value is sent as DBNull. Compared with "=" in a WHERE clause, that matches no row,
    ''' so the lookups report "not found".
    ''' </summary>
    Private Function ValorParametro(ByVal strValor As String) As Object
        If strValor Is Nothing OrElse strValor.Trim = "" Then
            Return DBNull.Value
        End If
        Return strValor.Trim
    End Function

    Private Sub Exhibe_mensaje()
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", _
                            "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            Case 2
                MessageBox.Show("El registro está relacionado", _
                            "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End Select

    End Sub
    Private Sub Borrar_TabRefTot()
        Try
            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        End Try

    End Sub

    Private Sub Actualiza_datos2()
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        Finally
            cmdDatos.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' This strips quotes instead of escaping them. A blank value returns the text NULL.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String


        If strValor.Trim = "" Then
            Return "NULL"
        Else
            Return Replace(strValor, "'", "").Trim

        End If

    End Function

    Private Sub Actualiza_datosOpe()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch exc As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try
    End Sub
    'Rutinas para el calculo =============================================
    '== 1) Para los costos de la venta

    Private Sub Calcular_CostoDeVenta()
        ' Both connections stay open across the whole loop because Leer_Rec and
        ' Calcular_CostoUnitarioReceta use them without opening them.
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()
        For intI = 0 To davCdx.Count - 1
            Try
                dr1 = davCdx(intI).Row

                ' The recipe key is "5" followed by the item code, for example aPlu "12345" gives
                ' "512345". The same key selects the ingredients in vwCdx.
                strClaveRec = "5" & dr1("aPlu") ' recupera la clave de la receta

                decCan = dr1("aCan")
                decVta = dr1("aImp")

                Leer_Rec() ' Carga datos de la receta
                ' The component accumulators are reset per row because
                ' Calcular_CostoUnitarioReceta only adds to them.
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0

                Calcular_CostoUnitarioReceta()

                ' Example: unit cost 12.50 × quantity 4 gives aCto 50.00. With aImp 80.00, aDif is
                ' 30.00 and aPor is 62.5. Here aPor is cost over aImp and does not apply the 167
                ' flag that Calcular_Porcentajes uses.
                dr1("aCto") = decCtoUni * decCan 'costo de venta
                dr1("aDif") = decVta - (decCtoUni * decCan) ' Diferencia
                If dr1("aImp") = 0 Then
                    dr1("aPor") = 0
                Else
                    dr1("aPor") = (dr1("aCto") / dr1("aImp")) * 100 ' Utilizay el calculado por la función
                End If


            Catch exc As Exception
                MessageBox.Show(exc.Message.ToString)
            End Try
        Next intI
        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()
        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()
    End Sub

    ''' <summary>
    ''' OpeRec ordinals 10-13 are read positionally. A null or non-decimal value in any of them
    ''' becomes 0 independently of the others.
    ''' </summary>
    Private Sub Leer_Rec()
        Try

            bolExisteRec = False
            strRec = "SELECT * FROM OpeRec WHERE " & "OpeRec_Cve = @Cve"
            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            cmdRec.Parameters.AddWithValue("@Cve", ValorParametro(strClaveRec))
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)
            darRec = cmdRec.ExecuteReader
            If darRec.HasRows Then
                If darRec.Read Then

                    Try

                        decPmi = darRec.GetDecimal(10) ' Porcentaje de mano de obra

                    Catch exc As Exception

                        decPmi = 0

                    End Try

                    Try

                        decPreVta = darRec.GetDecimal(11) ' Precio de venta

                    Catch exc As Exception

                        decPreVta = 0

                    End Try

                    Try

                        decPorCto1 = darRec.GetDecimal(12) ' Descuento primer costeo

                    Catch exc As Exception

                        decPorCto1 = 0

                    End Try

                    Try

                        decPorCto2 = darRec.GetDecimal(13) ' Descuento segundo costeo

                    Catch exc As Exception

                        decPorCto2 = 0

                    End Try

                    bolExisteRec = True ' Asigna bandera 

                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            darRec.Close()
        End Try
    End Sub

    Private Sub Leer_Vnc()

        Try

            dasVnc.Clear()  ' Libera el DataSet para Vnce
            cnnBDOpeVnc.ConnectionString = modstrcnnBDOpe ' Asigna cadena de conexion para ConceptoEncargado
            cnnBDOpeVnc.Open() ' Abre la conexion del ConceptoEncargado
            strVnc = "SELECT * FROM vwVnc"
            dapVnc.SelectCommand = New SqlCommand(strVnc, cnnBDOpeVnc) ' Asigna las instrucciones SLQ
            dasVnc = New DataSet ' Crea la instancia para el DataSet
            dapVnc.Fill(dasVnc, "tabVnc") ' Llena el dadaset
            datVnc = dasVnc.Tables("tabVnc")

            If Not (dasVnc Is Nothing) Then ' Si existe la instancia
                davVnc = New DataView ' Crea la instancia 
                davVnc = dasVnc.Tables("tabVnc").DefaultView
            End If

        Catch exc As Exception ' Si existe algun error 
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally ' Cerramos la conexiones
            dapVnc.Dispose()
            dasVnc.Dispose()
            cnnBDOpeVnc.Close()
            cnnBDOpeVnc.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' This sums the recipe's ingredients into three groups, then adds the surcharges to get
    ''' decCtoUni. It depends on decPmi from Leer_Rec and on the accumulators having been zeroed by
    ''' the caller.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()
        Try

            Try


                strCdxPru = "SELECT * FROM vwCdx WHERE aCve = @Cve"
                dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
                dapCdxPru.SelectCommand.Parameters.AddWithValue("@Cve", ValorParametro(strClaveRec))
                dasCdxPru = New DataSet ' Crea la instancia para el DataSet
                dapCdxPru.Fill(dasCdxPru, "tabCdxPru") ' Llena el dadaset
                datCdxPru = dasCdxPru.Tables("tabCdxPru")
                If Not (dasCdxPru Is Nothing) Then ' Si existe la instancia
                    davCdxPru = New DataView ' Crea la instancia 
                    davCdxPru = dasCdxPru.Tables("tabCdxPru").DefaultView
                    decCtoRec = 0
                    For intJ = 0 To davCdxPru.Count - 1
                        Try
                            dr2 = dasCdxPru.Tables("tabCdxPru").Rows(intJ)

                            Try

                                decPde = dr2("aPde")

                            Catch exc As Exception

                                decPde = 0

                            End Try
                            'Si es insumo básico
                            If Mid(dr2("aIns"), 1, 1) = "4" Then

                                strClaveBas = dr2("aIns")
                                claCtoBas.ClaveBasico = strClaveBas
                                claCtoBas.Calcular_CostoBasico()
                                decCtoBas = claCtoBas.CostoBasico
                                ' decFr is preset to 1 because Leer_decFr leaves it unchanged when
                                ' OpeBas has no row. That keeps the division defined.
                                decFr = 1
                                Leer_decFr()
                                ' Example: aVol 0.25, aPde 10 and basic cost 40 with decFr 2 give
                                ' 0.25 × 1.10 × 20 = 5.50.
                                decCto = dr2("aVol") * (1 + (decPde / 100)) * (decCtoBas / decFr)

                                ' Inside this branch the first character is always "4", so basic
                                ' ingredients always land in decCtoMap.
                                Select Case Val(Mid(dr2("aIns"), 1, 1))
                                    Case 0, 1, 4 'Es administración
                                        decCtoMap = decCtoMap + decCto
                                    Case 2 ' Es mano de obra
                                        decCtoMao = decCtoMao + decCto
                                    Case 3 ' Es equipo
                                        decCtoEqu = decCtoEqu + decCto
                                End Select

                            Else 'Si no es insumo básico
                                Try
                                    decCto = dr2("aVol") * (1 + (decPde / 100)) * dr2("aPan") ' Precio anterior

                                    ' First character 0, 1 or 4 goes to decCtoMap, 2 to decCtoMao
                                    ' and 3 to decCtoEqu. Any other character is priced but added
                                    ' to no group.
                                    Select Case Val(Mid(dr2("aIns"), 1, 1))
                                        Case 0, 1, 4 'Es administración
                                            decCtoMap = decCtoMap + decCto
                                        Case 2 ' Es mano de obra
                                            decCtoMao = decCtoMao + decCto
                                        Case 3 ' Es equipo
                                            decCtoEqu = decCtoEqu + decCto
                                    End Select

                                Catch exc As Exception

                                End Try

                            End If

                        Catch exc As Exception
                            MessageBox.Show(exc.Message.ToString)
                        End Try
                    Next intJ

                    decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                    ' Example: Map 30, Mao 10, Equ 5, decPmi 20, modDecUsoHer 5, modDecInd 10 give
                    ' 2.00 + 0.50 + 3.00 of surcharges and decCtoUni = 50.50. Two surcharges are
                    ' based on Mao and one only on Map.
                    decmanInt = decCtoMao * (decPmi / 100)
                    decUsoHer = decCtoMao * (modDecUsoHer / 100)
                    decCtoInd = decCtoMap * (modDecInd / 100) ' Sólo administracioón
                    decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decmanInt + decUsoHer + decCtoInd

                End If

            Catch exc As Exception
                MessageBox.Show(exc.Message.ToString)
            End Try
        Finally
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' This opens and closes cnnBDOpe on its own, so it must only be called while cnnBDOpe is
    ''' closed. OpeBas ordinal 9 is the divisor, and it stays 1 when null.
    ''' </summary>
    Private Sub Leer_decFr()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()


            strBas = "SELECT * FROM OpeBas WHERE " & "OpeBas_Cve = @Cve"
            cmdBas = New SqlCommand(strBas, cnnBDOpe)
            cmdBas.Parameters.AddWithValue("@Cve", ValorParametro(strClaveBas))
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpe)
            darBas = cmdBas.ExecuteReader
            If darBas.HasRows Then
                If darBas.Read Then

                    Try

                        decFr = darBas.GetDecimal(9)

                    Catch exc As Exception
                        decFr = 1
                    End Try
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    '== 1) Para las ventas y los plus

    Private Sub Leer_TabRef()
        ' The warehouse defaults to "001" both when OpeIar has no row for the key and when its
        ' column 3 is null.
        Try
            strNumAlm = "001"
            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar WHERE " & _
            "OpeIar_Cve = @Cve"
            cmdIar = New SqlCommand(strIar, cnnBDOpeIar)
            cmdIar.Parameters.AddWithValue("@Cve", ValorParametro(strClave))

            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpeIar)

            darIar = cmdIar.ExecuteReader
            If darIar.HasRows Then
                If darIar.Read Then

                    Try

                        strNumAlm = darIar.GetString(3)

                    Catch exc As Exception

                        strNumAlm = "001"

                    End Try
                    bolExisteIar = True
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()
        End Try
    End Sub

    ''' <summary>
    ''' This imports the register's order file into OpeVta, one row per terminal type and item. The
    ''' three connections are opened once for the whole loop and closed in Finally, even when a line
    ''' throws. Errors on a single line are swallowed, so that line is skipped silently.
    ''' </summary>
    Private Sub Calcular_Ventas()
        If Not System.IO.File.Exists(strPathOrder & "\" & strOrder1) Then Exit Sub

        ' OpeVta is emptied first because Crear_PluVta adds to any existing row. Recalculating
        ' without this delete would double every total. Actualiza_datosOpe opens and closes
        ' cnnBDOpe itself, so this call must come before cnnBDOpe is opened below.
        Borrar_Ventas()
        ' This pass only counts lines and takes the sale date from the first line. File number 1
        ' is closed before file number 3 is opened for the main pass.
        Calcular_registrosOrder1()
        ChDir(strPathOrder)
        Try

            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()

            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input)

            intI = 0
            decTotVta = 0
            decTotPlu = 0

            While Not EOF(3)


                strLinea = LineInput(3)
                intI = intI + 1
                ' The order file is fixed-width and read by column position. Only lines with "1"
                ' in column 9 are detail lines. Lines with "V" in column 30 and lines whose item
                ' number starts with "9" in column 31 are skipped, so shifting any column breaks
                ' every test below.
                If Mid(strLinea, 9, 1) = "1" Then ' Solo renglones de detalle
                    If Mid(strLinea, 30, 1) <> "V" Then 'descarta ventas canceladas
                        If Mid(strLinea, 31, 1) <> "9" Then ' descarta plus
                            'Acumulación detalle 
                            strNumPlu = Mid(strLinea, 31, 5)
                            Try
                                Try
                                    ' Mid returns an empty string when the line is shorter than
                                    ' 111 characters, so a short line reaches the range test with
                                    ' "" and ends up as location "1".
                                    strLocal = Mid(strLinea, 111, 1)
                                Catch exc As Exception
                                    strLocal = "1"

                                End Try

                                ' This is a string comparison. Anything outside "1".."9",
                                ' including "" and letters, becomes "1".
                                If strLocal < "1" Or strLocal > "9" Then
                                    strLocal = "1"
                                End If

                                Try
                                    strTPos = Mid(strLinea, 17, 2)
                                Catch exc As Exception
                                    strTPos = "1"

                                End Try
                                ' This is also a string comparison on two characters. "10", "00",
                                ' "  " or a short read all fall back to terminal type "05".
                                If strTPos < "01" Or strTPos > "09" Then
                                    strTPos = "05"
                                End If
                                ' A "." in column 66 marks a decimal quantity in columns 61-68.
                                ' Otherwise the quantity is the single digit in column 29. Val
                                ' stops at the first non-numeric character and returns 0 for
                                ' blanks without throwing, so "   12.00" gives 12 and "    " gives
                                ' 0.
                                If Mid(strLinea, 66, 1) = "." Then
                                    Try
                                        decSubPlu = Val(Mid(strLinea, 61, 8))
                                    Catch exc As Exception
                                        decSubPlu = 0
                                    End Try

                                Else
                                    Try

                                        decSubPlu = Val(Mid(strLinea, 29, 1))

                                    Catch exc As Exception
                                        decSubPlu = 0

                                    End Try

                                End If
                                decSubVta = Val(Mid(strLinea, 70, 8))
                                ' When column 80 holds "m", the line is only recorded if column 45
                                ' also holds "m". Every other line is recorded.
                                If Mid(strLinea, 80, 1) = "m" Then
                                    If Mid(strLinea, 45, 1) = "m" Then
                                        Crear_PluVta()
                                    End If
                                Else
                                    Crear_PluVta()
                                End If
                            Catch exc As Exception


                            End Try

                        End If
                    End If
                End If
            End While
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        Finally
            FileClose(3)
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()
            cnnBDOpeIar.Close()
            cnnBDOpeIar.Dispose()
        End Try

        Cursor.Current = Cursors.Default

    End Sub
    Private Sub Crear_PluVta()

        ' The key is terminal type plus item number, for example "05" & "12345" = "0512345". The
        ' same key is used for OpeIar (warehouse) and OpeVta (totals).
        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        Leer_TabRef()
        ' The totals are reset before Leer_PluVta so that a key with no OpeVta row starts from
        ' zero. When a row exists, its stored totals are loaded and this line's amounts are added.
        ' Repeated keys in the file therefore accumulate, for example quantities 2 and 3 give 5.
        decTotPlu = 0
        decTotVta = 0
        Leer_PluVta()
        decTotPlu = decTotPlu + decSubPlu
        decTotVta = decTotVta + decSubVta

        ' Grabar_PluVta reuses bolExistePlu and strCve, which Leer_PluVta has just set. No other
        ' lookup may run between the two calls.
        Grabar_PluVta()
    End Sub
    Private Sub Borrar_Ventas()
        Try
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        End Try

    End Sub
    Private Sub Calcular_registrosOrder1()
        intReg = 0
        strFecVta = ""
        Try
            FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input)

            While Not EOF(1)


                strLinea = LineInput(1)
                If intReg = 0 Then
                    ' The sale date comes from the 6 characters at column 41 of the first line
                    ' only.
                    strFecVta = Mid(strLinea, 41, 6)

                End If
                intReg = intReg + 1
            End While
        Catch
        Finally
            FileClose(1)
        End Try

        intMax = intReg
        Try
            ' The layout is month in characters 1-2, day in 3-4 and a two-digit year in 5-6.
            ' DateSerial maps the two-digit year into a century. If conversion fails, today's date
            ' is used.
            datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), Val(Mid(strFecVta, 1, 2)), Val(Mid(strFecVta, 3, 2)))

        Catch exc As Exception
            datFecVta = Today()
        End Try
    End Sub

    Private Sub Leer_PluVta()
        Try

            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = @Cve"
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Cve", ValorParametro(strCve))

            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)

            darPlu = cmdPlu.ExecuteReader
            If darPlu.HasRows Then
                If darPlu.Read Then

                    Try
                        ' Ordinals 5 and 6 are quantity and amount, in the same column order that
                        ' the INSERT in Grabar_PluVta writes. Both must change together if
                        ' OpeVta's columns change.
                        decTotPlu = darPlu.GetDecimal(5)

                    Catch exc As Exception

                        decTotPlu = 0
                    End Try
                    Try

                        decTotVta = darPlu.GetDecimal(6)

                    Catch exc As Exception

                        decTotVta = 0
                    End Try
                    bolExistePlu = True
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()

        End Try
    End Sub

    Private Sub Grabar_PluVta()
        ' realiza la altas o el reemplazo en la base de datos
        Try
            Try
                If bolExistePlu Then
                    strCdc = "UPDATE OpeVta" & " SET OpeVta_Can = " & PreparaStr(decTotPlu) _
                        & " ," & "OpeVta_Imp = " & PreparaStr(decTotVta) _
                        & " WHERE OpeVta_Cve = " & PreparaStr(strCve)

                    dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)

                    strDatos = strCdc
                    ' Actualiza_datos2 runs on cnnBDOpe without opening it. It depends on
                    ' Calcular_Ventas having opened that connection before the read loop.
                    Actualiza_datos2()

                Else
                    ' The INSERT has no column list, so the value order must match OpeVta's column
                    ' order: key, terminal type, item, location, warehouse, quantity, amount,
                    ' branch.
                    strCdc = "INSERT INTO OpeVta VALUES (" & PreparaStr(strCve) & "," _
                        & PreparaStr(strTPos) & "," _
                        & PreparaStr(strNumPlu) & "," _
                        & PreparaStr(strLocal) & "," _
                        & PreparaStr(strNumAlm) & "," _
                        & PreparaStr(decTotPlu) & "," _
                        & PreparaStr(decTotVta) & "," _
                        & PreparaStr(modNumLoc) & ")"

                    dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)

                    strDatos = strCdc
                    Actualiza_datos2()

                End If

            Catch exc As Exception
                MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try

        Finally
            dapCdc.Dispose()
        End Try

    End Sub


    '=======================================
    Private Sub Leer_FechaVta2()
        Try
            datFecVta = Today.Date

            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE " & "OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader

            If darOpe.HasRows Then
                If darOpe.Read Then

                    Try

                        ' OpePrm ordinal 68 is read as the sale date. If it is missing or null,
                        ' today's date is kept.
                        datFecVta = darOpe.GetDateTime(68)

                    Catch exc As Exception
                        datFecVta = Today.Date

                    End Try
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            cmdOpe.Dispose()
            dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The year bounds set first are then replaced by the first and last dates in OpeAnv. An empty
    ''' OpeAnv yields DBNull, which fails conversion and falls back to today. Only the start picker
    ''' gets limits. Setting the picker text fires ValueChanged, which refilters the grid.
    ''' </summary>
    Private Sub Limite_Fechas()
        Try

            cnnBDOpeFec.ConnectionString = modstrcnnBDOpe
            cnnBDOpeFec.Open()

            'Limite de años

            dtpFechaIni.MinDate = DateSerial(modAno, "01", "01")

            dtpFechaIni.MaxDate = DateSerial(modAno, "12", "31")

            ' Limites de las ventas

            strFec = "SELECT MIN(OpeAnv_Fec) FROM OpeAnv" ' Fecha minima
            cmdFec = New SqlCommand(strFec, cnnBDOpeFec)
            Try
                datFecha1 = cmdFec.ExecuteScalar
            Catch exc As Exception
                datFecha1 = Today
            End Try

            strFec = "SELECT MAX(OpeAnv_Fec) FROM OpeAnv" ' Fecha maxima
            cmdFec = New SqlCommand(strFec, cnnBDOpeFec)
            Try
                datFecha2 = cmdFec.ExecuteScalar
            Catch exc As Exception
                datFecha2 = Today
            End Try

            dtpFechaIni.MaxDate = DateTimePicker.MaximumDateTime
            dtpFechaIni.MinDate = datFecha1
            dtpFechaIni.MaxDate = datFecha2
            dtpFechaIni.Text = datFecha1.ToShortDateString
            dtpFechaFin.Text = datFecha2.ToShortDateString

        Catch exc As Exception
        Finally
            cnnBDOpeFec.Close()
            cnnBDOpeFec.Dispose()
        End Try
    End Sub ' Rutina para fijar los límites de las fechas


    ' RECEPCION DE PRODUCTOS  ====================================================
    '
    Private Sub Cargar_CmbTip()
        Try

            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strTip = "SELECT * FROM vwTipos "
            dapTip.SelectCommand = New SqlCommand(strTip, cnnBDOpe)
            dasTip = New DataSet

            dapTip.Fill(dasTip, "tblTip")
            datTip = dasTip.Tables("tblTip")
            If Not (dasTip Is Nothing) Then
                davTip = New DataView
                davTip = dasTip.Tables("tblTip").DefaultView
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapTip.Dispose()
            dasTip.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try

    End Sub

    Private Sub Leer_Loc() 'Lee la localización

        Try

            bolExisteLoc = False
            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()
            strLoc = "SELECT * FROM OpeLoc WHERE OpeLoc_Cve = @Cve"

            cmdLoc = New SqlCommand(strLoc, cnnBDOpeLoc)
            cmdLoc.Parameters.AddWithValue("@Cve", ValorParametro(txtLoc.Text))

            dapLoc.SelectCommand = New SqlCommand(strLoc, cnnBDOpeLoc)

            darLoc = cmdLoc.ExecuteReader

            If darLoc.HasRows Then
                If darLoc.Read Then

                    Try
                        lblLoc.Text = darLoc.GetString(1).Trim

                    Catch exc As Exception

                    End Try

                    bolExisteLoc = True

                End If
            End If

        Catch exc As Exception

            MessageBox.Show(exc.Message.ToString)

        Finally

            cmdLoc.Dispose()
            dapLoc.Dispose()
            If darLoc IsNot Nothing Then darLoc.Close()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()

        End Try

    End Sub

    Private Sub Inicializar_filtros()
        txtSuc.Text = ""
        mNumLocF = ""
        mNomLocF = ""

        txtLoc.Text = ""
        lblLoc.Text = ""
        ErrorProv.SetError(txtLoc, "")
        ImprimirToolStripButton1.Enabled = False
        Limite_Fechas() ' Procedimiento para determinar los libites de las fechas
    End Sub

    '=== Sucursal
    Private Sub txtSuc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSuc.TextChanged
        ' Branch codes are 3 characters. The lookup runs only on a full code, but the grid
        ' refilters on every change because the filter is a prefix match.
        If Len(txtSuc.Text) = txtSuc.MaxLength Then
            mNumLocF = txtSuc.Text

            Leer_Suc()
            If Not bolExisteSuc Then
                Beep()
                ErrorProv.SetError(txtSuc, "No existe sucursal")
            Else
                ErrorProv.SetError(txtSuc, "")
            End If

            dtpFechaIni.Focus()
        End If
        Procesa_grid()
    End Sub
    'Ingresar indicando sucursal =================================
    Private Sub txtSuc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSuc.KeyDown
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Enter Then

            ' This left-pads with zeros to 3 characters, so "7" becomes "007" and an empty box
            ' becomes "000". The new full-length text triggers the branch lookup.
            txtSuc.Text = StrDup((3 - Len(txtSuc.Text.Trim)), "0") & txtSuc.Text.Trim
        End If
    End Sub

    Private Sub txtSuc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSuc.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Or e.KeyChar = Chr(Keys.Tab) Or e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            Me.OnKeyPress(e)
            Exit Sub
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub Leer_Suc() 'Lee la sucursal
        Try

            bolExisteSuc = False
            cnnBDLoc.ConnectionString = modstrcnnBDOpe
            cnnBDLoc.Open()
            strLoc = "SELECT * FROM OpeSuc WHERE OpeSuc_Cve = @Cve"

            cmdLoc = New SqlCommand(strLoc, cnnBDLoc)
            cmdLoc.Parameters.AddWithValue("@Cve", ValorParametro(txtSuc.Text))

            dapLoc.SelectCommand = New SqlCommand(strLoc, cnnBDLoc)

            darLoc = cmdLoc.ExecuteReader

            If darLoc.HasRows Then
                If darLoc.Read Then

                    Try
                        mNomLocF = darLoc.GetString(1).Trim
                    Catch
                        mNomLocF = ""
                    End Try
                    bolExisteSuc = True
                End If
            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdLoc.Dispose()
            dapLoc.Dispose()
            If darLoc IsNot Nothing Then darLoc.Close()
            cnnBDLoc.Close()
            cnnBDLoc.Dispose()
        End Try
    End Sub


    Private Sub ConsultarLocalizacionesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConsultarLocalizacionesToolStripMenuItem.Click
        Cursor.Current = Cursors.WaitCursor ' Cambia el cursor al modo de espera
        Dim frmIar_Loc As New frmIar_ConsultarLoc ' Crea objeto del formulario de apoyo de la consulta de localizaciones
        frmIar_Loc.ShowDialog() ' Carga el formulario de consulta forza de acuerdo a la selección del menú
        ' The dialog leaves modNumLoc empty when cancelled. Assigning it to txtSuc triggers the
        ' branch lookup.
        If Not modNumLoc = "" Then
            txtSuc.Text = modNumLoc
            mNumLocF = modNumLoc
            mNomLocF = modNomLoc
        End If
        Cursor.Current = Cursors.Default ' Regresa el cursor a su estado original
    End Sub

    '=======================================
    Private Sub Leer_LocAsignada()
        Try

            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE " & "OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader

            If darOpe.HasRows Then
                If darOpe.Read Then

                    Try

                        ' Ordinals 119 and 120 are the assigned branch number and name. A missing
                        ' number becomes "000".
                        mstrLoc = darOpe.GetString(119).Trim

                    Catch exc As Exception

                        mstrLoc = "000"

                    End Try
                    modNumLoc = mstrLoc

                    Try

                        modNomLoc = darOpe.GetString(120).Trim

                    Catch exc As Exception

                        modNomLoc = ""

                    End Try
                End If
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            cmdOpe.Dispose()
            dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' This resets the filters and reloads vwAnvLoc without re-importing the order file.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor ' Cambia el cursor al modo de espera
        Inicializar_filtros() ' Rutina que inicializa los filtros

        strCdx = "SELECT * FROM vwAnvLoc ORDER BY aFec, aLoc"
        Exhibe_Cdx() ' Carga el dataview

        If Mid(modVecFac, 89, 1) = "1" Then ' Usa multifacturación
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else ' No usa multifacturación
            fraSuc.Visible = False
            txtSuc.Text = ""

        End If

        txtLoc.Focus()
        Cursor.Current = Cursors.Default ' Regresa el cursor a su estado original
    End Sub

    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        Calcular_Ventas() ' Rutina que Calcula las ventas


        strCdx = "SELECT * FROM vwAnvLoc ORDER BY aFec, aLoc"
        Exhibe_Cdx() ' Carga el dataview
        If Mid(modVecFac, 89, 1) = "1" Then ' Usa multifacturación
            fraSuc.Visible = True
            txtSuc.Text = modNumLoc
        Else ' No usa multifacturación
            fraSuc.Visible = False
            txtSuc.Text = ""

        End If
        Ejecuta_Proceso()
        ' This runs after vwAnvLoc is reloaded, because it costs the freshly loaded rows. It
        ' overwrites aCto, aDif and aPor in the in-memory table only, and nothing here writes them
        ' back. Exhibe_totales then recomputes the footer from the new costs.
        Calcular_CostoDeVenta() ' Costo de ventas
        Exhibe_totales()

    End Sub

    ''' <summary>
    ''' The report reads its data and totals from module-level variables, so all of them must be set
    ''' before ShowDialog.
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        Cursor.Current = Cursors.WaitCursor ' Cambia el cursor al modo de espera
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        strFec1 = Format(dtpFechaIni.Value.Date, "yyyyMMdd").ToString
        strFec2 = Format(dtpFechaFin.Value.Date, "yyyyMMdd").ToString
        modFecVta = "Del " & dtpFechaIni.Value.ToShortDateString & " al " & dtpFechaFin.Value.ToShortDateString
        modFiltros = ""
        modFiltros = modFiltros + "   " + modNumLoc + " " + modNomLoc

        If txtLoc.Text <> "" Then ' Si capturo filtro por localización
            modFiltros = modFiltros + "   - Localización: " + txtLoc.Text + " " + lblLoc.Text.Trim
        End If
        If Mid(modVecFac, 89, 1) = "1" Then ' usa Multifacturación
            modFiltros = modFiltros + "   -   " & mNumLocF & " " & mNomLocF
        End If
        ' Acumulados
        modPorc = decTotPor
        ' modAju is parsed back from the label's formatted text, so it carries only 2 decimals.
        modAju = CDec(lblAju.Text)
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc
        modRep = 26
        modDataView = davCdx
        ' mStaPv follows flag 167 so the report's percentage matches the mode used on screen.
        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If
        Dim frmImprime As New frmIar_ImpReportes
        frmImprime.ShowDialog()
        strTipo = "R"
        strActividad = "Reporte: Analisis de la venta diaria por localización  -  " & modFiltros
        Registra_seguridad()
        Cursor.Current = Cursors.Default ' Regresa el cursor a su estado original
    End Sub


End Class
End Namespace
