/*
 * Reads payment data and foreign-trade complement data out of CFDI XML into entity lists, and runs
 * SQL against the header table of the "gMaestra" book. The SQL lists inserted UUIDs, updates
 * cancellation fields and creates an index on year, month and origin. GetPagosG loads XML into a
 * DataSet and joins the inferred tables through their generated _Id columns, while
 * GetComercioExterior walks the XmlElement nodes of a loaded Comprobante's complement directly.
 * The SQL methods first resolve the header table name from the book name through CLS_MAESTRA or
 * Functions, and the update and index methods throw when that name is empty. The update and index
 * statements run on ConnectionString, so it must be set before they are called.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Sql;
using System.Data.SqlClient;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;
using System.Xml;
using CLS_Pago = LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos.CLS_Pago;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// State is limited to the connection string and the header table name that
    /// BuidQueryAnioMesOrigenIndex stores; every other method builds its own helpers and results on
    /// each call.
    /// </summary>
    public class CLS_gMaestraEspecialDAL
    {
        #region " propiedades "

        /// <summary>
        /// This is the book whose header table every SQL method targets. BookName exposes it as a
        /// virtual property, but GetListaUUIDG, ActualizarFechaCambioEstatus and the error message
        /// of CancelOnSatellite read this constant directly, so overriding BookName does not change
        /// them.
        /// </summary>
        public const string m_BookName = "gMaestra";
        /// <summary>
        /// Used for the UPDATE and CREATE INDEX statements and passed to the CLS_MAESTRA built in
        /// GetListaUUIDG; the SELECT in GetListaUUIDG does not use it and runs on
        /// CONFIG.CONN_STRING_BOOK instead.
        /// </summary>
        private string m_ConnectionString;
        /// <summary>
        /// Only BuidQueryAnioMesOrigenIndex sets this field, to the table name it resolved, so it
        /// holds the name from the last index query built; GetListaUUIDG declares a local of the
        /// same name and leaves this field untouched.
        /// </summary>
        private string HeaderTableName;


        /// <summary>
        /// This is the overridable book name used by CancelOnSatellite and the index query builder;
        /// it returns m_BookName unless a subclass overrides it.
        /// </summary>
        public virtual string BookName
        {
            get { return m_BookName; }
        }

        public string ConnectionString
        {
            get { return m_ConnectionString; }
            set { m_ConnectionString = value; }
        }

        /// <summary>
        /// Each read returns a fresh CLS_gMaestraEspecialInfo.FieldNames;
        /// BuidQueryAnioMesOrigenIndex takes the Año, Mes and Origen column names from it.
        /// </summary>
        public virtual CLS_gMaestraEspecialInfo.FieldNames FieldName
        {
            get { return new CLS_gMaestraEspecialInfo.FieldNames(); }
        }

        #endregion " propiedades "

        /// <summary>
        /// Builds one CLS_Pago per row of the Pago table inferred from the XML in
        /// misPagos33.CFDXML, attaching its related documents and taxes. FileName is used here only
        /// to load a Comprobante that supplies the issuer RFC for every payment. Values are copied
        /// as strings, several amount fields become "0" when empty, and the list is empty when the
        /// XML has no Pago rows.
        /// </summary>
        public List<CLS_Pago> GetPagosG(string FileName)
        {
            LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_Pago DatosPagos = new LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_Pago();
            CLS_ComplementosPagosBAL misPagos = new CLS_ComplementosPagosBAL();
            CLS_ComprobanteInfo misPagos33 = new CLS_ComprobanteInfo();
            List<CLS_Pago> lPago = new List<CLS_Pago>();
            CLS_DoctoRelacionado lDoctos = new CLS_DoctoRelacionado();
            List<CLS_DoctoRelacionado> arrDoctos = new List<CLS_DoctoRelacionado>();
            CLS_AddendaBAL addendaBAL = new CLS_AddendaBAL();
            addendaBAL.RemoveAddendaNode(misPagos33);
            CLS_IoXMLBAL DatosConservar = new CLS_IoXMLBAL();
            // ConservarPagos takes misPagos33 by ref, so CFDXML is read from whatever instance is
            // left after this call; the reader below is created afterwards for that reason.
            DatosConservar.ConservarPagos(ref misPagos33);
            System.IO.StringReader SR = new System.IO.StringReader(misPagos33.CFDXML);
            // ReadXml infers one table per nested element and links child rows to their parent
            // through generated columns such as Pago_Id and Impuestos_Id; every join below depends
            // on those columns.
            DataSet Dset = new DataSet();
            Dset.ReadXml(SR);
            // The file is loaded before any row is checked, so an unreadable file fails the call
            // even when there are no payments; its Emisor.Rfc is copied onto every payment.
            Comprobante Comprobante33 = Comprobante.LoadFromFile(FileName);
            // If there is no Pago table, or it has zero rows, the method returns the empty list.
            if (Dset != null)
                if (Dset.Tables.Contains("Pago"))
                    if (Dset.Tables["Pago"].Rows.Count > 0)
                    {
                        foreach (DataRow item in Dset.Tables["Pago"].Rows)
                        {
                            // A new payment and a new document list are created for each row, so
                            // documents from one payment never end up in another.
                            CLS_Pago Pago = new CLS_Pago();
                            arrDoctos = new List<CLS_DoctoRelacionado>();
                            // Each field is copied only when its column exists, because ReadXml
                            // creates columns only for attributes that appear somewhere in the
                            // XML; a missing column leaves the property at the CLS_Pago default.
                            if (Dset.Tables["Pago"].Columns.Contains("FechaPago"))
                                Pago.FechaPago = item["FechaPago"].ToString();
                            if (Dset.Tables["Pago"].Columns.Contains("FormaDePagoP"))
                                Pago.FormaDePagoP = item["FormaDePagoP"].ToString();
                            if (Dset.Tables["Pago"].Columns.Contains("MonedaP"))
                                Pago.MonedaP = item["MonedaP"].ToString();
                            // This second assignment overwrites the one above, so an empty
                            // FormaDePagoP ends as "0", while a non-empty value is kept as read.
                            if (Dset.Tables["Pago"].Columns.Contains("FormaDePagoP"))
                                Pago.FormaDePagoP = item["FormaDePagoP"].ToString() == "" ? "0" : item["FormaDePagoP"].ToString();
                            // For example, a Monto of "" becomes "0", while "150.00" stays the
                            // string "150.00"; the same empty-to-"0" rule applies to the amount
                            // fields of documents, taxes, withholdings and transfers below.
                            if (Dset.Tables["Pago"].Columns.Contains("Monto"))
                                Pago.Monto = item["Monto"].ToString() == "" ? "0" : item["Monto"].ToString();
                            if (Dset.Tables["Pago"].Columns.Contains("NumOperacion"))
                                Pago.NumOperacion = item["NumOperacion"].ToString();
                            if (Dset.Tables["Pago"].Columns.Contains("RfcEmisorCtaOrd"))
                                Pago.RfcEmisorCtaOrd = item["RfcEmisorCtaOrd"].ToString();
                            if (Dset.Tables["Pago"].Columns.Contains("NomBancoOrdExt"))
                                Pago.NomBancoOrdExt = item["NomBancoOrdExt"].ToString();
                            if (Dset.Tables["Pago"].Columns.Contains("CtaOrdenante"))
                                Pago.CtaOrdenante = item["CtaOrdenante"].ToString();
                            if (Dset.Tables["Pago"].Columns.Contains("RfcEmisorCtaBen"))
                                Pago.RfcEmisorCtaBen = item["RfcEmisorCtaBen"].ToString();
                            if (Dset.Tables["Pago"].Columns.Contains("CtaBeneficiario"))
                                Pago.CtaBeneficiario = item["CtaBeneficiario"].ToString();
                            if (Dset.Tables["Pago"].Columns.Contains("TipoCadPago"))
                                Pago.TipoCadPago = item["TipoCadPago"].ToString();
                            if (Dset.Tables["Pago"].Columns.Contains("CertPago"))
                                Pago.CertPago = item["CertPago"].ToString();
                            if (Dset.Tables["Pago"].Columns.Contains("CadPago"))
                                Pago.CadPago = item["CadPago"].ToString();
                            if (Dset.Tables["Pago"].Columns.Contains("SelloPago"))
                                Pago.SelloPago = item["SelloPago"].ToString();
                            Pago.RFC = Comprobante33.Emisor.Rfc;
                            // A DoctoRelacionado row belongs to this payment when its Pago_Id
                            // equals this row's Pago_Id, compared as strings; the whole table is
                            // scanned again for each payment.
                            if (Dset != null)
                                if (Dset.Tables.Contains("DoctoRelacionado"))
                                    if (Dset.Tables["DoctoRelacionado"].Rows.Count > 0)
                                    {
                                        foreach (DataRow item1 in Dset.Tables["DoctoRelacionado"].Rows)
                                        {
                                            // For example, with payments whose Pago_Id values are
                                            // 0 and 1, a document row with Pago_Id 1 goes only
                                            // into the second payment's list.
                                            if (item1["Pago_Id"].ToString() == item["Pago_Id"].ToString())
                                            {
                                                // A fresh document is created for each matching row,
                                                // so every list entry is a distinct object.
                                                lDoctos = new CLS_DoctoRelacionado();
                                                if (Dset.Tables["DoctoRelacionado"].Columns.Contains("IdDocumento"))
                                                    lDoctos.IdDocumento = item1["IdDocumento"].ToString();
                                                if (Dset.Tables["DoctoRelacionado"].Columns.Contains("Serie"))
                                                    lDoctos.Serie = item1["Serie"].ToString();
                                                if (Dset.Tables["DoctoRelacionado"].Columns.Contains("Folio"))
                                                    lDoctos.Folio = item1["Folio"].ToString();
                                                if (Dset.Tables["DoctoRelacionado"].Columns.Contains("MonedaDR"))
                                                    lDoctos.MonedaDR = item1["MonedaDR"].ToString();
                                                if (Dset.Tables["DoctoRelacionado"].Columns.Contains("TipoCambioDR"))
                                                    lDoctos.TipoCambioDR = item1["TipoCambioDR"].ToString() == "" ? "0" : item1["TipoCambioDR"].ToString();
                                                if (Dset.Tables["DoctoRelacionado"].Columns.Contains("MetodoDePagoDR"))
                                                    lDoctos.MetodoDePagoDR = item1["MetodoDePagoDR"].ToString();
                                                if (Dset.Tables["DoctoRelacionado"].Columns.Contains("NumParcialidad"))
                                                    lDoctos.NumParcialidad = item1["NumParcialidad"].ToString();
                                                if (Dset.Tables["DoctoRelacionado"].Columns.Contains("ImpSaldoAnt"))
                                                    lDoctos.ImpSaldoAnt = item1["ImpSaldoAnt"].ToString() == "" ? "0" : item1["ImpSaldoAnt"].ToString();
                                                if (Dset.Tables["DoctoRelacionado"].Columns.Contains("ImpPagado"))
                                                    lDoctos.ImpPagado = item1["ImpPagado"].ToString() == "" ? "0" : item1["ImpPagado"].ToString();
                                                if (Dset.Tables["DoctoRelacionado"].Columns.Contains("ImpSaldoInsoluto"))
                                                    lDoctos.ImpSaldoInsoluto = item1["ImpSaldoInsoluto"].ToString() == "" ? "0" : item1["ImpSaldoInsoluto"].ToString();
                                                arrDoctos.Add(lDoctos);
                                            }
                                            // Documentos is assigned on every pass of the loop, so
                                            // a payment gets a list, possibly empty, whenever the
                                            // DoctoRelacionado table has rows. It keeps its
                                            // default Documentos when that table is absent or
                                            // empty.
                                            Pago.Documentos = arrDoctos;
                                        }
                                    }
                            // Tax rows hang off the payment through Pago_Id, and their withholding
                            // and transfer groups hang off each tax row through Impuestos_Id, two
                            // levels deeper.
                            if (Dset != null)
                                if (Dset.Tables.Contains("Impuestos"))
                                    if (Dset.Tables["Impuestos"].Rows.Count > 0)
                                    {
                                        // A new tax list is created for each payment, so taxes are
                                        // not shared between payments.
                                        List<CLS_Impuestos> liImpuestosDR = new List<CLS_Impuestos>();
                                        foreach (DataRow item2 in Dset.Tables["Impuestos"].Rows)
                                        {
                                            // A liImp instance is added only for Impuestos rows
                                            // that match this payment.
                                            if (item2["Pago_Id"].ToString() == item["Pago_Id"].ToString())
                                            {
                                                // A new CLS_Impuestos instance is created for each
                                                // matching Impuestos row of this payment.
                                                CLS_Impuestos liImp = new CLS_Impuestos();
                                                // Both totals default to "0" when empty; a missing
                                                // column leaves them unset.
                                                if (Dset.Tables["Impuestos"].Columns.Contains("TotalImpuestosRetenidos"))
                                                    liImp.TotalImpuestosRetenidos = item2["TotalImpuestosRetenidos"].ToString() == "" ? "0" : item2["TotalImpuestosRetenidos"].ToString();
                                                if (Dset.Tables["Impuestos"].Columns.Contains("TotalImpuestosTrasladados"))
                                                    liImp.TotalImpuestosTrasladados = item2["TotalImpuestosTrasladados"].ToString() == "" ? "0" : item2["TotalImpuestosTrasladados"].ToString();
                                                // Retenciones rows are the groups under this tax row
                                                // and are matched by Impuestos_Id; the Retencion
                                                // rows inside a group are matched by Retenciones_Id.
                                                if (Dset != null)
                                                    if (Dset.Tables.Contains("Retenciones"))
                                                        if (Dset.Tables["Retenciones"].Rows.Count > 0)
                                                        {
                                                            foreach (DataRow item3 in Dset.Tables["Retenciones"].Rows)
                                                            {
                                                                if (item3["Impuestos_Id"].ToString() == item2["Impuestos_Id"].ToString())
                                                                {
                                                                    if (Dset != null)
                                                                        if (Dset.Tables.Contains("Retencion"))
                                                                            if (Dset.Tables["Retencion"].Rows.Count > 0)
                                                                            {
                                                                                CLS_Retencion liRet = new CLS_Retencion();
                                                                                // The withholdings list is rebuilt for each matching
                                                                                // group, and the whole Retencion table is scanned
                                                                                // each time.
                                                                                List<CLS_Retencion> liLD = new List<CLS_Retencion>();
                                                                                foreach (DataRow item4 in Dset.Tables["Retencion"].Rows)
                                                                                {
                                                                                    if (item4["Retenciones_Id"].ToString() == item3["Retenciones_Id"].ToString())
                                                                                    {
                                                                                        liRet = new CLS_Retencion();
                                                                                        if (Dset.Tables["Retencion"].Columns.Contains("Impuesto"))
                                                                                            liRet.Impuesto = item4["Impuesto"].ToString();
                                                                                        if (Dset.Tables["Retencion"].Columns.Contains("Importe"))
                                                                                            liRet.Importe = item4["Importe"].ToString() == "" ? "0" : item4["Importe"].ToString();
                                                                                        liLD.Add(liRet);
                                                                                    }
                                                                                }
                                                                                // This list is replaced for each matching
                                                                                // Retenciones group, so if a tax row had two groups
                                                                                // only the last group's withholdings remain.
                                                                                liImp.Retenciones = liLD;
                                                                            }
                                                                }
                                                            }
                                                        }
                                                // Traslados and Traslado follow the same two-level
                                                // join, first through Impuestos_Id and then through
                                                // Traslados_Id.
                                                if (Dset != null)
                                                    if (Dset.Tables.Contains("Traslados"))
                                                        if (Dset.Tables["Traslados"].Rows.Count > 0)
                                                        {
                                                            foreach (DataRow item5 in Dset.Tables["Traslados"].Rows)
                                                            {
                                                                if (item5["Impuestos_Id"].ToString() == item2["Impuestos_Id"].ToString())
                                                                {
                                                                    if (Dset != null)
                                                                        if (Dset.Tables.Contains("Traslado"))
                                                                            if (Dset.Tables["Traslado"].Rows.Count > 0)
                                                                            {
                                                                                CLS_Traslado liTra = new CLS_Traslado();
                                                                                List<CLS_Traslado> liTras = new List<CLS_Traslado>();
                                                                                foreach (DataRow item6 in Dset.Tables["Traslado"].Rows)
                                                                                {
                                                                                    if (item6["Traslados_Id"].ToString() == item5["Traslados_Id"].ToString())
                                                                                    {
                                                                                        liTra = new CLS_Traslado();
                                                                                        if (Dset.Tables["Traslado"].Columns.Contains("Impuesto"))
                                                                                            liTra.Impuesto = item6["Impuesto"].ToString();
                                                                                        if (Dset.Tables["Traslado"].Columns.Contains("TipoFactor"))
                                                                                            liTra.TipoFactor = item6["TipoFactor"].ToString();
                                                                                        // TasaOCuota and Importe default to "0" when empty;
                                                                                        // Impuesto and TipoFactor are copied as read.
                                                                                        if (Dset.Tables["Traslado"].Columns.Contains("TasaOCuota"))
                                                                                            liTra.TasaOCuota = item6["TasaOCuota"].ToString() == "" ? "0" : item6["TasaOCuota"].ToString();
                                                                                        if (Dset.Tables["Traslado"].Columns.Contains("Importe"))
                                                                                            liTra.Importe = item6["Importe"].ToString() == "" ? "0" : item6["Importe"].ToString();
                                                                                        liTras.Add(liTra);
                                                                                    }
                                                                                }
                                                                                // As with withholdings, the list kept is the one
                                                                                // from the last matching Traslados group.
                                                                                liImp.Traslados = liTras;
                                                                            }
                                                                }
                                                            }
                                                        }
                                                liImpuestosDR.Add(liImp);
                                            }
                                            // Like Documentos, this is set on each pass, so a
                                            // payment gets a possibly empty tax list whenever the
                                            // Impuestos table has rows.
                                            Pago.Impuestos = liImpuestosDR;
                                        }
                                    }
                            // Every Pago row adds one payment to the result, in table order, even
                            // when it has no documents or taxes.
                            lPago.Add(Pago);
                        }
                    }
            // The list is empty when the Pago table was absent or had no rows.
            return lPago;
        }
        /// <summary>
        /// Collects the foreign-trade data found in the complement of an already loaded
        /// Comprobante. Complemento must not be null, since its Any list is read without a check; a
        /// null or empty Any list gives an empty result. Only elements whose qualified name is
        /// exactly "cce11:ComercioExterior" are read, so the same element under another prefix is
        /// skipped.
        /// </summary>
        public List<CLS_ComercioExteriorInfo> GetComercioExterior(Comprobante Comprobante)
        {
            // Emisor, Receptor, Destinatario and Propietario are single instances for the whole
            // call; when several matching nodes exist, each one writes into the same object and
            // later values overwrite earlier ones.
            CLS_Emisor MiEmisor = new CLS_Emisor();
            CLS_Receptor MiReceptor = new CLS_Receptor();
            CLS_Destinatario MiDestinatario = new CLS_Destinatario();
            CLS_Propietario Propietario = new CLS_Propietario();
            CLS_ComercioExteriorInfo MiComercioExterior = new CLS_ComercioExteriorInfo();
            List<CLS_ComercioExteriorInfo> ListaMiComercioExterior = new List<CLS_ComercioExteriorInfo>();

            #region "Extrae Elementos asociados al Complemento del Comprobante"
            //Valida la existencia de algún elemento en el complemento
            if (Comprobante.Complemento.Any != null)
            {
                if (Comprobante.Complemento.Any.Count > 0)
                {
                    //Extrae los elementos agregados en el complemento
                    foreach (XmlElement MiElemento in Comprobante.Complemento.Any)
                    {
                        //Si el elemento es un ComercioExterior
                        if (MiElemento.Name == "cce11:ComercioExterior")
                        {
                            #region "XML Atributos ComercioExterior"
                            List<CLS_Mercancia> ListaMercancia = new List<CLS_Mercancia>();
                            CLS_Mercancia Mercancia = new CLS_Mercancia();
                            CLS_DescripcionEspecifica DescripcionEspecifica = new CLS_DescripcionEspecifica();

                            //1. Extrae los atributos asociados al complemento
                            foreach (XmlAttribute MiAtributo in MiElemento.Attributes)
                            {
                                // Attribute names are lower-cased before matching, so
                                // "TipoCambioUSD" and "tipocambiousd" reach the same case;
                                // attributes with any other name are ignored.
                                switch (MiAtributo.Name.ToLower())
                                {
                                    // Convert.ToInt32 throws FormatException for an empty or
                                    // non-numeric string, which fails the whole call; Subdivision
                                    // below follows the same rule.
                                    case "certificadoorigen":
                                        //Define el valor convertido a entero del atributo
                                        MiComercioExterior.CertificadoOrigen = Convert.ToInt32(MiAtributo.Value);
                                        break;
                                    case "clavedepedimento":
                                        //Define el valor del atributo
                                        MiComercioExterior.ClaveDePedimento = MiAtributo.Value;
                                        break;
                                    case "incoterm":
                                        //Define el valor del atributo
                                        MiComercioExterior.Incoterm = MiAtributo.Value;
                                        break;
                                    case "motivotraslado":
                                        //Define el valor del atributo
                                        MiComercioExterior.MotivoTraslado = MiAtributo.Value;
                                        break;
                                    case "numcertificadoorigen":
                                        //Define el valor del atributo
                                        MiComercioExterior.NumCertificadoOrigen = MiAtributo.Value;
                                        break;
                                    case "numeroexportadorconfiable":
                                        //Define el valor del atributo
                                        MiComercioExterior.NumeroExportadorConfiable = MiAtributo.Value;
                                        break;
                                    case "subdivision":
                                        //Define el valor convertido a entero del atributo
                                        MiComercioExterior.Subdivision = Convert.ToInt32(MiAtributo.Value);
                                        break;
                                    // Convert.ToDecimal parses with the current culture, so a
                                    // value like "17.5" is read as seventeen and a half only where
                                    // the period is the decimal separator; where the period groups
                                    // thousands it may be read as 175. TotalUSD follows the same
                                    // rule.
                                    case "tipocambiousd":
                                        //Define el valor convertido a decimal del atributo
                                        MiComercioExterior.TipoCambioUSD = Convert.ToDecimal(MiAtributo.Value);
                                        break;
                                    case "tipooperacion":
                                        //Define el valor del atributo
                                        MiComercioExterior.TipoOperacion = MiAtributo.Value;
                                        break;
                                    case "totalusd":
                                        //Define el valor convertido a decimal del atributo
                                        MiComercioExterior.TotalUSD = Convert.ToDecimal(MiAtributo.Value);
                                        break;
                                    case "version":
                                        //Define el valor del atributo
                                        MiComercioExterior.Version = MiAtributo.Value;
                                        break;
                                    case "observaciones":
                                        //Define el valor del atributo
                                        MiComercioExterior.Observaciones = MiAtributo.Value;
                                        break;
                                }
                            }
                            //2. Extrae los nodos asociados al complemento del Comprobante
                            foreach (XmlNode MiNodo in MiElemento.GetElementsByTagName("cce11:Emisor"))
                            {
                                foreach (XmlAttribute MiAtributo in MiNodo.Attributes)
                                {
                                    switch (MiAtributo.Name.ToLower())
                                    {
                                        case "curp":
                                            MiEmisor.Curp = MiAtributo.Value;
                                            break;
                                    }
                                }
                                // Emisor is assigned once its own attributes are read, so a Curp
                                // with no address is kept. The same applies to Receptor and
                                // Destinatario.
                                MiComercioExterior.Emisor = MiEmisor;
                                foreach (XmlNode MiDomicilio in MiNodo.ChildNodes)
                                {
                                    // Only child elements named exactly "cce11:Domicilio" are
                                    // read, and they write into MiEmisor.Domicilio, which must not
                                    // be null here.
                                    if (MiDomicilio.Name == "cce11:Domicilio")
                                    {
                                        foreach (XmlAttribute MiAtributo in MiDomicilio.Attributes)
                                        {
                                            switch (MiAtributo.Name.ToLower())
                                            {
                                                case "calle":
                                                    MiEmisor.Domicilio.Calle = MiAtributo.Value;
                                                    break;
                                                case "numeroexterior":
                                                    MiEmisor.Domicilio.NumeroExterior = MiAtributo.Value;
                                                    break;
                                                case "numerointerior":
                                                    MiEmisor.Domicilio.NumeroInterior = MiAtributo.Value;
                                                    break;
                                                case "colonia":
                                                    MiEmisor.Domicilio.Colonia = MiAtributo.Value;
                                                    break;
                                                case "localidad":
                                                    MiEmisor.Domicilio.Localidad = MiAtributo.Value;
                                                    break;
                                                case "referencia":
                                                    MiEmisor.Domicilio.Referencia = MiAtributo.Value;
                                                    break;
                                                case "municipio":
                                                    MiEmisor.Domicilio.Municipio = MiAtributo.Value;
                                                    break;
                                                case "estado":
                                                    MiEmisor.Domicilio.Estado = MiAtributo.Value;
                                                    break;
                                                case "pais":
                                                    MiEmisor.Domicilio.Pais = MiAtributo.Value;
                                                    break;
                                                case "codigopostal":
                                                    MiEmisor.Domicilio.CodigoPostal = MiAtributo.Value;
                                                    break;
                                            }
                                        }
                                    }
                                }
                            }
                            // NumRegIdTrib and ResidenciaFiscal are the only attributes read from
                            // each Propietario node.
                            foreach (XmlNode MiNodo in MiElemento.GetElementsByTagName("cce11:Propietario"))
                            {
                                foreach (XmlAttribute MiAtributo in MiNodo.Attributes)
                                {
                                    switch (MiAtributo.Name.ToLower())
                                    {
                                        case "numregidtrib":
                                            Propietario.NumRegIdTrib = MiAtributo.Value;
                                            break;
                                        case "residenciafiscal":
                                            Propietario.ResidenciaFiscal = MiAtributo.Value;
                                            break;
                                    }
                                }
                            }
                            // Receptor reads Curp and NumRegIdTrib, then reads its Domicilio the
                            // same way as the issuer.
                            foreach (XmlNode MiNodo in MiElemento.GetElementsByTagName("cce11:Receptor"))
                            {
                                foreach (XmlAttribute MiAtributo in MiNodo.Attributes)
                                {
                                    switch (MiAtributo.Name.ToLower())
                                    {
                                        case "curp":
                                            MiReceptor.Curp = MiAtributo.Value;
                                            break;
                                        case "numregidtrib":
                                            MiReceptor.NumRegIdTrib = MiAtributo.Value;
                                            break;
                                    }
                                }
                                MiComercioExterior.Receptor = MiReceptor;
                                foreach (XmlNode MiDomicilio in MiNodo.ChildNodes)
                                {
                                    if (MiDomicilio.Name == "cce11:Domicilio")
                                    {
                                        foreach (XmlAttribute MiAtributo in MiDomicilio.Attributes)
                                        {
                                            switch (MiAtributo.Name.ToLower())
                                            {
                                                case "calle":
                                                    MiReceptor.Domicilio.Calle = MiAtributo.Value;
                                                    break;
                                                case "numeroexterior":
                                                    MiReceptor.Domicilio.NumeroExterior = MiAtributo.Value;
                                                    break;
                                                case "numerointerior":
                                                    MiReceptor.Domicilio.NumeroInterior = MiAtributo.Value;
                                                    break;
                                                case "colonia":
                                                    MiReceptor.Domicilio.Colonia = MiAtributo.Value;
                                                    break;
                                                case "localidad":
                                                    MiReceptor.Domicilio.Localidad = MiAtributo.Value;
                                                    break;
                                                case "referencia":
                                                    MiReceptor.Domicilio.Referencia = MiAtributo.Value;
                                                    break;
                                                case "municipio":
                                                    MiReceptor.Domicilio.Municipio = MiAtributo.Value;
                                                    break;
                                                case "estado":
                                                    MiReceptor.Domicilio.Estado = MiAtributo.Value;
                                                    break;
                                                case "pais":
                                                    MiReceptor.Domicilio.Pais = MiAtributo.Value;
                                                    break;
                                                case "codigopostal":
                                                    MiReceptor.Domicilio.CodigoPostal = MiAtributo.Value;
                                                    break;
                                            }
                                        }
                                    }
                                }
                            }
                            // Destinatario also reads Rfc and Nombre; its address fields follow
                            // the same rule as those of Emisor and Receptor.
                            foreach (XmlNode MiNodo in MiElemento.GetElementsByTagName("cce11:Destinatario"))
                            {
                                foreach (XmlAttribute MiAtributo in MiNodo.Attributes)
                                {
                                    switch (MiAtributo.Name.ToLower())
                                    {
                                        case "curp":
                                            MiDestinatario.Curp = MiAtributo.Value;
                                            break;
                                        case "numregidtrib":
                                            MiDestinatario.NumRegIdTrib = MiAtributo.Value;
                                            break;
                                        case "rfc":
                                            MiDestinatario.Rfc = MiAtributo.Value;
                                            break;
                                        case "nombre":
                                            MiDestinatario.Nombre = MiAtributo.Value;
                                            break;
                                    }
                                }
                                MiComercioExterior.Destinatario = MiDestinatario;
                                foreach (XmlNode MiDomicilio in MiNodo.ChildNodes)
                                {
                                    if (MiDomicilio.Name == "cce11:Domicilio")
                                    {
                                        foreach (XmlAttribute MiAtributo in MiDomicilio.Attributes)
                                        {
                                            switch (MiAtributo.Name.ToLower())
                                            {
                                                case "calle":
                                                    MiDestinatario.Domicilio.Calle = MiAtributo.Value;
                                                    break;
                                                case "numeroexterior":
                                                    MiDestinatario.Domicilio.NumeroExterior = MiAtributo.Value;
                                                    break;
                                                case "numerointerior":
                                                    MiDestinatario.Domicilio.NumeroInterior = MiAtributo.Value;
                                                    break;
                                                case "colonia":
                                                    MiDestinatario.Domicilio.Colonia = MiAtributo.Value;
                                                    break;
                                                case "localidad":
                                                    MiDestinatario.Domicilio.Localidad = MiAtributo.Value;
                                                    break;
                                                case "referencia":
                                                    MiDestinatario.Domicilio.Referencia = MiAtributo.Value;
                                                    break;
                                                case "municipio":
                                                    MiDestinatario.Domicilio.Municipio = MiAtributo.Value;
                                                    break;
                                                case "estado":
                                                    MiDestinatario.Domicilio.Estado = MiAtributo.Value;
                                                    break;
                                                case "pais":
                                                    MiDestinatario.Domicilio.Pais = MiAtributo.Value;
                                                    break;
                                                case "codigopostal":
                                                    MiDestinatario.Domicilio.CodigoPostal = MiAtributo.Value;
                                                    break;
                                            }
                                        }
                                    }
                                }
                            }
                            // Each Mercancia node gets its own object, which is appended to
                            // MiComercioExterior.Mercancias after its descriptions are read.
                            foreach (XmlNode MiNodo in MiElemento.GetElementsByTagName("cce11:Mercancia"))
                            {
                                Mercancia = new CLS_Mercancia();
                                foreach (XmlAttribute MiAtributo in MiNodo.Attributes)
                                {
                                    switch (MiAtributo.Name.ToLower())
                                    {
                                        case "noidentificacion":
                                            Mercancia.NoIdentificacion = MiAtributo.Value;
                                            break;
                                        case "fraccionarancelaria":
                                            Mercancia.FraccionArancelaria = MiAtributo.Value;
                                            break;
                                        // CantidadAduana, ValorUnitarioAduana and ValorDolares go
                                        // through Convert.ToDecimal, with the same culture and
                                        // format rules as TipoCambioUSD.
                                        case "cantidadaduana":
                                            Mercancia.CantidadAduana = Convert.ToDecimal(MiAtributo.Value);
                                            break;
                                        case "unidadaduana":
                                            Mercancia.UnidadAduana = MiAtributo.Value;
                                            break;
                                        case "valorunitarioaduana":
                                            Mercancia.ValorUnitarioAduana = Convert.ToDecimal(MiAtributo.Value);
                                            break;
                                        case "valordolares":
                                            Mercancia.ValorDolares = Convert.ToDecimal(MiAtributo.Value);
                                            break;
                                    }
                                }
                                foreach (XmlNode MiMercancia in MiNodo.ChildNodes)
                                {
                                    // A new DescripcionEspecifica is created for each description
                                    // node, so goods do not share descriptions.
                                    if (MiMercancia.Name == "cce11:DescripcionesEspecificas")
                                    {
                                        DescripcionEspecifica = new CLS_DescripcionEspecifica();
                                        foreach (XmlAttribute MiAtributo in MiMercancia.Attributes)
                                        {
                                            switch (MiAtributo.Name.ToLower())
                                            {
                                                case "marca":
                                                    DescripcionEspecifica.Marca = MiAtributo.Value;
                                                    break;
                                                case "modelo":
                                                    DescripcionEspecifica.Modelo = MiAtributo.Value;
                                                    break;
                                                case "submodelo":
                                                    DescripcionEspecifica.SubModelo = MiAtributo.Value;
                                                    break;
                                                case "numeroserie":
                                                    DescripcionEspecifica.NumeroSerie = MiAtributo.Value;
                                                    break;
                                            }
                                        }
                                        // Mercancia.DescripcionesEspecificas must be non-null
                                        // here, since each description is added to it directly.
                                        Mercancia.DescripcionesEspecificas.Add(DescripcionEspecifica);
                                    }
                                }
                                MiComercioExterior.Mercancias.Add(Mercancia);
                            }
                            #endregion
                            if (MiComercioExterior != null)
                                ListaMiComercioExterior.Add(MiComercioExterior);
                        }
                    }
                }
            }
            #endregion
            // The list is empty when no complement element had the expected name.
            return ListaMiComercioExterior;
        }
        /// <summary>
        /// Obtiene una lista de UUIDs que han sido insertados en gMaestra
        /// </summary>
        /// <param name="ListaUUIDs">Lista de UUIDs formateada como una lista de texto delimitado por comas.</param>
        /// <returns>Tabla de UUIDs</returns>
        public DataTable GetListaUUIDG(string ListaUUIDs)
        {
            // Any failure, including the table-name lookup, is rethrown as a new Exception whose
            // message is prefixed with "GetCFDIsInserted: "; only the original message text is
            // carried over.
            try
            {
                CLS_MAESTRA DALmaestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
                string TableName = string.Empty;

                // This local shadows the HeaderTableName field, so the value resolved here is not
                // stored on the instance; an empty name is not checked and goes straight into the
                // query.
                string HeaderTableName = DALmaestra.GetHeaderTableName(m_BookName);

                // For example, for the input "A1,'B2'" and header table H, the query is select
                // UUID from H where UUID in ('A1','B2') and NUM_DOC > 0; rows with a NUM_DOC of
                // zero or less are left out.
                string query = string.Format("select UUID from {0} where UUID in ({1}) and NUM_DOC > 0;", HeaderTableName, FormatearListaUUIDs(ListaUUIDs));
                // The SELECT runs on CONFIG.CONN_STRING_BOOK, while the table name came from a
                // CLS_MAESTRA given this instance's ConnectionString, so a name found through one
                // connection is used in a query on the other.
                return SqlHelper.ExecuteDatatable(query, CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetCFDIsInserted: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Turns a comma-separated list into quoted SQL string literals. Each item is trimmed; if
        /// it is already wrapped in single quotes, they are removed and doubled quotes inside are
        /// unescaped. Every quote is then doubled and the item is wrapped again, so quoted and
        /// unquoted input give the same literal.
        /// </summary>
        private static string FormatearListaUUIDs(string ListaUUIDs)
        {
            var valores = new List<string>();
            // A null list is treated as empty, and splitting an empty string yields one empty
            // item, so the result is '' and the IN clause matches only empty UUIDs.
            foreach (string item in (ListaUUIDs ?? string.Empty).Split(','))
            {
                string valor = item.Trim();
                // For example, 'ab' and ab both become 'ab', and O'x becomes 'O''x'. A lone quote
                // is shorter than two characters, so it is kept and doubled, giving ''''.
                if (valor.Length >= 2 && valor[0] == '\'' && valor[valor.Length - 1] == '\'')
                    valor = valor.Substring(1, valor.Length - 2).Replace("''", "'");
                valores.Add("'" + valor.Replace("'", "''") + "'");
            }
            // Empty items between commas, as in "a,,b", stay in the result as '' entries.
            return string.Join(",", valores);
        }
        /// <summary>
        /// Actualiza FechaCambioEstatus, IsValid, Cancelado de gMaestra
        /// </summary>
        /// <param name="gMaestraInfo">Información de cancelación</param>
        /// <returns></returns>
        public virtual bool ActualizarFechaCambioEstatus(CLS_gMaestraInfo gMaestraInfo)
        {
            // This CLS_MAESTRA receives no connection string, unlike the one in GetListaUUIDG; the
            // UPDATE itself runs on m_ConnectionString.
            CLS_MAESTRA DALmaestra = new CLS_MAESTRA();
            string TableName = DALmaestra.GetHeaderTableName(m_BookName);
            // A null or empty table name throws instead of running the update.
            if (!string.IsNullOrEmpty(TableName))
            {
                // FechaCambioEstatus is filled at most once: for a cancellation with the column
                // null, it becomes getdate(); a record that is not cancelled writes NULL only
                // where it is already NULL, so an existing date stays. Cancelado and IsValid are
                // written as 1 or 0, Informacion has its quotes doubled, and the row is chosen by
                // num_doc equal to gMaestraInfo.ID.
                string query = string.Format(@"update {0} set FechaCambioEstatus  = case when FechaCambioEstatus is null then {1} else FechaCambioEstatus end, Cancelado = {2},Informacion='{3}',IsValid={4} where num_doc = {5}",
                    TableName, gMaestraInfo.Cancelado ? "getdate()" : "NULL", gMaestraInfo.Cancelado ? 1 : 0, (gMaestraInfo.Informacion ?? string.Empty).Replace("'", "''"), gMaestraInfo.IsValid ? 1 : 0, gMaestraInfo.ID);
                SqlHelper.ExecuteNonQuery(query, m_ConnectionString);
                // Returns true after the statement runs; there is no path that returns false.
                return true;
            }
            else
                throw new Exception(string.Format("No fue posible encontrar la tabla de encabezado del book {0}.", m_BookName));
        }

        /// <summary>
        /// Marks matching records with the cancellation state, using column names from the
        /// FieldName argument rather than fixed names, and returns true after the update runs.
        /// Unlike ActualizarFechaCambioEstatus, it sets an empty change date to getdate() whatever
        /// Cancelado is, and it leaves IsValid alone.
        /// </summary>
        public virtual bool CancelOnSatellite(CLS_gMaestraInfo MaestraInfo, CLS_gMaestraInfo.FieldNames FieldName)
        {

            CLS_MAESTRA DALmaestra = new CLS_MAESTRA();
            // The name is resolved through the virtual BookName, while the error below reports
            // m_BookName.
            string TableName = DALmaestra.GetHeaderTableName(BookName);
            if (!string.IsNullOrEmpty(TableName))
            {
                string query = string.Empty;
                query += string.Format("update {0} set ", TableName);
                // For example, with column names F, C and I, Cancelado true and Informacion "ok",
                // the SET part reads F = case when F is null then getdate() else F end,C = 1 ,I =
                // 'ok'.
                query += string.Format("{0} = case when {0} is null then getdate() else {0} end,", FieldName.FechaCambioEstatus);
                query += string.Format("{0} = {1} ,", FieldName.Cancelado, MaestraInfo.Cancelado ? 1 : 0);
                query += string.Format("{0} = '{1}' ", FieldName.Informacion, (MaestraInfo.Informacion ?? string.Empty).Replace("'", "''"));
                // Rows are matched by prefix: a uuid of "ABC" updates every row whose uuid starts
                // with ABC, and a null or empty uuid becomes '%', which matches every non-null
                // uuid. Any % or _ inside the uuid also acts as a LIKE wildcard.
                query += string.Format("where {0} like '{1}%' ", FieldName.uuid, (MaestraInfo.uuid ?? string.Empty).Replace("'", "''"));
                SqlHelper.ExecuteNonQuery(query, m_ConnectionString);
                return true;
            }
            else
                throw new Exception(string.Format("No fue posible encontrar la tabla de encabezado del book {0}.", m_BookName));
        }


        #region CURROFERTA

        /// <summary>
        /// Builds the index statement through BuidQueryAnioMesOrigenIndex and runs it on
        /// ConnectionString, passing 900 as the third argument to SqlHelper.ExecuteNonQuery;
        /// returns true once that call returns.
        /// </summary>
        public bool CreateAnioMesOrigenIndex()
        {
            string query = BuidQueryAnioMesOrigenIndex();
            SqlHelper.ExecuteNonQuery(query, ConnectionString, 900);
            return true;
        }

        /// <summary>
        /// Returns a T-SQL batch that creates the index idx_&lt;table&gt;_AnioMesOrigen on the
        /// header table only if sysindexes has no index of that name. As a side effect it stores
        /// the resolved table name in the HeaderTableName field, and it throws when that name
        /// cannot be resolved.
        /// </summary>
        public string BuidQueryAnioMesOrigenIndex()
        {
            CLS_MAESTRA DALmaestra = new CLS_MAESTRA { ConnectionString = m_ConnectionString };
            // The table name comes from Functions.GetHeaderTableName, not from the CLS_MAESTRA
            // built on the line above, and it uses the virtual BookName.
            HeaderTableName = Functions.GetHeaderTableName(BookName);
            if (!string.IsNullOrEmpty(HeaderTableName))
            {
                var sb = new StringBuilder();
                // For example, for header table H, the batch checks for idx_H_AnioMesOrigen and,
                // if it is absent, creates it on [dbo].[H] over the Año, Mes and Origen columns in
                // that order; running the batch again does nothing.
                sb.AppendLine(string.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_AnioMesOrigen')", HeaderTableName));
                sb.AppendLine(string.Format("create index [idx_{0}_AnioMesOrigen] ON [dbo].[{0}] ([{1}],[{2}],[{3}])", HeaderTableName, FieldName.Año, FieldName.Mes, FieldName.Origen));
                return sb.ToString();
            }
            else
                throw new Exception(string.Format("No fue posible encontrar la tabla del book [{0}].", BookName));
        }

        /// <summary>
        /// Runs the same statement as CreateAnioMesOrigenIndex, so it creates or skips the same
        /// idx_&lt;table&gt;_AnioMesOrigen index; calling both methods creates that index at most
        /// once.
        /// </summary>
        public bool CreateResumenAnualIndex()
        {
            string query = BuidQueryAnioMesOrigenIndex();
            SqlHelper.ExecuteNonQuery(query, ConnectionString, 900);
            return true;
        }

        #endregion
    }
}
