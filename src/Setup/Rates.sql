-- Schema of a rate set database: the templates Setup\LTAS_EmptyRates_Data.MDF (copied for each
-- imported rate set) and Setup\LTAS_Us92ur_Data.MDF, LTAS_Us92up, LTAS_Us119ur and LTAS_Us119up
-- (installed into the Data folder). The build runs this script through sqlite3 for each of them.
-- Column types are SQL Server type names, as the stand-in (stubs/SqlServer) types each value by
-- its declared column type. Dates are stored as text 'yyyy-MM-dd HH:mm:ss'.
-- No rates ship: a rate set is imported through Manage Rates > Import Rate Set.

CREATE TABLE GenderCategory (
    GenCatID int NOT NULL PRIMARY KEY,
    Description varchar(50)
);

CREATE TABLE RaceCategory (
    RaceCatID int NOT NULL PRIMARY KEY,
    Description varchar(50)
);

CREATE TABLE AgeCategory (
    AgeCatID int NOT NULL PRIMARY KEY,
    Description varchar(50),
    EntryPointYears int
);

-- The Description of the last period may hold {StudyEndDate}, filled in when a study loads.
CREATE TABLE CalendarPeriod (
    CalPdID int NOT NULL PRIMARY KEY,
    Description varchar(50),
    BeginDate datetime,
    EndDate datetime
);

-- Reference rate per gender, race, age, calendar period and minor cause.
CREATE TABLE Rate (
    GenCatID int NOT NULL,
    RaceCatID int NOT NULL,
    AgeCatID int NOT NULL,
    CalPdID int NOT NULL,
    MinorCauseID int NOT NULL,
    Rate float,
    PRIMARY KEY (GenCatID, RaceCatID, AgeCatID, CalPdID, MinorCauseID)
);
