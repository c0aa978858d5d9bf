' Checks product tax data and computes cost and margin figures for a point-of-sale form, and loads
' the location settings the form shows. Calcular_Porcentajes walks the rows of the tabCdx table
' and writes cost percentage, actual-versus-ideal cost ratio and estimated loss back into each
' row. Verificar_IvaUpc restores the backup for the chosen date, scans a fixed-width sales file,
' and looks up each qualifying UPC through Leer_Upc and Leer_Iva. It writes any tax mismatches and
' unknown UPCs to Ivas.txt through Grabar_ArchivoTxt, and Exhibe_ArchivoTxt opens that file for
' viewing. The methods pass data only through shared form and module fields such as strIns,
' strLinea2, decPorIvaUpc and the modNumLoc family, so callers must set those fields and open the
' matching connections and file numbers first. Errors go to mMet: 0 shows a message box, 1 writes
' to the error log, and any other value drops them silently.
Option Strict Off
Option Explicit On
Imports System.Data
Imports System.Data.SqlClient
Namespace JalnoLor
Partial Public Class frmIar_AltInsVtaPdv
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Computes per-row cost figures for every row in tabCdx and stores them back into the row's
    ''' own columns. After Calcular_CostoUnitarioReceta runs, it reads decPreVta, decCtoUni and
    ''' decPorCto1, so it uses whatever values that step left in those fields.
    ''' </summary>
    Private Sub Calcular_Porcentajes()
        '**********************************************************************
        '* Ultimos costos
        '**********************************************************************
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        ' All three connections use the same connection string, stay open for the whole loop, and
        ' are closed and disposed only after the loop ends.
        cnnBDOpeRec.Open()
        cnnBDOpeCdxPru.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdxPru.Open()
        cnnBDOpeBas.ConnectionString = modstrcnnBDOpe
        cnnBDOpeBas.Open()
        '**********************************************************************
        '* Obtener valores maximo y minimo, para poner limite del progress bar
        '**********************************************************************
        intMax = davCdx.Count
        Parametros_ProgressBar() 'siguiente linea para insert
        ' The loop bound comes from the view davCdx, but each row is fetched by position from the
        ' underlying table.
        For intP = 0 To davCdx.Count - 1
            'Barra de progreso
            PBar1.PerformStep()
            Try
                dr3 = dasCdx.Tables("tabCdx").Rows(intP)
                Try     'receta 
                    'ultimos costos introduccion
                    strClaveRec = "5" & dr3("aPlu")
                    Leer_Rec()
                    ' Resetting the accumulators for every row keeps one recipe's totals from
                    ' carrying into the next.
                    decCtoMap = 0  'costo materia prima
                    decCtoMao = 0  'costo mano obra 
                    decCtoEqu = 0  'costo equipo
                    decCtoDir = 0  'costo directo
                    decManInt = 0  'mano obra indirect
                    decUsoHer = 0  'uso de herramental
                    decCtoInd = 0  'costo indirecto
                    decCtoUni = 0  'costo unitario de la 
                    '------------------------------------------------------------
                    Calcular_CostoUnitarioReceta()
                    '------------------------------------------------------------
                    decNet = CDec(dr3("aNet"))
                    decCto = CDec(dr3("aCto"))
                    ' aPor is cost as a percentage of net, so aCto 30 and aNet 120 give 25. A net
                    ' of zero or less stores 0 and avoids a division by zero.
                    If decNet > 0 Then
                        decPor = decCto / decNet * 100
                    Else
                        decPor = 0
                    End If
                    dr3("aPor") = CDec(decPor)
                    '2a columna de margenes introduccion
                    '=================================================================================================================
                    'Cálculo de ventas por referencia
                    '=================================================================================================================
                    dr3("aPre") = CDec(decPreVta)
                    ' aCre holds unit cost, aDre holds price minus cost, and aRea holds cost as a
                    ' percentage of price. For example, cost 40 and price 100 give aDre 60 and
                    ' aRea 40, and a zero price stores aRea 0.
                    dr3("aCre") = CDec(decCtoUni)
                    dr3("aDre") = CDec(decPreVta - decCtoUni)
                    If decPreVta = 0 Then
                        dr3("aRea") = 0
                    Else
                        dr3("aRea") = decCtoUni / decPreVta * 100
                    End If
                    dr3("aIde") = decPorCto1
                    decPorRea = dr3("aRea")
                    decPorIde = dr3("aIde")
                    ' A loss is recorded only when the actual cost ratio is above the ideal ratio
                    ' aIde. The ideal price is the cost divided by the ideal fraction, so cost 40
                    ' with aIde 25 gives 160. With price 100 and aCan 3, the loss is (160 - 100) *
                    ' 3 = 180. If aIde is 0, the ideal price is 0 and the loss becomes minus price
                    ' times aCan.
                    If decPorRea > decPorIde Then
                        If decPorIde = 0 Then
                            decPveIde = 0
                        Else
                            decPveIde = decCtoUni / (decPorIde / 100)
                        End If
                        decPerdida = (decPveIde - decPreVta) * dr3("aCan")
                    Else
                        decPerdida = 0
                    End If
                    dr3("aPer") = decPerdida
                Catch exc As Exception
                    ' The inner handler lets one failing row be reported and the loop go on to the
                    ' next row. The outer handler covers a failure while fetching the row itself.
                    Select Case mMet
                        Case 0
                            MessageBox.Show(exc.Message.ToString)
                        Case 1
                            strMsgLog = exc.Message.ToString
                            Grabar_ErrLog()
                    End Select
                End Try

            Catch exc As Exception
                Select Case mMet
                    Case 0
                        MessageBox.Show(exc.Message.ToString)
                    Case 1
                        strMsgLog = exc.Message.ToString
                        Grabar_ErrLog()
                End Select
            End Try
        Next
        ' Hides the bar and releases the three connections opened at the start.
        PBar1.Visible = False
        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()
        cnnBDOpeCdxPru.Close()
        cnnBDOpeCdxPru.Dispose()
        cnnBDOpeBas.Close()
        cnnBDOpeBas.Dispose()
    End Sub
    ''' <summary>
    ''' Runs the query that the caller left in strIns on cnnBDOpeIns, which must already be open,
    ''' and reads only the first row. It fills strCveIns, strDesc, strUco, the net price decPco and
    ''' strUpcAlt, and sets bolExisteUpc when a row was read.
    ''' </summary>
    Private Sub Leer_Upc()
        decPco = 0
        Try
            bolExisteUpc = False
            '=============================================================================================================
            cmdIns = New SqlClient.SqlCommand(strIns, cnnBDOpeIns)
            dapIns.SelectCommand = New SqlClient.SqlCommand(strIns, cnnBDOpeIns)
            darIns = cmdIns.ExecuteReader
            If darIns.HasRows Then
                If darIns.Read() Then
                    '----------------------------------------------------------------------------------------------
                    strCveIns = darIns.GetString(0).Trim
                    strTp1 = Mid(strCveIns, 1, 1)
                    strTp2 = Mid(strCveIns, 2)
                    Try
                        strDesc = darIns.GetString(1).Trim
                    Catch exc As Exception
                        strDesc = ""
                    End Try
                    Try
                        strUco = darIns.GetString(2).Trim
                    Catch exc As Exception
                        strUco = ""
                    End Try
                    ' The price is read from column ordinal 4, and 0 is used when that column
                    ' cannot be read as a decimal.
                    Try
                        decPco = darIns.GetDecimal(4)
                    Catch exc As Exception
                        decPco = 0
                    End Try
                    Try
                        ' The tax key from column 14 goes to Leer_Iva through strTabIvaUpc. If the
                        ' key cannot be read, key "0" and rate 0 are used instead. Leer_Iva
                        ' catches its own errors, so a failed rate lookup does not reach this
                        ' handler.
                        strTabIvaUpc = darIns.GetString(14).Trim
                        Leer_Iva()
                    Catch exc As Exception
                        strTabIvaUpc = "0"
                        decPorIvaUpc = 0
                    End Try
                    ' Removes tax from the price: 116 at a rate of 16 gives 116 / 1.16 = 100. A
                    ' rate of 0 leaves the price unchanged.
                    decPco = decPco / (1 + (decPorIvaUpc / 100))
                    Try
                        strUpcAlt = darIns.GetString(10).Trim
                    Catch exc As Exception
                        strUpcAlt = ""
                    End Try
                    ' This is set only after every field has been read. If column 0 cannot be
                    ' read, bolExisteUpc stays False and the caller reports the UPC as not
                    ' existing.
                    bolExisteUpc = True
                End If
            End If
        Catch exc As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            cmdIns.Dispose()
            dapIns.Dispose()
            If darIns IsNot Nothing Then darIns.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Looks up the tax table row whose key is strTabIvaUpc on cnnBDOpeIva, which the caller must
    ''' have opened, and takes column 1 as the rate. The rate is reset to 0 first, so a missing row
    ''' or unreadable value gives 0.
    ''' </summary>
    Private Sub Leer_Iva()
        Try
            decPorIvaUpc = 0
            strIva = "SELECT * FROM OpeIva WHERE OpeIva_Clave = " & PreparaStr(strTabIvaUpc)
            cmdIva = New SqlClient.SqlCommand(strIva, cnnBDOpeIva)
            dapIva.SelectCommand = New SqlClient.SqlCommand(strIva, cnnBDOpeIva)
            darIva = cmdIva.ExecuteReader
            If darIva.HasRows Then
                If darIva.Read() Then
                    Try
                        decPorIvaUpc = darIva.GetDecimal(1)
                    Catch exc As Exception
                        decPorIvaUpc = 0
                    End Try
                End If
            End If
        Catch exc As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            cmdIva.Dispose()
            dapIva.Dispose()
            If darIva IsNot Nothing Then darIva.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the zip named strBKaaaammdd under strPathIar and extracts the database data and log
    ''' files into that same folder. Any failure is swallowed, and the archive is closed in every
    ''' case.
    ''' </summary>
    Private Sub Descompacta_Bk()
        ChDir(mstrPathIar)
        PBar1.PerformStep()
        Try
            strZip = strPathIar & "\" & strBKaaaammdd
            ZipForge1.FileName = strZip
            ZipForge1.OpenArchive(System.IO.FileMode.Open)
            'Obligatorio para extraer con ruta
            ZipForge1.BaseDir = strPathIar
            ZipForge1.ExtractFiles("*.MDF")
            ZipForge1.ExtractFiles("*.LDF")
        Catch exc As Exception
        Finally
            ZipForge1.CloseArchive()
        End Try
    End Sub
    Private Sub Verificar_IvaUpc()
        Try
            ' Builds the backup name BK plus a four-digit year, a two-digit month and a two-digit
            ' day, then .zip, so month 3 and day 5 become "03" and "05". strFechag holds the same
            ' eight digits.
            strFechaBk = dtpFecha.Value.Year & Format(dtpFecha.Value.Month, "00") & Format(dtpFecha.Value.Day, "00")
            strBKaaaammdd = "BK" & strFechaBk & ".zip"
            strFechag = Format(dtpFecha.Value.Date, "yyyyMMdd")
            ' Order matters: old files are cleared, the day's backup is copied, unpacked and
            ' attached, and only then validated.
            Borrar_archivos()
            Copia_BKmmddaaaa()
            Descompacta_Bk()
            Asignar_conexion()
            Separar_BD2()
            Adjuntar_BD()
            ' The sales file is scanned only when validation succeeds. Otherwise bolErrTransf is
            ' set and no report is written.
            If Valida_archivosTrfIar() Then
                bolErrTransf = False
                Cargar_tabla_Plus()
                'siguiente linea para insert
                intMax = intReg
                '==============================================================================================
                'siguiente linea para insert
                Parametros_ProgressBar()
                '=============================================================================================
                ChDir(strPathIar)
                ' File number 3 is the sales input that the loop reads line by line.
                FileOpen(3, strPathIar & "\" & strOrder1, OpenMode.Input)
                intI = 0
                intStaTxt = 0 'texto no existe
                ' Any old report is deleted first, and the error is ignored when none exists. The
                ' file is then opened as number 1, which Grabar_ArchivoTxt writes to.
                strArch = strPathDocs & "\Ivas.txt"
                Try
                    Kill(strArch)
                Catch exc As Exception

                End Try
                FileOpen(1, strArch, OpenMode.Output)
                ' These two connections must be open before Leer_Upc and Leer_Iva run, and they
                ' stay open for the whole scan.
                cnnBDOpeIns.ConnectionString = modstrcnnBDOpe
                cnnBDOpeIns.Open()
                cnnBDOpeIva.ConnectionString = modstrcnnBDOpe
                cnnBDOpeIva.Open()
                Do While Not EOF(3)
                    strLinea = LineInput(3)
                    intI = intI + 1
                    'siguiente linea para insert
                    PBar1.PerformStep()
                    ' A line qualifies only if, using 1-based fixed positions, position 9 is "1",
                    ' position 30 is not "V", position 31 is not "9", position 122 is not "f", and
                    ' position 80 is "G" or "R". The last test already excludes "a" and "?".
                    If Mid(strLinea, 9, 1) = "1" Then
                        If Mid(strLinea, 30, 1) <> "V" Then
                            If Mid(strLinea, 31, 1) <> "9" Then
                                If Mid(strLinea, 122, 1) <> "f" Then
                                    If Mid(strLinea, 80, 1) <> "a" Then
                                        If Mid(strLinea, 80, 1) <> "?" Then
                                            If Mid(strLinea, 80, 1) = "G" Or _
                                               Mid(strLinea, 80, 1) = "R" Then
                                                ' The UPC is the 12 characters starting at position
                                                ' 49.
                                                strUpc = Mid(strLinea, 49, 12)
                                                ' Picks the lookup column. When position 65 of
                                                ' modVecFac is "1", the lookup is always by UPC.
                                                ' Otherwise a UPC starting with six zeros is looked
                                                ' up by key "0" plus characters 8 to 12 of the
                                                ' trimmed UPC, so "000000212345" becomes "012345".
                                                ' Any other UPC is looked up by UPC.
                                                If Mid(modVecFac, 65, 1) = "1" Then
                                                    strIns = "SELECT * FROM OpeIns" & _
                                                             " WHERE OpeIns_Upc = " & _
                                                             PreparaStr(strUpc.Trim)
                                                ElseIf Mid(strUpc, 1, 6) = "000000" Then
                                                    strCveUpc = "0" & Mid(strUpc.Trim, 8, 5)
                                                    strIns = "SELECT * FROM OpeIns" & _
                                                             " WHERE OpeIns_Cve = " & _
                                                             PreparaStr(strCveUpc)
                                                Else
                                                    strIns = "SELECT * FROM OpeIns" & _
                                                             " WHERE OpeIns_Upc = " & _
                                                             PreparaStr(strUpc.Trim)
                                                End If
                                                Leer_Upc()
                                                If bolExisteUpc Then
                                                    'ultimo valor de generalservicio
                                                    If strTabIvaUpc <> Mid(strLinea, 78, 1) Then
                                                        strPlu = Mid(strLinea, 31, 5)
                                                        strNomPlu = Mid(strLinea, 37, 12)
                                                        ' Pads PLU, UPC and name to 5, 12 and 12 characters
                                                        ' so report columns line up; "42" becomes "42" plus
                                                        ' three spaces. The fields come from Mid with those
                                                        ' same lengths, so the pad count is never negative.
                                                        strPlu = strPlu.Trim & StrDup(5 - Len(strPlu.Trim), " ")
                                                        strUpc = strUpc.Trim & StrDup(12 - Len(strUpc.Trim), " ")
                                                        strNomPlu = strNomPlu.Trim & StrDup(12 - Len(strNomPlu.Trim), " ")
                                                        strLinea2 = "IVAS DIFERENTES:   IVA UPC:" & _
                                                        Mid(strLinea, 78, 1) & "   IVA INS:" & _
                                                        strTabIvaUpc & "   PLU:" & _
                                                        strPlu & "   UPC:" & _
                                                        strUpc & " " & _
                                                        strNomPlu & "   INSUMO:" & strCveIns & " " & _
                                                        strDesc.Trim
                                                        Grabar_ArchivoTxt()
                                                        ' intStaTxt starts at 0 before the scan and becomes
                                                        ' 1 once any report line is written.
                                                        intStaTxt = 1 'hay texto
                                                    End If
                                                Else 'NO EXISTE UPC
                                                    ' The not-found line uses the raw, unpadded fields.
                                                    strPlu = Mid(strLinea, 31, 5)
                                                    strNomPlu = Mid(strLinea, 37, 12)
                                                    strLinea2 = "NO EXISTE:  " & strPlu & "   " & _
                                                                strUpc & "   " & strNomPlu
                                                    Grabar_ArchivoTxt()
                                                    intStaTxt = 1 'hay texto
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop
            Else
                bolErrTransf = True
            End If
        Catch exc As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            ' Connections, the progress bar and both file numbers are released whether or not the
            ' scan succeeded.
            cnnBDOpeIns.Close()
            cnnBDOpeIns.Dispose()
            cnnBDOpeIva.Close()
            cnnBDOpeIva.Dispose()
            PBar1.Visible = False
            FileClose(1)
            FileClose(3)
        End Try
        ' This runs after the Finally block in every case, including when validation failed.
        Separar_BD()
    End Sub
    ''' <summary>
    ''' Appends strLinea2 and a line break to file number 1, so that file must already be open.
    ''' PrintLine is outside the Try, so a failure there goes back to the caller, where
    ''' Verificar_IvaUpc's handler ends the scan.
    ''' </summary>
    Private Sub Grabar_ArchivoTxt()
        strArch = strPathDocs & "\Ivas.txt"
        Try
            Print(1, strLinea2)
        Catch exc As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
        End Try
        PrintLine(1)
    End Sub
    ''' <summary>
    ''' Setting the working directory lets the relative name Ivas.txt resolve inside strPathDocs.
    ''' WaitForExit blocks the form until the viewer is closed.
    ''' </summary>
    Private Sub Exhibe_ArchivoTxt()
        ChDir(strPathDocs)
        strTxt = "Ivas.txt"
        Try
            proProc = New System.Diagnostics.Process
            proProc.StartInfo.FileName = strPF & strDirUti & "\notepad.exe"
            proProc.StartInfo.Arguments = strTxt
            proProc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            proProc.Start()
            proProc.WaitForExit()
            proProc.Close()
        Catch exc As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
        End Try
    End Sub
    ''' <summary>
    ''' The lookup dialog returns its choice through modNumLoc, modNomLoc and modUrl. The labels
    ''' change only when a number came back, but Leer_Loca always re-reads using whatever lblNumLoc
    ''' shows.
    ''' </summary>
    Private Sub btnLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoc.Click
        Cursor.Current = Cursors.WaitCursor
        Dim f As New frmIar_ConsultarLoc
        f.ShowDialog()
        If modNumLoc <> "" Then
            lblNumLoc.Text = modNumLoc
            lblNombreLoc.Text = modNomLoc
            lblUrl.Text = modUrl
        End If
        Leer_Loca()
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Reads the OpeSuc row keyed by lblNumLoc.Text on its own connection and refreshes the shared
    ''' location fields. If there is no row, those fields keep their earlier values. Each unreadable
    ''' column falls back to a default: empty text, eight "0" characters, "0", or 0.
    ''' </summary>
    Private Sub Leer_Loca()
        Try
            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()
            strLoc = "SELECT * FROM OpeSuc WHERE OpeSuc_Cve = " & PreparaStr(lblNumLoc.Text)
            cmdLoc = New SqlClient.SqlCommand(strLoc, cnnBDOpeLoc)
            dapLoc.SelectCommand = New SqlClient.SqlCommand(strLoc, cnnBDOpeLoc)
            darLoc = cmdLoc.ExecuteReader
            If darLoc.HasRows Then
                If darLoc.Read() Then
                    modNumLoc = lblNumLoc.Text
                    Try
                        modNomLoc = darLoc.GetString(1).Trim
                    Catch exc As Exception
                        modNomLoc = ""
                    End Try
                    Try
                        modUrl = darLoc.GetString(2).Trim
                    Catch exc As Exception
                        modUrl = ""
                    End Try
                    ' modPathUrl is kept equal to modUrl for code that reads the path field.
                    modPathUrl = modUrl
                    Try
                        modVecSup = darLoc.GetString(3).Trim
                    Catch exc As Exception
                        modVecSup = StrDup(8, "0")
                    End Try
                    Try
                        modIvi = darLoc.GetString(5).Trim
                    Catch exc As Exception
                        modIvi = "0"
                    End Try
                    Try
                        modIva = darLoc.GetDecimal(6)
                    Catch exc As Exception
                        modIva = 0
                    End Try
                End If
            End If
            '==========================================================================================================
        Catch exc As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            cmdLoc.Dispose()
            dapLoc.Dispose()
            If darLoc IsNot Nothing Then darLoc.Close()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Loads the point of sale's assigned location from the OpePrm row keyed by strClavePrm,
    ''' reading columns by ordinal position. It shows the result in the labels and copies tax key
    ''' and rate into modIvaSuc and modDecIvaSuc. Each column that fails to read gets its own
    ''' default, so one bad column does not stop the others.
    ''' </summary>
    Private Sub Leer_LocAsignada()
        '==========================================================================================================
        '=== Lee tabla de localidades 
        '==========================================================================================================
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            'Aqui obtenemos el usuario y la clave del punto de ventas
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader
            If darOpe.HasRows Then
                If darOpe.Read() Then
                    'traer el numero de seucrsal asignada al punto de venta (pdv)
                    Try
                        mstrLoc = darOpe.GetString(119).Trim
                    Catch exc As Exception
                        mstrLoc = "000"
                    End Try
                    modNumLoc = mstrLoc
                    lblNumLoc.Text = mstrLoc
                    'traer el nombre de la sucursal asignada al punto de venta (pdv)
                    Try
                        modNomLoc = darOpe.GetString(120).Trim
                    Catch exc As Exception
                        modNomLoc = ""
                    End Try
                    lblNombreLoc.Text = modNomLoc
                    'traer la ruta de la sucursal asignada al punto de venta (pdv)
                    Try
                        modPathUrl = darOpe.GetString(71).Trim
                    Catch exc As Exception
                        modPathUrl = ""
                    End Try
                    lblUrl.Text = modPathUrl
                    'traer el vector de sucursales
                    Try
                        modVecSup = darOpe.GetString(69).Trim
                    Catch exc As Exception
                        modVecSup = "00000000"
                    End Try
                    'traer la tabla de impuesto de la sucursal
                    Try
                        modIvi = darOpe.GetString(4).Trim
                    Catch exc As Exception
                        modIvi = "0"
                    End Try
                    modIvaSuc = modIvi
                    'traer el iva de la sucursal
                    Try
                        modIva = darOpe.GetDecimal(3)
                    Catch exc As Exception
                        modIva = 0
                    End Try
                    modDecIvaSuc = modIva
                    'traer fecha de venta
                    Try
                        ' The sale date falls back to today when column 68 cannot be read as a
                        ' date.
                        datFecVta = darOpe.GetDateTime(68)
                    Catch exc As Exception
                        datFecVta = Today.Date
                    End Try
                    'traer numero de sucursal asignada tipo string
                    Try
                        strNumSuc = darOpe.GetString(122).Trim
                    Catch exc As Exception
                        strNumSuc = ""
                    End Try
                End If
            End If
        Catch exc As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
End Class
End Namespace
