/*
 * Builds one T-SQL batch that saves an invoice record to the audit tables and runs it in a single
 * call. Save2 first fills nulls in MaestraInfo and copies payroll or payment data into it. It then
 * appends, in order: an upsert of the gMaestraSat row keyed by UUID, an upsert of the comprobante
 * header, a full replace of its lines and tax rows, and, when supplied, replaces of the payment
 * tree, payroll receipts and foreign trade complement. Each new row takes its NUM_DOC from a
 * counter row in dbconf_bloq, and the script then increments that counter. All statements run in
 * one transaction with TRY/CATCH, and a final SELECT returns the error text and the master id to
 * the caller.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.Data;
using DataAccess = LORVAVEX.EVRERA.DataAccess;
using GLOBAL = LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.Facturak.Entity;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Clase para manipular los datos almacenados en la Table: gMaestraSAT.
    /// </summary>
    public partial class CLS_gMaestraSAT_DAL : Facturak.Data.CLS_gMaestraDAL
    {
        /// <summary>
        /// Guarda un nuevo registro.
        /// </summary>
        /// <param name="MaestraInfo">Objeto: CLS_gMaestraInfo.</param>
        /// <returns>Mensaje de error; vacío si no hubo error</returns>
        public String Save2(CLS_gMaestraInfo MaestraInfo, CLS_gComprobanteInfo ComprobanteInfo
            , List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados, List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos
            , String ImpuestosTrasladadosTableName, String ImpuestosRetenidosTableName
            , String ComprobanteHeaderTableName, String ComprobanteDetailTableName
            , String PagosHeaderTableName, String DoctosPagosHeaderTableName, String ImpuestosPagosHeaderTableName
            , String RetencionesPagosHeaderTableName, String TrasladosPagosHeaderTableName
            , ref Int32 IdMaestra, List<CLS_PagoSATInfo> Pagos = null
            , List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> Nomina12 = null, string gReciboSATTablename = "", Facturak.EntityObjects.cfdv3_2.Comprobante ComprobanteNomina = null
            , CFDLib.Entities.NominaEntity Nomina11 = null
            , List<CLS_ComercioExteriorSATInfo> ComplementoComercioExteriorList = null
            , string htnComercioExt = "", string htnComercioExtMercancia = "", string htnMercanciaDescEspecificas = "")
        {
            // The whole save builds up here as one T-SQL batch. Nothing reaches the database until
            // ExecuteDatatable runs it at the end, so every statement below shares the variables
            // declared at the top of the script and the one transaction.
            StringBuilder SQLString = new StringBuilder();
            StringBuilder SQLValues = new StringBuilder();
            // This ends up holding the SQL that BuildNomina12String returns for each payroll
            // entity. It stays empty when no 1.2 payroll is given.
            string ImpuestosPagosString = string.Empty;

            // Nullable text fields become empty strings, so the concatenations below write '' into
            // the quoted literals. MaestraInfo is changed in place, so the caller sees these
            // values afterwards.
            MaestraInfo.RazonSocialEmisor = MaestraInfo.RazonSocialEmisor != null ? MaestraInfo.RazonSocialEmisor : "";
            MaestraInfo.RazonSocialReceptor = MaestraInfo.RazonSocialReceptor != null ? MaestraInfo.RazonSocialReceptor : "";
            MaestraInfo.Serie = MaestraInfo.Serie != null ? MaestraInfo.Serie : "";
            MaestraInfo.Folio = MaestraInfo.Folio != null ? MaestraInfo.Folio : "";
            MaestraInfo.Informacion = MaestraInfo.Informacion != null ? MaestraInfo.Informacion : "";
            // IsNullOrEmpty here has the same effect as the null checks around it: null becomes ""
            // and an empty value stays empty.
            MaestraInfo.AcuseCancelado = !String.IsNullOrEmpty(MaestraInfo.AcuseCancelado) ? MaestraInfo.AcuseCancelado : "";
            MaestraInfo.ClaveNomina = MaestraInfo.ClaveNomina != null ? MaestraInfo.ClaveNomina : "";
            MaestraInfo.TipoNomina = MaestraInfo.TipoNomina != null ? MaestraInfo.TipoNomina : "";
            MaestraInfo.PeriodicidadPago = MaestraInfo.PeriodicidadPago != null ? MaestraInfo.PeriodicidadPago : "";

            // Payroll 1.2 data wins over 1.1, because the 1.1 branch is an else. Only the first
            // entity feeds the master row, even when the list holds several receipts.
            if (Nomina12 != null && Nomina12.Count >= 1 && Nomina12[0].Version == "1.2")
            {
                MaestraInfo.FechaPago = Nomina12[0].FechaPago;
                MaestraInfo.PeriodicidadPago = Nomina12[0].Receptor.PeriodicidadPago;
                // TipoNomina is taken from the first concept's description, so this branch expects
                // ComprobanteInfo.Detalle to hold at least one line.
                MaestraInfo.TipoNomina = ComprobanteInfo.Detalle[0].Descripcion;
                // ClaveNomina joins six pieces with no separator: receptor RFC, employee number,
                // start and end dates as yyyyMMdd, the UUID without hyphens and TipoNomina without
                // spaces. For example, RFC "R1", employee "7", UUID "ab-cd" and type "Pago Normal"
                // give "R17", then two 8-digit dates, then "abcd" and "PagoNormal".
                MaestraInfo.ClaveNomina = String.Format("{0}{1}{2}{3}{4}{5}", MaestraInfo.RFCReceptor,
                    Nomina12[0].Receptor.NumEmpleado, Nomina12[0].FechaInicialPago.ToString("yyyyMMdd"),
                    Nomina12[0].FechaFinalPago.ToString("yyyyMMdd"),
                    MaestraInfo.uuid.Replace("-", ""), MaestraInfo.TipoNomina.Replace(" ", ""));
            }
            else if (Nomina11 != null && Nomina11.Version == "1.1")
            {
                // Same derivation as the 1.2 branch, except that the 1.1 entity holds
                // PeriodicidadPago and NumEmpleado directly instead of under Receptor.
                MaestraInfo.FechaPago = Nomina11.FechaPago;
                MaestraInfo.PeriodicidadPago = Nomina11.PeriodicidadPago;
                MaestraInfo.TipoNomina = ComprobanteInfo.Detalle[0].Descripcion;
                MaestraInfo.ClaveNomina = String.Format("{0}{1}{2}{3}{4}{5}", MaestraInfo.RFCReceptor, Nomina11.NumEmpleado,
                    Nomina11.FechaInicialPago.ToString("yyyyMMdd"), Nomina11.FechaFinalPago.ToString("yyyyMMdd"),
                    MaestraInfo.uuid.Replace("-", ""), MaestraInfo.TipoNomina.Replace(" ", ""));
            }

            // This runs after the payroll branches, so when both payroll and payments are passed,
            // the first payment's date overwrites FechaPago. Only the first payment sets the
            // master's date and amount.
            if (Pagos != null && Pagos.Count > 0)
            {
                // Convert.ToDateTime returns DateTime.MinValue for a null string, and the Year ==
                // 1 test below turns that into SQL NULL. An empty or malformed string throws
                // before any SQL is built.
                MaestraInfo.FechaPago = Convert.ToDateTime(Pagos[0].FechaPago);
                // An empty Monto stores 0. Otherwise the text goes through Convert.ToDecimal with
                // the current culture, so "1500.50" becomes 1500.50 on a culture that uses a dot
                // as decimal separator.
                MaestraInfo.MontoPago = !String.IsNullOrEmpty(Pagos[0].Monto) ? Convert.ToDecimal(Pagos[0].Monto) : 0;
            }
            // The H specifier gives an unpadded 24-hour hour, e.g. 9:05:00 rather than 09:05:00.
            String FechaPago = MaestraInfo.FechaPago.ToString("yyyy-MM-dd H:mm:ss");
            // Year 1 marks a DateTime left at its default, so FechaPago is written as the bare
            // keyword NULL. Any other date is wrapped in quotes here, which is why the UPDATE and
            // INSERT below append FechaPago without quotes of their own.
            FechaPago = (MaestraInfo.FechaPago.Year == 1) ? "NULL" : String.Format("'{0}'", FechaPago);

            // Supplies the column names for both the UPDATE and the INSERT, so both statements
            // write the same set of columns.
            CLS_gMaestraSATFieldNames fMaestraSAT = new CLS_gMaestraSATFieldNames();
            #region SQL String
            #region master
            //insertar también en los de comprobante
            SQLString.AppendLine("declare @BookId_gRecibo numeric(9,0)");
            SQLString.AppendLine("declare @IdgRecibo numeric(9,0)");
            SQLString.AppendLine("declare @IdMaestra numeric(9,0); declare @Id numeric(9,0); declare @BookId numeric(9,0); declare @IdComprobante numeric(9,0); declare @cve_enc numeric(9,0); ");
            // Everything up to the final SELECT runs in one transaction inside TRY. Any runtime
            // error jumps to the CATCH at the end, which rolls back every insert, delete and
            // counter increment made so far.
            SQLString.AppendLine("begin tran");
            SQLString.AppendLine("begin try");

            // The existing master row is looked up by UUID, ignoring rows whose num_doc is not
            // positive. If none matches, @IdMaestra stays NULL, the test below is false and the
            // INSERT branch runs.
            SQLString.AppendLine("select @IdMaestra = isnull(num_doc, 0) from gmaestraSAT where uuidSAT = '" + Funciones.sqlEscape(MaestraInfo.uuid) + "' and num_doc > 0");
            // The UPDATE branch keeps the existing NUM_DOC, so @IdMaestra keeps pointing at the
            // row found above and the child sections attach to it.
            SQLString.AppendLine("if (@IdMaestra > 0)");
            SQLString.AppendLine("begin");
            SQLString.AppendLine(" UPDATE gMaestraSat SET ");
            SQLString.Append(fMaestraSAT.FechaTimbrado + " = '" + MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss") + "',");
            SQLString.Append(fMaestraSAT.Folio + " = '" + Funciones.sqlEscape(MaestraInfo.Folio) + "',");
            SQLString.Append(fMaestraSAT.Origen + " = '" + Funciones.sqlEscape(MaestraInfo.Origen) + "',");
            SQLString.Append(fMaestraSAT.IdPDF + " = " + MaestraInfo.IdPDF + ",");
            SQLString.Append(fMaestraSAT.RazonSocialEmisor + " = '" + Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor) + "',");
            SQLString.Append(fMaestraSAT.RazonSocialReceptor + " = '" + Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor) + "',");
            SQLString.Append(fMaestraSAT.RFCEmisor + " = '" + Funciones.sqlEscape(MaestraInfo.RFCEmisor) + "',");
            SQLString.Append(fMaestraSAT.RFCReceptor + " = '" + Funciones.sqlEscape(MaestraInfo.RFCReceptor) + "',");
            SQLString.Append(fMaestraSAT.Serie + " = '" + Funciones.sqlEscape(MaestraInfo.Serie) + "',");
            SQLString.Append(fMaestraSAT.Subtotal + " = " + MaestraInfo.Subtotal + ",");
            SQLString.Append(fMaestraSAT.Total + " = " + MaestraInfo.Total + ",");
            SQLString.Append(fMaestraSAT.TipoComprobante + " = '" + Funciones.sqlEscape(MaestraInfo.TipoComprobante) + "',");
            SQLString.Append(fMaestraSAT.AgrupacionId + " = " + MaestraInfo.AgrupacionId + ",");
            SQLString.Append(fMaestraSAT.Año + " = " + MaestraInfo.Año + ",");
            SQLString.Append(fMaestraSAT.Mes + " = '" + MaestraInfo.Mes + "',");
            // Booleans are written as the literals 1 and 0.
            SQLString.Append(fMaestraSAT.Cancelado + " = " + ((MaestraInfo.Cancelado) ? "1" : "0") + ",");
            SQLString.Append(fMaestraSAT.Moneda + " = '" + Funciones.sqlEscape(MaestraInfo.Moneda) + "',");
            SQLString.Append(fMaestraSAT.TipoDeCambio + " = " + MaestraInfo.TipoDeCambio + ",");
            SQLString.Append(fMaestraSAT.Informacion + " = '" + Funciones.sqlEscape(MaestraInfo.Informacion) + "',");
            SQLString.Append(fMaestraSAT.IsValid + " = " + ((MaestraInfo.IsValid) ? "1" : "0") + ",");
            SQLString.Append(fMaestraSAT.ClaveNomina + " = '" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)) + "',");
            SQLString.Append(fMaestraSAT.TipoNomina + " = '" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)) + "',");
            SQLString.Append(fMaestraSAT.PeriodicidadPago + " = '" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)) + "',");
            // FechaPago already carries its own quotes or is NULL, so it is appended bare.
            SQLString.Append(fMaestraSAT.FechaPago + " = " + FechaPago + ",");
            SQLString.Append(fMaestraSAT.FechaFacturacion + " = '" + MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss") + "',");
            SQLString.Append(fMaestraSAT.CanceladoContabilizado + " = " + ((MaestraInfo.CanceladoContabilizado) ? "1" : "0") + ",");
            SQLString.Append(fMaestraSAT.AcuseCancelado + " = '" + Funciones.sqlEscape(MaestraInfo.AcuseCancelado) + "',");
            SQLString.Append(fMaestraSAT.Iva + " = " + MaestraInfo.Iva + ",");
            SQLString.Append(fMaestraSAT.uuid + " = '" + Funciones.sqlEscape(MaestraInfo.uuid) + "',");
            SQLString.Append(fMaestraSAT.Descuento + " = " + MaestraInfo.Descuento + ",");
            SQLString.Append(fMaestraSAT.ISHPorcentaje + " = " + MaestraInfo.ISHPorcentaje + ",");
            SQLString.Append(fMaestraSAT.ISHImporte + " = " + MaestraInfo.ISHImporte + ",");
            SQLString.Append(fMaestraSAT.VersionCFDI + " = '" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.VersionCFDI)) + "',");
            SQLString.Append(fMaestraSAT.FormaDePago + " = '" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.FormaDePago)) + "',");
            SQLString.Append(fMaestraSAT.MetodoDePago + " = '" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.MetodoDePago)) + "',");
            SQLString.Append(fMaestraSAT.MontoPago + " = " + MaestraInfo.MontoPago + ",");
            SQLString.Append(fMaestraSAT.LugarExpedicion + " = '" + Funciones.sqlEscape(MaestraInfo.LugarExpedicion) + "',");
            // The full XML text is rewritten on every update of an existing UUID.
            SQLString.Append(fMaestraSAT.XML + " = '" + Funciones.sqlEscape(MaestraInfo.XML) + "',");
            // The change timestamp comes from the client clock via DateTime.Now, while the
            // comprobante section below uses the server's getdate(). User initials come from
            // GLOBAL.gUsuario.
            SQLString.Append("FHA_CAMBIO='" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "', ULTIMOUSR='" + GLOBAL.gUsuario.Iniciales + "'");
            // The UPDATE matches rows by UUID, the same key used to find the row above.
            SQLString.AppendLine("WHERE " + fMaestraSAT.uuid + "='" + Funciones.sqlEscape(MaestraInfo.uuid) + "'");
            SQLString.AppendLine("end");
            SQLString.AppendLine("else");
            SQLString.AppendLine("begin");

            // The counter row for the block named by BookName is read with UPDLOCK and HOLDLOCK.
            // Other sessions that need the same row wait until this transaction ends instead of
            // reading the same FOL_ACT. The current FOL_ACT becomes both the new row's NUM_DOC and
            // @IdMaestra.
            SQLString.AppendLine(String.Format("select @BookId = cve_bloq, @IdMaestra = FOL_ACT from dbconf_bloq with (updlock, holdlock) where des_bloq = '{0}' and estatus = 'A'", BookName));
            // The column list and the VALUES list below must stay in the same order, with each
            // Append on one side matched by one on the other.
            SQLString.AppendLine("INSERT INTO gMaestraSat ( ");
            SQLString.Append(fMaestraSAT.FechaTimbrado + "," + fMaestraSAT.Folio + "," + fMaestraSAT.Origen + "," + fMaestraSAT.IdPDF + "," + fMaestraSAT.RazonSocialEmisor + ",");
            SQLString.Append(fMaestraSAT.RazonSocialReceptor + "," + fMaestraSAT.RFCEmisor + "," + fMaestraSAT.RFCReceptor + "," + fMaestraSAT.Serie + "," + fMaestraSAT.Subtotal + ",");
            SQLString.Append(fMaestraSAT.Total + "," + fMaestraSAT.uuid + "," + fMaestraSAT.XML + "," + fMaestraSAT.TipoComprobante + "," + fMaestraSAT.AgrupacionId + ",");
            SQLString.Append(fMaestraSAT.Año + "," + fMaestraSAT.Mes + "," + fMaestraSAT.Cancelado + "," + fMaestraSAT.Moneda + "," + fMaestraSAT.TipoDeCambio + ",");
            SQLString.Append(fMaestraSAT.Informacion + "," + fMaestraSAT.IsValid + "," + fMaestraSAT.ClaveNomina + "," + fMaestraSAT.TipoNomina + "," + fMaestraSAT.PeriodicidadPago + ",");
            SQLString.Append(fMaestraSAT.FechaPago + "," + fMaestraSAT.FechaFacturacion + "," + fMaestraSAT.CanceladoContabilizado + "," + fMaestraSAT.AcuseCancelado + "," + fMaestraSAT.Descuento + "," + fMaestraSAT.ISHPorcentaje + "," + fMaestraSAT.ISHImporte + "," + fMaestraSAT.Iva + "," + fMaestraSAT.VersionCFDI + "," + fMaestraSAT.FormaDePago + "," + fMaestraSAT.MetodoDePago + "," + fMaestraSAT.MontoPago + "," + fMaestraSAT.LugarExpedicion + ",");
            // NUMDOCPADRE and BLQPADRE are written as 0, and NUM_DOC takes the folio read from
            // dbconf_bloq.
            SQLString.Append("CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,NUM_DOC");
            SQLString.AppendLine(")VALUES(");
            SQLString.Append("'" + MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss") + "','" + Funciones.sqlEscape(MaestraInfo.Folio) + "','" + Funciones.sqlEscape(MaestraInfo.Origen) + "'," + MaestraInfo.IdPDF + ",'" + Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor) + "',");
            SQLString.Append("'" + Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor) + "','" + Funciones.sqlEscape(MaestraInfo.RFCEmisor) + "','" + Funciones.sqlEscape(MaestraInfo.RFCReceptor) + "','" + Funciones.sqlEscape(MaestraInfo.Serie) + "'," + MaestraInfo.Subtotal + ",");
            SQLString.Append("" + MaestraInfo.Total + ",'" + Funciones.sqlEscape(MaestraInfo.uuid) + "','" + Funciones.sqlEscape(MaestraInfo.XML) + "','" + Funciones.sqlEscape(MaestraInfo.TipoComprobante) + "'," + MaestraInfo.AgrupacionId + ",");
            SQLString.Append("" + MaestraInfo.Año + ",'" + MaestraInfo.Mes + "'," + ((MaestraInfo.Cancelado) ? "1" : "0") + ",'" + Funciones.sqlEscape(MaestraInfo.Moneda) + "'," + MaestraInfo.TipoDeCambio + ",");
            SQLString.Append("'" + Funciones.sqlEscape(MaestraInfo.Informacion) + "'," + ((MaestraInfo.IsValid) ? "1" : "0") + ",'" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)) + "','" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)) + "','" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)) + "',");
            SQLString.Append(FechaPago + ",'" + MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss") + "'," + ((MaestraInfo.CanceladoContabilizado) ? "1" : "0") + ",'" + Funciones.sqlEscape(MaestraInfo.AcuseCancelado) + "'," + MaestraInfo.Descuento + "," + MaestraInfo.ISHPorcentaje + "," + MaestraInfo.ISHImporte + "," + MaestraInfo.Iva + ",'" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.VersionCFDI)) + "','" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.FormaDePago)) + "','" + Funciones.sqlEscape(Convert.ToString(MaestraInfo.MetodoDePago)) + "'," + MaestraInfo.MontoPago + ",'" + Funciones.sqlEscape(MaestraInfo.LugarExpedicion) + "',");
            SQLString.Append("@BookId,'" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "','" + GLOBAL.gUsuario.Iniciales + "',0,0,@IdMaestra");
            SQLString.AppendLine(")");
            // The counter moves past the folio just used. If FOL_ACT was 41, the new row gets
            // NUM_DOC 41 and the counter becomes 42; without this step the next save would reuse
            // 41.
            SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
            SQLString.AppendLine("end");
            #endregion

            #region detail
            // The comprobante header is found by the same UUID. On a match this also sets @cve_enc
            // and replaces @BookId with the header's own block, which the line inserts below rely
            // on.
            SQLString.AppendLine(String.Format("select @IdComprobante = num_doc, @cve_enc = cve_enc, @BookId = cve_bloq from {0} where uuidSAT = '{1}' and num_doc > 0"
                , ComprobanteHeaderTableName, Funciones.sqlEscape(MaestraInfo.uuid)));
            SQLString.AppendLine("if (@IdComprobante > 0)");
            SQLString.AppendLine("begin");
            // The header UPDATE rewrites the SAT columns from ComprobanteInfo but leaves the UUID
            // column untouched, since the row was found by that value.
            SQLString.AppendLine(String.Format("update {0} set fha_cambio = getdate(), ultimousr = '{1}',"
                , ComprobanteHeaderTableName, GLOBAL.gUsuario.Iniciales));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.CantidadConLetraSAT, Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.CondicionesDePagoSAT, Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.DescuentoSAT, ComprobanteInfo.Descuento));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.EmisorCalleSAT, Funciones.sqlEscape(ComprobanteInfo.EmisorCalle)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.EmisorCodigoPostalSAT, Funciones.sqlEscape(Convert.ToString(ComprobanteInfo.EmisorCodigoPostal))));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.EmisorColoniaSAT, Funciones.sqlEscape(ComprobanteInfo.EmisorColonia)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.EmisorEstadoSAT, Funciones.sqlEscape(ComprobanteInfo.EmisorEstado)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.EmisorMunicipioSAT, Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.EmisorNoExteriorSAT, Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.EmisorPaisSAT, Funciones.sqlEscape(ComprobanteInfo.EmisorPais)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.EmisorRazonSocialSAT, Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.EmisorRFCSAT, Funciones.sqlEscape(ComprobanteInfo.EmisorRFC)));
            // This timestamp uses a month-first MM/dd/yyyy format with a 24-hour clock, unlike the
            // yyyy-MM-dd strings used for the master row. SQL Server reads such a literal
            // according to the session's date format setting.
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.FechaTimbradoSAT, ComprobanteInfo.FechaTimbrado.ToString("MM/dd/yyyy HH:mm:ss")));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.FolioSAT, Funciones.sqlEscape(Convert.ToString(ComprobanteInfo.Folio))));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.FormaDePagoSAT, Funciones.sqlEscape(ComprobanteInfo.FormaDePago)));
            // Links the header to the master row through @IdMaestra, whichever master branch set
            // it.
            SQLString.Append(String.Format("{0} = @IdMaestra, ", CLS_gComprobanteSATFieldNames.IdgMaestraSAT));
            SQLString.Append(String.Format("{0} = {1}, ", CLS_gComprobanteSATFieldNames.IvaSAT, ComprobanteInfo.Iva));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.SATNoCertificadoSAT, Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.ReceptorCalleSAT, Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.ReceptorCodigoPostalSAT, Funciones.sqlEscape(Convert.ToString(ComprobanteInfo.ReceptorCodigoPostal))));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.ReceptorColoniaSAT, Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.ReceptorEstadoSAT, Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.ReceptorMunicipioSAT, Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.ReceptorNoExteriorSAT, Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.ReceptorPaisSAT, Funciones.sqlEscape(ComprobanteInfo.ReceptorPais)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.ReceptorRazonSocialSAT, Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.ReceptorRFCSAT, Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.SelloCFDSAT, Funciones.sqlEscape(ComprobanteInfo.SelloCFD)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.SATSelloSAT, Funciones.sqlEscape(ComprobanteInfo.SelloSAT)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.SerieSAT, Funciones.sqlEscape(Convert.ToString(ComprobanteInfo.Serie))));
            SQLString.Append(String.Format("{0} = {1}, ", CLS_gComprobanteSATFieldNames.SubtotalSAT, ComprobanteInfo.Subtotal));
            SQLString.Append(String.Format("{0} = {1}, ", CLS_gComprobanteSATFieldNames.TotalSAT, ComprobanteInfo.Total));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.ConfirmacionSAT, Funciones.sqlEscape(ComprobanteInfo.Confirmacion)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.TipoRelacionSAT, Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.CfdiRelacionadoUUIDSAT, Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.ReceptorResidenciafiscalSAT, Funciones.sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal)));
            SQLString.Append(String.Format("{0} = '{1}', ", CLS_gComprobanteSATFieldNames.ReceptorNumRegIdTribSAT, Funciones.sqlEscape(ComprobanteInfo.ReceptorNumregidtrib)));
            SQLString.Append(String.Format("{0} = '{1}' ", CLS_gComprobanteSATFieldNames.ReceptorUsoCFDISAT, Funciones.sqlEscape(ComprobanteInfo.ReceptorUsoCFDI)));            
            // The row is matched by NUM_DOC, the folio found above, rather than by UUID.
            SQLString.AppendLine(String.Format("where {0} = @IdComprobante; ", CLS_gComprobanteSATFieldNames.Num_Doc));
            SQLString.AppendLine("end");
            SQLString.AppendLine("else");
            SQLString.AppendLine("begin");
            // A new header takes its folio from the block named gComprobanteSATENC. This
            // overwrites @BookId, so the master's block id is no longer held in that variable from
            // here on.
            SQLString.AppendLine(String.Format("select @BookId = cve_bloq, @IdComprobante = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "gComprobanteSATENC"));
            SQLString.AppendLine(String.Format("insert into {0} (CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", ComprobanteHeaderTableName));
            SQLString.Append(String.Format("{0},{1},{2},", CLS_gComprobanteSATFieldNames.CantidadConLetraSAT, CLS_gComprobanteSATFieldNames.CondicionesDePagoSAT, CLS_gComprobanteSATFieldNames.DescuentoSAT));
            SQLString.Append(String.Format("{0},{1},{2},", CLS_gComprobanteSATFieldNames.EmisorCalleSAT, CLS_gComprobanteSATFieldNames.EmisorCodigoPostalSAT, CLS_gComprobanteSATFieldNames.EmisorColoniaSAT));
            SQLString.Append(String.Format("{0},{1},{2},", CLS_gComprobanteSATFieldNames.EmisorEstadoSAT, CLS_gComprobanteSATFieldNames.EmisorMunicipioSAT, CLS_gComprobanteSATFieldNames.EmisorNoExteriorSAT));
            SQLString.Append(String.Format("{0},{1},{2},", CLS_gComprobanteSATFieldNames.EmisorPaisSAT, CLS_gComprobanteSATFieldNames.EmisorRazonSocialSAT, CLS_gComprobanteSATFieldNames.EmisorRFCSAT));
            SQLString.Append(String.Format("{0},{1},{2},", CLS_gComprobanteSATFieldNames.FechaTimbradoSAT, CLS_gComprobanteSATFieldNames.FolioSAT, CLS_gComprobanteSATFieldNames.FormaDePagoSAT));
            SQLString.Append(String.Format("{0},{1},{2},", CLS_gComprobanteSATFieldNames.IdgMaestraSAT, CLS_gComprobanteSATFieldNames.IvaSAT, CLS_gComprobanteSATFieldNames.SATNoCertificadoSAT));
            SQLString.Append(String.Format("{0},{1},{2},", CLS_gComprobanteSATFieldNames.ReceptorCalleSAT, CLS_gComprobanteSATFieldNames.ReceptorCodigoPostalSAT, CLS_gComprobanteSATFieldNames.ReceptorColoniaSAT));
            SQLString.Append(String.Format("{0},{1},{2},", CLS_gComprobanteSATFieldNames.ReceptorEstadoSAT, CLS_gComprobanteSATFieldNames.ReceptorMunicipioSAT, CLS_gComprobanteSATFieldNames.ReceptorNoExteriorSAT));
            SQLString.Append(String.Format("{0},{1},{2},", CLS_gComprobanteSATFieldNames.ReceptorPaisSAT, CLS_gComprobanteSATFieldNames.ReceptorRazonSocialSAT, CLS_gComprobanteSATFieldNames.ReceptorRFCSAT));
            SQLString.Append(String.Format("{0},{1},{2},", CLS_gComprobanteSATFieldNames.SelloCFDSAT, CLS_gComprobanteSATFieldNames.SATSelloSAT, CLS_gComprobanteSATFieldNames.SerieSAT));
            SQLString.Append(String.Format("{0},{1},{2},", CLS_gComprobanteSATFieldNames.SubtotalSAT, CLS_gComprobanteSATFieldNames.TotalSAT, CLS_gComprobanteSATFieldNames.UUIDSAT));
            SQLString.Append(String.Format("{0},{1},{2},", CLS_gComprobanteSATFieldNames.ConfirmacionSAT, CLS_gComprobanteSATFieldNames.TipoRelacionSAT, CLS_gComprobanteSATFieldNames.CfdiRelacionadoUUIDSAT));
            SQLString.Append(String.Format("{0},{1},{2})", CLS_gComprobanteSATFieldNames.ReceptorResidenciafiscalSAT, CLS_gComprobanteSATFieldNames.ReceptorNumRegIdTribSAT, CLS_gComprobanteSATFieldNames.ReceptorUsoCFDISAT));
            // VALUES begins with the block id, folio, server time, user initials and CONT_ENC 1,
            // matching the first five names in the column list.
            SQLString.AppendLine(String.Format("values(@BookId,@IdComprobante,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));
            SQLString.Append(String.Format("'{0}','{1}',{2},", Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra), Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago), ComprobanteInfo.Descuento));
            SQLString.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.EmisorCalle), Funciones.sqlEscape(Convert.ToString(ComprobanteInfo.EmisorCodigoPostal)), Funciones.sqlEscape(ComprobanteInfo.EmisorColonia)));
            SQLString.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.EmisorEstado), Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio), Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior)));
            SQLString.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.EmisorPais), Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial), Funciones.sqlEscape(ComprobanteInfo.EmisorRFC)));
            SQLString.Append(String.Format("'{0}','{1}','{2}',", ComprobanteInfo.FechaTimbrado.ToString("MM/dd/yyyy HH:mm:ss"), Funciones.sqlEscape(Convert.ToString(ComprobanteInfo.Folio)), Funciones.sqlEscape(ComprobanteInfo.FormaDePago)));
            SQLString.Append(String.Format("@IdMaestra,{0},'{1}',", ComprobanteInfo.Iva, Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT)));
            SQLString.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle), Funciones.sqlEscape(Convert.ToString(ComprobanteInfo.ReceptorCodigoPostal)), Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia)));
            SQLString.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado), Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio), Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior)));
            SQLString.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.ReceptorPais), Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial), Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC)));
            SQLString.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.SelloCFD), Funciones.sqlEscape(ComprobanteInfo.SelloSAT), Funciones.sqlEscape(Convert.ToString(ComprobanteInfo.Serie))));
            SQLString.Append(String.Format("{0},{1},'{2}',", ComprobanteInfo.Subtotal, ComprobanteInfo.Total, Funciones.sqlEscape(Convert.ToString(ComprobanteInfo.UUID))));
            SQLString.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(ComprobanteInfo.Confirmacion), Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion), Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID)));
            SQLString.Append(String.Format("'{0}','{1}','{2}');", Funciones.sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal), Funciones.sqlEscape(ComprobanteInfo.ReceptorNumregidtrib), Funciones.sqlEscape(ComprobanteInfo.ReceptorUsoCFDI)));
            // @cve_enc takes the identity value from the insert just above, as returned by
            // SCOPE_IDENTITY, and the line rows write it into CVE_ENC. On the update path @cve_enc
            // came from the existing header instead.
            SQLString.AppendLine("select @cve_enc = scope_identity();");
            SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
            SQLString.AppendLine("end");

            // Lines are replaced, not merged: every existing line of this header is deleted, then
            // one row is inserted for each element of Detalle. With a null or empty Detalle, the
            // header ends with no lines.
            SQLString.AppendLine(String.Format("delete {0} where {1} = @IdComprobante", ComprobanteDetailTableName, CLS_gComprobanteSATDetailFieldNames.Num_Doc));
            if (ComprobanteInfo.Detalle != null && ComprobanteInfo.Detalle.Count > 0)
            {
                foreach (CLS_gComprobanteDetalleInfo d in ComprobanteInfo.Detalle)
                {
                    // Each line reuses the header's @BookId, @cve_enc and @IdComprobante, and
                    // CONT_DET is written as 1 on every line.
                    SQLString.AppendLine(String.Format("insert into {0}(CVE_BLOQ,CVE_ENC,NUM_DOC,FHA_ALTA,USUARIO,CONT_DET,", ComprobanteDetailTableName));
                    SQLString.Append(String.Format("{0},{1},", CLS_gComprobanteSATDetailFieldNames.Cantidad, CLS_gComprobanteSATDetailFieldNames.Descripcion));
                    SQLString.Append(String.Format("{0},{1},{2},", CLS_gComprobanteSATDetailFieldNames.Importe, CLS_gComprobanteSATDetailFieldNames.noIdentificacion, CLS_gComprobanteSATDetailFieldNames.unidad));
                    SQLString.Append(String.Format("{0},", CLS_gComprobanteSATDetailFieldNames.valorUnitario));
                    SQLString.Append(String.Format("{0},{1},{2},", CLS_gComprobanteSATDetailFieldNames.ClaveProducto, CLS_gComprobanteSATDetailFieldNames.ClaveProdServ, CLS_gComprobanteSATDetailFieldNames.ClaveUnidad));
                    SQLString.Append(String.Format("{0},{1},{2},", CLS_gComprobanteSATDetailFieldNames.DescuentoConcepto, CLS_gComprobanteSATDetailFieldNames.TrasladoBase, CLS_gComprobanteSATDetailFieldNames.TrasladoImpuesto));
                    SQLString.Append(String.Format("{0},{1},{2},", CLS_gComprobanteSATDetailFieldNames.TrasladoTipoFactor, CLS_gComprobanteSATDetailFieldNames.TrasladoTasaoCuota, CLS_gComprobanteSATDetailFieldNames.TrasladoImporte));
                    SQLString.Append(String.Format("{0},{1},", CLS_gComprobanteSATDetailFieldNames.IvaTraslado, CLS_gComprobanteSATDetailFieldNames.IEPSTraslado));
                    SQLString.Append(String.Format("{0},{1},{2},", CLS_gComprobanteSATDetailFieldNames.RetencionBase, CLS_gComprobanteSATDetailFieldNames.RetencionImpuesto, CLS_gComprobanteSATDetailFieldNames.RetencionTipoFactor));
                    SQLString.Append(String.Format("{0},{1})", CLS_gComprobanteSATDetailFieldNames.RetencionTasaoCuota, CLS_gComprobanteSATDetailFieldNames.RetencionImporte));
                    SQLString.AppendLine(String.Format("values(@BookId,@cve_enc,@IdComprobante,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));
                    SQLString.Append(String.Format("{0},'{1}',", d.Cantidad, Funciones.sqlEscape(d.Descripcion)));
                    // A null or empty NoIdentificacion is stored as the text 'Sin clasificar'.
                    SQLString.Append(String.Format("{0},'{1}','{2}',", d.Importe, (!String.IsNullOrEmpty(d.NoIdentificacion)) ? Funciones.sqlEscape(d.NoIdentificacion) : "Sin clasificar", Funciones.sqlEscape(Convert.ToString(d.Unidad))));
                    SQLString.Append(String.Format("{0},", d.valorUnitario));
                    SQLString.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(Convert.ToString(d.Clave)), Funciones.sqlEscape(Convert.ToString(d.ClaveProdServ)), Funciones.sqlEscape(Convert.ToString(d.ClaveUnidad))));
                    SQLString.Append(String.Format("{0},{1},'{2}',", d.DescuentoC, d.Tras_Base, Funciones.sqlEscape(Convert.ToString(d.Tras_Impuesto))));
                    SQLString.Append(String.Format("'{0}',{1},{2},", Funciones.sqlEscape(Convert.ToString(d.Tras_TipoFactor)), d.Tras_TasaoCuota, d.Tras_Importe));
                    SQLString.Append(String.Format("{0},{1},", d.Tras_Iva, d.Tras_IEPS));
                    SQLString.Append(String.Format("{0},'{1}','{2}',", d.Ret_Base, Funciones.sqlEscape(Convert.ToString(d.Ret_Impuesto)), Funciones.sqlEscape(Convert.ToString(d.Ret_TipoFactor))));
                    SQLString.Append(String.Format("{0},{1});", d.Ret_TasaoCuota, d.Ret_Importe));
                }
            }
            // These tax tables are keyed to the master folio, not to the comprobante header, and
            // are replaced wholesale like the lines.
            SQLString.AppendLine("DELETE FROM " + ImpuestosTrasladadosTableName + " WHERE IDCOMPROBANTE=@IdMaestra");
            SQLString.AppendLine("DELETE FROM " + ImpuestosRetenidosTableName + " WHERE IDCOMPROBANTE=@IdMaestra");

            // Each transferred tax takes its own folio from the Aud_ImpuestosTraslados block and
            // bumps that counter, so three taxes use three consecutive folios. The list is
            // iterated directly, so it must not be null; an empty list leaves no rows for this
            // master.
            foreach (CLS_ImpuestosTrasladosInfo c in ImpuestosTrasladados)
            {
                SQLString.AppendLine(String.Format("select @BookId = cve_bloq, @Id = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "Aud_ImpuestosTraslados"));

                SQLString.AppendLine("INSERT INTO " + ImpuestosTrasladadosTableName + "(");
                SQLString.Append("IdComprobante,");
                SQLString.Append("impuesto,");
                SQLString.Append("tasa,");
                SQLString.Append("importe,");
                SQLString.Append("NUM_DOC,CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,CONT_ENC");
                SQLString.AppendLine(") VALUES (");
                // The tax row links to the master through IdComprobante, with CONT_ENC 1,
                // NUMDOCPADRE 0 and BLQPADRE 0 as in the master insert.
                SQLString.Append("@IdMaestra,'" + Funciones.sqlEscape(Convert.ToString(c.impuesto)) + "'," + c.tasa + "," + c.importe + ",");
                SQLString.Append("@Id,@BookId,'" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "','" + GLOBAL.gUsuario.Iniciales + "',0,0,1");
                SQLString.Append(")");
                SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
            }

            // Withheld taxes follow the same folio pattern under the Aud_ImpuestosRetenciones
            // block. Unlike transferred taxes, they have no rate column.
            foreach (CLS_ImpuestosRetencionesInfo r in ImpuestosRetenidos)
            {
                SQLString.AppendLine(String.Format("select @BookId = cve_bloq, @Id = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "Aud_ImpuestosRetenciones"));

                SQLString.AppendLine("INSERT INTO " + ImpuestosRetenidosTableName + "(");
                // These pieces use AppendLine instead of Append. The extra line breaks fall
                // between SQL tokens and don't change the statement.
                SQLString.AppendLine("IdComprobante,");
                SQLString.AppendLine("impuesto,");
                SQLString.AppendLine("importe,");
                SQLString.AppendLine("NUM_DOC,CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,CONT_ENC");
                SQLString.AppendLine(") VALUES (");
                SQLString.AppendLine("@IdMaestra,'" + Funciones.sqlEscape(Convert.ToString(r.impuesto)) + "'," + r.importe + ",");
                SQLString.AppendLine("@Id,@BookId,'" + DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "','" + GLOBAL.gUsuario.Iniciales + "',0,0,1");
                SQLString.AppendLine(")");
                SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
            }
            #endregion

            #region pagos
            // This try covers only building the script in C#. Errors raised when SQL Server runs
            // it are handled by the TRY/CATCH in the script. A C# exception here, such as from a
            // null Documentos, Impuestos, Retenciones or Traslados list, is rethrown with a "Pago:
            // " prefix, and nothing is executed.
            try
            {
                if (Pagos != null && Pagos.Count > 0)
                {
                    // The payment variables are declared only when payments exist, since only the
                    // statements inside this block use them.
                    SQLString.AppendLine("declare @IdPago numeric(9,0)");
                    SQLString.AppendLine("declare @BookId_pago numeric(9,0)");
                    SQLString.AppendLine("declare @IdDocto numeric(9,0)");
                    SQLString.AppendLine("declare @BookId_docto numeric(9,0)");
                    SQLString.AppendLine("declare @IdImpuestoPago numeric(9,0)");
                    SQLString.AppendLine("declare @BookId_impuesto numeric(9,0)");
                    SQLString.AppendLine("declare @BookId_retencion numeric(9,0)");
                    SQLString.AppendLine("declare @IdRetencionPago numeric(9,0)");
                    SQLString.AppendLine("declare @BookId_traslado numeric(9,0)");
                    SQLString.AppendLine("declare @IdTrasladoPago numeric(9,0)");
                    //Borramos los datos previos
                    //Obtenemos los id de pagos relacionados con la entrada de la tabla comercial
                    SQLString.AppendLine("DECLARE #CURSOR_PAGOS CURSOR LOCAL FOR ");
                    // A cursor walks this master's existing payments so their children can be
                    // deleted before the parents. For each payment it removes the retention and
                    // transfer rows under each of its tax rows, then its related documents and tax
                    // rows.
                    SQLString.AppendLine(String.Format("select num_doc from {0} where OperacionIdSAT= @IdMaestra and num_doc > 0", PagosHeaderTableName));
                    SQLString.AppendLine("OPEN #CURSOR_PAGOS ");
                    SQLString.AppendLine("FETCH NEXT FROM #CURSOR_PAGOS INTO @IdPago");
                    // The loop body runs while @@FETCH_STATUS is 0, and the FETCH at the end of
                    // the body moves to the next payment.
                    SQLString.AppendLine("WHILE @@FETCH_STATUS = 0 BEGIN");
                    //Obtenemos los impuestos para pagos y su tabla de retenciones y traslados
                    SQLString.AppendLine("     DECLARE #CURSOR_IMPUESTOS CURSOR LOCAL FOR ");
                    SQLString.AppendLine(String.Format("select num_doc from {0} where OperacionIdSAT= @IdPago and num_doc > 0", ImpuestosPagosHeaderTableName));
                    SQLString.AppendLine("     OPEN #CURSOR_IMPUESTOS ");
                    SQLString.AppendLine("     FETCH NEXT FROM #CURSOR_IMPUESTOS INTO @IdImpuestoPago ");
                    SQLString.AppendLine("     WHILE @@FETCH_STATUS = 0 BEGIN  ");
                    // Retentions and transfers hang from the payment tax row (OperacionIdSAT =
                    // @IdImpuestoPago). They must go before the tax rows are deleted below, or the
                    // inner cursor could no longer reach them.
                    SQLString.AppendLine(String.Format("delete from {0} where OperacionIdSAT=@IdImpuestoPago", RetencionesPagosHeaderTableName));
                    SQLString.AppendLine(String.Format("delete from {0} where OperacionIdSAT=@IdImpuestoPago", TrasladosPagosHeaderTableName));
                    SQLString.AppendLine("         FETCH NEXT FROM #CURSOR_IMPUESTOS INTO @IdImpuestoPago ");
                    SQLString.AppendLine("     END");
                    SQLString.AppendLine("     CLOSE #CURSOR_IMPUESTOS ");
                    SQLString.AppendLine("     DEALLOCATE #CURSOR_IMPUESTOS ");
                    // Related documents and tax rows hang from the payment itself (OperacionIdSAT
                    // = @IdPago).
                    SQLString.AppendLine(String.Format("delete from {0} where OperacionIdSAT=@IdPago", DoctosPagosHeaderTableName));
                    SQLString.AppendLine(String.Format("delete from {0} where OperacionIdSAT=@IdPago", ImpuestosPagosHeaderTableName));
                    SQLString.AppendLine("     FETCH NEXT FROM #CURSOR_PAGOS INTO @IdPago");
                    SQLString.AppendLine("END");
                    SQLString.AppendLine("CLOSE #CURSOR_PAGOS ");
                    SQLString.AppendLine("DEALLOCATE #CURSOR_PAGOS ");
                    // Payment headers hang from the master and go last, after their whole tree is
                    // gone.
                    SQLString.AppendLine("DELETE FROM " + PagosHeaderTableName + " WHERE OperacionIdSAT=@IdMaestra");

                    // The tree is rebuilt from Pagos. Each insert reads a folio from its own
                    // dbconf_bloq block, writes it as NUM_DOC and increments that counter.
                    // Children store the parent's folio in OperacionIdSAT, so the statements must
                    // stay in parent-before-child order.
                    foreach (CLS_PagoSATInfo p in Pagos)
                    {
                        // @IdPago now holds the new payment's folio and keeps it while this
                        // payment's documents and taxes are appended. The next payment then
                        // replaces it.
                        SQLString.AppendLine(String.Format("select @BookId_pago = cve_bloq, @IdPago = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosPagoSAT"));
                        SQLString.AppendLine(String.Format("insert into {0}(CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", PagosHeaderTableName));
                        SQLString.Append(String.Format("{0},{1},{2},", CLS_PagosPagoSATFieldsNames.CadPagoSAT, CLS_PagosPagoSATFieldsNames.CertPagoSAT, CLS_PagosPagoSATFieldsNames.CtaBeneficiarioSAT));
                        SQLString.Append(String.Format("{0},{1},{2},", CLS_PagosPagoSATFieldsNames.CtaOrdenanteSAT, CLS_PagosPagoSATFieldsNames.FechaPagoSAT, CLS_PagosPagoSATFieldsNames.FormaDePagoPSAT));
                        SQLString.Append(String.Format("{0},{1},{2},", CLS_PagosPagoSATFieldsNames.MonedaPSAT, CLS_PagosPagoSATFieldsNames.MontoSAT, CLS_PagosPagoSATFieldsNames.NomBancoOrdExtSAT));
                        SQLString.Append(String.Format("{0},{1},{2},", CLS_PagosPagoSATFieldsNames.NumOperacionSAT, CLS_PagosPagoSATFieldsNames.OperacionIdSAT, CLS_PagosPagoSATFieldsNames.RFCSAT));
                        SQLString.Append(String.Format("{0},{1},{2},", CLS_PagosPagoSATFieldsNames.RfcEmisorCtaBenSAT, CLS_PagosPagoSATFieldsNames.RfcEmisorCtaOrdSAT, CLS_PagosPagoSATFieldsNames.SelloPagoSAT));
                        SQLString.Append(String.Format("{0},{1})", CLS_PagosPagoSATFieldsNames.TipoCadPagoSAT, CLS_PagosPagoSATFieldsNames.TipoCambioPSAT));
                        SQLString.AppendLine(String.Format("values(@BookId_pago,@IdPago,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));
                        SQLString.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(!String.IsNullOrEmpty(p.CadPago) ? p.CadPago : ""), Funciones.sqlEscape(!String.IsNullOrEmpty(p.CertPago) ? p.CertPago : ""), Funciones.sqlEscape(!String.IsNullOrEmpty(p.CtaBeneficiario) ? p.CtaBeneficiario : "")));
                        SQLString.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(!String.IsNullOrEmpty(p.CtaOrdenante) ? p.CtaOrdenante : ""), Funciones.sqlEscape(!String.IsNullOrEmpty(p.FechaPago) ? p.FechaPago : ""), Funciones.sqlEscape(!String.IsNullOrEmpty(p.FormaDePagoP) ? p.FormaDePagoP : "")));
                        // A missing Monto is stored as '0'. Every value in this insert is quoted,
                        // so numeric-looking fields are sent as text.
                        SQLString.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(!String.IsNullOrEmpty(p.MonedaP) ? p.MonedaP : ""), Funciones.sqlEscape(!String.IsNullOrEmpty(p.Monto) ? p.Monto : "0"), Funciones.sqlEscape(!String.IsNullOrEmpty(p.NomBancoOrdExt) ? p.NomBancoOrdExt : "")));
                        // The second placeholder receives the variable name @IdMaestra unquoted,
                        // so OperacionIdSAT gets the master folio.
                        SQLString.Append(String.Format("'{0}', {1} ,'{2}',", Funciones.sqlEscape(!String.IsNullOrEmpty(p.NumOperacion) ? p.NumOperacion : ""), "@IdMaestra", Funciones.sqlEscape(!String.IsNullOrEmpty(p.RFC) ? p.RFC : "")));
                        SQLString.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(!String.IsNullOrEmpty(p.RfcEmisorCtaBen) ? p.RfcEmisorCtaBen : ""), Funciones.sqlEscape(!String.IsNullOrEmpty(p.RfcEmisorCtaOrd) ? p.RfcEmisorCtaOrd : ""), Funciones.sqlEscape(!String.IsNullOrEmpty(p.SelloPago) ? p.SelloPago : "")));
                        // A missing TipoCambioP is stored as '1'.
                        SQLString.Append(String.Format("'{0}','{1}');", Funciones.sqlEscape(!String.IsNullOrEmpty(p.TipoCadPago) ? p.TipoCadPago : ""), Funciones.sqlEscape(!String.IsNullOrEmpty(p.TipoCambioP) ? p.TipoCambioP : "1")));
                        SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_pago");

                        // Related documents point at the current payment through @IdPago. Missing
                        // amounts default to '0' and a missing exchange rate to '1'.
                        foreach (CLS_DoctoRelacionadoSATInfo d in p.Documentos)
                        {
                            SQLString.AppendLine(String.Format("select @BookId_docto = cve_bloq, @IdDocto = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosDoctoRelacionadoSAT"));
                            SQLString.AppendLine(String.Format("insert into {0}(CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", DoctosPagosHeaderTableName));
                            SQLString.Append(String.Format("{0},{1},{2},", CLS_PagosDoctoRelacionadoSATFieldsNames.FolioSAT, CLS_PagosDoctoRelacionadoSATFieldsNames.IdDocumentoSAT, CLS_PagosDoctoRelacionadoSATFieldsNames.ImpPagadoSAT));
                            SQLString.Append(String.Format("{0},{1},{2},", CLS_PagosDoctoRelacionadoSATFieldsNames.ImpSaldoAntSAT, CLS_PagosDoctoRelacionadoSATFieldsNames.ImpSaldoInsolutoSAT, CLS_PagosDoctoRelacionadoSATFieldsNames.MetodoDePagoDRSAT));
                            SQLString.Append(String.Format("{0},{1},{2},", CLS_PagosDoctoRelacionadoSATFieldsNames.MonedaDRSAT, CLS_PagosDoctoRelacionadoSATFieldsNames.NumParcialidadSAT, CLS_PagosDoctoRelacionadoSATFieldsNames.OperacionIdSAT));
                            SQLString.Append(String.Format("{0},{1})", CLS_PagosDoctoRelacionadoSATFieldsNames.SerieSAT, CLS_PagosDoctoRelacionadoSATFieldsNames.TipoCambioDRSAT));
                            SQLString.AppendLine(String.Format("values(@BookId_docto, @IdDocto,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));
                            SQLString.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(!String.IsNullOrEmpty(d.Folio) ? d.Folio : ""), Funciones.sqlEscape(!String.IsNullOrEmpty(d.IdDocumento) ? d.IdDocumento : ""), Funciones.sqlEscape(!String.IsNullOrEmpty(d.ImpPagado) ? d.ImpPagado : "0")));
                            SQLString.Append(String.Format("'{0}','{1}','{2}',", Funciones.sqlEscape(!String.IsNullOrEmpty(d.ImpSaldoAnt) ? d.ImpSaldoAnt : "0"), Funciones.sqlEscape(!String.IsNullOrEmpty(d.ImpSaldoInsoluto) ? d.ImpSaldoInsoluto : "0"), Funciones.sqlEscape(!String.IsNullOrEmpty(d.MetodoDePagoDR) ? d.MetodoDePagoDR : "")));
                            SQLString.Append(String.Format("'{0}','{1}', {2} ,", Funciones.sqlEscape(!String.IsNullOrEmpty(d.MonedaDR) ? d.MonedaDR : ""), Funciones.sqlEscape(!String.IsNullOrEmpty(d.NumParcialidad) ? d.NumParcialidad : ""), "@IdPago"));
                            SQLString.Append(String.Format("'{0}','{1}');", Funciones.sqlEscape(!String.IsNullOrEmpty(d.Serie) ? d.Serie : ""), Funciones.sqlEscape(!String.IsNullOrEmpty(d.TipoCambioDR) ? d.TipoCambioDR : "1")));
                            SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_docto");
                        }

                        // Payment tax rows also point at @IdPago. @IdImpuestoPago then holds this
                        // tax row's folio for the retentions and transfers nested under it.
                        foreach (CLS_ImpuestosSATInfo i in p.Impuestos)
                        {
                            SQLString.AppendLine(String.Format("select @BookId_impuesto = cve_bloq, @IdImpuestoPago = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosImpuestosSAT"));
                            SQLString.AppendLine(String.Format("insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", ImpuestosPagosHeaderTableName));
                            SQLString.Append(String.Format("{0},{1},{2})", CLS_PagosImpuestosSATFieldsNames.OperacionIdSAT, CLS_PagosImpuestosSATFieldsNames.TotalImpuestosRetenidosSAT, CLS_PagosImpuestosSATFieldsNames.TotalImpuestosTrasladadosSAT));
                            SQLString.AppendLine(String.Format("values(@BookId_impuesto, @IdImpuestoPago,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));
                            // Missing totals for withheld or transferred taxes are stored as '0'.
                            SQLString.Append(String.Format("{0},'{1}','{2}');", "@IdPago", Funciones.sqlEscape(!String.IsNullOrEmpty(i.TotalImpuestosRetenidos) ? i.TotalImpuestosRetenidos : "0"), Funciones.sqlEscape(!String.IsNullOrEmpty(i.TotalImpuestosTrasladados) ? i.TotalImpuestosTrasladados : "0")));
                            SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_impuesto");

                            // Each retention links to the enclosing tax row through
                            // @IdImpuestoPago. A missing Importe becomes '0' and a missing
                            // Impuesto becomes ''.
                            foreach (CLS_RetencionSATInfo re in i.Retenciones)
                            {
                                SQLString.AppendLine(String.Format("select @BookId_retencion = cve_bloq, @IdRetencionPago = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosRetencionSAT"));
                                SQLString.AppendLine(String.Format("insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", RetencionesPagosHeaderTableName));
                                SQLString.Append(String.Format("{0},{1},{2})", CLS_PagosRetencionSATFieldsNames.OperacionIdSAT, CLS_PagosRetencionSATFieldsNames.ImporteSAT, CLS_PagosRetencionSATFieldsNames.ImpuestoSAT));
                                SQLString.AppendLine(String.Format("values(@BookId_retencion, @IdRetencionPago,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));
                                SQLString.Append(String.Format("{0},'{1}','{2}');", "@IdImpuestoPago", Funciones.sqlEscape(!String.IsNullOrEmpty(re.Importe) ? re.Importe : "0"), Funciones.sqlEscape(!String.IsNullOrEmpty(re.Impuesto) ? re.Impuesto : "")));
                                SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_retencion");
                            }

                            // Transfers also link through @IdImpuestoPago. A missing Importe,
                            // TasaOCuota or TipoFactor is written as '0'.
                            foreach (CLS_TrasladoSATInfo tr in i.Traslados)
                            {
                                SQLString.AppendLine(String.Format("select @BookId_traslado = cve_bloq, @IdTrasladoPago = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosTrasladoSAT"));
                                SQLString.AppendLine(String.Format("insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", TrasladosPagosHeaderTableName));
                                SQLString.Append(String.Format("{0},{1},{2},", CLS_PagosTrasladoSATFieldsNames.OperacionIdSAT, CLS_PagosTrasladoSATFieldsNames.ImporteSAT, CLS_PagosTrasladoSATFieldsNames.ImpuestoSAT));
                                SQLString.Append(String.Format("{0},{1})", CLS_PagosTrasladoSATFieldsNames.TasaOCuotaSAT, CLS_PagosTrasladoSATFieldsNames.TipoFactorSAT));
                                SQLString.AppendLine(String.Format("values(@BookId_traslado, @IdTrasladoPago,getdate(),'{0}',1,", GLOBAL.gUsuario.Iniciales));
                                SQLString.Append(String.Format(" {0} ,'{1}','{2}',", "@IdImpuestoPago", Funciones.sqlEscape(!String.IsNullOrEmpty(tr.Importe) ? tr.Importe : "0"), Funciones.sqlEscape(!String.IsNullOrEmpty(tr.Impuesto) ? tr.Impuesto : "")));
                                SQLString.Append(String.Format("'{0}','{1}');", Funciones.sqlEscape(!String.IsNullOrEmpty(tr.TasaOCuota) ? tr.TasaOCuota : "0"), Funciones.sqlEscape(!String.IsNullOrEmpty(tr.TipoFactor) ? tr.TipoFactor : "0")));
                                SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_traslado");
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the message is kept, prefixed so the caller can tell which section failed
                // while the script was being built.
                throw new Exception("Pago: " + ex.Message);
            }
            #endregion

            #region Nomina
            // Payroll SQL comes from BuildNomina11String and BuildNomina12String. It is appended
            // after the master, comprobante and payment statements, inside the same transaction.
            try
            {
                // This check is independent of the 1.2 check below, so the version strings alone
                // decide which builders run. One 1.1 entity produces one block of SQL.
                if (Nomina11 != null && Nomina11.Version == "1.1")
                {
                    String Nomina11String = BuildNomina11String(MaestraInfo, ComprobanteHeaderTableName, Nomina11, gReciboSATTablename, ComprobanteNomina);
                    SQLString.AppendLine(String.Format("{0}", Nomina11String));
                }
                // For 1.2, each entity in the list gets its own block, although only the first
                // entity's version is checked.
                if (Nomina12 != null && Nomina12.Count >= 1 && Nomina12[0].Version == "1.2")
                {
                    foreach (CFDLib.Entities.Complementos.Nomina12.NominaEntity i in Nomina12)
                    {
                        // ComprobanteNomina is shared and overwritten on each pass, so its totals
                        // match the current entity when that entity's SQL is built. For
                        // percepciones 1000, deducciones 150 and otros pagos 50: total = 1000 -
                        // 150 + 50 = 900 and subTotal = 1000 + 50 = 1050. ComprobanteNomina must
                        // be non-null when 1.2 payroll is given.
                        ComprobanteNomina.total = i.TotalPercepciones - i.TotalDeducciones + i.TotalOtrosPagos;
                        ComprobanteNomina.subTotal = i.TotalPercepciones + i.TotalOtrosPagos;
                        ImpuestosPagosString = BuildNomina12String(MaestraInfo, ComprobanteHeaderTableName, i, gReciboSATTablename, ComprobanteNomina);
                        SQLString.AppendLine(ImpuestosPagosString);
                    }


                }
            }
            catch (Exception ex)
            {
                // A build error in either payroll branch is rethrown with a "Nómina:" prefix
                // before any SQL runs.
                throw new Exception("Nómina:" + ex.Message);
            }
            #endregion
            #region ComercioExterior
            try
            {
                // The foreign trade complement is appended only for a non-empty list, and the
                // three htn arguments are passed to the builder unchanged.
                if (ComplementoComercioExteriorList!=null && ComplementoComercioExteriorList.Count>0)
                {
                    String ComercioExteriorString = BuildComplementoComercioExterior(ComplementoComercioExteriorList, htnComercioExt, htnComercioExtMercancia, htnMercanciaDescEspecificas);
                    SQLString.AppendLine(String.Format("{0}", ComercioExteriorString));
                }
            }
            catch (Exception ex)
            {

                // Same pattern as the other sections: a C# error while building is rethrown with a
                // prefix before any SQL runs.
                throw new Exception("Comercio Exterior:" + ex.Message);
            }
            #endregion
            
            // This is reached only if nothing failed. ERROR_MESSAGE() is NULL outside a CATCH
            // block, so ISNULL turns it into ''. A NULL @IdMaestra is reported as 0.
            SQLString.AppendLine("SELECT ISNULL(ERROR_MESSAGE(),'') AS ErrorMessage, ISNULL(@IdMaestra,0) AS IdMaestra");
            SQLString.AppendLine("commit tran");
            SQLString.AppendLine("end try");
            // On any runtime error, the CATCH returns the same two columns with the actual message
            // and then rolls back, so the C# side reads the same row shape in both cases.
            SQLString.AppendLine("begin catch");
            // @IdMaestra keeps whatever the script assigned before the failure, even though the
            // rollback undoes that row. A nonzero id together with a non-empty message does not
            // mean a record was saved.
            SQLString.AppendLine("SELECT ERROR_MESSAGE() AS ErrorMessage, ISNULL(@IdMaestra,0) AS IdMaestra");
            SQLString.AppendLine("rollback tran");
            SQLString.AppendLine("end catch ");
            #endregion
            // The whole script goes to the database in one call, using the ConnectionString from
            // the base class.
            DataTable data = DataAccess.SqlHelper.ExecuteDatatable(SQLString.ToString(), base.ConnectionString, 999);
            // Reads the first row of the returned table into the ref parameter, so the caller gets
            // the master folio from either the update path or the insert path.
            IdMaestra = Convert.ToInt32(data.Rows[0]["IdMaestra"].ToString());
            // The message column decides the outcome: it is empty on the commit path and holds SQL
            // Server's error text on the rollback path.
            return data.Rows[0]["ErrorMessage"].ToString();
        }
    }
}
