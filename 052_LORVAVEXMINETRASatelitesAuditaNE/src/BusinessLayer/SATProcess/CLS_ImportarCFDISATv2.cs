/*
 * Loads batches of XML files into the database tables that a field-mapping configuration
 * describes, and fills related catalog tables from the same files. StartImport either reads a file
 * or directory and splits its files into batches of roughly 10 MB, or takes a given list of paths
 * as a single batch. ImportWeb instead polls a session's download status and feeds at most 300
 * downloaded files per pass. ProcessImportXML holds a file lock while each batch is loaded into a
 * DataSet, trimmed and tagged, then renumbered by SetIds and written by ImportBulk in one
 * transaction. After that, ImportBooksAdicionales pushes catalog rows through temporary tables and
 * a stored procedure, and errors come back to callers as text rather than exceptions.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    /// <summary>
    /// Instances keep per-run state in fields (the existing-UUID table, the resume table, the lock
    /// stream, Message), and each batch overwrites that state, so two imports running at once on
    /// one instance would share it.
    /// </summary>
    public class CLS_ImportarCFDISATv2
    {
        #region ATTRIBUTES
        readonly CLS_MAESTRA _MaestraDAL;
        /// <summary>
        /// Used only by ImportBulk, on the Overwrite path, to create, fill, apply and drop the
        /// temporary table of UUIDs already present.
        /// </summary>
        CLS_gMaestraSAT_BAL gMaestraBAL = new CLS_gMaestraSAT_BAL();

        CLS_GeneralConfig_BAL ConfGeneralBAL;
        CLS_GeneralConfig_Info _ConfGeneralInfo;

        readonly CLS_CompaniaBAL _CompaniaBAL;
        readonly CLS_CompaniaInfo _CompaniaInfo;

        CLS_ImpuestoProductoBAL ImpProductosBAL = new CLS_ImpuestoProductoBAL();

        bool AutoImmportClient = false;
        bool AutoImmportSupplier = false;
        bool AutoImmportTrabajador = false;
        bool AutoImmportProduct = false;
        bool AutoImmportSupplierProduct = false;
        bool AutoImmportTrabajadorProduct = false;

        LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset ClientsDataset;
        LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset SuppliersDataset;
        LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset TrabajadorDataset;
        LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset ProductDataset;
        LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset SupplierProductDataset;
        LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset TrabajadorProductDataset;
        
        int ContFilesProcessed = 0;
        CLS_UtilImport UtilImport = null;

        double ProgressAmount = 0;
        double ProgressCounter = 0;
        double ProgressCounterBack = 0;
        /// <summary>
        /// Reads the field mappings once in the constructor; the resulting list is reused for every
        /// batch of the instance.
        /// </summary>
        readonly CLS_FieldsImport_BAL _ConfigFields_BAL;
        /// <summary>
        /// Each entry links a source table in the loaded DataSet (BookOrigen) to a destination book
        /// and table, with column mappings in Detalle. The order of entries is the order in which
        /// SetIds renumbers tables, which matters because child tables add their parent's offset.
        /// </summary>
        readonly List<CLS_FieldsImport_Info> _ConfigFields;
        readonly CLS_Book _BookBAL;
        private readonly string ConnectionString;

        readonly CLS_gMaestraSAT_DAL _gMaestraDAL;
        private string UUIDActivo = string.Empty;
        private string UUIDFile = string.Empty;
        public CLS_ImportMessage Message { get; set; } = new CLS_ImportMessage();

        /// <summary>
        /// Caps how many downloaded rows ImportWeb asks for per poll, and therefore how many files
        /// go into one import batch on that path.
        /// </summary>
        private const int MaxFilesByBulk = 300;
        private const int MaxFilesForProcess = 1000;

        /// <summary>
        /// Mutable instance field: StartImport lowers it to the count of remaining files when that
        /// count is smaller, and the lowered value stays for later calls on the same instance.
        /// </summary>
        private long LIMIT_XML = 1000;
        private readonly long LIMIT_XML_MB = 10485760; // 10MB
        private bool IsMISATIX = PROCNASA.GLOBAL.CONFIG.LicenseSerial.Contains("PACC-AR00-0000-000");
        /// <summary>
        /// Filled by each batch's loader and read by ImportBulk when Overwrite is on;
        /// ProcessImportXML resets it before every batch so one batch's UUIDs are not deleted again
        /// by the next.
        /// </summary>
        DataTable dtUUIDsExistentes = new DataTable();
        /// <summary>
        /// Control folder under the roaming application-data folder of the current user; ImportLock
        /// creates it when missing.
        /// </summary>
        private readonly string PATH_FILE_CONTROL = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Minetra", "AuditaNET", "Importaciones");
        /// <summary>
        /// One lock file per project code, so imports of different projects by the same user do not
        /// wait on each other.
        /// </summary>
        readonly string LockFile;
        /// <summary>
        /// Stream opened by ImportLock and disposed by ImportUnlock; while it is open, its sharing
        /// mode makes other read opens of the lock file fail.
        /// </summary>
        FileStream reader;
        /// <summary>
        /// Marker text: when ImportWeb's error message contains it, the final status update and
        /// message for the session are skipped.
        /// </summary>
        private string MssgProcessNew = "ProcesoImportacionNuevo";

        #endregion ATTRIBUTES

        #region METHODS

        /// <summary>
        /// An empty or whitespace connection string falls back to the system connection string, and
        /// every data-access object built here gets the chosen string.
        /// </summary>
        public CLS_ImportarCFDISATv2(string ConnectionString = "")
        {
            this.ConnectionString = string.IsNullOrWhiteSpace(ConnectionString) ? CONFIG.SystemConnectionString : ConnectionString;

            _MaestraDAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
            _gMaestraDAL = new CLS_gMaestraSAT_DAL() { ConnectionString = this.ConnectionString };

            ConfGeneralBAL = new CLS_GeneralConfig_BAL() { ConnectionString = this.ConnectionString };
            // The general configuration is read once here and reused for loader settings and the
            // fuel-statement rule in SetIds; ImportWeb reads it again on each call for its folder
            // paths and date type.
            _ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

            _ConfigFields_BAL = new CLS_FieldsImport_BAL() { ConnectionString = this.ConnectionString };
            // If this returns null, SetIds throws its configuration exception and
            // SetCamposHomologados fails on the null list, so each batch ends in an error.
            _ConfigFields = _ConfigFields_BAL.GetFieldsByProduct("AuditaNet");
            _BookBAL = new CLS_Book() { ConnectionString = this.ConnectionString };

            _CompaniaBAL = new CLS_CompaniaBAL();
            _CompaniaInfo = _CompaniaBAL.GetCompaniaInfo();

            // Example: project code 12 gives a file named ImportLock_12 inside the control folder.
            LockFile = Path.Combine(PATH_FILE_CONTROL, "ImportLock_" + CONFIG.ProjectCode);
        }

        /// <summary>
        /// Read only by the parameterless StartImport; it may name a single file (any path with an
        /// extension) or a directory.
        /// </summary>
        public string PathXMLs { get; set; }
        public DataTable dtImported { get; set; }
        #endregion

        #region WEBSERVICE METHODS

        /// <summary>
        /// When true, SetIds leaves the fuel-statement rows with their loaded NUM_DOC even if the
        /// configuration enables that table.
        /// </summary>
        public bool IsNullEstadoDeCuentaCombustible { get; set; }

        /// <summary>
        /// Both WSSolicitudInfo and PathXMLs must be set first; if either is missing, the call
        /// returns the "StartImport: " error text instead of importing.
        /// </summary>
        public string StartImport() { return StartImport(WSSolicitudInfo, PathXMLs); }

        /// <summary>
        /// Drains a download session: it repeatedly fetches rows of downloaded files, imports them
        /// as a batch, marks them done and applies cancellations, until the session reports search
        /// and download finished and a poll returns nothing. The outcome is written back to the
        /// session in the finally block.
        /// </summary>
        public void ImportWeb(int SesionId, int tipo)
        {
            // A tipo of 0 selects issued documents; any other value selects received ones.
            var tipoDescarga = tipo == 0 ? CLS_SATProcess.CFDIType.Issued : CLS_SATProcess.CFDIType.Received;
            var error = string.Empty;

            var clsSATProcess = new CLS_SATProcess_DAL { ConnectionString = ConnectionString };

            try
            {
                var dataGMSAT = new CLS_gMaestraSAT_BAL();

                var _gMaestraDAL = new CLS_gMaestraSAT_DAL() { ConnectionString = ConnectionString };
                
                var Configuration = ConfGeneralBAL.GetGeneralConfigInfo();
                // When the configured folder equals the default relative value, the process's
                // current directory is prefixed. Example: session 7 with the default gives
                // CurrentDirectory\Importacion xml\FacturasEmitidas\7\, while any other value is
                // used as given plus the session folder. Both forms end with a separator, which
                // the file paths built below rely on.
                var pathOut = Configuration.FolderFacturasEmitidas == "Importacion xml\\FacturasEmitidas" ? Environment.CurrentDirectory + "\\" + Configuration.FolderFacturasEmitidas + "\\" + SesionId.ToString() + "\\" : Configuration.FolderFacturasEmitidas + "\\" + SesionId.ToString() + "\\";
                var pathIn = Configuration.FolderFacturasRecibidas == "Importacion xml\\FacturasRecibidas" ? Environment.CurrentDirectory + "\\" + Configuration.FolderFacturasRecibidas + "\\" + SesionId.ToString() + "\\" : Configuration.FolderFacturasRecibidas + "\\" + SesionId.ToString() + "\\";

                var dirCfdOut = new DirectoryInfo(pathOut);
                var dirCfdIn = new DirectoryInfo(pathIn);

                var dirOut = tipoDescarga == CLS_SATProcess.CFDIType.Issued ? dirCfdOut : dirCfdIn;

                // Assumes the session has a status row; with none, Rows[0] throws, and the catch
                // records that as the session error.
                var dtProgress = clsSATProcess.CargarStatusProcesos(SesionId).Rows[0];
                var doneAll = Convert.ToBoolean(dtProgress["DownloadFinished"]);
                var doneSearch = Convert.ToBoolean(dtProgress["SearchFinished"]);
                var AutoAccept = Convert.ToBoolean(dtProgress["KeepFiles"]);

                // The import options come from the session's status row, so each session is
                // imported with its own client, product, supplier, employee, keep-files and
                // overwrite choices.
                var wsSolicitud = new CLS_SolicitudInfo
                {
                    IdSolicitud = SesionId.ToString(),
                    ImportClients = Convert.ToBoolean(dtProgress["ImportClients"]),
                    ImportProducts = Convert.ToBoolean(dtProgress["ImportProducts"]),
                    ImportSuppliers = Convert.ToBoolean(dtProgress["ImportSuppliers"]),
                    ImportSuplierProduct = Convert.ToBoolean(dtProgress["ImportSuplierProduct"]),
                    ImportEmployes = Convert.ToBoolean(dtProgress["ImportEmployes"]),
                    ImportEmployesProduct = Convert.ToBoolean(dtProgress["ImportEmployesProduct"]),
                    KeepFiles = Convert.ToBoolean(dtProgress["KeepFiles"]),
                    Overwrite = Convert.ToBoolean(dtProgress["Overwrite"])
                };

                var UUIDs = string.Empty;
                var lstFiles = new List<string>();
                var lstUUIDS = new List<string[]>();
                // Starts at 1 so the loop runs at least once even when both finished flags are
                // already set.
                var downloaded = 1;
                var uuidsDownloaded = new List<string>();

                // Polling continues while search or download is unfinished, or while the previous
                // poll still returned rows. This drains files that arrived just before the
                // finished flags were set.
                while (!doneSearch || !doneAll || downloaded > 0)
                {
                    UUIDs = string.Empty;
                    uuidsDownloaded = new List<string>();
                    lstUUIDS = new List<string[]>();

                    // Requests up to MaxFilesByBulk (300) downloaded rows of the chosen type for
                    // the session.
                    var uuidsList = clsSATProcess.GetDownloadedCFDIs(SesionId, (int)tipoDescarga, MaxFilesByBulk);

                    if (uuidsList != null)
                        downloaded = uuidsList.Rows.Count;
                    else
                        downloaded = 0;

                    if (uuidsList.Rows.Count > 0)
                    {
                        foreach (DataRow uuid in uuidsList.Rows)
                        {
                            // Builds a comma-separated list of quoted UUIDs for
                            // SetCFDIStatusByUUIDs. Example: rows A and B give 'A','B'.
                            UUIDs += UUIDs.Length > 0 ? ",'" + uuid["UUID"] + "'" : "'" + uuid["UUID"] + "'";
                            // Each file is expected at the type's session folder under the name
                            // UUID.xml.
                            uuidsDownloaded.Add($"{dirOut.FullName}{uuid["UUID"]}.xml");
                            // Cancelled rows are collected with their cancellation date, or an
                            // empty string when the date is DBNull, for the cancellation update
                            // below.
                            if ((bool)uuid["Cancelled"])
                                lstUUIDS.Add(new string[] { uuid["UUID"].ToString(), uuid["DateCancellation"] == DBNull.Value ? "" : uuid["DateCancellation"].ToString() });
                        }
                    }

                    if (uuidsDownloaded.Count > 0)
                    {
                        // The whole poll is imported as one batch, without the 10 MB split. Any
                        // returned error text aborts the loop through the exception, and the
                        // finally block then records it for the session.
                        var urlResult = StartImport(wsSolicitud, uuidsDownloaded);

                        if (!string.IsNullOrWhiteSpace(urlResult))
                        {
                            throw new Exception(urlResult);
                        }

                        // Whenever files were listed, the UUID list is non-empty, so the rows are
                        // marked as successfully processed.
                        if (UUIDs.Length > 0)
                            clsSATProcess.SetCFDIStatusByUUIDs(SesionId, UUIDs, true, string.Empty);
                        else
                            clsSATProcess.SetCFDIStatusByUUIDs(SesionId, UUIDs, false, urlResult);
                    }

                    if (lstUUIDS.Count > 0)
                    {
                        // Applies the cancellations of this poll, using the configured date type.
                        clsSATProcess.UpdatagMaestraCancelado(SesionId, lstUUIDS, Configuration.TipoFecha);
                    }

                    if (tipoDescarga == CLS_SATProcess.CFDIType.Received)
                    {
                        // Only for received documents, the cancelled documents of the session are
                        // fetched and saved after each poll.
                        _gMaestraDAL.SaveCancelados(_gMaestraDAL.GetComprobanteCancelado(SesionId));
                    }

                    // The finished flags are re-read on each pass, so the loop sees progress made
                    // by the download side.
                    var dtProgress2 = clsSATProcess.CargarStatusProcesos(SesionId);
                    doneAll = Convert.ToBoolean(dtProgress2.Rows[0]["DownloadFinished"]);
                    doneSearch = Convert.ToBoolean(dtProgress2.Rows[0]["SearchFinished"]);

                    // An empty poll waits 10 seconds before the next one, which keeps the loop
                    // from hammering the database while downloads are still running.
                    if (downloaded == 0)
                        Thread.Sleep(10000);
                }
            }
            catch (Exception exc)
            {
                // The message is prefixed with ImportXMLSAT_Bulk: and escaped, because it is later
                // written to the database.
                error = Funciones.sqlEscape(string.Format("ImportXMLSAT_Bulk:{0}", exc.Message));
                // The finally block still runs after this return, so the error is recorded.
                return;
            }
            finally
            {
                // On success the error is empty: the process status is updated with an empty
                // message and no message row is added. Any other error, unless it carries the
                // marker, is stored both ways.
                if (!error.Contains(MssgProcessNew))
                {
                    clsSATProcess.UpdateImportSATProcess(SesionId, (int)tipoDescarga, error);

                    if (!string.IsNullOrEmpty(error))
                        CLS_SATProcess_DAL.AddMssgToProcess(SesionId, error);
                }
            }
        }

        /// <summary>
        /// Request options used by the parameterless StartImport.
        /// </summary>
        public CLS_SolicitudInfo WSSolicitudInfo { get; set; }

        /// <summary>
        /// Wraps the given paths as a single batch, with no size split, and returns
        /// ProcessImportXML's error text (empty on success).
        /// </summary>
        public string StartImport(CLS_SolicitudInfo solicitud, List<string> files)
        {
            var listFiles = new List<List<string>>();
            listFiles.Add(files);
            return ProcessImportXML(solicitud, listFiles);
        }
        #endregion

        #region NEW METHODS
        private bool _ActiveResumen = false;
        /// <summary>
        /// Must be set before an import starts: InitResume reads it once at the start, and each
        /// batch reads it again before merging its summary.
        /// </summary>
        public bool ActiveResume
        {
            get { return _ActiveResumen; }
            set { _ActiveResumen = value; }
        }
        /// <summary>
        /// Holds the merged ResumeImport rows of all batches; it is created only when ActiveResume
        /// was on at the start of an import.
        /// </summary>
        private DataTable dtResume { get; set; }

        public int ProgressImport { get; set; }
        public string MssgByXML { get; set; }
        public string MssgGeneral { get; set; }
        List<string> UUIDList = new List<string>();
        List<string> UUIDListWithError = new List<string>();
        List<string> UUIDNoExists = new List<string>();
        List<string> UUIDCancelledList = new List<string>();

        /// <summary>
        /// Turns a path into size-limited batches of files and imports them. Any exception,
        /// including a missing directory, comes back as text prefixed with "StartImport: ".
        /// </summary>
        public string StartImport(CLS_SolicitudInfo solicitud, string pathXmls)
        {
            try
            {
                if (solicitud == null || string.IsNullOrWhiteSpace(pathXmls))
                {
                    throw new Exception("Hacen falta parametros para iniciar el proceso");
                }

                var pathDir = new DirectoryInfo(pathXmls);
                FileInfo[] files;

                // Any path with an extension is treated as one file, whatever that extension is. A
                // directory contributes only its top-level *.xml files.
                if (Path.HasExtension(pathXmls))
                {
                    files = new FileInfo[] { new FileInfo(pathXmls) };
                }
                else
                {
                    files = pathDir.GetFiles("*.xml");
                }

                var contFileInLtPartial = 0;
                var contFilesRead = 0;
                var totalFiles = files.Length;

                var listFiles = new List<List<string>>();
                var lstxmls = new List<string>();

                Message.Title = "Leyendo información del directorio...";
                Message.Total = totalFiles;
                var currentFilesToCompare = 0;
                // Running byte total of the current batch, compared with LIMIT_XML_MB.
                long sizeListFileMB = 0;
                foreach (var xml in files)
                {
                    // The limit is checked before a file is added, so a batch closes only once it
                    // has reached 10485760 bytes and can exceed that by its last file. Example:
                    // files of 4, 4, 3 and 1 MB give batches [4, 4, 3] and [1].
                    if (sizeListFileMB >= LIMIT_XML_MB)
                    {
                        listFiles.Add(lstxmls);
                        lstxmls = new List<string>();
                        contFileInLtPartial = 0;
                        sizeListFileMB = 0;
                        // Remaining files are those not yet read, counting the one about to be
                        // added.
                        currentFilesToCompare = totalFiles - contFilesRead;
                        if (currentFilesToCompare < LIMIT_XML)
                        {
                            LIMIT_XML = currentFilesToCompare;
                        }
                    }
                    lstxmls.Add(xml.FullName.Trim());
                    contFileInLtPartial++;
                    contFilesRead++;
                    sizeListFileMB += xml.Length;

                    // The last file always closes the final batch. An empty directory yields no
                    // batches, yet ProcessImportXML still takes and releases the lock.
                    if (totalFiles == contFilesRead)//si es el ultimo archivo a leer
                    {
                        listFiles.Add(lstxmls);
                    }
                }

                return ProcessImportXML(solicitud, listFiles);
            }
            catch (Exception exc)
            {
                return "StartImport: " + exc.Message;
            }
        }

        /// <summary>
        /// Runs the batches one after another under the file lock and returns every error message
        /// joined into one string, empty when nothing failed. A failed batch does not stop the
        /// later ones, and batches already written stay committed.
        /// </summary>
        private string ProcessImportXML(CLS_SolicitudInfo solicitud, List<List<string>> listFilesToImport)
        {
            // Resets the summary table only when ActiveResume is on, so results from an earlier
            // run are dropped at the start.
            InitResume();
            var errors = string.Empty;

            try
            {

                // Blocks until this process holds the lock file; ImportLock retries indefinitely.
                ImportLock();
                foreach (var listFiles in listFilesToImport)
                {

                    try
                    {

                        var stopWatch = new Stopwatch();
                        stopWatch.Start();
                        Trace.WriteLine(String.Format("ARCHIVOS A PROCESAR : {0}", listFiles.Count));
                        // The task is waited on right away, so batches never overlap. An exception
                        // inside it surfaces from Wait as an AggregateException, which the catch
                        // below adds to the errors.
                        var importProcess = Task<DataTable>.Factory.StartNew(() =>
                        {
                            var dsToImport = new CLS_LoaderDataSet();

                            // Loader settings come from the request plus the configuration and
                            // company read in the constructor; rejected files go to an
                            // ERRORES_IMPORTAR folder under the issued-documents folder.
                            dsToImport.SetConfigImport(new CLS_LoaderSettings()
                            {
                                ImportType = CLS_LoaderDataSet.ImportType.WebService,
                                Overwrite = solicitud.Overwrite,
                                IdSolicitud = solicitud.IdSolicitud,
                                Clients = solicitud.ImportClients,
                                Suppliers = solicitud.ImportSuppliers,
                                Employees = solicitud.ImportEmployes,
                                Products = solicitud.ImportProducts,
                                ProductSuppliers = solicitud.ImportSuplierProduct,
                                ProductEmployees = solicitud.ImportEmployesProduct,
                                SolicitudId = solicitud.Id,
                                KeepFiles = solicitud.KeepFiles,
                                TipoFecha = _ConfGeneralInfo.TipoFecha,
                                FolderErrorsDefault = string.Format("{0}\\ERRORES_IMPORTAR\\", _ConfGeneralInfo.FolderFacturasEmitidas),
                                RFCCompany = _CompaniaInfo.Rfc,
                            });

                            dsToImport.SetLoaderQuery(ConnectionString, "gMaestraSAT", "UUIDSAT");

                            var lastRow = 0;
                            dsToImport.ImportMessage = Message;
                            dsToImport.SetConfig(solicitud);
                            if (lastRow > 0)// Validacion para saber si hay que poner el ImportId en los registros (Guarda inserta el numero de dsEnd). y las grillas lo utilizan para exportar
                            {
                                dsToImport.Counter = listFilesToImport[lastRow - 1].Count;
                            }

                            // Parses this batch's files into the DataSet whose tables SetIds,
                            // SetCamposHomologados and ImportBulk work on.
                            var dsEnd = dsToImport.Load(listFiles);
                            dsEnd = TrimFields(dsEnd);// quitar espacios al final y al inicio de los campos string de los DataTables 
                            // Must run before ImportBulk, which reads this field to decide what to
                            // delete when Overwrite is on.
                            dtUUIDsExistentes = new DataTable();
                            if (dsToImport.dtUUIDsExistentes != null)
                                dtUUIDsExistentes = dsToImport.dtUUIDsExistentes;

                            // Adds the block-id and timestamp columns before the bulk copy, so the
                            // column mappings can include them.
                            SetCamposHomologados(dsEnd);
                            ImportBulk(dsEnd, solicitud.Overwrite, ConnectionString);

                            // Catalogs are filled after the batch commit. Errors returned by
                            // ImportBooksAdicionales are added to the import's errors.
                            errors += ImportBooksAdicionales(dsToImport.GetDsAditionals(), ConnectionString);

                            // Becomes the task result; it is null when the loader produced no
                            // ResumeImport table.
                            return dsEnd.Tables["ResumeImport"];
                        });

                        importProcess.Wait();
                        Thread.Sleep(1);
                        stopWatch.Stop();
                        Trace.WriteLine(String.Format("Tiempo parcial: {0} | ARCHIVOS PROCESADOS : {1}", stopWatch.Elapsed, listFiles.Count));

                        // Only non-empty summaries are merged, and only while ActiveResume is on.
                        if ((_ActiveResumen && importProcess.Result != null) && (importProcess.Result.Rows.Count > 0))
                        {
                            dtResume.Merge(importProcess.Result);
                        }
                        // Forces a collection between batches, so the previous batch's DataSet can
                        // be reclaimed before the next one loads.
                        GC.Collect();
                    }
                    catch (Exception e)
                    {
                        // Appends this batch's failure and moves on to the next batch.
                        errors += e.Message;
                    }
                }


                // Releases the lock file once every batch has run.
                ImportUnlock();
            }
            catch (Exception e)
            {
                errors += e.Message;
            }

            // An empty string means every batch and every catalog loaded without error.
            return errors;
        }

        /// <summary>
        /// Turns the loader's local numbering, which restarts with every batch, into database
        /// numbering. For each configured table that has rows, it reads the table's current folio
        /// inside the import transaction, subtracts one and adds that offset to NUM_DOC. It also
        /// shifts each foreign key by the offset of the table it points to, so those links stay
        /// valid.
        /// </summary>
        private void SetIds(DataSet dataToImport, ref SqlConnection connection, ref SqlTransaction transacConnection)
        {
            // Without field mappings there is no way to tell which destination folio belongs to
            // which table, so the batch stops here.
            if (_ConfigFields == null)
                throw new Exception("No se a configurado el book de equivalencia de campo [FieldsImport]");

            // Offsets start at 0, so a child table handled before its parent, or whose parent is
            // absent, keeps its links unshifted.
            var oldIdMaster = 0;
            var oldIdComprobante = 0;
            var oldIdDetalle = 0;
            var oldIdImpuestoProducto = 0;
            var oldIdImpuestosTraslado = 0;
            var oldIdImpuestosRetenciones = 0;

            var oldIdComplementosPagosPago = 0;
            var oldIdComplementosPagosDoctoRelacionado = 0;
            var oldIdComplementosPagosImpuestos = 0;
            var oldIdComplementosPagosTraslado = 0;
            var oldIdComplementosPagosRetencion = 0;
            var oldIdComplementosPagosTotales = 0;

            var oldIdRecibo = 0;
            var oldIdNumOrden = 0;
            var oldIdComercioExterior = 0;
            var oldIdComercioExteriorMercancia = 0;
            var oldIdMercanciaDescripcionEspecifica = 0;
            var oldIdEstadoDeCuentaCombustible = 0;
            var oldIdACuentaTerceros = 0;
            var oldTipoRelacionCFDI = 0;
            var oldUUIDRelacionadoCFDI = 0;

            var oldIdBitacora = 0;
            var oldIdFailImportXml = 0;

            var oldIdImpuestosLocales = 0;
            var oldIdImpuestosTrasladoLocales = 0;
            var oldIdImpuestosRetencionesLocales = 0;

            var oldIdValesDeDespensaENC = 0;
            var oldIdValesDeDespensaDET = 0;

            // Tables are handled in configuration order, which decides which parent offsets are
            // already set when a child is reached.
            foreach (var fieldsConfig in _ConfigFields)
            {
                // Absent or empty tables are skipped, and their offset stays 0 for any child that
                // refers to them.
                DataTable dtAux = dataToImport.Tables[fieldsConfig.BookOrigen];
                if (dtAux != null && dtAux.Rows.Count > 0)
                {
                    var bookTableName = fieldsConfig.BookOrigen;

                    switch (bookTableName)
                    {
                        case "gMaestra":
                            // Example: if the folio call returns 501, the offset becomes 500 and a
                            // row with NUM_DOC 3 becomes 503.
                            oldIdMaster = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdMaster--;
                            foreach (DataRow rowAux in dataToImport.Tables["gMaestra"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdMaster + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                            }
                            break;

                        case "gComprobanteENC":
                            oldIdComprobante = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdComprobante--;
                            foreach (DataRow rowAux in dataToImport.Tables["gComprobanteENC"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdComprobante + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                // The master link uses the master offset computed in the gMaestra
                                // case, so gMaestra must precede this table in the configuration.
                                rowAux["IdgMaestra"] = oldIdMaster + Convert.ToInt32(rowAux["IdgMaestra"].ToString());
                            }
                            break;
                        #region FACTURAS
                        case "gComprobanteDET":
                            // Detail rows take the header's offset, so each one keeps pointing at
                            // its renumbered header.
                            oldIdDetalle = _gMaestraDAL.GetNextId(new CLS_MAESTRA().GetDetailTableName(fieldsConfig.BookDestino), ref connection, ref transacConnection);
                            foreach (DataRow rowAux in dataToImport.Tables["gComprobanteDET"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdComprobante + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                            }
                            break;
                        case "ImpuestoProducto":
                            oldIdImpuestoProducto = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdImpuestoProducto--;
                            foreach (DataRow rowAux in dataToImport.Tables["ImpuestoProducto"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdImpuestoProducto + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                            }
                            break;
                        case "ImpuestosTraslados":
                            oldIdImpuestosTraslado = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdImpuestosTraslado--;
                            foreach (DataRow rowAux in dataToImport.Tables["ImpuestosTraslados"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdImpuestosTraslado + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                // Tax rows point at the master record, so their IdComprobante is
                                // shifted by the master offset.
                                rowAux["IdComprobante"] = oldIdMaster + Convert.ToInt32(rowAux["IdComprobante"].ToString());
                            }
                            break;
                        case "ImpuestosRetenciones":
                            oldIdImpuestosRetenciones = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdImpuestosRetenciones--;
                            foreach (DataRow rowAux in dataToImport.Tables["ImpuestosRetenciones"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdImpuestosRetenciones + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                rowAux["IdComprobante"] = oldIdMaster + Convert.ToInt32(rowAux["IdComprobante"].ToString());
                            }
                            break;
                        #endregion
                        #region pagos
                        case "ComplementosPagosPago":
                            oldIdComplementosPagosPago = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdComplementosPagosPago--;
                            foreach (DataRow rowAux in dataToImport.Tables["ComplementosPagosPago"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdComplementosPagosPago + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                rowAux["OperacionId"] = oldIdMaster + Convert.ToInt32(rowAux["OperacionId"].ToString());
                            }
                            break;
                        case "ComplementosPagosDoctoRelacionado":
                            oldIdComplementosPagosDoctoRelacionado = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdComplementosPagosDoctoRelacionado--;
                            foreach (DataRow rowAux in dataToImport.Tables["ComplementosPagosDoctoRelacionado"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdComplementosPagosDoctoRelacionado + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                // Related-document rows point at a payment row, so they use the
                                // payment offset.
                                rowAux["OperacionId"] = oldIdComplementosPagosPago + Convert.ToInt32(rowAux["OperacionId"].ToString());
                            }
                            break;
                        case "ComplementosPagosImpuestos":
                            oldIdComplementosPagosImpuestos = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdComplementosPagosImpuestos--;
                            foreach (DataRow rowAux in dataToImport.Tables["ComplementosPagosImpuestos"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdComplementosPagosImpuestos + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                rowAux["OperacionId"] = oldIdComplementosPagosPago + Convert.ToInt32(rowAux["OperacionId"].ToString());
                            }
                            break;
                        case "ComplementosPagosTraslado":
                            oldIdComplementosPagosTraslado = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdComplementosPagosTraslado--;
                            foreach (DataRow rowAux in dataToImport.Tables["ComplementosPagosTraslado"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdComplementosPagosTraslado + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                // For DR rows, the parent is found by matching the
                                // related-document row whose CVE_ENC equals the local OperacionId.
                                // That row's NUM_DOC is taken as already renumbered, which holds
                                // when its table came earlier in the configuration. Rows whose
                                // Traslado is neither DR nor P keep their OperacionId unchanged.
                                if (rowAux["Traslado"].ToString() == "DR")
                                {
                                    var complemento = dataToImport.Tables["ComplementosPagosDoctoRelacionado"].Select($"{"CVE_ENC"} = '{Convert.ToInt32(rowAux["OperacionId"].ToString())}'");
                                    if (complemento != null && complemento.Length > 0)
                                    {
                                        var IdDoc = Convert.ToInt32(complemento[0]["NUM_DOC"]);
                                        rowAux["OperacionId"] = IdDoc;
                                    }
                                    else
                                    {
                                        // With no matching row, the impuestos offset is used when
                                        // it is positive; otherwise the payment offset is used.
                                        rowAux["OperacionId"] = (oldIdComplementosPagosImpuestos > 0 ? oldIdComplementosPagosImpuestos : oldIdComplementosPagosPago) + Convert.ToInt32(rowAux["OperacionId"].ToString());
                                    }
                                }
                                else if (rowAux["Traslado"].ToString() == "P")
                                {
                                    // P rows are matched the same way, against the payment table's
                                    // CVE_ENC.
                                    var complemento = dataToImport.Tables["ComplementosPagosPago"].Select($"{"CVE_ENC"} = '{Convert.ToInt32(rowAux["OperacionId"].ToString())}'");
                                    if (complemento != null && complemento.Length > 0)
                                    {
                                        var IdDoc = Convert.ToInt32(complemento[0]["NUM_DOC"]);
                                        rowAux["OperacionId"] = IdDoc;
                                    }
                                    else
                                    {
                                        rowAux["OperacionId"] = (oldIdComplementosPagosImpuestos > 0 ? oldIdComplementosPagosImpuestos : oldIdComplementosPagosPago) + Convert.ToInt32(rowAux["OperacionId"].ToString());
                                    }
                                }
                            }
                            break;

                        case "ComplementosPagosRetencion":
                            oldIdComplementosPagosRetencion = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdComplementosPagosRetencion--;
                            foreach (DataRow rowAux in dataToImport.Tables["ComplementosPagosRetencion"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdComplementosPagosRetencion + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                // Retention rows follow the same DR, P and fallback rules as the
                                // transfer rows above, keyed on the Retencion column.
                                if (rowAux["Retencion"].ToString() == "DR")
                                {
                                    var complemento = dataToImport.Tables["ComplementosPagosDoctoRelacionado"].Select($"{"CVE_ENC"} = '{Convert.ToInt32(rowAux["OperacionId"].ToString())}'");
                                    if (complemento != null && complemento.Length > 0)
                                    {
                                        var IdDoc = Convert.ToInt32(complemento[0]["NUM_DOC"]);
                                        rowAux["OperacionId"] = IdDoc;
                                    }
                                    else
                                    {
                                        rowAux["OperacionId"] = (oldIdComplementosPagosImpuestos > 0 ? oldIdComplementosPagosImpuestos : oldIdComplementosPagosPago) + Convert.ToInt32(rowAux["OperacionId"].ToString());
                                    }
                                }
                                else if (rowAux["Retencion"].ToString() == "P")
                                {
                                    var complemento = dataToImport.Tables["ComplementosPagosPago"].Select($"{"CVE_ENC"} = '{Convert.ToInt32(rowAux["OperacionId"].ToString())}'");
                                    if (complemento != null && complemento.Length > 0)
                                    {
                                        var IdDoc = Convert.ToInt32(complemento[0]["NUM_DOC"]);
                                        rowAux["OperacionId"] = IdDoc;
                                    }
                                    else
                                    {
                                        rowAux["OperacionId"] = (oldIdComplementosPagosImpuestos > 0 ? oldIdComplementosPagosImpuestos : oldIdComplementosPagosPago) + Convert.ToInt32(rowAux["OperacionId"].ToString());
                                    }
                                }
                            }
                            break;

                        case "ComplementosPagosTotales":
                            oldIdComplementosPagosTotales = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdComplementosPagosTotales--;
                            foreach (DataRow rowAux in dataToImport.Tables["ComplementosPagosTotales"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdComplementosPagosTotales + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                // Totals rows link straight to the master record.
                                rowAux["OperacionId"] = oldIdMaster + Convert.ToInt32(rowAux["OperacionId"].ToString());
                            }
                            break;
                        #endregion
                        case "gRecibos":
                            oldIdRecibo = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdRecibo--;
                            foreach (DataRow rowAux in dataToImport.Tables["gRecibos"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdRecibo + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                // Receipt rows carry two links: one to the comprobante header and
                                // one to the master record, each shifted by its own offset.
                                rowAux["ComprobanteId"] = oldIdComprobante + Convert.ToInt32(rowAux["ComprobanteId"].ToString());
                                rowAux["IdOperation"] = oldIdMaster + Convert.ToInt32(rowAux["IdOperation"].ToString());
                            }
                            break;
                        case "AddendaNumOrden":
                            oldIdNumOrden = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdNumOrden--;
                            foreach (DataRow rowAux in dataToImport.Tables["AddendaNumOrden"].Rows)
                            {
                                // A null NUM_DOC counts as 0, so such a row receives the bare
                                // offset.
                                rowAux["NUM_DOC"] = oldIdNumOrden + (rowAux["NUM_DOC"] != DBNull.Value ? Convert.ToInt32(rowAux["NUM_DOC"].ToString()) : 0);
                            }
                            break;

                            #region Comercio Exterior
                        case "ComercioExterior":
                            oldIdComercioExterior = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdComercioExterior--;
                            foreach (DataRow rowAux in dataToImport.Tables["ComercioExterior"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdComercioExterior + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                rowAux["OperacionId"] = oldIdMaster + Convert.ToInt32(rowAux["OperacionId"].ToString());
                            }
                            break;
                        case "ComercioExteriorMercancia":
                            oldIdComercioExteriorMercancia = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdComercioExteriorMercancia--;
                            foreach (DataRow rowAux in dataToImport.Tables["ComercioExteriorMercancia"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdComercioExteriorMercancia + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                // Goods rows point at foreign-trade rows, and the
                                // specific-description rows below point at goods rows, so all
                                // three tables must come in that order.
                                rowAux["OperacionId"] = oldIdComercioExterior + Convert.ToInt32(rowAux["OperacionId"].ToString());
                            }
                            break;

                        case "MercanciaDescripcionEspecifica":
                            oldIdMercanciaDescripcionEspecifica = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdMercanciaDescripcionEspecifica--;
                            foreach (DataRow rowAux in dataToImport.Tables["MercanciaDescripcionEspecifica"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdMercanciaDescripcionEspecifica + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                rowAux["OperacionId"] = oldIdComercioExteriorMercancia + Convert.ToInt32(rowAux["OperacionId"].ToString());
                            }
                            break;
                        #endregion
                        #region VALES DE DESPENSA
                        case "ValesDeDespensaENC":
                            oldIdValesDeDespensaENC = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdValesDeDespensaENC--;
                            foreach (DataRow rowAux in dataToImport.Tables["ValesDeDespensaENC"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdValesDeDespensaENC + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                            }
                            break;
                        case "ValesDeDespensaDET":
                            // The detail table reads no folio of its own; it reuses the header
                            // offset, so the header table must come first.
                            foreach (DataRow rowAux in dataToImport.Tables["ValesDeDespensaDET"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdValesDeDespensaENC + Convert.ToInt32(rowAux["Num_Doc"].ToString());
                            }
                            break;
                        #endregion
                        case "EstadoDeCuentaCombustible":
                            // The fuel-statement rows are renumbered only when the configuration
                            // enables them and IsNullEstadoDeCuentaCombustible is false; otherwise
                            // their NUM_DOC stays as loaded.
                            if (_ConfGeneralInfo.EstadoDeCuentaCombustible == true && !IsNullEstadoDeCuentaCombustible)
                            {
                                oldIdEstadoDeCuentaCombustible = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                                oldIdEstadoDeCuentaCombustible--;
                                foreach (DataRow rowAux in dataToImport.Tables["EstadoDeCuentaCombustible"].Rows)
                                {
                                    rowAux["NUM_DOC"] = oldIdEstadoDeCuentaCombustible + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                }
                            }
                            break;
                        case "ACuentaTerceros":
                            oldIdACuentaTerceros = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdACuentaTerceros--;
                            foreach (DataRow rowAux in dataToImport.Tables["ACuentaTerceros"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdACuentaTerceros + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                rowAux["gMaestraID"] = oldIdMaster + Convert.ToInt32(rowAux["gMaestraID"].ToString());
                            }
                            break;
                        #region Relaciones CFDI
                        case "TipoRelacionCFDI":
                            oldTipoRelacionCFDI = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldTipoRelacionCFDI--;
                            foreach (DataRow rowAux in dataToImport.Tables["TipoRelacionCFDI"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldTipoRelacionCFDI + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                rowAux["IdOperacion"] = oldIdMaster + Convert.ToInt32(rowAux["IdOperacion"].ToString());
                            }
                            break;
                        case "UUIDRelacionadoCFDI":
                            oldUUIDRelacionadoCFDI = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            // This case does not subtract one: with a returned value of 501, a row
                            // with NUM_DOC 1 becomes 502.
                            foreach (DataRow rowAux in dataToImport.Tables["UUIDRelacionadoCFDI"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldUUIDRelacionadoCFDI + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                // Each related UUID links to both its relation-type row and its
                                // master record.
                                rowAux["IdTipo"] = oldTipoRelacionCFDI + Convert.ToInt32(rowAux["IdTipo"].ToString());
                                rowAux["IdOperacion"] = oldIdMaster + Convert.ToInt32(rowAux["IdOperacion"].ToString());
                            }
                            break;
                        #endregion
                        #region Bitacora/FallasAlImportar
                        case "gBitacora":
                            oldIdBitacora = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdBitacora--;
                            foreach (DataRow rowAux in dataToImport.Tables["gBitacora"].Rows)
                            {
                                // NUM_DOC is parsed as a 64-bit value here and in FailImportXml.
                                rowAux["NUM_DOC"] = oldIdBitacora + Convert.ToInt64(rowAux["NUM_DOC"].ToString());
                                // Log entries with a blank master link keep it blank; only filled
                                // links are shifted.
                                if (!string.IsNullOrWhiteSpace(rowAux["IdgMaestra"].ToString()))
                                {
                                    rowAux["IdgMaestra"] = oldIdMaster + Convert.ToInt32(rowAux["IdgMaestra"].ToString());
                                }
                            }
                            break;
                        case "FailImportXml":
                            oldIdFailImportXml = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdFailImportXml--;
                            foreach (DataRow rowAux in dataToImport.Tables["FailImportXml"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdFailImportXml + Convert.ToInt64(rowAux["NUM_DOC"].ToString());
                            }
                            break;
                        #endregion
                        #region Impuresto Locales
                        case "ImpuestosLocales":
                            oldIdImpuestosLocales = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdImpuestosLocales--;
                            foreach (DataRow rowAux in dataToImport.Tables["ImpuestosLocales"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdImpuestosLocales + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                rowAux["IdgMaestra"] = oldIdMaster + Convert.ToInt32(rowAux["IdgMaestra"].ToString());
                            }
                            break;
                        case "ImpuestosTrasladosLocales":
                            oldIdImpuestosTrasladoLocales = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdImpuestosTrasladoLocales--;
                            foreach (DataRow rowAux in dataToImport.Tables["ImpuestosTrasladosLocales"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdImpuestosTrasladoLocales + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                rowAux["IdgMaestra"] = oldIdMaster + Convert.ToInt32(rowAux["IdgMaestra"].ToString());
                                // Local transfer and retention rows link to their local-tax row
                                // through the local-tax offset, so ImpuestosLocales must come
                                // first.
                                rowAux["IdImpuestoLocal"] = oldIdImpuestosLocales + Convert.ToInt32(rowAux["IdImpuestoLocal"].ToString());
                            }
                            break;
                        case "ImpuestosRetencionesLocales":
                            oldIdImpuestosRetencionesLocales = _gMaestraDAL.GetFolioOnly(fieldsConfig.BookDestino, ref connection, ref transacConnection);
                            oldIdImpuestosRetencionesLocales--;
                            foreach (DataRow rowAux in dataToImport.Tables["ImpuestosRetencionesLocales"].Rows)
                            {
                                rowAux["NUM_DOC"] = oldIdImpuestosRetencionesLocales + Convert.ToInt32(rowAux["NUM_DOC"].ToString());
                                rowAux["IdgMaestra"] = oldIdMaster + Convert.ToInt32(rowAux["IdgMaestra"].ToString());
                                rowAux["IdImpuestoLocal"] = oldIdImpuestosLocales + Convert.ToInt32(rowAux["IdImpuestoLocal"].ToString());
                            }
                            break;
                            #endregion
                    }
                }
            }
        }

        /// <summary>
        /// For every configured table present in the DataSet, this replaces the CVE_BLOQ and
        /// FHA_ALTA columns. CVE_BLOQ gets the destination book's id as its default, and FHA_ALTA
        /// gets the current time.
        /// </summary>
        private void SetCamposHomologados(DataSet dataSet)
        {
            try
            {
                foreach (var fieldsConfig in _ConfigFields)
                {
                    DataTable dtAux = dataSet.Tables[fieldsConfig.BookOrigen];

                    if (dtAux != null)
                    {
                        // Removing any existing columns first keeps Add from failing on a
                        // duplicate column name.
                        if (dtAux.Columns.Contains("CVE_BLOQ")) { dtAux.Columns.Remove("CVE_BLOQ"); }
                        if (dtAux.Columns.Contains("FHA_ALTA")) { dtAux.Columns.Remove("FHA_ALTA"); }

                        // A column added with a DefaultValue fills the rows already in the table,
                        // so every row gets the book id. The book is looked up once per
                        // configuration entry.
                        dtAux.Columns.Add(new DataColumn { ColumnName = "CVE_BLOQ", DataType = typeof(int), DefaultValue = _BookBAL.GetBook(fieldsConfig.BookDestino)?.Id });
                        // DateTime.Now is read once per table, so every row of that table in the
                        // batch carries the same timestamp.
                        dtAux.Columns.Add(new DataColumn { ColumnName = "FHA_ALTA", DataType = typeof(DateTime), DefaultValue = DateTime.Now });
                    }
                }
            }
            catch (Exception e)
            {
                throw e;
            }
        }
        /// <summary>
        /// Writes one batch in a single ReadCommitted transaction. When Overwrite is on, it first
        /// deletes the records whose UUIDs already exist, then renumbers the batch, bulk-copies
        /// each mapped table and advances folios. Either everything commits, or the transaction is
        /// rolled back and the exception rethrown.
        /// </summary>
        private void ImportBulk(DataSet dataSet, bool OverWrite, string ConnectionString)
        {
            SqlConnection connection = null;
            // The timeout keyword sets the connection timeout, here 9999 seconds.
            connection = new SqlConnection(ConnectionString + ";timeout=9999");
            SqlTransaction transacConnection = null;
            try
            {
                connection.Open();
                transacConnection = connection.BeginTransaction(IsolationLevel.ReadCommitted);
                Message.Title = "Importando Xmls...";
                var factName = string.Empty;
                // The temporary-table steps must run in this order on this connection and
                // transaction: create, fill, delete matching records, drop. A # table is visible
                // only within its own session.
                if (OverWrite && (dtUUIDsExistentes != null && dtUUIDsExistentes.Rows.Count > 0))
                {
                    gMaestraBAL.CreateTableUUIDS_TMP(ref transacConnection);
                    ImportBulkUUID_TMP(dtUUIDsExistentes, connection, transacConnection);
                    gMaestraBAL.ExecDeleteUUIDs(ref transacConnection);
                    gMaestraBAL.DROPTableUUIDS_TMP(ref transacConnection);
                }

                // Renumbering happens inside the transaction, after any deletions, so the folios
                // read reflect this same transaction.
                SetIds(dataSet, ref connection, ref transacConnection);
                foreach (DataTable dataTable in dataSet.Tables)
                {
                    // The summary table is only returned to the caller and is never written.
                    if (dataTable.TableName == "ResumeImport") continue;

                    using (SqlBulkCopy sqlBulk = new SqlBulkCopy(connection, SqlBulkCopyOptions.Default, transacConnection))
                    {
                        if (dataTable.Rows.Count > 0)
                        {
                            // Tables with no configuration entry are skipped silently.
                            var findTable = _ConfigFields.Find(x => x.BookOrigen == dataTable.TableName);
                            if (findTable != null)
                            {
                                string bookTableName = findTable.BookDestinoInterno;
                                sqlBulk.DestinationTableName = bookTableName;

                                // When Detalle lists mappings, only those columns are copied. When
                                // Detalle is null, no mappings are added and SqlBulkCopy matches
                                // columns by position.
                                findTable.Detalle?.ForEach(config =>
                                {
                                    sqlBulk.ColumnMappings.Add(config.CampoOrigen, config.CampoDestino);
                                });

                                sqlBulk.BulkCopyTimeout = 9999;
                                sqlBulk.WriteToServer(dataTable);

                                // For tables whose source name lacks DET, GetFolio gets the
                                // written row count and the open transaction. Example: 40 rows
                                // written to gMaestra pass 40.
                                if (!(findTable.BookOrigen.Contains("DET")))
                                {
                                    _gMaestraDAL.GetFolio(findTable.BookDestino, dataTable.Rows.Count, ref connection, ref transacConnection);
                                }
                                else
                                {
                                    if (findTable.BookOrigen == "gComprobanteDET")
                                    {
                                        var IdDoc = findTable.BookDestinoInterno;
                                    }
                                }
                            }
                        }
                    }
                }
                // Commits only after every table and folio step has succeeded.
                transacConnection.Commit();
            }
            catch (Exception e)
            {
                // The transaction is null when the connection failed to open, and then there is
                // nothing to roll back.
                transacConnection?.Rollback();
                throw e;
            }
            finally
            {
                if (connection != null)
                {
                    connection.Close();
                    connection.Dispose();
                }
                if (transacConnection != null)
                {
                    transacConnection.Dispose();
                }
            }
        }

        /// <summary>
        /// Variant of the bulk write that uses the caller's connection and transaction and never
        /// commits. It does not skip ResumeImport by name and passes GetFolio the row count plus
        /// one.
        /// </summary>
        private void ImportBulk(DataSet dataSet, ref SqlConnection Connection, ref SqlTransaction transacConnection)
        {
            try
            {
                foreach (DataTable dataTable in dataSet.Tables)
                {
                    using (SqlBulkCopy sqlBulk = new SqlBulkCopy(Connection, SqlBulkCopyOptions.Default, transacConnection))
                    {
                        //No importa las tablas sin datos
                        if (dataTable.Rows.Count > 0)
                        {
                            var findTable = _ConfigFields.Find(x => x.BookOrigen == dataTable.TableName);
                            if (findTable != null)
                            {
                                string bookTableName = findTable.BookDestinoInterno;
                                sqlBulk.DestinationTableName = bookTableName;

                                findTable.Detalle?.ForEach(config =>
                                {
                                    sqlBulk.ColumnMappings.Add(config.CampoOrigen, config.CampoDestino);
                                });

                                sqlBulk.BulkCopyTimeout = 9999;
                                sqlBulk.WriteToServer(dataTable);
                                if (!(findTable.BookOrigen.Contains("DET")))
                                {
                                    var IdDoc = _gMaestraDAL.GetFolio(findTable.BookDestino, dataTable.Rows.Count + 1, ref Connection, ref transacConnection);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                throw e;
            }
        }
        /// <summary>
        /// Copies the existing-UUID rows into #UUIDExistentes by column position. The table must
        /// already exist in this session, created by CreateTableUUIDS_TMP on the same connection
        /// and transaction.
        /// </summary>
        private void ImportBulkUUID_TMP(DataTable dtUUIDs, SqlConnection Connection, SqlTransaction transacConnection)
        {
            try
            {
                using (SqlBulkCopy sqlBulk = new SqlBulkCopy(Connection, SqlBulkCopyOptions.Default, transacConnection))
                {
                    sqlBulk.DestinationTableName = "#UUIDExistentes";
                    sqlBulk.BulkCopyTimeout = 9999;
                    sqlBulk.WriteToServer(dtUUIDs);
                }
            }
            catch (Exception e)
            {
                throw e;
            }
        }
        /// <summary>
        /// For each book listed in AditionalBooksMaster that has rows, this opens its own
        /// connection, creates the book's temporary table and inserts deduplicated rows into it. It
        /// then runs SP_BulkInsertToTables to merge them. Each book's failure is appended to the
        /// result, with a "|" after it, and the loop moves on to the next book.
        /// </summary>
        public string ImportBooksAdicionales(DataSet _dsAditionals, string ConnectionString)
        {
            var errors = string.Empty;
            try
            {
                // With no dataset, no tables or no master table, nothing runs and an empty string
                // is returned.
                if (_dsAditionals != null && _dsAditionals.Tables != null && _dsAditionals.Tables.Count > 0 && _dsAditionals.Tables["AditionalBooksMaster"] != null)
                {
                    foreach (DataRow rowBook in _dsAditionals.Tables["AditionalBooksMaster"].Rows)
                    {
                        // A master row whose named table is absent causes a null access; the outer
                        // catch ends the loop and appends that message.
                        if (_dsAditionals.Tables[rowBook["Book"].ToString()].Rows?.Count > 0)
                        {
                            var con = new SqlConnection(ConnectionString);
                            try
                            {
                                con.Open();
                                CreateBookTemp(rowBook["Book"].ToString(), rowBook["TableTemp"].ToString(), ref _dsAditionals, ref con);
                                // Inserts GetReadyData's output, which keeps one row per key
                                // combination, so duplicates within the batch do not reach the
                                // stored procedure.
                                var resultInsert = CLS_SATProcess_DAL.InsertTable(GetDataTempByBookName(rowBook["Book"].ToString(), ref _dsAditionals), rowBook["TableTemp"].ToString(), ref con);
                                if (string.IsNullOrEmpty(resultInsert))
                                {
                                    // Text arguments are escaped by doubling quotes. The Overwrite
                                    // value is inserted without quotes, and the user initials come
                                    // from gUsuario.
                                    var dtResultBook = SqlHelper.ExecuteDatatable(string.Format("EXEC [dbo].[{0}] '{1}', '{2}', '{3}', '{4}', '{5}', {6}", "SP_BulkInsertToTables", EscapeSqlLiteral(gUsuario.Iniciales), EscapeSqlLiteral(rowBook["TableTemp"].ToString()), EscapeSqlLiteral(rowBook["Book"].ToString()), EscapeSqlLiteral(rowBook["Fields"].ToString()), EscapeSqlLiteral(rowBook["FieldsKey"].ToString()), rowBook["Overwrite"]), con);
                                    // A non-empty first cell of the procedure's result is treated
                                    // as that book's error message.
                                    if (dtResultBook != null && dtResultBook.Rows.Count > 0 && dtResultBook.Rows[0][0] != DBNull.Value && !string.IsNullOrEmpty(dtResultBook.Rows[0][0].ToString()))
                                    {
                                        throw new Exception(dtResultBook.Rows[0][0].ToString());
                                    }
                                }
                                else
                                {
                                    throw new Exception(resultInsert);
                                }
                            }
                            catch (Exception exc)
                            {
                                errors += $"{exc.Message}|";
                            }
                            finally
                            {
                                con.Close();
                                con.Dispose();
                            }
                        }
                    }
                    // Disposes the DataSet passed in, so callers must not use it after this
                    // returns.
                    _dsAditionals.Dispose();
                }
                return errors;
            }
            catch (Exception e) { return errors + e.Message; }
        }
        /// <summary>
        /// Doubles single quotes so the value can sit inside a quoted SQL literal. A null stays
        /// null, which string.Format writes as an empty value.
        /// </summary>
        private static string EscapeSqlLiteral(string value)
        {
            return value?.Replace("'", "''");
        }
        /// <summary>
        /// Builds a CREATE TABLE statement from the book's template, covering only the dataset
        /// columns the template knows. It then stores the resulting field list back into the book's
        /// master row.
        /// </summary>
        void CreateBookTemp(string BookName, string TableNameTemp, ref DataSet _dsAditionals, ref SqlConnection connection)
        {
            var cols = new List<string>();
            var fields = new List<string>();
            var _Template = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template(new CLS_Book().GetBook(BookName).TemplateId);
            if (_Template == null) return;

            // Only columns that exist both in the dataset table and in the template become
            // temporary-table columns.
            foreach (DataColumn ColData in GetColsTableTempByBookName(BookName, ref _dsAditionals))
            {
                if (_Template.Fields.Contains(ColData.ColumnName))
                {
                    var _Field = _Template.Fields.GetField(ColData.ColumnName, 'E');
                    if (_Field != null)
                    {
                        // A field name is recorded even when its type matches none of the cases
                        // below, in which case it gets no column in CREATE TABLE.
                        fields.Add(_Field.FieldName);
                        switch (_Field.FieldType.ToUpper())
                        {
                            case "CLAVE":
                            case "TEXTO":
                            case "ARCHIVO":
                                // Lengths above 4000 become nvarchar(MAX), since 4000 is the
                                // longest fixed nvarchar length. Example: 5000 gives nvarchar(MAX)
                                // and 100 gives nvarchar(100).
                                cols.Add(string.Format("{0} nvarchar({1})", _Field.FieldName, _Field.Length > 4000 ? "MAX" : _Field.Length.ToString()));
                                break;
                            case "NUMERO":
                                cols.Add(string.Format("{0} float", _Field.FieldName));
                                break;
                            case "FECHA":
                                cols.Add(string.Format("{0} datetime", _Field.FieldName));
                                break;
                            case "SINO":
                                cols.Add(string.Format("{0} bit", _Field.FieldName));
                                break;
                            default: break;
                        }
                    }
                }
            }
            // Creates the table in dbo under the given name. If a table of that name already
            // exists, the statement fails and the failure is reported as that book's error.
            SqlHelper.ExecuteNonQuery(string.Format("CREATE TABLE [dbo].[{0}] ({1});", TableNameTemp, string.Join(",", cols)), connection);
            // Rows.Find needs a primary key on the master table's Book column. The updated Fields
            // value is what the stored-procedure call reads afterwards.
            _dsAditionals.Tables["AditionalBooksMaster"].Rows.Find(BookName).BeginEdit();
            _dsAditionals.Tables["AditionalBooksMaster"].Rows.Find(BookName)["Fields"] = string.Join(",", fields);
            _dsAditionals.Tables["AditionalBooksMaster"].Rows.Find(BookName).EndEdit();
        }
        /// <summary>
        /// Picks the key columns that identify a row for each known book. Any other book name
        /// returns null.
        /// </summary>
        DataTable GetDataTempByBookName(string BookName, ref DataSet _dsAditionals)
        {
            var dt = _dsAditionals.Tables[BookName];
            switch (BookName)
            {
                case "eClient":
                    return GetReadyData(ref dt, new string[] { "RFC" });
                case "eSupplier":
                    return GetReadyData(ref dt, new string[] { "RFC" });
                case "eEmployee":
                    return GetReadyData(ref dt, new string[] { "NumEmpleado" });
                case "eProduct":
                    return GetReadyData(ref dt, new string[] { "Clave" });
                case "eProductSupplier":
                    return GetReadyData(ref dt, new string[] { "Clave", "RFCProveedor" });
                case "eProductTrabajador":
                    return GetReadyData(ref dt, new string[] { "Clave", "CodigoProducto" });
            }
            return null;
        }
        /// <summary>
        /// Keeps the first row for each distinct combination of the key columns, replaces the
        /// caller's table with the result and returns it. Example: rows with RFC A, A and B give
        /// two rows, the first A and B.
        /// </summary>
        DataTable GetReadyData(ref DataTable dt, string[] colsName)
        {
            // ToTable with distinct set to true yields one row per key combination, in the order
            // the combinations first appear.
            var dtKeys = dt.DefaultView.ToTable(true, colsName);
            var table = new DataTable();
            foreach (DataColumn col in dt.Columns)
            {
                table.Columns.Add(new DataColumn(col.ColumnName, col.DataType));
            }
            foreach (DataRow row in dtKeys.Rows)
            {
                List<string> conds = new List<string>();
                for (int i = 0; i < colsName.Length; i++)
                {
                    // Null keys are matched with IS NULL; other values are quoted, with any quotes
                    // doubled so the filter parses.
                    conds.Add(row[i] == DBNull.Value ? string.Format("{0} IS NULL", colsName[i]) : string.Format("{0}='{1}'", colsName[i], row[i].ToString().Replace("'", "''")));
                }
                var rows = dt.Select(string.Join(" AND ", conds));
                // Every key combination came from the table, so at least one row matches, and the
                // first one is kept.
                table.ImportRow(rows[0]);
            }
            dt = table;
            return dt;
        }
        /// <summary>
        /// Returns the column collection of the named book's table. Any other name returns null,
        /// and CreateBookTemp's loop then fails on it.
        /// </summary>
        DataColumnCollection GetColsTableTempByBookName(string BookName, ref DataSet _dsAditionals)
        {
            switch (BookName)
            {
                case "eClient":
                    return _dsAditionals.Tables["eClient"].Columns;
                case "eSupplier":
                    return _dsAditionals.Tables["eSupplier"].Columns;
                case "eEmployee":
                    return _dsAditionals.Tables["eEmployee"].Columns;
                case "eProduct":
                    return _dsAditionals.Tables["eProduct"].Columns;
                case "eProductSupplier":
                    return _dsAditionals.Tables["eProductSupplier"].Columns;
                case "eProductTrabajador":
                    return _dsAditionals.Tables["eProductTrabajador"].Columns;
            }
            return null;
        }
        #endregion NEW METHODS
        #region SYNC
        /// <summary>
        /// Spreads out processes that start together by waiting up to 5 seconds, ensures the lock
        /// file exists, then holds it open for reading.
        /// </summary>
        private void ImportLock()
        {
            try
            {
                Thread.Sleep(new Random().Next(5000));
                var path = Path.GetDirectoryName(LockFile);
                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }
                if (!File.Exists(LockFile))
                {
                    File.Create(LockFile).Dispose();
                }
                // FileShare.Write lets others open the file only for writing, so another import's
                // read open fails while this stream is open.
                reader = File.Open(LockFile, FileMode.Open, FileAccess.Read, FileShare.Write);
            }
            catch (Exception)
            {
                // On any failure it waits 10 seconds and tries again, recursing with no limit, so
                // the caller waits until the lock is free.
                Thread.Sleep(10000);
                ImportLock();
            }
        }

        /// <summary>
        /// Closes the held stream, which frees the lock for waiting processes, and deletes the
        /// file; any failure propagates to ProcessImportXML.
        /// </summary>
        private void ImportUnlock()
        {
            try
            {
                if (File.Exists(LockFile))
                {
                    if (reader != null) reader.Dispose();
                    File.Delete(LockFile);
                }
            }
            catch (Exception)
            {
                throw;
            }
        }
        #endregion
        #region RESUMEN
        void InitResume()
        {
            // When ActiveResume is off, no table is created here and any earlier table stays as it
            // was.
            if (_ActiveResumen) dtResume = new DataTable();
        }
        /// <summary>
        /// Returns null when no import has run with ActiveResume on.
        /// </summary>
        public DataTable GetResumenImport()
        {
            return dtResume;
        }
        /// <summary>
        /// Trims five text columns of gRecibos in place; all other tables pass through unchanged.
        /// </summary>
        private DataSet TrimFields(DataSet data)
        {
            foreach (DataTable dt in data.Tables)
            {
                if (dt.TableName == "gRecibos")
                {
                    if (dt.Rows.Count == 0) continue;
                    foreach (DataRow dr in dt.Rows)
                    {
                        // ToString turns DBNull into an empty string, so null values in these
                        // columns become empty strings.
                        dr["RegistroPatronal"] = dr["RegistroPatronal"].ToString().Trim();
                        dr["Concepto"] = dr["Concepto"].ToString().Trim();
                        dr["TipoContrato"] = dr["TipoContrato"].ToString().Trim();
                        dr["TipoJornada"] = dr["TipoJornada"].ToString().Trim();
                        dr["ClaveEntFed"] = dr["ClaveEntFed"].ToString().Trim();
                    }
                    // Marks the edited rows as unchanged; SqlBulkCopy still writes every row
                    // later.
                    dt.AcceptChanges();
                }
            }
            return data;
        }
        #endregion

    }
}
