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
