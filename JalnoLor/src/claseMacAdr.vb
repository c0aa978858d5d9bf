' Turns the MAC address of each IP-enabled network adapter into a short numeric code kept in the
' shared modLicMacAdr slots. Licencia_MacAdr walks the WMI adapter list, puts each address in
' modMac and calls Calcular_Licencia, which writes the number to mdblLic. It then keeps the last
' six decimal digits of that number, so modMac and mdblLic are module-level values passed between
' the two steps.
Imports System
Namespace JalnoLor
Public Class claseMacAdr

    Public Sub Licencia_MacAdr()

        Dim objMC As System.Management.ManagementClass = New System.Management.ManagementClass("Win32_NetworkAdapterConfiguration")
        Dim objMOC As System.Management.ManagementObject
        Dim objENUM As System.Management.ManagementObjectCollection = objMC.GetInstances
        Dim intT As Integer
        Dim intI As Integer
        Dim strMOC As String
        ' Slots 1 to 10 are blanked first, so codes from an earlier call do not linger.
        For intT = 1 To 10
            modLicMacAdr(intT) = ""
        Next
        intI = 0
        ' The Try wraps the whole loop, so one failing adapter ends the scan and keeps only the
        ' codes found before it.
        Try
            For Each objMOC In objENUM
                If objMOC("IPEnabled") = True Then
                    modMac = objMOC("MacAddress").ToString
                    Calcular_Licencia()
                    strMOC = Right(mdblLic.ToString(), 6)
                    intI = intI + 1
                    ' Only the first ten adapters are stored; later ones are computed and dropped.
                    If intI < 11 Then
                        modLicMacAdr(intI) = strMOC
                    End If
                End If
            Next objMOC
        Catch ex As Exception
        End Try

    End Sub

    Private Sub Calcular_Licencia()

        Dim intI As Integer
        Dim intX As Integer
        Dim strLic As String
        Dim strNI As String = "LicPc.key"

        strLic = ""
        For intI = 1 To 6
            ' Start positions 1, 4, 7, 10, 13 and 16 take the six hex pairs and skip the
            ' separators, so "00:00:00:00:01:0A" gives "00000000010A".
            strLic = strLic & Mid(modMac, 2 * (intI - 1) + intI, 2)
        Next intI
        mdblLic = 0
        ' Reads the twelve characters right to left as base 16: "00000000010A" gives 10 + 1*256 =
        ' 266, stored as "266". Only upper-case A to F are matched; every other character goes
        ' through Val.
        For intI = 1 To 12
            intX = 13 - intI
            If Mid(strLic, intX, 1) = "A" Then
                mdblLic = mdblLic + 10 * (16 ^ (intI - 1))
            ElseIf Mid(strLic, intX, 1) = "B" Then
                mdblLic = mdblLic + 11 * (16 ^ (intI - 1))
            ElseIf Mid(strLic, intX, 1) = "C" Then
                mdblLic = mdblLic + 12 * (16 ^ (intI - 1))
            ElseIf Mid(strLic, intX, 1) = "D" Then
                mdblLic = mdblLic + 13 * (16 ^ (intI - 1))
            ElseIf Mid(strLic, intX, 1) = "E" Then
                mdblLic = mdblLic + 14 * (16 ^ (intI - 1))
            ElseIf Mid(strLic, intX, 1) = "F" Then
                mdblLic = mdblLic + 15 * (16 ^ (intI - 1))
            Else
                mdblLic = mdblLic + Val(Mid(strLic, intX, 1)) * (16 ^ (intI - 1))
            End If
        Next intI

    End Sub

End Class
End Namespace
