-- DataDB: the door-access database that TransactionServer reads and writes (T-SQL DDL).
-- Only the tables and columns that the program's code uses, spelled as the code spells them.
-- Dates and times that the code writes as text (TrDate yyyy/MM/dd, TrTime HH:mm:ss) are text;
-- columns that the code reads back as Date are datetime.

CREATE TABLE Controller (
    TagName nvarchar(50),
    Controller_01 nvarchar(50),   -- IP address
    Controller_02 nvarchar(10),   -- door id
    Controller_09 nvarchar(50),   -- MAC address
    Controller_15 nvarchar(10)
)
GO
CREATE TABLE Table42 (
    Table42_01 nvarchar(50)       -- controller tag names of the visitor-card group
)
GO
CREATE TABLE Table43 (
    Table43_01 nvarchar(50),
    Table43_02 nvarchar(50),
    Table43_05 nvarchar(10)
)
GO
-- Settings row; SendEmail reads it by position, so Table39_01 .. Table39_42 come first, in order.
CREATE TABLE Table39 (
    Table39_01 nvarchar(255),
    Table39_02 nvarchar(255),
    Table39_03 nvarchar(255),
    Table39_04 nvarchar(255),
    Table39_05 nvarchar(255),
    Table39_06 nvarchar(255),
    Table39_07 nvarchar(255),
    Table39_08 nvarchar(255),
    Table39_09 nvarchar(255),
    Table39_10 nvarchar(255),
    Table39_11 nvarchar(255),
    Table39_12 nvarchar(255),
    Table39_13 nvarchar(255),
    Table39_14 nvarchar(255),
    Table39_15 nvarchar(255),
    Table39_16 nvarchar(255),
    Table39_17 nvarchar(255),
    Table39_18 nvarchar(255),
    Table39_19 nvarchar(255),
    Table39_20 nvarchar(255),
    Table39_21 nvarchar(255),
    Table39_22 nvarchar(255),
    Table39_23 nvarchar(255),
    Table39_24 nvarchar(255),
    Table39_25 nvarchar(255),
    Table39_26 nvarchar(255),
    Table39_27 nvarchar(255),
    Table39_28 nvarchar(255),
    Table39_29 nvarchar(255),
    Table39_30 nvarchar(255),
    Table39_31 nvarchar(255),
    Table39_32 nvarchar(255),
    Table39_33 nvarchar(255),
    Table39_34 nvarchar(255),
    Table39_35 nvarchar(255),
    Table39_36 nvarchar(255),
    Table39_37 nvarchar(255),
    Table39_38 nvarchar(255),
    Table39_39 nvarchar(255),
    Table39_40 nvarchar(255),
    Table39_41 nvarchar(255),
    Table39_42 nvarchar(255)
)
GO
INSERT INTO Table39 DEFAULT VALUES
GO
CREATE TABLE Table12 (
    Table12_01 nvarchar(100),
    Table12_02 nvarchar(100),
    Table12_03 nvarchar(100),
    Table12_04 nvarchar(100),
    Table12_05 nvarchar(100),
    Table12_06 nvarchar(100),
    Table12_07 nvarchar(100),
    Table12_08 nvarchar(100),
    Table12_09 nvarchar(100),
    Table12_10 nvarchar(100),
    Table12_11 nvarchar(100),
    Table12_12 nvarchar(100),
    Table12_13 nvarchar(100),
    Table12_14 nvarchar(100),
    Table12_15 nvarchar(100),
    Table12_16 nvarchar(100),
    Table12_50 nvarchar(100)
)
GO
CREATE TABLE tblTransaction (
    ID int IDENTITY(1,1) PRIMARY KEY,
    TrDate nvarchar(10),
    TrTime nvarchar(8),
    CardNo nvarchar(20),
    UnitNo nvarchar(20),
    [Transaction] nvarchar(100),
    TrCode nvarchar(10),
    TrController nvarchar(50),
    TrName nvarchar(100),
    IsAlarm bit,
    IsAcknowledged bit,
    Type int,
    TrCamTag nvarchar(50),
    TransacReason nvarchar(255),
    TrCurrentPtr nvarchar(50),
    TrFilename nvarchar(255),
    TrPlateNo nvarchar(50)
)
GO
CREATE TABLE tblTransactionLive (
    ID int,
    TrDate nvarchar(10),
    TrTime nvarchar(8),
    CardNo nvarchar(20),
    UnitNo nvarchar(20),
    [Transaction] nvarchar(100),
    TrCode nvarchar(10),
    TrController nvarchar(50),
    TrName nvarchar(100),
    Type int,
    TrCurrentPtr nvarchar(50)
)
GO
CREATE TABLE tblTransaction4 (
    ID int IDENTITY(1,1) PRIMARY KEY,
    TrDate nvarchar(10),
    TrTime nvarchar(8),
    CardNo nvarchar(20),
    UnitNo nvarchar(20),
    [Transaction] nvarchar(100),
    TrCode nvarchar(10),
    TrController nvarchar(50),
    TrName nvarchar(100),
    Type int,
    TrCamTag nvarchar(50)
)
GO
CREATE TABLE tblTempCard (
    TempCardNo nvarchar(20),
    OriCardNo nvarchar(20)
)
GO
CREATE TABLE TrCode (
    Code nvarchar(10),
    TRANSACTIONS nvarchar(100),
    TrCode_04 nvarchar(10),       -- e-mail alert: True
    TrCode_05 nvarchar(10)        -- SMS alert: True
)
GO
CREATE TABLE tblIOOutput (
    TagName nvarchar(50),
    OutputPoint int,
    OutputName nvarchar(100)
)
GO
CREATE TABLE tblIOInput (
    TagName nvarchar(50),
    InputPoint int,
    InputName nvarchar(100)
)
GO
CREATE TABLE AlarmPoints (
    Controller nvarchar(50),
    PointNo int,
    TagName nvarchar(100)
)
GO
CREATE TABLE CardDB (
    CardNo nvarchar(20),
    PinCardNo nvarchar(10),
    AccessLevel nvarchar(10),
    Name nvarchar(100),
    Region nvarchar(50),
    Title nvarchar(100),
    AlarmCard nvarchar(10),
    GTCard nvarchar(10),
    CardDB_01 nvarchar(100),
    CardDB_02 nvarchar(100),
    CardDB_03 nvarchar(100),
    CardDB_04 nvarchar(100),
    CardDB_05 nvarchar(100),
    CardDB_07 nvarchar(100),
    CardDB_08 nvarchar(100),
    CardDB_09 nvarchar(100),
    CardDB_10 nvarchar(100),
    CardDB_11 nvarchar(100),
    CardDB_12 nvarchar(100),
    CardDB_13 nvarchar(100),
    CardDB_14 nvarchar(100),
    CardDB_15 nvarchar(100),
    DepartmentID_ int,
    Status nvarchar(10),
    EmployeeSystemID int,
    Photo image
)
GO
CREATE TABLE Departmenttbl (
    DepartmenID int IDENTITY(1,1) PRIMARY KEY,
    DepartmentCode nvarchar(50),
    DepartmentDescription nvarchar(100)
)
GO
CREATE TABLE AccessNoTmptbl (
    AccessNoCardDBTmp nvarchar(10),
    AccessControllerTmp nvarchar(50),
    TZNo nvarchar(10)
)
GO
-- VisitorDetailsTmp has VisitorDetails' columns in the same order (INSERT ... SELECT *).
CREATE TABLE VisitorDetails (
    CardNo nvarchar(20),
    PinCardNo nvarchar(10),
    AccessLevel nvarchar(10),
    Name nvarchar(100),
    IDNo nvarchar(50),
    ExpiryDate datetime,
    Company nvarchar(100),
    Title nvarchar(100),
    ContactNo nvarchar(50),
    HostCardNo nvarchar(20),
    HostName nvarchar(100),
    VisitorDetails_01 nvarchar(100),
    VisitorDetails_02 nvarchar(100),
    VisitorDetails_03 nvarchar(100),
    VisitorDetails_04 nvarchar(100),
    VisitorDetails_05 nvarchar(100),
    VisitorDetails_06 nvarchar(100),
    VisitorDetails_11 nvarchar(100),
    VisitorDetails_12 nvarchar(100),
    VisitorDetails_13 nvarchar(100),
    VisitorDetails_14 nvarchar(100),
    VisitorDetails_15 nvarchar(100)
)
GO
CREATE TABLE VisitorDetailsTmp (
    CardNo nvarchar(20),
    PinCardNo nvarchar(10),
    AccessLevel nvarchar(10),
    Name nvarchar(100),
    IDNo nvarchar(50),
    ExpiryDate datetime,
    Company nvarchar(100),
    Title nvarchar(100),
    ContactNo nvarchar(50),
    HostCardNo nvarchar(20),
    HostName nvarchar(100),
    VisitorDetails_01 nvarchar(100),
    VisitorDetails_02 nvarchar(100),
    VisitorDetails_03 nvarchar(100),
    VisitorDetails_04 nvarchar(100),
    VisitorDetails_05 nvarchar(100),
    VisitorDetails_06 nvarchar(100),
    VisitorDetails_11 nvarchar(100),
    VisitorDetails_12 nvarchar(100),
    VisitorDetails_13 nvarchar(100),
    VisitorDetails_14 nvarchar(100),
    VisitorDetails_15 nvarchar(100)
)
GO
CREATE TABLE tblGlobalUtility (
    tblGlobalUtility_15 nvarchar(50)
)
GO
CREATE TABLE tblAuditTrial (
    ID int IDENTITY(1,1) PRIMARY KEY,
    aDate datetime,
    aWorkStation nvarchar(100),
    aUserID nvarchar(50),
    aModule nvarchar(100),
    aFormName nvarchar(100),
    aAction nvarchar(255)
)
GO
CREATE TABLE Systemuser (
    userid nvarchar(50),
    passwd nvarchar(50)
)
GO
-- Guard tour
CREATE TABLE GTRoute (
    RouteID int,
    SchID int,
    Status nvarchar(10),          -- 'True' when the route is active
    CardNo1 nvarchar(20),
    CardNo2 nvarchar(20),
    CardNo3 nvarchar(20),
    CP1 nvarchar(50) NOT NULL DEFAULT '',
    CP2 nvarchar(50) NOT NULL DEFAULT '',
    CP3 nvarchar(50) NOT NULL DEFAULT '',
    CP4 nvarchar(50) NOT NULL DEFAULT '',
    CP5 nvarchar(50) NOT NULL DEFAULT '',
    CP6 nvarchar(50) NOT NULL DEFAULT '',
    CP7 nvarchar(50) NOT NULL DEFAULT '',
    CP8 nvarchar(50) NOT NULL DEFAULT '',
    CP9 nvarchar(50) NOT NULL DEFAULT '',
    CP10 nvarchar(50) NOT NULL DEFAULT '',
    CP11 nvarchar(50) NOT NULL DEFAULT '',
    CP12 nvarchar(50) NOT NULL DEFAULT '',
    CP13 nvarchar(50) NOT NULL DEFAULT '',
    CP14 nvarchar(50) NOT NULL DEFAULT '',
    CP15 nvarchar(50) NOT NULL DEFAULT '',
    CP16 nvarchar(50) NOT NULL DEFAULT '',
    CP17 nvarchar(50) NOT NULL DEFAULT '',
    CP18 nvarchar(50) NOT NULL DEFAULT '',
    CP19 nvarchar(50) NOT NULL DEFAULT '',
    CP20 nvarchar(50) NOT NULL DEFAULT '',
    CP21 nvarchar(50) NOT NULL DEFAULT '',
    CP22 nvarchar(50) NOT NULL DEFAULT '',
    CP23 nvarchar(50) NOT NULL DEFAULT '',
    CP24 nvarchar(50) NOT NULL DEFAULT '',
    CP25 nvarchar(50) NOT NULL DEFAULT '',
    CP26 nvarchar(50) NOT NULL DEFAULT '',
    CP27 nvarchar(50) NOT NULL DEFAULT '',
    CP28 nvarchar(50) NOT NULL DEFAULT '',
    CP29 nvarchar(50) NOT NULL DEFAULT '',
    CP30 nvarchar(50) NOT NULL DEFAULT '',
    CP31 nvarchar(50) NOT NULL DEFAULT '',
    CP32 nvarchar(50) NOT NULL DEFAULT '',
    CPMin1 int NOT NULL DEFAULT 0,
    CPMin2 int NOT NULL DEFAULT 0,
    CPMin3 int NOT NULL DEFAULT 0,
    CPMin4 int NOT NULL DEFAULT 0,
    CPMin5 int NOT NULL DEFAULT 0,
    CPMin6 int NOT NULL DEFAULT 0,
    CPMin7 int NOT NULL DEFAULT 0,
    CPMin8 int NOT NULL DEFAULT 0,
    CPMin9 int NOT NULL DEFAULT 0,
    CPMin10 int NOT NULL DEFAULT 0,
    CPMin11 int NOT NULL DEFAULT 0,
    CPMin12 int NOT NULL DEFAULT 0,
    CPMin13 int NOT NULL DEFAULT 0,
    CPMin14 int NOT NULL DEFAULT 0,
    CPMin15 int NOT NULL DEFAULT 0,
    CPMin16 int NOT NULL DEFAULT 0,
    CPMin17 int NOT NULL DEFAULT 0,
    CPMin18 int NOT NULL DEFAULT 0,
    CPMin19 int NOT NULL DEFAULT 0,
    CPMin20 int NOT NULL DEFAULT 0,
    CPMin21 int NOT NULL DEFAULT 0,
    CPMin22 int NOT NULL DEFAULT 0,
    CPMin23 int NOT NULL DEFAULT 0,
    CPMin24 int NOT NULL DEFAULT 0,
    CPMin25 int NOT NULL DEFAULT 0,
    CPMin26 int NOT NULL DEFAULT 0,
    CPMin27 int NOT NULL DEFAULT 0,
    CPMin28 int NOT NULL DEFAULT 0,
    CPMin29 int NOT NULL DEFAULT 0,
    CPMin30 int NOT NULL DEFAULT 0,
    CPMin31 int NOT NULL DEFAULT 0,
    CPMin32 int NOT NULL DEFAULT 0
)
GO
CREATE TABLE GTTimeSchedule (
    SchID int,
    StartTime1 nvarchar(5),
    EndTime1 nvarchar(5),
    StartTime2 nvarchar(5),
    EndTime2 nvarchar(5),
    StartTime3 nvarchar(5),
    EndTime3 nvarchar(5),
    StartTime4 nvarchar(5),
    EndTime4 nvarchar(5),
    StartTime5 nvarchar(5),
    EndTime5 nvarchar(5),
    StartTime6 nvarchar(5),
    EndTime6 nvarchar(5),
    StartTime7 nvarchar(5),
    EndTime7 nvarchar(5),
    GracePeriod int
)
GO
CREATE TABLE GTRouteProcess (
    ID int IDENTITY(1,1) PRIMARY KEY,
    RouteID int,
    TrDate nvarchar(10),
    Location nvarchar(10),
    [CheckPoint] nvarchar(50),
    StartTime datetime,
    EndTime datetime,
    RealEndTime datetime,
    AllowedTravelTime int,
    Status nvarchar(20),
    ArrivalTime datetime,
    CardNo nvarchar(20),
    Name nvarchar(100)
)
GO
CREATE TABLE GTTransaction (
    ID int IDENTITY(1,1) PRIMARY KEY,
    TrDate nvarchar(10),
    TrTime nvarchar(8),
    CardNo nvarchar(20),
    CardName nvarchar(100),
    RouteID nvarchar(20),
    TagName nvarchar(50),
    [Transaction] nvarchar(100),
    TrCode nvarchar(10),
    [Status] nvarchar(20)
)
GO
CREATE TABLE GTAlarmTransaction (
    ID int IDENTITY(1,1) PRIMARY KEY,
    TrDate nvarchar(10),
    TrTime nvarchar(8),
    RouteID nvarchar(20),
    CardNo nvarchar(20),
    CardName nvarchar(100),
    Location nvarchar(50),
    [CheckPoint] nvarchar(50),
    [Status] nvarchar(20),
    IsAknowledge nvarchar(10)
)
GO
