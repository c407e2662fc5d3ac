-- Documents database (SQL Server): where each document is, by its GUID.
CREATE TABLE [dbo].[historie] (
    [id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [filename] NVARCHAR(255) NULL,
    [user_aktuell] NVARCHAR(255) NULL,
    [VW_GUID] NVARCHAR(50) NULL,
    [state_] NVARCHAR(255) NULL
);
CREATE TABLE [dbo].[document] (
    [id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [filename] NVARCHAR(255) NULL,
    [extension] NVARCHAR(20) NULL,
    [version] NVARCHAR(255) NULL,
    [VW_GUID] NVARCHAR(50) NULL
);
