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

-- The option types of the menu (CLS_EXEC02, CLS_OptionType): GRP1 is the type's name (EXE, BOOK,
-- REPORTE...), PATH the folder its programs are in; CLS_EXEC_MENU_OPTIONS runs an option by it.
CREATE TABLE EXEC02 (
    Id INT IDENTITY(1,1) PRIMARY KEY,
    GRP1 NVARCHAR(50) NULL,
    PATH NVARCHAR(255) NULL,
    ICON NVARCHAR(255) NULL
)
GO

-- CoreFoundation (CLS_Bitacora, CLS_MENU, CLS_SatelliteBAL): the Estuder audit log, the option menu
-- (DBNIVMEN00 entries, DBDBFILE01 the program each option runs) and the installed satellites.

-- Bitacora is also where the Estuder program's errors go (Funciones.push_error_ writes Folio...
-- Terminal to CONN_STRING_SIST, which the program points at this database).
CREATE TABLE [Bitacora] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [UserBita] INT NULL,
    [FhaBita] DATETIME NULL,
    [TipoBita] INT NULL,
    [DescBita] NVARCHAR(MAX) NULL,
    [NetBita] NVARCHAR(MAX) NULL,
    [Folio] INT NULL,
    [Hora] NVARCHAR(20) NULL,
    [Fecha] DATETIME NULL,
    [Tipo] INT NULL,
    [Eventos] NVARCHAR(MAX) NULL,
    [Terminal] NVARCHAR(100) NULL
)
GO

-- Who may open each menu item (CLS_MenuPermitions): OwnerType U (user initials), P (position code)
-- or G (group code), Permition 1 grants and 0 denies.
CREATE TABLE [PERMISOSMENU] (
    [OwnerType] NVARCHAR(1) NOT NULL,
    [OwnerCode] NVARCHAR(50) NULL,
    [NivMen00Id] INT NOT NULL,
    [Permition] BIT NOT NULL
)
GO

CREATE TABLE [DBNIVMEN00] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [IdPadre00] INT NULL,
    [Claves00] NVARCHAR(MAX) NULL,
    [UniqueName00] NVARCHAR(MAX) NULL,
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


-- The client configuration (CoreFoundation CLS_CONFIG99, CLS_ClientConfiguration): one general row
-- (UserName empty) and optionally one per user; the main window reads its culture and theme.
CREATE TABLE [dbCONFIG99] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [Nombre] NVARCHAR(MAX) NULL,
    [Direccion] NVARCHAR(MAX) NULL,
    [RazonSocial] NVARCHAR(MAX) NULL,
    [NombreImg] NVARCHAR(MAX) NULL,
    [Image] VARBINARY(MAX) NULL,
    [SmtpServer] NVARCHAR(MAX) NULL,
    [SmtpPort] INT NULL,
    [SmtpLogin] NVARCHAR(MAX) NULL,
    [SmtpPass] NVARCHAR(MAX) NULL,
    [SmtpSSL] BIT NULL,
    [AdministratorEmail] NVARCHAR(MAX) NULL,
    [RespAvisos] BIT NULL,
    [BackupNotificationDays] INT NULL,
    [RespDirect] NVARCHAR(MAX) NULL,
    [BackupFrecuency] INT NULL,
    [LogoFileName] NVARCHAR(MAX) NULL,
    [LogoFileData] VARBINARY(MAX) NULL,
    [IsProxy] BIT NULL,
    [ProxyServer] NVARCHAR(MAX) NULL,
    [ProxyPort] INT NULL,
    [ProxyDomain] NVARCHAR(MAX) NULL,
    [ProxyLogin] NVARCHAR(MAX) NULL,
    [ProxyPass] NVARCHAR(MAX) NULL,
    [IsTraining] BIT NULL,
    [LastProductionProjectId] INT NULL,
    [OptionTypeId] INT NULL,
    [UserName] NVARCHAR(MAX) NULL,
    [CultureFormat] NVARCHAR(MAX) NULL,
    [Theme] NVARCHAR(MAX) NULL,
    [SendStatistics] BIT NULL
)
GO

-- The general row, empty until the client configuration is filled in.
INSERT INTO [dbCONFIG99] ([UserName]) VALUES (N'')
GO

-- The installed Estuder version (CoreFoundation Estuder CLS_ProductInfo, one row), which the last step
-- of the project check writes and the main window reads when the user switches project.
CREATE TABLE [PRODUCT_INFO] (
    [Id] INT IDENTITY(1,1) PRIMARY KEY,
    [EstuderVersion] NVARCHAR(50) NULL
)
GO


-- ===== Book engine catalogue (CoreFoundation; branch schema) =====
-- The ribbon of the main windows (Estuder.DataLayer.CLS_RibbonConfiguration, on the Estuder
-- connection): pages (FN_ItemType 0), their groups (1) and the groups' elements (2), which point at
-- a menu option (FN_ItemId, DBNIVMEN00); FN_Code is the program the entry belongs to. The
-- satellites' installers add theirs (RibbonAddPage/Group/Items).
CREATE TABLE [RIBBON_CONFIG] (
    [FN_Id] INT IDENTITY(1,1) PRIMARY KEY,
    [FN_Parent_Id] INT NOT NULL DEFAULT 0,
    [FN_Name] NVARCHAR(255) NULL,
    [FN_ItemId] INT NULL,
    [FN_Order] INT NULL,
    [FN_ItemType] INT NOT NULL DEFAULT 0,
    [FN_Code] NVARCHAR(255) NULL,
    [FN_ItemChildren] INT NOT NULL DEFAULT 0,
    [Orden] AS ([FN_Order])
)
GO

-- The ribbon and the menu options as the programs list them (RibbonConfiguration.GetSimpleTable:
-- Id, ParentId, Descripcion, CodigoPrograma and TipoItem of each ribbon entry, MNU_ID its Id) and
-- the menu option a ribbon element points at, found by program and caption
-- (GetOptionMenu(Opcion, ProgramCode): FN_VisiblePantalla where FN_ProgramCode and FN_IdPantalla);
-- each ribbon entry also under the names the satellites' installers read (CancelaNET's
-- CLS_Cancelacion_CHK: PARENT_ID, CAPTION, PROGRAM_CODE, ITEM_TYPE, Option_Menu_Id the option it
-- points at; Option_Menu_Assembly_Parameter, a page's name in an older ribbon, stands in no table).
CREATE VIEW [PA_VISTA_PANTALLAS_AYUDA] AS
SELECT [FN_Id] AS [Id], [FN_Id] AS [MNU_ID], [FN_Parent_Id] AS [ParentId], [FN_Name] AS [Descripcion], [FN_Code] AS [CodigoPrograma],
       [FN_ItemType] AS [TipoItem], CAST(NULL AS INT) AS [FN_VisiblePantalla], CAST(NULL AS NVARCHAR(MAX)) AS [FN_IdPantalla],
       CAST(NULL AS NVARCHAR(MAX)) AS [FN_ProgramCode], [FN_Parent_Id] AS [PARENT_ID], [FN_Name] AS [CAPTION], [FN_Code] AS [PROGRAM_CODE],
       [FN_ItemType] AS [ITEM_TYPE], [FN_ItemId] AS [Option_Menu_Id], CAST(NULL AS NVARCHAR(MAX)) AS [Option_Menu_Assembly_Parameter]
FROM [RIBBON_CONFIG]
UNION ALL
SELECT CAST(NULL AS INT), CAST(NULL AS INT), CAST(NULL AS INT), CAST(NULL AS NVARCHAR(255)), CAST(NULL AS NVARCHAR(255)), CAST(NULL AS INT),
       [Id], [Opcion00], [ProgramCode00], NULL, NULL, NULL, NULL, NULL, NULL
FROM [DBNIVMEN00]
GO

-- The variables each module keeps (Estuder.DataLayer.CLS_ModuleVariablesDAL, on the Estuder
-- connection), by module and name.
CREATE TABLE [MODULE_VARS] (
    [MODULE_NAME] NVARCHAR(MAX) NULL,
    [VAR_NAME] NVARCHAR(MAX) NULL,
    [VAR_DESC] NVARCHAR(MAX) NULL,
    [VAR_TYPE] NVARCHAR(MAX) NULL,
    [CREATE_DATE] DATETIME NULL,
    [VAR_MODE] NVARCHAR(MAX) NULL
)
GO

-- The option types the satellites' installers give their menu options (CLS_MENU.CreateMenuOption
-- finds the type by name and creates no option when it is missing); PATH, the folder of a type's
-- programs, is set at installation (empty: the program's own folder).
INSERT INTO [EXEC02] ([GRP1], [PATH], [ICON]) VALUES (N'EXE', N'', N''), (N'custom', N'', N''), (N'FormProcess', N'', N''),
    (N'FormLogicProcess', N'', N''), (N'REPORTE', N'', N''), (N'DASHBOARD', N'', N''), (N'INTEGRADOR', N'', N''), (N'LISTA', N'', N''),
    (N'SUBSET', N'', N''), (N'OLAPCUBE', N'', N''), (N'BOOK', N'', N''), (N'DLL', N'', N''), (N'WEB', N'', N'')
GO
