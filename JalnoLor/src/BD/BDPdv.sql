-- BDPdv: día del punto de venta, tal como lo adjunta la interfase desde su respaldo BKaaaammdd.zip
-- (BDPdv_Data.mdf / BDPdv_Log.ldf) o lo lee en línea. PdvCdx son las líneas vendidas (Ptr es la cuenta),
-- PdvCta las cuentas cobradas, PdvPlu el catálogo de plus y PdvTbt sus tablas.
CREATE TABLE PdvPlu (PdvPlu_Cve char(5) NOT NULL PRIMARY KEY, PdvPlu_NomL char(24), PdvPlu_NomC char(12), PdvPlu_Tab char(2), PdvPlu_Mod char(1), PdvPlu_Pre1 decimal(18,2), PdvPlu_Pre2 decimal(18,2), PdvPlu_Pre3 decimal(18,2), PdvPlu_Pre4 decimal(18,2), PdvPlu_Pre5 decimal(18,2), PdvPlu_Pre6 decimal(18,2), PdvPlu_Pre7 decimal(18,2), PdvPlu_Pre8 decimal(18,2), PdvPlu_Pre9 decimal(18,2), PdvPlu_Vec char(100), PdvPlu_Inv char(1), PdvPlu_TabIva char(1), PdvPlu_Prk1 decimal(18,2), PdvPlu_Prk2 decimal(18,2), PdvPlu_Prk3 decimal(18,2), PdvPlu_Prk4 decimal(18,2), PdvPlu_Prk5 decimal(18,2), PdvPlu_Prk6 decimal(18,2), PdvPlu_Prk7 decimal(18,2), PdvPlu_Prk8 decimal(18,2), PdvPlu_Prk9 decimal(18,2))
GO
CREATE TABLE PdvTbt (PdvTbt_Cve char(2) NOT NULL PRIMARY KEY, PdvTbt_Des char(80))
GO
CREATE TABLE PdvCdx (PdvCdx_Con int PRIMARY KEY IDENTITY, PdvCdx_Ptr char(20), PdvCdx_Pos char(2), PdvCdx_Plu char(5), PdvCdx_Hor char(8), PdvCdx_Loc char(1), PdvCdx_Can decimal(18,4), PdvCdx_Sub decimal(18,4), PdvCdx_SubCalc decimal(18,4), PdvCdx_DscCalc decimal(18,4), PdvCdx_IvaCalc decimal(18,4), PdvCdx_Sku char(20), PdvCdx_Vod char(1))
GO
CREATE TABLE PdvCta (PdvCta_Con int PRIMARY KEY IDENTITY, PdvCta_Cta char(20), PdvCta_Sub decimal(18,4), PdvCta_Iva decimal(18,4), PdvCta_Dsc decimal(18,4))
GO
CREATE VIEW vwCdx AS SELECT PdvCdx_Ptr AS aPtr, PdvCdx_Pos AS aPos, PdvCdx_Plu AS aPlu, PdvPlu_NomL AS aNomPluL, PdvPlu_NomC AS aNomPluC, PdvCdx_Hor AS aHor, PdvCdx_Loc AS aLoc, PdvCdx_Can AS aCan, PdvCdx_Sub AS aSub, PdvCdx_SubCalc AS aSubCalc, PdvCdx_DscCalc AS aDscCalc, PdvCdx_IvaCalc AS aIvaCalc, PdvCdx_Sku AS aSku, PdvPlu_Mod AS aMod, PdvCdx_Vod AS aVod FROM PdvCdx LEFT OUTER JOIN PdvPlu ON PdvCdx_Plu = PdvPlu_Cve
GO
CREATE VIEW vwPag AS SELECT PdvCdx_Ptr AS aPtr, PdvCdx_Plu AS aPlu, PdvCdx_Loc AS aLoc, PdvPlu_NomL AS aNomL, PdvPlu_NomC AS aNomC, PdvCdx_Sub AS aImp FROM PdvCdx LEFT OUTER JOIN PdvPlu ON PdvCdx_Plu = PdvPlu_Cve
GO
CREATE VIEW vwCta AS SELECT PdvCta_Con AS aCon, PdvCta_Cta AS aCta, PdvCta_Sub AS aSub, PdvCta_Iva AS aIva, PdvCta_Dsc AS a94 FROM PdvCta
GO
CREATE VIEW vwPlu AS SELECT PdvPlu_Cve AS aCve, PdvPlu_NomL AS aNomL, PdvPlu_NomC AS aNomC, PdvPlu_Pre1 AS aPre1, PdvPlu_Pre2 AS aPre2, PdvPlu_Pre3 AS aPre3, PdvPlu_Mod AS aMod, PdvPlu_Vec AS aVec, PdvPlu_Tab AS aTab, PdvPlu_TabIva AS aTabIva FROM PdvPlu
GO
CREATE TABLE PdvPrm (PdvPrm_LicCnt char(6), PdvPrm_SvrCnt char(40), PdvPrm_LicCxp char(6), PdvPrm_SvrCxp char(40), PdvPrm_Vec char(250), PdvPrm_LicOpe char(6), PdvPrm_SvrOpe char(40))
GO
CREATE TABLE PdvEmp (PdvEmp_Cve char(3) NOT NULL PRIMARY KEY, PdvEmp_Vec char(200), PdvEmp_Ema char(80))
GO
