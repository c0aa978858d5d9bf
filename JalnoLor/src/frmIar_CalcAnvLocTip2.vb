' Shows the rows of vwVtaLocTip in grdCdx with per-row difference and percentage columns, and
' fills a set of labels with totals that include an amount from vwVnc with its IVA split out. The
' Calcular button first rebuilds OpeVta from the fixed-width file Order1.que under TrfIar: it
' empties the table, filters each line, and updates or inserts one row per key. It then reloads
' the grid and recomputes each row's cost from recipe tables. Printing hands totals and the view
' to frmIar_ImpReportes through module-level variables. Methods share class-level fields such as
' counters, keys and running totals, so the order of calls decides which values each one sees.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.SqlClient
Imports System.IO.StreamReader

Namespace JalnoLor
Public Class frmIar_CalcAnvLocTip2
    Dim claExhibeLogo As New claseExhibeLogo

    ''' <summary>
    ''' Each name declared here gets its own SqlConnection. Every method that uses one sets
    ''' modstrcnnBDOpe on it, opens it, and closes it again itself.
    ''' </summary>
    Dim cnnBDOpe, cnnBDOpePos, cnnBDOpeLoc, cnnBDOpePlu, cnnBDOpeVnc, cnnBDOpeRec, cnnBDOpeBas, _
     cnnBDOpePlus, cnnBDOpeAlm, cnnBDOpeIar, cnnBDOpeCdx, cnnBDOpeCdc, cnnBDOpeCdxPru As New SqlConnection

    Dim dapPos As New SqlDataAdapter
    Dim cmdPos As New  SqlCommand
    Dim darPos As SqlDataReader
    Dim dasPos As New DataSet
    Dim strPos As String
    Dim davPos As New DataView
    Dim datPos As New DataTable

    Dim dapLoc As New SqlDataAdapter
    Dim cmdLoc As New  SqlCommand
    Dim darLoc As SqlDataReader
    Dim dasLoc As New DataSet
    Dim strLoc As String
    Dim davLoc As New DataView
    Dim datLoc As New DataTable

    Dim dapCdc As New SqlDataAdapter
    Dim cmdCdc As New  SqlCommand
    Dim darCdc As SqlDataReader
    Dim dasCdc As New DataSet
    Dim strCdc As String
    Dim davCdc As New DataView
    Dim datCdc As New DataTable

    Dim dapRec As New SqlDataAdapter
    Dim dasRec As New DataSet
    Dim cmdRec As New  SqlCommand
    Dim strRec As String
    Dim davRec As New DataView
    Dim datRec As New DataTable
    Dim darRec As SqlDataReader

    Dim dapVnc As New SqlDataAdapter
    Dim dasVnc As New DataSet
    Dim cmdVnc As New  SqlCommand
    Dim strVnc As String
    Dim davVnc As New DataView
    Dim datVnc As New DataTable
    Dim darVnc As SqlDataReader

    Dim dapBas As New SqlDataAdapter
    Dim dasBas As New DataSet
    Dim cmdBas As New  SqlCommand
    Dim darBas As SqlDataReader
    Dim strBas As String
    Dim davBas As New DataView
    Dim datBas As New DataTable

    Dim dapPlu As New SqlDataAdapter
    Dim cmdPlu As New  SqlCommand
    Dim darPlu As SqlDataReader
    Dim dasPlu As New DataSet
    Dim strPlu As String
    Dim davPlu As New DataView
    Dim datPlu As New DataTable

    Dim dapPlus As New SqlDataAdapter
    Dim cmdPlus As New  SqlCommand
    Dim darPlus As SqlDataReader
    Dim dasPlus As New DataSet
    Dim strPlus As String
    Dim davPlus As New DataView
    Dim datPlus As New DataTable

    Dim dapAlm As New SqlDataAdapter
    Dim cmdAlm As New  SqlCommand
    Dim darAlm As SqlDataReader
    Dim dasAlm As New DataSet
    Dim strAlm As String
    Dim davAlm As New DataView
    Dim datAlm As New DataTable

    Dim dapIar As New SqlDataAdapter
    Dim cmdIar As New  SqlCommand
    Dim darIar As SqlDataReader
    Dim dasIar As New DataSet
    Dim strIar As String
    Dim davIar As New DataView
    Dim datIar As New DataTable

    ''' <summary>
    ''' Holds the grid's data: tabCdx filled from strCdx, and davCdx, which is its DefaultView and
    ''' the source bound to grdCdx.
    ''' </summary>
    Dim dapCdx As New SqlDataAdapter
    Dim cmdCdx As New  SqlCommand
    Dim darCdx As SqlDataReader
    Dim dasCdx As New DataSet
    Dim strCdx As String
    Dim davCdx As New DataView
    Dim datCdx As New DataTable

    ''' <summary>
    ''' Holds the ingredient rows of one recipe, reloaded by Calcular_CostoUnitarioReceta for each
    ''' grid row.
    ''' </summary>
    Dim dapCdxPru As New SqlDataAdapter
    Dim cmdCdxPru As New  SqlCommand
    Dim darCdxPru As SqlDataReader
    Dim dasCdxPru As New DataSet
    Dim strCdxPru As String
    Dim davCdxPru As New DataView
    Dim datCdxPru As New DataTable

    Dim dapOpe As New SqlDataAdapter
    Dim dasOpe As New DataSet
    Dim darOpe As SqlDataReader
    Dim cmdOpe As New  SqlCommand
    Dim davOpe As New DataView
    Dim strOpe, strDatos As String

    Dim cmdDatos As New  SqlCommand

    Dim frmConPos As New frmIar_ConsultarTerminalesPos
    Dim frmConPlu As New frmIar_ConsultaPlus
    Dim frmConLoc As New frmIar_ConsultarLocs
    Dim frmConAlm As New frmIar_ConsultaAlmacen
    Dim frmCalculando As New frmIar_Calculando
    Dim claCtoBas As New claseCostoBasico
    Dim frmMsgRec As New frmIar_MsgRecVer
    Dim frmMsgTabRef As New frmIar_MsgTabRef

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
    ''' Has eleven slots; Msg_Error fills indexes 0 to 7.
    ''' </summary>
    Dim MsgErr(10) As String
    Dim intI As Integer
    Dim intJ As Integer
    Dim intCve As Integer
    ''' <summary>
    ''' Built from the first two characters of the current directory plus "\TrfIar". Running from a
    ''' C: path gives "C:\TrfIar". It is computed once, when the form is created.
    ''' </summary>
    Dim strPathOrder As String = Mid(CurDir, 1, 2) & "\" & "TrfIar"
    Dim strOrder1 As String = "Order1.que"
    Dim bolExistePosb As Boolean
    Dim strPluToCsv As String = "PLUtoCSV.csv"
    Dim proLoc As New Process
    Dim strLinea As String
    Dim strNumPlu, strNomPlu, strNcoPlu As String
    Dim decPr1Plu, decPr2Plu, decPr3Plu As Decimal
    Dim intK, intLinea, intReg, intMax As Integer
    Dim strPF As String
    Dim strPathWget As String
    Dim str1, str2 As String
    Dim strPathCalc As String
    Dim strDirSie As String = "\" & "Sistemas SIERRA"
    Dim strFue As String
    Dim strDes As String
    Dim strPathPos As String = "\" & "Pos"
    Dim strClaveRec, strClaveBas, strFiltro As String
    Dim strFilPos, strFilPlu, strFilAlm, strFilLoc As String
    Dim decPmi, decPreVta, decPorCto1, decPorCto2 As Decimal
    Dim decCtoMap As Decimal
    Dim decCtoMao As Decimal
    Dim decCtoEqu As Decimal
    Dim decCtoDir As Decimal
    Dim decmanInt As Decimal
    Dim decUsoHer As Decimal
    Dim decCtoInd As Decimal
    Dim decCtoUni As Decimal
    Dim decCtoRec, decPde, decCto, decCtoBas, decFr As Decimal
    Dim intRec As Integer
    Dim bolExisteRec As Boolean
    Dim strClavePos, strTPos, strCve, strNumAlm, strFecVta As String
    Dim strFechag As String
    Dim strTip As String
    Dim strPrm As String
    ''' <summary>
    ''' Key of the OpePrm row that Leer_FechaVta2 reads the sale date from.
    ''' </summary>
    Dim strClavePrm As String = "0001"
    Dim datFecVta As Date
    Dim intLoc, intHor As Integer
    Dim decSubPlu, decTotPlu, decSubVta, decTotVta, decSubImp, decTotImp, decTotPlus, decPlus As Decimal
    Dim decDif, decPor, decCan, decVta, decTotCto, decTotDif, decTotPor, decPluDif, decTotPluDif As Decimal
    Dim decAju, decTotAju, decTotIva, decVtaBruta, decAjuSiva, decTotCob, decTotVnc, decTotBruta, decNet As Decimal
    Dim decMnu As Decimal
    Dim decPlu As Decimal
    Dim decPmn As Decimal
    Dim decIva, decVnc, decIvaVnc As Decimal
    Dim claRegSeg As New claseRegistraSeguridad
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

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' mMet 0 opens the form for interactive use. mMet 1 loads the data, prints, and closes the
    ''' form before the resize and logo steps run.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        modClavePos = ""
        strPos = ""
        Msg_Error()
        Select Case mMet
            Case 0
                'Verificar si existe el directorio TrfIar\Pos-b
                If (Mid(modVecCom, 137, 1) <> "1") Then
                    If Dir(strPathOrder & "\" & "POS-B") = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." & Chr(13) & Chr(13) & "Instale la Venta.", "Venta, no instalada", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bolExistePosb = False
                    Else
                        bolExistePosb = True
                    End If
                Else
                    bolExistePosb = True
                End If

            Case 1 'Impresión automática
                bolExistePosb = True
        End Select
        ' With modStaRep at 1 the Calcular button is hidden, so OpeVta cannot be rebuilt from this
        ' form.
        If modStaRep = 1 Then
            CalcularToolStripButton.Visible = False
        End If
        ' The date must be read before the caption and strFechag use it; the "yyyyMMdd" format
        ' gives eight digits, year first.
        Leer_FechaVta2()
        grdCdx.CaptionText = "ANALISIS  DE  LA  VENTA  POR  LOCALIZACION,    DEL  DIA  " & datFecVta.ToShortDateString
        lblFecVta.Text = datFecVta.ToShortDateString
        strFechag = Format(datFecVta.Date, "yyyyMMdd")
        strCdx = "SELECT * FROM vwVtaLocTip "
        Exhibe_Cdx()
        ' Sort is set after Exhibe_Cdx because that method replaces davCdx with a fresh
        ' DefaultView, which carries no sort.
        davCdx.Sort = "aLoc, aTip"
        Exhibe_totales()
        Select Case mMet
            Case 0
            Case 1
                Imprimir_reporte()
                Me.Close()
        End Select
        Dim LResize As New claseResizeForm
        LResize.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdCdx
        LResize.ResizeGrid()
        Me.CenterToScreen()
        Dim CLogo As New claseLogoSierra
        CLogo.clase_ExhibeLogo()
        ' A missing logo image or icon is ignored so the form still opens.
        Try
            PicLogo.Image = CLogo.clase_picLogo1c
        Catch exc As Exception
        End Try
        Try
            Me.Icon = CLogo.clase_icon
        Catch exc As Exception
        End Try

        Exit Sub
    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub
    ''' <summary>
    ''' Runs inside Exhibe_Cdx before callers set Sort, so rewriting aTip does not reorder the view
    ''' during the loop. The later sort on "aLoc, aTip" then places these rows in the tip-3 group.
    ''' </summary>
    Private Sub Asignar_Upc()
        For intI = 0 To davCdx.Count - 1
            If davCdx(intI)("aUpc") = "1" Then
                davCdx(intI)("aTip") = "3"
                davCdx(intI)("aDti") = "Tienda"
            End If
        Next

    End Sub
    ''' <summary>
    ''' Rebinds the grid and refreshes the totals only when the grid has a current row.
    ''' </summary>
    Private Sub Procesa_grid()
        grdCdx.DataSource = davCdx
        If grdCdx.CurrentRowIndex <> -1 Then
            Exhibe_totales()
        End If
    End Sub

    ''' <summary>
    ''' Sums aNet, aAjuTot, aIva, aCto, aCan and aPlu over every view row. It reaches each row by
    ''' moving the grid's current row, so the selection ends on the last row. Example: net 200 and
    ''' cost 50 give a difference of 150 and a percentage of 25, or 75 when character 167 of
    ''' modVecCom is "1".
    ''' </summary>
    Private Sub Calcular_decTotImp()

        intReg = CInt(davCdx.Count.ToString)
        decSubImp = 0
        decTotImp = 0
        decTotCto = 0
        decTotPlus = 0
        decTotPluDif = 0
        decTotAju = 0
        decTotIva = 0
        If davCdx.Count > 0 Then
            For intI = 1 To intReg
                ' The grid is bound to davCdx, so the current row index is also the view index
                ' read on the following lines.
                grdCdx.CurrentRowIndex = (intI - 1)
                decSubImp = davCdx(grdCdx.CurrentRowIndex)("aNet")
                decAju = davCdx(grdCdx.CurrentRowIndex)("aAjuTot")
                decIva = davCdx(grdCdx.CurrentRowIndex)("aIva")
                decCto = davCdx(grdCdx.CurrentRowIndex)("aCto")
                decPlus = davCdx(grdCdx.CurrentRowIndex)("aCan")
                decPluDif = davCdx(grdCdx.CurrentRowIndex)("aPlu")
                decTotImp = decTotImp + decSubImp
                decTotAju = decTotAju + decAju
                decTotIva = decTotIva + decIva
                decTotCto = decTotCto + decCto
                decTotPlus = decTotPlus + decPlus
                decTotPluDif = decTotPluDif + decPluDif
            Next
        End If
        decTotDif = (decTotImp - decTotCto)
        ' A zero net total gives 0% instead of dividing by zero.
        If decTotImp = 0 Then
            decTotPor = 0
        Else
            decTotPor = ((decTotCto / decTotImp) * 100)
            If Mid(modVecCom, 167, 1) = "1" Then
                decTotPor = 100 - decTotPor
            End If
        End If


    End Sub

    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click


        ' Highlights the whole current row; CurrentRowIndex is -1 when the grid is empty.
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If
    End Sub

    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick

        ' Hands the chosen row's aPos and aPlu to the caller through module variables. Load clears
        ' modClavePos, so closing the form any other way leaves it empty.
        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If

    End Sub
    Private Sub Asigna_campos()

        modClavePos = davCdx(grdCdx.CurrentRowIndex)("aPos").ToString.Trim
        modClavePlu = davCdx(grdCdx.CurrentRowIndex)("aPlu").ToString.Trim

    End Sub

    ''' <summary>
    ''' Runs strCdx into tabCdx and binds its view to the grid. If the query fails, the error is
    ''' shown and davCdx keeps its previous view. Afterwards it enables printing only when there are
    ''' rows, fills the per-row computed columns, then retags the flagged rows; that order lets
    ''' Asignar_Upc run on rows that already have their percentages.
    ''' </summary>
    Private Sub Exhibe_Cdx()

        Try
            dasCdx.Clear()
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()
            dapCdx.SelectCommand = New SqlCommand(strCdx, cnnBDOpeCdx)
            'Generar dataset.
            dasCdx = New DataSet
            dapCdx.Fill(dasCdx, "tabCdx")
            datCdx = dasCdx.Tables("tabCdx")

            If Not dasCdx Is Nothing Then

                davCdx = New DataView
                davCdx = dasCdx.Tables("tabCdx").DefaultView
                grdCdx.DataSource = davCdx

            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' The adapter and dataset are disposed and the connection closed whether or not the
            ' fill succeeded. The bound view and its table stay usable by the grid.
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try
        If davCdx.Count > 0 Then
            ImprimirToolStripButton1.Enabled = True
        Else
            ImprimirToolStripButton1.Enabled = False
        End If
        Calcular_Porcentajes()

        'Activas upcs no rayados a tienda (3)
        Asignar_Upc()
    End Sub

    ''' <summary>
    ''' Reads each row's numeric columns, using 0 whenever a value cannot be converted (for example
    ''' a null). It then writes aDif, aPor and aPmn back into the row. An exception outside the
    ''' inner Try blocks shows its message and ends work on that row only.
    ''' </summary>
    Private Sub Calcular_Porcentajes()
        For intJ = 0 To davCdx.Count - 1
            Try
                Try
                    decVta = davCdx(intJ)("aImp")
                Catch exc As Exception
                    decVta = 0
                End Try
                Try
                    decCto = davCdx(intJ)("aCto")
                Catch exc As Exception
                    decCto = 0
                End Try
                Try
                    decMnu = davCdx(intJ)("aMnu")
                Catch exc As Exception
                    decMnu = 0
                End Try
                Try
                    decPlu = davCdx(intJ)("aPlu")
                Catch exc As Exception
                    decPlu = 0
                End Try
                Try
                    decAju = davCdx(intJ)("aAju")
                Catch exc As Exception
                    decAju = 0
                End Try

                Try
                    decIva = davCdx(intJ)("aIva")
                Catch exc As Exception
                    decIva = 0
                End Try

                Try
                    decNet = davCdx(intJ)("aNet")
                Catch exc As Exception
                    decNet = 0
                End Try

                ' This uses the row values directly, not the fallbacks, so a null aNet or aCto
                ' raises to the outer Catch.
                davCdx(intJ)("aDif") = davCdx(intJ)("aNet") - davCdx(intJ)("aCto")
                Try
                    ' Removes IVA from the adjustment: an adjustment of 116 with modIva 16 gives
                    ' 100.
                    decAjuSiva = decAju / (1 + (modIva / 100))
                Catch exc As Exception
                    decAjuSiva = 0
                End Try
                ' A net of zero or less gives 0%. Example: net 80 and cost 20 give 25, or 75 when
                ' character 167 of modVecCom is "1".
                If decNet <= 0 Then
                    decPor = 0
                Else
                    If decNet = 0 Then
                        decPor = 0
                    Else
                        decPor = ((decCto / decNet) * 100)
                        If Mid(modVecCom, 167, 1) = "1" Then
                            decPor = 100 - decPor
                        End If
                    End If
                End If
                ' aPmn is aPlu as a percentage of aMnu; 3 of 12 gives 25, and a zero aMnu gives 0.
                If decMnu = 0 Then
                    decPmn = 0
                Else
                    decPmn = ((decPlu / decMnu) * 100)
                End If
                Try
                    davCdx(intJ)("aPor") = decPor
                Catch exc As Exception
                    davCdx(intJ)("aPor") = 0
                End Try
                Try
                    davCdx(intJ)("aPmn") = decPmn
                Catch exc As Exception
                    davCdx(intJ)("aPrm") = 0
                End Try

            Catch excep As Exception
                MessageBox.Show(excep.Message.ToString)
            End Try
        Next


    End Sub

    ''' <summary>
    ''' Builds the grid totals first, then adds the vwVnc amount and its IVA, and writes every
    ''' label. It must run before printing, because the print code parses lblAju back into a number.
    ''' </summary>
    Private Sub Exhibe_totales()

        Calcular_decTotImp()

        Leer_Vnc()
        Try
            ' On an empty table, SUM yields DBNull, which cannot convert to Decimal; the Catch
            ' then treats it as 0.
            decVnc = datVnc.Compute("SUM(aImp)", "")
        Catch exc As System.Exception
            decVnc = 0
        End Try

        ' When modIvi is "1" the amount already includes IVA and is split. For example, 116 at 16%
        ' becomes 100 plus 16 IVA. Otherwise IVA is added on top, so 100 gives 16.
        If modIvi = "1" Then
            decIvaVnc = decVnc - (decVnc / (1 + (modIva / 100)))
            decVnc = decVnc - decIvaVnc
        Else
            decIvaVnc = (decVnc * (modIva / 100))
        End If
        decTotIva = decTotIva + decIvaVnc
        ' Gross sale is net plus adjustments plus all IVA plus the vwVnc amount. decTotBruta adds
        ' the adjustments to decTotCob.
        decVtaBruta = decTotImp + decTotAju + decTotIva + decVnc
        decTotCob = decTotVnc + decTotImp + decTotIva + decVnc
        decTotBruta = decTotCob + decTotAju
        lblPlus.Text = Format(decTotPlus, "#,##0")
        lblNeta.Text = Format(decTotImp, "#,##0.00")
        lblIva.Text = Format(decTotIva, "#,##0.00")
        lblCob.Text = Format(decTotCob, "#,##0.00")
        lblAju.Text = Format(decTotAju, "#,##0.00")
        lblBruta.Text = Format(decVtaBruta, "#,##0.00")
        lblTot.Text = davCdx.Count.ToString
        ' Cost is shown with four decimals; the percentage is shown with one.
        lblCto.Text = Format(decTotCto, "#,##0.0000")
        lblDif.Text = Format(decTotDif, "#,##0.00")
        lblPor.Text = Format(decTotPor, "##0.0")
        lblBruta.Text = Format(decVtaBruta, "#,##0.00")
        lblVnc.Text = Format(decVnc, "#,##0.00")

    End Sub

    ''' <summary>
    ''' Runs whatever query strPlus holds into tabPlus and exposes it as davPlus, on its own
    ''' connection.
    ''' </summary>
    Private Sub Cargar_plus()
        Try
            dasPlus.Clear()
            cnnBDOpePlus.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlus.Open()
            dapPlus.SelectCommand = New SqlCommand(strPlus, cnnBDOpePlus)
            'Generar dataset.
            dasPlus = New DataSet
            dapPlus.Fill(dasPlus, "tabPlus")
            datPlus = dasPlus.Tables("tabPlus")

            If Not dasPlus Is Nothing Then

                davPlus = New DataView
                davPlus = dasPlus.Tables("tabPlus").DefaultView
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            dapPlus.Dispose()
            dasPlus.Dispose()
            cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Loads all of vwPos into tabPos and davPos, using a connection it opens and closes itself.
    ''' </summary>
    Private Sub Cargar_Pos()
        Try
            dasPos.Clear()
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            cnnBDOpePos.Open()
            strPos = "SELECT * FROM vwPos "
            dapPos.SelectCommand = New SqlCommand(strPos, cnnBDOpePos)
            'Generar dataset.
            dasPos = New DataSet
            dapPos.Fill(dasPos, "tabPos")
            datPos = dasPos.Tables("tabPos")

            If Not dasPos Is Nothing Then

                davPos = New DataView
                davPos = dasPos.Tables("tabPos").DefaultView
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            dapPos.Dispose()
            dasPos.Dispose()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Fills the validation texts; ValidaDesc uses slot 0.
    ''' </summary>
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
    ''' Returns True only when txtDesc is non-empty and does not start with a space. Otherwise it
    ''' beeps, flags the box, and leaves through Exit Function, which returns the Boolean default,
    ''' False.
    ''' </summary>
    Private Function ValidaDesc() As Boolean

        If txtDesc.Text = "" Or Len(txtDesc.Text) = 0 _
                Or Mid(Me.txtDesc.Text, 1, 1) = " " Then
            Beep()
            ErrorProv.SetError(Me.txtDesc, MsgErr(0))
            Exit Function
        Else
            ErrorProv.SetError(Me.txtDesc, "")
            Return True
        End If

    End Function
    ''' <summary>
    ''' Builds an SQL string literal. Blank input gives the text NULL; otherwise quotes are doubled
    ''' before trimming, so "ab'c" becomes 'ab''c'.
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
    ''' Blank strings become DBNull so the parameter sends SQL NULL; other strings are trimmed, so "
    ''' 0001 " is sent as "0001".
    ''' </summary>
    Private Function ValorParametro(ByVal strValor As String) As Object

        If strValor.Trim = "" Then
            Return DBNull.Value
        Else
            Return strValor.Trim
        End If

    End Function

    ''' <summary>
    ''' Value 1 asks yes or no and leaves the answer in Respuesta; value 2 only informs. Any other
    ''' intMensaje shows nothing.
    ''' </summary>
    Private Sub Exhibe_mensaje()

        Select Case intMensaje

            Case 1 'Mensaje de borrar 
                Respuesta = MessageBox.Show("Desea borrar el registro?", _
                            "Aviso!", _
                            MessageBoxButtons.YesNo, _
                            MessageBoxIcon.Exclamation _
                            )

            Case 2
                MessageBox.Show("El registro está relacionado", _
                 "Opción no permitida!", _
                 MessageBoxButtons.OK, _
                 MessageBoxIcon.Exclamation _
                 )

        End Select

    End Sub

  
    ''' <summary>
    ''' Empties OpeIar2. The statement is run by Actualiza_datosOpe, which opens and closes cnnBDOpe
    ''' itself.
    ''' </summary>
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
    ''' <summary>
    ''' Executes cmdDatos on whatever connection it was built with, so the caller must already have
    ''' opened it. Grabar_PluVta relies on the cnnBDOpe that Calcular_Ventas opened. Errors are
    ''' shown, not rethrown.
    ''' </summary>
    Private Sub Actualiza_datos2()

        Try
            cmdDatos.ExecuteNonQuery()

        Catch exc As Exception
            MessageBox.Show(exc.Message)
        Finally
            cmdDatos.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Unlike PreparaStr, this drops quotes instead of escaping them. Blank input returns the
    ''' four-letter text NULL, not DBNull.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String

        If strValor.Trim = "" Then
            Return "NULL"
        Else
            Return Replace(strValor, "'", "").Trim
        End If

    End Function
    ''' <summary>
    ''' Opens cnnBDOpe, runs strDatos and closes it. It therefore has to be called while cnnBDOpe is
    ''' closed, since opening an already open connection throws.
    ''' </summary>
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

    ''' <summary>
    ''' Recomputes cost for every grid row from its recipe. Both lookup connections stay open for
    ''' the whole loop so the per-row queries reuse them. Rows are read from the table in storage
    ''' order, not the sorted view order. No row filter is set, so the view count covers every table
    ''' row.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()

        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()

        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()

        For intI = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                ' The recipe key is "5" followed by the PLU, so aPlu "00123" gives "500123".
                strClaveRec = "5" & dr1("aPlu")
                decCan = dr1("aCan")
                decVta = dr1("aImp")
                Leer_Rec()
                ' These buckets must be zeroed because Calcular_CostoUnitarioReceta only adds into
                ' them.
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0
                Calcular_CostoUnitarioReceta()
                ' Example: unit cost 2.5, quantity 4 and aImp 20 give aCto 10, aDif 10 and aPor
                ' 50. Here the percentage is against aImp, not aNet, and character 167 does not
                ' invert it.
                dr1("aCto") = (decCtoUni * decCan)
                dr1("aDif") = (decVta - (decCtoUni * decCan))

                If dr1("aImp") = 0 Then
                    dr1("aPor") = 0
                Else
                    dr1("aPor") = ((dr1("aCto") / dr1("aImp")) * 100)
                End If

            Catch excep As Exception
                MessageBox.Show(excep.Message.ToString)
            End Try

        Next

        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()

        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()

    End Sub

    ''' <summary>
    ''' Reads the recipe header on the already open cnnBDOpeRec. Columns 10 to 13 are taken by
    ''' position from SELECT *, so they depend on the column order of OpeRec. A column that cannot
    ''' be read as Decimal falls back to 0.
    ''' </summary>
    Private Sub Leer_Rec()

        Try
            bolExisteRec = False
            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = @Cve"
            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            cmdRec.Parameters.AddWithValue("@Cve", ValorParametro(strClaveRec))
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)
            darRec = cmdRec.ExecuteReader
            If darRec.HasRows = True Then
                If darRec.Read Then
                    Try
                        decPmi = darRec.GetDecimal(10)
                    Catch exc As Exception
                        decPmi = 0
                    End Try
                    Try
                        decPreVta = darRec.GetDecimal(11)
                    Catch exc As Exception
                        decPreVta = 0
                    End Try
                    Try
                        decPorCto1 = darRec.GetDecimal(12)
                    Catch exc As Exception
                        decPorCto1 = 0
                    End Try
                    Try
                        decPorCto2 = darRec.GetDecimal(13)
                    Catch exc As Exception
                        decPorCto2 = 0
                    End Try
                    bolExisteRec = True
                End If
            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)

        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            ' The reader is closed here so the next ExecuteReader on the same connection can run,
            ' since a connection serves one open reader at a time unless configured otherwise.
            darRec.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Loads vwVnc into datVnc on a connection opened and closed here; Exhibe_totales sums its aImp
    ''' column.
    ''' </summary>
    Private Sub Leer_Vnc()
        Try
            dasVnc.Clear()
            cnnBDOpeVnc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeVnc.Open()
            strVnc = "SELECT * FROM vwVnc"
            dapVnc.SelectCommand = New SqlCommand(strVnc, cnnBDOpeVnc)
            'Generar dataset.
            dasVnc = New DataSet
            dapVnc.Fill(dasVnc, "tabVnc")
            datVnc = dasVnc.Tables("tabVnc")
            If Not dasVnc Is Nothing Then
                davVnc = New DataView
                davVnc = dasVnc.Tables("tabVnc").DefaultView
            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            dapVnc.Dispose()
            dasVnc.Dispose()
            cnnBDOpeVnc.Close()
            cnnBDOpeVnc.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Costs one recipe using its vwCdx rows. Each ingredient costs aVol × (1 + aPde/100) × price.
    ''' For example, aVol 2, aPde 10 and price 5 give 11. The first character of aIns chooses the
    ''' bucket: 0, 1 and 4 go to decCtoMap, 2 to decCtoMao, 3 to decCtoEqu. Any other character adds
    ''' nothing.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()

        Try
            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = @Cve"
            dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            dapCdxPru.SelectCommand.Parameters.AddWithValue("@Cve", ValorParametro(strClaveRec))
            'Generar dataset.
            dasCdxPru = New DataSet
            dapCdxPru.Fill(dasCdxPru, "tabCdxPru")
            datCdxPru = dasCdxPru.Tables("tabCdxPru")
            If Not dasCdxPru Is Nothing Then
                davCdxPru = New DataView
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
                        ' For ingredients whose aIns starts with "4", the price is the basic cost
                        ' from claseCostoBasico divided by the OpeBas factor. Because of this
                        ' test, the Select below always lands in its first case.
                        If Mid(dr2("aIns"), 1, 1) = "4" Then
                            strClaveBas = dr2("aIns")
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            ' Preset to 1 so an OpeBas key with no row divides by 1. A stored
                            ' factor of 0 throws on division, and the ingredient's Catch shows the
                            ' error.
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
                                ' A null volume, waste or price skips that ingredient silently.
                                decCto = dr2("aVol") * (1 + (decPde / 100)) * dr2("aPan")
                                Select Case Val(Mid(dr2("aIns"), 1, 1))
                                    Case 0, 1, 4
                                        decCtoMap = decCtoMap + decCto
                                    Case 2
                                        decCtoMao = decCtoMao + decCto
                                    Case 3
                                        decCtoEqu = decCtoEqu + decCto
                                End Select
                            Catch exc As Exception
                            End Try
                        End If
                    Catch exc As Exception
                        MessageBox.Show(exc.Message.ToString)
                    End Try
                Next
                ' Example: Map 10, Mao 4, Equ 1, decPmi 25, modDecUsoHer 50 and modDecInd 10.
                ' These give maintenance 1, tool use 2, indirect 1, and a unit cost of 19.
                decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                decmanInt = decCtoMao * (decPmi / 100)
                decUsoHer = decCtoMao * (modDecUsoHer / 100)
                decCtoInd = decCtoMap * (modDecInd / 100)
                decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decmanInt + decUsoHer + decCtoInd
            End If

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)

        Finally
            ' Only the per-recipe dataset is released; cnnBDOpeCdxPru stays open for the next grid
            ' row.
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Opens and closes cnnBDOpe on every call, once per "4" ingredient. It reads column 9 by
    ''' position. When no row matches, decFr keeps the 1 set by the caller.
    ''' </summary>
    Private Sub Leer_decFr()

        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = @Cve"
            cmdBas = New SqlCommand(strBas, cnnBDOpe)
            cmdBas.Parameters.AddWithValue("@Cve", ValorParametro(strClaveBas))
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpe)
            darBas = cmdBas.ExecuteReader

            If darBas.HasRows = True Then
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
    ''' <summary>
    ''' Looks up strClave in OpeIar on the already open cnnBDOpeIar and takes column 3 as strNumAlm.
    ''' The default is "001" when there is no row or the value cannot be read. It must run before
    ''' Grabar_PluVta, whose insert stores strNumAlm.
    ''' </summary>
    Private Sub Leer_TabRef()

        Try
            strNumAlm = "001"
            bolExisteIar = False
            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = @Cve"
            cmdIar = New SqlCommand(strIar, cnnBDOpeIar)
            cmdIar.Parameters.AddWithValue("@Cve", ValorParametro(strClave))
            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpeIar)
            darIar = cmdIar.ExecuteReader
            If darIar.HasRows = True Then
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
    ''' Without Order1.que it returns before touching OpeVta. Otherwise OpeVta is emptied and the
    ''' file is counted and dated. The remaining connections are then opened and every line is read.
    ''' Only lines with "1" at position 9, not "V" at 30 and not "9" at 31 are recorded.
    ''' </summary>
    Private Sub Calcular_Ventas()
        If Not System.IO.File.Exists(strPathOrder & "\" & strOrder1) Then Exit Sub
        ' Both calls must come before cnnBDOpe is opened below, since Borrar_Ventas opens and
        ' closes that connection through Actualiza_datosOpe.
        Borrar_Ventas()
        Calcular_registrosOrder1()
        ' Changes the process's current directory for the rest of the run; strPathOrder was fixed
        ' at construction and is not affected.
        ChDir(strPathOrder)
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()
            ' Uses file number 3; Calcular_registrosOrder1 has already closed its number 1.
            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input)
            intI = 0
            decTotVta = 0
            decTotPlu = 0
            Do Until EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                If Mid(strLinea, 9, 1) = "1" Then
                    If Mid(strLinea, 30, 1) <> "V" Then 'No considera los pluts=1vz
                        If Mid(strLinea, 31, 1) <> "9" Then 'No considera los pluts=9vz
                            strNumPlu = Mid(strLinea, 31, 5)
                            Try
                                Try
                                    ' Mid returns a shorter or empty string on short lines instead
                                    ' of throwing. An empty value then fails the range test and
                                    ' becomes the default.
                                    strLocal = Mid(strLinea, 111, 1)
                                Catch Exc As Exception
                                    strLocal = "1"
                                End Try
                                If strLocal < "1" Or strLocal > "9" Then
                                    strLocal = "1"
                                End If
                                Try
                                    strTPos = Mid(strLinea, 17, 2)
                                Catch exc As Exception
                                    strTPos = "1"
                                End Try

                                ' These are string comparisons: "07" is kept, while "12", "00" or
                                ' "" become "05".
                                If strTPos < "01" Or strTPos > "09" Then
                                    strTPos = "05"
                                End If

                                ' With a dot at position 66, quantity is the number in positions
                                ' 61 to 68. Otherwise it is the single digit at position 29. Val
                                ' reads leading digits and gives 0 for empty text.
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

                                decSubVta = (Val(Mid(strLinea, 70, 8)))
                                ' A line with "m" at position 80 is recorded only when position 45
                                ' is also "m"; every other passing line is recorded.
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
            Loop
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
    ''' <summary>
    ''' The key joins the two-digit type with the five-character PLU, so "03" and "00123" give
    ''' "0300123". Existing totals for that key are loaded and the line's values are added. Two
    ''' lines with quantities 2 and 3 therefore leave 5.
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
    ''' Empties OpeVta so each rebuild starts from zero instead of adding onto an earlier run.
    ''' </summary>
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

    ''' <summary>
    ''' Counts the file's lines into intReg and intMax. It takes positions 41 to 46 of the first
    ''' line as month, day and two-digit year for DateSerial. A month or day below 1, or a failed
    ''' conversion, uses today instead. Read errors are swallowed and the file is always closed.
    ''' </summary>
    Private Sub Calcular_registrosOrder1()
        intReg = 0
        strFecVta = ""
        Try
            FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input)
            Do Until EOF(1)
                strLinea = LineInput(1)
                If intReg = 0 Then
                    strFecVta = Mid(strLinea, 41, 6)
                End If
                intReg = intReg + 1

            Loop

        Catch exc As Exception
        Finally
            FileClose(1)
        End Try
        intMax = intReg
        Try
            If Val(Mid(strFecVta, 1, 2)) < 1 Or Val(Mid(strFecVta, 3, 2)) < 1 Then
                datFecVta = Today
            Else
                datFecVta = DateSerial(CInt(Val(Mid(strFecVta, 5, 2))), CInt(Val(Mid(strFecVta, 1, 2))), CInt(Val(Mid(strFecVta, 3, 2))))
            End If
        Catch exc As Exception
            datFecVta = Today
        End Try

    End Sub

    ''' <summary>
    ''' Columns 5 and 6 hold the stored quantity and amount. bolExistePlu tells Grabar_PluVta to
    ''' update instead of insert.
    ''' </summary>
    Private Sub Leer_PluVta()
        Try
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = @Cve"
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Cve", ValorParametro(strCve))
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader
            If darPlu.HasRows = True Then
                If darPlu.Read Then
                    Try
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
    ''' <summary>
    ''' Writes the accumulated totals for strCve on cnnBDOpe, which Calcular_Ventas holds open. The
    ''' INSERT has no column list, so its eight values must match the column order and count of
    ''' OpeVta.
    ''' </summary>
    Private Sub Grabar_PluVta()

        Try
            If bolExistePlu Then
                strCdc = "UPDATE OpeVta SET OpeVta_Can = @Can ,OpeVta_Imp = @Imp WHERE OpeVta_Cve = @Cve"
                dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
                cmdDatos.Parameters.AddWithValue("@Can", decTotPlu)
                cmdDatos.Parameters.AddWithValue("@Imp", decTotVta)
                cmdDatos.Parameters.AddWithValue("@Cve", ValorParametro(strCve))
            Else
                strCdc = "INSERT INTO OpeVta VALUES (@Cve,@TPos,@NumPlu,@Local,@NumAlm,@Can,@Imp,@NumLoc)"
                dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
                cmdDatos.Parameters.AddWithValue("@Cve", ValorParametro(strCve))
                cmdDatos.Parameters.AddWithValue("@TPos", ValorParametro(strTPos))
                cmdDatos.Parameters.AddWithValue("@NumPlu", ValorParametro(strNumPlu))
                cmdDatos.Parameters.AddWithValue("@Local", ValorParametro(strLocal))
                cmdDatos.Parameters.AddWithValue("@NumAlm", ValorParametro(strNumAlm))
                cmdDatos.Parameters.AddWithValue("@Can", decTotPlu)
                cmdDatos.Parameters.AddWithValue("@Imp", decTotVta)
                cmdDatos.Parameters.AddWithValue("@NumLoc", ValorParametro(modNumLoc))
            End If
            Actualiza_datos2()

        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            dapCdc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Starts from today and replaces it with column 68 of the OpePrm row keyed by strClavePrm. A
    ''' missing row or unreadable value leaves today.
    ''' </summary>
    Private Sub Leer_FechaVta2()
        Try
            datFecVta = Today.Date
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = @Cve"
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            cmdOpe.Parameters.AddWithValue("@Cve", ValorParametro(strClavePrm))
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader
            If darOpe.HasRows = True Then
                If darOpe.Read Then
                    Try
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
            ' The reader exists only if ExecuteReader succeeded, so it is checked before closing.
            If darOpe IsNot Nothing Then
                darOpe.Close()
            End If
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Together with the next handler, this keeps at most one of the two report options checked;
    ''' neither checked means report 14.
    ''' </summary>
    Private Sub chkRep1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRep1.CheckedChanged
        If chkRep1.Checked Then
            chkRep2.Checked = False
        End If

    End Sub

    Private Sub chkRep2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRep2.CheckedChanged
        If chkRep2.Checked Then
            chkRep1.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Picks the report number: chkRep2 gives 20, chkRep1 gives 19, otherwise 14. It passes the
    ''' view, totals, filters and date to the report form through module variables. The adjustment
    ''' is parsed back from lblAju, so Exhibe_totales must already have run; an unparsable label
    ''' gives 0. The report dialog is modal, and the activity is logged once it closes.
    ''' </summary>
    Private Sub Imprimir_reporte()
        Cursor.Current = Cursors.WaitCursor

        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If chkRep2.Checked Then
            modRep = 20
            modFiltros = modFiltros & "   - POR LOCALIZACION - CONSOLIDADO"
        ElseIf chkRep1.Checked Then
            modRep = 19
            modFiltros = modFiltros & "   - POR LOCALIZACION - ANALISIS DE AJUSTES"

        Else
            modRep = 14
            modFiltros = modFiltros & "   - POR LOCALIZACION"

        End If
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString

        modPorc = CStr(decTotPor)
        Try
            modAju = CDec(lblAju.Text)
        Catch exc As Exception
            modAju = 0
        End Try
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc

        modDataView = davCdx
        If (Mid(modVecCom, 167, 1) = "1") Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If
        Dim frmImpReportes As New frmIar_ImpReportes
        frmImpReportes.ShowDialog()
        strTipo = "R"
        strActividad = "Reporte: Analisis de la venta por localización/tipo."
        Registra_seguridad()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reloads and re-sorts the grid and its totals without rebuilding OpeVta or recomputing recipe
    ''' costs.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        strCdx = "SELECT * FROM vwVtaLocTip "
        Exhibe_Cdx()
        davCdx.Sort = "aLoc, aTip"

        Exhibe_totales()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' First rebuilds OpeVta from the file and reloads the grid. Recipe costs then overwrite the
    ''' aCto, aDif and aPor values set during loading. The totals are refreshed last, so they use
    ''' the new costs.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        Calcular_Ventas()
        strCdx = "SELECT * FROM vwVtaLocTip "
        Exhibe_Cdx()
        davCdx.Sort = "aLoc, aTip"
        Calcular_CostoDeVenta()

        Exhibe_totales()
    End Sub

    ''' <summary>
    ''' Prints with the totals from the last Exhibe_totales call, choosing the report by the same
    ''' checkbox rules as Imprimir_reporte.
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        Cursor.Current = Cursors.WaitCursor

        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If chkRep2.Checked Then
            modRep = 20
            modFiltros = modFiltros & "   - POR LOCALIZACION - CONSOLIDADO"
        ElseIf chkRep1.Checked Then
            modRep = 19
            modFiltros = modFiltros & "   - POR LOCALIZACION - ANALISIS DE AJUSTES"

        Else
            modRep = 14
            modFiltros = modFiltros & "   - POR LOCALIZACION"


        End If
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modPorc = CStr(decTotPor)
        Try
            modAju = CDec(lblAju.Text)
        Catch exc As Exception
            modAju = 0
        End Try
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc
        modDataView = davCdx
        If (Mid(modVecCom, 167, 1) = "1") Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If
        Dim frmImpReportes As New frmIar_ImpReportes
        frmImpReportes.ShowDialog()
        strTipo = "R"
        strActividad = "Reporte: Analisis de la venta por localización/tipo."
        Registra_seguridad()
        Cursor.Current = Cursors.Default
    End Sub
End Class
End Namespace
