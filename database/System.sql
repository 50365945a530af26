-- Database System (the project's eBook database, CONFIG.DbSystem): the audit log written at sign-in
-- and from the menus (Funciones.push_bitacora_/push_error_), the local licence table read at
-- start (CLS_LIC_LOCAL.ReadLicInfo; left empty: the licence check stays in force) and the option
-- menus (CLS_ITEMS, CLS_ITEMS_FILE).

CREATE TABLE Bitacora (
    ID INT IDENTITY(1,1) PRIMARY KEY,
    Folio INT NOT NULL,
    Hora NVARCHAR(20) NULL,
    Fecha DATETIME NULL,
    Tipo INT NULL,
    Eventos NVARCHAR(MAX) NULL,
    Terminal NVARCHAR(100) NULL
)
GO

-- The same layout as CLS_LIC_LOCAL.CreateLicTable; every value is stored encrypted by the code.
CREATE TABLE Licencia (
    [IdLicencia] [varchar](100) NOT NULL,
    [tClavelicencia] [varchar](50) NULL,
    [IdCliente] [varchar](100) NULL,
    [tTipoCliente] [varchar](100) NULL,
    [tCodigoLicencia] [varchar](4) NULL,
    [IdProyecto] [varchar](100) NULL,
    [tIdproyecto] [varchar](100) NULL,
    [tNombreProyecto] [varchar](200) NULL,
    [FechaCaducidad] [varchar](50) NULL,
    [MaxProyectos] [varchar](50) NULL,
    [MaxUsuarios] [varchar](50) NULL,
    [StatusLicencia] [varchar](50) NULL,
    [fUltimaVerificacion] [varchar](50) NULL,
    [TipoLicencia] [varchar](50) NULL,
    [LicenciaNueva] [varchar](500) NULL,
    [CodigoSeguridad] [varchar](50) NULL,
    [Email] [varchar](50) NULL,
    [PreguntaSecreta] [varchar](50) NULL,
    [RespuestaSecreta] [varchar](50) NULL,
    [ObjectId] [varchar](500) NULL,
    [isLibrary] [varchar](100) NULL
)
GO

CREATE TABLE clmprocnasa_opciones (
    ID INT IDENTITY(1,1) PRIMARY KEY,
    IDPARENT INT NOT NULL DEFAULT 0,
    CODITEM NVARCHAR(50) NOT NULL,
    OPCITEM NVARCHAR(100) NULL,
    DESITEM NVARCHAR(255) NULL,
    ESTACTIVO BIT NULL,
    TIENEACCESO BIT NULL,
    NIVELPERMISO INT NULL,
    SISTEMITEM INT NULL,
    DELETEDITEM INT NOT NULL DEFAULT 0
)
GO

CREATE TABLE clmprocnasa_opciones_file (
    ID INT IDENTITY(1,1) PRIMARY KEY,
    IDPARENT INT NOT NULL,
    TYPEITEM INT NULL,
    FILEITEM VARBINARY(MAX) NULL,
    NAMEITEM NVARCHAR(30) NULL,
    LABEITEM NVARCHAR(255) NULL,
    PATHITEM NVARCHAR(255) NULL,
    ICONFILE VARBINARY(MAX) NULL,
    ACTUALFILE NVARCHAR(255) NULL,
    FILEDATE DATETIME NULL,
    FILELENGTH BIGINT NULL,
    CREATEDATE DATETIME NULL,
    CREATEUSER INT NULL,
    DELETEDITEM INT NOT NULL DEFAULT 0
)
GO

CREATE TABLE clmprocnasa_tipo_archivo (
    ID INT IDENTITY(1,1) PRIMARY KEY,
    CODTIPO NVARCHAR(20) NOT NULL,
    DELETEDITEM INT NOT NULL DEFAULT 0
)
GO

-- NorlaTix (034) document storage: where each book field keeps its files (a row with BookId 0
-- and FieldName '' is the default; ConnectionType LEGACY, DATABASE or AZUREBLOB; ConnectionString
-- is stored AES-encrypted by NorlaTix) and the log of the stored files (LogTableName, by default
-- StorageFiles; NUM_DOC turns negative when a file is deleted).
CREATE TABLE StorageFileConfigurations (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    BookId INT NOT NULL DEFAULT 0,
    FieldName NVARCHAR(128) NOT NULL DEFAULT '',
    ConnectionType NVARCHAR(20) NOT NULL,
    ConnectionString NVARCHAR(MAX) NULL,
    ContainerName NVARCHAR(128) NULL,
    LogTableName NVARCHAR(128) NOT NULL DEFAULT 'StorageFiles'
)
GO

CREATE TABLE StorageFiles (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    NUM_DOC INT NOT NULL,
    USUARIO NVARCHAR(50) NULL,
    [FileName] NVARCHAR(260) NULL,
    BookId INT NOT NULL,
    FieldName NVARCHAR(128) NULL,
    DocumentId INT NOT NULL DEFAULT 0,
    FileSize FLOAT NULL,
    FileExtension NVARCHAR(20) NULL,
    ConnectionType NVARCHAR(20) NULL,
    ConnectionString NVARCHAR(MAX) NULL,
    ULTIMOUSR NVARCHAR(50) NULL,
    BookSection NVARCHAR(10) NULL,
    ContainerName NVARCHAR(128) NULL,
    NumericId INT NULL,
    StringId NVARCHAR(100) NULL,
    FHA_ALTA DATETIME NULL,
    FHA_CAMBIO DATETIME NULL
)
GO

-- CoreFoundation (CLS_LocalLicense, CLS_Conf_Bloq): the licence record the licence service grants, kept
-- locally (empty: nothing is granted here, the licence checks stay in force), and the catalogue of
-- the books (the tables of each book are created by the book itself).

CREATE TABLE [LicenciaLocal] (
    [FIELD01] INT NULL,
    [FIELD02] INT NULL,
    [FIELD03] INT NULL,
    [FIELD04] INT NULL,
    [FIELD05] NVARCHAR(MAX) NULL,
    [FIELD06] DATETIME NULL,
    [FIELD07] INT NULL,
    [FIELD08] INT NULL,
    [FIELD09] INT NULL,
    [FIELD10] DATETIME NULL,
    [FIELD11] INT NULL,
    [FIELD12] NVARCHAR(MAX) NULL,
    [FIELD13] BIT NULL,
    [FIELD14] NVARCHAR(MAX) NULL,
    [FIELD15] BIT NULL
)
GO

CREATE TABLE [CONF_BLOQ] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [Name] NVARCHAR(MAX) NULL,
    [Description] NVARCHAR(MAX) NULL,
    [TemplateId] INT NULL,
    [CreateDate] DATETIME NULL,
    [CloseDate] DATETIME NULL,
    [InitialFolio] INT NULL,
    [ActualFolio] INT NULL,
    [Status] INT NULL,
    [LastUser] NVARCHAR(MAX) NULL,
    [LastModification] DATETIME NULL,
    [Report1] NVARCHAR(MAX) NULL,
    [Position] INT NULL,
    [isMonthlyBook] BIT NULL,
    [Report2] NVARCHAR(MAX) NULL,
    [OptionalProcess] NVARCHAR(MAX) NULL,
    [OptionalParameters] NVARCHAR(MAX) NULL,
    [MandatoryProcess] NVARCHAR(MAX) NULL,
    [MandatoryParameters] NVARCHAR(MAX) NULL,
    [IsVirtualBook] BIT NULL,
    [IsWorkSpace] BIT NULL,
    [IsInternalBook] BIT NULL,
    [IsExcelBook] BIT NULL,
    [PartialName1] NVARCHAR(MAX) NULL,
    [PartialName2] NVARCHAR(MAX) NULL,
    [PartialName3] NVARCHAR(MAX) NULL,
    [PartialName4] NVARCHAR(MAX) NULL,
    [PartialName5] NVARCHAR(MAX) NULL,
    [TaskList1] INT NULL,
    [TaskList2] INT NULL,
    [Folder] NVARCHAR(MAX) NULL,
    [HeaderTableName] NVARCHAR(MAX) NULL,
    [DetailTableName] NVARCHAR(MAX) NULL,
    [IsForModule] BIT NULL,
    [ModuleName] NVARCHAR(MAX) NULL,
    [IdObjetoObligatorio] INT NULL
)
GO


-- Subset configurations by code (CoreFoundation CLS_SubSet), the configuration as XML
CREATE TABLE SubSets (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [Code] NVARCHAR(100) NOT NULL,
    [Config] NVARCHAR(MAX) NULL
)
GO
