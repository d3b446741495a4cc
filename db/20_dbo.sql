-- Database "dbo": the routines the SQL calls as dbo.NAME (MariaDB reads dbo.f() as function f of
-- the database dbo). Each one hands over to the routine of the same name in the database payment
-- (db/10_payment.sql), which reads the payment tables.
CREATE DATABASE IF NOT EXISTS dbo;
USE dbo;

DROP FUNCTION IF EXISTS RunApLevelII;
CREATE FUNCTION RunApLevelII(p_iIdTask BIGINT) RETURNS INT READS SQL DATA
  RETURN payment.RunApLevelII(p_iIdTask);

DROP FUNCTION IF EXISTS RunRpObjectif;
CREATE FUNCTION RunRpObjectif(p_iIdObj BIGINT) RETURNS INT READS SQL DATA
  RETURN payment.RunRpObjectif(p_iIdObj);

DROP FUNCTION IF EXISTS setTabEnv;
CREATE FUNCTION setTabEnv(p_iTypeTrans INT, p_strWhere TEXT, p_iReq INT, p_strEntity VARCHAR(35), p_strOpt VARCHAR(255)) RETURNS TEXT DETERMINISTIC
  RETURN payment.setTabEnv(p_iTypeTrans, p_strWhere, p_iReq, p_strEntity, p_strOpt);

DROP FUNCTION IF EXISTS GroupPrelevByRank;
CREATE FUNCTION GroupPrelevByRank(p_lngIdTrsVir BIGINT) RETURNS INT READS SQL DATA
  RETURN payment.GroupPrelevByRank(p_lngIdTrsVir);

DROP FUNCTION IF EXISTS GroupPrelevByRankOnVirTmp;
CREATE FUNCTION GroupPrelevByRankOnVirTmp(p_lngIdTrsVir BIGINT) RETURNS INT READS SQL DATA
  RETURN payment.GroupPrelevByRankOnVirTmp(p_lngIdTrsVir);

DROP FUNCTION IF EXISTS IsVuNameValVir;
CREATE FUNCTION IsVuNameValVir(p_iTypeTrans INT, p_lngIdTrsVir BIGINT, p_strVuName VARCHAR(35)) RETURNS INT READS SQL DATA
  RETURN payment.IsVuNameValVir(p_iTypeTrans, p_lngIdTrsVir, p_strVuName);

DROP FUNCTION IF EXISTS getBenefData;
CREATE FUNCTION getBenefData(p_strName VARCHAR(100), p_strVpName VARCHAR(35), p_iField INT, p_iTiersOcc INT, p_lngIdTrsVir BIGINT) RETURNS VARCHAR(255) READS SQL DATA
  RETURN payment.getBenefData(p_strName, p_strVpName, p_iField, p_iTiersOcc, p_lngIdTrsVir);

DROP FUNCTION IF EXISTS CALCULCLEIBAN;
CREATE FUNCTION CALCULCLEIBAN(p_strCountry VARCHAR(10), p_strRib VARCHAR(100)) RETURNS VARCHAR(2) DETERMINISTIC
  RETURN payment.CALCULCLEIBAN(p_strCountry, p_strRib);

DROP FUNCTION IF EXISTS GetFirstEcheance;
CREATE FUNCTION GetFirstEcheance(p_dtStart DATETIME, p_iInterval INT, p_dtOp DATETIME, p_iType INT) RETURNS DATETIME DETERMINISTIC
  RETURN payment.GetFirstEcheance(p_dtStart, p_iInterval, p_dtOp, p_iType);

DROP FUNCTION IF EXISTS GetLastEcheance;
CREATE FUNCTION GetLastEcheance(p_dtFirst DATETIME, p_iInterval INT, p_dtEnd DATETIME, p_iType INT) RETURNS DATETIME DETERMINISTIC
  RETURN payment.GetLastEcheance(p_dtFirst, p_iInterval, p_dtEnd, p_iType);
