-- Schema of the system database LTAS_System (template Setup\LTAS_System_Data.MDF).
-- The build runs this script through sqlite3 to make the template; the SQL Server stand-in
-- (stubs/SqlServer) opens it as the database LTAS_System.
-- Column types are SQL Server type names, as the stand-in types each value by its declared column
-- type. An identity column (int IDENTITY on SQL Server) is written INTEGER PRIMARY KEY
-- AUTOINCREMENT, read as int. Dates are stored as text 'yyyy-MM-dd HH:mm:ss'.
-- Rows ship only for the ICD revisions; rate sets and cause maps are imported through Manage Rates.

-- Saved settings: the system options of each user, report definitions (Type 'Report'), and in a
-- study its import and stratify options. A new study copies these rows (Select *), so the study
-- script declares the same columns in the same order.
CREATE TABLE [Option] (
    Name varchar(50) NOT NULL,
    Type varchar(20) NOT NULL,
    Definition text,
    LastModifiedDate datetime,
    PRIMARY KEY (Name, Type)
);

-- Copied into every new study (Select *); the study script declares the same columns.
CREATE TABLE ExceptionGroup (
    Message varchar(40) NOT NULL PRIMARY KEY,
    GroupName varchar(50)
);

-- One row per attached rate set database.
CREATE TABLE RateSet (
    DatabaseName varchar(255) NOT NULL PRIMARY KEY,
    Description varchar(80),
    Multicause bit,
    Proportions bit,
    Diagnosis bit,
    CauseMapSetID int
);

-- CauseMapSetID is generated: a new map is read back by name for its id.
CREATE TABLE CauseMapSet (
    CauseMapSetID INTEGER PRIMARY KEY AUTOINCREMENT,
    Name varchar(50),
    Description varchar(80),
    IsICD bit,
    Residual int
);

CREATE TABLE CauseMajor (
    CauseMapSetID int NOT NULL,
    MajorCauseID decimal(6,1) NOT NULL,
    Description varchar(80),
    Label varchar(50),
    Parent decimal(6,1),
    NestLevel int,
    PRIMARY KEY (CauseMapSetID, MajorCauseID)
);

-- The minor causes.
CREATE TABLE Cause (
    CauseMapSetID int NOT NULL,
    MinorCauseID int NOT NULL,
    MajorCauseID decimal(6,1),
    Description varchar(80),
    Label varchar(50),
    PRIMARY KEY (CauseMapSetID, MinorCauseID)
);

-- A duplicate code in one revision of a map is a key violation (error 2627) to the importer.
CREATE TABLE CauseMap (
    CauseMapSetID int NOT NULL,
    Code varchar(10) NOT NULL,
    IcdRevisionID int NOT NULL,
    MinorCauseID int,
    PRIMARY KEY (CauseMapSetID, IcdRevisionID, Code)
);

-- The revisions of the International Classification of Diseases and the years each was used
-- for coding causes of death (the last one open-ended).
CREATE TABLE ICDRevision (
    ICDRevisionID int NOT NULL PRIMARY KEY,
    Description varchar(50),
    BeginDate datetime,
    EndDate datetime
);

INSERT INTO ICDRevision VALUES (1, 'ICD-1', '1900-01-01 00:00:00', '1909-12-31 00:00:00');
INSERT INTO ICDRevision VALUES (2, 'ICD-2', '1910-01-01 00:00:00', '1920-12-31 00:00:00');
INSERT INTO ICDRevision VALUES (3, 'ICD-3', '1921-01-01 00:00:00', '1929-12-31 00:00:00');
INSERT INTO ICDRevision VALUES (4, 'ICD-4', '1930-01-01 00:00:00', '1938-12-31 00:00:00');
INSERT INTO ICDRevision VALUES (5, 'ICD-5', '1939-01-01 00:00:00', '1948-12-31 00:00:00');
INSERT INTO ICDRevision VALUES (6, 'ICD-6', '1949-01-01 00:00:00', '1957-12-31 00:00:00');
INSERT INTO ICDRevision VALUES (7, 'ICD-7', '1958-01-01 00:00:00', '1967-12-31 00:00:00');
INSERT INTO ICDRevision VALUES (8, 'ICD-8', '1968-01-01 00:00:00', '1978-12-31 00:00:00');
INSERT INTO ICDRevision VALUES (9, 'ICD-9', '1979-01-01 00:00:00', '1998-12-31 00:00:00');
INSERT INTO ICDRevision VALUES (10, 'ICD-10', '1999-01-01 00:00:00', '9999-12-31 00:00:00');
