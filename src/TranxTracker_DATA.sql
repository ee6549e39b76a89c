-- Schema of TranxTracker_DATA.sdf, the program's data file, with its first Startup row.
CREATE TABLE Startup (
    ConfigName NVARCHAR(50) PRIMARY KEY,
    HostCPU NVARCHAR(100),
    IsEULAok NVARCHAR(5),
    IsDisabled NVARCHAR(5),
    IsKEYok NVARCHAR(5),
    LicenseKey NVARCHAR(100),
    ValidatedOn NVARCHAR(50)
);
INSERT INTO Startup (ConfigName, HostCPU, IsEULAok, IsDisabled, IsKEYok) VALUES ('OpenMode', 'Undefined', 'False', 'FALSE', 'FALSE');

CREATE TABLE MyAccounts (QBID NVARCHAR(100), AccountName NVARCHAR(255));
CREATE TABLE MyClasses (QBID NVARCHAR(100), ClassName NVARCHAR(255));
CREATE TABLE MyEntities (QBID NVARCHAR(100), EntityName NVARCHAR(255));
CREATE TABLE MyItems (QBID NVARCHAR(100), ItemName NVARCHAR(255));

-- The five series follow the title in the order PrepSeriesData reads them (indexes 2 to 41).
CREATE TABLE MyReports (
    ReportID INTEGER PRIMARY KEY AUTOINCREMENT,
    ReportTitle NVARCHAR(255),
    S1Name NVARCHAR(255),
    S1Type NVARCHAR(255),
    S1Year NVARCHAR(255),
    S1Enabled NVARCHAR(255),
    S1Account NVARCHAR(255),
    S1Class NVARCHAR(255),
    S1Entity NVARCHAR(255),
    S1Item NVARCHAR(255),
    S2Name NVARCHAR(255),
    S2Type NVARCHAR(255),
    S2Year NVARCHAR(255),
    S2Enabled NVARCHAR(255),
    S2Account NVARCHAR(255),
    S2Class NVARCHAR(255),
    S2Entity NVARCHAR(255),
    S2Item NVARCHAR(255),
    S3Name NVARCHAR(255),
    S3Type NVARCHAR(255),
    S3Year NVARCHAR(255),
    S3Enabled NVARCHAR(255),
    S3Account NVARCHAR(255),
    S3Class NVARCHAR(255),
    S3Entity NVARCHAR(255),
    S3Item NVARCHAR(255),
    S4Name NVARCHAR(255),
    S4Type NVARCHAR(255),
    S4Year NVARCHAR(255),
    S4Enabled NVARCHAR(255),
    S4Account NVARCHAR(255),
    S4Class NVARCHAR(255),
    S4Entity NVARCHAR(255),
    S4Item NVARCHAR(255),
    S5Name NVARCHAR(255),
    S5Type NVARCHAR(255),
    S5Year NVARCHAR(255),
    S5Enabled NVARCHAR(255),
    S5Account NVARCHAR(255),
    S5Class NVARCHAR(255),
    S5Entity NVARCHAR(255),
    S5Item NVARCHAR(255)
);

CREATE TABLE MySeriesData (
    SeriesNumber NVARCHAR(5),
    SeriesName NVARCHAR(255),
    TxnType NVARCHAR(50),
    QuickBooksID NVARCHAR(100),
    TxnDate NVARCHAR(50),
    TxnMonth NVARCHAR(5),
    TxnRef NVARCHAR(255),
    TxnEntity NVARCHAR(255),
    TxnAccount NVARCHAR(255),
    TxnAmount REAL
);
