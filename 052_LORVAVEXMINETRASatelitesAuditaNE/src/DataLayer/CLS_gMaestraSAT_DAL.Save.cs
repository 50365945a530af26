/*
 * Saves one comprobante into the audit tables by building a single T-SQL batch as text and running
 * it once through SqlHelper.ExecuteScalar. The batch is one transaction inside TRY/CATCH. It
 * upserts the gMaestraSat row and the comprobante header, both matched by uuid, then replaces the
 * concept details, the transferred and withheld taxes and, when payments are given, the
 * payment-complement tree. The T-SQL variable @IdMaestra carries the master NUM_DOC into every
 * later statement as the parent key. New rows take NUM_DOC from a dbconf_bloq FOL_ACT counter,
 * which is bumped after each insert.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.ErrorManagment;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using System.Data.SqlClient;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    // Funciones here is EVRERA's class: the library's namespace Core.Funciones would hide it from the usings above
    using Funciones = LORVAVEX.EVRERA.Funciones;

    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        /// <summary>
        /// Inserta o Actualiza un comprobante en las tablas de Maestras
        /// </summary>
        public int Save(CLS_gMaestraInfo MaestraInfo, CLS_gComprobanteInfo ComprobanteInfo, List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados, List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos, List<CLS_PagoSATInfo> Pagos = null)
        {
            // Save returns the value of the batch's final "select @IdMaestra". That is the
            // existing master NUM_DOC when the uuid was already stored, or the folio just reserved
            // when it was new. MaestraInfo is changed in place before any SQL is built.
            // ImpuestosTrasladados and ImpuestosRetenidos are enumerated without checks, so they
            // must not be null; an empty list only clears the stored taxes. Nothing reaches the
            // database until the final ExecuteScalar call, so an exception while the string is
            // being built leaves the tables untouched.
            StringBuilder SelectSave = new StringBuilder();
            // The CLS_MAESTRA instance is used only to look up table names through
            // GetHeaderTableName and GetDetailTableName; the batch embeds whatever names they
            // return.
            CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA master = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            // Each tax table name is looked up once and reused in both its DELETE and its INSERT
            // statements, so both act on the same table.
            string impuestosTrasladosTable = master.GetHeaderTableName("Aud_ImpuestosTraslados");
            string impuestosRetencionesTable = master.GetHeaderTableName("Aud_ImpuestosRetenciones");

            //preparar
            MaestraInfo.RazonSocialEmisor = MaestraInfo.RazonSocialEmisor != null ? MaestraInfo.RazonSocialEmisor : "";
            // Null strings are replaced by "" on the caller's own object, so after Save these
            // properties are no longer null. Fields not normalized here, such as Origen, the RFCs,
            // Moneda and XML, are passed on as they are.
            MaestraInfo.RazonSocialReceptor = MaestraInfo.RazonSocialReceptor != null ? MaestraInfo.RazonSocialReceptor : "";

            MaestraInfo.Serie = MaestraInfo.Serie != null ? MaestraInfo.Serie : "";
            MaestraInfo.Folio = MaestraInfo.Folio != null ? MaestraInfo.Folio : "";
            MaestraInfo.Informacion = MaestraInfo.Informacion != null ? MaestraInfo.Informacion : "";

            // IsNullOrEmpty gives the same result as the null checks beside it: an empty value
            // stays empty and a null becomes "".
            MaestraInfo.AcuseCancelado = !string.IsNullOrEmpty(MaestraInfo.AcuseCancelado)
                ? MaestraInfo.AcuseCancelado
                : "";

            // These three are later passed through Convert.ToString, which returns a string
            // argument unchanged, so the normalization here is what keeps them non-null.
            MaestraInfo.ClaveNomina = MaestraInfo.ClaveNomina != null ? MaestraInfo.ClaveNomina : "";
            MaestraInfo.TipoNomina = MaestraInfo.TipoNomina != null ? MaestraInfo.TipoNomina : "";
            MaestraInfo.PeriodicidadPago = MaestraInfo.PeriodicidadPago != null ? MaestraInfo.PeriodicidadPago : "";

            // FormaDePago and MetodoDePago go through EscapeSqlText on the update path and through
            // Funciones.sqlEscape on the insert path.
            MaestraInfo.FormaDePago = MaestraInfo.FormaDePago != null ? MaestraInfo.FormaDePago : "";
            MaestraInfo.MetodoDePago = MaestraInfo.MetodoDePago != null ? MaestraInfo.MetodoDePago : "";

            // FechaPago is formatted once and reused by both the UPDATE and the INSERT. The "H"
            // specifier gives a 24-hour hour with no leading zero, so 9 a.m. renders as "9:05:00"
            // and 9 p.m. as "21:05:00".
            string FechaPago = MaestraInfo.FechaPago.ToString("yyyy-MM-dd H:mm:ss");
            // Any FechaPago in year 1, which includes DateTime's default value, is replaced by a
            // fixed literal. None of the other dates in this method get such a substitution.
            FechaPago = MaestraInfo.FechaPago.Year == 1 ? "1953-01-01 00:00:000" : FechaPago;

            // SaldosFields supplies the gMaestraSat column names, and the same property is used in
            // the UPDATE SET list and in the INSERT column list.
            CLS_gMaestraSATFieldNames SaldosFields = new CLS_gMaestraSATFieldNames();
            // These variables live for the whole batch. @IdMaestra holds the master NUM_DOC,
            // @BookId is reused for whichever dbconf_bloq row was read last, and @Id holds the
            // folio of each tax row.
            SelectSave.AppendLine("declare @IdMaestra numeric(9,0);");
            SelectSave.AppendLine("declare @Id numeric(9,0);");
            SelectSave.AppendLine("declare @BookId numeric(9,0);");
            // BEGIN TRAN comes before BEGIN TRY, and COMMIT is the last statement inside the TRY.
            // Every statement of the batch therefore commits together or, through the CATCH block,
            // not at all.
            SelectSave.AppendLine("begin tran");
            SelectSave.AppendLine("begin try");

            // If no row matches, the SELECT assigns nothing and @IdMaestra stays NULL. "NULL > 0"
            // is not true, so the IF then takes the insert branch.
            SelectSave.AppendLine(string.Format("select @IdMaestra = isnull(num_doc, 0) from gmaestraSAT where uuidSAT = '{0}' and num_doc > 0", EscapeSqlText(Convert.ToString(MaestraInfo.uuid))));
            SelectSave.AppendLine("if (@IdMaestra > 0)");
            SelectSave.AppendLine("begin");

            //Actualizar Maeztra
            SelectSave.AppendLine(" UPDATE gMaestraSat SET ");
            // On the update path every listed column is overwritten from MaestraInfo, so a field
            // left at its default on the object replaces the stored value. Text is quoted after
            // escaping, numbers are written bare through ToString(), and booleans become 1 or 0.
            SelectSave.Append(SaldosFields.FechaTimbrado + " = '" + MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss") + "',");
            SelectSave.Append(SaldosFields.Folio + " = '" + EscapeSqlText(MaestraInfo.Folio) + "',");
            SelectSave.Append(SaldosFields.Origen + " = '" + Funciones.sqlEscape(MaestraInfo.Origen) + "',");
            SelectSave.Append(SaldosFields.IdPDF + " = " + MaestraInfo.IdPDF.ToString() + ",");
            SelectSave.Append(SaldosFields.RazonSocialEmisor + " = '" + Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor) + "',");
            SelectSave.Append(SaldosFields.RazonSocialReceptor + " = '" + Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor) + "',");
            SelectSave.Append(SaldosFields.RFCEmisor + " = '" + Funciones.sqlEscape(MaestraInfo.RFCEmisor) + "',");
            SelectSave.Append(SaldosFields.RFCReceptor + " = '" + Funciones.sqlEscape(MaestraInfo.RFCReceptor) + "',");
            SelectSave.Append(SaldosFields.Serie + " = '" + EscapeSqlText(MaestraInfo.Serie) + "',");
            SelectSave.Append(SaldosFields.Subtotal + " = " + MaestraInfo.Subtotal.ToString() + ",");
            SelectSave.Append(SaldosFields.Total + " = " + MaestraInfo.Total.ToString() + ",");
            SelectSave.Append(SaldosFields.TipoComprobante + " = '" + Funciones.sqlEscape(MaestraInfo.TipoComprobante) + "',");
            SelectSave.Append(SaldosFields.AgrupacionId + " = " + MaestraInfo.AgrupacionId.ToString() + ",");
            SelectSave.Append(SaldosFields.Año + " = " + MaestraInfo.Año.ToString() + ",");
            // Mes is converted to text and stored as a quoted literal, while Año is written as a
            // bare number.
            SelectSave.Append(SaldosFields.Mes + " = '" + EscapeSqlText(Convert.ToString(MaestraInfo.Mes)) + "',");
            SelectSave.Append(SaldosFields.Cancelado + " = " + (MaestraInfo.Cancelado ? "1" : "0") + ",");
            SelectSave.Append(SaldosFields.Moneda + " = '" + Funciones.sqlEscape(MaestraInfo.Moneda) + "',");
            SelectSave.Append(SaldosFields.TipoDeCambio + " = " + MaestraInfo.TipoDeCambio.ToString() + ",");
            SelectSave.Append(SaldosFields.Informacion + " = '" + Funciones.sqlEscape(MaestraInfo.Informacion) + "',");
            SelectSave.Append(SaldosFields.IsValid + " = " + (MaestraInfo.IsValid ? "1" : "0") + ",");
            SelectSave.Append(SaldosFields.ClaveNomina + " = '" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)) + "',");
            SelectSave.Append(SaldosFields.TipoNomina + " = '" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)) + "',");
            SelectSave.Append(SaldosFields.PeriodicidadPago + " = '" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)) + "',");
            SelectSave.Append(SaldosFields.FechaPago + " = '" + FechaPago + "',");
            SelectSave.Append(SaldosFields.FechaFacturacion + " = '" + MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss") + "',");
            SelectSave.Append(SaldosFields.CanceladoContabilizado + " = " + (MaestraInfo.CanceladoContabilizado ? "1" : "0") + ",");
            SelectSave.Append(SaldosFields.AcuseCancelado + " = '" + Funciones.sqlEscape(MaestraInfo.AcuseCancelado) + "',");
            SelectSave.Append(SaldosFields.Iva + " = " + MaestraInfo.Iva.ToString() + ",");
            // The uuid column is rewritten with the same value used in the WHERE clause, so it
            // does not change on this path.
            SelectSave.Append(SaldosFields.uuid + " = '" + EscapeSqlText(Convert.ToString(MaestraInfo.uuid)) + "',");
            SelectSave.Append(SaldosFields.Descuento + " = " + MaestraInfo.Descuento.ToString() + ",");
            SelectSave.Append(SaldosFields.ISHPorcentaje + " = " + MaestraInfo.ISHPorcentaje.ToString() + ",");
            SelectSave.Append(SaldosFields.ISHImporte + " = " + MaestraInfo.ISHImporte.ToString() + ",");
            SelectSave.Append(SaldosFields.VersionCFDI + " = '" + EscapeSqlText(Convert.ToString(MaestraInfo.VersionCFDI)) + "',");
            SelectSave.Append(SaldosFields.XML + " = '" + Funciones.sqlEscape(MaestraInfo.XML) + "',");
            SelectSave.Append(SaldosFields.FormaDePago + " = '" + EscapeSqlText(MaestraInfo.FormaDePago) + "',");
            SelectSave.Append(SaldosFields.MetodoDePago + " = '" + EscapeSqlText(MaestraInfo.MetodoDePago) + "',");
            // FHA_CAMBIO takes the application's clock and ULTIMOUSR takes the current user's
            // initials from GLOBAL.gUsuario. This is the last SET item, so it carries no trailing
            // comma.
            SelectSave.Append("FHA_CAMBIO='" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "', ULTIMOUSR='" + GLOBAL.gUsuario.Iniciales + "'");
            // The WHERE matches by uuid rather than by @IdMaestra. Every row with that uuid is
            // updated, including any whose num_doc is not above zero, which the lookup skipped.
            SelectSave.AppendLine("WHERE " + SaldosFields.uuid + "='" + EscapeSqlText(Convert.ToString(MaestraInfo.uuid)) + "'");
            SelectSave.AppendLine("end");
            SelectSave.AppendLine("else");
            //guardar nueva maestra
            SelectSave.AppendLine("begin");
            // On the insert path, the active dbconf_bloq row named BookName supplies the book key
            // (@BookId) and the next folio (FOL_ACT), which becomes NUM_DOC. UPDLOCK with HOLDLOCK
            // keeps that counter row locked until the transaction ends, so two saves cannot read
            // the same FOL_ACT before one of them increments it. If no active row matches, both
            // variables stay NULL.
            SelectSave.AppendLine(string.Format("select @BookId = cve_bloq, @IdMaestra = FOL_ACT from dbconf_bloq with (updlock, holdlock) where des_bloq = '{0}' and estatus = 'A'", BookName));
            // The column list here and the VALUES list below are positional. A column added to or
            // moved in one list must be changed at the same place in the other.
            SelectSave.AppendLine("INSERT INTO gMaestraSat ( ");
            SelectSave.Append(SaldosFields.FechaTimbrado + "," + SaldosFields.Folio + "," + SaldosFields.Origen + "," + SaldosFields.IdPDF + "," + SaldosFields.RazonSocialEmisor + ",");
            SelectSave.Append(SaldosFields.RazonSocialReceptor + "," + SaldosFields.RFCEmisor + "," + SaldosFields.RFCReceptor + "," + SaldosFields.Serie + "," + SaldosFields.Subtotal + ",");
            SelectSave.Append(SaldosFields.Total + "," + SaldosFields.uuid + "," + SaldosFields.XML + "," + SaldosFields.TipoComprobante + "," + SaldosFields.AgrupacionId + ",");
            SelectSave.Append(SaldosFields.Año + "," + SaldosFields.Mes + "," + SaldosFields.Cancelado + "," + SaldosFields.Moneda + "," + SaldosFields.TipoDeCambio + ",");
            SelectSave.Append(SaldosFields.Informacion + "," + SaldosFields.IsValid + "," + SaldosFields.ClaveNomina + "," + SaldosFields.TipoNomina + "," + SaldosFields.PeriodicidadPago + ",");
            SelectSave.Append(SaldosFields.FechaPago + "," + SaldosFields.FechaFacturacion + "," + SaldosFields.CanceladoContabilizado + "," + SaldosFields.AcuseCancelado + "," + SaldosFields.Descuento + "," + SaldosFields.ISHPorcentaje + "," + SaldosFields.ISHImporte + "," + SaldosFields.Iva + "," + SaldosFields.VersionCFDI + "," + SaldosFields.FormaDePago + "," + SaldosFields.MetodoDePago + ",");
            SelectSave.Append("CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,NUM_DOC");
            SelectSave.AppendLine(")VALUES(");
            SelectSave.Append("'" + MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss") + "','" + EscapeSqlText(MaestraInfo.Folio) + "','" + Funciones.sqlEscape(MaestraInfo.Origen) + "'," + MaestraInfo.IdPDF.ToString() + ",'" + Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor) + "',");
            SelectSave.Append("'" + Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor) + "','" + Funciones.sqlEscape(MaestraInfo.RFCEmisor) + "','" + Funciones.sqlEscape(MaestraInfo.RFCReceptor) + "','" + EscapeSqlText(MaestraInfo.Serie) + "'," + MaestraInfo.Subtotal.ToString() + ",");
            SelectSave.Append(MaestraInfo.Total.ToString() + ",'" + EscapeSqlText(Convert.ToString(MaestraInfo.uuid)) + "','" + Funciones.sqlEscape(MaestraInfo.XML) + "','" + Funciones.sqlEscape(MaestraInfo.TipoComprobante) + "'," + MaestraInfo.AgrupacionId.ToString() + ",");
            SelectSave.Append(MaestraInfo.Año.ToString() + ",'" + EscapeSqlText(Convert.ToString(MaestraInfo.Mes)) + "'," + (MaestraInfo.Cancelado ? "1" : "0") + ",'" + Funciones.sqlEscape(MaestraInfo.Moneda) + "'," + MaestraInfo.TipoDeCambio.ToString() + ",");
            SelectSave.Append("'" + Funciones.sqlEscape(MaestraInfo.Informacion) + "'," + (MaestraInfo.IsValid ? "1" : "0") + ",'" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)) + "','" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)) + "','" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)) + "',");
            SelectSave.Append("'" + FechaPago + "','" + MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss") + "'," + (MaestraInfo.CanceladoContabilizado ? "1" : "0") + ",'" + Funciones.sqlEscape(MaestraInfo.AcuseCancelado) + "'," + MaestraInfo.Descuento.ToString() + "," + MaestraInfo.ISHPorcentaje.ToString() + "," + MaestraInfo.ISHImporte.ToString() + "," + MaestraInfo.Iva.ToString() + ",'" + EscapeSqlText(Convert.ToString(MaestraInfo.VersionCFDI)) + "','" + Funciones.sqlEscape(MaestraInfo.FormaDePago) + "','" + Funciones.sqlEscape(MaestraInfo.MetodoDePago) + "',");
            // NUM_DOC receives @IdMaestra, the folio read just above. After this branch @IdMaestra
            // is the new row's number, the same role it plays after the lookup on the update path.
            // Both parent columns are set to 0.
            SelectSave.Append("@BookId,'" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "','" + GLOBAL.gUsuario.Iniciales + "',0,0,@IdMaestra");
            SelectSave.AppendLine(")");
            // Example: with FOL_ACT = 120, the new master gets NUM_DOC 120 and the counter moves
            // to 121 for the next save. Every later "select FOL_ACT, insert, fol_act + 1" triple
            // in this batch follows the same scheme.
            SelectSave.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
            SelectSave.AppendLine("end");

            //comprobante
            string txt_comprobante_header = master.GetHeaderTableName("gComprobanteSATENC");
            // The comprobante header and its details live in two tables resolved from one logical
            // name. Header rows are matched by uuidSAT and detail rows by Num_Doc.
            string txt_comprobante_detail = master.GetDetailTableName("gComprobanteSATENC");
            // @IdComprobante holds the header's NUM_DOC and @cve_enc its CVE_ENC; the detail
            // inserts need both.
            SelectSave.AppendLine("declare @IdComprobante numeric(9,0)");
            SelectSave.AppendLine("declare @cve_enc numeric(9,0)");
            // When a header matches, this lookup also overwrites @BookId with the header's
            // cve_bloq, so details on the update path are tagged with the header's book. With no
            // match, both new variables stay NULL and @BookId keeps its earlier value, and the
            // insert branch then reads @BookId again.
            SelectSave.AppendLine(string.Format("select @IdComprobante = num_doc, @cve_enc = cve_enc, @BookId = cve_bloq from {0} where uuidSAT = '{1}' and num_doc > 0", txt_comprobante_header, EscapeSqlText(Convert.ToString(MaestraInfo.uuid))));
            SelectSave.AppendLine("if (@IdComprobante > 0)");
            SelectSave.AppendLine("begin");

            // On the update path fha_cambio uses the server's getdate(), whereas the master row
            // takes the application's DateTime.Now.
            SelectSave.AppendLine(string.Format("update {0} set fha_cambio = getdate(), ultimousr = '{1}',", txt_comprobante_header, GLOBAL.gUsuario.Iniciales));
            SelectSave.Append(string.Format("{0} = '{1}', ", "CantidadConLetraSAT", Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "CondicionesDePagoSAT", Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "DescuentoSAT", ComprobanteInfo.Descuento));
            SelectSave.Append(string.Format("{0} = '{1}', ", "EmisorCalleSAT", Funciones.sqlEscape(ComprobanteInfo.EmisorCalle)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "EmisorCodigoPostalSAT", EscapeSqlText(Convert.ToString(ComprobanteInfo.EmisorCodigoPostal))));
            SelectSave.Append(string.Format("{0} = '{1}', ", "EmisorColoniaSAT", Funciones.sqlEscape(ComprobanteInfo.EmisorColonia)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "EmisorEstadoSAT", Funciones.sqlEscape(ComprobanteInfo.EmisorEstado)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "EmisorMunicipioSAT", Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "EmisorNoExteriorSAT", Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "EmisorPaisSAT", Funciones.sqlEscape(ComprobanteInfo.EmisorPais)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "EmisorRazonSocialSAT", Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "EmisorRFCSAT", Funciones.sqlEscape(ComprobanteInfo.EmisorRFC)));
            // The header's FechaTimbradoSAT uses a month-first layout with a two-digit 24-hour
            // hour. The master row's dates use a year-first layout instead.
            SelectSave.Append(string.Format("{0} = '{1}', ", "FechaTimbradoSAT", ComprobanteInfo.FechaTimbrado.ToString("MM/dd/yyyy HH:mm:ss")));
            SelectSave.Append(string.Format("{0} = '{1}', ", "FolioSAT", EscapeSqlText(Convert.ToString(ComprobanteInfo.Folio))));
            SelectSave.Append(string.Format("{0} = '{1}', ", "FormaDePagoSAT", Funciones.sqlEscape(ComprobanteInfo.FormaDePago)));
            // IdgMaestraSAT is reset to @IdMaestra on every save. This ties the header to the
            // master row that was resolved or created above.
            SelectSave.Append(string.Format("{0} = @IdMaestra, ", "IdgMaestraSAT"));
            SelectSave.Append(string.Format("{0} = {1}, ", "IvaSAT", ComprobanteInfo.Iva));
            SelectSave.Append(string.Format("{0} = '{1}', ", "SATNoCertificadoSAT", Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "ReceptorCalleSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "ReceptorCodigoPostalSAT", EscapeSqlText(Convert.ToString(ComprobanteInfo.ReceptorCodigoPostal))));
            SelectSave.Append(string.Format("{0} = '{1}', ", "ReceptorColoniaSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "ReceptorEstadoSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "ReceptorMunicipioSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "ReceptorNoExteriorSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "ReceptorPaisSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorPais)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "ReceptorRazonSocialSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "ReceptorRFCSAT", Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "SelloCFDSAT", Funciones.sqlEscape(ComprobanteInfo.SelloCFD)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "SATSelloSAT", Funciones.sqlEscape(ComprobanteInfo.SelloSAT)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "SerieSAT", EscapeSqlText(Convert.ToString(ComprobanteInfo.Serie))));
            SelectSave.Append(string.Format("{0} = {1}, ", "SubtotalSAT", ComprobanteInfo.Subtotal));
            SelectSave.Append(string.Format("{0} = {1}, ", "TotalSAT", ComprobanteInfo.Total));
            // Confirmacion, the related-CFDI fields and the three receptor fields below are
            // escaped with EscapeSqlText here, but with Funciones.sqlEscape in the insert branch.
            SelectSave.Append(string.Format("{0} = '{1}', ", "ConfirmacionSAT", EscapeSqlText(ComprobanteInfo.Confirmacion)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "TipoRelacionSAT", EscapeSqlText(ComprobanteInfo.CfdiRelacionadoTipoRelacion)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "CfdiRelacionadoUUIDSAT", EscapeSqlText(ComprobanteInfo.CfdiRelacionadoUUID)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "ReceptorResidenciafiscalSAT", EscapeSqlText(ComprobanteInfo.ReceptorResidenciafiscal)));
            SelectSave.Append(string.Format("{0} = '{1}', ", "ReceptorNumRegIdTribSAT", EscapeSqlText(ComprobanteInfo.ReceptorNumregidtrib)));
            // The last SET item has no trailing comma, so any item appended after it must add one
            // here.
            SelectSave.Append(string.Format("{0} = '{1}' ", "ReceptorUsoCFDISAT", EscapeSqlText(ComprobanteInfo.ReceptorUsoCFDI)));
            // The header is updated by the Num_Doc found in the lookup, not by uuid.
            SelectSave.AppendLine(string.Format("where {0} = @IdComprobante; ", "Num_Doc"));
            SelectSave.AppendLine("end");
            SelectSave.AppendLine("else");
            SelectSave.AppendLine("begin");
            // On the insert path, the header folio comes from the dbconf_bloq row named with the
            // logical "gComprobanteSATENC", not with the resolved physical table name.
            SelectSave.AppendLine(string.Format("select @BookId = cve_bloq, @IdComprobante = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "gComprobanteSATENC"));
            // Five bookkeeping columns come first, then groups of three that VALUES follows in the
            // same order. UUIDSAT takes ComprobanteInfo.UUID, while the lookup used
            // MaestraInfo.uuid. CONT_ENC is written as 1.
            SelectSave.AppendLine(string.Format("insert into {0} (CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", txt_comprobante_header));
            SelectSave.Append(string.Format("{0},{1},{2},", "CantidadConLetraSAT", "CondicionesDePagoSAT", "DescuentoSAT"));
            SelectSave.Append(string.Format("{0},{1},{2},", "EmisorCalleSAT", "EmisorCodigoPostalSAT", "EmisorColoniaSAT"));
            SelectSave.Append(string.Format("{0},{1},{2},", "EmisorEstadoSAT", "EmisorMunicipioSAT", "EmisorNoExteriorSAT"));
            SelectSave.Append(string.Format("{0},{1},{2},", "EmisorPaisSAT", "EmisorRazonSocialSAT", "EmisorRFCSAT"));
            SelectSave.Append(string.Format("{0},{1},{2},", "FechaTimbradoSAT", "FolioSAT", "FormaDePagoSAT"));
            SelectSave.Append(string.Format("{0},{1},{2},", "IdgMaestraSAT", "IvaSAT", "SATNoCertificadoSAT"));
            SelectSave.Append(string.Format("{0},{1},{2},", "ReceptorCalleSAT", "ReceptorCodigoPostalSAT", "ReceptorColoniaSAT"));
            SelectSave.Append(string.Format("{0},{1},{2},", "ReceptorEstadoSAT", "ReceptorMunicipioSAT", "ReceptorNoExteriorSAT"));
            SelectSave.Append(string.Format("{0},{1},{2},", "ReceptorPaisSAT", "ReceptorRazonSocialSAT", "ReceptorRFCSAT"));
            SelectSave.Append(string.Format("{0},{1},{2},", "SelloCFDSAT", "SATSelloSAT", "SerieSAT"));
            SelectSave.Append(string.Format("{0},{1},{2},", "SubtotalSAT", "TotalSAT", "UUIDSAT"));
            SelectSave.Append(string.Format("{0},{1},{2},", "ConfirmacionSAT", "TipoRelacionSAT", "CfdiRelacionadoUUIDSAT"));
            SelectSave.Append(string.Format("{0},{1},{2})", "ReceptorResidenciafiscalSAT", "ReceptorNumRegIdTribSAT", "ReceptorUsoCFDISAT"));
            SelectSave.AppendLine(string.Format("values(@BookId,@IdComprobante,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));
            SelectSave.Append(string.Format("'{0}','{1}',{2},", Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra), Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago), ComprobanteInfo.Descuento));
            SelectSave.Append(string.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.EmisorCalle), EscapeSqlText(Convert.ToString(ComprobanteInfo.EmisorCodigoPostal)), Funciones.sqlEscape(ComprobanteInfo.EmisorColonia)));
            SelectSave.Append(string.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.EmisorEstado), Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio), Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior)));
            SelectSave.Append(string.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.EmisorPais), Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial), Funciones.sqlEscape(ComprobanteInfo.EmisorRFC)));
            SelectSave.Append(string.Format("'{0}','{1}','{2}',", ComprobanteInfo.FechaTimbrado.ToString("MM/dd/yyyy HH:mm:ss"), EscapeSqlText(Convert.ToString(ComprobanteInfo.Folio)), Funciones.sqlEscape(ComprobanteInfo.FormaDePago)));
            SelectSave.Append(string.Format("@IdMaestra,{0},'{1}',", ComprobanteInfo.Iva, Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT)));
            SelectSave.Append(string.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle), EscapeSqlText(Convert.ToString(ComprobanteInfo.ReceptorCodigoPostal)), Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia)));
            SelectSave.Append(string.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado), Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio), Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior)));
            SelectSave.Append(string.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.ReceptorPais), Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial), Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC)));
            SelectSave.Append(string.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.SelloCFD), Funciones.sqlEscape(ComprobanteInfo.SelloSAT), EscapeSqlText(Convert.ToString(ComprobanteInfo.Serie))));
            SelectSave.Append(string.Format("{0},{1},'{2}',", ComprobanteInfo.Subtotal, ComprobanteInfo.Total, EscapeSqlText(Convert.ToString(ComprobanteInfo.UUID))));
            SelectSave.Append(string.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.Confirmacion), Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion), Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID)));
            SelectSave.Append(string.Format("'{0}','{1}','{2}');", Funciones.sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal), Funciones.sqlEscape(ComprobanteInfo.ReceptorNumregidtrib), Funciones.sqlEscape(ComprobanteInfo.ReceptorUsoCFDI)));
            // The detail rows need CVE_ENC. On this path it comes from scope_identity(), which
            // returns the identity value generated by the header insert just above in the same
            // scope. On the update path @cve_enc was already set by the lookup.
            SelectSave.AppendLine("select @cve_enc = scope_identity();");
            // The folio used as @IdComprobante is consumed by bumping the counter, the same way as
            // for the master.
            SelectSave.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
            SelectSave.AppendLine("end");
            // Details are replaced, not merged: every row under this header's Num_Doc is deleted
            // first, on both paths.
            SelectSave.AppendLine(string.Format("delete {0} where {1} = @IdComprobante", txt_comprobante_detail, "Num_Doc"));

            // When Detalle is null or empty, no detail rows are inserted. The DELETE above has
            // still run, so saving with no concepts clears the stored ones.
            if (ComprobanteInfo.Detalle != null && ComprobanteInfo.Detalle.Count > 0)
            {
                foreach (var detail in ComprobanteInfo.Detalle)
                {
                    // There is one INSERT per concept, each with CONT_DET = 1 and no folio of its
                    // own. All of them share the header's @BookId, @cve_enc and @IdComprobante as
                    // keys.
                    SelectSave.AppendLine(string.Format("insert into {0}(CVE_BLOQ,CVE_ENC,NUM_DOC,FHA_ALTA,USUARIO,CONT_DET,", txt_comprobante_detail));
                    SelectSave.Append(string.Format("{0},{1},", "Cantidad", "Descripcion"));
                    SelectSave.Append(string.Format("{0},{1},{2},", "Importe", "noIdentificacion", "unidad"));
                    SelectSave.Append(string.Format("{0},", "valorUnitario"));
                    SelectSave.Append(string.Format("{0},{1},{2},", "ClaveProducto", "ClaveProdServ", "ClaveUnidad"));
                    SelectSave.Append(string.Format("{0},{1},{2},", "DescuentoConcepto", "TrasladoBase", "TrasladoImpuesto"));
                    SelectSave.Append(string.Format("{0},{1},{2},", "TrasladoTipoFactor", "TrasladoTasaoCuota", "TrasladoImporte"));
                    SelectSave.Append(string.Format("{0},{1},{2},", "RetencionBase", "RetencionImpuesto", "RetencionTipoFactor"));
                    SelectSave.Append(string.Format("{0},{1})", "RetencionTasaoCuota", "RetencionImporte"));
                    SelectSave.AppendLine(string.Format("values(@BookId,@cve_enc,@IdComprobante,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));
                    // Numeric concept fields (Cantidad, Importe, valorUnitario, tax bases, rates
                    // and amounts) are written bare through string.Format. Text fields are quoted
                    // and escaped.
                    SelectSave.Append(string.Format("{0},'{1}',", detail.Cantidad, Funciones.sqlEscape(detail.Descripcion)));
                    // A null or empty NoIdentificacion is stored as the literal "Sin clasificar"
                    // rather than ''.
                    SelectSave.Append(string.Format("{0},'{1}','{2}',", detail.Importe, EscapeSqlText(!string.IsNullOrEmpty(detail.NoIdentificacion) ? detail.NoIdentificacion : "Sin clasificar"), EscapeSqlText(Convert.ToString(detail.Unidad))));
                    SelectSave.Append(string.Format("{0},", detail.valorUnitario));
                    // detail.Clave goes into the ClaveProducto column.
                    SelectSave.Append(string.Format("'{0}','{1}','{2}',", EscapeSqlText(Convert.ToString(detail.Clave)), EscapeSqlText(Convert.ToString(detail.ClaveProdServ)), EscapeSqlText(Convert.ToString(detail.ClaveUnidad))));
                    SelectSave.Append(string.Format("{0},{1},'{2}',", detail.DescuentoC, detail.Tras_Base, EscapeSqlText(Convert.ToString(detail.Tras_Impuesto))));
                    SelectSave.Append(string.Format("'{0}',{1},{2},", EscapeSqlText(Convert.ToString(detail.Tras_TipoFactor)), detail.Tras_TasaoCuota, detail.Tras_Importe));
                    SelectSave.Append(string.Format("{0},'{1}','{2}',", detail.Ret_Base, EscapeSqlText(Convert.ToString(detail.Ret_Impuesto)), EscapeSqlText(Convert.ToString(detail.Ret_TipoFactor))));
                    SelectSave.Append(string.Format("{0},{1});", detail.Ret_TasaoCuota, detail.Ret_Importe));
                }
            }

            //Impuestos
            SelectSave.AppendLine("DELETE FROM " + impuestosTrasladosTable + " WHERE IDCOMPROBANTE=@IdMaestra");
            // Both tax tables are cleared for this master, keyed by @IdMaestra, before the lists
            // are inserted. The stored taxes therefore end up matching the lists passed in, and
            // two empty lists leave none.
            SelectSave.AppendLine("DELETE FROM " + impuestosRetencionesTable + " WHERE IDCOMPROBANTE=@IdMaestra");
            // Each transferred tax reserves its own folio from the "Aud_ImpuestosTraslados"
            // counter into @Id, overwriting @BookId again, and links to the master through
            // IdComprobante = @IdMaestra. Example: three taxes with FOL_ACT at 50 get NUM_DOC 50,
            // 51 and 52, and the counter ends at 53.
            foreach (var imp in ImpuestosTrasladados)
            {
                SelectSave.AppendLine(string.Format("select @BookId = cve_bloq, @Id = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "Aud_ImpuestosTraslados"));
                SelectSave.AppendLine("INSERT INTO " + impuestosTrasladosTable + "(");
                SelectSave.Append("IdComprobante,");
                SelectSave.Append("impuesto,");
                SelectSave.Append("tasa,");
                SelectSave.Append("importe,");
                SelectSave.Append("NUM_DOC,CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,CONT_ENC");
                SelectSave.AppendLine(") VALUES (");
                // tasa and importe are written bare through ToString(), while impuesto is quoted
                // text.
                SelectSave.Append("@IdMaestra,'" + EscapeSqlText(Convert.ToString(imp.impuesto)) + "'," + imp.tasa.ToString() + "," + imp.importe.ToString() + ",");
                SelectSave.Append("@Id,@BookId,'" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "','" + GLOBAL.gUsuario.Iniciales + "',0,0,1");
                SelectSave.Append(")");
                SelectSave.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
            }
            // Withheld taxes follow the same pattern with the "Aud_ImpuestosRetenciones" counter
            // but have no tasa column. The AppendLine calls only put each fragment on its own
            // line, which T-SQL ignores.
            foreach (var imp in ImpuestosRetenidos)
            {
                SelectSave.AppendLine(string.Format("select @BookId = cve_bloq, @Id = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "Aud_ImpuestosRetenciones"));
                SelectSave.AppendLine("INSERT INTO " + impuestosRetencionesTable + "(");
                SelectSave.AppendLine("IdComprobante,");
                SelectSave.AppendLine("impuesto,");
                SelectSave.AppendLine("importe,");
                SelectSave.AppendLine("NUM_DOC,CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,CONT_ENC");
                SelectSave.AppendLine(") VALUES (");
                SelectSave.AppendLine("@IdMaestra,'" + EscapeSqlText(Convert.ToString(imp.impuesto)) + "'," + imp.importe.ToString() + ",");
                SelectSave.AppendLine("@Id,@BookId,'" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "','" + GLOBAL.gUsuario.Iniciales + "',0,0,1");
                SelectSave.AppendLine(")");
                SelectSave.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
            }

            //Pagos
            if (Pagos != null && Pagos.Count > 0)
            {
                // When Pagos is null or empty, this whole block is skipped, deletions included, so
                // payment complements already stored for this master stay as they are. The five
                // tables form a tree: payments point to the master, related documents and tax
                // groups point to a payment, and withheld and transferred amounts point to a tax
                // group. Each link is OperacionIdSAT holding the parent's NUM_DOC.
                string pagosTable = master.GetHeaderTableName("ComplementosPagosPagoSAT");
                string DoctoRelacionadoTable = master.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
                string TablaComplementosPagosImpuestosSAT = master.GetHeaderTableName("ComplementosPagosImpuestosSAT");
                string TablaComplementosPagosRetencionSAT = master.GetHeaderTableName("ComplementosPagosRetencionSAT");
                string TablaComplementosPagosTrasladoSAT = master.GetHeaderTableName("ComplementosPagosTrasladoSAT");
                // Each level has its own folio and book variables. Inserting a child therefore
                // does not overwrite the @IdPago or @IdImpuestoPago that later siblings still need
                // as their link.
                SelectSave.AppendLine("declare @IdPago numeric(9,0)");
                SelectSave.AppendLine("declare @BookId_pago numeric(9,0)");
                SelectSave.AppendLine("declare @IdDocto numeric(9,0)");
                SelectSave.AppendLine("declare @BookId_docto numeric(9,0)");
                SelectSave.AppendLine("declare @IdImpuestoPago numeric(9,0)");
                SelectSave.AppendLine("declare @BookId_impuesto numeric(9,0)");
                SelectSave.AppendLine("declare @BookId_retencion numeric(9,0)");
                SelectSave.AppendLine("declare @IdRetencionPago numeric(9,0)");
                SelectSave.AppendLine("declare @BookId_traslado numeric(9,0)");
                SelectSave.AppendLine("declare @IdTrasladoPago numeric(9,0)");
                // Eliminar los complementos de este cfdi
                SelectSave.AppendLine("DECLARE #CURSOR_PAGOS CURSOR LOCAL FOR ");
                // Deletion walks the tree from the bottom up. Withheld and transferred rows can
                // only be found through their tax group's NUM_DOC, and that number is gone once
                // the tax-group rows are deleted.
                SelectSave.AppendLine(string.Format("select num_doc from {0} where OperacionIdSAT= @IdMaestra and num_doc > 0", pagosTable));
                SelectSave.AppendLine("OPEN #CURSOR_PAGOS ");
                SelectSave.AppendLine("FETCH NEXT FROM #CURSOR_PAGOS INTO @IdPago");
                // The inner cursor is declared, opened, closed and deallocated once per payment.
                // DEALLOCATE has to run before the next iteration, because declaring a cursor
                // under a name that still exists fails.
                SelectSave.AppendLine("WHILE @@FETCH_STATUS = 0 BEGIN");
                // Eliminar los impuestos de los pagos
                SelectSave.AppendLine("     DECLARE #CURSOR_IMPUESTOS CURSOR LOCAL FOR ");
                // The current payment's tax groups are listed so that their withheld and
                // transferred rows can be deleted before the groups themselves.
                SelectSave.AppendLine(string.Format("select num_doc from {0} where OperacionIdSAT= @IdPago and num_doc > 0", TablaComplementosPagosImpuestosSAT));
                SelectSave.AppendLine("     OPEN #CURSOR_IMPUESTOS ");
                SelectSave.AppendLine("     FETCH NEXT FROM #CURSOR_IMPUESTOS INTO @IdImpuestoPago ");
                SelectSave.AppendLine("     WHILE @@FETCH_STATUS = 0 BEGIN  ");
                SelectSave.AppendLine(string.Format("delete from {0} where OperacionIdSAT=@IdImpuestoPago", TablaComplementosPagosRetencionSAT));
                SelectSave.AppendLine(string.Format("delete from {0} where OperacionIdSAT=@IdImpuestoPago", TablaComplementosPagosTrasladoSAT));
                SelectSave.AppendLine("         FETCH NEXT FROM #CURSOR_IMPUESTOS INTO @IdImpuestoPago ");
                SelectSave.AppendLine("     END");
                SelectSave.AppendLine("     CLOSE #CURSOR_IMPUESTOS ");
                SelectSave.AppendLine("     DEALLOCATE #CURSOR_IMPUESTOS ");
                // Eliminar los docuemntos relacionados de los pagos
                SelectSave.AppendLine(string.Format("delete from {0} where OperacionIdSAT=@IdPago", DoctoRelacionadoTable));
                // The payment's related documents and tax groups are deleted only after the inner
                // loop. The payments themselves are deleted after the outer loop.
                SelectSave.AppendLine(string.Format("delete from {0} where OperacionIdSAT=@IdPago", TablaComplementosPagosImpuestosSAT));
                SelectSave.AppendLine("     FETCH NEXT FROM #CURSOR_PAGOS INTO @IdPago");
                SelectSave.AppendLine("END");
                SelectSave.AppendLine("CLOSE #CURSOR_PAGOS ");
                SelectSave.AppendLine("DEALLOCATE #CURSOR_PAGOS ");
                SelectSave.AppendLine("DELETE FROM " + pagosTable + " WHERE OperacionIdSAT=@IdMaestra");
                // On re-insert, each payment reserves a folio into @IdPago, which stays set while
                // its documents and tax groups link to it. Payment values are strings stored as
                // quoted text. Null or empty values default to "", except Monto, which defaults to
                // "0", and TipoCambioP, which defaults to "1".
                foreach (var pago in Pagos)
                {
                    SelectSave.AppendLine(string.Format("select @BookId_pago = cve_bloq, @IdPago = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosPagoSAT"));
                    SelectSave.AppendLine(string.Format("insert into {0}(CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", pagosTable));
                    SelectSave.Append(string.Format("{0},{1},{2},", "CadPagoSAT", "CertPagoSAT", "CtaBeneficiarioSAT"));
                    SelectSave.Append(string.Format("{0},{1},{2},", "CtaOrdenanteSAT", "FechaPagoSAT", "FormaDePagoPSAT"));
                    SelectSave.Append(string.Format("{0},{1},{2},", "MonedaPSAT", "MontoSAT", "NomBancoOrdExtSAT"));
                    SelectSave.Append(string.Format("{0},{1},{2},", "NumOperacionSAT", "OperacionIdSAT", "RFCSAT"));
                    SelectSave.Append(string.Format("{0},{1},{2},", "RfcEmisorCtaBenSAT", "RfcEmisorCtaOrdSAT", "SelloPagoSAT"));
                    SelectSave.Append(string.Format("{0},{1})", "TipoCadPagoSAT", "TipoCambioPSAT"));
                    SelectSave.AppendLine(string.Format("values(@BookId_pago,@IdPago,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));
                    SelectSave.Append(string.Format("'{0}','{1}','{2}',", EscapeSqlText(!string.IsNullOrEmpty(pago.CadPago) ? pago.CadPago : ""), EscapeSqlText(!string.IsNullOrEmpty(pago.CertPago) ? pago.CertPago : ""), EscapeSqlText(!string.IsNullOrEmpty(pago.CtaBeneficiario) ? pago.CtaBeneficiario : "")));
                    SelectSave.Append(string.Format("'{0}','{1}','{2}',", EscapeSqlText(!string.IsNullOrEmpty(pago.CtaOrdenante) ? pago.CtaOrdenante : ""), EscapeSqlText(!string.IsNullOrEmpty(pago.FechaPago) ? pago.FechaPago : ""), EscapeSqlText(!string.IsNullOrEmpty(pago.FormaDePagoP) ? pago.FormaDePagoP : "")));
                    SelectSave.Append(string.Format("'{0}','{1}','{2}',", EscapeSqlText(!string.IsNullOrEmpty(pago.MonedaP) ? pago.MonedaP : ""), EscapeSqlText(!string.IsNullOrEmpty(pago.Monto) ? pago.Monto : "0"), EscapeSqlText(!string.IsNullOrEmpty(pago.NomBancoOrdExt) ? pago.NomBancoOrdExt : "")));
                    // OperacionIdSAT is written as the bare variable @IdMaestra, so T-SQL
                    // substitutes the master's number.
                    SelectSave.Append(string.Format("'{0}', {1} ,'{2}',", EscapeSqlText(!string.IsNullOrEmpty(pago.NumOperacion) ? pago.NumOperacion : ""), "@IdMaestra", EscapeSqlText(!string.IsNullOrEmpty(pago.RFC) ? pago.RFC : "")));
                    SelectSave.Append(string.Format("'{0}','{1}','{2}',", EscapeSqlText(!string.IsNullOrEmpty(pago.RfcEmisorCtaBen) ? pago.RfcEmisorCtaBen : ""), EscapeSqlText(!string.IsNullOrEmpty(pago.RfcEmisorCtaOrd) ? pago.RfcEmisorCtaOrd : ""), EscapeSqlText(!string.IsNullOrEmpty(pago.SelloPago) ? pago.SelloPago : "")));
                    SelectSave.Append(string.Format("'{0}','{1}');", EscapeSqlText(!string.IsNullOrEmpty(pago.TipoCadPago) ? pago.TipoCadPago : ""), EscapeSqlText(!string.IsNullOrEmpty(pago.TipoCambioP) ? pago.TipoCambioP : "1")));
                    SelectSave.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_pago");

                    // pago.Documentos and pago.Impuestos are enumerated without null checks and
                    // must be non-null; an empty list inserts nothing.
                    foreach (var docto in pago.Documentos)
                    {
                        SelectSave.AppendLine(string.Format("select @BookId_docto = cve_bloq, @IdDocto = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosDoctoRelacionadoSAT"));
                        SelectSave.AppendLine(string.Format("insert into {0}(CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", DoctoRelacionadoTable));
                        SelectSave.Append(string.Format("{0},{1},{2},", "FolioSAT", "IdDocumentoSAT", "ImpPagadoSAT"));
                        SelectSave.Append(string.Format("{0},{1},{2},", "ImpSaldoAntSAT", "ImpSaldoInsolutoSAT", "MetodoDePagoDRSAT"));
                        SelectSave.Append(string.Format("{0},{1},{2},", "MonedaDRSAT", "NumParcialidadSAT", "OperacionIdSAT"));
                        SelectSave.Append(string.Format("{0},{1})", "SerieSAT", "TipoCambioDRSAT"));
                        SelectSave.AppendLine(string.Format("values(@BookId_docto, @IdDocto,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));
                        // Empty amount fields of a related document default to "0" and
                        // TipoCambioDR defaults to "1"; the other fields default to "".
                        SelectSave.Append(string.Format("'{0}','{1}','{2}',", EscapeSqlText(!string.IsNullOrEmpty(docto.Folio) ? docto.Folio : ""), EscapeSqlText(!string.IsNullOrEmpty(docto.IdDocumento) ? docto.IdDocumento : ""), EscapeSqlText(!string.IsNullOrEmpty(docto.ImpPagado) ? docto.ImpPagado : "0")));
                        SelectSave.Append(string.Format("'{0}','{1}','{2}',", EscapeSqlText(!string.IsNullOrEmpty(docto.ImpSaldoAnt) ? docto.ImpSaldoAnt : "0"), EscapeSqlText(!string.IsNullOrEmpty(docto.ImpSaldoInsoluto) ? docto.ImpSaldoInsoluto : "0"), EscapeSqlText(!string.IsNullOrEmpty(docto.MetodoDePagoDR) ? docto.MetodoDePagoDR : "")));
                        // @IdPago is the current payment's folio, set just before this loop, so
                        // each document attaches to the payment being inserted.
                        SelectSave.Append(string.Format("'{0}','{1}', {2} ,", EscapeSqlText(!string.IsNullOrEmpty(docto.MonedaDR) ? docto.MonedaDR : ""), EscapeSqlText(!string.IsNullOrEmpty(docto.NumParcialidad) ? docto.NumParcialidad : ""), "@IdPago"));
                        SelectSave.Append(string.Format("'{0}','{1}');", EscapeSqlText(!string.IsNullOrEmpty(docto.Serie) ? docto.Serie : ""), EscapeSqlText(!string.IsNullOrEmpty(docto.TipoCambioDR) ? docto.TipoCambioDR : "1")));
                        SelectSave.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_docto");
                    }

                    foreach (var impuesto in pago.Impuestos)
                    {
                        // Each tax group reserves its folio into @IdImpuestoPago. Its withheld and
                        // transferred children below use that value as OperacionIdSAT before the
                        // next group overwrites it.
                        SelectSave.AppendLine(string.Format("select @BookId_impuesto = cve_bloq, @IdImpuestoPago = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosImpuestosSAT"));
                        SelectSave.AppendLine(string.Format("insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", TablaComplementosPagosImpuestosSAT));
                        SelectSave.Append(string.Format("{0},{1},{2})", "OperacionIdSAT", "TotalImpuestosRetenidosSAT", "TotalImpuestosTrasladadosSAT"));
                        SelectSave.AppendLine(string.Format("values(@BookId_impuesto, @IdImpuestoPago,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));
                        SelectSave.Append(string.Format("{0},'{1}','{2}');", "@IdPago", EscapeSqlText(!string.IsNullOrEmpty(impuesto.TotalImpuestosRetenidos) ? impuesto.TotalImpuestosRetenidos : "0"), EscapeSqlText(!string.IsNullOrEmpty(impuesto.TotalImpuestosTrasladados) ? impuesto.TotalImpuestosTrasladados : "0")));
                        SelectSave.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_impuesto");

                        // impuesto.Retenciones and impuesto.Traslados are also enumerated without
                        // null checks. Withheld entries default Importe to "0" and Impuesto to "".
                        foreach (var retencion in impuesto.Retenciones)
                        {
                            SelectSave.AppendLine(string.Format("select @BookId_retencion = cve_bloq, @IdRetencionPago = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosRetencionSAT"));
                            SelectSave.AppendLine(string.Format("insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", TablaComplementosPagosRetencionSAT));
                            SelectSave.Append(string.Format("{0},{1},{2})", "OperacionIdSAT", "ImporteSAT", "ImpuestoSAT"));
                            SelectSave.AppendLine(string.Format("values(@BookId_retencion, @IdRetencionPago,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));
                            SelectSave.Append(string.Format("{0},'{1}','{2}');", "@IdImpuestoPago", EscapeSqlText(!string.IsNullOrEmpty(retencion.Importe) ? retencion.Importe : "0"), EscapeSqlText(!string.IsNullOrEmpty(retencion.Impuesto) ? retencion.Impuesto : "")));
                            SelectSave.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_retencion");
                        }

                        foreach (var traslado in impuesto.Traslados)
                        {
                            SelectSave.AppendLine(string.Format("select @BookId_traslado = cve_bloq, @IdTrasladoPago = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosTrasladoSAT"));
                            SelectSave.AppendLine(string.Format("insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", TablaComplementosPagosTrasladoSAT));
                            SelectSave.Append(string.Format("{0},{1},{2},", "OperacionIdSAT", "ImporteSAT", "ImpuestoSAT"));
                            SelectSave.Append(string.Format("{0},{1})", "TasaOCuotaSAT", "TipoFactorSAT"));
                            SelectSave.AppendLine(string.Format("values(@BookId_traslado, @IdTrasladoPago,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));
                            SelectSave.Append(string.Format(" {0} ,'{1}','{2}',", "@IdImpuestoPago", EscapeSqlText(!string.IsNullOrEmpty(traslado.Importe) ? traslado.Importe : "0"), EscapeSqlText(!string.IsNullOrEmpty(traslado.Impuesto) ? traslado.Impuesto : "")));
                            // Transferred entries default Importe, TasaOCuota and TipoFactor to
                            // "0", and Impuesto to "".
                            SelectSave.Append(string.Format("'{0}','{1}');", EscapeSqlText(!string.IsNullOrEmpty(traslado.TasaOCuota) ? traslado.TasaOCuota : "0"), EscapeSqlText(!string.IsNullOrEmpty(traslado.TipoFactor) ? traslado.TipoFactor : "0")));
                            SelectSave.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_traslado");
                        }
                    }
                }
            }

            // COMMIT sits at the end of the TRY block, so it runs only if every statement above
            // succeeded.
            SelectSave.AppendLine("commit tran");
            SelectSave.AppendLine("end try");
            SelectSave.AppendLine("begin catch");
            // Any error in the TRY block rolls back everything written so far, including the
            // FOL_ACT increments, so the counters keep their earlier values.
            SelectSave.AppendLine("rollback tran");
            SelectSave.AppendLine("declare @ErrMsg nvarchar(4000);");
            SelectSave.AppendLine("select @ErrMsg = ERROR_MESSAGE();");
            // RAISERROR with severity 16 sends the original error message back to the client as an
            // error.
            SelectSave.AppendLine("raiserror(@ErrMsg, 16, 1);");
            SelectSave.AppendLine("end catch");
            // This SELECT produces the value Save returns: the existing or newly reserved master
            // NUM_DOC.
            SelectSave.AppendLine("select @IdMaestra;");

            // The whole batch goes to the database as one command, with 999 as the third argument.
            // The numeric(9,0) result is converted to int, which always fits: the largest
            // nine-digit value, 999,999,999, is below Int32.MaxValue.
            return Convert.ToInt32(SqlHelper.ExecuteScalar(SelectSave.ToString(), ConnectionString, 999));
        }

        /// <summary>
        /// Doubles every single quote so the value can sit inside a quoted T-SQL literal, turning
        /// it's into it''s. A null input returns null, which string concatenation and string.Format
        /// both render as empty text, so the literal becomes ''.
        /// </summary>
        private static string EscapeSqlText(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

    }
}
