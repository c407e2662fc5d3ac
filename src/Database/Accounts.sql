-- Accounts database (SQL Server): the users, their stamps and their info-letter presets.
CREATE TABLE [dbo].[account] (
    [id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Username] NVARCHAR(255) NOT NULL,
    [pwd] NVARCHAR(255) NULL,
    [FirstName] NVARCHAR(255) NULL,
    [LastName] NVARCHAR(255) NULL,
    [FilePath] NVARCHAR(1000) NULL,
    [isActive] INT NOT NULL DEFAULT 0,
    [lastActive] NVARCHAR(50) NULL,
    [Abteilung] NVARCHAR(255) NULL,
    [Farbe] NVARCHAR(50) NULL,
    [cbxOverSaveVersion] INT NULL,
    [cbxGlobalePostfachsuche] INT NULL,
    [cbxGlobalePostfachsucheOpen] INT NULL,
    [BI] INT NULL,
    [uuid] NVARCHAR(50) NULL
);
CREATE TABLE [dbo].[accStamp] (
    [id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [id_acc] INT NOT NULL,
    [id_stamp] INT NULL
);
CREATE TABLE [dbo].[Presets_Infoschreiben] (
    [id] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [id_user] INT NOT NULL,
    [preset_name] NVARCHAR(255) NOT NULL
);
