-- Tables and sequences that SalesCsvImportForm and its classes read and write.
CREATE TABLE SYSTM  (KAISYA integer PRIMARY KEY, NM varchar(40) DEFAULT '', HASU integer DEFAULT 0, URDENGYO integer DEFAULT 0);
CREATE TABLE TENPO  (KAISYA integer, CD integer, NM varchar(40) DEFAULT '', PRIMARY KEY (KAISYA, CD));
CREATE TABLE BUMON  (KAISYA integer, CD integer, NM varchar(40) DEFAULT '', SIRTAX integer DEFAULT 0, TAXNO integer DEFAULT 1, PRIMARY KEY (KAISYA, CD));
CREATE TABLE TANTO  (KAISYA integer, CD bigint, NM varchar(40) DEFAULT '', TLEVEL integer DEFAULT 0, PASSWORD integer DEFAULT 0, PRIMARY KEY (KAISYA, CD));
CREATE TABLE SIIRE  (KAISYA integer, CD integer, NM varchar(40) DEFAULT '', PRIMARY KEY (KAISYA, CD));
CREATE TABLE MAKER  (KAISYA integer, CD integer, NM varchar(40) DEFAULT '', PRIMARY KEY (KAISYA, CD));
CREATE TABLE CLASS  (KAISYA integer, CD integer, NM varchar(40) DEFAULT '', PRIMARY KEY (KAISYA, CD));
CREATE TABLE HINBAN (KAISYA integer, MAKER integer, HINBAN varchar(20), NM varchar(40) DEFAULT '', PRIMARY KEY (KAISYA, MAKER, HINBAN));
CREATE TABLE SNAME  (KAISYA integer, MAIN integer, SUB integer, NM varchar(40) DEFAULT '', VALUE1 numeric(15,3) DEFAULT 0, PRIMARY KEY (KAISYA, MAIN, SUB));
CREATE TABLE TAXMF  (KAISYA integer, CD integer, ZDATE integer DEFAULT 0, RITU1 numeric(5,2) DEFAULT 0, RITU2 numeric(5,2) DEFAULT 0, PRIMARY KEY (KAISYA, CD));
CREATE TABLE REGMF  (KAISYA integer, TENPO integer, REGNO integer, NM varchar(40) DEFAULT '', PRIMARY KEY (KAISYA, TENPO, REGNO));
CREATE TABLE KMF    (KAISYA integer, CD bigint, CCD bigint DEFAULT 0, NM varchar(40) DEFAULT '', PRIMARY KEY (KAISYA, CD));
CREATE TABLE MIXMT  (KAISYA integer, TENPO integer, CD integer, NM varchar(40) DEFAULT '', PRIMARY KEY (KAISYA, TENPO, CD));
CREATE TABLE EOSCD  (KAISYA integer, TENPO integer, SIIRE integer, EOSCD integer, JAN bigint DEFAULT 0, PRIMARY KEY (KAISYA, TENPO, SIIRE, EOSCD));
CREATE TABLE SYOHN  (KAISYA integer, TENPO integer, CD bigint, NM varchar(40) DEFAULT '', BUMON integer DEFAULT 0, MAKER integer DEFAULT 0,
                     SIIRE integer DEFAULT 0, DKIN numeric(11,2) DEFAULT 0, DKINS numeric(11,2) DEFAULT 0, SETKUB numeric(1) DEFAULT 0,
                     DELDATE integer DEFAULT 0, PRIMARY KEY (KAISYA, TENPO, CD));
CREATE TABLE SETMF  (KAISYA integer, TENPO integer, CD bigint, GYO bigint, JAN bigint DEFAULT 0, KOSU integer DEFAULT 0,
                     UKIN numeric(11,2) DEFAULT 0, UKINS numeric(11,2) DEFAULT 0, DKIN numeric(11,2) DEFAULT 0, DKINS numeric(11,2) DEFAULT 0,
                     PRIMARY KEY (KAISYA, TENPO, CD, GYO));

-- Sales lines (URTZM) and slip rows (URTZT); URPRM and URPRT keep their history.
CREATE TABLE URTZM (
  PRSEQ integer, PRMODE integer, PRTYPE integer, KAISYA integer, S_DATE integer, TENPO integer, REGNO integer, KUBN integer,
  MKUBN integer, KYAKU bigint, CCD bigint, DDATE integer, DENP integer, GYO integer, BGYO integer, TANTO bigint,
  SIIRE integer, MAKER integer, BUMON integer, KYKSU integer, JAN bigint, MIX integer, ITAK integer, TOKUBAI integer,
  TAXKUBN integer, KOSU numeric(13,3), DKIN numeric(13,2), DKINS numeric(13,2), UKIN numeric(13,2), UKINS numeric(13,2),
  URKIN numeric(13,2), URKINS numeric(13,2), DKEI numeric(15,2), DKEIS numeric(15,2), UKEI numeric(15,2), UKEIS numeric(15,2),
  URKEI numeric(15,2), URKEIS numeric(15,2), NKUBN integer, NEBK numeric(15,2), NEBKS numeric(15,2), SKEIANBN numeric(15,2),
  MIXANBN numeric(15,2), TAXANBN numeric(15,2), KYKSO integer, KYKSO1 integer, UTIME integer, ZKOSIN integer,
  HINBAN varchar(20), COLONO integer, SIZENO integer, KISETU integer, COLOR varchar(20), SSIZE varchar(20),
  SENDFLAG integer, PACKFLAG integer, PROMOTE integer, RMOM integer, STORECD_MAIN integer, CHARGECB integer,
  DATEPAIED integer, APPLYPOINT integer, CLASS integer, HINBAN_N integer, COLOR_N integer,
  SETDATE integer, HENDATE integer, DELDATE integer, KOSDATE integer, KOSTIME integer, TNMTNO integer, PGMID varchar(10));
CREATE TABLE URTZT (
  PRSEQ integer, PRMODE integer, KAISYA integer, S_DATE integer, TENPO integer, REGNO integer, KUBN integer,
  KYAKU bigint, CCD bigint, DDATE integer, DENP integer, GYO integer, TANTO bigint, KYKSO integer, UTIME integer,
  DKUBN integer, DATA1 numeric(15,2), DATA2 numeric(15,2), DATA3 numeric(15,2), DATA4 numeric(15,2),
  DATA7 numeric(15,2), DATA8 numeric(15,2), DATA9 numeric(15,2), DATA10 numeric(15,2), DATA11 numeric(15,2),
  DATA12 numeric(15,2), DATA13 numeric(15,2), MEMO1 varchar(40), MEMO2 varchar(40), SENDFLAG integer,
  SETDATE integer, HENDATE integer, DELDATE integer, KOSDATE integer, KOSTIME integer, TNMTNO integer, PGMID varchar(10));
CREATE TABLE URPRM (LIKE URTZM);
CREATE TABLE URPRT (LIKE URTZT);

-- Slip numbers (pfcGetUritzSEQ_999) and print sequence numbers (pfcGetUritzSEQ_888).
CREATE SEQUENCE URITZ_SEQ_999 MAXVALUE 99999999 CYCLE;
CREATE SEQUENCE URITZ_SEQ_888 MAXVALUE 99999999 CYCLE;
