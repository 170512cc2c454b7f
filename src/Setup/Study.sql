-- Schema of a study (project) database at revision 2: the templates Setup\LTAS_EmptyStudy_Data.MDF
-- (copied for each new study) and Setup\LTAS_Study_Data.MDF (the sample cohort, installed as
-- "Sample Cohort.ltas", through SampleCohort.sql). The build runs this script through sqlite3.
-- Column types are SQL Server type names, as the stand-in (stubs/SqlServer) types each value by
-- its declared column type. An identity column (int IDENTITY on SQL Server, reseeded by
-- DatabaseEngine.ClearTable) is written INTEGER PRIMARY KEY AUTOINCREMENT, read as int.
-- Dates are stored as text 'yyyy-MM-dd HH:mm:ss'.
-- Tables without an id column that the code names keep the column order of its
-- INSERT ... VALUES statements, which give no column list.

-- The revision DatabaseEngine.OpenStudyDatabase reads.
CREATE TABLE [Version] (Revision int NOT NULL);
INSERT INTO [Version] VALUES (2);

-- Same columns as in LTAS_System: a new study copies the system rows (Select *).
CREATE TABLE [Option] (
    Name varchar(50) NOT NULL,
    Type varchar(20) NOT NULL,
    Definition text,
    LastModifiedDate datetime,
    PRIMARY KEY (Name, Type)
);

CREATE TABLE ExceptionGroup (
    Message varchar(40) NOT NULL PRIMARY KEY,
    GroupName varchar(50)
);

-- A repeated PersonID is a key violation (error 2627): the importer rejects that person.
-- GroupID is the person's fixed stratify group.
CREATE TABLE Person (
    PersonID varchar(15) NOT NULL PRIMARY KEY,
    Name varchar(45),
    GenCatID int,
    RaceCatID int,
    DOB datetime,
    PYBeg datetime,
    DLO datetime,
    Deceased bit,
    GroupID bigint,
    RejectReason varchar(80)
);

-- OutcomeID is generated; Import reseeds it so the first outcome is 1 again.
CREATE TABLE Outcome (
    OutcomeID INTEGER PRIMARY KEY AUTOINCREMENT,
    PersonID varchar(15),
    MinorCauseID int,
    OccurrenceDate datetime,
    Terminal bit,
    Underlying bit,
    CellID int
);

CREATE TABLE History (
    HistoryID int,
    PersonID varchar(15),
    BeginDate datetime,
    EndDate datetime
);

CREATE TABLE HistoryStratifier (
    HistoryID int,
    StratifierID int,
    DoubleValue float,
    StringValue varchar(10)
);

-- The person-time cells made by Stratify; GroupID is the temporal stratify group.
CREATE TABLE HistoryCell (
    PersonID varchar(15),
    CellID int,
    CalPdID int,
    AgeCatID int,
    GroupID bigint,
    PersonDays int
);

CREATE TABLE PersonStratifier (
    PersonID varchar(15),
    StratifierID int,
    StratifierValue varchar(15)
);

CREATE TABLE Agent (
    AgentID int,
    Name varchar(15),
    Description varchar(50),
    LagValue int,
    LagUnits varchar(7)
);

CREATE TABLE FixedStratifier (
    StratifierID int,
    Name varchar(15),
    Description varchar(50),
    Stratify bit
);

CREATE TABLE FixedCategory (
    StratifierID int,
    CategoryID int,
    CategoryValue varchar(10)
);

CREATE TABLE FixedGroup (
    GroupID bigint,
    StratifierID int,
    CategoryID int
);

CREATE TABLE TemporalStratifier (
    StratifierID int,
    AgentID int,
    Name varchar(25),
    StratifierType varchar(15),
    Description varchar(50),
    Stratify bit,
    Units varchar(15)
);

CREATE TABLE TemporalCategory (
    StratifierID int,
    CategoryID int,
    Label varchar(30),
    CategoryWeight float,
    CategoryDate datetime,
    CategoryText varchar(15)
);

CREATE TABLE TemporalGroup (
    GroupID bigint,
    StratifierID int,
    CategoryID int
);

-- Import exceptions in the order written; Import reseeds ExceptionID.
CREATE TABLE Exceptions (
    ExceptionID INTEGER PRIMARY KEY AUTOINCREMENT,
    PersonID varchar(15),
    InFile varchar(16),
    Gender varchar(15),
    Race varchar(15),
    VitalStatus varchar(15),
    Message varchar(40),
    Fields varchar(80),
    Line int,
    BadData varchar(30),
    [Action] varchar(20)
);

CREATE TABLE ImportStats (
    InFile varchar(15),
    Gender varchar(10),
    Race varchar(20),
    VitalStatus varchar(10),
    Total int,
    Available int,
    Eliminated int
);

-- Observed outcomes per cell, filled by Stratify (INSERT ... SELECT).
CREATE TABLE CohortNumerator (
    CohortNumID INTEGER PRIMARY KEY AUTOINCREMENT,
    GenCatID int,
    RaceCatID int,
    AgeCatID int,
    CalPdID int,
    MinorCauseID int,
    TemporalGroupID bigint,
    FixedGroupID bigint,
    N int
);

-- Person-days (or persons) per cell, filled by Stratify (INSERT ... SELECT).
CREATE TABLE CohortDenominator (
    CohortDenomID INTEGER PRIMARY KEY AUTOINCREMENT,
    GenCatID int,
    RaceCatID int,
    AgeCatID int,
    CalPdID int,
    TemporalGroupID bigint,
    FixedGroupID bigint,
    Denom int
);
