/*
 * Converts a parsed CFDI comprobante, version 3.2 or 3.3, into a CLS_gMaestraInfo summary and
 * fills static lists of taxes, payment-complement data and foreign-trade-complement data, which
 * callers read back through the Get methods. GetXMLInfo and GetXMLInfo3_3 take the header fields
 * from the comprobante object, and the stamp date, issue date and UUID from the inherited
 * ActualDataSet. They choose the fiscal date from the general configuration, resolve the "Sin
 * clasificar" grouping and then walk Complemento.Any. The Set...Locales methods append local taxes
 * to the same static lists, so they must run after the matching GetXMLInfo call. Every parse fills
 * its log record in a finally block.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.Facturak.Entity;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using LORVAVEX.EVRERA.GLOBAL;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Extends the Facturak CLS_IoXMLBAL and uses ConnectionString, ActualDataSet, IsWebImporting,
    /// gUsuario, GetMonthName and GetComprobanteOrigen/GetComprobanteOrigen3_3 from it. The lists
    /// below are static, so every instance of this class shares them. Each parse rebuilds most of
    /// them, so a caller must read a comprobante's results through the getters before any instance
    /// parses the next one.
    /// </summary>
    public class CLS_IoXML_BAL : LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL
    {
        /// <summary>
        /// Used only by SetTrasladosLocales33, which replaces this object with a new one for each
        /// local tax row it logs. Both GetXMLInfo overloads and GetXMLInfo3_3 take a parameter with
        /// the same name, which hides this field inside them, so their logging never touches it.
        /// </summary>
        private CLS_BitacoraInfo BitacoraInfo = new CLS_BitacoraInfo();

        /// <summary>
        /// Writes the per-row log entries of SetTrasladosLocales33. It is always bound to
        /// CONFIG.CONN_STRING_BOOK at construction, whatever ConnectionString the instance is later
        /// given.
        /// </summary>
        private CLS_Bitacora_BAL bitacoraBAL = new CLS_Bitacora_BAL
        {
            ConnectionString = CONFIG.CONN_STRING_BOOK
        };

        /// <summary>
        /// Transferred taxes of the most recent parse. Each GetXMLInfo call creates a new list at
        /// its tax step, and SetTrasladosLocales32/33 append local taxes to it afterwards, so those
        /// methods fail on a null list if they run first.
        /// </summary>
        public static List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados { get; set; }

        /// <summary>
        /// Withheld taxes of the most recent parse. Each GetXMLInfo call recreates it, and
        /// SetRetencionesLocales33 appends local ISN retentions to it, which requires the list to
        /// exist already.
        /// </summary>
        public static List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos { get; set; }

        /// <summary>
        /// Payments read from the pago10/pagos10 complement. GetXMLInfo3_3 fills it. The 3.2 path
        /// only resets it to an empty list.
        /// </summary>
        public static List<CLS_PagoSATInfo> Pagos { get; set; }

        /// <summary>
        /// Related documents of a payment. The list is recreated for every Pago element, so after a
        /// parse it holds only the last payment's documents, while each CLS_PagoSATInfo keeps its
        /// own full Documentos list.
        /// </summary>
        public static List<CLS_DoctoRelacionadoSATInfo> DoctosRelacionados { get; set; }

        /// <summary>
        /// Tax blocks of a payment. Like DoctosRelacionados, it is recreated for every Pago element
        /// and ends up holding only the last payment's Impuestos entries.
        /// </summary>
        public static List<CLS_ImpuestosSATInfo> ImpuestosPago { get; set; }

        public static List<CLS_RetencionSATInfo> RetencionesPago { get; set; }

        public static List<CLS_TrasladoSATInfo> TrasladosPago { get; set; }

        public static List<CLS_gCFDIRelacionado_SATInfo> gCFDIRelacionados { get; set; }

        /// <summary>
        /// The foreign-trade object currently being filled. It is replaced for every
        /// cce11:ComercioExterior element, and each finished object is also added to
        /// ComercioExteriorList, which is the value callers read.
        /// </summary>
        public static CLS_ComercioExteriorSATInfo ComercioExterior;

        public static List<CLS_MercanciaSATInfo> ComercioExteriorMercancia { get; set; }

        /// <summary>
        /// One entry per cce11:ComercioExterior element of the most recent parse, in document
        /// order. The list is empty when the comprobante has no such complement.
        /// </summary>
        public static List<CLS_ComercioExteriorSATInfo> ComercioExteriorList { get; set; }

        /// <summary>
        /// Optional preloaded general configuration. When it is set, the GetXMLInfo methods use it
        /// instead of calling GetGeneralConfigInfo for every comprobante. Only TipoFecha is read
        /// from it here.
        /// </summary>
        public CLS_GeneralConfig_Info GralConfig { get; set; }

        /// <summary>
        /// Optional preloaded groupings. When it is set, the "Sin clasificar" grouping is found in
        /// memory. When it is null, each comprobante triggers a lookup through
        /// CLS_AgrupacionesSAT_BAL.
        /// </summary>
        public List<CLS_AgrupacionesInfo> AgrupacionesList { get; set; }

        /// <summary>
        /// Fecha:          24/01/2014
        /// Descripción:    Método para obtener la información de 
        ///                 un archivo XML
        /// </summary>
        /// <param name="FilePath">Ruta del archivo XML a obtener su información</param>
        /// <returns></returns>
        public CLS_gMaestraInfo GetXMLInfo(string FilePath, ref CLS_BitacoraInfo BitacoraInfo)
        {
            // Always loads the file as a CFDI 3.2 comprobante. The stamp and date columns still
            // come from ActualDataSet, which must already describe this same file. BitacoraInfo is
            // forwarded by value, so the overload fills the object the caller passed. If that
            // argument is null, the overload creates a local record that the caller never
            // receives.
            return GetXMLInfo(new CLS_gMaestraInfo(), LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FilePath), BitacoraInfo);
        }

        /// <summary>
        /// Fecha:          24/01/2014
        /// Descripción:    Método para llenar objeto de tipo CLS_gMaestraInfo.
        /// </summary>
        /// <param name="gMaestraInfo">Info de CLS_gMaestraInfo a llenar.</param>
        /// <param name="comprobante">Objeto tipo LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante</param>
        /// <returns></returns>
        public CLS_gMaestraInfo GetXMLInfo(CLS_gMaestraInfo gMaestraInfo, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante comprobante, CLS_BitacoraInfo BitacoraInfo)
        {
            // A null log record is swapped for a local one so the catch and finally blocks can
            // always write to it. In that case the caller gets no log data back.
            if (BitacoraInfo == null)
                BitacoraInfo = new CLS_BitacoraInfo();

            // Built with this instance's ConnectionString. It is only used when GralConfig is
            // null.
            CLS_GeneralConfig_BAL generalConfig_BAL = new CLS_GeneralConfig_BAL
            {
                ConnectionString = this.ConnectionString
            };

            CLS_GeneralConfig_Info generalConfig_Info = GralConfig != null ? GralConfig : generalConfig_BAL.GetGeneralConfigInfo();

            //5.- ASIGNAMOS LAS PROPIEDADES A LA VARIABLE gMaestraInfo QUE SERÁ RETORNADA
            DateTime date = new DateTime();
            // Every step that can fail is inside this try. The catch copies the message into the
            // log record and rethrows, and the finally fills the remaining log fields whether the
            // parse succeeded or not.
            try
            {
                // Checked inside the try so that a missing comprobante is logged like any other
                // failure before the exception leaves the method.
                if (comprobante == null)
                    throw new Exception("No se recibió el objeto comprobante.");

                // Writes an empty string back into the comprobante when serie is null, so Serie in
                // the result is never null.
                comprobante.serie = comprobante.serie == null ? "" : comprobante.serie;

                //DATOS DEL COMPROBANTE
                gMaestraInfo.VersionCFDI = comprobante.version;
                // The 3.2 type is stored as the enum's text without mapping. GetXMLInfo3_3 instead
                // maps its letter through getTipoComprobante, so groupings must use whichever text
                // each path produces.
                gMaestraInfo.TipoComprobante = comprobante.tipoDeComprobante.ToString();
                gMaestraInfo.Serie = comprobante.serie;
                gMaestraInfo.Folio = comprobante.folio;
                // FechaTimbrado and UUID come from row 0 of the TimbreFiscalDigital table, and the
                // issue date comes from row 0 of the Comprobante table of ActualDataSet. A missing
                // table or row, or a value Convert.ToDateTime rejects, throws into the catch.
                gMaestraInfo.FechaTimbrado = Convert.ToDateTime(this.ActualDataSet.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"]);
                gMaestraInfo.FechaFacturacion = Convert.ToDateTime(this.ActualDataSet.Tables["Comprobante"].Rows[0]["fecha"]);
                gMaestraInfo.RFCEmisor = comprobante.Emisor.rfc;
                gMaestraInfo.RFCReceptor = comprobante.Receptor.rfc;
                // Subtotal, total and discount are converted to double directly from the
                // comprobante fields, with no defaulting.
                gMaestraInfo.Subtotal = Convert.ToDouble(comprobante.subTotal);
                gMaestraInfo.Total = Convert.ToDouble(comprobante.total);
                gMaestraInfo.Descuento = Convert.ToDouble(comprobante.descuento);
                gMaestraInfo.uuid = this.ActualDataSet.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();

                //OBTENER EL IVA RECORRIENDO TODOS LOS TRASLADOS
                gMaestraInfo.Iva = 0;
                // Only traslados whose impuesto is IVA are summed. For example, traslados of IVA
                // 160.00 and IEPS 80.00 give Iva = 160. With no traslados, Iva stays 0.
                if (comprobante.Impuestos.Traslados.Count > 0)
                {
                    foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteImpuestosTraslado traslado in comprobante.Impuestos.Traslados)
                        if (traslado.impuesto == LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteImpuestosTrasladoImpuesto.IVA)
                            gMaestraInfo.Iva += Convert.ToDouble(traslado.importe);
                }


                // The comparison with "Fecha de Timbrado" is exact and case-sensitive. That value,
                // or a null or empty TipoFecha, selects the stamp date. Any other text selects the
                // issue date, so an invoice issued on a year's last day and stamped the next day
                // is filed under the earlier year.
                if (string.Equals(generalConfig_Info.TipoFecha, "Fecha de Timbrado"))
                    date = Convert.ToDateTime(gMaestraInfo.FechaTimbrado);
                else
                    date = string.IsNullOrEmpty(generalConfig_Info.TipoFecha) ? Convert.ToDateTime(gMaestraInfo.FechaTimbrado) : gMaestraInfo.FechaFacturacion;

                //DATOS DEL EMISOR
                gMaestraInfo.RazonSocialEmisor = comprobante.Emisor.nombre;

                //DATOS DEL RECEPTOR
                gMaestraInfo.RazonSocialReceptor = comprobante.Receptor.nombre;

                //DATOS FISCALES
                gMaestraInfo.Año = date.Year;
                // Año and Mes both come from the single date chosen above, so they always describe
                // the same date. GetMonthName is inherited.
                gMaestraInfo.Mes = GetMonthName(date);
                // A missing currency, payment form, payment method or place of issue becomes an
                // empty string, never null.
                gMaestraInfo.Moneda = !string.IsNullOrEmpty(comprobante.Moneda) ? comprobante.Moneda : "";
                // The exchange rate defaults to 1 and is replaced only when TipoCambio parses as a
                // double. For example, "17.50" gives 17.5, while "abc" or an empty value leaves 1.
                gMaestraInfo.TipoDeCambio = 1;
                if (!string.IsNullOrEmpty(comprobante.TipoCambio))
                {
                    double number;
                    if (double.TryParse(comprobante.TipoCambio, out number))
                        gMaestraInfo.TipoDeCambio = Convert.ToDouble(comprobante.TipoCambio);
                }
                gMaestraInfo.FormaDePago = !string.IsNullOrEmpty(comprobante.formaDePago) ? comprobante.formaDePago : "";
                gMaestraInfo.MetodoDePago = !string.IsNullOrEmpty(comprobante.metodoDePago) ? comprobante.metodoDePago : "";
                gMaestraInfo.LugarExpedicion = !string.IsNullOrEmpty(comprobante.LugarExpedicion) ? comprobante.LugarExpedicion : "";

                //Tipo de Comprobante SAT (DEFAULT)
                gMaestraInfo.Origen = base.GetComprobanteOrigen(comprobante);
                if (AgrupacionesList != null)
                {
                    // A match needs the same origin, the same type text and the exact name "Sin
                    // clasificar". When nothing matches, AgrupacionId keeps whatever value the
                    // caller's object already held.
                    var agrupacion = AgrupacionesList.Find(x => x.Origen == gMaestraInfo.Origen && x.TipoComprobante == gMaestraInfo.TipoComprobante && x.Nombre == "Sin clasificar");
                    if (agrupacion != null)
                        gMaestraInfo.AgrupacionId = agrupacion.Id;
                }
                else {
                    // Without a preloaded list, every comprobante makes its own
                    // GetAgrupacionSinClasificar lookup, keyed by the origin and type set above.
                    CLS_AgrupacionesSAT_BAL agrupacionesSAT_BAL = new CLS_AgrupacionesSAT_BAL();
                    gMaestraInfo.AgrupacionId = agrupacionesSAT_BAL.GetAgrupacionSinClasificar(gMaestraInfo.Origen, gMaestraInfo.TipoComprobante).Id;
                }

                // IsValid becomes true once the header fields are set, before taxes and
                // complements are read. A failure in the later steps still throws out of the
                // method, so callers must rely on the exception rather than on this flag.
                gMaestraInfo.IsValid = true;

                // Both tax lists are rebuilt here, so taxes never accumulate across comprobantes.
                // Any Set...Locales call for this comprobante must come after this point.
                ImpuestosTrasladados = new List<CLS_ImpuestosTrasladosInfo>();
                ImpuestosRetenidos = new List<CLS_ImpuestosRetencionesInfo>();

                #region "IMPUESTOS"
                // Each traslado becomes one record in document order. Id and IdComprobante start
                // at 0, and this class never assigns them other values.
                for (int i = 0; i < comprobante.Impuestos.Traslados.Count; i++)
                {
                    string impuesto = comprobante.Impuestos.Traslados[i].impuesto.ToString();
                    // Rate and amount go through their text into float, which keeps about seven
                    // significant digits. For example, an amount of 1234567.89 is stored as
                    // 1234567.875.
                    float tasa = float.Parse(comprobante.Impuestos.Traslados[i].tasa.ToString());
                    float importe = float.Parse(comprobante.Impuestos.Traslados[i].importe.ToString());

                    CLS_ImpuestosTrasladosInfo impuestoTraslado = new CLS_ImpuestosTrasladosInfo();
                    impuestoTraslado.Id = 0;
                    impuestoTraslado.IdComprobante = 0;
                    impuestoTraslado.impuesto = impuesto;
                    impuestoTraslado.tasa = tasa;
                    impuestoTraslado.importe = importe;

                    ImpuestosTrasladados.Add(impuestoTraslado);
                }

                // Retention records carry only the tax name and amount. The 3.2 retention has no
                // rate to copy.
                for (int i = 0; i < comprobante.Impuestos.Retenciones.Count; i++)
                {
                    string impuesto = comprobante.Impuestos.Retenciones[i].impuesto.ToString();
                    float importe = float.Parse(comprobante.Impuestos.Retenciones[i].importe.ToString());

                    CLS_ImpuestosRetencionesInfo impuestoRetencion = new CLS_ImpuestosRetencionesInfo();
                    impuestoRetencion.Id = 0;
                    impuestoRetencion.IdComprobante = 0;
                    impuestoRetencion.impuesto = impuesto;
                    impuestoRetencion.importe = importe;

                    ImpuestosRetenidos.Add(impuestoRetencion);
                }
                #endregion

                #region "PAGOS"
                // The 3.2 path reads no payment complement: Pagos is only reset to an empty list.
                // DoctosRelacionados and ImpuestosPago are not touched, so they keep whatever an
                // earlier 3.3 parse left in them.
                Pagos = new List<CLS_PagoSATInfo>();
                ComercioExteriorList = new List<CLS_ComercioExteriorSATInfo>();
                // Complemento.Any may be null or empty when the comprobante has no complements,
                // and both cases skip this section. Complemento itself is dereferenced without a
                // check.
                if (comprobante.Complemento.Any != null)
                {
                    if (comprobante.Complemento.Any.Count > 0)
                    {
                        foreach (XmlElement e in comprobante.Complemento.Any)
                        {
                            #region "COMPLEMENTOS COMERCIO EXTERIOR"
                            // Only elements named exactly "cce11:ComercioExterior" are read, so a
                            // different prefix for the same namespace is skipped.
                            if (e.Name == "cce11:ComercioExterior")
                            {
                                ComercioExteriorMercancia = new List<CLS_MercanciaSATInfo>();
                                ComercioExterior = new CLS_ComercioExteriorSATInfo();
                                // Attribute names are lowercased before matching, and unknown
                                // attributes are ignored. CertificadoOrigen and Subdivision go
                                // through Convert.ToInt32, and TipoCambioUSD and TotalUSD go
                                // through Convert.ToDecimal, so a non-numeric value throws and
                                // aborts the whole parse.
                                foreach (XmlAttribute xAtributo in e.Attributes)
                                {
                                    switch (xAtributo.Name.ToLower())
                                    {
                                        case "certificadoorigen":
                                            ComercioExterior.CertificadoOrigen = Convert.ToInt32(xAtributo.Value);
                                            break;
                                        case "clavedepedimento":
                                            ComercioExterior.ClaveDePedimento = xAtributo.Value;
                                            break;
                                        case "incoterm":
                                            ComercioExterior.Incoterm = xAtributo.Value;
                                            break;
                                        case "motivotraslado":
                                            ComercioExterior.MotivoTraslado = xAtributo.Value;
                                            break;
                                        case "numcertificadoorigen":
                                            ComercioExterior.NumCertificadoOrigen = xAtributo.Value;
                                            break;
                                        case "numeroexportadorconfiable":
                                            ComercioExterior.NumeroExportadorConfiable = xAtributo.Value;
                                            break;
                                        case "subdivision":
                                            ComercioExterior.Subdivision = Convert.ToInt32(xAtributo.Value);
                                            break;
                                        case "tipocambiousd":
                                            ComercioExterior.TipoCambioUSD = Convert.ToDecimal(xAtributo.Value);
                                            break;
                                        case "tipooperacion":
                                            ComercioExterior.TipoOperacion = xAtributo.Value;
                                            break;
                                        case "totalusd":
                                            ComercioExterior.TotalUSD = Convert.ToDecimal(xAtributo.Value);
                                            break;
                                        case "version":
                                            ComercioExterior.Version = xAtributo.Value;
                                            break;
                                        case "observaciones":
                                            ComercioExterior.Observaciones = xAtributo.Value;
                                            break;
                                    }
                                }

                                #region "EMISOR"
                                // GetElementsByTagName searches every descendant of the complement
                                // with that exact qualified name. Each match starts a fresh issuer
                                // object, of which only CURP is read from its own attributes.
                                foreach (XmlNode Emisor in e.GetElementsByTagName("cce11:Emisor"))
                                {
                                    CLS_EmisorSATInfo emisorInfoSAT = new CLS_EmisorSATInfo();
                                    foreach (XmlAttribute xAtributo in Emisor.Attributes)
                                    {
                                        switch (xAtributo.Name.ToLower())
                                        {
                                            case "curp":
                                                emisorInfoSAT.Curp = xAtributo.Value;
                                                break;
                                            default:
                                                break;
                                        }
                                    }

                                    // Only child nodes named exactly cce11:Domicilio are read.
                                    // Text and other elements are skipped.
                                    foreach (XmlNode Domicilio in Emisor.ChildNodes)
                                    {
                                        if (Domicilio.Name != "cce11:Domicilio")
                                            continue;

                                        foreach (XmlAttribute xAtributo in Domicilio.Attributes)
                                        {
                                            switch (xAtributo.Name.ToLower())
                                            {
                                                case "calle":
                                                    emisorInfoSAT.Domicilio.Calle = xAtributo.Value;
                                                    break;
                                                case "numeroexterior":
                                                    emisorInfoSAT.Domicilio.NumeroExterior = xAtributo.Value;
                                                    break;
                                                case "numerointerior":
                                                    emisorInfoSAT.Domicilio.NumeroInterior = xAtributo.Value;
                                                    break;
                                                case "colonia":
                                                    emisorInfoSAT.Domicilio.Colonia = xAtributo.Value;
                                                    break;
                                                case "localidad":
                                                    emisorInfoSAT.Domicilio.Localidad = xAtributo.Value;
                                                    break;
                                                case "referencia":
                                                    emisorInfoSAT.Domicilio.Referencia = xAtributo.Value;
                                                    break;
                                                case "municipio":
                                                    emisorInfoSAT.Domicilio.Municipio = xAtributo.Value;
                                                    break;
                                                case "estado":
                                                    emisorInfoSAT.Domicilio.Estado = xAtributo.Value;
                                                    break;
                                                case "pais":
                                                    emisorInfoSAT.Domicilio.Pais = xAtributo.Value;
                                                    break;
                                                case "codigopostal":
                                                    emisorInfoSAT.Domicilio.CodigoPostal = xAtributo.Value;
                                                    break;
                                            }

                                            // The issuer is attached to ComercioExterior only
                                            // here, inside the address-attribute loop. An Emisor
                                            // with no Domicilio, or with a Domicilio that has no
                                            // attributes, is never attached, and its CURP is
                                            // dropped. When several Emisor elements have
                                            // addresses, the last one is kept.
                                            if (emisorInfoSAT != null)
                                            {
                                                ComercioExterior.Emisor = emisorInfoSAT;
                                            }
                                        }
                                    }
                                }
                                #endregion

                                #region "PROPIETARIO"
                                foreach (XmlNode Propietario in e.GetElementsByTagName("cce11:Propietario"))
                                {
                                    CLS_PropietarioSATInfo propietarioInfoSAT = new CLS_PropietarioSATInfo();

                                    foreach (XmlAttribute xAtributo in Propietario.Attributes)
                                    {
                                        switch (xAtributo.Name.ToLower())
                                        {
                                            case "numregidtrib":
                                                propietarioInfoSAT.NumRegIdTrib = xAtributo.Value;
                                                break;
                                            case "residenciafiscal":
                                                propietarioInfoSAT.ResidenciaFiscal = xAtributo.Value;
                                                break;
                                        }
                                    }
                                }
                                #endregion

                                #region "RECEPTOR"
                                // The receiver is attached even without a Domicilio; its address
                                // fields are filled below when a Domicilio is present.
                                foreach (XmlNode Receptor in e.GetElementsByTagName("cce11:Receptor"))
                                {
                                    // Only CURP and NumRegIdTrib are kept from the receiver's own
                                    // attributes. Its address comes from the Domicilio child read
                                    // below.
                                    CLS_ReceptorSATInfo receptorInfoSAT = new CLS_ReceptorSATInfo();
                                    foreach (XmlAttribute xAtributo in Receptor.Attributes)
                                    {
                                        switch (xAtributo.Name.ToLower())
                                        {
                                            case "curp":
                                                receptorInfoSAT.Curp = xAtributo.Value;
                                                break;
                                            case "numregidtrib":
                                                receptorInfoSAT.NumRegIdTrib = xAtributo.Value;
                                                break;
                                            default:
                                                break;
                                        }
                                    }
                                    ComercioExterior.Receptor = receptorInfoSAT;

                                    foreach (XmlNode Domicilio in Receptor.ChildNodes)
                                    {
                                        if (Domicilio.Name != "cce11:Domicilio")
                                            continue;

                                        foreach (XmlAttribute xAtributo in Domicilio.Attributes)
                                        {
                                            switch (xAtributo.Name.ToLower())
                                            {
                                                case "calle":
                                                    receptorInfoSAT.Domicilio.Calle = xAtributo.Value;
                                                    break;
                                                case "numeroexterior":
                                                    receptorInfoSAT.Domicilio.NumeroExterior = xAtributo.Value;
                                                    break;
                                                case "numerointerior":
                                                    receptorInfoSAT.Domicilio.NumeroInterior = xAtributo.Value;
                                                    break;
                                                case "colonia":
                                                    receptorInfoSAT.Domicilio.Colonia = xAtributo.Value;
                                                    break;
                                                case "localidad":
                                                    receptorInfoSAT.Domicilio.Localidad = xAtributo.Value;
                                                    break;
                                                case "referencia":
                                                    receptorInfoSAT.Domicilio.Referencia = xAtributo.Value;
                                                    break;
                                                case "municipio":
                                                    receptorInfoSAT.Domicilio.Municipio = xAtributo.Value;
                                                    break;
                                                case "estado":
                                                    receptorInfoSAT.Domicilio.Estado = xAtributo.Value;
                                                    break;
                                                case "pais":
                                                    receptorInfoSAT.Domicilio.Pais = xAtributo.Value;
                                                    break;
                                                case "codigopostal":
                                                    receptorInfoSAT.Domicilio.CodigoPostal = xAtributo.Value;
                                                    break;
                                            }

                                            // When several receivers exist, the last one wins.
                                            if (receptorInfoSAT != null)
                                            {
                                                ComercioExterior.Receptor = receptorInfoSAT;
                                            }
                                        }
                                    }
                                }
                                #endregion

                                #region "DESTINATARIO"
                                // The recipient keeps CURP, NumRegIdTrib, RFC and name. Like the
                                // issuer, it is attached only from inside its Domicilio attribute
                                // loop, and the last recipient with an address is kept.
                                foreach (XmlNode Destinatario in e.GetElementsByTagName("cce11:Destinatario"))
                                {
                                    CLS_DestinatarioSATInfo destinatarioInfoSAT = new CLS_DestinatarioSATInfo();

                                    foreach (XmlAttribute xAtributo in Destinatario.Attributes)
                                    {
                                        switch (xAtributo.Name.ToLower())
                                        {
                                            case "curp":
                                                destinatarioInfoSAT.Curp = xAtributo.Value;
                                                break;
                                            case "numregidtrib":
                                                destinatarioInfoSAT.NumRegIdTrib = xAtributo.Value;
                                                break;
                                            case "rfc":
                                                destinatarioInfoSAT.Rfc = xAtributo.Value;
                                                break;
                                            case "nombre":
                                                destinatarioInfoSAT.Nombre = xAtributo.Value;
                                                break;
                                        }
                                    }

                                    foreach (XmlNode Domicilio in Destinatario.ChildNodes)
                                    {
                                        if (Domicilio.Name != "cce11:Domicilio")
                                            continue;

                                        foreach (XmlAttribute xAtributo in Domicilio.Attributes)
                                        {
                                            switch (xAtributo.Name.ToLower())
                                            {
                                                case "calle":
                                                    destinatarioInfoSAT.Domicilio.Calle = xAtributo.Value;
                                                    break;
                                                case "numeroexterior":
                                                    destinatarioInfoSAT.Domicilio.NumeroExterior = xAtributo.Value;
                                                    break;
                                                case "numerointerior":
                                                    destinatarioInfoSAT.Domicilio.NumeroInterior = xAtributo.Value;
                                                    break;
                                                case "colonia":
                                                    destinatarioInfoSAT.Domicilio.Colonia = xAtributo.Value;
                                                    break;
                                                case "localidad":
                                                    destinatarioInfoSAT.Domicilio.Localidad = xAtributo.Value;
                                                    break;
                                                case "referencia":
                                                    destinatarioInfoSAT.Domicilio.Referencia = xAtributo.Value;
                                                    break;
                                                case "municipio":
                                                    destinatarioInfoSAT.Domicilio.Municipio = xAtributo.Value;
                                                    break;
                                                case "estado":
                                                    destinatarioInfoSAT.Domicilio.Estado = xAtributo.Value;
                                                    break;
                                                case "pais":
                                                    destinatarioInfoSAT.Domicilio.Pais = xAtributo.Value;
                                                    break;
                                                case "codigopostal":
                                                    destinatarioInfoSAT.Domicilio.CodigoPostal = xAtributo.Value;
                                                    break;
                                            }

                                            if (destinatarioInfoSAT != null)
                                            {
                                                ComercioExterior.Destinatario = destinatarioInfoSAT;
                                            }
                                        }
                                    }
                                }
                                #endregion

                                #region "MERCANCIA"
                                // Each cce11:Mercancia becomes one entry of
                                // ComercioExterior.Mercancias, in document order. CantidadAduana,
                                // ValorUnitarioAduana and ValorDolares go through
                                // Convert.ToDecimal, so non-numeric text throws.
                                foreach (XmlNode Mercancia in e.GetElementsByTagName("cce11:Mercancia"))
                                {
                                    CLS_MercanciaSATInfo mercanciaInfoSAT = new CLS_MercanciaSATInfo();

                                    foreach (XmlAttribute xAtributo in Mercancia.Attributes)
                                    {
                                        switch (xAtributo.Name.ToLower())
                                        {
                                            case "noidentificacion":
                                                mercanciaInfoSAT.NoIdentificacion = xAtributo.Value;
                                                break;
                                            case "fraccionarancelaria":
                                                mercanciaInfoSAT.FraccionArancelaria = xAtributo.Value;
                                                break;
                                            case "cantidadaduana":
                                                mercanciaInfoSAT.CantidadAduana = Convert.ToDecimal(xAtributo.Value);
                                                break;
                                            case "unidadaduana":
                                                mercanciaInfoSAT.UnidadAduana = xAtributo.Value;
                                                break;
                                            case "valorunitarioaduana":
                                                mercanciaInfoSAT.ValorUnitarioAduana = Convert.ToDecimal(xAtributo.Value);
                                                break;
                                            case "valordolares":
                                                mercanciaInfoSAT.ValorDolares = Convert.ToDecimal(xAtributo.Value);
                                                break;
                                        }
                                    }

                                    foreach (XmlNode DescripcionesEspecíficas in Mercancia.ChildNodes)
                                    {
                                        if (DescripcionesEspecíficas.Name != "cce11:DescripcionesEspecificas")
                                            continue;

                                        // One description object is added per
                                        // DescripcionesEspecificas child, even when none of its
                                        // attributes is recognised, so the count always matches
                                        // the XML.
                                        CLS_DescipcionEspecificaSATInfo descripcionEspecificaSAT = new CLS_DescipcionEspecificaSATInfo();

                                        foreach (XmlAttribute xAtributo in DescripcionesEspecíficas.Attributes)
                                        {
                                            switch (xAtributo.Name.ToLower())
                                            {
                                                case "marca":
                                                    descripcionEspecificaSAT.Marca = xAtributo.Value;
                                                    break;
                                                case "modelo":
                                                    descripcionEspecificaSAT.Modelo = xAtributo.Value;
                                                    break;
                                                case "submodelo":
                                                    descripcionEspecificaSAT.SubModelo = xAtributo.Value;
                                                    break;
                                                case "numeroserie":
                                                    descripcionEspecificaSAT.NumeroSerie = xAtributo.Value;
                                                    break;
                                            }
                                        }

                                        mercanciaInfoSAT.DescripcionesEspecificas.Add(descripcionEspecificaSAT);
                                    }

                                    ComercioExterior.Mercancias.Add(mercanciaInfoSAT);
                                }
                                #endregion

                                if (ComercioExterior != null)
                                {
                                    // Added once per complement element, after its issuer,
                                    // receiver, recipient and goods have been filled.
                                    ComercioExteriorList.Add(ComercioExterior);
                                }
                            }
                            #endregion
                        }
                    }
                }

                #endregion
            }
            catch (Exception ex)
            {
                // The timestamps set here are overwritten by the finally block with the date part
                // only. Callers receive a plain Exception that carries only the original message.
                BitacoraInfo.Message = ex.Message;
                BitacoraInfo.FechaDeEvento = DateTime.Now;
                BitacoraInfo.FechaImportacion = DateTime.Now;
                throw new Exception(ex.Message);
            }
            finally
            {
                // Runs after both success and failure. FileName and FullFileName are both the UUID
                // plus ".xml". If the failure happened before the UUID was read and uuid is null
                // or empty, both are just ".xml".
                BitacoraInfo.FileName = string.Format("{0}.xml", gMaestraInfo.uuid);
                BitacoraInfo.FechaImportacion = DateTime.Now.Date;
                // This method never sets gMaestraInfo.XML, so the value reflects what the caller
                // stored. An empty value is logged as the "No se reconoce como archivo válido"
                // text.
                BitacoraInfo.XML = string.IsNullOrEmpty(gMaestraInfo.XML) ? "No se reconoce como archivo válido" : gMaestraInfo.XML;
                BitacoraInfo.FullFileName = string.Format("{0}.xml", gMaestraInfo.uuid);
                // The origin falls back to "Desconocido" when the failure came before
                // GetComprobanteOrigen ran.
                BitacoraInfo.Origen = string.IsNullOrEmpty(gMaestraInfo.Origen) ? "Desconocido" : gMaestraInfo.Origen;
                BitacoraInfo.FechaDeEvento = DateTime.Now.Date;
                // Web imports log "Desconocido" as the user and "Importación Web" as the event.
                // Other imports log gUsuario.Login, so gUsuario must be set for them.
                BitacoraInfo.Usuario = this.IsWebImporting ? "Desconocido" : gUsuario.Login;
                BitacoraInfo.Evento = this.IsWebImporting ? "Importación Web" : "Importación";

            }

            return gMaestraInfo;
        }

        /// <summary>
        /// Maps a CFDI 3.3 type letter to the lowercase name stored in TipoComprobante. The input
        /// is uppercased first, so "i" and "I" both give "ingreso". Unknown text is returned
        /// lowercased, so "Ingreso" gives "ingreso". A null argument throws on ToUpper.
        /// </summary>
        public string getTipoComprobante(string tipo)
        {
            string nuevo = "";
            switch (tipo.ToUpper())
            {
                case "P":
                    nuevo = "pago";
                    break;
                case "I":
                    nuevo = "ingreso";
                    break;
                case "E":
                    nuevo = "egreso";
                    break;
                case "T":
                    nuevo = "traslado";
                    break;
                // N is mapped to the same name as E, so both kinds share the "egreso" groupings.
                case "N":
                    nuevo = "egreso";
                    break;
                default:
                    nuevo = tipo.ToLower();
                    break;
            }



            return nuevo;
        }


        /// <summary>
        /// Fecha:          13/09/2017
        /// Descripción:    Método para llenar objeto de tipo CLS_gMaestraInfo con CFDI v3.3.
        /// </summary>
        /// <param name="gMaestraInfo">Info de CLS_gMaestraInfo a llenar.</param>
        /// <param name="comprobante">Objeto tipo LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante</param>
        /// <returns></returns>
        public CLS_gMaestraInfo GetXMLInfo3_3(CLS_gMaestraInfo gMaestraInfo, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante comprobante, CLS_BitacoraInfo BitacoraInfo)
        {
            // Follows the same steps as the 3.2 method, using the CFDI 3.3 property names. It adds
            // tax-code mapping, a discount fallback from concepts, a payment-complement pass and a
            // separate foreign-trade pass. A null BitacoraInfo is again replaced by a local record
            // that the caller never sees.
            if (BitacoraInfo == null)
                BitacoraInfo = new CLS_BitacoraInfo();

            CLS_GeneralConfig_BAL generalConfig_BAL = new CLS_GeneralConfig_BAL
            {
                ConnectionString = this.ConnectionString
            };

            CLS_GeneralConfig_Info generalConfig_Info = GralConfig != null ? GralConfig : generalConfig_BAL.GetGeneralConfigInfo();

            //5.- ASIGNAMOS LAS PROPIEDADES A LA VARIABLE gMaestraInfo QUE SERÁ RETORNADA
            DateTime date = new DateTime();
            try
            {
                if (comprobante == null)
                    throw new Exception("No se recibió el objeto comprobante.");

                comprobante.Serie = comprobante.Serie == null ? "" : comprobante.Serie;

                //DATOS DEL COMPROBANTE
                gMaestraInfo.VersionCFDI = comprobante.Version;
                // The type letter is mapped here, for example "I" becomes "ingreso", and the
                // grouping lookup below matches against that mapped text.
                gMaestraInfo.TipoComprobante = getTipoComprobante(comprobante.TipoDeComprobante.ToString());
                gMaestraInfo.Serie = comprobante.Serie;
                gMaestraInfo.Folio = comprobante.Folio;
                // Same dependency on ActualDataSet as the 3.2 method: row 0 of the
                // TimbreFiscalDigital and Comprobante tables must exist and hold dates
                // Convert.ToDateTime accepts.
                gMaestraInfo.FechaTimbrado = Convert.ToDateTime(this.ActualDataSet.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"]);
                gMaestraInfo.FechaFacturacion = Convert.ToDateTime(this.ActualDataSet.Tables["Comprobante"].Rows[0]["fecha"]);
                gMaestraInfo.RFCEmisor = comprobante.Emisor.Rfc;
                gMaestraInfo.RFCReceptor = comprobante.Receptor.Rfc;
                gMaestraInfo.Subtotal = Convert.ToDouble(comprobante.SubTotal);
                gMaestraInfo.Total = Convert.ToDouble(comprobante.Total);
                gMaestraInfo.Descuento = Convert.ToDouble(comprobante.Descuento);
                gMaestraInfo.uuid = this.ActualDataSet.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();

                //OBTENER EL IVA RECORRIENDO TODOS LOS TRASLADOS
                gMaestraInfo.Iva = 0;
                // In 3.3 the tax is a code, and only code "002" adds to Iva. For example, 002 with
                // 16.00 and 003 with 8.00 give Iva = 16.
                if (comprobante.Impuestos.Traslados.Count > 0)
                {
                    foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteImpuestosTraslado traslado in comprobante.Impuestos.Traslados)
                        if (traslado.Impuesto.ToString() == "002")
                            gMaestraInfo.Iva += Convert.ToDouble(traslado.Importe);
                }


                // Same fiscal-date rule as the 3.2 method: an exact "Fecha de Timbrado" or an
                // empty setting uses the stamp date, and any other text uses the issue date.
                if (string.Equals(generalConfig_Info.TipoFecha, "Fecha de Timbrado"))
                    date = Convert.ToDateTime(gMaestraInfo.FechaTimbrado);
                else
                    date = string.IsNullOrEmpty(generalConfig_Info.TipoFecha) ? Convert.ToDateTime(gMaestraInfo.FechaTimbrado) : gMaestraInfo.FechaFacturacion;

                //DATOS DEL EMISOR
                gMaestraInfo.RazonSocialEmisor = comprobante.Emisor.Nombre;

                //DATOS DEL RECEPTOR
                gMaestraInfo.RazonSocialReceptor = comprobante.Receptor.Nombre;

                //DATOS FISCALES
                gMaestraInfo.Año = date.Year;
                gMaestraInfo.Mes = GetMonthName(date);
                gMaestraInfo.Moneda = !string.IsNullOrEmpty(comprobante.Moneda) ? comprobante.Moneda : "";
                gMaestraInfo.TipoDeCambio = 1;
                // TipoCambio is tested through its text form. The default of 1 stays unless that
                // text parses as a double, and the conversion then reads the original value.
                if (!string.IsNullOrEmpty(comprobante.TipoCambio.ToString()))
                {
                    double number;
                    if (double.TryParse(comprobante.TipoCambio.ToString(), out number))
                        gMaestraInfo.TipoDeCambio = Convert.ToDouble(comprobante.TipoCambio);
                }
                gMaestraInfo.FormaDePago = !string.IsNullOrEmpty(comprobante.FormaPago) ? comprobante.FormaPago : "";
                gMaestraInfo.MetodoDePago = !string.IsNullOrEmpty(comprobante.MetodoPago) ? comprobante.MetodoPago : "";
                gMaestraInfo.LugarExpedicion = !string.IsNullOrEmpty(comprobante.LugarExpedicion) ? comprobante.LugarExpedicion : "";

                //Tipo de Comprobante SAT (DEFAULT)
                gMaestraInfo.Origen = base.GetComprobanteOrigen3_3(comprobante);
                if (AgrupacionesList != null)
                {
                    var agrupacion = AgrupacionesList.Find(x => x.Origen == gMaestraInfo.Origen && x.TipoComprobante == gMaestraInfo.TipoComprobante && x.Nombre == "Sin clasificar");
                    if (agrupacion != null)
                        gMaestraInfo.AgrupacionId = agrupacion.Id;
                }
                else {
                    CLS_AgrupacionesSAT_BAL agrupacionesSAT_BAL = new CLS_AgrupacionesSAT_BAL();
                    CLS_AgrupacionesInfo agrupacionSinClasificar = new CLS_AgrupacionesInfo();
                    agrupacionSinClasificar = agrupacionesSAT_BAL.GetAgrupacionSinClasificar(gMaestraInfo.Origen, gMaestraInfo.TipoComprobante);
                    // A null result from GetAgrupacionSinClasificar leaves AgrupacionId as the
                    // caller set it.
                    if(agrupacionSinClasificar != null)
                    {
                        gMaestraInfo.AgrupacionId = agrupacionSinClasificar.Id;
                    }
                }

                // As in the 3.2 method, the flag is set before taxes and complements are parsed,
                // and later failures surface only as the thrown exception.
                gMaestraInfo.IsValid = true;

                ImpuestosTrasladados = new List<CLS_ImpuestosTrasladosInfo>();
                ImpuestosRetenidos = new List<CLS_ImpuestosRetencionesInfo>();

                #region "IMPUESTOS"
                for (int i = 0; i < comprobante.Impuestos.Traslados.Count; i++)
                {
                    string impuesto = "";
                    // Codes 001, 002 and 003 become ISR, IVA and IEPS. Any other code leaves the
                    // name empty rather than keeping the code.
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
                    string tipoFactor = comprobante.Impuestos.Traslados[i].TipoFactor.ToString();
                    // An "Exento" factor, compared in any case, has no rate, so tasa becomes 0
                    // without reading TasaOCuota. Otherwise TasaOCuota, for example 0.160000, is
                    // parsed into float as 0.16.
                    float tasa = tipoFactor.ToUpper() == "EXENTO" ? 0 : float.Parse(comprobante.Impuestos.Traslados[i].TasaOCuota.ToString());
                    float importe = float.Parse(comprobante.Impuestos.Traslados[i].Importe.ToString());

                    CLS_ImpuestosTrasladosInfo impuestoTraslado = new CLS_ImpuestosTrasladosInfo();
                    impuestoTraslado.Id = 0;
                    impuestoTraslado.IdComprobante = 0;
                    impuestoTraslado.impuesto = impuesto;
                    impuestoTraslado.tasa = tasa;
                    impuestoTraslado.importe = importe;
                    // The factor text is recorded only on this 3.3 path. The 3.2 records leave
                    // tipoFactor unset.
                    impuestoTraslado.tipoFactor = tipoFactor;

                    ImpuestosTrasladados.Add(impuestoTraslado);
                }

                for (int i = 0; i < comprobante.Impuestos.Retenciones.Count; i++)
                {
                    string impuesto = "";

                    // Retentions use the same code mapping as transfers, and only the mapped name
                    // and the amount are kept.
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
                    float importe = float.Parse(comprobante.Impuestos.Retenciones[i].Importe.ToString());

                    CLS_ImpuestosRetencionesInfo impuestoRetencion = new CLS_ImpuestosRetencionesInfo();
                    impuestoRetencion.Id = 0;
                    impuestoRetencion.IdComprobante = 0;
                    impuestoRetencion.impuesto = impuesto;
                    impuestoRetencion.importe = importe;

                    ImpuestosRetenidos.Add(impuestoRetencion);
                }
                #endregion

                #region "DESCUENTO"
                // When the header discount is 0, the concept discounts are summed instead. For
                // example, a header of 0 with concepts of 10 and 5 gives 15. A non-zero header
                // value is kept and the concepts are not added to it.
                if (gMaestraInfo.Descuento == 0)
                {
                    for (int i = 0; i < comprobante.Conceptos.Count; i++)
                    {
                        gMaestraInfo.Descuento += Convert.ToDouble(comprobante.Conceptos[i].Descuento);
                    }
                }
                #endregion

                #region "PAGOS"
                // Reset even when no payment complement exists, so GetPagos returns an empty list
                // for ordinary invoices.
                Pagos = new List<CLS_PagoSATInfo>();
                if (comprobante.Complemento.Any != null)
                {
                    if (comprobante.Complemento.Any.Count > 0)
                    {
                        foreach (XmlElement e in comprobante.Complemento.Any)
                        {
                            // Both the "pago10" and "pagos10" prefixes are accepted for the
                            // complement and, further down, for each of its child elements.
                            if (e.Name == "pago10:Pagos" || e.Name == "pagos10:Pagos")
                            {
                                // Reset again for each matching complement element, so if two
                                // exist, only the last one's payments remain.
                                Pagos = new List<CLS_PagoSATInfo>();

                                // Payments are searched under "pago10" first and under "pagos10"
                                // only when none are found, so in a complement mixing both
                                // prefixes only the "pago10" ones are read.
                                XmlNodeList xPagos = e.GetElementsByTagName("pago10:Pago");

                                if (xPagos.Count == 0)
                                    xPagos = e.GetElementsByTagName("pagos10:Pago");

                                foreach (XmlNode xPago in xPagos)
                                {
                                    CLS_PagoSATInfo pago = new CLS_PagoSATInfo();

                                    #region "INFO PAGO
                                    // All payment attributes, including dates and amounts, are
                                    // kept as raw strings. Names are compared lowercased and
                                    // unknown ones are ignored.
                                    foreach (XmlAttribute atribPago in xPago.Attributes)
                                    {
                                        switch (atribPago.Name.ToLower())
                                        {
                                            case "fechapago":
                                                pago.FechaPago = atribPago.Value;
                                                break;
                                            case "formadepagop":
                                                pago.FormaDePagoP = atribPago.Value;
                                                break;
                                            case "monedap":
                                                pago.MonedaP = atribPago.Value;
                                                break;
                                            case "tipocambiop":
                                                pago.TipoCambioP = atribPago.Value;
                                                break;
                                            case "monto":
                                                pago.Monto = atribPago.Value;
                                                break;
                                            case "numoperacion":
                                                pago.NumOperacion = atribPago.Value;
                                                break;
                                            case "rfcemisorctaord":
                                                pago.RfcEmisorCtaOrd = atribPago.Value;
                                                break;
                                            case "nombancoordext":
                                                pago.NomBancoOrdExt = atribPago.Value;
                                                break;
                                            case "ctaordenante":
                                                pago.CtaOrdenante = atribPago.Value;
                                                break;
                                            case "rfcemisorctaben":
                                                pago.RfcEmisorCtaBen = atribPago.Value;
                                                break;
                                            case "ctabeneficiario":
                                                pago.CtaBeneficiario = atribPago.Value;
                                                break;
                                            case "tipocadpago":
                                                pago.TipoCadPago = atribPago.Value;
                                                break;
                                            case "certpago":
                                                pago.CertPago = atribPago.Value;
                                                break;
                                            case "cadpago":
                                                pago.CadPago = atribPago.Value;
                                                break;
                                            case "sellopago":
                                                pago.SelloPago = atribPago.Value;
                                                break;
                                        }
                                    }
                                    #endregion

                                    #region "INFO DOCUMENTOS"
                                    // pago.Documentos collects this payment's documents.
                                    // DoctosRelacionados is recreated for each payment, so after
                                    // the loop it holds only the last payment's documents.
                                    pago.Documentos = new List<CLS_DoctoRelacionado>();
                                    DoctosRelacionados = new List<CLS_DoctoRelacionadoSATInfo>();
                                    // Only direct children named DoctoRelacionado with either
                                    // prefix are read. Impuestos and other children are skipped in
                                    // this loop and handled below.
                                    foreach (XmlNode xDocto in xPago.ChildNodes)
                                    {
                                        if (xDocto.Name != "pago10:DoctoRelacionado" && xDocto.Name != "pagos10:DoctoRelacionado")
                                            continue;

                                        CLS_DoctoRelacionadoSATInfo doctoRelacionado = new CLS_DoctoRelacionadoSATInfo();

                                        // Document values, including amounts and the installment
                                        // number, are stored as strings exactly as they appear in
                                        // the XML.
                                        foreach (XmlAttribute atribDocto in xDocto.Attributes)
                                        {
                                            switch (atribDocto.Name.ToLower())
                                            {
                                                case "iddocumento":
                                                    doctoRelacionado.IdDocumento = atribDocto.Value;
                                                    break;
                                                case "serie":
                                                    doctoRelacionado.Serie = atribDocto.Value;
                                                    break;
                                                case "folio":
                                                    doctoRelacionado.Folio = atribDocto.Value;
                                                    break;
                                                case "monedadr":
                                                    doctoRelacionado.MonedaDR = atribDocto.Value;
                                                    break;
                                                case "tipocambiodr":
                                                    doctoRelacionado.TipoCambioDR = atribDocto.Value;
                                                    break;
                                                case "metododepagodr":
                                                    doctoRelacionado.MetodoDePagoDR = atribDocto.Value;
                                                    break;
                                                case "numparcialidad":
                                                    doctoRelacionado.NumParcialidad = atribDocto.Value;
                                                    break;
                                                case "impsaldoant":
                                                    doctoRelacionado.ImpSaldoAnt = atribDocto.Value;
                                                    break;
                                                case "imppagado":
                                                    doctoRelacionado.ImpPagado = atribDocto.Value;
                                                    break;
                                                case "impsaldoinsoluto":
                                                    doctoRelacionado.ImpSaldoInsoluto = atribDocto.Value;
                                                    break;
                                            }
                                        }
                                        pago.Documentos.Add(doctoRelacionado);
                                        DoctosRelacionados.Add(doctoRelacionado);
                                    }
                                    #endregion

                                    #region "IMPUESTOS DE PAGO"
                                    // Same per-payment pattern as the documents: pago.Impuestos
                                    // keeps this payment's blocks, while ImpuestosPago is
                                    // recreated per payment and ends with the last one's.
                                    pago.Impuestos = new List<CLS_Impuestos>();
                                    ImpuestosPago = new List<CLS_ImpuestosSATInfo>();
                                    foreach (XmlNode xImpuestos in xPago.ChildNodes)
                                    {
                                        if (xImpuestos.Name != "pago10:Impuestos" && xImpuestos.Name != "pagos10:Impuestos")
                                            continue;

                                        CLS_ImpuestosSATInfo impuestosPago = new CLS_ImpuestosSATInfo();

                                        #region "IMPUESTOS PAGO"
                                        // The two totals are kept as raw strings. An Impuestos
                                        // block without them leaves those fields unset.
                                        foreach (XmlAttribute atribImpuestos in xImpuestos.Attributes)
                                        {
                                            switch (atribImpuestos.Name.ToLower())
                                            {
                                                case "totalimpuestosretenidos":
                                                    impuestosPago.TotalImpuestosRetenidos = atribImpuestos.Value;
                                                    break;
                                                case "totalimpuestostrasladados":
                                                    impuestosPago.TotalImpuestosTrasladados = atribImpuestos.Value;
                                                    break;
                                            }
                                        }
                                        #endregion

                                        #region "RETENCIONES PAGO"
                                        // The retention and transfer lists are created only when
                                        // the Impuestos element has child nodes. Otherwise this
                                        // code leaves them unassigned.
                                        if (xImpuestos.HasChildNodes)
                                        {
                                            impuestosPago.Retenciones = new List<CLS_Retencion>();
                                            foreach (XmlNode xRetencion in xImpuestos.SelectNodes("*/*"))
                                            {
                                                if (xRetencion.Name != "pago10:Retencion" && xRetencion.Name != "pagos10:Retencion")
                                                    continue;

                                                CLS_RetencionSATInfo retencion = new CLS_RetencionSATInfo();

                                                foreach (XmlAttribute atribRetencion in xRetencion.Attributes)
                                                {
                                                    switch (atribRetencion.Name.ToLower())
                                                    {
                                                        case "impuesto":
                                                            // A code other than 001, 002 or 003 leaves Impuesto
                                                            // unset on the retention while its amount is still
                                                            // stored.
                                                            switch (atribRetencion.Value.ToString())
                                                            {
                                                                case "001":
                                                                    retencion.Impuesto = "ISR";
                                                                    break;
                                                                case "002":
                                                                    retencion.Impuesto = "IVA";
                                                                    break;
                                                                case "003":
                                                                    retencion.Impuesto = "IEPS";
                                                                    break;
                                                            }
                                                            break;
                                                        case "importe":
                                                            retencion.Importe = atribRetencion.Value;
                                                            break;
                                                        default: break;
                                                    }
                                                }

                                                impuestosPago.Retenciones.Add(retencion);
                                            }
                                        }
                                        #endregion

                                        #region "TRASLADOS PAGO"
                                        if (xImpuestos.HasChildNodes)
                                        {
                                            impuestosPago.Traslados = new List<CLS_Traslado>();
                                            // Same grandchild selection as the retention loop,
                                            // this time keeping only Traslado elements with either
                                            // prefix.
                                            foreach (XmlNode xTraslado in xImpuestos.SelectNodes("*/*"))
                                            {
                                                if (xTraslado.Name != "pago10:Traslado" && xTraslado.Name != "pagos10:Traslado")
                                                    continue;

                                                CLS_TrasladoSATInfo traslado = new CLS_TrasladoSATInfo();

                                                foreach (XmlAttribute atribTraslado in xTraslado.Attributes)
                                                {
                                                    switch (atribTraslado.Name.ToLower())
                                                    {
                                                        case "impuesto":
                                                            switch (atribTraslado.Value.ToString())
                                                            {
                                                                case "001":
                                                                    traslado.Impuesto = "ISR";
                                                                    break;
                                                                case "002":
                                                                    traslado.Impuesto = "IVA";
                                                                    break;
                                                                case "003":
                                                                    traslado.Impuesto = "IEPS";
                                                                    break;
                                                            }
                                                            break;
                                                        case "importe":
                                                            traslado.Importe = atribTraslado.Value;
                                                            break;
                                                        // The factor and rate are kept as strings. The
                                                        // payment path does not zero the rate for "Exento"
                                                        // as the comprobante-level tax loop does.
                                                        case "tipofactor":
                                                            traslado.TipoFactor = atribTraslado.Value;
                                                            break;
                                                        case "tasaocuota":
                                                            traslado.TasaOCuota = atribTraslado.Value;
                                                            break;
                                                        default: break;
                                                    }
                                                }

                                                impuestosPago.Traslados.Add(traslado);
                                            }
                                        }
                                        #endregion

                                        // Each Impuestos block is added both to its own payment
                                        // and to the static ImpuestosPago list.
                                        pago.Impuestos.Add(impuestosPago);
                                        ImpuestosPago.Add(impuestosPago);
                                    }
                                    #endregion

                                    // Added after its documents and taxes, in the order the Pago
                                    // elements were found.
                                    Pagos.Add(pago);
                                }
                            }
                        }
                    }
                }
                #endregion

                #region "COMPLEMENTOS COMERCIO EXTERIOR"
                // Foreign-trade parsing runs as a second pass over the same complements, after the
                // payment pass. Its list is reset here, so a comprobante without the complement
                // yields an empty list.
                ComercioExteriorList = new List<CLS_ComercioExteriorSATInfo>();
                if (comprobante.Complemento.Any != null)
                {
                    if (comprobante.Complemento.Any.Count > 0)
                    {
                        foreach (XmlElement e in comprobante.Complemento.Any)
                        {
                            // Same foreign-trade parsing as in GetXMLInfo, including the rule that
                            // issuer and recipient are attached only through address attributes.
                            if (e.Name == "cce11:ComercioExterior")
                            {
                                ComercioExteriorMercancia = new List<CLS_MercanciaSATInfo>();
                                ComercioExterior = new CLS_ComercioExteriorSATInfo();
                                // As in the 3.2 method, the integer and decimal attributes throw
                                // on non-numeric text and abort the parse.
                                foreach (XmlAttribute xAtributo in e.Attributes)
                                {
                                    switch (xAtributo.Name.ToLower())
                                    {
                                        case "certificadoorigen":
                                            ComercioExterior.CertificadoOrigen = Convert.ToInt32(xAtributo.Value);
                                            break;
                                        case "clavedepedimento":
                                            ComercioExterior.ClaveDePedimento = xAtributo.Value;
                                            break;
                                        case "incoterm":
                                            ComercioExterior.Incoterm = xAtributo.Value;
                                            break;
                                        case "motivotraslado":
                                            ComercioExterior.MotivoTraslado = xAtributo.Value;
                                            break;
                                        case "numcertificadoorigen":
                                            ComercioExterior.NumCertificadoOrigen = xAtributo.Value;
                                            break;
                                        case "numeroexportadorconfiable":
                                            ComercioExterior.NumeroExportadorConfiable = xAtributo.Value;
                                            break;
                                        case "subdivision":
                                            ComercioExterior.Subdivision = Convert.ToInt32(xAtributo.Value);
                                            break;
                                        case "tipocambiousd":
                                            ComercioExterior.TipoCambioUSD = Convert.ToDecimal(xAtributo.Value);
                                            break;
                                        case "tipooperacion":
                                            ComercioExterior.TipoOperacion = xAtributo.Value;
                                            break;
                                        case "totalusd":
                                            ComercioExterior.TotalUSD = Convert.ToDecimal(xAtributo.Value);
                                            break;
                                        case "version":
                                            ComercioExterior.Version = xAtributo.Value;
                                            break;
                                        case "observaciones":
                                            ComercioExterior.Observaciones = xAtributo.Value;
                                            break;
                                    }
                                }

                                #region "EMISOR"
                                // Here too the issuer is attached only from inside its Domicilio
                                // attribute loop. Without such attributes ComercioExterior.Emisor
                                // stays unset, and with several Emisor elements the last one with
                                // an address is kept.
                                foreach (XmlNode Emisor in e.GetElementsByTagName("cce11:Emisor"))
                                {
                                    CLS_EmisorSATInfo emisorInfoSAT = new CLS_EmisorSATInfo();
                                    foreach (XmlAttribute xAtributo in Emisor.Attributes)
                                    {
                                        switch (xAtributo.Name.ToLower())
                                        {
                                            case "curp":
                                                emisorInfoSAT.Curp = xAtributo.Value;
                                                break;
                                            default:
                                                break;
                                        }
                                    }

                                    foreach (XmlNode Domicilio in Emisor.ChildNodes)
                                    {
                                        if (Domicilio.Name != "cce11:Domicilio")
                                            continue;

                                        foreach (XmlAttribute xAtributo in Domicilio.Attributes)
                                        {
                                            switch (xAtributo.Name.ToLower())
                                            {
                                                case "calle":
                                                    emisorInfoSAT.Domicilio.Calle = xAtributo.Value;
                                                    break;
                                                case "numeroexterior":
                                                    emisorInfoSAT.Domicilio.NumeroExterior = xAtributo.Value;
                                                    break;
                                                case "numerointerior":
                                                    emisorInfoSAT.Domicilio.NumeroInterior = xAtributo.Value;
                                                    break;
                                                case "colonia":
                                                    emisorInfoSAT.Domicilio.Colonia = xAtributo.Value;
                                                    break;
                                                case "localidad":
                                                    emisorInfoSAT.Domicilio.Localidad = xAtributo.Value;
                                                    break;
                                                case "referencia":
                                                    emisorInfoSAT.Domicilio.Referencia = xAtributo.Value;
                                                    break;
                                                case "municipio":
                                                    emisorInfoSAT.Domicilio.Municipio = xAtributo.Value;
                                                    break;
                                                case "estado":
                                                    emisorInfoSAT.Domicilio.Estado = xAtributo.Value;
                                                    break;
                                                case "pais":
                                                    emisorInfoSAT.Domicilio.Pais = xAtributo.Value;
                                                    break;
                                                case "codigopostal":
                                                    emisorInfoSAT.Domicilio.CodigoPostal = xAtributo.Value;
                                                    break;
                                            }

                                            if (emisorInfoSAT != null)
                                            {
                                                ComercioExterior.Emisor = emisorInfoSAT;
                                            }
                                        }
                                    }
                                }
                                #endregion

                                #region "PROPIETARIO"
                                foreach (XmlNode Propietario in e.GetElementsByTagName("cce11:Propietario"))
                                {
                                    CLS_PropietarioSATInfo propietarioInfoSAT = new CLS_PropietarioSATInfo();

                                    foreach (XmlAttribute xAtributo in Propietario.Attributes)
                                    {
                                        switch (xAtributo.Name.ToLower())
                                        {
                                            case "numregidtrib":
                                                propietarioInfoSAT.NumRegIdTrib = xAtributo.Value;
                                                break;
                                            case "residenciafiscal":
                                                propietarioInfoSAT.ResidenciaFiscal = xAtributo.Value;
                                                break;
                                        }
                                    }
                                }
                                #endregion

                                #region "RECEPTOR"
                                foreach (XmlNode Receptor in e.GetElementsByTagName("cce11:Receptor"))
                                {
                                    CLS_ReceptorSATInfo receptorInfoSAT = new CLS_ReceptorSATInfo();
                                    foreach (XmlAttribute xAtributo in Receptor.Attributes)
                                    {
                                        switch (xAtributo.Name.ToLower())
                                        {
                                            case "curp":
                                                receptorInfoSAT.Curp = xAtributo.Value;
                                                break;
                                            case "numregidtrib":
                                                receptorInfoSAT.NumRegIdTrib = xAtributo.Value;
                                                break;
                                            default:
                                                break;
                                        }
                                    }
                                    // The receiver is assigned before its address is read, so it
                                    // is attached even when it has no Domicilio. The Domicilio
                                    // loop below assigns the same object again, and with several
                                    // receivers the last one is kept.
                                    ComercioExterior.Receptor = receptorInfoSAT;

                                    foreach (XmlNode Domicilio in Receptor.ChildNodes)
                                    {
                                        if (Domicilio.Name != "cce11:Domicilio")
                                            continue;

                                        foreach (XmlAttribute xAtributo in Domicilio.Attributes)
                                        {
                                            switch (xAtributo.Name.ToLower())
                                            {
                                                case "calle":
                                                    receptorInfoSAT.Domicilio.Calle = xAtributo.Value;
                                                    break;
                                                case "numeroexterior":
                                                    receptorInfoSAT.Domicilio.NumeroExterior = xAtributo.Value;
                                                    break;
                                                case "numerointerior":
                                                    receptorInfoSAT.Domicilio.NumeroInterior = xAtributo.Value;
                                                    break;
                                                case "colonia":
                                                    receptorInfoSAT.Domicilio.Colonia = xAtributo.Value;
                                                    break;
                                                case "localidad":
                                                    receptorInfoSAT.Domicilio.Localidad = xAtributo.Value;
                                                    break;
                                                case "referencia":
                                                    receptorInfoSAT.Domicilio.Referencia = xAtributo.Value;
                                                    break;
                                                case "municipio":
                                                    receptorInfoSAT.Domicilio.Municipio = xAtributo.Value;
                                                    break;
                                                case "estado":
                                                    receptorInfoSAT.Domicilio.Estado = xAtributo.Value;
                                                    break;
                                                case "pais":
                                                    receptorInfoSAT.Domicilio.Pais = xAtributo.Value;
                                                    break;
                                                case "codigopostal":
                                                    receptorInfoSAT.Domicilio.CodigoPostal = xAtributo.Value;
                                                    break;
                                            }

                                            if (receptorInfoSAT != null)
                                            {
                                                ComercioExterior.Receptor = receptorInfoSAT;
                                            }
                                        }
                                    }
                                }
                                #endregion

                                #region "DESTINATARIO"
                                // The recipient, like the issuer, is attached only when a
                                // Domicilio with attributes is present. Its CURP, NumRegIdTrib,
                                // RFC and name are read first.
                                foreach (XmlNode Destinatario in e.GetElementsByTagName("cce11:Destinatario"))
                                {
                                    CLS_DestinatarioSATInfo destinatarioInfoSAT = new CLS_DestinatarioSATInfo();

                                    foreach (XmlAttribute xAtributo in Destinatario.Attributes)
                                    {
                                        switch (xAtributo.Name.ToLower())
                                        {
                                            case "curp":
                                                destinatarioInfoSAT.Curp = xAtributo.Value;
                                                break;
                                            case "numregidtrib":
                                                destinatarioInfoSAT.NumRegIdTrib = xAtributo.Value;
                                                break;
                                            case "rfc":
                                                destinatarioInfoSAT.Rfc = xAtributo.Value;
                                                break;
                                            case "nombre":
                                                destinatarioInfoSAT.Nombre = xAtributo.Value;
                                                break;
                                        }
                                    }

                                    foreach (XmlNode Domicilio in Destinatario.ChildNodes)
                                    {
                                        if (Domicilio.Name != "cce11:Domicilio")
                                            continue;

                                        foreach (XmlAttribute xAtributo in Domicilio.Attributes)
                                        {
                                            switch (xAtributo.Name.ToLower())
                                            {
                                                case "calle":
                                                    destinatarioInfoSAT.Domicilio.Calle = xAtributo.Value;
                                                    break;
                                                case "numeroexterior":
                                                    destinatarioInfoSAT.Domicilio.NumeroExterior = xAtributo.Value;
                                                    break;
                                                case "numerointerior":
                                                    destinatarioInfoSAT.Domicilio.NumeroInterior = xAtributo.Value;
                                                    break;
                                                case "colonia":
                                                    destinatarioInfoSAT.Domicilio.Colonia = xAtributo.Value;
                                                    break;
                                                case "localidad":
                                                    destinatarioInfoSAT.Domicilio.Localidad = xAtributo.Value;
                                                    break;
                                                case "referencia":
                                                    destinatarioInfoSAT.Domicilio.Referencia = xAtributo.Value;
                                                    break;
                                                case "municipio":
                                                    destinatarioInfoSAT.Domicilio.Municipio = xAtributo.Value;
                                                    break;
                                                case "estado":
                                                    destinatarioInfoSAT.Domicilio.Estado = xAtributo.Value;
                                                    break;
                                                case "pais":
                                                    destinatarioInfoSAT.Domicilio.Pais = xAtributo.Value;
                                                    break;
                                                case "codigopostal":
                                                    destinatarioInfoSAT.Domicilio.CodigoPostal = xAtributo.Value;
                                                    break;
                                            }

                                            if (destinatarioInfoSAT != null)
                                            {
                                                ComercioExterior.Destinatario = destinatarioInfoSAT;
                                            }
                                        }
                                    }
                                }
                                #endregion

                                #region "MERCANCIA"
                                // Goods and their specific descriptions are collected in document
                                // order. Decimal customs values throw on non-numeric text.
                                foreach (XmlNode Mercancia in e.GetElementsByTagName("cce11:Mercancia"))
                                {
                                    CLS_MercanciaSATInfo mercanciaInfoSAT = new CLS_MercanciaSATInfo();

                                    foreach (XmlAttribute xAtributo in Mercancia.Attributes)
                                    {
                                        switch (xAtributo.Name.ToLower())
                                        {
                                            case "noidentificacion":
                                                mercanciaInfoSAT.NoIdentificacion = xAtributo.Value;
                                                break;
                                            case "fraccionarancelaria":
                                                mercanciaInfoSAT.FraccionArancelaria = xAtributo.Value;
                                                break;
                                            case "cantidadaduana":
                                                mercanciaInfoSAT.CantidadAduana = Convert.ToDecimal(xAtributo.Value);
                                                break;
                                            case "unidadaduana":
                                                mercanciaInfoSAT.UnidadAduana = xAtributo.Value;
                                                break;
                                            case "valorunitarioaduana":
                                                mercanciaInfoSAT.ValorUnitarioAduana = Convert.ToDecimal(xAtributo.Value);
                                                break;
                                            case "valordolares":
                                                mercanciaInfoSAT.ValorDolares = Convert.ToDecimal(xAtributo.Value);
                                                break;
                                        }
                                    }

                                    foreach (XmlNode DescripcionesEspecíficas in Mercancia.ChildNodes)
                                    {
                                        if (DescripcionesEspecíficas.Name != "cce11:DescripcionesEspecificas")
                                            continue;

                                        CLS_DescipcionEspecificaSATInfo descripcionEspecificaSAT = new CLS_DescipcionEspecificaSATInfo();

                                        foreach (XmlAttribute xAtributo in DescripcionesEspecíficas.Attributes)
                                        {
                                            switch (xAtributo.Name.ToLower())
                                            {
                                                case "marca":
                                                    descripcionEspecificaSAT.Marca = xAtributo.Value;
                                                    break;
                                                case "modelo":
                                                    descripcionEspecificaSAT.Modelo = xAtributo.Value;
                                                    break;
                                                case "submodelo":
                                                    descripcionEspecificaSAT.SubModelo = xAtributo.Value;
                                                    break;
                                                case "numeroserie":
                                                    descripcionEspecificaSAT.NumeroSerie = xAtributo.Value;
                                                    break;
                                            }
                                        }

                                        mercanciaInfoSAT.DescripcionesEspecificas.Add(descripcionEspecificaSAT);
                                    }

                                    ComercioExterior.Mercancias.Add(mercanciaInfoSAT);
                                }
                                #endregion

                                if (ComercioExterior != null)
                                {
                                    // Each complement element contributes exactly one entry once
                                    // all its parts are read.
                                    ComercioExteriorList.Add(ComercioExterior);
                                }
                            }
                        }
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                // Same error handling as the 3.2 method: only the message survives into the log
                // and into the rethrown plain Exception.
                BitacoraInfo.Message = ex.Message;
                BitacoraInfo.FechaDeEvento = DateTime.Now;
                BitacoraInfo.FechaImportacion = DateTime.Now;
                throw new Exception(ex.Message);
            }
            finally
            {
                // Same finally logic as the 3.2 method, including the ".xml" file name when no
                // UUID was read and the gUsuario.Login requirement for non-web imports.
                BitacoraInfo.FileName = string.Format("{0}.xml", gMaestraInfo.uuid);
                BitacoraInfo.FechaImportacion = DateTime.Now.Date;
                BitacoraInfo.XML = string.IsNullOrEmpty(gMaestraInfo.XML) ? "No se reconoce como archivo válido" : gMaestraInfo.XML;
                BitacoraInfo.FullFileName = string.Format("{0}.xml", gMaestraInfo.uuid);
                BitacoraInfo.Origen = string.IsNullOrEmpty(gMaestraInfo.Origen) ? "Desconocido" : gMaestraInfo.Origen;
                BitacoraInfo.FechaDeEvento = DateTime.Now.Date;
                BitacoraInfo.Usuario = this.IsWebImporting ? "Desconocido" : gUsuario.Login;
                BitacoraInfo.Evento = this.IsWebImporting ? "Importación Web" : "Importación";
            }

            return gMaestraInfo;
        }

        /// <summary>
        /// Adds local ISN retentions from the implocal:ImpuestosLocales complement to
        /// ImpuestosRetenidos, so it must run after GetXMLInfo3_3 has created that list. Only the
        /// first RetencionesLocales element is read. The name comparison is case-sensitive, so only
        /// the exact text "ISN" is added and other local retentions are ignored.
        /// </summary>
        public void SetRetencionesLocales33(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante Comprobante)
        {
            try
            {
                // A null Complemento.Any throws here and reaches the catch, which wraps the full
                // exception text, stack trace included, into a new message.
                foreach (XmlElement e in Comprobante.Complemento.Any)
                {
                    if (e.Name == "implocal:ImpuestosLocales")
                    {
                        if (e.GetElementsByTagName("implocal:RetencionesLocales").Count > 0)
                        {
                            XmlNode xOriginalRetencion = e.GetElementsByTagName("implocal:RetencionesLocales").Item(0);
                            // The reader parses the element's outer XML as a fragment, so
                            // DataSet.ReadXml infers a schema from that single element. Its first
                            // table supplies the rows read below by the ImpLocRetenido and Importe
                            // columns, and a missing column throws.
                            XmlTextReader xEmisorReader = new XmlTextReader(xOriginalRetencion.OuterXml, XmlNodeType.Element, null);
                            DataSet ds = new DataSet();
                            ds.ReadXml(xEmisorReader);
                            DataTable dtRetencionesLocales = ds.Tables[0];
                            foreach (DataRow drRetencionesLocales in dtRetencionesLocales.Rows)
                            {
                                switch (drRetencionesLocales["ImpLocRetenido"].ToString())
                                {
                                    case "ISN":
                                        CLS_ImpuestosRetencionesInfo retencion = new CLS_ImpuestosRetencionesInfo();
                                        retencion.Id = 0;
                                        retencion.IdComprobante = 0;
                                        retencion.impuesto = "ISN";
                                        // Importe goes through Convert.ToSingle, so non-numeric
                                        // text throws and ends in the catch.
                                        retencion.importe = Convert.ToSingle(drRetencionesLocales["Importe"]);
                                        ImpuestosRetenidos.Add(retencion);
                                        break;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetRetencionesLocales33: {0}", ex));
            }
        }

        /// <summary>
        /// Appends local transferred taxes to ImpuestosTrasladados, which GetXMLInfo3_3 must have
        /// created first. This method reads every TrasladosLocales element, while the retention and
        /// 3.2 methods read only the first one. For each row it saves a log entry with the tax name
        /// before deciding whether to keep the row.
        /// </summary>
        public void SetTrasladosLocales33(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante Comprobante)
        {
            try
            {
                foreach (XmlElement e in Comprobante.Complemento.Any)
                {
                    if (e.Name == "implocal:ImpuestosLocales")
                    {
                        if (e.GetElementsByTagName("implocal:TrasladosLocales").Count > 0)
                        {
                            // GetElementsByTagName is evaluated again on every pass and for each
                            // Item call. Index i walks those matches in document order.
                            for (int i = 0; i < e.GetElementsByTagName("implocal:TrasladosLocales").Count; i++)
                            {
                                XmlNode xOriginalRetencion = e.GetElementsByTagName("implocal:TrasladosLocales").Item(i);
                                XmlTextReader xEmisorReader = new XmlTextReader(xOriginalRetencion.OuterXml, XmlNodeType.Element, null);
                                DataSet ds = new DataSet();
                                ds.ReadXml(xEmisorReader);
                                // Each element is loaded into its own DataSet, and only its first
                                // inferred table is read.
                                DataTable dtRetencionesLocales = ds.Tables[0];
                                foreach (DataRow drRetencionesLocales in dtRetencionesLocales.Rows)
                                {
                                    // Replaces the BitacoraInfo field for every row and saves it
                                    // through bitacoraBAL, including for taxes that are then
                                    // discarded. gUsuario.Login is read even during web imports,
                                    // so gUsuario must be set here.
                                    BitacoraInfo = new LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_BitacoraInfo();
                                    BitacoraInfo.Message = drRetencionesLocales["ImpLocTrasladado"].ToString().ToUpper();
                                    BitacoraInfo.FechaImportacion = DateTime.Now;
                                    BitacoraInfo.FechaDeEvento = DateTime.Now;
                                    BitacoraInfo.Usuario = gUsuario.Login;
                                    bitacoraBAL.Save(BitacoraInfo);

                                    // The name is compared after ToUpper, so "Derecho de
                                    // Saneamiento" also matches. Both spellings are stored as
                                    // "DERSAN" with rate 0, and other local taxes are logged above
                                    // but not added.
                                    switch (drRetencionesLocales["ImpLocTrasladado"].ToString().ToUpper())
                                    {
                                        case "DERSAN":
                                            CLS_ImpuestosTrasladosInfo traslado = new CLS_ImpuestosTrasladosInfo();
                                            traslado.Id = 0;
                                            traslado.IdComprobante = 0;
                                            traslado.impuesto = "DERSAN";
                                            traslado.importe = Convert.ToSingle(drRetencionesLocales["Importe"]);
                                            traslado.tasa = 0.0f;
                                            ImpuestosTrasladados.Add(traslado);
                                            break;
                                        case "DERECHO DE SANEAMIENTO":
                                            CLS_ImpuestosTrasladosInfo traslado1 = new CLS_ImpuestosTrasladosInfo();
                                            traslado1.Id = 0;
                                            traslado1.IdComprobante = 0;
                                            traslado1.impuesto = "DERSAN";
                                            traslado1.importe = Convert.ToSingle(drRetencionesLocales["Importe"]);
                                            traslado1.tasa = 0.0f;
                                            ImpuestosTrasladados.Add(traslado1);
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
                throw new Exception(string.Format("SetTrasladosLocales33: {0}", ex));
            }
        }

        /// <summary>
        /// The 3.2 counterpart reads only the first TrasladosLocales element and logs nothing. Like
        /// the 3.3 version, it uppercases the name, so "DERSAN" and "Derecho de Saneamiento" in any
        /// case are both stored as "DERSAN", but it leaves tasa at the record's default.
        /// </summary>
        public void SetTrasladosLocales32(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante)
        {
            try
            {
                // As in the 3.3 methods, a null Complemento.Any throws and is wrapped by the catch
                // below.
                foreach (XmlElement e in Comprobante.Complemento.Any)
                {
                    if (e.Name == "implocal:ImpuestosLocales")
                    {
                        if (e.GetElementsByTagName("implocal:TrasladosLocales").Count > 0)
                        {
                            XmlNode xOriginalRetencion = e.GetElementsByTagName("implocal:TrasladosLocales").Item(0);
                            XmlTextReader xEmisorReader = new XmlTextReader(xOriginalRetencion.OuterXml, XmlNodeType.Element, null);
                            DataSet ds = new DataSet();
                            ds.ReadXml(xEmisorReader);
                            DataTable dtRetencionesLocales = ds.Tables[0];
                            foreach (DataRow drRetencionesLocales in dtRetencionesLocales.Rows)
                            {
                                switch (drRetencionesLocales["ImpLocTrasladado"].ToString().ToUpper())
                                {
                                    case "DERSAN":
                                        CLS_ImpuestosTrasladosInfo traslado = new CLS_ImpuestosTrasladosInfo();
                                        traslado.Id = 0;
                                        traslado.IdComprobante = 0;
                                        traslado.impuesto = "DERSAN";
                                        traslado.importe = Convert.ToSingle(drRetencionesLocales["Importe"]);
                                        ImpuestosTrasladados.Add(traslado);
                                        break;
                                    case "DERECHO DE SANEAMIENTO":
                                        CLS_ImpuestosTrasladosInfo traslado1 = new CLS_ImpuestosTrasladosInfo();
                                        traslado1.Id = 0;
                                        traslado1.IdComprobante = 0;
                                        traslado1.impuesto = "DERSAN";
                                        traslado1.importe = Convert.ToSingle(drRetencionesLocales["Importe"]);
                                        ImpuestosTrasladados.Add(traslado1);
                                        break;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The wrapped message carries the method name plus the full exception text, stack
                // trace included.
                throw new Exception(string.Format("SetTrasladosLocales32: {0}", ex));
            }
        }

        #region "GET/SET IMPUESTOS"
        /// <summary>
        /// Returns the static list itself, not a copy, so changes the caller makes show up for
        /// every instance until the next parse replaces the list.
        /// </summary>
        public List<CLS_ImpuestosTrasladosInfo> GetImpuestosTrasladados()
        {
            return ImpuestosTrasladados;
        }

        /// <summary>
        /// Includes any ISN retentions added by SetRetencionesLocales33 after the main parse.
        /// </summary>
        public List<CLS_ImpuestosRetencionesInfo> GetImpuestosRetenidos()
        {
            return ImpuestosRetenidos;
        }
        #endregion

        #region "GET/SET PAGOS"
        /// <summary>
        /// Empty after a 3.2 parse or after a 3.3 comprobante without a payment complement. Null
        /// only before any parse has run.
        /// </summary>
        public List<CLS_PagoSATInfo> GetPagos()
        {
            return Pagos;
        }

        /// <summary>
        /// Holds only the last payment's documents. Each payment's Documentos list holds the
        /// complete set for that payment.
        /// </summary>
        public List<CLS_DoctoRelacionadoSATInfo> GetDoctosRelacionados()
        {
            return DoctosRelacionados;
        }

        /// <summary>
        /// Holds only the last payment's Impuestos blocks. Each payment's Impuestos list holds the
        /// complete set for that payment.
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
        #endregion

        #region "GET/SET CFDI RELACIONADOS"
        public List<CLS_gCFDIRelacionado_SATInfo> GetCFDIRelacionados()
        {
            return gCFDIRelacionados;
        }
        #endregion

        #region "GET/SET COMERCIO EXTERIOR"
        /// <summary>
        /// One entry per foreign-trade complement of the most recent parse, whether that parse was
        /// 3.2 or 3.3.
        /// </summary>
        public List<CLS_ComercioExteriorSATInfo> GetComercioExteriorList()
        {
            return ComercioExteriorList;
        }
        #endregion

    }
}
