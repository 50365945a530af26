/*
 * Writes payroll (nómina 1.2) receipts to the database, one entry at a time, through Save5. For
 * each NominaEntity, Save5 adjusts the shared MaestraInfo and ComprobanteInfo objects and builds
 * one T-SQL batch inside a transaction with try/catch. The batch upserts the gMaestraSat row and
 * then the comprobante header. It replaces the header's detail lines and the tax rows, then
 * appends whatever BuildNomina12String returns. Each batch is run on its own. The first error
 * message returned stops the loop, while entries already run stay committed.
 */
using System;
using System.Text;
using System.Data.SqlClient;
using System.Data;
using System.Collections.Generic;

using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA;
using LORVAVEX.MINETRA.Satelites.Facturak.Entity;
using LORVAVEX.MINETRA.Satelites.Facturak.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2;
using CFDLib.Entities.Complementos.Nomina12;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        /// <summary>
        /// Puts a value into a T-SQL string literal by doubling each single quote, so O'Neil
        /// becomes O''Neil. The caller adds the surrounding quotes. The parameter is object, so a
        /// null string reaches Convert.ToString(object) and comes back as an empty string.
        /// </summary>
        private static string SqlText(object value)
        {
            return Convert.ToString(value).Replace("'", "''");
        }

        /// <summary>
        /// Returns an empty string when every payroll entry was written, or the first non-empty
        /// ErrorMessage produced by a batch. The result is always empty unless VersionNomina is
        /// exactly "1.2", because no other value writes anything. MaestraInfo, ComprobanteInfo and
        /// ComprobanteNomina are changed in place and reused for every entry, so a value set for
        /// one entry carries into the next unless it is overwritten.
        /// </summary>
        public string Save5(CLS_gMaestraInfo MaestraInfo, CLS_gComprobanteInfo ComprobanteInfo,
            List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados, List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos,
            string ImpuestosTrasladadosTableName, string ImpuestosRetenidosTableName, string ComprobanteHeaderTableName,
            string ComprobanteDetailTableName, List<NominaEntity> Nomina12 = null,
            string gReciboSATTablename = "", Comprobante ComprobanteNomina = null, string VersionNomina = null)
        {
            // Counts the entries already saved; it drives the uuid suffix given to the second and
            // later entries.
            int counter = 0;
            // Holds the caller's original uuid, so each suffix is built from it and not from the
            // suffixed value of the previous entry.
            string tuuid = string.Empty;

            // Any other version, including null, skips the loop and falls through to the
            // empty-string return.
            if (VersionNomina == "1.2")
            {
                tuuid = MaestraInfo.uuid;
                // Nomina12 is enumerated directly, so the caller must pass a list whenever
                // VersionNomina is "1.2".
                foreach (NominaEntity Nomina in Nomina12)
                {
                    #region query escritura
                    // A new batch is built per entry, so each entry runs in its own transaction
                    // and has its own set of T-SQL variables.
                    StringBuilder str = new StringBuilder();
                     
                    // T-SQL variables live for the whole batch, so every statement appended later,
                    // including the text from BuildNomina12String, can read and assign these.
                    str.AppendLine("declare @BookId_gRecibo numeric(9,0)");
                    str.AppendLine("declare @IdgRecibo numeric(9,0)");
                    str.AppendLine("declare @BookComprobante numeric(9,0)");

                    // Declared variables start as NULL. The later "> 0" tests are false for NULL,
                    // so a lookup that finds no row sends control to the insert branch.
                    str.AppendLine("declare @IdMaestra numeric(9,0); declare @Id numeric(9,0); declare @BookId numeric(9,0); declare @IdComprobante numeric(9,0); declare @cve_enc numeric(9,0); ");
                    // Every statement up to "commit tran" runs inside this transaction and TRY
                    // block, so any runtime error jumps to the CATCH block and everything this
                    // entry wrote is rolled back.
                    str.AppendLine("begin tran");
                    str.AppendLine("begin try");

                    // The first entry keeps the uuid as given. Entry two gets "<uuid>-1", entry
                    // three "<uuid>-2", and so on, so that the lookups by uuid find a distinct row
                    // for each payroll entry.
                    if (counter > 0)
                    {
                        MaestraInfo.uuid = string.Format("{0}-{1}", tuuid, counter);
                        // The header lookup and insert use ComprobanteInfo.UUID. On the first
                        // entry that value is whatever the caller passed, because it is only
                        // overwritten from the second entry on.
                        ComprobanteInfo.UUID = MaestraInfo.uuid;
                    }

                    #region Limpiar objetos void
                    // Replaces null text fields with empty strings, so each text column is written
                    // as an empty literal ''.
                    MaestraInfo.RazonSocialEmisor = MaestraInfo.RazonSocialEmisor != null ? MaestraInfo.RazonSocialEmisor : "";
                    MaestraInfo.RazonSocialReceptor = MaestraInfo.RazonSocialReceptor != null ? MaestraInfo.RazonSocialReceptor : "";
                    MaestraInfo.Serie = MaestraInfo.Serie != null ? MaestraInfo.Serie : "";
                    MaestraInfo.Folio = MaestraInfo.Folio != null ? MaestraInfo.Folio : "";
                    MaestraInfo.Informacion = MaestraInfo.Informacion != null ? MaestraInfo.Informacion : "";

                    MaestraInfo.AcuseCancelado = !string.IsNullOrEmpty(MaestraInfo.AcuseCancelado) ? MaestraInfo.AcuseCancelado : "";
                    MaestraInfo.ClaveNomina = MaestraInfo.ClaveNomina != null ? MaestraInfo.ClaveNomina : "";
                    MaestraInfo.TipoNomina = MaestraInfo.TipoNomina != null ? MaestraInfo.TipoNomina : "";
                    MaestraInfo.PeriodicidadPago = MaestraInfo.PeriodicidadPago != null ? MaestraInfo.PeriodicidadPago : "";
                    #endregion
                    // Amounts come from the payroll totals, not from the CFDI. For example,
                    // TotalPercepciones 1000, TotalOtrosPagos 200 and TotalDeducciones 150 give
                    // Subtotal 1200, Descuento 150 and Total 1050.
                    MaestraInfo.Subtotal = Convert.ToDouble(Nomina.TotalPercepciones + Nomina.TotalOtrosPagos);
                    MaestraInfo.Descuento = Convert.ToDouble(Nomina.TotalDeducciones);
                    MaestraInfo.Total = Convert.ToDouble(Nomina.TotalPercepciones + Nomina.TotalOtrosPagos - Nomina.TotalDeducciones);

                    // Payment date, periodicity, payroll type and ClaveNomina are only refreshed
                    // for 1.2 entries with a receptor. Otherwise they keep the values from the
                    // caller or from the previous entry.
                    if (Nomina.Receptor != null && Nomina.Version == "1.2")
                    {
                        MaestraInfo.FechaPago = Nomina.FechaPago;
                        MaestraInfo.PeriodicidadPago = Nomina.Receptor.PeriodicidadPago;
                        // Reads the first detail line, so ComprobanteInfo.Detalle must hold at
                        // least one item when this branch runs.
                        MaestraInfo.TipoNomina = ComprobanteInfo.Detalle[0].Descripcion;
                        // The key is the receptor RFC, employee number, start and end dates as
                        // yyyyMMdd, the uuid without hyphens and the payroll type without spaces,
                        // joined with no separator. A suffixed uuid such as "ABC-1" contributes
                        // "ABC1", so each entry gets its own key.
                        MaestraInfo.ClaveNomina = string.Format("{0}{1}{2}{3}{4}{5}", MaestraInfo.RFCReceptor,
                                        Nomina.Receptor.NumEmpleado, Nomina.FechaInicialPago.ToString("yyyyMMdd"), Nomina.FechaFinalPago.ToString("yyyyMMdd"),
                                        MaestraInfo.uuid.Replace("-", ""), MaestraInfo.TipoNomina.Replace(" ", ""));
                    }
                    // The pattern's hour is "H", so hour 9 is written as "9" and not "09".
                    string edmftim = MaestraInfo.FechaPago.ToString("yyyy-MM-dd H:mm:ss");
                    // A FechaPago in year 1 is taken as unset, which is what an unassigned
                    // DateTime holds. It is written as the bare NULL keyword, otherwise as a
                    // quoted literal, so edmftim is inserted without extra quotes in both
                    // statements.
                    edmftim = MaestraInfo.FechaPago.Year == 1 ? "NULL" : string.Format("'{0}'", edmftim);

                    // Supplies the gMaestraSat column names used by both the UPDATE and the INSERT
                    // below.
                    CLS_gMaestraSATFieldNames MaestraSATFieldNames = new CLS_gMaestraSATFieldNames();

                    // Matches on origin, comprobante type and uuid, and only counts rows with a
                    // positive num_doc. If nothing matches, @IdMaestra stays NULL and the INSERT
                    // branch runs.
                    str.AppendLine(string.Format("select @IdMaestra = isnull(num_doc, 0) from gmaestraSAT where OrigenSAT = '{0}' and TipoComprobanteSAT = '{1}' and uuidSAT = '{2}' and num_doc > 0", SqlText(MaestraInfo.Origen), SqlText(MaestraInfo.TipoComprobante), SqlText(MaestraInfo.uuid)));
                    str.AppendLine("if (@IdMaestra > 0)");
                    str.AppendLine("begin");
                    // Existing row: every mapped column is overwritten with the current
                    // MaestraInfo values, so a re-save replaces the earlier data.
                    str.AppendLine(" UPDATE gMaestraSat SET ");
                    str.Append(MaestraSATFieldNames.FechaTimbrado + " = '" + MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss") + "',");
                    str.Append(MaestraSATFieldNames.Folio + " = '" + SqlText(MaestraInfo.Folio) + "',");
                    str.Append(MaestraSATFieldNames.Origen + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.Origen) + "',");
                    str.Append(MaestraSATFieldNames.IdPDF + " = " + MaestraInfo.IdPDF + ",");
                    str.Append(MaestraSATFieldNames.RazonSocialEmisor + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor) + "',");
                    str.Append(MaestraSATFieldNames.RazonSocialReceptor + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor) + "',");
                    str.Append(MaestraSATFieldNames.RFCEmisor + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.RFCEmisor) + "',");
                    str.Append(MaestraSATFieldNames.RFCReceptor + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.RFCReceptor) + "',");
                    str.Append(MaestraSATFieldNames.Serie + " = '" + SqlText(MaestraInfo.Serie) + "',");
                    str.Append(MaestraSATFieldNames.Subtotal + " = " + MaestraInfo.Subtotal + ",");
                    str.Append(MaestraSATFieldNames.Total + " = " + MaestraInfo.Total + ",");
                    str.Append(MaestraSATFieldNames.TipoComprobante + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.TipoComprobante) + "',");
                    str.Append(MaestraSATFieldNames.AgrupacionId + " = " + MaestraInfo.AgrupacionId + ",");
                    str.Append(MaestraSATFieldNames.Año + " = " + MaestraInfo.Año + ",");
                    str.Append(MaestraSATFieldNames.Mes + " = '" + SqlText(MaestraInfo.Mes) + "',");
                    str.Append(MaestraSATFieldNames.Cancelado + string.Format(" = {0}", (MaestraInfo.Cancelado ? "1" : "0")) + ",");
                    str.Append(MaestraSATFieldNames.Moneda + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.Moneda) + "',");
                    str.Append(MaestraSATFieldNames.TipoDeCambio + " = " + MaestraInfo.TipoDeCambio + ",");
                    str.Append(MaestraSATFieldNames.Informacion + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.Informacion) + "',");
                    str.Append(MaestraSATFieldNames.IsValid + string.Format(" = {0}", (MaestraInfo.IsValid ? "1" : "0")) + ",");
                    str.Append(MaestraSATFieldNames.ClaveNomina + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)) + "',");
                    str.Append(MaestraSATFieldNames.TipoNomina + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)) + "',");
                    str.Append(MaestraSATFieldNames.PeriodicidadPago + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)) + "',");
                    str.Append(MaestraSATFieldNames.FechaPago + " = " + edmftim + ",");
                    str.Append(MaestraSATFieldNames.FechaFacturacion + " = '" + MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss") + "',");
                    str.Append(MaestraSATFieldNames.CanceladoContabilizado + string.Format(" = {0}", (MaestraInfo.CanceladoContabilizado ? "1" : "0")) + ",");
                    str.Append(MaestraSATFieldNames.AcuseCancelado + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.AcuseCancelado) + "',");
                    str.Append(MaestraSATFieldNames.Iva + " = " + MaestraInfo.Iva + ",");
                    str.Append(MaestraSATFieldNames.uuid + " = '" + SqlText(MaestraInfo.uuid) + "',");
                    str.Append(MaestraSATFieldNames.Descuento + " = " + MaestraInfo.Descuento + ",");
                    str.Append(MaestraSATFieldNames.ISHPorcentaje + " = " + MaestraInfo.ISHPorcentaje + ",");
                    str.Append(MaestraSATFieldNames.ISHImporte + " = " + MaestraInfo.ISHImporte + ",");
                    str.Append(MaestraSATFieldNames.VersionCFDI + " = '" + SqlText(MaestraInfo.VersionCFDI) + "',");
                    str.Append(MaestraSATFieldNames.FormaDePago + " = '" + SqlText(MaestraInfo.FormaDePago) + "',");
                    str.Append(MaestraSATFieldNames.MetodoDePago + " = '" + SqlText(MaestraInfo.MetodoDePago) + "',");
                    str.Append(MaestraSATFieldNames.LugarExpedicion + " = '" + SqlText(MaestraInfo.LugarExpedicion) + "',");
                    str.Append(MaestraSATFieldNames.XML + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.XML) + "',");
                    // The change timestamp comes from the client clock via DateTime.Now, and the
                    // user from GLOBAL.gUsuario.Iniciales. It is the last SET item, so it has no
                    // trailing comma.
                    str.Append("FHA_CAMBIO='" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "', ULTIMOUSR='" + LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales + "'");
                    // The UPDATE targets rows by uuid alone, even though the lookup above also
                    // used origin and type.
                    str.AppendLine("WHERE " + MaestraSATFieldNames.uuid + "='" + SqlText(MaestraInfo.uuid) + "'");
                    str.AppendLine("end");
                    str.AppendLine("else");
                    str.AppendLine("begin");
                    // Reads the current folio of this class's book (BookName) as the new document
                    // number. UPDLOCK and HOLDLOCK keep the counter row locked until the
                    // transaction ends, so another batch reading the same book waits until this
                    // one commits or rolls back.
                    str.AppendLine(string.Format("select @BookId = cve_bloq, @IdMaestra = FOL_ACT from dbconf_bloq with (updlock, holdlock) where des_bloq = '{0}' and estatus = 'A'", BookName));
                    // The column list and the VALUES list must stay in the same order. A column
                    // added to one must be added at the same position in the other.
                    str.AppendLine("INSERT INTO gMaestraSat ( ");
                    str.Append(MaestraSATFieldNames.FechaTimbrado + "," + MaestraSATFieldNames.Folio + "," + MaestraSATFieldNames.Origen + "," + MaestraSATFieldNames.IdPDF + "," + MaestraSATFieldNames.RazonSocialEmisor + ",");
                    str.Append(MaestraSATFieldNames.RazonSocialReceptor + "," + MaestraSATFieldNames.RFCEmisor + "," + MaestraSATFieldNames.RFCReceptor + "," + MaestraSATFieldNames.Serie + "," + MaestraSATFieldNames.Subtotal + ",");
                    str.Append(MaestraSATFieldNames.Total + "," + MaestraSATFieldNames.uuid + "," + MaestraSATFieldNames.XML + "," + MaestraSATFieldNames.TipoComprobante + "," + MaestraSATFieldNames.AgrupacionId + ",");
                    str.Append(MaestraSATFieldNames.Año + "," + MaestraSATFieldNames.Mes + "," + MaestraSATFieldNames.Cancelado + "," + MaestraSATFieldNames.Moneda + "," + MaestraSATFieldNames.TipoDeCambio + ",");
                    str.Append(MaestraSATFieldNames.Informacion + "," + MaestraSATFieldNames.IsValid + "," + MaestraSATFieldNames.ClaveNomina + "," + MaestraSATFieldNames.TipoNomina + "," + MaestraSATFieldNames.PeriodicidadPago + ",");
                    str.Append(MaestraSATFieldNames.FechaPago + "," + MaestraSATFieldNames.FechaFacturacion + "," + MaestraSATFieldNames.CanceladoContabilizado + "," + MaestraSATFieldNames.AcuseCancelado + "," + MaestraSATFieldNames.Descuento + "," + MaestraSATFieldNames.ISHPorcentaje + "," + MaestraSATFieldNames.ISHImporte + "," + MaestraSATFieldNames.Iva + "," + MaestraSATFieldNames.VersionCFDI + "," + MaestraSATFieldNames.FormaDePago + "," + MaestraSATFieldNames.MetodoDePago + "," + MaestraSATFieldNames.LugarExpedicion + ",");
                    // CVE_BLOQ and NUM_DOC take the book id and folio just read. The parent fields
                    // are fixed at 0.
                    str.Append("CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,NUM_DOC");
                    str.AppendLine(")VALUES(");
                    str.Append("'" + MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss") + "'" + ",'" + SqlText(MaestraInfo.Folio) + "','" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.Origen) + "'," + MaestraInfo.IdPDF + ",'" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor) + "',");
                    str.Append("'" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor) + "','" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.RFCEmisor) + "'");
                    str.Append(",'" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.RFCReceptor) + "','" + SqlText(MaestraInfo.Serie) + "'," + MaestraInfo.Subtotal + ",");
                    str.Append(MaestraInfo.Total + ",'" + SqlText(MaestraInfo.uuid) + "','" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.XML) + "','" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.TipoComprobante) + "'," + MaestraInfo.AgrupacionId + ",");
                    str.Append(MaestraInfo.Año + ",'" + SqlText(MaestraInfo.Mes) + "'," + ((MaestraInfo.Cancelado) ? "1" : "0") + ",'" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.Moneda) + "'," + MaestraInfo.TipoDeCambio + ",");
                    str.Append("'" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.Informacion) + "'" + "," + ((MaestraInfo.IsValid) ? "1" : "0") + ",'" + LORVAVEX.EVRERA.Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)) + "'" + ",'" + LORVAVEX.EVRERA.Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)) + "'" + ",'" + LORVAVEX.EVRERA.Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)) + "',");
                    str.Append(edmftim + ",'" + MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss") + "'" + "," + ((MaestraInfo.CanceladoContabilizado) ? "1" : "0") + ",'" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.AcuseCancelado) + "'" + "," + MaestraInfo.Descuento + "," + MaestraInfo.ISHPorcentaje + "," + MaestraInfo.ISHImporte + "," + MaestraInfo.Iva + ",'" + SqlText(MaestraInfo.VersionCFDI) + "','" + SqlText(MaestraInfo.FormaDePago) + "','" + SqlText(MaestraInfo.MetodoDePago) + "','" + SqlText(MaestraInfo.LugarExpedicion) + "',");
                    // @IdMaestra now holds the folio read above, and later statements use it as
                    // the master id.
                    str.Append("@BookId,'" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "','" + LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales + "',0,0,@IdMaestra");
                    str.AppendLine(")");

                    // Advances the folio only after the insert used it. If FOL_ACT was 57, the new
                    // row gets NUM_DOC 57 and the counter becomes 58.
                    str.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");

                    str.AppendLine("end");

                    // Looks up the header by UUID in the caller-supplied table. When found, it
                    // also loads @cve_enc and @BookId from that row, and the detail inserts reuse
                    // them.
                    str.AppendLine(string.Format(
                        "select @IdComprobante = num_doc, @cve_enc = cve_enc, @BookId = cve_bloq from {0} where uuidSAT = '{1}' and num_doc > 0", ComprobanteHeaderTableName, SqlText(ComprobanteInfo.UUID)));
                    str.AppendLine("if (@IdComprobante > 0)");
                    str.AppendLine("begin");

                    // The header change time uses the server's getdate(), unlike the gMaestraSat
                    // statements, which use the client clock.
                    str.AppendLine(string.Format( "update {0} set fha_cambio = getdate(), ultimousr = '{1}',",
                        ComprobanteHeaderTableName, LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales));
                    str.Append(string.Format("{0} = '{1}', ", "CantidadConLetraSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra)));
                    str.Append(string.Format("{0} = '{1}', ", "CondicionesDePagoSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago)));
                    // Written as a quoted literal, so SQL Server converts it to the column's type.
                    str.Append(string.Format("{0} = '{1}', ", "DescuentoSAT", ComprobanteInfo.Descuento));
                    str.Append(string.Format("{0} = '{1}', ", "EmisorCalleSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorCalle)));
                    str.Append(string.Format("{0} = '{1}', ", "EmisorCodigoPostalSAT",
                        SqlText(ComprobanteInfo.EmisorCodigoPostal)));
                    str.Append(string.Format("{0} = '{1}', ", "EmisorColoniaSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorColonia)));
                    str.Append(string.Format("{0} = '{1}', ", "EmisorEstadoSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorEstado)));
                    str.Append(string.Format("{0} = '{1}', ", "EmisorMunicipioSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio)));
                    str.Append(string.Format("{0} = '{1}', ", "EmisorNoExteriorSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior)));
                    str.Append(string.Format("{0} = '{1}', ", "EmisorPaisSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorPais)));
                    str.Append(string.Format("{0} = '{1}', ", "EmisorRazonSocialSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial)));
                    str.Append(string.Format("{0} = '{1}', ", "EmisorRFCSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorRFC)));
                    // The header stores the stamp date as MM/dd/yyyy with a 24-hour time, a
                    // different layout from the yyyy-MM-dd used for gMaestraSat.
                    str.Append(string.Format("{0} = '{1}', ", "FechaTimbradoSAT",
                        ComprobanteInfo.FechaTimbrado.ToString("MM/dd/yyyy HH:mm:ss")));
                    str.Append(string.Format("{0} = '{1}', ", "FolioSAT", SqlText(ComprobanteInfo.Folio)));
                    str.Append(string.Format("{0} = '{1}', ", "FormaDePagoSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.FormaDePago)));
                    // Links the header to the gMaestraSat row, whether that row was just updated
                    // or just inserted.
                    str.Append(string.Format("{0} = @IdMaestra, ", "IdgMaestraSAT"));
                    str.Append(string.Format("{0} = {1}, ", "IvaSAT", ComprobanteInfo.Iva));
                    str.Append(string.Format("{0} = '{1}', ", "SATNoCertificadoSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT)));
                    str.Append(string.Format("{0} = '{1}', ", "ReceptorCalleSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle)));
                    str.Append(string.Format("{0} = '{1}', ", "ReceptorCodigoPostalSAT",
                        SqlText(ComprobanteInfo.ReceptorCodigoPostal)));
                    str.Append(string.Format("{0} = '{1}', ", "ReceptorColoniaSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia)));
                    str.Append(string.Format("{0} = '{1}', ", "ReceptorEstadoSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado)));
                    str.Append(string.Format("{0} = '{1}', ", "ReceptorMunicipioSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio)));
                    str.Append(string.Format("{0} = '{1}', ", "ReceptorNoExteriorSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior)));
                    str.Append(string.Format("{0} = '{1}', ", "ReceptorPaisSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorPais)));
                    str.Append(string.Format("{0} = '{1}', ", "ReceptorRazonSocialSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial)));
                    str.Append(string.Format("{0} = '{1}', ", "ReceptorRFCSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC)));
                    str.Append(string.Format("{0} = '{1}', ", "SelloCFDSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.SelloCFD)));
                    str.Append(string.Format("{0} = '{1}', ", "SATSelloSAT",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.SelloSAT)));
                    str.Append(string.Format("{0} = '{1}', ", "SerieSAT", SqlText(ComprobanteInfo.Serie)));
                    str.Append(string.Format("{0} = {1}, ", "SubtotalSAT",
                        ComprobanteInfo.Subtotal));
                    str.Append(string.Format("{0} = {1}, ", "TotalSAT", ComprobanteInfo.Total));
                    str.Append(string.Format("{0} = '{1}', ", "ConfirmacionSAT",
                        SqlText(ComprobanteInfo.Confirmacion)));
                    str.Append(string.Format("{0} = '{1}', ", "TipoRelacionSAT",
                        SqlText(ComprobanteInfo.CfdiRelacionadoTipoRelacion)));
                    str.Append(string.Format("{0} = '{1}', ", "CfdiRelacionadoUUIDSAT",
                        SqlText(ComprobanteInfo.CfdiRelacionadoUUID)));
                    str.Append(string.Format("{0} = '{1}', ", "ReceptorResidenciafiscalSAT",
                        SqlText(ComprobanteInfo.ReceptorResidenciafiscal)));
                    str.Append(string.Format("{0} = '{1}', ", "ReceptorNumRegIdTribSAT",
                        SqlText(ComprobanteInfo.ReceptorNumregidtrib)));
                    // Last SET item, so it has no trailing comma before the WHERE.
                    str.Append(string.Format("{0} = '{1}' ", "ReceptorUsoCFDISAT",
                        SqlText(ComprobanteInfo.ReceptorUsoCFDI)));
                    str.AppendLine(string.Format("where {0} = @IdComprobante; ", "Num_Doc"));
                    str.AppendLine("end");
                    str.AppendLine("else");
                    str.AppendLine("begin");
                    // New header: takes its number from the "gComprobanteSATENC" book. This read
                    // has no lock hints, unlike the gMaestraSat one.
                    str.AppendLine(string.Format("select @BookId = cve_bloq, @IdComprobante = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "gComprobanteSATENC"));
                    // CONT_ENC is fixed at 1. The column order must match the values appended from
                    // the next statement onward.
                    str.AppendLine(string.Format("insert into {0} (CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,",
                        ComprobanteHeaderTableName));
                    str.Append(string.Format("{0},{1},{2},", "CantidadConLetraSAT",
                        "CondicionesDePagoSAT", "DescuentoSAT"));
                    str.Append(string.Format("{0},{1},{2},", "EmisorCalleSAT",
                        "EmisorCodigoPostalSAT", "EmisorColoniaSAT"));
                    str.Append(string.Format("{0},{1},{2},", "EmisorEstadoSAT",
                        "EmisorMunicipioSAT", "EmisorNoExteriorSAT"));
                    str.Append(string.Format("{0},{1},{2},", "EmisorPaisSAT",
                        "EmisorRazonSocialSAT", "EmisorRFCSAT"));
                    str.Append(string.Format("{0},{1},{2},", "FechaTimbradoSAT",
                        "FolioSAT", "FormaDePagoSAT"));
                    str.Append(string.Format("{0},{1},{2},", "IdgMaestraSAT",
                        "IvaSAT", "SATNoCertificadoSAT"));
                    str.Append(string.Format("{0},{1},{2},", "ReceptorCalleSAT",
                        "ReceptorCodigoPostalSAT",
                        "ReceptorColoniaSAT"));
                    str.Append(string.Format("{0},{1},{2},", "ReceptorEstadoSAT",
                        "ReceptorMunicipioSAT",
                        "ReceptorNoExteriorSAT"));
                    str.Append(string.Format("{0},{1},{2},", "ReceptorPaisSAT",
                        "ReceptorRazonSocialSAT", "ReceptorRFCSAT"));
                    str.Append(string.Format("{0},{1},{2},", "SelloCFDSAT",
                        "SATSelloSAT", "SerieSAT"));
                    str.Append(string.Format("{0},{1},{2},", "SubtotalSAT",
                        "TotalSAT", "UUIDSAT"));
                    str.Append(string.Format("{0},{1},{2},", "ConfirmacionSAT",
                        "TipoRelacionSAT", "CfdiRelacionadoUUIDSAT"));
                    str.Append(string.Format("{0},{1},{2})", "ReceptorResidenciafiscalSAT",
                        "ReceptorNumRegIdTribSAT", "ReceptorUsoCFDISAT"));
                    // Values begin with the book id and folio read just above and the server time
                    // from getdate().
                    str.AppendLine(string.Format("values(@BookId,@IdComprobante,getdate(),'{0}',1,",
                        LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales));
                    str.Append(string.Format("'{0}','{1}',{2},",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra),
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago), ComprobanteInfo.Descuento));
                    str.Append(string.Format("'{0}','{1}','{2}',",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorCalle), SqlText(ComprobanteInfo.EmisorCodigoPostal),
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorColonia)));
                    str.Append(string.Format("'{0}','{1}','{2}',",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorEstado),
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio),
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior)));
                    str.Append(string.Format("'{0}','{1}','{2}',", LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorPais),
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial),
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorRFC)));
                    str.Append(string.Format("'{0}','{1}','{2}',", ComprobanteInfo.FechaTimbrado.ToString("MM/dd/yyyy HH:mm:ss"),
                        SqlText(ComprobanteInfo.Folio), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.FormaDePago)));
                    // The header again points to the master id through @IdMaestra.
                    str.Append(string.Format("@IdMaestra,{0},'{1}',", ComprobanteInfo.Iva,
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT)));
                    str.Append(string.Format("'{0}','{1}','{2}',", LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle),
                        SqlText(ComprobanteInfo.ReceptorCodigoPostal), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia)));
                    str.Append(string.Format("'{0}','{1}','{2}',",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado),
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio),
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior)));
                    str.Append(string.Format("'{0}','{1}','{2}',",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorPais),
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial),
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC)));
                    str.Append(string.Format("'{0}','{1}','{2}',", LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.SelloCFD),
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.SelloSAT), SqlText(ComprobanteInfo.Serie)));
                    // The UUID written here is the same value used for the lookup, which keeps a
                    // later save of the same entry on the update path.
                    str.Append(string.Format("{0},{1},'{2}',", ComprobanteInfo.Subtotal, ComprobanteInfo.Total,
                        SqlText(ComprobanteInfo.UUID)));
                    str.Append(string.Format("'{0}','{1}','{2}',", LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.Confirmacion),
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion),
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID)));
                    str.Append(string.Format("'{0}','{1}','{2}');",
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal),
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorNumregidtrib),
                        LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorUsoCFDI)));
                    // The new header's identity value becomes @cve_enc, which each detail row uses
                    // as its parent key. On the update path @cve_enc comes from the existing row
                    // instead.
                    str.AppendLine("select @cve_enc = scope_identity();");
                    // Advances the header book only on the insert path. The update path reuses the
                    // header's existing number.
                    str.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
                    str.AppendLine("end");
                    
                    // Detail lines are replaced, not merged. All rows under the header's Num_Doc
                    // are deleted first, so a re-save leaves only the current
                    // ComprobanteInfo.Detalle.
                    str.AppendLine(string.Format("delete {0} where {1} = @IdComprobante", ComprobanteDetailTableName, "Num_Doc"));
                    // A null or empty detail list leaves the header with no detail rows after the
                    // delete above.
                    if (ComprobanteInfo.Detalle != null && ComprobanteInfo.Detalle.Count > 0)
                    {
                        foreach (CLS_gComprobanteDetalleInfo item in ComprobanteInfo.Detalle)
                        {
                            // Each detail row uses the header's book, @cve_enc and @IdComprobante.
                            // CONT_DET is always 1.
                            str.AppendLine(string.Format("insert into {0}(CVE_BLOQ,CVE_ENC,NUM_DOC,FHA_ALTA,USUARIO,CONT_DET,",
                                ComprobanteDetailTableName));
                            str.Append(string.Format("{0},{1},", "Cantidad",
                                "Descripcion"));
                            str.Append(string.Format("{0},{1},{2},", "Importe",
                                "noIdentificacion", "unidad"));
                            str.Append(string.Format("{0},", "valorUnitario"));
                            str.Append(string.Format("{0},{1},{2},", "ClaveProducto",
                                "ClaveProdServ", "ClaveUnidad"));
                            str.Append(string.Format("{0},{1},{2},", "DescuentoConcepto",
                                "TrasladoBase", "TrasladoImpuesto"));
                            str.Append(string.Format("{0},{1},{2},",
                                "TrasladoTipoFactor",
                                "TrasladoTasaoCuota",
                                "TrasladoImporte"));
                            str.Append(string.Format("{0},{1},{2},", "RetencionBase",
                                "RetencionImpuesto",
                                "RetencionTipoFactor"));
                            str.Append(string.Format("{0},{1})", "RetencionTasaoCuota",
                                "RetencionImporte"));

                            str.AppendLine(string.Format("values(@BookId,@cve_enc,@IdComprobante,getdate(),'{0}',1,",
                                LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales));
                            str.Append(string.Format("{0},'{1}',", item.Cantidad,LORVAVEX.EVRERA.Funciones.sqlEscape(item.Descripcion)));
                            // An empty or null NoIdentificacion is stored as "Sin clasificar".
                            str.Append(string.Format("{0},'{1}','{2}',", item.Importe, !string.IsNullOrEmpty(item.NoIdentificacion) ? LORVAVEX.EVRERA.Funciones.sqlEscape(item.NoIdentificacion) : "Sin clasificar", SqlText(item.Unidad)));
                            str.Append(string.Format("{0},", item.valorUnitario));
                            str.Append(
                                string.Format("'{0}','{1}','{2}',", SqlText(item.Clave), SqlText(item.ClaveProdServ),
                                    SqlText(item.ClaveUnidad)));
                            // Per-line transfer and withholding data follow. Numbers go in
                            // unquoted and the tax codes and factor types as quoted text.
                            str.Append(string.Format("{0},{1},'{2}',", item.DescuentoC, item.Tras_Base, SqlText(item.Tras_Impuesto)));
                            str.Append(string.Format("'{0}',{1},{2},", SqlText(item.Tras_TipoFactor), item.Tras_TasaoCuota,
                                item.Tras_Importe));
                            str.Append(string.Format("{0},'{1}','{2}',", item.Ret_Base, SqlText(item.Ret_Impuesto),
                                SqlText(item.Ret_TipoFactor)));
                            str.Append(string.Format("{0},{1});", item.Ret_TasaoCuota, item.Ret_Importe));
                        }
                    }

                    
                    // Tax rows are keyed by the master id and deleted first, so each save leaves
                    // exactly the lists passed in.
                    str.AppendLine("DELETE FROM " + ImpuestosTrasladadosTableName + " WHERE IDCOMPROBANTE=@IdMaestra");
                        str.AppendLine("DELETE FROM " + ImpuestosRetenidosTableName + " WHERE IDCOMPROBANTE=@IdMaestra");

                        // The same ImpuestosTrasladados list is written for every payroll entry,
                        // each time under that entry's own @IdMaestra.
                        foreach (CLS_ImpuestosTrasladosInfo item in ImpuestosTrasladados)
                        {
                            // Each tax row reads the "Aud_ImpuestosTraslados" folio and increments
                            // it right after its insert. If FOL_ACT was 40, two rows get NUM_DOC
                            // 40 and 41 and the counter ends at 42.
                            str.AppendLine(string.Format("select @BookId = cve_bloq, @Id = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "Aud_ImpuestosTraslados"));

                            str.AppendLine("INSERT INTO " + ImpuestosTrasladadosTableName + "(");
                            str.Append("IdComprobante,");
                            str.Append("impuesto,");
                            str.Append("tasa,");
                            str.Append("importe,");
                            str.Append("NUM_DOC,CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,CONT_ENC");
                            str.AppendLine(") VALUES (");
                            str.Append("@IdMaestra,'" + SqlText(item.impuesto) + "'," + item.tasa + "," + item.importe + ",");
                            str.Append("@Id,@BookId,'" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "','" + LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales + "',0,0,1");
                            str.Append(")");
                            str.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
                        }

                        // Withholdings follow the same read, insert and increment pattern on the
                        // "Aud_ImpuestosRetenciones" book, with no rate column.
                        foreach (CLS_ImpuestosRetencionesInfo item in ImpuestosRetenidos)
                        {
                            str.AppendLine(string.Format("select @BookId = cve_bloq, @Id = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "Aud_ImpuestosRetenciones"));

                            str.AppendLine("INSERT INTO " + ImpuestosRetenidosTableName + "(");
                            str.AppendLine("IdComprobante,");
                            str.AppendLine("impuesto,");
                            str.AppendLine("importe,");
                            str.AppendLine("NUM_DOC,CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,CONT_ENC");
                            str.AppendLine(") VALUES (");
                            str.AppendLine("@IdMaestra,'" + SqlText(item.impuesto) + "'," + item.importe + ",");
                            str.AppendLine("@Id,@BookId,'" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "','" + LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales + "',0,0,1");
                            str.AppendLine(")");
                            str.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
                        }


                        #region nomina12
                        // Any exception while building the payroll text is rethrown with a
                        // "Nómina:" prefix. The batch for this entry is then never executed, but
                        // entries already run stay committed.
                        try
                        {
                            // Same condition as the field refresh above, so the payroll detail
                            // text is only added for 1.2 entries with a receptor.
                            if (Nomina.Receptor != null && Nomina.Version == "1.2")
                            {
                               
                                // ComprobanteNomina must be non-null here. Its totals are set from
                                // the payroll figures before the builder reads it, using the same
                                // sums as MaestraInfo above.
                                ComprobanteNomina.total = (Nomina.TotalPercepciones + Nomina.TotalOtrosPagos) - Nomina.TotalDeducciones;
                                ComprobanteNomina.subTotal = Nomina.TotalPercepciones + Nomina.TotalOtrosPagos;
                                // The returned text is added to this same batch, so it runs inside
                                // the transaction and can use the variables declared at the top.
                                string nomina12str = BuildNomina12String(MaestraInfo, ComprobanteHeaderTableName, Nomina, gReciboSATTablename, ComprobanteNomina);
                                str.AppendLine(nomina12str);
                            }
                        }
                        catch (Exception ex)
                        {
                            throw new Exception("Nómina:" + ex.Message);
                        }
                        #endregion

                    // Reached only when nothing failed. ERROR_MESSAGE() is NULL outside a CATCH
                    // block, so ISNULL gives an empty ErrorMessage, which the caller reads as
                    // success.
                    str.AppendLine("SELECT ISNULL(ERROR_MESSAGE(),'') AS ErrorMessage");

                    str.AppendLine("commit tran");
                    str.AppendLine("end try");

                    str.AppendLine("begin catch");
                    // On failure the message is selected before the rollback, so the result table
                    // still holds a row with the error text. The rollback also undoes every folio
                    // increment made by this entry.
                    str.AppendLine("SELECT ERROR_MESSAGE() AS ErrorMessage");
                    str.AppendLine("rollback tran");
                    str.AppendLine("end catch ");

                    #endregion
                    #region Ejecucion
                    // The whole batch for one entry is sent as a single command text.
                    DataTable dt = SqlHelper.ExecuteDatatable(str.ToString(), base.ConnectionString, 999);
                    
                    // Reads only the first row's ErrorMessage, which is empty after a commit and
                    // filled after a rollback.
                    if (dt.Rows[0]["ErrorMessage"].ToString() != "")
                    {
                        // Stops at the first failing entry. Later entries are not attempted, and
                        // earlier ones stay committed.
                        return dt.Rows[0]["ErrorMessage"].ToString();
                    }
                    #endregion
                    // Advanced only after a successful batch, so the next entry gets the next uuid
                    // suffix.
                    counter++;
                }
            }

            // Reached when every entry succeeded, or when VersionNomina is not "1.2".
            return string.Empty;
        }
        
    } 
}
