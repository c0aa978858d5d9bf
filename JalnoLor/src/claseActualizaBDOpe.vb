' Brings the SQL Server database reached through Module1.modstrcnnBDOpe up to the schema this
' program needs, and reports whether it got there. Verifica_Version walks 34 numbered steps in a
' fixed order. Before each step, Leer_TablaVersion reloads the character vector kept in
' OpeVersion. A step runs only when its position shows it has not been applied: exactly "0" for
' some steps, anything but "1" for most. After its statements run, the step writes "1" at its
' position and stores the whole vector back. Schema statements go through Actualiza_BDOpe on
' cnnBDOpe from the shared field strVersion. Row inserts and deletes go through Actualiza_datos on
' cnnBDOpeDat from strDat, and both paths quote values with PreparaStr. Leer_Parametros must run
' before step 31 uses the values it loads, and Validar_Version runs last, leaving its verdict in
' bolError for callers of bolAutVersion.
Imports System.Data.SqlClient

Namespace JalnoLor
''' <summary>
''' Keeps all working state in private fields. Apart from PreparaStr, no method takes parameters or
''' returns a value. Each method reads the fields its caller set and leaves its results in fields
''' for the next one, so one instance serves one Verifica_Version call at a time.
''' </summary>
Public Class claseActualizaBDOpe
    ''' <summary>
    ''' Connection for schema statements and for reading OpeVersion and OpePrm. Every method that
    ''' uses it sets its connection string, opens it, and closes and disposes it in Finally. It is
    ''' therefore never open between calls and must be configured again before each use.
    ''' </summary>
    Private cnnBDOpe As New SqlConnection
    ''' <summary>
    ''' Second connection, used only by Actualiza_datos for row inserts and deletes. It receives the
    ''' same connection string as cnnBDOpe, so both reach the same database.
    ''' </summary>
    Private cnnBDOpeDat As New SqlConnection

    Private dapVersion As New SqlDataAdapter
    Private dasVersion As New DataSet
    ''' <summary>
    ''' Replaced by a new command for every read and every statement, and disposed in the Finally of
    ''' the method that created it.
    ''' </summary>
    Private cmdVersion As New SqlCommand
    ''' <summary>
    ''' Reader over OpeVersion opened by Leer_TablaVersion; only the first column of the first row
    ''' is used.
    ''' </summary>
    Private darVersion As SqlDataReader

    ''' <summary>
    ''' SQL text that Actualiza_BDOpe executes. Leer_TablaVersion also writes its own SELECT here.
    ''' In Verifica_Version, each statement is therefore assigned after the read that precedes its
    ''' step and right before the call that runs it.
    ''' </summary>
    Private strVersion As String
    ''' <summary>
    ''' One character per upgrade step: position n holds "1" once step n has been applied. It is
    ''' loaded from OpeVersion, changed in memory with the Mid$ statement, and written back whole
    ''' after each step.
    ''' </summary>
    Private strVector As String
    Private strVectorZero As String

    Private dapOpe As New SqlDataAdapter
    Private dasOpe As New DataSet
    ''' <summary>
    ''' Reader over the OpePrm row in Leer_Parametros. Values are taken by ordinal, so their meaning
    ''' depends on the physical column order of OpePrm.
    ''' </summary>
    Private darOpe As SqlDataReader
    Private cmdOpe As New SqlCommand
    Private davOpe As New DataView

    Private strOpe As String

    Private dapDat As New SqlDataAdapter
    Private dasDat As New DataSet
    Private cmdDat As New SqlCommand
    Private darDat As SqlDataReader

    ''' <summary>
    ''' SQL text for Actualiza_datos. Alta_Combo, Alta_Registro, Borrar_TablaRegimenes and
    ''' Alta_De_UrlAsignado each set it right before calling that method.
    ''' </summary>
    Private strDat As String

    ''' <summary>
    ''' Number of "1" marks that Validar_Version counts in positions 1 to 34.
    ''' </summary>
    Private intVer As Integer
    Private intKont As Integer
    Private intI As Integer

    ''' <summary>
    ''' Key of the OpePrm row that Leer_Parametros loads. Step 23 filters its own OpePrm update on
    ''' the same literal, written out, rather than on this field.
    ''' </summary>
    Private strClave As String = "0001"
    ''' <summary>
    ''' Failure flag written by Leer_TablaVersion, Actualiza_BDOpe and Validar_Version.
    ''' Validar_Version writes it last in Verifica_Version, so afterwards the flag reflects only the
    ''' mark count. Failures of single statements that were shown earlier do not survive in it.
    ''' </summary>
    Private bolError As Boolean

    ''' <summary>
    ''' strCve, strOrd and strDes are the three values Alta_Combo inserts. strCve keeps its value
    ''' between calls, so the combo routines set it only when the group changes.
    ''' </summary>
    Private strCve As String
    Private strDes As String
    ''' <summary>
    ''' Value of the last OpeCbc column written by Alta_Registro, alongside strCve, strDes and
    ''' decTc.
    ''' </summary>
    Private strSta As String
    Private strOrd As String
    ''' <summary>
    ''' SELECT text that Leer_Parametros builds for the OpePrm row.
    ''' </summary>
    Private strPrm As String

    Private decImp As Decimal
    ''' <summary>
    ''' Value of the third column of the OpeCbc insert in Alta_Registro. PreparaStr receives it in
    ''' text form, so 0 becomes '0' rather than NULL.
    ''' </summary>
    Private decTc As Decimal

    ''' <summary>
    ''' Three-character code that moves through step 31. Leer_Parametros takes it from characters 98
    ''' to 100 of Module1.modVecFac. Step 31 stamps it into OpeDoc, OpeAnv and OpeIar and uses it as
    ''' the OpeSuc key. Alta_De_UrlAsignado then replaces it with characters 98 to 100 of strVecFac.
    ''' </summary>
    Private strLoc As String
    ''' <summary>
    ''' Set to "" before each use, so PreparaStr turns it into NULL in both statements that carry
    ''' it.
    ''' </summary>
    Private strNomLoc As String
    ''' <summary>
    ''' Ordinal 71 of the OpePrm row, trimmed. It falls back to "" when that read fails, which
    ''' PreparaStr later turns into NULL.
    ''' </summary>
    Private strUrl As String
    ''' <summary>
    ''' Ordinal 69 of the OpePrm row, trimmed, with "00000000" as its fallback. It is stored as
    ''' OpeSuc_Sup.
    ''' </summary>
    Private strVecSup As String
    ''' <summary>
    ''' Ordinal 4 of the OpePrm row, trimmed, with "0" as its fallback. It is stored as
    ''' OpeSuc_IvaInc.
    ''' </summary>
    Private strIvi As String
    ''' <summary>
    ''' Ordinal 32 of the OpePrm row, read untrimmed. Its fallback is one hundred "0" characters.
    ''' Alta_De_UrlAsignado reads and then rewrites characters 98 to 100 of it.
    ''' </summary>
    Private strVecFac As String
    Private strVecLoc As String
    ''' <summary>
    ''' Ordinal 3 of the OpePrm row, with 0 as its fallback. It is stored as OpeSuc_Iva.
    ''' </summary>
    Private decIva As Decimal
    Private intLoc As Integer

    ''' <summary>
    ''' Returns bolError as it stands. After Verifica_Version, True means fewer than 34 marks were
    ''' found and False means all were. Read before Verifica_Version has run, it returns False, the
    ''' default of a Boolean field.
    ''' </summary>
    ReadOnly Property bolAutVersion() As Boolean
        Get
            bolAutVersion = bolError
        End Get
    End Property

    ''' <summary>
    ''' Public entry point. Steps run strictly from 1 to 34 because later steps rebuild views over
    ''' columns and tables that earlier ones add. For example, vwCli in step 9 selects OpeCli_Dia
    ''' and OpeCli_Cre from step 3 and OpeCli_Zon from step 6. With every mark already set, the call
    ''' performs only the 34 reads and the final check.
    ''' </summary>
    Public Sub Verifica_Version()
        ' Loads the vector before step 1. Every step is preceded by its own reload, so each check
        ' sees what OpeVersion holds at that moment rather than what memory last held.
        Leer_TablaVersion()
        'Actualizar la base de datos operativa
        If Mid$(strVector, 1, 1) = "0" Then
            ' Step 1 runs only when position 1 is exactly "0", unlike most later steps, which run
            ' on anything but "1". The CREATE fails if OpePlu2 already exists. Actualiza_BDOpe
            ' then shows the error and returns, and the mark below is still written because no
            ' outcome is checked.
            strVersion = "CREATE TABLE OpePlu2 " & _
                        "(OpePlu2_Plu char(5) NOT NULL, " & _
                         "OpePlu2_Nom char(24), " & _
                         "OpePlu2_Nco char(12), " & _
                         "OpePlu2_Pr1 decimal (18,2), " & _
                         "OpePlu2_Pr2 decimal (18,2), " & _
                         "OpePlu2_Pr3 decimal (18,2), " & _
                         "OpePlu2_Tip char(1), " & _
                         "PRIMARY KEY (OpePlu2_Plu))"
            ' Executes strVersion on cnnBDOpe. A failure is shown in a message box and not passed
            ' on, so control always returns here and the next statement runs.
            Actualiza_BDOpe()
            ' The Mid$ statement overwrites one character in place and never changes the length,
            ' so a vector "0111" becomes "1111". Until the UPDATE below runs, the mark exists only
            ' in memory.
            Mid$(strVector, 1, 1) = "1"
            ' The UPDATE has no WHERE clause, so it writes the whole vector into every row of
            ' OpeVersion. Leer_TablaVersion reads only the first row back.
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        ' Reloading replaces the in-memory vector with the stored one. If the vector UPDATE above
        ' failed, the mark set in memory is lost here, and the next step places its own mark on
        ' the stored vector.
        Leer_TablaVersion()
        ' Steps that test <> "1" also run when Mid$ returns "" past the end of a short vector.
        ' Take a stored vector of 21 characters: position 22 reads as "", so step 22, which tests
        ' = "0", is skipped, while step 24, which tests <> "1", runs.
        If Mid$(strVector, 2, 1) <> "1" Then
            ' Added columns have no default, so existing OpePrm rows hold NULL in OpePrm_Dig until
            ' the program writes them.
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_Dig int"
            Actualiza_BDOpe()
            Mid$(strVector, 2, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        Leer_TablaVersion()
        ' Step 3 adds OpeCli_Dia and OpeCli_Cre. vwCli does not show them until step 9 rebuilds
        ' it.
        If Mid$(strVector, 3, 1) <> "1" Then
            ' The two ALTERs are separate statements. If the first fails, the second still runs,
            ' and the step is marked either way.
            strVersion = "ALTER TABLE OpeCli ADD OpeCli_Dia int"
            Actualiza_BDOpe()
            ' decimal(18,4) keeps four digits after the point, so a value of 1234.56789 is stored
            ' rounded to 1234.5679.
            strVersion = "ALTER TABLE OpeCli ADD OpeCli_Cre decimal (18,4)"
            Actualiza_BDOpe()
            Mid$(strVector, 3, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        Leer_TablaVersion()
        ' Step 4 adds one char(2) column to OpePrm. Stored values are padded with spaces to two
        ' characters.
        If Mid$(strVector, 4, 1) <> "1" Then
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_Sug char(2)"
            Actualiza_BDOpe()
            Mid$(strVector, 4, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        Leer_TablaVersion()
        ' Step 5 adds an account and name pair to OpeSel, char(19) and char(100). Later steps
        ' reuse these widths for the same kind of pair on other tables.
        If Mid$(strVector, 5, 1) <> "1" Then
            strVersion = "ALTER TABLE OpeSel ADD OpeSel_Cta char(19)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeSel ADD OpeSel_Nom char(100)"
            Actualiza_BDOpe()
            Mid$(strVector, 5, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        Leer_TablaVersion()
        ' Step 6 adds OpeCli_Zon and creates OpeZon and OpeTri. Step 7's vwTri2 joins OpeZon and
        ' reads OpeTri through vwTri, so this step must be applied first.
        If Mid$(strVector, 6, 1) <> "1" Then
            'ZONAS *********************************************************************
            strVersion = "ALTER TABLE OpeCli ADD OpeCli_Zon char(3)"
            Actualiza_BDOpe()
            ' OpeZon is keyed by a char(3) code, the same width as the OpeCli_Zon column added
            ' just above.
            strVersion = "CREATE TABLE OpeZon " & _
                        "(OpeZon_Cve char(3) NOT NULL, " & _
                         "OpeZon_Des char(80), " & _
                         "PRIMARY KEY (OpeZon_Cve))"
            Actualiza_BDOpe()
            'TRIMESTRES ****************************************************************
            strVersion = "CREATE TABLE OpeTri " & _
                        "(OpeTri_Cve char(6) NOT NULL, " & _
                         "OpeTri_Zon char(3), " & _
                         "OpeTri_Sel char(3), " & _
                         "OpeTri_Cta char(19), " & _
                         "OpeTri_Nom char(100), " & _
                         "OpeTri_Imp decimal (18,2), " & _
                         "PRIMARY KEY (OpeTri_Cve))"
            ' Runs the OpeTri creation. OpeTri is keyed by a six-character OpeTri_Cve, and its
            ' OpeTri_Zon has the width of OpeZon_Cve, the column the views of step 7 join on.
            Actualiza_BDOpe()
            Mid$(strVector, 6, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        'VISTAS POR TRIMESTRES
        Leer_TablaVersion()
        ' Step 7 creates vwTri, which renames the OpeTri columns to a-prefixed names, and then
        ' vwTri2 on top of it. vwTri must exist before vwTri2 is created because vwTri2 selects
        ' from it.
        If Mid$(strVector, 7, 1) <> "1" Then
            strVersion = "CREATE VIEW vwTri AS " & _
                         "SELECT " & _
                         "OpeTri_Cve AS aCve, " & _
                         "OpeTri_Zon AS aZon, " & _
                         "OpeTri_Sel AS aSel, " & _
                         "OpeTri_Cta AS aCta, " & _
                         "OpeTri_Nom AS aNom, " & _
                         "OpeTri_Imp AS aImp " & _
                         "FROM OpeTri"
            Actualiza_BDOpe()
            ' Both joins are inner. An OpeTri row whose aZon has no OpeZon_Cve, or whose aSel has
            ' no OpeSel_Clave, does not appear in vwTri2.
            strVersion = "CREATE VIEW vwTri2 AS " & _
                         "SELECT " & _
                         "vwTri.aZon AS aZon, OpeZon.OpeZon_Des AS aDzo, " & _
                         "vwTri.aSel AS aSel, OpeSel.OpeSel_Desc AS aDse, " & _
                         "vwTri.aCta AS aCta, " & _
                         "vwTri.aNom AS aNom, " & _
                         "vwTri.aImp AS aImp " & _
                         "FROM vwTri " & _
                         "INNER JOIN OpeZon " & _
                         "ON vwTri.aZon = OpeZon.OpeZon_Cve " & _
                         "INNER JOIN OpeSel " & _
                         "ON vwTri.aSel = OpeSel.OpeSel_Clave"
            Actualiza_BDOpe()
            Mid$(strVector, 7, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        'ZONA EN PROVEEDORES **********************************************************
        Leer_TablaVersion()
        ' Step 8 widens OpeTri and rebuilds vwTri and then vwTri2, so the new columns aCt2 and
        ' aNc2 flow through both. It then adds OpePrv_Zon and rebuilds vwPrv. The rebuilds are
        ' needed because each view lists its columns by name and does not pick up added ones.
        If Mid$(strVector, 8, 1) <> "1" Then
            strVersion = "ALTER TABLE OpeTri ADD OpeTri_Ct2 char(19)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeTri ADD OpeTri_Nc2 char(100)"
            Actualiza_BDOpe()
            ' vwTri2 still refers to vwTri while vwTri is dropped and recreated. It is dropped and
            ' rebuilt right after so it can select the new aCt2 and aNc2.
            strVersion = "DROP VIEW vwTri"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwTri AS " & _
                         "SELECT " & _
                         "OpeTri_Cve AS aCve, " & _
                         "OpeTri_Zon AS aZon, " & _
                         "OpeTri_Sel AS aSel, " & _
                         "OpeTri_Cta AS aCta, " & _
                         "OpeTri_Nom AS aNom, " & _
                         "OpeTri_Imp AS aImp, " & _
                         "OpeTri_Ct2 AS aCt2, " & _
                         "OpeTri_Nc2 AS aNc2 " & _
                         "FROM OpeTri"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwTri2"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwTri2 AS " & _
                         "SELECT " & _
                         "vwTri.aZon AS aZon, OpeZon.OpeZon_Des AS aDzo, " & _
                         "vwTri.aSel AS aSel, OpeSel.OpeSel_Desc AS aDse, " & _
                         "vwTri.aCta AS aCta, " & _
                         "vwTri.aNom AS aNom, " & _
                         "vwTri.aImp AS aImp, " & _
                         "vwTri.aCt2 AS aCt2, " & _
                         "vwTri.aNc2 AS aNc2 " & _
                         "FROM vwTri " & _
                         "INNER JOIN OpeZon " & _
                         "ON vwTri.aZon = OpeZon.OpeZon_Cve " & _
                         "INNER JOIN OpeSel " & _
                         "ON vwTri.aSel = OpeSel.OpeSel_Clave"
            Actualiza_BDOpe()
            ' OpePrv gains a char(3) code of the same width as OpeCli_Zon and OpeZon_Cve.
            strVersion = "ALTER TABLE OpePrv ADD OpePrv_Zon char(3)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwPrv"
            Actualiza_BDOpe()
            ' vwPrv inner joins OpeCiu, so a row whose OpePrv_Ciu has no matching OpeCiu_Cve is
            ' left out. Every later definition of vwPrv in this method keeps that join.
            strVersion = "CREATE VIEW vwPrv AS " & _
                         "SELECT " & _
                         "OpePrv_Cve AS aCve, " & _
                         "OpePrv_Rfc AS aRfc, " & _
                         "OpePrv_Nom AS aNom, " & _
                         "OpePrv_Dom AS aDom, " & _
                         "OpePrv_Col AS aCol, " & _
                         "OpePrv_Ciu AS aCiu, " & _
                         "OpeCiu_Ciu AS aNci, " & _
                         "OpePrv_Tel AS aTel, " & _
                         "OpePrv_Fax AS aFax, " & _
                         "OpePrv_Ema AS aEma, " & _
                         "OpePrv_Fol AS aFol, " & _
                         "OpePrv_Cur AS aCur, " & _
                         "OpePrv_Gpo AS aGpo, " & _
                         "OpePrv_Sel AS aSel, " & _
                         "OpePrv_Tte AS aTte, " & _
                         "OpePrv_Top AS aTop, " & _
                         "OpePrv_Cta AS aCta, " & _
                         "OpePrv_CtaNom AS aNoc, " & _
                         "OpePrv_Ct2 AS aCt2, " & _
                         "OpePrv_Ct2Nom AS aNo2, " & _
                         "OpePrv_Cp AS aCp, " & _
                         "OpePrv_Zon AS aZon " & _
                         "FROM OpePrv INNER JOIN OpeCiu " & _
                         "ON OpePrv_Ciu = OpeCiu_Cve"
            Actualiza_BDOpe()
            Mid$(strVector, 8, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        'ZONA EN CLIENTES Y NOMBRE DE ZONAS *********************************************
        Leer_TablaVersion()
        ' Step 9 gives OpeZon an account and name pair and creates vwZon for the first time, so no
        ' DROP precedes it. It also rebuilds vwCli to expose the OpeCli columns added in steps 3
        ' and 6.
        If Mid$(strVector, 9, 1) <> "1" Then
            strVersion = "ALTER TABLE OpeZon ADD OpeZon_Cta char(19)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeZon ADD OpeZon_Nom char(100)"
            Actualiza_BDOpe()
            ' Steps 15 and 23 later drop this view and recreate it with more columns.
            strVersion = "CREATE VIEW vwZon AS " & _
                         "SELECT " & _
                         "OpeZon_Cve AS aCve, " & _
                         "OpeZon_Des AS aDes, " & _
                         "OpeZon_Cta AS aCta, " & _
                         "OpeZon_Nom AS aNom " & _
                         "FROM OpeZon"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwCli"
            Actualiza_BDOpe()
            ' vwCli keeps the inner join to OpeCiu, so a row whose OpeCli_Ciu has no matching
            ' OpeCiu_Cve is not listed.
            strVersion = "CREATE VIEW vwCli AS " & _
                         "SELECT " & _
                         "OpeCli_Cve AS aCve, " & _
                         "OpeCli_Rfc AS aRfc, " & _
                         "OpeCli_Nom AS aNom, " & _
                         "OpeCli_Dom AS aDom, " & _
                         "OpeCli_Col AS aCol, " & _
                         "OpeCli_Ciu AS aCiu, " & _
                         "OpeCiu_Ciu AS aNoc, " & _
                         "OpeCli_Cp AS aCp, " & _
                         "OpeCli_Tel AS aTel, " & _
                         "OpeCli_Fax AS aFax, " & _
                         "OpeCli_Ema AS aEma, " & _
                         "OpeCli_Fol AS aFol, " & _
                         "OpeCli_Cur AS aCur, " & _
                         "OpeCli_Gpo AS aGpo, " & _
                         "OpeCli_Sel AS aSel, " & _
                         "OpeCli_Tte AS aTte, " & _
                         "OpeCli_Top AS aTop, " & _
                         "OpeCli_Cta AS aCta, " & _
                         "OpeCli_CtaNom AS aCtaNom, " & _
                         "OpeCli_Ct2 AS aCt2, " & _
                         "OpeCli_Ct2Nom AS aCt2Nom, " & _
                         "OpeCli_TabPre AS aTabPre, " & _
                         "OpeCli_Dsc AS aDsc, " & _
                         "OpeCli_Dia AS aDia, " & _
                         "OpeCli_Cre AS aCre, " & _
                         "OpeCli_Zon AS aZon " & _
                         "FROM OpeCli INNER JOIN OpeCiu " & _
                         "ON OpeCli_Ciu = OpeCiu_Cve"
            Actualiza_BDOpe()
            Mid$(strVector, 9, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        Leer_TablaVersion()
        ' Step 10 adds OpeCli_NomCom and seven decimal(18,4) columns to OpeIns, then rebuilds
        ' vwCli and vwIns to expose them.
        If Mid$(strVector, 10, 1) <> "1" Then
            strVersion = "ALTER TABLE OpeCli ADD OpeCli_NomCom char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeIns ADD OpeIns_Cd0 decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeIns ADD OpeIns_Pd1 decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeIns ADD OpeIns_Pd2 decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeIns ADD OpeIns_Pd3 decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeIns ADD OpeIns_Pd4 decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeIns ADD OpeIns_Pd5 decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeIns ADD OpeIns_Tca decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwCli"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwCli AS " & _
                         "SELECT " & _
                         "OpeCli_Cve AS aCve, " & _
                         "OpeCli_Rfc AS aRfc, " & _
                         "OpeCli_Nom AS aNom, " & _
                         "OpeCli_Dom AS aDom, " & _
                         "OpeCli_Col AS aCol, " & _
                         "OpeCli_Ciu AS aCiu, " & _
                         "OpeCiu_Ciu AS aNoc, " & _
                         "OpeCli_Cp AS aCp, " & _
                         "OpeCli_Tel AS aTel, " & _
                         "OpeCli_Fax AS aFax, " & _
                         "OpeCli_Ema AS aEma, " & _
                         "OpeCli_Fol AS aFol, " & _
                         "OpeCli_Cur AS aCur, " & _
                         "OpeCli_Gpo AS aGpo, " & _
                         "OpeCli_Sel AS aSel, " & _
                         "OpeCli_Tte AS aTte, " & _
                         "OpeCli_Top AS aTop, " & _
                         "OpeCli_Cta AS aCta, " & _
                         "OpeCli_CtaNom AS aCtaNom, " & _
                         "OpeCli_Ct2 AS aCt2, " & _
                         "OpeCli_Ct2Nom AS aCt2Nom, " & _
                         "OpeCli_TabPre AS aTabPre, " & _
                         "OpeCli_Dsc AS aDsc, " & _
                         "OpeCli_Dia AS aDia, " & _
                         "OpeCli_Cre AS aCre, " & _
                         "OpeCli_Zon AS aZon, " & _
                         "OpeCli_NomCom AS aNomCom " & _
                         "FROM OpeCli INNER JOIN OpeCiu " & _
                         "ON OpeCli_Ciu = OpeCiu_Cve"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwIns"
            Actualiza_BDOpe()
            ' vwIns derives both aTip and aSup from the first character of the key, so a key
            ' "A0012" gives "A" in each. aJpg casts an empty literal to image, so the column has
            ' the image type but carries no table data. The inner join to OpeTip hides rows whose
            ' OpeIns_Tip has no OpeTip_Cve.
            strVersion = "CREATE VIEW vwIns AS " & _
                         "SELECT " & _
                         "OpeIns_Cve AS aCve, " & _
                         "LEFT(OpeIns_Cve, 1) AS aTip, " & _
                         "OpeIns_Des AS aDes, " & _
                         "OpeIns_Pco AS aPco, " & _
                         "OpeIns_Uco AS aUco, " & _
                         "OpeIns_Pan AS aPan, " & _
                         "OpeIns_Uan AS aUan, " & _
                         "OpeIns_Fco AS aFco, " & _
                         "OpeIns_Fec AS aFec, " & _
                         "OpeIns_Prv AS aPrv, " & _
                         "OpeIns_Upc AS aUpc, " & _
                         "OpeIns_Gpo AS aGpo, " & _
                         "OpeTip_Des AS aNot, " & _
                         "OpeIns_Sel AS aSel, " & _
                         "OpeIns_Img AS aImg, " & _
                         "CAST('' AS Image) AS aJpg, " & _
                         "LEFT(OpeIns_Cve, 1) AS aSup, " & _
                         "OpeIns_Iva AS aIva, " & _
                         "OpeIns_Spo AS aSpo, " & _
                         "OpeIns_Vcr AS aVcr, " & _
                         "OpeIns_Min AS aMin, " & _
                         "OpeIns_Max AS aMax, " & _
                         "OpeIns_Pve AS aPve, " & _
                         "OpeIns_Pre AS aPre, " & _
                         "OpeIns_Pes AS aPes, " & _
                         "OpeIns_Pr4 AS aPr4, " & _
                         "OpeIns_Pr5 AS aPr5, " & _
                         "OpeIns_Pov AS aPov, " & _
                         "OpeIns_Por AS aPor, " & _
                         "OpeIns_Poe AS aPoe, " & _
                         "OpeIns_Po4 AS aPo4, " & _
                         "OpeIns_Po5 AS aPo5, " & _
                         "OpeIns_Ped AS aPed, " & _
                         "OpeIns_Cd0 AS aCd0, " & _
                         "OpeIns_Pd1 AS aPd1, " & _
                         "OpeIns_Pd2 AS aPd2, " & _
                         "OpeIns_Pd3 AS aPd3, " & _
                         "OpeIns_Pd4 AS aPd4, " & _
                         "OpeIns_Pd5 AS aPd5, " & _
                         "OpeIns_Tca AS aTca " & _
                         "FROM OpeIns INNER JOIN OpeTip " & _
                         "ON OpeIns_Tip = OpeTip_Cve"
            Actualiza_BDOpe()
            Mid$(strVector, 10, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        'Actualizacion al 12 de enero de 2005 por motivo de Centro Comercial
        Leer_TablaVersion()
        ' Step 11 adds a char(250) text column to OpeMpr and rebuilds vwMpr to carry it as aTxt.
        If Mid$(strVector, 11, 1) <> "1" Then
            strVersion = "ALTER TABLE OpeMpr ADD OpeMpr_Txt char(250)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwMpr"
            Actualiza_BDOpe()
            ' In SQL Server, TOP 100 PERCENT is what lets a view definition carry ORDER BY. aExt
            ' multiplies OpeMpr_Can by OpeMpr_Uni, so 3 × 2.50 = 7.50. aAno and aOco split
            ' OpePre_Cve: a key "ABCD123456" gives "ABCD" and "123456". The left join keeps rows
            ' without a matching OpeCc, with aCc NULL; every other join is inner.
            strVersion = "CREATE VIEW vwMpr AS " & _
                         "SELECT TOP 100 PERCENT " & _
                         "OpeMpr.OpeMpr_Con AS aCon, " & _
                         "OpeMpr.OpeMpr_Cve AS aCve, " & _
                         "OpeMpr.OpeMpr_Ins AS aIns, " & _
                         "OpeIns.OpeIns_Des AS aDes, " & _
                         "OpeMpr.OpeMpr_Can AS aCan, " & _
                         "OpeMpr.OpeMpr_Sur AS aSur, " & _
                         "OpeIns.OpeIns_Uco AS aUco, " & _
                         "OpeMpr.OpeMpr_Uni AS aUni, " & _
                         "OpeMpr.OpeMpr_Can * OpeMpr.OpeMpr_Uni AS aExt, " & _
                         "OpeIns.OpeIns_Iva AS aTiv, " & _
                         "OpeMpr.OpeMpr_Iva AS aIva, " & _
                         "OpePre.OpePre_Num AS aNum, " & _
                         "OpeCli.OpeCli_Rfc AS aRfc, " & _
                         "OpeCli.OpeCli_Nom AS aNom, " & _
                         "OpeCli.OpeCli_Dom AS aDom, " & _
                         "OpeCli.OpeCli_Col AS aCol, " & _
                         "OpeCiu.OpeCiu_Ciu AS aCiu, " & _
                         "OpeCli.OpeCli_Cp AS aCp, " & _
                         "OpeCli.OpeCli_Fol AS aFol, " & _
                         "OpeCli.OpeCli_Cur AS aCur, " & _
                         "OpeIns.OpeIns_Gpo AS aGpo, " & _
                         "OpeIns.OpeIns_Sel AS aSel, " & _
                         "OpeIns.OpeIns_Tip AS aTii, " & _
                         "OpePre.OpePre_Fec AS aFec, " & _
                         "OpePre.OpePre_Tca AS aTca, " & _
                         "OpePre.OpePre_Mon AS aMon, " & _
                         "SUBSTRING(OpePre.OpePre_Cve, 1, 4) AS aAno, " & _
                         "SUBSTRING(OpePre.OpePre_Cve, 5, 6) AS aOco, " & _
                         "OpePre.OpePre_Sta AS aSta, " & _
                         "OpePre.OpePre_Hoj AS aHoj, " & _
                         "OpePre.OpePre_Ord AS aOrd, " & _
                         "OpePre.OpePre_Age AS aAge, " & _
                         "OpeCc.OpeCc_Nom AS aCc, " & _
                         "OpePre.OpePre_Sfa AS aSfa, " & _
                         "OpeMpr.OpeMpr_Txt AS aTxt " & _
                         "FROM   OpePre " & _
                         "INNER JOIN " & _
                         "OpeMpr INNER JOIN " & _
                         "OpeIns ON " & _
                         "OpeMpr.OpeMpr_Ins = OpeIns.OpeIns_Cve " & _
                         "ON OpePre.OpePre_Cve = OpeMpr.OpeMpr_Cve " & _
                         "INNER JOIN " & _
                         "OpeCli INNER JOIN " & _
                         "OpeCiu ON " & _
                         "OpeCli.OpeCli_Ciu = OpeCiu.OpeCiu_Cve " & _
                         "ON OpePre.OpePre_Num = OpeCli.OpeCli_Cve " & _
                         "LEFT OUTER JOIN " & _
                         "OpeCc ON OpePre.OpePre_Cc = OpeCc.OpeCc_Cve " & _
                         "ORDER BY OpeMpr.OpeMpr_Con"
            Actualiza_BDOpe()
            Mid$(strVector, 11, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        Leer_TablaVersion()
        ' Step 12 gives OpePrv five columns named after OpeCli ones: NomCom, TabPre, Dsc, Dia and
        ' Cre. It then rebuilds vwPrv to expose them.
        If Mid$(strVector, 12, 1) <> "1" Then
            strVersion = "ALTER TABLE OpePrv ADD OpePrv_NomCom char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrv ADD OpePrv_TabPre char(1)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrv ADD OpePrv_Dsc decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrv ADD OpePrv_Dia int"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrv ADD OpePrv_Cre decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwPrv"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwPrv AS " & _
                         "SELECT " & _
                         "OpePrv_Cve AS aCve, " & _
                         "OpePrv_Rfc AS aRfc, " & _
                         "OpePrv_Nom AS aNom, " & _
                         "OpePrv_Dom AS aDom, " & _
                         "OpePrv_Col AS aCol, " & _
                         "OpePrv_Ciu AS aCiu, " & _
                         "OpeCiu_Ciu AS aNci, " & _
                         "OpePrv_Tel AS aTel, " & _
                         "OpePrv_Fax AS aFax, " & _
                         "OpePrv_Ema AS aEma, " & _
                         "OpePrv_Fol AS aFol, " & _
                         "OpePrv_Cur AS aCur, " & _
                         "OpePrv_Gpo AS aGpo, " & _
                         "OpePrv_Sel AS aSel, " & _
                         "OpePrv_Tte AS aTte, " & _
                         "OpePrv_Top AS aTop, " & _
                         "OpePrv_Cta AS aCta, " & _
                         "OpePrv_CtaNom AS aNoc, " & _
                         "OpePrv_Ct2 AS aCt2, " & _
                         "OpePrv_Ct2Nom AS aNo2, " & _
                         "OpePrv_Cp AS aCp, " & _
                         "OpePrv_Zon AS aZon, " & _
                         "OpePrv_NomCom AS aNomCom, " & _
                         "OpePrv_TabPre AS aTabPre, " & _
                         "OpePrv_Dsc AS aDsc, " & _
                         "OpePrv_Dia AS aDia, " & _
                         "OpePrv_Cre AS aCre " & _
                         "FROM OpePrv INNER JOIN OpeCiu " & _
                         "ON OpePrv_Ciu = OpeCiu_Cve"
            Actualiza_BDOpe()
            Mid$(strVector, 12, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        Leer_TablaVersion()
        ' Step 13 changes OpeGpo_Can to decimal(18,4). Existing values are converted, and the
        ' change fails if any value does not fit. vwStk is rebuilt afterwards so it is defined
        ' against the altered column.
        If Mid$(strVector, 13, 1) <> "1" Then
            strVersion = "ALTER TABLE OpeGpo ALTER COLUMN OpeGpo_Can decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwStk"
            Actualiza_BDOpe()
            ' aEnt, aSue and aInv are constant zero columns, and aCan comes from OpeStk_Max. Both
            ' joins are inner, so a stock row appears only when its OpeGpo and OpeIns rows exist.
            strVersion = "CREATE VIEW vwStk AS " & _
                         "SELECT OpeStk.OpeStk_Con AS aCon, " & _
                         "OpeStk.OpeStk_Gpo AS aGpo, " & _
                         "OpeGpo.OpeGpo_Desc AS aDgp, " & _
                         "OpeStk.OpeStk_Ins AS aIns, " & _
                         "OpeIns.OpeIns_Des AS aDes, " & _
                         "OpeIns.OpeIns_Uco AS aUni, " & _
                         "OpeIns.OpeIns_Pco AS aPco, " & _
                         "OpeStk.OpeStk_Max AS aCan, " & _
                         "OpeIns.OpeIns_Uan AS aUan, " & _
                         "OpeIns.OpeIns_Prv AS aPrv, " & _
                         "OpeIns.OpeIns_Upc AS aUpc, " & _
                         "OpeIns.OpeIns_Fco AS aFco, " & _
                         "0.0000 AS aEnt, " & _
                         "0.0000 AS aSue, " & _
                         "0.0000 AS aInv, " & _
                         "OpeStk.OpeStk_Pes AS aPes, " & _
                         "OpeGpo.OpeGpo_Ins AS aInsGpo, " & _
                         "OpeGpo.OpeGpo_Can AS aCanGpo " & _
                         "FROM OpeStk INNER JOIN " & _
                         "OpeGpo ON " & _
                         " OpeStk.OpeStk_Gpo = " & _
                         " OpeGpo.OpeGpo_Clave INNER JOIN " & _
                         "OpeIns ON " & _
                         " OpeStk.OpeStk_Ins = OpeIns.OpeIns_Cve"
            Actualiza_BDOpe()
            Mid$(strVector, 13, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        Leer_TablaVersion()
        ' Step 14 adds OpePrv_Pai and OpePrv_Nac and rebuilds vwPrv with every column so far, now
        ' ending in aPai and aNac.
        If Mid$(strVector, 14, 1) <> "1" Then
            strVersion = "ALTER TABLE OpePrv ADD OpePrv_Pai char(2)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrv ADD OpePrv_Nac char(30)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwPrv"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwPrv AS " & _
                         "SELECT " & _
                         "OpePrv_Cve AS aCve, " & _
                         "OpePrv_Rfc AS aRfc, " & _
                         "OpePrv_Nom AS aNom, " & _
                         "OpePrv_Dom AS aDom, " & _
                         "OpePrv_Col AS aCol, " & _
                         "OpePrv_Ciu AS aCiu, " & _
                         "OpeCiu_Ciu AS aNci, " & _
                         "OpePrv_Tel AS aTel, " & _
                         "OpePrv_Fax AS aFax, " & _
                         "OpePrv_Ema AS aEma, " & _
                         "OpePrv_Fol AS aFol, " & _
                         "OpePrv_Cur AS aCur, " & _
                         "OpePrv_Gpo AS aGpo, " & _
                         "OpePrv_Sel AS aSel, " & _
                         "OpePrv_Tte AS aTte, " & _
                         "OpePrv_Top AS aTop, " & _
                         "OpePrv_Cta AS aCta, " & _
                         "OpePrv_CtaNom AS aNoc, " & _
                         "OpePrv_Ct2 AS aCt2, " & _
                         "OpePrv_Ct2Nom AS aNo2, " & _
                         "OpePrv_Cp AS aCp, " & _
                         "OpePrv_Zon AS aZon, " & _
                         "OpePrv_NomCom AS aNomCom, " & _
                         "OpePrv_TabPre AS aTabPre, " & _
                         "OpePrv_Dsc AS aDsc, " & _
                         "OpePrv_Dia AS aDia, " & _
                         "OpePrv_Cre AS aCre, " & _
                         "OpePrv_Pai AS aPai, " & _
                         "OpePrv_Nac AS aNac " & _
                         "FROM OpePrv INNER JOIN OpeCiu " & _
                         "ON OpePrv_Ciu = OpeCiu_Cve"
            Actualiza_BDOpe()
            Mid$(strVector, 14, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        Leer_TablaVersion()
        ' Step 15 touches two tables. OpeIva gains OpeIva_Diot and OpeZon gains OpeZon_Iva, and
        ' each table's view is dropped and recreated to expose the new column.
        If Mid$(strVector, 15, 1) <> "1" Then
            strVersion = "ALTER TABLE OpeIva ADD OpeIva_Diot char(1)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwIva"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwIva AS " & _
                         "SELECT " & _
                         "OpeIva_Clave AS aCve, " & _
                         "OpeIva_Por AS aPor, " & _
                         "OpeIva_Diot AS aDiot " & _
                         "FROM OpeIva"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeZon ADD OpeZon_Iva char(1)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwZon"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwZon AS " & _
                         "SELECT " & _
                         "OpeZon_Cve AS aCve, " & _
                         "OpeZon_Des AS aDes, " & _
                         "OpeZon_Cta AS aCta, " & _
                         "OpeZon_Nom AS aNom, " & _
                         "OpeZon_Iva AS aIva " & _
                         "FROM OpeZon"
            Actualiza_BDOpe()
            Mid$(strVector, 15, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        Leer_TablaVersion()
        ' Step 16 adds OpePrm_ForFac only. None of the views this class builds reads OpePrm, so
        ' nothing is rebuilt.
        If Mid$(strVector, 16, 1) <> "1" Then
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_ForFac char(3)"
            Actualiza_BDOpe()
            Mid$(strVector, 16, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        Leer_TablaVersion()
        ' Step 17 adds OpeVta_Upc and rebuilds vwVta, then vwVtaLocAlmTip. vwVtaLocAlmTip is
        ' defined over vwVta, so it must be rebuilt after it.
        If Mid$(strVector, 17, 1) <> "1" Then
            strVersion = "ALTER TABLE OpeVta ADD OpeVta_Upc char(1)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwVta"
            Actualiza_BDOpe()
            ' aNet = OpeVta_Imp − OpeVta_Aju − OpeVta_Iva and aCob = OpeVta_Imp − OpeVta_Aju, so
            ' Imp 116, Aju 0 and Iva 16 give aNet 100 and aCob 116. All seven joins are inner, so
            ' a row missing any referenced row, including its OpeIar row, is left out.
            strVersion = "CREATE VIEW vwVta AS " & _
                         "SELECT OpeVta.OpeVta_Cve AS aCve, " & _
                         "OpeVta.OpeVta_Pos AS aPos, " & _
                         "OpePos.OpePos_Des AS aDpo, " & _
                         "OpeVta.OpeVta_Plu AS aPlu, " & _
                         "OpePlu.OpePlu_Nom AS aDpl, " & _
                         "OpeVta.OpeVta_Loc AS aLoc, " & _
                         "OpeLoc.OpeLoc_Des AS aDlo, " & _
                         "OpeVta.OpeVta_Alm AS aAlm, " & _
                         "OpeAlm.OpeAlm_Desc AS aDal, " & _
                         "OpeVta.OpeVta_Can AS aCan, " & _
                         "OpeVta.OpeVta_Imp AS aImp, " & _
                         "OpeVta.OpeVta_Cto AS aCto, " & _
                         "OpeVta.OpeVta_Dif AS aDif, " & _
                         "OpeVta.OpeVta_Por AS aPor, " & _
                         "OpeRec.OpeRec_Tip AS aTip, " & _
                         "OpeTip.OpeTip_Des AS aDti, " & _
                         "OpeIar.OpeIar_Sta AS aSta, " & _
                         "OpeVta.OpeVta_Rec AS aRec, " & _
                         "OpeVta.OpeVta_Aju AS aAju, " & _
                         "OpeVta.OpeVta_Iva AS aIva, " & _
                         "OpeVta.OpeVta_Imp - OpeVta.OpeVta_Aju - OpeVta.OpeVta_Iva AS aNet, " & _
                         "OpeVta.OpeVta_Imp - OpeVta.OpeVta_Aju AS aCob, " & _
                         "OpeVta.OpeVta_CtoAju AS aCaj, " & _
                         "OpeVta.OpeVta_Upc AS aUpc " & _
                         "FROM OpeVta INNER JOIN " & _
                         "OpePlu ON OpeVta.OpeVta_Plu = OpePlu.OpePlu_Plu INNER JOIN " & _
                         "OpeAlm ON OpeVta.OpeVta_Alm = OpeAlm.OpeAlm_Clave INNER JOIN " & _
                         "OpePos ON OpeVta.OpeVta_Pos = OpePos.OpePos_Cve INNER JOIN " & _
                         "OpeLoc ON OpeVta.OpeVta_Loc = OpeLoc.OpeLoc_Cve INNER JOIN " & _
                         "OpeRec ON OpeVta.OpeVta_Rec = OpeRec.OpeRec_Cve INNER JOIN " & _
                         "OpeTip ON OpeRec.OpeRec_Tip = OpeTip.OpeTip_Cve INNER JOIN " & _
                         "OpeIar ON OpeVta.OpeVta_Cve = OpeIar.OpeIar_Cve"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwVtaLocAlmTip"
            Actualiza_BDOpe()
            ' Groups vwVta by aLoc, aAlm, aTip and aUpc with their descriptions. aPlu counts
            ' distinct codes per group, so codes A, A, B give 2. aCti sums aCto minus aCaj row by
            ' row, and aPmn is a constant 0.00.
            strVersion = "CREATE VIEW vwVtaLocAlmTip AS " & _
                        "SELECT TOP 100 PERCENT " & _
                        "vwVta.aLoc, vwVta.aDlo, vwVta.aAlm, vwVta.aDal, COUNT(DISTINCT vwVta.aPlu) AS aPlu, vwVta.aTip, vwVta.aDti, " & _
                        "SUM(vwVta.aCan) AS aCan, " & _
                        "SUM(vwVta.aImp) AS aImp, " & _
                        "SUM(vwVta.aCto) AS aCto, " & _
                        "SUM(vwVta.aDif) AS aDif, " & _
                        "AVG(vwVta.aPor) AS aPor, " & _
                        "OpeTip.OpeTip_Plu AS aMnu, " & _
                        "0.00 AS aPmn, " & _
                        "SUM(vwVta.aAju) AS aAju, " & _
                        "SUM(vwVta.aIva) AS aIva, " & _
                        "SUM(vwVta.aNet) AS aNet, " & _
                        "SUM(vwVta.aCob) AS aCob, " & _
                        "SUM(vwVta.aCaj) AS aCaj, " & _
                        "SUM(vwVta.aCto - vwVta.aCaj) AS aCti, " & _
                        "vwVta.aUpc AS aUpc " & _
                        "FROM vwVta INNER JOIN OpeTip " & _
                        "ON vwVta.aTip = OpeTip.OpeTip_Cve " & _
                        "GROUP BY vwVta.aTip, vwVta.aDti, OpeTip.OpeTip_Plu, vwVta.aLoc, vwVta.aDlo, vwVta.aAlm, vwVta.aDal, vwVta.aUpc " & _
                        "ORDER BY vwVta.aLoc, vwVta.aTip"

            Actualiza_BDOpe()
            Mid$(strVector, 17, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        Leer_TablaVersion()
        ' Step 18 adds OpeIns_Emp and OpeIns_Uem and rebuilds vwIns with table-qualified names.
        ' This definition has no aNot column, while the one from step 10 had one; the inner join
        ' to OpeTip still filters rows.
        If Mid$(strVector, 18, 1) <> "1" Then
            strVersion = "ALTER TABLE OpeIns ADD OpeIns_Emp decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeIns ADD OpeIns_Uem char(8)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwIns"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwIns AS " & _
                         "SELECT OpeIns.OpeIns_Cve AS aCve, " & _
                         "LEFT(OpeIns.OpeIns_Cve, 1) AS aTip, " & _
                         "OpeIns.OpeIns_Des AS aDes, " & _
                         "OpeIns.OpeIns_Pco AS aPco, " & _
                         "OpeIns.OpeIns_Uco AS aUco, " & _
                         "OpeIns.OpeIns_Pan AS aPan, " & _
                         "OpeIns.OpeIns_Uan AS aUan, " & _
                         "OpeIns.OpeIns_Fco AS aFco, " & _
                         "OpeIns.OpeIns_Fec AS aFec, " & _
                         "OpeIns.OpeIns_Prv AS aPrv, " & _
                         "OpeIns.OpeIns_Upc AS aUpc, " & _
                         "OpeIns.OpeIns_Gpo AS aGpo, " & _
                         "OpeIns.OpeIns_Sel AS aSel, " & _
                         "OpeIns.OpeIns_Img AS aImg, " & _
                         "CAST('' AS Image) AS aJpg, " & _
                         "LEFT(OpeIns.OpeIns_Cve, 1) AS aSup, " & _
                         "OpeIns.OpeIns_Iva AS aIva, " & _
                         "OpeIns.OpeIns_Spo AS aSpo, " & _
                         "OpeIns.OpeIns_Vcr AS aVcr, " & _
                         "OpeIns.OpeIns_Min AS aMin, " & _
                         "OpeIns.OpeIns_Max AS aMax, " & _
                         "OpeIns.OpeIns_Pve AS aPve, " & _
                         "OpeIns.OpeIns_Pre AS aPre, " & _
                         "OpeIns.OpeIns_Pes AS aPes, " & _
                         "OpeIns.OpeIns_Pr4 AS aPr4, " & _
                         "OpeIns.OpeIns_Pr5 AS aPr5, " & _
                         "OpeIns.OpeIns_Pov AS aPov, " & _
                         "OpeIns.OpeIns_Por AS aPor, " & _
                         "OpeIns.OpeIns_Poe AS aPoe, " & _
                         "OpeIns.OpeIns_Po4 AS aPo4, " & _
                         "OpeIns.OpeIns_Po5 AS aPo5, " & _
                         "OpeIns.OpeIns_Ped AS aPed, " & _
                         "OpeIns.OpeIns_Cd0 AS aCd0, " & _
                         "OpeIns.OpeIns_Pd1 AS aPd1, " & _
                         "OpeIns.OpeIns_Pd2 AS aPd2, " & _
                         "OpeIns.OpeIns_Pd3 AS aPd3, " & _
                         "OpeIns.OpeIns_Pd4 AS aPd4, " & _
                         "OpeIns.OpeIns_Pd5 AS aPd5, " & _
                         "OpeIns.OpeIns_Tca AS aTca, " & _
                         "OpeIns.OpeIns_Emp AS aEmp, " & _
                         "OpeIns.OpeIns_Uem AS aUem " & _
                         "FROM OpeIns " & _
                         "INNER JOIN OpeTip " & _
                         "ON OpeIns.OpeIns_Tip = OpeTip.OpeTip_Cve"
            Actualiza_BDOpe()
            Mid$(strVector, 18, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        Leer_TablaVersion()
        ' Step 19 adds OpePrm_VecRep and fills it in every OpePrm row. Without the fill, the new
        ' column would be NULL.
        If Mid$(strVector, 19, 1) <> "1" Then
            'Construir vector para llenar el reporte de venta por grupos y subgrupos
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_VecRep char(250)"
            Actualiza_BDOpe()
            ' StrDup(250, "0") builds a string of 250 "0" characters, which PreparaStr quotes. The
            ' UPDATE has no WHERE clause, so every row receives it.
            strVersion = "UPDATE OpePrm SET OpePrm_VecRep = " & _
                PreparaStr(StrDup(250, "0"))
            Actualiza_BDOpe()
            Mid$(strVector, 19, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        Leer_TablaVersion()
        ' Step 20 rebuilds OpeCua from scratch, and the DROP discards any rows it held. If the
        ' table does not exist, the DROP fails with a message and the CREATE still runs.
        If Mid$(strVector, 20, 1) <> "1" Then
            strVersion = "DROP TABLE OpeCua"
            Actualiza_BDOpe()
            strVersion = "CREATE TABLE OpeCua " & _
            "(OpeCua_Cve char(11) NOT NULL, " & _
            "OpeCua_Pos char(2), " & _
            "OpeCua_Ins char(6), " & _
            "OpeCua_Loc char(1), " & _
            "OpeCua_Alm char(3), " & _
            "OpeCua_Can decimal (18,4), " & _
            "OpeCua_Imp decimal (18,4), " & _
            "PRIMARY KEY (OpeCua_Cve))"
            Actualiza_BDOpe()
            ' vwOco and vwMoc read OpeOco_Sfa, which is added here, in step 21, so this step must
            ' come first.
            strVersion = "ALTER TABLE OpeOco ADD OpeOco_Sfa char(1)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_CtaFle char(19)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_NomFle char(100)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_CtaOtr char(19)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_NomOtr char(100)"
            Actualiza_BDOpe()
            ' Two 100-character columns are added and then filled with "0" in every OpePrm row, so
            ' they hold 100 characters instead of NULL.
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_VecSelFac char(100)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_VecSelCom char(100)"
            Actualiza_BDOpe()
            strVersion = "UPDATE OpePrm SET OpePrm_VecSelFac = " & _
                PreparaStr(StrDup(100, "0"))
            Actualiza_BDOpe()
            strVersion = "UPDATE OpePrm SET OpePrm_VecSelCom = " & _
                PreparaStr(StrDup(100, "0"))
            Actualiza_BDOpe()
            Mid$(strVector, 20, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        Leer_TablaVersion()
        '08 de junio de 2005 Modificacion a formato de factura
        If Mid$(strVector, 21, 1) <> "1" Then
            ' Step 21 rebuilds vwOco and vwMoc to expose OpeOco_Sfa. In vwOco, aAno takes
            ' characters 1 to 4 of OpeOco_Cve, and aFac and aConc take characters 5 to 10 of their
            ' keys. aSub and aTot are constant zeros.
            strVersion = "DROP VIEW vwOco"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwOco AS " & _
                        "SELECT " & _
                        "OpeOco.OpeOco_Con AS aCon, " & _
                        "OpeOco.OpeOco_Cve AS aCve, " & _
                        "OpeOco.OpeOco_Fec AS aFec, " & _
                        "OpeOco.OpeOco_Num AS aNum, " & _
                        "OpePrv.OpePrv_Nom AS aNom, " & _
                        "OpeOco.OpeOco_Tca AS aTca, " & _
                        "OpeOco.OpeOco_Piv AS aPiv, " & _
                        "OpeOco.OpeOco_Iva AS aIva, " & _
                        "OpeOco.OpeOco_Mon AS aMon, " & _
                        "OpeOco.OpeOco_Tiv AS aTiv, " & _
                        "0.00 AS aSub, " & _
                        "0.00 AS aTot, " & _
                        "OpePrv.OpePrv_Gpo AS aGpo, " & _
                        "OpePrv.OpePrv_Sel AS aSel, " & _
                        "SUBSTRING(OpeOco.OpeOco_Cve, 1, 4) AS aAno, " & _
                        "SUBSTRING(OpeOco.OpeOco_Cve, 5, 6) AS aFac, " & _
                        "OpeOco.OpeOco_Sta AS aSta, " & _
                        "SUBSTRING(OpeOco.OpeOco_Conc, 5, 6) AS aConc, " & _
                        "OpeOco.OpeOco_FecConc AS aFConc, " & _
                        "OpeOco.OpeOco_Sfa AS aSfa " & _
                        "FROM   OpePrv " & _
                        "INNER JOIN " & _
                        "OpeOco ON OpePrv.OpePrv_Cve = OpeOco.OpeOco_Num"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwMoc"
            Actualiza_BDOpe()
            ' The nested join first binds OpeCiu to OpePrv, then joins that pair to OpeOco on
            ' OpeOco_Num, all inner. A line appears only when its OpeIns row, its OpeOco row, its
            ' OpePrv row and that row's OpeCiu row all exist.
            strVersion = "CREATE VIEW vwMoc AS " & _
                         "SELECT " & _
                         "OpeMoc.OpeMoc_Con AS aCon, " & _
                         "OpeMoc.OpeMoc_Cve AS aCve, " & _
                         "OpeMoc.OpeMoc_Ins AS aIns, " & _
                         "OpeIns.OpeIns_Des AS aDes, " & _
                         "OpeMoc.OpeMoc_Can AS aCan, " & _
                         "OpeMoc.OpeMoc_Sur AS aSur, " & _
                         "OpeIns.OpeIns_Uco AS aUco, " & _
                         "OpeMoc.OpeMoc_Uni AS aUni, " & _
                         "OpeMoc.OpeMoc_Can * OpeMoc.OpeMoc_Uni AS aExt, " & _
                         "OpeIns.OpeIns_Iva AS aTiv, " & _
                         "OpeMoc.OpeMoc_Iva AS aIva, " & _
                         "OpeOco.OpeOco_Num AS aNum, " & _
                         "OpePrv.OpePrv_Rfc AS aRfc, " & _
                         "OpePrv.OpePrv_Nom AS aNom, " & _
                         "OpePrv.OpePrv_Dom AS aDom, " & _
                         "OpePrv.OpePrv_Col AS aCol, " & _
                         "OpeCiu.OpeCiu_Ciu AS aCiu, " & _
                         "OpePrv.OpePrv_Cp AS aCp, " & _
                         "OpePrv.OpePrv_Fol AS aFol, " & _
                         "OpePrv.OpePrv_Cur AS aCur, " & _
                         "OpeIns.OpeIns_Gpo AS aGpo, " & _
                         "OpeIns.OpeIns_Sel AS aSel, " & _
                         "OpeIns.OpeIns_Tip AS aTii, " & _
                         "OpeOco.OpeOco_Fec AS aFec, " & _
                         "OpeOco.OpeOco_Tca AS aTca, " & _
                         "OpeOco.OpeOco_Mon AS aMon, " & _
                         "SUBSTRING(OpeOco.OpeOco_Cve, 1, 4) AS aAno, " & _
                         "SUBSTRING(OpeOco.OpeOco_Cve, 5, 6) AS aOco, " & _
                         "OpeOco.OpeOco_Sta AS aSta, " & _
                         "SUBSTRING(OpeOco.OpeOco_Conc, 5, 6) AS aConc, " & _
                         "OpeOco.OpeOco_FecConc AS aFecConc, " & _
                         "OpeOco.OpeOco_Sfa AS aSfa " & _
                         "FROM    OpeMoc " & _
                         "INNER JOIN " & _
                         "OpeIns ON OpeMoc.OpeMoc_Ins = OpeIns.OpeIns_Cve " & _
                         "INNER JOIN " & _
                         "OpeOco ON OpeMoc.OpeMoc_Cve = OpeOco.OpeOco_Cve " & _
                         "INNER JOIN " & _
                         "OpeCiu INNER JOIN OpePrv ON OpeCiu.OpeCiu_Cve = OpePrv.OpePrv_Ciu ON " & _
                         "OpeOco.OpeOco_Num = OpePrv.OpePrv_Cve "
            Actualiza_BDOpe()
            Mid$(strVector, 21, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        'AGREGAR LA TABLA DE ACCIONS
        Leer_TablaVersion()
        ' Step 22 tests = "0", like step 1. It creates OpeAci, OpeAcc and OpeTrc, with views whose
        ' aTot is a constant 0.00. It also gives OpeIns two 100-character columns filled with "0"
        ' in every row.
        If Mid$(strVector, 22, 1) = "0" Then
            strVersion = "CREATE TABLE OpeAci " & _
            "(OpeAci_Clave char(3) NOT NULL, " & _
            "OpeAci_Desc char(80), " & _
            "OpeAci_Cta char(19), " & _
            "OpeAci_Nom char(100), " & _
            "PRIMARY KEY (OpeAci_Clave))"
            Actualiza_BDOpe()
            strVersion = "CREATE TABLE OpeAcc " & _
            "(OpeAcc_Clave char(3) NOT NULL, " & _
            "OpeAcc_Desc char(80), " & _
            "OpeAcc_Cta char(19), " & _
            "OpeAcc_Nom char(100), " & _
            "PRIMARY KEY (OpeAcc_Clave))"
            Actualiza_BDOpe()
            strVersion = "CREATE TABLE OpeTrc " & _
            "(OpeTrc_Clave char(6) NOT NULL, " & _
            "OpeTrc_Zon char(3), " & _
            "OpeTrc_Sel char(3), " & _
            "OpeTrc_Cta char(19), " & _
            "OpeTrc_Nom char(100), " & _
            "OpeTrc_Imp decimal (18,4), " & _
            "OpeTrc_Ct2 char(19), " & _
            "OpeTrc_Nc2 char(100), " & _
            "PRIMARY KEY (OpeTrc_Clave))"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwAci AS SELECT OpeAci_Clave AS aCve, OpeAci_Desc AS aDes, OpeAci_Cta AS aCta, OpeAci_Nom AS aNom, 0.00 AS aTot FROM OpeAci"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwAcc AS SELECT OpeAcc_Clave AS aCve, OpeAcc_Desc AS aDes, OpeAcc_Cta AS aCta, OpeAcc_Nom AS aNom, 0.00 AS aTot FROM OpeAcc"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeIns ADD OpeIns_Aci char(100)"
            Actualiza_BDOpe()
            ' Existing OpeIns rows would hold NULL in the new column, so the UPDATE gives each of
            ' them one hundred "0" characters.
            strVersion = "UPDATE OpeIns SET OpeIns_Aci = " & PreparaStr(StrDup(100, "0"))
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeIns ADD OpeIns_Acc char(100)"
            Actualiza_BDOpe()
            strVersion = "UPDATE OpeIns SET OpeIns_Acc = " & PreparaStr(StrDup(100, "0"))
            Actualiza_BDOpe()
            Mid$(strVector, 22, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        'MODULOS DE FACTURAS
        Leer_TablaVersion()
        ' Step 23 tests = "0" and is the largest step. It creates six tables, adds columns to
        ' OpeDoc, OpePrm, OpeCli, OpePrv, OpeCiu, OpeZon and OpeIns, and rebuilds vwCiu, vwDoc,
        ' vwMov, vwCli, vwPrv and vwZon. Each statement runs even if an earlier one fails, and the
        ' mark is set at the end regardless.
        If Mid$(strVector, 23, 1) = "0" Then
            ' OpeFeFol is keyed by its int start value OpeFeFol_Ini, so no two rows share a start
            ' value.
            strVersion = "CREATE TABLE OpeFeFol " & _
            "(OpeFeFol_Ini int NOT NULL, " & _
            "OpeFeFol_Fin int, " & _
            "OpeFeFol_Can int, " & _
            "OpeFeFol_Ser char(10), " & _
            "OpeFeFol_Apr char(14), " & _
            "OpeFeFol_Ano char(4), " & _
            "PRIMARY KEY (OpeFeFol_Ini))"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwFeFol AS SELECT OpeFeFol_Ini AS aIni, OpeFeFol_Fin AS aFin, OpeFeFol_Can AS aCan, OpeFeFol_Ser AS aSer, OpeFeFol_Apr AS aApr, OpeFeFol_Ano AS aAno FROM OpeFeFol"
            Actualiza_BDOpe()
            ' The text columns added to OpeDoc can hold strings longer than the 8000-byte limit of
            ' char and varchar.
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_FePed text"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_FeFei text"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_FeAdu text"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_FeCadOri text"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_FeSelDig text"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_FeFec char(19)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_FeNumCer char(20)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_FeNumApr char(14)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_FeAnoApr char(4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_FeSer char(10)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_FeImp decimal (18,2)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_FeSta char(1)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_FeCanc datetime"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_FeSer char(10)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_FeRutSel char(100)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_FeSelPsw char(50)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_FeRutCer char(100)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_FeNumCer char(20)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_FeCadCer char(10)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_FeNumApr char(14)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_FeAnoApr char(4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_Num char(10)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_Cp char(10)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_Mun char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_CveCiu char(3)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_SvrSmtp char(40)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_CveSmtp char(1)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_SegSmtp char(1)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_PtoSmtp char(5)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_DeEmi char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_PswEmi char(20)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_AsuEmi char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_MsgEmi text"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_Copia char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_Iva0 decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_Iva1 decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_Iva2 decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_Iva3 decimal (18,4)"
            Actualiza_BDOpe()
            ' PreparaStr receives numbers here and works on their text form: 16 becomes '16', 11
            ' becomes '11', and 0 becomes '0' rather than NULL because "0" is not blank. SQL
            ' Server converts the quoted text to decimal(18,4) on assignment. Only the row with
            ' key '0001' changes.
            strVersion = "UPDATE OpePrm SET OpePrm_Iva0 = " & PreparaStr(16) & " ,OpePrm_Iva1 = " & PreparaStr(11) & " ,OpePrm_Iva2 = " & PreparaStr(0) & " ,OpePrm_Iva3 = " & PreparaStr(0) & " WHERE OpePrm_Cve = " & PreparaStr("0001")
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeCli ADD OpeCli_Num char(10)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeCli ADD OpeCli_Mun char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeCli ADD OpeCli_CC char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrv ADD OpePrv_CC char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeCiu ADD OpeCiu_Pai char(80)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwCiu"
            Actualiza_BDOpe()
            ' vwCiu now exposes OpeCiu_Pai. The drop and create come after the ALTER above, so the
            ' column exists when the view is defined.
            strVersion = "CREATE VIEW vwCiu AS SELECT OpeCiu_Cve AS aCve, OpeCiu_Ciu AS aCiu, OpeCiu_Edo AS aEdo, OpeCiu_Pai AS aPai FROM OpeCiu "
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwDoc"
            Actualiza_BDOpe()
            ' vwDoc inner joins OpeAlm on OpeDoc_Alo, so a row whose OpeDoc_Alo has no
            ' OpeAlm_Clave is excluded. OpeAge and OpePrv are left joins, so rows without them
            ' stay, with NULL in those columns. aSub and aTot are constant zeros.
            strVersion = "CREATE VIEW vwDoc AS SELECT OpeDoc.OpeDoc_Cve AS aCve, OpeDoc.OpeDoc_Tip AS aTip, OpeDoc.OpeDoc_Num AS aNum, OpeDoc.OpeDoc_Fac AS aFac, OpeDoc.OpeDoc_Nom AS aNom, OpeDoc.OpeDoc_Alo AS aAlo, OpeDoc.OpeDoc_Ald AS aAld, OpeDoc.OpeDoc_Fec AS aFec, OpeDoc.OpeDoc_Dsc AS aDsc, OpeDoc.OpeDoc_Tca AS aTca, OpeDoc.OpeDoc_Ies AS aIes, OpeDoc.OpeDoc_Iva AS aIva, OpeDoc.OpeDoc_Mon AS aMon, OpeDoc.OpeDoc_Ped AS aPed, OpeDoc.OpeDoc_Fei AS aFei, OpeDoc.OpeDoc_Adu AS aAdu, 0.00 AS aSub, 0.00 AS aTot, OpeDoc.OpeDoc_Tiv AS aTiv, OpePrv.OpePrv_Gpo AS aGpo, OpePrv.OpePrv_Sel AS aSel, OpeDoc.OpeDoc_Pol AS aPol, OpePrv.OpePrv_Cta AS aCta, OpePrv.OpePrv_CtaNom AS aNoc, OpeDoc.OpeDoc_Hoj AS aHoj, OpeDoc.OpeDoc_Ord AS aOrd, OpeDoc.OpeDoc_Age AS aAge, OpeDoc.OpeDoc_Cc AS aCc, OpeAge.OpeAge_Nom AS aNag, OpeAlm.OpeAlm_Desc AS aNalm, OpeDoc.OpeDoc_FePed AS aFePed, OpeDoc.OpeDoc_FeFei AS aFeFei, OpeDoc.OpeDoc_FeAdu AS aFeAdu, OpeDoc.OpeDoc_FeCadOri AS aCadOri, OpeDoc.OpeDoc_FeSelDig AS aSelDig, OpeDoc.OpeDoc_FeFec AS aFeFec, OpeDoc.OpeDoc_FeNumCer AS aFeNumCer, OpeDoc.OpeDoc_FeNumApr AS aFeNumApr, OpeDoc.OpeDoc_FeAnoApr AS aFeAnoApr, OpeDoc.OpeDoc_FeSer AS aFeSer, OpeDoc.OpeDoc_FeImp AS aFeImp, OpeDoc.OpeDoc_FeSta AS aFeSta, OpeDoc.OpeDoc_FeCanc AS aFeCanc FROM OpeDoc INNER JOIN OpeAlm ON OpeDoc.OpeDoc_Alo = OpeAlm.OpeAlm_Clave LEFT OUTER JOIN OpeAge ON OpeDoc.OpeDoc_Age = OpeAge.OpeAge_Cve LEFT OUTER JOIN OpePrv ON OpeDoc.OpeDoc_Num = OpePrv.OpePrv_Cve"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwMov"
            Actualiza_BDOpe()
            ' The chain starting with OpeMov sits on the right side of a RIGHT OUTER JOIN, so
            ' every OpeMov row is kept, with NULL in the document, OpePrv, item and OpeCiu columns
            ' where the related row is missing. aExt = OpeMov_Can × OpeMov_Uni and aExc =
            ' OpeMov_Can × OpeMov_Cto, so 4 × 2.5 = 10.
            strVersion = "CREATE VIEW vwMov AS SELECT OpeMov.OpeMov_Con AS aCon, OpeMov.OpeMov_Cve AS aCve, OpeMov.OpeMov_Ins AS aIns, OpeIns.OpeIns_Des AS aDes, OpeMov.OpeMov_Can AS aCan, OpeIns.OpeIns_Uco AS aUco, OpeMov.OpeMov_Uni AS aUni, OpeMov.OpeMov_Cto AS aCto, OpeMov.OpeMov_Can * OpeMov.OpeMov_Uni AS aExt, OpeMov.OpeMov_Can * OpeMov.OpeMov_Cto AS aExc, OpeIns.OpeIns_Iva AS aTiv, OpeDoc.OpeDoc_Num AS aNum, OpeDoc.OpeDoc_Nom AS aNom, OpeDoc.OpeDoc_Fec AS aFec, OpeDoc.OpeDoc_Tca AS aTca, OpeDoc.OpeDoc_Tip AS aTip, OpeDoc.OpeDoc_Fac AS aFac, OpeDoc.OpeDoc_Alo AS aAlo, OpeDoc.OpeDoc_Ald AS aAld, OpeMov.OpeMov_Iva AS aIva, OpePrv.OpePrv_Rfc AS aRfc, OpePrv.OpePrv_Dom AS aDom, OpePrv.OpePrv_Col AS aCol, OpeCiu.OpeCiu_Ciu AS aCiu, OpePrv.OpePrv_Cp AS aCp, OpePrv.OpePrv_Fol AS aFol, OpePrv.OpePrv_Cur AS aCur, OpeDoc.OpeDoc_Mon AS aMon, OpeIns.OpeIns_Gpo AS aGpo, OpeIns.OpeIns_Sel AS aSel, MONTH(OpeDoc.OpeDoc_Fec) AS aMes, OpeIns.OpeIns_Tip AS aTii, OpeIns.OpeIns_Pco AS aPco, OpeMov.OpeMov_Pes AS aPes, 0.0000 AS aPun, OpeDoc.OpeDoc_Hoj AS aHoj, OpeDoc.OpeDoc_Ord AS aOrd, OpeDoc.OpeDoc_Age AS aAge, OpeCc.OpeCc_Nom AS aCc, OpeDoc.OpeDoc_Ped AS aDPed, OpeDoc.OpeDoc_Fei AS aDFei, OpeDoc.OpeDoc_Adu AS aDAdu, OpeIns.OpeIns_Ped AS aIPed, OpePed.OpePed_Fec AS aIFec, OpePed.OpePed_Adu AS aIAdu, OpeMov.OpeMov_Txt AS aTxt, OpeDoc.OpeDoc_FeCadOri AS aCadOri, OpeDoc.OpeDoc_FeSelDig AS aSelDig, OpeDoc.OpeDoc_FeFec AS aFeFec, OpeDoc.OpeDoc_FeNumCer AS aFeNumCer, OpeDoc.OpeDoc_FeNumApr AS aFeNumApr, OpeDoc.OpeDoc_FeAnoApr AS aFeAnoApr FROM OpeCiu RIGHT OUTER JOIN OpeMov LEFT OUTER JOIN OpeIns ON OpeMov.OpeMov_Ins = OpeIns.OpeIns_Cve LEFT OUTER JOIN OpePed ON OpeIns.OpeIns_Ped = OpePed.OpePed_Ped LEFT OUTER JOIN OpeCc RIGHT OUTER JOIN OpeDoc ON OpeCc.OpeCc_Cve = OpeDoc.OpeDoc_Cc ON OpeMov.OpeMov_Cve = OpeDoc.OpeDoc_Cve LEFT OUTER JOIN OpePrv ON OpeDoc.OpeDoc_Num = OpePrv.OpePrv_Cve ON OpeCiu.OpeCiu_Cve = OpePrv.OpePrv_Ciu"
            Actualiza_BDOpe()
            ' aTot adds OpeDoc_FeImp and OpeDoc_Iva, so 100 + 16 = 116. aIet is the constant 'I',
            ' and aMesCanc is NULL whenever OpeDoc_FeCanc is NULL. The inner join restricts the
            ' view to rows whose OpeDoc_Num is an OpeCli key.
            strVersion = "CREATE VIEW vwInfMesFe AS SELECT OpeDoc.OpeDoc_Num AS aCli, OpeCli.OpeCli_Rfc AS aRfc, OpeCli.OpeCli_Nom AS aNom, OpeDoc.OpeDoc_FeSer AS aSer, OpeDoc.OpeDoc_Fac AS aFol, OpeDoc.OpeDoc_Fec AS aFecDoc, OpeDoc.OpeDoc_FeNumCer AS aNumCer, OpeDoc.OpeDoc_FeNumApr AS aNumApr, OpeDoc.OpeDoc_FeAnoApr AS aAnoApr, OpeDoc.OpeDoc_FeFec AS aFecExp, OpeDoc.OpeDoc_FeImp AS aImp, OpeDoc.OpeDoc_Iva AS aIva, OpeDoc.OpeDoc_FeImp + OpeDoc.OpeDoc_Iva AS aTot, OpeDoc.OpeDoc_FeSta AS aSta, 'I' AS aIet, OpeDoc.OpeDoc_FePed AS aPedImp, OpeDoc.OpeDoc_FeFei AS aFecImp, OpeDoc.OpeDoc_FeAdu AS aAduImp, OpeDoc.OpeDoc_Tip AS aTip, OpeDoc.OpeDoc_FeCanc AS aFecCanc, MONTH(OpeDoc.OpeDoc_FeCanc) AS aMesCanc FROM OpeDoc INNER JOIN OpeCli ON OpeDoc.OpeDoc_Num = OpeCli.OpeCli_Cve"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwCli"
            Actualiza_BDOpe()
            ' vwCli now also exposes OpeCiu_Edo and OpeCiu_Pai, plus the three OpeCli columns
            ' added earlier in this step. It keeps the inner join to OpeCiu.
            strVersion = "CREATE VIEW vwCli AS SELECT OpeCli.OpeCli_Cve AS aCve, OpeCli.OpeCli_Rfc AS aRfc, OpeCli.OpeCli_Nom AS aNom, OpeCli.OpeCli_Dom AS aDom, OpeCli.OpeCli_Col AS aCol, OpeCli.OpeCli_Ciu AS aCiu, OpeCiu.OpeCiu_Ciu AS aNoc, OpeCiu.OpeCiu_Edo AS aEdo, OpeCiu.OpeCiu_Pai AS aPai, OpeCli.OpeCli_Cp AS aCp, OpeCli.OpeCli_Tel AS aTel, OpeCli.OpeCli_Fax AS aFax, OpeCli.OpeCli_Ema AS aEma, OpeCli.OpeCli_Fol AS aFol, OpeCli.OpeCli_Cur AS aCur, OpeCli.OpeCli_Gpo AS aGpo, OpeCli.OpeCli_Sel AS aSel, OpeCli.OpeCli_Tte AS aTte, OpeCli.OpeCli_Top AS aTop, OpeCli.OpeCli_Cta AS aCta, OpeCli.OpeCli_CtaNom AS aCtaNom, OpeCli.OpeCli_Ct2 AS aCt2, OpeCli.OpeCli_Ct2Nom AS aCt2Nom, OpeCli.OpeCli_TabPre AS aTabPre, OpeCli.OpeCli_Dsc AS aDsc, OpeCli.OpeCli_Dia AS aDia, OpeCli.OpeCli_Cre AS aCre, OpeCli.OpeCli_Zon AS aZon, OpeCli.OpeCli_NomCom AS aNomCom, OpeCli.OpeCli_Num AS aNum, OpeCli.OpeCli_Mun AS aMun, OpeCli.OpeCli_CC AS aCC FROM OpeCli INNER JOIN OpeCiu ON OpeCli.OpeCli_Ciu = OpeCiu.OpeCiu_Cve"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwPrv"
            Actualiza_BDOpe()
            ' vwPrv is rewritten with table-qualified names and gains aCC from OpePrv_CC, added
            ' above. It keeps the inner join to OpeCiu.
            strVersion = "CREATE VIEW vwPrv AS SELECT OpePrv.OpePrv_Cve AS aCve, OpePrv.OpePrv_Rfc AS aRfc, OpePrv.OpePrv_Nom AS aNom, OpePrv.OpePrv_Dom AS aDom, OpePrv.OpePrv_Col AS aCol, OpePrv.OpePrv_Ciu AS aCiu, OpeCiu.OpeCiu_Ciu AS aNci, OpePrv.OpePrv_Tel AS aTel, OpePrv.OpePrv_Fax AS aFax, OpePrv.OpePrv_Ema AS aEma, OpePrv.OpePrv_Fol AS aFol, OpePrv.OpePrv_Cur AS aCur, OpePrv.OpePrv_Gpo AS aGpo, OpePrv.OpePrv_Sel AS aSel, OpePrv.OpePrv_Tte AS aTte, OpePrv.OpePrv_Top AS aTop, OpePrv.OpePrv_Cta AS aCta, OpePrv.OpePrv_CtaNom AS aNoc, OpePrv.OpePrv_Ct2 AS aCt2, OpePrv.OpePrv_Ct2Nom AS aNo2, OpePrv.OpePrv_Cp AS aCp, OpePrv.OpePrv_Zon AS aZon, OpePrv.OpePrv_NomCom AS aNomCom, OpePrv.OpePrv_TabPre AS aTabPre, OpePrv.OpePrv_Dsc AS aDsc, OpePrv.OpePrv_Dia AS aDia, OpePrv.OpePrv_Cre AS aCre, OpePrv.OpePrv_Pai AS aPai, OpePrv.OpePrv_Nac AS aNac, OpePrv.OpePrv_CC AS aCC FROM OpePrv INNER JOIN OpeCiu ON OpePrv.OpePrv_Ciu = OpeCiu.OpeCiu_Cve"
            Actualiza_BDOpe()
            'CONTROL DE OTROS PROVEEDORES ***********************************************************
            strVersion = "CREATE TABLE OpeOtr (OpeOtr_Cve char(5) NOT NULL, OpeOtr_Rfc char(20), OpeOtr_Nom char(80), OpeOtr_NomCom char(80), OpeOtr_Ema char(80), OpeOtr_CC char(80), OpeOtr_Gpo char(3), OpeOtr_Zon char(3) PRIMARY KEY (OpeOtr_Cve))"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwOtr AS SELECT OpeOtr_Cve AS aCve, OpeOtr_Rfc AS aRfc, OpeOtr_Nom AS aNom, OpeOtr_NomCom AS aNomCom, OpeOtr_Ema AS aEma, OpeOtr_CC AS aCC, OpeOtr_Gpo AS aGpo, OpeOtr_Zon AS aZon FROM OpeOtr "
            Actualiza_BDOpe()
            'DIRECTORIO DE AGENTES *****************************************************************************
            strVersion = "CREATE TABLE OpeAgr (OpeAgr_Con int PRIMARY KEY IDENTITY, OpeAgr_Gpo char(3), OpeAgr_Tip char(1), OpeAgr_Cve char(5), OpeAgr_Nom char(80), OpeAgr_Ema char(80))"
            Actualiza_BDOpe()
            ' vwAgr inner joins OpeGpo, so a row whose OpeAgr_Gpo matches no OpeGpo_Clave is not
            ' listed. aDes is that OpeGpo row's OpeGpo_Desc.
            strVersion = "CREATE VIEW vwAgr AS SELECT OpeAgr.OpeAgr_Con AS aCon, OpeAgr.OpeAgr_Gpo AS aGpo, OpeAgr.OpeAgr_Tip AS aTip, OpeAgr.OpeAgr_Cve AS aCve, OpeAgr.OpeAgr_Nom AS aNom, OpeAgr.OpeAgr_Ema AS aEma, OpeGpo.OpeGpo_Desc AS aDes FROM OpeAgr INNER JOIN OpeGpo ON OpeAgr.OpeAgr_Gpo = OpeGpo.OpeGpo_Clave"
            Actualiza_BDOpe()
            'DIRECTORIO DE ENVIOS DE EMAIL *********************************************************************
            strVersion = "CREATE TABLE OpeEnv (OpeEnv_Con int PRIMARY KEY IDENTITY, OpeEnv_Fec datetime, OpeEnv_Tip char(1), OpeEnv_Cve char(5), OpeEnv_Nom char(80), OpeEnv_Ema char(80), OpeEnv_Asu char(80), OpeEnv_Msg text)"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwEnv AS SELECT OpeEnv_Fec AS aFec, OpeEnv_Tip AS aTip, OpeEnv_Cve AS aCve, OpeEnv_Nom AS aNom, OpeEnv_Ema AS aEma, OpeEnv_Asu AS aAsu, OpeEnv_Msg AS aMsg FROM OpeEnv"
            Actualiza_BDOpe()
            'TABLA PARA CONSTRUCCION DE ARCHIVO DE ENVIO DE ARCHIVO *********************************************
            strVersion = "CREATE TABLE OpeAdj (OpeAdj_Con int PRIMARY KEY IDENTITY, OpeAdj_Rut char(250)) "
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwAdj AS SELECT OpeAdj_Con AS aCon, OpeAdj_Rut AS aRut FROM OpeAdj"
            Actualiza_BDOpe()
            ' OpeZon gains OpeZon_Ema, and vwZon is rebuilt a second time with aIva from step 15
            ' and the new aEma.
            strVersion = "ALTER TABLE OpeZon ADD OpeZon_Ema char(80)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwZon"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwZon AS SELECT OpeZon_Cve AS aCve, OpeZon_Des AS aDes, OpeZon_Cta AS aCta, OpeZon_Nom AS aNom, OpeZon_Iva AS aIva, OpeZon_Ema AS aEma FROM OpeZon"
            Actualiza_BDOpe()
            'CONTROL DE SERVIDORES DE EMAIL **************************************************************************
            strVersion = "CREATE TABLE OpeSvr (OpeSvr_Nom char(80) NOT NULL, PRIMARY KEY (OpeSvr_Nom))"
            Actualiza_BDOpe()
            ' Adds two char(19) columns to OpeIns. No view is rebuilt for them in this step.
            strVersion = "ALTER TABLE OpeIns ADD OpeIns_CtaCntCom char(19)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeIns ADD OpeIns_CtaCntVta char(19)"
            Actualiza_BDOpe()
            Mid$(strVector, 23, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        'ALGUNA HECHA PARA QUE LAS VENTAS SE PUEDAN HACER POR ALMACEN
        Leer_TablaVersion()
        ' Step 24 adds OpeAlm_Scv and OpeGpo_Scv and rebuilds vwAlm and vwGpo to expose them. It
        ' also creates vwIfiCif for the first time.
        If Mid$(strVector, 24, 1) <> "1" Then
            'Agregar Solo-Consulta-Venta en la tabla de almacenes
            strVersion = "ALTER TABLE OpeAlm ADD OpeAlm_Scv char(1)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwAlm"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwAlm AS SELECT OpeAlm_Clave AS aCve, OpeAlm_Desc AS aDes, OpeAlm_Cta AS aCta, OpeAlm_Nom AS aNom, OpeAlm_Scv AS aScv FROM OpeAlm"
            Actualiza_BDOpe()
            'Agregar Solo-Consulta-Venta en la tabla de grupos
            strVersion = "ALTER TABLE OpeGpo ADD OpeGpo_Scv char(1)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwGpo"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwGpo AS SELECT OpeGpo_Clave AS aCve, OpeGpo_Desc AS aDes, OpeGpo_Ins AS aIns, OpeGpo_Can AS aCan, OpeGpo_Scv AS aScv FROM OpeGpo"
            Actualiza_BDOpe()
            'Agregar vista para reporte de INVENTARIO FINAL INICIAL
            strVersion = "CREATE VIEW vwIfiCif AS " & _
                        "SELECT " & _
                        "OpeIfi.OpeIfi_Cve AS aCve, " & _
                        "OpeIfi.OpeIfi_00 AS aC00, " & _
                        "OpeCif.OpeCif_00 AS aI00, " & _
                        "OpeIfi.OpeIfi_00 * OpeCif.OpeCif_00 AS aE00, " & _
                        "OpeIfi.OpeIfi_01 AS aC01, " & _
                        "OpeCif.OpeCif_01 AS aI01, " & _
                        "OpeIfi.OpeIfi_01 * OpeCif.OpeCif_01 AS aE01, " & _
                        "OpeIfi.OpeIfi_02 AS aC02, " & _
                        "OpeCif.OpeCif_02 AS aI02, " & _
                        "OpeIfi.OpeIfi_02 * OpeCif.OpeCif_02 AS aE02, " & _
                        "OpeIfi.OpeIfi_03 AS aC03, " & _
                        "OpeCif.OpeCif_03 AS aI03, " & _
                        "OpeIfi.OpeIfi_03 * OpeCif.OpeCif_03 AS aE03, " & _
                        "OpeIfi.OpeIfi_04 AS aC04, " & _
                        "OpeCif.OpeCif_04 AS aI04, " & _
                        "OpeIfi.OpeIfi_04 * OpeCif.OpeCif_04 AS aE04, " & _
                        "OpeIfi.OpeIfi_05 AS aC05, " & _
                        "OpeCif.OpeCif_05 AS aI05, " & _
                        "OpeIfi.OpeIfi_05 * OpeCif.OpeCif_05 AS aE05, " & _
                        "OpeIfi.OpeIfi_06 AS aC06, " & _
                        "OpeCif.OpeCif_06 AS aI06, " & _
                        "OpeIfi.OpeIfi_06 * OpeCif.OpeCif_06 AS aE06, " & _
                        "OpeIfi.OpeIfi_07 AS aC07, " & _
                        "OpeCif.OpeCif_07 AS aI07, " & _
                        "OpeIfi.OpeIfi_07 * OpeCif.OpeCif_07 AS aE07, " & _
                        "OpeIfi.OpeIfi_08 AS aC08, " & _
                        "OpeCif.OpeCif_08 AS aI08, " & _
                        "OpeIfi.OpeIfi_08 * OpeCif.OpeCif_08 AS aE08, " & _
                        "OpeIfi.OpeIfi_09 AS aC09, " & _
                        "OpeCif.OpeCif_09 AS aI09, " & _
                        "OpeIfi.OpeIfi_09 * OpeCif.OpeCif_09 AS aE09, " & _
                        "OpeIfi.OpeIfi_10 AS aC10, " & _
                        "OpeCif.OpeCif_10 AS aI10, " & _
                        "OpeIfi.OpeIfi_10 * OpeCif.OpeCif_10 AS aE10, " & _
                        "OpeIfi.OpeIfi_11 AS aC11, " & _
                        "OpeCif.OpeCif_11 AS aI11, " & _
                        "OpeIfi.OpeIfi_11 * OpeCif.OpeCif_11 AS aE11, " & _
                        "OpeIfi.OpeIfi_12 AS aC12, " & _
                        "OpeCif.OpeCif_12 AS aI12, " & _
                        "OpeIfi.OpeIfi_12 * OpeCif.OpeCif_12 AS aE12, " & _
                        "OpeIfi.OpeIfi_Alm AS aAlm, " & _
                        "OpeAlm.OpeAlm_Desc AS aNomAlm, " & _
                        "OpeIfi.OpeIfi_Ins AS aIns, " & _
                        "OpeIns.OpeIns_Des AS aNomIns, " & _
                        "OpeIns.OpeIns_Uco AS aUni, " & _
                        "OpeIns.OpeIns_Gpo AS aGpo, " & _
                        "OpeGpo.OpeGpo_Desc AS aNomGpo " & _
                        "FROM OpeIfi " & _
                        "INNER JOIN OpeCif " & _
                        "ON OpeIfi.OpeIfi_Cve = OpeCif.OpeCif_Cve " & _
                        "INNER JOIN OpeAlm " & _
                        "ON OpeIfi.OpeIfi_Alm = OpeAlm.OpeAlm_Clave " & _
                        "INNER JOIN OpeIns " & _
                        "ON OpeIfi.OpeIfi_Ins = OpeIns.OpeIns_Cve " & _
                        "INNER JOIN OpeGpo " & _
                        "ON OpeIns.OpeIns_Gpo = OpeGpo.OpeGpo_Clave"
            ' vwIfiCif pairs each OpeIfi row with the OpeCif row of the same key. For each of the
            ' 13 numbered columns it shows both values and their product, so 10 in OpeIfi_05 and
            ' 2.5 in OpeCif_05 give aE05 = 25. All four joins are inner, so a row needs matching
            ' OpeCif, OpeAlm, OpeIns and OpeGpo rows.
            Actualiza_BDOpe()
            Mid$(strVector, 24, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        'VERSION 1.4.7.3    TERMINADO EL 22 DE NOVIEMBRE DEL 2008 *************
        Leer_TablaVersion()
        ' Step 25 adds three OpePrm columns and six OpeDoc columns, rebuilds vwDoc and vwMov to
        ' carry them, and creates OpeCbc, OpeCbd and OpeCbx with their views.
        If Mid$(strVector, 25, 1) <> "1" Then  'TRANSFERENCIA DE FACTURAS ELECTRONICAS o DIVERSOS MENSAJES ERP
            'Datos de acceso al pac para transferencia de facturas electronicas
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_Pac int"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_Usuario char(100)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_Password char(100)"
            Actualiza_BDOpe()
            ' char(36) matches the length of a UUID written with hyphens.
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_Uuid char(36)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_FecCert char(19)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_Qrc char(95)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_CadOriCerSat text"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_SelloSat text"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_CertSat char(20)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwDoc"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwDoc AS SELECT OpeDoc.OpeDoc_Cve AS aCve, OpeDoc.OpeDoc_Tip AS aTip, OpeDoc.OpeDoc_Num AS aNum, OpeDoc.OpeDoc_Fac AS aFac, OpeDoc.OpeDoc_Nom AS aNom, OpeDoc.OpeDoc_Alo AS aAlo, OpeDoc.OpeDoc_Ald AS aAld, OpeDoc.OpeDoc_Fec AS aFec, OpeDoc.OpeDoc_Dsc AS aDsc, OpeDoc.OpeDoc_Tca AS aTca, OpeDoc.OpeDoc_Ies AS aIes, OpeDoc.OpeDoc_Iva AS aIva, OpeDoc.OpeDoc_Mon AS aMon, OpeDoc.OpeDoc_Ped AS aPed, OpeDoc.OpeDoc_Fei AS aFei, OpeDoc.OpeDoc_Adu AS aAdu, 0.00 AS aSub, 0.00 AS aTot, OpeDoc.OpeDoc_Tiv AS aTiv, OpePrv.OpePrv_Gpo AS aGpo, OpePrv.OpePrv_Sel AS aSel, OpeDoc.OpeDoc_Pol AS aPol, OpePrv.OpePrv_Cta AS aCta, OpePrv.OpePrv_CtaNom AS aNoc, OpeDoc.OpeDoc_Hoj AS aHoj, OpeDoc.OpeDoc_Ord AS aOrd, OpeDoc.OpeDoc_Age AS aAge, OpeDoc.OpeDoc_Cc AS aCc, OpeAge.OpeAge_Nom AS aNag, OpeAlm.OpeAlm_Desc AS aNalm, OpeDoc.OpeDoc_FePed AS aFePed, OpeDoc.OpeDoc_FeFei AS aFeFei, OpeDoc.OpeDoc_FeAdu AS aFeAdu, OpeDoc.OpeDoc_FeCadOri AS aCadOri, OpeDoc.OpeDoc_FeSelDig AS aSelDig, OpeDoc.OpeDoc_FeFec AS aFeFec, OpeDoc.OpeDoc_FeNumCer AS aFeNumCer, OpeDoc.OpeDoc_FeNumApr AS aFeNumApr, OpeDoc.OpeDoc_FeAnoApr AS aFeAnoApr, OpeDoc.OpeDoc_FeSer AS aFeSer, OpeDoc.OpeDoc_FeImp AS aFeImp, OpeDoc.OpeDoc_FeSta AS aFeSta, OpeDoc.OpeDoc_FeCanc AS aFeCanc, OpeDoc.OpeDoc_Uuid AS aUuid, OpeDoc.OpeDoc_FecCert AS aFecCert, OpeDoc.OpeDoc_Qrc AS aQrc, OpeDoc.OpeDoc_CadOriCerSat AS aCadOriCerSat, OpeDoc.OpeDoc_SelloSat AS aSelloSat, OpeDoc.OpeDoc_CertSat AS aCertSat FROM  OpeDoc INNER JOIN OpeAlm ON OpeDoc.OpeDoc_Alo = OpeAlm.OpeAlm_Clave LEFT OUTER JOIN OpeAge ON OpeDoc.OpeDoc_Age = OpeAge.OpeAge_Cve LEFT OUTER JOIN OpePrv ON OpeDoc.OpeDoc_Num = OpePrv.OpePrv_Cve"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwMov"
            Actualiza_BDOpe()
            ' vwMov keeps the join chain from step 23. It adds aJpg, an empty value cast to image,
            ' and the six OpeDoc columns added in this step.
            strVersion = "CREATE VIEW vwMov AS SELECT OpeMov.OpeMov_Con AS aCon, OpeMov.OpeMov_Cve AS aCve, OpeMov.OpeMov_Ins AS aIns, OpeIns.OpeIns_Des AS aDes, OpeMov.OpeMov_Can AS aCan, OpeIns.OpeIns_Uco AS aUco, OpeMov.OpeMov_Uni AS aUni, OpeMov.OpeMov_Cto AS aCto, OpeMov.OpeMov_Can * OpeMov.OpeMov_Uni AS aExt, OpeMov.OpeMov_Can * OpeMov.OpeMov_Cto AS aExc, OpeIns.OpeIns_Iva AS aTiv, OpeDoc.OpeDoc_Num AS aNum, OpeDoc.OpeDoc_Nom AS aNom, OpeDoc.OpeDoc_Fec AS aFec, OpeDoc.OpeDoc_Tca AS aTca, OpeDoc.OpeDoc_Tip AS aTip, OpeDoc.OpeDoc_Fac AS aFac, OpeDoc.OpeDoc_Alo AS aAlo, OpeDoc.OpeDoc_Ald AS aAld, OpeMov.OpeMov_Iva AS aIva, OpePrv.OpePrv_Rfc AS aRfc, OpePrv.OpePrv_Dom AS aDom, OpePrv.OpePrv_Col AS aCol, OpeCiu.OpeCiu_Ciu AS aCiu, OpePrv.OpePrv_Cp AS aCp, OpePrv.OpePrv_Fol AS aFol, OpePrv.OpePrv_Cur AS aCur, OpeDoc.OpeDoc_Mon AS aMon, OpeIns.OpeIns_Gpo AS aGpo, OpeIns.OpeIns_Sel AS aSel, MONTH(OpeDoc.OpeDoc_Fec) AS aMes, OpeIns.OpeIns_Tip AS aTii, OpeIns.OpeIns_Pco AS aPco, OpeMov.OpeMov_Pes AS aPes, 0.0000 AS aPun, OpeDoc.OpeDoc_Hoj AS aHoj, OpeDoc.OpeDoc_Ord AS aOrd, OpeDoc.OpeDoc_Age AS aAge, OpeCc.OpeCc_Nom AS aCc, OpeDoc.OpeDoc_Ped AS aDPed, OpeDoc.OpeDoc_Fei AS aDFei, OpeDoc.OpeDoc_Adu AS aDAdu, OpeIns.OpeIns_Ped AS aIPed, OpePed.OpePed_Fec AS aIFec, OpePed.OpePed_Adu AS aIAdu, OpeMov.OpeMov_Txt AS aTxt, OpeDoc.OpeDoc_FeCadOri AS aCadOri, OpeDoc.OpeDoc_FeSelDig AS aSelDig, OpeDoc.OpeDoc_FeFec AS aFeFec, OpeDoc.OpeDoc_FeNumCer AS aFeNumCer, OpeDoc.OpeDoc_FeNumApr AS aFeNumApr, OpeDoc.OpeDoc_FeAnoApr AS aFeAnoApr, CAST('' AS Image) AS aJpg, OpeDoc.OpeDoc_Uuid AS aUuid, OpeDoc.OpeDoc_FecCert AS aFecCert, OpeDoc.OpeDoc_Qrc AS aQrc, OpeDoc.OpeDoc_CadOriCerSat AS aCadOriCerSat, OpeDoc.OpeDoc_SelloSat AS aSelloSat, OpeDoc.OpeDoc_CertSat AS aCertSat FROM  OpeCiu RIGHT OUTER JOIN OpeMov LEFT OUTER JOIN OpeIns ON OpeMov.OpeMov_Ins = OpeIns.OpeIns_Cve LEFT OUTER JOIN OpePed ON OpeIns.OpeIns_Ped = OpePed.OpePed_Ped LEFT OUTER JOIN OpeCc RIGHT OUTER JOIN OpeDoc ON OpeCc.OpeCc_Cve = OpeDoc.OpeDoc_Cc ON OpeMov.OpeMov_Cve = OpeDoc.OpeDoc_Cve LEFT OUTER JOIN OpePrv ON OpeDoc.OpeDoc_Num = OpePrv.OpePrv_Cve ON OpeCiu.OpeCiu_Cve = OpePrv.OpePrv_Ciu"
            Actualiza_BDOpe()
            'MODULO DE COBRANZAS ***************************************************************************************
            strVersion = "CREATE TABLE OpeCbc (OpeCbc_Cve char(5) NOT NULL, OpeCbc_Des char(12), OpeCbc_Tc decimal (18,4), OpeCbc_Sta char(1), PRIMARY KEY (OpeCbc_Cve))"
            Actualiza_BDOpe()
            strVersion = "CREATE TABLE OpeCbd (OpeCbd_Con int PRIMARY KEY IDENTITY, OpeCbd_Fol char(12), OpeCbd_Fec datetime, OpeCbd_Sub decimal (18,2), OpeCbd_Iva decimal (18,2), OpeCbd_Tc decimal (18,4), OpeCbd_Cam decimal (18,2), OpeCbd_Pro decimal (18,2))"
            Actualiza_BDOpe()
            strVersion = "CREATE TABLE OpeCbx (OpeCbx_Con int PRIMARY KEY IDENTITY, OpeCbx_Fol char(12), OpeCbx_Cve char(5), OpeCbx_Imp decimal (18,2), OpeCbx_Msg char(100))"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwCbc AS SELECT OpeCbc_Cve AS aCve, OpeCbc_Des AS aDes, OpeCbc_Tc AS aTc, OpeCbc_Sta AS aSta FROM OpeCbc"
            Actualiza_BDOpe()
            ' aTot is OpeCbd_Sub + OpeCbd_Iva, so 500 + 80 = 580. aNet and a91 to a99 are constant
            ' zero columns.
            strVersion = "CREATE VIEW vwCbd AS SELECT OpeCbd_Fol AS aFol, OpeCbd_Fec AS aFec, OpeCbd_Sub AS aSub, OpeCbd_Iva AS aIva, OpeCbd_Sub + OpeCbd_Iva AS aTot, OpeCbd_Tc AS aTc, OpeCbd_Cam AS aCam, OpeCbd_Pro AS aPro, 0.00 AS aNet, 0.00 AS a91, 0.00 AS a92, 0.00 AS a93, 0.00 AS a94, 0.00 AS a95, 0.00 AS a96, 0.00 AS a97, 0.00 AS a98, 0.00 AS a99 FROM OpeCbd"
            Actualiza_BDOpe()
            ' Both joins are inner. An OpeCbx row appears only when its _Fol matches an OpeCbd row
            ' and its _Cve matches an OpeCbc row. OpeCbd_Fol is not a key, so an OpeCbx row
            ' appears once for each OpeCbd row sharing its _Fol.
            strVersion = "CREATE VIEW vwCbx AS SELECT OpeCbx.OpeCbx_Fol AS aFol, OpeCbd.OpeCbd_Fec AS aFec, OpeCbx.OpeCbx_Cve AS aCve, OpeCbc.OpeCbc_Des AS aDes, OpeCbx.OpeCbx_Imp AS aImp, OpeCbd.OpeCbd_Tc AS aTc, OpeCbc.OpeCbc_Sta AS aSta, OpeCbd.OpeCbd_Sub AS aSub, OpeCbd.OpeCbd_Iva AS aIva, OpeCbd.OpeCbd_Sub + OpeCbd.OpeCbd_Iva AS aTot, OpeCbd.OpeCbd_Cam AS aCam, OpeCbd.OpeCbd_Pro AS aPro, OpeCbx.OpeCbx_Msg AS aMsg FROM OpeCbx INNER JOIN OpeCbd ON OpeCbx.OpeCbx_Fol = OpeCbd.OpeCbd_Fol INNER JOIN OpeCbc ON OpeCbx.OpeCbx_Cve = OpeCbc.OpeCbc_Cve"
            Actualiza_BDOpe()
            Mid$(strVector, 25, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        Leer_TablaVersion()
        ' Step 26 redefines six stored procedures with ALTER PROCEDURE, which requires each
        ' procedure to exist already. A missing one fails with a message, and the step is marked
        ' anyway.
        If Mid$(strVector, 26, 1) <> "1" Then
            'PROCEDIMIENTOS ALMACENADOS DEL SISTEMA
            strVersion = "ALTER PROCEDURE [dbo].[sp_CliPorIns] @FechaInicio as varchar(8), @FechaFinal as varchar(8), @Tip1 as varchar(1), @Tip2 as varchar(1) AS SELECT     dbo.OpeMov.OpeMov_Ins AS aIns, dbo.OpeIns.OpeIns_Des AS aDes, dbo.OpeDoc.OpeDoc_Num AS aNum, dbo.OpeDoc.OpeDoc_Nom AS aNom, SUM(dbo.OpeMov.OpeMov_Can) AS aCan, dbo.OpeIns.OpeIns_Uco AS aUco, SUM(dbo.OpeMov.OpeMov_Can * dbo.OpeMov.OpeMov_Uni) AS aSub,  SUM(dbo.OpeMov.OpeMov_Iva) AS aIva," & _
            " SUM(dbo.OpeMov.OpeMov_Can * dbo.OpeMov.OpeMov_Uni + dbo.OpeMov.OpeMov_Iva) AS aTot, dbo.OpeDoc.OpeDoc_Fec AS aFec, dbo.OpeDoc.OpeDoc_Tip AS aTip, dbo.OpeDoc.OpeDoc_Fac AS aFac, dbo.OpeIns.OpeIns_Gpo AS aGpo INTO          #vwCliIns FROM         dbo.OpeMov INNER JOIN dbo.OpeDoc ON dbo.OpeMov.OpeMov_Cve = dbo.OpeDoc.OpeDoc_Cve INNER JOIN dbo.OpeIns ON dbo.OpeMov.OpeMov_Ins = dbo.OpeIns.OpeIns_Cve WHERE     (dbo.OpeDoc.OpeDoc_Fec >= @FechaInicio) and (dbo.OpeDoc.OpeDoc_Fec <= @FechaFinal) GROUP BY dbo.OpeMov.OpeMov_Ins, dbo.OpeDoc.OpeDoc_Nom," & _
            " dbo.OpeIns.OpeIns_Des, dbo.OpeIns.OpeIns_Uco, dbo.OpeDoc.OpeDoc_Fec, dbo.OpeDoc.OpeDoc_Tip, dbo.OpeDoc.OpeDoc_Num, dbo.OpeDoc.OpeDoc_Fac, dbo.OpeIns.OpeIns_Gpo HAVING (dbo.OpeDoc.OpeDoc_Tip = @Tip1) or (dbo.OpeDoc.OpeDoc_Tip =@Tip2) ORDER BY dbo.OpeMov.OpeMov_Ins, dbo.OpeDoc.OpeDoc_Num SELECT * FROM #vwCliIns"
            Actualiza_BDOpe()
            ' sp_InsPorCli has the same body as sp_CliPorIns except for the temporary table name
            ' and the ORDER BY, which puts OpeDoc_Num before OpeMov_Ins.
            strVersion = "ALTER PROCEDURE [dbo].[sp_InsPorCli] @FechaInicio as varchar(8), @FechaFinal as varchar(8), @Tip1 as varchar(1), @Tip2 as varchar(1) AS SELECT     dbo.OpeMov.OpeMov_Ins AS aIns, dbo.OpeIns.OpeIns_Des AS aDes, dbo.OpeDoc.OpeDoc_Num AS aNum, dbo.OpeDoc.OpeDoc_Nom AS aNom, SUM(dbo.OpeMov.OpeMov_Can) AS aCan, dbo.OpeIns.OpeIns_Uco AS aUco, SUM(dbo.OpeMov.OpeMov_Can * dbo.OpeMov.OpeMov_Uni) AS aSub,  SUM(dbo.OpeMov.OpeMov_Iva) AS aIva," & _
            " SUM(dbo.OpeMov.OpeMov_Can * dbo.OpeMov.OpeMov_Uni + dbo.OpeMov.OpeMov_Iva) AS aTot, dbo.OpeDoc.OpeDoc_Fec AS aFec, dbo.OpeDoc.OpeDoc_Tip AS aTip, dbo.OpeDoc.OpeDoc_Fac AS aFac, dbo.OpeIns.OpeIns_Gpo AS aGpo INTO          #vwInsCli FROM         dbo.OpeMov INNER JOIN dbo.OpeDoc ON dbo.OpeMov.OpeMov_Cve = dbo.OpeDoc.OpeDoc_Cve INNER JOIN dbo.OpeIns ON dbo.OpeMov.OpeMov_Ins = dbo.OpeIns.OpeIns_Cve WHERE     (dbo.OpeDoc.OpeDoc_Fec >= @FechaInicio) and (dbo.OpeDoc.OpeDoc_Fec <= @FechaFinal) GROUP BY dbo.OpeMov.OpeMov_Ins, dbo.OpeDoc.OpeDoc_Nom," & _
            " dbo.OpeIns.OpeIns_Des, dbo.OpeIns.OpeIns_Uco, dbo.OpeDoc.OpeDoc_Fec, dbo.OpeDoc.OpeDoc_Tip, dbo.OpeDoc.OpeDoc_Num, dbo.OpeDoc.OpeDoc_Fac, dbo.OpeIns.OpeIns_Gpo HAVING (dbo.OpeDoc.OpeDoc_Tip = @Tip1) or (dbo.OpeDoc.OpeDoc_Tip =@Tip2) ORDER BY dbo.OpeDoc.OpeDoc_Num, dbo.OpeMov.OpeMov_Ins  SELECT * FROM #vwInsCli"
            Actualiza_BDOpe()
            ' The variants ending in 3 add a @Gpo parameter and keep only groups whose OpeIns_Gpo
            ' equals it, on top of the type filter.
            strVersion = "ALTER PROCEDURE [dbo].[sp_CliPorIns3] @FechaInicio as varchar(8), @FechaFinal as varchar(8), @Tip1 as varchar(1), @Tip2 as varchar(1), @Gpo as varchar(3) AS SELECT     dbo.OpeMov.OpeMov_Ins AS aIns, dbo.OpeIns.OpeIns_Des AS aDes, dbo.OpeDoc.OpeDoc_Num AS aNum, dbo.OpeDoc.OpeDoc_Nom AS aNom, SUM(dbo.OpeMov.OpeMov_Can) AS aCan, dbo.OpeIns.OpeIns_Uco AS aUco, SUM(dbo.OpeMov.OpeMov_Can * dbo.OpeMov.OpeMov_Uni) AS aSub,  SUM(dbo.OpeMov.OpeMov_Iva) AS aIva," & _
            " SUM(dbo.OpeMov.OpeMov_Can * dbo.OpeMov.OpeMov_Uni + dbo.OpeMov.OpeMov_Iva) AS aTot, dbo.OpeDoc.OpeDoc_Fec AS aFec, dbo.OpeDoc.OpeDoc_Tip AS aTip, dbo.OpeDoc.OpeDoc_Fac AS aFac, dbo.OpeIns.OpeIns_Gpo AS aGpo INTO          #vwCliIns FROM         dbo.OpeMov INNER JOIN dbo.OpeDoc ON dbo.OpeMov.OpeMov_Cve = dbo.OpeDoc.OpeDoc_Cve INNER JOIN dbo.OpeIns ON dbo.OpeMov.OpeMov_Ins = dbo.OpeIns.OpeIns_Cve WHERE     (dbo.OpeDoc.OpeDoc_Fec >= @FechaInicio) and (dbo.OpeDoc.OpeDoc_Fec <= @FechaFinal) GROUP BY dbo.OpeMov.OpeMov_Ins," & _
            " dbo.OpeDoc.OpeDoc_Nom, dbo.OpeIns.OpeIns_Des, dbo.OpeIns.OpeIns_Uco, dbo.OpeDoc.OpeDoc_Fec, dbo.OpeDoc.OpeDoc_Tip, dbo.OpeDoc.OpeDoc_Num, dbo.OpeDoc.OpeDoc_Fac, dbo.OpeIns.OpeIns_Gpo HAVING ((dbo.OpeDoc.OpeDoc_Tip = @Tip1) or (dbo.OpeDoc.OpeDoc_Tip = @Tip2)) and (dbo.OpeIns.OpeIns_Gpo = @Gpo) ORDER BY dbo.OpeMov.OpeMov_Ins, dbo.OpeDoc.OpeDoc_Num" & _
            " SELECT * FROM #vwCliIns"
            Actualiza_BDOpe()
            strVersion = "ALTER PROCEDURE [dbo].[sp_InsPorCli3] @FechaInicio as varchar(8), @FechaFinal as varchar(8), @Tip1 as varchar(1), @Tip2 as varchar(1), @Gpo as varchar(3) AS SELECT     dbo.OpeMov.OpeMov_Ins AS aIns, dbo.OpeIns.OpeIns_Des AS aDes, dbo.OpeDoc.OpeDoc_Num AS aNum, dbo.OpeDoc.OpeDoc_Nom AS aNom, SUM(dbo.OpeMov.OpeMov_Can) AS aCan, dbo.OpeIns.OpeIns_Uco AS aUco, SUM(dbo.OpeMov.OpeMov_Can * dbo.OpeMov.OpeMov_Uni) AS aSub,  SUM(dbo.OpeMov.OpeMov_Iva) AS aIva," & _
            " SUM(dbo.OpeMov.OpeMov_Can * dbo.OpeMov.OpeMov_Uni + dbo.OpeMov.OpeMov_Iva) AS aTot, dbo.OpeDoc.OpeDoc_Fec AS aFec, dbo.OpeDoc.OpeDoc_Tip AS aTip, dbo.OpeDoc.OpeDoc_Fac AS aFac, dbo.OpeIns.OpeIns_Gpo AS aGpo INTO          #vwInsCli FROM         dbo.OpeMov INNER JOIN dbo.OpeDoc ON dbo.OpeMov.OpeMov_Cve = dbo.OpeDoc.OpeDoc_Cve INNER JOIN dbo.OpeIns ON dbo.OpeMov.OpeMov_Ins = dbo.OpeIns.OpeIns_Cve WHERE     (dbo.OpeDoc.OpeDoc_Fec >= @FechaInicio) and (dbo.OpeDoc.OpeDoc_Fec <= @FechaFinal) GROUP BY dbo.OpeMov.OpeMov_Ins," & _
            " dbo.OpeDoc.OpeDoc_Nom, dbo.OpeIns.OpeIns_Des, dbo.OpeIns.OpeIns_Uco, dbo.OpeDoc.OpeDoc_Fec, dbo.OpeDoc.OpeDoc_Tip, dbo.OpeDoc.OpeDoc_Num, dbo.OpeDoc.OpeDoc_Fac, dbo.OpeIns.OpeIns_Gpo HAVING ((dbo.OpeDoc.OpeDoc_Tip = @Tip1) or (dbo.OpeDoc.OpeDoc_Tip = @Tip2)) and (dbo.OpeIns.OpeIns_Gpo = @Gpo) ORDER BY dbo.OpeDoc.OpeDoc_Num, dbo.OpeMov.OpeMov_Ins" & _
            "  SELECT * FROM #vwInsCli"
            Actualiza_BDOpe()
            ' The Prv procedures repeat the Cli query. None of the six joins OpeCli or OpePrv, so
            ' the only filters are the date range, the types passed in @Tip1 and @Tip2, and @Gpo
            ' where present.
            strVersion = "ALTER PROCEDURE [dbo].[sp_PrvPorIns] @FechaInicio as varchar(8), @FechaFinal as varchar(8), @Tip1 as varchar(1), @Tip2 as varchar(1) AS SELECT     dbo.OpeMov.OpeMov_Ins AS aIns, dbo.OpeIns.OpeIns_Des AS aDes, dbo.OpeDoc.OpeDoc_Num AS aNum, dbo.OpeDoc.OpeDoc_Nom AS aNom, SUM(dbo.OpeMov.OpeMov_Can) AS aCan, dbo.OpeIns.OpeIns_Uco AS aUco, SUM(dbo.OpeMov.OpeMov_Can * dbo.OpeMov.OpeMov_Uni) AS aSub,  SUM(dbo.OpeMov.OpeMov_Iva) AS aIva," & _
            " SUM(dbo.OpeMov.OpeMov_Can * dbo.OpeMov.OpeMov_Uni + dbo.OpeMov.OpeMov_Iva) AS aTot, dbo.OpeDoc.OpeDoc_Fec AS aFec, dbo.OpeDoc.OpeDoc_Tip AS aTip, dbo.OpeDoc.OpeDoc_Fac AS aFac, dbo.OpeIns.OpeIns_Gpo AS aGpo INTO          #vwPrvIns FROM         dbo.OpeMov INNER JOIN dbo.OpeDoc ON dbo.OpeMov.OpeMov_Cve = dbo.OpeDoc.OpeDoc_Cve INNER JOIN dbo.OpeIns ON dbo.OpeMov.OpeMov_Ins = dbo.OpeIns.OpeIns_Cve WHERE     (dbo.OpeDoc.OpeDoc_Fec >= @FechaInicio) and (dbo.OpeDoc.OpeDoc_Fec <= @FechaFinal) GROUP BY dbo.OpeMov.OpeMov_Ins," & _
            " dbo.OpeDoc.OpeDoc_Nom, dbo.OpeIns.OpeIns_Des, dbo.OpeIns.OpeIns_Uco, dbo.OpeDoc.OpeDoc_Fec, dbo.OpeDoc.OpeDoc_Tip, dbo.OpeDoc.OpeDoc_Num, dbo.OpeDoc.OpeDoc_Fac, dbo.OpeIns.OpeIns_Gpo HAVING (dbo.OpeDoc.OpeDoc_Tip = @Tip1) or (dbo.OpeDoc.OpeDoc_Tip =@Tip2) ORDER BY dbo.OpeMov.OpeMov_Ins, dbo.OpeDoc.OpeDoc_Num SELECT * FROM #vwPrvIns"
            Actualiza_BDOpe()
            strVersion = "ALTER PROCEDURE [dbo].[sp_InsPorPrv] @FechaInicio as varchar(8), @FechaFinal as varchar(8), @Tip1 as varchar(1), @Tip2 as varchar(1) AS SELECT     dbo.OpeMov.OpeMov_Ins AS aIns, dbo.OpeIns.OpeIns_Des AS aDes, dbo.OpeDoc.OpeDoc_Num AS aNum, dbo.OpeDoc.OpeDoc_Nom AS aNom, SUM(dbo.OpeMov.OpeMov_Can) AS aCan, dbo.OpeIns.OpeIns_Uco AS aUco, SUM(dbo.OpeMov.OpeMov_Can * dbo.OpeMov.OpeMov_Uni) AS aSub,  SUM(dbo.OpeMov.OpeMov_Iva) AS aIva," & _
            " SUM(dbo.OpeMov.OpeMov_Can * dbo.OpeMov.OpeMov_Uni + dbo.OpeMov.OpeMov_Iva) AS aTot, dbo.OpeDoc.OpeDoc_Fec AS aFec, dbo.OpeDoc.OpeDoc_Tip AS aTip, dbo.OpeDoc.OpeDoc_Fac AS aFac, dbo.OpeIns.OpeIns_Gpo AS aGpo INTO          #vwInsPrv FROM         dbo.OpeMov INNER JOIN dbo.OpeDoc ON dbo.OpeMov.OpeMov_Cve = dbo.OpeDoc.OpeDoc_Cve INNER JOIN dbo.OpeIns ON dbo.OpeMov.OpeMov_Ins = dbo.OpeIns.OpeIns_Cve WHERE     (dbo.OpeDoc.OpeDoc_Fec >= @FechaInicio) and (dbo.OpeDoc.OpeDoc_Fec <= @FechaFinal) GROUP BY dbo.OpeMov.OpeMov_Ins," & _
            " dbo.OpeDoc.OpeDoc_Nom, dbo.OpeIns.OpeIns_Des, dbo.OpeIns.OpeIns_Uco, dbo.OpeDoc.OpeDoc_Fec, dbo.OpeDoc.OpeDoc_Tip, dbo.OpeDoc.OpeDoc_Num, dbo.OpeDoc.OpeDoc_Fac, dbo.OpeIns.OpeIns_Gpo HAVING (dbo.OpeDoc.OpeDoc_Tip = @Tip1) or (dbo.OpeDoc.OpeDoc_Tip =@Tip2) ORDER BY dbo.OpeDoc.OpeDoc_Num, dbo.OpeMov.OpeMov_Ins" & _
            "  SELECT * FROM #vwInsPrv"
            Actualiza_BDOpe()
            Mid$(strVector, 26, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        Leer_TablaVersion()
        ' Step 27 tests = "0". It adds OpePrm columns, text columns on OpeMoc and OpeMpp, and five
        ' OpePre columns, then rebuilds vwMoc, vwMpp and vwPre to carry them.
        If Mid$(strVector, 27, 1) = "0" Then
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_DomExe char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_NumExe char(10)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_ColExe char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_ExpEn char(3)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_CpExe char(15)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_MunExe char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_RegFis int"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_ForPag int"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_MetPag int"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeMoc ADD OpeMoc_Txt char(250)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeMpp ADD OpeMpp_Txt char(250)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwMoc"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwMoc AS SELECT OpeMoc.OpeMoc_Con AS aCon, OpeMoc.OpeMoc_Cve AS aCve, OpeMoc.OpeMoc_Ins AS aIns, OpeIns.OpeIns_Des AS aDes, OpeMoc.OpeMoc_Can AS aCan, OpeMoc.OpeMoc_Sur AS aSur, OpeIns.OpeIns_Uco AS aUco, OpeMoc.OpeMoc_Uni AS aUni, OpeMoc.OpeMoc_Can * OpeMoc.OpeMoc_Uni AS aExt, OpeIns.OpeIns_Iva AS aTiv, OpeMoc.OpeMoc_Iva AS aIva, OpeOco.OpeOco_Num AS aNum, OpePrv.OpePrv_Rfc AS aRfc, OpePrv.OpePrv_Nom AS aNom, OpePrv.OpePrv_Dom AS aDom, OpePrv.OpePrv_Col AS aCol, OpeCiu.OpeCiu_Ciu AS aCiu, OpePrv.OpePrv_Cp AS aCp, OpePrv.OpePrv_Fol AS aFol, OpePrv.OpePrv_Cur AS aCur, OpeIns.OpeIns_Gpo AS aGpo, OpeIns.OpeIns_Sel AS aSel, OpeIns.OpeIns_Tip AS aTii, OpeOco.OpeOco_Fec AS aFec, OpeOco.OpeOco_Tca AS aTca, OpeOco.OpeOco_Mon AS aMon, SUBSTRING(OpeOco.OpeOco_Cve, 1, 4) AS aAno, SUBSTRING(OpeOco.OpeOco_Cve, 5, 6) AS aOco, OpeOco.OpeOco_Sta AS aSta, SUBSTRING(OpeOco.OpeOco_Conc, 5, 6) AS aConc, OpeOco.OpeOco_FecConc AS aFecConc, OpeOco.OpeOco_Sfa AS aSfa, OpeMoc.OpeMoc_Txt AS aTxt FROM OpeMoc INNER JOIN OpeIns ON OpeMoc.OpeMoc_Ins = OpeIns.OpeIns_Cve INNER JOIN OpeOco ON OpeMoc.OpeMoc_Cve = OpeOco.OpeOco_Cve INNER JOIN OpeCiu INNER JOIN OpePrv ON OpeCiu.OpeCiu_Cve = OpePrv.OpePrv_Ciu ON OpeOco.OpeOco_Num = OpePrv.OpePrv_Cve"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwMpp"
            Actualiza_BDOpe()
            ' The outer joins keep every OpeMpp row. aFac and aFol are the same substring,
            ' characters 5 to 10 of OpeMpp_Cve. OpeCli and OpeCiu columns are NULL when OpePdp or
            ' OpeCli has no match.
            strVersion = "CREATE VIEW vwMpp AS SELECT OpeMpp.OpeMpp_Con AS aCon, OpeMpp.OpeMpp_Cve AS aCve, SUBSTRING(OpeMpp.OpeMpp_Cve, 5, 6) AS aFac, OpeMpp.OpeMpp_Ins AS aIns, OpeRec.OpeRec_Des AS aDes, OpeMpp.OpeMpp_Can AS aCan, OpeRec.OpeRec_Uni AS aUco, OpeMpp.OpeMpp_Uni AS aUni, OpeMpp.OpeMpp_Iva AS aIva, OpeMpp.OpeMpp_Can * OpeMpp.OpeMpp_Uni AS aExt, OpePdp.OpePdp_Tiv AS aTiv, SUBSTRING(OpeMpp.OpeMpp_Cve, 5, 6) AS aFol, OpePdp.OpePdp_Cli AS aCli, OpePdp.OpePdp_Fec AS aFec, OpeCli.OpeCli_Rfc AS aRfc, OpeCli.OpeCli_Nom AS aNom, OpeCli.OpeCli_Dom AS aDom, OpeCli.OpeCli_Col AS aCol, OpeCiu.OpeCiu_Ciu AS aCiu, OpeCli.OpeCli_Cp AS aCp, OpePdp.OpePdp_Tca AS aTca, OpeMpp.OpeMpp_Txt AS aTxt FROM OpeRec RIGHT OUTER JOIN OpeMpp ON OpeRec.OpeRec_Cve = OpeMpp.OpeMpp_Ins LEFT OUTER JOIN OpeCli LEFT OUTER JOIN OpeCiu ON OpeCli.OpeCli_Ciu = OpeCiu.OpeCiu_Cve RIGHT OUTER JOIN OpePdp ON OpeCli.OpeCli_Cve = OpePdp.OpePdp_Cli ON OpeMpp.OpeMpp_Cve = OpePdp.OpePdp_Cve"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePre ADD OpePre_DesEsp char(250)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePre ADD OpePre_DesLey char(250)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePre ADD OpePre_FecEnt datetime"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePre ADD OpePre_HorEnt char(10)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePre ADD OpePre_Ant decimal (18,2)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwPre"
            Actualiza_BDOpe()
            ' aTotF = OpePre_SubFac + OpePre_IvaFac, so 200 + 32 = 232, and if either value is
            ' NULL, aTotF is NULL. The join to OpeCli is inner, so a row whose OpePre_Num is not
            ' an OpeCli key is not shown.
            strVersion = "CREATE VIEW vwPre AS SELECT OpePre.OpePre_Cve AS aCve, OpePre.OpePre_Fec AS aFec, OpePre.OpePre_Num AS aNum, OpeCli.OpeCli_Nom AS aNom, OpePre.OpePre_Tca AS aTca, OpePre.OpePre_Piv AS aPiv, OpePre.OpePre_Iva AS aIva, OpePre.OpePre_Mon AS aMon, OpePre.OpePre_Tiv AS aTiv, 0.00 AS aSub, 0.00 AS aTot, OpeCli.OpeCli_Gpo AS aGpo, OpeCli.OpeCli_Sel AS aSel, SUBSTRING(OpePre.OpePre_Cve, 1, 4) AS aAno, SUBSTRING(OpePre.OpePre_Cve, 5, 6) AS aFac, OpePre.OpePre_Sta AS aSta, OpePre.OpePre_Hoj AS aHoj, OpePre.OpePre_Ord AS aOrd, OpePre.OpePre_Age AS aAge, OpeCc.OpeCc_Nom AS aCc, OpePre.OpePre_Sfa AS aSfa, OpePre.OpePre_DocFac AS aDocF, OpePre.OpePre_FecFac AS aFecF, OpePre.OpePre_SubFac AS aSubF, OpePre.OpePre_IvaFac AS aIvaF, OpePre.OpePre_SubFac + OpePre.OpePre_IvaFac AS aTotF, OpePre.OpePre_DesEsp AS aDesEsp, OpePre.OpePre_DesLey AS aDesLey, OpePre.OpePre_FecEnt AS aFecEnt, OpePre.OpePre_HorEnt AS aHorEnt, OpePre.OpePre_Ant AS aAnt FROM OpePre INNER JOIN OpeCli ON OpePre.OpePre_Num = OpeCli.OpeCli_Cve LEFT OUTER JOIN OpeCc ON OpePre.OpePre_Cc = OpeCc.OpeCc_Cve"
            Actualiza_BDOpe()
            Mid$(strVector, 27, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)

            Actualiza_BDOpe()
        End If
        'ACTUALIZAR LA VISTA DE DOCUMENTOS PARA AGREGAR RETENCIONES
        Leer_TablaVersion()
        ' Step 28 only rebuilds vwDoc. It appends four constant zero columns, aSubFac, aSubNc,
        ' aIvaDif and aTotFacNc, after the columns from step 25.
        If Mid$(strVector, 28, 1) <> "1" Then
            strVersion = "DROP VIEW vwDoc"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwDoc AS SELECT OpeDoc.OpeDoc_Cve AS aCve, OpeDoc.OpeDoc_Tip AS aTip, OpeDoc.OpeDoc_Num AS aNum, OpeDoc.OpeDoc_Fac AS aFac, OpeDoc.OpeDoc_Nom AS aNom, OpeDoc.OpeDoc_Alo AS aAlo, OpeDoc.OpeDoc_Ald AS aAld, OpeDoc.OpeDoc_Fec AS aFec, OpeDoc.OpeDoc_Dsc AS aDsc, OpeDoc.OpeDoc_Tca AS aTca, OpeDoc.OpeDoc_Ies AS aIes, OpeDoc.OpeDoc_Iva AS aIva, OpeDoc.OpeDoc_Mon AS aMon, OpeDoc.OpeDoc_Ped AS aPed, OpeDoc.OpeDoc_Fei AS aFei, OpeDoc.OpeDoc_Adu AS aAdu, 0.00 AS aSub, 0.00 AS aTot, OpeDoc.OpeDoc_Tiv AS aTiv, OpePrv.OpePrv_Gpo AS aGpo, OpePrv.OpePrv_Sel AS aSel, OpeDoc.OpeDoc_Pol AS aPol, OpePrv.OpePrv_Cta AS aCta, OpePrv.OpePrv_CtaNom AS aNoc, OpeDoc.OpeDoc_Hoj AS aHoj, OpeDoc.OpeDoc_Ord AS aOrd, OpeDoc.OpeDoc_Age AS aAge, OpeDoc.OpeDoc_Cc AS aCc, OpeAge.OpeAge_Nom AS aNag, OpeAlm.OpeAlm_Desc AS aNalm, OpeDoc.OpeDoc_FePed AS aFePed, OpeDoc.OpeDoc_FeFei AS aFeFei, OpeDoc.OpeDoc_FeAdu AS aFeAdu, OpeDoc.OpeDoc_FeCadOri AS aCadOri, OpeDoc.OpeDoc_FeSelDig AS aSelDig, OpeDoc.OpeDoc_FeFec AS aFeFec, OpeDoc.OpeDoc_FeNumCer AS aFeNumCer, OpeDoc.OpeDoc_FeNumApr AS aFeNumApr, OpeDoc.OpeDoc_FeAnoApr AS aFeAnoApr, OpeDoc.OpeDoc_FeSer AS aFeSer, OpeDoc.OpeDoc_FeImp AS aFeImp, OpeDoc.OpeDoc_FeSta AS aFeSta, OpeDoc.OpeDoc_FeCanc AS aFeCanc, OpeDoc.OpeDoc_Uuid AS aUuid, OpeDoc.OpeDoc_FecCert AS aFecCert, OpeDoc.OpeDoc_Qrc AS aQrc, OpeDoc.OpeDoc_CadOriCerSat AS aCadOriCerSat, OpeDoc.OpeDoc_SelloSat AS aSelloSat, OpeDoc.OpeDoc_CertSat AS aCertSat, 0.00 AS aSubFac, 0.00 AS aSubNc, 0.00 AS aIvaDif, 0.00 AS aTotFacNc FROM OpeDoc INNER JOIN OpeAlm ON OpeDoc.OpeDoc_Alo = OpeAlm.OpeAlm_Clave LEFT OUTER JOIN OpeAge ON OpeDoc.OpeDoc_Age = OpeAge.OpeAge_Cve LEFT OUTER JOIN OpePrv ON OpeDoc.OpeDoc_Num = OpePrv.OpePrv_Cve "
            Actualiza_BDOpe()
            Mid$(strVector, 28, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)

            Actualiza_BDOpe()
        End If
        'PREPARANDO PARA FACTURACION DE FLOREROS Y PLANTAS ***********************
        Leer_TablaVersion()
        ' Step 29 adds OpeCta_Iva, OpeVta_AjuTot and OpeCli_Fam. It rebuilds vwVta with aAjuTot,
        ' then the summary views over vwVta that sum it, plus vwCta, vwVnc and vwCli.
        If Mid$(strVector, 29, 1) <> "1" Then
            strVersion = "ALTER TABLE OpeCta ADD OpeCta_Iva decimal (18,2)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeVta ADD OpeVta_AjuTot decimal (18,2)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeCli ADD OpeCli_Fam char(3)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwVta"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwVta AS SELECT OpeVta.OpeVta_Cve AS aCve, OpeVta.OpeVta_Pos AS aPos, OpePos.OpePos_Des AS aDpo, OpeVta.OpeVta_Plu AS aPlu, OpePlu.OpePlu_Nom AS aDpl, OpeVta.OpeVta_Loc AS aLoc, OpeLoc.OpeLoc_Des AS aDlo, OpeVta.OpeVta_Alm AS aAlm, OpeAlm.OpeAlm_Desc AS aDal, OpeVta.OpeVta_Can AS aCan, OpeVta.OpeVta_Imp AS aImp, OpeVta.OpeVta_Cto AS aCto, OpeVta.OpeVta_Dif AS aDif, OpeVta.OpeVta_Por AS aPor, OpeRec.OpeRec_Tip AS aTip, OpeTip.OpeTip_Des AS aDti, OpeIar.OpeIar_Sta AS aSta, OpeVta.OpeVta_Rec AS aRec, OpeVta.OpeVta_Aju AS aAju, OpeVta.OpeVta_Iva AS aIva, OpeVta.OpeVta_Imp - OpeVta.OpeVta_Aju - OpeVta.OpeVta_Iva AS aNet, OpeVta.OpeVta_Imp - OpeVta.OpeVta_Aju AS aCob, OpeVta.OpeVta_CtoAju AS aCaj, OpeVta.OpeVta_Upc AS aUpc, OpeVta.OpeVta_AjuTot AS aAjuTot FROM OpeVta INNER JOIN OpePlu ON OpeVta.OpeVta_Plu = OpePlu.OpePlu_Plu INNER JOIN OpeAlm ON OpeVta.OpeVta_Alm = OpeAlm.OpeAlm_Clave INNER JOIN OpePos ON OpeVta.OpeVta_Pos = OpePos.OpePos_Cve INNER JOIN OpeLoc ON OpeVta.OpeVta_Loc = OpeLoc.OpeLoc_Cve INNER JOIN OpeRec ON OpeVta.OpeVta_Rec = OpeRec.OpeRec_Cve INNER JOIN OpeTip ON OpeRec.OpeRec_Tip = OpeTip.OpeTip_Cve INNER JOIN OpeIar ON OpeVta.OpeVta_Cve = OpeIar.OpeIar_Cve"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwVtaAlmTip"
            Actualiza_BDOpe()
            ' vwVtaAlmTip groups by aAlm and aTip without aLoc, so rows with different aLoc but
            ' the same aAlm and aTip add into one row. aAjuTot sums the column added in this step.
            strVersion = "CREATE VIEW vwVtaAlmTip AS SELECT TOP (100) PERCENT vwVta.aAlm, vwVta.aDal, vwVta.aTip, vwVta.aDti, COUNT(DISTINCT vwVta.aPlu) AS aPlu, SUM(vwVta.aCan) AS aCan, SUM(vwVta.aImp) AS aImp, SUM(vwVta.aCto) AS aCto, SUM(vwVta.aDif) AS aDif, AVG(vwVta.aPor) AS aPor, OpeTip.OpeTip_Plu AS aMnu, 0.00 AS aPmn, SUM(vwVta.aAju) AS aAju, SUM(vwVta.aIva) AS aIva, SUM(vwVta.aNet) AS aNet, SUM(vwVta.aCob) AS aCob, SUM(vwVta.aCaj) AS aCaj, SUM(vwVta.aCto - vwVta.aCaj) AS aCti, SUM(vwVta.aAjuTot) AS aAjuTot FROM vwVta INNER JOIN OpeTip ON vwVta.aTip = OpeTip.OpeTip_Cve GROUP BY vwVta.aTip, vwVta.aDti, OpeTip.OpeTip_Plu, vwVta.aAlm, vwVta.aDal ORDER BY vwVta.aAlm, vwVta.aTip"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwCta"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwCta AS SELECT OpeCta_Cve AS aCve, OpeCta_Cta AS aCta, OpeCta_Imp AS aImp, OpeCta_Aju AS aAju, OpeCta_Iva AS aIva FROM OpeCta"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwVtaLocTip"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwVtaLocTip AS SELECT TOP (100) PERCENT vwVta.aLoc, vwVta.aDlo, vwVta.aTip, vwVta.aDti, COUNT(DISTINCT vwVta.aPlu) AS aPlu, SUM(vwVta.aCan) AS aCan, SUM(vwVta.aImp) AS aImp, SUM(vwVta.aCto) AS aCto, SUM(vwVta.aDif) AS aDif, AVG(vwVta.aPor) AS aPor, OpeTip.OpeTip_Plu AS aMnu, 0.00 AS aPmn, SUM(vwVta.aAju) AS aAju, SUM(vwVta.aIva) AS aIva, SUM(vwVta.aNet) AS aNet, SUM(vwVta.aCob) AS aCob, SUM(vwVta.aCaj) AS aCaj, SUM(vwVta.aCto - vwVta.aCaj) AS aCti, SUM(vwVta.aAjuTot) AS aAjuTot FROM vwVta INNER JOIN OpeTip ON vwVta.aTip = OpeTip.OpeTip_Cve GROUP BY vwVta.aTip, vwVta.aDti, OpeTip.OpeTip_Plu, vwVta.aLoc, vwVta.aDlo ORDER BY vwVta.aLoc, vwVta.aTip  "
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwVtaTip"
            Actualiza_BDOpe()
            ' aPor is VARP(0.00), the population variance of a constant, which is 0 for every
            ' group; the sibling views of this step use AVG(aPor) instead. ORDER BY aPlu sorts by
            ' the distinct count computed in the SELECT.
            strVersion = "CREATE VIEW vwVtaTip AS SELECT TOP (100) PERCENT vwVta.aTip, vwVta.aDti, COUNT(DISTINCT vwVta.aPlu) AS aPlu, SUM(vwVta.aCan) AS aCan, SUM(vwVta.aImp) AS aImp, SUM(vwVta.aCto) AS aCto, SUM(vwVta.aDif) AS aDif, VARP(0.00) AS aPor, OpeTip.OpeTip_Plu AS aMnu, 0.00 AS aPmn, SUM(vwVta.aAju) AS aAju, SUM(vwVta.aIva) AS aIva, SUM(vwVta.aNet) AS aNet, SUM(vwVta.aCob) AS aCob, SUM(vwVta.aCaj) AS aCaj, SUM(vwVta.aCto - vwVta.aCaj) AS aCti, SUM(vwVta.aAjuTot) AS aAjuTot FROM vwVta INNER JOIN OpeTip ON vwVta.aTip = OpeTip.OpeTip_Cve GROUP BY vwVta.aTip, vwVta.aDti, OpeTip.OpeTip_Plu ORDER BY vwVta.aTip, aPlu"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwVtaLocAlmTip"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwVtaLocAlmTip AS SELECT TOP (100) PERCENT vwVta.aLoc, vwVta.aDlo, vwVta.aAlm, vwVta.aDal, COUNT(DISTINCT vwVta.aPlu) AS aPlu, vwVta.aTip, vwVta.aDti, SUM(vwVta.aCan) AS aCan, SUM(vwVta.aImp) AS aImp, SUM(vwVta.aCto) AS aCto, SUM(vwVta.aDif) AS aDif, AVG(vwVta.aPor) AS aPor, OpeTip.OpeTip_Plu AS aMnu, 0.00 AS aPmn, SUM(vwVta.aAju) AS aAju, SUM(vwVta.aIva) AS aIva, SUM(vwVta.aNet) AS aNet, SUM(vwVta.aCob) AS aCob, SUM(vwVta.aCaj) AS aCaj, SUM(vwVta.aCto - vwVta.aCaj) AS aCti, vwVta.aUpc, SUM(vwVta.aAjuTot) AS aAjuTot FROM vwVta INNER JOIN OpeTip ON vwVta.aTip = OpeTip.OpeTip_Cve GROUP BY vwVta.aTip, vwVta.aDti, OpeTip.OpeTip_Plu, vwVta.aLoc, vwVta.aDlo, vwVta.aAlm, vwVta.aDal, vwVta.aUpc ORDER BY vwVta.aLoc, vwVta.aTip"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwVnc"
            Actualiza_BDOpe()
            ' Groups OpeVnc by OpeVnc_Pos, OpeVnc_Plu, OpeVnc_Des and OpeVnc_Com, and sums
            ' OpeVnc_Can and OpeVnc_Imp. The left join keeps rows whose OpeVnc_Pos has no OpePos
            ' row, with aDpo NULL.
            strVersion = "CREATE VIEW vwVnc AS SELECT TOP (100) PERCENT OpeVnc.OpeVnc_Pos AS aPos, OpePos.OpePos_Des AS aDpo, OpeVnc.OpeVnc_Plu AS aPlu, OpeVnc.OpeVnc_Des AS aDpl, SUM(OpeVnc.OpeVnc_Can) AS aCan, SUM(OpeVnc.OpeVnc_Imp) AS aImp, OpeVnc.OpeVnc_Com AS aCom FROM OpeVnc LEFT OUTER JOIN OpePos ON OpeVnc.OpeVnc_Pos = OpePos.OpePos_Cve GROUP BY OpeVnc.OpeVnc_Pos, OpeVnc.OpeVnc_Plu, OpeVnc.OpeVnc_Des, OpeVnc.OpeVnc_Com, OpePos.OpePos_Des ORDER BY aPos, aPlu"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwCli"
            Actualiza_BDOpe()
            ' vwCli gains aFam, taken from the OpeCli_Fam column added at the start of this step.
            strVersion = "CREATE VIEW vwCli AS SELECT OpeCli.OpeCli_Cve AS aCve, OpeCli.OpeCli_Rfc AS aRfc, OpeCli.OpeCli_Nom AS aNom, OpeCli.OpeCli_Dom AS aDom, OpeCli.OpeCli_Col AS aCol, OpeCli.OpeCli_Ciu AS aCiu, OpeCiu.OpeCiu_Ciu AS aNoc, OpeCiu.OpeCiu_Edo AS aEdo, OpeCiu.OpeCiu_Pai AS aPai, OpeCli.OpeCli_Cp AS aCp, OpeCli.OpeCli_Tel AS aTel, OpeCli.OpeCli_Fax AS aFax, OpeCli.OpeCli_Ema AS aEma, OpeCli.OpeCli_Fol AS aFol, OpeCli.OpeCli_Cur AS aCur, OpeCli.OpeCli_Gpo AS aGpo, OpeCli.OpeCli_Sel AS aSel, OpeCli.OpeCli_Tte AS aTte, OpeCli.OpeCli_Top AS aTop, OpeCli.OpeCli_Cta AS aCta, OpeCli.OpeCli_CtaNom AS aCtaNom, OpeCli.OpeCli_Ct2 AS aCt2, OpeCli.OpeCli_Ct2Nom AS aCt2Nom, OpeCli.OpeCli_TabPre AS aTabPre, OpeCli.OpeCli_Dsc AS aDsc, OpeCli.OpeCli_Dia AS aDia, OpeCli.OpeCli_Cre AS aCre, OpeCli.OpeCli_Zon AS aZon, OpeCli.OpeCli_NomCom AS aNomCom, OpeCli.OpeCli_Num AS aNum, OpeCli.OpeCli_Mun AS aMun, OpeCli.OpeCli_CC AS aCC, OpeCli.OpeCli_Fam AS aFam FROM OpeCli INNER JOIN OpeCiu ON OpeCli.OpeCli_Ciu = OpeCiu.OpeCiu_Cve"
            Actualiza_BDOpe()
            Mid$(strVector, 29, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)

            Actualiza_BDOpe()
        End If
        'FACTURACION DE VALES CON IEPS ********************************************
        Leer_TablaVersion()
        ' Step 30 adds six decimal(18,4) columns to OpeCyd and creates two views over them.
        If Mid$(strVector, 30, 1) <> "1" Then
            strVersion = "ALTER TABLE OpeCyd ADD OpeCyd_VtaA decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeCyd ADD OpeCyd_CtoA decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeCyd ADD OpeCyd_PorA decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeCyd ADD OpeCyd_VtaB decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeCyd ADD OpeCyd_CtoB decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeCyd ADD OpeCyd_PorB decimal (18,4)"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwCydAB AS " & _
                    "SELECT OpeCyd_Plu AS aPlu, OpeCyd_Des AS aDes, OpeCyd_Imp AS aImp, OpeCyd_Ptr AS aPtr, OpeCyd_VtaA AS aVtaA, OpeCyd_CtoA AS aCtoA, " & _
                    "OpeCyd_PorA AS aPorA, OpeCyd_VtaB AS aVtaB, OpeCyd_CtoB AS aCtoB, OpeCyd_PorB AS aPorB FROM OpeCyd"
            Actualiza_BDOpe()
            ' vwCydAB2 reads vwCydAB, so it is created after it. The SUMs give one row per aPlu
            ' and aDes. aPorA, aPorB and the three AB columns are constant zeros, and TOP (100)
            ' PERCENT lets the view keep its ORDER BY.
            strVersion = "CREATE VIEW vwCydAB2 AS " & _
                    "SELECT TOP (100) PERCENT aPlu, aDes, SUM(aImp) AS aImp, SUM(aVtaA) AS aVtaA, SUM(aCtoA) AS aCtoA, 0.0000 AS aPorA, " & _
                    "SUM(aVtaB) AS aVtaB, SUM(aCtoB) AS aCtoB, 0.0000 AS aPorB, 0.0000 AS aVtaAB, 0.0000 AS aCtoAB, 0.0000 AS aPorAB " & _
                    "FROM vwCydAB " & _
                    "GROUP BY aPlu, aDes ORDER BY aPlu"
            Actualiza_BDOpe()
            Mid$(strVector, 30, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)

            Actualiza_BDOpe()
        End If
        'SISTEMA PREPARADO PARA OPERAR CON VARIAS SUCURSALES **************************************************
        Leer_TablaVersion()
        ' Step 31 tests = "0". It reads OpePrm first because the values loaded there are written
        ' into new and existing rows further down.
        If Mid$(strVector, 31, 1) = "0" Then
            ' Leer_Parametros fills strLoc, strUrl, strVecSup, strIvi, strVecFac and decIva. If no
            ' OpePrm row matches strClave, none of these fields is assigned.
            Leer_Parametros()
            ' OpeSuc is keyed by a char(3) code, the width of strLoc, which becomes the key of its
            ' first row.
            strVersion = "CREATE TABLE OpeSuc " &
                        "(OpeSuc_Cve char(3) NOT NULL, " &
                         "OpeSuc_Nom char(80), " &
                         "OpeSuc_Url char(80), " &
                         "OpeSuc_Sup char(8), " &
                         "OpeSuc_CarpVta char(1), " &
                         "OpeSuc_IvaInc char(1), " &
                         "OpeSuc_Iva decimal (18,2), " &
                         "PRIMARY KEY (OpeSuc_Cve))"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwSuc AS " &
                            "SELECT OpeSuc_Cve AS aCve, OpeSuc_Nom AS aNom, OpeSuc_Url AS aUrl, " &
                            "OpeSuc_Sup AS aSup, OpeSuc_CarpVta AS aCarpVta, OpeSuc_IvaInc AS aIvaInc, " &
                            "OpeSuc_Iva AS aIva FROM OpeSuc"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_Suc char(3)"
            Actualiza_BDOpe()
            ' Every OpePrm row gets "000" as OpePrm_Suc. Alta_De_UrlAsignado later replaces this
            ' with characters 98 to 100 of strVecFac.
            strVersion = "UPDATE OpePrm SET OpePrm_Suc = " & PreparaStr("000")
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_NomSuc char(80)"
            Actualiza_BDOpe()
            ' Changing OpePrm_Url to char(80) converts the existing values. The change fails if a
            ' stored value is longer than 80 characters.
            strVersion = "ALTER TABLE OpePrm ALTER COLUMN OpePrm_Url char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_UrlSvrCorp char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_UltNumSuc char(3)"
            Actualiza_BDOpe()
            ' OpeCmb must exist before Alta_De_Combos inserts into it. Its IDENTITY key means the
            ' inserts supply only OpeCmb_Cve, OpeCmb_Ord and OpeCmb_Des.
            strVersion = "CREATE TABLE OpeCmb " &
                            "(OpeCmb_Con int PRIMARY KEY IDENTITY, " &
                            "OpeCmb_Cve char(2), " &
                            "OpeCmb_Ord char(2), " &
                            "OpeCmb_Des char(80))"
            Actualiza_BDOpe()
            ' Alta_De_Combos writes its rows through cnnBDOpeDat, a separate connection, after the
            ' CREATE on cnnBDOpe has completed.
            Alta_De_Combos()

            strVersion = "CREATE VIEW vwCmb AS SELECT OpeCmb_Con AS aCon, OpeCmb_Cve AS aCve, OpeCmb_Ord AS aOrd, OpeCmb_Des AS aDes FROM OpeCmb"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeCli ADD OpeCli_RegFis int"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeCli ADD OpeCli_ForPag int"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeCli ADD OpeCli_MetPag int"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeCli ADD OpeCli_CtaPag char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_RegFis char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_ForPag char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_MetPag char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_CtaPag char(80)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_NumSuc char(3)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_StaRem char(1)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_StaPagRem char(1)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_FacPagRem char(12)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_FecPagRem datetime"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_SubTot decimal (18,2)"
            Actualiza_BDOpe()

            ' Every existing OpeDoc row gets the code in strLoc as OpeDoc_NumSuc. If strLoc is
            ' blank, PreparaStr makes the value NULL.
            strVersion = "UPDATE OpeDoc SET OpeDoc_NumSuc = " & PreparaStr(strLoc)
            Actualiza_BDOpe()

            strVersion = "DROP VIEW vwDoc"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwDoc AS SELECT OpeDoc.OpeDoc_Cve AS aCve, OpeDoc.OpeDoc_Tip AS aTip, OpeDoc.OpeDoc_Num AS aNum, OpeDoc.OpeDoc_Fac AS aFac, OpeDoc.OpeDoc_Nom AS aNom, OpeDoc.OpeDoc_Alo AS aAlo, OpeDoc.OpeDoc_Ald AS aAld, OpeDoc.OpeDoc_Fec AS aFec, OpeDoc.OpeDoc_Dsc AS aDsc, OpeDoc.OpeDoc_Tca AS aTca, OpeDoc.OpeDoc_Ies AS aIes, OpeDoc.OpeDoc_Iva AS aIva, OpeDoc.OpeDoc_Mon AS aMon, OpeDoc.OpeDoc_Ped AS aPed, OpeDoc.OpeDoc_Fei AS aFei, OpeDoc.OpeDoc_Adu AS aAdu, 0.00 AS aSub, 0.00 AS aTot, OpeDoc.OpeDoc_Tiv AS aTiv, OpePrv.OpePrv_Gpo AS aGpo, OpePrv.OpePrv_Sel AS aSel, OpeDoc.OpeDoc_Pol AS aPol, OpePrv.OpePrv_Cta AS aCta, OpePrv.OpePrv_CtaNom AS aNoc, OpeDoc.OpeDoc_Hoj AS aHoj, OpeDoc.OpeDoc_Ord AS aOrd, OpeDoc.OpeDoc_Age AS aAge, OpeDoc.OpeDoc_Cc AS aCc, OpeAge.OpeAge_Nom AS aNag, OpeAlm.OpeAlm_Desc AS aNalm, OpeDoc.OpeDoc_FePed AS aFePed, OpeDoc.OpeDoc_FeFei AS aFeFei, OpeDoc.OpeDoc_FeAdu AS aFeAdu, OpeDoc.OpeDoc_FeCadOri AS aCadOri, OpeDoc.OpeDoc_FeSelDig AS aSelDig, OpeDoc.OpeDoc_FeFec AS aFeFec, OpeDoc.OpeDoc_FeNumCer AS aFeNumCer, OpeDoc.OpeDoc_FeNumApr AS aFeNumApr, OpeDoc.OpeDoc_FeAnoApr AS aFeAnoApr, OpeDoc.OpeDoc_FeSer AS aFeSer, OpeDoc.OpeDoc_FeImp AS aFeImp, OpeDoc.OpeDoc_FeSta AS aFeSta, OpeDoc.OpeDoc_FeCanc AS aFeCanc, OpeDoc.OpeDoc_Uuid AS aUuid, OpeDoc.OpeDoc_FecCert AS aFecCert, OpeDoc.OpeDoc_Qrc AS aQrc, OpeDoc.OpeDoc_CadOriCerSat AS aCadOriCerSat, OpeDoc.OpeDoc_SelloSat AS aSelloSat, OpeDoc.OpeDoc_CertSat AS aCertSat, 0.00 AS aSubFac, 0.00 AS aSubNc, 0.00 AS aIvaDif, 0.00 AS aTotFacNc, OpeDoc.OpeDoc_RegFis AS aRegFis, OpeDoc.OpeDoc_ForPag AS aForPag, OpeDoc.OpeDoc_MetPag AS aMetPag, OpeDoc.OpeDoc_CtaPag AS aCtaPag, OpeDoc.OpeDoc_NumSuc AS aNumSuc, OpeDoc.OpeDoc_StaRem AS aStaRem, OpeDoc.OpeDoc_StaPagRem AS aStaPagRem, OpeDoc.OpeDoc_FacPagRem AS aFacPagRem, OpeDoc.OpeDoc_FecPagRem AS aFecPagRem, OpeDoc.OpeDoc_SubTot AS aSubTot FROM  OpeDoc INNER JOIN OpeAlm ON OpeDoc.OpeDoc_Alo = OpeAlm.OpeAlm_Clave LEFT OUTER JOIN OpeAge ON OpeDoc.OpeDoc_Age = OpeAge.OpeAge_Cve LEFT OUTER JOIN OpePrv ON OpeDoc.OpeDoc_Num = OpePrv.OpePrv_Cve"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeVta ADD OpeVta_NumSuc char(3)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwVta"
            Actualiza_BDOpe()
            ' vwVta gains aNumSuc. The summary views over it select vwVta columns by name, none of
            ' those names change, and they are not rebuilt in this step.
            strVersion = "CREATE VIEW vwVta AS SELECT OpeVta.OpeVta_Cve AS aCve, OpeVta.OpeVta_Pos AS aPos, OpePos.OpePos_Des AS aDpo, OpeVta.OpeVta_Plu AS aPlu, OpePlu.OpePlu_Nom AS aDpl, OpeVta.OpeVta_Loc AS aLoc, OpeLoc.OpeLoc_Des AS aDlo, OpeVta.OpeVta_Alm AS aAlm, OpeAlm.OpeAlm_Desc AS aDal, OpeVta.OpeVta_Can AS aCan, OpeVta.OpeVta_Imp AS aImp, OpeVta.OpeVta_Cto AS aCto, OpeVta.OpeVta_Dif AS aDif, OpeVta.OpeVta_Por AS aPor, OpeRec.OpeRec_Tip AS aTip, OpeTip.OpeTip_Des AS aDti, OpeIar.OpeIar_Sta AS aSta, OpeVta.OpeVta_Rec AS aRec, OpeVta.OpeVta_Aju AS aAju, OpeVta.OpeVta_Iva AS aIva, OpeVta.OpeVta_Imp - OpeVta.OpeVta_Aju - OpeVta.OpeVta_Iva AS aNet, OpeVta.OpeVta_Imp - OpeVta.OpeVta_Aju AS aCob, OpeVta.OpeVta_CtoAju AS aCaj, OpeVta.OpeVta_Upc AS aUpc, OpeVta.OpeVta_AjuTot AS aAjuTot, OpeVta.OpeVta_NumSuc AS aNumSuc FROM OpeVta INNER JOIN OpePlu ON OpeVta.OpeVta_Plu = OpePlu.OpePlu_Plu INNER JOIN OpeAlm ON OpeVta.OpeVta_Alm = OpeAlm.OpeAlm_Clave INNER JOIN OpePos ON OpeVta.OpeVta_Pos = OpePos.OpePos_Cve INNER JOIN OpeLoc ON OpeVta.OpeVta_Loc = OpeLoc.OpeLoc_Cve INNER JOIN OpeRec ON OpeVta.OpeVta_Rec = OpeRec.OpeRec_Cve INNER JOIN OpeTip ON OpeRec.OpeRec_Tip = OpeTip.OpeTip_Cve INNER JOIN OpeIar ON OpeVta.OpeVta_Cve = OpeIar.OpeIar_Cve"
            Actualiza_BDOpe()
            ' This first vwAnvAnuTot2 is built over vwAnv before aNumSuc exists there. It gives
            ' the DROP VIEW further down an existing view to remove, after which the view is
            ' defined again with aNumSuc.
            strVersion = "CREATE VIEW vwAnvAnuTot2 AS SELECT MONTH(vwAnv.aFec) AS aMes, SUM(DISTINCT vwRotTot.aPlu) AS aPlu, SUM(DISTINCT vwAnv.aMnu) AS aMnu, SUM(vwAnv.aPmn) AS aPmn, SUM(vwAnv.aCan) AS aCan, SUM(vwAnv.aNet) AS aNet, MAX(vwAnv.aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(vwAnv.aAju) AS aAju, SUM(vwAnv.aImp) AS aImp, SUM(vwAnv.aCto) AS aCto, SUM(vwAnv.aDif) AS aDif, SUM(vwAnv.aPor) AS aPor, MAX(vwAnv.aIvn) AS aIvn, MAX(vwAnv.aTvn) AS aTvn, SUM(vwAnv.aIva) AS aIva, SUM(vwAnv.aCob) AS aCob, SUM(DISTINCT vwRotTot.aPer) AS aPer, vwRotTot.aPpe, vwRotTot.aCov, vwRotTot.aPre, vwRotTot.aCop, vwRotTot.aPop, vwRotTot.aCme, vwRotTot.aPme, vwRotTot.aPju, vwRotTot.aPfu, vwRotTot.aFug, COUNT(DISTINCT vwAnv.aFec) AS aDia FROM vwAnv INNER JOIN vwRotTot ON vwAnv.aFec = vwRotTot.aFec GROUP BY MONTH(vwAnv.aFec), vwRotTot.aCov, vwRotTot.aPre, vwRotTot.aCop, vwRotTot.aPpe, vwRotTot.aCme, vwRotTot.aPme, vwRotTot.aPju, vwRotTot.aPfu, vwRotTot.aFug, vwRotTot.aPop"
            Actualiza_BDOpe()

            strVersion = "ALTER TABLE OpeAnv ADD OpeAnv_NumSuc char(3)"
            Actualiza_BDOpe()
            ' Existing OpeAnv rows receive the same strLoc code that OpeDoc received.
            strVersion = "UPDATE OpeAnv SET OpeAnv_NumSuc = " & PreparaStr(strLoc)
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwAnv"
            Actualiza_BDOpe()
            ' aCob = Net + Iva, aImp = Net + Iva + Aju, aDif = Net − Cto, and aTvn = Vnc + Ivn.
            ' Net 100, Iva 16, Aju 4 and Cto 60 give aCob 116, aImp 120 and aDif 40, the reverse
            ' of vwVta's aNet = 120 − 4 − 16 = 100.
            strVersion = "CREATE VIEW vwAnv AS SELECT TOP (100) PERCENT OpeAnv.OpeAnv_Fec AS aFec, OpeAnv.OpeAnv_Loc AS aLoc, OpeLoc.OpeLoc_Des AS ADlo, OpeAnv.OpeAnv_Tip AS aTip, OpeTip.OpeTip_Des AS aDti, OpeAnv.OpeAnv_Alm AS aAlm, OpeAlm.OpeAlm_Desc AS aDal, OpeAnv.OpeAnv_Plu AS aPlu, OpeAnv.OpeAnv_Mnu AS aMnu, 0.00 AS aPmn, OpeAnv.OpeAnv_Can AS aCan, OpeAnv.OpeAnv_Net AS aNet, OpeAnv.OpeAnv_Iva AS aIva, OpeAnv.OpeAnv_Net + OpeAnv.OpeAnv_Iva AS aCob, OpeAnv.OpeAnv_Aju AS aAju, OpeAnv.OpeAnv_Net + OpeAnv.OpeAnv_Iva + OpeAnv.OpeAnv_Aju AS aImp, OpeAnv.OpeAnv_Cto AS aCto, OpeAnv.OpeAnv_Net - OpeAnv.OpeAnv_Cto AS aDif, 0.00 AS aPor, OpeAnv.OpeAnv_Vnc AS aVnc, OpeAnv.OpeAnv_Ivn AS aIvn, OpeAnv.OpeAnv_Vnc + OpeAnv.OpeAnv_Ivn AS aTvn, 0.00 AS aTot, OpeAnv.OpeAnv_NumSuc AS aNumSuc FROM OpeAnv INNER JOIN OpeLoc ON OpeAnv.OpeAnv_Loc = OpeLoc.OpeLoc_Cve INNER JOIN OpeTip ON OpeAnv.OpeAnv_Tip = OpeTip.OpeTip_Cve INNER JOIN OpeAlm ON OpeAnv.OpeAnv_Alm = OpeAlm.OpeAlm_Clave ORDER BY aFec, aLoc, aTip"
            Actualiza_BDOpe()

            strVersion = "ALTER TABLE OpeIar ADD OpeIar_NumSuc char(3)"
            Actualiza_BDOpe()
            ' Dropping PK_OpeIar removes that key constraint, so OpeIar no longer enforces unique
            ' values through it. The statement fails with a message if no constraint of that name
            ' exists.
            strVersion = "ALTER TABLE OpeIar DROP CONSTRAINT PK_OpeIar"
            Actualiza_BDOpe()
            strVersion = "UPDATE OpeIar SET OpeIar_NumSuc = " & PreparaStr(strLoc)
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwIar"
            Actualiza_BDOpe()
            ' vwIar inner joins OpePos, OpeAlm and OpePlu and now carries aNumSuc.
            strVersion = "CREATE VIEW vwIar AS SELECT OpeIar.OpeIar_Cve AS aCve, OpeIar.OpeIar_Pos AS aPos, OpePos.OpePos_Des AS aDpo, OpeIar.OpeIar_Plu AS aPlu, OpePlu.OpePlu_Nom AS aDpl, OpeIar.OpeIar_Alm AS aAlm, OpeAlm.OpeAlm_Desc AS aDal, OpeIar.OpeIar_Sta AS aSta, OpeIar.OpeIar_NumSuc AS aNumSuc FROM   OpeIar INNER JOIN OpePos ON OpeIar.OpeIar_Pos = OpePos.OpePos_Cve INNER JOIN OpeAlm ON OpeIar.OpeIar_Alm = OpeAlm.OpeAlm_Clave INNER JOIN OpePlu ON OpeIar.OpeIar_Plu = OpePlu.OpePlu_Plu"
            Actualiza_BDOpe()

            strVersion = "DROP VIEW vwAnvTot"
            Actualiza_BDOpe()
            ' Adding aNumSuc to the GROUP BY splits every total by the code stamped into OpeAnv,
            ' so two codes on the same aFec give two rows instead of one.
            strVersion = "CREATE VIEW vwAnvTot AS SELECT vwAnv.aFec, vwRotTot.aPlu, vwRotTot.aMnu, SUM(vwAnv.aPmn) AS aPmn, SUM(vwAnv.aCan) AS aCan, SUM(vwAnv.aNet) AS aNet, MAX(vwAnv.aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(vwAnv.aAju) AS aAju, SUM(vwAnv.aImp) AS aImp, SUM(vwAnv.aCto) AS aCto, SUM(vwAnv.aDif) AS aDif, SUM(vwAnv.aPor) AS aPor, MAX(vwAnv.aIvn) AS aIvn, MAX(vwAnv.aTvn) AS aTvn, SUM(vwAnv.aIva) AS aIva, SUM(vwAnv.aCob) AS aCob, vwRotTot.aPer, 0.00 AS aPpe, vwAnv.aNumSuc FROM vwAnv INNER JOIN vwRotTot ON vwAnv.aFec = vwRotTot.aFec GROUP BY vwAnv.aFec, vwRotTot.aPlu, vwRotTot.aMnu, vwRotTot.aPer, vwAnv.aNumSuc"
            Actualiza_BDOpe()

            strVersion = "DROP VIEW vwAnvLoc"
            Actualiza_BDOpe()
            ' SUM(DISTINCT aPlu) adds each different value once per group, so values 5, 5 and 3
            ' give 8, not 13.
            strVersion = "CREATE VIEW vwAnvLoc AS SELECT aFec, aLoc, ADlo, SUM(DISTINCT aPlu) AS aPlu, SUM(DISTINCT aMnu) AS aMnu, SUM(aPmn) AS aPmn, SUM(aCan) AS aCan, SUM(aNet) AS aNet, MAX(aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(aAju) AS aAju, SUM(aImp) AS aImp, SUM(aCto) AS aCto, SUM(aDif) AS aDif, SUM(aPor) AS aPor, MAX(aIvn) AS aIvn, MAX(aTvn) AS aTvn, SUM(aIva) AS aIva, SUM(aCob) AS aCob, aNumSuc FROM vwAnv GROUP BY aFec, aLoc, ADlo, aNumSuc"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwAnvAlm"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwAnvAlm AS SELECT aFec, aAlm, aDal, SUM(DISTINCT aPlu) AS aPlu, SUM(DISTINCT aMnu) AS aMnu, SUM(aPmn) AS aPmn, SUM(aCan) AS aCan, SUM(aNet) AS aNet, MAX(aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(aAju) AS aAju, SUM(aImp) AS aImp, SUM(aCto) AS aCto, SUM(aDif) AS aDif, SUM(aPor) AS aPor, MAX(aIvn) AS aIvn, MAX(aTvn) AS aTVn, SUM(aIva) AS aIva, SUM(aCob) AS aCob, aNumSuc FROM vwAnv GROUP BY aFec, aAlm, aDal, aNumSuc"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwAnvTip"
            Actualiza_BDOpe()
            ' vwRot is matched on both aFec and aTip, so each vwAnv row pairs only with the vwRot
            ' rows of its own aTip.
            strVersion = "CREATE VIEW vwAnvTip AS SELECT vwAnv.aFec, vwAnv.aTip, vwAnv.aDti, vwRot.aPlu, vwRot.aMnu, SUM(vwAnv.aPmn) AS aPmn, SUM(vwAnv.aCan) AS aCan, SUM(vwAnv.aNet) AS aNet, MAX(vwAnv.aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(vwAnv.aAju) AS aAju, SUM(vwAnv.aImp) AS aImp, SUM(vwAnv.aCto) AS aCto, SUM(vwAnv.aDif) AS aDif, SUM(vwAnv.aPor) AS aPor, MAX(vwAnv.aIvn) AS aIvn, MAX(vwAnv.aTvn) AS aTVn, SUM(vwAnv.aIva) AS aIva, SUM(vwAnv.aCob) AS aCob, SUM(DISTINCT vwRot.aPer) AS aPer, 0.00 AS aPpe, vwAnv.aNumSuc FROM vwAnv INNER JOIN vwRot ON vwAnv.aFec = vwRot.aFec AND vwAnv.aTip = vwRot.aTip GROUP BY vwAnv.aFec, vwAnv.aTip, vwAnv.aDti, vwRot.aPlu, vwRot.aMnu, vwAnv.aNumSuc"
            Actualiza_BDOpe()

            strVersion = "DROP VIEW vwAnvAnuTot2"
            Actualiza_BDOpe()
            ' Redefines the view created earlier in this step, now grouped by aNumSuc as well as
            ' by month and the vwRotTot columns.
            strVersion = "CREATE VIEW vwAnvAnuTot2 AS SELECT MONTH(vwAnv.aFec) AS aMes, SUM(DISTINCT vwRotTot.aPlu) AS aPlu, SUM(DISTINCT vwAnv.aMnu) AS aMnu, SUM(vwAnv.aPmn) AS aPmn, SUM(vwAnv.aCan) AS aCan, SUM(vwAnv.aNet) AS aNet, MAX(vwAnv.aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(vwAnv.aAju) AS aAju, SUM(vwAnv.aImp) AS aImp, SUM(vwAnv.aCto) AS aCto, SUM(vwAnv.aDif) AS aDif, SUM(vwAnv.aPor) AS aPor, MAX(vwAnv.aIvn) AS aIvn, MAX(vwAnv.aTvn) AS aTvn, SUM(vwAnv.aIva) AS aIva, SUM(vwAnv.aCob) AS aCob, SUM(DISTINCT vwRotTot.aPer) AS aPer, vwRotTot.aPpe, vwRotTot.aCov, vwRotTot.aPre, vwRotTot.aCop, vwRotTot.aPop, vwRotTot.aCme, vwRotTot.aPme, vwRotTot.aPju, vwRotTot.aPfu, vwRotTot.aFug, COUNT(DISTINCT vwAnv.aFec) AS aDia, vwAnv.aNumSuc FROM vwAnv INNER JOIN vwRotTot ON vwAnv.aFec = vwRotTot.aFec GROUP BY MONTH(vwAnv.aFec), vwRotTot.aCov, vwRotTot.aPre, vwRotTot.aCop, vwRotTot.aPpe, vwRotTot.aCme, vwRotTot.aPme, vwRotTot.aPju, vwRotTot.aPfu, vwRotTot.aFug, vwRotTot.aPop, vwAnv.aNumSuc"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwAnvAnuLoc"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwAnvAnuLoc AS SELECT MONTH(aFec) AS aMes, aLoc, ADlo, SUM(DISTINCT aPlu) AS aPlu, SUM(DISTINCT aMnu) AS aMnu, SUM(aPmn) AS aPmn, SUM(aCan) AS aCan, SUM(aNet) AS aNet, MAX(aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(aAju) AS aAju, SUM(aImp) AS aImp, SUM(aCto) AS aCto, SUM(aDif) AS aDif, SUM(aPor) AS aPor, MAX(aIvn) AS aIvn, MAX(aTvn) AS aTvn, SUM(aIva) AS aIva, SUM(aCob) AS aCob, aNumSuc FROM vwAnv GROUP BY MONTH(aFec), aLoc, ADlo, aNumSuc"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwAnvAnuAlm"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwAnvAnuAlm AS SELECT MONTH(aFec) AS aMes, aAlm, aDal, SUM(DISTINCT aPlu) AS aPlu, SUM(DISTINCT aMnu) AS aMnu, SUM(aPmn) AS aPmn, SUM(aCan) AS aCan, SUM(aNet) AS aNet, MAX(aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(aAju) AS aAju, SUM(aImp) AS aImp, SUM(aCto) AS aCto, SUM(aDif) AS aDif, SUM(aPor) AS aPor, MAX(aIvn) AS aIvn, MAX(aTvn) AS aTVn, SUM(aIva) AS aIva, SUM(aCob) AS aCob, aNumSuc FROM vwAnv GROUP BY MONTH(aFec), aAlm, aDal, aNumSuc"
            Actualiza_BDOpe()

            strVersion = "DROP VIEW vwAnvAnuTip"
            Actualiza_BDOpe()
            ' Here aPlu is averaged, as AVG(vwRotTotTip.aPlu), while the other monthly views sum
            ' it. aDia counts the distinct aFec values in each group.
            strVersion = "CREATE VIEW vwAnvAnuTip AS SELECT MONTH(vwAnv.aFec) AS aMes, vwAnv.aTip, vwAnv.aDti, AVG(vwRotTotTip.aPlu) AS aPlu, SUM(DISTINCT vwAnv.aMnu) AS aMnu, SUM(vwAnv.aPmn) AS aPmn, SUM(vwAnv.aCan) AS aCan, SUM(vwAnv.aNet) AS aNet, MAX(vwAnv.aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(vwAnv.aAju) AS aAju, SUM(vwAnv.aImp) AS aImp, SUM(vwAnv.aCto) AS aCto, SUM(vwAnv.aDif) AS aDif, SUM(vwAnv.aPor) AS aPor, MAX(vwAnv.aIvn) AS aIvn, MAX(vwAnv.aTvn) AS aTVn, SUM(vwAnv.aIva) AS aIva, SUM(vwAnv.aCob) AS aCob, SUM(DISTINCT vwRotTotTip.aPer) AS aPer, vwRotTotTip.aPpe, vwRotTotTip.aCov, vwRotTotTip.aPre, vwRotTotTip.aCop, vwRotTotTip.aPop, vwRotTotTip.aCme, vwRotTotTip.aPme, vwRotTotTip.aPju, vwRotTotTip.aPfu, vwRotTotTip.aFug, COUNT(DISTINCT vwAnv.aFec) AS aDia, vwAnv.aNumSuc FROM vwAnv INNER JOIN vwRotTotTip ON vwAnv.aFec = vwRotTotTip.aFec AND vwAnv.aTip = vwRotTotTip.aTip GROUP BY MONTH(vwAnv.aFec), vwAnv.aTip, vwAnv.aDti, vwRotTotTip.aPpe, vwRotTotTip.aPre, vwRotTotTip.aCop, vwRotTotTip.aPop, vwRotTotTip.aCme, vwRotTotTip.aPme, vwRotTotTip.aPju, vwRotTotTip.aPfu, vwRotTotTip.aFug, vwRotTotTip.aCov, vwAnv.aNumSuc"
            Actualiza_BDOpe()

            strVersion = "DROP VIEW vwAnvAnuTot"
            Actualiza_BDOpe()
            ' Unlike vwAnvAnuTot2, this view takes aPlu and aPer with a plain SUM over every
            ' joined row. Two vwAnv rows on one aFec joined to a vwRotTot row with aPlu 5 give 10
            ' here, but 5 in vwAnvAnuTot2.
            strVersion = "CREATE VIEW vwAnvAnuTot AS SELECT MONTH(vwAnv.aFec) AS aMes, SUM(vwRotTot.aPlu) AS aPlu, SUM(DISTINCT vwAnv.aMnu) AS aMnu, SUM(vwAnv.aPmn) AS aPmn, SUM(vwAnv.aCan) AS aCan, SUM(vwAnv.aNet) AS aNet, MAX(vwAnv.aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(vwAnv.aAju) AS aAju, SUM(vwAnv.aImp) AS aImp, SUM(vwAnv.aCto) AS aCto, SUM(vwAnv.aDif) AS aDif, SUM(vwAnv.aPor) AS aPor, MAX(vwAnv.aIvn) AS aIvn, MAX(vwAnv.aTvn) AS aTvn, SUM(vwAnv.aIva) AS aIva, SUM(vwAnv.aCob) AS aCob, SUM(vwRotTot.aPer) AS aPer, vwRotTot.aPpe, vwRotTot.aCov, vwRotTot.aPre, vwRotTot.aCop, vwRotTot.aPop, vwRotTot.aCme, vwRotTot.aPme, vwRotTot.aPju, vwRotTot.aPfu, vwRotTot.aFug, COUNT(DISTINCT vwAnv.aFec) AS aDia, vwAnv.aNumSuc FROM vwAnv INNER JOIN vwRotTot ON vwAnv.aFec = vwRotTot.aFec GROUP BY MONTH(vwAnv.aFec), vwRotTot.aCov, vwRotTot.aPre, vwRotTot.aCop, vwRotTot.aPpe, vwRotTot.aCme, vwRotTot.aPme, vwRotTot.aPju, vwRotTot.aPfu, vwRotTot.aFug, vwRotTot.aPop, vwAnv.aNumSuc"
            Actualiza_BDOpe()

            ' Runs after all the stamping above because it inserts the OpeSuc row with the current
            ' strLoc and then overwrites strLoc.
            Alta_De_UrlAsignado()

            Mid$(strVector, 31, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)

            Actualiza_BDOpe()
        End If
        'IMPORTADOR DE INSUMOS 22 DE ENERO DEL 2013 IMPORTADOR DE INSUMOS ***********************
        Leer_TablaVersion()
        ' Step 32 widens four decimal columns to six places. Stored values are kept, so 2.5
        ' becomes 2.500000. A value with more than 12 digits before the point does not fit
        ' decimal(18,6) and makes its ALTER fail.
        If Mid$(strVector, 32, 1) = "0" Then
            strVersion = "ALTER TABLE OpeMov ALTER COLUMN OpeMov_Uni decimal (18,6)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeIns ALTER COLUMN OpeIns_Pve decimal (18,6)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeIns ALTER COLUMN OpeIns_Pre decimal (18,6)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeIns ALTER COLUMN OpeIns_Pes decimal (18,6)"
            Actualiza_BDOpe()
            Mid$(strVector, 32, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        'MODULOS DE RETENCIONES 25 DE JUNIO DEL 2013 *******************************
        Leer_TablaVersion()
        ' Step 33 tests = "0". It adds OpeDoc_RetIsr, OpeDoc_RetIva and OpeDoc_TipFac with
        ' matching OpePrm columns and account pairs, rebuilds vwDoc and vwDocCli with them, and
        ' replaces group "01" in OpeCmb.
        If Mid$(strVector, 33, 1) = "0" Then
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_RetIsr decimal (18,6)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_RetIva decimal (18,6)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpeDoc ADD OpeDoc_TipFac char(1)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_TipFac char(1)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_RetIsr decimal (18,6)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_RetIva decimal (18,6)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_CtaIsrRet char(19)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_NomCtaIsrRet char(100)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_CtaIvaRet char(19)"
            Actualiza_BDOpe()
            strVersion = "ALTER TABLE OpePrm ADD OpePrm_NomCtaIvaRet char(100)"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwDoc"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwDoc AS SELECT OpeDoc.OpeDoc_Cve AS aCve, OpeDoc.OpeDoc_Tip AS aTip, OpeDoc.OpeDoc_Num AS aNum, OpeDoc.OpeDoc_Fac AS aFac, OpeDoc.OpeDoc_Nom AS aNom, OpeDoc.OpeDoc_Alo AS aAlo, OpeDoc.OpeDoc_Ald AS aAld, OpeDoc.OpeDoc_Fec AS aFec, OpeDoc.OpeDoc_Dsc AS aDsc, OpeDoc.OpeDoc_Tca AS aTca,  OpeDoc.OpeDoc_Ies AS aIes, OpeDoc.OpeDoc_Iva AS aIva, OpeDoc.OpeDoc_Mon AS aMon, OpeDoc.OpeDoc_Ped AS aPed, OpeDoc.OpeDoc_Fei AS aFei, OpeDoc.OpeDoc_Adu AS aAdu, 0.00 AS aSub, 0.00 AS aTot, OpeDoc.OpeDoc_Tiv AS aTiv, OpePrv.OpePrv_Gpo AS aGpo, OpePrv.OpePrv_Sel AS aSel, OpeDoc.OpeDoc_Pol AS aPol, OpePrv.OpePrv_Cta AS aCta, OpePrv.OpePrv_CtaNom AS aNoc, OpeDoc.OpeDoc_Hoj AS aHoj, OpeDoc.OpeDoc_Ord AS aOrd, OpeDoc.OpeDoc_Age AS aAge, OpeDoc.OpeDoc_Cc AS aCc, OpeAge.OpeAge_Nom AS aNag, OpeAlm.OpeAlm_Desc AS aNalm, OpeDoc.OpeDoc_FePed AS aFePed, OpeDoc.OpeDoc_FeFei AS aFeFei, OpeDoc.OpeDoc_FeAdu AS aFeAdu, OpeDoc.OpeDoc_FeCadOri AS aCadOri, OpeDoc.OpeDoc_FeSelDig AS aSelDig, OpeDoc.OpeDoc_FeFec AS aFeFec, OpeDoc.OpeDoc_FeNumCer AS aFeNumCer, OpeDoc.OpeDoc_FeNumApr AS aFeNumApr, OpeDoc.OpeDoc_FeAnoApr AS aFeAnoApr, OpeDoc.OpeDoc_FeSer AS aFeSer, OpeDoc.OpeDoc_FeImp AS aFeImp, OpeDoc.OpeDoc_FeSta AS aFeSta, OpeDoc.OpeDoc_FeCanc AS aFeCanc, OpeDoc.OpeDoc_Uuid AS aUuid, OpeDoc.OpeDoc_FecCert AS aFecCert, OpeDoc.OpeDoc_Qrc AS aQrc, OpeDoc.OpeDoc_CadOriCerSat AS aCadOriCerSat, OpeDoc.OpeDoc_SelloSat AS aSelloSat, OpeDoc.OpeDoc_CertSat AS aCertSat, 0.00 AS aSubFac, 0.00 AS aSubNc, 0.00 AS aIvaDif, 0.00 AS aTotFacNc, OpeDoc.OpeDoc_RegFis AS aRegFis, OpeDoc.OpeDoc_ForPag AS aForPag, OpeDoc.OpeDoc_MetPag AS aMetPag, OpeDoc.OpeDoc_CtaPag AS aCtaPag, OpeDoc.OpeDoc_NumSuc AS aNumSuc, OpeDoc.OpeDoc_StaRem AS aStaRem, OpeDoc.OpeDoc_StaPagRem AS aStaPagRem, OpeDoc.OpeDoc_FacPagRem AS aFacPagRem, OpeDoc.OpeDoc_FecPagRem AS aFecPagRem, OpeDoc.OpeDoc_SubTot AS aSubTot, OpeDoc.OpeDoc_RetIsr AS aRetIsr, OpeDoc.OpeDoc_RetIva AS aRetIva, OpeDoc.OpeDoc_TipFac AS aTipFac FROM  OpeDoc INNER JOIN OpeAlm ON OpeDoc.OpeDoc_Alo = OpeAlm.OpeAlm_Clave LEFT OUTER JOIN OpeAge ON OpeDoc.OpeDoc_Age = OpeAge.OpeAge_Cve LEFT OUTER JOIN OpePrv ON OpeDoc.OpeDoc_Num = OpePrv.OpePrv_Cve"
            Actualiza_BDOpe()
            strVersion = "DROP VIEW vwDocCli"
            Actualiza_BDOpe()
            ' vwDocCli left joins OpeCli, so every OpeDoc row appears, with the OpeCli columns
            ' NULL when OpeDoc_Num is not an OpeCli key.
            strVersion = "CREATE VIEW vwDocCli AS SELECT OpeDoc.OpeDoc_Cve AS aCve, OpeDoc.OpeDoc_Tip AS aTip, OpeDoc.OpeDoc_Num AS aNum, OpeDoc.OpeDoc_Fac AS aFac, OpeDoc.OpeDoc_Nom AS aNom, OpeDoc.OpeDoc_Alo AS aAlo, OpeDoc.OpeDoc_Ald AS aAld, OpeDoc.OpeDoc_Fec AS aFec, OpeDoc.OpeDoc_Dsc AS aDsc, OpeDoc.OpeDoc_Tca AS aTca, OpeDoc.OpeDoc_Ies AS aIes, OpeDoc.OpeDoc_Iva AS aIva, OpeDoc.OpeDoc_Mon AS aMon, OpeDoc.OpeDoc_Ped AS aPed, OpeDoc.OpeDoc_Fei AS aFei, OpeDoc.OpeDoc_Adu AS aAdu, 0.00 AS aSub, 0.00 AS aTot, OpeDoc.OpeDoc_Tiv AS aTiv, OpeCli.OpeCli_Gpo AS aGpo, OpeCli.OpeCli_Sel AS aSel, OpeDoc.OpeDoc_Pol AS aPol, OpeCli.OpeCli_Cta AS aCta, OpeCli.OpeCli_CtaNom AS aNoc, OpeDoc.OpeDoc_RetIsr AS aRetIsr, OpeDoc.OpeDoc_RetIva AS aRetIva, OpeDoc.OpeDoc_TipFac AS aTipFac FROM  OpeDoc LEFT OUTER JOIN OpeCli ON OpeDoc.OpeDoc_Num = OpeCli.OpeCli_Cve"
            Actualiza_BDOpe()
            ' Alta_De_Combos2 deletes every OpeCmb row with OpeCmb_Cve "01", which includes the
            ' six written by step 31 when it ran, and inserts ten new ones. Rows of groups "02"
            ' and "03" are left as they are.
            Alta_De_Combos2()
            Mid$(strVector, 33, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        'IMPLEMENTACION AL 03 DE JULIO DEL 2013 *********************************************************************************
        Leer_TablaVersion()
        ' Step 34 tests = "0". It creates two views that expose the thirteen numbered columns _00
        ' to _12 of OpeIfi and OpeCif under new names, beside OpeIns_Des and OpeIns_Gpo. It also
        ' creates the OpeRep2 table and its view.
        If Mid$(strVector, 34, 1) = "0" Then
            strVersion = "CREATE VIEW vwIfiGpoAlm AS " & _
                        "SELECT " & _
                        "OpeIfi.OpeIfi_Ins AS aIns, " & _
                        "OpeIfi.OpeIfi_Alm AS aAlm, " & _
                        "OpeIns.OpeIns_Des AS aDes, " & _
                        "OpeIns.OpeIns_Gpo AS aGpo, " & _
                        "OpeIfi.OpeIfi_00 AS Ini, " & _
                        "OpeIfi.OpeIfi_01 AS Ene, " & _
                        "OpeIfi.OpeIfi_02 AS Feb, " & _
                        "OpeIfi.OpeIfi_03 AS Mar, " & _
                        "OpeIfi.OpeIfi_04 AS Abr, " & _
                        "OpeIfi.OpeIfi_05 AS May, " & _
                        "OpeIfi.OpeIfi_06 AS Jun, " & _
                        "OpeIfi.OpeIfi_07 AS Jul, " & _
                        "OpeIfi.OpeIfi_08 AS Ago, " & _
                        "OpeIfi.OpeIfi_09 AS Sep, " & _
                        "OpeIfi.OpeIfi_10 AS Oct, " & _
                        "OpeIfi.OpeIfi_11 AS Nov, " & _
                        "OpeIfi.OpeIfi_12 AS Dic " & _
                        "FROM  OpeIfi " & _
                        "INNER JOIN OpeIns " & _
                        "ON OpeIfi.OpeIfi_Ins = OpeIns.OpeIns_Cve"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwCifGpoAlm AS " & _
            "SELECT " & _
            "OpeCif.OpeCif_Ins AS aIns, " & _
            "OpeCif.OpeCif_Alm AS aAlm, " & _
            "OpeIns.OpeIns_Des AS aDes, " & _
            "OpeIns.OpeIns_Gpo AS aGpo, " & _
            "OpeCif.OpeCif_00 AS Ini, " & _
            "OpeCif.OpeCif_01 AS Ene, " & _
            "OpeCif.OpeCif_02 AS Feb, " & _
            "OpeCif.OpeCif_03 AS Mar, " & _
            "OpeCif.OpeCif_04 AS Abr, " & _
            "OpeCif.OpeCif_05 AS May, " & _
            "OpeCif.OpeCif_06 AS Jun, " & _
            "OpeCif.OpeCif_07 AS Jul, " & _
            "OpeCif.OpeCif_08 AS Ago, " & _
            "OpeCif.OpeCif_09 AS Sep, " & _
            "OpeCif.OpeCif_10 AS Oct, " & _
            "OpeCif.OpeCif_11 AS Nov, " & _
            "OpeCif.OpeCif_12 AS Dic " & _
            "FROM  OpeCif " & _
            "INNER JOIN OpeIns " & _
            "ON OpeCif.OpeCif_Ins = OpeIns.OpeIns_Cve"
            ' vwCifGpoAlm has the same shape as vwIfiGpoAlm but reads OpeCif. Both join OpeIns
            ' with an inner join, so rows whose item key is not in OpeIns are left out.
            Actualiza_BDOpe()
            ' OpeRep2 is keyed by OpeRep2_Pos, a char(2) value, so it holds at most one row per
            ' two-character key.
            strVersion = "CREATE TABLE OpeRep2 " & _
            "(OpeRep2_Pos char(2) NOT NULL, " & _
            "OpeRep2_Gpo char(3), " & _
            "OpeRep2_Tit char(30), " & _
            "PRIMARY KEY (OpeRep2_Pos))"
            Actualiza_BDOpe()
            strVersion = "CREATE VIEW vwRep2 AS " & _
            "SELECT OpeRep2_Pos AS aPos, " & _
            "OpeRep2_Gpo AS aGpo, " & _
            "OpeRep2_Tit AS aTit " & _
            "FROM OpeRep2"
            Actualiza_BDOpe()
            Mid$(strVector, 34, 1) = "1"
            strVersion = "UPDATE OpeVersion SET OpeVersion_Vector = " & _
                PreparaStr(strVector)
            Actualiza_BDOpe()
        End If
        ' Runs whatever happened in the steps above, and its result replaces any value bolError
        ' received from them.
        Validar_Version()
    End Sub

    ''' <summary>
    ''' Counts the marked positions of its own steps and blocks the program unless all 34 are marked.
    ''' </summary>
    Private Sub Validar_Version()
        ' Reset first so that a second call on the same instance counts from zero.
        intVer = 0
        ' Scans only positions 1 to 34, its own steps: positions 35 to 44 are the library's
        ' (claActBDOpe), which checks them itself. Mid$ returns "" past the end of the string, so a
        ' shorter vector simply counts fewer marks.
        For intI = 1 To 34
            ' A position holding anything other than "1" is not counted. This includes a space or
            ' other character that a step testing = "0" would also have skipped.
            If Mid$(strVector, intI, 1) = "1" Then
                intVer = intVer + 1
            End If
        Next
        ' The expected count equals the number of steps. A database missing a step is blocked.
        ' Adding a step means raising this number and the scanned positions to match.
        If intVer <> 34 Then
            ' MessageBox.Show is modal, so Verifica_Version does not return until the user closes
            ' the box.
            MessageBox.Show("La versión instalada de su software no puede operar con esta Base de Datos." & Chr(13) & _
                "Instale la versión mas actualizada de software.", "Versión de software no compatible", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' This is the last write to bolError in Verifica_Version, so bolAutVersion returns
            ' True from here on.
            bolError = True
        Else
            bolError = False
        End If
    End Sub

    ''' <summary>
    ''' Creates the first OpeSuc row from the values Leer_Parametros loaded. It then resets
    ''' characters 98 to 100 of strVecFac and stores the code taken from them in OpePrm. Only step
    ''' 31 calls it, after the stamping of OpeDoc, OpeAnv and OpeIar.
    ''' </summary>
    Private Sub Alta_De_UrlAsignado()
        ' Blank, so the OpeSuc_Nom of the new row becomes NULL.
        strNomLoc = ""
        Try
            ' VALUES follows OpeSuc's seven columns in table order: strLoc, the name, strUrl,
            ' strVecSup, "0" for OpeSuc_CarpVta, strIvi and decIva. decIva reaches PreparaStr in
            ' text form, so 0 gives '0' rather than NULL.
            strDat = "INSERT INTO OpeSuc VALUES (" & _
                     PreparaStr(strLoc) & "," & _
                     PreparaStr(strNomLoc) & "," & _
                     PreparaStr(strUrl) & "," & _
                     PreparaStr(strVecSup) & "," & _
                     PreparaStr("0") & "," & _
                     PreparaStr(strIvi) & "," & _
                     PreparaStr(decIva) & ")"
            dapDat.InsertCommand = New SqlCommand(strDat, cnnBDOpeDat)
            strDat = strDat
            ' Actualiza_datos runs strDat on cnnBDOpeDat and catches its own exceptions, so the
            ' Catch here sees only failures raised before that call.
            Actualiza_datos()
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", _
            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapDat.Dispose()
            Beep()
        End Try
        ' strVecFac was read from ordinal 32 of OpePrm, not from Module1.modVecFac, so this code
        ' can differ from the one inserted above. A vector whose positions 98 to 100 hold "007"
        ' gives "007"; the 100-zero fallback gives "000".
        strLoc = Mid$(strVecFac, 98, 3)
        strNomLoc = ""
        ' The Mid$ statement writes "000" over those three characters without changing the
        ' vector's length.
        Mid$(strVecFac, 98, 3) = "000"
        ' No WHERE clause, so every OpePrm row receives this code, a NULL OpePrm_NomSuc and the
        ' reset vector.
        strVersion = "UPDATE OpePrm SET OpePrm_Suc = " & PreparaStr(strLoc) & _
                     ", OpePrm_NomSuc = " & PreparaStr(strNomLoc) & _
                     ", OpePrm_VecFac = " & PreparaStr(strVecFac)
        ' Runs on cnnBDOpe through Actualiza_BDOpe. A failure sets bolError, which Validar_Version
        ' overwrites later.
        Actualiza_BDOpe()
    End Sub

    ''' <summary>
    ''' Loads the trimmed first column of the first OpeVersion row into strVector. bolError becomes
    ''' True when the table is empty or the read fails. In both cases strVector keeps its previous
    ''' value, so the following check uses the last vector that was loaded.
    ''' </summary>
    Private Sub Leer_TablaVersion()
        Try
            ' Set on every call because the previous user of cnnBDOpe disposed it.
            cnnBDOpe.ConnectionString = Module1.modstrcnnBDOpe
            cnnBDOpe.Open()
            strVersion = "SELECT * FROM OpeVersion"
            cmdVersion = New SqlCommand(strVersion, cnnBDOpe)
            darVersion = cmdVersion.ExecuteReader
            If darVersion.HasRows Then
                ' Only the first row is read; any further rows are ignored.
                If darVersion.Read Then
                    bolError = False
                    ' GetString throws if the column is NULL or not a string type. The Catch below
                    ' then sets bolError and leaves strVector unchanged. Trim strips the padding
                    ' of a fixed-width column, so the vector's length is that of its content.
                    strVector = darVersion.GetString(0).Trim
                End If
            Else
                bolError = True
            End If
        Catch exc As Exception
            bolError = True
        Finally
            ' The command is disposed here and recreated on the next call. Closing the connection
            ' ends the reader's use of it.
            cmdVersion.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Inserts fifteen OpeCmb rows: group "01" with orders 01 to 06, group "02" with 01 and 02, and
    ''' group "03" with 01 to 07. Each insert is its own statement, so a failed row is reported and
    ''' the rest still go in.
    ''' </summary>
    Private Sub Alta_De_Combos()
        ' strCve is set only here and at each group change; the calls in between reuse it.
        strCve = "01"
        strOrd = "01"
        strDes = "GENERAL DE LEY PERSONAS MORALES"
        Alta_Combo()

        strOrd = "02"
        strDes = "PERSONAS MORALES FIN NO LUCRATIVO"
        Alta_Combo()

        strOrd = "03"
        strDes = "REGIMEN SIMPLIFICADO"
        Alta_Combo()

        strOrd = "04"
        strDes = "PEQUEÑO CONTRIBUYENTE"
        Alta_Combo()

        strOrd = "05"
        strDes = "REGIMEN INTERMEDIO"
        Alta_Combo()

        strOrd = "06"
        strDes = "ACTIVIDAD EMPRESARIAL Y PROFESIONAL"
        Alta_Combo()

        ' Group "02" starts here, and strOrd restarts at "01".
        strCve = "02"
        strOrd = "01"
        strDes = "PAGO EN UNA SOLA EXHIBICION"
        Alta_Combo()

        strOrd = "02"
        strDes = "PAGO EN PARCIALIDADES"
        Alta_Combo()

        ' Group "03" starts here and runs to order "07".
        strCve = "03"
        strOrd = "01"
        strDes = "EFECTIVO"
        Alta_Combo()

        strOrd = "02"
        strDes = "TARJETA DE CREDITO"
        Alta_Combo()

        strOrd = "03"
        strDes = "TARJETA DE DEBITO"
        Alta_Combo()

        strOrd = "04"
        strDes = "CHEQUE NOMINATIVO"
        Alta_Combo()

        strOrd = "05"
        strDes = "TRANSFERENCIA ELECTRONICA DE FONDOS"
        Alta_Combo()

        strOrd = "06"
        strDes = "CREDITO DE SERVICIOS"
        Alta_Combo()

        strOrd = "07"
        strDes = "NO IDENTIFICADO"
        Alta_Combo()

    End Sub

    ''' <summary>
    ''' Replaces group "01" of OpeCmb by deleting its rows and inserting ten, with orders 01 to 10.
    ''' Groups "02" and "03" are untouched, and the new rows get fresh IDENTITY numbers rather than
    ''' the deleted ones.
    ''' </summary>
    Private Sub Alta_De_Combos2()
        ' The delete must come first, or the new rows would sit beside the old ones under the same
        ' group code.
        Borrar_TablaRegimenes()
        ' strCve stays "01" for all ten inserts below.
        strCve = "01"
        strOrd = "01"
        strDes = "GENERAL DE LEY PERSONAS MORALES"
        Alta_Combo()

        strOrd = "02"
        strDes = "REGIMEN OPCIONAL PARA GRUPOS DE SOCIEDADES"
        Alta_Combo()

        strOrd = "03"
        strDes = "DE LOS COORDINADOS DE AUTOTRANSPORTE"
        Alta_Combo()

        strOrd = "04"
        strDes = "ACTIVIDADES AGRICOLAS, GANADERAS, SILVICOLAS Y PESQUERAS"
        Alta_Combo()

        strOrd = "05"
        strDes = "PERSONAS MORALES CON FINES NO LUCRATIVOS"
        Alta_Combo()

        strOrd = "06"
        strDes = "SUELDOS Y SALARIOS"
        Alta_Combo()

        strOrd = "07"
        strDes = "ACTIVIDADADES EMPRESARIALES Y PROFESIONALES"
        Alta_Combo()

        strOrd = "08"
        strDes = "INCORPORACION FISCAL"
        Alta_Combo()

        strOrd = "09"
        strDes = "ARRENDAMIENTO DE INMUEBLES"
        Alta_Combo()

        strOrd = "10"
        strDes = "HONORARIOS SERVICIOS PROFESIONALES"
        Alta_Combo()
    End Sub

    ''' <summary>
    ''' Deletes every OpeCmb row whose OpeCmb_Cve is "01".
    ''' </summary>
    Private Sub Borrar_TablaRegimenes()

        Try
            ' T-SQL accepts DELETE without FROM, so this removes the matching rows of OpeCmb.
            strDat = "DELETE OpeCmb WHERE OpeCmb_Cve = " & PreparaStr("01")
            dapDat.InsertCommand = New SqlCommand(strDat, cnnBDOpeDat)
            strDat = strDat
            Actualiza_datos()
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", _
            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dapDat.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Executes strVersion as a non-query on a freshly configured cnnBDOpe. Success sets bolError
    ''' to False; failure sets it to True and shows the message. The exception is not passed on, so
    ''' each statement's outcome lasts only until the next call overwrites bolError.
    ''' </summary>
    Private Sub Actualiza_BDOpe()
        Try
            ' Set before each Open because the Finally of the previous call disposed the
            ' connection.
            cnnBDOpe.ConnectionString = Module1.modstrcnnBDOpe
            cnnBDOpe.Open()
            cmdVersion = New SqlCommand(strVersion, cnnBDOpe)
            dapVersion.InsertCommand = New SqlCommand(strVersion, cnnBDOpe)
            ' ExecuteNonQuery runs DDL and UPDATE text alike; the row count it returns is not
            ' used.
            cmdVersion.ExecuteNonQuery()
            bolError = False
        Catch exc As Exception
            bolError = True
            ' MessageBox.Show is modal, so the upgrade waits on the user after each failed
            ' statement.
            MessageBox.Show(exc.Message.ToString)
        Finally
            dapVersion.Dispose()
            cmdVersion.Dispose()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Inserts one OpeCbc row from strCve, strDes, decTc and strSta, in the column order of OpeCbc
    ''' as created in step 25.
    ''' </summary>
    Private Sub Alta_Registro()
        ' decTc is passed to PreparaStr in text form, so 0 becomes '0', not NULL.
        strDat = "INSERT INTO OpeCbc VALUES (" & _
                 PreparaStr(strCve) & "," & _
                 PreparaStr(strDes) & "," & _
                 PreparaStr(decTc) & "," & _
                 PreparaStr(strSta) & ")"
        dapDat.InsertCommand = New SqlCommand(strDat, cnnBDOpeDat)

        Actualiza_datos()
    End Sub

    ''' <summary>
    ''' Inserts one OpeCmb row from strCve, strOrd and strDes. SQL Server fills the IDENTITY column
    ''' OpeCmb_Con, so the three values map to the remaining columns in table order.
    ''' </summary>
    Private Sub Alta_Combo()
        strDat = "INSERT INTO OpeCmb VALUES (" & _
                 PreparaStr(strCve) & "," & _
                 PreparaStr(strOrd) & "," & _
                 PreparaStr(strDes) & ")"
        dapDat.InsertCommand = New SqlCommand(strDat, cnnBDOpeDat)

        ' Blank values would be stored as NULL through PreparaStr. The combo routines in this
        ' class pass non-blank literals.
        Actualiza_datos()
    End Sub


    ''' <summary>
    ''' Runs strDat as a non-query on a freshly configured cnnBDOpeDat and shows any error in a
    ''' message box. It does not touch bolError, so a failed insert or delete leaves the version
    ''' result unaffected.
    ''' </summary>
    Private Sub Actualiza_datos()
        Try
            ' Uses the same connection string as cnnBDOpe, set before each Open because the
            ' previous call disposed the connection.
            cnnBDOpeDat.ConnectionString = Module1.modstrcnnBDOpe
            cnnBDOpeDat.Open()
            cmdDat = New SqlCommand(strDat, cnnBDOpeDat)
            cmdDat.ExecuteNonQuery()
        Catch exc As Exception
            MessageBox.Show(exc.Message.ToString, "Error", _
            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdDat.Dispose()
            cnnBDOpeDat.Close()
            cnnBDOpeDat.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Turns a value into an SQL literal for string concatenation. Blank or all-space input gives
    ''' NULL. Otherwise single quotes are doubled and the trimmed text is wrapped in quotes, so "
    ''' it's " becomes 'it''s'. The argument must not be Nothing, because Trim is called on it
    ''' directly.
    ''' </summary>
    Private Function PreparaStr(ByVal strValor As String) As String
        If strValor.Trim = "" Then
            PreparaStr = "NULL"
        Else
            ' Quotes are doubled before trimming. Trimming afterwards removes only spaces at the
            ' ends and cannot split a doubled quote.
            strValor = Replace(strValor, "'", "''")
            PreparaStr = "'" & strValor.Trim & "'"
        End If
    End Function

    ''' <summary>
    ''' Reads the OpePrm row whose OpePrm_Cve equals strClave and copies six values into fields for
    ''' step 31. Each value is read in its own Try with a fallback, so a NULL or mistyped column
    ''' gives the default without stopping the others. A missing row leaves all six fields
    ''' unassigned.
    ''' </summary>
    Private Sub Leer_Parametros()
        Try
            cnnBDOpe.ConnectionString = Module1.modstrcnnBDOpe
            cnnBDOpe.Open()
            ' The key is quoted through PreparaStr, so the query compares OpePrm_Cve with '0001'.
            strPrm = "SELECT * FROM OpePrm WHERE OpePrm_Cve = " & _
                PreparaStr(strClave)
            cmdOpe = New SqlCommand(strPrm, cnnBDOpe)
            dapOpe.SelectCommand = New SqlCommand(strPrm, cnnBDOpe)
            darOpe = cmdOpe.ExecuteReader
            If darOpe.HasRows Then
                If darOpe.Read Then
                    Try
                        ' Ordinals 3, 4, 32, 69 and 71 follow the physical column order of OpePrm.
                        ' Columns added with ALTER TABLE ADD are appended and do not shift these
                        ' positions. A NULL here makes GetDecimal throw, and the fallback 0 is
                        ' used.
                        decIva = darOpe.GetDecimal(3)
                    Catch exc As Exception
                        decIva = 0.00
                    End Try
                    Try
                        ' A NULL makes GetString throw, and the fallback "0" is used.
                        strIvi = darOpe.GetString(4).Trim
                    Catch exc As Exception
                        strIvi = "0"
                    End Try
                    Try
                        ' Not trimmed, so any trailing spaces stay and characters 98 to 100 keep
                        ' their positions.
                        strVecFac = darOpe.GetString(32)
                    Catch exc As Exception
                        strVecFac = StrDup(100, "0")
                    End Try
                    Try
                        ' strLoc comes from Module1.modVecFac, not from the strVecFac read just
                        ' above. Alta_De_UrlAsignado later reads the same three positions from
                        ' strVecFac.
                        strLoc = Mid$(Module1.modVecFac, 98, 3)
                    Catch exc As Exception
                        strLoc = "000"
                    End Try
                    Try
                        ' The fallback is eight "0" characters.
                        strVecSup = darOpe.GetString(69).Trim
                    Catch exc As Exception
                        strVecSup = "00000000"
                    End Try
                    Try
                        ' The fallback "" becomes NULL when Alta_De_UrlAsignado quotes it.
                        strUrl = darOpe.GetString(71).Trim
                    Catch exc As Exception
                        strUrl = ""
                    End Try
                End If
            End If
        Catch exc As Exception
            ' Reached on connection or query failures. The fields keep their previous values, and
            ' step 31 continues with them.
            MessageBox.Show(exc.Message.ToString, "Status", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmdOpe.Dispose()
            dapOpe.Dispose()
            ' The reader is closed before the connection. The IsNot Nothing test covers a failure
            ' before ExecuteReader on the first call.
            If darOpe IsNot Nothing Then darOpe.Close()
            cnnBDOpe.Close()
            cnnBDOpe.Dispose()
        End Try
    End Sub

End Class
End Namespace
