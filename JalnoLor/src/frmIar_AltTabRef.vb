Imports System.Data.SqlClient

Namespace JalnoLor
Partial Public Class frmIar_AltTabRef
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtPlu As System.Windows.Forms.TextBox
    Friend WithEvents txtPos As System.Windows.Forms.TextBox
    Friend WithEvents txtAlm As System.Windows.Forms.TextBox

#Region " Declaraciones "
    ''' <summary>
    ''' cnnBDOpe is shared by several methods: the catalog loaders and Grabar_plu open it, and
    ''' Actualiza_datos2 runs commands on it while it is open. Actualiza_datos opens and closes it
    ''' on its own, so it must not run while another method holds it open. Each use ends with Close
    ''' and Dispose, which is why the connection string is assigned again before every Open.
    ''' </summary>
    Dim cnnBDOpe As New SqlConnection
    Dim cnnBDOpeLoc As New SqlConnection
    Dim dapPos As New SqlDataAdapter
    Dim dapLoc As New SqlDataAdapter
    Dim cmdLoc As New SqlCommand
    Dim darLoc As SqlDataReader
    Dim strLoc As String
    Dim strPlus As String
    Dim strIar As String
    Dim davCdx As New DataView
    Dim dapOpe As New SqlDataAdapter
    Dim darOpe As SqlDataReader
    Dim cmdOpe As New SqlCommand
    Dim strOpe As String
    Dim strDatos As String
    Dim Respuesta
    Dim strCvePlu As String
    Dim intI As Integer
    ''' <summary>
    ''' File name shared by Crear_AscB, Calcular_registrosAscB and both file-based catalog loaders.
    ''' It is always joined to mstrPathIar, or to strPathPos for the copy source.
    ''' </summary>
    Dim strPluToCsv As String = "PLUtoCSV.csv"
    Dim strLinea, strNumPlu, strNomPlu As String
    Dim strNcoPlu As String
    Dim decPr1Plu, decPr2Plu, decPr3Plu As Decimal
    Dim intReg, intMax As Integer
    Dim strFiltro As String
    Dim strTip As String
    ''' <summary>
    ''' Passed through PreparaStr it becomes the bare SQL word NULL, which fills the last column of
    ''' OpePlu2 rows.
    ''' </summary>
    Dim strVacio As String = ""
    ''' <summary>
    ''' Key of the single OpePrm row read by Leer_LocAsignada.
    ''' </summary>
    Dim strClavePrm As String = "0001"
    Dim strNumSuc As String
    Dim strNomSuc As String
    Dim strPrm As String
    Dim datFecVta As DateTime
    Dim claExhibeLogo As New claseExhibeLogo
    Dim cnnBDOpeCdx As New SqlConnection
    Dim dapCdx As New SqlDataAdapter
    Dim dasCdx As New DataSet
    Dim strCdx As String
    Dim cnnBDOpePos As New SqlConnection
    Dim dasPos As New DataSet
    Dim cnnBDOpePlus As New SqlConnection
    Dim dapPlus As New SqlDataAdapter
    Dim dasPlus As New DataSet
    Dim cnnBDOpeIar As New SqlConnection
    Dim dapIar As New SqlDataAdapter
    Dim dasIar As New DataSet
    Dim cnnBDOpeRec As New SqlConnection
    Dim dapRec As New SqlDataAdapter
    Dim dasRec As New DataSet
    Dim cmdRec As New SqlCommand
    Dim darRec As SqlDataReader
    Dim davRec As New DataView
    Dim strRec As String
    Dim strClaveRec As String
    Dim intRec As Integer
    Dim bolExisteRec As Boolean
    Dim cnnBDPdv As New SqlConnection
    Dim cmdDatos As New SqlCommand
    Dim cmdBus As New SqlCommand
    Dim darBus As SqlDataReader
    Dim strBus As String
    Dim bolExistePos As Boolean
    Dim bolExistePlu As Boolean
    Dim bolExisteAlm As Boolean
    Dim strSta As String
    Dim strMod As String
    ''' <summary>
    ''' Drive of the current directory plus \POS: a current directory of D:\Apps\Iar gives D:\POS.
    ''' It is evaluated once, when the form is created.
    ''' </summary>
    Dim strPathPos As String = Mid(CurDir(), 1, 2) & "\POS"
    Dim strFue As String
    Dim strDes As String
    Dim proLoc As New Process
#End Region

    Private Sub Crear_Catalogo_Plus_Completo()
        ' Creación del catálogo de plus de acuerdo al archivo plus.csv generado con Macro Excel PlusToCsv.xls
        '                CATÁLOGO     DE    PLUS
        'Cve    Clave            Nombre               Tip
        '                Precios                    
        '00001 PLU-Nuevo                         .00     .00        0
        '        1 tecla 0 Sp1    

        Try
            ' Alta_OpePlu2 runs its INSERT through Actualiza_datos2, which needs this connection
            ' already open.
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            ' File number 3 is also used by Crear_Catalogo_plus, which closes it in its Finally
            ' before calling this method, so the number is free again here.
            FileOpen(3, mstrPathIar & "\" & strPluToCsv, OpenMode.Input)

            intI = 0
            Do While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                If intI > 1 Then
                    ' Unlike Crear_Catalogo_plus, the key is trimmed here, so a plu padded with
                    ' spaces is stored without them.
                    strNumPlu = Mid(strLinea, 1, 5).Trim()
                    strNcoPlu = Mid(strLinea, 7, 12).Trim() '12                    
                    strNcoPlu = EliminaComillas(strNcoPlu)
                    strNomPlu = Mid(strLinea, 20, 24).Trim() '24                  
                    strNomPlu = EliminaComillas(strNomPlu)
                    ' Prices in the file are in cents: Val(" 001250") is 1250, and divided by 100
                    ' it gives 12.50. Val stops at the first non-numeric character and returns 0
                    ' for blank text.
                    decPr1Plu = CDec(Val(Mid(strLinea, 45, 7))) / 100 '7
                    decPr2Plu = CDec(Val(Mid(strLinea, 53, 7))) / 100 '7
                    decPr3Plu = CDec(Val(Mid(strLinea, 82, 7))) / 100 '7
                    ' EliminaComillas turns a blank name into the text NULL, so this test drops
                    ' lines with no name. Every other line with a positive key goes to OpePlu2,
                    ' without the extra filters of Crear_Catalogo_plus.
                    If Val(strNumPlu) > 0 AndAlso strNomPlu.Trim <> "NULL" Then
                        Alta_OpePlu2()
                    End If
                End If
            Loop

        Catch Exc As Exception
            ' Any error stops reading the rest of the file; rows inserted before it stay in the
            ' table.
            MessageBox.Show(Exc.Message)
        Finally
            ' Runs after an error too, so neither the file nor the connection stays open when
            ' reading stops partway.
            FileClose(3)
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    Private Sub Alta_OpePlu()
        '35
        Try
            ' No column list is given, so the values must follow OpePlu's own column order.
            ' PreparaStr quotes every value, prices included (12.5 becomes '12.5'), and turns a
            ' blank value into NULL. strTip must already be set by the caller.
            strOpe = "INSERT INTO OpePlu VALUES (" & PreparaStr(strNumPlu) & "," & PreparaStr(strNomPlu) & "," & PreparaStr(strNcoPlu) & "," & PreparaStr(CStr(decPr1Plu)) & "," & PreparaStr(CStr(decPr2Plu)) & "," & PreparaStr(CStr(decPr3Plu)) & "," & PreparaStr(strTip) & ")"
            dapOpe.InsertCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            ' Errors from the INSERT are shown by Actualiza_datos2 and not passed back, so the
            ' caller's loop continues with the next line.
            Actualiza_datos2()
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        Finally
            dapOpe.Dispose()
        End Try
    End Sub

    Private Sub Alta_OpePlu2()
        Try
            ' Same shape as Alta_OpePlu but writes into OpePlu2, with NULL in place of the type.
            strOpe = "INSERT INTO OpePlu2 VALUES (" & PreparaStr(strNumPlu) & "," & PreparaStr(strNomPlu) & "," & PreparaStr(strNcoPlu) & "," & PreparaStr(CStr(decPr1Plu)) & "," & PreparaStr(CStr(decPr2Plu)) & "," & PreparaStr(CStr(decPr3Plu)) & "," & PreparaStr(strVacio) & ")"
            dapOpe.InsertCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datos2()
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        Finally
            dapOpe.Dispose()
        End Try
    End Sub

    Private Sub Calcular_registrosAscB()
        ' Makes the interface folder the current directory. Crear_AscB relies on this too when it
        ' starts the export program by file name.
        ChDir(mstrPathIar)
        intReg = 0

        ' Counts every line, header included. Crear_Catalogo_plus steps the progress bar once per
        ' line read, so the bar ends exactly at its maximum. A missing file leaves the count at 0.
        Try
            FileOpen(1, mstrPathIar & "\" & strPluToCsv, OpenMode.Input)
            Do While Not EOF(1)
                strLinea = LineInput(1)
                intReg = intReg + 1
            Loop
        Catch Exc As Exception
        Finally
            FileClose(1)
        End Try
        ' intMax keeps whatever count was reached, even after an error.
        intMax = intReg
    End Sub

    Private Sub chkBorTabRef_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBorTabRef.CheckedChanged
        ' The check box switches the delete button between whole-table mode and single-record
        ' mode. BorrarToolStripButton_Click reads the same box to decide which delete to run.
        If chkBorTabRef.Checked Then
            BorrarToolStripButton.Enabled = True
            BorrarToolStripButton.ToolTipText = "Borrar toda la tabla de referencia"

        Else
            BorrarToolStripButton.Enabled = False
            BorrarToolStripButton.ToolTipText = "Borrar"
        End If
    End Sub

    Private Sub Leer_LocAsignada()
        '36
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            ' Only the first row found is used.
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader()

            ' HasRows AndAlso Read: when there is no row, nothing below runs and the module values
            ' keep what they had.
            If darOpe.HasRows AndAlso darOpe.Read() Then
                '(119) LocNum
                Try
                    ' Each field sits in its own Try, so a NULL or non-string column (GetString
                    ' throws on either) gets its default without skipping the fields after it.
                    mstrLoc = darOpe.GetString(119).Trim() : Catch Exc As Exception : mstrLoc = "000"
                End Try
                ' modNumLoc and the label get the same value, so later filters on lblNumLoc start
                ' from the assigned location.
                modNumLoc = mstrLoc
                lblNumLoc.Text = mstrLoc
                '(120) LocNom
                Try
                    modNomLoc = darOpe.GetString(120).Trim() : Catch Exc As Exception : modNomLoc = ""
                End Try
                lblNombreLoc.Text = modNomLoc
                '(71) PrmUrl
                Try
                    modPathUrl = darOpe.GetString(71).Trim() : Catch Exc As Exception : modPathUrl = ""
                End Try
                lblUrl.Text = modPathUrl
                '(69) VecSup  
                Try
                    modVecSup = darOpe.GetString(69).Trim() : Catch Exc As Exception : modVecSup = "00000000"
                End Try
                '(4) PrmIvi
                Try
                    modIvi = darOpe.GetString(4).Trim() : Catch Exc As Exception : modIvi = "0"
                End Try
                ' The branch-level copies modIvaSuc and modDecIvaSuc take the values just read.
                ' They are set before Leer_Loca can replace modIvi and modIva with a chosen
                ' location's values.
                modIvaSuc = modIvi
                '(3) PrmIva
                Try : modIva = darOpe.GetDecimal(3) : Catch Exc As Exception : modIva = 0 : End Try
                modDecIvaSuc = modIva
                '(68) PrmFch
                Try
                    datFecVta = darOpe.GetDateTime(68)
                Catch Exc As Exception
                    datFecVta = Today.Date
                End Try
                '(122) LocSuc
                Try : strNumSuc = darOpe.GetString(122).Trim() : Catch Exc As Exception : strNumSuc = "" : End Try
            End If

        Catch Exc As Exception
            ' Errors from opening or querying are shown and leave the labels unchanged.
            MessageBox.Show(Exc.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The command and reader are released even when the query fails, and the reader is
            ' closed before the connection.
            If cmdOpe IsNot Nothing Then cmdOpe.Dispose()
            dapOpe.Dispose()
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    Private Sub btnLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoc.Click
        Cursor.Current = Cursors.WaitCursor
        ' The dialog is expected to leave its choice in modNumLoc, modNomLoc and modUrl. An empty
        ' modNumLoc keeps the labels as they were.
        Dim frmIar_ConsultarLoc As New frmIar_ConsultarLoc
        frmIar_ConsultarLoc.ShowDialog()
        If modNumLoc <> "" Then
            lblNumLoc.Text = modNumLoc
            lblNombreLoc.Text = modNomLoc
            lblUrl.Text = modUrl
        End If
        '5
        Leer_Loca() 'Carga modNumLoc, modNomLoc

        ' Filters the grid to the chosen location directly. Unlike Procesa_grid, it adds no
        ' terminal, plu or warehouse terms, and it does not recount lblTot.
        strFiltro = "(aNumSuc = " & PreparaStr(lblNumLoc.Text) & ")"
        davCdx.RowFilter = strFiltro
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Leer_Loca()
        Try
            ''51
            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()
            ' Looks up by the label text, so it reads whichever location the dialog or
            ' Leer_LocAsignada left there.
            strLoc = "SELECT * FROM OpeSuc " &
                         "WHERE OpeSuc_Cve = " & PreparaStr(lblNumLoc.Text)
            ''52
            cmdLoc = New SqlCommand(strLoc, cnnBDOpeLoc)
            ''53
            dapLoc.SelectCommand = New SqlCommand(strLoc, cnnBDOpeLoc)

            ''54
            darLoc = cmdLoc.ExecuteReader()

            If darLoc.HasRows AndAlso darLoc.Read() Then 'Localiza esa tienda
                ''55
                modNumLoc = lblNumLoc.Text
                '(1) LocNom
                Try : modNomLoc = darLoc.GetString(1).Trim() : Catch Exc As Exception : modNomLoc = "" : End Try
                '(2) LocUrl
                Try : modUrl = darLoc.GetString(2).Trim() : Catch Exc As Exception : modUrl = "" : End Try
                ' modPathUrl takes the same value as modUrl, so both hold the chosen location's
                ' value.
                modPathUrl = modUrl
                '(3) LocVec  
                Try : modVecSup = darLoc.GetString(3).Trim() : Catch Exc As Exception : modVecSup = StrDup(8, "0") : End Try
                '(5) LocIvi
                Try
                    modIvi = darLoc.GetString(5).Trim() : Catch Exc As Exception : modIvi = "0"
                End Try
                '(6) LocIva decimal(9,2)
                Try : modIva = darLoc.GetDecimal(6) : Catch Exc As Exception : modIva = 0 : End Try
            End If
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString)
        Finally
            If cmdLoc IsNot Nothing Then cmdLoc.Dispose()
            dapLoc.Dispose()
            If darLoc IsNot Nothing Then darLoc.Close()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()
        End Try
    End Sub

    Private Sub Leer_Suc()
        ' Cleared first, so a missing or failing lookup leaves the label blank rather than showing
        ' an earlier name.
        strNomSuc = ""
        Try
            ''51
            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()
            ' strNumSuc comes from OpePrm through Leer_LocAsignada, which must run first. When it
            ' is blank, PreparaStr yields "= NULL", which matches no row.
            strLoc = "SELECT * FROM OpeSuc " & "WHERE OpeSuc_Cve = " & PreparaStr(strNumSuc)
            ''52
            cmdLoc = New SqlCommand(strLoc, cnnBDOpeLoc)
            ''53
            dapLoc.SelectCommand = New SqlCommand(strLoc, cnnBDOpeLoc)
            ''54
            darLoc = cmdLoc.ExecuteReader()

            If darLoc.HasRows AndAlso darLoc.Read() Then 'Localiza esa tienda
                '(1) LocNom
                Try : strNomSuc = darLoc.GetString(1).Trim() : Catch Exc As Exception : strNomSuc = "" : End Try
            End If
        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString)
        Finally
            If cmdLoc IsNot Nothing Then cmdLoc.Dispose()
            dapLoc.Dispose()
            If darLoc IsNot Nothing Then darLoc.Close()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()
        End Try
    End Sub


    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        ' Reloads the grid from the database, then clears the entry fields. Clearing them fires
        ' TextChanged, which reapplies the filter.
        Exhibe_Cdx()
        Proceso_cancelar()
        txtPos.Focus()
    End Sub

    Private Sub GuardarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GuardarToolStripButton.Click
        ' lblUltNum holds the branch read from OpePrm at load. When it differs from the chosen
        ' location, the user must confirm, and the default button is No.
        If lblNumLoc.Text <> lblUltNum.Text Then ' Verificar que tienda de veras quiere agregar Alojamiento
            Beep()
            Respuesta = MessageBox.Show("Las localizaciones no coinciden. " & Chr(13) &
                                        lblNumLoc.Text & " Localización solicitada. " & Chr(13) &
                                        lblUltNum.Text & " Ultima Base de Datos instalada. " & Chr(13) &
                                        "Verifique que sea la base de Datos solicitada. " & Chr(13) & Chr(13) &
                                        "Confirmar crear tabla...", "Confirmar!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
            ' MessageBox.Show returns a DialogResult whose No has the same underlying value as
            ' MsgBoxResult.No, so the comparison holds.
            If Respuesta = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        Try
            strCvePlu = txtPlu.Text.Trim()

            ' The length of txtPlu picks the scope. One, two or three characters select every
            ' five-character plu of that super, category or subcategory; for example "12" loads
            ' every plu with aCat = '12'. Five characters save a single plu. Any other length
            ' saves nothing but still reaches the log below.
            Select Case Len(txtPlu.Text)

                Case 1
                    ' PreparaStr(5) gives '5', a quoted text that is compared with aLen.
                    strPlus = "SELECT * FROM vwPlu WHERE aSup = " & PreparaStr(txtPlu.Text.Trim()) & " AND aLen = " & PreparaStr(5)
                    ' Cargar_plus must fill davPlus before Grabar_Plus walks it.
                    Cargar_plus()
                    Grabar_Plus()
                    Proceso_cancelar()
                    Beep()

                Case 2
                    strPlus = "SELECT * FROM vwPlu WHERE aCat = " & PreparaStr(txtPlu.Text.Trim()) & " AND aLen = " & PreparaStr(5)
                    Cargar_plus()
                    Grabar_Plus()
                    Proceso_cancelar()
                    Beep()

                Case 3
                    strPlus = "SELECT * FROM vwPlu WHERE aSub = " & PreparaStr(txtPlu.Text.Trim()) & " AND aLen = " & PreparaStr(5)
                    Cargar_plus()
                    Grabar_Plus()
                    ' Unlike cases 1 and 2, the entry fields are not cleared here.
                    Beep()

                Case 5
                    ' Grabar_plu reads strCvePlu, which was set above from the trimmed box.
                    Grabar_plu()
                    Proceso_cancelar()

            End Select
            ' In cases 1, 2 and 5, Proceso_cancelar has already emptied txtPos, txtPlu and txtAlm,
            ' so in those cases the activity text carries only the location number.
            strTipo = "A"
            strActividad = "Alta: Tabla de Referencia, " & txtPos.Text & " " & txtPlu.Text & " " & txtAlm.Text & " " & lblNumLoc.Text
            Registra_seguridad()
            ' Reloads the grid so the saved rows show.
            Exhibe_Cdx()
            txtPos.Focus()

        Catch Exc As Exception
            MessageBox.Show(Exc.Message.ToString)
        End Try

    End Sub

    Private Sub ExhibeToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExhibeToolStripButton.Click
        Try
            ' Only clears the fields; the grid is narrowed again by filtering, not reloaded.
            Proceso_cancelar()
            txtPos.Focus()
        Catch Exc As Exception
        End Try
    End Sub

    Private Sub BorrarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorrarToolStripButton.Click

        If chkBorTabRef.Checked Then
            Respuesta = MessageBox.Show("Este proceso borrará toda la tabla de referencia de " & Chr(13) & Chr(13) &
                                        "Loc: " & lblNumLoc.Text & " " & lblNombreLoc.Text.Trim() & Chr(13) &
                                        "Confirmar...", "Confirmar!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)

            If Respuesta = MsgBoxResult.Yes Then

                Try
                    ' When the character at position 89 of modVecFac is "1", the delete is limited
                    ' to the location in lblNumLoc. Otherwise the whole table is emptied with
                    ' TRUNCATE.
                    If Mid(modVecFac, 89, 1) = "1" Then
                        strIar = "DELETE FROM OpeIar WHERE OpeIar_NumSuc = " & PreparaStr(lblNumLoc.Text)
                    Else
                        strIar = "TRUNCATE TABLE OpeIar"
                    End If

                    dapPos.DeleteCommand = New SqlCommand(strDatos, cnnBDOpe)
                    strDatos = strIar
                    ' Actualiza_datos runs strDatos on its own connection and shows its own
                    ' errors, so the lines below still run and the log is written.
                    Actualiza_datos()
                    Exhibe_Cdx()
                    Proceso_cancelar()
                    strTipo = "B"
                    If Mid(modVecFac, 89, 1) = "1" Then
                        strActividad = "Baja: Fué borrada la tabla de referencia Loc " & lblNumLoc.Text & " " & lblNombreLoc.Text.Trim()
                    Else
                        strActividad = "Baja: Fué borrada toda la tabla de referencia "
                    End If
                    Registra_seguridad()
                    Beep()
                Catch Exc As Exception
                    MessageBox.Show(Exc.Message.ToString)
                Finally
                    dapPos.Dispose()
                End Try
            End If
        Else

            Try

                ' Same length rule as saving. One, two and three characters delete by super,
                ' category or subcategory, always narrowed to the terminal and warehouse typed.
                ' Five characters delete one key. Other lengths leave strIar as it was.
                Select Case Len(txtPlu.Text)

                    Case 1
                        If Mid(modVecFac, 89, 1) = "1" Then
                            strIar = "DELETE OpeIar WHERE OpeIar_Sup = " & PreparaStr(txtPlu.Text.Trim()) & " AND OpeIar_Pos = " & PreparaStr(txtPos.Text.Trim()) & " AND OpeIar_Alm = " & PreparaStr(txtAlm.Text.Trim()) & " AND OpeIar_NumSuc = " & PreparaStr(lblNumLoc.Text)
                        Else
                            strIar = "DELETE OpeIar WHERE OpeIar_Sup = " & PreparaStr(txtPlu.Text.Trim()) & " AND OpeIar_Pos = " & PreparaStr(txtPos.Text.Trim()) & " AND OpeIar_Alm = " & PreparaStr(txtAlm.Text.Trim())
                        End If

                    Case 2
                        If Mid(modVecFac, 89, 1) = "1" Then
                            strIar = "DELETE OpeIar WHERE OpeIar_Cat = " & PreparaStr(txtPlu.Text.Trim()) & " AND OpeIar_Pos = " & PreparaStr(txtPos.Text.Trim()) & " AND OpeIar_Alm = " & PreparaStr(txtAlm.Text.Trim()) & " AND OpeIar_NumSuc = " & PreparaStr(lblNumLoc.Text)
                        Else
                            strIar = "DELETE OpeIar WHERE OpeIar_Cat = " & PreparaStr(txtPlu.Text.Trim()) & " AND OpeIar_Pos = " & PreparaStr(txtPos.Text.Trim()) & " AND OpeIar_Alm = " & PreparaStr(txtAlm.Text.Trim())
                        End If

                    Case 3
                        If Mid(modVecFac, 89, 1) = "1" Then
                            strIar = "DELETE OpeIar WHERE OpeIar_Sub = " & PreparaStr(txtPlu.Text.Trim()) & " AND OpeIar_Pos = " & PreparaStr(txtPos.Text.Trim()) & " AND OpeIar_Alm = " & PreparaStr(txtAlm.Text.Trim()) & " AND OpeIar_NumSuc = " & PreparaStr(lblNumLoc.Text)
                        Else
                            strIar = "DELETE OpeIar WHERE OpeIar_Sub = " & PreparaStr(txtPlu.Text.Trim()) & " AND OpeIar_Pos = " & PreparaStr(txtPos.Text.Trim()) & " AND OpeIar_Alm = " & PreparaStr(txtAlm.Text.Trim())
                        End If

                    Case 5
                        If Mid(modVecFac, 89, 1) = "1" Then
                            ' The key is terminal plus plu, the same form Grabar_Iar builds:
                            ' terminal "01" and plu "12345" give '0112345'.
                            strIar = "DELETE OpeIar WHERE OpeIar_Cve = " & PreparaStr(txtPos.Text.Trim() & txtPlu.Text.Trim()) & " AND OpeIar_NumSuc = " & PreparaStr(lblNumLoc.Text)
                        Else
                            strIar = "DELETE OpeIar WHERE OpeIar_Cve = " & PreparaStr(txtPos.Text.Trim() & txtPlu.Text.Trim())
                        End If

                End Select
                ' Proceso_borrar asks for confirmation. The grid reload and the log below run
                ' whether or not the user agreed.
                Proceso_borrar()
                Exhibe_Cdx()
                Proceso_cancelar()
                strTipo = "B"
                strActividad = "Baja: Tabla de Referencia, " & txtPos.Text & " " & txtPlu.Text & " " & txtAlm.Text & " " & lblNumLoc.Text
                Registra_seguridad()
                txtPos.Focus()

            Catch Exc As Exception
                MessageBox.Show(Exc.Message.Trim)
            End Try
        End If

    End Sub

    Private Sub ImprimirToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimirToolStripButton1.Click
        Cursor.Current = Cursors.WaitCursor

        ' The report form takes its inputs from these module variables. modDataView is the grid's
        ' own view, so the report shows the rows as currently filtered.
        modRep = 1
        modFiltros = "Registrados   LOC: " & lblNumLoc.Text & " " & lblNombreLoc.Text.Trim()
        modDataView = davCdx

        Dim frmIar_ImpReportes As New frmIar_ImpReportes
        frmIar_ImpReportes.ShowDialog()

        strTipo = "R"
        strActividad = "Reporte: Tabla de referencia."
        Registra_seguridad()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub VerificarPluRecetaToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerificarPluRecetaToolStripButton2.Click
        Cursor.Current = Cursors.WaitCursor

        ' Carga_Recetas fills davRec, and Verifica_Plus then checks each plu against OpeRec
        ' directly.
        Carga_Recetas()
        Verifica_Plus()

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub frmIar_AltTabRef_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The logo class must load its image before clase_imgLogo is read.
        claExhibeLogo.clase_ExhibeLogo()
        PicLogo.Image = claExhibeLogo.clase_imgLogo
        ' Clears keys that the lookup dialogs may have left from an earlier use.
        modClavePos = ""
        modClavePlu = ""
        modClaveAlm = ""
        strNumSuc = ""
        strNomSuc = ""
        datFecVta = Today

        ' Must run before Leer_Suc, which needs strNumSuc, and before Exhibe_Cdx, whose grid
        ' filter reads lblNumLoc.
        Leer_LocAsignada()
        ' Solo con la posición 89 de modVecFac en "1" se elige localización y se lee la sucursal.
        If Mid(modVecFac, 89, 1) = "1" Then
            btnLoc.Enabled = True
            Leer_Suc()
        Else
            btnLoc.Enabled = False
        End If
        ' Shows the branch from OpePrm. GuardarToolStripButton_Click later compares lblUltNum with
        ' lblNumLoc.
        lblUltNum.Text = strNumSuc
        lblUltNom.Text = strNomSuc
        lblUltfec.Text = datFecVta.ToShortDateString

        ' Loads the grid, then clears the fields. Clearing them triggers Procesa_grid, which
        ' applies the location filter.
        Exhibe_Cdx()
        Proceso_cancelar()

        Dim cls_ResizeForm As New claseResizeForm
        cls_ResizeForm.ResizeForm(Me, mWidht, mHeight)
        ' ResizeGrid works on the grid held in mGrd, so mGrd is set first.
        mGrd = grdCdx
        cls_ResizeForm.ResizeGrid()
        CenterToScreen()
    End Sub

    Private Sub txtPos_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPos.TextChanged
        ' The lookup runs only once the terminal key reaches full length; shorter text only
        ' filters the grid. A found key moves focus to the plu box, while a missing one marks the
        ' box and keeps focus there.
        If Len(txtPos.Text) = txtPos.MaxLength Then
            Leer_Pos()
            If bolExistePos Then
                ErrorProv.SetError(txtPos, "")
                txtPlu.Focus()
            Else
                ErrorProv.SetError(txtPos, "No existe terminal pos")
                txtPos.Focus()
            End If
        End If
        ' Procesa_grid runs on every change, so the grid narrows as each character is typed.
        Procesa_grid()
    End Sub

    Private Sub txtPlu_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPlu.TextChanged
        Procesa_grid()
    End Sub

    Private Sub txtAlm_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlm.TextChanged
        ' Like the terminal box, the warehouse is validated only at full length, and focus stays
        ' in the box either way.
        If Len(txtAlm.Text) = txtAlm.MaxLength Then
            Leer_Alm()
            If bolExisteAlm Then
                ErrorProv.SetError(txtAlm, "")
            Else
                ErrorProv.SetError(txtAlm, "No existe el almacen")
            End If
            txtAlm.Focus()
        End If
        Procesa_grid()
    End Sub

    Private Sub Proceso_plu()
        ' Leer_Plu fills lblPlu and bolExistePlu; a found plu moves focus on to the warehouse box.
        Leer_Plu()
        If bolExistePlu Then
            ErrorProv.SetError(txtPlu, "")
            txtAlm.Focus()
        Else
            ErrorProv.SetError(txtPlu, "No existe plu")
            txtPlu.Focus()
        End If
    End Sub

    Private Sub Proceso_cancelar()
        ' Clearing the three boxes fires their TextChanged handlers, each of which reapplies the
        ' filter. With all three empty, only the location filter remains.
        txtPos.Text = ""
        lblPos.Text = ""
        txtPlu.Text = ""
        lblPlu.Text = ""
        txtAlm.Text = ""
        lblAlm.Text = ""
        chkSta.Checked = False
        ErrorProv.SetError(txtPos, "")
        ErrorProv.SetError(txtPlu, "")
        ErrorProv.SetError(txtAlm, "")
        txtPos.Focus()
    End Sub

    Private Sub Proceso_borrar()
        ' The caller must build strIar before this runs. Answering No leaves the table untouched.
        Respuesta = MessageBox.Show("Desea borrar el registro?", "Aviso!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
        If Respuesta = MsgBoxResult.Yes Then
            strDatos = strIar
            Actualiza_datos()
            Beep()
        End If
    End Sub

    Private Sub Procesa_grid()
        ' Builds a DataView RowFilter, with PreparaStr trimming and quoting each value. With
        ' location "003" in location mode, terminal "01" and plu "12", it gives (aNumSuc = '003')
        ' AND (aPos = '01') AND (aPlu LIKE '12*'), which keeps every plu beginning with 12.
        strFiltro = ""
        If Mid(modVecFac, 89, 1) = "1" Then
            strFiltro = "(aNumSuc = " & PreparaStr(lblNumLoc.Text) & ")"
        End If
        If txtPos.Text <> "" Then
            strFiltro = strFiltro & IIf(strFiltro = "", "", " AND ") & "(aPos = " & PreparaStr(txtPos.Text) & ")"
        End If
        If txtPlu.Text <> "" Then
            strFiltro = strFiltro & IIf(strFiltro = "", "", " AND ") & "(aPlu LIKE " & PreparaStr(txtPlu.Text & "*") & ")"
        End If
        If txtAlm.Text <> "" Then
            strFiltro = strFiltro & IIf(strFiltro = "", "", " AND ") & "(aAlm LIKE " & PreparaStr(txtAlm.Text & "*") & ")"
        End If
        davCdx.RowFilter = strFiltro
        ' lblTot counts the rows left after filtering.
        lblTot.Text = davCdx.Count.ToString
    End Sub

    Private Sub Exhibe_Cdx()
        Try
            ' The query reads all of vwIar. Location limits are applied afterwards by the filter,
            ' not in SQL.
            dasCdx.Clear()
            cnnBDOpeCdx.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdx.Open()
            ' Exhibe en forma Pos-Plu
            strCdx = "SELECT * FROM vwIar ORDER BY aPos, aPlu"
            dapCdx.SelectCommand = New SqlCommand(strCdx, cnnBDOpeCdx)
            ' A new DataSet replaces the old one, so the grid is bound to a fresh view each time.
            ' Any filter on the old view is lost until Procesa_grid runs below.
            dasCdx = New DataSet
            ' "tabCdx" es el MappingName de DataGridTableStyle1.
            dapCdx.Fill(dasCdx, "tabCdx")
            davCdx = dasCdx.Tables("tabCdx").DefaultView
            grdCdx.DataSource = davCdx
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapCdx.Dispose()
            dasCdx.Dispose()
            cnnBDOpeCdx.Close()
            cnnBDOpeCdx.Dispose()
        End Try
        ' Runs even after a load error, reapplying the filter to whatever view is bound.
        Procesa_grid()
    End Sub

    ''' <summary>
    ''' Runs strBus with @Cve = strClave; when a row is found its column strCol goes to lblDes.
    ''' </summary>
    Private Function Leer_Clave(ByVal strClave As String, ByVal lblDes As Label, ByVal strCol As String) As Boolean
        ' False is returned both when there is no row and on any error. When no row is found, the
        ' label keeps its old text.
        Leer_Clave = False
        Try
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()
            cmdBus = New SqlCommand(strBus, cnnBDOpeIar)
            ' The key is sent as a parameter, so it needs no quoting. strBus must contain @Cve and
            ' must be set by the caller, as Leer_Pos, Leer_Plu and Leer_Alm do.
            cmdBus.Parameters.AddWithValue("@Cve", strClave.Trim)
            darBus = cmdBus.ExecuteReader()
            If darBus.Read() Then
                ' A missing column leaves the label as it is, but the key still counts as found.
                Try : lblDes.Text = darBus(strCol).ToString.Trim : Catch exc As Exception : End Try
                Leer_Clave = True
            End If
            darBus.Close()
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdBus.Dispose()
            cnnBDOpeIar.Close()
            cnnBDOpeIar.Dispose()
        End Try
    End Function

    Private Sub Leer_Pos()
        ' Each of the three lookups sets strBus just before the call, because Leer_Clave reads
        ' that shared field.
        strBus = "SELECT * FROM OpePos WHERE OpePos_Cve = @Cve"
        bolExistePos = Leer_Clave(txtPos.Text, lblPos, "OpePos_Des")
    End Sub

    Private Sub Leer_Plu()
        strBus = "SELECT * FROM vwPlu WHERE aPlu = @Cve"
        bolExistePlu = Leer_Clave(txtPlu.Text, lblPlu, "aNom")
    End Sub

    Private Sub Leer_Alm()
        strBus = "SELECT * FROM OpeAlm WHERE OpeAlm_Clave = @Cve"
        bolExisteAlm = Leer_Clave(txtAlm.Text, lblAlm, "OpeAlm_Desc")
    End Sub

    ''' <summary>
    ''' Saves the plus that Cargar_plus left in davPlus (a super, category or subcategory).
    ''' </summary>
    Private Sub Grabar_Plus()
        ' intI is a form field that other loops also use. Grabar_plu and the methods it calls do
        ' not touch it, so this loop's count is not disturbed.
        For intI = 0 To davPlus.Count - 1
            strCvePlu = davPlus.Item(intI)("aPlu").ToString.Trim
            Grabar_plu()
            ' Leer_Alm inside Grabar_plu sets bolExisteAlm. A missing warehouse therefore stops
            ' the loop after the first message instead of repeating it for every plu.
            If Not bolExisteAlm Then Exit For
        Next
    End Sub

    ''' <summary>
    ''' Saves strCvePlu with the warehouse in txtAlm for terminal txtPos, or for every terminal
    ''' with chkTodPos. A key already saved is replaced (a change).
    ''' </summary>
    Private Sub Grabar_plu()
        ' The warehouse is checked first, and nothing is written when it is missing.
        Leer_Alm()
        If Not bolExisteAlm Then
            Beep()
            MessageBox.Show("No existe el almacen " & txtAlm.Text, "Status", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' chkSta decides whether every row written in this call gets status "1" or "0".
        If chkSta.Checked Then
            strSta = "1"
        Else
            strSta = "0"
        End If
        If chkTodPos.Checked Then
            ' Loads every terminal from vwPos before the connection below opens; Cargar_Pos uses
            ' its own connection.
            Cargar_Pos()
        End If
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            ' Kept open across all Grabar_Iar calls, which run through Actualiza_datos2 and need
            ' it open.
            cnnBDOpe.Open()
            If chkTodPos.Checked Then
                For Each drPos As DataRowView In davPos
                    Grabar_Iar(drPos("aCve").ToString.Trim)
                Next
            Else
                Grabar_Iar(txtPos.Text.Trim)
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    Private Sub Grabar_Iar(ByVal strPos As String)
        ' The key is the terminal followed by the plu: "01" and "12345" give "0112345".
        Dim strCve As String = strPos & strCvePlu
        If Mid(modVecFac, 89, 1) = "1" Then
            strDatos = "DELETE FROM OpeIar WHERE OpeIar_Cve = @Cve AND OpeIar_NumSuc = @NumSuc"
        Else
            strDatos = "DELETE FROM OpeIar WHERE OpeIar_Cve = @Cve"
        End If
        ' Deleting the key first makes the INSERT below replace any existing row. In location
        ' mode, only that location's row is removed.
        Actualiza_datos2(New SqlParameter("@Cve", strCve), New SqlParameter("@NumSuc", lblNumLoc.Text))
        ' Sup, Cat y Sub son los primeros 1, 2 y 3 caracteres del plu.
        strDatos = "INSERT INTO OpeIar (OpeIar_Cve, OpeIar_Pos, OpeIar_Plu, OpeIar_Alm, OpeIar_Sup, OpeIar_Cat, OpeIar_Sub, OpeIar_Sta, OpeIar_NumSuc) " & _
                   "VALUES (@Cve, @Pos, @Plu, @Alm, @Sup, @Cat, @Sub, @Sta, @NumSuc)"
        ' Mid takes the first 1, 2 and 3 characters of the plu, so plu 12345 gives 1, 12 and 123.
        Actualiza_datos2(New SqlParameter("@Cve", strCve), New SqlParameter("@Pos", strPos), _
                         New SqlParameter("@Plu", strCvePlu), New SqlParameter("@Alm", txtAlm.Text.Trim), _
                         New SqlParameter("@Sup", Mid(strCvePlu, 1, 1)), New SqlParameter("@Cat", Mid(strCvePlu, 1, 2)), _
                         New SqlParameter("@Sub", Mid(strCvePlu, 1, 3)), New SqlParameter("@Sta", strSta), _
                         New SqlParameter("@NumSuc", lblNumLoc.Text))
    End Sub

    Private Sub Cargar_Pos()
        Try
            dasPos.Clear()
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            cnnBDOpePos.Open()
            ' Loads all terminals, unfiltered; Grabar_plu writes one row per terminal listed.
            dapPos.SelectCommand = New SqlCommand("SELECT * FROM vwPos ", cnnBDOpePos)
            dasPos = New DataSet
            dapPos.Fill(dasPos, "tabPos")
            davPos = dasPos.Tables("tabPos").DefaultView
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPos.Dispose()
            dasPos.Dispose()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads into davPlus the rows strPlus asks for.
    ''' </summary>
    Private Sub Cargar_plus()
        Try
            dasPlus.Clear()
            cnnBDOpePlus.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlus.Open()
            ' The caller sets strPlus. The result replaces davPlus, which Grabar_Plus and
            ' Verifica_Plus then read.
            dapPlus.SelectCommand = New SqlCommand(strPlus, cnnBDOpePlus)
            dasPlus = New DataSet
            dapPlus.Fill(dasPlus, "tabPlus")
            davPlus = dasPlus.Tables("tabPlus").DefaultView
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapPlus.Dispose()
            dasPlus.Dispose()
            cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()
        End Try
    End Sub

    Private Sub Cargar_TabRef()
        Try
            dasIar.Clear()
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()
            ' Fills davIar with the whole reference table: the same source as the grid, but with
            ' no ordering or filter.
            strIar = "SELECT * FROM vwIar "
            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpeIar)
            dasIar = New DataSet
            dapIar.Fill(dasIar, "tabIar")
            davIar = dasIar.Tables("tabIar").DefaultView
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapIar.Dispose()
            dasIar.Dispose()
            cnnBDOpeIar.Close()
            cnnBDOpeIar.Dispose()
        End Try
    End Sub

    Private Sub Carga_Recetas()
        Try
            cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
            cnnBDOpeRec.Open()
            ' Loads every recipe into davRec under the table name tabIns.
            strRec = "SELECT * FROM vwRec "
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)
            dasRec = New DataSet
            dapRec.Fill(dasRec, "tabIns")
            davRec = dasRec.Tables("tabIns").DefaultView
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            dapRec.Dispose()
            dasRec.Dispose()
            cnnBDOpeRec.Close()
            cnnBDOpeRec.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Counts the five-character plus (not 9) that have a recipe, whose key is the plu with a 5
    ''' in front (01234 gives 501234), and reports how many have none.
    ''' </summary>
    Private Sub Verifica_Plus()
        ' Only plus of five characters are loaded.
        strPlus = "SELECT * FROM vwPlu WHERE aLen = " & PreparaStr(5)
        Cargar_plus()
        intRec = 0
        ' One connection serves every Leer_Rec call in the loop below.
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()
        For intI = 0 To davPlus.Count - 1
            strClaveRec = davPlus.Item(intI)("aPlu").ToString.Trim
            ' Keys starting with 9, and keys that are not five long, are skipped, so they are
            ' never counted as having a recipe.
            If Not Mid(strClaveRec, 1, 1) = "9" AndAlso Len(strClaveRec) = 5 Then
                strClaveRec = "5" & strClaveRec
                Leer_Rec()
                If bolExisteRec Then
                    intRec = intRec + 1
                End If
            End If
        Next intI
        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()
        ' The result is all loaded plus minus those with a recipe, so skipped plus count as having
        ' none. For example, 100 plus, of which 10 start with 9 and 80 have a recipe, give 20.
        modPlus = davPlus.Count - intRec
        MessageBox.Show("Plus sin receta: " & modPlus.ToString, "Verificar plus", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub Leer_Rec()
        Try
            bolExisteRec = False
            ' Runs on cnnBDOpeRec, which Verifica_Plus opened. strClaveRec is the plu with its 5
            ' prefix.
            strRec = "SELECT * FROM OpeRec WHERE OpeRec_Cve = @OpeRec_Cve"
            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            cmdRec.Parameters.AddWithValue("@OpeRec_Cve", strClaveRec.Trim)
            darRec = cmdRec.ExecuteReader
            ' HasRows is enough for the check, so no row is read.
            bolExisteRec = darRec.HasRows
            darRec.Close()
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString)
        Finally
            cmdRec.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns "" when BDPdv connects, otherwise the error message.
    ''' </summary>
    Public Function PruebaConexion_BDPdv(Optional ByVal UserName As String = "", _
     Optional ByVal Password As String = "", Optional ByVal DataSource As String = "") _
     As String
        Try
            ' The Finally closes the connection after either Return, so the test leaves nothing
            ' open.
            cnnBDPdv.ConnectionString = modstrcnnBDPdv
            cnnBDPdv.Open()
            Return ""
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "BDPdv", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ex.Message
        Finally
            cnnBDPdv.Close()
            cnnBDPdv.Dispose()
        End Try
    End Function

    Private Sub Borrar_Catalogo_plus()
        ' Each DELETE runs on its own connection through Actualiza_datos. If the first fails, the
        ' error is shown and the second still runs.
        strDatos = "DELETE FROM OpePlu"
        Actualiza_datos()
        strDatos = "DELETE FROM OpePlu2"
        Actualiza_datos()
    End Sub

    ''' <summary>
    ''' The point of sale's program exports its plu catalog to \Pos\PLUtoCSV.csv, which is copied
    ''' to the interface folder.
    ''' </summary>
    Private Sub Crear_AscB()
        ChDir(mstrPathIar)
        Try
            ' Starts the export program by file name from the current directory set above. It runs
            ' hidden, and the code waits for it to finish so the copy below reads a complete file.
            proLoc = New Process
            proLoc.StartInfo.FileName = "SNC_Export.exe"
            proLoc.StartInfo.Arguments = " XXX XXX -S POSB_CSV"
            proLoc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            proLoc.Start()
            proLoc.WaitForExit()
            proLoc.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Try
            ' Copies from strPathPos into the interface folder. Copy errors are ignored, which
            ' leaves whatever file is already in the interface folder to be read.
            strFue = strPathPos & "\" & strPluToCsv
            strDes = mstrPathIar & "\" & strPluToCsv
            FileCopy(strFue, strDes)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fixed columns of the file: plu 1-5, short name 7-18, name 20-43, prices in cents 45-51,
    ''' 53-59 and 82-88. The first line is the header.
    ''' </summary>
    Private Sub Crear_Catalogo_plus()
        ' The line count sets the progress bar maximum before the file is read again.
        Calcular_registrosAscB()
        PBar1.Maximum = intMax
        PBar1.Value = 0
        PBar1.Step = 1
        PBar1.Visible = True
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            FileOpen(3, mstrPathIar & "\" & strPluToCsv, OpenMode.Input)
            intI = 0
            Do While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                PBar1.PerformStep()
                If intI > 1 Then
                    ' The key is not trimmed here. Val still reads it, and the Mid tests at
                    ' positions 2 and 3 check its second and third characters.
                    strNumPlu = Mid(strLinea, 1, 5)
                    strNomPlu = EliminaComillas(Mid(strLinea, 20, 24).Trim)
                    strNcoPlu = EliminaComillas(Mid(strLinea, 7, 12).Trim)
                    decPr1Plu = CDec(Val(Mid(strLinea, 45, 7))) / 100
                    decPr2Plu = CDec(Val(Mid(strLinea, 53, 7))) / 100
                    decPr3Plu = CDec(Val(Mid(strLinea, 82, 7))) / 100
                    ' A line is kept only if its key is positive, the key's second and third
                    ' characters are not 0, the short name does not start with * or &, and the
                    ' name is not blank. Key 10234 is dropped because of its second character;
                    ' 12345 with a name passes.
                    If Val(strNumPlu) > 0 AndAlso Mid(strNumPlu, 2, 1) <> "0" AndAlso Mid(strNumPlu, 3, 1) <> "0" _
                       AndAlso Mid(strNcoPlu, 1, 1) <> "*" AndAlso Mid(strNcoPlu, 1, 1) <> "&" AndAlso strNomPlu.Trim <> "NULL" Then
                        ' El tipo es el carácter de modVecSup en la posición del primer dígito.
                        Try
                            ' Key "31234" takes character 3 of modVecSup. A first character of 0,
                            ' or one that is not a digit, makes Val give 0, and Mid then throws,
                            ' so the type falls back to "1".
                            strTip = Mid(modVecSup, Val(Mid(strNumPlu, 1, 1)), 1)
                        Catch ex As Exception
                            strTip = "1"
                        End Try
                        Alta_OpePlu()
                    End If
                End If
            Loop
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            PBar1.Visible = False
            FileClose(3)
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
        ' After OpePlu is filled, the same file is read again to fill OpePlu2 with every named
        ' plu.
        Crear_Catalogo_Plus_Completo()
    End Sub

    ''' <summary>
    ''' Plu catalog from BDPdv's vwPlu: all go to OpePlu2; to OpePlu only those of five characters
    ''' not starting with 888, 889, 89 or 9 and with aMod "0".
    ''' </summary>
    Private Sub Crear_Catalogo_plusPdv()
        Try
            cnnBDPdv.ConnectionString = modstrcnnBDPdv
            cnnBDPdv.Open()
            ' Reads from the point-of-sale database through its own connection; the insert loop
            ' below uses cnnBDOpe.
            dapPlus.SelectCommand = New SqlCommand("SELECT * FROM vwPlu ORDER BY aCve", cnnBDPdv)
            dasPlus = New DataSet
            dapPlus.Fill(dasPlus, "tabPlu")
            davPlus = dasPlus.Tables("tabPlu").DefaultView
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
        Finally
            dapPlus.Dispose()
            cnnBDPdv.Close()
            cnnBDPdv.Dispose()
        End Try
        ' Opened once for the whole loop, since Alta_OpePlu and Alta_OpePlu2 both write through
        ' Actualiza_datos2.
        cnnBDOpe.ConnectionString = modstrcnnBDOpe
        cnnBDOpe.Open()
        For intI = 0 To davPlus.Count - 1
            strNumPlu = davPlus.Item(intI)("aCve").ToString.Trim
            ' Names are cut to 24 and 12 characters, the widths used by the fixed-column file.
            strNomPlu = EliminaComillas(Mid(davPlus.Item(intI)("aNomL").ToString.Trim, 1, 24))
            strNcoPlu = EliminaComillas(Mid(davPlus.Item(intI)("aNomC").ToString.Trim, 1, 12))
            ' Prices are taken as stored, not divided by 100 as the file loaders do.
            decPr1Plu = Val(davPlus.Item(intI)("aPre1").ToString)
            decPr2Plu = Val(davPlus.Item(intI)("aPre2").ToString)
            decPr3Plu = Val(davPlus.Item(intI)("aPre3").ToString)
            strMod = davPlus.Item(intI)("aMod").ToString.Trim
            If strNumPlu <> "" Then
                Alta_OpePlu2()
            End If
            ' 88912, 88900 and 89123 are refused by their prefixes, and 1234 fails the length
            ' test. 12345 with aMod "0" passes.
            If Len(strNumPlu) = 5 AndAlso Mid(strNumPlu, 1, 3) <> "888" AndAlso Mid(strNumPlu, 1, 3) <> "889" _
               AndAlso Mid(strNumPlu, 1, 2) <> "89" AndAlso Mid(strNumPlu, 1, 1) <> "9" AndAlso strMod = "0" Then
                Try
                    strTip = Mid(modVecSup, Val(Mid(strNumPlu, 1, 1)), 1)
                Catch ex As Exception
                    strTip = "1"
                End Try
                Alta_OpePlu()
            End If
        Next intI
        cnnBDOpe.Close()
        cnnBDOpe.Dispose()
    End Sub

    ''' <summary>
    ''' Runs strDatos on its own connection; an error is shown, not passed on.
    ''' </summary>
    Private Sub Actualiza_datos()
        ' Opens cnnBDOpe itself, so it must not be called while cnnBDOpe is already open
        ' elsewhere; opening an open SqlConnection throws.
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs strDatos with its parameters on cnnBDOpe, which the caller left open.
    ''' </summary>
    Private Sub Actualiza_datos2(ByVal ParamArray parDatos() As SqlParameter)
        Try
            ' Parameters that strDatos does not name are passed along too, which lets Grabar_Iar
            ' hand @NumSuc to both forms of its DELETE.
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.Parameters.AddRange(parDatos)
            cmdDatos.ExecuteNonQuery()
        Catch exc As Exception
            ' Errors are shown, not thrown, so a failed DELETE in Grabar_Iar does not stop the
            ' INSERT that follows it.
            MessageBox.Show(exc.Message)
        Finally
            cmdDatos.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Blank text gives the bare word NULL. Otherwise quotes are doubled and the trimmed value is
    ''' quoted, so it's becomes 'it''s'.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            Return "NULL"
        End If
        strValor = Replace(strValor, "'", "''")
        Return "'" & strValor.Trim & "'"
    End Function

    Private Function EliminaComillas(ByVal strValor As String) As String
        ' Un valor en blanco regresa el texto "NULL".
        If strValor.Trim = "" Then
            Return "NULL"
        End If
        ' Quotes are removed rather than doubled. Combined with PreparaStr, a blank input ends up
        ' stored as the quoted text 'NULL', not as a SQL NULL.
        Return Replace(strValor, "'", "").Trim
    End Function

End Class
End Namespace
