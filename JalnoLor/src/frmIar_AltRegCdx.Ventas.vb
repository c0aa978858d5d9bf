' Rebuilds the OpeVta sales summary from a fixed-width kardex text file and prices each sold item
' at recipe cost. Calcular_Ventas empties OpeVta and counts the file's lines to size the progress
' bar and read the sale date. It then reads each line, keeps the sale lines and pulls out the
' position type, item number, quantity and amount. For each kept line it calls Crear_PluVta, which
' finds the warehouse, merges the line into any existing OpeVta row, costs it through OpeRec and
' writes an update or insert. Values pass between these methods through form-level fields, not
' parameters, so the order of calls matters. The remaining methods fill DataSets and DataViews for
' display, and Calcular_CostoDeVenta costs rows that Carga_Cdx already loaded.
Imports System.Data.SqlClient
Namespace JalnoLor
Partial Public Class frmIar_AltRegCdx
    Inherits System.Windows.Forms.Form

    'Variables de conexion
    Dim cnnBDOpeTip As New SqlConnection 'Conexión para mostrar tabla Tipos
    ''' <summary>
    ''' Calcular_Ventas opens each of these connections once for the whole file, and each lookup
    ''' runs its own reader on one of them, so an open reader on one never blocks a query on
    ''' another.
    ''' </summary>
    Dim cnnBDOpePlu As New SqlConnection
    Dim cnnBDOpeIar As New SqlConnection
    Dim cnnBDOpeRec As New SqlConnection
    Dim cnnBDOpeCdxPru As New SqlConnection

    'Variables de la tabla Ope
    Dim dapOpe As New SqlDataAdapter
    ''' <summary>
    ''' Holds the SQL text built by each method just before it is passed to the update helpers
    ''' through strDatos.
    ''' </summary>
    Dim strOpe As String

    'Variables de la tabla Iar
    Dim dapIar As New SqlDataAdapter
    Dim cmdIar As SqlCommand
    Dim darIar As SqlDataReader
    Dim strIar As String

    'Variables de la tabla Plu
    Dim dapPlu As New SqlDataAdapter
    Dim cmdPlu As SqlCommand
    Dim darPlu As SqlDataReader
    Dim strPlu As String

    'Variables de la tabla PluCat
    Dim dapCdc As New SqlDataAdapter
    Dim strCdc As String

    'Variables de la tabla Rec
    Dim dapRec As New SqlDataAdapter
    Dim cmdRec As SqlCommand
    Dim strRec As String
    Dim darRec As SqlDataReader

    ''' <summary>
    ''' Carga_Cdx sets the query that Exhibe_Cdx later reuses, and the loaded rows are what
    ''' Calcular_CostoDeVenta walks.
    ''' </summary>
    Dim dapCdx As New SqlDataAdapter
    Dim strCdx As String
    Dim davCdx As DataView
    Dim datCdx As DataTable

    'Variables de la tabla Tipos
    Dim dapTip As New SqlDataAdapter
    Dim dasTip As New DataSet
    Dim datTip As DataTable

    'Variables de la tabla Vta
    Dim dapVta As New SqlDataAdapter
    Dim datVta As DataTable

    Dim strDatos As String
    Dim strOrder1 As String
    ''' <summary>
    ''' Folder and file name of the kardex file, which is opened as strPathOrder joined to strOrder1
    ''' with a backslash.
    ''' </summary>
    Dim strPathOrder As String
    Dim strLinea As String
    Dim intReg As Integer
    ''' <summary>
    ''' Five-character item number taken from columns 31-35 of a kardex line, and the suffix of both
    ''' the OpeVta key and the OpeRec key.
    ''' </summary>
    Dim strNumPLu As String
    Dim strLocal As String
    Dim strTPos As String
    Dim strFecVta As String
    Dim strCve As String
    Dim strClave As String
    Dim strClaveRec As String
    Dim strNumAlm As String
    ''' <summary>
    ''' Running quantity and amount for one OpeVta key, seeded from the stored row by Leer_PluVta
    ''' and then increased by the current line.
    ''' </summary>
    Dim decTotVta As Decimal
    Dim decTotPlu As Decimal
    Dim decSubPlu As Decimal
    Dim decSubVta As Decimal
    Dim decPor As Decimal
    Dim decVta As Decimal
    Dim decCtoMap As Decimal
    Dim decCtoMao As Decimal
    Dim decCtoEqu As Decimal
    Dim decCtoDir As Decimal
    Dim decCtoInd As Decimal
    Dim decCtoUni As Decimal
    Dim decUsoHer As Decimal
    Dim decManInt As Decimal
    Dim decPmi As Decimal
    Dim decPreVta As Decimal
    Dim decPorCto1 As Decimal
    Dim decPorCto2 As Decimal
    ''' <summary>
    ''' Results of the cost step: cost of sale, amount minus cost, and cost as a percentage of the
    ''' amount.
    ''' </summary>
    Dim decCtoVta As Decimal
    Dim decDif As Decimal
    Dim bolExistePlu As Boolean
    Dim bolExisteIar As Boolean
    Dim bolExisteRec As Boolean
    Private strTipX As String
    Private strClaveCdx As String
    ''' <summary>
    ''' Needs strPathOrder and strOrder1 set beforehand, and it replaces every row in OpeVta with
    ''' totals built from the file.
    ''' </summary>
    Private Sub Calcular_Ventas()
        'Borrando informacion de tablas Vta
        Borrar_Ventas()
        'Obteniendo los registros del kardex
        Calcular_registrosOrder1()
        ' Runs after Calcular_registrosOrder1 has set intMax to the line count, so the bar gets
        ' one PerformStep per line read below.
        Parametros_ProgressBar()
        'Cambiando el diectorio ****************
        ChDir(strPathOrder)
        Try
            'Abriendo la conexion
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
            'Abre archivo del Kardex
            FileOpen(3, strPathOrder & "\" & strOrder1, OpenMode.Input)
            ' The file is read a second time here under file number 3, and the first pass under
            ' file number 1 has already closed it.
            intI = 0
            decTotVta = 0
            decTotPlu = 0
            Do While Not EOF(3)
                'Muestra control de registros ***************
                strLinea = LineInput(3)
                intI += 1
                PBar1.PerformStep()
                ' Only lines with "1" in column 9, no "V" in column 30 and no "9" in column 31 are
                ' totalled, and all other lines still advance the bar.
                If Mid(strLinea, 9, 1) = "1" Then
                    If Mid(strLinea, 30, 1) <> "V" Then
                        If Mid(strLinea, 31, 1) <> "9" Then
                            strNumPLu = Mid(strLinea, 31, 5)
                            ' This inner Try drops only the current line when it fails, and the
                            ' loop goes on with the next line.
                            Try

                                Try
                                    strLocal = Mid(strLinea, 111, 1)
                                Catch ex As Exception
                                    strLocal = "1"
                                End Try
                                ' A blank or non-digit branch character falls back to "1", because
                                ' Mid returns "" past the end of a short line and "" sorts before
                                ' "1".
                                If strLocal < "1" Or strLocal > "9" Then strLocal = "1"
                                Try
                                    strTPos = Mid(strLinea, 17, 2)
                                Catch ex As Exception
                                    strTPos = "1"
                                End Try
                                ' The two-character position type must be "01" through "09", and
                                ' anything else, including a blank, becomes "05".
                                If strTPos < "01" Or strTPos > "09" Then strTPos = "05"
                                'Obteniendo la cantidad vendida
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
                                'Obteniendo el subtotal de la venta
                                decSubVta = Val(Mid(strLinea, 70, 8))
                                'Obteniendo si el producto es modificador
                                If Mid(strLinea, 80, 1) = "m" Then
                                    If Mid(strLinea, 45, 1) = "m" Then 'Para el segundo modificador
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
            ' Any failure outside the per-line Try, such as opening the file or a connection, ends
            ' the loop here and whatever was already written to OpeVta stays.
            MessageBox.Show(ex.Message)
        Finally
            ' Closes the file and all five connections even after an error, so the next run can
            ' open them again.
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
        End Try
        Cursor.Current = Cursors.Default
    End Sub
    Private Sub Borrar_Ventas()
        Try
            ' Clears every row because Calcular_Ventas adds each line's amounts on top of what
            ' OpeVta already holds.
            strOpe = "DELETE FROM OpeVta"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' First pass over the kardex file that counts its lines into intMax and keeps the
    ''' six-character date at columns 41-46 of the first line.
    ''' </summary>
    Private Sub Calcular_registrosOrder1()
        intReg = 0
        strFecVta = ""
        Try
            'Abre archivo del Kardex
            FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input)
            Do While Not EOF(1)
                strLinea = LineInput(1)
                ' Only the first line supplies the date, and later lines only add to the count.
                If intReg = 0 Then strFecVta = Mid(strLinea, 41, 6)
                intReg += 1
            Loop
        Catch
        Finally
            FileClose(1)
        End Try
        intMax = intReg
        Try
            ' The date is read as month, day, year, so "031524" becomes DateSerial(24, 3, 15) with
            ' a two-digit year, and a conversion error falls back to today.
            datFecVta = DateSerial(CInt(Val(Mid(strFecVta, 5, 2))), CInt(Val(Mid(strFecVta, 1, 2))), CInt(Val(Mid(strFecVta, 3, 2))))
        Catch ex As Exception
            datFecVta = Today
        End Try
    End Sub
    ''' <summary>
    ''' Merges one kardex line into OpeVta. The key is the position type followed by the item, so
    ''' "05" and "12345" give "0512345", and every line with that key adds to one row.
    ''' </summary>
    Private Sub Crear_PluVta()
        strCve = strTPos & strNumPLu
        strClave = strTPos & strNumPLu
        Leer_TabRef()
        ' Totals reset to zero before Leer_PluVta, so a key not yet in OpeVta starts from zero. An
        ' existing key starts from its stored quantity and amount: stored 3 and 150 plus a line of
        ' 2 and 100 gives 5 and 250.
        decTotPlu = 0
        decTotVta = 0
        Leer_PluVta()
        decTotPlu += decSubPlu
        decTotVta += decSubVta
        ' Costing has to follow the accumulation, because it uses the merged decTotPlu and
        ' decTotVta.
        Calcular_CostoDeVenta2()
        Grabar_PluVta()
    End Sub
    Private Sub Calcular_CostoDeVenta2()
        Try
            ' Recipe keys are "5" followed by the item number, such as "512345".
            strClaveRec = "5" & strNumPLu
            Leer_Rec()
            ' Resets the cost components before Calcular_CostoUnitarioReceta, so no values from
            ' the previous item reach this one.
            decCtoMap = 0
            decCtoMao = 0
            decCtoEqu = 0
            decCtoDir = 0
            decManInt = 0
            decUsoHer = 0
            decCtoInd = 0
            decCtoUni = 0
            Calcular_CostoUnitarioReceta()
            ' Example: a unit cost of 20 and quantity 5 give a cost of 100. With an amount of 250,
            ' the difference is 150 and the percentage is 100 / 250 * 100 = 40.
            decCtoVta = decCtoUni * decTotPlu
            decDif = decTotVta - decCtoUni * decTotPlu
            ' A zero amount gives a percentage of 0 instead of dividing by zero.
            If decTotVta = 0 Then
                decPor = 0
            Else
                decPor = (decCtoVta / decTotVta) * 100
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        End Try
    End Sub
    Private Sub Leer_PluVta()
        Try
            '--------------------------------------------------------
            'Verificando si existe el Platillo en la tabla de Ventas
            '--------------------------------------------------------
            bolExistePlu = False
            ' Reads the accumulated row for strCve, if there is one, and sets bolExistePlu so
            ' Grabar_PluVta knows whether to update or insert.
            strPlu = "SELECT * FROM OpeVta WHERE OpeVta_Cve = " & PreparaStr(strCve)
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader
            If darPlu.HasRows Then
                If darPlu.Read Then
                    Try
                        ' Ordinals 5 and 6 are the quantity and amount, matching the sixth and
                        ' seventh values of the INSERT in Grabar_PluVta. Changing the column order
                        ' breaks both.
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
            ' The reader must be closed so that the same connection can run the next line's
            ' lookup.
            darPlu.Close()
        End Try
    End Sub
    Private Sub Grabar_PluVta()
        Try
            ' The update rewrites the totals and cost figures but keeps the type, item, branch
            ' character and warehouse from the first insert.
            If bolExistePlu = True Then 'Significa que ya existe el platillo y debe de actualizarlo
                strCdc = "UPDATE OpeVta SET OpeVta_Can = " & PreparaStr(decTotPlu) & " ,OpeVta_Imp = " & PreparaStr(decTotVta) & " ,OpeVta_Cto = " & PreparaStr(decCtoVta) & " ,OpeVta_Dif = " & PreparaStr(decDif) & " ,OpeVta_Por = " & PreparaStr(decPor) & " ,OpeVta_NumSuc = " & PreparaStr(lblNumLoc.Text) & " WHERE OpeVta_Cve = " & PreparaStr(strCve)
                dapCdc.UpdateCommand = New SqlCommand(strCdc, cnnBDOpe)
                strDatos = strCdc
                Actualiza_datos2()
            Else
                ' The INSERT gives no column names, so the value order must match the table's
                ' column order: key, type, item, branch character, warehouse, quantity, amount,
                ' cost, difference, percentage, branch number.
                strCdc = "INSERT INTO OpeVta VALUES (" & PreparaStr(strCve) & "," & PreparaStr(strTPos) & "," & PreparaStr(strNumPLu) & "," & PreparaStr(strLocal) & "," & PreparaStr(strNumAlm) & "," & PreparaStr(decTotPlu) & "," & PreparaStr(decTotVta) & "," & PreparaStr(decCtoVta) & "," & PreparaStr(decDif) & "," & PreparaStr(decPor) & "," & PreparaStr(lblNumLoc.Text) & ")"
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
    ''' Loads the rows of query strVta into dasVta and exposes them as davVta.
    ''' </summary>
    Private Sub Cargar_Cua()
        Try
            dasVta.Clear()
            dapVta.SelectCommand = New SqlCommand(strVta, cnnBDOpeVta)
            dasVta = New DataSet
            dapVta.Fill(dasVta, "tabVta")
            datVta = dasVta.Tables("tabVta")
            If dasVta IsNot Nothing Then
                davVta = New DataView
                davVta = dasVta.Tables("tabVta").DefaultView
            End If
        Catch ex As Exception
            ' mMet picks how errors are reported: 0 shows a message box and 1 writes the text to
            ' the error log through Grabar_ErrLog.
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapVta.Dispose()
            dasVta.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Runs the query last set in strCdx and opens and closes its own connection around the fill.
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
            If dasCdx IsNot Nothing Then
                davCdx = New DataView
                davCdx = dasCdx.Tables("tabCdx").DefaultView
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Reloads every row of vwTipos into dasTip and exposes it through davTip, and reports errors
    ''' the same way as Cargar_Cua.
    ''' </summary>
    Private Sub Exhibe_Tipos()
        Try
            If dasTip IsNot Nothing Then dasTip.Clear() 'Para limpiar el DataSet
            cnnBDOpeTip.ConnectionString = modstrcnnBDOpe
            cnnBDOpeTip.Open()
            strTipX = "SELECT * FROM vwTipos "
            dapTip.SelectCommand = New SqlCommand(strTipX, cnnBDOpeTip)
            dasTip = New DataSet
            dapTip.Fill(dasTip, "tabTip")
            datTip = dasTip.Tables("tabTip")
            If dasTip IsNot Nothing Then
                davTip = New DataView
                davTip = dasTip.Tables("tabTip").DefaultView
            End If
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 1
                    strMsgLog = ex.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapTip.Dispose()
            dasTip.Dispose()
            cnnBDOpeTip.Close()
            cnnBDOpeTip.Dispose()
        End Try
    End Sub
    Private Sub Carga_Cdx()
        ' The key is 18 "0" characters built with StrDup.
        strClaveCdx = StrDup(18, "0")
        Try
            dasCdx.Clear()
            strCdx = "SELECT * FROM vwMov WHERE aCve  = " & PreparaStr(strClaveCdx)
            ' The connection is not opened here. SqlDataAdapter.Fill opens a closed connection for
            ' the fill and then closes it again.
            dapCdx.SelectCommand = New SqlCommand(strCdx, cnnBDOpeCdx)
            dapCdx.Fill(dasCdx, "tabCdx")
            davCdx = New DataView
            davCdx = dasCdx.Tables("tabCdx").DefaultView
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapCdx.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Prices every row loaded by Carga_Cdx in memory, filling aCto, aDif and aPor on the DataRow.
    ''' Nothing is written to the database here.
    ''' </summary>
    Private Sub Calcular_CostoDeVenta()
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()
        For intI = 0 To davCdx.Count - 1
            Try
                dr1 = dasCdx.Tables("tabCdx").Rows(intI)
                ' Each row's recipe key is "5" plus its aPlu value, and aCan and aImp play the
                ' part that quantity and amount play in Calcular_CostoDeVenta2.
                strClaveRec = "5" & dr1("aPlu")
                decCan = dr1("aCan")
                decVta = dr1("aImp")
                Leer_Rec()
                decCtoMap = 0
                decCtoMao = 0
                decCtoEqu = 0
                decCtoDir = 0
                decManInt = 0
                decUsoHer = 0
                decCtoInd = 0
                decCtoUni = 0
                Calcular_CostoUnitarioReceta()
                dr1("aCto") = decCtoUni * decCan
                dr1("aDif") = decVta - (decCtoUni * decCan)
                ' Example: with aCan 4, unit cost 10 and aImp 80, aCto is 40, aDif is 40 and aPor
                ' is 50. An aImp of 0 gives an aPor of 0.
                If dr1("aImp") = 0 Then
                    dr1("aPor") = 0
                Else
                    dr1("aPor") = (dr1("aCto") / dr1("aImp")) * 100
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
    Private Sub Leer_TabRef()
        Try
            ' Warehouse "001" is the default when no OpeIar row matches or its fourth column
            ' cannot be read as a string.
            strNumAlm = "001"
            bolExisteIar = False
            ' When character 89 of modVecFac is "1", the lookup is also narrowed to the branch
            ' shown in lblNumLoc.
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
    Private Sub Leer_Rec()
        Try
            bolExisteRec = False
            ' Loads four decimal values from columns 10-13 of the recipe row for strClaveRec, and
            ' any value that cannot be read becomes 0.
            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = " & PreparaStr(strClaveRec)
            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)
            darRec = cmdRec.ExecuteReader
            ' When no row matches, bolExisteRec stays False and decPmi, decPreVta, decPorCto1 and
            ' decPorCto2 keep the values from the previous call.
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
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            darRec.Close()
        End Try
    End Sub
End Class
End Namespace
