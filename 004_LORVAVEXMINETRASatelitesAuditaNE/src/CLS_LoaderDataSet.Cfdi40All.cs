/*
 * Copies parts of parsed CFDI invoices into in-memory tables of the shared data DataSet, one row
 * per XML element. Each row gets the same bookkeeping columns (CVE_ENC, NUM_DOC, FHA_ALTA, USUARIO
 * and so on), filled the same way on every table. Load_gMaestra_40All drives a 4.0 document
 * through a fixed sequence: first the master row, whose id many later loaders receive, then the
 * header row, whose number feeds the detail, payment and receipt loaders, then taxes, addenda,
 * complements and the optional catalog loaders. Ids are taken as the table's row count plus one,
 * and rows are found again by id minus one, so an id and its 1-based row position must stay equal.
 * Load_ComplementosPagos40 walks the payment complement XML by hand, linking totals and payments
 * to the operation, related documents to their payment, and tax lines to either one.
 * Load_CFDIRelacionados_33 does a similar job for the related-UUID list of a 3.3 document.
 */
using System;
using System.Linq;
using System.Data;
using LORVAVEX.EVRERA;
using System.Xml;
using System.Xml.Serialization;
using GuardataCore;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Entities;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Common;
using Ionic.Zip;
using CFDlibSerializer.Entities.Cfd33;
using CFDlibSerializer.Entities.Cfd40;
using System.Xml.Linq;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Adds one TipoRelacionCFDI row for the document's relation type and one
        /// UUIDRelacionadoCFDI row per related UUID, each tagged with the master row's UUID and id.
        /// IdMaestra must be the 1-based position of a gMaestra row that already exists.
        /// </summary>
        private void Load_CFDIRelacionados_33(CFDlibSerializer.Entities.Cfd33.Comprobante Comprobante, Int32 IdMaestra)
        {
            try
            {
                // The master UUID is read by position: id 3 reads row index 2. The ids must
                // therefore follow row order, and the row must already exist or the indexer
                // throws.
                String vUUID = data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString();
                // A relation block without TipoRelacion adds nothing, even if it lists UUIDs.
                if (Comprobante.CfdiRelacionados != null && Comprobante.CfdiRelacionados.TipoRelacion != null)
                {
                    // The new id is the row count plus one; for example, 4 existing rows give id
                    // 5. The same value goes into CVE_ENC and NUM_DOC.
                    Int32 IdTipo = data.Tables["TipoRelacionCFDI"].Rows.Count + 1;
                    DataRow dr = data.Tables["TipoRelacionCFDI"].NewRow();

                    dr["CVE_ENC"] = IdTipo;
                    dr["CVE_BLOQ"] = DBNull.Value;
                    dr["NUM_DOC"] = IdTipo;
                    dr["FHA_ALTA"] = DateTime.Now;
                    dr["FHA_CAMBIO"] = DBNull.Value;
                    // The audit user is taken from GLOBAL.gUsuario, so that object must be set
                    // before any load runs.
                    dr["USUARIO"] = GLOBAL.gUsuario.Login;
                    dr["ULTIMOUSR"] = DBNull.Value;
                    dr["ACTUALIZADO"] = DBNull.Value;
                    // NUMDOCPADRE and BLQPADRE are written as zero, not null, on every row this
                    // file builds.
                    dr["NUMDOCPADRE"] = 0;
                    dr["BLQPADRE"] = 0;
                    dr["CONT_ENC"] = 1;
                    dr["Tipo"] = Comprobante.CfdiRelacionados.TipoRelacion;
                    dr["UUIDMaestra"] = vUUID;
                    dr["IdOperacion"] = IdMaestra;

                    // The type row must be in the table before the UUID loop starts, because each
                    // UUID row reads the type back from it through IdTipo.
                    dr.Table.Rows.Add(dr);

                    foreach (CFDlibSerializer.Entities.Cfd33.ComprobanteCfdiRelacionadosCfdiRelacionado CfdiRel in Comprobante.CfdiRelacionados.CfdiRelacionado)
                    {
                        // Null entries in the related list are skipped instead of stopping the
                        // document.
                        if (CfdiRel == null)
                            continue;

                        char[] delimiterChars = { ',' };
                        // One UUID attribute may hold several UUIDs separated by commas. Spaces
                        // are removed and empty pieces dropped, so "A, B,,C" becomes three rows
                        // for A, B and C, and an all-blank value adds none.
                        string vUUIDs = CfdiRel.UUID.Replace(" ", string.Empty);
                        string[] opUUIDs = vUUIDs.Split(delimiterChars, StringSplitOptions.RemoveEmptyEntries);

                        foreach (String opUUID in opUUIDs)
                        {
                            // Each related UUID gets its own id, again the row count plus one.
                            Int32 op_id = data.Tables["UUIDRelacionadoCFDI"].Rows.Count + 1;
                            DataRow dr_cfd = data.Tables["UUIDRelacionadoCFDI"].NewRow();

                            dr_cfd["CVE_ENC"] = op_id;
                            dr_cfd["CVE_BLOQ"] = DBNull.Value;
                            dr_cfd["NUM_DOC"] = op_id;
                            dr_cfd["FHA_ALTA"] = DateTime.Now;
                            dr_cfd["FHA_CAMBIO"] = DBNull.Value;
                            dr_cfd["USUARIO"] = GLOBAL.gUsuario.Login;
                            dr_cfd["ULTIMOUSR"] = DBNull.Value;
                            dr_cfd["ACTUALIZADO"] = DBNull.Value;
                            dr_cfd["NUMDOCPADRE"] = 0;
                            dr_cfd["BLQPADRE"] = 0;
                            dr_cfd["CONT_ENC"] = 1;
                            dr_cfd["IdTipo"] = IdTipo;
                            // The relation type is copied from the row just added rather than from
                            // the object; this gives the same text as long as IdTipo still points
                            // at that row.
                            dr_cfd["TipoRelacion"] = data.Tables["TipoRelacionCFDI"].Rows[IdTipo - 1]["Tipo"].ToString();
                            dr_cfd["UUIDMaestra"] = vUUID;
                            dr_cfd["IdOperacion"] = IdMaestra;
                            // Only the single UUID piece is stored, so one attribute can produce
                            // several rows that share IdTipo.
                            dr_cfd["UUIDRelacionado"] = opUUID;

                            dr_cfd.Table.Rows.Add(dr_cfd);
                        }
                    }

                }

            }
            catch (Exception Ex)
            {
                // Callers get a plain Exception carrying only the message, so the original
                // exception type and stack trace do not reach them.
                throw new Exception(Ex.Message);
            }

        }

        /// <summary>
        /// Loads one parsed CFDI 4.0 document by calling the loaders in a fixed order, passing each
        /// one the ids the earlier loaders returned. If any loader throws, the ids and the step
        /// reached are handed to RemoveRowTablesBulk, and the error is rethrown with this method's
        /// name in front.
        /// </summary>
        private void Load_gMaestra_40All(
           DataSet dataSetXml,
           CFDlibSerializer.Entities.Cfd40.Comprobante cfdi40,
           string xmlcadena,
           string xmlPath)
        {
            // The ids and the step counter are declared outside the try so the catch can still
            // read them; an id that is still zero means its loader never returned.
            int gMaestraId = 0;
            int cpe_NumDoc = 0;
            // viasco records the last step reached, from 0 to 12, and is set just before each
            // call. If LoadImpuestos40 throws, viasco is 4 and both ids are already set; if
            // Load_gMaestra_40 throws, viasco is 0 and both ids are 0.
            int viasco = 0;
            try
            {
                gMaestraId = 0;
                cpe_NumDoc = 0;
                viasco = 0;

                // The master row comes first; its id ties the following rows to this document.
                gMaestraId = Load_gMaestra_40(cfdi40, dataSetXml, xmlcadena);

                viasco = 1;
                Load_CFDIRelacionados_40(cfdi40, gMaestraId);
                viasco = 2;
                // The header loader returns the document number that the detail, payment and
                // receipt loaders need, so it must run before them.
                cpe_NumDoc = Load_gComprobanteEnc_40(cfdi40, dataSetXml, gMaestraId);
                viasco = 3;
                Load_gComprobanteDet_40(cfdi40, cpe_NumDoc);

                viasco = 4;
                LoadImpuestos40(cfdi40, gMaestraId);

                viasco = 5;
                // This loader and the next one get the file path instead of the parsed object.
                Load_Addenda_32_33_40(xmlPath, gMaestraId);

                viasco = 6;
                Load_ValesDeDespensa_32_33_40(xmlPath, gMaestraId);

                viasco = 7;
                CargarComplementosComercioExterior40(cfdi40, gMaestraId);

                viasco = 8;
                // This loader gets the raw XML text instead of the parsed object.
                Load_EstadoDeCuentaCombustible_33_40(xmlcadena, gMaestraId);

                viasco = 9;
                // Payments need both ids: the master id for totals and payments, and the header
                // number for the extra documents created for later payments.
                Load_ComplementosPagos40(cfdi40, gMaestraId, cpe_NumDoc);

                viasco = 10;
                // The 3.2 and 3.3 slots get nulls, so only the 4.0 object is supplied; the casts
                // give each null its parameter type.
                Load_gRecibos_32_33_40(xmlPath, (CFDlibSerializer.Entities.Cfd32.Comprobante)null, (CFDlibSerializer.Entities.Cfd33.Comprobante)null, cfdi40, gMaestraId, cpe_NumDoc, dataSetXml);

                viasco = 11;
                Load_ACuentaTerceros_40(cfdi40, gMaestraId);

                viasco = 12;
                // Origen is read from the last gMaestra row. This assumes it is the row this call
                // added, so no loader in between may append another master row.
                string fOrigen = data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["Origen"].ToString();

                // Each catalog loader runs only when its LoaderSettings flag is on, and all of
                // them get the same origin value.
                if (LoaderSettings.Clients)
                    Load_eClient_40(cfdi40, fOrigen);

                if (LoaderSettings.Suppliers)
                    Load_eSupplier_40(cfdi40, fOrigen);

                if (LoaderSettings.Employees)
                    Load_eEmployee_40(dataSetXml, cfdi40, fOrigen);

                if (LoaderSettings.Products)
                    Load_eProduct_40(cfdi40, fOrigen);

                if (LoaderSettings.ProductSuppliers)
                    Load_eProductSupplier_40(cfdi40, fOrigen);

                if (LoaderSettings.ProductEmployees)
                    Load_eEmployeeConcept_40(dataSetXml, cfdi40, fOrigen);
            }
            catch (Exception e)
            {
                // The catch can run at any step, so the ids passed here may still be zero, as
                // noted where they are declared.
                RemoveRowTablesBulk(gMaestraId, cpe_NumDoc, viasco, false);
                // Messages stack up as errors pass outward; a tax failure reads
                // "Load_gMaestra_40All: LoadImpuestos40: " followed by the original text.
                throw new Exception("Load_gMaestra_40All: " + e.Message);
            }
        }

        /// <summary>
        /// Loads transferred taxes and then withheld taxes for the master id. If the transfers
        /// throw, the retentions are never attempted, and the error is rethrown with
        /// "LoadImpuestos40: " before its message.
        /// </summary>
        private void LoadImpuestos40(
            CFDlibSerializer.Entities.Cfd40.Comprobante cfdi40,
            Int32 IdMaestra)
        {
            try
            {
                Load_ImpuestosTraslados_40(cfdi40, IdMaestra);
                Load_ImpuestosRetenciones_40(cfdi40, IdMaestra);
            }
            catch (Exception e)
            {
                throw new Exception("LoadImpuestos40: " + e.Message);
            }
        }
        /// <summary>
        /// Reads payment complements from the 4.0 document's Complemento entries by walking each
        /// raw XmlElement. Complemento itself is used without a check, so it must be set. For each
        /// matching element, the method adds Totales and Pago rows linked to the operation,
        /// DoctoRelacionado rows linked to their Pago, and tax rows linked to a DoctoRelacionado
        /// (marker DR) or to a Pago (marker P).
        /// </summary>
        private void Load_ComplementosPagos40(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40, Int32 IdgMaestra, Int32 IdComprobante)
        {
            try
            {
                // A null or empty Any array means there are no complements, and nothing is added.
                if (Comprobante40.Complemento.Any != null)
                {
                    if (Comprobante40.Complemento.Any.Length != 0)
                    {
                        string Prefix = "";
                        string complementos_pago = "pago20";
                        foreach (XmlElement XEl in Comprobante40.Complemento.Any)
                        {
                            // The element's own namespace prefix is reused to build the qualified
                            // names of its children; for example, prefix "pago20" makes the
                            // searches look for "pago20:Pago".
                            Prefix = XEl.Prefix;
                            // This is a substring test against "pago20", so the prefixes "pago20"
                            // and "pago" pass, and so does an empty prefix, because every string
                            // contains the empty string.
                            if (complementos_pago.Contains(Prefix))
                            {
                                // A non-empty prefix gets a colon added; an empty one leaves names
                                // bare. Either way they match XmlNode.Name, which is the qualified
                                // name.
                                if (Prefix != "")
                                {
                                    Prefix = Prefix + ":";
                                }
                                else
                                {
                                    Prefix = "";
                                }
                                // GetElementsByTagName matches the qualified name among all
                                // descendants of the element, not only its direct children.
                                XmlNodeList ltXmlNodeList_Totales = XEl.GetElementsByTagName(Prefix + "Totales");
                                if (ltXmlNodeList_Totales.Count == 0)
                                    ltXmlNodeList_Totales = XEl.GetElementsByTagName(Prefix + "Totales");

                                // Vaciar operacion y numdoc de referencia
                                int OperacionId = IdgMaestra;
                                // These local copies are passed by ref to InsertGenericDOC, which
                                // may change them, so the parameters keep their original values.
                                int Cpe_NumDoc = IdComprobante;
                                // Counts the Pago nodes already handled; 0 marks the first
                                // payment.
                                Int16 rel_ParcialID = 0;
                                foreach (XmlNode XNodPagTotales in ltXmlNodeList_Totales)
                                {
                                    // n_a is the row count before the add, so the new row's id is
                                    // n_a + 1.
                                    Int32 n_a = data.Tables["ComplementosPagosTotales"].Rows.Count;

                                    DataRow drPagosTotales = data.Tables["ComplementosPagosTotales"].NewRow();

                                    drPagosTotales["CVE_ENC"] = n_a + 1;
                                    drPagosTotales["CVE_BLOQ"] = DBNull.Value;
                                    drPagosTotales["NUM_DOC"] = n_a + 1;
                                    drPagosTotales["FHA_ALTA"] = DateTime.Now;
                                    drPagosTotales["FHA_CAMBIO"] = DBNull.Value;
                                    drPagosTotales["USUARIO"] = GLOBAL.gUsuario.Login;
                                    drPagosTotales["ULTIMOUSR"] = DBNull.Value;
                                    drPagosTotales["ACTUALIZADO"] = DBNull.Value;
                                    drPagosTotales["NUMDOCPADRE"] = 0;
                                    drPagosTotales["BLQPADRE"] = 0;
                                    drPagosTotales["CONT_ENC"] = 1;
                                    // Totals link to the operation id, not to a Pago.
                                    drPagosTotales["OperacionId"] = OperacionId;

                                    // Attribute names are lowercased before matching, so
                                    // differences in case are ignored. Unknown attributes are
                                    // skipped, and a missing attribute leaves its column unset.
                                    foreach (XmlAttribute XAtrPagTotales in XNodPagTotales.Attributes)
                                    {
                                        switch (XAtrPagTotales.Name.ToLower())
                                        {
                                            case "totalretencionesiva":
                                                drPagosTotales["TotalRetencionesIVA"] = XAtrPagTotales.Value;
                                                break;
                                            case "totalretencionesisr":
                                                drPagosTotales["TotalRetencionesISR"] = XAtrPagTotales.Value;
                                                break;
                                            case "totalretencionesieps":
                                                drPagosTotales["TotalRetencionesIEPS"] = XAtrPagTotales.Value;
                                                break;
                                            case "totaltrasladosbaseiva16":
                                                drPagosTotales["TotalTrasladosBaseIVA16"] = XAtrPagTotales.Value;
                                                break;
                                            case "totaltrasladosimpuestoiva16":
                                                drPagosTotales["TotalTrasladosImpuestoIVA16"] = XAtrPagTotales.Value;
                                                break;
                                            case "totaltrasladosbaseiva8":
                                                drPagosTotales["TotalTrasladosBaseIVA8"] = XAtrPagTotales.Value;
                                                break;
                                            case "totaltrasladosimpuestoiva8":
                                                drPagosTotales["TotalTrasladosImpuestoIVA8"] = XAtrPagTotales.Value;
                                                break;
                                            case "totaltrasladosbaseiva0":
                                                drPagosTotales["TotalTrasladosBaseIVA0"] = XAtrPagTotales.Value;
                                                break;
                                            case "totaltrasladosimpuestoiva0":
                                                drPagosTotales["TotalTrasladosImpuestoIVA0"] = XAtrPagTotales.Value;
                                                break;
                                            case "totaltrasladosbaseivaexento":
                                                drPagosTotales["TotalTrasladosBaseIVAExento"] = XAtrPagTotales.Value;
                                                break;
                                            case "montototalpagos":
                                                drPagosTotales["MontoTotalPagos"] = XAtrPagTotales.Value;
                                                break;
                                        }
                                    }

                                    drPagosTotales.Table.Rows.Add(drPagosTotales);
                                }

                                XmlNodeList ltXmlNodeList_Pagos = XEl.GetElementsByTagName(Prefix + "Pago");
                                if (ltXmlNodeList_Pagos.Count == 0)
                                    ltXmlNodeList_Pagos = XEl.GetElementsByTagName(Prefix + "Pago");

                                // The master UUID, read by position IdgMaestra - 1, is the base of
                                // the keys for extra payment documents.
                                var UUID = data.Tables["gMaestra"].Rows[IdgMaestra - 1]["UUID"].ToString();
                                foreach (XmlNode XNodPago in ltXmlNodeList_Pagos)
                                {
                                    // p is this Pago's id; its related documents and its P-level
                                    // tax rows store p in OperacionId.
                                    Int32 p = data.Tables["ComplementosPagosPago"].Rows.Count + 1;
                                    DataRow drPagos = data.Tables["ComplementosPagosPago"].NewRow();

                                    drPagos["CVE_ENC"] = p;
                                    drPagos["CVE_BLOQ"] = DBNull.Value;
                                    drPagos["NUM_DOC"] = p;
                                    drPagos["FHA_ALTA"] = DateTime.Now;
                                    drPagos["FHA_CAMBIO"] = DBNull.Value;
                                    drPagos["USUARIO"] = GLOBAL.gUsuario.Login;
                                    drPagos["ULTIMOUSR"] = DBNull.Value;
                                    drPagos["ACTUALIZADO"] = DBNull.Value;
                                    drPagos["NUMDOCPADRE"] = 0;
                                    drPagos["BLQPADRE"] = 0;
                                    drPagos["CONT_ENC"] = 1;
                                    // Version is always written as 2.0, not read from the XML.
                                    drPagos["Version"] = "2.0";

                                    // Payment attributes are matched the same case-insensitive way
                                    // as the totals.
                                    foreach (XmlAttribute XAtrPagPago in XNodPago.Attributes)
                                    {
                                        switch (XAtrPagPago.Name.ToLower())
                                        {
                                            case "fechapago":
                                                drPagos["FechaPago"] = XAtrPagPago.Value;
                                                break;
                                            case "formadepagop":
                                                drPagos["FormaDePagoP"] = XAtrPagPago.Value;
                                                break;
                                            case "monedap":
                                                drPagos["MonedaP"] = XAtrPagPago.Value;
                                                break;
                                            case "tipocambiop":
                                                drPagos["TipoCambioP"] = XAtrPagPago.Value;
                                                break;
                                            case "monto":
                                                drPagos["Monto"] = XAtrPagPago.Value;
                                                break;
                                            case "numoperacion":
                                                drPagos["NumOperacion"] = XAtrPagPago.Value;
                                                break;
                                            case "rfcemisorctaord":
                                                drPagos["RfcEmisorCtaOrd"] = XAtrPagPago.Value;
                                                break;
                                            case "nombancoordext":
                                                drPagos["NomBancoOrdExt"] = XAtrPagPago.Value;
                                                break;
                                            case "ctaordenante":
                                                drPagos["CtaOrdenante"] = XAtrPagPago.Value;
                                                break;
                                            case "rfcemisorctaben":
                                                drPagos["RfcEmisorCtaBen"] = XAtrPagPago.Value;
                                                break;
                                            case "ctabeneficiario":
                                                drPagos["CtaBeneficiario"] = XAtrPagPago.Value;
                                                break;
                                            case "tipocadpago":
                                                drPagos["TipoCadPago"] = XAtrPagPago.Value;
                                                break;
                                            case "certpago":
                                                drPagos["CertPago"] = XAtrPagPago.Value;
                                                break;
                                            case "cadpago":
                                                drPagos["CadPago"] = XAtrPagPago.Value;
                                                break;
                                            case "sellopago":
                                                drPagos["SelloPago"] = XAtrPagPago.Value;
                                                break;
                                        }
                                    }

                                    // The first Pago's date and amount go onto the last gMaestra
                                    // row, taken to be this document's. Each later Pago gets its
                                    // own document instead: with UUID U, the second Pago uses key
                                    // "U-1" and the third "U-2".
                                    if (rel_ParcialID == 0)
                                    {
                                        data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["FechaPago"] = drPagos["FechaPago"];
                                        data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["MontoPago"] = drPagos["Monto"];
                                    }
                                    else
                                    {
                                        // A later Pago must carry FechaPago and Monto that can be
                                        // parsed. A missing attribute leaves DBNull, which
                                        // Convert.ToDateTime and Convert.ToDecimal reject, and the
                                        // whole load then fails.
                                        DateTime ciercre = Convert.ToDateTime(drPagos["FechaPago"]);
                                        decimal cmpcmmt = Convert.ToDecimal(drPagos["Monto"]);
                                        String cmpdctrrcnd = string.Format("{0}-{1}", UUID, rel_ParcialID);

                                        // The key, date, amount and version are passed to
                                        // InsertGenericDOC together with the fixed values shown,
                                        // and OperacionId and Cpe_NumDoc come back through ref.
                                        InsertGenericDOC(ref OperacionId, ref Cpe_NumDoc, UUID, cmpdctrrcnd, false, 0,
                                            0, 0, "", "", true, ciercre,
                                            cmpcmmt, "2.0", "", "");
                                    }

                                    // This is set after the branch so it holds whatever
                                    // InsertGenericDOC left. The first Pago stores IdgMaestra;
                                    // later Pagos store the latest value, because the variable is
                                    // never reset.
                                    drPagos["OperacionId"] = OperacionId;
                                    // p was taken before this add, so it equals the new row's id.
                                    drPagos.Table.Rows.Add(drPagos);


                                    // Only direct children of the Pago are scanned; a
                                    // DoctoRelacionado or an ImpuestosP is handled, and other
                                    // names are ignored.
                                    foreach (XmlNode XNodPagDoctoRel in XNodPago.ChildNodes)
                                    {
                                        if (XNodPagDoctoRel.Name == Prefix + "DoctoRelacionado")
                                        {
                                            // x is this DoctoRelacionado's id, which its DR-level
                                            // tax rows point to.
                                            Int32 x = data.Tables["ComplementosPagosDoctoRelacionado"].Rows.Count + 1;
                                            DataRow drPagosDocto = data.Tables["ComplementosPagosDoctoRelacionado"].NewRow();

                                            drPagosDocto["CVE_ENC"] = x;
                                            drPagosDocto["CVE_BLOQ"] = DBNull.Value;
                                            drPagosDocto["NUM_DOC"] = x;
                                            drPagosDocto["FHA_ALTA"] = DateTime.Now;
                                            drPagosDocto["FHA_CAMBIO"] = DBNull.Value;
                                            drPagosDocto["USUARIO"] = GLOBAL.gUsuario.Login;
                                            drPagosDocto["ULTIMOUSR"] = DBNull.Value;
                                            drPagosDocto["ACTUALIZADO"] = DBNull.Value;
                                            drPagosDocto["NUMDOCPADRE"] = 0;
                                            drPagosDocto["BLQPADRE"] = 0;
                                            drPagosDocto["CONT_ENC"] = 1;
                                            // A related document points at its Pago id p, not at
                                            // the operation id.
                                            drPagosDocto["OperacionId"] = p;

                                            foreach (XmlAttribute XAtrPagDoctoRel in XNodPagDoctoRel.Attributes)
                                            {
                                                switch (XAtrPagDoctoRel.Name.ToLower())
                                                {
                                                    case "iddocumento":
                                                        // IdDocumento is trimmed; the other values are
                                                        // stored as written.
                                                        drPagosDocto["IdDocumento"] = Convert.ToString(XAtrPagDoctoRel.Value).Trim();
                                                        break;
                                                    case "serie":
                                                        drPagosDocto["Serie"] = XAtrPagDoctoRel.Value;
                                                        break;
                                                    case "folio":
                                                        drPagosDocto["Folio"] = XAtrPagDoctoRel.Value;
                                                        break;
                                                    case "monedadr":
                                                        drPagosDocto["MonedaDR"] = XAtrPagDoctoRel.Value;
                                                        break;
                                                    case "equivalenciadr":
                                                        // EquivalenciaDR is the only attribute that fills
                                                        // the TipoCambioDR column.
                                                        drPagosDocto["TipoCambioDR"] = XAtrPagDoctoRel.Value;
                                                        break;
                                                    case "numparcialidad":
                                                        drPagosDocto["NumParcialidad"] = XAtrPagDoctoRel.Value;
                                                        break;
                                                    case "impsaldoant":
                                                        drPagosDocto["ImpSaldoAnt"] = XAtrPagDoctoRel.Value;
                                                        break;
                                                    case "imppagado":
                                                        drPagosDocto["ImpPagado"] = XAtrPagDoctoRel.Value;
                                                        break;
                                                    case "impsaldoinsoluto":
                                                        drPagosDocto["ImpSaldoInsoluto"] = XAtrPagDoctoRel.Value;
                                                        break;
                                                    case "objetoimpdr":
                                                        drPagosDocto["ObjetoImpDR"] = XAtrPagDoctoRel.Value;
                                                        break;
                                                }
                                            }

                                            // The row is added before its taxes are read, so x
                                            // matches the new row's id.
                                            drPagosDocto.Table.Rows.Add(drPagosDocto);

                                            foreach (XmlNode ImpuestosDR in XNodPagDoctoRel.ChildNodes)
                                            {
                                                if (ImpuestosDR.Name == Prefix + "ImpuestosDR")
                                                {
                                                    if (ImpuestosDR.HasChildNodes)
                                                    {
                                                        foreach (XmlNode XNodPagImp in ImpuestosDR.ChildNodes)
                                                        {

                                                            // Every child of RetencionesDR becomes one retention
                                                            // row, without any check of its name.
                                                            if (XNodPagImp.Name == Prefix + "RetencionesDR")
                                                            {
                                                                if (XNodPagImp.HasChildNodes)
                                                                {
                                                                    foreach (XmlNode XNodPagDoctoRet in XNodPagImp.ChildNodes)
                                                                    {


                                                                        // Retention rows from the DR and P levels share this
                                                                        // table; the Retencion marker tells what OperacionId
                                                                        // points to.
                                                                        Int32 n = data.Tables["ComplementosPagosRetencion"].Rows.Count;
                                                                        DataRow drPagosRetenciones = data.Tables["ComplementosPagosRetencion"].NewRow();

                                                                        drPagosRetenciones["CVE_ENC"] = n + 1;
                                                                        drPagosRetenciones["CVE_BLOQ"] = DBNull.Value;
                                                                        drPagosRetenciones["NUM_DOC"] = n + 1;
                                                                        drPagosRetenciones["FHA_ALTA"] = DateTime.Now;
                                                                        drPagosRetenciones["FHA_CAMBIO"] = DBNull.Value;
                                                                        drPagosRetenciones["USUARIO"] = GLOBAL.gUsuario.Login;
                                                                        drPagosRetenciones["ULTIMOUSR"] = DBNull.Value;
                                                                        drPagosRetenciones["ACTUALIZADO"] = DBNull.Value;
                                                                        drPagosRetenciones["NUMDOCPADRE"] = 0;
                                                                        drPagosRetenciones["BLQPADRE"] = 0;
                                                                        drPagosRetenciones["CONT_ENC"] = 1;
                                                                        // A DR-level row points at the DoctoRelacionado id
                                                                        // x.
                                                                        drPagosRetenciones["OperacionId"] = x;
                                                                        drPagosRetenciones["Retencion"] = "DR";

                                                                        foreach (XmlAttribute XAtrPagDoctoRet in XNodPagDoctoRet.Attributes)
                                                                        {
                                                                            // DR-level rows keep the tax code as written in
                                                                            // ImpuestoDR, unlike P-level rows, which turn codes
                                                                            // into names.
                                                                            switch (XAtrPagDoctoRet.Name.ToLower())
                                                                            {
                                                                                case "basedr":
                                                                                    drPagosRetenciones["Base"] = XAtrPagDoctoRet.Value;
                                                                                    break;
                                                                                case "impuestodr":
                                                                                    drPagosRetenciones["Impuesto"] = XAtrPagDoctoRet.Value;
                                                                                    break;
                                                                                case "tipofactordr":
                                                                                    drPagosRetenciones["TipoFactor"] = XAtrPagDoctoRet.Value;
                                                                                    break;
                                                                                case "tasaocuotadr":
                                                                                    drPagosRetenciones["TasaOCuota"] = XAtrPagDoctoRet.Value;
                                                                                    break;
                                                                                case "importedr":
                                                                                    drPagosRetenciones["Importe"] = XAtrPagDoctoRet.Value;
                                                                                    break;
                                                                            }
                                                                        }

                                                                        drPagosRetenciones.Table.Rows.Add(drPagosRetenciones);
                                                                    }
                                                                }
                                                            }
                                                            // This is tested separately from the retention
                                                            // check, so one ImpuestosDR can hold both groups.
                                                            if (XNodPagImp.Name == Prefix + "TrasladosDR")
                                                            {
                                                                if (XNodPagImp.HasChildNodes)
                                                                {
                                                                    // As with retentions, every child of TrasladosDR
                                                                    // becomes a row, without any check of its name.
                                                                    foreach (XmlNode XNodPagDoctoTra in XNodPagImp.ChildNodes)
                                                                    {

                                                                        Int32 n = data.Tables["ComplementosPagosTraslado"].Rows.Count;
                                                                        DataRow drPagosTraslados = data.Tables["ComplementosPagosTraslado"].NewRow();

                                                                        drPagosTraslados["CVE_ENC"] = n + 1;
                                                                        drPagosTraslados["CVE_BLOQ"] = DBNull.Value;
                                                                        drPagosTraslados["NUM_DOC"] = n + 1;
                                                                        drPagosTraslados["FHA_ALTA"] = DateTime.Now;
                                                                        drPagosTraslados["FHA_CAMBIO"] = DBNull.Value;
                                                                        drPagosTraslados["USUARIO"] = GLOBAL.gUsuario.Login;
                                                                        drPagosTraslados["ULTIMOUSR"] = DBNull.Value;
                                                                        drPagosTraslados["ACTUALIZADO"] = DBNull.Value;
                                                                        drPagosTraslados["NUMDOCPADRE"] = 0;
                                                                        drPagosTraslados["BLQPADRE"] = 0;
                                                                        drPagosTraslados["CONT_ENC"] = 1;
                                                                        drPagosTraslados["OperacionId"] = x;
                                                                        // The DR marker separates these rows from the
                                                                        // P-level transfers in the same table.
                                                                        drPagosTraslados["Traslado"] = "DR";

                                                                        foreach (XmlAttribute XAtrPagDoctoTra in XNodPagDoctoTra.Attributes)
                                                                        {
                                                                            switch (XAtrPagDoctoTra.Name.ToLower())
                                                                            {
                                                                                case "basedr":
                                                                                    drPagosTraslados["Base"] = XAtrPagDoctoTra.Value;
                                                                                    break;
                                                                                case "impuestodr":
                                                                                    drPagosTraslados["Impuesto"] = XAtrPagDoctoTra.Value;
                                                                                    break;
                                                                                case "tipofactordr":
                                                                                    drPagosTraslados["TipoFactor"] = XAtrPagDoctoTra.Value;
                                                                                    break;
                                                                                case "tasaocuotadr":
                                                                                    drPagosTraslados["TasaOCuota"] = XAtrPagDoctoTra.Value;
                                                                                    break;
                                                                                case "importedr":
                                                                                    drPagosTraslados["Importe"] = XAtrPagDoctoTra.Value;
                                                                                    break;
                                                                            }
                                                                        }

                                                                        drPagosTraslados.Table.Rows.Add(drPagosTraslados);
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                        // Payment-level taxes sit beside the DoctoRelacionado
                                        // nodes, directly under the Pago.
                                        if (XNodPagDoctoRel.Name == Prefix + "ImpuestosP")
                                        {
                                            if (XNodPagDoctoRel.HasChildNodes)
                                            {
                                                foreach (XmlNode ImpuestosP in XNodPagDoctoRel.ChildNodes)
                                                {

                                                    if (ImpuestosP.Name == Prefix + "RetencionesP")
                                                    {
                                                        if (ImpuestosP.HasChildNodes)
                                                        {
                                                            // Every child of RetencionesP becomes a row, and
                                                            // only ImpuestoP and ImporteP are read from it.
                                                            foreach (XmlNode ImpuestoPnr in ImpuestosP.ChildNodes)
                                                            {

                                                                Int32 n = data.Tables["ComplementosPagosRetencion"].Rows.Count;
                                                                DataRow drPagosRetenciones = data.Tables["ComplementosPagosRetencion"].NewRow();

                                                                drPagosRetenciones["CVE_ENC"] = n + 1;
                                                                drPagosRetenciones["CVE_BLOQ"] = DBNull.Value;
                                                                drPagosRetenciones["NUM_DOC"] = n + 1;
                                                                drPagosRetenciones["FHA_ALTA"] = DateTime.Now;
                                                                drPagosRetenciones["FHA_CAMBIO"] = DBNull.Value;
                                                                drPagosRetenciones["USUARIO"] = GLOBAL.gUsuario.Login;
                                                                drPagosRetenciones["ULTIMOUSR"] = DBNull.Value;
                                                                drPagosRetenciones["ACTUALIZADO"] = DBNull.Value;
                                                                drPagosRetenciones["NUMDOCPADRE"] = 0;
                                                                drPagosRetenciones["BLQPADRE"] = 0;
                                                                drPagosRetenciones["CONT_ENC"] = 1;
                                                                // A P-level row points at the Pago id p, and the P
                                                                // marker separates it from DR rows.
                                                                drPagosRetenciones["OperacionId"] = p;
                                                                drPagosRetenciones["Retencion"] = "P";

                                                                foreach (XmlAttribute XAtrPagImpRet in ImpuestoPnr.Attributes)
                                                                {
                                                                    switch (XAtrPagImpRet.Name.ToLower())
                                                                    {
                                                                        case "impuestop":
                                                                            // Codes 001, 002 and 003 become ISR, IVA and IEPS;
                                                                            // any other code leaves Impuesto unset.
                                                                            switch (XAtrPagImpRet.Value.ToString())
                                                                            {
                                                                                case "001":
                                                                                    drPagosRetenciones["Impuesto"] = "ISR";
                                                                                    break;
                                                                                case "002":
                                                                                    drPagosRetenciones["Impuesto"] = "IVA";
                                                                                    break;
                                                                                case "003":
                                                                                    drPagosRetenciones["Impuesto"] = "IEPS";
                                                                                    break;
                                                                                default:
                                                                                    break;

                                                                            }
                                                                            break;
                                                                        case "importep":
                                                                            drPagosRetenciones["Importe"] = XAtrPagImpRet.Value;
                                                                            break;

                                                                    }
                                                                }
                                                                drPagosRetenciones.Table.Rows.Add(drPagosRetenciones);
                                                            }
                                                        }
                                                    }
                                                    if (ImpuestosP.Name == Prefix + "TrasladosP")
                                                    {
                                                        if (ImpuestosP.HasChildNodes)
                                                        {
                                                            foreach (XmlNode XNodTrasladoP in ImpuestosP.ChildNodes)
                                                            {
                                                                // Unlike the other tax groups, only children named
                                                                // TrasladoP are taken here.
                                                                if (XNodTrasladoP.Name == Prefix + "TrasladoP")
                                                                {
                                                                    Int32 n = data.Tables["ComplementosPagosTraslado"].Rows.Count;
                                                                    DataRow drPagosTraslados = data.Tables["ComplementosPagosTraslado"].NewRow();

                                                                    drPagosTraslados["CVE_ENC"] = n + 1;
                                                                    drPagosTraslados["CVE_BLOQ"] = DBNull.Value;
                                                                    drPagosTraslados["NUM_DOC"] = n + 1;
                                                                    drPagosTraslados["FHA_ALTA"] = DateTime.Now;
                                                                    drPagosTraslados["FHA_CAMBIO"] = DBNull.Value;
                                                                    drPagosTraslados["USUARIO"] = GLOBAL.gUsuario.Login;
                                                                    drPagosTraslados["ULTIMOUSR"] = DBNull.Value;
                                                                    drPagosTraslados["ACTUALIZADO"] = DBNull.Value;
                                                                    drPagosTraslados["NUMDOCPADRE"] = 0;
                                                                    drPagosTraslados["BLQPADRE"] = 0;
                                                                    drPagosTraslados["CONT_ENC"] = 1;
                                                                    drPagosTraslados["OperacionId"] = p;
                                                                    drPagosTraslados["Traslado"] = "P";

                                                                    foreach (XmlAttribute XAtrPagImpTrasladoP in XNodTrasladoP.Attributes)
                                                                    {
                                                                        switch (XAtrPagImpTrasladoP.Name.ToLower())
                                                                        {
                                                                            case "impuestop":
                                                                                // This is the same code-to-name mapping used for
                                                                                // P-level retentions.
                                                                                switch (XAtrPagImpTrasladoP.Value.ToString())
                                                                                {
                                                                                    case "001":
                                                                                        drPagosTraslados["Impuesto"] = "ISR";
                                                                                        break;
                                                                                    case "002":
                                                                                        drPagosTraslados["Impuesto"] = "IVA";
                                                                                        break;
                                                                                    case "003":
                                                                                        drPagosTraslados["Impuesto"] = "IEPS";
                                                                                        break;
                                                                                    default:
                                                                                        break;
                                                                                }
                                                                                break;
                                                                            case "importep":
                                                                                drPagosTraslados["Importe"] = XAtrPagImpTrasladoP.Value;
                                                                                break;
                                                                            case "tipofactorp":
                                                                                drPagosTraslados["TipoFactor"] = XAtrPagImpTrasladoP.Value;
                                                                                break;
                                                                            case "tasaocuotap":
                                                                                drPagosTraslados["TasaOCuota"] = XAtrPagImpTrasladoP.Value;
                                                                                break;
                                                                            case "basep":
                                                                                drPagosTraslados["Base"] = XAtrPagImpTrasladoP.Value;
                                                                                break;
                                                                        }
                                                                    }
                                                                    drPagosTraslados.Table.Rows.Add(drPagosTraslados);
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }

                                    // Incremented once per Pago, after its children are read, so
                                    // the next Pago counts as a later one.
                                    rel_ParcialID++;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Rethrown as a plain Exception carrying only the message; the caller adds its own
                // prefix.
                throw new Exception(ex.Message);
            }
        }
    }
}
