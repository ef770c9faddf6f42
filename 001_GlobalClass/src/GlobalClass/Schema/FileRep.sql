-- Head office update packages that clsProject.CheckNewVersion and UpdateSystem read and
-- appInterfaceSoftware records, in the FileRep schema of the store database.
CREATE SCHEMA FileRep
GO
CREATE TABLE FileRep.TBL_UpdateHeader (
    UpdateHeaderID INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    VersionNumber NVARCHAR(50) NULL,
    VersionDate NVARCHAR(10) NULL,
    Active BIT NOT NULL DEFAULT 1
)
CREATE TABLE FileRep.TBL_UpdateStore (
    UpdateStoreID INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    UpdateID INT NOT NULL,
    StoreNumber NVARCHAR(10) NOT NULL,
    Status INT NULL
)
CREATE TABLE FileRep.TBL_UpdateRegister (
    UpdatedRegisterID INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    UpdateStoreID INT NOT NULL,
    RegisterID NVARCHAR(20) NOT NULL,
    Status INT NOT NULL,
    MessageLog NVARCHAR(MAX) NULL,
    SaveDate NVARCHAR(10) NULL,
    SaveTime NVARCHAR(8) NULL
)
CREATE TABLE FileRep.TBL_UpdateAttachFile (
    UpdateAttachFileID INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    UpdateID INT NOT NULL,
    FileName NVARCHAR(260) NOT NULL,
    Extension NVARCHAR(20) NULL,
    SourcePath NVARCHAR(260) NULL,
    DestPath NVARCHAR(260) NOT NULL,
    FileData VARBINARY(MAX) NOT NULL,
    SaveDate NVARCHAR(10) NULL,
    SaveTime NVARCHAR(8) NULL,
    UserId NVARCHAR(50) NULL,
    Hostname NVARCHAR(50) NULL,
    Username NVARCHAR(50) NULL
)
GO
