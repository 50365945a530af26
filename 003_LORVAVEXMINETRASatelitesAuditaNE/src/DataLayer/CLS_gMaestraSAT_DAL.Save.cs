/*
 * Saves one audited invoice and everything attached to it as a single T-SQL batch, built as text
 * and run in one round trip. The batch writes the gMaestraSAT header first, then the comprobante
 * header with its detail lines, then the transferred and withheld tax rows, and last, when
 * payments are passed, the payment tree. Each block reads ids that the block before it left in
 * shared batch variables such as @IdMaestra, @BookId and @IdComprobante, so the blocks must keep
 * this order. Headers are looked up by uuid and updated if found; otherwise they are numbered from
 * the FOL_ACT counters in dbconf_bloq. Child rows are deleted and written again, all inside one
 * transaction.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Reportes;
using LORVAVEX.MINETRA.Satelites.Facturak.Entity;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.Facturak.Data;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA;
using Minetra_Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Adds the save path to CLS_gMaestraDAL; BookName and ConnectionString are used here without
    /// being declared in this class, so they come from the base.
    /// </summary>
    public class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        #region Methods

        /// <summary>
        /// Prepares any value for a single-quoted SQL literal. Convert.ToString turns a null object
        /// into an empty string, and each single quote is doubled, so d'Or becomes d''Or and the
        /// closing quote written after it still ends the literal.
        /// </summary>
        private static string SqlText(object value)
        {
            return Convert.ToString(value).Replace("'", "''");
        }

        /// <summary>
        /// Returns the NUM_DOC of the gMaestraSAT row for MaestraInfo.uuid, whether that row
        /// already existed or was just numbered. ImpuestosTrasladados and ImpuestosRetenidos are
        /// enumerated directly, so they must not be null, though empty lists are fine. When Pagos
        /// is null or empty the whole payment block is skipped, including its deletes, so payment
        /// rows already stored for this header stay as they are.
        /// </summary>
        public int Save(CLS_gMaestraInfo MaestraInfo, CLS_gComprobanteInfo ComprobanteInfo,
            List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados, List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos,
            List<CLS_PagoSATInfo> Pagos = null)
        {
            var sql = new StringBuilder();
            // Physical table names come from CLS_MAESTRA and are looked up by the same logical
            // names that key the dbconf_bloq counter rows read further down.
            var headerTable = new CLS_MAESTRA();
            var ImpuestosTrasladosTableName = headerTable.GetHeaderTableName("Aud_ImpuestosTraslados");
            var ImpuestosRetenidosTableName = headerTable.GetHeaderTableName("Aud_ImpuestosRetenciones");

            // Null text fields become empty strings here, for the quoted literals below
            // (RazonSocialEmisor, RazonSocialReceptor and AcuseCancelado among them).
            MaestraInfo.RazonSocialEmisor = MaestraInfo.RazonSocialEmisor != null ? MaestraInfo.RazonSocialEmisor : "";
            MaestraInfo.RazonSocialReceptor = MaestraInfo.RazonSocialReceptor != null ? MaestraInfo.RazonSocialReceptor : "";
            MaestraInfo.Serie = MaestraInfo.Serie != null ? MaestraInfo.Serie : "";
            MaestraInfo.Folio = MaestraInfo.Folio != null ? MaestraInfo.Folio : "";
            MaestraInfo.Informacion = MaestraInfo.Informacion != null ? MaestraInfo.Informacion : "";
            MaestraInfo.AcuseCancelado = !string.IsNullOrEmpty(MaestraInfo.AcuseCancelado) ? MaestraInfo.AcuseCancelado : "";
            MaestraInfo.ClaveNomina = MaestraInfo.ClaveNomina != null ? MaestraInfo.ClaveNomina : "";
            MaestraInfo.TipoNomina = MaestraInfo.TipoNomina != null ? MaestraInfo.TipoNomina : "";
            MaestraInfo.PeriodicidadPago = MaestraInfo.PeriodicidadPago != null ? MaestraInfo.PeriodicidadPago : "";
            // FechaPago is formatted once so the update and insert branches write the same text. A
            // DateTime left at its default value has Year 1, and in that case the fixed literal on
            // the next line is written instead. These normalizations change the caller's
            // MaestraInfo object in place.
            var fechaPago = MaestraInfo.FechaPago.ToString("yyyy-MM-dd H:mm:ss");
            fechaPago = MaestraInfo.FechaPago.Year == 1 ? "1953-01-01 00:00:000" : fechaPago;

            // Column names for gMaestraSAT come from FN, so the UPDATE list and the INSERT list
            // must name the same FN members to keep both branches writing the same columns.
            var FN = new CLS_gMaestraSATFieldNames();

            // @IdMaestra carries the header NUM_DOC through the whole batch and is the value the
            // batch returns. @BookId and @Id are reused by every block below for the current
            // counter key and folio, so each block must read them before the next block overwrites
            // them.
            sql.AppendLine("declare @IdMaestra numeric(9,0);");
            sql.AppendLine("declare @Id numeric(9,0);");
            sql.AppendLine("declare @BookId numeric(9,0);");
            // The transaction opens before the try block, so the catch block at the end can always
            // roll back any part of the batch that already ran.
            sql.AppendLine("begin tran");
            sql.AppendLine("begin try");
            // When no row matches, the select assigns nothing and @IdMaestra stays NULL. The test
            // below is then not true and the insert branch runs. The num_doc > 0 filter keeps rows
            // numbered 0 out of the match.
            sql.AppendLine($"select @IdMaestra = isnull(num_doc, 0) from gmaestraSAT where uuidSAT = '{SqlText(MaestraInfo.uuid)}' and num_doc > 0");

            #region Encabezado

            sql.AppendLine("if (@IdMaestra > 0)");
            sql.AppendLine("begin");

            // The update branch keeps the row's existing NUM_DOC, CVE_BLOQ, FHA_ALTA and USUARIO,
            // and only stamps FHA_CAMBIO and ULTIMOUSR. Each item ends with a comma and the stamp
            // item has none, so any new column must go before it and end with a comma.
            sql.AppendLine(" UPDATE gMaestraSat SET ");
            sql.Append($"{FN.FechaTimbrado} = '{MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss")}',");
            sql.Append($"{FN.Folio} = '{SqlText(MaestraInfo.Folio)}',");
            sql.Append($"{FN.Origen} = '{Funciones.sqlEscape(MaestraInfo.Origen)}',");
            // Numeric fields are written unquoted, as the value's default ToString text, while
            // booleans such as Cancelado and IsValid below are written as the literals 1 or 0.
            sql.Append($"{FN.IdPDF} = {MaestraInfo.IdPDF},");
            sql.Append($"{FN.RazonSocialEmisor} = '{ Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor)}',");
            sql.Append($"{FN.RazonSocialReceptor} = '{Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor)}',");
            sql.Append($"{FN.RFCEmisor} = '{Funciones.sqlEscape(MaestraInfo.RFCEmisor)}',");
            sql.Append($"{FN.RFCReceptor} = '{Funciones.sqlEscape(MaestraInfo.RFCReceptor)}',");
            sql.Append($"{FN.Serie} = '{SqlText(MaestraInfo.Serie)}',");
            sql.Append($"{FN.Subtotal} = {MaestraInfo.Subtotal},");
            sql.Append($"{FN.Total} = {MaestraInfo.Total},");
            sql.Append($"{FN.TipoComprobante} = '{Funciones.sqlEscape(MaestraInfo.TipoComprobante)}',");
            sql.Append($"{FN.AgrupacionId} = {MaestraInfo.AgrupacionId},");
            sql.Append($"{FN.Año} = {MaestraInfo.Año},");
            sql.Append($"{FN.Mes} = '{SqlText(MaestraInfo.Mes)}',");
            sql.Append($"{FN.Cancelado} = {(MaestraInfo.Cancelado ? "1" : "0")},");
            sql.Append($"{FN.Moneda} = '{Funciones.sqlEscape(MaestraInfo.Moneda)}',");
            sql.Append($"{FN.TipoDeCambio} = {MaestraInfo.TipoDeCambio},");
            sql.Append($"{FN.Informacion} = '{Funciones.sqlEscape(MaestraInfo.Informacion)}',");
            sql.Append($"{FN.IsValid} = {(MaestraInfo.IsValid ? "1" : "0")},");

            sql.Append($"{ FN.ClaveNomina} = '{Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina))}',");           
            sql.Append($"{FN.TipoNomina} = '{Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina))}',");
            sql.Append($"{FN.PeriodicidadPago} = '{Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago))}',");
            
            sql.Append($"{FN.FechaPago} = '{fechaPago}',");
            sql.Append($"{FN.FechaFacturacion} = '{MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss")}',");
            sql.Append($"{FN.CanceladoContabilizado} = {(MaestraInfo.CanceladoContabilizado ? "1" : "0")},");
            sql.Append($"{FN.AcuseCancelado} = '{Funciones.sqlEscape(MaestraInfo.AcuseCancelado)}',");
            sql.Append($"{FN.Iva} = {MaestraInfo.Iva},");
            sql.Append($"{FN.uuid} = '{SqlText(MaestraInfo.uuid)}',");
            sql.Append($"{FN.Descuento} = {MaestraInfo.Descuento},");
            sql.Append($"{FN.ISHPorcentaje} = {MaestraInfo.ISHPorcentaje},");
            sql.Append($"{FN.ISHImporte} = {MaestraInfo.ISHImporte},");
            sql.Append($"{FN.VersionCFDI} = '{SqlText(MaestraInfo.VersionCFDI)}',");
            sql.Append($"{FN.XML} = '{Funciones.sqlEscape(MaestraInfo.XML)}',");
            // The change stamp uses DateTime.Now on the client machine. The comprobante block
            // further down uses getdate() on the server instead.
            sql.Append($"FHA_CAMBIO='{DateTime.Now.ToString("yyyy-MM-dd H:mm:ss")}', ULTIMOUSR='{GLOBAL.gUsuario.Iniciales}'");
            sql.AppendLine($"WHERE {FN.uuid}='{SqlText(MaestraInfo.uuid)}'");
            sql.AppendLine("end");
            sql.AppendLine("else");
            sql.AppendLine("begin");
            // The updlock and holdlock hints keep this counter row locked until the transaction
            // ends, so a second save running at the same moment waits here instead of reading the
            // same FOL_ACT. The folio read becomes NUM_DOC, and the counter is raised by one after
            // the insert. For example, with FOL_ACT at 41 the new header gets NUM_DOC 41, FOL_ACT
            // becomes 42, and @IdMaestra holds 41 for the rest of the batch.
            sql.AppendLine($"select @BookId = cve_bloq, @IdMaestra = FOL_ACT from dbconf_bloq with (updlock, holdlock) where des_bloq = '{BookName}' and estatus = 'A'");
            sql.AppendLine("INSERT INTO gMaestraSat ( ");
            sql.Append($"{FN.FechaTimbrado},{FN.Folio},{FN.Origen},{FN.IdPDF},{FN.RazonSocialEmisor},");
            sql.Append($"{FN.RazonSocialReceptor},{FN.RFCEmisor},{FN.RFCReceptor},{FN.Serie},{FN.Subtotal},");
            sql.Append($"{FN.Total},{FN.uuid},{FN.XML},{FN.TipoComprobante},{FN.AgrupacionId},");
            sql.Append($"{FN.Año},{FN.Mes},{FN.Cancelado},{FN.Moneda},{FN.TipoDeCambio},");
            sql.Append($"{FN.Informacion},{FN.IsValid},{FN.ClaveNomina},{FN.TipoNomina},{FN.PeriodicidadPago},");
            sql.Append($"{FN.FechaPago},{FN.FechaFacturacion},{FN.CanceladoContabilizado},{FN.AcuseCancelado},{FN.Descuento},{FN.ISHPorcentaje},{FN.ISHImporte},{FN.Iva},{FN.VersionCFDI},");
            // New headers are written with NUMDOCPADRE and BLQPADRE set to 0, CVE_BLOQ taken from
            // the counter key, and the creation stamp taken from DateTime.Now and the current
            // user's initials.
            sql.Append("CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,NUM_DOC");
            sql.AppendLine(")VALUES(");
            // Values follow the column list above position by position. A column added to the list
            // must be added here at the same index, or values will land in the wrong columns.
            sql.Append($"'{MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss")}','{SqlText(MaestraInfo.Folio)}','{Funciones.sqlEscape(MaestraInfo.Origen)}',{MaestraInfo.IdPDF},'{Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor)}',");
            sql.Append($"'{Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor)}','{Funciones.sqlEscape(MaestraInfo.RFCEmisor)}','{Funciones.sqlEscape(MaestraInfo.RFCReceptor)}','{SqlText(MaestraInfo.Serie)}',{MaestraInfo.Subtotal},");
            sql.Append($"{MaestraInfo.Total},'{SqlText(MaestraInfo.uuid)}','{Funciones.sqlEscape(MaestraInfo.XML)}','{Funciones.sqlEscape(MaestraInfo.TipoComprobante)}',{MaestraInfo.AgrupacionId},");
            sql.Append($"{MaestraInfo.Año},'{SqlText(MaestraInfo.Mes)}',{(MaestraInfo.Cancelado ? "1" : "0")},'{Funciones.sqlEscape(MaestraInfo.Moneda)}',{MaestraInfo.TipoDeCambio},");
            sql.Append($"'{Funciones.sqlEscape(MaestraInfo.Informacion)}',{(MaestraInfo.IsValid ? "1" : "0")},'{Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina))}','{Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina))}','{Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago))}',");
            sql.Append($"'{fechaPago}','{MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss")}',{(MaestraInfo.CanceladoContabilizado ? "1" : "0")},'{Funciones.sqlEscape(MaestraInfo.AcuseCancelado)}',{MaestraInfo.Descuento},{MaestraInfo.ISHPorcentaje},{MaestraInfo.ISHImporte},{MaestraInfo.Iva},'{SqlText(Convert.ToString(MaestraInfo.VersionCFDI))}',");
            sql.Append($"@BookId,'{DateTime.Now.ToString("yyyy-MM-dd H:mm:ss")}','{GLOBAL.gUsuario.Iniciales}',0,0,@IdMaestra");
            sql.AppendLine(")");
            // Raising the counter only after the insert is what makes the folio read above the
            // number of this row. The next insert into this book then receives the following
            // number.
            sql.AppendLine($"update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
            sql.AppendLine("end");            

            #endregion Encabezado

            #region Comprobante

            // A second CLS_MAESTRA instance resolves both the header table and the detail table
            // registered under gComprobanteSATENC.
            var headerTable2 = new CLS_MAESTRA();
            var headerComprobanteTableName = headerTable2.GetHeaderTableName("gComprobanteSATENC");
            var detailComprobanteTableName = headerTable2.GetDetailTableName("gComprobanteSATENC");
            // @cve_enc holds the key of the comprobante header row, and the detail lines below
            // link to it through CVE_ENC. @IdComprobante is the header's NUM_DOC, which the detail
            // lines also carry.
            sql.AppendLine($"declare @IdComprobante numeric(9,0)");
            sql.AppendLine($"declare @cve_enc numeric(9,0)");

            // The lookup keys on MaestraInfo.uuid, while the insert branch writes
            // ComprobanteInfo.UUID into UUIDSAT, so both must hold the same value for a later save
            // to find and update this row. When a row is found, @BookId is overwritten with that
            // row's cve_bloq, and the detail inserts below use that value.
            sql.AppendLine($"select @IdComprobante = num_doc, @cve_enc = cve_enc, @BookId = cve_bloq from {headerComprobanteTableName} where uuidSAT = '{SqlText(MaestraInfo.uuid)}' and num_doc > 0");

            sql.AppendLine("if (@IdComprobante > 0)");
            sql.AppendLine("begin");
            // The update branch keeps the header's NUM_DOC and cve_enc and stamps fha_cambio with
            // server time. Column names are written as interpolated string constants, so they
            // appear in the SQL exactly as spelled. IdgMaestraSAT is set to @IdMaestra, which
            // keeps the link to the header saved above.
            sql.AppendLine($"update {headerComprobanteTableName} set fha_cambio = getdate(), ultimousr = '{GLOBAL.gUsuario.Iniciales}',");
            sql.Append($"{"CantidadConLetraSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra)}', ");
            sql.Append($"{"CondicionesDePagoSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago)}', ");
            sql.Append($"{"DescuentoSAT"} = '{ComprobanteInfo.Descuento}', ");
            sql.Append($"{"EmisorCalleSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.EmisorCalle)}', ");
            sql.Append($"{"EmisorCodigoPostalSAT"} = '{SqlText(ComprobanteInfo.EmisorCodigoPostal)}', ");
            sql.Append($"{"EmisorColoniaSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.EmisorColonia)}', ");
            sql.Append($"{"EmisorEstadoSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.EmisorEstado)}', ");
            sql.Append($"{"EmisorMunicipioSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio)}', ");
            sql.Append($"{"EmisorNoExteriorSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior)}', ");
            sql.Append($"{"EmisorPaisSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.EmisorPais)}', ");
            sql.Append($"{"EmisorRazonSocialSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial)}', ");
            sql.Append($"{"EmisorRFCSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.EmisorRFC)}', ");
            // Comprobante dates use the MM/dd/yyyy HH:mm:ss pattern, with a 24-hour clock, unlike
            // the yyyy-MM-dd H:mm:ss pattern used for gMaestraSAT.
            sql.Append($"{"FechaTimbradoSAT"} = '{ComprobanteInfo.FechaTimbrado.ToString("MM/dd/yyyy HH:mm:ss")}', ");
            sql.Append($"{"FolioSAT"} = '{SqlText(ComprobanteInfo.Folio)}', ");
            sql.Append($"{"FormaDePagoSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.FormaDePago)}', ");
            sql.Append($"{"IdgMaestraSAT"} = {"@IdMaestra"}, ");
            sql.Append($"{"IvaSAT"} = {ComprobanteInfo.Iva}, ");
            sql.Append($"{"SATNoCertificadoSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT)}', ");
            sql.Append($"{"ReceptorCalleSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle)}', ");
            sql.Append($"{"ReceptorCodigoPostalSAT"} = '{SqlText(ComprobanteInfo.ReceptorCodigoPostal)}', ");
            sql.Append($"{"ReceptorColoniaSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia)}', ");
            sql.Append($"{"ReceptorEstadoSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado)}', ");
            sql.Append($"{"ReceptorMunicipioSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio)}', ");
            sql.Append($"{"ReceptorNoExteriorSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior)}', ");
            sql.Append($"{"ReceptorPaisSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.ReceptorPais)}', ");
            sql.Append($"{"ReceptorRazonSocialSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial)}', ");
            sql.Append($"{"ReceptorRFCSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC)}', ");
            sql.Append($"{"SelloCFDSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.SelloCFD)}', ");
            sql.Append($"{"SATSelloSAT"} = '{Funciones.sqlEscape(ComprobanteInfo.SelloSAT)}', ");
            sql.Append($"{"SerieSAT"} = '{SqlText(ComprobanteInfo.Serie)}', ");
            sql.Append($"{"SubtotalSAT"} = {ComprobanteInfo.Subtotal}, ");
            sql.Append($"{"TotalSAT"} = {ComprobanteInfo.Total}, ");
            sql.Append($"{"ConfirmacionSAT"} = '{SqlText(ComprobanteInfo.Confirmacion)}', ");
            sql.Append($"{"TipoRelacionSAT"} = '{SqlText(ComprobanteInfo.CfdiRelacionadoTipoRelacion)}', ");
            sql.Append($"{"CfdiRelacionadoUUIDSAT"} = '{SqlText(ComprobanteInfo.CfdiRelacionadoUUID)}', ");
            sql.Append($"{"ReceptorResidenciafiscalSAT"} = '{SqlText(ComprobanteInfo.ReceptorResidenciafiscal)}', ");
            sql.Append($"{"ReceptorNumRegIdTribSAT"} = '{SqlText(ComprobanteInfo.ReceptorNumregidtrib)}', ");
            sql.Append($"{"ReceptorUsoCFDISAT"} = '{SqlText(ComprobanteInfo.ReceptorUsoCFDI)}' ");
            // The update targets the NUM_DOC that the uuid lookup found, not the uuid itself.
            sql.AppendLine($"where {"Num_Doc"} = @IdComprobante; ");
            sql.AppendLine("end");
            sql.AppendLine("else");
            sql.AppendLine("begin");
            // A new comprobante header takes its NUM_DOC from the gComprobanteSATENC counter in
            // the same way as the gMaestraSAT header, with CONT_ENC fixed at 1.
            sql.AppendLine($"select @BookId = cve_bloq, @IdComprobante = FOL_ACT from dbconf_bloq where des_bloq = '{"gComprobanteSATENC"}' and estatus = 'A'");
            sql.AppendLine($"insert into {headerComprobanteTableName} (CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,");
            sql.Append($"{"CantidadConLetraSAT"},{"CondicionesDePagoSAT"},{"DescuentoSAT"},");
            sql.Append($"{"EmisorCalleSAT"},{"EmisorCodigoPostalSAT"},{"EmisorColoniaSAT"},");
            sql.Append($"{"EmisorEstadoSAT"},{"EmisorMunicipioSAT"},{"EmisorNoExteriorSAT"},");
            sql.Append($"{"EmisorPaisSAT"},{"EmisorRazonSocialSAT"},{"EmisorRFCSAT"},");
            sql.Append($"{"FechaTimbradoSAT"},{"FolioSAT"},{"FormaDePagoSAT"},");
            sql.Append($"{"IdgMaestraSAT"},{"IvaSAT"},{"SATNoCertificadoSAT"},");
            sql.Append($"{"ReceptorCalleSAT"},{"ReceptorCodigoPostalSAT"},{"ReceptorColoniaSAT"},");
            sql.Append($"{"ReceptorEstadoSAT"},{"ReceptorMunicipioSAT"},{"ReceptorNoExteriorSAT"},");
            sql.Append($"{"ReceptorPaisSAT"},{"ReceptorRazonSocialSAT"},{"ReceptorRFCSAT"},");
            sql.Append($"{"SelloCFDSAT"},{"SATSelloSAT"},{"SerieSAT"},");
            sql.Append($"{"SubtotalSAT"},{"TotalSAT"},{"UUIDSAT"},");
            sql.Append($"{"ConfirmacionSAT"},{"TipoRelacionSAT"},{"CfdiRelacionadoUUIDSAT"},");
            sql.Append($"{"ReceptorResidenciafiscalSAT"},{"ReceptorNumRegIdTribSAT"},{"ReceptorUsoCFDISAT"}");
            sql.AppendLine(")");
            // The new row is linked to the gMaestraSAT header through IdgMaestraSAT = @IdMaestra,
            // which the header block has already set in both of its branches.
            sql.AppendLine($"values(@BookId,@IdComprobante,getdate(),'{GLOBAL.gUsuario.Iniciales}',1,");
            sql.Append($"'{Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra)}','{Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago)}',{ComprobanteInfo.Descuento},");
            sql.Append($"'{Funciones.sqlEscape(ComprobanteInfo.EmisorCalle)}','{SqlText(ComprobanteInfo.EmisorCodigoPostal)}','{Funciones.sqlEscape(ComprobanteInfo.EmisorColonia)}',");
            sql.Append($"'{Funciones.sqlEscape(ComprobanteInfo.EmisorEstado)}','{Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio)}','{Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior)}',");
            sql.Append($"'{Funciones.sqlEscape(ComprobanteInfo.EmisorPais)}','{Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial)}','{Funciones.sqlEscape(ComprobanteInfo.EmisorRFC)}',");
            sql.Append($"'{ComprobanteInfo.FechaTimbrado.ToString("MM/dd/yyyy HH:mm:ss")}','{SqlText(ComprobanteInfo.Folio)}','{Funciones.sqlEscape(ComprobanteInfo.FormaDePago)}',");
            sql.Append($"@IdMaestra,{ComprobanteInfo.Iva},'{Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT)}',");
            sql.Append($"'{Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle)}','{SqlText(ComprobanteInfo.ReceptorCodigoPostal)}','{Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia)}',");
            sql.Append($"'{Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado)}','{Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio)}','{Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior)}',");
            sql.Append($"'{Funciones.sqlEscape(ComprobanteInfo.ReceptorPais)}','{Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial)}','{Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC)}',");
            sql.Append($"'{Funciones.sqlEscape(ComprobanteInfo.SelloCFD)}','{Funciones.sqlEscape(ComprobanteInfo.SelloSAT)}','{SqlText(ComprobanteInfo.Serie)}',");
            sql.Append($"{ComprobanteInfo.Subtotal},{ComprobanteInfo.Total},'{SqlText(ComprobanteInfo.UUID)}',");
            sql.Append($"'{Funciones.sqlEscape(ComprobanteInfo.Confirmacion)}','{Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion)}','{Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID)}',");
            sql.Append($"'{Funciones.sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal)}','{Funciones.sqlEscape(ComprobanteInfo.ReceptorNumregidtrib)}','{Funciones.sqlEscape(ComprobanteInfo.ReceptorUsoCFDI)}');");
            // scope_identity returns the identity value generated by the insert just above in this
            // batch, which gives the new header's key to the detail rows. In the update branch
            // @cve_enc already came from the lookup select.
            sql.AppendLine("select @cve_enc = scope_identity();");
            sql.AppendLine($"update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
            sql.AppendLine("end");
            // This runs after both branches: the existing detail lines of the comprobante are
            // removed and rebuilt from ComprobanteInfo.Detalle. When Detalle is null or empty, the
            // old lines are still removed and none are written back.
            sql.AppendLine($"delete {detailComprobanteTableName} where {"Num_Doc"} = @IdComprobante");

            if (ComprobanteInfo.Detalle != null && ComprobanteInfo.Detalle.Count > 0)
                foreach (var item in ComprobanteInfo.Detalle)
                {
                    // Each detail line reuses the header's @BookId, @cve_enc and @IdComprobante
                    // and takes no counter of its own, so every line shares the header's NUM_DOC,
                    // and each has CONT_DET set to 1.
                    sql.AppendLine($"insert into {detailComprobanteTableName}(CVE_BLOQ,CVE_ENC,NUM_DOC,FHA_ALTA,USUARIO,CONT_DET,");
                    sql.Append($"{"Cantidad"},{"Descripcion"},");
                    sql.Append($"{"Importe"},{"noIdentificacion"},{"unidad"},");
                    sql.Append($"{"valorUnitario"},");
                    sql.Append($"{"ClaveProducto"},{"ClaveProdServ"},{"ClaveUnidad"},");
                    sql.Append($"{"DescuentoConcepto"},{"TrasladoBase"},{"TrasladoImpuesto"},");
                    sql.Append($"{"TrasladoTipoFactor"},{"TrasladoTasaoCuota"},{"TrasladoImporte"},");
                    sql.Append($"{"RetencionBase"},{"RetencionImpuesto"},{"RetencionTipoFactor"},");
                    sql.Append($"{"RetencionTasaoCuota"},{"RetencionImporte"})");
                    sql.AppendLine($"values(@BookId,@cve_enc,@IdComprobante,getdate(),'{GLOBAL.gUsuario.Iniciales}',1,");
                    sql.Append($"{item.Cantidad},'{Funciones.sqlEscape(item.Descripcion)}',");
                    // An empty or null NoIdentificacion is stored as the text Sin clasificar
                    // rather than as an empty string.
                    sql.Append($"{item.Importe},'{SqlText(!string.IsNullOrEmpty(item.NoIdentificacion) ? item.NoIdentificacion : "Sin clasificar")}','{SqlText(item.Unidad)}',");
                    sql.Append($"{item.valorUnitario},");
                    sql.Append($"'{SqlText(item.Clave)}','{SqlText(item.ClaveProdServ)}','{SqlText(item.ClaveUnidad)}',");
                    sql.Append($"{item.DescuentoC},{item.Tras_Base}, '{SqlText(item.Tras_Impuesto)}',");
                    sql.Append($"'{SqlText(item.Tras_TipoFactor)}', {item.Tras_TasaoCuota}, {item.Tras_Importe},");
                    sql.Append($"{item.Ret_Base},'{SqlText(item.Ret_Impuesto)}','{SqlText(item.Ret_TipoFactor)}',");
                    sql.Append($"{item.Ret_TasaoCuota},{item.Ret_Importe});");
                }

            #endregion Comprobante

            #region Impuestos
            //Borrar anteriores in ese idComprobante.
            sql.AppendLine("DELETE FROM " + ImpuestosTrasladosTableName + " WHERE IDCOMPROBANTE=@IdMaestra");
            // Both tax tables link to the header through IDCOMPROBANTE holding @IdMaestra, not
            // @IdComprobante, so the old rows of this header are removed before the new ones are
            // written.
            sql.AppendLine("DELETE FROM " + ImpuestosRetenidosTableName + " WHERE IDCOMPROBANTE=@IdMaestra");
            // Each transferred tax becomes one row numbered from the Aud_ImpuestosTraslados
            // counter: the current FOL_ACT is read into @Id, used as NUM_DOC, then raised by one.
            // For example, three taxes starting at FOL_ACT 10 get NUM_DOC 10, 11 and 12, and the
            // counter ends at 13.
            foreach (var item in ImpuestosTrasladados)
            {
                sql.AppendLine($"select @BookId = cve_bloq, @Id = FOL_ACT from dbconf_bloq where des_bloq = '{"Aud_ImpuestosTraslados"}' and estatus = 'A'");
                sql.AppendLine("INSERT INTO " + ImpuestosTrasladosTableName + "(");
                sql.Append("IdComprobante,");
                sql.Append("impuesto,");
                sql.Append("tasa,");
                sql.Append("importe,");
                sql.Append("NUM_DOC,CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,CONT_ENC");
                sql.AppendLine(") VALUES (");
                sql.Append($"@IdMaestra,'{SqlText(item.impuesto)}',{item.tasa},{item.importe},");
                sql.Append($"@Id,@BookId,'{DateTime.Now.ToString("yyyy-MM-dd H:mm:ss")}','{GLOBAL.gUsuario.Iniciales}',0,0,1");
                sql.Append(")");
                sql.AppendLine($"update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
            }

            // Withheld taxes follow the same numbering pattern with their own counter and have no
            // tasa column. AppendLine on each column only adds line breaks to the SQL text.
            foreach (var item in ImpuestosRetenidos)
            {
                sql.AppendLine($"select @BookId = cve_bloq, @Id = FOL_ACT from dbconf_bloq where des_bloq = '{"Aud_ImpuestosRetenciones"}' and estatus = 'A'");
                sql.AppendLine("INSERT INTO " + ImpuestosRetenidosTableName + "(");
                sql.AppendLine("IdComprobante,");
                sql.AppendLine("impuesto,");
                sql.AppendLine("importe,");
                sql.AppendLine("NUM_DOC,CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,CONT_ENC");
                sql.AppendLine(") VALUES (");
                sql.AppendLine($"@IdMaestra,'{SqlText(item.impuesto)}',{item.importe},");
                sql.AppendLine($"@Id,@BookId,'{DateTime.Now.ToString("yyyy-MM-dd H:mm:ss")}','{GLOBAL.gUsuario.Iniciales}',0,0,1");
                sql.AppendLine(")");
                sql.AppendLine($"update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
            }

            #endregion Impuestos

            #region Pagos

            if (Pagos != null && Pagos.Count > 0)
            {
                // Five tables form the payment tree: payments hang off the header, related
                // documents and tax totals hang off a payment, and withheld and transferred
                // amounts hang off a tax total.
                var headerTablePagos = new CLS_MAESTRA();
                var pagosTableName = headerTablePagos.GetHeaderTableName("ComplementosPagosPagoSAT");
                var docsRelacionadosTableName = headerTablePagos.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
                var impPagosTableName = headerTablePagos.GetHeaderTableName("ComplementosPagosImpuestosSAT");
                var retencionPagosTableName = headerTablePagos.GetHeaderTableName("ComplementosPagosRetencionSAT");
                var trasladoPagosTableName = headerTablePagos.GetHeaderTableName("ComplementosPagosTrasladoSAT");
                // Each level has its own counter-key and id variables, so a child insert can still
                // read its parent's id while its own counter values are being read.
                sql.AppendLine("declare @IdPago numeric(9,0)");
                sql.AppendLine("declare @BookId_pago numeric(9,0)");
                sql.AppendLine("declare @IdDocto numeric(9,0)");
                sql.AppendLine("declare @BookId_docto numeric(9,0)");
                sql.AppendLine("declare @IdImpuestoPago numeric(9,0)");
                sql.AppendLine("declare @BookId_impuesto numeric(9,0)");
                sql.AppendLine("declare @BookId_retencion numeric(9,0)");
                sql.AppendLine("declare @IdRetencionPago numeric(9,0)");
                sql.AppendLine("declare @BookId_traslado numeric(9,0)");
                sql.AppendLine("declare @IdTrasladoPago numeric(9,0)");

                // Eliminar Pagos, docs relacionados y Impuestos (estos últimos hay que eliminarlos desde aquí por culpa de las constraints (FK))
                sql.AppendLine("DECLARE #CURSOR_PAGOS CURSOR LOCAL FOR ");
                // The outer cursor walks every numbered payment of this header. For each one, the
                // grandchildren are removed first, then the children, and the payments themselves
                // last, at the end of the loop.
                sql.AppendLine("select num_doc from " + pagosTableName + " where OperacionIdSAT= @IdMaestra and num_doc > 0");
                sql.AppendLine("OPEN #CURSOR_PAGOS ");
                sql.AppendLine("FETCH NEXT FROM #CURSOR_PAGOS INTO @IdPago");
                // @@FETCH_STATUS is 0 only while the last fetch returned a row, so the loop ends
                // once the cursor has been read through.
                sql.AppendLine("WHILE @@FETCH_STATUS = 0 BEGIN");
                // Impuestos
                sql.AppendLine("     DECLARE #CURSOR_IMPUESTOS CURSOR LOCAL FOR ");
                // The inner cursor is declared, used and deallocated on every pass of the outer
                // loop. Without the DEALLOCATE, declaring the same cursor name again on the next
                // pass would fail.
                sql.AppendLine("select num_doc from " + impPagosTableName + " where OperacionIdSAT= @IdPago and num_doc > 0");
                sql.AppendLine("     OPEN #CURSOR_IMPUESTOS ");
                sql.AppendLine("     FETCH NEXT FROM #CURSOR_IMPUESTOS INTO @IdImpuestoPago ");
                sql.AppendLine("     WHILE @@FETCH_STATUS = 0 BEGIN  ");
                // Withheld and transferred amounts are found through the tax total's NUM_DOC,
                // which is stored in their OperacionIdSAT column.
                sql.AppendLine("delete from " + retencionPagosTableName + " where OperacionIdSAT=@IdImpuestoPago");
                sql.AppendLine("delete from " + trasladoPagosTableName + " where OperacionIdSAT=@IdImpuestoPago");
                sql.AppendLine("         FETCH NEXT FROM #CURSOR_IMPUESTOS INTO @IdImpuestoPago ");
                sql.AppendLine("     END");
                sql.AppendLine("     CLOSE #CURSOR_IMPUESTOS ");
                sql.AppendLine("     DEALLOCATE #CURSOR_IMPUESTOS ");
                // Related documents and tax totals are removed only after the inner loop, once
                // nothing still points at the tax totals.
                sql.AppendLine("delete from " + docsRelacionadosTableName + " where OperacionIdSAT=@IdPago");
                sql.AppendLine("delete from " + impPagosTableName + " where OperacionIdSAT=@IdPago");
                // This fetch must stay the last statement of the outer loop body. The inner loop
                // leaves @@FETCH_STATUS non-zero, and only this fetch resets it, so the WHILE test
                // reads the outer cursor's status.
                sql.AppendLine("     FETCH NEXT FROM #CURSOR_PAGOS INTO @IdPago");
                sql.AppendLine("END");
                sql.AppendLine("CLOSE #CURSOR_PAGOS ");
                sql.AppendLine("DEALLOCATE #CURSOR_PAGOS ");
                sql.AppendLine("DELETE FROM " + pagosTableName + " WHERE OperacionIdSAT=@IdMaestra");
                //Generar Pagos
                foreach (var pago in Pagos)
                {
                    // Each payment gets its NUM_DOC from the ComplementosPagosPagoSAT counter into
                    // @IdPago, the same variable the deletion cursor used. Its children must be
                    // written before the next payment overwrites it.
                    sql.AppendLine($"select @BookId_pago = cve_bloq, @IdPago = FOL_ACT from dbconf_bloq where des_bloq = '{"ComplementosPagosPagoSAT"}' and estatus = 'A'");
                    sql.AppendLine($"insert into {pagosTableName}(CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,");
                    sql.Append($"{"CadPagoSAT"},{"CertPagoSAT"},{"CtaBeneficiarioSAT"},");
                    sql.Append($"{"CtaOrdenanteSAT"},{"FechaPagoSAT"},{"FormaDePagoPSAT"},");
                    sql.Append($"{"MonedaPSAT"},{"MontoSAT"},{"NomBancoOrdExtSAT"},");
                    sql.Append($"{"NumOperacionSAT"},{"OperacionIdSAT"},{"RFCSAT"},");
                    sql.Append($"{"RfcEmisorCtaBenSAT"},{"RfcEmisorCtaOrdSAT"},{"SelloPagoSAT"},");
                    sql.Append($"{"TipoCadPagoSAT"},{"TipoCambioPSAT"}");
                    sql.AppendLine(")");

                    sql.AppendLine($"values(@BookId_pago,@IdPago,getdate(),'{GLOBAL.gUsuario.Iniciales}',1,");
                    // Every payment field is written as quoted text, numbers included. Null or
                    // empty values fall back to an empty string, except Monto, which falls back to
                    // 0, and TipoCambioP, which falls back to 1.
                    sql.Append($"'{SqlText(!string.IsNullOrEmpty(pago.CadPago) ? pago.CadPago : "")}','{SqlText(!string.IsNullOrEmpty(pago.CertPago) ? pago.CertPago : "")}','{SqlText(!string.IsNullOrEmpty(pago.CtaBeneficiario) ? pago.CtaBeneficiario : "")}',");
                    sql.Append($"'{SqlText(!string.IsNullOrEmpty(pago.CtaOrdenante) ? pago.CtaOrdenante : "")}','{SqlText(!string.IsNullOrEmpty(pago.FechaPago) ? pago.FechaPago : "")}','{SqlText(!string.IsNullOrEmpty(pago.FormaDePagoP) ? pago.FormaDePagoP : "")}',");
                    sql.Append($"'{SqlText(!string.IsNullOrEmpty(pago.MonedaP) ? pago.MonedaP : "")}','{SqlText(!string.IsNullOrEmpty(pago.Monto) ? pago.Monto : "0")}','{SqlText(!string.IsNullOrEmpty(pago.NomBancoOrdExt) ? pago.NomBancoOrdExt : "")}',");
                    // OperacionIdSAT = @IdMaestra ties the payment to the header, which is the
                    // same key the deletion cursor searched on.
                    sql.Append($"'{SqlText(!string.IsNullOrEmpty(pago.NumOperacion) ? pago.NumOperacion : "")}', {"@IdMaestra"} ,'{SqlText(!string.IsNullOrEmpty(pago.RFC) ? pago.RFC : "")}',");
                    sql.Append($"'{SqlText(!string.IsNullOrEmpty(pago.RfcEmisorCtaBen) ? pago.RfcEmisorCtaBen : "")}','{SqlText(!string.IsNullOrEmpty(pago.RfcEmisorCtaOrd) ? pago.RfcEmisorCtaOrd : "")}','{SqlText(!string.IsNullOrEmpty(pago.SelloPago) ? pago.SelloPago : "")}',");
                    sql.Append($"'{SqlText(!string.IsNullOrEmpty(pago.TipoCadPago) ? pago.TipoCadPago : "")}','{SqlText(!string.IsNullOrEmpty(pago.TipoCambioP) ? pago.TipoCambioP : "1")}');");
                    sql.AppendLine($"update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_pago");

                    //DoctosRelacionados
                    foreach (var doctorel in pago.Documentos)
                    {
                        // Related documents point at the payment just inserted, through
                        // OperacionIdSAT = @IdPago. Empty amounts fall back to 0 and an empty
                        // TipoCambioDR falls back to 1.
                        sql.AppendLine($"select @BookId_docto = cve_bloq, @IdDocto = FOL_ACT from dbconf_bloq where des_bloq = '{"ComplementosPagosDoctoRelacionadoSAT"}' and estatus = 'A'");
                        sql.AppendLine($"insert into {docsRelacionadosTableName}(CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,");
                        sql.Append($"{"FolioSAT"},{"IdDocumentoSAT"},{"ImpPagadoSAT"},");
                        sql.Append($"{"ImpSaldoAntSAT"},{"ImpSaldoInsolutoSAT"},{"MetodoDePagoDRSAT"},");
                        sql.Append($"{"MonedaDRSAT"},{"NumParcialidadSAT"},{"OperacionIdSAT"},");
                        sql.Append($"{"SerieSAT"},{"TipoCambioDRSAT"}");
                        sql.AppendLine(")");
                        sql.AppendLine($"values(@BookId_docto, @IdDocto,getdate(),'{GLOBAL.gUsuario.Iniciales}',1,");
                        sql.Append($"'{SqlText(!string.IsNullOrEmpty(doctorel.Folio) ? doctorel.Folio : "")}','{SqlText(!string.IsNullOrEmpty(doctorel.IdDocumento) ? doctorel.IdDocumento : "")}','{SqlText(!string.IsNullOrEmpty(doctorel.ImpPagado) ? doctorel.ImpPagado : "0")}',");
                        sql.Append($"'{SqlText(!string.IsNullOrEmpty(doctorel.ImpSaldoAnt) ? doctorel.ImpSaldoAnt : "0")}','{SqlText(!string.IsNullOrEmpty(doctorel.ImpSaldoInsoluto) ? doctorel.ImpSaldoInsoluto : "0")}','{SqlText(!string.IsNullOrEmpty(doctorel.MetodoDePagoDR) ? doctorel.MetodoDePagoDR : "")}',");
                        sql.Append($"'{SqlText(!string.IsNullOrEmpty(doctorel.MonedaDR) ? doctorel.MonedaDR : "")}','{SqlText(!string.IsNullOrEmpty(doctorel.NumParcialidad) ? doctorel.NumParcialidad : "")}', {"@IdPago"} ,");
                        sql.Append($"'{SqlText(!string.IsNullOrEmpty(doctorel.Serie) ? doctorel.Serie : "")}','{SqlText(!string.IsNullOrEmpty(doctorel.TipoCambioDR) ? doctorel.TipoCambioDR : "1")}');");
                        sql.AppendLine($"update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_docto");
                    }

                    //Totales de Impuestos en Pagos
                    foreach (var impuestosPago in pago.Impuestos)
                    {
                        // Each tax total sets @IdImpuestoPago, and the withheld and transferred
                        // rows written right after it read that value as their parent. A total
                        // with both sums empty is stored as 0 and 0.
                        sql.AppendLine($"select @BookId_impuesto = cve_bloq, @IdImpuestoPago = FOL_ACT from dbconf_bloq where des_bloq = '{"ComplementosPagosImpuestosSAT"}' and estatus = 'A'");
                        sql.AppendLine($"insert into {impPagosTableName}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,");
                        sql.Append($"{"OperacionIdSAT"},{"TotalImpuestosRetenidosSAT"},{"TotalImpuestosTrasladadosSAT"}");
                        sql.AppendLine(")");
                        sql.AppendLine($"values(@BookId_impuesto, @IdImpuestoPago,getdate(),'{GLOBAL.gUsuario.Iniciales}',1,");
                        sql.Append($"{"@IdPago"},'{SqlText(!string.IsNullOrEmpty(impuestosPago.TotalImpuestosRetenidos) ? impuestosPago.TotalImpuestosRetenidos : "0")}','{SqlText(!string.IsNullOrEmpty(impuestosPago.TotalImpuestosTrasladados) ? impuestosPago.TotalImpuestosTrasladados : "0")}');");
                        sql.AppendLine($"update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_impuesto");

                        //Retenciones en Pagos
                        foreach (var ret in impuestosPago.Retenciones)
                        {
                            // Withheld amounts take their own counter and link to the current tax
                            // total. An empty Importe is stored as 0 and an empty Impuesto as an
                            // empty string.
                            sql.AppendLine($"select @BookId_retencion = cve_bloq, @IdRetencionPago = FOL_ACT from dbconf_bloq where des_bloq = '{"ComplementosPagosRetencionSAT"}' and estatus = 'A'");
                            sql.AppendLine($"insert into {retencionPagosTableName}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,");
                            sql.Append($"{"OperacionIdSAT"},{"ImporteSAT"},{"ImpuestoSAT"}");
                            sql.AppendLine(")");
                            sql.AppendLine($"values(@BookId_retencion, @IdRetencionPago,getdate(),'{GLOBAL.gUsuario.Iniciales}',1,");
                            sql.Append($"{"@IdImpuestoPago"},'{SqlText(!string.IsNullOrEmpty(ret.Importe) ? ret.Importe : "0")}','{SqlText(!string.IsNullOrEmpty(ret.Impuesto) ? ret.Impuesto : "")}');");
                            sql.AppendLine($"update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_retencion");
                        }

                        //Traslados en Pagos
                        foreach (var trasl in impuestosPago.Traslados)
                        {
                            // Transferred amounts also take their own counter and link to the
                            // current tax total. Empty Importe, TasaOCuota and TipoFactor values
                            // fall back to 0.
                            sql.AppendLine($"select @BookId_traslado = cve_bloq, @IdTrasladoPago = FOL_ACT from dbconf_bloq where des_bloq = '{"ComplementosPagosTrasladoSAT"}' and estatus = 'A'");
                            sql.AppendLine($"insert into {trasladoPagosTableName}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,");
                            sql.Append($"{"OperacionIdSAT"},{"ImporteSAT"},{"ImpuestoSAT"},");
                            sql.Append($"{"TasaOCuotaSAT"},{"TipoFactorSAT"}");
                            sql.AppendLine(")");
                            sql.AppendLine($"values(@BookId_traslado, @IdTrasladoPago,getdate(),'{GLOBAL.gUsuario.Iniciales}',1,");
                            sql.Append($" {"@IdImpuestoPago"} ,'{SqlText(!string.IsNullOrEmpty(trasl.Importe) ? trasl.Importe : "0")}','{SqlText(!string.IsNullOrEmpty(trasl.Impuesto) ? trasl.Impuesto : "")}',");
                            sql.Append($"'{SqlText(!string.IsNullOrEmpty(trasl.TasaOCuota) ? trasl.TasaOCuota : "0")}','{SqlText(!string.IsNullOrEmpty(trasl.TipoFactor) ? trasl.TipoFactor : "0")}');");
                            sql.AppendLine($"update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_traslado");
                        }
                    }
                }
            }

            #endregion Pagos

            // The commit is the last statement in the try block, so it runs only if every
            // statement before it succeeded.
            sql.AppendLine("commit tran");
            sql.AppendLine("end try");
            // The catch block rolls back and raises the error again, so the caller sees the
            // failure.
            sql.AppendLine("begin catch");
            // Rolling back undoes the header, detail, tax and payment writes together. This
            // includes the counter increments, so no folio is used up by a failed save.
            sql.AppendLine("rollback tran");
            sql.AppendLine("declare @ErrMsg nvarchar(4000);");
            sql.AppendLine("select @ErrMsg = ERROR_MESSAGE();");
            sql.AppendLine("raiserror(@ErrMsg, 16, 1);");
            sql.AppendLine("end catch");
            // This select runs after the try and catch blocks. On success it returns the header's
            // NUM_DOC, whether it was found by uuid or newly taken from the counter.
            sql.AppendLine("select @IdMaestra;");
            // Every other select in the batch only assigns variables and returns no rows, so the
            // final select of @IdMaestra is the value read back and converted to int.
            return Convert.ToInt32(SqlHelper.ExecuteScalar(sql.ToString(), ConnectionString, 999));
        }

        #endregion Methods
    }
}
