-- The stores of the store database that clsStore.StoreNumber looks up (region and store name).
CREATE TABLE INVENTLOCATION (
    INVENTLOCATIONID NVARCHAR(10) NOT NULL PRIMARY KEY,
    INVENTSITEID NVARCHAR(10) NOT NULL,
    NAME NVARCHAR(60) NOT NULL
)
GO
