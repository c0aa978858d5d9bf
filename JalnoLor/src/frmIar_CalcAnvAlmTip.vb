' Shows one day's sales analysis by warehouse and type, read from the view vwVtaAlmTip into
' grdCdx. It works out per-row percentages and grand totals for that grid, and it can rebuild the
' OpeVta table from the fixed-width file Order1.que and then work out recipe-based costs row by
' row. On load, Leer_FechaVta2 supplies the sale date; after that, Exhibe_Cdx fills the grid and
' runs Calcular_Porcentajes, Exhibe_totales and Asignar_Upc in that order. Most intermediate
' values live in form-level fields that one routine sets and the next reads, so the order of calls
' matters. Printing copies totals and the chosen DataView into module variables that
' frmIar_ImpReportes reads.
Imports System.Data.SqlClient
Namespace JalnoLor
Public Class frmIar_CalcAnvAlmTip
    Dim claExhibeLogo As New claseExhibeLogo
    ''' <summary>
    ''' Each query gets its own connection so that readers can stay open side by side. During
    ''' Calcular_Ventas, for example, cnnBDOpeIar and cnnBDOpePlu hold readers while cnnBDOpe runs
    ''' the UPDATE and INSERT statements.
    ''' </summary>
    Dim cnnBDOpe As New SqlConnection
    Dim cnnBDOpePos As New SqlConnection
    Dim cnnBDOpeLoc As New SqlConnection
    Dim cnnBDOpePlu As New SqlConnection
    Dim cnnBDOpeVnc As New SqlConnection
    Dim cnnBDOpeRec As New SqlConnection
    Dim cnnBDOpeBas As New SqlConnection
    Dim cnnBDOpePlus As New SqlConnection
    Dim cnnBDOpeAlm As New SqlConnection
    Dim cnnBDOpeIar As New SqlConnection
    Dim cnnBDOpeCdx As New SqlConnection
    Dim cnnBDOpeCdx2 As New SqlConnection
    Dim cnnBDOpeCdc As New SqlConnection
    Dim cnnBDOpeCdxPru As New SqlConnection

    Dim dapPos As New SqlDataAdapter
    Dim cmdPos As New SqlCommand
    Dim dasPos As New DataSet
    Dim davPos As New DataView
    Dim datPos As New DataTable
    Dim darPos As SqlDataReader
    Dim strPos As String

    Dim dapLoc As New SqlDataAdapter
    Dim cmdLoc As New SqlCommand
    Dim dasLoc As New DataSet
    Dim davLoc As New DataView
    Dim datLoc As New DataTable
    Dim darLoc As SqlDataReader
    Dim strLoc As String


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

    ''' <summary>
    ''' The Cdx group backs the grid. davCdx is the view that the percentage, total, UPC, cost and
    ''' print routines all read or write.
    ''' </summary>
    Dim dapCdx As New SqlDataAdapter
    Dim cmdCdx As New SqlCommand
    Dim darCdx As SqlDataReader
    Dim dasCdx As New DataSet
    Dim strCdx As String
    Dim davCdx As New DataView
    Dim datCdx As New DataTable

    ''' <summary>
    ''' The Cdx2 group is filled only when the adjustments report (chkAjuPlu) is chosen, and it is
    ''' handed to the report instead of davCdx.
    ''' </summary>
    Dim dapCdx2 As New SqlDataAdapter
    Dim cmdCdx2 As New SqlCommand
    Dim darCdx2 As SqlDataReader
    Dim dasCdx2 As New DataSet
    Dim strCdx2 As String
    Dim davCdx2 As New DataView
    Dim datCdx2 As New DataTable

    ''' <summary>
    ''' The CdxPru group holds the ingredient rows of one recipe key. Calcular_CostoUnitarioReceta
    ''' reloads it for each grid row.
    ''' </summary>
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

    Dim claCtoBas As New claseCostoBasico
    Dim dr1 As DataRow
    Dim dr2 As DataRow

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
    ''' Msg_Error fills slots 0 to 7 of this array on load.
    ''' </summary>
    Dim MsgErr(10) As String
    Dim intI, intJ As Integer
    Dim intCve As Integer
    ''' <summary>
    ''' Takes the first two characters of the current directory plus "\TrfIar". For a current
    ''' directory of "D:\Apps", this gives "D:\TrfIar", the folder that holds Order1.que and the
    ''' POS-B entry.
    ''' </summary>
    Dim strPathOrder As String = Mid(CurDir, 1, 2) & "\TrfIar"
    Dim strOrder1 As String = "Order1.que"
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
    Dim intReg As Integer
    Dim intMax As Integer
    Dim strPF As String
    Dim strPathWget As String
    Dim str1, str2 As String
    Dim strPathCalc As String
    Dim strDirSie As String = "\Programas Alfa"
    Dim strFue As String
    Dim strDes As String
    Dim strPathPos As String = "\Pos"
    Dim strClaveRec As String
    Dim strClaveBas As String

    Dim strFiltro As String
    Dim strFilPos As String
    Dim strFilPlu As String
    Dim strFilAlm As String
    Dim strFilLoc As String
    Dim decPmi As Decimal
    Dim decPreVta As Decimal
    Dim decPorCto1 As Decimal
    Dim decPorCto2 As Decimal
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
    ''' Key of the OpePrm row from which Leer_FechaVta2 reads the sale date.
    ''' </summary>
    Dim strClavePrm As String = "0001"
    Dim datFecVta As Date
    Dim intLoc As Integer
    Dim intHor As Integer
    ''' <summary>
    ''' These accumulators are shared between the file import, the totals routines and the print
    ''' routines. Each routine resets the ones it sums before it uses them.
    ''' </summary>
    Dim decSubPlu, decTotPlu As Decimal
    Dim decSubVta, decTotVta As Decimal
    Dim decSubImp, decTotImp As Decimal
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
#Region " Codigo generado por el Diseñador de Windows Forms "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

#End Region






    ''' <summary>
    ''' mMet picks the mode. With 0 the form stays open for interactive use. With 1 it prints the
    ''' report straight away and closes.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Cleared first so that closing without a double-click leaves no stale selection for the
        ' calling form.
        modClavePos = ""
        strPos = ""
        Msg_Error()
        Select Case mMet
            Case 0
                ' Unless character 137 of modVecCom is "1", a POS-B entry must exist in the order
                ' folder; Dir returns an empty string when it is missing.
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If Dir(strPathOrder & "\POS-B") = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." + Chr(13) + Chr(13) + "Instale la Venta.", "Venta, no instalada", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        bolExistePosb = False
                    Else
                        bolExistePosb = True
                    End If
                Else
                    bolExistePosb = True
                End If

            Case 1 'Consultar registros
                bolExistePosb = True
        End Select
        ' With modStaRep equal to 1 the recalculation button is hidden, so the form can only show
        ' and print.
        If modStaRep = 1 Then CalcularToolStripButton.Visible = False
        ' Must run before the caption and label lines, because they format datFecVta.
        Leer_FechaVta2()
        grdCdx.CaptionText = "ANALISIS  DE  LA  VENTA  POR  ALMACEN,    DEL  DIA  " + datFecVta.ToShortDateString
        lblFecVta.Text = datFecVta.ToShortDateString
        ' Eight-digit year-month-day text of the sale date.
        strFechag = Format(datFecVta.Date, "yyyyMMdd")
        strCdx = "SELECT * FROM vwVtaAlmTip "
        Exhibe_Cdx()
        ' The sort is set after Exhibe_Cdx because that routine replaces davCdx with the table's
        ' DefaultView. This sort order is also the order that the report receives.
        davCdx.Sort = "aAlm, aTip"
        Select Case mMet
            Case 0
            Case 1 'Consultar registros
                ' In mode 1 the report is printed before the resize and logo steps run.
                Imprimir_reporte()
                Me.Close()
        End Select
        ' mGrd has to point at grdCdx before ResizeGrid is called, because ResizeGrid takes no
        ' grid argument.
        Dim objResizeForm As New claseResizeForm
        objResizeForm.ResizeForm(Me, mWidht, mHeight)
        mGrd = grdCdx
        objResizeForm.ResizeGrid()
        Me.CenterToScreen()
        Dim objLogo As New claseLogoSierra
        objLogo.clase_ExhibeLogo()
        ' Failures while loading the logo or icon are swallowed, so a missing image does not stop
        ' the form from opening.
        Try
            PicLogo.Image = objLogo.clase_picLogo1c
        Catch ex As Exception
        End Try
        Try
            Me.Icon = objLogo.clase_icon
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    End Sub
    ''' <summary>
    ''' Rows whose aUpc is "1" are relabelled as type "3", "Tienda". This runs after the totals are
    ''' computed, so it changes the display and the report grouping but not the sums.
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
    ''' Walks every row by moving grdCdx.CurrentRowIndex and reading through that index, so the
    ''' grid's current row ends on the last row. It sums aNet, aAjuTot, aIva, aCto, aCan and aPlu
    ''' into the form-level totals.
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
            ' The loop is 1-based while the rows are 0-based, so row intI - 1 is read. When the
            ' view is empty the loop is skipped and every total stays 0.
            For intI = 1 To intReg
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = davCdx(grdCdx.CurrentRowIndex).Item("aNet")
                decAju = davCdx(grdCdx.CurrentRowIndex).Item("aAjuTot")
                decIva = davCdx(grdCdx.CurrentRowIndex).Item("aIva")
                decCto = davCdx(grdCdx.CurrentRowIndex).Item("aCto")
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
        ' Worked example: a net total of 2000 and a cost of 700 give a difference of 1300 and a
        ' percentage of 35. When the inversion flag is set, the percentage shown is 65. The zero
        ' check below avoids dividing by zero.
        decTotDif = decTotImp - decTotCto
        If decTotImp = 0 Then
            decTotPor = 0.0
        Else
            decTotPor = (decTotCto / decTotImp) * 100
            If Mid(modVecCom, 167, 1) = "1" Then 'Invertir los porcentajes
                decTotPor = 100 - decTotPor
            End If
        End If

    End Sub

    ''' <summary>
    ''' CurrentRowIndex is -1 when there is no current row. Otherwise the whole row is highlighted.
    ''' </summary>
    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If
    End Sub

    ''' <summary>
    ''' A double-click hands the chosen row's aPos and aPlu to the calling form through modClavePos
    ''' and modClavePlu, then closes this form.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        If grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    Private Sub Asigna_campos()
        modClavePos = davCdx(grdCdx.CurrentRowIndex).Item("aPos").ToString.Trim
        modClavePlu = davCdx(grdCdx.CurrentRowIndex).Item("aPlu").ToString.Trim
    End Sub

#Region "Exhibe_Cdx"
    ''' <summary>
    ''' Runs strCdx on a fresh connection and binds the new DefaultView to the grid. Because davCdx
    ''' is replaced, anything that kept the previous view keeps the old data.
    ''' </summary>
    Private Sub Exhibe_Cdx()
        ' Se cargan los registros en el control DataGrid
        Try
            dasCdx.Clear()
            ' The connection string is set again on every call, because the Finally block disposes
            ' the connection and that clears the string.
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
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try
        ' Printing is enabled only when the query returned rows.
        If davCdx.Count > 0 Then
            ImprimirToolStripButton1.Enabled = True
        Else
            ImprimirToolStripButton1.Enabled = False
        End If
        ' Percentages must be written into the rows before the totals read aCto and aNet. The UPC
        ' relabel runs last.
        Calcular_Porcentajes()
        Exhibe_totales()
        Asignar_Upc()
    End Sub
#End Region
    ''' <summary>
    ''' Same loading pattern as Exhibe_Cdx, but for strCdx2 and without binding a grid. Only the
    ''' report paths call it.
    ''' </summary>
    Private Sub Exhibe_Cdx2()
        ' Se cargan los registros en el DataView
        Try
            dasCdx2.Clear()
            cnnBDOpeCdx2.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx2.Open()
            dapCdx2.SelectCommand = New SqlCommand(strCdx2, cnnBDOpeCdx2)
            dasCdx2 = New DataSet
            dapCdx2.Fill(dasCdx2, "tabCdx2")
            datCdx2 = dasCdx2.Tables("tabCdx2")
            If Not dasCdx2 Is Nothing Then
                davCdx2 = New DataView
                davCdx2 = dasCdx2.Tables("tabCdx2").DefaultView
            End If
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdx2.Dispose()
            dasCdx2.Dispose()
            cnnBDOpeCdx2.Close()
            cnnBDOpeCdx2.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' For each row, every column read is wrapped so that a null or missing value becomes 0. aDif,
    ''' however, is computed straight from the row, and an error there goes to the outer catch,
    ''' which shows a message and skips that row's percentages.
    ''' </summary>
    Private Sub Calcular_Porcentajes()
        For intJ = 0 To davCdx.Count - 1
            Try
                Try
                    decVta = davCdx(intJ).Item("aImp")
                Catch ex As Exception
                    decVta = 0
                End Try
                Try
                    decCto = davCdx(intJ).Item("aCto")
                Catch ex As Exception
                    decCto = 0
                End Try
                Try
                    decMnu = davCdx(intJ).Item("aMnu")
                Catch ex As Exception
                    decMnu = 0
                End Try
                Try
                    decPlu = davCdx(intJ).Item("aPlu")
                Catch ex As Exception
                    decPlu = 0
                End Try
                Try
                    decAju = davCdx(intJ).Item("aAju")
                Catch ex As Exception
                    decAju = 0
                End Try
                Try
                    decIva = davCdx(intJ).Item("aIva")
                Catch ex As Exception
                    decIva = 0
                End Try
                Try
                    decNet = davCdx(intJ).Item("aNet")
                Catch ex As Exception
                    decNet = 0
                End Try

                davCdx(intJ).Item("aDif") = davCdx(intJ).Item("aNet") - davCdx(intJ).Item("aCto")
                Try
                    ' Removes VAT from the adjustment. With modIva at 16, an adjustment of 116
                    ' becomes 100.
                    decAjuSiva = decAju / (1 + (modIva / 100))
                Catch ex As Exception
                    decAjuSiva = 0
                End Try

                ' Worked example: a net of 250 and a cost of 100 give 40. When character 167 of
                ' modVecCom is "1", the result is 60. A net of zero or less gives 0.
                If decNet <= 0 Then
                    decPor = 0.0
                Else
                    decPor = (decCto / decNet) * 100
                    If Mid(modVecCom, 167, 1) = "1" Then 'invertir porcentajes
                        decPor = 100 - decPor
                    End If
                End If
                ' aPmn is aPlu as a percentage of aMnu. For example, 30 against 120 gives 25. When
                ' aMnu is 0, the result is 0.
                If decMnu = 0 Then
                    decPmn = 0
                Else
                    decPmn = (decPlu / decMnu) * 100
                End If
                Try
                    davCdx(intJ).Item("aPor") = decPor
                Catch ex As Exception
                    davCdx(intJ).Item("aPor") = 0
                End Try
                Try
                    davCdx(intJ).Item("aPmn") = decPmn
                Catch ex As Exception
                    davCdx(intJ).Item("aPrm") = 0
                End Try
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            End Try
        Next

    End Sub
    ''' <summary>
    ''' Computes the grid totals first, then adds the sales from vwVnc. When that table is empty or
    ''' its sum is null, the conversion fails and decVnc becomes 0.
    ''' </summary>
    Private Sub Exhibe_totales()
        Calcular_decTotImp()
        Leer_Vnc()
        Try
            decVnc = datVnc.Compute("SUM(aImp)", "")
        Catch ex As Exception
            decVnc = 0
        End Try
        ' When modIvi is "1", the amounts already include VAT, which is taken out: 116 at 16
        ' percent gives decIvaVnc 16 and decVnc 100. Otherwise VAT is added on top: 100 gives 16
        ' and decVnc stays 100.
        If modIvi = "1" Then
            decIvaVnc = decVnc - ((decVnc) / (1 + (modIva / 100)))
            decVnc = decVnc - decIvaVnc
        Else
            decIvaVnc = decVnc * (modIva / 100)

        End If
        decTotIva = decTotIva + decIvaVnc
        ' Worked example: a net of 1000, adjustments of 50, VAT of 176 and non-considered sales of
        ' 100 give a gross sale of 1326.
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
        lblCto.Text = Format(decTotCto, "#,##0.0000")
        lblDif.Text = Format(decTotDif, "#,##0.00")
        lblPor.Text = Format(decTotPor, "##0.0")
        lblBruta.Text = Format(decVtaBruta, "#,##0.00")
        lblVnc.Text = Format(decVnc, "#,##0.00") 'Ventas netas no consideradas
    End Sub

    ''' <summary>
    ''' Loads the result of strPlus into davPlus. strPlus must be set before this is called.
    ''' </summary>
    Private Sub Cargar_plus()
        'Cargar los datos en el dataset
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
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPlus.Dispose()
            dasPlus.Dispose()
            cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the whole vwPos view into davPos, using the same open, fill and dispose pattern as the
    ''' other loaders.
    ''' </summary>
    Private Sub Cargar_Pos()
        'Cargar los datos en el dataset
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
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPos.Dispose()
            dasPos.Dispose()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Slot 0 is used by ValidaDesc. The other slots hold the remaining validation texts.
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
    ''' Rejects an empty description or one that starts with a space, beeping and showing message 0
    ''' on txtDesc through ErrorProv.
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
    ''' Builds a SQL literal. Blank input becomes the unquoted word NULL. Otherwise quotes are
    ''' doubled and the trimmed text is wrapped, so O'Neil becomes 'O''Neil'. Decimal arguments
    ''' arrive converted to text, so 12.5 becomes '12.5' and 0 becomes '0', not NULL.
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
    ''' For case 1, Respuesta keeps the Yes or No answer for the caller to test.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            Case 2
                MessageBox.Show("El registro está relacionado", "Opción no permitida!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select
    End Sub
    ''' <summary>
    ''' Empties OpeIar2. What runs is strDatos, through Actualiza_datosOpe; the DeleteCommand is
    ''' only assigned.
    ''' </summary>
    Private Sub Borrar_TabRefTot()
        'Está función permite borrar los registros de la tabla OpeIar2
        Try
            strOpe = "DELETE FROM OpeIar2"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
            Exit Sub
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Expects cnnBDOpe to be open already, as it is inside Calcular_Ventas. An error is shown and
    ''' not passed back to the caller.
    ''' </summary>
    Private Sub Actualiza_datos2()
        'Ejecuta la instrucción de strDatos en la conexión abierta
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
            Exit Sub
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Strips quotes instead of escaping them. Blank input returns the text NULL.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String
        'Prepara el string para guardarse en la base de datos
        If strValor.Trim = "" Then
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "")
            Return strValor.Trim
        End If
    End Function
    ''' <summary>
    ''' Opens cnnBDOpe itself and closes it in Finally, so it must not be called while cnnBDOpe is
    ''' open. That is why Calcular_Ventas calls Borrar_Ventas before it opens that connection.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        'Abre la conexión y ejecuta la instrucción de strDatos
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch Exc As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Exit Sub
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the recipe and ingredient connections once for the whole loop and closes them at the
    ''' end. Leer_Rec and Calcular_CostoUnitarioReceta depend on those connections being open.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()

        For intI = 0 To davCdx.Count - 1
            Try
                ' Rows are taken from the table in stored order. They are the same DataRow objects
                ' that davCdx shows, so the values written here appear in the grid.
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                ' The recipe key is "5" in front of the row's aPlu, so an aPlu of "01234" gives
                ' "501234".
                strClaveRec = "5" & dr1.Item("aPlu")
                decCan = dr1.Item("aCan")
                decVta = dr1.Item("aImp")
                Leer_Rec()
                ' These accumulators are reset for each row because Calcular_CostoUnitarioReceta
                ' adds into them.
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0
                Calcular_CostoUnitarioReceta()
                ' Worked example: a unit cost of 12.5 and a quantity of 4 give aCto 50. With aImp
                ' 200 this gives aDif 150 and aPor 25. No inversion flag is applied here.
                dr1.Item("aCto") = decCtoUni * decCan
                dr1.Item("aDif") = decVta - (decCtoUni * decCan)
                If dr1.Item("aImp") = 0 Then
                    dr1.Item("aPor") = 0
                Else
                    dr1.Item("aPor") = (dr1.Item("aCto") / dr1.Item("aImp")) * 100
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
#Region "Leer_Rec"
    ''' <summary>
    ''' Reads the OpeRec row for strClaveRec on the already open cnnBDOpeRec, taking columns 10 to
    ''' 13 by position. When no row matches, bolExisteRec stays False and the decimal fields are not
    ''' reset.
    ''' </summary>
    Private Sub Leer_Rec()
        'Está función permite leer la tabla OpeRec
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
                End If
            End If
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString)
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            darRec.Close()
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Loads vwVnc into datVnc, which Exhibe_totales sums.
    ''' </summary>
    Private Sub Leer_Vnc()
        'Está rutina exhibe las ventas netas no consideradas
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
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapVnc.Dispose()
            dasVnc.Dispose()
            cnnBDOpeVnc.Close()
            cnnBDOpeVnc.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Loads the ingredient rows of recipe strClaveRec. Each quantity aVol is raised by the
    ''' percentage aPde: 2 with a waste of 10 becomes 2.2. The first character of aIns sends the
    ''' cost into decCtoMap (0, 1, 4), decCtoMao (2) or decCtoEqu (3).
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
                        dr2 = dasCdxPru.Tables("tabCdxPru").Rows(intJ)
                        Try
                            decPde = dr2.Item("aPde")
                        Catch ex As Exception
                            decPde = 0
                        End Try
                        'materia prima y suministro 
                        If Mid(dr2.Item("aIns"), 1, 1) = "4" Then
                            ' Keys starting with "4" are priced through claseCostoBasico and
                            ' divided by decFr. For example, 2.2 × (30 / 1.5) = 44.
                            strClaveBas = dr2.Item("aIns")
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            decFr = 1
                            Leer_decFr()  'sin factor de rendimiento el costo quedaría en 0
                            decCto = (dr2.Item("aVol") * (1 + (decPde / 100))) * (decCtoBas / decFr)
                            ' In this branch the first character is always "4", so only the first
                            ' case applies.
                            Select Case Val(Mid(dr2.Item("aIns"), 1, 1))
                                Case 0, 1, 4
                                    decCtoMap = decCtoMap + decCto
                                Case 2
                                    decCtoMao = decCtoMao + decCto
                                Case 3
                                    decCtoEqu = decCtoEqu + decCto
                            End Select
                        Else
                            ' Other ingredients use aPan as their unit price. An error in a row,
                            ' such as a null price, is skipped silently and adds nothing.
                            Try
                                decCto = (dr2.Item("aVol") * (1 + (decPde / 100))) * dr2.Item("aPan")
                                Select Case Val(Mid(dr2.Item("aIns"), 1, 1))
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
                ' Worked example: decCtoMap 100, decCtoMao 40 and decCtoEqu 10, with decPmi 5,
                ' modDecUsoHer 10 and modDecInd 8, add 2, 4 and 8, for a unit cost of 164.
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
    ''' Opens and disposes cnnBDOpe once per ingredient, reading column 9 of the OpeBas row. When no
    ''' row exists, decFr keeps the 1 that the caller set.
    ''' </summary>
    Private Sub Leer_decFr()
        'Rendimiento de materia prima o basico
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = " & PreparaStr(strClaveBas)
            cmdBas = New SqlCommand(strBas, cnnBDOpe)
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpe)
            darBas = cmdBas.ExecuteReader
            If darBas.HasRows Then           'Si hay datos
                If darBas.Read Then
                    Try
                        decFr = darBas.GetDecimal(9)
                    Catch ex As Exception
                        decFr = 1
                    End Try

                End If
            End If
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString)
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            darBas.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

#Region "Leer_TabRef"
    ''' <summary>
    ''' Reads the warehouse code from column 3 of the OpeIar row for strClave, using the open
    ''' cnnBDOpeIar. It falls back to "001" when there is no row or the read fails.
    ''' </summary>
    Private Sub Leer_TabRef()

        'Está función permite leer la tabla OpeIar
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
                End If
            End If
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString)
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Does nothing when Order1.que is missing. Otherwise it empties OpeVta, reads the file's line
    ''' count and date, and then adds every qualifying product line into OpeVta.
    ''' </summary>
    Private Sub Calcular_Ventas()
        If Not System.IO.File.Exists(strPathOrder & "\" & strOrder1) Then Exit Sub
        Borrar_Ventas()
        Calcular_registrosOrder1()
        Try
            ChDir(strPathOrder)
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()
            ' File number 3 is used so as not to clash with file 1, which Calcular_registrosOrder1
            ' opens and closes.
            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input)
            intI = 0
            decTotVta = 0
            decTotPlu = 0
            Do While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                ' A "1" in column 9 marks a product line. The line is skipped when column 30 is
                ' "V" or column 31 is "9". The product number is the five characters from column
                ' 31.
                If Mid(strLinea, 9, 1) = "1" Then 'La linea es Plu
                    If Mid(strLinea, 30, 1) <> "V" AndAlso Mid(strLinea, 31, 1) <> "9" Then
                        strNumPlu = Mid(strLinea, 31, 5)
                        Try
                            Try
                                strLocal = Mid(strLinea, 111, 1)
                            Catch ex As Exception
                                strLocal = "1"
                            End Try
                            ' These are text comparisons. A blank or non-digit character in column
                            ' 111 falls outside "1" to "9" and becomes "1", and a type outside
                            ' "01" to "09" becomes "05".
                            If strLocal < "1" Or strLocal > "9" Then
                                strLocal = "1"
                            End If
                            Try
                                strTPos = Mid(strLinea, 17, 2)
                            Catch ex As Exception
                                strTPos = "1"
                            End Try
                            If strTPos < "01" Or strTPos > "09" Then
                                strTPos = "05"
                            End If
                            ' When column 66 is a decimal point, the quantity is the eight
                            ' characters from column 61, so "  12.500" gives 12.5. Otherwise it is
                            ' the single character in column 29.
                            If Mid(strLinea, 66, 1) = "." Then
                                Try
                                    decSubPlu = CDec(Val(Mid(strLinea, 61, 8)))
                                Catch ex As Exception
                                    decSubPlu = 0
                                End Try
                            Else
                                Try
                                    decSubPlu = CDec(Val(Mid(strLinea, 29, 1)))
                                Catch ex As Exception
                                    decSubPlu = 0
                                End Try
                            End If
                            decSubVta = CDec(Val(Mid(strLinea, 70, 8)))
                            ' A line with "m" in column 80 is recorded only when column 45 is also
                            ' "m". Other lines are always recorded. Errors on a line are
                            ' swallowed, so that line is skipped.
                            If Mid(strLinea, 80, 1) = "m" Then
                                If Mid(strLinea, 45, 1) = "m" Then
                                    Crear_PluVta()
                                End If
                            Else
                                Crear_PluVta()
                            End If
                        Catch Exc As Exception
                        End Try
                    End If
                End If
            Loop
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
            Exit Sub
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
    ''' The key is the type followed by the product number, so "05" and "00123" give "0500123".
    ''' Lines with the same key accumulate: 2 units and 30 are inserted, then 1 unit and 15 update
    ''' the row to 3 and 45.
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
    ''' Runs through Actualiza_datosOpe, which opens and closes cnnBDOpe itself.
    ''' </summary>
    Private Sub Borrar_Ventas()

        Try
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Counts the lines of Order1.que into intReg and intMax. It takes characters 41 to 46 of the
    ''' first line as month, day and two-digit year; when that text is too short or invalid, the
    ''' date is today.
    ''' </summary>
    Private Sub Calcular_registrosOrder1()
        'Calcula el número de registros del archivo Order1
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
        Catch
        Finally
            FileClose(1)
        End Try
        intMax = intReg
        Try
            If Len(strFecVta) < 6 Then
                datFecVta = Today
            Else
                datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), Val(Mid(strFecVta, 1, 2)), Val(Mid(strFecVta, 3, 2)))
            End If
        Catch
            datFecVta = Today
        End Try
    End Sub
#Region "Leer_PluVta"
    ''' <summary>
    ''' Loads the totals already stored for strCve from columns 5 and 6 of the OpeVta row.
    ''' bolExistePlu then makes Grabar_PluVta choose UPDATE or INSERT.
    ''' </summary>
    Private Sub Leer_PluVta()
        'Está función permite leer la tabla OpeVta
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
                End If
            End If
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' The INSERT has no column list, so its value order (key, type, product, local, warehouse,
    ''' quantity, amount, modNumLoc) must match the column order of OpeVta. Both statements run on
    ''' the open cnnBDOpe.
    ''' </summary>
    Private Sub Grabar_PluVta()
        'Está función permite actualizar la tabla OpeVta
        Try
            If bolExistePlu = True Then
                strCdc = "UPDATE OpeVta SET OpeVta_Can = " & PreparaStr(decTotPlu) & " ,OpeVta_Imp = " & PreparaStr(decTotVta) & _
                         " WHERE OpeVta_Cve = " & PreparaStr(strCve)
                dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2()
            Else
                strCdc = "INSERT INTO OpeVta VALUES (" & PreparaStr(strCve) & "," & PreparaStr(strTPos) & "," & PreparaStr(strNumPlu) & "," & PreparaStr(strLocal) & "," & PreparaStr(strNumAlm) & "," & PreparaStr(decTotPlu) & "," & PreparaStr(decTotVta) & "," & PreparaStr(modNumLoc) & ")"
                dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2()
            End If
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()
        End Try
    End Sub

#Region "Leer_FechaVta2"
    ''' <summary>
    ''' Reads the sale date from column 68 of the OpePrm row "0001" and falls back to today. darOpe
    ''' is tested for Nothing because the reader is never created if opening the connection fails.
    ''' </summary>
    Private Sub Leer_FechaVta2()
        'Está función permite leer la tabla OpePrm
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
                End If
            End If
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Checking one box clears the other; clearing a box does not check the other one.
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
    ''' This is the print path for mode 1. It selects the report number and filter text, copies the
    ''' totals and the data view into module variables for frmIar_ImpReportes, opens that form
    ''' minimized, and then records the action through Registra_seguridad.
    ''' </summary>
    Private Sub Imprimir_reporte()
        'Está rutina permite imprimir el análisis de la venta del día, por almacén
        Cursor.Current = Cursors.WaitCursor
        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If chkRep2.Checked = True Then
            modRep = 30
            modFiltros = modFiltros & "   - POR ALMACEN - CONSOLIDADO"
        ElseIf chkAjuPlu.Checked = True Then
            modRep = 48
            modFiltros = modFiltros & "   - ANALISIS DE AJUSTES"
            strCdx2 = "SELECT * FROM vwCydAB2 ORDER BY aPlu"
            Exhibe_Cdx2()
        ElseIf chkRep1.Checked = True Then
            modRep = 29
            modFiltros = modFiltros & "   - POR ALMACEN - ANALISIS DE AJUSTES"
        Else
            modRep = 25
            modFiltros = modFiltros & "   - POR ALMACEN"
        End If
        modRep = 25
        modFiltros = modFiltros & "   - POR ALMACEN"
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modPorc = decTotPor
        ' The adjustment is read back from the formatted label text, so it matches the value on
        ' screen.
        modAju = CDec(lblAju.Text)
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc
        If chkAjuPlu.Checked Then
            modDataView = davCdx2
        Else
            modDataView = davCdx
        End If
        Dim objFrmRpt As New frmIar_ImpReportes
        objFrmRpt.WindowState = FormWindowState.Minimized
        ' mStaPv tells the report that the percentages are inverted.
        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If
        modFiltros = modFiltros & "    LOC:" & modNumLoc & " " & modNomLoc
        objFrmRpt.ShowDialog()
        strTipo = "R"
        strActividad = "Reporte: Analisis de la venta por almacen/tipo."
        Registra_seguridad()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reloads and re-sorts the grid without touching OpeVta. Exhibe_Cdx has already computed the
    ''' totals, so the next call repeats the same figures.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Cursor.Current = Cursors.WaitCursor
        strCdx = "SELECT * FROM vwVtaAlmTip "
        Exhibe_Cdx()
        davCdx.Sort = "aAlm, aTip"
        Exhibe_totales()
        Cursor.Current = Cursors.Default
    End Sub


    ''' <summary>
    ''' Rebuilds OpeVta from the file, reloads the view, and writes recipe costs into each row. The
    ''' totals are then recomputed because the costs changed after the Exhibe_Cdx pass.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        Calcular_Ventas()
        strCdx = "SELECT * FROM vwVtaAlmTip "
        Exhibe_Cdx()
        davCdx.Sort = "aAlm, aTip"
        Calcular_CostoDeVenta()
        Exhibe_totales()
    End Sub


    ''' <summary>
    ''' Same preparation as Imprimir_reporte, but it keeps the report number chosen by the check
    ''' boxes and shows the report form at its normal size.
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        'Está rutina permite imprimir el análisis de la venta del día, por almacén
        Cursor.Current = Cursors.WaitCursor
        modFiltros = ""
        modFiltros = modFiltros & "   " & modNumLoc & " " & modNomLoc
        If chkRep2.Checked = True Then
            modRep = 30
            modFiltros = modFiltros & "   - POR ALMACEN - CONSOLIDADO"
        ElseIf chkAjuPlu.Checked = True Then
            modRep = 48
            modFiltros = modFiltros & "   - ANALISIS DE AJUSTES"
            strCdx2 = "SELECT * FROM vwCydAB2 ORDER BY aPlu"
            Exhibe_Cdx2()
        ElseIf chkRep1.Checked = True Then
            modRep = 29
            modFiltros = modFiltros & "   - POR ALMACEN - ANALISIS DE AJUSTES"
        Else
            modRep = 25
            modFiltros = modFiltros & "   - POR ALMACEN"
        End If
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modPorc = decTotPor
        modAju = CDec(lblAju.Text)
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc
        If chkAjuPlu.Checked Then
            modDataView = davCdx2
        Else
            modDataView = davCdx
        End If
        If Mid(modVecCom, 167, 1) = "1" Then
            mStaPv = 1
        Else
            mStaPv = 0
        End If
        Dim objFrmRpt As New frmIar_ImpReportes
        objFrmRpt.ShowDialog()
        strTipo = "R"
        strActividad = "Reporte: Analisis de la venta por almacen/tipo."
        Registra_seguridad()
        Cursor.Current = Cursors.Default
    End Sub

End Class
End Namespace
