/*
 * Loads stored SAT invoice XML, pulls the payment complements out of it and saves them. It also
 * keeps the schema of the payment child tables in step with their field templates.
 * actualizarComplementosPago walks a DataTable of UUIDs and reads each XML from gMaestraSAT. It
 * parses the XML as version 3.3 or older, extracts payments through getPagos33 and hands them to
 * gMaestraSAT_DAL.Save2CP; a document with several payments is split into several saves under
 * suffixed UUIDs. Progress and outcome go through the CallBack field, which must be assigned
 * before that method runs because every path fires events on it. The GetXMLSinPagos overloads
 * select candidate invoices, and the Alter and CheckFields methods add or retype columns and their
 * matching template entries for each child book.
 */
#region 

using System;
using System.Collections.Generic;
using System.Data; 
using System.Xml;
using System.Linq;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using cfdv3_3 = LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3;
using cfdv3_2 = LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2;
#endregion

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.Pagos
{
    /// <summary>
    /// Supplies the SAT variants of the six payment-complement book names and field-name sets to
    /// the base DAL, so the base logic addresses the SAT tables. The ConnectionString used
    /// throughout is the one this class inherits from CLS_ComplementosPagosDAL.
    /// </summary>
    public class CLS_ComplementosPagosSATDAL : CLS_ComplementosPagosDAL
    {
        #region Atributos
        /// <summary>
        /// Each field-name set below backs one FieldName override, one per book level: header,
        /// Pago, DoctoRelacionado, Impuestos, Retencion and Traslado in that order. Each is created
        /// once per DAL instance, and every get returns that same object.
        /// </summary>
        private CLS_ComplementosPagosSATFieldsName fieldNames = new CLS_ComplementosPagosSATFieldsName();
        private CLS_PagoSATFieldsName fieldNames2 = new CLS_PagoSATFieldsName();
        private CLS_DoctoRelacionadoSATFieldsName fieldNames3 = new CLS_DoctoRelacionadoSATFieldsName();
        private CLS_ImpuestosSATFieldsName fieldNames4 = new CLS_ImpuestosSATFieldsName();
        private CLS_RetencionSATFieldsName fieldNames5 = new CLS_RetencionSATFieldsName();
        private CLS_TrasladoSATFieldsName fieldNames6 = new CLS_TrasladoSATFieldsName();
        /// <summary>
        /// Receives the SHOWLOADING, FINISHED, CANCELLED, ERROR and HIDELOADING events from
        /// actualizarComplementosPago. It is used without a null check, so callers must set it
        /// first. Its CancellationPending flag is read only after an exception escapes the outer
        /// try.
        /// </summary>
        public CLS_BackgroundCallBack CallBack;
        #endregion

        #region Propiedades
        /// <summary>
        /// Book names are the keys passed to GetHeaderTableName and to the dbCONF_BLOQ template
        /// lookups. BookName2 to BookName6 map to the Pago, DoctoRelacionado, Impuestos, Retencion
        /// and Traslado child books in that order, and FieldName2 to FieldName6 follow the same
        /// order.
        /// </summary>
        public override string BookName
        {
            get { return "ComplementosPagosSAT"; }
        }
        public override string BookName2
        {
            get { return "ComplementosPagosPagoSAT"; }
        }
        public override string BookName3
        {
            get { return "ComplementosPagosDoctoRelacionadoSAT"; }
        }
        public override string BookName4
        {
            get { return "ComplementosPagosImpuestosSAT"; }
        }
        public override string BookName5
        {
            get { return "ComplementosPagosRetencionSAT"; }
        }
        public override string BookName6
        {
            get { return "ComplementosPagosTrasladoSAT"; }
        }
        /// <summary>
        /// Each override returns the SAT-specific field-name object held in the matching field,
        /// typed as the base FieldNames class that the inherited code expects.
        /// </summary>
        public override CLS_ComplementosPagosInfo.FieldNames FieldName
        {
            get { return fieldNames; }
        }
        public override CLS_Pago.FieldNames FieldName2
        {
            get { return fieldNames2; }
        }
        public override CLS_DoctoRelacionado.FieldNames FieldName3
        {
            get { return fieldNames3; }
        }
        public override CLS_Impuestos.FieldNames FieldName4
        {
            get { return fieldNames4; }
        }
        public override CLS_Retencion.FieldNames FieldName5
        {
            get { return fieldNames5; }
        }
        public override CLS_Traslado.FieldNames FieldName6
        {
            get { return fieldNames6; }
        }
        #endregion

        #region Metodos

        #region Sincronizacion complementos de pagos reporta
        /// <summary>
        /// Re-reads the stored XML for each UUID in dt and saves its payment complements. Rows are
        /// handled on their own: a failure on one row adds that row's UUID to a local list and the
        /// loop moves on. Only failures outside the loop, such as loading company or configuration
        /// data, reach the outer catch and raise ERROR or CANCELLED. A null table, an empty table
        /// or one without a uuid column skips the loop and goes straight to FINISHED.
        /// </summary>
        public void actualizarComplementosPago(DataTable dt)
        {
            // Used later to resolve the five child book names to their physical header table names
            // for each row.
            CLS_MAESTRA _MAESTRA = new CLS_MAESTRA();
            CLS_BitacoraInfo bitacora = new CLS_BitacoraInfo();
            CLS_GeneralConfig_BAL GeneralConfigBAL = new CLS_GeneralConfig_BAL();
            CLS_GeneralConfig_Info GeneralConfigInfo = new CLS_GeneralConfig_Info();
            CLS_gMaestraInfo gMtInfo = new CLS_gMaestraInfo();
            CLS_gMaestraSAT_BAL gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
            CLS_gMaestraSAT_DAL gMaestraSAT_DAL = new CLS_gMaestraSAT_DAL();
            CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();

            try
            {
                // SHOWLOADING is fired before any data is loaded, and it pairs with the
                // HIDELOADING fired in the finally block.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWLOADING"
                });

                // Company info, general configuration, default groupings and the company list are
                // loaded once per call. Every row then shares them through the CLS_IoXML_BAL
                // instance built next.
                CLS_CompaniaInfo _companiainfo = CompaniaBAL.GetCompaniaInfo();
                GeneralConfigInfo = GeneralConfigBAL.GetGeneralConfigInfo();

                List<CLS_AgrupacionesInfo> AgrupacionesList = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();
                List<CLS_CompConInfo> CompanyList = new CLS_ComConBAL().GetEntityObjects();

                // This helper carries that shared context into IsValid, into GetXMLInfo and
                // GetXMLInfo3_3, and into the CreategComprobanteObject overloads used for each
                // row.
                CLS_IoXML_BAL CLS_IoXML_BAL = new CLS_IoXML_BAL()
                {
                    FacturakInfo = _companiainfo,
                    GralConfig = GeneralConfigInfo,
                    AgrupacionesList = AgrupacionesList,
                    CompanyList = CompanyList
                };

                // list gathers the identifiers of rows that fail. val holds the identifier being
                // processed, and that value is what gets recorded on failure. Once parsing
                // succeeds, val is switched to the uuid read from the XML.
                List<string> list = new List<string>();
                string val = string.Empty;

                // All three checks guard the row loop. Without the column check, reading the uuid
                // cell would throw on every row.
                if (dt != null && dt.Rows.Count > 0 && dt.Columns.Contains("uuid"))
                {
                    for (int i = 0; i < dt.Rows.Count; i++)
                    {

                        // pagosList and bitacora are reset for each row, so payments or log notes
                        // from the previous document cannot reach the next save.
                        List<CLS_PagoSATInfo> pagosList = new List<CLS_PagoSATInfo>();
                        bitacora = new CLS_BitacoraInfo();

                        try
                        {
                            // The cell is trimmed and its quotes are doubled by EscapeSqlValue
                            // before it is embedded in the literal. The lookup only considers
                            // gMaestraSAT rows with num_doc > 0, and it returns the XmlSAT column
                            // of the match.
                            val = dt.Rows[i]["uuid"].ToString().Trim();
                            object OBJxml = SqlHelper.ExecuteScalar(string.Format("SELECT {0} FROM {1} WHERE {2} = '{3}' AND num_doc > 0"
                                , "XmlSAT", "gMaestraSAT", "UUIDSAT", EscapeSqlValue(val)), ConnectionString);
                            string strFileText = OBJxml.ToString().Trim();
                            // An empty XmlSAT value, or one that IsValid rejects in Texto mode,
                            // skips the row without adding it to the failure list.
                            if (!string.IsNullOrEmpty(strFileText) && CLS_IoXML_BAL.IsValid(strFileText, "Texto"))
                            {
                                // gMtInfo is rebuilt for this row with only its XML set. The
                                // generic CreategComprobanteObject call gives a first gCPInfo,
                                // which is then passed to the version-specific builder below and
                                // replaced by its result.
                                gMtInfo = new CLS_gMaestraInfo();
                                gMtInfo.XML = strFileText;
                                CLS_gComprobanteInfo gCPInfo = null;
                                gCPInfo = CLS_IoXML_BAL.CreategComprobanteObject((CLS_gComprobanteInfo)null, gMtInfo, 0);

                                cfdv3_3.Comprobante myComprobante33 = new cfdv3_3.Comprobante();
                                cfdv3_2.Comprobante myComprobante32 = new cfdv3_2.Comprobante();
                                // The version string picks the parser. Exactly "3.3" takes the 3.3
                                // path; any other value falls to the 3.2 parser. Only the 3.3 path
                                // fills pagosList, so documents on the other path always reach
                                // Save2CP with an empty payment list.
                                if (gMaestraSAT_BAL.GetVersionComprobante(gMtInfo.XML) == "3.3")
                                {
                                    myComprobante33 = cfdv3_3.Comprobante.Deserialize(strFileText);
                                    // GetXMLInfo3_3 writes its notes into bitacora. The 3.3 path
                                    // also applies local retentions to the deserialised
                                    // comprobante before the comprobante object is built from it.
                                    gMtInfo = CLS_IoXML_BAL.GetXMLInfo3_3(gMtInfo, myComprobante33, bitacora);
                                    CLS_IoXML_BAL.SetRetencionesLocales33(myComprobante33);
                                    gCPInfo = CLS_IoXML_BAL.CreategComprobanteObject3_3(gCPInfo, myComprobante33, strFileText, "Texto");
                                    // From here on, failure records and the LIKE count below use
                                    // the uuid parsed from the XML rather than the one read from
                                    // dt.
                                    val = gMtInfo.uuid;
                                    if (myComprobante33 != null)
                                    {
                                        pagosList = getPagos33(myComprobante33);
                                    }
                                }
                                else
                                {
                                    // The older-version path deserialises with the 3.2 model. It
                                    // applies the ISH tax handling to gMtInfo by reference, where
                                    // the 3.3 path applies local retentions instead.
                                    myComprobante32 = cfdv3_2.Comprobante.Deserialize(strFileText);
                                    gMtInfo = CLS_IoXML_BAL.GetXMLInfo(gMtInfo, myComprobante32, bitacora);
                                    CLS_IoXML_BAL.SetImpuestoISH(ref gMtInfo, myComprobante32);
                                    gCPInfo = CLS_IoXML_BAL.CreategComprobanteObject(gCPInfo, myComprobante32, strFileText, "Texto");
                                    val = gMtInfo.uuid;
                                }

                                // The five child book names are resolved again on every row and
                                // passed by position to Save2CP, so their order must match that
                                // method's parameter order.
                                string gComplementosPagosPagoSAT = _MAESTRA.GetHeaderTableName(BookName2);
                                string gComplementosPagosDoctoRelacionadoSAT = _MAESTRA.GetHeaderTableName(BookName3);
                                string gComplementosPagosImpuestosSAT = _MAESTRA.GetHeaderTableName(BookName4);
                                string gComplementosPagosRetencionSAT = _MAESTRA.GetHeaderTableName(BookName5);
                                string gComplementosPagosTrasladoSAT = _MAESTRA.GetHeaderTableName(BookName6);

                                // nIDCompl is passed by ref and shared by all Save2CP calls for
                                // this document, so a value set by one call is what the next split
                                // payment receives.
                                int nIDCompl = 0;

                                // A document with no extracted payments is still saved once
                                // through Save2CP, with the empty list.
                                if (pagosList.Count == 0)
                                {
                                    string ErrorMsg = gMaestraSAT_DAL.Save2CP(
                                    gMtInfo, gCPInfo,
                                    gComplementosPagosPagoSAT, gComplementosPagosDoctoRelacionadoSAT,
                                    gComplementosPagosImpuestosSAT, gComplementosPagosRetencionSAT,
                                    gComplementosPagosTrasladoSAT, ref nIDCompl, pagosList);
                                    // Save2CP reports failure by returning a message rather than
                                    // throwing. Raising that message as an exception routes it to
                                    // the per-row catch, which records the identifier.
                                    if (!string.IsNullOrEmpty(ErrorMsg))
                                    {
                                        throw new Exception(ErrorMsg);
                                    }
                                }
                                else
                                {
                                    // CountStr is the number of gMaestraSAT rows whose UUIDSAT
                                    // starts with this UUID, minus one, and it offsets the
                                    // suffixes of split payments. Example: only the original row
                                    // exists, so CountStr is 0, and three payments save as UUID,
                                    // UUID-1 and UUID-2. If UUID-1 and UUID-2 already exist,
                                    // CountStr is 2 and payments 1 and 2 become UUID-3 and UUID-4.
                                    string CountStr = SqlHelper.ExecuteScalar(String.Format("SELECT COUNT(*) - 1 FROM {0} WHERE {1} LIKE '{2}%' AND num_doc > 0", "gMaestraSAT", "UUIDSAT", EscapeSqlValue(val)), ConnectionString).ToString();
                                    // UUID keeps the base value, because gMtInfo.uuid is
                                    // overwritten inside the loop whenever j > 0.
                                    string UUID = gMtInfo.uuid;

                                    // Each payment is saved by its own Save2CP call with a
                                    // one-element list, and every call reuses the same gMtInfo and
                                    // gCPInfo objects.
                                    for (int j = 0; j < pagosList.Count; j++)
                                    {
                                        List<CLS_PagoSATInfo> temppagosList = new List<CLS_PagoSATInfo>();
                                        temppagosList.Add(pagosList[j]);

                                        // The first payment keeps the document's own UUID. Each
                                        // later payment gets a dash suffix in both gMtInfo and
                                        // gCPInfo, so each saved record carries a distinct UUID.
                                        if (j > 0)
                                        {
                                            gMtInfo.uuid = string.Format("{0}-{1}", UUID, (j + Convert.ToInt32(CountStr)).ToString());
                                            gCPInfo.UUID = string.Format("{0}-{1}", UUID, (j + Convert.ToInt32(CountStr)).ToString());
                                        }

                                        string ErrorMsg = gMaestraSAT_DAL.Save2CP(
                                        gMtInfo, gCPInfo,
                                        gComplementosPagosPagoSAT, gComplementosPagosDoctoRelacionadoSAT,
                                        gComplementosPagosImpuestosSAT, gComplementosPagosRetencionSAT,
                                        gComplementosPagosTrasladoSAT, ref nIDCompl, temppagosList);
                                        // A failure on payment j turns into an exception that ends
                                        // this document's loop, so the payments after it are not
                                        // attempted.
                                        if (!string.IsNullOrEmpty(ErrorMsg))
                                        {
                                            throw new Exception(ErrorMsg);
                                        }
                                    }
                                }

                            }
                        }
                        catch (Exception)
                        {
                            // Any per-row exception is swallowed here after val is recorded, so
                            // one bad document does not stop the batch. This covers a lookup that
                            // returns nothing usable, a parse error or a Save2CP message.
                            list.Add(val);
                        }
                    } // for inner
                }// if dt have information

                // FINISHED is fired even when some rows failed. The failed identifiers stay only
                // in the local list.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "FINISHED"
                });

            }
            catch (Exception e)
            {
                // The cancellation flag is checked only after an exception. CANCELLED is reported
                // if the flag is set at that moment; otherwise the exception text is sent as ERROR
                // with a ProcessData prefix.
                if (CallBack.CancellationPending)
                {
                    // The application has signaled that it wants to cancel.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "CANCELLED"
                    });
                }
                else
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "ERROR",
                        MssgDet = String.Format("ProcessData: {0}", e.Message)
                    });
                }
            }
            finally
            {
                // HIDELOADING is sent on success, error and cancellation alike, closing the
                // loading state opened at the start.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "HIDELOADING"
                });
            }
        }

        /// <summary>
        /// Builds payment objects from the complement elements of a 3.3 comprobante, skipping any
        /// element with the tfd prefix. It finds Pago elements by the element's own prefix and
        /// reads their attributes into CLS_PagoSATInfo. It then fills Documentos from direct
        /// DoctoRelacionado children and Impuestos, with nested Retenciones and Traslados, from
        /// direct Impuestos children. Attributes with names it does not recognise are ignored. Any
        /// failure is thrown again as a new Exception carrying only the message.
        /// </summary>
        private List<CLS_PagoSATInfo> getPagos33(cfdv3_3.Comprobante comprobante)
        {
            List<CLS_PagoSATInfo> Pagos = new List<CLS_PagoSATInfo>();
            // DoctoRelacionado and Impuestos are rebuilt for each payment and filled alongside
            // that payment's own lists, but only Pagos is returned.
            List<CLS_DoctoRelacionadoSATInfo> DoctoRelacionado = new List<CLS_DoctoRelacionadoSATInfo>();
            List<CLS_ImpuestosSATInfo> Impuestos = new List<CLS_ImpuestosSATInfo>();
            try
            {
                // A null comprobante throws here, and the catch at the end re-wraps it with the
                // same message.
                if (comprobante == null)
                {
                    throw new Exception("No se recibió el objeto comprobante.");
                }
                // Complemento is used without a null check, so a comprobante without it throws and
                // is re-wrapped by the catch. An Any list that is null or empty yields an empty
                // result.
                if (comprobante.Complemento.Any != null && comprobante.Complemento.Any.Count > 0)
                {
                    // Only the tfd prefix is excluded. Every other complement element is searched
                    // for Pago elements, and elements that contain none add nothing.
                    string[] nsComplPago = new string[] { "tfd" };
                    string nsPrefix = "";
                    foreach (XmlElement any in comprobante.Complemento.Any)
                    {
                        // The element's own prefix becomes the search prefix: pago10 turns into
                        // "pago10:", and an element with no prefix searches for bare names.
                        nsPrefix = any.Prefix;
                        if (!nsComplPago.Contains(nsPrefix))
                        {
                            if (nsPrefix != "")
                            {
                                nsPrefix += ":";
                            }
                            else
                            {
                                nsPrefix = "";
                            }
                            // Payments from every matching complement element are collected in
                            // the same list.
                            CLS_PagoSATInfo pag;

                            XmlNodeList nodePagos = null;

                            // GetElementsByTagName matches the exact qualified name among all
                            // descendants. Pago elements are therefore found at any depth below
                            // this element, but only under exactly this prefix.
                            nodePagos = any.GetElementsByTagName(nsPrefix + "Pago");
                            // Fallback for an element that is itself named pago10:Pago or
                            // Pago10:Pago, whose own descendant search finds nothing. The search
                            // retries with the pagos10 or Pagos10 prefix, matching the element's
                            // case.
                            if (nodePagos.Count == 0)
                            {
                                if (any.Name == "pago10:Pago" || any.Name == "Pago10:Pago")
                                {
                                    if (any.Name == "pago10:Pago")
                                    {
                                        // nsPrefix is switched as well, so the DoctoRelacionado,
                                        // Impuestos, Retencion and Traslado lookups below use the
                                        // retried prefix.
                                        nsPrefix = "pagos10:";
                                        nodePagos = any.GetElementsByTagName("pagos10:Pago");
                                    }
                                    else
                                    {
                                        nsPrefix = "Pagos10:";
                                        nodePagos = any.GetElementsByTagName("Pagos10:Pago");
                                    }
                                }
                            }

                            // Each Pago node found produces one CLS_PagoSATInfo, added to Pagos
                            // after its documents and taxes are attached.
                            foreach (XmlNode xnPagos in nodePagos)
                            {
                                pag = new CLS_PagoSATInfo();
                                // Attribute names are lower-cased before matching, so FechaPago
                                // and fechapago are read alike. Values are stored as raw strings,
                                // with no parsing or range checks.
                                foreach (XmlAttribute xaPag in xnPagos.Attributes)
                                {
                                    string xaName = xaPag.Name.ToLower();
                                    switch (xaName)
                                    {
                                        case "fechapago": pag.FechaPago = xaPag.Value; break;
                                        case "formadepagop": pag.FormaDePagoP = xaPag.Value; break;
                                        case "monedap": pag.MonedaP = xaPag.Value; break;
                                        case "tipocambiop": pag.TipoCambioP = xaPag.Value; break;
                                        case "monto": pag.Monto = xaPag.Value; break;
                                        case "numoperacion": pag.NumOperacion = xaPag.Value; break;
                                        case "rfcemisorctaord": pag.RfcEmisorCtaOrd = xaPag.Value; break;
                                        case "nombancoordext": pag.NomBancoOrdExt = xaPag.Value; break;
                                        case "ctaordenante": pag.CtaOrdenante = xaPag.Value; break;
                                        case "rfcemisorctaben": pag.RfcEmisorCtaBen = xaPag.Value; break;
                                        case "ctabeneficiario": pag.CtaBeneficiario = xaPag.Value; break;
                                        case "tipocadpago": pag.TipoCadPago = xaPag.Value; break;
                                        case "certpago": pag.CertPago = xaPag.Value; break;
                                        case "cadpago": pag.CadPago = xaPag.Value; break;
                                        case "sellopago": pag.SelloPago = xaPag.Value; break;
                                    }
                                }

                                // Related documents are taken only from direct children whose name
                                // is exactly the prefix plus DoctoRelacionado. This name test is
                                // case-sensitive, unlike the attribute matching.
                                pag.Documentos = new List<CLS_DoctoRelacionado>();
                                DoctoRelacionado = new List<CLS_DoctoRelacionadoSATInfo>();
                                CLS_DoctoRelacionadoSATInfo doc;
                                foreach (XmlNode xnDR in xnPagos.ChildNodes)
                                {
                                    if (xnDR.Name == nsPrefix + "DoctoRelacionado")
                                    {
                                        doc = new CLS_DoctoRelacionadoSATInfo();
                                        // A DoctoRelacionado attribute is read by its lower-cased
                                        // name. A document whose attributes all go unrecognised is
                                        // still added, with its fields left at their defaults.
                                        foreach (XmlAttribute xaDR in xnDR.Attributes)
                                        {
                                            string xaName = xaDR.Name.ToLower();
                                            switch (xaName)
                                            {
                                                case "iddocumento": doc.IdDocumento = xaDR.Value; break;
                                                case "serie": doc.Serie = xaDR.Value; break;
                                                case "folio": doc.Folio = xaDR.Value; break;
                                                case "monedadr": doc.MonedaDR = xaDR.Value; break;
                                                case "tipocambiodr": doc.TipoCambioDR = xaDR.Value; break;
                                                case "metododepagodr": doc.MetodoDePagoDR = xaDR.Value; break;
                                                case "numparcialidad": doc.NumParcialidad = xaDR.Value; break;
                                                case "impsaldoant": doc.ImpSaldoAnt = xaDR.Value; break;
                                                case "imppagado": doc.ImpPagado = xaDR.Value; break;
                                                case "impsaldoinsoluto": doc.ImpSaldoInsoluto = xaDR.Value; break;
                                            }
                                        }

                                        // Each document object is added both to the payment's own
                                        // list and to the local DoctoRelacionado list, so both
                                        // lists hold the same instances.
                                        pag.Documentos.Add(doc);
                                        DoctoRelacionado.Add(doc);
                                    }

                                }

                                // A second pass over the same ChildNodes picks out Impuestos
                                // elements by exact prefixed name. Each match produces one
                                // CLS_ImpuestosSATInfo.
                                pag.Impuestos = new List<CLS_Impuestos>();
                                Impuestos = new List<CLS_ImpuestosSATInfo>();
                                CLS_ImpuestosSATInfo imps;
                                foreach (XmlNode xnImpuesto in xnPagos.ChildNodes)
                                {
                                    if (xnImpuesto.Name == nsPrefix + "Impuestos")
                                    {
                                        imps = new CLS_ImpuestosSATInfo();
                                        foreach (XmlAttribute xnaImpuesto in xnImpuesto.Attributes)
                                        {
                                            string xaName = xnaImpuesto.Name.ToLower();
                                            switch (xaName)
                                            {
                                                case "totalimpuestosretenidos": imps.TotalImpuestosRetenidos = xnaImpuesto.Value; break;
                                                case "totalimpuestostrasladados": imps.TotalImpuestosTrasladados = xnaImpuesto.Value; break;
                                            }
                                        }
                                        // The Retenciones and Traslados lists are created only
                                        // when the Impuestos node has children. For a childless
                                        // Impuestos node they keep the object's default.
                                        if (xnImpuesto.HasChildNodes)
                                        {
                                            imps.Retenciones = new List<CLS_Retencion>();
                                            // Retencion elements are found at any depth beneath
                                            // Impuestos, including inside any wrapper element, and
                                            // only with the current prefix.
                                            foreach (XmlNode xnRetencion in ((XmlElement)xnImpuesto).GetElementsByTagName(nsPrefix + "Retencion"))
                                            {
                                                // This test checks the name of the node being
                                                // iterated, so only Retencion entries are added.
                                                if (xnRetencion.Name == nsPrefix + "Retencion")
                                                {
                                                    CLS_RetencionSATInfo ret = new CLS_RetencionSATInfo();
                                                    foreach (XmlAttribute xaRetencion in xnRetencion.Attributes)
                                                    {
                                                        string xaName = xaRetencion.Name.ToLower();
                                                        switch (xaName)
                                                        {
                                                            // Impuesto codes are translated: 001 to ISR, 002 to
                                                            // IVA and 003 to IEPS. Any other code leaves
                                                            // ret.Impuesto unassigned. Reusing xaName for the
                                                            // value does not disturb the outer switch, which has
                                                            // already matched.
                                                            case "impuesto":
                                                                xaName = xaRetencion.Value.ToString();
                                                                switch (xaName)
                                                                {
                                                                    case "001": ret.Impuesto = "ISR"; break;
                                                                    case "002": ret.Impuesto = "IVA"; break;
                                                                    case "003": ret.Impuesto = "IEPS"; break;
                                                                }; break;
                                                            // Importe is copied as text. Attributes other than
                                                            // impuesto and importe are ignored for a retention.
                                                            case "importe": ret.Importe = xaRetencion.Value; break;
                                                        }
                                                    }

                                                    imps.Retenciones.Add(ret);
                                                }

                                            }
                                        }
                                        if (xnImpuesto.HasChildNodes)
                                        {
                                            imps.Traslados = new List<CLS_Traslado>();
                                            // Traslados use the same descendant lookup and the
                                            // same code mapping as Retenciones, and they also read
                                            // TipoFactor and TasaOCuota.
                                            foreach (XmlNode xnTraslado in ((XmlElement)xnImpuesto).GetElementsByTagName(nsPrefix + "Traslado"))
                                            {
                                                // As with Retencion, the name compared here is that
                                                // of the node being iterated.
                                                if (xnTraslado.Name == nsPrefix + "Traslado")
                                                {
                                                    CLS_TrasladoSATInfo tra = new CLS_TrasladoSATInfo();
                                                    foreach (XmlAttribute xaTraslado in xnTraslado.Attributes)
                                                    {
                                                        string xaName = xaTraslado.Name.ToLower();
                                                        switch (xaName)
                                                        {
                                                            // The same three codes map to the same names as for
                                                            // retentions. An unlisted code leaves tra.Impuesto
                                                            // unassigned.
                                                            case "impuesto":
                                                                xaName = xaTraslado.Value.ToString();
                                                                switch (xaName)
                                                                {
                                                                    case "001": tra.Impuesto = "ISR"; break;
                                                                    case "002": tra.Impuesto = "IVA"; break;
                                                                    case "003": tra.Impuesto = "IEPS"; break;
                                                                }; break;
                                                            case "importe": tra.Importe = xaTraslado.Value; break;
                                                            case "tipofactor": tra.TipoFactor = xaTraslado.Value; break;
                                                            case "tasaocuota": tra.TasaOCuota = xaTraslado.Value; break;
                                                        }
                                                    }

                                                    imps.Traslados.Add(tra);
                                                }
                                            }
                                        }
                                        // imps is added even when none of its attributes or
                                        // children matched, so an empty Impuestos element still
                                        // yields an entry.
                                        pag.Impuestos.Add(imps);
                                        Impuestos.Add(imps);
                                    }
                                }


                                // A payment is added whether or not it had any related documents
                                // or taxes.
                                Pagos.Add(
                                        pag
                                    );

                            }// for each que recupera los pagos
                        }
                    } // foreach que recupera el namespace

                }
            }
            catch (Exception ex)
            {
                // Only the message is carried into the new exception. The original exception type
                // and stack trace are not passed along.
                throw new Exception(ex.Message);
            }
            return Pagos;
        }

        /// <summary>
        /// Doubles single quotes so a value can sit inside a single-quoted SQL literal; for
        /// example, ab'c becomes ab''c. A null value passes through as null, and string.Format
        /// renders it as an empty string.
        /// </summary>
        private static string EscapeSqlValue(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }
        #endregion

        #region Agregar Complementos de Pagos Genericos
        /// <param name="UUIDSAT">UUIDSAT de la factura a la que le vamos a agregar complemento de pago</param>
        public DataTable GetXMLSinPagos(string UUIDSAT)
        {
            try
            {
                // Returns Num_doc and UUIDSAT, aliased UUID, for rows whose UUIDSAT equals the
                // escaped value exactly. There is no num_doc filter here, unlike the other
                // gMaestraSAT queries in this class.
                string Query = string.Format(@"SELECT {1},{2} AS UUID FROM GMAESTRASAT WHERE UUIDSAT = '{0}' ", EscapeSqlValue(UUIDSAT), "Num_doc", "UUIDSAT");
                return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, ConnectionString);
            }
            catch (Exception e)
            {
                // Both GetXMLSinPagos overloads wrap failures with the same method-name prefix.
                throw new Exception(string.Format("GetXMLSinPagos: {0}", e.Message));
            }
        }
        /// <param name="Year">Anio que se seleccciono</param>
        /// <param name="Month">Mes que se selecciono</param>
        /// <param name="Origin">Origen de las facturas</param>
        public DataTable GetXMLSinPagos(int Year, int Month, string Origin)
        {
            // Selects pago-type invoices for one year, month and origin that have no row in the
            // Pago child table yet. It does this with a LEFT JOIN on Num_doc = OperacionIdSAT and
            // keeps only the rows with no match. Documents must also have Num_doc > 0 and a
            // non-null XmlSAT.
            try
            {
                // MAESTRA gets this DAL's ConnectionString before resolving BookName2, so the Pago
                // table name is looked up on the same connection the query runs on.
                CLS_MAESTRA MAESTRA = new CLS_MAESTRA();
                MAESTRA.ConnectionString = ConnectionString;
                CLS_gMaestraSAT_DAL gMaestraSAT_DAL = new CLS_gMaestraSAT_DAL();
                System.Text.StringBuilder query = new System.Text.StringBuilder();
                // Placeholders {0} to {2} are gMaestraSAT columns, {3} is the gMaestraSAT_DAL book
                // name used as the table, and {4} is the resolved Pago header table. Year is
                // inserted as a number, Origin is escaped, and Month is turned by GetMonth into a
                // fixed Spanish month name before matching MesSAT.
                query.Append(string.Format(
                    @"SELECT
	                          GM.{0},
	                          GM.{1} AS uuid
                        FROM
	                          {3} GM
	                          LEFT JOIN {4} COMPL ON (GM.{0} = COMPL.{5})
                        WHERE
	                          GM.{6} = 'pago'
	                          AND GM.{0} > 0
	                          AND GM.{7} = '{8}'
	                          AND GM.{9} = '{10}'
	                          AND GM.{11} = '{12}'
	                          AND COMPL.{5} IS NULL
	                          AND GM.{2} IS NOT NULL;"
                    , "Num_doc", "UUIDSAT", "XmlSAT", gMaestraSAT_DAL.BookName, MAESTRA.GetHeaderTableName(BookName2)
                    , "OperacionIdSAT", "TipoComprobanteSAT", "AnioSAT", Year, "MesSAT", GetMonth(Month), "OrigenSAT", EscapeSqlValue(Origin)));

                return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(query.ToString(), ConnectionString, 999);
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("GetXMLSinPagos: {0}", e.Message));
            }
        }
        /// <summary>
        /// nos devuelve el mes seleccionado en el Combobox
        /// </summary>
        /// <param name="Month">mes seleccionado en combobox</param>
        public string GetMonth(int Month)
        {
            try
            {
                // Maps 1 to 12 onto Spanish month names through index Month - 1; for example, 3
                // gives Marzo. A value outside 1 to 12 raises IndexOutOfRangeException, which is
                // re-wrapped with a GetMonth prefix.
                string[] months = new string[]{"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio"
                , "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"}
                ;
                return months[Month - 1];
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(String.Format("GetMonth: {0}", ex.Message));
            }
        }
        #endregion

        #region Alter Complementos Pagos Generico
        /// <summary>
        /// Retypes the TasaOCuota and TipoFactor columns of the retention book and removes their
        /// rows from dbDOC_NUM03. This happens only when the book exists and its template holds an
        /// E-section TEXTO field with that name. The book name is written here as a literal and
        /// equals the BookName5 value.
        /// </summary>
        public void AlterTipoFactorANDTasaOCuota()
        {
            try
            {
                string BookName = "ComplementosPagosRetencionSAT";
                CLS_Book Book = new CLS_Book();
                // A book that GetBook does not find yields null, and the method then returns
                // without any change.
                CLS_BookInfo BookInfo = Book.GetBook(BookName);

                if (BookInfo != null)
                {
                    CLS_Template objTemplate = new CLS_Template(BookInfo.TemplateId);
                    foreach (CLS_Template_Fields objTemplateField in objTemplate.Fields)
                    {
                        // The non-short-circuit & still evaluates all three comparisons, and the
                        // outcome is the same as with &&. Both names are checked for every
                        // template field.
                        if (objTemplateField.SectionType.ToString() == "E" & objTemplateField.FieldType == "TEXTO"
                            & objTemplateField.FieldName == "TasaOCuota")
                        {
                            // AlterTable changes the column only while it is still float, so
                            // repeated runs or duplicate template fields leave an already
                            // converted column alone.
                            AlterTable(BookName, "TasaOCuota", 50);
                            // The dbDOC_NUM03 rows for the field are deleted after the column
                            // change, and deleting when no row matches is not an error.
                            DeleteFieldTemplate(objTemplate.Id, "TasaOCuota");
                        }
                        if (objTemplateField.SectionType.ToString() == "E" & objTemplateField.FieldType == "TEXTO"
                            & objTemplateField.FieldName == "TipoFactor")
                        {
                            AlterTable(BookName, "TipoFactor", 50);
                            DeleteFieldTemplate(objTemplate.Id, "TipoFactor");
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // Any failure in the lookup, retyping or deletion is re-wrapped with the class and
                // method name as prefix.
                throw new Exception("CLS_ComplementosPagosSATDAL.AlterTipoFactorANDTasaOCuota: " + e.Message);
            }
        }
        /// <summary>
        /// Changes FieldName in the book's header table to NVARCHAR(FieldSize), but only if
        /// INFORMATION_SCHEMA lists that column with DATA_TYPE float. Any other type, or a missing
        /// column, leaves the table untouched. For example, called on the retention book with
        /// TasaOCuota and 50, a float column becomes NVARCHAR(50).
        /// </summary>
        public void AlterTable(string BookName, string FieldName, int FieldSize)
        {
            try
            {
                CLS_MAESTRA MAESTRA = new CLS_MAESTRA();
                MAESTRA.ConnectionString = ConnectionString;
                string TableName = MAESTRA.GetHeaderTableName(BookName);

                // A book whose header table name does not resolve does nothing.
                if (!String.IsNullOrEmpty(TableName))
                {
                    System.Text.StringBuilder stbQuery = new System.Text.StringBuilder();
                    // The type check and the ALTER run as one IF EXISTS batch on the server, so
                    // the check and the change happen in a single round trip.
                    stbQuery.AppendLine("IF EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE (TABLE_NAME='" + TableName + "') AND (COLUMN_NAME='" + FieldName + "') and (DATA_TYPE ='float')) BEGIN");
                    stbQuery.AppendLine("	ALTER TABLE " + TableName);
                    stbQuery.AppendLine(string.Format("	ALTER COLUMN {0} NVARCHAR({1});", FieldName, FieldSize));
                    stbQuery.AppendLine("END");
                    stbQuery.AppendLine("");
                    SqlHelper.ExecuteNonQuery(stbQuery.ToString(), ConnectionString, 99);
                }
            }
            catch (Exception e)
            {
                throw new Exception("CLS_ComplementosPagosSATDAL.AlterTable: " + e.Message);
            }
        }
        /// <summary>
        /// Deletes the dbDOC_NUM03 rows of this template whose NOM_COL equals FieldName, using this
        /// DAL's ConnectionString. Zero matching rows is not an error.
        /// </summary>
        public void DeleteFieldTemplate(int TemplateID, string FieldName)
        {
            try
            {
                System.Text.StringBuilder stbQuery = new System.Text.StringBuilder();
                // TemplateID is an int, so only FieldName goes into a quoted literal.
                stbQuery.AppendLine(string.Format("DELETE FROM dbDOC_NUM03 WHERE PLANTILLA ={0} AND NOM_COL ='{1}'", TemplateID, FieldName));
                SqlHelper.ExecuteNonQuery(stbQuery.ToString(), ConnectionString, 99);
            }
            catch (Exception e)
            {
                throw new Exception("CLS_ComplementosPagosSATDAL.DeleteFieldTemplate: " + e.Message);
            }
        }
        #endregion
        #region ComplementosPagosPagoSAT
        /// <summary>
        /// Finds the template of the active (estatus A) block whose des_bloq equals BookName2 in
        /// the system database, then ensures its Version field. Convert.ToInt32 turns a null result
        /// into 0, and with 0 the header check returns without changes.
        /// </summary>
        public void CheckFieldsPagosPagosSAT()
        {
            try
            {

                int intTemplateId = Convert.ToInt32(SqlHelper.ExecuteScalar
                        (string.Format(@"select CVE_DOC from dbCONF_BLOQ where (des_bloq='{0}')and(estatus='A');", BookName2), CONFIG.SystemConnectionString));

                CheckFieldsHeaderPagosPagoSAT(BookName2, intTemplateId);
            }
            catch (Exception e)
            {
                throw e;
            }
        }
        /// <summary>
        /// Ensures the Pago book has a Version text field. It looks up the DOC_GRL01 entry by name
        /// and template and overwrites its layout values. If the entry has no Id_Dato01 yet, it
        /// adds a varchar(50) column to the header table and inserts the entry. It returns Insert's
        /// result for a new entry and 0 otherwise; it also returns 0 when the schema has no columns
        /// or the template id is not positive. An existing entry is changed only in memory, with no
        /// save call after it.
        /// </summary>
        private int CheckFieldsHeaderPagosPagoSAT(string BookName, int TemplateId)
        {
            // GetHeaderTableSchema fetches columns with no rows, so dt only confirms that the
            // header table resolves and has columns.
            DataTable dt = GetHeaderTableSchema(BookName);
            // strSQL also holds the last script run, so the catch below reports whichever
            // statement it contained when the failure happened.
            string strSQL = "select CAST(SERVERPROPERTY('productversion') AS VARCHAR)";
            try
            {
                string strVersion = Convert.ToString(SqlHelper.ExecuteScalar(strSQL, CONFIG.SystemConnectionString, 9999));

            }
            catch (Exception) { }

            new LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Template();
            if (dt != null && dt.Columns.Count > 0 && TemplateId > 0)
            {
               
                try
                {
                    string fieldName = "Version";
                    string fieldInsert = "[" + fieldName + "] varchar(50)";
                    CLS_DOC_GRL01[] Fields; CLS_DOC_GRL01 Field01 = new CLS_DOC_GRL01();
                    Field01.Nombre = fieldName; Field01.Cve_Doc = TemplateId;
				    Fields = CLS_DOC_GRL01.SimpleHelp_FindBy(Field01);
				    // No match gives a fresh entry, which takes the insert path below when its
				    // Id_Dato01 is 0.
				    if (Fields == null || Fields.Length == 0)
				    {
					    Field01 = new CLS_DOC_GRL01();
				    }
				    else
				    {
					    Field01 = Fields[0];
				    }	
				    // Every field these methods create gets the same fixed layout: section E,
				    // Coord_X 5, Coord_Y 440, Idx_Tab 160, Width 112, Longitud 200, not hidden and
				    // not a key.
				    Field01.C_Dato = 0; Field01.Coord_X = 5; Field01.Coord_Y = 440;
				    Field01.Cve_Doc = TemplateId; Field01.Dato_Gen = fieldName; Field01.Documentacion = "";
				    Field01.F_Obs = '0'; Field01.Idx_Tab = 160; Field01.Llave = "No"; Field01.Longitud = 200;
				    Field01.Nombre = fieldName; Field01.Nom_Col = fieldName; Field01.O_Dato = '1';
				    Field01.Oculto = "No"; Field01.Plantilla = TemplateId; Field01.Rel_Def = '1';
				    Field01.Tipo_Sec = 'E'; Field01.Width = 112;
				    // The column and the entry are created together only for a new entry. When an
				    // entry already exists, no ALTER runs.
				    if (Field01.Id_Dato01 == 0)
				    {
					    if (!String.IsNullOrWhiteSpace(fieldInsert))
					    {
                            CLS_MAESTRA _MAESTRA = new CLS_MAESTRA();
                            _MAESTRA.ConnectionString = ConnectionString;
                            // The table name is resolved from BookName2, with this DAL's
                            // ConnectionString, and the ALTER is sent through
                            // CONFIG.SystemConnectionString.
                            string headerTableName = _MAESTRA.GetHeaderTableName(BookName2);
						    strSQL = String.Format("alter table {0} add {1}", headerTableName, fieldInsert);
						    SqlHelper.ExecuteNonQuery(strSQL, CONFIG.SystemConnectionString, 9999);
					    }
					    return Field01.Insert();
				    }
                    else return 0;
                }
                catch (Exception ex)
                {
                    // The message includes the current strSQL, so it names the statement being run
                    // when the failure happened.
                    throw new Exception("Error: Al intentar ejecutar el siguiente script: " + strSQL + " \n " + ex.Message);
                }
            }
            else return 0;
        }

        #endregion
        #region ComplementosPagosTrasladoSAT
        /// <summary>
        /// Same template lookup as for the Pago book, but keyed on BookName6. It is followed by the
        /// Traslado and Base field checks.
        /// </summary>
        public void CheckFieldsPagosTrasladoSAT()
        {
            try
            {
                int intTemplateId = Convert.ToInt32(SqlHelper.ExecuteScalar
                        (string.Format(@"select CVE_DOC from dbCONF_BLOQ where (des_bloq='{0}')and(estatus='A');", BookName6), CONFIG.SystemConnectionString));

                CheckFieldsHeaderPagosTrasladoSAT(BookName6, intTemplateId);
            }
            catch (Exception e)
            {
                throw e;
            }
        }
        /// <summary>
        /// Ensures the Traslado book has a Traslado varchar(200) text field and a Base float
        /// numeric field. The text field and its column are created only when no DOC_GRL01 entry
        /// exists yet. For Base, any DOC_GRL01 entry is deleted and its column dropped; a Doc_Num03
        /// entry is then found or created, and the float column is added if absent. The method
        /// returns 1 after both steps, or 0 when the schema or template id check fails.
        /// </summary>
        private int CheckFieldsHeaderPagosTrasladoSAT(string BookName, int TemplateId)
        {
            DataTable dt = GetHeaderTableSchema(BookName);
            string strSQL = "select CAST(SERVERPROPERTY('productversion') AS VARCHAR)";
            try
            {
                string strVersion = Convert.ToString(SqlHelper.ExecuteScalar(strSQL, CONFIG.SystemConnectionString, 9999));

            }
            catch (Exception) { }
            new LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Template();
            if (dt != null && dt.Columns.Count > 0 && TemplateId > 0)
            {
                try
                {
                    #region tTraslado
                    string fieldName = "Traslado";
                    string fieldInsert = "[" + fieldName + "] varchar(200)";
                    CLS_DOC_GRL01[] Fields; CLS_DOC_GRL01 Field01 = new CLS_DOC_GRL01();
                    Field01.Nombre = fieldName; Field01.Cve_Doc = TemplateId;
                    Fields = CLS_DOC_GRL01.SimpleHelp_FindBy(Field01);
                    if (Fields == null || Fields.Length == 0)
                    {
                        Field01 = new CLS_DOC_GRL01();
                    }
                    else
                    {
                        Field01 = Fields[0];
                    }
                    Field01.C_Dato = 0; Field01.Coord_X = 5; Field01.Coord_Y = 440;
                    Field01.Cve_Doc = TemplateId; Field01.Dato_Gen = fieldName; Field01.Documentacion = "";
                    Field01.F_Obs = '0'; Field01.Idx_Tab = 160; Field01.Llave = "No"; Field01.Longitud = 200;
                    Field01.Nombre = fieldName; Field01.Nom_Col = fieldName; Field01.O_Dato = '1';
                    Field01.Oculto = "No"; Field01.Plantilla = TemplateId; Field01.Rel_Def = '1';
                    Field01.Tipo_Sec = 'E'; Field01.Width = 112;
                    if (Field01.Id_Dato01 == 0)
                    {
                        if (!String.IsNullOrWhiteSpace(fieldInsert))
                        {
                            CLS_MAESTRA _MAESTRA = new CLS_MAESTRA();
                            _MAESTRA.ConnectionString = ConnectionString;
                            string headerTableName = _MAESTRA.GetHeaderTableName(BookName6);
                            strSQL = String.Format("alter table {0} add {1}", headerTableName, fieldInsert);
                            SqlHelper.ExecuteNonQuery(strSQL, CONFIG.SystemConnectionString, 9999);
                        }
                        // The return value of Insert is ignored here, unlike in the Pago check;
                        // this method returns 1 whatever happened in each step.
                        Field01.Insert();
                    }
                    #endregion
                    #region tBase

                    CLS_Doc_Num03[] Fields2;

                    // Base is kept as a numeric field. A DOC_GRL01 text entry with that name is
                    // removed along with its column, so the float column can be added again below.
                    fieldName = "Base";
                    fieldInsert = "[" + fieldName + "] float";
                    Field01 = new CLS_DOC_GRL01();
                    Field01.Nombre = fieldName; Field01.Cve_Doc = TemplateId;
                    Fields = CLS_DOC_GRL01.SimpleHelp_FindBy(Field01);
                    if (Fields == null || Fields.Length == 0)
                    {
                        Field01 = new CLS_DOC_GRL01();
                    }
                    else
                    {
                        Fields[0].Delete();
                        
                        CLS_MAESTRA _MAESTRA = new CLS_MAESTRA();
                        _MAESTRA.ConnectionString = ConnectionString;
                        string headerTableName = _MAESTRA.GetHeaderTableName(BookName6);
                        // COL_LENGTH guards the drop, so it runs only if the column exists. This
                        // statement goes through this DAL's ConnectionString.
                        strSQL = "IF COL_LENGTH('" + headerTableName + "', '" + fieldName + "') IS NOT NULL \n";
                        strSQL += "BEGIN \n";
                        strSQL = strSQL + "alter table " + headerTableName + " drop column " + fieldName + " \n";
                        strSQL += "END \n";
                        SqlHelper.ExecuteNonQuery(strSQL, ConnectionString, 9999);
                    }

                    Fields2 = null;
                    CLS_Doc_Num03 Doc_Num01 = new CLS_Doc_Num03();
                    Doc_Num01.Nombre = fieldName;
                    Doc_Num01.Cve_Doc = TemplateId;
                    // The numeric entry is looked up in Doc_Num03 by name and template. A found
                    // entry has its layout rewritten in memory, and only a new one with Id_Num 0
                    // is inserted.
                    Fields2 = CLS_Doc_Num03.SimpleHelp_FindBy(Doc_Num01);
                    if (Fields2 == null || Fields2.Length == 0)
                    {
                        Doc_Num01 = new CLS_Doc_Num03();
                    }
                    else
                    {
                        Doc_Num01 = Fields2[0];
                    }
                    Doc_Num01.C_Num = 0;
                    Doc_Num01.Coord_X = 5;
                    Doc_Num01.Coord_Y = 440;
                    Doc_Num01.Cve_Doc = TemplateId;
                    Doc_Num01.Dato_Num = fieldName;
                    Doc_Num01.Documentacion = "";
                    Doc_Num01.Idx_Tab = 160;
                    Doc_Num01.Llave = "No";
                    Doc_Num01.Nombre = fieldName;
                    Doc_Num01.Nom_Col = fieldName;
                    Doc_Num01.O_Num = '1';
                    Doc_Num01.Oculto = "No";
                    Doc_Num01.Plantilla = TemplateId;
                    Doc_Num01.Rel_Def = '1';
                    Doc_Num01.Tipo_Sec = 'E';
                    Doc_Num01.Width = 112;
                    if (Doc_Num01.Id_Num == 0)
                    {
                        Doc_Num01.Insert();
                    }

                    CLS_MAESTRA _MAESTRA2 = new CLS_MAESTRA();
                    _MAESTRA2.ConnectionString = ConnectionString;
                    string headerTableName2 = _MAESTRA2.GetHeaderTableName(BookName6);
                    // COL_LENGTH IS NULL lets the ADD run only when the column is absent. It
                    // therefore restores a column dropped just above, and it does nothing on later
                    // runs once the column exists.
                    strSQL = "IF COL_LENGTH('" + headerTableName2 + "', '" + fieldName + "') IS NULL \n";
                    strSQL += "BEGIN \n";
                    strSQL = strSQL + "alter table " + headerTableName2 + " add " + fieldInsert + " \n";
                    strSQL += "END \n";
                    SqlHelper.ExecuteNonQuery(strSQL, ConnectionString, 9999);
                    #endregion
                    return 1;
                }
                catch (Exception ex)
                {
                    throw new Exception("Error: Al intentar ejecutar el siguiente script: " + strSQL + " \n " + ex.Message);

                }
            }
            else return 0;
        }
        #endregion
        #region ComplementosPagosDoctoRelacionadoSAT
        /// <summary>
        /// Same template lookup keyed on BookName3, followed by the ObjetoImpDR field check.
        /// </summary>
        public void CheckFieldsDoctoRelacionadoSAT()
        {
            try
            {
                int intTemplateId = Convert.ToInt32(SqlHelper.ExecuteScalar
                        (string.Format(@"select CVE_DOC from dbCONF_BLOQ where (des_bloq='{0}')and(estatus='A');", BookName3), CONFIG.SystemConnectionString));

                CheckFieldsHeaderDoctoRelacionadoSAT(BookName3, intTemplateId);
            }
            catch (Exception e)
            {
                throw e;
            }
        }
        /// <summary>
        /// Ensures the DoctoRelacionado book has an ObjetoImpDR varchar(200) column and text-field
        /// entry, using the same create-if-new logic as the Version field. It returns 1 whenever
        /// the checks finish without error, whether or not anything was added. It returns 0 when
        /// the schema or template id cannot be used.
        /// </summary>
        private int CheckFieldsHeaderDoctoRelacionadoSAT(string BookName, int TemplateId)
        {
            DataTable dt = GetHeaderTableSchema(BookName);
            string strSQL = "select CAST(SERVERPROPERTY('productversion') AS VARCHAR)";
            try
            {
                string strVersion = Convert.ToString(SqlHelper.ExecuteScalar(strSQL, CONFIG.SystemConnectionString, 9999));

            }
            catch (Exception) { }

            new LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Template();
            if (dt != null && dt.Columns.Count > 0 && TemplateId > 0)
            {

                try
                {
                    string fieldName = "ObjetoImpDR";
                    string fieldInsert = "[" + fieldName + "] varchar(200)";
                    CLS_DOC_GRL01[] Fields; CLS_DOC_GRL01 Field01 = new CLS_DOC_GRL01();
                    Field01.Nombre = fieldName; Field01.Cve_Doc = TemplateId;
                    Fields = CLS_DOC_GRL01.SimpleHelp_FindBy(Field01);
                    if (Fields == null || Fields.Length == 0)
                    {
                        Field01 = new CLS_DOC_GRL01();
                    }
                    else
                    {
                        Field01 = Fields[0];
                    }
                    Field01.C_Dato = 0; Field01.Coord_X = 5; Field01.Coord_Y = 440;
                    Field01.Cve_Doc = TemplateId; Field01.Dato_Gen = fieldName; Field01.Documentacion = "";
                    Field01.F_Obs = '0'; Field01.Idx_Tab = 160; Field01.Llave = "No"; Field01.Longitud = 200;
                    Field01.Nombre = fieldName; Field01.Nom_Col = fieldName; Field01.O_Dato = '1';
                    Field01.Oculto = "No"; Field01.Plantilla = TemplateId; Field01.Rel_Def = '1';
                    Field01.Tipo_Sec = 'E'; Field01.Width = 112;
                    if (Field01.Id_Dato01 == 0)
                    {
                        if (!String.IsNullOrWhiteSpace(fieldInsert))
                        {
                            CLS_MAESTRA _MAESTRA = new CLS_MAESTRA();
                            _MAESTRA.ConnectionString = ConnectionString;
                            string headerTableName = _MAESTRA.GetHeaderTableName(BookName3);
                            strSQL = String.Format("alter table {0} add {1}", headerTableName, fieldInsert);
                            SqlHelper.ExecuteNonQuery(strSQL, CONFIG.SystemConnectionString, 9999);
                        }
                        Field01.Insert();
                    }

                    return 1;
                }
                catch (Exception ex)
                {
                    throw new Exception("Error: Al intentar ejecutar el siguiente script: " + strSQL + " \n " + ex.Message);
                }
            }
            else return 0;
        }
        #endregion
        #region ComplementosPagosRetencionSAT
        /// <summary>
        /// Same template lookup keyed on BookName5, followed by the retention field checks.
        /// </summary>
        public void CheckFieldsPagosRetencionSAT()
        {
            try
            {

                int intTemplateId = Convert.ToInt32(SqlHelper.ExecuteScalar
                        (string.Format(@"select CVE_DOC from dbCONF_BLOQ where (des_bloq='{0}')and(estatus='A');", BookName5), CONFIG.SystemConnectionString));

                CheckFieldsHeaderPagosRetencionSAT(BookName5, intTemplateId);
            }
            catch (Exception e)
            {
                throw e;
            }
        }
        /// <summary>
        /// Ensures the Retencion book has Retencion, TipoFactor and TasaOCuota as varchar(200) text
        /// fields and Base as a float numeric field. Each column is created only together with a
        /// new template entry. An existing Base entry is kept here, unlike in the Traslado book.
        /// Fields are handled in order, and the first failure stops the rest and reports the script
        /// in strSQL.
        /// </summary>
        private int CheckFieldsHeaderPagosRetencionSAT(string BookName, int TemplateId)
        {
            DataTable dt = GetHeaderTableSchema(BookName);
            string strSQL = "select CAST(SERVERPROPERTY('productversion') AS VARCHAR)";
            try
            {
                string strVersion = Convert.ToString(SqlHelper.ExecuteScalar(strSQL, CONFIG.SystemConnectionString, 9999));

            }
            catch (Exception) { }

            new LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Template();
            if (dt != null && dt.Columns.Count > 0 && TemplateId > 0)
            {
                try
                {
                    string fieldName = "Retencion";
                    string fieldInsert = "[" + fieldName + "] varchar(200)";
                    CLS_DOC_GRL01[] Fields; CLS_DOC_GRL01 Field01 = new CLS_DOC_GRL01();
                    Field01.Nombre = fieldName; Field01.Cve_Doc = TemplateId;
                    Fields = CLS_DOC_GRL01.SimpleHelp_FindBy(Field01);
                    if (Fields == null || Fields.Length == 0)
                    {
                        Field01 = new CLS_DOC_GRL01();
                    }
                    else
                    {
                        Field01 = Fields[0];
                    }
                    Field01.C_Dato = 0; Field01.Coord_X = 5; Field01.Coord_Y = 440;
                    Field01.Cve_Doc = TemplateId; Field01.Dato_Gen = fieldName; Field01.Documentacion = "";
                    Field01.F_Obs = '0'; Field01.Idx_Tab = 160; Field01.Llave = "No"; Field01.Longitud = 200;
                    Field01.Nombre = fieldName; Field01.Nom_Col = fieldName; Field01.O_Dato = '1';
                    Field01.Oculto = "No"; Field01.Plantilla = TemplateId; Field01.Rel_Def = '1';
                    Field01.Tipo_Sec = 'E'; Field01.Width = 112;
                    if (Field01.Id_Dato01 == 0)
                    {
                        if (!String.IsNullOrWhiteSpace(fieldInsert))
                        {
                            CLS_MAESTRA _MAESTRA = new CLS_MAESTRA();
                            _MAESTRA.ConnectionString = ConnectionString;
                            string headerTableName = _MAESTRA.GetHeaderTableName(BookName5);
                            strSQL = String.Format("alter table {0} add {1}", headerTableName, fieldInsert);
                            SqlHelper.ExecuteNonQuery(strSQL, CONFIG.SystemConnectionString, 9999);
                        }
                        Field01.Insert();
                    }

                    // Each block starts from a fresh Field01, so values from the previous field
                    // cannot leak into the next lookup.
                    fieldName = "TipoFactor";
                    fieldInsert = "[" + fieldName + "] varchar(200)";
                    Field01 = new CLS_DOC_GRL01();
                    Field01.Nombre = fieldName; Field01.Cve_Doc = TemplateId;
                    Fields = CLS_DOC_GRL01.SimpleHelp_FindBy(Field01);
                    if (Fields == null || Fields.Length == 0)
                    {
                        Field01 = new CLS_DOC_GRL01();
                    }
                    else
                    {
                        Field01 = Fields[0];
                    }
                    Field01.C_Dato = 0; Field01.Coord_X = 5; Field01.Coord_Y = 440;
                    Field01.Cve_Doc = TemplateId; Field01.Dato_Gen = fieldName; Field01.Documentacion = "";
                    Field01.F_Obs = '0'; Field01.Idx_Tab = 160; Field01.Llave = "No"; Field01.Longitud = 200;
                    Field01.Nombre = fieldName; Field01.Nom_Col = fieldName; Field01.O_Dato = '1';
                    Field01.Oculto = "No"; Field01.Plantilla = TemplateId; Field01.Rel_Def = '1';
                    Field01.Tipo_Sec = 'E'; Field01.Width = 112;
                    if (Field01.Id_Dato01 == 0)
                    {
                        if (!String.IsNullOrWhiteSpace(fieldInsert))
                        {
                            CLS_MAESTRA _MAESTRA = new CLS_MAESTRA();
                            _MAESTRA.ConnectionString = ConnectionString;
                            string headerTableName = _MAESTRA.GetHeaderTableName(BookName5);
                            strSQL = String.Format("alter table {0} add {1}", headerTableName, fieldInsert);
                            SqlHelper.ExecuteNonQuery(strSQL, CONFIG.SystemConnectionString, 9999);
                        }
                        Field01.Insert();
                    }

                    fieldName = "TasaOCuota";
                    fieldInsert = "[" + fieldName + "] varchar(200)";
                    Field01 = new CLS_DOC_GRL01();
                    Field01.Nombre = fieldName; Field01.Cve_Doc = TemplateId;
                    Fields = CLS_DOC_GRL01.SimpleHelp_FindBy(Field01);
                    if (Fields == null || Fields.Length == 0)
                    {
                        Field01 = new CLS_DOC_GRL01();
                    }
                    else
                    {
                        Field01 = Fields[0];
                    }
                    Field01.C_Dato = 0; Field01.Coord_X = 5; Field01.Coord_Y = 440;
                    Field01.Cve_Doc = TemplateId; Field01.Dato_Gen = fieldName; Field01.Documentacion = "";
                    Field01.F_Obs = '0'; Field01.Idx_Tab = 160; Field01.Llave = "No"; Field01.Longitud = 200;
                    Field01.Nombre = fieldName; Field01.Nom_Col = fieldName; Field01.O_Dato = '1';
                    Field01.Oculto = "No"; Field01.Plantilla = TemplateId; Field01.Rel_Def = '1';
                    Field01.Tipo_Sec = 'E'; Field01.Width = 112;
                    if (Field01.Id_Dato01 == 0)
                    {
                        if (!String.IsNullOrWhiteSpace(fieldInsert))
                        {
                            CLS_MAESTRA _MAESTRA = new CLS_MAESTRA();
                            _MAESTRA.ConnectionString = ConnectionString;
                            string headerTableName = _MAESTRA.GetHeaderTableName(BookName5);
                            strSQL = String.Format("alter table {0} add {1}", headerTableName, fieldInsert);
                            SqlHelper.ExecuteNonQuery(strSQL, CONFIG.SystemConnectionString, 9999);
                        }
                        Field01.Insert();
                    }

                    // Base is checked in Doc_Num03, the numeric-field store, rather than in
                    // DOC_GRL01. C_Num is not assigned in this block.
                    fieldName = "Base";
                    fieldInsert = "[" + fieldName + "] float";
                    CLS_Doc_Num03 Doc_Num01 = new CLS_Doc_Num03();
                    Doc_Num01.Nombre = fieldName;
                    Doc_Num01.Cve_Doc = TemplateId;
                    CLS_Doc_Num03[] Fields2 = CLS_Doc_Num03.SimpleHelp_FindBy(Doc_Num01);
                    if (Fields2 == null || Fields2.Length == 0)
                    {
                        Doc_Num01 = new CLS_Doc_Num03();
                    }
                    else
                    {
                        Doc_Num01 = Fields2[0];
                    }
                    Doc_Num01.Coord_X = 5;
                    Doc_Num01.Coord_Y = 440;
                    Doc_Num01.Cve_Doc = TemplateId;
                    Doc_Num01.Dato_Num = fieldName;
                    Doc_Num01.Documentacion = "";
                    Doc_Num01.Idx_Tab = 160;
                    Doc_Num01.Llave = "No";
                    Doc_Num01.Nombre = fieldName;
                    Doc_Num01.Nom_Col = fieldName;
                    Doc_Num01.O_Num = '1';
                    Doc_Num01.Oculto = "No";
                    Doc_Num01.Plantilla = TemplateId;
                    Doc_Num01.Rel_Def = '1';
                    Doc_Num01.Tipo_Sec = 'E';
                    Doc_Num01.Width = 112;
                    // The float column is added only with a new Doc_Num03 entry, and the entry is
                    // inserted after the ALTER.
                    if (Doc_Num01.Id_Num == 0)
                    {
                        if (!String.IsNullOrWhiteSpace(fieldInsert))
                        {
                            CLS_MAESTRA _MAESTRA = new CLS_MAESTRA();
                            _MAESTRA.ConnectionString = ConnectionString;
                            String headerTableName = _MAESTRA.GetHeaderTableName(BookName5);
                            strSQL = String.Format("alter table {0} add {1}", headerTableName, fieldInsert);
                            SqlHelper.ExecuteNonQuery(strSQL, CONFIG.SystemConnectionString, 9999);
                        }
                        Doc_Num01.Insert();
                    }

                    return 1;
                }
                catch (Exception ex)
                {
                    throw new Exception("Error: Al intentar ejecutar el siguiente script: " + strSQL + " \n " + ex.Message);
                }
            }
            else return 0;
        }
        #endregion
        #region Extra Methods
        /// <summary>
        /// Returns an empty DataTable that carries the columns of the book's header table, since
        /// WHERE (1&gt;2) matches no rows. It returns null for a null or blank book name, or when
        /// the table name does not resolve. The CheckFieldsHeader methods treat a null or
        /// column-less result as a signal to change nothing.
        /// </summary>
        public System.Data.DataTable GetHeaderTableSchema(string BookName)
        {
            System.Data.DataTable dt = null;
            try
            {
                if (BookName != null && BookName.Trim() != "")
                {
                    CLS_MAESTRA _maestra = new CLS_MAESTRA();
                    string TableName = _maestra.GetHeaderTableName(BookName);
                    if (TableName != null && TableName.Trim() != "")
                    {
                        // The schema query runs on CONFIG.SystemConnectionString.
                        dt = SqlHelper.ExecuteDatatable(string.Format("select * from {0} where (1>2)", TableName), CONFIG.SystemConnectionString);
                    }
                }
                return dt;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        #endregion

        #endregion
    }
}
