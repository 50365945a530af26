-- Database DbMinetra (the corporate database, CONFIG_CORP.DbMinetraConnectionString): the licences the
-- projects of this server hold (CLS_LocalLicense.SaveDbMinetraLocal), the super users (CLS_SuperUser)
-- and the registry of the projects (CLS_Project; their connection data is stored encrypted).

CREATE TABLE [tbl_License] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [SerialKey] NVARCHAR(MAX) NULL,
    [ClientId] INT NULL,
    [CreationDate] DATETIME NULL,
    [ExpirationDate] DATETIME NULL,
    [MaximumProjects] INT NULL,
    [MaximumUsers] INT NULL,
    [Status] INT NULL,
    [VerificationDate] DATETIME NULL,
    [LicenseType] INT NULL,
    [LicenseKey] NVARCHAR(MAX) NULL,
    [Initial] BIT NULL,
    [SecurityCode] NVARCHAR(MAX) NULL,
    [Email] NVARCHAR(MAX) NULL,
    [SecretQuestion] NVARCHAR(MAX) NULL,
    [SecretAnswer] NVARCHAR(MAX) NULL,
    [IsLibrary] BIT NULL,
    [LibraryName] NVARCHAR(MAX) NULL,
    [Comment] NVARCHAR(MAX) NULL,
    [IsMaster] BIT NULL,
    [ClientType] INT NULL
)
GO

CREATE TABLE [tbl_SuperUsers] (
    [CVE_ENC] INT NULL,
    [INICPW] NVARCHAR(MAX) NULL,
    [NOMBREPW] NVARCHAR(MAX) NULL,
    [LOGIN] NVARCHAR(MAX) NULL,
    [PASET] NVARCHAR(MAX) NULL,
    [PUESTO] INT NULL,
    [NIVEL] INT NULL,
    [DIAINI] INT NULL,
    [DIAFIN] INT NULL,
    [HORAINI] DATETIME NULL,
    [HORAFIN] DATETIME NULL,
    [DIAS] NVARCHAR(MAX) NULL,
    [EMAIL] NVARCHAR(MAX) NULL,
    [CODIGO] NVARCHAR(MAX) NULL,
    [IDJEFE] INT NULL,
    [UseMail] BIT NULL,
    [TELEFONO] NVARCHAR(MAX) NULL
)
GO

CREATE TABLE [tbl_Projects] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [ID_Project] NVARCHAR(20) NULL,
    [RealID_Project] INT NULL,
    [Project_Minetra] NVARCHAR(100) NULL,
    [ConfigName] NVARCHAR(200) NULL,
    [Ebook_DBName] NVARCHAR(500) NULL,
    [Ebook_DBPass] NVARCHAR(500) NULL,
    [Ebook_sysServer] NVARCHAR(500) NULL,
    [Ebook_User] NVARCHAR(500) NULL,
    [Estuder_DBName] NVARCHAR(500) NULL,
    [Estuder_DBPass] NVARCHAR(500) NULL,
    [Estuder_sysServer] NVARCHAR(500) NULL,
    [Estuder_User] NVARCHAR(500) NULL,
    [Pass_DBName] NVARCHAR(500) NULL,
    [Pass_DBPass] NVARCHAR(500) NULL,
    [Pass_sysServer] NVARCHAR(500) NULL,
    [Pass_User] NVARCHAR(500) NULL,
    [MinetraDB] NVARCHAR(500) NULL,
    [MinetraDBPass] NVARCHAR(500) NULL,
    [MinetraDBServer] NVARCHAR(500) NULL,
    [MinetraUser] NVARCHAR(500) NULL,
    [License_Object_Id] NVARCHAR(500) NULL,
    [License_Serial] NVARCHAR(100) NULL,
    [exe_Version] NVARCHAR(50) NULL,
    [Consecutivo] INT NULL
)
GO
