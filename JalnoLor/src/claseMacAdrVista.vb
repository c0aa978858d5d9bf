' Builds numeric codes from the MAC addresses of network adapters whose IPEnabled is False,
' filling the shared modLicMacAdr slots. Licencia_MacAdrVista sets modMac for each such adapter
' and calls Calcular_Licencia, which leaves the hex value of the address in mdblLic. The last six
' decimal digits of that value become the adapter's code.
Imports System
Namespace JalnoLor
Public Class claseMacAdrVista

    Public Sub Licencia_MacAdrVista()

        Dim objMC As System.Management.ManagementClass = New System.Management.ManagementClass("Win32_NetworkAdapterConfiguration")
        Dim objMOC As System.Management.ManagementObject
        Dim objENUM As System.Management.ManagementObjectCollection = objMC.GetInstances
        Dim intI As Integer
        Dim intX As Integer
        Dim strMOC As String

        ' All ten slots are cleared first, so a run with fewer adapters leaves no old codes
        ' behind.
        For intI = 1 To 10
            modLicMacAdr(intI) = ""
        Next
        intX = 0
        For Each objMOC In objENUM
            ' Only adapters without IP enabled are taken, the opposite test of Licencia_MacAdr.
            If objMOC("IPEnabled") = False Then
                ' The Try sits inside the loop: an adapter whose MacAddress is Nothing throws on
                ' ToString, is skipped without being counted, and the scan goes on.
                Try
                    modMac = objMOC("MacAddress").ToString
                    Calcular_Licencia()
                    strMOC = Right(mdblLic.ToString(), 6)
                    intX = intX + 1
                    ' Slots run from 1 to 10, so an eleventh adapter or more is computed but not
                    ' kept.
                    If intX < 11 Then
                        modLicMacAdr(intX) = strMOC
                    End If
                Catch ex As Exception
                End Try
            End If
        Next objMOC

    End Sub

    Private Sub Calcular_Licencia()

        Dim intI As Integer
        Dim intX As Integer
        Dim strLic As String
        Dim strNI As String = "LicPc.key"

        strLic = ""
        For intI = 1 To 6
            ' Every third position starting at 1 takes a hex pair and skips the separator between
            ' pairs: "00:00:00:00:00:FF" becomes "0000000000FF".
            strLic = strLic & Mid(modMac, 2 * (intI - 1) + intI, 2)
        Next intI
        mdblLic = 0
        ' The right-most character has weight 16^0. For "0000000000FF" the sum is 15 + 15*16 =
        ' 255, and Right(...,6) keeps "255".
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
