-- Database Estuder (CONFIG.DbEstuder): the main menu's options (MENUS) and the menus of each
-- profile (RELACIONMENUSPERFIL), as the menu classes read and write them.

CREATE TABLE MENUS (
    MENUID INT IDENTITY(1,1) PRIMARY KEY,
    MODULEID INT NULL,
    DESCRIPTION NVARCHAR(255) NULL,
    TITTLE NVARCHAR(255) NULL,
    HELPTEXT NVARCHAR(255) NULL,
    VISIBLE BIT NULL,
    ENABLED BIT NULL,
    FATHERMENUID INT NOT NULL DEFAULT 0,
    POSITION INT NULL
)
GO

CREATE TABLE RELACIONMENUSPERFIL (
    MENUID INT NOT NULL,
    PROFILEID INT NOT NULL
)
GO

-- CoreFoundation (CLS_Bitacora, CLS_MENU, CLS_SatelliteBAL): the Estuder audit log, the option menu
-- (DBNIVMEN00 entries, DBDBFILE01 the program each option runs) and the installed satellites.

CREATE TABLE [Bitacora] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [UserBita] INT NULL,
    [FhaBita] DATETIME NULL,
    [TipoBita] INT NULL,
    [DescBita] NVARCHAR(MAX) NULL,
    [NetBita] NVARCHAR(MAX) NULL
)
GO

CREATE TABLE [DBNIVMEN00] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [IdPadre00] INT NULL,
    [Claves00] NVARCHAR(MAX) NULL,
    [Opcion00] NVARCHAR(MAX) NULL,
    [Description] NVARCHAR(MAX) NULL,
    [Activa00] BIT NULL,
    [IsShortcut] BIT NULL,
    [Permit] INT NULL,
    [SystemId] INT NULL,
    [ProgramCode00] NVARCHAR(MAX) NULL
)
GO

CREATE TABLE [DBDBFILE01] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [IdPadre01] INT NULL,
    [ItemType] INT NULL,
    [archivo01] NVARCHAR(MAX) NULL,
    [DescCt01] NVARCHAR(MAX) NULL,
    [DescLg01] NVARCHAR(MAX) NULL,
    [Param01] NVARCHAR(MAX) NULL,
    [Icon] VARBINARY(MAX) NULL,
    [CreationDate] DATETIME NULL,
    [ModificationDate] DATETIME NULL,
    [CreationUser] NVARCHAR(MAX) NULL,
    [ModificationUser] NVARCHAR(MAX) NULL,
    [FileDate] DATETIME NULL,
    [FileSize] INT NULL,
    [FileData] VARBINARY(MAX) NULL,
    [UrlDocumentation] NVARCHAR(MAX) NULL,
    [ProgramCode] NVARCHAR(MAX) NULL
)
GO

CREATE TABLE [Satelites] (
    [ProgramCode] NVARCHAR(MAX) NULL,
    [SerialKey] NVARCHAR(MAX) NULL,
    [CreationDate] DATETIME NULL,
    [IsActive] BIT NULL,
    [ExpirationDate] DATETIME NULL,
    [Version] NVARCHAR(MAX) NULL,
    [LicenseEnabled] BIT NULL,
    [VerificationDate] DATETIME NULL
)
GO

