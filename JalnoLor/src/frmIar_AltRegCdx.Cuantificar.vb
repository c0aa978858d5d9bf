' Turns sales rows into per-position ingredient totals in the OpeCua table, and separately prices
' a recipe by cost category. Cargar_Vta fills dasVta, and Cuantifica_Vta then empties OpeCua and
' runs Cuantifica_Receta once per sale row, passing the row index through intR. Each recipe line
' is handled in one of two ways: a basic (key starting with "4") is expanded into its own
' components through Leer_Bas and Cuantifica_Basico, and any other line is written directly. Every
' write first calls Leer_InsumoCuant to decide between Modifica_InsumoCuant and Alta_InsumoCuant.
' The methods take no parameters, so keys, quantities and flags travel in the fields below, and
' the call order matters.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient

Namespace JalnoLor
Partial Public Class frmIar_AltRegCdx
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Calcular_CostoUnitarioReceta sets ClaveBasico, calls Calcular_CostoBasico, then reads
    ''' CostoBasico to price a basic line.
    ''' </summary>
    Dim claCtoBas As New claseCostoBasico

    ''' <summary>
    ''' Each of these connections gets its ConnectionString, is opened inside one reader method, and
    ''' is closed and disposed in that method's Finally.
    ''' </summary>
    Dim cnnBDOpeInsRec As New SqlConnection
    Dim cnnBDOpeInsBas As New SqlConnection
  Dim cnnBDOpeInsC As New SqlConnection
  Dim cnnBDOpeBas As New SqlConnection
    Dim dapBas As New SqlDataAdapter
    Dim cmdBas As SqlCommand
    Dim darBas As SqlDataReader
    Dim strBas As String

    Dim dapCdxPru As New SqlDataAdapter
    Dim dasCdxPru As New DataSet
    Dim strCdxPru As String
    Dim davCdxPru As DataView
    Dim datCdxPru As DataTable

    Private dapCua As New SqlDataAdapter
    Private strCua As String

    Private davInsRec As DataView
    Private dapInsRec As New SqlDataAdapter
    Private dasInsRec As New DataSet
    Private datInsRec As DataTable
    Private strInsRec As String

    Private davInsBas As DataView
    Private dapInsBas As New SqlDataAdapter
    Private dasInsBas As New DataSet
    Private datInsBas As DataTable
    Private strInsBas As String

    Dim dapInsC As New SqlDataAdapter
    Dim strInsC As String
    Dim cmdInsC As SqlCommand
    Dim darInsC As SqlDataReader

    Dim intJ As Integer
    Dim intR As Integer
    ''' <summary>
    ''' Key of the OpePrm row that Grabar_FechaVenta updates.
    ''' </summary>
    Dim strClavePrm As String = "0001"

    ''' <summary>
    ''' OpeCua key built as position plus ingredient key, so the same ingredient gets a separate row
    ''' for each position.
    ''' </summary>
    Dim strCveInsC As String
    Dim strPrm As String

    Dim strClaveBas As String
    Dim strClavePos As String
    Dim strClaveLoc As String
    Dim strClaveAlm As String

    Dim decCtoRec As Decimal
    Dim decPde As Decimal
    Dim decCto As Decimal
    Dim decCtoBas As Decimal
    Dim decFr As Decimal
    ''' <summary>
    ''' decCanRec is the sold quantity (aCan) of the current sale row, and it multiplies every
    ''' quantity written for that sale.
    ''' </summary>
    Dim decCanRec As Decimal
    ''' <summary>
    ''' decCanBas and decPorDsp hold the basic's volume and waste percentage from the recipe line,
    ''' and Cuantifica_Basico reads them.
    ''' </summary>
    Dim decCanBas As Decimal
    Dim decPorDsp As Decimal

    Dim decCanIns As Decimal
    Dim decUnitIns As Decimal
    ''' <summary>
    ''' Quantity already stored in OpeCua (column ordinal 5), set by Leer_InsumoCuant and read only
    ''' when bolExisteIns is True.
    ''' </summary>
    Dim decCanA As Decimal
    ''' <summary>
    ''' Divisor for a basic's components, read from OpeBas column ordinal 9; it defaults to 1.
    ''' </summary>
    Dim decFar As Decimal
    Dim intKB As Integer

    Dim bolExisteIns As Boolean

    ''' <summary>
    ''' dr2 holds the current recipe line for the outer loops, while dr4 is kept separate so the
    ''' basic expansion doesn't overwrite it.
    ''' </summary>
    Private dr2 As DataRow
    Private dr4 As DataRow


  ''' <summary>
  ''' Each line costs aVol × (1 + aPde/100) × unit price, where the unit price is aPan or, for a
  ''' basic, CostoBasico / decFr; for example aVol 2, aPde 10, aPan 5 gives 11. Line costs are added
  ''' to decCtoMap, decCtoMao or decCtoEqu by the key's first digit, and this method does not zero
  ''' those totals first.
  ''' </summary>
  Private Sub Calcular_CostoUnitarioReceta()
    Try
      strCdxPru = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveRec)
      dapCdxPru.SelectCommand = New SqlClient.SqlCommand(strCdxPru, cnnBDOpeCdxPru)
      dasCdxPru = New DataSet
      dapCdxPru.Fill(dasCdxPru, "tabCdxPru")
      datCdxPru = dasCdxPru.Tables("tabCdxPru")
      If Not dasCdxPru Is Nothing Then
        davCdxPru = New DataView
        davCdxPru = dasCdxPru.Tables("tabCdxPru").DefaultView()
        decCtoRec = 0.0
        intJ = 0
        While intJ <= (davCdxPru.Count - 1)
          Try
            dr2 = dasCdxPru.Tables("tabCdxPru").Rows(intJ)

            Try
              ' A missing or non-numeric aPde counts as no waste.
              decPde = dr2("aPde")
            Catch ex As Exception
              decPde = 0.0
            End Try

            If Mid(dr2("aIns"), 1, 1) = "4" Then
              strClaveBas = dr2("aIns")

              claCtoBas.ClaveBasico = strClaveBas
              claCtoBas.Calcular_CostoBasico()

              decCtoBas = claCtoBas.CostoBasico

              ' decFr starts at 1 so that a basic with no OpeBas row keeps 1, and a stored 0 is
              ' also forced to 1; with CostoBasico 30, decFr 6, aVol 0.5 and aPde 0 the line costs
              ' 2.5.
              decFr = 1.0
              Leer_decFr()
              If decFr = 0 Then decFr = 1.0

              decCto = dr2("aVol") * (1D + (decPde / 100)) * (decCtoBas / decFr)

              ' In this branch the first digit is always 4, so the cost always goes to decCtoMap.
              Select Case Val(Mid(dr2("aIns"), 1, 1))
                Case 0, 1, 4
                  decCtoMap = decCtoMap + decCto
                Case 2
                  decCtoMao = decCtoMao + decCto
                Case 3
                  decCtoEqu = decCtoEqu + decCto
              End Select
            Else
              ' If aVol or aPan can't be converted, the line is skipped without a message and adds
              ' nothing.
              Try
                decCto = dr2("aVol") * (1D + (decPde / 100)) * dr2("aPan")

                Select Case Val(Mid(dr2("aIns"), 1, 1))
                  Case 0, 1, 4
                    decCtoMap = decCtoMap + decCto
                  Case 2
                    decCtoMao = decCtoMao + decCto
                  Case 3
                    decCtoEqu = decCtoEqu + decCto
                End Select
              Catch ex As Exception
              End Try


            End If

          Catch ex As Exception
            ' An error on one line is shown and the loop continues with the next line.
            MessageBox.Show(ex.Message.ToString())
          End Try
          intJ = intJ + 1
        End While
        ' For example, Map 100, Mao 40 and Equ 10, with decPmi 5, modDecUsoHer 3 and modDecInd 10,
        ' give surcharges of 2, 1.2 and 10, for a unit cost of 163.2.
        decCtoDir = decCtoMap + decCtoMao + decCtoEqu
        decManInt = decCtoMao * (decPmi / 100)
        decUsoHer = decCtoMao * (modDecUsoHer / 100)
        decCtoInd = decCtoMap * (modDecInd / 100)
        decCtoUni = decCtoMap + decCtoMao + decCtoEqu + decManInt + decUsoHer + decCtoInd
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message.ToString())
    Finally
      dapCdxPru.Dispose() : dasCdxPru.Dispose()
    End Try
  End Sub
  ''' <summary>
  ''' Copies OpeBas column ordinal 9 into decFr; when no row exists decFr stays unchanged, and when
  ''' the column can't be read as Decimal it becomes 1.
  ''' </summary>
  Private Sub Leer_decFr()
    Try
      Me.cnnBDOpeBas.ConnectionString = modstrcnnBDOpe
      Me.cnnBDOpeBas.Open()
      strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = " & PreparaStr(strClaveBas)
      cmdBas = New SqlClient.SqlCommand(strBas, cnnBDOpeBas)
      dapBas.SelectCommand = New SqlClient.SqlCommand(strBas, cnnBDOpeBas)

      darBas = cmdBas.ExecuteReader()

      If darBas.HasRows Then
        If darBas.Read Then
          Try
            decFr = darBas.GetDecimal(9)
          Catch ex As Exception
            decFr = 1.0
          End Try
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message.ToString)
    Finally
      cmdBas.Dispose() : dapBas.Dispose()
      darBas.Close()
      cnnBDOpeBas.Close() : cnnBDOpeBas.Dispose()
    End Try
  End Sub
  Private Sub Cargar_Vta()
    Try

      dasVta.Clear()
      cnnBDOpeVta.ConnectionString = modstrcnnBDOpe
      cnnBDOpeVta.Open()
      ' When character 89 of modVecFac is "1", only sales of the branch shown in lblNumLoc are
      ' loaded; otherwise every row of vwVta is loaded.
      If Mid(modVecFac, 89, 1) = "1" Then
        strVta = "SELECT * FROM vwVta WHERE aNumSuc = " & PreparaStr(Me.lblNumLoc.Text)
      Else
        strVta = "SELECT * FROM vwVta "
      End If
      dapVta.SelectCommand = New SqlClient.SqlCommand(strVta, cnnBDOpeVta)
      dasVta = New DataSet
      dapVta.Fill(dasVta, "tabVta")
      datVta = dasVta.Tables("tabVta")

      If Not dasVta Is Nothing Then
        davVta = New DataView
        davVta = dasVta.Tables("tabVta").DefaultView()
      End If

    Catch ex As Exception
      MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    Finally
      dapVta.Dispose()
      dasVta.Dispose()
      cnnBDOpeVta.Close()
      cnnBDOpeVta.Dispose()
    End Try
  End Sub
  ''' <summary>
  ''' Reads only the first line of the order file and takes six characters from column 41,
  ''' interpreted as month (1-2), day (3-4) and year (5-6).
  ''' </summary>
  Private Sub Obtener_fecha()
    intReg = 0
    strFecVta = ""
    Try
      ' Any error opening or reading the file is swallowed, which leaves strFecVta empty.
      FileOpen(1, strPathOrder & "\" & strOrder1, OpenMode.Input)
      While Not EOF(1)
        strLinea = LineInput(1)

        If intReg = 0 Then
          strFecVta = Mid(strLinea, 41, 6)
          Exit While
        End If
        intReg = intReg + 1
      End While
    Catch
    Finally
      FileClose(1)
    End Try
    ' The loop exits on the first line before intReg is incremented, so intMax is always 0 here.
    intMax = intReg
    Try
      datFecVta = DateSerial(Val(Mid(strFecVta, 5, 2)), Val(Mid(strFecVta, 1, 2)), Val(Mid(strFecVta, 3, 2)))
      ' An empty string (unreadable or empty file) falls back to today's date, as does any
      ' DateSerial error.
      If strFecVta = "" Then datFecVta = Today

    Catch ex As Exception
      datFecVta = Today
    End Try

  End Sub
  ''' <summary>
  ''' OpeCua is cleared only when there are sales rows, and it is cleared before the loop so each
  ''' run starts from zero instead of adding to earlier totals.
  ''' </summary>
  Private Sub Cuantifica_Vta()
    intMax = davVta.Count
    Parametros_ProgressBar()
    If davVta.Count > 0 Then
      Borrar_CuantVta()
      intI = 0
      While intI <= (davVta.Count - 1)
        PBar1.PerformStep()
        ' Cuantifica_Receta reads its row index from intR rather than from a parameter.
        intR = intI
        Cuantifica_Receta()
        intI = intI + 1
      End While
    End If
    PBar1.Visible = False
  End Sub
  Private Sub Borrar_CuantVta()
    Try
      ' Removes every OpeCua row; the statement text reaches Actualiza_datos through strDatos.
      strCua = "DELETE FROM OpeCua "

      dapCua.InsertCommand = New SqlClient.SqlCommand(strCua, cnnBDOpe)
      strDatos = strCua
      Actualiza_datos()
    Catch ex As Exception
      MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    Finally
      dapCua.Dispose()
    End Try
  End Sub
  ''' <summary>
  ''' For a plain ingredient the new quantity is the stored quantity plus decCanRec × aVol × (1 +
  ''' aPde/100); selling 3 with aVol 0.2 and aPde 5 adds 0.63, so a stored 1.0 becomes 1.63. The
  ''' amount is aPan times that cumulative quantity.
  ''' </summary>
  Private Sub Cuantifica_Receta()
    Try
      dr1 = dasVta.Tables("tabVta").Rows(intR)
      Try
        ' Recipe keys are the sale's aPlu prefixed with "5".
        strClaveRec = "5" & dr1("aPlu")
        strClavePos = dr1("aPos")
        strClaveLoc = dr1("aLoc")
        strClaveAlm = dr1("aAlm")
        decCanRec = dr1("aCan")
        Carga_Receta()
        If Not datInsRec.Rows.Count = 0 Then
          intK = 0
          While intK <= (davInsRec.Count - 1)
            dr2 = dasInsRec.Tables("tabInsRec").Rows(intK)
            Try
              strClaveIns = dr2("aIns")
              If Mid(strClaveIns, 1, 1) = "4" Then
                strClaveBas = strClaveIns
                decCanBas = dr2("aVol")
                Try
                  decPorDsp = dr2("aPde")
                Catch ex As Exception
                  decPorDsp = 0.0
                End Try

                ' Leer_Bas must run first because Cuantifica_Basico divides by the decFar it sets.
                Leer_Bas()

                Cuantifica_Basico()
              Else
                decCanIns = dr2("aVol")
                decUnitIns = dr2("aPan")

                ' Unlike the basic branch, a null aPde here raises, so the line is reported and
                ' skipped.
                decPorDsp = dr2("aPde")

                strCveInsC = strClavePos & strClaveIns
                Leer_InsumoCuant()

                If bolExisteIns Then
                  decCanIns = decCanA + (decCanRec * decCanIns * (1D + (decPorDsp / 100)))
                  decUnitIns = decUnitIns * decCanIns
                  Modifica_InsumoCuant()
                Else
                  decCanIns = decCanRec * decCanIns * (1D + (decPorDsp / 100))
                  decUnitIns = decUnitIns * decCanIns

                  Alta_InsumoCuant()
                End If
              End If
            Catch ex As Exception
              MessageBox.Show(ex.Message.ToString)
            End Try
            intK = intK + 1
          End While
        End If
      Catch ex As Exception
        MessageBox.Show(ex.Message.ToString)
      End Try
    Catch ex As Exception
      MessageBox.Show(ex.Message.ToString)
    End Try
  End Sub

  ''' <summary>
  ''' Loads the recipe lines for strClaveRec into dasInsRec, separate from the dataset used by
  ''' Calcular_CostoUnitarioReceta.
  ''' </summary>
  Private Sub Carga_Receta()
    Try

      cnnBDOpeInsRec.ConnectionString = modstrcnnBDOpe
      cnnBDOpeInsRec.Open()
      strInsRec = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveRec)
      dapInsRec.SelectCommand = New SqlClient.SqlCommand(strInsRec, cnnBDOpeInsRec)
      dasInsRec = New DataSet
      dapInsRec.Fill(dasInsRec, "tabInsRec")
      datInsRec = dasInsRec.Tables("tabInsRec")
      If Not dasInsRec Is Nothing Then
        davInsRec = New DataView
        davInsRec = dasInsRec.Tables("tabInsRec").DefaultView()
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    Finally
      dapInsRec.Dispose()
      dasInsRec.Dispose()
      cnnBDOpeInsRec.Close()
      cnnBDOpeInsRec.Dispose()
    End Try
  End Sub
  ''' <summary>
  ''' Same OpeBas lookup as Leer_decFr, but it writes decFar and resets it to 1 before every read.
  ''' </summary>
  Private Sub Leer_Bas()
    decFar = 1.0
    Try
      Me.cnnBDOpeBas.ConnectionString = modstrcnnBDOpe
      Me.cnnBDOpeBas.Open()
      strBas = "SELECT * FROM OpeBas WHERE OpeBas_Cve = " & PreparaStr(strClaveBas)
      cmdBas = New SqlClient.SqlCommand(strBas, cnnBDOpeBas)
      dapBas.SelectCommand = New SqlClient.SqlCommand(strBas, cnnBDOpeBas)

      darBas = cmdBas.ExecuteReader()

      If darBas.HasRows Then
        If darBas.Read Then
          Try
            decFar = darBas.GetDecimal(9)
          Catch ex As Exception
            decFar = 1.0
          End Try
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message.ToString)
    Finally
      cmdBas.Dispose() : dapBas.Dispose()
      darBas.Close()
      cnnBDOpeBas.Close() : cnnBDOpeBas.Dispose()
    End Try
  End Sub
  ''' <summary>
  ''' Each component quantity is decCanRec × decCanBas × aVol × (1 + decPorDsp/100) / decFar; for
  ''' example sold 2, basic volume 0.5, component aVol 3, waste 10 and decFar 6 give 0.55. The
  ''' separate counter intKB keeps the caller's intK loop intact.
  ''' </summary>
  Private Sub Cuantifica_Basico()
    Carga_Basico()
    If Not datInsBas.Rows.Count = 0 Then
      intKB = 0
      While intKB <= (davInsBas.Count - 1)
        dr4 = dasInsBas.Tables("tabInsBas").Rows(intKB)
        Try
          strClaveIns = dr4("aIns")
          decCanIns = dr4("aVol")
          decUnitIns = dr4("aPan")

          strCveInsC = strClavePos & strClaveIns
          Leer_InsumoCuant()
          If bolExisteIns Then
            ' A decFar of 0 adds no quantity instead of a division by zero.
            If decFar = 0 Then
              decCanIns = decCanA
            Else
              decCanIns = decCanA + (decCanRec * decCanBas * decCanIns * (1D + (decPorDsp / 100)) * (1D / decFar))
            End If
            decUnitIns = decUnitIns * decCanIns
            Modifica_InsumoCuant()
          Else
            If decFar = 0 Then
              decCanIns = 0
            Else
              decCanIns = decCanRec * decCanBas * decCanIns * (1D + (decPorDsp / 100)) * (1D / decFar)
            End If
            decUnitIns = decUnitIns * decCanIns
            Alta_InsumoCuant()
          End If

        Catch ex As Exception
          MessageBox.Show(ex.Message.ToString)
        End Try
        intKB = intKB + 1
      End While
    End If
  End Sub
  ''' <summary>
  ''' Sets bolExisteIns to True whenever a row exists, even if column 5 can't be read (decCanA then
  ''' becomes 0).
  ''' </summary>
  Private Sub Leer_InsumoCuant()
    Try
      ' This is reset first so that a missing row sends the caller down the insert path.
      bolExisteIns = False

      cnnBDOpeInsC.ConnectionString = modstrcnnBDOpe
      cnnBDOpeInsC.Open()

      strInsC = "SELECT * FROM OpeCua  WHERE OpeCua_Cve = " & PreparaStr(strCveInsC)
      cmdInsC = New SqlClient.SqlCommand(strInsC, cnnBDOpeInsC)
      dapInsC.SelectCommand = New SqlClient.SqlCommand(strInsC, cnnBDOpeInsC)

      darInsC = cmdInsC.ExecuteReader()

      If darInsC.HasRows Then
        If darInsC.Read Then
          Try
            decCanA = darInsC.GetDecimal(5)
          Catch ex As Exception
            decCanA = 0.0
          End Try
        End If
        bolExisteIns = True
      End If
    Catch ex As Exception
      ' Errors are rethrown, so the caller's per-line Catch reports them and neither the update
      ' nor the insert runs.
      Throw
    Finally
      cmdInsC.Dispose() : dapInsC.Dispose()
      darInsC.Close()
      cnnBDOpeInsC.Close() : cnnBDOpeInsC.Dispose()
    End Try
  End Sub
  Private Sub Modifica_InsumoCuant()
    Try
      ' Replaces the stored quantity and amount with the new cumulative totals instead of adding
      ' to them.
      strInsC = "UPDATE OpeCua SET OpeCua_Can = " & PreparaStr(decCanIns) & " ,OpeCua_Imp = " & PreparaStr(decUnitIns) & " WHERE OpeCua_Cve = " & PreparaStr(strCveInsC)

      dapInsC.UpdateCommand = New SqlClient.SqlCommand(strInsC, cnnBDOpe)
      strDatos = strInsC
      Actualiza_datos()
    Catch ex As Exception
      MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    Finally
      dapInsC.Dispose()
    End Try
  End Sub
  Private Sub Alta_InsumoCuant()
    Try
      ' The values are positional (key, position, ingredient, location, warehouse, quantity,
      ' amount), so they must match the OpeCua column order.
      Me.strInsC = "INSERT INTO OpeCua VALUES (" & PreparaStr(strCveInsC) & "," & PreparaStr(strClavePos) & "," & PreparaStr(strClaveIns) & "," & PreparaStr(strClaveLoc) & "," & PreparaStr(strClaveAlm) & "," & PreparaStr(decCanIns) & "," & PreparaStr(decUnitIns) & ")"
      Me.dapInsC.InsertCommand = New SqlClient.SqlCommand(strInsC, Me.cnnBDOpe)
      strDatos = Me.strInsC
      Actualiza_datos()

    Catch ex As Exception
      MessageBox.Show("Error al insertar ciudad: " & Err.Number & " " & _
             Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    Finally
      dapInsC.Dispose()
    End Try
  End Sub
  Private Sub Carga_Basico()
    Try

      cnnBDOpeInsBas.ConnectionString = modstrcnnBDOpe
      cnnBDOpeInsBas.Open()

      ' A basic's components are stored in vwCdx under the basic's own key, just like recipe
      ' lines.
      strInsBas = "SELECT * FROM vwCdx WHERE aCve = " & PreparaStr(strClaveBas)
      dapInsBas.SelectCommand = New SqlClient.SqlCommand(strInsBas, cnnBDOpeInsBas)
      dasInsBas = New DataSet

      dapInsBas.Fill(dasInsBas, "tabInsBas")

      datInsBas = dasInsBas.Tables("tabInsBas")

      If Not dasInsBas Is Nothing Then
        davInsBas = New DataView
        davInsBas = dasInsBas.Tables("tabInsBas").DefaultView()
      End If

    Catch ex As Exception
      MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    Finally
      dapInsBas.Dispose()
      dasInsBas.Dispose()
      cnnBDOpeInsBas.Close()
      cnnBDOpeInsBas.Dispose()
    End Try
  End Sub
  Private Sub Grabar_FechaVenta()
    Try
      ' Stores strFechag and the branch number in the parameter row "0001".
      Me.strPrm = "UPDATE OpePrm SET OpePrm_FecVta = " & PreparaStr(Me.strFechag) & " ,OpePrm_UltNumSuc = " & PreparaStr(Me.lblNumLoc.Text) & " WHERE OpePrm_Cve = " & PreparaStr(Me.strClavePrm)
      Me.dapOpe.UpdateCommand = New SqlClient.SqlCommand(Me.strPrm, Me.cnnBDOpe)
      Me.strDatos = Me.strPrm
      Me.Actualiza_datos()

      ' The beep happens only when the update raised no exception.
      Beep()

    Catch ex As Exception
      MessageBox.Show(ex.Message.ToString(), "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
    Finally
      dapOpe.Dispose()
    End Try
  End Sub

End Class
End Namespace
