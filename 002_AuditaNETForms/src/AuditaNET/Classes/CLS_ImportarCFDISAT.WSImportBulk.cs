/*
 * Imports a folder of downloaded CFDI XML files into the audit books in batches of up to 2000
 * files. Table schemas, book ids and table names are loaded once into a single CLS_SATProcess_DAL,
 * whose book list and Id* counters are reset at the start of each batch. Each file is then parsed:
 * version 3.3 uses the 3.3 model, any other version except 4.0 uses the 3.2 model, and 4.0 files
 * are only logged. BuildDataSATBooks fills the book tables, and payroll files add receipt rows,
 * cloning master and voucher rows when a file holds several payroll complements. A finally block
 * per file deletes, keeps or moves the file and appends a log row. Each batch is saved with
 * InsertBooksSAT and InsertBitacoraSAT, and after the last batch UtilImport creates catalog
 * entries.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA.BackgroundTask;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;

namespace AuditaNET.Classes
{
    partial class CLS_ImportarCFDISAT
    {
        /// <summary>
        /// Returns string.Empty when the run finishes, or the message of any exception that escapes
        /// the per-file handling, such as one from a schema, book or batch-insert call. Failures
        /// inside one file are caught in the file loop and reported through SetResultToImported and
        /// the log table, so they do not end the run. PathXMLs, WSSolicitudInfo and gUsuario must
        /// be set before the call, since every batch reads them.
        /// </summary>
        private string WS_ImportBulk()
        {
            try
            {
                // The license check sets one flag that guards every step of the order-number
                // addenda book: its schema, its book id and table name, its slot in BooksList and
                // its counter reset. Any new use of that book has to sit behind the same flag, or
                // it meets a null table and unset ids.
                var isMISATIX = LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial.Contains("PACC-AR00-0000-000");
                // These three holders are declared outside the file loop and reassigned per file.
                // The fuel-statement holder is only replaced when the configuration flag is on, so
                // with the flag off every file passes this initial empty instance to
                // BuildDataSATBooks.
                var _addendaNumOrdenInfo = new CLS_AddendaNumOrden_Info();
                var _valesDeDespensaInfo = new CLS_ValesDeDespensa_Info();
                var _estadoDeCuentaCombustibleInfo = new CLS_EstadoDeCuentaCombustibleInfo();

                // Instancia de business y data layer para importar o extraer los registros de los archivos XML.
                MssgGeneral = "Iniciando importación...";
                // One DAL instance lives for the whole run. It carries the book ids and table
                // names set below, the BooksList rebuilt per batch, and the Id* counters that
                // serve both as the next NUM_DOC and as row indexes into each book table.
                var _sATProcess_DAL = new CLS_SATProcess_DAL()
                {
                    IsMISATIX = isMISATIX
                };

                var _gBitacoraInfo = new CLS_BitacoraInfo();
                var _gMaestraInfo = new CLS_gMaestraInfo();

                var _gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                // The BAL and the DAL receive the same license flag, so the schema calls and the
                // DAL agree on whether the addenda book is in play.
                _gMaestraSAT_BAL.SetIsMisatix(isMISATIX);
                var _gMaestraSAT_DAL = new CLS_gMaestraSAT_DAL();

                var _compañiaBAL = new CLS_CompaniaBAL();
                // The company info is handed to every XML reader created in the file loop and to
                // UtilImport, so it is fetched once here.
                var _compañiaInfo = _compañiaBAL.GetCompaniaInfo();


                // Loaded here for the first readers and loaded again at the start of each batch,
                // so later batches see the configuration as it stands when they start.
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                var _agrupacionesBAL = new CLS_AgrupacionesSAT_BAL();
                // The grouping list and the company list below are fetched once and shared by
                // every CLS_IoXML_BAL instance created per file.
                var _agrupacionesList = _agrupacionesBAL.GetAgreupacionesDefault();

                var _comconBAL = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ComConBAL();
                var _comconList = _comconBAL.GetEntityObjects();

                // Obtener la estructura de las tablas a utilizar, tabla de datos y detalle de datos.
                DataTable gMaestraSAT_dt = _gMaestraSAT_BAL.GetTableSchema("gMaestraSat", "1");
                // Each schema call returns a table shaped like one book. The second argument picks
                // the header table ("1") or the detail table ("2"), as the paired calls for
                // gComprobanteSATENC and ValesDeDespensaSAT show. These DataTable objects are
                // created once and handed to AddDTToProcess again on every batch.
                DataTable gComprobanteSAT_dt = _gMaestraSAT_BAL.GetTableSchema("gComprobanteSATENC", "1");
                DataTable gComprobanteSATDET_dt = _gMaestraSAT_BAL.GetTableSchema("gComprobanteSATENC", "2");
                DataTable gImpuestosTraslados_dt = _gMaestraSAT_BAL.GetTableSchema("Aud_ImpuestosTraslados", "1");
                DataTable gImpuestosRetenciones_dt = _gMaestraSAT_BAL.GetTableSchema("Aud_ImpuestosRetenciones", "1");
                DataTable gPagoSAT_dt = _gMaestraSAT_BAL.GetTableSchema("ComplementosPagosPagoSAT", "1");
                DataTable gPagoDoctoSAT_dt = _gMaestraSAT_BAL.GetTableSchema("ComplementosPagosDoctoRelacionadoSAT", "1");
                DataTable gPagoImpuestoSAT_dt = _gMaestraSAT_BAL.GetTableSchema("ComplementosPagosImpuestosSAT", "1");
                DataTable gPagoTrasSAT_dt = _gMaestraSAT_BAL.GetTableSchema("ComplementosPagosTrasladoSAT", "1");
                DataTable gPagoRetSAT_dt = _gMaestraSAT_BAL.GetTableSchema("ComplementosPagosRetencionSAT", "1");
                DataTable gBitacoraSAT_dt = _gMaestraSAT_BAL.GetTableSchema("gBitacoraSAT", "1");
                DataTable gReciboSAT_dt = _gMaestraSAT_BAL.GetTableSchema("gRecibosSAT", "1");

                DataTable gComercioExteriorSAT_dt = _gMaestraSAT_BAL.GetTableSchema("ComercioExteriorSAT", "1");
                DataTable gComercioExteriorMercanciaSAT_dt = _gMaestraSAT_BAL.GetTableSchema("ComercioExteriorMercanciaSAT", "1");
                DataTable gMercanciaDescripcionEspecificaSAT_dt = _gMaestraSAT_BAL.GetTableSchema("MercanciaDescripcionEspecificaSAT", "1");
                DataTable gImpuestoProducto_dt = _gMaestraSAT_BAL.GetTableSchema("Aud_ImpuestoProducto", "1");

                // Stays null when the license flag is off. The only use, at the BooksList step,
                // sits behind the same flag.
                DataTable gAddendaNumOrden_dt = null;
                if (isMISATIX) 
                    gAddendaNumOrden_dt = _gMaestraSAT_BAL.GetTableSchema("AddendaNumOrdenSAT", "1");
                
                // Vouchers of this kind have both a header and a detail table, which both come
                // from the single ValesDeDespensaSAT book.
                DataTable gValesDeDespensaSAT_dt = _gMaestraSAT_BAL.GetTableSchema("ValesDeDespensaSAT", "1");
                DataTable gValesDeDespensaSATDET_dt = _gMaestraSAT_BAL.GetTableSchema("ValesDeDespensaSAT", "2");
                DataTable gEstadoDeCuentaCombustible_dt = _gMaestraSAT_BAL.GetTableSchema("EstadoDeCuentaCombustibleSAT", "1");

                // Obtener la información de la tabla del libro eBook.
                MssgGeneral = "Obteniendo tablas para guardar...";
                // _bookInfo is reused for every lookup, so each block must copy Id and the table
                // names into the DAL before the next GetBook call replaces it. The name passed to
                // GetBook matches the name used for the schema above.
                CLS_Book _book = new CLS_Book();
                CLS_BookInfo _bookInfo = new CLS_BookInfo();

                _bookInfo = _book.GetBook("gMaestraSat");
                // The Cve_* values are the book ids written into CVE_BLOQ of new rows, as the
                // receipt and log rows below show. The table names tell the DAL which tables to
                // fill.
                _sATProcess_DAL.Cve_Maestra = _bookInfo.Id;
                _sATProcess_DAL.MaestraTableName = _bookInfo.HeaderTableName;

                _bookInfo = _book.GetBook("gComprobanteSATENC");
                _sATProcess_DAL.Cve_Comprobante = _bookInfo.Id;
                _sATProcess_DAL.ComprobanteTableName = _bookInfo.HeaderTableName;
                // The voucher book is the only one here whose header and detail table names are
                // both copied, because gComprobanteSATDET rows are built alongside the header
                // rows.
                _sATProcess_DAL.ComprobanteDETTableName = _bookInfo.DetailTableName;

                _bookInfo = _book.GetBook("Aud_ImpuestosTraslados");
                _sATProcess_DAL.Cve_ImpuestoTras = _bookInfo.Id;
                _sATProcess_DAL.ImpuestoTrasTableName = _bookInfo.HeaderTableName;

                _bookInfo = _book.GetBook("Aud_ImpuestosRetenciones");
                _sATProcess_DAL.Cve_ImpuestoRet = _bookInfo.Id;
                _sATProcess_DAL.ImpuestoRetTableName = _bookInfo.HeaderTableName;

                _bookInfo = _book.GetBook("ComplementosPagosPagoSAT");
                _sATProcess_DAL.Cve_Pago = _bookInfo.Id;
                _sATProcess_DAL.PagoTableName = _bookInfo.HeaderTableName;

                _bookInfo = _book.GetBook("ComplementosPagosDoctoRelacionadoSAT");
                _sATProcess_DAL.Cve_PagoDocto = _bookInfo.Id;
                _sATProcess_DAL.PagoDoctoTableName = _bookInfo.HeaderTableName;

                _bookInfo = _book.GetBook("ComplementosPagosImpuestosSAT");
                _sATProcess_DAL.Cve_PagoImpuesto = _bookInfo.Id;
                _sATProcess_DAL.PagoImpuestoTableName = _bookInfo.HeaderTableName;

                _bookInfo = _book.GetBook("ComplementosPagosTrasladoSAT");
                _sATProcess_DAL.Cve_PagoTras = _bookInfo.Id;
                _sATProcess_DAL.PagoTrasTableName = _bookInfo.HeaderTableName;

                _bookInfo = _book.GetBook("ComplementosPagosRetencionSAT");
                _sATProcess_DAL.Cve_PagoRet = _bookInfo.Id;
                _sATProcess_DAL.PagoRetTableName = _bookInfo.HeaderTableName;

                _bookInfo = _book.GetBook("gRecibosSAT");
                _sATProcess_DAL.Cve_Recibo = _bookInfo.Id;
                _sATProcess_DAL.ReciboTableName = _bookInfo.HeaderTableName;

                _bookInfo = _book.GetBook("gBitacoraSAT");
                _sATProcess_DAL.Cve_Bitacora = _bookInfo.Id;
                _sATProcess_DAL.BitacoraTableName = _bookInfo.HeaderTableName;

                _bookInfo = _book.GetBook("ComercioExteriorSAT");
                _sATProcess_DAL.Cve_ComercioExteriorSAT = _bookInfo.Id;
                _sATProcess_DAL.ComercioExteriorSATTableName = _bookInfo.HeaderTableName;

                _bookInfo = _book.GetBook("ComercioExteriorMercanciaSAT");
                _sATProcess_DAL.Cve_ComercioExteriorMercanciaSAT = _bookInfo.Id;
                _sATProcess_DAL.ComercioExteriorMercanciaSATTableName = _bookInfo.HeaderTableName;

                _bookInfo = _book.GetBook("MercanciaDescripcionEspecificaSAT");
                _sATProcess_DAL.Cve_MercanciaDescripcionEspecificaSAT = _bookInfo.Id;
                _sATProcess_DAL.MercanciaDescripcionEspecificaSATTableName = _bookInfo.HeaderTableName;

                _bookInfo = _book.GetBook("Aud_ImpuestoProducto");
                _sATProcess_DAL.Cve_ImpuestoProducto = _bookInfo.Id;
                _sATProcess_DAL.ImpuestoProductoTableName = _bookInfo.HeaderTableName;

                if (isMISATIX)
                {
                    _bookInfo = _book.GetBook("AddendaNumOrdenSAT");
                    _sATProcess_DAL.Cve_numOrden = _bookInfo.Id;
                    _sATProcess_DAL.numOrdenTableName = _bookInfo.HeaderTableName;
                }

                _bookInfo = _book.GetBook("ValesDeDespensaSAT");
                _sATProcess_DAL.Cve_ValesDeDespensa = _bookInfo.Id;
                _sATProcess_DAL.ValesDeDespensaTableName = _bookInfo.HeaderTableName;
                // Header and detail get the same id, because both come from the one
                // ValesDeDespensaSAT book. Only the table name differs.
                _sATProcess_DAL.Cve_ValesDeDespensaDET = _bookInfo.Id;
                _sATProcess_DAL.ValesDeDespensaTableNameDET = _bookInfo.DetailTableName;

                _bookInfo = _book.GetBook("EstadoDeCuentaCombustibleSAT");
                _sATProcess_DAL.Cve_EstadoDeCuentaCombustible = _bookInfo.Id;
                _sATProcess_DAL.EstadoDeCuentaCombustibleTableName = _bookInfo.HeaderTableName;

                //Activa los campos de info de alta automática de catalogos según la configuración de la solicitud.
                AutoImmportClient = WSSolicitudInfo.ImportClients;
                // These fields mirror the request's catalog options. UtilImport below gets the
                // same values, and UtilImport's own flags decide, per file, whether ReadXML runs.
                AutoImmportSupplier = WSSolicitudInfo.ImportSuppliers;
                AutoImmportTrabajador = WSSolicitudInfo.ImportEmployes;
                AutoImmportProduct = WSSolicitudInfo.ImportProducts;

                AutoImportSupplierProduct = WSSolicitudInfo.ImportSuplierProduct;
                AutoImportTrabajadorProduct = WSSolicitudInfo.ImportEmployesProduct;

                // When true, files that were imported or already existed stay in PathXMLs. Files
                // that failed are moved to the error folder either way.
                var keepFiles = WSSolicitudInfo.KeepFiles;

                // UtilImport only gathers catalog data from each file's XML through ReadXML. The
                // clients, suppliers, products and employees are created in a single ImportData
                // call after the last batch.
                UtilImport = new CLS_UtilImport()
                {
                    CallBack = new CLS_BackgroundCallBack(),
                    CompanyInfo = _compañiaInfo,
                    ImportClient = WSSolicitudInfo.ImportClients,
                    ImportProduct = WSSolicitudInfo.ImportProducts,
                    ImportSupplier = WSSolicitudInfo.ImportSuppliers,
                    ImportSupplierProduct = WSSolicitudInfo.ImportSuplierProduct,
                    ImportEmployee = WSSolicitudInfo.ImportEmployes,
                    ImportEmployeeConcept = WSSolicitudInfo.ImportEmployesProduct
                };

                // Abrir el directorio y identificar cuantos archivos hay; se agrupan en bloques de 2000 archivos.
                MssgGeneral = "Cargando información de directorio...";
                // GetFiles with only a pattern does not recurse, so the ERRORES_IMPORTAR subfolder
                // created below is never read back as input.
                DirectoryInfo _dirInfo = new DirectoryInfo(PathXMLs);
                var xmlFiles = _dirInfo.GetFiles("*.xml");
                int CountXMLFiles = xmlFiles.Count();
                var FilesList = new List<List<string>>();
                var fileNames = new List<string>();
                // filesADD counts files inside the current batch and returns to 0 at 2000.
                // filesAdd counts all files and never resets. The names differ only in letter
                // case, so edits must keep the two apart.
                int filesADD = 0;
                int filesAdd = 0;

                // The same listing is used here, so batching matches the earlier count.
                foreach (var _fileInfo in xmlFiles)
                {
                    fileNames.Add(_fileInfo.FullName);
                    filesAdd++;
                    filesADD++;

                    // With 4500 files, the first test closes batches after files 2000 and 4000,
                    // and the second test closes the last 500 when filesAdd reaches 4500. With
                    // exactly 4000 files, both tests hold on the final file and that batch is
                    // closed once. With no files, FilesList stays empty and only ImportData runs.
                    if (filesADD == 2000 || filesAdd == CountXMLFiles)
                    {
                        FilesList.Add(fileNames);
                        // A new list is started rather than the old one being cleared, because
                        // FilesList still holds the closed batch.
                        fileNames = new List<string>();
                        filesADD = 0;
                    }
                }

                // Each file is worth 100 divided by the file count: 400 files give 0.25 per file.
                // With no files the divisor falls back to 1, so the value stays finite.
                ProgressAmount = (100d / (CountXMLFiles > 0 ? CountXMLFiles : 1d));
                ProgressCounterBack = ProgressImport;

                // Llenado del objeto encargado de almacenar los datos en las tablas que le son asignadas.
                List<string> importedCFDIList = new List<string>();
                // importedCFDIList collects the UUIDs whose rows were fully built in the current
                // batch, and it decides whether InsertBooksSAT runs at all. The error list is only
                // appended to in this method. Both lists are recreated for each batch.
                List<string> importedWithErrorCFDIList = new List<string>();

                foreach (var fileList in FilesList)
                {
                    // Runs at the start of every batch, with the same BAL instance, before the
                    // book tables are attached to the DAL.
                    InicializarBooksAdicionales(_gMaestraSAT_BAL);

                    importedCFDIList = new List<string>();
                    importedWithErrorCFDIList = new List<string>();

                    MssgGeneral = "Estableciendo tablas... ";
                    // BooksList is rebuilt per batch. The names given here are the keys used by
                    // every later Find ("gMaestraSat", "gComprobanteSATENC", "gComprobanteSATDET",
                    // "gBitacoraSAT"). If a name here is renamed without its Find, Find returns
                    // null and the next member access throws.
                    _sATProcess_DAL.BooksList = new List<CLS_SATProcess_DAL.SATBooks>();
                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gMaestraSAT_dt, "gMaestraSat"));
                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gComprobanteSAT_dt, "gComprobanteSATENC"));
                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gComprobanteSATDET_dt, "gComprobanteSATDET"));
                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gImpuestosTraslados_dt, "Aud_ImpuestosTraslados"));
                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gImpuestosRetenciones_dt, "Aud_ImpuestosRetenciones"));

                    // Payment books are keyed here without the SAT suffix their GetBook names
                    // carry, so the keys in this list and the eBook names are separate things.
                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gPagoSAT_dt, "ComplementosPagosPago"));
                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gPagoDoctoSAT_dt, "ComplementosPagosDoctoRelacionado"));
                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gPagoImpuestoSAT_dt, "ComplementosPagosImpuestos"));
                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gPagoTrasSAT_dt, "ComplementosPagosTraslado"));
                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gPagoRetSAT_dt, "ComplementosPagosRetencion"));
                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gReciboSAT_dt, "gRecibosSAT"));
                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gBitacoraSAT_dt, "gBitacoraSAT"));

                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gComercioExteriorSAT_dt, "ComercioExteriorSAT"));
                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gComercioExteriorMercanciaSAT_dt, "ComercioExteriorMercanciaSAT"));
                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gMercanciaDescripcionEspecificaSAT_dt, "MercanciaDescripcionEspecificaSAT"));
                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gImpuestoProducto_dt, "Aud_ImpuestoProducto"));

                    if (isMISATIX)
                        _sATProcess_DAL.BooksList.Add(AddDTToProcess(gAddendaNumOrden_dt, "AddendaNumOrdenSAT"));

                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gValesDeDespensaSAT_dt, "ValesDeDespensaSAT"));
                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gValesDeDespensaSATDET_dt, "ValesDeDespensaSATDET"));
                    _sATProcess_DAL.BooksList.Add(AddDTToProcess(gEstadoDeCuentaCombustible_dt, "EstadoDeCuentaCombustibleSAT"));

                    // Counters restart at 0 for each batch. That lets the code treat IdX - 1 as
                    // both the NUM_DOC and the row index of the last row written to book X, which
                    // holds only while each table in BooksList starts the batch empty and rows are
                    // only appended.
                    _sATProcess_DAL.IdMaestra = 0;
                    _sATProcess_DAL.IdComprobante = 0;
                    _sATProcess_DAL.IdImpuestoTras = 0;
                    _sATProcess_DAL.IdImpuestoRet = 0;
                    _sATProcess_DAL.IdPago = 0;
                    _sATProcess_DAL.IdPagoDocto = 0;
                    _sATProcess_DAL.IdPagoImpuesto = 0;
                    _sATProcess_DAL.IdPagoRet = 0;
                    _sATProcess_DAL.IdPagoTras = 0;
                    _sATProcess_DAL.IdRecibo = 0;
                    _sATProcess_DAL.IdBitacora = 0;
                    _sATProcess_DAL.IdComercioExteriorSAT = 0;
                    _sATProcess_DAL.IdComercioExteriorMercanciaSAT = 0;
                    _sATProcess_DAL.IdMercanciaDescripcionEspecificaSAT = 0;
                    _sATProcess_DAL.IdImpuestoProducto = 0;
                    if (isMISATIX)
                        _sATProcess_DAL.IdnumOrden = 0;

                    _sATProcess_DAL.IdValesDeDespensa = 0;
                    _sATProcess_DAL.IdValesDeDespensaDET = 0;
                    _sATProcess_DAL.IdEstadoDeCuentaCombustible = 0;

                    importedCFDIList = new List<string>();
                    importedWithErrorCFDIList = new List<string>();

                    MssgGeneral = "Leyendo los XMLs descargados...";
                    // Reloaded per batch so that EstadoDeCuentaCombustible and the reader settings
                    // reflect the configuration at the time the batch starts.
                    ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                    var versionComprobante = string.Empty;
                    foreach (string _fileName in fileList)
                    {
                        // Stays 0 unless the duplicate lookup finds a stored record. The log row
                        // in finally uses it to mark duplicates apart from other failures.
                        int idMaestra = 0;

                        // This field is not reset here, so it counts across all batches and gives
                        // the running "n de total" figure.
                        ContFilesProcessed++;
                        var messageError = string.Empty;
                        // Cleared only when the file turns out to be missing. The finally block
                        // then skips the error folder and the file moves for this entry.
                        bool checkFileIfStillExist = true;
                        // Cleared so the log row in finally can tell a file that failed before it
                        // was read from one that was read.
                        _gMaestraInfo = null;

                        try
                        {
                            // This first reader only supplies the raw text used to detect the CFDI
                            // version. Non-4.0 files are read again by a second reader below.
                            var _ioxmlBAL = new CLS_IoXML_BAL()
                            {
                                FacturakInfo = _compañiaInfo,
                                GralConfig = ConfGeneralInfo,
                                AgrupacionesList = _agrupacionesList,
                                CompanyList = _comconList
                            };
                            _gMaestraInfo = new CLS_gMaestraInfo();
                            _gMaestraInfo.XML = _ioxmlBAL.ReadTextFile(_fileName, null);

                            versionComprobante = _gMaestraSAT_BAL.GetVersionComprobante(_gMaestraInfo.XML);
                            // Set from the file name before any parsing, so the catch and finally
                            // blocks have a key even if reading fails. For example,
                            // "C:\descargas\ABC.xml" gives "ABC". It is replaced by the parsed
                            // UUID once GetXMLInfo succeeds.
                            UUIDActivo = _fileName.Substring(_fileName.LastIndexOf("\\") + 1, _fileName.LastIndexOf(".") - _fileName.LastIndexOf("\\") - 1);

                            // Version 4.0 files skip this whole block and do not advance the
                            // progress bar. At the end of the try they get the message "Version
                            // CFDI 4.0", which finally treats as an error, so they are moved to
                            // the error folder.
                            if (versionComprobante != "4.0")
                            {
                                UUIDFile = _fileName.Substring(_fileName.LastIndexOf("\\") + 1, _fileName.LastIndexOf(".") - _fileName.LastIndexOf("\\") - 1);
                                UUIDActivo = UUIDFile;
                                // The existence test runs after the text read above. When it
                                // fails, the thrown message is recorded, and the cleared flag
                                // stops finally from touching the file system for this entry.
                                if (!File.Exists(_fileName))
                                {
                                    checkFileIfStillExist = false;
                                    throw new Exception("Por error del SAT, el archivo no se descargó."); //los archivos no se descargaron desde el SAT.
                                }
                                // Shown as, for example, "15 de 400 [ABC]": the running count
                                // across batches, the total number of files, and the upper-cased
                                // file name.
                                MssgByXML = $"{ContFilesProcessed} de {CountXMLFiles} [{UUIDFile.ToUpper()}]";
                                IncrementProgress();
                                // A fresh log info object for each file, passed into GetXMLInfo so
                                // one file's details do not carry into the next.
                                _gBitacoraInfo = new CLS_BitacoraInfo();

                                var _ioxmlBAL32 = new CLS_IoXML_BAL()
                                {
                                    FacturakInfo = _compañiaInfo,
                                    GralConfig = ConfGeneralInfo,
                                    AgrupacionesList = _agrupacionesList,
                                    CompanyList = _comconList
                                };

                                // When IsValid returns false, nothing is built and messageError
                                // stays empty. The finally block then handles the file as it would
                                // a success: it deletes the file unless keepFiles is set and logs
                                // it with an empty message.
                                if (_ioxmlBAL32.IsValid(_fileName))
                                {
                                    _gMaestraInfo = new CLS_gMaestraInfo();
                                    _gMaestraInfo.XML = _ioxmlBAL32.ReadTextFile(_fileName, null);

                                    // The base voucher object is built from the raw master info
                                    // first. The version-specific CreategComprobanteObject call
                                    // then fills it in from the parsed model.
                                    var _gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(null, _gMaestraInfo, 0);
                                    var _cfdComprobante3_3 = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante();
                                    // Both models are created up front because the payroll step
                                    // later reads the 3.3 one or the 3.2 one, depending on the
                                    // version.
                                    var _cfdComprobante = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();

                                    // The version is read again from the second reader's text.
                                    // "3.3" selects the 3.3 model, and any other value falls
                                    // through to the 3.2 model.
                                    var versionComprobanteX = _gMaestraSAT_BAL.GetVersionComprobante(_gMaestraInfo.XML);

                                    if (versionComprobanteX == "3.3")
                                    {
                                        _cfdComprobante3_3 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(_fileName);
                                        // GetXMLInfo3_3 fills the master info, and SetImpuestoISH
                                        // updates it by reference. These calls and the local-tax
                                        // setters all run on the same _ioxmlBAL32 instance whose
                                        // tax, payment and foreign-trade lists are read after the
                                        // duplicate check.
                                        _gMaestraInfo = _ioxmlBAL32.GetXMLInfo3_3(_gMaestraInfo, _cfdComprobante3_3, _gBitacoraInfo);
                                        _ioxmlBAL32.SetRetencionesLocales33(_cfdComprobante3_3);
                                        _ioxmlBAL32.SetImpuestoISH(ref _gMaestraInfo, _cfdComprobante3_3);
                                        _ioxmlBAL32.SetTrasladosLocales33(_cfdComprobante3_3);
                                        _gComprobanteInfo = _ioxmlBAL32.CreategComprobanteObject3_3(_gComprobanteInfo, _cfdComprobante3_3, _fileName);

                                        // From here on the parsed UUID, not the file name, keys
                                        // the result, the duplicate lookup and the error file
                                        // name.
                                        UUIDActivo = _gMaestraInfo.uuid;

                                        if (isMISATIX)
                                        {
                                            // A new addenda object is passed in, so a file without
                                            // numOrden does not leave null for the next file.
                                            _addendaNumOrdenInfo = GetAddendanumOrden(_gMaestraInfo, new CLS_AddendaNumOrden_Info());
                                        }

                                        // Reassigned for every file, so one file's vouchers never
                                        // carry over to the next.
                                        _valesDeDespensaInfo = GetComplementoValesDeDespensa(_gMaestraInfo);

                                        if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                        {
                                            // Only looked up when the configuration enables it. A
                                            // null result sets IsNullEstadoDeCuentaCombustible on
                                            // the shared DAL, and the null value is still what
                                            // gets passed to BuildDataSATBooks.
                                            _estadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(_gMaestraInfo);
                                            if (_estadoDeCuentaCombustibleInfo == null)
                                            {
                                                _sATProcess_DAL.IsNullEstadoDeCuentaCombustible = true;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // Same sequence as the 3.3 branch, but with the 3.2 model,
                                        // the static CLS_IoXMLBAL voucher builder, and no
                                        // local-withholdings call.
                                        _cfdComprobante = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(_fileName);
                                        _gMaestraInfo = _ioxmlBAL32.GetXMLInfo(_gMaestraInfo, _cfdComprobante, _gBitacoraInfo);
                                        _ioxmlBAL32.SetImpuestoISH(ref _gMaestraInfo, _cfdComprobante);
                                        _ioxmlBAL32.SetTrasladosLocales32(_cfdComprobante);
                                        _gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(_gComprobanteInfo, _cfdComprobante, _fileName);

                                        UUIDActivo = _gMaestraInfo.uuid;

                                        if (isMISATIX)
                                        {
                                            _addendaNumOrdenInfo = GetAddendanumOrden(_gMaestraInfo, new CLS_AddendaNumOrden_Info());
                                        }

                                        _valesDeDespensaInfo = GetComplementoValesDeDespensa(_gMaestraInfo);

                                        if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                        {
                                            _estadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(_gMaestraInfo);
                                            if (_estadoDeCuentaCombustibleInfo == null)
                                            {
                                                _sATProcess_DAL.IsNullEstadoDeCuentaCombustible = true;
                                            }
                                        }
                                    }

                                    // Runs before the duplicate check, so a file that turns out to
                                    // be a duplicate has still gone through AddRowToImported when
                                    // finally sets its result.
                                    AddRowToImported(_gMaestraInfo);
                                    // A stored record with this UUID gives a positive id and ends
                                    // the file with the duplicate message. Finally treats that
                                    // message as a non-error for the file: it deletes the source
                                    // unless keepFiles is set and logs the negated id.
                                    idMaestra = _sATProcess_DAL.GetIdMaestra(UUIDActivo);
                                    if (idMaestra > 0)
                                        throw new Exception("El comprobante ya existe");
                                    var impuestosTrasladosList = _ioxmlBAL32.GetImpuestosTrasladados();

                                    var impuestosRetenidosList = _ioxmlBAL32.GetImpuestosRetenidos();
                                    var pagosList = _ioxmlBAL32.GetPagos();
                                    var comercioExteriorList = _ioxmlBAL32.GetComercioExteriorList();

                                    // Without payment complements, the whole voucher is built in
                                    // one call. With payments, one call is made per payment with a
                                    // one-item list, and the tax and foreign-trade lists are
                                    // passed unchanged each time. Any non-empty message aborts the
                                    // file through the catch.
                                    if (pagosList.Count == 0)
                                    {
                                        messageError = _sATProcess_DAL.BuildDataSATBooks(_gMaestraInfo, _gComprobanteInfo, impuestosTrasladosList, impuestosRetenidosList, pagosList, comercioExteriorList, _addendaNumOrdenInfo, _valesDeDespensaInfo, _estadoDeCuentaCombustibleInfo);
                                        if (!string.IsNullOrEmpty(messageError))
                                            throw new Exception(messageError);
                                    }
                                    else
                                    {
                                        var _uuid = _gMaestraInfo.uuid;
                                        for (int _i = 0; _i < pagosList.Count; _i++)
                                        {
                                            var pagosList2 = new List<CLS_PagoSATInfo>();

                                            pagosList2.Add(pagosList[_i]);
                                            // From the second payment on, the UUID gets an index
                                            // suffix, so three payments produce records for uuid,
                                            // uuid-1 and uuid-2. _gMaestraInfo.uuid keeps the last
                                            // suffix after the loop, and the log row stores no XML
                                            // for a UUID longer than the usual 36 characters.
                                            if (_i > 0)
                                            {
                                                _gMaestraInfo.uuid = $"{_uuid}-{_i.ToString()}";
                                                _gComprobanteInfo.UUID = $"{_uuid}-{_i.ToString()}";
                                            }


                                            messageError = _sATProcess_DAL.BuildDataSATBooks(_gMaestraInfo, _gComprobanteInfo, impuestosTrasladosList, impuestosRetenidosList, pagosList2, comercioExteriorList, _addendaNumOrdenInfo, _valesDeDespensaInfo, _estadoDeCuentaCombustibleInfo);
                                            if (!string.IsNullOrEmpty(messageError))
                                                throw new Exception(messageError);
                                        }
                                    }

                                    // Payroll files add receipt rows. When one file holds several
                                    // payroll complements, the master, voucher header and voucher
                                    // detail rows just built are duplicated, so each complement
                                    // gets its own record.
                                    if (_gMaestraInfo.Origen == "Recibos de Nómina")
                                    {
                                        var _reciboSAT_BAL = new CLS_ReciboSAT_BAL();
                                        var _cfdComprobante32 = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();


                                        // The payroll builders take a 3.2 model, so a 3.3 voucher
                                        // is copied field by field into one. The receiver address
                                        // is filled with empty strings, and each concept's
                                        // ClaveUnidad goes into unidad.
                                        if (versionComprobanteX == "3.3")
                                        {
                                            _cfdComprobante32.Complemento = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteComplemento();
                                            _cfdComprobante32.Complemento.Any = _cfdComprobante3_3.Complemento.Any;

                                            _cfdComprobante32.Emisor = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteEmisor();
                                            _cfdComprobante32.Emisor.rfc = _cfdComprobante3_3.Emisor.Rfc;
                                            _cfdComprobante32.Emisor.nombre = _cfdComprobante3_3.Emisor.Nombre;

                                            _cfdComprobante32.Receptor = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteReceptor();
                                            _cfdComprobante32.Receptor.rfc = _cfdComprobante3_3.Receptor.Rfc;
                                            _cfdComprobante32.Receptor.nombre = _cfdComprobante3_3.Receptor.Nombre;
                                            _cfdComprobante32.Receptor.Domicilio = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.t_Ubicacion();
                                            _cfdComprobante32.Receptor.Domicilio.calle = "";
                                            _cfdComprobante32.Receptor.Domicilio.noExterior = "";
                                            _cfdComprobante32.Receptor.Domicilio.noInterior = "";
                                            _cfdComprobante32.Receptor.Domicilio.referencia = "";
                                            _cfdComprobante32.Receptor.Domicilio.colonia = "";
                                            _cfdComprobante32.Receptor.Domicilio.localidad = "";
                                            _cfdComprobante32.Receptor.Domicilio.municipio = "";
                                            _cfdComprobante32.Receptor.Domicilio.estado = "";
                                            _cfdComprobante32.Receptor.Domicilio.pais = "";
                                            _cfdComprobante32.Receptor.Domicilio.codigoPostal = "";

                                            _cfdComprobante32.serie = _cfdComprobante3_3.Serie;
                                            _cfdComprobante32.folio = _cfdComprobante3_3.Folio;
                                            _cfdComprobante32.Moneda = _cfdComprobante3_3.Moneda;
                                            _cfdComprobante32.TipoCambio = _cfdComprobante3_3.TipoCambio.ToString();
                                            _cfdComprobante32.metodoDePago = _cfdComprobante3_3.MetodoPago;
                                            _cfdComprobante32.condicionesDePago = _cfdComprobante3_3.CondicionesDePago;
                                            _cfdComprobante32.formaDePago = _cfdComprobante3_3.FormaPago;
                                            _cfdComprobante32.subTotal = _cfdComprobante3_3.SubTotal;
                                            _cfdComprobante32.total = _cfdComprobante3_3.Total;

                                            _cfdComprobante32.Conceptos = new List<LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto>();

                                            foreach (var ioNomina in _cfdComprobante3_3.Conceptos)
                                            {
                                                var _comprobanteConcepto = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto();

                                                _comprobanteConcepto.cantidad = ioNomina.Cantidad;
                                                _comprobanteConcepto.descripcion = ioNomina.Descripcion;
                                                _comprobanteConcepto.importe = ioNomina.Importe;
                                                _comprobanteConcepto.noIdentificacion = ioNomina.NoIdentificacion;
                                                _comprobanteConcepto.unidad = ioNomina.ClaveUnidad;
                                                _comprobanteConcepto.valorUnitario = ioNomina.ValorUnitario;
                                                _cfdComprobante32.Conceptos.Add(_comprobanteConcepto);
                                            }

                                            // Reading Conceptos[0] requires at least one concept.
                                            // An empty list throws here, and the file is reported
                                            // through the catch.
                                            _cfdComprobante32.Conceptos[0].descripcion = _cfdComprobante3_3.Conceptos[0].Descripcion;
                                        }
                                        else
                                        {
                                            // A 3.2 voucher is used directly, because it already
                                            // has the shape the payroll builders take.
                                            _cfdComprobante32 = _cfdComprobante;
                                        }

                                        var nominaSATBooksList = new List<CLS_BookDataset>();
                                        var versionNomina = "";

                                        // The payroll version is read through DataSet inference:
                                        // the Nomina element becomes a table and its Version
                                        // attribute becomes a column. "1.2" selects the 1.2
                                        // builder and any other value selects the 1.1 builder. A
                                        // missing table, row or column leaves the list empty, and
                                        // no receipts are added.
                                        var dataSetNomina = new DataSet();
                                        dataSetNomina.ReadXml(_fileName);
                                        if (dataSetNomina != null && dataSetNomina.Tables.Contains("Nomina"))
                                        {
                                            if (dataSetNomina.Tables["Nomina"].Rows.Count > 0)
                                            {
                                                if (dataSetNomina.Tables["Nomina"].Columns.Contains("Version"))
                                                {
                                                    if (dataSetNomina.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                                    {
                                                        versionNomina = "1.2";
                                                        nominaSATBooksList = _reciboSAT_BAL.GetNomina12BookDataSet_List(_fileName, _cfdComprobante32, _gMaestraInfo.uuid);
                                                    }
                                                    else
                                                    {
                                                        versionNomina = "1.1";
                                                        nominaSATBooksList = _reciboSAT_BAL.GetNominaBookDataSet_List(_fileName, _cfdComprobante32, _gMaestraInfo.uuid);
                                                    }
                                                }
                                            }
                                        }

                                        // Each item is one payroll complement. _i counts them, so
                                        // 0 is the complement whose rows BuildDataSATBooks already
                                        // wrote, and later values get cloned rows.
                                        if (nominaSATBooksList.Count > 0)
                                        {
                                            var _i = 0;
                                            foreach (var nominaItem in nominaSATBooksList)
                                            {

                                                // Values come from the first header row of each
                                                // book. For later complements, the hyphen-free UUID
                                                // inside the key gets the index appended, so a key
                                                // containing ABCD becomes one containing ABCD1 for
                                                // the second complement.
                                                var ClaveNominaSAT = nominaItem.HeaderTable.Rows[0]["ClaveNominaSAT"] != DBNull.Value ? nominaItem.HeaderTable.Rows[0]["ClaveNominaSAT"].ToString() : string.Empty;
                                                if (_i > 0)
                                                    ClaveNominaSAT = ClaveNominaSAT.Replace(_gMaestraInfo.uuid.Replace("-", ""), $"{_gMaestraInfo.uuid.Replace("-", "")}{_i.ToString()}");

                                                // Dates are stored as text in the same "yyyy-MM-dd
                                                // H:mm:ss" form used for every date column here,
                                                // with no leading zero on the hour.
                                                var FechaPagoSAT = nominaItem.HeaderTable.Rows[0]["FechaPagoSAT"] != DBNull.Value ? Convert.ToDateTime(nominaItem.HeaderTable.Rows[0]["FechaPagoSAT"]).ToString("yyyy-MM-dd H:mm:ss") : string.Empty;
                                                var PeriodicidadPagoSAT = nominaItem.HeaderTable.Rows[0]["PeriodicidadPagoSAT"] != DBNull.Value ? nominaItem.HeaderTable.Rows[0]["PeriodicidadPagoSAT"].ToString() : string.Empty;
                                                var Total = nominaItem.HeaderTable.Rows[0]["TotalSAT"] != DBNull.Value ? Convert.ToDouble(nominaItem.HeaderTable.Rows[0]["TotalSAT"].ToString()) : 0;
                                                var Subtotal = nominaItem.HeaderTable.Rows[0]["SubtotalSAT"] != DBNull.Value ? Convert.ToDouble(nominaItem.HeaderTable.Rows[0]["SubtotalSAT"].ToString()) : 0;
                                                // A missing total or subtotal counts as 0. A
                                                // subtotal of 1000 with a total of 850 gives a
                                                // discount of 150.
                                                var Descuento = Subtotal - Total;

                                                foreach (DataRow item in nominaItem.HeaderTable.Rows)
                                                {

                                                    // Each header row becomes one gRecibosSAT row,
                                                    // numbered by IdRecibo, and the counter advances
                                                    // after every row.
                                                    DataRow _gReciboSAT_dr = gReciboSAT_dt.NewRow();

                                                    _gReciboSAT_dr["NUM_DOC"] = _sATProcess_DAL.IdRecibo;
                                                    _gReciboSAT_dr["CVE_BLOQ"] = _sATProcess_DAL.Cve_Recibo;
                                                    _gReciboSAT_dr["ComprobanteBookIdSAT"] = _sATProcess_DAL.Cve_Comprobante;
                                                    _gReciboSAT_dr["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");

                                                    _gReciboSAT_dr["USUARIO"] = gUsuario.Iniciales;
                                                    _gReciboSAT_dr["NUMDOCPADRE"] = 0;
                                                    _gReciboSAT_dr["BLQPADRE"] = 0;
                                                    _gReciboSAT_dr["CONT_ENC"] = 1;

                                                    _gReciboSAT_dr["ClaveNominaSAT"] = ClaveNominaSAT;
                                                    // For the first complement, the voucher row was
                                                    // already written, so its index is IdComprobante -
                                                    // 1. For later ones, the cloned voucher is added at
                                                    // index IdComprobante, before the counter advances.
                                                    // With IdComprobante at 5, the first complement's
                                                    // receipts point to 4 and the second's to 5.
                                                    _gReciboSAT_dr["ComprobanteIdSAT"] = _sATProcess_DAL.IdComprobante - (_i == 0 ? 1 : 0);
                                                    // Each optional column is copied when the book's
                                                    // table has it and left DBNull otherwise, so books
                                                    // from either payroll builder fit the same receipt
                                                    // table.
                                                    _gReciboSAT_dr["TipoNominaSAT"] = item.Table.Columns.Contains("TipoNominaSAT") ? item["TipoNominaSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["EmisorCurpSAT"] = item.Table.Columns.Contains("EmisorCurpSAT") ? item["EmisorCurpSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["SindicalizadoSAT"] = item.Table.Columns.Contains("SindicalizadoSAT") ? item["SindicalizadoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["ClaveEntFedSAT"] = item.Table.Columns.Contains("ClaveEntFedSAT") ? item["ClaveEntFedSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["SubRFCLaboraSAT"] = item.Table.Columns.Contains("SubRFCLaboraSAT") ? item["SubRFCLaboraSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["TipoOtroPagoSAT"] = item.Table.Columns.Contains("TipoOtroPagoSAT") ? item["TipoOtroPagoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["OtroPagoClaveSAT"] = item.Table.Columns.Contains("OtroPagoClaveSAT") ? item["OtroPagoClaveSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["VersionSAT"] = item.Table.Columns.Contains("VersionSAT") ? item["VersionSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["Series_FoliosSAT"] = item.Table.Columns.Contains("Series_FoliosSAT") ? item["Series_FoliosSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["ConceptoPagoSAT"] = item.Table.Columns.Contains("ConceptoPagoSAT") ? item["ConceptoPagoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["FormaPagoSAT"] = item.Table.Columns.Contains("FormaPagoSAT") ? item["FormaPagoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["CondicionesDePagoSAT"] = item.Table.Columns.Contains("CondicionesDePagoSAT") ? item["CondicionesDePagoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["MetodoPagoSAT"] = item.Table.Columns.Contains("MetodoPagoSAT") ? item["MetodoPagoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["ErrorMessageSAT"] = item.Table.Columns.Contains("ErrorMessageSAT") ? item["ErrorMessageSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["NoInteriorSAT"] = item.Table.Columns.Contains("NoInteriorSAT") ? item["NoInteriorSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["IdOperationSAT"] = item.Table.Columns.Contains("IdOperationSAT") ? item["IdOperationSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["FolioSAT"] = item.Table.Columns.Contains("FolioSAT") ? item["FolioSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["TipoRegimenSAT"] = item.Table.Columns.Contains("TipoRegimenSAT") ? item["TipoRegimenSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["TipoPercepcion_DeduccionSAT"] = item.Table.Columns.Contains("TipoPercepcion_DeduccionSAT") ? item["TipoPercepcion_DeduccionSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["TipoMovimientoSAT"] = item.Table.Columns.Contains("TipoMovimientoSAT") ? item["TipoMovimientoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["TipoJornadaSAT"] = item.Table.Columns.Contains("TipoJornadaSAT") ? item["TipoJornadaSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["TipoHorasExtraSAT"] = item.Table.Columns.Contains("TipoHorasExtraSAT") ? item["TipoHorasExtraSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["TipoContratoSAT"] = item.Table.Columns.Contains("TipoContratoSAT") ? item["TipoContratoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["SucursalSAT"] = item.Table.Columns.Contains("SucursalSAT") ? item["SucursalSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["SerieSAT"] = item.Table.Columns.Contains("SerieSAT") ? item["SerieSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["RiesgoPuestoSAT"] = item.Table.Columns.Contains("RiesgoPuestoSAT") ? item["RiesgoPuestoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["RFCSAT"] = item.Table.Columns.Contains("RFCSAT") ? item["RFCSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["RegistroPatronalSAT"] = item.Table.Columns.Contains("RegistroPatronalSAT") ? item["RegistroPatronalSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["RfcPatronOrigenSAT"] = item.Table.Columns.Contains("RfcPatronOrigenSAT") ? item["RfcPatronOrigenSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["ReferenciaSAT"] = item.Table.Columns.Contains("ReferenciaSAT") ? item["ReferenciaSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["RazonSocialSAT"] = item.Table.Columns.Contains("RazonSocialSAT") ? item["RazonSocialSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["PuestoSAT"] = item.Table.Columns.Contains("PuestoSAT") ? item["PuestoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["PeriodicidadPagoSAT"] = item.Table.Columns.Contains("PeriodicidadPagoSAT") ? item["PeriodicidadPagoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["PaisSAT"] = item.Table.Columns.Contains("PaisSAT") ? item["PaisSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["NumSeguridadSocialSAT"] = item.Table.Columns.Contains("NumSeguridadSocialSAT") ? item["NumSeguridadSocialSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["NumEmpleadoSAT"] = item.Table.Columns.Contains("NumEmpleadoSAT") ? item["NumEmpleadoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["NoExteriorSAT"] = item.Table.Columns.Contains("NoExteriorSAT") ? item["NoExteriorSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["NoControlSAT"] = item.Table.Columns.Contains("NoControlSAT") ? item["NoControlSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["MunicipioSAT"] = item.Table.Columns.Contains("MunicipioSAT") ? item["MunicipioSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["MonedaSAT"] = item.Table.Columns.Contains("MonedaSAT") ? item["MonedaSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["LocalidadSAT"] = item.Table.Columns.Contains("LocalidadSAT") ? item["LocalidadSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["EstadoSAT"] = item.Table.Columns.Contains("EstadoSAT") ? item["EstadoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["EmailSAT"] = item.Table.Columns.Contains("EmailSAT") ? item["EmailSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["DepartamentoSAT"] = item.Table.Columns.Contains("DepartamentoSAT") ? item["DepartamentoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["CURPSAT"] = item.Table.Columns.Contains("CURPSAT") ? item["CURPSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["ConceptoSAT"] = item.Table.Columns.Contains("ConceptoSAT") ? item["ConceptoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["ColoniaSAT"] = item.Table.Columns.Contains("ColoniaSAT") ? item["ColoniaSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["CodigoPostalSAT"] = item.Table.Columns.Contains("CodigoPostalSAT") ? item["CodigoPostalSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["ClaveSAT"] = item.Table.Columns.Contains("ClaveSAT") ? item["ClaveSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["CLABESAT"] = item.Table.Columns.Contains("CLABESAT") ? item["CLABESAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["CalleSAT"] = item.Table.Columns.Contains("CalleSAT") ? item["CalleSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["BancoSAT"] = item.Table.Columns.Contains("BancoSAT") ? item["BancoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["CuentaBancariaSAT"] = item.Table.Columns.Contains("CuentaBancariaSAT") ? item["CuentaBancariaSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["AntiguedadSAT"] = item.Table.Columns.Contains("AntiguedadSAT") ? item["AntiguedadSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["OrigenRecursoSAT"] = item.Table.Columns.Contains("OrigenRecursoSAT") ? item["OrigenRecursoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["OtroPagoConceptoSAT"] = item.Table.Columns.Contains("OtroPagoConceptoSAT") ? item["OtroPagoConceptoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["FechaPagoSAT"] = item.Table.Columns.Contains("FechaPagoSAT") ? item["FechaPagoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["FechaInicioRelLaboralSAT"] = item.Table.Columns.Contains("FechaInicioRelLaboralSAT") ? item["FechaInicioRelLaboralSAT"] : DBNull.Value;
                                                    // Only this date column is reformatted to the text
                                                    // form. The other date columns are copied as the
                                                    // builder produced them.
                                                    if (_gReciboSAT_dr["FechaInicioRelLaboralSAT"] != DBNull.Value)
                                                        _gReciboSAT_dr["FechaInicioRelLaboralSAT"] = Convert.ToDateTime(item["FechaInicioRelLaboralSAT"]).ToString("yyyy-MM-dd H:mm:ss");
                                                    _gReciboSAT_dr["FechaInicialPagoSAT"] = item.Table.Columns.Contains("FechaInicialPagoSAT") ? item["FechaInicialPagoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["FechaFinalPagoSAT"] = item.Table.Columns.Contains("FechaFinalPagoSAT") ? item["FechaFinalPagoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["IsInGuardataSAT"] = item.Table.Columns.Contains("IsInGuardataSAT") ? item["IsInGuardataSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["IsCanceledSAT"] = item.Table.Columns.Contains("IsCanceledSAT") ? item["IsCanceledSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["IdBitacoraSAT"] = item.Table.Columns.Contains("IdBitacoraSAT") ? item["IdBitacoraSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["ProcesadoSAT"] = item.Table.Columns.Contains("ProcesadoSAT") ? item["ProcesadoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["TotalSAT"] = item.Table.Columns.Contains("TotalSAT") ? item["TotalSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["TipoIncapacidadSAT"] = item.Table.Columns.Contains("TipoIncapacidadSAT") ? item["TipoIncapacidadSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["TipodeCambioSAT"] = item.Table.Columns.Contains("TipodeCambioSAT") ? item["TipodeCambioSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["SubtotalSAT"] = item.Table.Columns.Contains("SubtotalSAT") ? item["SubtotalSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["SalarioDiarioIntegradoSAT"] = item.Table.Columns.Contains("SalarioDiarioIntegradoSAT") ? item["SalarioDiarioIntegradoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["SalarioBaseCotAporSAT"] = item.Table.Columns.Contains("SalarioBaseCotAporSAT") ? item["SalarioBaseCotAporSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["NumDiasPagadosSAT"] = item.Table.Columns.Contains("NumDiasPagadosSAT") ? item["NumDiasPagadosSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["IVAImporteSAT"] = item.Table.Columns.Contains("IVAImporteSAT") ? item["IVAImporteSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["ImportePagadoHorasExtraSAT"] = item.Table.Columns.Contains("ImportePagadoHorasExtraSAT") ? item["ImportePagadoHorasExtraSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["ImporteGravadoSAT"] = item.Table.Columns.Contains("ImporteGravadoSAT") ? item["ImporteGravadoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["ImporteExentoSAT"] = item.Table.Columns.Contains("ImporteExentoSAT") ? item["ImporteExentoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["HorasExtraSAT"] = item.Table.Columns.Contains("HorasExtraSAT") ? item["HorasExtraSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["DiasIncapacidadSAT"] = item.Table.Columns.Contains("DiasIncapacidadSAT") ? item["DiasIncapacidadSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["DiasHorasExtraSAT"] = item.Table.Columns.Contains("DiasHorasExtraSAT") ? item["DiasHorasExtraSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["DescuentoIncapacidadSAT"] = item.Table.Columns.Contains("DescuentoIncapacidadSAT") ? item["DescuentoIncapacidadSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["MontoRecursoPropioSAT"] = item.Table.Columns.Contains("MontoRecursoPropioSAT") ? item["MontoRecursoPropioSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["SubPorcentajeTiempoSAT"] = item.Table.Columns.Contains("SubPorcentajeTiempoSAT") ? item["SubPorcentajeTiempoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["AccionValorMercadoSAT"] = item.Table.Columns.Contains("AccionValorMercadoSAT") ? item["AccionValorMercadoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["AccionPrecioAlOtorgarseSAT"] = item.Table.Columns.Contains("AccionPrecioAlOtorgarseSAT") ? item["AccionPrecioAlOtorgarseSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["JubTotalPagadoSAT"] = item.Table.Columns.Contains("JubTotalPagadoSAT") ? item["JubTotalPagadoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["JubTotalParcialidadSAT"] = item.Table.Columns.Contains("JubTotalParcialidadSAT") ? item["JubTotalParcialidadSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["JubMontoDiarioSAT"] = item.Table.Columns.Contains("JubMontoDiarioSAT") ? item["JubMontoDiarioSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["JubIngresoAcumulableSAT"] = item.Table.Columns.Contains("JubIngresoAcumulableSAT") ? item["JubIngresoAcumulableSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["JubIngresoNoAcumulableSAT"] = item.Table.Columns.Contains("JubIngresoNoAcumulableSAT") ? item["JubIngresoNoAcumulableSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["SepTotalPagadoSAT"] = item.Table.Columns.Contains("SepTotalPagadoSAT") ? item["SepTotalPagadoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["SepNumAniosServicioSAT"] = item.Table.Columns.Contains("SepNumAniosServicioSAT") ? item["SepNumAniosServicioSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["SepUltimoSueldoMensOrdSAT"] = item.Table.Columns.Contains("SepUltimoSueldoMensOrdSAT") ? item["SepUltimoSueldoMensOrdSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["SepIngresoAcumulableSAT"] = item.Table.Columns.Contains("SepIngresoAcumulableSAT") ? item["SepIngresoAcumulableSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["SepIngresoNoAcumulableSAT"] = item.Table.Columns.Contains("SepIngresoNoAcumulableSAT") ? item["SepIngresoNoAcumulableSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["OtroPagoImporteSAT"] = item.Table.Columns.Contains("OtroPagoImporteSAT") ? item["OtroPagoImporteSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["OtroPagoSubsidioCausadoSAT"] = item.Table.Columns.Contains("OtroPagoSubsidioCausadoSAT") ? item["OtroPagoSubsidioCausadoSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["CompensacionSaldoAFavorSAT"] = item.Table.Columns.Contains("CompensacionSaldoAFavorSAT") ? item["CompensacionSaldoAFavorSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["CompensacionAnioSAT"] = item.Table.Columns.Contains("CompensacionAnioSAT") ? item["CompensacionAnioSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["CompensacionRemanenteSalFavSAT"] = item.Table.Columns.Contains("CompensacionRemanenteSalFavSAT") ? item["CompensacionRemanenteSalFavSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["DeduccionImporteSAT"] = item.Table.Columns.Contains("DeduccionImporteSAT") ? item["DeduccionImporteSAT"] : DBNull.Value;
                                                    _gReciboSAT_dr["ImporteMonetarioSAT"] = item.Table.Columns.Contains("ImporteMonetarioSAT") ? item["ImporteMonetarioSAT"] : DBNull.Value;

                                                    gReciboSAT_dt.Rows.Add(_gReciboSAT_dr);
                                                    _sATProcess_DAL.IdRecibo++;
                                                }

                                                // For the second and later complements, a new master
                                                // row is built from the master table and the index
                                                // of the last master row, then added. IdMaestra
                                                // advances, so IdMaestra - 1 now points at the copy.
                                                if (_i > 0)
                                                {
                                                    _sATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows.Add(AddGenericRow(_sATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent, _sATProcess_DAL.IdMaestra - 1));

                                                    _sATProcess_DAL.IdMaestra++;

                                                    // The voucher header copy is added while
                                                    // IdComprobante still equals the row count, so it
                                                    // lands at index IdComprobante.
                                                    _sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows.Add(AddGenericRow(_sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent, _sATProcess_DAL.IdComprobante - 1));


                                                    // Detail rows of the last voucher (NUM_DOC =
                                                    // IdComprobante - 1) are copied column by column and
                                                    // renumbered to IdComprobante, the header just
                                                    // added. Select returns a fixed array, so copies
                                                    // added inside this loop are not visited again.
                                                    foreach (DataRow item in _sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Select($"NUM_DOC={_sATProcess_DAL.IdComprobante - 1}"))
                                                    {
                                                        DataRow gComprobanteSATDET_dr = _sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.NewRow();

                                                        foreach (DataColumn item2 in _sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Columns)
                                                        {
                                                            gComprobanteSATDET_dr[item2.ColumnName] = item[item2.ColumnName];
                                                        }

                                                        _sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Add(gComprobanteSATDET_dr);
                                                        _sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[_sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].BeginEdit();
                                                        _sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[_sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1]["NUM_DOC"] = _sATProcess_DAL.IdComprobante;
                                                        _sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[_sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].EndEdit();
                                                    }


                                                    _sATProcess_DAL.IdComprobante++;

                                                    // After the increment, IdComprobante - 1 is the
                                                    // cloned header. It is linked to the cloned master
                                                    // row and given the suffixed UUID, for example
                                                    // uuid-1 for the second complement.
                                                    _sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[_sATProcess_DAL.IdComprobante - 1].BeginEdit();
                                                    _sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[_sATProcess_DAL.IdComprobante - 1]["IdgMaestraSAT"] = _sATProcess_DAL.IdMaestra - 1;
                                                    _sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[_sATProcess_DAL.IdComprobante - 1]["UUIDSAT"] = $"{_gMaestraInfo.uuid}-{_i.ToString()}";
                                                    _sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[_sATProcess_DAL.IdComprobante - 1].EndEdit();
                                                }


                                                // The current master row is updated with this
                                                // complement's payroll fields and totals. For the
                                                // first complement that is the original row; for
                                                // later ones it is the copy.
                                                _sATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[_sATProcess_DAL.IdMaestra - 1].BeginEdit();
                                                _sATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[_sATProcess_DAL.IdMaestra - 1]["ClaveNominaSAT"] = ClaveNominaSAT;
                                                // The payroll type comes from the first concept's
                                                // description, the same value set from the 3.3 model
                                                // above.
                                                _sATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[_sATProcess_DAL.IdMaestra - 1]["TipoNominaSAT"] = _cfdComprobante32.Conceptos[0].descripcion;
                                                _sATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[_sATProcess_DAL.IdMaestra - 1]["FechaPagoSAT"] = FechaPagoSAT;
                                                _sATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[_sATProcess_DAL.IdMaestra - 1]["PeriodicidadPagoSAT"] = PeriodicidadPagoSAT;

                                                if (_i > 0)
                                                {
                                                    _sATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[_sATProcess_DAL.IdMaestra - 1]["UUIDSAT"] = $"{_gMaestraInfo.uuid}-{_i.ToString()}";
                                                }

                                                _sATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[_sATProcess_DAL.IdMaestra - 1]["TotalSAT"] = Total;
                                                _sATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[_sATProcess_DAL.IdMaestra - 1]["SubtotalSAT"] = Subtotal;
                                                _sATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[_sATProcess_DAL.IdMaestra - 1]["DescuentoSAT"] = Descuento;
                                                _sATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[_sATProcess_DAL.IdMaestra - 1].EndEdit();

                                                // The matching voucher header gets the same total,
                                                // subtotal and discount as the master row, so both
                                                // books agree for each complement.
                                                _sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[_sATProcess_DAL.IdComprobante - 1].BeginEdit();

                                                _sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[_sATProcess_DAL.IdComprobante - 1]["TotalSAT"] = Total;
                                                _sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[_sATProcess_DAL.IdComprobante - 1]["SubtotalSAT"] = Subtotal;
                                                _sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[_sATProcess_DAL.IdComprobante - 1]["DescuentoSAT"] = Descuento;

                                                _sATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[_sATProcess_DAL.IdComprobante - 1].EndEdit();


                                                // Advanced only after both rows are updated, because
                                                // every index above uses the current value.
                                                _i++;
                                            }
                                        }
                                    }



                                    // Catalog data is only gathered when at least one import
                                    // option is on and the text was read. Creation waits for
                                    // ImportData after all batches.
                                    if (!string.IsNullOrEmpty(_gMaestraInfo.XML))
                                    {
                                        if (UtilImport.ImportClient || UtilImport.ImportProduct || UtilImport.ImportSupplier
                                           || UtilImport.ImportSupplierProduct || UtilImport.ImportEmployee || UtilImport.ImportEmployeeConcept)
                                        {
                                            UtilImport.ReadXML(_gMaestraInfo.XML, 0);
                                        }
                                    }

                                    // Reached only when every build step succeeded without a
                                    // message. Only these UUIDs decide whether the batch is
                                    // inserted and later get "OK".
                                    importedCFDIList.Add(UUIDActivo);
                                }
                            }

                            // 4.0 files get a message here, so finally moves them to the error
                            // folder and logs them under the name taken from the file.
                            if (versionComprobante == "4.0")
                            {
                                messageError = $"Version CFDI 4.0";
                                _gMaestraInfo.uuid = UUIDActivo;
                            }
                        }
                        catch (Exception ex)
                        {
                            // Any failure in the file, including a build message raised as an
                            // exception, is kept as text for finally. Processing then moves on to
                            // the next file.
                            messageError = ex.Message;
                            importedWithErrorCFDIList.Add(UUIDActivo);
                        }
                        finally
                        {
                            // Runs for every file, whether it succeeded or failed, so each one
                            // gets a result and exactly one log row.
                            if (checkFileIfStillExist)
                            {
                                // Failed files go to an ERRORES_IMPORTAR folder inside PathXMLs,
                                // named by the current key, for example ERRORES_IMPORTAR\ABC.xml.
                                var errorPath = $"{PathXMLs}\\ERRORES_IMPORTAR\\";
                                if (!Directory.Exists(errorPath))
                                {
                                    Directory.CreateDirectory(errorPath);
                                }
                                var filePathError = Path.Combine(errorPath, $"{UUIDActivo}.xml");

                                // An older copy with the same name is removed first, because
                                // File.Move throws when the destination already exists.
                                if (File.Exists(filePathError))
                                {
                                    File.Delete(filePathError);
                                }

                                // Success and duplicates count alike here: the source file is
                                // deleted unless the request asks to keep files.
                                if (string.IsNullOrEmpty(messageError) || messageError == "El comprobante ya existe")
                                {
                                    if (!keepFiles)
                                    {
                                        if (File.Exists(_fileName))
                                        {
                                            File.Delete(_fileName);
                                        }
                                    }
                                }
                                else
                                {
                                    // Any other message moves the file into the error folder, out
                                    // of PathXMLs, so a later run does not pick it up again.
                                    if (File.Exists(_fileName))
                                    {
                                       File.Move(_fileName, $"{filePathError}");
                                    }
                                }

                                // The error path is appended to the message for real failures
                                // only. The duplicate message stays exact, because the comparison
                                // below depends on it.
                                if (!string.IsNullOrEmpty(messageError) && messageError != "El comprobante ya existe")
                                {
                                    messageError = $"{messageError} [{filePathError}]";
                                }

                                // Successful files get no result yet. Their "OK" or failure is set
                                // only after the batch insert.
                                if (!string.IsNullOrEmpty(messageError))
                                {
                                    SetResultToImported(UUIDActivo, messageError, messageError == "El comprobante ya existe");
                                }
                            }
                            else
                            {
                                // A missing file is reported as a failure with the thrown message,
                                // and no error-folder path is added.
                                SetResultToImported(UUIDActivo, messageError, false);
                            }

                            // ContenidoXML Reporte de eventos que ocurran durante el proceso de importación de los archivos.
                            DataRow _gBitacoraSAT_dr = _sATProcess_DAL.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent.NewRow();
                            // Log rows are numbered by IdBitacora, which advances once per file,
                            // after the row is added.
                            _gBitacoraSAT_dr["NUM_DOC"] = _sATProcess_DAL.IdBitacora;
                            if (string.IsNullOrEmpty(messageError))
                            {
                                // On success the log row points at the last master row written,
                                // which is the file's row or its last cloned copy.
                                _gBitacoraSAT_dr["IdgMaestraSAT"] = _sATProcess_DAL.IdMaestra - 1;
                            }
                            else
                            {
                                // A duplicate stores the negated stored id, so an existing record
                                // 57 is logged as -57. Other failures store 0.
                                _gBitacoraSAT_dr["IdgMaestraSAT"] = idMaestra > 0 ? idMaestra * -1 : 0;
                            }
                            _gBitacoraSAT_dr["CVE_BLOQ"] = _sATProcess_DAL.Cve_Bitacora;
                            _gBitacoraSAT_dr["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");

                            _gBitacoraSAT_dr["USUARIO"] = gUsuario.Iniciales;
                            _gBitacoraSAT_dr["NUMDOCPADRE"] = 0;
                            _gBitacoraSAT_dr["BLQPADRE"] = 0;
                            _gBitacoraSAT_dr["CONT_ENC"] = 1;

                            _gBitacoraSAT_dr["FileNameSAT"] = $"{UUIDActivo}.xml";
                            _gBitacoraSAT_dr["FechaImportacionSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            _gBitacoraSAT_dr["FullFileNameSAT"] = _fileName;
                            if (_gMaestraInfo != null)
                            {
                                // The XML text is kept only when there is one and the UUID has no
                                // suffix. A UUID longer than 36 characters, such as uuid-1, gets
                                // an empty XML column.
                                _gBitacoraSAT_dr["XMLSAT"] = string.IsNullOrEmpty(_gMaestraInfo.XML) ? "" : (!string.IsNullOrEmpty(_gMaestraInfo.uuid) && _gMaestraInfo.uuid.Length > 36) ? "" : _gMaestraInfo.XML;
                                // Without a parsed origin the log uses "Desconocido". The same
                                // fallback applies when nothing was read at all.
                                _gBitacoraSAT_dr["OrigenSAT"] = string.IsNullOrEmpty(_gMaestraInfo.Origen) ? "Desconocido" : _gMaestraInfo.Origen; //"Facturas Emitidas" "Factura Recibidas" "Nóminas" 
                            }
                            else
                            {
                                _gBitacoraSAT_dr["XMLSAT"] = "";
                                _gBitacoraSAT_dr["OrigenSAT"] = "Desconocido"; //"Facturas Emitidas" "Factura Recibidas" "Nóminas"
                            }
                            _gBitacoraSAT_dr["FechaDeEventoSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            _gBitacoraSAT_dr["gUsuarioSAT"] = gUsuario.Login;
                            _gBitacoraSAT_dr["EventoSAT"] = "Importación";
                            _gBitacoraSAT_dr["SolicitudIdSAT"] = WSSolicitudInfo.Id;
                            _gBitacoraSAT_dr["MessageSAT"] = messageError;

                            _sATProcess_DAL.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent.Rows.Add(_gBitacoraSAT_dr);
                            _sATProcess_DAL.IdBitacora++;
                        }
                    }

                    MssgGeneral = "Guardando comprobantes en la base de datos...";
                    // The batch tables are written only when at least one file in the batch was
                    // fully built. An empty return means the insert reported no error.
                    var messageReturn = importedCFDIList.Count > 0 ?_sATProcess_DAL.InsertBooksSAT() : string.Empty;

                    MssgGeneral = "Guardando bitácora...";

                    // When the insert succeeds, every imported UUID in the batch is marked "OK"
                    // with the success flag, and the log rows are written with "OK".
                    if (importedCFDIList.Count > 0 && string.IsNullOrEmpty(messageReturn))
                    {
                        foreach (var _uuidActivo in importedCFDIList)
                        {
                            SetResultToImported(_uuidActivo, "OK", true);
                        }
                        _sATProcess_DAL.InsertBitacoraSAT("OK");
                    }
                    else
                    {
                        // Reached when nothing was imported, in which case messageReturn is empty
                        // and the log still records "OK", or when the insert failed, in which case
                        // each imported UUID gets the insert message as a failure. The log rows
                        // are written in both cases.
                        foreach (var _uuidActivo in importedCFDIList)
                        {
                            SetResultToImported(_uuidActivo, messageReturn, false);
                        }
                        _sATProcess_DAL.InsertBitacoraSAT(messageReturn == string.Empty ? "OK" : messageReturn);
                    }
                }
                

                MssgGeneral = "Alta automática de catálogos...";

                // Catalog entries gathered through ReadXML over all batches are created here once,
                // after every batch has been saved.
                UtilImport.ImportData();
                return string.Empty;
            }
            catch (Exception ex)
            {
                // Only errors outside the per-file handling reach here, such as schema, book,
                // log-row or insert failures. The run stops and returns the message instead of
                // throwing.
                return ex.Message;
            }
        }
    }
}
