Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.SqlClient
Imports ZipForge
Namespace JalnoLor
Partial Public Class frmIar_AltInsVtaPdv
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Writes one sold item's totals to OpeVta. It updates the row when bolExistePlu says the row
    ''' exists and inserts it otherwise. strCve must already hold the item key, which Grabar_Upc
    ''' builds from strTPos and strNumPlu.
    ''' </summary>
    Private Sub Grabar_PluVta()
        Try
            ' Values are rounded to 4 decimals before they go into the SQL text. decCtoAju,
            ' decDscCalc and decIvaCalc are not in this block and are written as they stand.
            decTotPlu = Math.Round(decTotPlu, 4)
            decTotVta = Math.Round(decTotVta, 4)
            decCtoVta = Math.Round(decCtoVta, 4)
            decDif = Math.Round(decDif, 4)
            decPor = Math.Round(decPor, 4)
            decAju = Math.Round(decAju, 4)
            decIva = Math.Round(decIva, 4)
            decAjuTot = Math.Round(decAjuTot, 4)
        Catch ex As Exception
        End Try
        Try
            If bolExistePlu Then
                ' decCor is the tip read by Leer_Cuenta. The update sets OpeVta_CtoAju only when
                ' that tip is nonzero, so with no tip the stored adjusted cost is left as it was.
                If decCor = 0 Then
                    strCdc = "UPDATE OpeVta SET OpeVta_Can = " & PreparaStr(decTotPlu) & _
                             " ,OpeVta_Imp = " & PreparaStr(CStr(decTotVta)) & _
                             " ,OpeVta_Cto = " & PreparaStr(decCtoVta) & _
                             " ,OpeVta_Dif = " & PreparaStr(CStr(decDif)) & _
                             " ,OpeVta_Por = " & PreparaStr(CStr(decPor)) & _
                             " ,OpeVta_Aju = " & PreparaStr(decAju) & _
                             " ,OpeVta_Iva = " & PreparaStr(decIva) & _
                             " ,OpeVta_AjuTot = " & PreparaStr(decAjuTot) & _
                             " WHERE OpeVta_Cve = " & PreparaStr(strCve)
                Else
                    strCdc = "UPDATE OpeVta SET OpeVta_Can = " & PreparaStr(decTotPlu) & _
                             " ,OpeVta_Imp = " & PreparaStr(CStr(decTotVta)) & _
                             " ,OpeVta_Cto = " & PreparaStr(decCtoVta) & _
                             " ,OpeVta_Dif = " & PreparaStr(CStr(decDif)) & _
                             " ,OpeVta_Por = " & PreparaStr(CStr(decPor)) & _
                             " ,OpeVta_Aju = " & PreparaStr(decAju) & _
                             " ,OpeVta_Iva = " & PreparaStr(decIva) & _
                             " ,OpeVta_CtoAju = " & PreparaStr(decCtoAju) & _
                             " ,OpeVta_AjuTot = " & PreparaStr(decAjuTot) & _
                             " WHERE OpeVta_Cve = " & PreparaStr(strCve)
                End If
                dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2()
            Else
                ' Leer_strSta must run before the INSERT text is built, because the last value,
                ' strSta, comes from it.
                Leer_strSta()
                ' VALUES is positional and must match the column order of OpeVta. The recipe key
                ' is "5" plus the PLU, the same prefix Cuantifica_Receta uses to find the recipe
                ' in vwCdx. Discount and tax here come from decDscCalc and decIvaCalc, not from
                ' the decAju and decIva used by the update.
                strCdc = "INSERT INTO OpeVta VALUES (" & PreparaStr(strCve) & _
                         "," & PreparaStr(strTPos) & _
                         "," & PreparaStr(strNumPlu) & _
                         "," & PreparaStr(strLocal) & _
                         "," & PreparaStr(strNumAlm) & _
                         "," & PreparaStr(decTotPlu) & _
                         "," & PreparaStr(decTotVta) & _
                         "," & PreparaStr(decCtoVta) & _
                         "," & PreparaStr(decDif) & _
                         "," & PreparaStr(decPor) & _
                         "," & PreparaStr("5" & strNumPlu) & _
                         "," & PreparaStr(decDscCalc) & _
                         "," & PreparaStr(decIvaCalc) & _
                         "," & PreparaStr(decCtoAju) & _
                         "," & PreparaStr(strStaUpc) & _
                         "," & PreparaStr(decAjuTot) & _
                         "," & PreparaStr(lblNumLoc.Text) & _
                         "," & PreparaStr(strSta) & _
                         ")"
                dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2()
                ' Graba_Vpl runs only on the insert path, so OpeVpl gets a row when an OpeVta row
                ' is first created and never on updates.
                Graba_Vpl()
            End If
        Catch ex As Exception
            ' Unlike the handlers in Grabar_Upc and the other quantifying methods, this one is not
            ' inside #If Not Debug, so errors are reported in every build. mMet 0 shows a message
            ' and mMet 1 writes it to the log.
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
            Exit Sub
        Finally
            dapCdc.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Looks up the status for strCve in warehouse strNumAlm and the outlet in lblNumLoc. strSta
    ''' starts as "0" and stays "0" when no row matches, when ordinal 7 is null or not a string, or
    ''' when the query fails, since the outer Catch is empty.
    ''' </summary>
    Private Sub Leer_strSta()
        Try
            strSta = "0"
            bolExisteSta = False
            strStaI = "SELECT * FROM OpeIar WHERE OpeIar_Cve = " & PreparaStr(strCve) & _
                     " AND OpeIar_Alm = " & PreparaStr(strNumAlm) & _
                     " AND OpeIar_NumSuc = " & PreparaStr(lblNumLoc.Text)
            cmdSta = New SqlCommand(strStaI, cnnBDOpeIar)
            dapSta.SelectCommand = New SqlCommand(strStaI, cnnBDOpeIar)
            darSta = cmdSta.ExecuteReader
            If darSta.HasRows Then
                If darSta.Read Then
                    Try
                        strSta = darSta.GetString(7)
                    Catch ex As Exception
                        strSta = "0"
                    End Try
                    ' bolExisteSta is set whenever a row is read, even if its status fell back to
                    ' "0".
                    bolExisteSta = True
                End If
            End If
        Catch ex As Exception
        Finally
            ' The reader is closed here because cnnBDOpeIar is also used by Leer_TabRef, and a
            ' connection holds only one open reader at a time without MARS.
            cmdSta.Dispose()
            dapSta.Dispose()
            If darSta IsNot Nothing Then darSta.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Adds an OpeVpl row with the PLU and a fixed 1, and any error is dropped silently. dapCdc is
    ''' disposed by the Finally of Grabar_PluVta after this returns.
    ''' </summary>
    Private Sub Graba_Vpl()
        Try
            strCdc = "INSERT INTO OpeVpl VALUES (" & PreparaStr(strNumPlu) & _
                     "," & PreparaStr(1) & _
                     ")"
            dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
            strDatos = strCdc
            Actualiza_datos2()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Inserts the check row with subtotal, discount and tax in positions 3 to 5. Leer_Cuenta reads
    ''' ordinals 2, 3 and 4 into decImp, decCor and decIvaCta, so the two orders must stay in step.
    ''' </summary>
    Private Sub Grabar_Cta()
        Try
            decSubVta = Math.Round(decSubVta, 4)
            decDsc = Math.Round(decDsc, 4)
            decIva = Math.Round(decIva, 4)
        Catch ex As Exception
        End Try
        Try
            strCdc = "INSERT INTO OpeCta VALUES (" & PreparaStr(strCve) & _
                     "," & PreparaStr(strCveCta) & _
                     "," & PreparaStr(decSubVta) & _
                     "," & PreparaStr(decDsc) & _
                     "," & PreparaStr(decIva) & _
                     ")"
            dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
            strDatos = strCdc
            Actualiza_datos2()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
            Exit Sub
        Finally
            dapCdc.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Stores decTotImp, unrounded, as the adjustment of check strCveCta. If no row has that key,
    ''' the update changes nothing and raises no error.
    ''' </summary>
    Private Sub Actualizar_Cta()
        Try
            strCdc = "UPDATE OpeCta SET OpeCta_Aju = " & PreparaStr(decTotImp) & _
                     " WHERE OpeCta_Cve = " & PreparaStr(strCveCta)
            dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
            strDatos = strCdc
            Actualiza_datos2()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
            Exit Sub
        Finally
            dapCdc.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Adds one summary row for date, outlet, type strTip and warehouse strAlm. decVnc here is the
    ''' running total that Grabar_Vnc adds each decSubVta to, so it holds the sum of those calls
    ''' since decVnc was last set.
    ''' </summary>
    Private Sub Grabar_Anv()
        Try
            decTotPlu = Math.Round(decTotPlu, 4)
            decTotMnu = Math.Round(decTotMnu, 4)
            decCan = Math.Round(decCan, 4)
            decNet = Math.Round(decNet, 4)
            decIva = Math.Round(decIva, 4)
            decAju = Math.Round(decAju, 4)
            decCtoVta = Math.Round(decCtoVta, 4)
            decVnc = Math.Round(decVnc, 4)
            decIvaVnc = Math.Round(decIvaVnc, 4)
        Catch ex As Exception
        End Try
        Try
            strCdc = "INSERT INTO OpeAnv VALUES (" & PreparaStr(strFechag) & _
                     "," & PreparaStr(strLocal) & _
                     "," & PreparaStr(strTip) & _
                     "," & PreparaStr(strAlm) & _
                     "," & PreparaStr(decTotPlu) & _
                     "," & PreparaStr(decTotMnu) & _
                     "," & PreparaStr(decCan) & _
                     "," & PreparaStr(decNet) & _
                     "," & PreparaStr(decIva) & _
                     "," & PreparaStr(decAju) & _
                     "," & PreparaStr(decCtoVta) & _
                     "," & PreparaStr(decVnc) & _
                     "," & PreparaStr(decIvaVnc) & _
                     "," & PreparaStr(lblNumLoc.Text) & _
                     ")"
            dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
            strDatos = strCdc
            Actualiza_datos2()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
            Exit Sub
        Finally
            dapCdc.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Writes the rotation row for type strTip. decPer is not rounded with the other values and is
    ''' written as it stands.
    ''' </summary>
    Private Sub Grabar_Rot()
        Try
            decPor = Math.Round(decPor, 4)
            decPlu = Math.Round(decPlu, 4)
            decMnu = Math.Round(decMnu, 4)
        Catch ex As Exception
        End Try
        Try
            strCdc = "INSERT INTO OpeRot VALUES (" & PreparaStr(strFechag) & _
                     "," & PreparaStr(strTip) & _
                     "," & PreparaStr(decPlu) & _
                     "," & PreparaStr(decMnu) & _
                     "," & PreparaStr(decPor) & _
                     "," & PreparaStr(decPer) & _
                     ")"
            dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
            strDatos = strCdc
            ' This write goes through Actualiza_datos, while the other writes in this file use
            ' Actualiza_datos2.
            Actualiza_datos()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
            Exit Sub
        Finally
            dapCdc.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Records an adjustment line for the PLU with a fixed quantity of 1 and the amount decSubVta.
    ''' </summary>
    Private Sub Grabar_Aju()
        Try
            decSubVta = Math.Round(decSubVta, 4)
        Catch ex As Exception
        End Try
        ' Names longer than 30 characters are cut to their first 30. A 42-character name keeps
        ' characters 1 to 30, and since the shared strNomPlu itself is changed, later writes see
        ' the cut name.
        If Len(strNomPlu) > 30 Then
            strNomPlu = Mid(strNomPlu, 1, 30)
        End If
        Try
            strCdc = "INSERT INTO OpeAju VALUES (" & PreparaStr(strNumPlu) & _
                     "," & PreparaStr(strNomPlu) & _
                     "," & PreparaStr(1) & _
                     "," & PreparaStr(decSubVta) & _
                     ")"
            dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
            strDatos = strCdc
            Actualiza_datos2()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
            Exit Sub
        Finally
            dapCdc.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Inserts the PLU, name, amount and strPtr, then six zero values and the outlet. The zeros
    ''' fill positional columns, so their count must match the column layout of OpeCyd.
    ''' </summary>
    Private Sub Grabar_CortYdesc()
        If Len(strNomPlu) > 30 Then
            strNomPlu = Mid(strNomPlu, 1, 30)
        End If
        Try
            decSubVta = Math.Round(decSubVta, 4)
        Catch ex As Exception
        End Try
        Try
            strCdc = "INSERT INTO OpeCyd VALUES (" & PreparaStr(strNumPlu) & _
                     "," & PreparaStr(strNomPlu) & _
                     "," & PreparaStr(decSubVta) & _
                     "," & PreparaStr(strPtr) & _
                     "," & PreparaStr(0) & _
                     "," & PreparaStr(0) & _
                     "," & PreparaStr(0) & _
                     "," & PreparaStr(0) & _
                     "," & PreparaStr(0) & _
                     "," & PreparaStr(0) & _
                     "," & PreparaStr(strLocal) & _
                     ")"
            dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
            strDatos = strCdc
            Actualiza_datos2()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
            Exit Sub
        Finally
            dapCdc.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' decVnc is increased before the rounding below, so the running total adds the unrounded
    ''' amount. For example, 10.12345 adds 10.12345 to decVnc while 10.1235 is written to OpeVnc.
    ''' </summary>
    Private Sub Grabar_Vnc()

        decVnc += decSubVta
        If Len(strNomPlu) > 30 Then
            strNomPlu = Mid(strNomPlu, 1, 30)
        End If
        ' The comment is cut to 50 characters and the name to 30 before both go into the SQL text.
        If Len(strComent) > 50 Then
            strComent = Mid(strComent, 1, 50)
        End If
        Try
            decSubPlu = Math.Round(decSubPlu, 4)
            decSubVta = Math.Round(decSubVta, 4)
        Catch ex As Exception
        End Try
        Try
            strCdc = "INSERT INTO OpeVnc VALUES (" & PreparaStr(strTPos) & _
                     "," & PreparaStr(strNumPlu) & _
                     "," & PreparaStr(strNomPlu) & _
                     "," & PreparaStr(decSubPlu) & _
                     "," & PreparaStr(decSubVta) & _
                     "," & PreparaStr(strComent) & _
                     ")"
            dapCdc.InsertCommand = New SqlCommand(strCdc, cnnBDOpe)
            strDatos = strCdc
            Actualiza_datos2()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
            Exit Sub
        Finally
            dapCdc.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Fills tabCdx from whatever query strCdx holds, so the caller must set strCdx first. Like
    ''' Leer_Vnc, it opens and closes its own connection within the call.
    ''' </summary>
    Private Sub Exhibe_Cdx()
        Try
            ' Clearing the old DataSet first drops its rows before the reference is replaced by a
            ' new one.
            dasCdx.Clear()
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()
            dapCdx.SelectCommand = New SqlClient.SqlCommand(strCdx, cnnBDOpeCdx)
            dasCdx = New DataSet
            dapCdx.SelectCommand.CommandTimeout = mTimeOut
            dapCdx.Fill(dasCdx, "tabCdx")
            datCdx = dasCdx.Tables("tabCdx")
            If dasCdx IsNot Nothing Then
                davCdx = New DataView
                davCdx = dasCdx.Tables("tabCdx").DefaultView
            End If

        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
            Exit Sub
        Finally
            ' datCdx and davCdx still point to the filled table after the DataSet is disposed
            ' here.
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Finds the OpeIar row for strClave and sets bolExisteIar and strNumAlm. Grabar_Upc tests both
    ''' right after calling this.
    ''' </summary>
    Private Sub Leer_TabRef()
        Try
            ' Defaults are set first, so a missing row or a failed query leaves warehouse "001"
            ' and not found.
            strNumAlm = "001"
            bolExisteIar = False
            ' darIar is cleared so the Finally closes only a reader opened in this call.
            darIar = Nothing
            ' When character 89 of modVecFac is "1", the lookup is also limited to the outlet in
            ' lblNumLoc. Otherwise the first row read for the key, from any outlet, is used.
            If Mid(modVecFac, 89, 1) = "1" Then
                strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = " & PreparaStr(strClave) & " AND OpeIar_NumSuc = " & PreparaStr(lblNumLoc.Text)
            Else
                strIar = "SELECT * FROM OpeIar WHERE OpeIar_Cve = " & PreparaStr(strClave)
            End If

            cmdIar = New SqlCommand(strIar, cnnBDOpeIar)
            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpeIar)
            darIar = cmdIar.ExecuteReader
            If darIar.HasRows Then
                If darIar.Read Then
                    Try
                        ' Ordinal 3 is the warehouse. If it is null or not a string, "001" is kept
                        ' but the row still counts as found.
                        strNumAlm = darIar.GetString(3)
                    Catch ex As Exception
                    End Try
                    bolExisteIar = True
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
            Exit Sub
        Finally
            ' Closing the reader frees cnnBDOpeIar for Leer_strSta, which runs its own reader on
            ' the same connection.
            cmdIar.Dispose()
            dapIar.Dispose()
            If darIar IsNot Nothing Then
                darIar.Close()
            End If
        End Try
    End Sub
End Class
End Namespace
