' Stand-in for the ZipForge archiver component (ComponentAce.Compression.ZipForge), outside code that
' can't be had here. Only the members the program calls (opening the day's backup and extracting files
' from it); the work is handed on to System.IO.Compression.
Namespace ComponentAce.Compression.ZipForge

Public Class ZipForge
    Private zipArchivo As ZipArchive

    Public Property FileName() As String
    Public Property BaseDir() As String

    ' The program opens the backup only to read it (FileMode.Open).
    Public Sub OpenArchive(ByVal fileMode As FileMode)
        zipArchivo = ZipFile.OpenRead(FileName)
    End Sub

    ' Extracts under BaseDir, with the entry's path, each entry whose file name matches the mask
    ' (* and ?, any case), overwriting files already there.
    Public Sub ExtractFiles(ByVal fileMask As String)
        Dim rgxMascara As New Regex("^" & Regex.Escape(fileMask).Replace("\*", ".*").Replace("\?", ".") & "$", RegexOptions.IgnoreCase)

        For Each zipEntrada As ZipArchiveEntry In zipArchivo.Entries
            If zipEntrada.Name <> "" AndAlso rgxMascara.IsMatch(zipEntrada.Name) Then
                Dim strDestino As String = Path.Combine(BaseDir, zipEntrada.FullName)
                Directory.CreateDirectory(Path.GetDirectoryName(strDestino))
                zipEntrada.ExtractToFile(strDestino, True)
            End If
        Next
    End Sub

    Public Sub CloseArchive()
        If zipArchivo IsNot Nothing Then
            zipArchivo.Dispose()
            zipArchivo = Nothing
        End If
    End Sub
End Class

End Namespace
