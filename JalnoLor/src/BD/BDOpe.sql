-- BDOpe_<licencia>_<año>: base de datos operativa (p. ej. BDOpe_000001_2026), al nivel de la versión vigente.
-- Vector de versión (OpeVersion_Vector, 250 posiciones): posiciones 1 a 34 en "1" y 35 a 250 en "0".
--   Las posiciones 1 a 34 son los pasos de claseActualizaBDOpe.Verifica_Version; de sus tablas, columnas y vistas
--   están aquí las que lee el código, así que ese camino no ejecuta pasos y cuenta 34 (sin mensaje de versión).
--   Las posiciones 35 a 44 son los pasos de dllActualizaBDOpe.claActBDOpe.Verifica_Version: quedan en "0" para
--   que corran encima (crean OpeSatBan, OpeSatProdServ, OpeCatSat, OpeUniSat con sus vistas y llenan OpeCbc y
--   OpeRep) y el conteo llegue a 44. Por eso esas tablas no están en este script.
--   Un vector en ceros no sirve: OpeVta, OpeCyd y vwCydAB2/vwVtaAlmTip de la versión vigente llevan columnas
--   (OpeVta_Sta, OpeCyd_Loc, aLoc) después de las que agregan los pasos 1 a 34, y ningún paso las agrega.
-- Las columnas _Xnn sólo guardan la posición que el código lee por número (SELECT * y GetXxx(n)).
CREATE TABLE OpeVersion (OpeVersion_Vector char(250))
GO
CREATE TABLE OpePrm (OpePrm_Cve char(4) NOT NULL PRIMARY KEY, OpePrm_X01 varchar(100), OpePrm_X02 varchar(100), OpePrm_Iva decimal(18,4), OpePrm_Ivi char(1), OpePrm_X05 varchar(100), OpePrm_X06 varchar(100), OpePrm_Per char(2), OpePrm_X08 varchar(100), OpePrm_X09 varchar(100), OpePrm_X10 varchar(100), OpePrm_X11 varchar(100), OpePrm_X12 varchar(100), OpePrm_X13 varchar(100), OpePrm_X14 varchar(100), OpePrm_X15 varchar(100), OpePrm_X16 varchar(100), OpePrm_X17 varchar(100), OpePrm_X18 varchar(100), OpePrm_X19 varchar(100), OpePrm_X20 varchar(100), OpePrm_X21 varchar(100), OpePrm_X22 varchar(100), OpePrm_X23 varchar(100), OpePrm_X24 varchar(100), OpePrm_X25 varchar(100), OpePrm_VecCom char(250), OpePrm_X27 varchar(100), OpePrm_X28 varchar(100), OpePrm_X29 varchar(100), OpePrm_X30 varchar(100), OpePrm_X31 varchar(100), OpePrm_VecFac char(250), OpePrm_X33 varchar(100), OpePrm_X34 varchar(100), OpePrm_X35 varchar(100), OpePrm_X36 varchar(100), OpePrm_X37 varchar(100), OpePrm_X38 varchar(100), OpePrm_X39 varchar(100), OpePrm_X40 varchar(100), OpePrm_X41 varchar(100), OpePrm_X42 varchar(100), OpePrm_X43 varchar(100), OpePrm_X44 varchar(100), OpePrm_X45 varchar(100), OpePrm_X46 varchar(100), OpePrm_X47 varchar(100), OpePrm_X48 varchar(100), OpePrm_X49 varchar(100), OpePrm_X50 varchar(100), OpePrm_X51 varchar(100), OpePrm_X52 varchar(100), OpePrm_X53 varchar(100), OpePrm_X54 varchar(100), OpePrm_X55 varchar(100), OpePrm_X56 varchar(100), OpePrm_X57 varchar(100), OpePrm_X58 varchar(100), OpePrm_X59 varchar(100), OpePrm_X60 varchar(100), OpePrm_X61 varchar(100), OpePrm_X62 varchar(100), OpePrm_X63 varchar(100), OpePrm_X64 varchar(100), OpePrm_X65 varchar(100), OpePrm_X66 varchar(100), OpePrm_X67 varchar(100), OpePrm_FecVta datetime, OpePrm_VecSup char(8), OpePrm_X70 varchar(100), OpePrm_Url char(80), OpePrm_Dig int, OpePrm_Sug char(2), OpePrm_ForFac char(3), OpePrm_VecRep char(250), OpePrm_CtaFle char(19), OpePrm_NomFle char(100), OpePrm_CtaOtr char(19), OpePrm_NomOtr char(100), OpePrm_VecSelFac char(100), OpePrm_VecSelCom char(100), OpePrm_FeSer char(10), OpePrm_FeRutSel char(100), OpePrm_FeSelPsw char(50), OpePrm_FeRutCer char(100), OpePrm_FeNumCer char(20), OpePrm_FeCadCer char(10), OpePrm_FeNumApr char(14), OpePrm_FeAnoApr char(4), OpePrm_Num char(10), OpePrm_Cp char(10), OpePrm_Mun char(80), OpePrm_CveCiu char(3), OpePrm_SvrSmtp char(40), OpePrm_CveSmtp char(1), OpePrm_SegSmtp char(1), OpePrm_PtoSmtp char(5), OpePrm_DeEmi char(80), OpePrm_PswEmi char(20), OpePrm_AsuEmi char(80), OpePrm_MsgEmi text, OpePrm_Copia char(80), OpePrm_Iva0 decimal(18,4), OpePrm_Iva1 decimal(18,4), OpePrm_Iva2 decimal(18,4), OpePrm_Iva3 decimal(18,4), OpePrm_Pac int, OpePrm_Usuario char(100), OpePrm_Password char(100), OpePrm_DomExe char(80), OpePrm_NumExe char(10), OpePrm_ColExe char(80), OpePrm_ExpEn char(3), OpePrm_CpExe char(15), OpePrm_MunExe char(80), OpePrm_RegFis int, OpePrm_ForPag int, OpePrm_MetPag int, OpePrm_Suc char(3), OpePrm_NomSuc char(80), OpePrm_UrlSvrCorp char(80), OpePrm_UltNumSuc char(3))
GO
CREATE TABLE OpeVta (OpeVta_Cve char(7) NOT NULL, OpeVta_Pos char(2), OpeVta_Plu char(5), OpeVta_Loc char(1), OpeVta_Alm char(3), OpeVta_Can decimal(18,4), OpeVta_Imp decimal(18,4), OpeVta_Cto decimal(18,4), OpeVta_Dif decimal(18,4), OpeVta_Por decimal(18,4), OpeVta_Rec char(6), OpeVta_Aju decimal(18,4), OpeVta_Iva decimal(18,4), OpeVta_CtoAju decimal(18,4), OpeVta_Upc char(1), OpeVta_AjuTot decimal(18,2), OpeVta_NumSuc char(3), OpeVta_Sta char(1))
GO
CREATE TABLE OpePlu (OpePlu_Plu char(5) NOT NULL PRIMARY KEY, OpePlu_Nom char(24), OpePlu_Nco char(12), OpePlu_Pr1 decimal(18,2), OpePlu_Pr2 decimal(18,2), OpePlu_Pr3 decimal(18,2), OpePlu_Tip char(1))
GO
CREATE TABLE OpePlu2 (OpePlu2_Plu char(5) NOT NULL PRIMARY KEY, OpePlu2_Nom char(24), OpePlu2_Nco char(12), OpePlu2_Pr1 decimal(18,2), OpePlu2_Pr2 decimal(18,2), OpePlu2_Pr3 decimal(18,2), OpePlu2_Tip char(1))
GO
CREATE TABLE OpePos (OpePos_Cve char(2) NOT NULL PRIMARY KEY, OpePos_Des char(80))
GO
CREATE TABLE OpeLoc (OpeLoc_Cve char(1) NOT NULL PRIMARY KEY, OpeLoc_Des char(80))
GO
CREATE TABLE OpeAlm (OpeAlm_Clave char(3) NOT NULL PRIMARY KEY, OpeAlm_Desc char(80), OpeAlm_Cta char(19), OpeAlm_Nom char(100), OpeAlm_Scv char(1))
GO
CREATE TABLE OpeTip (OpeTip_Cve char(1) NOT NULL PRIMARY KEY, OpeTip_Des char(80), OpeTip_Plu int, OpeTip_Cta char(19), OpeTip_Nom char(100))
GO
CREATE TABLE OpeRec (OpeRec_Cve char(6) NOT NULL PRIMARY KEY, OpeRec_Des char(80), OpeRec_Uni char(8), OpeRec_X03 varchar(100), OpeRec_X04 varchar(100), OpeRec_X05 varchar(100), OpeRec_X06 varchar(100), OpeRec_X07 varchar(100), OpeRec_Tip char(1), OpeRec_X09 varchar(100), OpeRec_Pmi decimal(18,4), OpeRec_Ven decimal(18,4), OpeRec_Pc1 decimal(18,4), OpeRec_Pc2 decimal(18,4))
GO
CREATE TABLE OpeCdx (OpeCdx_Con int PRIMARY KEY IDENTITY, OpeCdx_Cve char(6), OpeCdx_Ins char(6), OpeCdx_Vol decimal(18,4), OpeCdx_Pde decimal(18,4))
GO
CREATE TABLE OpeBas (OpeBas_Cve char(6) NOT NULL PRIMARY KEY, OpeBas_X01 varchar(100), OpeBas_X02 varchar(100), OpeBas_X03 varchar(100), OpeBas_X04 varchar(100), OpeBas_X05 varchar(100), OpeBas_X06 varchar(100), OpeBas_X07 varchar(100), OpeBas_X08 varchar(100), OpeBas_Far decimal(18,4))
GO
CREATE TABLE OpeIar (OpeIar_Cve char(7) NOT NULL, OpeIar_Pos char(2), OpeIar_Plu char(5), OpeIar_Alm char(3), OpeIar_Sup char(1), OpeIar_Cat char(2), OpeIar_Sub char(3), OpeIar_Sta char(1), OpeIar_NumSuc char(3))
GO
CREATE TABLE OpeIar2 (OpeIar2_Cve char(7), OpeIar2_Pos char(2), OpeIar2_Plu char(6), OpeIar2_Pl1 char(1), OpeIar2_Pl2 char(2), OpeIar2_Pl3 char(3))
GO
CREATE TABLE OpeIns (OpeIns_Cve char(6) NOT NULL PRIMARY KEY, OpeIns_Des char(80), OpeIns_Uco char(8), OpeIns_Uan char(8), OpeIns_Pco decimal(18,4), OpeIns_Pan decimal(18,4), OpeIns_Fco decimal(18,4), OpeIns_Fec datetime, OpeIns_Prv char(5), OpeIns_Gpo char(3), OpeIns_Upc char(20), OpeIns_Tip char(1), OpeIns_Sel char(3), OpeIns_Img image, OpeIns_Iva char(1), OpeIns_Pve decimal(18,6))
GO
CREATE TABLE OpeIva (OpeIva_Clave char(1) NOT NULL PRIMARY KEY, OpeIva_Por decimal(18,4), OpeIva_Diot char(1))
GO
CREATE TABLE OpeGpo (OpeGpo_Clave char(3) NOT NULL PRIMARY KEY, OpeGpo_Desc char(80), OpeGpo_Ins char(6), OpeGpo_Can decimal(18,4), OpeGpo_Scv char(1))
GO
CREATE TABLE OpeZon (OpeZon_Cve char(3) NOT NULL PRIMARY KEY, OpeZon_Des char(80), OpeZon_Cta char(19), OpeZon_Nom char(100), OpeZon_Iva char(1))
GO
CREATE TABLE OpeCta (OpeCta_Cve char(5) NOT NULL, OpeCta_Cta char(20), OpeCta_Imp decimal(18,4), OpeCta_Aju decimal(18,4), OpeCta_Iva decimal(18,2))
GO
CREATE TABLE OpeCua (OpeCua_Cve char(11) NOT NULL PRIMARY KEY, OpeCua_Pos char(2), OpeCua_Ins char(6), OpeCua_Loc char(1), OpeCua_Alm char(3), OpeCua_Can decimal(18,4), OpeCua_Imp decimal(18,4))
GO
CREATE TABLE OpeCyd (OpeCyd_Plu char(5), OpeCyd_Des char(80), OpeCyd_Imp decimal(18,4), OpeCyd_Ptr char(20), OpeCyd_VtaA decimal(18,4), OpeCyd_CtoA decimal(18,4), OpeCyd_PorA decimal(18,4), OpeCyd_VtaB decimal(18,4), OpeCyd_CtoB decimal(18,4), OpeCyd_PorB decimal(18,4), OpeCyd_Loc char(1))
GO
CREATE TABLE OpeAnv (OpeAnv_Fec datetime, OpeAnv_Loc char(1), OpeAnv_Tip char(1), OpeAnv_Alm char(3), OpeAnv_Plu decimal(18,4), OpeAnv_Mnu decimal(18,4), OpeAnv_Can decimal(18,4), OpeAnv_Net decimal(18,4), OpeAnv_Iva decimal(18,4), OpeAnv_Aju decimal(18,4), OpeAnv_Cto decimal(18,4), OpeAnv_Vnc decimal(18,4), OpeAnv_Ivn decimal(18,4), OpeAnv_NumSuc char(3))
GO
CREATE TABLE OpeRot (OpeRot_Fec datetime, OpeRot_Tip char(1), OpeRot_Plu decimal(18,4), OpeRot_Mnu decimal(18,4), OpeRot_Por decimal(18,4), OpeRot_Per decimal(18,4))
GO
CREATE TABLE OpeAju (OpeAju_Plu char(5), OpeAju_Nom char(80), OpeAju_Can decimal(18,4), OpeAju_Imp decimal(18,4))
GO
CREATE TABLE OpeVnc (OpeVnc_Pos char(2), OpeVnc_Plu char(5), OpeVnc_Des char(80), OpeVnc_Can decimal(18,4), OpeVnc_Imp decimal(18,4), OpeVnc_Com char(80))
GO
CREATE TABLE OpeVpl (OpeVpl_Plu char(5), OpeVpl_Can decimal(18,4))
GO
CREATE TABLE OpeJus (OpeJus_Cve char(5) NOT NULL PRIMARY KEY, OpeJus_Tip char(1))
GO
CREATE TABLE OpeOr1 (OpeOr1_Rcd char(5) NOT NULL PRIMARY KEY, OpeOr1_Lin char(126))
GO
CREATE TABLE OpeSuc (OpeSuc_Cve char(3) NOT NULL PRIMARY KEY, OpeSuc_Nom char(80), OpeSuc_Url char(80), OpeSuc_Sup char(8), OpeSuc_CarpVta char(1), OpeSuc_IvaInc char(1), OpeSuc_Iva decimal(18,4))
GO
CREATE TABLE OpeCli (OpeCli_Cve char(5) NOT NULL PRIMARY KEY, OpeCli_Rfc char(20), OpeCli_Nom char(80), OpeCli_Dom char(80), OpeCli_Col char(80), OpeCli_Ciu char(3), OpeCli_Cp char(10), OpeCli_Tel char(30), OpeCli_Fax char(30), OpeCli_Ema char(80), OpeCli_Fol char(10), OpeCli_Cur char(20), OpeCli_Gpo char(3), OpeCli_Sel char(3), OpeCli_Tte char(1), OpeCli_Top char(1), OpeCli_Cta char(19))
GO
CREATE TABLE OpeDoc (OpeDoc_Cve char(18) NOT NULL PRIMARY KEY, OpeDoc_Tip char(1), OpeDoc_Num char(5), OpeDoc_Fac char(12), OpeDoc_Nom char(80), OpeDoc_Alo char(3), OpeDoc_Ald char(3), OpeDoc_Fec datetime, OpeDoc_Tca decimal(18,4), OpeDoc_Tiv char(1), OpeDoc_Pol char(12), OpeDoc_NumSuc char(3))
GO
CREATE TABLE OpeMov (OpeMov_Cve char(18), OpeMov_Ins char(6), OpeMov_Can decimal(18,4), OpeMov_Uni decimal(18,6), OpeMov_Cto decimal(18,4), OpeMov_Iva decimal(18,4))
GO
CREATE TABLE OpeIfi (OpeIfi_Cve char(10) NOT NULL PRIMARY KEY, OpeIfi_Alm char(3), OpeIfi_Ins char(6), OpeIfi_00 decimal(18,4), OpeIfi_01 decimal(18,4), OpeIfi_02 decimal(18,4), OpeIfi_03 decimal(18,4), OpeIfi_04 decimal(18,4), OpeIfi_05 decimal(18,4), OpeIfi_06 decimal(18,4), OpeIfi_07 decimal(18,4), OpeIfi_08 decimal(18,4), OpeIfi_09 decimal(18,4), OpeIfi_10 decimal(18,4), OpeIfi_11 decimal(18,4), OpeIfi_12 decimal(18,4))
GO
CREATE TABLE OpeCif (OpeCif_Cve char(10) NOT NULL PRIMARY KEY, OpeCif_Alm char(3), OpeCif_Ins char(6), OpeCif_00 decimal(18,4), OpeCif_01 decimal(18,4), OpeCif_02 decimal(18,4), OpeCif_03 decimal(18,4), OpeCif_04 decimal(18,4), OpeCif_05 decimal(18,4), OpeCif_06 decimal(18,4), OpeCif_07 decimal(18,4), OpeCif_08 decimal(18,4), OpeCif_09 decimal(18,4), OpeCif_10 decimal(18,4), OpeCif_11 decimal(18,4), OpeCif_12 decimal(18,4))
GO
CREATE TABLE OpeCbc (OpeCbc_Cve char(5) NOT NULL PRIMARY KEY, OpeCbc_Des char(12), OpeCbc_Tc decimal(18,4), OpeCbc_Sta char(1))
GO
CREATE TABLE OpeRep (OpeRep_Pos char(2) NOT NULL PRIMARY KEY, OpeRep_Gpo char(3), OpeRep_Tit char(30))
GO
CREATE TABLE IarSeguridad (IarSeguridad_Con int PRIMARY KEY IDENTITY, IarSeguridad_NumeroUsuario char(4), IarSeguridad_NombreUsuario char(80), IarSeguridad_Fecha datetime, IarSeguridad_Hora char(20), IarSeguridad_Tipo char(1), IarSeguridad_Actividad char(80))
GO
CREATE VIEW vwAlm AS SELECT OpeAlm_Clave AS aCve, OpeAlm_Desc AS aDes, OpeAlm_Cta AS aCta, OpeAlm_Nom AS aNom, OpeAlm_Scv AS aScv FROM OpeAlm
GO
CREATE VIEW vwGpo AS SELECT OpeGpo_Clave AS aCve, OpeGpo_Desc AS aDes, OpeGpo_Ins AS aIns, OpeGpo_Can AS aCan, OpeGpo_Scv AS aScv FROM OpeGpo
GO
CREATE VIEW vwZon AS SELECT OpeZon_Cve AS aCve, OpeZon_Des AS aDes, OpeZon_Cta AS aCta, OpeZon_Nom AS aNom, OpeZon_Iva AS aIva FROM OpeZon
GO
CREATE VIEW vwIns AS SELECT OpeIns.OpeIns_Cve AS aCve, OpeIns.OpeIns_Des AS aDes, OpeIns.OpeIns_Pco AS aPco, OpeIns.OpeIns_Upc AS aUpc FROM OpeIns INNER JOIN OpeTip ON OpeIns.OpeIns_Tip = OpeTip.OpeTip_Cve
GO
CREATE VIEW vwCta AS SELECT OpeCta_Cve AS aCve, OpeCta_Cta AS aCta, OpeCta_Imp AS aImp, OpeCta_Aju AS aAju, OpeCta_Iva AS aIva FROM OpeCta
GO
CREATE VIEW vwVnc AS SELECT TOP (100) PERCENT OpeVnc.OpeVnc_Pos AS aPos, OpePos.OpePos_Des AS aDpo, OpeVnc.OpeVnc_Plu AS aPlu, OpeVnc.OpeVnc_Des AS aDpl, SUM(OpeVnc.OpeVnc_Can) AS aCan, SUM(OpeVnc.OpeVnc_Imp) AS aImp FROM OpeVnc LEFT OUTER JOIN OpePos ON OpeVnc.OpeVnc_Pos = OpePos.OpePos_Cve GROUP BY OpeVnc.OpeVnc_Pos, OpeVnc.OpeVnc_Plu, OpeVnc.OpeVnc_Des, OpeVnc.OpeVnc_Com, OpePos.OpePos_Des ORDER BY aPos, aPlu
GO
CREATE VIEW vwVta AS SELECT OpeVta.OpeVta_Cve AS aCve, OpeVta.OpeVta_Pos AS aPos, OpePos.OpePos_Des AS aDpo, OpeVta.OpeVta_Plu AS aPlu, OpePlu.OpePlu_Nom AS aDpl, OpeVta.OpeVta_Loc AS aLoc, OpeLoc.OpeLoc_Des AS aDlo, OpeVta.OpeVta_Alm AS aAlm, OpeAlm.OpeAlm_Desc AS aDal, OpeVta.OpeVta_Can AS aCan, OpeVta.OpeVta_Imp AS aImp, OpeVta.OpeVta_Cto AS aCto, OpeVta.OpeVta_Dif AS aDif, OpeVta.OpeVta_Por AS aPor, OpeRec.OpeRec_Tip AS aTip, OpeTip.OpeTip_Des AS aDti, OpeIar.OpeIar_Sta AS aSta, OpeVta.OpeVta_Aju AS aAju, OpeVta.OpeVta_Iva AS aIva, OpeVta.OpeVta_Imp - OpeVta.OpeVta_Aju - OpeVta.OpeVta_Iva AS aNet, OpeVta.OpeVta_Imp - OpeVta.OpeVta_Aju AS aCob, OpeVta.OpeVta_CtoAju AS aCaj, OpeVta.OpeVta_Upc AS aUpc, OpeVta.OpeVta_AjuTot AS aAjuTot, OpeVta.OpeVta_NumSuc AS aNumSuc FROM OpeVta INNER JOIN OpePlu ON OpeVta.OpeVta_Plu = OpePlu.OpePlu_Plu INNER JOIN OpeAlm ON OpeVta.OpeVta_Alm = OpeAlm.OpeAlm_Clave INNER JOIN OpePos ON OpeVta.OpeVta_Pos = OpePos.OpePos_Cve INNER JOIN OpeLoc ON OpeVta.OpeVta_Loc = OpeLoc.OpeLoc_Cve INNER JOIN OpeRec ON OpeVta.OpeVta_Rec = OpeRec.OpeRec_Cve INNER JOIN OpeTip ON OpeRec.OpeRec_Tip = OpeTip.OpeTip_Cve INNER JOIN OpeIar ON OpeVta.OpeVta_Cve = OpeIar.OpeIar_Cve
GO
CREATE VIEW vwVtaLocAlmTip AS SELECT TOP (100) PERCENT vwVta.aLoc, vwVta.aDlo, vwVta.aAlm, vwVta.aDal, COUNT(DISTINCT vwVta.aPlu) AS aPlu, vwVta.aTip, vwVta.aDti, SUM(vwVta.aCan) AS aCan, SUM(vwVta.aImp) AS aImp, SUM(vwVta.aCto) AS aCto, SUM(vwVta.aDif) AS aDif, AVG(vwVta.aPor) AS aPor, OpeTip.OpeTip_Plu AS aMnu, 0.00 AS aPmn, SUM(vwVta.aAju) AS aAju, SUM(vwVta.aIva) AS aIva, SUM(vwVta.aNet) AS aNet, SUM(vwVta.aCob) AS aCob, SUM(vwVta.aCaj) AS aCaj, SUM(vwVta.aCto - vwVta.aCaj) AS aCti, vwVta.aUpc, SUM(vwVta.aAjuTot) AS aAjuTot FROM vwVta INNER JOIN OpeTip ON vwVta.aTip = OpeTip.OpeTip_Cve GROUP BY vwVta.aTip, vwVta.aDti, OpeTip.OpeTip_Plu, vwVta.aLoc, vwVta.aDlo, vwVta.aAlm, vwVta.aDal, vwVta.aUpc ORDER BY vwVta.aLoc, vwVta.aTip
GO
CREATE VIEW vwVtaAlmTip AS SELECT TOP (100) PERCENT vwVta.aLoc, vwVta.aAlm, vwVta.aDal, vwVta.aTip, vwVta.aDti, COUNT(DISTINCT vwVta.aPlu) AS aPlu, SUM(vwVta.aCan) AS aCan, SUM(vwVta.aImp) AS aImp, SUM(vwVta.aCto) AS aCto, SUM(vwVta.aDif) AS aDif, AVG(vwVta.aPor) AS aPor, OpeTip.OpeTip_Plu AS aMnu, 0.00 AS aPmn, SUM(vwVta.aAju) AS aAju, SUM(vwVta.aIva) AS aIva, SUM(vwVta.aNet) AS aNet, SUM(vwVta.aCob) AS aCob, SUM(vwVta.aCaj) AS aCaj, SUM(vwVta.aCto - vwVta.aCaj) AS aCti, SUM(vwVta.aAjuTot) AS aAjuTot, vwVta.aUpc FROM vwVta INNER JOIN OpeTip ON vwVta.aTip = OpeTip.OpeTip_Cve GROUP BY vwVta.aLoc, vwVta.aTip, vwVta.aDti, OpeTip.OpeTip_Plu, vwVta.aAlm, vwVta.aDal, vwVta.aUpc ORDER BY vwVta.aLoc, vwVta.aAlm, vwVta.aTip
GO
CREATE VIEW vwVtaLocTip AS SELECT TOP (100) PERCENT vwVta.aLoc, vwVta.aDlo, vwVta.aTip, vwVta.aDti, COUNT(DISTINCT vwVta.aPlu) AS aPlu, SUM(vwVta.aCan) AS aCan, SUM(vwVta.aImp) AS aImp, SUM(vwVta.aCto) AS aCto, SUM(vwVta.aDif) AS aDif, AVG(vwVta.aPor) AS aPor, OpeTip.OpeTip_Plu AS aMnu, 0.00 AS aPmn, SUM(vwVta.aAju) AS aAju, SUM(vwVta.aIva) AS aIva, SUM(vwVta.aNet) AS aNet, SUM(vwVta.aCob) AS aCob, SUM(vwVta.aCaj) AS aCaj, SUM(vwVta.aCto - vwVta.aCaj) AS aCti, SUM(vwVta.aAjuTot) AS aAjuTot, vwVta.aUpc FROM vwVta INNER JOIN OpeTip ON vwVta.aTip = OpeTip.OpeTip_Cve GROUP BY vwVta.aTip, vwVta.aDti, OpeTip.OpeTip_Plu, vwVta.aLoc, vwVta.aDlo, vwVta.aUpc ORDER BY vwVta.aLoc, vwVta.aTip
GO
CREATE VIEW vwVtaTip AS SELECT TOP (100) PERCENT vwVta.aTip, vwVta.aDti, COUNT(DISTINCT vwVta.aPlu) AS aPlu, SUM(vwVta.aCan) AS aCan, SUM(vwVta.aImp) AS aImp, SUM(vwVta.aCto) AS aCto, SUM(vwVta.aDif) AS aDif, VARP(0.00) AS aPor, OpeTip.OpeTip_Plu AS aMnu, 0.00 AS aPmn, SUM(vwVta.aAju) AS aAju, SUM(vwVta.aIva) AS aIva, SUM(vwVta.aNet) AS aNet, SUM(vwVta.aCob) AS aCob, SUM(vwVta.aCaj) AS aCaj, SUM(vwVta.aCto - vwVta.aCaj) AS aCti, SUM(vwVta.aAjuTot) AS aAjuTot, vwVta.aUpc FROM vwVta INNER JOIN OpeTip ON vwVta.aTip = OpeTip.OpeTip_Cve GROUP BY vwVta.aTip, vwVta.aDti, OpeTip.OpeTip_Plu, vwVta.aUpc ORDER BY vwVta.aTip, aPlu
GO
CREATE VIEW vwIar AS SELECT OpeIar.OpeIar_Cve AS aCve, OpeIar.OpeIar_Pos AS aPos, OpePos.OpePos_Des AS aDpo, OpeIar.OpeIar_Plu AS aPlu, OpePlu.OpePlu_Nom AS aDpl, OpeIar.OpeIar_Alm AS aAlm, OpeAlm.OpeAlm_Desc AS aDal, OpeIar.OpeIar_Sta AS aSta, OpeIar.OpeIar_NumSuc AS aNumSuc FROM OpeIar INNER JOIN OpePos ON OpeIar.OpeIar_Pos = OpePos.OpePos_Cve INNER JOIN OpeAlm ON OpeIar.OpeIar_Alm = OpeAlm.OpeAlm_Clave INNER JOIN OpePlu ON OpeIar.OpeIar_Plu = OpePlu.OpePlu_Plu
GO
CREATE VIEW vwAnv AS SELECT TOP (100) PERCENT OpeAnv.OpeAnv_Fec AS aFec, OpeAnv.OpeAnv_Loc AS aLoc, OpeLoc.OpeLoc_Des AS ADlo, OpeAnv.OpeAnv_Tip AS aTip, OpeTip.OpeTip_Des AS aDti, OpeAnv.OpeAnv_Alm AS aAlm, OpeAlm.OpeAlm_Desc AS aDal, OpeAnv.OpeAnv_Plu AS aPlu, OpeAnv.OpeAnv_Mnu AS aMnu, 0.00 AS aPmn, OpeAnv.OpeAnv_Can AS aCan, OpeAnv.OpeAnv_Net AS aNet, OpeAnv.OpeAnv_Iva AS aIva, OpeAnv.OpeAnv_Net + OpeAnv.OpeAnv_Iva AS aCob, OpeAnv.OpeAnv_Aju AS aAju, OpeAnv.OpeAnv_Net + OpeAnv.OpeAnv_Iva + OpeAnv.OpeAnv_Aju AS aImp, OpeAnv.OpeAnv_Cto AS aCto, OpeAnv.OpeAnv_Net - OpeAnv.OpeAnv_Cto AS aDif, 0.00 AS aPor, OpeAnv.OpeAnv_Vnc AS aVnc, OpeAnv.OpeAnv_Ivn AS aIvn, OpeAnv.OpeAnv_NumSuc AS aNumSuc FROM OpeAnv INNER JOIN OpeLoc ON OpeAnv.OpeAnv_Loc = OpeLoc.OpeLoc_Cve INNER JOIN OpeTip ON OpeAnv.OpeAnv_Tip = OpeTip.OpeTip_Cve INNER JOIN OpeAlm ON OpeAnv.OpeAnv_Alm = OpeAlm.OpeAlm_Clave ORDER BY aFec, aLoc, aTip
GO
CREATE VIEW vwVtaAlm AS SELECT aAlm, aDal, aPlu, aDpl, SUM(aCan) AS aCan, SUM(aImp) AS aImp, SUM(aCto) AS aCto, SUM(aDif) AS aDif, SUM(aPor) AS aPor, aTip, aDti, SUM(aAju) AS aAju, SUM(aIva) AS aIva, SUM(aNet) AS aNet, SUM(aCob) AS aCob, SUM(aCaj) AS aCaj, 0.0000 AS aCtoUni, 0.00 AS aDscNet FROM vwVta GROUP BY aPlu, aDpl, aAlm, aDal, aTip, aDti
GO
CREATE VIEW vwVtaLoc AS SELECT aLoc, aDlo, aAlm, aPlu, aDpl, SUM(aCan) AS aCan, SUM(aImp) AS aImp, SUM(aCto) AS aCto, SUM(aDif) AS aDif, SUM(aPor) AS aPor, aTip, aDti, SUM(aAju) AS aAju, SUM(aIva) AS aIva, SUM(aNet) AS aNet, SUM(aCob) AS aCob, SUM(aCaj) AS aCaj, 0.0000 AS aCtoUni, 0.00 AS aDscNet FROM vwVta GROUP BY aPlu, aDpl, aLoc, aDlo, aAlm, aTip, aDti
GO
CREATE VIEW vwVtaPlu AS SELECT aPlu, aDpl, SUM(aCan) AS aCan, SUM(aImp) AS aImp, SUM(aCto) AS aCto, SUM(aDif) AS aDif, SUM(aPor) AS aPor, aTip, aDti, SUM(aAju) AS aAju, SUM(aIva) AS aIva, SUM(aNet) AS aNet, SUM(aCob) AS aCob, SUM(aCaj) AS aCaj, 0.0000 AS aCtoUni, 0.00 AS aDscNet FROM vwVta GROUP BY aPlu, aDpl, aTip, aDti
GO
CREATE VIEW vwVtaPluAlto AS SELECT aPlu, aDpl, aTip, aDti, aUpc, SUM(aCan) AS aCan, SUM(aImp) AS aImp, SUM(aNet) AS aNet, SUM(aIva) AS aIva, SUM(aCob) AS aCob, SUM(aCto) AS aCto, SUM(aDif) AS aDif, 0.0000 AS aPor, 0.0000 AS aPre, 0.0000 AS aCre, 0.0000 AS aDre, 0.0000 AS aRea, 0.0000 AS aIde, 0.0000 AS aPer FROM vwVta GROUP BY aPlu, aDpl, aTip, aDti, aUpc
GO
CREATE VIEW vwPluDif AS SELECT aTip, aDti, COUNT(DISTINCT aPlu) AS aPlu FROM vwVta GROUP BY aTip, aDti
GO
CREATE VIEW vwPos AS SELECT OpePos_Cve AS aCve, OpePos_Des AS aDes FROM OpePos
GO
CREATE VIEW vwTipos AS SELECT OpeTip_Cve AS aCve, OpeTip_Des AS aDes, OpeTip_Plu AS aPlu, OpeTip_Cta AS aCta, OpeTip_Nom AS aNom, OpeTip_Cta AS aCtaCnt FROM OpeTip
GO
CREATE VIEW vwRec AS SELECT OpeRec_Cve AS aCve, OpeRec_Des AS aDes, OpeRec_Uni AS aUni, OpeRec_Tip AS aTip FROM OpeRec
GO
CREATE VIEW vwPlu AS SELECT OpePlu_Plu AS aCve, OpePlu_Plu AS aPlu, OpePlu_Nom AS aNom, OpePlu_Nco AS aNoc, OpePlu_Pr1 AS aPr1, OpePlu_Pr2 AS aPr2, OpePlu_Pr3 AS aPr3, OpePlu_Tip AS aTip, LEN(OpePlu_Plu) AS aLen, LEFT(OpePlu_Plu, 1) AS aSup, LEFT(OpePlu_Plu, 2) AS aCat, LEFT(OpePlu_Plu, 3) AS aSub, '0' AS aMo1, '0' AS aMo2 FROM OpePlu
GO
CREATE VIEW vwCdx AS SELECT OpeCdx_Cve AS aCve, OpeCdx_Ins AS aIns, OpeIns_Des AS aDes, OpeCdx_Vol AS aVol, OpeCdx_Pde AS aPde, OpeIns_Uco AS aUco, OpeIns_Pan AS aPan FROM OpeCdx LEFT OUTER JOIN OpeIns ON OpeCdx_Ins = OpeIns_Cve
GO
CREATE VIEW vwAju AS SELECT OpeAju_Plu AS aPlu, OpeAju_Nom AS aDpl, OpeAju_Can AS aCan, OpeAju_Imp AS aImp FROM OpeAju
GO
CREATE VIEW vwCyd AS SELECT OpeCyd_Plu AS aPlu, OpeCyd_Des AS aDes, OpeCyd_Imp AS aImp, OpeCyd_Ptr AS aPtr, OpeCyd_Loc AS aLoc FROM OpeCyd
GO
CREATE VIEW vwCydAB AS SELECT OpeCyd_Plu AS aPlu, OpeCyd_Des AS aDes, OpeCyd_Imp AS aImp, OpeCyd_Ptr AS aPtr, OpeCyd_VtaA AS aVtaA, OpeCyd_CtoA AS aCtoA, OpeCyd_PorA AS aPorA, OpeCyd_VtaB AS aVtaB, OpeCyd_CtoB AS aCtoB, OpeCyd_PorB AS aPorB, OpeCyd_Loc AS aLoc FROM OpeCyd
GO
CREATE VIEW vwCydAB3 AS SELECT TOP (100) PERCENT aPlu, aDes, SUM(aImp) AS aImp, SUM(aVtaA) AS aVtaA, SUM(aCtoA) AS aCtoA, 0.0000 AS aPorA, SUM(aVtaB) AS aVtaB, SUM(aCtoB) AS aCtoB, 0.0000 AS aPorB, 0.0000 AS aVtaAB, 0.0000 AS aCtoAB, 0.0000 AS aPorAB FROM vwCydAB GROUP BY aPlu, aDes ORDER BY aPlu
GO
CREATE VIEW vwCydAB2 AS SELECT TOP (100) PERCENT aLoc, aPlu, aDes, SUM(aImp) AS aImp, SUM(aVtaA) AS aVtaA, SUM(aCtoA) AS aCtoA, 0.0000 AS aPorA, SUM(aVtaB) AS aVtaB, SUM(aCtoB) AS aCtoB, 0.0000 AS aPorB, 0.0000 AS aVtaAB, 0.0000 AS aCtoAB, 0.0000 AS aPorAB FROM vwCydAB GROUP BY aLoc, aPlu, aDes ORDER BY aPlu
GO
CREATE VIEW vwJus AS SELECT OpeJus_Cve AS aCve, OpeCli_Nom AS aNom, OpeCli_Nom AS aDes, OpeJus_Tip AS aTip FROM OpeJus LEFT OUTER JOIN OpeCli ON OpeJus_Cve = OpeCli_Cve
GO
CREATE VIEW vwCua AS SELECT OpeCua_Cve AS aCve, OpeCua_Pos AS aPos, OpeCua_Ins AS aIns, OpeIns_Des AS aDin, OpeIns_Tip AS aTip, OpeCua_Loc AS aLoc, OpeCua_Alm AS aAlm, OpeAlm_Desc AS aDal, OpeCua_Can AS aCan, OpeIns_Uan AS aUni, OpeCua_Imp AS aImp, OpeIns_Fco AS aFco, OpeIns_Uco AS aUco FROM OpeCua LEFT OUTER JOIN OpeIns ON OpeCua_Ins = OpeIns_Cve LEFT OUTER JOIN OpeAlm ON OpeCua_Alm = OpeAlm_Clave
GO
CREATE VIEW vwCuaInsAlm AS SELECT aAlm, aDal, aIns, aDin, aUni, aTip, aFco, aUco, SUM(aCan) AS aCan, SUM(aImp) AS aImp FROM vwCua GROUP BY aAlm, aDal, aIns, aDin, aUni, aTip, aFco, aUco
GO
CREATE VIEW vwCuaInsIns AS SELECT aIns, aDin, aUni, aTip, SUM(aCan) AS aCan, SUM(aImp) AS aImp FROM vwCua GROUP BY aIns, aDin, aUni, aTip
GO
CREATE VIEW vwCuaInsLoc AS SELECT aLoc, aAlm, aIns, aDin, aUni, aTip, SUM(aCan) AS aCan, SUM(aImp) AS aImp FROM vwCua GROUP BY aLoc, aAlm, aIns, aDin, aUni, aTip
GO
CREATE VIEW vwCuaInsPos AS SELECT aPos, aLoc, aAlm, aIns, aDin, aUni, aTip, SUM(aCan) AS aCan, SUM(aImp) AS aImp FROM vwCua GROUP BY aPos, aLoc, aAlm, aIns, aDin, aUni, aTip
GO
CREATE VIEW vwRot AS SELECT OpeRot_Fec AS aFec, OpeRot_Tip AS aTip, OpeRot_Plu AS aPlu, OpeRot_Mnu AS aMnu, OpeRot_Por AS aPor, OpeRot_Per AS aPer FROM OpeRot
GO
CREATE VIEW vwRotTot AS SELECT OpeRot_Fec AS aFec, SUM(OpeRot_Plu) AS aPlu, SUM(OpeRot_Mnu) AS aMnu, SUM(OpeRot_Per) AS aPer, 0.00 AS aPpe, 0.00 AS aCov, 0.00 AS aPre, 0.00 AS aCop, 0.00 AS aPop, 0.00 AS aCme, 0.00 AS aPme, 0.00 AS aPju, 0.00 AS aPfu, 0.00 AS aFug FROM OpeRot GROUP BY OpeRot_Fec
GO
CREATE VIEW vwRotTotTip AS SELECT OpeRot_Fec AS aFec, OpeRot_Tip AS aTip, SUM(OpeRot_Plu) AS aPlu, SUM(OpeRot_Mnu) AS aMnu, SUM(OpeRot_Per) AS aPer, 0.00 AS aPpe, 0.00 AS aCov, 0.00 AS aPre, 0.00 AS aCop, 0.00 AS aPop, 0.00 AS aCme, 0.00 AS aPme, 0.00 AS aPju, 0.00 AS aPfu, 0.00 AS aFug FROM OpeRot GROUP BY OpeRot_Fec, OpeRot_Tip
GO
CREATE VIEW vwAnvTot AS SELECT vwAnv.aFec, vwRotTot.aPlu, vwRotTot.aMnu, SUM(vwAnv.aPmn) AS aPmn, SUM(vwAnv.aCan) AS aCan, SUM(vwAnv.aNet) AS aNet, MAX(vwAnv.aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(vwAnv.aAju) AS aAju, SUM(vwAnv.aImp) AS aImp, SUM(vwAnv.aCto) AS aCto, SUM(vwAnv.aDif) AS aDif, SUM(vwAnv.aPor) AS aPor, MAX(vwAnv.aIvn) AS aIvn, SUM(vwAnv.aIva) AS aIva, SUM(vwAnv.aCob) AS aCob, vwRotTot.aPer, 0.00 AS aPpe, vwAnv.aNumSuc FROM vwAnv INNER JOIN vwRotTot ON vwAnv.aFec = vwRotTot.aFec GROUP BY vwAnv.aFec, vwRotTot.aPlu, vwRotTot.aMnu, vwRotTot.aPer, vwAnv.aNumSuc
GO
CREATE VIEW vwAnvLoc AS SELECT aFec, aLoc, ADlo, SUM(DISTINCT aPlu) AS aPlu, SUM(DISTINCT aMnu) AS aMnu, SUM(aPmn) AS aPmn, SUM(aCan) AS aCan, SUM(aNet) AS aNet, MAX(aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(aAju) AS aAju, SUM(aImp) AS aImp, SUM(aCto) AS aCto, SUM(aDif) AS aDif, SUM(aPor) AS aPor, MAX(aIvn) AS aIvn, SUM(aIva) AS aIva, SUM(aCob) AS aCob, aNumSuc FROM vwAnv GROUP BY aFec, aLoc, ADlo, aNumSuc
GO
CREATE VIEW vwAnvAlm AS SELECT aFec, aAlm, aDal, SUM(DISTINCT aPlu) AS aPlu, SUM(DISTINCT aMnu) AS aMnu, SUM(aPmn) AS aPmn, SUM(aCan) AS aCan, SUM(aNet) AS aNet, MAX(aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(aAju) AS aAju, SUM(aImp) AS aImp, SUM(aCto) AS aCto, SUM(aDif) AS aDif, SUM(aPor) AS aPor, MAX(aIvn) AS aIvn, SUM(aIva) AS aIva, SUM(aCob) AS aCob, aNumSuc FROM vwAnv GROUP BY aFec, aAlm, aDal, aNumSuc
GO
CREATE VIEW vwAnvTip AS SELECT vwAnv.aFec, vwAnv.aTip, vwAnv.aDti, vwRot.aPlu, vwRot.aMnu, SUM(vwAnv.aPmn) AS aPmn, SUM(vwAnv.aCan) AS aCan, SUM(vwAnv.aNet) AS aNet, MAX(vwAnv.aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(vwAnv.aAju) AS aAju, SUM(vwAnv.aImp) AS aImp, SUM(vwAnv.aCto) AS aCto, SUM(vwAnv.aDif) AS aDif, SUM(vwAnv.aPor) AS aPor, MAX(vwAnv.aIvn) AS aIvn, SUM(vwAnv.aIva) AS aIva, SUM(vwAnv.aCob) AS aCob, SUM(DISTINCT vwRot.aPer) AS aPer, 0.00 AS aPpe, vwAnv.aNumSuc FROM vwAnv INNER JOIN vwRot ON vwAnv.aFec = vwRot.aFec AND vwAnv.aTip = vwRot.aTip GROUP BY vwAnv.aFec, vwAnv.aTip, vwAnv.aDti, vwRot.aPlu, vwRot.aMnu, vwAnv.aNumSuc
GO
CREATE VIEW vwAnvAnuTot AS SELECT MONTH(vwAnv.aFec) AS aMes, Rot.aPlu AS aPlu, SUM(DISTINCT vwAnv.aMnu) AS aMnu, SUM(vwAnv.aPmn) AS aPmn, SUM(vwAnv.aCan) AS aCan, SUM(vwAnv.aNet) AS aNet, MAX(vwAnv.aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(vwAnv.aAju) AS aAju, SUM(vwAnv.aImp) AS aImp, SUM(vwAnv.aCto) AS aCto, SUM(vwAnv.aDif) AS aDif, SUM(vwAnv.aPor) AS aPor, MAX(vwAnv.aIvn) AS aIvn, SUM(vwAnv.aIva) AS aIva, SUM(vwAnv.aCob) AS aCob, Rot.aPer AS aPer, vwRotTot.aPpe, vwRotTot.aCov, vwRotTot.aPre, vwRotTot.aCop, vwRotTot.aPop, vwRotTot.aCme, vwRotTot.aPme, vwRotTot.aPju, vwRotTot.aPfu, vwRotTot.aFug, COUNT(DISTINCT vwAnv.aFec) AS aDia, vwAnv.aNumSuc FROM vwAnv INNER JOIN vwRotTot ON vwAnv.aFec = vwRotTot.aFec INNER JOIN (SELECT MONTH(vwRotTot.aFec) AS aMes, Dia.aNumSuc, SUM(vwRotTot.aPlu) AS aPlu, SUM(vwRotTot.aPer) AS aPer FROM vwRotTot INNER JOIN (SELECT DISTINCT aFec, aNumSuc FROM vwAnv) AS Dia ON vwRotTot.aFec = Dia.aFec GROUP BY MONTH(vwRotTot.aFec), Dia.aNumSuc) AS Rot ON MONTH(vwAnv.aFec) = Rot.aMes AND vwAnv.aNumSuc = Rot.aNumSuc GROUP BY MONTH(vwAnv.aFec), Rot.aPlu, Rot.aPer, vwRotTot.aCov, vwRotTot.aPre, vwRotTot.aCop, vwRotTot.aPpe, vwRotTot.aCme, vwRotTot.aPme, vwRotTot.aPju, vwRotTot.aPfu, vwRotTot.aFug, vwRotTot.aPop, vwAnv.aNumSuc
GO
CREATE VIEW vwAnvAnuTot2 AS SELECT MONTH(vwAnv.aFec) AS aMes, Rot.aPlu AS aPlu, SUM(DISTINCT vwAnv.aMnu) AS aMnu, SUM(vwAnv.aPmn) AS aPmn, SUM(vwAnv.aCan) AS aCan, SUM(vwAnv.aNet) AS aNet, MAX(vwAnv.aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(vwAnv.aAju) AS aAju, SUM(vwAnv.aImp) AS aImp, SUM(vwAnv.aCto) AS aCto, SUM(vwAnv.aDif) AS aDif, SUM(vwAnv.aPor) AS aPor, MAX(vwAnv.aIvn) AS aIvn, SUM(vwAnv.aIva) AS aIva, SUM(vwAnv.aCob) AS aCob, Rot.aPer AS aPer, vwRotTot.aPpe, vwRotTot.aCov, vwRotTot.aPre, vwRotTot.aCop, vwRotTot.aPop, vwRotTot.aCme, vwRotTot.aPme, vwRotTot.aPju, vwRotTot.aPfu, vwRotTot.aFug, COUNT(DISTINCT vwAnv.aFec) AS aDia, vwAnv.aNumSuc FROM vwAnv INNER JOIN vwRotTot ON vwAnv.aFec = vwRotTot.aFec INNER JOIN (SELECT MONTH(vwRotTot.aFec) AS aMes, Dia.aNumSuc, SUM(vwRotTot.aPlu) AS aPlu, SUM(vwRotTot.aPer) AS aPer FROM vwRotTot INNER JOIN (SELECT DISTINCT aFec, aNumSuc FROM vwAnv) AS Dia ON vwRotTot.aFec = Dia.aFec GROUP BY MONTH(vwRotTot.aFec), Dia.aNumSuc) AS Rot ON MONTH(vwAnv.aFec) = Rot.aMes AND vwAnv.aNumSuc = Rot.aNumSuc GROUP BY MONTH(vwAnv.aFec), Rot.aPlu, Rot.aPer, vwRotTot.aCov, vwRotTot.aPre, vwRotTot.aCop, vwRotTot.aPpe, vwRotTot.aCme, vwRotTot.aPme, vwRotTot.aPju, vwRotTot.aPfu, vwRotTot.aFug, vwRotTot.aPop, vwAnv.aNumSuc
GO
CREATE VIEW vwAnvAnuLoc AS SELECT MONTH(aFec) AS aMes, aLoc, ADlo, SUM(DISTINCT aPlu) AS aPlu, SUM(DISTINCT aMnu) AS aMnu, SUM(aPmn) AS aPmn, SUM(aCan) AS aCan, SUM(aNet) AS aNet, MAX(aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(aAju) AS aAju, SUM(aImp) AS aImp, SUM(aCto) AS aCto, SUM(aDif) AS aDif, SUM(aPor) AS aPor, MAX(aIvn) AS aIvn, SUM(aIva) AS aIva, SUM(aCob) AS aCob, aNumSuc FROM vwAnv GROUP BY MONTH(aFec), aLoc, ADlo, aNumSuc
GO
CREATE VIEW vwAnvAnuAlm AS SELECT MONTH(aFec) AS aMes, aAlm, aDal, SUM(DISTINCT aPlu) AS aPlu, SUM(DISTINCT aMnu) AS aMnu, SUM(aPmn) AS aPmn, SUM(aCan) AS aCan, SUM(aNet) AS aNet, MAX(aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(aAju) AS aAju, SUM(aImp) AS aImp, SUM(aCto) AS aCto, SUM(aDif) AS aDif, SUM(aPor) AS aPor, MAX(aIvn) AS aIvn, SUM(aIva) AS aIva, SUM(aCob) AS aCob, aNumSuc FROM vwAnv GROUP BY MONTH(aFec), aAlm, aDal, aNumSuc
GO
CREATE VIEW vwAnvAnuTip AS SELECT MONTH(vwAnv.aFec) AS aMes, vwAnv.aTip, vwAnv.aDti, AVG(vwRotTotTip.aPlu) AS aPlu, SUM(DISTINCT vwAnv.aMnu) AS aMnu, SUM(vwAnv.aPmn) AS aPmn, SUM(vwAnv.aCan) AS aCan, SUM(vwAnv.aNet) AS aNet, MAX(vwAnv.aVnc) AS aVnc, SUM(0.00) AS aNe2, SUM(0.00) AS aIvt, SUM(0.00) AS aCot, SUM(0.00) AS aBru, SUM(vwAnv.aAju) AS aAju, SUM(vwAnv.aImp) AS aImp, SUM(vwAnv.aCto) AS aCto, SUM(vwAnv.aDif) AS aDif, SUM(vwAnv.aPor) AS aPor, MAX(vwAnv.aIvn) AS aIvn, SUM(vwAnv.aIva) AS aIva, SUM(vwAnv.aCob) AS aCob, SUM(DISTINCT vwRotTotTip.aPer) AS aPer, vwRotTotTip.aPpe, vwRotTotTip.aCov, vwRotTotTip.aPre, vwRotTotTip.aCop, vwRotTotTip.aPop, vwRotTotTip.aCme, vwRotTotTip.aPme, vwRotTotTip.aPju, vwRotTotTip.aPfu, vwRotTotTip.aFug, COUNT(DISTINCT vwAnv.aFec) AS aDia, vwAnv.aNumSuc FROM vwAnv INNER JOIN vwRotTotTip ON vwAnv.aFec = vwRotTotTip.aFec AND vwAnv.aTip = vwRotTotTip.aTip GROUP BY MONTH(vwAnv.aFec), vwAnv.aTip, vwAnv.aDti, vwRotTotTip.aPpe, vwRotTotTip.aPre, vwRotTotTip.aCop, vwRotTotTip.aPop, vwRotTotTip.aCme, vwRotTotTip.aPme, vwRotTotTip.aPju, vwRotTotTip.aPfu, vwRotTotTip.aFug, vwRotTotTip.aCov, vwAnv.aNumSuc
GO
CREATE VIEW vwDoc AS SELECT OpeDoc.OpeDoc_Cve AS aCve, OpeDoc.OpeDoc_Tip AS aTip, OpeDoc.OpeDoc_Fec AS aFec, OpeDoc.OpeDoc_Pol AS aPol, OpeDoc.OpeDoc_NumSuc AS aNumSuc FROM OpeDoc INNER JOIN OpeAlm ON OpeDoc.OpeDoc_Alo = OpeAlm.OpeAlm_Clave
GO
CREATE VIEW vwMov AS SELECT OpeMov.OpeMov_Cve AS aCve, OpeMov.OpeMov_Ins AS aIns, OpeIns.OpeIns_Des AS aDes, OpeMov.OpeMov_Can AS aCan, OpeIns.OpeIns_Uco AS aUco, OpeMov.OpeMov_Uni AS aUni, OpeMov.OpeMov_Cto AS aCto, OpeMov.OpeMov_Can * OpeMov.OpeMov_Uni AS aExt, OpeMov.OpeMov_Can * OpeMov.OpeMov_Cto AS aExc, OpeIns.OpeIns_Iva AS aTiv, OpeDoc.OpeDoc_Num AS aNum, OpeDoc.OpeDoc_Tip AS aTip, OpeDoc.OpeDoc_Alo AS aAlo, OpeDoc.OpeDoc_Ald AS aAld, OpeMov.OpeMov_Iva AS aIva, MONTH(OpeDoc.OpeDoc_Fec) AS aMes, OpeIns.OpeIns_Tip AS aTii FROM OpeMov LEFT OUTER JOIN OpeDoc ON OpeMov.OpeMov_Cve = OpeDoc.OpeDoc_Cve LEFT OUTER JOIN OpeIns ON OpeMov.OpeMov_Ins = OpeIns.OpeIns_Cve
GO
CREATE VIEW vwCompras AS SELECT aTip, aMes, aTii, SUM(aExc) AS aImp FROM vwMov GROUP BY aTip, aMes, aTii
GO
CREATE VIEW vwComAnuMes AS SELECT aMes, aTip, SUM(aExc) AS aImp FROM vwMov WHERE aTip = 'C' GROUP BY aMes, aTip
GO
CREATE VIEW vwCtoIfiMes AS SELECT SUM(OpeIfi_00 * OpeCif_00) AS Ini, SUM(OpeIfi_01 * OpeCif_01) AS Ene, SUM(OpeIfi_02 * OpeCif_02) AS Feb, SUM(OpeIfi_03 * OpeCif_03) AS Mar, SUM(OpeIfi_04 * OpeCif_04) AS Abr, SUM(OpeIfi_05 * OpeCif_05) AS May, SUM(OpeIfi_06 * OpeCif_06) AS Jun, SUM(OpeIfi_07 * OpeCif_07) AS Jul, SUM(OpeIfi_08 * OpeCif_08) AS Ago, SUM(OpeIfi_09 * OpeCif_09) AS Sep, SUM(OpeIfi_10 * OpeCif_10) AS Oct, SUM(OpeIfi_11 * OpeCif_11) AS Nov, SUM(OpeIfi_12 * OpeCif_12) AS Dic FROM OpeIfi INNER JOIN OpeCif ON OpeIfi_Cve = OpeCif_Cve
GO
CREATE VIEW vwCtoIfiMesTip AS SELECT OpeIns_Tip AS aTip, SUM(OpeIfi_00 * OpeCif_00) AS Ini, SUM(OpeIfi_01 * OpeCif_01) AS Ene, SUM(OpeIfi_02 * OpeCif_02) AS Feb, SUM(OpeIfi_03 * OpeCif_03) AS Mar, SUM(OpeIfi_04 * OpeCif_04) AS Abr, SUM(OpeIfi_05 * OpeCif_05) AS May, SUM(OpeIfi_06 * OpeCif_06) AS Jun, SUM(OpeIfi_07 * OpeCif_07) AS Jul, SUM(OpeIfi_08 * OpeCif_08) AS Ago, SUM(OpeIfi_09 * OpeCif_09) AS Sep, SUM(OpeIfi_10 * OpeCif_10) AS Oct, SUM(OpeIfi_11 * OpeCif_11) AS Nov, SUM(OpeIfi_12 * OpeCif_12) AS Dic FROM OpeIfi INNER JOIN OpeCif ON OpeIfi_Cve = OpeCif_Cve INNER JOIN OpeIns ON OpeIfi_Ins = OpeIns_Cve GROUP BY OpeIns_Tip
GO
INSERT INTO OpeTip (OpeTip_Cve, OpeTip_Des) VALUES ('0', 'Alimentos'), ('1', 'Bebidas'), ('2', 'Cover'), ('3', 'Tienda'), ('4', 'Otros')
GO
INSERT INTO OpeVersion (OpeVersion_Vector) VALUES ('1111111111111111111111111111111111000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000')
GO
INSERT INTO OpePrm (OpePrm_Cve, OpePrm_Iva, OpePrm_Ivi, OpePrm_Per, OpePrm_VecCom, OpePrm_VecFac, OpePrm_VecSup, OpePrm_VecRep, OpePrm_VecSelFac, OpePrm_VecSelCom, OpePrm_Iva0, OpePrm_Iva1, OpePrm_Iva2, OpePrm_Iva3, OpePrm_Suc) VALUES ('0001', 16, '0', '01', '0000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000', '0000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000', '00000000', '0000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000', '0000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000', '0000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000', 16, 11, 0, 0, '000')
GO
CREATE VIEW vwSuc AS SELECT OpeSuc_Cve AS aCve, OpeSuc_Nom AS aNom FROM OpeSuc
GO
CREATE PROCEDURE sp_Folio01Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(OpeDoc_Fac AS int)), 0) + 1 FROM OpeDoc WHERE OpeDoc_Tip = @Tip AND MONTH(OpeDoc_Fec) = 1
GO
CREATE PROCEDURE sp_Folio02Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(OpeDoc_Fac AS int)), 0) + 1 FROM OpeDoc WHERE OpeDoc_Tip = @Tip AND MONTH(OpeDoc_Fec) = 2
GO
CREATE PROCEDURE sp_Folio03Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(OpeDoc_Fac AS int)), 0) + 1 FROM OpeDoc WHERE OpeDoc_Tip = @Tip AND MONTH(OpeDoc_Fec) = 3
GO
CREATE PROCEDURE sp_Folio04Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(OpeDoc_Fac AS int)), 0) + 1 FROM OpeDoc WHERE OpeDoc_Tip = @Tip AND MONTH(OpeDoc_Fec) = 4
GO
CREATE PROCEDURE sp_Folio05Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(OpeDoc_Fac AS int)), 0) + 1 FROM OpeDoc WHERE OpeDoc_Tip = @Tip AND MONTH(OpeDoc_Fec) = 5
GO
CREATE PROCEDURE sp_Folio06Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(OpeDoc_Fac AS int)), 0) + 1 FROM OpeDoc WHERE OpeDoc_Tip = @Tip AND MONTH(OpeDoc_Fec) = 6
GO
CREATE PROCEDURE sp_Folio07Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(OpeDoc_Fac AS int)), 0) + 1 FROM OpeDoc WHERE OpeDoc_Tip = @Tip AND MONTH(OpeDoc_Fec) = 7
GO
CREATE PROCEDURE sp_Folio08Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(OpeDoc_Fac AS int)), 0) + 1 FROM OpeDoc WHERE OpeDoc_Tip = @Tip AND MONTH(OpeDoc_Fec) = 8
GO
CREATE PROCEDURE sp_Folio09Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(OpeDoc_Fac AS int)), 0) + 1 FROM OpeDoc WHERE OpeDoc_Tip = @Tip AND MONTH(OpeDoc_Fec) = 9
GO
CREATE PROCEDURE sp_Folio10Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(OpeDoc_Fac AS int)), 0) + 1 FROM OpeDoc WHERE OpeDoc_Tip = @Tip AND MONTH(OpeDoc_Fec) = 10
GO
CREATE PROCEDURE sp_Folio11Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(OpeDoc_Fac AS int)), 0) + 1 FROM OpeDoc WHERE OpeDoc_Tip = @Tip AND MONTH(OpeDoc_Fec) = 11
GO
CREATE PROCEDURE sp_Folio12Cnt @Tip varchar(2) AS SELECT COALESCE(MAX(CAST(OpeDoc_Fac AS int)), 0) + 1 FROM OpeDoc WHERE OpeDoc_Tip = @Tip AND MONTH(OpeDoc_Fec) = 12
GO
