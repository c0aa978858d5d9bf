' Lets the user view and change the current operating month stored in the OpePrm parameter row
' keyed by strClave. On load, Leer_Parametros reads the stored month, pads it to two digits and
' selects it in the combo and the numeric box; the combo's change handler then keeps lblNum,
' modNomMes and modMesOpe in step. Saving builds an UPDATE in Grabar_parametros, which passes the
' SQL text to Actualiza_datos through strDatos. It then derives the month's last day into modDia
' and records the change before closing.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Drawing

Namespace JalnoLor
Public Class frmIar_ManPer   '(Mantenimiento de Período)

    Private claExhibeLogo As New claseExhibeLogo

#Region " Conexión a la base de datos "

    Dim cnnBDOpe As New SqlConnection
    Dim dapOpe As New SqlDataAdapter
    Dim darOpe As SqlDataReader
    Dim cmdOpe As New SqlCommand
    Dim strPrm As String

    Dim cmdDatos As New SqlCommand
    Dim darDatos As SqlDataReader
    Dim strDatos As String

#End Region

    Dim strMes(12) As String
    ''' <summary>
    ''' Key of the single OpePrm row that this form reads and updates; PreparaStr quotes it before
    ''' it goes into SQL.
    ''' </summary>
    Dim strClave As String = "0001"

    ''' <summary>
    ''' Becomes True only after a row was read and its month was applied to the controls without
    ''' error.
    ''' </summary>
    Dim bolExisteRegistro As Boolean

    Private Sub frmCom_ManPeriodo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Leer_Parametros()

        ' Dismanuye las dimensiones para que se ajuste a cualquier resolución de video
        ' y centra la forma en la pantalla
        Dim objResize As New claseResizeForm
        objResize.ResizeForm(Me, mWidht, mHeight)
        CenterToScreen()

        'LOGOTIPOS IZQUIERDO Y DERECHO EN DISPOSITIVOS TOOLSTRIP Y PANEL (Arriba y Abajo)
        Dim objLogo As New claseLogoSierra
        objLogo.clase_ExhibeLogo()
        Try
            PicLogo.Image = objLogo.clase_picLogo1c
        Catch ecc As Exception
            'Ignora cualquier error en el logotipo
        End Try
        Try
            Me.Icon = objLogo.clase_icon
        Catch ex As Exception
            'Ignora cualquier error del icon de la pantalla
        End Try

    End Sub

    Private Sub nupMes_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nupMes.ValueChanged
        Me.lblNum.Text = Me.nupMes.Value.ToString
    End Sub

    ''' <summary>
    ''' Sets modDia from modMesOpe and modAno. For example, month "02" in year "2024" gives 124 Mod
    ''' 4 = 0, so 29. A month outside 1 to 12 matches no case and leaves modDia unchanged.
    ''' </summary>
    Private Sub Calcular_UltDia()
        Select Case Val(modMesOpe)
            Case 1, 3, 5, 7, 8, 10, 12
                modDia = 31
            Case 4, 6, 9, 11
                modDia = 30
            Case 2 ' Febrero, hay que checar AÑO BISIESTO
                If (Val(modAno) - 1900) Mod 4 = 0 Then
                    modDia = 29
                Else
                    modDia = 28
                End If
        End Select

    End Sub

    Private Sub Leer_Parametros()
        Try
            bolExisteRegistro = False
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & PreparaStr(strClave)

            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader

            If darOpe.HasRows Then
                If darOpe.Read Then
                    Try
                        ' Column 7 is read by position as a string, so the column order of OpePrm
                        ' matters. A one-digit value such as "3" is padded to "03" on the next
                        ' line.
                        modMesOpe = darOpe.GetString(7)
                        modMesOpe = StrDup(2 - Len(modMesOpe.Trim), "0") & modMesOpe.Trim
                        ' Selecting index 2 for "03" also fires cmbMes_SelectedIndexChanged, which
                        ' rewrites lblNum, modNomMes and modMesOpe. An out-of-range month throws
                        ' here and is reported by the inner catch, leaving bolExisteRegistro
                        ' False.
                        cmbMes.SelectedIndex = Val(modMesOpe) - 1
                        nupMes.Value = CDec(Val(modMesOpe))

                        bolExisteRegistro = True
                    Catch ex As Exception
                        MessageBox.Show(ex.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, "Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()

            If darOpe IsNot Nothing Then
                darOpe.Close()
            End If
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    Private Sub Actualiza_datos()
        Try
            cnnBDOpe.ConnectionString = modstrcnnBDOpe
            cnnBDOpe.Open()

            ' Actualiza el catálogo de período
            cmdDatos = New SqlCommand(strDatos, cnnBDOpe)
            cmdDatos.ExecuteNonQuery()

        Catch ex As Exception
            ' The error is shown and rethrown, so the click handler neither logs nor closes.
            MessageBox.Show("Error al actualizar datos:" & Err.Number & " " & Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Throw
        Finally
            cmdDatos.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    Private Sub Grabar_parametros()
        Try
            ' The stored month is the combo index plus one, passed through PreparaStr, so index 2
            ' is written as '3'.
            strPrm = "UPDATE OpePrm SET " & _
                "OpePrm_Per = " & PreparaStr(cmbMes.SelectedIndex + 1) & " " & _
                "WHERE OpePrm_Cve = " & PreparaStr(strClave)
            dapOpe.UpdateCommand = New SqlCommand(strPrm, cnnBDOpe)
            ' Actualiza_datos executes whatever text is in strDatos, so it must be set before the
            ' call.
            strDatos = strPrm
            Actualiza_datos()

            Beep()
        Catch ex As Exception
            Throw
        Finally
            dapOpe.Dispose()
        End Try
    End Sub

    Private Function PreparaStr(ByVal strValor As String) As String
        ' Blank or all-space input becomes the unquoted keyword NULL. Otherwise embedded quotes
        ' are doubled and the trimmed value is wrapped in single quotes, so ab'c becomes 'ab''c'.
        If strValor.Trim = "" Then
            strValor = "NULL"
            Return strValor
        Else
            strValor = Replace(strValor, "'", "''")
            strValor = "'" & strValor.Trim & "'"
            Return strValor
        End If
    End Function

    Private Sub GuardarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GuardarToolStripButton.Click
        ' Calcular_UltDia relies on modMesOpe already set by the combo handler, and strTipo and
        ' strActividad must be set before Registra_seguridad runs. The empty catch below adds no
        ' message of its own.
        Try
            Grabar_parametros()
            Calcular_UltDia()
            strTipo = "M"
            strActividad = "Modificación: a período " & modMesOpe
            Registra_seguridad()
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmbMes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMes.SelectedIndexChanged
        Me.lblNum.Text = CStr(Me.cmbMes.SelectedIndex + 1)
        modNomMes = Me.cmbMes.SelectedItem
        modMesOpe = Me.lblNum.Text
        ' Pads to two digits, so choosing the fourth month gives "04", the same format
        ' Leer_Parametros produces.
        modMesOpe = StrDup(2 - Len(modMesOpe.Trim), "0") & modMesOpe.Trim
    End Sub

End Class
End Namespace
