' Rebuilds the product (PLU) tables OpePlu and OpePlu2 from a fixed-width text file, clears the
' account tables, and scans an order file into sale, adjustment and IVA totals.
' Crear_Catalogo_plus counts the file's lines for the progress bar and loads filtered rows into
' OpePlu. It then calls Crear_Catalogo_Plus_Completo, which rereads the same file into OpePlu2
' with a looser filter. Row values pass to the insert methods through shared form fields rather
' than parameters, so each insert must run right after those fields are set for the current line.
' The insert helpers need cnnBDOpe already open, while Actualiza_datosOpe opens and closes it
' itself.
Namespace JalnoLor
Partial Public Class frmIar_AltInsVta
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Current line's name, columns 20-43 after quote removal; read by Alta_OpePlu and
    ''' Alta_OpePlu2.
    ''' </summary>
    Dim strNomPlu As String
    ''' <summary>
    ''' Current line's columns 7-18 after quote removal; a leading "*" or "&amp;" keeps the row out
    ''' of OpePlu.
    ''' </summary>
    Dim strNcoPlu As String
    Dim decPr2Plu As Decimal
    Dim decPr3Plu As Decimal
    Dim decTotVta As Decimal
    Dim decPnc As Decimal
    Dim DecNaj As Decimal
    ''' <summary>
    ''' Holds the PLU number read from an adjustment line so strNumPlu can be restored after
    ''' Leer_Plu, before Grabar_Aju runs.
    ''' </summary>
    Dim strNumPluX As String
    Dim decToTotVta As Decimal
    ''' <summary>
    ''' Amount in columns 70-77 of order lines marked "?" in column 80; such lines are recorded only
    ''' when it is above zero.
    ''' </summary>
    Dim decImpX As Decimal

    ''' <summary>
    ''' Fills MsgErr slots 0 through 7, so MsgErr must already have at least eight slots.
    ''' </summary>
    Private Sub Msg_Error()

        '
        ' Declarar los mensajes de error
        '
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
    ''' Empties both catalog tables before a reload. Each DELETE has its own Try, so a failure on
    ''' OpePlu still lets OpePlu2 be cleared. The text actually run is strDatos, executed by
    ''' Actualiza_datosOpe.
    ''' </summary>
    Private Sub Borrar_Catalogo_plus()
        Try
            strOpe = "DELETE FROM OpePlu"
            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        End Try
        Try
            strOpe = "DELETE FROM OpePlu2"
            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Clears OpeCta, OpeCyd and OpeVpl completely, but only the OpeRot rows for the date in
    ''' strFechag; rows for other dates stay.
    ''' </summary>
    Private Sub Borrar_Ctas()
        Try
            strOpe = "DELETE FROM OpeCta"
            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        End Try
        Try
            strOpe = "DELETE FROM OpeCyd"
            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        End Try
        Try
            strOpe = "DELETE FROM OpeVpl"
            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        End Try
        Try
            strOpe = "DELETE FROM OpeRot WHERE OpeRot_Fec = " & PreparaStr(strFechag)
            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Removes only catalog rows whose PLU code starts with "9", leaving every other OpePlu row in
    ''' place.
    ''' </summary>
    Private Sub Borrar_PlusCobro()
        Try
            strOpe = "DELETE FROM OpePlu WHERE SUBSTRING(OpePlu_Plu,1,1) = " & PreparaStr("9")
            dapOpe.DeleteCommand = New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Counts the lines first so the progress bar knows its range, then loads OpePlu and finally
    ''' runs the OpePlu2 pass. File number 3 is also used by the second pass, so it must be closed
    ''' before that pass reopens it.
    ''' </summary>
    Private Sub Crear_Catalogo_plus()
        Calcular_registrosAscB()
        Inicializar_tipos()
        ChDir(strPathIar)
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
            cnnBDOpeRec.Open()
            FileOpen(3, strPathIar & "\" & strPluToCsv, OpenMode.Input)
            intI = 0
            intMax = intReg
            Parametros_ProgressBar()
            While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                ' The first line is skipped as a header, but it is still counted in intI and
                ' intReg.
                If intI > 1 Then
                    PBar1.PerformStep()
                    ' Fixed columns: 1-5 PLU number, 7-18 code, 20-43 name, 45-51 and 53-59 first
                    ' and second prices, 82-88 third price. Here the number is not trimmed, unlike
                    ' in the second pass.
                    strNumPlu = Mid(strLinea, 1, 5)
                    strNomPlu = Mid(strLinea, 20, 24).Trim
                    strNomPlu = EliminaComillas(strNomPlu)
                    strNcoPlu = Mid(strLinea, 7, 12).Trim
                    strNcoPlu = EliminaComillas(strNcoPlu)
                    Try
                        ' Prices are stored in hundredths: "0001250" gives Val 1250, then 12.50.
                        ' Val gives 0 for text that does not start with a number.
                        decPr1Plu = CDec(Val(Mid(strLinea, 45, 7))) / 100
                    Catch ex As Exception
                        decPr1Plu = 0
                    End Try
                    Try
                        decPr2Plu = CDec(Val(Mid(strLinea, 53, 7))) / 100
                    Catch ex As Exception
                        decPr2Plu = 0
                    End Try
                    Try
                        decPr3Plu = CDec(Val(Mid(strLinea, 82, 7))) / 100
                    Catch ex As Exception
                        decPr3Plu = 0
                    End Try
                    ' A row is kept only if its number is above zero, its second and third
                    ' characters are not "0", its code does not start with "*" or "&", and its
                    ' name is not blank. "10534" passes, but "10034" fails on the second
                    ' character.
                    If Val(strNumPlu) > 0 Then
                        If Mid(strNumPlu, 2, 1) <> "0" Then
                            If Mid(strNumPlu, 3, 1) <> "0" Then
                                If Mid(strNcoPlu, 1, 1) <> "*" Then
                                    If Mid(strNcoPlu, 1, 1) <> "&" Then
                                        ' EliminaComillas turns a blank name into the text "NULL",
                                        ' which is how empty names are caught here.
                                        If Not strNomPlu.Trim = "NULL" Then
                                            strTip = "9"
                                            ' For five-character numbers not starting with 9, the
                                            ' first digit picks a 1-based position in modVecSup.
                                            ' That character becomes the type, and intMnuTip
                                            ' counts rows per type. Example: first digit "3" uses
                                            ' the third character. A first digit "0" makes Mid
                                            ' raise, so the type falls back to "1".
                                            If Len(strNumPlu.Trim) = 5 Then
                                                If Not Mid(strNumPlu, 1, 1) = "9" Then
                                                    Try
                                                        strTip = Mid(modVecSup, Val(Mid(strNumPlu, 1, 1)), 1)
                                                    Catch ex As Exception
                                                        strTip = "1"
                                                    End Try
                                                    intMnuTip(Val(strTip)) += 1
                                                End If
                                            End If
                                            ' The stored type is recomputed here for every kept
                                            ' row, including 9-prefixed and shorter numbers. The
                                            ' counting above runs only for five-character numbers
                                            ' not starting with 9.
                                            Try
                                                strTip = Mid(modVecSup, Val(Mid(strNumPlu, 1, 1)), 1)
                                            Catch ex As Exception
                                                strTip = "1"
                                            End Try
                                            Alta_OpePlu()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End While
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' The Finally runs even after an error, so the bar is hidden and the file and both
            ' connections are closed before the second pass.
            PBar1.Visible = False
            FileClose(3)
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
            cnnBDOpeRec.Close()
            cnnBDOpeRec.Dispose()
        End Try
        ' Runs whether or not the first pass succeeded.
        Crear_Catalogo_Plus_Completo()
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Second pass over the same file with the number trimmed. It requires only a positive number
    ''' and a non-blank name, so OpePlu2 also gets rows the first pass filtered out, such as those
    ''' with "0" in the second or third position or codes starting with "*".
    ''' </summary>
    Private Sub Crear_Catalogo_Plus_Completo()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            FileOpen(3, strPathIar & "\" & strPluToCsv, OpenMode.Input)
            intI = 0
            While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                If intI > 1 Then
                    strNumPlu = Mid(strLinea, 1, 5).Trim
                    strNcoPlu = Mid(strLinea, 7, 12).Trim
                    strNcoPlu = EliminaComillas(strNcoPlu)
                    strNomPlu = Mid(strLinea, 20, 24).Trim
                    strNomPlu = EliminaComillas(strNomPlu)
                    Try
                        decPr1Plu = CDec(Val(Mid(strLinea, 45, 7))) / 100
                    Catch ex As Exception
                        decPr1Plu = 0
                    End Try
                    Try
                        decPr2Plu = CDec(Val(Mid(strLinea, 53, 7))) / 100
                    Catch ex As Exception
                        decPr2Plu = 0
                    End Try
                    Try
                        decPr3Plu = CDec(Val(Mid(strLinea, 82, 7))) / 100
                    Catch ex As Exception
                        decPr3Plu = 0
                    End Try
                    If Val(strNumPlu) > 0 Then
                        If Not strNomPlu.Trim = "NULL" Then
                            Alta_OpePlu2()
                        End If
                    End If
                End If
            End While
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            FileClose(3)
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Opens cnnBDOpe itself and closes it in the Finally, so callers must leave it closed. Opening
    ''' an already open connection raises and is reported through the message box.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlClient.SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch exc As Exception
            ' Err.Number and Err.Description reflect the exception just caught in this block.
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The count includes the header line. The empty Catch keeps whatever count was reached, which
    ''' is 0 if the file cannot be opened.
    ''' </summary>
    Private Sub Calcular_registrosAscB()

        '''
        ''' Calcula registros en order del catalogo plus
        ''' 
        ChDir(strPathIar)
        intReg = 0

        Try
            FileOpen(1, strPathIar & "\" & strPluToCsv, OpenMode.Input)
            While Not EOF(1)
                strLinea = LineInput(1)
                intReg = intReg + 1
            End While
        Catch
        Finally
            FileClose(1)
        End Try
        intMax = intReg

    End Sub
    ''' <summary>
    ''' Blank input becomes the literal "NULL", which callers test to skip rows. Otherwise single
    ''' quotes are removed and the result trimmed: "O'Brien " becomes "OBrien". A value made only of
    ''' quotes returns an empty string, not "NULL", because the blank test runs first.
    ''' </summary>
    Private Function EliminaComillas(ByVal strValor As String) As String

        If strValor.Trim = "" Then
            Return "NULL"
        End If
        Return Replace(strValor, "'", "").Trim

    End Function
    ''' <summary>
    ''' The insert is positional, so the seven values must match the OpePlu column order. It uses
    ''' cnnBDOpe, which the caller must already have opened.
    ''' </summary>
    Private Sub Alta_OpePlu()
        Try
            strOpe = "INSERT INTO OpePlu VALUES (@Plu, @Nom, @Nco, @Pr1, @Pr2, @Pr3, @Tip)"
            Dim cmdAlta As New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            cmdAlta.Parameters.AddWithValue("@Plu", strNumPlu)
            cmdAlta.Parameters.AddWithValue("@Nom", strNomPlu)
            cmdAlta.Parameters.AddWithValue("@Nco", strNcoPlu)
            cmdAlta.Parameters.AddWithValue("@Pr1", decPr1Plu)
            cmdAlta.Parameters.AddWithValue("@Pr2", decPr2Plu)
            cmdAlta.Parameters.AddWithValue("@Pr3", decPr3Plu)
            ' A Nothing type is stored as an empty string instead of a database null.
            cmdAlta.Parameters.AddWithValue("@Tip", If(strTip, String.Empty))
            dapOpe.InsertCommand = cmdAlta
            strDatos = strOpe
            Ejecuta_datos2(cmdAlta)
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        Finally
            ' dapOpe is disposed after every insert; its InsertCommand is replaced again on the
            ' next call.
            dapOpe.Dispose()
        End Try
    End Sub
    Private Sub Alta_OpePlu2()
        Try
            ' Same shape as Alta_OpePlu, but the seventh column takes strVacio instead of a type.
            strOpe = "INSERT INTO OpePlu2 VALUES (@Plu, @Nom, @Nco, @Pr1, @Pr2, @Pr3, @Vac)"
            Dim cmdAlta As New SqlClient.SqlCommand(strOpe, cnnBDOpe)
            cmdAlta.Parameters.AddWithValue("@Plu", strNumPlu)
            cmdAlta.Parameters.AddWithValue("@Nom", strNomPlu)
            cmdAlta.Parameters.AddWithValue("@Nco", strNcoPlu)
            cmdAlta.Parameters.AddWithValue("@Pr1", decPr1Plu)
            cmdAlta.Parameters.AddWithValue("@Pr2", decPr2Plu)
            cmdAlta.Parameters.AddWithValue("@Pr3", decPr3Plu)
            cmdAlta.Parameters.AddWithValue("@Vac", If(strVacio, String.Empty))
            dapOpe.InsertCommand = cmdAlta
            strDatos = strOpe
            Ejecuta_datos2(cmdAlta)
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        Finally
            dapOpe.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Errors are shown per row, and the command is disposed in either case, so the calling loop
    ''' continues with the next line.
    ''' </summary>
    Private Sub Ejecuta_datos2(ByVal cmdAlta As SqlClient.SqlCommand)
        Try
            cmdAlta.ExecuteNonQuery()
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        Finally
            cmdAlta.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Unlike Actualiza_datosOpe, this does not open or close cnnBDOpe; it runs strDatos on
    ''' whatever state the caller left the connection in.
    ''' </summary>
    Private Sub Actualiza_datos2()
        Try
            cmdDatos = New SqlClient.SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Clears the previous results, counts the order lines, prepares accounts, adjustment defaults
    ''' and the IVA table, then scans strOrder1 with all connections open at once.
    ''' </summary>
    Private Sub Calcular_Ventas()

        Borrar_Ventas()
        Borrar_Anv()

        '
        ' Calcular registros Order1
        '
        Calcular_registrosOrder1()
        Parametros_ProgressBar()
        Crear_Cuentas()

        '
        ' Actualizar valores default para ajustes
        '
        Actualizar_Ajustes()
        Actualizar_TablaDeIva()

        ChDir(strPathIar)
        Try
            ' The progress bar is reset here, with intReg as its maximum.
            intMax = intReg
            Parametros_ProgressBar()
            cnnBDOpeBas.ConnectionString = modstrcnnBDOpe
            cnnBDOpeBas.Open()
            cnnBDOpeIns.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIns.Open()
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cnnBDOpePlu.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlu.Open()
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()
            cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
            cnnBDOpeRec.Open()
            cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdxPru.Open()
            cnnBDOpeCta.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCta.Open()
            cnnBDOpeIva.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIva.Open()
            cnnBDOpeInsC.ConnectionString = modstrcnnBDOpe
            cnnBDOpeInsC.Open()
            cnnBDRec.ConnectionString = modstrcnnBDOpe
            cnnBDRec.Open()
            cnnBDUpc.ConnectionString = modstrcnnBDOpe
            cnnBDUpc.Open()
            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            cnnBDOpePos.Open()
            cnnBDSta.ConnectionString = modstrcnnBDOpe
            cnnBDSta.Open()
            FileOpen(3, strPathIar & "\" & strOrder1, OpenMode.Input)
            intI = 0
            ' All running totals start from zero on each run.
            decToTotVta = 0
            decTotVta = 0
            decCtoVta = 0
            decTotPlu = 0
            decVnc = 0
            decPnc = 0
            decAju = 0
            DecNaj = 0
            decIva = 0
            While Not EOF(3)
                strLinea = LineInput(3)
                intI += 1
                PBar1.PerformStep()
                ' Column 9 "1" marks item lines and "0" marks lines whose columns 54-61 are summed
                ' into decIva. Item lines are recorded unless column 30 is "V", column 80 is "a",
                ' or column 122 is "f". Lines whose column 31 is "9" are not recorded as items and
                ' take the branch below.
                If Mid(strLinea, 9, 1) = "1" Then
                    If Mid(strLinea, 30, 1) <> "V" Then
                        If Mid(strLinea, 31, 1) <> "9" Then
                            If Mid(strLinea, 122, 1) <> "f" Then
                                If Mid(strLinea, 80, 1) <> "a" Then
                                    If Mid(strLinea, 80, 1) <> "?" Then
                                        Proceso_grabar()
                                    Else
                                        Try
                                            ' CDec parses the text under the current culture, so "
                                            ' 125.50" gives 125.50 and the line is recorded.
                                            ' Non-numeric text raises and is treated as 0, so the
                                            ' line is skipped.
                                            decImpX = CDec(Mid(strLinea, 70, 8))
                                        Catch ex As Exception
                                            decImpX = 0
                                        End Try
                                        If decImpX > 0 Then
                                            Proceso_grabar()
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Among lines whose column 31 is "9", only codes starting "94" are
                            ' adjustments. Two such lines of 10.00 and 5.50 leave decAju at 15.50
                            ' and DecNaj at 2.
                            If Mid(strLinea, 31, 2) = "94" Then
                                Try
                                    ' Val reads digits until the first character it cannot parse,
                                    ' so trailing text does not raise.
                                    decSubVta = Val(Mid(strLinea, 70, 8))
                                Catch ex As Exception
                                    decSubVta = 0
                                End Try
                                decAju = decAju + decSubVta
                                DecNaj = DecNaj + 1
                                strNumPlu = Mid(strLinea, 31, 5)
                                strNumPluX = strNumPlu
                                Leer_Plu()
                                strNumPlu = strNumPluX
                                ' If the catalog lookup left no name, the name is taken from
                                ' columns 37-60 of the order line.
                                If Len(strNomPlu) = 0 Then
                                    strNomPlu = Mid(strLinea, 37, 24)
                                    strNomPlu = EliminaComillas(strNomPlu)
                                End If
                                ' Columns 117-121 are copied to strPtr before the adjustment is
                                ' written.
                                strPtr = Mid(strLinea, 117, 5)
                                Grabar_Aju()
                            End If
                        End If
                    End If
                ElseIf Mid(strLinea, 9, 1) = "0" Then
                    decIva = decIva + CDec(Val(Mid(strLinea, 54, 8)))
                End If
            End While
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' Every connection opened above is closed and disposed here, even when the scan stops
            ' on an error.
            PBar1.Visible = False
            FileClose(3)
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
            cnnBDOpePlu.Close()
            cnnBDOpePlu.Dispose()
            cnnBDOpeIar.Close()
            cnnBDOpeIar.Dispose()
            cnnBDOpeRec.Close()
            cnnBDOpeRec.Dispose()
            cnnBDOpeCdxPru.Close()
            cnnBDOpeCdxPru.Dispose()
            cnnBDOpeBas.Close()
            cnnBDOpeBas.Dispose()
            cnnBDOpeIns.Close()
            cnnBDOpeIns.Dispose()
            cnnBDOpeCta.Close()
            cnnBDOpeCta.Dispose()
            cnnBDOpeIva.Close()
            cnnBDOpeIva.Dispose()
            cnnBDOpeInsC.Close()
            cnnBDOpeInsC.Dispose()
            cnnBDRec.Close()
            cnnBDRec.Dispose()
            cnnBDUpc.Close()
            cnnBDUpc.Dispose()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
            cnnBDSta.Close()
            cnnBDSta.Dispose()
            decToTotVta = decToTotVta
        End Try
        Cursor.Current = Cursors.Default

    End Sub
End Class
End Namespace
