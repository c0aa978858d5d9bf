Imports System.IO

''' <summary>
''' S4 and S5: the two upgrade paths of the operations database, each on a new BDOpe made from the
''' program's own script through the SQL Server stand-in.
''' </summary>
Public Class ActualizaBDOpeTests
    Implements IDisposable

    Private Const strBD As String = "BDOpe_000009_2026"
    Private ReadOnly strProgramas As String = Path.Combine(Path.GetTempPath(), "jalnolor-pf")

    Public Sub New()
        Entorno.Preparar()
        Entorno.CrearBase(strBD, "BDOpe.sql")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Entorno.BorrarBase(strBD)
        If Directory.Exists(strProgramas) Then Directory.Delete(strProgramas, True)
    End Sub

    Private Function Marcas() As Integer
        Dim strVector As String = Entorno.Leer(strBD, "SELECT OpeVersion_Vector FROM OpeVersion").Rows(0)(0).ToString
        Return Left(strVector, 100).Count(Function(c) c = "1"c)
    End Function

    <Fact>
    Public Sub S4_AutVerOpe_lleva_la_base_nueva_a_la_version_vigente()
        ' Step 40 reads the SAT product catalog from the Program Files folder of the installation.
        Dim strTxtSat As String = Path.Combine(strProgramas, "SoftEjemplo", "Facturación", "TxtSat")
        Directory.CreateDirectory(strTxtSat)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TxtSat", "c_ClaveProdServ.csv"), Path.Combine(strTxtSat, "c_ClaveProdServ.csv"))
        Environment.SetEnvironmentVariable("processor_architecture", "x86")
        Environment.SetEnvironmentVariable("programfiles", strProgramas)

        Dim claActBDOpe As New dllActualizaBDOpe.claActBDOpe
        Assert.Equal("False", claActBDOpe.AutVerOpe(modstrcnnBDCnt, Entorno.Cadena(strBD)))

        Assert.Equal(44, Marcas())
        Assert.Equal(5, Entorno.Leer(strBD, "SELECT * FROM OpeCbc").Rows.Count)
        Assert.Equal("01010101", Entorno.Leer(strBD, "SELECT aCve FROM vwCatSat ORDER BY aCve").Rows(0)(0).ToString.Trim)
        Assert.Equal("BNM840515VB1", Entorno.Leer(strBD, "SELECT OpeSatBan_Rfc FROM OpeSatBan WHERE OpeSatBan_Cve = '002'").Rows(0)(0).ToString.Trim)
        ' A second run finds every step done and still reports no mismatch.
        Assert.Equal("False", claActBDOpe.AutVerOpe(modstrcnnBDCnt, Entorno.Cadena(strBD)))
    End Sub

    <Fact>
    Public Sub S5_Verifica_Version_acepta_la_base_nueva_y_rechaza_una_de_otra_version()
        modstrcnnBDOpe = Entorno.Cadena(strBD)
        Entorno.ResponderMensajes()
        Dim claActualiza As New claseActualizaBDOpe
        claActualiza.Verifica_Version()
        Assert.False(claActualiza.bolAutVersion)
        Assert.Equal(34, Marcas())
        Assert.Empty(Entorno.Mensajes)

        ' A database marked by a newer step than this build knows is refused with the code's message.
        Entorno.Ejecutar(strBD, "UPDATE OpeVersion SET OpeVersion_Vector = @p0", StrDup(35, "1") & StrDup(215, "0"))
        claActualiza.Verifica_Version()
        Assert.True(claActualiza.bolAutVersion)
        Assert.Contains("no puede operar con esta Base de Datos", Entorno.Mensajes(0))
    End Sub

End Class
