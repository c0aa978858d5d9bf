Imports System.Data.SqlClient

Namespace JalnoLor
Public Class claseCostoBasico

    Dim cnnBDOpe As New SqlConnection
    Dim cnnBDOpeCdxIns As New SqlConnection
    Dim cmdCdxIns As New SqlCommand
    Dim strCdxIns As String

    Dim dapCdxIns As New SqlDataAdapter
    Dim dasCdxIns As New DataSet
    Dim dr4 As DataRow


    Dim davCdxIns As New DataView
    Dim datCdxIns As New DataTable

    Dim intB As Integer

    Dim strClaveBasico As String

    ' Lo que va a salir de aqui
    Dim decCostoBasico As Decimal

    ''' <summary>
    ''' Key matched against aCve in vwCdx; set it before calling Calcular_CostoBasico, which reads
    ''' it through PreparaString.
    ''' </summary>
    WriteOnly Property ClaveBasico() As String

        Set(ByVal Value As String)

            strClaveBasico = Value

        End Set

    End Property

    ''' <summary>
    ''' Total from the most recent Calcular_CostoBasico call; it is 0 before any call and when no
    ''' row matches.
    ''' </summary>
    ReadOnly Property CostoBasico() As Decimal

        Get

            Return decCostoBasico

        End Get

    End Property

    ''' <summary>
    ''' Fills a DataSet with the vwCdx rows whose aCve equals the key and adds aVol × aPan of each
    ''' row into decCostoBasico, e.g. rows (2, 10.5) and (3, 4) give 21 + 12 = 33.
    ''' </summary>
    Sub Calcular_CostoBasico()

        ' Reset first so a repeated call does not add onto the previous total.
        decCostoBasico = 0

        Try

            cnnBDOpeCdxIns.ConnectionString = modstrcnnBDOpe
            cnnBDOpeCdxIns.Open()

            strCdxIns = "SELECT * FROM vwCdx WHERE aCve = @aCve"

            dapCdxIns.SelectCommand = New SqlCommand(strCdxIns, cnnBDOpeCdxIns)
            ' A blank key is sent as DBNull, and in SQL "aCve = NULL" matches no row, so the cost
            ' stays 0.
            dapCdxIns.SelectCommand.Parameters.AddWithValue("@aCve", PreparaString(strClaveBasico))

            dasCdxIns = New DataSet
            dapCdxIns.Fill(dasCdxIns, "tblCdxIns")


            datCdxIns = dasCdxIns.Tables("tblCdxIns")
            If Not dasCdxIns Is Nothing Then

                davCdxIns = New DataView
                davCdxIns = dasCdxIns.Tables("tblCdxIns").DefaultView

                For intB = 0 To davCdxIns.Count - 1

                    Try

                        dr4 = dasCdxIns.Tables("tblCdxIns").Rows(intB)

                        Try

                            ' A row whose product cannot be computed throws here and the empty
                            ' Catch skips it, so the sum covers only the rows that could be
                            ' multiplied.
                            decCostoBasico = decCostoBasico + (dr4.Item("aVol") * dr4.Item("aPan"))

                        Catch ex As Exception

                        End Try


                    Catch ex As Exception

                    End Try

                Next

            End If

        Catch ex As Exception

            ' Connection or query errors are shown only when mMet is 0; otherwise they pass
            ' silently and the total stays at what was summed so far.
            If mMet = 0 Then MessageBox.Show(ex.Message.ToString)

        Finally

            ' Runs on success and failure alike, so each call releases the adapter, the DataSet
            ' and the connection it opened.
            dapCdxIns.Dispose()

            dasCdxIns.Dispose()

            cnnBDOpeCdxIns.Close()
            cnnBDOpeCdxIns.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Whitespace-only or empty input becomes DBNull, anything else is trimmed; a Nothing argument
    ''' throws on Trim, which the caller's Try catches.
    ''' </summary>
    Private Function PreparaString(ByVal strValor As String) As Object

        If strValor.Trim = "" Then

            Return DBNull.Value

        End If

        Return strValor.Trim

    End Function

End Class
End Namespace
