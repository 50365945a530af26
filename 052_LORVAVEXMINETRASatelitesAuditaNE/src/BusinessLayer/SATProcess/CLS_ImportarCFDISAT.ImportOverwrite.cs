/*
 * Imports the CFDI XML files downloaded from the SAT for one session, in batches, until searching
 * and downloading have finished and a batch comes back empty. ImportXMLSAT_Overwrite reads the
 * session's status row through CargarStatusProcesos and fetches up to MaxFilesByBulk downloaded
 * records at a time. It parses each file as a 3.3 or 3.2 comprobante and saves it through
 * gMaestraSAT_DAL.Save2, with one record per payment or payroll complement. After each file it
 * deletes or moves the XML, records its status and writes a log entry; after each batch it flushes
 * catalog imports and applies cancellations. Once ContFilesProcessed reaches MaxFilesForProcess,
 * it launches a new import run and stops itself.
 */
using CFDIpaq = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects;
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using SATDownloader.Core;
using SATDownloader.Core.EntityObjects;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Threading;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    partial class CLS_ImportarCFDISAT
    {
        #region "Metodos"

        private void ImportXMLSAT_Overwrite(CLS_SATProcess.CFDIType CFDIType)
        {
            try
            {
                // The flag is true when the license serial contains a fixed marker string. It is
                // passed to both the DAL and the BAL objects, and it decides whether the
                // order-number addenda is read and whether that addenda's table name is looked up.
                bool IsMISATIX = PROCNASA.GLOBAL.CONFIG.LicenseSerial.Contains("PACC-AR00-0000-000");

                #region "Instanciamiento de entidades"

                CLS_AddendaNumOrden_Info addendaNumOrdenInfo = new CLS_AddendaNumOrden_Info();
                CLS_ValesDeDespensa_Info complementoValesInfo = new CLS_ValesDeDespensa_Info();
                CLS_EstadoDeCuentaCombustibleInfo estadoDeCuentaCombustibleInfo = new CLS_EstadoDeCuentaCombustibleInfo();

                CLS_Bitacora_BAL gBitacoraBAL = new CLS_Bitacora_BAL();
                // A single log writer is reused for every file in the run. Each file adds one
                // entry from the finally block, whatever its outcome.
                gBitacoraBAL.ConnectionString = PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK;

                CLS_SATProcess_DAL SATProcessDalObject = new CLS_SATProcess_DAL();
                SATProcessDalObject.IsMISATIX = IsMISATIX;

                CLS_BitacoraInfo gBitacoraInfo = new CLS_BitacoraInfo();
                CLS_gMaestraInfo gMaestraInfo = new CLS_gMaestraInfo();
                CLS_gMaestraSAT_BAL gMaestraSAT_BALEmp = new CLS_gMaestraSAT_BAL();
                gMaestraSAT_BALEmp.SetIsMisatix(IsMISATIX);

                CLS_gMaestraSAT_DAL gMaestraSAT_DAL = new CLS_gMaestraSAT_DAL();

                CLS_CompaniaBAL companiaBALEmp = new CLS_CompaniaBAL();
                CLS_CompaniaInfo companiaFormatoFactura = companiaBALEmp.GetCompaniaInfo();
                // ConfGeneralInfo is a class field. It is loaded here for the folder paths and
                // loaded again at the start of every batch, so configuration changes made during a
                // long run affect later batches.
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                // The groupings and the company list are loaded once per run and handed to each
                // per-file CLS_IoXML_BAL instance.
                List<LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_AgrupacionesInfo> Agrupaciones = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();
                List<CLS_CompConInfo> CompConSATList = new CLS_ComConBAL().GetEntityObjects();
                #endregion

                //Agregando "\\" al final del nombre de la libreria
                FacturasEmitidasDir = ConfGeneralInfo.FolderFacturasEmitidas == "Importacion xml\\FacturasEmitidas" ? ExecutionPath + "\\" + ConfGeneralInfo.FolderFacturasEmitidas + "\\" + SesionId.ToString() + "\\" : ConfGeneralInfo.FolderFacturasEmitidas + "\\" + SesionId.ToString() + "\\";
                FacturasRecibidasDir = ConfGeneralInfo.FolderFacturasRecibidas == "Importacion xml\\FacturasRecibidas" ? ExecutionPath + "\\" + ConfGeneralInfo.FolderFacturasRecibidas + "\\" + SesionId.ToString() + "\\" : ConfGeneralInfo.FolderFacturasRecibidas + "\\" + SesionId.ToString() + "\\";
                RetencionesEmitidasDir = ConfGeneralInfo.FolderRetencionesEmitidas == "Importacion xml\\RetencionesEmitidas" ? ExecutionPath + "\\" + ConfGeneralInfo.FolderRetencionesEmitidas + "\\" + SesionId.ToString() + "\\" : ConfGeneralInfo.FolderRetencionesEmitidas + "\\" + SesionId.ToString();
                RetencionesRecibidasDir = ConfGeneralInfo.FolderRetencionesRecibidas == "Importacion xml\\RetencionesRecibidas" ? ExecutionPath + "\\" + ConfGeneralInfo.FolderRetencionesRecibidas + "\\" + SesionId.ToString() + "\\" : ConfGeneralInfo.FolderRetencionesRecibidas + "\\" + SesionId.ToString() + "\\";

                // Only the two invoice folders are turned into DirectoryInfo objects. The
                // retention folders are computed but are not used for reading in this method.
                DirectoryInfo diFacturasEmitidas = new DirectoryInfo(FacturasEmitidasDir);
                DirectoryInfo diFacturasRecibidas = new DirectoryInfo(FacturasRecibidasDir);

                // Invoice reads from the emitted-invoices folder. Any other CFDIType value reads
                // from the received folder.
                DirectoryInfo fileDir = CFDIType == CLS_SATProcess.CFDIType.Invoice ? diFacturasEmitidas : diFacturasRecibidas;

                // The process row for SesionId must exist. If the query returns no rows, Rows[0]
                // throws, and the outer catch records that error in ErrorMssg.
                DataRow drStatusProcess = this.CargarStatusProcesos().Rows[0];

                AutoImmportClient = Convert.ToBoolean(drStatusProcess["ImportClients"]);
                AutoImmportSupplier = Convert.ToBoolean(drStatusProcess["ImportSuppliers"]);
                AutoImmportTrabajador = Convert.ToBoolean(drStatusProcess["ImportEmployes"]);
                AutoImmportProduct = Convert.ToBoolean(drStatusProcess["ImportProducts"]);
                AutoImportSupplierProduct = Convert.ToBoolean(drStatusProcess["ImportSuplierProduct"]);
                AutoImportTrabajadorProduct = Convert.ToBoolean(drStatusProcess["ImportEmployesProduct"]);

                // The two completion flags drive the batch loop below. They are re-read from the
                // database at the end of every batch.
                TerminoDescargas = Convert.ToBoolean(drStatusProcess["DownloadFinished"]);
                TerminoBusqueda = Convert.ToBoolean(drStatusProcess["SearchFinished"]);

                // KeepFiles decides whether a successfully imported XML is left in place or
                // deleted.
                bool KeepFiles = Convert.ToBoolean(drStatusProcess["KeepFiles"]);

                // A new UtilImport is built for each run. It collects client, supplier, employee
                // and product data from each saved XML via ReadXML, and that data is written out
                // once per batch by ImportData.
                UtilImport = new CLS_UtilImport()
                {
                    CallBack = new CLS_BackgroundCallBack(),
                    CompanyInfo = companiaFormatoFactura,
                    ImportClient = Convert.ToBoolean(drStatusProcess["ImportClients"]),
                    ImportProduct = Convert.ToBoolean(drStatusProcess["ImportProducts"]),
                    ImportSupplier = Convert.ToBoolean(drStatusProcess["ImportSuppliers"]),
                    ImportSupplierProduct = Convert.ToBoolean(drStatusProcess["ImportSuplierProduct"]),
                    ImportEmployee = Convert.ToBoolean(drStatusProcess["ImportEmployes"]),
                    ImportEmployeeConcept = Convert.ToBoolean(drStatusProcess["ImportEmployesProduct"])
                };

                #region "AGREGAR LAS COLUMNAS ADICIONALES EN LAS TABLAS DE LOS BOOKS PRINCIPALES"

                // The book datasets are reset once per run, before any file is processed.
                InicializarBooksAdicionales(gMaestraSAT_BALEmp);

                #endregion

                #region "Objetos localicaciones acceso a file Servers"

                //definir los objetos
                List<string> ltCfdiTemp = new List<string>();
                List<string> ltFacturasEmitidasTemp = new List<string>();
                List<string> ltFacturasRecibidasTemp = new List<string>();
                List<string[]> UUIDsCanceladosTemp = new List<string[]>();
                // count starts at 1 so the loop body runs at least once, even when both completion
                // flags are already true.
                int count = 1;
                // The loop keeps running while searching or downloading is still in progress, or
                // while the previous batch returned rows. It ends only when both flags are true
                // and a fetch returns zero rows.
                while ((TerminoBusqueda == false) || (TerminoDescargas == false) || (count > 0))
                {

                    List<string> ltCfdi = new List<string>();
                    List<string> ltFacturasEmitidas = new List<string>();
                    List<string> ltFacturasRecibidas = new List<string>();
                    List<string[]> UUIDsCancelados = new List<string[]>();

                    // Each pass asks the DAL for up to MaxFilesByBulk downloaded records of this
                    // session and CFDI type. The row count becomes the loop's count.
                    DataTable dtFiles = SATProcessDalObject.GetDownloadedCFDIs(SesionId, (int)CFDIType, MaxFilesByBulk);
                    count = dtFiles.Rows.Count;
                    if (dtFiles.Rows.Count > 0)
                    {
                        foreach (DataRow row in dtFiles.Rows)
                        {
                            // The expected file path is the folder's full name plus the UUID plus
                            // ".xml", for example "...\42\" plus "ABC" giving "...\42\ABC.xml".
                            // Whether the file actually exists is checked later, per file.
                            ltCfdi.Add($"{fileDir.FullName}{row["UUID"].ToString()}.xml");
                            if (Convert.ToBoolean(row["Cancelled"]))
                            {
                                // Each cancelled record becomes a pair of UUID and cancellation
                                // date. The date is an empty string when the column is DBNull. The
                                // pairs are applied after the batch's files are imported.
                                UUIDsCancelados.Add(new string[] {
                                    row["UUID"].ToString(),
                                    row["DateCancellation"] == DBNull.Value ? "" : row["DateCancellation"].ToString()
                                });
                            }
                        }
                    }

                    ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                    #region "Inicio del proceso de Importación"

                    foreach (string rutaCompleta in ltCfdi)
                    {
                        // The counter increases for every attempted file, including missing or
                        // failed ones. It is what triggers the hand-off to a new run once
                        // MaxFilesForProcess is reached.
                        ContFilesProcessed++;
                        string error = string.Empty;
                        bool FileExists = true;
                        // gMaestraInfo is cleared so the finally block can tell whether this file
                        // got far enough to be parsed.
                        gMaestraInfo = null;

                        try
                        {
                            #region "Verficiar que exista el archivo segun la ruta de origen"

                            // UUIDActivo is first taken from the file name, between the last
                            // backslash and the last dot. For example, "C:\x\42\ABC-1.xml" gives
                            // "ABC-1". This lets a missing or unreadable file still be reported
                            // under a UUID.
                            UUIDActivo = rutaCompleta.Substring(rutaCompleta.LastIndexOf("\\") + 1, rutaCompleta.LastIndexOf(".") - rutaCompleta.LastIndexOf("\\") - 1);

                            // A missing file sets FileExists to false before throwing. The finally
                            // block then skips the error-folder handling and only records the
                            // failure status.
                            if (!File.Exists(rutaCompleta))
                            {
                                FileExists = false;
                                throw new Exception("Por error del SAT, el archivo no se descargó.");
                            }

                            #endregion

                            gBitacoraInfo = new CLS_BitacoraInfo();

                            // A new parser instance is created for every file. The tax, payment
                            // and foreign-trade lists read from it below come from this file's
                            // parse.
                            CLS_IoXML_BAL ioXMLBAL = new CLS_IoXML_BAL()
                            {
                                FacturakInfo = companiaFormatoFactura,
                                GralConfig = ConfGeneralInfo,
                                AgrupacionesList = Agrupaciones,
                                CompanyList = CompConSATList
                            };

                            //Validar xml antes de importar
                            if (ioXMLBAL.IsValid(rutaCompleta))
                            {
                                // gMaestraInfo is recreated only for files that pass IsValid.
                                // Files that fail it are not parsed or saved.
                                gMaestraInfo = new CLS_gMaestraInfo();

                                gMaestraInfo.XML = ioXMLBAL.ReadTextFile(rutaCompleta);

                                // The comprobante object is seeded from the raw XML first and then
                                // refined by the version-specific builder below.
                                CLS_gComprobanteInfo gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(null, gMaestraInfo, 0);
                                CFDIpaq.cfdv3_3.Comprobante cfd = new CFDIpaq.cfdv3_3.Comprobante();
                                CFDIpaq.cfdv3_2.Comprobante cfdv32 = new CFDIpaq.cfdv3_2.Comprobante();
                                // Only the exact string "3.3" selects the 3.3 model. Any other
                                // version string goes down the 3.2 path.
                                string xmlVersion = gMaestraSAT_BALEmp.GetVersionComprobante(gMaestraInfo.XML);

                                if (xmlVersion == "3.3")
                                {
                                    cfd = CFDIpaq.cfdv3_3.Comprobante.LoadFromFile(rutaCompleta);

                                    gMaestraInfo = ioXMLBAL.GetXMLInfo3_3(gMaestraInfo, cfd, gBitacoraInfo);

                                    ioXMLBAL.SetImpuestoISH(ref gMaestraInfo, cfd);

                                    ioXMLBAL.SetRetencionesLocales33(cfd);
                                    ioXMLBAL.SetTrasladosLocales33(cfd);

                                    gComprobanteInfo = ioXMLBAL.CreategComprobanteObject3_3(gComprobanteInfo, cfd, rutaCompleta);
                                    // From here on, UUIDActivo is the UUID read from the XML
                                    // rather than the one taken from the file name. The status
                                    // update, the error-folder name and the log entry all use it.
                                    UUIDActivo = gMaestraInfo.uuid;

                                    if (IsMISATIX)
                                    {
                                        // addendaNumOrdenInfo, complementoValesInfo and
                                        // estadoDeCuentaCombustibleInfo are declared once per run.
                                        // A file that does not reassign them passes on whatever
                                        // the previous file left.
                                        addendaNumOrdenInfo = GetAddendanumOrden(gMaestraInfo, new CLS_AddendaNumOrden_Info());
                                    }

                                    complementoValesInfo = GetComplementoValesDeDespensa(gMaestraInfo);

                                    // The fuel account statement is read only when the general
                                    // configuration enables it. A null result is reported to the
                                    // DAL object through IsNullEstadoDeCuentaCombustible.
                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        estadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(gMaestraInfo);
                                        if (estadoDeCuentaCombustibleInfo == null)
                                        {
                                            SATProcessDalObject.IsNullEstadoDeCuentaCombustible = true;
                                        }
                                    }
                                }
                                else
                                {
                                    // The 3.2 path mirrors the 3.3 path but has no local
                                    // retentions step.
                                    cfdv32 = CFDIpaq.cfdv3_2.Comprobante.LoadFromFile(rutaCompleta);
                                    gMaestraInfo = ioXMLBAL.GetXMLInfo(gMaestraInfo, cfdv32, gBitacoraInfo);

                                    ioXMLBAL.SetImpuestoISH(ref gMaestraInfo, cfdv32);

                                    ioXMLBAL.SetTrasladosLocales32(cfdv32);

                                    gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(gComprobanteInfo, cfdv32, rutaCompleta);
                                    UUIDActivo = gMaestraInfo.uuid;

                                    if (IsMISATIX)
                                    {
                                        addendaNumOrdenInfo = GetAddendanumOrden(gMaestraInfo, new CLS_AddendaNumOrden_Info());
                                    }

                                    complementoValesInfo = GetComplementoValesDeDespensa(gMaestraInfo);

                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        estadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(gMaestraInfo);
                                        if (estadoDeCuentaCombustibleInfo == null)
                                        {
                                            SATProcessDalObject.IsNullEstadoDeCuentaCombustible = true;
                                        }
                                    }
                                }

                                // These lists are read back from ioXMLBAL after the
                                // version-specific calls above. They reflect what that parse
                                // collected.
                                List<CLS_ImpuestosTrasladosInfo> ListaImpuestosTrasladados = ioXMLBAL.GetImpuestosTrasladados();

                                List<CLS_ImpuestosRetencionesInfo> ListaImpuestosRetenidos = ioXMLBAL.GetImpuestosRetenidos();

                                List<CLS_PagoSATInfo> ListaPagosSAT = ioXMLBAL.GetPagos();

                                List<CLS_ComercioExteriorSATInfo> ListaComercioExterior = ioXMLBAL.GetComercioExteriorList();

                                // The physical table names are looked up for every file and passed
                                // to Save2.
                                string headerImpTrasladosTableName = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosTraslados");

                                string headerImpRetencionesTableName = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosRetenciones");

                                string gFacturasTableHeaderStr = gMaestraDAl.GetHeaderTableName("gComprobanteSATENC");

                                string gFacturasTableDetailStr = gMaestraDAl.GetDetailTableName("gComprobanteSATENC");

                                string ComplementosPagosPagoSATHeaderTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosPagoSAT");

                                string ComplementosPagosDoctoRelacionadoSATHeaderTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");

                                string ComplementosPagosImpuestosSATHeaderTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosImpuestosSAT");

                                string ComplementosPagosRetencionSATHeaderTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosRetencionSAT");

                                string ComplementosPagosTrasladosSATHeaderTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosTrasladoSAT");

                                string gRecibosSATHeaderTableName = gMaestraDAl.GetHeaderTableName("gRecibosSAT");

                                string ComercioExteriorSATHeaderTableName = gMaestraDAl.GetHeaderTableName("ComercioExteriorSAT");

                                string ComercioExteriorMercanciaSATHeaderTableName = gMaestraDAl.GetHeaderTableName("ComercioExteriorMercanciaSAT");

                                string MercanciaDescripcionEspecificaSATHeaderTableName = gMaestraDAl.GetHeaderTableName("MercanciaDescripcionEspecificaSAT");

                                string gIvaProductHeaderTableName = gMaestraDAl.GetHeaderTableName("Aud_ImpuestoProducto");

                                // The addenda table name stays empty unless IsMISATIX is true. It
                                // is only passed in the single-record save.
                                string AddendaNumOrdenSATHeaderTableName = string.Empty;

                                if (IsMISATIX)
                                {
                                    AddendaNumOrdenSATHeaderTableName = gMaestraDAl.GetHeaderTableName("AddendaNumOrdenSAT");
                                }

                                string ValesDeDespensaSATHeaderTableName = gMaestraDAl.GetHeaderTableName("ValesDeDespensaSAT");

                                string ValesDeDespensaSATDetailTableName = gMaestraDAl.GetDetailTableName("ValesDeDespensaSAT");

                                string EstadoDeCuentaCombustibleSATHeaderTableName = gMaestraDAl.GetHeaderTableName("EstadoDeCuentaCombustibleSAT");

                                CLS_ReciboSAT_BAL ReciboSATBAL = new CLS_ReciboSAT_BAL();
                                // cfdi32 is the 3.2-shaped comprobante given to the payroll
                                // builders and to every Save2 call. It stays empty for documents
                                // that are not payroll receipts.
                                CFDIpaq.cfdv3_2.Comprobante cfdi32 = new CFDIpaq.cfdv3_2.Comprobante();

                                CFDLib.Entities.Complementos.Nomina12.NominaEntity nominaEntity12 = new CFDLib.Entities.Complementos.Nomina12.NominaEntity();
                                List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> nominaEntity12List = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();

                                CFDLib.Entities.NominaEntity nominaEntity = new CFDLib.Entities.NominaEntity();
                                List<CFDLib.Entities.NominaEntity> nominaEntityList = new List<CFDLib.Entities.NominaEntity>();
                                // Payroll receipts are the only documents whose payroll complement
                                // is parsed into nómina entities. Those entities decide below
                                // whether the document is saved as one record or as several.
                                if (gMaestraInfo.Origen == "Recibos de Nómina")
                                {
                                    if (xmlVersion == "3.3")
                                    {
                                        #region Crear un comprobante v32 de acuerdo al v33   

                                        // The payroll builders take a 3.2 comprobante, so a 3.3
                                        // document is copied into one. The complement XML, issuer,
                                        // receiver, amounts and concepts are carried over. The
                                        // receiver address is filled with empty strings,
                                        // ClaveUnidad is mapped to unidad, and TipoCambio is
                                        // converted to text.
                                        cfdi32.Complemento = new CFDIpaq.cfdv3_2.ComprobanteComplemento();
                                        cfdi32.Complemento.Any = cfd.Complemento.Any;

                                        cfdi32.Emisor = new CFDIpaq.cfdv3_2.ComprobanteEmisor();
                                        cfdi32.Emisor.rfc = cfd.Emisor.Rfc;
                                        cfdi32.Emisor.nombre = cfd.Emisor.Nombre;

                                        cfdi32.Receptor = new CFDIpaq.cfdv3_2.ComprobanteReceptor();
                                        cfdi32.Receptor.rfc = cfd.Receptor.Rfc;
                                        cfdi32.Receptor.nombre = cfd.Receptor.Nombre;

                                        cfdi32.Receptor.Domicilio = new CFDIpaq.cfdv3_2.t_Ubicacion();
                                        cfdi32.Receptor.Domicilio.calle = "";
                                        cfdi32.Receptor.Domicilio.noExterior = "";
                                        cfdi32.Receptor.Domicilio.noInterior = "";
                                        cfdi32.Receptor.Domicilio.referencia = "";
                                        cfdi32.Receptor.Domicilio.colonia = "";
                                        cfdi32.Receptor.Domicilio.localidad = "";
                                        cfdi32.Receptor.Domicilio.municipio = "";
                                        cfdi32.Receptor.Domicilio.estado = "";
                                        cfdi32.Receptor.Domicilio.pais = "";
                                        cfdi32.Receptor.Domicilio.codigoPostal = "";

                                        cfdi32.serie = cfd.Serie;
                                        cfdi32.folio = cfd.Folio;
                                        cfdi32.Moneda = cfd.Moneda;
                                        cfdi32.TipoCambio = cfd.TipoCambio.ToString();
                                        cfdi32.metodoDePago = cfd.MetodoPago;
                                        cfdi32.condicionesDePago = cfd.CondicionesDePago;
                                        cfdi32.formaDePago = cfd.FormaPago;
                                        cfdi32.subTotal = cfd.SubTotal;
                                        cfdi32.total = cfd.Total;

                                        cfdi32.Conceptos = new List<CFDIpaq.cfdv3_2.ComprobanteConcepto>();
                                        foreach (CFDIpaq.cfdv3_3.ComprobanteConcepto cfdic33 in cfd.Conceptos)
                                        {
                                            CFDIpaq.cfdv3_2.ComprobanteConcepto cfdic32 = new CFDIpaq.cfdv3_2.ComprobanteConcepto();
                                            cfdic32.cantidad = cfdic33.Cantidad;
                                            cfdic32.descripcion = cfdic33.Descripcion;
                                            cfdic32.importe = cfdic33.Importe;
                                            cfdic32.noIdentificacion = cfdic33.NoIdentificacion;
                                            cfdic32.unidad = cfdic33.ClaveUnidad;
                                            cfdic32.valorUnitario = cfdic33.ValorUnitario;
                                            cfdi32.Conceptos.Add(cfdic32);
                                        }

                                        cfdi32.Conceptos[0].descripcion = cfd.Conceptos[0].Descripcion;

                                        #endregion
                                    }
                                    else
                                    {
                                        // A 3.2 document is used directly as loaded.
                                        cfdi32 = cfdv32;
                                    }

                                    // ReadXml infers tables from the XML elements. The
                                    // complement's attributes become columns of a "Nomina" table,
                                    // and its Version column picks the builder.
                                    DataSet dsXmlNomina = new DataSet();
                                    dsXmlNomina.ReadXml(rutaCompleta);

                                    List<CLS_BookDataset> listaDatasetsPartidas = new List<CLS_BookDataset>();

                                    if (dsXmlNomina != null
                                        && dsXmlNomina.Tables.Contains("Nomina")
                                        && dsXmlNomina.Tables["Nomina"].Rows.Count > 0
                                        && dsXmlNomina.Tables["Nomina"].Columns.Contains("Version"))
                                    {

                                        // Version "1.2" is parsed from the DataSet. Any other
                                        // version re-reads the file from its path with the 1.1
                                        // builder.
                                        if (dsXmlNomina.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                        {
                                            #region Nomina version 1.2
                                            nominaEntity12List = ReciboSATBAL.CreateNomina12Object3_3_List(dsXmlNomina, cfdi32);
                                            #endregion
                                        }
                                        else
                                        {
                                            #region Nomina version 1.1
                                            nominaEntityList = ReciboSATBAL.CreateNominaObject_List(rutaCompleta, cfdi32);
                                            #endregion
                                        }
                                    }
                                }


                                // i starts at 0 for each file and is passed by reference to every
                                // Save2 call made for that file.
                                int i = 0;

                                // With no payments and no payroll entries, the document is saved
                                // once. This is the only call that also passes the addenda, the
                                // food-voucher and the fuel-statement data and their table names.
                                if (ListaPagosSAT.Count == 0 && nominaEntity12List.Count == 0 && nominaEntityList.Count == 0)
                                {
                                    #region "Nota de agregar solo un registro"
                                    string retorno = gMaestraSAT_DAL.Save2(gMaestraInfo, gComprobanteInfo, ListaImpuestosTrasladados, ListaImpuestosRetenidos, headerImpTrasladosTableName, headerImpRetencionesTableName, gFacturasTableHeaderStr, gFacturasTableDetailStr, gIvaProductHeaderTableName, ComplementosPagosPagoSATHeaderTableName, ComplementosPagosDoctoRelacionadoSATHeaderTableName, ComplementosPagosImpuestosSATHeaderTableName, ComplementosPagosRetencionSATHeaderTableName, ComplementosPagosTrasladosSATHeaderTableName, ref i, ListaPagosSAT, nominaEntity12List, gRecibosSATHeaderTableName, cfdi32, nominaEntity, ListaComercioExterior, ComercioExteriorSATHeaderTableName, ComercioExteriorMercanciaSATHeaderTableName, MercanciaDescripcionEspecificaSATHeaderTableName, addendaNumOrdenInfo, AddendaNumOrdenSATHeaderTableName, complementoValesInfo, ValesDeDespensaSATHeaderTableName, ValesDeDespensaSATDetailTableName, estadoDeCuentaCombustibleInfo,
                                        EstadoDeCuentaCombustibleSATHeaderTableName);
                                    #endregion

                                    // Save2 reports failure through a non-empty return string.
                                    // Throwing it sends the message to the per-file catch.
                                    if (!string.IsNullOrEmpty(retorno))
                                    {
                                        throw new Exception(retorno);
                                    }
                                }
                                else
                                {
                                    #region "Puede devolvber varios registros de la misma factura"

                                    // The XML's UUID is kept so that the second and later entries
                                    // get numbered suffixes. For example, "ABC" saves as "ABC",
                                    // then "ABC-1", then "ABC-2".
                                    string UUIDString = gMaestraInfo.uuid;

                                    if (ListaPagosSAT.Count > 0)
                                    {
                                        // Each payment is saved on its own with a one-item list,
                                        // along with the full payroll list and the shared tax
                                        // lists.
                                        for (int i1 = 0; i1 < ListaPagosSAT.Count; i1++)
                                        {
                                            List<CLS_PagoSATInfo> listaPago = new List<CLS_PagoSATInfo>();
                                            listaPago.Add(ListaPagosSAT[i1]);

                                            // The first entry keeps the plain UUID. From the
                                            // second onward, both gMaestraInfo and
                                            // gComprobanteInfo get the suffix before saving.
                                            if (i1 > 0)
                                            {
                                                gMaestraInfo.uuid = string.Format("{0}-{1}", UUIDString, i1.ToString());
                                                gComprobanteInfo.UUID = string.Format("{0}-{1}", UUIDString, i1.ToString());
                                            }
                                            string retorno = gMaestraSAT_DAL.Save2(gMaestraInfo, gComprobanteInfo, ListaImpuestosTrasladados, ListaImpuestosRetenidos, headerImpTrasladosTableName, headerImpRetencionesTableName, gFacturasTableHeaderStr, gFacturasTableDetailStr, gIvaProductHeaderTableName, ComplementosPagosPagoSATHeaderTableName, ComplementosPagosDoctoRelacionadoSATHeaderTableName, ComplementosPagosImpuestosSATHeaderTableName, ComplementosPagosRetencionSATHeaderTableName, ComplementosPagosTrasladosSATHeaderTableName, ref i, listaPago, nominaEntity12List, gRecibosSATHeaderTableName, cfdi32, nominaEntity, ListaComercioExterior, ComercioExteriorSATHeaderTableName, ComercioExteriorMercanciaSATHeaderTableName, MercanciaDescripcionEspecificaSATHeaderTableName);
                                            if (!string.IsNullOrEmpty(retorno))
                                            {
                                                throw new Exception(retorno);
                                            }
                                        }
                                    }

                                    if (nominaEntity12List.Count > 0)
                                    {
                                        // Each payroll 1.2 entity is saved separately, with the
                                        // payment list passed as it is.
                                        for (int i1 = 0; i1 < nominaEntity12List.Count; i1++)
                                        {
                                            List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> listaNomina = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();
                                            listaNomina.Add(nominaEntity12List[i1]);

                                            if (i1 > 0)
                                            {
                                                gMaestraInfo.uuid = string.Format("{0}-{1}", UUIDString, i1.ToString());
                                                gComprobanteInfo.UUID = string.Format("{0}-{1}", UUIDString, i1.ToString());
                                            }
                                            string retorno = gMaestraSAT_DAL.Save2(gMaestraInfo, gComprobanteInfo, ListaImpuestosTrasladados, ListaImpuestosRetenidos, headerImpTrasladosTableName, headerImpRetencionesTableName, gFacturasTableHeaderStr, gFacturasTableDetailStr, gIvaProductHeaderTableName, ComplementosPagosPagoSATHeaderTableName, ComplementosPagosDoctoRelacionadoSATHeaderTableName, ComplementosPagosImpuestosSATHeaderTableName, ComplementosPagosRetencionSATHeaderTableName, ComplementosPagosTrasladosSATHeaderTableName, ref i, ListaPagosSAT, listaNomina, gRecibosSATHeaderTableName, cfdi32, nominaEntity, ListaComercioExterior, ComercioExteriorSATHeaderTableName, ComercioExteriorMercanciaSATHeaderTableName, MercanciaDescripcionEspecificaSATHeaderTableName);
                                            if (!string.IsNullOrEmpty(retorno))
                                            {
                                                throw new Exception(retorno);
                                            }
                                        }
                                    }

                                    if (nominaEntityList.Count > 0)
                                    {
                                        // For payroll 1.1, each entity is passed as the single
                                        // nomina argument while the lists stay whole.
                                        for (int i1 = 0; i1 < nominaEntityList.Count; i1++)
                                        {
                                            if (i1 > 0)
                                            {
                                                gMaestraInfo.uuid = string.Format("{0}-{1}", UUIDString, i1.ToString());
                                                gComprobanteInfo.UUID = string.Format("{0}-{1}", UUIDString, i1.ToString());
                                            }
                                            string retorno = gMaestraSAT_DAL.Save2(gMaestraInfo, gComprobanteInfo, ListaImpuestosTrasladados, ListaImpuestosRetenidos, headerImpTrasladosTableName, headerImpRetencionesTableName, gFacturasTableHeaderStr, gFacturasTableDetailStr, gIvaProductHeaderTableName, ComplementosPagosPagoSATHeaderTableName, ComplementosPagosDoctoRelacionadoSATHeaderTableName, ComplementosPagosImpuestosSATHeaderTableName, ComplementosPagosRetencionSATHeaderTableName, ComplementosPagosTrasladosSATHeaderTableName, ref i, ListaPagosSAT, nominaEntity12List, gRecibosSATHeaderTableName, cfdi32, nominaEntityList[i1], ListaComercioExterior, ComercioExteriorSATHeaderTableName, ComercioExteriorMercanciaSATHeaderTableName, MercanciaDescripcionEspecificaSATHeaderTableName);
                                            if (!string.IsNullOrEmpty(retorno))
                                            {
                                                throw new Exception(retorno);
                                            }
                                        }
                                    }
                                    #endregion
                                }

                                //Validar si guarda en los books
                                if (!string.IsNullOrEmpty(gMaestraInfo.XML))
                                {
                                    // Catalog data is read from the saved XML only when at least
                                    // one auto-import option is on. It is written out later by
                                    // ImportData.
                                    if (UtilImport.ImportClient || UtilImport.ImportProduct || UtilImport.ImportSupplier || UtilImport.ImportSupplierProduct || UtilImport.ImportEmployee || UtilImport.ImportEmployeeConcept)
                                    {
                                        UtilImport.ReadXML(gMaestraInfo.XML, 0);
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // The message is cut to 100 characters and escaped for SQL, because it
                            // is later stored and shown in the log.
                            error = ex.Message.StringLimit(100).sqlEscape();
                        }
                        finally
                        {
                            // An existing file need not mean success here, because a failure after
                            // the existence check still leaves FileExists true.
                            if (FileExists)
                            {
                                //condiguracion
                                string RutaFacturasErrorDirectory = $"{ConfGeneralInfo.FolderFacturasEmitidas}\\ERRORES_IMPORTAR\\";
                                if (!Directory.Exists(RutaFacturasErrorDirectory))
                                {
                                    Directory.CreateDirectory(RutaFacturasErrorDirectory);
                                }
                                string Path = System.IO.Path.Combine(RutaFacturasErrorDirectory, $"{UUIDActivo}.xml");
                                // Any earlier copy with the same UUID is removed first, because
                                // File.Move throws when the destination already exists.
                                if (File.Exists(Path))
                                {
                                    File.Delete(Path);
                                }

                                // On success, the downloaded XML is deleted unless KeepFiles is
                                // set.
                                if (string.IsNullOrEmpty(error))
                                {
                                    if (!KeepFiles) if (File.Exists(rutaCompleta))
                                        {
                                            File.Delete(rutaCompleta);
                                        }
                                }
                                else
                                {
                                    // On failure, the XML is moved into the error folder under the
                                    // UUID name.
                                    if (File.Exists(rutaCompleta))
                                        File.Move(rutaCompleta, Path);
                                }
                                if (!string.IsNullOrEmpty(error))
                                {
                                    // The error-folder path is appended to the message, for
                                    // example "Invalid total [C:\...\ERRORES_IMPORTAR\ABC.xml]".
                                    // The path is appended even when no file was moved.
                                    error = $"{error} [{Path}]";
                                }
                                if (!string.IsNullOrEmpty(error))
                                {
                                    UpdateSATProcessCFDI(false, error, UUIDActivo);
                                }
                                else
                                {
                                    // Success is recorded with the literal message "OK".
                                    UpdateSATProcessCFDI(true, "OK", UUIDActivo);
                                }
                            }
                            else
                            {
                                // Missing files are marked as failed with the exception's message,
                                // and no file is moved.
                                UpdateSATProcessCFDI(false, error, UUIDActivo);
                            }

                            //guardar en la bitacora
                            gBitacoraInfo = new CLS_BitacoraInfo();

                            // The log entry is written for every file, success or failure. It uses
                            // the same message that was stored with the status.
                            gBitacoraInfo.Message = (string.IsNullOrEmpty(error)) ? "OK" : error;
                            gBitacoraInfo.Evento = "Importación";
                            gBitacoraInfo.FileName = $"{ UUIDActivo}.xml";
                            gBitacoraInfo.FullFileName = rutaCompleta;
                            gBitacoraInfo.FechaImportacion = DateTime.Now;
                            // gMaestraInfo is reset for each file, so a file that failed before
                            // it was recreated is logged with no XML and an unknown origin.
                            if (gMaestraInfo != null)
                            {
                                gBitacoraInfo.XML = (string.IsNullOrEmpty(gMaestraInfo.XML)) ?
                                    "" : gMaestraInfo.XML;
                                gBitacoraInfo.Origen = (string.IsNullOrEmpty(gMaestraInfo.Origen)) ?
                                    "Desconocido" : gMaestraInfo.Origen;
                            }
                            else
                            {
                                gBitacoraInfo.XML = "";
                                gBitacoraInfo.Origen = "Desconocido";
                            }
                            gBitacoraInfo.FechaDeEvento = DateTime.Now;
                            // The log entry records the login of the current global user.
                            gBitacoraInfo.Usuario = PROCNASA.GLOBAL.gUsuario.Login;
                            gBitacoraBAL.Save(gBitacoraInfo);
                        }
                    }

                    #endregion

                    #region "Arreglo temporal para los clientes y productos"

                    // Catalog data collected from this batch's XML files is written once, after
                    // all of the batch's files.
                    UtilImport.ImportData();

                    #endregion

                    #region "Actualicar los ComprobantesGMaestra-Repo cancelados"

                    // Cancellations found in this batch are applied after its files are imported,
                    // so the documents being updated have already been saved.
                    if (UUIDsCancelados.Count > 0)
                    {
                        UpdatagMaestraCancelado(UUIDsCancelados);
                    }

                    #endregion

                    #region "Insertar comprobantes cancelados"
                    // Only received documents get the cancelled-comprobante insert, which uses
                    // everything recorded for the session.
                    if (CFDIType == CLS_SATProcess.CFDIType.Received)
                    {
                        gMaestraSAT_DAL.Save4(gMaestraSAT_DAL.GetComprobanteCancelado(SesionId));
                    }
                    #endregion

                    // When the run's file count reaches the limit, new settings for the same
                    // session are set and the matching import is launched again. The exception
                    // then ends this run. Its message reaches ErrorMssg through the outer catch,
                    // and the finally block checks for it.
                    if (ContFilesProcessed >= MaxFilesForProcess)
                    {
                        CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
                        CLS_SATProcess.CurrentSettings.Id = SesionId;
                        if (CFDIType == CLS_SATProcess.CFDIType.Invoice)
                        {
                            CLS_SATProcess.LaunchImport();
                        }
                        if (CFDIType == CLS_SATProcess.CFDIType.Received)
                        {
                            CLS_SATProcess.LaunchImportReceived();
                        }
                        // Throwing here skips the status refresh and sleep below and goes straight
                        // to the outer catch.
                        throw new Exception(MssgProcessNew);
                    }

                    // The completion flags are refreshed after every batch, so the loop condition
                    // sees the latest download and search state.
                    DataTable dt2 = this.CargarStatusProcesos();
                    TerminoDescargas = Convert.ToBoolean(dt2.Rows[0]["DownloadFinished"]);
                    TerminoBusqueda = Convert.ToBoolean(dt2.Rows[0]["SearchFinished"]);
                    // An empty batch waits 10000 ms (10 seconds) before polling again, so
                    // unfinished downloads are not polled in a tight loop.
                    if (count == 0)
                    {
                        Thread.Sleep(10000);
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                // Any unhandled error, including the hand-off message, is prefixed with the method
                // name and escaped before storing.
                ErrorMssg = string.Format("ImportXMLSAT_Overwrite:{0}", ex.Message).sqlEscape();
            }
            finally
            {
                #region "Finalizando Proceso de Importar"
                // When ErrorMssg contains the hand-off message, the final status update and
                // message logging are skipped, leaving the session to the new run.
                if (!ErrorMssg.Contains(MssgProcessNew))
                {
                    // The import status is always updated at the end of a normal run, with an
                    // empty or non-empty ErrorMssg. A message is also added to the process only
                    // when there was an error.
                    UpdateImportSATProcess(SesionId, (int)CFDIType, ErrorMssg);
                    if (!string.IsNullOrEmpty(ErrorMssg))
                    {
                        CLS_SATProcess_DAL.AddMssgToProcess(SesionId, ErrorMssg);
                    }
                }

                #endregion
            }
        }
        /// <summary>
        /// Rebuilds the six book datasets over the connection string of the given BAL. Each one is
        /// given the condition "1 &gt; 2", which is false for every row. The client and supplier
        /// datasets are both built on "eClient".
        /// </summary>
        private void InicializarBooksAdicionales(CLS_gMaestraSAT_BAL gMaestraBALBooks)
        {
            ClientsDataset = new CLS_BookDataset("eClient", "1 > 2", null, gMaestraBALBooks.ConnectionString);
            SuppliersDataset = new CLS_BookDataset("eClient", "1 > 2", null, gMaestraBALBooks.ConnectionString);
            TrabajadorDataset = new CLS_BookDataset("eEmployee", "1 > 2", null, gMaestraBALBooks.ConnectionString);
            ProductDataset = new CLS_BookDataset("eProduct", "1 > 2", null, gMaestraBALBooks.ConnectionString);
            SupplierProductDataset = new CLS_BookDataset("eProductSupplier", "1 > 2", null, gMaestraBALBooks.ConnectionString);
            TrabajadorProductDataset = new CLS_BookDataset("eProductTrabajador", "1 > 2", null, gMaestraBALBooks.ConnectionString);
        }
        /// <summary>
        /// Builds a new row copied from row i of dt, except the XmlSAT column. NUM_DOC is set to
        /// the 1-based position, so i = 2 gives NUM_DOC 3. The row is returned without being added
        /// to dt, so the caller must add it.
        /// </summary>
        private DataRow AddGenericRow(DataTable dt, int i)
        {
            DataRow row = dt.NewRow();
            foreach (DataColumn c in dt.Columns)
            {
                if (c.ColumnName != "XmlSAT")
                {
                    row[c.ColumnName] = dt.Rows[i][c.ColumnName];
                }

                // NUM_DOC is checked after the copy, so its copied value is always replaced by i +
                // 1.
                if (c.ColumnName == "NUM_DOC")
                {
                    row[c.ColumnName] = i + 1;
                }
            }

            return row;
        }
        /// <summary>
        /// Valida el si el xml es correcto,si devuelve false no se importara este xml
        /// </summary>
        /// <param name="XmlFullPath"></param>
        /// <returns></returns>
        public bool IsXmlValid(string XmlFullPath)
        {
            try
            {
                DataSet dsXmlFraactura = new DataSet();
                // The counter is reset before every load so that the renaming in
                // Relations_CollectionChanged starts from 0 for each file.
                DataSetCounter = 0;
                // Each relation that ReadXml infers fires this handler. The handler renames the
                // child table, so repeated nested element names get distinct table names.
                dsXmlFraactura.Relations.CollectionChanged += new
                System.ComponentModel.CollectionChangeEventHandler(Relations_CollectionChanged);
                dsXmlFraactura.ReadXml(XmlFullPath);
                // The DataSet is used only to test whether the file loads, so it is disposed at
                // once.
                dsXmlFraactura.Dispose();
                return true;
            }
            catch (Exception ex)
            {
                // Load errors whose text contains "cannot add a column named" or
                // "informacionaduanera" still count as valid. The check is case-insensitive
                // because the message is lower-cased. Any other error rejects the file.
                if (ex.Message.ToString().ToLower().Contains("cannot add a column named"))
                {
                    return true;
                }
                if (ex.Message.ToString().ToLower().Contains("informacionaduanera"))
                {
                    return true;
                }

                return false;
            }
        }

        /// <summary>
        /// Appends the current counter to the child table name and the relation name, then
        /// increments it. For example, a child "Concepto" with counter 0 becomes "Concepto0", and
        /// the next relation gets suffix 1.
        /// </summary>
        private void Relations_CollectionChanged(object sender, EventArgs e)
        {
            System.Data.DataRelation relation = (System.Data.DataRelation)(((System.ComponentModel.CollectionChangeEventArgs)e).Element);
            relation.ChildTable.TableName = relation.ChildTable.TableName + DataSetCounter.ToString();
            relation.RelationName = relation.RelationName + DataSetCounter.ToString();
            DataSetCounter++;
        }

        /// <summary>
        /// On a query failure the original exception is passed on to the caller, and the outer
        /// catch handles it.
        /// </summary>
        private DataTable CargarStatusProcesos()
        {
            // The DataTable is replaced by the query result, so the empty instance is returned
            // only if assignment never happens.
            DataTable dt = new DataTable();
            try
            {
                // The query selects the completion flags, the six auto-import options, Overwrite,
                // the date range and KeepFiles from the SATProcess row of the current SesionId.
                // Callers read only the first row.
                string sql = string.Format("SELECT SearchFinished," +
                        "DownloadFinished," +
                        "ImportClients,ImportSuppliers,ImportProducts,ImportEmployes,ImportSuplierProduct,ImportEmployesProduct,Overwrite,InitialDate,FinalDate,KeepFiles" +
                        " FROM {0} WHERE ProcessId={1}", "SATProcess", SesionId);
                dt = SqlHelper.ExecuteDatatable(sql, this.ConnectionString);
                return dt;
            }
            catch (Exception)
            {
                throw;
            }
        }
        #endregion
    }
}
