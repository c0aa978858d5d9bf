Imports System.Globalization
Imports System.Threading

''' <summary>
''' The start (S1, S2) refuses to run unless the short date pattern is one the program can read;
''' claseValidarFormatoFecha is the rule behind that check.
''' </summary>
Public Class ValidarFormatoFechaTests

    Private Shared Function Valida(ByVal strIdioma As String, ByVal strPatron As String) As Boolean
        Dim culOriginal As CultureInfo = Thread.CurrentThread.CurrentCulture
        Dim culPrueba As New CultureInfo(strIdioma)
        culPrueba.DateTimeFormat.ShortDatePattern = strPatron
        Thread.CurrentThread.CurrentCulture = culPrueba
        Try
            mMet = 2
            Dim claValida As New claseValidarFormatoFecha
            claValida.ValidaFormatoFecha()
            Return claValida.bolAutorizaFecha
        Finally
            Thread.CurrentThread.CurrentCulture = culOriginal
            mMet = 0
        End Try
    End Function

    <Fact>
    Public Sub Cada_idioma_acepta_solo_su_formato()
        Assert.True(Valida("es-MX", "dd/MM/yyyy"))
        Assert.False(Valida("es-MX", "MM/dd/yyyy"))
        Assert.True(Valida("en-US", "MM/dd/yyyy"))
        Assert.False(Valida("en-US", "dd/MM/yyyy"))
        Assert.True(Valida("fr-FR", "MM/dd/yyyy"))
        Assert.False(Valida("fr-FR", "yyyy-MM-dd"))
    End Sub

End Class
