' Applies data maintenance steps to the operations database with SqlClient. Each step builds its
' SQL statement as text, quotes the literals through PreparaStr, and executes it. Actualiza_BDOpe
' and Actualiza_datos open, use and close their own connection for each statement.
' Actualiza_BDOpe2, Actualiza_datos2 and Alta_Banco instead run on a cnnBDOpe that the caller has
' already opened, which lets the loops reuse one connection. Methods pass state through class
' fields: strVersion, strDat and strDatos carry the statement, bolError carries the outcome, and
' Leer_Parametros fills the vectors and values that the insert and update steps read.
Imports System.Data.SqlClient
Partial Public Class claActBDOpe
    ''' <summary>
    ''' Counts the "1" characters in positions 1 to 100 of strVector, which Leer_TablaVersion must
    ''' load first. Mid returns "" past the end, so a shorter vector simply counts fewer. bolError
    ''' is False only for exactly 44 set flags, so both 43 and 45 mark an error.
    ''' </summary>
    Private Sub Validar_Version()
        intVer = 0
        intI = 1
        Do While intI <= 100
            If Mid(strVector, intI, 1) = "1" Then
                intVer = intVer + 1
            End If
            intI = intI + 1
        Loop
        If intVer <> 44 Then
            bolError = True
        Else
            bolError = False
        End If
    End Sub
    ''' <summary>
    ''' Opens cnnBDOpe once and leaves it open for all nine passes, because Actualiza_BDOpe2 expects
    ''' an open connection. The loop index only selects which fixed key and RFC pair is written on
    ''' that pass.
    ''' </summary>
    Private Sub Actualizar_BcoSat()
        cnnBDOpe.ConnectionString = modstrcnnBDOpe
        cnnBDOpe.Open()

        For intI = 1 To 9
            Select Case intI
                Case 1
                    strCveBcoSat = "062"
                    strRfcBco = "BAF950102JP5"
                    Actualizar_RfcBcoSat()

                Case 2
                    strCveBcoSat = "030"
                    strRfcBco = "BBA940707IE1"
                    Actualizar_RfcBcoSat()

                Case 3
                    strCveBcoSat = "036"
                    strRfcBco = "BII931004P61"
                    Actualizar_RfcBcoSat()

                Case 4
                    strCveBcoSat = "072"
                    strRfcBco = "BMN930209927"
                    Actualizar_RfcBcoSat()

                Case 5
                    strCveBcoSat = "002"
                    strRfcBco = "BNM840515VB1"
                    Actualizar_RfcBcoSat()

                Case 6
                    strCveBcoSat = "014"
                    strRfcBco = "BSM970519DU8"
                    Actualizar_RfcBcoSat()

                Case 7
                    strCveBcoSat = "012"
                    strRfcBco = "BBA830831LJ2"
                    Actualizar_RfcBcoSat()

                Case 8
                    strCveBcoSat = "021"
                    strRfcBco = "HMI950125KG8"
                    Actualizar_RfcBcoSat()
                Case 9
                    strCveBcoSat = "044"
                    strRfcBco = "SIN9412025I4"
                    Actualizar_RfcBcoSat()
            End Select
        Next intI
        ' Each pass swallows its own failures, so this close is reached unless the Open above
        ' throws.
        cnnBDOpe.Close()
        cnnBDOpe.Dispose()
    End Sub
    ''' <summary>
    ''' Updates the RFC of the single OpeSatBan row whose key is strCveBcoSat. The statement is
    ''' executed from strVersion by Actualiza_BDOpe2, which also sets bolError.
    ''' </summary>
    Private Sub Actualizar_RfcBcoSat()
        Try
            strVersion = "UPDATE OpeSatBan SET OpeSatBan_Rfc = " + PreparaStr(strRfcBco) + " WHERE OpeSatBan_Cve = " + PreparaStr(strCveBcoSat)
            dapBco.UpdateCommand = New SqlCommand(strVersion, cnnBDOpe)
            strDatos = strVersion
            Actualiza_BDOpe2()
        Catch ex As Exception
        Finally
            dapBco.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Inserts strNum into OpeRep with two NULL columns, since PreparaStr turns an empty string
    ''' into NULL. Actualiza_datos opens its own connection, so the caller needs no setup.
    ''' </summary>
    Private Sub Alta_Col()
        Try
            strDat = "INSERT INTO OpeRep VALUES (" + PreparaStr(strNum) + "," + PreparaStr("") + "," + PreparaStr("") + ")"
            dapDat.InsertCommand = New SqlCommand(strDat, cnnBDOpeDat)
            strDat = strDat
            Actualiza_datos()
        Catch ex As Exception
            Beep()
        Finally
            dapDat.Dispose()
        End Try
    End Sub
    Private Sub Alta_CatSatProdServ()
        strArch = strPF + "\SoftEjemplo\Facturación\TxtSat\c_ClaveProdServ.csv"
        ' FileOpen sits outside the Try, so a missing file is raised to the caller rather than
        ' swallowed.
        FileOpen(1, strArch, OpenMode.Input)
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            intI = 0

            Do While Not EOF(1)
                strLinea = LineInput(1)
                intI = intI + 1
                If intI > 5 Then
                    Dim myarray As String() = Split(strLinea, ",")
                    strCve = myarray(0)
                    Try
                        strDes = myarray(1).Trim()
                    Catch ex As Exception
                        strDes = ""
                    End Try
                    strDatos = "INSERT INTO OpeSatProdServ VALUES (" + PreparaStr(strCve) + "," + PreparaStr(strDes) + ")"
                    ' Runs on the already-open cnnBDOpe and ignores errors, so a rejected row is
                    ' skipped and loading continues.
                    Actualiza_datos2()
                End If
            Loop
            FileClose(1)
            cnnBDOpe.Close()

            cmdDatos.Dispose()
        Catch ex As Exception
        Finally
            ' Repeating the closes here releases file number 1 and the connection even when Open
            ' or a row fails partway.
            FileClose(1)
            cnnBDOpe.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Inserts an OpeSuc row built from the values Leer_Parametros loaded. The empty location name
    ''' becomes NULL and decIva is passed as text. It then moves the location held in positions 98
    ''' to 100 of strVecFac into OpePrm_Suc for the current strClave.
    ''' </summary>
    Private Sub Alta_De_UrlAsignado()
        strNomLoc = ""
        Try
            strDat = "INSERT INTO OpeSuc VALUES (" + PreparaStr(strLoc) + "," + PreparaStr(strNomLoc) + "," + PreparaStr(strUrl) + "," + PreparaStr(strVecSup) + "," + PreparaStr("0") + "," + PreparaStr(strIvi) + "," + PreparaStr(decIva) + ")"
            dapDat.InsertCommand = New SqlCommand(strDat, cnnBDOpeDat)
            strDat = strDat
            Actualiza_datos()
        Catch ex As Exception
            Beep()
        Finally
            dapDat.Dispose()
        End Try
        ' The old value must be read before the Mid statement below overwrites it, or OpePrm_Suc
        ' would receive "000". For example, if the vector holds "005" at 98 to 100, OpePrm_Suc
        ' gets "005" and the vector stores "000" there. OpePrm_NomSuc becomes NULL because
        ' strNomLoc is empty.
        strLoc = Mid(strVecFac, 98, 3)
        strNomLoc = ""
        Mid(strVecFac, 98, 3) = "000"
        ' This statement applies only to the OpePrm row of the current company key.
        strVersion = "UPDATE OpePrm SET OpePrm_Suc = " + PreparaStr(strLoc) + ", OpePrm_NomSuc = " + PreparaStr(strNomLoc) + ", OpePrm_VecFac = " + PreparaStr(strVecFac) + " WHERE OpePrm_Cve = " + PreparaStr(strClave)
        ' Opens its own connection and reports the outcome in bolError.
        Actualiza_BDOpe()
    End Sub
    ''' <summary>
    ''' Only the first row of OpeVersion is read, and its first column, trimmed, becomes strVector.
    ''' An empty table, a failed query or a non-string value leaves bolError True.
    ''' </summary>
    Private Sub Leer_TablaVersion()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strVersion = "SELECT * FROM OpeVersion"
            cmdVersion = New SqlCommand(strVersion, cnnBDOpe)
            darVersion = cmdVersion.ExecuteReader
            If darVersion.HasRows Then
                If darVersion.Read Then
                    bolError = False
                    strVector = darVersion.GetString(0).Trim
                End If
            Else
                bolError = True
            End If
        Catch ex As Exception
            Beep()
            bolError = True
        Finally
            cmdVersion.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Removes every OpeCmb row in group "01" so that Alta_De_Combos2 can insert that group again
    ''' from scratch.
    ''' </summary>
    Private Sub Borrar_TablaRegimenes()
        Try
            strDat = "DELETE OpeCmb WHERE OpeCmb_Cve = " + PreparaStr("01")
            dapDat.InsertCommand = New SqlCommand(strDat, cnnBDOpeDat)
            strDat = strDat
            Actualiza_datos()
        Catch ex As Exception
            Beep()
        Finally
            dapDat.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Executes strVersion on a freshly opened cnnBDOpe and then closes and disposes it, setting
    ''' bolError from the result. The connection string is assigned before every Open. If cnnBDOpe
    ''' is already open, Open throws, and the result is bolError True with nothing executed.
    ''' </summary>
    Private Sub Actualiza_BDOpe()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdVersion = New SqlCommand(strVersion, cnnBDOpe)
            dapVersion.InsertCommand = New SqlCommand(strVersion, cnnBDOpe)
            cmdVersion.ExecuteNonQuery()
            bolError = False
        Catch ex As Exception
            Beep()
            bolError = True
        Finally
            dapVersion.Dispose()
            cmdVersion.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Unlike Actualiza_BDOpe, this requires cnnBDOpe to be open already and leaves it open, so a
    ''' loop can run many statements on one connection. With a closed connection ExecuteNonQuery
    ''' throws, which only sets bolError.
    ''' </summary>
    Private Sub Actualiza_BDOpe2()
        Try
            cmdVersion = New SqlCommand(strVersion, cnnBDOpe)
            dapVersion.InsertCommand = New SqlCommand(strVersion, cnnBDOpe)
            cmdVersion.ExecuteNonQuery()
            bolError = False
        Catch ex As Exception
            bolError = True
        Finally
            dapVersion.Dispose()
            cmdVersion.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' There is no Try here, so a Nothing field makes PreparaStr throw to the caller. Database
    ''' errors are only beeped inside Actualiza_datos.
    ''' </summary>
    Private Sub Alta_Registro()
        strDat = "INSERT INTO OpeCbc VALUES (" + PreparaStr(strCve) + "," + PreparaStr(strDes) + "," + PreparaStr(decTc) + "," + PreparaStr(strSta) + ")"
        dapDat.InsertCommand = New SqlCommand(strDat, cnnBDOpeDat)
        Actualiza_datos()
    End Sub
    ''' <summary>
    ''' Adds one OpeCmb entry from strCve (the group), strOrd (its position) and strDes. All three
    ''' fields must be set before the call.
    ''' </summary>
    Private Sub Alta_Combo()
        strDat = "INSERT INTO OpeCmb VALUES (" + PreparaStr(strCve) + "," + PreparaStr(strOrd) + "," + PreparaStr(strDes) + ")"
        dapDat.InsertCommand = New SqlCommand(strDat, cnnBDOpeDat)
        Actualiza_datos()
    End Sub
    ''' <summary>
    ''' Keeps the first 100 characters of each vector and appends 150 zeros, which resets every flag
    ''' from position 101 onward. A vector of 100 or more characters ends up exactly 250 long, while
    ''' a 60-character one becomes 210. If building the value fails, the vector falls back to 250
    ''' zeros.
    ''' </summary>
    Private Sub Grabar_parametros()
        Try
            strVecCom = Mid(strVecCom, 1, 100) + StrDup(150, "0")
        Catch ex As Exception
            strVecCom = StrDup(250, "0")
        End Try
        Try
            strVecFac = Mid(strVecFac, 1, 100) + StrDup(150, "0")
        Catch ex As Exception
            strVecFac = StrDup(250, "0")
        End Try
        Try
            strPrm = "UPDATE OpePrm SET OpePrm_VecCom = " + PreparaStr(strVecCom) + " ,OpePrm_VecFac = " + PreparaStr(strVecFac) + " WHERE OpePrm_Cve = " + PreparaStr(strClave)
            dapOpe.UpdateCommand = New SqlCommand(strPrm, cnnBDOpe)
            strDat = strPrm
            ' Actualiza_datos executes strDat on its own connection, so the command assigned to
            ' dapOpe is not what runs.
            Actualiza_datos()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Executes strDat for all callers, using cnnBDOpeDat with the same connection string as
    ''' cnnBDOpe. The connection is opened and closed around each statement. Failures only beep and
    ''' bolError is left untouched, so callers get no failure signal.
    ''' </summary>
    Private Sub Actualiza_datos()
        Try
            cnnBDOpeDat.ConnectionString = modstrcnnBDOpe
            cnnBDOpeDat.Open()
            cmdDat = New SqlCommand(strDat, cnnBDOpeDat)
            cmdDat.ExecuteNonQuery()
        Catch ex As Exception
            Beep()
        Finally
            cmdDat.Dispose()
            cnnBDOpeDat.Close()
            cnnBDOpeDat.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Executes strDatos on the already-open cnnBDOpe and discards any error.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        Try

            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()

        Catch ex As Exception
        Finally
            cmdDatos.Dispose()

        End Try
    End Sub
    ''' <summary>
    ''' Expects cnnBDOpe to be open already and swallows errors, so one failing CSV row does not
    ''' stop the loop that called it.
    ''' </summary>
    Private Sub Actualiza_datos2()
        Try

            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()

        Catch ex As Exception
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Turns a value into a SQL literal. A blank or all-space value becomes an unquoted NULL.
    ''' Anything else has its single quotes doubled and is trimmed and wrapped in quotes, for
    ''' example " 5 o'clock " becomes '5 o''clock'. "0" is not blank, so it becomes '0'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim() = "" Then
            Return "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            Return "'" + strValor.Trim() + "'"
        End If
    End Function
    ''' <summary>
    ''' Reads the OpePrm row for strClave by column position, so the positions must match the
    ''' table's column order. Each field has its own Try, so a NULL or mistyped column falls back to
    ''' a default without losing the others. The defaults are 0, "0", 250 zeros, "00000000" or "".
    ''' When no row exists, every field keeps its previous value.
    ''' </summary>
    Private Sub Leer_Parametros()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " + PreparaStr(strClave)
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader
            If darOpe.HasRows Then
                If darOpe.Read Then
                    Try
                        decIva = darOpe.GetDecimal(3)
                    Catch ex As Exception
                        decIva = 0

                    End Try
                    Try
                        strIvi = darOpe.GetString(4).Trim
                    Catch ex As Exception
                        strIvi = "0"

                    End Try
                    Try
                        strVecCom = darOpe.GetString(26)
                    Catch ex As Exception
                        strVecCom = StrDup(250, "0")
                    End Try
                    Try
                        strVecFac = darOpe.GetString(32)
                    Catch ex As Exception
                        strVecFac = StrDup(250, "0")
                    End Try
                    Try
                        ' The location is the same three-character slot at position 98 that
                        ' Alta_De_UrlAsignado later resets to "000".
                        strLoc = Mid(strVecFac, 98, 3)
                    Catch ex As Exception
                        strLoc = "000"
                    End Try
                    Try
                        strVecSup = darOpe.GetString(69).Trim
                    Catch ex As Exception
                        strVecSup = "00000000"
                    End Try
                    Try
                        strUrl = darOpe.GetString(71).Trim
                    Catch ex As Exception
                        strUrl = ""
                    End Try
                End If
            End If
        Catch ex As Exception
            Beep()
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            ' The check for Nothing covers a failure that happens before ExecuteReader returns a
            ' reader.
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Empties OpeSatBan through Borra_CatBanSat, which uses its own connection. It then reloads
    ''' the table from the bank CSV, skipping the first five lines. Here FileOpen is inside the Try,
    ''' so a missing file ends the method quietly with the table already emptied.
    ''' </summary>
    Private Sub Actualizar_CatBanSat()
        Borra_CatBanSat()
        strArch = strPF + "\SoftEjemplo\Facturación\TxtSat\c_Banco.csv"
        Try
            FileOpen(1, strArch, OpenMode.Input)
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            intLin = 0

            Do While Not EOF(1)
                strLinea = LineInput(1)
                intLin = intLin + 1
                If intLin >= 6 Then
                    Dim myarray As String() = Split(strLinea, ",")
                    Try
                        strCve = myarray(0)
                    Catch ex As Exception
                        strCve = ""
                    End Try
                    ' Normalizes keys to three digits, so "2" becomes "002". Keys of three or more
                    ' characters are kept as they are, and an empty key becomes "000".
                    strCve = strCve.PadLeft(3, "0"c)
                    Try
                        strNom = myarray(1).Trim
                    Catch ex As Exception
                        strNom = ""
                    End Try
                    strDatos = "INSERT INTO OpeSatBan VALUES (" + PreparaStr(strCve) + "," + PreparaStr(strNom) + ")"
                    Actualiza_datos2()
                End If
            Loop
            FileClose(1)
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
            cmdDatos.Dispose()
        Catch ex As Exception

        Finally
            FileClose(1)
            cnnBDOpe.Close()
        End Try
    End Sub
    ''' <summary>
    ''' TRUNCATE removes all rows. A failure here only beeps, and the caller goes on to load rows
    ''' anyway.
    ''' </summary>
    Private Sub Borra_CatBanSat()
        Try
            strDat = "TRUNCATE TABLE OpeSatBan "
            dapDat.DeleteCommand = New SqlCommand(strDat, cnnBDOpeDat)
            Actualiza_datos()
        Catch ex As Exception
        Finally
            dapDat.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Inserts entries 1 through intMaxBan of strCveBS and strDesBS, so index 0 is never used and a
    ''' count of 0 inserts nothing. All inserts share the connection opened here.
    ''' </summary>
    Private Sub Alta_BancosSat()
        cnnBDOpe.ConnectionString = modstrcnnBDOpe
        cnnBDOpe.Open()
        Asignar_Bancos()
        For intI = 1 To intMaxBan
            strDatos = "INSERT INTO OpeSatBan VALUES (" + PreparaStr(strCveBS(intI)) + "," + PreparaStr(strDesBS(intI)) + ")"
            Alta_Banco()
        Next
        cnnBDOpe.Close()
        cmdDatos.Dispose()
    End Sub
    ''' <summary>
    ''' Runs strDatos on the open cnnBDOpe, beeps on failure and lets the loop continue.
    ''' </summary>
    Private Sub Alta_Banco()
        Try
            dapDatos.InsertCommand = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            Beep()
        Finally
            cmdDatos.Dispose()
            dapDatos.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Seeds three OpeCmb groups: "01" with six entries, "02" with two and "03" with seven. strCve
    ''' keeps its value across calls, so it is only reassigned at each group boundary.
    ''' </summary>
    Private Sub Alta_De_Combos()
        strCve = "01"
        strOrd = "01"
        strDes = "GENERAL DE LEY PERSONAS MORALES"
        Alta_Combo()
        strOrd = "02"
        strDes = "PERSONAS MORALES FIN NO LUCRATIVO"
        Alta_Combo()
        strOrd = "03"
        strDes = "REGIMEN SIMPLIFICADO"
        Alta_Combo()
        strOrd = "04"
        strDes = "PEQUEÑO CONTRIBUYENTE"
        Alta_Combo()
        strOrd = "05"
        strDes = "REGIMEN INTERMEDIO"
        Alta_Combo()
        strOrd = "06"
        strDes = "ACTIVIDAD EMPRESARIAL Y PROFESIONAL"
        Alta_Combo()
        'Combo Tipo de Pagos
        strCve = "02"
        strOrd = "01"
        strDes = "PAGO EN UNA SOLA EXHIBICION"
        Alta_Combo()
        strOrd = "02"
        strDes = "PAGO EN PARCIALIDADES"
        Alta_Combo()

        'Combo Forma de Pago
        strCve = "03"
        strOrd = "01"
        strDes = "EFECTIVO"
        Alta_Combo()
        strOrd = "02"
        strDes = "TARJETA DE CREDITO"
        Alta_Combo()
        strOrd = "03"
        strDes = "TARJETA DE DEBITO"
        Alta_Combo()
        strOrd = "04"
        strDes = "CHEQUE NOMINATIVO"
        Alta_Combo()
        strOrd = "05"
        strDes = "TRANSFERENCIA ELECTRONICA DE FONDOS"
        Alta_Combo()
        strOrd = "06"
        strDes = "CREDITO DE SERVICIOS"
        Alta_Combo()
        strOrd = "07"
        strDes = "NO IDENTIFICADO"
        Alta_Combo()
    End Sub
    ''' <summary>
    ''' Clears group "01" first and then inserts a ten-entry list in its place. Groups "02" and "03"
    ''' are left as they are.
    ''' </summary>
    Private Sub Alta_De_Combos2()
        Borrar_TablaRegimenes()
        strCve = "01"
        strOrd = "01"
        strDes = "GENERAL DE LEY PERSONAS MORALES"
        Alta_Combo()
        strOrd = "02"
        strDes = "REGIMEN OPCIONAL PARA GRUPOS DE SOCIEDADES"
        Alta_Combo()
        strOrd = "03"
        strDes = "DE LOS COORDINADOS DE AUTOTRANSPORTE"
        Alta_Combo()
        strOrd = "04"
        strDes = "ACTIVIDADES AGRICOLAS, GANADERAS, SILVICOLAS Y PESQUERAS"
        Alta_Combo()
        strOrd = "05"
        strDes = "PERSONAS MORALES CON FINES NO LUCRATIVOS"
        Alta_Combo()
        strOrd = "06"
        strDes = "SUELDOS Y SALARIOS"
        Alta_Combo()
        strOrd = "07"
        strDes = "ACTIVIDADADES EMPRESARIALES Y PROFESIONALES"
        Alta_Combo()
        strOrd = "08"
        strDes = "INCORPORACION FISCAL"
        Alta_Combo()
        strOrd = "09"
        strDes = "ARRENDAMIENTO DE INMUEBLES"
        Alta_Combo()
        strOrd = "10"
        strDes = "HONORARIOS SERVICIOS PROFESIONALES"
        Alta_Combo()
    End Sub

End Class
