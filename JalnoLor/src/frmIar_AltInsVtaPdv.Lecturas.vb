' Reads the recipe, basic-ingredient, PLU and sales tables into form-level fields, data sets and
' views, and from them computes a recipe's unit cost and posts sold SKUs as ingredient quantities.
' The single-row readers (Leer_Rec, Leer_decFr, Leer_decPlu, Leer_Plu) run on cnnBDOpeRec or
' cnnBDOpeBas but never open them, so the caller must open them first; Cuantifica_Vta opens
' cnnBDOpeBas for the whole pass. The bulk loaders fill a DataSet and expose its DefaultView.
' Cuantifica_Vta reads dasVta and davVta, so Cargar_Vta must run before it. Leer_Rec must run
' before Calcular_CostoUnitarioReceta and Leer_decPlu, because they use decPmi and strTip.
#Region "Imports"

Imports System
Imports System.Data
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

#End Region

Namespace JalnoLor
Partial Public Class frmIar_AltInsVtaPdv
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Looks up one OpeRec row by strClaveRec and copies columns by position into fields: 10 to
    ''' decPmi, 11 to decPreVta, 12 and 13 to decPorCto1 and decPorCto2, and 8 to strTip.
    ''' bolExisteRec becomes True only when a row was actually read.
    ''' </summary>
    Private Sub Leer_Rec()

        Try

            ' Reset first so that a key with no row does not keep the previous recipe's type and
            ' existence flag.
            bolExisteRec = False
            strTip = "0"
            strRec = "SELECT * FROM OpeRec" & " WHERE OpeRec_Cve = " & PreparaStr(strClaveRec)
            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)
            darRec = cmdRec.ExecuteReader
            If darRec.HasRows Then
                If darRec.Read Then
                    Try
                        ' Each column has its own Try, so a NULL (GetDecimal throws on DBNull) or
                        ' a type mismatch zeroes only that field and the remaining columns are
                        ' still read.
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

                    Try
                        strTip = darRec.GetString(8)
                    Catch ex As Exception

                        strTip = "0"
                    End Try


                    bolExisteRec = True
                End If
            End If

        Catch ex As Exception
            ' Errors are reported according to mMet: 0 shows a message box, 1 writes strMsgLog
            ' through Grabar_ErrLog, and any other value drops the error silently. The other
            ' methods use the same handling.
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            ' The reader is closed here because a SqlConnection allows only one open reader by
            ' default, and the other readers reuse these connections.
            If darRec IsNot Nothing Then darRec.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Only tests whether OpeAnv has any row for the date picked in dtpFecha and sets bolExisteAnv;
    ''' no row values are read. It opens and closes its own connection.
    ''' </summary>
    Private Sub Leer_Anv()

        ' The date becomes yyyyMMdd text, the form that is compared against OpeAnv_Fec.
        strFechag = Format(dtpFecha.Value.Date, "yyyyMMdd")

        Try

            bolExisteAnv = False
            dasAnv.Clear()

            cnnBDOpeAnv.ConnectionString = modstrcnnBDOpe
            cnnBDOpeAnv.Open()

            ' When the 89th character of modVecFac is "1", the match is also limited to the branch
            ' number in lblNumLoc; otherwise a row for that date from any branch counts.
            If Mid(modVecFac, 89, 1) = "1" Then
                strAnv = "SELECT * FROM OpeAnv" & _
                         " WHERE OpeAnv_Fec = " & PreparaStr(strFechag) & _
                         " AND OpeAnv_NumSuc = " & PreparaStr(lblNumLoc.Text)
            Else
                strAnv = "SELECT * FROM OpeAnv" & _
                         " WHERE OpeAnv_Fec = " & PreparaStr(strFechag)
            End If


            cmdAnv = New SqlCommand(strAnv, cnnBDOpeAnv)
            dapAnv.SelectCommand = New SqlCommand(strAnv, cnnBDOpeAnv)
            darAnv = cmdAnv.ExecuteReader
            If darAnv.HasRows Then
                bolExisteAnv = True

            End If

        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select

        Finally
            cmdAnv.Dispose()
            dapAnv.Dispose()
            If darAnv IsNot Nothing Then darAnv.Close()
            cnnBDOpeAnv.Close()
            ' The connection is closed and disposed here, so each call sets ConnectionString again
            ' before opening it.
            cnnBDOpeAnv.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Sums the cost of every vwCdx line of recipe strClaveRec into three buckets, then adds
    ''' overheads to get decCtoUni. A line's cost is its volume times (1 + aPde/100) times a unit
    ''' price. For keys starting with "4", that price is a basic cost divided by decFr; for other
    ''' keys it is the line's aPan.
    ''' </summary>
    Private Sub Calcular_CostoUnitarioReceta()

        Try
            strCdxPru = "SELECT * FROM vwCdx" & " WHERE aCve = " & PreparaStr(strClaveRec)
            dapCdxPru.SelectCommand = New SqlCommand(strCdxPru, cnnBDOpeCdxPru)
            ' Fill opens and closes cnnBDOpeCdxPru by itself when it is closed, so this method
            ' does not open it.
            dasCdxPru = New DataSet
            dapCdxPru.SelectCommand.CommandTimeout = mTimeOut
            dapCdxPru.Fill(dasCdxPru, "tabCdxPru")
            datCdxPru = dasCdxPru.Tables("tabCdxPru")

            If Not dasCdxPru Is Nothing Then
                davCdxPru = New DataView
                davCdxPru = dasCdxPru.Tables("tabCdxPru").DefaultView
                ' Only decCtoRec is zeroed here. decCtoMap, decCtoMao and decCtoEqu are only added
                ' to, so they carry whatever values they held on entry.
                decCtoRec = 0

                For intJ = 0 To davCdxPru.Count - 1

                    ' A failing line is reported and skipped, and the loop goes on with the next
                    ' line.
                    Try
                        dr2 = dasCdxPru.Tables("tabCdxPru").Rows(intJ)

                        Try
                            ' A missing or non-numeric aPde becomes 0, which makes the surcharge
                            ' factor exactly 1.
                            decPde = CDec(dr2.Item("aPde"))
                        Catch ex As Exception
                            decPde = 0
                        End Try

                        ' Example for a "4" key: aVol 2, aPde 0, basic cost 30 and decFr 3 give 2
                        ' × 1 × (30/3) = 20.
                        If Mid$(CStr(dr2.Item("aIns")), 1, 1) = "4" Then

                            strClaveBas = CStr(dr2.Item("aIns"))
                            claCtoBas.ClaveBasico = strClaveBas
                            claCtoBas.Calcular_CostoBasico()
                            decCtoBas = claCtoBas.CostoBasico
                            ' decFr is preset to 1 so the divisor stays 1 when Leer_decFr finds no
                            ' OpeBas row. A stored 0 makes the decimal division throw, and the
                            ' line is skipped through the outer handler.
                            decFr = 1
                            Leer_decFr()
                            decCto = CDec((dr2.Item("aVol") * (1 + (decPde / 100))) * (decCtoBas / decFr))

                            ' In this branch the first character is always "4", so the cost always
                            ' goes to decCtoMap.
                            Select Case Val(Mid$(CStr(dr2.Item("aIns")), 1, 1))
                                Case 0, 1, 4
                                    decCtoMap = decCtoMap + decCto
                                Case 2
                                    decCtoMao = decCtoMao + decCto
                                Case 3
                                    decCtoEqu = decCtoEqu + decCto
                            End Select
                        Else

                            Try
                                ' Example: aVol 2, aPde 10 and aPan 5 give 2 × 1.1 × 5 = 11. An
                                ' error here is swallowed without any report, so the line adds
                                ' nothing.
                                decCto = CDec((dr2.Item("aVol") * (1 + (decPde / 100))) * dr2.Item("aPan"))

                                ' The bucket comes from the key's first character: 0, 1 or 4 goes
                                ' to decCtoMap, 2 to decCtoMao and 3 to decCtoEqu. Digits 5 to 9
                                ' match no case and are dropped. A non-digit makes Val return 0,
                                ' so it lands in decCtoMap.
                                Select Case Val(Mid$(CStr(dr2.Item("aIns")), 1, 1))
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
                        Select Case mMet
                            Case 0
                                MessageBox.Show(ex.Message.ToString)
                            Case 1
                                strMsgLog = ex.Message.ToString
                                Grabar_ErrLog()
                        End Select
                    End Try
                Next

                decCtoDir = decCtoMap + decCtoMao + decCtoEqu
                ' decPmi comes from Leer_Rec. modDecUsoHer and modDecInd are percentages applied
                ' to the decCtoMao and decCtoMap buckets.
                decManInt = decCtoMao * (decPmi / 100)
                decUsoHer = decCtoMao * (modDecUsoHer / 100)
                decCtoInd = decCtoMap * (modDecInd / 100)

                ' Example: Map 100, Mao 50, Equ 0, decPmi 20, modDecUsoHer 10 and modDecInd 5 give
                ' 10 + 5 + 5 of overhead, so the unit cost is 170.
                decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decManInt + decUsoHer + decCtoInd

            End If

        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select

        Finally
            dapCdxPru.Dispose()
            dasCdxPru.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Reads column 9 of the OpeBas row for strClaveBas into decFr on cnnBDOpeBas. With no row,
    ''' decFr keeps the caller's value; with a NULL, it is set to 1.
    ''' </summary>
    Private Sub Leer_decFr()

        Try

            strBas = "SELECT * FROM OpeBas" & " WHERE OpeBas_Cve = " & PreparaStr(strClaveBas)
            cmdBas = New SqlCommand(strBas, cnnBDOpeBas)
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpeBas)
            darBas = cmdBas.ExecuteReader
            If darBas.HasRows Then
                If darBas.Read Then
                    Try
                        decFr = darBas.GetDecimal(9)
                    Catch ex As Exception
                        decFr = 1
                    End Try

                End If
            End If

        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            If darBas IsNot Nothing Then darBas.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Reads column 2 of the vwPluDif row whose aTip matches strTip into decPlu. strTip is "0" when
    ''' Leer_Rec found no type. decPlu stays 0 when there is no row or the value is not an Int32.
    ''' </summary>
    Private Sub Leer_decPlu()

        Try
            decPlu = 0
            strBas = "SELECT * FROM vwPluDif" & " WHERE aTip = " & PreparaStr(strTip)
            cmdBas = New SqlCommand(strBas, cnnBDOpeBas)
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpeBas)
            darBas = cmdBas.ExecuteReader
            If darBas.HasRows Then
                If darBas.Read Then
                    Try
                        decPlu = darBas.GetInt32(2)
                    Catch ex As Exception
                        decPlu = 0
                    End Try

                End If
            End If

        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            If darBas IsNot Nothing Then darBas.Close()

        End Try

    End Sub

    ''' <summary>
    ''' Finds the OpePlu row for strNumPlu and loads its long name (column 1) and short name (column
    ''' 2), both trimmed and passed through EliminaComillas. bolExistePluK is True only when a row
    ''' was read.
    ''' </summary>
    Private Sub Leer_Plu()

        Try

            bolExistePluK = False
            strBas = "SELECT * FROM OpePlu" & " WHERE OpePlu_Plu = " & PreparaStr(strNumPlu)
            cmdBas = New SqlCommand(strBas, cnnBDOpeBas)
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpeBas)
            darBas = cmdBas.ExecuteReader
            If darBas.HasRows Then
                If darBas.Read Then
                    Try
                        strNomPlu = darBas.GetString(1).Trim

                    Catch ex As Exception
                        strNomPlu = ""
                    End Try
                    strNomPlu = EliminaComillas(strNomPlu)

                    Try
                        strNcoPlu = darBas.GetString(2).Trim
                    Catch ex As Exception
                        strNcoPlu = ""
                    End Try

                    strNcoPlu = EliminaComillas(strNcoPlu)
                    ' The short name is cut to its first 12 characters; a 15-character name keeps
                    ' characters 1 to 12.
                    If Len(strNcoPlu) > 12 Then
                        strNcoPlu = Mid(strNcoPlu, 1, 12)
                    End If
                    ' Reasignar_NombreLargo runs only when a row was read, after both names are
                    ' set.
                    Reasignar_NombreLargo()
                    bolExistePluK = True

                End If
            End If

        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            If darBas IsNot Nothing Then darBas.Close()

        End Try

    End Sub

    ''' <summary>
    ''' Runs the query already held in strVta, which the caller must set, into table tabVta with
    ''' timeout mTimeOut. It leaves dasVta and davVta for Cuantifica_Vta.
    ''' </summary>
    Private Sub Cargar_Vta()

        Try

            ' Clear empties the data set left by the previous call before it is replaced by a new
            ' one.
            dasVta.Clear()

            cnnBDOpeVta.ConnectionString = modstrcnnBDOpe
            cnnBDOpeVta.Open()

            dapVta.SelectCommand = New SqlCommand(strVta, cnnBDOpeVta)

            dasVta = New DataSet
            dapVta.SelectCommand.CommandTimeout = mTimeOut
            dapVta.Fill(dasVta, "tabVta")

            datVta = dasVta.Tables("tabVta")

            ' This check always passes, because dasVta was just assigned a new DataSet.
            If Not dasVta Is Nothing Then
                davVta = New DataView
                davVta = dasVta.Tables("tabVta").DefaultView
            End If

        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapVta.Dispose()
            dasVta.Dispose()
            cnnBDOpeVta.Close()
            cnnBDOpeVta.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Same loading pattern as Cargar_Vta, but for the query in strCta, into tabCta, dasCta and
    ''' davCta, on a connection it opens and closes itself.
    ''' </summary>
    Private Sub Cargar_Cta()

        Try

            dasCta.Clear()

            cnnBDOpeCta.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCta.Open()

            dapCta.SelectCommand = New SqlCommand(strCta, cnnBDOpeCta)

            dasCta = New DataSet
            dapCta.SelectCommand.CommandTimeout = mTimeOut
            dapCta.Fill(dasCta, "tabCta")

            datCta = dasCta.Tables("tabCta")

            If Not dasCta Is Nothing Then
                davCta = New DataView
                davCta = dasCta.Tables("tabCta").DefaultView
            End If

        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapCta.Dispose()
            dasCta.Dispose()
            cnnBDOpeCta.Close()
            cnnBDOpeCta.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Loads the vwCyd rows whose aPtr equals strCveCta into dasAju and davAju.
    ''' </summary>
    Private Sub Cargar_Ajustes()

        Try
            bolExisteAju = False
            dasAju.Clear()

            strAju = "SELECT * FROM vwCyd" & " WHERE aPtr = " & PreparaStr(strCveCta)

            dapAju.SelectCommand = New SqlCommand(strAju, cnnBDOpeAju)

            dasAju = New DataSet
            dapAju.SelectCommand.CommandTimeout = mTimeOut
            dapAju.Fill(dasAju, "tabAju")

            datAju = dasAju.Tables("tabAju")

            ' dasAju was just created, so bolExisteAju becomes True whenever Fill succeeds, even
            ' with zero rows. It signals that the query ran, not that rows were found.
            If Not dasAju Is Nothing Then
                davAju = New DataView
                davAju = dasAju.Tables("tabAju").DefaultView
                bolExisteAju = True

            End If

        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapAju.Dispose()
            dasAju.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Takes the sale date from characters 41 to 46 of the first line of file strOrder1 under
    ''' strPathIar, read through file number 1.
    ''' </summary>
    Private Sub Obtener_fecha()

        intReg = 0
        strFecVta = ""

        Try
            FileOpen(1, strPathIar & "\" & strOrder1, OpenMode.Input)
            Do While Not EOF(1)
                strLinea = LineInput(1)
                ' intReg starts at 0, so the first line is always the one taken and the loop exits
                ' at once; intMax therefore ends at 0.
                If intReg = 0 Then
                    strFecVta = Mid(strLinea, 41, 6)
                    Exit Do
                Else
                    intReg = intReg + 1
                End If
            Loop
        Catch ex As Exception

        Finally
            ' FileClose runs in Finally so file number 1 is released even if reading fails.
            FileClose(1)
        End Try

        intMax = intReg

        Try
            ' The six characters are read as MMDDYY and reordered for DateSerial(year, month,
            ' day). Val turns blanks or non-digits into 0.
            datFecVta = DateSerial(CInt(Val(Mid(strFecVta, 5, 2))), _
                  CInt(Val(Mid(strFecVta, 1, 2))), _
                  CInt(Val(Mid(strFecVta, 3, 2))))
        Catch ex As Exception
            ' If DateSerial throws, the current date is used instead.
            datFecVta = Today
        End Try


    End Sub

    ''' <summary>
    ''' Walks every loaded sale row. Recipe rows (aUpc "0") go to Cuantifica_Receta, and if any SKU
    ''' row (aUpc "1") was seen, each PLU-to-SKU line is posted as a quantity of its ingredient per
    ''' point of sale and warehouse.
    ''' </summary>
    Private Sub Cuantifica_Vta()

        intMax = davVta.Count
        ' intMax must hold the row count before Parametros_ProgressBar runs, because the bar then
        ' steps once per sale row.
        Call Parametros_ProgressBar()
        If davVta.Count > 0 Then

            Try
            ' Five connections stay open for the whole pass so helpers such as Leer_decFr can
            ' reuse cnnBDOpeBas. There is no Catch, so a failure propagates after Finally closes
            ' them, and PBar1 stays visible.
            cnnBDOpeInsRec.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsRec.Open()

            cnnBDOpeBas.ConnectionString = modstrcnnBDOpe
            cnnBDOpeBas.Open()

            cnnBDOpeInsBas.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsBas.Open()

            cnnBDOpeInsC.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsC.Open()

            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            bolSku = False
            For intI = 0 To davVta.Count - 1
                PBar1.PerformStep()
                ' intR and dr1 hand the current sale row to Cuantifica_Receta.
                intR = intI
                dr1 = dasVta.Tables("tabVta").Rows(intI)
                strStaUpc = CStr(dr1.Item("aUpc"))
                ' Any other aUpc value is ignored.
                Select Case strStaUpc
                    Case "0"
                        Call Cuantifica_Receta()
                    Case "1"
                        bolSku = True
                End Select

            Next

            If bolSku Then
                Call Cargar_VtaSkus()
                Call Cargar_Insumos()

                For intI = 0 To davPlu.Count - 1

                    strClavePos = CStr(davPlu(intI).Item("aPos"))
                    strClaveLoc = CStr(davPlu(intI).Item("aLoc"))
                    strClavePlu = CStr(davPlu(intI).Item("aPlu"))
                    strNumSku = CStr(davPlu(intI).Item("aSku").Trim)

                    decCan = CDec(davPlu(intI).Item("aCan"))

                    ' "001" is the fallback warehouse when no sale row matches the SKU line's
                    ' point of sale, location and PLU.
                    strClaveAlm = "001"
                    For intK = 0 To davVta.Count - 1
                        If strClavePos = davVta.Item(intK).Item("aPos") And _
                           strClaveLoc = davVta.Item(intK).Item("aLoc") And _
                           strClavePlu = davVta.Item(intK).Item("aPlu") Then
                            strClaveAlm = CStr(davVta.Item(intK).Item("aAlm"))
                            Exit For
                        End If
                    Next

                    For intJ = 0 To davIns.Count - 1
                        Try
                            If strNumSku = davIns.Item(intJ).Item("aUpc").Trim Then
                                strClaveIns = CStr(davIns.Item(intJ).Item("aCve"))

                                ' The key joins point of sale, ingredient and warehouse, so the
                                ' same ingredient is tracked separately for each of them.
                                strCveInsC = strClavePos & strClaveIns & strClaveAlm

                                Call Leer_InsumoCuant()
                                decCto = CDec(davIns.Item(intJ).Item("aPco"))
                                decCanIns = decCan
                                decUnitIns = decCto
                                ' Example: an existing quantity of 3 plus 2 sold gives decCanIns
                                ' 5, and an aPco of 10 gives decUnitIns 50. A new row instead gets
                                ' quantity 2 and decUnitIns 10.
                                If bolExisteIns Then
                                    decCanIns = decCanA + decCan
                                    decUnitIns = decUnitIns * decCanIns
                                    Call Modifica_InsumoCuant()
                                Else
                                    decCanIns = decCan
                                    decUnitIns = decCto
                                    Call Alta_InsumoCuant()
                                End If
                                ' Only the first ingredient whose aUpc matches the SKU is posted;
                                ' errors for an ingredient are swallowed.
                                Exit For

                            End If
                        Catch ex As Exception

                        End Try
                    Next

                Next

            End If

            Finally
            cnnBDOpeInsRec.Dispose()
            cnnBDOpeInsRec.Close()

            cnnBDOpeBas.Dispose()
            cnnBDOpeBas.Close()

            cnnBDOpeInsBas.Dispose()
            cnnBDOpeInsBas.Close()

            cnnBDOpeInsC.Dispose()
            cnnBDOpeInsC.Close()

            cnnBDOpe.Dispose()
            cnnBDOpe.Close()
            End Try

        End If

        ' The progress bar is hidden only when the method completes without an exception.
        PBar1.Visible = False

    End Sub

    ''' <summary>
    ''' Loads the vwCdx rows with a non-empty aSku from the database named by strCnnBd. SQL Server's
    ''' LEN ignores trailing spaces, so an all-blank SKU counts as empty. No CommandTimeout is set,
    ''' so the SqlCommand default applies.
    ''' </summary>
    Private Sub Cargar_VtaSkus()

        Try

            cnnBDPdv.ConnectionString = strCnnBd
            cnnBDPdv.Open()

            strPlu = "SELECT * FROM vwCdx" & " WHERE NOT LEN(aSku) = '0'"

            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDPdv)

            dasPlu = New DataSet
            dapPlu.Fill(dasPlu, "tabPlu")

            datPlu = dasPlu.Tables("tabPlu")

            If Not dasPlu Is Nothing Then
                davPlu = New DataView
                davPlu = dasPlu.Tables("tabPlu").DefaultView


            End If

        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapPlu.Dispose()
            dasPlu.Dispose()
            cnnBDPdv.Close()
            cnnBDPdv.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Loads every vwIns row once into davIns; Cuantifica_Vta then matches SKUs against it in
    ''' memory.
    ''' </summary>
    Private Sub Cargar_Insumos()

        Try

            cnnBDOpeIns.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIns.Open()

            strIns = "SELECT * FROM vwIns "

            dapIns.SelectCommand = New SqlCommand(strIns, cnnBDOpeIns)

            dasIns = New DataSet
            dapIns.Fill(dasIns, "tabIns")

            datIns = dasIns.Tables("tabIns")

            If Not dasIns Is Nothing Then
                davIns = New DataView
                davIns = dasIns.Tables("tabIns").DefaultView
            End If

        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapIns.Dispose()
            dasIns.Dispose()
            cnnBDOpeIns.Close()
            cnnBDOpeIns.Dispose()
        End Try

    End Sub

End Class
End Namespace
