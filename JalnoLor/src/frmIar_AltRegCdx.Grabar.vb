Imports System.Data.SqlClient
Imports System.IO
Imports System.Math

Namespace JalnoLor
Partial Public Class frmIar_AltRegCdx
    Inherits System.Windows.Forms.Form

    'Objeto de tipo DataAdapter para el manejo de la informacion
    Private dapCompras As New SqlDataAdapter
    Private strCompras As String
    Private strClaveDoc As String

    ''' <summary>
    ''' For each row of davCdx2 one INSERT into CntCdx is built and handed to Actualiza_DatosCnt2
    ''' through strDatos. The dapCompras.InsertCommand assignment is not what runs the text.
    ''' cnnBDCnt is opened once before the loop and closed after it. Each column is read in its own
    ''' Try, so a missing or null column gets a default and the row is still written.
    ''' </summary>
    Private Sub Grabar_CdxCntU()
        '---Reg cdx a cnt------
        cnnBDCnt.ConnectionString = modstrcnnBDCnt
        cnnBDCnt.Open()
        For intI = 0 To davCdx2.Count - 1
            Try
                strCtaContab = davCdx2.Item(intI).Item("aCta")
            Catch ex As Exception
                strCtaContab = ""
            End Try
            Try
                strNomCta = davCdx2.Item(intI).Item("aNom")
            Catch ex As Exception
                strNomCta = ""
            End Try
            Try
                strDes = davCdx2.Item(intI).Item("aDes")
            Catch ex As Exception
                ' aCta and aRfccdx fall back to an empty value, which PreparaStr turns into NULL.
                ' This column, aRef and aUuidCdx fall back to 0 instead, so '0' is stored rather
                ' than NULL.
                strDes = 0
            End Try
            Try
                strRef = davCdx2.Item(intI).Item("aRef")
            Catch ex As Exception
                strRef = 0
            End Try
            Try
                decDeb = davCdx2.Item(intI).Item("aDeb")
            Catch ex As Exception
                decDeb = 0
            End Try
            Try
                decHab = davCdx2.Item(intI).Item("aHab")
            Catch ex As Exception
                decHab = 0
            End Try
            Try
                strUuid = davCdx2.Item(intI).Item("aUuidCdx")
            Catch ex As Exception
                strUuid = 0
            End Try
            Try
                strRfc = davCdx2.Item(intI).Item("aRfccdx")
            Catch ex As Exception
                strRfc = ""
            End Try
            Try
                decTca = davCdx2.Item(intI).Item("aTcCdx")
            Catch ex As Exception
                decTca = 0
            End Try


            '''nota 21may2013, agregue tca 
            strCompras = "INSERT INTO CntCdx VALUES (" & PreparaStr(strClavePol) & "," & PreparaStr(strCtaContab) & "," & PreparaStr(strNomCta) & ","
            ' The ten values are positional, so their order must match CntCdx's columns: the
            ' voucher key strClavePol first, then account, name, description, reference, debit,
            ' credit, UUID, RFC and the exchange rate added last.
            strCompras = strCompras & PreparaStr(strDes) & "," & PreparaStr(strRef) & "," & PreparaStr(decDeb) & ","
            strCompras = strCompras & PreparaStr(decHab) & "," & PreparaStr(strUuid) & "," & PreparaStr(strRfc) & "," & PreparaStr(decTca) & ")"

            dapCompras.InsertCommand = New System.Data.SqlClient.SqlCommand(strCompras, cnnBDCnt)

            strDatos = strCompras : Actualiza_DatosCnt2()
        Next

        cnnBDCnt.Close()
        cnnBDCnt.Dispose()
    End Sub

    ''' <summary>
    ''' Every OpeDoc row of type V for date strFec gets the voucher key strClavePol. When character
    ''' 89 of modVecFac is "1", only the branch in lblNumLoc is touched, which is the same test
    ''' Cargar_Vta uses to choose which sales it reads.
    ''' </summary>
    Private Sub Actualizar_PolizaEnDoc()
        Try
            Try
                If Mid(modVecFac, 89, 1) = "1" Then
                    strDoc = "UPDATE OpeDoc SET OpeDoc_Pol = " & PreparaStr(strClavePol) & " WHERE OpeDoc_Tip = " & PreparaStr("V") & " AND OpeDoc_Fec = " & PreparaStr(strFec) & " AND OpeDoc_NumSuc = " & PreparaStr(Me.lblNumLoc.Text)
                Else
                    strDoc = "UPDATE OpeDoc SET OpeDoc_Pol = " & PreparaStr(strClavePol) & " WHERE OpeDoc_Tip = " & PreparaStr("V") & " AND OpeDoc_Fec = " & PreparaStr(strFec)
                End If
                dapDoc.UpdateCommand = New System.Data.SqlClient.SqlCommand(strDoc, cnnBDOpe)
                strDatos = strDoc : Actualiza_datos()
            Catch ex As Exception
                ' This mMet switch recurs in the methods below. With 0 the error is shown in a
                ' message box, with 1 it is appended to the log file, and any other value drops it
                ' without a trace.
                Select Case mMet
                    Case 0
                        MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Case 1
                        strMsgLog = ex.Message.ToString : Grabar_ErrLog()
                End Select
            End Try

        Finally
            dapInsC.Dispose()
        End Try
    End Sub

    Private Sub Grabar_ErrLog()
        ' Mid(CurDir(), 1, 2) keeps the drive, for example "C:" from "C:\Apps", so the log lives
        ' on the current drive.
        Dim strlRuta As String = Mid(CurDir(), 1, 2)
        Dim OpenBit As System.IO.StreamWriter
        ' True opens the file for appending. The writer is created before the Try, so only the
        ' write is covered by the Finally that closes it.
        OpenBit = My.Computer.FileSystem.OpenTextFileWriter(strlRuta + "\SierraDocs\Pdv" & "\Bitacora_Iar.log", True)
        Try
            ' Each line starts with the time stamp, with the month abbreviation upper-cased,
            ' followed by strMsgLog.
            OpenBit.WriteLine((Format(Now, "dd-MMM-yyyy  HH:mm:ss  ")).ToUpper + strMsgLog)
        Finally
            OpenBit.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Shows frmIar_Información2 modally. Any error while opening it is ignored.
    ''' </summary>
    Private Sub AyudaToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AyudaToolStripButton.Click
        Try
            Dim frm As New frmIar_Información2
            frm.ShowDialog()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RegistrarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegistrarToolStripButton.Click
        Iniciar_Proceso()
    End Sub

    Private Sub Verifica_Carpeta()
        ' Grabar_ErrLog escribe la bitácora en SierraDocs\Pdv del drive actual.
        Dim strPathLog As String = Mid(CurDir(), 1, 2) & "\SierraDocs\Pdv"
        ' Errors from CreateDirectory are swallowed. If the folder still does not exist,
        ' Grabar_ErrLog cannot open its file later.
        If Not System.IO.Directory.Exists(strPathLog) Then
            Try
                System.IO.Directory.CreateDirectory(strPathLog)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub Grabar_Doc()
        'Documento de salida por venta del almacén, con el siguiente folio del mes
        strTip = "V"
        ' The stored procedure name includes the operating month strMesOpe. The folio is then read
        ' from intFolio after Genera_folioOpe.
        strIncFolio = "EXEC dbo.sp_Folio" & strMesOpe & "Cnt 'V'"
        Genera_folioOpe()
        ' Pads the folio to six digits, so intFolio 42 becomes "000042".
        strFolio = StrDup(6 - Len(intFolio.ToString.Trim), "0") & intFolio.ToString.Trim
        ' Clave de 18: tipo, fecha, almacén y folio.
        strClaveDoc = strTip & strFechag & strCveAlm & strFolio
        Try
            ' cnnBDOpeDoc is not opened here, so the caller must have it open.
            cmdDatos = New SqlCommand("INSERT INTO OpeDoc (OpeDoc_Cve, OpeDoc_Tip, OpeDoc_Num, OpeDoc_Fac, OpeDoc_Nom, OpeDoc_Alo, OpeDoc_Fec, OpeDoc_Tca, OpeDoc_Tiv, OpeDoc_NumSuc) " & _
                                      "VALUES (@Cve, @Tip, @Num, @Fac, @Nom, @Alo, @Fec, @Tca, @Tiv, @NumSuc)", cnnBDOpeDoc)
            cmdDatos.Parameters.AddWithValue("@Cve", strClaveDoc)
            cmdDatos.Parameters.AddWithValue("@Tip", strTip)
            ' A parameter whose value is Nothing is not sent, and SQL Server then reports it as
            ' missing. Turning Nothing into "" avoids that.
            cmdDatos.Parameters.AddWithValue("@Num", If(strCveCli, ""))
            cmdDatos.Parameters.AddWithValue("@Fac", strFolio)
            cmdDatos.Parameters.AddWithValue("@Nom", strNomCliX)
            cmdDatos.Parameters.AddWithValue("@Alo", strCveAlm)
            ' Only the date part of datFecVta is stored. Obtener_fecha sets datFecVta, falling
            ' back to today.
            cmdDatos.Parameters.AddWithValue("@Fec", datFecVta.Date)
            ' The exchange rate of this document is fixed at 1.
            cmdDatos.Parameters.AddWithValue("@Tca", 1D)
            cmdDatos.Parameters.AddWithValue("@Tiv", If(strTabIva, ""))
            cmdDatos.Parameters.AddWithValue("@NumSuc", lblNumLoc.Text)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 1
                    strMsgLog = ex.Message.ToString : Grabar_ErrLog()
            End Select
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' strClaveDoc comes from Grabar_Doc, so that method must run before rows are added here.
    ''' </summary>
    Private Sub Carga_grid()
        'Agrega el renglón del insumo al documento
        Try
            Dim drwGridRow As DataRowView
            ' AddNew plus EndEdit commits the new row to the table behind davCdx, where Grabar_Cdx
            ' later reads it.
            drwGridRow = davCdx.AddNew()
            drwGridRow.BeginEdit()
            drwGridRow("aCve") = strClaveDoc
            drwGridRow("aIns") = strClaveIns
            drwGridRow("aDes") = strNomIns
            drwGridRow("aCan") = decCan
            drwGridRow("aUco") = strUnid
            drwGridRow("aUni") = decUni
            ' Unit price and cost both take decUni.
            drwGridRow("aCto") = decUni
            drwGridRow("aExt") = decExt
            drwGridRow("aTiv") = strTiv
            ' Math.Round rounds halves to even by default. decExt 100 with decIvaIns 16 gives 16,
            ' and an unrounded 2.345 would become 2.34.
            drwGridRow("aIva") = Round(decExt * decIvaIns / 100, 2)
            drwGridRow.EndEdit()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString : Grabar_ErrLog()
            End Select
        End Try
    End Sub

    Private Sub Grabar_Cdx()
        'Graba en el cardex (OpeMov) los renglones del documento
        Try
            ' Each davCdx row becomes one OpeMov insert on cnnBDOpeCdx, which must already be
            ' open. An exception ends the loop at that row, and rows inserted before it stay
            ' written.
            For intK = 0 To davCdx.Count - 1
                cmdDatos = New SqlCommand("INSERT INTO OpeMov (OpeMov_Cve, OpeMov_Ins, OpeMov_Can, OpeMov_Uni, OpeMov_Cto, OpeMov_Iva) " & _
                                          "VALUES (@Cve, @Ins, @Can, @Uni, @Cto, @Iva)", cnnBDOpeCdx)
                cmdDatos.Parameters.AddWithValue("@Cve", davCdx(intK)("aCve"))
                cmdDatos.Parameters.AddWithValue("@Ins", davCdx(intK)("aIns"))
                cmdDatos.Parameters.AddWithValue("@Can", davCdx(intK)("aCan"))
                cmdDatos.Parameters.AddWithValue("@Uni", davCdx(intK)("aUni"))
                cmdDatos.Parameters.AddWithValue("@Cto", davCdx(intK)("aCto"))
                cmdDatos.Parameters.AddWithValue("@Iva", davCdx(intK)("aIva"))
                cmdDatos.ExecuteNonQuery()
                cmdDatos.Dispose()
            Next
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 1
                    strMsgLog = ex.Message.ToString : Grabar_ErrLog()
            End Select
        End Try
    End Sub

    ''' <summary>
    ''' Sets the connection string, opens cnnBDOpe, runs strDatos, then closes and disposes the
    ''' connection. Callers such as Alta_InsumoCuant only need to fill strDatos, because the adapter
    ''' commands they assign are not what executes.
    ''' </summary>
    Private Sub Actualiza_datos()
        'Abre, ejecuta strDatos y cierra
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString : Grabar_ErrLog()
            End Select
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Unlike Actualiza_datos, this neither opens nor closes cnnBDOpe. It runs strDatos on a
    ''' connection the caller has already opened, so several statements can share one open
    ''' connection.
    ''' </summary>
    Private Sub Actualiza_datos2()
        'Ejecuta strDatos con cnnBDOpe ya abierta
        Try
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString : Grabar_ErrLog()
            End Select
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Works like Actualiza_datos except that cnnBDOpe is closed but not disposed.
    ''' </summary>
    Private Sub Actualiza_datosOpe()
        'Abre, ejecuta strDatos y cierra
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString : Grabar_ErrLog()
            End Select
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
        End Try
    End Sub

    Private Function PreparaStr(ByVal strValor As String) As String
        ' A blank or all-space value becomes the unquoted keyword NULL. A Nothing argument throws
        ' here because Trim is called on it.
        If strValor.Trim = "" Then 'si no tiene valor explicito la variable
            Return "NULL" 'regresa un null para la bd sql server
        End If
        ' Doubling apostrophes keeps the value inside one SQL literal. For example, " it's "
        ' becomes 'it''s', trimmed after the replacement.
        strValor = Replace(strValor, "'", "''") 'reemplaza toda virgulilla por dos apostrofes
        Return "'" & strValor.Trim & "'" 'regresa la cadena con apostrofes en los extremos
    End Function

    Private Sub Msg_Error()
        ' MsgErr needs at least eight slots, indexes 0 to 7.
        MsgErr(0) = "Este campo requiere información"
        MsgErr(1) = "No se permite la comilla"
        MsgErr(2) = "Solo números"
        MsgErr(3) = "Solo letras"
        MsgErr(4) = "Seleccione una fecha"
        MsgErr(5) = "Opción inválida"
        MsgErr(6) = "No existe la clave de ciudad"
        MsgErr(7) = "No existe la tabla de iva"
    End Sub

    Private Sub Parametros_ProgressBar()
        PBar1.Visible = True
        PBar1.Minimum = 0
        ' Cuantifica_Vta sets intMax to the number of sales before calling this. With Step 1, one
        ' PerformStep per sale brings the bar exactly to Maximum.
        PBar1.Maximum = intMax
        ' The value is reset after the range is set, so each run starts from an empty bar.
        PBar1.Value = 0
        PBar1.Step = 1
    End Sub
End Class
End Namespace
