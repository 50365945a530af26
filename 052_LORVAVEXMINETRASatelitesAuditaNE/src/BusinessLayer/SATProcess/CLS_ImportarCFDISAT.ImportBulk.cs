/*
 * Imports the downloaded CFDI XML files of one session into the SAT books in batches, for either
 * issued or received documents. Setup resolves the import folder, the table schemas and the book
 * keys once and hands them to a CLS_SATProcess_DAL instance. That instance then carries the
 * per-batch row tables (BooksList) and running row numbers (the Id fields), which both the DAL and
 * this method write. Each pass of the main loop fetches the next batch of UUIDs and parses every
 * file into maestra, comprobante, tax, payment, complement and payroll rows. It then inserts the
 * batch, updates statuses and cancellations, and deletes the file or moves it to an error folder.
 * The loop keeps polling until search and download both report finished and a batch comes back
 * empty, and it hands off to a new import process once the processed-file count reaches its limit.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using System.Threading;

using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BackgroundTask;
using static LORVAVEX.EVRERA.GLOBAL;

using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ValesDeDespensa;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using Oracle.ManagedDataAccess.Client;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    // Funciones here is EVRERA's class: the library's namespace Core.Funciones would hide it from the usings above
    using Funciones = LORVAVEX.EVRERA.Funciones;

    partial class CLS_ImportarCFDISAT
    {
        /// <summary>
        /// Runs the whole bulk import for one CFDIType of the current SesionId and reports through
        /// class fields rather than a return value. ErrorMssg collects a fatal error, and the
        /// finally block records the outcome of the process unless the run ended by handing off to
        /// a new process. Invoice reads from the issued-invoices folder, and any other type reads
        /// from the received folder. Per-file failures are caught inside the loop. Only setup
        /// errors, batch-level failures, exceptions thrown while moving or deleting a file, and the
        /// deliberate hand-off reach the outer catch and end the method.
        /// </summary>
        private void ImportXMLSAT_Bulk(CLS_SATProcess.CFDIType CFDIType)
        {
            try
            {
                // The MISATIX flag depends only on whether the configured license serial contains
                // this fixed substring. It is pushed into both the DAL and BALSAT here. The same
                // local flag also gates the AddendaNumOrdenSAT schema, its book key, its batch
                // table and the addenda parsing further down, so all of those must stay switched
                // together by this one value.
                bool IsMISATIX = LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial.Contains("PACC-AR00-0000-000");
                // oDAL is the one object that every stage shares. It receives the book keys and
                // table names during setup and gets a fresh BooksList and zeroed Id counters on
                // each pass. BuildDataSATBooks and the payroll block here fill it, and finally it
                // writes the batch and updates the CFDI statuses.
                CLS_SATProcess_DAL oDAL = new CLS_SATProcess_DAL();
                oDAL.IsMISATIX = IsMISATIX;

                // oBitacora is replaced by a new instance before each valid file is parsed and
                // passed to GetXMLInfo or GetXMLInfo3_3. oMaestra is reset to null at the start of
                // each file, so the bitácora step can tell whether a maestra was built for it.
                CLS_BitacoraInfo oBitacora = new CLS_BitacoraInfo();
                CLS_gMaestraInfo oMaestra = new CLS_gMaestraInfo();

                CLS_gMaestraSAT_BAL BALSAT = new CLS_gMaestraSAT_BAL();
                BALSAT.SetIsMisatix(IsMISATIX);

                CLS_gMaestraSAT_DAL DALSAT = new CLS_gMaestraSAT_DAL();

                CLS_CompaniaBAL oCompBAL = new CLS_CompaniaBAL();
                // The company info read here is given to every per-file CLS_IoXML_BAL as
                // FacturakInfo and to UtilImport as CompanyInfo, so both see the same company for
                // the whole run.
                CLS_CompaniaInfo oCompInfo = oCompBAL.GetCompaniaInfo();

                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                //Obtenemos la configuración de las agrupaciones
                List<CLS_AgrupacionesInfo> oAgrupacionesList = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();
                //Obtenemos la configuración de las empresas
                List<CLS_CompConInfo> oCompanyList = new CLS_ComConBAL().GetEntityObjects();
                // numOrdenInfo, oValesDeDespensa and oEstadoDeCuentaCombustibleInfo start as empty
                // instances outside the loop and are reassigned by the parsing branches. Each
                // BuildDataSATBooks call receives whatever they hold at that moment.
                CLS_AddendaNumOrden_Info numOrdenInfo = new CLS_AddendaNumOrden_Info();

                CLS_ValesDeDespensa_Info oValesDeDespensa = new CLS_ValesDeDespensa_Info();

                CLS_EstadoDeCuentaCombustibleInfo oEstadoDeCuentaCombustibleInfo = new CLS_EstadoDeCuentaCombustibleInfo();

                // Each folder keeps its default relative setting only when it is left unchanged.
                // In that case it is placed under ExecutionPath; otherwise the configured path is
                // used as given. The session number is appended either way. Example with SesionId
                // 42: the default gives ExecutionPath + "\Importacion xml\FacturasEmitidas\42\",
                // and a configured "D:\XML" gives "D:\XML\42\".
                FacturasEmitidasDir = 
ConfGeneralInfo.FolderFacturasEmitidas == "Importacion xml\\FacturasEmitidas" ?
                    string.Concat(ExecutionPath, "\\", ConfGeneralInfo.FolderFacturasEmitidas, "\\", SesionId.ToString(), "\\") : 
string.Concat(ConfGeneralInfo.FolderFacturasEmitidas, "\\", SesionId.ToString(), "\\");

                FacturasRecibidasDir = ConfGeneralInfo.FolderFacturasRecibidas == "Importacion xml\\FacturasRecibidas" ?
                    string.Concat(ExecutionPath, "\\", ConfGeneralInfo.FolderFacturasRecibidas, "\\", SesionId.ToString(), "\\") : 
                    string.Concat(ConfGeneralInfo.FolderFacturasRecibidas, "\\", SesionId.ToString(), "\\");
                // The retenciones folders use the same default-or-configured choice. Only the two
                // factura folders are opened as DirectoryInfo below.
                RetencionesEmitidasDir = ConfGeneralInfo.FolderRetencionesEmitidas == "Importacion xml\\RetencionesEmitidas" ?
                    string.Concat(ExecutionPath, "\\", ConfGeneralInfo.FolderRetencionesEmitidas, "\\", SesionId.ToString(), "\\") : 
                    string.Concat(ConfGeneralInfo.FolderRetencionesEmitidas, @"\", SesionId.ToString());
                RetencionesRecibidasDir = ConfGeneralInfo.FolderRetencionesRecibidas == "Importacion xml\\RetencionesRecibidas" ?
                    string.Concat(ExecutionPath, "\\", ConfGeneralInfo.FolderRetencionesRecibidas, "\\", SesionId.ToString(), "\\") : 
                    string.Concat(ConfGeneralInfo.FolderRetencionesRecibidas, "\\", SesionId.ToString(), "\\");

                DirectoryInfo dirFacturasEmitidas = new DirectoryInfo(FacturasEmitidasDir);
                DirectoryInfo dirFacturasRecibidas = new DirectoryInfo(FacturasRecibidasDir);

                // File paths are later built by plain concatenation of ImportDir.FullName, the
                // UUID and ".xml". That relies on FullName ending with a separator, which is why
                // the folder strings above end in a backslash.
                DirectoryInfo ImportDir = CFDIType == CLS_SATProcess.CFDIType.Invoice ? dirFacturasEmitidas : dirFacturasRecibidas;

                // Each schema DataTable is fetched once per run, and every batch wraps the same
                // objects into new book entries. The second argument is "2" only for the tables
                // kept as detail: the comprobante concepts and the vales detail.
                DataTable dtMaestraSchema = BALSAT.GetTableSchema("gMaestraSat", "1");
                DataTable dtComprobanteSchema = BALSAT.GetTableSchema("gComprobanteSATENC", "1");
                DataTable dtComprobanteDETSchema = BALSAT.GetTableSchema("gComprobanteSATENC", "2");
                DataTable dtImpuestoTrasSchema = BALSAT.GetTableSchema("Aud_ImpuestosTraslados", "1");
                DataTable dtImpuestoRetSchema = BALSAT.GetTableSchema("Aud_ImpuestosRetenciones", "1");


                // These five tables hold the payments complement. A comprobante with payments
                // produces one BuildDataSATBooks call per payment, so these tables gain rows for
                // each payment separately.
                DataTable dtPago1Schema = BALSAT.GetTableSchema("ComplementosPagosPagoSAT", "1");
                DataTable dtPagoDoctoSchema = BALSAT.GetTableSchema("ComplementosPagosDoctoRelacionadoSAT", "1");
                DataTable dtPagoImpuestoSchema = BALSAT.GetTableSchema("ComplementosPagosImpuestosSAT", "1");
                DataTable dtPagoTrasSchema = BALSAT.GetTableSchema("ComplementosPagosTrasladoSAT", "1");
                DataTable dtPagoRetSchema = BALSAT.GetTableSchema("ComplementosPagosRetencionSAT", "1");
                DataTable dtBitacoraSchema = BALSAT.GetTableSchema("gBitacoraSAT", "1");
                // Besides being wrapped into BooksList each batch, dtReciboSchema is written to
                // directly by the payroll section. That section calls NewRow and Rows.Add on this
                // object rather than reaching it through BooksList.Find.
                DataTable dtReciboSchema = BALSAT.GetTableSchema("gRecibosSAT", "1");


                DataTable dtComercioExteriorSATSchema = BALSAT.GetTableSchema("ComercioExteriorSAT", "1");
                DataTable dtComercioExteriorMercanciaSATSchema = BALSAT.GetTableSchema("ComercioExteriorMercanciaSAT", "1");
                DataTable dtMercanciaDescripcionEspecificaSATSchema = BALSAT.GetTableSchema("MercanciaDescripcionEspecificaSAT", "1");
                DataTable dtImpuestoProductoSchema = BALSAT.GetTableSchema("Aud_ImpuestoProducto", "1");

                // dtnumOrden stays null unless MISATIX. The batch loop adds it to BooksList under
                // the same flag, so AddDTToProcess is handed this table only when it was actually
                // fetched.
                DataTable dtnumOrden = null;
                if (IsMISATIX)
                {
                    //Solo si es MISATIX, Obtenemos el Esquema
                    dtnumOrden = BALSAT.GetTableSchema("AddendaNumOrdenSAT", "1");
                }

                DataTable dtValesDeDespensa = BALSAT.GetTableSchema("ValesDeDespensaSAT", "1");
                DataTable dtValesDeDespensaDET = BALSAT.GetTableSchema("ValesDeDespensaSAT", "2");
                DataTable dtEstadoDeCuentaCombustibleSAT = BALSAT.GetTableSchema("EstadoDeCuentaCombustibleSAT", "1");

                //Otenemos las claves de los libros
                CLS_Book oBook = new CLS_Book();
                CLS_BookInfo oBookInfo = new CLS_BookInfo();



                // Each GetBook lookup returns the book's Id and its header table name, plus the
                // detail table name for two-level books. The Id becomes the CVE_BLOQ key of rows
                // built later, as the recibo and bitácora rows show. oBookInfo is reassigned for
                // each book, so every value must be copied into oDAL before the next lookup.
                oBookInfo = oBook.GetBook("gMaestraSat");
                oDAL.Cve_Maestra = oBookInfo.Id;
                oDAL.MaestraTableName = oBookInfo.HeaderTableName;
                // The comprobante book is two-level. Its header and detail table names both go to
                // the DAL, and in BooksList the detail rows live under the separate name
                // "gComprobanteSATDET".
                oBookInfo = oBook.GetBook("gComprobanteSATENC");
                oDAL.Cve_Comprobante = oBookInfo.Id;
                oDAL.ComprobanteTableName = oBookInfo.HeaderTableName;
                oDAL.ComprobanteDETTableName = oBookInfo.DetailTableName;

                oBookInfo = oBook.GetBook("Aud_ImpuestosTraslados");
                oDAL.Cve_ImpuestoTras = oBookInfo.Id;
                oDAL.ImpuestoTrasTableName = oBookInfo.HeaderTableName;

                oBookInfo = oBook.GetBook("Aud_ImpuestosRetenciones");
                oDAL.Cve_ImpuestoRet = oBookInfo.Id;
                oDAL.ImpuestoRetTableName = oBookInfo.HeaderTableName;



                oBookInfo = oBook.GetBook("ComplementosPagosPagoSAT");
                oDAL.Cve_Pago = oBookInfo.Id;
                oDAL.PagoTableName = oBookInfo.HeaderTableName;

                oBookInfo = oBook.GetBook("ComplementosPagosDoctoRelacionadoSAT");
                oDAL.Cve_PagoDocto = oBookInfo.Id;
                oDAL.PagoDoctoTableName = oBookInfo.HeaderTableName;

                oBookInfo = oBook.GetBook("ComplementosPagosImpuestosSAT");
                oDAL.Cve_PagoImpuesto = oBookInfo.Id;
                oDAL.PagoImpuestoTableName = oBookInfo.HeaderTableName;
                oBookInfo = oBook.GetBook("ComplementosPagosTrasladoSAT");
                oDAL.Cve_PagoTras = oBookInfo.Id;
                oDAL.PagoTrasTableName = oBookInfo.HeaderTableName;

                oBookInfo = oBook.GetBook("ComplementosPagosRetencionSAT");
                oDAL.Cve_PagoRet = oBookInfo.Id;
                oDAL.PagoRetTableName = oBookInfo.HeaderTableName;

                // Cve_Recibo and Cve_Comprobante are used directly by the payroll block here. Each
                // recibo row stores both its own book key and the comprobante book key next to the
                // comprobante row number it belongs to.
                oBookInfo = oBook.GetBook("gRecibosSAT");
                oDAL.Cve_Recibo = oBookInfo.Id;
                oDAL.ReciboTableName = oBookInfo.HeaderTableName;

                // Cve_Bitacora becomes the CVE_BLOQ of the bitácora row added for every file in
                // the finally block.
                oBookInfo = oBook.GetBook("gBitacoraSAT");
                oDAL.Cve_Bitacora = oBookInfo.Id;
                oDAL.BitacoraTableName = oBookInfo.HeaderTableName;

                oBookInfo = oBook.GetBook("ComercioExteriorSAT");
                oDAL.Cve_ComercioExteriorSAT = oBookInfo.Id;
                oDAL.ComercioExteriorSATTableName = oBookInfo.HeaderTableName;

                oBookInfo = oBook.GetBook("ComercioExteriorMercanciaSAT");
                oDAL.Cve_ComercioExteriorMercanciaSAT = oBookInfo.Id;
                oDAL.ComercioExteriorMercanciaSATTableName = oBookInfo.HeaderTableName;

                oBookInfo = oBook.GetBook("MercanciaDescripcionEspecificaSAT");
                oDAL.Cve_MercanciaDescripcionEspecificaSAT = oBookInfo.Id;
                oDAL.MercanciaDescripcionEspecificaSATTableName = oBookInfo.HeaderTableName;

                oBookInfo = oBook.GetBook("Aud_ImpuestoProducto");
                oDAL.Cve_ImpuestoProducto = oBookInfo.Id;
                oDAL.ImpuestoProductoTableName = oBookInfo.HeaderTableName;

                if (IsMISATIX)
                {
                    //Solo si es MISATIX, Obtenemos la claves de los libros
                    oBookInfo = oBook.GetBook("AddendaNumOrdenSAT");
                    oDAL.Cve_numOrden = oBookInfo.Id;
                    oDAL.numOrdenTableName = oBookInfo.HeaderTableName;
                }

                // Vales de despensa is one book with a header and a detail table. Both Cve fields
                // therefore take the same Id, and only the table names differ.
                oBookInfo = oBook.GetBook("ValesDeDespensaSAT");
                oDAL.Cve_ValesDeDespensa = oBookInfo.Id;
                oDAL.ValesDeDespensaTableName = oBookInfo.HeaderTableName;
                oDAL.Cve_ValesDeDespensaDET = oBookInfo.Id;
                oDAL.ValesDeDespensaTableNameDET = oBookInfo.DetailTableName;

                oBookInfo = oBook.GetBook("EstadoDeCuentaCombustibleSAT");
                oDAL.Cve_EstadoDeCuentaCombustible = oBookInfo.Id;
                oDAL.EstadoDeCuentaCombustibleTableName = oBookInfo.HeaderTableName;

                //Obtenemos el estatus de los procesos
                DataRow drStatus = CargarStatusProcesos().Rows[0];
                //Usar los mismos parámetros del Proceso de Búsqueda para el Proceso de Importación
                AutoImmportClient = Convert.ToBoolean(drStatus["ImportClients"]);
                AutoImmportSupplier = Convert.ToBoolean(drStatus["ImportSuppliers"]);
                AutoImmportTrabajador = Convert.ToBoolean(drStatus["ImportEmployes"]);
                AutoImmportProduct = Convert.ToBoolean(drStatus["ImportProducts"]);
                AutoImportSupplierProduct = Convert.ToBoolean(drStatus["ImportSuplierProduct"]);
                AutoImportTrabajadorProduct = Convert.ToBoolean(drStatus["ImportEmployesProduct"]);
                //Obtenemos el estatus de los procesos
                TerminoDescargas = Convert.ToBoolean(drStatus["DownloadFinished"]);
                TerminoBusqueda = Convert.ToBoolean(drStatus["SearchFinished"]);
                bool KeepFiles = Convert.ToBoolean(drStatus["KeepFiles"]);

                // UtilImport gathers client, supplier, employee and product data from each
                // imported XML through ReadXML. It writes that data once per batch through
                // ImportData, and only for the categories whose flags are on.
                UtilImport = new CLS_UtilImport()
                {
                    CallBack = new CLS_BackgroundCallBack(),
                    CompanyInfo = oCompInfo,
                    ImportClient = Convert.ToBoolean(drStatus["ImportClients"]),
                    ImportProduct = Convert.ToBoolean(drStatus["ImportProducts"]),
                    ImportSupplier = Convert.ToBoolean(drStatus["ImportSuppliers"]),
                    ImportSupplierProduct = Convert.ToBoolean(drStatus["ImportSuplierProduct"]),
                    ImportEmployee = Convert.ToBoolean(drStatus["ImportEmployes"]),
                    ImportEmployeeConcept = Convert.ToBoolean(drStatus["ImportEmployesProduct"])
                };

                InicializarBooksAdicionales(BALSAT);
                List<string> UUIDsProcesados = new List<string>();
                List<string> UUIDsProcesadosERRORES = new List<string>();
                List<string[]> UUIDsCanceladosStatus = new List<string[]>();
                // ContArchivos starts at 1 so the loop body runs at least once even when search
                // and download already report finished. After that it holds the size of the batch
                // just fetched.
                int ContArchivos = 1;

                // The loop ends only when search is finished, download is finished and the last
                // batch was empty. Example: with both finished and a batch of 250 rows, it runs
                // once more to drain, gets 0 rows, refreshes the status and exits.
                while (TerminoBusqueda == false || TerminoDescargas == false || ContArchivos > 0)
                {
                    //Inicializamos el objeto que contendrá los libros
                    oDAL.BooksList = new List<CLS_SATProcess_DAL.SATBooks>();
                    // BooksList is rebuilt each batch from the same schemas, and the BookName
                    // strings given here are the keys that BooksList.Find uses later. The detail
                    // entries take SATDET names and the payment entries drop the SAT suffix of
                    // their book names, so every lookup must use exactly these strings.
                    oDAL.BooksList.Add(AddDTToProcess(dtMaestraSchema, "gMaestraSat"));
                    oDAL.BooksList.Add(AddDTToProcess(dtComprobanteSchema, "gComprobanteSATENC"));
                    oDAL.BooksList.Add(AddDTToProcess(dtComprobanteDETSchema, "gComprobanteSATDET"));
                    oDAL.BooksList.Add(AddDTToProcess(dtImpuestoTrasSchema, "Aud_ImpuestosTraslados"));
                    oDAL.BooksList.Add(AddDTToProcess(dtImpuestoRetSchema, "Aud_ImpuestosRetenciones"));


                    oDAL.BooksList.Add(AddDTToProcess(dtPago1Schema, "ComplementosPagosPago"));
                    oDAL.BooksList.Add(AddDTToProcess(dtPagoDoctoSchema, "ComplementosPagosDoctoRelacionado"));
                    oDAL.BooksList.Add(AddDTToProcess(dtPagoImpuestoSchema, "ComplementosPagosImpuestos"));
                    oDAL.BooksList.Add(AddDTToProcess(dtPagoTrasSchema, "ComplementosPagosTraslado"));
                    oDAL.BooksList.Add(AddDTToProcess(dtPagoRetSchema, "ComplementosPagosRetencion"));

                    oDAL.BooksList.Add(AddDTToProcess(dtReciboSchema, "gRecibosSAT"));
                    oDAL.BooksList.Add(AddDTToProcess(dtBitacoraSchema, "gBitacoraSAT"));
                    oDAL.BooksList.Add(AddDTToProcess(dtComercioExteriorSATSchema, "ComercioExteriorSAT"));
                    oDAL.BooksList.Add(AddDTToProcess(dtComercioExteriorMercanciaSATSchema, "ComercioExteriorMercanciaSAT"));
                    oDAL.BooksList.Add(AddDTToProcess(dtMercanciaDescripcionEspecificaSATSchema, "MercanciaDescripcionEspecificaSAT"));
                    oDAL.BooksList.Add(AddDTToProcess(dtImpuestoProductoSchema, "Aud_ImpuestoProducto"));

                    if (IsMISATIX)
                    {
                        //Solo si es MISATIX, agregamos la tabla a la importación
                        oDAL.BooksList.Add(AddDTToProcess(dtnumOrden, "AddendaNumOrdenSAT"));
                    }

                    oDAL.BooksList.Add(AddDTToProcess(dtValesDeDespensa, "ValesDeDespensaSAT"));
                    oDAL.BooksList.Add(AddDTToProcess(dtValesDeDespensaDET, "ValesDeDespensaSATDET"));
                    oDAL.BooksList.Add(AddDTToProcess(dtEstadoDeCuentaCombustibleSAT, "EstadoDeCuentaCombustibleSAT"));

                    // Every Id counter restarts at zero for each batch, so NUM_DOC values are
                    // numbered within the batch. This is what lets the payroll code use IdMaestra
                    // - 1 and IdComprobante - 1 as the row indexes of the latest maestra and
                    // comprobante rows in this batch's tables.
                    oDAL.IdMaestra = 0;
                    oDAL.IdComprobante = 0;
                    oDAL.IdImpuestoTras = 0;
                    oDAL.IdImpuestoRet = 0;

                    oDAL.IdPago = 0;
                    oDAL.IdPagoDocto = 0;
                    oDAL.IdPagoImpuesto = 0;
                    oDAL.IdPagoRet = 0;
                    oDAL.IdPagoTras = 0;

                    oDAL.IdRecibo = 0;

                    oDAL.IdBitacora = 0;

                    oDAL.IdComercioExteriorSAT = 0;
                    oDAL.IdComercioExteriorMercanciaSAT = 0;
                    oDAL.IdMercanciaDescripcionEspecificaSAT = 0;
                    oDAL.IdImpuestoProducto = 0;

                    oDAL.IdnumOrden = 0;

                    oDAL.IdValesDeDespensa = 0;
                    oDAL.IdValesDeDespensaDET = 0;

                    oDAL.IdEstadoDeCuentaCombustible = 0;

                    // The UUID lists are recreated each pass, so the status updates and insert
                    // messages after the file loop cover only this batch.
                    UUIDsProcesados = new List<string>();
                    UUIDsProcesadosERRORES = new List<string>();

                    UUIDsCanceladosStatus = new List<string[]>();

                    List<string> ListaFacturasEncontradas = new List<string>();

                    // Asks the DAL for at most MaxFilesByBulk downloaded CFDIs of this session and
                    // type. Each row must provide UUID and Cancelled, and DateCancellation may be
                    // DBNull.
                    DataTable DTArchivosXML = oDAL.GetDownloadedCFDIs(
                        SesionId,
                        (int)CFDIType,
                        MaxFilesByBulk
                        );

                    // A null result is treated like an empty batch. That both skips the file loop
                    // and lets the loop condition end the import once both processes are finished.
                    if (DTArchivosXML != null)
                        ContArchivos = DTArchivosXML.Rows.Count;
                    else
                        ContArchivos = 0;

                    if (ContArchivos > 0)
                    {



                        foreach (DataRow drUUIDStatus in DTArchivosXML.Rows)
                        {
                            // Example: ImportDir "D:\XML\42\" and UUID "U" give "D:\XML\42\U.xml".
                            // Only the UUID comes from the database, and the folder is fixed by
                            // the setup above.
                            ListaFacturasEncontradas.Add($"{ImportDir.FullName}{drUUIDStatus["UUID"].ToString()}.xml");
                            // The cast needs a non-null boolean. A DBNull in Cancelled throws
                            // here, outside the per-file try, and ends the whole run through the
                            // outer catch. Cancelled UUIDs are still imported like any other file,
                            // and their cancellation is applied afterwards from these pairs, with
                            // the date left empty when none is stored.
                            if ((bool)drUUIDStatus["Cancelled"])
                            {
                                UUIDsCanceladosStatus.Add(new string[] {
                                    drUUIDStatus["UUID"].ToString(),
                                    (drUUIDStatus["DateCancellation"] == DBNull.Value) ? "" : drUUIDStatus["DateCancellation"].ToString()
                                });
                            }

                        }

                    }
                    // The configuration is reloaded before each batch. The
                    // EstadoDeCuentaCombustible switch and the error-folder path therefore follow
                    // changes made while the import runs, while the import folders stay as
                    // computed during setup.
                    ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                    foreach (string ArchivoAnalizar in ListaFacturasEncontradas)
                    {
                        // ContFilesProcessed counts every file attempted in every batch, including
                        // missing, duplicate, invalid and failed ones. It is compared with
                        // MaxFilesForProcess only after the whole batch.
                        ContFilesProcessed++;
                        string MensajeError = string.Empty;
                        // isReadOnlyDelete stays true whenever the file exists, which lets the
                        // finally block delete or move it. Only the missing-file case clears it,
                        // and that sends the finally block straight to the status update.
                        bool isReadOnlyDelete = true;
                        oMaestra = null;

                        try
                        {

                            #region Open XML


                            // Takes the text between the last backslash and the last dot as the
                            // UUID. Example: "D:\XML\42\AB-12.xml" gives start = index of the last
                            // "\" + 1 and length = index of "." minus that backslash index minus
                            // 1, which yields "AB-12".
                            UUIDActivo = ArchivoAnalizar.Substring(
                                                ArchivoAnalizar.LastIndexOf(@"\") + 1,
                                                ArchivoAnalizar.LastIndexOf(".") - ArchivoAnalizar.LastIndexOf(@"\") - 1
                                                );

                            // A missing file becomes a per-file error with this message. The
                            // finally block then reports it through UpdateSATProcessCFDI(false,
                            // ...) without touching the file system.
                            if (!File.Exists(ArchivoAnalizar))
                            {
                                isReadOnlyDelete = false;
                                throw new Exception("Por error del SAT, el archivo no se descargó.");
                            }

                            // A UUID already present in the maestra raises this exact message. The
                            // finally block compares against the same literal to treat duplicates
                            // as resolved: their file is deleted unless KeepFiles, and their
                            // status is updated with true.
                            if (oDAL.ExistgMaestra(UUIDActivo) == true)
                                throw new Exception("El comprobante ya existe");

                            oBitacora = new CLS_BitacoraInfo();

                            // A new parser object is created for every file. Its GetImpuestos,
                            // GetPagos and GetComercioExterior results take no arguments and are
                            // read after parsing, so they describe only the current file.
                            CLS_IoXML_BAL BALIoXML = new CLS_IoXML_BAL()
                            {
                                FacturakInfo = oCompInfo,
                                GralConfig = ConfGeneralInfo,
                                AgrupacionesList = oAgrupacionesList,
                                CompanyList = oCompanyList
                            };





                            // When IsValid returns false, nothing throws and MensajeError stays
                            // empty. The file is then handled like a success: it is deleted unless
                            // KeepFiles, no status update is sent, the UUID is not added to the
                            // processed list, and its bitácora row has no maestra.
                            if (BALIoXML.IsValid(ArchivoAnalizar))
                            {
                                oMaestra = new CLS_gMaestraInfo();
                                oMaestra.XML = BALIoXML.ReadTextFile(ArchivoAnalizar, null);

                                // A base comprobante object is built from the maestra first, and
                                // the version-specific step then fills it from the typed XML.
                                CLS_gComprobanteInfo oComprobantegInfo = CLS_IoXMLBAL.CreategComprobanteObject(null, oMaestra, 0);

                                LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante oComprobanteXML33 = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante();
                                LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante oComprobanteXML32 = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();

                                // Only the exact string "3.3" takes the 3.3 branch. Any other
                                // version string, including an empty one, is loaded with the 3.2
                                // types.
                                string VersionXML = BALSAT.GetVersionComprobante(oMaestra.XML);
                                if (VersionXML == "3.3")
                                {
                                    // The order matters here. GetXMLInfo3_3 fills oMaestra from
                                    // the typed XML before the ISH and local-tax steps and before
                                    // CreategComprobanteObject3_3, and the complement readers
                                    // below all work from the filled oMaestra.
                                    oComprobanteXML33 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(ArchivoAnalizar);
                                    oMaestra = BALIoXML.GetXMLInfo3_3(oMaestra, oComprobanteXML33, oBitacora);
                                    BALIoXML.SetImpuestoISH(ref oMaestra, oComprobanteXML33);
                                    BALIoXML.SetRetencionesLocales33(oComprobanteXML33);
                                    BALIoXML.SetTrasladosLocales33(oComprobanteXML33);
                                    oComprobantegInfo = BALIoXML.CreategComprobanteObject3_3(oComprobantegInfo, oComprobanteXML33, ArchivoAnalizar);
                                    // From here on UUIDActivo is the UUID read from the XML, not
                                    // the one taken from the file name. That value is what goes
                                    // into the processed or error lists, the status updates, the
                                    // error-copy file name and the bitácora.
                                    UUIDActivo = oMaestra.uuid;
                                    if (IsMISATIX)
                                    {
                                        //Solo si es MISATIX, Obtiene el Complemento adenda
                                        numOrdenInfo = GetAddendanumOrden(oMaestra, new CLS_AddendaNumOrden_Info());
                                    }
                                    //Obtenemos el complemento de Vales de Despensaa
                                    oValesDeDespensa = GetComplementoValesDeDespensa(oMaestra);

                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        //Obtenemos el estado de cuenta de combustible
                                        oEstadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(oMaestra);

                                        // A missing fuel statement only sets this DAL switch. The
                                        // null info object is still passed to BuildDataSATBooks,
                                        // which decides how to handle it.
                                        if (oEstadoDeCuentaCombustibleInfo == null)
                                            oDAL.IsNullEstadoDeCuentaCombustible = true;
                                    }


                                }
                                else
                                {
                                    // The 3.2 path mirrors the 3.3 one but applies only local
                                    // transfers (traslados), because no local-withholdings step
                                    // exists for 3.2 here. It builds the comprobante through the
                                    // static CLS_IoXMLBAL helper.
                                    oComprobanteXML32 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(ArchivoAnalizar);
                                    oMaestra = BALIoXML.GetXMLInfo(oMaestra, oComprobanteXML32, oBitacora);
                                    BALIoXML.SetImpuestoISH(ref oMaestra, oComprobanteXML32);
                                    BALIoXML.SetTrasladosLocales32(oComprobanteXML32);
                                    oComprobantegInfo = CLS_IoXMLBAL.CreategComprobanteObject(oComprobantegInfo, oComprobanteXML32, ArchivoAnalizar);
                                    UUIDActivo = oMaestra.uuid;
                                    if (IsMISATIX)
                                    {
                                        //Solo si es MISATIX, Obtiene el Complemento adenda
                                        numOrdenInfo = GetAddendanumOrden(oMaestra, new CLS_AddendaNumOrden_Info());
                                    }
                                    //Obtenemos el complemento de Vales de Despensaa
                                    oValesDeDespensa = GetComplementoValesDeDespensa(oMaestra);
                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        //Obtenemos el estado de cuenta de combustible
                                        oEstadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(oMaestra);

                                        if (oEstadoDeCuentaCombustibleInfo == null)
                                            oDAL.IsNullEstadoDeCuentaCombustible = true;
                                    }
                                }

                                // These lists are read only after the version-specific parsing,
                                // since the parser gathers them while reading the XML.
                                List<CLS_ImpuestosTrasladosInfo> ListaImpuestosTrasladados = BALIoXML.GetImpuestosTrasladados();
                                List<CLS_ImpuestosRetencionesInfo> ListaImpuestosRetenidos = BALIoXML.GetImpuestosRetenidos();
                                List<CLS_PagoSATInfo> ListaPagos = BALIoXML.GetPagos();
                                List<CLS_ComercioExteriorSATInfo> ListaComercioExterior = BALIoXML.GetComercioExteriorList();

                                //Llenamos los datasets
                                if (ListaPagos.Count == 0)
                                {
                                    // A CFDI without payments produces one set of book rows. A
                                    // non-empty return string means the build failed. Throwing it
                                    // makes the file a per-file error, so the file is moved to the
                                    // error folder and its status is updated with the message.
                                    string MssgImport = oDAL.BuildDataSATBooks(oMaestra,
                                               oComprobantegInfo,
                                               ListaImpuestosTrasladados,
                                               ListaImpuestosRetenidos,
                                               ListaPagos,
                                               ListaComercioExterior,
                                               numOrdenInfo,
                                               oValesDeDespensa,
                                                oEstadoDeCuentaCombustibleInfo);

                                    if (!string.IsNullOrEmpty(MssgImport))
                                        throw new Exception(MssgImport);
                                }
                                else
                                {
                                    // The original UUID and XML text are saved because the loop
                                    // below changes both on oMaestra for the second and later
                                    // payments.
                                    string UUID = oMaestra.uuid;
                                    string XMLContent = oMaestra.XML;

                                    // Each payment is built as its own set of rows, with the full
                                    // tax and comercio exterior lists but a one-item payments
                                    // list. Example: 3 payments on UUID U give rows for U, U-1 and
                                    // U-2.
                                    for (int i = 0; i < ListaPagos.Count; i++)
                                    {
                                        List<CLS_PagoSATInfo> ListaPagosActual = new List<CLS_PagoSATInfo>();
                                        ListaPagosActual.Add(ListaPagos[i]);

                                        //Los demás serán identificados con el.. ej. UUID 673ad75e-f030-43bf-876e-747cfc6ac20b-1
                                        if (i > 0)
                                        {
                                            // Only the first payment's rows carry the XML text;
                                            // later ones get a null XML and a suffixed UUID on
                                            // both the maestra and the comprobante.
                                            oMaestra.XML = null;
                                            oMaestra.uuid = $"{UUID}-{i.ToString()}";
                                            oComprobantegInfo.UUID = $"{UUID}-{i.ToString()}";
                                        }


                                        string mssgImport = oDAL.BuildDataSATBooks(oMaestra,
                                                   oComprobantegInfo,
                                                   ListaImpuestosTrasladados,
                                                   ListaImpuestosRetenidos,
                                                   ListaPagosActual,
                                                   ListaComercioExterior,
                                                   numOrdenInfo,
                                                   oValesDeDespensa,
                                                    oEstadoDeCuentaCombustibleInfo);

                                        // The first failing payment aborts the rest, and the whole
                                        // file counts as an error. Rows already built for earlier
                                        // payments remain in the batch tables.
                                        if (!string.IsNullOrEmpty(mssgImport))
                                            throw new Exception(mssgImport);
                                    }

                                    // The XML text is restored after the loop so the bitácora row
                                    // and UtilImport.ReadXML still see the document when there
                                    // were several payments.
                                    if (string.IsNullOrEmpty(oMaestra.XML))
                                        oMaestra.XML = XMLContent;
                                }

                                #region Recibos Nominas

                                // The payroll branch depends on this exact Origen text, as set on
                                // oMaestra by the parsing step above.
                                if (oMaestra.Origen == "Recibos de Nómina")
                                {
                                    CLS_ReciboSAT_BAL BALRecibo = new CLS_ReciboSAT_BAL();

                                    // Cambiar este comprobante v3_3 a v3.2.
                                    LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante oComprobanteActual = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();
                                    // The recibo builders take a 3.2 comprobante, so a 3.3
                                    // document is copied field by field into one. The address
                                    // fields that 3.3 lacks are filled with empty strings rather
                                    // than left null.
                                    if (VersionXML == "3.3")
                                    {
                                        oComprobanteActual.Complemento = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteComplemento();
                                        oComprobanteActual.Complemento.Any = oComprobanteXML33.Complemento.Any;
                                        oComprobanteActual.Emisor = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteEmisor();
                                        oComprobanteActual.Emisor.rfc = oComprobanteXML33.Emisor.Rfc;
                                        oComprobanteActual.Emisor.nombre = oComprobanteXML33.Emisor.Nombre;
                                        oComprobanteActual.Receptor = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteReceptor();
                                        oComprobanteActual.Receptor.rfc = oComprobanteXML33.Receptor.Rfc;
                                        oComprobanteActual.Receptor.nombre = oComprobanteXML33.Receptor.Nombre;
                                        oComprobanteActual.Receptor.Domicilio = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.t_Ubicacion();
                                        oComprobanteActual.Receptor.Domicilio.calle = "";
                                        oComprobanteActual.Receptor.Domicilio.noExterior = "";
                                        oComprobanteActual.Receptor.Domicilio.noInterior = "";
                                        oComprobanteActual.Receptor.Domicilio.referencia = "";
                                        oComprobanteActual.Receptor.Domicilio.colonia = "";
                                        oComprobanteActual.Receptor.Domicilio.localidad = "";
                                        oComprobanteActual.Receptor.Domicilio.municipio = "";
                                        oComprobanteActual.Receptor.Domicilio.estado = "";
                                        oComprobanteActual.Receptor.Domicilio.pais = "";
                                        oComprobanteActual.Receptor.Domicilio.codigoPostal = "";
                                        oComprobanteActual.serie = oComprobanteXML33.Serie;
                                        oComprobanteActual.folio = oComprobanteXML33.Folio;
                                        oComprobanteActual.Moneda = oComprobanteXML33.Moneda;
                                        // TipoCambio is a string in the 3.2 type, so the 3.3 value
                                        // is converted with ToString.
                                        oComprobanteActual.TipoCambio = oComprobanteXML33.TipoCambio.ToString();
                                        oComprobanteActual.metodoDePago = oComprobanteXML33.MetodoPago;
                                        oComprobanteActual.condicionesDePago = oComprobanteXML33.CondicionesDePago;
                                        oComprobanteActual.formaDePago = oComprobanteXML33.FormaPago;
                                        oComprobanteActual.subTotal = oComprobanteXML33.SubTotal;
                                        oComprobanteActual.total = oComprobanteXML33.Total;

                                        // Each 3.3 concept becomes a 3.2 concept with the same
                                        // amounts and description, and ClaveUnidad goes into the
                                        // 3.2 unidad field.
                                        oComprobanteActual.Conceptos = new List<LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto>();
                                        foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto oConceptos33 in oComprobanteXML33.Conceptos)
                                        {
                                            LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto oConceptosActual = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto();
                                            oConceptosActual.cantidad = oConceptos33.Cantidad;
                                            oConceptosActual.descripcion = oConceptos33.Descripcion;
                                            oConceptosActual.importe = oConceptos33.Importe;
                                            oConceptosActual.noIdentificacion = oConceptos33.NoIdentificacion;
                                            oConceptosActual.unidad = oConceptos33.ClaveUnidad;
                                            oConceptosActual.valorUnitario = oConceptos33.ValorUnitario;
                                            oComprobanteActual.Conceptos.Add(oConceptosActual);
                                        }
                                        oComprobanteActual.Conceptos[0].descripcion = oComprobanteXML33.Conceptos[0].Descripcion;
                                    }
                                    else
                                    {
                                        // A 3.2 document is passed on as loaded, without copying.
                                        oComprobanteActual = oComprobanteXML32;
                                    }

                                    List<CLS_BookDataset> BookDatasetList = new List<CLS_BookDataset>();

                                    string NominaVersion = "";
                                    // The same file is read again as a DataSet only to find the
                                    // Nomina table and its Version attribute.
                                    DataSet dsNomina = new DataSet();
                                    dsNomina.ReadXml(ArchivoAnalizar);

                                    // Revisar si es de versión 1.1 o 1.2
                                    if (dsNomina != null && dsNomina.Tables.Contains("Nomina") && dsNomina.Tables["Nomina"].Rows.Count > 0 && dsNomina.Tables["Nomina"].Columns.Contains("Version"))
                                    {
                                        // Version "1.2" uses the 1.2 builder, and any other value
                                        // uses the 1.1 builder. Without a Nomina table, rows or a
                                        // Version column the list stays empty, and no recibo rows
                                        // or payroll adjustments are made.
                                        if (dsNomina.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                        {
                                            NominaVersion = "1.2";
                                            BookDatasetList = BALRecibo.GetNomina12BookDataSet_List(ArchivoAnalizar, oComprobanteActual, oMaestra.uuid);
                                        }
                                        else
                                        {
                                            NominaVersion = "1.1";
                                            BookDatasetList = BALRecibo.GetNominaBookDataSet_List(ArchivoAnalizar, oComprobanteActual, oMaestra.uuid);
                                        }
                                    }

                                    // Each dataset becomes one recibo set. The first one reuses
                                    // the maestra and comprobante rows built above, and every
                                    // later one gets its own copies. Example: two datasets for
                                    // UUID U end with maestra and comprobante rows for U and U-1.
                                    if (BookDatasetList.Count > 0)
                                    {
                                        int i = 0;
                                        // Por cada uno de esos elementos se hace un recibo, si hay mas de 1 ...
                                        //se debe diferenciar el codigo del recibo con el UUID del comprobante y agregando el sufijo

                                        foreach (CLS_BookDataset dataset in BookDatasetList)
                                        {

                                            // For later datasets the dash-free UUID inside the
                                            // clave is extended with the index. Example: UUID
                                            // "ab-cd" and i = 1 turn the substring "abcd" into
                                            // "abcd1", which keeps the claves distinct.
                                            string ClaveNominaSAT = (dataset.HeaderTable.Rows[0]["ClaveNominaSAT"] != DBNull.Value) ? dataset.HeaderTable.Rows[0]["ClaveNominaSAT"].ToString() : string.Empty;
                                            if (i > 0)
                                                ClaveNominaSAT = ClaveNominaSAT.Replace(oMaestra.uuid.Replace("-", ""), string.Format("{0}{1}", oMaestra.uuid.Replace("-", ""), i.ToString()));

                                            // Dates are stored as text in the "yyyy-MM-dd H:mm:ss"
                                            // form used for every timestamp in this method, and a
                                            // DBNull date becomes an empty string.
                                            string FechaPagoSAT = (dataset.HeaderTable.Rows[0]["FechaPagoSAT"] == DBNull.Value) ? string.Empty : Convert.ToDateTime(dataset.HeaderTable.Rows[0]["FechaPagoSAT"]).ToString("yyyy-MM-dd H:mm:ss");
                                            string PeriodicidadPagoSAT = (dataset.HeaderTable.Rows[0]["PeriodicidadPagoSAT"] != DBNull.Value) ? dataset.HeaderTable.Rows[0]["PeriodicidadPagoSAT"].ToString() : string.Empty;
                                            double TotalSAT = (dataset.HeaderTable.Rows[0]["TotalSAT"] != DBNull.Value) ? Convert.ToDouble(dataset.HeaderTable.Rows[0]["TotalSAT"].ToString()) : 0;
                                            double SubtotalSAT = (dataset.HeaderTable.Rows[0]["SubtotalSAT"] != DBNull.Value) ? Convert.ToDouble(dataset.HeaderTable.Rows[0]["SubtotalSAT"].ToString()) : 0;
                                            // The discount is derived as the subtotal minus the
                                            // total, with a DBNull amount read as 0. Example:
                                            // subtotal 1000 and total 850 give 150. A missing
                                            // total with subtotal 1000 gives 1000.
                                            double DescuentoSAT = SubtotalSAT - TotalSAT;

                                            foreach (DataRow dr in dataset.HeaderTable.Rows)
                                            {
                                                DataRow NewReciboRow = dtReciboSchema.NewRow();
                                                // Recibo rows take consecutive NUM_DOC values from
                                                // IdRecibo, which is advanced after each row. Rows
                                                // are added to dtReciboSchema directly.
                                                NewReciboRow["NUM_DOC"] = oDAL.IdRecibo;
                                                NewReciboRow["CVE_BLOQ"] = oDAL.Cve_Recibo;
                                                NewReciboRow["ComprobanteBookIdSAT"] = oDAL.Cve_Comprobante;

                                                NewReciboRow["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                                NewReciboRow["USUARIO"] = gUsuario.Iniciales;
                                                NewReciboRow["NUMDOCPADRE"] = 0;
                                                NewReciboRow["BLQPADRE"] = 0;
                                                NewReciboRow["CONT_ENC"] = 1;

                                                NewReciboRow["ClaveNominaSAT"] = ClaveNominaSAT;
                                                // Links the recibo to its comprobante row number.
                                                // For the first dataset the comprobante already
                                                // exists, so 1 is subtracted: with IdComprobante 5
                                                // the recibo points to 4. For later datasets the
                                                // copy is added after these recibo rows and will be
                                                // numbered with the current IdComprobante, 5 in that
                                                // example, so nothing is subtracted.
                                                int NumCpto = (i == 0) ? 1 : 0;
                                                NewReciboRow["ComprobanteIdSAT"] = oDAL.IdComprobante - NumCpto;
                                                // Each field is copied only when the dataset
                                                // provides that column and is otherwise stored as
                                                // DBNull. This is why the 1.1 and 1.2 builders can
                                                // return different column sets into the same recibo
                                                // schema.
                                                NewReciboRow["TipoNominaSAT"] = dr.Table.Columns.Contains("TipoNominaSAT") ? dr["TipoNominaSAT"] : DBNull.Value;

                                                NewReciboRow["EmisorCurpSAT"] = dr.Table.Columns.Contains("EmisorCurpSAT") ? dr["EmisorCurpSAT"] : DBNull.Value;
                                                NewReciboRow["SindicalizadoSAT"] = dr.Table.Columns.Contains("SindicalizadoSAT") ? dr["SindicalizadoSAT"] : DBNull.Value;
                                                NewReciboRow["ClaveEntFedSAT"] = dr.Table.Columns.Contains("ClaveEntFedSAT") ? dr["ClaveEntFedSAT"] : DBNull.Value;
                                                NewReciboRow["SubRFCLaboraSAT"] = dr.Table.Columns.Contains("SubRFCLaboraSAT") ? dr["SubRFCLaboraSAT"] : DBNull.Value;
                                                NewReciboRow["TipoOtroPagoSAT"] = dr.Table.Columns.Contains("TipoOtroPagoSAT") ? dr["TipoOtroPagoSAT"] : DBNull.Value;
                                                NewReciboRow["OtroPagoClaveSAT"] = dr.Table.Columns.Contains("OtroPagoClaveSAT") ? dr["OtroPagoClaveSAT"] : DBNull.Value;
                                                NewReciboRow["VersionSAT"] = dr.Table.Columns.Contains("VersionSAT") ? dr["VersionSAT"] : DBNull.Value;
                                                NewReciboRow["Series_FoliosSAT"] = dr.Table.Columns.Contains("Series_FoliosSAT") ? dr["Series_FoliosSAT"] : DBNull.Value;
                                                NewReciboRow["ConceptoPagoSAT"] = dr.Table.Columns.Contains("ConceptoPagoSAT") ? dr["ConceptoPagoSAT"] : DBNull.Value;
                                                NewReciboRow["FormaPagoSAT"] = dr.Table.Columns.Contains("FormaPagoSAT") ? dr["FormaPagoSAT"] : DBNull.Value;
                                                NewReciboRow["CondicionesDePagoSAT"] = dr.Table.Columns.Contains("CondicionesDePagoSAT") ? dr["CondicionesDePagoSAT"] : DBNull.Value;
                                                NewReciboRow["MetodoPagoSAT"] = dr.Table.Columns.Contains("MetodoPagoSAT") ? dr["MetodoPagoSAT"] : DBNull.Value;
                                                NewReciboRow["ErrorMessageSAT"] = dr.Table.Columns.Contains("ErrorMessageSAT") ? dr["ErrorMessageSAT"] : DBNull.Value;
                                                NewReciboRow["NoInteriorSAT"] = dr.Table.Columns.Contains("NoInteriorSAT") ? dr["NoInteriorSAT"] : DBNull.Value;
                                                NewReciboRow["IdOperationSAT"] = dr.Table.Columns.Contains("IdOperationSAT") ? dr["IdOperationSAT"] : DBNull.Value;
                                                NewReciboRow["FolioSAT"] = dr.Table.Columns.Contains("FolioSAT") ? dr["FolioSAT"] : DBNull.Value;
                                                NewReciboRow["TipoRegimenSAT"] = dr.Table.Columns.Contains("TipoRegimenSAT") ? dr["TipoRegimenSAT"] : DBNull.Value;
                                                NewReciboRow["TipoPercepcion_DeduccionSAT"] = dr.Table.Columns.Contains("TipoPercepcion_DeduccionSAT") ? dr["TipoPercepcion_DeduccionSAT"] : DBNull.Value;

                                                NewReciboRow["TipoMovimientoSAT"] = dr.Table.Columns.Contains("TipoMovimientoSAT") ? dr["TipoMovimientoSAT"] : DBNull.Value;
                                                NewReciboRow["TipoJornadaSAT"] = dr.Table.Columns.Contains("TipoJornadaSAT") ? dr["TipoJornadaSAT"] : DBNull.Value;
                                                NewReciboRow["TipoHorasExtraSAT"] = dr.Table.Columns.Contains("TipoHorasExtraSAT") ? dr["TipoHorasExtraSAT"] : DBNull.Value;
                                                NewReciboRow["TipoContratoSAT"] = dr.Table.Columns.Contains("TipoContratoSAT") ? dr["TipoContratoSAT"] : DBNull.Value;
                                                NewReciboRow["SucursalSAT"] = dr.Table.Columns.Contains("SucursalSAT") ? dr["SucursalSAT"] : DBNull.Value;
                                                NewReciboRow["SerieSAT"] = dr.Table.Columns.Contains("SerieSAT") ? dr["SerieSAT"] : DBNull.Value;
                                                NewReciboRow["RiesgoPuestoSAT"] = dr.Table.Columns.Contains("RiesgoPuestoSAT") ? dr["RiesgoPuestoSAT"] : DBNull.Value;
                                                NewReciboRow["RFCSAT"] = dr.Table.Columns.Contains("RFCSAT") ? dr["RFCSAT"] : DBNull.Value;
                                                NewReciboRow["RegistroPatronalSAT"] = dr.Table.Columns.Contains("RegistroPatronalSAT") ? dr["RegistroPatronalSAT"] : DBNull.Value;
                                                NewReciboRow["RfcPatronOrigenSAT"] = dr.Table.Columns.Contains("RfcPatronOrigenSAT") ? dr["RfcPatronOrigenSAT"] : DBNull.Value;
                                                NewReciboRow["ReferenciaSAT"] = dr.Table.Columns.Contains("ReferenciaSAT") ? dr["ReferenciaSAT"] : DBNull.Value;
                                                NewReciboRow["RazonSocialSAT"] = dr.Table.Columns.Contains("RazonSocialSAT") ? dr["RazonSocialSAT"] : DBNull.Value;
                                                NewReciboRow["PuestoSAT"] = dr.Table.Columns.Contains("PuestoSAT") ? dr["PuestoSAT"] : DBNull.Value;
                                                NewReciboRow["PeriodicidadPagoSAT"] = dr.Table.Columns.Contains("PeriodicidadPagoSAT") ? dr["PeriodicidadPagoSAT"] : DBNull.Value;
                                                NewReciboRow["PaisSAT"] = dr.Table.Columns.Contains("PaisSAT") ? dr["PaisSAT"] : DBNull.Value;
                                                NewReciboRow["NumSeguridadSocialSAT"] = dr.Table.Columns.Contains("NumSeguridadSocialSAT") ? dr["NumSeguridadSocialSAT"] : DBNull.Value;
                                                NewReciboRow["NumEmpleadoSAT"] = dr.Table.Columns.Contains("NumEmpleadoSAT") ? dr["NumEmpleadoSAT"] : DBNull.Value;
                                                NewReciboRow["NoExteriorSAT"] = dr.Table.Columns.Contains("NoExteriorSAT") ? dr["NoExteriorSAT"] : DBNull.Value;
                                                NewReciboRow["NoControlSAT"] = dr.Table.Columns.Contains("NoControlSAT") ? dr["NoControlSAT"] : DBNull.Value;
                                                NewReciboRow["MunicipioSAT"] = dr.Table.Columns.Contains("MunicipioSAT") ? dr["MunicipioSAT"] : DBNull.Value;

                                                NewReciboRow["MonedaSAT"] = dr.Table.Columns.Contains("MonedaSAT") ? dr["MonedaSAT"] : DBNull.Value;
                                                NewReciboRow["LocalidadSAT"] = dr.Table.Columns.Contains("LocalidadSAT") ? dr["LocalidadSAT"] : DBNull.Value;
                                                NewReciboRow["EstadoSAT"] = dr.Table.Columns.Contains("EstadoSAT") ? dr["EstadoSAT"] : DBNull.Value;
                                                NewReciboRow["EmailSAT"] = dr.Table.Columns.Contains("EmailSAT") ? dr["EmailSAT"] : DBNull.Value;
                                                NewReciboRow["DepartamentoSAT"] = dr.Table.Columns.Contains("DepartamentoSAT") ? dr["DepartamentoSAT"] : DBNull.Value;
                                                NewReciboRow["CURPSAT"] = dr.Table.Columns.Contains("CURPSAT") ? dr["CURPSAT"] : DBNull.Value;
                                                NewReciboRow["ConceptoSAT"] = dr.Table.Columns.Contains("ConceptoSAT") ? dr["ConceptoSAT"] : DBNull.Value;

                                                NewReciboRow["ColoniaSAT"] = dr.Table.Columns.Contains("ColoniaSAT") ? dr["ColoniaSAT"] : DBNull.Value;
                                                NewReciboRow["CodigoPostalSAT"] = dr.Table.Columns.Contains("CodigoPostalSAT") ? dr["CodigoPostalSAT"] : DBNull.Value;
                                                NewReciboRow["ClaveSAT"] = dr.Table.Columns.Contains("ClaveSAT") ? dr["ClaveSAT"] : DBNull.Value;
                                                NewReciboRow["CLABESAT"] = dr.Table.Columns.Contains("CLABESAT") ? dr["CLABESAT"] : DBNull.Value;
                                                NewReciboRow["CalleSAT"] = dr.Table.Columns.Contains("CalleSAT") ? dr["CalleSAT"] : DBNull.Value;
                                                NewReciboRow["BancoSAT"] = dr.Table.Columns.Contains("BancoSAT") ? dr["BancoSAT"] : DBNull.Value;
                                                NewReciboRow["CuentaBancariaSAT"] = dr.Table.Columns.Contains("CuentaBancariaSAT") ? dr["CuentaBancariaSAT"] : DBNull.Value;
                                                NewReciboRow["AntiguedadSAT"] = dr.Table.Columns.Contains("AntiguedadSAT") ? dr["AntiguedadSAT"] : DBNull.Value;

                                                NewReciboRow["OrigenRecursoSAT"] = dr.Table.Columns.Contains("OrigenRecursoSAT") ? dr["OrigenRecursoSAT"] : DBNull.Value;
                                                NewReciboRow["OtroPagoConceptoSAT"] = dr.Table.Columns.Contains("OtroPagoConceptoSAT") ? dr["OtroPagoConceptoSAT"] : DBNull.Value;
                                                NewReciboRow["FechaPagoSAT"] = dr.Table.Columns.Contains("FechaPagoSAT") ? dr["FechaPagoSAT"] : DBNull.Value;
                                                NewReciboRow["FechaInicioRelLaboralSAT"] = dr.Table.Columns.Contains("FechaInicioRelLaboralSAT") ? dr["FechaInicioRelLaboralSAT"] : DBNull.Value;
                                                // A present start date of the working relationship
                                                // is rewritten into the same text date format. The
                                                // other dates are copied as they come from the
                                                // dataset.
                                                if (NewReciboRow["FechaInicioRelLaboralSAT"] != DBNull.Value)
                                                {
                                                    NewReciboRow["FechaInicioRelLaboralSAT"] = Convert.ToDateTime(dr["FechaInicioRelLaboralSAT"]).ToString("yyyy-MM-dd H:mm:ss");
                                                }
                                                NewReciboRow["FechaInicialPagoSAT"] = dr.Table.Columns.Contains("FechaInicialPagoSAT") ? dr["FechaInicialPagoSAT"] : DBNull.Value;
                                                NewReciboRow["FechaFinalPagoSAT"] = dr.Table.Columns.Contains("FechaFinalPagoSAT") ? dr["FechaFinalPagoSAT"] : DBNull.Value;
                                                NewReciboRow["IsInGuardataSAT"] = dr.Table.Columns.Contains("IsInGuardataSAT") ? dr["IsInGuardataSAT"] : DBNull.Value;
                                                NewReciboRow["IsCanceledSAT"] = dr.Table.Columns.Contains("IsCanceledSAT") ? dr["IsCanceledSAT"] : DBNull.Value;
                                                NewReciboRow["IdBitacoraSAT"] = dr.Table.Columns.Contains("IdBitacoraSAT") ? dr["IdBitacoraSAT"] : DBNull.Value;
                                                NewReciboRow["ProcesadoSAT"] = dr.Table.Columns.Contains("ProcesadoSAT") ? dr["ProcesadoSAT"] : DBNull.Value;
                                                NewReciboRow["TotalSAT"] = dr.Table.Columns.Contains("TotalSAT") ? dr["TotalSAT"] : DBNull.Value;

                                                NewReciboRow["TipoIncapacidadSAT"] = dr.Table.Columns.Contains("TipoIncapacidadSAT") ? dr["TipoIncapacidadSAT"] : DBNull.Value;
                                                NewReciboRow["TipodeCambioSAT"] = dr.Table.Columns.Contains("TipodeCambioSAT") ? dr["TipodeCambioSAT"] : DBNull.Value;
                                                NewReciboRow["SubtotalSAT"] = dr.Table.Columns.Contains("SubtotalSAT") ? dr["SubtotalSAT"] : DBNull.Value;
                                                NewReciboRow["SalarioDiarioIntegradoSAT"] = dr.Table.Columns.Contains("SalarioDiarioIntegradoSAT") ? dr["SalarioDiarioIntegradoSAT"] : DBNull.Value;
                                                NewReciboRow["SalarioBaseCotAporSAT"] = dr.Table.Columns.Contains("SalarioBaseCotAporSAT") ? dr["SalarioBaseCotAporSAT"] : DBNull.Value;
                                                NewReciboRow["NumDiasPagadosSAT"] = dr.Table.Columns.Contains("NumDiasPagadosSAT") ? dr["NumDiasPagadosSAT"] : DBNull.Value;
                                                NewReciboRow["IVAImporteSAT"] = dr.Table.Columns.Contains("IVAImporteSAT") ? dr["IVAImporteSAT"] : DBNull.Value;
                                                NewReciboRow["ImportePagadoHorasExtraSAT"] = dr.Table.Columns.Contains("ImportePagadoHorasExtraSAT") ? dr["ImportePagadoHorasExtraSAT"] : DBNull.Value;

                                                NewReciboRow["ImporteGravadoSAT"] = dr.Table.Columns.Contains("ImporteGravadoSAT") ? dr["ImporteGravadoSAT"] : DBNull.Value;
                                                NewReciboRow["ImporteExentoSAT"] = dr.Table.Columns.Contains("ImporteExentoSAT") ? dr["ImporteExentoSAT"] : DBNull.Value;
                                                NewReciboRow["HorasExtraSAT"] = dr.Table.Columns.Contains("HorasExtraSAT") ? dr["HorasExtraSAT"] : DBNull.Value;
                                                NewReciboRow["DiasIncapacidadSAT"] = dr.Table.Columns.Contains("DiasIncapacidadSAT") ? dr["DiasIncapacidadSAT"] : DBNull.Value;
                                                NewReciboRow["DiasHorasExtraSAT"] = dr.Table.Columns.Contains("DiasHorasExtraSAT") ? dr["DiasHorasExtraSAT"] : DBNull.Value;
                                                NewReciboRow["DescuentoIncapacidadSAT"] = dr.Table.Columns.Contains("DescuentoIncapacidadSAT") ? dr["DescuentoIncapacidadSAT"] : DBNull.Value;

                                                NewReciboRow["MontoRecursoPropioSAT"] = dr.Table.Columns.Contains("MontoRecursoPropioSAT") ? dr["MontoRecursoPropioSAT"] : DBNull.Value;
                                                NewReciboRow["SubPorcentajeTiempoSAT"] = dr.Table.Columns.Contains("SubPorcentajeTiempoSAT") ? dr["SubPorcentajeTiempoSAT"] : DBNull.Value;
                                                NewReciboRow["AccionValorMercadoSAT"] = dr.Table.Columns.Contains("AccionValorMercadoSAT") ? dr["AccionValorMercadoSAT"] : DBNull.Value;
                                                NewReciboRow["AccionPrecioAlOtorgarseSAT"] = dr.Table.Columns.Contains("AccionPrecioAlOtorgarseSAT") ? dr["AccionPrecioAlOtorgarseSAT"] : DBNull.Value;
                                                NewReciboRow["JubTotalPagadoSAT"] = dr.Table.Columns.Contains("JubTotalPagadoSAT") ? dr["JubTotalPagadoSAT"] : DBNull.Value;
                                                NewReciboRow["JubTotalParcialidadSAT"] = dr.Table.Columns.Contains("JubTotalParcialidadSAT") ? dr["JubTotalParcialidadSAT"] : DBNull.Value;
                                                NewReciboRow["JubMontoDiarioSAT"] = dr.Table.Columns.Contains("JubMontoDiarioSAT") ? dr["JubMontoDiarioSAT"] : DBNull.Value;
                                                NewReciboRow["JubIngresoAcumulableSAT"] = dr.Table.Columns.Contains("JubIngresoAcumulableSAT") ? dr["JubIngresoAcumulableSAT"] : DBNull.Value;
                                                NewReciboRow["JubIngresoNoAcumulableSAT"] = dr.Table.Columns.Contains("JubIngresoNoAcumulableSAT") ? dr["JubIngresoNoAcumulableSAT"] : DBNull.Value;

                                                NewReciboRow["SepTotalPagadoSAT"] = dr.Table.Columns.Contains("SepTotalPagadoSAT") ? dr["SepTotalPagadoSAT"] : DBNull.Value;
                                                NewReciboRow["SepNumAniosServicioSAT"] = dr.Table.Columns.Contains("SepNumAniosServicioSAT") ? dr["SepNumAniosServicioSAT"] : DBNull.Value;
                                                NewReciboRow["SepUltimoSueldoMensOrdSAT"] = dr.Table.Columns.Contains("SepUltimoSueldoMensOrdSAT") ? dr["SepUltimoSueldoMensOrdSAT"] : DBNull.Value;
                                                NewReciboRow["SepIngresoAcumulableSAT"] = dr.Table.Columns.Contains("SepIngresoAcumulableSAT") ? dr["SepIngresoAcumulableSAT"] : DBNull.Value;
                                                NewReciboRow["SepIngresoNoAcumulableSAT"] = dr.Table.Columns.Contains("SepIngresoNoAcumulableSAT") ? dr["SepIngresoNoAcumulableSAT"] : DBNull.Value;

                                                NewReciboRow["OtroPagoImporteSAT"] = dr.Table.Columns.Contains("OtroPagoImporteSAT") ? dr["OtroPagoImporteSAT"] : DBNull.Value;
                                                NewReciboRow["OtroPagoSubsidioCausadoSAT"] = dr.Table.Columns.Contains("OtroPagoSubsidioCausadoSAT") ? dr["OtroPagoSubsidioCausadoSAT"] : DBNull.Value;

                                                NewReciboRow["CompensacionSaldoAFavorSAT"] = dr.Table.Columns.Contains("CompensacionSaldoAFavorSAT") ? dr["CompensacionSaldoAFavorSAT"] : DBNull.Value;
                                                NewReciboRow["CompensacionAnioSAT"] = dr.Table.Columns.Contains("CompensacionAnioSAT") ? dr["CompensacionAnioSAT"] : DBNull.Value;
                                                NewReciboRow["CompensacionRemanenteSalFavSAT"] = dr.Table.Columns.Contains("CompensacionRemanenteSalFavSAT") ? dr["CompensacionRemanenteSalFavSAT"] : DBNull.Value;

                                                NewReciboRow["DeduccionImporteSAT"] = dr.Table.Columns.Contains("DeduccionImporteSAT") ? dr["DeduccionImporteSAT"] : DBNull.Value;

                                                NewReciboRow["ImporteMonetarioSAT"] = dr.Table.Columns.Contains("ImporteMonetarioSAT") ? dr["ImporteMonetarioSAT"] : DBNull.Value;

                                                dtReciboSchema.Rows.Add(NewReciboRow);
                                                oDAL.IdRecibo++;

                                            }





                                            // For later datasets a new maestra and comprobante row
                                            // are built by AddGenericRow from the latest row
                                            // index, and each counter is advanced after its row is
                                            // added. Example: with IdMaestra 3 the new maestra
                                            // becomes row 3 and IdMaestra becomes 4.
                                            if (i > 0)
                                            {
                                                // Ajustar la información de la maestra y comprobante
                                                oDAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows.Add(AddGenericRow(oDAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent, oDAL.IdMaestra - 1));
                                                oDAL.IdMaestra++;
                                                // Agregar el comprobante
                                                oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows.Add(AddGenericRow(oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent, oDAL.IdComprobante - 1));


                                                // Select returns an array, so the concept rows
                                                // appended to the same table inside this loop are
                                                // not visited again. Only the concepts of the
                                                // comprobante being copied, NUM_DOC = IdComprobante
                                                // - 1, are duplicated.
                                                foreach (DataRow dr in oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Select("NUM_DOC=" + (oDAL.IdComprobante - 1).ToString()))
                                                {
                                                    DataRow drConceptosNuevo = oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.NewRow();
                                                    foreach (DataColumn dc in oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Columns)
                                                    {
                                                        drConceptosNuevo[dc.ColumnName] = dr[dc.ColumnName];
                                                    }
                                                    oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Add(drConceptosNuevo);
                                                    oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].BeginEdit();
                                                    // Each copied concept is renumbered to the current
                                                    // IdComprobante, which is the number the new
                                                    // comprobante copy takes once the counter is
                                                    // advanced below.
                                                    oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1]["NUM_DOC"] = oDAL.IdComprobante;
                                                    oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].EndEdit();
                                                }

                                                // After the increment, row IdComprobante - 1 is the
                                                // new copy. It is pointed at the maestra row just
                                                // added and given the index-suffixed UUID, for
                                                // example U-1.
                                                oDAL.IdComprobante++;
                                                oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oDAL.IdComprobante - 1].BeginEdit();
                                                oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oDAL.IdComprobante - 1]["IdgMaestraSAT"] = oDAL.IdMaestra - 1;
                                                oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oDAL.IdComprobante - 1]["UUIDSAT"] = string.Format("{0}-{1}", oMaestra.uuid, i.ToString());
                                                oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oDAL.IdComprobante - 1].EndEdit();
                                            }

                                            // The latest maestra row takes the payroll values: the
                                            // first dataset updates the row built by
                                            // BuildDataSATBooks, and later datasets update their
                                            // own copy.
                                            oDAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oDAL.IdMaestra - 1].BeginEdit();
                                            oDAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oDAL.IdMaestra - 1]["ClaveNominaSAT"] = ClaveNominaSAT;
                                            // TipoNominaSAT is taken from the first concept's
                                            // description, so the payroll branch needs at least
                                            // one concept.
                                            oDAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oDAL.IdMaestra - 1]["TipoNominaSAT"] = oComprobanteActual.Conceptos[0].descripcion;
                                            oDAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oDAL.IdMaestra - 1]["FechaPagoSAT"] = FechaPagoSAT;
                                            oDAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oDAL.IdMaestra - 1]["PeriodicidadPagoSAT"] = PeriodicidadPagoSAT;
                                            if (i > 0)
                                            {
                                                oDAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oDAL.IdMaestra - 1]["UUIDSAT"] = string.Format("{0}-{1}", oMaestra.uuid, i.ToString());
                                            }
                                            oDAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oDAL.IdMaestra - 1]["TotalSAT"] = TotalSAT;
                                            oDAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oDAL.IdMaestra - 1]["SubtotalSAT"] = SubtotalSAT;
                                            oDAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oDAL.IdMaestra - 1]["DescuentoSAT"] = DescuentoSAT;
                                            oDAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oDAL.IdMaestra - 1].EndEdit();

                                            // The comprobante totals are overwritten with the
                                            // payroll totals so that they match the maestra row
                                            // updated just above.
                                            oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oDAL.IdComprobante - 1].BeginEdit();
                                            oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oDAL.IdComprobante - 1]["TotalSAT"] = TotalSAT;
                                            oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oDAL.IdComprobante - 1]["SubtotalSAT"] = SubtotalSAT;
                                            oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oDAL.IdComprobante - 1]["DescuentoSAT"] = DescuentoSAT;
                                            oDAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oDAL.IdComprobante - 1].EndEdit();

                                            // i is advanced once per dataset and feeds the clave
                                            // suffix, the UUID suffix and the NumCpto choice.
                                            i++;
                                        }
                                    }
                                }

                                #endregion

                                // Only a valid file that completed every step reaches this point,
                                // so this list decides whether the batch is inserted and which
                                // UUIDs are marked imported.
                                UUIDsProcesados.Add(UUIDActivo);





                                if (!string.IsNullOrEmpty(oMaestra.XML))
                                {
                                    // Catalog data is taken from the XML text only when at least
                                    // one import switch is on, and it is collected per file here
                                    // but written once per batch.
                                    if (UtilImport.ImportClient || UtilImport.ImportProduct || UtilImport.ImportSupplier || UtilImport.ImportSupplierProduct || UtilImport.ImportEmployee || UtilImport.ImportEmployeeConcept)
                                        UtilImport.ReadXML(oMaestra.XML, 0);
                                }

                                #endregion
                            }
                        }
                        catch (Exception ex)
                        {
                            // The message is cut to 400 characters and escaped for SQL. The
                            // literal comparisons in the finally block rely on the duplicate
                            // message coming through this step unchanged.
                            MensajeError = Funciones.sqlEscape(Funciones.StringLimit(ex.Message, 400, "..."));
                            // Failed UUIDs are gathered for the batch. Their individual status is
                            // reported from the finally block.
                            UUIDsProcesadosERRORES.Add(UUIDActivo);
                        }
                        finally
                        {
                            if (isReadOnlyDelete)
                            {
                                // The error folder always sits under the issued-invoices setting,
                                // as reloaded for this batch, for both issued and received
                                // imports, and it is created on first use.
                                string DirFoldErrores = $@"{ConfGeneralInfo.FolderFacturasEmitidas}\ERRORES_IMPORTAR\";
                                if (!Directory.Exists(DirFoldErrores))
                                    Directory.CreateDirectory(DirFoldErrores);

                                string FullNameCopyInvalid = Path.Combine(DirFoldErrores, $"{UUIDActivo}.xml");
                                // A previous error copy with the same name is removed first,
                                // because File.Move throws when the destination file already
                                // exists.
                                if (File.Exists(FullNameCopyInvalid))
                                    File.Delete(FullNameCopyInvalid);

                                // A successful, invalid or duplicate file is deleted unless
                                // KeepFiles. Any other error moves the file into the error folder.
                                if (string.IsNullOrEmpty(MensajeError) || MensajeError == "El comprobante ya existe")
                                {
                                    //Eliminar el archivo XML si no se va a conservar copia (KeepFiles)
                                    if (!KeepFiles && File.Exists(ArchivoAnalizar))
                                        File.Delete(ArchivoAnalizar);
                                }
                                else
                                {
                                    if (File.Exists(ArchivoAnalizar))
                                        File.Move(ArchivoAnalizar, FullNameCopyInvalid);
                                }
                                // For real errors the message gets the error-copy path. Example:
                                // "Error X [D:\XML\ERRORES_IMPORTAR\U.xml]". The duplicate message
                                // stays bare so the comparison below still matches it.
                                if (!string.IsNullOrEmpty(MensajeError) && MensajeError != "El comprobante ya existe")
                                {
                                    MensajeError = $"{MensajeError} [{FullNameCopyInvalid}]";
                                }

                                if (!string.IsNullOrEmpty(MensajeError))
                                {
                                    // Only files with a message get a per-file status here: true
                                    // for duplicates, false for other errors. Successful files are
                                    // updated together after the batch insert.
                                    UpdateSATProcessCFDI(
                                        (MensajeError == "El comprobante ya existe") ? true : false,
                                        MensajeError, UUIDActivo);
                                }
                            }
                            else
                            {
                                //El archivo no existe
                                UpdateSATProcessCFDI(false, MensajeError, UUIDActivo);
                            }

                            // Every file gets a bitácora row, whatever the outcome. IdgMaestraSAT
                            // is filled only when the file raised no error and built a maestra,
                            // and then it points to the last maestra row built.
                            DataRow drBitacora = oDAL.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent.NewRow();
                            // Bitácora rows are numbered within the batch by IdBitacora, which is
                            // advanced after each row just like the other Id counters.
                            drBitacora["NUM_DOC"] = oDAL.IdBitacora;
                            if (string.IsNullOrEmpty(MensajeError) && oMaestra != null)
                                drBitacora["IdgMaestraSAT"] = oDAL.IdMaestra - 1;
                            drBitacora["CVE_BLOQ"] = oDAL.Cve_Bitacora;
                            drBitacora["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            drBitacora["USUARIO"] = gUsuario.Iniciales;
                            drBitacora["NUMDOCPADRE"] = 0;
                            drBitacora["BLQPADRE"] = 0;
                            drBitacora["CONT_ENC"] = 1;
                            // FileNameSAT uses UUIDActivo, which for a parsed file is the XML's
                            // UUID. FullFileNameSAT keeps the path actually opened.
                            drBitacora["FileNameSAT"] = $"{UUIDActivo}.xml";
                            drBitacora["FechaImportacionSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            drBitacora["FullFileNameSAT"] = ArchivoAnalizar;
                            if (oMaestra != null)
                            {
                                drBitacora["XMLSAT"] = (string.IsNullOrEmpty(oMaestra.XML)) ? "" : oMaestra.XML;
                                // An empty or unknown origin is stored as "Desconocido", and files
                                // without a maestra get an empty XML text.
                                drBitacora["OrigenSAT"] = (string.IsNullOrEmpty(oMaestra.Origen)) ? "Desconocido" : oMaestra.Origen;
                            }
                            else
                            {
                                drBitacora["XMLSAT"] = "";
                                drBitacora["OrigenSAT"] = "Desconocido";
                            }
                            drBitacora["FechaDeEventoSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            drBitacora["gUsuarioSAT"] = gUsuario.Login;
                            drBitacora["EventoSAT"] = "Importación";
                            oDAL.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent.Rows.Add(drBitacora);
                            oDAL.IdBitacora++;
                        }
                    }

                    // The batch is written only when at least one file succeeded. The statuses of
                    // failed files were already reported one by one in the finally blocks.
                    string MssgInsert = (UUIDsProcesados.Count > 0) ? oDAL.InsertBooksSAT() : string.Empty;

                    if (UUIDsProcesados.Count > 0)
                    {
                        // All imported UUIDs of the batch are updated in one call. If the insert
                        // returned a message, every one of them is marked not imported with that
                        // message.
                        if (string.IsNullOrEmpty(MssgInsert))
                            oDAL.SetCFDIStatusByUUIDs(SesionId, GetUUIDsAsString(UUIDsProcesados), true, string.Empty);
                        else
                            oDAL.SetCFDIStatusByUUIDs(SesionId, GetUUIDsAsString(UUIDsProcesados), false, MssgInsert);
                    }

                    if (UUIDsProcesados.Count > 0)
                    {
                        // One bitácora entry per batch records "OK" or the insert message, and
                        // only for batches with at least one imported UUID.
                        if (string.IsNullOrEmpty(MssgInsert))
                            oDAL.InsertBitacoraSAT("OK");
                        else
                            oDAL.InsertBitacoraSAT(MssgInsert);
                    }

                    // ImportData runs after every pass, including passes with an empty batch, and
                    // writes what ReadXML gathered from this batch.
                    UtilImport.ImportData();

                    //Actualizar el CFDI cancelado
                    if (UUIDsCanceladosStatus.Count > 0)
                    {
                        // Cancellation is applied after the insert, so UUIDs from this batch are
                        // already in the maestra when their cancelled state is set.
                        UpdatagMaestraCancelado(UUIDsCanceladosStatus);
                    }

                    //Si estamos buscando CFDIs Recibidos entonces buscar los CFDIS que se hayan detectado como cancelados en la alerta
                    if (CFDIType == CLS_SATProcess.CFDIType.Received)
                    {
                        //Obtenemos los cfdi Cancelados de la Alerta
                        DataTable dtCanceladosRecibidos = DALSAT.GetComprobanteCancelado(SesionId);
                        // For received CFDIs, the cancellations detected for this session are also
                        // fetched and saved after every batch.
                        DALSAT.Save4(dtCanceladosRecibidos);
                    }

                    //Si el número de archivos buscados es igual o mayor al máximo entonces creamos un nuevo proceso
                    if (ContFilesProcessed >= MaxFilesForProcess)
                    {
                        // Once the file count reaches the limit, a new import process is started
                        // for the same session and type. The check runs only after a whole batch,
                        // so a run can pass the limit by up to one batch: with a limit of 1000 and
                        // batches of 300, it stops at 1200.
                        CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
                        CLS_SATProcess.CurrentSettings.Id = SesionId;

                        if (CFDIType == CLS_SATProcess.CFDIType.Invoice)
                            CLS_SATProcess.LaunchImport();

                        if (CFDIType == CLS_SATProcess.CFDIType.Received)
                            CLS_SATProcess.LaunchImportReceived();

                        // Throwing MssgProcessNew ends this run through the outer catch. The
                        // finally block recognizes the text and skips closing the process, since
                        // the new one continues it.
                        throw new Exception(MssgProcessNew);
                    }

                    //Obtenemos el estatus de los procesos
                    DataTable dt = CargarStatusProcesos();
                    // The status flags are refreshed after the batch, so the loop condition uses
                    // the latest search and download state.
                    TerminoDescargas = Convert.ToBoolean(dt.Rows[0]["DownloadFinished"]);
                    TerminoBusqueda = Convert.ToBoolean(dt.Rows[0]["SearchFinished"]);

                    if (ContArchivos == 0)
                    {
                        // An empty batch while search or download is still running waits 10
                        // seconds before polling again. A non-empty batch loops immediately.
                        Thread.Sleep(10000); //10 Seg.
                    }
                }

            }
            catch (Exception ex)
            {
                // The error text is prefixed with the method name and escaped. The hand-off
                // message is then found inside it with Contains rather than compared for equality.
                ErrorMssg = Funciones.sqlEscape($"ImportXMLSAT_Bulk:{ex.Message}");
            }
            finally
            {
                // The process is closed with its error state for every ending except the hand-off.
                // A normal finish passes an empty or unchanged ErrorMssg.
                if (!ErrorMssg.Contains(MssgProcessNew))
                {
                    UpdateImportSATProcess(SesionId, (int)CFDIType, ErrorMssg);
                    if (!string.IsNullOrEmpty(ErrorMssg))
                    {
                        // Non-empty errors are also appended to the session's process messages.
                        CLS_SATProcess_DAL.AddMssgToProcess(SesionId, ErrorMssg);
                    }
                }
            }
        }
    }

}
