-- BDCnt_<licencia>_<año>: contabilidad (catálogo de cuentas, pólizas y su cardex) que lee y escribe la interfase.
-- Las columnas _Xnn sólo guardan la posición que el código lee o inserta sin nombre de columna.
CREATE TABLE CntCat (CntCat_Clave char(19) NOT NULL PRIMARY KEY, CntCat_Nombre char(100), CntCat_Tip char(1), CntCat_Nat char(1), CntCat_Cen char(100), CntCat_X05 decimal(18,4), CntCat_X06 decimal(18,4), CntCat_X07 decimal(18,4), CntCat_X08 decimal(18,4), CntCat_X09 decimal(18,4), CntCat_X10 decimal(18,4), CntCat_X11 varchar(100), CntCat_CodAgr char(10), CntCat_Mon char(3), CntCat_Uuid char(1), CntCat_X15 decimal(18,4), CntCat_X16 decimal(18,4), CntCat_X17 decimal(18,4), CntCat_X18 decimal(18,4), CntCat_X19 decimal(18,4), CntCat_X20 decimal(18,4), CntCat_X21 decimal(18,4), CntCat_X22 decimal(18,4), CntCat_X23 decimal(18,4), CntCat_X24 decimal(18,4), CntCat_X25 decimal(18,4))
GO
CREATE TABLE CntCatMon (CntCatMon_Cve char(3) NOT NULL PRIMARY KEY, CntCatMon_Des char(80))
GO
CREATE TABLE CntCatSat (CntCatSat_Cve char(8) NOT NULL PRIMARY KEY, CntCatSat_Niv char(1), CntCatSat_Des char(180), CntCatSat_Sta char(1))
GO
CREATE TABLE CntCec (CntCec_Clave char(3) NOT NULL PRIMARY KEY, CntCec_Nombre char(80))
GO
CREATE TABLE CntTipPol (CntTipPol_Clave char(2) NOT NULL PRIMARY KEY, CntTipPol_Des char(80))
GO
CREATE TABLE CntPrm (CntPrm_Cve char(4) NOT NULL PRIMARY KEY, CntPrm_X01 varchar(100), CntPrm_VecAud char(250))
GO
CREATE TABLE CntPol (CntPol_Clave char(12) NOT NULL PRIMARY KEY, CntPol_Tip char(2), CntPol_Mes char(2), CntPol_Fol char(6), CntPol_Fec datetime, CntPol_Sis char(3), CntPol_X06 varchar(100), CntPol_X07 varchar(100), CntPol_X08 varchar(100), CntPol_X09 varchar(100), CntPol_X10 varchar(100), CntPol_X11 varchar(100), CntPol_X12 varchar(100), CntPol_Des char(100), CntPol_Tca decimal(18,5), CntPol_X15 varchar(100), CntPol_NalExt char(1))
GO
CREATE TABLE CntCdx (CntCdx_Clave char(12), CntCdx_Cta char(19), CntCdx_Nom char(100), CntCdx_Des char(150), CntCdx_Ref char(8), CntCdx_Deb decimal(18,4), CntCdx_Hab decimal(18,4), CntCdx_Uuid char(36), CntCdx_Rfc char(20), CntCdx_Tc decimal(18,4))
GO
CREATE VIEW vwCatCec AS SELECT CntCec_Clave AS aCve, CntCec_Nombre AS aNom FROM CntCec
GO
CREATE VIEW vwCatCtaM123 AS SELECT CntCat_Clave AS aCta, CntCat_Nombre AS aNom, LEFT(CntCat_Clave, 1) AS aRub FROM CntCat WHERE LEN(CntCat_Clave) <= 4
GO
CREATE VIEW vwCatMon AS SELECT CntCatMon_Cve AS aCve, CntCatMon_Des AS aDes FROM CntCatMon
GO
CREATE VIEW vwCatSat AS SELECT CntCatSat_Cve AS aCve, CntCatSat_Niv AS aNiv, CntCatSat_Des AS aDes, CntCatSat_Sta AS aSta FROM CntCatSat
GO
CREATE VIEW vwPolCdx AS SELECT CntCdx_Clave AS aCve, CntCdx_Cta AS aCta, CntCdx_Nom AS aNom, CntCdx_Des AS aDes, CntCdx_Ref AS aRef, CntCdx_Deb AS aDeb, CntCdx_Hab AS aHab, CntCdx_Uuid AS aUuidCdx, CntCdx_Rfc AS aRfcCdx, CntCdx_Tc AS aTcCdx FROM CntCdx
GO
CREATE PROCEDURE sp_NomMayor @Cta varchar(19) AS SELECT CntCat_Nombre FROM CntCat WHERE CntCat_Clave = LEFT(@Cta, 4)
GO
CREATE PROCEDURE sp_NomSub @Cta varchar(19) AS SELECT CntCat_Nombre FROM CntCat WHERE CntCat_Clave = LEFT(@Cta, 9)
GO
CREATE PROCEDURE sp_NomSubSub @Cta varchar(19) AS SELECT CntCat_Nombre FROM CntCat WHERE CntCat_Clave = LEFT(@Cta, 14)
GO
CREATE PROCEDURE sp_NomSubSubSub @Cta varchar(19) AS SELECT CntCat_Nombre FROM CntCat WHERE CntCat_Clave = LEFT(@Cta, 19)
GO
CREATE PROCEDURE sp_CdxSub1 @Cta varchar(19) AS SELECT CntCdx_Clave FROM CntCdx WHERE LEFT(CntCdx_Cta, 9) = @Cta
GO
CREATE PROCEDURE sp_CdxSub2 @Cta varchar(19) AS SELECT CntCdx_Clave FROM CntCdx WHERE LEFT(CntCdx_Cta, 14) = @Cta
GO
CREATE PROCEDURE sp_CdxSub3 @Cta varchar(19) AS SELECT CntCdx_Clave FROM CntCdx WHERE LEFT(CntCdx_Cta, 19) = @Cta
GO
CREATE PROCEDURE sp_Folio01Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(CntPol_Fol AS int)), 0) + 1 FROM CntPol WHERE CntPol_Tip = @Tip AND CntPol_Mes = '01'
GO
CREATE PROCEDURE sp_Folio02Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(CntPol_Fol AS int)), 0) + 1 FROM CntPol WHERE CntPol_Tip = @Tip AND CntPol_Mes = '02'
GO
CREATE PROCEDURE sp_Folio03Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(CntPol_Fol AS int)), 0) + 1 FROM CntPol WHERE CntPol_Tip = @Tip AND CntPol_Mes = '03'
GO
CREATE PROCEDURE sp_Folio04Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(CntPol_Fol AS int)), 0) + 1 FROM CntPol WHERE CntPol_Tip = @Tip AND CntPol_Mes = '04'
GO
CREATE PROCEDURE sp_Folio05Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(CntPol_Fol AS int)), 0) + 1 FROM CntPol WHERE CntPol_Tip = @Tip AND CntPol_Mes = '05'
GO
CREATE PROCEDURE sp_Folio06Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(CntPol_Fol AS int)), 0) + 1 FROM CntPol WHERE CntPol_Tip = @Tip AND CntPol_Mes = '06'
GO
CREATE PROCEDURE sp_Folio07Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(CntPol_Fol AS int)), 0) + 1 FROM CntPol WHERE CntPol_Tip = @Tip AND CntPol_Mes = '07'
GO
CREATE PROCEDURE sp_Folio08Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(CntPol_Fol AS int)), 0) + 1 FROM CntPol WHERE CntPol_Tip = @Tip AND CntPol_Mes = '08'
GO
CREATE PROCEDURE sp_Folio09Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(CntPol_Fol AS int)), 0) + 1 FROM CntPol WHERE CntPol_Tip = @Tip AND CntPol_Mes = '09'
GO
CREATE PROCEDURE sp_Folio10Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(CntPol_Fol AS int)), 0) + 1 FROM CntPol WHERE CntPol_Tip = @Tip AND CntPol_Mes = '10'
GO
CREATE PROCEDURE sp_Folio11Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(CntPol_Fol AS int)), 0) + 1 FROM CntPol WHERE CntPol_Tip = @Tip AND CntPol_Mes = '11'
GO
CREATE PROCEDURE sp_Folio12Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(CntPol_Fol AS int)), 0) + 1 FROM CntPol WHERE CntPol_Tip = @Tip AND CntPol_Mes = '12'
GO
INSERT INTO CntPrm (CntPrm_Cve, CntPrm_VecAud) VALUES ('0001', '0000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000')
GO
