-- The table that the AttachFile control keeps its files in by default (TableFiles = tblAttachFile).
CREATE TABLE tblAttachFile (
    Code INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    OwnerCode NVARCHAR(50) NOT NULL,
    FileName NVARCHAR(260) NOT NULL,
    FileData VARBINARY(MAX) NULL
)
GO
