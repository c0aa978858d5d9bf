Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Namespace JalnoLor
Partial Public Class frmIar_AltInsVtaPdv
	Inherits System.Windows.Forms.Form
#Region "Conexion y variables para acceso a datos"

#End Region
	
	Private Sub Actualiza_datos()
		#Region "Abre, ejecuta y cierra"
		
		'se hace uso de un command para ejecutar la instrucción que tiene el strDatos
		'se abre conexion para que este disponible mientras el commando
		'este ejecutandose, al terminar se cierra y se libera
		Try 'inserta el plu
			cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOPe.Open()
			
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe) 'comando que ejecutara la instruccion
            cmdDatos.ExecuteNonQuery() 'ejecuta la instruccion del sql con la conexion
        Catch ex As Exception
            ' With mMet 0 the error is shown in a message box, with 1 it is written to the log,
            ' and with any other value it is ignored.
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
			
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close() 'cierra la conexion
            cnnBDOpe.Dispose() 'libera objeto
		End Try
			
			#End Region
	End Sub
	
	Private Sub Rango_Fecha()
		'No se permite seleccionar la fecha de hoy en la Importación del archivo de Plus/Mnus
		'Si se permite seleccionar el día de hoy en la Importación de cuentas
		dtpFecha.MinDate = New Date(CInt(modAno), 1, 1)
		dtpFecha.MaxDate = New Date(CInt(modAno), 12, 31)
		' Both sides go through Val, so the years are compared as numbers, not as text.
		If Val(modAno) = Val(VB.Today.Year.ToString) Then
			dtpFecha.MinDate = New Date(CInt(modAno), 1, 1)
			' In the working year the picker ends today when character 166 of modVecCom is "1",
			' and yesterday otherwise, but never before January 1. Any other year allows the whole year.
			If Mid(modVecCom, 166, 1) = "1" Then
				dtpFecha.MaxDate = VB.Today.Date
			ElseIf VB.Today.Date.AddDays(-1) < dtpFecha.MinDate Then
				dtpFecha.MaxDate = dtpFecha.MinDate
			Else
				dtpFecha.MaxDate = VB.Today.Date.AddDays(-1)
			End If
		Else
			dtpFecha.MinDate = New Date(CInt(modAno), 1, 1)
			dtpFecha.MaxDate = New Date(CInt(modAno), 12, 31)
		End If
	End Sub
    Private Function PreparaStr(ByVal strValor As String) As String
        ' A blank value goes out unquoted as a SQL NULL. Otherwise each single quote is doubled
        ' and the value is wrapped, so O'Neil becomes 'O''Neil'. The trim comes after the
        ' doubling, so inner spaces stay.
        If strValor.Trim = "" Then 'si no tiene valor explicito la variable
            Return "NULL" 'regresa un null para la bd sql server
        End If

        strValor = VB.Replace(strValor, "'", "''") 'reemplaza toda virgulilla por dos apostrofes
        Return "'" & strValor.Trim & "'" 'regresa la cadena con apostrofes en los extremos
    End Function
	
	Private Sub Msg_Error()
		' MsgErr is declared without a size, so it must be dimensioned to at least 8 elements
		' before this runs.
		MsgErr(0) = "Este campo requiere información"
		MsgErr(1) = "No se permite la comilla"
		MsgErr(2) = "Solo números"
		MsgErr(3) = "Solo letras"
		MsgErr(4) = "Seleccione una fecha"
		MsgErr(5) = "Opción inválida"
		MsgErr(6) = "No existe la clave de ciudad"
		MsgErr(7) = "No existe la tabla de iva"
	End Sub
	
	Private Sub Borrar_Catalogo_plus()
		#Region "Borra Catalogo de Plus de OpePlu y OpePlu2"
		' Both catalogue tables are emptied before the import, so keys from earlier loads do not
		' remain.
		Try
            strOpe = "DELETE FROM OpePlu" 'borra todos los plus/mnus
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe) 'define comando de borrado para data adapter
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        End Try

        Try
            strOpe = "DELETE FROM OpePlu2"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        End Try
		#End Region
	End Sub
	
	Private Sub Borrar_Ctas()
		#Region "Borra importaciones de iva (Cuentas) en OpeCta, OpeCyd, OpeVpl y las de la fecha en OpeRot"
		' Each delete has its own Try, so a failure on one table still lets the rest run.
		Try
            strOpe = "DELETE FROM OpeCta"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        End Try

        Try
            strOpe = "DELETE FROM OpeCyd"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        End Try

        Try
            strOpe = "DELETE FROM OpeVpl"
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        End Try
            
        Try
            ' Only the rows of the selected date are removed from OpeRot. The other three tables
            ' are emptied completely.
            strOpe = "DELETE FROM OpeRot WHERE OpeRot_Fec = " & PreparaStr(strFechag)
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe)
            strDatos = strOpe
            Actualiza_datosOpe()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        End Try
        #End Region
	End Sub
	
	Private Sub Borrar_PlusCobro()
		#Region "Borra Plus de Cobro"
		Try
			' This removes rows whose key starts with "9". PreparaStr("9") produces '9'.
			strOpe = "DELETE FROM OpePlu WHERE SUBSTRING(OpePlu_Plu,1,1) = " & PreparaStr("9") 'guarda el codigo sql 
            dapOpe.DeleteCommand = New SqlCommand(strOpe, cnnBDOpe) 'define comando de borrado para data adapter
            strDatos = strOpe 'asigna los datos
            Actualiza_datosOpe() 'manda a actualizar
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        End Try
        #End Region
	End Sub
	
    Private Sub Cargar_Plus()
		#Region "Llena DataSet con Datos de la tabla plu (Plus y Mnus)"
		Try
            cnnBDPdv.ConnectionString = strCnnBd
            cnnBDPdv.Open()

            ' strPlu must hold the query before this is called. Crear_Catalogo_plus sets it.
            dapPlu.SelectCommand = New SqlCommand(strPlu, cnnBDPdv)
            dasPlu = New DataSet
            dapPlu.Fill(dasPlu, "tabPlu")
            datPlu = dasPlu.Tables("tabPlu")

            ' davPlu is only replaced when the fill succeeds. If it fails, davPlu keeps its
            ' earlier value.
            If Not (dasPlu Is Nothing) Then
                davPlu = New DataView
                davPlu = dasPlu.Tables("tabPlu").DefaultView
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
            dapPlu.Dispose()
            dasPlu.Dispose()
            cnnBDPdv.Close()
            cnnBDPdv.Dispose()
        End Try
        #End Region
	End Sub
	
	Private Sub Crear_Catalogo_plus()
		#Region "Crea el Catalogo de Plus (Plus y Mnus) para la tabla OpePlu"
		Call Inicializar_tipos()
		ChDir(strPathIar)
        PBar1.PerformStep()
        'iterar los datos del dataset segun el intI que sea para llenar las variables que esta usando el formulario
        'iterar los datos y hacer los insert en opeplu
        strPlu = "SELECT * FROM vwPlu ORDER BY aCve"
        Cargar_Plus() 'aqui va a estar llenando el dataset

        'Rellenar el catalogo con los datos del dataset traidos de la tabla de los mnus y plus
        cnnBDOpe.ConnectionString = modstrcnnBDOpe
        ' The connection stays open for the whole loop because Alta_OpePlu and Alta_OpePlu2 run
        ' through Actualiza_datos2, which neither opens nor closes it. It must be open before the
        ' first row is inserted.
        cnnBDOPe.Open()

        'lee los datos desde la tabla y les pasa cada renglon a las variables que usa el formulario
        'para insertar en la tabla opeplu
        For intI = 0 To davPlu.Count - 1
            'leer los campos aNomL y aNomC ya tienen valores default de null y espacios
            'lee los valores precisamente en los nombres de variables que usa este form
            Try
                ' Each field is read in its own Try. A null or missing value falls back to a
                ' default instead of dropping the row: empty key, empty name, zero price, aMod
                ' "0", or 100 zeros for aVec.
                strNumPlu = davPlu.Item(intI)!aCve.Trim
            Catch ex As Exception
                strNumPlu = ""
            End Try

            Try
                strNomPlu = davPlu.Item(intI)!aNomL.Trim
                strNomPlu = EliminaComillas(strNomPlu)
            Catch ex As Exception
                strNomPlu = ""
            End Try

            ' The long name is cut to 24 characters and the short name to 12. The Alta_ routines
            ' repeat the same limits.
            If Len(strNomPlu) > 24 Then
                strNomPlu = Mid(strNomPlu, 1, 24)
            End If
            ' Quotes are stripped again after cutting. An empty name becomes the text NULL here,
            ' and PreparaStr then sends it quoted as a four-letter string, not as a database null.
            strNomPlu = EliminaComillas(strNomPlu)

            Try
                strNcoPlu = davPlu.Item(intI)!aNomC.Trim
                strNcoPlu = EliminaComillas(strNcoPlu)
            Catch ex As Exception
                strNcoPlu = ""
            End Try

            If Len(strNcoPlu) > 12 Then
                strNcoPlu = Mid(strNcoPlu, 1, 12)
            End If
            strNcoPlu = EliminaComillas(strNcoPlu) 'elimina comillas de la cadena
            
            Reasignar_NombreLargo() 'les cambia los caracteres al nombre cuando es mnu, ya que los nombres largos no van en los mnus
			
            Try
                decPr1Plu = davPlu.Item(intI)!aPre1
            Catch ex As Exception
                decPr1Plu = 0
            End Try
			
            Try
                decPr2Plu = davPlu.Item(intI)!aPre2
            Catch ex As Exception
                decPr2Plu = 0
            End Try
			
            Try
                decPr3Plu = davPlu.Item(intI)!aPre3
            Catch ex As Exception
                decPr3Plu = 0
            End Try

            Try
                strMod = davPlu.Item(intI)!aMod
            Catch ex As Exception
                strMod = "0"
            End Try

            Try
                strVecPlu = davPlu.Item(intI)!aVec
            Catch ex As Exception
                strVecPlu = StrDup(100, "0")
            End Try

            ' Every row with a key goes to OpePlu2 first, including the rows the filter below
            ' leaves out of OpePlu.
            If strNumPlu <> "" Then
                Alta_OpePlu2()
            End If

            ' Only five-character keys that don't start with 888, 889, 89 or 9, and whose aMod is
            ' "0", reach OpePlu. The type count and the insert always happen together.
            If strNumPlu <> "" AndAlso Len(strNumPlu) = 5 Then
                If Mid(strNumPlu, 1, 3) <> "888" And Mid(strNumPlu, 1, 3) <> "889" Then
                    If Mid(strNumPlu, 1, 2) <> "89" And Mid(strNumPlu, 1, 1) <> "9" Then
                        If strMod = "0" Then
                            Try
                                ' The type is the character of modVecSup at the position given by
                                ' the key's first digit, so key "31234" takes character 3. Mid
                                ' raises an error for a start of 0, so a key beginning with "0"
                                ' falls back to type "1".
                                strTip = Mid(modVecSup, Val(Mid(strNumPlu, 1, 1)), 1)
                            Catch ex As Exception
                                strTip = "1"
                            End Try
                            ' Val of one character gives 0 to 9, and 0 for a non-digit or for an
                            ' empty result past the end of modVecSup, so intMnuTip has to cover
                            ' indexes 0 to 9.
                            intMnuTip(Val(strTip)) = intMnuTip(Val(strTip)) + 1
                            Alta_OpePlu()
                        End If
                    End If
                End If
            End If
        Next intI

        'despues de leer todos los registros cierra y libera la conexion
        'para no dejar pendientes de liberar hasta que se cierre la aplicacion
        cnnBDOpe.Close() 'manejado directamente aqui desde el frm
        cnnBDOpe.Dispose() 'libera objeto ya que con close no lo elimina directamente

        Cursor.Current = Cursors.Default
        #End Region
    End Sub
    Private Sub Actualiza_datosOpe()
        'esta rutina ejecuta cualquier instruccion que se le mande en el strDatos
        'sirve para actualizar, borrar e insertar
        Try 'inserta el plu
            ' The connection string is set again before every open, since each call leaves the
            ' connection closed.
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOPe.Open()

            cmdDatos = New SqlCommand(strDatos, cnnBDOpe) 'comando que ejecutara la instruccion
            cmdDatos.ExecuteNonQuery() 'ejecuta la instruccion del sql con la conexion

        Catch ex As Exception 'aqui va a caer solo en dos casos, cuando se manda un insert que ya existe
            ' o hay error de sql, cuando la instruccion esta mal estructurada o tiene caracteres no permitidos
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog() 'graba algun error en la base de datos
            End Select

        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close() 'cierra la conexion
            cmdDatos.Dispose() 'libera memoria
        End Try
    End Sub
    Private Sub Calcular_registrosAscB()
        ChDir(strPathIar)
        intReg = 0
        Try
            ' This counts the lines in the csv using file number 1. Read errors are ignored, so
            ' intMax keeps the count reached so far, or 0 if the file can't be opened.
            FileOpen(1, strPathIar & "\" & strPluToCsv, OpenMode.Input)
            Do Until EOF(1)
                strLinea = LineInput(1)
                intReg = intReg + 1
            Loop
        Catch ex As Exception
        Finally
            FileClose(1)
        End Try
        intMax = intReg
    End Sub
	
    Private Function EliminaComillas(ByVal strValor As String) As String
        If strValor.Trim = "" Then 'si no tiene valor la variable
            Return "NULL"
        End If

        Return VB.Replace(strValor, "'", "").Trim 'quita las comillas de la cadena
    End Function
	
	Private Sub Alta_OpePlu()
		#Region "Alta de Plus o Mnus a OpePlu"
		If Len(strNomPlu) > 24 Then
			strNomPlu = Mid(strNomPlu, 1, 24)
		End If
		If Len(strNcoPlu) > 12 Then
			strNcoPlu = Mid(strNcoPlu, 1, 12)
        End If
        Try
            ' Math.Round on a Decimal rounds half to even, so 12.34565 gives 12.3456 and 12.34575
            ' gives 12.3458.
            decPr1Plu = Math.Round(decPr1Plu, 4)
            decPr2Plu = Math.Round(decPr2Plu, 4)
            decPr3Plu = Math.Round(decPr3Plu, 4)
        Catch ex As Exception

        End Try
        Try
			' Values are inserted by position: key, long name, short name, three prices, type. The
			' column order of OpePlu must match. CStr writes each price with the current culture's
			' decimal separator.
			strOpe = "INSERT INTO OpePlu VALUES (" &  _
			PreparaStr(strNumPlu) & "," &  _
			PreparaStr(strNomPlu) & "," &  _
			PreparaStr(strNcoPlu) & "," &  _
			PreparaStr(CStr(decPr1Plu)) & "," &  _
			PreparaStr(CStr(decPr2Plu)) & "," &  _
			PreparaStr(CStr(decPr3Plu)) & "," &  _
			PreparaStr(strTip) & ")"
			dapOpe.InsertCommand = New SqlCommand(strOpe, cnnBDOpe) 'define comando de alta para data adapter  
            strDatos = strOpe 'variable recibe la operacion
            Actualiza_datos2()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapOpe.Dispose()
        End Try
        #End Region
	End Sub
	
	Private Sub Alta_OpePlu2()
		#Region "Alta de Plus o Mnus a OpePlu2"
		If Len(strNomPlu) > 24 Then
			strNomPlu = Mid(strNomPlu, 1, 24)
		End If
		If Len(strNcoPlu) > 12 Then
			strNcoPlu = Mid(strNcoPlu, 1, 12)
        End If
        Try
            decPr1Plu = Math.Round(decPr1Plu, 4)
            decPr2Plu = Math.Round(decPr2Plu, 4)
            decPr3Plu = Math.Round(decPr3Plu, 4)
        Catch ex As Exception

        End Try
        Try
			' This uses the same layout as OpePlu, with strVacio in the last column instead of the
			' type.
			strOpe = "INSERT INTO OpePlu2 VALUES (" &  _
			PreparaStr(strNumPlu) & "," &  _
			PreparaStr(strNomPlu) & "," &  _
			PreparaStr(strNcoPlu) & "," &  _
			PreparaStr(CStr(decPr1Plu)) & "," &  _
            PreparaStr(CStr(decPr2Plu)) & "," &  _
            PreparaStr(CStr(decPr3Plu)) & "," &  _
            PreparaStr(strVacio) & ")"

            dapOpe.InsertCommand = New SqlCommand(strOpe, cnnBDOpe) 'define comando de alta para data adapter  
            strDatos = strOpe 'variable recibe la operacion
            Actualiza_datos2()
        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapOpe.Dispose()
        End Try
		#End Region
	End Sub
    Private Sub Actualiza_datos2()
        Try 'inserta el plu
            ' This uses cnnBDOpe as it is, so the caller must have opened it. Errors are reported
            ' and swallowed, so one failed insert does not stop the import.
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe) 'comando que ejecutara la instruccion
            cmdDatos.ExecuteNonQuery() 'ejecuta la instruccion del sql con la conexion

        Catch ex As Exception 'aqui va a caer solo en dos casos, cuando se manda un insert que ya existe
            ' o hay error de sql, cuando la instruccion esta mal estructurada o tiene caracteres no permitidos
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message.ToString)
                Case 1
                    strMsgLog = ex.Message.ToString
                    Grabar_ErrLog() 'graba algun error en la base de datos
            End Select

        Finally
            cmdDatos.Dispose()
        End Try
    End Sub
End Class
End Namespace
