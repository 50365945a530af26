/*
 * Runs a single CFDI XML import by hand for testing. A small dialog built in code collects the
 * file, a log folder and two switches, and returns them as one pipe-joined string that
 * test_overwrite splits apart. test_overwrite then validates the file and reads it as a 3.3 or
 * older comprobante. It gathers the file's taxes, payments, payroll and foreign-trade data and
 * saves them through gMaestraDAL.Save2, either once or once per payment or payroll node. Whatever
 * happens, the finally block moves a failed file into an error folder and writes one bitácora
 * record, and the catalog datasets filled per file are written only after the loop ends.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Data.SqlTypes;
using SpreadsheetGear;

using CFDLib;

using LORVAVEX.EVRERA;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Books;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Books;
using LORVAVEX.MINETRA.CoreFoundation.eBook;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using CFDLib.Entities.NotasDeEntrega;
using CFDLib.Entities.NotaDeEntrega;
using CFDLib.Entities.Complementos.ImpuestosLocales;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using CFDLib.Entities.Complementos.Nomina12;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using System.Data.SqlClient;
using CFDLib.Entities.ComercioExterior11;
using DevExpress.LookAndFeel;
using System.Drawing;
using Guardata.Core.DataLayer;
using cfdv3_2 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2;
using cfdv3_3 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    // Funciones here is EVRERA's class: the library's namespace Core.Funciones would hide it from the usings above
    using Funciones = LORVAVEX.EVRERA.Funciones;

    partial class CLS_ImportarCFDISAT
    {
        #region ***** test *****
        /// <summary>
        /// Drives the test import end to end from the dialog's four '|' parts: file path, log
        /// folder, show-messages flag and write-log flag. Errors for the file are caught per file
        /// and logged. Errors outside that, such as loading configuration or writing catalogs,
        /// reach the outer catch, which shows them and stores them in ErrorMssg.
        /// </summary>
        public void test_overwrite(string XMLFile_)
        {
            // Created once and handed to GetAddendanumOrden, which returns the object the 3.3
            // branch writes to its order-number log; that branch checks it for null before
            // writing.
            CLS_AddendaNumOrden_Info AddendaNumODen = new CLS_AddendaNumOrden_Info();

            string FullFileName = XMLFile_;

            // Blocks until the test dialog closes.
            string TestOptions = ShowFormTest("Overwite");

            // An empty string means the dialog was closed without a valid OK, so the method
            // returns before any work and before the try, which means the end message is not
            // shown.
            if (string.IsNullOrEmpty(TestOptions)) return;

            // Example: "C:\in\A.xml|C:\logs|True|False" gives the file C:\in\A.xml, log folder
            // C:\logs, message boxes on and log file off. Windows paths cannot hold '|', so the
            // split yields exactly the four parts GenericButton_Click joined.
            FullFileName = TestOptions.Split('|')[0].ToString();

            string TestFilePath = TestOptions.Split('|')[1].ToString();

            // The log file is only appended to when LogFile is true, and GenericButton_Click
            // refuses that choice unless the folder exists, so the empty fallback is not reached
            // through the dialog.
            string logFile = !string.IsNullOrEmpty(TestFilePath) ? System.IO.Path.Combine(TestFilePath, string.Format("Log{0}.txt", DateTime.Now.ToString("yyyyMMddHmmss"))) : string.Empty;

            // The flags arrive as bool.ToString text ("True" or "False"), which Convert.ToBoolean
            // parses back.
            Boolean MessagesBOX = Convert.ToBoolean(TestOptions.Split('|')[2]);
            Boolean LogFile = Convert.ToBoolean(TestOptions.Split('|')[3]);

            try
            {
                //Objetos locales
                CLS_Bitacora_BAL oBitacora_BAL = new CLS_Bitacora_BAL() { ConnectionString = CONFIG.CONN_STRING_BOOK };
                // rr only receives the fuel-statement flag set inside the version branches.
                CLS_SATProcess_DAL rr = new CLS_SATProcess_DAL();

                CLS_BitacoraInfo oBitacoraInfo = new CLS_BitacoraInfo();

                CLS_gMaestraInfo ogMaestraInfo = new CLS_gMaestraInfo();

                CLS_gMaestraSAT_BAL gMaestraBAL = new CLS_gMaestraSAT_BAL();
                CLS_gMaestraSAT_DAL gMaestraDAL = new CLS_gMaestraSAT_DAL();

                CLS_CompaniaBAL oCompaniaBAL = new CLS_CompaniaBAL();

                // Company data is fetched once and given to each CLS_IoXML_BAL reader.
                CLS_CompaniaInfo oFacturakInfo = oCompaniaBAL.GetCompaniaInfo();

                // ConfGeneralInfo is a class field loaded here and again before the loop; the
                // finally block reads its FolderFacturasEmitidas to build the error folder.
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                CLS_AgrupacionesSAT_BAL oAgrupacionBAL = new CLS_AgrupacionesSAT_BAL();
                // Default groupings and the company list are loaded once and shared by every
                // file's reader below.
                List<CLS_AgrupacionesInfo> GLOBAL_Agrupaciones = oAgrupacionBAL.GetAgreupacionesDefault();

                CLS_ComConBAL oCompaniasBAL = new CLS_ComConBAL();
                List<CLS_CompConInfo> CompaniasList = oCompaniasBAL.GetEntityObjects();

                //Obtener los datos de las configuraciones generales
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                // Inicio stays true throughout this method, so in the finally block a successfully
                // imported file is not deleted and remains where it was picked.
                bool Inicio = true;

                if (MessagesBOX)
                    MessageBox.Show(string.Format("[{0}] {1}", DateTime.Now, "Termina de cargar la configuración general"));

                if (LogFile)
                    File.AppendAllText(logFile,
                            string.Format("[{0}] {1} {2}", DateTime.Now, "Termina de cargar la configuración general", Environment.NewLine));

                InicializarBooksAdicionales(gMaestraBAL);

                // The list holds only the chosen file, so the loop body runs once; the per-file
                // variables are still reset inside it.
                List<string> PathsXML_ = new List<string>();

                PathsXML_.Add(FullFileName);

                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                foreach (string PatXMLFile in PathsXML_)
                {
                    // ErrorMessage and MoveFile are read by the finally block: an empty
                    // ErrorMessage means success, and MoveFile false leaves the file untouched.
                    string ErrorMessage = string.Empty;

                    bool MoveFile = true;

                    try
                    {
                        // Takes the file name without extension as a provisional UUID so the error
                        // path and log can name the file even if parsing fails. Example:
                        // C:\x\ABC.xml has its last '\' at 4 and '.' at 8, giving Substring(5, 3)
                        // = "ABC". It is replaced by the parsed uuid once reading succeeds.
                        UUIDActivo = PatXMLFile.Substring(PatXMLFile.LastIndexOf("\\") + 1, (PatXMLFile.LastIndexOf(".") - PatXMLFile.LastIndexOf("\\") - 1));

                        // A missing file is recorded as an error but not moved, since there is
                        // nothing to move.
                        if (!File.Exists(PatXMLFile))
                        {
                            MoveFile = false;
                            throw new Exception("Por error del SAT, el archivo no se descargó.");
                        }

                        oBitacoraInfo = new CLS_BitacoraInfo();

                        // A new reader per file. The getters used after parsing read back what
                        // this instance gathered, so the same instance must do both the reading
                        // and the getting.
                        CLS_IoXML_BAL oIoXML = new CLS_IoXML_BAL();
                        oIoXML.FacturakInfo = oFacturakInfo;
                        oIoXML.GralConfig = ConfGeneralInfo;
                        oIoXML.AgrupacionesList = GLOBAL_Agrupaciones;
                        oIoXML.CompanyList = CompaniasList;

                        // IsValid throws on an invalid file, so the catch records the error and the
                        // finally block moves the file aside.
                        if (oIoXML.IsValid(PatXMLFile))
                        {
                            ogMaestraInfo = new CLS_gMaestraInfo();
                            // The raw XML text is kept on ogMaestraInfo; the finally block stores
                            // it in the log record.
                            ogMaestraInfo.XML = oIoXML.ReadTextFile(PatXMLFile, null);

                            // Builds a base comprobante from the master info; each version branch
                            // passes it in to be filled further.
                            CLS_gComprobanteInfo oComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(null, ogMaestraInfo, 0);

                            cfdv3_3.Comprobante MyComprobanteV3_3 = new cfdv3_3.Comprobante();
                            cfdv3_2.Comprobante MyComprobanteV3_2 = new cfdv3_2.Comprobante();

                            // Any version string other than "3.3" takes the older 3.2 path.
                            string VersionXML = gMaestraBAL.GetVersionComprobante(ogMaestraInfo.XML);

                            #region *** Version 3.3 ***
                            if (VersionXML == "3.3")
                            {
                                // The file is parsed again as a typed 3.3 comprobante, which is
                                // also needed later to build the 3.2-shaped copy for payroll.
                                MyComprobanteV3_3 = cfdv3_3.Comprobante.LoadFromFile(PatXMLFile);

                                ogMaestraInfo = oIoXML.GetXMLInfo3_3(ogMaestraInfo, MyComprobanteV3_3, oBitacoraInfo);
                                oIoXML.SetRetencionesLocales33(MyComprobanteV3_3);

                                oComprobanteInfo = oIoXML.CreategComprobanteObject3_3(oComprobanteInfo, MyComprobanteV3_3, PatXMLFile);

                                // From here on, the log record and error file name use the uuid
                                // read from the XML instead of the file name.
                                UUIDActivo = ogMaestraInfo.uuid;

                                if (MessagesBOX)
                                    MessageBox.Show(string.Format("[{0}] {1} : {2} {3} {4}", DateTime.Now, "Agrupación", ogMaestraInfo.AgrupacionId, ogMaestraInfo.Origen, ogMaestraInfo.TipoComprobante));

                                AddendaNumODen = GetAddendanumOrden(ogMaestraInfo, AddendaNumODen);

                                GetComplementoValesDeDespensa(ogMaestraInfo);

                                // The fuel-statement lookup runs only when the general setting
                                // enables it; a null result sets the flag on rr.
                                if (ConfGeneralInfo.EstadoDeCuentaCombustible && GetEstadoDeCuentaCombustible(ogMaestraInfo) == null)
                                    rr.IsNullEstadoDeCuentaCombustible = true;

                                // Writes one line to a new file in the working directory, named
                                // with DateTime.Ticks so each run gets its own file.
                                using (StreamWriter sw = System.IO.File.AppendText(string.Format("{0}\\LOG_OVERWRITE_NUMORDEN{1}.txt", Environment.CurrentDirectory, DateTime.Now.Ticks)))
                                {
                                    if (AddendaNumODen != null)
                                    {
                                        sw.WriteLine($"NumOrden: {AddendaNumODen.numOrden}, UUID: {AddendaNumODen.UUID}");
                                    }
                                    else
                                    {
                                        sw.WriteLine("No encontre el campo NumOrden.");
                                    }

                                    sw.Close();
                                }
                            }
                            #endregion

                            #region *** Old Version ***
                            else
                            {
                                // A load failure is passed on to the outer catch, which records
                                // it as the file's error.
                                try
                                {
                                    MyComprobanteV3_2 = cfdv3_2.Comprobante.LoadFromFile(PatXMLFile);
                                }
                                catch
                                {
                                    throw;
                                }

                                // Same steps as the 3.3 branch but for the older schema; the ISH
                                // tax is read here in place of local retentions.
                                ogMaestraInfo = oIoXML.GetXMLInfo(ogMaestraInfo, MyComprobanteV3_2, oBitacoraInfo);
                                oIoXML.SetImpuestoISH(ref ogMaestraInfo, MyComprobanteV3_2);

                                oComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(oComprobanteInfo, MyComprobanteV3_2, PatXMLFile);

                                UUIDActivo = ogMaestraInfo.uuid;

                                AddendaNumODen = GetAddendanumOrden(ogMaestraInfo, AddendaNumODen);

                                GetComplementoValesDeDespensa(ogMaestraInfo);

                                if (ConfGeneralInfo.EstadoDeCuentaCombustible && GetEstadoDeCuentaCombustible(ogMaestraInfo) == null)
                                    rr.IsNullEstadoDeCuentaCombustible = true;
                            }
                            #endregion

                            // These getters take no arguments, so they return what oIoXML gathered
                            // while reading the comprobante; they must run after the version
                            // branch.
                            List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladosList = oIoXML.GetImpuestosTrasladados();
                            List<CLS_ImpuestosRetencionesInfo> ImpuestosRetencionesList = oIoXML.GetImpuestosRetenidos();
                            List<CLS_PagoSATInfo> PagosList = oIoXML.GetPagos();

                            if (MessagesBOX && PagosList.Count > 0)
                                MessageBox.Show(string.Format("[{0}] {1} : {2}", DateTime.Now, "Pagos", PagosList.Count));

                            List<CLS_ComercioExteriorSATInfo> ComercioExteriorList = oIoXML.GetComercioExteriorList();

                            // Physical table names are resolved by logical name before saving and
                            // passed to every Save2 call. The header and detail names for
                            // gComprobanteSATENC come from separate lookups.
                            string headerImpTrasladosTableName = gMaestraDAL.GetHeaderTableName("Aud_ImpuestosTraslados");
                            string headerImpRetencionesTableName = gMaestraDAL.GetHeaderTableName("Aud_ImpuestosRetenciones");
                            string TableNameComprobante = gMaestraDAL.GetHeaderTableName("gComprobanteSATENC");
                            string TableNameConcepto = gMaestraDAL.GetDetailTableName("gComprobanteSATENC");
                            string TableNamePagoPago = gMaestraDAL.GetHeaderTableName("ComplementosPagosPagoSAT");
                            string TableNamePagoDoctoRelacionado = gMaestraDAL.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
                            string TableNamePagoImpuestos = gMaestraDAL.GetHeaderTableName("ComplementosPagosImpuestosSAT");
                            string TableNamePagoRetencion = gMaestraDAL.GetHeaderTableName("ComplementosPagosRetencionSAT");
                            string TableNamePagoTraslado = gMaestraDAL.GetHeaderTableName("ComplementosPagosTrasladoSAT");
                            string TableNameRecibos = gMaestraDAL.GetHeaderTableName("gRecibosSAT");
                            string TableNameComercioExterior = gMaestraDAL.GetHeaderTableName("ComercioExteriorSAT");
                            string TableNameComercioExteriorMercancia = gMaestraDAL.GetHeaderTableName("ComercioExteriorMercanciaSAT");
                            string TableNameMercanciaDescripcion = gMaestraDAL.GetHeaderTableName("MercanciaDescripcionEspecificaSAT");
                            string TableNameImpuestoProducto = gMaestraDAL.GetHeaderTableName("Aud_ImpuestoProducto");
                            gMaestraDAL.GetHeaderTableName("AddendaNumOrdenSAT");
                            gMaestraDAL.GetHeaderTableName("ValesDeDespensaSAT");
                            gMaestraDAL.GetDetailTableName("ValesDeDespensaSAT");
                            gMaestraDAL.GetHeaderTableName("EstadoDeCuentaCombustibleSAT");

                            CLS_ReciboSAT_BAL ReciboSAT_BAL = new CLS_ReciboSAT_BAL();

                            // Comprobante, entity and the payroll lists start empty so Save2 gets
                            // non-null arguments when the file is not a payroll receipt.
                            cfdv3_2.Comprobante Comprobante = new cfdv3_2.Comprobante();
                            List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> NominaEntityList = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();
                            CFDLib.Entities.NominaEntity entity = new CFDLib.Entities.NominaEntity();
                            List<CFDLib.Entities.NominaEntity> lstnomina = new List<CFDLib.Entities.NominaEntity>();

                            // Only payroll receipts fill the payroll lists, and Origen must match
                            // this text exactly.
                            if (ogMaestraInfo.Origen == "Recibos de Nómina")
                            {
                                if (VersionXML == "3.3")
                                {
                                    // The payroll builders take a 3.2 comprobante, so for 3.3 a
                                    // 3.2-shaped copy is built from the fields they need.
                                    // Complemento.Any is assigned rather than rebuilt, so the
                                    // payroll node is carried over.
                                    Comprobante.Complemento = new cfdv3_2.ComprobanteComplemento();

                                    Comprobante.Complemento.Any = MyComprobanteV3_3.Complemento.Any;

                                    Comprobante.Emisor = new cfdv3_2.ComprobanteEmisor();
                                    Comprobante.Emisor.rfc = MyComprobanteV3_3.Emisor.Rfc;
                                    Comprobante.Emisor.nombre = MyComprobanteV3_3.Emisor.Nombre;

                                    Comprobante.Receptor = new cfdv3_2.ComprobanteReceptor();
                                    Comprobante.Receptor.rfc = MyComprobanteV3_3.Receptor.Rfc;
                                    Comprobante.Receptor.nombre = MyComprobanteV3_3.Receptor.Nombre;
                                    // The receiver address has no 3.3 counterpart, so every part
                                    // is set to an empty string.
                                    Comprobante.Receptor.Domicilio = new cfdv3_2.t_Ubicacion();
                                    Comprobante.Receptor.Domicilio.calle = "";
                                    Comprobante.Receptor.Domicilio.noExterior = "";
                                    Comprobante.Receptor.Domicilio.noInterior = "";
                                    Comprobante.Receptor.Domicilio.referencia = "";
                                    Comprobante.Receptor.Domicilio.colonia = "";
                                    Comprobante.Receptor.Domicilio.localidad = "";
                                    Comprobante.Receptor.Domicilio.municipio = "";
                                    Comprobante.Receptor.Domicilio.estado = "";
                                    Comprobante.Receptor.Domicilio.pais = "";
                                    Comprobante.Receptor.Domicilio.codigoPostal = "";

                                    Comprobante.serie = MyComprobanteV3_3.Serie;
                                    Comprobante.folio = MyComprobanteV3_3.Folio;

                                    Comprobante.Moneda = MyComprobanteV3_3.Moneda;
                                    // TipoCambio is turned into text because the 3.2 field it
                                    // fills is a string.
                                    Comprobante.TipoCambio = MyComprobanteV3_3.TipoCambio.ToString();
                                    Comprobante.metodoDePago = MyComprobanteV3_3.MetodoPago;
                                    Comprobante.condicionesDePago = MyComprobanteV3_3.CondicionesDePago;
                                    Comprobante.formaDePago = MyComprobanteV3_3.FormaPago;
                                    Comprobante.subTotal = MyComprobanteV3_3.SubTotal;
                                    Comprobante.total = MyComprobanteV3_3.Total;

                                    Comprobante.Conceptos = new List<cfdv3_2.ComprobanteConcepto>();

                                    // Each 3.3 concept maps to one 3.2 concept, with ClaveUnidad
                                    // filling the unidad field.
                                    foreach (cfdv3_3.ComprobanteConcepto oConcepto in MyComprobanteV3_3.Conceptos)
                                    {
                                        cfdv3_2.ComprobanteConcepto oConceptoNew = new cfdv3_2.ComprobanteConcepto();
                                        oConceptoNew.cantidad = oConcepto.Cantidad;
                                        oConceptoNew.descripcion = oConcepto.Descripcion;
                                        oConceptoNew.importe = oConcepto.Importe;
                                        oConceptoNew.noIdentificacion = oConcepto.NoIdentificacion;
                                        oConceptoNew.unidad = oConcepto.ClaveUnidad;
                                        oConceptoNew.valorUnitario = oConcepto.ValorUnitario;
                                        Comprobante.Conceptos.Add(oConceptoNew);
                                    }

                                    // With no conceptos this index throws, and the per-file catch
                                    // records the file as failed.
                                    Comprobante.Conceptos[0].descripcion = MyComprobanteV3_3.Conceptos[0].Descripcion;
                                }
                                else
                                {
                                    // For 3.2 the parsed comprobante is used directly.
                                    Comprobante = MyComprobanteV3_2;
                                }

                                DataSet FacturaDS = new DataSet();
                                // ReadXml infers one table per repeated element, so the payroll
                                // node appears as a table named Nomina with a Version column.
                                FacturaDS.ReadXml(PatXMLFile);

                                //Obtiene informacion de Nomina
                                if (FacturaDS != null && FacturaDS.Tables.Contains("Nomina") && FacturaDS.Tables["Nomina"].Rows.Count > 0 && FacturaDS.Tables["Nomina"].Columns.Contains("Version"))
                                {
                                    // Only the first Nomina row's Version decides: "1.2" uses the
                                    // 1.2 builder on the DataSet, and any other version re-reads
                                    // the file with the older builder.
                                    if (FacturaDS.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                    {
                                        NominaEntityList = ReciboSAT_BAL.CreateNomina12Object3_3_List(FacturaDS, Comprobante);
                                    }
                                    else
                                    {
                                        lstnomina = ReciboSAT_BAL.CreateNominaObject_List(PatXMLFile, Comprobante);
                                    }
                                }
                            }

                            // NoPago goes by ref into every Save2 call for the file, so a value
                            // Save2 sets carries into the next call.
                            int NoPago = 0;

                            // A file with no payments and no payroll nodes is saved once.
                            // Otherwise each payment and payroll node gets its own Save2 call.
                            if (PagosList.Count == 0 && NominaEntityList.Count == 0 && lstnomina.Count == 0)
                            {
                                string ResultMessagesSaveTM;
                                ResultMessagesSaveTM = gMaestraDAL.Save2(ogMaestraInfo, oComprobanteInfo,
                                                        ImpuestosTrasladosList, ImpuestosRetencionesList,
                                                        headerImpTrasladosTableName, headerImpRetencionesTableName, TableNameComprobante,
                                                        TableNameConcepto, TableNameImpuestoProducto, TableNamePagoPago,
                                                        TableNamePagoDoctoRelacionado, TableNamePagoImpuestos, TableNamePagoRetencion,
                                                        TableNamePagoTraslado, ref NoPago, PagosList, NominaEntityList,
                                                        TableNameRecibos, Comprobante,
                                                        entity, ComercioExteriorList, TableNameComercioExterior,
                                                        TableNameComercioExteriorMercancia, TableNameMercanciaDescripcion,
                                                        null, "", null, "", "", null, "");

                                // A non-empty return from Save2 is treated as failure and turned
                                // into an exception, so the per-file catch logs it and the file is
                                // moved to the error folder.
                                if (!string.IsNullOrEmpty(ResultMessagesSaveTM))
                                {
                                    throw new Exception(ResultMessagesSaveTM);
                                }
                            }
                            else
                            {
                                // The original uuid is kept so each extra node gets a suffix built
                                // from it, not from an already suffixed one.
                                string UUIDOtroNodo = ogMaestraInfo.uuid;

                                if (PagosList.Count > 0)
                                {
                                    for (int i = 0; i < PagosList.Count; i++)
                                    {
                                        // Each call gets a one-item payment list, so that save
                                        // carries only this node's payment data.
                                        List<CLS_PagoSATInfo> pagos = new List<CLS_PagoSATInfo>();
                                        pagos.Add(PagosList[i]);

                                        // The first node keeps the real uuid and later ones get
                                        // -index. For example, with three payments the saves use
                                        // U, U-1 and U-2, and the comprobante info gets the same
                                        // value.
                                        if (i > 0)
                                        {
                                            ogMaestraInfo.uuid = $"{UUIDOtroNodo}-{i.ToString()}";
                                            oComprobanteInfo.UUID = $"{UUIDOtroNodo}-{i.ToString()}";
                                        }

                                        string ResultMessagesSaveTM;
                                        ResultMessagesSaveTM = gMaestraDAL.Save2(ogMaestraInfo, oComprobanteInfo,
                                                                ImpuestosTrasladosList, ImpuestosRetencionesList,
                                                                headerImpTrasladosTableName, headerImpRetencionesTableName, TableNameComprobante,
                                                                TableNameConcepto, TableNameImpuestoProducto, TableNamePagoPago,
                                                                TableNamePagoDoctoRelacionado, TableNamePagoImpuestos, TableNamePagoRetencion,
                                                                TableNamePagoTraslado, ref NoPago, pagos, NominaEntityList,
                                                                TableNameRecibos, Comprobante,
                                                                entity, ComercioExteriorList, TableNameComercioExterior,
                                                                TableNameComercioExteriorMercancia, TableNameMercanciaDescripcion,
                                                                null, "", null, "", "", null, "");

                                        if (MessagesBOX)
                                            MessageBox.Show(string.Format("[{0}] {1} : {2}", DateTime.Now, "Termina de guardar el comprobante con pago", ResultMessagesSaveTM));

                                        // An error stops the loop, so later nodes are not saved
                                        // and the file goes to the error path.
                                        if (!string.IsNullOrEmpty(ResultMessagesSaveTM))
                                        {
                                            throw new Exception(ResultMessagesSaveTM);
                                        }
                                    }
                                }

                                // The payroll 1.2 nodes follow the same per-node scheme, one item
                                // per call, while the full payment list is still passed.
                                if (NominaEntityList.Count > 0)
                                {
                                    for (int i = 0; i < NominaEntityList.Count; i++)
                                    {
                                        List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> nominaNew = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();
                                        nominaNew.Add(NominaEntityList[i]);

                                        if (i > 0)
                                        {
                                            ogMaestraInfo.uuid = $"{UUIDOtroNodo}-{i.ToString()}";
                                            oComprobanteInfo.UUID = $"{UUIDOtroNodo}-{i.ToString()}";
                                        }

                                        string ResultMessagesSaveNomina12 = gMaestraDAL.Save2(ogMaestraInfo, oComprobanteInfo,
                                                        ImpuestosTrasladosList, ImpuestosRetencionesList,
                                                        headerImpTrasladosTableName, headerImpRetencionesTableName, TableNameComprobante,
                                                        TableNameConcepto, TableNameImpuestoProducto, TableNamePagoPago,
                                                        TableNamePagoDoctoRelacionado, TableNamePagoImpuestos, TableNamePagoRetencion,
                                                        TableNamePagoTraslado, ref NoPago, PagosList, nominaNew,
                                                        TableNameRecibos, Comprobante,
                                                        entity, ComercioExteriorList, TableNameComercioExterior,
                                                        TableNameComercioExteriorMercancia, TableNameMercanciaDescripcion,
                                                        null, "", null, "", "", null, "");

                                        if (MessagesBOX)
                                            MessageBox.Show(string.Format("[{0}] {1} : {2}", DateTime.Now, "Termina de guardar el comprobante con nomina12", ResultMessagesSaveNomina12));

                                        if (!string.IsNullOrEmpty(ResultMessagesSaveNomina12))
                                        {
                                            throw new Exception(ResultMessagesSaveNomina12);
                                        }
                                    }
                                }

                                if (lstnomina.Count > 0)
                                {
                                    // Older payroll nodes are passed one by one as the entity
                                    // argument rather than as a list.
                                    for (int i = 0; i < lstnomina.Count; i++)
                                    {
                                        if (i > 0)
                                        {
                                            ogMaestraInfo.uuid = $"{UUIDOtroNodo}-{i.ToString()}";
                                            oComprobanteInfo.UUID = $"{UUIDOtroNodo}-{i.ToString()}";
                                        }

                                        string ResultMessagesNomina11 = gMaestraDAL.Save2(ogMaestraInfo, oComprobanteInfo,
                                                        ImpuestosTrasladosList, ImpuestosRetencionesList,
                                                        headerImpTrasladosTableName, headerImpRetencionesTableName, TableNameComprobante,
                                                        TableNameConcepto, TableNameImpuestoProducto, TableNamePagoPago,
                                                        TableNamePagoDoctoRelacionado, TableNamePagoImpuestos, TableNamePagoRetencion,
                                                        TableNamePagoTraslado, ref NoPago, PagosList, NominaEntityList,
                                                        TableNameRecibos, Comprobante,
                                                        lstnomina[i], ComercioExteriorList, TableNameComercioExterior,
                                                        TableNameComercioExteriorMercancia, TableNameMercanciaDescripcion,
                                                        null, "", null, "", "", null, "");

                                        if (MessagesBOX)
                                            MessageBox.Show(string.Format("[{0}] {1} : {2}", DateTime.Now, "Termina de guardar el comprobante con nomina11", ResultMessagesNomina11));

                                        if (!string.IsNullOrEmpty(ResultMessagesNomina11))
                                        {
                                            throw new Exception(ResultMessagesNomina11);
                                        }
                                    }
                                }
                            }

                            // The client, supplier, worker and product datasets are class fields
                            // passed by ref. They are only written to the database after the loop.
                            CLS_AdditionalComponentsBAL oCLS_AdditionalComponentsBAL = new CLS_AdditionalComponentsBAL();

                            try
                            {
                                // Any failure while filling these datasets is ignored, so it does
                                // not mark the file as failed.
                                oCLS_AdditionalComponentsBAL.FillAdditionalBooks(ogMaestraInfo.Origen, PatXMLFile, ref ClientsDataset, ref SuppliersDataset, ref TrabajadorDataset, ref ProductDataset, ref SupplierProductDataset, ref TrabajadorProductDataset);
                            }
                            catch (Exception)
                            {
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Shown even when message boxes are switched off.
                        MessageBox.Show(ex.Message);

                        // StringLimit cuts the message to 100 characters with "...", and sqlEscape
                        // processes it before it goes into the log record.
                        ErrorMessage = Funciones.sqlEscape(Funciones.StringLimit(ex.Message, 100, "..."));
                    }
                    finally
                    {
                        if (MoveFile)
                        {
                            // Failed files go to ERRORES_IMPORTAR under the configured
                            // issued-invoices folder, which is created on first use.
                            string newpath = string.Format("{0}\\ERRORES_IMPORTAR\\", ConfGeneralInfo.FolderFacturasEmitidas);

                            if (!Directory.Exists(newpath))
                                Directory.CreateDirectory(newpath);

                            newpath = System.IO.Path.Combine(newpath, string.Format("{0}.xml", UUIDActivo));

                            // Any earlier copy with the same name is removed first, since
                            // File.Move throws when the destination already exists.
                            if (System.IO.File.Exists(newpath))
                                System.IO.File.Delete(newpath);

                            // On success the file is deleted only when Inicio is false. On failure
                            // it is moved and named by UUIDActivo.
                            if (string.IsNullOrEmpty(ErrorMessage))
                            {
                                if (!Inicio && System.IO.File.Exists(PatXMLFile))
                                    System.IO.File.Delete(PatXMLFile);
                            }
                            else if (System.IO.File.Exists(PatXMLFile))
                                System.IO.File.Move(PatXMLFile, newpath);

                            // The log message then names where the file went, e.g. "error text
                            // [<folder>\ERRORES_IMPORTAR\ABC.xml]".
                            if (!string.IsNullOrEmpty(ErrorMessage))
                                ErrorMessage = string.Format("{0} [{1}]", ErrorMessage, newpath);
                        }

                        // One log record is saved per file, holding "OK" on success or the error
                        // text.
                        oBitacoraInfo = new CLS_BitacoraInfo();
                        oBitacoraInfo.Message = string.IsNullOrEmpty(ErrorMessage) ? "OK" : ErrorMessage;
                        oBitacoraInfo.Evento = "Importación";
                        oBitacoraInfo.FileName = string.Format("{0}.xml", UUIDActivo);
                        oBitacoraInfo.FullFileName = PatXMLFile;

                        oBitacoraInfo.FechaImportacion = DateTime.Now;

                        // Falls back to empty XML and "Desconocido" when reading never filled
                        // these values.
                        if (ogMaestraInfo != null)
                        {
                            oBitacoraInfo.XML = string.IsNullOrEmpty(ogMaestraInfo.XML) ? "" : ogMaestraInfo.XML;
                            oBitacoraInfo.Origen = string.IsNullOrEmpty(ogMaestraInfo.Origen) ? "Desconocido" : ogMaestraInfo.Origen;
                        }
                        else
                        {
                            oBitacoraInfo.XML = "";
                            oBitacoraInfo.Origen = "Desconocido";
                        }

                        oBitacoraInfo.FechaDeEvento = DateTime.Now;
                        oBitacoraInfo.Usuario = gUsuario.Login;

                        oBitacora_BAL.Save(oBitacoraInfo);
                    }
                }

                // Each catalog is written only when its auto-import flag is on and it has header
                // rows. Any failure goes to the outer catch, which shows and records it; later
                // catalogs are not written.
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
                    throw;
                }
            }
            catch (Exception ex)
            {
                // Reached by failures outside the per-file try, such as configuration loading or a
                // catalog Update.
                MessageBox.Show(ex.Message);
                this.ErrorMssg = string.Format("Test_Overwrite:{0}", ex.Message);
                return;
            }
            finally
            {
                // Runs after a normal end and after the return in the catch above.
                MessageBox.Show("TEST finalizado");
            }
        }

        /// <summary>
        /// Builds a throwaway dialog in code and returns the pipe-joined text that
        /// GenericButton_Click leaves in ResultLabel, or an empty string if the user closes the
        /// dialog without a valid OK. Opcion only changes the title.
        /// </summary>
        public string ShowFormTest(string Opcion="")
        {
            System.Windows.Forms.Form form = new System.Windows.Forms.Form();

            form.Name = "TestXML";
            form.Text = "Test XML " + Opcion;
            form.Size = new System.Drawing.Size(300, 300);

            System.Windows.Forms.Label label = new System.Windows.Forms.Label();
            label.Dock = System.Windows.Forms.DockStyle.Bottom;
            label.Text = "Archivo XML";

            form.Controls.Add(label);

            System.Windows.Forms.TextBox txtbox = new System.Windows.Forms.TextBox();
            txtbox.Dock = System.Windows.Forms.DockStyle.Bottom;
            txtbox.Name = "FileNameTextBox";

            // Both text boxes share one double-click handler, which tells them apart by Name.
            txtbox.DoubleClick += new System.EventHandler(GenericTextBox_DoubleClick);

            form.Controls.Add(txtbox);

            label = new System.Windows.Forms.Label();
            label.Dock = System.Windows.Forms.DockStyle.Bottom;
            label.Text = "Ruta de Log";

            form.Controls.Add(label);

            txtbox = new System.Windows.Forms.TextBox();
            txtbox.Dock = System.Windows.Forms.DockStyle.Bottom;
            txtbox.Name = "LogTextBox";

            txtbox.DoubleClick += new System.EventHandler(GenericTextBox_DoubleClick);

            form.Controls.Add(txtbox);

            System.Windows.Forms.Button button = new System.Windows.Forms.Button();
            button.Dock = System.Windows.Forms.DockStyle.Bottom;
            button.Name = "OKButton";
            button.Text = "OK";

            button.Click += new System.EventHandler(GenericButton_Click);

            form.Controls.Add(button);

            label = new System.Windows.Forms.Label();
            label.Dock = System.Windows.Forms.DockStyle.Bottom ;
            // This label carries the result back and stays empty unless the OK click passes
            // validation.
            label.Name = "ResultLabel";
            label.Text = "";

            form.Controls.Add(label);

            System.Windows.Forms.CheckBox checkbox = new System.Windows.Forms.CheckBox();
            checkbox.Dock = System.Windows.Forms.DockStyle.Bottom;

            checkbox.Name = "MessagesCheckBox";
            checkbox.Text = "Mostrar mensajes durante el proceso";

            form.Controls.Add(checkbox);

            checkbox = new System.Windows.Forms.CheckBox();
            checkbox.Dock = System.Windows.Forms.DockStyle.Bottom;

            checkbox.Name = "LogCheckBox";
            checkbox.Text = "Guardar mensajes durante el proceso [Ruta de Log]";

            form.Controls.Add(checkbox);




            // ShowDialog hides the form rather than disposing it when it closes, so its controls
            // can still be read afterwards.
            form.ShowDialog();

            // Controls are looked up by Name, so the names set above must match those used in the
            // click handlers. The form is disposed once the text is taken.
            string result = form.Controls["ResultLabel"].Text;
            form.Dispose();
            return result;

        }

        /// <summary>
        /// A double-click opens a file picker for the XML box or a folder picker for the log box.
        /// The text changes only when the chosen path exists, so cancelling, which leaves an empty
        /// name or path, keeps the old text.
        /// </summary>
        private void GenericTextBox_DoubleClick(object sender, EventArgs e)
        {
            System.Windows.Forms.TextBox txt = (System.Windows.Forms.TextBox)(object)sender;
            // The text boxes are added straight to the form, so Parent is the form.
            System.Windows.Forms.Form form = (System.Windows.Forms.Form)(object)txt.Parent;

            if (txt.Name == "FileNameTextBox")
            {
                System.Windows.Forms.OpenFileDialog openFileDialog = new System.Windows.Forms.OpenFileDialog();
                openFileDialog.Filter = "Archivos XML|*.XML";
                openFileDialog.ShowDialog();
                
                if (System.IO.File.Exists(openFileDialog.FileName))
                    form.Controls["FileNameTextBox"].Text = openFileDialog.FileName;
            }

            if (txt.Name == "LogTextBox")
            {
                System.Windows.Forms.FolderBrowserDialog directoryController = new System.Windows.Forms.FolderBrowserDialog();
                directoryController.ShowDialog();

                if (System.IO.Directory.Exists(directoryController.SelectedPath))
                    form.Controls["LogTextBox"].Text = directoryController.SelectedPath;
            }
        }

        /// <summary>
        /// Generic button_ click.
        /// </summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">E.</param>
        private void GenericButton_Click(object sender, EventArgs e)
        {
            // The button sits directly on the form, so Parent gives the form whose controls are
            // read by Name.
            System.Windows.Forms.Form form = (System.Windows.Forms.Form)(object)((System.Windows.Forms.Button)sender).Parent;

            try
            {
                string filename = form.Controls["FileNameTextBox"].Text;
                string logpath = form.Controls["LogTextBox"].Text;
                bool messagesbox = ((System.Windows.Forms.CheckBox)(object)form.Controls["MessagesCheckBox"]).Checked;
                bool logfile = ((System.Windows.Forms.CheckBox)(object)form.Controls["LogCheckBox"]).Checked;

                // A failed check shows a message and leaves the form open with ResultLabel empty.
                // The log folder is only required when the log box is ticked.
                if (string.IsNullOrEmpty(filename)) throw new Exception("Falta capturar Archivo XML");
                if (!File.Exists(filename)) throw new Exception("No existe el archivo XML");
                if (logfile && string.IsNullOrEmpty(logpath)) throw new Exception("Falta capturar Directorio de Log");
                if (logfile && !Directory.Exists(logpath)) throw new Exception("Falta capturar Directorio de Log");

                // Joins the four values with '|', with the bools written as "True" or "False",
                // e.g. "C:\in\A.xml|C:\logs|False|True".
                form.Controls["ResultLabel"].Text = string.Format("{0}|{1}|{2}|{3}",
                                                                filename,
                                                                logpath,
                                                                messagesbox,
                                                                logfile
                                                                );

                // Close ends ShowDialog in ShowFormTest, which then reads ResultLabel.
                form.Close();
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("GenericButton_Click:{0}", ex.Message));
            }

        }
        #endregion


        public string PathXMLs { get; set; }
        public DataTable dtImported { get; set; }
        public int ProgressImport { get; set; }

        public string MssgByXML { get; set; }
        public string MssgGeneral { get; set; }

        public CLS_SolicitudInfo WSSolicitudInfo { get; set; }

    }
}
