-- velvatix database: the tables and stored procedures that the client uses, and the seed data
-- of a first login (user USR, password velvatix, group ADM). The text is T-SQL that the SQL
-- Server stand-in (stubs/SqlServer) also runs on SQLite.

-- Users (POD), groups (POG) and role rights (POP): fixed-width records in SUN_DATA.
CREATE TABLE SSINSTAL (
    INS_TB NVARCHAR(3) NOT NULL,
    INS_KEY NVARCHAR(20) NOT NULL,
    SUN_DATA NVARCHAR(960) NOT NULL,
    PRIMARY KEY (INS_TB, INS_KEY)
)
GO
-- Settings records such as the password policy (VELVATIX_TB 'PAS').
CREATE TABLE velvatix_RFMSC (
    VELVATIX_DB NVARCHAR(3) NOT NULL,
    VELVATIX_TB NVARCHAR(3) NOT NULL,
    KEY_FIELDS NVARCHAR(100) NOT NULL,
    LOOKUP NVARCHAR(100) NULL,
    UPDATED NVARCHAR(8) NULL,
    PSM_DATA NVARCHAR(4000) NULL,
    PRIMARY KEY (VELVATIX_DB, VELVATIX_TB, KEY_FIELDS)
)
GO
-- Data-access groups: E excludes the listed roles, I admits only them.
CREATE TABLE velvatix_DA (
    DAG_ID NVARCHAR(10) NOT NULL PRIMARY KEY,
    NAME NVARCHAR(50) NOT NULL,
    EI NCHAR(1) NOT NULL
)
GO
CREATE TABLE velvatix_DAOG (
    DAG_ID NVARCHAR(10) NOT NULL,
    ROLE_ID NVARCHAR(5) NOT NULL,
    PRIMARY KEY (DAG_ID, ROLE_ID)
)
GO
-- The hashes of the passwords each user has had.
CREATE TABLE velvatix_PASSHISTORY (
    USER_ID NVARCHAR(5) NOT NULL,
    PASS_HASH NVARCHAR(50) NOT NULL,
    UPDATED NVARCHAR(8) NULL
)
GO
-- A record is cut at 960 characters; OP writes the rest as a second row.
CREATE PROCEDURE velvatix_SSINSTAL_InsertUpdate @INS_TB NVARCHAR(3), @INS_KEY NVARCHAR(20), @SUN_DATA NVARCHAR(960)
AS
UPDATE SSINSTAL SET SUN_DATA = substring(@SUN_DATA, 1, 960) WHERE INS_TB = @INS_TB AND INS_KEY = @INS_KEY;
INSERT INTO SSINSTAL (INS_TB, INS_KEY, SUN_DATA) SELECT @INS_TB, @INS_KEY, substring(@SUN_DATA, 1, 960)
    WHERE NOT EXISTS (SELECT 1 FROM SSINSTAL WHERE INS_TB = @INS_TB AND INS_KEY = @INS_KEY);
GO
CREATE PROCEDURE velvatix_RFMSC_InsertUpdate @VELVATIX_DB NVARCHAR(3), @VELVATIX_TB NVARCHAR(3), @KEY_FIELDS NVARCHAR(100), @LOOKUP NVARCHAR(100), @UPDATED NVARCHAR(8), @PSM_DATA NVARCHAR(4000)
AS
UPDATE velvatix_RFMSC SET LOOKUP = @LOOKUP, UPDATED = @UPDATED, PSM_DATA = @PSM_DATA
    WHERE VELVATIX_DB = @VELVATIX_DB AND VELVATIX_TB = @VELVATIX_TB AND KEY_FIELDS = @KEY_FIELDS;
INSERT INTO velvatix_RFMSC (VELVATIX_DB, VELVATIX_TB, KEY_FIELDS, LOOKUP, UPDATED, PSM_DATA)
    SELECT @VELVATIX_DB, @VELVATIX_TB, @KEY_FIELDS, @LOOKUP, @UPDATED, @PSM_DATA
    WHERE NOT EXISTS (SELECT 1 FROM velvatix_RFMSC WHERE VELVATIX_DB = @VELVATIX_DB AND VELVATIX_TB = @VELVATIX_TB AND KEY_FIELDS = @KEY_FIELDS);
GO
CREATE PROCEDURE velvatix_DAs_Select
AS
SELECT DAG_ID, NAME, EI FROM velvatix_DA ORDER BY DAG_ID;
GO
-- The group, then its roles with the role names.
CREATE PROCEDURE velvatix_DA_Select @DAG_ID NVARCHAR(10)
AS
SELECT DAG_ID, NAME, EI FROM velvatix_DA WHERE DAG_ID = @DAG_ID;
SELECT T1.DAG_ID, T1.ROLE_ID, rtrim(substring(T2.SUN_DATA, 22, 25)) AS DESCR
    FROM velvatix_DAOG T1 LEFT OUTER JOIN SSINSTAL T2 ON T2.INS_TB = 'POG' AND T2.INS_KEY = T1.ROLE_ID
    WHERE T1.DAG_ID = @DAG_ID ORDER BY T1.ROLE_ID;
GO
CREATE PROCEDURE velvatix_DA_InsertUpdate @DAG_ID NVARCHAR(10), @NAME NVARCHAR(50), @EI NCHAR(1)
AS
UPDATE velvatix_DA SET NAME = @NAME, EI = @EI WHERE DAG_ID = @DAG_ID;
INSERT INTO velvatix_DA (DAG_ID, NAME, EI) SELECT @DAG_ID, @NAME, @EI
    WHERE NOT EXISTS (SELECT 1 FROM velvatix_DA WHERE DAG_ID = @DAG_ID);
GO
CREATE PROCEDURE velvatix_DA_Delete @DAG_ID NVARCHAR(10)
AS
DELETE FROM velvatix_DAOG WHERE DAG_ID = @DAG_ID;
DELETE FROM velvatix_DA WHERE DAG_ID = @DAG_ID;
GO
CREATE PROCEDURE velvatix_DAOG_InsertUpdate @DAG_ID NVARCHAR(10), @ROLE_ID NVARCHAR(5)
AS
INSERT INTO velvatix_DAOG (DAG_ID, ROLE_ID) SELECT @DAG_ID, @ROLE_ID
    WHERE NOT EXISTS (SELECT 1 FROM velvatix_DAOG WHERE DAG_ID = @DAG_ID AND ROLE_ID = @ROLE_ID);
GO
CREATE PROCEDURE velvatix_DAOG_Delete @ROLE_ID NVARCHAR(5), @DAG_ID NVARCHAR(10)
AS
DELETE FROM velvatix_DAOG WHERE DAG_ID = @DAG_ID AND ROLE_ID = @ROLE_ID;
GO
-- Seed: group ADM, allowed every action of the dictionary (67 flags after the default flag and
-- position 0), and its user USR with the password velvatix.
INSERT INTO SSINSTAL (INS_TB, INS_KEY, SUN_DATA) VALUES ('POG', 'ADM', 'POGADM               Administrators');
INSERT INTO SSINSTAL (INS_TB, INS_KEY, SUN_DATA) VALUES ('POD', 'USR', 'PODUSR               Demo user                                                                            ADM                                                                                          Z6K7aec0/Nrd1hDbwNqRTxhCs/U=                                                                                                                                                                                                            jZYgeSLwr5NQHrwlJpUCxtJqY9c=');
INSERT INTO SSINSTAL (INS_TB, INS_KEY, SUN_DATA) VALUES ('POP', 'ADM  ***  ', 'Y YYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYY');
GO
