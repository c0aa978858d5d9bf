' Shows sales by classification for one sales day. It loads the vwVtaTip view into grdCdx, works
' out margin and cost percent for each row, and fills the total labels, adding the vwVnc amounts
' and their tax. The Calcular button first rebuilds the OpeVta table from the fixed-width order
' file in the TrfIar folder, adding up quantity and amount per terminal-plus-PLU key. It then
' reloads the view and recosts each row from its recipe ingredients. The methods pass almost
' everything through shared form fields, so each one relies on fields an earlier call set, such as
' strClaveRec, strCve, strTPos and decSubPlu. Printing hands the view and the totals to a report
' dialog through module-level variables.
Imports System.Data.SqlClient
Imports System.IO
Namespace JalnoLor
Public Class frmIar_CalcAnvTip
    Private claExhibeLogo As New claseExhibeLogo  'clase para exhibir logo
    'declaración de conexiones con la base de datos de intercambio
    Dim cnnBDOpe As New SqlConnection
    Dim cnnBDOpePos As New SqlConnection
    Dim cnnBDOpeLoc As New SqlConnection
    ''' <summary>
    ''' Opened by Calcular_Ventas for the file loop and read by Leer_PluVta while it stays open.
    ''' </summary>
    Dim cnnBDOpePlu As New SqlConnection
    Dim cnnBDOpeVnc As New SqlConnection
    ''' <summary>
    ''' Opened once by Calcular_CostoDeVenta for all rows. Leer_Rec runs one reader on it per row.
    ''' </summary>
    Dim cnnBDOpeRec As New SqlConnection
    Dim cnnBDOpeBas As New SqlConnection
    Dim cnnBDOpePlus As New SqlConnection
    Dim cnnBDOpeAlm As New SqlConnection
    ''' <summary>
    ''' Opened by Calcular_Ventas and used by Leer_TabRef for the warehouse lookup on each order
    ''' line.
    ''' </summary>
    Dim cnnBDOpeIar As New SqlConnection
    Dim cnnBDOpeCdx As New SqlConnection
    Dim cnnBDOpeCdc As New SqlConnection
    ''' <summary>
    ''' Opened by Calcular_CostoDeVenta and used by Calcular_CostoUnitarioReceta to fill the
    ''' ingredient rows of each recipe.
    ''' </summary>
    Dim cnnBDOpeCdxPru As New SqlConnection
    'declaración de comandos para manejar DataAdapters
    Dim dapPos As New SqlDataAdapter
    Dim cmdPos As New SqlCommand
    Dim darPos As SqlDataReader
    Dim dasPos As New DataSet
    Dim strPos As String
    Dim davPos As New DataView
    Dim datPos As New DataTable
    Dim dapLoc As New SqlDataAdapter
    Dim cmdLoc As New SqlCommand
    Dim darLoc As SqlDataReader
    Dim dasLoc As New DataSet
    Dim strLoc As String
    Dim davLoc As New DataView
    Dim datLoc As New DataTable
    Dim dapCdc As New SqlDataAdapter
    Dim cmdCdc As New SqlCommand
    Dim darCdc As SqlDataReader
    Dim dasCdc As New DataSet
    Dim strCdc As String
    Dim davCdc As New DataView
    Dim datCdc As New DataTable
    Dim dapRec As New SqlDataAdapter
    Dim dasRec As New DataSet
    Dim cmdRec As New SqlCommand
    Dim strRec As String
    Dim davRec As New DataView
    Dim datRec As New DataTable
    Dim darRec As SqlDataReader
    Dim dapVnc As New SqlDataAdapter
    Dim dasVnc As New DataSet
    Dim cmdVnc As New SqlCommand
    Dim strVnc As String
    Dim davVnc As New DataView
    Dim datVnc As New DataTable
    Dim darVnc As SqlDataReader
    Dim dapBas As New SqlDataAdapter
    Dim dasBas As New DataSet
    Dim cmdBas As New SqlCommand
    Dim darBas As SqlDataReader
    Dim strBas As String
    Dim davBas As New DataView
    Dim datBas As New DataTable
    Dim dapPlu As New SqlDataAdapter
    Dim cmdPlu As New SqlCommand
    Dim darPlu As SqlDataReader
    Dim dasPlu As New DataSet
    Dim strPlu As String
    Dim davPlu As New DataView
    Dim datPlu As New DataTable
    Dim dapPlus As New SqlDataAdapter
    Dim cmdPlus As New SqlCommand
    Dim darPlus As SqlDataReader
    Dim dasPlus As New DataSet
    Dim strPlus As String
    Dim davPlus As New DataView
    Dim datPlus As New DataTable
    Dim dapAlm As New SqlDataAdapter
    Dim cmdAlm As New SqlCommand
    Dim darAlm As SqlDataReader
    Dim dasAlm As New DataSet
    Dim strAlm As String
    Dim davAlm As New DataView
    Dim datAlm As New DataTable
    Dim dapIar As New SqlDataAdapter
    Dim cmdIar As New SqlCommand
    Dim darIar As SqlDataReader
    Dim dasIar As New DataSet
    Dim strIar As String
    Dim davIar As New DataView
    Dim datIar As New DataTable
    Dim dapCdx As New SqlDataAdapter
    Dim cmdCdx As New SqlCommand
    Dim darCdx As SqlDataReader
    Dim dasCdx As New DataSet
    Dim strCdx As String
    Dim davCdx As New DataView
    Dim datCdx As New DataTable
    Dim dapCdxPru As New SqlDataAdapter
    Dim cmdCdxPru As New SqlCommand
    Dim darCdxPru As SqlDataReader
    Dim dasCdxPru As New DataSet
    Dim strCdxPru As String
    Dim davCdxPru As New DataView
    Dim datCdxPru As New DataTable
    Dim dapOpe As New SqlDataAdapter
    Dim dasOpe As New DataSet
    Dim darOpe As SqlDataReader
    Dim cmdOpe As New SqlCommand
    Dim davOpe As New DataView
    Dim strOpe As String
    Dim strDatos As String
    Dim cmdDatos As New SqlCommand
    Dim frmConPos As New frmIar_ConsultarTerminalesPos
    Dim frmConPlu As New frmIar_ConsultaPlus
    Dim frmConLoc As New frmIar_ConsultarLocs
    Dim frmConAlm As New frmIar_ConsultaAlmacen
    Dim frmCalculando As New frmIar_Calculando
    Dim claCtoBas As New claseCostoBasico
    Dim frmMsgRec As New frmIar_MsgRecVer
    Dim frmMsgTabRef As New frmIar_MsgTabRef
    Dim dr1, dr2 As DataRow
    Dim bolExisteSel As Boolean
    Dim intMensaje As Integer
    Dim Respuesta As Object
    Dim bolError As Boolean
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
    Dim strFilT As String
    Dim strFilC As String
    Dim strFilS As String
    ''' <summary>
    ''' The array has eleven slots, indexes 0 to 10. Msg_Error fills slots 0 to 7 when the form
    ''' loads.
    ''' </summary>
    Dim MsgErr(10) As String
    Dim intI, intJ As Integer
    Dim intCve As Integer
    ''' <summary>
    ''' Takes the first two characters of the current directory, which are the drive letter and
    ''' colon, so a current directory of D:\App gives D:\TrfIar.
    ''' </summary>
    Dim strPathOrder As String = Mid(CurDir(), 1, 2) & "\TrfIar" 'Rotacion enviada por SIE (Path)
    Dim strOrder1 As String = "Order1.que" 'Orden enviada por SIE (Nombre)
    Dim bolExistePosb As Boolean
    Dim strPluToCsv As String = "PLUtoCSV.csv"
    Dim proLoc As New Process
    Dim strLinea As String
    Dim strNumPlu As String
    Dim strNomPlu As String
    Dim strNcoPlu As String
    Dim decPr1Plu As Decimal
    Dim decPr2Plu As Decimal
    Dim decPr3Plu As Decimal
    Dim intK As Integer
    Dim intLinea As Integer
    ''' <summary>
    ''' intReg holds the line count from Calcular_registrosOrder1 and is later overwritten with the
    ''' view's row count in Calcular_decTotImp. intMax keeps the line count.
    ''' </summary>
    Dim intReg, intMax As Integer
    Dim strPF As String 'path del comando wget
    Dim strPathWget As String
    Dim str1 As String
    Dim str2 As String
    Dim strPathCalc As String
    Dim strDirSie As String = "\Sistemas SIERRA"
    Dim strFue As String
    Dim strDes As String
    Dim strPathPos As String = "\Pos"
    Dim strClaveRec As String
    Dim strClaveBas As String
    Dim strFiltro As String
    Dim strFilPos, strFilPlu, strFilAlm, strFilLoc As String
    Dim decPmi As Decimal
    Dim decPreVta As Decimal
    Dim decPorCto1 As Decimal
    Dim decPorCto2 As Decimal
    ''' <summary>
    ''' decCtoMap through decCtoUni hold the parts of one recipe's unit cost. Calcular_CostoDeVenta
    ''' zeroes them before each recipe and Calcular_CostoUnitarioReceta adds into them.
    ''' </summary>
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
    Dim strClavePos As String
    Dim strTPos As String
    Dim strCve As String
    Dim strNumAlm As String
    Dim strFecVta As String
    Dim strFechag As String
    Dim strTip As String
    Dim strPrm As String
    ''' <summary>
    ''' Key of the single OpePrm row that Leer_FechaVta2 reads the sales date from.
    ''' </summary>
    Dim strClavePrm As String = "0001"
    Dim datFecVta As Date
    Dim intLoc As Integer   'localizaciones
    Dim intHor As Integer
    Dim decSubPlu As Decimal
    Dim decTotPlu As Decimal
    Dim decSubVta As Decimal
    Dim decTotVta As Decimal
    Dim decSubImp As Decimal
    Dim decTotImp As Decimal
    Dim decTotPlus As Decimal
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
    Dim claRegSeg As New claseRegistraSeguridad

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Load sets the sales date, loads and totals the grid, and sorts it by aTip. When mMet is 1 it
    ''' prints report 8 and closes without waiting for the user. When modStaRep is 1 the Calcular
    ''' button is hidden, so the form can only show and print what is already stored.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        modClavePos = ""
        strPos = ""
        Msg_Error()
        Select Case mMet
            Case 0
                'Verificar si se tiene instalado el sistema de Ventas (Pos)*****
                If Not Mid(modVecCom, 137, 1) = "1" Then
                    If Dir(strPathOrder & "\POS-B") = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." & Chr(13) & Chr(13) & _
                                        "Instale la Venta.", _
                                        "Venta, no instalada", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bolExistePosb = False
                    Else
                        bolExistePosb = True
                    End If
                Else
                    bolExistePosb = True
                End If
            Case 1
                bolExistePosb = True
        End Select
        If modStaRep = 1 Then
            CalcularToolStripButton.Visible = False
        Else
        End If
        Leer_FechaVta2()
        grdCdx.CaptionText = "ANALISIS  DE  LA  VENTA  POR  CLASIFICACION" & _
                            ",    DEL  DIA  " & datFecVta.ToShortDateString
        lblFecVta.Text = datFecVta.ToShortDateString
        strFechag = Format(datFecVta.Date, "yyyyMMdd")
        strCdx = "SELECT * FROM vwVtaTip "
        Exhibe_Cdx()
        ' Sorting happens after Exhibe_Cdx has already run Asignar_Upc. Rows moved to
        ' classification "3" therefore sort among the other type-3 rows.
        davCdx.Sort = "aTip"
        Select Case mMet
            Case 0
            Case 1
                Imprimir_Reporte()
                Me.Close()
        End Select

        Dim mObj As New claseResizeForm
        mObj.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdCdx
        mObj.ResizeGrid()
        Me.CenterToScreen()
        Dim ObjLogoSierra As New claseLogoSierra
        ObjLogoSierra.clase_ExhibeLogo()
        ' An unavailable logo or icon is ignored, and the form keeps its default picture and icon.
        Try
            Me.PicLogo.Image = ObjLogoSierra.clase_picLogo1c
        Catch exc As Exception

        End Try
        Try
            Me.Icon = ObjLogoSierra.clase_icon
        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub

    ''' <summary>
    ''' Puts every row whose aUpc is "1" under classification "3" with description "Tienda". This
    ''' changes only the in-memory table behind davCdx. It runs after the totals in Exhibe_Cdx, so
    ''' the totals are not affected.
    ''' </summary>
    Private Sub Asignar_Upc()
        For intI = 0 To davCdx.Count - 1
            If davCdx(intI).Item("aUpc") = "1" Then
                davCdx(intI).Item("aTip") = "3"
                davCdx(intI).Item("aDti") = "Tienda"
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adds up net, adjustment, tax, cost, quantity and aPlu over all view rows into the dec
    ''' totals. It then derives the margin and the cost percent. Example: net 1000 and cost 350 give
    ''' decTotDif 650 and decTotPor 35, or 65 when character 167 of modVecCom is "1". With no rows
    ''' or zero net, the percent stays 0.
    ''' </summary>
    Private Sub Calcular_decTotImp()
        ' The count goes through a string and back into the integer. This replaces any line count
        ' left in intReg by Calcular_registrosOrder1.
        intReg = davCdx.Count.ToString
        decSubImp = 0
        decTotImp = 0
        decTotCto = 0
        decTotPlus = 0
        decTotPluDif = 0
        decTotAju = 0
        decTotIva = 0
        If Not davCdx.Count <= 0 Then
            ' Setting CurrentRowIndex walks the grid through every row in view order and leaves
            ' the last row selected. Empty net, adjustment, tax and cost cells count as zero.
            For intI = 1 To intReg
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = If(IsDBNull(davCdx(grdCdx.CurrentRowIndex).Item("aNet")), 0D, davCdx(grdCdx.CurrentRowIndex).Item("aNet"))
                decAju = If(IsDBNull(davCdx(grdCdx.CurrentRowIndex).Item("aAjuTot")), 0D, davCdx(grdCdx.CurrentRowIndex).Item("aAjuTot"))
                decIva = If(IsDBNull(davCdx(grdCdx.CurrentRowIndex).Item("aIva")), 0D, davCdx(grdCdx.CurrentRowIndex).Item("aIva"))
                decCto = If(IsDBNull(davCdx(grdCdx.CurrentRowIndex).Item("aCto")), 0D, davCdx(grdCdx.CurrentRowIndex).Item("aCto"))
                ' Unlike the four columns above, aCan and aPlu have no DBNull guard.
                decPlus = davCdx(grdCdx.CurrentRowIndex).Item("aCan")
                decPluDif = davCdx(grdCdx.CurrentRowIndex).Item("aPlu")
                decTotImp = decTotImp + decSubImp
                decTotAju = decTotAju + decAju
                decTotIva = decTotIva + decIva
                decTotCto = decTotCto + decCto
                decTotPlus = decTotPlus + decPlus
                decTotPluDif = decTotPluDif + decPluDif
            Next
        End If
        decTotDif = decTotImp - decTotCto
        If decTotImp = 0 Then
            decTotPor = 0
        Else
            decTotPor = decTotCto / decTotImp * 100
            If Mid(modVecCom, 167, 1) = "1" Then
                decTotPor = 100 - decTotPor
            Else

            End If
        End If

    End Sub
    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        ' CurrentRowIndex is -1 when the grid has no current row. Otherwise the whole row is
        ' highlighted.
        If Not grdCdx.CurrentRowIndex = -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        Else
        End If
    End Sub
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        ' A double-click on a row copies its aPos and aPlu into module-level values that outlive
        ' this form, then closes the form.
        If Not grdCdx.CurrentRowIndex = -1 Then
            Asigna_campos()
            Me.Close()
        Else
        End If
    End Sub
    Private Sub Asigna_campos()
        ' The grid row index is also used as the view index. This works because grdCdx is bound to
        ' davCdx and shows rows in the view's order.
        modClavePos = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPos").ToString.Trim
        modClavePlu = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPlu").ToString.Trim
    End Sub
    ''' <summary>
    ''' Runs the query in strCdx and binds the grid to the default view of the new table. The order
    ''' of the calls after loading matters: Calcular_Porcentajes writes aDif, aPor and aPmn first,
    ''' then Exhibe_totales sums them, and Asignar_Upc reclassifies last. The connection is closed
    ''' and disposed in Finally on every call.
    ''' </summary>
    Private Sub Exhibe_Cdx()
        Try
            dasCdx.Clear()
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()
            dapCdx.SelectCommand = New SqlCommand(strCdx, cnnBDOpeCdx)
            dasCdx = New DataSet
            dapCdx.Fill(dasCdx, "tabCdx")
            datCdx = dasCdx.Tables("tabCdx")
            If Not dasCdx Is Nothing Then
                davCdx = New DataView
                davCdx = dasCdx.Tables("tabCdx").DefaultView
                grdCdx.DataSource = davCdx
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try
        ' Printing is enabled only while the view has rows.
        If davCdx.Count > 0 Then
            ImprimirToolStripButton1.Enabled = True
        Else
            ImprimirToolStripButton1.Enabled = False
        End If
        Calcular_Porcentajes()
        Exhibe_totales()
        Asignar_Upc()

    End Sub
    ''' <summary>
    ''' Fills aDif, aPor and aPmn for each row from values that fall back to 0 when unreadable. aDif
    ''' reads aNet and aCto from the row directly, without that fallback. An error there goes to the
    ''' outer Catch, which shows it and leaves the rest of that row unchanged.
    ''' </summary>
    Private Sub Calcular_Porcentajes()
        For intJ = 0 To davCdx.Count - 1
            Try
                Try
                    decVta = davCdx.Item(intJ).Item("aImp")
                Catch ex As Exception
                    decVta = 0
                End Try

                Try
                    decCto = davCdx.Item(intJ).Item("aCto")
                Catch ex As Exception
                    decCto = 0
                End Try

                Try
                    decMnu = davCdx.Item(intJ).Item("aMnu")
                Catch ex As Exception
                    decMnu = 0
                End Try

                Try
                    decPlu = davCdx.Item(intJ).Item("aPlu")
                Catch ex As Exception
                    decPlu = 0
                End Try

                Try
                    decAju = davCdx.Item(intJ).Item("aAju")
                Catch ex As Exception
                    decAju = 0
                End Try
                Try
                    decIva = davCdx.Item(intJ).Item("aIva")
                Catch ex As Exception
                    decIva = 0
                End Try
                Try
                    decNet = davCdx.Item(intJ).Item("aNet")
                Catch ex As Exception
                    decNet = 0
                End Try

                davCdx.Item(intJ).Item("aDif") = davCdx.Item(intJ).Item("aNet") - davCdx.Item(intJ).Item("aCto")
                Try
                    decAjuSiva = decAju / (1 + (modIva / 100))
                Catch ex As Exception
                    decAjuSiva = 0
                End Try
                ' Example: aCto 30 and aNet 120 give 25, or 75 when character 167 of modVecCom is
                ' "1". A net of zero or less gives 0, which avoids a division by zero.
                If decNet <= 0 Then
                    decPor = 0
                Else
                    decPor = (decCto / decNet) * 100
                    If Mid(modVecCom, 167, 1) = "1" Then
                        decPor = 100 - decPor
                    Else
                    End If
                End If

                ' aPmn is aPlu as a percent of aMnu: 30 over 120 gives 25. It is 0 when aMnu is 0.
                If decMnu = 0 Then
                    decPmn = 0
                Else
                    decPmn = decPlu / decMnu * 100
                End If

                Try
                    davCdx.Item(intJ).Item("aPor") = decPor
                Catch ex As Exception
                    davCdx.Item(intJ).Item("aPor") = 0
                End Try
                Try
                    davCdx.Item(intJ).Item("aPmn") = decPmn
                Catch ex As Exception
                    davCdx.Item(intJ).Item("aPrm") = 0
                End Try
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Builds the label figures. Each call starts with Calcular_decTotImp, which zeroes decTotIva,
    ''' so the vwVnc tax is added only once even when the toolbar handlers call this again after
    ''' Exhibe_Cdx has already done so.
    ''' </summary>
    Private Sub Exhibe_totales()
        Calcular_decTotImp()
        Leer_Vnc()
        Try
            ' With no vwVnc rows, the SUM is DBNull and cannot convert to Decimal. The Catch then
            ' sets decVnc to 0.
            decVnc = datVnc.Compute("SUM(aImp)", "")
        Catch ex As Exception
            decVnc = 0
        End Try
        ' When modIvi is "1", the vwVnc amount already includes tax. With modIva 16, an amount of
        ' 116 splits into 16 tax and 100 net. Otherwise the tax is added on top, so 100 gives 16
        ' tax and decVnc stays 100.
        If modIvi = "1" Then
            decIvaVnc = decVnc - (decVnc / (1 + (modIva / 100)))
            decVnc = decVnc - decIvaVnc
        Else
            decIvaVnc = decVnc * (modIva / 100)
        End If
        decTotIva = decTotIva + decIvaVnc
        ' Example: net 1000, adjustments 50, tax 176 and decVnc 100 give 1326 gross. decTotCob
        ' gives 1276 because it leaves out the adjustments.
        decVtaBruta = decTotImp + decTotAju + decTotIva + decVnc
        decTotCob = decTotVnc + decTotImp + decTotIva + decVnc
        decTotBruta = decTotCob + decTotAju
        lblPluDif.Text = Format(decTotPluDif, "#,##0")
        lblPlus.Text = Format(decTotPlus, "#,##0")
        lblNeta.Text = Format(decTotImp, "#,##0.00")
        lblIva.Text = Format(decTotIva, "#,##0.00")
        lblCob.Text = Format(decTotCob, "#,##0.00")
        lblAju.Text = Format(decTotAju, "#,##0.00")
        lblBruta.Text = Format(decVtaBruta, "#,##0.00")
        lblTot.Text = davCdx.Count.ToString
        lblCto.Text = Format(decTotCto, "#,##0.0000")
        lblDif.Text = Format(decTotDif, "#,##0.00")
        lblPor.Text = Format(decTotPor, "##0.0")
        lblBruta.Text = Format(decVtaBruta, "#,##0.00")
        lblVnc.Text = Format(decVnc, "#,##0.00")
    End Sub
    ''' <summary>
    ''' Same load pattern as Exhibe_Cdx, but without binding a grid. The query comes from strPlus,
    ''' which must hold a SELECT before the call.
    ''' </summary>
    Private Sub Cargar_plus()
        Try
            dasPlus.Clear()
            cnnBDOpePlus.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlus.Open()
            dapPlus.SelectCommand = New SqlCommand(strPlus, cnnBDOpePlus)
            dasPlus = New DataSet
            dapPlus.Fill(dasPlus, "tabPlus")
            datPlus = dasPlus.Tables("tabPlus")
            If Not dasPlus Is Nothing Then
                davPlus = New DataView
                davPlus = dasPlus.Tables("tabPlus").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPlus.Dispose()
            dasPlus.Dispose()
            cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Loads the vwPos rows into datPos and davPos.
    ''' </summary>
    Private Sub Cargar_Pos()
        Try
            dasPos.Clear()
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            cnnBDOpePos.Open()
            strPos = "SELECT * FROM vwPos "
            dapPos.SelectCommand = New SqlCommand(strPos, cnnBDOpePos)
            dasPos = New DataSet
            dapPos.Fill(dasPos, "tabPos")
            datPos = dasPos.Tables("tabPos")
            If Not dasPos Is Nothing Then
                davPos = New DataView
                davPos = dasPos.Tables("tabPos").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPos.Dispose()
            dasPos.Dispose()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try
    End Sub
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
    ''' <summary>
    ''' Fails when txtDesc is empty or starts with a space, and shows MsgErr(0) beside the box.
    ''' Msg_Error must have run first, which happens in Load.
    ''' </summary>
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
    ''' Builds a SQL literal. Blank text becomes the unquoted word NULL. Other text is trimmed and
    ''' wrapped in quotes with inner quotes doubled, so O'Neil becomes 'O''Neil'. Numbers passed
    ''' here are converted to text first and sent as quoted text such as '12.5'.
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
    ''' Only case 1 stores an answer: the Yes/No result goes into Respuesta for the caller to test.
    ''' Case 2 only informs, and any other value shows nothing.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Select
    End Sub
    ''' <summary>
    ''' Deletes every row of OpeIar2. The statement runs through strDatos in Actualiza_datosOpe.
    ''' Setting the adapter's DeleteCommand does not run it.
    ''' </summary>
    Private Sub Borrar_TabRefTot()
        Try
            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs strDatos on cnnBDOpe without opening it, so the connection must already be open. Only
    ''' Grabar_PluVta calls this, inside the file loop of Calcular_Ventas, which opens cnnBDOpe
    ''' first. On failure the message shows and the loop goes on.
    ''' </summary>
    Private Sub Actualiza_datos2()
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Unlike PreparaStr, this removes quotes instead of escaping them and adds no enclosing
    ''' quotes. O'Neil becomes ONeil, and blank text becomes NULL.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            Return Replace(strValor, "'", "").Trim
        End If
    End Function
    ''' <summary>
    ''' Opens cnnBDOpe itself and closes it in Finally, so it must not be called while cnnBDOpe is
    ''' open. Calcular_Ventas calls Borrar_Ventas before its own Open of cnnBDOpe. Swapping those
    ''' two steps would make this Open fail. The message is taken from the VB Err object, which the
    ''' caught exception fills.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        Try

            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", _
                         MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Recosts each loaded row from its recipe and writes aCto, aDif and aPor into the in-memory
    ''' table behind davCdx, which the grid shows. Nothing here saves them to the database. Both
    ''' connections stay open for the whole loop and are closed after it.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()
        For intI = 0 To davCdx.Count - 1
            Try
                ' Rows are taken from the table by position while the loop limit is the view's
                ' count. The view has no row filter, so the counts match and every row is visited
                ' once, in table order rather than the aTip sort order.
                dr1 = dasCdx.Tables("tabCdx").Rows.Item(intI)
                ' Recipe keys are "5" followed by the PLU, so PLU 00123 gives 500123.
                strClaveRec = "5" & dr1("aPlu")
                decCan = dr1("aCan")
                decVta = dr1("aImp")
                Leer_Rec()
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0
                ' Example: a unit cost of 12.5 and a quantity of 4 give aCto 50. With aNet 200,
                ' that gives aDif 150 and aPor 25.
                Calcular_CostoUnitarioReceta()
                dr1("aCto") = decCtoUni * decCan
                decNet = If(IsDBNull(dr1("aNet")), 0D, dr1("aNet"))
                dr1("aDif") = decNet - (decCtoUni * decCan)
                If decNet <= 0 Then
                    dr1("aPor") = 0
                Else
                    ' Margin and percent use aNet, and the percent becomes 100 minus the value
                    ' when character 167 of modVecCom is "1", as in Calcular_Porcentajes.
                    decPor = (decCtoUni * decCan) / decNet * 100
                    If Mid(modVecCom, 167, 1) = "1" Then
                        decPor = 100 - decPor
                    End If
                    dr1("aPor") = decPor
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            End Try
        Next
        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()
        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()
    End Sub
    ''' <summary>
    ''' Reads the first OpeRec row for strClaveRec on the already open cnnBDOpeRec. Columns 10 to 13
    ''' are taken by position, and each becomes 0 when null or unreadable. bolExisteRec is true only
    ''' when a row was read. The reader is closed in Finally so that the next row's reader can run
    ''' on the same connection.
    ''' </summary>
    Private Sub Leer_Rec()
        Try
            bolExisteRec = False
            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = " & PreparaStr(strClaveRec)
            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)
            darRec = cmdRec.ExecuteReader
            If darRec.HasRows Then
                If darRec.Read Then
                    Try
                        decPmi = darRec.GetDecimal(10)
                    Catch ex As Exception
                        decPmi = 0
                    End Try
                    Try
                        decPreVta = darRec.GetDecimal(11)
                    Catch ex As Exception
                        decPreVta = 0
                    End Try
                    Try
                        decPorCto1 = darRec.GetDecimal(12)
                    Catch ex As Exception
                        decPorCto1 = 0
                    End Try
                    Try
                        decPorCto2 = darRec.GetDecimal(13)
                    Catch ex As Exception
                        decPorCto2 = 0
                    End Try
                    bolExisteRec = True
                Else

                End If
            Else

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            darRec.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Reloads vwVnc into datVnc on every totals pass, so the vwVnc amount always comes from the
    ''' database.
    ''' </summary>
    Private Sub Leer_Vnc()
        Try
            dasVnc.Clear()
            cnnBDOpeVnc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeVnc.Open()
            strVnc = "SELECT * FROM vwVnc"
            dapVnc.SelectCommand = New SqlCommand(strVnc, cnnBDOpeVnc)
            dasVnc = New DataSet
            dapVnc.Fill(dasVnc, "tabVnc")
            datVnc = dasVnc.Tables("tabVnc")
            If Not dasVnc Is Nothing Then
                davVnc = New DataView
                davVnc = dasVnc.Tables("tabVnc").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapVnc.Dispose()
            dasVnc.Dispose()
            cnnBDOpeVnc.Close()
            cnnBDOpeVnc.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Adds up one recipe's ingredient costs from vwCdx into buckets chosen by the first character
    ''' of aIns: 0, 1 and 4 go to materials (decCtoMap), 2 to decCtoMao, and 3 to decCtoEqu. Other
    ''' digits are not counted. Text that is not a digit gives 0 from Val and lands in the first
    ''' bucket. When the recipe has no ingredients, decCtoUni stays 0 because the caller zeroes it
    ''' first.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()
        Try
            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveRec)
            dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            dasCdxPru = New DataSet
            dapCdxPru.Fill(dasCdxPru, "tabCdxPru")
            datCdxPru = dasCdxPru.Tables("tabCdxPru")
            If Not dasCdxPru Is Nothing Then
                davCdxPru = New DataView
                davCdxPru = dasCdxPru.Tables("tabCdxPru").DefaultView
                decCtoRec = 0
                For intJ = 0 To davCdxPru.Count - 1
                    Try
                        dr2 = dasCdxPru.Tables("tabCdxPru").Rows.Item(intJ)
                        Try
                            ' aPde is a percent surcharge on the volume: 10 turns 0.5 into 0.55.
                            ' An unreadable aPde counts as 0.
                            decPde = dr2("aPde")
                        Catch ex As Exception
                            decPde = 0
                        End Try
                        ' Ingredients whose key starts with "4" get their unit cost from
                        ' claseCostoBasico, divided by the OpeBas factor. Example: aVol 0.5, aPde
                        ' 10, basic cost 80 and factor 2 give 0.5 × 1.1 × 40 = 22. A factor of 0
                        ' makes the division throw, and the Catch below shows the error and skips
                        ' that ingredient.
                        If Mid(dr2("aIns"), 1, 1) = "4" Then
                            strClaveBas = dr2("aIns")
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            ' The factor is set to 1 before the lookup, so a missing OpeBas row
                            ' divides by 1.
                            decFr = 1
                            Leer_decFr()
                            decCto = dr2("aVol") * (1 + (decPde / 100)) * (decCtoBas / decFr)
                            Select Case Val(Mid(dr2("aIns"), 1, 1))
                                Case 0, 1, 4
                                    decCtoMap = decCtoMap + decCto
                                Case 2
                                    decCtoMao = decCtoMao + decCto
                                Case 3
                                    decCtoEqu = decCtoEqu + decCto
                            End Select
                        Else
                            Try
                                ' Other ingredients use aPan as their unit price: aVol 2, aPde 0
                                ' and aPan 15 give 30. Any error here is dropped silently, and
                                ' that ingredient adds nothing.
                                decCto = dr2("aVol") * (1 + (decPde / 100)) * dr2("aPan")
                                Select Case Val(Mid(dr2("aIns"), 1, 1))
                                    Case 0, 1, 4
                                        decCtoMap = decCtoMap + decCto
                                    Case 2
                                        decCtoMao = decCtoMao + decCto
                                    Case 3
                                        decCtoEqu = decCtoEqu + decCto
                                End Select
                            Catch ex As Exception

                            End Try
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message.ToString)
                    End Try
                Next
                ' Example: materials 40, decCtoMao 20, equipment 5, decPmi 10, modDecUsoHer 5 and
                ' modDecInd 8 add 2, 1 and 3.2 on top, for a unit cost of 71.2.
                decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                decmanInt = decCtoMao * (decPmi / 100)
                decUsoHer = decCtoMao * (modDecUsoHer / 100)
                decCtoInd = decCtoMap * (modDecInd / 100)
                decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decmanInt + decUsoHer + decCtoInd
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Opens cnnBDOpe once for each "4" ingredient and reads column 9 of the OpeBas row for
    ''' strClaveBas as the factor. An unreadable value gives 1, and a missing row leaves the 1 set
    ''' by the caller. The connection is closed and disposed each time.
    ''' </summary>
    Private Sub Leer_decFr()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = " & PreparaStr(strClaveBas)
            cmdBas = New SqlCommand(strBas, cnnBDOpe)
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpe)
            darBas = cmdBas.ExecuteReader
            If darBas.HasRows Then
                If darBas.Read Then
                    Try
                        decFr = darBas.GetDecimal(9)
                    Catch ex As Exception
                        decFr = 1
                    End Try
                Else

                End If
            Else

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Reads the warehouse number for strClave from column 3 of OpeIar, using the open cnnBDOpeIar.
    ''' It falls back to "001" when there is no row or the value is unreadable.
    ''' </summary>
    Private Sub Leer_TabRef()
        Try
            strNumAlm = "001"
            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = " & PreparaStr(strClave)
            cmdIar = New SqlCommand(strIar, cnnBDOpeIar)
            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpeIar)
            darIar = cmdIar.ExecuteReader
            If darIar.HasRows Then
                If darIar.Read Then
                    Try
                        strNumAlm = darIar.GetString(3)
                    Catch ex As Exception
                        strNumAlm = "001"
                    End Try
                    bolExisteIar = True
                Else

                End If
            Else

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()
        End Try
    End Sub
    Private Sub Calcular_Ventas()
        ' OpeVta is emptied once the file is open, so each run rebuilds it from the file alone.
        ' Running the calculation twice does not double the figures.
        Calcular_registrosOrder1()
        Try
            ' The file path below is absolute, so the ChDir does not affect which file is opened.
            ChDir(strPathOrder)
            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input)
            Borrar_Ventas()
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()

            intI = 0
            decTotVta = 0
            decTotPlu = 0
            ' A line counts only when character 9 is "1", character 30 is not "V" and character 31
            ' is not "9". Characters 31 to 35 are the PLU.
            Do While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                If Mid(strLinea, 9, 1) = "1" Then
                    If Mid(strLinea, 30, 1) <> "V" Then
                        If Mid(strLinea, 31, 1) <> "9" Then
                            strNumPlu = Mid(strLinea, 31, 5)
                            Try
                                Try
                                    ' Mid returns an empty string for a short line instead of
                                    ' throwing. The range check below then turns that into "1", as
                                    ' it does with any character outside "1" to "9".
                                    strLocal = Mid(strLinea, 111, 1)
                                Catch ex As Exception
                                    strLocal = "1"
                                End Try
                                If strLocal < "1" Or strLocal > "9" Then
                                    strLocal = "1"
                                End If
                                Try
                                    strTPos = Mid(strLinea, 17, 2)
                                Catch ex As Exception
                                    strTPos = "1"
                                End Try
                                ' Text comparison, so "10", a blank or "" all fall outside "01" to
                                ' "09" and become "05".
                                If strTPos < "01" Or strTPos > "09" Then
                                    strTPos = "05"
                                End If
                                ' When character 66 is a decimal point, the quantity is in
                                ' characters 61 to 68: "    2.50" gives 2.5. Otherwise it is the
                                ' single digit in character 29. Val skips spaces and stops at the
                                ' first character that is not numeric.
                                If Mid(strLinea, 66, 1) = "." Then
                                    Try
                                        decSubPlu = Val(Mid(strLinea, 61, 8))
                                    Catch ex As Exception
                                        decSubPlu = 0
                                    End Try
                                Else
                                    Try
                                        decSubPlu = Val(Mid(strLinea, 29, 1))
                                    Catch ex As Exception
                                        decSubPlu = 0
                                    End Try
                                End If
                                decSubVta = Val(Mid(strLinea, 70, 8))
                                ' A line with "m" in character 80 is recorded only when character
                                ' 45 is also "m". Every other line is recorded.
                                If Mid(strLinea, 80, 1) = "m" Then
                                    If Mid(strLinea, 45, 1) = "m" Then
                                        Crear_PluVta()
                                    End If
                                Else
                                    Crear_PluVta()
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If
            Loop
        Catch ex As Exception
            ' Also catches the case where the file cannot be opened. Finally still closes the file
            ' number and all three connections.
            MessageBox.Show(ex.Message)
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
    ''' <summary>
    ''' The key joins the two-character terminal and the five-character PLU, so "05" and "00123"
    ''' give "0500123". The totals are zeroed before Leer_PluVta so that a key with no OpeVta row
    ''' starts from zero rather than the previous key's figures. Example: a stored 3 and 45.00 plus
    ''' a line of 2 and 30.00 become 5 and 75.00.
    ''' </summary>
    Private Sub Crear_PluVta()
        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        Leer_TabRef()
        decTotPlu = 0
        decTotVta = 0

        Leer_PluVta()
        decTotPlu = decTotPlu + decSubPlu
        decTotVta = decTotVta + decSubVta
        Grabar_PluVta()
    End Sub
    ''' <summary>
    ''' Deletes every OpeVta row. It opens and closes cnnBDOpe through Actualiza_datosOpe.
    ''' </summary>
    Private Sub Borrar_Ventas()
        Try
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Counts the order file's lines into intReg and intMax. It takes characters 41 to 46 of the
    ''' first line as the sales date, in month, day, two-digit year order. A missing file is ignored
    ''' and leaves the count at 0 and the date text empty. Today is used only when DateSerial
    ''' throws.
    ''' </summary>
    Private Sub Calcular_registrosOrder1()
        intReg = 0
        strFecVta = ""
        Try
            FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input)
            Do While Not EOF(1)
                strLinea = LineInput(1)
                If intReg = 0 Then
                    strFecVta = Mid(strLinea, 41, 6)
                End If
                intReg = intReg + 1
            Loop
        Catch Exc As Exception
        Finally
            FileClose(1)
        End Try
        intMax = intReg
        Try
            datFecVta = DateSerial(CInt(Val(Mid(strFecVta, 5, 2))), CInt(Val(Mid(strFecVta, 1, 2))), CInt(Val(Mid(strFecVta, 3, 2))))
        Catch ex As Exception
            datFecVta = Today
        End Try
    End Sub
    ''' <summary>
    ''' Reads the current quantity and amount for strCve from columns 5 and 6 of OpeVta, on the open
    ''' cnnBDOpePlu. bolExistePlu decides update or insert in Grabar_PluVta. A failed query leaves
    ''' it False, which leads to an insert.
    ''' </summary>
    Private Sub Leer_PluVta()
        Try
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = " & PreparaStr(strCve)
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader
            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        decTotPlu = darPlu.GetDecimal(5)
                    Catch ex As Exception
                        decTotPlu = 0
                    End Try
                    Try
                        decTotVta = darPlu.GetDecimal(6)
                    Catch ex As Exception
                        decTotVta = 0
                    End Try
                    bolExistePlu = True
                Else

                End If
            Else

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Because OpeVta is emptied at the start, the first line for a key inserts a row and later
    ''' lines for that key update it. The INSERT has no column list, so its eight values must follow
    ''' OpeVta's column order: key, terminal, PLU, local, warehouse, quantity, amount, modNumLoc.
    ''' </summary>
    Private Sub Grabar_PluVta()
        Try
            If bolExistePlu Then
                strCdc = _
                        "UPDATE OpeVta SET OpeVta_Can = " & PreparaStr(decTotPlu) & _
                        " ,OpeVta_Imp = " & PreparaStr(decTotVta) & _
                        " WHERE OpeVta_Cve = " & PreparaStr(strCve)
                dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2()
            Else
                strCdc = _
                      "INSERT INTO OpeVta VALUES (" & _
                      PreparaStr(strCve) & "," & _
                      PreparaStr(strTPos) & "," & _
                      PreparaStr(strNumPlu) & "," & _
                      PreparaStr(strLocal) & "," & _
                      PreparaStr(strNumAlm) & "," & _
                      PreparaStr(decTotPlu) & "," & _
                      PreparaStr(decTotVta) & "," & _
                      PreparaStr(modNumLoc) & ")"
                dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Reads the sales date from column 68 of OpePrm row "0001". Today is used when the row is
    ''' missing, the value is unreadable or the query fails.
    ''' </summary>
    Private Sub Leer_FechaVta2()
        Try
            datFecVta = Today.Date
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader
            If darOpe.HasRows Then
                If darOpe.Read Then
                    Try
                        datFecVta = darOpe.GetDateTime(68)
                    Catch ex As Exception
                        datFecVta = Today.Date
                    End Try
                Else

                End If
            Else

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    Private Sub chkRep1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRep1.CheckedChanged
        ' The two report checkboxes exclude each other, but both may be left unchecked, which
        ' selects report 8 when printing.
        If chkRep1.Checked = True Then
            chkRep2.Checked = False
        End If
    End Sub
    Private Sub chkRep2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRep2.CheckedChanged
        If chkRep2.Checked = True Then
            chkRep1.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Used when the form is opened with mMet 1 and always prints report 8. Totals and the live
    ''' view go to the report through module variables. modAju receives the formatted label text
    ''' rather than the number. The activity is logged after the modal dialog closes.
    ''' </summary>
    Private Sub Imprimir_Reporte()
        Cursor.Current = Cursors.WaitCursor
        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        modRep = 8
        modFiltros = modFiltros & "   - POR CLASIFICACION"
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modPorc = decTotPor
        modAju = lblAju.Text
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc
        modDataView = davCdx
        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If

        Dim frmDialog As New frmIar_ImpReportes()
        frmDialog.ShowDialog()
        'Registrar actividad
        strTipo = "R"
        strActividad = "Reporte: Analisis de la venta por clasificación."
        Registra_seguridad()
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Reloads and re-sorts the stored figures without reading the order file or recosting.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        strCdx = "SELECT * FROM vwVtaTip "
        Exhibe_Cdx()
        davCdx.Sort = "aTip"
        Exhibe_totales()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' The order matters. The file rebuilds OpeVta, the view is reloaded, and then the rows are
    ''' recosted. Exhibe_Cdx totals the rows before costing, so the final Exhibe_totales is what
    ''' puts the new aCto values into the cost, margin and percent labels.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        Calcular_Ventas()
        strCdx = "SELECT * FROM vwVtaTip "
        Exhibe_Cdx()
        davCdx.Sort = "aTip"
        Calcular_CostoDeVenta()
        Exhibe_totales()
    End Sub

    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        Cursor.Current = Cursors.WaitCursor
        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        ' When both boxes could be checked, chkRep2 would win. Report 18 is the consolidated one,
        ' report 17 the adjustment analysis, and report 8 the default.
        If chkRep2.Checked Then
            modRep = 18
            modFiltros = modFiltros & "   - POR CLASIFICACION - CONSOLIDADO"
        ElseIf chkRep1.Checked Then
            modRep = 17
            modFiltros = modFiltros & "   - POR CLASIFICACION - ANALISIS DE AJUSTES"
        Else
            modRep = 8
            modFiltros = modFiltros & "   - POR CLASIFICACION"
        End If
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modPorc = decTotPor
        modAju = lblAju.Text
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc
        ' The report gets davCdx itself, so it shows the costs written in memory by
        ' Calcular_CostoDeVenta.
        modDataView = davCdx
        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If

        Dim frmDialog As New frmIar_ImpReportes()
        frmDialog.ShowDialog()
        'Registrar actividad
        strTipo = "R"
        strActividad = "Reporte: Analisis de la venta por clasificación."
        Registra_seguridad()
        Cursor.Current = Cursors.Default
    End Sub
End Class
End Namespace
