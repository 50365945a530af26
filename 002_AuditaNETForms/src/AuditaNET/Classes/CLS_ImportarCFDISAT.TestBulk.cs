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
            // The process type is fixed to Invoice and is only passed to UpdateImportSATProcess at
            // 691.
            CLS_SATProcess.CFDIType cfdiType = CLS_SATProcess.CFDIType.Invoice;
            string file_ = string.Empty;
            file_ = XMLFile_;
            string result = ShowFormTest("Bulk");
            // An empty result, such as a cancelled form, returns before any status is updated.
            if (string.IsNullOrEmpty(result))
            {
                return;
            }
            // The form result must hold at least four '|'-separated fields: file, folder and two
            // booleans. A shorter result, or a non-boolean in field 2 or 3, throws before the try.
            // That error then reaches neither ErrorMssg nor the final status update.
            file_ = result.Split('|')[0].ToString();
            string path = result.Split('|')[1].ToString();
            string logFile = string.IsNullOrEmpty(path) ? string.Empty : Path.Combine(path, $"Log{DateTime.Now.ToString("yyyyMMddHmmss")}.txt");
            Convert.ToBoolean(result.Split('|')[2]);
            Convert.ToBoolean(result.Split('|')[3]);
            try
            {
                // The session id is fixed at 10 and used in the folder paths and in the final
                // status and message calls.
                SesionId = 10;
                ConnectionString = GLOBAL.CONFIG.SystemConnectionString;
                CLS_SATProcess_DAL cLS_SATProcess_DAL = new CLS_SATProcess_DAL();
                CLS_BitacoraInfo cLS_BitacoraInfo = new CLS_BitacoraInfo();
                CLS_gMaestraInfo cLS_gMaestraInfo = new CLS_gMaestraInfo();
                CLS_gMaestraSAT_BAL cLS_gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                CLS_gMaestraSAT_DAL cLS_gMaestraSAT_DAL = new CLS_gMaestraSAT_DAL();
                CLS_CompaniaBAL cLS_CompaniaBAL = new CLS_CompaniaBAL();
                CLS_CompaniaInfo facturakInfo = cLS_CompaniaBAL.GetCompaniaInfo();
                CLS_AddendaNumOrden_Info cLS_AddendaNumOrden_Info = new CLS_AddendaNumOrden_Info();
                CLS_ValesDeDespensa_Info cLS_ValesDeDespensa_Info = new CLS_ValesDeDespensa_Info();
                CLS_EstadoDeCuentaCombustibleInfo cLS_EstadoDeCuentaCombustibleInfo = new CLS_EstadoDeCuentaCombustibleInfo();
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                // A folder left at its default relative name is rooted at
                // Environment.CurrentDirectory; any other value is used as given. The session id
                // is appended, e.g. "C:\App\Importacion xml\FacturasEmitidas\10\".
                FacturasEmitidasDir = ((ConfGeneralInfo.FolderFacturasEmitidas == "Importacion xml\\FacturasEmitidas") ? (Environment.CurrentDirectory + "\\" + ConfGeneralInfo.FolderFacturasEmitidas + "\\" + SesionId + "\\") : (ConfGeneralInfo.FolderFacturasEmitidas + "\\" + SesionId + "\\"));
                FacturasRecibidasDir = ((ConfGeneralInfo.FolderFacturasRecibidas == "Importacion xml\\FacturasRecibidas") ? (Environment.CurrentDirectory + "\\" + ConfGeneralInfo.FolderFacturasRecibidas + "\\" + SesionId + "\\") : (ConfGeneralInfo.FolderFacturasRecibidas + "\\" + SesionId + "\\"));
                RetencionesEmitidasDir = ((ConfGeneralInfo.FolderRetencionesEmitidas == "Importacion xml\\RetencionesEmitidas") ? (Environment.CurrentDirectory + "\\" + ConfGeneralInfo.FolderRetencionesEmitidas + "\\" + SesionId + "\\") : (ConfGeneralInfo.FolderRetencionesEmitidas + "\\" + SesionId));
                RetencionesRecibidasDir = ((ConfGeneralInfo.FolderRetencionesRecibidas == "Importacion xml\\RetencionesRecibidas") ? (Environment.CurrentDirectory + "\\" + ConfGeneralInfo.FolderRetencionesRecibidas + "\\" + SesionId + "\\") : (ConfGeneralInfo.FolderRetencionesRecibidas + "\\" + SesionId + "\\"));
                DirectoryInfo directoryInfo = new DirectoryInfo(FacturasEmitidasDir);
                DirectoryInfo directoryInfo2 = new DirectoryInfo(FacturasRecibidasDir);
                // The schemas are read once and reused on every attempt. The "2" variants are
                // registered as the gComprobanteSATDET and ValesDeDespensaSATDET books.
                DataTable tableSchema = cLS_gMaestraSAT_BAL.GetTableSchema("gMaestraSat", "1");
                DataTable tableSchema2 = cLS_gMaestraSAT_BAL.GetTableSchema("gComprobanteSATENC", "1");
                DataTable tableSchema3 = cLS_gMaestraSAT_BAL.GetTableSchema("gComprobanteSATENC", "2");
                DataTable tableSchema4 = cLS_gMaestraSAT_BAL.GetTableSchema("Aud_ImpuestosTraslados", "1");
                DataTable tableSchema5 = cLS_gMaestraSAT_BAL.GetTableSchema("Aud_ImpuestosRetenciones", "1");
                DataTable tableSchema6 = cLS_gMaestraSAT_BAL.GetTableSchema("ComplementosPagosPagoSAT", "1");
                DataTable tableSchema7 = cLS_gMaestraSAT_BAL.GetTableSchema("ComplementosPagosDoctoRelacionadoSAT", "1");
                DataTable tableSchema8 = cLS_gMaestraSAT_BAL.GetTableSchema("ComplementosPagosImpuestosSAT", "1");
                DataTable tableSchema9 = cLS_gMaestraSAT_BAL.GetTableSchema("ComplementosPagosTrasladoSAT", "1");
                DataTable tableSchema10 = cLS_gMaestraSAT_BAL.GetTableSchema("ComplementosPagosRetencionSAT", "1");
                DataTable tableSchema11 = cLS_gMaestraSAT_BAL.GetTableSchema("gBitacoraSAT", "1");
                DataTable tableSchema12 = cLS_gMaestraSAT_BAL.GetTableSchema("gRecibosSAT", "1");
                DataTable tableSchema13 = cLS_gMaestraSAT_BAL.GetTableSchema("ComercioExteriorSAT", "1");
                DataTable tableSchema14 = cLS_gMaestraSAT_BAL.GetTableSchema("ComercioExteriorMercanciaSAT", "1");
                DataTable tableSchema15 = cLS_gMaestraSAT_BAL.GetTableSchema("MercanciaDescripcionEspecificaSAT", "1");
                DataTable tableSchema16 = cLS_gMaestraSAT_BAL.GetTableSchema("AddendaNumOrdenSAT", "1");
                DataTable tableSchema17 = cLS_gMaestraSAT_BAL.GetTableSchema("ValesDeDespensaSAT", "1");
                DataTable tableSchema18 = cLS_gMaestraSAT_BAL.GetTableSchema("ValesDeDespensaSAT", "2");
                DataTable tableSchema19 = cLS_gMaestraSAT_BAL.GetTableSchema("Aud_ImpuestoProducto", "1");
                DataTable tableSchema20 = cLS_gMaestraSAT_BAL.GetTableSchema("EstadoDeCuentaCombustibleSAT", "1");
                // Each book lookup gives the DAL the id and table name it needs for building and
                // inserting rows. This must happen before the first BuildDataSATBooks call.
                CLS_Book cLS_Book = new CLS_Book();
                CLS_BookInfo cLS_BookInfo = new CLS_BookInfo();
                cLS_BookInfo = cLS_Book.GetBook("AddendaNumOrdenSAT");
                cLS_SATProcess_DAL.Cve_numOrden = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.numOrdenTableName = cLS_BookInfo.HeaderTableName;
                cLS_BookInfo = cLS_Book.GetBook("gMaestraSat");
                cLS_SATProcess_DAL.Cve_Maestra = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.MaestraTableName = cLS_BookInfo.HeaderTableName;
                cLS_BookInfo = cLS_Book.GetBook("gComprobanteSATENC");
                cLS_SATProcess_DAL.Cve_Comprobante = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.ComprobanteTableName = cLS_BookInfo.HeaderTableName;
                cLS_SATProcess_DAL.ComprobanteDETTableName = cLS_BookInfo.DetailTableName;
                cLS_BookInfo = cLS_Book.GetBook("Aud_ImpuestosTraslados");
                cLS_SATProcess_DAL.Cve_ImpuestoTras = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.ImpuestoTrasTableName = cLS_BookInfo.HeaderTableName;
                cLS_BookInfo = cLS_Book.GetBook("Aud_ImpuestosRetenciones");
                cLS_SATProcess_DAL.Cve_ImpuestoRet = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.ImpuestoRetTableName = cLS_BookInfo.HeaderTableName;
                cLS_BookInfo = cLS_Book.GetBook("ComplementosPagosPagoSAT");
                cLS_SATProcess_DAL.Cve_Pago = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.PagoTableName = cLS_BookInfo.HeaderTableName;
                cLS_BookInfo = cLS_Book.GetBook("ComplementosPagosDoctoRelacionadoSAT");
                cLS_SATProcess_DAL.Cve_PagoDocto = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.PagoDoctoTableName = cLS_BookInfo.HeaderTableName;
                cLS_BookInfo = cLS_Book.GetBook("ComplementosPagosImpuestosSAT");
                cLS_SATProcess_DAL.Cve_PagoImpuesto = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.PagoImpuestoTableName = cLS_BookInfo.HeaderTableName;
                cLS_BookInfo = cLS_Book.GetBook("ComplementosPagosTrasladoSAT");
                cLS_SATProcess_DAL.Cve_PagoTras = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.PagoTrasTableName = cLS_BookInfo.HeaderTableName;
                cLS_BookInfo = cLS_Book.GetBook("ComplementosPagosRetencionSAT");
                cLS_SATProcess_DAL.Cve_PagoRet = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.PagoRetTableName = cLS_BookInfo.HeaderTableName;
                cLS_BookInfo = cLS_Book.GetBook("gRecibosSAT");
                cLS_SATProcess_DAL.Cve_Recibo = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.ReciboTableName = cLS_BookInfo.HeaderTableName;
                cLS_BookInfo = cLS_Book.GetBook("gBitacoraSAT");
                cLS_SATProcess_DAL.Cve_Bitacora = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.BitacoraTableName = cLS_BookInfo.HeaderTableName;
                cLS_BookInfo = cLS_Book.GetBook("ComercioExteriorSAT");
                cLS_SATProcess_DAL.Cve_ComercioExteriorSAT = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.ComercioExteriorSATTableName = cLS_BookInfo.HeaderTableName;
                cLS_BookInfo = cLS_Book.GetBook("ComercioExteriorMercanciaSAT");
                cLS_SATProcess_DAL.Cve_ComercioExteriorMercanciaSAT = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.ComercioExteriorMercanciaSATTableName = cLS_BookInfo.HeaderTableName;
                cLS_BookInfo = cLS_Book.GetBook("MercanciaDescripcionEspecificaSAT");
                cLS_SATProcess_DAL.Cve_MercanciaDescripcionEspecificaSAT = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.MercanciaDescripcionEspecificaSATTableName = cLS_BookInfo.HeaderTableName;
                cLS_BookInfo = cLS_Book.GetBook("Aud_ImpuestoProducto");
                cLS_SATProcess_DAL.Cve_ImpuestoProducto = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.ImpuestoProductoTableName = cLS_BookInfo.HeaderTableName;
                cLS_BookInfo = cLS_Book.GetBook("AddendaNumOrdenSAT");
                cLS_SATProcess_DAL.Cve_numOrden = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.numOrdenTableName = cLS_BookInfo.HeaderTableName;
                cLS_BookInfo = cLS_Book.GetBook("ValesDeDespensaSAT");
                cLS_SATProcess_DAL.Cve_ValesDeDespensa = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.ValesDeDespensaTableName = cLS_BookInfo.HeaderTableName;
                // The vales header and detail share the same book id; only the table names differ.
                cLS_SATProcess_DAL.Cve_ValesDeDespensaDET = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.ValesDeDespensaTableNameDET = cLS_BookInfo.DetailTableName;
                cLS_BookInfo = cLS_Book.GetBook("EstadoDeCuentaCombustibleSAT");
                cLS_SATProcess_DAL.Cve_EstadoDeCuentaCombustible = cLS_BookInfo.Id;
                cLS_SATProcess_DAL.EstadoDeCuentaCombustibleTableName = cLS_BookInfo.HeaderTableName;
                CargarStatusProcesos();
                // Because this is always true, imported and duplicate files are never deleted at
                // 593.
                bool conservarArchivo = true;
                InicializarBooksAdicionales(cLS_gMaestraSAT_BAL);
                List<string> uuidsImportados = new List<string>();
                List<string> uuidsConError = new List<string>();
                int numIntentos = 0;
                string resultadoInsert;
                do
                {
                    // The books and every Id counter are rebuilt on each attempt, so a retry
                    // re-reads the file and starts again from empty books and NUM_DOC 0.
                    cLS_SATProcess_DAL.BooksList = new List<CLS_SATProcess_DAL.SATBooks>();
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema, "gMaestraSat"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema2, "gComprobanteSATENC"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema3, "gComprobanteSATDET"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema4, "Aud_ImpuestosTraslados"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema5, "Aud_ImpuestosRetenciones"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema6, "ComplementosPagosPago"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema7, "ComplementosPagosDoctoRelacionado"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema8, "ComplementosPagosImpuestos"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema9, "ComplementosPagosTraslado"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema10, "ComplementosPagosRetencion"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema12, "gRecibosSAT"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema11, "gBitacoraSAT"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema13, "ComercioExteriorSAT"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema14, "ComercioExteriorMercanciaSAT"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema15, "MercanciaDescripcionEspecificaSAT"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema19, "Aud_ImpuestoProducto"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema16, "AddendaNumOrdenSAT"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema17, "ValesDeDespensaSAT"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema18, "ValesDeDespensaSATDET"));
                    cLS_SATProcess_DAL.BooksList.Add(AddDTToProcess(tableSchema20, "EstadoDeCuentaCombustibleSAT"));
                    cLS_SATProcess_DAL.IdMaestra = 0;
                    cLS_SATProcess_DAL.IdComprobante = 0;
                    cLS_SATProcess_DAL.IdImpuestoTras = 0;
                    cLS_SATProcess_DAL.IdImpuestoRet = 0;
                    cLS_SATProcess_DAL.IdPago = 0;
                    cLS_SATProcess_DAL.IdPagoDocto = 0;
                    cLS_SATProcess_DAL.IdPagoImpuesto = 0;
                    cLS_SATProcess_DAL.IdPagoRet = 0;
                    cLS_SATProcess_DAL.IdPagoTras = 0;
                    cLS_SATProcess_DAL.IdRecibo = 0;
                    cLS_SATProcess_DAL.IdBitacora = 0;
                    cLS_SATProcess_DAL.IdComercioExteriorSAT = 0;
                    cLS_SATProcess_DAL.IdComercioExteriorMercanciaSAT = 0;
                    cLS_SATProcess_DAL.IdMercanciaDescripcionEspecificaSAT = 0;
                    cLS_SATProcess_DAL.IdImpuestoProducto = 0;
                    cLS_SATProcess_DAL.IdnumOrden = 0;
                    cLS_SATProcess_DAL.IdValesDeDespensa = 0;
                    cLS_SATProcess_DAL.IdValesDeDespensaDET = 0;
                    cLS_SATProcess_DAL.IdEstadoDeCuentaCombustible = 0;
                    // Both lists are reset per attempt, so after the loop they reflect only the
                    // last attempt.
                    uuidsImportados = new List<string>();
                    uuidsConError = new List<string>();
                    // Only the selected file is processed, so this loop runs once per attempt.
                    List<string> archivos = new List<string> { file_ };
                    // The configuration is re-read per attempt, so the fuel-statement switch and
                    // error folder follow the current settings.
                    ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                    foreach (string item in archivos)
                    {
                        // This runs on every attempt, so retries count the same file again.
                        ContFilesProcessed++;
                        string mensajeError = string.Empty;
                        bool archivoDescargado = true;
                        try
                        {
                            CLS_IoXML_BAL cLS_IoXML_BAL = new CLS_IoXML_BAL();
                            cLS_IoXML_BAL.FacturakInfo = facturakInfo;
                            cLS_gMaestraInfo = new CLS_gMaestraInfo();
                            // The XML is read once to detect the version; the 3.x path reads it
                            // again at 234 after validation.
                            cLS_gMaestraInfo.XML = cLS_IoXML_BAL.ReadTextFile(item, null);
                            string versionComprobante = cLS_gMaestraSAT_BAL.GetVersionComprobante(cLS_gMaestraInfo.XML);
                            // The provisional UUID is the file name between the last '\' and the
                            // last '.', e.g. "C:\in\AB-12.xml" gives "AB-12". A name with no '.'
                            // makes the length negative and Substring throws. In that case
                            // UUIDActivo keeps its earlier value, which is then used for the log
                            // and the error copy.
                            UUIDActivo = item.Substring(item.LastIndexOf("\\") + 1, item.LastIndexOf(".") - item.LastIndexOf("\\") - 1);
                            // CFDI 4.0 files are not imported. They get the message set at 566, so
                            // they end up in the error folder and are reported like any other
                            // error.
                            if (versionComprobante != "4.0")
                            {
                                if (!File.Exists(item))
                                {
                                    archivoDescargado = false;
                                    // Clearing archivoDescargado makes finally skip the
                                    // error-folder move and report the file as not imported.
                                    throw new Exception("Por error del SAT, el archivo no se descargó.");
                                }
                                if (cLS_SATProcess_DAL.ExistgMaestra(UUIDActivo))
                                {
                                    // The literal "El comprobante ya existe" is compared at 589,
                                    // 600 and 606. Those checks depend on StringLimit and
                                    // sqlEscape leaving this short message unchanged.
                                    throw new Exception("El comprobante ya existe");
                                }
                                cLS_BitacoraInfo = new CLS_BitacoraInfo();
                                CLS_IoXML_BAL cLS_IoXML_BAL2 = new CLS_IoXML_BAL();
                                cLS_IoXML_BAL2.FacturakInfo = facturakInfo;
                                // When IsValid is false, nothing is built and no exception is
                                // raised. mensajeError stays empty, so the file is treated as a
                                // success in finally but adds no UUID.
                                if (cLS_IoXML_BAL2.IsValid(item))
                                {
                                    cLS_gMaestraInfo = new CLS_gMaestraInfo();
                                    cLS_gMaestraInfo.XML = cLS_IoXML_BAL2.ReadTextFile(item, null);
                                    // A base comprobante object is built first, and the
                                    // version-specific call below fills it in.
                                    CLS_gComprobanteInfo cLS_gComprobanteInfo = CLS_IoXML_BAL.CreategComprobanteObject(null, cLS_gMaestraInfo, 0);
                                    Cfdi33.Comprobante comprobante33 = new Cfdi33.Comprobante();
                                    LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante comprobante32 = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();
                                    string versionComprobante2 = cLS_gMaestraSAT_BAL.GetVersionComprobante(cLS_gMaestraInfo.XML);
                                    // Any version other than "3.3" reaching this branch is read as
                                    // 3.2; "4.0" never gets here.
                                    if (versionComprobante2 == "3.3")
                                    {
                                        comprobante33 = Cfdi33.Comprobante.LoadFromFile(item);
                                        cLS_gMaestraInfo = cLS_IoXML_BAL2.GetXMLInfo3_3(cLS_gMaestraInfo, comprobante33, cLS_BitacoraInfo);
                                        cLS_IoXML_BAL2.SetRetencionesLocales33(comprobante33);
                                        cLS_gComprobanteInfo = cLS_IoXML_BAL2.CreategComprobanteObject3_3(cLS_gComprobanteInfo, comprobante33, item);
                                        // From here on, the UUID read from the XML replaces the
                                        // one taken from the file name. This is the value the
                                        // error copy, the log row and the status update use.
                                        UUIDActivo = cLS_gMaestraInfo.uuid;
                                        cLS_AddendaNumOrden_Info = GetAddendanumOrden(cLS_gMaestraInfo, cLS_AddendaNumOrden_Info);
                                        cLS_ValesDeDespensa_Info = GetComplementoValesDeDespensa(cLS_gMaestraInfo);
                                        // The fuel statement is read only when enabled in the
                                        // configuration. A null result is signalled to the DAL
                                        // through IsNullEstadoDeCuentaCombustible.
                                        if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                        {
                                            cLS_EstadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(cLS_gMaestraInfo);
                                            if (cLS_EstadoDeCuentaCombustibleInfo == null)
                                            {
                                                cLS_SATProcess_DAL.IsNullEstadoDeCuentaCombustible = true;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        comprobante32 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(item);
                                        cLS_gMaestraInfo = cLS_IoXML_BAL2.GetXMLInfo(cLS_gMaestraInfo, comprobante32, cLS_BitacoraInfo);
                                        cLS_IoXML_BAL2.SetImpuestoISH(ref cLS_gMaestraInfo, comprobante32);
                                        cLS_gComprobanteInfo = CLS_IoXML_BAL.CreategComprobanteObject(cLS_gComprobanteInfo, comprobante32, item);
                                        UUIDActivo = cLS_gMaestraInfo.uuid;
                                        cLS_AddendaNumOrden_Info = GetAddendanumOrden(cLS_gMaestraInfo, cLS_AddendaNumOrden_Info);
                                        if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                        {
                                            cLS_EstadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(cLS_gMaestraInfo);
                                            if (cLS_EstadoDeCuentaCombustibleInfo == null)
                                            {
                                                cLS_SATProcess_DAL.IsNullEstadoDeCuentaCombustible = true;
                                            }
                                        }
                                    }
                                    List<CLS_ImpuestosTrasladosInfo> impuestosTrasladados = cLS_IoXML_BAL2.GetImpuestosTrasladados();
                                    List<CLS_ImpuestosRetencionesInfo> impuestosRetenidos = cLS_IoXML_BAL2.GetImpuestosRetenidos();
                                    List<CLS_PagoSATInfo> pagos = cLS_IoXML_BAL2.GetPagos();
                                    List<CLS_ComercioExteriorSATInfo> comercioExteriorList = cLS_IoXML_BAL2.GetComercioExteriorList();
                                    // With no payments, the whole comprobante goes through a
                                    // single build call with the empty list.
                                    if (pagos.Count == 0)
                                    {
                                        string errorBuild = cLS_SATProcess_DAL.BuildDataSATBooks(cLS_gMaestraInfo, cLS_gComprobanteInfo, impuestosTrasladados, impuestosRetenidos, pagos, comercioExteriorList, cLS_AddendaNumOrden_Info, cLS_ValesDeDespensa_Info, cLS_EstadoDeCuentaCombustibleInfo);
                                        if (!string.IsNullOrEmpty(errorBuild))
                                        {
                                            // A build error aborts this file: it is not added to
                                            // uuidsImportados and the finally block moves it to
                                            // the error folder.
                                            throw new Exception(errorBuild);
                                        }
                                    }
                                    else
                                    {
                                        string uuid = cLS_gMaestraInfo.uuid;
                                        // A payments receipt gets one build per payment, each with
                                        // a one-payment list. The first keeps the UUID; later ones
                                        // get "-i", e.g. three payments on "ABC" give "ABC",
                                        // "ABC-1", "ABC-2". Afterwards cLS_gMaestraInfo.uuid holds
                                        // the last suffixed value, and the code below reads that.
                                        for (int i = 0; i < pagos.Count; i++)
                                        {
                                            List<CLS_PagoSATInfo> pagoActual = new List<CLS_PagoSATInfo> { pagos[i] };
                                            if (i > 0)
                                            {
                                                cLS_gMaestraInfo.uuid = $"{uuid}-{i}";
                                                cLS_gComprobanteInfo.UUID = $"{uuid}-{i}";
                                            }
                                            string errorBuildPago = cLS_SATProcess_DAL.BuildDataSATBooks(cLS_gMaestraInfo, cLS_gComprobanteInfo, impuestosTrasladados, impuestosRetenidos, pagoActual, comercioExteriorList, cLS_AddendaNumOrden_Info, cLS_ValesDeDespensa_Info, cLS_EstadoDeCuentaCombustibleInfo);
                                            if (!string.IsNullOrEmpty(errorBuildPago))
                                            {
                                                throw new Exception(errorBuildPago);
                                            }
                                        }
                                    }
                                    // The nómina path runs only when Origen is exactly "Recibos de
                                    // Nómina", accent included.
                                    if (cLS_gMaestraInfo.Origen == "Recibos de Nómina")
                                    {
                                        CLS_ReciboSAT_BAL cLS_ReciboSAT_BAL = new CLS_ReciboSAT_BAL();
                                        LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante comprobante = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();
                                        // The receipt reader takes the 3.2 type, so a 3.3
                                        // comprobante is copied into one. The receiver address
                                        // fields are set to empty strings, and the unit comes from
                                        // ClaveUnidad.
                                        if (versionComprobante2 == "3.3")
                                        {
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
                                                comprobanteConcepto.unidad = concepto.ClaveUnidad;
                                                comprobanteConcepto.valorUnitario = concepto.ValorUnitario;
                                                comprobante.Conceptos.Add(comprobanteConcepto);
                                            }
                                            comprobante.Conceptos[0].descripcion = comprobante33.Conceptos[0].Descripcion;
                                        }
                                        else
                                        {
                                            comprobante = comprobante32;
                                        }
                                        List<CLS_BookDataset> nominaDatasets = new List<CLS_BookDataset>();
                                        string versionNomina = "";
                                        DataSet dataSet = new DataSet();
                                        dataSet.ReadXml(item);
                                        // DataSet.ReadXml infers tables from element names. The
                                        // nómina version comes from the Version column of the
                                        // first Nomina row. "1.2" uses the 1.2 reader and any
                                        // other value uses the 1.1 reader. Without a Nomina table,
                                        // rows or Version column, no nómina rows are added.
                                        if (dataSet != null && dataSet.Tables.Contains("Nomina") && dataSet.Tables["Nomina"].Rows.Count > 0 && dataSet.Tables["Nomina"].Columns.Contains("Version"))
                                        {
                                            if (dataSet.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                            {
                                                versionNomina = "1.2";
                                                nominaDatasets = cLS_ReciboSAT_BAL.GetNomina12BookDataSet_List(item, comprobante, cLS_gMaestraInfo.uuid);
                                            }
                                            else
                                            {
                                                versionNomina = "1.1";
                                                nominaDatasets = cLS_ReciboSAT_BAL.GetNominaBookDataSet_List(item, comprobante, cLS_gMaestraInfo.uuid);
                                            }
                                        }
                                        if (nominaDatasets.Count > 0)
                                        {
                                            int indiceNomina = 0;
                                            foreach (CLS_BookDataset nominaDataset in nominaDatasets)
                                            {
                                                // Key, payment date, periodicity and totals come
                                                // from the first header row only, even though every
                                                // header row below becomes a receipt. DBNull becomes
                                                // an empty string or 0.0.
                                                string claveNomina = (nominaDataset.HeaderTable.Rows[0]["ClaveNominaSAT"] != DBNull.Value) ? nominaDataset.HeaderTable.Rows[0]["ClaveNominaSAT"].ToString() : string.Empty;
                                                if (indiceNomina > 0)
                                                {
                                                    // For the second and later nóminas, the index is
                                                    // appended to the dash-free UUID inside the key,
                                                    // keeping keys distinct. Example: UUID "AB-CD" with
                                                    // index 2 turns "ABCD" into "ABCD2". A key that
                                                    // doesn't contain the dash-free UUID is left
                                                    // unchanged.
                                                    claveNomina = claveNomina.Replace(cLS_gMaestraInfo.uuid.Replace("-", ""), $"{cLS_gMaestraInfo.uuid.Replace("-", "")}{indiceNomina}");
                                                }
                                                string fechaPago = (nominaDataset.HeaderTable.Rows[0]["FechaPagoSAT"] != DBNull.Value) ? Convert.ToDateTime(nominaDataset.HeaderTable.Rows[0]["FechaPagoSAT"]).ToString("yyyy-MM-dd H:mm:ss") : string.Empty;
                                                string periodicidadPago = (nominaDataset.HeaderTable.Rows[0]["PeriodicidadPagoSAT"] != DBNull.Value) ? nominaDataset.HeaderTable.Rows[0]["PeriodicidadPagoSAT"].ToString() : string.Empty;
                                                double total = (nominaDataset.HeaderTable.Rows[0]["TotalSAT"] != DBNull.Value) ? Convert.ToDouble(nominaDataset.HeaderTable.Rows[0]["TotalSAT"].ToString()) : 0.0;
                                                double subtotal = (nominaDataset.HeaderTable.Rows[0]["SubtotalSAT"] != DBNull.Value) ? Convert.ToDouble(nominaDataset.HeaderTable.Rows[0]["SubtotalSAT"].ToString()) : 0.0;
                                                double descuento = subtotal - total;
                                                foreach (DataRow row in nominaDataset.HeaderTable.Rows)
                                                {
                                                    DataRow reciboRow = tableSchema12.NewRow();
                                                    // NUM_DOC comes from the receipt counter, which is
                                                    // bumped after each row so the next receipt gets the
                                                    // next number.
                                                    reciboRow["NUM_DOC"] = cLS_SATProcess_DAL.IdRecibo;
                                                    reciboRow["CVE_BLOQ"] = cLS_SATProcess_DAL.Cve_Recibo;
                                                    reciboRow["ComprobanteBookIdSAT"] = cLS_SATProcess_DAL.Cve_Comprobante;
                                                    reciboRow["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                                    reciboRow["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                                                    reciboRow["NUMDOCPADRE"] = 0;
                                                    reciboRow["BLQPADRE"] = 0;
                                                    reciboRow["CONT_ENC"] = 1;
                                                    reciboRow["ClaveNominaSAT"] = claveNomina;
                                                    // The first nómina's receipts point to the
                                                    // comprobante row that BuildDataSATBooks just added
                                                    // (IdComprobante - 1). Each later nómina gets a
                                                    // cloned comprobante row at 512, and that row takes
                                                    // the current IdComprobante. So for those,
                                                    // IdComprobante is already the id the new row will
                                                    // get. Example: after the build IdComprobante is 1,
                                                    // so nómina 0 uses 0 and nómina 1 uses 1.
                                                    reciboRow["ComprobanteIdSAT"] = cLS_SATProcess_DAL.IdComprobante - ((indiceNomina == 0) ? 1 : 0);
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
                                                    // Only this date is reformatted to "yyyy-MM-dd
                                                    // H:mm:ss" (e.g. 2:05 pm gives "14:05:00"). The
                                                    // other dates are copied as they arrive.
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
                                                    cLS_SATProcess_DAL.IdRecibo++;
                                                }
                                                if (indiceNomina > 0)
                                                {
                                                    // Each nómina after the first gets its own copy of
                                                    // the previous gMaestraSat and gComprobanteSATENC
                                                    // rows, plus that comprobante's detail rows. The
                                                    // code relies on every Id counter equalling its
                                                    // book's row count, so Id - 1 is both the NUM_DOC
                                                    // and the row index of the newest row. Each counter
                                                    // must be bumped right after its row is added, or
                                                    // the Rows[Id - 1] lookups below will hit the wrong
                                                    // row.
                                                    cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows.Add(AddGenericRow(cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent, cLS_SATProcess_DAL.IdMaestra - 1));
                                                    cLS_SATProcess_DAL.IdMaestra++;
                                                    cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows.Add(AddGenericRow(cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent, cLS_SATProcess_DAL.IdComprobante - 1));
                                                    // This copies the detail rows of the previous
                                                    // comprobante (NUM_DOC = IdComprobante - 1) and
                                                    // re-keys each copy to the new comprobante id. For
                                                    // the third nómina onward, the source is the
                                                    // previous clone.
                                                    foreach (DataRow detalleOriginal in cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Select($"NUM_DOC={cLS_SATProcess_DAL.IdComprobante - 1}"))
                                                    {
                                                        DataRow detalleRow = cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.NewRow();
                                                        foreach (DataColumn column in cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Columns)
                                                        {
                                                            detalleRow[column.ColumnName] = detalleOriginal[column.ColumnName];
                                                        }
                                                        cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Rows.Add(detalleRow);
                                                        cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Rows[cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].BeginEdit();
                                                        cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Rows[cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1]["NUM_DOC"] = cLS_SATProcess_DAL.IdComprobante;
                                                        cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Rows[cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].EndEdit();
                                                    }
                                                    cLS_SATProcess_DAL.IdComprobante++;
                                                    // After the increment, IdComprobante - 1 is the
                                                    // cloned row. It is linked to the newest maestra row
                                                    // and given the UUID plus the nómina index, e.g.
                                                    // "ABC" becomes "ABC-1" for the second nómina.
                                                    cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[cLS_SATProcess_DAL.IdComprobante - 1].BeginEdit();
                                                    cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[cLS_SATProcess_DAL.IdComprobante - 1]["IdgMaestraSAT"] = cLS_SATProcess_DAL.IdMaestra - 1;
                                                    cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[cLS_SATProcess_DAL.IdComprobante - 1]["UUIDSAT"] = $"{cLS_gMaestraInfo.uuid}-{indiceNomina}";
                                                    cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[cLS_SATProcess_DAL.IdComprobante - 1].EndEdit();
                                                }
                                                // These values are written to the newest maestra and
                                                // comprobante rows. For the first nómina these are
                                                // the rows from BuildDataSATBooks; for later ones
                                                // they are the clones made above.
                                                cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[cLS_SATProcess_DAL.IdMaestra - 1].BeginEdit();
                                                cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[cLS_SATProcess_DAL.IdMaestra - 1]["ClaveNominaSAT"] = claveNomina;
                                                // TipoNominaSAT takes the first concept's
                                                // description, so a nómina comprobante needs at
                                                // least one concept.
                                                cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[cLS_SATProcess_DAL.IdMaestra - 1]["TipoNominaSAT"] = comprobante.Conceptos[0].descripcion;
                                                cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[cLS_SATProcess_DAL.IdMaestra - 1]["FechaPagoSAT"] = fechaPago;
                                                cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[cLS_SATProcess_DAL.IdMaestra - 1]["PeriodicidadPagoSAT"] = periodicidadPago;
                                                // The first nómina keeps the comprobante's own UUID;
                                                // only the clones carry the "-index" suffix.
                                                if (indiceNomina > 0)
                                                {
                                                    cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[cLS_SATProcess_DAL.IdMaestra - 1]["UUIDSAT"] = $"{cLS_gMaestraInfo.uuid}-{indiceNomina}";
                                                }
                                                cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[cLS_SATProcess_DAL.IdMaestra - 1]["TotalSAT"] = total;
                                                cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[cLS_SATProcess_DAL.IdMaestra - 1]["SubtotalSAT"] = subtotal;
                                                cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[cLS_SATProcess_DAL.IdMaestra - 1]["DescuentoSAT"] = descuento;
                                                cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gMaestraSat").DataContent.Rows[cLS_SATProcess_DAL.IdMaestra - 1].EndEdit();
                                                cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[cLS_SATProcess_DAL.IdComprobante - 1].BeginEdit();
                                                cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[cLS_SATProcess_DAL.IdComprobante - 1]["TotalSAT"] = total;
                                                cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[cLS_SATProcess_DAL.IdComprobante - 1]["SubtotalSAT"] = subtotal;
                                                cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[cLS_SATProcess_DAL.IdComprobante - 1]["DescuentoSAT"] = descuento;
                                                cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gComprobanteSATENC").DataContent.Rows[cLS_SATProcess_DAL.IdComprobante - 1].EndEdit();
                                                indiceNomina++;
                                            }
                                        }
                                    }
                                    uuidsImportados.Add(UUIDActivo);
                                    CLS_AdditionalComponentsBAL cLS_AdditionalComponentsBAL = new CLS_AdditionalComponentsBAL();
                                    // A failure while filling the client, supplier, worker or
                                    // product datasets does not stop the import of the
                                    // comprobante.
                                    try
                                    {
                                        cLS_AdditionalComponentsBAL.FillAdditionalBooks(cLS_gMaestraInfo.Origen, item, ref ClientsDataset, ref SuppliersDataset, ref TrabajadorDataset, ref ProductDataset, ref SupplierProductDataset, ref TrabajadorProductDataset);
                                    }
                                    catch (Exception)
                                    {
                                    }
                                }
                            }
                            // This sets the UUID for the log row from the file name, since a 4.0
                            // file never reaches 245.
                            if (versionComprobante == "4.0")
                            {
                                mensajeError = "Version CFDI 4.0";
                                cLS_gMaestraInfo.uuid = UUIDActivo;
                            }
                        }
                        catch (Exception ex)
                        {
                            // The message is cut to 100 characters with "..." and escaped before
                            // it is logged.
                            mensajeError = Funciones.sqlEscape(Funciones.StringLimit(ex.Message, 100, "..."));
                            uuidsConError.Add(UUIDActivo);
                        }
                        finally
                        {
                            if (archivoDescargado)
                            {
                                // The error folder is the configured FolderFacturasEmitidas used
                                // as given. It is not rooted at the current directory and has no
                                // session subfolder, unlike the paths built at 63.
                                string carpetaErrores = $"{ConfGeneralInfo.FolderFacturasEmitidas}\\ERRORES_IMPORTAR\\";
                                if (!Directory.Exists(carpetaErrores))
                                {
                                    Directory.CreateDirectory(carpetaErrores);
                                }
                                string archivoError = Path.Combine(carpetaErrores, $"{UUIDActivo}.xml");
                                // File.Move throws when the destination exists, so a copy left by
                                // an earlier run is removed first. This also happens when the
                                // import succeeds.
                                if (File.Exists(archivoError))
                                {
                                    File.Delete(archivoError);
                                }
                                // Success and duplicates leave the file where it is, because
                                // conservarArchivo is always true. Every other message moves it
                                // into the error folder under "<UUID>.xml".
                                if (string.IsNullOrEmpty(mensajeError) || mensajeError == "El comprobante ya existe")
                                {
                                    if (!conservarArchivo && File.Exists(item))
                                    {
                                        File.Delete(item);
                                    }
                                }
                                else if (File.Exists(item))
                                {
                                    File.Move(item, archivoError);
                                }
                                // Every error except a duplicate gets the error-copy path
                                // appended, e.g. "Version CFDI 4.0
                                // [dir\ERRORES_IMPORTAR\ABC.xml]".
                                if (!string.IsNullOrEmpty(mensajeError) && mensajeError != "El comprobante ya existe")
                                {
                                    mensajeError = $"{mensajeError} [{archivoError}]";
                                }
                                if (!string.IsNullOrEmpty(mensajeError))
                                {
                                    // The first argument is true only for duplicates. Success
                                    // leaves mensajeError empty and makes no call here.
                                    UpdateSATProcessCFDI(mensajeError == "El comprobante ya existe", mensajeError, UUIDActivo);
                                }
                            }
                            else
                            {
                                // When the file is missing, nothing is moved and the status is
                                // always updated with false.
                                UpdateSATProcessCFDI(false, mensajeError, UUIDActivo);
                            }
                            // One log row is written per file per attempt, whatever the outcome.
                            DataRow bitacoraRow = cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gBitacoraSAT").DataContent.NewRow();
                            bitacoraRow["NUM_DOC"] = cLS_SATProcess_DAL.IdBitacora;
                            if (string.IsNullOrEmpty(mensajeError))
                            {
                                // A link to the maestra is set only on success and points to the
                                // newest maestra row. With several payments or nóminas, that is
                                // the last one built.
                                bitacoraRow["IdgMaestraSAT"] = cLS_SATProcess_DAL.IdMaestra - 1;
                            }
                            bitacoraRow["CVE_BLOQ"] = cLS_SATProcess_DAL.Cve_Bitacora;
                            bitacoraRow["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            bitacoraRow["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                            bitacoraRow["NUMDOCPADRE"] = 0;
                            bitacoraRow["BLQPADRE"] = 0;
                            bitacoraRow["CONT_ENC"] = 1;
                            bitacoraRow["FileNameSAT"] = $"{UUIDActivo}.xml";
                            bitacoraRow["FechaImportacionSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            bitacoraRow["XMLSAT"] = ((cLS_gMaestraInfo != null && !string.IsNullOrEmpty(cLS_gMaestraInfo.XML)) ? cLS_gMaestraInfo.XML : "");
                            bitacoraRow["FullFileNameSAT"] = item;
                            bitacoraRow["OrigenSAT"] = (string.IsNullOrEmpty(cLS_gMaestraInfo.Origen) ? "Desconocido" : cLS_gMaestraInfo.Origen);
                            bitacoraRow["FechaDeEventoSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            bitacoraRow["gUsuarioSAT"] = GLOBAL.gUsuario.Login;
                            bitacoraRow["EventoSAT"] = "Importación";
                            cLS_SATProcess_DAL.BooksList.Find((CLS_SATProcess_DAL.SATBooks x) => x.BookName == "gBitacoraSAT").DataContent.Rows.Add(bitacoraRow);
                            cLS_SATProcess_DAL.IdBitacora++;
                        }
                    }
                    // The insert runs only when a comprobante reached the books. When none did,
                    // the empty result ends the retry loop after this pass. A non-empty result is
                    // treated as a failure and repeats the whole attempt. That works because the
                    // file is never moved or deleted when it was imported.
                    resultadoInsert = (uuidsImportados.Count > 0) ? cLS_SATProcess_DAL.InsertBooksSAT() : string.Empty;
                    // The master-data datasets are saved on every attempt, whatever the insert
                    // result, and only when the matching flag is on and rows exist. A failure here
                    // does not stop the retry loop.
                    try
                    {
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
                    // The download and search flags are refreshed from the first status row on
                    // each attempt.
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
                    numIntentos++;
                }
                while (resultadoInsert != "" && numIntentos == 1);
            }
            catch (Exception ex2)
            {
                // The prefix identifies which import routine produced the message in the session
                // log.
                ErrorMssg = $"ImportXMLSAT_Overwrite:{ex2.Message}";
            }
            finally
            {
                // Any error is recorded against the session before the import status is updated,
                // and the update always runs.
                if (!string.IsNullOrEmpty(ErrorMssg))
                {
                    CLS_SATProcess_DAL.AddMssgToProcess(SesionId, ErrorMssg);
                }
                UpdateImportSATProcess(SesionId, (int)cfdiType, string.Empty);
                // The confirmation shows only when ErrorMssg equals the empty string. This method
                // never clears it, so a value already present also suppresses the box.
                if (ErrorMssg == "")
                {
                    MessageBox.Show("TEST finalizado");
                }
            }
        }
    }
}
