' These routines belong to the point-of-sale sales-entry form and work on its operation database.
' They recompute per-account adjustment totals, empty the sales work tables or the entries for one
' day, add courtesy amounts into the A or B totals of an OpeCyd row, update recipe prices, and
' look up single rows from lookup tables. They pass data through class-level fields rather than
' parameters. Callers must set the key fields (strPtr, strTip, strCve, strLocal and so on) and
' open the connections each routine uses before calling it. Errors are mostly caught and reported,
' so callers get no exception.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Math

Namespace JalnoLor
Partial Public Class frmIar_AltInsVtaPdv
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks every account from vwCta and, for each one, loads its adjustments and totals their
    ''' amounts. Actualizar_Cta runs only when that total is nonzero. Both operation connections
    ''' stay open for the whole loop and are closed and disposed at the end, so the routines called
    ''' inside can use them.
    ''' </summary>
    Private Sub Actualizar_Ajustes()
        strCta = "SELECT * FROM vwCta "
        Cargar_Cta()

        cnnBDOpe.ConnectionString = modstrcnnBDOpe
        cnnBDOpe.Open()

        cnnBDOpeAju.ConnectionString = modstrcnnBDOpe
        cnnBDOpeAju.Open()

        ' The progress bar range is set from the account count, so each PerformStep in the loop
        ' moves it by one account.
        intMax = davCta.Count
        Parametros_ProgressBar()

        'Marzo2013
        'se quito el disttinct de la línea de arriba ya que no es necesario, debido a que las cuentas no se pueden repetir y lo toma como error para la actualizacion. 

        For intI = 0 To davCta.Count - 1
            PBar1.PerformStep()
            ' Rows are read from the table by the same index used to count the view, and the
            ' account key is left in strCveCta for Cargar_Ajustes to use.
            dr1 = dasCta.Tables("tabCta").Rows(intI)
            strCveCta = dr1("aCve")

            Cargar_Ajustes()

            ' Calcular_Cortesias depends on Cargar_Ajustes having just refilled the adjustment
            ' data for this account. Without it, the previous account's total would be reused.
            Calcular_Cortesias()

            If decTotImp <> 0 Then
                Actualizar_Cta()
            End If
        Next intI

        ' Only the two connections opened above are closed here. Nothing in this routine catches
        ' an exception, so a failure in the loop leaves them open.
        PBar1.Visible = False
        cnnBDOpe.Close()
        cnnBDOpe.Dispose()

        cnnBDOpeAju.Close()
        cnnBDOpeAju.Dispose()
    End Sub
    ''' <summary>
    ''' Rebuilds decTotImp from zero as the sum of column aImp over the adjustment rows. A row whose
    ''' value cannot be added is skipped silently. For example, amounts 10, an unreadable value and
    ''' 5 give 15.
    ''' </summary>
    Private Sub Calcular_Cortesias()
        decTotImp = 0
        For intJ = 0 To davAju.Count - 1
            dr2 = dasAju.Tables("tabAju").Rows(intJ)
            Try
                decTotImp += dr2("aImp")
            Catch ex As Exception
            End Try
        Next intJ
    End Sub
    ''' <summary>
    ''' Empties OpeVta, OpeAju and OpeVnc completely, with no filter. Each delete has its own Try,
    ''' so a failure on one table is reported and the remaining deletes still run. Each statement is
    ''' handed to Actualiza_datosOpe through strDatos.
    ''' </summary>
    Private Sub Borrar_Ventas()
        Try
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            ' Reporting follows mMet. With 0 the message is shown in a box, with 1 it is written
            ' through Grabar_ErrLog, and with any other value the error is dropped. The same
            ' pattern repeats in the routines below.
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select

        End Try

        Try
            strOpe = "DELETE FROM OpeAju"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        End Try
        Try
            strOpe = "DELETE FROM OpeVnc"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        End Try

    End Sub
    ''' <summary>
    ''' Deletes the OpeAnv entries for the date chosen in dtpFecha. The date is written as eight
    ''' digits, year then month then day, to match OpeAnv_Fec.
    ''' </summary>
    Private Sub Borrar_Anv()
        strFechag = Format(dtpFecha.Value.Date, "yyyyMMdd")
        Try 'Abril 2009
            ' When character 89 of modVecFac is "1", only rows of the branch shown in lblNumLoc
            ' are deleted. Otherwise the rows of every branch for that date are removed.
            If Mid(modVecFac, 89, 1) = "1" Then
                strOpe = "DELETE FROM OpeAnv WHERE OpeAnv_Fec = " + PreparaStr(strFechag) + " AND OpeAnv_NumSuc = " + PreparaStr(lblNumLoc.Text)
            Else
                strOpe = "DELETE FROM OpeAnv WHERE OpeAnv_Fec = " + PreparaStr(strFechag)
            End If
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        End Try
    End Sub
    ''' <summary>
    ''' Adds the adjustment amount decAjuAB and its cost decCtoAB to either the A or the B totals of
    ''' the OpeCyd row for strPtr. It then recomputes that group's cost-to-sales ratio and writes
    ''' the three values back. Leer_CortDesc runs first, so the addition starts from the stored
    ''' totals, or from zero when no row exists.
    ''' </summary>
    Private Sub Grabar_CortDesc()
        Leer_CortDesc()
        strCdc = ""
        ' When modIvi is "1", the tax is removed from the adjustment before it is added. For
        ' example, 116 with decPorIva 16 becomes 116 / 1.16 = 100. If the division fails, the
        ' adjustment becomes 0.
        If modIvi = "1" Then
            Try
                decAjuAB = decAjuAB / (1 + (decPorIva / 100))
            Catch ex As Exception
                decAjuAB = 0
            End Try
        End If

        ' Character 123 of modVecCom, and when that is "1" also character 124, decides which
        ' strTip values go to group A or B. With "0", tip 0 goes to A and tip 1 to B. With "1"
        ' then "0", tips 0, 2, 3 and 4 go to A and tip 1 to B. With "1" then "1", tip 0 goes to A
        ' and tips 1 to 4 go to B. Any other combination writes nothing.
        Select Case Mid(modVecCom, 123, 1)
            Case "0"
                'Cortesía que se calcula sin incluír cortes/desc. incluye Abril2011
                Select Case strTip
                    Case "0"
                        decVtaA += decAjuAB
                        decCtoA += decCtoAB
                        Try
                            ' Ratio example: stored VtaA 200 and CtoA 80, plus adjustment 50 and
                            ' cost 20, give 250 and 100, so PorA = 0.4. If the division fails, the
                            ' ratio is 0.
                            decPorA = decCtoA / decVtaA
                        Catch ex As Exception
                            decPorA = 0
                        End Try
                        ' The update is built only when the group's sales total is positive. A
                        ' zero or negative total leaves strCdc empty, and the row is not touched.
                        If decVtaA > 0 Then
                            strCdc = "UPDATE OpeCyd SET OpeCyd_VtaA = " + PreparaStr(decVtaA) + " ,OpeCyd_CtoA = " + PreparaStr(decCtoA) + " ,OpeCyd_PorA = " + PreparaStr(decPorA) + " WHERE OpeCyd_Ptr = " + PreparaStr(strPtr)
                        End If
                    Case "1"
                        decVtaB += decAjuAB
                        decCtoB += decCtoAB
                        Try
                            decPorB = decCtoB / decVtaB
                        Catch ex As Exception
                            decPorB = 0
                        End Try
                        If decVtaB > 0 Then
                            strCdc = "UPDATE OpeCyd SET OpeCyd_VtaB = " + PreparaStr(decVtaB) + " ,OpeCyd_CtoB = " + PreparaStr(decCtoB) + " ,OpeCyd_PorB = " + PreparaStr(decPorB) + " WHERE OpeCyd_Ptr = " + PreparaStr(strPtr)
                        End If
                End Select
            Case "1"
                Select Case Mid(modVecCom, 124, 1)
                    Case "0"
                        'Cortesía que SI incluye los cortes/desc. incluye Abril2011
                        Select Case strTip
                            Case "0", "2", "3", "4"
                                decVtaA += decAjuAB
                                decCtoA += decCtoAB
                                Try
                                    decPorA = decCtoA / decVtaA
                                Catch ex As Exception
                                    decPorA = 0
                                End Try
                                If decVtaA > 0 Then
                                    strCdc = "UPDATE OpeCyd SET OpeCyd_VtaA = " + PreparaStr(decVtaA) + " ,OpeCyd_CtoA = " + PreparaStr(decCtoA) + " ,OpeCyd_PorA = " + PreparaStr(decPorA) + " WHERE OpeCyd_Ptr = " + PreparaStr(strPtr)
                                End If
                            Case "1"
                                decVtaB += decAjuAB
                                decCtoB += decCtoAB
                                Try
                                    decPorB = decCtoB / decVtaB
                                Catch ex As Exception
                                    decPorB = 0
                                End Try
                                If decVtaB > 0 Then
                                    strCdc = "UPDATE OpeCyd SET OpeCyd_VtaB = " + PreparaStr(decVtaB) + " ,OpeCyd_CtoB = " + PreparaStr(decCtoB) + " ,OpeCyd_PorB = " + PreparaStr(decPorB) + " WHERE OpeCyd_Ptr = " + PreparaStr(strPtr)
                                End If
                        End Select

                    Case "1"
                        Select Case strTip
                            Case "0"
                                decVtaA += decAjuAB
                                decCtoA += decCtoAB
                                Try
                                    decPorA = decCtoA / decVtaA
                                Catch ex As Exception
                                    decPorA = 0
                                End Try
                                If decVtaA > 0 Then
                                    strCdc = "UPDATE OpeCyd SET OpeCyd_VtaA = " + PreparaStr(decVtaA) + " ,OpeCyd_CtoA = " + PreparaStr(decCtoA) + " ,OpeCyd_PorA = " + PreparaStr(decPorA) + " WHERE OpeCyd_Ptr = " + PreparaStr(strPtr)
                                End If
                            Case "1", "2", "3", "4"
                                decVtaB += decAjuAB
                                decCtoB += decCtoAB
                                Try
                                    decPorB = decCtoB / decVtaB
                                Catch ex As Exception
                                    decPorB = 0
                                End Try
                                If decVtaB > 0 Then
                                    strCdc = "UPDATE OpeCyd SET OpeCyd_VtaB = " + PreparaStr(decVtaB) + " ,OpeCyd_CtoB = " + PreparaStr(decCtoB) + " ,OpeCyd_PorB = " + PreparaStr(decPorB) + " WHERE OpeCyd_Ptr = " + PreparaStr(strPtr)
                                End If
                        End Select
                End Select
        End Select
        ' This runs only a statement that one of the branches above assigned to strCdc in this
        ' call; otherwise nothing is written.
        If strCdc <> "" Then
            dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)
            strDatos = strCdc
            Actualiza_datos2()
        End If
    End Sub
    ''' <summary>
    ''' Fills decVtaA, decCtoA, decVtaB and decCtoB from columns 4, 5, 7 and 8 of the OpeCyd row for
    ''' strPtr. All four start at zero. A missing row, a null column or a read failure leaves the
    ''' affected values at zero. cnnBDOpeCta must already be open.
    ''' </summary>
    Private Sub Leer_CortDesc()
        decVtaA = 0
        decCtoA = 0
        decVtaB = 0
        decCtoB = 0
        Try
            strCta = "SELECT * FROM OpeCyd WHERE OpeCyd_Ptr = " + PreparaStr(strPtr)
            cmdCta = New SqlCommand(strCta, cnnBDOpeCta)
            dapCta.SelectCommand = New SqlCommand(strPrm, cnnBDOpeCta)
            ' Only the first row is read. Any further rows with the same OpeCyd_Ptr are ignored.
            darCta = cmdCta.ExecuteReader
            If darCta.HasRows Then
                If darCta.Read Then
                    Try
                        decVtaA = darCta.GetDecimal(4)
                    Catch ex As Exception
                        decVta = 0
                    End Try
                    Try
                        decCtoA = darCta.GetDecimal(5)
                    Catch ex As Exception
                        decCtoA = 0
                    End Try
                    Try
                        decVtaB = darCta.GetDecimal(7)
                    Catch ex As Exception
                        decVtaB = 0
                    End Try
                    Try
                        decCtoB = darCta.GetDecimal(8)
                    Catch ex As Exception
                        decCtoB = 0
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
            ' The reader is closed in Finally so that cnnBDOpeCta is free for the next command
            ' even after an error.
            cmdCta.Dispose()
            dapCta.Dispose()
            If darCta IsNot Nothing Then darCta.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Sets the OpeRec_Ven price of the recipe whose key is strClaveRec to decPreUni. It runs
    ''' directly on cnnBDRec, which must already be open. The statement is also left in strDatos.
    ''' </summary>
    Private Sub Actualizar_PrecioRec()
        Try
            strDatos = "UPDATE OpeRec SET OpeRec_Ven = " + PreparaStr(decPreUni) + " WHERE OpeRec_Cve = " + PreparaStr(strClaveRec)
            dapIns.UpdateCommand = New SqlCommand(strDatos, cnnBDRec)
            cmdDatos = New SqlCommand(strDatos, cnnBDRec)
            cmdDatos.ExecuteNonQuery()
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
        End Try
    End Sub
    ''' <summary>
    ''' Runs whatever statement the caller left in strDatos, against cnnBDUpc. The caller must build
    ''' that statement before calling and must open the connection.
    ''' </summary>
    Private Sub Actualizar_PrecioUpc()
        Try
            dapIns.UpdateCommand = New SqlCommand(strDatos, cnnBDUpc)
            cmdDatos = New SqlCommand(strDatos, cnnBDUpc)
            cmdDatos.ExecuteNonQuery()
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
        End Try
    End Sub
 
    ''' <summary>
    ''' Reads the second column, ordinal 1, of the OpeOr1 row matching strRcd into strlin, trimmed.
    ''' If that column cannot be read, strlin becomes empty. If no row matches, strlin keeps
    ''' whatever it held before.
    ''' </summary>
    Private Sub Leer_Or1()
        Try
            bolExisteLoc = False
            strOr1 = "SELECT * FROM OpeOr1 WHERE OpeOr1_Rcd = " + PreparaStr(strRcd)
            cmdOr1 = New SqlCommand(strOr1, cnnBDOpe)
            dapOr1.SelectCommand = New SqlCommand(strOr1, cnnBDOpe)
            darOr1 = cmdOr1.ExecuteReader
            If darOr1.HasRows Then
                If darOr1.Read Then
                    Try
                        strlin = darOr1.GetString(1).Trim
                    Catch ex As Exception
                        strlin = ""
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
            cmdOr1.Dispose()
            dapOr1.Dispose()
            If darOr1 IsNot Nothing Then darOr1.Close()
        End Try
    End Sub
    ''' <summary>
    ''' bolExisteLoc ends True only when a row with OpeLoc_Cve equal to strLocal is actually read. A
    ''' missing row or any error leaves it False.
    ''' </summary>
    Private Sub Leer_Loc()
        Try
            bolExisteLoc = False
            strLoc = "SELECT * FROM OpeLoc WHERE OpeLoc_Cve = " + PreparaStr(strLocal)
            cmdLoc = New SqlCommand(strLoc, cnnBDOpeLoc)
            dapLoc.SelectCommand = New SqlCommand(strLoc, cnnBDOpeLoc)
            darLoc = cmdLoc.ExecuteReader
            If darLoc.HasRows Then
                If darLoc.Read Then
                    bolExisteLoc = True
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
            cmdLoc.Dispose()
            dapLoc.Dispose()
            If darLoc IsNot Nothing Then darLoc.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Same existence check as Leer_Loc, but for OpePos keyed by strTPos, setting bolExistePos. It
    ''' uses its own connection, cnnBDOpePos.
    ''' </summary>
    Private Sub Leer_Pos()
        Try
            bolExistePos = False
            strPos = "SELECT * FROM OpePos WHERE OpePos_Cve = " + PreparaStr(strTPos)
            cmdPos = New SqlCommand(strPos, cnnBDOpePos)
            dapPos.SelectCommand = New SqlCommand(strPos, cnnBDOpePos)
            darPos = cmdPos.ExecuteReader
            If darPos.HasRows Then
                If darPos.Read Then
                    bolExistePos = True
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
            cmdPos.Dispose()
            dapPos.Dispose()
            If darPos IsNot Nothing Then darPos.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Clears the cost components before Calcular_CostoUnitarioReceta runs, so values left over
    ''' from the previous item cannot carry into this one.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta2()
        decCtoMap = 0
        decCtoMao = 0
        decCtoEqu = 0
        decCtoDir = 0
        decManInt = 0
        decUsoHer = 0
        decCtoInd = 0
        decCtoUni = 0

        Calcular_CostoUnitarioReceta()
        ' The cost of sale is the unit cost left in decCtoUni times the quantity decTotPlu. For
        ' example, 12.5 times 4 is 50. decTotPlu comes from Leer_PluVta, so that routine must run
        ' first for the same item.
        decCtoVta = decCtoUni * decTotPlu
    End Sub
    ''' <summary>
    ''' Loads one OpeVta row for item strCve into six shared totals from columns 5, 6, 7, 11, 12 and
    ''' 15. All six are reset first, so a missing row or an unreadable column yields zero.
    ''' bolExistePlu is set True only after a row has been read.
    ''' </summary>
    Private Sub Leer_PluVta()
        decAjuAntTot = 0
        decTotPlu = 0
        decTotVta = 0
        decCtoUpc = 0
        decAju = 0
        decSubIva = 0
        Try
            bolExistePlu = False
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = " + PreparaStr(strCve)
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader
            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        ' Column ordinals are fixed positions. Adding or reordering columns in
                        ' OpeVta would make these reads take the wrong values.
                        decTotPlu = darPlu.GetDecimal(5)
                    Catch ex As Exception
                        decTotPlu = 0
                    End Try
                    Try
                        decTotVta = darPlu.GetDecimal(6)
                    Catch ex As Exception
                        decTotVta = 0
                    End Try
                    Try
                        decCtoUpc = darPlu.GetDecimal(7)
                    Catch ex As Exception
                        decCtoUpc = 0
                    End Try
                    Try
                        decAju = darPlu.GetDecimal(11)
                    Catch ex As Exception
                        decAju = 0
                    End Try
                    Try
                        decSubIva = darPlu.GetDecimal(12)
                    Catch ex As Exception
                        decSubIva = 0
                    End Try
                    Try
                        decAjuAntTot = darPlu.GetDecimal(15)
                    Catch ex As Exception
                        decAjuAntTot = 0
                    End Try
                    bolExistePlu = True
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
            cmdPlu.Dispose()
            dapPlu.Dispose()
            If darPlu IsNot Nothing Then darPlu.Close()
        End Try
    End Sub
End Class
End Namespace
