' Turns sales into ingredient quantities stored in OpeCua, one row per key made of position,
' ingredient code and warehouse. Cuantifica_Receta takes the sale row at intR, loads its recipe
' lines from vwCdx and adds each line's quantity to that key. For a line whose code starts with
' "4", it also loads a yield factor from OpeBas and expands that item's own lines through
' Cuantifica_Basico. Each write first calls Leer_InsumoCuant to get the stored quantity and then
' updates or inserts. The methods pass data only through shared form fields, so each caller must
' set keys and amounts before calling. The remaining routines clear OpeCua, save the sale date and
' type counters, and read account, vwVnc and per-type totals.
Imports System.Data.SqlClient
Imports System.Data
Imports System.Math
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

Namespace JalnoLor
Partial Public Class frmIar_AltInsVtaPdv

    Inherits System.Windows.Forms.Form

    Private Sub Grabar_Upc()    'Graba Insumos colocados en Cuenta Unitario 
        strCve = strTPos & strNumPlu
        strClave = strTPos & strNumPlu
        ' Leer_TabRef runs before the branch, and the branch depends on bolExisteIar as it stands
        ' after that call.
        Leer_TabRef()
        strClaveAlm = strNumAlm
        If bolExisteIar Then    'Se trata de un InsC
            ' Mid from position 2 drops the first character of strCveIns, so "X123" gives "123"
            ' for strNumPlu.
            strNumPlu = Mid(strCveIns, 2)
            strCve = strTPos & strNumPlu
            Try
                ' The OpeCua key includes the whole strCveIns, with its first character. Only
                ' strNumPlu drops that character.
                strCveInsC = strTPos & strCveIns & strClaveAlm
                strClavePos = strTPos
                strClaveIns = strCveIns
                strClaveLoc = strLocal
                strClaveAlm = strNumAlm
                decCanIns = decSubPlu
                decUnitIns = decPco
                Leer_InsumoCuant()
                If bolExisteIns Then
                    ' The sold quantity decSubPlu is added to any stored quantity. The amount is
                    ' then decPco times the new total, so with 3 stored, 2 sold and a price of 10
                    ' the row ends at 5 and 50.
                    decCanIns = decCanA + decCanIns
                    decUnitIns = decUnitIns * decCanIns
                    Modifica_InsumoCuant()
                Else
                    decCanIns = decCanIns
                    decUnitIns = decUnitIns * decCanIns
                    Alta_InsumoCuant()
                End If
            Catch exc As Exception
#If Not Debug Then
                ' Release builds show the error when mMet is 0 and log it through Grabar_ErrLog
                ' when it is 1. Any other mMet value, and every Debug build, drops the exception
                ' silently. Every catch below follows this rule.
                Select Case mMet
                    Case 0
                        MessageBox.Show(exc.Message.ToString)
                    Case 1
                        strMsgLog = exc.Message.ToString
                        Grabar_ErrLog()
                End Select
#End If
            End Try
        End If  'Inserta UPCs(InsC)
    End Sub

    Private Sub Alta_InsumoCuant()  'Inserta UPCs (InsC)
        Try
            ' Both values are cut to four decimals before they are turned into text for the SQL.
            ' For example, 0.333333 is stored as 0.3333.
            decCanIns = Round(decCanIns, 4)
            decUnitIns = Round(decUnitIns, 4)
        Catch
        End Try

        Try
            ' The VALUES list is positional, so OpeCua's columns must be in this order: key,
            ' position, ingredient, local, warehouse, quantity, amount. Leer_InsumoCuant depends
            ' on this when it reads the quantity as column 5.
            strInsC = "INSERT INTO OpeCua VALUES (" & PreparaStr(strCveInsC) & "," & PreparaStr(strClavePos) & "," & PreparaStr(strClaveIns) & "," & PreparaStr(strClaveLoc) & "," & PreparaStr(strClaveAlm) & "," & PreparaStr(CStr(decCanIns)) & "," & PreparaStr(CStr(decUnitIns)) & ")"
            dapInsC.InsertCommand = New SqlCommand(strInsC, cnnBDOpe)
            ' The statement goes to Actualiza_datos2 through strDatos. The adapter command set on
            ' the line above is not run here.
            strDatos = strInsC
            Actualiza_datos2()
        Catch exc As Exception
#If Not Debug Then
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
#End If
        Finally
            dapInsC.Dispose()
        End Try
    End Sub

    Private Sub Modifica_InsumoCuant()
        Try
            ' Rounds the same way as Alta_InsumoCuant, so updated rows keep the same precision as
            ' inserted rows.
            decCanIns = Round(decCanIns, 4)
            decUnitIns = Round(decUnitIns, 4)
        Catch
        End Try

        Try
            ' Both the quantity and the amount are overwritten with totals that the caller has
            ' already built from decCanA. Nothing is added in SQL.
            strInsC = "UPDATE OpeCua SET OpeCua_Can = " & PreparaStr(CStr(decCanIns)) & " ,OpeCua_Imp = " & PreparaStr(CStr(decUnitIns)) & " WHERE OpeCua_Cve = " & PreparaStr(strCveInsC)
            dapInsC.UpdateCommand = New SqlCommand(strInsC, cnnBDOpe)
            strDatos = strInsC
            Actualiza_datos2()
        Catch exc As Exception
#If Not Debug Then
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
#End If
        Finally
            dapInsC.Dispose()
        End Try
    End Sub

    Private Sub Borrar_CuantVta()   'Borra cuantificados previos
        Try
            ' With no WHERE clause, every OpeCua row is removed. Without this, Leer_InsumoCuant
            ' would find rows from an earlier run, and the update path would keep adding to them.
            strCua = "DELETE FROM OpeCua "
            dapCua.InsertCommand = New SqlCommand(strCua, cnnBDOpe)
            strDatos = strCua
            Actualiza_datos()
        Catch exc As Exception
#If Not Debug Then
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
#End If
        Finally
            dapCua.Dispose()
        End Try
    End Sub

    Private Sub Cuantifica_Receta()
        'Cuantifica Platillos con receta
        Try
            ' intR must already point at the sale row in tabVta.
            dr1 = dasVta.Tables("tabVta").Rows(intR)
            Try
                ' The recipe key in vwCdx is the PLU with "5" in front. A basic item's key is its
                ' own code, which starts with "4".
                strClaveRec = "5" & dr1!aPlu
                strClavePos = dr1!aPos
                strClaveLoc = dr1!aLoc
                strClaveAlm = dr1!aAlm
                decCanRec = dr1!aCan
                strSta = dr1!aSta
                ' Only sale rows whose aSta is "0" are quantified. Other rows are skipped without
                ' being reported.
                If strSta = "0" Then
                    Carga_Receta()      'Crea tabla del platillo
                    If datInsRec.Rows.Count <> 0 Then     'Verifica que el platillo tenga insumos
                        ' The view comes from DefaultView with no filter or sort, so its count
                        ' equals the table's row count and indexes match.
                        For intK = 0 To davInsRec.Count - 1
                            dr2 = dasInsRec.Tables("tabInsRec").Rows(intK)  'Lee línea de la tabla
                            ' Each recipe line has its own Try. A bad line is reported and the
                            ' loop goes on to the next line.
                            Try
                                strClaveIns = dr2!aIns
                                If Mid(strClaveIns, 1, 1) = "4" Then        'Verifica si es un Básico
                                    strClaveBas = strClaveIns
                                    decCanBas = dr2!aVol
                                    Try
                                        ' A missing waste percentage fails the cast and becomes 0.
                                        ' This value stays in decPorDsp while Cuantifica_Basico
                                        ' runs, so the basic item's own lines use the waste of the
                                        ' recipe line that called them.
                                        decPorDsp = dr2!aPde
                                    Catch
                                        decPorDsp = 0
                                    End Try
                                    Leer_Bas()                  'Carga Tabla de Bas
                                    Cuantifica_Basico()         'Cuantifica a nivel Insumo los Basicos
                                Else
                                    decCanIns = dr2!aVol
                                    decUnitIns = dr2!aPan       '*** Insumo es el último que se sube ***
                                    ' A missing waste percentage on a direct line also counts as
                                    ' 0, so the line is still quantified.
                                    decPorDsp = If(IsDBNull(dr2!aPde), 0D, CDec(dr2!aPde))
                                    ' Recipe quantities go to the sale row's position and
                                    ' warehouse, not to the values Grabar_Upc uses.
                                    strCveInsC = strClavePos & strClaveIns & strClaveAlm
                                    Leer_InsumoCuant()          'Verifica si están cuantificadas previamente
                                    If bolExisteIns Then        'Existen registros previos de la clave del insumo
                                        ' Example: 2 plates, 0.15 per plate and 10% waste give 2 ×
                                        ' 0.15 × 1.1 = 0.33. With 0.5 already stored the total is
                                        ' 0.83, and at a price of 40 the amount becomes 33.2.
                                        decCanIns = decCanA + (decCanRec * decCanIns * (1 + (decPorDsp / 100)))
                                        decUnitIns = decUnitIns * decCanIns
                                        Modifica_InsumoCuant()                  'Write: Actualiza insumos en la tabla
                                    Else        'No existe el registro
                                        decCanIns = decCanRec * decCanIns * (1 + (decPorDsp / 100))
                                        ' The amount is the line's price times the quantity just
                                        ' computed, so in the example with no stored row it is 40
                                        ' × 0.33 = 13.2.
                                        decUnitIns = decUnitIns * decCanIns
                                        Alta_InsumoCuant()                  'Write: Inserta insumos en la tabla
                                    End If
                                End If
                            Catch exc As Exception
#If Not Debug Then
                                Select Case mMet
                                    Case 0
                                        MessageBox.Show(exc.Message.ToString)
                                    Case 1
                                        strMsgLog = exc.Message.ToString
                                        Grabar_ErrLog()
                                End Select
#End If
                            End Try
                        Next
                    End If
                End If
            Catch exc As Exception
#If Not Debug Then
                Select Case mMet
                    Case 0
                        MessageBox.Show(exc.Message.ToString)
                    Case 1
                        strMsgLog = exc.Message.ToString
                        Grabar_ErrLog()
                End Select
#End If
            End Try
        Catch exc As Exception
#If Not Debug Then
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
#End If
        End Try
    End Sub

    Private Sub Carga_Receta()  'Lee la tabla asociada al platillo (Receta)
        Try
            ' Fill opens and closes cnnBDOpeInsRec itself, so this connection does not have to be
            ' open beforehand.
            strInsRec = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveRec)
            dapInsRec.SelectCommand = New SqlCommand(strInsRec, cnnBDOpeInsRec)
            dasInsRec = New DataSet
            dapInsRec.SelectCommand.CommandTimeout = mTimeOut
            dapInsRec.Fill(dasInsRec, "tabInsRec")
            ' datInsRec and davInsRec are the fields that Cuantifica_Receta reads after this
            ' returns.
            datInsRec = dasInsRec.Tables("tabInsRec")
            If Not dasInsRec Is Nothing Then
                davInsRec = New DataView
                davInsRec = dasInsRec.Tables("tabInsRec").DefaultView
            End If
        Catch exc As Exception
#If Not Debug Then
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
#End If
        Finally
            dapInsRec.Dispose()
            dasInsRec.Dispose()
        End Try
    End Sub

    Private Sub Leer_Bas()  'Obtiene Factor de rendimiento del Básico
        ' The factor starts at 1 and stays 1 when no OpeBas row matches or when column 9 is null
        ' or not a decimal. Quantities are then not scaled.
        decFar = 1          'Default, 1:1
        Try
            strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = " & PreparaStr(strClaveBas)
            cmdBas = New SqlCommand(strBas, cnnBDOpeBas)
            dapBas.SelectCommand = New SqlCommand(strBas, cnnBDOpeBas)
            ' ExecuteReader needs cnnBDOpeBas to be open already. The reader is closed in Finally
            ' so the connection can run its next command.
            darBas = cmdBas.ExecuteReader()     'Pasa Lineas de la tabla a la Memoria del Cliente Td Btu
            If darBas.HasRows Then
                If darBas.Read Then
                    Try
                        decFar = darBas.GetDecimal(9)
                    Catch
                        decFar = 1  'Default de Factor de rendimiento
                    End Try
                End If
            End If
        Catch exc As Exception
#If Not Debug Then
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
#End If
        Finally
            cmdBas.Dispose()
            dapBas.Dispose()
            If darBas IsNot Nothing Then darBas.Close()
        End Try
    End Sub

    Private Sub Cuantifica_Basico() 'Cuantifica Insumos de cada Basicos
        ' Uses strClaveBas, decCanBas, decPorDsp and decFar as Cuantifica_Receta and Leer_Bas left
        ' them. Those calls must come first.
        Carga_Basico()      'Crea tabla del Basico
        If datInsBas.Rows.Count <> 0 Then
            ' intKB is separate from intK because this loop runs inside Cuantifica_Receta's loop.
            ' Sharing one counter would move the outer loop's position.
            For intKB = 0 To davInsBas.Count - 1
                dr4 = dasInsBas.Tables("tabInsBas").Rows(intKB)  'Lee linea de la tabla
                Try
                    strClaveIns = dr4!aIns
                    decCanIns = dr4!aVol
                    ' Each line of the basic item uses its own unit price, but the waste
                    ' percentage comes from the calling recipe line.
                    decUnitIns = dr4!aPan       '*** Insumo es el último que se sube ***
                    strCveInsC = strClavePos & strClaveIns & strClaveAlm
                    Leer_InsumoCuant()          'Verifica si están cuantificadas previamente
                    If bolExisteIns Then        'Existen registros previos de la clave del insumo
                        ' A zero yield factor adds nothing instead of dividing by it. This keeps
                        ' any quantity already accumulated for the key.
                        If decFar = 0 Then
                            decCanIns = decCanA
                        Else
                            ' Example: 2 plates × 0.5 of the basic × 0.2 per unit × 1.0 waste ÷ a
                            ' factor of 4 gives 0.05, which is added to decCanA.
                            decCanIns = decCanA + (decCanRec * decCanBas * decCanIns * (1 + (decPorDsp / 100)) * (1 / decFar))
                        End If
                        decUnitIns = decUnitIns * decCanIns
                        Modifica_InsumoCuant()                  'Write: Actualiza insumos en la tabla
                    Else        'No existe el registro
                        If decFar = 0 Then
                            ' A new key with a zero factor is still inserted, with quantity 0 and
                            ' amount 0.
                            decCanIns = 0
                        Else
                            decCanIns = decCanRec * decCanBas * decCanIns * (1 + (decPorDsp / 100)) * (1 / decFar)
                        End If
                        decUnitIns = decUnitIns * decCanIns
                        Alta_InsumoCuant()                      'Write: Inserta insumos en la tabla
                    End If
                Catch exc As Exception
#If Not Debug Then
                    Select Case mMet
                        Case 0
                            MessageBox.Show(exc.Message.ToString)
                        Case 1
                            strMsgLog = exc.Message.ToString
                            Grabar_ErrLog()
                    End Select
#End If
                End Try
            Next
        End If
    End Sub

    Private Sub Leer_InsumoCuant()  'Lee si un insumo ya cuantificado en una Pos-Alm-Operación
        Try
            ' Both flags are reset first, so a failed query reads as "no stored row" instead of
            ' keeping values from the previous key.
            decCanA = 0
            bolExisteIns = False
            strInsC = "SELECT * FROM OpeCua  WHERE OpeCua_Cve = " & PreparaStr(strCveInsC)
            cmdInsC = New SqlCommand(strInsC, cnnBDOpeInsC)
            dapInsC.SelectCommand = New SqlCommand(strInsC, cnnBDOpeInsC)
            ' cnnBDOpeInsC must be open before this call.
            darInsC = cmdInsC.ExecuteReader()     'Pasa Lineas de la tabla a la Memoria del Cliente Td Btu
            If darInsC.HasRows Then
                If darInsC.Read Then
                    Try
                        ' Column 5 is the quantity, matching the order used by Alta_InsumoCuant.
                        decCanA = darInsC.GetDecimal(5)
                    Catch
                        decCanA = 0
                    End Try
                End If
                ' The row counts as existing even when its quantity is null and decCanA is left at
                ' 0. The caller then takes the update path.
                bolExisteIns = True
            End If
        Catch exc As Exception
#If Not Debug Then
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
#End If
        Finally
            cmdInsC.Dispose()
            dapInsC.Dispose()
            If darInsC IsNot Nothing Then darInsC.Close()
        End Try
    End Sub

    Private Sub Carga_Basico()  'Lee la tabla asociada al Bas
        Try
            ' Same view as Carga_Receta, but looked up by the basic item's key. The results go
            ' into their own DataSet so the recipe rows still being looped over are not replaced.
            strInsBas = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveBas)
            dapInsBas.SelectCommand = New SqlCommand(strInsBas, cnnBDOpeInsBas)
            dasInsBas = New DataSet
            dapInsBas.SelectCommand.CommandTimeout = mTimeOut
            dapInsBas.Fill(dasInsBas, "tabInsBas")
            datInsBas = dasInsBas.Tables("tabInsBas")
            If Not dasInsBas Is Nothing Then
                davInsBas = New DataView
                davInsBas = dasInsBas.Tables("tabInsBas").DefaultView
            End If
        Catch exc As Exception
#If Not Debug Then
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
#End If
        Finally
            dapInsBas.Dispose()
            dasInsBas.Dispose()
        End Try
    End Sub

    Private Sub Grabar_FechaVenta() 'Graba la fecha de las ventas en la tabla OpePrm
        Try
            ' The sale date strFechag and the local number shown in lblNumLoc are written to the
            ' single OpePrm row whose key is strClavePrm.
            strPrm = "UPDATE OpePrm SET OpePrm_FecVta = " & PreparaStr(strFechag) & " ,OpePrm_UltNumSuc = " & PreparaStr(lblNumLoc.Text) & " WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            dapOpe.UpdateCommand = New SqlCommand(strPrm, cnnBDOpe)
            strDatos = strPrm
            Actualiza_datos()
            ' The beep only sounds when Actualiza_datos returns without throwing.
            Beep()
        Catch exc As Exception
#If Not Debug Then
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
#End If
        Finally
            dapOpe.Dispose()
        End Try
    End Sub

    Private Sub Leer_Cuenta()   'Lee parámetros de la Cuenta
        ' The three totals are cleared first, so an account with no row reads as zero amount, zero
        ' tip and zero tax.
        decImp = 0  'Importe de la Cuenta
        decCor = 0  'Propina de la Cuenta
        decIvaCta = 0
        Try
            strCta = "SELECT * FROM OpeCta WHERE OpeCta_Cve = " & PreparaStr(strCveCta)
            cmdCta = New SqlCommand(strCta, cnnBDOpeCta)
            dapCta.SelectCommand = New SqlCommand(strPrm, cnnBDOpeCta)
            darCta = cmdCta.ExecuteReader()     'Pasa Lineas de la tabla a la Memoria del Cliente Td Btu
            If darCta.HasRows Then        'Garantiza que haya al menos una línea a leer
                If darCta.Read Then
                    Try
                        ' Columns 2, 3 and 4 are amount, tip and tax. Each has its own Try, so one
                        ' null column does not clear the others.
                        decImp = darCta.GetDecimal(2)
                    Catch
                        decImp = 0  'Default de Importe, Cta Sin Efecto
                    End Try
                    Try
                        decCor = darCta.GetDecimal(3)
                    Catch
                        decCor = 0  'Default de Propina, Cta Sin Propina
                    End Try
                    Try
                        decIvaCta = darCta.GetDecimal(4)
                    Catch
                        decIvaCta = 0  'Default de Iva, Cta Sin Iva
                    End Try
                End If
            End If
        Catch exc As Exception
#If Not Debug Then
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
#End If
        Finally
            cmdCta.Dispose()
            dapCta.Dispose()
            If darCta IsNot Nothing Then darCta.Close()
        End Try
    End Sub

    Private Sub Grabar_Tipos()
        ' intMnuTip must hold at least five entries. Entry i is written to the OpeTip row whose
        ' key is the text of i, "0" through "4".
        For intI = 0 To 4
            ' Each type has its own Try, so a failed update is reported and the remaining types
            ' are still written.
            Try
                strTip = "UPDATE OpeTip SET OpeTip_Plu = " & PreparaStr(CStr(intMnuTip(intI))) & " WHERE OpeTip_Cve = " & PreparaStr(intI.ToString.Trim)
                dapTip.UpdateCommand = New SqlCommand(strTip, cnnBDOpe)
                strDatos = strTip
                Actualiza_datos()
            Catch exc As Exception
#If Not Debug Then
                Select Case mMet
                    Case 0
                        MessageBox.Show(exc.Message.ToString)
                    Case 1
                        strMsgLog = exc.Message.ToString
                        Grabar_ErrLog()
                End Select
#End If
            Finally
                dapTip.Dispose()
            End Try
        Next
    End Sub

    Private Sub Leer_Vnc()  'Lee el Venecia
        Try
            'Limpiar dataset antes de "Fill"
            dasVnc.Clear()
            ' Unlike the reader routines, this one opens and closes its own connection with
            ' modstrcnnBDOpe.
            cnnBDOpeVnc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeVnc.Open()
            strVnc = "SELECT * FROM vwVnc"
            dapVnc.SelectCommand = New SqlCommand(strVnc, cnnBDOpeVnc)
            dasVnc = New DataSet
            dapVnc.SelectCommand.CommandTimeout = mTimeOut
            ' The whole view is loaded into tabVnc. datVnc and davVnc are the fields callers read.
            dapVnc.Fill(dasVnc, "tabVnc")
            datVnc = dasVnc.Tables("tabVnc")
            If Not dasVnc Is Nothing Then
                davVnc = New DataView
                davVnc = dasVnc.Tables("tabVnc").DefaultView
            End If
        Catch exc As Exception
#If Not Debug Then
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
#End If
        Finally
            dapVnc.Dispose()
            dasVnc.Dispose()
            cnnBDOpeVnc.Close()
            cnnBDOpeVnc.Dispose()
        End Try
    End Sub

    Private Sub Leer_decTotPlu()    'Valor del Platillo
        Try
            ' The row is found by local and by strTip. strTip here is the shared field, which
            ' Grabar_Tipos also overwrites with SQL text.
            strPlu = "SELECT * FROM vwVtaLocTip WHERE aLoc = " & PreparaStr(strLocal) & " AND aTip = " & PreparaStr(strTip)
            cmdPlu = New SqlCommand(strPlu, cnnBDOpePlu)
            dapPlu.SelectCommand = New SqlCommand(strPrm, cnnBDOpePlu)
            darPlu = cmdPlu.ExecuteReader()     'Pasa Lineas de la tabla a la Memoria del Cliente Td Btu
            ' decTotPlu is not reset before the query, so when no row matches it keeps the value
            ' it already had.
            If darPlu.HasRows Then              'Garantiza que haya al menos una línea a leer
                If darPlu.Read Then
                    Try
                        ' Column 4 is read as an Int32 and widened to Decimal. A null or
                        ' non-integer value becomes 0.
                        decTotPlu = CDec(darPlu.GetInt32(4))
                    Catch
                        decTotPlu = 0
                    End Try
                End If
            End If
        Catch exc As Exception
#If Not Debug Then
            Select Case mMet
                Case 0
                    MessageBox.Show(exc.Message.ToString)
                Case 1
                    strMsgLog = exc.Message.ToString
                    Grabar_ErrLog()
            End Select
#End If
        Finally
            cmdPlu.Dispose()
            dapPlu.Dispose()
            If darPlu IsNot Nothing Then darPlu.Close()
        End Try
    End Sub

End Class

End Namespace
