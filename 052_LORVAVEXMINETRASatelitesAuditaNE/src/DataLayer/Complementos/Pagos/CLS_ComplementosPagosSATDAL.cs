/*
 * Reads stored invoice XML for a set of UUIDs, extracts the payment nodes of version 3.3
 * complements, and saves one record per payment through the gMaestraSAT data layer, reporting
 * progress through a background callback. actualizarComplementosPago drives the run. For each
 * input row it fetches the XmlSAT text, deserializes it with the 3.3 or 3.2 classes, calls
 * getPagos33 for the payments and hands each payment to Save2CP, adding a numeric suffix to the
 * UUID from the second payment on. GetXMLSinPagos supplies input rows, either for one UUID or for
 * the 'pago' documents of a month that have no payment rows yet. The remaining methods maintain
 * the payment books: they add missing field definitions and columns, and convert float TipoFactor
 * and TasaOCuota columns to text.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.Foundation;
using LORVAVEX.MINETRA.Guardata.Core.Serializer.XML.non_schema_based;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.OTROS.NOM;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.OTROS.NOM._12;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.CORE.Foundation;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using DefaultBooks = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.Pagos
{
    // Funciones here is EVRERA's class: the library's namespace Core.Funciones would hide it from the usings above
    using Funciones = LORVAVEX.EVRERA.Funciones;

    /// <summary>
    /// Supplies the six book names and field-name objects that the Guardata payment-complement data
    /// layer exposes as overridable members, and adds the processing and schema-maintenance
    /// routines that work on those books.
    /// </summary>
    public class CLS_ComplementosPagosSATDAL : Guardata.Core.DataLayer.CLS_ComplementosPagosDAL
    {
        /// <summary>
        /// Receives the progress steps SHOWLOADING, FINISHED, CANCELLED, ERROR and HIDELOADING from
        /// actualizarComplementosPago, and is read for CancellationPending. It must be assigned
        /// before that method runs, because every path dereferences it, including the catch and
        /// finally blocks.
        /// </summary>
        public CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Holds the field-name set for the header book. The next five fields do the same for its
        /// five child books. Each is created once per instance and is returned unchanged by
        /// FieldName through FieldName6.
        /// </summary>
        private CLS_ComplementosPagosSATFieldsName fieldNames = new CLS_ComplementosPagosSATFieldsName();
        private CLS_PagoSATFieldsName fieldNames2 = new CLS_PagoSATFieldsName();
        private CLS_DoctoRelacionadoSATFieldsName fieldNames3 = new CLS_DoctoRelacionadoSATFieldsName();
        private CLS_ImpuestosSATFieldsName fieldNames4 = new CLS_ImpuestosSATFieldsName();
        private CLS_RetencionSATFieldsName fieldNames5 = new CLS_RetencionSATFieldsName();
        private CLS_TrasladoSATFieldsName fieldNames6 = new CLS_TrasladoSATFieldsName();

        /// <summary>
        /// Names the header book. BookName2 to BookName6 name the Pago, DoctoRelacionado,
        /// Impuestos, Retencion and Traslado child books, and the Check methods find each book's
        /// active template id in dbCONF_BLOQ by these names.
        /// </summary>
        public override string BookName
        {
            get
            {
                return "ComplementosPagosSAT";
            }
        }
        /// <summary>
        /// Names the payment book. GetXMLSinPagos resolves this book's header table to find
        /// documents that have no payment rows yet, and CheckFieldsPagosPagosSAT maintains its
        /// fields.
        /// </summary>
        public override string BookName2
        {
            get
            {
                return "ComplementosPagosPagoSAT";
            }
        }
        /// <summary>
        /// Names the related-document book, whose fields CheckFieldsDoctoRelacionadoSAT maintains.
        /// </summary>
        public override string BookName3
        {
            get
            {
                return "ComplementosPagosDoctoRelacionadoSAT";
            }
        }
        public override string BookName4
        {
            get
            {
                return "ComplementosPagosImpuestosSAT";
            }
        }
        /// <summary>
        /// Names the retention book, the target of CheckFieldsPagosRetencionSAT.
        /// AlterTipoFactorANDTasaOCuota uses the same name as a literal.
        /// </summary>
        public override string BookName5
        {
            get
            {
                return "ComplementosPagosRetencionSAT";
            }
        }
        /// <summary>
        /// Names the transfer book, the target of CheckFieldsPagosTrasladoSAT.
        /// </summary>
        public override string BookName6
        {
            get
            {
                return "ComplementosPagosTrasladoSAT";
            }
        }
        /// <summary>
        /// Each FieldName override returns the matching private instance, so repeated reads give
        /// the same object.
        /// </summary>
        public override LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_ComplementosPagosInfo.FieldNames FieldName
        {
            get { return fieldNames; }
        }
        public override LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago.FieldNames FieldName2
        {
            get { return fieldNames2; }
        }
        public override LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DoctoRelacionado.FieldNames FieldName3
        {
            get { return fieldNames3; }
        }
        public override LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Impuestos.FieldNames FieldName4
        {
            get { return fieldNames4; }
        }
        public override LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Retencion.FieldNames FieldName5
        {
            get { return fieldNames5; }
        }
        public override LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Traslado.FieldNames FieldName6
        {
            get { return fieldNames6; }
        }

        /// <summary>
        /// Processes each row of dt whose uuid column holds the UUID of a stored document. A
        /// failure in one row is caught inside the loop; the row's UUID is recorded and the next
        /// row proceeds. Only failures outside the loop, such as the setup calls or the callback,
        /// reach the outer catch. That catch reports CANCELLED when cancellation is pending and
        /// ERROR otherwise, and HIDELOADING is always the last step fired.
        /// </summary>
        public void actualizarComplementosPago(DataTable dt)
        {
            // These objects are shared across the whole run. maestra resolves physical table
            // names, ioGuardata reads the XML version, and dalGMaestraSAT performs every save.
            CLS_MAESTRA maestra = new CLS_MAESTRA();
            CLS_BitacoraInfo infobitacora = new CLS_BitacoraInfo();
            CLS_GeneralConfig_BAL BALConfig = new CLS_GeneralConfig_BAL();
            CLS_GeneralConfig_Info generalConfigInfo = new CLS_GeneralConfig_Info();
            CLS_gMaestraInfo infogmaestra = new CLS_gMaestraInfo();
            Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL ioGuardata = new Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();
            Satelites.AuditaNET.Core.DataLayer.CLS_gMaestraSAT_DAL dalGMaestraSAT = new CLS_gMaestraSAT_DAL();
            DefaultBooks.CLS_CompaniaBAL companiaBAL = new DefaultBooks.CLS_CompaniaBAL();
            // Collects the UUID of each row that threw. At the moment of failure, UUID holds
            // either the row's value or, once the XML has been parsed, the UUID read from it.
            List<string> errors = new List<string>();
            // UUID is declared outside the loop so that the per-row catch can still read the last
            // value assigned.
            string UUID = string.Empty;
            try
            {
                // SHOWLOADING is sent before any configuration is loaded. If the setup below
                // fails, the HIDELOADING in finally still pairs with it.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
                // The company, general configuration, default groupings and company list are read
                // once and attached to ioXML. Every document of the run is then parsed with the
                // same settings.
                CLS_CompaniaInfo infoFacturak = companiaBAL.GetCompaniaInfo();
                generalConfigInfo = BALConfig.GetGeneralConfigInfo();
                List<CLS_AgrupacionesInfo> AgrupacionesList = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();
                List<CLS_CompConInfo> CompanyList = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ComConBAL().GetEntityObjects();
                CLS_IoXML_BAL ioXML = new CLS_IoXML_BAL
                {
                    FacturakInfo = infoFacturak,
                    GralConfig = generalConfigInfo,
                    AgrupacionesList = AgrupacionesList,
                    CompanyList = CompanyList,
                };

                // A null table, an empty table, or a table without a uuid column skips the loop
                // entirely, and FINISHED is still fired.
                if (dt != null && dt.Rows.Count > 0 && dt.Columns.Contains("uuid"))
                {
                    for (int i = 0; i < dt.Rows.Count; i++)
                    {
                        // The payment list and log info are reset for each row, so data from the
                        // previous document never reaches this document's save.
                        List<CLS_PagoSATInfo> infoPagosList = new List<CLS_PagoSATInfo>();
                        infobitacora = new CLS_BitacoraInfo();

                        try
                        {
                            // The trimmed value goes into the lookup with single quotes doubled.
                            // ExecuteScalar returns XmlSAT from the first row with that UUIDSAT
                            // and num_doc above 0, or null when there is none.
                            UUID = dt.Rows[i]["uuid"].ToString().Trim();
                            //se busca el xml en la base de datos
                            object objxml = SqlHelper.ExecuteScalar(String.Format("SELECT {0} FROM {1} WHERE {2} = '{3}' AND num_doc > 0", "XmlSAT", "gMaestraSAT", "UUIDSAT", UUID.Replace("'", "''")), ConnectionString);

                            string xmlComprobante = "";
                            // A null result leaves the text empty, which the next check treats as
                            // nothing to process.
                            if (objxml != null)
                            {
                                xmlComprobante = objxml.ToString().Trim();
                            }

                            // A row with no XML, or with XML that ioXML.IsValid rejects, is
                            // skipped without an exception, so its UUID is not added to errors.
                            if (!string.IsNullOrEmpty(xmlComprobante) && ioXML.IsValid(xmlComprobante, "Texto"))
                            {
                                infogmaestra = new CLS_gMaestraInfo();
                                infogmaestra.XML = xmlComprobante;
                                // A first comprobante object is built from the raw XML. The
                                // version branch then passes it to the matching
                                // CreategComprobanteObject overload, and that overload's result
                                // replaces it.
                                CLS_gComprobanteInfo infocomprobantecp = Satelites.Guardata.Core.BusinessLayer.CLS_IoXMLBAL.CreategComprobanteObject(null, infogmaestra, 0);

                                Comprobante comprobante = new Comprobante();
                                LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante comprobanteCp = new LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante();

                                //cfdi 3.3
                                if (ioGuardata.GetVersionComprobante(infogmaestra.XML) == "3.3")
                                {
                                    // GetVersionComprobante chooses the path. Only the value "3.3"
                                    // uses the cfdv3_3 classes, and that is the only path that
                                    // extracts payments. Any other value goes through the cfdv3_2
                                    // classes and leaves infoPagosList empty.
                                    comprobante = Comprobante.Deserialize(xmlComprobante);
                                    // GetXMLInfo3_3 fills infogmaestra from the parsed
                                    // comprobante. SetRetencionesLocales33 then runs on the same
                                    // comprobante before it is converted into the gComprobante
                                    // object.
                                    infogmaestra = ioXML.GetXMLInfo3_3(infogmaestra, comprobante, infobitacora);
                                    ioXML.SetRetencionesLocales33(comprobante);
                                    infocomprobantecp = CLS_IoXML_BAL.CreategComprobanteObject3_3(infocomprobantecp, comprobante, xmlComprobante, "Texto");
                                    // UUID is replaced by the value read from the XML. From here
                                    // on, the suffix count and the error list both use it.
                                    UUID = infogmaestra.uuid;

                                    if (comprobante != null)
                                    {
                                        // getPagos33 returns every payment found in the
                                        // comprobante's complement elements, or an empty list when
                                        // the complement has none.
                                        infoPagosList = getPagos33(comprobante);
                                    }
                                }
                                else
                                {
                                    // On the 3.2 path, the same steps run with the older classes,
                                    // and SetImpuestoISH updates infogmaestra by reference. No
                                    // payments are read, so the document is saved once with an
                                    // empty payment list.
                                    comprobanteCp = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.Deserialize(xmlComprobante);
                                    infogmaestra = ioXML.GetXMLInfo(infogmaestra, comprobanteCp, infobitacora);
                                    ioXML.SetImpuestoISH(ref infogmaestra, comprobanteCp);
                                    infocomprobantecp = CLS_IoXML_BAL.CreategComprobanteObject(infocomprobantecp, comprobanteCp, xmlComprobante, "Texto");
                                    UUID = infogmaestra.uuid;
                                }

                                // Resolves the physical tables of the five child books and passes
                                // them to every Save2CP call. The literals match BookName2 to
                                // BookName6, and they are resolved again on each row.
                                string headerTableName = maestra.GetHeaderTableName("ComplementosPagosPagoSAT");
                                string headerTableName2 = maestra.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
                                string headerTableName3 = maestra.GetHeaderTableName("ComplementosPagosImpuestosSAT");
                                string headerTableName4 = maestra.GetHeaderTableName("ComplementosPagosRetencionSAT");
                                string headerTableName5 = maestra.GetHeaderTableName("ComplementosPagosTrasladoSAT");

                                // numdoc is passed by reference to each Save2CP call for this
                                // document, so any value one call leaves in it is what the next
                                // payment's call receives.
                                int numdoc = 0;

                                // With no payments, header and comprobante are saved once with the
                                // empty list. A non-empty return string is the error text; it is
                                // thrown, which sends this row to errors.
                                if (infoPagosList.Count == 0)
                                {
                                    string retorno = dalGMaestraSAT.Save2CP(infogmaestra, infocomprobantecp, headerTableName, headerTableName2, headerTableName3, headerTableName4, headerTableName5, ref numdoc, infoPagosList);
                                    if (!string.IsNullOrEmpty(retorno))
                                    {
                                        throw new Exception(retorno);
                                    }
                                }
                                else
                                {
                                    // Counts the stored rows whose UUIDSAT starts with this UUID
                                    // and subtracts one, giving the highest suffix already used.
                                    // For example, with only "ABC" stored the result is 0, so a
                                    // second payment becomes "ABC-1". With "ABC", "ABC-1" and
                                    // "ABC-2" stored the result is 2, so the second payment
                                    // becomes "ABC-3".
                                    string getUUIDNum = SqlHelper.ExecuteScalar(String.Format("SELECT COUNT(*) - 1 FROM {0} WHERE {1} LIKE '{2}%' AND num_doc > 0", "gMaestraSAT", "UUIDSAT", (UUID ?? string.Empty).Replace("'", "''")), ConnectionString).ToString();

                                    // uid keeps the base UUID, because infogmaestra.uuid is
                                    // overwritten with suffixed values inside the loop.
                                    string uid = infogmaestra.uuid;

                                    // Each payment is saved in its own Save2CP call with a
                                    // one-element list, so a complement with three payments
                                    // produces three saved documents.
                                    for (int j = 0; j < infoPagosList.Count; j++)
                                    {
                                        List<CLS_PagoSATInfo> infoPagoList = new List<CLS_PagoSATInfo>();
                                        infoPagoList.Add(infoPagosList[j]);

                                        // The first payment keeps the base UUID. From the second
                                        // payment on, the header and the comprobante both get
                                        // uid-(j + count). Example: with count 0, j = 2 gives
                                        // "ABC-2".
                                        if (j > 0)
                                        {
                                            infogmaestra.uuid = String.Format("{0}-{1}", uid, (j + Convert.ToInt32(getUUIDNum)).ToString());
                                            infocomprobantecp.UUID = String.Format("{0}-{1}", uid, (j + Convert.ToInt32(getUUIDNum)).ToString());
                                        }
                                        // If a later payment fails and throws, the earlier
                                        // payments of the same document have already been saved by
                                        // their own calls.
                                        string retorno = dalGMaestraSAT.Save2CP(infogmaestra, infocomprobantecp, headerTableName, headerTableName2, headerTableName3, headerTableName4, headerTableName5, ref numdoc, infoPagoList);

                                        if (!string.IsNullOrEmpty(retorno))
                                        {
                                            throw new Exception(retorno);
                                        }
                                    }
                                }
                            }
                        }
                        catch (Exception err)
                        {
                            Funciones.sqlEscape(Funciones.StringLimit(err.Message, 400, "..."));
                            // The row's exception is not rethrown. Only the UUID is kept, and the
                            // loop continues with the next row.
                            errors.Add(UUID);
                        }
                    }
                }
                // This step is reached whenever the setup succeeded, even if some rows failed
                // inside the loop.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
            }
            catch (Exception err)
            {
                // An exception raised while cancellation is pending is reported as CANCELLED,
                // without its message. Any other exception is reported as ERROR, with its message
                // prefixed by "ProcessData: ".
                if (CallBack.CancellationPending)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CANCELLED" });
                }
                else
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgDet = string.Format("ProcessData: {0}", err.Message) });
                }
            }
            finally
            {
                // Runs on every exit, so the loading indicator is hidden after FINISHED, CANCELLED
                // or ERROR.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDELOADING" });
            }
        }
        /// <summary>
        /// Builds one CLS_PagoSATInfo for each Pago node found under the complement elements of a
        /// 3.3 comprobante. Each payment carries its related documents and its tax blocks. A null
        /// or empty Complemento.Any returns an empty list. All values are copied as attribute
        /// strings, with no parsing or validation.
        /// </summary>
        private List<CLS_PagoSATInfo> getPagos33(Comprobante comprobante)
        {
            List<CLS_PagoSATInfo> infoPagoList = new List<CLS_PagoSATInfo>();
            List<CLS_DoctoRelacionadoSATInfo> infoDocumentoList = new List<CLS_DoctoRelacionadoSATInfo>();
            List<CLS_ImpuestosSATInfo> infoImpuestosList = new List<CLS_ImpuestosSATInfo>();
            try
            {
                // Turns a null argument into an exception with its own message, which the catch
                // below passes on.
                if (comprobante == null)
                {
                    throw new Exception("No se recibió el objeto comprobante.");
                }


                if (comprobante.Complemento.Any != null && comprobante.Complemento.Any.Count > 0)
                {
                    // Elements with the prefix "tfd" are skipped. Every other complement element
                    // is searched for payments, and the payments of all such elements go into the
                    // same returned list.
                    string[] prefijos = { "tfd" };
                    string prefijo = "";

                    foreach (XmlElement element in comprobante.Complemento.Any)
                    {
                        prefijo = element.Prefix;

                        if (!prefijos.Contains(prefijo))
                        {

                            // A prefixed element gives a prefix of the form "name:", and an
                            // unprefixed element gives an empty one. Tag names below are built as
                            // qualified names: the prefix pago10 gives "pago10:Pago" and
                            // "pago10:DoctoRelacionado".
                            if (prefijo != "")
                            {
                                prefijo = prefijo + ":";
                            }
                            else
                            {
                                prefijo = "";
                            }

                            // The list is shared by every non-skipped complement element, so the
                            // payments of all of them are returned.
                            CLS_PagoSATInfo infoPago;
                            XmlNodeList childPagos = null;

                            // GetElementsByTagName searches all descendants of the element and
                            // matches the qualified name, so Pago nodes at any depth are found.
                            childPagos = element.GetElementsByTagName(prefijo + "Pago");
                            // This fallback applies when nothing was found under the element's own
                            // prefix and the element itself is named pago10:Pago or Pago10:Pago.
                            // The search is then repeated with the prefix pagos10: or Pagos10:,
                            // and that prefix is also used for the child names below.
                            if (childPagos.Count == 0)
                            {
                                if ((element.Name == "pago10:Pago") || (element.Name == "Pago10:Pago"))
                                {
                                    if (element.Name == "pago10:Pago")
                                    {
                                        prefijo = "pagos10:";
                                        childPagos = element.GetElementsByTagName("pagos10:Pago");
                                    }
                                    else
                                    {
                                        prefijo = "Pagos10:";
                                        childPagos = element.GetElementsByTagName("Pagos10:Pago");
                                    }
                                }
                            }

                            foreach (XmlNode node in childPagos)
                            {
                                // Builds one payment per node. Its documents and taxes are
                                // collected from the node's direct children in two separate
                                // passes.
                                infoPago = new CLS_PagoSATInfo();
                                CLS_DoctoRelacionadoSATInfo infoDocumento;
                                CLS_ImpuestosSATInfo infoImpuestos;

                                foreach (XmlAttribute att in node.Attributes)
                                {
                                    // Attribute names are compared in lower case, so "FechaPago"
                                    // and "fechapago" both fill FechaPago. Attributes not listed
                                    // are ignored, and listed attributes that are absent stay
                                    // unset.
                                    switch (att.Name.ToLower())
                                    {
                                        case "fechapago":
                                            infoPago.FechaPago = att.Value;
                                            break;
                                        case "formadepagop":
                                            infoPago.FormaDePagoP = att.Value;
                                            break;
                                        case "monedap":
                                            infoPago.MonedaP = att.Value;
                                            break;
                                        case "tipocambiop":
                                            infoPago.TipoCambioP = att.Value;
                                            break;
                                        case "monto":
                                            infoPago.Monto = att.Value;
                                            break;
                                        case "numoperacion":
                                            infoPago.NumOperacion = att.Value;
                                            break;
                                        case "rfcemisorctaord":
                                            infoPago.RfcEmisorCtaOrd = att.Value;
                                            break;
                                        case "nombancoordext":
                                            infoPago.NomBancoOrdExt = att.Value;
                                            break;
                                        case "ctaordenante":
                                            infoPago.CtaOrdenante = att.Value;
                                            break;
                                        case "rfcemisorctaben":
                                            infoPago.RfcEmisorCtaBen = att.Value;
                                            break;
                                        case "ctabeneficiario":
                                            infoPago.CtaBeneficiario = att.Value;
                                            break;
                                        case "tipocadpago":
                                            infoPago.TipoCadPago = att.Value;
                                            break;
                                        case "certpago":
                                            infoPago.CertPago = att.Value;
                                            break;
                                        case "cadpago":
                                            infoPago.CadPago = att.Value;
                                            break;
                                        case "sellopago":
                                            infoPago.SelloPago = att.Value;
                                            break;
                                    }
                                }

                                //informacion de los documentos relacionados
                                infoPago.Documentos = new List<CLS_DoctoRelacionado>();
                                // Only direct children named prefix + "DoctoRelacionado" become
                                // related documents. Deeper nodes with that name are not visited
                                // here.
                                infoDocumentoList = new List<CLS_DoctoRelacionadoSATInfo>();
                                foreach (XmlNode child in node.ChildNodes)
                                {
                                    if (child.Name == prefijo + "DoctoRelacionado")
                                    {
                                        infoDocumento = new CLS_DoctoRelacionadoSATInfo();

                                        foreach (XmlAttribute att2 in child.Attributes)
                                        {
                                            // Uses the same lower-case mapping as for the payment.
                                            // Example: an IdDocumento attribute fills IdDocumento,
                                            // while an unlisted attribute is dropped by the
                                            // default branch.
                                            switch (att2.Name.ToLower())
                                            {
                                                case "iddocumento":
                                                    infoDocumento.IdDocumento = att2.Value;
                                                    break;
                                                case "serie":
                                                    infoDocumento.Serie = att2.Value;
                                                    break;
                                                case "folio":
                                                    infoDocumento.Folio = att2.Value;
                                                    break;
                                                case "monedadr":
                                                    infoDocumento.MonedaDR = att2.Value;
                                                    break;
                                                case "tipocambiodr":
                                                    infoDocumento.TipoCambioDR = att2.Value;
                                                    break;
                                                case "metododepagodr":
                                                    infoDocumento.MetodoDePagoDR = att2.Value;
                                                    break;
                                                case "numparcialidad":
                                                    infoDocumento.NumParcialidad = att2.Value;
                                                    break;
                                                case "impsaldoant":
                                                    infoDocumento.ImpSaldoAnt = att2.Value;
                                                    break;
                                                case "imppagado":
                                                    infoDocumento.ImpPagado = att2.Value;
                                                    break;
                                                case "impsaldoinsoluto":
                                                    infoDocumento.ImpSaldoInsoluto = att2.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }

                                        infoPago.Documentos.Add(infoDocumento);
                                        infoDocumentoList.Add(infoDocumento);
                                    }
                                }

                                // Tax blocks are read in a second pass over the same direct
                                // children. A payment can hold several Impuestos children, and
                                // each one is added to infoPago.Impuestos.
                                infoPago.Impuestos = new List<CLS_Impuestos>();
                                infoImpuestosList = new List<CLS_ImpuestosSATInfo>();

                                foreach (XmlNode child in node.ChildNodes)
                                {
                                    if (child.Name == prefijo + "Impuestos")
                                    {
                                        infoImpuestos = new CLS_ImpuestosSATInfo();

                                        foreach (XmlAttribute att3 in child.Attributes)
                                        {
                                            switch (att3.Name.ToLower())
                                            {
                                                case "totalimpuestosretenidos":
                                                    infoImpuestos.TotalImpuestosRetenidos = att3.Value;
                                                    break;
                                                case "totalimpuestostrasladados":
                                                    infoImpuestos.TotalImpuestosTrasladados = att3.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }

                                        // Retenciones is created only when the Impuestos element
                                        // has child nodes. GetElementsByTagName then collects
                                        // Retencion elements at any depth below it.
                                        if (child.HasChildNodes)
                                        {
                                            infoImpuestos.Retenciones = new List<CLS_Retencion>();
                                            foreach (XmlNode node2 in ((XmlElement)child).GetElementsByTagName(prefijo + "Retencion"))
                                            {
                                                if (node2.Name == prefijo + "Retencion")
                                                {
                                                    CLS_RetencionSATInfo infoRetencion = new CLS_RetencionSATInfo();

                                                    foreach (XmlAttribute att4 in node2.Attributes)
                                                    {
                                                        switch (att4.Name.ToLower())
                                                        {
                                                            case "impuesto":
                                                                // Translates the tax code to a name: 001 becomes
                                                                // ISR, 002 becomes IVA and 003 becomes IEPS. Any
                                                                // other code leaves Impuesto unset, while Importe is
                                                                // still copied.
                                                                switch (att4.Value.ToString())
                                                                {
                                                                    case "001":
                                                                        infoRetencion.Impuesto = "ISR";
                                                                        break;
                                                                    case "002":
                                                                        infoRetencion.Impuesto = "IVA";
                                                                        break;
                                                                    case "003":
                                                                        infoRetencion.Impuesto = "IEPS";
                                                                        break;
                                                                    default:
                                                                        break;
                                                                }
                                                                break;
                                                            case "importe":
                                                                infoRetencion.Importe = att4.Value;
                                                                break;
                                                            default:
                                                                break;
                                                        }
                                                    }
                                                    infoImpuestos.Retenciones.Add(infoRetencion);
                                                }
                                            }
                                        }

                                        // The transfers are collected the same way, in a separate
                                        // search for prefix + "Traslado". When the Impuestos
                                        // element has no children, neither list is assigned here.
                                        if (child.HasChildNodes)
                                        {
                                            infoImpuestos.Traslados = new List<CLS_Traslado>();
                                            foreach (XmlNode node2 in ((XmlElement)child).GetElementsByTagName(prefijo + "Traslado"))
                                            {
                                                if (node2.Name == prefijo + "Traslado")
                                                {
                                                    CLS_TrasladoSATInfo infoTraslado = new CLS_TrasladoSATInfo();

                                                    foreach (XmlAttribute att5 in node2.Attributes)
                                                    {
                                                        switch (att5.Name.ToLower())
                                                        {
                                                            // Uses the same code translation as for retentions.
                                                            // A transfer also keeps TipoFactor and TasaOCuota as
                                                            // given.
                                                            case "impuesto":
                                                                switch (att5.Value.ToString())
                                                                {
                                                                    case "001":
                                                                        infoTraslado.Impuesto = "ISR";
                                                                        break;
                                                                    case "002":
                                                                        infoTraslado.Impuesto = "IVA";
                                                                        break;
                                                                    case "003":
                                                                        infoTraslado.Impuesto = "IEPS";
                                                                        break;
                                                                    default:
                                                                        break;
                                                                }
                                                                break;
                                                            case "importe":
                                                                infoTraslado.Importe = att5.Value;
                                                                break;
                                                            case "tipofactor":
                                                                infoTraslado.TipoFactor = att5.Value;
                                                                break;
                                                            case "tasaocuota":
                                                                infoTraslado.TasaOCuota = att5.Value;
                                                                break;
                                                            default:
                                                                break;
                                                        }
                                                    }
                                                    infoImpuestos.Traslados.Add(infoTraslado);
                                                }
                                            }
                                        }

                                        // The tax block is added only after its totals, retentions
                                        // and transfers are filled.
                                        infoPago.Impuestos.Add(infoImpuestos);
                                        infoImpuestosList.Add(infoImpuestos);
                                    }
                                }

                                // The payment is added to the shared result list after its
                                // documents and taxes are complete.
                                infoPagoList.Add(infoPago);
                            }

                        }
                    }
                }
            }
            catch (Exception err)
            {
                // Any failure is rethrown as a new Exception that carries only the original
                // message.
                throw new Exception(err.Message);
            }

            return infoPagoList;
        }

        /// <summary>
        /// Returns Num_doc, and UUIDSAT aliased as UUID, for the gMaestraSAT rows with exactly this
        /// UUIDSAT. No num_doc filter is applied. A null argument is treated as empty text, and
        /// single quotes are doubled.
        /// </summary>
        public DataTable GetXMLSinPagos(string UUIDSAT)
        {
            try
            {
                DataTable dt = SqlHelper.ExecuteDatatable(string.Format("SELECT {1},{2} AS UUID FROM GMAESTRASAT WHERE UUIDSAT = '{0}' ", (UUIDSAT ?? string.Empty).Replace("'", "''"), "Num_doc", "UUIDSAT"), ConnectionString);

                return dt;
            }
            catch (Exception ex)
            {
                throw new Exception("GetXMLSinPagos: " + ex.Message);
            }
        }
        /// <summary>
        /// Returns Num_doc and uuid for the documents of the given year, month and origin whose
        /// TipoComprobanteSAT is 'pago', whose Num_doc is positive and whose XmlSAT is not null,
        /// and that have no row in the payment book's table. The LEFT JOIN on Num_doc =
        /// OperacionIdSAT, combined with the test for a null OperacionIdSAT, keeps only the
        /// unmatched documents. The lowercase alias uuid is the column that
        /// actualizarComplementosPago looks for.
        /// </summary>
        public DataTable GetXMLSinPagos(int Year, int Month, string Origin)
        {
            try
            {
                CLS_MAESTRA mllBook = new CLS_MAESTRA();
                mllBook.ConnectionString = this.ConnectionString;

                // Resolves the payment table through the BookName2 of a new instance, using a
                // CLS_MAESTRA bound to this instance's connection string.
                string headerTableName2 = mllBook.GetHeaderTableName(new CLS_ComplementosPagosSATDAL().BookName2);
                StringBuilder sqlQuery = new StringBuilder();
                // Placeholder map: {0} is Num_doc, {1} UUIDSAT, {2} XmlSAT, {3} the gMaestraSAT
                // book name used directly as the table, {4} the resolved payment table, and {5}
                // OperacionIdSAT. Placeholders {6} to {12} pair TipoComprobanteSAT, AnioSAT,
                // MesSAT and OrigenSAT with their values. MesSAT is compared with the Spanish
                // month name, so Month 3 matches 'Marzo'.
                sqlQuery.Append(string.Format(
                    "SELECT " +
                    "       GM.{0}, " +
                    "       GM.{1} AS uuid " +
                    "FROM " +
                    "       {3} GM " +
                    "       LEFT JOIN {4} COMPL ON (GM.{0} = COMPL.{5}) " +
                    "WHERE " +
                    "       GM.{6} = 'pago' " +
                    "       AND GM.{0} > 0 " +
                    "       AND GM.{7} = '{8}' " +
                    "       AND GM.{9} = '{10}' " +
                    "       AND GM.{11} = '{12}' " +
                    "       AND COMPL.{5} IS NULL " +
                    "       AND GM.{2} IS NOT NULL;"
                    ,
                    "Num_doc"
                    , "UUIDSAT"
                    , "XmlSAT"
                    , new CLS_gMaestraSAT_DAL().BookName
                    , headerTableName2
                    , "OperacionIdSAT"
                    , "TipoComprobanteSAT"
                    , "AnioSAT", Year
                    , "MesSAT", GetMonth(Month)
                    , "OrigenSAT", (Origin ?? string.Empty).Replace("'", "''")
                    ));
                return SqlHelper.ExecuteDatatable(sqlQuery.ToString(), this.ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception("GetXMLSinPagos: " + ex.Message);
            }
        }

        /// <summary>
        /// Maps 1 to "Enero" and 12 to "Diciembre". A value outside 1 to 12 fails the array index,
        /// and that error is rethrown with the prefix "GetMonth: ".
        /// </summary>
        public string GetMonth(int Month)
        {
            try
            {
                string[] months = { "Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre" };
                return months[Month - 1];
            }
            catch (Exception ex)
            {
                throw new Exception("GetMonth: " + ex.Message);
            }
        }

        /// <summary>
        /// Works on the template of the Retencion book. Each section-E text field named TasaOCuota
        /// or TipoFactor causes its column to be converted to NVARCHAR(50) and its row for that
        /// template to be removed from dbDOC_NUM03. If the book is not found, nothing happens. Any
        /// error is rethrown with the class and method name prefixed.
        /// </summary>
        public void AlterTipoFactorANDTasaOCuota()
        {
            try
            {
                string BookName = "ComplementosPagosRetencionSAT";
                var bookBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book();
                CLS_BookInfo infoLibro = bookBAL.GetBook(BookName);
                if (infoLibro != null)
                {
                    LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template FacuraTemplate = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template(infoLibro.TemplateId);
                    foreach (LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields item in FacuraTemplate.Fields)
                    {
                        // & on booleans evaluates all three comparisons but gives the same result
                        // as &&. A field matches only when SectionType prints as "E", FieldType is
                        // "TEXTO" and the name matches exactly, case included.
                        if (item.SectionType.ToString() == "E" & item.FieldType == "TEXTO" & item.FieldName == "TasaOCuota")
                        {
                            // AlterTable changes the column only while it is float, so running
                            // this for a field already converted leaves the column as it is. The
                            // delete is still issued.
                            AlterTable(BookName, "TasaOCuota", 50);
                            DeleteFieldTemplate(FacuraTemplate.Id, "TasaOCuota");
                        }
                        if (item.SectionType.ToString() == "E" & item.FieldType == "TEXTO" & item.FieldName == "TipoFactor")
                        {
                            AlterTable(BookName, "TipoFactor", 50);
                            DeleteFieldTemplate(FacuraTemplate.Id, "TipoFactor");
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ComplementosPagosSATDAL.AlterTipoFactorANDTasaOCuota: " + ex.Message);
            }
        }
        /// <summary>
        /// Changes the column to NVARCHAR(FieldSize) only if INFORMATION_SCHEMA reports it on the
        /// book's table with type float. A second call, or a column that is already text, therefore
        /// changes nothing.
        /// </summary>
        public void AlterTable(string BookName, string FieldName, int FieldSize)
        {
            try
            {
                CLS_MAESTRA mllBook = new CLS_MAESTRA();
                mllBook.ConnectionString = this.ConnectionString;

                string headerTableName = mllBook.GetHeaderTableName(BookName);

                // If the book name does not resolve to a table, no script is run and no error is
                // raised.
                if (!string.IsNullOrEmpty(headerTableName))
                {
                    StringBuilder sb = new StringBuilder();
                    // The existence check and the ALTER form a single IF EXISTS ... BEGIN ... END
                    // batch, so both run in one ExecuteNonQuery call on the base connection.
                    sb.AppendLine("IF EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE (TABLE_NAME='" + headerTableName + "') AND (COLUMN_NAME='" + FieldName + "') and (DATA_TYPE ='float')) BEGIN");
                    sb.AppendLine("\tALTER TABLE " + headerTableName);
                    sb.AppendLine(string.Format("\tALTER COLUMN {0} NVARCHAR({1});", FieldName, FieldSize));
                    sb.AppendLine("END");
                    sb.AppendLine("");
                    SqlHelper.ExecuteNonQuery(sb.ToString(), base.ConnectionString, 99);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ComplementosPagosSATDAL.AlterTable: " + ex.Message);
            }
        }

        /// <summary>
        /// Deletes every dbDOC_NUM03 row for this template and column name. A null name is treated
        /// as empty text, and single quotes are doubled.
        /// </summary>
        public void DeleteFieldTemplate(int TemplateID, string FieldName)
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                sb.AppendLine(string.Format("DELETE FROM dbDOC_NUM03 WHERE PLANTILLA ={0} AND NOM_COL ='{1}'", TemplateID, (FieldName ?? string.Empty).Replace("'", "''")));
                SqlHelper.ExecuteNonQuery(sb.ToString(), base.ConnectionString, 99);
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ComplementosPagosSATDAL.DeleteFieldTemplate: " + ex.Message);
            }
        }

        /// <summary>
        /// Verifica que los campos que son necesarios para la cceacion de los registros en Pagos para los SAT exista, sino insertalos utilizando el motor
        /// de creacion de campos de Facman.
        /// </summary>
        public void CheckFieldsPagosPagosSAT()
        {
            try
            {
                // The template id is the CVE_DOC of the active dbCONF_BLOQ entry (estatus 'A')
                // whose des_bloq is BookName2, read through the system connection. A null scalar
                // converts to 0, and the helper then does nothing because it requires an id above
                // 0.
                int cve_docPagosSAT = Convert.ToInt32(SqlHelper.ExecuteScalar(
                    string.Format(@"select CVE_DOC from dbCONF_BLOQ where (des_bloq='{0}')and(estatus='A');", BookName2),
                    PROCNASA.GLOBAL.CONFIG.SystemConnectionString

                    ));

                // The helper's return value is not used here.
                CheckFieldsHeaderPagosPagoSAT(BookName2, Convert.ToInt32(cve_docPagosSAT));

            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// Chequea que el libro CaDefaultues contenga los campos del default de sistema
        /// </summary>
        private int CheckFieldsHeaderPagosPagoSAT(string BookName, int TemplateId)
        {
            // Ensures the Pago book has a text field named Version. The header schema only has to
            // exist and have columns, and the template id must be positive; otherwise 0 is
            // returned. When Id_Dato01 of the resulting definition is 0, a varchar(50) column is
            // added to the header table and the result of Insert is returned. Otherwise the
            // property assignments stay in memory and 0 is returned.
            DataTable Headerschema = GetHeaderTableSchema(BookName);
            // scriptx starts as the server-version query, so the error message below still names a
            // script if a later step fails before another script is assigned. The query's result
            // is discarded, and its own failure is ignored.
            string scriptx = "select CAST(SERVERPROPERTY('productversion') AS VARCHAR)";
            try
            {
                Convert.ToString(
                    SqlHelper.ExecuteScalar(scriptx, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 9999)
                    );
            }
            catch (Exception)
            {
            }
            CLS_Template TemplateMgr = new CLS_Template();
            if (Headerschema != null && Headerschema.Columns.Count > 0 && TemplateId > 0)
            {
                try
                {
                    string FieldName = "Version";
                    string FielDefinition = "[" + FieldName + "] varchar(50)";

                    CLS_DOC_GRL01 defaultToFind = new CLS_DOC_GRL01();
                    defaultToFind.Nombre = FieldName;
                    defaultToFind.Cve_Doc = TemplateId;

                    // The lookup matches on Nombre and Cve_Doc. The first match is reused, and a
                    // new object is used when there is none.
                    var defaultToFindList = CLS_DOC_GRL01.SimpleHelp_FindBy(defaultToFind);
                    if (defaultToFindList == null || defaultToFindList.Length == 0)
                    {
                        defaultToFind = new CLS_DOC_GRL01();
                    }
                    else
                    {
                        defaultToFind = defaultToFindList[0];
                    }
                    // Position, tab index, width, length and flag values for the definition. The
                    // same set is repeated in every Check helper, with Longitud 200 for text
                    // fields.
                    defaultToFind.C_Dato = 0;
                    defaultToFind.Coord_X = 5;
                    defaultToFind.Coord_Y = 440;
                    defaultToFind.Cve_Doc = TemplateId;
                    defaultToFind.Dato_Gen = FieldName;
                    defaultToFind.Documentacion = "";
                    defaultToFind.F_Obs = '0';
                    defaultToFind.Idx_Tab = 160;
                    defaultToFind.Llave = "No";
                    defaultToFind.Longitud = 200;
                    defaultToFind.Nombre = FieldName;
                    defaultToFind.Nom_Col = FieldName;
                    defaultToFind.O_Dato = '1';
                    defaultToFind.Oculto = "No";
                    defaultToFind.Plantilla = TemplateId;
                    defaultToFind.Rel_Def = '1';
                    defaultToFind.Tipo_Sec = 'E';
                    defaultToFind.Width = 112;
                    if (defaultToFind.Id_Dato01 == 0)
                    {
                        if (!string.IsNullOrWhiteSpace(FielDefinition))
                        {
                            CLS_MAESTRA mll = new CLS_MAESTRA();
                            mll.ConnectionString = this.ConnectionString;
                            string headerTableName = mll.GetHeaderTableName(BookName2);

                            // The column is added with a plain ALTER TABLE ADD on the system
                            // connection, although the table name was resolved with this
                            // instance's connection string. The ALTER runs before Insert, so if it
                            // fails, no definition is stored.
                            scriptx = string.Format("alter table {0} add {1}", headerTableName, FielDefinition);
                            SqlHelper.ExecuteNonQuery(scriptx, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 9999);
                        }
                        return defaultToFind.Insert();
                    }
                    return 0;
                }
                catch (Exception ex)
                {
                    throw new Exception("Error: Al intentar ejecutar el siguiente script: " + scriptx + " \n " + ex.Message);
                }
            }
            return 0;
        }

        /// <summary>
        /// Verifica que los campos que son necesarios para la cceacion de los registros en PagosDefaultes exista, sino insertalos utilizando el motor
        /// de creacion de campos de Facman.
        /// </summary>
        public void CheckFieldsPagosTrasladoSAT()
        {
            try
            {
                // Reads the active template id of the Traslado book, BookName6. A missing entry
                // converts to 0, and the helper then does nothing.
                int cve_docPagosSAT = Convert.ToInt32(SqlHelper.ExecuteScalar(
                    string.Format(@"select CVE_DOC from dbCONF_BLOQ where (des_bloq='{0}')and(estatus='A');", BookName6),
                    PROCNASA.GLOBAL.CONFIG.SystemConnectionString

                    ));

                CheckFieldsHeaderPagosTrasladoSAT(BookName6, Convert.ToInt32(cve_docPagosSAT));

            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// Chequea que el libro PagosDefaultes contenga los campos del default de sistema
        /// </summary>
        private int CheckFieldsHeaderPagosTrasladoSAT(string BookName, int TemplateId)
        {
            // Ensures the Traslado book has a text field Traslado and a numeric field Base.
            // Traslado follows the same pattern as Version in the Pago helper. Base is moved from
            // the text definitions to the numeric ones. The method returns 1 after these steps,
            // and 0 when the schema check or the template id check fails.
            DataTable Headerschema = GetHeaderTableSchema(BookName);
            string scriptx = "select CAST(SERVERPROPERTY('productversion') AS VARCHAR)";
            try
            {
                Convert.ToString(
                    SqlHelper.ExecuteScalar(scriptx, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 9999)
                    );
            }
            catch (Exception)
            {
            }
            CLS_Template TemplateMgr = new CLS_Template();
            if (Headerschema != null && Headerschema.Columns.Count > 0 && TemplateId > 0)
            {
                try
                {

                    string FieldName = "Traslado";
                    string FielDefinition = "[" + FieldName + "] varchar(200)";

                    CLS_DOC_GRL01 defaultToFind = new CLS_DOC_GRL01();
                    defaultToFind.Nombre = FieldName;
                    defaultToFind.Cve_Doc = TemplateId;

                    var defaultToFindList = CLS_DOC_GRL01.SimpleHelp_FindBy(defaultToFind);
                    if (defaultToFindList == null || defaultToFindList.Length == 0)
                    {
                        defaultToFind = new CLS_DOC_GRL01();
                    }
                    else
                    {
                        defaultToFind = defaultToFindList[0];
                    }
                    defaultToFind.C_Dato = 0;
                    defaultToFind.Coord_X = 5;
                    defaultToFind.Coord_Y = 440;
                    defaultToFind.Cve_Doc = TemplateId;
                    defaultToFind.Dato_Gen = FieldName;
                    defaultToFind.Documentacion = "";
                    defaultToFind.F_Obs = '0';
                    defaultToFind.Idx_Tab = 160;
                    defaultToFind.Llave = "No";
                    defaultToFind.Longitud = 200;
                    defaultToFind.Nombre = FieldName;
                    defaultToFind.Nom_Col = FieldName;
                    defaultToFind.O_Dato = '1';
                    defaultToFind.Oculto = "No";
                    defaultToFind.Plantilla = TemplateId;
                    defaultToFind.Rel_Def = '1';
                    defaultToFind.Tipo_Sec = 'E';
                    defaultToFind.Width = 112;
                    if (defaultToFind.Id_Dato01 == 0)
                    {
                        if (!string.IsNullOrWhiteSpace(FielDefinition))
                        {
                            CLS_MAESTRA mll = new CLS_MAESTRA();
                            mll.ConnectionString = this.ConnectionString;
                            string headerTableName = mll.GetHeaderTableName(BookName6);

                            scriptx = string.Format("alter table {0} add {1}", headerTableName, FielDefinition);
                            SqlHelper.ExecuteNonQuery(scriptx, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 9999);
                        }
                        // Insert's return value is not used here, unlike in the Pago helper.
                        defaultToFind.Insert();
                    }


                    // Base is handled the opposite way: an existing text definition is removed
                    // rather than reused.
                    FieldName = "Base";
                    FielDefinition = "[" + FieldName + "] float";

                    defaultToFind = new CLS_DOC_GRL01();
                    defaultToFind.Nombre = FieldName;
                    defaultToFind.Cve_Doc = TemplateId;

                    defaultToFindList = CLS_DOC_GRL01.SimpleHelp_FindBy(defaultToFind);
                    if (defaultToFindList == null || defaultToFindList.Length == 0)
                    {
                        defaultToFind = new CLS_DOC_GRL01();
                    }
                    else
                    {
                        // Deletes an existing text definition of Base and drops its column if
                        // COL_LENGTH finds it. This must happen before the add below, because that
                        // add is skipped while any column named Base exists, whatever its type.
                        defaultToFindList[0].Delete();

                        string headerTableName = new CLS_MAESTRA() { ConnectionString = base.ConnectionString }.GetHeaderTableName(BookName6);
                        scriptx = "IF COL_LENGTH('" + headerTableName + "', '" + FieldName + "') IS NOT NULL " + "\n";
                        scriptx += "BEGIN " + "\n";
                        scriptx += "alter table " + headerTableName + " drop column " + FieldName + " " + "\n";
                        scriptx += "END " + "\n";
                        SqlHelper.ExecuteNonQuery(scriptx, base.ConnectionString, 9999);
                    }

                    // The numeric definition is searched in CLS_Doc_Num03 by Nombre and Cve_Doc.
                    // It is inserted only when Id_Num is 0, with no column script at this point.
                    CLS_Doc_Num03 defaultToFind2 = new CLS_Doc_Num03();
                    defaultToFind2.Nombre = FieldName;
                    defaultToFind2.Cve_Doc = TemplateId;

                    var defaultToFindList2 = CLS_Doc_Num03.SimpleHelp_FindBy(defaultToFind2);
                    if (defaultToFindList2 == null || defaultToFindList2.Length == 0)
                    {
                        defaultToFind2 = new CLS_Doc_Num03();
                    }
                    else
                    {
                        defaultToFind2 = defaultToFindList2[0];
                    }
                    defaultToFind2.C_Num = 0;
                    defaultToFind2.Coord_X = 5;
                    defaultToFind2.Coord_Y = 440;
                    defaultToFind2.Cve_Doc = TemplateId;
                    defaultToFind2.Dato_Num = FieldName;
                    defaultToFind2.Documentacion = "";
                    defaultToFind2.Idx_Tab = 160;
                    defaultToFind2.Llave = "No";
                    defaultToFind2.Nombre = FieldName;
                    defaultToFind2.Nom_Col = FieldName;
                    defaultToFind2.O_Num = '1';
                    defaultToFind2.Oculto = "No";
                    defaultToFind2.Plantilla = TemplateId;
                    defaultToFind2.Rel_Def = '1';
                    defaultToFind2.Tipo_Sec = 'E';
                    defaultToFind2.Width = 112;
                    if (defaultToFind2.Id_Num == 0)
                    {
                        defaultToFind2.Insert();
                    }

                    // COL_LENGTH returns NULL for a missing column, so the float column is added
                    // only once, and a repeated run changes nothing here. This script runs on the
                    // base connection, not the system one.
                    string tableName = new CLS_MAESTRA() { ConnectionString = base.ConnectionString }.GetHeaderTableName(BookName6);

                    scriptx = "IF COL_LENGTH('" + tableName + "', '" + FieldName + "') IS NULL " + "\n";
                    scriptx += "BEGIN " + "\n";
                    scriptx += "alter table " + tableName + " add " + FielDefinition + " " + "\n";
                    scriptx += "END " + "\n";
                    SqlHelper.ExecuteNonQuery(scriptx, base.ConnectionString, 9999);
                    return 1;
                }
                catch (Exception ex)
                {
                    throw new Exception("Error: Al intentar ejecutar el siguiente script: " + scriptx + " \n " + ex.Message);
                }
            }
            return 0;
        }

        /// <summary>
        /// Looks up the active template id of the DoctoRelacionado book, BookName3, and ensures its
        /// ObjetoImpDR field. A missing entry yields 0 and no change.
        /// </summary>
        public void CheckFieldsDoctoRelacionadoSAT()
        {
            try
            {
                int cve_docDoctoRelacionadoSAT = Convert.ToInt32(SqlHelper.ExecuteScalar(
                    string.Format(@"select CVE_DOC from dbCONF_BLOQ where (des_bloq='{0}')and(estatus='A');", BookName3),
                    PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                    ));

                CheckFieldsHeaderDoctoRelacionadoSAT(BookName3, Convert.ToInt32(cve_docDoctoRelacionadoSAT));
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// Chequea que el libro DoctoRelacionadoes contenga los campos del default de sistema
        /// </summary>
        private int CheckFieldsHeaderDoctoRelacionadoSAT(string BookName, int TemplateId)
        {
            // Follows the same pattern as the Pago helper for a single varchar(200) text field,
            // ObjetoImpDR. When the checks pass it returns 1, whether or not anything was
            // inserted.
            DataTable Headerschema = GetHeaderTableSchema(BookName);
            string scriptx = "select CAST(SERVERPROPERTY('productversion') AS VARCHAR)";
            try
            {
                Convert.ToString(
                    SqlHelper.ExecuteScalar(scriptx, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 9999)
                    );
            }
            catch (Exception)
            {
            }
            CLS_Template TemplateMgr = new CLS_Template();
            if (Headerschema != null && Headerschema.Columns.Count > 0 && TemplateId > 0)
            {
                try
                {

                    string FieldName = "ObjetoImpDR";
                    string FielDefinition = "[" + FieldName + "] varchar(200)";

                    CLS_DOC_GRL01 defaultToFind = new CLS_DOC_GRL01();
                    defaultToFind.Nombre = FieldName;
                    defaultToFind.Cve_Doc = TemplateId;

                    var defaultToFindList = CLS_DOC_GRL01.SimpleHelp_FindBy(defaultToFind);
                    if (defaultToFindList == null || defaultToFindList.Length == 0)
                    {
                        defaultToFind = new CLS_DOC_GRL01();
                    }
                    else
                    {
                        defaultToFind = defaultToFindList[0];
                    }
                    defaultToFind.C_Dato = 0;
                    defaultToFind.Coord_X = 5;
                    defaultToFind.Coord_Y = 440;
                    defaultToFind.Cve_Doc = TemplateId;
                    defaultToFind.Dato_Gen = FieldName;
                    defaultToFind.Documentacion = "";
                    defaultToFind.F_Obs = '0';
                    defaultToFind.Idx_Tab = 160;
                    defaultToFind.Llave = "No";
                    defaultToFind.Longitud = 200;
                    defaultToFind.Nombre = FieldName;
                    defaultToFind.Nom_Col = FieldName;
                    defaultToFind.O_Dato = '1';
                    defaultToFind.Oculto = "No";
                    defaultToFind.Plantilla = TemplateId;
                    defaultToFind.Rel_Def = '1';
                    defaultToFind.Tipo_Sec = 'E';
                    defaultToFind.Width = 112;
                    if (defaultToFind.Id_Dato01 == 0)
                    {
                        if (!string.IsNullOrWhiteSpace(FielDefinition))
                        {
                            CLS_MAESTRA mll = new CLS_MAESTRA();
                            mll.ConnectionString = this.ConnectionString;
                            string headerTableName = mll.GetHeaderTableName(BookName3);

                            scriptx = string.Format("alter table {0} add {1}", headerTableName, FielDefinition);
                            SqlHelper.ExecuteNonQuery(scriptx, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 9999);
                        }
                        defaultToFind.Insert();
                    }

                    return 1;
                }
                catch (Exception ex)
                {
                    throw new Exception("Error: Al intentar ejecutar el siguiente script: " + scriptx + " \n " + ex.Message);
                }
            }
            return 0;
        }

        /// <summary>
        /// Verifica que los campos que son necesarios para la cceacion de los registros en ComplementosPagosDefaultes exista, sino insertalos utilizando el motor
        /// de creacion de campos de Facman.
        /// </summary>
        public void CheckFieldsPagosRetencionSAT()
        {
            try
            {
                // Reads the active template id of the Retencion book, BookName5. A missing entry
                // converts to 0 and leaves the book untouched.
                int cve_docComplementosPagosSAT = Convert.ToInt32(SqlHelper.ExecuteScalar(
                    string.Format(@"select CVE_DOC from dbCONF_BLOQ where (des_bloq='{0}')and(estatus='A');", BookName5),
                    PROCNASA.GLOBAL.CONFIG.SystemConnectionString

                    ));

                CheckFieldsHeaderPagosRetencionSAT(BookName5, Convert.ToInt32(cve_docComplementosPagosSAT));

            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// Chequea que el libro ComplementosPagosDefaultes contenga los campos del default de sistema
        /// </summary>
        private int CheckFieldsHeaderPagosRetencionSAT(string BookName, int TemplateId)
        {
            // Ensures four fields on the Retencion book: the text fields Retencion, TipoFactor and
            // TasaOCuota as varchar(200), and a numeric field Base as float. Each definition is
            // searched by Nombre and Cve_Doc. When its id is 0, its column is added on the system
            // connection first and then the definition is inserted. The method returns 1 when the
            // checks pass and 0 otherwise.
            DataTable Headerschema = GetHeaderTableSchema(BookName);
            string scriptx = "select CAST(SERVERPROPERTY('productversion') AS VARCHAR)";
            try
            {
                Convert.ToString(
                    SqlHelper.ExecuteScalar(scriptx, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 9999)
                    );
            }
            catch (Exception)
            {
            }
            CLS_Template TemplateMgr = new CLS_Template();
            if (Headerschema != null && Headerschema.Columns.Count > 0 && TemplateId > 0)
            {
                try
                {

                    string FieldName = "Retencion";
                    string FielDefinition = "[" + FieldName + "] varchar(200)";

                    CLS_DOC_GRL01 defaultToFind = new CLS_DOC_GRL01();
                    defaultToFind.Nombre = FieldName;
                    defaultToFind.Cve_Doc = TemplateId;

                    var defaultToFindList = CLS_DOC_GRL01.SimpleHelp_FindBy(defaultToFind);
                    if (defaultToFindList == null || defaultToFindList.Length == 0)
                    {
                        defaultToFind = new CLS_DOC_GRL01();
                    }
                    else
                    {
                        defaultToFind = defaultToFindList[0];
                    }
                    defaultToFind.C_Dato = 0;
                    defaultToFind.Coord_X = 5;
                    defaultToFind.Coord_Y = 440;
                    defaultToFind.Cve_Doc = TemplateId;
                    defaultToFind.Dato_Gen = FieldName;
                    defaultToFind.Documentacion = "";
                    defaultToFind.F_Obs = '0';
                    defaultToFind.Idx_Tab = 160;
                    defaultToFind.Llave = "No";
                    defaultToFind.Longitud = 200;
                    defaultToFind.Nombre = FieldName;
                    defaultToFind.Nom_Col = FieldName;
                    defaultToFind.O_Dato = '1';
                    defaultToFind.Oculto = "No";
                    defaultToFind.Plantilla = TemplateId;
                    defaultToFind.Rel_Def = '1';
                    defaultToFind.Tipo_Sec = 'E';
                    defaultToFind.Width = 112;
                    if (defaultToFind.Id_Dato01 == 0)
                    {
                        if (!string.IsNullOrWhiteSpace(FielDefinition))
                        {
                            CLS_MAESTRA mll = new CLS_MAESTRA();
                            mll.ConnectionString = this.ConnectionString;
                            string headerTableName = mll.GetHeaderTableName(BookName5);

                            scriptx = string.Format("alter table {0} add {1}", headerTableName, FielDefinition);
                            SqlHelper.ExecuteNonQuery(scriptx, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 9999);
                        }
                        defaultToFind.Insert();
                    }

                    // Here TipoFactor and TasaOCuota are created as text.
                    // AlterTipoFactorANDTasaOCuota handles existing float columns of those names
                    // by converting them to NVARCHAR(50).
                    FieldName = "TipoFactor";
                    FielDefinition = "[" + FieldName + "] varchar(200)";

                    defaultToFind = new CLS_DOC_GRL01();
                    defaultToFind.Nombre = FieldName;
                    defaultToFind.Cve_Doc = TemplateId;

                    defaultToFindList = CLS_DOC_GRL01.SimpleHelp_FindBy(defaultToFind);
                    if (defaultToFindList == null || defaultToFindList.Length == 0)
                    {
                        defaultToFind = new CLS_DOC_GRL01();
                    }
                    else
                    {
                        defaultToFind = defaultToFindList[0];
                    }
                    defaultToFind.C_Dato = 0;
                    defaultToFind.Coord_X = 5;
                    defaultToFind.Coord_Y = 440;
                    defaultToFind.Cve_Doc = TemplateId;
                    defaultToFind.Dato_Gen = FieldName;
                    defaultToFind.Documentacion = "";
                    defaultToFind.F_Obs = '0';
                    defaultToFind.Idx_Tab = 160;
                    defaultToFind.Llave = "No";
                    defaultToFind.Longitud = 200;
                    defaultToFind.Nombre = FieldName;
                    defaultToFind.Nom_Col = FieldName;
                    defaultToFind.O_Dato = '1';
                    defaultToFind.Oculto = "No";
                    defaultToFind.Plantilla = TemplateId;
                    defaultToFind.Rel_Def = '1';
                    defaultToFind.Tipo_Sec = 'E';
                    defaultToFind.Width = 112;
                    if (defaultToFind.Id_Dato01 == 0)
                    {
                        if (!string.IsNullOrWhiteSpace(FielDefinition))
                        {
                            CLS_MAESTRA mll = new CLS_MAESTRA();
                            mll.ConnectionString = this.ConnectionString;
                            string headerTableName = mll.GetHeaderTableName(BookName5);

                            scriptx = string.Format("alter table {0} add {1}", headerTableName, FielDefinition);
                            SqlHelper.ExecuteNonQuery(scriptx, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 9999);
                        }
                        defaultToFind.Insert();
                    }


                    FieldName = "TasaOCuota";
                    FielDefinition = "[" + FieldName + "] varchar(200)";

                    defaultToFind = new CLS_DOC_GRL01();
                    defaultToFind.Nombre = FieldName;
                    defaultToFind.Cve_Doc = TemplateId;

                    defaultToFindList = CLS_DOC_GRL01.SimpleHelp_FindBy(defaultToFind);
                    if (defaultToFindList == null || defaultToFindList.Length == 0)
                    {
                        defaultToFind = new CLS_DOC_GRL01();
                    }
                    else
                    {
                        defaultToFind = defaultToFindList[0];
                    }
                    defaultToFind.C_Dato = 0;
                    defaultToFind.Coord_X = 5;
                    defaultToFind.Coord_Y = 440;
                    defaultToFind.Cve_Doc = TemplateId;
                    defaultToFind.Dato_Gen = FieldName;
                    defaultToFind.Documentacion = "";
                    defaultToFind.F_Obs = '0';
                    defaultToFind.Idx_Tab = 160;
                    defaultToFind.Llave = "No";
                    defaultToFind.Longitud = 200;
                    defaultToFind.Nombre = FieldName;
                    defaultToFind.Nom_Col = FieldName;
                    defaultToFind.O_Dato = '1';
                    defaultToFind.Oculto = "No";
                    defaultToFind.Plantilla = TemplateId;
                    defaultToFind.Rel_Def = '1';
                    defaultToFind.Tipo_Sec = 'E';
                    defaultToFind.Width = 112;
                    if (defaultToFind.Id_Dato01 == 0)
                    {
                        if (!string.IsNullOrWhiteSpace(FielDefinition))
                        {
                            CLS_MAESTRA mll = new CLS_MAESTRA();
                            mll.ConnectionString = this.ConnectionString;
                            string headerTableName = mll.GetHeaderTableName(BookName5);

                            scriptx = string.Format("alter table {0} add {1}", headerTableName, FielDefinition);
                            SqlHelper.ExecuteNonQuery(scriptx, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 9999);
                        }
                        defaultToFind.Insert();
                    }

                    // Base is a numeric definition in CLS_Doc_Num03, checked by Id_Num. No text
                    // definition is removed, and the ALTER has no COL_LENGTH guard. If a Base
                    // column already exists, the ALTER errors, and that error is rethrown with the
                    // script text.
                    FieldName = "Base";
                    FielDefinition = "[" + FieldName + "] float";

                    var defaultToFind2 = new CLS_Doc_Num03();
                    defaultToFind2.Nombre = FieldName;
                    defaultToFind2.Cve_Doc = TemplateId;

                    var defaultToFindList2 = CLS_Doc_Num03.SimpleHelp_FindBy(defaultToFind2);
                    if (defaultToFindList2 == null || defaultToFindList2.Length == 0)
                    {
                        defaultToFind2 = new CLS_Doc_Num03();
                    }
                    else
                    {
                        defaultToFind2 = defaultToFindList2[0];
                    }
                    defaultToFind2.Coord_X = 5;
                    defaultToFind2.Coord_Y = 440;
                    defaultToFind2.Cve_Doc = TemplateId;
                    defaultToFind2.Dato_Num = FieldName;
                    defaultToFind2.Documentacion = "";
                    defaultToFind2.Idx_Tab = 160;
                    defaultToFind2.Llave = "No";
                    defaultToFind2.Nombre = FieldName;
                    defaultToFind2.Nom_Col = FieldName;
                    defaultToFind2.O_Num = '1';
                    defaultToFind2.Oculto = "No";
                    defaultToFind2.Plantilla = TemplateId;
                    defaultToFind2.Rel_Def = '1';
                    defaultToFind2.Tipo_Sec = 'E';
                    defaultToFind2.Width = 112;
                    if (defaultToFind2.Id_Num == 0)
                    {
                        if (!string.IsNullOrWhiteSpace(FielDefinition))
                        {
                            CLS_MAESTRA mll = new CLS_MAESTRA();
                            mll.ConnectionString = this.ConnectionString;
                            string headerTableName = mll.GetHeaderTableName(BookName5);

                            scriptx = string.Format("alter table {0} add {1}", headerTableName, FielDefinition);
                            SqlHelper.ExecuteNonQuery(scriptx, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 9999);
                        }

                        defaultToFind2.Insert();
                    }

                    // Returns 1 once all four fields have been checked, regardless of how many
                    // were inserted.
                    return 1;
                }
                catch (Exception ex)
                {
                    throw new Exception("Error: Al intentar ejecutar el siguiente script: " + scriptx + " \n " + ex.Message);
                }
            }
            return 0;
        }

        /// <summary>
        /// This method get the shcema information for a given header table name
        /// </summary>
        public DataTable GetHeaderTableSchema(string BookName)
        {
            // Returns null for a null or blank book name, or when the table does not resolve.
            // Otherwise it runs SELECT * with the always-false condition 1>2, which gives a
            // DataTable with the table's columns and no rows. The Check helpers use only its
            // column count. The CLS_MAESTRA here gets no ConnectionString, and the query runs on
            // the system connection.
            DataTable dt = null;
            try
            {
                if ((BookName != null) && (BookName.Trim() != ""))
                {
                    string TableName = new CLS_MAESTRA().GetHeaderTableName(BookName);
                    if ((TableName != null) && (TableName.Trim() != ""))
                    {
                        dt = SqlHelper.ExecuteDatatable(string.Format("select * from {0} where (1>2)", TableName), PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
                    }
                }
                return dt;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
    }
}
