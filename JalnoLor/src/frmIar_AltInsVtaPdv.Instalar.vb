' Installs one day's sales. For a past date, dtpFecha gives an eight-digit string that names the
' zip backup and the database BDPdv plus that string. Copia_BKmmddaaaa and Descompacta_Bk are
' called, the database files are attached on mInstLoc, and views are read into DataSets whose rows
' feed the other members' Grabar routines. These subs share form-level fields (connection strings,
' attach and detach commands, date strings, views, mMet), so Asignar_conexion must run before
' Separar_BD2, Adjuntar_BD and Separar_BD. A checked chkVtaHoy skips the backup steps and reads
' the live modstrcnnBDPdv database. Where errors are reported, mMet 0 shows a message box and mMet
' 1 logs through Grabar_ErrLog.
Namespace JalnoLor
Partial Public Class frmIar_AltInsVtaPdv
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills tabCdx from vwCdx over strCnnBd, so strCnnBd must already point at the right database.
    ''' Afterwards datCdx and davCdx are the references used. The adapter, DataSet and connection
    ''' are released in Finally whether or not the fill worked.
    ''' </summary>
    Private Sub Cargar_Cdx()

        Try

            cnnBDPdv.ConnectionString = strCnnBd
            cnnBDPdv.Open()

            strCdx = "SELECT * FROM vwCdx "

            dapCdx.SelectCommand = New SqlClient.SqlCommand(strCdx, cnnBDPdv)

            dasCdx = New DataSet
            dapCdx.Fill(dasCdx, "tabCdx")

            datCdx = dasCdx.Tables.Item("tabCdx")

            If Not (dasCdx Is Nothing) Then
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
        Finally
            dapCdx.Dispose()
            dasCdx.Dispose()

            cnnBDPdv.Close()
            cnnBDPdv.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Same pattern as Cargar_Cdx, reading vwPag into davPag for the payment loop in
    ''' Instalar_Venta.
    ''' </summary>
    Private Sub Cargar_Pagos()

        Try

            cnnBDPdv.ConnectionString = strCnnBd
            cnnBDPdv.Open()

            strPag = "SELECT * FROM vwPag "

            dapPag.SelectCommand = New SqlClient.SqlCommand(strPag, cnnBDPdv)

            dasPag = New DataSet
            dapPag.Fill(dasPag, "tabPag")

            datPag = dasPag.Tables.Item("tabPag")

            If Not (dasPag Is Nothing) Then
                davPag = New DataView
                davPag = dasPag.Tables("tabPag").DefaultView
            End If

        Catch ex As Exception
            ' On failure davPag becomes an empty view, so davPag.Count is 0 and the payment loop
            ' runs zero times.
            davPag = New DataView(New DataTable("tabPag"))
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapPag.Dispose()
            dasPag.Dispose()

            cnnBDPdv.Close()
            cnnBDPdv.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Zeroes intMnuTip entries 0 to 5. Instalar_Venta later divides by entries 0 to 4, and a zero
    ''' entry there gives a percentage of 0.
    ''' </summary>
    Private Sub Inicializar_tipos()
        'Inicializar Tipos de Plus
        intI = 0
        Do While intI <= 5
            intMnuTip(intI) = 0
            intI = intI + 1
        Loop

    End Sub

    ''' <summary>
    ''' Rebuilds the PLU catalog in a fixed order: delete, create, then record the types.
    ''' </summary>
    Private Sub Cargar_tabla_Plus()

        Borrar_Catalogo_plus()
        Crear_Catalogo_plus()
        Grabar_Tipos()

    End Sub

    Private Sub Instalar_Venta()

        ' Year plus two-digit month and day, so month 3 and day 5 end in 0305. This string names
        ' the zip, the BK catalog and the BDPdv database.
        strFechaBk = dtpFecha.Value.Year & Format(dtpFecha.Value.Month, "00") & Format(dtpFecha.Value.Day, "00")
        modAno = dtpFecha.Value.Year.ToString

        strBKaaaammdd = "BK" & strFechaBk & ".zip"
        strFechag = Format(dtpFecha.Value.Date, "yyyyMMdd")

        modstrcnnBDPdv2 = "Data Source=" & modSvrSql & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=BK" & strFechaBk & ";POOLING=FALSE"
        modstrcnnBDOpe = modstrcnnBDOpe

        ' Characters 3-6, 7-8 and 9-10 of "BK" + digits + ".zip" are year, month and day, so this
        ' gives back the same eight digits as strFechaBk.
        strAaaammdd = Mid(strBKaaaammdd, 3, 4) & Mid(strBKaaaammdd, 7, 2) & Mid(strBKaaaammdd, 9, 2)

        ' Clears zips from mstrPathIar before the new backup is copied in.
        Borrar_archivos()
        Borrar_CuantVta()

        ' Reset to True before the copy. If it is False afterwards, the install stops: mMet 0
        ' returns from the sub and mMet 1 exits the application.
        bolExisteArch = True

        If Not chkVtaHoy.Checked Then
            Copia_BKmmddaaaa()
            'Calculo de la Venta del dia 
            If Not bolExisteArch Then
                Select Case mMet
                    Case 0
                        Exit Sub
                    Case 1
                        Application.Exit()
                        Exit Sub
                End Select
            End If

            Descompacta_Bk()
            System.Threading.Thread.Sleep(intSleep)

            ' Must precede Separar_BD2 and Adjuntar_BD, which execute the detach and attach
            ' commands built here.
            Asignar_conexion()
            ' Detaches any database already attached under the same name so the attach that
            ' follows can use it; detach errors are ignored.
            Separar_BD2()
            System.Threading.Thread.Sleep(intSleep)
            Adjuntar_BD()
            System.Threading.Thread.Sleep(intSleep)

        End If

        Try
        ' False only for a past date whose attached data file is missing. In that case
        ' bolErrTransf is set and nothing is calculated.
        If Valida_archivosTrfIar() Then
            bolErrTransf = False

            If chkVtaHoy.Checked Then
                ' Today's sale reads the live database instead of an attached backup.
                strCnnBd = modstrcnnBDPdv
            End If

            Cargar_tabla_Plus()

            Calcular_Ventas()

            'Generar Pagos

            Borrar_PlusCobro()

            Cargar_Pagos()

            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            'Insertar Plus Cobro Cta en Pagos
            cnnBDOpeCta.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCta.Open()

            'Recorrer todas las Ventas

            For intJ = 0 To davPag.Count - 1

                'Asignar variables
                Try
                    ' Each column is read in its own Try, so a null or missing value falls back to
                    ' a default without dropping the row: empty ptr and PLU, location "1", empty
                    ' names, amount 0.
                    strPtr = davPag.Item(intJ)("aPtr")
                Catch ex As Exception
                    strPtr = ""
                End Try
                Try
                    strNumPlu = davPag.Item(intJ)("aPlu")
                Catch ex As Exception
                    strNumPlu = ""
                End Try
                Try
                    strLocal = davPag.Item(intJ)("aLoc")
                Catch ex As Exception
                    strLocal = "1"
                End Try
                Try
                    strNomPlu = davPag.Item(intJ)("aNomL").Trim
                    strNomPlu = EliminaComillas(strNomPlu)
                Catch ex As Exception
                    strNomPlu = ""
                End Try
                Try
                    strNcoPlu = davPag.Item(intJ)("aNomC").Trim
                    strNcoPlu = EliminaComillas(strNcoPlu)
                Catch ex As Exception
                    strNcoPlu = ""
                End Try

                Reasignar_NombreLargo()

                Try
                    decSubVta = davPag.Item(intJ)("aImp")
                Catch ex As Exception
                    decSubVta = 0
                End Try

                ' Only payment rows whose PLU starts with 94 are written, first Grabar_Aju and
                ' then Grabar_CortYdesc. Rows with an empty PLU are skipped.
                If strNumPlu <> "" Then
                    If Mid(strNumPlu, 1, 2) = "94" Then
                        Grabar_Aju()

                        Grabar_CortYdesc()

                    End If
                End If

            Next

            cnnBDOpeCta.Close()
            cnnBDOpeCta.Dispose()

            'Calcular IVA no contemplado 17/Feb/2016
            If modIvi = "1" Then
                ' When modIvi is "1", decVnc already includes tax. With 116 and modIva 16, the tax
                ' is 116 - 116/1.16 = 16 and decVnc becomes 100.
                decIvaVnc = decVnc - (decVnc / (1 + (modIva / 100)))
                decVnc = decVnc - decIvaVnc
            Else
                ' Otherwise tax is added on top: 100 at 16 gives 16, and decVnc stays 100.
                decIvaVnc = decVnc * (modIva / 100)
            End If


            strVta = "SELECT * FROM vwVtaLocAlmTip "

            Cargar_Vta()

            ' One PerformStep per row of davVta, so the bar reaches its maximum on the last row.
            intMax = davVta.Count
            Parametros_ProgressBar()

            For intI = 0 To davVta.Count - 1

                PBar1.PerformStep()

                ' Row fields are loaded into form-level fields before Grabar_Anv is called. Only
                ' aTip (default "3") and aMnu (default 0) have fallbacks.
                dr1 = dasVta.Tables("tabVta").Rows(intI)
                strLocal = dr1("aLoc")
                Try
                    strTip = dr1("aTip")
                Catch ex As Exception
                    strTip = "3"
                End Try
                strAlm = dr1("aAlm")
                decTotPlu = dr1("aPlu")
                Try
                    decTotMnu = dr1("aMnu")
                Catch ex As Exception
                    decTotMnu = 0
                End Try

                decCan = dr1("aCan")
                decNet = dr1("aNet")
                decIva = dr1("aIva")
                decAju = dr1("aAjuTot")
                decCtoVta = dr1("aCto")
                decCtoAju = dr1("aCaj")

                Grabar_Anv()

            Next

            PBar1.Visible = False

            cnnBDOpe.Close()
            cnnBDOpe.Dispose()

            cnnBDOpe.Close()
            cnnBDOpe.Dispose()


            ' Exhibe_Cdx and Calcular_Porcentajes run before the per-type loop below, which sums
            ' aPer from datCdx.
            strCdx = "SELECT * FROM vwVtaPluAlto "

            Exhibe_Cdx()

            Calcular_Porcentajes()


            cnnBDOpeBas.ConnectionString = modstrcnnBDOpe
            cnnBDOpeBas.Open()

            ' For types 0 to 4, the percentage is decPlu over that type's intMnuTip entry times
            ' 100; 25 over 200 gives 12.5. A zero divisor gives 0 instead of dividing.
            For intI = 0 To 4
                strTip = intI.ToString
                Leer_decPlu()

                decMnu = intMnuTip(Val(strTip))

                If decMnu = 0 Then
                    decPor = 0
                Else
                    decPor = (decPlu / decMnu) * 100
                End If

                strFiltro = "(aTip = " & PreparaStr(strTip) & ")"
                Try
                    ' Compute returns DBNull when no row of the type matches, and converting
                    ' DBNull to Decimal throws, so an empty type ends up with decPer 0.
                    decPer = datCdx.Compute("SUM(aPer)", strFiltro)
                Catch ex As Exception
                    decPer = 0
                End Try

                Grabar_Rot()

            Next

            cnnBDOpeBas.Close()
            cnnBDOpeBas.Dispose()


            ' The whole sale is reloaded from vwVta, with the date in datFecVta, before
            ' Cuantifica_Vta runs.
            strVta = "SELECT * FROM vwVta "
            Cargar_Vta()

            datFecVta = dtpFecha.Value.Date

            Cuantifica_Vta()

        Else
            ' Signals that nothing was installed for this date.
            bolErrTransf = True
        End If

        Finally
        cnnBDOpeCta.Close()
        cnnBDOpeCta.Dispose()
        cnnBDOpe.Close()
        cnnBDOpe.Dispose()

        ' A past-date install detaches the backup database even after an error, which releases its
        ' data and log files.
        If Not chkVtaHoy.Checked Then
            Separar_BD()
        End If
        End Try

    End Sub

    ''' <summary>
    ''' Runs the detach command built by Asignar_conexion over master. Errors are swallowed, so a
    ''' database that is not attached does not stop the install.
    ''' </summary>
    Private Sub Separar_BD2()

        PBar1.PerformStep()

        cnnBD.ConnectionString = strCnnBDm
        Try
            cnnBD.Open()

            cmdDatos.Connection = cnnBD

            cmdDatos.CommandText = strDesconecBD

            cmdDatos.ExecuteNonQuery()

        Catch ex As Exception

        Finally
            cmdDatos.Dispose()

        End Try

        cmdDatos.Dispose()
        cnnBD.Close()
        cnnBD.Dispose()

    End Sub

    ''' <summary>
    ''' Builds the database name, the attach and detach commands and both connection strings from
    ''' strFechaBk. It must run before any attach, detach or query on the backup database.
    ''' </summary>
    Private Sub Asignar_conexion()

        PBar1.PerformStep()

        modstrBDPdv = "BDPdv" & strFechaBk
        ' The data and log files are expected as <name>_Data.mdf and <name>_Log.ldf under
        ' mstrPathIar\BDPdv.
        strConecBd = "EXEC sp_attach_db '" & modstrBDPdv & "', '" & mstrPathIar & "\BDPdv\" & modstrBDPdv & "_Data.mdf', '" & mstrPathIar & "\BDPdv\" & modstrBDPdv & "_Log.ldf'"

        ' The 'true' argument of sp_detach_db skips updating statistics before the detach.
        strDesconecBD = "EXEC sp_detach_db '" & modstrBDPdv & "', 'true'"

        'Asignar conexion a BDPdv
        strCnnBd = "Data Source=" & mInstLoc & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=" & modstrBDPdv & ";POOLING=FALSE"

        ' Attach and detach run from master, because a database cannot be detached while this
        ' connection is using it.
        strCnnBDm = "Data Source=" & mInstLoc & ";User ID=sa;Password=" & modPswSql & ";Initial Catalog=master"

    End Sub

    ''' <summary>
    ''' Attaches the backup database through master. Unlike the detach subs, it reports a failure
    ''' according to mMet.
    ''' </summary>
    Private Sub Adjuntar_BD()

        PBar1.PerformStep()

        'Conectar dbo
        cnnBD.ConnectionString = strCnnBDm
        Try
            cnnBD.Open()

            cmdDatos.Connection = cnnBD

            cmdDatos.CommandText = strConecBd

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
            cmdDatos.Dispose()

        End Try

        cmdDatos.Dispose()
        cnnBD.Close()
        cnnBD.Dispose()

    End Sub

    ''' <summary>
    ''' Same detach as Separar_BD2, called from the Finally of Instalar_Venta. Errors are ignored.
    ''' </summary>
    Private Sub Separar_BD()

        PBar1.PerformStep()

        cnnBD.ConnectionString = strCnnBDm
        Try
            cnnBD.Open()

            cmdDatos.Connection = cnnBD

            cmdDatos.CommandText = strDesconecBD

            cmdDatos.ExecuteNonQuery()

        Catch ex As Exception

        Finally
            cmdDatos.Dispose()

        End Try


        cmdDatos.Dispose()
        cnnBD.Close()
        cnnBD.Dispose()

    End Sub

    ''' <summary>
    ''' Deletes the BDPdv folder with all its contents. Kill("*.zip") is relative to the current
    ''' directory, which ChDir has set to mstrPathIar. Missing items are ignored.
    ''' </summary>
    Private Sub Borrar_Bd()

        PBar1.PerformStep()

        ChDir(mstrPathIar)

        Try
            System.IO.Directory.Delete(mstrPathIar & "\BDPdv", True)
        Catch ex As Exception

        Finally

        End Try

        Try
            Kill("*.zip")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies the VA-prefixed copies back over strPosb, strPosbxxx and strPluToCsv, but not
    ''' strOrder1. Each copy fails on its own without stopping the others.
    ''' </summary>
    Private Sub Restaura_PosB()
        ChDir(mstrPathIar)

        Try
            FileCopy("VA" & strPosb, strPosb)
        Catch ex As Exception

        End Try

        Try
            FileCopy("VA" & strPosbxxx, strPosbxxx)
        Catch ex As Exception

        End Try

        Try
            FileCopy("VA" & strPluToCsv, strPluToCsv)
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Restores four files from strPathIar\Bak into strPathIar. Each copy is attempted
    ''' independently.
    ''' </summary>
    Private Sub Restaurar_archivos()
        Try
            FileCopy(strPathIar & "\Bak\" & strOrder1, strPathIar & "\" & strOrder1)
        Catch ex As Exception

        End Try

        Try
            FileCopy(strPathIar & "\Bak\" & strPosb, strPathIar & "\" & strPosb)
        Catch ex As Exception

        End Try

        Try
            FileCopy(strPathIar & "\Bak\" & strPosbxxx, strPathIar & "\" & strPosbxxx)
        Catch ex As Exception

        End Try

        Try
            FileCopy(strPathIar & "\Bak\" & strPluToCsv, strPathIar & "\" & strPluToCsv)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Calls Traer_archivos only when the dated zip is absent from strPathVenta. When the zip is
    ''' there, it just clears bolErrTransf.
    ''' </summary>
    Private Sub ProcesoTraer_archivos()

        'Borrar archivos
        Borrar_archivos()

        'Traer de respaldo los archivos
        If Dir(strPathVenta & "\" & strBKaaaammdd) = "" Then
            Traer_archivos()
        Else
            bolErrTransf = False
        End If

    End Sub

    ''' <summary>
    ''' strMensaje starts as the success text and is overwritten at the first missing file, which
    ''' also returns False. All four files must exist in mstrPathIar for True.
    ''' </summary>
    Private Function Valida_archivosTransf() As Boolean

        strMensaje = "Archivos transferidos correctamente..."

        ChDir(mstrPathIar)

        If Dir(strOrder1) = "" Then
            strMensaje = "Error al transferir archivos..."
            Return False
        End If

        If Dir(strPosb) = "" Then
            strMensaje = "Error al transferir archivos..."
            Return False
        End If

        If Dir(strPosbxxx) = "" Then
            strMensaje = "Error al transferir archivos..."
            Return False
        End If

        If Dir(strPluToCsv) = "" Then
            strMensaje = "Error al transferir archivo..."
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' For today's sale this is always True. Otherwise it requires the attached data file under
    ''' mstrPathIar\BDPdv.
    ''' </summary>
    Private Function Valida_archivosTrfIar() As Boolean

        If Not chkVtaHoy.Checked Then

            strMensaje = "Archivos instalados correctamente..."

            strArchPdv = mstrPathIar & "\BDPdv\" & modstrBDPdv & "_Data.mdf"

            ChDir(mstrPathIar)

            If Dir(strArchPdv) = "" Then
                strMensaje = "Error al instalar venta..."
                Return False
            End If

            Return True

        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Copies all four VA copies back before deleting them, so the restore must finish before
    ''' Borra_archivosVentaAnterior runs.
    ''' </summary>
    Private Sub Restaura_ventaAnterior()

        ChDir(mstrPathIar)

        Try
            FileCopy("VA" & strPosb, strPosb)
        Catch ex As Exception

        End Try

        Try
            FileCopy("VA" & strPosbxxx, strPosbxxx)
        Catch ex As Exception

        End Try

        Try
            FileCopy("VA" & strOrder1, strOrder1)
        Catch ex As Exception

        End Try

        Try
            FileCopy("VA" & strPluToCsv, strPluToCsv)
        Catch ex As Exception

        End Try

        Borra_archivosVentaAnterior()

    End Sub

    ''' <summary>
    ''' Deletes the four VA copies in mstrPathIar, ignoring any that do not exist.
    ''' </summary>
    Private Sub Borra_archivosVentaAnterior()

        'Borrar archivos
        ChDir(mstrPathIar)

        Try
            Kill("VA" & strPosb)
        Catch ex As Exception

        End Try

        Try
            Kill("VA" & strPosbxxx)
        Catch ex As Exception

        End Try

        Try
            Kill("VA" & strOrder1)
        Catch ex As Exception

        End Try

        Try
            Kill("VA" & strPluToCsv)
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Both Kill calls are relative to mstrPathIar after the ChDir. Errors such as no matching file
    ''' are ignored.
    ''' </summary>
    Private Sub Borrar_archivos()

        'Borrar archivos
        ChDir(mstrPathIar)

        Try
            Kill(strBKaaaammdd)
        Catch ex As Exception

        End Try

        Try
            Kill("*.zip")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Counts the lines of strOrder1 into intMax for the progress bar. If reading fails midway, the
    ''' lines counted so far are kept.
    ''' </summary>
    Private Sub Calcula_registros()
        intReg = 0

        Try

            FileOpen(1, mstrPathIar & "\" & strOrder1, OpenMode.Input)

            While Not EOF(1)
                strLinea = LineInput(1)
                intReg = intReg + 1
            End While

        Catch ex As Exception

        Finally
            ' File number 1 is closed even after a read error.
            FileClose(1)
        End Try

        intMax = intReg

    End Sub

    ''' <summary>
    ''' Shows the bar from 0 to intMax, one unit per PerformStep, so intMax must be set first.
    ''' </summary>
    Private Sub Parametros_ProgressBar()
        'Cantidad de Registros 
        PBar1.Visible = True
        'Establecer los valores minimo y maximo de la barra
        PBar1.Minimum = 0
        PBar1.Maximum = intMax

        'El valor actual de la barra
        PBar1.Value = 0
        'Que incremente de uno en uno
        PBar1.Step = 1

    End Sub

    ''' <summary>
    ''' Saves the four current files with a VA prefix in mstrPathIar for Restaura_ventaAnterior.
    ''' Each copy is attempted independently.
    ''' </summary>
    Private Sub Respalda_ventaAnterior()
        ChDir(mstrPathIar)
        Try
            FileCopy(strPosb, "VA" & strPosb)
        Catch ex As Exception

        End Try
        Try
            FileCopy(strPosbxxx, "VA" & strPosbxxx)
        Catch ex As Exception

        End Try
        Try
            FileCopy(strOrder1, "VA" & strOrder1)
        Catch ex As Exception

        End Try

        Try
            FileCopy(strPluToCsv, "VA" & strPluToCsv)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Handles only intMensaje 1. With mMet 0 the Yes/No answer is left in Respuesta; with mMet 1
    ''' the notice is logged and Respuesta is not set.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        Select Case intMensaje
            Case 1
                Select Case mMet
                    Case 0
                        Respuesta = MessageBox.Show("Esta fecha de venta ya fué registrada." & Chr(13) & "Desea volver a calcular la póliza?.", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)

                    Case 1
                        strMsgLog = "Esta fecha de venta ya fué resgitrada"
                        Grabar_ErrLog()
                End Select
        End Select
    End Sub

End Class

End Namespace
