-- Database System (the project's eBook database, CONFIG.DbSystem): the audit log written at sign-in
-- and from the menus (Funciones.push_bitacora_/push_error_), the local licence table read at
-- start (CLS_LIC_LOCAL.ReadLicInfo; left empty: the licence check stays in force) and the option
-- menus (CLS_ITEMS, CLS_ITEMS_FILE). Facturak's pending received CFDs (CLS_ReceivedComprobanteDAO.GetPendingCFD)
-- read a book's document in it by table, UUID and date (Tabla, UUID, FechaAlta).

CREATE TABLE Bitacora (
    ID INT IDENTITY(1,1) PRIMARY KEY,
    Folio INT NOT NULL,
    Hora NVARCHAR(20) NULL,
    Fecha DATETIME NULL,
    Tipo INT NULL,
    Eventos NVARCHAR(MAX) NULL,
    Terminal NVARCHAR(100) NULL,
    Tabla NVARCHAR(128) NULL,
    UUID NVARCHAR(100) NULL,
    FechaAlta DATETIME NULL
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

-- The books' catalogue under the older names that Guardata, AuditaNET and Facturak's own SQL reads
-- and writes: dbCONF_BLOQ (a book's number, name, status 'A' for an active one, and FOL_ACT, the
-- next document number, which that SQL advances by updating this view) and dbMAESTRA (its header
-- and detail tables, as CLS_MAESTRA names them).
CREATE VIEW [dbCONF_BLOQ] AS
SELECT [Id] AS [CVE_BLOQ], [Name] AS [DES_BLOQ], CASE WHEN ISNULL([Status], 0) = 0 THEN 'A' ELSE 'I' END AS [ESTATUS],
       [InitialFolio] AS [FOL_INI], [ActualFolio] AS [FOL_ACT], [TemplateId] AS [CVE_DOC]
FROM [CONF_BLOQ]
GO

-- Facturak's received CFDs: the book eFact_ReceivedCFD that its data class (CLS_ReceivedComprobanteDAO.BookName) and
-- Guardata's CFD import read and write, which no installer makes, with its header table under the name the data
-- class's fixed SQL gives it (<book>_Header, GetPendingCFD): the book's fixed columns, then those the data class reads
-- (CLS_ComprobanteDAO.GetComprobante, the CLS_ComprobanteInfo.k_* names), the import's status and errors (Status 'A'
-- for an active one, NumErrores, FechaAlta, FechaUltimaModificacion) and the internal check's message (MENSAJE).
-- Archivo_CFD: the files (Proceso XML or BIN, the PDF) of a book's CFDs, by table and UUID.
INSERT INTO [CONF_BLOQ] ([Name], [Description], [Status], [InitialFolio], [ActualFolio], [HeaderTableName])
VALUES ('eFact_ReceivedCFD', 'Comprobantes recibidos', 0, 1, 1, 'eFact_ReceivedCFD_Header')
GO

CREATE TABLE [eFact_ReceivedCFD_Header] (
    [CVE_ENC] INT NULL, [CVE_BLOQ] INT NULL, [Num_Doc] INT NOT NULL PRIMARY KEY, [FHA_ALTA] DATETIME NULL, [FHA_CAMBIO] DATETIME NULL,
    [USUARIO] NVARCHAR(50) NULL, [ULTIMOUSR] NVARCHAR(50) NULL, [ACTUALIZADO] BIT NULL, [NUMDOCPADRE] INT NULL, [BLQPADRE] INT NULL,
    [CONT_ENC] INT NULL, [Dato_Id] INT NULL, [Assem_Status] INT NOT NULL DEFAULT 0, [Id] AS ([Num_Doc]),
    [eFact_ReceivedCFD_Header_Id] AS ([Num_Doc]), [Doc_Cve_Doc] AS ([Num_Doc]), [Bok_Cve_Bol] AS ([CVE_BLOQ]),
    [UUID] NVARCHAR(100) NULL, [Version] NVARCHAR(10) NULL, [CFDXML] NVARCHAR(MAX) NULL, [ComprobanteBookId] INT NULL,
    [FolioApprovalNumber] INT NOT NULL DEFAULT 0, [FolioApprovalYear] INT NOT NULL DEFAULT 0, [FolioSeries] NVARCHAR(50) NULL,
    [FolioNumber] NVARCHAR(50) NULL, [CertificateSerialNumber] NVARCHAR(50) NULL, [OriginalString] NVARCHAR(MAX) NULL,
    [DigitalSeal] NVARCHAR(MAX) NULL, [InvoiceDate] DATETIME NULL, [CreatedOn] DATETIME NULL, [OperationType] INT NOT NULL DEFAULT 0,
    [SerieId] INT NOT NULL DEFAULT 0, [OperationBookId] INT NULL, [OperationId] INT NOT NULL DEFAULT 0, [IsSent] BIT NOT NULL DEFAULT 0,
    [IsCancelled] BIT NOT NULL DEFAULT 0, [isCancelledSAT] BIT NULL, [CancelledOn] DATETIME NULL, [CancelledOnSAT] DATETIME NULL,
    [AcuseCancelado] NVARCHAR(MAX) NULL, [EstatusSAT] NVARCHAR(50) NULL, [FechaActualizacionSAT] DATETIME NULL,
    [ReceptorRfc] NVARCHAR(20) NULL, [ReceptorName] NVARCHAR(250) NULL, [EmisorRFC] NVARCHAR(20) NULL, [EmisorName] NVARCHAR(250) NULL,
    [EmisorClave] NVARCHAR(50) NULL, [Email] NVARCHAR(250) NULL, [SubTotal] DECIMAL(18, 6) NOT NULL DEFAULT 0,
    [Iva] DECIMAL(18, 6) NOT NULL DEFAULT 0, [IvaRetenido] DECIMAL(18, 6) NULL, [IsrRetenido] DECIMAL(18, 6) NULL,
    [Total] DECIMAL(18, 6) NOT NULL DEFAULT 0, [TotalEnLetras] NVARCHAR(500) NULL, [Moneda] NVARCHAR(10) NULL,
    [MonedaPesos] NVARCHAR(10) NULL, [Paridad] DECIMAL(18, 6) NULL, [FechaTimbrado] DATETIME NULL, [CertificadoSAT] NVARCHAR(50) NULL,
    [TimbreDigital] NVARCHAR(MAX) NULL, [LugarExpedicion] NVARCHAR(250) NULL, [IsPaid] BIT NULL, [PaidOn] DATETIME NULL,
    [IsProgramado] BIT NULL, [IsInGuardata] BIT NULL, [IsValid] BIT NULL, [IsCancelledInGuardata] BIT NULL, [PSECFDI] INT NULL,
    [PSECFDICAN] INT NULL, [EstatusCancelacion] INT NULL, [FolioCancelacion] NVARCHAR(100) NULL, [EstatusRelacion] BIT NULL,
    [EstadoPagado] INT NULL, [NumeroControl] NVARCHAR(50) NULL, [ClaveCliente] NVARCHAR(50) NULL, [IDCliente] INT NULL,
    [Departamento] NVARCHAR(100) NULL, [Sucursal] NVARCHAR(100) NULL, [AgrupacionId] INT NULL, [PDFFile] NVARCHAR(500) NULL,
    [Status] NVARCHAR(1) NULL, [NumErrores] INT NOT NULL DEFAULT 0, [FechaAlta] DATETIME NULL, [FechaUltimaModificacion] DATETIME NULL,
    [MENSAJE] NVARCHAR(MAX) NULL
)
GO

CREATE TABLE [Archivo_CFD] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [Tabla] NVARCHAR(128) NULL,
    [Proceso] NVARCHAR(10) NULL,
    [UUID] NVARCHAR(100) NULL
)
GO

CREATE VIEW [dbMAESTRA] AS
SELECT [Id] AS [CVE_BLOQ], ISNULL(NULLIF([HeaderTableName], ''), 'T_' + CAST([Id] AS NVARCHAR(20))) AS [TAB_ENC],
       ISNULL(NULLIF([DetailTableName], ''), 'TD_' + CAST([Id] AS NVARCHAR(20))) AS [TAB_DET]
FROM [CONF_BLOQ]
GO


-- Subset configurations by code (CoreFoundation CLS_SubSet), the configuration as XML
CREATE TABLE SubSets (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [Code] NVARCHAR(100) NOT NULL,
    [Config] NVARCHAR(MAX) NULL
)
GO


-- ===== Book engine catalogue (CoreFoundation eBook; branch schema) =====
-- The templates of the books (DataLayer.CLS_Template, read and written through
-- BusinessLayer.CLS_Template.VerifyTemplateStruct when a satellite's installer creates its books)
-- and their fields: text, date, time and check fields (CLS_DOC_GRL01), number fields (CLS_Doc_Num03)
-- and key fields (CLS_DOC_CVE02); CLS_MAESTRA makes each book's tables from them.

CREATE TABLE [TEMPLATE_DOC] (
    [Cve_Doc] INT IDENTITY(1,1) PRIMARY KEY,
    [Desc_Doc] NVARCHAR(MAX) NULL,
    [Cve_Bloq] INT NULL,
    [Common_Template] INT NULL,
    [PlantillaPadre] INT NULL,
    [Alto_Pnlenc] INT NULL,
    [Estatus] NVARCHAR(1) NULL,
    [Ult_Acc] DATETIME NULL,
    [Ult_Pasw] NVARCHAR(MAX) NULL,
    [Tipo_Doc] INT NULL,
    [Version] NVARCHAR(MAX) NULL
)
GO

CREATE TABLE [DOC_GRL01] (
    [Id_Dato01] INT IDENTITY(1,1) PRIMARY KEY,
    [Plantilla] INT NULL,
    [Nom_Col] NVARCHAR(MAX) NULL,
    [Dato_Gen] NVARCHAR(MAX) NULL,
    [F_Obs] NVARCHAR(1) NULL,
    [C_Dato] INT NULL,
    [Cmp_Binding] NVARCHAR(MAX) NULL,
    [Cmp_Filtro] NVARCHAR(MAX) NULL,
    [Cmp_Padre] NVARCHAR(MAX) NULL,
    [CmpBase] NVARCHAR(MAX) NULL,
    [Tab_Bng] INT NULL,
    [Rel_Def] NVARCHAR(1) NULL,
    [Documentacion] NVARCHAR(MAX) NULL,
    [Oculto] NVARCHAR(MAX) NULL,
    [Llave] NVARCHAR(MAX) NULL,
    [O_Dato] NVARCHAR(1) NULL,
    [HourType] BIT NULL,
    [Longitud] INT NULL,
    [Page_Index] INT NULL,
    [Multiple] NVARCHAR(1) NULL,
    [SoloLectura] NVARCHAR(MAX) NULL,
    [FuncionAutomatica] NVARCHAR(MAX) NULL,
    [FuncionEsp] NVARCHAR(MAX) NULL,
    [ValidacionEsp] NVARCHAR(MAX) NULL,
    [Idx_Tab] INT NULL,
    [Coord_X] INT NULL,
    [Coord_Y] INT NULL,
    [Width] INT NULL,
    [Multilinea] BIT NULL,
    [Field_is_Email] INT NULL,
    [ActualizaChecka] NVARCHAR(MAX) NULL,
    [Cve_Doc] INT NULL,
    [Tipo_Sec] NVARCHAR(1) NULL,
    [Nombre] NVARCHAR(MAX) NULL,
    [DefValue] NVARCHAR(MAX) NULL,
    [EnvironmentVariable] INT NULL,
    [Unico] NVARCHAR(1) NULL,
    [DisplayFormat] NVARCHAR(MAX) NULL,
    [FunctionInParameters] NVARCHAR(MAX) NULL,
    [FunctionOutParameters] NVARCHAR(MAX) NULL
)
GO

CREATE TABLE [DOC_NUM03] (
    [Id_Num] INT IDENTITY(1,1) PRIMARY KEY,
    [Plantilla] INT NULL,
    [Nom_Col] NVARCHAR(MAX) NULL,
    [Dato_Num] NVARCHAR(MAX) NULL,
    [C_Num] INT NULL,
    [Cmp_Binding] NVARCHAR(MAX) NULL,
    [Cmp_Filtro] NVARCHAR(MAX) NULL,
    [Cmp_Padre] NVARCHAR(MAX) NULL,
    [CmpBase] NVARCHAR(MAX) NULL,
    [Tab_Bng] INT NULL,
    [Rel_Def] NVARCHAR(1) NULL,
    [Documentacion] NVARCHAR(MAX) NULL,
    [Formula] NVARCHAR(MAX) NULL,
    [Oculto] NVARCHAR(MAX) NULL,
    [Llave] NVARCHAR(MAX) NULL,
    [O_Num] NVARCHAR(1) NULL,
    [OrdenCalculo] INT NULL,
    [Page_Index] INT NULL,
    [Letra] NVARCHAR(MAX) NULL,
    [LinkBook] INT NULL,
    [LinkVista] INT NULL,
    [SoloLectura] NVARCHAR(MAX) NULL,
    [FuncionAutomatica] NVARCHAR(MAX) NULL,
    [FuncionEsp] NVARCHAR(MAX) NULL,
    [ValidacionEsp] NVARCHAR(MAX) NULL,
    [Valida] NVARCHAR(MAX) NULL,
    [Idx_Tab] INT NULL,
    [Coord_X] INT NULL,
    [Coord_Y] INT NULL,
    [Width] INT NULL,
    [Totalizable] BIT NULL,
    [Cve_Doc] INT NULL,
    [Tipo_Sec] NVARCHAR(1) NULL,
    [Nombre] NVARCHAR(MAX) NULL,
    [DefValue] NVARCHAR(MAX) NULL,
    [EnvironmentVariable] INT NULL,
    [Unico] NVARCHAR(1) NULL,
    [DisplayFormat] NVARCHAR(MAX) NULL,
    [FunctionInParameters] NVARCHAR(MAX) NULL,
    [FunctionOutParameters] NVARCHAR(MAX) NULL,
    [ActualizaChecka] BIT NULL
)
GO

CREATE TABLE [DOC_CVE02] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [Description] NVARCHAR(MAX) NULL,
    [SectionType] NVARCHAR(1) NULL,
    [IsMandatory] BIT NULL,
    [HelpId] INT NULL,
    [HelpName] NVARCHAR(MAX) NULL,
    [ParentField] NVARCHAR(MAX) NULL,
    [FilterField] NVARCHAR(MAX) NULL,
    [BindingTable] INT NULL,
    [BindingBookName] NVARCHAR(MAX) NULL,
    [BindingField] NVARCHAR(MAX) NULL,
    [IsKeyField] BIT NULL,
    [TemplateId] INT NULL,
    [FieldType] NVARCHAR(MAX) NULL,
    [Hide] BIT NULL,
    [ActualizaChecka] BIT NULL,
    [IsPassword] BIT NULL,
    [PasswordTable] INT NULL,
    [Length] INT NULL,
    [Validation] NVARCHAR(MAX) NULL,
    [TabIndex] INT NULL,
    [BaseField] INT NULL,
    [WebService] NVARCHAR(MAX) NULL,
    [Unique] BIT NULL,
    [Multiple] BIT NULL,
    [Formula] NVARCHAR(MAX) NULL,
    [Letter] NVARCHAR(MAX) NULL,
    [CalculationOrder] INT NULL,
    [ReadOnly] BIT NULL,
    [Definitive] BIT NULL,
    [FieldName] NVARCHAR(MAX) NULL,
    [Documentation] NVARCHAR(MAX) NULL,
    [SpecialValidation] NVARCHAR(MAX) NULL,
    [SpecialFunction] NVARCHAR(MAX) NULL,
    [AutomaticSpecialFunction] BIT NULL,
    [LinkToBook] INT NULL,
    [LinkToBookName] NVARCHAR(MAX) NULL,
    [View] INT NULL,
    [DefaultValue] NVARCHAR(MAX) NULL,
    [HourType] BIT NULL,
    [PageIndex] INT NULL,
    [Coord_X] INT NULL,
    [Coord_Y] INT NULL,
    [Width] INT NULL,
    [IsTotalizable] BIT NULL,
    [MultiLine] BIT NULL,
    [IsEmail] BIT NULL,
    [EnvironmentVariable] INT NULL,
    [DisplayFormat] NVARCHAR(MAX) NULL,
    [FunctionInParameters] NVARCHAR(MAX) NULL,
    [FunctionOutParameters] NVARCHAR(MAX) NULL
)
GO

-- The reports (CLS_Conf_ReportesDAL, CLS_ReportBAL: the satellites' installers register theirs with
-- CLS_ReportBAL.Save and their questions; a report runs through the procedure usp_RPT_<Id> made from
-- its SQL) and the questions a report asks before it runs (CLS_ReportQuestionDAL).
CREATE TABLE [CONF_REPORTES] (
    [ID] INT IDENTITY(1,1) PRIMARY KEY,
    [NOMBRE] NVARCHAR(MAX) NULL,
    [CADENA] NVARCHAR(MAX) NULL,
    [IsBasic] BIT NULL,
    [SENTENCIASQL] NVARCHAR(MAX) NULL,
    [REPORTEX] BIT NULL,
    [TABLERO] INT NULL,
    [STOREDPROC] NVARCHAR(MAX) NULL,
    [ESTATUS] BIT NULL,
    [COMMON_TEMPLATE] BIT NULL,
    [GENERATEXLS] BIT NULL,
    [GENERATEXML] BIT NULL,
    [IdMailHelp] INT NULL,
    [Description] NVARCHAR(MAX) NULL,
    [ReportType] INT NULL,
    [ActualizarPorChk] BIT NULL
)
GO

CREATE TABLE [REPORT_QUESTIONS] (
    [ID] INT IDENTITY(1,1) PRIMARY KEY,
    [VARIABLE] NVARCHAR(MAX) NULL,
    [FilterPrompt] NVARCHAR(MAX) NULL,
    [TIPO_DATO] NVARCHAR(MAX) NULL,
    [TABLADATO] NVARCHAR(MAX) NULL,
    [CAMPO] NVARCHAR(MAX) NULL,
    [CompareOperator] NVARCHAR(MAX) NULL,
    [DEFVALUE] NVARCHAR(MAX) NULL,
    [ID_CONF] INT NULL,
    [HELPID] INT NULL,
    [EnvironmentVariable] INT NULL,
    [SoloLectura] BIT NULL,
    [Obligatorio] BIT NULL,
    [FiltroPadre] NVARCHAR(MAX) NULL,
    [AyudaMultiple] BIT NULL
)
GO

-- Files kept for a record of the book database (CLS_FileAttach): a report's layout (ProgramSec
-- SrcRpt, SrcDxRpt, SrcXLSPublish, dbCONF_REPORTES) or a book's file, by section and record Id.
CREATE TABLE [FileData] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [FileName] NVARCHAR(MAX) NULL,
    [FileData] VARBINARY(MAX) NULL,
    [FileSize] INT NULL,
    [AttachDate] DATETIME NULL,
    [ContentType] NVARCHAR(MAX) NULL,
    [ProgramSec] NVARCHAR(MAX) NULL,
    [IdSec] INT NULL
)
GO

-- The views over books (CLS_VIEW, described like a template) and the help look-ups (CLS_HELP,
-- CLS_TAB_EST: up to six fields of a table, the first given back).
CREATE TABLE [VIEW_DOC] (
    [Cve_Doc] INT IDENTITY(1,1) PRIMARY KEY,
    [Desc_Doc] NVARCHAR(MAX) NULL,
    [Cve_Bloq] INT NULL,
    [Common_Template] INT NULL,
    [PlantillaPadre] INT NULL,
    [Alto_Pnlenc] INT NULL,
    [Estatus] NVARCHAR(1) NULL,
    [Ult_Acc] DATETIME NULL,
    [Ult_Pasw] NVARCHAR(MAX) NULL,
    [Version] NVARCHAR(MAX) NULL
)
GO

CREATE TABLE [TabEst] (
    [Tab_id] INT IDENTITY(1,1) PRIMARY KEY,
    [Clave] NVARCHAR(MAX) NULL,
    [Descrip] NVARCHAR(MAX) NULL,
    [TabNom] NVARCHAR(MAX) NULL,
    [Campo1] NVARCHAR(MAX) NULL,
    [Campo2] NVARCHAR(MAX) NULL,
    [Campo3] NVARCHAR(MAX) NULL,
    [Campo4] NVARCHAR(MAX) NULL,
    [Campo5] NVARCHAR(MAX) NULL,
    [Campo6] NVARCHAR(MAX) NULL,
    [Header1] NVARCHAR(MAX) NULL,
    [Header2] NVARCHAR(MAX) NULL,
    [Header3] NVARCHAR(MAX) NULL,
    [Header4] NVARCHAR(MAX) NULL,
    [Header5] NVARCHAR(MAX) NULL,
    [Header6] NVARCHAR(MAX) NULL,
    [BLQMulti] INT NULL,
    [FilterId] INT NULL,
    [Estatus] INT NULL
)
GO

-- Notes on a document's field (CLS_NOTAS_CAMPO), files kept in a document's field
-- (CLS_FileFieldAttachmentDAO) and the file of a temporary Crystal report (CLS_FileAttach).
CREATE TABLE [NOTAS_CAMPO] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [Cve_Bloq] INT NULL,
    [Num_Doc] INT NULL,
    [Campo] NVARCHAR(MAX) NULL,
    [Tipo_Sec] NVARCHAR(MAX) NULL,
    [Renglon] INT NULL,
    [Nota] NVARCHAR(MAX) NULL
)
GO

CREATE TABLE [FileFieldAttachment] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [FileName] NVARCHAR(MAX) NULL,
    [FileSize] DECIMAL(18, 6) NULL,
    [FileData] VARBINARY(MAX) NULL,
    [UploadDate] DATETIME NULL,
    [ContentType] NVARCHAR(MAX) NULL,
    [BookId] INT NULL,
    [SectionType] NVARCHAR(MAX) NULL,
    [RowId] INT NULL,
    [UserInitials] NVARCHAR(MAX) NULL,
    [FieldName] NVARCHAR(MAX) NULL
)
GO

CREATE TABLE [Ef_TempCrystal] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [FileData] VARBINARY(MAX) NULL
)
GO

-- Where a virtual book takes its data from (CLS_Conf_TransfVirtual) and how a worksheet's columns
-- go into it (CLS_FILE_VIRTUAL_CNF_DATA, one row per column).
CREATE TABLE [CONF_TRANSFVIRTUAL] (
    [UId] INT IDENTITY(1,1) PRIMARY KEY,
    [UseFile] INT NULL,
    [UCve_bloq] INT NULL,
    [UServidor] NVARCHAR(MAX) NULL,
    [UUsuario] NVARCHAR(MAX) NULL,
    [UPassword] NVARCHAR(MAX) NULL,
    [UDatabase] NVARCHAR(MAX) NULL,
    [UTableSchema] NVARCHAR(MAX) NULL,
    [UTable] NVARCHAR(MAX) NULL,
    [UKeyCol] NVARCHAR(MAX) NULL,
    [UTabEquiv] NVARCHAR(MAX) NULL,
    [UStoredProcedure] NVARCHAR(MAX) NULL,
    [UAvanceAct] INT NULL,
    [FileName] NVARCHAR(MAX) NULL,
    [WorkSheet] NVARCHAR(MAX) NULL,
    [Protocolo] NVARCHAR(MAX) NULL,
    [Puerto] INT NULL,
    [Service_Name] NVARCHAR(MAX) NULL,
    [ProveedorBD] INT NULL
)
GO

CREATE TABLE [FILE_VIRTUAL_CNF] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [BookCode] INT NULL,
    [BookName] NVARCHAR(MAX) NULL,
    [TemplateCode] INT NULL,
    [WorkSheetName] NVARCHAR(MAX) NULL,
    [LastImportDate] DATETIME NULL,
    [LastFileImported] NVARCHAR(MAX) NULL,
    [ColumnCode] INT NULL,
    [ColumnName] NVARCHAR(MAX) NULL,
    [ColumnType] NVARCHAR(MAX) NULL,
    [IncludeColumn] NVARCHAR(MAX) NULL,
    [KeyColumn] NVARCHAR(MAX) NULL,
    [OriginalName] NVARCHAR(MAX) NULL
)
GO

-- The dashboards (CLS_EFCONF20), their columns (CLS_DashBoard_ColumnConfiguration) and the
-- questions they ask (CLS_DashboardQuestionDAL).
CREATE TABLE [EFCONF20] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [Nombre20] NVARCHAR(MAX) NULL,
    [Menu20] INT NULL,
    [ForRep20] NVARCHAR(MAX) NULL,
    [Cvebloq20] INT NULL,
    [NomRep20] NVARCHAR(MAX) NULL,
    [Procedure20] NVARCHAR(MAX) NULL,
    [BloqDet20] INT NULL,
    [VistaDet20] INT NULL,
    [ColNumDoc20] NVARCHAR(MAX) NULL,
    [RutaXls20] NVARCHAR(MAX) NULL,
    [XlsFormateado20] NVARCHAR(MAX) NULL,
    [AttachFormateado20] BIT NULL,
    [Prompt20] NVARCHAR(MAX) NULL,
    [Estatus] NVARCHAR(MAX) NULL,
    [AllowZeros] BIT NULL,
    [crystalReports] NVARCHAR(MAX) NULL,
    [maximoDetalleElnoroERP] BIT NULL,
    [idReportElnoroERP] INT NULL
)
GO

CREATE TABLE [DASHBOARD_COLUMNS] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [DashBoardId] INT NULL,
    [ColumnName] NVARCHAR(MAX) NULL,
    [DescriptionColumn] NVARCHAR(MAX) NULL,
    [ColumnType] INT NULL
)
GO

CREATE TABLE [DASHBOARD_QUESTIONS] (
    [ID] INT IDENTITY(1,1) PRIMARY KEY,
    [VARIABLE] NVARCHAR(MAX) NULL,
    [FilterPrompt] NVARCHAR(MAX) NULL,
    [TIPO_DATO] NVARCHAR(MAX) NULL,
    [TABLADATO] NVARCHAR(MAX) NULL,
    [CAMPO] NVARCHAR(MAX) NULL,
    [CompareOperator] NVARCHAR(MAX) NULL,
    [DEFVALUE] NVARCHAR(MAX) NULL,
    [ID_CONF] INT NULL,
    [HELPID] INT NULL,
    [EnvironmentVariable] INT NULL,
    [SoloLectura] BIT NULL,
    [Obligatorio] BIT NULL,
    [FiltroPadre] NVARCHAR(MAX) NULL,
    [AyudaMultiple] BIT NULL
)
GO

-- The saved filters of a template's documents (CLS_TemplateFilters) and their fields.
CREATE TABLE [TEMPLATE_FILTERS] (
    [FilterId] INT IDENTITY(1,1) PRIMARY KEY,
    [TemplateId] INT NULL,
    [FilterDescription] NVARCHAR(MAX) NULL,
    [FilterSelection] NVARCHAR(MAX) NULL,
    [ModifiedQuery] NVARCHAR(MAX) NULL
)
GO

CREATE TABLE [TEMPLATE_FILTER_DETAIL] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [VariableName] NVARCHAR(MAX) NULL,
    [Concatena] NVARCHAR(MAX) NULL,
    [FieldName] NVARCHAR(MAX) NULL,
    [FieldDescription] NVARCHAR(MAX) NULL,
    [FieldBookType] NVARCHAR(MAX) NULL,
    [SectionType] NVARCHAR(MAX) NULL,
    [Operator] NVARCHAR(MAX) NULL,
    [DefValue] NVARCHAR(MAX) NULL,
    [Ask] BIT NULL,
    [EnvironmentVariable] INT NULL,
    [SoloLectura] BIT NULL,
    [Obligatorio] BIT NULL,
    [FieldHelpId] INT NULL,
    [FilterId] INT NULL
)
GO

-- The engine's session variables (CLS_SESS_VARS over CLS_SESSVARS_HDR and CLS_SESSVARS_DET) and the
-- workspace of a report session (CLS_SessWorkSpace).
CREATE TABLE [SESSVARS_HDR] (
    [Session_Id] INT IDENTITY(1,1) PRIMARY KEY,
    [Create_Date] DATETIME NULL,
    [Create_User] NVARCHAR(MAX) NULL,
    [Session_Status] INT NULL
)
GO

CREATE TABLE [SESSVARS_DET] (
    [Det_Id] INT IDENTITY(1,1) PRIMARY KEY,
    [Session_Id] INT NULL,
    [Var_Name] NVARCHAR(MAX) NULL,
    [Var_Value] NVARCHAR(MAX) NULL
)
GO

CREATE TABLE [ebk_sessworkspace] (
    [ID] INT IDENTITY(1,1) PRIMARY KEY,
    [WSREPORT_ID] INT NULL,
    [USER_INI] NVARCHAR(50) NULL,
    [CHAIN] NVARCHAR(2000) NULL,
    [CHAIN1] NVARCHAR(2000) NULL,
    [CHAIN2] NVARCHAR(2000) NULL,
    [SQLSTATEMENT] NVARCHAR(2000) NULL,
    [SQLST1] NVARCHAR(2000) NULL,
    [SQLST2] NVARCHAR(2000) NULL,
    [ACTUAL_PROMPTS] NVARCHAR(MAX) NULL,
    [FILTER_SELECTION] NVARCHAR(MAX) NULL,
    [ADITIONAL_INFO1] NVARCHAR(MAX) NULL,
    [ADITIONAL_INFO2] NVARCHAR(MAX) NULL,
    [ADITIONAL_INFO3] NVARCHAR(MAX) NULL
)
GO

-- The CRM lists: which master book a list book reads (CLS_CRM_LISTCATALOG) and the master's fields
-- it shows (CLS_CRM_LISTMASTERFIELDS); the field relations of a template's complementary control
-- (CLS_ComplementaryTemplateControls.GetControlRelations).
CREATE TABLE [CRM_LISTCATALOG] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [ListBookId] INT NULL,
    [MasterBookId] INT NULL
)
GO

CREATE TABLE [CRM_LISTMASTERFIELDS] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [ListBookId] INT NULL,
    [FieldName] NVARCHAR(MAX) NULL,
    [BookName] NVARCHAR(MAX) NULL
)
GO

CREATE TABLE [COMPLEMENTARY_CONTROL_RELATIONS] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [ControlId] INT NULL,
    [BookSourceField] NVARCHAR(MAX) NULL,
    [TargetPrompt] NVARCHAR(MAX) NULL
)
GO

-- The folio count of each book as a satellite's list import leaves it (BlackListsNET
-- CLS_DownloadDAL.UpdateFolioActual: TotalFolios and LastUpdated by BookName).
CREATE TABLE [Books] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [BookName] NVARCHAR(255) NULL,
    [TotalFolios] INT NULL,
    [LastUpdated] DATETIME NULL
)
GO

-- BlackListsNET's A69 consultation table (CLS_Articulo69DAL, which names it BLST_A69_Consulta): the
-- concatenated supplier and client columns whose width and collation its installer changes
-- (AlaterBook69).
CREATE TABLE [BLST_A69_Consulta] (
    [PROVCONCAT] VARCHAR(2000) NULL,
    [PROVRAZONSOC] VARCHAR(2000) NULL,
    [SUPPRAZONSOC] VARCHAR(2000) NULL,
    [SUPPCONCAT] VARCHAR(2000) NULL,
    [SUPPDIV] VARCHAR(2000) NULL,
    [SUPPRAZONSOCXML] VARCHAR(2000) NULL
)
GO

-- The fields registered per book by name (CLS_MailTemplateDAO.CheckFields counts the mail templates'
-- rows, Id_Book being the book's name, and checks their columns only when it finds some).
CREATE TABLE [cf_tb_fields] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [Id_Book] NVARCHAR(255) NULL
)
GO

-- The e-mail templates' system book EmailTemplate_Sist (CoreFoundation's CLS_EmailTemplate, read by name by the
-- satellites' notifications and windows), which no installer makes: its header table as the book's data class makes
-- it, the fixed columns and the template's; SATProcess's installer widens Body to NVARCHAR(MAX).
CREATE TABLE [EmailTemplate_Sist] (
    [CVE_ENC] INT NULL, [CVE_BLOQ] INT NULL, [Num_Doc] INT NOT NULL PRIMARY KEY, [FHA_ALTA] DATETIME NULL, [FHA_CAMBIO] DATETIME NULL,
    [USUARIO] NVARCHAR(50) NULL, [ULTIMOUSR] NVARCHAR(50) NULL, [ACTUALIZADO] BIT NULL, [NUMDOCPADRE] INT NULL, [BLQPADRE] INT NULL,
    [CONT_ENC] INT NULL, [Dato_Id] INT NULL, [Assem_Status] INT NOT NULL DEFAULT 0, [Id] AS ([Num_Doc]),
    [EmailTemplate_Sist_Id] AS ([Num_Doc]), [Doc_Cve_Doc] AS ([Num_Doc]), [Bok_Cve_Bol] AS ([CVE_BLOQ]),
    [Name] NVARCHAR(4000) NULL, [EmailSender] NVARCHAR(4000) NULL, [DisplayName] NVARCHAR(4000) NULL, [Subject] NVARCHAR(4000) NULL,
    [Body] NVARCHAR(4000) NULL, [ProgramSec] NVARCHAR(4000) NULL, [IdSec] INT NULL, [SendViaWebService] BIT NULL
)
GO

-- The users' restrictions that Guardata's and Facturak's lists of gMaestra read by the signed-in user's initials
-- (CLS_gMaestraDAL: Usuarios' RestringirSerie and RestringirRFC; USUARIOS' IDGRUPO and SERIEPUNTOVENTA, joined to
-- GRUPOS' ID and ESADMIN). SQL Server's names are case-insensitive, so Usuarios and USUARIOS are one table. A user
-- with no row is restricted by nothing.
CREATE TABLE [Usuarios] (
    [Iniciales] NVARCHAR(50) NULL,
    [RestringirSerie] BIT NULL,
    [RestringirRFC] BIT NULL,
    [IDGRUPO] INT NULL,
    [SERIEPUNTOVENTA] NVARCHAR(50) NULL
)
GO

CREATE TABLE [GRUPOS] (
    [ID] INT IDENTITY(1,1) PRIMARY KEY,
    [ESADMIN] BIT NULL
)
GO

-- The mail templates' book cf_tb_mail_template (Facturak's CLS_MailTemplateDAO, one template per receipt type, written by
-- the installers' VerifyDefaultTemplatesCfg): the fixed columns and the columns the data class reads and writes, which
-- its CheckFields adds only where cf_tb_fields registers the book.
CREATE TABLE [cf_tb_mail_template] (
    [CVE_ENC] INT NULL, [CVE_BLOQ] INT NULL, [Num_Doc] INT NOT NULL PRIMARY KEY, [FHA_ALTA] DATETIME NULL, [FHA_CAMBIO] DATETIME NULL,
    [USUARIO] NVARCHAR(50) NULL, [ULTIMOUSR] NVARCHAR(50) NULL, [ACTUALIZADO] BIT NULL, [NUMDOCPADRE] INT NULL, [BLQPADRE] INT NULL,
    [CONT_ENC] INT NULL, [Dato_Id] INT NULL, [Assem_Status] INT NOT NULL DEFAULT 0, [Id] AS ([Num_Doc]),
    [cf_tb_mail_template_Id] AS ([Num_Doc]), [Doc_Cve_Doc] AS ([Num_Doc]), [Bok_Cve_Bol] AS ([CVE_BLOQ]),
    [Id_Mail_Template] INT NULL, [Operation_Type] INT NULL, [DisplayName] NVARCHAR(100) NULL, [Email] NVARCHAR(150) NULL,
    [Subject] NVARCHAR(200) NULL, [Body] NVARCHAR(MAX) NULL, [Send_Pdf_File] INT NULL, [Send_Xml_File] INT NULL,
    [Send_By_WebService] INT NULL, [Send_By_Outlook] INT NULL, [Send_Id_Report] INT NULL
)
GO
