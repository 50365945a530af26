/*
 * Imports one CFDI XML file chosen in a small dialog and saves it to the audit tables, writing a
 * log entry for it. test_overwrite reads four '|'-separated settings from ShowFormTest, loads the
 * shared configuration, then detects the CFDI version and parses the file as 3.3 or 3.2. From the
 * parsed data it gathers taxes, payments, foreign-trade and payroll complements, and saves them
 * through one or more Save2 calls. Any failure moves the file into an error folder; every file
 * ends with a log record. The additional books (clients, suppliers, workers, products) are filled
 * per file and saved once after the loop.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA;
using CFDLib.Entities;
using Nomina12Entity = CFDLib.Entities.Complementos.Nomina12.NominaEntity;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace AuditaNET.Classes
{
    internal partial class CLS_ImportarCFDISAT
    {
        #region METODOS

        /// <summary>
        /// The argument is replaced by the file named in the dialog before it is ever read, so the
        /// dialog decides which file is imported. Errors inside the per-file loop are caught there
        /// and logged. Errors during setup reach the outer catch. A malformed settings string
        /// throws before the try and reaches the caller.
        /// </summary>
        public void test_overwrite(string XMLFile_)
        {
            // These defaults are overwritten in both the 3.3 and the 3.2 branch before Save2 reads
            // them. They stay in place only when the file never reaches parsing.
            CLS_AddendaNumOrden_Info Objeto_AddendaNumeroOrden = new CLS_AddendaNumOrden_Info();
            CLS_ValesDeDespensa_Info Objeto_ComplementoValesDeDespensa = new CLS_ValesDeDespensa_Info();
            CLS_EstadoDeCuentaCombustibleInfo Objeto_EstadoDeCuentaCombustible = new CLS_EstadoDeCuentaCombustibleInfo();
            string XMLFile = XMLFile_;
            // The dialog title becomes "Test XML Overwite". Its ResultLabel text is the whole
            // configuration for this run.
            string Configuracion = ShowFormTest("Overwite");

            #region Configuracion
            //configuraciones
            //nombre del archivo
            //ruta de log a escribir los mensajes de error
            //mostrar mensajes en tiempo real
            //validar la configuracion
            // An empty result means the dialog closed without a result, so nothing is imported.
            if (String.IsNullOrEmpty(Configuracion))
                return;
            // Field 0 is the XML path, field 1 the log folder, and fields 2 and 3 the two checkbox
            // flags. With fewer than four fields the indexer throws IndexOutOfRangeException.
            // Convert.ToBoolean accepts only "True" or "False" in any case and throws
            // FormatException otherwise.
            XMLFile = Configuracion.Split('|')[0].ToString();
            string FolderLOG = Configuracion.Split('|')[1].ToString();
            // The log file name comes from the current time. With the "H" specifier the hour has
            // no leading zero, so an hour of 9 gives one digit where 21 gives two. An empty folder
            // gives an empty FileLOG.
            string FileLOG = !String.IsNullOrEmpty(FolderLOG) ? Path.Combine(FolderLOG, String.Format("Log{0}.txt", DateTime.Now.ToString("yyyyMMddHmmss"))) : String.Empty;
            bool MostrarMensajesDuranteProceso = System.Convert.ToBoolean(Configuracion.Split('|')[2]);
            bool GuardarMensajesDuranteProceso = System.Convert.ToBoolean(Configuracion.Split('|')[3]);
            #endregion Configuracion
            // This outer try covers setup and the saving of the additional books. Each file has
            // its own try inside the loop, so one bad file never reaches this handler.
            try
            {
                CLS_gMaestraSAT_BAL gMaestraSAT_BAL = null;
                #region Obteniendo los datos de los libros de Tools
                // Bit writes the per-file log record in the loop's finally, using the book
                // connection string rather than the audit one.
                CLS_Bitacora_BAL Bit = new CLS_Bitacora_BAL() { ConnectionString = GLOBAL.CONFIG.CONN_STRING_BOOK };
                CLS_SATProcess_DAL SATProcess_DAL = new CLS_SATProcess_DAL();
                //Declaracion de variables para realizar el proceso de la fila
                CLS_BitacoraInfo entityInfo = new CLS_BitacoraInfo();
                CLS_gMaestraInfo gMaestra = new CLS_gMaestraInfo();
                gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                CLS_gMaestraSAT_DAL gMaestraSAT_DAL1 = new CLS_gMaestraSAT_DAL();
                CLS_CompaniaBAL CompaniaBal = new CLS_CompaniaBAL();
                // Compania is attached to every CLS_IoXML_BAL created below, so both the version
                // probe and the full parse see the same company data.
                CLS_CompaniaInfo Compania = CompaniaBal.GetCompaniaInfo();
                // ConfGeneralInfo is a shared member. It is reloaded here and again further down.
                // Later code reads its EstadoDeCuentaCombustible flag and its
                // FolderFacturasEmitidas path from whatever was loaded last.
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                List<CLS_AgrupacionesInfo> Agrupaciones = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();
                List<CLS_CompConInfo> CompanyList = new CLS_ComConBAL().GetEntityObjects();
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                bool BorrarArchivosProcesados = true;
                #endregion

                if (MostrarMensajesDuranteProceso) MessageBox.Show(String.Format("[{0}] {1}", DateTime.Now, "Termina de cargar la configuración general"));
                // Appending to the log needs a folder. If the save checkbox is set with no folder,
                // FileLOG is empty and AppendAllText throws, which ends the run through the outer
                // catch.
                if (GuardarMensajesDuranteProceso) File.AppendAllText(FileLOG, String.Format("[{0}] {1} {2}", DateTime.Now, "Termina de cargar la configuración general", Environment.NewLine));

                //Cargando las tabla de los componentes adicionales
                InicializarBooksAdicionales(gMaestraSAT_BAL);

                //Variable para obtener los archivos recibidos por correo y que no están previamente en la base de datos.
                List<String> listFilesReceived_Appendice20 = new List<string>();
                List<String> listFilesReceived_Appendice20_v40 = new List<string>();
                List<String> listFilesReceived_Appendice20_v33 = new List<string>();
                // Only this list receives a path. It holds just the dialog's file, so the loop
                // below runs exactly once.
                List<String> listFilesReceived = new List<string>();

                //Variable para obtener los archivos recibidos en el proceso manual de Recuperación de CFDI(s) del SAT
                listFilesReceived.Add(XMLFile);

                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                // Recorrido para cada archivo
                foreach (string FileName in listFilesReceived)
                {
                    // An empty ErrorMssg at the end of the iteration means success. flagDelete
                    // decides whether the finally block may move the file into the error folder.
                    string ErrorMssg = string.Empty;
                    bool flagDelete = true;
                    try
                    {
                        // This minimal reader loads the XML text only so the version can be
                        // checked before the fully configured reader validates the file.
                        CLS_IoXML_BAL DataForward = new CLS_IoXML_BAL()
                        {
                            FacturakInfo = Compania
                        };
                        gMaestra = new CLS_gMaestraInfo();
                        // A fresh gMaestra is made for each file, so nothing from an earlier file
                        // reaches the log record in finally.
                        gMaestra.XML = DataForward.ReadTextFile(FileName, null);

                        string Version = gMaestraSAT_BAL.GetVersionComprobante(gMaestra.XML);
                        // This takes the file name between the last backslash and the last dot.
                        // For example, "C:\in\ABC123.xml" gives "ABC123". A name with no dot gives
                        // a negative length, and Substring throws into the per-file catch. The
                        // value names the error copy and the log record until parsing replaces it
                        // with the real UUID.
                        UUIDActivo = FileName.Substring(FileName.LastIndexOf("\\") + 1, FileName.LastIndexOf(".") - FileName.LastIndexOf("\\") - 1);
                        // Version 4.0 files skip all parsing and saving. They are handled after
                        // this block as a logged error.
                        if (Version != "4.0")
                        {
                            #region Verificando si realmente es pagada la descarga

                            // Se valida que el archivo exista, dependiendo de la forma en cómo se descargó el archivo la ubicación en 
                            // donde se lanza la excepción del error por no existir la descargan son distintos
                            if (!File.Exists(FileName))
                            {
                                // The file does not exist, so clearing flagDelete keeps finally
                                // from trying to delete or move it.
                                flagDelete = false;
                                throw new Exception("Por error del SAT, el archivo no se descargó.");
                            }

                            #endregion

                            // entityInfo is handed to GetXMLInfo for parsing. It is replaced with
                            // a new instance in finally before the log record is written.
                            entityInfo = new CLS_BitacoraInfo();
                            // This reader carries the configuration, groupings and company list
                            // that IsValid and the GetXMLInfo methods use. The tax, payment and
                            // foreign-trade lists are read back from this same instance later.
                            CLS_IoXML_BAL obj = new CLS_IoXML_BAL()
                            {
                                FacturakInfo = Compania,
                                GralConfig = ConfGeneralInfo,
                                AgrupacionesList = Agrupaciones,
                                CompanyList = CompanyList,
                            };

                            // When IsValid is false the whole block is skipped and no error
                            // message is set. The file is then logged as "OK" and left where it
                            // is.
                            if (obj.IsValid(FileName))
                            {
                                gMaestra = new CLS_gMaestraInfo();
                                gMaestra.XML = obj.ReadTextFile(FileName, null);
                                #region CFDi 3.2
                                // gCom is seeded from gMaestra first. The version-specific builder
                                // then receives this seeded object and returns the completed one.
                                LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo gCom = CLS_IoXMLBAL.CreategComprobanteObject(null, gMaestra, 0);
                                // Creando variable de comprobante.
                                LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante comprobante = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante();
                                LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante comprobante32 = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();
                                // Any version other than "3.3" (4.0 has already been excluded)
                                // goes to the 3.2 loader in the else branch.
                                string VersionComp = gMaestraSAT_BAL.GetVersionComprobante(gMaestra.XML);
                                #region CFDi 3.3

                                if (VersionComp == "3.3")
                                {
                                    // Cargando la informaciòn del comprobante
                                    comprobante = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FileName);
                                    //Obteniendo la información del XML que no está almacenada en el Info creado
                                    gMaestra = obj.GetXMLInfo3_3(gMaestra, comprobante, entityInfo);

                                    //Seteando los Impuestos Locales
                                    obj.SetRetencionesLocales33(comprobante);

                                    //Crendo la información del comprobante
                                    gCom = obj.CreategComprobanteObject3_3(gCom, comprobante, FileName);
                                    // From here on the UUID parsed from the XML replaces the one
                                    // taken from the file name, for naming the error copy and the
                                    // log record.
                                    UUIDActivo = gMaestra.uuid;

                                    if (MostrarMensajesDuranteProceso) MessageBox.Show(String.Format("[{0}] {1} : {2} {3} {4}", DateTime.Now, "Agrupación", gMaestra.AgrupacionId, gMaestra.Origen, gMaestra.TipoComprobante));

                                    //Obteniendo el info de Addendas
                                    Objeto_AddendaNumeroOrden = GetAddendanumOrden(gMaestra, new CLS_AddendaNumOrden_Info());
                                    Objeto_ComplementoValesDeDespensa = GetComplementoValesDeDespensa(gMaestra);
                                    // The fuel statement complement is read only when the
                                    // configuration enables it. A null result is recorded on
                                    // SATProcess_DAL through IsNullEstadoDeCuentaCombustible.
                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        Objeto_EstadoDeCuentaCombustible = GetEstadoDeCuentaCombustible(gMaestra);
                                        if (Objeto_EstadoDeCuentaCombustible == null)
                                            SATProcess_DAL.IsNullEstadoDeCuentaCombustible = true;
                                    }

                                    // Each run writes a new file in the current directory, because
                                    // DateTime.Now.Ticks makes the name unique. Only the 3.3
                                    // branch writes this order-number trace.
                                    using (StreamWriter sw = File.AppendText(
                                        System.Environment.CurrentDirectory + "\\" + "LOG_OVERWRITE_"+ "NUMORDEN" + DateTime.Now.Ticks + ".txt"))
                                    {
                                        if (Objeto_AddendaNumeroOrden != null)        // Check the text already exists.
                                            sw.WriteLine("NumOrden: " + Objeto_AddendaNumeroOrden.numOrden + ", UUID: " + Objeto_AddendaNumeroOrden.UUID);
                                        else
                                            sw.WriteLine("No encontre el campo NumOrden.");
                                        sw.Close();
                                    }
                                }
                                #endregion CFDi 3.3
                                else
                                {
                                    // A load failure is passed on to the outer catch, so the
                                    // empty instance created above is never processed or saved.
                                    try
                                    {
                                        comprobante32 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FileName);
                                    }
                                    catch (Exception)
                                    {
                                        throw;
                                    }


                                    // The 3.2 path fills gMaestra and the ISH tax. It then builds
                                    // gCom with the static CLS_IoXMLBAL builder, whereas the 3.3
                                    // path uses the instance method on obj.
                                    gMaestra = obj.GetXMLInfo(gMaestra, comprobante32, entityInfo);

                                    // Para obtener el valor del campo de Impuesto ISH
                                    obj.SetImpuestoISH(ref gMaestra, comprobante32);

                                    // Creando la información del comprobante
                                    gCom = CLS_IoXMLBAL.CreategComprobanteObject(gCom, comprobante32, FileName);

                                    UUIDActivo = gMaestra.uuid;

                                    //Obteniendo el info de Addendas
                                    Objeto_AddendaNumeroOrden = GetAddendanumOrden(gMaestra, new CLS_AddendaNumOrden_Info());
                                    // The addenda and complement lookups repeat the 3.3 branch, so
                                    // both versions give Save2 the same inputs.
                                    Objeto_ComplementoValesDeDespensa = GetComplementoValesDeDespensa(gMaestra);
                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        Objeto_EstadoDeCuentaCombustible = GetEstadoDeCuentaCombustible(gMaestra);
                                        if (Objeto_EstadoDeCuentaCombustible == null)
                                            SATProcess_DAL.IsNullEstadoDeCuentaCombustible = true;
                                    }
                                }
                                #endregion CFDi 3.2

                                #region Primera Parte - Origen
                                #region Impuestos
                                List<CLS_ImpuestosTrasladosInfo> impTrasladosObjList;
                                List<CLS_ImpuestosRetencionesInfo> impRetencionesObjList;
                                // These calls take no arguments and read back what obj gathered
                                // while the comprobante was parsed above, so they must run after
                                // that parsing.
                                impTrasladosObjList = obj.GetImpuestosTrasladados();
                                impRetencionesObjList = obj.GetImpuestosRetenidos();
                                #endregion Impuestos

                                #region CFDi 3.3
                                List<CLS_PagoSATInfo> pagoObjList;
                                // The number of payments found here decides below whether the file
                                // is saved once or once per payment.
                                pagoObjList = obj.GetPagos();

                                if (MostrarMensajesDuranteProceso && (pagoObjList.Count) > 0)
                                    MessageBox.Show(String.Format("[{0}] {1} : {2}", DateTime.Now, "Pagos", (pagoObjList.Count)));
                                #endregion Comprobantes de Pagos

                                #region ComercioExterior
                                //Obteniendo el objeto de comercio externo
                                List<CLS_ComercioExteriorSATInfo> comercioExteriorList = obj.GetComercioExteriorList();
                                #endregion Comercio Exterior

                                #endregion Primera Parte - Origen

                                #region Segunda Parte - Destino

                                #region Obteniendo los nombres de las tablas
                                // gMaestraDAl is a shared member that turns each logical book name
                                // into its physical table name. Header and detail are looked up
                                // separately where a book has both.
                                string headerImpTrasladosTableName = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosTraslados");
                                string headerImpRetencionesTableName = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosRetenciones");
                                String gComprobanteHeaderTblName = gMaestraDAl.GetHeaderTableName("gComprobanteSATENC");
                                String gComprobanteDetailTblName = gMaestraDAl.GetDetailTableName("gComprobanteSATENC");
                                String ComplementosPagosTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosPagoSAT");
                                String ComplementosPagosDoctoRelacionadoTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
                                String ComplementosPagosImpuestosTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosImpuestosSAT");
                                String ComplementosPagosRetencionSATTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosRetencionSAT");
                                String ComplementosPagosTrasladoSATTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosTrasladoSAT");
                                String gRecibosSATTableName = gMaestraDAl.GetHeaderTableName("gRecibosSAT");
                                String ComercioExteriorSATHeaderTblName = gMaestraDAl.GetHeaderTableName("ComercioExteriorSAT");
                                String ComercioExteriorMercanciaSATTblName = gMaestraDAl.GetHeaderTableName("ComercioExteriorMercanciaSAT");
                                String MercanciaDescripcionEspecificaSATTblName = gMaestraDAl.GetHeaderTableName("MercanciaDescripcionEspecificaSAT");
                                String ImpuestoProductoTableName = gMaestraDAl.GetHeaderTableName("Aud_ImpuestoProducto");
                                String AddendaNumeroOrdenTableName = gMaestraDAl.GetHeaderTableName("AddendaNumOrdenSAT");
                                String ValesDeDespensaTableName = gMaestraDAl.GetHeaderTableName("ValesDeDespensaSAT");
                                String ValesDeDespensaDetailTableName = gMaestraDAl.GetDetailTableName("ValesDeDespensaSAT");
                                String EstadoDeCuentaCombustibleTableName = gMaestraDAl.GetHeaderTableName("EstadoDeCuentaCombustibleSAT");
                                #endregion

                                #region Complementos de Recibos
                                #region Recibo de Nomina CFDi 3.3
                                // The lists start empty and ComprobanteTemp starts as a blank 3.2
                                // object. A file that is not payroll therefore has zero receipts
                                // and still passes a non-null comprobante to Save2.
                                CLS_ReciboSAT_BAL reciboObj = new CLS_ReciboSAT_BAL();
                                LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante ComprobanteTemp = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();
                                Nomina12Entity reciboObj12 = new Nomina12Entity();
                                List<Nomina12Entity> recibo12Obj = new List<Nomina12Entity>();
                                NominaEntity reciboObj11 = new NominaEntity();
                                List<NominaEntity> recibo11Obj = new List<NominaEntity>();
                                // Payroll handling runs only when Origen equals this exact
                                // accented text set during parsing.
                                if (gMaestra.Origen == "Recibos de Nómina")
                                {
                                    // The payroll builders take a 3.2 comprobante, so a 3.3
                                    // payroll file is copied into one. Issuer, receiver, amounts,
                                    // payment fields and concepts are copied, and ClaveUnidad
                                    // becomes the 3.2 unit.
                                    if (VersionComp == "3.3")
                                    {
                                        ComprobanteTemp.Complemento = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteComplemento();
                                        ComprobanteTemp.Complemento.Any = comprobante.Complemento.Any;
                                        ComprobanteTemp.Emisor = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteEmisor();
                                        ComprobanteTemp.Emisor.rfc = comprobante.Emisor.Rfc;
                                        ComprobanteTemp.Emisor.nombre = comprobante.Emisor.Nombre;
                                        ComprobanteTemp.Receptor = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteReceptor();
                                        ComprobanteTemp.Receptor.rfc = comprobante.Receptor.Rfc;
                                        ComprobanteTemp.Receptor.nombre = comprobante.Receptor.Nombre;
                                        // No field of the 3.3 object is mapped to the receiver
                                        // address, so every address part is set to an empty string
                                        // instead of being left null.
                                        ComprobanteTemp.Receptor.Domicilio = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.t_Ubicacion();
                                        ComprobanteTemp.Receptor.Domicilio.calle = "";
                                        ComprobanteTemp.Receptor.Domicilio.noExterior = "";
                                        ComprobanteTemp.Receptor.Domicilio.noInterior = "";
                                        ComprobanteTemp.Receptor.Domicilio.referencia = "";
                                        ComprobanteTemp.Receptor.Domicilio.colonia = "";
                                        ComprobanteTemp.Receptor.Domicilio.localidad = "";
                                        ComprobanteTemp.Receptor.Domicilio.municipio = "";
                                        ComprobanteTemp.Receptor.Domicilio.estado = "";
                                        ComprobanteTemp.Receptor.Domicilio.pais = "";
                                        ComprobanteTemp.Receptor.Domicilio.codigoPostal = "";
                                        ComprobanteTemp.serie = comprobante.Serie;
                                        ComprobanteTemp.folio = comprobante.Folio;
                                        ComprobanteTemp.Moneda = comprobante.Moneda;
                                        // TipoCambio is converted to text because the 3.2 type
                                        // stores it as a string.
                                        ComprobanteTemp.TipoCambio = comprobante.TipoCambio.ToString();
                                        ComprobanteTemp.metodoDePago = comprobante.MetodoPago;
                                        ComprobanteTemp.condicionesDePago = comprobante.CondicionesDePago;
                                        ComprobanteTemp.formaDePago = comprobante.FormaPago;
                                        ComprobanteTemp.subTotal = comprobante.SubTotal;
                                        ComprobanteTemp.total = comprobante.Total;
                                        ComprobanteTemp.Conceptos = new List<LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto>();
                                        foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto con in comprobante.Conceptos)
                                        {
                                            LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto conTemp = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto();
                                            conTemp.cantidad = con.Cantidad;
                                            conTemp.descripcion = con.Descripcion;
                                            conTemp.importe = con.Importe;
                                            conTemp.noIdentificacion = con.NoIdentificacion;
                                            conTemp.unidad = con.ClaveUnidad;
                                            conTemp.valorUnitario = con.ValorUnitario;
                                            ComprobanteTemp.Conceptos.Add(conTemp);
                                        }

                                        ComprobanteTemp.Conceptos[0].descripcion = comprobante.Conceptos[0].Descripcion;
                                    }
                                    else
                                    {
                                        // A 3.2 payroll file already has the right shape, so the
                                        // loaded comprobante is used directly.
                                        ComprobanteTemp = comprobante32;
                                    }

                                    var dataset = new DataSet();
                                    // ReadXml infers tables from element names, so a payroll
                                    // complement gives a "Nomina" table whose "Version" column
                                    // comes from the element's Version attribute.
                                    dataset.ReadXml(FileName);

                                    List<CLS_BookDataset> datasets = new List<CLS_BookDataset>();

                                    // If there is no Nomina table, no rows, or no Version column,
                                    // both receipt lists stay empty. The file is then saved once,
                                    // like an ordinary comprobante.
                                    if (dataset != null && dataset.Tables.Contains("Nomina") && dataset.Tables["Nomina"].Rows.Count > 0 && dataset.Tables["Nomina"].Columns.Contains("Version"))
                                    {
                                        // Only "1.2" uses the dataset-based builder. Every other
                                        // value uses the 1.1 builder, which reads the file again
                                        // itself.
                                        if (dataset.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                        {
                                            //Creando el objeto del recibo
                                            recibo12Obj = reciboObj.CreateNomina12Object3_3_List(dataset, ComprobanteTemp);
                                        }
                                        else
                                        {
                                            recibo11Obj = reciboObj.CreateNominaObject_List(FileName, ComprobanteTemp);
                                        }
                                    }
                                }
                                #endregion Recibo de Nomina CFDi 3.3
                                #endregion Complementos de Recibos)

                                #region Guardando la información

                                #region Guradando la información del XML
                                // The counter is passed by reference to every Save2 call, but
                                // nothing here reads it afterwards.
                                int impConceptoCont = 0; //Variable DEPRECADA
                                string result;
                                // With no payments and no payroll receipts, one Save2 call stores
                                // everything, including the addenda, vales and fuel data. The
                                // other path saves each payment or receipt separately through a
                                // Save2 overload without those extra arguments.
                                if (pagoObjList.Count == 0 && recibo12Obj.Count == 0 && recibo11Obj.Count == 0)
                                {
                                    result = gMaestraSAT_DAL1.Save2
                                    (gMaestra, gCom,
                                    impTrasladosObjList, impRetencionesObjList,
                                    headerImpTrasladosTableName,
                                    headerImpRetencionesTableName,
                                    gComprobanteHeaderTblName, gComprobanteDetailTblName,
                                    ImpuestoProductoTableName,
                                    ComplementosPagosTableName,
                                    ComplementosPagosDoctoRelacionadoTableName,
                                    ComplementosPagosImpuestosTableName,
                                    ComplementosPagosRetencionSATTableName,
                                    ComplementosPagosTrasladoSATTableName,
                                    ref impConceptoCont, pagoObjList, recibo12Obj,
                                    gRecibosSATTableName, ComprobanteTemp, reciboObj11,
                                    comercioExteriorList, ComercioExteriorSATHeaderTblName,
                                    ComercioExteriorMercanciaSATTblName,
                                    MercanciaDescripcionEspecificaSATTblName,
                                    Objeto_AddendaNumeroOrden, AddendaNumeroOrdenTableName,
                                    Objeto_ComplementoValesDeDespensa, ValesDeDespensaTableName, ValesDeDespensaDetailTableName,
                                    Objeto_EstadoDeCuentaCombustible, EstadoDeCuentaCombustibleTableName
                                    );
                                    #endregion Guradando la información del XML
                                    // Save2 reports failure as a non-empty message. Throwing it
                                    // sends the file to the per-file catch, which moves it to the
                                    // error folder.
                                    if (!String.IsNullOrEmpty(result))
                                        throw new Exception(result);
                                }
                                else
                                {
                                    // The parsed UUID is kept so each extra record gets its own
                                    // key. For example, three payments on UUID "U" are saved as
                                    // "U", "U-1" and "U-2".
                                    string OriginalUUID_ = gMaestra.uuid;
                                    if (pagoObjList.Count > 0)
                                    {
                                        for (int i = 0; i < pagoObjList.Count; i++)
                                        {
                                            // A one-item list makes each Save2 call write exactly
                                            // one payment under the UUID set just below.
                                            List<CLS_PagoSATInfo> pagoObjList_ = new List<CLS_PagoSATInfo>();
                                            pagoObjList_.Add(pagoObjList[i]);
                                            if (i > 0)
                                            {
                                                gMaestra.uuid = String.Format("{0}-{1}", OriginalUUID_, i.ToString()); 
                                                gCom.UUID = String.Format("{0}-{1}", OriginalUUID_, i.ToString());
                                            }
                                            result = gMaestraSAT_DAL1.Save2
                                            (gMaestra, gCom,
                                            impTrasladosObjList, impRetencionesObjList,
                                            headerImpTrasladosTableName,
                                            headerImpRetencionesTableName,
                                            gComprobanteHeaderTblName, gComprobanteDetailTblName,
                                            ImpuestoProductoTableName,
                                            ComplementosPagosTableName,
                                            ComplementosPagosDoctoRelacionadoTableName,
                                            ComplementosPagosImpuestosTableName,
                                            ComplementosPagosRetencionSATTableName,
                                            ComplementosPagosTrasladoSATTableName,
                                            ref impConceptoCont, pagoObjList_, recibo12Obj,
                                            gRecibosSATTableName, ComprobanteTemp, reciboObj11,
                                            comercioExteriorList, ComercioExteriorSATHeaderTblName,
                                            ComercioExteriorMercanciaSATTblName,
                                            MercanciaDescripcionEspecificaSATTblName
                                            );
                                            if (MostrarMensajesDuranteProceso)
                                                MessageBox.Show(String.Format("[{0}] {1} : {2}", DateTime.Now, "Termina de guardar el comprobante con pago", result));
                                            if (!String.IsNullOrEmpty(result))
                                                throw new Exception(result);
                                        }
                                    }

                                    // Payroll 1.2 receipts follow the same pattern: one receipt
                                    // per Save2 call, with the first keeping the original UUID and
                                    // later ones getting "-1", "-2" and so on.
                                    if (recibo12Obj.Count > 0)
                                    {
                                        for (int i = 0; i < recibo12Obj.Count; i++)
                                        {
                                            List<Nomina12Entity> recibo12Obj_ = new List<Nomina12Entity>();
                                            recibo12Obj_.Add(recibo12Obj[i]);
                                            if (i > 0)
                                            {
                                                gMaestra.uuid = String.Format("{0}-{1}", OriginalUUID_, i.ToString());
                                                gCom.UUID = String.Format("{0}-{1}", OriginalUUID_, i.ToString());
                                            }
                                            result = gMaestraSAT_DAL1.Save2
                                            (gMaestra, gCom,
                                            impTrasladosObjList, impRetencionesObjList,
                                            headerImpTrasladosTableName,
                                            headerImpRetencionesTableName,
                                            gComprobanteHeaderTblName, gComprobanteDetailTblName,
                                            ImpuestoProductoTableName,
                                            ComplementosPagosTableName,
                                            ComplementosPagosDoctoRelacionadoTableName,
                                            ComplementosPagosImpuestosTableName,
                                            ComplementosPagosRetencionSATTableName,
                                            ComplementosPagosTrasladoSATTableName,
                                            ref impConceptoCont, pagoObjList, recibo12Obj_,
                                            gRecibosSATTableName, ComprobanteTemp, reciboObj11,
                                            comercioExteriorList, ComercioExteriorSATHeaderTblName,
                                            ComercioExteriorMercanciaSATTblName,
                                            MercanciaDescripcionEspecificaSATTblName
                                            );
                                            if (MostrarMensajesDuranteProceso)
                                                MessageBox.Show(String.Format("[{0}] {1} : {2}", DateTime.Now, "Termina de guardar el comprobante con nomina12", result));
                                            if (!String.IsNullOrEmpty(result))
                                                throw new Exception(result);
                                        }
                                    }

                                    // Payroll 1.1 receipts are passed one at a time as the
                                    // single-receipt argument, which is where reciboObj11 goes in
                                    // the other calls.
                                    if (recibo11Obj.Count > 0)
                                    {
                                        for (int i = 0; i < recibo11Obj.Count; i++)
                                        {
                                            if (i > 0)
                                            {
                                                gMaestra.uuid = String.Format("{0}-{1}", OriginalUUID_, i.ToString());
                                                gCom.UUID = String.Format("{0}-{1}", OriginalUUID_, i.ToString());
                                            }
                                            result = gMaestraSAT_DAL1.Save2
                                            (gMaestra, gCom,
                                            impTrasladosObjList, impRetencionesObjList,
                                            headerImpTrasladosTableName,
                                            headerImpRetencionesTableName,
                                            gComprobanteHeaderTblName, gComprobanteDetailTblName,
                                            ImpuestoProductoTableName,
                                            ComplementosPagosTableName,
                                            ComplementosPagosDoctoRelacionadoTableName,
                                            ComplementosPagosImpuestosTableName,
                                            ComplementosPagosRetencionSATTableName,
                                            ComplementosPagosTrasladoSATTableName,
                                            ref impConceptoCont, pagoObjList, recibo12Obj,
                                            gRecibosSATTableName, ComprobanteTemp, recibo11Obj[i],
                                            comercioExteriorList, ComercioExteriorSATHeaderTblName,
                                            ComercioExteriorMercanciaSATTblName,
                                            MercanciaDescripcionEspecificaSATTblName
                                            );
                                            if (MostrarMensajesDuranteProceso)
                                                MessageBox.Show(String.Format("[{0}] {1} : {2}", DateTime.Now, "Termina de guardar el comprobante con nomina11", result));
                                            if (!String.IsNullOrEmpty(result))
                                                throw new Exception(result);
                                        }
                                    }
                                }
                                #endregion Guardando la información

                                #region Proceso de libros adicionales
                                // FillAdditionalBooks adds rows to the shared book datasets by
                                // reference. They are saved only after the loop, and any exception
                                // here is ignored so the file is not marked as failed.
                                CLS_AdditionalComponentsBAL CompAdi = new CLS_AdditionalComponentsBAL();
                                try
                                {
                                    CompAdi.FillAdditionalBooks(gMaestra.Origen, FileName, ref ClientsDataset, ref SuppliersDataset,
                                        ref TrabajadorDataset, ref ProductDataset, ref SupplierProductDataset, ref TrabajadorProductDataset);
                                    #endregion Proceso de libros adicionales
                                }
                                catch (Exception)
                                {
                                }
                                #endregion Segunda Parte - Destino
                            }
                        }
                        // A 4.0 file gets an error message, so finally moves it to the error
                        // folder. Its log record uses the UUID taken from the file name, since
                        // nothing was parsed.
                        if (Version == "4.0")
                        {
                            ErrorMssg = "Version CFDI 4.0";
                            gMaestra.uuid = UUIDActivo;
                        }
                    }
                    catch (Exception exImport)
                    {
                        // The message is shown first. It is then shortened with StringLimit to a
                        // limit of 100 with "..." and passed through sqlEscape before it becomes
                        // the log text.
                        MessageBox.Show(exImport.Message);
                        ErrorMssg = Funciones.sqlEscape(Funciones.StringLimit(exImport.Message, 100, "..."));
                    }
                    finally
                    {
                        if (flagDelete)
                        {
                            // Failed files go to an ERRORES_IMPORTAR folder under the configured
                            // issued-invoices folder. The folder is created on first use.
                            string cadena = string.Format("{0}\\ERRORES_IMPORTAR\\", ConfGeneralInfo.FolderFacturasEmitidas);
                            if (!Directory.Exists(cadena)) Directory.CreateDirectory(cadena);
                            string path2 = Path.Combine(cadena, string.Format("{0}.xml", UUIDActivo));
                            // File.Move throws if the target exists, so an earlier copy with the
                            // same UUID is deleted first.
                            if (File.Exists(path2)) File.Delete(path2);

                            if (String.IsNullOrEmpty(ErrorMssg))
                            {
                                if (!BorrarArchivosProcesados && File.Exists(FileName)) File.Delete(FileName);
                            }
                            else
                            {
                                // Any non-empty ErrorMssg, including the 4.0 message, moves the
                                // source file into the error folder.
                                if (File.Exists(FileName)) File.Move(FileName, path2);
                            }

                            // The error folder path is appended for the log. For example, "Version
                            // CFDI 4.0" becomes "Version CFDI 4.0
                            // [<folder>\ERRORES_IMPORTAR\ABC123.xml]".
                            if (!String.IsNullOrEmpty(ErrorMssg))
                                ErrorMssg = String.Format("{0} [{1}]", ErrorMssg, path2);
                        }

                        // A log record is written for the file whether it succeeded or failed.
                        // Success is recorded as "OK", and a missing Origen is recorded as
                        // "Desconocido".
                        entityInfo = new CLS_BitacoraInfo();
                        entityInfo.Message = String.IsNullOrEmpty(ErrorMssg) ? "OK" : ErrorMssg;
                        entityInfo.Evento = "Importación";
                        entityInfo.FileName = String.Format("{0}.xml", UUIDActivo);
                        entityInfo.FullFileName = FileName;
                        entityInfo.FechaImportacion = DateTime.Now;
                        entityInfo.XML = gMaestra == null || String.IsNullOrEmpty(gMaestra.XML) ? "" : gMaestra.XML;
                        entityInfo.Origen = String.IsNullOrEmpty(gMaestra.Origen) ? "Desconocido" : gMaestra.Origen;
                        entityInfo.FechaDeEvento = DateTime.Now;
                        entityInfo.Usuario = GLOBAL.gUsuario.Login;
                        Bit.Save(entityInfo);
                    }
                }
                #region Guardando los libros adicionales

                // The books filled for each file are saved once here. Each book is saved only when
                // its auto-import flag is set, its dataset exists, and its header has rows. A
                // failure stops the remaining saves without being reported.
                try
                {
                    // Actualizando el libro de agentes de ventas que contiene los cleintes de lso comprobantes.
                    if (AutoImmportClient && ClientsDataset != null && ClientsDataset.HeaderTable.Rows.Count > 0)
                    {
                        ClientsDataset.Update();
                    }

                    // Actualizando el libro de proveedores que contiene los proveedores de los comprobantes.
                    if (AutoImmportSupplier && SuppliersDataset != null && SuppliersDataset.HeaderTable.Rows.Count > 0)
                    {
                        SuppliersDataset.Update();
                    }

                    // Actualizando el libro de trabajadores que contiene los trabajador de los comprobantes.
                    if (AutoImmportTrabajador && TrabajadorDataset != null && TrabajadorDataset.HeaderTable.Rows.Count > 0)
                    {
                        TrabajadorDataset.Update();
                    }

                    // Actualizando el libro de productos que contiene los productos de los comprobantes.
                    if (AutoImmportProduct && ProductDataset != null && ProductDataset.HeaderTable.Rows.Count > 0)
                    {
                        ProductDataset.Update();
                    }

                    // Actualizando el libro de productos del proveedor que contiene los productos de los comprobantes.
                    if (AutoImportSupplierProduct && SupplierProductDataset != null && SupplierProductDataset.HeaderTable.Rows.Count > 0)
                    {
                        SupplierProductDataset.Update();
                    }

                    // // Actualizando el libro de productos de los trabajadores que contiene los productos de los comprobantes.
                    if (AutoImportTrabajadorProduct && TrabajadorProductDataset != null && TrabajadorProductDataset.HeaderTable.Rows.Count > 0)
                    {
                        TrabajadorProductDataset.Update();
                    }
                }
                catch
                {
                }
                #endregion Guardando los libros adicionales
            }
            catch (Exception ex)
            {
                
                // Only errors outside the per-file try reach here, such as setup failures or the
                // log append with no folder.
                MessageBox.Show(ex.Message);
                ErrorMssg = String.Format("Test_Overwrite:{0}", ex.Message);
                

            }
            finally
            {
                // This message appears after every run that gets past the dialog, whether it
                // succeeded or failed.
                MessageBox.Show("TEST finalizado");
            }
        }
        #endregion
        #region Forms
        /// <summary>
        /// This builds the settings dialog in code and returns the text of its ResultLabel after
        /// the dialog closes. test_overwrite expects that text as
        /// "file|logFolder|showFlag|saveFlag" and treats empty text as cancel.
        /// </summary>
        public String ShowFormTest(String Opcion = "")
        {
            // The size is fixed and nothing else about layout is set. Every control below is
            // docked to the bottom, so the controls stack in the order they are added.
            Form form = new Form()
            {
                Name = "TestXML",
                Text = "Test XML "+ Opcion,
                Size = new System.Drawing.Size(300, 300)
            };
            Label label = new Label();
            label.Dock = DockStyle.Bottom;
            label.Text = "Archivo XML";
            form.Controls.Add(label);
            TextBox textBox = new TextBox();
            textBox.Dock = DockStyle.Bottom;
            textBox.Name = "FileNameTextBox";
            // Both text boxes share one DoubleClick handler. The only property set differently on
            // them is Name: FileNameTextBox or LogTextBox.
            textBox.DoubleClick += new EventHandler(GenericTextBox_DoubleClick);
            form.Controls.Add(textBox);
            label = new Label();
            label.Dock = DockStyle.Bottom;
            label.Text = "Ruta de Log";
            form.Controls.Add(label);
            textBox = new TextBox();
            textBox.Dock = DockStyle.Bottom;
            textBox.Name = "LogTextBox";
            textBox.DoubleClick += new EventHandler(GenericTextBox_DoubleClick);
            form.Controls.Add(textBox);
            Button button = new Button();
            button.Dock = DockStyle.Bottom;
            button.Name = "OKButton";
            button.Text = "OK";
            // The OK button's Click handler is the only handler attached to the form. ResultLabel
            // begins empty and keeps that text unless something sets it before the dialog closes.
            button.Click += new EventHandler(GenericButton_Click);
            form.Controls.Add(button);
            label = new Label();
            label.Dock = DockStyle.Bottom;
            // The name "ResultLabel" is what the lookup after ShowDialog uses to find this label,
            // so it must stay unchanged.
            label.Name = "ResultLabel";
            label.Text = "";
            form.Controls.Add(label);
            CheckBox checkBox = new CheckBox();
            checkBox.Dock = DockStyle.Bottom;
            // The two checkbox names come after ResultLabel in the form's controls. They match the
            // two flag fields that test_overwrite reads from positions 2 and 3.
            checkBox.Name = "MessagesCheckBox";
            checkBox.Text = "Mostrar mensajes durante el proceso";
            form.Controls.Add(checkBox);
            checkBox = new CheckBox();
            checkBox.Dock = DockStyle.Bottom;
            checkBox.Name = "LogCheckBox";
            checkBox.Text = "Guardar mensajes durante el proceso [Ruta de Log]";
            form.Controls.Add(checkBox);
            // ShowDialog blocks until the form closes, so ResultLabel is read only after the user
            // has finished; the form is disposed once the text is taken.
            form.ShowDialog();
            string result = form.Controls["ResultLabel"].Text;
            form.Dispose();
            return result;
        }

        #endregion
    }
}
