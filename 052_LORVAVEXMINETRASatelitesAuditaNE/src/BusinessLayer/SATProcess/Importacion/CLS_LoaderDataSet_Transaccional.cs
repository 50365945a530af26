/*
 * Copies the complements of a CFDI 3.3 comprobante, already deserialized into the Facturak cfdv3_3
 * Comprobante, into tables of the shared `data` DataSet held by the partial CLS_LoaderDataSet
 * class. The payment loader takes the first complement element whose prefix is not tfd or
 * registrofiscal and writes one row per Pago. The first payment is attached to the newest gMaestra
 * row, and each later payment gets its own master document through InsertGenericDOC. Related
 * documents, tax summaries, retentions and transfers become child rows linked by per-table running
 * keys. The foreign-trade loader flattens each cce11:ComercioExterior element into one header row,
 * then adds merchandise rows and their specific-description rows. Both loaders expect every table
 * they touch, and the comprobante's master row, to exist already, and both rethrow any error as a
 * new Exception carrying the original message.
 */
using System;
using System.Net.Sockets;
using System.Data;
using System.Xml;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Linq;

using LORVAVEX.MINETRA.CFDLIB.Serialization.CFDV40.COMPROBANTE;
using LORVAVEX.MINETRA.CFD.Serialization.CFDV32;
using LORVAVEX.MINETRA.CFD.Serialization.CFDV31;
using LORVAVEX.MINETRA.Certificados;
using LORVAVEX.MINETRA.Conexion;
using static LORVAVEX.EVRERA.GLOBAL;

using LORVAVEX.MINETRA.Base;
using LORVAVEX.MINETRA.Formularios;
using LORVAVEX.MINETRA.Cartera;
using LORVAVEX.MINETRA.Catalogos;
using LORVAVEX.MINETRA.SAT;
using LORVAVEX.MINETRA.Sistemas;

using DevExpress.XtraEditors;
using DevExpress.Utils;
using ConversionNumeroLetras;
using System.Web.Services.Protocols;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using System.ServiceModel;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {

        #region Complementos para pagos 3.3

        /// <summary>
        /// Cargado de cfdi
        /// </summary>
        /// <param name="comprobante"></param>
        /// <param name="IdMaestra"></param>
        /// <param name="IdComprobante"></param>
        private void Load_ComplementosPagos_33(
            LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante comprobante,
            int IdMaestra, int IdComprobante)
        {
            // Loads the payment complement into ComplementosPagosPago and its child tables.
            // IdMaestra is used as a 1-based position in gMaestra, since row IdMaestra - 1
            // supplies the UUID. IdComprobante is never read here and is only forwarded to
            // InsertGenericDOC. If Complemento itself is null, the member access below throws and
            // the exception leaves through the catch at the end like any other failure.
            try
            {
                // Any holds the complement elements that have no typed property; a null or empty
                // collection means the method adds no rows at all.
                if (comprobante.Complemento.Any != null && comprobante.Complemento.Any.Count() > 0)
                {
                    // Complement prefixes that must not be treated as the payment complement,
                    // because those elements carry other data.
                    String[] prefixInNode = new String[] { "tfd", "registrofiscal" };
                    // Holds the prefix of the element being tested and, once the element is
                    // accepted, the qualified-name prefix used for every tag lookup below.
                    String prefixInNodePrint = "";
                    String ContainsPrefixPago10 = "pago10";

                    foreach (var node in comprobante.Complemento.Any)
                    {
                        // The namespace prefix as written in the XML document, for example
                        // "pago10" when the element is pago10:Pagos.
                        prefixInNodePrint = node.Prefix;
                        // Neither "tfd" nor "registrofiscal" is a substring of "pago10", so this
                        // test passes for every element except those two prefixes. For example,
                        // pago10:Pagos passes and tfd:TimbreFiscalDigital fails. Any other
                        // unlisted complement would also pass, and the break at the end means only
                        // the first element that passes is ever read.
                        if (ContainsPrefixPago10.Contains(prefixInNodePrint) || !prefixInNode.Contains(prefixInNodePrint))
                        {
                            // Appends the colon so searches use qualified names, for example
                            // "pago10:Pago"; an element with no prefix searches plain "Pago",
                            // "Impuestos" and so on.
                            if (prefixInNodePrint != "")
                                prefixInNodePrint += ":";
                            else
                                prefixInNodePrint = "";

                            // GetElementsByTagName matches on the qualified name across all
                            // descendants in document order, so Pago elements are found under the
                            // Pagos wrapper at any depth. An empty result skips the loop and adds
                            // nothing.
                            XmlNodeList lstPago = node.GetElementsByTagName(prefixInNodePrint + "Pago");
                            if (lstPago.Count == 0)
                                lstPago = node.GetElementsByTagName(prefixInNodePrint + "Pago");

                            //*********Paragregar pagos al maestro
                            short linea = 0;
                            // Working copies passed by ref to InsertGenericDOC, so the method
                            // parameters are left unchanged. IdMaestra1 keeps whatever value the
                            // latest call left in it and is written as the OperacionId of each
                            // later Pago.
                            int IdMaestra1 = IdMaestra;
                            int IdComprobante1 = IdComprobante;
                            // The master row's UUID is the base for the document numbers built for
                            // the second and later payments. IdMaestra must lie between 1 and the
                            // gMaestra row count, otherwise the row indexer throws.
                            string numDoc = data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString();

                            foreach (XmlNode nodePago in lstPago)
                            {
                                // The new Pago row's key is the table's row count plus one, read
                                // before the row is added. With 3 rows already present, this Pago
                                // gets 4 in both CVE_ENC and NUM_DOC. Child rows store the same cv
                                // as their OperacionId, so keys stay unique and correctly linked
                                // only while rows are appended and never removed.
                                int cv = data.Tables["ComplementosPagosPago"].Rows.Count + 1;

                                // NewRow only builds a row with the table's schema; it is not part
                                // of the table until Rows.Add further down.
                                DataRow DtRow = data.Tables["ComplementosPagosPago"].NewRow();
                                DtRow["CVE_ENC"] = cv;
                                // Block, change and last-user columns start null; only the
                                // creation timestamp and creating user are filled in.
                                DtRow["CVE_BLOQ"] = DBNull.Value;
                                DtRow["NUM_DOC"] = cv;
                                DtRow["FHA_ALTA"] = DateTime.Now;
                                DtRow["FHA_CAMBIO"] = DBNull.Value;
                                // The login of the globally held current user is stamped on every
                                // row this file creates.
                                DtRow["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                                DtRow["ULTIMOUSR"] = DBNull.Value;
                                DtRow["ACTUALIZADO"] = DBNull.Value;
                                // Parent-document and block-parent references are zero and
                                // CONT_ENC is 1 on every row this file builds.
                                DtRow["NUMDOCPADRE"] = 0;
                                DtRow["BLQPADRE"] = 0;
                                DtRow["CONT_ENC"] = 1;
                                // The payment complement version is fixed here and is not read
                                // from the XML.
                                DtRow["Version"] = "1.0";

                                // Attribute names are compared after ToLower, so matching ignores
                                // case. Unlisted attributes fall to the default branch and are
                                // dropped, and absent ones leave their column untouched. Every
                                // value is assigned as the raw attribute string.
                                foreach (XmlAttribute atribuito in nodePago.Attributes)
                                {
                                    switch (atribuito.Name.ToLower())
                                    {
                                        case "fechapago":
                                            // FechaPago is kept as the XML text here; it is parsed
                                            // to DateTime only for the second and later payments.
                                            DtRow["FechaPago"] = atribuito.Value;
                                            break;
                                        case "formadepagop":
                                            DtRow["FormaDePagoP"] = atribuito.Value;
                                            break;
                                        case "monedap":
                                            DtRow["MonedaP"] = atribuito.Value;
                                            break;
                                        case "tipocambiop":
                                            DtRow["TipoCambioP"] = atribuito.Value;
                                            break;
                                        // Monto is also stored as text, and later payments convert
                                        // it to decimal.
                                        case "monto":
                                            DtRow["Monto"] = atribuito.Value;
                                            break;
                                        case "numoperacion":
                                            DtRow["NumOperacion"] = atribuito.Value;
                                            break;
                                        case "rfcemisorctaord":
                                            DtRow["RfcEmisorCtaOrd"] = atribuito.Value;
                                            break;
                                        case "nombancoordext":
                                            DtRow["NomBancoOrdExt"] = atribuito.Value;
                                            break;
                                        case "ctaordenante":
                                            DtRow["CtaOrdenante"] = atribuito.Value;
                                            break;
                                        case "rfcemisorctaben":
                                            DtRow["RfcEmisorCtaBen"] = atribuito.Value;
                                            break;
                                        case "ctabeneficiario":
                                            DtRow["CtaBeneficiario"] = atribuito.Value;
                                            break;
                                        case "tipocadpago":
                                            DtRow["TipoCadPago"] = atribuito.Value;
                                            break;
                                        case "certpago":
                                            DtRow["CertPago"] = atribuito.Value;
                                            break;
                                        case "cadpago":
                                            DtRow["CadPago"] = atribuito.Value;
                                            break;
                                        case "sellopago":
                                            DtRow["SelloPago"] = atribuito.Value;
                                            break;
                                        default:
                                            break;
                                    }
                                }
                                // linea counts the Pago elements already handled. At 0, the
                                // payment is recorded on the current master row; from 1 upward,
                                // each payment gets a master document of its own.
                                if (linea == 0)
                                {
                                    // Writes to the last row of gMaestra, not to row IdMaestra -
                                    // 1. The comprobante's master row is therefore expected to be
                                    // the one most recently added.
                                    data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["FechaPago"] = DtRow["FechaPago"];
                                    data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["MontoPago"] = DtRow["Monto"];
                                }
                                else
                                {
                                    // Later payments need typed values. A missing or unparsable
                                    // FechaPago or Monto makes these conversions throw, which
                                    // aborts the whole load. Parsing follows the current thread
                                    // culture.
                                    DateTime fechaPago = Convert.ToDateTime(DtRow["FechaPago"]);
                                    decimal monto = Convert.ToDecimal(DtRow["Monto"]);
                                    // Example: for UUID X, the second Pago (linea 1) is numbered
                                    // X-1 and the third (linea 2) is numbered X-2.
                                    string nuevoNumeroDoc = string.Format("{0}-{1}", numDoc, linea);
                                    // Creates the extra master document for this payment from its
                                    // date and amount, with the original UUID as the reference.
                                    // The remaining literal arguments are the same for every
                                    // payment.
                                    InsertGenericDOC(ref IdMaestra1,
                                                     ref IdComprobante1,
                                                     numDoc,
                                                     nuevoNumeroDoc,
                                                     false,
                                                     0,
                                                     0,
                                                     0,
                                                     "",
                                                     "",
                                                     true,
                                                     fechaPago,
                                                     monto,
                                                     "1.0",
                                                     "",
                                                     "");
                                }
                                // For the first Pago this is the original IdMaestra; for each
                                // later one it is the value InsertGenericDOC left in IdMaestra1.
                                DtRow["OperacionId"] = IdMaestra1;
                                // The Pago row is added before its children, but the children link
                                // to it through the numeric cv and not through the row object.
                                DtRow.Table.Rows.Add(DtRow);

                                //Ingresar los Doctos Relacionados del Pago
                                foreach (XmlNode nodeDocRel in nodePago.ChildNodes)
                                {
                                    // Only direct children whose qualified name matches exactly,
                                    // with case, become DoctoRelacionado rows. Nested elements, or
                                    // elements with a different prefix, are skipped.
                                    if (nodeDocRel.Name == prefixInNodePrint + "DoctoRelacionado")
                                    {
                                        // Uses the same count-plus-one key as the Pago row. For
                                        // example, two related documents under the Pago with key 4
                                        // get consecutive keys, and both carry OperacionId 4.
                                        int cv1 = data.Tables["ComplementosPagosDoctoRelacionado"].Rows.Count + 1;

                                        DataRow DtRow1 = data.Tables["ComplementosPagosDoctoRelacionado"].NewRow();
                                        DtRow1["CVE_ENC"] = cv1;
                                        DtRow1["CVE_BLOQ"] = DBNull.Value;
                                        DtRow1["NUM_DOC"] = cv1;
                                        DtRow1["FHA_ALTA"] = DateTime.Now;
                                        DtRow1["FHA_CAMBIO"] = DBNull.Value;
                                        DtRow1["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                                        DtRow1["ULTIMOUSR"] = DBNull.Value;
                                        DtRow1["ACTUALIZADO"] = DBNull.Value;
                                        DtRow1["NUMDOCPADRE"] = 0;
                                        DtRow1["BLQPADRE"] = 0;
                                        DtRow1["CONT_ENC"] = 1;
                                        // Links the related document to its Pago row by the Pago's
                                        // key cv.
                                        DtRow1["OperacionId"] = cv;

                                        // Attribute matching again ignores case and drops unknown
                                        // names, and values are assigned as strings.
                                        foreach (XmlAttribute atriDocRel in nodeDocRel.Attributes)
                                        {
                                            switch (atriDocRel.Name.ToLower())
                                            {
                                                case "iddocumento":
                                                    // IdDocumento is trimmed of surrounding whitespace;
                                                    // the other related-document attributes are stored
                                                    // exactly as given.
                                                    DtRow1["IdDocumento"] = Convert.ToString(atriDocRel.Value).Trim();
                                                    break;
                                                case "serie":
                                                    DtRow1["Serie"] = atriDocRel.Value;
                                                    break;
                                                case "folio":
                                                    DtRow1["Folio"] = atriDocRel.Value;
                                                    break;
                                                case "monedadr":
                                                    DtRow1["MonedaDR"] = atriDocRel.Value;
                                                    break;
                                                case "tipocambiodr":
                                                    DtRow1["TipoCambioDR"] = atriDocRel.Value;
                                                    break;
                                                case "metododepagodr":
                                                    DtRow1["MetodoDePagoDR"] = atriDocRel.Value;
                                                    break;
                                                case "numparcialidad":
                                                    DtRow1["NumParcialidad"] = atriDocRel.Value;
                                                    break;
                                                case "impsaldoant":
                                                    DtRow1["ImpSaldoAnt"] = atriDocRel.Value;
                                                    break;
                                                case "imppagado":
                                                    DtRow1["ImpPagado"] = atriDocRel.Value;
                                                    break;
                                                case "impsaldoinsoluto":
                                                    DtRow1["ImpSaldoInsoluto"] = atriDocRel.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }
                                        // Each related document row is added as soon as its
                                        // attributes are read, so rows appear in XML order.
                                        DtRow1.Table.Rows.Add(DtRow1);
                                    }
                                }


                                //*********Impuestos del Pago
                                foreach (XmlNode nodeImpPago in nodePago.ChildNodes)
                                {
                                    // Each direct Impuestos child of the Pago yields one summary
                                    // row linked to the Pago by cv. Its own key cv1 then becomes
                                    // the OperacionId of the Retencion and Traslado rows found
                                    // beneath it.
                                    if (nodeImpPago.Name == prefixInNodePrint + "Impuestos")
                                    {
                                        // The key is the row count plus one, read before the row
                                        // is added, as for the other tables.
                                        int cv1 = data.Tables["ComplementosPagosImpuestos"].Rows.Count + 1;
                                        DataRow DtRow1 = data.Tables["ComplementosPagosImpuestos"].NewRow();
                                        DtRow1["CVE_ENC"] = cv1;
                                        DtRow1["CVE_BLOQ"] = DBNull.Value;
                                        DtRow1["NUM_DOC"] = cv1;
                                        DtRow1["FHA_ALTA"] = DateTime.Now;
                                        DtRow1["FHA_CAMBIO"] = DBNull.Value;
                                        DtRow1["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                                        DtRow1["ULTIMOUSR"] = DBNull.Value;
                                        DtRow1["ACTUALIZADO"] = DBNull.Value;
                                        DtRow1["NUMDOCPADRE"] = 0;
                                        DtRow1["BLQPADRE"] = 0;
                                        DtRow1["CONT_ENC"] = 1;
                                        DtRow1["OperacionId"] = cv;

                                        // Only the two totals are read from the Impuestos element;
                                        // every other attribute is ignored.
                                        foreach (XmlAttribute atribuitoImpPago in nodeImpPago.Attributes)
                                        {
                                            switch (atribuitoImpPago.Name.ToLower())
                                            {
                                                case "totalimpuestosretenidos":
                                                    DtRow1["TotalImpuestosRetenidos"] = atribuitoImpPago.Value;
                                                    break;
                                                case "totalimpuestostrasladados":
                                                    DtRow1["TotalImpuestosTrasladados"] = atribuitoImpPago.Value;
                                                    break;

                                                default:
                                                    break;
                                            }
                                        }
                                        // Added before the retention and transfer rows that point
                                        // to it through cv1.
                                        DtRow1.Table.Rows.Add(DtRow1);

                                        //retenciones
                                        if (nodeImpPago.HasChildNodes)
                                        {
                                            // The descendant search finds Retencion elements at
                                            // any depth under Impuestos, so a Retenciones wrapper
                                            // between them needs no separate step.
                                            foreach (XmlNode nodeRetenido in ((XmlElement)nodeImpPago).GetElementsByTagName(prefixInNodePrint + "Retencion"))
                                            {
                                                if (nodeRetenido.Name == prefixInNodePrint + "Retencion")
                                                {

                                                    //*********Recorrido de atributos
                                                    int cveE = data.Tables["ComplementosPagosRetencion"].Rows.Count;
                                                    // The key is the row count plus one. OperacionId
                                                    // ties each retention row to the Impuestos row whose
                                                    // key is cv1.
                                                    DataRow DtRow2 = data.Tables["ComplementosPagosRetencion"].NewRow();
                                                    DtRow2["CVE_ENC"] = cveE + 1;
                                                    DtRow2["CVE_BLOQ"] = DBNull.Value;
                                                    DtRow2["NUM_DOC"] = cveE + 1;
                                                    DtRow2["FHA_ALTA"] = DateTime.Now;
                                                    DtRow2["FHA_CAMBIO"] = DBNull.Value;
                                                    DtRow2["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                                                    DtRow2["ULTIMOUSR"] = DBNull.Value;
                                                    DtRow2["ACTUALIZADO"] = DBNull.Value;
                                                    DtRow2["NUMDOCPADRE"] = 0;
                                                    DtRow2["BLQPADRE"] = 0;
                                                    DtRow2["CONT_ENC"] = 1;
                                                    DtRow2["OperacionId"] = cv1;

                                                    // Only Impuesto and Importe are read from each
                                                    // retention; other attributes have no case and are
                                                    // dropped.
                                                    foreach (XmlAttribute atriRetencion in nodeRetenido.Attributes)
                                                    {
                                                        switch (atriRetencion.Name.ToLower())
                                                        {
                                                            case "impuesto":
                                                                // The code maps the tax code to a name: 001 to ISR,
                                                                // 002 to IVA and 003 to IEPS. Any other code leaves
                                                                // the Impuesto column unset.
                                                                switch (atriRetencion.Value.ToString())
                                                                {
                                                                    case "001":
                                                                        DtRow2["Impuesto"] = "ISR";
                                                                        break;
                                                                    case "002":
                                                                        DtRow2["Impuesto"] = "IVA";
                                                                        break;
                                                                    case "003":
                                                                        DtRow2["Impuesto"] = "IEPS";
                                                                        break;
                                                                }
                                                                break;
                                                            // The retained amount is kept as the XML text.
                                                            case "importe":
                                                                DtRow2["Importe"] = atriRetencion.Value;
                                                                break;

                                                        }
                                                    }
                                                    // One row is added for each Retencion element found.
                                                    DtRow2.Table.Rows.Add(DtRow2);
                                                }
                                            }
                                        }

                                        //traslados
                                        if (nodeImpPago.HasChildNodes)
                                        {
                                            // Transfers use the same descendant search, the same
                                            // keying and the same link to cv1 as retentions.
                                            foreach (XmlNode nodeTraslado in ((XmlElement)nodeImpPago).GetElementsByTagName(prefixInNodePrint + "Traslado"))
                                            {
                                                if (nodeTraslado.Name == prefixInNodePrint + "Traslado")
                                                {
                                                    //*********Recorrido de atributos
                                                    int cveE = data.Tables["ComplementosPagosTraslado"].Rows.Count;
                                                    // The key is computed from this table's row count,
                                                    // independently of the retention table.
                                                    DataRow DtRow3 = data.Tables["ComplementosPagosTraslado"].NewRow();
                                                    DtRow3["CVE_ENC"] = cveE + 1;
                                                    DtRow3["CVE_BLOQ"] = DBNull.Value;
                                                    DtRow3["NUM_DOC"] = cveE + 1;
                                                    DtRow3["FHA_ALTA"] = DateTime.Now;
                                                    DtRow3["FHA_CAMBIO"] = DBNull.Value;
                                                    DtRow3["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                                                    DtRow3["ULTIMOUSR"] = DBNull.Value;
                                                    DtRow3["ACTUALIZADO"] = DBNull.Value;
                                                    DtRow3["NUMDOCPADRE"] = 0;
                                                    DtRow3["BLQPADRE"] = 0;
                                                    DtRow3["CONT_ENC"] = 1;
                                                    DtRow3["OperacionId"] = cv1;

                                                    // Besides tax and amount, transfers also carry the
                                                    // factor type and the rate or quota.
                                                    foreach (XmlAttribute atriTraslado in nodeTraslado.Attributes)
                                                    {
                                                        switch (atriTraslado.Name.ToLower())
                                                        {
                                                            case "impuesto":
                                                                // The same code-to-name mapping as for retentions;
                                                                // an unmapped code leaves Impuesto unset.
                                                                switch (atriTraslado.Value.ToString())
                                                                {
                                                                    case "001":
                                                                        DtRow3["Impuesto"] = "ISR";
                                                                        break;
                                                                    case "002":
                                                                        DtRow3["Impuesto"] = "IVA";
                                                                        break;
                                                                    case "003":
                                                                        DtRow3["Impuesto"] = "IEPS";
                                                                        break;
                                                                }
                                                                break;
                                                            case "importe":
                                                                DtRow3["Importe"] = atriTraslado.Value;
                                                                break;
                                                            // TipoFactor and TasaOCuota are stored as raw
                                                            // strings, with no conversion.
                                                            case "tipofactor":
                                                                DtRow3["TipoFactor"] = atriTraslado.Value;
                                                                break;
                                                            case "tasaocuota":
                                                                DtRow3["TasaOCuota"] = atriTraslado.Value;
                                                                break;

                                                        }
                                                    }
                                                    // One transfer row is added for each Traslado
                                                    // element found under this Impuestos.
                                                    DtRow3.Table.Rows.Add(DtRow3);
                                                }
                                            }
                                        }

                                    }
                                }

                                // Incremented only after all rows for this Pago are written, so
                                // the next Pago takes the separate-master-document branch.
                                linea++;
                            }
                            // Leaves the complement loop after the first element that passed the
                            // prefix test. A later complement element is never read, even if it
                            // holds Pago elements.
                            break;
                        }
                    }
                }
            }
            catch (Exception eText)
            {
                // Rethrowing keeps only the message text; the original exception type and stack
                // trace do not reach the caller.
                throw new Exception(eText.Message);
            }
        }

        #endregion

        /// <summary>
        /// Cargar complemento de comercio exterior 3.3
        /// </summary>
        /// <param name="comprobante"></param>
        /// <param name="IdMaestra"></param>
        private void Load_ComplementosComercioExterior_33(
            LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante comprobante,
            int IdMaestra)
        {
            // Loads each cce11:ComercioExterior complement into one ComercioExterior row, plus
            // ComercioExteriorMercancia rows and MercanciaDescripcionEspecifica rows. IdMaestra is
            // stored only as the header's OperacionId. Unlike the payment loader, this loop has no
            // break, so every matching element produces its own header.
            try
            {
                // Reused for each successive descendant search under the current complement
                // element.
                XmlNodeList lstCCE;
                // With no untyped complements, no foreign-trade rows are created.
                if (comprobante.Complemento.Any != null && comprobante.Complemento.Any.Count() > 0)
                {
                    foreach (var node in comprobante.Complemento.Any)
                    {
                        // Matching uses the exact qualified name, so only an element written with
                        // the cce11 prefix is recognized.
                        if (node.Name == "cce11:ComercioExterior")
                        {
                            // The header key is the row count plus one. It goes into NUM_DOC and
                            // later becomes the OperacionId of each Mercancia row. CVE_ENC is not
                            // assigned on this table.
                            int cv = data.Tables["ComercioExterior"].Rows.Count + 1;
                            DataRow DtRow = data.Tables["ComercioExterior"].NewRow();
                            DtRow["CVE_BLOQ"] = DBNull.Value;
                            DtRow["NUM_DOC"] = cv;
                            DtRow["FHA_ALTA"] = DateTime.Now;
                            DtRow["FHA_CAMBIO"] = DBNull.Value;
                            DtRow["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                            DtRow["ULTIMOUSR"] = DBNull.Value;
                            DtRow["ACTUALIZADO"] = DBNull.Value;
                            DtRow["NUMDOCPADRE"] = 0;
                            DtRow["BLQPADRE"] = 0;
                            DtRow["CONT_ENC"] = 1;
                            // Links the foreign-trade header to the master record passed in by the
                            // caller.
                            DtRow["OperacionId"] = IdMaestra;

                            // Attribute names are compared case-insensitively, and unknown ones
                            // are dropped.
                            foreach (XmlAttribute atribuito in node.Attributes)
                            {
                                switch (atribuito.Name.ToLower())
                                {
                                    case "certificadoorigen":
                                        // CertificadoOrigen and Subdivision are parsed as int
                                        // here, so a non-numeric value throws and aborts the load
                                        // for this comprobante.
                                        DtRow["CertificadoOrigen"] = Convert.ToInt32(atribuito.Value);
                                        break;
                                    case "clavedepedimento":
                                        DtRow["ClaveDePedimento"] = atribuito.Value;
                                        break;
                                    case "incoterm":
                                        // Incoterm is trimmed; the other text attributes are
                                        // stored as given.
                                        DtRow["Incoterm"] = atribuito.Value.Trim();
                                        break;
                                    case "motivotraslado":
                                        DtRow["MotivoTraslado"] = atribuito.Value;
                                        break;
                                    case "numcertificadoorigen":
                                        DtRow["NumCertificadoOrigen"] = atribuito.Value;
                                        break;
                                    case "numeroexportadorconfiable":
                                        DtRow["NumeroExportadorConfiable"] = atribuito.Value;
                                        break;
                                    case "subdivision":
                                        DtRow["Subdivision"] = Convert.ToInt32(atribuito.Value);
                                        break;
                                    case "tipocambiousd":
                                        // TipoCambioUSD and TotalUSD are parsed as decimal using
                                        // the current thread culture.
                                        DtRow["TipoCambioUSD"] = Convert.ToDecimal(atribuito.Value);
                                        break;
                                    case "tipooperacion":
                                        DtRow["TipoOperacion"] = atribuito.Value;
                                        break;
                                    case "totalusd":
                                        DtRow["TotalUSD"] = Convert.ToDecimal(atribuito.Value);
                                        break;
                                    case "version":
                                        DtRow["Version"] = atribuito.Value;
                                        break;
                                    case "observaciones":
                                        DtRow["Observaciones"] = atribuito.Value;
                                        break;
                                    default:
                                        break;
                                }
                            }

                            // Emisor, Propietario, Receptor and Destinatario are flattened into
                            // prefixed columns of this single header row. The searches cover all
                            // descendants, so if a name occurs more than once, later elements
                            // overwrite the columns written by earlier ones.
                            lstCCE = node.GetElementsByTagName("cce11:Emisor");
                            foreach (XmlNode nodeEmisor in lstCCE)
                            {
                                foreach (XmlAttribute atribuitoEmisor in nodeEmisor.Attributes)
                                {
                                    // Only the CURP is taken from the emitter element's own
                                    // attributes.
                                    if (atribuitoEmisor.Name.ToLower() == "curp")
                                        DtRow["EmisorCurp"] = atribuitoEmisor.Value;
                                }

                                // Only direct Domicilio children of the emitter are read, and they
                                // fill the Emisor* address columns.
                                foreach (XmlNode nodeEmiDomFiscal in nodeEmisor.ChildNodes)
                                {
                                    if (nodeEmiDomFiscal.Name == "cce11:Domicilio")
                                    {
                                        foreach (XmlAttribute atribuitoEmiDom in nodeEmiDomFiscal.Attributes)
                                        {
                                            switch (atribuitoEmiDom.Name.ToLower())
                                            {
                                                case "calle":
                                                    DtRow["EmisorCalle"] = atribuitoEmiDom.Value;
                                                    break;
                                                case "numeroexterior":
                                                    DtRow["EmisorNumeroExterior"] = atribuitoEmiDom.Value;
                                                    break;
                                                case "numerointerior":
                                                    DtRow["EmisorNumeroInterior"] = atribuitoEmiDom.Value;
                                                    break;
                                                case "colonia":
                                                    DtRow["EmisorColonia"] = atribuitoEmiDom.Value;
                                                    break;
                                                case "localidad":
                                                    DtRow["EmisorLocalidad"] = atribuitoEmiDom.Value;
                                                    break;
                                                case "referencia":
                                                    DtRow["EmisorReferencia"] = atribuitoEmiDom.Value;
                                                    break;
                                                case "municipio":
                                                    DtRow["EmisorMunicipio"] = atribuitoEmiDom.Value;
                                                    break;
                                                case "estado":
                                                    DtRow["EmisorEstado"] = atribuitoEmiDom.Value;
                                                    break;
                                                case "pais":
                                                    DtRow["EmisorPais"] = atribuitoEmiDom.Value;
                                                    break;
                                                case "codigopostal":
                                                    DtRow["EmisorCodigoPostal"] = atribuitoEmiDom.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }
                                    }
                                }
                            }

                            // Only the tax registration number and the fiscal residence are taken
                            // from each owner element.
                            lstCCE = node.GetElementsByTagName("cce11:Propietario");
                            foreach (XmlNode nodePropietario in lstCCE)
                            {
                                foreach (XmlAttribute atribuitoPro in nodePropietario.Attributes)
                                {
                                    switch (atribuitoPro.Name.ToLower())
                                    {
                                        case "numregidtrib":
                                            DtRow["PropietarioNumRegIdTrib"] = atribuitoPro.Value;
                                            break;
                                        case "residenciafiscal":
                                            DtRow["PropietarioResidenciaFiscal"] = atribuitoPro.Value;
                                            break;
                                        default:
                                            break;
                                    }
                                }
                            }

                            // The receptor contributes its CURP and tax registration number, and
                            // its Domicilio fills the Receptor* address columns.
                            lstCCE = node.GetElementsByTagName("cce11:Receptor");
                            foreach (XmlNode nodeReceptor in lstCCE)
                            {
                                foreach (XmlAttribute atribuitoRec in nodeReceptor.Attributes)
                                {
                                    switch (atribuitoRec.Name.ToLower())
                                    {
                                        case "curp":
                                            DtRow["ReceptorCurp"] = atribuitoRec.Value;
                                            break;
                                        case "numregidtrib":
                                            DtRow["ReceptorNumRegIdTrib"] = atribuitoRec.Value;
                                            break;
                                        default:
                                            break;
                                    }
                                }

                                // As for the emitter, only direct Domicilio children count.
                                foreach (XmlNode nodeRecDom in nodeReceptor.ChildNodes)
                                {
                                    if (nodeRecDom.Name == "cce11:Domicilio")
                                    {
                                        foreach (XmlAttribute atribuitoRecDom in nodeRecDom.Attributes)
                                        {
                                            switch (atribuitoRecDom.Name.ToLower())
                                            {
                                                case "calle":
                                                    DtRow["ReceptorCalle"] = atribuitoRecDom.Value;
                                                    break;
                                                case "numeroexterior":
                                                    DtRow["ReceptorNumeroExterior"] = atribuitoRecDom.Value;
                                                    break;
                                                case "numerointerior":
                                                    DtRow["ReceptorNumeroInterior"] = atribuitoRecDom.Value;
                                                    break;
                                                case "colonia":
                                                    DtRow["ReceptorColonia"] = atribuitoRecDom.Value;
                                                    break;
                                                case "localidad":
                                                    DtRow["ReceptorLocalidad"] = atribuitoRecDom.Value;
                                                    break;
                                                case "referencia":
                                                    DtRow["ReceptorReferencia"] = atribuitoRecDom.Value;
                                                    break;
                                                case "municipio":
                                                    DtRow["ReceptorMunicipio"] = atribuitoRecDom.Value;
                                                    break;
                                                case "estado":
                                                    DtRow["ReceptorEstado"] = atribuitoRecDom.Value;
                                                    break;
                                                case "pais":
                                                    DtRow["ReceptorPais"] = atribuitoRecDom.Value;
                                                    break;
                                                case "codigopostal":
                                                    DtRow["ReceptorCodigoPostal"] = atribuitoRecDom.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }
                                    }
                                }
                            }

                            // Besides the receptor's fields, the recipient also adds RFC and name.
                            lstCCE = node.GetElementsByTagName("cce11:Destinatario");
                            foreach (XmlNode nodeDestinatario in lstCCE)
                            {
                                foreach (XmlAttribute atribuitoDes in nodeDestinatario.Attributes)
                                {
                                    switch (atribuitoDes.Name.ToLower())
                                    {
                                        case "curp":
                                            DtRow["DestinatarioCurp"] = atribuitoDes.Value;
                                            break;
                                        case "numregidtrib":
                                            DtRow["DestinatarioNumRegIdTrib"] = atribuitoDes.Value;
                                            break;
                                        case "rfc":
                                            DtRow["DestinatarioRfc"] = atribuitoDes.Value;
                                            break;
                                        case "nombre":
                                            DtRow["DestinatarioNombre"] = atribuitoDes.Value;
                                            break;
                                        default:
                                            break;
                                    }
                                }

                                // The recipient's direct Domicilio children fill the Destinatario*
                                // address columns.
                                foreach (XmlNode nodeDesDom in nodeDestinatario.ChildNodes)
                                {
                                    if (nodeDesDom.Name == "cce11:Domicilio")
                                    {
                                        foreach (XmlAttribute atribuitoDesDom in nodeDesDom.Attributes)
                                        {
                                            switch (atribuitoDesDom.Name.ToLower())
                                            {
                                                case "calle":
                                                    DtRow["DestinatarioCalle"] = atribuitoDesDom.Value;
                                                    break;
                                                case "numeroexterior":
                                                    DtRow["DestinatarioNumeroExterior"] = atribuitoDesDom.Value;
                                                    break;
                                                case "numerointerior":
                                                    DtRow["DestinatarioNumeroInterior"] = atribuitoDesDom.Value;
                                                    break;
                                                case "colonia":
                                                    DtRow["DestinatarioColonia"] = atribuitoDesDom.Value;
                                                    break;
                                                case "localidad":
                                                    DtRow["DestinatarioLocalidad"] = atribuitoDesDom.Value;
                                                    break;
                                                case "referencia":
                                                    DtRow["DestinatarioReferencia"] = atribuitoDesDom.Value;
                                                    break;
                                                case "municipio":
                                                    DtRow["DestinatarioMunicipio"] = atribuitoDesDom.Value;
                                                    break;
                                                case "estado":
                                                    DtRow["DestinatarioEstado"] = atribuitoDesDom.Value;
                                                    break;
                                                case "pais":
                                                    DtRow["DestinatarioPais"] = atribuitoDesDom.Value;
                                                    break;
                                                case "codigopostal":
                                                    DtRow["DestinatarioCodigoPostal"] = atribuitoDesDom.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }
                                    }
                                }
                            }

                            // The header row is added only after every party has been copied into
                            // it, and before any Mercancia row is built.
                            DtRow.Table.Rows.Add(DtRow);

                            // Each Mercancia element anywhere under the complement becomes one row
                            // linked to the header by cv.
                            lstCCE = node.GetElementsByTagName("cce11:Mercancia");
                            foreach (XmlNode nodeMerca in lstCCE)
                            {
                                // The key is the row count plus one, computed before the row
                                // exists; description rows below link to it through cveIM.
                                int cveIM = data.Tables["ComercioExteriorMercancia"].Rows.Count + 1;
                                DataRow DtRow1 = data.Tables["ComercioExteriorMercancia"].NewRow();
                                DtRow1["CVE_BLOQ"] = DBNull.Value;
                                DtRow1["NUM_DOC"] = cveIM;
                                DtRow1["FHA_ALTA"] = DateTime.Now;
                                DtRow1["FHA_CAMBIO"] = DBNull.Value;
                                DtRow1["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                                DtRow1["ULTIMOUSR"] = DBNull.Value;
                                DtRow1["ACTUALIZADO"] = DBNull.Value;
                                DtRow1["NUMDOCPADRE"] = 0;
                                DtRow1["BLQPADRE"] = 0;
                                DtRow1["CONT_ENC"] = 1;
                                DtRow1["OperacionId"] = cv;

                                // CantidadAduana, ValorUnitarioAduana and ValorDolares are parsed
                                // as decimal, so an invalid value throws; the other attributes
                                // stay as text.
                                foreach (XmlAttribute atribuitoMerca in nodeMerca.Attributes)
                                {
                                    switch (atribuitoMerca.Name.ToLower())
                                    {
                                        case "noidentificacion":
                                            DtRow1["NoIdentificacion"] = atribuitoMerca.Value;
                                            break;
                                        case "fraccionarancelaria":
                                            DtRow1["FraccionArancelaria"] = atribuitoMerca.Value;
                                            break;
                                        case "cantidadaduana":
                                            DtRow1["CantidadAduana"] = Convert.ToDecimal(atribuitoMerca.Value);
                                            break;
                                        case "unidadaduana":
                                            DtRow1["UnidadAduana"] = atribuitoMerca.Value;
                                            break;
                                        case "valorunitarioaduana":
                                            DtRow1["ValorUnitarioAduana"] = Convert.ToDecimal(atribuitoMerca.Value);
                                            break;
                                        case "valordolares":
                                            DtRow1["ValorDolares"] = Convert.ToDecimal(atribuitoMerca.Value);
                                            break;
                                        default:
                                            break;
                                    }
                                }

                                // Only direct DescripcionesEspecificas children of the Mercancia
                                // are read.
                                foreach (XmlNode nodeMercaDesc in nodeMerca.ChildNodes)
                                {
                                    if (nodeMercaDesc.Name == "cce11:DescripcionesEspecificas")
                                    {
                                        // NewRow does not add the row, so the count read next is
                                        // still the pre-insert count, and the key becomes that
                                        // count plus one.
                                        DataRow DtRow2 = data.Tables["MercanciaDescripcionEspecifica"].NewRow();
                                        int cveD = data.Tables["MercanciaDescripcionEspecifica"].Rows.Count + 1;
                                        DtRow2["CVE_BLOQ"] = DBNull.Value;
                                        DtRow2["NUM_DOC"] = cveD;
                                        DtRow2["FHA_ALTA"] = DateTime.Now;
                                        DtRow2["FHA_CAMBIO"] = DBNull.Value;
                                        DtRow2["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                                        DtRow2["ULTIMOUSR"] = DBNull.Value;
                                        DtRow2["ACTUALIZADO"] = DBNull.Value;
                                        DtRow2["NUMDOCPADRE"] = 0;
                                        DtRow2["BLQPADRE"] = 0;
                                        DtRow2["CONT_ENC"] = 1;
                                        // Links the description to its Mercancia row through
                                        // cveIM.
                                        DtRow2["OperacionId"] = cveIM;

                                        foreach (XmlAttribute attriMercaDesc in nodeMercaDesc.Attributes)
                                        {
                                            switch (attriMercaDesc.Name.ToLower())
                                            {
                                                case "marca":
                                                    DtRow2["Marca"] = attriMercaDesc.Value;
                                                    break;
                                                case "modelo":
                                                    DtRow2["Modelo"] = attriMercaDesc.Value;
                                                    break;
                                                case "submodelo":
                                                    DtRow2["SubModelo"] = attriMercaDesc.Value;
                                                    break;
                                                case "numeroserie":
                                                    DtRow2["NumeroSerie"] = attriMercaDesc.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }
                                        // Description rows are added before their Mercancia row,
                                        // which is added at the end of this loop. The link is only
                                        // the numeric key, so this order does not change cveIM.
                                        DtRow2.Table.Rows.Add(DtRow2);
                                    }
                                }
                                // The Mercancia row is added last, after all of its descriptions.
                                DtRow1.Table.Rows.Add(DtRow1);
                            }
                        }
                    }
                }
            }
            catch (Exception eText)
            {
                // The same message-only rethrow as in the payment loader.
                throw new Exception(eText.Message);
            }
        }

    }
}
