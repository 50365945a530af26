/*
 * Imports every downloaded CFDI XML in the folder PathXMLs into the SAT books, in batches of up to
 * 2000 files. Each file is parsed as version 3.3 or as the 3.2 model, checked against existing
 * masters by UUID, and expanded through CLS_SATProcess_DAL.BuildDataSATBooks into in-memory rows,
 * with extra rows for each payment and each payroll receipt. At the end of each batch the rows go
 * to the database in one InsertBooksSAT call, followed by the import log. Processed files are then
 * deleted or kept, and failed ones are moved to an error folder. The method returns an empty
 * string on success, or the message of the exception that stopped it.
 */
using System;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Reportes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Shared.Constants;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Shared.HelperClass;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.pagos10;
using System.Linq;
using System.Data.OleDb;
using Evrera.v5.Encryption;
using System.IO;
using SATDownloaderCore.DataLayer;
using SATDownloaderCore.EntityObjects;
using SATDownloaderCore.BusinessLayer;
using MinetraCore;
using LORVAVEX.EVRERA.Encryption;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CFDVia;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos;
using LORVAVEX.EVRERA;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Shared;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Nomina;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.UserInterface;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.Reporting.Layouts;
using LORVAVEX.MINETRA.CoreFoundation.eBook.UserInterface;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.UserInterface.Settings;
using LORVAVEX.EVRERA.Language;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using System.Collections.Generic;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using static LORVAVEX.EVRERA.GLOBAL;
using cfdv3_3 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using cfdv3_2 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2;
using Evrera.v5.BackgroundTask;
using DevExpress.XtraEditors;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    internal partial class CLS_ImportarCFDISAT
    {
        private string WS_ImportBulk()
        {
            try
            {
                // esMISATIX is true only when the license serial contains this fixed fragment. It
                // switches the AddendaNumOrdenSAT book on or off consistently at every stage:
                // schema load, book ids, BooksList registration, counter reset and per-file
                // extraction.
                bool esMISATIX = LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial.Contains("PACC-AR00-0000-000");

                // These three holders are overwritten per file by the Get* helpers below. A branch
                // that does not reassign them leaves the previous value in place: when esMISATIX
                // is false, or the fuel-statement setting is off, BuildDataSATBooks keeps getting
                // the instance created here.
                CLS_AddendaNumOrden_Info addendanumOrden = new CLS_AddendaNumOrden_Info();
                CLS_ValesDeDespensa_Info complementoValesDeDespensa = new CLS_ValesDeDespensa_Info();
                CLS_EstadoDeCuentaCombustibleInfo estadoDeCuentaCombustible = new CLS_EstadoDeCuentaCombustibleInfo();
                MssgGeneral = "Iniciando importación...";
                // importProcessSAT is the single writer for the whole run. The code below stores
                // book ids and table names on it once, swaps in a fresh BooksList and zeroed Id
                // counters for each batch, and then calls InsertBooksSAT and InsertBitacoraSAT on
                // it.
                CLS_SATProcess_DAL importProcessSAT = new CLS_SATProcess_DAL();
                importProcessSAT.IsMISATIX = esMISATIX;
                CLS_BitacoraInfo bitacoraInfo = new CLS_BitacoraInfo();
                CLS_gMaestraInfo gmaestraInfo = new CLS_gMaestraInfo();
                CLS_gMaestraSAT_BAL gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                gMaestraSAT_BAL.SetIsMisatix(esMISATIX);
                CLS_gMaestraSAT_DAL gMaestraSAT_DAL = new CLS_gMaestraSAT_DAL();
                CLS_CompaniaBAL compBAL = new CLS_CompaniaBAL();
                // The company record is handed both to each per-file XML reader (as FacturakInfo)
                // and to the catalog importer UtilImport (as CompanyInfo).
                CLS_CompaniaInfo watchmeInfo = compBAL.GetCompaniaInfo();//Obtener la información de la empresa

                // Loaded here for the setup phase and loaded again at the start of every batch. A
                // file therefore sees the settings current when its batch began, for example the
                // EstadoDeCuentaCombustible switch.
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                // Groupings and the company list are fetched once and shared by every
                // CLS_IoXML_BAL created per file, instead of being queried again for each XML.
                List<CLS_AgrupacionesInfo> AgrupacionesList = (new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault());
                List<CLS_CompConInfo> CompanyList = (new CLS_ComConBAL().GetEntityObjects());

                // Empty table schemas are read once, before any batch. Each per-batch BooksList is
                // built from these same DataTable variables through AddDTToProcess.
                System.Data.DataTable gMaestraSAT_table = gMaestraSAT_BAL.GetTableSchema("gMaestraSat", "1");
                System.Data.DataTable gComprobanteSATENC_table = gMaestraSAT_BAL.GetTableSchema("gComprobanteSATENC", "1");
                // The same book name is passed with "2" instead of "1". This table is the one
                // later registered under the name gComprobanteSATDET, just as ValesDeDespensaSAT
                // with "2" becomes ValesDeDespensaSATDET.
                System.Data.DataTable gComprobanteSATDET_table = gMaestraSAT_BAL.GetTableSchema("gComprobanteSATENC", "2");
                System.Data.DataTable Aud_ImpuestosTraslados_table = gMaestraSAT_BAL.GetTableSchema("Aud_ImpuestosTraslados", "1");
                System.Data.DataTable Aud_ImpuestosRetenciones_table = gMaestraSAT_BAL.GetTableSchema("Aud_ImpuestosRetenciones", "1");
                System.Data.DataTable ComplementosPagosPago1_table = gMaestraSAT_BAL.GetTableSchema("ComplementosPagosPagoSAT", "1");
                System.Data.DataTable ComplementosPagosPagoDocumentoRelacionado_table = gMaestraSAT_BAL.GetTableSchema("ComplementosPagosDoctoRelacionadoSAT", "1");
                System.Data.DataTable ComplementosPagosImpuestos_table = gMaestraSAT_BAL.GetTableSchema("ComplementosPagosImpuestosSAT", "1");
                System.Data.DataTable ComplementosPagosTraslado_table = gMaestraSAT_BAL.GetTableSchema("ComplementosPagosTrasladoSAT", "1");
                System.Data.DataTable ComplementosPagosRetencion_table = gMaestraSAT_BAL.GetTableSchema("ComplementosPagosRetencionSAT", "1");
                System.Data.DataTable gBitacoraSAT_table = gMaestraSAT_BAL.GetTableSchema("gBitacoraSAT", "1");
                System.Data.DataTable gRecibosSAT_table = gMaestraSAT_BAL.GetTableSchema("gRecibosSAT", "1");
                System.Data.DataTable ComercioExteriorSAT_table = gMaestraSAT_BAL.GetTableSchema("ComercioExteriorSAT", "1");
                System.Data.DataTable ComercioExteriorMercanciaSAT_table = gMaestraSAT_BAL.GetTableSchema("ComercioExteriorMercanciaSAT", "1");
                System.Data.DataTable MercanciaDescripcionEspecificaSAT_table = gMaestraSAT_BAL.GetTableSchema("MercanciaDescripcionEspecificaSAT", "1");
                System.Data.DataTable Aud_ImpuestoProducto_table = gMaestraSAT_BAL.GetTableSchema("Aud_ImpuestoProducto", "1");

                // The table stays null unless esMISATIX is true. Later uses of it sit behind the
                // same flag, so the null is never passed to AddDTToProcess.
                System.Data.DataTable AddendaNumOrdenSAT_table = null;
                if (esMISATIX)
                {
                    AddendaNumOrdenSAT_table = gMaestraSAT_BAL.GetTableSchema("AddendaNumOrdenSAT", "1");
                }
                System.Data.DataTable ValesDeDespensaSAT_table = gMaestraSAT_BAL.GetTableSchema("ValesDeDespensaSAT", "1");
                System.Data.DataTable ValesDeDespensaSATDET_table = gMaestraSAT_BAL.GetTableSchema("ValesDeDespensaSAT", "2");
                System.Data.DataTable EstadoDeCuentaCombustibleSAT_table = gMaestraSAT_BAL.GetTableSchema("EstadoDeCuentaCombustibleSAT", "1");

                MssgGeneral = "Obteniendo tablas para guardar...";
                // Each GetBook call reuses bookInfo. For every book, its Id (Cve_*) and header or
                // detail table name are copied onto importProcessSAT before the next call
                // overwrites bookInfo.
                CLS_Book booksBAL = new CLS_Book();
                CLS_BookInfo bookInfo = new CLS_BookInfo();

                bookInfo = booksBAL.GetBook("gMaestraSat");
                importProcessSAT.Cve_Maestra = bookInfo.Id;
                importProcessSAT.MaestraTableName = bookInfo.HeaderTableName;

                bookInfo = booksBAL.GetBook("gComprobanteSATENC");
                importProcessSAT.Cve_Comprobante = bookInfo.Id;
                importProcessSAT.ComprobanteTableName = bookInfo.HeaderTableName;
                importProcessSAT.ComprobanteDETTableName = bookInfo.DetailTableName;

                bookInfo = booksBAL.GetBook("Aud_ImpuestosTraslados");
                importProcessSAT.Cve_ImpuestoTras = bookInfo.Id;
                importProcessSAT.ImpuestoTrasTableName = bookInfo.HeaderTableName;

                bookInfo = booksBAL.GetBook("Aud_ImpuestosRetenciones");
                importProcessSAT.Cve_ImpuestoRet = bookInfo.Id;
                importProcessSAT.ImpuestoRetTableName = bookInfo.HeaderTableName;

                bookInfo = booksBAL.GetBook("ComplementosPagosPagoSAT");
                importProcessSAT.Cve_Pago = bookInfo.Id;
                importProcessSAT.PagoTableName = bookInfo.HeaderTableName;

                bookInfo = booksBAL.GetBook("ComplementosPagosDoctoRelacionadoSAT");
                importProcessSAT.Cve_PagoDocto = bookInfo.Id;
                importProcessSAT.PagoDoctoTableName = bookInfo.HeaderTableName;

                bookInfo = booksBAL.GetBook("ComplementosPagosImpuestosSAT");
                importProcessSAT.Cve_PagoImpuesto = bookInfo.Id;
                importProcessSAT.PagoImpuestoTableName = bookInfo.HeaderTableName;

                bookInfo = booksBAL.GetBook("ComplementosPagosTrasladoSAT");
                importProcessSAT.Cve_PagoTras = bookInfo.Id;
                importProcessSAT.PagoTrasTableName = bookInfo.HeaderTableName;

                bookInfo = booksBAL.GetBook("ComplementosPagosRetencionSAT");
                importProcessSAT.Cve_PagoRet = bookInfo.Id;
                importProcessSAT.PagoRetTableName = bookInfo.HeaderTableName;

                bookInfo = booksBAL.GetBook("gRecibosSAT");
                importProcessSAT.Cve_Recibo = bookInfo.Id;
                importProcessSAT.ReciboTableName = bookInfo.HeaderTableName;

                bookInfo = booksBAL.GetBook("gBitacoraSAT");
                importProcessSAT.Cve_Bitacora = bookInfo.Id;
                importProcessSAT.BitacoraTableName = bookInfo.HeaderTableName;

                bookInfo = booksBAL.GetBook("ComercioExteriorSAT");
                importProcessSAT.Cve_ComercioExteriorSAT = bookInfo.Id;
                importProcessSAT.ComercioExteriorSATTableName = bookInfo.HeaderTableName;

                bookInfo = booksBAL.GetBook("ComercioExteriorMercanciaSAT");
                importProcessSAT.Cve_ComercioExteriorMercanciaSAT = bookInfo.Id;
                importProcessSAT.ComercioExteriorMercanciaSATTableName = bookInfo.HeaderTableName;

                bookInfo = booksBAL.GetBook("MercanciaDescripcionEspecificaSAT");
                importProcessSAT.Cve_MercanciaDescripcionEspecificaSAT = bookInfo.Id;
                importProcessSAT.MercanciaDescripcionEspecificaSATTableName = bookInfo.HeaderTableName;

                bookInfo = booksBAL.GetBook("Aud_ImpuestoProducto");
                importProcessSAT.Cve_ImpuestoProducto = bookInfo.Id;
                importProcessSAT.ImpuestoProductoTableName = bookInfo.HeaderTableName;

                if (esMISATIX)
                {
                    bookInfo = booksBAL.GetBook("AddendaNumOrdenSAT");
                    importProcessSAT.Cve_numOrden = bookInfo.Id;
                    importProcessSAT.numOrdenTableName = bookInfo.HeaderTableName;
                }

                bookInfo = booksBAL.GetBook("ValesDeDespensaSAT");
                importProcessSAT.Cve_ValesDeDespensa = bookInfo.Id;
                importProcessSAT.ValesDeDespensaTableName = bookInfo.HeaderTableName;

                // The vouchers detail reuses the header book's Id and takes that book's
                // DetailTableName, because header and detail belong to one book.
                importProcessSAT.Cve_ValesDeDespensaDET = bookInfo.Id;
                importProcessSAT.ValesDeDespensaTableNameDET = bookInfo.DetailTableName;

                bookInfo = booksBAL.GetBook("EstadoDeCuentaCombustibleSAT");
                importProcessSAT.Cve_EstadoDeCuentaCombustible = bookInfo.Id;
                importProcessSAT.EstadoDeCuentaCombustibleTableName = bookInfo.HeaderTableName;

                // The import switches from the request are copied to fields and also into
                // UtilImport below. KeepFiles stays local and only decides, in the per-file
                // finally block, whether processed XMLs are deleted.
                AutoImmportClient = WSSolicitudInfo.ImportClients;
                AutoImmportSupplier = WSSolicitudInfo.ImportSuppliers;
                AutoImmportTrabajador = WSSolicitudInfo.ImportEmployes;
                AutoImmportProduct = WSSolicitudInfo.ImportProducts;
                AutoImportSupplierProduct = WSSolicitudInfo.ImportSuplierProduct;
                AutoImportTrabajadorProduct = WSSolicitudInfo.ImportEmployesProduct;
                bool KeepFiles = WSSolicitudInfo.KeepFiles;

                // One CLS_UtilImport lives for the whole run. ReadXML feeds it per file across all
                // batches, and ImportData is called once after the last batch.
                UtilImport = new CLS_UtilImport
                {
                    CallBack = new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack(),
                    CompanyInfo = watchmeInfo,
                    ImportClient = WSSolicitudInfo.ImportClients,
                    ImportProduct = WSSolicitudInfo.ImportProducts,
                    ImportSupplier = WSSolicitudInfo.ImportSuppliers,
                    ImportSupplierProduct = WSSolicitudInfo.ImportSuplierProduct,
                    ImportEmployee = WSSolicitudInfo.ImportEmployes,
                    ImportEmployeeConcept = WSSolicitudInfo.ImportEmployesProduct
                };

                MssgGeneral = "Cargando información de directorio...";

                // GetFiles without a SearchOption reads only the top folder. The ERRORES_IMPORTAR
                // subfolder created under it is therefore not picked up by a later run.
                DirectoryInfo importar = new DirectoryInfo(PathXMLs);
                FileInfo[] xmlFiles = importar.GetFiles("*.xml");
                int totalFiles = xmlFiles.Count();
                List<List<string>> fileToProcess = new List<List<string>>();
                List<string> fileList = new List<string>();
                int numberof1000 = 0;
                int numberOfFiles = 0;

                // The files are split into lists of at most 2000 paths. A list is closed either
                // when it reaches 2000 or on the last file. Example: 4500 files give batches of
                // 2000, 2000 and 500, and 0 files give no batch at all, so nothing but the catalog
                // step runs.
                foreach (FileInfo fileItem in xmlFiles)
                {
                    fileList.Add(fileItem.FullName);
                    numberOfFiles++;
                    numberof1000++;
                    if (numberof1000 == 2000 || numberOfFiles == totalFiles)
                    {
                        fileToProcess.Add(fileList);
                        fileList = new List<string>();
                        numberof1000 = 0;
                    }
                }

                // Each file advances progress by an equal share of 100. Example: 400 files give
                // 0.25 per file. With no files the divisor falls back to 1, which avoids a
                // division by zero.
                ProgressAmount = 100.0 / ((totalFiles > 0) ? totalFiles : 1);
                ProgressCounterBack = ProgressImport;

                // These lists are replaced at the start of every batch. UUIDProcessed therefore
                // holds only the current batch's successes, which decide whether that batch's
                // InsertBooksSAT runs.
                List<string> UUIDProcessed = new List<string>();
                List<string> UUIDImportError = new List<string>();

                foreach (List<string> fileProcessItem in fileToProcess)
                {
                    InicializarBooksAdicionales(gMaestraSAT_BAL);
                    UUIDProcessed = new List<string>();
                    UUIDImportError = new List<string>();
                    MssgGeneral = "Estableciendo tablas... ";
                    // A new BooksList is built for every batch. The names given here are the keys
                    // that the BooksList.Find lookups below rely on (gMaestraSat,
                    // gComprobanteSATENC, gComprobanteSATDET, gBitacoraSAT), so a renamed entry
                    // would make those lookups return null.
                    importProcessSAT.BooksList = new List<CLS_SATProcess_DAL.SATBooks>();
                    importProcessSAT.BooksList.Add(AddDTToProcess(gMaestraSAT_table, "gMaestraSat"));
                    importProcessSAT.BooksList.Add(AddDTToProcess(gComprobanteSATENC_table, "gComprobanteSATENC"));
                    importProcessSAT.BooksList.Add(AddDTToProcess(gComprobanteSATDET_table, "gComprobanteSATDET"));
                    importProcessSAT.BooksList.Add(AddDTToProcess(Aud_ImpuestosTraslados_table, "Aud_ImpuestosTraslados"));
                    importProcessSAT.BooksList.Add(AddDTToProcess(Aud_ImpuestosRetenciones_table, "Aud_ImpuestosRetenciones"));

                    importProcessSAT.BooksList.Add(AddDTToProcess(ComplementosPagosPago1_table, "ComplementosPagosPago"));
                    importProcessSAT.BooksList.Add(AddDTToProcess(ComplementosPagosPagoDocumentoRelacionado_table, "ComplementosPagosDoctoRelacionado"));
                    importProcessSAT.BooksList.Add(AddDTToProcess(ComplementosPagosImpuestos_table, "ComplementosPagosImpuestos"));
                    importProcessSAT.BooksList.Add(AddDTToProcess(ComplementosPagosTraslado_table, "ComplementosPagosTraslado"));
                    importProcessSAT.BooksList.Add(AddDTToProcess(ComplementosPagosRetencion_table, "ComplementosPagosRetencion"));

                    importProcessSAT.BooksList.Add(AddDTToProcess(gRecibosSAT_table, "gRecibosSAT"));

                    importProcessSAT.BooksList.Add(AddDTToProcess(gBitacoraSAT_table, "gBitacoraSAT"));

                    importProcessSAT.BooksList.Add(AddDTToProcess(ComercioExteriorSAT_table, "ComercioExteriorSAT"));
                    importProcessSAT.BooksList.Add(AddDTToProcess(ComercioExteriorMercanciaSAT_table, "ComercioExteriorMercanciaSAT"));
                    importProcessSAT.BooksList.Add(AddDTToProcess(MercanciaDescripcionEspecificaSAT_table, "MercanciaDescripcionEspecificaSAT"));
                    importProcessSAT.BooksList.Add(AddDTToProcess(Aud_ImpuestoProducto_table, "Aud_ImpuestoProducto"));
                    if (esMISATIX)
                    {
                        importProcessSAT.BooksList.Add(AddDTToProcess(AddendaNumOrdenSAT_table, "AddendaNumOrdenSAT"));
                    }

                    importProcessSAT.BooksList.Add(AddDTToProcess(ValesDeDespensaSAT_table, "ValesDeDespensaSAT"));
                    importProcessSAT.BooksList.Add(AddDTToProcess(ValesDeDespensaSATDET_table, "ValesDeDespensaSATDET"));
                    importProcessSAT.BooksList.Add(AddDTToProcess(EstadoDeCuentaCombustibleSAT_table, "EstadoDeCuentaCombustibleSAT"));

                    // Every row counter restarts at 0 per batch. The code below reads IdMaestra -
                    // 1 and IdComprobante - 1 as both the NUM_DOC and the row index of the last
                    // row built. This requires that each book's rows are appended exactly once per
                    // counter increment, starting from row 0 in each batch.
                    importProcessSAT.IdMaestra = 0;
                    importProcessSAT.IdComprobante = 0;
                    importProcessSAT.IdImpuestoTras = 0;
                    importProcessSAT.IdImpuestoRet = 0;
                    importProcessSAT.IdPago = 0;
                    importProcessSAT.IdPagoDocto = 0;
                    importProcessSAT.IdPagoImpuesto = 0;
                    importProcessSAT.IdPagoRet = 0;
                    importProcessSAT.IdPagoTras = 0;
                    importProcessSAT.IdRecibo = 0;
                    importProcessSAT.IdBitacora = 0;
                    importProcessSAT.IdComercioExteriorSAT = 0;
                    importProcessSAT.IdComercioExteriorMercanciaSAT = 0;
                    importProcessSAT.IdMercanciaDescripcionEspecificaSAT = 0;
                    importProcessSAT.IdImpuestoProducto = 0;
                    if (esMISATIX)
                    {
                        importProcessSAT.IdnumOrden = 0;
                    }

                    importProcessSAT.IdValesDeDespensa = 0;
                    importProcessSAT.IdValesDeDespensaDET = 0;
                    importProcessSAT.IdEstadoDeCuentaCombustible = 0;
                    UUIDProcessed = new List<string>();
                    UUIDImportError = new List<string>();
                    MssgGeneral = "Leyendo los XMLs descargados...";
                    ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                    // Each file runs in its own try block. A failure is recorded as the file's
                    // message and does not stop the batch. The finally block always adds one
                    // gBitacoraSAT row per file.
                    foreach (string fileItem in fileProcessItem)
                    {
                        // idMaestra becomes positive only when the duplicate check finds an
                        // existing master. The log row then stores its negated value.
                        int idMaestra = 0;
                        // ContFilesProcessed is not reset per batch, so the "n de total" text
                        // keeps counting across batches.
                        ContFilesProcessed++;
                        string Message = string.Empty;
                        bool moveFileAfter = true;
                        // Resetting to null lets the finally block tell whether the file got as
                        // far as parsing. If it did not, the log row gets an empty XMLSAT and the
                        // origin "Desconocido".
                        gmaestraInfo = null;
                        try
                        {
                            // Takes the file name between the last backslash and the last dot as a
                            // provisional UUID. Example: C:\descargas\ABC123.xml gives ABC123.
                            // This name is later used for the error-folder copy and for
                            // FileNameSAT.
                            UUIDFile = fileItem.Substring(fileItem.LastIndexOf("\\") + 1, fileItem.LastIndexOf(".") - fileItem.LastIndexOf("\\") - 1);
                            UUIDActivo = UUIDFile;

                            // A listed file that has vanished is reported without moving anything.
                            // moveFileAfter = false sends the finally block straight to
                            // SetResultToImported with failure. Progress is not advanced because
                            // IncrementProgress comes after this check.
                            if (!File.Exists(fileItem))
                            {
                                moveFileAfter = false;
                                throw new Exception("Por error del SAT, el archivo no se descargó.");
                            }
                            // Example text: the 15th of 400 files named abc gives "15 de 400
                            // [ABC]".
                            MssgByXML = string.Format("{1} de {2} [{0}]", UUIDFile.ToUpper(), ContFilesProcessed, totalFiles);
                            IncrementProgress();
                            bitacoraInfo = new CLS_BitacoraInfo();
                            // A new reader is created per file, so the tax, payment and
                            // foreign-trade lists read back after parsing belong only to this XML.
                            CLS_IoXML_BAL xmlIO_BAL = new CLS_IoXML_BAL
                            {
                                FacturakInfo = watchmeInfo,
                                GralConfig = ConfGeneralInfo,
                                AgrupacionesList = AgrupacionesList,
                                CompanyList = CompanyList
                            };
                            // A file that fails IsValid raises no exception. Message stays empty,
                            // so the finally block handles it like a success: the file is deleted
                            // unless KeepFiles is set, and it is logged with IdgMaestraSAT =
                            // IdMaestra - 1. It is never added to UUIDProcessed.
                            if (xmlIO_BAL.IsValid(fileItem))
                            {
                                gmaestraInfo = new CLS_gMaestraInfo();
                                // The raw XML text is kept on the master. The nómina branch and
                                // UtilImport.ReadXML read it again, and it is copied to XMLSAT in
                                // the log row.
                                gmaestraInfo.XML = xmlIO_BAL.ReadTextFile(fileItem);
                                CLS_gComprobanteInfo gComprobanteInfo = LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_IoXMLBAL.CreategComprobanteObject(null, gmaestraInfo, 0);

                                cfdv3_3.Comprobante comprobantev3_3 = new cfdv3_3.Comprobante();
                                cfdv3_2.Comprobante comprobantev3_2 = new cfdv3_2.Comprobante();
                                // Only the exact string "3.3" takes the 3.3 model. Any other
                                // version value is loaded through the 3.2 classes.
                                string VersionCFDI = gMaestraSAT_BAL.GetVersionComprobante(gmaestraInfo.XML);
                                if (VersionCFDI == "3.3")
                                {
                                    comprobantev3_3 = cfdv3_3.Comprobante.LoadFromFile(fileItem);
                                    gmaestraInfo = xmlIO_BAL.GetXMLInfo3_3(gmaestraInfo, comprobantev3_3, bitacoraInfo);
                                    xmlIO_BAL.SetRetencionesLocales33(comprobantev3_3);
                                    xmlIO_BAL.SetImpuestoISH(ref gmaestraInfo, comprobantev3_3);
                                    xmlIO_BAL.SetTrasladosLocales33(comprobantev3_3);
                                    gComprobanteInfo = xmlIO_BAL.CreategComprobanteObject3_3(gComprobanteInfo, comprobantev3_3, fileItem);
                                    // From here on, the UUID parsed from the document replaces the
                                    // file-name guess for duplicate detection, result reporting
                                    // and the success list.
                                    UUIDActivo = gmaestraInfo.uuid;
                                    if (esMISATIX)
                                    {
                                        addendanumOrden = GetAddendanumOrden(gmaestraInfo, new CLS_AddendaNumOrden_Info());
                                    }
                                    // Both extractors run on the parsed master. When
                                    // GetEstadoDeCuentaCombustible returns null, the DAL is
                                    // flagged through IsNullEstadoDeCuentaCombustible and still
                                    // receives the null.
                                    complementoValesDeDespensa = GetComplementoValesDeDespensa(gmaestraInfo);
                                    // The fuel-statement complement is only read when the general
                                    // setting is on. Otherwise the holder keeps whatever value it
                                    // already had.
                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        estadoDeCuentaCombustible = GetEstadoDeCuentaCombustible(gmaestraInfo);
                                        if (estadoDeCuentaCombustible == null)
                                        {
                                            importProcessSAT.IsNullEstadoDeCuentaCombustible = true;
                                        }
                                    }
                                }
                                else
                                {
                                    // Mirrors the 3.3 branch with the 3.2 readers. The 3.3-only
                                    // SetRetencionesLocales33 step has no counterpart here.
                                    comprobantev3_2 = cfdv3_2.Comprobante.LoadFromFile(fileItem);
                                    gmaestraInfo = xmlIO_BAL.GetXMLInfo(gmaestraInfo, comprobantev3_2, bitacoraInfo);
                                    xmlIO_BAL.SetImpuestoISH(ref gmaestraInfo, comprobantev3_2);
                                    xmlIO_BAL.SetTrasladosLocales32(comprobantev3_2);
                                    gComprobanteInfo = LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_IoXMLBAL.CreategComprobanteObject(gComprobanteInfo, comprobantev3_2, fileItem);
                                    UUIDActivo = gmaestraInfo.uuid;
                                    if (esMISATIX)
                                    {
                                        addendanumOrden = GetAddendanumOrden(gmaestraInfo, new CLS_AddendaNumOrden_Info());
                                    }
                                    complementoValesDeDespensa = GetComplementoValesDeDespensa(gmaestraInfo);
                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        estadoDeCuentaCombustible = GetEstadoDeCuentaCombustible(gmaestraInfo);
                                        if (estadoDeCuentaCombustible == null)
                                        {
                                            importProcessSAT.IsNullEstadoDeCuentaCombustible = true;
                                        }
                                    }
                                }

                                // The file is added to the imported list before the duplicate
                                // test. A duplicate therefore still appears there, and the finally
                                // block later updates its result.
                                AddRowToImported(gmaestraInfo);
                                // A positive id means this UUID is already stored. The thrown
                                // message is matched verbatim in the finally block, which then
                                // removes the file like a success, reports it as successful and
                                // logs the negated id. Changing the text would break that
                                // matching.
                                idMaestra = importProcessSAT.GetIdMaestra(UUIDActivo);
                                if (idMaestra > 0)
                                {
                                    throw new Exception("El comprobante ya existe");
                                }


                                // These getters return what the reader collected while parsing
                                // this file. They must run after the version-specific calls above.
                                List<CLS_ImpuestosTrasladosInfo> ListadoImpTrasladados = xmlIO_BAL.GetImpuestosTrasladados();
                                List<CLS_ImpuestosRetencionesInfo> ListadoImpRetenidos = xmlIO_BAL.GetImpuestosRetenidos();
                                List<CLS_PagoSATInfo> ListadoPagos = xmlIO_BAL.GetPagos();
                                List<CLS_ComercioExteriorSATInfo> ListadoComercioExterior = xmlIO_BAL.GetComercioExteriorList();

                                // Without payments, one set of book rows is built. With payments,
                                // BuildDataSATBooks is called once per payment, each time with a
                                // one-item list and the same taxes and complements. Any message it
                                // returns aborts the file through the error path.
                                if (ListadoPagos.Count == 0)
                                {
                                    string mensaje = importProcessSAT.BuildDataSATBooks(gmaestraInfo, gComprobanteInfo,
                                    ListadoImpTrasladados, ListadoImpRetenidos, ListadoPagos, ListadoComercioExterior, addendanumOrden, complementoValesDeDespensa, estadoDeCuentaCombustible);
                                    if (!string.IsNullOrEmpty(mensaje)) { throw new Exception(mensaje); }
                                }
                                else
                                {
                                    // Every payment after the first gets its own UUID suffix on
                                    // both master and comprobante. Example: three payments on UUID
                                    // X produce X, X-1 and X-2. gmaestraInfo.uuid is left holding
                                    // the last suffix, which makes it longer than 36 characters.
                                    // The log row then stores an empty XMLSAT.
                                    string UUIDOriginal = gmaestraInfo.uuid;
                                    for (int i = 0; i < ListadoPagos.Count; i++)
                                    {
                                        List<CLS_PagoSATInfo> ListaPagoItem = new List<CLS_PagoSATInfo>();
                                        ListaPagoItem.Add(ListadoPagos[i]);
                                        if (i > 0)
                                        {
                                            gmaestraInfo.uuid = string.Format("{0}-{1}", UUIDOriginal, i.ToString());
                                            gComprobanteInfo.UUID = string.Format("{0}-{1}", UUIDOriginal, i.ToString());
                                        }
                                        string mensaje = importProcessSAT.BuildDataSATBooks(gmaestraInfo, gComprobanteInfo,
                                            ListadoImpTrasladados, ListadoImpRetenidos, ListaPagoItem, ListadoComercioExterior, addendanumOrden, complementoValesDeDespensa, estadoDeCuentaCombustible);
                                        if (!string.IsNullOrEmpty(mensaje)) { throw new Exception(mensaje); }
                                    }

                                }

                                // Payroll receipts get extra gRecibosSAT rows. When one XML yields
                                // several payroll datasets, the master and comprobante rows are
                                // duplicated so that each receipt has its own pair.
                                if (gmaestraInfo.Origen == "Recibos de Nómina")
                                {
                                    CLS_ReciboSAT_BAL reciboSAT_BAL = new CLS_ReciboSAT_BAL();
                                    cfdv3_2.Comprobante cfdiv3_2 = new cfdv3_2.Comprobante();
                                    // The payroll readers take the 3.2 model, so a 3.3 document is
                                    // copied into one. The copy takes the complement nodes, the
                                    // issuer, the receiver, serie, folio, currency, payment data,
                                    // totals and concepts. The receiver address is filled with
                                    // empty strings.
                                    if (VersionCFDI == "3.3")
                                    {
                                        cfdiv3_2.Complemento = new cfdv3_2.ComprobanteComplemento();
                                        cfdiv3_2.Complemento.Any = comprobantev3_3.Complemento.Any;
                                        cfdiv3_2.Emisor = new cfdv3_2.ComprobanteEmisor();
                                        cfdiv3_2.Emisor.rfc = comprobantev3_3.Emisor.Rfc;
                                        cfdiv3_2.Emisor.nombre = comprobantev3_3.Emisor.Nombre;
                                        cfdiv3_2.Receptor = new cfdv3_2.ComprobanteReceptor();
                                        cfdiv3_2.Receptor.rfc = comprobantev3_3.Receptor.Rfc;
                                        cfdiv3_2.Receptor.nombre = comprobantev3_3.Receptor.Nombre;
                                        cfdiv3_2.Receptor.Domicilio = new cfdv3_2.t_Ubicacion();
                                        cfdiv3_2.Receptor.Domicilio.calle = "";
                                        cfdiv3_2.Receptor.Domicilio.noExterior = "";
                                        cfdiv3_2.Receptor.Domicilio.noInterior = "";
                                        cfdiv3_2.Receptor.Domicilio.referencia = "";
                                        cfdiv3_2.Receptor.Domicilio.colonia = "";
                                        cfdiv3_2.Receptor.Domicilio.localidad = "";
                                        cfdiv3_2.Receptor.Domicilio.municipio = "";
                                        cfdiv3_2.Receptor.Domicilio.estado = "";
                                        cfdiv3_2.Receptor.Domicilio.pais = "";
                                        cfdiv3_2.Receptor.Domicilio.codigoPostal = "";
                                        cfdiv3_2.serie = comprobantev3_3.Serie;
                                        cfdiv3_2.folio = comprobantev3_3.Folio;
                                        cfdiv3_2.Moneda = comprobantev3_3.Moneda;
                                        cfdiv3_2.TipoCambio = comprobantev3_3.TipoCambio.ToString();
                                        cfdiv3_2.metodoDePago = comprobantev3_3.MetodoPago;
                                        cfdiv3_2.condicionesDePago = comprobantev3_3.CondicionesDePago;
                                        cfdiv3_2.formaDePago = comprobantev3_3.FormaPago;
                                        cfdiv3_2.subTotal = comprobantev3_3.SubTotal;
                                        cfdiv3_2.total = comprobantev3_3.Total;
                                        cfdiv3_2.Conceptos = new List<cfdv3_2.ComprobanteConcepto>();
                                        // ClaveUnidad is mapped to the 3.2 unidad field. The
                                        // concept order is kept, so index 0 here matches index 0
                                        // of the 3.3 document.
                                        foreach (var c in comprobantev3_3.Conceptos)
                                        {
                                            cfdv3_2.ComprobanteConcepto con = new cfdv3_2.ComprobanteConcepto();
                                            con.cantidad = c.Cantidad;
                                            con.descripcion = c.Descripcion;
                                            con.importe = c.Importe;
                                            con.noIdentificacion = c.NoIdentificacion;
                                            con.unidad = c.ClaveUnidad;
                                            con.valorUnitario = c.ValorUnitario;
                                            cfdiv3_2.Conceptos.Add(con);
                                        }
                                        // Reading Conceptos[0] requires at least one concept. An
                                        // empty list throws here, and the file goes to the error
                                        // path.
                                        cfdiv3_2.Conceptos[0].descripcion = comprobantev3_3.Conceptos[0].Descripcion;
                                    }
                                    else
                                    {
                                        cfdiv3_2 = comprobantev3_2;
                                    }

                                    List<CLS_BookDataset> ListadoBooksDataSet_Nomina = new List<CLS_BookDataset>();
                                    string Version = "";
                                    // ReadXml infers tables from the element names. A Nomina
                                    // element becomes the "Nomina" table, and its Version
                                    // attribute becomes a column.
                                    DataSet nominaTable = new DataSet();
                                    nominaTable.ReadXml(fileItem);
                                    if (nominaTable != null)
                                    {
                                        if (nominaTable.Tables.Contains("Nomina") && nominaTable.Tables["Nomina"].Rows.Count > 0)
                                        {
                                            if (nominaTable.Tables["Nomina"].Columns.Contains("Version"))
                                            {
                                                // Only Version "1.2" uses the 1.2 reader. Any other
                                                // value present is handled as 1.1. With no Nomina
                                                // rows or no Version column the list stays empty,
                                                // and no receipt rows are added.
                                                if (nominaTable.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                                {
                                                    Version = "1.2";
                                                    ListadoBooksDataSet_Nomina = reciboSAT_BAL.GetNomina12BookDataSet_List(fileItem, cfdiv3_2, gmaestraInfo.uuid);
                                                }
                                                else
                                                {
                                                    Version = "1.1";
                                                    ListadoBooksDataSet_Nomina = reciboSAT_BAL.GetNominaBookDataSet_List(fileItem, cfdiv3_2, gmaestraInfo.uuid);
                                                }
                                            }

                                        }
                                    }

                                    if (ListadoBooksDataSet_Nomina.Count > 0)
                                    {
                                        int i = 0;
                                        foreach (var item in ListadoBooksDataSet_Nomina)
                                        {
                                            // The payroll fields are read from the first header
                                            // row of each dataset. They feed both the receipt rows
                                            // and the master and comprobante totals below.
                                            string ClaveNomina = item.HeaderTable.Rows[0]["ClaveNominaSAT"] != DBNull.Value ? item.HeaderTable.Rows[0]["ClaveNominaSAT"].ToString() : string.Empty;
                                            // From the second dataset on, the hyphen-free UUID
                                            // inside the key gets the dataset index appended.
                                            // Example: UUID AB-CD turns key ...ABCD... into
                                            // ...ABCD1... for i = 1.
                                            if (i > 0)
                                            {
                                                ClaveNomina = ClaveNomina.Replace(gmaestraInfo.uuid.Replace("-", ""), string.Format("{0}{1}", gmaestraInfo.uuid.Replace("-", ""), i.ToString()));
                                            }
                                            // Dates are written as text in "yyyy-MM-dd H:mm:ss",
                                            // with the hour not zero-padded, for example
                                            // 2021-03-05 9:07:00. This is the same layout used for
                                            // FHA_ALTA and the log timestamps.
                                            string FechaPagoSAT = item.HeaderTable.Rows[0]["FechaPagoSAT"] == DBNull.Value ? string.Empty : (Convert.ToDateTime(item.HeaderTable.Rows[0]["FechaPagoSAT"]).ToString("yyyy-MM-dd H:mm:ss"));
                                            string PeriodicidadPagoSAT = item.HeaderTable.Rows[0]["PeriodicidadPagoSAT"] != DBNull.Value ? item.HeaderTable.Rows[0]["PeriodicidadPagoSAT"].ToString() : string.Empty;
                                            double TotalSAT = item.HeaderTable.Rows[0]["TotalSAT"] != DBNull.Value ? Convert.ToDouble(item.HeaderTable.Rows[0]["TotalSAT"].ToString()) : 0;
                                            double SubtotalSAT = item.HeaderTable.Rows[0]["SubtotalSAT"] != DBNull.Value ? Convert.ToDouble(item.HeaderTable.Rows[0]["SubtotalSAT"].ToString()) : 0;
                                            // The discount is derived as subtotal minus total.
                                            // Example: SubtotalSAT 1000 and TotalSAT 850 give
                                            // DescuentoSAT 150.
                                            double DescuentoSAT = SubtotalSAT - TotalSAT;
                                            // One gRecibosSAT row is written per header row. It is
                                            // added to the schema table from the setup phase, not
                                            // looked up in BooksList. Each optional field is
                                            // copied only when its column exists, and DBNull is
                                            // stored otherwise.
                                            foreach (DataRow row in item.HeaderTable.Rows)
                                            {
                                                DataRow rown = gRecibosSAT_table.NewRow();
                                                rown["NUM_DOC"] = importProcessSAT.IdRecibo;
                                                rown["CVE_BLOQ"] = importProcessSAT.Cve_Recibo;
                                                rown["ComprobanteBookIdSAT"] = importProcessSAT.Cve_Comprobante;
                                                rown["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                                rown["USUARIO"] = gUsuario.Iniciales;
                                                rown["NUMDOCPADRE"] = 0; rown["BLQPADRE"] = 0; rown["CONT_ENC"] = 1;
                                                rown["ClaveNominaSAT"] = ClaveNomina;
                                                // For the first dataset the receipt points at the
                                                // comprobante that BuildDataSATBooks just built,
                                                // IdComprobante - 1. For later datasets it points at
                                                // IdComprobante, the index that the cloned
                                                // comprobante receives below. Example: counter 5
                                                // gives row 4 for i = 0 and row 5 for i = 1.
                                                rown["ComprobanteIdSAT"] = importProcessSAT.IdComprobante - (i == 0 ? 1 : 0);
                                                rown["TipoNominaSAT"] = row.Table.Columns.Contains("TipoNominaSAT") ? row["TipoNominaSAT"] : DBNull.Value;
                                                rown["EmisorCurpSAT"] = row.Table.Columns.Contains("EmisorCurpSAT") ? row["EmisorCurpSAT"] : DBNull.Value;
                                                rown["SindicalizadoSAT"] = row.Table.Columns.Contains("SindicalizadoSAT") ? row["SindicalizadoSAT"] : DBNull.Value;
                                                rown["ClaveEntFedSAT"] = row.Table.Columns.Contains("ClaveEntFedSAT") ? row["ClaveEntFedSAT"] : DBNull.Value;
                                                rown["SubRFCLaboraSAT"] = row.Table.Columns.Contains("SubRFCLaboraSAT") ? row["SubRFCLaboraSAT"] : DBNull.Value;
                                                rown["TipoOtroPagoSAT"] = row.Table.Columns.Contains("TipoOtroPagoSAT") ? row["TipoOtroPagoSAT"] : DBNull.Value;
                                                rown["OtroPagoClaveSAT"] = row.Table.Columns.Contains("OtroPagoClaveSAT") ? row["OtroPagoClaveSAT"] : DBNull.Value;
                                                rown["VersionSAT"] = row.Table.Columns.Contains("VersionSAT") ? row["VersionSAT"] : DBNull.Value;
                                                rown["Series_FoliosSAT"] = row.Table.Columns.Contains("Series_FoliosSAT") ? row["Series_FoliosSAT"] : DBNull.Value;
                                                rown["ConceptoPagoSAT"] = row.Table.Columns.Contains("ConceptoPagoSAT") ? row["ConceptoPagoSAT"] : DBNull.Value;
                                                rown["FormaPagoSAT"] = row.Table.Columns.Contains("FormaPagoSAT") ? row["FormaPagoSAT"] : DBNull.Value;
                                                rown["CondicionesDePagoSAT"] = row.Table.Columns.Contains("CondicionesDePagoSAT") ? row["CondicionesDePagoSAT"] : DBNull.Value;
                                                rown["MetodoPagoSAT"] = row.Table.Columns.Contains("MetodoPagoSAT") ? row["MetodoPagoSAT"] : DBNull.Value;
                                                rown["ErrorMessageSAT"] = row.Table.Columns.Contains("ErrorMessageSAT") ? row["ErrorMessageSAT"] : DBNull.Value;
                                                rown["NoInteriorSAT"] = row.Table.Columns.Contains("NoInteriorSAT") ? row["NoInteriorSAT"] : DBNull.Value;
                                                rown["IdOperationSAT"] = row.Table.Columns.Contains("IdOperationSAT") ? row["IdOperationSAT"] : DBNull.Value;
                                                rown["FolioSAT"] = row.Table.Columns.Contains("FolioSAT") ? row["FolioSAT"] : DBNull.Value;
                                                rown["TipoRegimenSAT"] = row.Table.Columns.Contains("TipoRegimenSAT") ? row["TipoRegimenSAT"] : DBNull.Value;
                                                rown["TipoPercepcion_DeduccionSAT"] = row.Table.Columns.Contains("TipoPercepcion_DeduccionSAT") ? row["TipoPercepcion_DeduccionSAT"] : DBNull.Value;
                                                rown["TipoMovimientoSAT"] = row.Table.Columns.Contains("TipoMovimientoSAT") ? row["TipoMovimientoSAT"] : DBNull.Value;
                                                rown["TipoJornadaSAT"] = row.Table.Columns.Contains("TipoJornadaSAT") ? row["TipoJornadaSAT"] : DBNull.Value;
                                                rown["TipoHorasExtraSAT"] = row.Table.Columns.Contains("TipoHorasExtraSAT") ? row["TipoHorasExtraSAT"] : DBNull.Value;
                                                rown["TipoContratoSAT"] = row.Table.Columns.Contains("TipoContratoSAT") ? row["TipoContratoSAT"] : DBNull.Value;
                                                rown["SucursalSAT"] = row.Table.Columns.Contains("SucursalSAT") ? row["SucursalSAT"] : DBNull.Value;
                                                rown["SerieSAT"] = row.Table.Columns.Contains("SerieSAT") ? row["SerieSAT"] : DBNull.Value;
                                                rown["RiesgoPuestoSAT"] = row.Table.Columns.Contains("RiesgoPuestoSAT") ? row["RiesgoPuestoSAT"] : DBNull.Value;
                                                rown["RFCSAT"] = row.Table.Columns.Contains("RFCSAT") ? row["RFCSAT"] : DBNull.Value;
                                                rown["RegistroPatronalSAT"] = row.Table.Columns.Contains("RegistroPatronalSAT") ? row["RegistroPatronalSAT"] : DBNull.Value;
                                                rown["RfcPatronOrigenSAT"] = row.Table.Columns.Contains("RfcPatronOrigenSAT") ? row["RfcPatronOrigenSAT"] : DBNull.Value;
                                                rown["ReferenciaSAT"] = row.Table.Columns.Contains("ReferenciaSAT") ? row["ReferenciaSAT"] : DBNull.Value;
                                                rown["RazonSocialSAT"] = row.Table.Columns.Contains("RazonSocialSAT") ? row["RazonSocialSAT"] : DBNull.Value;
                                                rown["PuestoSAT"] = row.Table.Columns.Contains("PuestoSAT") ? row["PuestoSAT"] : DBNull.Value;
                                                rown["PeriodicidadPagoSAT"] = row.Table.Columns.Contains("PeriodicidadPagoSAT") ? row["PeriodicidadPagoSAT"] : DBNull.Value;
                                                rown["PaisSAT"] = row.Table.Columns.Contains("PaisSAT") ? row["PaisSAT"] : DBNull.Value;
                                                rown["NumSeguridadSocialSAT"] = row.Table.Columns.Contains("NumSeguridadSocialSAT") ? row["NumSeguridadSocialSAT"] : DBNull.Value;
                                                rown["NumEmpleadoSAT"] = row.Table.Columns.Contains("NumEmpleadoSAT") ? row["NumEmpleadoSAT"] : DBNull.Value;
                                                rown["NoExteriorSAT"] = row.Table.Columns.Contains("NoExteriorSAT") ? row["NoExteriorSAT"] : DBNull.Value;
                                                rown["NoControlSAT"] = row.Table.Columns.Contains("NoControlSAT") ? row["NoControlSAT"] : DBNull.Value;
                                                rown["MunicipioSAT"] = row.Table.Columns.Contains("MunicipioSAT") ? row["MunicipioSAT"] : DBNull.Value;
                                                rown["MonedaSAT"] = row.Table.Columns.Contains("MonedaSAT") ? row["MonedaSAT"] : DBNull.Value;
                                                rown["LocalidadSAT"] = row.Table.Columns.Contains("LocalidadSAT") ? row["LocalidadSAT"] : DBNull.Value;
                                                rown["EstadoSAT"] = row.Table.Columns.Contains("EstadoSAT") ? row["EstadoSAT"] : DBNull.Value;
                                                rown["EmailSAT"] = row.Table.Columns.Contains("EmailSAT") ? row["EmailSAT"] : DBNull.Value;
                                                rown["DepartamentoSAT"] = row.Table.Columns.Contains("DepartamentoSAT") ? row["DepartamentoSAT"] : DBNull.Value;
                                                rown["CURPSAT"] = row.Table.Columns.Contains("CURPSAT") ? row["CURPSAT"] : DBNull.Value;
                                                rown["ConceptoSAT"] = row.Table.Columns.Contains("ConceptoSAT") ? row["ConceptoSAT"] : DBNull.Value;
                                                rown["ColoniaSAT"] = row.Table.Columns.Contains("ColoniaSAT") ? row["ColoniaSAT"] : DBNull.Value;
                                                rown["CodigoPostalSAT"] = row.Table.Columns.Contains("CodigoPostalSAT") ? row["CodigoPostalSAT"] : DBNull.Value;
                                                rown["ClaveSAT"] = row.Table.Columns.Contains("ClaveSAT") ? row["ClaveSAT"] : DBNull.Value;
                                                rown["CLABESAT"] = row.Table.Columns.Contains("CLABESAT") ? row["CLABESAT"] : DBNull.Value;
                                                rown["CalleSAT"] = row.Table.Columns.Contains("CalleSAT") ? row["CalleSAT"] : DBNull.Value;
                                                rown["BancoSAT"] = row.Table.Columns.Contains("BancoSAT") ? row["BancoSAT"] : DBNull.Value;
                                                rown["CuentaBancariaSAT"] = row.Table.Columns.Contains("CuentaBancariaSAT") ? row["CuentaBancariaSAT"] : DBNull.Value;
                                                rown["AntiguedadSAT"] = row.Table.Columns.Contains("AntiguedadSAT") ? row["AntiguedadSAT"] : DBNull.Value;
                                                rown["OrigenRecursoSAT"] = row.Table.Columns.Contains("OrigenRecursoSAT") ? row["OrigenRecursoSAT"] : DBNull.Value;
                                                rown["OtroPagoConceptoSAT"] = row.Table.Columns.Contains("OtroPagoConceptoSAT") ? row["OtroPagoConceptoSAT"] : DBNull.Value;
                                                rown["FechaPagoSAT"] = row.Table.Columns.Contains("FechaPagoSAT") ? row["FechaPagoSAT"] : DBNull.Value;
                                                rown["FechaInicioRelLaboralSAT"] = row.Table.Columns.Contains("FechaInicioRelLaboralSAT") ? row["FechaInicioRelLaboralSAT"] : DBNull.Value;
                                                // A start date that is present is reformatted to the
                                                // same text layout as the other dates.
                                                if (rown["FechaInicioRelLaboralSAT"] != DBNull.Value)
                                                {
                                                    rown["FechaInicioRelLaboralSAT"] = Convert.ToDateTime(row["FechaInicioRelLaboralSAT"]).ToString("yyyy-MM-dd H:mm:ss");
                                                }
                                                rown["FechaInicialPagoSAT"] = row.Table.Columns.Contains("FechaInicialPagoSAT") ? row["FechaInicialPagoSAT"] : DBNull.Value;
                                                rown["FechaFinalPagoSAT"] = row.Table.Columns.Contains("FechaFinalPagoSAT") ? row["FechaFinalPagoSAT"] : DBNull.Value;
                                                rown["IsInGuardataSAT"] = row.Table.Columns.Contains("IsInGuardataSAT") ? row["IsInGuardataSAT"] : DBNull.Value;
                                                rown["IsCanceledSAT"] = row.Table.Columns.Contains("IsCanceledSAT") ? row["IsCanceledSAT"] : DBNull.Value;
                                                rown["IdBitacoraSAT"] = row.Table.Columns.Contains("IdBitacoraSAT") ? row["IdBitacoraSAT"] : DBNull.Value;
                                                rown["ProcesadoSAT"] = row.Table.Columns.Contains("ProcesadoSAT") ? row["ProcesadoSAT"] : DBNull.Value;
                                                rown["TotalSAT"] = row.Table.Columns.Contains("TotalSAT") ? row["TotalSAT"] : DBNull.Value;
                                                rown["TipoIncapacidadSAT"] = row.Table.Columns.Contains("TipoIncapacidadSAT") ? row["TipoIncapacidadSAT"] : DBNull.Value;
                                                rown["TipodeCambioSAT"] = row.Table.Columns.Contains("TipodeCambioSAT") ? row["TipodeCambioSAT"] : DBNull.Value;
                                                rown["SubtotalSAT"] = row.Table.Columns.Contains("SubtotalSAT") ? row["SubtotalSAT"] : DBNull.Value;
                                                rown["SalarioDiarioIntegradoSAT"] = row.Table.Columns.Contains("SalarioDiarioIntegradoSAT") ? row["SalarioDiarioIntegradoSAT"] : DBNull.Value;
                                                rown["SalarioBaseCotAporSAT"] = row.Table.Columns.Contains("SalarioBaseCotAporSAT") ? row["SalarioBaseCotAporSAT"] : DBNull.Value;
                                                rown["NumDiasPagadosSAT"] = row.Table.Columns.Contains("NumDiasPagadosSAT") ? row["NumDiasPagadosSAT"] : DBNull.Value;
                                                rown["IVAImporteSAT"] = row.Table.Columns.Contains("IVAImporteSAT") ? row["IVAImporteSAT"] : DBNull.Value;
                                                rown["ImportePagadoHorasExtraSAT"] = row.Table.Columns.Contains("ImportePagadoHorasExtraSAT") ? row["ImportePagadoHorasExtraSAT"] : DBNull.Value;
                                                rown["ImporteGravadoSAT"] = row.Table.Columns.Contains("ImporteGravadoSAT") ? row["ImporteGravadoSAT"] : DBNull.Value;
                                                rown["ImporteExentoSAT"] = row.Table.Columns.Contains("ImporteExentoSAT") ? row["ImporteExentoSAT"] : DBNull.Value;
                                                rown["HorasExtraSAT"] = row.Table.Columns.Contains("HorasExtraSAT") ? row["HorasExtraSAT"] : DBNull.Value;
                                                rown["DiasIncapacidadSAT"] = row.Table.Columns.Contains("DiasIncapacidadSAT") ? row["DiasIncapacidadSAT"] : DBNull.Value;
                                                rown["DiasHorasExtraSAT"] = row.Table.Columns.Contains("DiasHorasExtraSAT") ? row["DiasHorasExtraSAT"] : DBNull.Value;
                                                rown["DescuentoIncapacidadSAT"] = row.Table.Columns.Contains("DescuentoIncapacidadSAT") ? row["DescuentoIncapacidadSAT"] : DBNull.Value;
                                                rown["MontoRecursoPropioSAT"] = row.Table.Columns.Contains("MontoRecursoPropioSAT") ? row["MontoRecursoPropioSAT"] : DBNull.Value;
                                                rown["SubPorcentajeTiempoSAT"] = row.Table.Columns.Contains("SubPorcentajeTiempoSAT") ? row["SubPorcentajeTiempoSAT"] : DBNull.Value;
                                                rown["AccionValorMercadoSAT"] = row.Table.Columns.Contains("AccionValorMercadoSAT") ? row["AccionValorMercadoSAT"] : DBNull.Value;
                                                rown["AccionPrecioAlOtorgarseSAT"] = row.Table.Columns.Contains("AccionPrecioAlOtorgarseSAT") ? row["AccionPrecioAlOtorgarseSAT"] : DBNull.Value;
                                                rown["JubTotalPagadoSAT"] = row.Table.Columns.Contains("JubTotalPagadoSAT") ? row["JubTotalPagadoSAT"] : DBNull.Value;
                                                rown["JubTotalParcialidadSAT"] = row.Table.Columns.Contains("JubTotalParcialidadSAT") ? row["JubTotalParcialidadSAT"] : DBNull.Value;
                                                rown["JubMontoDiarioSAT"] = row.Table.Columns.Contains("JubMontoDiarioSAT") ? row["JubMontoDiarioSAT"] : DBNull.Value;
                                                rown["JubIngresoAcumulableSAT"] = row.Table.Columns.Contains("JubIngresoAcumulableSAT") ? row["JubIngresoAcumulableSAT"] : DBNull.Value;
                                                rown["JubIngresoNoAcumulableSAT"] = row.Table.Columns.Contains("JubIngresoNoAcumulableSAT") ? row["JubIngresoNoAcumulableSAT"] : DBNull.Value;
                                                rown["SepTotalPagadoSAT"] = row.Table.Columns.Contains("SepTotalPagadoSAT") ? row["SepTotalPagadoSAT"] : DBNull.Value;
                                                rown["SepNumAniosServicioSAT"] = row.Table.Columns.Contains("SepNumAniosServicioSAT") ? row["SepNumAniosServicioSAT"] : DBNull.Value;
                                                rown["SepUltimoSueldoMensOrdSAT"] = row.Table.Columns.Contains("SepUltimoSueldoMensOrdSAT") ? row["SepUltimoSueldoMensOrdSAT"] : DBNull.Value;
                                                rown["SepIngresoAcumulableSAT"] = row.Table.Columns.Contains("SepIngresoAcumulableSAT") ? row["SepIngresoAcumulableSAT"] : DBNull.Value;
                                                rown["SepIngresoNoAcumulableSAT"] = row.Table.Columns.Contains("SepIngresoNoAcumulableSAT") ? row["SepIngresoNoAcumulableSAT"] : DBNull.Value;
                                                rown["OtroPagoImporteSAT"] = row.Table.Columns.Contains("OtroPagoImporteSAT") ? row["OtroPagoImporteSAT"] : DBNull.Value;
                                                rown["OtroPagoSubsidioCausadoSAT"] = row.Table.Columns.Contains("OtroPagoSubsidioCausadoSAT") ? row["OtroPagoSubsidioCausadoSAT"] : DBNull.Value;
                                                rown["CompensacionSaldoAFavorSAT"] = row.Table.Columns.Contains("CompensacionSaldoAFavorSAT") ? row["CompensacionSaldoAFavorSAT"] : DBNull.Value;
                                                rown["CompensacionAnioSAT"] = row.Table.Columns.Contains("CompensacionAnioSAT") ? row["CompensacionAnioSAT"] : DBNull.Value;
                                                rown["CompensacionRemanenteSalFavSAT"] = row.Table.Columns.Contains("CompensacionRemanenteSalFavSAT") ? row["CompensacionRemanenteSalFavSAT"] : DBNull.Value;
                                                rown["DeduccionImporteSAT"] = row.Table.Columns.Contains("DeduccionImporteSAT") ? row["DeduccionImporteSAT"] : DBNull.Value;
                                                rown["ImporteMonetarioSAT"] = row.Table.Columns.Contains("ImporteMonetarioSAT") ? row["ImporteMonetarioSAT"] : DBNull.Value;
                                                gRecibosSAT_table.Rows.Add(rown);

                                                // The receipt counter advances per row, so NUM_DOC
                                                // stays unique across all receipts of the batch.
                                                importProcessSAT.IdRecibo++;
                                            }

                                            // For the second and later datasets, the previous
                                            // master row is cloned and becomes the new last row.
                                            // IdMaestra is incremented so that IdMaestra - 1 now
                                            // addresses the clone that the edits below update.
                                            if (i > 0)
                                            {
                                                importProcessSAT.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows.Add(AddGenericRow(importProcessSAT.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent, importProcessSAT.IdMaestra - 1));
                                                importProcessSAT.IdMaestra++;

                                                // The previous comprobante header is cloned the same
                                                // way. Its detail lines, selected by NUM_DOC =
                                                // IdComprobante - 1, are copied with NUM_DOC set to
                                                // the current IdComprobante, which is the index of
                                                // the new header.
                                                importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows.Add(AddGenericRow(importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent, importProcessSAT.IdComprobante - 1));
                                                // Select returns an array, so adding copies to the
                                                // same table inside this loop does not change the
                                                // rows being iterated.
                                                foreach (DataRow ComprobanteSATDET_row in importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Select(string.Format("NUM_DOC={0}", importProcessSAT.IdComprobante - 1)))
                                                {
                                                    DataRow nRow = importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.NewRow();
                                                    foreach (DataColumn ComprobanteSATDET_column in importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Columns)
                                                    {
                                                        nRow[ComprobanteSATDET_column.ColumnName] = ComprobanteSATDET_row[ComprobanteSATDET_column.ColumnName];

                                                    }
                                                    importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Add(nRow);
                                                    importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].BeginEdit();
                                                    importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1]["NUM_DOC"] = importProcessSAT.IdComprobante;
                                                    importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].EndEdit();
                                                }
                                                // After the increment, IdComprobante - 1 addresses
                                                // the cloned header. It is linked to the cloned
                                                // master and given the suffixed UUID. Example: UUID
                                                // X with i = 2 gives X-2.
                                                importProcessSAT.IdComprobante++;
                                                importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[importProcessSAT.IdComprobante - 1].BeginEdit();
                                                importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[importProcessSAT.IdComprobante - 1]["IdgMaestraSAT"] = importProcessSAT.IdMaestra - 1;
                                                importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[importProcessSAT.IdComprobante - 1]["UUIDSAT"] = string.Format("{0}-{1}", gmaestraInfo.uuid, i.ToString());
                                                importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[importProcessSAT.IdComprobante - 1].EndEdit();
                                            }
                                            // Whether the master row was built by
                                            // BuildDataSATBooks or cloned above, it gets the
                                            // payroll key, the first concept's description as the
                                            // payroll type, the pay date, the frequency and the
                                            // recomputed totals.
                                            importProcessSAT.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[importProcessSAT.IdMaestra - 1].BeginEdit();
                                            importProcessSAT.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[importProcessSAT.IdMaestra - 1]["ClaveNominaSAT"] = ClaveNomina;
                                            importProcessSAT.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[importProcessSAT.IdMaestra - 1]["TipoNominaSAT"] = cfdiv3_2.Conceptos[0].descripcion;
                                            importProcessSAT.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[importProcessSAT.IdMaestra - 1]["FechaPagoSAT"] = FechaPagoSAT;
                                            importProcessSAT.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[importProcessSAT.IdMaestra - 1]["PeriodicidadPagoSAT"] = PeriodicidadPagoSAT;
                                            if (i > 0)
                                            {
                                                importProcessSAT.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[importProcessSAT.IdMaestra - 1]["UUIDSAT"] = string.Format("{0}-{1}", gmaestraInfo.uuid, i.ToString());
                                            }
                                            // The comprobante header receives the same total,
                                            // subtotal and discount, so both books agree for each
                                            // payroll receipt.
                                            importProcessSAT.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[importProcessSAT.IdMaestra - 1]["TotalSAT"] = TotalSAT;
                                            importProcessSAT.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[importProcessSAT.IdMaestra - 1]["SubtotalSAT"] = SubtotalSAT;
                                            importProcessSAT.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[importProcessSAT.IdMaestra - 1]["DescuentoSAT"] = DescuentoSAT;
                                            importProcessSAT.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[importProcessSAT.IdMaestra - 1].EndEdit();
                                            importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[importProcessSAT.IdComprobante - 1].BeginEdit();
                                            importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[importProcessSAT.IdComprobante - 1]["TotalSAT"] = TotalSAT;
                                            importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[importProcessSAT.IdComprobante - 1]["SubtotalSAT"] = SubtotalSAT;
                                            importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[importProcessSAT.IdComprobante - 1]["DescuentoSAT"] = DescuentoSAT;
                                            importProcessSAT.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[importProcessSAT.IdComprobante - 1].EndEdit();
                                            i++;

                                        }
                                    }
                                }

                                // Catalog data is only gathered when at least one import switch is
                                // on. ReadXML collects it per file, and ImportData writes it after
                                // the last batch.
                                if (!string.IsNullOrEmpty(gmaestraInfo.XML))
                                {
                                    if (UtilImport.ImportClient || UtilImport.ImportProduct || UtilImport.ImportSupplier || UtilImport.ImportSupplierProduct || UtilImport.ImportEmployee || UtilImport.ImportEmployeeConcept)
                                    {
                                        UtilImport.ReadXML(gmaestraInfo.XML, 0);
                                    }
                                }
                                // Only files that got this far without an exception count as
                                // processed. They decide whether InsertBooksSAT runs, and they
                                // receive "OK" or the insert error afterwards.
                                UUIDProcessed.Add(UUIDActivo);
                            }

                        }
                        catch (Exception err)
                        {
                            // Keeping the message is what drives the finally block: file removal
                            // or move, result reporting and the log row's MessageSAT and
                            // IdgMaestraSAT.
                            Message = err.Message;
                            UUIDImportError.Add(UUIDActivo);
                        } 
                        finally
                        {
                            // An exception thrown inside this finally block, for example from
                            // File.Move, is not caught by the per-file catch. It leaves the batch
                            // loop and ends the whole import through the outer catch.
                            if (moveFileAfter)
                            {
                                // The error folder sits under the import folder and is created on
                                // first need.
                                string folderError = string.Format("{0}\\ERRORES_IMPORTAR\\", PathXMLs);
                                if (!Directory.Exists(folderError))
                                {
                                    Directory.CreateDirectory(folderError);
                                }
                                string PathFileError = Path.Combine(folderError, string.Format("{0}.xml", UUIDFile));
                                // An earlier copy with the same name is removed first, because
                                // File.Move fails when the destination already exists.
                                if (File.Exists(PathFileError))
                                {
                                    File.Delete(PathFileError);
                                }

                                // Successes and duplicates leave the download folder: they are
                                // deleted unless KeepFiles is set, or kept in place when it is.
                                // Any other error moves the XML into ERRORES_IMPORTAR under its
                                // file-name UUID.
                                if (string.IsNullOrEmpty(Message) || Message == "El comprobante ya existe")
                                {
                                    if (!KeepFiles)
                                    {
                                        if (File.Exists(fileItem))
                                        {
                                            File.Delete(fileItem);
                                        }
                                    }
                                }
                                else
                                {
                                    if (File.Exists(fileItem))
                                    {
                                        File.Move(fileItem, PathFileError);
                                    }                                    
                                }

                                // Real errors get the error-file path appended, so the reported
                                // message shows where the XML was moved. The duplicate text is
                                // left unchanged.
                                if (!string.IsNullOrEmpty(Message) && Message != "El comprobante ya existe")
                                {
                                    Message = string.Format("{0} [{1}]", Message, PathFileError);
                                }
                                // Only files that failed or were duplicates get a result here,
                                // with the success flag true for duplicates. Processed files get
                                // their final result after the batch insert.
                                if (!string.IsNullOrEmpty(Message))
                                {
                                    SetResultToImported(UUIDActivo, Message, (Message == "El comprobante ya existe"));
                                }
                            }
                            else
                            {
                                // This is the missing-file case. The file is reported as failed,
                                // and no move or delete is attempted.
                                SetResultToImported(UUIDActivo, Message, false);
                            }

                            // Every file, whether it succeeded, was skipped or failed, adds one
                            // log row to this batch's gBitacoraSAT book, numbered by IdBitacora.
                            DataRow gBitacoraSATRow = importProcessSAT.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent.NewRow();
                            gBitacoraSATRow["NUM_DOC"] = importProcessSAT.IdBitacora;
                            if (string.IsNullOrEmpty(Message))
                            {
                                // On success the row links to the last master built for this file.
                                // With several payments or payroll receipts, that is the last of
                                // them.
                                gBitacoraSATRow["IdgMaestraSAT"] = importProcessSAT.IdMaestra - 1;
                            }
                            else
                            {
                                // Duplicates store the existing master id negated, for example -57
                                // for id 57. Other failures store 0.
                                gBitacoraSATRow["IdgMaestraSAT"] = idMaestra > 0 ? idMaestra * -1 : 0;
                            }
                            gBitacoraSATRow["CVE_BLOQ"] = importProcessSAT.Cve_Bitacora;
                            gBitacoraSATRow["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            gBitacoraSATRow["USUARIO"] = gUsuario.Iniciales;
                            gBitacoraSATRow["NUMDOCPADRE"] = 0; gBitacoraSATRow["BLQPADRE"] = 0; gBitacoraSATRow["CONT_ENC"] = 1;
                            gBitacoraSATRow["FileNameSAT"] = string.Format("{0}.xml", UUIDFile);
                            gBitacoraSATRow["FechaImportacionSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            gBitacoraSATRow["FullFileNameSAT"] = fileItem;
                            if (gmaestraInfo != null)
                            {
                                // The XML is stored only when the UUID is at most 36 characters. A
                                // suffixed UUID such as X-1, left over from the payment loop,
                                // stores an empty XMLSAT.
                                gBitacoraSATRow["XMLSAT"] = string.IsNullOrEmpty(gmaestraInfo.XML) ? "" : (!string.IsNullOrEmpty(gmaestraInfo.uuid) && gmaestraInfo.uuid.Length > 36) ? "" : gmaestraInfo.XML;
                                gBitacoraSATRow["OrigenSAT"] = string.IsNullOrEmpty(gmaestraInfo.Origen) ? "Desconocido" : gmaestraInfo.Origen;
                            }
                            else
                            {
                                gBitacoraSATRow["XMLSAT"] = "";
                                gBitacoraSATRow["OrigenSAT"] = "Desconocido";
                            }
                            gBitacoraSATRow["FechaDeEventoSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            gBitacoraSATRow["gUsuarioSAT"] = gUsuario.Login;
                            gBitacoraSATRow["EventoSAT"] = "Importación";
                            // Each log row is tied to the web-service request that produced the
                            // downloads.
                            gBitacoraSATRow["SolicitudIdSAT"] = WSSolicitudInfo.Id;
                            gBitacoraSATRow["MessageSAT"] = Message;
                            importProcessSAT.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent.Rows.Add(gBitacoraSATRow);
                            importProcessSAT.IdBitacora++;
                        }

                    }
                    MssgGeneral = "Guardando comprobantes en la base de datos...";

                    // The batch's book rows go to the database in one call, and only when at least
                    // one file was processed. An empty return means success.
                    string Message1 = UUIDProcessed.Count > 0 ? importProcessSAT.InsertBooksSAT() : string.Empty;
                    MssgGeneral = "Guardando bitácora...";
                    // When the insert succeeds, every processed UUID is reported as "OK". The
                    // batch log is then written.
                    if (UUIDProcessed.Count > 0 && string.IsNullOrEmpty(Message1))
                    {
                        foreach (string UUIDproc in UUIDProcessed)
                        {
                            SetResultToImported(UUIDproc, "OK", true);
                        }
                        importProcessSAT.InsertBitacoraSAT("OK");
                    }
                    else
                    {
                        // When the insert fails, every processed UUID of the batch is marked
                        // failed with the same message. If nothing was processed, this loop is
                        // empty and the log is still written, with "OK" as its argument.
                        foreach (string UUIDproc in UUIDProcessed)
                        {
                            SetResultToImported(UUIDproc, Message1, false);
                        }
                        importProcessSAT.InsertBitacoraSAT(Message1 == string.Empty ? "OK" : Message1);
                    }
                }                

                #region Manejo de altas de catálogos
                MssgGeneral = "Alta automática de catálogos...";
                // Clients, suppliers, products and employees gathered by ReadXML across all
                // batches are written once here. An exception that escapes a batch skips this
                // step.
                UtilImport.ImportData();
                #endregion
                // An empty string tells the caller the run finished. Per-file failures are
                // reported through SetResultToImported and the log, not through this return value.
                return string.Empty;

            }
            catch (Exception error)
            {
                // Any exception outside the per-file try, such as a failed schema or book lookup,
                // a folder error or a file move in the finally block, ends the run here and
                // returns its message.
                return error.Message;
            }
        }   
    }
}
