Imports System.Data.SqlClient

Namespace JalnoLor
Partial Public Class frmIar_AltTabRef
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtPlu As System.Windows.Forms.TextBox
    Friend WithEvents txtPos As System.Windows.Forms.TextBox
    Friend WithEvents txtAlm As System.Windows.Forms.TextBox

#Region " Declaraciones "
    Dim cnnBDOpe As SqlConnection
    Dim cnnBDOpeLoc As SqlConnection
    Dim dapPos As SqlDataAdapter
    Dim dapLoc As SqlDataAdapter
    Dim cmdLoc As SqlCommand
    Dim darLoc As SqlDataReader
    Dim strLoc As String
    Dim strPlus As String
    Dim strIar As String
    Dim davCdx As DataView
    Dim dapOpe As SqlDataAdapter
    Dim darOpe As SqlDataReader
    Dim cmdOpe As SqlCommand
    Dim strOpe As String
    Dim strDatos As String
    Dim Respuesta
    Dim strCvePlu As String
    Dim intI As Integer
    Dim strPluToCsv, strLinea, strNumPlu, strNomPlu As String
    Dim strNcoPlu As String
    Dim decPr1Plu, decPr2Plu, decPr3Plu As Decimal
    Dim intReg, intMax As Integer
    Dim strFiltro As String
    Dim strTip As String
    Dim strVacio As String
    Dim strClavePrm As String
    Dim strNumSuc As String
    Dim strNomSuc As String
    Dim strPrm As String
    Dim datFecVta As DateTime
#End Region

    Private Sub Crear_Catalogo_Plus_Completo()
        ' Creación del catálogo de plus de acuerdo al archivo plus.csv generado con Macro Excel PlusToCsv.xls
        '                CATÁLOGO     DE    PLUS
        'Cve    Clave            Nombre               Tip
        '                Precios                    
        '00001 PLU-Nuevo                         .00     .00        0
        '        1 tecla 0 Sp1    

        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            FileOpen(3, mstrPathIar & "\" & strPluToCsv, OpenMode.Input)

            intI = 0
            Do While Not EOF(3)
                strLinea = LineInput(3)
                intI = intI + 1
                If intI > 1 Then
                    strNumPlu = Mid(strLinea, 1, 5).Trim()
                    strNcoPlu = Mid(strLinea, 7, 12).Trim() '12                    
                    strNcoPlu = EliminaComillas(strNcoPlu)
                    strNomPlu = Mid(strLinea, 20, 24).Trim() '24                  
                    strNomPlu = EliminaComillas(strNomPlu)
                    decPr1Plu = CDec(Val(Mid(strLinea, 45, 7))) / 100 '7
                    decPr2Plu = CDec(Val(Mid(strLinea, 53, 7))) / 100 '7
                    decPr3Plu = CDec(Val(Mid(strLinea, 82, 7))) / 100 '7
                    If Val(strNumPlu) > 0 AndAlso strNomPlu.Trim <> "NULL" Then
                        Alta_OpePlu2()
                    End If
                End If
            Loop

        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        Finally
            FileClose(3)
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    Private Sub Alta_OpePlu()
        '35
        Try
            strOpe = "INSERT INTO OpePlu VALUES (" & PreparaStr(strNumPlu) & "," & PreparaStr(strNomPlu) & "," & PreparaStr(strNcoPlu) & "," & PreparaStr(CStr(decPr1Plu)) & "," & PreparaStr(CStr(decPr2Plu)) & "," & PreparaStr(CStr(decPr3Plu)) & "," & PreparaStr(strTip) & ")"
            dapOpe.InsertCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datos2()
        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        Finally
            dapOpe.Dispose()
        End Try
    End Sub

    Private Sub Alta_OpePlu2()
        Try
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
        ChDir(mstrPathIar)
        intReg = 0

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
        intMax = intReg
    End Sub

    Private Sub chkBorTabRef_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBorTabRef.CheckedChanged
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

            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader()

            If darOpe.HasRows AndAlso darOpe.Read() Then
                '(119) LocNum
                Try
                    mstrLoc = darOpe.GetString(119).Trim() : Catch Exc As Exception : mstrLoc = "000"
                End Try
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
            MessageBox.Show(Exc.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    Private Sub btnLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoc.Click
        Cursor.Current = Cursors.WaitCursor
        Dim frmIar_ConsultarLoc As New frmIar_ConsultarLoc
        frmIar_ConsultarLoc.ShowDialog()
        If modNumLoc <> "" Then
            lblNumLoc.Text = modNumLoc
            lblNombreLoc.Text = modNomLoc
            lblUrl.Text = modUrl
        End If
        '5
        Leer_Loca() 'Carga modNumLoc, modNomLoc

        strFiltro = "(aNumSuc = " & PreparaStr(lblNumLoc.Text) & ")"
        davCdx.RowFilter = strFiltro
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Leer_Loca()
        Try
            ''51
            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()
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
            cmdLoc.Dispose()
            dapLoc.Dispose()
            darLoc.Close()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()
        End Try
    End Sub

    Private Sub Leer_Suc()
        strNomSuc = ""
        Try
            ''51
            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()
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
            cmdLoc.Dispose()
            dapLoc.Dispose()
            darLoc.Close()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()
        End Try
    End Sub


    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Exhibe_Cdx()
        Proceso_cancelar()
        txtPos.Focus()
    End Sub

    Private Sub GuardarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GuardarToolStripButton.Click
        If lblNumLoc.Text <> lblUltNum.Text Then ' Verificar que tienda de veras quiere agregar Alojamiento
            Beep()
            Respuesta = MessageBox.Show("Las localizaciones no coinciden. " & Chr(13) &
                                        lblNumLoc.Text & " Localización solicitada. " & Chr(13) &
                                        lblUltNum.Text & " Ultima Base de Datos instalada. " & Chr(13) &
                                        "Verifique que sea la base de Datos solicitada. " & Chr(13) & Chr(13) &
                                        "Confirmar crear tabla...", "Confirmar!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
            If Respuesta = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        Try
            strCvePlu = txtPlu.Text.Trim()

            Select Case Len(txtPlu.Text)

                Case 1
                    strPlus = "SELECT * FROM vwPlu WHERE aSup = " & PreparaStr(txtPlu.Text.Trim()) & " AND aLen = " & PreparaStr(5)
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
                    Beep()

                Case 5
                    Grabar_plu()
                    Proceso_cancelar()

            End Select
            strTipo = "A"
            strActividad = "Alta: Tabla de Referencia, " & txtPos.Text & " " & txtPlu.Text & " " & txtAlm.Text & " " & lblNumLoc.Text
            Registra_seguridad()
            Exhibe_Cdx()
            txtPos.Focus()

        Catch Exc As Exception
        End Try

    End Sub

    Private Sub ExhibeToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExhibeToolStripButton.Click
        Try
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
                    If Mid(modVecFac, 89, 1) = "1" Then
                        strIar = "DELETE FROM OpeIar WHERE OpeIar_NumSuc = " & PreparaStr(lblNumLoc.Text)
                    Else
                        strIar = "TRUNCATE TABLE OpeIar"
                    End If

                    dapPos.DeleteCommand = New SqlCommand(strDatos, cnnBDOpe)
                    strDatos = strIar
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
                            strIar = "DELETE OpeIar WHERE OpeIar_Cve = " & PreparaStr(txtPos.Text.Trim() & txtPlu.Text.Trim()) & " AND OpeIar_NumSuc = " & PreparaStr(lblNumLoc.Text)
                        Else
                            strIar = "DELETE OpeIar WHERE OpeIar_Cve = " & PreparaStr(txtPos.Text.Trim() & txtPlu.Text.Trim())
                        End If

                End Select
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

        Carga_Recetas()
        Verifica_Plus()

        Cursor.Current = Cursors.Default
    End Sub

End Class
End Namespace
