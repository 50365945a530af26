/*
 * Imports CFDI XML files into the database in lots. A directory path or an explicit file list
 * becomes one or more lists of file names. ProcessImportXML hands each lot to a CLS_LoaderDataSet,
 * which returns a DataSet of tables. It then stamps CVE_BLOQ and FHA_ALTA columns, turns lot-local
 * NUM_DOC and link values into real folios, and bulk-copies every configured table inside one SQL
 * transaction per lot. After all lots, the additional books gathered by the loader are written
 * through temporary tables and a stored procedure. ImportWeb repeats this for a web-download
 * session until it finishes, and errors come back as accumulated strings, with an empty string
 * meaning nothing failed.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Threading;
using System.Xml.Serialization;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    /// <summary>
    /// An instance keeps state between calls (LIMIT_XML, dtUUIDsExistentes, dtResume, Message), so
    /// concurrent calls on one instance would share and overwrite that state.
    /// </summary>
    public class CLS_ImportarCFDISATv2
    {
        #region "Propiedades"

        private CLS_MAESTRA _MaestraDAL;
        private CLS_GeneralConfig_BAL ConfGeneralBAL;
        private CLS_GeneralConfig_Info _ConfGeneralInfo;
        readonly CLS_CompaniaBAL _CompaniaBAL;
        readonly CLS_CompaniaInfo _CompaniaInfo;

        private CLS_BookDataset ClientsDataset;
        private CLS_BookDataset SuppliersDataset;
        private CLS_BookDataset TrabajadorDataset;
        private CLS_BookDataset ProductDataset;
        private CLS_BookDataset SupplierProductDataset;
        private CLS_BookDataset TrabajadorProductDataset;
        CLS_UtilImport UtilImport;
        private CLS_FieldsImport_BAL _ConfigFields_BAL;
        /// <summary>
        /// Field-equivalence rows for the "AuditaNet" product, loaded once in the constructor. Each
        /// gives an origin table name in the loader DataSet (BookOrigen), the target book
        /// (BookDestino), its physical table (BookDestinoInterno) and column mappings (Detalle).
        /// SetIds walks them in list order, so that order decides which offsets already exist when
        /// a child table is renumbered.
        /// </summary>
        private System.Collections.Generic.List<CLS_FieldsImport_Info> _ConfigFields;
        private CLS_Book _BookBAL;

        /// <summary>
        /// Resolved in the constructor; every DAL built here and every SQL connection opened for
        /// bulk copy or additional books uses this value.
        /// </summary>
        private string ConnectionString;

        // Para Guardar Datos de eMaestraSAT
        private CLS_gMaestraSAT_DAL _gMaestraDAL;
        /// <summary>
        /// Used by ImportBulk in Overwrite mode to create, use and drop the temporary UUID table on
        /// the lot's transaction.
        /// </summary>
        CLS_gMaestraSAT_BAL gMaestraBAL = new CLS_gMaestraSAT_BAL();

        CLS_ImpuestoProductoBAL ImpProductosBAL = new CLS_ImpuestoProductoBAL();

        private System.Collections.Generic.List<string> UUIDList = new System.Collections.Generic.List<string>();
        private System.Collections.Generic.List<string> UUIDListWithError = new System.Collections.Generic.List<string>();
        private System.Collections.Generic.List<string> UUIDNoExists = new System.Collections.Generic.List<string>();
        private string UUIDActivo = string.Empty; // <-- Siempre coloca el UUID que este activo en el proceso de importar para meterlo en el log en caso de error
        private string UUIDFile = string.Empty;
        // Campos para ciertos ajustes

        //Bloqueados para que importe lo que indique la configuracion
        private bool AutoImmportClient = false;
        private bool AutoImmportSupplier = false;
        private bool AutoImmportTrabajador = false;
        private bool AutoImmportProduct = false;
        private bool AutoImportSupplierProduct = false;
        private bool AutoImportTrabajadorProduct = false;

        private int ContFilesProcessed = 0;

        private System.Collections.Generic.List<string> UUIDCancelledList = new System.Collections.Generic.List<string>();


        /// <summary>
        /// When true, SetIds leaves EstadoDeCuentaCombustible NUM_DOC values as the loader produced
        /// them, even if the general config enables that book.
        /// </summary>
        public bool IsNullEstadoDeCuentaCombustible { get; set; }

        /// <summary>
        /// Ruta del directorio que contiene los xmls para Importar
        /// </summary>
        public string PathXMLs { get; set; }

        public DataTable dtImported { get; set; }

        //Solicitud web que se va a leer para su procesamiento
        public EntityObjects.SATWSProcess.CLS_SolicitudInfo WSSolicitudInfo { get; set; }

        /// <summary>
        /// Batch size for StartImport(string path) when it splits a directory. That method can
        /// lower it to the size of the last batch, and because it is an instance field the lowered
        /// value stays for later calls on the same object.
        /// </summary>
        private int LIMIT_XML = 1000;

        #region Variables para ProgressBar y Counters
        private double ProgressAmount = 0.0;
        private double ProgressCounter = 0.0;
        private double ProgressCounterBack = 0.0;

        public int ProgressImport { get; set; }

        public string MssgByXML { get; set; }
        public string MssgGeneral { get; set; }


        #endregion

        #endregion

        /// <summary>
        /// An empty or whitespace argument falls back to CONFIG.SystemConnectionString. The general
        /// config and the field mappings are read here only once, so later edits to them are not
        /// seen by this instance, except that ImportWeb re-reads the general config for its own
        /// folder paths. A failure in any of these reads escapes from the constructor, because
        /// nothing here catches it.
        /// </summary>
        public CLS_ImportarCFDISATv2(string ConnectionString = "")
        {
            this.ConnectionString = string.IsNullOrWhiteSpace(ConnectionString)
                ? CONFIG.SystemConnectionString
                : ConnectionString;

            _MaestraDAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };

            _gMaestraDAL = new CLS_gMaestraSAT_DAL() { ConnectionString = this.ConnectionString };

            ConfGeneralBAL = new CLS_GeneralConfig_BAL { ConnectionString = this.ConnectionString };
            _ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
            _ConfigFields_BAL = new CLS_FieldsImport_BAL { ConnectionString = this.ConnectionString };
            _ConfigFields = _ConfigFields_BAL.GetFieldsByProduct("AuditaNet");

            _BookBAL = new CLS_Book { ConnectionString = this.ConnectionString };

            _CompaniaBAL = new CLS_CompaniaBAL();
            _CompaniaInfo = _CompaniaBAL.GetCompaniaInfo();
        }


        // debe devolver mensaje de error o cadena vacia en caso de que no haya pasado nada
        public string StartImport()
        {
            // Relies on the WSSolicitudInfo and PathXMLs properties being set first. A null
            // request or a blank path comes back as an error string, not as an exception.
            return StartImport(WSSolicitudInfo, PathXMLs);

        }

        /// <summary>
        /// asociado a variable ActiveResume
        /// </summary>
        bool _ActiveResumen = false;

        /// <summary>
        /// tabla que almacena la informacion de las operaciones importadas
        /// </summary>
        private DataTable dtResume { get; set; }

        /// <summary>
        /// activa el proceso para llenar los resumenes de importacion
        /// </summary>
        public bool ActiveResume { get => _ActiveResumen; set => _ActiveResumen = value; }


        /// <summary>
        /// Imports one web-download session. A tipo of 0 selects emitted CFDIs and any other value
        /// selects received ones. It repeatedly pulls up to MaxFilesByBulk downloaded rows from the
        /// database, imports their XML files, marks them and applies cancellations. This continues
        /// until the session reports both search and download finished and a pull returns no rows.
        /// Errors are not thrown to the caller: they end the loop and are written to the process
        /// status in the finally block.
        /// </summary>
        public void ImportWeb(int SesionId, int tipo)
        {
            CLS_SATProcess.CFDIType Tipo = tipo == 0 ? CLS_SATProcess.CFDIType.Emitted : CLS_SATProcess.CFDIType.Received;
            string MssgError = "";
            CLS_SATProcess_DAL _SATWebProcess;
            // Created before the try so the finally block can still write the session status when
            // anything inside fails.
            _SATWebProcess = new CLS_SATProcess_DAL() { ConnectionString = ConnectionString };
            try
            {
                CLS_gMaestraSAT_BAL _gMaestraSATBAL = new CLS_gMaestraSAT_BAL();
                CLS_gMaestraSAT_DAL _gMaestraSATDAL = new CLS_gMaestraSAT_DAL() { ConnectionString = ConnectionString };
                // This local re-read shadows the field. The folder paths and the TipoFecha used
                // for cancellations therefore come from current config, while ProcessImportXML
                // still uses the copy loaded by the constructor.
                CLS_GeneralConfig_Info _ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                // A folder equal to the default relative value is placed under
                // Environment.CurrentDirectory, and any other value is used as given. Either way
                // the session id becomes a subfolder. The trailing backslash matters because file
                // names are later built by appending the UUID directly to Dir.FullName.
                string pathEmited = _ConfGeneralInfo.FolderFacturasEmitidas == "Importacion xml\\FacturasEmitidas" ? String.Format("{0}\\{1}\\{2}\\", Environment.CurrentDirectory, _ConfGeneralInfo.FolderFacturasEmitidas, SesionId) : String.Format("{0}\\{1}\\", _ConfGeneralInfo.FolderFacturasEmitidas, SesionId);
                string pathReceived = _ConfGeneralInfo.FolderFacturasRecibidas == "Importacion xml\\FacturasRecibidas" ? String.Format("{0}\\{1}\\{2}\\", Environment.CurrentDirectory, _ConfGeneralInfo.FolderFacturasRecibidas, SesionId) : String.Format("{0}\\{1}\\", _ConfGeneralInfo.FolderFacturasRecibidas, SesionId);
                string pathRetenEmited = _ConfGeneralInfo.FolderRetencionesEmitidas == "Importacion xml\\RetencionesEmitidas" ? String.Format("{0}\\{1}\\{2}\\", Environment.CurrentDirectory, _ConfGeneralInfo.FolderRetencionesEmitidas, SesionId) : String.Format("{0}\\{1}", _ConfGeneralInfo.FolderRetencionesEmitidas, SesionId);
                string pathRetenReceived = _ConfGeneralInfo.FolderRetencionesRecibidas == "Importacion xml\\RetencionesRecibidas" ? String.Format("{0}\\{1}\\{2}\\", Environment.CurrentDirectory, _ConfGeneralInfo.FolderRetencionesRecibidas, SesionId) : String.Format("{0}\\{1}\\", _ConfGeneralInfo.FolderRetencionesRecibidas, SesionId);
                DirectoryInfo DirEmited = new DirectoryInfo(pathEmited);
                DirectoryInfo DirReceived = new DirectoryInfo(pathReceived);
                // Picks the folder whose files will be imported for the chosen CFDI type.
                DirectoryInfo Dir = Tipo == CLS_SATProcess.CFDIType.Emitted ? DirEmited : DirReceived;
                DataTable dtStatus = _SATWebProcess.CargarStatusProcesos(SesionId);
                // Row 0 of the session status supplies the import options. They are read once into
                // the solicitud and reused for every pass, while only DownloadFinished and
                // SearchFinished are refreshed inside the loop.
                DataRow drStatus = dtStatus.Rows[0];
                bool DownloadFinished = Convert.ToBoolean(drStatus["DownloadFinished"]);
                bool SearchFinished = Convert.ToBoolean(drStatus["SearchFinished"]);
                bool keepFiles = Convert.ToBoolean(drStatus["KeepFiles"]);
                EntityObjects.SATWSProcess.CLS_SolicitudInfo solicitud = new EntityObjects.SATWSProcess.CLS_SolicitudInfo
                {
                    IdSolicitud = SesionId.ToString(),
                    ImportClients = Convert.ToBoolean(drStatus["ImportClients"]),
                    ImportProducts = Convert.ToBoolean(drStatus["ImportProducts"]),
                    ImportSuppliers = Convert.ToBoolean(drStatus["ImportSuppliers"]),
                    ImportSuplierProduct = Convert.ToBoolean(drStatus["ImportSuplierProduct"]),
                    ImportEmployes = Convert.ToBoolean(drStatus["ImportEmployes"]),
                    ImportEmployesProduct = Convert.ToBoolean(drStatus["ImportEmployesProduct"]),
                    KeepFiles = Convert.ToBoolean(drStatus["KeepFiles"])
                };
                string importResult = string.Empty;
                System.Collections.Generic.List<string> filesWithErrors = new System.Collections.Generic.List<string>();
                System.Collections.Generic.List<string[]> listcancellids = new System.Collections.Generic.List<string[]>();
                // Row count of the latest pull. Together with the status flags, it decides both
                // the ten-second wait and whether the loop runs again.
                int count;
                System.Collections.Generic.List<string> newFilelist;
                // Each pass handles one bulk and starts with fresh lists, so UUIDs and
                // cancellations from the previous pass are not sent twice.
                do
                {
                    importResult = String.Empty;
                    newFilelist = new System.Collections.Generic.List<string>();
                    listcancellids = new System.Collections.Generic.List<string[]>();
                    // Asks for at most MaxFilesByBulk (300) downloaded CFDIs of this session and
                    // type. Each row is read for its UUID, Cancelled and DateCancellation columns.
                    DataTable downloadedDt = _SATWebProcess.GetDownloadedCFDIs(SesionId, (int)Tipo, MaxFilesByBulk);
                    if (downloadedDt != null)
                    {
                        count = downloadedDt.Rows.Count;
                    }
                    else
                    {
                        count = 0;
                    }
                    if (downloadedDt.Rows.Count > 0)
                    {
                        foreach (DataRow dr in downloadedDt.Rows)
                        {
                            // Builds a list of quoted, comma-separated UUIDs for
                            // SetCFDIStatusByUUIDs; for UUIDs A and B the result is 'A','B'.
                            importResult += importResult.Length > 0 ? ",'" + dr["UUID"].ToString() + "'" : "'" + dr["UUID"].ToString()+"'";
                            // Each file path is the session folder plus the UUID plus .xml, so the
                            // downloaded XML must have been saved under its UUID in that folder.
                            newFilelist.Add(String.Format("{0}{1}.xml", Dir.FullName, dr["UUID"].ToString()));
                            if ((bool)dr["Cancelled"])
                            {
                                // A cancelled row keeps its UUID and cancellation date, with an
                                // empty string when the date is DBNull.
                                listcancellids.Add(new string[] { dr["UUID"].ToString(), dr["DateCancellation"] == DBNull.Value ? "" : dr["DateCancellation"].ToString() });
                            }
                        }
                    }
                    if (newFilelist.Count > 0)
                    {
                        // The whole bulk goes through StartImport as a single lot. Any returned
                        // error text is thrown, so the catch below records it and the polling loop
                        // stops.
                        string newImportResult = StartImport(solicitud, newFilelist);
                        if (!String.IsNullOrWhiteSpace(newImportResult))
                        {
                            throw new Exception(newImportResult);
                        }
                        if (importResult.Length > 0)
                        {
                            // After a clean import, the UUIDs of this bulk are marked with status
                            // true.
                            _SATWebProcess.SetCFDIStatusByUUIDs(SesionId, importResult, true, string.Empty);
                        }
                        else
                        {
                            _SATWebProcess.SetCFDIStatusByUUIDs(SesionId, importResult, false, newImportResult);
                        }
                    }
                    // Runs after this pass's import, with the freshly read TipoFecha, and only
                    // when the pull contained cancelled rows.
                    if (listcancellids.Count > 0)
                        _SATWebProcess.UpdatagMaestraCancelado(SesionId, listcancellids, _ConfGeneralInfo.TipoFecha);

                    #region COMPROBANTES CANCELADOS
                    if (Tipo == CLS_SATProcess.CFDIType.Received)
                    {
                        // For received CFDIs, whatever GetComprobanteCancelado returns for the
                        // session is passed to Save4 on every pass, whether or not the pull had
                        // rows.
                        _gMaestraSATDAL.Save4(_gMaestraSATDAL.GetComprobanteCancelado(SesionId));
                    }
                    #endregion

                    // The flags are re-read after the work of the pass so the loop condition sees
                    // progress made by the download side meanwhile.
                    DataTable processStatus = _SATWebProcess.CargarStatusProcesos(SesionId);
                    DownloadFinished = Convert.ToBoolean(processStatus.Rows[0]["DownloadFinished"]);
                    SearchFinished = Convert.ToBoolean(processStatus.Rows[0]["SearchFinished"]);
                    // An empty pull waits ten seconds before polling again, so the loop does not
                    // query the database continuously while downloads are still running.
                    if (count == 0)
                    {
                        System.Threading.Thread.Sleep(10000);
                    }
                } while (!(SearchFinished && DownloadFinished != false) || count > 0);
            }
            catch (Exception e)
            {
                // The stored message is prefixed with ImportXMLSAT_Bulk and passed through
                // sqlEscape.
                MssgError = LORVAVEX.EVRERA.Funciones.sqlEscape(String.Format("ImportXMLSAT_Bulk:{0}", e.Message));
            }
            finally
            {
                // A message containing MssgProcessNew skips all status writes. Otherwise
                // UpdateImportSATProcess runs every time, with an empty message on success, and
                // only a non-empty message is also added to the process log.
                if (!MssgError.Contains(MssgProcessNew))
                {
                    _SATWebProcess.UpdateImportSATProcess(SesionId, (int)Tipo, MssgError);
                    if (!String.IsNullOrEmpty(MssgError))
                        CLS_SATProcess_DAL.AddMssgToProcess(SesionId, MssgError);
                }
            }
        }

        /// <summary>
        /// Wraps the given list as one lot without splitting it by LIMIT_XML. ImportWeb's bulks of
        /// up to 300 files therefore each go to the database in a single transaction.
        /// </summary>
        public string StartImport(EntityObjects.SATWSProcess.CLS_SolicitudInfo solicitud, System.Collections.Generic.List<string> files)
        {
            //Mandar cada xml en una lista y comvertirlo a listas para mandarlo a un solo proceso
            System.Collections.Generic.List<System.Collections.Generic.List<string>> listFiles = new System.Collections.Generic.List<System.Collections.Generic.List<string>>();
            listFiles.Add(files);
            return ProcessImportXML(solicitud, listFiles);
        }


        #region "Public Members"

        /// <summary>
        /// Metodo para iniciar el proceso de importacion
        /// </summary>
        /// <param name="solicitud">Configuracion de la solicitud a procesar</param>
        /// <param name="pathXmls">Directorio de los xml que se procesaran</param>
        /// <returns>Devuelve mensaje de error</returns>
        public string StartImport(EntityObjects.SATWSProcess.CLS_SolicitudInfo solicitud, string pathXmls)
        {
            try
            {
                // Both a request and a directory are needed, because the request supplies the
                // loader settings and the directory supplies the files.
                if (solicitud == null || string.IsNullOrWhiteSpace(pathXmls))
                {
                    throw new Exception("Hacen falta parametros para iniciar el proceso");
                }
                CLS_Log.Log("-------------------- INICIANDO IMPORTACION --------------------");

                DirectoryInfo _DirectoryXMLs = new DirectoryInfo(pathXmls);
                // GetFiles with a pattern searches only the top directory, so XML files in
                // subfolders are not imported.
                var filesToProcess = _DirectoryXMLs.GetFiles("*.xml");
                int cont = 0;
                int totalCont = 0;
                int totalCountAux = filesToProcess.Length;

                System.Collections.Generic.List<System.Collections.Generic.List<string>> listFiles = new System.Collections.Generic.List<System.Collections.Generic.List<string>>();

                System.Collections.Generic.List<string> currentFilesList = new System.Collections.Generic.List<string>();
                // Message carries the progress title and total; the same object is handed to the
                // loader for each lot in ProcessImportXML.
                Message.Title = "Leyendo información del directorio...";
                Message.Total = totalCountAux;

                CLS_Log.Log(string.Format("TOTAL A IMPORTAR: {0}", totalCountAux));
                //Juntar los xml en una sola lista...
                int processLot = 0;
                // Splits the files into lists of LIMIT_XML. With 2500 files and a limit of 1000,
                // the first list closes at file 1001, leaving 1500. The second closes at file
                // 2001, leaving 500, so the limit becomes 500. The last list is added when file
                // 2500 is reached. An empty directory adds no list, so ProcessImportXML imports no
                // lots and only runs the additional books.
                foreach (FileInfo fi in filesToProcess)
                {
                    if (cont == LIMIT_XML)
                    {
                        //Mandar el lote resultante
                        listFiles.Add(currentFilesList);
                        currentFilesList = new System.Collections.Generic.List<string>();
                        cont = 0;
                        processLot = totalCountAux - totalCont;
                        if (processLot < LIMIT_XML)
                            LIMIT_XML = processLot;

                    }
                    currentFilesList.Add(fi.FullName.Trim());
                    cont++;
                    totalCont++;
                    //Mandar el ultimo lote
                    if (totalCountAux == totalCont)
                        listFiles.Add(currentFilesList);
                }

                return ProcessImportXML(solicitud, listFiles);

            }
            catch (Exception ex)
            {
                // Any exception, including a missing directory reported by GetFiles, comes back as
                // text prefixed with StartImport:.
                return "StartImport: " + ex.Message;
            }

        }

        /// <summary>
        /// The loader's dtUUIDsExistentes table for the current lot. It is replaced at the start of
        /// each lot, and ImportBulk reads it to delete those UUIDs before copying when Overwrite is
        /// set.
        /// </summary>
        private System.Data.DataTable dtUUIDsExistentes = new DataTable();

        private bool IsMISATIX = LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial.Contains("PACC-AR00-0000-000");
        /// <summary>
        /// Runs every lot through the same loader: load the files into a DataSet, add the
        /// homologated columns, then bulk-import the set in its own transaction. A failing lot only
        /// appends its exception message, with no separator, and the next lot still runs, so
        /// earlier lots stay committed. The additional books collected by the loader are imported
        /// once after all lots, and their errors are appended as well.
        /// </summary>
        private string ProcessImportXML(EntityObjects.SATWSProcess.CLS_SolicitudInfo solicitud, System.Collections.Generic.List<System.Collections.Generic.List<string>> listFilesToImport)
        {
            // Starts a fresh resume table only when ActiveResume is on; otherwise dtResume keeps
            // whatever it held before.
            InitResume();

            string MssgError = string.Empty;
            CLS_LoaderDataSet _ConfigLoadXml = new CLS_LoaderDataSet();
            // FolderErrorsDefault always sits under the emitted-invoice folder, whatever the CFDI
            // type. RFCCompany comes from the company info read in the constructor.
            _ConfigLoadXml.SetConfigImport(new CLS_LoaderSettings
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
                FolderErrorsDefault = String.Format("{0}\\ERRORES_IMPORTAR\\", _ConfGeneralInfo.FolderFacturasEmitidas),
                RFCCompany = _CompaniaInfo.Rfc
            });
            // Points the loader at the UUIDSAT column of the gMaestraSAT table.
            _ConfigLoadXml.SetLoaderQuery(ConnectionString, "gMaestraSAT", "UUIDSAT");

            int i = 0;
            foreach (System.Collections.Generic.List<string> currentLot in listFilesToImport)
            {
                try
                {
                    CLS_Log.Log(string.Format("CARGANDO LOTE DE {0} ARCHIVOS", currentLot.Count));
                    _ConfigLoadXml.ImportMessage = Message;
                    // SetConfig is applied again before each lot with the same request, and the
                    // shared Message object is reattached.
                    _ConfigLoadXml.SetConfig(solicitud);
                    if (i > 0)
                        _ConfigLoadXml.Counter = listFilesToImport[i - 1].Count;
                    var dataSetLotFiles = _ConfigLoadXml.Load(currentLot);

                    // Reset before each lot so an Overwrite delete never uses the UUID list of a
                    // previous lot. A null loader table leaves it empty, which makes ImportBulk
                    // skip the delete.
                    dtUUIDsExistentes = new DataTable();
                    if (_ConfigLoadXml.dtUUIDsExistentes != null)
                        dtUUIDsExistentes = _ConfigLoadXml.dtUUIDsExistentes;
                    // The CVE_BLOQ and FHA_ALTA columns must exist before ImportBulk maps and
                    // copies the tables, so this call has to come first.
                    SetCamposHomologados(dataSetLotFiles);
                    ImportBulk(dataSetLotFiles, solicitud.Overwrite, ConnectionString);

                    if (_ActiveResumen)
                    {
                        // Expects the loaded set to contain a ResumeImport table. ImportBulk skips
                        // that table, so it only feeds dtResume and is never written to the
                        // database.
                        dtResume.Merge(dataSetLotFiles.Tables["ResumeImport"]);
                    }
                }
                catch (Exception ex)
                {
                    MssgError += ex.Message;
                    Console.WriteLine(ex.Message);
                }
            }
            CLS_Log.Log("IMPORTANDO BOOKS ADICIONALES");
            // Additional books are imported after the lots and outside their transactions; they
            // come from everything the loader gathered during this run.
            MssgError += ImportBooksAdicionales(_ConfigLoadXml.GetDsAditionals(), ConnectionString);
            CLS_Log.Log("-------------------- IMPORTACION COMPLETA --------------------" + Environment.NewLine);

            return MssgError;
        }

        /// <summary>
        /// Turns the loader's lot-local numbering into real folios. For each configured origin
        /// table with rows, it reads the next folio of the destination book, subtracts one, and
        /// adds that offset to NUM_DOC; child tables add their parent's offset to their link
        /// column. With a next folio of 500, local NUM_DOC values 1 and 2 become 500 and 501, and a
        /// child with IdgMaestra 2 becomes 501. The offsets are local variables filled in
        /// _ConfigFields order, so a parent must come before its children, and a parent without
        /// rows leaves an offset of 0.
        /// </summary>
        private void SetIds(DataSet dataToImport, ref System.Data.SqlClient.SqlConnection connection, ref System.Data.SqlClient.SqlTransaction transacConnection)
        {
            // Runs inside ImportBulk's transaction, so this exception rolls back the lot,
            // including any Overwrite delete already executed.
            if (_ConfigFields == null) throw new Exception("No se a configurado el book de equivalencia de campo [FieldsImport]");

            int IdGMaestra = 0;
            int IdComprobative = 0;
            int IdComprobativeDetail = 0;
            int IdImpProducto = 0;

            int IdImpTrasladosId = 0;
            int IdImpRetenId = 0;
            int IdComplemetsId = 0;

            int IdComplempetsRelacionado = 0;
            int IdComplempetsImpuestos = 0;
            int IdComplempetsTraslado = 0;
            int IdComplempetsRetencion = 0;
            int IdgRecibos = 0;
            int IdAddendaOrden = 0;
            int IdComercioExterior = 0;
            int IdComercioExteriorMercancia = 0;
            int IdComercioExteriorMercanciaDescr = 0;
            int IdValesDeDespensaENC = 0;
            int IdValesDeDespensaDET = 0;
            int IdEstadoDeCuentaCombustible = 0;
            int IdAcuentaTerceros = 0;
            int IdTipoRelacionCFDI = 0;
            int IdUUIDRelacionado = 0;
            int IdgBitacora = 0;
            int IdFailImportXml = 0;
            foreach (var item in _ConfigFields)
            {
                System.Data.DataTable dtOrigen = dataToImport.Tables[item.BookOrigen];
                // Tables missing from the lot or left empty are skipped, and their offset variable
                // stays 0 for any child that uses it.
                if (dtOrigen == null || dtOrigen.Rows.Count == 0) continue;

                switch (item.BookOrigen)
                {
                    case "gMaestra":
                        // GetFolioOnly runs on the lot's connection and transaction, so the folio
                        // is read after any Overwrite delete.
                        IdGMaestra = _gMaestraDAL.GetFolioOnly(item.BookDestino,ref connection, ref transacConnection);
                        IdGMaestra--;

                        foreach (DataRow dr in dataToImport.Tables["gMaestra"].Rows)
                        {
                            dr["NUM_DOC"] = IdGMaestra + Convert.ToInt32(dr["NUM_DOC"].ToString());
                        }
                        break;
                    case "gComprobanteENC":
                        IdComprobative = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdComprobative--;

                        foreach (DataRow dr in dataToImport.Tables["gComprobanteENC"].Rows)
                        {
                            dr["NUM_DOC"] = IdComprobative + Convert.ToInt32(dr["NUM_DOC"].ToString());
                            // The header link to gMaestra uses the gMaestra offset computed
                            // earlier in this loop.
                            dr["IdgMaestra"] = IdGMaestra + Convert.ToInt32(dr["IdgMaestra"].ToString());
                        }
                        break;
                    case "gComprobanteDET":
                        // Detail NUM_DOC receives the gComprobanteENC offset, so a detail row with
                        // local NUM_DOC 3 ends up with the same folio as header 3.
                        IdComprobativeDetail = _gMaestraDAL.GetNextId(new CLS_MAESTRA().GetDetailTableName(item.BookDestino), ref connection, ref transacConnection);
                        IdComprobativeDetail--;

                        foreach (DataRow dr in dataToImport.Tables["gComprobanteDET"].Rows)
                        {
                            dr["NUM_DOC"] = IdComprobative + Convert.ToInt32(dr["NUM_DOC"].ToString());
                        }
                        break;
                    case "ImpuestoProducto":
                        IdImpProducto = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdImpProducto--;

                        foreach (DataRow dr in dataToImport.Tables["ImpuestoProducto"].Rows)
                        {
                            dr["NUM_DOC"] = IdImpProducto + Convert.ToInt32(dr["NUM_DOC"].ToString());
                        }
                        break;
                    case "ImpuestosTraslados":
                         IdImpTrasladosId = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdImpTrasladosId--;

                        foreach (DataRow dr in dataToImport.Tables["ImpuestosTraslados"].Rows)
                        {
                            dr["NUM_DOC"] = IdImpTrasladosId + Convert.ToInt32(dr["NUM_DOC"].ToString());
                            // In tax rows, IdComprobante is shifted by the gMaestra offset rather
                            // than the gComprobanteENC offset.
                            dr["IdComprobante"] = IdGMaestra + Convert.ToInt32(dr["IdComprobante"].ToString());
                        }
                        break;
                    case "ImpuestosRetenciones":
                        IdImpRetenId = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdImpRetenId--;

                        foreach (DataRow dr in dataToImport.Tables["ImpuestosRetenciones"].Rows)
                        {
                            dr["NUM_DOC"] = IdImpRetenId + Convert.ToInt32(dr["NUM_DOC"].ToString());
                            dr["IdComprobante"] = IdGMaestra + Convert.ToInt32(dr["IdComprobante"].ToString());
                        }
                        break;
                    case "ComplementosPagosPago":
                        IdComplemetsId = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdComplemetsId--;

                        foreach (DataRow dr in dataToImport.Tables["ComplementosPagosPago"].Rows)
                        {
                            dr["NUM_DOC"] = IdComplemetsId + Convert.ToInt32(dr["NUM_DOC"].ToString());
                            dr["OperacionId"] = IdGMaestra + Convert.ToInt32(dr["OperacionId"].ToString());
                        }
                        break;
                    case "ComplementosPagosDoctoRelacionado":
                        IdComplempetsRelacionado = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdComplempetsRelacionado--;

                        foreach (DataRow dr in dataToImport.Tables["ComplementosPagosDoctoRelacionado"].Rows)
                        {
                            dr["NUM_DOC"] = IdComplempetsRelacionado + Convert.ToInt32(dr["NUM_DOC"].ToString());
                            // Related documents of a payment complement point to the payment rows
                            // through the ComplementosPagosPago offset.
                            dr["OperacionId"] = IdComplemetsId + Convert.ToInt32(dr["OperacionId"].ToString());
                        }
                        break;
                    case "ComplementosPagosImpuestos":
                        IdComplempetsImpuestos = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdComplempetsImpuestos--;

                        foreach (DataRow dr in dataToImport.Tables["ComplementosPagosImpuestos"].Rows)
                        {
                            dr["NUM_DOC"] = IdComplempetsImpuestos + Convert.ToInt32(dr["NUM_DOC"].ToString());
                            dr["OperacionId"] = IdComplemetsId + Convert.ToInt32(dr["OperacionId"].ToString());
                        }
                        break;
                    case "ComplementosPagosTraslado":
                        IdComplempetsTraslado = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdComplempetsTraslado--;

                        foreach (DataRow dr in dataToImport.Tables["ComplementosPagosTraslado"].Rows)
                        {
                            dr["NUM_DOC"] = IdComplempetsTraslado + Convert.ToInt32(dr["NUM_DOC"].ToString());
                            // When ComplementosPagosImpuestos produced an offset above 0, the link
                            // points to those rows; otherwise it points directly to the payment
                            // rows. A tax table handled later than this one in _ConfigFields would
                            // not be seen here.
                            dr["OperacionId"] = (IdComplempetsImpuestos > 0 ? IdComplempetsImpuestos : IdComplemetsId) + Convert.ToInt32(dr["OperacionId"].ToString());
                        }
                        break;
                    case "ComplementosPagosRetencion":
                        IdComplempetsRetencion = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdComplempetsRetencion--;

                        foreach (DataRow dr in dataToImport.Tables["ComplementosPagosRetencion"].Rows)
                        {
                            dr["NUM_DOC"] = IdComplempetsRetencion + Convert.ToInt32(dr["NUM_DOC"].ToString());
                            dr["OperacionId"] = (IdComplempetsImpuestos>0? IdComplempetsImpuestos: IdComplemetsId) + Convert.ToInt32(dr["OperacionId"].ToString());

                        }
                        break;
                    // Totals rows link to gMaestra through OperacionId, and their NUM_DOC offset
                    // is stored in the same variable as the retention rows.
                    case "ComplementosPagosTotales":
                        IdComplempetsRetencion = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdComplempetsRetencion--;

                        foreach (DataRow dr in dataToImport.Tables["ComplementosPagosTotales"].Rows)
                        {
                            dr["NUM_DOC"] = IdComplempetsRetencion + Convert.ToInt32(dr["NUM_DOC"].ToString());
                            dr["OperacionId"] = IdGMaestra + Convert.ToInt32(dr["OperacionId"].ToString());
                        }
                        break;
                    case "gRecibos":
                        IdgRecibos = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdgRecibos--;

                        foreach (DataRow dr in dataToImport.Tables["gRecibos"].Rows)
                        {
                            dr["NUM_DOC"] = IdgRecibos + Convert.ToInt32(dr["NUM_DOC"].ToString());
                            // Receipts carry two links: ComprobanteId follows the gComprobanteENC
                            // offset and IdOperation follows the gMaestra offset.
                            dr["ComprobanteId"] = IdComprobative + Convert.ToInt32(dr["ComprobanteId"].ToString());
                            dr["IdOperation"] = IdGMaestra + Convert.ToInt32(dr["IdOperation"].ToString());
                        }
                        break;
                    case "AddendaNumOrden":
                        IdAddendaOrden = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdAddendaOrden--;
                        foreach (DataRow dr in dataToImport.Tables["AddendaNumOrden"].Rows)
                        {
                            // A DBNull NUM_DOC counts as 0, so that row receives the bare offset;
                            // with a next folio of 500 it becomes 499.
                            dr["NUM_DOC"] = IdAddendaOrden + (dr["NUM_DOC"] != DBNull.Value ? Convert.ToInt32(dr["NUM_DOC"].ToString()) : 0);
                        }
                        break;
                    case "ComercioExterior":
                        IdComercioExterior = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdComercioExterior--;
                        foreach (DataRow dr in dataToImport.Tables["ComercioExterior"].Rows)
                        {
                            dr["NUM_DOC"] = IdComercioExterior + Convert.ToInt32(dr["NUM_DOC"].ToString());
                            dr["OperacionId"] = IdGMaestra + Convert.ToInt32(dr["OperacionId"].ToString());
                        }
                        break;
                    case "ComercioExteriorMercancia":
                        IdComercioExteriorMercancia = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdComercioExteriorMercancia--;
                        foreach (DataRow dr in dataToImport.Tables["ComercioExteriorMercancia"].Rows)
                        {
                            dr["NUM_DOC"] = IdComercioExteriorMercancia + Convert.ToInt32(dr["NUM_DOC"].ToString());
                            // Goods rows link to their foreign-trade header, and the specific
                            // descriptions below link to those goods, forming a three-level chain
                            // that depends on list order.
                            dr["OperacionId"] = IdComercioExterior + Convert.ToInt32(dr["OperacionId"].ToString());
                        }
                        break;
                    case "MercanciaDescripcionEspecifica":
                        IdComercioExteriorMercanciaDescr = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdComercioExteriorMercanciaDescr--;
                        foreach (DataRow dr in dataToImport.Tables["MercanciaDescripcionEspecifica"].Rows)
                        {
                            dr["NUM_DOC"] = IdComercioExteriorMercanciaDescr + Convert.ToInt32(dr["NUM_DOC"].ToString());
                            dr["OperacionId"] = IdComercioExteriorMercancia + Convert.ToInt32(dr["OperacionId"].ToString());
                        }
                        break;
                    case "ValesDeDespensaENC":
                        IdValesDeDespensaENC = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);

                        IdValesDeDespensaENC--;

                        foreach (DataRow dr in dataToImport.Tables["ValesDeDespensaENC"].Rows)
                        {
                            dr["NUM_DOC"] = IdValesDeDespensaENC + Convert.ToInt32(dr["NUM_DOC"].ToString());
                        }
                        break;

                    case "ValesDeDespensaDET":

                        // Voucher detail rows reuse the header offset, so detail NUM_DOC 2 matches
                        // header NUM_DOC 2 after renumbering. This case reads no folio of its own
                        // and depends on ValesDeDespensaENC being handled first.
                        IdValesDeDespensaDET = IdValesDeDespensaENC;

                        IdValesDeDespensaDET--;


                        foreach (DataRow dr in dataToImport.Tables["ValesDeDespensaDET"].Rows)
                        {
                            dr["NUM_DOC"] = IdValesDeDespensaENC + Convert.ToInt32(dr["Num_Doc"].ToString());
                        }
                        break;
                    case "EstadoDeCuentaCombustible":
                        // Renumbering happens only when the general config enables this book and
                        // IsNullEstadoDeCuentaCombustible is false; otherwise the loader's values
                        // are kept.
                        if (_ConfGeneralInfo.EstadoDeCuentaCombustible && !IsNullEstadoDeCuentaCombustible)
                        {
                            IdEstadoDeCuentaCombustible = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);

                            IdEstadoDeCuentaCombustible--;

                            foreach (DataRow dr in dataToImport.Tables["EstadoDeCuentaCombustible"].Rows)
                            {
                                dr["NUM_DOC"] = IdEstadoDeCuentaCombustible + Convert.ToInt32(dr["NUM_DOC"].ToString());
                            }
                        }
                        break;
                    case "ACuentaTerceros":
                        IdAcuentaTerceros = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdAcuentaTerceros--;

                        foreach (DataRow dr in dataToImport.Tables["ACuentaTerceros"].Rows)
                        {
                            dr["NUM_DOC"] = IdAcuentaTerceros + Convert.ToInt32(dr["NUM_DOC"].ToString());
                            dr["gMaestraID"] = IdGMaestra + Convert.ToInt32(dr["gMaestraID"].ToString());
                        }
                        break;
                    case "TipoRelacionCFDI":
                        IdTipoRelacionCFDI = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdTipoRelacionCFDI--;
                        foreach (DataRow dr in dataToImport.Tables["TipoRelacionCFDI"].Rows)
                        {
                            dr["NUM_DOC"] = IdTipoRelacionCFDI + Convert.ToInt32(dr["NUM_DOC"].ToString());
                            dr["IdOperacion"] = IdGMaestra + Convert.ToInt32(dr["IdOperacion"].ToString());
                        }
                        break;
                    case "UUIDRelacionadoCFDI":
                        // This case adds the folio as read, without subtracting one, so local
                        // NUM_DOC 1 becomes the next folio plus one. IdTipo follows the
                        // TipoRelacionCFDI offset and IdOperacion follows the gMaestra offset.
                        IdUUIDRelacionado = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);

                        foreach (DataRow dr in dataToImport.Tables["UUIDRelacionadoCFDI"].Rows)
                        {
                            dr["NUM_DOC"] = IdUUIDRelacionado + Convert.ToInt32(dr["NUM_DOC"].ToString());
                            dr["IdTipo"] = IdTipoRelacionCFDI + Convert.ToInt32(dr["IdTipo"].ToString());
                            dr["IdOperacion"] = IdGMaestra + Convert.ToInt32(dr["IdOperacion"].ToString());
                        }
                        break;
                    case "gBitacora":
                        IdgBitacora = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdgBitacora--;
                        foreach (DataRow dr in dataToImport.Tables["gBitacora"].Rows)
                        {
                            // Log numbers are parsed as Int64, and a blank IdgMaestra is left
                            // unchanged instead of being shifted.
                            dr["NUM_DOC"] = IdgBitacora + Convert.ToInt64(dr["NUM_DOC"].ToString());
                            if (!string.IsNullOrWhiteSpace(dr["IdgMaestra"].ToString()))
                            {
                                dr["IdgMaestra"] = IdGMaestra + Convert.ToInt32(dr["IdgMaestra"].ToString());
                            }
                        }
                        break;
                    case "FailImportXml":
                        IdFailImportXml = _gMaestraDAL.GetFolioOnly(item.BookDestino, ref connection, ref transacConnection);
                        IdFailImportXml--;
                        foreach (DataRow dr in dataToImport.Tables["FailImportXml"].Rows)
                        {
                            dr["NUM_DOC"] = IdFailImportXml + Convert.ToInt64(dr["NUM_DOC"].ToString());

                        }
                        break;
                }
            }

            return;
        }

        #region CAMPOS HOMOLOGADOS

        /// <summary>
        /// Gives every configured origin table fresh CVE_BLOQ and FHA_ALTA columns, dropping any
        /// the loader had produced. Adding a DataColumn with a DefaultValue fills the rows already
        /// in the table. Each row therefore gets the destination book's Id and a timestamp taken
        /// once per table, when its column is added. GetBook is called once per configured table.
        /// </summary>
        private void SetCamposHomologados(System.Data.DataSet dataSet)
        {
            try
            {
                foreach (CLS_FieldsImport_Info item in _ConfigFields)
                {
                    var dtOrigen = dataSet.Tables[item.BookOrigen];
                    if (dtOrigen == null) continue;

                    if (dtOrigen.Columns.Contains("CVE_BLOQ"))
                        dtOrigen.Columns.Remove("CVE_BLOQ");
                    if(dtOrigen.Columns.Contains("FHA_ALTA"))
                        dtOrigen.Columns.Remove("FHA_ALTA");
                    dtOrigen.Columns.Add(new DataColumn() {
                        ColumnName="CVE_BLOQ",
                        DataType=typeof(int),
                        DefaultValue = _BookBAL.GetBook(item.BookDestino)?.Id
                    });
                    dtOrigen.Columns.Add(new DataColumn()
                    {
                        ColumnName = "FHA_ALTA",
                        DataType = typeof(DateTime),
                        DefaultValue = DateTime.Now
                    });

                }
            }
            catch (Exception ex)
            {
                throw ex;
            }

            return;
        }

        #endregion CAMPOS HOMOLOGADOS

        /// <summary>
        /// Writes one lot atomically. It opens its own connection, starts a ReadCommitted
        /// transaction, optionally deletes existing UUIDs, assigns folios with SetIds, then
        /// bulk-copies each table. Commit happens only after every table is copied. Any exception
        /// rolls all of it back, including the deletes, and is rethrown to ProcessImportXML, which
        /// records the message.
        /// </summary>
        private void ImportBulk(DataSet dataSet, bool OverWrite, string ConnectionString)
        {
            #region Funcion
            System.Data.SqlClient.SqlConnection connection = null;

            // In SqlClient, timeout is a synonym for Connect Timeout, so this only lengthens the
            // wait to connect; bulk copies set their own BulkCopyTimeout.
            connection = new System.Data.SqlClient.SqlConnection(ConnectionString + ";timeout=999");
            System.Data.SqlClient.SqlTransaction transacConnection = null;
            try
            {
                CLS_Log.Log("INICIANDO CONEXION  PARA IMPORTACION");
                connection.Open();

                transacConnection = connection.BeginTransaction(System.Data.IsolationLevel.ReadCommitted);

                Message.Title = "Importando Xmls...";
                string nameBookXml = string.Empty;
                #region Eliminar los xmls que ya se encuetran en el sistema...

                // The temporary table is created, filled, used for the delete and dropped on the
                // same connection and transaction. A #-prefixed table is session-scoped, so these
                // four calls must stay on this connection and in this order.
                if (OverWrite)
                {
                    if (dtUUIDsExistentes != null && dtUUIDsExistentes.Rows.Count > 0)
                    {
                        gMaestraBAL.CreateTableUUIDS_TMP(ref transacConnection);

                        ImportBulkUUID_TMP(dtUUIDsExistentes, connection, transacConnection);

                        gMaestraBAL.ExecDeleteUUIDs(ref transacConnection);

                        gMaestraBAL.DROPTableUUIDS_TMP(ref transacConnection);

                    }
                }
                #endregion

                #region Asignar Ids para setear que books son principales y cuales secundarios para asginarles su num_doc segun corresponda

                CLS_Log.Log("CALCULANDO NUM_DOC");

                // Runs before any copy, because the copied NUM_DOC and link values must already be
                // real folios.
                SetIds(dataSet, ref connection, ref transacConnection);

                #endregion

                #region Importar

                foreach (System.Data.DataTable dt in dataSet.Tables)
                {

                    // ResumeImport only feeds dtResume and has no database destination.
                    if (dt.TableName == "ResumeImport") continue;
                    using (System.Data.SqlClient.SqlBulkCopy ssqlBulk = new System.Data.SqlClient.SqlBulkCopy(connection, System.Data.SqlClient.SqlBulkCopyOptions.Default, transacConnection))
                    {
                        if (dt.Rows.Count > 0)
                        {

                            CLS_Log.Log("IMPORTANDO BOOK : " + dt.TableName);

                            // A table without a matching BookOrigen is skipped, so any new loader
                            // table needs a FieldsImport entry to reach the database.
                            var configBook = _ConfigFields.Find(x => x.BookOrigen == dt.TableName);

                            if (configBook != null)
                            {

                                ssqlBulk.DestinationTableName = configBook.BookDestinoInterno;
                                // Only the mapped columns are copied. When Detalle is null no
                                // mappings are added, and SqlBulkCopy then matches columns by
                                // ordinal position.
                                configBook.Detalle?.ForEach(config => ssqlBulk.ColumnMappings.Add(config.CampoOrigen, config.CampoDestino));
                                ssqlBulk.BulkCopyTimeout = 9999;

                                ssqlBulk.WriteToServer(dt);
                                // For every book whose origin name lacks DET, GetFolio is called
                                // with the number of rows just written, on the same transaction.
                                if (!configBook.BookOrigen.Contains("DET"))
                                {
                                    int counter = _gMaestraDAL.GetFolio(configBook.BookDestino, dt.Rows.Count, ref connection, ref transacConnection);
                                }
                                else if (configBook.BookOrigen == "gComprobanteDET")
                                {
                                    nameBookXml = configBook.BookDestinoInterno;
                                }
                            }
                        }
                    }

                }

                // Reached only after every table was copied, so a lot is either fully stored or
                // not stored at all.
                transacConnection.Commit();

                #endregion

            }
            catch (Exception ex)
            {
                if (transacConnection != null)
                    transacConnection.Rollback();
                throw ex;
            }
            finally
            {
                if (connection != null)
                {
                    connection.Close();
                    connection.Dispose();
                }
            }

            #endregion

            return;
        }

        /// <summary>
        /// Copies every table of the set on a connection and transaction owned by the caller, who
        /// commits or rolls back. Unlike the other overload, it does not skip ResumeImport, and it
        /// passes the row count plus one to GetFolio.
        /// </summary>
        private void ImportBulk(DataSet dataSet, ref System.Data.SqlClient.SqlConnection Connection, ref System.Data.SqlClient.SqlTransaction transacConnection)
        {
            try
            {
                foreach (System.Data.DataTable dt in dataSet.Tables)
                {
                    using (System.Data.SqlClient.SqlBulkCopy ssqlBulk = new System.Data.SqlClient.SqlBulkCopy(Connection, System.Data.SqlClient.SqlBulkCopyOptions.Default, transacConnection))
                    {
                        if (dt.Rows.Count > 0)
                        {
                            var configBook = _ConfigFields.Find(x => x.BookOrigen == dt.TableName);
                            if (configBook != null)
                            {
                                ssqlBulk.DestinationTableName = configBook.BookDestinoInterno;
                                configBook.Detalle?.ForEach(config => ssqlBulk.ColumnMappings.Add(config.CampoOrigen, config.CampoDestino));
                                ssqlBulk.BulkCopyTimeout = 9999;

                                ssqlBulk.WriteToServer(dt);
                                if (!configBook.BookOrigen.Contains("DET"))
                                {
                                    int counter = _gMaestraDAL.GetFolio(configBook.BookDestino, dt.Rows.Count + 1, ref Connection, ref transacConnection);
                                }
                            }
                        }
                    }
                    
                }


                return;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Bulk-copies the UUID table into #UUIDExistentes, which must already exist in this
        /// session. With no column mappings, columns are matched by position, so the column order
        /// of dtUUIDs has to fit the temporary table.
        /// </summary>
        private void ImportBulkUUID_TMP(System.Data.DataTable dtUUIDs, System.Data.SqlClient.SqlConnection Connection, System.Data.SqlClient.SqlTransaction transacConnection)
        {
            try
            {
                using (System.Data.SqlClient.SqlBulkCopy ssqlBulk = new System.Data.SqlClient.SqlBulkCopy(Connection, System.Data.SqlClient.SqlBulkCopyOptions.Default, transacConnection))
                {
                    ssqlBulk.DestinationTableName = "#UUIDExistentes";
                    ssqlBulk.BulkCopyTimeout = 9999;
                    ssqlBulk.WriteToServer(dtUUIDs);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        #region Importar Books adicionales

        /// <summary>
        /// Each row of AditionalBooksMaster names a book table (Book), a temporary table
        /// (TableTemp) and options (Fields, FieldsKey, Overwrite). For each book table with rows,
        /// it opens a separate connection, creates the temporary table, inserts deduplicated rows
        /// and runs SP_BulkInsertToTables. No transaction spans these steps. A failing book adds
        /// its message and a | to the result while later books still run. The result is empty when
        /// everything succeeds or there is nothing to import.
        /// </summary>
        public string ImportBooksAdicionales(System.Data.DataSet _dsAditionals, string ConnectionString)
        {
            string MssgError = string.Empty;

            try
            {
                if (_dsAditionals != null
                    && _dsAditionals.Tables != null
                    && _dsAditionals.Tables.Count > 0
                    && _dsAditionals.Tables["AditionalBooksMaster"] != null)
                {

                    //Guardar información en cada tabla (BOOK)
                    foreach (System.Data.DataRow dr in _dsAditionals.Tables["AditionalBooksMaster"].Rows)
                    {
                        // A master row whose Book has no table in the set makes the indexer return
                        // null here; the resulting exception goes to the outer catch and stops the
                        // remaining books.
                        if (_dsAditionals.Tables[dr["Book"].ToString()].Rows?.Count > 0)
                        {

                            System.Data.SqlClient.SqlConnection connection = new System.Data.SqlClient.SqlConnection(ConnectionString);
                            try
                            {

                                connection.Open();

                                // CreateBookTemp also rewrites this row's Fields with the names it
                                // put in the table, so the @Fields parameter below receives that
                                // list.
                                CreateBookTemp(dr["Book"].ToString(), dr["TableTemp"].ToString(), ref _dsAditionals, ref connection);

                                // InsertTable returns error text, which is empty on success; the
                                // deduplicated table comes from GetDataTempByBookName.
                                string MssgInsertTable = CLS_SATProcess_DAL.InsertTable(GetDataTempByBookName(dr["Book"].ToString(), ref _dsAditionals), dr["TableTemp"].ToString(), ref connection);

                                if (string.IsNullOrEmpty(MssgInsertTable))
                                {
                                    // The procedure reports failure by returning a non-empty first
                                    // cell, which is then raised and recorded for this book.
                                    System.Data.DataTable ResultInsert = new System.Data.DataTable();
                                    using (System.Data.SqlClient.SqlCommand command = new System.Data.SqlClient.SqlCommand("EXEC [dbo].[SP_BulkInsertToTables] @Iniciales, @TableTemp, @Book, @Fields, @FieldsKey, @Overwrite", connection))
                                    {
                                        // A CommandTimeout of 0 lets the procedure run without a
                                        // time limit.
                                        command.CommandTimeout = 0;
                                        command.Parameters.AddWithValue("@Iniciales", Convert.ToString(gUsuario.Iniciales) ?? string.Empty);
                                        command.Parameters.AddWithValue("@TableTemp", dr["TableTemp"].ToString());
                                        command.Parameters.AddWithValue("@Book", dr["Book"].ToString());
                                        command.Parameters.AddWithValue("@Fields", dr["Fields"].ToString());
                                        command.Parameters.AddWithValue("@FieldsKey", dr["FieldsKey"].ToString());
                                        command.Parameters.AddWithValue("@Overwrite", dr["Overwrite"].ToString());
                                        using (System.Data.SqlClient.SqlDataAdapter adapter = new System.Data.SqlClient.SqlDataAdapter(command))
                                        {
                                            adapter.Fill(ResultInsert);
                                        }
                                    }

                                    //Mandar excepción en caso de haberse generado una en la base de datos
                                    if (ResultInsert != null && ResultInsert.Rows.Count > 0 && ResultInsert.Rows[0][0] != DBNull.Value && !String.IsNullOrEmpty(ResultInsert.Rows[0][0].ToString())) throw new Exception(ResultInsert.Rows[0][0].ToString());
                                }
                                else
                                {
                                    throw new Exception(MssgInsertTable);
                                }
                            }
                            catch (Exception ex) { MssgError += string.Format("{0}|", ex.Message); }
                            finally
                            {
                                connection.Close();
                                connection.Dispose();
                            }
                        }
                    }
                    // The set is disposed here, so a caller must not use it after this method
                    // returns.
                    _dsAditionals.Dispose();

                }
                return MssgError;
            }
            catch (Exception ex)
            {
                return MssgError + ex.Message;
            }

        }

        /// <summary>
        /// Builds a CREATE TABLE from the columns of the book's DataTable that are also fields of
        /// the book's template. CLAVE, TEXTO and ARCHIVO map to nvarchar of the field length,
        /// NUMERO to float, FECHA to datetime and SINO to bit. A field of any other type still
        /// enters the Fields list but gets no column. Finally it stores the comma-joined names in
        /// the master row found by BookName.
        /// </summary>
        private void CreateBookTemp(string BookName, string TableNameTemp, ref System.Data.DataSet _dsAditionals, ref System.Data.SqlClient.SqlConnection connection)
        {
            System.Collections.Generic.List<string> ListFields = new System.Collections.Generic.List<string>();
            System.Collections.Generic.List<string> FieldsArray = new System.Collections.Generic.List<string>();
            var Book = new CLS_Book().GetBook(BookName);
            var Template = new CLS_Template(Book.TemplateId);
            if (Template == null) return;
            System.Data.DataColumnCollection Columns = GetColsTableTempByBookName(BookName, ref _dsAditionals);

            foreach (System.Data.DataColumn dc in Columns)
            {
                if (Template.Fields.Contains(dc.ColumnName))
                {
                    LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields field = Template.Fields.GetField(dc.ColumnName, 'E');
                    if (field == null)
                    {
                        continue;
                    }
                    FieldsArray.Add(field.FieldName);
                    switch (field.FieldType.ToUpper())
                    {
                        case "CLAVE":
                        case "TEXTO":
                        case "ARCHIVO":
                            // A TEXTO field of length 50 becomes nvarchar(50); one of length 5000
                            // becomes nvarchar(MAX), because nvarchar(n) allows at most 4000.
                            ListFields.Add(string.Format("{0} nvarchar({1})", field.FieldName, field.Length <= 4000 ? field.Length.ToString() : "MAX"));
                            break;
                        case "NUMERO":
                            ListFields.Add(string.Format("{0} float", field.FieldName));
                            break;
                        case "FECHA":
                            ListFields.Add(string.Format("{0} datetime", field.FieldName));
                            break;
                        case "SINO":
                            ListFields.Add(string.Format("{0} bit", field.FieldName));
                            break;
                        default:
                            continue;
                    }
                }
                else continue;
            }

            // The table is created on this connection under dbo, where InsertTable and
            // SP_BulkInsertToTables receive the same TableTemp name.
            var query = string.Format("CREATE TABLE [dbo].[{0}] ({1});", TableNameTemp, string.Join(",", ListFields));
            SqlHelper.ExecuteNonQuery(query, connection);

            // Rows.Find needs a primary key on AditionalBooksMaster whose values are the book
            // names; without a primary key it throws MissingPrimaryKeyException.
            _dsAditionals.Tables["AditionalBooksMaster"].Rows.Find(BookName).BeginEdit();
            _dsAditionals.Tables["AditionalBooksMaster"].Rows.Find(BookName)["Fields"] = string.Join(",", FieldsArray);
            _dsAditionals.Tables["AditionalBooksMaster"].Rows.Find(BookName).EndEdit();

        }

        /// <summary>
        /// Chooses, for each known book, the key columns that make a row unique; any other name
        /// returns null.
        /// </summary>
        private System.Data.DataTable GetDataTempByBookName(string BookName, ref System.Data.DataSet _dsAditionals)
        {
            System.Data.DataTable dataTable = _dsAditionals.Tables[BookName];
            switch (BookName)
            {
                case "eClient":
                    return GetReadyData(ref dataTable, new string[] { "RFC" });
                case "eSupplier":
                    return GetReadyData(ref dataTable, new string[] { "RFC" });
                case "eEmployee":
                    return GetReadyData(ref dataTable, new string[] { "NumEmpleado" });
                case "eProduct":
                    return GetReadyData(ref dataTable, new string[] { "Clave" });
                case "eProductSupplier":
                    return GetReadyData(ref dataTable, new string[] { "Clave", "RFCProveedor" });
                case "eProductTrabajador":
                    return GetReadyData(ref dataTable, new string[] { "Clave", "CodigoProducto" });
                default:
                    return null;
            }

        }

        /// <summary>
        /// Keeps one row per distinct key. DefaultView.ToTable(true, ...) gives the distinct key
        /// tuples, and for each tuple the first row found by dt.Select is copied. For eClient rows
        /// with RFC A, B, A, the output has two rows. Single quotes are doubled, so AB'C is
        /// filtered as RFC='AB''C', and a DBNull key becomes IS NULL. The ref assignment changes
        /// only the caller's local variable, not the DataSet's table.
        /// </summary>
        private System.Data.DataTable GetReadyData(ref System.Data.DataTable dt, string[] colsName)
        {
            System.Data.DataTable distincted = dt.DefaultView.ToTable(true, colsName);
            System.Data.DataTable output = new System.Data.DataTable();
            foreach (System.Data.DataColumn column in dt.Columns)
                output.Columns.Add(new System.Data.DataColumn(column.ColumnName, column.DataType));
            foreach (System.Data.DataRow row in distincted.Rows)
            {
                System.Collections.Generic.List<string> filters = new System.Collections.Generic.List<string>();
                for (int i = 0; i < colsName.Length; i++)
                    filters.Add(row[i] == DBNull.Value
                        ? string.Format("{0} IS NULL", colsName[i])
                        : string.Format("{0}='{1}'", colsName[i], row[i].ToString().Replace("'", "''")));
                // Each tuple comes from dt itself, so Select always finds at least one row and [0]
                // takes the first row it returns.
                output.ImportRow(dt.Select(string.Join(" AND ", filters))[0]);
            }
            dt = output;
            return dt;
        }

        /// <summary>
        /// Supplies the columns used by CreateBookTemp for the six known books; any other name
        /// returns null.
        /// </summary>
        private System.Data.DataColumnCollection GetColsTableTempByBookName(string BookName, ref System.Data.DataSet _dsAditionals)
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
        #endregion

        #region VARIABLES PARA EL MENSAJE DE LOS LOGS
        /// <summary>
        /// Progress object handed to the loader for each lot; a caller can replace it before
        /// starting an import.
        /// </summary>
        public CLS_ImportMessage Message { get; set; } = new CLS_ImportMessage();
        /// <summary>
        /// Size of each database pull in ImportWeb, and so the largest lot that ImportWeb sends to
        /// StartImport.
        /// </summary>
        private const int MaxFilesByBulk = 300;
        private const int MaxFilesForProcess = 1000;
        /// <summary>
        /// Marker text: when ImportWeb's error message contains it, no status is written for the
        /// session.
        /// </summary>
        private string MssgProcessNew = "ProcesoImportacionNuevo";
        #endregion

        #endregion

        #region "Utiles para resumen de Importacion"

        /// <summary>
        /// Each import run with ActiveResume on gets a new, empty table, which the lots then fill
        /// by Merge.
        /// </summary>
        private void InitResume()
        {
            if (_ActiveResumen)
            {
                dtResume = new DataTable();
            }
        }

        /// <summary>
        /// devuelve la tabla del Resumen de la importacion
        /// </summary>
        /// <returns></returns>
        public DataTable GetResumenImport()
        {
            // Null until a run with ActiveResume on has started, and replaced at the start of
            // every such run.
            return dtResume;
        }

        #endregion
    }
}
