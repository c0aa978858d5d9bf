' Reads settings and lookup rows from the operations database, checks whether the accounting
' database can be reached, and finds or deletes the sale documents ("V") for a date together with
' their movements. Each reader builds a SELECT * statement, runs a data reader and copies columns
' by ordinal position into fields shared with the rest of the form, with a default for any column
' that cannot be read. Shared state links the methods: Leer_FechaVta2 sets strNumSuc, which
' Leer_Loc looks up. Cargar_Docs fills dasDoc, davDoc and bolDocsCargados for Borrar_Doc, and
' Cargar_Docs2 fills dasDoc2 for Leer_Doc. Errors show a message box or, where mMet says so, go to
' the error log.
Namespace JalnoLor
Partial Public Class frmIar_AltRegCdx

    Inherits System.Windows.Forms.Form
    'Declaraciones para conexion con la BD de Operaciones
    Dim cnnBDCnt As New SqlClient.SqlConnection
    ''' <summary>
    ''' Opened and closed by Leer_Loc on the operations connection string.
    ''' </summary>
    Dim cnnBDOpeLoc As New SqlClient.SqlConnection
    Dim cnnBDOpeDoc2 As New SqlClient.SqlConnection
    ''' <summary>
    ''' Used by Genera_folioOpe to run strIncFolio; it is opened and closed within that call.
    ''' </summary>
    Dim cnnBDOpeFolio As New SqlClient.SqlConnection

    'Declaraciones para almacenamiento y manejo de datos en forma local
    Dim cmdLoc As SqlClient.SqlCommand
    Dim dapLoc As New SqlClient.SqlDataAdapter
    Dim DarLoc As SqlClient.SqlDataReader
    Dim strLoc As String

    Dim dapCnt As New SqlClient.SqlDataAdapter
    Dim darCnt As SqlClient.SqlDataReader
    Dim cmdCnt As SqlClient.SqlCommand

    Dim darOpe As SqlClient.SqlDataReader
    Dim cmdOpe As SqlClient.SqlCommand

    Dim davDoc As DataView
    Dim dapDoc As New SqlClient.SqlDataAdapter
    Dim dasDoc As New DataSet
    Dim datDoc As DataTable
    Dim strDoc As String
    ''' <summary>
    ''' Cargar_Docs sets this False at its start and True only after its fill completes; Borrar_Doc
    ''' deletes nothing while it is False.
    ''' </summary>
    Dim bolDocsCargados As Boolean

    Dim cmdDoc As SqlClient.SqlCommand
    Dim darDoc As SqlClient.SqlDataReader

    Dim davDoc2 As DataView
    Dim dapDoc2 As New SqlClient.SqlDataAdapter
    Dim dasDoc2 As New DataSet
    Dim datDoc2 As DataTable
    Dim strDoc2 As String

    Dim cmdFolio As SqlClient.SqlCommand

    Dim cmdAlm As SqlClient.SqlCommand
    Dim darAlm As SqlClient.SqlDataReader

    Dim cmdIva As SqlClient.SqlCommand
    Dim darIva As SqlClient.SqlDataReader
    Dim dapIva As New SqlClient.SqlDataAdapter
    Dim strIva As String




    ''' <summary>
    ''' SQL run by Genera_folioOpe; the first column of the first row it returns becomes intFolio.
    ''' </summary>
    Dim strIncFolio As String

    Dim intFolio As Integer

    Dim strClaveCnt As String
    Dim strCtaContabAlm As String
    Dim strNomCtaAlm As String


    ''' <summary>
    ''' Reads the parameter row for strClavePrm. The sale date is ordinal 68 and the branch is
    ''' ordinal 122 of SELECT *, so changing the table's column order changes what is read.
    ''' datFecVta starts as today and stays today when the row is missing or the column cannot be
    ''' read as a date, such as a null. Call this before Leer_Loc, which looks up the branch by
    ''' strNumSuc.
    ''' </summary>
    Private Sub Leer_FechaVta2()

        'Lee la Fecha de la Venta


        Try

            datFecVta = Today.Date
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClavePrm)
            cmdOpe = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlClient.SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader
            If darOpe.HasRows Then
                If darOpe.Read Then

                    Try
                        datFecVta = darOpe.GetDateTime(68)
                    Catch ex As Exception
                        datFecVta = Today.Date
                    End Try

                End If

                ' This runs whenever rows exist. Any failure, such as a null, leaves the branch
                ' number empty, and Leer_Loc then searches with that empty value.
                Try
                    strNumSuc = darOpe.GetString(122).Trim()
                Catch ex As Exception
                    strNumSuc = ""
                End Try

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message().ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()

        End Try


    End Sub


    ''' <summary>
    ''' Opens its own connection, runs strIncFolio with ExecuteScalar and stores the converted
    ''' result in intFolio. On an error the message is shown and intFolio keeps its previous value.
    ''' The connection is closed in the Finally either way.
    ''' </summary>
    Private Sub Genera_folioOpe()

        'Funcion para generar el Folio de la Poliza
        'Incrementar el Folio de la Poliza

        Try

            cnnBDOpeFolio.ConnectionString = modstrcnnBDOpe
            cnnBDOpeFolio.Open()
            cmdFolio = New SqlClient.SqlCommand(strIncFolio, cnnBDOpeFolio)
            intFolio = cmdFolio.ExecuteScalar()


        Catch ex As Exception
            MessageBox.Show(ex.Message().ToString)

        Finally
            cmdFolio.Dispose()
            cnnBDOpeFolio.Close()
            cnnBDOpeFolio.Dispose()

        End Try


    End Sub

    ''' <summary>
    ''' Reads the IVA row for strTabIva on cnnBDOpeIva, which this method neither opens nor closes.
    ''' ExecuteReader needs an open connection, so the caller must open it first. decPiv takes
    ''' ordinal 1. If the row is missing or the value is not a decimal, decPiv keeps its earlier
    ''' value and no message is shown.
    ''' </summary>
    Private Sub Leer_Iva()

        'Lee el porcentaje de IVA


        Try

            strIva = "SELECT * FROM OpeIva WHERE OpeIva_Clave = " & PreparaStr(strTabIva)
            cmdIva = New SqlClient.SqlCommand(strIva, cnnBDOpeIva)
            dapIva.SelectCommand = New SqlClient.SqlCommand(strIva, cnnBDOpeIva)
            darIva = cmdIva.ExecuteReader

            If darIva.HasRows Then

                If darIva.Read Then

                    Try

                        decPiv = darIva.GetDecimal(1)

                    Catch ex As Exception

                    End Try


                End If

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message().ToString)

        Finally
            cmdIva.Dispose()
            dapIva.Dispose()
            If darIva IsNot Nothing Then darIva.Close()

        End Try


    End Sub

    ''' <summary>
    ''' Reads the warehouse row for strCveAlm on cnnBDOpeAlm. That connection is not opened here, so
    ''' the caller must have it open. Name, account and account name come from ordinals 1, 2 and 3.
    ''' </summary>
    Private Sub Leer_Almacen()

        'Lee los datos del Almacen


        Try


            ' These are cleared first so that a missing warehouse row leaves both account fields
            ' empty instead of holding the previous warehouse's values. strNomAlm is not cleared
            ' and keeps its old value in that case.
            strCtaContabAlm = ""
            strNomCtaAlm = ""

            strAlm = "SELECT * FROM OpeAlm WHERE OpeAlm_Clave = " & PreparaStr(strCveAlm)
            cmdAlm = New SqlClient.SqlCommand(strAlm, cnnBDOpeAlm)
            dapAlm.SelectCommand = New SqlClient.SqlCommand(strAlm, cnnBDOpeAlm)
            darAlm = cmdAlm.ExecuteReader

            If darAlm.HasRows Then

                If darAlm.Read Then


                    Try

                        strNomAlm = darAlm.GetString(1).Trim()

                    Catch ex As Exception

                    End Try

                    Try

                        strCtaContabAlm = darAlm.GetString(2).Trim

                    Catch ex As Exception
                        strCtaContabAlm = ""
                    End Try

                    Try

                        strNomCtaAlm = darAlm.GetString(3).Trim

                    Catch ex As Exception
                        strNomCtaAlm = ""
                    End Try

                End If


            End If


        Catch ex As Exception
            ' mMet picks where the error goes: 0 shows a message box, and 1 writes the text to the
            ' log through strMsgLog and Grabar_ErrLog. Any other value drops the error.
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message().ToString)
                Case 1
                    strMsgLog = ex.Message().ToString()
                    Grabar_ErrLog()
            End Select

        Finally
            cmdAlm.Dispose()
            dapAlm.Dispose()
            If darAlm IsNot Nothing Then darAlm.Close()

        End Try

    End Sub


    ''' <summary>
    ''' Removes the sale documents for strFec. First Cargar_Docs lists them from vwDoc, and each
    ''' row's aCve deletes its OpeMov movements. Then one statement deletes the matching OpeDoc
    ''' headers. Each statement goes to Actualiza_datos2 through strDatos. Example: three listed
    ''' rows give three OpeMov deletes followed by one OpeDoc delete.
    ''' </summary>
    Private Sub Borrar_Doc()

        'Elimina la Póliza seleccionada y todos sus movimientos de la BD Operaciones


        Try

            Cargar_Docs()
            ' Stops before any delete when the list could not be loaded.
            If Not bolDocsCargados Then Exit Sub

            ' davDoc is the unfiltered default view of the same table, so its Count equals the
            ' number of rows indexed below. An error on one row is shown and the loop goes on to
            ' the next row.
            For intJ = 0 To davDoc.Count - 1

                Try

                    dr1 = dasDoc.Tables("tabDoc").Rows(intJ)

                    Try
                        strCve = dr1("aCve")

                        strDoc = "DELETE OpeMov WHERE OpeMov_Cve = " & PreparaStr(strCve)

                        dapDoc.DeleteCommand = New SqlClient.SqlCommand(strDoc, cnnBDOpe)
                        strDatos = strDoc
                        Actualiza_datos2()
                        dapDoc.Dispose()

                    Catch ex As Exception
                        MessageBox.Show(ex.Message().ToString)

                    End Try

                Catch ex As Exception
                    MessageBox.Show(ex.Message().ToString)

                End Try

            Next

            ' When the 89th character of modVecFac is "1", the delete is narrowed to the branch in
            ' lblNumLoc; otherwise the date's sale documents of every branch are deleted. This is
            ' the same filter Cargar_Docs used, so the headers removed match the listed documents.
            If Mid(modVecFac, 89, 1) = "1" Then

                strDoc = "DELETE OpeDoc WHERE OpeDoc_Tip = " & PreparaStr("V") & " AND OpeDoc_Fec = " & PreparaStr(strFec) & " AND OpeDoc_NumSuc = " & PreparaStr(lblNumLoc.Text)

            Else

                strDoc = "DELETE OpeDoc WHERE OpeDoc_Tip = " & PreparaStr("V") & " AND OpeDoc_Fec = " & PreparaStr(strFec)

            End If

            dapDoc.DeleteCommand = New SqlClient.SqlCommand(strDoc, cnnBDOpe)
            strDatos = strDoc
            Actualiza_datos2()
            dapDoc.Dispose()


        Catch ex As Exception

            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message().ToString)
                Case 1
                    strMsgLog = ex.Message().ToString()
                    Grabar_ErrLog()
            End Select

        Finally
            dapDoc.Dispose()

        End Try

    End Sub


    ''' <summary>
    ''' Fills dasDoc, table tabDoc, from vwDoc with the same filter Borrar_Doc uses. cnnBDOpeDoc is
    ''' not opened here, because the adapter's Fill opens and closes a closed connection itself. On
    ''' success datDoc and davDoc point at the new table and bolDocsCargados becomes True. On an
    ''' error a message is shown and the flag stays False.
    ''' </summary>
    Private Sub Cargar_Docs()

        'Lista los documentos que se van a borrar


        Try
            bolDocsCargados = False
            dasDoc.Clear()

            If Mid(modVecFac, 89, 1) = "1" Then

                strDoc = "SELECT * FROM vwDoc WHERE aTip = " & PreparaStr("V") & " AND aFec = " & PreparaStr(strFec) & " AND aNumSuc = " & PreparaStr(lblNumLoc.Text)

            Else

                strDoc = "SELECT * FROM vwDoc WHERE aTip = " & PreparaStr("V") & " AND aFec = " & PreparaStr(strFec)

            End If

            dapDoc.SelectCommand = New SqlClient.SqlCommand(strDoc, cnnBDOpeDoc)

            ' A fresh DataSet replaces the one just cleared, so datDoc and davDoc point to this
            ' fill's table rather than an earlier one.
            dasDoc = New DataSet

            dapDoc.Fill(dasDoc, "tabDoc")
            datDoc = dasDoc.Tables("tabDoc")

            If Not dasDoc Is Nothing Then
                davDoc = New DataView
                davDoc = dasDoc.Tables("tabDoc").DefaultView
            End If
            bolDocsCargados = True

        Catch ex As Exception
            MessageBox.Show(ex.Message().ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            dapDoc.Dispose()
            dasDoc.Dispose()

        End Try


    End Sub

    ''' <summary>
    ''' Runs the same vwDoc query into dasDoc2, table tabDoc2. It opens and closes its own
    ''' connection, cnnBDOpeDoc2, so it can run while Leer_Doc still holds an open reader on
    ''' cnnBDOpeDoc. No success flag is set.
    ''' </summary>
    Private Sub Cargar_Docs2()

        'Lista los documentos que se van a borrar


        Try
            dasDoc2.Clear()

            cnnBDOpeDoc2.ConnectionString = modstrcnnBDOpe
            cnnBDOpeDoc2.Open()


            If Mid(modVecFac, 89, 1) = "1" Then

                strDoc2 = "SELECT * FROM vwDoc WHERE aTip = " & PreparaStr("V") & " AND aFec = " & PreparaStr(strFec) & " AND aNumSuc = " & PreparaStr(lblNumLoc.Text)

            Else

                strDoc2 = "SELECT * FROM vwDoc WHERE aTip = " & PreparaStr("V") & " AND aFec = " & PreparaStr(strFec)

            End If

            dapDoc2.SelectCommand = New SqlClient.SqlCommand(strDoc2, cnnBDOpeDoc2)

            dasDoc2 = New DataSet

            dapDoc2.Fill(dasDoc2, "tabDoc2")
            datDoc2 = dasDoc2.Tables("tabDoc2")

            If Not dasDoc2 Is Nothing Then
                davDoc2 = New DataView
                davDoc2 = dasDoc2.Tables("tabDoc2").DefaultView
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message().ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            dapDoc2.Dispose()
            dasDoc2.Dispose()
            cnnBDOpeDoc2.Close()
            cnnBDOpeDoc2.Dispose()

        End Try


    End Sub

    ''' <summary>
    ''' Decides whether a sale document exists for the date in lblFecVta, and for the branch when
    ''' the flag says so, and sets bolExisteDoc. When one exists, it takes the policy key aPol from
    ''' the first vwDoc row. Both values are reset at the start, so any failure leaves them False
    ''' and empty.
    ''' </summary>
    Private Sub Leer_Doc()

        'Identifica si el Documento Existe 


        Try

            bolExisteDoc = False
            modClavePol = ""

            dasDoc.Clear()

            cnnBDOpeDoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeDoc.Open()

            ' lblFecVta must hold text that CDate can parse under the current culture. The result
            ' is eight digits, year then month then day, the form compared against OpeDoc_Fec
            ' here. A parse failure goes to the mMet handler with bolExisteDoc still False.
            strFechag = Format(CDate(lblFecVta.Text), "yyyyMMdd")

            If Mid(modVecFac, 89, 1) = "1" Then


                strDoc = "SELECT * FROM OpeDoc WHERE OpeDoc_Fec = " & PreparaStr(strFechag) & " AND OpeDoc_Tip = " & PreparaStr("V") & " AND OpeDoc_NumSuc = " & PreparaStr(lblNumLoc.Text)

            Else

                strDoc = "SELECT * FROM OpeDoc WHERE OpeDoc_Fec = " & PreparaStr(strFechag) & " AND OpeDoc_Tip = " & PreparaStr("V")

            End If

            cmdDoc = New SqlClient.SqlCommand(strDoc, cnnBDOpeDoc)

            dapDoc.SelectCommand = New SqlClient.SqlCommand(strDoc, cnnBDOpeDoc)
            darDoc = cmdDoc.ExecuteReader

            If darDoc.HasRows Then

                ' Cargar_Docs2 filters vwDoc by strFec, not by the strFechag built above.
                Cargar_Docs2()


                Try
                    dr1 = dasDoc2.Tables("tabDoc2").Rows(0)
                    ' Only the first row's aPol is used. A null or missing value throws, and the
                    ' key becomes empty, but bolExisteDoc is still set True below.
                    modClavePol = dr1("aPol")

                Catch ex As Exception
                    modClavePol = ""
                End Try


                Try
                    modClavePol = modClavePol.Trim

                Catch ex As Exception
                    modClavePol = ""
                End Try


                bolExisteDoc = True

            End If

        Catch ex As Exception
            Select Case mMet
                Case 0
                    MessageBox.Show(ex.Message().ToString)
                Case 1
                    strMsgLog = ex.Message().ToString()
                    Grabar_ErrLog()
            End Select

        Finally
            cmdDoc.Dispose()
            dapDoc.Dispose()
            darDoc.Close()

            cnnBDOpeDoc.Close()
            cnnBDOpeDoc.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Looks up the OpeSuc row for strNumSuc on its own connection. By ordinal it reads name 1, URL
    ''' 2, vector 3, IVA flag 5 and IVA rate 6; ordinal 4 is not read. Each column that cannot be
    ''' read gets its own default.
    ''' </summary>
    Private Sub Leer_Loc()

        'Consulta a la BD local los datos de la sucursal

        strNomSuc = ""
        ' Only the name and URL are reset before the query. When no branch row is found,
        ' strVecSupSuc, strIvaSuc and decIvaSuc keep whatever they held before.
        strUrlSuc = ""

        Try

            cnnBDOpeLoc.ConnectionString = modstrcnnBDOpe
            cnnBDOpeLoc.Open()

            strLoc = "SELECT * FROM OpeSuc WHERE OpeSuc_Cve = " & PreparaStr(strNumSuc)
            cmdLoc = New SqlClient.SqlCommand(strLoc, cnnBDOpeLoc)
            dapLoc.SelectCommand = New SqlClient.SqlCommand(strLoc, cnnBDOpeLoc)
            DarLoc = cmdLoc.ExecuteReader

            If DarLoc.HasRows Then

                If DarLoc.Read Then

                    Try

                        strNomSuc = DarLoc.GetString(1).Trim()

                    Catch ex As Exception
                        strNomSuc = ""
                    End Try

                    Try

                        strUrlSuc = DarLoc.GetString(2).Trim()

                    Catch ex As Exception
                        strUrlSuc = ""
                    End Try

                    Try

                        strVecSupSuc = DarLoc.GetString(3).Trim()

                    Catch ex As Exception
                        ' The default is eight "0" characters, so code that reads positions 1 to 8
                        ' of this vector still finds a character there.
                        strVecSupSuc = StrDup(8, "0")
                    End Try

                    Try

                        strIvaSuc = DarLoc.GetString(5).Trim()

                    Catch ex As Exception
                        strIvaSuc = "0"
                    End Try


                    Try
                        decIvaSuc = DarLoc.GetDecimal(6)

                    Catch ex As Exception
                        decIvaSuc = 0
                    End Try


                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message().ToString)

        Finally
            cmdLoc.Dispose()
            dapLoc.Dispose()
            DarLoc.Close()
            cnnBDOpeLoc.Close()
            cnnBDOpeLoc.Dispose()

        End Try

    End Sub


    ''' <summary>
    ''' Sets the message label, the tooltips and three matching flags (staCnx "0"/"1", modintCnx and
    ''' mintCnt 0/1) from the connection test. It then applies the manual switch and copies the
    ''' final staCnx into modStaCnx. The test still runs even when the switch disables the
    ''' interface.
    ''' </summary>
    Private Sub Conexion_a_Contabilidad()

        'Indica si la empresa esta usando el Sie Contable


        If PruebaConexion_BDCnt() <> "" Then
            lblMsgBD.ForeColor = Color.Red
            lblMsgBD.Text = "Interfase a Contabilidad Inactivada.  " & modstrBDCnt & " sin conexión."
            ToolTip1.SetToolTip(lblMsgBD, "Interfase a Contabilidad Inactivada." & Chr(13) & "Sin conexión a la Base de Datos.")
            ToolTip1.SetToolTip(PictureBox1, "Conexión a Contabilidad Inactivada.  " & Chr(13) & modstrBDCnt)
            staCnx = "0"
            modintCnx = 0
            mintCnt = 0
            lblBDCnt.ForeColor = Color.Red

        Else
            lblMsgBD.ForeColor = Color.Blue
            lblMsgBD.Text = "Interfase a Contabilidad Activada.  " & modstrBDCnt & " con conexión."
            ToolTip1.SetToolTip(lblMsgBD, "Interfase a Contabilidad Activada." & Chr(13) & "Con conexión a la Base de Datos.")
            ToolTip1.SetToolTip(PictureBox1, "Conexión a Contabilidad Activada.  " & Chr(13) & modstrBDCnt)
            staCnx = "1"
            modintCnx = 1
            mintCnt = 1
            lblBDCnt.ForeColor = Color.Green
        End If

        ' When the 10th character of modVecCom is "0", it overrides a successful test. For
        ' example, a reachable database with this character set to "0" still ends with staCnx "0"
        ' and a red label. The "m" in the text marks this manual case.
        If Mid(modVecCom, 10, 1) = "0" Then
            lblMsgBD.ForeColor = Color.Red
            lblMsgBD.Text = "Interfase a Contabilidad Inactivada. m " & modstrBDCnt & " sin conexión."
            ToolTip1.SetToolTip(lblMsgBD, "Interfase a Contabilidad Inactivada." & Chr(13) & "La conexión a la Base de Datos está " & Chr(13) & "inactivada en forma manual." & Chr(13) & "Opción en parámetros.")
            ToolTip1.SetToolTip(PictureBox1, "Conexión a Contabilidad Inactivada.  " & Chr(13) & modstrBDCnt)
            staCnx = "0"
            modintCnx = 0
            mintCnt = 0
            lblBDCnt.ForeColor = Color.Red
        End If

        modStaCnx = staCnx
    End Sub


    ''' <summary>
    ''' Returns an empty string when cnnBDCnt is already open or opens without error, and otherwise
    ''' returns the exception message. The Finally runs even after Return "", so a successful test
    ''' leaves the connection closed and disposed.
    ''' </summary>
    Public Function PruebaConexion_BDCnt(Optional ByVal UserName As String = "", _
                                         Optional ByVal Password As String = "", _
                                         Optional ByVal DataSource As String = "") As String

        If cnnBDCnt.State <> ConnectionState.Open Then

            Try
                cnnBDCnt.ConnectionString = modstrcnnBDCnt
                cnnBDCnt.Open()
                Return ""

            Catch ex As Exception
                Return ex.Message

            Finally
                cnnBDCnt.Close()
                cnnBDCnt.Dispose()

            End Try
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Reads the CntPrm row for strClaveCnt and stores ordinal 2 in modVecAud, opening and closing
    ''' cnnBDCnt within the call. bolExisteRegistro becomes True only when that value was read. A
    ''' missing row leaves it False silently, and an unreadable value shows a message and also
    ''' leaves it False.
    ''' </summary>
    Private Sub Leer_ParametrosCnt()
        Try

            bolExisteRegistro = False

            cnnBDCnt.ConnectionString = modstrcnnBDCnt
            cnnBDCnt.Open()
            strPrm = "SELECT * FROM CntPrm WHERE CntPrm_Cve = " & PreparaStr(strClaveCnt)
            cmdCnt = New SqlClient.SqlCommand(strPrm, cnnBDCnt)
            dapCnt.SelectCommand = New SqlClient.SqlCommand(strPrm, cnnBDCnt)
            darCnt = cmdCnt.ExecuteReader
            If darCnt.HasRows Then

                If darCnt.Read Then

                    Try

                        modVecAud = darCnt.GetString(2)

                        bolExisteRegistro = True

                    Catch ex As Exception
                        MessageBox.Show(ex.Message().ToString(), "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try

                End If


            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message().ToString(), "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            cmdCnt.Dispose()
            dapCnt.Dispose()
            darCnt.Close()
            cnnBDCnt.Close()
            cnnBDCnt.Dispose()

        End Try

    End Sub

End Class
End Namespace
