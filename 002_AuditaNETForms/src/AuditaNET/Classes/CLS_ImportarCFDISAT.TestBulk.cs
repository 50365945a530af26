/*
 * Runs a one-file trial of the SAT CFDI import and writes what it reads into the import books. The
 * test form supplies a file path. The method loads each book's id and table names into a
 * CLS_SATProcess_DAL, reads the XML by CFDI version and fills in-memory book tables. Those tables
 * are written in one InsertBooksSAT call. Payment receipts are built once per payment, and payroll
 * receipts get extra master and voucher rows for each payroll dataset after the first. All rows
 * are numbered by the Id counters on satProcessDAL, and later lookups also use those counters as
 * row positions. The file gets a gBitacoraSAT row whatever the outcome, and the whole pass runs a
 * second time when InsertBooksSAT returns text.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32.TaskScheduler;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA;
using Cfdi32 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2;
using Cfdi33 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;

namespace AuditaNET.Classes
{
    internal partial class CLS_ImportarCFDISAT
    {
        /// <summary>
        /// Test import of one CFDI file chosen in the test form. It runs the normal import steps,
        /// then repeats the whole attempt once if InsertBooksSAT returns a non-empty string. Each file
        /// is logged in gBitacoraSAT; failed files are moved to the error folder.
        /// </summary>
        public void test_bulk(string XMLFile_)
        {
            CLS_SATProcess.CFDIType cfdiType = CLS_SATProcess.CFDIType.Invoice;
            string file_ = string.Empty;
            file_ = XMLFile_;
            // ShowFormTest returns a pipe-separated string read as file|folder|flag|flag; a null
            // or empty result ends the method before anything is touched. The split happens before
            // the try, so a result with fewer than four fields throws IndexOutOfRangeException out
            // of the method, and the status update in the outer finally never runs. The XMLFile_
            // argument is replaced by the first field at the next step.
            string result = ShowFormTest("Bulk");
            if (string.IsNullOrEmpty(result))
            {
                return;
            }
            file_ = result.Split('|')[0].ToString();
            string path = result.Split('|')[1].ToString();
            // The log name carries a timestamp whose hour uses "H" (no leading zero): 9:05:07
            // gives "90507" and 19:05:07 gives "190507". An empty folder field leaves logFile
            // empty.
            string logFile = string.IsNullOrEmpty(path) ? string.Empty : Path.Combine(path, $"Log{DateTime.Now.ToString("yyyyMMddHmmss")}.txt");
            // Convert.ToBoolean(string) accepts only "true" or "false" in any letter case and
            // returns false for null. Any other text throws FormatException here, outside the try.
            Convert.ToBoolean(result.Split('|')[2]);
            Convert.ToBoolean(result.Split('|')[3]);
            try
            {
                // The session number is fixed at 10. It becomes the last folder level of the four
                // import directories below, and the same value identifies the session in
                // AddMssgToProcess and UpdateImportSATProcess in the outer finally.
                SesionId = 10;
                ConnectionString = GLOBAL.CONFIG.SystemConnectionString;
                CLS_SATProcess_DAL satProcessDAL = new CLS_SATProcess_DAL();
                CLS_BitacoraInfo bitacoraInfo = new CLS_BitacoraInfo();
                CLS_gMaestraInfo maestraInfo = new CLS_gMaestraInfo();
                CLS_gMaestraSAT_BAL maestraSatBAL = new CLS_gMaestraSAT_BAL();
                CLS_gMaestraSAT_DAL maestraSatDAL = new CLS_gMaestraSAT_DAL();
                CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();
                CLS_CompaniaInfo facturakInfo = companiaBAL.GetCompaniaInfo();
                CLS_AddendaNumOrden_Info addendaNumOrdenInfo = new CLS_AddendaNumOrden_Info();
                CLS_ValesDeDespensa_Info valesDeDespensaInfo = new CLS_ValesDeDespensa_Info();
                CLS_EstadoDeCuentaCombustibleInfo estadoDeCuentaCombustibleInfo = new CLS_EstadoDeCuentaCombustibleInfo();
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                // When the configured folder is exactly the relative default, the process's
                // current directory is put in front; otherwise the configured text is used as
                // given. Example: the default with SesionId 10 gives "<current dir>\Importacion
                // xml\FacturasEmitidas\10\".
                FacturasEmitidasDir = ((ConfGeneralInfo.FolderFacturasEmitidas == "Importacion xml\\FacturasEmitidas") ? (Environment.CurrentDirectory + "\\" + ConfGeneralInfo.FolderFacturasEmitidas + "\\" + SesionId + "\\") : (ConfGeneralInfo.FolderFacturasEmitidas + "\\" + SesionId + "\\"));
                FacturasRecibidasDir = ((ConfGeneralInfo.FolderFacturasRecibidas == "Importacion xml\\FacturasRecibidas") ? (Environment.CurrentDirectory + "\\" + ConfGeneralInfo.FolderFacturasRecibidas + "\\" + SesionId + "\\") : (ConfGeneralInfo.FolderFacturasRecibidas + "\\" + SesionId + "\\"));
                RetencionesEmitidasDir = ((ConfGeneralInfo.FolderRetencionesEmitidas == "Importacion xml\\RetencionesEmitidas") ? (Environment.CurrentDirectory + "\\" + ConfGeneralInfo.FolderRetencionesEmitidas + "\\" + SesionId + "\\") : (ConfGeneralInfo.FolderRetencionesEmitidas + "\\" + SesionId));
                RetencionesRecibidasDir = ((ConfGeneralInfo.FolderRetencionesRecibidas == "Importacion xml\\RetencionesRecibidas") ? (Environment.CurrentDirectory + "\\" + ConfGeneralInfo.FolderRetencionesRecibidas + "\\" + SesionId + "\\") : (ConfGeneralInfo.FolderRetencionesRecibidas + "\\" + SesionId + "\\"));
                DirectoryInfo directoryInfo = new DirectoryInfo(FacturasEmitidasDir);
                DirectoryInfo directoryInfo2 = new DirectoryInfo(FacturasRecibidasDir);
                // A schema table is fetched for each book. The second argument "2" is used only
                // for gComprobanteSATENC and ValesDeDespensaSAT, and those two schemas are
                // registered in the loop under the detail names gComprobanteSATDET and
                // ValesDeDespensaSATDET.
                DataTable tableSchema = maestraSatBAL.GetTableSchema("gMaestraSat", "1");
                DataTable tableSchema2 = maestraSatBAL.GetTableSchema("gComprobanteSATENC", "1");
                DataTable tableSchema3 = maestraSatBAL.GetTableSchema("gComprobanteSATENC", "2");
                DataTable tableSchema4 = maestraSatBAL.GetTableSchema("Aud_ImpuestosTraslados", "1");
                DataTable tableSchema5 = maestraSatBAL.GetTableSchema("Aud_ImpuestosRetenciones", "1");
                DataTable tableSchema6 = maestraSatBAL.GetTableSchema("ComplementosPagosPagoSAT", "1");
                DataTable tableSchema7 = maestraSatBAL.GetTableSchema("ComplementosPagosDoctoRelacionadoSAT", "1");
                DataTable tableSchema8 = maestraSatBAL.GetTableSchema("ComplementosPagosImpuestosSAT", "1");
                DataTable tableSchema9 = maestraSatBAL.GetTableSchema("ComplementosPagosTrasladoSAT", "1");
                DataTable tableSchema10 = maestraSatBAL.GetTableSchema("ComplementosPagosRetencionSAT", "1");
                DataTable tableSchema11 = maestraSatBAL.GetTableSchema("gBitacoraSAT", "1");
                DataTable tableSchema12 = maestraSatBAL.GetTableSchema("gRecibosSAT", "1");
                DataTable tableSchema13 = maestraSatBAL.GetTableSchema("ComercioExteriorSAT", "1");
                DataTable tableSchema14 = maestraSatBAL.GetTableSchema("ComercioExteriorMercanciaSAT", "1");
                DataTable tableSchema15 = maestraSatBAL.GetTableSchema("MercanciaDescripcionEspecificaSAT", "1");
                DataTable tableSchema16 = maestraSatBAL.GetTableSchema("AddendaNumOrdenSAT", "1");
                DataTable tableSchema17 = maestraSatBAL.GetTableSchema("ValesDeDespensaSAT", "1");
                DataTable tableSchema18 = maestraSatBAL.GetTableSchema("ValesDeDespensaSAT", "2");
                DataTable tableSchema19 = maestraSatBAL.GetTableSchema("Aud_ImpuestoProducto", "1");
                DataTable tableSchema20 = maestraSatBAL.GetTableSchema("EstadoDeCuentaCombustibleSAT", "1");
                // Each book is looked up by name, and its Id and table names are copied onto
                // satProcessDAL. The Cve_ ids are what rows carry in CVE_BLOQ; Cve_Recibo and
                // Cve_Bitacora are written that way further down. bookInfo is reused, so each
                // GetBook call must be followed by its own assignments.
                CLS_Book bookBAL = new CLS_Book();
                CLS_BookInfo bookInfo = new CLS_BookInfo();
                bookInfo = bookBAL.GetBook("AddendaNumOrdenSAT");
                satProcessDAL.Cve_numOrden = bookInfo.Id;
                satProcessDAL.numOrdenTableName = bookInfo.HeaderTableName;
                bookInfo = bookBAL.GetBook("gMaestraSat");
                satProcessDAL.Cve_Maestra = bookInfo.Id;
                satProcessDAL.MaestraTableName = bookInfo.HeaderTableName;
                bookInfo = bookBAL.GetBook("gComprobanteSATENC");
                satProcessDAL.Cve_Comprobante = bookInfo.Id;
                satProcessDAL.ComprobanteTableName = bookInfo.HeaderTableName;
                satProcessDAL.ComprobanteDETTableName = bookInfo.DetailTableName;
                bookInfo = bookBAL.GetBook("Aud_ImpuestosTraslados");
                satProcessDAL.Cve_ImpuestoTras = bookInfo.Id;
                satProcessDAL.ImpuestoTrasTableName = bookInfo.HeaderTableName;
                bookInfo = bookBAL.GetBook("Aud_ImpuestosRetenciones");
                satProcessDAL.Cve_ImpuestoRet = bookInfo.Id;
                satProcessDAL.ImpuestoRetTableName = bookInfo.HeaderTableName;
                bookInfo = bookBAL.GetBook("ComplementosPagosPagoSAT");
                satProcessDAL.Cve_Pago = bookInfo.Id;
                satProcessDAL.PagoTableName = bookInfo.HeaderTableName;
                bookInfo = bookBAL.GetBook("ComplementosPagosDoctoRelacionadoSAT");
                satProcessDAL.Cve_PagoDocto = bookInfo.Id;
                satProcessDAL.PagoDoctoTableName = bookInfo.HeaderTableName;
                bookInfo = bookBAL.GetBook("ComplementosPagosImpuestosSAT");
                satProcessDAL.Cve_PagoImpuesto = bookInfo.Id;
                satProcessDAL.PagoImpuestoTableName = bookInfo.HeaderTableName;
                bookInfo = bookBAL.GetBook("ComplementosPagosTrasladoSAT");
                satProcessDAL.Cve_PagoTras = bookInfo.Id;
                satProcessDAL.PagoTrasTableName = bookInfo.HeaderTableName;
                bookInfo = bookBAL.GetBook("ComplementosPagosRetencionSAT");
                satProcessDAL.Cve_PagoRet = bookInfo.Id;
                satProcessDAL.PagoRetTableName = bookInfo.HeaderTableName;
                bookInfo = bookBAL.GetBook("gRecibosSAT");
                satProcessDAL.Cve_Recibo = bookInfo.Id;
                satProcessDAL.ReciboTableName = bookInfo.HeaderTableName;
                bookInfo = bookBAL.GetBook("gBitacoraSAT");
                satProcessDAL.Cve_Bitacora = bookInfo.Id;
                satProcessDAL.BitacoraTableName = bookInfo.HeaderTableName;
                bookInfo = bookBAL.GetBook("ComercioExteriorSAT");
                satProcessDAL.Cve_ComercioExteriorSAT = bookInfo.Id;
                satProcessDAL.ComercioExteriorSATTableName = bookInfo.HeaderTableName;
                bookInfo = bookBAL.GetBook("ComercioExteriorMercanciaSAT");
                satProcessDAL.Cve_ComercioExteriorMercanciaSAT = bookInfo.Id;
                satProcessDAL.ComercioExteriorMercanciaSATTableName = bookInfo.HeaderTableName;
                bookInfo = bookBAL.GetBook("MercanciaDescripcionEspecificaSAT");
                satProcessDAL.Cve_MercanciaDescripcionEspecificaSAT = bookInfo.Id;
                satProcessDAL.MercanciaDescripcionEspecificaSATTableName = bookInfo.HeaderTableName;
                bookInfo = bookBAL.GetBook("Aud_ImpuestoProducto");
                satProcessDAL.Cve_ImpuestoProducto = bookInfo.Id;
                satProcessDAL.ImpuestoProductoTableName = bookInfo.HeaderTableName;
                bookInfo = bookBAL.GetBook("AddendaNumOrdenSAT");
                satProcessDAL.Cve_numOrden = bookInfo.Id;
                satProcessDAL.numOrdenTableName = bookInfo.HeaderTableName;
                bookInfo = bookBAL.GetBook("ValesDeDespensaSAT");
                satProcessDAL.Cve_ValesDeDespensa = bookInfo.Id;
                satProcessDAL.ValesDeDespensaTableName = bookInfo.HeaderTableName;
                // The vales detail uses the same book id as the header and differs only by taking
                // DetailTableName.
                satProcessDAL.Cve_ValesDeDespensaDET = bookInfo.Id;
                satProcessDAL.ValesDeDespensaTableNameDET = bookInfo.DetailTableName;
                bookInfo = bookBAL.GetBook("EstadoDeCuentaCombustibleSAT");
                satProcessDAL.Cve_EstadoDeCuentaCombustible = bookInfo.Id;
                satProcessDAL.EstadoDeCuentaCombustibleTableName = bookInfo.HeaderTableName;
                CargarStatusProcesos();
                // With conservarArchivo true, files that import or already exist stay where they
                // are. Only files with another error are moved.
                bool conservarArchivo = true;
                // This runs once, outside the retry loop, so the additional-book datasets it
                // prepares are shared by both passes.
                InicializarBooksAdicionales(maestraSatBAL);
                // These lists are declared here so that the last pass's contents remain after the
                // loop, and they are recreated at the start of each pass.
                List<string> uuidsImportados = new List<string>();
                List<string> uuidsConError = new List<string>();
                // numIntentos counts completed passes. Together with the loop condition it allows
                // at most two passes.
                int numIntentos = 0;
                string resultadoInsert;
                // Each pass rebuilds the book list and resets every id counter. The second pass
                // therefore starts its numbering from zero instead of continuing after the rows of
                // the first pass.
                do
                {
                    // The names given here are the keys that later lookups pass to BooksList.Find
                    // (gMaestraSat, gComprobanteSATENC, gComprobanteSATDET, gBitacoraSAT).
                    // Renaming one breaks those lookups, because Find then returns null. Some
                    // names differ from the schema names, e.g. ComplementosPagosPagoSAT is
                    // registered as ComplementosPagosPago.
                    satProcessDAL.BooksList = new List<CLS_SATProcess_DAL.SATBooks>();
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema, "gMaestraSat"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema2, "gComprobanteSATENC"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema3, "gComprobanteSATDET"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema4, "Aud_ImpuestosTraslados"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema5, "Aud_ImpuestosRetenciones"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema6, "ComplementosPagosPago"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema7, "ComplementosPagosDoctoRelacionado"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema8, "ComplementosPagosImpuestos"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema9, "ComplementosPagosTraslado"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema10, "ComplementosPagosRetencion"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema12, "gRecibosSAT"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema11, "gBitacoraSAT"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema13, "ComercioExteriorSAT"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema14, "ComercioExteriorMercanciaSAT"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema15, "MercanciaDescripcionEspecificaSAT"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema19, "Aud_ImpuestoProducto"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema16, "AddendaNumOrdenSAT"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema17, "ValesDeDespensaSAT"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema18, "ValesDeDespensaSATDET"));
                    satProcessDAL.BooksList.Add(AddDTToProcess(tableSchema20, "EstadoDeCuentaCombustibleSAT"));
                    // The counters restart at 0 so that NUM_DOC values begin again for each pass.
                    // The payroll code later treats Rows[Id - 1] as the row with that id. This
                    // only holds while rows are appended in id order to tables that start empty.
                    satProcessDAL.IdMaestra = 0;
                    satProcessDAL.IdComprobante = 0;
                    satProcessDAL.IdImpuestoTras = 0;
                    satProcessDAL.IdImpuestoRet = 0;
                    satProcessDAL.IdPago = 0;
                    satProcessDAL.IdPagoDocto = 0;
                    satProcessDAL.IdPagoImpuesto = 0;
                    satProcessDAL.IdPagoRet = 0;
                    satProcessDAL.IdPagoTras = 0;
                    satProcessDAL.IdRecibo = 0;
                    satProcessDAL.IdBitacora = 0;
                    satProcessDAL.IdComercioExteriorSAT = 0;
                    satProcessDAL.IdComercioExteriorMercanciaSAT = 0;
                    satProcessDAL.IdMercanciaDescripcionEspecificaSAT = 0;
                    satProcessDAL.IdImpuestoProducto = 0;
                    satProcessDAL.IdnumOrden = 0;
                    satProcessDAL.IdValesDeDespensa = 0;
                    satProcessDAL.IdValesDeDespensaDET = 0;
                    satProcessDAL.IdEstadoDeCuentaCombustible = 0;
                    uuidsImportados = new List<string>();
                    uuidsConError = new List<string>();
                    // The loop runs over a list holding only the file chosen in the form.
                    List<string> archivos = new List<string> { file_ };
                    // The general configuration is read again on each pass, so folder settings and
                    // the fuel-statement switch reflect the current configuration.
                    ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                    foreach (string item in archivos)
                    {
                        // The counter rises once per file per pass, so a retried file is counted
                        // twice.
                        ContFilesProcessed++;
                        string mensajeError = string.Empty;
                        // Only the missing-file check below clears this flag. In that case the
                        // finally records the error without touching the error folder.
                        bool archivoDescargado = true;
                        try
                        {
                            CLS_IoXML_BAL versionXmlBAL = new CLS_IoXML_BAL();
                            versionXmlBAL.FacturakInfo = facturakInfo;
                            maestraInfo = new CLS_gMaestraInfo();
                            // This first read only finds the version. The file is read again below
                            // by a second CLS_IoXML_BAL and loaded again by LoadFromFile.
                            maestraInfo.XML = versionXmlBAL.ReadTextFile(item, null);
                            string versionComprobante = maestraSatBAL.GetVersionComprobante(maestraInfo.XML);
                            // The UUID is first taken from the file name between the last
                            // backslash and the last dot, e.g. "C:\in\ABC-123.xml" gives
                            // "ABC-123". A path with no dot makes the length negative, so
                            // Substring throws and the catch records the file under the previous
                            // UUIDActivo.
                            UUIDActivo = item.Substring(item.LastIndexOf("\\") + 1, item.LastIndexOf(".") - item.LastIndexOf("\\") - 1);
                            // Version "4.0" skips the whole import block and is handled after it
                            // as an error message without an exception. Any other version goes
                            // through the import.
                            if (versionComprobante != "4.0")
                            {
                                if (!File.Exists(item))
                                {
                                    archivoDescargado = false;
                                    throw new Exception("Por error del SAT, el archivo no se descargó.");
                                }
                                // The duplicate test uses the UUID from the file name, because the
                                // UUID inside the XML is not read until later. The exception text
                                // "El comprobante ya existe" is matched exactly in the finally,
                                // where it keeps the file in place and calls UpdateSATProcessCFDI
                                // with true.
                                if (satProcessDAL.ExistgMaestra(UUIDActivo))
                                {
                                    throw new Exception("El comprobante ya existe");
                                }
                                bitacoraInfo = new CLS_BitacoraInfo();
                                CLS_IoXML_BAL comprobanteXmlBAL = new CLS_IoXML_BAL();
                                comprobanteXmlBAL.FacturakInfo = facturakInfo;
                                // When IsValid is false, nothing is built, no message is set and
                                // no UUID is added to either list. The finally then treats the
                                // file like a success: the file is kept, UpdateSATProcessCFDI is
                                // not called and a bitacora row is still written.
                                if (comprobanteXmlBAL.IsValid(item))
                                {
                                    maestraInfo = new CLS_gMaestraInfo();
                                    maestraInfo.XML = comprobanteXmlBAL.ReadTextFile(item, null);
                                    // This gives a first comprobante object built from maestraInfo
                                    // alone. Each version branch below then passes it into its own
                                    // builder and replaces it with the result.
                                    CLS_gComprobanteInfo comprobanteInfo = CLS_IoXML_BAL.CreategComprobanteObject(null, maestraInfo, 0);
                                    Cfdi33.Comprobante comprobante33 = new Cfdi33.Comprobante();
                                    LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante comprobante32 = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();
                                    string versionComprobante2 = maestraSatBAL.GetVersionComprobante(maestraInfo.XML);
                                    // Only the exact text "3.3" takes this branch. Every other
                                    // version that reached here is loaded with the 3.2 classes.
                                    if (versionComprobante2 == "3.3")
                                    {
                                        comprobante33 = Cfdi33.Comprobante.LoadFromFile(item);
                                        maestraInfo = comprobanteXmlBAL.GetXMLInfo3_3(maestraInfo, comprobante33, bitacoraInfo);
                                        comprobanteXmlBAL.SetRetencionesLocales33(comprobante33);
                                        comprobanteInfo = comprobanteXmlBAL.CreategComprobanteObject3_3(comprobanteInfo, comprobante33, item);
                                        // From here on UUIDActivo holds the UUID read from the XML
                                        // instead of the one from the file name. The log row, the
                                        // error-file name and the imported list all use this
                                        // value.
                                        UUIDActivo = maestraInfo.uuid;
                                        addendaNumOrdenInfo = GetAddendanumOrden(maestraInfo, addendaNumOrdenInfo);
                                        // Only the 3.3 branch refreshes the vales info. The 3.2
                                        // branch passes on whatever valesDeDespensaInfo already
                                        // holds.
                                        valesDeDespensaInfo = GetComplementoValesDeDespensa(maestraInfo);
                                        // Fuel-statement data is read only when the configuration
                                        // enables it. A null result sets
                                        // IsNullEstadoDeCuentaCombustible on satProcessDAL, and
                                        // this code never sets it back to false.
                                        if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                        {
                                            estadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(maestraInfo);
                                            if (estadoDeCuentaCombustibleInfo == null)
                                            {
                                                satProcessDAL.IsNullEstadoDeCuentaCombustible = true;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        comprobante32 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(item);
                                        maestraInfo = comprobanteXmlBAL.GetXMLInfo(maestraInfo, comprobante32, bitacoraInfo);
                                        // SetImpuestoISH receives maestraInfo by ref, so it can
                                        // change or replace the object used by every later step.
                                        comprobanteXmlBAL.SetImpuestoISH(ref maestraInfo, comprobante32);
                                        comprobanteInfo = CLS_IoXML_BAL.CreategComprobanteObject(comprobanteInfo, comprobante32, item);
                                        UUIDActivo = maestraInfo.uuid;
                                        addendaNumOrdenInfo = GetAddendanumOrden(maestraInfo, addendaNumOrdenInfo);
                                        if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                        {
                                            estadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(maestraInfo);
                                            if (estadoDeCuentaCombustibleInfo == null)
                                            {
                                                satProcessDAL.IsNullEstadoDeCuentaCombustible = true;
                                            }
                                        }
                                    }
                                    // These four lists are read from the same comprobanteXmlBAL
                                    // instance that parsed the document above.
                                    List<CLS_ImpuestosTrasladosInfo> impuestosTrasladados = comprobanteXmlBAL.GetImpuestosTrasladados();
                                    List<CLS_ImpuestosRetencionesInfo> impuestosRetenidos = comprobanteXmlBAL.GetImpuestosRetenidos();
                                    List<CLS_PagoSATInfo> pagos = comprobanteXmlBAL.GetPagos();
                                    List<CLS_ComercioExteriorSATInfo> comercioExteriorList = comprobanteXmlBAL.GetComercioExteriorList();
                                    // A receipt with no payments is built once with the empty
                                    // list. With payments, the loop below builds one set of rows
                                    // per payment.
                                    if (pagos.Count == 0)
                                    {
                                        // BuildDataSATBooks reports failure as a non-empty string.
                                        // Throwing it sends the file to the catch, where it is
                                        // marked as an error and, in the finally, moved to the
                                        // error folder.
                                        string errorBuild = satProcessDAL.BuildDataSATBooks(maestraInfo, comprobanteInfo, impuestosTrasladados, impuestosRetenidos, pagos, comercioExteriorList, addendaNumOrdenInfo, valesDeDespensaInfo, estadoDeCuentaCombustibleInfo);
                                        if (!string.IsNullOrEmpty(errorBuild))
                                        {
                                            throw new Exception(errorBuild);
                                        }
                                    }
                                    else
                                    {
                                        string uuid = maestraInfo.uuid;
                                        // A payments receipt gets one build per payment, each with
                                        // a one-payment list. The first keeps the UUID; later ones
                                        // get "-i", e.g. three payments on "ABC" give "ABC",
                                        // "ABC-1", "ABC-2". Afterwards maestraInfo.uuid holds
                                        // the last suffixed value, and the code below reads that.
                                        for (int i = 0; i < pagos.Count; i++)
                                        {
                                            List<CLS_PagoSATInfo> pagoActual = new List<CLS_PagoSATInfo> { pagos[i] };
                                            if (i > 0)
                                            {
                                                maestraInfo.uuid = $"{uuid}-{i}";
                                                comprobanteInfo.UUID = $"{uuid}-{i}";
                                            }
                                            // Each per-payment build receives the same tax,
                                            // foreign-trade, addenda, vales and fuel data. Only
                                            // the payment list and the UUID on the two shared
                                            // objects change between builds.
                                            string errorBuildPago = satProcessDAL.BuildDataSATBooks(maestraInfo, comprobanteInfo, impuestosTrasladados, impuestosRetenidos, pagoActual, comercioExteriorList, addendaNumOrdenInfo, valesDeDespensaInfo, estadoDeCuentaCombustibleInfo);
                                            if (!string.IsNullOrEmpty(errorBuildPago))
                                            {
                                                throw new Exception(errorBuildPago);
                                            }
                                        }
                                    }
                                    // Only an Origen equal to "Recibos de Nómina" takes the
                                    // payroll path, which adds recibo rows and per-payroll totals.
                                    if (maestraInfo.Origen == "Recibos de Nómina")
                                    {
                                        CLS_ReciboSAT_BAL reciboSatBAL = new CLS_ReciboSAT_BAL();
                                        LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante comprobante = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();
                                        if (versionComprobante2 == "3.3")
                                        {
                                            // The payroll readers below take a 3.2 Comprobante, so
                                            // a 3.3 document is copied field by field into that
                                            // shape. The 3.2 receiver address is filled with empty
                                            // strings, since 3.3 receivers carry no address here.
                                            comprobante.Complemento = new Cfdi32.ComprobanteComplemento();
                                            comprobante.Complemento.Any = comprobante33.Complemento.Any;
                                            comprobante.Emisor = new Cfdi32.ComprobanteEmisor();
                                            comprobante.Emisor.rfc = comprobante33.Emisor.Rfc;
                                            comprobante.Emisor.nombre = comprobante33.Emisor.Nombre;
                                            comprobante.Receptor = new Cfdi32.ComprobanteReceptor();
                                            comprobante.Receptor.rfc = comprobante33.Receptor.Rfc;
                                            comprobante.Receptor.nombre = comprobante33.Receptor.Nombre;
                                            comprobante.Receptor.Domicilio = new Cfdi32.t_Ubicacion();
                                            comprobante.Receptor.Domicilio.calle = "";
                                            comprobante.Receptor.Domicilio.noExterior = "";
                                            comprobante.Receptor.Domicilio.noInterior = "";
                                            comprobante.Receptor.Domicilio.referencia = "";
                                            comprobante.Receptor.Domicilio.colonia = "";
                                            comprobante.Receptor.Domicilio.localidad = "";
                                            comprobante.Receptor.Domicilio.municipio = "";
                                            comprobante.Receptor.Domicilio.estado = "";
                                            comprobante.Receptor.Domicilio.pais = "";
                                            comprobante.Receptor.Domicilio.codigoPostal = "";
                                            comprobante.serie = comprobante33.Serie;
                                            comprobante.folio = comprobante33.Folio;
                                            comprobante.Moneda = comprobante33.Moneda;
                                            comprobante.TipoCambio = comprobante33.TipoCambio.ToString();
                                            comprobante.metodoDePago = comprobante33.MetodoPago;
                                            comprobante.condicionesDePago = comprobante33.CondicionesDePago;
                                            comprobante.formaDePago = comprobante33.FormaPago;
                                            comprobante.subTotal = comprobante33.SubTotal;
                                            comprobante.total = comprobante33.Total;
                                            comprobante.Conceptos = new List<Cfdi32.ComprobanteConcepto>();
                                            foreach (Cfdi33.ComprobanteConcepto concepto in comprobante33.Conceptos)
                                            {
                                                Cfdi32.ComprobanteConcepto comprobanteConcepto = new Cfdi32.ComprobanteConcepto();
                                                comprobanteConcepto.cantidad = concepto.Cantidad;
                                                comprobanteConcepto.descripcion = concepto.Descripcion;
                                                comprobanteConcepto.importe = concepto.Importe;
                                                comprobanteConcepto.noIdentificacion = concepto.NoIdentificacion;
                                                // The 3.2 unit field receives the 3.3 unit key
                                                // (ClaveUnidad), not a free-text unit.
                                                comprobanteConcepto.unidad = concepto.ClaveUnidad;
                                                comprobanteConcepto.valorUnitario = concepto.ValorUnitario;
                                                comprobante.Conceptos.Add(comprobanteConcepto);
                                            }
                                            // Indexing Conceptos[0] needs at least one concept. An
                                            // empty list throws ArgumentOutOfRangeException, and
                                            // the catch marks the file as failed.
                                            comprobante.Conceptos[0].descripcion = comprobante33.Conceptos[0].Descripcion;
                                        }
                                        else
                                        {
                                            comprobante = comprobante32;
                                        }
                                        List<CLS_BookDataset> nominaDatasets = new List<CLS_BookDataset>();
                                        string versionNomina = "";
                                        DataSet dataSet = new DataSet();
                                        // DataSet.ReadXml infers a table per repeated element, so
                                        // the payroll complement shows up as a table named
                                        // "Nomina" when the file has one. Without that table, a
                                        // Version column or any rows, no payroll datasets are
                                        // built.
                                        dataSet.ReadXml(item);
                                        if (dataSet != null && dataSet.Tables.Contains("Nomina") && dataSet.Tables["Nomina"].Rows.Count > 0 && dataSet.Tables["Nomina"].Columns.Contains("Version"))
                                        {
                                            // Only "1.2" selects the 1.2 reader. Any other version
                                            // text, including an empty one, goes to the 1.1
                                            // reader.
                                            if (dataSet.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                            {
                                                versionNomina = "1.2";
                                                nominaDatasets = reciboSatBAL.GetNomina12BookDataSet_List(item, comprobante, maestraInfo.uuid);
                                            }
                                            else
                                            {
                                                versionNomina = "1.1";
                                                nominaDatasets = reciboSatBAL.GetNominaBookDataSet_List(item, comprobante, maestraInfo.uuid);
                                            }
                                        }
                                        // Each dataset returned gets its own recibo rows. Every
                                        // dataset after the first also gets its own master and
                                        // comprobante rows.
                                        if (nominaDatasets.Count > 0)
                                        {
                                            int indiceNomina = 0;
                                            foreach (CLS_BookDataset nominaDataset in nominaDatasets)
                                            {
                                                // For later datasets, the UUID without hyphens
                                                // inside the payroll key gets the index appended.
                                                // Example: uuid "AB-12" (stripped to "AB12") with
                                                // key "N-AB12" and index 1 gives "N-AB121". The
                                                // first dataset keeps its key as read.
                                                string claveNomina = (nominaDataset.HeaderTable.Rows[0]["ClaveNominaSAT"] != DBNull.Value) ? nominaDataset.HeaderTable.Rows[0]["ClaveNominaSAT"].ToString() : string.Empty;
                                                if (indiceNomina > 0)
                                                {
                                                    claveNomina = claveNomina.Replace(maestraInfo.uuid.Replace("-", ""), $"{maestraInfo.uuid.Replace("-", "")}{indiceNomina}");
                                                }
                                                // The date is reformatted with a non-padded hour, so
                                                // 7:30 is written as "7:30:00". A missing value
                                                // gives an empty string.
                                                string fechaPago = (nominaDataset.HeaderTable.Rows[0]["FechaPagoSAT"] != DBNull.Value) ? Convert.ToDateTime(nominaDataset.HeaderTable.Rows[0]["FechaPagoSAT"]).ToString("yyyy-MM-dd H:mm:ss") : string.Empty;
                                                string periodicidadPago = (nominaDataset.HeaderTable.Rows[0]["PeriodicidadPagoSAT"] != DBNull.Value) ? nominaDataset.HeaderTable.Rows[0]["PeriodicidadPagoSAT"].ToString() : string.Empty;
                                                // Missing totals count as 0.0, and the discount is
                                                // what separates subtotal from total: subtotal 1000
                                                // and total 850 give 150. With both missing the
                                                // discount is 0.
                                                double total = (nominaDataset.HeaderTable.Rows[0]["TotalSAT"] != DBNull.Value) ? Convert.ToDouble(nominaDataset.HeaderTable.Rows[0]["TotalSAT"].ToString()) : 0.0;
                                                double subtotal = (nominaDataset.HeaderTable.Rows[0]["SubtotalSAT"] != DBNull.Value) ? Convert.ToDouble(nominaDataset.HeaderTable.Rows[0]["SubtotalSAT"].ToString()) : 0.0;
                                                double descuento = subtotal - total;
                                                foreach (DataRow row in nominaDataset.HeaderTable.Rows)
                                                {
                                                    // Recibo rows are appended to tableSchema12, the
                                                    // schema table fetched for gRecibosSAT. Each row
                                                    // gets the running IdRecibo as NUM_DOC.
                                                    DataRow reciboRow = tableSchema12.NewRow();
                                                    reciboRow["NUM_DOC"] = satProcessDAL.IdRecibo;
                                                    reciboRow["CVE_BLOQ"] = satProcessDAL.Cve_Recibo;
                                                    reciboRow["ComprobanteBookIdSAT"] = satProcessDAL.Cve_Comprobante;
                                                    reciboRow["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                                    reciboRow["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                                                    reciboRow["NUMDOCPADRE"] = 0;
                                                    reciboRow["BLQPADRE"] = 0;
                                                    reciboRow["CONT_ENC"] = 1;
                                                    reciboRow["ClaveNominaSAT"] = claveNomina;
                                                    // The first dataset links to the header row the
                                                    // build just wrote, which is one below the counter;
                                                    // later datasets link to the counter itself.
                                                    // Example: if the build leaves IdComprobante at 5,
                                                    // the first dataset's rows point to 4. The second
                                                    // dataset's rows point to 5, the NUM_DOC its copied
                                                    // rows receive before the counter moves to 6.
                                                    reciboRow["ComprobanteIdSAT"] = satProcessDAL.IdComprobante - ((indiceNomina == 0) ? 1 : 0);
                                                    // Each column is copied only if the payroll header
                                                    // table has it. A missing column leaves DBNull, so
                                                    // the two payroll versions can fill different
                                                    // subsets of fields.
                                                    reciboRow["TipoNominaSAT"] = ((row.Table.Columns.Contains("TipoNominaSAT")) ? row["TipoNominaSAT"] : DBNull.Value);
                                                    reciboRow["EmisorCurpSAT"] = ((row.Table.Columns.Contains("EmisorCurpSAT")) ? row["EmisorCurpSAT"] : DBNull.Value);
                                                    reciboRow["SindicalizadoSAT"] = ((row.Table.Columns.Contains("SindicalizadoSAT")) ? row["SindicalizadoSAT"] : DBNull.Value);
                                                    reciboRow["ClaveEntFedSAT"] = ((row.Table.Columns.Contains("ClaveEntFedSAT")) ? row["ClaveEntFedSAT"] : DBNull.Value);
                                                    reciboRow["SubRFCLaboraSAT"] = ((row.Table.Columns.Contains("SubRFCLaboraSAT")) ? row["SubRFCLaboraSAT"] : DBNull.Value);
                                                    reciboRow["TipoOtroPagoSAT"] = ((row.Table.Columns.Contains("TipoOtroPagoSAT")) ? row["TipoOtroPagoSAT"] : DBNull.Value);
                                                    reciboRow["OtroPagoClaveSAT"] = ((row.Table.Columns.Contains("OtroPagoClaveSAT")) ? row["OtroPagoClaveSAT"] : DBNull.Value);
                                                    reciboRow["VersionSAT"] = ((row.Table.Columns.Contains("VersionSAT")) ? row["VersionSAT"] : DBNull.Value);
                                                    reciboRow["Series_FoliosSAT"] = ((row.Table.Columns.Contains("Series_FoliosSAT")) ? row["Series_FoliosSAT"] : DBNull.Value);
                                                    reciboRow["ConceptoPagoSAT"] = ((row.Table.Columns.Contains("ConceptoPagoSAT")) ? row["ConceptoPagoSAT"] : DBNull.Value);
                                                    reciboRow["FormaPagoSAT"] = ((row.Table.Columns.Contains("FormaPagoSAT")) ? row["FormaPagoSAT"] : DBNull.Value);
                                                    reciboRow["CondicionesDePagoSAT"] = ((row.Table.Columns.Contains("CondicionesDePagoSAT")) ? row["CondicionesDePagoSAT"] : DBNull.Value);
                                                    reciboRow["MetodoPagoSAT"] = ((row.Table.Columns.Contains("MetodoPagoSAT")) ? row["MetodoPagoSAT"] : DBNull.Value);
                                                    reciboRow["ErrorMessageSAT"] = ((row.Table.Columns.Contains("ErrorMessageSAT")) ? row["ErrorMessageSAT"] : DBNull.Value);
                                                    reciboRow["NoInteriorSAT"] = ((row.Table.Columns.Contains("NoInteriorSAT")) ? row["NoInteriorSAT"] : DBNull.Value);
                                                    reciboRow["IdOperationSAT"] = ((row.Table.Columns.Contains("IdOperationSAT")) ? row["IdOperationSAT"] : DBNull.Value);
                                                    reciboRow["FolioSAT"] = ((row.Table.Columns.Contains("FolioSAT")) ? row["FolioSAT"] : DBNull.Value);
                                                    reciboRow["TipoRegimenSAT"] = ((row.Table.Columns.Contains("TipoRegimenSAT")) ? row["TipoRegimenSAT"] : DBNull.Value);
                                                    reciboRow["TipoPercepcion_DeduccionSAT"] = ((row.Table.Columns.Contains("TipoPercepcion_DeduccionSAT")) ? row["TipoPercepcion_DeduccionSAT"] : DBNull.Value);
                                                    reciboRow["TipoMovimientoSAT"] = ((row.Table.Columns.Contains("TipoMovimientoSAT")) ? row["TipoMovimientoSAT"] : DBNull.Value);
                                                    reciboRow["TipoJornadaSAT"] = ((row.Table.Columns.Contains("TipoJornadaSAT")) ? row["TipoJornadaSAT"] : DBNull.Value);
                                                    reciboRow["TipoHorasExtraSAT"] = ((row.Table.Columns.Contains("TipoHorasExtraSAT")) ? row["TipoHorasExtraSAT"] : DBNull.Value);
                                                    reciboRow["TipoContratoSAT"] = ((row.Table.Columns.Contains("TipoContratoSAT")) ? row["TipoContratoSAT"] : DBNull.Value);
                                                    reciboRow["SucursalSAT"] = ((row.Table.Columns.Contains("SucursalSAT")) ? row["SucursalSAT"] : DBNull.Value);
                                                    reciboRow["SerieSAT"] = ((row.Table.Columns.Contains("SerieSAT")) ? row["SerieSAT"] : DBNull.Value);
                                                    reciboRow["RiesgoPuestoSAT"] = ((row.Table.Columns.Contains("RiesgoPuestoSAT")) ? row["RiesgoPuestoSAT"] : DBNull.Value);
                                                    reciboRow["RFCSAT"] = ((row.Table.Columns.Contains("RFCSAT")) ? row["RFCSAT"] : DBNull.Value);
                                                    reciboRow["RegistroPatronalSAT"] = ((row.Table.Columns.Contains("RegistroPatronalSAT")) ? row["RegistroPatronalSAT"] : DBNull.Value);
                                                    reciboRow["RfcPatronOrigenSAT"] = ((row.Table.Columns.Contains("RfcPatronOrigenSAT")) ? row["RfcPatronOrigenSAT"] : DBNull.Value);
                                                    reciboRow["ReferenciaSAT"] = ((row.Table.Columns.Contains("ReferenciaSAT")) ? row["ReferenciaSAT"] : DBNull.Value);
                                                    reciboRow["RazonSocialSAT"] = ((row.Table.Columns.Contains("RazonSocialSAT")) ? row["RazonSocialSAT"] : DBNull.Value);
                                                    reciboRow["PuestoSAT"] = ((row.Table.Columns.Contains("PuestoSAT")) ? row["PuestoSAT"] : DBNull.Value);
                                                    reciboRow["PeriodicidadPagoSAT"] = ((row.Table.Columns.Contains("PeriodicidadPagoSAT")) ? row["PeriodicidadPagoSAT"] : DBNull.Value);
                                                    reciboRow["PaisSAT"] = ((row.Table.Columns.Contains("PaisSAT")) ? row["PaisSAT"] : DBNull.Value);
                                                    reciboRow["NumSeguridadSocialSAT"] = ((row.Table.Columns.Contains("NumSeguridadSocialSAT")) ? row["NumSeguridadSocialSAT"] : DBNull.Value);
                                                    reciboRow["NumEmpleadoSAT"] = ((row.Table.Columns.Contains("NumEmpleadoSAT")) ? row["NumEmpleadoSAT"] : DBNull.Value);
                                                    reciboRow["NoExteriorSAT"] = ((row.Table.Columns.Contains("NoExteriorSAT")) ? row["NoExteriorSAT"] : DBNull.Value);
                                                    reciboRow["NoControlSAT"] = ((row.Table.Columns.Contains("NoControlSAT")) ? row["NoControlSAT"] : DBNull.Value);
                                                    reciboRow["MunicipioSAT"] = ((row.Table.Columns.Contains("MunicipioSAT")) ? row["MunicipioSAT"] : DBNull.Value);
                                                    reciboRow["MonedaSAT"] = ((row.Table.Columns.Contains("MonedaSAT")) ? row["MonedaSAT"] : DBNull.Value);
                                                    reciboRow["LocalidadSAT"] = ((row.Table.Columns.Contains("LocalidadSAT")) ? row["LocalidadSAT"] : DBNull.Value);
                                                    reciboRow["EstadoSAT"] = ((row.Table.Columns.Contains("EstadoSAT")) ? row["EstadoSAT"] : DBNull.Value);
                                                    reciboRow["EmailSAT"] = ((row.Table.Columns.Contains("EmailSAT")) ? row["EmailSAT"] : DBNull.Value);
                                                    reciboRow["DepartamentoSAT"] = ((row.Table.Columns.Contains("DepartamentoSAT")) ? row["DepartamentoSAT"] : DBNull.Value);
                                                    reciboRow["CURPSAT"] = ((row.Table.Columns.Contains("CURPSAT")) ? row["CURPSAT"] : DBNull.Value);
                                                    reciboRow["ConceptoSAT"] = ((row.Table.Columns.Contains("ConceptoSAT")) ? row["ConceptoSAT"] : DBNull.Value);
                                                    reciboRow["ColoniaSAT"] = ((row.Table.Columns.Contains("ColoniaSAT")) ? row["ColoniaSAT"] : DBNull.Value);
                                                    reciboRow["CodigoPostalSAT"] = ((row.Table.Columns.Contains("CodigoPostalSAT")) ? row["CodigoPostalSAT"] : DBNull.Value);
                                                    reciboRow["ClaveSAT"] = ((row.Table.Columns.Contains("ClaveSAT")) ? row["ClaveSAT"] : DBNull.Value);
                                                    reciboRow["CLABESAT"] = ((row.Table.Columns.Contains("CLABESAT")) ? row["CLABESAT"] : DBNull.Value);
                                                    reciboRow["CalleSAT"] = ((row.Table.Columns.Contains("CalleSAT")) ? row["CalleSAT"] : DBNull.Value);
                                                    reciboRow["BancoSAT"] = ((row.Table.Columns.Contains("BancoSAT")) ? row["BancoSAT"] : DBNull.Value);
                                                    reciboRow["CuentaBancariaSAT"] = ((row.Table.Columns.Contains("CuentaBancariaSAT")) ? row["CuentaBancariaSAT"] : DBNull.Value);
                                                    reciboRow["AntiguedadSAT"] = ((row.Table.Columns.Contains("AntiguedadSAT")) ? row["AntiguedadSAT"] : DBNull.Value);
                                                    reciboRow["OrigenRecursoSAT"] = ((row.Table.Columns.Contains("OrigenRecursoSAT")) ? row["OrigenRecursoSAT"] : DBNull.Value);
                                                    reciboRow["OtroPagoConceptoSAT"] = ((row.Table.Columns.Contains("OtroPagoConceptoSAT")) ? row["OtroPagoConceptoSAT"] : DBNull.Value);
                                                    reciboRow["FechaPagoSAT"] = ((row.Table.Columns.Contains("FechaPagoSAT")) ? row["FechaPagoSAT"] : DBNull.Value);
                                                    reciboRow["FechaInicioRelLaboralSAT"] = ((row.Table.Columns.Contains("FechaInicioRelLaboralSAT")) ? row["FechaInicioRelLaboralSAT"] : DBNull.Value);
                                                    // A present start date is rewritten from the source
                                                    // row as text in the same non-padded-hour format
                                                    // used for the other dates.
                                                    if (reciboRow["FechaInicioRelLaboralSAT"] != DBNull.Value)
                                                    {
                                                        reciboRow["FechaInicioRelLaboralSAT"] = Convert.ToDateTime(row["FechaInicioRelLaboralSAT"]).ToString("yyyy-MM-dd H:mm:ss");
                                                    }
                                                    reciboRow["FechaInicialPagoSAT"] = ((row.Table.Columns.Contains("FechaInicialPagoSAT")) ? row["FechaInicialPagoSAT"] : DBNull.Value);
                                                    reciboRow["FechaFinalPagoSAT"] = ((row.Table.Columns.Contains("FechaFinalPagoSAT")) ? row["FechaFinalPagoSAT"] : DBNull.Value);
                                                    reciboRow["IsInGuardataSAT"] = ((row.Table.Columns.Contains("IsInGuardataSAT")) ? row["IsInGuardataSAT"] : DBNull.Value);
                                                    reciboRow["IsCanceledSAT"] = ((row.Table.Columns.Contains("IsCanceledSAT")) ? row["IsCanceledSAT"] : DBNull.Value);
                                                    reciboRow["IdBitacoraSAT"] = ((row.Table.Columns.Contains("IdBitacoraSAT")) ? row["IdBitacoraSAT"] : DBNull.Value);
                                                    reciboRow["ProcesadoSAT"] = ((row.Table.Columns.Contains("ProcesadoSAT")) ? row["ProcesadoSAT"] : DBNull.Value);
                                                    reciboRow["TotalSAT"] = ((row.Table.Columns.Contains("TotalSAT")) ? row["TotalSAT"] : DBNull.Value);
                                                    reciboRow["TipoIncapacidadSAT"] = ((row.Table.Columns.Contains("TipoIncapacidadSAT")) ? row["TipoIncapacidadSAT"] : DBNull.Value);
                                                    reciboRow["TipodeCambioSAT"] = ((row.Table.Columns.Contains("TipodeCambioSAT")) ? row["TipodeCambioSAT"] : DBNull.Value);
                                                    reciboRow["SubtotalSAT"] = ((row.Table.Columns.Contains("SubtotalSAT")) ? row["SubtotalSAT"] : DBNull.Value);
                                                    reciboRow["SalarioDiarioIntegradoSAT"] = ((row.Table.Columns.Contains("SalarioDiarioIntegradoSAT")) ? row["SalarioDiarioIntegradoSAT"] : DBNull.Value);
                                                    reciboRow["SalarioBaseCotAporSAT"] = ((row.Table.Columns.Contains("SalarioBaseCotAporSAT")) ? row["SalarioBaseCotAporSAT"] : DBNull.Value);
                                                    reciboRow["NumDiasPagadosSAT"] = ((row.Table.Columns.Contains("NumDiasPagadosSAT")) ? row["NumDiasPagadosSAT"] : DBNull.Value);
                                                    reciboRow["IVAImporteSAT"] = ((row.Table.Columns.Contains("IVAImporteSAT")) ? row["IVAImporteSAT"] : DBNull.Value);
                                                    reciboRow["ImportePagadoHorasExtraSAT"] = ((row.Table.Columns.Contains("ImportePagadoHorasExtraSAT")) ? row["ImportePagadoHorasExtraSAT"] : DBNull.Value);
                                                    reciboRow["ImporteGravadoSAT"] = ((row.Table.Columns.Contains("ImporteGravadoSAT")) ? row["ImporteGravadoSAT"] : DBNull.Value);
                                                    reciboRow["ImporteExentoSAT"] = ((row.Table.Columns.Contains("ImporteExentoSAT")) ? row["ImporteExentoSAT"] : DBNull.Value);
                                                    reciboRow["HorasExtraSAT"] = ((row.Table.Columns.Contains("HorasExtraSAT")) ? row["HorasExtraSAT"] : DBNull.Value);
                                                    reciboRow["DiasIncapacidadSAT"] = ((row.Table.Columns.Contains("DiasIncapacidadSAT")) ? row["DiasIncapacidadSAT"] : DBNull.Value);
                                                    reciboRow["DiasHorasExtraSAT"] = ((row.Table.Columns.Contains("DiasHorasExtraSAT")) ? row["DiasHorasExtraSAT"] : DBNull.Value);
                                                    reciboRow["DescuentoIncapacidadSAT"] = ((row.Table.Columns.Contains("DescuentoIncapacidadSAT")) ? row["DescuentoIncapacidadSAT"] : DBNull.Value);
                                                    reciboRow["MontoRecursoPropioSAT"] = ((row.Table.Columns.Contains("MontoRecursoPropioSAT")) ? row["MontoRecursoPropioSAT"] : DBNull.Value);
                                                    reciboRow["SubPorcentajeTiempoSAT"] = ((row.Table.Columns.Contains("SubPorcentajeTiempoSAT")) ? row["SubPorcentajeTiempoSAT"] : DBNull.Value);
                                                    reciboRow["AccionValorMercadoSAT"] = ((row.Table.Columns.Contains("AccionValorMercadoSAT")) ? row["AccionValorMercadoSAT"] : DBNull.Value);
                                                    reciboRow["AccionPrecioAlOtorgarseSAT"] = ((row.Table.Columns.Contains("AccionPrecioAlOtorgarseSAT")) ? row["AccionPrecioAlOtorgarseSAT"] : DBNull.Value);
                                                    reciboRow["JubTotalPagadoSAT"] = ((row.Table.Columns.Contains("JubTotalPagadoSAT")) ? row["JubTotalPagadoSAT"] : DBNull.Value);
                                                    reciboRow["JubTotalParcialidadSAT"] = ((row.Table.Columns.Contains("JubTotalParcialidadSAT")) ? row["JubTotalParcialidadSAT"] : DBNull.Value);
                                                    reciboRow["JubMontoDiarioSAT"] = ((row.Table.Columns.Contains("JubMontoDiarioSAT")) ? row["JubMontoDiarioSAT"] : DBNull.Value);
                                                    reciboRow["JubIngresoAcumulableSAT"] = ((row.Table.Columns.Contains("JubIngresoAcumulableSAT")) ? row["JubIngresoAcumulableSAT"] : DBNull.Value);
                                                    reciboRow["JubIngresoNoAcumulableSAT"] = ((row.Table.Columns.Contains("JubIngresoNoAcumulableSAT")) ? row["JubIngresoNoAcumulableSAT"] : DBNull.Value);
                                                    reciboRow["SepTotalPagadoSAT"] = ((row.Table.Columns.Contains("SepTotalPagadoSAT")) ? row["SepTotalPagadoSAT"] : DBNull.Value);
                                                    reciboRow["SepNumAniosServicioSAT"] = ((row.Table.Columns.Contains("SepNumAniosServicioSAT")) ? row["SepNumAniosServicioSAT"] : DBNull.Value);
                                                    reciboRow["SepUltimoSueldoMensOrdSAT"] = ((row.Table.Columns.Contains("SepUltimoSueldoMensOrdSAT")) ? row["SepUltimoSueldoMensOrdSAT"] : DBNull.Value);
                                                    reciboRow["SepIngresoAcumulableSAT"] = ((row.Table.Columns.Contains("SepIngresoAcumulableSAT")) ? row["SepIngresoAcumulableSAT"] : DBNull.Value);
                                                    reciboRow["SepIngresoNoAcumulableSAT"] = ((row.Table.Columns.Contains("SepIngresoNoAcumulableSAT")) ? row["SepIngresoNoAcumulableSAT"] : DBNull.Value);
                                                    reciboRow["OtroPagoImporteSAT"] = ((row.Table.Columns.Contains("OtroPagoImporteSAT")) ? row["OtroPagoImporteSAT"] : DBNull.Value);
                                                    reciboRow["OtroPagoSubsidioCausadoSAT"] = ((row.Table.Columns.Contains("OtroPagoSubsidioCausadoSAT")) ? row["OtroPagoSubsidioCausadoSAT"] : DBNull.Value);
                                                    reciboRow["CompensacionSaldoAFavorSAT"] = ((row.Table.Columns.Contains("CompensacionSaldoAFavorSAT")) ? row["CompensacionSaldoAFavorSAT"] : DBNull.Value);
                                                    reciboRow["CompensacionAnioSAT"] = ((row.Table.Columns.Contains("CompensacionAnioSAT")) ? row["CompensacionAnioSAT"] : DBNull.Value);
                                                    reciboRow["CompensacionRemanenteSalFavSAT"] = ((row.Table.Columns.Contains("CompensacionRemanenteSalFavSAT")) ? row["CompensacionRemanenteSalFavSAT"] : DBNull.Value);
                                                    reciboRow["DeduccionImporteSAT"] = ((row.Table.Columns.Contains("DeduccionImporteSAT")) ? row["DeduccionImporteSAT"] : DBNull.Value);
                                                    reciboRow["ImporteMonetarioSAT"] = ((row.Table.Columns.Contains("ImporteMonetarioSAT")) ? row["ImporteMonetarioSAT"] : DBNull.Value);
                                                    tableSchema12.Rows.Add(reciboRow);
                                                    // The counter advances once per header row, so
                                                    // NUM_DOC values in tableSchema12 run 0, 1, 2…
                                                    // within a pass.
                                                    satProcessDAL.IdRecibo++;
                                                }
                                                // For every dataset after the first, a new master
                                                // row and a new comprobante header are appended, and
                                                // the previous comprobante's detail rows are
                                                // duplicated. Each payroll then has its own rows to
                                                // hold its totals.
                                                if (indiceNomina > 0)
                                                {
                                                    // AddGenericRow receives the gMaestraSat table and
                                                    // IdMaestra - 1, the id of the current last master
                                                    // row, and its result is appended. The counter then
                                                    // moves on, so Rows[IdMaestra - 1] below addresses
                                                    // the new row.
                                                    satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows.Add(AddGenericRow(satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent, satProcessDAL.IdMaestra - 1));
                                                    satProcessDAL.IdMaestra++;
                                                    satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows.Add(AddGenericRow(satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent, satProcessDAL.IdComprobante - 1));
                                                    // Select returns an array of the matching rows, so
                                                    // adding copies inside the loop does not change what
                                                    // is iterated. For the third dataset and later, the
                                                    // source is the previous dataset's copies.
                                                    foreach (DataRow detalleOriginal in satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Select($"NUM_DOC={satProcessDAL.IdComprobante - 1}"))
                                                    {
                                                        // Every column is copied, and NUM_DOC is then
                                                        // overwritten with the new header's id,
                                                        // IdComprobante before the increment below.
                                                        DataRow detalleRow = satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.NewRow();
                                                        foreach (DataColumn column in satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Columns)
                                                        {
                                                            detalleRow[column.ColumnName] = detalleOriginal[column.ColumnName];
                                                        }
                                                        satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Rows.Add(detalleRow);
                                                        satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Rows[satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].BeginEdit();
                                                        satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Rows[satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1]["NUM_DOC"] = satProcessDAL.IdComprobante;
                                                        satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Rows[satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].EndEdit();
                                                    }
                                                    // After the increment, Rows[IdComprobante - 1] is
                                                    // the header appended at 519, because row position
                                                    // equals id. It is linked to the new master row and
                                                    // given the suffixed UUID.
                                                    satProcessDAL.IdComprobante++;
                                                    satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[satProcessDAL.IdComprobante - 1].BeginEdit();
                                                    satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[satProcessDAL.IdComprobante - 1]["IdgMaestraSAT"] = satProcessDAL.IdMaestra - 1;
                                                    // The suffix keeps the UUID's hyphens and uses the
                                                    // dataset index, e.g. "ABC" with index 2 gives
                                                    // "ABC-2". The payroll key uses the stripped UUID
                                                    // with no dash before the index.
                                                    satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[satProcessDAL.IdComprobante - 1]["UUIDSAT"] = $"{maestraInfo.uuid}-{indiceNomina}";
                                                    satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[satProcessDAL.IdComprobante - 1].EndEdit();
                                                }
                                                // These edits go to the current master row: the one
                                                // written by the build for the first dataset, or the
                                                // copy just appended for later ones. Each payroll's
                                                // master row therefore ends up with its own key,
                                                // dates and totals.
                                                satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[satProcessDAL.IdMaestra - 1].BeginEdit();
                                                satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[satProcessDAL.IdMaestra - 1]["ClaveNominaSAT"] = claveNomina;
                                                // The payroll type is taken from the first concept's
                                                // description, not from the payroll dataset.
                                                satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[satProcessDAL.IdMaestra - 1]["TipoNominaSAT"] = comprobante.Conceptos[0].descripcion;
                                                satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[satProcessDAL.IdMaestra - 1]["FechaPagoSAT"] = fechaPago;
                                                satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[satProcessDAL.IdMaestra - 1]["PeriodicidadPagoSAT"] = periodicidadPago;
                                                if (indiceNomina > 0)
                                                {
                                                    // Only the copied master rows get a suffixed UUID.
                                                    // The first keeps the UUID written by the build.
                                                    satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[satProcessDAL.IdMaestra - 1]["UUIDSAT"] = $"{maestraInfo.uuid}-{indiceNomina}";
                                                }
                                                satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[satProcessDAL.IdMaestra - 1]["TotalSAT"] = total;
                                                satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[satProcessDAL.IdMaestra - 1]["SubtotalSAT"] = subtotal;
                                                satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[satProcessDAL.IdMaestra - 1]["DescuentoSAT"] = descuento;
                                                satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[satProcessDAL.IdMaestra - 1].EndEdit();
                                                // The same total, subtotal and discount are written
                                                // to the current comprobante header, which is the
                                                // copy for later datasets.
                                                satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[satProcessDAL.IdComprobante - 1].BeginEdit();
                                                satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[satProcessDAL.IdComprobante - 1]["TotalSAT"] = total;
                                                satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[satProcessDAL.IdComprobante - 1]["SubtotalSAT"] = subtotal;
                                                satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[satProcessDAL.IdComprobante - 1]["DescuentoSAT"] = descuento;
                                                satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[satProcessDAL.IdComprobante - 1].EndEdit();
                                                // The index drives the key suffix, the UUID suffix
                                                // and the link rule for recibo rows in the next
                                                // dataset.
                                                indiceNomina++;
                                            }
                                        }
                                    }
                                    // A file reaches this point only if it parsed and built
                                    // without throwing. At least one such entry is what allows
                                    // InsertBooksSAT to run after the file loop.
                                    uuidsImportados.Add(UUIDActivo);
                                    CLS_AdditionalComponentsBAL additionalComponentsBAL = new CLS_AdditionalComponentsBAL();
                                    try
                                    {
                                        // Exceptions from filling the client, supplier, worker and
                                        // product datasets are discarded, so the file still counts
                                        // as imported when this step fails.
                                        additionalComponentsBAL.FillAdditionalBooks(maestraInfo.Origen, item, ref ClientsDataset, ref SuppliersDataset, ref TrabajadorDataset, ref ProductDataset, ref SupplierProductDataset, ref TrabajadorProductDataset);
                                    }
                                    catch (Exception)
                                    {
                                    }
                                }
                            }
                            // A 4.0 file sets an error message without an exception, so it is not
                            // added to uuidsConError. The finally still moves it to the error
                            // folder, with the file-name UUID placed on maestraInfo.
                            if (versionComprobante == "4.0")
                            {
                                mensajeError = "Version CFDI 4.0";
                                maestraInfo.uuid = UUIDActivo;
                            }
                        }
                        catch (Exception ex)
                        {
                            // The message is cut to 100 characters with "..." and escaped for SQL
                            // before it is stored. The finally compares it to "El comprobante ya
                            // existe" by exact text, so that message must pass through these calls
                            // unchanged for duplicates to be told apart.
                            mensajeError = Funciones.sqlEscape(Funciones.StringLimit(ex.Message, 100, "..."));
                            uuidsConError.Add(UUIDActivo);
                        }
                        finally
                        {
                            // Only files that existed on disk are moved or kept here. A missing
                            // file skips straight to the status update with false.
                            if (archivoDescargado)
                            {
                                // The error folder is built from the raw configured
                                // emitted-invoices folder, without the current-directory prefix or
                                // session level used for FacturasEmitidasDir. A relative setting
                                // therefore resolves against the process's working directory.
                                // CreateDirectory also creates any missing parent folders.
                                string carpetaErrores = $"{ConfGeneralInfo.FolderFacturasEmitidas}\\ERRORES_IMPORTAR\\";
                                if (!Directory.Exists(carpetaErrores))
                                {
                                    Directory.CreateDirectory(carpetaErrores);
                                }
                                string archivoError = Path.Combine(carpetaErrores, $"{UUIDActivo}.xml");
                                // File.Move throws when the target already exists, so an older
                                // copy with the same UUID is deleted first. This happens whatever
                                // the outcome of the current file.
                                if (File.Exists(archivoError))
                                {
                                    File.Delete(archivoError);
                                }
                                // Successful and duplicate files are left in place unless
                                // conservarArchivo is false, in which case they are deleted.
                                if (string.IsNullOrEmpty(mensajeError) || mensajeError == "El comprobante ya existe")
                                {
                                    if (!conservarArchivo && File.Exists(item))
                                    {
                                        File.Delete(item);
                                    }
                                }
                                else if (File.Exists(item))
                                {
                                    // Any other error moves the file into the error folder under
                                    // "<UUID>.xml", using the XML UUID when parsing got that far.
                                    File.Move(item, archivoError);
                                }
                                // For errors other than a duplicate, the error-file path is added
                                // in brackets, e.g. "Version CFDI 4.0
                                // [C:\...\ERRORES_IMPORTAR\ABC.xml]", so the recorded message
                                // shows where the file went.
                                if (!string.IsNullOrEmpty(mensajeError) && mensajeError != "El comprobante ya existe")
                                {
                                    mensajeError = $"{mensajeError} [{archivoError}]";
                                }
                                if (!string.IsNullOrEmpty(mensajeError))
                                {
                                    // A status update is sent only when there is a message. Its
                                    // first argument is true only for a duplicate, and a
                                    // successful file sends no update.
                                    UpdateSATProcessCFDI(mensajeError == "El comprobante ya existe", mensajeError, UUIDActivo);
                                }
                            }
                            else
                            {
                                UpdateSATProcessCFDI(false, mensajeError, UUIDActivo);
                            }
                            // Every file gets a log row, whatever happened to it. If anything
                            // earlier in this finally throws, such as the move, the row is not
                            // written and the exception leaves the file loop for the outer catch.
                            DataRow bitacoraRow = satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gBitacoraSAT").DataContent.NewRow();
                            bitacoraRow["NUM_DOC"] = satProcessDAL.IdBitacora;
                            if (string.IsNullOrEmpty(mensajeError))
                            {
                                // The master link is set only when there is no message, and then
                                // points at the last master row number, IdMaestra - 1.
                                bitacoraRow["IdgMaestraSAT"] = satProcessDAL.IdMaestra - 1;
                            }
                            bitacoraRow["CVE_BLOQ"] = satProcessDAL.Cve_Bitacora;
                            bitacoraRow["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            bitacoraRow["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                            bitacoraRow["NUMDOCPADRE"] = 0;
                            bitacoraRow["BLQPADRE"] = 0;
                            bitacoraRow["CONT_ENC"] = 1;
                            bitacoraRow["FileNameSAT"] = $"{UUIDActivo}.xml";
                            bitacoraRow["FechaImportacionSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            // The stored XML is whatever the file's maestraInfo holds, which for a
                            // 4.0 file is the text from the first read.
                            bitacoraRow["XMLSAT"] = ((maestraInfo != null && !string.IsNullOrEmpty(maestraInfo.XML)) ? maestraInfo.XML : "");
                            bitacoraRow["FullFileNameSAT"] = item;
                            bitacoraRow["OrigenSAT"] = (string.IsNullOrEmpty(maestraInfo.Origen) ? "Desconocido" : maestraInfo.Origen);
                            bitacoraRow["FechaDeEventoSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            bitacoraRow["gUsuarioSAT"] = GLOBAL.gUsuario.Login;
                            bitacoraRow["EventoSAT"] = "Importación";
                            satProcessDAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gBitacoraSAT").DataContent.Rows.Add(bitacoraRow);
                            // IdBitacora gives each log row of the pass its own NUM_DOC, starting
                            // at 0.
                            satProcessDAL.IdBitacora++;
                        }
                    }
                    // The books are written only if at least one file imported; otherwise the
                    // result is empty and the loop does not repeat. Any non-empty text from
                    // InsertBooksSAT is treated as a failed insert.
                    resultadoInsert = (uuidsImportados.Count > 0) ? satProcessDAL.InsertBooksSAT() : string.Empty;
                    try
                    {
                        // Each additional dataset is saved only when its auto-import switch is on
                        // and it has header rows. Failures in these saves are discarded and do not
                        // stop the pass.
                        if (AutoImmportClient && ClientsDataset != null && ClientsDataset.HeaderTable.Rows.Count > 0)
                        {
                            ClientsDataset.Update();
                        }
                        if (AutoImmportSupplier && SuppliersDataset != null && SuppliersDataset.HeaderTable.Rows.Count > 0)
                        {
                            SuppliersDataset.Update();
                        }
                        if (AutoImmportTrabajador && TrabajadorDataset != null && TrabajadorDataset.HeaderTable.Rows.Count > 0)
                        {
                            TrabajadorDataset.Update();
                        }
                        if (AutoImmportProduct && ProductDataset != null && ProductDataset.HeaderTable.Rows.Count > 0)
                        {
                            ProductDataset.Update();
                        }
                        if (AutoImportSupplierProduct && SupplierProductDataset != null && SupplierProductDataset.HeaderTable.Rows.Count > 0)
                        {
                            SupplierProductDataset.Update();
                        }
                        if (AutoImportTrabajadorProduct && TrabajadorProductDataset != null && TrabajadorProductDataset.HeaderTable.Rows.Count > 0)
                        {
                            TrabajadorProductDataset.Update();
                        }
                    }
                    catch
                    {
                    }
                    // The first status row sets TerminoDescargas and TerminoBusqueda. A DBNull in
                    // either column makes Convert.ToBoolean throw, which ends the method through
                    // the outer catch.
                    DataTable statusProcesos = CargarStatusProcesos();
                    if (statusProcesos != null && statusProcesos.Rows.Count > 0)
                    {
                        TerminoDescargas = Convert.ToBoolean(statusProcesos.Rows[0]["DownloadFinished"]);
                        TerminoBusqueda = Convert.ToBoolean(statusProcesos.Rows[0]["SearchFinished"]);
                    }
                    // The 10-second pause follows only the first attempt, so a failed insert is
                    // retried once.
                    if (numIntentos == 0)
                    {
                        System.Threading.Thread.Sleep(10000);
                    }
                    // After the first pass numIntentos is 1, so the loop can repeat; after the
                    // second it is 2, and the loop stops whatever the insert returned.
                    numIntentos++;
                }
                while (resultadoInsert != "" && numIntentos == 1);
            }
            catch (Exception ex2)
            {
                // Any exception that escapes the loop is stored in the ErrorMssg field with the
                // "ImportXMLSAT_Overwrite:" prefix.
                ErrorMssg = $"ImportXMLSAT_Overwrite:{ex2.Message}";
            }
            finally
            {
                // A non-empty ErrorMssg is recorded against session 10, including text the field
                // already held before this method ran.
                if (!string.IsNullOrEmpty(ErrorMssg))
                {
                    CLS_SATProcess_DAL.AddMssgToProcess(SesionId, ErrorMssg);
                }
                // The session status is updated with the fixed Invoice type and an empty string,
                // whether or not the import failed.
                UpdateImportSATProcess(SesionId, (int)cfdiType, string.Empty);
                // The completion box appears only when ErrorMssg is exactly the empty string; a
                // null ErrorMssg shows nothing.
                if (ErrorMssg == "")
                {
                    MessageBox.Show("TEST finalizado");
                }
            }
        }
    }
}
