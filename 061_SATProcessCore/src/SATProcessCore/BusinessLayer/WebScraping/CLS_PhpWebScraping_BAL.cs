/*
 * Downloads invoice XML and metadata for one project's company by running an external process
 * through PhpProcess, then imports what it fetched. Each public entry point builds its own
 * temporary folders keyed by a new GUID. Most entry points check a daily download quota, write the
 * FIEL files locally and run the process, retrying once after a session error. They then read the
 * process's text output for markers such as ERROR, METAFILE, TOTAL DOWNLOADED, TOTAL FOUND and
 * SECOND=, and import XMLs or metadata or verify cancellations. A finally block moves the reported
 * metadata file into a per-project folder and deletes the per-run folders.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.IO;
using System.Xml;
using System.Text.RegularExpressions;

using static LORVAVEX.EVRERA.GLOBAL;
using ReaderCFDI.Import;
using ReaderCFDI.Loader;
using ImportCFDI.BusinessLayer;

using SATProcessCore.BusinessLayer;
using SATProcessCore.BusinessLayer.Configuration.AutomaticDownloadParams;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.BusinessLayer.SATWSProcess;
using SATProcessCore.DataLayer.Configuration.AutomaticDownloadParams;
using SATProcessCore.DataLayer.Permissions;
using SATProcessCore.EntityObjects;
using static SATProcessCore.EntityObjects.Enums.SolicitudSAT;
using SATProcessCore.EntityObjects.Historics;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.EntityObjects.SATWSProcess;
using SATProcessCore.EntityObjects.WebScraping;
using SATProcessCore.Global;

using SATDownloaderCore.Classes;
using SATDownloaderCore.Entities;
using SATDownloaderCore.Entities.Enums;

using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace SATProcessCore.BusinessLayer.WebScraping
{
    using Global = SATDownloaderCore.Classes.Global;

    /// <summary>
    /// Holds the project id, both connection strings and the download limit. Each public call
    /// creates its own folders and helper objects, so calls share only these fields and
    /// ScrapingControlBAL.
    /// </summary>
    public class CLS_PhpWebScraping_BAL
    {
        /// <summary>
        /// Falls back to the global system connection string when the constructor gets a blank
        /// value. It is read only by CLS_EnvioSolicitudUsuario in the two ImportMetadata overloads.
        /// </summary>
        private string CentralConnectionString { get; set; }
        /// <summary>
        /// Project database used for company data, general config, XML import, metadata import and
        /// the daily CFDI summaries.
        /// </summary>
        private string ConnectionString { get; set; }
        private int ProjectID { get; set; }
        /// <summary>
        /// Read once in the constructor, so later changes to the download params are not seen by an
        /// existing instance. Used as an exclusive upper bound in DownloadsAvailable,
        /// UpdateScrapingControl and CanDownloadByScrapingProcess.
        /// </summary>
        private int WebScrapingLimit { get; set; }
        /// <summary>
        /// Base for every TEMP folder and the scripts cookie folder. The metadata file name the
        /// process reports is also resolved against it.
        /// </summary>
        private string ExecutionPath { get; set; } = AppDomain.CurrentDomain.BaseDirectory;

        private readonly IPermissions permissions;
        /// <summary>
        /// Passed as the timeout to every RunProcess call, including full CFDI downloads, not only
        /// canceled ones.
        /// </summary>
        private const int MinutesForCanceledProcess = 60;
        /// <summary>
        /// Used when no download-params record exists or its LimiteCfdi is null.
        /// </summary>
        public const int DefaultScrapingLimit = 10000;
        private readonly CLS_ScrapingControl_BAL ScrapingControlBAL;

        public CLS_PhpWebScraping_BAL(int projectId, string connectionString, string centralConnectionString = "")
        {
            ProjectID = projectId;
            ConnectionString = connectionString;
            CentralConnectionString = string.IsNullOrWhiteSpace(centralConnectionString) ? LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString : centralConnectionString;
            permissions = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
            ScrapingControlBAL = new CLS_ScrapingControl_BAL("");
            CLS_AutomaticDownloadParams_BAL automaticDownloadParamsBAL = new CLS_AutomaticDownloadParams_BAL(new CLS_AutomaticDownloadParams_DAL());
            // Example: findOne() returns null, so the null-conditional yields a null int? and
            // GetValueOrDefault gives 10000. If LimiteCfdi is 500, the limit is 500.
            WebScrapingLimit = (automaticDownloadParamsBAL.findOne()?.LimiteCfdi).GetValueOrDefault(DefaultScrapingLimit);
        }

        /// <summary>
        /// Downloads and imports only the listed UUIDs. The UUIDs go to the process through a text
        /// file instead of a date range. The return value is the TOTAL FOUND count from the output,
        /// not the number imported.
        /// </summary>
        public int DownloadAndImportXmlByUUIDs(
            List<string> missingUUIDs,
            DateTime startDate,
            DateTime endDate,
            InvoiceType invoiceType,
            bool onlyCanceled
        )
        {
            // Every per-run folder below ends with this GUID, so parallel runs never write into or
            // delete each other's files.
            string processId = Guid.NewGuid().ToString();
            string metadataFileName = string.Empty;
            // The FIEL folder carries the process id, so concurrent runs for the same project and
            // invoice type do not share it when each run deletes it in its finally block.
            string fielFolder = Path.Combine(Path.GetTempPath(), "Minetra", "PHPDescargas", string.Format("FIEL-{0}", ProjectID), string.Format("{0}-{1}", invoiceType, processId));
            string xmlFolder = Path.Combine(ExecutionPath, "TEMP", "XMLS", string.Format("{0}", ProjectID), string.Format("{0}", invoiceType), processId);
            string errorFolder = Path.Combine(ExecutionPath, "TEMP", "ERRORES", string.Format("{0}", ProjectID), string.Format("{0}", invoiceType), processId);
            string uuidsFilesFolder = Path.Combine(ExecutionPath, "TEMP", "TXTFILES", string.Format("{0}", ProjectID), string.Format("{0}", invoiceType), processId);
            // Not per-run. Metadata files from all runs of this project and invoice type collect
            // here and survive the cleanup in the finally block.
            string metadataFilesFolder = Path.Combine(ExecutionPath, "TEMP", "METADATAFILES", string.Format("{0}", ProjectID), string.Format("{0}", invoiceType));

            try
            {
                Funciones.Log(nameof(DownloadAndImportXmlByUUIDs), "PHP-CFDI_Log");
                Funciones.Log(string.Format("{0}", "Invoice Type: " + invoiceType), "PHP-CFDI_Log");
                Funciones.Log(string.Format("{0}", "Download Canceled: " + onlyCanceled), "PHP-CFDI_Log");
                // Throws before any FIEL download or process start once the saved counter has
                // reached the limit. The catch below wraps the error with the method name.
                CanDownloadByScrapingProcess(ProjectID);
                Global globalConfig = GetGlobalConfig(ProjectID);
                string companyRfc = GetCompanyInformation().Rfc;
                Funciones.Log("Fiel Folder: " + fielFolder, "PHP-CFDI_Log");
                Funciones.Log("XML Folder: " + xmlFolder, "PHP-CFDI_Log");
                Funciones.Log("Error Folder: " + errorFolder, "PHP-CFDI_Log");
                Funciones.Log("UUID's Files Folder: " + uuidsFilesFolder, "PHP-CFDI_Log");
                Funciones.Log("Metadata Files Folder: " + metadataFilesFolder, "PHP-CFDI_Log");
                SQLFunctions sqlFunctions = GetSQLFunctions(globalConfig);
                // The FIEL files must exist before the process starts, because the parameters
                // built below point at fielFolder.
                DownloadFiel(sqlFunctions, fielFolder);
                string uuidFile = CreateUUIDFile(uuidsFilesFolder, missingUUIDs);
                bool emited = invoiceType == InvoiceType.Emited;
                PhpProcess phpProcess = GetPhpProcess(ExecutionPath);
                // Only Emited or Received combined with onlyCanceled gives OnlyCanceled. Example:
                // Received with onlyCanceled false gives Both. Any other invoice type gives Both
                // even with onlyCanceled true.
                DownloadType downloadType = (invoiceType == InvoiceType.Emited || invoiceType == InvoiceType.Received) && onlyCanceled ? DownloadType.OnlyCanceled : DownloadType.Both;
                string uuidParameters = phpProcess.GetUUIDParameters(uuidFile, emited, xmlFolder, fielFolder, downloadType);
                Funciones.Log("UUIDs Parameters: " + uuidParameters, "PHP-CFDI_Log");
                string downloadResult = RunProcess(phpProcess, uuidParameters, companyRfc, MinutesForCanceledProcess);
                Funciones.Log("PHP Result String: " + downloadResult, "PHP-CFDI_Log");
                // Throws on empty output or on any output containing ERROR. A session error
                // reaches this point only if the single retry inside RunProcess also failed.
                ValidateResult(downloadResult);
                // Read right after validation so that the finally block can still move the
                // metadata file if an import step below throws.
                metadataFileName = ExtractMetadataFileName(downloadResult);
                // With the rule above, this branch runs exactly when downloadType is Both.
                if (downloadType == DownloadType.OnlyCfdi || downloadType == DownloadType.Both)
                {
                    // Skips the quota update and the import when the output reports zero
                    // downloaded files.
                    if (!downloadResult.Contains("DOWNLOADED: 0"))
                    {
                        int totalDowloaded = ExtractTotalByOutput(downloadResult, true);
                        // The counter is updated before importing, so downloaded files count
                        // toward the daily limit even if the import then fails.
                        UpdateScrapingControl(ProjectID, totalDowloaded);
                        // ImportXmls returns error text instead of throwing; any non-blank text
                        // becomes an exception that the catch below wraps.
                        string error = ImportXmls(companyRfc, startDate, endDate, xmlFolder, errorFolder, invoiceType);
                        if (!string.IsNullOrWhiteSpace(error))
                        {
                            throw new Exception(error);
                        }
                    }
                }
                if (downloadType == DownloadType.OnlyCanceled || downloadType == DownloadType.Both)
                {
                    // Cancellation checks run only when the process found at least one item.
                    if (!downloadResult.Contains("TOTAL FOUND: 0"))
                    {
                        VerifyCanceled(globalConfig, sqlFunctions, companyRfc, downloadResult);
                    }
                }
                // Returns 0 when the output has no TOTAL FOUND marker.
                return ExtractTotalByOutput(downloadResult, false);
            }
            catch (Exception ex)
            {
                Funciones.Log("PHP Exception: " + ex.Message, "PHP-CFDI_Log");
                // Keeps the original exception as the inner exception and prefixes its message
                // with the method name.
                throw new Exception("DownloadAndImportXmlByUUIDs: " + ex.Message, ex);
            }
            finally
            {
                // Cleanup failures are swallowed so they cannot replace the returned value or the
                // exception already being thrown.
                try
                {
                    // The metadata file sits directly under ExecutionPath, not inside the folders
                    // deleted next, so it is moved separately.
                    MoveMetadataFile(metadataFilesFolder, metadataFileName);
                    DeleteFolder(fielFolder);
                    DeleteFolder(xmlFolder);
                    DeleteFolder(errorFolder);
                    DeleteFolder(uuidsFilesFolder);
                }
                catch (Exception) { }
            }
        }

        /// <summary>
        /// Incident overload: copies each incident's UUID in list order and always runs with
        /// onlyCanceled false, so downloadType becomes Both.
        /// </summary>
        public int DownloadAndImportXmlByUUIDs(
            List<CLS_Incidents_Info> incidents,
            DateTime startDate,
            DateTime endDate,
            InvoiceType invoiceType
        )
        {
            List<string> missingUUIDs = new List<string>();
            incidents.ForEach(x => missingUUIDs.Add(x.UUID));
            return DownloadAndImportXmlByUUIDs(missingUUIDs, startDate, endDate, invoiceType, false);
        }

        /// <summary>
        /// Date-range variant. It sends no UUID file; the process gets a DownloadInfo carrying the
        /// dates, RFC, FIEL folder and the SAT password from general config. It returns TOTAL
        /// FOUND.
        /// </summary>
        public int DownloadAndImportXml(DateTime startDate, DateTime endDate, InvoiceType invoiceType, bool onlyCanceled)
        {
            string processId = Guid.NewGuid().ToString();
            string metadataFileName = string.Empty;
            string fielFolder = Path.Combine(Path.GetTempPath(), "Minetra", "PHPDescargas", string.Format("FIEL-{0}", ProjectID), string.Format("{0}-{1}", invoiceType, processId));
            string xmlFolder = Path.Combine(ExecutionPath, "TEMP", "XMLS", string.Format("{0}", ProjectID), string.Format("{0}", invoiceType), processId);
            string errorFolder = Path.Combine(ExecutionPath, "TEMP", "ERRORES", string.Format("{0}", ProjectID), string.Format("{0}", invoiceType), processId);
            string metadataFilesFolder = Path.Combine(ExecutionPath, "TEMP", "METADATAFILES", string.Format("{0}", ProjectID), string.Format("{0}", invoiceType));
            
            try
            {
                Funciones.Log(nameof(DownloadAndImportXml), "PHP-CFDI_Log");
                Funciones.Log(string.Format("{0}", "Invoice Type: " + invoiceType), "PHP-CFDI_Log");
                Funciones.Log(string.Format("{0}", "Download Canceled: " + onlyCanceled), "PHP-CFDI_Log");
                CanDownloadByScrapingProcess(ProjectID);
                Global globalConfig = GetGlobalConfig(ProjectID);
                string rfc = GetCompanyInformation().Rfc;
                Funciones.Log("Fiel Folder: " + fielFolder, "PHP-CFDI_Log");
                Funciones.Log("XML Folder: " + xmlFolder, "PHP-CFDI_Log");
                Funciones.Log("Error Folder: " + errorFolder, "PHP-CFDI_Log");
                Funciones.Log("Metadata Files Folder: " + metadataFilesFolder, "PHP-CFDI_Log");
                // Same rule as the UUID variant: OnlyCanceled only for Emited or Received with
                // onlyCanceled set, otherwise Both.
                DownloadType downloadType = (invoiceType == InvoiceType.Emited || invoiceType == InvoiceType.Received) && onlyCanceled ? DownloadType.OnlyCanceled : DownloadType.Both;
                // Emited and Received are set separately, so a type other than these two leaves
                // both false in the request.
                var downloadInfo = new DownloadInfo
                {
                    StartDate = startDate,
                    EndDate = endDate,
                    Emited = invoiceType == InvoiceType.Emited,
                    Received = invoiceType == InvoiceType.Received,
                    OutputFolder = xmlFolder,
                    Rfc = rfc,
                    CerFolder = fielFolder,
                    Ciec = new CLS_GeneralConfig_BAL(ConnectionString).GetGeneralConfigInfo().ContrasenaSAT,
                    DownloadType = downloadType
                };
                Funciones.Log(string.Format("RFC: {0} | Tipo {1} | FECHAS {2} AL {3} |", downloadInfo.Rfc, downloadInfo.Emited ? "Emitido" : "Recibido", downloadInfo.StartDate, downloadInfo.EndDate), "PHP-CFDI_Log");
                SQLFunctions sqlFunctions = GetSQLFunctions(globalConfig);
                DownloadFiel(sqlFunctions, downloadInfo.CerFolder);
                PhpProcess phpProcess = GetPhpProcess(ExecutionPath);
                // onlyCanceled is passed to the process both here and through
                // downloadInfo.DownloadType.
                string downloadResult = RunProcess(phpProcess, downloadInfo, onlyCanceled, MinutesForCanceledProcess);
                Funciones.Log("PHP Result String: " + downloadResult, "PHP-CFDI_Log");
                ValidateResult(downloadResult);
                metadataFileName = ExtractMetadataFileName(downloadResult);
                if (downloadType == DownloadType.OnlyCfdi || downloadType == DownloadType.Both)
                {
                    if (!downloadResult.Contains("DOWNLOADED: 0"))
                    {
                        int totalDowloaded = ExtractTotalByOutput(downloadResult, true);
                        UpdateScrapingControl(ProjectID, totalDowloaded);
                        // Metadata import and the over-500 marking are best-effort here. Their
                        // failures are ignored so the XML import below still runs. If the output
                        // had no METAFILE marker, the empty name makes GetMetadata throw, and this
                        // catch absorbs it.
                        try
                        {
                            ImportMetadata(metadataFileName, startDate, endDate, invoiceType);
                            ValidateMoreThan500(downloadResult, startDate, endDate, invoiceType);
                        }
                        catch { }
                        // Unlike the metadata step above, an XML import error aborts the call.
                        string error = ImportXmls(downloadInfo.Rfc, startDate, endDate, downloadInfo.OutputFolder, errorFolder, invoiceType);
                        if (!string.IsNullOrWhiteSpace(error))
                        {
                            throw new Exception(error);
                        }
                    }
                }
                if (downloadType == DownloadType.OnlyCanceled || downloadType == DownloadType.Both)
                {
                    if (!downloadResult.Contains("TOTAL FOUND: 0"))
                    {
                        VerifyCanceled(globalConfig, sqlFunctions, rfc, downloadResult);
                    }
                }
                return ExtractTotalByOutput(downloadResult, false);
            }
            catch (Exception ex)
            {
                Funciones.Log("PHP Exception: " + ex.Message, "PHP-CFDI_Log");
                throw new Exception("DownloadAndImportXml: " + ex.Message, ex);
            }
            finally
            {
                try
                {
                    MoveMetadataFile(metadataFilesFolder, metadataFileName);
                    DeleteFolder(fielFolder);
                    DeleteFolder(xmlFolder);
                    DeleteFolder(errorFolder);
                }
                catch (Exception) { }
            }
        }

        /// <summary>
        /// Metadata-only variant. It does not check or update the scraping quota and imports no
        /// XML. It returns the number of metadata rows imported, not the process's TOTAL FOUND.
        /// </summary>
        public int DownloadAndImportMetadata(DateTime startDate, DateTime endDate, InvoiceType invoiceType, bool canceled)
        {
            string processId = Guid.NewGuid().ToString();
            string metadataFileName = string.Empty;
            string fielFolder = Path.Combine(Path.GetTempPath(), "Minetra", "PHPDescargas", string.Format("FIEL-{0}", ProjectID), string.Format("{0}-{1}", invoiceType, processId));
            string xmlFolder = Path.Combine(ExecutionPath, "TEMP", "XMLS", string.Format("{0}", ProjectID), string.Format("{0}", invoiceType), processId);
            string errorFolder = Path.Combine(ExecutionPath, "TEMP", "ERRORES", string.Format("{0}", ProjectID), string.Format("{0}", invoiceType), processId);
            string metadataFilesFolder = Path.Combine(ExecutionPath, "TEMP", "METADATAFILES", string.Format("{0}", ProjectID), string.Format("{0}", invoiceType));

            try
            {
                Funciones.Log(nameof(DownloadAndImportMetadata), "PHP-CFDI_Log");
                Funciones.Log(string.Format("{0}", "Invoice Type: " + invoiceType), "PHP-CFDI_Log");
                Funciones.Log(string.Format("{0}", "Download Canceled: " + canceled), "PHP-CFDI_Log");
                Global globalConfig = GetGlobalConfig(ProjectID);
                string rfc = GetCompanyInformation().Rfc;
                Funciones.Log("Fiel Folder: " + fielFolder, "PHP-CFDI_Log");
                Funciones.Log("XML Folder: " + xmlFolder, "PHP-CFDI_Log");
                Funciones.Log("Error Folder: " + errorFolder, "PHP-CFDI_Log");
                Funciones.Log("Metadata Files Folder: " + metadataFilesFolder, "PHP-CFDI_Log");
                var downloadInfo = new DownloadInfo
                {
                    StartDate = startDate,
                    EndDate = endDate,
                    Emited = invoiceType == InvoiceType.Emited,
                    Received = invoiceType == InvoiceType.Received,
                    OutputFolder = xmlFolder,
                    Rfc = rfc,
                    CerFolder = fielFolder,
                    Ciec = new CLS_GeneralConfig_BAL(ConnectionString).GetGeneralConfigInfo().ContrasenaSAT,
                    DownloadType = DownloadType.OnlyCanceled // Always must be only canceled for the metadata process
                };
                Funciones.Log(string.Format("RFC: {0} | Tipo {1} | FECHAS {2} AL {3} |", downloadInfo.Rfc, downloadInfo.Emited ? "Emitido" : "Recibido", downloadInfo.StartDate, downloadInfo.EndDate), "PHP-CFDI_Log");
                SQLFunctions sqlFunctions = GetSQLFunctions(globalConfig);
                DownloadFiel(sqlFunctions, downloadInfo.CerFolder);
                PhpProcess phpProcess = GetPhpProcess(ExecutionPath);
                // canceled is forwarded to the process, while the request type stays OnlyCanceled
                // whatever it is.
                string downloadResult = RunProcess(phpProcess, downloadInfo, canceled, MinutesForCanceledProcess);
                Funciones.Log("PHP Result String: " + downloadResult, "PHP-CFDI_Log");
                ValidateResult(downloadResult);
                metadataFileName = ExtractMetadataFileName(downloadResult);
                // The early return still runs the finally block, so a reported metadata file is
                // moved even when nothing was found.
                if (downloadResult.Contains("TOTAL FOUND: 0"))
                {
                    return 0;
                }
                // Here a metadata import failure propagates and is wrapped by the catch, unlike in
                // DownloadAndImportXml.
                int total = ImportMetadata(metadataFileName, startDate, endDate, invoiceType);
                try
                {
                    // Marking days with more than 500 results is best-effort; its failures do not
                    // change the returned total.
                    ValidateMoreThan500(downloadResult, startDate, endDate, invoiceType);
                }
                catch { }
                return total;
            }
            catch (Exception ex)
            {
                Funciones.Log("PHP Exception: " + ex.Message, "PHP-CFDI_Log");
                throw new Exception("DownloadAndImportMetadata: " + ex.Message, ex);
            }
            finally
            {
                try
                {
                    MoveMetadataFile(metadataFilesFolder, metadataFileName);
                    DeleteFolder(fielFolder);
                    DeleteFolder(xmlFolder);
                    DeleteFolder(errorFolder);
                }
                catch (Exception) { }
            }
        }

        /// <summary>
        /// Metadata for specific UUIDs. There is no quota check and no date range, so the
        /// single-argument ImportMetadata is used and no daily summary is saved.
        /// </summary>
        public int DownloadAndImportMetadataByUUIDs(
            List<string> missingUUIDs,
            InvoiceType invoiceType
        )
        {
            string processId = Guid.NewGuid().ToString();
            string metadataFileName = string.Empty;
            string fielFolder = Path.Combine(Path.GetTempPath(), "Minetra", "PHPDescargas", string.Format("FIEL-{0}", ProjectID), string.Format("{0}-{1}", invoiceType, processId));
            string xmlFolder = Path.Combine(ExecutionPath, "TEMP", "XMLS", string.Format("{0}", ProjectID), string.Format("{0}", invoiceType), processId);
            string uuidsFilesFolder = Path.Combine(ExecutionPath, "TEMP", "TXTFILES", string.Format("{0}", ProjectID), string.Format("{0}", invoiceType), processId);
            string metadataFilesFolder = Path.Combine(ExecutionPath, "TEMP", "METADATAFILES", string.Format("{0}", ProjectID), string.Format("{0}", invoiceType));

            try
            {
                Funciones.Log(nameof(DownloadAndImportMetadataByUUIDs), "PHP-CFDI_Log");
                Funciones.Log(string.Format("{0}", "Invoice Type: " + invoiceType), "PHP-CFDI_Log");

                Global globalConfig = GetGlobalConfig(ProjectID);
                string companyRfc = GetCompanyInformation().Rfc;
                Funciones.Log("Fiel Folder: " + fielFolder, "PHP-CFDI_Log");
                Funciones.Log("XML Folder: " + xmlFolder, "PHP-CFDI_Log");
                Funciones.Log("UUID's Files Folder: " + uuidsFilesFolder, "PHP-CFDI_Log");
                Funciones.Log("Metadata Files Folder: " + metadataFilesFolder, "PHP-CFDI_Log");
                SQLFunctions sqlFunctions = GetSQLFunctions(globalConfig);
                DownloadFiel(sqlFunctions, fielFolder);
                string uuidFile = CreateUUIDFile(uuidsFilesFolder, missingUUIDs);
                bool emited = invoiceType == InvoiceType.Emited;
                PhpProcess phpProcess = GetPhpProcess(ExecutionPath);
                // Metadata requests always use OnlyCanceled, as in DownloadAndImportMetadata.
                string uuidParameters = phpProcess.GetUUIDParameters(uuidFile, emited, xmlFolder, fielFolder, DownloadType.OnlyCanceled);
                Funciones.Log("UUIDs Parameters: " + uuidParameters, "PHP-CFDI_Log");
                string downloadResult = RunProcess(phpProcess, uuidParameters, companyRfc, MinutesForCanceledProcess);
                Funciones.Log("PHP Result String: " + downloadResult, "PHP-CFDI_Log");
                ValidateResult(downloadResult);
                metadataFileName = ExtractMetadataFileName(downloadResult);
                if (downloadResult.Contains("TOTAL FOUND: 0"))
                {
                    return 0;
                }
                // Returns the count of rows parsed from the metadata file.
                return ImportMetadata(metadataFileName);
            }
            catch (Exception ex)
            {
                Funciones.Log("PHP Exception: " + ex.Message, "PHP-CFDI_Log");
                throw new Exception("DownloadAndImportMetadataByUUIDs: " + ex.Message, ex);
            }
            finally
            {
                try
                {
                    MoveMetadataFile(metadataFilesFolder, metadataFileName);
                    DeleteFolder(fielFolder);
                    DeleteFolder(xmlFolder);
                    DeleteFolder(uuidsFilesFolder);
                }
                catch (Exception) { }
            }
        }

        /// <summary>
        /// Downloads XMLs for the incidents and stores each file's text in the matching incident's
        /// Xml property instead of importing it. The caller's incident objects are changed in
        /// place, and the return value is the TOTAL DOWNLOADED count.
        /// </summary>
        public int DownloadAndSaveXml(List<CLS_Incidents_Info> incidents, int year, int month, InvoiceType invoiceType)
        {
            string processId = Guid.NewGuid().ToString();
            string metadataFileName = string.Empty;
            string fielFolder = Path.Combine(Path.GetTempPath(), "Minetra", "PHPDescargas", string.Format("FIEL-{0}", ProjectID), string.Format("{0}-{1}", invoiceType, processId));
            // These folders add year and month levels below the invoice type, unlike the other
            // entry points.
            string xmlFolder = Path.Combine(ExecutionPath, "TEMP", "XMLS", string.Format("{0}", ProjectID), string.Format("{0}", invoiceType), string.Format("{0}", year), string.Format("{0}", month), processId);
            string errorFolder = Path.Combine(ExecutionPath, "TEMP", "ERRORES", string.Format("{0}", ProjectID), string.Format("{0}", invoiceType), string.Format("{0}", year), string.Format("{0}", month), processId);
            string uuidsFilesFolder = Path.Combine(ExecutionPath, "TEMP", "TXTFILES", string.Format("{0}", ProjectID), string.Format("{0}", invoiceType), string.Format("{0}", year), string.Format("{0}", month), processId);
            // Metadata files from this method collect per year and month instead of per invoice
            // type.
            string metadataFilesFolder = Path.Combine(ExecutionPath, "TEMP", "METADATAFILES", string.Format("{0}", ProjectID), string.Format("{0}", invoiceType), string.Format("{0}", year), string.Format("{0}", month));

            try
            {
                Funciones.Log(nameof(DownloadAndSaveXml), "PHP-CFDI_Log");
                CanDownloadByScrapingProcess(ProjectID);
                Global globalConfig = GetGlobalConfig(ProjectID);
                string companyRfc = GetCompanyInformation().Rfc;
                Funciones.Log("Fiel Folder: " + fielFolder, "PHP-CFDI_Log");
                Funciones.Log("XML Folder: " + xmlFolder, "PHP-CFDI_Log");
                Funciones.Log("Error Folder: " + errorFolder, "PHP-CFDI_Log");
                Funciones.Log("UUID's Files Folder: " + uuidsFilesFolder, "PHP-CFDI_Log");
                Funciones.Log("Metadata Files Folder: " + metadataFilesFolder, "PHP-CFDI_Log");
                SQLFunctions sqlFunctions = GetSQLFunctions(globalConfig);
                DownloadFiel(sqlFunctions, fielFolder);
                List<string> missingUUIDs = new List<string>();
                incidents.ForEach(x => missingUUIDs.Add(x.UUID));
                string uuidFile = CreateUUIDFile(uuidsFilesFolder, missingUUIDs);
                bool emited = invoiceType == InvoiceType.Emited;
                PhpProcess phpProcess = GetPhpProcess(ExecutionPath);
                // OnlyCfdi: only XML files are requested, with no cancellation data.
                string uuidParameters = phpProcess.GetUUIDParameters(uuidFile, emited, xmlFolder, fielFolder, DownloadType.OnlyCfdi);
                Funciones.Log("UUIDs Parameters: " + uuidParameters, "PHP-CFDI_Log");
                string downloadResult = RunProcess(phpProcess, uuidParameters, companyRfc, MinutesForCanceledProcess);
                Funciones.Log("PHP Result String: " + downloadResult, "PHP-CFDI_Log");
                ValidateResult(downloadResult);
                metadataFileName = ExtractMetadataFileName(downloadResult);
                if (!downloadResult.Contains("DOWNLOADED: 0"))
                {
                    int totalDowloaded = ExtractTotalByOutput(downloadResult, true);
                    UpdateScrapingControl(ProjectID, totalDowloaded);
                    // Must run before the finally block deletes xmlFolder, because it reads the
                    // downloaded files from there.
                    SetXmlToHistoricalIncidents(xmlFolder, incidents);
                }
                // Returns 0 when the output has no TOTAL DOWNLOADED marker, including when nothing
                // was downloaded.
                return ExtractTotalByOutput(downloadResult, true);
            }
            catch (Exception ex)
            {
                Funciones.Log("PHP Exception: " + ex.Message, "PHP-CFDI_Log");
                // The new exception carries the message only, with no inner exception, unlike the
                // other entry points.
                throw new Exception("DownloadAndSaveXml: " + ex.Message);
            }
            finally
            {
                try
                {
                    // The metadata file is moved and all per-process folders are removed here.
                    MoveMetadataFile(metadataFilesFolder, metadataFileName);
                    DeleteFolder(fielFolder);
                    DeleteFolder(xmlFolder);
                    DeleteFolder(errorFolder);
                    DeleteFolder(uuidsFilesFolder);
                }
                catch (Exception) { }
            }
        }

        /// <summary>
        /// Both checks are strict. Example with a limit of 10000 and 9500 already downloaded: 400
        /// more gives 9900 &lt; 10000, so true; 500 more gives exactly 10000, so false. A single
        /// request of 10000 or more is always refused.
        /// </summary>
        public bool DownloadsAvailable(int totalInvoices)
        {
            return ScrapingControlBAL.GetCurrentEntityObject(ProjectID).TotalDownloaded + totalInvoices < WebScrapingLimit && totalInvoices < WebScrapingLimit;
        }

        public int GetWebScrapingLimit()
        {
            // Returns the value fixed in the constructor.
            return WebScrapingLimit;
        }
        private void DownloadFiel(SQLFunctions sqlFunctions, string fielFolder)
        {
            // Writes the project's FIEL files, read through SQLFunctions, into the given folder;
            // later process parameters point at this folder.
            new Fiel(sqlFunctions).DownloadLocal(fielFolder);
        }

        /// <summary>
        /// Depth-first walk over child nodes that registers each prefix and namespace URI found,
        /// with children registered before their parent. Only nodes reached through child
        /// enumeration are visited, not attributes. The XPath in SetXmlToHistoricalIncidents
        /// resolves only if the document itself uses the cfdi and tfd prefixes.
        /// </summary>
        private void AddNamespaces(XmlNode nodes, XmlNamespaceManager namespaceManager)
        {
            foreach (XmlNode node in nodes)
            {
                if (node.HasChildNodes)
                {
                    AddNamespaces(node, namespaceManager);
                }
                if (!string.IsNullOrWhiteSpace(node.Prefix) || !string.IsNullOrWhiteSpace(node.NamespaceURI))
                {
                    namespaceManager.AddNamespace(node.Prefix, node.NamespaceURI);
                }
            }
        }

        /// <summary>
        /// Works in two passes. First it indexes every downloaded XML by the UUID in its
        /// TimbreFiscalDigital; files without one are skipped. Then it gives each incident the text
        /// of the file whose UUID matches, ignoring case. Incidents with no match keep their
        /// current Xml. With duplicate UUIDs, Find takes the first file in GetFiles order.
        /// </summary>
        private void SetXmlToHistoricalIncidents(string outputFolder, List<CLS_Incidents_Info> incidents)
        {
            List<FileDetail> fileDetails = new List<FileDetail>();
            DirectoryInfo dir = new DirectoryInfo(outputFolder);
            FileInfo[] files = dir.GetFiles("*.xml");
            // One XmlDocument is reused; LoadXml replaces its whole content for each file.
            XmlDocument doc = new XmlDocument();
            foreach (FileInfo file in files)
            {
                string xml = File.ReadAllText(file.FullName);
                doc.LoadXml(xml);
                // A fresh manager per file keeps prefixes from one document out of the next.
                XmlNamespaceManager xmlNamespaceManager = new XmlNamespaceManager(new NameTable());
                AddNamespaces(doc, xmlNamespaceManager);
                // The path is evaluated from the document node, so the root element must be
                // cfdi:Comprobante for a match.
                XmlNodeList tfdList = doc.SelectNodes("cfdi:Comprobante/cfdi:Complemento/tfd:TimbreFiscalDigital", xmlNamespaceManager);
                // The null-conditional chain yields null when there is no node or no UUID
                // attribute, and the blank check below then drops the file.
                string uuid = tfdList?[0]?.Attributes?["UUID"]?.Value;
                if (!string.IsNullOrWhiteSpace(uuid))
                {
                    fileDetails.Add(new FileDetail(file.Name, file.FullName, uuid));
                }
            }
            foreach (CLS_Incidents_Info incidence in incidents)
            {
                // The file is read again from disk here instead of reusing the text loaded above.
                FileDetail fileDetail = fileDetails.Find(x => x.InternalUUID.Equals(incidence.UUID, StringComparison.OrdinalIgnoreCase));
                if (fileDetail != null)
                {
                    string xml = File.ReadAllText(fileDetail.FullName);
                    incidence.Xml = xml;
                }
            }
        }

        /// <summary>
        /// Turns each line of the metadata file into a row of the table whose columns
        /// CargarEstructuraTabla defined. Fields are pipe-separated. Every line needs at least ten
        /// fields, or the indexing throws, and the date fields are parsed with the current culture.
        /// </summary>
        private void GetMetadata(DataTable meta, string metadataFile)
        {
            // The name comes from the METAFILE marker and is relative to ExecutionPath, the same
            // base MoveMetadataFile uses.
            string metadataPath = Path.Combine(ExecutionPath, metadataFile);
            if (!File.Exists(metadataPath))
            {
                throw new Exception("Archivo " + metadataPath + " no existe");
            }
            string[] lines = File.ReadAllLines(metadataPath);
            foreach (string line in lines)
            {
                string[] values = line.Split(new char[]{'|'});
                DataRow row = meta.NewRow();
                // Upper-cased so UUIDs compare the same way regardless of how the file wrote them.
                row["UUID"] = values[0].ToUpper();
                row["RFCEmisor"] = values[1];
                row["NombreEmisor"] = values[2];
                row["RfcReceptor"] = values[3];
                row["NombreReceptor"] = values[4];
                // The file has no column for this, so it is always stored empty.
                row["RfcPac"] = string.Empty;
                row["FechaEmision"] = DateTime.Parse(values[5]);
                row["FechaCertificacionSat"] = DateTime.Parse(values[6]);
                // Currency symbol and thousands separators are stripped before converting.
                // Example: "$1,234.50" becomes "1234.50", which converts to 1234.5.
                row["Monto"] = Convert.ToDouble(values[7]?.Replace("$", "")?.Replace(",", "") ?? "0");
                // Only the first character of the effect text is kept.
                row["EfectoComprobante"] = values[8].Substring(0, 1);
                // "Cancelado" in any letter case becomes "0"; every other status becomes "1".
                row["Estatus"] = (values[9].Equals("Cancelado", StringComparison.OrdinalIgnoreCase) ? 0 : 1).ToString();
                // The cancellation date is set only when a line has exactly eleven fields and the
                // last one is not blank; otherwise the column keeps its default value.
                if (values.Length == 11 && !string.IsNullOrWhiteSpace(values[10]))
                {
                    row["FechaCancelacion"] = DateTime.Parse(values[10]);
                }
                meta.Rows.Add(row);
            }
        }

        /// <summary>
        /// Checks cancellations from the process output. The same raw output is passed to both
        /// verification calls, first the per-UUID check and then the metadata check.
        /// </summary>
        private void VerifyCanceled(Global globalConfig, SQLFunctions sqlFunctions, string companyRfc, string downloadResult)
        {
            string metadataFile = ExtractMetadataFileName(downloadResult);
            // Returns without verifying when the output names no metadata file or the name
            // contains "invalid" in any letter case.
            if (string.IsNullOrWhiteSpace(metadataFile) || metadataFile.ToLower().Contains("invalid"))
            {
                return;
            }
            CancelledVerification canceledVerification = new CancelledVerification(
                globalConfig,
                sqlFunctions,
                companyRfc,
                ExecutionPath
            );
            canceledVerification.VerifyCancelledByUUID(downloadResult);
            canceledVerification.VerifyCancelledMetadata(downloadResult);
        }

        /// <summary>
        /// Does nothing when no name was extracted or the file is not under ExecutionPath, which is
        /// the case when a run fails before the process writes it.
        /// </summary>
        private void MoveMetadataFile(string metadataFolder, string fileName)
        {
            if (string.IsNullOrWhiteSpace(fileName))
            {
                return;
            }
            string metadataPath = Path.Combine(ExecutionPath, fileName);
            if (!File.Exists(metadataPath))
            {
                return;
            }
            if (!Directory.Exists(metadataFolder))
            {
                Directory.CreateDirectory(metadataFolder);
            }
            // Keeps the original file name, so files from different runs are told apart only by
            // the names the process gives them.
            string destPath = Path.Combine(metadataFolder, fileName);
            File.Move(metadataPath, destPath);
        }

        /// <summary>
        /// Recursive delete; a missing folder is not an error.
        /// </summary>
        private void DeleteFolder(string folder)
        {
            if (Directory.Exists(folder))
            {
                Directory.Delete(folder, true);
            }
        }

        /// <summary>
        /// Deleting the stored session file for this RFC makes the retry in RunProcess start
        /// without the old session. The RFC is lower-cased to match the file name.
        /// </summary>
        private void DeleteCookie(string companyRfc)
        {
            string cookiePath = Path.Combine(ExecutionPath, "scripts", "cookie-" + companyRfc.ToLower() + "-fiel.json");
            if (File.Exists(cookiePath))
            {
                File.Delete(cookiePath);
            }
        }

        /// <summary>
        /// Adds to the stored total, recomputes Available against the limit, saves, and keeps the
        /// id Save returns so a new record gets its id. Example with a limit of 10000: a total of
        /// 9800 plus 300 gives 10100, so Available becomes false.
        /// </summary>
        private void UpdateScrapingControl(int projectId, int totalDownloaded)
        {
            CLS_ScrapingControl_Info scrapingControl = ScrapingControlBAL.GetCurrentEntityObject(projectId);
            scrapingControl.TotalDownloaded += totalDownloaded;
            scrapingControl.Available = scrapingControl.TotalDownloaded < WebScrapingLimit;
            scrapingControl.Id = ScrapingControlBAL.Save(scrapingControl);
        }

        /// <summary>
        /// Only a saved record (Id &gt; 0) can block. A record with Id 0 never blocks, whatever its
        /// total is. Example with a limit of 10000: a saved total of 10000 throws, and 9999 passes.
        /// </summary>
        private void CanDownloadByScrapingProcess(int projectId)
        {
            CLS_ScrapingControl_Info scrapingControl = ScrapingControlBAL.GetCurrentEntityObject(projectId);
            if (scrapingControl.Id > 0 && scrapingControl.TotalDownloaded >= WebScrapingLimit)
            {
                throw new Exception("Se alcanzó el máximo de descargas permitadas por día mediante Web Scraping");
            }
        }

        private void ValidateResult(string downloadResult)
        {
            if (string.IsNullOrWhiteSpace(downloadResult))
            {
                throw new Exception("No se obtuvo una respuesta válida del proceso de descarga por Web Scraping");
            }
            // The check is case-sensitive, and any occurrence of ERROR anywhere in the output
            // fails the whole run, with the full output as the message.
            if (downloadResult.Contains("ERROR"))
            {
                throw new Exception(downloadResult ?? "");
            }
        }

        /// <summary>
        /// Finds every SECOND= marker followed by a timestamp shaped like YYYY-MM-DDTHH:MM:SS,
        /// where slash or dash may separate the date parts. For each timestamp it flags the daily
        /// CFDI summary row of that date in the requested range as having more than 500 results. It
        /// does nothing if there are no markers or no summary rows.
        /// </summary>
        private void ValidateMoreThan500(string downloadResult, DateTime startDate, DateTime endDate, InvoiceType invoiceType)
        {
            List<DateTime> invalidRequests = new List<DateTime>();
            Regex rangeLimit = new Regex(@"SECOND=(([0-9]{4})(\/|-)([0-9]{2})(\/|-)([0-9]{2})(T)([0-9]{2})(:)([0-9]{2})(:)([0-9]{2}))");
            foreach (Match match in rangeLimit.Matches(downloadResult))
            {
                DateTime date = Convert.ToDateTime(match.Groups[1].Value);
                invalidRequests.Add(date);
            }
            if (!invalidRequests.Any())
            {
                return;
            }
            CLS_SatCfdiDiario_BAL satCfdiDiarioBAL = new CLS_SatCfdiDiario_BAL(ConnectionString);
            // The invoice type's numeric value is passed as the type filter for the daily rows.
            List<CLS_SatCfdiDiarioInfo> dailyCfdis = satCfdiDiarioBAL.GetEntityObjectByRankType(startDate, endDate, (int)invoiceType);
            if (dailyCfdis == null || !dailyCfdis.Any())
            {
                return;
            }
            foreach (DateTime invalidDate in invalidRequests)
            {
                // Compares against the date part only, so a row matches only if its Fecha carries
                // no time of day. The first match per date is flagged and saved one at a time.
                var satCfdi = dailyCfdis.FirstOrDefault(x => x.Fecha == invalidDate.Date);
                if (satCfdi != null)
                {
                    satCfdi.MasQuinientos = true;
                    satCfdiDiarioBAL.Save(satCfdi);
                }
            }
        }

        /// <summary>
        /// Maps the project record to the downloader library's Global (see the alias inside the
        /// namespace). The FIEL download and cancellation checks take their connection strings from
        /// this object.
        /// </summary>
        private Global GetGlobalConfig(int projectId)
        {
            Project project = permissions.GetProjectById(projectId, "");
            return new Global()
            {
                EbookConnectionString = project.EbookConnectionString,
                PasswordConnectionString = project.PasswordConnectionString,
                ProjectId = project.Id,
                ProjectName = project.Name
            };
        }

        private SQLFunctions GetSQLFunctions(Global globalConfig)
        {
            return new SQLFunctions(globalConfig);
        }

        private PhpProcess GetPhpProcess(string executionPath)
        {
            return new PhpProcess(executionPath);
        }

        /// <summary>
        /// Calls GetCompaniaInfo until it succeeds. Any exception whose message contains TIMEOUT,
        /// in any letter case, triggers another call right away, with no delay or attempt limit.
        /// Other exceptions are rethrown with their original stack.
        /// </summary>
        private CLS_CompaniaInfo GetCompanyInformation()
        {
            CLS_CompaniaInfo clsCompaniaInfo;
            CLS_CompaniaBAL clsCompaniaBAL = new CLS_CompaniaBAL()
            {
                ConnectionString = ConnectionString
            };
            while (true)
            {
                try
                {
                    clsCompaniaInfo = clsCompaniaBAL.GetCompaniaInfo();
                }
                catch (Exception exception)
                {
                    if (exception.Message.ToUpper().Contains("TIMEOUT"))
                    {
                        continue;
                    }
                    throw;
                }
                break;
            }
            return clsCompaniaInfo;
        }

        /// <summary>
        /// Writes one UUID per line, joined with "\n" and with no trailing newline, into a fixed
        /// file name, which overwrites an earlier file in the same folder. An empty list gives an
        /// empty file.
        /// </summary>
        private string CreateUUIDFile(string uuidFolder, List<string> missingUUIDs)
        {
            if (!Directory.Exists(uuidFolder))
            {
                Directory.CreateDirectory(uuidFolder);
            }
            string uuidContent = string.Join("\n", missingUUIDs);
            string uuidFile = Path.Combine(uuidFolder, "uuids.txt");
            File.WriteAllText(uuidFile, uuidContent);
            return uuidFile;
        }

        /// <summary>
        /// Reruns the process once when its output signals an expired or foreign session,
        /// deleting the cookie before the retry.
        /// </summary>
        private string RunProcess(PhpProcess phpProcess, DownloadInfo downloadInfo, bool canceled, int timeInMinutes)
        {
            // The second argument is passed as false for every date-range run.
            string downloadResult = phpProcess.RunProcess(downloadInfo, false, canceled, timeInMinutes);
            if (HasTheCookieExpired(downloadResult, downloadInfo.Rfc))
            {
                DeleteCookie(downloadInfo.Rfc);
                downloadResult = phpProcess.RunProcess(downloadInfo, false, canceled, timeInMinutes);
            }
            // Trimming happens after any retry. A null result stays null, and ValidateResult then
            // rejects it as empty.
            downloadResult = downloadResult?.Trim();
            return downloadResult;
        }

        /// <summary>
        /// UUID-file overload with the same single retry after deleting the cookie. A second
        /// session failure is not retried and surfaces through ValidateResult.
        /// </summary>
        private string RunProcess(PhpProcess phpProcess, string uuidParameters, string companyRfc, int timeInMinutes)
        {
            string downloadResult = phpProcess.RunProcess(uuidParameters, timeInMinutes);
            if (HasTheCookieExpired(downloadResult, companyRfc))
            {
                DeleteCookie(companyRfc);
                downloadResult = phpProcess.RunProcess(uuidParameters, timeInMinutes);
            }
            downloadResult = downloadResult?.Trim();
            return downloadResult;
        }

        /// <summary>
        /// Imports every XML in outputFolder for the company. The auto-import switches and the date
        /// type come from general config, and each call gets a new request id. Files that fail go
        /// to errorFolder. It returns the importer's error text; the callers treat blank text as
        /// success.
        /// </summary>
        private string ImportXmls(string companyRfc, DateTime startDate, DateTime endDate, string outputFolder, string errorFolder, InvoiceType invoiceType)
        {
            CLS_ImportCFDI importCfdi = new CLS_ImportCFDI(ConnectionString, "AuditaNET", ProjectID);
            importCfdi.ProductName = CLS_ImportCFDI.Product.AuditaNET;
            CLS_GeneralConfig_BAL generalConfigBAL = new CLS_GeneralConfig_BAL(ConnectionString);
            CLS_GeneralConfig_Info generalConfigInfo = generalConfigBAL.GetGeneralConfigInfo();
            LoaderSettingsDto loaderConfig = new LoaderSettingsDto()
            {
                Clients = generalConfigInfo.AutoImmportClient,
                Employees = generalConfigInfo.AutoImmportTrabajador,
                Suppliers = generalConfigInfo.AutoImmportSupplier,
                Products = generalConfigInfo.AutoImmportProduct,
                ProductEmployees = generalConfigInfo.AutoImportTrabajadorProduct,
                ProductSuppliers = generalConfigInfo.AutoImportSupplierProduct,
                IdSolicitud = Guid.NewGuid().ToString(),
                ImportType = ReaderCFDI.Import.TypesEnums.TypeImport.AUTOMATICO,
                KeepFiles = false,
                Overwrite = false,
                RFCCompany = companyRfc,
                User = LORVAVEX.EVRERA.GLOBAL.gUsuario?.Iniciales ?? "LORVAVEX",
                TipoFecha = generalConfigInfo.TipoFecha,
                FolderErrorsDefault = errorFolder,
                SolicitudId = 0,
                FechaInicial = startDate,
                FechaFinal = endDate,
                Emitidos = invoiceType == InvoiceType.Emited
            };
            // Emitidos is true only for Emited, so every other invoice type is imported as
            // received.
            return importCfdi.ImportCFDI(outputFolder, loaderConfig);
        }

        /// <summary>
        /// Returns the text after "[METAFILE=" up to the next "]". Example: "[METAFILE=meta.txt]"
        /// gives "meta.txt". Output without the marker, which is checked case-sensitively, gives an
        /// empty string.
        /// </summary>
        private string ExtractMetadataFileName(string downloadResult)
        {
            if (downloadResult.Contains("METAFILE"))
            {
                Regex metadataFileName = new Regex(@"\[METAFILE=([^\]]*)");
                // A failed match still yields an empty Value for the group, so the result is empty
                // rather than null.
                return metadataFileName.Match(downloadResult)?.Groups[1].Value;
            }
            return string.Empty;
        }

        /// <summary>
        /// Reads the first count after TOTAL DOWNLOADED or TOTAL FOUND, allowing at most one
        /// whitespace character after the colon. Example: "TOTAL FOUND: 42" gives 42. A missing
        /// marker gives 0.
        /// </summary>
        private int ExtractTotalByOutput(string downloadResult, bool onlyDownloaded)
        {
            if (onlyDownloaded)
            {
                Regex totalXmls = new Regex(@"TOTAL DOWNLOADED:\s?([0-9]+)");
                Match match = totalXmls.Match(downloadResult);
                return match.Success ? Convert.ToInt32(match.Groups[1].Value) : 0;
            }
            else
            {
                Regex totalXmls = new Regex(@"TOTAL FOUND:\s?([0-9]+)");
                Match match = totalXmls.Match(downloadResult);
                return match.Success ? Convert.ToInt32(match.Groups[1].Value) : 0;
            }
        }

        /// <summary>
        /// Loads the metadata file into a table with the structure from CargarEstructuraTabla,
        /// imports it for the project, and then saves daily summaries for the date range. Any type
        /// other than Emited is saved as Recibidos. It returns the number of rows read from the
        /// file.
        /// </summary>
        private int ImportMetadata(string fileName, DateTime startDate, DateTime endDate, InvoiceType invoiceType)
        {
            CLS_MetadatosSAT_BAL metaSatBAL = new CLS_MetadatosSAT_BAL(ConnectionString);
            CLS_EnvioSolicitudUsuario metaSatControlBAL = new CLS_EnvioSolicitudUsuario(ConnectionString, CentralConnectionString);
            DataTable meta = new DataTable("PhpMetadata");
            metaSatControlBAL.CargarEstructuraTabla(meta);
            GetMetadata(meta, fileName);
            metaSatBAL.ImportMetadata(meta, ProjectID);
            var tipo = invoiceType == InvoiceType.Emited ? CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos : CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos;
            var solicitudUsuario = new CLS_SolicitudUsuario_Info
            {
                FechaInicial = startDate,
                FechaFinal = endDate,
                TipoComprobante = tipo
            };
            // Saved after the metadata import, from the same table, so the daily summaries
            // describe exactly the imported rows.
            metaSatControlBAL.SaveCfdiDiario(meta, solicitudUsuario);
            return meta.Rows.Count;
        }

        /// <summary>
        /// Same import without the daily summary step, for callers that have no date range.
        /// </summary>
        private int ImportMetadata(string fileName)
        {
            CLS_MetadatosSAT_BAL metaSatBAL = new CLS_MetadatosSAT_BAL(ConnectionString);
            CLS_EnvioSolicitudUsuario metaSatControlBAL = new CLS_EnvioSolicitudUsuario(ConnectionString, CentralConnectionString);
            DataTable meta = new DataTable("PhpMetadata");
            metaSatControlBAL.CargarEstructuraTabla(meta);
            GetMetadata(meta, fileName);
            metaSatBAL.ImportMetadata(meta, ProjectID);
            return meta.Rows.Count;
        }

        /// <summary>
        /// Trims the output, removes CRLF line breaks and upper-cases it, then looks for a FIEL
        /// login failure or a session registered to a different RFC. The RFC is upper-cased too, so
        /// both sides compare in the same case.
        /// </summary>
        private bool HasTheCookieExpired(string downloadResult, string companyRfc)
        {
            string result = downloadResult?.Trim()?.Replace("\r\n", string.Empty)?.ToUpper();
            return result.Contains("ERROR: CONNECTION ERROR WHEN TRY TO LOGIN USING FIEL") ||
                result.Contains($"IT WAS EXPECTED TO HAVE THE SESSION REGISTERED ON PORTAL HOME PAGE WITH RFC {companyRfc.ToUpper()}");
        }
    }
}
