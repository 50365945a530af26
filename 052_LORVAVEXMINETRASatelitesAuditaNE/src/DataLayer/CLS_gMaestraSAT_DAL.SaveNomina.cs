/*
 * Saves a batch of payroll receipts to SQL Server by building one T-SQL script per receipt and
 * running it as its own transaction. For each receipt, Save5 reshapes the shared MaestraInfo and
 * ComprobanteInfo objects (per-receipt uuid, totals, payroll key). It then scripts an upsert of
 * the gMaestraSat row, an upsert of the voucher header, a full replace of its detail and tax rows,
 * and the text returned by BuildNomina12String. New rows take their document numbers from
 * dbconf_bloq counters, which the script reads and then increments. Each script ends by selecting
 * an ErrorMessage column, and the first non-empty message is returned and stops the loop.
 */
using CFDLib.Entities.Complementos.Nomina12;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    // Funciones here is EVRERA's class: the library's namespace Core.Funciones would hide it from the usings above
    using Funciones = LORVAVEX.EVRERA.Funciones;

    public partial class CLS_gMaestraSAT_DAL : LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.CLS_gMaestraDAL
    {
        /// <summary>
        /// Returns an empty string when all receipts were saved or when VersionNomina is not "1.2";
        /// otherwise it returns the first database error message. Each receipt commits separately,
        /// so receipts before a failing one stay saved. MaestraInfo and ComprobanteInfo are changed
        /// in place and end holding the last processed receipt's values. In the "1.2" path,
        /// Nomina12, ImpuestosTrasladados and ImpuestosRetenidos are walked with foreach, so none
        /// may be null. ComprobanteNomina must be set whenever a receipt has a Receptor and Version
        /// "1.2".
        /// </summary>
        public string Save5(CLS_gMaestraInfo MaestraInfo, CLS_gComprobanteInfo ComprobanteInfo, List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados, List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos, string ImpuestosTrasladadosTableName, string ImpuestosRetenidosTableName, string ComprobanteHeaderTableName, string ComprobanteDetailTableName, List<NominaEntity> Nomina12 = null, string gReciboSATTablename = "", LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante ComprobanteNomina = null, string VersionNomina = null)
        {
            int i = 0; // Indice para recorrberos los recibos de tipo 1.2
            string uuid = string.Empty;
            // Any other value, null included, skips all database work and falls through to the
            // empty-string return.
            if (VersionNomina == "1.2")
            {
                // The caller's uuid is captured once, so suffixes are built from the base and
                // never from the previous suffixed value: base "X" gives "X", "X-1", "X-2".
                uuid = MaestraInfo.uuid;
                foreach (NominaEntity n in Nomina12)
                {
                    // Each receipt gets a fresh script. The T-SQL variables declared here start as
                    // NULL, and a NULL makes the later "if (@x > 0)" tests false, which is what
                    // sends a lookup that finds no row into the insert branch.
                    StringBuilder sb = new StringBuilder();
                    sb.AppendLine("declare @BookId_gRecibo numeric(9,0)");
                    sb.AppendLine("declare @IdgRecibo numeric(9,0)");
                    sb.AppendLine("declare @BookComprobante numeric(9,0)");
                    sb.AppendLine("declare @IdMaestra numeric(9,0); declare @Id numeric(9,0); declare @BookId numeric(9,0); declare @IdComprobante numeric(9,0); declare @cve_enc numeric(9,0); ");
                    sb.AppendLine("begin tran");
                    sb.AppendLine("begin try");
                    // Por medio de los recorridos aseguramos el uuid sea distinto.
                    if (i > 0)
                    {
                        // The first receipt (i = 0) keeps the original uuid and leaves
                        // ComprobanteInfo.UUID as the caller passed it. From the second receipt
                        // on, both objects get the same suffixed value, so the master lookup and
                        // the header lookup below match the same receipt.
                        MaestraInfo.uuid = $"{uuid}-{i}";
                        ComprobanteInfo.UUID = MaestraInfo.uuid;
                    }
                    // These text fields become empty strings when null, so every value
                    // concatenated into the script below has a text value. MaestraInfo is reused
                    // across iterations, so any field not reassigned in this loop keeps the
                    // previous receipt's value.
                    MaestraInfo.RazonSocialEmisor = MaestraInfo.RazonSocialEmisor != null ? MaestraInfo.RazonSocialEmisor : "";
                    MaestraInfo.RazonSocialReceptor = MaestraInfo.RazonSocialReceptor != null ? MaestraInfo.RazonSocialReceptor : "";
                    MaestraInfo.Serie = MaestraInfo.Serie != null ? MaestraInfo.Serie : "";
                    MaestraInfo.Folio = MaestraInfo.Folio != null ? MaestraInfo.Folio : "";
                    MaestraInfo.Informacion = MaestraInfo.Informacion != null ? MaestraInfo.Informacion : "";
                    MaestraInfo.AcuseCancelado = !string.IsNullOrEmpty(MaestraInfo.AcuseCancelado) ? MaestraInfo.AcuseCancelado : "";
                    MaestraInfo.ClaveNomina = MaestraInfo.ClaveNomina != null ? MaestraInfo.ClaveNomina : "";
                    MaestraInfo.TipoNomina = MaestraInfo.TipoNomina != null ? MaestraInfo.TipoNomina : "";
                    MaestraInfo.PeriodicidadPago = MaestraInfo.PeriodicidadPago != null ? MaestraInfo.PeriodicidadPago : "";
                    // Amounts come from the receipt, not from the caller. For example,
                    // percepciones 10000 plus otros pagos 500 gives Subtotal 10500, deducciones
                    // 1500 gives Descuento 1500, and Total is 10500 - 1500 = 9000.
                    MaestraInfo.Subtotal = Convert.ToDouble(n.TotalPercepciones + n.TotalOtrosPagos);
                    MaestraInfo.Descuento = Convert.ToDouble(n.TotalDeducciones);
                    MaestraInfo.Total = Convert.ToDouble((n.TotalPercepciones + n.TotalOtrosPagos) - n.TotalDeducciones);
                    // Without a Receptor or Version "1.2", the pay date, periodicity, type and
                    // payroll key are not taken from this receipt. They stay as normalized above
                    // or as the previous receipt left them.
                    if (n.Receptor != null && n.Version == "1.2")
                    {
                        MaestraInfo.FechaPago = n.FechaPago;
                        MaestraInfo.PeriodicidadPago = n.Receptor.PeriodicidadPago;
                        // TipoNomina reads the first detail line's Descripcion, so
                        // ComprobanteInfo.Detalle must hold at least one entry here. This runs
                        // before the null check on Detalle further down.
                        MaestraInfo.TipoNomina = ComprobanteInfo.Detalle[0].Descripcion;

                        // The payroll key joins the receptor RFC, employee number, both period
                        // dates as yyyyMMdd, the current (possibly suffixed) uuid without dashes
                        // and the payroll type without spaces. For example, RFC "R", employee "7",
                        // 2024-01-01 to 2024-01-15, uuid "A-1" and type "Pago X" give
                        // "R72024010120240115A1PagoX".
                        MaestraInfo.ClaveNomina = $"{MaestraInfo.RFCReceptor}{n.Receptor.NumEmpleado}{n.FechaInicialPago.ToString("yyyyMMdd")}{n.FechaFinalPago.ToString("yyyyMMdd")}{MaestraInfo.uuid.Replace("-", "")}{MaestraInfo.TipoNomina.Replace(" ", "")}";
                    }

                    String fechaPago = MaestraInfo.FechaPago.ToString("yyyy-MM-dd H:mm:ss");
                    // A year of 1 is DateTime's default value and is treated as "no pay date", so
                    // the bare SQL NULL is written. Any other date is wrapped in quotes, so this
                    // one string serves both the UPDATE and the INSERT below.
                    fechaPago = MaestraInfo.FechaPago.Year == 1 ? "NULL" : string.Format("'{0}'", fechaPago);

                    CLS_gMaestraSATFieldNames FieldNames = new CLS_gMaestraSATFieldNames();

                    // The existing master row is found by origin, voucher type and uuid together.
                    // If no row matches, @IdMaestra stays NULL and the else branch inserts a new
                    // one.
                    sb.AppendLine(string.Format("select @IdMaestra = isnull(num_doc, 0) from gmaestraSAT where OrigenSAT = '{0}' and TipoComprobanteSAT = '{1}' and uuidSAT = '{2}' and num_doc > 0", Funciones.sqlEscape(MaestraInfo.Origen), Funciones.sqlEscape(MaestraInfo.TipoComprobante), SqlText(MaestraInfo.uuid)));
                    sb.AppendLine("if (@IdMaestra > 0)");
                    sb.AppendLine("begin");
                    sb.AppendLine(" UPDATE gMaestraSat SET ");
                    // Every master column is rewritten from MaestraInfo. The row is then targeted
                    // by uuid alone, while the existence check above also used origin and type.
                    sb.Append(FieldNames.FechaTimbrado + " = '" + MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss") + "',");
                    sb.Append(FieldNames.Folio + " = '" + SqlText(MaestraInfo.Folio) + "',");
                    sb.Append(FieldNames.Origen + " = '" + Funciones.sqlEscape(MaestraInfo.Origen) + "',");
                    sb.Append(FieldNames.IdPDF + " = " + MaestraInfo.IdPDF + ",");
                    sb.Append(FieldNames.RazonSocialEmisor + " = '" + Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor) + "',");
                    sb.Append(FieldNames.RazonSocialReceptor + " = '" + Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor) + "',");
                    sb.Append(FieldNames.RFCEmisor + " = '" + Funciones.sqlEscape(MaestraInfo.RFCEmisor) + "',");
                    sb.Append(FieldNames.RFCReceptor + " = '" + Funciones.sqlEscape(MaestraInfo.RFCReceptor) + "',");
                    sb.Append(FieldNames.Serie + " = '" + SqlText(MaestraInfo.Serie) + "',");
                    sb.Append(FieldNames.Subtotal + " = " + MaestraInfo.Subtotal + ",");
                    sb.Append(FieldNames.Total + " = " + MaestraInfo.Total + ",");
                    sb.Append(FieldNames.TipoComprobante + " = '" + Funciones.sqlEscape(MaestraInfo.TipoComprobante) + "',");
                    sb.Append(FieldNames.AgrupacionId + " = " + MaestraInfo.AgrupacionId + ",");
                    sb.Append(FieldNames.Año + " = " + MaestraInfo.Año + ",");
                    sb.Append(FieldNames.Mes + " = '" + SqlText(MaestraInfo.Mes) + "',");
                    sb.Append(string.Format("{0} = {1},", FieldNames.Cancelado, MaestraInfo.Cancelado ? "1" : "0"));
                    sb.Append(FieldNames.Moneda + " = '" + Funciones.sqlEscape(MaestraInfo.Moneda) + "',");
                    sb.Append(FieldNames.TipoDeCambio + " = " + MaestraInfo.TipoDeCambio + ",");
                    sb.Append(FieldNames.Informacion + " = '" + Funciones.sqlEscape(MaestraInfo.Informacion) + "',");
                    sb.Append(string.Format("{0} = {1},", FieldNames.IsValid, MaestraInfo.IsValid ? "1" : "0"));
                    sb.Append(FieldNames.ClaveNomina + " = '" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)) + "',");
                    sb.Append(FieldNames.TipoNomina + " = '" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)) + "',");
                    sb.Append(FieldNames.PeriodicidadPago + " = '" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)) + "',");
                    sb.Append(FieldNames.FechaPago + " = " + fechaPago + ",");
                    sb.Append(FieldNames.FechaFacturacion + " = '" + MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss") + "',");
                    sb.Append(string.Format("{0} = {1},", FieldNames.CanceladoContabilizado, MaestraInfo.CanceladoContabilizado ? "1" : "0"));
                    sb.Append(FieldNames.AcuseCancelado + " = '" + Funciones.sqlEscape(MaestraInfo.AcuseCancelado) + "',");
                    sb.Append(FieldNames.Iva + " = " + MaestraInfo.Iva + ",");
                    sb.Append(FieldNames.uuid + " = '" + SqlText(MaestraInfo.uuid) + "',");
                    sb.Append(FieldNames.Descuento + " = " + MaestraInfo.Descuento + ",");
                    sb.Append(FieldNames.ISHPorcentaje + " = " + MaestraInfo.ISHPorcentaje + ",");
                    sb.Append(FieldNames.ISHImporte + " = " + MaestraInfo.ISHImporte + ",");
                    sb.Append(FieldNames.VersionCFDI + " = '" + SqlText(MaestraInfo.VersionCFDI) + "',");
                    sb.Append(FieldNames.FormaDePago + " = '" + SqlText(MaestraInfo.FormaDePago) + "',");
                    sb.Append(FieldNames.MetodoDePago + " = '" + SqlText(MaestraInfo.MetodoDePago) + "',");
                    sb.Append(FieldNames.LugarExpedicion + " = '" + SqlText(MaestraInfo.LugarExpedicion) + "',");
                    sb.Append(FieldNames.XML + " = '" + Funciones.sqlEscape(MaestraInfo.XML) + "',");
                    // The audit columns take the local clock and the logged-in user's initials
                    // from GLOBAL.gUsuario.
                    sb.Append("FHA_CAMBIO='" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "', ULTIMOUSR='" + GLOBAL.gUsuario.Iniciales + "'");
                    sb.AppendLine("WHERE " + FieldNames.uuid + "='" + SqlText(MaestraInfo.uuid) + "'");
                    sb.AppendLine("end");

                    sb.AppendLine("else");
                    sb.AppendLine("begin");
                    // The next document number for the BookName block is read with updlock and
                    // holdlock. The lock is held until the transaction ends, and the counter is
                    // incremented before that, so the number read into @IdMaestra becomes the new
                    // row's NUM_DOC.
                    sb.AppendLine(string.Format("select @BookId = cve_bloq, @IdMaestra = FOL_ACT from dbconf_bloq with (updlock, holdlock) where des_bloq = '{0}' and estatus = 'A'", BookName));
                    sb.AppendLine("INSERT INTO gMaestraSat ( ");
                    sb.Append(FieldNames.FechaTimbrado + "," + FieldNames.Folio + "," + FieldNames.Origen + "," + FieldNames.IdPDF + "," + FieldNames.RazonSocialEmisor + ",");
                    sb.Append(FieldNames.RazonSocialReceptor + "," + FieldNames.RFCEmisor + "," + FieldNames.RFCReceptor + "," + FieldNames.Serie + "," + FieldNames.Subtotal + ",");
                    sb.Append(FieldNames.Total + "," + FieldNames.uuid + "," + FieldNames.XML + "," + FieldNames.TipoComprobante + "," + FieldNames.AgrupacionId + ",");
                    sb.Append(FieldNames.Año + "," + FieldNames.Mes + "," + FieldNames.Cancelado + "," + FieldNames.Moneda + "," + FieldNames.TipoDeCambio + ",");
                    sb.Append(FieldNames.Informacion + "," + FieldNames.IsValid + "," + FieldNames.ClaveNomina + "," + FieldNames.TipoNomina + "," + FieldNames.PeriodicidadPago + ",");
                    sb.Append(FieldNames.FechaPago + "," + FieldNames.FechaFacturacion + "," + FieldNames.CanceladoContabilizado + "," + FieldNames.AcuseCancelado + "," + FieldNames.Descuento + "," + FieldNames.ISHPorcentaje + "," + FieldNames.ISHImporte + "," + FieldNames.Iva + "," + FieldNames.VersionCFDI + "," + FieldNames.FormaDePago + "," + FieldNames.MetodoDePago + "," + FieldNames.LugarExpedicion + ",");
                    // The column list and the VALUES list below are built separately and matched
                    // only by position, so a column added on one side must be added at the same
                    // place on the other.
                    sb.Append("CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,NUM_DOC");
                    sb.AppendLine(")VALUES(");
                    sb.Append("'" + MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss") + "','" + SqlText(MaestraInfo.Folio) + "','" + Funciones.sqlEscape(MaestraInfo.Origen) + "'," + MaestraInfo.IdPDF + ",'" + Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor) + "',");
                    sb.Append("'" + Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor) + "','" + Funciones.sqlEscape(MaestraInfo.RFCEmisor) + "','" + Funciones.sqlEscape(MaestraInfo.RFCReceptor) + "','" + SqlText(MaestraInfo.Serie) + "'," + MaestraInfo.Subtotal + ",");
                    sb.Append(MaestraInfo.Total + ",'" + SqlText(MaestraInfo.uuid) + "','" + Funciones.sqlEscape(MaestraInfo.XML) + "','" + Funciones.sqlEscape(MaestraInfo.TipoComprobante) + "'," + MaestraInfo.AgrupacionId + ",");
                    sb.Append(MaestraInfo.Año + ",'" + SqlText(MaestraInfo.Mes) + "'," + (MaestraInfo.Cancelado ? "1" : "0") + ",'" + Funciones.sqlEscape(MaestraInfo.Moneda) + "'," + MaestraInfo.TipoDeCambio + ",");
                    sb.Append("'" + Funciones.sqlEscape(MaestraInfo.Informacion) + "'," + (MaestraInfo.IsValid ? "1" : "0") + ",'" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)) + "','" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)) + "','" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)) + "',");
                    sb.Append(fechaPago + ",'" + MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss") + "'," + (MaestraInfo.CanceladoContabilizado ? "1" : "0") + ",'" + Funciones.sqlEscape(MaestraInfo.AcuseCancelado) + "'," + MaestraInfo.Descuento + "," + MaestraInfo.ISHPorcentaje + "," + MaestraInfo.ISHImporte + "," + MaestraInfo.Iva + ",'" + SqlText(MaestraInfo.VersionCFDI) + "','" + SqlText(MaestraInfo.FormaDePago) + "','" + SqlText(MaestraInfo.MetodoDePago) + "','" + SqlText(MaestraInfo.LugarExpedicion) + "',");
                    // @IdMaestra is stored as NUM_DOC. From here on it identifies the master row
                    // for the header's IdgMaestraSAT and for the tax rows, in both the update and
                    // the insert paths.
                    sb.Append("@BookId,'" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "','" + GLOBAL.gUsuario.Iniciales + "',0,0,@IdMaestra");
                    sb.AppendLine(")");
                    // Advancing the block's counter inside the same transaction keeps the reserved
                    // number from being issued again. A rollback also undoes the increment.
                    sb.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
                    sb.AppendLine("end");

                    // The header is matched on ComprobanteInfo.UUID. When found, its num_doc,
                    // cve_enc and cve_bloq are kept in variables so the detail rows below link to
                    // the existing header.
                    sb.AppendLine(string.Format("select @IdComprobante = num_doc, @cve_enc = cve_enc, @BookId = cve_bloq from {0} where uuidSAT = '{1}' and num_doc > 0", ComprobanteHeaderTableName, SqlText(ComprobanteInfo.UUID)));
                    sb.AppendLine("if (@IdComprobante > 0)");
                    sb.AppendLine("begin");

                    // Every header column is overwritten. IdgMaestraSAT points at @IdMaestra, so
                    // the header follows the master row even when that row was just inserted.
                    sb.AppendLine(string.Format("update {0} set fha_cambio = getdate(), ultimousr = '{1}',", ComprobanteHeaderTableName, GLOBAL.gUsuario.Iniciales));
                    sb.Append(string.Format("{0} = '{1}', ", "CantidadConLetraSAT", Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra)));
                    sb.Append(string.Format("{0} = '{1}', ", "CondicionesDePagoSAT", Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago)));
                    sb.Append(string.Format("{0} = '{1}', ", "DescuentoSAT", ComprobanteInfo.Descuento));
                    sb.Append(string.Format("{0} = '{1}', ", "EmisorCalleSAT", Funciones.sqlEscape(ComprobanteInfo.EmisorCalle)));
                    sb.Append(string.Format("{0} = '{1}', ", "EmisorCodigoPostalSAT", SqlText(ComprobanteInfo.EmisorCodigoPostal)));
                    sb.Append(string.Format("{0} = '{1}', ", "EmisorColoniaSAT", Funciones.sqlEscape(ComprobanteInfo.EmisorColonia)));
                    sb.Append(string.Format("{0} = '{1}', ", "EmisorEstadoSAT", Funciones.sqlEscape(ComprobanteInfo.EmisorEstado)));
                    sb.Append(string.Format("{0} = '{1}', ", "EmisorMunicipioSAT", Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio)));
                    sb.Append(string.Format("{0} = '{1}', ", "EmisorNoExteriorSAT", Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior)));
                    sb.Append(string.Format("{0} = '{1}', ", "EmisorPaisSAT", Funciones.sqlEscape(ComprobanteInfo.EmisorPais)));
                    sb.Append(string.Format("{0} = '{1}', ", "EmisorRazonSocialSAT", Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial)));
                    sb.Append(string.Format("{0} = '{1}', ", "EmisorRFCSAT", Funciones.sqlEscape(ComprobanteInfo.EmisorRFC)));
                    // The header stores the stamping date as month/day/year with a 24-hour clock,
                    // unlike the year-first format used for the master row.
                    sb.Append(string.Format("{0} = '{1}', ", "FechaTimbradoSAT", ComprobanteInfo.FechaTimbrado.ToString("MM/dd/yyyy HH:mm:ss")));
                    sb.Append(string.Format("{0} = '{1}', ", "FolioSAT", SqlText(ComprobanteInfo.Folio)));
                    sb.Append(string.Format("{0} = '{1}', ", "FormaDePagoSAT", Funciones.sqlEscape(ComprobanteInfo.FormaDePago)));
                    sb.Append(string.Format("{0} = @IdMaestra, ", "IdgMaestraSAT"));
                    sb.Append(string.Format("{0} = {1}, ", "IvaSAT", ComprobanteInfo.Iva));
                    sb.Append(string.Format("{0} = '{1}', ", "SATNoCertificadoSAT", Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT)));
                    sb.Append(string.Format("{0} = '{1}', ", "ReceptorCalleSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle)));
                    sb.Append(string.Format("{0} = '{1}', ", "ReceptorCodigoPostalSAT", SqlText(ComprobanteInfo.ReceptorCodigoPostal)));
                    sb.Append(string.Format("{0} = '{1}', ", "ReceptorColoniaSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia)));
                    sb.Append(string.Format("{0} = '{1}', ", "ReceptorEstadoSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado)));
                    sb.Append(string.Format("{0} = '{1}', ", "ReceptorMunicipioSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio)));
                    sb.Append(string.Format("{0} = '{1}', ", "ReceptorNoExteriorSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior)));
                    sb.Append(string.Format("{0} = '{1}', ", "ReceptorPaisSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorPais)));
                    sb.Append(string.Format("{0} = '{1}', ", "ReceptorRazonSocialSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial)));
                    sb.Append(string.Format("{0} = '{1}', ", "ReceptorRFCSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC)));
                    sb.Append(string.Format("{0} = '{1}', ", "SelloCFDSAT", Funciones.sqlEscape(ComprobanteInfo.SelloCFD)));
                    sb.Append(string.Format("{0} = '{1}', ", "SATSelloSAT", Funciones.sqlEscape(ComprobanteInfo.SelloSAT)));
                    sb.Append(string.Format("{0} = '{1}', ", "SerieSAT", SqlText(ComprobanteInfo.Serie)));
                    sb.Append(string.Format("{0} = {1}, ", "SubtotalSAT", ComprobanteInfo.Subtotal));
                    sb.Append(string.Format("{0} = {1}, ", "TotalSAT", ComprobanteInfo.Total));
                    sb.Append(string.Format("{0} = '{1}', ", "ConfirmacionSAT", Funciones.sqlEscape(ComprobanteInfo.Confirmacion)));
                    sb.Append(string.Format("{0} = '{1}', ", "TipoRelacionSAT", Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion)));
                    sb.Append(string.Format("{0} = '{1}', ", "CfdiRelacionadoUUIDSAT", Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID)));
                    sb.Append(string.Format("{0} = '{1}', ", "ReceptorResidenciafiscalSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal)));
                    sb.Append(string.Format("{0} = '{1}', ", "ReceptorNumRegIdTribSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorNumregidtrib)));
                    sb.Append(string.Format("{0} = '{1}' ", "ReceptorUsoCFDISAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorUsoCFDI)));

                    // The update targets the num_doc found by the lookup, not the uuid.
                    sb.AppendLine(string.Format("where {0} = @IdComprobante; ", "Num_Doc"));

                    sb.AppendLine("end");
                    sb.AppendLine("else");
                    sb.AppendLine("begin");

                    // A new header takes its number from the block named "gComprobanteSATENC".
                    // That block's key becomes @BookId, which the detail inserts reuse.
                    sb.AppendLine(string.Format("select @BookId = cve_bloq, @IdComprobante = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "gComprobanteSATENC"));
                    // CONT_ENC is written as the constant 1. Column and value lists are again
                    // paired by position.
                    sb.AppendLine(string.Format("insert into {0} (CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", ComprobanteHeaderTableName));
                    sb.Append(string.Format("{0},{1},{2},", "CantidadConLetraSAT", "CondicionesDePagoSAT", "DescuentoSAT"));
                    sb.Append(string.Format("{0},{1},{2},", "EmisorCalleSAT", "EmisorCodigoPostalSAT", "EmisorColoniaSAT"));
                    sb.Append(string.Format("{0},{1},{2},", "EmisorEstadoSAT", "EmisorMunicipioSAT", "EmisorNoExteriorSAT"));
                    sb.Append(string.Format("{0},{1},{2},", "EmisorPaisSAT", "EmisorRazonSocialSAT", "EmisorRFCSAT"));
                    sb.Append(string.Format("{0},{1},{2},", "FechaTimbradoSAT", "FolioSAT", "FormaDePagoSAT"));
                    sb.Append(string.Format("{0},{1},{2},", "IdgMaestraSAT", "IvaSAT", "SATNoCertificadoSAT"));
                    sb.Append(string.Format("{0},{1},{2},", "ReceptorCalleSAT", "ReceptorCodigoPostalSAT", "ReceptorColoniaSAT"));
                    sb.Append(string.Format("{0},{1},{2},", "ReceptorEstadoSAT", "ReceptorMunicipioSAT", "ReceptorNoExteriorSAT"));
                    sb.Append(string.Format("{0},{1},{2},", "ReceptorPaisSAT", "ReceptorRazonSocialSAT", "ReceptorRFCSAT"));
                    sb.Append(string.Format("{0},{1},{2},", "SelloCFDSAT", "SATSelloSAT", "SerieSAT"));
                    sb.Append(string.Format("{0},{1},{2},", "SubtotalSAT", "TotalSAT", "UUIDSAT"));
                    sb.Append(string.Format("{0},{1},{2},", "ConfirmacionSAT", "TipoRelacionSAT", "CfdiRelacionadoUUIDSAT"));
                    sb.Append(string.Format("{0},{1},{2})", "ReceptorResidenciafiscalSAT", "ReceptorNumRegIdTribSAT", "ReceptorUsoCFDISAT"));
                    sb.AppendLine(string.Format("values(@BookId,@IdComprobante,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));
                    sb.Append(string.Format("'{0}','{1}',{2},", Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra), Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago), ComprobanteInfo.Descuento));
                    sb.Append(string.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.EmisorCalle), SqlText(ComprobanteInfo.EmisorCodigoPostal), Funciones.sqlEscape(ComprobanteInfo.EmisorColonia)));
                    sb.Append(string.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.EmisorEstado), Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio), Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior)));
                    sb.Append(string.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.EmisorPais), Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial), Funciones.sqlEscape(ComprobanteInfo.EmisorRFC)));
                    sb.Append(string.Format("'{0}','{1}','{2}',", ComprobanteInfo.FechaTimbrado.ToString("MM/dd/yyyy HH:mm:ss"), SqlText(ComprobanteInfo.Folio), Funciones.sqlEscape(ComprobanteInfo.FormaDePago)));
                    sb.Append(string.Format("@IdMaestra,{0},'{1}',", ComprobanteInfo.Iva, Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT)));
                    sb.Append(string.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle), SqlText(ComprobanteInfo.ReceptorCodigoPostal), Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia)));
                    sb.Append(string.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado), Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio), Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior)));
                    sb.Append(string.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.ReceptorPais), Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial), Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC)));
                    sb.Append(string.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.SelloCFD), Funciones.sqlEscape(ComprobanteInfo.SelloSAT), SqlText(ComprobanteInfo.Serie)));
                    sb.Append(string.Format("{0},{1},'{2}',", ComprobanteInfo.Subtotal, ComprobanteInfo.Total, SqlText(ComprobanteInfo.UUID)));
                    sb.Append(string.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.Confirmacion), Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion), Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID)));
                    sb.Append(string.Format("'{0}','{1}','{2}');", Funciones.sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal), Funciones.sqlEscape(ComprobanteInfo.ReceptorNumregidtrib), Funciones.sqlEscape(ComprobanteInfo.ReceptorUsoCFDI)));
                    // scope_identity() returns the identity value of the header just inserted in
                    // this batch. It becomes @cve_enc, the CVE_ENC of every detail row.
                    sb.AppendLine("select @cve_enc = scope_identity();");
                    // This advances the header block's counter, as was done for the master block.
                    sb.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
                    sb.AppendLine("end");

                    // Detail rows are replaced, not merged: all rows of the header are deleted and
                    // rebuilt from ComprobanteInfo.Detalle. For a newly inserted header the delete
                    // finds nothing.
                    sb.AppendLine(string.Format("delete {0} where {1} = @IdComprobante", ComprobanteDetailTableName, "Num_Doc"));
                    // When there are no detail lines, the header is left with no details, because
                    // the delete above still ran.
                    if (ComprobanteInfo.Detalle != null && ComprobanteInfo.Detalle.Count > 0)
                    {
                        foreach (CLS_gComprobanteDetalleInfo detalle in ComprobanteInfo.Detalle)
                        {
                            // Each detail row uses @BookId, @cve_enc and @IdComprobante from
                            // whichever header branch ran. CONT_DET is always 1, so the detail
                            // rows are told apart only by their content.
                            sb.AppendLine(string.Format("insert into {0}(CVE_BLOQ,CVE_ENC,NUM_DOC,FHA_ALTA,USUARIO,CONT_DET,", ComprobanteDetailTableName));
                            sb.Append(string.Format("{0},{1},", "Cantidad", "Descripcion"));
                            sb.Append(string.Format("{0},{1},{2},", "Importe", "noIdentificacion", "unidad"));
                            sb.Append(string.Format("{0},", "valorUnitario"));
                            sb.Append(string.Format("{0},{1},{2},", "ClaveProducto", "ClaveProdServ", "ClaveUnidad"));
                            sb.Append(string.Format("{0},{1},{2},", "DescuentoConcepto", "TrasladoBase", "TrasladoImpuesto"));
                            sb.Append(string.Format("{0},{1},{2},", "TrasladoTipoFactor", "TrasladoTasaoCuota", "TrasladoImporte"));
                            sb.Append(string.Format("{0},{1},{2},", "RetencionBase", "RetencionImpuesto", "RetencionTipoFactor"));
                            sb.Append(string.Format("{0},{1})", "RetencionTasaoCuota", "RetencionImporte"));

                            sb.AppendLine(string.Format("values(@BookId,@cve_enc,@IdComprobante,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));
                            sb.Append(string.Format("{0},'{1}',", detalle.Cantidad, Funciones.sqlEscape(detalle.Descripcion)));
                            // An empty or null identification is stored as "Sin clasificar"
                            // instead of an empty string.
                            sb.Append(string.Format("{0},'{1}','{2}',", detalle.Importe, !string.IsNullOrEmpty(detalle.NoIdentificacion) ? Funciones.sqlEscape(detalle.NoIdentificacion) : "Sin clasificar", SqlText(detalle.Unidad)));
                            sb.Append(string.Format("{0},", detalle.valorUnitario));
                            sb.Append(string.Format("'{0}','{1}','{2}',", SqlText(detalle.Clave), SqlText(detalle.ClaveProdServ), SqlText(detalle.ClaveUnidad)));

                            sb.Append(string.Format("{0},{1},'{2}',", detalle.DescuentoC, detalle.Tras_Base, SqlText(detalle.Tras_Impuesto)));
                            sb.Append(string.Format("'{0}',{1},{2},", SqlText(detalle.Tras_TipoFactor), detalle.Tras_TasaoCuota, detalle.Tras_Importe));
                            sb.Append(string.Format("{0},'{1}','{2}',", detalle.Ret_Base, SqlText(detalle.Ret_Impuesto), SqlText(detalle.Ret_TipoFactor)));
                            sb.Append(string.Format("{0},{1});", detalle.Ret_TasaoCuota, detalle.Ret_Importe));
                        }
                    }
                    // Tax rows hang off the master number (@IdMaestra), not the header. They are
                    // removed and rebuilt on every save, so repeated saves do not pile up
                    // duplicates.
                    sb.AppendLine("DELETE FROM " + ImpuestosTrasladadosTableName + " WHERE IDCOMPROBANTE=@IdMaestra");
                    sb.AppendLine("DELETE FROM " + ImpuestosRetenidosTableName + " WHERE IDCOMPROBANTE=@IdMaestra");
                    // Each transferred tax reserves its own number from the
                    // "Aud_ImpuestosTraslados" block and bumps the counter, so two taxes get
                    // consecutive NUM_DOC values. This overwrites @BookId, which is why the detail
                    // inserts have to come first. The same lists are written for every receipt,
                    // each under that receipt's @IdMaestra.
                    foreach (CLS_ImpuestosTrasladosInfo itraslado in ImpuestosTrasladados)
                    {
                        sb.AppendLine(string.Format("select @BookId = cve_bloq, @Id = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "Aud_ImpuestosTraslados"));
                        sb.AppendLine("INSERT INTO " + ImpuestosTrasladadosTableName + "(");
                        sb.Append("IdComprobante,");
                        sb.Append("impuesto,");
                        sb.Append("tasa,");
                        sb.Append("importe,");
                        sb.Append("NUM_DOC,CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,CONT_ENC");
                        sb.AppendLine(") VALUES (");
                        sb.Append("@IdMaestra,'" + SqlText(itraslado.impuesto) + "'," + itraslado.tasa + "," + itraslado.importe + ",");
                        sb.Append("@Id,@BookId,'" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "','" + GLOBAL.gUsuario.Iniciales + "',0,0,1");
                        sb.Append(")");
                        sb.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
                    }
                    // Withheld taxes use the "Aud_ImpuestosRetenciones" block and have no rate
                    // column, only tax and amount.
                    foreach (CLS_ImpuestosRetencionesInfo iTRasladado in ImpuestosRetenidos)
                    {
                        sb.AppendLine(string.Format("select @BookId = cve_bloq, @Id = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "Aud_ImpuestosRetenciones"));
                        sb.AppendLine("INSERT INTO " + ImpuestosRetenidosTableName + "(");
                        sb.AppendLine("IdComprobante,");
                        sb.AppendLine("impuesto,");
                        sb.AppendLine("importe,");
                        sb.AppendLine("NUM_DOC,CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,CONT_ENC");
                        sb.AppendLine(") VALUES (");
                        sb.AppendLine("@IdMaestra,'" + SqlText(iTRasladado.impuesto) + "'," + iTRasladado.importe + ",");
                        sb.AppendLine("@Id,@BookId,'" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "','" + GLOBAL.gUsuario.Iniciales + "',0,0,1");
                        sb.AppendLine(")");
                        sb.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
                    }
                    // Validamos si contiene la información de nomina.
                    try
                    {
                        // The payroll complement is added only for receipts with a Receptor and
                        // Version "1.2". The same condition is used above to fill the payroll
                        // fields.
                        if (n.Receptor != null && n.Version == "1.2")
                        {
                            // The shared ComprobanteNomina receives this receipt's totals, using
                            // the same formula as MaestraInfo, before it is passed to the builder.
                            ComprobanteNomina.total = (n.TotalPercepciones + n.TotalOtrosPagos) - n.TotalDeducciones;
                            ComprobanteNomina.subTotal = n.TotalPercepciones + n.TotalOtrosPagos;
                            // The returned SQL goes into the same try block and transaction, so a
                            // failure in it rolls back this receipt's master, header, detail and
                            // tax writes.
                            String query = BuildNomina12String(MaestraInfo, ComprobanteHeaderTableName, n, gReciboSATTablename, ComprobanteNomina);
                            sb.AppendLine(query);
                        }
                    }
                    catch (Exception e)
                    {
                        // Only the message is carried over, with a "Nómina:" prefix. Because this
                        // is thrown while the script is still being built, nothing from this
                        // receipt has run yet.
                        throw new Exception("Nómina:" + e.Message);
                    }
                    // Outside a catch block, ERROR_MESSAGE() is NULL, so on success this row
                    // reports an empty string.
                    sb.AppendLine("SELECT ISNULL(ERROR_MESSAGE(),'') AS ErrorMessage");
                    sb.AppendLine("commit tran");
                    sb.AppendLine("end try");
                    sb.AppendLine("begin catch");
                    // On any error in the try block, the error text is selected before the
                    // rollback, so the caller gets the message while all of this receipt's changes
                    // are undone.
                    sb.AppendLine("SELECT ERROR_MESSAGE() AS ErrorMessage");
                    sb.AppendLine("rollback tran");
                    sb.AppendLine("end catch ");
                    // The whole receipt script is sent as one batch. The result table is expected
                    // to carry the ErrorMessage row selected at the end of the script.
                    DataTable dt = SqlHelper.ExecuteDatatable(sb.ToString(),ConnectionString,999);
                    // Only the first row's ErrorMessage is read. A non-empty value ends the method
                    // at once, and the remaining receipts are not processed.
                    if (dt.Rows[0]["ErrorMessage"].ToString() != "")
                    {
                        return dt.Rows[0]["ErrorMessage"].ToString();
                    }
                    // The counter advances only after a successful save, and it drives the uuid
                    // suffix of the next receipt.
                    i++;
                }
            }

            // Reached after all receipts succeed, or directly when the version is not "1.2".
            return string.Empty;
        }

        /// <summary>
        /// Converts any value to text before escaping it. Convert.ToString on a null object returns
        /// an empty string, so null fields become empty text. Non-string values such as numbers and
        /// dates go through the same escaping.
        /// </summary>
        private static string SqlText(object value)
        {
            return Funciones.sqlEscape(Convert.ToString(value));
        }
    }
}
