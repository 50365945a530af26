/*
 * Removes and adds rows in the shared dataset held in data for imported documents.
 * RemoveRowTablesBulk deletes one master document's rows from dependent tables in stages chosen by
 * LevelOfRemove. It finds child rows through their parent rows and removes children before
 * parents. For payment documents it recurses into each master whose UUID contains the first one's.
 * The three loaders parse a document's XML, from a file path or from a string, and append rows to
 * the addenda, grocery voucher and fuel statement tables, copying the UUID of the gMaestra row at
 * position IdMaestra - 1. Because all of them share the same tables, rows added by a loader are
 * later found by the remover through that UUID or through NUM_DOC.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion {
    public partial class CLS_LoaderDataSet {

        /// <summary>
        /// Removes one document's rows from the dataset in stages. LevelOfRemove is a cumulative
        /// threshold for most stages: 1 selects gMaestra, 2 adds CFDI relations, 3 and 4 add
        /// voucher header and detail, 5 taxes, 6 addenda, 7 grocery vouchers, 8 foreign trade, 9
        /// fuel statements, 10 or more the payments' documents, 11 or more their receipts too, and
        /// 12 or more adds third-party rows.
        /// </summary>
        private void RemoveRowTablesBulk(int IdgMaestra, int IdComprobante = 0, int LevelOfRemove = 0, bool remove = false) {
            try {
                // Set from the gMaestra row at stage 1 and used as the match key by the addenda,
                // grocery voucher, fuel and payment stages. It stays empty when LevelOfRemove is 0
                // or when no master row has NUM_DOC equal to IdgMaestra.
                string UUIDComplementoPago = string.Empty;
                #region First THU
                if (LevelOfRemove >= 1) {
                    // NUM_DOC is numeric, so the filter is built without quotes; IdgMaestra 42
                    // gives "NUM_DOC = 42". If several rows match, the UUID kept is the last
                    // one's.
                    DataRow[] results1 = data.Tables["gMaestra"].Select(string.Format("{0} = {1}", "NUM_DOC", IdgMaestra));

                    if (results1 != null && results1.Length > 0) {
                        foreach (DataRow Row in results1) {
                            UUIDComplementoPago = Row["UUID"].ToString();
                            // Stage 1 only reads the UUID unless remove is set. Stages 3 and 4
                            // also require remove, but stages 2 and 5 to 12 delete rows whatever
                            // remove is.
                            if (remove) { data.Tables["gMaestra"].Rows.Remove(Row); }
                        }
                    }
                }
                #endregion

                #region TipoRelacionCFDI | UUIDRelacionadoCFDI
                if (LevelOfRemove >= 2) {
                    // Relation rows are matched on IdOperacion against IdgMaestra, not against
                    // IdComprobante.
                    DataRow[] results2 = data.Tables["TipoRelacionCFDI"].Select(string.Format("{0} = {1}", "IdOperacion", IdgMaestra));

                    if (results2 != null && results2.Length > 0) {
                        foreach (DataRow Row in results2) {
                            data.Tables["TipoRelacionCFDI"].Rows.Remove(Row);
                        }
                    }

                    DataRow[] results3 = data.Tables["UUIDRelacionadoCFDI"].Select(string.Format("{0} = {1}", "IdOperacion", IdgMaestra));

                    if (results3 != null && results3.Length > 0) {
                        foreach (DataRow Row in results3) {
                            data.Tables["UUIDRelacionadoCFDI"].Rows.Remove(Row);
                        }
                    }
                }
                #endregion

                #region Second THU
                if (LevelOfRemove >= 3 && remove) {
                    // The voucher header is matched on its own NUM_DOC through IdComprobante, so
                    // with the default 0 the filter is "NUM_DOC = 0".
                    DataRow[] results4 = data.Tables["gComprobanteENC"].Select(string.Format("{0} = {1}", "NUM_DOC", IdComprobante));

                    if (results4 != null && results4.Length > 0) {
                        foreach (DataRow Row in results4) {
                            data.Tables["gComprobanteENC"].Rows.Remove(Row);
                        }
                    }
                }
                #endregion

                #region Third THU
                if (LevelOfRemove >= 4 && remove) {
                    DataRow[] results5 = data.Tables["gComprobanteDET"].Select(string.Format("{0} = {1}", "NUM_DOC", IdComprobante));

                    if (results5 != null && results5.Length > 0) {
                        foreach (DataRow Row in results5) {
                            // Product taxes hang off each detail row through ClaveGuidDet, a
                            // quoted string key. They are removed before their detail row.
                            DataRow[] results6 = data.Tables["ImpuestoProducto"].Select(string.Format("{0} = '{1}'", "ClaveGuidDet", Row["ClaveGuidDet"]));

                            if (results6 != null && results6.Length > 0) {
                                foreach (DataRow Row1 in results6) {
                                    data.Tables["ImpuestoProducto"].Rows.Remove(Row1);
                                }
                            }
                            data.Tables["gComprobanteDET"].Rows.Remove(Row);
                        }
                    }
                }
                #endregion

                #region Third Bis THU
                if (LevelOfRemove >= 5) {
                    // Tax totals are matched with their IdComprobante column equal to IdgMaestra,
                    // the master id, not to the IdComprobante parameter.
                    DataRow[] results7 = data.Tables["ImpuestosTraslados"].Select(string.Format("{0} = {1}", "IdComprobante", IdgMaestra));

                    if (results7 != null && results7.Length > 0) {
                        foreach (DataRow Row in results7) {
                            data.Tables["ImpuestosTraslados"].Rows.Remove(Row);
                        }
                    }

                    DataRow[] results8 = data.Tables["ImpuestosRetenciones"].Select(string.Format("{0} = {1}", "IdComprobante", IdgMaestra));

                    if (results8 != null && results8.Length > 0) {
                        foreach (DataRow Row in results8) {
                            data.Tables["ImpuestosRetenciones"].Rows.Remove(Row);
                        }
                    }
                }
                #endregion

                #region Fourth THU
                if (LevelOfRemove >= 6) {
                    // Addenda rows carry the master's UUID, as Load_Addenda_32_33_40 writes it, so
                    // they are matched on the UUID captured in stage 1.
                    DataRow[] resultsA = data.Tables["AddendaNumOrden"].Select("UUID = '" + UUIDComplementoPago + "'");

                    if (resultsA != null && resultsA.Length > 0) {
                        foreach (DataRow Row in resultsA) {
                            data.Tables["AddendaNumOrden"].Rows.Remove(Row);
                        }
                    }
                }
                #endregion

                #region Fifth THU
                if (LevelOfRemove >= 7) {
                    DataRow[] resultsN = data.Tables["ValesDeDespensaENC"].Select("UUID = '" + UUIDComplementoPago + "'");

                    if (resultsN != null && resultsN.Length > 0) {
                        foreach (DataRow Row in resultsN) {
                            // Detail rows share their header's NUM_DOC, as
                            // Load_ValesDeDespensa_32_33_40 assigns it, and are removed before the
                            // header.
                            DataRow[] selectedRows = data.Tables["ValesDeDespensaDET"].Select("NUM_DOC = " + Row["NUM_DOC"].ToString());

                            if (selectedRows != null && selectedRows.Length > 0) {
                                foreach (DataRow DETRow in selectedRows) {
                                    data.Tables["ValesDeDespensaDET"].Rows.Remove(DETRow);
                                }
                            }
                            data.Tables["ValesDeDespensaENC"].Rows.Remove(Row);
                        }
                    }
                }
                #endregion

                #region Sixth THU
                if (LevelOfRemove >= 8) {
                    // Foreign-trade headers are keyed by OperacionId = IdgMaestra. Their goods and
                    // goods descriptions are both matched by OperacionId equal to the header's
                    // NUM_DOC, and removal runs innermost first.
                    DataRow[] selectedRows = data.Tables["ComercioExterior"].Select(string.Format("{0} = {1}", "OperacionId", IdgMaestra));

                    if (selectedRows != null && selectedRows.Length > 0) {
                        foreach (DataRow DETRow in selectedRows) {
                            DataRow[] selectedRows1 = data.Tables["ComercioExteriorMercancia"].Select("OperacionId = " + DETRow["NUM_DOC"].ToString());

                            if (selectedRows1 != null && selectedRows1.Length > 0) {
                                foreach (DataRow item in selectedRows1) {
                                    // This filter uses the trade header's NUM_DOC, not the goods
                                    // row's. The first goods row's pass therefore removes every
                                    // matching description, and later passes find none.
                                    DataRow[] selectedRows2 = data.Tables["MercanciaDescripcionEspecifica"].Select("OperacionId = " + DETRow["NUM_DOC"].ToString());

                                    if (selectedRows2 != null && selectedRows2.Length > 0) {
                                        foreach (DataRow Row1 in selectedRows2) {
                                            data.Tables["MercanciaDescripcionEspecifica"].Rows.Remove(Row1);
                                        }
                                    }
                                    data.Tables["ComercioExteriorMercancia"].Rows.Remove(item);
                                }
                            }
                            data.Tables["ComercioExterior"].Rows.Remove(DETRow);
                        }
                    }
                }
                #endregion

                #region Seventh THU
                if (LevelOfRemove >= 9) {
                    // Fuel statements carry the master's UUID, which
                    // Load_EstadoDeCuentaCombustible_33_40 sets when a total attribute is present.
                    DataRow[] resultsTwo = data.Tables["EstadoDeCuentaCombustible"].Select("UUID = '" + UUIDComplementoPago + "'");

                    if (resultsTwo != null && resultsTwo.Length > 0) {
                        foreach (DataRow Row in resultsTwo) {
                            data.Tables["EstadoDeCuentaCombustible"].Rows.Remove(Row);
                        }
                    }
                }
                #endregion

                #region Eighth THU
                if (LevelOfRemove >= 10) {
                    // LIKE with wildcards on both sides matches every master whose UUID contains
                    // the captured one; captured "ABC" matches both "ABC" and "X-ABC-Y". If remove
                    // was false in stage 1, the original master is still present and matches
                    // itself, so the recursion below sweeps it too.
                    DataRow[] selectedRowsMaster = data.Tables["gMaestra"].Select("UUID like '%" + UUIDComplementoPago + "%'");
                    List<int> idcomprobantes = new List<int>();
                    // The ids are copied first so that the loop keeps working from plain integers
                    // after the recursion below detaches those gMaestra rows.
                    foreach (DataRow Row in selectedRowsMaster) { idcomprobantes.Add(Convert.ToInt32(Row["NUM_DOC"])); }

                    if (selectedRowsMaster != null && selectedRowsMaster.Length > 0) {
                        foreach (int Row in idcomprobantes) {
                            // Payment totals are keyed directly by the master id.
                            DataRow[] selectedRowsTotales = data.Tables["ComplementosPagosTotales"].Select(string.Format("{0} = {1}", "OperacionId", Row));

                            if (selectedRowsTotales != null && selectedRowsTotales.Length > 0) {
                                foreach (DataRow Row1 in selectedRowsTotales) {
                                    data.Tables["ComplementosPagosTotales"].Rows.Remove(Row1);
                                }
                            }
                            // The voucher header is looked up before the recursion removes it. Its
                            // NUM_DOC is needed both for the receipts and as IdComprobante in the
                            // recursive call, and only the first match is used.
                            DataRow[] selectedRowsENC = data.Tables["gComprobanteENC"].Select(string.Format("{0} = {1}", "IdgMaestra", Row));
                            // Payment rows belong to the master. Each payment's related documents
                            // and taxes are keyed by the payment's NUM_DOC, and each tax row's
                            // withholdings and transfers by the tax row's NUM_DOC. At every level,
                            // children go before their parents.
                            DataRow[] selectedRowspago = data.Tables["ComplementosPagosPago"].Select(string.Format("{0} = {1}", "OperacionId", Row));
                            if (selectedRowspago != null && selectedRowspago.Length > 0) {
                                foreach (DataRow Row1 in selectedRowspago) {
                                    DataRow[] selectedRowsemisor = data.Tables["ComplementosPagosDoctoRelacionado"].Select("OperacionId = " + Row1["NUM_DOC"].ToString());

                                    if (selectedRowsemisor != null && selectedRowsemisor.Length > 0) {
                                        foreach (DataRow Row2 in selectedRowsemisor) {
                                            data.Tables["ComplementosPagosDoctoRelacionado"].Rows.Remove(Row2);
                                        }
                                    }
                                    DataRow[] selectedRowsdImpuestos = data.Tables["ComplementosPagosImpuestos"].Select("OperacionId = " + Row1["NUM_DOC"].ToString());

                                    if (selectedRowsdImpuestos != null && selectedRowsdImpuestos.Length > 0) {
                                        foreach (DataRow Row2 in selectedRowsdImpuestos) {
                                            DataRow[] selectedRowsdRet = data.Tables["ComplementosPagosRetencion"].Select("OperacionId = " + Row2["NUM_DOC"].ToString());

                                            if (selectedRowsdRet != null && selectedRowsdRet.Length > 0) {
                                                foreach (DataRow Row3 in selectedRowsdRet) {
                                                    data.Tables["ComplementosPagosRetencion"].Rows.Remove(Row3);
                                                }
                                            }

                                            DataRow[] selectedRowsdTraslado = data.Tables["ComplementosPagosTraslado"].Select("OperacionId = " + Row2["NUM_DOC"].ToString());

                                            if (selectedRowsdTraslado != null && selectedRowsdTraslado.Length > 0) {
                                                foreach (DataRow Row4 in selectedRowsdTraslado) {
                                                    data.Tables["ComplementosPagosTraslado"].Rows.Remove(Row4);
                                                }
                                            }
                                            data.Tables["ComplementosPagosImpuestos"].Rows.Remove(Row2);
                                        }
                                    }
                                    data.Tables["ComplementosPagosPago"].Rows.Remove(Row1);
                                }
                            }
                            // From level 11 up the master's receipts go too, before its voucher
                            // header is removed below.
                            if (LevelOfRemove >= 11 && selectedRowsENC != null && selectedRowsENC.Length > 0) {
                                // Receipts are found by ComprobanteId equal to the first voucher
                                // header's NUM_DOC.
                                foreach (DataRow Row1 in data.Tables["gRecibos"].Select(string.Format("{0} = {1}", "ComprobanteId", selectedRowsENC[0]["NUM_DOC"]))) {
                                    data.Tables["gRecibos"].Rows.Remove(Row1);
                                }
                            }
                            // The recursive call always receives 9. That sweeps the master row,
                            // relations, voucher rows, taxes, addenda, vouchers, trade and fuel
                            // rows for each matching master, with remove forced on.
                            RemoveRowTablesBulk(Row, selectedRowsENC != null && selectedRowsENC.Length > 0 ? Convert.ToInt32(selectedRowsENC[0]["NUM_DOC"]) : 0, 9, true);
                        }
                    }
                }
                #endregion

                #region Nineth THU
                // Runs only at exactly 11, after stage 10 has already run for the same UUID. The
                // recursive calls there removed, with remove forced on, each gMaestra row whose
                // NUM_DOC they were given, so this second Select sees only the masters that are
                // still left.
                if (LevelOfRemove == 11) {
                    DataRow[] selectedRowsMaster = data.Tables["gMaestra"].Select("UUID like '%" + UUIDComplementoPago + "%'");

                    if (selectedRowsMaster != null && selectedRowsMaster.Length > 0) {
                        foreach (DataRow Row in selectedRowsMaster) {
                            DataRow[] selectedRows = data.Tables["gComprobanteENC"].Select(string.Format("{0} = {1}", "IdgMaestra", Row["NUM_DOC"]));

                            int idVoucher = 0;
                            // With no voucher header, idVoucher stays 0 and the receipt filter
                            // becomes "ComprobanteId = 0".
                            if (selectedRows != null && selectedRows.Length > 0) { idVoucher = Convert.ToInt32(selectedRows[0]["NUM_DOC"]); }

                            DataRow[] selectedRows1 = data.Tables["gRecibos"].Select(string.Format("{0} = {1}", "ComprobanteId", idVoucher));

                            if (selectedRows1 != null && selectedRows1.Length > 0) {
                                foreach (DataRow Row1 in selectedRows1) {
                                    data.Tables["gRecibos"].Rows.Remove(Row1);
                                }
                            }

                            // Inside this block LevelOfRemove is 11, so the conditional always
                            // passes 9.
                            RemoveRowTablesBulk(Convert.ToInt32(Row["NUM_DOC"]), idVoucher, LevelOfRemove == 11 ? 9 : LevelOfRemove - 1, true);

                        }
                    }
                }
                #endregion

                #region Tenth THU
                if (LevelOfRemove >= 12) {
                    // Third-party rows are keyed by gMaestraID = IdgMaestra and are reached only
                    // at 12 or more. The recursive calls pass 9, so they never get here.
                    DataRow[] results0 = data.Tables["ACuentaTerceros"].Select(string.Format("{0} = {1}", "gMaestraID", IdgMaestra));

                    if (results0 != null && results0.Length > 0) {
                        foreach (DataRow Row in results0) { data.Tables["ACuentaTerceros"].Rows.Remove(Row); }
                    }
                }
                #endregion
            } catch (Exception ex) {
                // Any failure is rethrown as a plain Exception holding the original message plus a
                // trailing space, and the original type and stack trace are dropped. This includes
                // a missing table name, for which data.Tables[...] returns null and Select then
                // fails.
                throw new Exception(ex.Message + " ");
            }
        }
        /// <summary>
        /// Reads the XML file at XmlPath. When some numOrden element has non-blank text, one
        /// AddendaNumOrden row is appended and linked to the master by UUID.
        /// </summary>
        private void Load_Addenda_32_33_40(string XmlPath, int IdMaestra) {
            string numOrden = string.Empty;
            XmlDocument XmlDoc = new XmlDocument();
            // A file that fails to load is ignored; the document stays empty, DocumentElement is
            // null and no row is added.
            try { XmlDoc.Load(XmlPath); } catch (Exception) { }


            if (XmlDoc != null && XmlDoc.DocumentElement != null) {
                XmlNodeList testvalues = XmlDoc.GetElementsByTagName("numOrden");

                // The first element with non-blank text wins. If every one is blank, numOrden ends
                // blank and nothing is written.
                foreach (XmlNode valueTest in testvalues) {
                    numOrden = valueTest.InnerText;
                    if (!string.IsNullOrWhiteSpace(numOrden)) break;
                }

                if (!string.IsNullOrWhiteSpace(numOrden)) {
                    // Both keys come from the current row count, so 3 existing rows give CVE_ENC
                    // and NUM_DOC 4. This is count-based, unlike the max-based key in the grocery
                    // voucher loader.
                    int SizeRows = data.Tables["AddendaNumOrden"].Rows.Count;
                    DataRow rows = data.Tables["AddendaNumOrden"].NewRow();
                    rows["CVE_ENC"] = SizeRows + 1;
                    rows["CVE_BLOQ"] = DBNull.Value;
                    rows["NUM_DOC"] = SizeRows + 1;
                    rows["FHA_ALTA"] = DateTime.Now;
                    rows["FHA_CAMBIO"] = DBNull.Value;
                    // The login of the current user is taken from the global session object.
                    rows["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                    rows["ULTIMOUSR"] = DBNull.Value;
                    rows["ACTUALIZADO"] = DBNull.Value;
                    rows["NUMDOCPADRE"] = 0;
                    rows["BLQPADRE"] = 0;
                    rows["CONT_ENC"] = 1;
                    rows["numOrden"] = numOrden;
                    // The UUID is read by position, treating IdMaestra as a 1-based row index into
                    // gMaestra, so IdMaestra 5 reads Rows[4]. An index outside the table throws
                    // here, and this method has no catch around it.
                    rows["UUID"] = data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString();
                    rows.Table.Rows.Add(rows);
                }
            }
        }
        private void Load_ValesDeDespensa_32_33_40(string xmlPath, int IdMaestra) {
            XmlDocument Doc = new XmlDocument();

            // Load failures are swallowed, so the tag searches below return empty lists and
            // nothing is added.
            try { Doc.Load(xmlPath); } catch (Exception) { }

            try {
                // GetElementsByTagName matches the qualified name, so only elements written with
                // the valesdedespensa prefix are found.
                XmlNodeList nodeList6208 = Doc.GetElementsByTagName("valesdedespensa:ValesDeDespensa");

                foreach (XmlNode ValesDeDespensaENCList in nodeList6208) {
                    // NUM_DOC is the largest non-null NUM_DOC in the table plus one, or 1 for an
                    // empty table; existing 2 and 5 give 6. It is recomputed for each header, so
                    // headers added earlier in this loop are counted.
                    int CVEENC = data.Tables["ValesDeDespensaENC"].Rows.Cast<DataRow>().Where(r => r["NUM_DOC"] != DBNull.Value).Select(r => Convert.ToInt32(r["NUM_DOC"])).DefaultIfEmpty(0).Max() + 1;
                    DataRow rowsENC = data.Tables["ValesDeDespensaENC"].NewRow();
                    rowsENC["CVE_BLOQ"] = DBNull.Value;
                    rowsENC["NUM_DOC"] = CVEENC;
                    rowsENC["FHA_ALTA"] = DateTime.Now;
                    rowsENC["FHA_CAMBIO"] = DBNull.Value;
                    rowsENC["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                    rowsENC["ULTIMOUSR"] = DBNull.Value;
                    rowsENC["ACTUALIZADO"] = DBNull.Value;
                    rowsENC["NUMDOCPADRE"] = 0;
                    rowsENC["BLQPADRE"] = 0;
                    rowsENC["CONT_ENC"] = 1;
                    foreach (XmlAttribute _attr in ValesDeDespensaENCList.Attributes) {
                        switch (_attr.Name.ToLower()) {
                            case "version":
                                rowsENC["version"] = Convert.ToDouble(_attr.Value);
                                break;
                            case "tipooperacion":
                                rowsENC["tipoOperacion"] = _attr.Value;
                                break;
                            case "registropatronal":
                                rowsENC["registroPatronal"] = _attr.Value;
                                break;
                            case "numerodecuenta":
                                rowsENC["numeroDeCuenta"] = _attr.Value;
                                break;
                            case "total":
                                rowsENC["total"] = Convert.ToDouble(_attr.Value);
                                // The master UUID is set only when a total attribute is present.
                                // Without it, RemoveRowTablesBulk cannot match this header by
                                // UUID.
                                rowsENC["UUID"] = data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString();
                                break;
                            default:
                                break;
                        }
                    }
                    rowsENC.Table.Rows.Add(rowsENC);
                }

                XmlNodeList ValesDeDespensaDETList = Doc.GetElementsByTagName("valesdedespensa:Conceptos");
                if (ValesDeDespensaDETList != null && ValesDeDespensaDETList.Count > 0) {
                    // Only the first Conceptos element is read; any later ones are ignored.
                    XmlNodeList detailNodeListDET = ((XmlElement)ValesDeDespensaDETList[0]).GetElementsByTagName("valesdedespensa:Concepto");
                    foreach (XmlNode _ValesDeDespensaDET in detailNodeListDET) {
                        int CVEDET = data.Tables["ValesDeDespensaDET"].Rows.Count;
                        int CVEENC = data.Tables["ValesDeDespensaENC"].Rows.Count;
                        DataRow rowsDET = data.Tables["ValesDeDespensaDET"].NewRow();
                        rowsDET["CVE_BLOQ"] = DBNull.Value;
                        // CVE_ENC follows the detail row count, so 7 existing rows give 8.
                        rowsDET["CVE_ENC"] = CVEDET + 1;
                        // Each detail is linked to the NUM_DOC of the last ValesDeDespensaENC row
                        // by position. If several headers were appended above, every detail goes
                        // to the last of them. With an empty header table, Rows[-1] throws and is
                        // wrapped below.
                        rowsDET["NUM_DOC"] = data.Tables["ValesDeDespensaENC"].Rows[CVEENC - 1]["NUM_DOC"];
                        rowsDET["FHA_ALTA"] = DateTime.Now;
                        rowsDET["FHA_CAMBIO"] = DBNull.Value;
                        rowsDET["ACTUALIZADO"] = DBNull.Value;
                        rowsDET["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                        rowsDET["CONT_ENC"] = 1;
                        foreach (XmlAttribute _attrDET in _ValesDeDespensaDET.Attributes) {
                            switch (_attrDET.Name.ToLower()) {
                                case "identificador":
                                    rowsDET["identificador"] = _attrDET.Value;
                                    break;
                                case "fecha":
                                    // The date is parsed with Convert.ToDateTime under the current
                                    // culture.
                                    rowsDET["fecha"] = Convert.ToDateTime(_attrDET.Value) ;
                                    break;
                                case "rfc":
                                    rowsDET["rfc"] = _attrDET.Value;
                                    break;
                                case "curp":
                                    rowsDET["curp"] = _attrDET.Value;
                                    break;
                                case "nombre":
                                    rowsDET["nombre"] = _attrDET.Value;
                                    break;
                                case "numseguridadsocial":
                                    rowsDET["numSeguridadSocial"] = _attrDET.Value;
                                    break;
                                case "importe":
                                    rowsDET["importe"] = Convert.ToDouble( _attrDET.Value);
                                    break;
                                default:
                                    break;
                            }
                        }
                        rowsDET.Table.Rows.Add(rowsDET);
                    }
                }
            } catch (Exception ex) { throw new Exception("Load_ValesDeDespensa_32__33_40: " + ex.Message); }
        }
        private void Load_EstadoDeCuentaCombustible_33_40(string XmlContent, int IdMaestra) {
            XmlDocument Doc = new XmlDocument();

            // This loader takes XML text rather than a path. Content that cannot be parsed is
            // ignored and leaves an empty document that yields no rows.
            try { Doc.LoadXml(XmlContent); } catch (Exception) { }

            try {
                XmlNodeList nodeList = null;
                // The ecc12 prefix is tried first, and the ecc11 prefix only when no ecc12 element
                // exists, so a document is never read under both.
                nodeList = Doc.GetElementsByTagName("ecc12:EstadoDeCuentaCombustible");
                if (nodeList.Count == 0) {
                    nodeList = Doc.GetElementsByTagName("ecc11:EstadoDeCuentaCombustible");
                }

                foreach (XmlNode _EstadoDeCuentaCombustible in nodeList) {
                    // Both keys come from the row count, so an empty table gives CVE_ENC and
                    // NUM_DOC 1.
                    int CVEENC = data.Tables["EstadoDeCuentaCombustible"].Rows.Count;
                    DataRow rowsENC = data.Tables["EstadoDeCuentaCombustible"].NewRow();
                    rowsENC["CVE_ENC"] = CVEENC + 1;
                    rowsENC["CVE_BLOQ"] = DBNull.Value;
                    rowsENC["NUM_DOC"] = CVEENC + 1;
                    rowsENC["FHA_ALTA"] = DateTime.Now;
                    rowsENC["FHA_CAMBIO"] = DBNull.Value;
                    rowsENC["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                    rowsENC["ULTIMOUSR"] = DBNull.Value;
                    rowsENC["ACTUALIZADO"] = DBNull.Value;
                    rowsENC["NUMDOCPADRE"] = 0;
                    rowsENC["BLQPADRE"] = 0;
                    rowsENC["CONT_ENC"] = 1;
                    foreach (XmlAttribute _attrENC in _EstadoDeCuentaCombustible.Attributes) {
                        switch (_attrENC.Name.ToLower()) {
                            case "tipooperacion":
                                rowsENC["TipoOperacion"] = _attrENC.Value;
                                break;
                            case "numerodecuenta":
                                rowsENC["NumeroDeCuenta"] = _attrENC.Value;
                                break;
                            case "subtotal":
                                rowsENC["SubTotal"] = Convert.ToDouble(_attrENC.Value);
                                break;
                            case "total":
                                rowsENC["Total"] = Convert.ToDouble(_attrENC.Value);
                                // As with grocery vouchers, the UUID is set only when total is
                                // present, and it reads gMaestra at the 1-based position
                                // IdMaestra.
                                rowsENC["UUID"] = data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString();
                                break;
                            default:
                                break;
                        }
                    }
                    rowsENC.Table.Rows.Add(rowsENC);
                }
            } catch (Exception ex) { throw new Exception("Load_EstadoDeCuentaCombustible_33_40: " + ex.Message); }
        }
    }
}
