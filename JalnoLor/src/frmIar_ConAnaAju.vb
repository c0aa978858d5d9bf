' Builds the day's adjustment analysis. Rows come from SQL Server views into one grid-bound
' DataView, davCdx. The code then fills per-row differences and percentages, sums totals into the
' labels, and splits net sales and cost into groups A and B, kept in module variables. On load,
' and whenever a complete location code is typed in txtLoc, Calcular_Ajustes runs the analysis,
' filtered by that code if one is given. The Calcular button first rebuilds table OpeVta from the
' fixed-width Order1.que file, recosts each row from its recipe, and then repeats the analysis.
' Nearly all working state is held in form fields, so each step relies on fields left by the step
' before it. Printing passes davCdx and the totals to frmIar_ImpReportes through module variables.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Namespace JalnoLor
Public Class frmIar_ConAnaAju
    Dim claExhibeLogo As New claseExhibeLogo
    ''' <summary>
    ''' Each reader or loader below has its own connection field. Every call sets its
    ''' ConnectionString and opens it, and the Finally block closes and disposes that same instance.
    ''' cnnBDOpe is shared: Actualiza_datosOpe, Leer_decFr and Leer_FechaVta2 open it themselves,
    ''' while Actualiza_datos2 expects it to be open already.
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
    ''' <summary>
    ''' Each suffix group (Pos, Loc, Cdc, Rec, Vnc, Bas, Plu, Plus, Alm, Iar, Cdx, Cdx2, CdxPru)
    ''' holds the adapter, command, reader, DataSet, SQL text, view and table for one query.
    ''' </summary>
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
    ''' <summary>
    ''' The Cdx group holds the rows shown in grdCdx. Every analysis step reads and writes davCdx,
    ''' which Exhibe_Cdx replaces on each load.
    ''' </summary>
    Dim dapCdx As New SqlDataAdapter
    Dim cmdCdx As New SqlCommand
    Dim darCdx As SqlDataReader
    Dim dasCdx As New DataSet
    Dim strCdx As String
    Dim davCdx As New DataView
    Dim datCdx As New DataTable
    Dim dapCdx2 As New SqlDataAdapter
    Dim cmdCdx2 As New SqlCommand
    Dim darCdx2 As SqlDataReader
    Dim dasCdx2 As New DataSet
    Dim strCdx2 As String
    Dim davCdx2 As New DataView
    Dim datCdx2 As New DataTable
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
    ''' <summary>
    ''' SQL text that Actualiza_datosOpe and Actualiza_datos2 execute. It must be assigned just
    ''' before either of them is called.
    ''' </summary>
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
    ''' Validation messages filled by Msg_Error. Slots 0 to 7 are set; ValidaDesc uses slot 0.
    ''' </summary>
    Dim MsgErr(10) As String
    ''' <summary>
    ''' Loop counters shared by many methods. A method that calls another inside its loop must use
    ''' the counter the callee does not use. For example, Calcular_CostoDeVenta loops on intI while
    ''' the costing routine it calls loops on intJ.
    ''' </summary>
    Dim intI, intJ As Integer
    Dim intCve As Integer
    ''' <summary>
    ''' Drive of the current directory when the form is created, plus \TrfIar. For example, a
    ''' current directory of C:\App gives C:\TrfIar. Order1.que and the POS-B marker are looked up
    ''' here.
    ''' </summary>
    Dim strPathOrder As String = Mid(CurDir(), 1, 2) & "\TrfIar"
    Dim strOrder1 As String = "Order1.que"
    ''' <summary>
    ''' Set in Load from mMet and the POS-B check.
    ''' </summary>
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
    Dim str1 As String
    Dim str2 As String
    Dim strPathCalc As String
    Dim strDirSie As String = "\Programa Ejemplo"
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
    ''' <summary>
    ''' Per-recipe values read by Leer_Rec. decPmi is the percentage applied to the decCtoMao part
    ''' of a recipe cost.
    ''' </summary>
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
    ''' <summary>
    ''' Divisor applied to a basic-ingredient cost. It is reset to 1 before each lookup, so a
    ''' missing OpeBas row leaves the cost undivided.
    ''' </summary>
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
    ''' Key of the OpePrm row that holds the sale date.
    ''' </summary>
    Dim strClavePrm As String = "0001"
    ''' <summary>
    ''' Sale date shown in the caption and report. It comes from OpePrm, or from the first line of
    ''' Order1.que when Calcular_registrosOrder1 runs.
    ''' </summary>
    Dim datFecVta As Date
    Dim intLoc As Integer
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
    Dim decVtaT As Decimal
    Dim decCtoT As Decimal
    Dim decMnu As Decimal
    Dim decPlu As Decimal
    Dim decPmn As Decimal
    Dim decIva As Decimal
    Dim decVnc As Decimal
    Dim decIvaVnc As Decimal
    ''' <summary>
    ''' Per-row working values for Calcular_Porcentajes2. The group totals themselves are module
    ''' variables (mVtaA, mVtaB, mCtoA, mCtoB, mVtaAB).
    ''' </summary>
    Dim decVtaAB As Decimal
    Dim decVtaA As Decimal
    Dim decCtoA As Decimal
    Dim decVtaB As Decimal
    Dim decCtoB As Decimal
    Dim decCtoAB As Decimal
    Dim decVtaABT As Decimal

    Private claRegSeg As New claseRegistraSeguridad

    ''' <summary>
    ''' Loads the form: checks that a sale is installed, reads the sale date, runs the unfiltered
    ''' analysis, then sizes the form and shows the logo and icon.
    ''' </summary>
    Private Sub frmPru_AltTabRef_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Cleared so that closing without a double-click leaves no selected key for the caller.
        modClavePos = ""
        strPos = ""
        Msg_Error()
        ' With mMet 0 and character 137 of modVecCom not "1", a sale counts as installed only if
        ' the POS-B marker exists under strPathOrder. Any other setting is treated as installed.
        Select Case mMet
            Case 0
                If Mid(modVecCom, 137, 1) <> "1" Then
                    If Dir(strPathOrder & "\POS-B") = "" Then
                        MessageBox.Show("No existe ninguna Venta instalada." & Chr(13) & Chr(13) & _
                                           "Instale la Venta.", "Venta, no instalada", MessageBoxButtons.OK, _
                                           MessageBoxIcon.Exclamation)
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
        ' With modStaRep 1 the Calcular button is hidden, so the OpeVta table cannot be rebuilt
        ' from this form.
        If modStaRep = 1 Then
            Me.CalcularToolStripButton.Visible = False
        End If

        ' The date must be read before the caption is built. strFechag holds the same date as
        ' yyyyMMdd, for example 20240315.
        Leer_FechaVta2()
        Me.grdCdx.CaptionText = "ANALISIS  DE  AJUSTES,    DEL  DIA  " & datFecVta.ToShortDateString
        Me.lblFecVta.Text = datFecVta.ToShortDateString
        strFechag = Format(datFecVta.Date, "yyyyMMdd")

        Me.txtLoc.Text = ""

        ' Runs with txtLoc empty, so the first load is unfiltered.
        Calcular_Ajustes()

        ' mGrd must point at grdCdx before ResizeGrid, which works on it.
        Dim fResizeForm As New claseResizeForm
        fResizeForm.ResizeForm(Me, mWidht, mHeight)
        mGrd = Me.grdCdx
        fResizeForm.ResizeGrid()
        Me.CenterToScreen()

        Dim fLogoSierra As New claseLogoSierra
        fLogoSierra.clase_ExhibeLogo()
        ' A missing logo image or icon is ignored, and the form opens without it.
        Try
            PicLogo.Image = fLogoSierra.clase_picLogo1c
        Catch ex As Exception

        End Try
        Try
            Me.Icon = fLogoSierra.clase_icon
        Catch ex As Exception

        End Try
        Me.txtLoc.Focus()

    End Sub

    Private Sub frmPru_AltTabRef_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub

    ''' <summary>
    ''' For every row whose aUpc is "1", aTip is set to "3" and aDti to "Tienda". Asigna_Ventas then
    ''' places that row by the rules for type 3. If a row or view has no aUpc, the exception is
    ''' swallowed and the row is left as it is.
    ''' </summary>
    Private Sub Asignar_Upc()
        For intI = 0 To davCdx.Count - 1
            Try
                If davCdx.Item(intI).Item("aUpc") = "1" Then
                    davCdx.Item(intI).Item("aTip") = "3"
                    davCdx.Item(intI).Item("aDti") = "Tienda"
                End If
            Catch ex As Exception

            End Try

        Next intI
    End Sub

    ''' <summary>
    ''' Runs the shared analysis. It loads vwVtaAlmTip (filtered by aLoc when txtLoc has a value),
    ''' computes row percentages, totals and the A/B split, then replaces the grid with the A/B view
    ''' and fills its percentages.
    ''' </summary>
    Private Sub Calcular_Ajustes()
        If txtLoc.Text = "" Then
            strCdx = "SELECT * FROM vwVtaAlmTip "
        Else
            strCdx = "SELECT * FROM vwVtaAlmTip WHERE aLoc = @Loc"
        End If
        Exhibe_Cdx(txtLoc.Text)
        ' The view is sorted in memory here, unlike the Calcular button path, which orders in SQL.
        davCdx.Sort = "aAlm, aTip"

        Calcular_Porcentajes()
        Exhibe_totales()
        ' Must follow Exhibe_totales, because it copies the totals that step just computed into
        ' module variables.
        Asigna_Ventas()
        ' The unfiltered and filtered cases use different views, vwCydAB3 and vwCydAB2.
        If txtLoc.Text = "" Then
            strCdx = "SELECT * FROM vwCydAB3 "
        Else
            strCdx = "SELECT * FROM vwCydAB2 WHERE aLoc = @Loc"
        End If
        Exhibe_Cdx(txtLoc.Text)
        ' The total row and the percentages are added only when the A/B view returned rows.
        If davCdx.Count > 0 Then
            Registrar_Venta()
            davCdx.Sort = "aPlu"
            ' Runs after Registrar_Venta, so the appended total row gets its percentages too. For
            ' that row, aPorA becomes mCtoA / mVtaA * 100.
            Calcular_Porcentajes2()
        End If
    End Sub

    ''' <summary>
    ''' Sums columns over all rows of davCdx, moving the grid's current row to each index in turn.
    ''' This works because the grid is bound to davCdx, so grid index and view index match. It then
    ''' derives the overall difference and cost percentage.
    ''' </summary>
    Private Sub Calcular_decTotImp()

        intReg = davCdx.Count.ToString
        decSubImp = 0
        decTotImp = 0
        decTotCto = 0
        decTotPlus = 0
        decTotPluDif = 0
        decTotAju = 0
        decTotIva = 0
        If davCdx.Count > 0 Then
            For intI = 1 To intReg
                ' Moving CurrentRowIndex also moves the grid selection. After the loop the last
                ' row is current.
                grdCdx.CurrentRowIndex = intI - 1
                decSubImp = davCdx.Item(grdCdx.CurrentRowIndex).Item("aNet")
                decAju = davCdx.Item(grdCdx.CurrentRowIndex).Item("aAjuTot")
                decIva = davCdx.Item(grdCdx.CurrentRowIndex).Item("aIva")
                decCto = davCdx.Item(grdCdx.CurrentRowIndex).Item("aCto")
                decPlus = davCdx.Item(grdCdx.CurrentRowIndex).Item("aCan")
                decPluDif = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPlu")

                decTotImp = decTotImp + decSubImp
                decTotAju = decTotAju + decAju
                decTotIva = decTotIva + decIva
                decTotCto = decTotCto + decCto
                decTotPlus = decTotPlus + decPlus
                decTotPluDif = decTotPluDif + decPluDif
            Next intI
        End If

        ' Example: net 1000 and cost 320 give a difference of 680 and a percentage of 32. A net of
        ' 0 gives a percentage of 0 instead of dividing.
        decTotDif = decTotImp - decTotCto
        If decTotImp = 0 Then
            decTotPor = 0
        Else
            decTotPor = (decTotCto / decTotImp) * 100
        End If
    End Sub

    ''' <summary>
    ''' Highlights the whole row under the cursor. It does nothing when no row is current (index
    ''' -1).
    ''' </summary>
    Private Sub grdCdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.Click
        If grdCdx.CurrentRowIndex <> -1 Then
            grdCdx.Select(grdCdx.CurrentRowIndex)
        End If
    End Sub


    ''' <summary>
    ''' Passes the current row's keys back through module variables and closes the form. The caller
    ''' reads modClavePos and modClavePlu.
    ''' </summary>
    Private Sub grdCdx_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCdx.DoubleClick
        If Me.grdCdx.CurrentRowIndex <> -1 Then
            Asigna_campos()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads from davCdx at the grid's current index, which follows the view's current sort order.
    ''' </summary>
    Private Sub Asigna_campos()
        modClavePos = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPos").ToString.Trim
        modClavePlu = davCdx.Item(grdCdx.CurrentRowIndex).Item("aPlu").ToString.Trim
    End Sub

    ''' <summary>
    ''' Runs the SQL in strCdx and rebinds grdCdx to the new table's DefaultView. It then enables
    ''' printing only when rows exist and applies Asignar_Upc. strCdx must be set first.
    ''' </summary>
    Private Sub Exhibe_Cdx(Optional ByVal strLocFil As String = Nothing)
        Try
            Me.dasCdx.Clear()

            Me.cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            Me.cnnBDOpeCdx.Open()

            Me.dapCdx.SelectCommand = New SqlCommand(strCdx, Me.cnnBDOpeCdx)
            ' The @Loc parameter is added only when the text uses it. An empty location therefore
            ' adds nothing to unfiltered queries. A blank value would become DBNull through
            ' ParametroStr.
            If strLocFil IsNot Nothing AndAlso strCdx.Contains("@Loc") Then
                Me.dapCdx.SelectCommand.Parameters.AddWithValue("@Loc", ParametroStr(strLocFil))
            End If
            ' A fresh DataSet is built on each call, so earlier rows never mix with the new
            ' result.
            Me.dasCdx = New DataSet
            Me.dapCdx.Fill(dasCdx, "tabCdx")
            Me.datCdx = dasCdx.Tables("tabCdx")
            If dasCdx Is Nothing = False Then
                Me.davCdx = New DataView
                Me.davCdx = dasCdx.Tables("tabCdx").DefaultView
                grdCdx.DataSource = davCdx
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, _
                MessageBoxIcon.Error)
        Finally
            ' Only the adapter, DataSet and connection are released here. The grid keeps using the
            ' table through davCdx.
            Me.dapCdx.Dispose()
            Me.dasCdx.Dispose()
            Me.cnnBDOpeCdx.Close()
            Me.cnnBDOpeCdx.Dispose()
        End Try

        If davCdx.Count > 0 Then
            ImprimirToolStripButton1.Enabled = True
        Else
            ImprimirToolStripButton1.Enabled = False
        End If
        Asignar_Upc()

    End Sub

    ''' <summary>
    ''' For each row, reads the amounts, treating a value that cannot be converted (such as DBNull)
    ''' as 0. It then writes aDif = aNet - aCto, aPor = aCto / aNet * 100 and aPmn = aPlu / aMnu *
    ''' 100. A single failing row is reported and the loop continues.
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

                Try
                    davCdx.Item(intJ).Item("aDif") = davCdx.Item(intJ).Item("aNet") - davCdx.Item(intJ).Item("aCto")
                Catch ex As Exception
                    davCdx.Item(intJ).Item("aDif") = 0
                End Try

                Try
                    decAjuSiva = decAju / (1 + (modIva / 100))
                Catch ex As Exception
                    decAjuSiva = 0
                End Try

                ' Example: aNet 200 and aCto 70 give aPor 35. A net of zero or below gives 0.
                If decNet <= 0 Then
                    decPor = 0
                Else
                    decPor = (decCto / decNet) * 100
                End If
                ' Example: aPlu 30 and aMnu 120 give aPmn 25. aMnu 0 gives 0.
                If decMnu = 0 Then
                    decPmn = 0
                Else
                    decPmn = (decPlu / decMnu) * 100
                End If
                Try
                    davCdx.Item(intJ).Item("aPor") = decPor
                Catch ex As Exception
                    davCdx.Item(intJ).Item("aPor") = 0
                End Try
                Try
                    davCdx.Item(intJ).Item("aPmn") = decPmn
                Catch ex As Exception
                    davCdx.Item(intJ).Item("aPmn") = 0
                End Try
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            End Try
        Next intJ
    End Sub

    ''' <summary>
    ''' Fills each row's group percentages from the module totals. aPorA = aCtoA / mVtaA * 100 and
    ''' aPorB = aCtoB / mVtaB * 100. aVtaAB and aCtoAB are the row sums, and aPorAB is aCtoAB
    ''' against the combined total mVtaAB. For example, mVtaA 1000 and aCtoA 250 give aPorA 25.
    ''' </summary>
    Private Sub Calcular_Porcentajes2()
        decVtaABT = mVtaA + mVtaB
        For intJ = 0 To davCdx.Count - 1
            Try
                decCto = davCdx.Item(intJ).Item("aCtoA")

                Try
                    ' If the division throws (for example on a zero total), the percentage is
                    ' stored as 0.
                    decPorCto1 = (decCto / mVtaA) * 100
                Catch ex As Exception
                    decPorCto1 = 0
                End Try

                davCdx.Item(intJ).Item("aPorA") = decPorCto1
                decCto = davCdx.Item(intJ).Item("aCtoB")
                Try
                    decPorCto2 = (decCto / mVtaB) * 100
                Catch ex As Exception
                    decPorCto2 = 0
                End Try
                davCdx.Item(intJ).Item("aPorB") = decPorCto2

                decVtaA = davCdx.Item(intJ).Item("aVtaA")
                decVtaB = davCdx.Item(intJ).Item("aVtaB")
                decCtoA = davCdx.Item(intJ).Item("aCtoA")
                decCtoB = davCdx.Item(intJ).Item("aCtoB")
                decVtaAB = decVtaA + decVtaB
                decCtoAB = decCtoA + decCtoB
                davCdx.Item(intJ).Item("aVtaAB") = decVtaAB
                davCdx.Item(intJ).Item("aCtoAB") = decCtoAB

                ' The divisor is the overall total mVtaAB, not the row's own sale aVtaAB.
                Try
                    decPorCto1 = (decCtoAB / mVtaAB) * 100
                Catch ex As Exception
                    decPorCto1 = 0
                End Try
                davCdx.Item(intJ).Item("aPorAB") = decPorCto1

            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            End Try
        Next intJ
    End Sub

    ''' <summary>
    ''' Appends a VENTA NETA row to davCdx holding the group totals. aPlu is empty, so no product
    ''' key applies to it.
    ''' </summary>
    Private Sub Registrar_Venta()
        Try
            Dim drwCdx As DataRowView
            drwCdx = davCdx.AddNew
            drwCdx.BeginEdit()
            drwCdx.Item("aPlu") = ""
            drwCdx.Item("aDes") = "VENTA NETA"
            drwCdx.Item("aImp") = 0
            drwCdx.Item("aVtaA") = mVtaA
            drwCdx.Item("aCtoA") = mCtoA
            drwCdx.Item("aPorA") = 0
            drwCdx.Item("aVtaB") = mVtaB
            drwCdx.Item("aCtoB") = mCtoB
            drwCdx.Item("aPorB") = 0
            drwCdx.Item("aVtaAB") = mVtaA + mVtaB
            drwCdx.Item("aCtoAB") = mCtoA + mCtoB
            drwCdx.Item("aPorAB") = 0
            ' EndEdit commits the new row to the underlying table, so later loops over davCdx
            ' include it.
            drwCdx.EndEdit()
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the group totals and publishes the totals from Exhibe_totales to module variables. It
    ''' then adds each row's aNet to mVtaA or mVtaB, and its aCti to mCtoA or mCtoB, according to
    ''' aTip and configuration characters 123 and 124 of modVecCom.
    ''' </summary>
    Private Sub Asigna_Ventas()
        mVtaA = 0
        mVtaB = 0
        mCtoA = 0
        mCtoB = 0
        mVtaAB = 0
        ' mVtaNetCiva takes decTotCob, and mVtaBruCiva takes decVtaBruta, as last computed by
        ' Exhibe_totales.
        mVtaNetSiva = decTotImp
        mIvaVtaNet = decTotIva
        mVtaNetCiva = decTotCob
        mCortDescCiva = decTotAju
        mVtaBruCiva = decVtaBruta
        mVtaA = 0
        mVtaB = 0
        For intJ = 0 To davCdx.Count - 1
            Try
                strTipo = davCdx.Item(intJ).Item("aTip")
                ' With character 123 set to "0", type 0 goes to A and type 1 to B. Rows of any
                ' other type are not counted.
                Select Case Mid(modVecCom, 123, 1)
                    Case "0"
                        Select Case strTipo
                            Case "0"
                                decVtaT = davCdx.Item(intJ).Item("aNet")
                                mVtaA = mVtaA + decVtaT
                                decCtoT = davCdx.Item(intJ).Item("aCti")
                                mCtoA = mCtoA + decCtoT
                            Case "1"
                                decVtaB = davCdx.Item(intJ).Item("aNet")
                                mVtaB = mVtaB + decVtaB
                                decCtoT = davCdx.Item(intJ).Item("aCti")
                                mCtoB = mCtoB + decCtoT
                        End Select

                    ' With character 123 set to "1", character 124 "0" sends types 0, 2, 3 and 4
                    ' to A and type 1 to B. Character 124 "1" sends type 0 to A and types 1 to 4
                    ' to B. Example: settings "1","1", a row of type 3 with aNet 50 adds 50 to
                    ' mVtaB.
                    Case "1"
                        Select Case Mid(modVecCom, 124, 1)
                            Case "0"
                                Select Case strTipo
                                    Case "0", "2", "3", "4"
                                        decVtaT = davCdx.Item(intJ).Item("aNet")
                                        mVtaA = mVtaA + decVtaT
                                        decCtoT = davCdx.Item(intJ).Item("aCti")
                                        mCtoA = mCtoA + decCtoT
                                    Case "1"
                                        decVtaB = davCdx.Item(intJ).Item("aNet")
                                        mVtaB = mVtaB + decVtaB
                                        decCtoT = davCdx.Item(intJ).Item("aCti")
                                        mCtoB = mCtoB + decCtoT
                                End Select
                            Case "1"
                                Select Case strTipo
                                    Case "0"
                                        decVtaT = davCdx.Item(intJ).Item("aNet")
                                        mVtaA = mVtaA + decVtaT
                                        decCtoT = davCdx.Item(intJ).Item("aCti")
                                        mCtoA = mCtoA + decCtoT

                                    Case "1", "2", "3", "4"
                                        decVtaB = davCdx.Item(intJ).Item("aNet")
                                        mVtaB = mVtaB + decVtaB
                                        decCtoT = davCdx.Item(intJ).Item("aCti")
                                        mCtoB = mCtoB + decCtoT
                                End Select
                        End Select
                End Select
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            End Try
        Next intJ
        ' The combined total is fixed here, before Calcular_Porcentajes2 divides by it.
        mVtaAB = mVtaA + mVtaB
    End Sub

    ''' <summary>
    ''' Recomputes the column totals, then adds the vwVnc amount and its tax, and writes every total
    ''' to the labels.
    ''' </summary>
    Private Sub Exhibe_totales()
        Calcular_decTotImp()
        Leer_Vnc()
        Try
            ' With no rows, Compute returns DBNull; the cast fails and the amount falls back to 0.
            decVnc = datVnc.Compute("SUM(aImp)", "")
        Catch ex As Exception
            decVnc = 0
        End Try

        ' With modIvi "1", the amount already includes tax, so the tax is taken out. Example:
        ' modIva 16 and 116 give a tax of 16 and a net of 100. Otherwise tax is added on top: 100
        ' gives 16 and stays 100.
        If modIvi = "1" Then
            decIvaVnc = decVnc - (decVnc / (1 + (modIva / 100)))
            decVnc = decVnc - decIvaVnc
        Else
            decIvaVnc = decVnc * (modIva / 100)

        End If
        decTotIva = decTotIva + decIvaVnc
        ' Gross sale: net + adjustments + tax (including the vwVnc tax just added) + net vwVnc
        ' amount.
        decVtaBruta = decTotImp + decTotAju + decTotIva + decVnc
        decTotCob = decTotVnc + decTotImp + decTotIva + decVnc
        decTotBruta = decTotCob + decTotAju

        Me.lblPlus.Text = Format(decTotPlus, "#,##0")
        Me.lblNeta.Text = Format(decTotImp, "#,##0.00")
        Me.lblIva.Text = Format(decTotIva, "#,##0.00")
        Me.lblCob.Text = Format(decTotCob, "#,##0.00")
        Me.lblAju.Text = Format(decTotAju, "#,##0.00")
        Me.lblBruta.Text = Format(decVtaBruta, "#,##0.00")
        Me.lblTot.Text = davCdx.Count.ToString
        Me.lblCto.Text = Format(decTotCto, "#,##0.0000")
        Me.lblDif.Text = Format(decTotDif, "#,##0.00")
        Me.lblPor.Text = Format(decTotPor, "##0.0")
        Me.lblBruta.Text = Format(decVtaBruta, "#,##0.00")
        Me.lblVnc.Text = Format(decVnc, "#,##0.00")
    End Sub

    ''' <summary>
    ''' Loads the rows for the SQL held in strPlus into davPlus. The same open, fill and close
    ''' pattern as Exhibe_Cdx, but no grid is bound.
    ''' </summary>
    Private Sub Cargar_plus()
        Try
            Me.dasPlus.Clear()
            Me.cnnBDOpePlus.ConnectionString = modstrcnnBDOpe
            Me.cnnBDOpePlus.Open()
            Me.dapPlus.SelectCommand = New SqlCommand(strPlus, cnnBDOpePlus)
            Me.dasPlus = New DataSet
            Me.dapPlus.Fill(dasPlus, "tabPlus")
            Me.datPlus = dasPlus.Tables("tabPlus")
            If dasPlus Is Nothing = False Then
                Me.davPlus = New DataView
                Me.davPlus = dasPlus.Tables("tabPlus").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, _
                MessageBoxIcon.Error)
        Finally
            Me.dapPlus.Dispose()
            Me.dasPlus.Dispose()
            Me.cnnBDOpePlus.Close()
            Me.cnnBDOpePlus.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads all of vwPos into davPos with the same pattern.
    ''' </summary>
    Private Sub Cargar_Pos()
        Try
            Me.dasPos.Clear()
            Me.cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            Me.cnnBDOpePos.Open()
            strPos = "SELECT * FROM vwPos "
            Me.dapPos.SelectCommand = New SqlCommand(strPos, cnnBDOpePos)
            Me.dasPos = New DataSet
            Me.dapPos.Fill(dasPos, "tabPos")
            Me.datPos = dasPos.Tables("tabPos")
            If dasPos Is Nothing = False Then
                Me.davPos = New DataView
                Me.davPos = dasPos.Tables("tabPos").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, _
                MessageBoxIcon.Error)
        Finally
            Me.dapPos.Dispose()
            Me.dasPos.Dispose()
            Me.cnnBDOpePos.Close()
            Me.cnnBDOpePos.Dispose()
        End Try
    End Sub

    Private Sub Msg_Error()
        'Asigna mensajes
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
    ''' True when txtDesc is non-empty and does not start with a space. Otherwise it beeps and shows
    ''' MsgErr(0) next to the box.
    ''' </summary>
    Private Function ValidaDesc() As Boolean
        If txtDesc.Text = "" Or Len(txtDesc.Text) = 0 Or Mid(Me.txtDesc.Text, 1, 1) = " " Then
            Call Beep()
            Me.ErrorProv.SetError(txtDesc, MsgErr(0))
            ValidaDesc = False
        Else
            Me.ErrorProv.SetError(txtDesc, "")
            ValidaDesc = True
        End If

    End Function

    ''' <summary>
    ''' Example: "O'Neil" becomes 'O''Neil', while "   " becomes the literal NULL without quotes.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        'Parte 1: VERIFICAR SI ESTÁ VACÍO
        'el string vacío se convierte en NULL.
        If strValor.Trim = "" Then
            PreparaStr = "NULL"
            Exit Function
        End If
        ' Parte 2: PREPARAR LA CADENA PARA MANEJO CON SQL. '
        ' Primero preparar el valor para que acepte comillas simples: aquí convertir cada 
        ' comilla simple ' en dos consecutivas '' '
        strValor = Replace(strValor, "'", "''")

        ' Ahora encerrar la cadena completa entre comillas simples '  ' y regresar 
        ' estos son los delimitadores de los campos de tipo cadena en SQL 
        PreparaStr = "'" & strValor.Trim & "'"
    End Function

    ''' <summary>
    ''' Every query parameter in this form goes through here. Nothing or whitespace becomes
    ''' DBNull.Value, and anything else is passed trimmed. For example, " 012 " becomes "012".
    ''' </summary>
    Private Function ParametroStr(ByVal strValor As String) As Object
        'valor para un parámetro de SQL: el string vacío se convierte en NULL.
        If strValor Is Nothing OrElse strValor.Trim = "" Then
            Return DBNull.Value
        End If
        Return strValor.Trim
    End Function


    ''' <summary>
    ''' intMensaje chooses the message. For 1, the Yes/No answer is kept in Respuesta for the caller
    ''' to check.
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
    ''' Empties table OpeIar2. The statement runs through strDatos in Actualiza_datosOpe, which
    ''' opens cnnBDOpe itself.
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
    ''' Runs strDatos with the given parameters on cnnBDOpe, which the caller must already have
    ''' opened (Calcular_Ventas does). Errors are shown, not rethrown.
    ''' </summary>
    Private Sub Actualiza_datos2(ByVal ParamArray parDatos() As SqlParameter)
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.Parameters.AddRange(parDatos)
            cmdDatos.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Removes every single quote and trims. Blank input returns the text NULL.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String
        'deja el valor sin comillas simples, para cargarlo en los controles.
        If strValor.Trim = "" Then
            EliminaComillas = "NULL"
            Exit Function
        End If
        EliminaComillas = Replace(strValor, "'", "").Trim
    End Function

    ''' <summary>
    ''' Opens cnnBDOpe, runs strDatos without parameters, and closes it again. It must not be called
    ''' while cnnBDOpe is already open, since Open would then fail.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()


        Catch ex As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)

        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()

        End Try
    End Sub


    ''' <summary>
    ''' Recosts every row of the loaded vwVtaAlmTip result. For each row it reads the recipe keyed
    ''' "5" plus aPlu, builds the unit cost, and overwrites aCto, aDif and aPor. Both connections
    ''' stay open across the loop because Leer_Rec and Calcular_CostoUnitarioReceta use them without
    ''' opening.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()


        For intI = 0 To davCdx.Count - 1
            Try

                ' Rows are read by position from the table, not the view. This matches the view
                ' only while the view has no sort or filter, as after the Calcular button's
                ' unsorted load.
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                strClaveRec = "5" & dr1.Item("aPlu")
                decCan = dr1.Item("aCan")
                decVta = dr1.Item("aImp")
                Leer_Rec()
                ' The cost parts are reset for each row because Calcular_CostoUnitarioReceta only
                ' adds to them.
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0

                decCtoDir = 0
                decmanInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0
                Calcular_CostoUnitarioReceta()

                ' Example: unit cost 12.5, quantity 4 and sale 100 give aCto 50, aDif 50 and aPor
                ' 50. A sale of 0 gives aPor 0.
                dr1.Item("aCto") = decCtoUni * decCan
                dr1.Item("aDif") = decVta - (decCtoUni * decCan)

                If dr1.Item("aImp") = 0 Then
                    dr1.Item("aPor") = 0
                Else
                    dr1.Item("aPor") = dr1.Item("aCto") / dr1.Item("aImp") * 100
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
            End Try

        Next intI

        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()
        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()
    End Sub

    ''' <summary>
    ''' Reads recipe values at columns 10 to 13 of the OpeRec row for strClaveRec. A value that
    ''' cannot be read becomes 0. With no matching row, the fields keep their earlier values and
    ''' bolExisteRec stays False.
    ''' </summary>
    Private Sub Leer_Rec()
        Try
            bolExisteRec = False

            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = @Cve"
            'Command Object"
            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            cmdRec.Parameters.AddWithValue("@Cve", ParametroStr(strClaveRec))
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)
            darRec = cmdRec.ExecuteReader()

            If darRec.HasRows = True Then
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
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            darRec.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Loads all of vwVnc into datVnc, which Exhibe_totales sums.
    ''' </summary>
    Private Sub Leer_Vnc()
        Try
            Me.dasVnc.Clear()
            Me.cnnBDOpeVnc.ConnectionString = modstrcnnBDOpe
            Me.cnnBDOpeVnc.Open()
            strVnc = "SELECT * FROM vwVnc"
            Me.dapVnc.SelectCommand = New SqlCommand(strVnc, cnnBDOpeVnc)
            Me.dasVnc = New DataSet
            Me.dapVnc.Fill(dasVnc, "tabVnc")
            Me.datVnc = dasVnc.Tables("tabVnc")
            If dasVnc Is Nothing = False Then
                Me.davVnc = New DataView
                Me.davVnc = dasVnc.Tables("tabVnc").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, _
                MessageBoxIcon.Error)
        Finally
            Me.dapVnc.Dispose()
            Me.dasVnc.Dispose()
            Me.cnnBDOpeVnc.Close()
            Me.cnnBDOpeVnc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Builds decCtoUni for recipe strClaveRec from its vwCdx lines. Each line costs aVol × (1 +
    ''' aPde / 100) × unit price, and is added to decCtoMap, decCtoMao or decCtoEqu by the first
    ''' character of aIns. Percentage add-ons are then applied. The caller must reset those three
    ''' parts and keep cnnBDOpeCdxPru open.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()

        Try

            strCdxPru = "SELECT * FROM vwCdx WHERE aCve = @Cve"
            dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            dapCdxPru.SelectCommand.Parameters.AddWithValue("@Cve", ParametroStr(strClaveRec))
            dasCdxPru = New DataSet
            dapCdxPru.Fill(dasCdxPru, "tabCdxPru")
            datCdxPru = dasCdxPru.Tables("tabCdxPru")
            If dasCdxPru Is Nothing = False Then
                davCdxPru = New DataView
                davCdxPru = dasCdxPru.Tables("tabCdxPru").DefaultView
                decCtoRec = 0
                ' A failing line is reported and skipped, and the remaining lines still count.
                For intJ = 0 To davCdxPru.Count - 1
                    Try
                        dr2 = dasCdxPru.Tables("tabCdxPru").Rows(intJ)
                        Try
                            decPde = dr2.Item("aPde")
                        Catch ex As Exception
                            decPde = 0
                        End Try
                        ' For aIns starting with "4", the unit price is claCtoBas's CostoBasico
                        ' for that key, divided by the OpeBas factor decFr.
                        If Mid(dr2.Item("aIns"), 1, 1) = "4" Then
                            strClaveBas = dr2.Item("aIns")
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            ' decFr is set to 1 before the lookup, so it stays 1 when no OpeBas
                            ' row exists. A stored 0 makes the division throw, and the line is
                            ' reported and skipped.
                            decFr = 1
                            Leer_decFr()

                            decCto = dr2.Item("aVol") * (1 + (decPde / 100)) * (decCtoBas / decFr)
                            ' First characters 0, 1 and 4 go to decCtoMap, 2 to decCtoMao and 3 to
                            ' decCtoEqu. Val of a non-digit is 0, so such lines also land in
                            ' decCtoMap.
                            Select Case Val(Mid(dr2.Item("aIns"), 1, 1))
                                Case 0, 1, 4
                                    decCtoMap = decCtoMap + decCto
                                Case 2
                                    decCtoMao = decCtoMao + decCto
                                Case 3
                                    decCtoEqu = decCtoEqu + decCto
                            End Select

                        Else
                            Try
                                ' Other lines use aPan as the unit price. Example: aVol 0.5, aPde
                                ' 10 and aPan 8 give 0.5 × 1.1 × 8 = 4.4.
                                decCto = dr2.Item("aVol") * (1 + (decPde / 100)) * dr2.Item("aPan")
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
                ' Example: Map 10, Mao 4, Equ 1, decPmi 5, modDecUsoHer 10 and modDecInd 20 give
                ' add-ons of 0.2, 0.4 and 2, so decCtoUni = 17.6.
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
    ''' Reads the divisor at column 9 of the OpeBas row for strClaveBas, keeping 1 if the value
    ''' cannot be read. It opens and closes cnnBDOpe itself, so cnnBDOpe must be closed when this is
    ''' called.
    ''' </summary>
    Private Sub Leer_decFr()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = @Cve"
            ''Command Object"
            cmdBas = New SqlCommand(strBas, cnnBDOpe)
            cmdBas.Parameters.AddWithValue("@Cve", ParametroStr(strClaveBas))
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpe)
            darBas = cmdBas.ExecuteReader()

            If darBas.HasRows = True Then
                If darBas.Read Then
                    Try
                        decFr = darBas.GetDecimal(9)
                    Catch ex As Exception
                        decFr = 1
                    End Try
                End If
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
    ''' Sets strNumAlm from column 3 of the OpeIar row for strClave, or "001" when there is no row
    ''' or the value cannot be read. The caller must keep cnnBDOpeIar open.
    ''' </summary>
    Private Sub Leer_TabRef()
        Try
            strNumAlm = "001"
            bolExisteIar = False

            strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = @Cve"

            'Command Object"
            cmdIar = New SqlCommand(strIar, cnnBDOpeIar)
            cmdIar.Parameters.AddWithValue("@Cve", ParametroStr(strClave))
            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpeIar)

            darIar = cmdIar.ExecuteReader()

            If darIar.HasRows = True Then
                If darIar.Read Then
                    Try
                        strNumAlm = darIar.GetString(3)
                    Catch ex As Exception
                        strNumAlm = "001"
                    End Try
                    bolExisteIar = True
                End If


            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdIar.Dispose()
            dapIar.Dispose()
            darIar.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Empties OpeVta, then accumulates quantity and amount per position and product from the lines
    ''' of Order1.que into it. Borrar_Ventas must run before cnnBDOpe is opened here, because it
    ''' opens that connection itself.
    ''' </summary>
    Private Sub Calcular_Ventas()
        Borrar_Ventas()
        Calcular_registrosOrder1()
        ' This changes the process-wide current directory to strPathOrder.
        ChDir(strPathOrder)
        Try

            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()

            ' A missing file throws here. The error is shown, and OpeVta stays empty after
            ' Borrar_Ventas.
            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input)
            intI = 0
            decTotVta = 0
            decTotPlu = 0

            Do Until EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                ' A line is taken only when column 9 is "1", column 30 is not "V" and column 31 is
                ' not "9".
                If Mid(strLinea, 9, 1) = "1" _
                    AndAlso Mid(strLinea, 30, 1) <> "V" _
                    AndAlso Mid(strLinea, 31, 1) <> "9" Then

                    ' Mid returns an empty string past the line's end, so short lines give empty
                    ' fields instead of errors.
                    strNumPlu = Mid(strLinea, 31, 5)

                    Try
                        Try
                            strLocal = Mid(strLinea, 111, 1)
                        Catch ex As Exception
                            strLocal = "1"
                        End Try

                        ' Empty or out-of-range values fall back by string comparison. A missing
                        ' column 111 gives "" and so "1". A position of "00" or "12" becomes "05".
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

                        ' A decimal point at column 66 means the quantity is the 8 characters from
                        ' column 61, for example "00012.50" giving 12.5. Otherwise it is the
                        ' single digit at column 29.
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
                        ' Val reads "." as the decimal separator whatever the culture. The amount
                        ' is the 8 characters from column 70.
                        decSubVta = Val(Mid(strLinea, 70, 8))
                        ' Lines marked "m" at column 80 are kept only when column 45 is also "m".
                        ' Unmarked lines are always kept.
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


            Loop

        Catch ex As Exception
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
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Adds the current line to its OpeVta row. Example: position "03" and product "00125" give key
    ''' "0300125". Earlier totals for that key are read, this line's quantity and amount are added,
    ''' and the row is updated or inserted.
    ''' </summary>
    Private Sub Crear_PluVta()

        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        Leer_TabRef()
        ' Zeroed first so that a key without an existing row starts from this line alone.
        decTotPlu = 0
        decTotVta = 0
        Leer_PluVta()
        decTotPlu = decTotPlu + decSubPlu
        decTotVta = decTotVta + decSubVta

        Grabar_PluVta()
    End Sub

    ''' <summary>
    ''' Empties OpeVta through Actualiza_datosOpe.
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
    ''' Counts the lines of Order1.que into intReg and intMax, and builds datFecVta from columns 41
    ''' to 46 of the first line. A missing file, a short date or an invalid date falls back to
    ''' today.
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
        Catch ex As Exception
        Finally
            FileClose(1)
        End Try

        intMax = intReg

        Try
            If Len(strFecVta) < 6 Then
                datFecVta = Today
            Else
                ' The six characters are read as month, day and year. For example, "071524" gives
                ' month 7, day 15 and year 24.
                datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)) _
                                        , Val(Mid(strFecVta, 1, 2)) _
                                        , Val(Mid(strFecVta, 3, 2)))
            End If
        Catch ex As Exception
            datFecVta = Today
        End Try
    End Sub


    ''' <summary>
    ''' Reads the stored quantity and amount at columns 5 and 6 of the OpeVta row for strCve. It
    ''' sets bolExistePlu, which decides between update and insert. cnnBDOpePlu must already be
    ''' open.
    ''' </summary>
    Private Sub Leer_PluVta()
        Try
            bolExistePlu = False

            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = @Cve"

            'Command Object"
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            cmdPlu.Parameters.AddWithValue("@Cve", ParametroStr(strCve))
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)

            darPlu = cmdPlu.ExecuteReader()

            If darPlu.HasRows = True Then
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
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            darPlu.Close()
        End Try
    End Sub

    Private Sub Grabar_PluVta()
        Try

            ' An existing key is updated with the accumulated totals. Otherwise a full row is
            ' inserted.
            If bolExistePlu = True Then
                strCdc = "UPDATE OpeVta SET OpeVta_Can = @Can ," _
                                + "OpeVta_Imp = @Imp" _
                                + " WHERE OpeVta_Cve = @Cve"
                dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2(New SqlParameter("@Can", ParametroStr(CStr(decTotPlu))), _
                                 New SqlParameter("@Imp", ParametroStr(CStr(decTotVta))), _
                                 New SqlParameter("@Cve", ParametroStr(strCve)))
            Else
                ' The values are positional, so they must follow OpeVta's column order. The eight
                ' parameters are written in that order.
                strCdc = "INSERT INTO OpeVta VALUES (" _
                                   + "@Cve," _
                                   + "@TPos," _
                                   + "@NumPlu," _
                                   + "@Local," _
                                   + "@NumAlm," _
                                   + "@Can," _
                                   + "@Imp," _
                                   + "@NumLoc)"
                dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2(New SqlParameter("@Cve", ParametroStr(strCve)), _
                                 New SqlParameter("@TPos", ParametroStr(strTPos)), _
                                 New SqlParameter("@NumPlu", ParametroStr(strNumPlu)), _
                                 New SqlParameter("@Local", ParametroStr(strLocal)), _
                                 New SqlParameter("@NumAlm", ParametroStr(strNumAlm)), _
                                 New SqlParameter("@Can", ParametroStr(CStr(decTotPlu))), _
                                 New SqlParameter("@Imp", ParametroStr(CStr(decTotVta))), _
                                 New SqlParameter("@NumLoc", ParametroStr(modNumLoc)))

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, _
                MessageBoxIcon.Error)
        Finally
            dapCdc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the sale date from column 68 of the OpePrm row keyed strClavePrm. It keeps today's
    ''' date when the row or value is missing. It opens and closes cnnBDOpe itself.
    ''' </summary>
    Private Sub Leer_FechaVta2()
        Try
            datFecVta = Today.Date
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = @Cve"

            'Command Object"
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            cmdOpe.Parameters.AddWithValue("@Cve", ParametroStr(strClavePrm))
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)

            darOpe = cmdOpe.ExecuteReader()

            If darOpe.HasRows = True Then
                If darOpe.Read Then
                    Try
                        datFecVta = darOpe.GetDateTime(68)
                    Catch ex As Exception
                        datFecVta = Today.Date
                    End Try
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Status", MessageBoxButtons.OK, _
                MessageBoxIcon.Error)
        Finally

            cmdOpe.Dispose()
            dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The two report options exclude each other. Unchecking one does not check the other, so both
    ''' can be off.
    ''' </summary>
    Private Sub chkRep1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRep1.CheckedChanged
        If chkRep1.Checked = True Then
            chkRep2.Checked = False
        End If
    End Sub

    Private Sub chkRep2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRep2.CheckedChanged
        If chkRep2.Checked = True Then
            chkRep1.Checked = False
        End If
    End Sub

    Private Sub txtLoc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLoc.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            txtLoc.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Swallows Enter, Tab and Escape. Lets digits and other control keys (such as Backspace)
    ''' through, and blocks every other character.
    ''' </summary>
    Private Sub txtLoc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLoc.KeyPress
        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Or e.KeyChar = Chr(27) Then
            e.Handled = True
        ElseIf Char.IsNumber(e.KeyChar) = True Or Char.IsControl(e.KeyChar) = True Then

        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the text reaches MaxLength. A known location reruns the filtered analysis,
    ''' and an unknown one shows an error. Clearing the box does not trigger a recalculation.
    ''' </summary>
    Private Sub txtLoc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLoc.TextChanged
        If Len(txtLoc.Text) = txtLoc.MaxLength Then
            Leer_Loc()
            If bolExisteLoc = True Then
                Me.ErrorProv.SetError(txtLoc, "")
                Calcular_Ajustes()
                txtLoc.Focus()
            Else
                Me.ErrorProv.SetError(txtLoc, "No existe la localización")
                Me.txtLoc.Focus()
                Exit Sub
            End If
        End If
        Me.txtLoc.Focus()
    End Sub

    ''' <summary>
    ''' Checks txtLoc against OpeLoc and shows column 1 of the matching row in lblLoc. It sets
    ''' bolExisteLoc for the caller.
    ''' </summary>
    Private Sub Leer_Loc()
        Try
            bolExisteLoc = False
            lblLoc.Text = ""
            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()

            strLoc = "SELECT * FROM OpeLoc WHERE OpeLoc_Cve = @Cve"

            'Command Object"
            cmdLoc = New SqlCommand(strLoc, cnnBDOpeLoc)
            cmdLoc.Parameters.AddWithValue("@Cve", ParametroStr(txtLoc.Text))
            dapLoc.SelectCommand = New SqlCommand(strLoc, cnnBDOpeLoc)

            darLoc = cmdLoc.ExecuteReader()

            If darLoc.HasRows = True Then
                If darLoc.Read Then
                    Try
                        lblLoc.Text = darLoc.GetString(1).Trim
                    Catch ex As Exception
                    End Try
                    bolExisteLoc = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdLoc.Dispose()
            dapLoc.Dispose()
            darLoc.Close()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the location picker. A chosen key written to txtLoc fires TextChanged, which runs the
    ''' filtered analysis once the key is full length.
    ''' </summary>
    Private Sub ConsultarLocalizacionesToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConsultarLocalizacionesToolStripMenuItem1.Click
        Dim ofrmIar_ConsultarLocs As New frmIar_ConsultarLocs()
        ofrmIar_ConsultarLocs.ShowDialog()

        If modClaveLoc = "" Then
            Me.txtLoc.Focus()
            Exit Sub
        End If

        Me.txtLoc.Text = modClaveLoc
        Me.txtLoc.Focus()
    End Sub

    ''' <summary>
    ''' Clears the location filter and reruns the unfiltered analysis.
    ''' </summary>
    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        txtLoc.Text = ""
        lblLoc.Text = ""
        Calcular_Ajustes()

        txtLoc.Focus()
    End Sub

    ''' <summary>
    ''' Rebuilds OpeVta from the file, then reruns the analysis without a location filter. Unlike
    ''' Calcular_Ajustes, this path adds no VENTA NETA row and orders rows in SQL.
    ''' </summary>
    Private Sub CalcularToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcularToolStripButton.Click
        Calcular_Ventas()
        strCdx = "SELECT * FROM vwVtaAlmTip ORDER BY aALm, aTip"
        Exhibe_Cdx()
        Calcular_Porcentajes()
        ' Runs after Calcular_Porcentajes and before Exhibe_totales. It overwrites aCto, aDif and
        ' aPor, so the totals use the recomputed costs.
        Calcular_CostoDeVenta()
        Exhibe_totales()
        Asigna_Ventas()
        strCdx = "SELECT * FROM vwCydAB2 ORDER BY aPlu"
        Exhibe_Cdx()

        Calcular_Porcentajes2()
    End Sub

    ''' <summary>
    ''' Builds the report heading, picks the report number, passes totals and davCdx to the report
    ''' form through module variables, and records the action once that form closes.
    ''' </summary>
    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        modFiltros = ""
        modFiltros = modFiltros + "   " + modNumLoc + " " + modNomLoc
        ' chkRep2 takes precedence over chkAjuPlu, which takes precedence over chkRep1. With none
        ' checked, report 25 is used.
        If chkRep2.Checked = True Then
            modRep = 30
            modFiltros = modFiltros + "   - POR ALMACEN - CONSOLIDADO"
        Else
            If chkAjuPlu.Checked = True Then
                modRep = 48
                If txtLoc.Text = "" Then
                    modFiltros = modFiltros + "   - ANALISIS DE AJUSTES"
                Else
                    modFiltros = modFiltros + "   - ANALISIS DE AJUSTES  -  LOC " & txtLoc.Text & " " & Me.lblLoc.Text.Trim
                End If
            Else
                If chkRep1.Checked = True Then
                    modRep = 29
                    modFiltros = modFiltros + "   - POR ALMACEN - ANALISIS DE AJUSTES"
                Else
                    modRep = 25
                    modFiltros = modFiltros + "   - POR ALMACEN"
                End If
            End If

        End If
        modFecVta = "Venta del día: " & datFecVta.ToShortDateString
        modPorc = decTotPor
        ' The adjustment is passed as the label's formatted text, not as the decimal total.
        modAju = Me.lblAju.Text
        modVnc = decVnc
        modDecIva = decTotIva
        modIvaVnc = decIvaVnc
        modDataView = davCdx
        Dim ofrmIar_ImpReportes As New frmIar_ImpReportes()
        ofrmIar_ImpReportes.ShowDialog()

        ' strTipo and strActividad must be set before Registra_seguridad, which records the
        ' report.
        strTipo = "R"
        strActividad = "Reporte: Analisis de la venta por almacen/tipo."
        Registra_seguridad()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

End Class
End Namespace
