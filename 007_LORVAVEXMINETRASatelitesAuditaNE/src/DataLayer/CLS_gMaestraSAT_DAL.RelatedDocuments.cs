/*
 * Extends the base master-record data layer with a "_SAT" book and works on its header table with
 * raw SQL built in StringBuilders, sometimes joined to the detail table of
 * CLS_gComprobanteSAT_DAL. Each public method first resolves physical table names through a
 * CLS_MAESTRA service bound to this instance's connection string. When the header name comes back
 * empty, the method returns an empty result or does nothing. GetRelatedDocumentsFromAUUID maps
 * matching header rows into CLS_gMaestraInfo objects, GetRelationshipTypeRelatedDocument reads one
 * relation-type value by UUID, and ActualizarAcuseSolicitudCancelacion writes the cancellation
 * acknowledgement back by document number.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using System;
using System.Collections.Generic;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public class CLS_gMaestraSAT_DAL : LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.CLS_gMaestraDAL
    {
        /// <summary>
        /// Appends "_SAT" to the inherited book name, so a base name of "Books" gives "Books_SAT";
        /// each method passes this value to GetHeaderTableName, so it decides which header table is
        /// read and updated.
        /// </summary>
        public override string BookName
        {
            get
            {
                return base.BookName + "_SAT";
            }
        }

        AuditaNET.Core.BusinessLayer.CLS_GeneralConfig_BAL generalConfigBAL = new BusinessLayer.CLS_GeneralConfig_BAL();
        /// <summary>
        /// Holds the header table name resolved during the current call; each method reassigns it
        /// before building SQL, so no method relies on a value left by another.
        /// </summary>
        string HeaderTableName = string.Empty;
        EntityObjects.CLS_gMaestraSATFieldNames fieldname = new EntityObjects.CLS_gMaestraSATFieldNames();

        /// <summary>
        /// Returns the header rows whose joined detail row has CfdiRelacionadoUUIDSAT equal to
        /// UUID, newest billing date first, each mapped into a CLS_gMaestraInfo.
        /// </summary>
        public List<CLS_gMaestraInfo> GetRelatedDocumentsFromAUUID(string UUID)
        {
            try
            {
                // The service shares this instance's connection string and maps book names to
                // physical table names; the table lookups below all go through it.
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA service = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                HeaderTableName = service.GetHeaderTableName(this.BookName);

                CLS_gComprobanteSAT_DAL comprobanteSAT_DAl = new CLS_gComprobanteSAT_DAL();
                // This detail table is joined to the header on IdgMaestraSAT = Num_doc in the
                // query below.
                string detailNameComprobanteSAT = service.GetHeaderTableName(comprobanteSAT_DAl.BookName.ToString());

                Complementos.Pagos.CLS_ComplementosPagosSATDAL complementoSATDAL = new Complementos.Pagos.CLS_ComplementosPagosSATDAL();
                string tablepagos = service.GetHeaderTableName(complementoSATDAL.BookName2);
                string tabledocsRels = service.GetHeaderTableName(complementoSATDAL.BookName3);

                List<CLS_gMaestraInfo> gMasestraInfoList = new List<CLS_gMaestraInfo>();
                // When the header book has no table name, the empty list created above is returned
                // without touching the database.
                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    StringBuilder sb = new StringBuilder();
                    sb.AppendLine(string.Format("( "));
                    sb.AppendLine(string.Format("SELECT GM.* "));
                    sb.AppendLine(string.Format("FROM {0} GM ", HeaderTableName));
                    // Because the WHERE clause tests a column of C, headers with no matching
                    // detail row are filtered out, and a header with several detail rows carrying
                    // the same UUID appears once per such row.
                    sb.AppendLine(string.Format("LEFT OUTER JOIN {0} C ON C.{1} = GM.{2} ", detailNameComprobanteSAT, "IdgMaestraSAT", "Num_doc"));
                    // A null UUID becomes an empty string, and each single quote is doubled so the
                    // value stays inside the literal, e.g. ab'c becomes 'ab''c'.
                    sb.AppendLine(string.Format("WHERE C.{0} = '{1}' ", "CfdiRelacionadoUUIDSAT", (UUID ?? string.Empty).Replace("'", "''")));
                    sb.AppendLine(string.Format(") "));
                    // Sorts the parenthesised result so the most recently billed document comes
                    // first in the returned list.
                    sb.AppendLine(string.Format("ORDER BY FechaFacturacionSAT DESC "));

                    // execute command
                    System.Data.DataTable dataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);
                    // Columns read without a guard (Num_doc, AnioSAT, the timbrado and facturacion
                    // dates, the three main amounts and TipoCambioSAT) must hold convertible
                    // values; a DBNull in one of them makes Convert throw, which ends the whole
                    // call through the catch below.
                    foreach (System.Data.DataRow row in dataTable.Rows)
                    {
                        CLS_gMaestraInfo gMaestraInfo = new CLS_gMaestraInfo();
                        gMaestraInfo.ID = Convert.ToInt32(row["Num_doc"]);

                        // Guarded columns use the same test as ValidField: DBNull or blank text
                        // leaves the property at whatever a new CLS_gMaestraInfo holds, so empty
                        // values in these columns never fail the row.
                        if (row["IdPDFSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["IdPDFSAT"])))
                            gMaestraInfo.IdPDF = Convert.ToInt32(row["IdPDFSAT"]);
                        if (row["AgrupacionIdSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["AgrupacionIdSAT"])))
                            gMaestraInfo.AgrupacionId = Convert.ToInt32(row["AgrupacionIdSAT"]);
                        gMaestraInfo.Año = Convert.ToInt32(row["AnioSAT"]);
                        // ToString on a DBNull yields an empty string instead of throwing, so
                        // these unguarded text columns tolerate nulls.
                        gMaestraInfo.Mes = row["MesSAT"].ToString();
                        if (row["CanceladoSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["CanceladoSAT"])))
                            gMaestraInfo.Cancelado = Convert.ToBoolean(row["CanceladoSAT"]);
                        gMaestraInfo.FechaTimbrado = Convert.ToDateTime(row["FechaTimbradoSAT"]);
                        gMaestraInfo.FechaFacturacion = Convert.ToDateTime(row["FechaFacturacionSAT"]);
                        gMaestraInfo.Origen = row["OrigenSAT"].ToString();
                        gMaestraInfo.uuid = row["UUIDSAT"].ToString();
                        gMaestraInfo.Serie = row["SerieSAT"].ToString();
                        gMaestraInfo.Folio = row["FolioSAT"].ToString();
                        gMaestraInfo.RFCEmisor = row["RFCEmisorSAT"].ToString();
                        gMaestraInfo.RFCReceptor = row["RFCReceptorSAT"].ToString();
                        gMaestraInfo.RazonSocialEmisor = row["RazonSocialEmisorSAT"].ToString();
                        gMaestraInfo.RazonSocialReceptor = row["RazonSocialReceptorSAT"].ToString();
                        gMaestraInfo.Subtotal = Convert.ToDouble(row["SubtotalSAT"]);
                        gMaestraInfo.Iva = Convert.ToDouble(row["IvaSAT"]);
                        gMaestraInfo.Total = Convert.ToDouble(row["TotalSAT"]);
                        gMaestraInfo.TipoComprobante = row["TipoComprobanteSAT"].ToString();
                        if (row["MonedaSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["MonedaSAT"])))
                            gMaestraInfo.Moneda = row["MonedaSAT"].ToString();
                        gMaestraInfo.TipoDeCambio = Convert.ToDouble(row["TipoCambioSAT"]);
                        if (row["InformacionSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["InformacionSAT"])))
                            gMaestraInfo.Informacion = row["InformacionSAT"].ToString();
                        if (row["IsValidSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["IsValidSAT"])))
                            gMaestraInfo.IsValid = Convert.ToBoolean(row["IsValidSAT"]);
                        if (row["ClaveNominaSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["ClaveNominaSAT"])))
                            gMaestraInfo.ClaveNomina = row["ClaveNominaSAT"].ToString();
                        if (row["TipoNominaSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["TipoNominaSAT"])))
                            gMaestraInfo.TipoNomina = row["TipoNominaSAT"].ToString();
                        if (row["PeriodicidadPagoSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["PeriodicidadPagoSAT"])))
                            gMaestraInfo.PeriodicidadPago = row["PeriodicidadPagoSAT"].ToString();
                        if (row["FechaPagoSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(row["FechaPagoSAT"].ToString()))
                            gMaestraInfo.FechaPago = Convert.ToDateTime(row["FechaPagoSAT"]);
                        if (row["PolizaGeneradaSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(row["PolizaGeneradaSAT"].ToString()))
                            gMaestraInfo.PolizaGenerada = Convert.ToBoolean(row["PolizaGeneradaSAT"]);
                        if (row["FechaGeneracionPolizaSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(row["FechaGeneracionPolizaSAT"].ToString()))
                            gMaestraInfo.FechaGeneracionPoliza = Convert.ToDateTime(row["FechaGeneracionPolizaSAT"]);
                        if (row["CanceladoContabilizadoSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["CanceladoContabilizadoSAT"])))
                            gMaestraInfo.CanceladoContabilizado = Convert.ToBoolean(row["CanceladoContabilizadoSAT"]);
                        if (row["AcuseCanceladoSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["AcuseCanceladoSAT"])))
                            gMaestraInfo.AcuseCancelado = row["AcuseCanceladoSAT"].ToString();
                        if (row["DescuentoSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["DescuentoSAT"])))
                            gMaestraInfo.Descuento = Convert.ToDouble(row["DescuentoSAT"]);
                        if (row["ISHPorcentajeSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["ISHPorcentajeSAT"])))
                            gMaestraInfo.ISHPorcentaje = Convert.ToDouble(row["ISHPorcentajeSAT"]);
                        if (row["ISHImporteSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["ISHImporteSAT"])))
                            gMaestraInfo.ISHImporte = Convert.ToDouble(row["ISHImporteSAT"]);
                        if (row["VersionSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["VersionSAT"])))
                            gMaestraInfo.Version = row["VersionSAT"].ToString();
                        if (row["FormaDePagoSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["FormaDePagoSAT"])))
                            gMaestraInfo.FormaDePago = row["FormaDePagoSAT"].ToString();
                        if (row["MetodoDePagoSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["MetodoDePagoSAT"])))
                            gMaestraInfo.MetodoDePago = row["MetodoDePagoSAT"].ToString();
                        if (row["EstatusSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["EstatusSAT"])))
                            gMaestraInfo.EstatusSAT = row["EstatusSAT"].ToString();
                        if (row["FechaIniSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["FechaIniSAT"])))
                            gMaestraInfo.FechaIniSAT = row["FechaIniSAT"].ToString();
                        if (row["FechaUltSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["FechaUltSAT"])))
                            gMaestraInfo.FechaUltSAT = row["FechaUltSAT"].ToString();
                        // MontoPago is read as decimal, while the other amounts are read as
                        // doubles.
                        if (row["MontoPagoSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["MontoPagoSAT"])))
                            gMaestraInfo.MontoPago = Convert.ToDecimal(row["MontoPagoSAT"]);
                        if (row["FechaCancelacionSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(row["FechaCancelacionSAT"].ToString()))
                            gMaestraInfo.FechaCancelacion = Convert.ToDateTime(row["FechaCancelacionSAT"]);
                        if (row["FechaCambioEstatusSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(row["FechaCambioEstatusSAT"].ToString()))
                            gMaestraInfo.FechaCambioEstatus = Convert.ToDateTime(row["FechaCambioEstatusSAT"]);
                        if (row["LugarExpedicionSAT"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["LugarExpedicionSAT"])))
                            gMaestraInfo.LugarExpedicion = row["LugarExpedicionSAT"].ToString();
                        if (row["ObservacionesSAT1"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["ObservacionesSAT1"])))
                            gMaestraInfo.Observaciones1 = row["ObservacionesSAT1"].ToString();
                        if (row["ObservacionesSAT2"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["ObservacionesSAT2"])))
                            gMaestraInfo.Observaciones2 = row["ObservacionesSAT2"].ToString();
                        if (row["ObservacionesSAT3"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["ObservacionesSAT3"])))
                            gMaestraInfo.Observaciones3 = row["ObservacionesSAT3"].ToString();
                        if (row["ObservacionesSAT4"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["ObservacionesSAT4"])))
                            gMaestraInfo.Observaciones4 = row["ObservacionesSAT4"].ToString();
                        if (row["ObservacionesSAT5"] != DBNull.Value && !String.IsNullOrWhiteSpace(Convert.ToString(row["ObservacionesSAT5"])))
                            gMaestraInfo.Observaciones5 = row["ObservacionesSAT5"].ToString();

                        gMasestraInfoList.Add(gMaestraInfo);
                    }
                }
                return gMasestraInfoList;
            }
            catch (Exception ex)
            {
                // Failures reach the caller as a plain Exception carrying only the original
                // message and no method prefix, unlike the two methods below.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Valida si el campo trae información.
        /// </summary>
        public bool ValidField(object row)
        {
            try
            {
                // Convert.ToString maps null to an empty string, so null, DBNull, "" and "   "
                // give false, while 0 or false give true because they print as "0" and "False".
                if (row != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row)))
                    return true;
                else
                    return false;
            }
            catch (Exception ex)
            {
                throw new Exception("ValidField: " + ex.Message);
            }
        }

        /// <summary>
        /// Overwrites AcuseCanceladoSAT on the header row whose Num_doc equals gMaestraInfo.ID; if
        /// the header table name is blank or no row matches, nothing changes and no error is
        /// raised.
        /// </summary>
        public void ActualizarAcuseSolicitudCancelacion(LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_gMaestraInfo gMaestraInfo)
        {
            try
            {
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA service = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                HeaderTableName = service.GetHeaderTableName(this.BookName);

                if (!String.IsNullOrWhiteSpace(HeaderTableName))
                {
                    StringBuilder sb = new StringBuilder();
                    sb.AppendLine("UPDATE " + HeaderTableName + " SET");
                    // Single quotes inside the acknowledgement are replaced with double-quote
                    // characters rather than doubled, so the stored text differs from the input
                    // wherever it had an apostrophe; a null AcuseCancelado throws here and is
                    // rewrapped by the catch.
                    sb.AppendLine(string.Format("{0} = '{1}' ", "AcuseCanceladoSAT", gMaestraInfo.AcuseCancelado.Replace("'", "\"")));
                    // ID is an int, so it is written as a bare number without quotes.
                    sb.AppendLine(string.Format("WHERE {0} = {1}", "Num_doc", gMaestraInfo.ID));
                    // execute command
                    PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sb.ToString(), ConnectionString);
                }
            }
            catch (Exception ex)
            {
                // The message prefix is ActualizarCancelacion, which is the text to look for when
                // tracing this method's failures.
                throw new Exception("ActualizarCancelacion: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns the TipoRelacionSAT of the most recently billed header whose own UUIDSAT equals
        /// UUID, or an empty string when the header table name is blank or no value comes back.
        /// </summary>
        public string GetRelationshipTypeRelatedDocument(string UUID)
        {
            try
            {
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA service = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                
                CLS_gComprobanteSAT_DAL comprobanteSAT_DAl = new CLS_gComprobanteSAT_DAL();
                string detailNameComprobanteSAT = service.GetHeaderTableName(comprobanteSAT_DAl.BookName.ToString());

                HeaderTableName = service.GetHeaderTableName(this.BookName);
                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    StringBuilder sb = new StringBuilder();
                    // ISNULL turns a missing detail row or a null relation type into '', so a
                    // matching header yields a string rather than a SQL null.
                    sb.AppendLine("SELECT  ISNULL(C.TipoRelacionSAT,'') As TipoRelacionSAT");
                    // Here the filter is on the header's own UUID, so the left join keeps headers
                    // that lack a detail row instead of dropping them.
                    sb.AppendLine("From  " + HeaderTableName + " GM LEFT OUTER JOIN " + detailNameComprobanteSAT + " C ON C.IdgMaestraSAT = GM.Num_doc ");
                    sb.AppendLine("WHERE  GM.UUIDSAT = '" + (UUID ?? string.Empty).Replace("'", "''") + "' ");
                    // The scalar call takes the first column of the first row, so with this
                    // ordering the newest billing date wins when several headers or detail rows
                    // match.
                    sb.AppendLine("ORDER BY  FechaFacturacionSAT DESC ");

                    // execute command
                    object result = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sb.ToString(), ConnectionString);
                    // Convert.ToString is enough because ISNULL already removed SQL nulls; a null
                    // result falls through to string.Empty.
                    if (result != null)
                        return Convert.ToString(result);
                }
                return string.Empty;
            }
            catch (Exception ex)
            {
                throw new Exception("GetRelationshipTypeRelatedDocument: " + ex.Message);
            }
        }
    }
}
