' Audits the product setup when the form loads and shows any shortfalls on the form. It counts
' vwPlu rows of length five that have no recipe in OpeRec. It also compares the vwIar row count
' against the count expected from every vwPos row paired with every product. Auditar drives the
' sequence, and each loader fills a class-level view whose Count Auditar reads. Verifica_Plus
' opens the connection that Leer_Rec queries once per product, so that connection must be open
' before any lookup; errors are shown or logged as mMet decides.
Option Explicit On 

Imports System
Imports System.IO
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing.Font
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports

Namespace JalnoLor
Public Class frmIar_AuditoriaIar
    ''' <summary>
    ''' Opened by Verifica_Plus and kept open for its whole loop, because Leer_Rec runs each recipe
    ''' lookup on it; Carga_Recetas opens and disposes it before that.
    ''' </summary>
    Dim cnnBDOpeRec As New SqlConnection()
    Dim cnnBDOpePos As New SqlConnection()
    Dim cnnBDOpePlus As New SqlConnection()
    Dim cnnBDOpeIar As New SqlConnection()

    Dim dapPlus As New SqlDataAdapter
    Dim cmdPlus As New SqlCommand
    Dim darPlus As SqlDataReader
    Dim dasPlus As New DataSet
    ''' <summary>
    ''' Query text that Cargar_plus runs, so callers must set it before each call.
    ''' </summary>
    Dim strPlus As String
    Dim davPlus As New DataView
    Dim datPlus As New DataTable

    Dim dapPos As New SqlDataAdapter()
    Dim cmdPos As New SqlCommand
    Dim darPos As SqlDataReader
    Dim dasPos As New DataSet
    Dim strPos As String
    Dim davPos As New DataView
    Dim datPos As New DataTable

    Dim dapRec As New SqlDataAdapter()
    Dim dasRec As New DataSet
    Dim cmdRec As New SqlCommand
    Dim strRec As String
    Dim davRec As New DataView
    Dim datRec As New DataTable
    Dim darRec As SqlDataReader

    Dim dapIar As New SqlDataAdapter()
    Dim cmdIar As New SqlCommand
    Dim darIar As SqlDataReader
    Dim dasIar As New DataSet
    Dim strIar As String
    Dim davIar As New DataView
    Dim datIar As New DataTable

    Dim intI As Integer
    ''' <summary>
    ''' Count of products whose recipe was found; Verifica_Plus resets it to zero before counting.
    ''' </summary>
    Dim intRec As Integer
    Dim intMax As Integer
    ''' <summary>
    ''' Recipe key built in Verifica_Plus and read by Leer_Rec.
    ''' </summary>
    Dim strClaveRec As String
    ''' <summary>
    ''' Message text that Grabar_ErrLog writes; it is set just before each call.
    ''' </summary>
    Dim strmsgLog As String

    ''' <summary>
    ''' Result of the latest Leer_Rec lookup, read by Verifica_Plus right after the call.
    ''' </summary>
    Dim bolExisteRec As Boolean

    Dim objStreamReader As StreamReader
    Dim objDesencriptado As Object
    Dim objStreamWriter As StreamWriter
    Dim objEncriptado As Object

    Dim dr1 As DataRow
    Dim dr2 As DataRow

    ''' <summary>
    ''' Runs the audit first, then scales the form to mWidht by mHeight and centers it.
    ''' </summary>
    Private Sub frmIar_AuditoriaIar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Auditar()
        'Redimensionar Form
        Dim cls_ResizeForm As New claseResizeForm
        cls_ResizeForm.ResizeForm((Me), mWidht, mHeight)
        Me.CenterToScreen()
        Dim objLogoSierra As New claseLogoSierra
        objLogoSierra.clase_ExhibeLogo()
        ' A failure to load the icon is ignored so the form still opens.
        Try
            Me.Icon = objLogoSierra.clase_icon
        Catch objError As Exception
        End Try
    End Sub
    '
    Friend Sub Auditar()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        'Inicializar

        Me.picAud.Visible = False

        ' Loads vwRec into davRec and datRec.
        Carga_Recetas()

        Verifica_Plus()
        modTotPlus = davPlus.Count
        ' Every vwPlu row counts toward the total, but only matched rows count toward intRec, so
        ' rows Verifica_Plus skips (leading 9, or not five characters) also count here as missing
        ' a recipe; for example, 10 products with 7 matches gives 3.
        modPlus = modTotPlus - intRec


        'Plus Sin Receta
        If modPlus <= 0 Then
            Me.fraRec.Visible = False
        Else
            Me.fraRec.Visible = True
            Me.lblPlus.Text = modPlus.ToString
            Me.picAud.Visible = True 'Prende Marca de Error
        End If

        ' 2 Cargar Pos
        Cargar_Pos()
        modPos = davPos.Count

        'Calcular Posición Plus
        strPlus = "SELECT * FROM vwPlu " & _
                 "WHERE aLen = " & PreparaStr(5)
        ' Reruns the same product query, so modTotPlus comes from a fresh read.
        Cargar_plus()
        modTotPlus = davPlus.Count

        ' One reference row is expected per vwPos row per product; for example, 4 × 10 = 40.
        modTotReg = modPos * modTotPlus 'Registros Totales 

        'Registros Tabla de Referencia
        Cargar_TabRef()
        ' With 37 vwIar rows against 40 expected, lblReg shows 3; a surplus gives a negative
        ' difference, which hides the frame just as zero does.
        modReg = davIar.Count

        'Si Faltan en Tabla de Referencia
        'seguidos de Plus sin Receta
        If modTotReg - modReg <= 0 Then
            Me.fraTr.Visible = False
        Else
            Me.fraTr.Visible = True
            Me.lblReg.Text = (modTotReg - modReg).ToString
            Me.picAud.Visible = True
        End If

        ' The OK message appears only when neither check found a shortfall; any shortfall shows
        ' the incomplete message instead.
        If modPlus <= 0 Then
            'Cuando no hay Plus sin Receta
            If modTotReg - modReg <= 0 Then
                Me.lblMsgOk.Visible = True
                Me.lblMsgInc.Visible = False
            Else
                Me.lblMsgOk.Visible = False
                Me.lblMsgInc.Visible = True
            End If
        Else
            Me.lblMsgOk.Visible = False
            Me.lblMsgInc.Visible = True

        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
    '
    Private Sub Carga_Recetas()
        Try
            cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
            cnnBDOpeRec.Open()
            strRec = "SELECT * FROM vwRec "
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)
            dasRec = New DataSet
            dapRec.Fill(dasRec, "tabIns")
            datRec = dasRec.Tables("tabIns")
            If Not dasRec Is Nothing Then
                davRec = New DataView
                davRec = dasRec.Tables("tabIns").DefaultView
            End If

        Catch objException As Exception
            ' mMet picks how errors are reported: 0 shows a message box, 1 appends to the log
            ' file, and any other value drops the error.
            Select Case mMet
                Case 0 'Alterno a Grabar_ErrLog 
                    MessageBox.Show(objException.Message.ToString)
                Case 1 'Grabar_ErrLog
                    strmsgLog = objException.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            ' The Finally block releases the adapter, dataset and connection whether or not the
            ' load succeeded.
            dapRec.Dispose()
            dasRec.Dispose()
            cnnBDOpeRec.Close()
            cnnBDOpeRec.Dispose()
        End Try

    End Sub
    '
    Private Sub Verifica_Plus()
        strPlus = "SELECT * FROM vwPlu " & _
                 "WHERE aLen = " & PreparaStr(5)
        Cargar_plus()
        intRec = 0
        ' The connection stays open across the loop so each Leer_Rec call can reuse it; it is
        ' closed after the last product.
        cnnBDOpeRec.ConnectionString = modstrcnnBDOpe
        cnnBDOpeRec.Open()

        intMax = davPlus.Count
        For intI = 0 To davPlus.Count - 1
            ' Errors are caught per row, so one bad product is reported and the loop goes on with
            ' the next.
            Try
                dr1 = dasPlus.Tables("tabPlus").Rows(intI)
                strClaveRec = dr1("aPlu")
                ' Only five-character keys that do not start with 9 are looked up, with 5 added in
                ' front as the recipe key, so 01234 is looked up as 501234.
                If Not Mid(strClaveRec, 1, 1) = "9" AndAlso _
                    Len(strClaveRec.Trim) = 5 Then
                    strClaveRec = "5" & strClaveRec
                    Leer_Rec()
                    If bolExisteRec Then
                        intRec = intRec + 1
                    End If
                End If
            Catch objException As Exception
                Select Case mMet
                    Case 0 'Alterno a Grabar_ErrLog 
                        MessageBox.Show(objException.Message.ToString)
                    Case 1 'Grabar_ErrLog
                        strmsgLog = objException.Message.ToString
                        Grabar_ErrLog()
                End Select
            End Try
        Next intI

        cnnBDOpeRec.Close()
        cnnBDOpeRec.Dispose()
    End Sub
    '
    Private Sub Cargar_Pos()
        Try
            dasPos.Clear()
            cnnBDOpePos.ConnectionString = modstrcnnBDOpe
            cnnBDOpePos.Open()
            strPos = "SELECT * FROM vwPos "
            dapPos.SelectCommand = New SqlCommand(strPos, cnnBDOpePos)
            ' A fresh DataSet replaces the cleared one, and davPos becomes its table's
            ' DefaultView, whose Count is the row count Auditar reads.
            dasPos = New DataSet
            dapPos.Fill(dasPos, "tabPos")
            datPos = dasPos.Tables("tabPos")

            If Not dasPos Is Nothing Then
                davPos = New DataView
                davPos = dasPos.Tables("tabPos").DefaultView
            End If
        Catch objException As Exception
            Select Case mMet
                Case 0 'Alterno a Grabar_ErrLog 
                    MessageBox.Show(objException.Message.ToString)
                Case 1 'Grabar_ErrLog
                    strmsgLog = objException.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapPos.Dispose()
            dasPos.Dispose()
            cnnBDOpePos.Close()
            cnnBDOpePos.Dispose()
        End Try
    End Sub
    '
    Private Sub Cargar_plus()
        Try
            ' After a failed open or fill, davPlus still points at the earlier view, whose table
            ' this Clear has just emptied.
            dasPlus.Clear()
            cnnBDOpePlus.ConnectionString = modstrcnnBDOpe
            cnnBDOpePlus.Open()
            dapPlus.SelectCommand = New SqlCommand(strPlus, cnnBDOpePlus)
            dasPlus = New DataSet
            dapPlus.Fill(dasPlus, "tabPlus")
            datPlus = dasPlus.Tables("tabPlus")

            If Not dasPlus Is Nothing Then
                davPlus = New DataView
                davPlus = dasPlus.Tables("tabPlus").DefaultView
            End If
        Catch objException As Exception
            Select Case mMet
                Case 0 'Alterno a Grabar_ErrLog 
                    MessageBox.Show(objException.Message.ToString)
                Case 1 'Grabar_ErrLog
                    strmsgLog = objException.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapPlus.Dispose()
            dasPlus.Dispose()
            cnnBDOpePlus.Close()
            cnnBDOpePlus.Dispose()
        End Try
    End Sub
    '
    Private Sub Cargar_TabRef()
        Try
            dasIar.Clear()
            cnnBDOpeIar.ConnectionString = modstrcnnBDOpe
            cnnBDOpeIar.Open()
            strIar = "SELECT * FROM vwIar "
            dapIar.SelectCommand = New SqlCommand(strIar, cnnBDOpeIar)
            dasIar = New DataSet
            dapIar.Fill(dasIar, "tabIar")
            datIar = dasIar.Tables("tabIar")

            If Not dasIar Is Nothing Then
                davIar = New DataView
                davIar = dasIar.Tables("tabIar").DefaultView
            End If
        Catch objException As Exception
            Select Case mMet
                Case 0 'Alterno a Grabar_ErrLog 
                    MessageBox.Show(objException.Message.ToString)
                Case 1 'Grabar_ErrLog
                    strmsgLog = objException.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            dapIar.Dispose()
            dasIar.Dispose()
            cnnBDOpeIar.Close()
            cnnBDOpeIar.Dispose()
        End Try
    End Sub
    '
    Private Sub Leer_Rec()
        Try
            ' The flag is reset first, so a failed query counts as no recipe.
            bolExisteRec = False
            'Sólo verifica existencia de Receta
            strRec = "SELECT * FROM OpeRec " + "WHERE OpeRec_Cve = @OpeRec_Cve"
            cmdRec = New SqlCommand(strRec, cnnBDOpeRec)
            ' The key goes in as a parameter instead of being joined into the SQL text.
            cmdRec.Parameters.AddWithValue("@OpeRec_Cve", strClaveRec.Trim)
            dapRec.SelectCommand = New SqlCommand(strRec, cnnBDOpeRec)
            darRec = cmdRec.ExecuteReader
            If darRec.HasRows Then
                bolExisteRec = True
            End If
        Catch objException As Exception
            Select Case mMet
                Case 0 'Alterno a Grabar_ErrLog 
                    MessageBox.Show(objException.Message.ToString)
                Case 1 'Grabar_ErrLog
                    strmsgLog = objException.Message.ToString
                    Grabar_ErrLog()
            End Select
        Finally
            cmdRec.Dispose()
            dapRec.Dispose()
            ' Closing the reader lets the next lookup in Verifica_Plus's loop run on the same
            ' connection.
            darRec.Close()
        End Try
    End Sub
    '
    Private Sub Grabar_ErrLog()
        Dim objBitCaja As StreamWriter
        ' The log sits under the drive of the current directory: Mid(CurDir, 1, 2) keeps the drive
        ' letter and colon, such as C:, and True makes each write append.
        objBitCaja = My.Computer.FileSystem.OpenTextFileWriter(Mid(CurDir, 1, 2) + "\SierraDocs\Pdv\Bitacora_Iar.log", True)
        ' Each line starts with a timestamp whose month abbreviation ToUpper turns to capitals.
        objBitCaja.WriteLine(Format(Now, "dd-MMM-yyyy  HH:mm:ss  ").ToUpper + strmsgLog)
        objBitCaja.Close()
    End Sub
    '
    Private Function PreparaStr(ByVal strValor As String) As String
        'funcion que reemplaza apostrofos por caracter "'",
        'cuando el campo contiene dichoes caracteres.
        '
        If strValor.Trim = "" Then
            ' A blank value becomes the unquoted SQL keyword NULL.
            PreparaStr = "NULL"
            Exit Function
        End If
        '
        strValor = Replace(strValor, "'", "''")
        ' Doubling apostrophes keeps the value inside one SQL string literal, so 5 becomes '5' and
        ' it's becomes 'it''s'.
        strValor = "'" + strValor.Trim + "'"
        '
        PreparaStr = strValor
    End Function
End Class
End Namespace
