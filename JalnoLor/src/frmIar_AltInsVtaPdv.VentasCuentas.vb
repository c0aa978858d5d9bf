' Computes per-item sales figures. Calcular_Ventas reads sale detail rows from davCdx and skips
' voided rows, rows whose PLU starts with "88", and modifier rows. For each remaining row,
' Crear_PluVta looks up location, POS, reference table and recipe or UPC, then derives cost, VAT,
' adjustment share and margin and writes them with Grabar_PluVta. Rows that cannot be matched are
' logged with Grabar_Vnc. The methods pass data through form-level fields such as strNumPlu,
' decSubPlu, decSubVta and decCor, so each helper reads what the previous step left there and the
' call order matters.
Imports System.Data.OleDb
Imports ZipForge
Imports dllActualizaBDOpe

Namespace JalnoLor
Partial Public Class frmIar_AltInsVtaPdv
    Inherits System.Windows.Forms.Form

#Region "ventas"

    ''' <summary>
    ''' Clears previous results, writes the account rows and loads davCdx before opening any
    ''' connection. Crear_Cuentas opens and closes cnnBDOpe itself, so it must run before cnnBDOpe
    ''' is opened here, because opening an already open OleDbConnection throws. All connections use
    ''' the same connection string.
    ''' </summary>
    Private Sub Calcular_Ventas()
        Borrar_Ventas()
        Borrar_CuantVta()
        Borrar_Anv()
        Crear_Cuentas()
        Cargar_Cdx()
        ChDir(strPathIar)
        cnnBDOpe.ConnectionString = modstrcnnBDOpe
        cnnBDOpe.Open()
        cnnBDOpePos.ConnectionString = modstrcnnBDOpe
        cnnBDOpePos.Open()
        cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
        cnnBDOpeLoc.Open()
        cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
        cnnBDOpeIar.Open()
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()
        cnnBDOpeBas.ConnectionString = modstrcnnBDOpe
        cnnBDOpeBas.Open()
        cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
        cnnBDOpePlu.Open()
        cnnBDOpeCta.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCta.Open()
        cnnBDRec.ConnectionString = modstrcnnBDOpe
        cnnBDRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()
        cnnBDOpeIva.ConnectionString = modstrcnnBDOpe
        cnnBDOpeIva.Open()
        cnnBDOpeIns.ConnectionString = modstrcnnBDOpe
        cnnBDOpeIns.Open()
        cnnBDOpeInsC.ConnectionString = modstrcnnBDOpe
        cnnBDOpeInsC.Open()
        cnnBDUpc.ConnectionString = modstrcnnBDOpe
        cnnBDUpc.Open()
        Try
        ' Running totals over counted rows; Crear_PluVta resets these same fields to the current
        ' line's values, so after each call they no longer hold the sum of earlier rows.
        decTotVta = 0
        decTotPlu = 0
        For intI = 0 To davCdx.Count - 1
            ' Each column is read in its own Try, so a missing column or null value becomes a
            ' neutral default (empty string or 0) instead of stopping the run.
            Try
                strTPos = davCdx(intI).Item("aPos")
            Catch ex As Exception
                strTPos = ""
            End Try
            Try
                strNumPlu = davCdx(intI).Item("aPlu")
            Catch ex As Exception
                strNumPlu = ""
            End Try
            Try
                strNomPlu = davCdx(intI).Item("aNomPluL").Trim
                strNomPlu = EliminaComillas(strNomPlu)
            Catch ex As Exception
                strNomPlu = ""
            End Try
            strNomPlu = EliminaComillas(strNomPlu)
            Try
                strNcoPlu = davCdx(intI).Item("aNomPluC").Trim
                strNcoPlu = EliminaComillas(strNcoPlu)
            Catch ex As Exception
                strNcoPlu = ""
            End Try
            ' The short name is cut to its first 12 characters, so "CHOCOLATE CALIENTE" becomes
            ' "CHOCOLATE CA".
            If Len(strNcoPlu) > 12 Then
                strNcoPlu = Mid(strNcoPlu, 1, 12)
            End If
            strNcoPlu = EliminaComillas(strNcoPlu)
            Reasignar_NombreLargo()
            Try
                strHora = davCdx(intI).Item("aHor")
                ' Colons are removed, so "14:30:05" becomes "143005".
                strHora = Replace(strHora, ":", "")
            Catch ex As Exception
                strHora = ""
            End Try
            Try
                strLocal = davCdx(intI).Item("aLoc")
            Catch ex As Exception
                strLocal = ""
            End Try
            Try
                decSubPlu = davCdx(intI).Item("aCan")
            Catch ex As Exception
                decSubPlu = 0
            End Try
            Try
                decSubVta = davCdx(intI).Item("aSub")
            Catch ex As Exception
                decSubVta = 0
            End Try
            ' Per-row results are reset so values from the previous row do not carry into this
            ' one.
            decCtoVta = 0
            decDif = 0
            decPor = 0
            Try
                decSubCalc = davCdx(intI).Item("aSubCalc")
            Catch ex As Exception
                decSubCalc = 0
            End Try
            Try
                decDscCalc = davCdx(intI).Item("aDscCalc")
            Catch ex As Exception
                decDscCalc = 0
            End Try
            Try
                decIvaCalc = davCdx(intI).Item("aIvaCalc")
            Catch ex As Exception
                decIvaCalc = 0
            End Try
            Try
                strNumSku = davCdx(intI).Item("aSku").Trim
            Catch ex As Exception
                strNumSku = ""
            End Try
            decCtoAju = 0
            strStaUpc = "0"
            decAjuTot = 0
            strSta = "0"
            Try
                strMod = davCdx(intI).Item("aMod")
            Catch ex As Exception
                strMod = ""
            End Try
            'se agraga regla para modificadores
            If Not davCdx(intI).Item("aVod") = "V" Then
                '2008.08.21
                If Not Mid(strNumPlu, 1, 2) = "88" Then
                    ' Only rows that are not voided (aVod "V"), whose PLU does not start with "88"
                    ' and that are not modifiers (aMod "1") reach this point.
                    If strMod <> "1" Then
                        decTotPlu = decTotPlu + decSubPlu
                        decTotVta = decTotVta + decSubVta
                        ' A zero quantity is treated as 1 only for the unit-price division; the
                        ' totals above already added the original 0.
                        If decSubPlu = 0 Then
                            decSubPlu = 1
                        End If
                        ' With VAT-included prices (modIvi "1") the VAT is divided out; aSub 116,
                        ' aCan 2, modIva 16 gives 58 / 1.16 = 50.0000 after rounding to four
                        ' places.
                        decPreUni = decSubVta / decSubPlu
                        If modIvi = "1" Then
                            decPreUni = decPreUni / (1 + (modIva / 100))
                        End If
                        decPreUni = Math.Round(decPreUni, 4)
                        Try
                            ' Character 101 of modVecCom switches on reading the POS before
                            ' Crear_PluVta runs.
                            If Mid(modVecCom, 101, 1) = "1" Then
                                Leer_Pos()
                            End If
                            ' This is a text comparison: an empty location or one outside "1".."U"
                            ' falls back to "1", so both "" and "Z" become "1".
                            If strLocal < "1" Or strLocal > "U" Then strLocal = "1"
                            ' Clearing strUpc keeps Crear_PluVta's messages from showing the
                            ' previous row's UPC.
                            If strNumSku = "" Then strUpc = ""
                            ' An exception while processing a line is swallowed so the remaining
                            ' rows still run; that line leaves no message.
                            Crear_PluVta()
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        Next
        Finally
        ' Runs whether or not the loop throws, closing and disposing each connection in the order
        ' they were opened.
        cnnBDOpe.Close()
        cnnBDOpe.Dispose()
        cnnBDOpePos.Close()
        cnnBDOpePos.Dispose()
        cnnBDOpeLoc.Close()
        cnnBDOpeLoc.Dispose()
        cnnBDOpeIar.Close()
        cnnBDOpeIar.Dispose()
        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()
        cnnBDOpeBas.Close()
        cnnBDOpeBas.Dispose()
        cnnBDOpePlu.Close()
        cnnBDOpePlu.Dispose()
        cnnBDOpeCta.Close()
        cnnBDOpeCta.Dispose()
        cnnBDRec.Close()
        cnnBDRec.Dispose()
        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()
        cnnBDOpeIva.Close()
        cnnBDOpeIva.Dispose()
        cnnBDOpeIns.Close()
        cnnBDOpeIns.Dispose()
        cnnBDOpeInsC.Close()
        cnnBDOpeInsC.Dispose()
        cnnBDUpc.Close()
        cnnBDUpc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Processes the sale line held in the shared fields. A failed lookup (location, POS, recipe,
    ''' UPC, alternate UPC or reference table) writes a message cut to 50 characters through
    ''' Grabar_Vnc and returns without writing a sale.
    ''' </summary>
    Private Sub Crear_PluVta()
        ' The key is the POS type followed by the PLU, so "01" and "1234" give "011234".
        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        Leer_Loc()
        If bolExisteLoc = False Then
            strComent = strUpc & "  " & strLocal & " No Existe localización"
            strComent = Mid(strComent, 1, 50)
            Grabar_Vnc()
            Exit Sub
        End If
        Leer_Pos()
        If bolExistePos = False Then
            strComent = strUpc & "  " & strTPos & " No Existe Pos "
            strComent = Mid(strComent, 1, 50)
            Grabar_Vnc()
            Exit Sub
        End If

        Leer_TabRef()
        strClaveAlm = strNumAlm
        If bolExisteIar = True Then
            ' These fields are shared with Calcular_Ventas; resetting them makes the totals below
            ' hold only this line's quantity and amount.
            decTotPlu = 0
            decTotVta = 0
            decIva = 0
            decAjuSiva = 0
            decCtoAju = 0
            decCtoAB = 0
            ' Items without a SKU need a recipe keyed by "5" plus the PLU, so PLU "1234" looks for
            ' "51234".
            If strNumSku = "" Then
                strStaUpc = "0"
                strClaveRec = "5" & strNumPlu
                Leer_Rec()
                If bolExisteRec = False Then
                    strComent = strClaveRec & " No Existe Receta"
                    strComent = Mid(strComent, 1, 50)
                    Grabar_Vnc()
                    Exit Sub
                End If
            Else
                strStaUpc = "1"
            End If
            If strNumSku <> "" Then
                strStaUpc = "1"
                strUpc = strNumSku
                ' Character 65 of modVecFac forces lookup by UPC. Otherwise a UPC starting with
                ' "000000" is looked up by a code made of "0" plus characters 8 to 12, so
                ' "0000001234567" gives "023456".
                If Mid(modVecFac, 65, 1) = "1" Then
                    strIns = "SELECT * FROM OpeIns WHERE OpeIns_Upc = " & PreparaStr(strUpc.Trim)
                Else
                    If Mid(strUpc, 1, 6) = "000000" Then
                        strCveUpc = "0" & Mid(strUpc.Trim, 8, 5)
                        strIns = "SELECT * FROM OpeIns WHERE OpeIns_Cve = " & PreparaStr(strCveUpc)
                    Else
                        strIns = "SELECT * FROM OpeIns WHERE OpeIns_Upc = " & PreparaStr(strUpc.Trim)
                    End If
                End If
                Leer_Upc()
                If bolExisteUpc = False Then
                    strComent = strUpc & " No Existe Upc"
                    strComent = Mid(strComent, 1, 50)
                    Grabar_Vnc()
                    Exit Sub
                End If
                ' A found UPC counts as an existing recipe for the steps that follow.
                bolExisteRec = True
                ' When character 65 of modVecCom is "1" and strUpcAlt is not empty, the item is
                ' looked up again by that code; strUpcAnt keeps the first code for the message.
                If Mid(modVecCom, 65, 1) = "1" Then
                    If Len(strUpcAlt) <> 0 Then
                        strUpcAnt = strUpc
                        strUpc = strUpcAlt
                        strIns = "SELECT * FROM OpeIns WHERE OpeIns_Upc = " & PreparaStr(strUpc.Trim)

                        Leer_Upc()

                        If bolExisteUpc = False Then
                            strComent = strUpcAnt & " " & strUpc & " No Existe Upc Alterno"
                            strComent = Mid(strComent, 1, 50)
                            Grabar_Vnc()
                            Exit Sub
                        End If
                    End If
                End If
            Else
                strStaUpc = "0"
            End If
            Leer_PluVta()
            decTotPlu = decTotPlu + decSubPlu
            decTotVta = decTotVta + decSubVta
            ' The calculated discount adds to both the line's adjustment and decAju.
            decAjuTot = decAjuTot + decDscCalc
            decAju = decAju + decDscCalc
            If strNumSku = "" Then
                ' Recipe items are costed by Calcular_CostoDeVenta2. SKU items cost decCtoUpc plus
                ' unit cost times quantity, so 2.5 + 10 × 3 = 32.5.
                Calcular_CostoDeVenta2()
            Else
                decCtoVta = decCtoUpc + (decPco * decSubPlu)
            End If
            ' Saves decAju before the proportional share below changes it; decCorCta is used later
            ' for the VAT-included adjustment.
            decCorCta = decAju
            If modIvi = "1" Then
                If strNumSku = "" Then
                    decPorIva = modIva
                Else
                    decPorIva = decPorIvaUpc
                End If
            End If
            decAjuPlu = 0
            decAjuAB = decAjuPlu
            decCorTot = 0
            ' A nonzero decCor is spread over lines in proportion to their amount. With modIvi
            ' "1", decSubVta 100, decImp 400 and decCor 20 give decAjuPlu 5.00. Without it, the
            ' divisor also includes decIvaCta and the share is then grossed up by the VAT rate.
            If decCor <> 0 Then
                ' decCorTot keeps the unrounded decCor, which is put back further down when prices
                ' exclude VAT.
                decCorTot = decCor
                decCor = Math.Round(decCor, 2)
                decImp = Math.Round(decImp, 2)
                If decImp = 0 Then
                    decAju = 0
                    decAjuPlu = 0
                Else
                    If modIvi = "1" Then
                        decAjuPlu = (decSubVta / decImp) * decCor
                    Else
                        decAjuPlu = (decSubVta / (decImp + decIvaCta)) * decCor
                        decAjuPlu = decAjuPlu * (1 + (decPorIva / 100))
                    End If
                    decAjuPlu = Math.Round(decAjuPlu, 2)
                    decAju = Math.Round(decAju, 2)
                    decAju = decAju + decAjuPlu
                    decAju = Math.Round(decAju, 2)
                End If
                decAjuAB = decAjuPlu
                decTotVta = Math.Round(decTotVta, 2)
                If decTotVta = 0 Then
                    decCtoAju = 0
                Else
                    ' The cost of the adjustment follows the same ratio: decAju 5, decTotVta 100
                    ' and decCtoVta 40 give 2.0000.
                    decCtoAju = (decAju / decTotVta) * decCtoVta
                    decCtoAju = Math.Round(decCtoAju, 4)
                End If
                decCtoAB = decCtoAju
                ' If this computation throws, for instance on a zero decSubVta, decCtoAB falls
                ' back to 0.
                Try
                    decCtoAB = ((decAjuPlu / decSubVta) * (decSubPlu * decCtoUni))
                Catch ex As Exception
                    decCtoAB = 0
                End Try
            End If
            ' With VAT-included prices the VAT is taken out of the net amount: a net of 116 at 16%
            ' gives decIva 116 − 100 = 16 and decTot 100.
            If modIvi = "1" Then
                decIva = (decTotVta - decAju) - ((decTotVta - decAju) / (1 + (decPorIva / 100)))
                decDif = (decTotVta - decCtoVta - decAju) - decIva
                decTot = (decTotVta - decAju) - decIva
            Else
                decSubVtaIva = decSubVta * (decPorIva / 100)
                decTotCta = decImp + decIvaCta
                If decTotCta = 0 Then
                    decAjuVtaIva = 0
                Else
                    decAjuVtaIva = ((decSubVtaIva / decTotCta) * decCor)
                End If
                ' When character 122 of modVecCom is "1", VAT is 0 if the account has no VAT and
                ' otherwise the full rate on decSubVta. When it is not "1", VAT is charged on the
                ' amount after the line's adjustment.
                If Mid(modVecCom, 122, 1) = "1" Then
                    If decIvaCta = 0 Then
                        decIva = 0
                    Else
                        decIva = decSubVta * (decPorIva / 100)
                    End If
                Else
                    decIva = ((decSubVta - decAjuPlu) * (decPorIva / 100))
                End If
                decIva2 = decSubIva + decIva
                decDif = (decTotVta - decCtoVta) - decAju
                decTot = (decTotVta - decAju)
            End If
            decTot = Math.Round(decTot, 2)
            ' Cost as a percentage of the net sale, so a cost of 40 on 100 gives 40; a zero or
            ' negative net gives 0 and avoids dividing by it.
            If decTot <= 0 Then
                decPor = 0
            Else
                decPor = (decCtoVta / decTot) * 100
            End If
            If modIvi <> "1" Then
                decCor = decCorTot
                If decImp = 0 Then
                    decAjuTot = 0
                Else
                    decAjuTot = decAjuAntTot + decAjuPlu
                    decAjuTot = Math.Round(decAjuTot, 2)
                End If
            Else
                decAjuTot = decAju
            End If
            ' The order matters here: decTotVta takes this line's VAT before decIva is replaced by
            ' decIva2 for recording.
            If modIvi <> "1" Then
                decSubVtaIva = decSubVta * (1 + (decPorIva / 100))
                decSubVtaIva = Math.Round(decSubVtaIva, 2)
                decTotCta = decImp + decIvaCta
                If decTotCta = 0 Then
                    decAjuVtaIva = 0
                Else
                    decAjuVtaIva = ((decSubVtaIva / decTotCta) * decCorCta)
                End If
                decAjuVtaIva = Math.Round(decAjuVtaIva, 2)
                decVtaNet = (decSubVtaIva - decAjuVtaIva) / (1 + (decPorIva / 100))
                decIva = Math.Round(decIva, 2)
                decAju = Math.Round(decAju, 2)
                decTotVta = decTotVta + decIva
                decIva = decIva2
                decTotVta = Math.Round(decTotVta, 2)
            End If
            Grabar_PluVta()
            ' Unless character 67 of modVecCom is "1", the unit price decPreUni is written back.
            ' It goes to the recipe (no SKU, or SKU with character 76 of modVecFac set) or to
            ' OpeIns by code or UPC, using the same "000000" rule as the lookup.
            If Mid(modVecCom, 67, 1) <> "1" Then
                If strNumSku <> "" Then
                    If Mid(modVecFac, 76, 1) = "1" Then
                        strClaveRec = "5" & strNumPlu
                        Actualizar_PrecioRec()
                    Else
                        strCveUpc = strUpc.Trim
                        If Mid(strUpc, 1, 6) = "000000" Then
                            strCveUpc = "0" & Mid(strUpc.Trim, 8, 5)
                            strDatos = "UPDATE OpeIns SET OpeIns_Pve = " & PreparaStr(CStr(decPreUni)) & " WHERE OpeIns_Cve = " & PreparaStr(strCveUpc)
                            Actualizar_PrecioUpc()
                        Else
                            strDatos = "UPDATE OpeIns SET OpeIns_Pve = " & PreparaStr(CStr(decPreUni)) & " WHERE OpeIns_Upc = " & PreparaStr(strCveUpc)
                            Actualizar_PrecioUpc()
                        End If
                    End If
                Else
                    strClaveRec = "5" & strNumPlu
                    Actualizar_PrecioRec()
                End If
            End If
        Else
            ' Lines without a reference table add their quantity to decPnc and are logged.
            decPnc = decPnc + decSubPlu
            If Len(strUpc) = 0 Then
                strComent = " No Tabla de Referencia"
            Else
                strComent = strUpc & " No Tabla de Referencia"
            End If
            strComent = Mid(strComent, 1, 50)
            Grabar_Vnc()
        End If
    End Sub

#Region "cuentas"

    ''' <summary>
    ''' Rebuilds the account rows: clears them, loads davCta, sets mVta to 1 only when there are
    ''' rows, and writes one row per record through Grabar_Cta over cnnBDOpe, which it opens and
    ''' closes itself.
    ''' </summary>
    Private Sub Crear_Cuentas()
        Borrar_Ctas()
        ChDir(strPathIar)
        PBar1.PerformStep()
        Cargar_Ctas()
        If davCta.Count > 0 Then
            mVta = 1
        Else
            mVta = 0
        End If
        cnnBDOpe.ConnectionString = modstrcnnBDOpe
        cnnBDOpe.Open()
        intK = 0
        For intI = 0 To davCta.Count - 1
            Try
                strPtr = davCta(intI)("aCon").ToString
                ' Pads the value with zeros to five characters, so "42" becomes "00042". A value
                ' longer than five makes StrDup's count negative, which throws; the catch then
                ' sets strPtr to "00000" and strCve keeps its earlier value.
                strCve = StrDup(5 - (Len(strPtr)), "0") & strPtr
            Catch ex As Exception
                strPtr = "00000"
            End Try
            Try
                strCveCta = davCta(intI).Item("aCta").Trim
            Catch ex As Exception
                strCveCta = "000000"
            End Try
            Try
                decSubVta = davCta(intI).Item("aSub")
            Catch ex As Exception
                decSubVta = 0
            End Try
            Try
                decIva = davCta(intI).Item("aIva")
            Catch ex As Exception
                decIva = 0
            End Try
            Try
                decDsc = davCta(intI).Item("a94")
            Catch ex As Exception
                decDsc = 0
            End Try
            Grabar_Cta()
            ' Counts the rows passed to Grabar_Cta.
            intK = intK + 1
        Next
        cnnBDOpe.Close()
        cnnBDOpe.Dispose()
        Cursor.Current = Cursors.Default
    End Sub

#End Region


    ''' <summary>
    ''' Finds the quantity for the record in strLinea by following the five-character pointer at
    ''' column 112 through Leer_Or1. Modifier records (column 80 of strlin and column 45 of strLinea
    ''' both "m") are passed over by following their own pointer.
    ''' </summary>
    Private Sub Buscar_DecSubPlu()
        bolStatus = False
        strRcd = Mid(strLinea, 112, 5)
        decSubPlu = 0
        intSubPlu = 0
        ' The loop stops when a quantity is found, when the pointer is "00000", or after 101
        ' reads. If strLinea's pointer is already "00000", nothing is read and decSubPlu stays 0.
        Do Until bolStatus Or strRcd = "00000"
            Leer_Or1()
            If Mid(strlin, 80, 1) = "m" And Mid(strLinea, 45, 1) = "m" Then 'modificador
                strRcd = Mid(strlin, 112, 5)
            Else
                ' A decimal point at column 66 means an eight-character quantity starting at
                ' column 61, so "   2.500" gives 2.5; otherwise the quantity is the single
                ' character at column 29.
                If Mid(strlin, 66, 1) = "." Then
                    Try : decSubPlu = Val(Mid(strlin, 61, 8)) : Catch ex As Exception : decSubPlu = 0 : End Try
                Else
                    Try : decSubPlu = Val(Mid(strlin, 29, 1)) : Catch ex As Exception : decSubPlu = 0 : End Try
                End If
                bolStatus = True
            End If
            intSubPlu = intSubPlu + 1
            If intSubPlu > 100 Then Exit Do
        Loop
    End Sub

#End Region

End Class
End Namespace
