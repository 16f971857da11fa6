-- Stand-in database for the maker's Oracle schema: only the tables and columns the program and
-- the stand-ins in stubs/ read. Dates are yyyymmdd integers, amounts numeric.

CREATE TABLE TENPO (KAISYA integer NOT NULL, CD integer NOT NULL, NM varchar(40) NOT NULL DEFAULT '',
    PRIMARY KEY (KAISYA, CD));
CREATE TABLE SIIRE (KAISYA integer NOT NULL, CD integer NOT NULL, NM varchar(40) NOT NULL DEFAULT '',
    KANA varchar(40) NOT NULL DEFAULT '', TAXKUBN integer NOT NULL DEFAULT 0, TAXCOMP integer NOT NULL DEFAULT 0,
    SIME1 integer NOT NULL DEFAULT 0, SIME2 integer NOT NULL DEFAULT 0, SIME3 integer NOT NULL DEFAULT 0,
    SIME4 integer NOT NULL DEFAULT 0, SIME5 integer NOT NULL DEFAULT 0, SIME6 integer NOT NULL DEFAULT 0,
    PRIMARY KEY (KAISYA, CD));
CREATE TABLE SNAME (KAISYA integer NOT NULL, MAIN integer NOT NULL, SUB bigint NOT NULL,
    NM varchar(40) NOT NULL DEFAULT '', VALUE1 numeric NOT NULL DEFAULT 0, PRIMARY KEY (KAISYA, MAIN, SUB));
CREATE TABLE SYSTM (KAISYA integer PRIMARY KEY, HAJIME integer NOT NULL DEFAULT 0, SIME integer NOT NULL DEFAULT 99,
    MULTITAX integer NOT NULL DEFAULT 0);
CREATE TABLE TAXMF (TAXNO integer NOT NULL, SDATE integer NOT NULL, RITU numeric NOT NULL DEFAULT 0,
    REC_MARK varchar(4) NOT NULL DEFAULT '', PRIMARY KEY (TAXNO, SDATE));
CREATE TABLE MSG (NO integer PRIMARY KEY, MSG1 varchar(80) NOT NULL DEFAULT '');
CREATE TABLE SYOHN (KAISYA integer NOT NULL, JAN bigint NOT NULL, NM varchar(40) NOT NULL DEFAULT '',
    PRIMARY KEY (KAISYA, JAN));
CREATE TABLE BUMON (KAISYA integer NOT NULL, CD integer NOT NULL, NM varchar(40) NOT NULL DEFAULT '',
    PRIMARY KEY (KAISYA, CD));
-- Work rows of one terminal: the suppliers, store ranges and periods of the run in progress.
CREATE TABLE KAURKAN (TENPO integer NOT NULL, TANMATSU integer NOT NULL, KAISYA integer NOT NULL,
    SIIRE integer NOT NULL, TENPO_S integer NOT NULL, TENPO_E integer NOT NULL, DATE_S integer NOT NULL,
    DATE_E integer NOT NULL);
-- Payables journal: one row per slip line of kind KUBN (1 purchase, 2 return, 3 discount, 20 tax, 30-39 payments).
CREATE TABLE KA_MEISAI (KAISYA integer NOT NULL, TENPO integer NOT NULL, SIIRECD integer NOT NULL,
    SDATE integer NOT NULL, DENP integer NOT NULL, SEQ integer NOT NULL DEFAULT 0, GYO integer NOT NULL DEFAULT 0,
    KUBN integer NOT NULL, SIIRE numeric NOT NULL DEFAULT 0, HENPIN numeric NOT NULL DEFAULT 0,
    TAX numeric NOT NULL DEFAULT 0, SONOTA numeric NOT NULL DEFAULT 0, HARAI numeric NOT NULL DEFAULT 0,
    BIKOU varchar(40) NOT NULL DEFAULT '');
-- Purchase slip lines, by product (JAN) or by department (JAN 0), with the line's tax number and rate.
CREATE TABLE KA_SITZM (KAISYA integer NOT NULL, TENPO integer NOT NULL, SIIRECD integer NOT NULL,
    SDATE integer NOT NULL, DENP integer NOT NULL, SEQ integer NOT NULL DEFAULT 0, KUBN integer NOT NULL,
    GYO integer NOT NULL, JAN bigint NOT NULL DEFAULT 0, BUMON integer NOT NULL DEFAULT 0,
    KOSU numeric NOT NULL DEFAULT 0, SIIRE numeric NOT NULL DEFAULT 0, HENPIN numeric NOT NULL DEFAULT 0,
    TAXNO_D integer NOT NULL DEFAULT 0, TAXRATE_D integer NOT NULL DEFAULT 0, OUTDKEI numeric NOT NULL DEFAULT 0);
