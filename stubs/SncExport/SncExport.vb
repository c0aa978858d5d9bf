' Stand-in for SNC_Export.exe, the point-of-sale system's export program (a host program that can't be
' had here). Only the call the interface makes: "SNC_Export.exe XXX XXX -S POSB_CSV", run in the
' interface folder, exports the PLU catalog of the POS database \POS\POS-B (same drive as the current
' folder) to \POS\PLUtoCSV.csv. In this stand-in POS-B is a text file, one PLU a line:
' clave|nombre corto|nombre|precio 1|precio 2|precio 3 (prices with a decimal point). The CSV has the
' fixed columns the interface reads: a header line, then plu 1-5, short name 7-18, name 20-43 and the
' prices in cents at 45-51, 53-59 and 82-88.
Module SncExport

    Function Main(ByVal strArgs() As String) As Integer
        If Array.IndexOf(strArgs, "POSB_CSV") < 0 Then
            Console.Error.WriteLine("SNC_Export: solo se exporta POSB_CSV")
            Return 1
        End If
        Dim strPos As String = Mid(CurDir(), 1, 2) & "\POS\"
        If Not File.Exists(strPos & "POS-B") Then
            Console.Error.WriteLine("SNC_Export: no existe " & strPos & "POS-B")
            Return 2
        End If
        Using objCsv As New StreamWriter(strPos & "PLUtoCSV.csv", False)
            objCsv.WriteLine("PLU   CORTO        NOMBRE                   PRECIO1 PRECIO2")
            For Each strLinea As String In File.ReadAllLines(strPos & "POS-B")
                Dim strCampos() As String = (strLinea & "|||||").Split("|"c)
                If strCampos(0).Trim = "" Then Continue For
                Dim chrLinea(87) As Char
                For intI As Integer = 0 To 87 : chrLinea(intI) = " "c : Next
                Poner(chrLinea, 1, 5, strCampos(0))
                Poner(chrLinea, 7, 12, strCampos(1))
                Poner(chrLinea, 20, 24, strCampos(2))
                Poner(chrLinea, 45, 7, Centavos(strCampos(3)))
                Poner(chrLinea, 53, 7, Centavos(strCampos(4)))
                Poner(chrLinea, 82, 7, Centavos(strCampos(5)))
                objCsv.WriteLine(New String(chrLinea))
            Next
        End Using
        Return 0
    End Function

    ' Writes strValor left-aligned at 1-based column intCol, cut to intLen characters.
    Private Sub Poner(ByVal chrLinea() As Char, ByVal intCol As Integer, ByVal intLen As Integer, ByVal strValor As String)
        strValor = strValor.Trim
        For intI As Integer = 0 To Math.Min(intLen, strValor.Length) - 1
            chrLinea(intCol - 1 + intI) = strValor(intI)
        Next
    End Sub

    Private Function Centavos(ByVal strPrecio As String) As String
        Return Format(Math.Round(Val(strPrecio) * 100), "0000000")
    End Function

End Module
