/*
 * Saves one master row into gMaestraSat together with its payment complement rows by building a
 * single T-SQL batch in a StringBuilder and running it in one round trip. Save2CP first replaces
 * null text fields on the passed CLS_gMaestraInfo with empty strings. When payments are given, it
 * also copies the first payment's date and amount onto that object. The batch updates the master
 * row matched by uuid, or inserts a new one under a folio read from dbconf_bloq, then deletes that
 * master's old payment tree and inserts the new tree level by level. All of it runs in one
 * transaction with TRY/CATCH, and the final select returns the error text and the master's
 * num_doc.
 */
using System;
using System.Data;
using System.Collections.Generic;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.EVRERA;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    // Funciones here is EVRERA's class: the library's namespace Core.Funciones would hide it from the usings above
    using Funciones = LORVAVEX.EVRERA.Funciones;

    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        /// <summary>
        /// Doubles every single quote so the value can sit inside a '...' SQL literal, and turns
        /// null into an empty string; for example a'b becomes a''b.
        /// </summary>
        private static string EscapeText(string value)
        {
            return value == null ? "" : value.Replace("'", "''");
        }


        #region Pagos

        /// <summary>
        /// The five table-name parameters are pasted into the SQL as identifiers for the Pagos,
        /// Doctos, Impuestos, Retenciones and Traslados tables. Returns the SQL error text, or an
        /// empty string when the batch committed, and writes the master's num_doc into IdMaestra.
        /// Pagos may be null or empty: then only the master row is written and existing payment
        /// rows are left in place. MaestraInfo is modified in place by the normalisation below.
        /// </summary>
        public  string  Save2CP(CLS_gMaestraInfo MaestraInfo, CLS_gComprobanteInfo ComprobanteInfo, string PagosHeaderTableName,
                               string DoctosPagosHeaderTableName, string ImpuestosPagosHeaderTableName, string RetencionesPagosHeaderTableName,
                               string TrasladosPagosHeaderTableName, ref int IdMaestra, List<CLS_PagoSATInfo> Pagos = null)
        {
            StringBuilder sb = new StringBuilder();
            // Replacing nulls with empty strings keeps the later string calls from receiving null.
            // RazonSocialEmisor matters most, because the UPDATE calls Replace on it directly,
            // which would throw a NullReferenceException on null.
            MaestraInfo.RazonSocialEmisor = MaestraInfo.RazonSocialEmisor != null ? MaestraInfo.RazonSocialEmisor : "";
            MaestraInfo.RazonSocialReceptor = MaestraInfo.RazonSocialReceptor != null ? MaestraInfo.RazonSocialReceptor : "";
            MaestraInfo.Serie = MaestraInfo.Serie != null ? MaestraInfo.Serie : "";
            MaestraInfo.Folio = MaestraInfo.Folio != null ? MaestraInfo.Folio : "";
            MaestraInfo.Informacion = MaestraInfo.Informacion != null ? MaestraInfo.Informacion : "";
            // Same effect as the neighbouring lines, written with IsNullOrEmpty: an empty value
            // stays empty and null becomes an empty string.
            MaestraInfo.AcuseCancelado = !string.IsNullOrEmpty(MaestraInfo.AcuseCancelado) ? MaestraInfo.AcuseCancelado : "";
            MaestraInfo.ClaveNomina = MaestraInfo.ClaveNomina != null ? MaestraInfo.ClaveNomina : "";
            MaestraInfo.TipoNomina = MaestraInfo.TipoNomina != null ? MaestraInfo.TipoNomina : "";
            MaestraInfo.PeriodicidadPago = MaestraInfo.PeriodicidadPago != null ? MaestraInfo.PeriodicidadPago : "";

            // Only the first payment feeds the master's FechaPago and MontoPago; the other
            // payments affect only their own rows.
            if (Pagos != null && Pagos.Count > 0)
            {
                // Convert.ToDateTime returns DateTime.MinValue for a null string, which the next
                // lines write as NULL. It throws FormatException on text it cannot parse. An empty
                // Monto gives 0.
                MaestraInfo.FechaPago = Convert.ToDateTime(Pagos[0].FechaPago);
                MaestraInfo.MontoPago = !string.IsNullOrEmpty(Pagos[0].Monto) ? Convert.ToDecimal(Pagos[0].Monto) : 0;
            }

            // H is the 24-hour hour without a leading zero.
            string fechaPago = MaestraInfo.FechaPago.ToString("yyyy-MM-dd H:mm:ss");
            // Year 1 is the year of DateTime.MinValue and of an unset DateTime, so such a date is
            // written as a bare NULL; any other date is wrapped in quotes here. The UPDATE and the
            // INSERT therefore place fechaPago without adding quotes of their own.
            fechaPago = MaestraInfo.FechaPago.Year == 1 ? "NULL" : String.Format("'{0}'",fechaPago);


            // Column names of gMaestraSat are taken from this object's properties in both the
            // UPDATE and the INSERT, so both statements use the same names.
            CLS_gMaestraSATFieldNames FieldNames = new CLS_gMaestraSATFieldNames();

            // @IdMaestra carries the master's num_doc from the lookup through the payment section
            // to the final select.
            sb.AppendLine("declare @IdMaestra numeric(9,0); declare @Id numeric(9,0); declare @BookId numeric(9,0); declare @IdComprobante numeric(9,0); declare @cve_enc numeric(9,0); declare @IdDetalle numeric(9,0); declare @IdImpuestoDetalle numeric(9,0); ");
            // Everything up to commit forms one transaction; any error jumps to the catch block at
            // the end, which rolls it back.
            sb.AppendLine("begin tran");
            sb.AppendLine("begin try");
            // When no row matches, the select assigns nothing and @IdMaestra stays NULL. NULL > 0
            // is not true, so control takes the else branch and inserts a new row. Rows with
            // num_doc of 0 or less are ignored by this lookup.
            sb.AppendLine(String.Format("select @IdMaestra = isnull(num_doc, 0) from gmaestraSAT where uuidSAT = '{0}' and num_doc > 0", EscapeText(MaestraInfo.uuid)));
            sb.AppendLine("if (@IdMaestra > 0)");
            sb.AppendLine("begin");
            // The update branch rewrites the listed columns from MaestraInfo. NUM_DOC, CVE_BLOQ,
            // FHA_ALTA and USUARIO are not touched, so the row keeps its folio and creation data.
            sb.AppendLine(" UPDATE gMaestraSat SET ");
            // Text values go between quotes after escaping. Numbers go unquoted as their default
            // ToString text, and booleans are written as 1 or 0.
            sb.Append(FieldNames.FechaTimbrado + " = '" + MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss") + "',");
            sb.Append(FieldNames.Folio + " = '" + EscapeText(MaestraInfo.Folio) + "',");
            sb.Append(FieldNames.Origen + " = '" + Funciones.sqlEscape(MaestraInfo.Origen) + "',");
            sb.Append(FieldNames.IdPDF + " = " + MaestraInfo.IdPDF + ",");
            sb.Append(FieldNames.RazonSocialEmisor + " = '" + Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor.Replace("'","''")) + "',");
            sb.Append(FieldNames.RazonSocialReceptor + " = '" + Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor) + "',");
            sb.Append(FieldNames.RFCEmisor + " = '" + Funciones.sqlEscape(MaestraInfo.RFCEmisor) + "',");
            sb.Append(FieldNames.RFCReceptor + " = '" + Funciones.sqlEscape(MaestraInfo.RFCReceptor) + "',");
            sb.Append(FieldNames.Serie + " = '" + EscapeText(MaestraInfo.Serie) + "',");
            sb.Append(FieldNames.Subtotal + " = " + MaestraInfo.Subtotal + ",");
            sb.Append(FieldNames.Total + " = " + MaestraInfo.Total + ",");
            sb.Append(FieldNames.TipoComprobante + " = '" + Funciones.sqlEscape(MaestraInfo.TipoComprobante) + "',");
            sb.Append(FieldNames.AgrupacionId + " = " + MaestraInfo.AgrupacionId + ",");
            sb.Append(FieldNames.Año + " = " + MaestraInfo.Año + ",");
            sb.Append(FieldNames.Mes + " = '" + EscapeText(MaestraInfo.Mes) + "',");
            sb.Append(FieldNames.Cancelado + String.Format(" = {0},", MaestraInfo.Cancelado ? "1" : "0"));
            sb.Append(FieldNames.Moneda + " = '" + Funciones.sqlEscape(MaestraInfo.Moneda) + "',");
            sb.Append(FieldNames.TipoDeCambio + " = " + MaestraInfo.TipoDeCambio + ",");
            sb.Append(FieldNames.Informacion + " = '" + Funciones.sqlEscape(MaestraInfo.Informacion) + "',");
            sb.Append(FieldNames.IsValid + String.Format(" = {0},", MaestraInfo.IsValid ? "1" : "0"));
            sb.Append(FieldNames.ClaveNomina + " = '" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)) + "',");
            sb.Append(FieldNames.TipoNomina + " = '" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)) + "',");
            sb.Append(FieldNames.PeriodicidadPago + " = '" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)) + "',");
            sb.Append(FieldNames.FechaPago + " = " + fechaPago + ",");
            sb.Append(FieldNames.FechaFacturacion + " = '" + MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss") + "',");
            sb.Append(FieldNames.CanceladoContabilizado + String.Format(" = {0},", MaestraInfo.CanceladoContabilizado ? "1" : "0"));
            sb.Append(FieldNames.AcuseCancelado + " = '" + Funciones.sqlEscape(MaestraInfo.AcuseCancelado) + "',");
            sb.Append(FieldNames.Iva + " = " + MaestraInfo.Iva + ",");
            sb.Append(FieldNames.uuid + " = '" + EscapeText(MaestraInfo.uuid) + "',");
            sb.Append(FieldNames.Descuento + " = " + MaestraInfo.Descuento + ",");
            sb.Append(FieldNames.ISHPorcentaje + " = " + MaestraInfo.ISHPorcentaje + ",");
            sb.Append(FieldNames.ISHImporte + " = " + MaestraInfo.ISHImporte + ",");
            sb.Append(FieldNames.VersionCFDI + " = '" + EscapeText(MaestraInfo.VersionCFDI) + "',");
            sb.Append(FieldNames.FormaDePago + " = '" + EscapeText(MaestraInfo.FormaDePago) + "',");
            sb.Append(FieldNames.MetodoDePago + " = '" + EscapeText(MaestraInfo.MetodoDePago) + "',");
            sb.Append(FieldNames.MontoPago + " = " + MaestraInfo.MontoPago + ",");
            sb.Append(FieldNames.LugarExpedicion + " = '" + Funciones.sqlEscape(MaestraInfo.LugarExpedicion) + "',");
            // The XML column is written only when the uuid is exactly 36 characters long;
            // otherwise the stored XML is kept. uuid must not be null here, because its Length is
            // read.
            if (MaestraInfo.uuid.Length == 36)
            {
                sb.Append(FieldNames.XML + " = '" + Funciones.sqlEscape(MaestraInfo.XML) + "',");
            }
            // The audit columns take the clock of the machine running this code and the initials
            // of GLOBAL.gUsuario. The WHERE clause matches on uuid, the same key the lookup used.
            sb.Append("FHA_CAMBIO='" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "', ULTIMOUSR='" + GLOBAL.gUsuario.Iniciales + "'");
            sb.AppendLine("WHERE " + FieldNames.uuid + "='" + EscapeText(MaestraInfo.uuid) + "'");
         
            sb.AppendLine("end");
            sb.AppendLine("else");
            sb.AppendLine("begin");
            // Reads the block key and current folio of the active dbconf_bloq entry named by
            // BookName. updlock with holdlock keeps that row locked until the transaction ends, so
            // two runs of this batch cannot both read the same FOL_ACT before the increment below.
            sb.AppendLine(String.Format("select @BookId = cve_bloq, @IdMaestra = FOL_ACT from dbconf_bloq with (updlock, holdlock) where des_bloq = '{0}' and estatus = 'A'",BookName));

            // The column list and the value list must stay in the same order. The XML column is
            // added under the same 36-character test in both lists, so they keep equal length.
            sb.AppendLine("INSERT INTO gMaestraSat ( ");
            sb.Append(FieldNames.FechaTimbrado + "," + FieldNames.Folio + "," + FieldNames.Origen + "," + FieldNames.IdPDF + "," + FieldNames.RazonSocialEmisor + ",");
            sb.Append(FieldNames.RazonSocialReceptor + "," + FieldNames.RFCEmisor + "," + FieldNames.RFCReceptor + "," + FieldNames.Serie + "," + FieldNames.Subtotal + ",");
            sb.Append(FieldNames.Total + "," + FieldNames.uuid + ",");
            if (MaestraInfo.uuid.Length == 36)
            {
                sb.Append(FieldNames.XML + ",");
            }
            sb.Append(FieldNames.TipoComprobante + "," + FieldNames.AgrupacionId + ",");
            sb.Append(FieldNames.Año + "," + FieldNames.Mes + "," + FieldNames.Cancelado + "," + FieldNames.Moneda + "," + FieldNames.TipoDeCambio + ",");
            sb.Append(FieldNames.Informacion + "," + FieldNames.IsValid + "," + FieldNames.ClaveNomina + "," + FieldNames.TipoNomina + "," + FieldNames.PeriodicidadPago + ",");
            sb.Append(FieldNames.FechaPago + "," + FieldNames.FechaFacturacion + ","+FieldNames.CanceladoContabilizado + ","+FieldNames.AcuseCancelado+","+FieldNames.Descuento+",");
            sb.Append(FieldNames.ISHPorcentaje + ","+FieldNames.ISHImporte+","+ FieldNames.Iva+","+FieldNames.VersionCFDI+","+FieldNames.FormaDePago+",");
            sb.Append(FieldNames.MetodoDePago + "," + FieldNames.MontoPago + "," + FieldNames.LugarExpedicion + ",");
            // NUM_DOC takes @IdMaestra, the folio just read, and NUMDOCPADRE and BLQPADRE are
            // written as 0.
            sb.Append("CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,NUM_DOC");
            sb.AppendLine(")VALUES(");
            sb.Append("'"+MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss") + "','" + EscapeText(MaestraInfo.Folio) + "','" + Funciones.sqlEscape(MaestraInfo.Origen) + "'," + MaestraInfo.IdPDF + ",'" + Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor) + "',");
            sb.Append("'" + Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor) + "','" + Funciones.sqlEscape(MaestraInfo.RFCEmisor) + "','" + Funciones.sqlEscape(MaestraInfo.RFCReceptor) + "','" + EscapeText(MaestraInfo.Serie) + "'," + MaestraInfo.Subtotal + ",");
            // The trailing quote after uuid opens the literal for the next value, whether XML or
            // TipoComprobante. That is why the conditional XML value appends its own closing
            // quote, comma and opening quote.
            sb.Append(MaestraInfo.Total + ",'" + EscapeText(MaestraInfo.uuid) + "','");
            if (MaestraInfo.uuid.Length == 36)
            {
                sb.Append(Funciones.sqlEscape(MaestraInfo.XML) + "','");
            }
            sb.Append(Funciones.sqlEscape(MaestraInfo.TipoComprobante) + "'," + MaestraInfo.AgrupacionId + ",");
            sb.Append(MaestraInfo.Año + ",'" + EscapeText(MaestraInfo.Mes) + "'," + (MaestraInfo.Cancelado ? "1" : "0") + ",'" + Funciones.sqlEscape(MaestraInfo.Moneda) + "'," + MaestraInfo.TipoDeCambio + ",");
            sb.Append("'" + Funciones.sqlEscape(MaestraInfo.Informacion) + "'," + (MaestraInfo.IsValid ? "1" : "0") + ",'" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)) + "','" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)) + "','" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)) + "',");
            sb.Append(fechaPago + ",'"+ MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss") + "'," + (MaestraInfo.CanceladoContabilizado? "1":"0") + ",'" + Funciones.sqlEscape(MaestraInfo.AcuseCancelado) +"',"+ MaestraInfo.Descuento + ","+ MaestraInfo.ISHPorcentaje+","+ MaestraInfo.ISHImporte+","+ MaestraInfo.Iva+",'"+ EscapeText(Convert.ToString(MaestraInfo.VersionCFDI))+"','"+ EscapeText(Convert.ToString(MaestraInfo.FormaDePago))+"','" + EscapeText(Convert.ToString(MaestraInfo.MetodoDePago))+"',"+ MaestraInfo.MontoPago+",'"+ EscapeText(MaestraInfo.LugarExpedicion) +"',");
            // @BookId comes from the locked dbconf_bloq read, and USUARIO gets the same initials
            // as ULTIMOUSR in the update branch.
            sb.Append("@BookId,'" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "','" + GLOBAL.gUsuario.Iniciales + "',0,0,@IdMaestra");
            sb.AppendLine(")");
            
            // Advances the folio after the insert. If FOL_ACT was 41, the new row gets NUM_DOC 41,
            // the counter becomes 42, and @IdMaestra keeps 41 for the payment section.
            sb.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");

            sb.AppendLine("end");

            // Covers only the building of the payment SQL text. An exception there, for example
            // from a null Documentos, Impuestos, Retenciones or Traslados list, is rethrown as a
            // plain Exception whose message is prefixed with "Pago: ", and the batch is never
            // executed.
            try
            {
                // Payment rows are replaced only when new payments are supplied.
                if(Pagos != null && Pagos.Count > 0)
                {
                    // Each child level gets a variable for its new row id and one for its
                    // dbconf_bloq block key.
                    sb.AppendLine("declare @IdPago numeric(9,0)");
                    sb.AppendLine("declare @BookId_pago numeric(9,0)");
                    sb.AppendLine("declare @IdDocto numeric(9,0)");
                    sb.AppendLine("declare @BookId_docto numeric(9,0)");
                    sb.AppendLine("declare @IdImpuestoPago numeric(9,0)");
                    sb.AppendLine("declare @BookId_impuesto numeric(9,0)");
                    sb.AppendLine("declare @BookId_retencion numeric(9,0)");
                    sb.AppendLine("declare @IdRetencionPago numeric(9,0)");
                    sb.AppendLine("declare @BookId_traslado numeric(9,0)");
                    sb.AppendLine("declare @IdTrasladoPago numeric(9,0)");
                    // The old payment tree is removed bottom-up. For each payment of this master,
                    // its tax rows are walked to delete their withholding and transfer rows, then
                    // the payment's document and tax rows are deleted. Children are found through
                    // their parents' ids, so parents must be deleted after their children. LOCAL
                    // limits the cursor name to this batch.
                    sb.AppendLine("DECLARE #CURSOR_PAGOS CURSOR LOCAL FOR ");
                    sb.AppendLine(String.Format("select num_doc from {0} where OperacionIdSAT= @IdMaestra and num_doc > 0",PagosHeaderTableName));
                    sb.AppendLine("OPEN #CURSOR_PAGOS ");
                    sb.AppendLine("FETCH NEXT FROM #CURSOR_PAGOS INTO @IdPago");
                    sb.AppendLine("WHILE @@FETCH_STATUS = 0 BEGIN");
                    sb.AppendLine("     DECLARE #CURSOR_IMPUESTOS CURSOR LOCAL FOR ");
                    sb.AppendLine(String.Format("select num_doc from {0} where OperacionIdSAT= @IdPago and num_doc > 0", ImpuestosPagosHeaderTableName));
                    sb.AppendLine("     OPEN #CURSOR_IMPUESTOS ");
                    sb.AppendLine("     FETCH NEXT FROM #CURSOR_IMPUESTOS INTO @IdImpuestoPago ");
                    sb.AppendLine("     WHILE @@FETCH_STATUS = 0 BEGIN  ");
                    sb.AppendLine(String.Format("delete from {0} where OperacionIdSAT=@IdImpuestoPago", RetencionesPagosHeaderTableName));
                    sb.AppendLine(String.Format("delete from {0} where OperacionIdSAT=@IdImpuestoPago", TrasladosPagosHeaderTableName));
                    sb.AppendLine("         FETCH NEXT FROM #CURSOR_IMPUESTOS INTO @IdImpuestoPago ");
                    sb.AppendLine("     END");
                    sb.AppendLine("     CLOSE #CURSOR_IMPUESTOS ");
                    sb.AppendLine("     DEALLOCATE #CURSOR_IMPUESTOS ");
                    sb.AppendLine(String.Format("delete from {0} where OperacionIdSAT=@IdPago", DoctosPagosHeaderTableName));
                    sb.AppendLine(String.Format("delete from {0} where OperacionIdSAT=@IdPago", ImpuestosPagosHeaderTableName));
                    sb.AppendLine("     FETCH NEXT FROM #CURSOR_PAGOS INTO @IdPago");
                    sb.AppendLine("END");
                    sb.AppendLine("CLOSE #CURSOR_PAGOS ");
                    sb.AppendLine("DEALLOCATE #CURSOR_PAGOS ");
                    // The cursor only visited payments with num_doc > 0, while this delete removes
                    // every payment row linked to the master.
                    sb.AppendLine("DELETE FROM " + PagosHeaderTableName + " WHERE OperacionIdSAT=@IdMaestra");

                    // Each payment is inserted under a fresh folio from its own dbconf_bloq entry,
                    // followed by its documents and taxes. Every nested row points to its parent
                    // through OperacionIdSAT.
                    foreach (CLS_PagoSATInfo pago in Pagos)
                    {
                        // @IdPago is reused: after the cursor loop it holds the last fetched id,
                        // and this select overwrites it with the new payment's folio, which the
                        // document and tax inserts below reference.
                        sb.AppendLine(String.Format("select @BookId_pago = cve_bloq, @IdPago = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosPagoSAT"));
                        // Seventeen data columns follow the five fixed ones. The value groups
                        // below keep the same order, three per Append and two in the last.
                        sb.AppendLine(String.Format("insert into {0}(CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", PagosHeaderTableName));

                        sb.Append(String.Format("{0},{1},{2},", "CadPagoSAT", "CertPagoSAT", "CtaBeneficiarioSAT"));
                        sb.Append(String.Format("{0},{1},{2},", "CtaOrdenanteSAT", "FechaPagoSAT", "FormaDePagoPSAT"));
                        sb.Append(String.Format("{0},{1},{2},", "MonedaPSAT", "MontoSAT", "NomBancoOrdExtSAT"));
                        sb.Append(String.Format("{0},{1},{2},", "NumOperacionSAT", "OperacionIdSAT", "RFCSAT"));
                        sb.Append(String.Format("{0},{1},{2},", "RfcEmisorCtaBenSAT", "RfcEmisorCtaOrdSAT", "SelloPagoSAT"));
                        sb.Append(String.Format("{0},{1})", "TipoCadPagoSAT", "TipoCambioPSAT"));
                        // CONT_ENC is always 1 here. FHA_ALTA uses the server's getdate(), whereas
                        // the master row carries the client clock.
                        sb.AppendLine(String.Format("values(@BookId_pago,@IdPago,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));

                        // Every value is quoted, numeric ones included. A null or empty text
                        // becomes an empty literal, except Monto, which becomes '0', and
                        // TipoCambioP, which becomes '1'.
                        sb.Append(String.Format("'{0}','{1}','{2}',",String.IsNullOrEmpty(pago.CadPago) ? "" : EscapeText(pago.CadPago)
                                                                                    , String.IsNullOrEmpty(pago.CertPago) ? "" : EscapeText(pago.CertPago)
                                                                                    , String.IsNullOrEmpty(pago.CtaBeneficiario) ? "" : EscapeText(pago.CtaBeneficiario)));
                        sb.Append(String.Format("'{0}','{1}','{2}',", String.IsNullOrEmpty(pago.CtaOrdenante) ? "" : EscapeText(pago.CtaOrdenante)
                                                                                    , String.IsNullOrEmpty(pago.FechaPago) ? "" : EscapeText(pago.FechaPago)
                                                                                    , String.IsNullOrEmpty(pago.FormaDePagoP) ? "" : EscapeText(pago.FormaDePagoP)));
                        sb.Append(String.Format("'{0}','{1}','{2}',", String.IsNullOrEmpty(pago.MonedaP) ? "" : EscapeText(pago.MonedaP)
                                                                                    , String.IsNullOrEmpty(pago.Monto) ? "0" : EscapeText(pago.Monto)
                                                                                    , String.IsNullOrEmpty(pago.NomBancoOrdExt) ? "" : EscapeText(pago.NomBancoOrdExt)));
                        // OperacionIdSAT is the bare variable @IdMaestra, unquoted, which links
                        // the payment to the master saved above.
                        sb.Append(String.Format("'{0}', {1} ,'{2}',", String.IsNullOrEmpty(pago.NumOperacion) ? "" : EscapeText(pago.NumOperacion)
                                                                                    , "@IdMaestra"
                                                                                    , String.IsNullOrEmpty(pago.RFC) ? "" : EscapeText(pago.RFC)));
                        sb.Append(String.Format("'{0}','{1}','{2}',", String.IsNullOrEmpty(pago.RfcEmisorCtaBen) ? "" : EscapeText(pago.RfcEmisorCtaBen)
                                                                                    , String.IsNullOrEmpty(pago.RfcEmisorCtaOrd) ? "" : EscapeText(pago.RfcEmisorCtaOrd)
                                                                                    , String.IsNullOrEmpty(pago.SelloPago) ? "" : EscapeText(pago.SelloPago)));
                        sb.Append(String.Format("'{0}','{1}');", String.IsNullOrEmpty(pago.TipoCadPago) ? "" : EscapeText(pago.TipoCadPago)
                                                                                    , String.IsNullOrEmpty(pago.TipoCambioP) ? "1" : EscapeText(pago.TipoCambioP)));
                        // Incrementing after each insert gives the next payment the next folio.
                        // Two payments starting at FOL_ACT 7 get 7 and 8, and the counter ends at
                        // 9.
                        sb.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_pago");



                        // Documents link to the payment through @IdPago, which still holds this
                        // payment's folio because nothing overwrites it until the next payment's
                        // select.
                        foreach (CLS_DoctoRelacionadoSATInfo docto in pago.Documentos)
                        {
                            sb.AppendLine(String.Format("select @BookId_docto = cve_bloq, @IdDocto = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosDoctoRelacionadoSAT"));
                            // Eleven data columns follow the five fixed ones, matched in order by
                            // the value groups below.
                            sb.AppendLine(String.Format("insert into {0}(CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", DoctosPagosHeaderTableName));
                            sb.Append(String.Format("{0},{1},{2},", "FolioSAT", "IdDocumentoSAT", "ImpPagadoSAT"));
                            sb.Append(String.Format("{0},{1},{2},", "ImpSaldoAntSAT", "ImpSaldoInsolutoSAT", "MetodoDePagoDRSAT"));
                            sb.Append(String.Format("{0},{1},{2},", "MonedaDRSAT", "NumParcialidadSAT", "OperacionIdSAT"));
                            sb.Append(String.Format("{0},{1})", "SerieSAT", "TipoCambioDRSAT"));
                            sb.AppendLine(String.Format("values(@BookId_docto, @IdDocto,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));

                            // Empty amounts default to '0' and empty texts to an empty literal.
                            sb.Append(String.Format("'{0}','{1}','{2}',", String.IsNullOrEmpty(docto.Folio) ? "" : EscapeText(docto.Folio)
                                                                                        , String.IsNullOrEmpty(docto.IdDocumento) ? "" : EscapeText(docto.IdDocumento)
                                                                                        , String.IsNullOrEmpty(docto.ImpPagado) ? "0" : EscapeText(docto.ImpPagado)));
                            sb.Append(String.Format("'{0}','{1}','{2}',", String.IsNullOrEmpty(docto.ImpSaldoAnt) ? "0" : EscapeText(docto.ImpSaldoAnt)
                                                                                        , String.IsNullOrEmpty(docto.ImpSaldoInsoluto) ? "0" : EscapeText(docto.ImpSaldoInsoluto)
                                                                                        , String.IsNullOrEmpty(docto.MetodoDePagoDR) ? "" : EscapeText(docto.MetodoDePagoDR)));
                            // NumParcialidad is quoted like the rest, while OperacionIdSAT is the
                            // bare variable @IdPago.
                            sb.Append(String.Format("'{0}','{1}', {2} ,", String.IsNullOrEmpty(docto.MonedaDR) ? "" : EscapeText(docto.MonedaDR)
                                                                                        , String.IsNullOrEmpty(docto.NumParcialidad) ? "" : EscapeText(docto.NumParcialidad)
                                                                                        , "@IdPago"));
                            // An empty TipoCambioDR is written as '1', like TipoCambioP on the
                            // payment.
                            sb.Append(String.Format("'{0}','{1}');", String.IsNullOrEmpty(docto.Serie) ? "" : EscapeText(docto.Serie)
                                                                                        , String.IsNullOrEmpty(docto.TipoCambioDR) ? "1" : EscapeText(docto.TipoCambioDR)));
                            sb.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_docto");
                        }
                        // Tax rows also link to @IdPago. Their withholding and transfer rows must
                        // be emitted right after each tax row, because they read @IdImpuestoPago,
                        // which the next tax row's select replaces.
                        foreach (CLS_ImpuestosSATInfo Impuestos in pago.Impuestos)
                        {
                            sb.AppendLine(String.Format("select @BookId_impuesto = cve_bloq, @IdImpuestoPago = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosImpuestosSAT"));
                            sb.AppendLine(String.Format("insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", ImpuestosPagosHeaderTableName));
                            sb.Append(String.Format("{0},{1},{2})", "OperacionIdSAT", "TotalImpuestosRetenidosSAT", "TotalImpuestosTrasladadosSAT"));
                            sb.AppendLine(String.Format("values(@BookId_impuesto, @IdImpuestoPago,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));

                            // Both totals default to '0' when empty.
                            sb.Append(String.Format("{0},'{1}','{2}');", "@IdPago"
                                                                        , String.IsNullOrEmpty(Impuestos.TotalImpuestosRetenidos) ? "0" : EscapeText(Impuestos.TotalImpuestosRetenidos)
                                                                        , String.IsNullOrEmpty(Impuestos.TotalImpuestosTrasladados) ? "0" : EscapeText(Impuestos.TotalImpuestosTrasladados)));
                            sb.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_impuesto");

                            // Each withholding row points at the tax row just inserted through
                            // @IdImpuestoPago.
                            foreach (CLS_RetencionSATInfo retencion in Impuestos.Retenciones)
                            {
                                sb.AppendLine(String.Format("select @BookId_retencion = cve_bloq, @IdRetencionPago = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosRetencionSAT"));
                                sb.AppendLine(String.Format("insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", RetencionesPagosHeaderTableName));
                                sb.Append(String.Format("{0},{1},{2})", "OperacionIdSAT", "ImporteSAT", "ImpuestoSAT"));
                                sb.AppendLine(String.Format("values(@BookId_retencion, @IdRetencionPago,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));

                                sb.Append(String.Format("{0},'{1}','{2}');", "@IdImpuestoPago"
                                                                            , String.IsNullOrEmpty(retencion.Importe) ? "0" : EscapeText(retencion.Importe)
                                                                            , String.IsNullOrEmpty(retencion.Impuesto) ? "" : EscapeText(retencion.Impuesto)));
                                sb.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_retencion");
                            }
                            // Transfer rows follow the same pattern with two extra columns.
                            // Importe, TasaOCuota and TipoFactor default to '0', and Impuesto
                            // defaults to an empty literal.
                            foreach (CLS_TrasladoSATInfo traslado in Impuestos.Traslados)
                            {
                                sb.AppendLine(String.Format("select @BookId_traslado = cve_bloq, @IdTrasladoPago = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosTrasladoSAT"));
                                sb.AppendLine(String.Format("insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", TrasladosPagosHeaderTableName));
                                sb.Append(String.Format("{0},{1},{2},", "OperacionIdSAT", "ImporteSAT", "ImpuestoSAT"));
                                sb.Append(String.Format("{0},{1})", "TasaOCuotaSAT", "TipoFactorSAT"));
                                sb.AppendLine(String.Format("values(@BookId_traslado, @IdTrasladoPago,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));

                                sb.Append(String.Format(" {0} ,'{1}','{2}',", "@IdImpuestoPago"
                                                                            , String.IsNullOrEmpty(traslado.Importe) ? "0" : EscapeText(traslado.Importe)
                                                                            , String.IsNullOrEmpty(traslado.Impuesto) ? "" : EscapeText(traslado.Impuesto)));
                                sb.Append(String.Format("'{0}','{1}');", String.IsNullOrEmpty(traslado.TasaOCuota) ? "0" : EscapeText(traslado.TasaOCuota)
                                                                        , String.IsNullOrEmpty(traslado.TipoFactor) ? "0" : EscapeText(traslado.TipoFactor)));
                                sb.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_traslado");
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the message text is carried over; the original exception type and stack
                // trace are not kept.
                throw new Exception("Pago: " +  ex.Message);
            }

            // Reached only when nothing was raised. Outside a CATCH block ERROR_MESSAGE() returns
            // NULL, so ISNULL yields an empty string, which the caller reads as success. This
            // select runs inside the transaction, just before commit.
            sb.AppendLine("SELECT ISNULL(ERROR_MESSAGE(),'') AS ErrorMessage, ISNULL(@IdMaestra,0) AS IdMaestra");
            sb.AppendLine("commit tran");
            sb.AppendLine("end try");
            sb.AppendLine("begin catch");
            // Any error returns the same two-column shape with the message. @IdMaestra may still
            // hold a folio or an existing id even though the rollback undoes the writes, so
            // callers should test the message first.
            sb.AppendLine("SELECT ERROR_MESSAGE() AS ErrorMessage, ISNULL(@IdMaestra,0) AS IdMaestra");
            sb.AppendLine("rollback tran");
            sb.AppendLine("end catch ");

            // The whole batch is sent at once, and the single result set produced by whichever
            // final select ran supplies row 0.
            DataTable dt = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString, 999);
            // IdMaestra is set before the message is returned, in the error case too, and becomes
            // 0 when @IdMaestra was NULL.
            IdMaestra = Convert.ToInt32(dt.Rows[0]["IdMaestra"].ToString());
            return dt.Rows[0]["ErrorMessage"].ToString();

        }


        #endregion
    }
}
