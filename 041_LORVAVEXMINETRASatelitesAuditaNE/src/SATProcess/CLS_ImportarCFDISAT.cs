/*
 * Runs one CFDI XML file through the SAT import and save pipeline from a small test form, with
 * optional message boxes and a text log. ShowFormTest builds a modal form whose OK handler,
 * GenericButton_Click, checks the inputs and packs file path, log folder and two flags into one
 * pipe-separated string that test_overwrite splits apart. test_overwrite reads the file using the
 * model for its comprobante version and saves it through Save2 either once or once per payment or
 * payroll entry. It moves a failed file to an error folder and writes a log entry for the file.
 * Auxiliary datasets filled during the import are written back afterwards.
 */
using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using CFDLib.Enums;
using LORVAVEX.EVRERA.Config;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.EBOOK.BusinessLayer;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.EVRERA.GLOBAL;
using System.IO;
using LORVAVEX.EVRERA;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    partial class CLS_ImportarCFDISAT
    {
        #region Testing via Form
        /// <summary>
        /// Returns early without touching anything when the form is closed without a valid OK,
        /// because ShowFormTest then yields an empty string. Otherwise the path entered in the form
        /// replaces the argument. Every error, including a failed save, is shown in a message box
        /// and stored in ErrorMssg rather than thrown to the caller.
        /// </summary>
        public void test_overwrite(string XMLFile_)
        {
            CLS_AddendaNumOrden_Info AddendaNumOrdenInfo = new CLS_AddendaNumOrden_Info();
            CLS_ValesDeDespensa_Info ValesDeDespensaInfo = new CLS_ValesDeDespensa_Info();
            CLS_EstadoDeCuentaCombustibleInfo EstadoDeCuentaCombustibleInfo = new CLS_EstadoDeCuentaCombustibleInfo();
            string path = XMLFile_;
            string data;
            // ShowFormTest blocks until the dialog closes; the "Overwite" text only goes into the
            // window title.
            data = ShowFormTest("Overwite");
            // An empty result means the user closed the dialog without a successful OK, because
            // only GenericButton_Click writes the result label.
            if (string.IsNullOrEmpty(data))
            {
                return;
            }
            // The fields come in the order GenericButton_Click writes them: file, log folder,
            // show-messages flag, write-log flag. For example "C:\in\A.xml|C:\logs|True|False"
            // gives path C:\in\A.xml, log folder C:\logs, messages on and file logging off.
            path = data.Split('|')[0].ToString();
            string pathLogFolder = data.Split('|')[1].ToString();
            // With no log folder the log path stays empty. The button handler refuses an empty or
            // missing folder when logging is checked, so writeLogFile is never true with an empty
            // path here. The file name carries the current time, so each run starts a new log
            // file.
            string pathFileLog = !string.IsNullOrEmpty(pathLogFolder) ? Path.Combine(pathLogFolder, string.Format("Log{0}.txt", DateTime.Now.ToString("yyyyMMddHmmss"))) : string.Empty;
            // The flags were written with bool.ToString, so they arrive as "True" or "False",
            // which Convert.ToBoolean parses back.
            var showMessages = Convert.ToBoolean(data.Split('|')[2].ToString());
            var writeLogFile = Convert.ToBoolean(data.Split('|')[3].ToString());
            try
            {
                string message = string.Empty;
                // The log entry for each processed file is saved through this object on the
                // CONN_STRING_BOOK connection, in the per-file finally block.
                CLS_Bitacora_BAL bitacoraBAL = new CLS_Bitacora_BAL { ConnectionString = CONFIG.CONN_STRING_BOOK };
                CLS_SATProcess_DAL impCFDsSatDAL = new CLS_SATProcess_DAL();
                LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_BitacoraInfo bitacoraEntity = new LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_BitacoraInfo();
                LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_gMaestraInfo mst = new LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_gMaestraInfo();
                CLS_gMaestraSAT_BAL gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                CLS_gMaestraSAT_DAL gMaestraSAT_DAL = new CLS_gMaestraSAT_DAL();
                CLS_CompaniaBAL compañiaBAL = new CLS_CompaniaBAL();
                // Company data is loaded once and handed as FacturakInfo to every CLS_IoXML_BAL
                // created in the loop.
                CLS_CompaniaInfo databooksDefaultInfo = compañiaBAL.GetCompaniaInfo();
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                // Groupings and the company list are loaded once here and shared by every parser
                // instance in the loop.
                List<Guardata.Core.EntityObjects.CLS_AgrupacionesInfo> AgrupacionesList = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();
                List<Guardata.Core.EntityObjects.CLS_CompConInfo> CompanyList = new Guardata.Core.BusinessLayer.CLS_ComConBAL().GetEntityObjects();
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                // Stays true for the whole run and decides in the finally block whether a
                // successfully imported file is removed from its source folder.
                bool DeleteXML = true;
                if (showMessages)
                {
                    MessageBox.Show(string.Format("[{0}] {1}", DateTime.Now, "Termina de cargar la configuración general"));
                }
                if (writeLogFile)
                {
                    File.AppendAllText(pathFileLog, string.Format("[{0}] {1} {2}", DateTime.Now, "Termina de cargar la configuración general", Environment.NewLine));
                }
                ///para los libros adicionales
                InicializarBooksAdicionales(gMaestraSAT_BAL);
                List<string> RecibosList = new List<string>();
                List<string> NominasList = new List<string>();
                List<string> ComercioExteriorList = new List<string>();
                List<string> XMLs = new List<string>();
                // XMLs holds only the path chosen in the form, so the loop below runs once per
                // call. The per-file try, catch and finally still handle that one file the same
                // way a batch entry would be handled.
                XMLs.Add(path);

                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                foreach (string archivo in XMLs)
                {
                    #region Each file
                    string MssgImportacion = string.Empty;
                    // Set to false only when the file does not exist. The finally block then
                    // neither creates the error folder nor tries to move a file that isn't there,
                    // but it still writes the log entry.
                    bool RemoverArchivo = true;
                    // Reset so that the log entry falls back to empty XML and origin "Desconocido"
                    // when the file fails before the master object is created.
                    mst = null;
                    try
                    {
                        #region Read Xml

                        // Takes the text between the last backslash and the last dot as a first
                        // identifier for the log and the error copy. For "C:\in\ABC.xml" the
                        // backslash is at 5 and the dot at 9, so Substring(6, 3) gives "ABC". With
                        // no backslash, LastIndexOf returns -1 and the start becomes 0. The name
                        // is set before the existence check, so a missing file is still logged
                        // under it.
                        UUIDActivo = archivo.Substring(archivo.LastIndexOf("\\")+1, archivo.LastIndexOf(".") - archivo.LastIndexOf("\\") - 1);
                        if (!File.Exists(archivo))
                        {
                            RemoverArchivo = false;
                            // The exception lands in the per-file catch, which turns its text into
                            // the log message.
                            throw new Exception("Por error del SAT, el archivo no se descargó.");
                        }

                        bitacoraEntity = new LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_BitacoraInfo();
                        // Each file gets a fresh parser that holds the shared configuration,
                        // company data, groupings and company list loaded before the loop.
                        CLS_IoXML_BAL ioXMLBAL = new CLS_IoXML_BAL() //CUIDADO 
                        {
                            FacturakInfo = databooksDefaultInfo,
                            GralConfig = ConfGeneralInfo,
                            AgrupacionesList = AgrupacionesList,
                            CompanyList = CompanyList
                        };

                        // When IsValid is false nothing is parsed or saved and no exception is
                        // raised. The log entry for the file then says "OK" with origin
                        // "Desconocido".
                        if (ioXMLBAL.IsValid(archivo))
                        {
                            //it's a xml file
                            mst = new LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_gMaestraInfo();
                            // The raw text is kept on mst so that GetVersionComprobante can
                            // inspect it and the log entry can store the XML.
                            mst.XML = ioXMLBAL.ReadTextFile(archivo, null);
                            // A first gComprobante object is built from mst while mst holds only
                            // the XML; the version branch below rebuilds it from the loaded
                            // comprobante.
                            Guardata.Core.EntityObjects.CLS_gComprobanteInfo gComprobanteInfo = Guardata.Core.BusinessLayer.CLS_IoXMLBAL.CreategComprobanteObject(null, mst, 0);

                            // Both typed objects exist before the branch, so the payroll code
                            // after it can read either one whichever was loaded; the one not
                            // loaded stays empty.
                            var compNewObject33 = new Guardata.Core.EntityObjects.cfdv3_3.Comprobante();
                            var compNewObject32 = new Guardata.Core.EntityObjects.cfdv3_2.Comprobante();
                            // Only the exact string "3.3" takes the 3.3 path. Any other value,
                            // including an empty one, is read with the 3.2 model.
                            string version = gMaestraSAT_BAL.GetVersionComprobante(mst.XML);
                            if (version == "3.3")
                            {
                                compNewObject33 = Guardata.Core.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(archivo);
                                // GetXMLInfo3_3 returns the filled master record, which replaces
                                // mst; bitacoraEntity is passed in with it.
                                mst = ioXMLBAL.GetXMLInfo3_3(mst, compNewObject33, bitacoraEntity);
                                ioXMLBAL.SetRetencionesLocales33(compNewObject33);
                                gComprobanteInfo = ioXMLBAL.CreategComprobanteObject3_3(gComprobanteInfo, compNewObject33, archivo);

                                // From here on, the log entry and the error copy are named after
                                // the UUID read from the XML instead of the file name.
                                UUIDActivo = mst.uuid;

                                if (showMessages)
                                {
                                    MessageBox.Show(string.Format("[{0}] {1} : {2} {3} {4}", DateTime.Now, "Agrupación", mst.AgrupacionId, mst.Origen, mst.TipoComprobante));
                                }

                                // A fresh info object is passed for each file so that no data
                                // carries over from an earlier file. The result, which may be
                                // null, is written to the order-number log just below.
                                AddendaNumOrdenInfo = GetAddendanumOrden(mst, new CLS_AddendaNumOrden_Info());
                                GetComplementoValesDeDespensa(mst);
                                // The fuel statement lookup runs only when the general
                                // configuration enables it, because && skips
                                // GetEstadoDeCuentaCombustible otherwise. A null result raises the
                                // flag on impCFDsSatDAL.
                                if(ConfGeneralInfo.EstadoDeCuentaCombustible == true && GetEstadoDeCuentaCombustible(mst) == null)
                                {
                                    impCFDsSatDAL.IsNullEstadoDeCuentaCombustible = true;
                                }
                                // Each 3.3 file writes a separate text file in the process's
                                // current directory, named uniquely with DateTime.Now.Ticks. It
                                // holds either the order number with its UUID or a not-found line.
                                // The 3.2 branch writes no such file.
                                using (StreamWriter sw = File.AppendText(string.Format(@"{0}\LOG_OVERWRITE_NUMORDEN{1}.txt", Environment.CurrentDirectory, DateTime.Now.Ticks)))
                                {
                                    if (AddendaNumOrdenInfo != null)
                                        sw.WriteLine("NumOrden: " + AddendaNumOrdenInfo.numOrden + ", UUID: " + AddendaNumOrdenInfo.UUID);
                                    else
                                        sw.WriteLine("No encontre el campo NumOrden.");
                                    sw.Close();
                                }
                            }
                            else
                            {
                                // A load failure is passed on to the outer catch, so the empty
                                // object created above is never processed or saved.
                                try
                                {
                                    compNewObject32 = Guardata.Core.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(archivo);
                                }
                                catch { throw; }
                                // Follows the same order as the 3.3 branch, using the 3.2 methods.
                                // SetImpuestoISH receives mst by ref.
                                mst = ioXMLBAL.GetXMLInfo(mst, compNewObject32, bitacoraEntity);
                                ioXMLBAL.SetImpuestoISH(ref mst, compNewObject32);
                                gComprobanteInfo = Guardata.Core.BusinessLayer.CLS_IoXMLBAL.CreategComprobanteObject(gComprobanteInfo, compNewObject32, archivo);

                                UUIDActivo = mst.uuid;



                                AddendaNumOrdenInfo = GetAddendanumOrden(mst, new CLS_AddendaNumOrden_Info());
                                GetComplementoValesDeDespensa(mst);
                                if (ConfGeneralInfo.EstadoDeCuentaCombustible == true &&  GetEstadoDeCuentaCombustible(mst) == null)
                                {
                                    impCFDsSatDAL.IsNullEstadoDeCuentaCombustible = true;
                                }
                                
                            }

                            // These lists are read after the version branch, from the same parser
                            // that handled this file, and they feed every Save2 call below.
                            List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladosList = ioXMLBAL.GetImpuestosTrasladados();
                            List<CLS_ImpuestosRetencionesInfo> ImpuestosRetencionesList = ioXMLBAL.GetImpuestosRetenidos();
                            List<CLS_PagoSATInfo> PagosList = ioXMLBAL.GetPagos();
                            
                            // The payment count is shown only when there is at least one payment.
                            if(showMessages && PagosList.Count > 0)
                            {
                                MessageBox.Show(string.Format("[{0}] {1} : {2}", DateTime.Now, "Pagos", PagosList.Count));
                            }
                            
                            //ComercioExterior
                            List<CLS_ComercioExteriorSATInfo> ComercioExteriorSATList = ioXMLBAL.GetComercioExteriorList();
                            // Table names are looked up through gMaestraDAl from fixed keys before
                            // any save, so each Save2 call receives them as plain strings.
                            string impuestoTrasladosTableName = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosTraslados");
                            string impuestoRetencionesTableName = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosRetenciones");
                            string headerTableName = gMaestraDAl.GetHeaderTableName("gComprobanteSATENC");
                            string detailTableName = gMaestraDAl.GetDetailTableName("gComprobanteSATENC");
                            //PAGOS
                            string headerPagoTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosPagoSAT");
                            // Payment complement data uses five names: payment, related document,
                            // taxes, withholdings and transfers, each looked up separately.
                            string headerDRTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
                            string headerIPagoTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosImpuestosSAT");
                            string headerRPagoTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosRetencionSAT");
                            string headerTPagoTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosTrasladoSAT");
                            //RECIBOS
                            string headerReciboTableName = gMaestraDAl.GetHeaderTableName("gRecibosSAT");
                            //COMERCIO EXTERIOR
                            string comercioExteriorTableName = gMaestraDAl.GetHeaderTableName("ComercioExteriorSAT");
                            string comercioExteriorMercanciaTableName = gMaestraDAl.GetHeaderTableName("ComercioExteriorMercanciaSAT");
                            string comercioExteriorMercanciaDescripciónEspecíficaName = gMaestraDAl.GetHeaderTableName("MercanciaDescripcionEspecificaSAT");
                            //COMPLEMENTOS CONCEPTOS IMPUESTOS PRODUCTOS
                            string complementosConceptosImpuestosProductosTableName = gMaestraDAl.GetHeaderTableName("Aud_ImpuestoProducto");

                            string addendaNumOrdenTableName = gMaestraDAl.GetHeaderTableName("AddendaNumOrdenSAT");
                            string valesDeDespensaTableName = gMaestraDAl.GetHeaderTableName("ValesDeDespensaSAT");
                            string valesDeDespensaTableDetailName = gMaestraDAl.GetDetailTableName("ValesDeDespensaSAT");
                            string estadoDeCuentaCombustibleTableName = gMaestraDAl.GetHeaderTableName("EstadoDeCuentaCombustibleSAT");


                            // Builds the payroll entries for receipt files below.
                            CLS_ReciboSAT_BAL ReciboSAT_BAL = new CLS_ReciboSAT_BAL();

                            // Carries payroll data in the 3.2 shape. For files that are not
                            // payroll receipts it stays empty and is passed to Save2 as it is.
                            Guardata.Core.EntityObjects.cfdv3_2.Comprobante compNewObject = new Guardata.Core.EntityObjects.cfdv3_2.Comprobante();
                            CFDLib.Entities.Complementos.Nomina12.NominaEntity nominaObject = new CFDLib.Entities.Complementos.Nomina12.NominaEntity();
                            List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> nominaList = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();
                            // This empty payroll 1.1 object is passed to every Save2 call except
                            // those in the 1.1 loop, which pass the real entry in its place.
                            CFDLib.Entities.NominaEntity nominaObjectVersion11 = new CFDLib.Entities.NominaEntity();
                            List<CFDLib.Entities.NominaEntity> nominaList11 = new List<CFDLib.Entities.NominaEntity>();

                            // Only an origin of exactly "Recibos de Nómina" builds payroll
                            // entries; all other origins go straight to the save.
                            if (mst.Origen == "Recibos de Nómina")
                            {
                                // The payroll builders take a 3.2 comprobante, so a 3.3 file is
                                // copied field by field into the 3.2 model. The copy covers
                                // complement nodes, issuer, receiver, series, folio, currency,
                                // payment data, totals and concepts.
                                if (version == "3.3")
                                {
                                    compNewObject.Complemento = new Guardata.Core.EntityObjects.cfdv3_2.ComprobanteComplemento();
                                    compNewObject.Complemento.Any = compNewObject33.Complemento.Any;
                                    compNewObject.Emisor = new Guardata.Core.EntityObjects.cfdv3_2.ComprobanteEmisor();
                                    compNewObject.Emisor.rfc = compNewObject33.Emisor.Rfc;
                                    compNewObject.Emisor.nombre = compNewObject33.Emisor.Nombre;
                                    compNewObject.Receptor = new Guardata.Core.EntityObjects.cfdv3_2.ComprobanteReceptor();
                                    compNewObject.Receptor.rfc = compNewObject33.Receptor.Rfc;
                                    compNewObject.Receptor.nombre = compNewObject33.Receptor.Nombre;
                                    // Nothing is copied into the receiver address from the 3.3
                                    // object, so every field is set to an empty string and the
                                    // address object is complete but blank.
                                    compNewObject.Receptor.Domicilio = new Guardata.Core.EntityObjects.cfdv3_2.t_Ubicacion();
                                    compNewObject.Receptor.Domicilio.calle = "";
                                    compNewObject.Receptor.Domicilio.noExterior = "";
                                    compNewObject.Receptor.Domicilio.noInterior = "";
                                    compNewObject.Receptor.Domicilio.referencia = "";
                                    compNewObject.Receptor.Domicilio.colonia = "";
                                    compNewObject.Receptor.Domicilio.localidad = "";
                                    compNewObject.Receptor.Domicilio.municipio = "";
                                    compNewObject.Receptor.Domicilio.estado = "";
                                    compNewObject.Receptor.Domicilio.pais = "";
                                    compNewObject.Receptor.Domicilio.codigoPostal = "";
                                    compNewObject.serie = compNewObject33.Serie;
                                    compNewObject.folio = compNewObject33.Folio;
                                    compNewObject.Moneda = compNewObject33.Moneda;
                                    // The 3.2 model stores TipoCambio as text, so the 3.3 value is
                                    // converted with ToString.
                                    compNewObject.TipoCambio = compNewObject33.TipoCambio.ToString();
                                    compNewObject.metodoDePago = compNewObject33.MetodoPago;
                                    compNewObject.condicionesDePago = compNewObject33.CondicionesDePago;
                                    compNewObject.formaDePago = compNewObject33.FormaPago;
                                    compNewObject.subTotal = compNewObject33.SubTotal;
                                    compNewObject.total = compNewObject33.Total;
                                    compNewObject.Conceptos = new List<Guardata.Core.EntityObjects.cfdv3_2.ComprobanteConcepto>();
                                    foreach (var conceptoi in compNewObject33.Conceptos)
                                    {
                                        Guardata.Core.EntityObjects.cfdv3_2.ComprobanteConcepto concepto = new Guardata.Core.EntityObjects.cfdv3_2.ComprobanteConcepto();
                                        concepto.cantidad = conceptoi.Cantidad;
                                        concepto.descripcion = conceptoi.Descripcion;
                                        concepto.importe = conceptoi.Importe;
                                        concepto.noIdentificacion = conceptoi.NoIdentificacion;
                                        // The 3.2 unit field receives the 3.3 unit key.
                                        concepto.unidad = conceptoi.ClaveUnidad;
                                        concepto.valorUnitario = conceptoi.ValorUnitario;
                                        compNewObject.Conceptos.Add(concepto);
                                    }
                                    // Indexing the first concept means a 3.3 payroll file with no
                                    // concepts throws ArgumentOutOfRangeException here. The
                                    // per-file catch records that as an import error.
                                    compNewObject.Conceptos[0].descripcion = compNewObject33.Conceptos[0].Descripcion;
                                }
                                else
                                {
                                    // For 3.2 files the loaded object is used directly, without a
                                    // copy.
                                    compNewObject = compNewObject32;
                                }
                                System.Data.DataSet NominaDataSet = new System.Data.DataSet();
                                // ReadXml infers one table per element, with attributes as
                                // columns. The payroll node therefore becomes a "Nomina" table
                                // whose "Version" column holds the complement version.
                                NominaDataSet.ReadXml(archivo);

                                List<CLS_BookDataset> nominasCustomizadas = new List<CLS_BookDataset>();
                                // All four checks must pass. Otherwise both payroll lists stay
                                // empty and the file is saved once below, like any other
                                // comprobante.
                                if (NominaDataSet != null && NominaDataSet.Tables.Contains("Nomina") && NominaDataSet.Tables["Nomina"].Rows.Count > 0 && NominaDataSet.Tables["Nomina"].Columns.Contains("Version"))
                                {
                                    // Only the first Nomina row's version is read. "1.2" goes to
                                    // the 1.2 builder, which works from the dataset; any other
                                    // value goes to the 1.1 builder, which reads the file path.
                                    if (NominaDataSet.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                    {
                                        nominaList = ReciboSAT_BAL.CreateNomina12Object3_3_List(NominaDataSet, compNewObject);
                                    }
                                    else
                                    {
                                        nominaList11 = ReciboSAT_BAL.CreateNominaObject_List(archivo, compNewObject);
                                    }
                                }
                            }
                            // Passed by reference to every Save2 call for this file, so a value
                            // set by one save is seen by the next.
                            int removerDuplicado = 0;
                            // A file with no payments and no payroll entries is saved once with
                            // the full lists; otherwise the branch below saves once per entry.
                            if (PagosList.Count == 0 && nominaList.Count == 0 && nominaList11.Count == 0)
                            {
                                string tmp_Error = gMaestraSAT_DAL.Save2(mst,
                                                                         gComprobanteInfo,
                                                                         ImpuestosTrasladosList,
                                                                         ImpuestosRetencionesList,
                                                                         "Aud_ImpuestosTraslados",
                                                                         "Aud_ImpuestosRetenciones",
                                                                         headerTableName,
                                                                         detailTableName,
                                                                         complementosConceptosImpuestosProductosTableName,
                                                                         //PAGOS
                                                                         headerPagoTableName,
                                                                         headerDRTableName,
                                                                         headerIPagoTableName,
                                                                         headerRPagoTableName,
                                                                         headerTPagoTableName,
                                                                         ref removerDuplicado,
                                                                         PagosList,
                                                                         nominaList,
                                                                         headerReciboTableName,
                                                                         compNewObject,
                                                                         nominaObjectVersion11,
                                                                         ComercioExteriorSATList,
                                                                         comercioExteriorTableName,
                                                                         comercioExteriorMercanciaTableName,
                                                                         comercioExteriorMercanciaDescripciónEspecíficaName,
                                                                         null,
                                                                         "",
                                                                         null,
                                                                         "",
                                                                         "",
                                                                         null,
                                                                         "");
                                // Save2 reports failure by returning text rather than throwing.
                                // The text is thrown here so that the per-file catch records it
                                // and the file is moved.
                                if (!(string.IsNullOrEmpty(tmp_Error)))
                                {
                                    throw new Exception(tmp_Error);
                                }
                            }
                            else
                            {
                                // Keeps the UUID from the XML before the loops overwrite mst.uuid
                                // with suffixed values.
                                string msg = mst.uuid;

                                if (PagosList.Count > 0)
                                {
                                    // Each payment is saved in its own Save2 call with a
                                    // one-element list, so each call handles only that payment.
                                    for (int i = 0; i < PagosList.Count; i++)
                                    {
                                        List<CLS_PagoSATInfo> tmpPagosList = new List<CLS_PagoSATInfo>();
                                        tmpPagosList.Add(PagosList[i]);
                                        // The first entry keeps the plain UUID and later entries
                                        // get an index suffix. For UUID "ABC" with three payments
                                        // the saves use "ABC", "ABC-1" and "ABC-2", set on both
                                        // mst and gComprobanteInfo.
                                        if (i > 0)
                                        {
                                            mst.uuid = string.Format("{0}-{1}", msg, i.ToString());
                                            gComprobanteInfo.UUID = string.Format("{0}-{1}", msg, i.ToString());
                                        }
                                        string tmp_Error = gMaestraSAT_DAL.Save2(mst,
                                                                         gComprobanteInfo,
                                                                         ImpuestosTrasladosList,
                                                                         ImpuestosRetencionesList,
                                                                         "Aud_ImpuestosTraslados",
                                                                         "Aud_ImpuestosRetenciones",
                                                                         headerTableName,
                                                                         detailTableName,
                                                                         complementosConceptosImpuestosProductosTableName,
                                                                         //PAGOS
                                                                         headerPagoTableName,
                                                                         headerDRTableName,
                                                                         headerIPagoTableName,
                                                                         headerRPagoTableName,
                                                                         headerTPagoTableName,
                                                                         ref removerDuplicado,
                                                                         tmpPagosList,
                                                                         nominaList,
                                                                         headerReciboTableName,
                                                                         compNewObject,
                                                                         nominaObjectVersion11,
                                                                         ComercioExteriorSATList,
                                                                         comercioExteriorTableName,
                                                                         comercioExteriorMercanciaTableName,
                                                                         comercioExteriorMercanciaDescripciónEspecíficaName,
                                                                         null,
                                                                         "",
                                                                         null,
                                                                         "",
                                                                         "",
                                                                         null,
                                                                         "");
                                        if (showMessages)
                                        {
                                            MessageBox.Show(string.Format("[{0}] {1} : {2}", DateTime.Now, "Termina de guardar el comprobante con pago", tmp_Error));
                                        }
                                        // An error stops the loop. Entries saved in earlier
                                        // iterations stay saved and the remaining ones are
                                        // skipped.
                                        if (!(string.IsNullOrEmpty(tmp_Error)))
                                        {
                                            throw new Exception(tmp_Error);
                                        }
                                    }
                                }

                                if (nominaList.Count > 0)
                                {
                                    // Payroll 1.2 follows the same pattern: one Save2 call per
                                    // entry, with the full payment list and a one-element payroll
                                    // list.
                                    for (int i = 0; i < nominaList.Count; i++)
                                    {
                                        List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> tmpNominaList = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();
                                        tmpNominaList.Add(nominaList[i]);
                                        if (i > 0)
                                        {
                                            mst.uuid = string.Format("{0}-{1}", msg, i.ToString());
                                            gComprobanteInfo.UUID = string.Format("{0}-{1}", msg, i.ToString());
                                        }
                                        string tmp_Error = gMaestraSAT_DAL.Save2(mst,
                                                                         gComprobanteInfo,
                                                                         ImpuestosTrasladosList,
                                                                         ImpuestosRetencionesList,
                                                                         "Aud_ImpuestosTraslados",
                                                                         "Aud_ImpuestosRetenciones",
                                                                         headerTableName,
                                                                         detailTableName,
                                                                         complementosConceptosImpuestosProductosTableName,
                                                                         //PAGOS
                                                                         headerPagoTableName,
                                                                         headerDRTableName,
                                                                         headerIPagoTableName,
                                                                         headerRPagoTableName,
                                                                         headerTPagoTableName,
                                                                         ref removerDuplicado,
                                                                         PagosList,
                                                                         tmpNominaList,
                                                                         headerReciboTableName,
                                                                         compNewObject,
                                                                         nominaObjectVersion11,
                                                                         ComercioExteriorSATList,
                                                                         comercioExteriorTableName,
                                                                         comercioExteriorMercanciaTableName,
                                                                         comercioExteriorMercanciaDescripciónEspecíficaName,
                                                                         null,
                                                                         "",
                                                                         null,
                                                                         "",
                                                                         "",
                                                                         null,
                                                                         "");
                                        if (showMessages)
                                        {
                                            MessageBox.Show(string.Format("[{0}] {1} : {2}", DateTime.Now, "Termina de guardar el comprobante con nomina12", tmp_Error));
                                        }
                                        if (!(string.IsNullOrEmpty(tmp_Error)))
                                        {
                                            throw new Exception(tmp_Error);
                                        }
                                    }
                                }

                                if (nominaList11.Count > 0)
                                {
                                    // For payroll 1.1 the entry itself goes into the slot that
                                    // holds the empty nominaObjectVersion11 elsewhere, while
                                    // nominaList stays empty.
                                    for (int i = 0; i < nominaList11.Count; i++)
                                    {
                                        if (i > 0)
                                        {
                                            mst.uuid = string.Format("{0}-{1}", msg, i.ToString());
                                            gComprobanteInfo.UUID = string.Format("{0}-{1}", msg, i.ToString());
                                        }
                                        string tmp_Error = gMaestraSAT_DAL.Save2(mst,
                                                                         gComprobanteInfo,
                                                                         ImpuestosTrasladosList,
                                                                         ImpuestosRetencionesList,
                                                                         "Aud_ImpuestosTraslados",
                                                                         "Aud_ImpuestosRetenciones",
                                                                         headerTableName,
                                                                         detailTableName,
                                                                         complementosConceptosImpuestosProductosTableName,
                                                                         //PAGOS
                                                                         headerPagoTableName,
                                                                         headerDRTableName,
                                                                         headerIPagoTableName,
                                                                         headerRPagoTableName,
                                                                         headerTPagoTableName,
                                                                         ref removerDuplicado,
                                                                         PagosList,
                                                                         nominaList,
                                                                         headerReciboTableName,
                                                                         compNewObject,
                                                                         nominaList11[i],
                                                                         ComercioExteriorSATList,
                                                                         comercioExteriorTableName,
                                                                         comercioExteriorMercanciaTableName,
                                                                         comercioExteriorMercanciaDescripciónEspecíficaName,
                                                                         null,
                                                                         "",
                                                                         null,
                                                                         "",
                                                                         "",
                                                                         null,
                                                                         "");
                                        if (showMessages)
                                        {
                                            MessageBox.Show(string.Format("[{0}] {1} : {2}", DateTime.Now, "Termina de guardar el comprobante con nomina11", tmp_Error));
                                        }
                                        if (!(string.IsNullOrEmpty(tmp_Error)))
                                        {
                                            throw new Exception(tmp_Error);
                                        }
                                    }
                                }
                            }

                            //CUIDADO
                            CLS_AdditionalComponentsBAL addCompBAL = new CLS_AdditionalComponentsBAL();
                            try
                            {
                                // Fills the client, supplier, worker and product datasets held by
                                // this class, which are passed by ref. Any exception here,
                                // including one from a null Origen, is swallowed so that it never
                                // marks the file as failed. The datasets are written back only
                                // after the loop.
                                addCompBAL.FillAdditionalBooks(mst.Origen.ToString(), archivo,
                                    ref this.ClientsDataset,
                                    ref this.SuppliersDataset,
                                    ref this.TrabajadorDataset,
                                    ref this.ProductDataset,
                                    ref this.SupplierProductDataset,
                                    ref this.TrabajadorProductDataset);
                            }
                            catch (Exception)
                            {
                            }
                        }//if (ioXMLBAL.IsValid(archivo))
                        #endregion Import Xml
                    }
                    catch (Exception ex)
                    {
                        // The message is shown first, then passed through StringLimit and
                        // sqlEscape. A non-empty value marks the file as failed in the finally
                        // block.
                        MessageBox.Show(ex.Message);
                        MssgImportacion = Funciones.sqlEscape(Funciones.StringLimit(ex.Message, 100, "..."));
                    }
                    finally
                    {
                        //Mover el Archivo
                        if (RemoverArchivo)
                        {
                            // The error folder sits under the configured emitted-invoices folder.
                            // It is created whenever RemoverArchivo is true, even when the import
                            // succeeded.
                            string LogsPath = $@"{ConfGeneralInfo.FolderFacturasEmitidas}\ERRORES_IMPORTAR\";
                            if (!Directory.Exists(LogsPath))
                            {
                                Directory.CreateDirectory(LogsPath);
                            }
                            string fileName = Path.Combine(LogsPath, $"{UUIDActivo}.xml");

                            //si ya existe el archivo en la nueva ruta lo borro
                            if (File.Exists(fileName))
                            {
                                // Any earlier copy with the same name is removed first, because
                                // File.Move throws when the destination exists. This also happens
                                // after a successful import.
                                File.Delete(fileName);
                            }

                            //si NO HAY MENSAJE, borro el archivo
                            if (string.IsNullOrEmpty(MssgImportacion))
                            {
                                // DeleteXML is set to true before the loop, so a successfully
                                // imported file is left in its source folder.
                                if (!DeleteXML && File.Exists(archivo))
                                    File.Delete(archivo);
                            }
                            else
                            {
                                //Mover el archivo a la ruta de No importados
                                if (File.Exists(archivo))
                                    File.Move(archivo, fileName);
                            }

                            //Complementar el mensaje de la bitacora
                            if (!string.IsNullOrEmpty(MssgImportacion))
                            {
                                // The log message then also says where the failed file went.
                                MssgImportacion = $"{MssgImportacion} [{fileName}]";
                            }

                        }//if (RemoverArchivo)
                        //Guardar Bitacora
                        bitacoraEntity = new LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_BitacoraInfo();
                        // An empty message is logged as "OK", so success and failure differ in the
                        // log only by this text.
                        bitacoraEntity.Message = string.IsNullOrEmpty(MssgImportacion) ? "OK" : MssgImportacion;
                        bitacoraEntity.Evento = "Importación";
                        // Uses UUIDActivo, which holds the XML's UUID once parsing reached it and
                        // otherwise the name taken from the file path.
                        bitacoraEntity.FileName = $"{UUIDActivo}.xml";
                        bitacoraEntity.FullFileName = archivo;
                        bitacoraEntity.FechaImportacion = DateTime.Now;
                        // mst is null when the file was missing, failed IsValid, or failed before
                        // the master object was created. In those cases the entry falls back to
                        // empty XML and "Desconocido".
                        if (mst != null)
                        {
                            bitacoraEntity.XML = string.IsNullOrEmpty(mst.XML) ? "" : mst.XML;
                            bitacoraEntity.Origen = string.IsNullOrEmpty(mst.Origen) ? "Desconocido" : mst.Origen;
                        }
                        else
                        {
                            bitacoraEntity.XML = "";
                            bitacoraEntity.Origen = "Desconocido";
                        }
                        bitacoraEntity.FechaDeEvento = DateTime.Now;
                        bitacoraEntity.Usuario = gUsuario.Login;
                        // Because this runs in finally, one log entry is saved per file whatever
                        // the outcome.
                        bitacoraBAL.Save(bitacoraEntity);
                    }
                    #endregion Each file
                }//Fin ciclo por cada archivo

                try
                {
                    // Each auxiliary dataset is written back only when its auto-import flag is
                    // set, it is not null, and it holds at least one header row. All updates share
                    // one try, so a failed Update skips the remaining ones and the error is
                    // swallowed.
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
            }
            catch (Exception ex)
            {
                // Only errors outside the per-file handling reach this catch, such as those from
                // loading configuration. The text is stored in ErrorMssg with the method name in
                // front.
                MessageBox.Show(ex.Message);
                ErrorMssg = $"Test_Overwrite:{ex.Message}";
            }//try
            finally
            {
                // Shown on every exit once the form has returned data, whether the import
                // succeeded or failed.
                MessageBox.Show("TEST finalizado");
            }
        }//Fin funcion

        /// <summary>
        /// Builds the input form in code and blocks until it closes. It returns whatever
        /// GenericButton_Click wrote into ResultLabel: the pipe-separated inputs after a valid OK,
        /// or an empty string when the form was closed any other way.
        /// </summary>
        public string ShowFormTest(string Opcion = "")
        {
            Form f = new Form();
            f.Name = "TestXML";
            // The option text only labels the window.
            f.Text = "Test XML " + Opcion;
            f.Size = new System.Drawing.Size(300, 300);

            Label l = new Label();
            l.Dock = DockStyle.Bottom;
            l.Text = "Archivo XML";
            f.Controls.Add(l);
            TextBox t = new TextBox();
            t.Dock = DockStyle.Bottom;
            t.Name = "FileNameTextBox";
            // Both text boxes share one double-click handler, which tells them apart by Name. The
            // names set here must match the strings that handler and GenericButton_Click look up.
            t.DoubleClick += new EventHandler(GenericTextBox_DoubleClick);
            f.Controls.Add(t);

            l = new Label();
            l.Dock = DockStyle.Bottom;
            l.Text = "Ruta de Log";
            f.Controls.Add(l);
            t = new TextBox();
            t.Dock = DockStyle.Bottom;
            t.Name = "LogTextBox";
            t.DoubleClick += new EventHandler(GenericTextBox_DoubleClick);
            f.Controls.Add(t);

            Button b = new Button();
            b.Dock = DockStyle.Bottom;
            b.Name = "OKButton";
            b.Text = "OK";
            // The OK button closes the form only when its checks pass.
            b.Click += new EventHandler(GenericButton_Click);
            f.Controls.Add(b);

            l = new Label();
            l.Dock = DockStyle.Bottom;
            // Starts with empty text, so it shows nothing. Its only use is to carry the result
            // from the click handler back to ShowFormTest.
            l.Name = "ResultLabel";
            l.Text = "";
            f.Controls.Add(l);

            CheckBox c = new CheckBox();
            c.Dock = DockStyle.Bottom;
            c.Name = "MessagesCheckBox";
            c.Text = "Mostrar mensajes durante el proceso";
            f.Controls.Add(c);
            c = new CheckBox();
            c.Dock = DockStyle.Bottom;
            c.Name = "LogCheckBox";
            c.Text = "Guardar mensajes durante el proceso [Ruta de Log]";
            f.Controls.Add(c);

            f.ShowDialog();

            // The form is looked up by control name after it has closed. This works because the
            // form is disposed only after the lookup.
            string result = f.Controls["ResultLabel"].Text;
            f.Dispose();
            return result;
        }//Fin funcion

        /// <summary>
        /// Opens a file picker for the file box and a folder picker for the log box. The cast of
        /// Parent to Form holds because both boxes are added directly to the form.
        /// </summary>
        void GenericTextBox_DoubleClick(object sender, EventArgs e)
        {
            TextBox current = (TextBox)sender;
            Form f = ((Form)current.Parent);
            if(current.Name == "FileNameTextBox")
            {
                OpenFileDialog d = new OpenFileDialog();
                d.Filter = "Archivos XML|*.XML";
                DialogResult result = d.ShowDialog();

                // The text box is updated only when the dialog returns OK; cancelling keeps the
                // earlier value.
                if (result == DialogResult.OK && d.CheckFileExists)
                {
                    f.Controls["FileNameTextBox"].Text = d.FileName;
                }
            }
            if(current.Name == "LogTextBox")
            {
                FolderBrowserDialog d = new FolderBrowserDialog();
                // The dialog result is not checked. After a cancel, SelectedPath keeps its default
                // empty value, which Directory.Exists rejects, so the box keeps its text.
                d.ShowDialog();

                if(Directory.Exists(d.SelectedPath))
                {
                    f.Controls["LogTextBox"].Text = d.SelectedPath;
                }
            }
        }// Fin evento

        /// <summary>
        /// Checks the inputs. If they pass, it writes the result string and closes the form; if
        /// not, it shows the reason and leaves the form open for another try.
        /// </summary>
        void GenericButton_Click(object sender, EventArgs e)
        {
            Button current = (Button)sender;
            Form f = ((Form)current.Parent);
            string xmlFilename;
            string rutaLog;
            bool showMessages;
            bool guardarLog;
            try
            {
                xmlFilename = f.Controls["FileNameTextBox"].Text;
                rutaLog = f.Controls["LogTextBox"].Text;
                showMessages = ((CheckBox)f.Controls["MessagesCheckBox"]).Checked;
                guardarLog = ((CheckBox)f.Controls["LogCheckBox"]).Checked;
                if (string.IsNullOrEmpty(xmlFilename))
                {
                    throw new Exception("Falta capturar Archivo XML");
                }
                // The file must exist at this point; test_overwrite checks again before parsing.
                if(!File.Exists(xmlFilename))
                {
                    throw new Exception("No existe el archivo XML");
                }
                // The log folder is required only when file logging is checked. Otherwise the
                // folder may be empty and is passed on as an empty field.
                if(guardarLog && string.IsNullOrEmpty(rutaLog))
                {
                    throw new Exception("Falta capturar Directorio de Log");
                }
                if(guardarLog && !Directory.Exists(rutaLog))
                {
                    throw new Exception("Falta capturar Directorio de Log");
                }
            }
            catch(Exception ex)
            {
                MessageBox.Show(string.Format("GenericButton_Click:{0}", ex.Message));
                return;
            }
            // Windows paths cannot contain '|', so splitting on it in test_overwrite recovers the
            // four fields in this order.
            f.Controls["ResultLabel"].Text = string.Format("{0}|{1}|{2}|{3}", xmlFilename, rutaLog, showMessages, guardarLog);
            f.Close();
        }// Fin evento
        #endregion Testing via Form

        public string PathXMLs { get; set; }
        public DataTable dtImported { get; set; }
        public int ProgressImport { get; set; }
        public string MssgByXML { get; set; }
        public string MssgGeneral { get; set; }
        public CLS_SolicitudInfo WSSolicitudInfo { get; set; }
    }
}
