-- BrivaTor database schema (SQL Server). The tables that the data classes read and write.

CREATE TABLE [Location] (
    [LocationID] uniqueidentifier NOT NULL PRIMARY KEY,
    [LocationDescription] nvarchar(255) NULL,
    [ModifiedUTCTime] datetime NULL
);

CREATE TABLE [Description] (
    [DescriptionID] uniqueidentifier NOT NULL PRIMARY KEY,
    [DescriptionDescription] nvarchar(255) NULL,
    [ModifiedUTCTime] datetime NULL
);

CREATE TABLE [Item] (
    [ItemID] uniqueidentifier NOT NULL PRIMARY KEY,
    [ItemSize] nvarchar(50) NULL,
    [ItemLength] nvarchar(50) NULL,
    [ItemNoOfLegs] nvarchar(50) NULL,
    [ItemWWL] nvarchar(50) NULL,
    [ItemLocationID] uniqueidentifier NULL,
    [ItemCertificateNo] nvarchar(100) NULL,
    [ItemLastTagged] nvarchar(50) NULL,
    [ItemisRepaired] bit NULL,
    [ItemisOutOfService] bit NULL,
    [ItemInitials] nvarchar(50) NULL,
    [ItemBarcode] nvarchar(100) NULL,
    [ItemSerialNo] nvarchar(100) NULL,
    [ItemLastScanned] datetime NULL,
    [ItemDescriptionID] uniqueidentifier NULL,
    [ItemNo] nvarchar(100) NULL,
    [ItemCertFileName] nvarchar(500) NULL,
    [ModifiedUTCTime] datetime NULL
);

CREATE TABLE [Item_tracking] (
    [ItemID] uniqueidentifier NOT NULL PRIMARY KEY,
    [PeerKey] uniqueidentifier NULL,
    [ModifiedUTCTime] datetime NULL
);

CREATE TABLE [Location_tracking] (
    [LocationID] uniqueidentifier NOT NULL PRIMARY KEY,
    [PeerKey] uniqueidentifier NULL,
    [ModifiedUTCTime] datetime NULL
);

CREATE TABLE [Description_tracking] (
    [DescriptionID] uniqueidentifier NOT NULL PRIMARY KEY,
    [PeerKey] uniqueidentifier NULL,
    [ModifiedUTCTime] datetime NULL
);
