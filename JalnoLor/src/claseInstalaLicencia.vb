Namespace JalnoLor
Public Class claseInstalaLicencia

    ''' <summary>
    ''' The first two characters of the current directory, e.g. "C:", so the license folder is
    ''' looked for on the drive the program runs from.
    ''' </summary>
    Private strPathLics As String = Mid(CurDir(), 1, 2) & "\SierraLics\SS*.key"
    Private strLicSS As String
    Private strLicSS1 As String
    Private strFue As String
    Private strDes As String

    Private intI As Integer
    Private intJ As Integer

    ''' <summary>
    ''' Counts the files that match SS*.key; only when there is exactly one is it copied to
    ''' WinLic\SS000000.key, replacing any file already there. None or several copy nothing, and
    ''' copy errors are ignored.
    ''' </summary>
    Sub Instala_licencia()

        intI = 0
        strLicSS = Dir(strPathLics)  ' Retrieve the first entry.

        ' The length converts to Boolean, so any non-empty name counts as found.
        If Len(strLicSS) Then   ' If it exists
            intI = intI + 1
            strLicSS1 = strLicSS
            Do While Len(strLicSS)   ' Start the loop.

                ' Dir with no argument continues the last pattern and returns "" when no entries
                ' are left, which ends the loop.
                strLicSS = Dir() ' Get next entry.

                If Len(strLicSS) Then
                    intI = intI + 1
                End If

            Loop
        End If


        If intI = 1 Then

            Try

                strFue = Mid(CurDir(), 1, 2) & "\SierraLics\" & strLicSS1
                strDes = Mid(CurDir(), 1, 2) & "\WinLic\SS000000.key"

                FileCopy(strFue, strDes)

            Catch ex As Exception

            End Try

        End If

    End Sub

End Class
End Namespace
