/*
 * Imports downloaded SAT CFDI XML files into the database in batches. There are two entry points.
 * ImportWeb polls a session's download table and hands each polled set of file paths to
 * StartImport. StartImport(solicitud, path) splits a folder's XML files into groups of about 10
 * MB. Both reach ProcessImportXML, which holds a lock file for the project while it works through
 * the groups. For each group, CLS_LoaderDataSet loads the XMLs into a DataSet and the book columns
 * are added. SetIds then turns batch numbers into folios, and every table is bulk-copied inside
 * one SQL transaction. After that, the additional catalogue books are merged on their own
 * connections, and error texts are collected into the returned string instead of being thrown.
 */
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.XPath;
using Ionic.Zip;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.PAT;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.Controls.Heartbeat;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWS;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion;
using System.Threading.Tasks;
using System.Data;
using System.Data.SqlClient;
using System.Reflection;
using System.Diagnostics;
using System.Threading;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using Oracle.ManagedDataAccess.Client;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    // these names stand in two of the referenced namespaces: the one this file means
    using CLS_Template = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template;

    // Funciones here is EVRERA's class: the library's namespace Core.Funciones would hide it from the usings above
    using Funciones = LORVAVEX.EVRERA.Funciones;

    /// <summary>
    /// All groups of one run share the state held in these fields. The worker task overwrites
    /// dtUUIDsExistentes for each group and ImportBulk reads it afterwards. The same Message object
    /// is handed to every loader, and dtResume collects resume rows across groups, so one instance
    /// serves one import at a time.
    /// </summary>
    public class CLS_ImportarCFDISATv2
    {
        #region VARIABLES

        /// <summary>
        /// The lock file lives in an AuditaNetTMP folder beside the executing assembly, with one
        /// file per project code. Imports of the same project on the same install therefore wait
        /// for each other, while imports of different projects do not.
        /// </summary>
        private readonly string LockFile = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "AuditaNetTMP", $"ImportLock_{GLOBAL.CONFIG.ProjectCode}");
        private CLS_MAESTRA _MaestraDAL;
        private CLS_gMaestraSAT_BAL gMaestraBAL = new CLS_gMaestraSAT_BAL();
        private CLS_ImpuestoProductoBAL ImpProductosBAL = new CLS_ImpuestoProductoBAL();
        private CLS_GeneralConfig_BAL ConfGeneralBAL;
        private CLS_GeneralConfig_Info _ConfGeneralInfo;
        private readonly CLS_CompaniaBAL _CompaniaBAL;
        private readonly CLS_CompaniaInfo _CompaniaInfo;
        private bool AutoImmportClient = false;
        private bool AutoImmportSupplier = false;
        private bool AutoImmportTrabajador = false;
        private bool AutoImmportProduct = false;
        private bool AutoImportSupplierProduct = false;
        private bool AutoImportTrabajadorProduct = false;
        private CLS_BookDataset ClientsDataset;
        private CLS_BookDataset SuppliersDataset; 
        private CLS_BookDataset TrabajadorDataset;
        private CLS_BookDataset ProductDataset;
        private CLS_BookDataset SupplierProductDataset;
        private CLS_BookDataset TrabajadorProductDataset;
        private int ContFilesProcessed = 0; //Contador para mostrar caja de progreso
        private CLS_UtilImport UtilImport;
        private string UUIDActivo = string.Empty;
        private string UUIDFile = string.Empty;
        private double ProgressAmount = 0;//Monto que sera actualizado en la caja de progreso
        private double ProgressCounter = 0;//Contador para mostrar caja de progreso
        private double ProgressCounterBack = 0;//Contador para mostrar caja de progreso
        /// <summary>
        /// ImportWeb passes this value to GetDownloadedCFDIs as the size limit of each polled
        /// batch.
        /// </summary>
        private const int MaxFilesByBulk = 300;
        private const int MaxFilesForProcess = 1000;
        /// <summary>
        /// ImportWeb's finally block skips writing the session status and the process message when
        /// the error text contains this value.
        /// </summary>
        private string MssgProcessNew = "ProcesoImportacionNuevo";

        private CLS_FieldsImport_BAL _ConfigFields_BAL;
        private List<CLS_FieldsImport_Info> _ConfigFields;

        private LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book _BookBAL;

        private string ConnectionString;

        private CLS_gMaestraSAT_DAL _gMaestraDAL;
        private List<string> UUIDList = new List<string>();
        private List<string> UUIDListWithError = new List<string>();
        private List<string> UUIDNoExists = new List<string>();
        private List<string> UUIDCancelledList = new List<string>();

        private bool _ActiveResumen = false;
        /// <summary>
        /// When true, SetIds leaves EstadoDeCuentaCombustible rows without folios, even if the
        /// general configuration enables that book.
        /// </summary>
        public bool IsNullEstadoDeCuentaCombustible { get; set; } = false;

        #region PROPIEDADES

        //Ruta donde se encuentran los xmls para importar
        public string PathXMLs { get; set; }

        //DataTable donde se guarda el uuid y la fecha de los xmls exitosamente importados o actualizados
        public DataTable dtImported { get; set; }

        //Determina el progreso del proceso de migración
        public int ProgressImport { get; set; }
        /// <summary>
        /// Progress object shared with callers. StartImport sets its title and total, ImportBulk
        /// changes the title, and each group's loader receives this same instance through
        /// ImportMessage.
        /// </summary>
        public CLS_ImportMessage Message { get; set; } = new CLS_ImportMessage();

        //Mensajes por cada xml
        public string MssgByXML { get; set; }

        //Mensaje General
        public string MssgGeneral { get; set; }

        //datos de la solicitud
        public CLS_SolicitudInfo WSSolicitudInfo { get; set; }
        /// <summary>
        /// Set this before calling an import. InitResume then creates dtResume, and each group's
        /// ResumeImport table is merged into it, to be read back with GetResumenImport.
        /// </summary>
        public bool ActiveResume { get => _ActiveResumen; set { _ActiveResumen = value; } }
        DataTable dtResume { get; set; }
        /// <summary>
        /// When a new group starts and fewer files than this remain ungrouped, StartImport lowers
        /// the value to that remaining count. The lowered value stays on the instance for later
        /// calls.
        /// </summary>
        long LIMIT_XML = 1000;
        /// <summary>
        /// Size cap for StartImport(solicitud, path), in bytes: 1024 * 1024 * 10 = 10,485,760. A
        /// group is closed once the summed file lengths reach it.
        /// </summary>
        long LIMIT_XML_MB = 1024 * 1024 * 10;

        bool IsMISATIX = GLOBAL.CONFIG.LicenseSerial.Contains("PACC-AR00-0000-000");

        /// <summary>
        /// Replaced for each group from the loader's dtUUIDsExistentes. ImportBulk uses it to
        /// delete the existing records before re-inserting them when Overwrite is on.
        /// </summary>
        DataTable dtUUIDsExistentes = new DataTable();

        #endregion

        #endregion
        #region CONSTRUCTORES

        /// <summary>
        /// A null, empty or whitespace argument falls back to the system connection string, and
        /// every DAL and BAL given a ConnectionString here receives the chosen value. The
        /// constructor already reads the general configuration, the AuditaNet field mappings and
        /// the company info, so creating an instance needs a reachable database. _CompaniaBAL is
        /// built without the chosen connection string.
        /// </summary>
        public CLS_ImportarCFDISATv2(string ConnectionString = "")
        {
            this.ConnectionString = System.String.IsNullOrWhiteSpace(ConnectionString) ? GLOBAL.CONFIG.SystemConnectionString :  ConnectionString;
            _MaestraDAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
            _gMaestraDAL = new CLS_gMaestraSAT_DAL() { ConnectionString = this.ConnectionString };
            ConfGeneralBAL = new CLS_GeneralConfig_BAL() { ConnectionString = this.ConnectionString };
            _ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
            _ConfigFields_BAL = new CLS_FieldsImport_BAL() { ConnectionString = this.ConnectionString };
            // These mappings drive SetIds, SetCamposHomologados and ImportBulk. Each entry links a
            // DataSet table (BookOrigen) to a destination book (BookDestino), its physical table
            // (BookDestinoInterno) and per-column mappings (Detalle).
            _ConfigFields = _ConfigFields_BAL.GetFieldsByProduct("AuditaNet");
            _BookBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book() { ConnectionString = this.ConnectionString };
            _CompaniaBAL = new CLS_CompaniaBAL();
            _CompaniaInfo = _CompaniaBAL.GetCompaniaInfo();
        }
        #endregion

        #region METODOS PUBLICOS
        /// <summary>
        /// Reads the WSSolicitudInfo and PathXMLs properties, so both must be set first. If either
        /// is missing, the text returned begins with "StartImport:"; otherwise the result is
        /// ProcessImportXML's error string, which is empty when everything succeeds.
        /// </summary>
        public string StartImport()
        {
            return StartImport(WSSolicitudInfo, PathXMLs);
        }        
        /// <summary>
        /// Polls session SesionId and imports downloaded CFDIs of one type until search and
        /// download are both marked finished and a poll returns no rows. tipo 0 becomes enum value
        /// 0, and any other number becomes 1. An error in any batch ends the loop. The finally
        /// block then writes the outcome to the session, with an empty message on success.
        /// </summary>
        public void ImportWeb(int SesionId, int tipo)
        {
            CLS_SATProcess.CFDIType CFDIType = (CLS_SATProcess.CFDIType)(tipo == 0 ? 0 : 1);
            string Message = string.Empty;
            // This one DAL instance serves the polling, the per-batch status updates, the
            // cancellation updates and the final status write in the finally block.
            var eProcessDAL = new DataLayer.SATProcess.CLS_SATProcess_DAL() { ConnectionString = ConnectionString };
            try
            {
                var gMaestraBal = new CLS_gMaestraSAT_BAL();

                var _gMasterDAL = new CLS_gMaestraSAT_DAL() { ConnectionString = ConnectionString };

                var GeneralConfigInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                // A folder setting equal to its default relative value is resolved under the
                // current directory; any other value is used as given. The session id is appended
                // as a subfolder either way. For example, the default issued folder with session
                // 42 gives <current directory>\Importacion xml\FacturasEmitidas\42\.
                var FolderIssued = GeneralConfigInfo.FolderFacturasEmitidas == "Importacion xml\\FacturasEmitidas" ? $"{Environment.CurrentDirectory}\\{GeneralConfigInfo.FolderFacturasEmitidas}\\{SesionId}\\" : $"{GeneralConfigInfo.FolderFacturasEmitidas}\\{SesionId}\\";
                var FolderReceived = GeneralConfigInfo.FolderFacturasRecibidas == "Importacion xml\\FacturasRecibidas" ? $"{Environment.CurrentDirectory}\\{GeneralConfigInfo.FolderFacturasRecibidas}\\{SesionId}\\" : $"{GeneralConfigInfo.FolderFacturasRecibidas}\\{SesionId}\\";
                var FolderRetIssued = GeneralConfigInfo.FolderRetencionesEmitidas == "Importacion xml\\RetencionesEmitidas" ? $"{Environment.CurrentDirectory}\\{GeneralConfigInfo.FolderRetencionesEmitidas}\\{SesionId}\\" : $"{GeneralConfigInfo.FolderRetencionesEmitidas}\\{SesionId}";
                var FolderRetReceived = GeneralConfigInfo.FolderRetencionesRecibidas == "Importacion xml\\RetencionesRecibidas" ? $"{Environment.CurrentDirectory}\\{GeneralConfigInfo.FolderRetencionesRecibidas}\\{SesionId}\\" : $"{GeneralConfigInfo.FolderRetencionesRecibidas}\\{SesionId}\\";



                var DirIssued = new DirectoryInfo(FolderIssued); //Carpeta emitidos
                var DirReceived = new DirectoryInfo(FolderReceived); // carpeta Recibidos
                // The CFDI type decides whether file paths are built from the issued folder or the
                // received folder.
                var Dir = CFDIType == CLS_SATProcess.CFDIType.Invoice ? DirIssued : DirReceived;
                // Rows[0] expects the session to have a status row. An empty result throws here,
                // and the catch turns that into the session's error message.
                var DtSessionInfo = eProcessDAL.CargarStatusProcesos(SesionId).Rows[0]; // Tabla con registro para cada tipo
                var DownloadFinished = Convert.ToBoolean(DtSessionInfo["DownloadFinished"]); //Terminado descarga
                var SearchFinished = Convert.ToBoolean(DtSessionInfo["SearchFinished"]); //Terminado busqueda
                var KeepFiles = Convert.ToBoolean(DtSessionInfo["KeepFiles"]); // Mantener archivos XML


                // The import options come from the session row, not from WSSolicitudInfo.
                // IdSolicitud carries the session id as text.
                var Solicitud = new CLS_SolicitudInfo()
                {
                    IdSolicitud = SesionId.ToString(),
                    ImportClients = Convert.ToBoolean(DtSessionInfo["ImportClients"]),
                    ImportProducts = Convert.ToBoolean(DtSessionInfo["ImportProducts"]),
                    ImportSuppliers = Convert.ToBoolean(DtSessionInfo["ImportSuppliers"]),
                    ImportSuplierProduct = Convert.ToBoolean(DtSessionInfo["ImportSuplierProduct"]),
                    ImportEmployes = Convert.ToBoolean(DtSessionInfo["ImportEmployes"]),
                    ImportEmployesProduct = Convert.ToBoolean(DtSessionInfo["ImportEmployesProduct"]),
                    KeepFiles = Convert.ToBoolean(DtSessionInfo["KeepFiles"]),
                    Overwrite = Convert.ToBoolean(DtSessionInfo["Overwrite"])
                };

                var UUIDsDownloaded = string.Empty;
                var ListXML = new List<string>();
                var ListUUIDCancelled = new List<string[]>();
                // Starting at 1 makes the loop run at least one poll, even when search and
                // download are already finished at the start.
                var ProccesCount = 1;
                var ListXML2 = new List<string>();
                // The loop continues while search is pending, while download is pending, or while
                // the last poll returned rows. It therefore ends only after an empty poll made
                // when both flags read finished.
                while (!SearchFinished || (!DownloadFinished || ProccesCount > 0))
                {
                    // These collections are reset on every pass, so each status update covers only
                    // the UUIDs of the current batch.
                    UUIDsDownloaded = string.Empty;

                    ListXML2 = new List<string>();
                    ListUUIDCancelled = new List<string[]>();
                    // If the result is null, the count becomes 0. A result that is not null sets
                    // the count to the number of rows returned, which drives both the loop
                    // condition and the wait at its end.
                    var Downloaded = eProcessDAL.GetDownloadedCFDIs(SesionId, (int)CFDIType, MaxFilesByBulk);
                    if (Downloaded != null)
                        ProccesCount = Downloaded.Rows.Count;
                    else
                        ProccesCount = 0;
                    if (Downloaded.Rows.Count > 0)
                    {
                        foreach (DataRow dr in Downloaded.Rows)
                        {
                            // Builds a comma-separated list of quoted UUIDs, for example 'A','B',
                            // for SetCFDIStatusByUUIDs. Each file path is the folder's full name
                            // followed by the UUID and .xml, so it depends on the folder path
                            // ending in a backslash.
                            UUIDsDownloaded += UUIDsDownloaded.Length > 0 ? $",'{dr["UUID"].ToString()}'" : $"'{dr["UUID"].ToString()}'";
                            ListXML2.Add($"{Dir.FullName}{dr["UUID"].ToString()}.xml");
                            // Cancelled rows are collected with their cancellation date. A DBNull
                            // date is sent as an empty string.
                            if ((bool)dr["Cancelled"])
                            {
                                ListUUIDCancelled.Add(new string[] { dr["UUID"].ToString(), dr["DateCancellation"] == DBNull.Value ? "" : dr["DateCancellation"].ToString() });
                            }                           
                        }
                    }
                    // An empty poll skips the import and the status update, but the cancellation
                    // steps below still run on every pass.
                    if (ListXML2.Count > 0)
                    {
                        // All paths of the batch go in as a single group. Any error text throws
                        // into the catch, which ends the whole loop, so that batch's UUIDs are
                        // never marked as imported.
                        var MsgTmp = StartImport(Solicitud, ListXML2);
                        if (!string.IsNullOrWhiteSpace(MsgTmp))
                        {
                            throw new Exception(MsgTmp);
                        }

                        //Actualiza estatus de CFDIDownload para los uuid insertados y/o actualizados
                        if (UUIDsDownloaded.Length > 0)
                            eProcessDAL.SetCFDIStatusByUUIDs(SesionId, UUIDsDownloaded, true, string.Empty);
                        else
                            eProcessDAL.SetCFDIStatusByUUIDs(SesionId, UUIDsDownloaded, false, MsgTmp);
                    }
                    if (ListUUIDCancelled.Count > 0)
                    {
                        // Cancellations are applied after the batch import, using the configured
                        // date type.
                        eProcessDAL.UpdatagMaestraCancelado(SesionId, ListUUIDCancelled, GeneralConfigInfo.TipoFecha);
                    }
                    if (CFDIType == CLS_SATProcess.CFDIType.Received)
                    {
                        // For received CFDIs, the session's cancelled receipts are saved on every
                        // pass, whether or not the pass imported anything.
                        _gMasterDAL.SaveCancelados(_gMasterDAL.GetComprobanteCancelado(SesionId));
                    }
                    //Actualiza estatus de CFDISession para buscar si ya terminaron las descargas
                    var _DtSessionInfo = eProcessDAL.CargarStatusProcesos(SesionId);
                    // The flags are read again after each batch, so the loop notices downloads or
                    // searches that finished while it was importing.
                    DownloadFinished = Convert.ToBoolean(_DtSessionInfo.Rows[0]["DownloadFinished"]); //Terminado descarga
                    SearchFinished = Convert.ToBoolean(_DtSessionInfo.Rows[0]["SearchFinished"]); //Terminado busqueda

                    // The 10-second wait happens only after an empty poll, so full batches are
                    // processed back to back.
                    if (ProccesCount == 0)
                        Thread.Sleep(10000);

                }
            }
            catch (Exception ex)
            {

                // The text is prefixed with ImportXMLSAT_Bulk and run through sqlEscape before
                // being stored as the session's message.
                Message = Funciones.sqlEscape(string.Format("ImportXMLSAT_Bulk:{0}", ex.Message));
            }
            finally
            {
                // On success Message is empty. The status update still runs with that empty text,
                // and AddMssgToProcess is skipped.
                if (!Message.Contains(MssgProcessNew))
                {
                    eProcessDAL.UpdateImportSATProcess(SesionId, (int)CFDIType, Message);
                    if (!string.IsNullOrEmpty(Message))
                    {
                        DataLayer.SATProcess.CLS_SATProcess_DAL.AddMssgToProcess(SesionId, Message);
                    }
                }
            }
        }
        /// <summary>
        /// Wraps the given paths as one group. Every file therefore goes through one loader call
        /// and one transaction, whatever the count or total size.
        /// </summary>
        public string StartImport(CLS_SolicitudInfo solicitud, List<string> files)
        {


            List<List<string>> lstFiles = new List<List<string>>();

            lstFiles.Add(files);
            return ProcessImportXML(solicitud, lstFiles);
        }
        /// <summary>
        /// Accepts either a single file or a folder. A path with an extension is read as one file;
        /// otherwise every *.xml file directly in the folder, without subfolders, is taken. Files
        /// are grouped in order by accumulated size. An exception comes back as text prefixed with
        /// "StartImport:" instead of being thrown.
        /// </summary>
        public string StartImport(CLS_SolicitudInfo solicitud, string pathXmls)
        {
            try
            {
                if (solicitud == null || String.IsNullOrWhiteSpace(pathXmls))
                    throw new Exception("Hacen falta parametros para iniciar el proceso");

                DirectoryInfo dir = new DirectoryInfo(pathXmls);
                FileInfo[] filesXmls = Path.HasExtension(pathXmls) ? new FileInfo[] { new FileInfo(pathXmls) } : dir.GetFiles("*.xml");

                // j counts files across the whole list and i counts files in the current group.
                // maxFiles is the total, used to detect the last file.
                int i = 0, j = 0, maxFiles = filesXmls.Length;
                List<List<string>> lstFiles = new List<List<string>>();
                List<string> files = new List<string>();
                Message.Title = "Leyendo información del directorio...";
                // Message.Total is set to the number of files found before any group is processed.
                Message.Total = maxFiles;
                int Comparar = 0;
                long sizeTotalMb = 0;
                // With no files the loop never runs and lstFiles stays empty. ProcessImportXML
                // still takes and releases the lock, then returns an empty string.
                foreach (FileInfo fi in filesXmls)
                {
                    //Asigna el tamaño máximo sólo cuando sean más que los archivos restantes por procesar
                    if (sizeTotalMb >= LIMIT_XML_MB)
                    {
                        lstFiles.Add(files); //Lista de listas de archivos
                        files = new List<string>();
                        i = 0;
                        sizeTotalMb = 0;
                        // Comparar is the number of files that have not yet been placed in any
                        // group.
                        Comparar = maxFiles - j;
                        if (Comparar < LIMIT_XML)
                            LIMIT_XML = Comparar;
                    }
                    files.Add(fi.FullName.Trim());
                    i += 1; j += 1;
                    sizeTotalMb = sizeTotalMb + fi.Length;
                    // The final group is added once the last file has been appended, so a group
                    // smaller than the limit is kept too.
                    if (maxFiles == j)
                        lstFiles.Add(files);
                }
                return ProcessImportXML(solicitud, lstFiles);
            }
            catch (Exception ex)
            {
                return "StartImport: " + ex.Message;
            }
        }
        #endregion

        #region METODOS PRIVADOS
        /// <summary>
        /// Runs the groups one after another while holding the lock file. Each group runs on a task
        /// that is waited on at once, so groups never overlap. An exception in one group is
        /// appended to the message and the next group still runs. The result joins every error text
        /// with the additional-book messages, and it is empty when everything succeeds.
        /// </summary>
        private string ProcessImportXML(CLS_SolicitudInfo solicitud, List<List<string>> listFilesToImport)
        {
            // When ActiveResume is set, dtResume is reset here for this run.
            InitResume();
            string Mssg = string.Empty;

            try
            {
                // Blocks until no other import of the same project holds the lock file. It waits a
                // random delay first.
                ImportLock(LockFile);

                foreach (List<string> listFiles in listFilesToImport)
                {
                    try
                    {
                        Stopwatch sp = new Stopwatch();
                        sp.Start();

                        Trace.WriteLine($"ARCHIVOS A PROCESAR : {listFiles.Count}");
                        // All the work for one group runs inside the task. It loads the XMLs into
                        // a DataSet and adds the book columns. It then bulk-inserts them in one
                        // transaction and merges the additional catalogues on separate
                        // connections.
                        Task<DataTable> task = Task<DataTable>.Factory.StartNew(() =>
                        {
                            CLS_LoaderDataSet eImportClass = new CLS_LoaderDataSet();
                            // FolderErrorsDefault is built from the issued-invoices folder
                            // whatever the CFDI type. RFCCompany comes from the company info read
                            // in the constructor.
                            eImportClass.SetConfigImport(new CLS_LoaderSettings()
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
                                FolderErrorsDefault = $"{_ConfGeneralInfo.FolderFacturasEmitidas}\\ERRORES_IMPORTAR\\",
                                RFCCompany = _CompaniaInfo.Rfc
                            });


                            eImportClass.SetLoaderQuery(ConnectionString, "gMaestraSAT", "UUIDSAT");

                            int i = 0;
                            // Sharing the class's Message lets callers reading the property see
                            // the loader's progress.
                            eImportClass.ImportMessage = Message;
                            eImportClass.SetConfig(solicitud);
                            if (i > 0)
                            {
                                eImportClass.Counter = listFilesToImport[i - 1].Count;
                            }

                            DataSet gDataSetXML = eImportClass.Load(listFiles);
                            // Reset before each group, so a group with no existing UUIDs does not
                            // reuse the previous group's list in ImportBulk.
                            dtUUIDsExistentes = new DataTable();
                            if (eImportClass.dtUUIDsExistentes != null)
                            {
                                dtUUIDsExistentes = eImportClass.dtUUIDsExistentes;
                            }
                            // The order matters. The CVE_BLOQ and FHA_ALTA columns must exist
                            // before ImportBulk, and ImportBulk itself runs SetIds before copying
                            // anything.
                            SetCamposHomologados(gDataSetXML);
                            ImportBulk(gDataSetXML, solicitud.Overwrite, ConnectionString);
                            // Additional books are loaded after the group's transaction has
                            // committed. Their errors come back as text appended to Mssg, so a
                            // failure there does not undo the group's bulk insert.
                            Mssg += ImportBooksAdicionales(eImportClass.GetDsAditionals(), ConnectionString);
                            // The value is null when the loader's set has no ResumeImport table,
                            // and the caller checks for that.
                            return gDataSetXML.Tables["ResumeImport"];
                        });

                        // Wait rethrows a failure in the task as an AggregateException. The catch
                        // just below receives it, so the text appended is the AggregateException's
                        // own message, and the loop moves on to the next group.
                        task.Wait();
                        Thread.Sleep(1);
                        sp.Stop();
                        Trace.WriteLine($"Tiempo parcial: {sp.Elapsed} | ARCHIVOS PROCESADOS : {listFiles.Count}");

                        // Resume rows are merged only when ActiveResume is on and the group
                        // produced at least one resume row.
                        if (_ActiveResumen && task.Result != null && task.Result.Rows.Count > 0)
                        {
                            dtResume.Merge(task.Result);
                        }

                        // Forces a collection after each group, so the group's DataSet can be
                        // reclaimed before the next group is loaded.
                        GC.Collect();
                    }
                    catch (Exception ex)
                    {
                        Mssg += ex.Message;
                    }
                }
                // Reached after every group has been tried, since each group's errors are caught
                // inside the loop.
                ImportUnlock(LockFile);
            }
            catch (Exception ex)
            {
                Mssg += ex.Message;
            }

            return Mssg;
        }

        

        /// <summary>
        /// Asignar número de documento y id que llevará cada registro, de acuerdo al encabezado.
        /// </summary>
        /// <param name="dataToImport">Conjunto de datos a importar</param>
        /// <param name="connection"></param>
        /// <param name="transacConnection"></param>
        private void SetIds(DataSet dataToImport, ref SqlConnection connection, ref SqlTransaction transacConnection)
        {
            // NUM_DOC values and parent-id columns arrive as numbers relative to the batch. Each
            // book's offset is the folio returned by GetFolioOnly minus one. For example, a
            // gMaestra folio of 501 gives gMaestraID 500, so batch rows 1, 2 and 3 become 501, 502
            // and 503, and a child IdgMaestra of 2 becomes 502. Entries are visited in the order
            // of _ConfigFields, so a child reads its parent's offset only if the parent entry came
            // earlier.
            if (_ConfigFields == null) throw new Exception("No se a configurado el book de equivalencia de campo [FieldsImport]");
            int gMaestraID = 0;
            int gComprobanteENCNumDoc = 0;
            int ImpuestoProductoNumDoc = 0;
            int ImpuestosTrasladosNumDoc = 0;
            int ImpuestosRetencionesNumDoc = 0;
            int ComplementosPagosPagoNumDoc = 0;
            int ComplementosPagosDoctoRelacionadoNumDoc = 0;
            int ComplementosPagosImpuestosNumDoc = 0;
            int ComplementosPagosTrasladoNumDoc = 0;
            int ComplementosPagosRetencionNumDoc = 0;
            int gRecibosNumDoc = 0;
            int AddendaNumDoc = 0;
            int ComercioExteriorNumDoc = 0;
            int ComercioExteriorMercanciaNumDoc = 0;
            int MercanciaDescripcionEspecificaNumDoc = 0;
            int ValesDeDespensaNumDoc = 0;
            int EstadoDeCuentaCombustibleNumDoc = 0;
            int ACuentaTercerosNumDoc = 0;
            int TipoRelacionCFDINumDoc = 0;
            int UUIDRelacionadoCFDINumDoc = 0;
            int gBitacoraNumDoc = 0;
            int FailImportXmlNumDoc = 0;
            int ImpuestosLocalesNumDoc = 0;
            int ImpuestosTrasladosLocalesNumDoc = 0;
            int ImpuestosRetencionesLocalesNumDoc = 0;
            foreach (CLS_FieldsImport_Info TransacConfigSet in _ConfigFields)
            {
                var dtData = dataToImport.Tables[TransacConfigSet.BookOrigen];

                // Books whose table is missing or empty are skipped. Their offset variables stay 0
                // for any child that reads them.
                if (dtData != null && dtData.Rows.Count > 0)
                {
                    switch (TransacConfigSet.BookOrigen)
                    {
                        case "gMaestra":
                            // The folio is read on the open transaction, before any row is
                            // written. ImportBulk later calls GetFolio with the row count for
                            // every book whose origin name lacks DET.
                            gMaestraID = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            gMaestraID--;
                            foreach (DataRow dr in dataToImport.Tables["gMaestra"].Rows)
                            {
                                dr["NUM_DOC"] = gMaestraID + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                            }
                            break;
                        case "gComprobanteENC":
                            gComprobanteENCNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            gComprobanteENCNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["gComprobanteENC"].Rows)
                            {

                                dr["NUM_DOC"] = gComprobanteENCNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                // Each header points to its gMaestra row through IdgMaestra, which
                                // is shifted by the gMaestra offset.
                                dr["IdgMaestra"] = gMaestraID + System.Convert.ToInt32(dr["IdgMaestra"].ToString());
                            }
                            break;

                        case "gComprobanteDET":
                            // Detail rows get no folio of their own. Their NUM_DOC is shifted by
                            // the header offset, so each line keeps pointing at its header's
                            // folio.
                            _gMaestraDAL.GetNextId(new CLS_MAESTRA().GetDetailTableName(TransacConfigSet.BookDestino), ref connection, ref transacConnection);

                            foreach (DataRow dr in dataToImport.Tables["gComprobanteDET"].Rows)
                            {
                                dr["NUM_DOC"] = gComprobanteENCNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                            }
                            break;
                        case "ImpuestoProducto":
                            ImpuestoProductoNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            ImpuestoProductoNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["ImpuestoProducto"].Rows)
                            {
                                dr["NUM_DOC"] = ImpuestoProductoNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());

                            }
                            break;
                        case "ImpuestosTraslados":
                            ImpuestosTrasladosNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            ImpuestosTrasladosNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["ImpuestosTraslados"].Rows)
                            {
                                dr["NUM_DOC"] = ImpuestosTrasladosNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                // IdComprobante is shifted by the gMaestra offset, not the
                                // gComprobanteENC one. Tax rows therefore link to the gMaestra
                                // record.
                                dr["IdComprobante"] = gMaestraID + System.Convert.ToInt32(dr["IdComprobante"].ToString());
                            }
                            break;
                        case "ImpuestosRetenciones":
                            ImpuestosRetencionesNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            ImpuestosRetencionesNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["ImpuestosRetenciones"].Rows)
                            {
                                dr["NUM_DOC"] = ImpuestosRetencionesNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                dr["IdComprobante"] = gMaestraID + System.Convert.ToInt32(dr["IdComprobante"].ToString());
                            }
                            break;
                        case "ComplementosPagosPago":
                            ComplementosPagosPagoNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            ComplementosPagosPagoNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["ComplementosPagosPago"].Rows)
                            {
                                dr["NUM_DOC"] = ComplementosPagosPagoNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                // Payment rows link to their gMaestra record through OperacionId.
                                dr["OperacionId"] = gMaestraID + System.Convert.ToInt32(dr["OperacionId"].ToString());
                            }
                            break;
                        case "ComplementosPagosDoctoRelacionado":
                            ComplementosPagosDoctoRelacionadoNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            ComplementosPagosDoctoRelacionadoNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["ComplementosPagosDoctoRelacionado"].Rows)
                            {
                                dr["NUM_DOC"] = ComplementosPagosDoctoRelacionadoNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                // Related documents belong to a payment, so their OperacionId uses
                                // the payment offset.
                                dr["OperacionId"] = ComplementosPagosPagoNumDoc + System.Convert.ToInt32(dr["OperacionId"].ToString());
                            }
                            break;
                        case "ComplementosPagosImpuestos":
                            ComplementosPagosImpuestosNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            ComplementosPagosImpuestosNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["ComplementosPagosImpuestos"].Rows)
                            {
                                dr["NUM_DOC"] = ComplementosPagosImpuestosNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                dr["OperacionId"] = ComplementosPagosPagoNumDoc + System.Convert.ToInt32(dr["OperacionId"].ToString());
                            }
                            break;
                        case "ComplementosPagosTraslado":
                            ComplementosPagosTrasladoNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            ComplementosPagosTrasladoNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["ComplementosPagosTraslado"].Rows)
                            {
                                dr["NUM_DOC"] = ComplementosPagosTrasladoNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                // Payment tax rows link to ComplementosPagosImpuestos when that
                                // offset is above 0, and to the payment otherwise. For example, an
                                // impuestos offset of 0 and a payment offset of 40 turn
                                // OperacionId 2 into 42.
                                dr["OperacionId"] = (ComplementosPagosImpuestosNumDoc > 0 ? ComplementosPagosImpuestosNumDoc : ComplementosPagosPagoNumDoc) + System.Convert.ToInt32(dr["OperacionId"].ToString());
                            }
                            break;
                        case "ComplementosPagosRetencion":
                            ComplementosPagosRetencionNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            ComplementosPagosRetencionNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["ComplementosPagosRetencion"].Rows)
                            {
                                dr["NUM_DOC"] = ComplementosPagosRetencionNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                dr["OperacionId"] = (ComplementosPagosImpuestosNumDoc > 0 ? ComplementosPagosImpuestosNumDoc : ComplementosPagosPagoNumDoc) + System.Convert.ToInt32(dr["OperacionId"].ToString());
                            }
                            break;
                        case "ComplementosPagosTotales":
                            ComplementosPagosRetencionNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            ComplementosPagosRetencionNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["ComplementosPagosTotales"].Rows)
                            {
                                dr["NUM_DOC"] = ComplementosPagosRetencionNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                // Totals rows link to the gMaestra record rather than to a
                                // payment.
                                dr["OperacionId"] = gMaestraID + System.Convert.ToInt32(dr["OperacionId"].ToString());
                            }
                            break;
                        case "gRecibos":
                            gRecibosNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            gRecibosNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["gRecibos"].Rows)
                            {
                                dr["NUM_DOC"] = gRecibosNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                // Receipts link to both the comprobante header and the gMaestra
                                // record, each shifted by its own offset.
                                dr["ComprobanteId"] = gComprobanteENCNumDoc + System.Convert.ToInt32(dr["ComprobanteId"].ToString());
                                dr["IdOperation"] = gMaestraID + System.Convert.ToInt32(dr["IdOperation"].ToString());
                            }
                            break;
                        case "AddendaNumOrden":
                            AddendaNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            AddendaNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["AddendaNumOrden"].Rows)
                            {
                                // A null NUM_DOC counts as 0, so that row receives the offset
                                // itself, which is the folio minus one.
                                dr["NUM_DOC"] = AddendaNumDoc + (dr["NUM_DOC"] != DBNull.Value ? System.Convert.ToInt32(dr["NUM_DOC"].ToString()) : 0);
                            }
                            break;
                        case "ComercioExterior":
                            ComercioExteriorNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            ComercioExteriorNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["ComercioExterior"].Rows)
                            {
                                dr["NUM_DOC"] = ComercioExteriorNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());                                
                                dr["OperacionId"] = gMaestraID + System.Convert.ToInt32(dr["OperacionId"].ToString());
                            }
                            break;
                        case "ComercioExteriorMercancia":
                            ComercioExteriorMercanciaNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            ComercioExteriorMercanciaNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["ComercioExteriorMercancia"].Rows)
                            {
                                dr["NUM_DOC"] = ComercioExteriorMercanciaNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                // Goods rows belong to their foreign-trade record, so OperacionId
                                // uses the ComercioExterior offset.
                                dr["OperacionId"] = ComercioExteriorNumDoc + System.Convert.ToInt32(dr["OperacionId"].ToString());
                            }
                            break;
                        case "MercanciaDescripcionEspecifica":
                            MercanciaDescripcionEspecificaNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            MercanciaDescripcionEspecificaNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["MercanciaDescripcionEspecifica"].Rows)
                            {
                                dr["NUM_DOC"] = MercanciaDescripcionEspecificaNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                // Specific descriptions belong to a goods row and use the
                                // ComercioExteriorMercancia offset.
                                dr["OperacionId"] = ComercioExteriorMercanciaNumDoc + System.Convert.ToInt32(dr["OperacionId"].ToString());
                            }
                            break;
                        case "ValesDeDespensaENC":
                            ValesDeDespensaNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            ValesDeDespensaNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["ValesDeDespensaENC"].Rows)
                            {
                                dr["NUM_DOC"] = ValesDeDespensaNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                            }                                    
                            break;
                        case "ValesDeDespensaDET":
                            foreach (DataRow dr in dataToImport.Tables["ValesDeDespensaDET"].Rows)
                            {
                                // Voucher lines get no folio and are shifted by the
                                // ValesDeDespensaENC offset. Num_Doc finds the NUM_DOC column
                                // because DataTable column lookup falls back to a case-insensitive
                                // match.
                                dr["NUM_DOC"] = ValesDeDespensaNumDoc + System.Convert.ToInt32(dr["Num_Doc"].ToString());
                            }
                            break;
                        case "EstadoDeCuentaCombustible":
                            // Fuel statement rows are renumbered only when the general
                            // configuration enables that book and IsNullEstadoDeCuentaCombustible
                            // is false. Otherwise their NUM_DOC stays relative to the batch.
                            if (_ConfGeneralInfo.EstadoDeCuentaCombustible && !IsNullEstadoDeCuentaCombustible)
                            {
                                EstadoDeCuentaCombustibleNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                                EstadoDeCuentaCombustibleNumDoc--;
                                foreach (DataRow dr in dataToImport.Tables["EstadoDeCuentaCombustible"].Rows)
                                {
                                    dr["NUM_DOC"] = EstadoDeCuentaCombustibleNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                }
                            }
                            break;
                        case "ACuentaTerceros":
                            ACuentaTercerosNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            ACuentaTercerosNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["ACuentaTerceros"].Rows)
                            {
                                dr["NUM_DOC"] = ACuentaTercerosNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                // Third-party rows link to gMaestra through their gMaestraID
                                // column.
                                dr["gMaestraID"] = gMaestraID + System.Convert.ToInt32(dr["gMaestraID"].ToString());
                            }
                            break;
                        case "TipoRelacionCFDI":
                            TipoRelacionCFDINumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            TipoRelacionCFDINumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["TipoRelacionCFDI"].Rows)
                            {
                                dr["NUM_DOC"] = TipoRelacionCFDINumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                // Relation-type rows link to the gMaestra record through
                                // IdOperacion.
                                dr["IdOperacion"] = gMaestraID + System.Convert.ToInt32(dr["IdOperacion"].ToString());
                            }
                            break;
                        case "UUIDRelacionadoCFDI":
                            UUIDRelacionadoCFDINumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            foreach (DataRow dr in dataToImport.Tables["UUIDRelacionadoCFDI"].Rows)
                            {
                                dr["NUM_DOC"] = UUIDRelacionadoCFDINumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                // IdTipo points at the row's relation type, so it uses the
                                // TipoRelacionCFDI offset, while IdOperacion uses the gMaestra
                                // offset.
                                dr["IdTipo"] = TipoRelacionCFDINumDoc + System.Convert.ToInt32(dr["IdTipo"].ToString());
                                dr["IdOperacion"] = gMaestraID + System.Convert.ToInt32(dr["IdOperacion"].ToString());
                            }
                            break;
                        case "gBitacora":
                            gBitacoraNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            gBitacoraNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["gBitacora"].Rows)
                            {
                                // Log rows parse NUM_DOC as Int64. A row whose IdgMaestra is empty
                                // or whitespace keeps that value and gets no gMaestra link.
                                dr["NUM_DOC"] = gBitacoraNumDoc + System.Convert.ToInt64(dr["NUM_DOC"].ToString());
                                if (!string.IsNullOrWhiteSpace(dr["IdgMaestra"].ToString()))
                                {
                                    dr["IdgMaestra"] = gMaestraID + System.Convert.ToInt32(dr["IdgMaestra"].ToString());
                                }                                
                            }
                            break;
                        case "FailImportXml":
                            FailImportXmlNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            FailImportXmlNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["FailImportXml"].Rows)
                            {
                                // Rows for failed XMLs get folios but no parent link.
                                dr["NUM_DOC"] = FailImportXmlNumDoc + System.Convert.ToInt64(dr["NUM_DOC"].ToString());
                            }
                            break;
                        case "ImpuestosLocales":
                            ImpuestosLocalesNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            ImpuestosLocalesNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["ImpuestosLocales"].Rows)
                            {
                                dr["NUM_DOC"] = ImpuestosLocalesNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                // Local tax headers link to the gMaestra record through
                                // IdgMaestra.
                                dr["IdgMaestra"] = gMaestraID + System.Convert.ToInt32(dr["IdgMaestra"].ToString());
                            }
                            break;
                        case "ImpuestosTrasladosLocales":
                            ImpuestosTrasladosLocalesNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            ImpuestosTrasladosLocalesNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["ImpuestosTrasladosLocales"].Rows)
                            {
                                dr["NUM_DOC"] = ImpuestosTrasladosLocalesNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                dr["IdgMaestra"] = gMaestraID + System.Convert.ToInt32(dr["IdgMaestra"].ToString());
                                // Each local transferred tax links both to gMaestra and to its
                                // local tax header, whose offset was set by the ImpuestosLocales
                                // entry.
                                dr["IdImpuestoLocal"] = ImpuestosLocalesNumDoc + System.Convert.ToInt32(dr["IdImpuestoLocal"].ToString());
                            }
                            break;
                        case "ImpuestosRetencionesLocales":
                            ImpuestosRetencionesLocalesNumDoc = _gMaestraDAL.GetFolioOnly(TransacConfigSet.BookDestino, ref connection, ref transacConnection);
                            ImpuestosRetencionesLocalesNumDoc--;
                            foreach (DataRow dr in dataToImport.Tables["ImpuestosRetencionesLocales"].Rows)
                            {
                                dr["NUM_DOC"] = ImpuestosRetencionesLocalesNumDoc + System.Convert.ToInt32(dr["NUM_DOC"].ToString());
                                dr["IdgMaestra"] = gMaestraID + System.Convert.ToInt32(dr["IdgMaestra"].ToString());
                                // Local withholdings link the same way as local transferred taxes:
                                // to gMaestra and to the ImpuestosLocales header.
                                dr["IdImpuestoLocal"] = ImpuestosLocalesNumDoc + System.Convert.ToInt32(dr["IdImpuestoLocal"].ToString());
                            }
                            break;
                        default:
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Reemplaza los nombres de los campos a homologados en config para el mapping de datos.
        /// </summary>
        /// <param name="dataSet">Conjunto de datos a importar</param>
        private void SetCamposHomologados(DataSet dataSet)
        {
            // For each configured table present in the set, any existing CVE_BLOQ and FHA_ALTA
            // columns are dropped and added again with default values. Every row thus carries the
            // destination book's Id and a timestamp. DateTime.Now is taken once per table, so all
            // rows of one table share the same FHA_ALTA.
            try
            {
                foreach (var TransacConfigSet in _ConfigFields)
                {
                    var dtData = dataSet.Tables[TransacConfigSet.BookOrigen];
                    if (dtData != null)
                    {
                        
                        if (dtData.Columns.Contains("CVE_BLOQ"))
                            dtData.Columns.Remove("CVE_BLOQ");
                        if (dtData.Columns.Contains("FHA_ALTA"))
                            dtData.Columns.Remove("FHA_ALTA");
                        dtData.Columns.Add(new DataColumn() { ColumnName = "CVE_BLOQ", DataType = typeof(int), DefaultValue = _BookBAL.GetBook(TransacConfigSet.BookDestino)?.Id });
                        dtData.Columns.Add(new DataColumn() { ColumnName = "FHA_ALTA", DataType = typeof(DateTime), DefaultValue = DateTime.Now });
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }


        /// <summary>
        /// Writes one group inside a single ReadCommitted transaction. Existing UUIDs are deleted
        /// first when overwriting, then folios are assigned, then one SqlBulkCopy runs for each
        /// configured table. The commit happens only after every table has been written. Any error
        /// rolls back the whole group and is rethrown to the task.
        /// </summary>
        private void ImportBulk(DataSet dataSet, bool OverWrite, string ConnectionString)
        {
            SqlConnection Connection = null;      
            // The timeout keyword appended to the connection string sets the connection timeout in
            // seconds.
            Connection = new SqlConnection(ConnectionString  + ";timeout=9999");
            SqlTransaction transacConnection = null;

            try
            {
                Connection.Open();
                transacConnection = Connection.BeginTransaction(IsolationLevel.ReadCommitted);
                Message.Title = "Importando Xmls...";
                string Mssg = string.Empty;

                // With Overwrite on, the existing UUIDs are copied into a temporary table,
                // ExecDeleteUUIDs runs against it, and the table is dropped. All of this happens
                // in the same transaction, so a later failure also rolls back the deletion.
                if (OverWrite  && dtUUIDsExistentes !=null && dtUUIDsExistentes.Rows.Count > 0)
                {
                   gMaestraBAL.CreateTableUUIDS_TMP(ref transacConnection);
                   ImportBulkUUID_TMP(dtUUIDsExistentes, Connection, transacConnection);
                   gMaestraBAL.ExecDeleteUUIDs(ref transacConnection);
   
                   gMaestraBAL.DROPTableUUIDS_TMP(ref transacConnection);
                }

                // Folios are read in the same transaction, after the deletion and before any row
                // is written.
                SetIds(dataSet, ref Connection, ref transacConnection);
                foreach (DataTable dataTable in dataSet.Tables)
                {
                    // The resume table is used only for reporting and is never written to the
                    // database.
                    if (dataTable.TableName == "ResumeImport")
                        continue;

                    using (SqlBulkCopy sqlBulk = new SqlBulkCopy(Connection, SqlBulkCopyOptions.Default, transacConnection))
                    {
                        if (dataTable.Rows.Count > 0)
                        {
                            // Tables without a matching config entry are skipped. Once any column
                            // mapping is added, SqlBulkCopy copies only the mapped columns.
                            // CVE_BLOQ and FHA_ALTA therefore reach the database only if Detalle
                            // maps them.
                            var _config = _ConfigFields.Find(x => x.BookOrigen == dataTable.TableName);
                            if (_config != null)
                            {
                                sqlBulk.DestinationTableName = _config.BookDestinoInterno;
                                _config.Detalle?.ForEach(config => sqlBulk.ColumnMappings.Add(config.CampoOrigen, config.CampoDestino));                                
                                sqlBulk.BulkCopyTimeout = 9999;
                                sqlBulk.WriteToServer(dataTable);

                                // Every book whose origin name lacks DET calls GetFolio with the
                                // number of rows just written, inside the transaction. Detail
                                // books share their header's folio instead.
                                if (!_config.BookOrigen.Contains("DET"))
                                    _gMaestraDAL.GetFolio(_config.BookDestino, dataTable.Rows.Count, ref Connection, ref transacConnection);
                            }
                        }
                    }
                }
                transacConnection.Commit();
            }
            catch (Exception ex)
            {
                // The rollback is skipped if the failure came before BeginTransaction, for example
                // in Open.
                if (transacConnection != null)
                    transacConnection.Rollback();
                throw ex;
            }
            finally
            {
                // The connection is closed and disposed whether the commit succeeded or not.
                if (Connection != null)
                {
                    Connection.Close();
                    Connection.Dispose();
                }
                if (transacConnection != null)
                    transacConnection.Dispose();
            }
        }

        /// <summary>
        /// Método que realizar  la inserción bulk en los catalogos y ontrolar el mapping de datos.
        /// </summary>
        /// <param name="dataSet">Conjunto de datos a importar</param>
        /// <param name="Connection"></param>
        /// <param name="transacConnection"></param>
        private void ImportBulk(DataSet dataSet, ref SqlConnection Connection, ref SqlTransaction transacConnection)
        {                      
            // Uses the caller's connection and transaction and never commits. Unlike the group
            // import, it copies every table, ResumeImport included if it has a config entry, and
            // passes the row count plus one to GetFolio.
            try
            {
                foreach (DataTable dataTable in dataSet.Tables)
                {
                    using (SqlBulkCopy sqlBulk = new SqlBulkCopy(Connection, SqlBulkCopyOptions.Default, transacConnection))
                    {
                        if (dataTable.Rows.Count > 0)
                        {
                            var _config = _ConfigFields.Find(x => x.BookOrigen == dataTable.TableName);
                            if (_config != null)
                            {
                                sqlBulk.DestinationTableName = _config.BookDestinoInterno;
                                _config.Detalle?.ForEach(config => sqlBulk.ColumnMappings.Add(config.CampoOrigen, config.CampoDestino));
                                sqlBulk.BulkCopyTimeout = 9999;

                                sqlBulk.WriteToServer(dataTable);

                                if (!_config.BookOrigen.Contains("DET"))
                                    _gMaestraDAL.GetFolio(_config.BookDestino, dataTable.Rows.Count + 1, ref Connection, ref transacConnection);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }


        /// <summary>
        /// #UUIDExistentes is a session temporary table, so it must already exist on this same
        /// connection. No mappings are added, so columns map by ordinal position.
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
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Loads each additional catalogue listed in AditionalBooksMaster, each on its own
        /// connection. The data goes into a temporary table, and SP_BulkInsertToTables then merges
        /// it. Errors from each book are joined with "|". An exception outside the per-book
        /// handling is added to the returned text.
        /// </summary>
        public string ImportBooksAdicionales(DataSet _dsAditionals, string ConnectionString)
        {
            string Mssg = string.Empty;
            try
            {
                // The method does nothing unless the set has an AditionalBooksMaster table. Each
                // master row names a book and its temporary table, and carries field lists, key
                // fields and an overwrite flag for the stored procedure.
                if (_dsAditionals != null && _dsAditionals.Tables != null && _dsAditionals.Tables.Count > 0 && _dsAditionals.Tables["AditionalBooksMaster"] != null)
                {
                    SqlConnection connection;
                    foreach (DataRow BookAdicional in _dsAditionals.Tables["AditionalBooksMaster"].Rows)
                    {
                        // Books with no rows are skipped, and neither a table nor a connection is
                        // created for them. If the book named in the master row has no table in
                        // the data set, this line throws and the outer catch returns its
                        // message.
                        if (_dsAditionals.Tables[BookAdicional["Book"].ToString()].Rows?.Count > 0)
                        {
                            // Each book gets its own connection, closed in the finally block.
                            // Nothing here runs inside the group's transaction, and one book's
                            // failure does not stop the others.
                            connection = new SqlConnection(ConnectionString);
                            try
                            {
                                connection.Open();
                                // CreateBookTemp creates the temporary table and writes the list
                                // of created fields into the master row's Fields. That value is
                                // read below as @Fields, so this call has to come first.
                                CreateBookTemp(BookAdicional["Book"].ToString(), BookAdicional["TableTemp"].ToString(), ref _dsAditionals, ref connection);
                                // GetDataTempByBookName keeps one row per key. An empty result
                                // string from InsertTable means the rows were written.
                                var result = DataLayer.SATProcess.CLS_SATProcess_DAL.InsertTable(GetDataTempByBookName(BookAdicional["Book"].ToString(), ref _dsAditionals), BookAdicional["TableTemp"].ToString(), ref connection);
                                if (string.IsNullOrEmpty(result))
                                {                                    
                                    var dt = new DataTable();
                                    using (SqlCommand command = new SqlCommand("EXEC [dbo].[SP_BulkInsertToTables] @Iniciales, @TableTemp, @Book, @Fields, @FieldsKey, @Overwrite", connection))
                                    {
                                        // Null user initials are sent as an empty string.
                                        command.Parameters.AddWithValue("@Iniciales", (object)GLOBAL.gUsuario.Iniciales ?? string.Empty);
                                        command.Parameters.AddWithValue("@TableTemp", BookAdicional["TableTemp"].ToString());
                                        command.Parameters.AddWithValue("@Book", BookAdicional["Book"].ToString());
                                        command.Parameters.AddWithValue("@Fields", BookAdicional["Fields"].ToString());
                                        command.Parameters.AddWithValue("@FieldsKey", BookAdicional["FieldsKey"].ToString());
                                        command.Parameters.AddWithValue("@Overwrite", BookAdicional["Overwrite"]);
                                        using (SqlDataAdapter adapter = new SqlDataAdapter(command))
                                        {
                                            adapter.Fill(dt);
                                        }
                                    }
                                    if (dt != null && dt.Rows.Count > 0)
                                    {
                                        // The procedure reports failure through a non-empty first
                                        // cell in its first row. That text is thrown and recorded
                                        // for this book.
                                        if (dt.Rows[0][0] != DBNull.Value && !string.IsNullOrEmpty(dt.Rows[0][0].ToString()))
                                        {
                                            throw new Exception(dt.Rows[0][0].ToString());
                                        }
                                    }
                                }
                                else
                                {
                                    throw new Exception(result);
                                }
                            }
                            catch (Exception ex)
                            {
                                // Each book's error is followed by a pipe. For example, two
                                // failing books give "err1|err2|".
                                Mssg += $"{ex.Message}|";
                            }
                            finally
                            {
                                connection.Close();
                                connection.Dispose();                                
                            }                            
                        }
                    }

                    //eliminar dataset.
                    _dsAditionals.Dispose();
                }

                return Mssg;
            }
            catch (Exception ex)
            {
                // Text already gathered from earlier books is kept ahead of the outer exception's
                // message.
                return Mssg + ex.Message;
            }
        }

        /// <summary>
        /// Builds a CREATE TABLE from the book's template. Only data-set columns that are template
        /// fields found through GetField(name, 'E') are considered. CLAVE, TEXTO and ARCHIVO become
        /// nvarchar, NUMERO becomes float, FECHA becomes datetime and SINO becomes bit. A field of
        /// any other type is still listed in Fields but gets no column.
        /// </summary>
        private void CreateBookTemp(string BookName, string TableNameTemp, ref DataSet _dsAditionals, ref SqlConnection connection)
        {
            List<string> Cols = new List<string>();
            List<string> ColsReady = new List<string>();

            // This local book BAL has no connection string set, unlike the class field of the same
            // name.
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book _BookBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book();
            var _Book = _BookBAL.GetBook(BookName);
            CLS_Template eTemplate = new CLS_Template(_Book.TemplateId);
            if (eTemplate == null)
                return;

            DataColumnCollection DtColumns = GetColsTableTempByBookName(BookName, ref _dsAditionals);

            foreach (DataColumn Column in DtColumns)
            {
                if (eTemplate.Fields.Contains(Column.ColumnName))
                {
                    var field = eTemplate.Fields.GetField(Column.ColumnName, 'E');
                    if (field != null)
                    {
                        ColsReady.Add(field.FieldName);
                        switch (field.FieldType.ToUpper())
                        {
                            case "CLAVE":
                            case "TEXTO":
                            case "ARCHIVO":
                                // Lengths over 4000 become MAX. For example, 5000 gives
                                // nvarchar(MAX) and 100 gives nvarchar(100).
                                Cols.Add($"{field.FieldName} nvarchar({(field.Length > 4000 ? "MAX" : field.Length.ToString())})");
                                break;
                            case "NUMERO":
                                Cols.Add($"{field.FieldName} float");
                                break;
                            case "FECHA":
                                Cols.Add($"{field.FieldName} datetime");
                                break;
                            case "SINO":
                                Cols.Add($"{field.FieldName} bit");
                                break;
                            default:
                                break;
                        }
                    }
                }
            }
            // The table is created on the book's own connection, outside any transaction.
            SqlHelper.ExecuteNonQuery($"CREATE TABLE [dbo].[{TableNameTemp}] ({string.Join(",", Cols)});", connection);
            // Rows.Find needs AditionalBooksMaster to have a primary key, searched here by book
            // name. A table without one throws MissingPrimaryKeyException, and a name that is not
            // found returns null.
            var DtBooksAditionals = _dsAditionals.Tables["AditionalBooksMaster"].Rows.Find(BookName);

            DtBooksAditionals.BeginEdit();          
            DtBooksAditionals["Fields"] = string.Join(",", ColsReady);            
            DtBooksAditionals.EndEdit();

        }
        /// <summary>
        /// Each known book is reduced by its key columns: RFC for clients and suppliers,
        /// NumEmpleado for employees, and Clave for products. Product links use pairs of columns.
        /// Any other book name returns null.
        /// </summary>
        private DataTable GetDataTempByBookName(string BookName, ref DataSet _dsAditionals)
        {
            var FilterDt = _dsAditionals.Tables[BookName];
            switch (BookName)
            {
                case "eClient":
                    return GetReadyData(ref FilterDt, new string[] { "RFC" });                    
                case "eSupplier":
                    return GetReadyData(ref FilterDt, new string[] { "RFC" });                    
                case "eEmployee":
                    return GetReadyData(ref FilterDt, new string[] { "NumEmpleado" });                    
                case "eProduct":
                    return GetReadyData(ref FilterDt, new string[] { "Clave" });                    
                case "eProductSupplier":
                    return GetReadyData(ref FilterDt, new string[] { "Clave", "RFCProveedor" });                    
                case "eProductTrabajador":
                    return GetReadyData(ref FilterDt, new string[] { "Clave", "CodigoProducto" });                    
                default:
                    return null;
            }
        }

        /// <summary>
        /// Keeps one row for each distinct key combination. ToTable(true, cols) yields the distinct
        /// keys, and for each key a Select filter imports the first matching row of dt. Quotes in
        /// values are doubled and null keys use IS NULL. For example, rows (A, X), (A, Y) and (B,
        /// Z) keyed on the first column give X and Z. The caller's variable is set to the new
        /// table.
        /// </summary>
        private DataTable GetReadyData(ref DataTable dt, string[] colsName)
        {
            var DV = dt.DefaultView.ToTable(true, colsName);
            DataTable newDT = new DataTable();
            // The copy keeps every column of the source, not only the key columns, so the
            // temporary table receives full rows.
            foreach (DataColumn Column in dt.Columns)
            {
                newDT.Columns.Add(new DataColumn(Column.ColumnName, Column.DataType));
            }
            foreach (DataRow row in DV.Rows)
            {
                List<string> filtro = new List<string>();
                for (int i = 0; i < colsName.Length; i++)
                {
                    filtro.Add(row[i] == DBNull.Value ? $"{colsName[i]} IS NULL" : $"{colsName[i]}='{row[i].ToString().Replace("'", "''")}'");
                }
                newDT.ImportRow(dt.Select(string.Join(" AND ", filtro))[0]);
            }
            dt = newDT;
            return dt;
        }
        /// <summary>
        /// Unknown book names return null. The column loop in CreateBookTemp then throws, and the
        /// per-book catch in ImportBooksAdicionales records the error.
        /// </summary>
        private DataColumnCollection GetColsTableTempByBookName(string BookName, ref DataSet _dsAditionals)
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
                default:
                    return null;
            }
        }
        /// <summary>
        /// Lock based on a file. After a random wait of 0 to 10 seconds, the method creates the
        /// lock folder if needed. It then checks every 10 seconds until no lock file exists, and
        /// creates one.
        /// </summary>
        private void ImportLock(string nameFileLock)
        {
            Thread.Sleep(new Random().Next(10000));

            string pathLock = Path.GetDirectoryName(nameFileLock);

            if (!Directory.Exists(pathLock))
                Directory.CreateDirectory(pathLock);

            while (File.Exists(nameFileLock))
                Thread.Sleep(10000);

            if (!File.Exists(nameFileLock))
                File.Create(nameFileLock).Dispose();
        }
        /// <summary>
        /// Deletes the lock file if it exists; if it is already gone, nothing happens.
        /// </summary>
        private void ImportUnlock(string nameFileLock)
        {
            if (File.Exists(nameFileLock))
                File.Delete(nameFileLock);
        }
        /// <summary>
        /// With ActiveResume off, dtResume keeps what it held before, which is null on a new
        /// instance.
        /// </summary>
        private void InitResume()
        {
            if (_ActiveResumen)
            {
                dtResume = new DataTable();
            }
        }
        /// <summary>
        /// Returns null when ActiveResume was off for every import run on this instance. With it
        /// on, the table holds the merged ResumeImport rows of the latest run.
        /// </summary>
        public DataTable GetResumenImport()
        {
            return dtResume;
        }

        #endregion

    }
}
