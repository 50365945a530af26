-- Database Pass: users, positions, groups and rights. Read at sign-in (CLS_USUARIO.ExistUsuario_,
-- GetUsuaurioByLogin_ from Forms.Login and the programs' starts) and by the permission checks
-- behind the menus (CLS_PERMISOS, CLS_SISTEMA, CLS_GROUP.GroupsIdsByUserId).

CREATE TABLE dbTABPASS (
    ID INT IDENTITY(1,1) PRIMARY KEY,
    INICPW NVARCHAR(10) NOT NULL,
    NOMBREPW NVARCHAR(100) NULL,
    LOGIN NVARCHAR(50) NOT NULL,
    PASET NVARCHAR(500) NULL,
    PUESTO INT NULL,
    NIVEL INT NULL,
    DIAINI INT NULL,
    DIAFIN INT NULL,
    HORAINI DATETIME NULL,
    HORAFIN DATETIME NULL,
    DIAS NVARCHAR(7) NULL,
    EMAIL NVARCHAR(100) NULL,
    CODIGO NVARCHAR(20) NULL,
    IDJEFE INT NULL,
    USAR_EMAIL INT NULL,
    TELEFONO NVARCHAR(30) NULL,
    ADGUID NVARCHAR(40) NULL
)
GO

CREATE TABLE DBTABPUESS (
    ID INT IDENTITY(1,1) PRIMARY KEY,
    CVEPUESS NVARCHAR(20) NOT NULL
)
GO

CREATE TABLE DBGROUPS (
    ID INT IDENTITY(1,1) PRIMARY KEY,
    GROUP_NAME NVARCHAR(50) NOT NULL
)
GO

CREATE TABLE DBREL_GROUP_USER (
    INICPW NVARCHAR(10) NOT NULL,
    GROUP_NAME NVARCHAR(50) NOT NULL
)
GO

CREATE TABLE RelWebUsersGroup (
    Id INT NOT NULL,
    IdGrupo INT NOT NULL
)
GO

-- One row per right of a subsystem (CLS_SISTEMA lists the subsystems from here); CoreFoundation's
-- ABCP CLS_Permission writes them with their description.
CREATE TABLE tb_rights (
    ID INT IDENTITY(1,1) PRIMARY KEY,
    SISTEMAID INT NOT NULL,
    rightid INT NOT NULL,
    DESPERMIT NVARCHAR(200) NULL
)
GO

-- The rights granted to a user, a group and a position: CLS_PERMISOS writes
-- (owner, subsystem, right, 1) and reads id_right by SISTEMAID and owner.
CREATE TABLE tb_user_rights (
    id_user INT NOT NULL,
    SISTEMAID INT NOT NULL,
    id_right INT NOT NULL,
    VALOR INT NOT NULL
)
GO

CREATE TABLE tb_groupsrights (
    id_group INT NOT NULL,
    SISTEMAID INT NOT NULL,
    id_right INT NOT NULL,
    VALOR INT NOT NULL
)
GO

CREATE TABLE tb_position_rights (
    id_position INT NOT NULL,
    SISTEMAID INT NOT NULL,
    id_right INT NOT NULL,
    VALOR INT NOT NULL
)
GO

-- The systems whose rights the programs check (CoreFoundation's ABCP CLS_System: code, description,
-- working folder).
CREATE TABLE SISTEMA (
    ID INT IDENTITY(1,1) PRIMARY KEY,
    CVESIS99 NVARCHAR(100) NOT NULL,
    DESSIS99 NVARCHAR(200) NULL,
    DIRTRA99 NVARCHAR(500) NULL
)
GO

-- The first user: login admin, password admin. PASET holds Funciones.Codifica_("admin"), the
-- encoding CLS_USUARIO compares with (computed by running that function).
INSERT INTO dbTABPASS (INICPW, NOMBREPW, LOGIN, PASET, NIVEL, DIAINI, DIAFIN, DIAS, EMAIL)
VALUES (N'ADM', N'Administrador', N'admin', N'8yH1Ua3+yXuf6qBuzzAQoDpKgUTnVZZMWGk/f9x/1o8ryNSeJH3iv9IHiTPm/CbX1LBCHIo9HFgRq1FEECumRQ==', 1, 1, 31, N'1111111', N'')
GO

-- The projects each user (by initials) may open (CoreFoundation ABCP CLS_ProjectPermit); a user with
-- no rows may open every project.
CREATE TABLE [PROJECT_PERMISSIONS] (
    [NUM_DOC] INT IDENTITY(1,1) PRIMARY KEY,
    [PROJECTKEY] NVARCHAR(MAX) NULL,
    [INICIALES] NVARCHAR(MAX) NULL,
    [PERMIT] BIT NULL,
    [LICENSE] NVARCHAR(MAX) NULL,
    [NIVEL] INT NULL,
    [REPLICATED] BIT NULL
)
GO
