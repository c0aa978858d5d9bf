' Installs a day's sales into the operations database. Instalar_Venta names a backup archive from
' the picked date, backs up and clears the working files, unpacks the archive and checks the
' result. It then rebuilds the item catalog, writes one row per sales-view row and writes per-type
' percentage rows. Crear_Cuentas walks the order file, saves every line to a working table and
' creates account or courtesy entries from selected lines. The helpers share form fields and
' outside variables such as strLinea, intI and the path and file-name strings, so each relies on
' its caller having set them first; most file copies and deletes ignore their own failures.
Imports System.Data.SqlClient

Namespace JalnoLor
Partial Public Class frmIar_AltInsVta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These form fields hold the current row's values between the step that reads them and the
    ''' Grabar_ routine called next; none is passed as a parameter.
    ''' </summary>
    Private strLocal As String
    Private strCve As String
    Private strFiltro As String
    Private decTotPlu As Decimal
    Private decSubVta As Decimal
    Private decPor As Decimal
    Private decCan As Decimal
    Private decCtoVta As Decimal
    ''' <summary>
    ''' decVnc is split into a net amount and its tax, decIvaVnc, by the tax step in Instalar_Venta.
    ''' </summary>
    Private decVnc As Decimal
    Private decAju As Decimal
    Private decCtoAju As Decimal
    Private decTotMnu As Decimal
    Private decNet As Decimal
    Private decIvaVnc As Decimal
    Private decPlu As Decimal
    Private decMnu As Decimal
    Private decPer As Decimal
    Private strCveCta As String
    Private strPtr As String
    Private strAlm As String
    Private strRcd As String

    ''' <summary>
    ''' The progress bar maximum is taken from intReg, so intReg must already hold the order file's
    ''' line count, as Calcula_registros leaves it, for the bar to end full.
    ''' </summary>
    Private Sub Crear_Cuentas()
        'Lee todas la ventas y crea las cuentas en catalogo de cuentas (tbCtaCat)
        Borrar_Ctas()
        ChDir(strPathIar)

        Try
            cnnBDOpeBas.ConnectionString = modstrcnnBDOpe
            cnnBDOpeBas.Open()
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            FileOpen(3, strPathIar & "\" & strOrder1, OpenMode.Input)

            intI = 0
            intMax = intReg
            Parametros_ProgressBar()

            'Elimina y crea TablaOr1
            Crear_TablaOr1()

            Do While Not EOF(3)
                strLinea = LineInput(3)

                PBar1.PerformStep()

                ' The key joins column 16 with columns 1 to 4, trims it and left-pads it with
                ' zeros to five characters: a blank column 16 and "  12" give "00012".
                strRcd = Mid(strLinea, 16, 1) + Mid(strLinea, 1, 4)
                strRcd = StrDup(5 - Len(strRcd.Trim), "0") + strRcd.Trim

                'Graba registro actual
                Grabar_Or1()
                ' intI is also the loop counter in Instalar_Venta and Inicializar_tipos, so its
                ' value only matters inside this loop.
                intI += 1

                ' Column 9 selects the handling. "0" lines whose column 42 is also "0" become
                ' accounts. "1" lines go through the checks below. Lines with any other value are
                ' only saved by Grabar_Or1.
                If Mid(strLinea, 9, 1) = "0" Then
                    If Mid(strLinea, 42, 1) = "0" Then
                        ' This outer Try swallows any failure from Grabar_Cta, so a bad line is
                        ' skipped and the loop goes on.
                        Try
                            'Crea cuentas
                            Try
                                ' Same columns as strRcd, but this key is neither trimmed nor
                                ' zero-padded.
                                strCve = Mid$(strLinea, 16, 1) + Mid$(strLinea, 1, 4)
                            Catch ex As Exception
                                strCve = "00000"
                            End Try

                            Try
                                strCveCta = Mid(strLinea, 21, 6)
                            Catch ex As Exception
                                strCveCta = "000000"
                            End Try

                            Try
                                ' Val reads the leading number in the eight-character field at
                                ' columns 46 to 53, and a non-numeric field gives 0; the tax comes
                                ' from columns 54 to 61 the same way.
                                decSubVta = Val(Mid(strLinea, 46, 8))
                            Catch ex As Exception
                                decSubVta = 0.0@
                            End Try
                            Try
                                decIva = Val(Mid(strLinea, 54, 8))
                            Catch ex As Exception
                                decIva = 0.0@
                            End Try

                            Grabar_Cta()
                        Catch ex As Exception
                        End Try

                    End If
                ElseIf Mid(strLinea, 9, 1) = "1" Then
                    ' A line is skipped when column 30 is "V", column 122 is "f", or column 80 is
                    ' "a" or "?". Only lines passing all four checks reach the column 31 test.
                    If Mid(strLinea, 30, 1) <> "V" Then
                        If Mid(strLinea, 122, 1) <> "f" Then
                            If Mid(strLinea, 80, 1) <> "a" Then
                                If Mid(strLinea, 80, 1) <> "?" Then
                                    If Mid(strLinea, 31, 2) = "94" Then 'Para cuentas de Cortesias
                                        ' The five-character number starts at column 31, so it
                                        ' keeps the "94" prefix; it is set before Leer_Plu is
                                        ' called.
                                        strNumPlu = Mid(strLinea, 31, 5)
                                        Leer_Plu()
                                        'Crea cuentas
                                        Try
                                            decSubVta = Val(Mid$(strLinea, 70, 8))
                                        Catch ex As Exception
                                            decSubVta = 0.0@
                                        End Try

                                        ' strPtr (columns 117 to 121) and strLocal (column 111)
                                        ' are set just before Grabar_CortYdesc is called.
                                        strPtr = Mid(strLinea, 117, 5)
                                        strLocal = Mid(strLinea, 111, 1)
                                        Grabar_CortYdesc()

                                    End If
                                End If
                            End If
                        End If
                    End If
                End If


            Loop

        Catch ex As Exception
            ' Any error ends the loop for the rest of the file; the Finally block still hides the
            ' bar, closes file 3 and both connections.
            MessageBox.Show(ex.Message)

        Finally
            PBar1.Visible = False
            FileClose(3)
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
            cnnBDOpeBas.Close()
            cnnBDOpeBas.Dispose()
        End Try

        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Clears indexes 0 to 5 of intMnuTip. Instalar_Venta later reads indexes 0 to 4 as divisors
    ''' and treats a zero there as no sales.
    ''' </summary>
    Private Sub Inicializar_tipos()
        For intI = 0 To 5
            intMnuTip(intI) = 0
        Next

    End Sub
    ''' <summary>
    ''' The order is kept: the catalog is built before Grabar_Tipos is called.
    ''' </summary>
    Private Sub Cargar_tabla_Plus()
        'Crea Catalogo de Plus
        Crear_AscB()
        'Borrar Catalogo de Plus
        Borrar_Catalogo_plus()
        'Crear Catalogo de Plus
        Crear_Catalogo_plus()
        Grabar_Tipos()

    End Sub
    Private Sub Instalar_Venta()
        ' strFechaBk is the month and day as two digits each, followed by the year, so the archive
        ' name is "BK" plus eight digits plus ".zip". strFechag uses year, month, day order
        ' instead.
        strFechaBk = Format(dtpFecha.Value.Month, "00") + Format(dtpFecha.Value.Day, "00") & dtpFecha.Value.Year
        strBKmmddaaaa = "BK" + strFechaBk + ".zip"
        strFechag = Format(dtpFecha.Value.Date, "yyyyMMdd")

        ' The working files are copied to Bak before they are deleted, so Restaurar_archivos can
        ' bring them back.
        Respaldar_archivos()
        Borrar_archivos()

        Borrar_CuantVta()
        Validar_CarpetaBDrive()

        Copia_BKmmddaaaa()
        Descompacta_Bk()
        ' If any of the three checked files is missing, every calculation step is skipped and
        ' bolErrTransf is set; strMensaje holds the reason.
        If Valida_archivosTrfIar() Then

            bolErrTransf = False


            Respaldar_PosB()
            Cargar_tabla_Plus()
            Restaurar_PosB()
            Calcular_Ventas()

            Borrar_PlusCobro()

            ' With modIvi "1" the amount already includes tax. Example with modIva 16: decVnc 116
            ' gives 116 - 116/1.16 = 16 of tax and leaves decVnc at 100. Otherwise 100 stays 100
            ' and the tax is 100 × 0.16 = 16.
            If modIvi = "1" Then
                decIvaVnc = decVnc - (decVnc / (1 + modIva / 100))
                decVnc = decVnc - decIvaVnc

            Else
                decIvaVnc = decVnc * (modIva / 100)
            End If

            strVta = "SELECT * FROM vwVtaLocAlmTip "
            Cargar_Vta()
            'proceso para Tabla Plus por Local y por Alm
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            Try

            ' The bar and loop bound come from davVta.Count while rows are read from tabVta by
            ' position, so both must cover the same rows in the same order.
            intMax = davVta.Count
            Parametros_ProgressBar()

            For intI = 0 To davVta.Count - 1

                PBar1.PerformStep()

                dr1 = dasVta.Tables!tabVta.Rows(intI)

                strLocal = dr1!aLoc
                ' aTip and aMnu fall back to "" and 0 when they can't be converted. A null in any
                ' other column throws out of Instalar_Venta after the Finally block closes the
                ' connection.
                Try
                    strTip = dr1!aTip
                Catch ex As Exception
                    strTip = ""
                End Try
                strAlm = dr1!aAlm
                decTotPlu = dr1!aPlu
                Try
                    decTotMnu = dr1!aMnu
                Catch ex As Exception
                    decTotMnu = 0.0@
                End Try
                decCan = dr1!aCan
                decNet = dr1!aNet
                decIva = dr1!aIva
                decAju = dr1!aAjuTot
                decCtoVta = dr1!aCto
                decCtoAju = dr1!aCaj
                Grabar_Anv()
            Next
            PBar1.Visible = False
            Finally
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
            End Try
            'Cargar_catalogo de total de Plus por Tip y por punta
            strCdx = "SELECT * FROM vwVtaPluAlto "
            Exhibe_Cdx()

            'Rutina de Porcentajes y Totales
            Calcular_Porcentajes()
            '___________________________________________________
            cnnBDOpeBas.ConnectionString = modstrcnnBDOpe
            cnnBDOpeBas.Open()
            Try
            ' For each type 0 to 4 the percentage is decPlu / decMnu × 100. With decPlu 30 and
            ' decMnu 120 this gives 25. A zero count gives 0 rather than a Decimal divide-by-zero
            ' error.
            For intI = 0 To 4
                strTip = intI.ToString
                Leer_decPlu()

                decMnu = intMnuTip(Val(strTip))
                If decMnu = 0 Then
                    decPor = 0
                Else
                    decPor = (decPlu / decMnu) * 100
                End If
                ' For type 3 the filter is "(aTip = '3')". When no datCdx row matches, Compute
                ' returns DBNull, the conversion to Decimal fails and decPer falls back to 0.
                strFiltro = "(aTip = " + PreparaStr(strTip) + ")"
                Try
                    decPer = datCdx.Compute("SUM(aPer)", strFiltro)
                Catch ex As Exception
                    decPer = 0
                End Try

                Grabar_Rot()
            Next
            Finally
            cnnBDOpeBas.Close()
            cnnBDOpeBas.Dispose()
            End Try


            ' The sales view is reloaded without the location and type split before the date and
            ' the count routines run.
            strVta = "SELECT * FROM vwVta "
            Cargar_Vta()
            Obtener_fecha()
            Cuantifica_Vta()


        Else
            bolErrTransf = True
        End If
    End Sub
    ''' <summary>
    ''' Copies the "VA" backups over the working PosB and PLU files in the current folder. Unlike
    ''' Restaura_ventaAnterior it leaves the order file alone and keeps the backups.
    ''' </summary>
    Private Sub Restaura_PosB()
        ChDir(mstrPathIar)
        'Restaurar PosB.000
        Try
            FileCopy("VA" & strPosb, strPosb)
        Catch ex As Exception
        End Try
        'Restaurar PosB.xxx
        Try
            FileCopy("VA" & strPosbxxx, strPosbxxx)
        Catch ex As Exception
        End Try
        'Restaurar Plutocsv
        Try
            FileCopy("VA" & strPluToCsv, strPluToCsv)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each copy goes to the Bak subfolder. A failed copy is ignored, which leaves whatever Bak
    ''' already held for that file.
    ''' </summary>
    Private Sub Respaldar_archivos()
        'Resguardar Order.001 y PosB.000 en carpeta Bak
        Try
            FileCopy(strPathIar & "\" & strOrder1, strPathIar & "\Bak\" & strOrder1)
        Catch ex As Exception
        End Try
        Try
            FileCopy(strPathIar & "\" & strPosb, strPathIar & "\Bak\" & strPosb)
        Catch ex As Exception
        End Try
        Try
            FileCopy(strPathIar & "\" & strPosbxxx, strPathIar & "\Bak\" & strPosbxxx)
        Catch ex As Exception
        End Try
        Try
            FileCopy(strPathIar & "\" & strPluToCsv, strPathIar & "\Bak\" & strPluToCsv)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors Respaldar_archivos in reverse. A file missing from Bak leaves the working copy
    ''' unchanged.
    ''' </summary>
    Private Sub Restaurar_archivos()
        'Restaurar Order.001 y PosB.000 desde carpeta Bak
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
    ''' Dir$ returns an empty string when the archive is absent from modPathVenta. In that case
    ''' Traer_archivos is called; otherwise only bolErrTransf is cleared.
    ''' </summary>
    Private Sub ProcesoTraer_archivos()
        'Borra archivos del directorio de instalación
        Borrar_archivos()
        'Copiar archivos de carpeta de Venta al directorio de instalación
        If Dir$(modPathVenta + "\" + strBKmmddaaaa) = "" Then
            Traer_archivos()
        Else
            bolErrTransf = False
        End If
    End Sub
    ''' <summary>
    ''' Checks four files in order and stops at the first missing one, returning False with an error
    ''' message. strMensaje keeps the success text only when all four exist.
    ''' </summary>
    Private Function Valida_archivosTransf() As Boolean
        Valida_archivosTransf = True
        strMensaje = "Archivos transferidos correctamente..."
        ChDir(mstrPathIar)
        If Dir$(strOrder1) = "" Then
            'Hubo error en transferencia
            strMensaje = "Error al transferir archivos..."
            Valida_archivosTransf = False
            Exit Function
        End If
        If Dir$(strPosb) = "" Then
            'Hubo error en transferencia
            strMensaje = "Error al transferir archivos..."
            Valida_archivosTransf = False
            Exit Function
        End If
        If Dir$(strPosbxxx) = "" Then
            'Hubo error en transferencia
            strMensaje = "Error al transferir archivos..."
            Valida_archivosTransf = False
            Exit Function
        End If
        If Dir$(strPluToCsv) = "" Then
            'Hubo error en transferencia
            strMensaje = "Error al transferir archivo..."
            Valida_archivosTransf = False
            Exit Function
        End If


    End Function
    ''' <summary>
    ''' Same check as Valida_archivosTransf, but only three files are required; the PLU export file
    ''' is not tested.
    ''' </summary>
    Private Function Valida_archivosTrfIar() As Boolean
        Valida_archivosTrfIar = True
        strMensaje = "Archivos instalados correctamente..."
        ChDir(mstrPathIar)
        If Dir$(strOrder1) = "" Then
            'Hubo error en transferencia
            strMensaje = "Error al instalar venta..."
            Valida_archivosTrfIar = False
            Exit Function
        End If
        If Dir$(strPosb) = "" Then
            'Hubo error en transferencia
            strMensaje = "Error al instalar venta..."
            Valida_archivosTrfIar = False
            Exit Function
        End If
        If Dir$(strPosbxxx) = "" Then
            'Hubo error en transferencia
            strMensaje = "Error al instalar venta..."
            Valida_archivosTrfIar = False
            Exit Function
        End If


    End Function
    ''' <summary>
    ''' Restores the four "VA" copies made by Respalda_ventaAnterior, then deletes them, so one
    ''' backup can be restored only once.
    ''' </summary>
    Private Sub Restaura_ventaAnterior()
        ChDir(mstrPathIar)
        'Restaurar PosB.000
        Try
            FileCopy("VA" & strPosb, strPosb)
        Catch ex As Exception
        End Try
        'Restaurar PosB.xxx
        Try
            FileCopy("VA" & strPosbxxx, strPosbxxx)
        Catch ex As Exception
        End Try
        'Restaurar Order.001
        Try
            FileCopy("VA" & strOrder1, strOrder1)
        Catch ex As Exception
        End Try
        'Restaurar Plutocsv
        Try
            FileCopy("VA" & strPluToCsv, strPluToCsv)
        Catch ex As Exception
        End Try
        Borra_archivosVentaAnterior()

    End Sub
    Private Sub Borra_archivosVentaAnterior()


        'Borra respaldos de la venta anterior
        ChDir(mstrPathIar)
        'Borra PosB.000
        Try
            Kill("VA" & strPosb)
        Catch ex As Exception
        End Try
        'Borra PosB.xxx
        Try
            Kill("VA" & strPosbxxx)
        Catch ex As Exception
        End Try
        Try
            Kill("VA" & strOrder1)
        Catch ex As Exception
        End Try
        'Borra Plutocsv
        Try
            Kill("VA" & strPluToCsv)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' ChDir sets the process-wide current folder, and the relative names passed to Kill depend on
    ''' it; the unpacked archive is removed here too.
    ''' </summary>
    Private Sub Borrar_archivos()


        'Borrar archivos instalados
        ChDir(mstrPathIar)
        'Borra PosB.000
        Try
            Kill(strPosb)
        Catch ex As Exception
        End Try
        'Borra PosB.xxx
        Try
            Kill(strPosbxxx)
        Catch ex As Exception
        End Try
        Try
            Kill(strOrder1)
        Catch ex As Exception
        End Try
        'Borra Plutocsv
        Try
            Kill(strPluToCsv)
        Catch ex As Exception
        End Try
        'Borra BKmmddaaaa
        Try
            Kill(strBKmmddaaaa)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Counts the lines of the order file with file number 1. On a read error the count stops at
    ''' the lines read so far, and the file is still closed.
    ''' </summary>
    Private Sub Calcula_registros()
        intReg = 0
        Try
            FileOpen(1, mstrPathIar & "\" & strOrder1, OpenMode.Input)

            Do While Not EOF(1)
                strLinea = LineInput(1)
                intReg = intReg + 1
            Loop
        Catch ex As Exception

        Finally
            FileClose(1)
        End Try

        intMax = intReg
    End Sub
    ''' <summary>
    ''' With Step 1, each PerformStep call moves the bar one unit, so intMax calls fill it; extra
    ''' calls stop at Maximum.
    ''' </summary>
    Private Sub Parametros_ProgressBar()
        PBar1.Visible = True
        PBar1.Minimum = 0
        PBar1.Maximum = intMax
        PBar1.Value = 0
        PBar1.Step = 1

    End Sub

    ''' <summary>
    ''' Copies the four working files to "VA"-prefixed names in the same folder, the counterpart of
    ''' Restaura_ventaAnterior.
    ''' </summary>
    Private Sub Respalda_ventaAnterior()

        ChDir(mstrPathIar)
        'Respaldar PosB.000 ->VAPosB.xxx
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
    ''' Only intMensaje 1 shows a prompt, and the caller reads the Yes or No answer from Respuesta;
    ''' any other value does nothing.
    ''' </summary>
    Private Sub Exhibe_mensaje()
        Select Case intMensaje
            Case 1
                Respuesta = MessageBox.Show("Esta fecha de venta ya fué registrada." & vbCr & _
                        "Desea volver a calcular la póliza?.", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
        End Select

    End Sub
    ''' <summary>
    ''' Runs the statement in strDatos once on a fresh connection. The error text comes from the Err
    ''' object rather than the caught exception.
    ''' </summary>
    Private Sub Actualiza_datos()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub
    Private Sub Rango_Fecha()

        ' Starts from the whole of modAno; the branch below narrows the range when modAno is the
        ' current year.
        dtpFecha.MinDate = New Date(modAno, 1, 1)
        dtpFecha.MaxDate = New Date(modAno, 12, 31)
        ' For the current year, the latest day that can be picked is yesterday, or January 1 when
        ' today is January 1. Other years allow the whole year.
        If Val(modAno) = Val(Today.Year.ToString) Then
            dtpFecha.MinDate = New Date(modAno, 1, 1)
            dtpFecha.MaxDate = If(Today.DayOfYear > 1, Today.Date.AddDays(-1), dtpFecha.MinDate)
        Else
            dtpFecha.MinDate = New Date(modAno, 1, 1)
            dtpFecha.MaxDate = New Date(modAno, 12, 31)
        End If

    End Sub
    ''' <summary>
    ''' Blank or whitespace-only input becomes the bare SQL NULL literal. Otherwise quotes are
    ''' doubled and the trimmed text is wrapped in quotes, so "a'b " becomes 'a''b'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            PreparaStr = "NULL"
        Else
            strValor = Replace(strValor, "'", "''")
            PreparaStr = "'" & strValor.Trim & "'"
        End If
    End Function

End Class
End Namespace
