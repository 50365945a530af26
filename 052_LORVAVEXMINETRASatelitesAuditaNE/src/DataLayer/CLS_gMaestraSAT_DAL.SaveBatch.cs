/*
 * Saves one document, found by its uuid, together with all of its child rows as a single T-SQL
 * transaction that is built as text and then run in one call. Save2 first normalizes MaestraInfo:
 * null strings become empty, and the Nomina12/Nomina11 and Pagos data fold into the amount and
 * FechaPago values. It then appends statements in a fixed order to one StringBuilder. T-SQL
 * variables such as @IdMaestra, @IdComprobante, @cve_enc, @IdDetalle, @IdPago and @IdImpuestoPago
 * carry each parent's key into the inserts of its children. New NUM_DOC values come from the
 * FOL_ACT counter of a dbconf_bloq row, which is bumped after each allocating insert. Existing
 * gMaestraSat and header rows are updated in place, and child rows are deleted and rebuilt. The
 * batch returns one row holding the SQL error text (empty on success) and the master key.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.CLS_gMaestraDAL
    {
        /// <summary>Whether Save2 also saves the purchase-order addenda (set through the business class's SetIsMisatix).</summary>
        public bool IsMISATIX { get; set; }

        /// <summary>The physical header and detail tables of a book, on this data class's connection.</summary>
        public string GetHeaderTableName(string BookName)
        {
            // A new CLS_MAESTRA is built on every call with this object's ConnectionString, so the
            // lookup runs against the same database this class writes to and nothing is cached
            // between calls.
            return new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
        }

        /// <summary>
        /// Same delegation as GetHeaderTableName, but returning the detail table name for the given
        /// book.
        /// </summary>
        public string GetDetailTableName(string BookName)
        {
            return new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString }.GetDetailTableName(BookName);
        }

        /// <summary>
        /// Saves the document with a single SQL round trip and returns the SQL error message, which
        /// is an empty string on success; IdMaestra receives the gMaestraSat NUM_DOC. Every
        /// table-name argument is pasted verbatim into the SQL as an identifier, so each one must
        /// be the physical table name. MaestraInfo.uuid must be non-null, because it is read
        /// through Length and Replace without a check. ImpuestosTrasladados and ImpuestosRetenidos
        /// must be non-null, because foreach over a null list throws before any SQL runs.
        /// </summary>
        public string Save2(LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo MaestraInfo, LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo ComprobanteInfo, System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados, System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos, string ImpuestosTrasladadosTableName, string ImpuestosRetenidosTableName, string ComprobanteHeaderTableName, string ComprobanteDetailTableName, string ImpuestosProductoTableName, string PagosHeaderTableName, string DoctosPagosHeaderTableName, string ImpuestosPagosHeaderTableName, string RetencionesPagosHeaderTableName, string TrasladosPagosHeaderTableName, ref int IdMaestra, System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATInfo> Pagos = null, System.Collections.Generic.List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> Nomina12 = null, string gReciboSATTablename = "", LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante ComprobanteNomina = null, CFDLib.Entities.NominaEntity Nomina11 = null, System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior.CLS_ComercioExteriorSATInfo> ComplementoComercioExteriorList = null, string htnComercioExt = "", string htnComercioExtMercancia = "", string htnMercanciaDescEspecificas = "", LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_AddendaNumOrden_Info AddendanumOrden = null, string TablaNameAddendanumOrden = "", LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ValesDeDespensa_Info ValesDeDespensa = null, string htnValesDeDespensa = "", string dtnValesDeDespensa = "", LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_EstadoDeCuentaCombustibleInfo EstadoDeCuentaCombustible = null, string htnEstadoDeCuentaCombustible = "")
        {
            // Everything below only appends text to this builder; nothing reaches the database
            // until ExecuteDatatable at the end. For that reason the C# try/catch blocks in this
            // method can only catch failures that happen while the text is being built, never SQL
            // errors.
            System.Text.StringBuilder SQLString = new System.Text.StringBuilder();
            string nominaString = string.Empty;
            // Null strings are turned into "" here so that the later escaping, concatenation and
            // Replace calls never see null. AcuseCancelado uses IsNullOrEmpty instead, which has
            // the same effect.
            MaestraInfo.RazonSocialEmisor = MaestraInfo.RazonSocialEmisor != null ? MaestraInfo.RazonSocialEmisor : "";
            MaestraInfo.RazonSocialReceptor = MaestraInfo.RazonSocialReceptor != null ? MaestraInfo.RazonSocialReceptor : "";
            MaestraInfo.Serie = MaestraInfo.Serie != null ? MaestraInfo.Serie : "";
            MaestraInfo.Folio = MaestraInfo.Folio != null ? MaestraInfo.Folio : "";
            MaestraInfo.Informacion = MaestraInfo.Informacion != null ? MaestraInfo.Informacion : "";
            MaestraInfo.AcuseCancelado = !string.IsNullOrEmpty(MaestraInfo.AcuseCancelado) ? MaestraInfo.AcuseCancelado : "";
            MaestraInfo.ClaveNomina = MaestraInfo.ClaveNomina != null ? MaestraInfo.ClaveNomina : "";
            MaestraInfo.TipoNomina = MaestraInfo.TipoNomina != null ? MaestraInfo.TipoNomina : "";
            MaestraInfo.PeriodicidadPago = MaestraInfo.PeriodicidadPago != null ? MaestraInfo.PeriodicidadPago : "";
            // A value of zero in these four amounts means "no payroll override": the SQL below
            // then falls back to MaestraInfo.Subtotal, Total and Descuento.
            double _montoDescuento = 0;
            double _montoSubtotal = 0;
            double _montoOtrosPagos = 0;
            double _montoTotalOtrosPagos = 0;
            // Runs for the first Nomina12 entry whatever its Version. With TotalPercepciones
            // 10000, TotalOtrosPagos 500 and TotalDeducciones 1500, _montoSubtotal becomes 9000
            // and _montoTotalOtrosPagos becomes 10500. These go to the Total and Subtotal columns
            // respectively, and _montoDescuento (1500) goes to Descuento.
            if (Nomina12 != null && Nomina12.Count >= 1)
            {
                _montoDescuento = System.Convert.ToDouble(Nomina12[0].TotalDeducciones);
                var _montoPercepciones = System.Convert.ToDouble(Nomina12[0].TotalPercepciones);
                _montoOtrosPagos = System.Convert.ToDouble(Nomina12[0].TotalOtrosPagos);
                _montoSubtotal = _montoPercepciones + _montoOtrosPagos - _montoDescuento;
                _montoTotalOtrosPagos = _montoPercepciones + _montoOtrosPagos;
            }
            // The header payroll fields are copied only for a version "1.2" entry; the Nomina11
            // branch is tried only when this branch is not taken. Both branches read
            // ComprobanteInfo.Detalle[0], so Detalle must hold at least one line or an exception
            // escapes outside any of the section catches below.
            if (Nomina12 != null && Nomina12.Count >= 1 && Nomina12[0].Version == "1.2")
            {
                MaestraInfo.FechaPago = Nomina12[0].FechaPago;
                MaestraInfo.PeriodicidadPago = Nomina12[0].Receptor.PeriodicidadPago;
                MaestraInfo.TipoNomina = ComprobanteInfo.Detalle[0].Descripcion;
                // ClaveNomina joins, with no separators: RFCReceptor, the employee number, the
                // start and end pay dates as yyyyMMdd, the uuid with its hyphens removed, and
                // TipoNomina with its spaces removed.
                MaestraInfo.ClaveNomina = string.Format("{0}{1}{2}{3}{4}{5}", MaestraInfo.RFCReceptor, Nomina12[0].Receptor.NumEmpleado,
                                                        Nomina12[0].FechaInicialPago.ToString("yyyyMMdd"),
                                                        Nomina12[0].FechaFinalPago.ToString("yyyyMMdd"),
                                                        MaestraInfo.uuid.Replace("-", ""), MaestraInfo.TipoNomina.Replace(" ", ""));
            }
            else if (Nomina11 != null && Nomina11.Version == "1.1")
            {
                MaestraInfo.FechaPago = Nomina11.FechaPago;
                MaestraInfo.PeriodicidadPago = Nomina11.PeriodicidadPago;
                MaestraInfo.TipoNomina = ComprobanteInfo.Detalle[0].Descripcion;
                MaestraInfo.ClaveNomina = string.Format("{0}{1}{2}{3}{4}{5}", MaestraInfo.RFCReceptor, Nomina11.NumEmpleado,
                                                        Nomina11.FechaInicialPago.ToString("yyyyMMdd"),
                                                        Nomina11.FechaFinalPago.ToString("yyyyMMdd"),
                                                        MaestraInfo.uuid.Replace("-", ""), MaestraInfo.TipoNomina.Replace(" ", ""));
            }
            // Pagos is checked after the payroll branches, so a payment's FechaPago replaces any
            // payroll FechaPago. Convert.ToDateTime throws on a string it cannot parse, and an
            // empty Monto is stored as 0.
            if (Pagos != null && Pagos.Count > 0)
            {
                MaestraInfo.FechaPago = System.Convert.ToDateTime(Pagos[0].FechaPago);
                MaestraInfo.MontoPago = !string.IsNullOrEmpty(Pagos[0].Monto) ? System.Convert.ToDecimal(Pagos[0].Monto) : 0;
            }
            // The "H" hour pattern writes hours without padding, so 9:05 comes out as "9:05:00".
            string FechaPagoFormat = MaestraInfo.FechaPago.ToString("yyyy-MM-dd H:mm:ss");
            // A FechaPago whose Year is 1 is the default DateTime (no date was ever set), so it is
            // written as SQL NULL. Any other date is written as a quoted literal, which is why the
            // SQL below uses FechaPagoFormat without adding quotes around it.
            FechaPagoFormat = MaestraInfo.FechaPago.Year == 1 ? "NULL" : string.Format("'{0}'", FechaPagoFormat);
            // o is used only for its member names, which are spliced in as column names (through
            // property values or nameof).
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gMaestraSATFieldNames o = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gMaestraSATFieldNames();
            // The variables are declared once at the top of the batch, so every later statement
            // can use them, including the SQL fragments returned by the Build* helpers.
            SQLString.AppendLine("declare @BookId_gRecibo numeric(9,0)");
            SQLString.AppendLine("declare @IdgRecibo numeric(9,0)");
            SQLString.AppendLine("declare @IdMaestra numeric(9,0); declare @Id numeric(9,0); declare @BookId numeric(9,0); declare @IdComprobante numeric(9,0); declare @cve_enc numeric(9,0); declare @IdDetalle numeric(9,0); declare @IdImpuestoDetalle numeric(9,0); ");
            // The transaction and the TRY block are closed at the end of the batch, where success
            // commits and any SQL error rolls back every insert, update and delete in it.
            SQLString.AppendLine("begin tran");
            SQLString.AppendLine("begin try");
            // If no gMaestraSat row has this uuid with a positive num_doc, @IdMaestra stays NULL.
            // "NULL > 0" is not true in T-SQL, so the INSERT branch below is taken.
            SQLString.AppendLine(string.Format("select @IdMaestra = isnull(num_doc, 0) from gmaestraSAT where uuidSAT = '{0}' and num_doc > 0", EscapeSqlLiteral(MaestraInfo.uuid)));
            SQLString.AppendLine("if (@IdMaestra > 0)");
            SQLString.AppendLine("begin");
            // Updating an existing master row keeps its num_doc; @IdMaestra already holds that key
            // for all the child rows.
            SQLString.AppendLine(" UPDATE gMaestraSat SET ");
            SQLString.Append(o.FechaTimbrado + " = '" + MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss") + "',");
            SQLString.Append(o.Folio + " = '" + EscapeSqlLiteral(MaestraInfo.Folio) + "',");
            SQLString.Append(o.Origen + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.Origen) + "',");
            SQLString.Append(o.IdPDF + " = " + MaestraInfo.IdPDF.ToString() + ",");
            SQLString.Append(o.RazonSocialEmisor + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor) + "',");
            SQLString.Append(o.RazonSocialReceptor + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor) + "',");
            SQLString.Append(o.RFCEmisor + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.RFCEmisor) + "',");
            SQLString.Append(o.RFCReceptor + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.RFCReceptor) + "',");
            SQLString.Append(o.Serie + " = '" + EscapeSqlLiteral(MaestraInfo.Serie) + "',");
            // The zero-means-fallback rule applies here: with the 10500/9000/1500 payroll example,
            // Subtotal becomes 10500, Total 9000 and Descuento 1500; without payroll the
            // MaestraInfo amounts are written.
            SQLString.Append(o.Subtotal + " = " + (_montoTotalOtrosPagos != 0 ? _montoTotalOtrosPagos : MaestraInfo.Subtotal).ToString() + ",");
            SQLString.Append(o.Total + " = " + (_montoSubtotal != 0 ? _montoSubtotal : MaestraInfo.Total).ToString() + ",");
            SQLString.Append(o.TipoComprobante + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.TipoComprobante) + "',");
            SQLString.Append(o.AgrupacionId + " = " + MaestraInfo.AgrupacionId.ToString() + ",");
            SQLString.Append(o.Año + " = " + MaestraInfo.Año.ToString() + ",");
            SQLString.Append(o.Mes + " = '" + EscapeSqlLiteral(MaestraInfo.Mes) + "',");
            // Booleans are written as the bit literals 1 and 0.
            SQLString.Append(string.Format("{0} = {1},", o.Cancelado, MaestraInfo.Cancelado ? "1" : "0"));
            SQLString.Append(o.Moneda + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.Moneda) + "',");
            SQLString.Append(o.TipoDeCambio + " = " + MaestraInfo.TipoDeCambio.ToString() + ",");
            SQLString.Append(o.Informacion + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.Informacion) + "',");
            SQLString.Append(string.Format("{0} = {1},", o.IsValid, MaestraInfo.IsValid ? "1" : "0"));
            SQLString.Append(o.ClaveNomina + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(System.Convert.ToString(MaestraInfo.ClaveNomina)) + "',");
            SQLString.Append(o.TipoNomina + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(System.Convert.ToString(MaestraInfo.TipoNomina)) + "',");
            SQLString.Append(o.PeriodicidadPago + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(System.Convert.ToString(MaestraInfo.PeriodicidadPago)) + "',");
            SQLString.Append(o.FechaPago + " = " + FechaPagoFormat + ",");
            SQLString.Append(o.FechaFacturacion + " = '" + MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss") + "',");
            SQLString.Append(string.Format("{0} = {1},", o.CanceladoContabilizado, MaestraInfo.CanceladoContabilizado ? "1" : "0"));
            SQLString.Append(o.AcuseCancelado + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.AcuseCancelado) + "',");
            SQLString.Append(o.Iva + " = " + MaestraInfo.Iva.ToString() + ",");
            SQLString.Append(o.uuid + " = '" + EscapeSqlLiteral(MaestraInfo.uuid) + "',");
            SQLString.Append(o.Descuento + " = " + (_montoDescuento != 0 ? _montoDescuento : MaestraInfo.Descuento).ToString() + ",");
            SQLString.Append(o.ISHPorcentaje + " = " + MaestraInfo.ISHPorcentaje.ToString() + ",");
            SQLString.Append(o.ISHImporte + " = " + MaestraInfo.ISHImporte.ToString() + ",");
            SQLString.Append(o.VersionCFDI + " = '" + EscapeSqlLiteral(MaestraInfo.VersionCFDI) + "',");
            SQLString.Append(o.FormaDePago + " = '" + EscapeSqlLiteral(MaestraInfo.FormaDePago) + "',");
            SQLString.Append(o.MetodoDePago + " = '" + EscapeSqlLiteral(MaestraInfo.MetodoDePago) + "',");
            SQLString.Append(o.MontoPago + " = " + MaestraInfo.MontoPago.ToString() + ",");
            SQLString.Append(o.LugarExpedicion + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.LugarExpedicion) + "',");
            // The XML column is written only when the uuid is exactly 36 characters long. The
            // INSERT branch applies the same test both to its column list and to its value list,
            // which keeps the two lists aligned.
            if (MaestraInfo.uuid.Length == 36)
            { SQLString.Append(o.XML + " = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.XML) + "',"); }

            // This is the final SET item and carries no trailing comma. It stamps the local time
            // and the initials of the current global user.
            SQLString.Append("FHA_CAMBIO='" + System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "', ULTIMOUSR='" + LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales + "'");
            // The row is matched by uuid, the same value that was used to find @IdMaestra.
            SQLString.AppendLine("WHERE " + o.uuid + "='" + EscapeSqlLiteral(MaestraInfo.uuid) + "'");
            SQLString.AppendLine("end");
            SQLString.AppendLine("else");
            SQLString.AppendLine("begin");
            // The UPDLOCK/HOLDLOCK hints keep this book's dbconf_bloq row locked until the
            // transaction ends. A concurrent save therefore waits here instead of reading the same
            // FOL_ACT. The current FOL_ACT becomes the new row's NUM_DOC.
            SQLString.AppendLine(string.Format("select @BookId = cve_bloq, @IdMaestra = FOL_ACT from dbconf_bloq with (updlock, holdlock) where des_bloq = '{0}' and estatus = 'A'", BookName));
            // The column list (down to NUM_DOC) and the VALUES list below are positional. Any
            // column added or moved in one list must be changed at the same place in the other.
            SQLString.AppendLine("INSERT INTO gMaestraSat ( ");
            SQLString.Append(o.FechaTimbrado + "," + o.Folio + "," + o.Origen + "," + o.IdPDF + "," + o.RazonSocialEmisor + ",");
            SQLString.Append(o.RazonSocialReceptor + "," + o.RFCEmisor + "," + o.RFCReceptor + "," + o.Serie + "," + o.Subtotal + ",");
            SQLString.Append(o.Total + "," + o.uuid + ",");
            if (MaestraInfo.uuid.Length == 36)
            { SQLString.Append(o.XML + ","); }
            SQLString.Append(o.TipoComprobante + "," + o.AgrupacionId + ",");
            SQLString.Append(o.Año + "," + o.Mes + "," + o.Cancelado + "," + o.Moneda + "," + o.TipoDeCambio + ",");
            SQLString.Append(o.Informacion + "," + o.IsValid + "," + o.ClaveNomina + "," + o.TipoNomina + "," + o.PeriodicidadPago + ",");


            SQLString.Append(o.FechaPago + "," + o.FechaFacturacion + "," + o.CanceladoContabilizado + "," + o.AcuseCancelado + "," + o.Descuento + "," + o.ISHPorcentaje + "," + o.ISHImporte + "," + o.Iva + "," + o.VersionCFDI + "," + o.FormaDePago + "," + o.MetodoDePago + "," + o.MontoPago + "," + o.LugarExpedicion + ",");


            // New master rows get NUMDOCPADRE and BLQPADRE set to 0, CVE_BLOQ set to the book key,
            // and NUM_DOC set to the folio just read.
            SQLString.Append("CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,NUM_DOC");
            SQLString.AppendLine(")VALUES(");
            SQLString.Append("'" + MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss") + "','" + EscapeSqlLiteral(MaestraInfo.Folio) + "','" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.Origen) + "'," + MaestraInfo.IdPDF.ToString() + ",'" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor) + "',");
            SQLString.Append("'" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor) + "','" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.RFCEmisor) + "','" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.RFCReceptor) + "','" + EscapeSqlLiteral(MaestraInfo.Serie) + "'," + (_montoTotalOtrosPagos != 0 ? _montoTotalOtrosPagos : MaestraInfo.Subtotal).ToString() + ",");
            SQLString.Append((_montoSubtotal != 0 ? _montoSubtotal : MaestraInfo.Total).ToString() + ",'" + EscapeSqlLiteral(MaestraInfo.uuid) + "','");
            if (MaestraInfo.uuid.Length == 36)
            { SQLString.Append(LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.XML) + "','"); }
            SQLString.Append(LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.TipoComprobante) + "'," + MaestraInfo.AgrupacionId.ToString() + ",");
            SQLString.Append(MaestraInfo.Año.ToString() + ",'" + EscapeSqlLiteral(MaestraInfo.Mes) + "'," + (MaestraInfo.Cancelado ? "1" : "0") + ",'" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.Moneda) + "'," + MaestraInfo.TipoDeCambio.ToString() + ",");
            SQLString.Append("'" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.Informacion) + "'," + (MaestraInfo.IsValid ? "1" : "0") + ",'" + LORVAVEX.EVRERA.Funciones.sqlEscape(System.Convert.ToString(MaestraInfo.ClaveNomina)) + "','" + LORVAVEX.EVRERA.Funciones.sqlEscape(System.Convert.ToString(MaestraInfo.TipoNomina)) + "','" + LORVAVEX.EVRERA.Funciones.sqlEscape(System.Convert.ToString(MaestraInfo.PeriodicidadPago)) + "',");
            SQLString.Append(FechaPagoFormat + ",'" + MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss") + "'," + (MaestraInfo.CanceladoContabilizado ? "1" : "0") + ",'" + LORVAVEX.EVRERA.Funciones.sqlEscape(MaestraInfo.AcuseCancelado) + "'," + (_montoDescuento != 0 ? _montoDescuento : MaestraInfo.Descuento).ToString() + "," + MaestraInfo.ISHPorcentaje.ToString() + "," + MaestraInfo.ISHImporte.ToString() + "," + MaestraInfo.Iva.ToString() + ",'" + EscapeSqlLiteral(MaestraInfo.VersionCFDI) + "','" + EscapeSqlLiteral(MaestraInfo.FormaDePago) + "','" + EscapeSqlLiteral(MaestraInfo.MetodoDePago) + "'," + MaestraInfo.MontoPago.ToString() + ",'" + EscapeSqlLiteral(MaestraInfo.LugarExpedicion) + "',");
            SQLString.Append("@BookId,'" + System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "','" + LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales + "',0,0,@IdMaestra");
            SQLString.AppendLine(")");
            // The counter is advanced only after the insert. If FOL_ACT was 120, this row gets
            // NUM_DOC 120 and the next save gets 121.
            SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
            SQLString.AppendLine("end");
            // Looks up the voucher header by the master uuid. When it is found, this sets
            // @IdComprobante, @cve_enc and @BookId together; when it is not, they stay NULL and
            // the INSERT branch runs.
            SQLString.AppendLine(string.Format("select @IdComprobante = num_doc, @cve_enc = cve_enc, @BookId = cve_bloq from {0} where uuidSAT = '{1}' and num_doc > 0", ComprobanteHeaderTableName, EscapeSqlLiteral(MaestraInfo.uuid)));
            SQLString.AppendLine("if (@IdComprobante > 0)");
            SQLString.AppendLine("begin");
            // The existing header is rewritten in full from ComprobanteInfo. The timbrado date
            // uses the MM/dd/yyyy HH:mm:ss pattern here, unlike the gMaestraSat columns.
            SQLString.AppendLine(string.Format("update {0} set fha_cambio = getdate(), ultimousr = '{1}',", ComprobanteHeaderTableName, LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.CantidadConLetraSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.CondicionesDePagoSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.DescuentoSAT), ComprobanteInfo.Descuento));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.EmisorCalleSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorCalle)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.EmisorCodigoPostalSAT), EscapeSqlLiteral(ComprobanteInfo.EmisorCodigoPostal)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.EmisorColoniaSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorColonia)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.EmisorEstadoSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorEstado)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.EmisorMunicipioSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.EmisorNoExteriorSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.EmisorPaisSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorPais)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.EmisorRazonSocialSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.EmisorRFCSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorRFC)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.FechaTimbradoSAT), ComprobanteInfo.FechaTimbrado.ToString("MM/dd/yyyy HH:mm:ss")));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.FolioSAT), EscapeSqlLiteral(ComprobanteInfo.Folio)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.FormaDePagoSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.FormaDePago)));
            // This links the header to the master row through @IdMaestra, which holds either the
            // key found for an existing document or the folio just allocated.
            SQLString.Append(string.Format("{0} = @IdMaestra, ", nameof(o.IdgMaestraSAT)));
            SQLString.Append(string.Format("{0} = {1}, ", nameof(o.IvaSAT), ComprobanteInfo.Iva));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.SATNoCertificadoSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.ReceptorCalleSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.ReceptorCodigoPostalSAT), EscapeSqlLiteral(ComprobanteInfo.ReceptorCodigoPostal)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.ReceptorColoniaSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.ReceptorEstadoSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.ReceptorMunicipioSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.ReceptorNoExteriorSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.ReceptorPaisSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorPais)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.ReceptorRazonSocialSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.ReceptorRFCSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.SelloCFDSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.SelloCFD)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.SATSelloSAT), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.SelloSAT)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.SerieSAT), EscapeSqlLiteral(ComprobanteInfo.Serie)));
            // The same payroll override is used as for gMaestraSat, so the master and header
            // amounts agree.
            SQLString.Append(string.Format("{0} = {1}, ", nameof(o.SubtotalSAT), (_montoTotalOtrosPagos != 0 ? _montoTotalOtrosPagos : MaestraInfo.Subtotal)));
            SQLString.Append(string.Format("{0} = {1}, ", nameof(o.TotalSAT), (_montoSubtotal != 0 ? _montoSubtotal : MaestraInfo.Total)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.ConfirmacionSAT), EscapeSqlLiteral(ComprobanteInfo.Confirmacion)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.TipoRelacionSAT), EscapeSqlLiteral(ComprobanteInfo.CfdiRelacionadoTipoRelacion)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.CfdiRelacionadoUUIDSAT), EscapeSqlLiteral(ComprobanteInfo.CfdiRelacionadoUUID)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.ReceptorResidenciafiscalSAT), EscapeSqlLiteral(ComprobanteInfo.ReceptorResidenciafiscal)));
            SQLString.Append(string.Format("{0} = '{1}', ", nameof(o.ReceptorNumRegIdTribSAT), EscapeSqlLiteral(ComprobanteInfo.ReceptorNumregidtrib)));
            SQLString.Append(string.Format("{0} = '{1}' ", nameof(o.ReceptorUsoCFDISAT), EscapeSqlLiteral(ComprobanteInfo.ReceptorUsoCFDI)));
            // The update is keyed on the header's Num_Doc found above, not on the uuid.
            SQLString.AppendLine(string.Format("where {0} = @IdComprobante; ", "Num_Doc"));
            SQLString.AppendLine("end");
            SQLString.AppendLine("else");
            SQLString.AppendLine("begin");
            // A new header takes its NUM_DOC from the FOL_ACT of the gComprobanteSATENC book.
            SQLString.AppendLine(string.Format("select @BookId = cve_bloq, @IdComprobante = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "gComprobanteSATENC"));
            // As with gMaestraSat, the column list and the values list are positional and must be
            // kept in step.
            SQLString.AppendLine(string.Format("insert into {0} (CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", ComprobanteHeaderTableName));
            SQLString.Append(string.Format("{0},{1},{2},", nameof(o.CantidadConLetraSAT), nameof(o.CondicionesDePagoSAT), nameof(o.DescuentoSAT)));
            SQLString.Append(string.Format("{0},{1},{2},", nameof(o.EmisorCalleSAT), nameof(o.EmisorCodigoPostalSAT), nameof(o.EmisorColoniaSAT)));
            SQLString.Append(string.Format("{0},{1},{2},", nameof(o.EmisorEstadoSAT), nameof(o.EmisorMunicipioSAT), nameof(o.EmisorNoExteriorSAT)));
            SQLString.Append(string.Format("{0},{1},{2},", nameof(o.EmisorPaisSAT), nameof(o.EmisorRazonSocialSAT), nameof(o.EmisorRFCSAT)));
            SQLString.Append(string.Format("{0},{1},{2},", nameof(o.FechaTimbradoSAT), nameof(o.FolioSAT), nameof(o.FormaDePagoSAT)));
            SQLString.Append(string.Format("{0},{1},{2},", nameof(o.IdgMaestraSAT), nameof(o.IvaSAT), nameof(o.SATNoCertificadoSAT)));
            SQLString.Append(string.Format("{0},{1},{2},", nameof(o.ReceptorCalleSAT), nameof(o.ReceptorCodigoPostalSAT), nameof(o.ReceptorColoniaSAT)));
            SQLString.Append(string.Format("{0},{1},{2},", nameof(o.ReceptorEstadoSAT), nameof(o.ReceptorMunicipioSAT), nameof(o.ReceptorNoExteriorSAT)));
            SQLString.Append(string.Format("{0},{1},{2},", nameof(o.ReceptorPaisSAT), nameof(o.ReceptorRazonSocialSAT), nameof(o.ReceptorRFCSAT)));
            SQLString.Append(string.Format("{0},{1},{2},", "SelloCFDSAT", "SATSelloSAT", "SerieSAT"));
            SQLString.Append(string.Format("{0},{1},{2},", "SubtotalSAT", "TotalSAT", "UUIDSAT"));
            SQLString.Append(string.Format("{0},{1},{2},", "ConfirmacionSAT", "TipoRelacionSAT", "CfdiRelacionadoUUIDSAT"));
            SQLString.Append(string.Format("{0},{1},{2})", "ReceptorResidenciafiscalSAT", "ReceptorNumRegIdTribSAT", "ReceptorUsoCFDISAT"));
            SQLString.AppendLine(string.Format("values(@BookId,@IdComprobante,getdate(),'{0}',1,", LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales));
            SQLString.Append(string.Format("'{0}','{1}',{2},", LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago), ComprobanteInfo.Descuento));
            SQLString.Append(string.Format("'{0}','{1}','{2}',", LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorCalle), EscapeSqlLiteral(ComprobanteInfo.EmisorCodigoPostal), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorColonia)));
            SQLString.Append(string.Format("'{0}','{1}','{2}',", LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorEstado), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior)));
            SQLString.Append(string.Format("'{0}','{1}','{2}',", LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorPais), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.EmisorRFC)));
            SQLString.Append(string.Format("'{0}','{1}','{2}',", ComprobanteInfo.FechaTimbrado.ToString("MM/dd/yyyy HH:mm:ss"), EscapeSqlLiteral(ComprobanteInfo.Folio), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.FormaDePago)));
            SQLString.Append(string.Format("@IdMaestra,{0},'{1}',", ComprobanteInfo.Iva, LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT)));
            SQLString.Append(string.Format("'{0}','{1}','{2}',", LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle), EscapeSqlLiteral(ComprobanteInfo.ReceptorCodigoPostal), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia)));
            SQLString.Append(string.Format("'{0}','{1}','{2}',", LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior)));
            SQLString.Append(string.Format("'{0}','{1}','{2}',", LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorPais), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC)));
            SQLString.Append(string.Format("'{0}','{1}','{2}',", LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.SelloCFD), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.SelloSAT), EscapeSqlLiteral(ComprobanteInfo.Serie)));
            // UUIDSAT is written from ComprobanteInfo.UUID, while the lookup above matches on
            // MaestraInfo.uuid. Both must carry the same value, or a later save will not find this
            // header and will insert another one.
            SQLString.Append(string.Format("{0},{1},'{2}',", (_montoTotalOtrosPagos != 0 ? _montoTotalOtrosPagos : MaestraInfo.Subtotal), (_montoSubtotal != 0 ? _montoSubtotal : MaestraInfo.Total), EscapeSqlLiteral(ComprobanteInfo.UUID)));
            SQLString.Append(string.Format("'{0}','{1}','{2}',", LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.Confirmacion), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID)));
            SQLString.Append(string.Format("'{0}','{1}','{2}');", LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorNumregidtrib), LORVAVEX.EVRERA.Funciones.sqlEscape(ComprobanteInfo.ReceptorUsoCFDI)));
            // The identity of the header row just inserted becomes @cve_enc, which every detail
            // row stores as CVE_ENC.
            SQLString.AppendLine("select @cve_enc = scope_identity();");
            // Advances the gComprobanteSATENC counter for the next new header.
            SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
            SQLString.AppendLine("end");
            // Product taxes are removed before the detail lines because they are found through the
            // detail table's IDDET; the reverse order would leave them unreachable. With both
            // deletes, each save replaces the lines instead of adding to them.
            SQLString.AppendLine(string.Format("DELETE FROM {0} WHERE {1} IN (SELECT IDDET FROM {2} WHERE {3} = @IdComprobante)", ImpuestosProductoTableName, nameof(o.IdDetalle), ComprobanteDetailTableName, "Num_Doc"));
            SQLString.AppendLine(string.Format("delete {0} where {1} = @IdComprobante", ComprobanteDetailTableName, "Num_Doc"));
            System.Data.DataTable dataTable;
            // With no Detalle lines, the header keeps no lines, because the old ones were deleted
            // above.
            if (ComprobanteInfo.Detalle != null && ComprobanteInfo.Detalle.Count > 0)
            {
                foreach (LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo item in ComprobanteInfo.Detalle)
                {
                    // @BookId is re-read for every line because the product-tax inserts below
                    // overwrite it with the Aud_ImpuestoProducto book key.
                    SQLString.AppendLine(string.Format("select @BookId = cve_bloq from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "gComprobanteSATENC"));
                    // Detail rows take no folio. NUM_DOC is the header's @IdComprobante, and
                    // CVE_ENC is the header's identity.
                    SQLString.AppendLine(string.Format("insert into {0}(CVE_BLOQ,CVE_ENC,NUM_DOC,FHA_ALTA,USUARIO,CONT_DET,", ComprobanteDetailTableName));
                    SQLString.Append(string.Format("{0},{1},", nameof(o.Cantidad), nameof(o.Descripcion)));
                    SQLString.Append(string.Format("{0},{1},{2},", nameof(o.Importe), "noIdentificacion", "unidad"));
                    SQLString.Append(string.Format("{0},", "valorUnitario"));
                    SQLString.Append(string.Format("{0},{1},{2},", "ClaveProducto", nameof(o.ClaveProdServ), nameof(o.ClaveUnidad)));
                    SQLString.Append(string.Format("{0},{1},{2},", nameof(o.DescuentoConcepto), "TrasladoBase", "TrasladoImpuesto"));
                    SQLString.Append(string.Format("{0},{1},{2},", "TrasladoTipoFactor", "TrasladoTasaoCuota", "TrasladoImporte"));
                    SQLString.Append(string.Format("{0},{1},", "IvaTraslado", "IEPSTraslado"));
                    SQLString.Append(string.Format("{0},{1},{2},", "RetencionBase", "RetencionImpuesto", "RetencionTipoFactor"));
                    SQLString.Append(string.Format("{0},{1})", "RetencionTasaoCuota", "RetencionImporte"));
                    SQLString.AppendLine(string.Format("values(@BookId,@cve_enc,@IdComprobante,getdate(),'{0}',1,", LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales));
                    SQLString.Append(string.Format("{0},'{1}',", item.Cantidad, LORVAVEX.EVRERA.Funciones.sqlEscape(item.Descripcion)));
                    // An empty NoIdentificacion is stored as the text "Sin clasificar".
                    SQLString.Append(string.Format("{0},'{1}','{2}',", item.Importe, !string.IsNullOrEmpty(item.NoIdentificacion) ? LORVAVEX.EVRERA.Funciones.sqlEscape(item.NoIdentificacion) : "Sin clasificar", EscapeSqlLiteral(item.Unidad)));
                    SQLString.Append(string.Format("{0},", item.valorUnitario));
                    SQLString.Append(string.Format("'{0}','{1}','{2}',", EscapeSqlLiteral(item.Clave), EscapeSqlLiteral(item.ClaveProdServ), EscapeSqlLiteral(item.ClaveUnidad)));
                    SQLString.Append(string.Format("{0},{1},'{2}',", item.DescuentoC, item.Tras_Base, EscapeSqlLiteral(item.Tras_Impuesto)));
                    SQLString.Append(string.Format("'{0}',{1},{2},", EscapeSqlLiteral(item.Tras_TipoFactor), item.Tras_TasaoCuota, item.Tras_Importe));
                    SQLString.Append(string.Format("{0},{1},", item.Tras_Iva, item.Tras_IEPS));
                    SQLString.Append(string.Format("{0},'{1}','{2}',", item.Ret_Base, EscapeSqlLiteral(item.Ret_Impuesto), EscapeSqlLiteral(item.Ret_TipoFactor)));
                    SQLString.Append(string.Format("{0},{1});", item.Ret_TasaoCuota, item.Ret_Importe));
                    // The new line's identity is kept so that its product taxes can reference it
                    // through IdDetalle.
                    SQLString.AppendLine("select @IdDetalle = scope_identity();");
                    if (item.Impuesto != null && item.Impuesto.Count > 0)
                    {
                        foreach (LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_ImpuestoProducto_Info _impuestoProductoInfo in item.Impuesto)
                        {
                            // Only taxes whose IdDetalle equals this line's Id are written; any
                            // other entries in item.Impuesto are skipped.
                            if (_impuestoProductoInfo.IdDetalle == item.Id)
                            {
                                // Each product tax gets its own folio from the
                                // Aud_ImpuestoProducto book, and the counter is bumped after the
                                // insert.
                                SQLString.AppendLine(string.Format("select @BookId = cve_bloq, @IdImpuestoDetalle = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "Aud_ImpuestoProducto"));
                                SQLString.Append(string.Format("insert into {0} (CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", ImpuestosProductoTableName));
                                SQLString.Append(string.Format("{0}, {1}, {2}, {3},", nameof(o.Base), nameof(o.Importe), nameof(o.Impuesto), nameof(o.TasaOCuota)));
                                SQLString.Append(string.Format("{0}, {1}, {2})", nameof(o.Tipo), nameof(o.TipoFactor), nameof(o.IdDetalle)));
                                SQLString.Append(string.Format("values(@BookId,@IdImpuestoDetalle,getdate(),'{0}',1,", LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales));
                                SQLString.Append(string.Format("{0}, {1}, '{2}', {3}, '{4}','{5}', @IdDetalle)", _impuestoProductoInfo.Base, _impuestoProductoInfo.Importe, EscapeSqlLiteral(_impuestoProductoInfo.Impuesto), _impuestoProductoInfo.TasaOCuota, EscapeSqlLiteral(_impuestoProductoInfo.Tipo), EscapeSqlLiteral(_impuestoProductoInfo.TipoFactor)));
                                SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
                            }
                        }
                    }
                }
            }
            // The tax summary tables are keyed by the master key (@IdMaestra), not by the header.
            // Clearing them first makes the inserts below a full replacement.
            SQLString.AppendLine("DELETE FROM " + ImpuestosTrasladadosTableName + " WHERE IDCOMPROBANTE=@IdMaestra");
            SQLString.AppendLine("DELETE FROM " + ImpuestosRetenidosTableName + " WHERE IDCOMPROBANTE=@IdMaestra");
            foreach (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ImpuestosTrasladosInfo impTrasladadosInfo in ImpuestosTrasladados)
            {
                // Each transferred tax row takes the Aud_ImpuestosTraslados folio as NUM_DOC, and
                // that book's counter is then advanced.
                SQLString.AppendLine(string.Format("select @BookId = cve_bloq, @Id = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "Aud_ImpuestosTraslados"));
                SQLString.AppendLine("INSERT INTO " + ImpuestosTrasladadosTableName + "(");
                SQLString.Append("IdComprobante,");
                SQLString.Append("impuesto,");
                SQLString.Append("tasa,");
                SQLString.Append("importe,");
                SQLString.Append("NUM_DOC,CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,CONT_ENC");
                SQLString.AppendLine(") VALUES (");
                // tasa and importe are numbers, written without quotes; impuesto is a quoted,
                // escaped string.
                SQLString.Append("@IdMaestra,'" + EscapeSqlLiteral(impTrasladadosInfo.impuesto) + "'," + impTrasladadosInfo.tasa.ToString() + "," + impTrasladadosInfo.importe.ToString() + ",");
                SQLString.Append("@Id,@BookId,'" + System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "','" + LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales + "',0,0,1");
                SQLString.Append(")");
                SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
            }
            // This is the same pattern for withheld taxes, using the Aud_ImpuestosRetenciones
            // book. This table has no tasa column.
            foreach (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ImpuestosRetencionesInfo impRetenidosInfo in ImpuestosRetenidos)
            {
                SQLString.AppendLine(string.Format("select @BookId = cve_bloq, @Id = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "Aud_ImpuestosRetenciones"));
                SQLString.AppendLine("INSERT INTO " + ImpuestosRetenidosTableName + "(");
                SQLString.AppendLine("IdComprobante,");
                SQLString.AppendLine("impuesto,");
                SQLString.AppendLine("importe,");
                SQLString.AppendLine("NUM_DOC,CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,CONT_ENC");
                SQLString.AppendLine(") VALUES (");
                SQLString.AppendLine("@IdMaestra,'" + EscapeSqlLiteral(impRetenidosInfo.impuesto) + "'," + impRetenidosInfo.importe.ToString() + ",");
                SQLString.AppendLine("@Id,@BookId,'" + System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss") + "','" + LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales + "',0,0,1");
                SQLString.AppendLine(")");
                SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
            }
            // An exception raised while building the payment SQL (for example, a null Documentos,
            // Impuestos, Retenciones or Traslados collection) is rethrown with its message
            // prefixed "Pago: ", so the caller can tell which section failed.
            try
            {
                if (Pagos != null && Pagos.Count > 0)
                {
                    // These variables are declared only when there are payments, because only the
                    // payment statements use them.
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
                    // Before the new payments are written, the old ones linked to @IdMaestra are
                    // torn down from the leaves up. For each payment, the cursor deletes the
                    // retention and transfer rows of each of its tax rows, then its
                    // related-document and tax rows. The payment rows themselves are deleted last,
                    // because each level is found through its parent's num_doc.
                    SQLString.AppendLine("DECLARE #CURSOR_PAGOS CURSOR LOCAL FOR ");
                    SQLString.AppendLine(string.Format("select num_doc from {0} where OperacionIdSAT= @IdMaestra and num_doc > 0", PagosHeaderTableName));
                    SQLString.AppendLine("OPEN #CURSOR_PAGOS ");
                    SQLString.AppendLine("FETCH NEXT FROM #CURSOR_PAGOS INTO @IdPago");
                    SQLString.AppendLine("WHILE @@FETCH_STATUS = 0 BEGIN");
                    // The inner cursor is closed and deallocated at the end of every outer pass.
                    // That lets the same LOCAL cursor name be declared again for the next payment.
                    SQLString.AppendLine("     DECLARE #CURSOR_IMPUESTOS CURSOR LOCAL FOR ");
                    SQLString.AppendLine(string.Format("select num_doc from {0} where OperacionIdSAT= @IdPago and num_doc > 0", ImpuestosPagosHeaderTableName));
                    SQLString.AppendLine("     OPEN #CURSOR_IMPUESTOS ");
                    SQLString.AppendLine("     FETCH NEXT FROM #CURSOR_IMPUESTOS INTO @IdImpuestoPago ");
                    SQLString.AppendLine("     WHILE @@FETCH_STATUS = 0 BEGIN  ");
                    SQLString.AppendLine(string.Format("delete from {0} where OperacionIdSAT=@IdImpuestoPago", RetencionesPagosHeaderTableName));
                    SQLString.AppendLine(string.Format("delete from {0} where OperacionIdSAT=@IdImpuestoPago", TrasladosPagosHeaderTableName));
                    SQLString.AppendLine("         FETCH NEXT FROM #CURSOR_IMPUESTOS INTO @IdImpuestoPago ");
                    SQLString.AppendLine("     END");
                    SQLString.AppendLine("     CLOSE #CURSOR_IMPUESTOS ");
                    SQLString.AppendLine("     DEALLOCATE #CURSOR_IMPUESTOS ");
                    SQLString.AppendLine(string.Format("delete from {0} where OperacionIdSAT=@IdPago", DoctosPagosHeaderTableName));
                    SQLString.AppendLine(string.Format("delete from {0} where OperacionIdSAT=@IdPago", ImpuestosPagosHeaderTableName));
                    SQLString.AppendLine("     FETCH NEXT FROM #CURSOR_PAGOS INTO @IdPago");
                    SQLString.AppendLine("END");
                    SQLString.AppendLine("CLOSE #CURSOR_PAGOS ");
                    SQLString.AppendLine("DEALLOCATE #CURSOR_PAGOS ");
                    // With every child row gone, the payment rows of this master key can be
                    // deleted.
                    SQLString.AppendLine("DELETE FROM " + PagosHeaderTableName + " WHERE OperacionIdSAT=@IdMaestra");
                    foreach (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATInfo pagoInfo in Pagos)
                    {
                        // @IdPago, which until now was the cursor variable, is reused as the new
                        // payment's folio. The related documents and taxes that follow store it as
                        // their OperacionIdSAT, so they must be appended after this insert.
                        SQLString.AppendLine(string.Format("select @BookId_pago = cve_bloq, @IdPago = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosPagoSAT"));
                        SQLString.AppendLine(string.Format("insert into {0}(CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", PagosHeaderTableName));
                        SQLString.Append(string.Format("{0},{1},{2},", nameof(o.CadPagoSAT), nameof(o.CertPagoSAT), nameof(o.CtaBeneficiarioSAT)));
                        SQLString.Append(string.Format("{0},{1},{2},", nameof(o.CtaOrdenanteSAT), nameof(o.FechaPagoSAT), nameof(o.FormaDePagoPSAT)));
                        SQLString.Append(string.Format("{0},{1},{2},", nameof(o.MonedaPSAT), nameof(o.MontoSAT), nameof(o.NomBancoOrdExtSAT)));
                        SQLString.Append(string.Format("{0},{1},{2},", nameof(o.NumOperacionSAT), nameof(o.OperacionIdSAT), nameof(o.RFCSAT)));
                        SQLString.Append(string.Format("{0},{1},{2},", nameof(o.RfcEmisorCtaBenSAT), nameof(o.RfcEmisorCtaOrdSAT), nameof(o.SelloPagoSAT)));
                        SQLString.Append(string.Format("{0},{1})", nameof(o.TipoCadPagoSAT), nameof(o.TipoCambioPSAT)));
                        SQLString.AppendLine(string.Format("values(@BookId_pago,@IdPago,getdate(),'{0}',1,", LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales));
                        SQLString.Append(string.Format("'{0}','{1}','{2}',", (!string.IsNullOrEmpty(pagoInfo.CadPago) ? EscapeSqlLiteral(pagoInfo.CadPago) : ""), (!string.IsNullOrEmpty(pagoInfo.CertPago) ? EscapeSqlLiteral(pagoInfo.CertPago) : ""), (!string.IsNullOrEmpty(pagoInfo.CtaBeneficiario) ? EscapeSqlLiteral(pagoInfo.CtaBeneficiario) : "")));
                        SQLString.Append(string.Format("'{0}','{1}','{2}',", (!string.IsNullOrEmpty(pagoInfo.CtaOrdenante) ? EscapeSqlLiteral(pagoInfo.CtaOrdenante) : ""), (!string.IsNullOrEmpty(pagoInfo.FechaPago) ? EscapeSqlLiteral(pagoInfo.FechaPago) : ""), (!string.IsNullOrEmpty(pagoInfo.FormaDePagoP) ? EscapeSqlLiteral(pagoInfo.FormaDePagoP) : "")));
                        // Monto is inserted as a quoted string, and an empty value becomes '0'.
                        SQLString.Append(string.Format("'{0}','{1}','{2}',", (!string.IsNullOrEmpty(pagoInfo.MonedaP) ? EscapeSqlLiteral(pagoInfo.MonedaP) : ""), (!string.IsNullOrEmpty(pagoInfo.Monto) ? EscapeSqlLiteral(pagoInfo.Monto) : "0"), (!string.IsNullOrEmpty(pagoInfo.NomBancoOrdExt) ? EscapeSqlLiteral(pagoInfo.NomBancoOrdExt) : "")));
                        SQLString.Append(string.Format("'{0}', {1} ,'{2}',", (!string.IsNullOrEmpty(pagoInfo.NumOperacion) ? EscapeSqlLiteral(pagoInfo.NumOperacion) : ""), "@IdMaestra", (!string.IsNullOrEmpty(pagoInfo.RFC) ? EscapeSqlLiteral(pagoInfo.RFC) : "")));
                        SQLString.Append(string.Format("'{0}','{1}','{2}',", (!string.IsNullOrEmpty(pagoInfo.RfcEmisorCtaBen) ? EscapeSqlLiteral(pagoInfo.RfcEmisorCtaBen) : ""), (!string.IsNullOrEmpty(pagoInfo.RfcEmisorCtaOrd) ? EscapeSqlLiteral(pagoInfo.RfcEmisorCtaOrd) : ""), (!string.IsNullOrEmpty(pagoInfo.SelloPago) ? EscapeSqlLiteral(pagoInfo.SelloPago) : "")));
                        // An empty TipoCambioP is stored as '1'.
                        SQLString.Append(string.Format("'{0}','{1}');", (!string.IsNullOrEmpty(pagoInfo.TipoCadPago) ? EscapeSqlLiteral(pagoInfo.TipoCadPago) : ""), (!string.IsNullOrEmpty(pagoInfo.TipoCambioP) ? EscapeSqlLiteral(pagoInfo.TipoCambioP) : "1")));
                        SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_pago");

                        // Related documents point to their payment through OperacionIdSAT =
                        // @IdPago and take folios from the ComplementosPagosDoctoRelacionadoSAT
                        // book.
                        foreach (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_DoctoRelacionadoSATInfo _doctoRelacionadoSATInfo in pagoInfo.Documentos)
                        {
                            SQLString.AppendLine(string.Format("select @BookId_docto = cve_bloq, @IdDocto = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosDoctoRelacionadoSAT"));
                            SQLString.AppendLine(string.Format("insert into {0}(CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", DoctosPagosHeaderTableName));
                            SQLString.Append(string.Format("{0},{1},{2},", nameof(o.FolioSAT), nameof(o.IdDocumentoSAT), nameof(o.ImpPagadoSAT)));
                            SQLString.Append(string.Format("{0},{1},{2},", nameof(o.ImpSaldoAntSAT), nameof(o.ImpSaldoInsolutoSAT), nameof(o.MetodoDePagoDRSAT)));
                            SQLString.Append(string.Format("{0},{1},{2},", nameof(o.MonedaDRSAT), nameof(o.NumParcialidadSAT), nameof(o.OperacionIdSAT)));
                            SQLString.Append(string.Format("{0},{1})", nameof(o.SerieSAT), nameof(o.TipoCambioDRSAT)));
                            SQLString.AppendLine(string.Format("values(@BookId_docto, @IdDocto,getdate(),'{0}',1,", LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales));
                            // Empty ImpPagado, ImpSaldoAnt and ImpSaldoInsoluto values are stored
                            // as '0', and an empty TipoCambioDR as '1'; other empty strings stay
                            // empty.
                            SQLString.Append(string.Format("'{0}','{1}','{2}',", (!string.IsNullOrEmpty(_doctoRelacionadoSATInfo.Folio) ? EscapeSqlLiteral(_doctoRelacionadoSATInfo.Folio) : ""), (!string.IsNullOrEmpty(_doctoRelacionadoSATInfo.IdDocumento) ? EscapeSqlLiteral(_doctoRelacionadoSATInfo.IdDocumento) : ""), (!string.IsNullOrEmpty(_doctoRelacionadoSATInfo.ImpPagado) ? EscapeSqlLiteral(_doctoRelacionadoSATInfo.ImpPagado) : "0")));
                            SQLString.Append(string.Format("'{0}','{1}','{2}',", (!string.IsNullOrEmpty(_doctoRelacionadoSATInfo.ImpSaldoAnt) ? EscapeSqlLiteral(_doctoRelacionadoSATInfo.ImpSaldoAnt) : "0"), (!string.IsNullOrEmpty(_doctoRelacionadoSATInfo.ImpSaldoInsoluto) ? EscapeSqlLiteral(_doctoRelacionadoSATInfo.ImpSaldoInsoluto) : "0"), (!string.IsNullOrEmpty(_doctoRelacionadoSATInfo.MetodoDePagoDR) ? EscapeSqlLiteral(_doctoRelacionadoSATInfo.MetodoDePagoDR) : "")));
                            SQLString.Append(string.Format("'{0}','{1}', {2} ,", (!string.IsNullOrEmpty(_doctoRelacionadoSATInfo.MonedaDR) ? EscapeSqlLiteral(_doctoRelacionadoSATInfo.MonedaDR) : ""), (!string.IsNullOrEmpty(_doctoRelacionadoSATInfo.NumParcialidad) ? EscapeSqlLiteral(_doctoRelacionadoSATInfo.NumParcialidad) : ""), "@IdPago"));
                            SQLString.Append(string.Format("'{0}','{1}');", (!string.IsNullOrEmpty(_doctoRelacionadoSATInfo.Serie) ? EscapeSqlLiteral(_doctoRelacionadoSATInfo.Serie) : ""), (!string.IsNullOrEmpty(_doctoRelacionadoSATInfo.TipoCambioDR) ? EscapeSqlLiteral(_doctoRelacionadoSATInfo.TipoCambioDR) : "1")));
                            SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_docto");

                        }
                        // Each payment tax row takes a folio in @IdImpuestoPago. Its retentions
                        // and transfers, appended right after it, store that folio as
                        // OperacionIdSAT.
                        foreach (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_ImpuestosSATInfo _impuestosSATInfo in pagoInfo.Impuestos)
                        {
                            SQLString.AppendLine(string.Format("select @BookId_impuesto = cve_bloq, @IdImpuestoPago = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosImpuestosSAT"));
                            SQLString.AppendLine(string.Format("insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", ImpuestosPagosHeaderTableName));
                            SQLString.Append(string.Format("{0},{1},{2})", nameof(o.OperacionIdSAT), nameof(o.TotalImpuestosRetenidosSAT), nameof(o.TotalImpuestosTrasladadosSAT)));
                            SQLString.AppendLine(string.Format("values(@BookId_impuesto, @IdImpuestoPago,getdate(),'{0}',1,", LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales));
                            // Empty total amounts are stored as '0'.
                            SQLString.Append(string.Format("{0},'{1}','{2}');", "@IdPago", (!string.IsNullOrEmpty(_impuestosSATInfo.TotalImpuestosRetenidos) ? EscapeSqlLiteral(_impuestosSATInfo.TotalImpuestosRetenidos) : "0"), (!string.IsNullOrEmpty(_impuestosSATInfo.TotalImpuestosTrasladados) ? EscapeSqlLiteral(_impuestosSATInfo.TotalImpuestosTrasladados) : "0")));
                            SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_impuesto");
                            // Retentions use their own book counter and link to the tax row
                            // through @IdImpuestoPago, not to the payment.
                            foreach (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_RetencionSATInfo _retencionSATInfo in _impuestosSATInfo.Retenciones)
                            {
                                SQLString.AppendLine(string.Format("select @BookId_retencion = cve_bloq, @IdRetencionPago = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosRetencionSAT"));
                                SQLString.AppendLine(string.Format("insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", RetencionesPagosHeaderTableName));
                                SQLString.Append(string.Format("{0},{1},{2})", nameof(o.OperacionIdSAT), nameof(o.ImporteSAT), nameof(o.ImpuestoSAT)));
                                SQLString.AppendLine(string.Format("values(@BookId_retencion, @IdRetencionPago,getdate(),'{0}',1,", LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales));
                                SQLString.Append(string.Format("{0},'{1}','{2}');", "@IdImpuestoPago", (!string.IsNullOrEmpty(_retencionSATInfo.Importe) ? EscapeSqlLiteral(_retencionSATInfo.Importe) : "0"), (!string.IsNullOrEmpty(_retencionSATInfo.Impuesto) ? EscapeSqlLiteral(_retencionSATInfo.Impuesto) : "")));
                                SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_retencion");
                            }
                            // Transfers follow the same pattern. Empty Importe, TasaOCuota and
                            // TipoFactor become '0', and an empty Impuesto becomes ''.
                            foreach (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_TrasladoSATInfo _trasladoSATInfo in _impuestosSATInfo.Traslados)
                            {
                                SQLString.AppendLine(string.Format("select @BookId_traslado = cve_bloq, @IdTrasladoPago = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A'", "ComplementosPagosTrasladoSAT"));
                                SQLString.AppendLine(string.Format("insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", TrasladosPagosHeaderTableName));
                                SQLString.Append(string.Format("{0},{1},{2},", nameof(o.OperacionIdSAT), nameof(o.ImporteSAT), nameof(o.ImpuestoSAT)));
                                SQLString.Append(string.Format("{0},{1})", nameof(o.TasaOCuotaSAT), nameof(o.TipoFactorSAT)));
                                SQLString.AppendLine(string.Format("values(@BookId_traslado, @IdTrasladoPago,getdate(),'{0}',1,", LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales));
                                SQLString.Append(string.Format(" {0} ,'{1}','{2}',", "@IdImpuestoPago", (!string.IsNullOrEmpty(_trasladoSATInfo.Importe) ? EscapeSqlLiteral(_trasladoSATInfo.Importe) : "0"), (!string.IsNullOrEmpty(_trasladoSATInfo.Impuesto) ? EscapeSqlLiteral(_trasladoSATInfo.Impuesto) : "")));
                                SQLString.Append(string.Format("'{0}','{1}');", (!string.IsNullOrEmpty(_trasladoSATInfo.TasaOCuota) ? EscapeSqlLiteral(_trasladoSATInfo.TasaOCuota) : "0"), (!string.IsNullOrEmpty(_trasladoSATInfo.TipoFactor) ? EscapeSqlLiteral(_trasladoSATInfo.TipoFactor) : "0")));
                                SQLString.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_traslado");
                            }
                        }
                    }
                }
            }
            catch (System.Exception exception)
            {
                // Only the message text is carried into the new exception, prefixed with the
                // section name.
                throw new System.Exception("Pago: " + exception.Message);
            }

            try
            {
                // The Nomina11 fragment is appended into the same batch, so it commits or rolls
                // back together with everything else.
                if (Nomina11 != null && Nomina11.Version == "1.1")
                {
                    string NominaInfo11;
                    // BuildNomina11String is given the header table name and ComprobanteNomina so
                    // that its SQL can refer to them.
                    NominaInfo11 = BuildNomina11String(MaestraInfo, ComprobanteHeaderTableName, Nomina11, gReciboSATTablename, ComprobanteNomina);
                    SQLString.AppendLine(string.Format("{0}", NominaInfo11));
                }
                // Each Nomina12 entity appends its own fragment. ComprobanteNomina must be
                // non-null here, otherwise the assignment throws and is reported with the
                // "Nómina:" prefix.
                if (Nomina12 != null && Nomina12.Count >= 1 && Nomina12[0].Version == "1.2")
                {
                    foreach (var nominaEntity in Nomina12)
                    {
                        // ComprobanteNomina is one shared object that is overwritten before each
                        // build, so every fragment sees its own entity's totals. With 10000
                        // percepciones, 1500 deducciones and 500 otros pagos, total is 9000 and
                        // subTotal is 10500. After the loop, the object keeps the last entity's
                        // values.
                        ComprobanteNomina.total = nominaEntity.TotalPercepciones - nominaEntity.TotalDeducciones +
                                                  nominaEntity.TotalOtrosPagos;
                        ComprobanteNomina.subTotal = nominaEntity.TotalPercepciones + nominaEntity.TotalOtrosPagos;
                        nominaString = BuildNomina12String(MaestraInfo, ComprobanteHeaderTableName, nominaEntity, gReciboSATTablename, ComprobanteNomina);
                        SQLString.AppendLine(nominaString);
                    }
                }
            }
            catch (System.Exception exception)
            {
                throw new System.Exception("Nómina:" + exception.Message);
            }//end catch

            try
            {
                // Runs only for a non-empty list. The three table names are handed to the builder,
                // whose SQL is appended to the transaction.
                if (ComplementoComercioExteriorList != null && ComplementoComercioExteriorList.Count > 0)
                {
                    string htComou = BuildComplementoComercioExterior(ComplementoComercioExteriorList, htnComercioExt, htnComercioExtMercancia, htnMercanciaDescEspecificas);
                    SQLString.AppendLine(string.Format("{0}", htComou));
                }
            }
            catch (System.Exception exception)
            {
                throw new System.Exception("Comercio Exterior:" + exception.Message);
            }//end catch

            // The addenda section is considered only when IsMISATIX is set; otherwise
            // AddendanumOrden is ignored, even if it was supplied.
            if (IsMISATIX)
            {
                try
                {
                    // It needs both the object and a non-blank table name; if either is missing,
                    // the section is skipped without any error.
                    if (AddendanumOrden != null && !string.IsNullOrWhiteSpace(TablaNameAddendanumOrden))
                    {
                        string htAddendanumOrden = BuildAddendanumOrden(AddendanumOrden, TablaNameAddendanumOrden);
                        SQLString.AppendLine(string.Format("{0}", htAddendanumOrden));
                    }
                }
                catch (System.Exception exception)
                {
                    throw new System.Exception("AddendanumOrdenSAT: " + exception.Message);
                }//end catch
            }

            try
            {
                // Both the header and the detail table names must be non-blank, or the section is
                // skipped.
                if (ValesDeDespensa != null && !string.IsNullOrWhiteSpace(htnValesDeDespensa) && !string.IsNullOrWhiteSpace(dtnValesDeDespensa))
                {
                    string htValesDeD = BuildComplementoValesDeDespensa(ValesDeDespensa, htnValesDeDespensa, dtnValesDeDespensa);
                    SQLString.AppendLine(string.Format("{0}", htValesDeD));
                }
            }
            catch (System.Exception exception)
            {
                throw new System.Exception("ValesDeDespensa: " + exception.Message);
            }//end catch

            // The general configuration is fetched again on every save, and its
            // EstadoDeCuentaCombustible flag decides whether the fuel-statement section is
            // considered at all.
            generalConfig = generalConfigBAL.GetGeneralConfigInfo();
            if ((generalConfig.EstadoDeCuentaCombustible))
            {
                try
                {
                    // Again, both the object and a non-blank table name are required, or nothing
                    // is appended.
                    if (EstadoDeCuentaCombustible != null && !string.IsNullOrWhiteSpace(htnEstadoDeCuentaCombustible))
                    {
                        string htEstCtaCombus = BuildEstadoDeCuentaCombustible(EstadoDeCuentaCombustible, htnEstadoDeCuentaCombustible);
                        SQLString.AppendLine(string.Format("{0}", htEstCtaCombus));
                    }
                }
                catch (System.Exception exception)
                {
                    throw new System.Exception("EstadoDeCuentaCombustible: " + exception.Message);
                }//end catch
            }

            // This is reached only when every statement succeeded. ERROR_MESSAGE() returns NULL
            // outside a CATCH block, so ISNULL turns it into '', which is exactly the "no error"
            // value that Save2 returns. A NULL @IdMaestra is reported as 0.
            SQLString.AppendLine("SELECT ISNULL(ERROR_MESSAGE(),'') AS ErrorMessage, ISNULL(@IdMaestra,0) AS IdMaestra");
            SQLString.AppendLine("commit tran");
            SQLString.AppendLine("end try");
            SQLString.AppendLine("begin catch");
            // On any SQL error, the same two-column row is produced before the rollback.
            // @IdMaestra reports whatever it held when the error was raised, even though the
            // rollback undoes the rows that used it.
            SQLString.AppendLine("SELECT ERROR_MESSAGE() AS ErrorMessage, ISNULL(@IdMaestra,0) AS IdMaestra");
            SQLString.AppendLine("rollback tran");
            SQLString.AppendLine("end catch ");
            // The whole batch runs as one command on the base connection string, and its single
            // result row is read back.
            dataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(SQLString.ToString(), base.ConnectionString, 999);
            // The IdMaestra column arrives as text and is parsed with Convert.ToInt32.
            IdMaestra = System.Convert.ToInt32(dataTable.Rows[0]["IdMaestra"].ToString());
            // An empty string means the transaction committed; any other text is the SQL Server
            // error message after the rollback.
            return dataTable.Rows[0]["ErrorMessage"].ToString();
        }

        /// <summary>
        /// Makes a value safe to place inside single quotes by doubling each quote: Ab'c becomes
        /// Ab''c. The value is taken as object so that any type can be passed and converted with
        /// Convert.ToString first.
        /// </summary>
        private static string EscapeSqlLiteral(object value)
        {
            string text = System.Convert.ToString(value);
            return text == null ? string.Empty : text.Replace("'", "''");
        }

    }
}
