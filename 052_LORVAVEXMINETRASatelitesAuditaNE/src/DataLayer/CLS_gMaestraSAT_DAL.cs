/*
 * Writes one invoice master record back to its book table and reads report tables for the
 * AuditaNET screens. Update and GetEntityObjects each resolve HeaderTableName from BookName
 * through a new CLS_MAESTRA on the instance ConnectionString before touching data, and they
 * overwrite that shared field on every call. The summary methods call stored procedures on
 * CONFIG.SystemConnectionString instead, passing the year, month, origin and gUsuario.Iniciales.
 * GetRangofechas runs an embedded script resource after replacing its placeholder tokens with
 * validated dates, the cancelled flag and the origin list.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        /// <summary>
        /// Actualiza la tabla maestra.
        /// </summary>
        /// <param name="gMaestraInfo">Entidad de datos básicos de las facturas electrónicas.</param>
        /// <param name="FieldName">reconoce valor enviado del constructor.</param>
        public override int Update(CLS_gMaestraInfo gMaestraInfo, CLS_gMaestraInfo.FieldNames FieldName)
        {
            // A null entity returns 0 without any database call.
            if (gMaestraInfo != null)
            {                
                // Every field goes into the list as text plus a type tag, so numbers and dates are
                // sent in their default ToString() form.
                List<CLS_FieldValues> LstFieldValues = new List<CLS_FieldValues>();
                LstFieldValues.Add(new CLS_FieldValues(FieldName.FechaTimbrado, gMaestraInfo.FechaTimbrado.ToString(), ModEnums.FieldType.Date));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.Folio, gMaestraInfo.Folio, ModEnums.FieldType.STRING));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.Iva, gMaestraInfo.Iva.ToString(), ModEnums.FieldType.DOUBLE));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.Origen, gMaestraInfo.Origen, ModEnums.FieldType.STRING));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.IdPDF, gMaestraInfo.IdPDF.ToString(), ModEnums.FieldType.DOUBLE));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.RazonSocialEmisor, gMaestraInfo.RazonSocialEmisor, ModEnums.FieldType.STRING));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.RazonSocialReceptor, gMaestraInfo.RazonSocialReceptor, ModEnums.FieldType.STRING));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.RFCEmisor, gMaestraInfo.RFCEmisor, ModEnums.FieldType.STRING));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.RFCReceptor, gMaestraInfo.RFCReceptor, ModEnums.FieldType.STRING));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.Serie, gMaestraInfo.Serie, ModEnums.FieldType.STRING));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.Subtotal, gMaestraInfo.Subtotal.ToString(), ModEnums.FieldType.DOUBLE));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.Total, gMaestraInfo.Total.ToString(), ModEnums.FieldType.DOUBLE));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.XML, gMaestraInfo.XML, ModEnums.FieldType.STRING));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.ID, gMaestraInfo.ID.ToString(), ModEnums.FieldType.ID));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.TipoComprobante, gMaestraInfo.TipoComprobante, ModEnums.FieldType.STRING));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.AgrupacionId, gMaestraInfo.AgrupacionId.ToString(), ModEnums.FieldType.DOUBLE));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.Año, gMaestraInfo.Año.ToString(), ModEnums.FieldType.DOUBLE));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.Mes, gMaestraInfo.Mes, ModEnums.FieldType.STRING));
                // Booleans are sent as "1" or "0" under the DOUBLE tag; for example Cancelado true
                // becomes "1". IsValid and CanceladoContabilizado follow the same rule.
                LstFieldValues.Add(new CLS_FieldValues(FieldName.Cancelado, (gMaestraInfo.Cancelado ? 1 : 0).ToString(), ModEnums.FieldType.DOUBLE));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.Moneda, gMaestraInfo.Moneda, ModEnums.FieldType.STRING));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.TipoDeCambio, gMaestraInfo.TipoDeCambio.ToString(), ModEnums.FieldType.DOUBLE));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.Informacion, gMaestraInfo.Informacion, ModEnums.FieldType.STRING));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.IsValid, (gMaestraInfo.IsValid ? 1 : 0).ToString(), ModEnums.FieldType.DOUBLE));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.ClaveNomina, gMaestraInfo.ClaveNomina, ModEnums.FieldType.STRING));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.TipoNomina, gMaestraInfo.TipoNomina, ModEnums.FieldType.STRING));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.PeriodicidadPago, gMaestraInfo.PeriodicidadPago, ModEnums.FieldType.STRING));
                // A date whose year is 1900 or earlier, such as a default DateTime with year 1, is
                // left out of the list, so that column is not part of this update. A date like
                // 2015-03-01 is included.
                if (gMaestraInfo.FechaPago.Year > 1900)
                {
                    LstFieldValues.Add(new CLS_FieldValues(FieldName.FechaPago, gMaestraInfo.FechaPago.ToString(), ModEnums.FieldType.Date));
                }

                if (gMaestraInfo.FechaFacturacion.Year > 1900)
                {
                    LstFieldValues.Add(new CLS_FieldValues(FieldName.FechaFacturacion, gMaestraInfo.FechaFacturacion.ToString(), ModEnums.FieldType.Date));
                }
                
                LstFieldValues.Add(new CLS_FieldValues(FieldName.CanceladoContabilizado, (gMaestraInfo.CanceladoContabilizado ? 1 : 0).ToString(), ModEnums.FieldType.DOUBLE));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.Descuento, gMaestraInfo.Descuento.ToString(), ModEnums.FieldType.DOUBLE));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.ISHPorcentaje, gMaestraInfo.ISHPorcentaje.ToString(), ModEnums.FieldType.DOUBLE));
                LstFieldValues.Add(new CLS_FieldValues(FieldName.ISHImporte, gMaestraInfo.ISHImporte.ToString(), ModEnums.FieldType.DOUBLE));
                // A null LugarExpedicion is sent as an empty string rather than null.
                LstFieldValues.Add(new CLS_FieldValues(FieldName.LugarExpedicion, gMaestraInfo.LugarExpedicion != null ? gMaestraInfo.LugarExpedicion.ToString() : string.Empty, ModEnums.FieldType.STRING));

                // HeaderTableName is resolved only to confirm the book has a table; it is not
                // passed to UpdateinBook.
                CLS_MAESTRA BLLMaestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = BLLMaestra.GetHeaderTableName(BookName);

                if (string.IsNullOrWhiteSpace(HeaderTableName) == false)
                {
                    // The row is matched by gMaestraInfo.ID, and the result is whatever
                    // UpdateinBook returns.
                    return Functions.UpdateinBook(BookName, LstFieldValues, null, gMaestraInfo.ID, ConnectionString);
                    
                }

            }
            // Reached when the entity is null or the book's table name is blank or whitespace.
            return 0;
        }
        
        /// <summary>
        /// Metodo para el Resumen Anual de las Facturas AUDITANET
        /// </summary>
        public DataTable GetResumenAnual(int Anio, string Origen)
        {
            Hashtable Parameters = new Hashtable();
            // An empty or null Origen becomes one string holding three single-quoted names
            // separated by commas; any other value is passed unchanged.
            if (string.IsNullOrEmpty(Origen))
            {
                Origen = "'Clientes','Proveedores','Recibos de Nómina'";                
            }
            Parameters.Add("@Anio"       , Anio);
            Parameters.Add("@Origen"     , Origen);
            Parameters.Add("@Iniciales"  , gUsuario.Iniciales);

            // Uses the system connection, not this instance's ConnectionString, with a timeout of
            // 900.
            return SqlHelper.GetTableFromStoredProcedure("usp_RPT_AuditaNet_ResumenAnual", Parameters, CONFIG.SystemConnectionString, 900);
        }

        public DataTable GetResumenAnualPagos(int Anio, string Origen, string FechaPago)
        {
            Hashtable Parameters = new Hashtable();
            if (string.IsNullOrEmpty(Origen))
            {
                Origen = "'Clientes','Proveedores','Recibos de Nómina'";
            }
            Parameters.Add("@Anio", Anio);
            Parameters.Add("@Origen", Origen);
            Parameters.Add("@Iniciales", gUsuario.Iniciales);
            Parameters.Add("@FechaPago", FechaPago);

            return SqlHelper.GetTableFromStoredProcedure("usp_RPT_AuditaNet_ResumenAnualPagos", Parameters, CONFIG.SystemConnectionString, 900);
        }

        /// <summary>
        /// Unlike GetResumenAnualPagos, Origen gets no default here, so null or empty reaches the
        /// procedure as given.
        /// </summary>
        public DataTable GetResumenAnualPagos2(int Anio, string Origen, string FechaPago)
        {
            Hashtable Parameters = new Hashtable();
            Parameters.Add("@Anio", Anio);
            Parameters.Add("@Origen", Origen);
            Parameters.Add("@Iniciales", gUsuario.Iniciales);
            Parameters.Add("@FechaPago", FechaPago);

            return SqlHelper.GetTableFromStoredProcedure("usp_RPT_AuditaNet_ResumenAnualPagos2", Parameters, CONFIG.SystemConnectionString, 900);
        }

        /// <summary>
        /// Metodo para obtener Resumen Mensual AUDITANET
        /// </summary>
        public DataTable GetResumenMensual(int Anio, int Mes, string Origen)
        {
            Hashtable Parameters = new Hashtable();
            if (string.IsNullOrEmpty(Origen))
            {
                Origen = "'Clientes','Proveedores','Recibos de Nómina'";
            }
            Parameters.Add("@Anio", Anio);
            Parameters.Add("@Mes", Mes);
            Parameters.Add("@Origen", Origen);
            Parameters.Add("@Iniciales", gUsuario.Iniciales);

            // Same shape as the annual summary, plus @Mes and a timeout of 999.
            return SqlHelper.GetTableFromStoredProcedure("usp_RPT_AuditaNet_ResumenMensual", Parameters, CONFIG.SystemConnectionString, 999);
        }
        
        /// <summary>
        /// Regresa los registros que realmente tienen información por rango de fecha.
        /// </summary>
        /// <param name="FechaInicial">Fecha Inicial en Formato DateTime de Ejemplo 2015-01-01 12:00:00</param>
        /// <param name="FechaFinal">Fecha Final en Formato DateTime de Ejemplo 2015-01-31 12:00:00</param>
        /// <param name="Origen">Origen de la factura: Cliente,Proveedor,Recibo de Nómina.</param>
        public override DataTable GetRangofechas(string FechaInicial, string FechaFinal, bool MostrarCancelados, string Origen)
        {
            //Si origen viene vacío llena el origen 
            if (string.IsNullOrEmpty(Origen))
                Origen = "''Clientes'',''Proveedores'',''Recibos de Nómina''";
            else
                Origen = Origen.Replace("'", "''");

            // Replaces the "cancel" token in the script, so true gives "1" and false gives "0".
            string SC = MostrarCancelados ? "1" : "0";

            // Each dates token is replaced wherever it appears in the script text. ValidarFecha
            // runs first and throws before any SQL runs. The dates go in exactly as the caller
            // wrote them, not reformatted. Apostrophes in Origen are doubled just above, so
            // "'Clientes'" becomes "''Clientes''", the same form as the default list.
            string Script = Properties.Resources.usp_RPT_AUDITANET_RANGOFECHA.Replace("Fini", ValidarFecha(FechaInicial, "FechaInicial")).Replace("Ffin", ValidarFecha(FechaFinal, "FechaFinal"));

            // The tokens are replaced dates first, then "cancel", then "tiporig", and the script
            // runs on the instance ConnectionString with a timeout of 1800.
            return SqlHelper.ExecuteDatatable(Script.Replace("cancel", SC).Replace("tiporig", Origen).ToString(), ConnectionString, 1800);

        }

        /// <summary>
        /// Loads one record by NUM_DOC from the table GetHeaderTableName resolves for BookName, under
        /// the SAT book's field names. Returns null when the name is empty or no row matches.
        /// </summary>
        public override CLS_gMaestraInfo GetEntityObjects(int Id)
        {
            try
            {
                // A new CLS_MAESTRA is built on every call, and the resolved name replaces
                // whatever HeaderTableName held before.
                CLS_MAESTRA headerof = new CLS_MAESTRA { ConnectionString = this.ConnectionString };
                this.HeaderTableName = headerof.GetHeaderTableName(this.BookName);
                if (!string.IsNullOrEmpty(this.HeaderTableName))
                {
                    // Id is an int, so formatting it directly into the SQL cannot inject text.
                    string SQL = string.Format("SELECT * FROM {0} WHERE (NUM_DOC > 0) AND (NUM_DOC = {1}) ", this.HeaderTableName, Id);
                    // The timeout argument here is 0.
                    DataTable dt = SqlHelper.ExecuteDatatable(SQL, this.ConnectionString, 0);
                    // Only the first matching row is mapped, through the base class using this
                    // instance's FieldName.
                    if (dt != null && dt.Rows.Count > 0)
                        return base.GetEntityObjects(dt.Rows[0], this.FieldName);
                }
            }
            catch (Exception ex)
            {
                // Callers receive a plain Exception carrying only the original message; the
                // original exception is not attached as the inner exception.
                throw new Exception(ex.Message);
            }
            // Reached when the table name is empty or the query returns no rows.
            return null;
        }

        /// <summary>
        /// Rejects null, any text containing an apostrophe, or text that neither the current
        /// culture nor the invariant culture can parse. On success it returns the original string,
        /// not the parsed DateTime. For example, "2015-01-31 12:00:00" parses under the invariant
        /// culture and is returned unchanged, while "2015-01-31'" is rejected because of the quote.
        /// </summary>
        private static string ValidarFecha(string Fecha, string NombreParametro)
        {
            DateTime Valor;
            if (Fecha == null || Fecha.IndexOf('\'') >= 0 ||
                !(DateTime.TryParse(Fecha, out Valor) || DateTime.TryParse(Fecha, CultureInfo.InvariantCulture, DateTimeStyles.None, out Valor)))
            {
                // The ArgumentException carries the caller's parameter name, such as
                // "FechaInicial", so the message points at the failing date.
                throw new ArgumentException("La fecha no tiene un formato válido.", NombreParametro);
            }
            return Fecha;
        }
        /// <summary>
        /// NEW POR CANCELADOS ORIGINAL Y SOLO CANCELADOS.
        /// Metodo para obtener Resumen Mensual de Cancelados AUDITANET
        /// </summary>
        public DataTable GetResumenMensualCancelados(int Anio, int Mes, string Origen,string NombreReporte)
        {
            // Origen is passed as given here, with no default list.
            Hashtable Parameters = new Hashtable();
            Parameters.Add("@Anio", Anio);
            Parameters.Add("@Mes", Mes);
            Parameters.Add("@Origen", Origen);
            Parameters.Add("@Iniciales", gUsuario.Iniciales);

            // The procedure name is "USP_RPT_" followed by NombreReporte, so "Cancelados" calls
            // USP_RPT_Cancelados. No timeout argument is passed, so the helper's own default
            // applies.
            return SqlHelper.GetTableFromStoredProcedure(string.Format("USP_RPT_{0}",NombreReporte), Parameters, CONFIG.SystemConnectionString);

        }
    }
}
