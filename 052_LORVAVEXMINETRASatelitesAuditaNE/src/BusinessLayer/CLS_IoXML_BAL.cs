/*
 * Turns stamped CFDI documents of versions 3.2 and 3.3 into this program's entity objects. IsValid
 * takes the XML text, passes it through RemoveAddendaNode and RemoveComplementosNode, and loads
 * the rest into ActualDataSet. GetXMLInfo or GetXMLInfo3_3 then fill a CLS_gMaestraInfo header
 * from the typed Comprobante plus the date and stamp rows of that data set, and the Set*Locales
 * methods append local taxes afterwards. Tax, payment and foreign-trade results live in static
 * properties, so every instance shares them, each GetXMLInfo call replaces them, and the Get
 * methods return what the latest call left. The two static CreategComprobanteObject methods parse
 * their own DataSet to build a CLS_gComprobanteInfo with one detail row per concept.
 */
using System;
using System.Collections.Generic;

using System.IO;
using System.Data;
using System.Linq;
using System.Xml;

using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using cfdv3_2 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2;
using cfdv3_3 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Extends CLS_IoXMLBAL and relies on its ConnectionString, GetMonthName, GetComprobanteOrigen,
    /// GetComprobanteOrigen3_3 and RemoveComplementosNode members. ConnectionString is passed on to
    /// the general-configuration and company lookups made here.
    /// </summary>
    public class CLS_IoXML_BAL : CLS_IoXMLBAL
    {
        /// <summary>
        /// Log writer used only by SetTrasladosLocales33, which saves one entry per local transfer
        /// row. It is bound to CONFIG.CONN_STRING_BOOK, not to the instance's ConnectionString, so
        /// those entries go wherever that global setting points.
        /// </summary>
        CLS_Bitacora_BAL bitacoraBAL = new CLS_Bitacora_BAL() { ConnectionString = CONFIG.CONN_STRING_BOOK };
        public DataSet ActualDataSet2;
        /// <summary>
        /// Foreign-trade record being built. It is replaced for each cce11:ComercioExterior
        /// complement and, being static, still refers to the last one after a parse, on whichever
        /// instance ran it.
        /// </summary>
        public static CLS_ComercioExteriorSATInfo ComercioExterior;
        /// <summary>
        /// Instance log record. GetXMLInfo and GetXMLInfo3_3 take a parameter with the same name
        /// that hides it, so the only code that assigns it is SetTrasladosLocales33, which replaces
        /// it with a new object for every row it logs.
        /// </summary>
        CLS_BitacoraInfo BitacoraInfo = new CLS_BitacoraInfo();

        /// <summary>
        /// Static transfer list read through GetImpuestosTrasladados. GetXMLInfo and GetXMLInfo3_3
        /// replace it with a new list, and SetTrasladosLocales32/33 add to whatever list is
        /// current. For that reason the local-tax calls must follow the parse of the same document,
        /// or their entries land in a stale list or hit a null one.
        /// </summary>
        public static List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados { get; set; }
        /// <summary>
        /// Static retention list with the same lifecycle as ImpuestosTrasladados.
        /// SetRetencionesLocales33 appends to it, so it must run after GetXMLInfo3_3 has created
        /// the list for the same document.
        /// </summary>
        public static List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos { get; set; }
        /// <summary>
        /// Payments found by the latest GetXMLInfo3_3 call. GetXMLInfo resets it to an empty list
        /// because 3.2 documents are not scanned for payments.
        /// </summary>
        public static List<CLS_PagoSATInfo> Pagos { get; set; }
        /// <summary>
        /// Replaced for every Pago element, so after a parse it holds only the related documents of
        /// the last Pago read. The complete set per payment is in each CLS_PagoSATInfo.Documentos.
        /// </summary>
        public static List<CLS_DoctoRelacionadoSATInfo> DoctosRelacionados { get; set; }
        /// <summary>
        /// Also replaced per Pago, so it holds only the last payment's tax groups. Each payment's
        /// own groups are kept in its CLS_PagoSATInfo.Impuestos.
        /// </summary>
        public static List<CLS_ImpuestosSATInfo> ImpuestosPago { get; set; }
        public static List<CLS_RetencionSATInfo> RetencionesPago { get; set; }
        public static List<CLS_TrasladoSATInfo> TrasladosPago { get; set; }
        public static List<CLS_gCFDIRelacionado_SATInfo> gCFDIRelacionados { get; set; }
        /// <summary>
        /// Replaced with an empty list for each foreign-trade complement. The merchandise itself is
        /// collected in ComercioExterior.Mercancias.
        /// </summary>
        public static List<CLS_MercanciaSATInfo> ComercioExteriorMercancia { get; set; }
        /// <summary>
        /// One entry per cce11:ComercioExterior complement of the latest GetXMLInfo or
        /// GetXMLInfo3_3 call. It is empty when the document has none.
        /// </summary>
        public static List<CLS_ComercioExteriorSATInfo> ComercioExteriorList { get; set; }
        /// <summary>
        /// When the caller sets this, both parse methods use it instead of loading the general
        /// configuration through CLS_GeneralConfig_BAL on every call. In either case the only
        /// setting read is TipoFecha.
        /// </summary>
        public CLS_GeneralConfig_Info GralConfig { get; set; }
        /// <summary>
        /// Preloaded groupings. When this is non-null, the parse methods search it in memory for
        /// the Sin clasificar grouping instead of querying CLS_AgrupacionesSAT_BAL per document. A
        /// search with no match leaves AgrupacionId as it was.
        /// </summary>
        public List<CLS_AgrupacionesInfo> AgrupacionesList { get; set; }
        /// <summary>
        /// Filled by IsValid from CLS_CompaniaBAL after the XML text has been loaded and accepted.
        /// </summary>
        public LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo FacturakInfo { get; set; }
        public List<CLS_CompConInfo> CompanyList { get; set; }


        /// <summary>
        /// Loads a 3.2 Comprobante from FilePath and maps it onto a new CLS_gMaestraInfo.
        /// ActualDataSet must already hold the same document, as IsValid leaves it, because the
        /// dates and UUID come from it rather than from the file. BitacoraInfo is handed on by
        /// value. If the caller's reference is null, the log object created inside is not returned
        /// through ref.
        /// </summary>
        public CLS_gMaestraInfo GetXMLInfo(string FilePath, ref CLS_BitacoraInfo BitacoraInfo)
        {
            // LoadFromFile runs before the inner method's try block. A load failure therefore
            // propagates without any of the log fields being filled.
            return GetXMLInfo(new CLS_gMaestraInfo(), cfdv3_2.Comprobante.LoadFromFile(FilePath), BitacoraInfo);
        }

        /// <summary>
        /// Maps a 3.2 Comprobante onto the caller's gMaestraInfo and returns that same object.
        /// Header values come from the typed Comprobante. FechaTimbrado, fecha and UUID come from
        /// the TimbreFiscalDigital and Comprobante tables of ActualDataSet, so a missing table or
        /// row throws, is logged and is rethrown. The static tax lists, an empty Pagos list and
        /// ComercioExteriorList are rebuilt on every call.
        /// </summary>
        public CLS_gMaestraInfo GetXMLInfo(CLS_gMaestraInfo gMaestraInfo, cfdv3_2.Comprobante comprobante, CLS_BitacoraInfo BitacoraInfo)
        {
            // A null log record is replaced by a local one so the catch and finally blocks can
            // write to it unconditionally. In that case the caller never sees those values.
            if (BitacoraInfo == null) BitacoraInfo = new CLS_BitacoraInfo();
            CLS_GeneralConfig_BAL GeneralConfigBAL = new CLS_GeneralConfig_BAL { ConnectionString = this.ConnectionString };
            // The configuration is consulted only for TipoFecha. That setting decides whether Año
            // and Mes describe the stamp date or the issue date.
            CLS_GeneralConfig_Info GeneralConfigInfo = GralConfig != null ? GralConfig : GeneralConfigBAL.GetGeneralConfigInfo();
            DateTime InvoiceDate = new DateTime();

            try
            {
                #region DEBE FUNCIONAR PARA CUALQUIER VERSION
                // Thrown inside the try, so even a missing comprobante gets its message copied to
                // the log record before the exception is rethrown as a plain Exception.
                if (comprobante == null) throw new Exception("No se recibió el objeto comprobante.");
                // A null serie is replaced by the empty string on the Comprobante object itself.
                // The caller's comprobante is therefore modified, and gMaestraInfo.Serie is never
                // null after the next assignments.
                comprobante.serie = comprobante.serie == null ? "" : comprobante.serie;

                // Version, type, serie and folio are copied first. If a later step throws, the
                // caller's object still carries these header values.
                gMaestraInfo.VersionCFDI = comprobante.version;
                // The enum name is lowercased because the grouping search below compares
                // TipoComprobante against the grouping's value with exact string equality.
                gMaestraInfo.TipoComprobante = comprobante.tipoDeComprobante.ToString().ToLower();
                gMaestraInfo.Serie = comprobante.serie;
                gMaestraInfo.Folio = comprobante.folio;

                #region FECHA DE TIMBRADO
                // The custom format %K yields an empty string when the parsed DateTime has Kind
                // Unspecified, which is what DateTime.Parse returns for text without an offset or
                // Z. Text with a zone is parsed again as a DateTimeOffset and stored in UTC, so
                // 12:00:00-05:00 becomes 17:00 UTC. Zoneless text is kept as written. A missing
                // table or row throws here.
                if (!String.IsNullOrEmpty(System.DateTime.Parse(ActualDataSet.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString()).ToString("%K")))
                    gMaestraInfo.FechaTimbrado = DateTimeOffset.Parse(ActualDataSet.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString()).UtcDateTime;
                else gMaestraInfo.FechaTimbrado = System.DateTime.Parse(ActualDataSet.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString());
                #endregion
                #region FECHA DE FACTURACION
                // The issue date from the fecha column of the Comprobante row gets the same zone
                // test. Zoned text is stored in UTC and zoneless text is kept unchanged, so both
                // dates follow one rule before InvoiceDate picks one of them.
                if (!String.IsNullOrEmpty(System.DateTime.Parse(ActualDataSet.Tables["Comprobante"].Rows[0]["fecha"].ToString()).ToString("%K")))
                    gMaestraInfo.FechaFacturacion = DateTimeOffset.Parse(ActualDataSet.Tables["Comprobante"].Rows[0]["fecha"].ToString()).UtcDateTime;
                else gMaestraInfo.FechaFacturacion = System.DateTime.Parse(ActualDataSet.Tables["Comprobante"].Rows[0]["fecha"].ToString());
                #endregion

                // Emisor and Receptor are dereferenced without checks, so a comprobante lacking
                // either node throws here and ends in the catch block.
                gMaestraInfo.RFCEmisor = comprobante.Emisor.rfc;
                gMaestraInfo.RFCReceptor = comprobante.Receptor.rfc;
                gMaestraInfo.Subtotal = Convert.ToDouble(comprobante.subTotal);
                gMaestraInfo.Total = Convert.ToDouble(comprobante.total);

                gMaestraInfo.Descuento = Convert.ToDouble(comprobante.descuento);
                // The UUID also names the log file in the finally block. A failure before this
                // line leaves FileName built from whatever uuid the caller's object already had.
                gMaestraInfo.uuid = ActualDataSet.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();

                // Iva becomes the sum of IVA transfers only. For example, transfers of IEPS 80 and
                // IVA 160 give Iva 160, and a document without IVA transfers keeps 0.
                gMaestraInfo.Iva = 0;
                if (comprobante.Impuestos.Traslados.Count > 0)
                {
                    foreach (cfdv3_2.ComprobanteImpuestosTraslado traslado in comprobante.Impuestos.Traslados)
                    {
                        if (traslado.impuesto == cfdv3_2.ComprobanteImpuestosTrasladoImpuesto.IVA)
                        {
                            gMaestraInfo.Iva += Convert.ToDouble(traslado.importe);
                        }
                    }
                }
                // A TipoFecha of exactly Fecha de Timbrado, empty or null selects the stamp date,
                // and any other value selects the issue date. For example, a null TipoFecha fails
                // string.Equals, passes IsNullOrEmpty and so uses FechaTimbrado. A value such as
                // Fecha de Facturación uses FechaFacturacion.
                InvoiceDate = string.Equals(GeneralConfigInfo.TipoFecha, "Fecha de Timbrado") ? Convert.ToDateTime(gMaestraInfo.FechaTimbrado) : string.IsNullOrEmpty(GeneralConfigInfo.TipoFecha) ? Convert.ToDateTime(gMaestraInfo.FechaTimbrado) : gMaestraInfo.FechaFacturacion;

                gMaestraInfo.RazonSocialEmisor = comprobante.Emisor.nombre;
                gMaestraInfo.RazonSocialReceptor = comprobante.Receptor.nombre;
                // Año and Mes both come from the chosen InvoiceDate, so they describe the same
                // date. Mes is the text GetMonthName returns for it.
                gMaestraInfo.Año = InvoiceDate.Year;
                gMaestraInfo.Mes = GetMonthName(InvoiceDate);

                // Missing optional header values are stored as empty strings rather than null,
                // like Serie above. FormaDePago, MetodoDePago and LugarExpedicion below follow the
                // same pattern.
                gMaestraInfo.Moneda = !String.IsNullOrEmpty(comprobante.Moneda) ? comprobante.Moneda : "";
                // The exchange rate defaults to 1 and is replaced only by a value that both passes
                // TryParse and converts, both in the current culture.
                gMaestraInfo.TipoDeCambio = 1;
                if (!String.IsNullOrEmpty(comprobante.TipoCambio))
                {
                    // The text NaN is rewritten to 1 first because double.TryParse can accept NaN
                    // as a number and would then store NaN. With this step, NaN gives 1, 17.5
                    // gives 17.5 and text that does not parse keeps the default 1. The rewrite is
                    // made on the caller's Comprobante.
                    if (comprobante.TipoCambio == "NaN")
                    {
                        comprobante.TipoCambio = "1";
                    }
                    var validNumeric = -1d;
                    if (double.TryParse(comprobante.TipoCambio, out validNumeric))
                    {
                        gMaestraInfo.TipoDeCambio = Convert.ToDouble(comprobante.TipoCambio);
                    }
                }

                gMaestraInfo.FormaDePago = !String.IsNullOrEmpty(comprobante.formaDePago) ? comprobante.formaDePago : "";
                gMaestraInfo.MetodoDePago = !String.IsNullOrEmpty(comprobante.metodoDePago) ? comprobante.metodoDePago : "";
                gMaestraInfo.LugarExpedicion = !String.IsNullOrEmpty(comprobante.LugarExpedicion) ? comprobante.LugarExpedicion : "";
                // The origin comes from the base class. It is used both for the grouping search
                // just below and for the Origen field of the log record in the finally block.
                gMaestraInfo.Origen = base.GetComprobanteOrigen(comprobante);

                // With a preloaded AgrupacionesList, the grouping is found in memory by matching
                // Origen, TipoComprobante and the exact name Sin clasificar, and the first match
                // wins. Without a list, one lookup per call is made through a new
                // CLS_AgrupacionesSAT_BAL.
                if (AgrupacionesList != null)
                {
                    CLS_AgrupacionesInfo noclassify = AgrupacionesList.Find(delegate (CLS_AgrupacionesInfo x)
                    { return (x.Origen == gMaestraInfo.Origen) && (x.TipoComprobante == gMaestraInfo.TipoComprobante) && (x.Nombre == "Sin clasificar"); });

                    if (noclassify != null)
                        gMaestraInfo.AgrupacionId = noclassify.Id;
                }
                else
                {
                    CLS_AgrupacionesSAT_BAL agrupacionesBAL = new CLS_AgrupacionesSAT_BAL();
                    gMaestraInfo.AgrupacionId = agrupacionesBAL.GetAgrupacionSinClasificar(gMaestraInfo.Origen, gMaestraInfo.TipoComprobante).Id;
                }

                // Set once the header fields are filled. The tax and complement steps below can
                // still throw, and the caller's object then keeps IsValid true together with the
                // header values, while the method itself ends with an exception.
                gMaestraInfo.IsValid = true;
                #endregion

                #region SET IMPUESTOS TRASLADADOS
                // The list is replaced, not cleared, so a list obtained earlier through
                // GetImpuestosTrasladados keeps the previous document's entries.
                ImpuestosTrasladados = new List<CLS_ImpuestosTrasladosInfo>();
                for (int i = 0; i < comprobante.Impuestos.Traslados.Count; i++)
                {
                    var impuesto = comprobante.Impuestos.Traslados[i].impuesto.ToString();
                    // Rate and amount go through their string form into float, which holds about
                    // seven significant digits. For example, an amount of 1234567.89 is stored as
                    // 1234568. Parsing uses the current culture.
                    var tasa = float.Parse(comprobante.Impuestos.Traslados[i].tasa.ToString());
                    var importe = float.Parse(comprobante.Impuestos.Traslados[i].importe.ToString());
                    CLS_ImpuestosTrasladosInfo ImpuestosTrasladosInfo = new CLS_ImpuestosTrasladosInfo();
                    // Id and IdComprobante are set to 0 on every entry. Nothing in this class
                    // assigns them afterwards.
                    ImpuestosTrasladosInfo.Id = 0;
                    ImpuestosTrasladosInfo.IdComprobante = 0;
                    ImpuestosTrasladosInfo.impuesto = impuesto;
                    ImpuestosTrasladosInfo.tasa = tasa;
                    ImpuestosTrasladosInfo.importe = importe;

                    ImpuestosTrasladados.Add(ImpuestosTrasladosInfo);
                }
                #endregion
                #region SET IMPUESTOS RETENIDOS
                // Retentions are copied in document order like the transfers, with the enum name
                // and the float amount but no rate.
                ImpuestosRetenidos = new List<CLS_ImpuestosRetencionesInfo>();
                for (int i = 0; i < comprobante.Impuestos.Retenciones.Count; i++)
                {
                    string impuesto = comprobante.Impuestos.Retenciones[i].impuesto.ToString();
                    var importe = float.Parse(comprobante.Impuestos.Retenciones[i].importe.ToString());

                    CLS_ImpuestosRetencionesInfo ImpuestosRetencionesInfo = new CLS_ImpuestosRetencionesInfo();
                    ImpuestosRetencionesInfo.Id = 0;
                    ImpuestosRetencionesInfo.IdComprobante = 0;
                    ImpuestosRetencionesInfo.impuesto = impuesto;
                    ImpuestosRetencionesInfo.importe = importe;

                    ImpuestosRetenidos.Add(ImpuestosRetencionesInfo);
                }
                #endregion

                #region SET PAGOS
                // 3.2 payments are not parsed. The list is still replaced so GetPagos returns an
                // empty list instead of the payments of an earlier 3.3 parse.
                Pagos = new List<CLS_PagoSATInfo>();
                #endregion

                #region SET COMERCIO EXTERIOR
                // Rebuilt on every call and left empty when the Complemento has no elements.
                ComercioExteriorList = new List<CLS_ComercioExteriorSATInfo>();
                if ((comprobante.Complemento.Any != null) && (comprobante.Complemento.Any.Count > 0))
                {
                    foreach (XmlElement element in comprobante.Complemento.Any)
                    {
                        // Only complements whose qualified name is exactly cce11:ComercioExterior
                        // are read. The match therefore depends on that prefix, and every other
                        // complement element is skipped.
                        if (element.Name == "cce11:ComercioExterior")
                        {
                            #region SE OBTIENEN LOS ATRIBUTOS DEL NODO COMERCIO EXTERIOR
                            ComercioExteriorMercancia = new List<CLS_MercanciaSATInfo>();
                            // A new record for each complement, so one document with two such
                            // complements yields two list entries.
                            ComercioExterior = new CLS_ComercioExteriorSATInfo();

                            foreach (XmlAttribute attr in element.Attributes)
                            {
                                // Attribute names are lowercased before matching, so
                                // CertificadoOrigen and certificadoorigen are read alike. Unknown
                                // attributes are ignored. The Convert calls use the current
                                // culture and throw on empty or non-numeric text, which aborts the
                                // whole parse through the catch.
                                switch (attr.Name.ToLower())
                                {
                                    case "certificadoorigen":
                                        ComercioExterior.CertificadoOrigen = Convert.ToInt32(attr.Value);
                                        break;
                                    case "clavedepedimento":
                                        ComercioExterior.ClaveDePedimento = attr.Value;
                                        break;
                                    case "incoterm":
                                        ComercioExterior.Incoterm = attr.Value;
                                        break;
                                    case "motivotraslado":
                                        ComercioExterior.MotivoTraslado = attr.Value;
                                        break;
                                    case "numcertificadoorigen":
                                        ComercioExterior.NumCertificadoOrigen = attr.Value;
                                        break;
                                    case "numeroexportadorconfiable":
                                        ComercioExterior.NumeroExportadorConfiable = attr.Value;
                                        break;
                                    case "subdivision":
                                        ComercioExterior.Subdivision = Convert.ToInt32(attr.Value);
                                        break;
                                    case "tipocambiousd":
                                        ComercioExterior.TipoCambioUSD = Convert.ToDecimal(attr.Value);
                                        break;
                                    case "tipooperacion":
                                        ComercioExterior.TipoOperacion = attr.Value;
                                        break;
                                    case "totalusd":
                                        ComercioExterior.TotalUSD = Convert.ToDecimal(attr.Value);
                                        break;
                                    case "version":
                                        ComercioExterior.Version = attr.Value;
                                        break;
                                    case "observaciones":
                                        ComercioExterior.Observaciones = attr.Value;
                                        break;
                                    default:
                                        break;
                                }
                            }
                            #endregion
                            #region SE OBTIENE EL NODO EMISOR DEL SUBNODO COMERCIO EXTERIOR
                            // GetElementsByTagName searches every descendant of the complement,
                            // not only its direct children. The Emisor is attached to
                            // ComercioExterior only inside the Domicilio attribute loop. An Emisor
                            // whose cce11:Domicilio child has no attributes, or that has no such
                            // child, does not reach ComercioExterior.Emisor, and with several
                            // Emisor nodes the last one attached is kept.
                            foreach (XmlNode emisor in element.GetElementsByTagName("cce11:Emisor"))
                            {
                                CLS_EmisorSATInfo emisorInfo = new CLS_EmisorSATInfo();
                                // Of the Emisor's own attributes only curp is taken, matched in
                                // lowercase.
                                foreach (XmlAttribute attr in emisor.Attributes)
                                {
                                    if (attr.Name.ToLower() == "curp")
                                    {
                                        emisorInfo.Curp = attr.Value;
                                    }
                                }
                                foreach (XmlNode domicilio in emisor.ChildNodes)
                                {
                                    // Only direct children named exactly cce11:Domicilio are read
                                    // for the address. Their attribute names are compared in
                                    // lowercase against the ten address fields, and other
                                    // attributes are ignored.
                                    if (domicilio.Name == "cce11:Domicilio")
                                    {
                                        foreach (XmlAttribute attr in domicilio.Attributes)
                                        {
                                            switch (attr.Name.ToLower())
                                            {
                                                case "calle":
                                                    emisorInfo.Domicilio.Calle = attr.Value;
                                                    break;
                                                case "numeroexterior":
                                                    emisorInfo.Domicilio.NumeroExterior = attr.Value;
                                                    break;
                                                case "numerointerior":
                                                    emisorInfo.Domicilio.NumeroInterior = attr.Value;
                                                    break;
                                                case "colonia":
                                                    emisorInfo.Domicilio.Colonia = attr.Value;
                                                    break;
                                                case "localidad":
                                                    emisorInfo.Domicilio.Localidad = attr.Value;
                                                    break;
                                                case "referencia":
                                                    emisorInfo.Domicilio.Referencia = attr.Value;
                                                    break;
                                                case "municipio":
                                                    emisorInfo.Domicilio.Municipio = attr.Value;
                                                    break;
                                                case "estado":
                                                    emisorInfo.Domicilio.Estado = attr.Value;
                                                    break;
                                                case "pais":
                                                    emisorInfo.Domicilio.Pais = attr.Value;
                                                    break;
                                                case "codigopostal":
                                                    emisorInfo.Domicilio.CodigoPostal = attr.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                            if (emisorInfo != null)
                                            {
                                                ComercioExterior.Emisor = emisorInfo;
                                            }
                                        }
                                    }
                                }
                            }
                            #endregion
                            #region SE OBTIENE EL NODO PROPIETARIO DEL SUBNODO COMERCIO EXTERIOR
                            // Each Propietario node found anywhere under the complement is read
                            // for NumRegIdTrib and ResidenciaFiscal, matched in lowercase.
                            foreach (XmlNode propietario in element.GetElementsByTagName("cce11:Propietario"))
                            {
                                CLS_PropietarioSATInfo propietarioInfo = new CLS_PropietarioSATInfo();
                                foreach (XmlAttribute attr in propietario.Attributes)
                                {
                                    switch (attr.Name.ToLower())
                                    {
                                        case "numregidtrib":
                                            propietarioInfo.NumRegIdTrib = attr.Value;
                                            break;
                                        case "residenciafiscal":
                                            propietarioInfo.ResidenciaFiscal = attr.Value;
                                            break;
                                        default:
                                            break;
                                    }
                                }
                            }
                            #endregion
                            #region SE OBTIENE EL NODO RECEPTOR DEL SUBNODO COMERCIO EXTERIOR
                            // Only curp and numregidtrib are taken from the Receptor node itself.
                            // With several Receptor nodes, each assignment replaces the previous
                            // one, so the last node wins.
                            foreach (XmlNode receptor in element.GetElementsByTagName("cce11:Receptor"))
                            {
                                CLS_ReceptorSATInfo receptorInfo = new CLS_ReceptorSATInfo();
                                foreach (XmlAttribute attr in receptor.Attributes)
                                {
                                    switch (attr.Name.ToLower())
                                    {
                                        case "curp":
                                            receptorInfo.Curp = attr.Value;
                                            break;
                                        case "numregidtrib":
                                            receptorInfo.NumRegIdTrib = attr.Value;
                                            break;
                                        default:
                                            break;
                                    }
                                }
                                ComercioExterior.Receptor = receptorInfo;
                                // Receptor is attached even without a Domicilio. Its address
                                // fields are filled below when a Domicilio is present.
                                foreach (XmlNode domicilio in receptor.ChildNodes)
                                {
                                    // Direct cce11:Domicilio children fill the receptor's address
                                    // fields, which are matched in lowercase. Re-assigning
                                    // ComercioExterior.Receptor inside the loop points to the same
                                    // receptorInfo object that was attached above.
                                    if (domicilio.Name == "cce11:Domicilio")
                                    {
                                        foreach (XmlAttribute attr in domicilio.Attributes)
                                        {
                                            switch (attr.Name.ToLower())
                                            {
                                                case "calle":
                                                    receptorInfo.Domicilio.Calle = attr.Value;
                                                    break;
                                                case "numeroexterior":
                                                    receptorInfo.Domicilio.NumeroExterior = attr.Value;
                                                    break;
                                                case "numerointerior":
                                                    receptorInfo.Domicilio.NumeroInterior = attr.Value;
                                                    break;
                                                case "colonia":
                                                    receptorInfo.Domicilio.Colonia = attr.Value;
                                                    break;
                                                case "localidad":
                                                    receptorInfo.Domicilio.Localidad = attr.Value;
                                                    break;
                                                case "referencia":
                                                    receptorInfo.Domicilio.Referencia = attr.Value;
                                                    break;
                                                case "municipio":
                                                    receptorInfo.Domicilio.Municipio = attr.Value;
                                                    break;
                                                case "estado":
                                                    receptorInfo.Domicilio.Estado = attr.Value;
                                                    break;
                                                case "pais":
                                                    receptorInfo.Domicilio.Pais = attr.Value;
                                                    break;
                                                case "codigopostal":
                                                    receptorInfo.Domicilio.CodigoPostal = attr.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                            if (receptorInfo != null)
                                            {
                                                ComercioExterior.Receptor = receptorInfo;
                                            }
                                        }
                                    }
                                }
                            }
                            #endregion
                            #region SE OBTIENE EL NODO DESTINATARIO DEL SUBNODO COMERCIO EXTERIOR
                            // Destinatario takes curp, numregidtrib, rfc and nombre. Like the
                            // Emisor, it is set on ComercioExterior only while attributes of a
                            // cce11:Domicilio child are being read, and the last Destinatario read
                            // wins.
                            foreach (XmlNode destinatario in element.GetElementsByTagName("cce11:Destinatario"))
                            {
                                CLS_DestinatarioSATInfo destinatarioInfo = new CLS_DestinatarioSATInfo();
                                foreach (XmlAttribute attr in destinatario.Attributes)
                                {
                                    switch (attr.Name.ToLower())
                                    {
                                        case "curp":
                                            destinatarioInfo.Curp = attr.Value;
                                            break;
                                        case "numregidtrib":
                                            destinatarioInfo.NumRegIdTrib = attr.Value;
                                            break;
                                        case "rfc":
                                            destinatarioInfo.Rfc = attr.Value;
                                            break;
                                        case "nombre":
                                            destinatarioInfo.Nombre = attr.Value;
                                            break;
                                        default:
                                            break;
                                    }
                                }
                                foreach (XmlNode domicilio in destinatario.ChildNodes)
                                {
                                    if (domicilio.Name == "cce11:Domicilio")
                                    {
                                        foreach (XmlAttribute attr in domicilio.Attributes)
                                        {
                                            switch (attr.Name.ToLower())
                                            {
                                                case "calle":
                                                    destinatarioInfo.Domicilio.Calle = attr.Value;
                                                    break;
                                                case "numeroexterior":
                                                    destinatarioInfo.Domicilio.NumeroExterior = attr.Value;
                                                    break;
                                                case "numerointerior":
                                                    destinatarioInfo.Domicilio.NumeroInterior = attr.Value;
                                                    break;
                                                case "colonia":
                                                    destinatarioInfo.Domicilio.Colonia = attr.Value;
                                                    break;
                                                case "localidad":
                                                    destinatarioInfo.Domicilio.Localidad = attr.Value;
                                                    break;
                                                case "referencia":
                                                    destinatarioInfo.Domicilio.Referencia = attr.Value;
                                                    break;
                                                case "municipio":
                                                    destinatarioInfo.Domicilio.Municipio = attr.Value;
                                                    break;
                                                case "estado":
                                                    destinatarioInfo.Domicilio.Estado = attr.Value;
                                                    break;
                                                case "pais":
                                                    destinatarioInfo.Domicilio.Pais = attr.Value;
                                                    break;
                                                case "codigopostal":
                                                    destinatarioInfo.Domicilio.CodigoPostal = attr.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                            if (destinatarioInfo != null)
                                            {
                                                ComercioExterior.Destinatario = destinatarioInfo;
                                            }
                                        }
                                    }
                                }
                            }
                            #endregion
                            #region SE OBTIENE EL NODO MERCANCIA DEL SUBNODO COMERCIO EXTERIOR
                            // Each Mercancia found under the complement becomes one entry in
                            // ComercioExterior.Mercancias. Its quantity and value attributes go
                            // through Convert.ToDecimal, so an empty or malformed value throws and
                            // aborts the whole parse.
                            foreach (XmlNode mercancia in element.GetElementsByTagName("cce11:Mercancia"))
                            {
                                CLS_MercanciaSATInfo mercanciaInfo = new CLS_MercanciaSATInfo();
                                foreach (XmlAttribute attr in mercancia.Attributes)
                                {
                                    switch (attr.Name.ToLower())
                                    {
                                        case "noidentificacion":
                                            mercanciaInfo.NoIdentificacion = attr.Value;
                                            break;
                                        case "fraccionarancelaria":
                                            mercanciaInfo.FraccionArancelaria = attr.Value;
                                            break;
                                        case "cantidadaduana":
                                            mercanciaInfo.CantidadAduana = Convert.ToDecimal(attr.Value);
                                            break;
                                        case "unidadaduana":
                                            mercanciaInfo.UnidadAduana = attr.Value;
                                            break;
                                        case "valorunitarioaduana":
                                            mercanciaInfo.ValorUnitarioAduana = Convert.ToDecimal(attr.Value);
                                            break;
                                        case "valordolares":
                                            mercanciaInfo.ValorDolares = Convert.ToDecimal(attr.Value);
                                            break;
                                        default:
                                            break;
                                    }
                                }
                                // Only direct cce11:DescripcionesEspecificas children are
                                // collected, one CLS_DescipcionEspecificaSATInfo each, in document
                                // order. Their marca, modelo, submodelo and numeroserie are
                                // matched in lowercase.
                                foreach (XmlNode DescripcionesEspecificas in mercancia.ChildNodes)
                                {
                                    if (DescripcionesEspecificas.Name == "cce11:DescripcionesEspecificas")
                                    {
                                        CLS_DescipcionEspecificaSATInfo DescripcionInfo = new CLS_DescipcionEspecificaSATInfo();
                                        foreach (XmlAttribute attr in DescripcionesEspecificas.Attributes)
                                        {
                                            switch (attr.Name.ToLower())
                                            {
                                                case "marca":
                                                    DescripcionInfo.Marca = attr.Value;
                                                    break;
                                                case "modelo":
                                                    DescripcionInfo.Modelo = attr.Value;
                                                    break;
                                                case "submodelo":
                                                    DescripcionInfo.SubModelo = attr.Value;
                                                    break;
                                                case "numeroserie":
                                                    DescripcionInfo.NumeroSerie = attr.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }
                                        mercanciaInfo.DescripcionesEspecificas.Add(DescripcionInfo);
                                    }
                                }
                                ComercioExterior.Mercancias.Add(mercanciaInfo);
                            }
                            #endregion
                            if (ComercioExterior != null)
                            {
                                ComercioExteriorList.Add(ComercioExterior);
                            }
                        }
                    }
                }
                #endregion
            }
            catch (Exception e)
            {
                // The message is copied to the log record and then a plain Exception with only
                // that message is thrown, so callers lose the original type and stack. The full
                // times written here are overwritten by the finally block that runs next.
                BitacoraInfo.Message = e.Message;
                BitacoraInfo.FechaDeEvento = DateTime.Now;
                BitacoraInfo.FechaImportacion = DateTime.Now;
                throw new Exception(e.Message);
            }
            finally
            {
                // Runs after success and failure alike. FileName and FullFileName are both the
                // UUID plus .xml. If no UUID was ever set, both become .xml, because String.Format
                // writes a null argument as empty text.
                BitacoraInfo.FileName = String.Format("{0}.xml", gMaestraInfo.uuid);
                // Both log dates end up truncated to today's midnight, replacing the full times
                // the catch block wrote. FechaDeEvento is truncated a few lines below.
                BitacoraInfo.FechaImportacion = DateTime.Now.Date;
                // gMaestraInfo.XML is not filled by this method. The log stores whatever text the
                // caller put there, or the fixed message when it is empty or null.
                BitacoraInfo.XML = string.IsNullOrEmpty(gMaestraInfo.XML) ? "No se reconoce como archivo válido" : gMaestraInfo.XML;
                BitacoraInfo.FullFileName = String.Format("{0}.xml", gMaestraInfo.uuid);
                // An empty origin, for example when the parse failed before Origen was set, is
                // logged as Desconocido.
                BitacoraInfo.Origen = string.IsNullOrEmpty(gMaestraInfo.Origen) ? "Desconocido" : gMaestraInfo.Origen;
                BitacoraInfo.FechaDeEvento = DateTime.Now.Date;
                // Web imports are logged with user Desconocido and event Importación Web. Other
                // imports read gUsuario.Login, so that global user must be set when IsWebImporting
                // is false.
                BitacoraInfo.Usuario = IsWebImporting ? "Desconocido" : gUsuario.Login;
                BitacoraInfo.Evento = IsWebImporting ? "Importación Web" : "Importación";
            }
            return gMaestraInfo;
        }

        public string getTipoComprobante(string tipo)
        {
            string tipoComprobante = "";
            switch (tipo.ToUpper())
            {
                case "P":
                    tipoComprobante = "pago";
                    break;
                case "I":
                    tipoComprobante = "ingreso";
                    break;
                case "E":
                    tipoComprobante = "egreso";
                    break;
                case "T":
                    tipoComprobante = "traslado";
                    break;
                case "N": //compatibilidad regimen de salarios
                    tipoComprobante = "egreso";
                    break;
                default:
                    tipoComprobante = tipo.ToLower();
                    break;
            }
            return tipoComprobante;
        }


        /// <summary>
        /// Version 3.3 counterpart of GetXMLInfo. It has the same ActualDataSet precondition, date
        /// rules, grouping search and log handling. In addition, tax codes 001, 002 and 003 are
        /// translated to ISR, IVA and IEPS, exempt transfers get rate 0, a zero header discount is
        /// recomputed from the concepts, and payments inside non-stamp complements are parsed into
        /// Pagos. The same gMaestraInfo object is returned.
        /// </summary>
        public CLS_gMaestraInfo GetXMLInfo3_3(CLS_gMaestraInfo gMaestraInfo, cfdv3_3.Comprobante comprobante, CLS_BitacoraInfo BitacoraInfo)
        {
            // As in GetXMLInfo, a null log record is replaced locally so the catch and finally
            // blocks can write to it. The caller then cannot see the result.
            if (BitacoraInfo == null) BitacoraInfo = new CLS_BitacoraInfo();
            CLS_GeneralConfig_BAL GeneralConfigBAL = new CLS_GeneralConfig_BAL { ConnectionString = this.ConnectionString };
            CLS_GeneralConfig_Info GeneralConfigInfo = GralConfig != null ? GralConfig : GeneralConfigBAL.GetGeneralConfigInfo();
            DateTime InvoiceDate = new DateTime();

            try
            {
                #region DEBE FUNCIONAR PARA CUALQUIER VERSION
                // Thrown inside the try, so the log record receives this message before the plain
                // Exception reaches the caller.
                if (comprobante == null)
                    throw new Exception("No se recibió el objeto comprobante.");

                // A null Serie is replaced by the empty string on the caller's Comprobante, so
                // gMaestraInfo.Serie is never null.
                comprobante.Serie = comprobante.Serie == null ? "" : comprobante.Serie;

                gMaestraInfo.VersionCFDI = comprobante.Version;
                gMaestraInfo.TipoComprobante = getTipoComprobante(comprobante.TipoDeComprobante.ToString());
                gMaestraInfo.Serie = comprobante.Serie;
                gMaestraInfo.Folio = comprobante.Folio;

                #region FECHA DE TIMBRADO
                // Same zone test as in GetXMLInfo: stamp text with an offset or Z is stored in
                // UTC, and zoneless text is kept as written.
                if (!String.IsNullOrEmpty(System.DateTime.Parse(ActualDataSet.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString()).ToString("%K")))
                    gMaestraInfo.FechaTimbrado = DateTimeOffset.Parse(ActualDataSet.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString()).UtcDateTime;
                else gMaestraInfo.FechaTimbrado = System.DateTime.Parse(ActualDataSet.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString());
                #endregion
                #region FECHA DE FACTURACION
                // The issue date from the fecha column follows the same rule. Its column name must
                // match the casing of the table that ActualDataSet produced.
                if (!String.IsNullOrEmpty(System.DateTime.Parse(ActualDataSet.Tables["Comprobante"].Rows[0]["fecha"].ToString()).ToString("%K")))
                    gMaestraInfo.FechaFacturacion = DateTimeOffset.Parse(ActualDataSet.Tables["Comprobante"].Rows[0]["fecha"].ToString()).UtcDateTime;
                else gMaestraInfo.FechaFacturacion = System.DateTime.Parse(ActualDataSet.Tables["Comprobante"].Rows[0]["fecha"].ToString());
                #endregion

                gMaestraInfo.RFCEmisor = comprobante.Emisor.Rfc;
                gMaestraInfo.RFCReceptor = comprobante.Receptor.Rfc;
                gMaestraInfo.Subtotal = Convert.ToDouble(comprobante.SubTotal);
                gMaestraInfo.Total = Convert.ToDouble(comprobante.Total);
                gMaestraInfo.Descuento = Convert.ToDouble(comprobante.Descuento);
                // The UUID is read from ActualDataSet rather than from the typed Comprobante, so
                // the stamp row must belong to the same document that IsValid loaded.
                gMaestraInfo.uuid = ActualDataSet.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();

                gMaestraInfo.Iva = 0;
                // Only transfers with tax code 002 add to Iva. For example, 002 with 160 and 003
                // with 80 give Iva 160, and no 002 transfer leaves 0.
                if (comprobante.Impuestos.Traslados.Count > 0)
                {
                    foreach (cfdv3_3.ComprobanteImpuestosTraslado traslado in comprobante.Impuestos.Traslados)
                    {
                        if (traslado.Impuesto.ToString() == "002")
                        {
                            gMaestraInfo.Iva += Convert.ToDouble(traslado.Importe);
                        }
                    }
                }
                // Same date choice as for 3.2: a TipoFecha of Fecha de Timbrado, empty or null
                // uses the stamp date, and anything else uses the issue date.
                InvoiceDate = string.Equals(GeneralConfigInfo.TipoFecha, "Fecha de Timbrado") ? Convert.ToDateTime(gMaestraInfo.FechaTimbrado) : string.IsNullOrEmpty(GeneralConfigInfo.TipoFecha) ? Convert.ToDateTime(gMaestraInfo.FechaTimbrado) : gMaestraInfo.FechaFacturacion;

                gMaestraInfo.RazonSocialEmisor = comprobante.Emisor.Nombre;
                gMaestraInfo.RazonSocialReceptor = comprobante.Receptor.Nombre;
                gMaestraInfo.Año = InvoiceDate.Year;
                // Año and Mes come from the same InvoiceDate, with Mes taken from the base class's
                // GetMonthName.
                gMaestraInfo.Mes = base.GetMonthName(InvoiceDate);

                gMaestraInfo.Moneda = !String.IsNullOrEmpty(comprobante.Moneda) ? comprobante.Moneda : "";
                gMaestraInfo.TipoDeCambio = 1;
                // The rate is taken only when the text form of TipoCambio parses as a double in
                // the current culture. Otherwise the default 1 set above stays.
                if (!string.IsNullOrEmpty(comprobante.TipoCambio.ToString()))
                {
                    if (double.TryParse(comprobante.TipoCambio.ToString(), out double validNumeric))
                    {
                        gMaestraInfo.TipoDeCambio = Convert.ToDouble(comprobante.TipoCambio);
                    }
                }

                gMaestraInfo.FormaDePago = !String.IsNullOrEmpty(comprobante.FormaPago) ? comprobante.FormaPago : "";
                gMaestraInfo.MetodoDePago = !String.IsNullOrEmpty(comprobante.MetodoPago) ? comprobante.MetodoPago : "";
                gMaestraInfo.LugarExpedicion = !String.IsNullOrEmpty(comprobante.LugarExpedicion) ? comprobante.LugarExpedicion : "";
                // The origin uses the 3.3 helper of the base class and feeds both the grouping
                // search and the log record.
                gMaestraInfo.Origen = base.GetComprobanteOrigen3_3(comprobante);

                // The grouping is matched by exact Origen, the lowercase type word and the name
                // Sin clasificar. Without a match, AgrupacionId stays as the caller left it.
                if (AgrupacionesList != null)
                {
                    CLS_AgrupacionesInfo noclassify = AgrupacionesList.Find(delegate (CLS_AgrupacionesInfo x)
                    { return (x.Origen == gMaestraInfo.Origen) && (x.TipoComprobante == gMaestraInfo.TipoComprobante) && (x.Nombre == "Sin clasificar"); });

                    if (noclassify != null)
                        gMaestraInfo.AgrupacionId = noclassify.Id;
                }
                else
                {
                    // Without a preloaded list, one database lookup is made per call. A null
                    // result leaves AgrupacionId unchanged instead of failing.
                    CLS_AgrupacionesSAT_BAL agrupacionesBAL = new CLS_AgrupacionesSAT_BAL();
                    var agrupacionSinClasificar = new CLS_AgrupacionesInfo();
                    agrupacionSinClasificar = agrupacionesBAL.GetAgrupacionSinClasificar(gMaestraInfo.Origen, gMaestraInfo.TipoComprobante);
                    if (agrupacionSinClasificar != null)
                    {
                        gMaestraInfo.AgrupacionId = agrupacionSinClasificar.Id;
                    }
                }
                gMaestraInfo.IsValid = true;
                #endregion

                #region SET IMPUESTOS TRASLADADOS
                // The transfer list is replaced and filled in document order. The code 001 becomes
                // ISR, 002 becomes IVA and 003 becomes IEPS, and any other code leaves impuesto as
                // the empty string.
                ImpuestosTrasladados = new List<CLS_ImpuestosTrasladosInfo>();
                for (int i = 0; i < comprobante.Impuestos.Traslados.Count; i++)
                {
                    string impuesto = "";
                    switch (comprobante.Impuestos.Traslados[i].Impuesto.ToString())
                    {
                        case "001":
                            impuesto = "ISR";
                            break;
                        case "002":
                            impuesto = "IVA";
                            break;
                        case "003":
                            impuesto = "IEPS";
                            break;
                    }
                    float tasa;
                    var tipoFactor = comprobante.Impuestos.Traslados[i].TipoFactor.ToString();
                    // A factor of Exento, compared ignoring case, gets rate 0 without reading
                    // TasaOCuota. Every other factor parses TasaOCuota through its string form in
                    // the current culture, so 0.160000 becomes 0.16.
                    if (tipoFactor.ToUpper() != "EXENTO")
                    {
                        tasa = float.Parse(comprobante.Impuestos.Traslados[i].TasaOCuota.ToString());
                    }
                    else
                    {
                        tasa = 0;
                    }

                    var importe = float.Parse(comprobante.Impuestos.Traslados[i].Importe.ToString());
                    CLS_ImpuestosTrasladosInfo ImpuestosTrasladosInfo = new CLS_ImpuestosTrasladosInfo();
                    ImpuestosTrasladosInfo.Id = 0;
                    ImpuestosTrasladosInfo.IdComprobante = 0;
                    ImpuestosTrasladosInfo.impuesto = impuesto;
                    ImpuestosTrasladosInfo.tasa = tasa;
                    ImpuestosTrasladosInfo.importe = importe;
                    // The factor text is stored beside the rate, so a 0 that comes from Exento can
                    // be told apart from a stated rate of 0.
                    ImpuestosTrasladosInfo.tipoFactor = tipoFactor;
                    ImpuestosTrasladados.Add(ImpuestosTrasladosInfo);
                }
                #endregion
                #region SET IMPUESTOS RETENIDOS
                // Retentions use the same code translation, where an unknown code gives the empty
                // string, and keep only the float amount.
                ImpuestosRetenidos = new List<CLS_ImpuestosRetencionesInfo>();
                for (int i = 0; i < comprobante.Impuestos.Retenciones.Count; i++)
                {
                    string impuesto = "";
                    switch (comprobante.Impuestos.Retenciones[i].Impuesto.ToString())
                    {
                        case "001":
                            impuesto = "ISR";
                            break;
                        case "002":
                            impuesto = "IVA";
                            break;
                        case "003":
                            impuesto = "IEPS";
                            break;
                    }
                    var importe = float.Parse(comprobante.Impuestos.Retenciones[i].Importe.ToString());

                    CLS_ImpuestosRetencionesInfo ImpuestosRetencionesInfo = new CLS_ImpuestosRetencionesInfo();
                    ImpuestosRetencionesInfo.Id = 0;
                    ImpuestosRetencionesInfo.IdComprobante = 0;
                    ImpuestosRetencionesInfo.impuesto = impuesto;
                    ImpuestosRetencionesInfo.importe = importe;

                    ImpuestosRetenidos.Add(ImpuestosRetencionesInfo);
                }
                //SE CONSIDERA DESCUENTO PARA LOS CASOS DOBLE DE COMPROBANTES CON SALARIOS QUE NO REGISTRA EL NODO DESCUENTO
                if (gMaestraInfo.Descuento == 0)
                {
                    // Each concept's Descuento is added to the header discount. For example,
                    // concepts with 10 and 5.5 give 15.5. The loop runs only when the header value
                    // converted to exactly 0.
                    for (int i = 0; i < comprobante.Conceptos.Count; i++)
                    {
                        gMaestraInfo.Descuento = gMaestraInfo.Descuento + Convert.ToDouble(comprobante.Conceptos[i].Descuento);
                    }
                }
                #endregion

                #region SET PAGOS
                Pagos = new List<CLS_PagoSATInfo>();
                // Payments are looked for in every complement element whose prefix is not tfd or
                // registrofiscal, using an exact, case-sensitive comparison. For a prefix p,
                // descendants named p:Pago are searched, and if none match, unprefixed Pago is
                // tried. A complement without payments, such as a foreign-trade one, contributes
                // nothing.
                if ((comprobante.Complemento.Any != null) && (comprobante.Complemento.Any.Count > 0))
                {
                    string[] keywords = { "tfd", "registrofiscal" };
                    var prefijo = "";
                    foreach (XmlElement element in comprobante.Complemento.Any)
                    {
                        prefijo = element.Prefix;
                        if (!keywords.Contains(prefijo))
                        {
                            // A non-empty prefix gets its colon here, and an empty prefix stays
                            // empty, so all later name tests are plain prefix-plus-name
                            // comparisons.
                            if (prefijo != "")
                            {
                                prefijo = prefijo + ":";
                            }
                            else
                            {
                                prefijo = "";
                            }
                            CLS_PagoSATInfo PagoInfo;
                            XmlNodeList lista = element.GetElementsByTagName(prefijo + "Pago");
                            if (lista.Count == 0)
                                lista = element.GetElementsByTagName("Pago");
                            foreach (XmlNode pago in lista)
                            {
                                PagoInfo = new CLS_PagoSATInfo();
                                // Payment attributes are matched in lowercase and kept as strings.
                                // Amounts, dates and rates are therefore not validated or
                                // converted here.
                                foreach (XmlAttribute attr in pago.Attributes)
                                {
                                    switch (attr.Name.ToLower())
                                    {
                                        case "fechapago":
                                            PagoInfo.FechaPago = attr.Value;
                                            break;
                                        case "formadepagop":
                                            PagoInfo.FormaDePagoP = attr.Value;
                                            break;
                                        case "monedap":
                                            PagoInfo.MonedaP = attr.Value;
                                            break;
                                        case "tipocambiop":
                                            PagoInfo.TipoCambioP = attr.Value;
                                            break;
                                        case "monto":
                                            PagoInfo.Monto = attr.Value;
                                            break;
                                        case "numoperacion":
                                            PagoInfo.NumOperacion = attr.Value;
                                            break;
                                        case "rfcemisorctaord":
                                            PagoInfo.RfcEmisorCtaOrd = attr.Value;
                                            break;
                                        case "nombancoordext":
                                            PagoInfo.NomBancoOrdExt = attr.Value;
                                            break;
                                        case "ctaordenante":
                                            PagoInfo.CtaOrdenante = attr.Value;
                                            break;
                                        case "rfcemisorctaben":
                                            PagoInfo.RfcEmisorCtaBen = attr.Value;
                                            break;
                                        case "ctabeneficiario":
                                            PagoInfo.CtaBeneficiario = attr.Value;
                                            break;
                                        case "tipocadpago":
                                            PagoInfo.TipoCadPago = attr.Value;
                                            break;
                                        case "certpago":
                                            PagoInfo.CertPago = attr.Value;
                                            break;
                                        case "cadpago":
                                            PagoInfo.CadPago = attr.Value;
                                            break;
                                        case "sellopago":
                                            PagoInfo.SelloPago = attr.Value;
                                            break;
                                        default:
                                            break;
                                    }
                                }
                                // Each Pago gets its own document and tax lists, while the static
                                // DoctosRelacionados and ImpuestosPago are replaced per Pago. The
                                // assignments compile only because the SAT info types convert to
                                // the Facturak entity types of these lists.
                                PagoInfo.Documentos = new List<LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DoctoRelacionado>();
                                DoctosRelacionados = new List<CLS_DoctoRelacionadoSATInfo>();
                                foreach (XmlNode doctoRelacionado in pago.ChildNodes)
                                {
                                    // Related documents are direct children named either with the
                                    // prefix or without it. IdDocumento is trimmed of surrounding
                                    // whitespace, and the other values are kept as written.
                                    if ((doctoRelacionado.Name == prefijo + "DoctoRelacionado") || (doctoRelacionado.Name == "DoctoRelacionado"))
                                    {
                                        CLS_DoctoRelacionadoSATInfo DoctosRelacionadosInfo = new CLS_DoctoRelacionadoSATInfo();
                                        foreach (XmlAttribute attr in doctoRelacionado.Attributes)
                                        {
                                            switch (attr.Name.ToLower())
                                            {
                                                case "iddocumento":
                                                    DoctosRelacionadosInfo.IdDocumento = Convert.ToString(attr.Value).Trim();
                                                    break;
                                                case "serie":
                                                    DoctosRelacionadosInfo.Serie = attr.Value;
                                                    break;
                                                case "folio":
                                                    DoctosRelacionadosInfo.Folio = attr.Value;
                                                    break;
                                                case "monedadr":
                                                    DoctosRelacionadosInfo.MonedaDR = attr.Value;
                                                    break;
                                                case "tipocambiodr":
                                                    DoctosRelacionadosInfo.TipoCambioDR = attr.Value;
                                                    break;
                                                case "metododepagodr":
                                                    DoctosRelacionadosInfo.MetodoDePagoDR = attr.Value;
                                                    break;
                                                case "numparcialidad":
                                                    DoctosRelacionadosInfo.NumParcialidad = attr.Value;
                                                    break;
                                                case "impsaldoant":
                                                    DoctosRelacionadosInfo.ImpSaldoAnt = attr.Value;
                                                    break;
                                                case "imppagado":
                                                    DoctosRelacionadosInfo.ImpPagado = attr.Value;
                                                    break;
                                                case "impsaldoinsoluto":
                                                    DoctosRelacionadosInfo.ImpSaldoInsoluto = attr.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }
                                        // Each related document is added both to its own payment
                                        // and to the static list for the current Pago.
                                        PagoInfo.Documentos.Add(DoctosRelacionadosInfo);
                                        DoctosRelacionados.Add(DoctosRelacionadosInfo);
                                    }
                                }
                                PagoInfo.Impuestos = new List<LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Impuestos>();
                                ImpuestosPago = new List<CLS_ImpuestosSATInfo>();
                                foreach (XmlNode doctoRelacionado in pago.ChildNodes)
                                {
                                    // Tax groups are direct children named exactly with the prefix
                                    // plus Impuestos. Their two total attributes are kept as text.
                                    if (doctoRelacionado.Name == prefijo + "Impuestos")
                                    {
                                        CLS_ImpuestosSATInfo ImpuestosInfo = new CLS_ImpuestosSATInfo();
                                        foreach (XmlAttribute attr in doctoRelacionado.Attributes)
                                        {
                                            switch (attr.Name.ToLower())
                                            {
                                                case "totalimpuestosretenidos":
                                                    ImpuestosInfo.TotalImpuestosRetenidos = attr.Value;
                                                    break;
                                                case "totalimpuestostrasladados":
                                                    ImpuestosInfo.TotalImpuestosTrasladados = attr.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }
                                        if (doctoRelacionado.HasChildNodes)
                                        {
                                            ImpuestosInfo.Retenciones = new List<LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Retencion>();
                                            foreach (XmlNode Retencion in doctoRelacionado.SelectNodes("*/*"))
                                            {
                                                if ((Retencion.Name == prefijo + "Retencion"))
                                                {
                                                    CLS_RetencionSATInfo RetencionInfo = new CLS_RetencionSATInfo();
                                                    foreach (XmlAttribute attr in Retencion.Attributes)
                                                    {
                                                        switch (attr.Name.ToLower())
                                                        {
                                                            case "impuesto":
                                                                // Codes 001, 002 and 003 are translated to ISR, IVA
                                                                // and IEPS. Any other code leaves Impuesto unset on
                                                                // this retention.
                                                                switch (attr.Value.ToString())
                                                                {
                                                                    case "001":
                                                                        RetencionInfo.Impuesto = "ISR";
                                                                        break;
                                                                    case "002":
                                                                        RetencionInfo.Impuesto = "IVA";
                                                                        break;
                                                                    case "003":
                                                                        RetencionInfo.Impuesto = "IEPS";
                                                                        break;
                                                                }
                                                                break;
                                                            case "importe":
                                                                RetencionInfo.Importe = attr.Value;
                                                                break;
                                                            default:
                                                                break;
                                                        }
                                                    }
                                                    ImpuestosInfo.Retenciones.Add(RetencionInfo);
                                                }
                                            }
                                        }
                                        if (doctoRelacionado.HasChildNodes)
                                        {
                                            ImpuestosInfo.Traslados = new List<LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Traslado>();
                                            // Transfers come from the same grandchildren, filtered
                                            // by prefix plus Traslado. They keep TipoFactor and
                                            // TasaOCuota as text beside the translated code and
                                            // the amount.
                                            foreach (XmlNode Traslado in doctoRelacionado.SelectNodes("*/*"))
                                            {
                                                if ((Traslado.Name == prefijo + "Traslado"))
                                                {
                                                    CLS_TrasladoSATInfo TrasladoInfo = new CLS_TrasladoSATInfo();
                                                    foreach (XmlAttribute attr in Traslado.Attributes)
                                                    {
                                                        switch (attr.Name.ToLower())
                                                        {
                                                            case "impuesto":
                                                                switch (attr.Value.ToString())
                                                                {
                                                                    case "001":
                                                                        TrasladoInfo.Impuesto = "ISR";
                                                                        break;
                                                                    case "002":
                                                                        TrasladoInfo.Impuesto = "IVA";
                                                                        break;
                                                                    case "003":
                                                                        TrasladoInfo.Impuesto = "IEPS";
                                                                        break;
                                                                }
                                                                break;
                                                            case "importe":
                                                                TrasladoInfo.Importe = attr.Value;
                                                                break;
                                                            case "tipofactor":
                                                                TrasladoInfo.TipoFactor = attr.Value;
                                                                break;
                                                            case "tasaocuota":
                                                                TrasladoInfo.TasaOCuota = attr.Value;
                                                                break;
                                                            default:
                                                                break;
                                                        }
                                                    }
                                                    ImpuestosInfo.Traslados.Add(TrasladoInfo);
                                                }
                                            }
                                        }
                                        // Each group is added both to its own payment and to the
                                        // static ImpuestosPago of the current Pago.
                                        PagoInfo.Impuestos.Add(ImpuestosInfo);
                                        ImpuestosPago.Add(ImpuestosInfo);
                                    }
                                }
                                // A payment is added only after all of its documents and tax
                                // groups have been read, so its lists are complete when it enters
                                // Pagos.
                                Pagos.Add(PagoInfo);
                            }
                        }
                    }
                }
                #endregion

                #region SET COMERCIO EXTERIOR
                // Foreign-trade complements are read exactly as in GetXMLInfo. The list is rebuilt
                // independently of the payment scan above, so a document can fill both.
                ComercioExteriorList = new List<CLS_ComercioExteriorSATInfo>();
                if ((comprobante.Complemento.Any != null) && (comprobante.Complemento.Any.Count > 0))
                {
                    foreach (XmlElement element in comprobante.Complemento.Any)
                    {
                        // The match needs the exact qualified name cce11:ComercioExterior. Each
                        // match produces its own record and list entry.
                        if (element.Name == "cce11:ComercioExterior")
                        {
                            #region SE OBTIENEN LOS ATRIBUTOS DEL NODO COMERCIO EXTERIOR
                            ComercioExteriorMercancia = new List<CLS_MercanciaSATInfo>();
                            ComercioExterior = new CLS_ComercioExteriorSATInfo();
                            foreach (XmlAttribute attr in element.Attributes)
                            {
                                // Attribute names are compared in lowercase. CertificadoOrigen,
                                // Subdivision, TipoCambioUSD and TotalUSD go through Convert in
                                // the current culture and throw on text that does not convert.
                                switch (attr.Name.ToLower())
                                {
                                    case "certificadoorigen":
                                        ComercioExterior.CertificadoOrigen = Convert.ToInt32(attr.Value);
                                        break;
                                    case "clavedepedimento":
                                        ComercioExterior.ClaveDePedimento = attr.Value;
                                        break;
                                    case "incoterm":
                                        ComercioExterior.Incoterm = attr.Value;
                                        break;
                                    case "motivotraslado":
                                        ComercioExterior.MotivoTraslado = attr.Value;
                                        break;
                                    case "numcertificadoorigen":
                                        ComercioExterior.NumCertificadoOrigen = attr.Value;
                                        break;
                                    case "numeroexportadorconfiable":
                                        ComercioExterior.NumeroExportadorConfiable = attr.Value;
                                        break;
                                    case "subdivision":
                                        ComercioExterior.Subdivision = Convert.ToInt32(attr.Value);
                                        break;
                                    case "tipocambiousd":
                                        ComercioExterior.TipoCambioUSD = Convert.ToDecimal(attr.Value);
                                        break;
                                    case "tipooperacion":
                                        ComercioExterior.TipoOperacion = attr.Value;
                                        break;
                                    case "totalusd":
                                        ComercioExterior.TotalUSD = Convert.ToDecimal(attr.Value);
                                        break;
                                    case "version":
                                        ComercioExterior.Version = attr.Value;
                                        break;
                                    case "observaciones":
                                        ComercioExterior.Observaciones = attr.Value;
                                        break;
                                    default:
                                        break;
                                }
                            }
                            #endregion
                            #region SE OBTIENE EL NODO EMISOR DEL SUBNODO COMERCIO EXTERIOR
                            // The Emisor is again set on ComercioExterior only while attributes of
                            // a cce11:Domicilio child are read. Its curp is matched in lowercase.
                            foreach (XmlNode emisor in element.GetElementsByTagName("cce11:Emisor"))
                            {
                                CLS_EmisorSATInfo emisorInfo = new CLS_EmisorSATInfo();
                                foreach (XmlAttribute attr in emisor.Attributes)
                                {
                                    if (attr.Name.ToLower() == "curp")
                                    {
                                        emisorInfo.Curp = attr.Value;
                                    }
                                }
                                foreach (XmlNode domicilio in emisor.ChildNodes)
                                {
                                    if (domicilio.Name == "cce11:Domicilio")
                                    {
                                        foreach (XmlAttribute attr in domicilio.Attributes)
                                        {
                                            switch (attr.Name.ToLower())
                                            {
                                                case "calle":
                                                    emisorInfo.Domicilio.Calle = attr.Value;
                                                    break;
                                                case "numeroexterior":
                                                    emisorInfo.Domicilio.NumeroExterior = attr.Value;
                                                    break;
                                                case "numerointerior":
                                                    emisorInfo.Domicilio.NumeroInterior = attr.Value;
                                                    break;
                                                case "colonia":
                                                    emisorInfo.Domicilio.Colonia = attr.Value;
                                                    break;
                                                case "localidad":
                                                    emisorInfo.Domicilio.Localidad = attr.Value;
                                                    break;
                                                case "referencia":
                                                    emisorInfo.Domicilio.Referencia = attr.Value;
                                                    break;
                                                case "municipio":
                                                    emisorInfo.Domicilio.Municipio = attr.Value;
                                                    break;
                                                case "estado":
                                                    emisorInfo.Domicilio.Estado = attr.Value;
                                                    break;
                                                case "pais":
                                                    emisorInfo.Domicilio.Pais = attr.Value;
                                                    break;
                                                case "codigopostal":
                                                    emisorInfo.Domicilio.CodigoPostal = attr.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                            if (emisorInfo != null)
                                            {
                                                ComercioExterior.Emisor = emisorInfo;
                                            }
                                        }
                                    }
                                }
                            }
                            #endregion
                            #region SE OBTIENE EL NODO PROPIETARIO DEL SUBNODO COMERCIO EXTERIOR
                            // Propietario nodes anywhere under the complement are read for
                            // NumRegIdTrib and ResidenciaFiscal.
                            foreach (XmlNode propietario in element.GetElementsByTagName("cce11:Propietario"))
                            {
                                CLS_PropietarioSATInfo propietarioInfo = new CLS_PropietarioSATInfo();
                                foreach (XmlAttribute attr in propietario.Attributes)
                                {
                                    switch (attr.Name.ToLower())
                                    {
                                        case "numregidtrib":
                                            propietarioInfo.NumRegIdTrib = attr.Value;
                                            break;
                                        case "residenciafiscal":
                                            propietarioInfo.ResidenciaFiscal = attr.Value;
                                            break;
                                        default:
                                            break;
                                    }
                                }
                            }
                            #endregion
                            #region SE OBTIENE EL NODO RECEPTOR DEL SUBNODO COMERCIO EXTERIOR
                            // The receptor is attached right after its own curp and numregidtrib
                            // are read, so it is present even without an address. Direct
                            // cce11:Domicilio children then fill its address.
                            foreach (XmlNode receptor in element.GetElementsByTagName("cce11:Receptor"))
                            {
                                CLS_ReceptorSATInfo receptorInfo = new CLS_ReceptorSATInfo();
                                foreach (XmlAttribute attr in receptor.Attributes)
                                {
                                    switch (attr.Name.ToLower())
                                    {
                                        case "curp":
                                            receptorInfo.Curp = attr.Value;
                                            break;
                                        case "numregidtrib":
                                            receptorInfo.NumRegIdTrib = attr.Value;
                                            break;
                                        default:
                                            break;
                                    }
                                }
                                ComercioExterior.Receptor = receptorInfo;
                                foreach (XmlNode domicilio in receptor.ChildNodes)
                                {
                                    if (domicilio.Name == "cce11:Domicilio")
                                    {
                                        foreach (XmlAttribute attr in domicilio.Attributes)
                                        {
                                            switch (attr.Name.ToLower())
                                            {
                                                case "calle":
                                                    receptorInfo.Domicilio.Calle = attr.Value;
                                                    break;
                                                case "numeroexterior":
                                                    receptorInfo.Domicilio.NumeroExterior = attr.Value;
                                                    break;
                                                case "numerointerior":
                                                    receptorInfo.Domicilio.NumeroInterior = attr.Value;
                                                    break;
                                                case "colonia":
                                                    receptorInfo.Domicilio.Colonia = attr.Value;
                                                    break;
                                                case "localidad":
                                                    receptorInfo.Domicilio.Localidad = attr.Value;
                                                    break;
                                                case "referencia":
                                                    receptorInfo.Domicilio.Referencia = attr.Value;
                                                    break;
                                                case "municipio":
                                                    receptorInfo.Domicilio.Municipio = attr.Value;
                                                    break;
                                                case "estado":
                                                    receptorInfo.Domicilio.Estado = attr.Value;
                                                    break;
                                                case "pais":
                                                    receptorInfo.Domicilio.Pais = attr.Value;
                                                    break;
                                                case "codigopostal":
                                                    receptorInfo.Domicilio.CodigoPostal = attr.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                            if (receptorInfo != null)
                                            {
                                                ComercioExterior.Receptor = receptorInfo;
                                            }
                                        }
                                    }
                                }
                            }
                            #endregion
                            #region SE OBTIENE EL NODO DESTINATARIO DEL SUBNODO COMERCIO EXTERIOR
                            // Destinatario takes curp, numregidtrib, rfc and nombre. It reaches
                            // ComercioExterior through the attribute loop of its cce11:Domicilio
                            // child.
                            foreach (XmlNode destinatario in element.GetElementsByTagName("cce11:Destinatario"))
                            {
                                CLS_DestinatarioSATInfo destinatarioInfo = new CLS_DestinatarioSATInfo();
                                foreach (XmlAttribute attr in destinatario.Attributes)
                                {
                                    switch (attr.Name.ToLower())
                                    {
                                        case "curp":
                                            destinatarioInfo.Curp = attr.Value;
                                            break;
                                        case "numregidtrib":
                                            destinatarioInfo.NumRegIdTrib = attr.Value;
                                            break;
                                        case "rfc":
                                            destinatarioInfo.Rfc = attr.Value;
                                            break;
                                        case "nombre":
                                            destinatarioInfo.Nombre = attr.Value;
                                            break;
                                        default:
                                            break;
                                    }
                                }
                                foreach (XmlNode domicilio in destinatario.ChildNodes)
                                {
                                    if (domicilio.Name == "cce11:Domicilio")
                                    {
                                        foreach (XmlAttribute attr in domicilio.Attributes)
                                        {
                                            switch (attr.Name.ToLower())
                                            {
                                                case "calle":
                                                    destinatarioInfo.Domicilio.Calle = attr.Value;
                                                    break;
                                                case "numeroexterior":
                                                    destinatarioInfo.Domicilio.NumeroExterior = attr.Value;
                                                    break;
                                                case "numerointerior":
                                                    destinatarioInfo.Domicilio.NumeroInterior = attr.Value;
                                                    break;
                                                case "colonia":
                                                    destinatarioInfo.Domicilio.Colonia = attr.Value;
                                                    break;
                                                case "localidad":
                                                    destinatarioInfo.Domicilio.Localidad = attr.Value;
                                                    break;
                                                case "referencia":
                                                    destinatarioInfo.Domicilio.Referencia = attr.Value;
                                                    break;
                                                case "municipio":
                                                    destinatarioInfo.Domicilio.Municipio = attr.Value;
                                                    break;
                                                case "estado":
                                                    destinatarioInfo.Domicilio.Estado = attr.Value;
                                                    break;
                                                case "pais":
                                                    destinatarioInfo.Domicilio.Pais = attr.Value;
                                                    break;
                                                case "codigopostal":
                                                    destinatarioInfo.Domicilio.CodigoPostal = attr.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                            if (destinatarioInfo != null)
                                            {
                                                ComercioExterior.Destinatario = destinatarioInfo;
                                            }
                                        }
                                    }
                                }
                            }
                            #endregion
                            #region SE OBTIENE EL NODO MERCANCIA DEL SUBNODO COMERCIO EXTERIOR
                            // Mercancia values go through Convert.ToDecimal and throw on empty
                            // text. Direct cce11:DescripcionesEspecificas children are added to
                            // each item in document order.
                            foreach (XmlNode mercancia in element.GetElementsByTagName("cce11:Mercancia"))
                            {
                                CLS_MercanciaSATInfo mercanciaInfo = new CLS_MercanciaSATInfo();
                                foreach (XmlAttribute attr in mercancia.Attributes)
                                {
                                    switch (attr.Name.ToLower())
                                    {
                                        case "noidentificacion":
                                            mercanciaInfo.NoIdentificacion = attr.Value;
                                            break;
                                        case "fraccionarancelaria":
                                            mercanciaInfo.FraccionArancelaria = attr.Value;
                                            break;
                                        case "cantidadaduana":
                                            mercanciaInfo.CantidadAduana = Convert.ToDecimal(attr.Value);
                                            break;
                                        case "unidadaduana":
                                            mercanciaInfo.UnidadAduana = attr.Value;
                                            break;
                                        case "valorunitarioaduana":
                                            mercanciaInfo.ValorUnitarioAduana = Convert.ToDecimal(attr.Value);
                                            break;
                                        case "valordolares":
                                            mercanciaInfo.ValorDolares = Convert.ToDecimal(attr.Value);
                                            break;
                                        default:
                                            break;
                                    }
                                }
                                foreach (XmlNode DescripcionesEspecificas in mercancia.ChildNodes)
                                {
                                    if (DescripcionesEspecificas.Name == "cce11:DescripcionesEspecificas")
                                    {
                                        CLS_DescipcionEspecificaSATInfo DescripcionInfo = new CLS_DescipcionEspecificaSATInfo();
                                        foreach (XmlAttribute attr in DescripcionesEspecificas.Attributes)
                                        {
                                            switch (attr.Name.ToLower())
                                            {
                                                case "marca":
                                                    DescripcionInfo.Marca = attr.Value;
                                                    break;
                                                case "modelo":
                                                    DescripcionInfo.Modelo = attr.Value;
                                                    break;
                                                case "submodelo":
                                                    DescripcionInfo.SubModelo = attr.Value;
                                                    break;
                                                case "numeroserie":
                                                    DescripcionInfo.NumeroSerie = attr.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }
                                        mercanciaInfo.DescripcionesEspecificas.Add(DescripcionInfo);
                                    }
                                }
                                ComercioExterior.Mercancias.Add(mercanciaInfo);
                            }
                            #endregion
                            if (ComercioExterior != null)
                            {
                                ComercioExteriorList.Add(ComercioExterior);
                            }
                        }
                    }
                }
                #endregion
            }
            catch (Exception e)
            {
                // Same failure handling as in GetXMLInfo: the message goes to the log, a plain
                // Exception with that message is thrown, and the finally block then truncates both
                // dates to today.
                BitacoraInfo.Message = e.Message;
                BitacoraInfo.FechaDeEvento = DateTime.Now;
                BitacoraInfo.FechaImportacion = DateTime.Now;
                throw new Exception(e.Message);
            }
            finally
            {
                // The log fields are filled whether or not the parse succeeded. A UUID that was
                // never set gives the file name .xml.
                BitacoraInfo.FileName = String.Format("{0}.xml", gMaestraInfo.uuid);
                BitacoraInfo.FechaImportacion = DateTime.Now.Date;
                BitacoraInfo.XML = string.IsNullOrEmpty(gMaestraInfo.XML) ? "No se reconoce como archivo válido" : gMaestraInfo.XML;
                BitacoraInfo.FullFileName = String.Format("{0}.xml", gMaestraInfo.uuid);
                BitacoraInfo.Origen = string.IsNullOrEmpty(gMaestraInfo.Origen) ? "Desconocido" : gMaestraInfo.Origen;
                BitacoraInfo.FechaDeEvento = DateTime.Now.Date;
                BitacoraInfo.Usuario = IsWebImporting ? "Desconocido" : gUsuario.Login;
                BitacoraInfo.Evento = IsWebImporting ? "Importación Web" : "Importación";
            }
            return gMaestraInfo;
        }

        /// <summary>
        /// Appends the local retentions of a 3.3 document to the static ImpuestosRetenidos, so it
        /// must run after GetXMLInfo3_3 has created that list for the same document. Within each
        /// implocal:ImpuestosLocales complement, only the first implocal:RetencionesLocales element
        /// is read. Any failure, a missing column included, is rethrown with a prefix and the full
        /// text of the original exception.
        /// </summary>
        public void SetRetencionesLocales33(cfdv3_3.Comprobante Comprobante)
        {
            try
            {
                foreach (XmlElement element in Comprobante.Complemento.Any)
                {

                    if (element.Name == "implocal:ImpuestosLocales")
                    {
                        if (element.GetElementsByTagName("implocal:RetencionesLocales").Count > 0)
                        {

                            // The element's OuterXml is parsed as an element fragment and loaded
                            // into a DataSet. Because the element carries attributes, it is
                            // inferred as the first table, with one column per attribute, so its
                            // row supplies ImpLocRetenido and Importe.
                            System.Xml.XmlTextReader xmlResultados = new XmlTextReader(element.GetElementsByTagName("implocal:RetencionesLocales").Item(0).OuterXml, XmlNodeType.Element, null);
                            DataSet dsResultados = new DataSet();
                            dsResultados.ReadXml(xmlResultados);


                            foreach (DataRow row in dsResultados.Tables[0].Rows)
                            {
                                // Both branches store the tax name uppercased with its amount, so
                                // ISN and isn both become ISN. Convert.ToSingle reads the amount
                                // in the current culture.
                                if (row["ImpLocRetenido"].ToString() == "ISN")
                                {
                                    CLS_ImpuestosRetencionesInfo ImpuestosRetencionesInfo = new CLS_ImpuestosRetencionesInfo();
                                    ImpuestosRetencionesInfo.Id = 0;
                                    ImpuestosRetencionesInfo.IdComprobante = 0;
                                    ImpuestosRetencionesInfo.impuesto = "ISN";
                                    ImpuestosRetencionesInfo.importe = Convert.ToSingle(row["Importe"]);
                                    ImpuestosRetenidos.Add(ImpuestosRetencionesInfo);
                                }
                                else
                                {
                                    CLS_ImpuestosRetencionesInfo ImpuestosRetencionesInfo = new CLS_ImpuestosRetencionesInfo();
                                    ImpuestosRetencionesInfo.Id = 0;
                                    ImpuestosRetencionesInfo.IdComprobante = 0;
                                    ImpuestosRetencionesInfo.impuesto = row["ImpLocRetenido"].ToString().ToUpper();
                                    ImpuestosRetencionesInfo.importe = Convert.ToSingle(row["Importe"]);
                                    ImpuestosRetenidos.Add(ImpuestosRetencionesInfo);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception object itself is the format argument, so the message carries its
                // full ToString text, including type, message and stack trace.
                throw new Exception(string.Format("GetRetencionesLocales33: {0}", (object)ex));
            }
        }

        /// <summary>
        /// Appends local transfers of a 3.3 document to the static ImpuestosTrasladados after
        /// GetXMLInfo3_3. It reads every implocal:TrasladosLocales element of each
        /// implocal:ImpuestosLocales complement. For each row it first saves a log entry through
        /// bitacoraBAL and then adds a transfer with rate 0.
        /// </summary>
        public void SetTrasladosLocales33(cfdv3_3.Comprobante Comprobante)
        {
            try
            {
                foreach (XmlElement element in Comprobante.Complemento.Any)
                {
                    if (element.Name == "implocal:ImpuestosLocales")
                    {
                        if (element.GetElementsByTagName("implocal:TrasladosLocales").Count > 0)
                        {
                            for (int i = 0; i < element.GetElementsByTagName("implocal:TrasladosLocales").Count; i++)
                            {
                                // Each TrasladosLocales element is parsed on its own, so each pass
                                // yields a one-row table of that element's attributes.
                                System.Xml.XmlTextReader xmlResultados = new XmlTextReader(element.GetElementsByTagName("implocal:TrasladosLocales").Item(i).OuterXml, XmlNodeType.Element, null);
                                DataSet dsResultados = new DataSet();
                                dsResultados.ReadXml(xmlResultados);


                                foreach (DataRow row in dsResultados.Tables[0].Rows)
                                {
                                    // The log entry holds the uppercased tax name, the current
                                    // time and gUsuario.Login. It is saved before the switch, so a
                                    // row whose Importe fails to convert is logged but not added,
                                    // and the exception is then wrapped.
                                    BitacoraInfo = new CLS_BitacoraInfo();
                                    BitacoraInfo.Message = row["ImpLocTrasladado"].ToString().ToUpper();
                                    BitacoraInfo.FechaImportacion = DateTime.Now;
                                    BitacoraInfo.FechaDeEvento = DateTime.Now;
                                    BitacoraInfo.Usuario = gUsuario.Login;
                                    bitacoraBAL.Save(BitacoraInfo);
                                    // DERSAN and DERECHO DE SANEAMIENTO are matched after
                                    // uppercasing and both stored as DERSAN, so Derecho de
                                    // Saneamiento gives DERSAN. Any other name is stored
                                    // uppercased as read. Every entry gets rate 0.
                                    switch (row["ImpLocTrasladado"].ToString().ToUpper())
                                    {
                                        case "DERSAN":
                                            CLS_ImpuestosTrasladosInfo ImpuestosTrasladadosInfo = new CLS_ImpuestosTrasladosInfo();
                                            ImpuestosTrasladadosInfo.Id = 0;
                                            ImpuestosTrasladadosInfo.IdComprobante = 0;
                                            ImpuestosTrasladadosInfo.impuesto = "DERSAN";
                                            ImpuestosTrasladadosInfo.importe = Convert.ToSingle(row["Importe"]);
                                            ImpuestosTrasladadosInfo.tasa = 0.0f;
                                            ImpuestosTrasladados.Add(ImpuestosTrasladadosInfo);
                                            break;
                                        case "DERECHO DE SANEAMIENTO":
                                            CLS_ImpuestosTrasladosInfo ImpuestosTrasladadosInfo5 = new CLS_ImpuestosTrasladosInfo();
                                            ImpuestosTrasladadosInfo5.Id = 0;
                                            ImpuestosTrasladadosInfo5.IdComprobante = 0;
                                            ImpuestosTrasladadosInfo5.impuesto = "DERSAN";
                                            ImpuestosTrasladadosInfo5.importe = Convert.ToSingle(row["Importe"]);
                                            ImpuestosTrasladadosInfo5.tasa = 0.0f;
                                            ImpuestosTrasladados.Add(ImpuestosTrasladadosInfo5);
                                            break;
                                        default:
                                            CLS_ImpuestosTrasladosInfo ImpuestosTrasladadosInfo2 = new CLS_ImpuestosTrasladosInfo();
                                            ImpuestosTrasladadosInfo2.Id = 0;
                                            ImpuestosTrasladadosInfo2.IdComprobante = 0;
                                            ImpuestosTrasladadosInfo2.impuesto = row["ImpLocTrasladado"].ToString().ToUpper();
                                            ImpuestosTrasladadosInfo2.importe = Convert.ToSingle(row["Importe"]);
                                            ImpuestosTrasladadosInfo2.tasa = 0.0f;
                                            ImpuestosTrasladados.Add(ImpuestosTrasladadosInfo2);
                                            break;
                                    }
                                }

                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The wrapped message starts with the method name followed by the full text of the
                // original exception.
                throw new Exception(string.Format("SetTrasladosLocales33: {0}", (object)ex));
            }
        }

        /// <summary>
        /// 3.2 counterpart that appends local transfers to ImpuestosTrasladados after GetXMLInfo.
        /// Per complement it reads only the first implocal:TrasladosLocales element. It writes no
        /// log entry, uses the same DERSAN mapping and does not assign tasa.
        /// </summary>
        public void SetTrasladosLocales32(cfdv3_2.Comprobante Comprobante)
        {
            try
            {
                foreach (XmlElement element in Comprobante.Complemento.Any)
                {
                    if (element.Name == "implocal:ImpuestosLocales")
                    {
                        if (element.GetElementsByTagName("implocal:TrasladosLocales").Count > 0)
                        {
                            System.Xml.XmlTextReader xmlResultados = new XmlTextReader(element.GetElementsByTagName("implocal:TrasladosLocales").Item(0).OuterXml, XmlNodeType.Element, null);
                            DataSet dsResultados = new DataSet();
                            dsResultados.ReadXml(xmlResultados);


                            foreach (DataRow row in dsResultados.Tables[0].Rows)
                            {
                                // The name is uppercased before matching, so the two saneamiento
                                // spellings both become DERSAN and other names are stored
                                // uppercased.
                                switch (row["ImpLocTrasladado"].ToString().ToUpper())
                                {
                                    case "DERSAN":
                                        CLS_ImpuestosTrasladosInfo ImpuestosTrasladadosInfo = new CLS_ImpuestosTrasladosInfo();
                                        ImpuestosTrasladadosInfo.Id = 0;
                                        ImpuestosTrasladadosInfo.IdComprobante = 0;
                                        ImpuestosTrasladadosInfo.impuesto = "DERSAN";
                                        ImpuestosTrasladadosInfo.importe = Convert.ToSingle(row["Importe"]);
                                        ImpuestosTrasladados.Add(ImpuestosTrasladadosInfo);
                                        break;
                                    case "DERECHO DE SANEAMIENTO":
                                        CLS_ImpuestosTrasladosInfo ImpuestosTrasladadosInfo5 = new CLS_ImpuestosTrasladosInfo();
                                        ImpuestosTrasladadosInfo5.Id = 0;
                                        ImpuestosTrasladadosInfo5.IdComprobante = 0;
                                        ImpuestosTrasladadosInfo5.impuesto = "DERSAN";
                                        ImpuestosTrasladadosInfo5.importe = Convert.ToSingle(row["Importe"]);
                                        ImpuestosTrasladados.Add(ImpuestosTrasladadosInfo5);
                                        break;
                                    default:
                                        CLS_ImpuestosTrasladosInfo ImpuestosTrasladadosInfo2 = new CLS_ImpuestosTrasladosInfo();
                                        ImpuestosTrasladadosInfo2.Id = 0;
                                        ImpuestosTrasladadosInfo2.IdComprobante = 0;
                                        ImpuestosTrasladadosInfo2.impuesto = row["ImpLocTrasladado"].ToString().ToUpper();
                                        ImpuestosTrasladadosInfo2.importe = Convert.ToSingle(row["Importe"]);
                                        ImpuestosTrasladados.Add(ImpuestosTrasladadosInfo2);
                                        break;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("SetTrasladosLocales32: {0}", (object)ex));
            }
        }

        /// <summary>
        /// Accepts XML text when TipoString is Texto and prepares ActualDataSet for GetXMLInfo and
        /// GetXMLInfo3_3: the text goes through addenda and complement removal and is loaded into a
        /// new data set, and company information is loaded into FacturakInfo. RutaArchivo returns
        /// false without reading anything. Any other TipoString leaves the text null, skips the
        /// parse and returns true.
        /// </summary>
        public bool IsValid(string FullFileName, string TipoString)
        {
            try
            {
                CLS_ComprobanteInfo ComprobanteInfo = new CLS_ComprobanteInfo();

                switch (TipoString)
                {
                    case "RutaArchivo":
                        return false;
                    case "Texto":
                        // In Texto mode the path argument carries the XML text itself. The two
                        // replacements turn those character pairs into ü and Ü before parsing, and
                        // no other text changes.
                        ComprobanteInfo.CFDXML = FullFileName.Replace("Ã¼", "ü").Replace("Ãœ", "Ü");
                        break;
                    default:
                        break;
                }

                if (ComprobanteInfo.CFDXML != null && ComprobanteInfo.CFDXML.Trim() != "")
                {
                    // ActualDataSet is loaded after both removal steps. GetXMLInfo later reads the
                    // TimbreFiscalDigital and Comprobante tables from it, so those must survive
                    // the removal.
                    new CLS_AddendaBAL().RemoveAddendaNode(ComprobanteInfo);
                    RemoveComplementosNode(ref ComprobanteInfo);
                    System.IO.StringReader xmlSR = new System.IO.StringReader(ComprobanteInfo.CFDXML);
                    // A new DataSet replaces the previous one, so no tables from an earlier
                    // document remain in ActualDataSet.
                    ActualDataSet = new DataSet();

                    ActualDataSet.ReadXml(xmlSR);

                    // The document is rejected only when both the Emisor and Receptor tables are
                    // missing. A document with just one of them passes.
                    if (!ActualDataSet.Tables.Contains("Emisor") &&
                        !ActualDataSet.Tables.Contains("Receptor"))
                        throw new Exception("Este documento no es valido.");
                    CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                    CompaniaBAL.ConnectionString = this.ConnectionString;
                    FacturakInfo = CompaniaBAL.GetCompaniaInfo();
                }
            }
            catch (Exception e)
            {
                // Only the message is passed on. The original exception type and stack do not
                // reach the caller.
                throw new Exception(e.Message);
            }
            return true;
        }

        /// <summary>
        /// Builds a header-and-detail CLS_gComprobanteInfo for a 3.3 document. Header fields come
        /// from the typed Comprobante; stamp values and per-concept taxes come from a DataSet
        /// parsed from the XML text. It does not touch ActualDataSet or the static lists. Only
        /// TipoString Texto supplies the text: with any other value CFDXML stays null, and new
        /// StringReader(null) throws ArgumentNullException, which is rethrown.
        /// </summary>
        public static CLS_gComprobanteInfo CreategComprobanteObject3_3(CLS_gComprobanteInfo gComprobanteInfo, cfdv3_3.Comprobante Comprobante, string FullFileName, string TipoString)
        {
            try
            {
                CLS_ComprobanteInfo ComprobanteInfo = new CLS_ComprobanteInfo();

                switch (TipoString)
                {
                    case "RutaArchivo":
                        break;
                    case "Texto":
                        ComprobanteInfo.CFDXML = FullFileName.Replace("Ã¼", "ü").Replace("Ãœ", "Ü");
                        break;
                    default:
                        break;
                }

                // The removal steps run only on non-empty text. A separate CLS_IoXMLBAL instance
                // is created for RemoveComplementosNode because this static method has no instance
                // of its own.
                if (!string.IsNullOrEmpty(ComprobanteInfo.CFDXML))
                {
                    CLS_AddendaBAL CLS_AddendaBAL = new CLS_AddendaBAL();
                    CLS_AddendaBAL.RemoveAddendaNode(ComprobanteInfo);
                    CLS_IoXMLBAL CLS_IoXMLBAL = new CLS_IoXMLBAL();
                    CLS_IoXMLBAL.RemoveComplementosNode(ref ComprobanteInfo);
                }

                System.IO.StringReader xmlSR = new System.IO.StringReader(ComprobanteInfo.CFDXML);
                if (gComprobanteInfo == null)
                {
                    gComprobanteInfo = new CLS_gComprobanteInfo();
                }

                DataSet ds = new DataSet();
                // The first ReadXml attempt uses a plain DataSet. If it throws, the text is read
                // again with a new reader after the static counter cont is reset and
                // Tables_CollectionChanging is subscribed, so that handler runs as each table is
                // added. An error in the second attempt propagates to the outer catch.
                try
                {
                    ds = new DataSet();
                    ds.ReadXml(xmlSR);
                }
                catch (Exception)
                {
                    CLS_IoXMLBAL.cont = 0;
                    xmlSR = new System.IO.StringReader(ComprobanteInfo.CFDXML);
                    ds = new DataSet();
                    ds.Tables.CollectionChanging += new System.ComponentModel.CollectionChangeEventHandler(CLS_IoXMLBAL.Tables_CollectionChanging);
                    ds.ReadXml(xmlSR);
                }

                Comprobante.Serie = (ComprobanteInfo != null) ? Comprobante.Serie : string.Empty;
                gComprobanteInfo.CondicionesDePago = Comprobante.CondicionesDePago;
                gComprobanteInfo.Descuento = Convert.ToDouble(Comprobante.Descuento);
                gComprobanteInfo.EmisorRazonSocial = Comprobante.Emisor.Nombre;
                gComprobanteInfo.EmisorRFC = Comprobante.Emisor.Rfc;
                // InvoiceDate is the typed Fecha, while FechaTimbrado is parsed from the stamp row
                // with Convert.ToDateTime. Unlike GetXMLInfo3_3, no UTC conversion is applied
                // here; Convert.ToDateTime turns zoned text into local time.
                gComprobanteInfo.InvoiceDate = Comprobante.Fecha;
                gComprobanteInfo.FechaTimbrado = gComprobanteInfo.FechaTimbrado = Convert.ToDateTime(ds.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString());
                gComprobanteInfo.Folio = Comprobante.Folio;
                gComprobanteInfo.FormaDePago = Comprobante.FormaPago;
                gComprobanteInfo.IdgMaestra = 0;
                // Only IVA transfers are added to Iva. For example, IEPS 80 followed by IVA 160
                // gives Iva = 160.
                if (Comprobante.Impuestos.Traslados.Count > 0)
                {
                    // Iva is reset only when there are transfers. With none, the value already on
                    // the passed object is kept.
                    gComprobanteInfo.Iva = 0;
                    foreach (cfdv3_3.ComprobanteImpuestosTraslado traslado in Comprobante.Impuestos.Traslados)
                    {
                        if (traslado.Impuesto.ToString() == "002")
                        {
                            gComprobanteInfo.Iva += Convert.ToDouble(traslado.Importe);
                        }
                    }
                }

                // These stamp values come from the DataSet's TimbreFiscalDigital row, so the
                // complement removal above must leave that node in the text.
                gComprobanteInfo.NoCertificadoSAT = ds.Tables["TimbreFiscalDigital"].Rows[0]["noCertificadoSAT"].ToString();
                gComprobanteInfo.Confirmacion = Comprobante.Confirmacion;

                ///CFDI RELACIONADOS
                gComprobanteInfo.CfdiRelacionadoTipoRelacion = Comprobante.CfdiRelacionados.TipoRelacion;
                // UUIDs are joined with commas in document order, with CRLF removed. For example,
                // relations A and B give A,B. With no relations, CfdiRelacionadoUUID is left as it
                // was.
                int cfdiRelacionCount = Comprobante.CfdiRelacionados.CfdiRelacionado.Count;
                if (cfdiRelacionCount > 0)
                {
                    string uuids = "";
                    for (int z = 0; z <= cfdiRelacionCount - 1; z++)
                    {
                        uuids = uuids + Comprobante.CfdiRelacionados.CfdiRelacionado[z].UUID.ToString().Replace("\r\n", string.Empty) + (z < cfdiRelacionCount - 1 ? "," : "");
                    }

                    gComprobanteInfo.CfdiRelacionadoUUID = uuids;
                }

                // Receptor values are copied as stated, including ResidenciaFiscal, NumRegIdTrib
                // and UsoCFDI, which are used for foreign receivers.
                gComprobanteInfo.ReceptorRazonSocial = Comprobante.Receptor.Nombre;
                gComprobanteInfo.ReceptorRFC = Comprobante.Receptor.Rfc;
                gComprobanteInfo.ReceptorResidenciafiscal = Comprobante.Receptor.ResidenciaFiscal;
                gComprobanteInfo.ReceptorNumregidtrib = Comprobante.Receptor.NumRegIdTrib;
                gComprobanteInfo.ReceptorUsoCFDI = Comprobante.Receptor.UsoCFDI;
                gComprobanteInfo.SelloCFD = ds.Tables["TimbreFiscalDigital"].Rows[0]["SelloCFD"].ToString();
                gComprobanteInfo.SelloSAT = ds.Tables["TimbreFiscalDigital"].Rows[0]["SelloSAT"].ToString();
                gComprobanteInfo.Serie = Comprobante.Serie;
                gComprobanteInfo.Subtotal = Convert.ToDouble(Comprobante.SubTotal);
                gComprobanteInfo.Total = Convert.ToDouble(Comprobante.Total);
                gComprobanteInfo.UUID = ds.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();

                // Detail rows are built only when the data set has a Concepto table.
                // DataColumnCollection.Contains ignores case when no two columns differ only by
                // case, so lowercase checks such as cantidad also match 3.3 attributes like
                // Cantidad.
                if (ds.Tables.Contains("Concepto"))
                {
                    List<CLS_gComprobanteDetalleInfo> Registros = new List<CLS_gComprobanteDetalleInfo>();
                    foreach (DataRow item in ds.Tables["Concepto"].Rows)
                    {
                        CLS_gComprobanteDetalleInfo gComprobanteDetalleInfo = new CLS_gComprobanteDetalleInfo();
                        if (ds.Tables["Concepto"].Columns.Contains("noIdentificacion"))
                        {
                            gComprobanteDetalleInfo.NoIdentificacion = item["noIdentificacion"].ToString();
                        }

                        if (ds.Tables["Concepto"].Columns.Contains("cantidad"))
                        {
                            gComprobanteDetalleInfo.Cantidad = Convert.ToDouble(item["cantidad"].ToString());
                        }

                        if (ds.Tables["Concepto"].Columns.Contains("descripcion"))
                        {
                            gComprobanteDetalleInfo.Descripcion = item["descripcion"].ToString();
                        }

                        if (ds.Tables["Concepto"].Columns.Contains("importe"))
                        {
                            gComprobanteDetalleInfo.Importe = Convert.ToDouble(item["importe"].ToString());
                        }
                        if (ds.Tables["Concepto"].Columns.Contains("unidad"))
                        {
                            gComprobanteDetalleInfo.Unidad = item["unidad"].ToString();
                        }

                        if (ds.Tables["Concepto"].Columns.Contains("valorUnitario"))
                        {
                            gComprobanteDetalleInfo.valorUnitario = Convert.ToDouble(item["valorUnitario"].ToString());
                        }

                        if (ds.Tables["Concepto"].Columns.Contains("ClaveProdServ"))
                        {
                            gComprobanteDetalleInfo.ClaveProdServ = item["ClaveProdServ"].ToString();
                        }

                        if (ds.Tables["Concepto"].Columns.Contains("ClaveUnidad"))
                        {
                            gComprobanteDetalleInfo.ClaveUnidad = item["ClaveUnidad"].ToString();
                        }

                        if (ds.Tables["Concepto"].Columns.Contains("Descuento"))
                        {
                            // An absent Descuento attribute reads as DBNull, whose text is empty,
                            // so it becomes 0m.
                            gComprobanteDetalleInfo.DescuentoC = item["Descuento"].ToString() == "" ? 0m : Convert.ToDecimal(item["Descuento"].ToString());
                        }

                        // Concept taxes are reached through the nesting columns that DataSet
                        // inference adds: Impuestos rows by Concepto_Id, Traslados and Retenciones
                        // rows by Impuestos_Id, then Traslado and Retencion rows by their
                        // container's Id. The header-level Impuestos node shares the Impuestos
                        // table but has no Concepto_Id value, so the filter keeps only this
                        // concept's taxes.
                        if (ds != null && ds.Tables.Contains("Impuestos"))
                        {
                            if (ds.Tables["Impuestos"].Rows.Count > 0)
                            {
                                DataTable dt3 = ds.Tables["Impuestos"];
                                List<CLS_ImpuestoProducto_Info> Impuestos = new List<CLS_ImpuestoProducto_Info>();
                                if (dt3.Columns.Contains("Concepto_Id"))
                                {
                                    // The filter is built from the numeric Id of the concept row,
                                    // for example Concepto_Id=2.
                                    DataRow[] dr1 = dt3.Select(string.Format("Concepto_Id={0}", item["Concepto_Id"].ToString()));
                                    if (dr1 != null && dr1.Length > 0)
                                    {
                                        foreach (DataRow item1 in dr1)
                                        {
                                            if (ds != null && ds.Tables.Contains("Traslados"))
                                            {
                                                if (ds.Tables["Traslados"].Rows.Count > 0)
                                                {
                                                    DataRow[] drT = ds.Tables["Traslados"].Select(string.Format("Impuestos_Id={0}", item1["Impuestos_Id"].ToString()));
                                                    if (drT != null && drT.Length > 0)
                                                    {
                                                        foreach (DataRow itemT in drT)
                                                        {
                                                            // The flat Tras_ fields are overwritten for each
                                                            // transfer, so they end with the values of the last
                                                            // one, while every transfer is also added to the
                                                            // Impuestos list.
                                                            DataRow[] drTG = ds.Tables["Traslado"].Select(string.Format("Traslados_Id={0}", itemT["Traslados_Id"].ToString()));
                                                            if (drTG != null && drTG.Length > 0)
                                                            {
                                                                foreach (DataRow itemTG in drTG)
                                                                {
                                                                    if (itemTG["Base"] != null)
                                                                    {
                                                                        // Empty text, which is how an absent attribute
                                                                        // reads, gives 0m; other text is converted in the
                                                                        // current culture.
                                                                        gComprobanteDetalleInfo.Tras_Base = itemTG["Base"].ToString() == "" ? 0m : Convert.ToDecimal(itemTG["Base"].ToString());
                                                                    }
                                                                    if (itemTG["Impuesto"] != null)
                                                                    {
                                                                        gComprobanteDetalleInfo.Tras_Impuesto = itemTG["Impuesto"].ToString();
                                                                    }
                                                                    if (itemTG["TipoFactor"] != null)
                                                                    {
                                                                        gComprobanteDetalleInfo.Tras_TipoFactor = itemTG["TipoFactor"].ToString();
                                                                    }
                                                                    // This lookup ignores case, so the TasaoCuota check
                                                                    // finds a TasaOCuota column.
                                                                    if (ds.Tables["Traslado"].Columns.Contains("TasaoCuota"))
                                                                    {
                                                                        if (itemTG["TasaOCuota"] != null)
                                                                            gComprobanteDetalleInfo.Tras_TasaoCuota = itemTG["TasaOCuota"].ToString() == "" ? 0m : Convert.ToDecimal(itemTG["TasaOCuota"].ToString());
                                                                    }
                                                                    if (ds.Tables["Traslado"].Columns.Contains("Importe"))
                                                                    {
                                                                        if (itemTG["Importe"] != null)
                                                                        {
                                                                            gComprobanteDetalleInfo.Tras_Importe = itemTG["Importe"].ToString() == "" ? 0m : Convert.ToDecimal(itemTG["Importe"].ToString());

                                                                            if (itemTG["Impuesto"] != null)
                                                                            {
                                                                                // Both the catalogue code and the name are accepted:
                                                                                // 002 or IVA fills Tras_Iva, and 003 or IEPS fills
                                                                                // Tras_IEPS. For example, a concept with IVA 16 and
                                                                                // IEPS 8 ends with Tras_Iva 16 and Tras_IEPS 8, and
                                                                                // other codes fill neither field.
                                                                                switch (itemTG["Impuesto"].ToString())
                                                                                {
                                                                                    case "002":
                                                                                    case "IVA":
                                                                                        gComprobanteDetalleInfo.Tras_Iva = itemTG["Importe"] == null ? 0m : Convert.ToDecimal(itemTG["Importe"]);
                                                                                        break;
                                                                                    case "003":
                                                                                    case "IEPS":
                                                                                        gComprobanteDetalleInfo.Tras_IEPS = itemTG["Importe"] == null ? 0m : Convert.ToDecimal(itemTG["Importe"]);
                                                                                        break;
                                                                                    default:
                                                                                        break;
                                                                                }
                                                                            }
                                                                        }
                                                                    }

                                                                    // Each transfer row also becomes one tax entry
                                                                    // tagged Traslado. DBNull values become 0 or the
                                                                    // empty string, so exempt transfers without a rate
                                                                    // store 0.
                                                                    CLS_ImpuestoProducto_Info x1 = new CLS_ImpuestoProducto_Info();

                                                                    if (itemTG["Base"] != null)
                                                                    {
                                                                        x1.Base = itemTG["Base"] == DBNull.Value ? 0 : Convert.ToDecimal(itemTG["Base"].ToString());
                                                                    }

                                                                    if (ds.Tables["Traslado"].Columns.Contains("Importe"))
                                                                    {
                                                                        if (itemTG["Importe"] != null)
                                                                        {
                                                                            x1.Importe = itemTG["Importe"] == DBNull.Value ? 0 : Convert.ToDecimal(itemTG["Importe"].ToString());
                                                                        }
                                                                    }

                                                                    if (itemTG["Impuesto"] != null)
                                                                    {
                                                                        x1.Impuesto = itemTG["Impuesto"] == DBNull.Value ? string.Empty : itemTG["Impuesto"].ToString();
                                                                    }

                                                                    if (ds.Tables["Traslado"].Columns.Contains("TasaOCuota"))
                                                                    {
                                                                        if (itemTG["TasaOCuota"] != null)
                                                                        {
                                                                            x1.TasaOCuota = itemTG["TasaOCuota"] == DBNull.Value ? 0 : Convert.ToDecimal(itemTG["TasaOCuota"].ToString());
                                                                        }
                                                                    }

                                                                    x1.Tipo = "Traslado";
                                                                    if (itemTG["TipoFactor"] != null)
                                                                    {
                                                                        x1.TipoFactor = itemTG["TipoFactor"] == DBNull.Value ? string.Empty : itemTG["TipoFactor"].ToString();
                                                                    }

                                                                    Impuestos.Add(x1);
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }

                                            if (ds != null && ds.Tables.Contains("Retenciones"))
                                            {
                                                if (ds.Tables["Retenciones"].Rows.Count > 0)
                                                {
                                                    // Retentions take the same path through the
                                                    // Retenciones and Retencion rows. They fill the Ret_
                                                    // fields with the last retention and add each one to
                                                    // the list tagged Retencion.
                                                    DataRow[] drR = ds.Tables["Retenciones"].Select(string.Format("Impuestos_Id={0}", item1["Impuestos_Id"].ToString()));
                                                    if (drR != null && drR.Length > 0)
                                                    {
                                                        foreach (DataRow itemR in drR)
                                                        {
                                                            DataRow[] drRet = ds.Tables["Retencion"].Select(string.Format("Retenciones_Id={0}", itemR["Retenciones_Id"].ToString()));
                                                            if (drRet != null && drRet.Length > 0)
                                                            {
                                                                foreach (DataRow itemRet in drRet)
                                                                {
                                                                    if (itemRet["Base"] != null)
                                                                    {
                                                                        gComprobanteDetalleInfo.Ret_Base = itemRet["Base"].ToString() == "" ? 0m : Convert.ToDecimal(itemRet["Base"].ToString());
                                                                    }
                                                                    if (itemRet["Impuesto"] != null)
                                                                    {
                                                                        gComprobanteDetalleInfo.Ret_Impuesto = itemRet["Impuesto"].ToString();
                                                                    }
                                                                    if (itemRet["TipoFactor"] != null)
                                                                    {
                                                                        gComprobanteDetalleInfo.Ret_TipoFactor = itemRet["TipoFactor"].ToString();
                                                                    }

                                                                    // The lookup ignores case, so this check and the
                                                                    // TasaOCuota check below resolve to the same column.
                                                                    if (ds.Tables["Retencion"].Columns.Contains("TasaoCuota"))
                                                                    {
                                                                        if (itemRet["TasaoCuota"] != null)
                                                                            gComprobanteDetalleInfo.Ret_TasaoCuota = itemRet["TasaoCuota"].ToString() == "" ? 0m : Convert.ToDecimal(itemRet["TasaoCuota"].ToString());
                                                                    }
                                                                    if (ds.Tables["Retencion"].Columns.Contains("Importe"))
                                                                    {
                                                                        if (itemRet["Importe"] != null)
                                                                            gComprobanteDetalleInfo.Ret_Importe = itemRet["Importe"].ToString() == "" ? 0m : Convert.ToDecimal(itemRet["Importe"].ToString());
                                                                    }

                                                                    CLS_ImpuestoProducto_Info x1 = new CLS_ImpuestoProducto_Info();

                                                                    if (itemRet["Base"] != null)
                                                                    {
                                                                        x1.Base = itemRet["Base"] == DBNull.Value ? 0 : Convert.ToDecimal(itemRet["Base"].ToString());
                                                                    }

                                                                    if (ds.Tables["Retencion"].Columns.Contains("Importe"))
                                                                    {
                                                                        if (itemRet["Importe"] != null)
                                                                        {
                                                                            x1.Importe = itemRet["Importe"] == DBNull.Value ? 0 : Convert.ToDecimal(itemRet["Importe"].ToString());
                                                                        }
                                                                    }

                                                                    if (itemRet["Impuesto"] != null)
                                                                    {
                                                                        x1.Impuesto = itemRet["Impuesto"] == DBNull.Value ? string.Empty : itemRet["Impuesto"].ToString();
                                                                    }

                                                                    if (ds.Tables["Retencion"].Columns.Contains("TasaOCuota"))
                                                                    {
                                                                        if (itemRet["TasaOCuota"] != null)
                                                                        {
                                                                            x1.TasaOCuota = itemRet["TasaOCuota"] == DBNull.Value ? 0 : Convert.ToDecimal(itemRet["TasaOCuota"].ToString());
                                                                        }
                                                                    }

                                                                    x1.Tipo = "Retencion";

                                                                    if (itemRet["TipoFactor"] != null)
                                                                    {
                                                                        x1.TipoFactor = itemRet["TipoFactor"] == DBNull.Value ? string.Empty : itemRet["TipoFactor"].ToString();
                                                                    }

                                                                    Impuestos.Add(x1);
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }

                                        }


                                        // The list is assigned only when the concept has at least
                                        // one Impuestos row. Otherwise the detail's Impuesto keeps
                                        // its default.
                                        gComprobanteDetalleInfo.Impuesto = Impuestos;
                                    }
                                }
                            }
                        }
                        // One detail per Concepto row, in table order, whether or not it has
                        // taxes.
                        Registros.Add(gComprobanteDetalleInfo);
                    }
                    gComprobanteInfo.Detalle = Registros;
                }

                return gComprobanteInfo;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// 3.2 counterpart. Header fields, including both fiscal addresses, come from the typed
        /// Comprobante, and stamp values come from a DataSet parsed from the text. Each Concepto
        /// row becomes one detail with its basic columns and no taxes. The text is used as given,
        /// without the character replacements or the second ReadXml attempt of the 3.3 method.
        /// </summary>
        public static CLS_gComprobanteInfo CreategComprobanteObject(CLS_gComprobanteInfo gComprobanteInfo, cfdv3_2.Comprobante Comprobante, string FullFileName, string TipoString)
        {
            try
            {
                CLS_ComprobanteInfo ComprobanteInfo = new CLS_ComprobanteInfo();

                switch (TipoString)
                {
                    case "RutaArchivo":
                        break;
                    case "Texto":
                        // As in the 3.3 method, only Texto supplies XML, and any other TipoString
                        // leaves CFDXML null.
                        ComprobanteInfo.CFDXML = FullFileName;
                        break;
                    default:
                        break;
                }
                new CLS_AddendaBAL().RemoveAddendaNode(ComprobanteInfo);
                new CLS_IoXMLBAL().RemoveComplementosNode(ref ComprobanteInfo);
                System.IO.StringReader xmlSR = new System.IO.StringReader(ComprobanteInfo.CFDXML);
                if (gComprobanteInfo == null)
                {
                    gComprobanteInfo = new CLS_gComprobanteInfo();
                }

                DataSet ds = new DataSet();
                ds.ReadXml(xmlSR);
                Comprobante.serie = (ComprobanteInfo != null) ? Comprobante.serie : string.Empty;
                if (gComprobanteInfo == null)
                {
                    gComprobanteInfo = new CLS_gComprobanteInfo();
                }
                gComprobanteInfo.CondicionesDePago = Comprobante.condicionesDePago;
                gComprobanteInfo.Descuento = Convert.ToDouble(Comprobante.descuento);
                // Emisor.DomicilioFiscal and Receptor.Domicilio are dereferenced directly. A
                // document without either address object throws here, and the exception is
                // rethrown.
                gComprobanteInfo.EmisorCalle = Comprobante.Emisor.DomicilioFiscal.calle;
                gComprobanteInfo.EmisorCodigoPostal = Comprobante.Emisor.DomicilioFiscal.codigoPostal;
                gComprobanteInfo.EmisorColonia = Comprobante.Emisor.DomicilioFiscal.colonia;
                gComprobanteInfo.EmisorEstado = Comprobante.Emisor.DomicilioFiscal.estado;
                gComprobanteInfo.EmisorMunicipio = Comprobante.Emisor.DomicilioFiscal.municipio;
                gComprobanteInfo.EmisorNoExterior = Comprobante.Emisor.DomicilioFiscal.noExterior;
                gComprobanteInfo.EmisorPais = Comprobante.Emisor.DomicilioFiscal.pais;
                gComprobanteInfo.EmisorRazonSocial = Comprobante.Emisor.nombre;
                gComprobanteInfo.EmisorRFC = Comprobante.Emisor.rfc;
                gComprobanteInfo.InvoiceDate = Comprobante.fecha;
                // The stamp time is parsed from text with Convert.ToDateTime and no UTC
                // conversion.
                gComprobanteInfo.FechaTimbrado = Convert.ToDateTime(ds.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString());
                gComprobanteInfo.Folio = Comprobante.folio;
                gComprobanteInfo.FormaDePago = Comprobante.formaDePago;
                gComprobanteInfo.IdgMaestra = 0;
                if (Comprobante.Impuestos.Traslados.Count > 0)
                {
                    // As in the 3.3 version, Iva sums only IVA transfers.
                    gComprobanteInfo.Iva = 0;
                    foreach (cfdv3_2.ComprobanteImpuestosTraslado traslado in Comprobante.Impuestos.Traslados)
                    {
                        if (traslado.impuesto == cfdv3_2.ComprobanteImpuestosTrasladoImpuesto.IVA)
                        {
                            gComprobanteInfo.Iva += Convert.ToDouble(traslado.importe);
                        }
                    }
                }
                // The certificate number, seals and UUID are read from the first
                // TimbreFiscalDigital row of this call's own DataSet.
                gComprobanteInfo.NoCertificadoSAT = ds.Tables["TimbreFiscalDigital"].Rows[0]["noCertificadoSAT"].ToString();
                gComprobanteInfo.ReceptorCalle = Comprobante.Receptor.Domicilio.calle;
                gComprobanteInfo.ReceptorCodigoPostal = Comprobante.Receptor.Domicilio.codigoPostal;
                gComprobanteInfo.ReceptorColonia = Comprobante.Receptor.Domicilio.colonia;
                gComprobanteInfo.ReceptorEstado = Comprobante.Receptor.Domicilio.estado;
                gComprobanteInfo.ReceptorMunicipio = Comprobante.Receptor.Domicilio.municipio;
                gComprobanteInfo.ReceptorNoExterior = Comprobante.Receptor.Domicilio.noExterior;
                gComprobanteInfo.ReceptorPais = Comprobante.Receptor.Domicilio.pais;
                gComprobanteInfo.ReceptorRazonSocial = Comprobante.Receptor.nombre;
                gComprobanteInfo.ReceptorRFC = Comprobante.Receptor.rfc;
                gComprobanteInfo.SelloCFD = ds.Tables["TimbreFiscalDigital"].Rows[0]["SelloCFD"].ToString();
                gComprobanteInfo.SelloSAT = ds.Tables["TimbreFiscalDigital"].Rows[0]["SelloSAT"].ToString();
                gComprobanteInfo.Serie = Comprobante.serie;
                gComprobanteInfo.Subtotal = Convert.ToDouble(Comprobante.subTotal);
                gComprobanteInfo.Total = Convert.ToDouble(Comprobante.total);
                gComprobanteInfo.UUID = ds.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();

                List<CLS_gComprobanteDetalleInfo> Registros = new List<CLS_gComprobanteDetalleInfo>();
                // Concepto is read without a Contains check. If the table is missing, the indexer
                // yields null and the loop throws.
                foreach (DataRow item in ds.Tables["Concepto"].Rows)
                {
                    CLS_gComprobanteDetalleInfo gComprobanteDetalleInfo = new CLS_gComprobanteDetalleInfo();
                    if (ds.Tables["Concepto"].Columns.Contains("noIdentificacion"))
                    {
                        gComprobanteDetalleInfo.NoIdentificacion = item["noIdentificacion"].ToString();
                    }

                    if (ds.Tables["Concepto"].Columns.Contains("cantidad"))
                    {
                        gComprobanteDetalleInfo.Cantidad = Convert.ToDouble(item["cantidad"].ToString());
                    }

                    if (ds.Tables["Concepto"].Columns.Contains("descripcion"))
                    {
                        gComprobanteDetalleInfo.Descripcion = item["descripcion"].ToString();
                    }

                    if (ds.Tables["Concepto"].Columns.Contains("importe"))
                    {
                        gComprobanteDetalleInfo.Importe = Convert.ToDouble(item["importe"].ToString());
                    }
                    if (ds.Tables["Concepto"].Columns.Contains("unidad"))
                    {
                        gComprobanteDetalleInfo.Unidad = item["unidad"].ToString();
                    }

                    if (ds.Tables["Concepto"].Columns.Contains("valorUnitario"))
                    {
                        gComprobanteDetalleInfo.valorUnitario = Convert.ToDouble(item["valorUnitario"].ToString());
                    }
                    Registros.Add(gComprobanteDetalleInfo);
                }
                gComprobanteInfo.Detalle = Registros;

                return gComprobanteInfo;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }




        /// <summary>
        /// Returns the static list left by the most recent GetXMLInfo or GetXMLInfo3_3 call on any
        /// instance, including entries added by the Set*Locales methods. It is null until such a
        /// call has run.
        /// </summary>
        public List<CLS_ImpuestosTrasladosInfo> GetImpuestosTrasladados()
        {
            return ImpuestosTrasladados;
        }

        /// <summary>
        /// Same lifecycle as the transfer list. SetRetencionesLocales33 adds to it after a 3.3
        /// parse.
        /// </summary>
        public List<CLS_ImpuestosRetencionesInfo> GetImpuestosRetenidos()
        {
            return ImpuestosRetenidos;
        }

        /// <summary>
        /// Filled by GetXMLInfo3_3 and set to an empty list by GetXMLInfo.
        /// </summary>
        public List<CLS_PagoSATInfo> GetPagos()
        {
            return Pagos;
        }

        /// <summary>
        /// Holds only the last Pago's documents from the latest 3.3 parse that had payments. A 3.2
        /// parse does not reset it.
        /// </summary>
        public List<CLS_DoctoRelacionadoSATInfo> GetDoctosRelacionados()
        {
            return DoctosRelacionados;
        }

        /// <summary>
        /// Holds only the last Pago's tax groups and is not reset by a 3.2 parse.
        /// </summary>
        public List<CLS_ImpuestosSATInfo> GetImpuestosPago()
        {
            return ImpuestosPago;
        }

        public List<CLS_RetencionSATInfo> GetRetencionesPago()
        {
            return RetencionesPago;
        }

        public List<CLS_TrasladoSATInfo> GetTrasladosPago()
        {
            return TrasladosPago;
        }

        public List<CLS_gCFDIRelacionado_SATInfo> GetCFDIRelacionados()
        {
            return gCFDIRelacionados;
        }

        /// <summary>
        /// One entry per foreign-trade complement of the latest parse. It is empty when there was
        /// none and null before any parse.
        /// </summary>
        public List<CLS_ComercioExteriorSATInfo> GetComercioExteriorList()
        {
            return ComercioExteriorList;
        }
    }

}
