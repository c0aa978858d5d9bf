Imports System.Data.SqlClient
Imports System.IO
Imports System.Math

Namespace JalnoLor
Partial Public Class frmIar_AltRegCdx
    Inherits System.Windows.Forms.Form

    'Objeto de tipo DataAdapter para el manejo de la informacion
    Private dapCompras As SqlDataAdapter
    Private strCompras As String

    Private Sub Grabar_CdxCntU()
        '---Reg cdx a cnt------
        cnnBDCnt.ConnectionString = modstrcnnBDCnt
        cnnBDCnt.Open()
        For intI = 0 To davCdx2.Count - 1
            Try
                strCtaContab = davCdx2.Item(intI).Item("aCta")
            Catch ex As Exception
                strCtaContab = ""
            End Try
            Try
                strNomCta = davCdx2.Item(intI).Item("aNom")
            Catch ex As Exception
                strNomCta = ""
            End Try
            Try
                strDes = davCdx2.Item(intI).Item("aDes")
            Catch ex As Exception
                strDes = 0
            End Try
            Try
                strRef = davCdx2.Item(intI).Item("aRef")
            Catch ex As Exception
                strRef = 0
            End Try
            Try
                decDeb = davCdx2.Item(intI).Item("aDeb")
            Catch ex As Exception
                decDeb = 0
            End Try
            Try
                decHab = davCdx2.Item(intI).Item("aHab")
            Catch ex As Exception
                decHab = 0
            End Try
            Try
                strUuid = davCdx2.Item(intI).Item("aUuidCdx")
            Catch ex As Exception
                strUuid = 0
            End Try
            Try
                strRfc = davCdx2.Item(intI).Item("aRfccdx")
            Catch ex As Exception
                strRfc = ""
            End Try
            Try
                decTca = davCdx2.Item(intI).Item("aTcCdx")
            Catch ex As Exception
                decTca = 0
            End Try


            '''nota 21may2013, agregue tca 
            strCompras = "INSERT INTO CntCdx VALUES (" & PreparaStr(strClavePol) & "," & PreparaStr(strCtaContab) & "," & PreparaStr(strNomCta) & ","
            strCompras = strCompras & PreparaStr(strDes) & "," & PreparaStr(strRef) & "," & PreparaStr(decDeb) & ","
            strCompras = strCompras & PreparaStr(decHab) & "," & PreparaStr(strUuid) & "," & PreparaStr(strRfc) & "," & PreparaStr(decTca) & ")"

            dapCompras.InsertCommand = New System.Data.SqlClient.SqlCommand(strCompras, cnnBDCnt)

            strDatos = strCompras : Actualiza_DatosCnt2()
        Next

        cnnBDCnt.Close()
        cnnBDCnt.Dispose()
    End Sub

    Private Sub Actualizar_PolizaEnDoc()
        Try
            Try
                If Mid(modVecFac, 89, 1) = "1" Then
                    strDoc = "UPDATE OpeDoc SET OpeDoc_Pol = " & PreparaStr(strClavePol) & " WHERE OpeDoc_Tip = " & PreparaStr("V") & " AND OpeDoc_Fec = " & PreparaStr(strFec) & " AND OpeDoc_NumSuc = " & PreparaStr(Me.lblNumLoc.Text)
                Else
                    strDoc = "UPDATE OpeDoc SET OpeDoc_Pol = " & PreparaStr(strClavePol) & " WHERE OpeDoc_Tip = " & PreparaStr("V") & " AND OpeDoc_Fec = " & PreparaStr(strFec)
                End If
                dapDoc.UpdateCommand = New System.Data.SqlClient.SqlCommand(strDoc, cnnBDOpe)
                strDatos = strDoc : Actualiza_datos()
            Catch ex As Exception
                Select Case mMet
                    Case 0
                        MessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Case 1
                        strMsgLog = ex.Message.ToString : Grabar_ErrLog()
                End Select
            End Try

        Finally
            dapInsC.Dispose()
        End Try
    End Sub

    Private Sub Grabar_ErrLog()
        Dim strlRuta As String = Mid(CurDir(), 1, 2)
        Dim OpenBit As System.IO.StreamWriter
        OpenBit = My.Computer.FileSystem.OpenTextFileWriter(strlRuta + "\SierraDocs\Pdv" & "\Bitacora_Iar.log", True)
        OpenBit.WriteLine((Format(Now, "dd-MMM-yyyy  HH:mm:ss  ")).ToUpper + strMsgLog, False)
        OpenBit.Close()

    End Sub

    Private Sub AyudaToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AyudaToolStripButton.Click
        Try
            Dim frm As New frmIar_Información2
            frm.ShowDialog()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RegistrarToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegistrarToolStripButton.Click
        Iniciar_Proceso()
    End Sub
End Class
End Namespace
