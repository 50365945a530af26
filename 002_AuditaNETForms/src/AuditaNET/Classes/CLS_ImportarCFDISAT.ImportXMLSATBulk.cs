/*
 * Imports the SAT CFDI XML files downloaded for one session, in batches, and turns each file into
 * rows of in-memory data tables ("books") that a single data-access object inserts at the end of
 * each batch. Setup resolves the folders, table schemas, book ids and process switches once. The
 * loop then asks the DAL for the next batch of UUIDs and parses each 3.2 or 3.3 file; a 4.0 file
 * is only logged. It splits payment and payroll CFDIs into several rows, settles the file on disk
 * and writes a bitacora row. After each batch it inserts, updates statuses, imports catalogs and
 * cancellations, then either relaunches the import or polls again.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using System.IO;
using System.Data;
using System.Xml;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using cfdv3_2 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using cfdv3_3 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.EVRERA.BackgroundTask;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA;

namespace AuditaNET.Classes
{
    internal partial class CLS_ImportarCFDISAT
    {
        /// <summary>
        /// CFDIType picks the folder to read: Invoice reads the issued-invoices folder and any
        /// other value the received one. It is also passed as an integer to the DAL queries and
        /// status updates. Nothing is returned. The outcome is reported through per-CFDI status
        /// updates, the ErrorMssg field and the fields ContFilesProcessed, TerminoDescargas and
        /// TerminoBusqueda, which are updated as batches run.
        /// </summary>
        private void ImportXMLSAT_Bulk(CLS_SATProcess.CFDIType CFDIType)
        {
            // Outer try: any exception that escapes the per-file handling lands in the catch
            // below, which turns it into ErrorMssg. That includes the deliberate MssgProcessNew
            // exception thrown when the file quota is reached. The finally then decides whether
            // the import process record is closed.
            try
            {
                // True only when the configured license serial contains this literal. It gates the
                // AddendaNumOrdenSAT schema, its book lookup, its place in the book list and its
                // per-file extraction. It is also handed to the DAL and to the gMaestra BAL, so
                // all three follow the same rule.
                Boolean isMISATIX = LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial.Contains("CLNT-XX00-0000-000");
                // This one DAL instance lives for the whole call. It carries the book ids and
                // table names set below, the per-batch BooksList and the running Id counters, and
                // it performs the batch insert and the status and bitacora updates.
                CLS_SATProcess_DAL oSATProcess_DAL = new CLS_SATProcess_DAL() { IsMISATIX = isMISATIX };
                CLS_BitacoraInfo oBitacoraInfo = new CLS_BitacoraInfo();
                CLS_gMaestraInfo oMaestraInfo = new CLS_gMaestraInfo();
                CLS_gMaestraSAT_BAL gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                gMaestraSAT_BAL.SetIsMisatix(isMISATIX);
                CLS_gMaestraSAT_DAL gMaestraSAT_DAL = new CLS_gMaestraSAT_DAL();
                CLS_CompaniaBAL oCompaniaBAL = new CLS_CompaniaBAL();
                // Company data is read once and shared by every XML reader created per file and by
                // the catalog importer built below.
                CLS_CompaniaInfo FacturakInfo = oCompaniaBAL.GetCompaniaInfo();
                // Configuration is loaded here for the folder paths and reloaded at the start of
                // every batch. Changes made while the loop runs therefore reach the per-file
                // parsing and the error-folder path.
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                List<CLS_AgrupacionesInfo> oAgrupacionesList;
                List<CLS_CompConInfo> oCompConList;
                // Groupings and company-concept lists are loaded once and handed to every
                // CLS_IoXML_BAL instance built per file, so they are not re-queried per CFDI.
                oAgrupacionesList = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();
                oCompConList = new CLS_ComConBAL().GetEntityObjects();

                // These holders start as empty instances and are reassigned inside the parsing
                // branches only when their condition holds: the MISATIX flag for the order-number
                // addenda, and the configuration switch for the fuel statement. Whatever they hold
                // is what BuildDataSATBooks receives.
                CLS_AddendaNumOrden_Info oAddendaNumOrden = new CLS_AddendaNumOrden_Info();
                CLS_ValesDeDespensa_Info oComplementoValesDeDespensa = new CLS_ValesDeDespensa_Info();
                CLS_EstadoDeCuentaCombustibleInfo oEstadoDeCuentaCombustibleInfo = new CLS_EstadoDeCuentaCombustibleInfo();

                // Each folder is resolved the same way. When the configured value equals the
                // default relative path, it is anchored at the process's current directory;
                // otherwise it is used as given. The session id is then appended as a subfolder.
                // Example: current directory C:\App, session 42 and the default setting give
                // C:\App\Importacion xml\FacturasEmitidas\42\.
                FacturasEmitidasDir = ConfGeneralInfo.FolderFacturasEmitidas == @"Importacion xml\FacturasEmitidas"
                    ? Environment.CurrentDirectory + "\\" + ConfGeneralInfo.FolderFacturasEmitidas + @"\" + SesionId.ToString() + @"\"
                    : ConfGeneralInfo.FolderFacturasEmitidas + @"\" + SesionId.ToString() + @"\";
                FacturasRecibidasDir = ConfGeneralInfo.FolderFacturasRecibidas == @"Importacion xml\FacturasRecibidas"
                    ? Environment.CurrentDirectory + "\\" + ConfGeneralInfo.FolderFacturasRecibidas + @"\" + SesionId.ToString() + @"\"
                    : ConfGeneralInfo.FolderFacturasRecibidas + @"\" + SesionId.ToString() + @"\";
                RetencionesEmitidasDir = ConfGeneralInfo.FolderRetencionesEmitidas == @"Importacion xml\RetencionesEmitidas"
                    ? Environment.CurrentDirectory + "\\" + ConfGeneralInfo.FolderRetencionesEmitidas + @"\" + SesionId.ToString() + @"\"
                    : ConfGeneralInfo.FolderRetencionesEmitidas + @"\" + SesionId.ToString();
                RetencionesRecibidasDir = ConfGeneralInfo.FolderRetencionesRecibidas == @"Importacion xml\RetencionesRecibidas"
                    ? Environment.CurrentDirectory + "\\" + ConfGeneralInfo.FolderRetencionesRecibidas + @"\" + SesionId.ToString() + @"\"
                    : ConfGeneralInfo.FolderRetencionesRecibidas + @"\" + SesionId.ToString() + @"\";


                // Only the issued or received invoice folder is used to build file paths here. The
                // trailing backslash kept in the folder string makes DirectoryInfo.FullName end
                // with a separator, which is what lets the paths below be formed by plain
                // concatenation of folder, UUID and ".xml".
                DirectoryInfo dirInfoEnviado = new DirectoryInfo(FacturasEmitidasDir);
                DirectoryInfo dirInfoRecivido = new DirectoryInfo(FacturasRecibidasDir);
                DirectoryInfo dirInfo = CFDIType == CLS_SATProcess.CFDIType.Invoice ? dirInfoEnviado : dirInfoRecivido;

                // Schemas are fetched once, before the loop, and wrapped again for every batch
                // through AddDTToProcess. The second argument selects a table of the book: "1" is
                // used for every header book, and "2" for the detail tables that appear below as
                // the gComprobanteSATDET and ValesDeDespensaSATDET entries.
                DataTable dtSchemagMaestra = gMaestraSAT_BAL.GetTableSchema("gMaestraSat", "1");
                DataTable dtSchemagComprobante = gMaestraSAT_BAL.GetTableSchema("gComprobanteSATENC", "1"); 
                DataTable dtSchemagComprobanteDET = gMaestraSAT_BAL.GetTableSchema("gComprobanteSATENC", "2");
                DataTable dtSchemaImpuestosT = gMaestraSAT_BAL.GetTableSchema("Aud_ImpuestosTraslados", "1");
                DataTable dtSchemaImpuestosR = gMaestraSAT_BAL.GetTableSchema("Aud_ImpuestosRetenciones", "1");
                DataTable dtSchemagPagoSAT = gMaestraSAT_BAL.GetTableSchema("ComplementosPagosPagoSAT", "1");
                DataTable dtSchemagPagoDoctoSAT = gMaestraSAT_BAL.GetTableSchema("ComplementosPagosDoctoRelacionadoSAT", "1");
                DataTable dtSchemagPagoImpuestoSAT = gMaestraSAT_BAL.GetTableSchema("ComplementosPagosImpuestosSAT", "1");
                DataTable dtSchemagPagoTrasladoSAT = gMaestraSAT_BAL.GetTableSchema("ComplementosPagosTrasladoSAT", "1");
                DataTable dtSchemagPagoRetencionSAT = gMaestraSAT_BAL.GetTableSchema("ComplementosPagosRetencionSAT", "1");
                DataTable dtSchemagBitacoraSAT = gMaestraSAT_BAL.GetTableSchema("gBitacoraSAT", "1");
                // Besides going into the book list, this receipts schema table is written to
                // directly when payroll receipts are expanded. Its rows are numbered with the
                // DAL's IdRecibo counter.
                DataTable dtSchemagRecibosSAT = gMaestraSAT_BAL.GetTableSchema("gRecibosSAT", "1");
                DataTable dtSchemagComercioExteriorSAT = gMaestraSAT_BAL.GetTableSchema("ComercioExteriorSAT", "1");
                DataTable dtSchemagComercioExteriorMercanciaSAT = gMaestraSAT_BAL.GetTableSchema("ComercioExteriorMercanciaSAT", "1");
                DataTable dtSchemagMercanciaDescripcionEspecificaSAT = gMaestraSAT_BAL.GetTableSchema("MercanciaDescripcionEspecificaSAT", "1");
                DataTable dtSchemaImpuestoProducto = gMaestraSAT_BAL.GetTableSchema("Aud_ImpuestoProducto", "1");
                
                // Stays null unless the MISATIX flag is set. It is only added to the book list
                // under the same condition, so the null is not wrapped into a book.
                DataTable dtSchemagNumOrden = null;
                if (isMISATIX)
                {
                    dtSchemagNumOrden = gMaestraSAT_BAL.GetTableSchema("AddendaNumOrdenSAT", "1");
                }
                DataTable dtSchemagValesDeDespensaSAT = gMaestraSAT_BAL.GetTableSchema("ValesDeDespensaSAT", "1");
                DataTable dtSchemagValesDeDespensaSAT_DET = gMaestraSAT_BAL.GetTableSchema("ValesDeDespensaSAT", "2");
                DataTable dtSchemagEstadoDeCuentaCombustibleSAT = gMaestraSAT_BAL.GetTableSchema("EstadoDeCuentaCombustibleSAT", "1");

                CLS_Book oBooksBAL = new CLS_Book();
                CLS_BookInfo oBookInfo = new CLS_BookInfo();

                // Each lookup copies the book's id (later written as CVE_BLOQ and used as the
                // Cve_* keys) and its physical table names onto the DAL. oBookInfo is reused for
                // every lookup, so each group of assignments must directly follow its own GetBook
                // call. The comprobante book supplies both header and detail table names from one
                // lookup.
                oBookInfo = oBooksBAL.GetBook("gMaestraSat");
                oSATProcess_DAL.Cve_Maestra = oBookInfo.Id;
                oSATProcess_DAL.MaestraTableName = oBookInfo.HeaderTableName;
                oBookInfo = oBooksBAL.GetBook("gComprobanteSATENC");
                oSATProcess_DAL.Cve_Comprobante = oBookInfo.Id;
                oSATProcess_DAL.ComprobanteTableName = oBookInfo.HeaderTableName;
                oSATProcess_DAL.ComprobanteDETTableName = oBookInfo.DetailTableName;
                oBookInfo = oBooksBAL.GetBook("Aud_ImpuestosTraslados");
                oSATProcess_DAL.Cve_ImpuestoTras = oBookInfo.Id;
                oSATProcess_DAL.ImpuestoTrasTableName = oBookInfo.HeaderTableName;
                oBookInfo = oBooksBAL.GetBook("Aud_ImpuestosRetenciones");
                oSATProcess_DAL.Cve_ImpuestoRet = oBookInfo.Id;
                oSATProcess_DAL.ImpuestoRetTableName = oBookInfo.HeaderTableName;
                oBookInfo = oBooksBAL.GetBook("ComplementosPagosPagoSAT");
                oSATProcess_DAL.Cve_Pago = oBookInfo.Id;
                oSATProcess_DAL.PagoTableName = oBookInfo.HeaderTableName;
                oBookInfo = oBooksBAL.GetBook("ComplementosPagosDoctoRelacionadoSAT");
                oSATProcess_DAL.Cve_PagoDocto = oBookInfo.Id;
                oSATProcess_DAL.PagoDoctoTableName = oBookInfo.HeaderTableName;
                oBookInfo = oBooksBAL.GetBook("ComplementosPagosImpuestosSAT");
                oSATProcess_DAL.Cve_PagoImpuesto = oBookInfo.Id;
                oSATProcess_DAL.PagoImpuestoTableName = oBookInfo.HeaderTableName;
                oBookInfo = oBooksBAL.GetBook("ComplementosPagosTrasladoSAT");
                oSATProcess_DAL.Cve_PagoTras = oBookInfo.Id;
                oSATProcess_DAL.PagoTrasTableName = oBookInfo.HeaderTableName;
                oBookInfo = oBooksBAL.GetBook("ComplementosPagosRetencionSAT");
                oSATProcess_DAL.Cve_PagoRet = oBookInfo.Id;
                oSATProcess_DAL.PagoRetTableName = oBookInfo.HeaderTableName;
                oBookInfo = oBooksBAL.GetBook("gRecibosSAT");
                oSATProcess_DAL.Cve_Recibo = oBookInfo.Id;
                oSATProcess_DAL.ReciboTableName = oBookInfo.HeaderTableName;
                oBookInfo = oBooksBAL.GetBook("gBitacoraSAT");
                oSATProcess_DAL.Cve_Bitacora = oBookInfo.Id;
                oSATProcess_DAL.BitacoraTableName = oBookInfo.HeaderTableName;
                oBookInfo = oBooksBAL.GetBook("ComercioExteriorSAT");
                oSATProcess_DAL.Cve_ComercioExteriorSAT = oBookInfo.Id;
                oSATProcess_DAL.ComercioExteriorSATTableName = oBookInfo.HeaderTableName;
                oBookInfo = oBooksBAL.GetBook("ComercioExteriorMercanciaSAT");
                oSATProcess_DAL.Cve_ComercioExteriorMercanciaSAT = oBookInfo.Id;
                oSATProcess_DAL.ComercioExteriorMercanciaSATTableName = oBookInfo.HeaderTableName;
                oBookInfo = oBooksBAL.GetBook("MercanciaDescripcionEspecificaSAT");
                oSATProcess_DAL.Cve_MercanciaDescripcionEspecificaSAT = oBookInfo.Id;
                oSATProcess_DAL.MercanciaDescripcionEspecificaSATTableName = oBookInfo.HeaderTableName;
                oBookInfo = oBooksBAL.GetBook("Aud_ImpuestoProducto");
                oSATProcess_DAL.Cve_ImpuestoProducto = oBookInfo.Id;
                oSATProcess_DAL.ImpuestoProductoTableName = oBookInfo.HeaderTableName;
                if (isMISATIX)
                {
                    oBookInfo = oBooksBAL.GetBook("AddendaNumOrdenSAT");
                    oSATProcess_DAL.Cve_numOrden = oBookInfo.Id;
                    oSATProcess_DAL.numOrdenTableName = oBookInfo.HeaderTableName;
                }
                // The vales de despensa header and detail share one book id; only the table names
                // differ between them.
                oBookInfo = oBooksBAL.GetBook("ValesDeDespensaSAT");
                oSATProcess_DAL.Cve_ValesDeDespensa = oBookInfo.Id;
                oSATProcess_DAL.ValesDeDespensaTableName = oBookInfo.HeaderTableName;
                oSATProcess_DAL.Cve_ValesDeDespensaDET = oBookInfo.Id;
                oSATProcess_DAL.ValesDeDespensaTableNameDET = oBookInfo.DetailTableName;
                oBookInfo = oBooksBAL.GetBook("EstadoDeCuentaCombustibleSAT");
                oSATProcess_DAL.Cve_EstadoDeCuentaCombustible = oBookInfo.Id;
                oSATProcess_DAL.EstadoDeCuentaCombustibleTableName = oBookInfo.HeaderTableName;

                // Row 0 of the process status table holds the session's switches. The six import
                // flags are copied both into the AutoImmport* fields and into UtilImport.
                // DownloadFinished and SearchFinished seed the loop condition and are re-read
                // after each batch. KeepFiles decides whether imported XMLs are deleted. A DBNull
                // in any of these columns makes Convert.ToBoolean throw, and that ends the run
                // through the outer catch.
                DataRow dr = CargarStatusProcesos().Rows[0];
                AutoImmportClient = Convert.ToBoolean(dr["ImportClients"]);
                AutoImmportSupplier = Convert.ToBoolean(dr["ImportSuppliers"]);
                AutoImmportTrabajador = Convert.ToBoolean(dr["ImportEmployes"]);
                AutoImmportProduct = Convert.ToBoolean(dr["ImportProducts"]);
                AutoImportSupplierProduct = Convert.ToBoolean(dr["ImportSuplierProduct"]);
                AutoImportTrabajadorProduct = Convert.ToBoolean(dr["ImportEmployesProduct"]);
                TerminoDescargas = Convert.ToBoolean(dr["DownloadFinished"]);
                TerminoBusqueda = Convert.ToBoolean(dr["SearchFinished"]);
                Boolean KeepFiles = Convert.ToBoolean(dr["KeepFiles"]);

                // UtilImport gathers client, product, supplier and employee data from each
                // imported XML through ReadXML. It writes that data in ImportData at the end of
                // every batch. Its flags mirror the status row read just above.
                UtilImport = new CLS_UtilImport()
                {
                    CallBack = new CLS_BackgroundCallBack(),
                    CompanyInfo = FacturakInfo,
                    ImportClient = Convert.ToBoolean(dr["ImportClients"]),
                    ImportProduct = Convert.ToBoolean(dr["ImportProducts"]),
                    ImportSupplier = Convert.ToBoolean(dr["ImportSuppliers"]),
                    ImportSupplierProduct = Convert.ToBoolean(dr["ImportSuplierProduct"]),
                    ImportEmployee = Convert.ToBoolean(dr["ImportEmployes"]),
                    ImportEmployeeConcept = Convert.ToBoolean(dr["ImportEmployesProduct"]),
                };

                // Called once before the loop, with the same BAL instance, so whatever it prepares
                // is in place for every batch.
                InicializarBooksAdicionales(gMaestraSAT_BAL);

                // Recreated at the start of each batch. They hold the UUIDs whose rows were built,
                // those that failed, and cancelled UUIDs paired with their cancellation date. The
                // date is an empty string when it is DBNull.
                List<String> listUUIDsSuccess = new List<String>();
                List<String> listUUIDsError = new List<string>();
                List<string[]> listUUIDsCanceled = new List<string[]>();
                // Starting contFiles at 1 forces the first pass. The loop continues while the
                // search or the download is unfinished or the last batch returned files, so it
                // ends only once both flags are true and a batch comes back empty. Example: both
                // flags true and 0 rows ends the loop after that pass; flags false and 0 rows
                // sleeps ten seconds and polls again.
                Int32 contFiles = 1;
                while (!TerminoBusqueda || !TerminoDescargas || contFiles > 0)
                {
                    // A fresh book list is built for each batch, so rows handed to the previous
                    // insert are not resubmitted through it. The BookName strings given here are
                    // the keys later passed to BooksList.Find. Renaming one makes Find return null
                    // in the payroll duplication and bitacora code, which then throws.
                    oSATProcess_DAL.BooksList = new List<CLS_SATProcess_DAL.SATBooks>();
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemagMaestra, "gMaestraSat"));
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemagComprobante, "gComprobanteSATENC"));
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemagComprobanteDET, "gComprobanteSATDET"));
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemaImpuestosT, "Aud_ImpuestosTraslados"));
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemaImpuestosR, "Aud_ImpuestosRetenciones"));
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemagPagoSAT, "ComplementosPagosPago"));
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemagPagoDoctoSAT, "ComplementosPagosDoctoRelacionado"));
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemagPagoImpuestoSAT, "ComplementosPagosImpuestos"));
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemagPagoTrasladoSAT, "ComplementosPagosTraslado"));
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemagPagoRetencionSAT, "ComplementosPagosRetencion"));
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemagRecibosSAT, "gRecibosSAT"));
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemagBitacoraSAT, "gBitacoraSAT"));
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemagComercioExteriorSAT, "ComercioExteriorSAT"));
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemagComercioExteriorMercanciaSAT, "ComercioExteriorMercanciaSAT"));
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemagMercanciaDescripcionEspecificaSAT, "MercanciaDescripcionEspecificaSAT"));
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemaImpuestoProducto, "Aud_ImpuestoProducto"));

                    // The addenda book is only present for the flagged license, matching the
                    // schema and the book id loaded earlier under the same check.
                    if (isMISATIX)
                    {
                        oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemagNumOrden, "AddendaNumOrdenSAT"));
                    }
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemagValesDeDespensaSAT, "ValesDeDespensaSAT"));
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemagValesDeDespensaSAT_DET, "ValesDeDespensaSATDET"));
                    oSATProcess_DAL.BooksList.Add(AddDTToProcess(dtSchemagEstadoDeCuentaCombustibleSAT, "EstadoDeCuentaCombustibleSAT"));

                    // Ids restart at zero every batch. Later code treats Rows[IdX - 1] of a book's
                    // table as the last row added for the current CFDI. That holds because
                    // numbering and row positions both start at zero in the freshly wrapped
                    // tables.
                    oSATProcess_DAL.IdMaestra = 0;
                    oSATProcess_DAL.IdComprobante = 0;
                    oSATProcess_DAL.IdImpuestoTras = 0;
                    oSATProcess_DAL.IdImpuestoRet = 0;
                    oSATProcess_DAL.IdPago = 0;
                    oSATProcess_DAL.IdPagoDocto = 0;
                    oSATProcess_DAL.IdPagoImpuesto = 0;
                    oSATProcess_DAL.IdPagoRet = 0;
                    oSATProcess_DAL.IdPagoTras = 0;
                    oSATProcess_DAL.IdRecibo = 0;
                    oSATProcess_DAL.IdBitacora = 0;
                    oSATProcess_DAL.IdComercioExteriorSAT = 0;
                    oSATProcess_DAL.IdComercioExteriorMercanciaSAT = 0;
                    oSATProcess_DAL.IdMercanciaDescripcionEspecificaSAT = 0;
                    oSATProcess_DAL.IdImpuestoProducto = 0;
                    oSATProcess_DAL.IdnumOrden = 0;
                    oSATProcess_DAL.IdValesDeDespensa = 0;
                    oSATProcess_DAL.IdValesDeDespensaDET = 0;
                    oSATProcess_DAL.IdEstadoDeCuentaCombustible = 0;
                    listUUIDsSuccess = new List<String>();
                    listUUIDsError = new List<string>();
                    listUUIDsCanceled = new List<string[]>();


                    // Full paths of the batch's XML files, one per row returned by the DAL, built
                    // from the UUID column and the selected folder.
                    List<String> uuids = new List<string>();

                    //FILES TO WATCH
                    DataTable dtCFDIsDownloaded = oSATProcess_DAL.GetDownloadedCFDIs(SesionId, (Int32)CFDIType, MaxFilesByBulk);

                    // The DAL returns at most MaxFilesByBulk downloaded CFDIs of this type for the
                    // session. A null table counts as an empty batch. contFiles drives both the
                    // loop condition and the idle sleep at the end of the pass.
                    if (dtCFDIsDownloaded != null)
                    {
                        contFiles = dtCFDIsDownloaded.Rows.Count;
                    }
                    else
                    {
                        contFiles = 0;
                    }

                    if (contFiles > 0)
                    {
                        foreach (DataRow drFile in dtCFDIsDownloaded.Rows)
                        {
                            uuids.Add(string.Format("{0}{1}.xml", dirInfo.FullName, drFile["UUID"].ToString()));
                            // Cancelled CFDIs are still imported like the rest. Their UUIDs and
                            // cancellation dates are collected separately so that
                            // UpdatagMaestraCancelado can mark them after the batch insert. The
                            // column must hold a boolean, because a DBNull makes the direct cast
                            // throw.
                            if ((Boolean)drFile["Cancelled"])
                            {
                                listUUIDsCanceled.Add(new string[] { drFile["UUID"].ToString(), drFile["DateCancellation"] == DBNull.Value ? "" : drFile["DateCancellation"].ToString() });
                            }
                        }
                    }

                    //CONFIGURATION
                    ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                    // Each file gets its own try/catch/finally, so one bad XML does not stop the
                    // batch. The finally settles the file on disk, updates its status when there
                    // is a message or the file is missing, and appends a bitacora row whatever the
                    // outcome.
                    foreach (String fileActive in uuids)
                    {
                        // Not reset anywhere in this method, so it counts files across all batches
                        // of this call. It is compared with MaxFilesForProcess after each batch.
                        ContFilesProcessed += 1;

                        String errorMessage = String.Empty;

                        // Cleared only when the listed file is missing. In that case nothing is
                        // moved or deleted, and the status update reports a non-duplicate outcome.
                        Boolean move2Errors = true;
                        String UUIDSAT = fileActive;

                        try
                        {
                            // The file is read here only to learn the comprobante version. The 3.x
                            // branch rereads and reparses it with a second reader instance.
                            CLS_IoXML_BAL oIoXML_BAL = new CLS_IoXML_BAL() { FacturakInfo = FacturakInfo, GralConfig = ConfGeneralInfo, AgrupacionesList = oAgrupacionesList, CompanyList = oCompConList };
                            oMaestraInfo = new CLS_gMaestraInfo();
                            oMaestraInfo.XML = oIoXML_BAL.ReadTextFile(UUIDSAT);

                            String versionComprobante = gMaestraSAT_BAL.GetVersionComprobante(oMaestraInfo.XML);
                            // Takes the text between the last backslash and the last dot of the
                            // path. Example: C:\F\1A2B.xml has its backslash at index 4 and its
                            // dot at 9, so Substring(5, 4) gives 1A2B. This file-name UUID is used
                            // until parsing replaces it with the UUID from the document.
                            UUIDActivo = fileActive.Substring(fileActive.LastIndexOf("\\") + 1, fileActive.LastIndexOf(".") - fileActive.LastIndexOf("\\") - 1);
                            // Only the literal "4.0" skips parsing. Every other value, including
                            // an empty one, enters the 3.x path, where "3.3" selects the 3.3 model
                            // and anything else is loaded as 3.2.
                            if (versionComprobante != "4.0")
                            {
                                #region CFDI SAT 3.3
                                // A listed but absent file gets its own message and is not moved,
                                // because move2Errors is cleared first.
                                if (!File.Exists(UUIDSAT))
                                {
                                    move2Errors = false;
                                    throw new Exception("Por error del SAT, el archivo no se descargó.");
                                }
                                else if (oSATProcess_DAL.ExistgMaestra(UUIDActivo))
                                {
                                    // The duplicate check uses the UUID from the file name. This
                                    // exact text is compared in the finally block, where it
                                    // decides deletion rather than a move to the error folder, and
                                    // a duplicate flag in the status update. Changing the wording
                                    // changes that handling.
                                    throw new Exception("El comprobante ya existe");
                                }
                                else
                                {
                                    oBitacoraInfo = new CLS_BitacoraInfo();
                                    // The getters called after parsing (GetImpuestosTrasladados,
                                    // GetPagos and the rest) take no arguments. They return what
                                    // this instance gathered while parsing, so they must be called
                                    // after the version-specific parse calls below.
                                    CLS_IoXML_BAL oIoXML_BAL2 = new CLS_IoXML_BAL() { FacturakInfo = FacturakInfo, GralConfig = ConfGeneralInfo, AgrupacionesList = oAgrupacionesList, CompanyList = oCompConList };

                                    if (oIoXML_BAL2.IsValid(UUIDSAT))
                                    {
                                        oMaestraInfo = new CLS_gMaestraInfo();
                                        oMaestraInfo.XML = oIoXML_BAL2.ReadTextFile(UUIDSAT);
                                        // A base comprobante object is first built from the raw
                                        // XML, then filled by the version-specific
                                        // CreategComprobanteObject call.
                                        CLS_gComprobanteInfo oComprobanteInfo = CLS_IoXML_BAL.CreategComprobanteObject(null, oMaestraInfo, 0);
                                        cfdv3_3.Comprobante oComprobanteSAT33 = new cfdv3_3.Comprobante();
                                        cfdv3_2.Comprobante oComprobanteSAT = new cfdv3_2.Comprobante();

                                        String Version = gMaestraSAT_BAL.GetVersionComprobante(oMaestraInfo.XML);
                                        if (Version == "3.3")
                                        {
                                            // 3.3 path: the typed model is loaded from disk and
                                            // the master info is filled from it. The ISH tax and
                                            // the local retained and transferred taxes are
                                            // attached, and the comprobante object is completed.
                                            // UUIDActivo then takes the UUID read from the
                                            // document, which from here on names the success
                                            // entry, the moved file and the bitacora row.
                                            oComprobanteSAT33 = cfdv3_3.Comprobante.LoadFromFile(UUIDSAT);
                                            oMaestraInfo = oIoXML_BAL2.GetXMLInfo3_3(oMaestraInfo, oComprobanteSAT33, oBitacoraInfo);

                                            oIoXML_BAL2.SetImpuestoISH(ref oMaestraInfo, oComprobanteSAT33);
                                            oIoXML_BAL2.SetRetencionesLocales33(oComprobanteSAT33);
                                            oIoXML_BAL2.SetTrasladosLocales33(oComprobanteSAT33);
                                            oComprobanteInfo = oIoXML_BAL2.CreategComprobanteObject3_3(oComprobanteInfo, oComprobanteSAT33, UUIDSAT);
                                            UUIDActivo = oMaestraInfo.uuid;

                                            if (isMISATIX)
                                            {
                                                oAddendaNumOrden = GetAddendanumOrden(oMaestraInfo, new CLS_AddendaNumOrden_Info());
                                            }
                                            oComplementoValesDeDespensa = GetComplementoValesDeDespensa(oMaestraInfo);
                                            // The fuel account statement is only extracted when
                                            // the configuration enables it. A null result sets a
                                            // flag on the DAL instead of raising an error.
                                            if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                            {
                                                oEstadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(oMaestraInfo);
                                                if (oEstadoDeCuentaCombustibleInfo == null) { oSATProcess_DAL.IsNullEstadoDeCuentaCombustible = true; }
                                            }
                                        }
                                        else
                                        {
                                            // The 3.2 path mirrors the 3.3 one with the 3.2 model.
                                            // Only transferred local taxes are set here, and the
                                            // comprobante object is completed through the static
                                            // builder.
                                            oComprobanteSAT = cfdv3_2.Comprobante.LoadFromFile(UUIDSAT);
                                            oMaestraInfo = oIoXML_BAL2.GetXMLInfo(oMaestraInfo, oComprobanteSAT, oBitacoraInfo);
                                            oIoXML_BAL2.SetImpuestoISH(ref oMaestraInfo, oComprobanteSAT);

                                            oIoXML_BAL2.SetTrasladosLocales32(oComprobanteSAT);
                                            oComprobanteInfo = CLS_IoXML_BAL.CreategComprobanteObject(oComprobanteInfo, oComprobanteSAT, UUIDSAT);
                                            UUIDActivo = oMaestraInfo.uuid;

                                            if (isMISATIX)
                                            {
                                                oAddendaNumOrden = GetAddendanumOrden(oMaestraInfo, new CLS_AddendaNumOrden_Info());
                                            }
                                            oComplementoValesDeDespensa = GetComplementoValesDeDespensa(oMaestraInfo);
                                            if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                            {
                                                oEstadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(oMaestraInfo);
                                                if (oEstadoDeCuentaCombustibleInfo == null) { oSATProcess_DAL.IsNullEstadoDeCuentaCombustible = true; }
                                            }
                                        }



                                        List<CLS_ImpuestosTrasladosInfo> impuestosTrasladados = oIoXML_BAL2.GetImpuestosTrasladados();
                                        List<CLS_ImpuestosRetencionesInfo> impuestosRetenidos = oIoXML_BAL2.GetImpuestosRetenidos();
                                        List<CLS_PagoSATInfo> pagos = oIoXML_BAL2.GetPagos();
                                        List<CLS_ComercioExteriorSATInfo> comercioexterior = oIoXML_BAL2.GetComercioExteriorList();

                                        // Without payment complements a single set of rows is
                                        // built. BuildDataSATBooks reports problems as a non-empty
                                        // string, which is rethrown so the file goes through the
                                        // catch and is moved to the error folder.
                                        if (pagos.Count == 0)
                                        {
                                            //Normal gMaestra
                                            String errores = oSATProcess_DAL.BuildDataSATBooks(
                                                    oMaestraInfo, oComprobanteInfo, impuestosTrasladados, impuestosRetenidos, pagos, comercioexterior,
                                                    oAddendaNumOrden, oComplementoValesDeDespensa, oEstadoDeCuentaCombustibleInfo
                                                );
                                            if (!String.IsNullOrEmpty(errores))
                                            {
                                                throw new Exception(errores);
                                            }
                                        }
                                        else
                                        {
                                            //Agregar tantos gMaestra como pagos existan

                                            String uuidBase = oMaestraInfo.uuid;
                                            String XMLBase = oMaestraInfo.XML;
                                            // One gMaestra set is built per payment, each carrying
                                            // just that payment. Example: three payments on UUID X
                                            // produce rows for X, X-1 and X-2. The comprobante
                                            // UUID is suffixed the same way, and the taxes and
                                            // foreign-trade lists are passed unchanged each time.
                                            for (Int32 i = 0; i < pagos.Count; i++)
                                            {
                                                List<CLS_PagoSATInfo> _pagos = new List<CLS_PagoSATInfo>();
                                                _pagos.Add(pagos[i]);
                                                if (i > 0)
                                                {
                                                    // From the second payment on, XML is blanked so the
                                                    // document text is stored only with the first set of
                                                    // rows.
                                                    oMaestraInfo.XML = null; //Para no guardar el XML de nuevo
                                                    oMaestraInfo.uuid = string.Format("{0}-{1}", uuidBase, i.ToString());
                                                    oComprobanteInfo.UUID = string.Format("{0}-{1}", uuidBase, i.ToString());
                                                }
                                                String errores = oSATProcess_DAL.BuildDataSATBooks(
                                                        oMaestraInfo, oComprobanteInfo, impuestosTrasladados, impuestosRetenidos, _pagos, comercioexterior,
                                                        oAddendaNumOrden, oComplementoValesDeDespensa, oEstadoDeCuentaCombustibleInfo
                                                    );
                                                if (!String.IsNullOrEmpty(errores))
                                                {
                                                    throw new Exception(errores);
                                                }
                                            }
                                            // Restores the XML after the split. The bitacora row
                                            // and the catalog import below need it, and the import
                                            // runs only when XML is non-empty. oMaestraInfo.uuid
                                            // keeps the last suffixed value; UUIDActivo still
                                            // holds the base UUID.
                                            if (String.IsNullOrEmpty(oMaestraInfo.XML))//Para que el siguiente en PDM guarde el XML
                                            {
                                                oMaestraInfo.XML = XMLBase;
                                            }
                                        }

                                        #region Recibos de Nómina: ComprobanteNomina
                                        // Only CFDIs whose Origen is "Recibos de Nómina" get
                                        // payroll rows. The receipt BAL here is fed a 3.2 model,
                                        // so a 3.3 document is first projected onto a 3.2 object;
                                        // a 3.2 document is reused as loaded.
                                        if (oMaestraInfo.Origen == "Recibos de Nómina")
                                        {
                                            CLS_ReciboSAT_BAL oReciboBAL = new CLS_ReciboSAT_BAL();
                                            cfdv3_2.Comprobante oComprobanteSAT32 = new cfdv3_2.Comprobante();
                                            #region Add Comprobante and Emisor
                                            if (Version == "3.3")
                                            {
                                                // The projection copies the complement content,
                                                // issuer, receiver, series, folio, currency, payment
                                                // fields and totals. The receiver address is filled
                                                // with empty strings rather than left null.
                                                oComprobanteSAT32.Complemento = new cfdv3_2.ComprobanteComplemento();
                                                oComprobanteSAT32.Complemento.Any = oComprobanteSAT33.Complemento.Any;
                                                oComprobanteSAT32.Emisor = new cfdv3_2.ComprobanteEmisor();
                                                oComprobanteSAT32.Emisor.rfc = oComprobanteSAT33.Emisor.Rfc;
                                                oComprobanteSAT32.Emisor.nombre = oComprobanteSAT33.Emisor.Nombre;

                                                oComprobanteSAT32.Receptor = new cfdv3_2.ComprobanteReceptor();
                                                oComprobanteSAT32.Receptor.rfc = oComprobanteSAT33.Receptor.Rfc;
                                                oComprobanteSAT32.Receptor.nombre = oComprobanteSAT33.Receptor.Nombre;
                                                oComprobanteSAT32.Receptor.Domicilio = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.t_Ubicacion();
                                                oComprobanteSAT32.Receptor.Domicilio.calle = "";
                                                oComprobanteSAT32.Receptor.Domicilio.noExterior = "";
                                                oComprobanteSAT32.Receptor.Domicilio.noInterior = "";
                                                oComprobanteSAT32.Receptor.Domicilio.referencia = "";
                                                oComprobanteSAT32.Receptor.Domicilio.colonia = "";
                                                oComprobanteSAT32.Receptor.Domicilio.localidad = "";
                                                oComprobanteSAT32.Receptor.Domicilio.municipio = "";
                                                oComprobanteSAT32.Receptor.Domicilio.estado = "";
                                                oComprobanteSAT32.Receptor.Domicilio.pais = "";
                                                oComprobanteSAT32.Receptor.Domicilio.codigoPostal = "";

                                                oComprobanteSAT32.serie = oComprobanteSAT33.Serie;
                                                oComprobanteSAT32.folio = oComprobanteSAT33.Folio;
                                                oComprobanteSAT32.Moneda = oComprobanteSAT33.Moneda;
                                                oComprobanteSAT32.TipoCambio = oComprobanteSAT33.TipoCambio.ToString();
                                                oComprobanteSAT32.metodoDePago = oComprobanteSAT33.MetodoPago;
                                                oComprobanteSAT32.condicionesDePago = oComprobanteSAT33.CondicionesDePago;
                                                oComprobanteSAT32.formaDePago = oComprobanteSAT33.FormaPago;
                                                oComprobanteSAT32.subTotal = oComprobanteSAT33.SubTotal;
                                                oComprobanteSAT32.total = oComprobanteSAT33.Total;
                                                oComprobanteSAT32.Conceptos = new List<cfdv3_2.ComprobanteConcepto>();
                                                // Each 3.3 concept becomes a 3.2 concept, with the
                                                // 3.3 ClaveUnidad placed in the 3.2 unidad field.
                                                // The first concept's description is later written
                                                // to gMaestra as TipoNominaSAT.
                                                foreach (cfdv3_3.ComprobanteConcepto oComprobanteConcepto in oComprobanteSAT33.Conceptos)
                                                {
                                                    cfdv3_2.ComprobanteConcepto conceptoSAT32 = new cfdv3_2.ComprobanteConcepto();
                                                    conceptoSAT32.cantidad = oComprobanteConcepto.Cantidad;
                                                    conceptoSAT32.descripcion = oComprobanteConcepto.Descripcion;
                                                    conceptoSAT32.importe = oComprobanteConcepto.Importe;
                                                    conceptoSAT32.noIdentificacion = oComprobanteConcepto.NoIdentificacion;
                                                    conceptoSAT32.unidad = oComprobanteConcepto.ClaveUnidad;
                                                    conceptoSAT32.valorUnitario = oComprobanteConcepto.ValorUnitario;
                                                    oComprobanteSAT32.Conceptos.Add(conceptoSAT32);
                                                }
                                                oComprobanteSAT32.Conceptos[0].descripcion = oComprobanteSAT33.Conceptos[0].Descripcion;
                                            }
                                            else
                                            {
                                                oComprobanteSAT32 = oComprobanteSAT;
                                            }
                                            #endregion

                                            List<CLS_BookDataset> oListBookDataSetNomina = new List<CLS_BookDataset>();
                                            String ReciboNominaVersionType = "";
                                            DataSet dsTitle = new DataSet();
                                            // The file is read a third time into an untyped
                                            // DataSet, only to find the payroll version.
                                            // DataSet.ReadXml infers one table per element name
                                            // and a column per attribute. The reader throws on a
                                            // document that contains a DTD and resolves no
                                            // external references.
                                            using (XmlReader xmlReaderNomina = XmlReader.Create(UUIDSAT, new XmlReaderSettings() { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null }))
                                            {
                                                dsTitle.ReadXml(xmlReaderNomina);
                                            }

                                            if (dsTitle != null)
                                            {
                                                if (dsTitle.Tables.Contains("Nomina"))
                                                {
                                                    if (dsTitle.Tables["Nomina"].Rows.Count > 0)
                                                    {
                                                        if (dsTitle.Tables["Nomina"].Columns.Contains("Version"))
                                                        {
                                                            // Version "1.2" selects the 1.2 builder, and any
                                                            // other value the 1.1 builder. If the Nomina table,
                                                            // its rows or its Version column are missing, the
                                                            // list stays empty: no receipt rows are added, and
                                                            // the gMaestra rows built above remain unchanged.
                                                            if (dsTitle.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                                            {//1.2
                                                                ReciboNominaVersionType = "1.2";
                                                                oListBookDataSetNomina = oReciboBAL.GetNomina12BookDataSet_List(UUIDSAT, oComprobanteSAT32, oMaestraInfo.uuid);
                                                            }
                                                            else
                                                            {//1.1
                                                                ReciboNominaVersionType = "1.1";
                                                                oListBookDataSetNomina = oReciboBAL.GetNominaBookDataSet_List(UUIDSAT, oComprobanteSAT32, oMaestraInfo.uuid);
                                                            }
                                                        }
                                                    }
                                                }
                                            }

                                            // Each book dataset is one payroll receipt. The first
                                            // receipt reuses the gMaestra and comprobante rows
                                            // already built for this CFDI, and every later one
                                            // gets copies of them. A CFDI with three receipts thus
                                            // ends with three gMaestra rows, three comprobante
                                            // headers and three sets of concept rows.
                                            if (oListBookDataSetNomina.Count > 0)
                                            {
                                                Int32 contReciboNomina = 0;
                                                foreach (CLS_BookDataset oBookDataSet in oListBookDataSetNomina)
                                                {
                                                    // Header values come from the first row of the
                                                    // receipt's header table. For receipts after the
                                                    // first, the receipt index is appended to the
                                                    // dash-free UUID inside the clave. Example: UUID
                                                    // AB-12 at index 2 turns the text AB12 into AB122,
                                                    // which keeps each receipt's clave distinct.
                                                    String rowClaveNominaSAT = oBookDataSet.HeaderTable.Rows[0]["ClaveNominaSAT"] != DBNull.Value ? oBookDataSet.HeaderTable.Rows[0]["ClaveNominaSAT"].ToString() : string.Empty;
                                                    if (contReciboNomina > 0)
                                                    {
                                                        rowClaveNominaSAT = rowClaveNominaSAT.Replace(oMaestraInfo.uuid.Replace("-", ""), string.Format("{0}{1}", new Object[] { oMaestraInfo.uuid.Replace("-", ""), contReciboNomina.ToString() }));
                                                    }

                                                    // Dates are normalised to the yyyy-MM-dd H:mm:ss
                                                    // text used elsewhere here. Missing values become an
                                                    // empty string for text and 0.00 for amounts.
                                                    String rowFechaPagoSAT = oBookDataSet.HeaderTable.Rows[0]["FechaPagoSAT"] != DBNull.Value ? Convert.ToDateTime(oBookDataSet.HeaderTable.Rows[0]["FechaPagoSAT"]).ToString("yyyy-MM-dd H:mm:ss") : string.Empty;
                                                    String rowPeriodicidadPagoSAT = oBookDataSet.HeaderTable.Rows[0]["PeriodicidadPagoSAT"] != DBNull.Value ? oBookDataSet.HeaderTable.Rows[0]["PeriodicidadPagoSAT"].ToString() : string.Empty;
                                                    Double rowTotalSAT = oBookDataSet.HeaderTable.Rows[0]["TotalSAT"] != DBNull.Value ? Convert.ToDouble(oBookDataSet.HeaderTable.Rows[0]["TotalSAT"].ToString()) : 0.00;
                                                    Double rowSubtotalSAT = oBookDataSet.HeaderTable.Rows[0]["SubtotalSAT"] != DBNull.Value ? Convert.ToDouble(oBookDataSet.HeaderTable.Rows[0]["SubtotalSAT"].ToString()) : 0.00;
                                                    // The discount is derived from the two totals rather
                                                    // than read from the receipt. Example: a subtotal of
                                                    // 1000 and a total of 850 give 150. It is written to
                                                    // both gMaestra and the comprobante header below.
                                                    Double rowDescuentoSAT = rowSubtotalSAT - rowTotalSAT;

                                                    // Every header row of the receipt becomes one
                                                    // gRecibosSAT row. Columns the source table lacks
                                                    // are written as DBNull, so output from both payroll
                                                    // builders fits the same schema.
                                                    foreach (DataRow drRow in oBookDataSet.HeaderTable.Rows)
                                                    {
                                                        DataRow drNomina = dtSchemagRecibosSAT.NewRow();
                                                        drNomina["NUM_DOC"] = oSATProcess_DAL.IdRecibo;
                                                        drNomina["CVE_BLOQ"] = oSATProcess_DAL.Cve_Recibo;
                                                        drNomina["ComprobanteBookIdSAT"] = oSATProcess_DAL.Cve_Comprobante;
                                                        drNomina["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                                        drNomina["USUARIO"] = gUsuario.Iniciales;
                                                        drNomina["NUMDOCPADRE"] = 0;
                                                        drNomina["BLQPADRE"] = 0;
                                                        drNomina["CONT_ENC"] = 1;
                                                        drNomina["ClaveNominaSAT"] = rowClaveNominaSAT;
                                                        // For the first receipt the comprobante row already
                                                        // exists, with Id IdComprobante - 1. A later receipt
                                                        // points at IdComprobante, the id its copied header
                                                        // gets once it is created below. Example: with
                                                        // IdComprobante at 3, receipt 0 links to 2 and
                                                        // receipt 1 to 3, after which the counter becomes 4.
                                                        drNomina["ComprobanteIdSAT"] = oSATProcess_DAL.IdComprobante - (contReciboNomina == 0 ? 1 : 0);
                                                        drNomina["TipoNominaSAT"] = drRow.Table.Columns.Contains("TipoNominaSAT") ? drRow["TipoNominaSAT"] : DBNull.Value;
                                                        drNomina["EmisorCurpSAT"] = drRow.Table.Columns.Contains("EmisorCurpSAT") ? drRow["EmisorCurpSAT"] : DBNull.Value;
                                                        drNomina["SindicalizadoSAT"] = drRow.Table.Columns.Contains("SindicalizadoSAT") ? drRow["SindicalizadoSAT"] : DBNull.Value;
                                                        drNomina["ClaveEntFedSAT"] = drRow.Table.Columns.Contains("ClaveEntFedSAT") ? drRow["ClaveEntFedSAT"] : DBNull.Value;
                                                        drNomina["SubRFCLaboraSAT"] = drRow.Table.Columns.Contains("SubRFCLaboraSAT") ? drRow["SubRFCLaboraSAT"] : DBNull.Value;
                                                        drNomina["TipoOtroPagoSAT"] = drRow.Table.Columns.Contains("TipoOtroPagoSAT") ? drRow["TipoOtroPagoSAT"] : DBNull.Value;
                                                        drNomina["OtroPagoClaveSAT"] = drRow.Table.Columns.Contains("OtroPagoClaveSAT") ? drRow["OtroPagoClaveSAT"] : DBNull.Value;
                                                        drNomina["VersionSAT"] = drRow.Table.Columns.Contains("VersionSAT") ? drRow["VersionSAT"] : DBNull.Value;
                                                        drNomina["Series_FoliosSAT"] = drRow.Table.Columns.Contains("Series_FoliosSAT") ? drRow["Series_FoliosSAT"] : DBNull.Value;
                                                        drNomina["ConceptoPagoSAT"] = drRow.Table.Columns.Contains("ConceptoPagoSAT") ? drRow["ConceptoPagoSAT"] : DBNull.Value;
                                                        drNomina["FormaPagoSAT"] = drRow.Table.Columns.Contains("FormaPagoSAT") ? drRow["FormaPagoSAT"] : DBNull.Value;
                                                        drNomina["CondicionesDePagoSAT"] = drRow.Table.Columns.Contains("CondicionesDePagoSAT") ? drRow["CondicionesDePagoSAT"] : DBNull.Value;
                                                        drNomina["MetodoPagoSAT"] = drRow.Table.Columns.Contains("MetodoPagoSAT") ? drRow["MetodoPagoSAT"] : DBNull.Value;
                                                        drNomina["ErrorMessageSAT"] = drRow.Table.Columns.Contains("ErrorMessageSAT") ? drRow["ErrorMessageSAT"] : DBNull.Value;
                                                        drNomina["NoInteriorSAT"] = drRow.Table.Columns.Contains("NoInteriorSAT") ? drRow["NoInteriorSAT"] : DBNull.Value;
                                                        drNomina["IdOperationSAT"] = drRow.Table.Columns.Contains("IdOperationSAT") ? drRow["IdOperationSAT"] : DBNull.Value;
                                                        drNomina["FolioSAT"] = drRow.Table.Columns.Contains("FolioSAT") ? drRow["FolioSAT"] : DBNull.Value;
                                                        drNomina["TipoRegimenSAT"] = drRow.Table.Columns.Contains("TipoRegimenSAT") ? drRow["TipoRegimenSAT"] : DBNull.Value;
                                                        drNomina["TipoPercepcion_DeduccionSAT"] = drRow.Table.Columns.Contains("TipoPercepcion_DeduccionSAT") ? drRow["TipoPercepcion_DeduccionSAT"] : DBNull.Value;
                                                        drNomina["TipoMovimientoSAT"] = drRow.Table.Columns.Contains("TipoMovimientoSAT") ? drRow["TipoMovimientoSAT"] : DBNull.Value;
                                                        drNomina["TipoJornadaSAT"] = drRow.Table.Columns.Contains("TipoJornadaSAT") ? drRow["TipoJornadaSAT"] : DBNull.Value;
                                                        drNomina["TipoHorasExtraSAT"] = drRow.Table.Columns.Contains("TipoHorasExtraSAT") ? drRow["TipoHorasExtraSAT"] : DBNull.Value;
                                                        drNomina["TipoContratoSAT"] = drRow.Table.Columns.Contains("TipoContratoSAT") ? drRow["TipoContratoSAT"] : DBNull.Value;
                                                        drNomina["SucursalSAT"] = drRow.Table.Columns.Contains("SucursalSAT") ? drRow["SucursalSAT"] : DBNull.Value;
                                                        drNomina["SerieSAT"] = drRow.Table.Columns.Contains("SerieSAT") ? drRow["SerieSAT"] : DBNull.Value;
                                                        drNomina["RiesgoPuestoSAT"] = drRow.Table.Columns.Contains("RiesgoPuestoSAT") ? drRow["RiesgoPuestoSAT"] : DBNull.Value;
                                                        drNomina["RFCSAT"] = drRow.Table.Columns.Contains("RFCSAT") ? drRow["RFCSAT"] : DBNull.Value;
                                                        drNomina["RegistroPatronalSAT"] = drRow.Table.Columns.Contains("RegistroPatronalSAT") ? drRow["RegistroPatronalSAT"] : DBNull.Value;
                                                        drNomina["RfcPatronOrigenSAT"] = drRow.Table.Columns.Contains("RfcPatronOrigenSAT") ? drRow["RfcPatronOrigenSAT"] : DBNull.Value;
                                                        drNomina["ReferenciaSAT"] = drRow.Table.Columns.Contains("ReferenciaSAT") ? drRow["ReferenciaSAT"] : DBNull.Value;
                                                        drNomina["RazonSocialSAT"] = drRow.Table.Columns.Contains("RazonSocialSAT") ? drRow["RazonSocialSAT"] : DBNull.Value;
                                                        drNomina["PuestoSAT"] = drRow.Table.Columns.Contains("PuestoSAT") ? drRow["PuestoSAT"] : DBNull.Value;
                                                        drNomina["PeriodicidadPagoSAT"] = drRow.Table.Columns.Contains("PeriodicidadPagoSAT") ? drRow["PeriodicidadPagoSAT"] : DBNull.Value;
                                                        drNomina["PaisSAT"] = drRow.Table.Columns.Contains("PaisSAT") ? drRow["PaisSAT"] : DBNull.Value;
                                                        drNomina["NumSeguridadSocialSAT"] = drRow.Table.Columns.Contains("NumSeguridadSocialSAT") ? drRow["NumSeguridadSocialSAT"] : DBNull.Value;
                                                        drNomina["NumEmpleadoSAT"] = drRow.Table.Columns.Contains("NumEmpleadoSAT") ? drRow["NumEmpleadoSAT"] : DBNull.Value;
                                                        drNomina["NoExteriorSAT"] = drRow.Table.Columns.Contains("NoExteriorSAT") ? drRow["NoExteriorSAT"] : DBNull.Value;
                                                        drNomina["NoControlSAT"] = drRow.Table.Columns.Contains("NoControlSAT") ? drRow["NoControlSAT"] : DBNull.Value;
                                                        drNomina["MunicipioSAT"] = drRow.Table.Columns.Contains("MunicipioSAT") ? drRow["MunicipioSAT"] : DBNull.Value;
                                                        drNomina["MonedaSAT"] = drRow.Table.Columns.Contains("MonedaSAT") ? drRow["MonedaSAT"] : DBNull.Value;
                                                        drNomina["LocalidadSAT"] = drRow.Table.Columns.Contains("LocalidadSAT") ? drRow["LocalidadSAT"] : DBNull.Value;
                                                        drNomina["EstadoSAT"] = drRow.Table.Columns.Contains("EstadoSAT") ? drRow["EstadoSAT"] : DBNull.Value;
                                                        drNomina["EmailSAT"] = drRow.Table.Columns.Contains("EmailSAT") ? drRow["EmailSAT"] : DBNull.Value;
                                                        drNomina["DepartamentoSAT"] = drRow.Table.Columns.Contains("DepartamentoSAT") ? drRow["DepartamentoSAT"] : DBNull.Value;
                                                        drNomina["CURPSAT"] = drRow.Table.Columns.Contains("CURPSAT") ? drRow["CURPSAT"] : DBNull.Value;
                                                        drNomina["ConceptoSAT"] = drRow.Table.Columns.Contains("ConceptoSAT") ? drRow["ConceptoSAT"] : DBNull.Value;
                                                        drNomina["ColoniaSAT"] = drRow.Table.Columns.Contains("ColoniaSAT") ? drRow["ColoniaSAT"] : DBNull.Value;
                                                        drNomina["CodigoPostalSAT"] = drRow.Table.Columns.Contains("CodigoPostalSAT") ? drRow["CodigoPostalSAT"] : DBNull.Value;
                                                        drNomina["ClaveSAT"] = drRow.Table.Columns.Contains("ClaveSAT") ? drRow["ClaveSAT"] : DBNull.Value;
                                                        drNomina["CLABESAT"] = drRow.Table.Columns.Contains("CLABESAT") ? drRow["CLABESAT"] : DBNull.Value;
                                                        drNomina["CalleSAT"] = drRow.Table.Columns.Contains("CalleSAT") ? drRow["CalleSAT"] : DBNull.Value;
                                                        drNomina["BancoSAT"] = drRow.Table.Columns.Contains("BancoSAT") ? drRow["BancoSAT"] : DBNull.Value;
                                                        drNomina["CuentaBancariaSAT"] = drRow.Table.Columns.Contains("CuentaBancariaSAT") ? drRow["CuentaBancariaSAT"] : DBNull.Value;
                                                        drNomina["AntiguedadSAT"] = drRow.Table.Columns.Contains("AntiguedadSAT") ? drRow["AntiguedadSAT"] : DBNull.Value;
                                                        drNomina["OrigenRecursoSAT"] = drRow.Table.Columns.Contains("OrigenRecursoSAT") ? drRow["OrigenRecursoSAT"] : DBNull.Value;
                                                        drNomina["OtroPagoConceptoSAT"] = drRow.Table.Columns.Contains("OtroPagoConceptoSAT") ? drRow["OtroPagoConceptoSAT"] : DBNull.Value;
                                                        drNomina["FechaPagoSAT"] = drRow.Table.Columns.Contains("FechaPagoSAT") ? drRow["FechaPagoSAT"] : DBNull.Value;
                                                        drNomina["FechaInicioRelLaboralSAT"] = drRow.Table.Columns.Contains("FechaInicioRelLaboralSAT") ? drRow["FechaInicioRelLaboralSAT"] : DBNull.Value;
                                                        // When present, the employment start date is
                                                        // rewritten in the same text format used for the
                                                        // other dates; the payment dates are copied as they
                                                        // come.
                                                        if (drNomina["FechaInicioRelLaboralSAT"] != DBNull.Value)
                                                        {
                                                            drNomina["FechaInicioRelLaboralSAT"] = Convert.ToDateTime(drRow["FechaInicioRelLaboralSAT"]).ToString("yyyy-MM-dd H:mm:ss");
                                                        }
                                                        drNomina["FechaInicialPagoSAT"] = drRow.Table.Columns.Contains("FechaInicialPagoSAT") ? drRow["FechaInicialPagoSAT"] : DBNull.Value;
                                                        drNomina["FechaFinalPagoSAT"] = drRow.Table.Columns.Contains("FechaFinalPagoSAT") ? drRow["FechaFinalPagoSAT"] : DBNull.Value;
                                                        drNomina["IsInGuardataSAT"] = drRow.Table.Columns.Contains("IsInGuardataSAT") ? drRow["IsInGuardataSAT"] : DBNull.Value;
                                                        drNomina["IsCanceledSAT"] = drRow.Table.Columns.Contains("IsCanceledSAT") ? drRow["IsCanceledSAT"] : DBNull.Value;
                                                        drNomina["IdBitacoraSAT"] = drRow.Table.Columns.Contains("IdBitacoraSAT") ? drRow["IdBitacoraSAT"] : DBNull.Value;
                                                        drNomina["ProcesadoSAT"] = drRow.Table.Columns.Contains("ProcesadoSAT") ? drRow["ProcesadoSAT"] : DBNull.Value;
                                                        drNomina["TotalSAT"] = drRow.Table.Columns.Contains("TotalSAT") ? drRow["TotalSAT"] : DBNull.Value;
                                                        drNomina["TipoIncapacidadSAT"] = drRow.Table.Columns.Contains("TipoIncapacidadSAT") ? drRow["TipoIncapacidadSAT"] : DBNull.Value;
                                                        drNomina["TipodeCambioSAT"] = drRow.Table.Columns.Contains("TipodeCambioSAT") ? drRow["TipodeCambioSAT"] : DBNull.Value;
                                                        drNomina["SubtotalSAT"] = drRow.Table.Columns.Contains("SubtotalSAT") ? drRow["SubtotalSAT"] : DBNull.Value;
                                                        drNomina["SalarioDiarioIntegradoSAT"] = drRow.Table.Columns.Contains("SalarioDiarioIntegradoSAT") ? drRow["SalarioDiarioIntegradoSAT"] : DBNull.Value;
                                                        drNomina["SalarioBaseCotAporSAT"] = drRow.Table.Columns.Contains("SalarioBaseCotAporSAT") ? drRow["SalarioBaseCotAporSAT"] : DBNull.Value;
                                                        drNomina["NumDiasPagadosSAT"] = drRow.Table.Columns.Contains("NumDiasPagadosSAT") ? drRow["NumDiasPagadosSAT"] : DBNull.Value;
                                                        drNomina["IVAImporteSAT"] = drRow.Table.Columns.Contains("IVAImporteSAT") ? drRow["IVAImporteSAT"] : DBNull.Value;
                                                        drNomina["ImportePagadoHorasExtraSAT"] = drRow.Table.Columns.Contains("ImportePagadoHorasExtraSAT") ? drRow["ImportePagadoHorasExtraSAT"] : DBNull.Value;
                                                        drNomina["ImporteGravadoSAT"] = drRow.Table.Columns.Contains("ImporteGravadoSAT") ? drRow["ImporteGravadoSAT"] : DBNull.Value;
                                                        drNomina["ImporteExentoSAT"] = drRow.Table.Columns.Contains("ImporteExentoSAT") ? drRow["ImporteExentoSAT"] : DBNull.Value;
                                                        drNomina["HorasExtraSAT"] = drRow.Table.Columns.Contains("HorasExtraSAT") ? drRow["HorasExtraSAT"] : DBNull.Value;
                                                        drNomina["DiasIncapacidadSAT"] = drRow.Table.Columns.Contains("DiasIncapacidadSAT") ? drRow["DiasIncapacidadSAT"] : DBNull.Value;
                                                        drNomina["DiasHorasExtraSAT"] = drRow.Table.Columns.Contains("DiasHorasExtraSAT") ? drRow["DiasHorasExtraSAT"] : DBNull.Value;
                                                        drNomina["DescuentoIncapacidadSAT"] = drRow.Table.Columns.Contains("DescuentoIncapacidadSAT") ? drRow["DescuentoIncapacidadSAT"] : DBNull.Value;
                                                        drNomina["MontoRecursoPropioSAT"] = drRow.Table.Columns.Contains("MontoRecursoPropioSAT") ? drRow["MontoRecursoPropioSAT"] : DBNull.Value;
                                                        drNomina["SubPorcentajeTiempoSAT"] = drRow.Table.Columns.Contains("SubPorcentajeTiempoSAT") ? drRow["SubPorcentajeTiempoSAT"] : DBNull.Value;
                                                        drNomina["AccionValorMercadoSAT"] = drRow.Table.Columns.Contains("AccionValorMercadoSAT") ? drRow["AccionValorMercadoSAT"] : DBNull.Value;
                                                        drNomina["AccionPrecioAlOtorgarseSAT"] = drRow.Table.Columns.Contains("AccionPrecioAlOtorgarseSAT") ? drRow["AccionPrecioAlOtorgarseSAT"] : DBNull.Value;
                                                        drNomina["JubTotalPagadoSAT"] = drRow.Table.Columns.Contains("JubTotalPagadoSAT") ? drRow["JubTotalPagadoSAT"] : DBNull.Value;
                                                        drNomina["JubTotalParcialidadSAT"] = drRow.Table.Columns.Contains("JubTotalParcialidadSAT") ? drRow["JubTotalParcialidadSAT"] : DBNull.Value;
                                                        drNomina["JubMontoDiarioSAT"] = drRow.Table.Columns.Contains("JubMontoDiarioSAT") ? drRow["JubMontoDiarioSAT"] : DBNull.Value;
                                                        drNomina["JubIngresoAcumulableSAT"] = drRow.Table.Columns.Contains("JubIngresoAcumulableSAT") ? drRow["JubIngresoAcumulableSAT"] : DBNull.Value;
                                                        drNomina["JubIngresoNoAcumulableSAT"] = drRow.Table.Columns.Contains("JubIngresoNoAcumulableSAT") ? drRow["JubIngresoNoAcumulableSAT"] : DBNull.Value;
                                                        drNomina["SepTotalPagadoSAT"] = drRow.Table.Columns.Contains("SepTotalPagadoSAT") ? drRow["SepTotalPagadoSAT"] : DBNull.Value;
                                                        drNomina["SepNumAniosServicioSAT"] = drRow.Table.Columns.Contains("SepNumAniosServicioSAT") ? drRow["SepNumAniosServicioSAT"] : DBNull.Value;
                                                        drNomina["SepUltimoSueldoMensOrdSAT"] = drRow.Table.Columns.Contains("SepUltimoSueldoMensOrdSAT") ? drRow["SepUltimoSueldoMensOrdSAT"] : DBNull.Value;
                                                        drNomina["SepIngresoAcumulableSAT"] = drRow.Table.Columns.Contains("SepIngresoAcumulableSAT") ? drRow["SepIngresoAcumulableSAT"] : DBNull.Value;
                                                        drNomina["SepIngresoNoAcumulableSAT"] = drRow.Table.Columns.Contains("SepIngresoNoAcumulableSAT") ? drRow["SepIngresoNoAcumulableSAT"] : DBNull.Value;
                                                        drNomina["OtroPagoImporteSAT"] = drRow.Table.Columns.Contains("OtroPagoImporteSAT") ? drRow["OtroPagoImporteSAT"] : DBNull.Value;
                                                        drNomina["OtroPagoSubsidioCausadoSAT"] = drRow.Table.Columns.Contains("OtroPagoSubsidioCausadoSAT") ? drRow["OtroPagoSubsidioCausadoSAT"] : DBNull.Value;
                                                        drNomina["CompensacionSaldoAFavorSAT"] = drRow.Table.Columns.Contains("CompensacionSaldoAFavorSAT") ? drRow["CompensacionSaldoAFavorSAT"] : DBNull.Value;
                                                        drNomina["CompensacionAnioSAT"] = drRow.Table.Columns.Contains("CompensacionAnioSAT") ? drRow["CompensacionAnioSAT"] : DBNull.Value;
                                                        drNomina["CompensacionRemanenteSalFavSAT"] = drRow.Table.Columns.Contains("CompensacionRemanenteSalFavSAT") ? drRow["CompensacionRemanenteSalFavSAT"] : DBNull.Value;
                                                        drNomina["DeduccionImporteSAT"] = drRow.Table.Columns.Contains("DeduccionImporteSAT") ? drRow["DeduccionImporteSAT"] : DBNull.Value;
                                                        drNomina["ImporteMonetarioSAT"] = drRow.Table.Columns.Contains("ImporteMonetarioSAT") ? drRow["ImporteMonetarioSAT"] : DBNull.Value;

                                                        dtSchemagRecibosSAT.Rows.Add(drNomina);
                                                        oSATProcess_DAL.IdRecibo++;
                                                    }

                                                    // For receipts after the first, the last gMaestra
                                                    // row (IdMaestra - 1) is copied through
                                                    // AddGenericRow and IdMaestra advances. The current
                                                    // comprobante header is copied too. Its concept rows
                                                    // are then duplicated under the next comprobante id.
                                                    if (contReciboNomina > 0)
                                                    {
                                                        //Duplicar el gMaestra y gComprobante 
                                                        oSATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows.Add(
                                                            AddGenericRow(oSATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent, (oSATProcess_DAL.IdMaestra - 1))
                                                            );
                                                        oSATProcess_DAL.IdMaestra++;
                                                        oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows.Add(
                                                            AddGenericRow(oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent, (oSATProcess_DAL.IdComprobante - 1))
                                                            );

                                                        //Duplicar Conceptos de gComprobante
                                                        foreach (DataRow drComprobanteConceptos in oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Select(string.Format("NUM_DOC={0}", (oSATProcess_DAL.IdComprobante - 1))))
                                                        {
                                                            DataRow drComprobanteDET = oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.NewRow();
                                                            foreach (DataColumn dcColumn in oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Columns)
                                                            {
                                                                drComprobanteDET[dcColumn.ColumnName] = drComprobanteConceptos[dcColumn.ColumnName];
                                                            }
                                                            oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Add(drComprobanteDET);

                                                            oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].BeginEdit();
                                                            oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1]["NUM_DOC"] = oSATProcess_DAL.IdComprobante;
                                                            oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].EndEdit();
                                                        }

                                                        oSATProcess_DAL.IdComprobante++;

                                                        oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oSATProcess_DAL.IdComprobante - 1].BeginEdit();
                                                        // After the increment, Rows[IdComprobante - 1] is
                                                        // the copied header. It is linked to the copied
                                                        // gMaestra row (IdMaestra - 1) and gets the UUID
                                                        // suffixed with the receipt index, for example
                                                        // uuid-1.
                                                        oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oSATProcess_DAL.IdComprobante - 1]["IdgMaestraSAT"] = (oSATProcess_DAL.IdMaestra - 1);
                                                        oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oSATProcess_DAL.IdComprobante - 1]["UUIDSAT"] = string.Format("{0}-{1}", oMaestraInfo.uuid, contReciboNomina.ToString());
                                                        oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oSATProcess_DAL.IdComprobante - 1].EndEdit();
                                                    }

                                                    //Ajustar Totales
                                                    oSATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oSATProcess_DAL.IdMaestra - 1].BeginEdit();
                                                    // The row adjusted is the current receipt's gMaestra
                                                    // row: the original for the first receipt, the copy
                                                    // otherwise. It receives that receipt's clave,
                                                    // payment date, periodicity and totals, so each row
                                                    // reflects its own receipt rather than the whole
                                                    // CFDI.
                                                    oSATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oSATProcess_DAL.IdMaestra - 1]["ClaveNominaSAT"] = rowClaveNominaSAT;
                                                    oSATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oSATProcess_DAL.IdMaestra - 1]["TipoNominaSAT"] = oComprobanteSAT32.Conceptos[0].descripcion;
                                                    oSATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oSATProcess_DAL.IdMaestra - 1]["FechaPagoSAT"] = rowFechaPagoSAT;
                                                    oSATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oSATProcess_DAL.IdMaestra - 1]["PeriodicidadPagoSAT"] = rowPeriodicidadPagoSAT;
                                                    if (contReciboNomina > 0) { oSATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oSATProcess_DAL.IdMaestra - 1]["UUIDSAT"] = string.Format("{0}-{1}", oMaestraInfo.uuid, contReciboNomina.ToString()); }

                                                    oSATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oSATProcess_DAL.IdMaestra - 1]["TotalSAT"] = rowTotalSAT;
                                                    oSATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oSATProcess_DAL.IdMaestra - 1]["SubtotalSAT"] = rowSubtotalSAT;
                                                    oSATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oSATProcess_DAL.IdMaestra - 1]["DescuentoSAT"] = rowDescuentoSAT;
                                                    oSATProcess_DAL.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[oSATProcess_DAL.IdMaestra - 1].EndEdit();

                                                    // The matching comprobante header gets the same
                                                    // totals and discount, keeping it consistent with
                                                    // its gMaestra row.
                                                    oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oSATProcess_DAL.IdComprobante - 1].BeginEdit();
                                                    oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oSATProcess_DAL.IdComprobante - 1]["TotalSAT"] = rowTotalSAT;
                                                    oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oSATProcess_DAL.IdComprobante - 1]["SubtotalSAT"] = rowSubtotalSAT;
                                                    oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oSATProcess_DAL.IdComprobante - 1]["DescuentoSAT"] = rowDescuentoSAT;
                                                    oSATProcess_DAL.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[oSATProcess_DAL.IdComprobante - 1].EndEdit();

                                                    contReciboNomina++;
                                                }
                                            }
                                        }
                                        #endregion

                                        // The CFDI counts as successful here, before the batch
                                        // insert. If that insert later returns an error, every
                                        // UUID in this list is marked failed together.
                                        listUUIDsSuccess.Add(UUIDActivo);
                                        if (!String.IsNullOrEmpty(oMaestraInfo.XML)) //Solo si se inserto información procedemos a la importación
                                        {
                                            // The catalog reader is fed the XML only when some
                                            // import switch is on; otherwise collecting the data
                                            // would be pointless.
                                            if (UtilImport.ImportClient || UtilImport.ImportProduct || UtilImport.ImportSupplier || UtilImport.ImportSupplierProduct || UtilImport.ImportEmployee || UtilImport.ImportEmployeeConcept)
                                            {
                                                UtilImport.ReadXML(oMaestraInfo.XML, 0);
                                            }
                                        }
                                    }
                                }
                                #endregion
                            }
                            else
                            {
                                // A 4.0 document is not parsed. This message sends the file to the
                                // error folder, and its UUID comes from the file name.
                                errorMessage = "Version CFDI 4.0";
                                oMaestraInfo.uuid = UUIDActivo;
                            }

                        }
                        catch (Exception ex)
                        {
                            // The message is cut to 400 characters with an ellipsis and escaped
                            // for SQL, because it is later written into the process status. The
                            // duplicate comparison in the finally depends on that processing
                            // leaving the duplicate text unchanged.
                            errorMessage = LORVAVEX.EVRERA.Funciones.sqlEscape(LORVAVEX.EVRERA.Funciones.StringLimit(ex.Message, 400, "..."));
                            listUUIDsError.Add(UUIDActivo);
                        }
                        finally
                        {
                            // With a present file, the outcome decides what happens to it: success
                            // or duplicate deletes it unless KeepFiles is set, and any other
                            // message moves it to the error folder. Only a non-empty message
                            // triggers a per-CFDI status update here; successes are marked in bulk
                            // after the insert.
                            if (move2Errors)
                            {
                                // The error folder sits under the configured issued-invoices
                                // folder. An earlier copy with the same name is deleted first,
                                // because File.Move throws when the destination already exists.
                                String moveTo = string.Format(@"{0}\ERRORES_IMPORTAR\", ConfGeneralInfo.FolderFacturasEmitidas);
                                if (!Directory.Exists(moveTo)) { Directory.CreateDirectory(moveTo); }

                                String destination = Path.Combine(moveTo, string.Format("{0}.xml", UUIDActivo));
                                if (System.IO.File.Exists(destination))
                                {
                                    System.IO.File.Delete(destination);
                                }
                                if (String.IsNullOrEmpty(errorMessage) || errorMessage == "El comprobante ya existe")
                                {
                                    if (!KeepFiles && System.IO.File.Exists(UUIDSAT))
                                    {
                                        System.IO.File.Delete(UUIDSAT);
                                    }
                                }
                                else
                                {
                                    if (System.IO.File.Exists(UUIDSAT))
                                    {
                                        System.IO.File.Move(UUIDSAT, destination);
                                    }
                                }
                                if (!String.IsNullOrEmpty(errorMessage) && errorMessage != "El comprobante ya existe")
                                {
                                    // Appends the error-folder path to real errors, so the status
                                    // message shows where the file went. Example: "Version CFDI
                                    // 4.0 [<folder>\ERRORES_IMPORTAR\<uuid>.xml]".
                                    errorMessage = string.Format("{0} [{1}]", errorMessage, destination);
                                }
                                // The first argument is true only for duplicates, so a re-imported
                                // CFDI is flagged differently from a failure.
                                if (!String.IsNullOrEmpty(errorMessage)) { UpdateSATProcessCFDI(errorMessage == "El comprobante ya existe", errorMessage, UUIDActivo); }
                            }
                            else
                            {
                                // Missing file: the status is updated with the SAT download
                                // message and false, and nothing on disk is touched.
                                UpdateSATProcessCFDI(false, errorMessage, UUIDActivo);
                            }

                            #region Bitacora
                            // One bitacora row is written per file, whatever the outcome.
                            // IdgMaestraSAT is set only when there was no error, and it points at
                            // the last gMaestra row built, which after a payment or payroll split
                            // is the last copy. The XML falls back to an empty string and the
                            // origin to "Desconocido".
                            DataRow drBitacora = oSATProcess_DAL.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent.NewRow();
                            drBitacora["NUM_DOC"] = oSATProcess_DAL.IdBitacora;
                            if (String.IsNullOrEmpty(errorMessage))
                            {
                                drBitacora["IdgMaestraSAT"] = (oSATProcess_DAL.IdMaestra - 1);
                            }
                            drBitacora["CVE_BLOQ"] = oSATProcess_DAL.Cve_Bitacora;
                            drBitacora["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            drBitacora["USUARIO"] = gUsuario.Iniciales;
                            drBitacora["NUMDOCPADRE"] = 0;
                            drBitacora["BLQPADRE"] = 0;
                            drBitacora["CONT_ENC"] = 1;
                            drBitacora["FileNameSAT"] = string.Format("{0}.xml", UUIDActivo);
                            drBitacora["FechaImportacionSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            drBitacora["XMLSAT"] = oMaestraInfo == null || String.IsNullOrEmpty(oMaestraInfo.XML) ? "" : oMaestraInfo.XML;
                            drBitacora["FullFileNameSAT"] = UUIDSAT;
                            drBitacora["OrigenSAT"] = string.IsNullOrEmpty(oMaestraInfo.Origen) ? "Desconocido" : oMaestraInfo.Origen;
                            drBitacora["FechaDeEventoSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            drBitacora["gUsuarioSAT"] = gUsuario.Login;
                            drBitacora["EventoSAT"] = "Importación";

                            oSATProcess_DAL.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent.Rows.Add(drBitacora);
                            oSATProcess_DAL.IdBitacora++;
                            #endregion
                        }
                    }

                    // The batch insert runs only when at least one CFDI produced rows. An empty
                    // result string means the insert succeeded.
                    String insert33Result = listUUIDsSuccess.Count > 0 ? oSATProcess_DAL.InsertBooksSAT() : String.Empty;

                    #region SATProcessCFDI
                    // Every successful UUID of the batch receives the same status: true with no
                    // message, or false with the insert error.
                    if (listUUIDsSuccess.Count > 0)
                    {
                        if (String.IsNullOrEmpty(insert33Result))
                        {
                            oSATProcess_DAL.SetCFDIStatusByUUIDs(SesionId, GetUUIDsAsString(listUUIDsSuccess), true, "");
                        }
                        else
                        {
                            oSATProcess_DAL.SetCFDIStatusByUUIDs(SesionId, GetUUIDsAsString(listUUIDsSuccess), false, insert33Result);
                        }
                    }
                    #endregion
                    #region CFDI Emitido/Recibido Bitacora
                    if (listUUIDsSuccess.Count > 0)
                    {
                        // A single bitacora entry for the batch records "OK" or the insert error
                        // text.
                        if (String.IsNullOrEmpty(insert33Result))
                        {
                            oSATProcess_DAL.InsertBitacoraSAT("OK");
                        }
                        else
                        {
                            oSATProcess_DAL.InsertBitacoraSAT(insert33Result);
                        }
                    }
                    #endregion
                    #region Importar Listados Guardata
                    // Writes whatever catalog data ReadXML gathered during the batch. It runs even
                    // when no CFDI succeeded.
                    UtilImport.ImportData();
                    #endregion
                    #region listUUIDsCanceled
                    // Cancellations are applied after the insert, so the gMaestra rows of
                    // cancelled CFDIs imported in this batch already exist when they are marked.
                    if (listUUIDsCanceled.Count > 0)
                    {
                        //Actualizar gmaestra cancelado
                        UpdatagMaestraCancelado(listUUIDsCanceled);
                    }
                    #endregion

                    #region Debug
                    // For received CFDIs only, comprobantes the DAL reports as cancelled for this
                    // session are saved back through Save4.
                    if (CFDIType == CLS_SATProcess.CFDIType.Received)
                    {
                        //Actualizar los comprobante en gmaestra que ya estan en estatus cancelados en el portal del sat
                        gMaestraSAT_DAL.Save4(gMaestraSAT_DAL.GetComprobanteCancelado(SesionId));
                    }
                    #endregion
                    #region Obtener nuevos archivos

                    // Once the running count reaches MaxFilesForProcess, a new import of the same
                    // type is launched for this session and this call ends by throwing
                    // MssgProcessNew. The outer finally recognises that message and leaves the
                    // process record open for the new run.
                    if (ContFilesProcessed >= MaxFilesForProcess)
                    {
                        CLS_SATProcess.CurrentSettings = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_SATProcess_Info();
                        CLS_SATProcess.CurrentSettings.Id = SesionId;
                        if (CFDIType == CLS_SATProcess.CFDIType.Invoice)
                        {
                            CLS_SATProcess.LaunchImport();
                        }
                        if (CFDIType == CLS_SATProcess.CFDIType.Received)
                        {
                            CLS_SATProcess.LaunchImportReceived();
                        }

                        throw new Exception(MssgProcessNew);
                    }
                    // The flags are re-read after each batch, so the loop ends only once both
                    // download and search report finished and a batch comes back empty.
                    DataTable dtFields = CargarStatusProcesos();
                    TerminoDescargas = Convert.ToBoolean(dtFields.Rows[0]["DownloadFinished"]);
                    TerminoBusqueda = Convert.ToBoolean(dtFields.Rows[0]["SearchFinished"]);

                    if (contFiles == 0)
                    {
                        // Waits ten seconds between polls when no files were waiting, instead of
                        // querying the DAL in a tight loop.
                        System.Threading.Thread.Sleep(10000);
                    }
                    #endregion
                }
            }
            catch (Exception ex)
            {
                // Any escaped exception, including the relaunch signal, becomes ErrorMssg,
                // prefixed with the method name and escaped for SQL.
                ErrorMssg = LORVAVEX.EVRERA.Funciones.sqlEscape(string.Format("ImportXMLSAT_Bulk:{0}", ex.Message));
            }
            finally
            {
                // When the run ended because of a relaunch, nothing is written, so the new run
                // keeps the process open. Otherwise the import process is closed with ErrorMssg,
                // which is empty on a normal finish, and a non-empty message is also appended to
                // the process messages.
                if (!ErrorMssg.Contains(MssgProcessNew))
                {
                    UpdateImportSATProcess(SesionId, (Int32)CFDIType, ErrorMssg);
                    if (!String.IsNullOrEmpty(ErrorMssg))
                    {
                        CLS_SATProcess_DAL.AddMssgToProcess(SesionId, ErrorMssg);
                    }
                }
            }
        }
    }
}
