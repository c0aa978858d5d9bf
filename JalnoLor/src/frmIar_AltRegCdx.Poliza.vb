' Builds an accounting entry for the day's warehouse outputs and writes it to the accounting
' database. Crear_PolizaContab fills the in-memory table tblCdx2 with entry lines: debit lines
' summed per operation type and credit lines summed per warehouse. It then balances debits and
' credits by changing the last line. Crear_poliza gets a monthly folio from a stored procedure and
' inserts the header into CntPol; only if that succeeds does Grabar_CdxCnt send the tblCdx2 rows
' to CntCdx under the same key, so the lines must be built first. Actualizar_poliza reuses an
' existing key, deleting its CntCdx lines before rewriting them, and all methods pass data through
' form-level fields rather than parameters.
Imports System
Imports System.Drawing.Color
Namespace JalnoLor
Partial Public Class frmIar_AltRegCdx
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Connection for CntCdx work; Grabar_CdxCnt and Borrar_Cdx each set its connection string,
    ''' open it and dispose it, so every use starts from a fresh string.
    ''' </summary>
    Dim cnnBDCntCdx As New System.Data.SqlClient.SqlConnection
    ''' <summary>
    ''' Used only by Genera_folioCnt to run the month's folio procedure, kept apart from cnnBDCnt.
    ''' </summary>
    Dim cnnBDCntFolio As New System.Data.SqlClient.SqlConnection
    ''' <summary>
    ''' Serves the SUM and MAX queries on vwCuaInsAlm and is open only while Crear_PolizaContab
    ''' runs.
    ''' </summary>
    Dim cnnBDSum As New System.Data.SqlClient.SqlConnection
    ''' <summary>
    ''' Adapter and dataset behind tblCdx2: Carga_FormatoGrid2 fills it to get its columns,
    ''' Crear_PolizaContab adds the lines, and Grabar_CdxCnt writes them out.
    ''' </summary>
    Dim dapCdx2 As New System.Data.SqlClient.SqlDataAdapter
    Dim dasCdx2 As New DataSet
    Dim strCdx2 As String
    Dim cmdTip As System.Data.SqlClient.SqlCommand
    Dim darTip As System.Data.SqlClient.SqlDataReader
    Dim dapPol As New System.Data.SqlClient.SqlDataAdapter
    Dim strPol As String
    Dim dapTipPol As New System.Data.SqlClient.SqlDataAdapter
    Dim cmdTipPol As System.Data.SqlClient.SqlCommand
    Dim darTipPol As System.Data.SqlClient.SqlDataReader
    Dim strTipPol As String
    Dim cmdDatos As System.Data.SqlClient.SqlCommand
    Dim cmdSum As System.Data.SqlClient.SqlCommand
    Dim strSum As String
    Dim decTca As Decimal
    Dim strRef As String
    Dim strCveTip As String
    Dim strCtaContab As String
    ''' <summary>
    ''' EXEC text chosen by Selecciona_strIncFolioCnt and executed by Genera_folioCnt.
    ''' </summary>
    Dim strIncFolioCnt As String
    Dim BolExisteTip As Boolean
    Dim bolExisteTipPol As Boolean
    ''' <summary>
    ''' Set True by Genera_folioCnt or Actualiza_DatosCnt on failure; Crear_poliza checks it to stop
    ''' before the header insert and before writing lines.
    ''' </summary>
    Dim bolErrorPol As Boolean

    ''' <summary>
    ''' decDeb and decHab carry the amounts of the line being written into Registrar_EnGrid2 and
    ''' Ajustar_EnGrid2; the two totals collect the query sums.
    ''' </summary>
    Dim decDeb As Decimal
    Dim decHab As Decimal
    Dim decTotDeb As Decimal
    Dim decTotHab As Decimal
    Dim strNomCta As String
    Dim strCon As String
    Dim strUuid As String
    Dim strRfc As String
    ''' <summary>
    ''' Highest warehouse code, the upper bound of the credit loop; it stays 0 when the query fails,
    ''' so only warehouse 000 is tried.
    ''' </summary>
    Dim intMaxAlm As Integer
    Dim intCR As Integer
    Dim strFolioCnt As String
    Dim strNalExt As String
    Dim intFolioCnt As Integer
    ''' <summary>
    ''' Totals recomputed from the lines after deletions and the first adjustment, used for the
    ''' final small-difference correction.
    ''' </summary>
    Dim decSumDeb As Decimal
    Dim decSumHab As Decimal
    Dim decSumDif As Decimal

    ''' <summary>
    ''' Needs cnnBDOpeTip and cnnBDOpeAlm usable by Leer_Tipo and Leer_Almacen, which is why both
    ''' are opened before the loops and closed after them.
    ''' </summary>
    Private Sub Crear_PolizaContab()

        ' Clears and reloads tblCdx2 so a second run starts from the query's rows rather than
        ' appending to the previous run's lines.
        Carga_FormatoGrid2()

        modConcContab = ""

        'Iniciar contador de totales e intermedios
        decTotDeb = 0
        decTotHab = 0

        'Inicializar variables
        strCon = "COSTO/GASTO SALIDAS DIA " & datFecVta.ToShortDateString
        strRef = ""
        strUuid = ""
        strRfc = ""

        ' Rate stored on each line; 1 means the amounts are stored as summed, unconverted.
        decTca = 1 '311214
        'Abrir Conexion con la BDOpe de Tipos de Operando
        cnnBDOpeTip.ConnectionString = modstrcnnBDOpe
        cnnBDOpeTip.Open()
        'Abrir Conexion con la BDOpe de Concentrado de Almacen
        cnnBDOpeAlm.ConnectionString = modstrcnnBDOpe
        cnnBDOpeAlm.Open()

        'Abrir conexion para suma de importes
        cnnBDSum.ConnectionString = modstrcnnBDOpe
        cnnBDSum.Open()

        ' The type code is the loop number as text, so types "0" to "4" are looked up; a type with
        ' no account is skipped together with its amount.
        For intI = 0 To 4 'Entradas, Compras, Devoluciones, Traspasos y Mermas
            strCveTip = CStr(intI)
            Leer_Tipo()
            If strCtaContab <> "" Then
                strSum = "SELECT SUM(aImp) FROM vwCuaInsAlm WHERE aTip = " & PreparaStr(CStr(intI))
                cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
                Try
                    ' SUM over no matching rows returns DBNull, whose conversion to Decimal
                    ' throws, so the catch turns a type with no movements into 0.
                    decDeb = cmdSum.ExecuteScalar()
                Catch ex As Exception
                    decDeb = 0
                End Try
                ' Rounded to cents before totalling, so totals and lines agree; 1234.5678 becomes
                ' 1234.57.
                decDeb = Math.Round(decDeb, 2)
                decHab = 0
                decTotDeb = decTotDeb + decDeb
                ' Only a positive sum becomes a line, but the total takes every sum, including
                ' zero or negative ones.
                If decDeb > 0 Then Registrar_EnGrid2()
            End If
        Next intI

        strSum = "SELECT MAX(aAlm) FROM vwCuaInsAlm"
        cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
        Try
            ' If the view is empty or the value cannot be converted, the credit loop runs once,
            ' for warehouse 000.
            intMaxAlm = cmdSum.ExecuteScalar()
        Catch ex As Exception
            intMaxAlm = 0
        End Try

        For intI = 0 To CInt(intMaxAlm)
            ' Warehouse key left-padded to three digits: 7 becomes "007", 42 becomes "042".
            strCveAlm = StrDup(3 - Len(intI.ToString.Trim), "0") & intI.ToString.Trim
            Leer_Almacen()
            ' Leer_Almacen leaves its results in strCtaContabAlm and strNomCtaAlm; copying them
            ' lets Registrar_EnGrid2 read the same fields as in the debit loop.
            strCtaContab = strCtaContabAlm
            strNomCta = strNomCtaAlm
            If strCtaContab <> "" Then
                strSum = "SELECT SUM(aImp) FROM vwCuaInsAlm WHERE aAlm = " & PreparaStr(strCveAlm)
                cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
                Try
                    ' Credit amount for the warehouse, with the same DBNull-to-0 rule and cent
                    ' rounding as the debit side.
                    decHab = cmdSum.ExecuteScalar()
                Catch ex As Exception
                    decHab = 0
                End Try
                decHab = Math.Round(decHab, 2)
                decDeb = 0
                decTotHab = decTotHab + decHab
                If decHab > 0 Then Registrar_EnGrid2()
            End If
        Next intI

        'Eliminar registro cuando el debe o el haber es igual a cero - 160110
        For intI = davCdx2.Count - 1 To 0 Step -1
            ' Walking backwards lets Delete remove a row without shifting indices still to be
            ' visited; rows still in the Added state leave the table outright, so Grabar_CdxCnt
            ' never sends them.
            decDeb = davCdx2.Item(intI).Item("aDeb")
            decHab = davCdx2.Item(intI).Item("aHab")
            If decDeb = 0 AndAlso decHab = 0 Then davCdx2.Item(intI).Delete()
        Next

        'Determinar diferencia entre totales
        decDif = decTotDeb - decTotHab
        ' When debits exceed credits the last line's credit grows by the difference, otherwise it
        ' shrinks: with debits 500.00 and credits 499.98 the difference is 0.02 and a last-line
        ' credit of 120.00 becomes 120.02.
        If decDif <> 0 Then
            'Ajustar diferencia en el ultimo registro de la poliza
            decDeb = 0
            Select Case decDif
                Case Is > 0 '120310
                    decHab = CDec(davCdx2.Item(davCdx2.Count - 1).Item("aHab")) + Math.Abs(decDif)
                Case Is < 0
                    decHab = CDec(davCdx2.Item(davCdx2.Count - 1).Item("aHab")) - Math.Abs(decDif)
            End Select
            intCR = davCdx2.Count - 1
            ' Ajustar_EnGrid2 edits the row at the grid's current index, so the index must point
            ' at the last line first; account and name are copied from that row so the rewrite
            ' keeps them.
            grdCdx2.CurrentRowIndex = intCR
            strCtaContab = davCdx2.Item(intCR).Item("aCta").ToString.Trim
            strNomCta = davCdx2.Item(intCR).Item("aNom").ToString.Trim
            Ajustar_EnGrid2()
        End If

        decTotDeb = 0
        decTotHab = 0
        decSumDeb = 0
        decSumHab = 0
        ' Both sides are summed again from the lines actually left in the view, not taken from the
        ' running totals built during the queries.
        For intI = 0 To davCdx2.Count - 1
            grdCdx2.CurrentRowIndex = intI
            decDeb = davCdx2.Item(grdCdx2.CurrentRowIndex).Item("aDeb")
            decHab = davCdx2.Item(grdCdx2.CurrentRowIndex).Item("aHab")
            decTotDeb = decTotDeb + decDeb
            decTotHab = decTotHab + decHab
            'Sumarizar importes cuando las Cuentas son iguales
            decSumDeb = decSumDeb + decDeb
            decSumHab = decSumHab + decHab
        Next intI

        'Cerrar conexiones y objetos
        cnnBDOpeTip.Close()
        cnnBDOpeTip.Dispose()

        cnnBDOpeAlm.Close()
        cnnBDOpeAlm.Dispose()

        cnnBDSum.Close()
        cnnBDSum.Dispose()
        '------------------

        'Ajustar poliza a Peso en caso de diferencia
        Try
            ' Residual differences of 0.05 or less only; larger ones stay as they are. The last
            ' line absorbs it on the side where it already carries an amount: with debits 300.03
            ' and credits 300.00, a credit of 80.00 becomes 80.03, while a debit of 50.00 becomes
            ' 49.97.
            If decSumDeb <> decSumHab Then
                ' Any error during this correction is swallowed by the empty catch, leaving the
                ' lines without it.
                decSumDif = Math.Abs(decSumDeb - decSumHab)
                If decSumDif <= 0.05 Then
                    decDeb = davCdx2.Item(davCdx2.Count - 1).Item("aDeb")
                    decHab = davCdx2.Item(davCdx2.Count - 1).Item("aHab")
                    If decSumDeb > decSumHab Then
                        If decDeb > 0 Then
                            decDeb = decDeb - decSumDif
                            davCdx2.Item(davCdx2.Count - 1).Item("aDeb") = decDeb
                        Else
                            decHab = decHab + decSumDif
                            davCdx2.Item(davCdx2.Count - 1).Item("aHab") = decHab
                        End If
                    Else
                        If decDeb > 0 Then
                            decDeb = decDeb + decSumDif
                            davCdx2.Item(davCdx2.Count - 1).Item("aDeb") = decDeb
                        Else
                            decHab = decHab - decSumDif
                            davCdx2.Item(davCdx2.Count - 1).Item("aHab") = decHab
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Appends one line through the DataView from the current field values; EndEdit commits it so
    ''' it counts in davCdx2.Count. Errors are shown when mMet is 0, logged when 1, and dropped for
    ''' any other value.
    ''' </summary>
    Private Sub Registrar_EnGrid2()

        Try
            Dim drwGridRow As DataRowView
            drwGridRow = davCdx2.AddNew()
            drwGridRow.BeginEdit()
            drwGridRow("aCta") = strCtaContab
            drwGridRow("aNom") = strNomCta
            drwGridRow("aDes") = strCon
            drwGridRow("aDeb") = decDeb
            drwGridRow("aHab") = decHab
            drwGridRow("aRef") = strRef
            drwGridRow("aUuidCdx") = strUuid
            drwGridRow("aRfcCdx") = strRfc
            drwGridRow("aTcCdx") = decTca
            drwGridRow.EndEdit()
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
    ''' Overwrites every column of the row at grdCdx2.CurrentRowIndex; the caller picks the row by
    ''' setting that index, which lines up with davCdx2 because the grid is bound to it.
    ''' </summary>
    Private Sub Ajustar_EnGrid2()

        Try
            davCdx2.Item(grdCdx2.CurrentRowIndex).Item("aCta") = strCtaContab
            davCdx2.Item(grdCdx2.CurrentRowIndex).Item("aNom") = strNomCta
            davCdx2.Item(grdCdx2.CurrentRowIndex).Item("aDes") = strCon
            davCdx2.Item(grdCdx2.CurrentRowIndex).Item("aDeb") = decDeb
            davCdx2.Item(grdCdx2.CurrentRowIndex).Item("aHab") = decHab
            davCdx2.Item(grdCdx2.CurrentRowIndex).Item("aRef") = strRef
            davCdx2.Item(grdCdx2.CurrentRowIndex).Item("aUuidCdx") = strUuid
            davCdx2.Item(grdCdx2.CurrentRowIndex).Item("aRfcCdx") = strRfc
            davCdx2.Item(grdCdx2.CurrentRowIndex).Item("aTcCdx") = decTca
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
    ''' Fills tblCdx2 from vwPolCdx for one fixed key so the DataView gets its columns, and binds
    ''' the grid to the table's default view. The adapter and connection are released in Finally
    ''' whether or not the fill worked.
    ''' </summary>
    Private Sub Carga_FormatoGrid2()

        Try
            'Vaciar datos del Dataset cuando se reutiliza la función
            dasCdx2.Clear()

            'Obtener la ruta de acceso de la Base de Datos de Contabilidad
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            'Abrir la conexión con la BD de Contabilidad 
            cnnBDCnt.Open()
            'Leer el catálogo de cuentas contables para el llenado de grid en Alta y consulta
            strCdx2 = "SELECT * FROM vwPolCdx WHERE aCve='0000000000'"

            'Crear instancia del dataadapter
            dapCdx2.SelectCommand = New SqlClient.SqlCommand(strCdx2, cnnBDCnt)
            'Llenar dataset
            dapCdx2.Fill(dasCdx2, "tblCdx2")

            'Indicar nombre de tabla
            davCdx2 = New DataView
            davCdx2 = dasCdx2.Tables("tblCdx2").DefaultView

            'Asignar la vista al grid
            grdCdx2.DataSource = davCdx2

        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapCdx2.Dispose()
            cnnBDCnt.Close()
            cnnBDCnt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Looks up operation type strCveTip on cnnBDOpeTip, which the caller must have opened. The
    ''' account is reset first, so a missing row or failed query reads as no account and the caller
    ''' skips the type.
    ''' </summary>
    Private Sub Leer_Tipo()

        Try
            BolExisteTip = False
            strCtaContab = ""
            'Leer el registro del Tipo de Operando 
            strTipo = "SELECT * FROM OpeTip WHERE OpeTip_Cve = " & PreparaStr(strCveTip)
            cmdTip = New SqlClient.SqlCommand(strTipo, cnnBDOpeTip)
            dapTip.SelectCommand = New SqlClient.SqlCommand(strTipo, cnnBDOpeTip)
            darTip = cmdTip.ExecuteReader()
            If darTip.HasRows Then
                If darTip.Read Then
                    Try
                        ' Columns are read by position, 3 for the account and 4 for its name; a
                        ' NULL or non-text value makes GetString throw, which is treated as empty.
                        strCtaContab = darTip.GetString(3).Trim
                    Catch expF30 As Exception
                        strCtaContab = ""
                    End Try
                    Try
                        strNomCta = darTip.GetString(4).Trim
                    Catch expF40 As Exception
                        strNomCta = ""
                    End Try
                    BolExisteTip = True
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
            cmdTip.Dispose()
            dapTip.Dispose()
            ' The reader must be closed before the next ExecuteReader on the same connection,
            ' since by default a connection allows one open reader.
            darTip.Close()
        End Try

    End Sub

    ''' <summary>
    ''' The folio procedure is chosen from the month and run before the key is built; failing to get
    ''' a folio exits before anything is inserted.
    ''' </summary>
    Private Sub Crear_poliza()
        Try

            ' Month padded to two digits, so March gives "03"; Selecciona_strIncFolioCnt reads it.
            strMesOpe = StrDup(2 - Len(datFecVta.Month.ToString), "0") + datFecVta.Month.ToString.Trim

            Selecciona_strIncFolioCnt()
            bolErrorPol = False
            Genera_folioCnt()
            If bolErrorPol Then Exit Sub

            ' Folio padded to six digits: 42 becomes "000042".
            strFolioCnt = StrDup(6 - Len(intFolioCnt.ToString.Trim), "0") & intFolioCnt.ToString.Trim

            strFechag = Format(datFecVta.Date, "yyyyMMdd").ToString

            ' Leer_TipPol supplies strDescPol; the key joins type code, month and folio, so type
            ' "XY" in March with folio 42 gives "XY03000042".
            Leer_TipPol()
            'Crear clave poliza
            strClavePol = strTpol & strMesOpe & strFolioCnt

            decTca = CDec("1.00000") '300110

            strNalExt = "N"

            ' The INSERT names no columns, so its seventeen values must follow the column order of
            ' CntPol.
            strPol = "INSERT INTO CntPol VALUES (" & PreparaStr(strClavePol) & _
                    "," & PreparaStr(strTpol) & _
                    "," & PreparaStr(strMesOpe) & _
                    "," & PreparaStr(strFolioCnt) & _
                    "," & PreparaStr(strFechag) & _
                    "," & PreparaStr("IAR") & _
                    "," & PreparaStr("") & _
                    "," & PreparaStr("") & _
                    "," & PreparaStr("") & _
                    "," & PreparaStr("") & _
                    "," & PreparaStr("") & _
                    "," & PreparaStr("") & _
                    "," & PreparaStr("") & _
                    "," & PreparaStr(strDescPol) & _
                    "," & PreparaStr(CStr(decTca)) & _
                    "," & PreparaStr("") & _
                    "," & PreparaStr(strNalExt) & _
                            ")"

            dapPol.InsertCommand = New SqlClient.SqlCommand(strPol, cnnBDCnt)

            'Actualizar datos de poliza
            strDatos = strPol
            ' Actualiza_DatosCnt reports failure through bolErrorPol, so lines are written only
            ' after the header insert succeeded.
            Actualiza_DatosCnt()

            If Not bolErrorPol Then
                'Actualizar tabla de cabecera de cuentas contables
                Grabar_CdxCnt()

            End If

        Catch ex As Exception
            ' Clearing the key on an unexpected error keeps later steps from using a key whose
            ' header was not saved.
            bolErrorPol = True
            strClavePol = ""
            MessageBox.Show(ex.Message.ToString)

        Finally
            dapPol.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Takes the first column of the first row from the procedure as the folio. A NULL or
    ''' non-numeric result fails the Integer conversion and takes the error path, which sets
    ''' bolErrorPol so Crear_poliza stops.
    ''' </summary>
    Private Sub Genera_folioCnt()
        Try
            'Obtener el Folio Actual
            cnnBDCntFolio.ConnectionString = modstrcnnBDCnt
            cnnBDCntFolio.Open()
            cmdFolio = New SqlClient.SqlCommand(strIncFolioCnt, cnnBDCntFolio)
            intFolioCnt = cmdFolio.ExecuteScalar
        Catch ex As Exception
            bolErrorPol = True
            strClavePol = ""
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            cmdFolio.Dispose()
            cnnBDCntFolio.Close()
            cnnBDCntFolio.Dispose()

        End Try

    End Sub

    Private Sub Grabar_CdxCnt()
        Try
            cnnBDCntCdx.ConnectionString = modstrcnnBDCnt
            cnnBDCntCdx.Open()

            Dim strFechaGen As String = Format(datFecVta.Date, "yyyyMMdd").ToString

            Dim cmdInsertCdx As New SqlClient.SqlCommand("Insert CntCdx (CntCdx_Clave,CntCdx_Cta,CntCdx_Nom,CntCdx_Des,CntCdx_Ref,CntCdx_Deb,CntCdx_Hab,CntCdx_Uuid,CntCdx_Rfc,CntCdx_Tc) values (@Clave,@aCta,@aNom,@aDes,@aRef,@aDeb,@aHab,@aUuidCdx,@aRfcCdx,@aTcCdx)")
            cmdInsertCdx.Parameters.AddWithValue("@Clave", If(strClavePol, ""))
            cmdInsertCdx.Parameters.Add("@aCta", SqlDbType.Char, 19, "aCta")
            cmdInsertCdx.Parameters.Add("@aNom", SqlDbType.Char, 100, "aNom")
            cmdInsertCdx.Parameters.Add("@aDes", SqlDbType.Char, 150, "aDes")
            cmdInsertCdx.Parameters.Add("@aRef", SqlDbType.Char, 8, "aRef")
            cmdInsertCdx.Parameters.Add("@aDeb", SqlDbType.Decimal, 9, "aDeb")
            cmdInsertCdx.Parameters.Add("@aHab", SqlDbType.Decimal, 9, "aHab")
            cmdInsertCdx.Parameters.Add("@aUuidCdx", SqlDbType.Char, 36, "aUuidCdx")
            cmdInsertCdx.Parameters.Add("@aRfcCdx", SqlDbType.Char, 20, "aRfcCdx")
            cmdInsertCdx.Parameters.Add("@aTcCdx", SqlDbType.Decimal, 9, "aTcCdx")

            cmdInsertCdx.Connection = cnnBDCntCdx

            dapCdx2.InsertCommand = cmdInsertCdx
            ' Update sends each Added row through the insert command and by default accepts the
            ' changes afterwards, so a repeat call would not insert the same lines again.
            dapCdx2.Update(dasCdx2, "tblCdx2")

        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapCdx2.Dispose()
            cnnBDCntCdx.Close()
            cnnBDCntCdx.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Each month has its own folio procedure, called with strTpol; a month outside 1 to 12 matches
    ''' no case and leaves the previous command text in place.
    ''' </summary>
    Private Sub Selecciona_strIncFolioCnt()
        'Seleccionar comando para incrementar folio
        Dim decOpcion As Double
        ' Val turns "03" into 3, so the cases compare numbers.
        decOpcion = Val(strMesOpe)
        '06/May/2005: sustituyo valor como cadena por que compara 10 como menor a 9
        Select Case decOpcion
            Case 1
                strIncFolioCnt = "EXEC dbo.sp_Folio01Cnt" & " " & PreparaStr(strTpol)
            Case 2
                strIncFolioCnt = "EXEC dbo.sp_Folio02Cnt" & " " & PreparaStr(strTpol)
            Case 3
                strIncFolioCnt = "EXEC dbo.sp_Folio03Cnt" & " " & PreparaStr(strTpol)
            Case 4
                strIncFolioCnt = "EXEC dbo.sp_Folio04Cnt" & " " & PreparaStr(strTpol)
            Case 5
                strIncFolioCnt = "EXEC dbo.sp_Folio05Cnt" & " " & PreparaStr(strTpol)
            Case 6
                strIncFolioCnt = "EXEC dbo.sp_Folio06Cnt" & " " & PreparaStr(strTpol)
            Case 7
                strIncFolioCnt = "EXEC dbo.sp_Folio07Cnt" & " " & PreparaStr(strTpol)
            Case 8
                strIncFolioCnt = "EXEC dbo.sp_Folio08Cnt" & " " & PreparaStr(strTpol)
            Case 9
                strIncFolioCnt = "EXEC dbo.sp_Folio09Cnt" & " " & PreparaStr(strTpol)
            Case 10
                strIncFolioCnt = "EXEC dbo.sp_Folio10Cnt" & " " & PreparaStr(strTpol)
            Case 11
                strIncFolioCnt = "EXEC dbo.sp_Folio11Cnt" & " " & PreparaStr(strTpol)
            Case 12
                strIncFolioCnt = "EXEC dbo.sp_Folio12Cnt" & " " & PreparaStr(strTpol)
        End Select
    End Sub

    ''' <summary>
    ''' Runs whatever SQL is in strDatos, opening and disposing cnnBDCnt itself. bolErrorPol is
    ''' reset first so it reflects only this statement; on failure the entry key is cleared too.
    ''' </summary>
    Private Sub Actualiza_DatosCnt()
        Try
            bolErrorPol = False
            'Abrir la conexión de la Base de Datos de Contabilidad
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()

            cmdDatos = New SqlClient.SqlCommand(strDatos, cnnBDCnt)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            bolErrorPol = True
            strClavePol = ""
            Select Case mMet
                Case 0
                    MessageBox.Show("Error al grabar la poliza: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            cmdDatos.Dispose()
            cnnBDCnt.Close()
            cnnBDCnt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Like Actualiza_DatosCnt but uses cnnBDCnt as the caller left it: it must already be open and
    ''' stays open afterwards.
    ''' </summary>
    Private Sub Actualiza_DatosCnt2()
        Try
            bolErrorPol = False
            'Instanciar objeto command
            cmdDatos = New SqlClient.SqlCommand(strDatos, cnnBDCnt)
            'Ejecutar update
            cmdDatos.ExecuteNonQuery()

        Catch ex As Exception
            bolErrorPol = True
            strClavePol = ""
            Select Case mMet
                Case 0
                    MessageBox.Show("Error al grabar la poliza: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the description of entry type strTpol. A NULL description falls back to a fixed text,
    ''' a failed query gives an empty one, and a missing row leaves strDescPol unchanged.
    ''' </summary>
    Private Sub Leer_TipPol()
        'Determinar tipo de poliza
        Try
            bolExisteTipPol = False
            'Abrir la conexión de la Base de Datos de Contabilidad
            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            'Leer el registro del Tipo de Poliza
            strTipPol = "SELECT * FROM CntTipPol WHERE CntTipPol_Clave = " & PreparaStr(strTpol)
            cmdTipPol = New SqlClient.SqlCommand(strTipPol, cnnBDCnt)
            dapTipPol.SelectCommand = New SqlClient.SqlCommand(strTipPol, cnnBDCnt)
            darTipPol = cmdTipPol.ExecuteReader()
            If darTipPol.HasRows Then
                If darTipPol.Read Then
                    Try
                        strDescPol = darTipPol.GetString(1).Trim
                    Catch exp As Exception
                        strDescPol = "POLIZA DE SALIDAS DE ALMACEN"
                    End Try

                    bolExisteTipPol = True
                End If
            End If

        Catch ex As Exception
            strDescPol = ""
        Finally
            cmdTipPol.Dispose()
            dapTipPol.Dispose()
            darTipPol.Close()
            cnnBDCnt.Close()
            cnnBDCnt.Dispose()
        End Try
    End Sub

    Private Sub Actualizar_poliza()

        Try
            Try
                ' Folio de la poliza
                intFolio = CInt(Mid(modClavePol, 5))
                strFolio = StrDup(6 - Len(intFolio.ToString.Trim), "0") & intFolio.ToString.Trim
            Catch exF30 As Exception
                ' A key whose text from the fifth character on is not a number leaves strFolio
                ' empty without stopping the update.
                strFolio = ""
            End Try

            strFechag = Format(datFecVta.Date, "yyyyMMdd").ToString
            strClavePol = modClavePol
            strClave = strClavePol

            ' The old lines are deleted before the new ones are written, so the key does not end
            ' up with both sets.
            Borrar_Cdx()
            Grabar_CdxCntU()


        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapPol.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes all CntCdx lines for strClave. The statement runs through Actualiza_DatosCnt on
    ''' cnnBDCnt, so a failure there is reported by that method and sets bolErrorPol instead of
    ''' reaching this catch.
    ''' </summary>
    Private Sub Borrar_Cdx()
        Try

            cnnBDCntCdx.ConnectionString = modstrcnnBDCnt
            cnnBDCntCdx.Open()

            strCdx = "DELETE CntCdx WHERE CntCdx_Clave = " & PreparaStr(strClave)


            dapCdx.DeleteCommand = New SqlClient.SqlCommand(strCdx, cnnBDCnt)
            strDatos = strCdx
            Actualiza_DatosCnt()

            dapCdx.Dispose()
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
            cnnBDCntCdx.Close()
            cnnBDCntCdx.Dispose()

        End Try

    End Sub

End Class
End Namespace
