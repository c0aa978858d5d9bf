' Builds catalogue tables in the operations database, loads them from CSV files kept in a TxtSat
' folder beside the running assembly, and reads a folio number back from OpeFol. Creation methods
' put one DDL statement at a time in strVersion and call Actualiza_BDOpe, so each table exists
' before its view and before any insert. Loading methods read file number 1 line by line, build an
' INSERT in strDatos for each line and hand it to Actualiza_datos2 or Actualiza_datosOpe. All
' routines share class fields (cnnBDOpe, file number 1, strCve, strDes, intI, intFol), so two of
' them must not overlap, and each leaves those fields holding its last values.
Option Explicit On

Imports System.Data.SqlClient
Imports System.IO

Partial Public Class claActBDOpe

    ''' <summary>
    ''' Fills the parallel arrays strCveBS and strDesBS from index 1 to 92, pairing a three-digit
    ''' key string with a name at the same index; index 0 is never set. Keys are not in ascending
    ''' order at the end (670 follows 902) and one name appears under two keys, so code reading
    ''' these arrays cannot assume sorted keys or unique names.
    ''' </summary>
    Private Sub Asignar_Bancos()
        strCveBS(1) = "002" : strDesBS(1) = "BANAMEX"
        strCveBS(2) = "006" : strDesBS(2) = "BANCOMEXT"
        strCveBS(3) = "009" : strDesBS(3) = "BANOBRAS"
        strCveBS(4) = "012" : strDesBS(4) = "BBVA BANCOMER"
        strCveBS(5) = "014" : strDesBS(5) = "SANTANDER"
        strCveBS(6) = "019" : strDesBS(6) = "BANJERCITO"
        strCveBS(7) = "021" : strDesBS(7) = "HSBC"
        strCveBS(8) = "030" : strDesBS(8) = "BAJIO"
        strCveBS(9) = "032" : strDesBS(9) = "IXE"
        strCveBS(10) = "036" : strDesBS(10) = "INBURSA"
        strCveBS(11) = "037" : strDesBS(11) = "INTERACCIONES"
        strCveBS(12) = "042" : strDesBS(12) = "MIFEL"
        strCveBS(13) = "044" : strDesBS(13) = "SCOTIABANK"
        strCveBS(14) = "058" : strDesBS(14) = "BANREGIO"
        strCveBS(15) = "059" : strDesBS(15) = "INVEX"
        strCveBS(16) = "060" : strDesBS(16) = "BANSI"
        strCveBS(17) = "062" : strDesBS(17) = "AFIRME"
        strCveBS(18) = "072" : strDesBS(18) = "BANORTE"
        strCveBS(19) = "102" : strDesBS(19) = "THE ROYAL BANK"
        strCveBS(20) = "103" : strDesBS(20) = "AMERICAN EXPRESS"
        strCveBS(21) = "106" : strDesBS(21) = "BAMSA"
        strCveBS(22) = "108" : strDesBS(22) = "TOKYO"
        strCveBS(23) = "110" : strDesBS(23) = "JP MORGAN"
        strCveBS(24) = "112" : strDesBS(24) = "BMONEX"
        strCveBS(25) = "113" : strDesBS(25) = "VE PR MAS"
        strCveBS(26) = "116" : strDesBS(26) = "ING"
        strCveBS(27) = "124" : strDesBS(27) = "DEUTSCHE"
        strCveBS(28) = "126" : strDesBS(28) = "CREDIT SUISSE"
        strCveBS(29) = "127" : strDesBS(29) = "AZTECA"
        strCveBS(30) = "128" : strDesBS(30) = "AUTOFIN"
        strCveBS(31) = "129" : strDesBS(31) = "BARCLAYS"
        strCveBS(32) = "130" : strDesBS(32) = "COMPARTAMOS"
        strCveBS(33) = "131" : strDesBS(33) = "BANCO FAMSA"
        strCveBS(34) = "132" : strDesBS(34) = "BMULTIVA"
        strCveBS(35) = "133" : strDesBS(35) = "ACTINVER"
        strCveBS(36) = "134" : strDesBS(36) = "WAL-MART"
        strCveBS(37) = "135" : strDesBS(37) = "NAFIN"
        strCveBS(38) = "136" : strDesBS(38) = "INTERBANCO"
        strCveBS(39) = "137" : strDesBS(39) = "BANCOPPEL"
        strCveBS(40) = "138" : strDesBS(40) = "ABC CAPITAL"
        strCveBS(41) = "139" : strDesBS(41) = "UBS BANK"
        strCveBS(42) = "140" : strDesBS(42) = "CONSUBANCO"
        strCveBS(43) = "141" : strDesBS(43) = "VOLKSWAGEN"
        strCveBS(44) = "143" : strDesBS(44) = "CIBANCO"
        strCveBS(45) = "145" : strDesBS(45) = "BBASE"
        strCveBS(46) = "166" : strDesBS(46) = "BANSEFI"
        strCveBS(47) = "168" : strDesBS(47) = "HIPOTECARIA FEDERAL"
        strCveBS(48) = "600" : strDesBS(48) = "MONEXCB"
        strCveBS(49) = "601" : strDesBS(49) = "GBM"
        strCveBS(50) = "602" : strDesBS(50) = "MASARI"
        strCveBS(51) = "605" : strDesBS(51) = "VALUE"
        strCveBS(52) = "606" : strDesBS(52) = "ESTRUCTURADORES"
        strCveBS(53) = "607" : strDesBS(53) = "TIBER"
        strCveBS(54) = "608" : strDesBS(54) = "VECTOR"
        strCveBS(55) = "610" : strDesBS(55) = "B&B"
        strCveBS(56) = "614" : strDesBS(56) = "ACCIVAL"
        strCveBS(57) = "615" : strDesBS(57) = "MERRIL LYNCH"
        strCveBS(58) = "616" : strDesBS(58) = "FINAMEX"
        strCveBS(59) = "617" : strDesBS(59) = "VALMEX"
        strCveBS(60) = "618" : strDesBS(60) = "UNICA"
        strCveBS(61) = "619" : strDesBS(61) = "MAPFRE"
        strCveBS(62) = "620" : strDesBS(62) = "PROFUTURO"
        strCveBS(63) = "621" : strDesBS(63) = "CB ACTINVER"
        strCveBS(64) = "622" : strDesBS(64) = "OACTIN"
        strCveBS(65) = "623" : strDesBS(65) = "SKANDIA"
        strCveBS(66) = "626" : strDesBS(66) = "CBDEUTSCHE"
        strCveBS(67) = "627" : strDesBS(67) = "ZURICH"
        strCveBS(68) = "628" : strDesBS(68) = "ZURICHVI"
        strCveBS(69) = "629" : strDesBS(69) = "SU CASITA"
        strCveBS(70) = "630" : strDesBS(70) = "CB INTERCAM"
        strCveBS(71) = "631" : strDesBS(71) = "CI BOLSA"
        strCveBS(72) = "632" : strDesBS(72) = "BULLTICK CB"
        strCveBS(73) = "633" : strDesBS(73) = "STERLING"
        strCveBS(74) = "634" : strDesBS(74) = "FINCOMUN"
        strCveBS(75) = "636" : strDesBS(75) = "HDI SEGUROS"
        strCveBS(76) = "637" : strDesBS(76) = "ORDER"
        strCveBS(77) = "638" : strDesBS(77) = "AKALA"
        strCveBS(78) = "640" : strDesBS(78) = "CB JPMORGAN"
        strCveBS(79) = "642" : strDesBS(79) = "REFORMA"
        strCveBS(80) = "646" : strDesBS(80) = "STP"
        strCveBS(81) = "647" : strDesBS(81) = "TELECOMM"
        strCveBS(82) = "648" : strDesBS(82) = "EVERCORE"
        strCveBS(83) = "649" : strDesBS(83) = "SKANDIA"
        strCveBS(84) = "651" : strDesBS(84) = "SEGMTY"
        strCveBS(85) = "652" : strDesBS(85) = "ASEA"
        strCveBS(86) = "653" : strDesBS(86) = "KUSPIT"
        strCveBS(87) = "655" : strDesBS(87) = "SOFIEXPRESS"
        strCveBS(88) = "656" : strDesBS(88) = "UNAGRA"
        strCveBS(89) = "659" : strDesBS(89) = "OPCIONES EMPRESARIALES DEL NOROESTE"
        strCveBS(90) = "901" : strDesBS(90) = "CLS"
        strCveBS(91) = "902" : strDesBS(91) = "INDEVAL"
        strCveBS(92) = "670" : strDesBS(92) = "LIBERTAD"
    End Sub

    ''' <summary>
    ''' Alta_Registro takes its values from the shared fields, so every field is set again before
    ''' each of the five calls; a field left out would carry over from the previous row.
    ''' </summary>
    Private Sub Alta_Cobros()
        strCve = "101" : strDes = "EFECTIVO" : decTc = 1 : strSta = "0" : Alta_Registro()
        strCve = "102" : strDes = "DOLARES" : decTc = 10 : strSta = "0" : Alta_Registro()
        strCve = "201" : strDes = "TARJETA" : decTc = 10 : strSta = "0" : Alta_Registro()
        strCve = "301" : strDes = "CREDITO" : decTc = 1 : strSta = "0" : Alta_Registro()
        strCve = "401" : strDes = "DESCUENTO" : decTc = 1 : strSta = "0" : Alta_Registro()
    End Sub

    ''' <summary>
    ''' Creation comes first because the loader inserts straight into the new table.
    ''' </summary>
    Private Sub Crear_CatalogoProductosSat()
        Crear_CatSat()
        Alta_CatSat()
    End Sub

    ''' <summary>
    ''' Each statement is sent separately, since SQL Server requires CREATE VIEW to be the only
    ''' statement in its batch.
    ''' </summary>
    Private Sub Crear_CatSat()
        strVersion = "CREATE TABLE OpeCatSat (OpeCatSat_Cve char(8) NOT NULL, OpeCatSat_Des char(180) " & _
                    "PRIMARY KEY (OpeCatSat_Cve))"
        Actualiza_BDOpe()
        strVersion = "CREATE VIEW vwCatSat AS SELECT OpeCatSat_Cve AS aCve, OpeCatSat_Des AS aDes FROM   OpeCatSat"
        Actualiza_BDOpe()
    End Sub

    Private Sub Alta_CatSat()
        ' The path comes from the folder of the running assembly. FileOpen sits outside the Try,
        ' so a missing file reaches the caller before any connection is opened.
        strArch = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        strArch = strArch & "\TxtSat\c_ClaveProdServ.csv"
        FileOpen(1, strArch, OpenMode.Input)
        Dim astrLinea() As String
        ' Any error inside this Try closes the file and the connection. Rows already inserted stay
        ' in the table and the caller gets no sign of it.
        Try
            ' Each routine sets the connection string before opening because Leer_Folio, Leer_Fol
            ' and Alta_CatUniSat dispose cnnBDOpe, and a disposed SqlConnection no longer holds
            ' its string.
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            intI = 0
            Do While Not EOF(1)
                strLinea = LineInput(1)
                intI = intI + 1
                If intI > 5 Then
                    ' The split is on commas, and quoted fields keep their commas. Only the second
                    ' field is kept as the description.
                    Using prsLinea As New Microsoft.VisualBasic.FileIO.TextFieldParser(New StringReader(strLinea))
                        prsLinea.SetDelimiters(",")
                        prsLinea.HasFieldsEnclosedInQuotes = True
                        astrLinea = prsLinea.ReadFields()
                    End Using


                    ' A blank line makes ReadFields return Nothing, and a short line lacks the
                    ' index; either way the catch turns the failure into an empty key, and the
                    ' loop carries on.
                    Try
                        strCve = astrLinea(0).Trim
                    Catch ex As Exception
                        strCve = ""
                    End Try
                    ' Seven-character keys get a leading zero to fill the char(8) column, for
                    ' example 1234567 becomes 01234567; other lengths are stored as read.
                    If Len(strCve) = 7 Then
                        strCve = "0" & strCve
                    End If
                    Try
                        strDes = astrLinea(1).Trim
                    Catch ex As Exception
                        strDes = ""
                    End Try

                    ' A key repeated in the file collides with the primary key of OpeCatSat.
                    strDatos = "INSERT INTO OpeCatSat VALUES (" & PreparaStr(strCve) & "," & PreparaStr(strDes) & ")"
                    Actualiza_datos2()
                End If
            Loop
            ' Reached only when every line was handled without an error escaping to the outer
            ' Catch.
            FileClose(1)
            cnnBDOpe.Close()
            cmdDatos.Dispose()
        Catch ex As Exception
            FileClose(1)
            cnnBDOpe.Close()
        End Try
    End Sub

    Private Sub Crear_CatalogoUnidadesSat()
        Crear_CatUniSat()
        Alta_CatUniSat()
    End Sub

    ''' <summary>
    ''' Unit keys are char(4) and get no padding in the loader.
    ''' </summary>
    Private Sub Crear_CatUniSat()
        strVersion = "CREATE TABLE OpeUniSat (OpeUniSat_Cve char(4) NOT NULL, OpeUniSat_Des char(180) " & _
                     "PRIMARY KEY (OpeUniSat_Cve))"
        Actualiza_BDOpe()
        strVersion = "CREATE VIEW vwUniSat AS SELECT OpeUniSat_Cve AS aCve, OpeUniSat_Des AS aDes FROM   OpeUniSat"
        Actualiza_BDOpe()
    End Sub

    Private Sub Alta_CatUniSat()
        strArch = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        strArch = strArch & "\TxtSat\c_ClaveUnidad.csv"
        FileOpen(1, strArch, OpenMode.Input)
        Dim astrLinea() As String
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            intI = 0
            Do While Not EOF(1)
                strLinea = LineInput(1)
                intI = intI + 1
                ' Same five-line header skip as the product loader.
                If intI > 5 Then
                    astrLinea = Split(strLinea, ",")

                    Try
                        strCve = astrLinea(0).Trim
                    Catch ex As Exception
                        strCve = ""
                    End Try
                    ' Only the first two fields are used; any further fields on the line are
                    ' ignored.
                    Try
                        strDes = astrLinea(1).Trim
                    Catch ex As Exception
                        strDes = ""
                    End Try

                    strDatos = "INSERT INTO OpeUniSat VALUES (" & PreparaStr(strCve) & "," & PreparaStr(strDes) & ")"
                    Actualiza_datos2()
                End If
            Loop
            FileClose(1)
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        Catch ex As Exception
            FileClose(1)
            cnnBDOpe.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Opens its own connection, reads the first row of OpeFol and takes the 32-bit integer at
    ''' column ordinal 18 into intFol; bolFol tells whether that read worked. A failure before the
    ''' read, including opening the connection, is swallowed and leaves bolFol False and intFol
    ''' unchanged.
    ''' </summary>
    Private Sub Leer_Folio()
        bolFol = False
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strVersion = "SELECT * FROM OpeFol "
            cmdOpe = New SqlCommand(strVersion, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strVersion, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader
            If darOpe.HasRows Then
                If darOpe.Read Then
                    Try
                        ' GetInt32 throws when the column is NULL or not an int, which resets
                        ' intFol to 0 and bolFol to False.
                        intFol = darOpe.GetInt32(18)
                        bolFol = True
                    Catch ex As Exception
                        intFol = 0
                        bolFol = False
                    End Try
                End If
            End If
        Catch ex As Exception

        Finally
            ' Cleanup runs on success and failure alike; the null checks cover a failure before
            ' the command or reader was created.
            If cmdOpe IsNot Nothing Then cmdOpe.Dispose()
            dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Empties OpeSatBan and reloads it from CatalogoBancosSat.csv over one connection. The open
    ''' happens outside the Try, so a failed open reaches the caller before anything is deleted; a
    ''' file that fails to open after that leaves the table empty.
    ''' </summary>
    Private Sub Alta_CatBanSat()


        cnnBDOpe.ConnectionString = modstrcnnBDOpe
        cnnBDOpe.Open()
        Borra_CatBanSat2()
        ' The folder comes from CodeBase, the place the assembly was loaded from, unescaped from
        ' URI form, whereas the other loaders use Location; under shadow copying the two folders
        ' can differ.
        strArch = System.IO.Path.GetDirectoryName(System.Uri.UnescapeDataString(New System.UriBuilder(System.Reflection.Assembly.GetExecutingAssembly().CodeBase).Path))
        strArch = strArch & "\TxtSat\CatalogoBancosSat.csv"
        Dim astrLinea() As String
        Try
            FileOpen(1, strArch, OpenMode.Input)
            ' No header lines are skipped here; every line becomes a row.
            Do While Not EOF(1)
                strLinea = LineInput(1)
                astrLinea = Split(strLinea, ",")
                Try
                    strCve = astrLinea(0).Trim
                Catch ex As Exception
                    strCve = "000"
                End Try
                ' Keys are left-padded with zeros to three characters, for example 2 becomes 002.
                ' A key longer than three gives StrDup a negative count, which raises an error
                ' that ends the whole load through the outer Catch.
                strCve = StrDup(3 - Len(strCve), "0") & strCve
                Try
                    strNom = astrLinea(1)
                Catch ex As Exception
                    strNom = ""
                End Try
                Try
                    strDes = astrLinea(2)
                Catch ex As Exception
                    strDes = ""
                End Try
                ' The fourth column is stored empty; nothing past the third field of the line is
                ' read.
                strRfc = ""

                strDatos = "INSERT INTO OpeSatBan VALUES (" & PreparaStr(strCve) & "," & PreparaStr(strNom) & _
                        "," & PreparaStr(strDes) & "," & PreparaStr(strRfc) & ")"
                Actualiza_datosOpe()
            Loop
            FileClose(1)
        Catch ex As Exception
            FileClose(1)
            cnnBDOpe.Close()
        End Try
        ' Runs after both paths. Closing a connection that the Catch already closed raises no
        ' error.
        cnnBDOpe.Close()
        cmdDatos.Dispose()

    End Sub

    ''' <summary>
    ''' Uses the caller's open cnnBDOpe and passes the statement through strDatos to
    ''' Actualiza_datosOpe. Errors are swallowed, so the load goes ahead on a table that may still
    ''' hold its old rows.
    ''' </summary>
    Private Sub Borra_CatBanSat2()
        Try
            strDatos = "TRUNCATE TABLE OpeSatBan "
            dapDatos.DeleteCommand = New SqlCommand(strDatos, cnnBDOpe)
            Actualiza_datosOpe()
        Catch ex As Exception

        Finally
            dapDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as Leer_Folio, but it reads only the row with key 0001 and takes column ordinal
    ''' 19. intFol starts at 0, so any failure yields 0, and no success flag is set.
    ''' </summary>
    Private Sub Leer_Fol()
        intFol = 0
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strOpe = "SELECT * FROM OpeFol WHERE OpeFol_Cve = " & PreparaStr("0001")
            cmdOpe = New SqlCommand(strOpe, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strOpe, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader
            If darOpe.HasRows Then
                If darOpe.Read Then
                    Try
                        intFol = darOpe.GetInt32(19)
                    Catch ex As Exception
                        intFol = 0
                    End Try
                End If
            End If
        Catch ex As Exception

        Finally
            If cmdOpe IsNot Nothing Then cmdOpe.Dispose()
            dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
End Class
