' Holds the program-wide shared state: server, database and connection settings, folder paths,
' license and user data, report selections, and running sales and tax totals. Any code in the
' program can read or overwrite these public fields, so a value is whatever the last writer left.
' It also declares small string record structures. Its one routine, Registra_seguridad, copies the
' current access user and activity into a single shared security object and asks that object to
' record them, so those four fields must be set before it is called.
Namespace JalnoLor
Module Module1

    ''' <summary>
    ''' Server, login and connection settings. Only the login name and modPswSqlNew get defaults
    ''' here; the other strings stay Nothing until assigned.
    ''' </summary>
    Public modSvrSql As String, modNomSvrSql As String, modPswSql As String, modPswSqlNew As String = "<sql-password>", modSa As String = "sa", modAccBD As String, modAccBD2 As String, modCnx As String, mLicPc As String, mLicAutPc As String

    ''' <summary>
    ''' Database names paired with their connection strings. All start as Nothing, so code that
    ''' builds a connection must assign them first.
    ''' </summary>
    Public modstrBDSEG As String, modstrCnnBDSEG As String, modstrBDOpe As String, modstrcnnBDOpe As String, modstrBDCxp As String, modstrcnnBDCxp As String, modstrcnnBDOPEant As String, modstrBDCnt As String, modstrcnnBDCnt As String, modstrBDPdv As String, modstrcnnBDPdv As String, modstrcnnBDPdv2 As String

    ''' <summary>
    ''' Mid(CurDir(), 1, 2) takes the first two characters of the working directory when the
    ''' module's fields are initialized. For example, "D:\Apps" gives "D:", so modPathVenta becomes
    ''' "D:\BDrive\ZBack". A later change of directory does not update these values. The fields
    ''' ending in 2 hold the same folders with forward slashes, no drive, and sometimes a trailing
    ''' slash, so callers must not expect one format.
    ''' </summary>
    Public modPathVenta As String = mid(CurDir(), 1, 2) & "\BDrive\ZBack", modPathVenta2 As String = "/BDrive/ZBack", modPathVentaStd As String = mid(CurDir(), 1, 2) & "\BDrive\ZBack", modPathVentaStd2 As String = "/BDrive/ZBack/", modPathVentaRes As String = mid(CurDir(), 1, 2) & "\BDrive\ZBack2", modPathVentaRes2 As String = "/BDrive/ZBack2/", modPathUrl As String = ""
    ''' <summary>
    ''' These fragments begin with a backslash and have no drive. They only form a full path once
    ''' joined to a root. The exception is mstrPathIar, which already includes the drive prefix.
    ''' </summary>
    Public modPathDirSie As String = "\Sistemas SIERRA", modPathDirUti As String = "\Utilerias SIERRA\Utilerias de Base de Datos SQL", modPathDirIns As String = "\Costos\Insumos", modPathDirRec As String = "\Costos\Recetas", modPathSierraDocs As String = "\SierraDocs", mstrPathIar As String = mid(CurDir(), 1, 2) & "\TrfIar", modPathSierraDocsBitMaps As String = "\SierraDocs\BitMaps", modPathInsumos As String = "\SierraDocs\BitMaps\Insumos"
    ''' <summary>
    ''' modSistema is a string while modMaxSistemas is an Integer, so comparing the two needs a
    ''' conversion.
    ''' </summary>
    Public modPathRecetas As String = "\SierraDocs\BitMaps\Recetas", mstrPathSvrSqlSft As String, mstrPluToCsv As String = "PLUtoCSV.csv", modVersionSoftware As String = "Feb-2009", modSistema As String = "15", modMaxSistemas As Integer = 50
    Public mstrLoc As String, mintLoc As Integer, modPathSvrSieSqlHtp As String, modPathCarpPcHtp As String, modPathCarpSvrSieHtp As String, modArchHtp As String, modTitHtp As String
    ''' <summary>
    ''' The image, PDF, license and database folders use the same drive prefix as the sale paths. If
    ''' the working directory was a UNC path, that prefix would be "\\" rather than a drive letter.
    ''' </summary>
    Public modNumLoc As String, modNomLoc As String, modAvtLoc As String, mLoc As String, modImagen As Image, modstrImagen As String, modPathImag As String = mid(CurDir(), 1, 2) & "\SierraDocs\Imag", modPathPdf As String = mid(CurDir(), 1, 2) & "\SierraDocs\Pdf", modPathLics As String = mid(CurDir(), 1, 2) & "\SierraLics", modPathBD As String = mid(CurDir(), 1, 2) & "\SierraBD"
    ''' <summary>
    ''' modDataView is created once and shared, so filters or sorts set on it stay in effect for
    ''' every later user.
    ''' </summary>
    Public modConVta As String, modAccesoAutorizado As Boolean, modNombreEmpresa As String, modNombreUsuario As String, mSup As String, mCat As String, mSub As String, mPlu As String, modLogoSierra As String, modLogoGrande As String, modLogoChico As String, modLogoSolo As String, modSierraNet As String, modDataView As New DataView, modClaveLicencia As String, modCodigo As String, modClaveIns As String, modClaveNom As String, modClaveUco As String, modClaveBas As String, modClaveRec As String, modGpoSel As String, modMarTip As String, modPorc As String, modClaveUpc As String, modCanImp As String, modConcContab As String, mSvrPdv As String, modPassword As String, modPasswordAcceso As String, modClaveUsuario As String, modClaveUsuarioAcceso As String, modNombreUsuarioAcceso As String, modTipo As String, modAutorizaciones As String, modAno As String, modOpciones As String, modFecImp As String, modFecSta As String, modPolCheck As String, modForCve As String, modVectorAnos As String, modVecSel As String, modClaveGpo As String, modClaveSel As String, modStrSort As String, modStrFiltro As String, modClave As String, modNol As String, modNoc As String, modRep As Integer, modRepBas As Integer, modRepRec As Integer, modStaRep As Integer, modTip As Integer, modRecVer As Integer, modRecPv As Integer, modRecMc As Integer, modTotRec As Integer, modInsMp As Integer, modInsMo As Integer
    Public modInsEq As Integer, modBas As Integer, modIns As Integer, modAli As Integer, modBeb As Integer, modTotPlus As Integer, modPlus As Integer, modTipCom As Integer, modReg As Integer, modTotReg As Integer, modPos As Integer, modAc As Integer, modInsTot As String, modDes As String, modClaveIva As String, modTip2 As String, modGrupo As String, modNombreGrupo As String, modClaveCiudad As String, modClavePol As String, modClaveAlm As String, modClaveCnt As String, modNomCta As String, modVecCC As String, modCtaContab As String, modCtaIva As String, modNomCtaIva As String, modCtaComPrv As String, modNomComPrv As String, modCtaComCli As String, modNomComCli As String, modVecCom As String, modVecFac As String, mNomLoc As String, mMetVec As String, mMsgEmi As String, modLugExp As String, modmensaje2 As String, modCliPub As String, modForPdp As String, modComent As String, modClavePlu As String, modFecVta As String, modClaveLoc As String, modIvaSuc As String, modClaveTip As Integer
    ''' <summary>
    ''' modLicMacAdr(10) has 11 slots, indexes 0 through 10. modFecha refers to a DateTimePicker and
    ''' is Nothing until one is assigned. The Decimal totals start at 0.
    ''' </summary>
    Public modRepIns As Integer, modintCnx As Integer, mMet As Integer, mVta As Integer, modFecha As DateTimePicker, mVtaA As Decimal, mVtaB As Decimal, mCtoA As Decimal, mCtoB As Decimal, mVtaAB As Decimal, mVtaBruCiva As Decimal, mCortDescCiva As Decimal, mVtaNetCiva As Decimal, mIva As Decimal, mVtaNetSiva As Decimal, mIvaVtaBru As Decimal, mCortDescSiva As Decimal, mIvaCortDesc As Decimal, mIvaVtaNet As Decimal, modDecIvaSuc As Decimal, mdblLic As Decimal, modMac As String, modLicMacAdr(10) As String
    ''' <summary>
    ''' One shared instance serves every call to Registra_seguridad. Each call overwrites its user
    ''' and activity fields before recording, so earlier values are not kept.
    ''' </summary>
    Public claRegSeg As New claseRegistraSeguridad, intLongReg As Integer = 1024
    ''' <summary>
    ''' Fixed default values. Any code can change them at run time because they are public fields.
    ''' </summary>
    Public mSvr As String = "mainhost.example", mTimeOut As Integer = 160, mWidht As Integer = 1024, mHeight As Integer = 768
    ''' <summary>
    ''' Report, accounting and tax selections. The Decimal and Integer fields start at 0 and the
    ''' strings start as Nothing.
    ''' </summary>
    Public modAutorizaLicencia As Boolean, modBalRes As String, modCtaRes As String, modCtaAju As String, modStaExhRep As String, modTit As String, modSalPrm As String, modSalPrmDia As String, modVecSup As String, modVecPrm As String, modVecRep As String, modIvaInc As String, modFechas As String, modTitRep As String, modTitRep2 As String, modTitRep3 As String, modClaveCat As String, modDecIva As Decimal, modDecUsoHer As Decimal, modDecInd As Decimal, modPctoMin As Decimal, modPctoMax As Decimal, modRecMin As Decimal, modRecMax As Decimal, modIva As Decimal, modNomMes As String, modDia As String, modMesOpe As String, modVecAud As String, modExhPol As String, modClavePrv As String, modClaveCli As String, modNomCec As String, modDom As String, modCol As String, modCiu As String, modRfc As String, modFol As String, modFolDg As String, modFolMa As String, modRepPer As String, modNomRepPer As String, modGpo As String, modNomGpo As String, modSel As String, modNomSel As String, modImptxt As String, modClavePos As String, mCodAgr As String, modCta As String, modClaveConc As String, modTca As Decimal, modDecTot As Decimal, modAju As Decimal, modVnc As Decimal, modIvaVnc As Decimal, modVtaNeta As Decimal, modCosto As Decimal, modDif As Decimal, mdecTotVta As Decimal, mdecTotCob As Decimal, modTabIva As Integer, modStaIva As Integer, modMon As Integer, mRep As Integer, modAlmCom As String, modAlmVta As String, modAdu As String, modMoneda As String, modFiltros As String, modCveCli As String, modUrl As String, mSucIni As String, modClaveCec As String, modClaveCen As String, modAutIva As String, modAutTca As String, modAutMon As String, modAutPco As String, modExhFac As String, modStaRei As String, modIntCnt As String, modClaveTipPol As String, mDes As String, modPedImp As String, modNomTipPolPro As String, modStaCnx As String, modVecDia As String, modIvi As String, modNetVnc As String, modVtaBruta As String, modCto As String, modTotCob As String
    Public strTipo As String, strActividad As String
    ''' <summary>
    ''' Separate password holders, all Nothing until assigned.
    ''' </summary>
    Public mPswUsr As String, mPswDoc As String, mPswSft As String, mPswUti As String, mPswSql As String, mPswBd As String, mPswSrv As String, mPswLic As String
    Public modDesLoc As String, mPathUrl As String, mstrUrl As String, modLicPc As String, mMsgLic As String, mTipRep As String, mUrlSvrCorp As String, mNumLocF As String, mNomLocF As String, mBolErrorSS As String, mErrorLeerSvr As Boolean
    ''' <summary>
    ''' The five mail address fields and five report fields are numbered slots rather than an array,
    ''' so each has to be handled by name.
    ''' </summary>
    Public modCnr As String, modAutorizacionesDemo As String, modManualSis As String, modPathMan As String, mFecVal As String, mCod As String, mCve As String, mExisteLicSs As Boolean, mBolValUtiKeyDoc As Boolean, mSta As String, modDatVenta As Date, mEma1 As String, mEma2 As String, mEma3 As String, mEma4 As String, mEma5 As String, mRep1 As String, mRep2 As String, mRep3 As String, mRep4 As String, mRep5 As String, modVecAvt As String, mVecLic As String, mInstLoc As String, mStaFec As Integer, mStaPv As Integer, mAud As Integer, mSvrSmtp As String, mCveSmtp As String, mSegSmtp As String, mPtoSmtp As String, mDeEmi As String, mPswEmi As String, mAsuEmi As String, mCopia As String, mPathPdf As String, mMesAud As String, mdatFec1 As Date, mdatFec2 As Date, mVecCnx As String, mTipCnx As String, mNomSvr As String, mCnxPdv As String, mCnxOpe As String, mCnxCxp As String, mCnxCnt As String, mCnxDot As String, modClaveZon As String, modZon As String, modFiltro As String, modNomZon As String, mVecSup As String, mCerSes As Integer, mintCnt As Integer

    Public mdatFecVta As Date

    ''' <summary>
    ''' Structures are value types, so assigning a RegistroLicencia copies all thirteen strings.
    ''' Changing the copy leaves the original unchanged.
    ''' </summary>
    Public Structure RegistroLicencia
        Public Licencia As String
        Public NombreFiscal As String
        Public Codigo As String
        Public Clave As String
        Public Autorizaciones As String
        Public StatusPrueba As String
        Public FechaPrueba As String
        Public NumeroAut As String
        Public NumeroSta As String
        Public NumRemAut As String
        Public LicPc As String
        Public Cnx As String
        Public ValidBin As String
    End Structure
    ''' <summary>
    ''' Each of these structures wraps a single string field, so a variable of one of them holds
    ''' just that one string.
    ''' </summary>
    Public Structure RegistroLicPc
        Public RegLicPc As String
    End Structure
    Public Structure RegistroTem
        Public RegTem As String
    End Structure
    Public Structure LicenciaTemporal
        Public Licencia As String
        Public NombreFiscal As String
        Public Codigo As String
    End Structure
    Public Structure RegistroCnt
        Public Registro As String
    End Structure
    Public Structure RegistroServidor
        Public RegistroSql As String
    End Structure
    Public Structure RegEmpresa
        Public strNombreEmpresa As String
    End Structure
    Private bolError As Boolean
    ''' <summary>
    ''' Needs modClaveUsuarioAcceso, modNombreUsuarioAcceso, strTipo and strActividad set
    ''' beforehand. It copies them into claRegSeg and then calls that object's own
    ''' Registra_Seguridad to record the entry.
    ''' </summary>
    Public Sub Registra_seguridad()

        claRegSeg.NumeroUsuario = modClaveUsuarioAcceso
        ' Trim is called on the value as stored. If modNombreUsuarioAcceso is still Nothing, a
        ' NullReferenceException is thrown and nothing is recorded.
        claRegSeg.NombreUsuario = modNombreUsuarioAcceso.Trim
        claRegSeg.Tipo = strTipo
        ' The same applies here: strActividad must hold a string. Tipo and NumeroUsuario are
        ' copied untrimmed, and Nothing is allowed for them.
        claRegSeg.Actividad = strActividad.Trim
        ' This runs only after all four fields are assigned, so the object records the values from
        ' this call rather than the previous one.
        claRegSeg.Registra_Seguridad()

    End Sub

    ''' <summary>
    ''' mResolucion and mRes start as Nothing and 0 respectively.
    ''' </summary>
    Public mResolucion As String, mRes As Integer
    ''' <summary>
    ''' These grid references are Nothing until a control is assigned. Code that uses them must
    ''' check for that or assign them first.
    ''' </summary>
    Public mGrd As DataGrid
    Public mGrdView As DataGridView

End Module
End Namespace
