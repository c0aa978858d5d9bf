Imports System.Reflection

''' <summary>
''' S4 and S5: the two upgrade paths of the operations database, each on a new BDOpe made from the
''' program's own script through the SQL Server stand-in, on the install that start.sh lays out.
''' </summary>
Public Class ActualizaBDOpeTests
    Implements IDisposable

    Private Const strBD As String = "BDOpe_000009_2026"

    Public Sub New()
        Entorno.Preparar()
        InicioTests.Instalar()
        Entorno.CrearBase(strBD, "BDOpe.sql")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Entorno.BorrarBase(strBD)
        InicioTests.Desinstalar()
    End Sub

    Private Function Marcas() As Integer
        Dim strVector As String = Entorno.Leer(strBD, "SELECT OpeVersion_Vector FROM OpeVersion").Rows(0)(0).ToString
        Return Left(strVector, 100).Count(Function(c) c = "1"c)
    End Function

    ''' <summary>
    ''' Load's order on one database: the library's AutVerOpe (step 40 reads the SAT product catalog
    ''' from Program Files), then the main form's own Verifica_Version, and the form stays open.
    ''' </summary>
    <Fact>
    Public Sub S4_AutVerOpe_y_luego_Verifica_Version_del_menu_aceptan_la_base_nueva()
        Environment.SetEnvironmentVariable("processor_architecture", "x86")
        Dim claActBDOpe As New dllActualizaBDOpe.claActBDOpe
        Assert.Equal("False", claActBDOpe.AutVerOpe(modstrcnnBDCnt, Entorno.Cadena(strBD)))

        Assert.Equal(44, Marcas())
        Assert.Equal(5, Entorno.Leer(strBD, "SELECT * FROM OpeCbc").Rows.Count)
        Assert.Equal("01010101", Entorno.Leer(strBD, "SELECT aCve FROM vwCatSat ORDER BY aCve").Rows(0)(0).ToString.Trim)
        Assert.Equal("BNM840515VB1", Entorno.Leer(strBD, "SELECT OpeSatBan_Rfc FROM OpeSatBan WHERE OpeSatBan_Cve = '002'").Rows(0)(0).ToString.Trim)
        ' A second run finds every step done and still reports no mismatch.
        Assert.Equal("False", claActBDOpe.AutVerOpe(modstrcnnBDCnt, Entorno.Cadena(strBD)))

        modstrBDOpe = strBD
        modstrcnnBDOpe = Entorno.Cadena(strBD)
        Entorno.ResponderMensajes()
        Dim frm As New frmIar_MenuPrincipal
        GetType(frmIar_MenuPrincipal).GetMethod("Verifica_Version", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
        Assert.Empty(Entorno.Mensajes)
        Assert.False(frm.IsDisposed)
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

        ' A database whose vector stops before step 34 (marked by an older version) is refused with the code's message.
        Entorno.Ejecutar(strBD, "UPDATE OpeVersion SET OpeVersion_Vector = @p0", StrDup(33, "1"))
        claActualiza.Verifica_Version()
        Assert.True(claActualiza.bolAutVersion)
        Assert.Contains("no puede operar con esta Base de Datos", Entorno.Mensajes(0))
    End Sub

End Class
