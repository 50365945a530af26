/*
 * Copies two kinds of complement carried as raw XML in a version 3.2 Comprobante, payment records
 * and foreign-trade records, into rows of the shared DataSet held in the class's data field. Each
 * method walks the XmlElement list in Complemento.Any, picks the elements it handles, and for
 * every matching node appends one row whose columns are filled from that node's attributes,
 * compared in lower case. Child rows point at their parent through OperacionId, which holds the
 * parent's NUM_DOC, itself derived from the parent table's row count plus one. A master row in
 * gMaestra must already exist before the payment loader runs, because it writes into the last row
 * of that table. Any failure inside either method reaches the caller as a plain Exception that
 * carries only the original message.
 */
using System;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using System.Xml;
using System.Xml.Linq;
using Ionic.Zip;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA;
using CFDlibSerializer;
using System.Security.Cryptography;
using System.Drawing.Printing;
using System.Web;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Reads the payment complement and fills four tables: ComplementosPagosPago gets one row
        /// per Pago, ComplementosPagosDoctoRelacionado and ComplementosPagosImpuestos get rows for
        /// that Pago's children, and ComplementosPagosRetencion and ComplementosPagosTraslado get
        /// rows for each Impuestos. The first Pago's date and amount are also copied onto the most
        /// recent gMaestra row. Only the first complement element whose prefix passes the check
        /// below is processed, because the loop ends with break after it.
        /// </summary>
        private void Load_ComplementosPagos_32(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante32) {
            try {
                // A null Any list, or one with no elements, means there is nothing to load, and
                // the method returns without touching any table.
                if (Comprobante32.Complemento.Any != null) {
                    if (Comprobante32.Complemento.Any.Count > 0) {
                        string[] Versiones = { "tfd", "registrofiscal" };
                        string NS = "";
                        // The prefix test further down asks whether this string contains the
                        // element's prefix, not whether the two are equal.
                        string SV = "pago10";
                        foreach (XmlElement n in Comprobante32.Complemento.Any) {
                            // Prefix is the namespace prefix of the complement element, for
                            // example "pago10" for an element named pago10:Pagos, and it is an
                            // empty string for an element with no prefix.
                            NS = n.Prefix;
                            // string.Contains returns true for an empty argument, so an element
                            // without a prefix passes as well. So does any prefix that is a
                            // substring of "pago10", such as "pago" or "10". Elements whose prefix
                            // is not a substring are skipped and the loop moves on to the next
                            // one.
                            if (SV.Contains(NS)) {
                                // Turns the prefix into the form used in qualified tag names, so
                                // "pago10" becomes "pago10:" and child names are matched as
                                // "pago10:Pago". An empty prefix stays empty, so unprefixed names
                                // are matched instead.
                                if (NS != "") { NS += ":"; } else { NS = ""; }
                                // GetElementsByTagName looks at every descendant of the complement
                                // element, not only its direct children, so each Pago element at
                                // any depth becomes a row.
                                XmlNodeList lista = n.GetElementsByTagName(NS + "Pago");
                                if (lista.Count == 0) { lista = n.GetElementsByTagName(NS + "Pago"); }
                                // Counts the Pago nodes already handled. Only while it is zero
                                // does the method copy data onto the master row, so only the first
                                // Pago's FechaPago and Monto reach gMaestra.
                                Int16 iPago = 0;
                                foreach (XmlNode nodo in lista) {
                                    // The new key is the current row count plus one. For example,
                                    // a table that already holds 3 rows gives Clave 4, which is
                                    // used both as CVE_ENC and as NUM_DOC. Keys stay unique only
                                    // while rows are appended and none are removed from the table
                                    // during the load.
                                    int Clave = (data.Tables["ComplementosPagosPago"].Rows.Count) + 1;
                                    DataRow drPagos = data.Tables["ComplementosPagosPago"].NewRow();
                                    drPagos["CVE_ENC"] = Clave;
                                    drPagos["CVE_BLOQ"] = DBNull.Value;
                                    drPagos["NUM_DOC"] = Clave;
                                    drPagos["FHA_ALTA"] = System.DateTime.Now;
                                    drPagos["FHA_CAMBIO"] = System.DBNull.Value;
                                    drPagos["USUARIO"] = gUsuario.Login;
                                    drPagos["ULTIMOUSR"] = System.DBNull.Value;
                                    drPagos["ACTUALIZADO"] = System.DBNull.Value;
                                    // Every table written in this document receives the same audit
                                    // and bookkeeping columns: the creation time, the login from
                                    // gUsuario, the null change fields, zero parent fields and
                                    // CONT_ENC set to 1.
                                    drPagos["NUMDOCPADRE"] = 0;
                                    drPagos["BLQPADRE"] = 0;
                                    drPagos["CONT_ENC"] = 1;
                                    drPagos["Version"] = "1.0";
                                    // OperacionId of a payment row is set to the number of rows
                                    // gMaestra holds at this moment, so it tracks how many master
                                    // rows exist when the complement is read.
                                    drPagos["OperacionId"] = data.Tables["gMaestra"].Rows.Count;
                                    foreach (XmlAttribute atributo in nodo.Attributes) {
                                        // Attribute names are lower-cased before matching, so
                                        // "FechaPago" and "fechapago" fill the same column.
                                        // Attributes not listed here are ignored, and columns
                                        // whose attribute is absent keep whatever value NewRow
                                        // gave them. All values are stored as the raw attribute
                                        // text, and the DataTable converts them to the column
                                        // type.
                                        switch (atributo.Name.ToLower()) {
                                            case "fechapago":
                                                drPagos["FechaPago"] = atributo.Value;
                                                break;
                                            case "formadepagop":
                                                drPagos["FormaDePagoP"] = atributo.Value;
                                                break;
                                            case "monedap":
                                                drPagos["MonedaP"] = atributo.Value;
                                                break;
                                            case "tipocambiop":
                                                drPagos["TipoCambioP"] = atributo.Value;
                                                break;
                                            case "monto":
                                                drPagos["Monto"] = atributo.Value;
                                                break;
                                            case "numoperacion":
                                                drPagos["NumOperacion"] = atributo.Value;
                                                break;
                                            case "rfcemisorctaord":
                                                drPagos["RfcEmisorCtaOrd"] = atributo.Value;
                                                break;
                                            case "nombancoordext":
                                                drPagos["NomBancoOrdExt"] = atributo.Value;
                                                break;
                                            case "ctaordenante":
                                                drPagos["CtaOrdenante"] = atributo.Value;
                                                break;
                                            case "rfcemisorctaben":
                                                drPagos["RfcEmisorCtaBen"] = atributo.Value;
                                                break;
                                            case "ctabeneficiario":
                                                drPagos["CtaBeneficiario"] = atributo.Value;
                                                break;
                                            case "tipocadpago":
                                                drPagos["TipoCadPago"] = atributo.Value;
                                                break;
                                            case "certpago":
                                                drPagos["CertPago"] = atributo.Value;
                                                break;
                                            case "cadpago":
                                                drPagos["CadPago"] = atributo.Value;
                                                break;
                                            case "sellopago":
                                                drPagos["SelloPago"] = atributo.Value;
                                                break;
                                        }
                                    }
                                    // The payment row is added before its children are read. Its
                                    // Clave is therefore final, and the child rows below point at
                                    // it through OperacionId.
                                    drPagos.Table.Rows.Add(drPagos);
                                    // Only direct children of the Pago node are checked here. A
                                    // child counts as a DoctoRelacionado only if its qualified
                                    // name, prefix included, matches the prefix found on the
                                    // complement element.
                                    foreach (XmlNode nDocRel in nodo.ChildNodes) {
                                        if (nDocRel.Name != NS + "DoctoRelacionado") { continue; }
                                        // This key is numbered independently from the payment key,
                                        // starting at the DoctoRelacionado table's own row count
                                        // plus one.
                                        int ClaveDocRel = (data.Tables["ComplementosPagosDoctoRelacionado"].Rows.Count) + 1;
                                        DataRow drDocRel = data.Tables["ComplementosPagosDoctoRelacionado"].NewRow();
                                        drDocRel["CVE_ENC"] = ClaveDocRel;
                                        drDocRel["CVE_BLOQ"] = DBNull.Value;
                                        drDocRel["NUM_DOC"] = ClaveDocRel;
                                        drDocRel["FHA_ALTA"] = System.DateTime.Now;
                                        drDocRel["FHA_CAMBIO"] = System.DBNull.Value;
                                        drDocRel["USUARIO"] = gUsuario.Login;
                                        drDocRel["ULTIMOUSR"] = System.DBNull.Value;
                                        drDocRel["ACTUALIZADO"] = System.DBNull.Value;
                                        drDocRel["NUMDOCPADRE"] = 0;
                                        drDocRel["BLQPADRE"] = 0;
                                        drDocRel["CONT_ENC"] = 1;
                                        // Links the related document to its payment through that
                                        // payment's Clave, which equals the payment row's NUM_DOC
                                        // and CVE_ENC.
                                        drDocRel["OperacionId"] = Clave;
                                        foreach (XmlAttribute atributo in nDocRel.Attributes) {
                                            switch (atributo.Name.ToLower()) {
                                                case "iddocumento":
                                                    // Only the document identifier is trimmed of
                                                    // surrounding spaces. The other attributes are
                                                    // stored exactly as they appear in the XML.
                                                    drDocRel["IdDocumento"] = Convert.ToString(atributo.Value).Trim();
                                                    break;
                                                case "serie":
                                                    drDocRel["Serie"] = atributo.Value;
                                                    break;
                                                case "folio":
                                                    drDocRel["Folio"] = atributo.Value;
                                                    break;
                                                case "monedadr":
                                                    drDocRel["MonedaDR"] = atributo.Value;
                                                    break;
                                                case "tipocambiodr":
                                                    drDocRel["TipoCambioDR"] = atributo.Value;
                                                    break;
                                                case "metododepagodr":
                                                    drDocRel["MetodoDePagoDR"] = atributo.Value;
                                                    break;
                                                case "numparcialidad":
                                                    drDocRel["NumParcialidad"] = atributo.Value;
                                                    break;
                                                case "impsaldoant":
                                                    drDocRel["ImpSaldoAnt"] = atributo.Value;
                                                    break;
                                                case "imppagado":
                                                    drDocRel["ImpPagado"] = atributo.Value;
                                                    break;
                                                case "impsaldoinsoluto":
                                                    drDocRel["ImpSaldoInsoluto"] = atributo.Value;
                                                    break;
                                            }
                                        }
                                        // The related-document row is appended once all its
                                        // attributes have been read, one row for each
                                        // DoctoRelacionado child.
                                        drDocRel.Table.Rows.Add(drDocRel);
                                    }
                                    // This is a second pass over the same direct children of the
                                    // Pago node, this time picking out the Impuestos elements. A
                                    // Pago with no Impuestos child adds nothing to the tax tables.
                                    foreach (XmlNode nImp in nodo.ChildNodes) {
                                        if (nImp.Name != NS + "Impuestos") { continue; }
                                        // Numbered from the Impuestos table's own row count plus
                                        // one. The Retencion and Traslado rows read below use this
                                        // key as their OperacionId.
                                        int ClaveImp = (data.Tables["ComplementosPagosImpuestos"].Rows.Count) + 1;
                                        DataRow drImp = data.Tables["ComplementosPagosImpuestos"].NewRow();
                                        drImp["CVE_ENC"] = ClaveImp;
                                        drImp["CVE_BLOQ"] = DBNull.Value;
                                        drImp["NUM_DOC"] = ClaveImp;
                                        drImp["FHA_ALTA"] = System.DateTime.Now;
                                        drImp["FHA_CAMBIO"] = System.DBNull.Value;
                                        drImp["USUARIO"] = gUsuario.Login;
                                        drImp["ULTIMOUSR"] = System.DBNull.Value;
                                        drImp["ACTUALIZADO"] = System.DBNull.Value;
                                        drImp["NUMDOCPADRE"] = 0;
                                        drImp["BLQPADRE"] = 0;
                                        drImp["CONT_ENC"] = 1;
                                        // Like the related documents, the tax summary is tied to
                                        // the payment through the payment's Clave.
                                        drImp["OperacionId"] = Clave;
                                        foreach (XmlAttribute atributo in nImp.Attributes) {
                                            switch (atributo.Name.ToLower()) {
                                                case "totalimpuestosretenidos":
                                                    drImp["TotalImpuestosRetenidos"] = atributo.Value;
                                                    break;
                                                case "totalimpuestostrasladados":
                                                    drImp["TotalImpuestosTrasladados"] = atributo.Value;
                                                    break;
                                            }
                                        }
                                        // The Impuestos row is added before its Retencion and
                                        // Traslado children, which refer to it by ClaveImp.
                                        drImp.Table.Rows.Add(drImp);
                                        // HasChildNodes only guards against an empty Impuestos
                                        // element. The search below still reaches Retencion nodes
                                        // at any depth, such as those nested under a grouping
                                        // element.
                                        if (nImp.HasChildNodes) {
                                            foreach (XmlNode nRet in ((XmlElement)nImp).GetElementsByTagName(NS + "Retencion")) {
                                                // Unlike the other keys, this one holds the bare row
                                                // count, and the +1 is applied where it is assigned.
                                                // For example, 5 existing rows give a CVE_ENC and
                                                // NUM_DOC of 6.
                                                int ClaveRet = (data.Tables["ComplementosPagosRetencion"].Rows.Count);
                                                DataRow drRet = data.Tables["ComplementosPagosRetencion"].NewRow();

                                                drRet["CVE_ENC"] = ClaveRet + 1;
                                                drRet["CVE_BLOQ"] = DBNull.Value;
                                                drRet["NUM_DOC"] = ClaveRet + 1;
                                                drRet["FHA_ALTA"] = System.DateTime.Now;
                                                drRet["FHA_CAMBIO"] = System.DBNull.Value;
                                                drRet["USUARIO"] = gUsuario.Login;
                                                drRet["ULTIMOUSR"] = System.DBNull.Value;
                                                drRet["ACTUALIZADO"] = System.DBNull.Value;
                                                drRet["NUMDOCPADRE"] = 0;
                                                drRet["BLQPADRE"] = 0;
                                                drRet["CONT_ENC"] = 1;
                                                // Retentions point at the Impuestos row through
                                                // ClaveImp, not at the payment.
                                                drRet["OperacionId"] = ClaveImp;
                                                foreach (XmlAttribute atributo in nRet.Attributes) {
                                                    switch (atributo.Name.ToLower()) {
                                                        case "impuesto":
                                                            // The tax code is stored as a name: "001" becomes
                                                            // ISR, "002" becomes IVA and "003" becomes IEPS. Any
                                                            // other code leaves the Impuesto column unassigned
                                                            // rather than keeping the code.
                                                            switch (atributo.Value.ToString()) {
                                                                case "001":
                                                                    drRet["Impuesto"] = "ISR";
                                                                    break;
                                                                case "002":
                                                                    drRet["Impuesto"] = "IVA";
                                                                    break;
                                                                case "003":
                                                                    drRet["Impuesto"] = "IEPS";
                                                                    break;
                                                            }
                                                            break;
                                                        case "importe":
                                                            drRet["Importe"] = atributo.Value;
                                                            break;
                                                    }
                                                }
                                                // One Retencion row is appended for each matching
                                                // descendant of this Impuestos element.
                                                drRet.Table.Rows.Add(drRet);
                                            }
                                        }
                                        if (nImp.HasChildNodes) {
                                            // Traslado nodes are collected the same way as the
                                            // retentions, from any depth below the current
                                            // Impuestos element.
                                            foreach (XmlNode nTra in ((XmlElement)nImp).GetElementsByTagName(NS + "Traslado")) {
                                                // Same numbering as the retentions: the row count
                                                // here, with +1 added when CVE_ENC and NUM_DOC are
                                                // assigned.
                                                int ClaveTra = (data.Tables["ComplementosPagosTraslado"].Rows.Count);
                                                DataRow drTra = data.Tables["ComplementosPagosTraslado"].NewRow();

                                                drTra["CVE_ENC"] = ClaveTra + 1;
                                                drTra["CVE_BLOQ"] = DBNull.Value;
                                                drTra["NUM_DOC"] = ClaveTra + 1;
                                                drTra["FHA_ALTA"] = System.DateTime.Now;
                                                drTra["FHA_CAMBIO"] = System.DBNull.Value;
                                                drTra["USUARIO"] = gUsuario.Login;
                                                drTra["ULTIMOUSR"] = System.DBNull.Value;
                                                drTra["ACTUALIZADO"] = System.DBNull.Value;
                                                drTra["NUMDOCPADRE"] = 0;
                                                drTra["BLQPADRE"] = 0;
                                                drTra["CONT_ENC"] = 1;
                                                // Transfers also point at the parent Impuestos row
                                                // through ClaveImp.
                                                drTra["OperacionId"] = ClaveImp;
                                                foreach (XmlAttribute atributo in nTra.Attributes) {
                                                    switch (atributo.Name.ToLower()) {
                                                        case "impuesto":
                                                            // Uses the same three-code mapping as the
                                                            // retentions. TipoFactor and TasaOCuota, handled
                                                            // below, are stored as raw text.
                                                            switch (atributo.Value.ToString()) {
                                                                case "001":
                                                                    drTra["Impuesto"] = "ISR";
                                                                    break;
                                                                case "002":
                                                                    drTra["Impuesto"] = "IVA";
                                                                    break;
                                                                case "003":
                                                                    drTra["Impuesto"] = "IEPS";
                                                                    break;
                                                            }
                                                            break;
                                                        case "importe":
                                                            drTra["Importe"] = atributo.Value;
                                                            break;
                                                        case "tipofactor":
                                                            drTra["TipoFactor"] = atributo.Value;
                                                            break;
                                                        case "tasaocuota":
                                                            drTra["TasaOCuota"] = atributo.Value;
                                                            break;
                                                    }
                                                }
                                                // One Traslado row is appended for each matching
                                                // descendant of this Impuestos element.
                                                drTra.Table.Rows.Add(drTra);
                                            }
                                        }
                                    }
                                    //Datos para el maestro
                                    if (iPago == 0) {
                                        // Writes to the last row of gMaestra, which assumes that
                                        // the master row for this comprobante was added just
                                        // before this call. If gMaestra is empty, the index is -1
                                        // and the resulting exception is rethrown by the catch
                                        // below. The values are read back from drPagos, so a Pago
                                        // without FechaPago or Monto copies whatever those columns
                                        // held.
                                        data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["FechaPago"] = drPagos["FechaPago"];
                                        data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["MontoPago"] = drPagos["Monto"];
                                    }
                                    // Moves past the first payment, so later Pago nodes fill only
                                    // their own tables and leave the master row as it is.
                                    iPago += 1;
                                }
                                // Stops scanning Complemento.Any once one accepted complement
                                // element has been fully processed, so any later elements are not
                                // examined.
                                break;
                            }
                        }
                    }
                }
            }
            catch (Exception excepcion) {
                // Rethrowing with only the message means callers see a plain Exception, without
                // the original exception type, inner exception or stack trace.
                throw new Exception(excepcion.Message);
            }
        }
        /// <summary>
        /// Reads every element named exactly "cce11:ComercioExterior" in the complement list. For
        /// each one it fills a single ComercioExterior row, which gathers the header, issuer,
        /// owner, receiver and recipient data, and then adds ComercioExteriorMercancia rows and
        /// MercanciaDescripcionEspecifica rows below it. IdMaestra, supplied by the caller, becomes
        /// the header row's OperacionId.
        /// </summary>
        private void Load_ComplementosComercioExterior_32(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante32, int IdMaestra) {
            try {
                // As in the payment loader, a null or empty Any list results in no rows.
                if (Comprobante32.Complemento.Any != null) {
                    if (Comprobante32.Complemento.Any.Count > 0) {
                        foreach (XmlElement n in Comprobante32.Complemento.Any) {
                            // The match is an exact comparison of the qualified name, so the same
                            // element under any other prefix is skipped. There is no break here,
                            // so each matching element in the list produces its own header row.
                            if (n.Name == "cce11:ComercioExterior") {
                                // The header key is the ComercioExterior row count plus one. The
                                // Mercancia rows below refer to it through their OperacionId.
                                int ClaveComercioExterior = (data.Tables["ComercioExterior"].Rows.Count) + 1;
                                DataRow drCom = data.Tables["ComercioExterior"].NewRow();
                                drCom["CVE_BLOQ"] = DBNull.Value;
                                drCom["NUM_DOC"] = ClaveComercioExterior;
                                drCom["FHA_ALTA"] = System.DateTime.Now;
                                drCom["FHA_CAMBIO"] = System.DBNull.Value;
                                drCom["USUARIO"] = gUsuario.Login;
                                drCom["ULTIMOUSR"] = System.DBNull.Value;
                                drCom["ACTUALIZADO"] = System.DBNull.Value;
                                drCom["NUMDOCPADRE"] = 0;
                                drCom["BLQPADRE"] = 0;
                                drCom["CONT_ENC"] = 1;
                                // The link to the master record comes from the caller's IdMaestra,
                                // not from the gMaestra row count as in the payment loader.
                                drCom["OperacionId"] = IdMaestra;
                                foreach (XmlAttribute atributo in n.Attributes) {
                                    // Attribute names are matched in lower case. Certificate and
                                    // subdivision values are converted to int, and exchange rate
                                    // and USD total to decimal. A value that cannot be converted
                                    // throws, and the catch at the end rethrows it.
                                    switch (atributo.Name.ToLower()) {
                                        case "certificadoorigen":
                                            drCom["CertificadoOrigen"] = Convert.ToInt32(atributo.Value);
                                            break;
                                        case "clavedepedimento":
                                            drCom["ClaveDePedimento"] = atributo.Value;
                                            break;
                                        case "incoterm":
                                            drCom["Incoterm"] = atributo.Value;
                                            break;
                                        case "motivotraslado":
                                            drCom["MotivoTraslado"] = atributo.Value;
                                            break;
                                        case "numcertificadoorigen":
                                            drCom["NumCertificadoOrigen"] = atributo.Value;
                                            break;
                                        case "numeroexportadorconfiable":
                                            drCom["NumeroExportadorConfiable"] = atributo.Value;
                                            break;
                                        case "subdivision":
                                            drCom["Subdivision"] = Convert.ToInt32(atributo.Value);
                                            break;
                                        case "tipocambiousd":
                                            // Convert.ToDecimal parses a string using the thread's
                                            // current culture, so the decimal separator it expects
                                            // depends on that setting.
                                            drCom["TipoCambioUSD"] = Convert.ToDecimal(atributo.Value);
                                            break;
                                        case "tipooperacion":
                                            drCom["TipoOperacion"] = atributo.Value;
                                            break;
                                        case "totalusd":
                                            drCom["TotalUSD"] = Convert.ToDecimal(atributo.Value);
                                            break;
                                        case "version":
                                            drCom["Version"] = atributo.Value;
                                            break;
                                        case "observaciones":
                                            drCom["Observaciones"] = atributo.Value;
                                            break;
                                    }
                                }
                                // Issuer data is written into columns of the header row instead of
                                // a separate table. The descendant search can find more than one
                                // Emisor, and each one found overwrites the same columns, so the
                                // last match wins.
                                foreach (XmlNode nEmisor in n.GetElementsByTagName("cce11:Emisor")) {
                                    foreach (XmlAttribute atributo in nEmisor.Attributes) {
                                        switch (atributo.Name.ToLower()) {
                                            case "curp":
                                                drCom["EmisorCurp"] = atributo.Value;
                                                break;
                                        }
                                    }
                                    // Only a direct Domicilio child of the Emisor counts. Its
                                    // address attributes go to the Emisor-prefixed columns of the
                                    // header row.
                                    foreach (XmlNode nDomEmisor in nEmisor.ChildNodes) {
                                        if (nDomEmisor.Name != "cce11:Domicilio") { continue; }
                                        foreach (XmlAttribute atributo in nDomEmisor.Attributes) {
                                            switch (atributo.Name.ToLower()) {
                                                case "calle":
                                                    drCom["EmisorCalle"] = atributo.Value;
                                                    break;
                                                case "numeroexterior":
                                                    drCom["EmisorNumeroExterior"] = atributo.Value;
                                                    break;
                                                case "numerointerior":
                                                    drCom["EmisorNumeroInterior"] = atributo.Value;
                                                    break;
                                                case "colonia":
                                                    drCom["EmisorColonia"] = atributo.Value;
                                                    break;
                                                case "localidad":
                                                    drCom["EmisorLocalidad"] = atributo.Value;
                                                    break;
                                                case "referencia":
                                                    drCom["EmisorReferencia"] = atributo.Value;
                                                    break;
                                                case "municipio":
                                                    drCom["EmisorMunicipio"] = atributo.Value;
                                                    break;
                                                case "estado":
                                                    drCom["EmisorEstado"] = atributo.Value;
                                                    break;
                                                case "pais":
                                                    drCom["EmisorPais"] = atributo.Value;
                                                    break;
                                                case "codigopostal":
                                                    drCom["EmisorCodigoPostal"] = atributo.Value;
                                                    break;
                                            }
                                        }
                                    }
                                }
                                // Owner data is also flattened into the header row. Several
                                // Propietario elements would overwrite one another, leaving the
                                // values of the last one.
                                foreach (XmlNode nPro in n.GetElementsByTagName("cce11:Propietario")) {
                                    foreach (XmlAttribute atributo in nPro.Attributes) {
                                        switch (atributo.Name.ToLower()) {
                                            case "numregidtrib":
                                                drCom["PropietarioNumRegIdTrib"] = atributo.Value;
                                                break;
                                            case "residenciafiscal":
                                                drCom["PropietarioResidenciaFiscal"] = atributo.Value;
                                                break;
                                        }
                                    }
                                }
                                // Receptor attributes, and the address in a direct Domicilio
                                // child, go to the Receptor-prefixed columns of the header row. If
                                // more than one matches, the last one wins.
                                foreach (XmlNode nRec in n.GetElementsByTagName("cce11:Receptor")) {
                                    foreach (XmlAttribute atributo in nRec.Attributes) {
                                        switch (atributo.Name.ToLower()) {
                                            case "curp":
                                                drCom["ReceptorCurp"] = atributo.Value;
                                                break;
                                            case "numregidtrib":
                                                drCom["ReceptorNumRegIdTrib"] = atributo.Value;
                                                break;
                                        }
                                    }
                                    // Domicilio is matched by its full qualified name with the
                                    // cce11 prefix, in the same way as for the Emisor address.
                                    foreach (XmlNode nDomRec in nRec.ChildNodes) {
                                        if (nDomRec.Name != "cce11:Domicilio") { continue; }
                                        foreach (XmlAttribute atributo in nDomRec.Attributes) {
                                            switch (atributo.Name.ToLower()) {
                                                case "calle":
                                                    drCom["ReceptorCalle"] = atributo.Value;
                                                    break;
                                                case "numeroexterior":
                                                    drCom["ReceptorNumeroExterior"] = atributo.Value;
                                                    break;
                                                case "numerointerior":
                                                    drCom["ReceptorNumeroInterior"] = atributo.Value;
                                                    break;
                                                case "colonia":
                                                    drCom["ReceptorColonia"] = atributo.Value;
                                                    break;
                                                case "localidad":
                                                    drCom["ReceptorLocalidad"] = atributo.Value;
                                                    break;
                                                case "referencia":
                                                    drCom["ReceptorReferencia"] = atributo.Value;
                                                    break;
                                                case "municipio":
                                                    drCom["ReceptorMunicipio"] = atributo.Value;
                                                    break;
                                                case "estado":
                                                    drCom["ReceptorEstado"] = atributo.Value;
                                                    break;
                                                case "pais":
                                                    drCom["ReceptorPais"] = atributo.Value;
                                                    break;
                                                case "codigopostal":
                                                    drCom["ReceptorCodigoPostal"] = atributo.Value;
                                                    break;
                                            }
                                        }
                                    }
                                }
                                // Destinatario data is flattened the same way, including RFC and
                                // name. A later Destinatario element overwrites the columns of an
                                // earlier one.
                                foreach (XmlNode nDes in n.GetElementsByTagName("cce11:Destinatario")) {
                                    foreach (XmlAttribute atributo in nDes.Attributes) {
                                        switch (atributo.Name.ToLower()) {
                                            case "curp":
                                                drCom["DestinatarioCurp"] = atributo.Value;
                                                break;
                                            case "numregidtrib":
                                                drCom["DestinatarioNumRegIdTrib"] = atributo.Value;
                                                break;
                                            case "rfc":
                                                drCom["DestinatarioRfc"] = atributo.Value;
                                                break;
                                            case "nombre":
                                                drCom["DestinatarioNombre"] = atributo.Value;
                                                break;
                                        }
                                    }
                                    // Only a direct Domicilio child of the Destinatario fills the
                                    // Destinatario-prefixed address columns.
                                    foreach (XmlNode nDomDes in nDes.ChildNodes) {
                                        if (nDomDes.Name != "cce11:Domicilio") { continue; }
                                        foreach (XmlAttribute atributo in nDomDes.Attributes) {
                                            switch (atributo.Name.ToLower()) {
                                                case "calle":
                                                    drCom["DestinatarioCalle"] = atributo.Value;
                                                    break;
                                                case "numeroexterior":
                                                    drCom["DestinatarioNumeroExterior"] = atributo.Value;
                                                    break;
                                                case "numerointerior":
                                                    drCom["DestinatarioNumeroInterior"] = atributo.Value;
                                                    break;
                                                case "colonia":
                                                    drCom["DestinatarioColonia"] = atributo.Value;
                                                    break;
                                                case "localidad":
                                                    drCom["DestinatarioLocalidad"] = atributo.Value;
                                                    break;
                                                case "referencia":
                                                    drCom["DestinatarioReferencia"] = atributo.Value;
                                                    break;
                                                case "municipio":
                                                    drCom["DestinatarioMunicipio"] = atributo.Value;
                                                    break;
                                                case "estado":
                                                    drCom["DestinatarioEstado"] = atributo.Value;
                                                    break;
                                                case "pais":
                                                    drCom["DestinatarioPais"] = atributo.Value;
                                                    break;
                                                case "codigopostal":
                                                    drCom["DestinatarioCodigoPostal"] = atributo.Value;
                                                    break;
                                            }
                                        }
                                    }
                                }
                                // The header row is added only after every party section has been
                                // copied into it, and before any Mercancia rows are created.
                                drCom.Table.Rows.Add(drCom);
                                // Each Mercancia found anywhere below the ComercioExterior element
                                // becomes one detail row.
                                foreach (XmlNode nDetalle in n.GetElementsByTagName("cce11:Mercancia")) {
                                    // The detail key is taken from the ComercioExteriorMercancia
                                    // row count before this detail row is added. The description
                                    // rows rely on it, and it is still correct when the detail row
                                    // is added further down.
                                    int ClaveComercioExteriorMercancia = (data.Tables["ComercioExteriorMercancia"].Rows.Count) + 1;
                                    DataRow drComDetalle = data.Tables["ComercioExteriorMercancia"].NewRow();
                                    drComDetalle["CVE_BLOQ"] = DBNull.Value;
                                    drComDetalle["NUM_DOC"] = ClaveComercioExteriorMercancia;
                                    drComDetalle["FHA_ALTA"] = System.DateTime.Now;
                                    drComDetalle["FHA_CAMBIO"] = System.DBNull.Value;
                                    drComDetalle["USUARIO"] = gUsuario.Login;
                                    drComDetalle["ULTIMOUSR"] = System.DBNull.Value;
                                    drComDetalle["ACTUALIZADO"] = System.DBNull.Value;
                                    drComDetalle["NUMDOCPADRE"] = 0;
                                    drComDetalle["BLQPADRE"] = 0;
                                    drComDetalle["CONT_ENC"] = 1;
                                    // The detail row points at its header through
                                    // ClaveComercioExterior.
                                    drComDetalle["OperacionId"] = ClaveComercioExterior;
                                    // Customs quantity, unit value and dollar value are converted
                                    // to decimal. Identification, tariff fraction and customs unit
                                    // stay as text.
                                    foreach (XmlAttribute atributo in nDetalle.Attributes) {
                                        switch (atributo.Name.ToLower()) {
                                            case "noidentificacion":
                                                drComDetalle["NoIdentificacion"] = atributo.Value;
                                                break;
                                            case "fraccionarancelaria":
                                                drComDetalle["FraccionArancelaria"] = atributo.Value;
                                                break;
                                            case "cantidadaduana":
                                                drComDetalle["CantidadAduana"] = Convert.ToDecimal(atributo.Value);
                                                break;
                                            case "unidadaduana":
                                                drComDetalle["UnidadAduana"] = atributo.Value;
                                                break;
                                            case "valorunitarioaduana":
                                                drComDetalle["ValorUnitarioAduana"] = Convert.ToDecimal(atributo.Value);
                                                break;
                                            case "valordolares":
                                                drComDetalle["ValorDolares"] = Convert.ToDecimal(atributo.Value);
                                                break;
                                        }
                                    }
                                    // Only direct DescripcionesEspecificas children of this
                                    // Mercancia are read, and each one produces its own row.
                                    foreach (XmlNode nDesEsp in nDetalle.ChildNodes) {
                                        if (nDesEsp.Name != "cce11:DescripcionesEspecificas") { continue; }
                                        // NewRow does not add the row to the table, so the row
                                        // count read on the next line is not changed by it.
                                        DataRow drComDesEsp = data.Tables["MercanciaDescripcionEspecifica"].NewRow();
                                        // Uses the description table's own count plus one. For
                                        // example, 2 existing descriptions give NUM_DOC 3.
                                        int ClaveComercioExteriorDesEsp = ((data.Tables["MercanciaDescripcionEspecifica"].Rows.Count) + 1);
                                        drComDesEsp["CVE_BLOQ"] = DBNull.Value;
                                        drComDesEsp["NUM_DOC"] = ClaveComercioExteriorDesEsp;
                                        drComDesEsp["FHA_ALTA"] = System.DateTime.Now;
                                        drComDesEsp["FHA_CAMBIO"] = System.DBNull.Value;
                                        drComDesEsp["USUARIO"] = gUsuario.Login;
                                        drComDesEsp["ULTIMOUSR"] = System.DBNull.Value;
                                        drComDesEsp["ACTUALIZADO"] = System.DBNull.Value;
                                        drComDesEsp["NUMDOCPADRE"] = 0;
                                        drComDesEsp["BLQPADRE"] = 0;
                                        drComDesEsp["CONT_ENC"] = 1;
                                        // Points at the Mercancia row by the key computed before
                                        // that row was added. For example, if the Mercancia table
                                        // held 4 rows, the key is 5 and the detail row later added
                                        // becomes the fifth row, so the link holds.
                                        drComDesEsp["OperacionId"] = ClaveComercioExteriorMercancia;
                                        foreach (XmlAttribute atributo in nDesEsp.Attributes) {
                                            switch (atributo.Name.ToLower()) {
                                                case "marca":
                                                    drComDesEsp["Marca"] = atributo.Value;
                                                    break;
                                                case "modelo":
                                                    drComDesEsp["Modelo"] = atributo.Value;
                                                    break;
                                                case "submodelo":
                                                    drComDesEsp["SubModelo"] = atributo.Value;
                                                    break;
                                                case "numeroserie":
                                                    drComDesEsp["NumeroSerie"] = atributo.Value;
                                                    break;
                                            }
                                        }
                                        // Description rows are appended before their parent
                                        // Mercancia row, so each child row already exists when its
                                        // detail row is added.
                                        drComDesEsp.Table.Rows.Add(drComDesEsp);
                                    }
                                    // The detail row is added last, after all its description
                                    // rows. Its NUM_DOC still equals the key those rows reference,
                                    // because no other Mercancia row is added in between.
                                    drComDetalle.Table.Rows.Add(drComDetalle);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception excepcion) {
                // Only the message is kept, so the caller sees a plain Exception without the
                // original exception type or stack trace.
                throw new Exception(excepcion.Message);
            }
        }
    }
}
