' Registers one sale day's item quantities into the stock ledger, one warehouse at a time, and,
' when enabled, writes the matching accounting policy. Iniciar_Proceso is the entry point. It
' rejects audited months and checks that accounting classes, warehouses and the client have
' account codes. If the date was already registered, it asks before replacing it, then runs
' Inicia_Proceso. Inicia_Proceso loads the lines of each warehouse code from 001 to 100, converts
' them to purchase units and passes them to Registrar_Cdx, which prices each line through
' Leer_Ins. State moves between methods through form fields, and mMet sends every message either
' to a dialog or to the error log.
Imports System.Data.SqlClient
Imports System.IO.IsolatedStorage


Namespace JalnoLor
Partial Public Class frmIar_AltRegCdx
#Region " Declaraciones "
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each method opens and closes the connections it uses, setting the connection string again
    ''' before every Open. Inicia_Proceso keeps several open for its whole warehouse loop, so
    ''' helpers such as Leer_Ins can run commands on them.
    ''' </summary>
    Dim cnnBDOpe As New SqlConnection
    Dim cnnBDOpeCli As New SqlConnection
    Dim cnnBDOpeCdx As New SqlConnection
    Dim cnnBDOpeDoc As New SqlConnection
    Dim cnnBDOpeVta As New SqlConnection
    Dim cnnBDOpeAlm As New SqlConnection
    Dim cnnBDOpeIns As New SqlConnection
    Dim dapCli As New SqlDataAdapter
    Dim darCli As SqlDataReader
    Dim cmdCli As SqlCommand
    Dim strCli As String
    Dim dapIns As New SqlDataAdapter
    Dim cmdIns As SqlCommand
    Dim darIns As SqlDataReader
    Dim strIns As String
    Dim strFolio As String
    Dim dasCdx As New DataSet
    Dim dapAlm As New SqlDataAdapter
    Dim dasAlm As New DataSet
    Dim strAlm As String
    Dim davAlm As DataView
    Dim datAlm As DataTable
    ''' <summary>
    ''' Its row count decides whether Inicia_Proceso writes or updates a policy at all.
    ''' </summary>
    Dim davCdx2 As DataView
    Dim strTipo As String
    Dim davTip As DataView
    Dim dasVta As New DataSet
    Dim strVta As String
    Dim davVta As DataView
    Dim intMax As Integer
    Dim strFechag As String
    ''' <summary>
    ''' intI is a shared loop counter used by Iniciar_Proceso and Registrar_Cdx. They do not nest on
    ''' it, because Inicia_Proceso loops over intAlm instead.
    ''' </summary>
    Dim intI As Integer
    Dim intK As Integer
    Dim strClaveIns As String
    Dim decCan As Decimal
    Dim intAlm As Integer
    Dim bolExisteRegistro As Boolean
    Dim dr1 As DataRow
    Dim dr3 As DataRow
    Dim strCveAlm As String
    Dim strNomAlm As String
    ''' <summary>
    ''' "1" turns on the account-code checks in Iniciar_Proceso and the policy step in
    ''' Inicia_Proceso; any other value skips both.
    ''' </summary>
    Dim staCnx As String
    Dim strCtaCli As String
    Dim strTip As String
    Dim strDes As String
    Dim decPiv As Decimal
    Dim decUni As Decimal
    Dim decExt As Decimal
    Dim decIvaIns As Decimal
    Dim decFco As Decimal
    Dim strUnid As String
    Dim strTiv As String
    Dim strNomIns As String
    Dim strNomCliX As String
    Dim strMsg As String
    Dim strCta As String

#End Region

#Region " Procedimientos "

    Private Sub Iniciar_Proceso()
        'Let's The Game Begin
        Try
            ' mMesAud holds one flag character per month, and Mid takes the character at the sale
            ' month's position; month 3 reads the third character, and "1" blocks the run. Any
            ' error in this check is ignored and the run continues.
            If Mid(mMesAud, datFecVta.Month, 1) = "1" Then
                Beep()
                ' mMet picks the channel throughout: 0 shows a dialog, and 1 writes strMsgLog
                ' through Grabar_ErrLog so the run can work without a user.
                Select Case mMet
                    Case 0 : MessageBox.Show("Mes auditado.  " & Chr(13) & "No se permite registrar movimientos.", "No autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Case 1 : strMsgLog = "Mes auditado"
                        Grabar_ErrLog()
                        Exit Sub
                End Select
            End If
        Catch Exc As Exception
        End Try
        ' Every accounting class and every warehouse must carry a non-empty account. A null value
        ' makes Trim throw, and the Catch turns that into an empty account.
        If staCnx = "1" Then
            Exhibe_Tipos()
            For intI = 0 To davTip.Count - 1
                Try
                    strCta = davTip(intI)("aCtaCnt").Trim
                Catch Exc As Exception
                    strCta = ""
                End Try
                If strCta = "" Then
                    Beep()
                    Try
                        strDes = davTip(intI)("aDes").Trim
                    Catch Exc As Exception
                        strDes = ""
                    End Try
                    Select Case mMet
                        Case 0 'Pantalla
                            MessageBox.Show("La clasificación contable  " & strDes & "  no tiene cuenta contable", "No autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        Case 1
                            strMsgLog = "La clasificación contable  " & strDes & "  no tiene cuenta contable"
                            Grabar_ErrLog()
                            Exit Sub
                    End Select
                End If
            Next
            Exhibe_Almacenes()
            For intI = 0 To davAlm.Count - 1
                Try
                    strCta = davAlm(intI)("aCta").Trim
                Catch Exc As Exception
                    strCta = ""
                End Try
                If strCta = "" Then
                    Beep()
                    Select Case mMet
                        Case 0 'Pantalla
                            MessageBox.Show("El almacén  " & davAlm(intI)("aCve") & "  no tiene cuenta contable asignada", "No autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        Case 1
                            strMsgLog = "El almacén  " & davAlm(intI)("aCve") & "  no tiene cuenta contable asignada"
                            Grabar_ErrLog()
                            Exit Sub
                    End Select
                    ' This line is reached only when mMet is neither 0 nor 1, so the run still
                    ' stops.
                    Exit Sub
                End If
            Next
        End If
        ' Nothing is written until a sale date has been loaded into the label.
        If lblFecVta.Text = "" Then
            Select Case mMet
                Case 0
                    MessageBox.Show("Debe instalar una venta, antes de registrarla", "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                Case 1
                    strMsgLog = "Debe instalar una venta, antes de registrarla"
                    Grabar_ErrLog()
                    Exit Sub
            End Select
            Exit Sub
        End If
        ' Leer_Doc sets bolExisteDoc when this date already has a document; only then are the
        ' policy checks and the replace prompt reached.
        Leer_Doc()
        If bolExisteDoc = True Then
            If staCnx = "1" Then
                ' Character 106 of modVecCom enables the accounting policy. When it is on, the
                ' client must have an account code, and the warehouses are checked again.
                If Mid$(modVecCom, 106, 1) = "1" Then
                    strMsg = "También se registrará la póliza contable."
                    Leer_Cli()
                    If strCtaCli = "" Then
                        Beep()
                        Select Case mMet
                            Case 0 'Pantalla
                                MessageBox.Show("No tienen cuenta contable asignada el cliente", "No autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Exit Sub
                            Case 1
                                strMsgLog = "No tienen cuenta contable asignada el cliente"
                                Grabar_ErrLog()
                                Exit Sub
                        End Select
                        Exit Sub
                    End If
                    Exhibe_Almacenes()
                    For intI = 0 To davAlm.Count - 1
                        Try
                            strCta = davAlm(intI)("aCta").Trim
                        Catch Exc As Exception
                            strCta = ""
                        End Try
                        If strCta = "" Then
                            Beep()
                            Select Case mMet
                                Case 0 'Pantalla
                                    MessageBox.Show("El almacén  " & davAlm(intI)("aCve") & "  no tiene cuenta contable asignada", "No autorizado...", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Exit Sub
                                Case 1
                                    strMsgLog = "El almacén  " & davAlm(intI)("aCve") & "  no tiene cuenta contable asignada"
                                    Grabar_ErrLog()
                                    Exit Sub
                            End Select
                            Exit Sub
                        End If
                    Next
                Else
                    ' In screen mode strMsg only collects the policy note, which the replace
                    ' prompt below shows.
                    Select Case mMet
                        Case 0 'Pantalla
                            strMsg = "Si hay conexión. Pero no registrará la póliza contable."
                        Case 1
                            strMsgLog = "Si hay conexión. Pero no registrará la póliza contable."
                            Grabar_ErrLog()
                    End Select
                End If
            Else
                Select Case mMet
                    Case 0 'Pantalla
                        strMsg = "No hay conexión. No registrará la póliza contable."
                    Case 1
                        strMsgLog = "No hay conexión. No registrará la póliza contable."
                        Grabar_ErrLog()
                End Select
            End If
            ' In screen mode the user must answer Yes to replace, and No is the default button.
            ' Log mode records the message and continues without asking.
            Select Case mMet
                Case 0 'Pantalla
                    Respuesta = MessageBox.Show("La fecha de venta " & lblFecVta.Text & Chr(13) + _
                                                "Loc: " & lblNumLoc.Text & " " & lblNombreLoc.Text.Trim & Chr(13) & _
                                                          "ya fué registrada en inventarios." & Chr(13) & _
                                                          strMsg + Chr(13) & _
                                                          "Desea volver a registrarla ?." + Chr(13) + Chr(13) + "Nota: Se sustituye, no se duplica", _
                                                "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                    If Respuesta <> vbYes Then
                        Exit Sub
                    End If
                Case 1
                    strMsgLog = "La fecha de venta " & lblFecVta.Text & " ya fue registrada"
                    Grabar_ErrLog()
            End Select
        End If
        ' The Finally restores the cursor even if Inicia_Proceso throws. In that case the security
        ' record, the success message and Close below are all skipped.
        Cursor.Current = Cursors.WaitCursor
        Try
            Inicia_Proceso()
        Finally
            Cursor.Current = Cursors.Default
        End Try

        ' These values feed the audit entry written by Registra_seguridad; strTip and strFolio are
        ' whatever earlier steps left in those fields.
        Module1.strTipo = "A"
        strActividad = "Alta: Registro en cardex de venta " _
        & strTip & ", " & strFolio & ", " & datFecVta.ToShortDateString & ", " _
        & lblNumLoc.Text & " " & strCveAlm & " " & strNomAlm & ", " & strCveCli & " " & strNomCli
        Registra_seguridad()
        Select Case mMet
            Case 0 'Pantalla
                MessageBox.Show("Venta del dia " & datFecVta.ToShortDateString & " registrada", "Satus", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Case 1
                strMsgLog = "Venta del dia " & datFecVta.ToShortDateString & " registrada"
                Grabar_ErrLog()
        End Select
        Me.Close()
    End Sub

    Private Sub Exhibe_Almacenes()
        Try
            ' dasCdx is cleared here as well, so calling this while ledger rows are loaded
            ' discards them.
            dasCdx.Clear()
            cnnBDOpeAlm.ConnectionString = modstrcnnBDOpe
            cnnBDOpeAlm.Open()
            strAlm = "SELECT * FROM vwAlm "
            dapAlm.SelectCommand = New SqlCommand(strAlm, cnnBDOpeAlm)
            dasAlm = New DataSet
            dapAlm.Fill(dasAlm, "tabAlm")
            datAlm = dasAlm.Tables("tabAlm")
            ' Callers read davAlm, the table's DefaultView, after the Finally below has closed the
            ' connection and disposed the adapter and dataset.
            If dasAlm IsNot Nothing Then
                davAlm = New DataView
                davAlm = dasAlm.Tables("tabAlm").DefaultView
            End If
        Catch Exc As Exception
            Select Case mMet
                Case 0 : MessageBox.Show(Exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case 1
                    strMsgLog = Exc.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapAlm.Dispose()
            dasAlm.Dispose()
            cnnBDOpeAlm.Close()
            cnnBDOpeAlm.Dispose()
        End Try
    End Sub

    Private Sub Leer_Cli()
        ' The account is reset first, so a failed query or a missing client leaves it empty, and
        ' Iniciar_Proceso then stops with the no-account message.
        strCtaCli = ""
        Try
            bolExisteRegistro = False
            cnnBDOpeCli.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCli.Open()
            strCli = "SELECT * FROM OpeCli WHERE OpeCli_Cve = " & PreparaStr(modCveCli)
            cmdCli = New SqlCommand(strCli, cnnBDOpeCli)
            dapCli.SelectCommand = New SqlCommand(strCli, cnnBDOpeCli)
            darCli = cmdCli.ExecuteReader
            If darCli.HasRows Then
                If darCli.Read = True Then
                    Try
                        ' Column 16, read by position, holds the client's account. A null fails
                        ' GetString and becomes empty.
                        strCtaCli = darCli.GetString(16).Trim
                    Catch Exc As Exception
                        strCtaCli = ""
                    End Try
                    bolExisteRegistro = True
                End If
            End If
        Catch Exc As Exception
            Select Case mMet
                Case 0 : MessageBox.Show(Exc.Message.ToString)
                Case 1
                    strMsgLog = Exc.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            If cmdCli IsNot Nothing Then cmdCli.Dispose()
            dapCli.Dispose()
            If darCli IsNot Nothing Then darCli.Close()
            cnnBDOpeCli.Close()
            cnnBDOpeCli.Dispose()
        End Try
    End Sub

    Private Sub Inicia_Proceso()
        strFechag = Format(datFecVta.Date, "yyyyMMdd")
        ' The loop below calls PerformStep once for each of the 100 warehouse codes, matching
        ' intMax.
        intMax = 100
        Parametros_ProgressBar()
        Try
        ' This Try has no Catch. Errors rise to Iniciar_Proceso after the Finally has closed every
        ' connection.
        cnnBDOpeVta.ConnectionString = modstrcnnBDOpe
        cnnBDOpeVta.Open()
        cnnBDOpeAlm.ConnectionString = modstrcnnBDOpe
        cnnBDOpeAlm.Open()
        cnnBDOpe.ConnectionString = modstrcnnBDOpe
        cnnBDOpe.Open()
        cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
        cnnBDOpeCdx.Open()
        cnnBDOpeIns.ConnectionString = modstrcnnBDOpe
        cnnBDOpeIns.Open()
        cnnBDOpeIva.ConnectionString = modstrcnnBDOpe
        cnnBDOpeIva.Open()
        cnnBDOpeDoc.ConnectionString = modstrcnnBDOpe
        cnnBDOpeDoc.Open()
        strNomCli = strNomCli + " " + datFecVta.ToShortDateString
        strFec = Format(CDate(lblFecVta.Text), "yyyyMMdd")
        ' Borrar_Doc runs once, before any warehouse is written, so a re-registered date replaces
        ' its earlier document rather than adding a second one.
        Borrar_Doc()
        For intAlm = 1 To 100
            PBar1.PerformStep()
            ' The code is padded to three digits: 7 gives "007" and 42 gives "042". For 100,
            ' StrDup gets a count of 0 and the code stays "100".
            strCveAlm = StrDup(3 - Len(intAlm.ToString), "0") & intAlm.ToString
            strVta = "SELECT * FROM vwCuaInsAlm WHERE aAlm = " + PreparaStr(strCveAlm) + " ORDER BY aIns"
            Cargar_Cua()
            ' Warehouse codes with no sale lines are skipped, so no document or ledger is written
            ' for them.
            If davVta.Count > 0 Then
                Ajustar_UnidadCompra()
                Leer_Almacen()
                ' This overwrites the name built before the loop, so that earlier value survives
                ' only when no warehouse has lines.
                strNomCli = "Venta día " & datFecVta.ToShortDateString
                ' Character 89 of modVecFac adds the branch number to the description.
                If Mid$(modVecFac, 89, 1) = "1" Then
                    strNomCliX = strNomCli + ", Suc:" + strNumSuc + ", Alm:" + strCveAlm + " " + strNomAlm.Trim
                Else
                    strNomCliX = strNomCli + ",  Almacén: " + strCveAlm + " " + strNomAlm.Trim
                End If
                Registrar_Cdx()
            End If
        Next
        Finally
        cnnBDOpeVta.Close()
        cnnBDOpeVta.Dispose()
        cnnBDOpeAlm.Close()
        cnnBDOpeAlm.Dispose()
        cnnBDOpe.Close()
        cnnBDOpe.Dispose()
        cnnBDOpeCdx.Close()
        cnnBDOpeCdx.Dispose()
        cnnBDOpeIns.Close()
        cnnBDOpeIns.Dispose()
        cnnBDOpeIva.Close()
        cnnBDOpeIva.Dispose()
        cnnBDOpeDoc.Close()
        cnnBDOpeDoc.Dispose()
        End Try
        If staCnx = "1" Then
            If Mid$(modVecCom, 106, 1) = "1" Then
                Crear_PolizaContab()
                ' A policy is written only when davCdx2 has rows after Crear_PolizaContab. An
                ' empty modClavePol creates a new policy; otherwise the existing one is updated,
                ' and then the document is linked to it.
                If davCdx2.Count > 0 Then
                    If modClavePol = "" Then
                        Crear_poliza()
                    Else
                        Actualizar_poliza()
                    End If
                    Actualizar_PolizaEnDoc()
                End If
            End If
        End If
        PBar1.Visible = True
    End Sub

    Private Sub Ajustar_UnidadCompra()

        ' This changes dasVta in place, so it must run once per load of the table; Registrar_Cdx
        ' then reads the converted aCan and aUni.
        If davVta.Count > 0 Then
            For intK = 0 To davVta.Count - 1
                Try
                    ' Rows are taken by position from the table, counted by the view.
                    dr3 = dasVta.Tables("tabVta").Rows(intK)
                    Try
                        strClaveIns = dr3("aIns")

                        'Si hay conversión de unidades de venta a unidades de Inventario, lo resuelve el sp
                        'Si hay conversión de multiplicar por factor o dividir por factor de conversión
                        Try
                            decFco = dr3("aFco")
                        Catch Exc As Exception
                            decFco = 1
                        End Try
                        ' A missing or zero factor is treated as 1, which leaves the quantity
                        ' unchanged and avoids dividing by zero.
                        If decFco = 0 Then
                            decFco = 1
                        End If
                        ' A line with aCan 24 and aFco 12 becomes a quantity of 2, and its unit
                        ' becomes the purchase unit aUco.
                        dr3("aCan") = dr3("aCan") / decFco
                        dr3("aUni") = dr3("aUco")

                    Catch Exc As Exception
                    End Try
                Catch Exc As Exception
                    ' Failures inside the inner Try are swallowed and leave that row unconverted.
                    ' Only a failure to fetch the row itself is reported here.
                    Select Case mMet
                        Case 0 : MessageBox.Show(Exc.Message.ToString)
                        Case 1
                            strMsgLog = Exc.Message.ToString
                            Grabar_ErrLog()
                    End Select
                End Try
            Next
        End If
    End Sub


    Private Sub Registrar_Cdx()
        Grabar_Doc()
        Carga_Cdx()
        ' Each line is read from the converted table and handed to Carga_grid through the fields
        ' set below.
        For intI = 0 To davVta.Count - 1
            Try
                dr1 = dasVta.Tables("tabVta").Rows(intI)
                strClaveIns = dr1("aIns")
                ' Leer_Ins sets decIvaIns for this item before Carga_grid uses it.
                Leer_Ins()
                strNomIns = dr1("aDin")
                decCan = dr1("aCan")
                strUnid = dr1("aUni")
                ' A zero quantity gets a unit price of 0 instead of dividing by zero.
                If dr1("aCan") = 0 Then
                    decUni = 0
                Else
                    ' With aImp 150 and aCan 4, decUni is 37.5 and decExt below comes back to 150.
                    decUni = dr1("aImp") / dr1("aCan")
                End If
                decExt = decCan * decUni
                Carga_grid()
            Catch Exc As Exception
                ' A failing line is reported and skipped, and the loop moves on to the next line.
                Select Case mMet
                    Case 0 : MessageBox.Show(Exc.Message.ToString)
                    Case 1
                        strMsgLog = Exc.Message.ToString
                        Grabar_ErrLog()
                End Select
            End Try
        Next
        ' The ledger is saved only after every line of this warehouse has gone through Carga_grid.
        Grabar_Cdx()
    End Sub

    Private Sub Leer_Ins()
        Try
            ' cnnBDOpeIns is opened by Inicia_Proceso, so Leer_Ins works only while that warehouse
            ' loop runs.
            strIns = "SELECT * FROM OpeIns WHERE OpeIns_Cve = " + PreparaStr(strClaveIns)
            cmdIns = New SqlCommand(strIns, cnnBDOpeIns)
            dapIns.SelectCommand = New SqlCommand(strIns, cnnBDOpeIns)
            darIns = cmdIns.ExecuteReader
            ' If the item is not found, strTiv falls back to "1" as for a null value, and decIvaIns
            ' is read for that type instead of keeping the previous item's values.
            If darIns.HasRows Then
                If darIns.Read = True Then
                    Try
                        ' Column 14, read by position, holds the item's tax type. A null falls
                        ' back to type "1".
                        strTiv = darIns.GetString(14).Trim
                    Catch Exc As Exception
                        strTiv = "1"
                    End Try
                    Leer_Iva()
                    decIvaIns = decPiv
                End If
            Else
                strTiv = "1"
                Leer_Iva()
                decIvaIns = decPiv
            End If
        Catch Exc As Exception
            Select Case mMet
                Case 0 : MessageBox.Show(Exc.Message.ToString)
                Case 1
                    strMsgLog = Exc.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            ' The reader is closed here so the shared cnnBDOpeIns is free for the next item's
            ' reader.
            cmdIns.Dispose()
            dapIns.Dispose()
            If darIns IsNot Nothing Then darIns.Close()
        End Try
    End Sub

#End Region

End Class
End Namespace
