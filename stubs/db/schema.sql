-- Stands in for the host program's SQL Server database: the tables and columns that the add-ins
-- (002..008) and the host stand-in use, in their plainest MariaDB form. Keys come first, string
-- keys are VARCHAR(50), booleans TINYINT(1) (Boolean through MySqlConnector), money and hours
-- DECIMAL(18,2), dates DATETIME. The loading script drops and recreates the database, and the
-- server runs with lower_case_table_names=1 and a case-insensitive collation.

-- Users and teams (also the host's CustomTables).
CREATE TABLE Teams (
    TeamId VARCHAR(50) NOT NULL PRIMARY KEY,
    TeamName VARCHAR(255)
);

CREATE TABLE Users (
    UserId VARCHAR(50) NOT NULL PRIMARY KEY,
    Username VARCHAR(255),
    ShortUser VARCHAR(50),
    Suspended TINYINT(1) NOT NULL DEFAULT 0,
    TeamId VARCHAR(50)
);

-- Id 252: dashboard not shown automatically for that user (006); Id 197: 008 uses TaldalioReport.
CREATE TABLE Settings (
    SettingsId VARCHAR(50) NOT NULL PRIMARY KEY,
    Id INT NOT NULL,
    Username VARCHAR(255),
    StrValue1 VARCHAR(255)
);

-- Descriptor: 1 client, 2 candidate, 99 deleted. Email "!" prefix = dead address, "?" = skipped.
-- Kept free of StartDate, EndDate, CompanyName, Description, ContractId, ChargeRate, PayRate,
-- CandidateProvider, OperativeId, ItemDate and Text: the joins use those names unqualified.
CREATE TABLE Contacts (
    ContactId VARCHAR(50) NOT NULL PRIMARY KEY,
    Descriptor INT NOT NULL,
    DisplayName VARCHAR(255),
    LastName VARCHAR(255),
    CompanyId VARCHAR(50),
    Company VARCHAR(255),
    JobTitle VARCHAR(255),
    Address1 VARCHAR(255),
    Address2 VARCHAR(255),
    Address3 VARCHAR(255),
    City VARCHAR(255),
    WorkTel VARCHAR(255),
    HomeTel VARCHAR(255),
    MobileTel VARCHAR(255),
    Fax VARCHAR(255),
    Email VARCHAR(255),
    Newsletter TINYINT(1),
    ContactStatus VARCHAR(255),
    Username VARCHAR(255),
    Discipline VARCHAR(255),
    ContactSource VARCHAR(255),
    Gender VARCHAR(50),
    IsEthnic TINYINT(1),
    CandidateRef INT
);

-- Candidate details by contact id (GetItem("Candidates", contactId, "PayRollNo")).
CREATE TABLE Candidates (
    ContactId VARCHAR(50) NOT NULL PRIMARY KEY,
    PayRollNo VARCHAR(255)
);

-- Contracts (assignments). EndDate: 002 and 006 write 2000-01-01 for "no end date", 003 NULL.
CREATE TABLE Contracts2 (
    ContractId VARCHAR(50) NOT NULL PRIMARY KEY,
    ClientId VARCHAR(50),
    DisplayName VARCHAR(255),
    CompanyId VARCHAR(50),
    CompanyName VARCHAR(255),
    PurchaseRef VARCHAR(255),
    Location VARCHAR(255),
    Username VARCHAR(255),
    Status VARCHAR(255),
    Notes TEXT,
    Description VARCHAR(255),
    InvoicesTo VARCHAR(255),
    ReportTo VARCHAR(255),
    SiteName VARCHAR(255),
    ClientAccount VARCHAR(255),
    SiteReference VARCHAR(255),
    Sector VARCHAR(255),
    OperativeId VARCHAR(50),
    CandidateProvider VARCHAR(255),
    PAYE VARCHAR(255),
    PayPlan INT,
    StandardHours DECIMAL(18,2),
    ChargeRate DECIMAL(18,2),
    PayRate DECIMAL(18,2),
    EstimatedValue DECIMAL(18,2),
    StartDate DATETIME,
    EndDate DATETIME,
    CurrentWeekEnd DATETIME,
    Lastupdate DATETIME
);

-- One operative's booking on a contract for one week (WeekEnding: the Sunday, at midnight).
-- Only String, Decimal and Boolean columns besides the dates: 003's copy loops carry those.
CREATE TABLE OperativesTime (
    Id VARCHAR(50) NOT NULL PRIMARY KEY,
    ContractId VARCHAR(50),
    OperativeId VARCHAR(50),
    OperativeName VARCHAR(255),
    JobTitle VARCHAR(255),
    MobileTel VARCHAR(255),
    SiteName VARCHAR(255),
    TimeSheetNo VARCHAR(255),
    PayrollNo VARCHAR(255),
    PAYE VARCHAR(255),
    Notes TEXT,
    PayRollNotes TEXT,
    WeekEnding DATETIME,
    StartDate DATETIME,
    EndDate DATETIME,
    Lastupdate DATETIME,
    Mon TINYINT(1) NOT NULL DEFAULT 0,
    Tue TINYINT(1) NOT NULL DEFAULT 0,
    Wed TINYINT(1) NOT NULL DEFAULT 0,
    Thu TINYINT(1) NOT NULL DEFAULT 0,
    Fri TINYINT(1) NOT NULL DEFAULT 0,
    Sat TINYINT(1) NOT NULL DEFAULT 0,
    Sun TINYINT(1) NOT NULL DEFAULT 0,
    PaymentMade TINYINT(1),
    HoursOfWork DECIMAL(18,2),
    BasicHours DECIMAL(18,2),
    OT1Hours DECIMAL(18,2),
    OT2Hours DECIMAL(18,2),
    OT3Hours DECIMAL(18,2),
    MonHours DECIMAL(18,2),
    TueHours DECIMAL(18,2),
    WedHours DECIMAL(18,2),
    ThuHours DECIMAL(18,2),
    FriHours DECIMAL(18,2),
    SatHours DECIMAL(18,2),
    SunHours DECIMAL(18,2),
    BasicPay DECIMAL(18,2),
    BasicCharge DECIMAL(18,2),
    OT1Pay DECIMAL(18,2),
    OT2Pay DECIMAL(18,2),
    OT3Pay DECIMAL(18,2),
    OT1Charge DECIMAL(18,2),
    OT2Charge DECIMAL(18,2),
    OT3Charge DECIMAL(18,2),
    DayPremium DECIMAL(18,2)
);

-- A candidate's availability on one day (Status "Booked" with the ContractId when booked).
CREATE TABLE Availability (
    AvailabilityId VARCHAR(50) NOT NULL PRIMARY KEY,
    DateAvailable DATETIME,
    ContactId VARCHAR(50),
    Status VARCHAR(255),
    ContractId VARCHAR(50)
);

-- Diary entries (Type 10 = meeting).
CREATE TABLE DiaryTable (
    DiaryId VARCHAR(50) NOT NULL PRIMARY KEY,
    ContactId VARCHAR(50),
    Type INT,
    ItemDate DATETIME,
    Text TEXT,
    Username VARCHAR(255)
);

-- Journal of events (Event 17 contact deleted, 58 note).
CREATE TABLE Journal (
    EventId VARCHAR(50) NOT NULL PRIMARY KEY,
    EventDate DATETIME,
    Event INT,
    Username VARCHAR(255),
    Text TEXT,
    Value INT,
    EntityId VARCHAR(50),
    Name VARCHAR(255)
);

-- Contact and company log (Type 0 contact, 2 company); LogDataId links the LogData row.
CREATE TABLE LogItems (
    LogItemId VARCHAR(50) NOT NULL PRIMARY KEY,
    ItemId VARCHAR(50),
    LogDate DATETIME,
    Subject VARCHAR(500),
    Type INT,
    ShortUser VARCHAR(50),
    Icon INT,
    UserId VARCHAR(50),
    Highlight INT,
    CompanyId VARCHAR(50),
    HasLogData TINYINT(1),
    LogDataId VARCHAR(50)
);

CREATE TABLE LogData (
    LogDataId VARCHAR(50) NOT NULL PRIMARY KEY,
    Data LONGTEXT,
    DataType INT
);

-- Vacancies (JobNumber the key; VacancyId the reference shown; Status 0 = open).
CREATE TABLE Vacancies (
    JobNumber VARCHAR(50) NOT NULL PRIMARY KEY,
    VacancyId VARCHAR(50),
    UserName VARCHAR(255),
    Username2 VARCHAR(255),
    UserId VARCHAR(50),
    Location VARCHAR(255),
    JobStatus VARCHAR(255),
    Company VARCHAR(255),
    DisplayName VARCHAR(255),
    JobTitle VARCHAR(255),
    Discipline VARCHAR(255),
    Sector VARCHAR(255),
    EngagementType VARCHAR(255),
    VacancySource VARCHAR(255),
    Fee VARCHAR(255),
    RegDate DATETIME,
    Status INT NOT NULL DEFAULT 0,
    Salary DECIMAL(18,2),
    Salary1 DECIMAL(18,2),
    PaymentTerms DECIMAL(18,2),
    PermanentJob TINYINT(1),
    FullPart TINYINT(1)
);

-- Placements (VacancyId = Vacancies.JobNumber, ContactId = the candidate).
CREATE TABLE Placements (
    PlacementId VARCHAR(50) NOT NULL PRIMARY KEY,
    VacancyId VARCHAR(50),
    ContactId VARCHAR(50),
    DisplayName VARCHAR(255),
    Fee DECIMAL(18,2),
    DatePlaced DATETIME,
    StartDate DATETIME,
    BillableSalary DECIMAL(18,2),
    InvoiceTotal DECIMAL(18,2)
);

-- Interviews (VacancyId = Vacancies.JobNumber; InterviewNo 1 first, 2 second).
CREATE TABLE Interviews (
    InterviewId VARCHAR(50) NOT NULL PRIMARY KEY,
    Username VARCHAR(255),
    Company VARCHAR(255),
    Job VARCHAR(255),
    ClientName VARCHAR(255),
    CandidateName VARCHAR(255),
    InterviewDate DATETIME,
    IsFinalInterview TINYINT(1),
    VacancyId VARCHAR(50),
    InterviewNo INT NOT NULL DEFAULT 1,
    RegDate DATETIME
);

-- Candidates short-listed on a vacancy (CVs sent, offers).
CREATE TABLE CandidatesList2 (
    CandidatesListId VARCHAR(50) NOT NULL PRIMARY KEY,
    JobNumber VARCHAR(50),
    DateCVSent DATETIME,
    CVSent TINYINT(1),
    Offered TINYINT(1),
    RejectedOffer TINYINT(1),
    RegDate DATETIME
);

-- Sub-sectors and the vacancies or contacts they are attached to.
CREATE TABLE Segments (
    SegmentId VARCHAR(50) NOT NULL PRIMARY KEY,
    Segment VARCHAR(255)
);

CREATE TABLE SgmtInstances (
    SegmentId VARCHAR(50) NOT NULL,
    ObjectId VARCHAR(50) NOT NULL,
    PRIMARY KEY (SegmentId, ObjectId)
);
