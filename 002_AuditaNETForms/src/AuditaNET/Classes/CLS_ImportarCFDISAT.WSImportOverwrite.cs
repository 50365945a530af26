/*
 * Imports a folder of downloaded CFDI XML files into the database, then runs the automatic catalog
 * import once at the end. WS_ImportOverwrite resolves the target table names, splits the folder's
 * XML files into batches of up to 2000, and handles each file in turn. Version 4.0 files are set
 * aside; 3.3 and 3.2 files are parsed and saved through Save2, once per document or once per
 * payment or payroll entry. After each file, a finally block deletes the source or moves it to
 * ERRORES_IMPORTAR, records the result, and writes one log entry. AddRowOmiteNomina appends a "No
 * Permitido" row to the shared dtImported table, building its schema on first use.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Ionic.Zip;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA.BackgroundTask;
using CFDLib.Entities.Complementos.Nomina12;
using CFDLib.Entities;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using cfdv3_3 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using cfdv3_2 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2;

namespace AuditaNET.Classes
{
    partial class CLS_ImportarCFDISAT
    {
        #region -:: WS_ImportOverwrite ::-
        /// <summary>
        /// Returns an empty string when the run finishes, or the exception message if something
        /// outside the per-file handling fails. Errors in a single file are caught per file,
        /// logged, and do not stop the run. PathXMLs, WSSolicitudInfo and ConfGeneralBAL are used
        /// without checks, so they must be set before this is called.
        /// </summary>
        string WS_ImportOverwrite()
        {
            try
            {
                // True when the license serial contains this exact text. When true, the addenda
                // order-number table is resolved and read, and the flag is passed on to
                // SATProcessDAL and gMaestraBAL.
                var isMisatix = PROCNASA.GLOBAL.CONFIG.LicenseSerial.Contains("PACC-AR00-0000-000");

                // These complement holders start as empty objects. Each one is replaced only on
                // the branches below that read that complement: the addenda only when isMisatix,
                // the food-voucher complement for every parsed file, and the fuel statement only
                // when the configuration enables it.
                CLS_AddendaNumOrden_Info addendaNumOrdenInfo = new CLS_AddendaNumOrden_Info();
                CLS_ValesDeDespensa_Info valesDeDespensaInfo = new CLS_ValesDeDespensa_Info();
                CLS_EstadoDeCuentaCombustibleInfo estadoDeCuentaCombustibleInfo = new CLS_EstadoDeCuentaCombustibleInfo();

                // MssgGeneral is overwritten at each phase of the run, such as loading the
                // directory, reading the XMLs and the catalog import.
                MssgGeneral = "Iniciando importación...";
                // Uses the book connection string. The finally block below saves exactly one log
                // entry per file through this instance.
                CLS_Bitacora_BAL BitacoraBAL = new CLS_Bitacora_BAL()
                {
                    ConnectionString = PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK
                };
                // Its IsNullEstadoDeCuentaCombustible flag is set to true below when the fuel
                // statement cannot be read. Nothing in this method sets it back to false.
                CLS_SATProcess_DAL SATProcessDAL = new CLS_SATProcess_DAL()
                {
                    IsMISATIX = isMisatix
                };
                CLS_BitacoraInfo bitacoraInfo = new CLS_BitacoraInfo();
                CLS_gMaestraInfo gMaestraInfo = new CLS_gMaestraInfo();
                CLS_gMaestraSAT_BAL gMaestraBAL = new CLS_gMaestraSAT_BAL();
                gMaestraBAL.SetIsMisatix(isMisatix);
                // This instance makes every Save2 call. The table-name lookups below go through
                // gMaestraDAl instead.
                CLS_gMaestraSAT_DAL gMaestraDAL = new CLS_gMaestraSAT_DAL();
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                // The company info is given to each per-file XML reader and to UtilImport.
                CLS_CompaniaInfo CompaniaInfo = CompaniaBAL.GetCompaniaInfo();
                string versionComprobante = string.Empty;
                // The configuration is loaded here and loaded again at the start of every batch.
                // Each batch therefore sees the current EstadoDeCuentaCombustible setting.
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                
                // The default groupings and the company list are loaded once and handed to the
                // validating XML reader for every file.
                List<CLS_AgrupacionesInfo> AgrupacionesList = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();
                List<CLS_CompConInfo> CompanyList = new CLS_ComConBAL().GetEntityObjects();

                // The request's import flags are copied into class fields before any file is
                // processed.
                AutoImmportClient = WSSolicitudInfo.ImportClients;
                AutoImmportSupplier = WSSolicitudInfo.ImportSuppliers;
                AutoImmportTrabajador = WSSolicitudInfo.ImportEmployes;
                AutoImmportProduct = WSSolicitudInfo.ImportProducts;
                AutoImportSupplierProduct = WSSolicitudInfo.ImportSuplierProduct;
                AutoImportTrabajadorProduct = WSSolicitudInfo.ImportEmployesProduct;
                // When false, a source file that imported successfully, or that already existed,
                // is deleted after processing. Failed files are moved to the error folder in
                // either case.
                bool KeepFiles = WSSolicitudInfo.KeepFiles;

                // UtilImport gets the same six flags. ReadXML feeds it once per saved document,
                // and ImportData runs once after all batches.
                UtilImport = new CLS_UtilImport
                {
                    CallBack = new CLS_BackgroundCallBack(),
                    CompanyInfo = CompaniaInfo,
                    ImportClient = WSSolicitudInfo.ImportClients,
                    ImportProduct = WSSolicitudInfo.ImportProducts,
                    ImportSupplier = WSSolicitudInfo.ImportSuppliers,
                    ImportSupplierProduct = WSSolicitudInfo.ImportSuplierProduct,
                    ImportEmployee = WSSolicitudInfo.ImportEmployes,
                    ImportEmployeeConcept = WSSolicitudInfo.ImportEmployesProduct
                };

                // These two lookups resolve the tax tables that get passed to Save2 further down.
                string headerImpTrasladosTableName = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosTraslados");
                string headerImpRetencionesTableName = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosRetenciones");
                // The table names do not change from file to file, so they are resolved once here
                // and passed to every Save2 call.
                var tbl_ComprobanteSATENC = gMaestraDAl.GetHeaderTableName("gComprobanteSATENC");
                var tbl_ComprobanteSATENCDetail = gMaestraDAl.GetDetailTableName("gComprobanteSATENC");
                var tbl_PagoSAT = gMaestraDAl.GetHeaderTableName("ComplementosPagosPagoSAT");
                var tbl_DoctoRelaSAT = gMaestraDAl.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
                var tbl_PagosImpSAT = gMaestraDAl.GetHeaderTableName("ComplementosPagosImpuestosSAT");
                var tbl_PagosRetenidosSAT = gMaestraDAl.GetHeaderTableName("ComplementosPagosRetencionSAT");
                var tbl_PagosTrasladosSAT = gMaestraDAl.GetHeaderTableName("ComplementosPagosTrasladoSAT");
                var tbl_ComprobanteSATNomina = gMaestraDAl.GetHeaderTableName("gRecibosSAT");
                var tbl_CompExteriorSAT = gMaestraDAl.GetHeaderTableName("ComercioExteriorSAT");
                var tbl_CompExteriorMercanciaSAT = gMaestraDAl.GetHeaderTableName("ComercioExteriorMercanciaSAT");
                var tbl_CompExteriorMercanciaDescEspecificaSAT = gMaestraDAl.GetHeaderTableName("MercanciaDescripcionEspecificaSAT");
                var tbl_ImpuestoProducto = gMaestraDAl.GetHeaderTableName("Aud_ImpuestoProducto");

                // Stays empty unless isMisatix. Only the single-save path passes it, together with
                // the addenda info.
                var tbl_AddendaNumOrdenSAT = string.Empty;
                if (isMisatix)
                {
                    tbl_AddendaNumOrdenSAT = gMaestraDAl.GetHeaderTableName("AddendaNumOrdenSAT");
                }

                var tbl_ValesdeDespensaSAT = gMaestraDAl.GetHeaderTableName("ValesDeDespensaSAT");
                var tbl_ValesdeDespensaSATDetail = gMaestraDAl.GetDetailTableName("ValesDeDespensaSAT");
                var tbl_EstadoDeCuentaCombustibleSAT = gMaestraDAl.GetHeaderTableName("EstadoDeCuentaCombustibleSAT");

                MssgGeneral = "Cargando información de directorio...";
                // Only XML files directly inside PathXMLs are picked up. Subfolders, including
                // ERRORES_IMPORTAR, are not searched.
                var directory = new DirectoryInfo(PathXMLs);
                // The directory is listed once, so the count and the iteration match.
                var xmlFiles = directory.GetFiles("*.xml");
                var fileCount = xmlFiles.Count();
                // results holds the batches. j counts files in the open batch, and fileCount2
                // counts files across all batches.
                var results = new List<List<string>>();
                var newList = new List<string>();
                int j = 0;
                int fileCount2 = 0;
                foreach (var item in xmlFiles)
                {
                    newList.Add(item.FullName);
                    fileCount2++;
                    j++;
                    // Batches are closed at 2000 files, or when the running count reaches the
                    // total counted above. For example, 4500 files give batches of
                    // 2000, 2000 and 500. With zero files, results stays empty and only the
                    // catalog import runs.
                    if (j == 2000 || fileCount2 == fileCount)
                    {
                        results.Add(newList);
                        newList = new List<string>();
                        j = 0;
                    }
                }

                // Progress step per file. For example, 400 files give 0.25 per file. With zero
                // files the divisor becomes 1, which avoids a division by zero.
                ProgressAmount = 100d / (fileCount > 0 ? fileCount : 1d);
                ProgressCounterBack = ProgressImport;

                // InicializarBooksAdicionales runs before each batch. With 4500 files it runs
                // three times.
                foreach (List<string> result in results)
                {
                    InicializarBooksAdicionales(gMaestraBAL);

                    MssgGeneral = "Leyendo los XMLs descargados...";
                    ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                    foreach (string info in result)
                    {
                        // The counter keeps going across batches, so the status text reads like
                        // "2001 de 4500" in the second batch.
                        ContFilesProcessed++;
                        string msgError = string.Empty;
                        // Set to false only when the file is missing. In that case the finally
                        // block skips moving or deleting the file and only records the failure.
                        bool isCandeteErrores = true;
                        // Passed by ref to Save2 and written to the log entry. It stays 0 when no
                        // save ran.
                        int idgMaestra = 0;
                        // Starts as null, so the finally block can tell whether the file was read
                        // at all before a failure.
                        gMaestraInfo = null;
                        
                        try
                        {
                            // This first read only detects the document version. A second reader
                            // below does the full parse.
                            CLS_IoXML_BAL IoXMLBAL = new CLS_IoXML_BAL()
                            {
                                FacturakInfo = CompaniaInfo
                            };
                            gMaestraInfo = new CLS_gMaestraInfo();
                            gMaestraInfo.XML = IoXMLBAL.ReadTextFile(info);

                            versionComprobante = gMaestraBAL.GetVersionComprobante(gMaestraInfo.XML);
                            // Takes the text between the last backslash and the last dot of the
                            // path. For example, "C:\xml\ABC.xml" gives "ABC". UUIDFile keeps this
                            // file-based name, which is used for the error-folder copy and the log
                            // file name.
                            UUIDActivo = info.Substring(info.LastIndexOf(@"\") + 1, info.LastIndexOf(".") - info.LastIndexOf(@"\") - 1);
                            UUIDFile = UUIDActivo;
                            // Anything other than 4.0 is parsed here. A 4.0 file skips this block
                            // and is handled at the check further down.
                            if (versionComprobante != "4.0")
                            {

                                if (!File.Exists(info))
                                {
                                    isCandeteErrores = false;
                                    throw new Exception("Por error del SAT, el archivo no se descargó.");
                                }

                                // Builds status text such as "3 de 4500 [ABC]". The file name is
                                // upper-cased.
                                MssgByXML = string.Format("{1} de {2} [{0}]", UUIDFile.ToUpper(), ContFilesProcessed, fileCount);

                                // Progress advances only for files that get past the existence
                                // check. 4.0 files do not advance it.
                                IncrementProgress();
                                bitacoraInfo = new CLS_BitacoraInfo();

                                // This reader carries the configuration and lists used while
                                // parsing. After parsing, the tax, payment and foreign-trade lists
                                // are read back through its Get methods.
                                CLS_IoXML_BAL IoXML = new CLS_IoXML_BAL()
                                {
                                    FacturakInfo = CompaniaInfo,
                                    GralConfig = ConfGeneralInfo,
                                    AgrupacionesList = AgrupacionesList,
                                    CompanyList = CompanyList
                                };

                                // When IsValid is false, nothing is saved and msgError stays
                                // empty. The finally block then treats the file as done: it
                                // deletes it unless KeepFiles, sets no result, and logs "OK".
                                if (IoXML.IsValid(info))
                                {
                                    gMaestraInfo = new CLS_gMaestraInfo();
                                    gMaestraInfo.XML = IoXML.ReadTextFile(info);
                                    // Builds a base comprobante object from the header info. The
                                    // version-specific call below fills it in further.
                                    CLS_gComprobanteInfo gComprobanteInfo = CLS_IoXML_BAL.CreategComprobanteObject(null, gMaestraInfo, 0);
                                    cfdv3_3.Comprobante comprobante33 = new cfdv3_3.Comprobante();
                                    cfdv3_2.Comprobante comprobante32 = new cfdv3_2.Comprobante();
                                    // "3.3" takes the 3.3 path. Any other value, such as "3.2", is
                                    // loaded with the 3.2 schema.
                                    var version = gMaestraBAL.GetVersionComprobante(gMaestraInfo.XML);
                                    if (version == "3.3")
                                    {
                                        // The order matters: load the file, extract the header
                                        // info into gMaestraInfo and bitacoraInfo, set local and
                                        // ISH taxes, then build the comprobante object from the
                                        // same parsed document.
                                        comprobante33 = cfdv3_3.Comprobante.LoadFromFile(info);
                                        gMaestraInfo = IoXML.GetXMLInfo3_3(gMaestraInfo, comprobante33, bitacoraInfo);
                                        IoXML.SetRetencionesLocales33(comprobante33);

                                        //Establecemos los impuestos a nivel cabecera, comprobantes 3.3
                                        IoXML.SetImpuestoISH(ref gMaestraInfo, comprobante33);

                                        IoXML.SetTrasladosLocales33(comprobante33);
                                        gComprobanteInfo = IoXML.CreategComprobanteObject3_3(gComprobanteInfo, comprobante33, info);

                                        // From here on, results are recorded under the document's
                                        // own UUID instead of the file name.
                                        UUIDActivo = gMaestraInfo.uuid;
                                        if (isMisatix)
                                        {
                                            addendaNumOrdenInfo = GetAddendanumOrden(gMaestraInfo, new CLS_AddendaNumOrden_Info());
                                        }
                                        valesDeDespensaInfo = GetComplementoValesDeDespensa(gMaestraInfo);
                                        // The fuel statement is read only when the configuration
                                        // enables it. A null result is flagged on SATProcessDAL.
                                        if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                        {
                                            estadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(gMaestraInfo);
                                            if (estadoDeCuentaCombustibleInfo == null)
                                            {
                                                SATProcessDAL.IsNullEstadoDeCuentaCombustible = true;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        comprobante32 = cfdv3_2.Comprobante.LoadFromFile(info);
                                        // Mirrors the 3.3 branch, using the 3.2 extractors and the
                                        // 3.2 schema.
                                        gMaestraInfo = IoXML.GetXMLInfo(gMaestraInfo, comprobante32, bitacoraInfo);

                                        //Establecemos los impuestos a nivel cabecera, comprobantes 3.2
                                        IoXML.SetImpuestoISH(ref gMaestraInfo, comprobante32);

                                        IoXML.SetTrasladosLocales32(comprobante32);
                                        gComprobanteInfo = CLS_IoXML_BAL.CreategComprobanteObject(gComprobanteInfo, comprobante32, info);

                                        UUIDActivo = gMaestraInfo.uuid;
                                        if (isMisatix)
                                        {
                                            addendaNumOrdenInfo = GetAddendanumOrden(gMaestraInfo, new CLS_AddendaNumOrden_Info());
                                        }
                                        valesDeDespensaInfo = GetComplementoValesDeDespensa(gMaestraInfo);
                                        if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                        {
                                            estadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(gMaestraInfo);
                                            if (estadoDeCuentaCombustibleInfo == null)
                                            {
                                                SATProcessDAL.IsNullEstadoDeCuentaCombustible = true;
                                            }
                                        }
                                    }
                                    // The row is added before any save, so it is already present
                                    // even if a Save2 call below throws.
                                    AddRowToImported(gMaestraInfo);
                                    // These lists come from the parse above. A non-empty payment
                                    // list sends the file to the split-save path.
                                    List<CLS_ImpuestosTrasladosInfo> impuestosTrasladadosInfoList = IoXML.GetImpuestosTrasladados();
                                    List<CLS_ImpuestosRetencionesInfo> impuestosRetenidosInfoList = IoXML.GetImpuestosRetenidos();
                                    List<CLS_PagoSATInfo> PagosLista = IoXML.GetPagos();
                                    List<CLS_ComercioExteriorSATInfo> comExtInfoList = IoXML.GetComercioExteriorList();

                                    // The payroll lists start empty. If they stay empty and there
                                    // are no payments, the document is saved once.
                                    CLS_ReciboSAT_BAL ReciboBAL = new CLS_ReciboSAT_BAL();
                                    cfdv3_2.Comprobante comprobante32x = new cfdv3_2.Comprobante();

                                    List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> nominaEntityList = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();
                                    CFDLib.Entities.NominaEntity nominaCFDIEntity = new CFDLib.Entities.NominaEntity();
                                    List<CFDLib.Entities.NominaEntity> nominaCFDIEntityList = new List<CFDLib.Entities.NominaEntity>();

                                    //Si es aplica a Recibo de Nominas, se generan las marcas correspondientes
                                    if (gMaestraInfo.Origen == "Recibos de Nómina")
                                    {

                                        // The payroll builders take a cfdv3_2.Comprobante, so for
                                        // 3.3 a 3.2 object is assembled from the 3.3 fields. The
                                        // complement XML is carried over as is, and the receiver
                                        // address is filled with empty strings.
                                        if (version == "3.3")
                                        {
                                            comprobante32x.Complemento = new cfdv3_2.ComprobanteComplemento();
                                            comprobante32x.Complemento.Any = comprobante33.Complemento.Any;
                                            comprobante32x.Emisor = new cfdv3_2.ComprobanteEmisor();
                                            comprobante32x.Emisor.rfc = comprobante33.Emisor.Rfc;
                                            comprobante32x.Emisor.nombre = comprobante33.Emisor.Nombre;
                                            comprobante32x.Receptor = new cfdv3_2.ComprobanteReceptor();
                                            comprobante32x.Receptor.rfc = comprobante33.Receptor.Rfc;
                                            comprobante32x.Receptor.nombre = comprobante33.Receptor.Nombre;

                                            comprobante32x.Receptor.Domicilio = new cfdv3_2.t_Ubicacion();
                                            comprobante32x.Receptor.Domicilio.calle = "";
                                            comprobante32x.Receptor.Domicilio.noExterior = "";
                                            comprobante32x.Receptor.Domicilio.noInterior = "";
                                            comprobante32x.Receptor.Domicilio.referencia = "";
                                            comprobante32x.Receptor.Domicilio.colonia = "";
                                            comprobante32x.Receptor.Domicilio.localidad = "";
                                            comprobante32x.Receptor.Domicilio.municipio = "";
                                            comprobante32x.Receptor.Domicilio.estado = "";
                                            comprobante32x.Receptor.Domicilio.pais = "";
                                            comprobante32x.Receptor.Domicilio.codigoPostal = "";

                                            comprobante32x.serie = comprobante33.Serie;
                                            comprobante32x.folio = comprobante33.Folio;
                                            comprobante32x.Moneda = comprobante33.Moneda;
                                            comprobante32x.TipoCambio = comprobante33.TipoCambio.ToString();
                                            comprobante32x.metodoDePago = comprobante33.MetodoPago;
                                            comprobante32x.condicionesDePago = comprobante33.CondicionesDePago;
                                            comprobante32x.formaDePago = comprobante33.FormaPago;
                                            comprobante32x.subTotal = comprobante33.SubTotal;
                                            comprobante32x.total = comprobante33.Total;


                                            comprobante32x.Conceptos = new List<cfdv3_2.ComprobanteConcepto>();
                                            foreach (var cpo in comprobante33.Conceptos)
                                            {
                                                cfdv3_2.ComprobanteConcepto concepto = new cfdv3_2.ComprobanteConcepto();
                                                concepto.cantidad = cpo.Cantidad;
                                                concepto.descripcion = cpo.Descripcion;
                                                concepto.importe = cpo.Importe;
                                                concepto.noIdentificacion = cpo.NoIdentificacion;
                                                // The 3.2 unit field is filled from the 3.3
                                                // ClaveUnidad.
                                                concepto.unidad = cpo.ClaveUnidad;
                                                concepto.valorUnitario = cpo.ValorUnitario;
                                                comprobante32x.Conceptos.Add(concepto);
                                            }
                                            comprobante32x.Conceptos[0].descripcion = comprobante33.Conceptos[0].Descripcion;
                                        }
                                        else
                                        {
                                            // A 3.2 document is already in the form the payroll
                                            // builders take.
                                            comprobante32x = comprobante32;
                                        }
                                        DataSet ds = new DataSet();
                                        // DataSet.ReadXml infers its tables from element names, so
                                        // the payroll complement appears as a "Nomina" table. If
                                        // that table, its rows or its Version column is absent,
                                        // both payroll lists stay empty.
                                        ds.ReadXml(info);
                                        if (ds != null)
                                        {
                                            if (ds.Tables.Contains("Nomina"))
                                            {
                                                if (ds.Tables["Nomina"].Rows.Count > 0)
                                                {
                                                    if (ds.Tables["Nomina"].Columns.Contains("Version"))
                                                    {
                                                        // Version "1.2" is built from the DataSet. Any other
                                                        // version is built by the older builder from the
                                                        // file path.
                                                        if (ds.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                                        {

                                                            nominaEntityList = ReciboBAL.CreateNomina12Object3_3_List(ds,comprobante32x);
                                                        }
                                                        else
                                                        {
                                                            nominaCFDIEntityList = ReciboBAL.CreateNominaObject_List(info, comprobante32x);
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                    //Si no se indica ningún pago, se guardan normalmente, 
                                    //si se indica algún pago, se requieren hacer los respectivos guardados 
                                    if (PagosLista.Count == 0 && nominaEntityList.Count == 0 && nominaCFDIEntityList.Count == 0)
                                    {
                                        // Single-save path. It is the only one that passes the
                                        // addenda, food-voucher and fuel statement data and their
                                        // tables. A non-empty returned message is turned into an
                                        // exception and ends up as this file's error.
                                        var resultadoMessage = gMaestraDAL.Save2(gMaestraInfo, gComprobanteInfo, impuestosTrasladadosInfoList, impuestosRetenidosInfoList,
                                    headerImpTrasladosTableName, headerImpRetencionesTableName, tbl_ComprobanteSATENC, tbl_ComprobanteSATENCDetail, tbl_ImpuestoProducto,
                                    tbl_PagoSAT, tbl_DoctoRelaSAT, tbl_PagosImpSAT, tbl_PagosRetenidosSAT, tbl_PagosTrasladosSAT, ref idgMaestra, PagosLista, nominaEntityList, tbl_ComprobanteSATNomina, comprobante32x, nominaCFDIEntity, comExtInfoList,
                                        tbl_CompExteriorSAT, tbl_CompExteriorMercanciaSAT, tbl_CompExteriorMercanciaDescEspecificaSAT, addendaNumOrdenInfo, tbl_AddendaNumOrdenSAT, valesDeDespensaInfo, tbl_ValesdeDespensaSAT,
                                        tbl_ValesdeDespensaSATDetail, estadoDeCuentaCombustibleInfo, tbl_EstadoDeCuentaCombustibleSAT);
                                        if (!string.IsNullOrEmpty(resultadoMessage))
                                        {
                                            throw new Exception(resultadoMessage);
                                        }
                                    }
                                    else
                                    {
                                        //Por cada pago se debe guardar un registro, se almacena el UUID original para despues agregarle la secuencia que corresponda
                                        var uuidOriginal = gMaestraInfo.uuid;
                                        // The XML is kept so it can be restored after each split
                                        // loop, because only the first saved entry carries it.
                                        var xmlOriginal = gMaestraInfo.XML;
                                        if (PagosLista.Count > 0)
                                        {
                                            for (int i = 0; i < PagosLista.Count; i++)
                                            {
                                                List<CLS_PagoSATInfo> PagosListaX = new List<CLS_PagoSATInfo>();
                                                PagosListaX.Add(PagosLista[i]);
                                                // The first entry keeps the original UUID and XML.
                                                // Later entries get a "-i" suffix and a null XML.
                                                // For example, three payments are saved as U, U-1
                                                // and U-2, and only U stores the XML.
                                                if (i > 0)
                                                {
                                                    gMaestraInfo.XML = null;
                                                    gMaestraInfo.uuid = string.Format("{0}-{1}", uuidOriginal, i.ToString());
                                                    gComprobanteInfo.UUID = string.Format("{0}-{1}", uuidOriginal, i.ToString());
                                                }
                                                // Each call receives a one-element payment list, so
                                                // each saved record holds a single payment. The
                                                // addenda, food-voucher and fuel arguments are
                                                // passed as null or empty strings here.
                                                var resultado = gMaestraDAL.Save2(gMaestraInfo, gComprobanteInfo, impuestosTrasladadosInfoList, impuestosRetenidosInfoList,
                                                headerImpTrasladosTableName, headerImpRetencionesTableName, tbl_ComprobanteSATENC, tbl_ComprobanteSATENCDetail, tbl_ImpuestoProducto,
                                                tbl_PagoSAT, tbl_DoctoRelaSAT, tbl_PagosImpSAT, tbl_PagosRetenidosSAT, tbl_PagosTrasladosSAT, ref idgMaestra, PagosListaX, nominaEntityList, tbl_ComprobanteSATNomina, comprobante32x, nominaCFDIEntity, comExtInfoList,
                                        tbl_CompExteriorSAT, tbl_CompExteriorMercanciaSAT, tbl_CompExteriorMercanciaDescEspecificaSAT, null, "", null, "", "", null, "");
                                                if (!string.IsNullOrEmpty(resultado))
                                                {
                                                    throw new Exception(resultado);
                                                }
                                            }
                                        }
                                        // Restores the XML nulled in the loop, so the next group's
                                        // first entry and the catalog read below see it again.
                                        if (string.IsNullOrEmpty(gMaestraInfo.XML))
                                        {
                                            gMaestraInfo.XML = xmlOriginal;
                                        }
                                        if (nominaEntityList.Count > 0)
                                        {
                                            // Payroll 1.2 entries follow the same
                                            // one-entry-per-save scheme, each wrapped in its own
                                            // one-element list.
                                            for (int i = 0; i < nominaEntityList.Count; i++)
                                            {
                                                List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> nominaEntityList2x = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();
                                                nominaEntityList2x.Add(nominaEntityList[i]);
                                                if (i > 0)
                                                {
                                                    gMaestraInfo.XML = null;
                                                    gMaestraInfo.uuid = string.Format("{0}-{1}", uuidOriginal, i.ToString());
                                                    gComprobanteInfo.UUID = string.Format("{0}-{1}", uuidOriginal, i.ToString());
                                                }
                                                var resultado = gMaestraDAL.Save2(gMaestraInfo, gComprobanteInfo, impuestosTrasladadosInfoList, impuestosRetenidosInfoList,
                                                headerImpTrasladosTableName, headerImpRetencionesTableName, tbl_ComprobanteSATENC, tbl_ComprobanteSATENCDetail, tbl_ImpuestoProducto,
                                                tbl_PagoSAT, tbl_DoctoRelaSAT, tbl_PagosImpSAT, tbl_PagosRetenidosSAT, tbl_PagosTrasladosSAT, ref idgMaestra, PagosLista, nominaEntityList2x, tbl_ComprobanteSATNomina, comprobante32x, nominaCFDIEntity, comExtInfoList,
                                        tbl_CompExteriorSAT, tbl_CompExteriorMercanciaSAT, tbl_CompExteriorMercanciaDescEspecificaSAT, null, "", null, "", "", null, "");
                                                if (!string.IsNullOrEmpty(resultado))
                                                {
                                                    throw new Exception(resultado);
                                                }
                                            }
                                        }
                                        if (string.IsNullOrEmpty(gMaestraInfo.XML))
                                        {
                                            gMaestraInfo.XML = xmlOriginal;
                                        }
                                        if (nominaCFDIEntityList.Count > 0)
                                        {
                                            // Older payroll entries are passed directly as the
                                            // single entity argument. The empty nominaCFDIEntity
                                            // placeholder is used by all the other calls.
                                            for (int i = 0; i < nominaCFDIEntityList.Count; i++)
                                            {
                                                if (i > 0)
                                                {
                                                    gMaestraInfo.XML = null;
                                                    gMaestraInfo.uuid = string.Format("{0}-{1}", uuidOriginal, i.ToString());
                                                    gComprobanteInfo.UUID = string.Format("{0}-{1}", uuidOriginal, i.ToString());
                                                }
                                                var resultadoMessage = gMaestraDAL.Save2(gMaestraInfo, gComprobanteInfo, impuestosTrasladadosInfoList, impuestosRetenidosInfoList,
                                                headerImpTrasladosTableName, headerImpRetencionesTableName, tbl_ComprobanteSATENC, tbl_ComprobanteSATENCDetail, tbl_ImpuestoProducto,
                                                tbl_PagoSAT, tbl_DoctoRelaSAT, tbl_PagosImpSAT, tbl_PagosRetenidosSAT, tbl_PagosTrasladosSAT, ref idgMaestra, PagosLista, nominaEntityList, tbl_ComprobanteSATNomina, comprobante32x, nominaCFDIEntityList[i], comExtInfoList,
                                        tbl_CompExteriorSAT, tbl_CompExteriorMercanciaSAT, tbl_CompExteriorMercanciaDescEspecificaSAT, null, "", null, "", "", null, "");
                                                if (!string.IsNullOrEmpty(resultadoMessage))
                                                {
                                                    throw new Exception(resultadoMessage);
                                                }
                                            }
                                        }
                                        if (string.IsNullOrEmpty(gMaestraInfo.XML))
                                        {
                                            gMaestraInfo.XML = xmlOriginal;
                                        }
                                    }
                                    // Catalog data is collected only for documents whose XML is
                                    // present and only when at least one import flag is on.
                                    if (!string.IsNullOrEmpty(gMaestraInfo.XML))
                                    {
                                        if (UtilImport.ImportClient || UtilImport.ImportProduct || UtilImport.ImportSupplier || UtilImport.ImportSupplierProduct || UtilImport.ImportEmployee || UtilImport.ImportEmployeeConcept)
                                        {
                                            UtilImport.ReadXML(gMaestraInfo.XML, 0);
                                        }
                                    }

                                    // Reached only when the parse and every save succeeded.
                                    SetResultToImported(UUIDActivo, "OK", true);
                                }
                            } // fin del if que evita procesar versiones diferentes de 4.0
                            // A 4.0 file gets an error message, so the finally block moves it to
                            // the error folder. Its uuid comes from the file name, since it was
                            // never parsed.
                            if (versionComprobante == "4.0")
                            {
                                msgError = "Version CFDI 4.0";
                                gMaestraInfo.uuid = UUIDActivo;
                            }
                        }
                        catch (Exception ex)
                        {
                            // Any failure, including a non-empty Save2 message, becomes this
                            // file's error. The loop then continues with the next file.
                            msgError = ex.Message;
                        }
                        finally
                        {
                            if (isCandeteErrores)
                            {
                                // The error folder is created inside PathXMLs on first need.
                                string pathX = string.Format("{0}\\ERRORES_IMPORTAR\\", PathXMLs);
                                if (!Directory.Exists(pathX))
                                {
                                    Directory.CreateDirectory(pathX);
                                }
                                // UUIDFile is set from the file name before the version check,
                                // so a 4.0 file keeps its own name here.
                                string path = Path.Combine(pathX, string.Format("{0}.xml",UUIDFile));
                                // File.Move throws if the destination already exists, so an
                                // earlier copy with the same name is deleted first.
                                if (File.Exists(path))
                                {
                                    File.Delete(path);
                                }
                                // A document that already exists counts as handled, like a
                                // success. Its source is deleted unless KeepFiles, and it is not
                                // moved.
                                if (string.IsNullOrEmpty(msgError) || msgError == "El comprobante ya existe")
                                {
                                    if (!KeepFiles && File.Exists(info))
                                    {
                                        File.Delete(info);
                                    }
                                }
                                else
                                {
                                    if (File.Exists(info))
                                    {
                                        File.Move(info, path);
                                    }
                                }
                                // A duplicate keeps its plain message, so the comparison below
                                // still matches it and records it as a success.
                                if (!string.IsNullOrEmpty(msgError))
                                {
                                    if (msgError != "El comprobante ya existe")
                                    {
                                        // The error-folder path is appended for the log and the
                                        // grid below.
                                        msgError = $"{msgError} [{path}]";
                                    }
                                }
                                if (!string.IsNullOrEmpty(msgError))
                                {
                                    // Passes true only for duplicates. An empty message sets
                                    // nothing here, because success was already recorded after the
                                    // saves.
                                    SetResultToImported(UUIDActivo, msgError, msgError == "El comprobante ya existe");
                                }
                            }
                            else
                            {
                                // Missing-file case: the result is recorded as failed with the
                                // message, and no file is moved.
                                SetResultToImported(UUIDActivo, msgError, false);
                            }
                            // A log entry is written for every file, whatever the outcome.
                            bitacoraInfo = new CLS_BitacoraInfo();
                            bitacoraInfo.Message = string.IsNullOrEmpty(msgError) ? "OK" : msgError;
                            bitacoraInfo.Evento = "Importación";
                            // The log uses the file-based name, not the document UUID.
                            bitacoraInfo.FileName = string.Format("{0}.xml", UUIDFile);
                            bitacoraInfo.FullFileName = info;
                            bitacoraInfo.FechaImportacion = DateTime.Now;

                            if (gMaestraInfo != null)
                            {
                                // Stores the XML only when it is present and the uuid is at most
                                // 36 characters, the length of a standard UUID. A suffixed uuid
                                // such as "<uuid>-1" is 38 characters, so split documents are
                                // logged without their XML.
                                bitacoraInfo.XML = gMaestraInfo == null ? "" :
                                    string.IsNullOrEmpty(gMaestraInfo.XML) ? "" : 
                                    !string.IsNullOrEmpty(gMaestraInfo.uuid) && gMaestraInfo.uuid.Length > 36 ? "" : gMaestraInfo.XML;

                                bitacoraInfo.Origen = string.IsNullOrEmpty(gMaestraInfo.Origen) ? "Desconocido" : gMaestraInfo.Origen;
                            }
                            else
                            {
                                // gMaestraInfo is null only if the failure happened before it was
                                // created.
                                bitacoraInfo.XML = "";
                                bitacoraInfo.Origen = "Desconocido";
                            }
                            bitacoraInfo.FechaDeEvento = DateTime.Now;
                            bitacoraInfo.Usuario = PROCNASA.GLOBAL.gUsuario.Login;
                            bitacoraInfo.SolicitudId = WSSolicitudInfo.Id;
                            bitacoraInfo.IdgMaestra = idgMaestra;
                            BitacoraBAL.Save(bitacoraInfo);
                        }
                    }
                }
                // Runs once after all batches, even when the folder had no XML files.
                MssgGeneral = "Alta automática de catálogos...";
                UtilImport.ImportData();
                return string.Empty;
            }
            catch (Exception ex)
            {
                // Only failures outside the per-file try, such as setup or directory errors, reach
                // here.
                return ex.Message;
            }
        }
        #endregion

        /// <summary>
        /// Adds one row marked "No Permitido" for the given document. If dtImported is null, or has
        /// no columns yet, it is created with the 14-column schema first. UUID is the primary key,
        /// so adding a UUID that is already in the table throws a constraint exception. A null
        /// argument adds nothing, but the table and schema are still prepared.
        /// </summary>
        public void AddRowOmiteNomina(CLS_gMaestraInfo _MaestraInfo)
        {
            if (dtImported == null)
            {
                dtImported = new DataTable();
            }

            // This is checked separately from the null check, so a table that exists but has no
            // columns also gets the schema.
            if (dtImported.Columns.Count == 0)
            {
                dtImported.Columns.Add(new DataColumn("UUID", typeof(string)));
                dtImported.Columns.Add(new DataColumn("RFCEmisor", typeof(string)));
                dtImported.Columns.Add(new DataColumn("RazonSocialEmisor", typeof(string)));
                dtImported.Columns.Add(new DataColumn("RFCReceptor", typeof(string)));
                dtImported.Columns.Add(new DataColumn("RazonSocialReceptor", typeof(string)));
                dtImported.Columns.Add(new DataColumn("FechaEmision", typeof(DateTime)));
                dtImported.Columns.Add(new DataColumn("FechaTimbrado", typeof(DateTime)));
                dtImported.Columns.Add(new DataColumn("Total", typeof(decimal)));
                dtImported.Columns.Add(new DataColumn("Origen", typeof(string)));
                dtImported.Columns.Add(new DataColumn("TipoComprobante", typeof(string)));
                dtImported.Columns.Add(new DataColumn("Estado", typeof(bool)));
                dtImported.Columns.Add(new DataColumn("Descargado", typeof(bool)));
                dtImported.Columns.Add(new DataColumn("Importado", typeof(bool)));
                dtImported.Columns.Add(new DataColumn("Resultado", typeof(string)));
                dtImported.PrimaryKey = new DataColumn[] { dtImported.Columns["UUID"] };
            }

            if (_MaestraInfo != null)
            {
                DataRow dataRow = dtImported.NewRow();
                dataRow["UUID"] = _MaestraInfo.uuid;
                dataRow["RFCEmisor"] = _MaestraInfo.RFCEmisor;
                dataRow["RazonSocialEmisor"] = _MaestraInfo.RazonSocialEmisor;
                dataRow["RFCReceptor"] = _MaestraInfo.RFCReceptor;
                dataRow["RazonSocialReceptor"] = _MaestraInfo.RazonSocialReceptor;
                dataRow["FechaEmision"] = _MaestraInfo.FechaFacturacion;
                dataRow["FechaTimbrado"] = _MaestraInfo.FechaTimbrado;
                dataRow["Total"] = _MaestraInfo.Total;
                dataRow["Origen"] = _MaestraInfo.Origen;
                dataRow["TipoComprobante"] = _MaestraInfo.TipoComprobante;
                // Estado is true when the document is not cancelled.
                dataRow["Estado"] = !_MaestraInfo.Cancelado;
                // Both download and import are flagged true, and Resultado records that the
                // document was not allowed.
                dataRow["Descargado"] = true;
                dataRow["Importado"] = true;
                dataRow["Resultado"] = "No Permitido";
                dtImported.Rows.Add(dataRow);
            }
        }
    }
}
