/*
 * Imports every downloaded CFDI XML file found directly in PathXMLs into the database and keeps a
 * per-file result table and log. WS_ImportOverwrite cuts the file listing into batches. For each
 * file it validates the file and parses it as CFDI 3.3, or as 3.2 for any other version. It
 * extracts taxes, payment, foreign-trade and payroll data and saves them through Save2, once or
 * once per payment or receipt. Each file is then deleted, kept or moved to an error folder, and
 * the run ends with one catalog auto-import. The other methods read the order-number addenda and
 * vouchers complement from the raw XML text, and AddRowOmiteNomina adds rows to the same
 * dtImported table that this import fills.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using DevExpress.XtraEditors;

using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA.BackgroundTask;
using static LORVAVEX.EVRERA.GLOBAL;
using SpreadsheetGear;
using SpreadsheetGear.Drawing;

using CFDI32 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2;
using CFDI33 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using Nomina12 = CFDLib.Entities.Complementos.Nomina12;
using CFDLib.Entities;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    internal partial class CLS_ImportarCFDISAT
    {
        /// <summary>
        /// Returns an empty string when the run completes, or the message of an exception that
        /// escapes the per-file handling. A failure in one file is caught inside the loop, recorded
        /// for that file, and does not stop the remaining files.
        /// </summary>
        private string WS_ImportOverwrite()
        {
            try
            {
                // The flag is true when the configured license serial contains this fixed
                // fragment. It decides whether the addenda table name is resolved and whether the
                // addenda is extracted per file, and it is passed to both the DAL and SatBAL.
                var IsMisatix = LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial.Contains("PACC-AR00-0000-000");
                // These objects live across all files. AddendaNumOrdenInfo is reassigned only when
                // IsMisatix is true, so otherwise the same empty object reaches every single-save
                // Save2 call. ValesDeDespensaInfo is reassigned for every parsed file and may
                // become null.
                var AddendaNumOrdenInfo = new CLS_AddendaNumOrden_Info();
                var ValesDeDespensaInfo = new CLS_ValesDeDespensa_Info();
                var EstCtaCombustibleInfo = new CLS_EstadoDeCuentaCombustibleInfo();

                string EstadoDeCuenta = string.Empty;

                MssgGeneral = "Iniciando importación...";

                var gBookBAL = new CLS_Bitacora_BAL();
                gBookBAL.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK;

                var DAL = new CLS_SATProcess_DAL();
                DAL.IsMISATIX = IsMisatix;

                var gBookInfo = new CLS_BitacoraInfo();
                var gMaestraInfo = new CLS_gMaestraInfo();

                var SatBAL = new CLS_gMaestraSAT_BAL();
                SatBAL.SetIsMisatix(IsMisatix);
                var SatDAL = new CLS_gMaestraSAT_DAL();

                var gBookFacture = new CLS_CompaniaBAL();
                var FacturakInfo = gBookFacture.GetCompaniaInfo();
                // The general configuration is read here and read again at the start of every
                // batch. A change made between batches is therefore seen by the next batch's
                // files.
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                var agrupacionesList = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();
                var companYList = new CLS_ComConBAL().GetEntityObjects();

                // The request's auto-import switches are copied into fields and also into
                // UtilImport below. The UtilImport copies are the ones tested before ReadXML is
                // called for each file.
                AutoImmportClient = WSSolicitudInfo.ImportClients;
                AutoImmportSupplier = WSSolicitudInfo.ImportSuppliers;
                AutoImmportTrabajador = WSSolicitudInfo.ImportEmployes;
                AutoImmportProduct = WSSolicitudInfo.ImportProducts;
                AutoImportSupplierProduct = WSSolicitudInfo.ImportSuplierProduct;
                AutoImportTrabajadorProduct = WSSolicitudInfo.ImportEmployesProduct;

                var KeepFiles = WSSolicitudInfo.KeepFiles;

                // A new UtilImport is built for each run. Its ReadXML is called per saved file and
                // its ImportData once after all batches, so this object must exist before the loop
                // starts.
                UtilImport = new CLS_UtilImport();
                UtilImport.CallBack = new CLS_BackgroundCallBack();

                UtilImport.CompanyInfo = FacturakInfo;
                UtilImport.ImportClient = WSSolicitudInfo.ImportClients;
                UtilImport.ImportProduct = WSSolicitudInfo.ImportProducts;
                UtilImport.ImportSupplier = WSSolicitudInfo.ImportSuppliers;
                UtilImport.ImportSupplierProduct = WSSolicitudInfo.ImportSuplierProduct;
                UtilImport.ImportEmployee = WSSolicitudInfo.ImportEmployes;
                UtilImport.ImportEmployeeConcept = WSSolicitudInfo.ImportEmployesProduct;

                // Every header and detail table name is resolved once, before any file is read,
                // and the same names are passed to every Save2 call. If a lookup throws, the outer
                // catch returns its message and no file is processed.
                string headerImpTrasladosTableName = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosTraslados");
                string headerImpRetencionesTableName = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosRetenciones");
                var gComprobanteSATEncHT = gMaestraDAl.GetHeaderTableName("gComprobanteSATENC");
                var gComprobanteSATEncDT = gMaestraDAl.GetDetailTableName("gComprobanteSATENC");
                var componentePagos10HT = gMaestraDAl.GetHeaderTableName("ComplementosPagosPagoSAT");
                var componentePagosDoctoHT = gMaestraDAl.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
                var componentePagosImpuestosHT = gMaestraDAl.GetHeaderTableName("ComplementosPagosImpuestosSAT");
                var componentesPagosRetenciones = gMaestraDAl.GetHeaderTableName("ComplementosPagosRetencionSAT");
                var componentesPagosTraslado = gMaestraDAl.GetHeaderTableName("ComplementosPagosTrasladoSAT");
                var recibosNominaHT = gMaestraDAl.GetHeaderTableName("gRecibosSAT");
                var gComercioExteriorHT = gMaestraDAl.GetHeaderTableName("ComercioExteriorSAT");
                var gComercioExteriorMercanciaHT = gMaestraDAl.GetHeaderTableName("ComercioExteriorMercanciaSAT");
                var gMercanciaDescripcionEspecificaHT = gMaestraDAl.GetHeaderTableName("MercanciaDescripcionEspecificaSAT");
                var gImpuestoProductoHT = gMaestraDAl.GetHeaderTableName("Aud_ImpuestoProducto");
                // Stays empty unless IsMisatix, so in that case the single-save call receives an
                // empty addenda table name.
                string gAddendaNumOrdenHT=string.Empty;
                if (IsMisatix)
                {
                    gAddendaNumOrdenHT = gMaestraDAl.GetHeaderTableName("AddendaNumOrdenSAT");
                }
                var gValesDeDespensaHT = gMaestraDAl.GetHeaderTableName("ValesDeDespensaSAT");
                var gValesDeDespensaDT = gMaestraDAl.GetDetailTableName("ValesDeDespensaSAT");
                gMaestraDAl.GetHeaderTableName("EstadoDeCuentaCombustibleSAT");


                MssgGeneral = "Cargando información de directorio...";

                // GetFiles without a search option lists only the top directory. Files moved into
                // the ERRORES_IMPORTAR subfolder are therefore not listed again. A missing
                // directory throws here and ends the run through the outer catch.
                var directoryXMLTemp = new DirectoryInfo(PathXMLs);

                var xmlFiles = directoryXMLTemp.GetFiles("*.xml");
                int totalFiles = xmlFiles.Count();

                List<List<String>> lstListFiles = new List<List<string>>();
                var lstExcludeFiles = new List<string>();

                // iFiles counts paths in the current batch and resets after each batch, while
                // iTotalFiles counts all paths. With an empty folder no batch is formed, the loop
                // body never runs, and execution goes straight to the catalog import.
                int iFiles = 0;
                int iTotalFiles = 0;
                foreach (var fileInfo in xmlFiles)
                {

                    // Despite its name, this list holds the paths of the batch being filled. It is
                    // replaced by a new list each time a batch is closed.
                    lstExcludeFiles.Add(fileInfo.FullName);
                    iTotalFiles++;
                    iFiles++;
                    // Cuts the listing into batches of at most 2000 paths. The second condition
                    // closes the last, shorter batch: with 4500 files the batches hold 2000, 2000
                    // and 500.
                    if (iFiles == 2000 || iTotalFiles == totalFiles)
                    {
                        lstListFiles.Add(lstExcludeFiles);
                        lstExcludeFiles = new List<string>();
                        iFiles = 0;
                    }

                }
               
                // Gives the percentage each file adds to the progress. For example, 400 files give
                // 0.25 each. The guard divides by 1 for an empty folder, giving 100 instead of the
                // infinity that 100.0 divided by zero would produce.
                ProgressAmount = (100.0) / (totalFiles > 0 ? totalFiles : 1);
                ProgressCounterBack = ProgressImport;

                var lstPropEmisor = new List<string>();
                var lstPropReceptor = new List<string>();
                var lstPropEmisorAT = new List<string>();
                var lstPropReceptorAT = new List<string>();
                foreach (List<string> list in lstListFiles)
                {
                          
                    // Called once at the start of each batch, before any file in that batch is
                    // read.
                    InicializarBooksAdicionales(SatBAL);

                    lstPropEmisor = new List<string>();
                    lstPropReceptor = new List<string>();
                    lstPropEmisorAT = new List<string>();
                    lstPropReceptorAT = new List<string>();


                    MssgGeneral = "Leyendo los XMLs descargados...";

                    // Refreshing the configuration per batch lets batches of at most 2000 files
                    // each start from current settings. It also matters because
                    // EstadoDeCuentaCombustible is tested for every file.
                    ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                    foreach (string file in list)
                    {

                        #region Alta de CFDIS al sistema

                        // Counts files across all batches, not within one. It feeds the "n de
                        // total" progress text below.
                        ContFilesProcessed++;
                        string ErrorMssgTemp = string.Empty;
                        // Only the missing-file case sets this to false. The finally block then
                        // skips the delete-or-move handling and records the failure directly.
                        bool MoveOnError = true;
                        // Save2 fills this through ref, and the value is stored in the log entry
                        // as IdgMaestra. It is reset per file, so it stays 0 when no save
                        // happened.
                        int eSatRow = 0;
                        // Cleared per file so that, when a file fails before parsing, the log
                        // entry falls back to an empty XML and "Desconocido" instead of the
                        // previous file's data.
                        gMaestraInfo = null;
                        try
                        {
                            // Takes the text between the last backslash and the last dot. For
                            // "C:\dl\ABC-123.xml" the last backslash is at index 5 and the dot at
                            // 13, so the substring starts at 6 with length 13 - 5 - 1 = 7, giving
                            // "ABC-123".
                            UUIDFile = file.Substring(file.LastIndexOf("\\") + 1, file.LastIndexOf(".") - file.LastIndexOf("\\") - 1);
                            // The file name is used as the key until the parsed uuid replaces it.
                            // SetResultToImported always receives UUIDActivo, so a file that fails
                            // before parsing is reported under its file name.
                            UUIDActivo = UUIDFile;

                            // A path listed at the start may be gone by the time its batch runs.
                            // This throws with a download message and, because MoveOnError is
                            // false, there is no move or delete.
                            if (!File.Exists(file))
                            {
                                MoveOnError = false;
                                throw new Exception("Por error del SAT, el archivo no se descargó.");
                            }

                            // Produces text such as "3 de 450 [ABC-123]": the running count, the
                            // total of all files, then the upper-cased file name.
                            MssgByXML = string.Format("{1} de {2} [{0}]", UUIDFile.ToUpper(), ContFilesProcessed, totalFiles);

                            IncrementProgress();

                            // A new validator is built for each file with the shared company,
                            // configuration, grouping and company lists. The tax, payment and
                            // foreign-trade getters below are read from this same per-file
                            // instance.
                            gBookInfo = new CLS_BitacoraInfo();
                            var gGeneralValidate = new CLS_IoXML_BAL();
                            gGeneralValidate.FacturakInfo = FacturakInfo;
                            gGeneralValidate.GralConfig = ConfGeneralInfo;
                            gGeneralValidate.AgrupacionesList = agrupacionesList;
                            gGeneralValidate.CompanyList = companYList;

                            // When IsValid returns false, the whole block is skipped without an
                            // exception. The finally step then handles the file as a success: it
                            // is deleted unless KeepFiles is set, and the log message is "OK".
                            if (gGeneralValidate.IsValid(file))
                            {
                                gMaestraInfo = new CLS_gMaestraInfo();
                                // The raw XML text stored here is what the addenda and vouchers
                                // helpers parse. It is also what the catalog import reads and what
                                // the log entry keeps.
                                gMaestraInfo.XML = gGeneralValidate.ReadTextFile(file, null);

                                var gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(null, gMaestraInfo, 0);
                                // Despite the names, cmpCFDI32 holds the CFDI33 object and
                                // xCmpCFDI32 holds the CFDI32 object. Only the one matching the
                                // detected version is loaded from the file.
                                var cmpCFDI32 = new CFDI33.Comprobante();
                                var xCmpCFDI32 = new CFDI32.Comprobante();
                                // Only the exact string "3.3" selects the 3.3 path. Every other
                                // value, such as "3.2", is loaded with the 3.2 classes.
                                var strVersion = SatBAL.GetVersionComprobante(gMaestraInfo.XML);

                                if (strVersion == "3.3")
                                {
                                    cmpCFDI32 = CFDI33.Comprobante.LoadFromFile(file);
                                    gMaestraInfo = gGeneralValidate.GetXMLInfo3_3(gMaestraInfo, cmpCFDI32, gBookInfo);
                                    gGeneralValidate.SetRetencionesLocales33(cmpCFDI32);
                                    gGeneralValidate.SetImpuestoISH(ref gMaestraInfo, cmpCFDI32);
                                    gGeneralValidate.SetTrasladosLocales33(cmpCFDI32);
                                    gComprobanteInfo = gGeneralValidate.CreategComprobanteObject3_3(gComprobanteInfo, cmpCFDI32, file);
                                    UUIDActivo = gMaestraInfo.uuid;
                                    // GetAddendanumOrden returns null when the XML has no
                                    // non-blank numOrden element. AddendaNumOrdenInfo can
                                    // therefore be null when it reaches Save2.
                                    if (IsMisatix)
                                    {
                                        AddendaNumOrdenInfo = GetAddendanumOrden(gMaestraInfo, new CLS_AddendaNumOrden_Info());
                                    }
                                    ValesDeDespensaInfo = GetComplementoValesDeDespensa(gMaestraInfo);
                                    // The check runs only when the configuration enables it. The
                                    // DAL flag is only ever set to true here, so once one file
                                    // lacks the complement it stays true for the following files
                                    // of the run.
                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        if (GetEstadoDeCuentaCombustible(gMaestraInfo) == null)
                                        {
                                            DAL.IsNullEstadoDeCuentaCombustible = true;
                                        }
                                    }
                                }
                                else
                                {
                                    // For the 3.2 path the flow matches the 3.3 branch, except
                                    // that there is no local-retentions step and the comprobante
                                    // object comes from the static CLS_IoXMLBAL creator.
                                    xCmpCFDI32 = CFDI32.Comprobante.LoadFromFile(file);
                                    gMaestraInfo = gGeneralValidate.GetXMLInfo(gMaestraInfo, xCmpCFDI32, gBookInfo);
                                    gGeneralValidate.SetImpuestoISH(ref gMaestraInfo, xCmpCFDI32);
                                    gGeneralValidate.SetTrasladosLocales32(xCmpCFDI32);
                                    gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(gComprobanteInfo, xCmpCFDI32, file);
                                    UUIDActivo = gMaestraInfo.uuid;
                                    if (IsMisatix)
                                    {
                                        AddendaNumOrdenInfo = GetAddendanumOrden(gMaestraInfo, new CLS_AddendaNumOrden_Info());
                                    }
                                    ValesDeDespensaInfo = GetComplementoValesDeDespensa(gMaestraInfo);
                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        if (GetEstadoDeCuentaCombustible(gMaestraInfo) == null)
                                        {
                                            DAL.IsNullEstadoDeCuentaCombustible = true;
                                        }
                                    }
                                    
                                }

                                // The summary row is added before any save, so the file appears in
                                // the results even when a save then throws. Its outcome is set
                                // afterwards through SetResultToImported under UUIDActivo.
                                AddRowToImported(gMaestraInfo);

                                var impuestosTrasladados = gGeneralValidate.GetImpuestosTrasladados();
                                var impuestosRetenidos = gGeneralValidate.GetImpuestosRetenidos();
                                var complementoPagos10 = gGeneralValidate.GetPagos();
                                var comercioExteriorList = gGeneralValidate.GetComercioExteriorList();
                                var ReciboSATBAL = new CLS_ReciboSAT_BAL();
                                var cmpCFDi32 = new CFDI32.Comprobante();
                                var complementoRecibosNomina12 = new Nomina12.NominaEntity();
                                var lstcomplementoRecibosNomina12 = new List<Nomina12.NominaEntity>();
                                NominaEntity complementoRecibosNomina = new NominaEntity();
                                var lstcomplementoRecibosNomina = new List<NominaEntity>();

                                // Payroll data is extracted only when Origen equals this exact
                                // text. For other files, both receipt lists stay empty.
                                if(gMaestraInfo.Origen == "Recibos de Nómina")
                                {
                                    //Extraer datos del XML
                                    if (strVersion == "3.3")
                                    {
                                        // The payroll builders and Save2 take a
                                        // CFDI32.Comprobante, so a 3.3 document is copied into
                                        // that shape. The copy includes the complement nodes,
                                        // issuer and receiver names and RFCs, amounts and
                                        // concepts, with every receiver address field set to an
                                        // empty string.
                                        cmpCFDi32.Complemento = new CFDI32.ComprobanteComplemento();
                                        cmpCFDi32.Complemento.Any = cmpCFDI32.Complemento.Any;
                                        cmpCFDi32.Emisor = new CFDI32.ComprobanteEmisor();
                                        cmpCFDi32.Emisor.rfc = cmpCFDI32.Emisor.Rfc;
                                        cmpCFDi32.Emisor.nombre = cmpCFDI32.Emisor.Nombre;
                                        cmpCFDi32.Receptor = new CFDI32.ComprobanteReceptor();
                                        cmpCFDi32.Receptor.rfc = cmpCFDI32.Receptor.Rfc;
                                        cmpCFDi32.Receptor.nombre = cmpCFDI32.Receptor.Nombre;
                                        cmpCFDi32.Receptor.Domicilio = new CFDI32.t_Ubicacion();                                        
                                        cmpCFDi32.Receptor.Domicilio.calle = "";
                                        cmpCFDi32.Receptor.Domicilio.noExterior = "";
                                        cmpCFDi32.Receptor.Domicilio.noInterior = "";
                                        cmpCFDi32.Receptor.Domicilio.referencia = "";
                                        cmpCFDi32.Receptor.Domicilio.colonia = "";
                                        cmpCFDi32.Receptor.Domicilio.localidad = "";
                                        cmpCFDi32.Receptor.Domicilio.municipio = "";
                                        cmpCFDi32.Receptor.Domicilio.estado = "";
                                        cmpCFDi32.Receptor.Domicilio.pais = "";
                                        cmpCFDi32.Receptor.Domicilio.codigoPostal = "";
                                        cmpCFDi32.serie = cmpCFDI32.Serie;
                                        cmpCFDi32.folio = cmpCFDI32.Folio;
                                        cmpCFDi32.Moneda = cmpCFDI32.Moneda;
                                        // The 3.2 class keeps the exchange rate as text, so the
                                        // 3.3 value is converted with ToString.
                                        cmpCFDi32.TipoCambio = cmpCFDI32.TipoCambio.ToString();
                                        cmpCFDi32.metodoDePago = cmpCFDI32.MetodoPago;
                                        cmpCFDi32.condicionesDePago = cmpCFDI32.CondicionesDePago;
                                        cmpCFDi32.formaDePago = cmpCFDI32.FormaPago;
                                        cmpCFDi32.subTotal = cmpCFDI32.SubTotal;
                                        cmpCFDi32.total = cmpCFDI32.Total;

                                        cmpCFDi32.Conceptos = new List<CFDI32.ComprobanteConcepto>();

                                        foreach (CFDI33.ComprobanteConcepto concepto in cmpCFDI32.Conceptos)
                                        {
                                            CFDI32.ComprobanteConcepto conceptoTmp = new CFDI32.ComprobanteConcepto();
                                            conceptoTmp.cantidad = concepto.Cantidad;
                                            conceptoTmp.descripcion = concepto.Descripcion;
                                            conceptoTmp.importe = concepto.Importe;
                                            conceptoTmp.noIdentificacion = concepto.NoIdentificacion;
                                            // The 3.2 unit field receives the 3.3 unit key
                                            // (ClaveUnidad), not a unit description.
                                            conceptoTmp.unidad = concepto.ClaveUnidad;
                                            conceptoTmp.valorUnitario = concepto.ValorUnitario;
                                            cmpCFDi32.Conceptos.Add(conceptoTmp);
                                        }
                                        // With no concepts this index throws. The per-file catch
                                        // then turns that into an error result and the file is
                                        // moved to the error folder.
                                        cmpCFDi32.Conceptos[0].descripcion = cmpCFDI32.Conceptos[0].Descripcion;
                                    }
                                    else
                                    {
                                        // A 3.2 document already has the shape the receipt
                                        // builders expect, so the parsed object is reused as is.
                                        cmpCFDi32 = xCmpCFDI32;
                                    }
                                    
                                    // DataSet.ReadXml parses the file again into tables named
                                    // after the elements. A "Nomina" Version of "1.2" builds
                                    // Nomina 1.2 receipts from the DataSet, and any other version
                                    // builds the older kind from the file. Without a Nomina table,
                                    // rows or a Version column, both lists stay empty and the
                                    // single save below is used.
                                    var ds = new DataSet();
                                    ds.ReadXml(file);
                                    if (ds != null && ds.Tables.Contains("Nomina"))
                                    {
                                        if (ds.Tables["Nomina"].Rows.Count > 0)
                                        {
                                            if (ds.Tables["Nomina"].Columns.Contains("Version"))
                                            {
                                                if (ds.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                                {
                                                    lstcomplementoRecibosNomina12 = ReciboSATBAL.CreateNomina12Object3_3_List(ds, cmpCFDi32);
                                                }
                                                else
                                                {
                                                    lstcomplementoRecibosNomina = ReciboSATBAL.CreateNominaObject_List(file, cmpCFDi32);
                                                }
                                            }
                                        }
                                    }

                                }

                                // A single save is used only when there are no payments and no
                                // receipts of either kind. Only this call passes the addenda and
                                // vouchers data and their tables.
                                if (complementoPagos10.Count == 0 && lstcomplementoRecibosNomina12.Count == 0 && lstcomplementoRecibosNomina.Count == 0)
                                {
                                    // Save2 reports failure as returned text. Throwing it sends
                                    // the message to the catch, and the finally block treats the
                                    // text "El comprobante ya existe" as a duplicate rather than
                                    // an error.
                                    var msgError = SatDAL.Save2(gMaestraInfo, gComprobanteInfo, impuestosTrasladados, impuestosRetenidos, headerImpTrasladosTableName, headerImpRetencionesTableName, gComprobanteSATEncHT,
                                                                gComprobanteSATEncDT, gImpuestoProductoHT, componentePagos10HT, componentePagosDoctoHT, componentePagosImpuestosHT, componentesPagosRetenciones, componentesPagosTraslado, ref eSatRow, complementoPagos10, lstcomplementoRecibosNomina12,
                                                                recibosNominaHT, cmpCFDi32, complementoRecibosNomina, comercioExteriorList, gComercioExteriorHT,
                                                                gComercioExteriorMercanciaHT, gMercanciaDescripcionEspecificaHT, AddendaNumOrdenInfo, gAddendaNumOrdenHT, ValesDeDespensaInfo, gValesDeDespensaHT, gValesDeDespensaDT);
                                    if (!string.IsNullOrEmpty(msgError))
                                    {
                                        throw new Exception(msgError);
                                    }
                                }
                                else
                                {
                                    // The original uuid and XML are kept because the loops below
                                    // rewrite both on the shared gMaestraInfo for every save after
                                    // the first.
                                    var var_UUID = gMaestraInfo.uuid;
                                    var var_XML = gMaestraInfo.XML;
                                    // Each payment is saved alone. The first save keeps the
                                    // original uuid and XML, and later saves get a numeric suffix
                                    // and a null XML. For example, three payments on uuid U are
                                    // saved as U, U-1 and U-2.
                                    if (complementoPagos10.Count > 0)
                                    {
                                        for (int i = 0; i < complementoPagos10.Count; i++)
                                        {
                                            var cmp = new List<CLS_PagoSATInfo>();
                                            cmp.Add(complementoPagos10[i]);
                                            if (i > 0)
                                            {
                                                gMaestraInfo.XML = null;
                                                gMaestraInfo.uuid = string.Format("{0}-{1}", var_UUID, i.ToString());
                                                gComprobanteInfo.UUID = string.Format("{0}-{1}", var_UUID, i.ToString());
                                            }
                                            var msgError = SatDAL.Save2(gMaestraInfo, gComprobanteInfo, impuestosTrasladados, impuestosRetenidos, headerImpTrasladosTableName, headerImpRetencionesTableName,
                                                                        gComprobanteSATEncHT, gComprobanteSATEncDT, gImpuestoProductoHT, componentePagos10HT, componentePagosDoctoHT, componentePagosImpuestosHT, componentesPagosRetenciones, componentesPagosTraslado, ref eSatRow, cmp, lstcomplementoRecibosNomina12,
                                                                        recibosNominaHT, cmpCFDi32, complementoRecibosNomina, comercioExteriorList, gComercioExteriorHT,
                                                                        gComercioExteriorMercanciaHT, gMercanciaDescripcionEspecificaHT);
                                            if (!string.IsNullOrEmpty(msgError))
                                            {
                                                throw new Exception(msgError);
                                            }
                                        }
                                    }

                                    // Restores the XML cleared by the loop, so that the next
                                    // group's first save and the catalog import below still see
                                    // it. The uuid is not restored here.
                                    if (string.IsNullOrEmpty(gMaestraInfo.XML))
                                    {
                                        gMaestraInfo.XML = var_XML;
                                    }
                                    // Each Nomina 1.2 receipt is saved alone with the same suffix
                                    // numbering, while the full payment list is passed alongside
                                    // it.
                                    if (lstcomplementoRecibosNomina12.Count > 0)
                                    {
                                        for (int i = 0; i < lstcomplementoRecibosNomina12.Count; i++)
                                        {
                                            var cmp = new List<Nomina12.NominaEntity>();
                                            cmp.Add(lstcomplementoRecibosNomina12[i]);
                                            if (i > 0)
                                            {
                                                gMaestraInfo.XML = null;
                                                gMaestraInfo.uuid = string.Format("{0}-{1}", var_UUID, i.ToString());
                                                gComprobanteInfo.UUID = string.Format("{0}-{1}", var_UUID, i.ToString());
                                            }
                                            var msgError = SatDAL.Save2(gMaestraInfo, gComprobanteInfo, impuestosTrasladados, impuestosRetenidos, headerImpTrasladosTableName, headerImpRetencionesTableName,
                                                                       gComprobanteSATEncHT, gComprobanteSATEncDT, gImpuestoProductoHT, componentePagos10HT, componentePagosDoctoHT, componentePagosImpuestosHT, componentesPagosRetenciones, componentesPagosTraslado, ref eSatRow, complementoPagos10, cmp,
                                                                       recibosNominaHT, cmpCFDi32, complementoRecibosNomina, comercioExteriorList, gComercioExteriorHT,
                                                                       gComercioExteriorMercanciaHT, gMercanciaDescripcionEspecificaHT);
                                            if (!string.IsNullOrEmpty(msgError))
                                            {
                                                throw new Exception(msgError);
                                            }
                                        }
                                    }

                                    if (string.IsNullOrEmpty(gMaestraInfo.XML))
                                    {
                                        gMaestraInfo.XML = var_XML;
                                    }
                                    // Each older-format receipt is passed as the single receipt
                                    // argument, while the Nomina 1.2 list is passed whole, which
                                    // is empty on this path.
                                    if (lstcomplementoRecibosNomina.Count > 0)
                                    {
                                        for (int i = 0; i < lstcomplementoRecibosNomina.Count; i++)
                                        {
                                            if (i > 0)
                                            {
                                                gMaestraInfo.XML = null;
                                                gMaestraInfo.uuid = string.Format("{0}-{1}", var_UUID, i.ToString());
                                                gComprobanteInfo.UUID = string.Format("{0}-{1}", var_UUID, i.ToString());
                                            }
                                            var msgError = SatDAL.Save2(gMaestraInfo, gComprobanteInfo, impuestosTrasladados, impuestosRetenidos, headerImpTrasladosTableName, headerImpRetencionesTableName,
                                                                       gComprobanteSATEncHT, gComprobanteSATEncDT, gImpuestoProductoHT, componentePagos10HT, componentePagosDoctoHT, componentePagosImpuestosHT, componentesPagosRetenciones, componentesPagosTraslado, ref eSatRow, complementoPagos10, lstcomplementoRecibosNomina12,
                                                                       recibosNominaHT, cmpCFDi32, lstcomplementoRecibosNomina[i], comercioExteriorList, gComercioExteriorHT,
                                                                       gComercioExteriorMercanciaHT, gMercanciaDescripcionEspecificaHT);
                                            if (!string.IsNullOrEmpty(msgError))
                                            {
                                                throw new Exception(msgError);
                                            }
                                        }
                                    }
                                    if (string.IsNullOrEmpty(gMaestraInfo.XML))
                                    {
                                        gMaestraInfo.XML = var_XML;
                                    }

                                }

                                // Catalog data is read only when XML text is present and at least
                                // one auto-import switch is on. The data is only collected here
                                // and is written once at the end of the run.
                                if (!string.IsNullOrEmpty(gMaestraInfo.XML))
                                {
                                    if (UtilImport.ImportClient || UtilImport.ImportProduct || UtilImport.ImportSupplier ||
                                        UtilImport.ImportSupplierProduct || UtilImport.ImportEmployee || UtilImport.ImportEmployeeConcept)
                                    {
                                        UtilImport.ReadXML(gMaestraInfo.XML, 0);
                                    }
                                }

                                // Reached only when every save above returned no message. Any
                                // exception skips this line and goes to the catch.
                                SetResultToImported(UUIDActivo, "OK", true);
                            }
                        }
                        catch (Exception ex)
                        {
                            // Only the message is kept. The finally block below decides from this
                            // text whether the file is deleted, moved or reported as a duplicate.
                            ErrorMssgTemp = ex.Message;
                        }
                        finally
                        {
                            // The finally block runs for every file, whatever happened, so each
                            // file gets exactly one log entry through gBookBAL.Save.
                            if (MoveOnError)
                            {
                                // The error folder sits under the download folder and is created
                                // on first use. For example, PathXMLs "C:\dl" gives
                                // "C:\dl\ERRORES_IMPORTAR\".
                                var ErrorTemp = string.Format(@"{0}\ERRORES_IMPORTAR\", PathXMLs);
                                if (!Directory.Exists(ErrorTemp))
                                {
                                    Directory.CreateDirectory(ErrorTemp);
                                }
                                var TargetPath = Path.Combine(ErrorTemp, string.Format(@"{0}.xml", UUIDFile));

                                // Removing an earlier copy first is needed because File.Move
                                // throws when the target file already exists.
                                if (File.Exists(TargetPath))
                                {
                                    File.Delete(TargetPath);
                                }

                                // A success or a duplicate deletes the source file unless
                                // KeepFiles is set. Any other error moves the file into the error
                                // folder for later inspection.
                                if (string.IsNullOrEmpty(ErrorMssgTemp) || ErrorMssgTemp == "El comprobante ya existe")
                                {
                                    if (!KeepFiles)
                                    {
                                        if (File.Exists(file))
                                        {
                                            File.Delete(file);
                                        }
                                    }
                                }
                                else
                                {
                                    if (File.Exists(file))
                                    {
                                        File.Move(file, TargetPath);
                                    }
                                }

                                // Adds the error-folder path to the message for real errors only.
                                // For example, "Error X" becomes "Error X
                                // [C:\dl\ERRORES_IMPORTAR\ABC.xml]".
                                if ((!string.IsNullOrEmpty(ErrorMssgTemp)) && (ErrorMssgTemp != "El comprobante ya existe"))
                                {
                                    ErrorMssgTemp = string.Format("{0} [{1}]", ErrorMssgTemp, TargetPath);
                                }

                                if (!string.IsNullOrEmpty(ErrorMssgTemp))
                                {
                                    // The message passed here is ErrorMssgTemp; the
                                    // third argument marks duplicates as a success.
                                    SetResultToImported(UUIDActivo, ErrorMssgTemp, ErrorMssgTemp == "El comprobante ya existe");
                                }
                            }
                            else
                            {
                                // A missing file is always recorded as a failure, with the message
                                // thrown earlier and without touching the file system.
                                SetResultToImported(UUIDActivo, ErrorMssgTemp, false);
                            }


                            gBookInfo = new CLS_BitacoraInfo();
                            gBookInfo.Message = string.IsNullOrEmpty(ErrorMssgTemp) ? "OK" : ErrorMssgTemp;
                            gBookInfo.Evento = "Importación";
                            gBookInfo.FileName = string.Format("{0}.xml", UUIDFile);
                            gBookInfo.FullFileName = file;
                            gBookInfo.FechaImportacion = DateTime.Now;
                            if (gMaestraInfo != null)
                            {
                                // The XML is left out of the log entry when the uuid is longer
                                // than 36 characters. This is the case for suffixed uuids from
                                // split saves: a 36-character uuid plus "-1" has 38.
                                gBookInfo.XML = string.IsNullOrEmpty(gMaestraInfo.XML) ? "" : (!string.IsNullOrEmpty(gMaestraInfo.uuid) && gMaestraInfo.uuid.Length > 36) ? "" : gMaestraInfo.XML;
                                gBookInfo.Origen = string.IsNullOrEmpty(gMaestraInfo.Origen) ? "Desconocido" : gMaestraInfo.Origen;
                            }
                            else
                            {
                                gBookInfo.XML = "";
                                gBookInfo.Origen = "Desconocido";
                            }
                            gBookInfo.FechaDeEvento = DateTime.Now;
                            gBookInfo.Usuario = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                            gBookInfo.SolicitudId = WSSolicitudInfo.Id;
                            // Holds the row reference from the last Save2 that ran for this file,
                            // or 0 when nothing was saved.
                            gBookInfo.IdgMaestra = eSatRow;
                            gBookBAL.Save(gBookInfo);

                        }
                        #endregion
                    }

                }

                // Runs once, after every batch, using the catalog data collected by ReadXML for
                // each saved file.
                MssgGeneral = "Alta automática de catálogos...";
                UtilImport.ImportData();

                return string.Empty;
            }
            catch (Exception ex)
            {
                // Reached only for failures outside the per-file try, such as a missing directory
                // or a table-name lookup. Those end the run and are returned to the caller as
                // text.
                return ex.Message;
            }
        }

        /// <summary>
        /// Lazily creates dtImported and, when given an info object, adds a row marked as imported
        /// with the result "No Permitido". With null input it only ensures that the table and its
        /// columns exist. Estado holds the inverse of Cancelado.
        /// </summary>
        public void AddRowOmiteNomina(CLS_gMaestraInfo _MaestraInfo)
        {

            if (dtImported == null)
            {
                dtImported = new DataTable();
            }

            // Columns are added only when the table has none, so an existing table keeps its
            // schema. With UUID as the primary key, adding a second row with the same uuid throws
            // a ConstraintException.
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
                DataRow _Nuevo = dtImported.NewRow();
                _Nuevo["UUID"] = _MaestraInfo.uuid;
                _Nuevo["RFCEmisor"] = _MaestraInfo.RFCEmisor;
                _Nuevo["RazonSocialEmisor"] = _MaestraInfo.RazonSocialEmisor;
                _Nuevo["RFCReceptor"] = _MaestraInfo.RFCReceptor;
                _Nuevo["RazonSocialReceptor"] = _MaestraInfo.RazonSocialReceptor;
                _Nuevo["FechaEmision"] = _MaestraInfo.FechaFacturacion;
                _Nuevo["FechaTimbrado"] = _MaestraInfo.FechaTimbrado;
                _Nuevo["Total"] = _MaestraInfo.Total;
                _Nuevo["Origen"] = _MaestraInfo.Origen;
                _Nuevo["TipoComprobante"] = _MaestraInfo.TipoComprobante;
                _Nuevo["Estado"] = !_MaestraInfo.Cancelado;
                _Nuevo["Descargado"] = true;
                _Nuevo["Importado"] = true;
                _Nuevo["Resultado"] = "No Permitido";

                dtImported.Rows.Add(_Nuevo);
            }
        }
        /// <summary>
        /// Parses the stored XML text and takes the first numOrden element whose text is not blank,
        /// in document order. It returns null on a parse error, on any other exception, or when no
        /// non-blank value exists; otherwise it fills and returns the object passed in. For
        /// example, an empty numOrden followed by one holding "4501" yields "4501".
        /// </summary>
        public CLS_AddendaNumOrden_Info GetAddendanumOrden(CLS_gMaestraInfo gMaestraInfo, CLS_AddendaNumOrden_Info AddendaNumOrden)
        {
            try
            {
                string numOrden = string.Empty;
                var xmlDoc = gMaestraInfo.XML;
                XmlDocument xmlDom = new XmlDocument();
                try
                {
                    xmlDom.LoadXml(xmlDoc);
                }
                catch (Exception ex) {                     
                    return null;
                }
                
                if (xmlDom != null && xmlDom.DocumentElement != null) 
                {   
                    // GetElementsByTagName matches the qualified name exactly, so a prefixed
                    // element such as "x:numOrden" is not found by this name.
                    XmlNodeList xmlList = xmlDom.GetElementsByTagName("numOrden");
                    foreach (XmlNode items in xmlList) {
                        numOrden = items.InnerText;
                        if (!string.IsNullOrWhiteSpace(numOrden)) {
                            break;
                        }
                    }
                    if (string.IsNullOrWhiteSpace(numOrden))
                    {

                        return null;
                    }
                    else
                    {
                        AddendaNumOrden.numOrden = numOrden;
                        AddendaNumOrden.UUID = gMaestraInfo.uuid;
                    }

                }
            }
            catch (Exception ex)
            {
                return null;
            }
            
            return AddendaNumOrden;
        }

        /// <summary>
        /// Reads the vouchers complement from the stored XML text. Header attributes come from each
        /// "valesdedespensa:ValesDeDespensa" element, with later elements overwriting earlier ones,
        /// and detail rows come from the first "valesdedespensa:Conceptos" element. It returns null
        /// on a parse error, on any exception, or when no concept row was read.
        /// </summary>
        public CLS_ValesDeDespensa_Info GetComplementoValesDeDespensa(CLS_gMaestraInfo gMaestraInfo)
        {
            var ValesDeDespensaInfo = new CLS_ValesDeDespensa_Info();
            var lstValesDeDespensaDet = new List<CLS_ValesDeDespensaDET_Info>();

            

            var xmlDoc = gMaestraInfo.XML;
            XmlDocument xmlDom = new XmlDocument();
            try
            {
                xmlDom.LoadXml(xmlDoc);
            }
            catch (Exception ex)
            {
                return null;
            }

            ///Obtenemos el nodo Complemento/valesDeDespensa del xml de la consulta del SAT

            try
            {
                foreach (XmlNode items in xmlDom.GetElementsByTagName("valesdedespensa:ValesDeDespensa"))
                {
                    foreach (XmlAttribute xmlAtributo in items.Attributes)
                    {
                        switch (xmlAtributo.Name.ToLower())
                        {
                            case "version": ValesDeDespensaInfo.version = Convert.ToDouble(xmlAtributo.Value); break;
                            case "tipooperacion": ValesDeDespensaInfo.tipoOperacion = xmlAtributo.Value; break;
                            case "registropatronal": ValesDeDespensaInfo.registroPatronal = xmlAtributo.Value; break;
                            case "numerodecuenta": ValesDeDespensaInfo.numeroDeCuenta = xmlAtributo.Value; break;
                            // The uuid is attached only when a total attribute is present. A
                            // header without one leaves UUID unset even when detail rows follow.
                            case "total": ValesDeDespensaInfo.total = Convert.ToDouble(xmlAtributo.Value);
                                ValesDeDespensaInfo.UUID = gMaestraInfo.uuid;
                                break;
                        }
                    }
                }

                // When no Conceptos element exists, the index returns null and the call on it
                // throws. The catch then returns null, so a file without this complement yields
                // null for Save2.
                foreach (XmlNode items in ((System.Xml.XmlElement)(xmlDom.GetElementsByTagName("valesdedespensa:Conceptos")[0])).GetElementsByTagName("valesdedespensa:Concepto"))
                {
                    var ValesDeDespensaDetInfo = new CLS_ValesDeDespensaDET_Info();
                    foreach (XmlAttribute xmlAtribI in items.Attributes)
                    {
                        switch (xmlAtribI.Name.ToLower())
                        {
                            case "identificador": ValesDeDespensaDetInfo.identificador = xmlAtribI.Value; break;
                            case "fecha": ValesDeDespensaDetInfo.fecha = Convert.ToDateTime(xmlAtribI.Value); break;
                            case "rfc": ValesDeDespensaDetInfo.rfc = xmlAtribI.Value; break;
                            case "curp": ValesDeDespensaDetInfo.curp = xmlAtribI.Value; break;
                            case "nombre": ValesDeDespensaDetInfo.nombre = xmlAtribI.Value; break;
                            case "numseguridadsocial": ValesDeDespensaDetInfo.numSeguridadSocial = xmlAtribI.Value; break;
                            case "importe": ValesDeDespensaDetInfo.importe = Convert.ToDouble(xmlAtribI.Value); break;
                        }
                    }
                    lstValesDeDespensaDet.Add(ValesDeDespensaDetInfo);

                }

                // Detalles is assigned only when at least one concept was read. The check below
                // then returns the object only in that case.
                if (lstValesDeDespensaDet.Count > 0)
                {
                    ValesDeDespensaInfo.Detalles = lstValesDeDespensaDet;
                }
            }
            catch (Exception ex)
            {
                return null;
            }
            
            if (ValesDeDespensaInfo != null && ValesDeDespensaInfo.Detalles.Count > 0)
            {
                return ValesDeDespensaInfo;
            }
            return null;
            
        }
    }
}
