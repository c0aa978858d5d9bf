Namespace JalnoLor
Public Class claseExhibeLogo

    ''' <summary>
    ''' Each image field is Nothing when its file could not be loaded, so check before drawing with
    ''' it.
    ''' </summary>
    Public clase_imgLogo As System.Drawing.Image
    Public clase_imgLogoG As System.Drawing.Image
    Public clase_imgLogoS As System.Drawing.Image
    Public clase_imgSierra As System.Drawing.Image
    Public clase_imgSierraNet As System.Drawing.Image

    ''' <summary>
    ''' Loads five images from the paths in the mod* variables; each load has its own Try, so one
    ''' missing or unreadable file only leaves that field Nothing while the others still load.
    ''' </summary>
    Sub clase_ExhibeLogo()

        Try

            ' Image.FromFile keeps the file open until the image is disposed.
            clase_imgLogo = Image.FromFile(modLogoChico)

        Catch ex As Exception

            clase_imgLogo = Nothing

        End Try

        Try

            clase_imgLogoG = Image.FromFile(modLogoGrande)

        Catch ex As Exception

            clase_imgLogoG = Nothing

        End Try

        Try

            clase_imgLogoS = Image.FromFile(modLogoSolo)

        Catch ex As Exception

            clase_imgLogoS = Nothing

        End Try

        Try

            clase_imgSierra = Image.FromFile(modLogoSierra)

        Catch ex As Exception

            clase_imgSierra = Nothing

        End Try

        Try

            clase_imgSierraNet = Image.FromFile(modSierraNet)

        Catch ex As Exception

            clase_imgSierraNet = Nothing

        End Try

    End Sub

End Class
End Namespace
