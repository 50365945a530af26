/*
 * Copies a parsed CFDI invoice into the in-memory DataSet `data`, one DataRow per XML element,
 * with every row tied to the master gMaestra row through IdMaestra. Load_gMaestra_40All drives a
 * version 4.0 import. It creates the master row, then calls the loaders for related CFDIs, header,
 * details, taxes, addenda, complements, payments, receipts, third parties and local taxes in a
 * fixed order, and then fills catalog tables as LoaderSettings allows. Each row added here takes
 * the table's current row count plus one as its key and gets the same audit columns. If a step
 * throws, the rows already added are removed through RemoveRowTablesBulk before the error is
 * rethrown.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Xml;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using static LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion {
    public partial class CLS_LoaderDataSet {
        /// <summary>
        /// Adds one TipoRelacionCFDI row for the relation type of a version 3.3 invoice, then one
        /// UUIDRelacionadoCFDI row for every related UUID, and links both to the master row.
        /// Nothing is added when CfdiRelacionados or its TipoRelacion is null.
        /// </summary>
        private void Load_CFDIRelacionados_33(Comprobante Comprobante, int IdMaestra) {
            try {
                // IdMaestra is used as a 1-based row position, so IdMaestra 3 reads Rows[2]. An
                // out-of-range value throws here and is rewrapped by the catch below.
                string uuidMaestra = data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString();
                if (Comprobante.CfdiRelacionados != null) {
                    if (Comprobante.CfdiRelacionados.TipoRelacion != null) {
                        // The key is the row count plus one: with 4 rows the new row gets CVE_ENC
                        // and NUM_DOC 5. This relies on rows being numbered from 1 with no gaps.
                        // Audit columns take the current time and the logged-in user, and the rest
                        // get null, 0 or 1.
                        var cve_enc = data.Tables["TipoRelacionCFDI"].Rows.Count + 1;
                        var drCFDIRelacionados = data.Tables["TipoRelacionCFDI"].NewRow();
                        drCFDIRelacionados["CVE_ENC"] = cve_enc;
                        drCFDIRelacionados["CVE_BLOQ"] = DBNull.Value;
                        drCFDIRelacionados["NUM_DOC"] = cve_enc;
                        drCFDIRelacionados["FHA_ALTA"] = DateTime.Now;
                        drCFDIRelacionados["FHA_CAMBIO"] = DBNull.Value;
                        drCFDIRelacionados["USUARIO"] = gUsuario.Login;
                        drCFDIRelacionados["ULTIMOUSR"] = DBNull.Value;
                        drCFDIRelacionados["ACTUALIZADO"] = DBNull.Value;
                        drCFDIRelacionados["NUMDOCPADRE"] = 0;
                        drCFDIRelacionados["BLQPADRE"] = 0;
                        drCFDIRelacionados["CONT_ENC"] = 1;
                        drCFDIRelacionados["Tipo"] = Comprobante.CfdiRelacionados.TipoRelacion;
                        drCFDIRelacionados["UUIDMaestra"] = uuidMaestra;
                        drCFDIRelacionados["IdOperacion"] = IdMaestra;
                        // The row has to be in the table before the loop, because each child row
                        // reads its Tipo back by position below.
                        drCFDIRelacionados.Table.Rows.Add(drCFDIRelacionados);
                        foreach (var cfdiRelacionado in Comprobante.CfdiRelacionados.CfdiRelacionado) {
                            if (cfdiRelacionado != null) {
                                // Spaces are removed and the text is split on commas, dropping
                                // empty pieces. For example "u1, u2,,u3" becomes u1, u2 and u3,
                                // giving three child rows.
                                foreach (var item in cfdiRelacionado.UUID.Replace(" ", string.Empty).Split(new[] {','},
                                    StringSplitOptions.RemoveEmptyEntries)) {
                                    // Each related UUID gets its own consecutive key in its own
                                    // table, independent of cve_enc.
                                    var cve_enc_r = data.Tables["UUIDRelacionadoCFDI"].Rows.Count + 1;
                                    var drUUIDrelacionados = data.Tables["UUIDRelacionadoCFDI"].NewRow();
                                    drUUIDrelacionados["CVE_ENC"] = cve_enc_r;
                                    drUUIDrelacionados["CVE_BLOQ"] = DBNull.Value;
                                    drUUIDrelacionados["NUM_DOC"] = cve_enc_r;
                                    drUUIDrelacionados["FHA_ALTA"] = DateTime.Now;
                                    drUUIDrelacionados["FHA_CAMBIO"] = DBNull.Value;
                                    drUUIDrelacionados["USUARIO"] = gUsuario.Login;
                                    drUUIDrelacionados["ULTIMOUSR"] = DBNull.Value;
                                    drUUIDrelacionados["ACTUALIZADO"] = DBNull.Value;
                                    drUUIDrelacionados["NUMDOCPADRE"] = 0;
                                    drUUIDrelacionados["BLQPADRE"] = 0;
                                    drUUIDrelacionados["CONT_ENC"] = 1;
                                    // IdTipo points each child at the TipoRelacionCFDI row added
                                    // above.
                                    drUUIDrelacionados["IdTipo"] = cve_enc;
                                    // Position cve_enc - 1 is the row just added, so this copies
                                    // the same relation type stored in its Tipo column.
                                    drUUIDrelacionados["TipoRelacion"] = data.Tables["TipoRelacionCFDI"].Rows[cve_enc - 1]["Tipo"].ToString();
                                    drUUIDrelacionados["UUIDMaestra"] = uuidMaestra;
                                    drUUIDrelacionados["IdOperacion"] = IdMaestra;
                                    drUUIDrelacionados["UUIDRelacionado"] = item;
                                    drUUIDrelacionados.Table.Rows.Add(drUUIDrelacionados);
                                }
                            }
                        }
                    }
                }
            } catch (Exception e) {
                // The new exception carries only the original message, not the original exception
                // as an inner one.
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Finds the first element named implocal:ImpuestosLocales in the complement elements. It
        /// writes one ImpuestosLocales header row, then one row for each TrasladosLocales or
        /// RetencionesLocales child, each linked to the header by IdImpuestoLocal.
        /// </summary>
        public void LoadImpuestoLocales(List<XmlElement> Body, int IdMaestra) {
            try {
                foreach (var item in Body) {
                    if (item.Name == "implocal:ImpuestosLocales") {
                        // The header key is computed before the attribute check, so child rows get
                        // this value as IdImpuestoLocal even when no header row is written.
                        var cve_enc_ddl = data.Tables["ImpuestosLocales"].Rows.Count + 1;
                        if (item.Attributes.Count > 0) {
                            var drIL = data.Tables["ImpuestosLocales"].NewRow();
                            drIL["CVE_ENC"] = cve_enc_ddl;
                            drIL["CVE_BLOQ"] = DBNull.Value;
                            drIL["NUM_DOC"] = cve_enc_ddl;
                            drIL["FHA_ALTA"] = DateTime.Now;
                            drIL["FHA_CAMBIO"] = DBNull.Value;
                            drIL["USUARIO"] = gUsuario.Login;
                            drIL["ULTIMOUSR"] = DBNull.Value;
                            drIL["ACTUALIZADO"] = DBNull.Value;
                            drIL["NUMDOCPADRE"] = 0;
                            drIL["BLQPADRE"] = 0;
                            drIL["CONT_ENC"] = 1;
                            drIL["IdgMaestra"] = IdMaestra;
                            foreach (XmlAttribute attr in item.Attributes) {
                                // Attribute names are matched case-insensitively. Attributes not
                                // listed are ignored, and their columns keep the row defaults.
                                switch (attr.Name.ToLower()) {
                                    case "version":
                                        drIL["Version"] = attr.Value;
                                        break;
                                    case "totalderetenciones":
                                        drIL["TotaldeRetenciones"] = attr.Value;
                                        break;
                                    case "totaldetraslados":
                                        drIL["TotaldeTraslados"] = attr.Value;
                                        break;
                                }
                            }

                            // The row is added only after all attributes are copied, so a row
                            // never sits in the table half filled.
                            drIL.Table.Rows.Add(drIL);
                        }

                        // With no children, this break leaves the outer loop, so the remaining
                        // body elements are not examined.
                        if (!item.HasChildNodes) break;
                        foreach (XmlNode itemNode in item.ChildNodes) {
                            // Only child nodes in the implocal prefix are considered. Other nodes
                            // among the children are skipped.
                            if (itemNode.Prefix.Equals("implocal")) {
                                if (itemNode.Name == "implocal:TrasladosLocales") {
                                    var rowCount = data.Tables["ImpuestosTrasladosLocales"].Rows.Count;
                                    var drITL = data.Tables["ImpuestosTrasladosLocales"].NewRow();
                                    drITL["CVE_ENC"] = rowCount + 1;
                                    drITL["CVE_BLOQ"] = DBNull.Value;
                                    drITL["NUM_DOC"] = rowCount + 1;
                                    drITL["FHA_ALTA"] = DateTime.Now;
                                    drITL["FHA_CAMBIO"] = DBNull.Value;
                                    drITL["USUARIO"] = gUsuario.Login;
                                    drITL["ULTIMOUSR"] = DBNull.Value;
                                    drITL["ACTUALIZADO"] = DBNull.Value;
                                    drITL["NUMDOCPADRE"] = 0;
                                    drITL["BLQPADRE"] = 0;
                                    drITL["CONT_ENC"] = 1;
                                    drITL["IdgMaestra"] = IdMaestra;
                                    // This links the transfer row to the header key computed
                                    // above.
                                    drITL["IdImpuestoLocal"] = cve_enc_ddl;
                                    foreach (XmlAttribute attr in itemNode.Attributes) {
                                        switch (attr.Name.ToLower()) {
                                            case "imploctrasladado":
                                                // The alias is normalised regardless of case:
                                                // "Derecho de Saneamiento" and "dersan" both become
                                                // "DERSAN", and any other tax name is kept as
                                                // written.
                                                switch (attr.Value.ToUpper()) {
                                                    case "DERSAN":
                                                    case "DERECHO DE SANEAMIENTO":
                                                        drITL["TextAlias"] = "DERSAN";
                                                        break;
                                                    default:
                                                        drITL["TextAlias"] = attr.Value;
                                                        break;
                                                }

                                                // The original text is stored as well, so only
                                                // TextAlias is normalised.
                                                drITL["ImpLocTrasladado"] = attr.Value;
                                                break;
                                            case "tasadetraslado":
                                                drITL["TasadeTraslado"] = attr.Value;
                                                break;
                                            case "importe":
                                                drITL["Importe"] = attr.Value;
                                                break;
                                        }
                                    }

                                    drITL.Table.Rows.Add(drITL);
                                }

                                if (itemNode.Name == "implocal:RetencionesLocales") {
                                    // Retention rows are numbered in their own table, separately
                                    // from transfer rows.
                                    var rowCount = data.Tables["ImpuestosRetencionesLocales"].Rows.Count;
                                    var drIRL = data.Tables["ImpuestosRetencionesLocales"].NewRow();
                                    drIRL["CVE_ENC"] = rowCount + 1;
                                    drIRL["CVE_BLOQ"] = DBNull.Value;
                                    drIRL["NUM_DOC"] = rowCount + 1;
                                    drIRL["FHA_ALTA"] = DateTime.Now;
                                    drIRL["FHA_CAMBIO"] = DBNull.Value;
                                    drIRL["USUARIO"] = gUsuario.Login;
                                    drIRL["ULTIMOUSR"] = DBNull.Value;
                                    drIRL["ACTUALIZADO"] = DBNull.Value;
                                    drIRL["NUMDOCPADRE"] = 0;
                                    drIRL["BLQPADRE"] = 0;
                                    drIRL["CONT_ENC"] = 1;
                                    drIRL["IdgMaestra"] = IdMaestra;
                                    drIRL["IdImpuestoLocal"] = cve_enc_ddl;
                                    foreach (XmlAttribute attr in itemNode.Attributes) {
                                        switch (attr.Name.ToLower()) {
                                            case "implocretenido":
                                                // "isn" in any case gives the alias "ISN", while
                                                // ImpLocRetenido keeps "isn". Any other name is
                                                // copied unchanged.
                                                switch (attr.Value.ToUpper()) {
                                                    case "ISN":
                                                        drIRL["TextAlias"] = "ISN";
                                                        break;
                                                    default:
                                                        drIRL["TextAlias"] = attr.Value;
                                                        break;
                                                }

                                                drIRL["ImpLocRetenido"] = attr.Value;
                                                break;
                                            case "tasaderetencion":
                                                drIRL["TasadeRetencion"] = attr.Value;
                                                break;
                                            case "importe":
                                                drIRL["Importe"] = attr.Value;
                                                break;
                                        }
                                    }

                                    drIRL.Table.Rows.Add(drIRL);
                                }
                            }
                        }

                        // Only the first ImpuestosLocales element is loaded. Any later one in the
                        // same body is ignored.
                        break;
                    }
                }
            } catch (Exception e) {
                // Formatting the exception object puts its type, message and stack trace into the
                // new message.
                throw new Exception(string.Format("LoadImpuestoLocales: {0}", e));
            }
        }

        /// <summary>
        /// Loads one version 4.0 invoice into every table in dependency order. The master key from
        /// the first step and the header key from the third are passed to the later loaders.
        /// </summary>
        private void Load_gMaestra_40All(DataSet dataSetXml, CFDlibSerializer.Entities.Cfd40.Comprobante cfdi40, string xmlcadena, string xmlPath) {
            int IdMaestra = 0;
            int cve_enc_ComprobanteEnc = 0;
            // checkFormato counts the steps that finished, from 0 to 13, and tells the cleanup in
            // the catch how far loading got.
            int checkFormato = 0;
            try {
                // These values are reset here so that, if the first step fails, the cleanup sees
                // IdMaestra 0 and step 0.
                IdMaestra = 0;
                cve_enc_ComprobanteEnc = 0;
                checkFormato = 0;
                // Every later step needs this master key, so this call must stay first.
                IdMaestra = Load_gMaestra_40(cfdi40, dataSetXml, xmlcadena);
                checkFormato = 1;
                Load_CFDIRelacionados_40(cfdi40, IdMaestra);
                checkFormato = 2;
                // The header key links detail, payment and receipt rows, so those loaders must run
                // after this one.
                cve_enc_ComprobanteEnc = Load_gComprobanteEnc_40(cfdi40, dataSetXml, IdMaestra);
                checkFormato = 3;
                Load_gComprobanteDet_40(cfdi40, cve_enc_ComprobanteEnc);
                checkFormato = 4;
                LoadImpuestos40(cfdi40, IdMaestra);
                checkFormato = 5;
                // The addenda and food-voucher loaders take the XML path rather than the parsed
                // object.
                Load_Addenda_32_33_40(xmlPath, IdMaestra);
                checkFormato = 6;
                Load_ValesDeDespensa_32_33_40(xmlPath, IdMaestra);
                checkFormato = 7;
                CargarComplementosComercioExterior40(cfdi40, IdMaestra);
                checkFormato = 8;
                Load_EstadoDeCuentaCombustible_33_40(xmlcadena, IdMaestra);
                checkFormato = 9;
                Load_ComplementosPagos40(cfdi40, IdMaestra, cve_enc_ComprobanteEnc);
                checkFormato = 10;
                // The two null arguments take the place of the other parsed versions; only cfdi40
                // is supplied here.
                Load_gRecibos_32_33_40(xmlPath, null, null, cfdi40, IdMaestra,
                    cve_enc_ComprobanteEnc, dataSetXml);
                checkFormato = 11;
                Load_ACuentaTerceros_40(cfdi40, IdMaestra);
                checkFormato = 12;
                // Local taxes are optional; an invoice with no complement, or a complement with no
                // child elements, skips this step.
                if (cfdi40.Complemento != null && cfdi40.Complemento.Any != null)
                    LoadImpuestoLocales(cfdi40.Complemento.Any.ToList(), IdMaestra);
                // The catalog loads below do not move the counter, so a failure in any of them
                // reaches the cleanup as step 13.
                checkFormato = 13;

                // Origen is read from the last gMaestra row, which is taken to be the master row
                // created for this invoice.
                string origen = data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count-1]["Origen"].ToString();
                
                // Each catalog load runs only when its LoaderSettings flag is set, and each flag
                // is checked on its own.
                if (LoaderSettings.Clients)
                    Load_eClient_40(cfdi40, origen);

                if (LoaderSettings.Suppliers)
                    Load_eSupplier_40(cfdi40, origen);

                if (LoaderSettings.Employees)
                    Load_eEmployee_40(dataSetXml, cfdi40, origen);

                if (LoaderSettings.Products)
                    Load_eProduct_40(cfdi40, origen);

                if (LoaderSettings.ProductSuppliers)
                    Load_eProductSupplier_40(cfdi40, origen);

                if (LoaderSettings.ProductEmployees)
                    Load_eEmployeeConcept_40(dataSetXml, cfdi40, origen);

            } catch (Exception e) {
                // Removes the rows added by the steps that finished before the failure, using both
                // keys and the step count.
                RemoveRowTablesBulk(IdMaestra, cve_enc_ComprobanteEnc,checkFormato, false);
                // Unlike the other wrappers here, this one keeps the original exception as the
                // inner exception.
                throw new Exception("Load_gMaestra_40All: " + e.Message, e);
            }
        }

        /// <summary>
        /// Loads transferred taxes and then withheld taxes. If the first call fails, the second
        /// does not run.
        /// </summary>
        private void LoadImpuestos40(CFDlibSerializer.Entities.Cfd40.Comprobante cfdi40, int IdMaestra) {
            try {
                Load_ImpuestosTraslados_40(cfdi40, IdMaestra);
                Load_ImpuestosRetenciones_40(cfdi40, IdMaestra);
            } catch (Exception e) {
                // Only the message is carried into the new exception, with the method name in
                // front of it.
                throw new Exception("LoadImpuestos40: " + e.Message);
            }
        }
    }
}
