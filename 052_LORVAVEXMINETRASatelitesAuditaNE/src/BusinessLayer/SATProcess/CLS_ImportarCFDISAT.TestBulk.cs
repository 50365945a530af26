/*
 * Drives a one-file CFDI import from a test form through the SATProcess data layer. The form's
 * pipe-separated answer supplies the file path, the session folders come from general
 * configuration, and each SAT book's Id and table names are loaded into the CLS_SATProcess_DAL
 * instance before any file is read. In each pass the book list and every Id counter are rebuilt
 * from zero, and CLS_IoXML_BAL parses the file according to its CFDI version. BuildDataSATBooks
 * then adds its rows, and payroll receipts add gRecibosSAT rows and may add further gMaestraSat
 * and gComprobanteSATENC rows. The per-file finally block moves the XML of a failed file, other
 * than a duplicate or missing one, to an error folder and appends the log row; the books and the
 * additional datasets are written only after the file loop. Class fields such as SesionId,
 * ConfGeneralInfo, UUIDActivo and ErrorMssg carry state between these steps and into the status
 * report at the end.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.Masters;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using LORVAVEX.EVRERA;
using static LORVAVEX.EVRERA.GLOBAL;
using ComprobanteConcepto = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto;
using ComprobanteEmisor = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteEmisor;
using ComprobanteReceptor = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteReceptor;
using CLS_BookInfo = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo;
using Comprobante = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante;
using Comprobante3_3 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante;
using ComprobanteComplemento = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteComplemento;
using t_Ubicacion = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.t_Ubicacion;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    // Funciones here is EVRERA's class: the library's namespace Core.Funciones would hide it from the usings above
    using Funciones = LORVAVEX.EVRERA.Funciones;

    internal partial class CLS_ImportarCFDISAT
    {
        /// <summary>
        /// Runs one import pass for a single CFDI file chosen on the test form. It fills every SAT
        /// book in memory, writes them with InsertBooksSAT, and repeats the whole pass once if that
        /// insert returns an error. Each attempt, failed or not, adds one log row to gBitacoraSAT.
        /// It always reports the session status in the finally block.
        /// </summary>
        public void test_bulk(string XMLFile_)
        {
            // Only its integer value is used, as the file type passed to UpdateImportSATProcess in
            // the outer finally block.
            var filetype = CLS_SATProcess.CFDIType.Invoice;
            string InvoiceFullFileName = string.Empty;

            InvoiceFullFileName = XMLFile_;

            //Buscamos el ruta archivo CFDI
            var datosImportarForm = ShowFormTest("Bulk");

            // This return comes before the try, so with an empty form result the outer finally
            // never runs and neither AddMssgToProcess nor UpdateImportSATProcess is called.
            if (string.IsNullOrEmpty(datosImportarForm))
                return;

            // The form answer is read as four '|'-separated fields: XML path, log folder, payroll
            // flag and payment flag. For example "C:\in\ABC.xml|C:\logs|True|False" gives those
            // four values in order. With fewer than four fields, an index here throws outside the
            // try, so nothing is reported.
            InvoiceFullFileName = datosImportarForm.Split('|')[0].ToString();
            var sDirectorioLog = datosImportarForm.Split('|')[1].ToString();
            if (string.IsNullOrEmpty(sDirectorioLog))
                sDirectorioLog = string.Empty;
            else
                sDirectorioLog = Path.Combine(sDirectorioLog, string.Format("Log{0}.txt", DateTime.Now.ToString("yyyyMMddHmmss")));

            //Procesar Nominas
            var conNominas = Convert.ToBoolean(datosImportarForm.Split('|')[2]);
            //Procesar Complementos Pagos
            var conPago = Convert.ToBoolean(datosImportarForm.Split('|')[3]);

            // Everything from here on is inside the try, so an exception outside the per-file
            // block, such as a failing GetBook or GetTableSchema call, ends in the catch below and
            // is reported through ErrorMssg.
            try
            {
                // The session number is fixed at 10 for this run. It becomes the last folder of
                // the import paths below and is the session reported in the outer finally block.
                SesionId = 10;
                ConnectionString = CONFIG.SystemConnectionString;
                var SATProcess = new CLS_SATProcess_DAL();
                var bitacoraInfo = new CLS_BitacoraInfo();
                var gMaestraInfo = new CLS_gMaestraInfo();
                var gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                new CLS_gMaestraSAT_DAL();

                var compania = new CLS_CompaniaBAL();
                // The company info returned here is handed to the CLS_IoXML_BAL created for each
                // file, as its FacturakInfo, before IsValid runs on that file.
                var comprecepInfo = compania.GetCompaniaInfo();

                // These give BuildDataSATBooks a value even when a file does not reassign them.
                // valesDespensaInfo changes only on the 3.3 path, and estadoCuentaCombustibleInfo
                // only when EstadoDeCuentaCombustible is enabled. The addenda object is also
                // passed into GetAddendanumOrden as its second argument.
                CLS_AddendaNumOrden_Info addendaNumOrdenInfo = new CLS_AddendaNumOrden_Info();
                CLS_ValesDeDespensa_Info valesDespensaInfo = new CLS_ValesDeDespensa_Info();
                CLS_EstadoDeCuentaCombustibleInfo estadoCuentaCombustibleInfo =
                    new CLS_EstadoDeCuentaCombustibleInfo();

                // General configuration is read here for the folder paths and again at the start
                // of every pass, so each pass works with the settings current at that moment.
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                // When the configured folder equals the default relative value, it is placed under
                // ExecutionPath; any other value is used as given. Either way SesionId and a
                // trailing backslash are appended, so the default becomes ExecutionPath +
                // "\Importacion xml\FacturasEmitidas\10\".
                FacturasEmitidasDir = ConfGeneralInfo.FolderFacturasEmitidas == "Importacion xml\\FacturasEmitidas"
                    ? ExecutionPath + "\\" + ConfGeneralInfo.FolderFacturasEmitidas + "\\" + SesionId + "\\"
                    : ConfGeneralInfo.FolderFacturasEmitidas + "\\" + SesionId + "\\";

                // Received invoices use the same rule, so a configured "D:\Recibidas" becomes
                // "D:\Recibidas\10\".
                FacturasRecibidasDir = ConfGeneralInfo.FolderFacturasRecibidas == "Importacion xml\\FacturasRecibidas"
                    ? ExecutionPath + "\\" + ConfGeneralInfo.FolderFacturasRecibidas + "\\" + SesionId + "\\"
                    : ConfGeneralInfo.FolderFacturasRecibidas + "\\" + SesionId + "\\";

                RetencionesEmitidasDir = ConfGeneralInfo.FolderRetencionesEmitidas == "Importacion xml\\RetencionesEmitidas"
                    ? ExecutionPath + "\\" + ConfGeneralInfo.FolderRetencionesEmitidas + "\\" + SesionId + "\\"
                    : ConfGeneralInfo.FolderRetencionesEmitidas + "\\" + SesionId;

                // Received retentions follow the same default-or-configured rule and also end in
                // "\10\".
                RetencionesRecibidasDir = ConfGeneralInfo.FolderRetencionesRecibidas == "Importacion xml\\RetencionesRecibidas"
                    ? ExecutionPath + "\\" + ConfGeneralInfo.FolderRetencionesRecibidas + "\\" + SesionId + "\\"
                    : ConfGeneralInfo.FolderRetencionesRecibidas + "\\" + SesionId + "\\";

                var dirFacturasEmitidas = new DirectoryInfo(FacturasEmitidasDir);
                var dirFacturasRecibidas = new DirectoryInfo(FacturasRecibidasDir);

                // GetTableSchema gives the tables, with their columns, that the in-memory books
                // are filled into. The second argument is "1" for most books; the "2" calls are
                // the ones registered under the detail names gComprobanteSATDET and
                // ValesDeDespensaSATDET in the loop.
                var recibosElectrónicosDeNómina = gMaestraSAT_BAL.GetTableSchema("gMaestraSat", "1");

                var facturaEncInfo = gMaestraSAT_BAL.GetTableSchema("gComprobanteSATENC", "1");
                var facturaDetInfo = gMaestraSAT_BAL.GetTableSchema("gComprobanteSATENC", "2");

                var impuestoTrasInfo = gMaestraSAT_BAL.GetTableSchema("Aud_ImpuestosTraslados", "1");
                var impuestoRetInfo = gMaestraSAT_BAL.GetTableSchema("Aud_ImpuestosRetenciones", "1");

                // In the loop these five payment-complement tables are registered under names
                // without the SAT suffix, while GetBook below looks the same books up with the
                // suffix.
                var pagosInfo = gMaestraSAT_BAL.GetTableSchema("ComplementosPagosPagoSAT", "1");
                var pagoDoctoInfo = gMaestraSAT_BAL.GetTableSchema("ComplementosPagosDoctoRelacionadoSAT", "1");
                var pagosImpuestosInfo = gMaestraSAT_BAL.GetTableSchema("ComplementosPagosImpuestosSAT", "1");
                var pagosTraslados = gMaestraSAT_BAL.GetTableSchema("ComplementosPagosTrasladoSAT", "1");
                var pagosRetenciones = gMaestraSAT_BAL.GetTableSchema("ComplementosPagosRetencionSAT", "1");

                var bitacoraInfo_sat = gMaestraSAT_BAL.GetTableSchema("gBitacoraSAT", "1");
                // The payroll block also writes to reciboPagoInfo directly, adding one row per
                // payroll header row.
                var reciboPagoInfo = gMaestraSAT_BAL.GetTableSchema("gRecibosSAT", "1");

                var comercioExteriorInfo = gMaestraSAT_BAL.GetTableSchema("ComercioExteriorSAT", "1");
                var comercioExteriorMercanciaInfo = gMaestraSAT_BAL.GetTableSchema("ComercioExteriorMercanciaSAT", "1");
                var mercanciaDescripcionEspecificaInfo = gMaestraSAT_BAL.GetTableSchema("MercanciaDescripcionEspecificaSAT", "1");

                var addendaNumOrdenInfo_sat = gMaestraSAT_BAL.GetTableSchema("AddendaNumOrdenSAT", "1");
                var valesDespensaInfo_sat = gMaestraSAT_BAL.GetTableSchema("ValesDeDespensaSAT", "1");
                var valesDespensaInfoDET_sat = gMaestraSAT_BAL.GetTableSchema("ValesDeDespensaSAT", "2");


                var impuestoProductoInfo = gMaestraSAT_BAL.GetTableSchema("Aud_ImpuestoProducto", "1");
                var estadoCuentaCombustibleInfo_sat = gMaestraSAT_BAL.GetTableSchema("EstadoDeCuentaCombustibleSAT", "1");

                // Each GetBook call below reloads bookInfo and copies the book's Id and table
                // names into fields of SATProcess. In this method Cve_Recibo, Cve_Comprobante and
                // Cve_Bitacora are then written into rows as CVE_BLOQ or ComprobanteBookIdSAT.
                var book = new CLS_Book();
                var bookInfo = new CLS_BookInfo();

                bookInfo = book.GetBook("AddendaNumOrdenSAT");
                SATProcess.Cve_numOrden = bookInfo.Id;
                SATProcess.numOrdenTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("gMaestraSat");
                SATProcess.Cve_Maestra = bookInfo.Id;
                SATProcess.MaestraTableName = bookInfo.HeaderTableName;

                // The comprobante book has both a header and a detail table, and the detail name
                // is kept separately in ComprobanteDETTableName.
                bookInfo = book.GetBook("gComprobanteSATENC");
                SATProcess.Cve_Comprobante = bookInfo.Id;
                SATProcess.ComprobanteTableName = bookInfo.HeaderTableName;
                SATProcess.ComprobanteDETTableName = bookInfo.DetailTableName;

                bookInfo = book.GetBook("Aud_ImpuestosTraslados");
                SATProcess.Cve_ImpuestoTras = bookInfo.Id;
                SATProcess.ImpuestoTrasTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("Aud_ImpuestosRetenciones");
                SATProcess.Cve_ImpuestoRet = bookInfo.Id;
                SATProcess.ImpuestoRetTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("ComplementosPagosPagoSAT");
                SATProcess.Cve_Pago = bookInfo.Id;
                SATProcess.PagoTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("ComplementosPagosDoctoRelacionadoSAT");
                SATProcess.Cve_PagoDocto = bookInfo.Id;
                SATProcess.PagoDoctoTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("ComplementosPagosImpuestosSAT");
                SATProcess.Cve_PagoImpuesto = bookInfo.Id;
                SATProcess.PagoImpuestoTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("ComplementosPagosTrasladoSAT");
                SATProcess.Cve_PagoTras = bookInfo.Id;
                SATProcess.PagoTrasTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("ComplementosPagosRetencionSAT");
                SATProcess.Cve_PagoRet = bookInfo.Id;
                SATProcess.PagoRetTableName = bookInfo.HeaderTableName;

                // The gRecibosSAT Id becomes CVE_BLOQ of every payroll receipt row, and the
                // comprobante Id is stored beside it as ComprobanteBookIdSAT.
                bookInfo = book.GetBook("gRecibosSAT");
                SATProcess.Cve_Recibo = bookInfo.Id;
                SATProcess.ReciboTableName = bookInfo.HeaderTableName;

                // The gBitacoraSAT Id becomes CVE_BLOQ of the log row each file adds in its
                // finally block.
                bookInfo = book.GetBook("gBitacoraSAT");
                SATProcess.Cve_Bitacora = bookInfo.Id;
                SATProcess.BitacoraTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("ComercioExteriorSAT");
                SATProcess.Cve_ComercioExteriorSAT = bookInfo.Id;
                SATProcess.ComercioExteriorSATTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("ComercioExteriorMercanciaSAT");
                SATProcess.Cve_ComercioExteriorMercanciaSAT = bookInfo.Id;
                SATProcess.ComercioExteriorMercanciaSATTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("MercanciaDescripcionEspecificaSAT");
                SATProcess.Cve_MercanciaDescripcionEspecificaSAT = bookInfo.Id;
                SATProcess.MercanciaDescripcionEspecificaSATTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("Aud_ImpuestoProducto");
                SATProcess.Cve_ImpuestoProducto = bookInfo.Id;
                SATProcess.ImpuestoProductoTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("AddendaNumOrdenSAT");
                SATProcess.Cve_numOrden = bookInfo.Id;
                SATProcess.numOrdenTableName = bookInfo.HeaderTableName;


                // The vales detail book reuses the header book's Id and takes its table name from
                // DetailTableName, so header and detail share one Cve value.
                bookInfo = book.GetBook("ValesDeDespensaSAT");
                SATProcess.Cve_ValesDeDespensa = bookInfo.Id;
                SATProcess.ValesDeDespensaTableName = bookInfo.HeaderTableName;
                SATProcess.Cve_ValesDeDespensaDET = bookInfo.Id;
                SATProcess.ValesDeDespensaTableNameDET = bookInfo.DetailTableName;


                bookInfo = book.GetBook("EstadoDeCuentaCombustibleSAT");
                SATProcess.Cve_EstadoDeCuentaCombustible = bookInfo.Id;
                SATProcess.EstadoDeCuentaCombustibleTableName = bookInfo.HeaderTableName;

                // The status table returned by this first call is not kept. It is read again after
                // each pass to set TerminoDescargas and TerminoBusqueda.
                CargarStatusProcesos();

                // bContinuar is set once here and read only in the per-file finally block. There,
                // a false value would delete a source file that was imported or found to be a
                // duplicate.
                var bContinuar = true;
                // Runs once, before the first pass, and is not repeated for the retry pass.
                InicializarBooksAdicionales(gMaestraSAT_BAL);

                #region BulkCopy Actualiza Datos

                // AllUUIDsActive collects the UUID of each file that reaches the end of the
                // per-file try, and its count decides whether InsertBooksSAT runs. NameCollection
                // collects the UUID of each file that ended in an exception.
                var AllUUIDsActive = new List<string>();
                var NameCollection = new List<string>();
                // countFiles counts passes, not files: it is 0 during the first pass and 1 during
                // the retry.
                var countFiles = 0;
                string error;

                do
                {
                    // The list itself is recreated on every pass. Later code finds books by
                    // BookName with the literal strings gMaestraSat, gComprobanteSATENC,
                    // gComprobanteSATDET and gBitacoraSAT, so those names must stay as written
                    // here, or the lookup finds nothing and the next member access fails.
                    SATProcess.BooksList = new List<CLS_SATProcess_DAL.SATBooks>();
                    SATProcess.BooksList.Add(AddDTToProcess(recibosElectrónicosDeNómina, "gMaestraSat"));

                    SATProcess.BooksList.Add(AddDTToProcess(facturaEncInfo, "gComprobanteSATENC"));
                    SATProcess.BooksList.Add(AddDTToProcess(facturaDetInfo, "gComprobanteSATDET"));

                    SATProcess.BooksList.Add(AddDTToProcess(impuestoTrasInfo, "Aud_ImpuestosTraslados"));
                    SATProcess.BooksList.Add(AddDTToProcess(impuestoRetInfo, "Aud_ImpuestosRetenciones"));

                    SATProcess.BooksList.Add(AddDTToProcess(pagosInfo, "ComplementosPagosPago"));
                    SATProcess.BooksList.Add(AddDTToProcess(pagoDoctoInfo, "ComplementosPagosDoctoRelacionado"));
                    SATProcess.BooksList.Add(AddDTToProcess(pagosImpuestosInfo, "ComplementosPagosImpuestos"));
                    SATProcess.BooksList.Add(AddDTToProcess(pagosTraslados, "ComplementosPagosTraslado"));
                    SATProcess.BooksList.Add(AddDTToProcess(pagosRetenciones, "ComplementosPagosRetencion"));

                    SATProcess.BooksList.Add(AddDTToProcess(reciboPagoInfo, "gRecibosSAT"));

                    SATProcess.BooksList.Add(AddDTToProcess(bitacoraInfo_sat, "gBitacoraSAT"));

                    SATProcess.BooksList.Add(AddDTToProcess(comercioExteriorInfo, "ComercioExteriorSAT"));
                    SATProcess.BooksList.Add(AddDTToProcess(comercioExteriorMercanciaInfo, "ComercioExteriorMercanciaSAT"));
                    SATProcess.BooksList.Add(AddDTToProcess(mercanciaDescripcionEspecificaInfo, "MercanciaDescripcionEspecificaSAT"));
                    SATProcess.BooksList.Add(AddDTToProcess(impuestoProductoInfo, "Aud_ImpuestoProducto"));

                    SATProcess.BooksList.Add(AddDTToProcess(addendaNumOrdenInfo_sat, "AddendaNumOrdenSAT"));

                    SATProcess.BooksList.Add(AddDTToProcess(valesDespensaInfo_sat, "ValesDeDespensaSAT"));
                    SATProcess.BooksList.Add(AddDTToProcess(valesDespensaInfoDET_sat, "ValesDeDespensaSATDET"));

                    // All row counters restart at zero on each pass. The payroll block treats
                    // Rows[IdMaestra - 1] and Rows[IdComprobante - 1] as the newest row of their
                    // books, which holds only while each counter equals the row count of its book,
                    // so the counters must be reset together with the book list.
                    SATProcess.IdMaestra = 0;
                    SATProcess.IdComprobante = 0;
                    SATProcess.IdImpuestoTras = 0;
                    SATProcess.IdImpuestoRet = 0;
                    SATProcess.IdPago = 0;
                    SATProcess.IdPagoDocto = 0;
                    SATProcess.IdPagoImpuesto = 0;
                    SATProcess.IdPagoRet = 0;
                    SATProcess.IdPagoTras = 0;
                    SATProcess.IdRecibo = 0;
                    SATProcess.IdBitacora = 0;

                    SATProcess.IdComercioExteriorSAT = 0;
                    SATProcess.IdComercioExteriorMercanciaSAT = 0;
                    SATProcess.IdMercanciaDescripcionEspecificaSAT = 0;
                    SATProcess.IdImpuestoProducto = 0;
                    SATProcess.IdnumOrden = 0;
                    SATProcess.IdValesDeDespensa = 0;
                    SATProcess.IdValesDeDespensaDET = 0;
                    SATProcess.IdEstadoDeCuentaCombustible = 0;

                    // Both lists restart each pass, so the insert decision after the file loop
                    // depends only on the current pass.
                    AllUUIDsActive = new List<string>();
                    NameCollection = new List<string>();

                    // The list holds only the chosen file, so the foreach below runs once per
                    // pass.
                    var invoiceArray = new List<string>();
                    invoiceArray.Add(InvoiceFullFileName);
                    ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                    foreach (var InvoiceStringFile in invoiceArray)
                    {
                        // ContFilesProcessed grows on every pass, so a retried file is counted
                        // twice.
                        ContFilesProcessed++;

                        // An empty sqlFault marks the file as imported in the finally block.
                        // seprosceso becomes false only when the file is missing, which sends the
                        // finally block down its shorter path without touching any files.
                        var sqlFault = string.Empty;
                        bool seprosceso = true;
                        try
                        {
                            // Takes the file name between the last backslash and the last dot as
                            // the first UUID: "C:\in\ABC.xml" gives "ABC", and "ABC.xml" also
                            // gives "ABC" because the start becomes 0. With no dot after the last
                            // backslash the length turns negative, Substring throws, and
                            // UUIDActivo keeps whatever value it held for the log row.
                            UUIDActivo = InvoiceStringFile.Substring(InvoiceStringFile.LastIndexOf("\\") + 1, InvoiceStringFile.LastIndexOf(".") - InvoiceStringFile.LastIndexOf("\\") - 1);

                            // A missing file throws with seprosceso false, so the finally block
                            // only calls UpdateSATProcessCFDI with false and adds the log row.
                            if (File.Exists(InvoiceStringFile) == false)
                            {
                                seprosceso = false;
                                throw new Exception("Por error del SAT, el archivo no se descargó.");
                            }

                            // The duplicate check uses the name-based UUID, before the XML is
                            // read. The finally block recognises this case by comparing sqlFault
                            // with this exact text after sqlEscape and StringLimit, then reports
                            // it with a true flag and leaves the file in place, so the message
                            // must not change.
                            if (SATProcess.ExistgMaestra(UUIDActivo))
                            {
                                throw new Exception("El comprobante ya existe");
                            }

                            // A fresh log info object for each file is passed into GetXMLInfo or
                            // GetXMLInfo3_3 below.
                            bitacoraInfo = new CLS_BitacoraInfo();

                            // A new reader is created for each file. Its GetImpuestos, GetPagos
                            // and GetComercioExteriorList calls below take no arguments, so they
                            // return what this instance holds after the parsing calls.
                            var ioxml = new CLS_IoXML_BAL { FacturakInfo = comprecepInfo };
                            // An invalid file skips the rest of the try, but the finally still
                            // runs. sqlFault stays empty, so no status update is made and the file
                            // stays in place, while a log row is added with IdgMaestraSAT =
                            // IdMaestra - 1, which is -1 when nothing has been built yet this
                            // pass. The file is never added to AllUUIDsActive.
                            if (!ioxml.IsValid(InvoiceStringFile))
                            {
                                continue;
                            }

                            // gMaestraInfo is replaced only after validation, so an invalid file's
                            // log row takes the XML and Origen of the previous object.
                            gMaestraInfo = new CLS_gMaestraInfo();

                            // Get invoice xml text

                            gMaestraInfo.XML = ioxml.ReadTextFile(InvoiceStringFile);

                            // The object is first created from gMaestraInfo, which at this point
                            // holds only the XML text. The version-specific call below then
                            // completes it, receiving it as its first argument.
                            var gCompObject =
                                CLS_IoXMLBAL.CreategComprobanteObject(null, gMaestraInfo,
                                    0);

                            //Create serializer object & Fill gMaestra object
                            var invoice33 = new Comprobante3_3();
                            var invoice = new Comprobante();

                            var version = "";
                            // Only the exact string "3.3" selects the cfdv3_3 model. Any other
                            // result, including an empty one, is loaded with the 3.2 Comprobante
                            // model.
                            version = gMaestraSAT_BAL.GetVersionComprobante(gMaestraInfo.XML);

                            if (version == "3.3")
                            {
                                invoice33 = Comprobante3_3.LoadFromFile(InvoiceStringFile);
                                gMaestraInfo = ioxml.GetXMLInfo3_3(gMaestraInfo, invoice33, bitacoraInfo);
                                ioxml.SetRetencionesLocales33(invoice33);
                                gCompObject = ioxml.CreategComprobanteObject3_3(gCompObject, invoice33, InvoiceStringFile);
                                // UUIDActivo now takes the parsed uuid, so from here the log row
                                // and AllUUIDsActive use the document's UUID rather than the file
                                // name.
                                UUIDActivo = gMaestraInfo.uuid;
                                addendaNumOrdenInfo = GetAddendanumOrden(gMaestraInfo, addendaNumOrdenInfo);
                                // Vales de despensa are read only on the 3.3 path; the 3.2 path
                                // keeps whatever valesDespensaInfo held before.
                                valesDespensaInfo = GetComplementoValesDeDespensa(gMaestraInfo);
                                // With the configuration flag on, a null result is still passed to
                                // BuildDataSATBooks, and IsNullEstadoDeCuentaCombustible is set to
                                // true; nothing in this method sets it back to false. With the
                                // flag off, the previous object is passed.
                                if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                {
                                    estadoCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(gMaestraInfo);
                                    if (estadoCuentaCombustibleInfo == null)
                                        SATProcess.IsNullEstadoDeCuentaCombustible = true;
                                }

                            }
                            else
                            {
                                // The 3.2 path adds SetImpuestoISH, skips the vales complement,
                                // and again replaces UUIDActivo with the parsed uuid.
                                invoice = Comprobante.LoadFromFile(InvoiceStringFile);
                                gMaestraInfo = ioxml.GetXMLInfo(gMaestraInfo, invoice, bitacoraInfo);
                                ioxml.SetImpuestoISH(ref gMaestraInfo, invoice);
                                gCompObject = CLS_IoXMLBAL.CreategComprobanteObject(gCompObject, invoice,
                                    InvoiceStringFile);
                                UUIDActivo = gMaestraInfo.uuid;
                                addendaNumOrdenInfo = GetAddendanumOrden(gMaestraInfo, addendaNumOrdenInfo);

                                if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                {
                                    estadoCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(gMaestraInfo);
                                    if (estadoCuentaCombustibleInfo == null)
                                        SATProcess.IsNullEstadoDeCuentaCombustible = true;
                                }

                            }

                            var impuestoTrasl = ioxml.GetImpuestosTrasladados();
                            var impuestoRet = ioxml.GetImpuestosRetenidos();

                            // The number of payments decides below whether the file is built once
                            // or once per payment.
                            var pagos = ioxml.GetPagos();
                            var comercioExteriorList = ioxml.GetComercioExteriorList();

                            // With no payment complement, the file is built in one call with the
                            // empty payment list. Any non-empty string returned is treated as an
                            // error and thrown, and the catch turns it into sqlFault.
                            if (pagos.Count == 0)
                            {
                                var buildResult = SATProcess.BuildDataSATBooks(gMaestraInfo, gCompObject, impuestoTrasl,
                                    impuestoRet, pagos, comercioExteriorList, addendaNumOrdenInfo,
                                    valesDespensaInfo, estadoCuentaCombustibleInfo);
                                if (!string.IsNullOrEmpty(buildResult))
                                {
                                    throw new Exception(buildResult);
                                }
                            }
                            else
                            {
                                // Each payment is built as its own record from a one-item list.
                                // The first keeps the document UUID and later ones get "-index",
                                // so uuid "ABC" with three payments builds "ABC", "ABC-1" and
                                // "ABC-2". The loop leaves gMaestraInfo.uuid at the last suffixed
                                // value, here "ABC-2", for the code that follows.
                                var sUUIDActivo = gMaestraInfo.uuid;
                                for (var i = 0; i < pagos.Count; i++)
                                {
                                    var pagosTemp = new List<CLS_PagoSATInfo>();
                                    pagosTemp.Add(pagos[i]);

                                    if (i > 0)
                                    {
                                        gMaestraInfo.uuid = string.Format("{0}-{1}", sUUIDActivo, i.ToString());
                                        gCompObject.UUID = string.Format("{0}-{1}", sUUIDActivo, i.ToString());
                                    }

                                    var buildResult = SATProcess.BuildDataSATBooks(gMaestraInfo, gCompObject,
                                        impuestoTrasl,
                                        impuestoRet, pagosTemp, comercioExteriorList, addendaNumOrdenInfo,
                                        valesDespensaInfo, estadoCuentaCombustibleInfo);

                                    // A build error in any payment stops the remaining payments
                                    // and fails the whole file.
                                    if (!string.IsNullOrEmpty(buildResult))
                                    {
                                        throw new Exception(buildResult);
                                    }
                                }


                            }
                            #region Recibos de Nomina
                            // Payroll receipts take this extra path only when Origen is exactly
                            // "Recibos de Nómina".
                            if (gMaestraInfo.Origen == "Recibos de Nómina")
                            {
                                var sqlSAT = new CLS_ReciboSAT_BAL();
                                var inv = new Comprobante();

                                // The payroll dataset builders take the 3.2 Comprobante, so a 3.3
                                // document is copied into one. The copy carries emitter and
                                // receiver names and RFCs, header amounts and concept lines, plus
                                // a receiver address whose fields are all empty strings.
                                if (version == "3.3")
                                {
                                    inv.Complemento = new ComprobanteComplemento();
                                    inv.Complemento.Any = invoice33.Complemento.Any;
                                    inv.Emisor = new ComprobanteEmisor();
                                    inv.Emisor.rfc = invoice33.Emisor.Rfc;
                                    inv.Emisor.nombre = invoice33.Emisor.Nombre;

                                    inv.Receptor = new ComprobanteReceptor();
                                    inv.Receptor.rfc = invoice33.Receptor.Rfc;
                                    inv.Receptor.nombre = invoice33.Receptor.Nombre;
                                    inv.Receptor.Domicilio = new t_Ubicacion();
                                    inv.Receptor.Domicilio.calle = "";
                                    inv.Receptor.Domicilio.noExterior = "";
                                    inv.Receptor.Domicilio.noInterior = "";
                                    inv.Receptor.Domicilio.referencia = "";
                                    inv.Receptor.Domicilio.colonia = "";
                                    inv.Receptor.Domicilio.localidad = "";
                                    inv.Receptor.Domicilio.municipio = "";
                                    inv.Receptor.Domicilio.estado = "";
                                    inv.Receptor.Domicilio.pais = "";
                                    inv.Receptor.Domicilio.codigoPostal = "";

                                    inv.serie = invoice33.Serie;
                                    inv.folio = invoice33.Folio;
                                    inv.Moneda = invoice33.Moneda;
                                    // The exchange rate is stored as text, the form the 3.2 field
                                    // takes here.
                                    inv.TipoCambio = invoice33.TipoCambio.ToString();
                                    inv.metodoDePago = invoice33.MetodoPago;
                                    inv.condicionesDePago = invoice33.CondicionesDePago;
                                    inv.formaDePago = invoice33.FormaPago;
                                    inv.subTotal = invoice33.SubTotal;
                                    inv.total = invoice33.Total;


                                    // Each 3.3 concept becomes a 3.2 concept, with ClaveUnidad
                                    // placed in unidad. The first concept's description is later
                                    // written to gMaestraSat as TipoNominaSAT, so a receipt with
                                    // no concepts throws at index 0 and fails the file.
                                    inv.Conceptos = new List<ComprobanteConcepto>();
                                    foreach (var item in invoice33.Conceptos)
                                    {
                                        var ce = new ComprobanteConcepto();
                                        ce.cantidad = item.Cantidad;
                                        ce.descripcion = item.Descripcion;
                                        ce.importe = item.Importe;
                                        ce.noIdentificacion = item.NoIdentificacion;
                                        ce.unidad = item.ClaveUnidad;
                                        ce.valorUnitario = item.ValorUnitario;
                                        inv.Conceptos.Add(ce);
                                    }
                                    inv.Conceptos[0].descripcion = invoice33.Conceptos[0].Descripcion;
                                }
                                else
                                {
                                    // A 3.2 payroll receipt is used exactly as parsed, with no
                                    // copying.
                                    inv = invoice;
                                }

                                var datasetList = new List<CLS_BookDataset>();
                                var nominaVersion = "";
                                // The file is read a second time into a DataSet only to find the
                                // Nomina element's Version, because DataSet.ReadXml turns the
                                // element into a table and its attributes into columns. Version
                                // "1.2" selects the 1.2 builder and any other value is taken as
                                // 1.1. A file with no Nomina table or Version column leaves
                                // datasetList empty, so no receipt rows are added.
                                DataSet ds = new DataSet();
                                ds.ReadXml(InvoiceStringFile);
                                if (ds != null && ds.Tables.Contains("Nomina") && ds.Tables["Nomina"].Rows.Count > 0 && ds.Tables["Nomina"].Columns.Contains("Version"))
                                {
                                    if (ds.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                    {
                                        nominaVersion = "1.2";
                                        datasetList = sqlSAT.GetNomina12BookDataSet_List(InvoiceStringFile, inv, gMaestraInfo.uuid);
                                    }
                                    else
                                    {
                                        nominaVersion = "1.1";
                                        datasetList = sqlSAT.GetNominaBookDataSet_List(InvoiceStringFile, inv, gMaestraInfo.uuid);
                                    }
                                }

                                // Each dataset returned becomes one receipt record. The first (j =
                                // 0) reuses the gMaestraSat and gComprobanteSATENC rows that
                                // BuildDataSATBooks already added; each later one first adds new
                                // rows through AddGenericRow, and then the same fields are set.
                                if (datasetList.Count > 0)
                                {
                                    var j = 0;
                                    foreach (var dataset in datasetList)
                                    {
                                        // ClaveNominaSAT comes from the header's first row, so an
                                        // empty header table makes this line throw and fails the
                                        // file. For j > 0, j is appended to the dash-free UUID
                                        // inside the value: with uuid "AB-CD" and clave "P_ABCD",
                                        // j = 1 gives "P_ABCD1".
                                        var idPeriodoDeUsoDePago = "";
                                        if (dataset.HeaderTable.Rows[0]["ClaveNominaSAT"] != System.DBNull.Value)
                                            idPeriodoDeUsoDePago = dataset.HeaderTable.Rows[0]["ClaveNominaSAT"].ToString();


                                        if (j > 0)
                                        {
                                            idPeriodoDeUsoDePago = idPeriodoDeUsoDePago.Replace(gMaestraInfo.uuid.Replace("-", ""), string.Format("{0}{1}", gMaestraInfo.uuid.Replace("-", ""), j.ToString()));
                                        }

                                        #region Create row to ReciboPago Book
                                        // These four values come from the first header row and are
                                        // later written to the newest gMaestraSat and
                                        // gComprobanteSATENC rows. The discount is derived as
                                        // subtotal minus total, so SubtotalSAT 1000 and TotalSAT
                                        // 850 give DescuentoSAT 150; a missing amount counts as 0.
                                        var QAFechaPago = dataset.HeaderTable.Rows[0]["FechaPagoSAT"] != System.DBNull.Value ? Convert.ToDateTime(dataset.HeaderTable.Rows[0]["FechaPagoSAT"]).ToString("yyyy-MM-dd H:mm:ss") : string.Empty;
                                        var QAPeriodicidadPago = dataset.HeaderTable.Rows[0]["PeriodicidadPagoSAT"] != System.DBNull.Value ? dataset.HeaderTable.Rows[0]["PeriodicidadPagoSAT"].ToString() : string.Empty;
                                        var QATotal = dataset.HeaderTable.Rows[0]["TotalSAT"] != System.DBNull.Value ? Convert.ToDouble(dataset.HeaderTable.Rows[0]["TotalSAT"].ToString()) : 0;
                                        var QASubtotal = dataset.HeaderTable.Rows[0]["SubtotalSAT"] != System.DBNull.Value ? Convert.ToDouble(dataset.HeaderTable.Rows[0]["SubtotalSAT"].ToString()) : 0;
                                        var QADescuento = QASubtotal - QATotal;

                                        // One gRecibosSAT row is added per header row, numbered by
                                        // IdRecibo, which keeps counting across all datasets of
                                        // the pass. Each named column is copied when the source
                                        // table has it and set to DBNull otherwise, so a column
                                        // the builder did not produce is left null.
                                        foreach (DataRow row in dataset.HeaderTable.Rows)
                                        {
                                            DataRow drRP = reciboPagoInfo.NewRow();
                                            drRP["NUM_DOC"] = SATProcess.IdRecibo;
                                            drRP["CVE_BLOQ"] = SATProcess.Cve_Recibo;
                                            drRP["ComprobanteBookIdSAT"] = SATProcess.Cve_Comprobante;
                                            drRP["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                            // USUARIO takes the user's initials, while the log row
                                            // below stores the login in gUsuarioSAT.
                                            drRP["USUARIO"] = gUsuario.Iniciales;
                                            drRP["NUMDOCPADRE"] = 0;
                                            drRP["BLQPADRE"] = 0;
                                            drRP["CONT_ENC"] = 1;
                                            drRP["ClaveNominaSAT"] = idPeriodoDeUsoDePago;
                                            // Links the receipt to its comprobante number. Suppose
                                            // BuildDataSATBooks left IdComprobante at 1: for j = 0
                                            // the receipt points at 0, the row already built. For
                                            // j = 1 it points at 1, which is the NUM_DOC given to
                                            // the copied detail rows below and the index of the
                                            // added header row, before IdComprobante moves to 2.
                                            drRP["ComprobanteIdSAT"] = j > 0 ? SATProcess.IdComprobante : SATProcess.IdComprobante - 1;
                                            drRP["TipoNominaSAT"] = row.Table.Columns.Contains("TipoNominaSAT") ? row["TipoNominaSAT"] : System.DBNull.Value;
                                            drRP["EmisorCurpSAT"] = row.Table.Columns.Contains("EmisorCurpSAT") ? row["EmisorCurpSAT"] : System.DBNull.Value;
                                            drRP["SindicalizadoSAT"] = row.Table.Columns.Contains("SindicalizadoSAT") ? row["SindicalizadoSAT"] : System.DBNull.Value;
                                            drRP["ClaveEntFedSAT"] = row.Table.Columns.Contains("ClaveEntFedSAT") ? row["ClaveEntFedSAT"] : System.DBNull.Value;
                                            drRP["SubRFCLaboraSAT"] = row.Table.Columns.Contains("SubRFCLaboraSAT") ? row["SubRFCLaboraSAT"] : System.DBNull.Value;
                                            drRP["TipoOtroPagoSAT"] = row.Table.Columns.Contains("TipoOtroPagoSAT") ? row["TipoOtroPagoSAT"] : System.DBNull.Value;
                                            drRP["OtroPagoClaveSAT"] = row.Table.Columns.Contains("OtroPagoClaveSAT") ? row["OtroPagoClaveSAT"] : System.DBNull.Value;
                                            drRP["VersionSAT"] = row.Table.Columns.Contains("VersionSAT") ? row["VersionSAT"] : System.DBNull.Value;
                                            drRP["Series_FoliosSAT"] = row.Table.Columns.Contains("Series_FoliosSAT") ? row["Series_FoliosSAT"] : System.DBNull.Value;
                                            drRP["ConceptoPagoSAT"] = row.Table.Columns.Contains("ConceptoPagoSAT") ? row["ConceptoPagoSAT"] : System.DBNull.Value;
                                            drRP["FormaPagoSAT"] = row.Table.Columns.Contains("FormaPagoSAT") ? row["FormaPagoSAT"] : System.DBNull.Value;
                                            drRP["CondicionesDePagoSAT"] = row.Table.Columns.Contains("CondicionesDePagoSAT") ? row["CondicionesDePagoSAT"] : System.DBNull.Value;
                                            drRP["MetodoPagoSAT"] = row.Table.Columns.Contains("MetodoPagoSAT") ? row["MetodoPagoSAT"] : System.DBNull.Value;
                                            drRP["ErrorMessageSAT"] = row.Table.Columns.Contains("ErrorMessageSAT") ? row["ErrorMessageSAT"] : System.DBNull.Value;
                                            drRP["NoInteriorSAT"] = row.Table.Columns.Contains("NoInteriorSAT") ? row["NoInteriorSAT"] : System.DBNull.Value;
                                            drRP["IdOperationSAT"] = row.Table.Columns.Contains("IdOperationSAT") ? row["IdOperationSAT"] : System.DBNull.Value;
                                            drRP["FolioSAT"] = row.Table.Columns.Contains("FolioSAT") ? row["FolioSAT"] : System.DBNull.Value;
                                            drRP["TipoRegimenSAT"] = row.Table.Columns.Contains("TipoRegimenSAT") ? row["TipoRegimenSAT"] : System.DBNull.Value;
                                            drRP["TipoPercepcion_DeduccionSAT"] = row.Table.Columns.Contains("TipoPercepcion_DeduccionSAT") ? row["TipoPercepcion_DeduccionSAT"] : System.DBNull.Value;
                                            drRP["TipoMovimientoSAT"] = row.Table.Columns.Contains("TipoMovimientoSAT") ? row["TipoMovimientoSAT"] : System.DBNull.Value;
                                            drRP["TipoJornadaSAT"] = row.Table.Columns.Contains("TipoJornadaSAT") ? row["TipoJornadaSAT"] : System.DBNull.Value;
                                            drRP["TipoHorasExtraSAT"] = row.Table.Columns.Contains("TipoHorasExtraSAT") ? row["TipoHorasExtraSAT"] : System.DBNull.Value;
                                            drRP["TipoContratoSAT"] = row.Table.Columns.Contains("TipoContratoSAT") ? row["TipoContratoSAT"] : System.DBNull.Value;
                                            drRP["SucursalSAT"] = row.Table.Columns.Contains("SucursalSAT") ? row["SucursalSAT"] : System.DBNull.Value;
                                            drRP["SerieSAT"] = row.Table.Columns.Contains("SerieSAT") ? row["SerieSAT"] : System.DBNull.Value;
                                            drRP["RiesgoPuestoSAT"] = row.Table.Columns.Contains("RiesgoPuestoSAT") ? row["RiesgoPuestoSAT"] : System.DBNull.Value;
                                            drRP["RFCSAT"] = row.Table.Columns.Contains("RFCSAT") ? row["RFCSAT"] : System.DBNull.Value;
                                            drRP["RegistroPatronalSAT"] = row.Table.Columns.Contains("RegistroPatronalSAT") ? row["RegistroPatronalSAT"] : System.DBNull.Value;
                                            drRP["RfcPatronOrigenSAT"] = row.Table.Columns.Contains("RfcPatronOrigenSAT") ? row["RfcPatronOrigenSAT"] : System.DBNull.Value;
                                            drRP["ReferenciaSAT"] = row.Table.Columns.Contains("ReferenciaSAT") ? row["ReferenciaSAT"] : System.DBNull.Value;
                                            drRP["RazonSocialSAT"] = row.Table.Columns.Contains("RazonSocialSAT") ? row["RazonSocialSAT"] : System.DBNull.Value;
                                            drRP["PuestoSAT"] = row.Table.Columns.Contains("PuestoSAT") ? row["PuestoSAT"] : System.DBNull.Value;
                                            drRP["PeriodicidadPagoSAT"] = row.Table.Columns.Contains("PeriodicidadPagoSAT") ? row["PeriodicidadPagoSAT"] : System.DBNull.Value;
                                            drRP["PaisSAT"] = row.Table.Columns.Contains("PaisSAT") ? row["PaisSAT"] : System.DBNull.Value;
                                            drRP["NumSeguridadSocialSAT"] = row.Table.Columns.Contains("NumSeguridadSocialSAT") ? row["NumSeguridadSocialSAT"] : System.DBNull.Value;
                                            drRP["NumEmpleadoSAT"] = row.Table.Columns.Contains("NumEmpleadoSAT") ? row["NumEmpleadoSAT"] : System.DBNull.Value;
                                            drRP["NoExteriorSAT"] = row.Table.Columns.Contains("NoExteriorSAT") ? row["NoExteriorSAT"] : System.DBNull.Value;
                                            drRP["NoControlSAT"] = row.Table.Columns.Contains("NoControlSAT") ? row["NoControlSAT"] : System.DBNull.Value;
                                            drRP["MunicipioSAT"] = row.Table.Columns.Contains("MunicipioSAT") ? row["MunicipioSAT"] : System.DBNull.Value;
                                            drRP["MonedaSAT"] = row.Table.Columns.Contains("MonedaSAT") ? row["MonedaSAT"] : System.DBNull.Value;
                                            drRP["LocalidadSAT"] = row.Table.Columns.Contains("LocalidadSAT") ? row["LocalidadSAT"] : System.DBNull.Value;
                                            drRP["EstadoSAT"] = row.Table.Columns.Contains("EstadoSAT") ? row["EstadoSAT"] : System.DBNull.Value;
                                            drRP["EmailSAT"] = row.Table.Columns.Contains("EmailSAT") ? row["EmailSAT"] : System.DBNull.Value;
                                            drRP["DepartamentoSAT"] = row.Table.Columns.Contains("DepartamentoSAT") ? row["DepartamentoSAT"] : System.DBNull.Value;
                                            drRP["CURPSAT"] = row.Table.Columns.Contains("CURPSAT") ? row["CURPSAT"] : System.DBNull.Value;
                                            drRP["ConceptoSAT"] = row.Table.Columns.Contains("ConceptoSAT") ? row["ConceptoSAT"] : System.DBNull.Value;
                                            drRP["ColoniaSAT"] = row.Table.Columns.Contains("ColoniaSAT") ? row["ColoniaSAT"] : System.DBNull.Value;
                                            drRP["CodigoPostalSAT"] = row.Table.Columns.Contains("CodigoPostalSAT") ? row["CodigoPostalSAT"] : System.DBNull.Value;
                                            drRP["ClaveSAT"] = row.Table.Columns.Contains("ClaveSAT") ? row["ClaveSAT"] : System.DBNull.Value;
                                            drRP["CLABESAT"] = row.Table.Columns.Contains("CLABESAT") ? row["CLABESAT"] : System.DBNull.Value;
                                            drRP["CalleSAT"] = row.Table.Columns.Contains("CalleSAT") ? row["CalleSAT"] : System.DBNull.Value;
                                            drRP["BancoSAT"] = row.Table.Columns.Contains("BancoSAT") ? row["BancoSAT"] : System.DBNull.Value;
                                            drRP["CuentaBancariaSAT"] = row.Table.Columns.Contains("CuentaBancariaSAT") ? row["CuentaBancariaSAT"] : System.DBNull.Value;
                                            drRP["AntiguedadSAT"] = row.Table.Columns.Contains("AntiguedadSAT") ? row["AntiguedadSAT"] : System.DBNull.Value;
                                            drRP["OrigenRecursoSAT"] = row.Table.Columns.Contains("OrigenRecursoSAT") ? row["OrigenRecursoSAT"] : System.DBNull.Value;
                                            drRP["OtroPagoConceptoSAT"] = row.Table.Columns.Contains("OtroPagoConceptoSAT") ? row["OtroPagoConceptoSAT"] : System.DBNull.Value;
                                            drRP["FechaPagoSAT"] = row.Table.Columns.Contains("FechaPagoSAT") ? row["FechaPagoSAT"] : System.DBNull.Value;
                                            drRP["FechaInicioRelLaboralSAT"] = row.Table.Columns.Contains("FechaInicioRelLaboralSAT") ? row["FechaInicioRelLaboralSAT"] : System.DBNull.Value;
                                            // When it is not null, the copied start date is
                                            // rewritten in the same "yyyy-MM-dd H:mm:ss" text form
                                            // used for FHA_ALTA.
                                            if (drRP["FechaInicioRelLaboralSAT"] != System.DBNull.Value)
                                                drRP["FechaInicioRelLaboralSAT"] = Convert.ToDateTime(row["FechaInicioRelLaboralSAT"]).ToString("yyyy-MM-dd H:mm:ss");
                                            drRP["FechaInicialPagoSAT"] = row.Table.Columns.Contains("FechaInicialPagoSAT") ? row["FechaInicialPagoSAT"] : System.DBNull.Value;
                                            drRP["FechaFinalPagoSAT"] = row.Table.Columns.Contains("FechaFinalPagoSAT") ? row["FechaFinalPagoSAT"] : System.DBNull.Value;
                                            drRP["IsInGuardataSAT"] = row.Table.Columns.Contains("IsInGuardataSAT") ? row["IsInGuardataSAT"] : System.DBNull.Value;
                                            drRP["IsCanceledSAT"] = row.Table.Columns.Contains("IsCanceledSAT") ? row["IsCanceledSAT"] : System.DBNull.Value;
                                            drRP["IdBitacoraSAT"] = row.Table.Columns.Contains("IdBitacoraSAT") ? row["IdBitacoraSAT"] : System.DBNull.Value;
                                            drRP["ProcesadoSAT"] = row.Table.Columns.Contains("ProcesadoSAT") ? row["ProcesadoSAT"] : System.DBNull.Value;
                                            drRP["TotalSAT"] = row.Table.Columns.Contains("TotalSAT") ? row["TotalSAT"] : System.DBNull.Value;
                                            drRP["TipoIncapacidadSAT"] = row.Table.Columns.Contains("TipoIncapacidadSAT") ? row["TipoIncapacidadSAT"] : System.DBNull.Value;
                                            drRP["TipodeCambioSAT"] = row.Table.Columns.Contains("TipodeCambioSAT") ? row["TipodeCambioSAT"] : System.DBNull.Value;
                                            drRP["SubtotalSAT"] = row.Table.Columns.Contains("SubtotalSAT") ? row["SubtotalSAT"] : System.DBNull.Value;
                                            drRP["SalarioDiarioIntegradoSAT"] = row.Table.Columns.Contains("SalarioDiarioIntegradoSAT") ? row["SalarioDiarioIntegradoSAT"] : System.DBNull.Value;
                                            drRP["SalarioBaseCotAporSAT"] = row.Table.Columns.Contains("SalarioBaseCotAporSAT") ? row["SalarioBaseCotAporSAT"] : System.DBNull.Value;
                                            drRP["NumDiasPagadosSAT"] = row.Table.Columns.Contains("NumDiasPagadosSAT") ? row["NumDiasPagadosSAT"] : System.DBNull.Value;
                                            drRP["IVAImporteSAT"] = row.Table.Columns.Contains("IVAImporteSAT") ? row["IVAImporteSAT"] : System.DBNull.Value;
                                            drRP["ImportePagadoHorasExtraSAT"] = row.Table.Columns.Contains("ImportePagadoHorasExtraSAT") ? row["ImportePagadoHorasExtraSAT"] : System.DBNull.Value;
                                            drRP["ImporteGravadoSAT"] = row.Table.Columns.Contains("ImporteGravadoSAT") ? row["ImporteGravadoSAT"] : System.DBNull.Value;
                                            drRP["ImporteExentoSAT"] = row.Table.Columns.Contains("ImporteExentoSAT") ? row["ImporteExentoSAT"] : System.DBNull.Value;
                                            drRP["HorasExtraSAT"] = row.Table.Columns.Contains("HorasExtraSAT") ? row["HorasExtraSAT"] : System.DBNull.Value;
                                            drRP["DiasIncapacidadSAT"] = row.Table.Columns.Contains("DiasIncapacidadSAT") ? row["DiasIncapacidadSAT"] : System.DBNull.Value;
                                            drRP["DiasHorasExtraSAT"] = row.Table.Columns.Contains("DiasHorasExtraSAT") ? row["DiasHorasExtraSAT"] : System.DBNull.Value;
                                            drRP["DescuentoIncapacidadSAT"] = row.Table.Columns.Contains("DescuentoIncapacidadSAT") ? row["DescuentoIncapacidadSAT"] : System.DBNull.Value;
                                            drRP["MontoRecursoPropioSAT"] = row.Table.Columns.Contains("MontoRecursoPropioSAT") ? row["MontoRecursoPropioSAT"] : System.DBNull.Value;
                                            drRP["SubPorcentajeTiempoSAT"] = row.Table.Columns.Contains("SubPorcentajeTiempoSAT") ? row["SubPorcentajeTiempoSAT"] : System.DBNull.Value;
                                            drRP["AccionValorMercadoSAT"] = row.Table.Columns.Contains("AccionValorMercadoSAT") ? row["AccionValorMercadoSAT"] : System.DBNull.Value;
                                            drRP["AccionPrecioAlOtorgarseSAT"] = row.Table.Columns.Contains("AccionPrecioAlOtorgarseSAT") ? row["AccionPrecioAlOtorgarseSAT"] : System.DBNull.Value;
                                            drRP["JubTotalPagadoSAT"] = row.Table.Columns.Contains("JubTotalPagadoSAT") ? row["JubTotalPagadoSAT"] : System.DBNull.Value;
                                            drRP["JubTotalParcialidadSAT"] = row.Table.Columns.Contains("JubTotalParcialidadSAT") ? row["JubTotalParcialidadSAT"] : System.DBNull.Value;
                                            drRP["JubMontoDiarioSAT"] = row.Table.Columns.Contains("JubMontoDiarioSAT") ? row["JubMontoDiarioSAT"] : System.DBNull.Value;
                                            drRP["JubIngresoAcumulableSAT"] = row.Table.Columns.Contains("JubIngresoAcumulableSAT") ? row["JubIngresoAcumulableSAT"] : System.DBNull.Value;
                                            drRP["JubIngresoNoAcumulableSAT"] = row.Table.Columns.Contains("JubIngresoNoAcumulableSAT") ? row["JubIngresoNoAcumulableSAT"] : System.DBNull.Value;
                                            drRP["SepTotalPagadoSAT"] = row.Table.Columns.Contains("SepTotalPagadoSAT") ? row["SepTotalPagadoSAT"] : System.DBNull.Value;
                                            drRP["SepNumAniosServicioSAT"] = row.Table.Columns.Contains("SepNumAniosServicioSAT") ? row["SepNumAniosServicioSAT"] : System.DBNull.Value;
                                            drRP["SepUltimoSueldoMensOrdSAT"] = row.Table.Columns.Contains("SepUltimoSueldoMensOrdSAT") ? row["SepUltimoSueldoMensOrdSAT"] : System.DBNull.Value;
                                            drRP["SepIngresoAcumulableSAT"] = row.Table.Columns.Contains("SepIngresoAcumulableSAT") ? row["SepIngresoAcumulableSAT"] : System.DBNull.Value;
                                            drRP["SepIngresoNoAcumulableSAT"] = row.Table.Columns.Contains("SepIngresoNoAcumulableSAT") ? row["SepIngresoNoAcumulableSAT"] : System.DBNull.Value;
                                            drRP["OtroPagoImporteSAT"] = row.Table.Columns.Contains("OtroPagoImporteSAT") ? row["OtroPagoImporteSAT"] : System.DBNull.Value;
                                            drRP["OtroPagoSubsidioCausadoSAT"] = row.Table.Columns.Contains("OtroPagoSubsidioCausadoSAT") ? row["OtroPagoSubsidioCausadoSAT"] : System.DBNull.Value;
                                            drRP["CompensacionSaldoAFavorSAT"] = row.Table.Columns.Contains("CompensacionSaldoAFavorSAT") ? row["CompensacionSaldoAFavorSAT"] : System.DBNull.Value;
                                            drRP["CompensacionAnioSAT"] = row.Table.Columns.Contains("CompensacionAnioSAT") ? row["CompensacionAnioSAT"] : System.DBNull.Value;
                                            drRP["CompensacionRemanenteSalFavSAT"] = row.Table.Columns.Contains("CompensacionRemanenteSalFavSAT") ? row["CompensacionRemanenteSalFavSAT"] : System.DBNull.Value;
                                            drRP["DeduccionImporteSAT"] = row.Table.Columns.Contains("DeduccionImporteSAT") ? row["DeduccionImporteSAT"] : System.DBNull.Value;
                                            drRP["ImporteMonetarioSAT"] = row.Table.Columns.Contains("ImporteMonetarioSAT") ? row["ImporteMonetarioSAT"] : System.DBNull.Value;

                                            // The row goes straight into reciboPagoInfo, the table
                                            // passed to AddDTToProcess for the gRecibosSAT book at
                                            // the start of the pass.
                                            reciboPagoInfo.Rows.Add(drRP);
                                            SATProcess.IdRecibo++;
                                        }

                                        // Later datasets need their own master and header rows.
                                        // One gMaestraSat row is added through AddGenericRow with
                                        // the previous index IdMaestra - 1, and the counter is
                                        // advanced: with IdMaestra at 1, the added row sits at
                                        // index 1 and IdMaestra becomes 2.
                                        if (j > 0)
                                        {
                                            SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent
                                            .Rows.Add(AddGenericRow(
                                                SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent,
                                                SATProcess.IdMaestra - 1));
                                            SATProcess.IdMaestra++;

                                            // The header row is added the same way with index
                                            // IdComprobante - 1. IdComprobante itself is advanced
                                            // only after the detail rows are copied.
                                            SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent
                                            .Rows.Add(AddGenericRow(
                                                SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC")
                                                    .DataContent, SATProcess.IdComprobante - 1));

                                            // Detail rows of the previous comprobante are found by
                                            // NUM_DOC and copied column by column, with NUM_DOC
                                            // changed to the current IdComprobante.
                                            // DataTable.Select returns an array, so rows added
                                            // inside this loop are not picked up by it again.
                                            foreach (DataRow rowDet in SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent
                                            .Select(string.Format("NUM_DOC={0}", SATProcess.IdComprobante - 1)))
                                            {
                                                DataRow dR = SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.NewRow();
                                                foreach (DataColumn col in SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Columns)
                                                {
                                                    dR[col.ColumnName] = rowDet[col.ColumnName];
                                                }

                                                SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET")
                                                    .DataContent.Rows.Add(dR);

                                                // Rows.Count - 1 is the row just added, dR itself,
                                                // which gets its new NUM_DOC between BeginEdit and
                                                // EndEdit.
                                                SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET")
                                                    .DataContent.Rows[SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET")
                                                        .DataContent.Rows.Count - 1].BeginEdit();

                                                SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET")
                                                    .DataContent.Rows[SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET")
                                                        .DataContent.Rows.Count - 1]["NUM_DOC"] = SATProcess.IdComprobante;

                                                SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET")
                                                    .DataContent.Rows[SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET")
                                                        .DataContent.Rows.Count - 1].EndEdit();
                                            }
                                            // After this increment, Rows[IdComprobante - 1] is the
                                            // header row added above, which is then linked to the
                                            // new master row and given the suffixed UUID.
                                            SATProcess.IdComprobante++;

                                            SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent
                                            .Rows[SATProcess.IdComprobante - 1].BeginEdit();
                                            SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent
                                                .Rows[SATProcess.IdComprobante - 1]["IdgMaestraSAT"] = SATProcess.IdMaestra - 1;

                                            // The UUID suffix uses j, so uuid "ABC" gives "ABC-1"
                                            // for the second dataset, and the master row below
                                            // gets the same value.
                                            SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent
                                                .Rows[SATProcess.IdComprobante - 1]["UUIDSAT"] = string.Format("{0}-{1}", gMaestraInfo.uuid, j.ToString());

                                            SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent
                                                .Rows[SATProcess.IdComprobante - 1].EndEdit();
                                        }


                                        // These edits hit the newest master row: the one
                                        // BuildDataSATBooks built when j = 0, or the row added
                                        // above when j > 0. TipoNominaSAT takes the first
                                        // concept's description rather than a field of the
                                        // dataset.
                                        SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent
                                            .Rows[SATProcess.IdMaestra - 1].BeginEdit();

                                        SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent
                                            .Rows[SATProcess.IdMaestra - 1]["ClaveNominaSAT"] = idPeriodoDeUsoDePago;

                                        SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent
                                            .Rows[SATProcess.IdMaestra - 1]["TipoNominaSAT"] = inv.Conceptos[0].descripcion;

                                        SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent
                                            .Rows[SATProcess.IdMaestra - 1]["FechaPagoSAT"] = QAFechaPago;

                                        SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent
                                            .Rows[SATProcess.IdMaestra - 1]["PeriodicidadPagoSAT"] = QAPeriodicidadPago;

                                        // Only the added rows get a suffixed UUID; the first
                                        // record keeps the document UUID.
                                        if (j > 0)
                                        {
                                            SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent
                                            .Rows[SATProcess.IdMaestra - 1]["UUIDSAT"] = string.Format("{0}-{1}", gMaestraInfo.uuid, j.ToString());
                                        }

                                        SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent
                                            .Rows[SATProcess.IdMaestra - 1]["TotalSAT"] = QATotal;

                                        SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent
                                            .Rows[SATProcess.IdMaestra - 1]["SubtotalSAT"] = QASubtotal;

                                        SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent
                                            .Rows[SATProcess.IdMaestra - 1]["DescuentoSAT"] = QADescuento;

                                        SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent
                                            .Rows[SATProcess.IdMaestra - 1].EndEdit();



                                        // The same three amounts go to the newest header row, so
                                        // each receipt record's master and comprobante rows carry
                                        // matching totals.
                                        SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent
                                            .Rows[SATProcess.IdComprobante - 1].BeginEdit();

                                        SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent
                                            .Rows[SATProcess.IdComprobante - 1]["TotalSAT"] = QATotal;

                                        SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent
                                            .Rows[SATProcess.IdComprobante - 1]["SubtotalSAT"] = QASubtotal;

                                        SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent
                                            .Rows[SATProcess.IdComprobante - 1]["DescuentoSAT"] = QADescuento;

                                        SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent
                                            .Rows[SATProcess.IdComprobante - 1].EndEdit();

                                        j++;
                                        #endregion
                                    }
                                }
                            }
                            #endregion

                            // Reached only when nothing above threw and the file passed IsValid.
                            // This entry is what lets InsertBooksSAT run after the file loop.
                            AllUUIDsActive.Add(UUIDActivo);

                            /* Parte del Sistema de Subclientes/Subproveedores/Subtrabajadores, Actualiza los Dataset para agregar nuevos/actualizar los ya existentes */
                            var dbAcc = new CLS_AdditionalComponentsBAL();
                            // Exceptions from FillAdditionalBooks are swallowed, so the file still
                            // counts as imported when that call fails.
                            try
                            {
                                dbAcc.FillAdditionalBooks(gMaestraInfo.Origen, InvoiceStringFile,
                                    ref ClientsDataset, ref SuppliersDataset,
                                    ref TrabajadorDataset, ref ProductDataset, ref SupplierProductDataset,
                                    ref TrabajadorProductDataset);
                            }
                            catch (Exception)
                            {
                            }
                        }
                        catch (Exception ex)
                        {
                            // Every exception in the file block ends here, including the
                            // missing-file and duplicate cases thrown above. The message is
                            // limited to 100 characters with "..." and escaped before the finally
                            // block reads it.
                            sqlFault = Funciones.sqlEscape(Funciones.StringLimit(ex.Message, 100, "..."));
                            NameCollection.Add(UUIDActivo);
                        }
                        finally
                        {
                            #region Bitacora SAT

                            // A file that exists takes the full path: error folder handling,
                            // possible file moves and, on failure or duplicate, a status update.
                            if (seprosceso)
                            {
                                // The error folder sits under the configured emitted-invoices
                                // folder as given, for example "D:\CFDI\ERRORES_IMPORTAR\", and is
                                // created when missing.
                                var pathDestinoErrores = string.Format(@"{0}\ERRORES_IMPORTAR\", ConfGeneralInfo.FolderFacturasEmitidas);
                                if (!Directory.Exists(pathDestinoErrores))
                                    Directory.CreateDirectory(pathDestinoErrores);

                                // On every outcome, a file with the same UUID name already in the
                                // error folder is deleted first, because File.Move throws when the
                                // destination exists.
                                var archivoOrigen = Path.Combine(pathDestinoErrores, string.Format("{0}.xml", UUIDActivo));
                                if (File.Exists(archivoOrigen))
                                    File.Delete(archivoOrigen);

                                // Success and duplicate leave the source in place unless
                                // bContinuar is false, in which case the source is deleted.
                                if (string.IsNullOrEmpty(sqlFault) || sqlFault == "El comprobante ya existe")
                                {
                                    if (bContinuar == false)
                                    {
                                        if (File.Exists(InvoiceStringFile))
                                            File.Delete(InvoiceStringFile);
                                    }
                                }
                                else
                                {
                                    // Any other failure moves the source into the error folder
                                    // under the UUID name.
                                    if (File.Exists(InvoiceStringFile))
                                        File.Move(InvoiceStringFile, archivoOrigen);
                                }

                                // The destination is appended after the 100-character limit,
                                // giving for example "Bad total
                                // [D:\CFDI\ERRORES_IMPORTAR\ABC.xml]", so the stored text can
                                // exceed 100 characters.
                                if (!string.IsNullOrEmpty(sqlFault) && sqlFault != "El comprobante ya existe")
                                    sqlFault = string.Format("{0} [{1}]", sqlFault, archivoOrigen);

                                // A status update is sent only for faults: true marks the
                                // duplicate case and false every other failure. A successful or
                                // invalid file sends none here.
                                if (!string.IsNullOrEmpty(sqlFault))
                                    UpdateSATProcessCFDI(sqlFault == "El comprobante ya existe" ? true : false, sqlFault,
                                    UUIDActivo);
                            }
                            else
                            {
                                // A missing file always reports false, together with the message
                                // thrown above.
                                UpdateSATProcessCFDI(false, sqlFault, UUIDActivo);
                            }

                            #region Bitacora
                            // The row is numbered by IdBitacora. IdgMaestraSAT is set only when
                            // sqlFault is empty, to IdMaestra - 1, the newest master row; for a
                            // payroll file with two datasets, that is the added row, not the first
                            // one.
                            var gBitacoraRow = SATProcess.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent
                .NewRow();
                            gBitacoraRow["NUM_DOC"] = SATProcess.IdBitacora;
                            if (string.IsNullOrEmpty(sqlFault))
                            {
                                gBitacoraRow["IdgMaestraSAT"] = SATProcess.IdMaestra - 1;
                            }
                            gBitacoraRow["CVE_BLOQ"] = SATProcess.Cve_Bitacora;
                            gBitacoraRow["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            gBitacoraRow["USUARIO"] = gUsuario.Iniciales;
                            gBitacoraRow["NUMDOCPADRE"] = 0;
                            gBitacoraRow["BLQPADRE"] = 0;
                            gBitacoraRow["CONT_ENC"] = 1;
                            // FileNameSAT uses UUIDActivo, so after parsing it is the document's
                            // UUID plus ".xml", while FullFileNameSAT keeps the real path.
                            gBitacoraRow["FileNameSAT"] = string.Format("{0}.xml", UUIDActivo);
                            gBitacoraRow["FechaImportacionSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            gBitacoraRow["FullFileNameSAT"] = InvoiceStringFile;

                            // Falls back to an empty XML and "Desconocido" when the info object or
                            // its fields are missing.
                            if (gMaestraInfo != null)
                            {
                                gBitacoraRow["XMLSAT"] = string.IsNullOrEmpty(gMaestraInfo.XML) ? "" : gMaestraInfo.XML;
                                gBitacoraRow["OrigenSAT"] = string.IsNullOrEmpty(gMaestraInfo.Origen)
                                    ? "Desconocido"
                                    : gMaestraInfo.Origen;
                            }
                            else
                            {
                                gBitacoraRow["XMLSAT"] = "";
                                gBitacoraRow["OrigenSAT"] = "Desconocido";
                            }

                            gBitacoraRow["FechaDeEventoSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            gBitacoraRow["gUsuarioSAT"] = gUsuario.Login;
                            gBitacoraRow["EventoSAT"] = "Importación";
                            SATProcess.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent.Rows.Add(gBitacoraRow);

                            SATProcess.IdBitacora++;
                            #endregion

                        }



                        #endregion
                    }

                    // The books go to the database only if a file reached the end of its try. When
                    // the only file failed or was invalid, InsertBooksSAT is not called, the log
                    // row built for it stays in memory, error is empty, and no retry follows.
                    error = (AllUUIDsActive.Count > 0) ? SATProcess.InsertBooksSAT() : string.Empty;

                    // The additional datasets are updated after each pass, including the retry.
                    // Each is updated only when its auto-import flag is set and its header table
                    // has rows, and any exception is swallowed.
                    try
                    {
                        if (AutoImmportClient && ClientsDataset != null && ClientsDataset.HeaderTable.Rows.Count > 0)
                            ClientsDataset.Update();
                        if (AutoImmportSupplier && SuppliersDataset != null && SuppliersDataset.HeaderTable.Rows.Count > 0)
                            SuppliersDataset.Update();
                        if (AutoImmportTrabajador && TrabajadorDataset != null && TrabajadorDataset.HeaderTable.Rows.Count > 0)
                            TrabajadorDataset.Update();
                        if (AutoImmportProduct && ProductDataset != null && ProductDataset.HeaderTable.Rows.Count > 0)
                            ProductDataset.Update();
                        if (AutoImportSupplierProduct && SupplierProductDataset != null && SupplierProductDataset.HeaderTable.Rows.Count > 0)
                            SupplierProductDataset.Update();
                        if (AutoImportTrabajadorProduct && TrabajadorProductDataset != null && TrabajadorProductDataset.HeaderTable.Rows.Count > 0)
                            TrabajadorProductDataset.Update();
                    }
                    catch
                    {
                    }

                    // Only the first row of the status table is read; a null or empty result
                    // leaves TerminoDescargas and TerminoBusqueda unchanged.
                    var dtStatusTemp = CargarStatusProcesos();
                    if (dtStatusTemp != null && dtStatusTemp.Rows.Count > 0)
                    {
                        TerminoDescargas = Convert.ToBoolean(dtStatusTemp.Rows[0]["DownloadFinished"]);
                        TerminoBusqueda = Convert.ToBoolean(dtStatusTemp.Rows[0]["SearchFinished"]);
                    }

                    // The 10-second pause follows only the first pass, so a failed insert is
                    // retried once.
                    if (countFiles == 0)
                        Thread.Sleep(10000);
                    // The condition allows a second pass only when the first insert returned a
                    // non-empty error, so there are at most two passes. The retry rebuilds
                    // everything from the file. If the first insert had stored a master record
                    // that ExistgMaestra finds, the second pass fails as a duplicate.
                    countFiles++;
                } while (error != string.Empty && countFiles == 1);

                #endregion
                return;

            }

            catch (Exception ex)
            {
                // Failures outside the per-file block end here, with the message prefixed, for
                // example "ImportXMLSAT_Overwrite:Timeout".
                ErrorMssg = string.Format("ImportXMLSAT_Overwrite:{0}", ex.Message);

                return;
            }
            finally
            {

                // ErrorMssg is a class field, so AddMssgToProcess runs whenever it holds text at
                // this point, not only after the catch above.
                if (!string.IsNullOrEmpty(ErrorMssg))
                    CLS_SATProcess_DAL.AddMssgToProcess(SesionId, ErrorMssg);

                // The status call uses the fixed session 10, the integer value of CFDIType.Invoice
                // and an empty message.
                UpdateImportSATProcess(SesionId, (int)filetype, string.Empty);

            }
        }
    }
}
