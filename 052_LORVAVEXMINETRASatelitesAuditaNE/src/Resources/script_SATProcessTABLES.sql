-- script_SATProcessTABLES: the SAT portal process's tables in the books' database, written from CLS_SATProcess_DAL:
-- SATProcess holds one row per process (the columns of CLS_SATProcess_Info, which InsertProcess writes by name; its Id
-- is the identity ProcessId), SATProcessCFDI the CFDI found and SATProcessCANC the cancelled ones (the columns of the
-- tables CLS_SATProcess bulk-copies).
IF OBJECT_ID('SATProcess') IS NULL
CREATE TABLE SATProcess (
    ProcessId INT IDENTITY(1,1) PRIMARY KEY,
    ProcessUser NVARCHAR(100), InitialDate DATETIME, FinalDate DATETIME, StartOn DATETIME, EndOn DATETIME,
    SaveInvoice BIT, SaveReceived BIT, Complement NVARCHAR(MAX),
    SearchFinished BIT, DownloadFinished BIT, ImportFinished BIT, ImportFinished2 BIT,
    AmountFind INT, AmountDownload INT, AmountImport INT,
    Overwrite BIT, ImportClients BIT, ImportSuppliers BIT, ImportEmployes BIT, ImportProducts BIT,
    ImportSuplierProduct BIT, ImportEmployesProduct BIT, Cookie NVARCHAR(MAX), KeepFiles BIT,
    RetryImport INT, RetryImportReceived INT, CFDIStatus NVARCHAR(50), CancellationStatus NVARCHAR(50),
    Comments NVARCHAR(MAX))
IF OBJECT_ID('SATProcessCFDI') IS NULL
CREATE TABLE SATProcessCFDI (
    SessionId INT, UUID NVARCHAR(50), URL NVARCHAR(MAX), CFDIType INT,
    Downloaded INT, Imported INT, Cancelled INT, DateCancellation DATETIME)
IF OBJECT_ID('SATProcessCANC') IS NULL
CREATE TABLE SATProcessCANC (
    SessionId INT, UUID NVARCHAR(50), EmisorRFC NVARCHAR(20), EmisorRS NVARCHAR(300), ReceptorRFC NVARCHAR(20),
    ReceptorRS NVARCHAR(300), FechaEmision DATETIME, FechaTimbrado DATETIME, Total DECIMAL(18,6),
    TipoComprobante NVARCHAR(20), FechaCancelacion DATETIME)
