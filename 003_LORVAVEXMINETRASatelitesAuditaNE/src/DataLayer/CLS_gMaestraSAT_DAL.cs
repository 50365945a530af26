/*
 * Data access for master invoice records in the audit module: it specializes the base master DAL
 * so that writes target the general book with the extended audit field set, and it adds report
 * queries backed by stored procedures. Update flattens one record into typed field/value pairs,
 * asks a master object on the same connection string for the book's header table, and writes only
 * when that name is not blank. Each report method fills a Hashtable of named parameters, always
 * including the current user's initials from gUsuario. It then runs its procedure against
 * CONFIG.SystemConnectionString rather than this instance's ConnectionString.
 */
using System.Collections.Generic;
using System.Data;

using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.Facturak.Data;
using LORVAVEX.MINETRA.Satelites.Facturak.Entity;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        #region *** CAMPOS EXTRAS ***
        /// <summary>
        /// Overwritten by every Update call with non-null input and read only within that same
        /// call, to decide whether the write happens.
        /// </summary>
        string HeaderTableName;
        #endregion

        #region *** PROPIEDADES SOBREESCRITAS ***
        public override string BookName
        {
            // Every BookName-keyed call in this class, the header lookup and UpdateinBook
            // included, targets the general book.
            get { return CLS_BookNames.GENERAL; }
        }

        public override CLS_gMaestraInfo.FieldNames FieldName
        {
            get
            {
                // A fresh FieldNames is built on each read with the audit-specific fields enabled;
                // Update takes its field names as a parameter instead of reading this property.
                return new CLS_gMaestraInfo.FieldNames(addFieldsAudita: true);
            }
        }
        #endregion

        #region *** METODOS SOBREESCRITOS ***
        /// <summary>
        /// Returns the result of UpdateinBook, or 0 when gMaestraInfo is null or the book has no
        /// header table name.
        /// </summary>
        public override int Update(CLS_gMaestraInfo gMaestraInfo, CLS_gMaestraInfo.FieldNames FieldName)
        {
            if (gMaestraInfo != null)
            {
                List<CLS_FieldValues> Values = new List<CLS_FieldValues>();
                // Every value travels as a string with a SQL type tag; dates and numbers use
                // parameterless ToString, so their text follows the current culture.
                Values.Add(new CLS_FieldValues(FieldName.FechaTimbrado, gMaestraInfo.FechaTimbrado.ToString(), ModEnums.FieldType.SqlDateTime));
                Values.Add(new CLS_FieldValues(FieldName.Folio, gMaestraInfo.Folio, ModEnums.FieldType.SqlChar));
                Values.Add(new CLS_FieldValues(FieldName.Iva, gMaestraInfo.Iva.ToString(), ModEnums.FieldType.SqlMoney));
                Values.Add(new CLS_FieldValues(FieldName.Origen, gMaestraInfo.Origen, ModEnums.FieldType.SqlChar));
                Values.Add(new CLS_FieldValues(FieldName.IdPDF, gMaestraInfo.IdPDF.ToString(), ModEnums.FieldType.SqlMoney));
                Values.Add(new CLS_FieldValues(FieldName.RazonSocialEmisor, gMaestraInfo.RazonSocialEmisor, ModEnums.FieldType.SqlChar));
                Values.Add(new CLS_FieldValues(FieldName.RazonSocialReceptor, gMaestraInfo.RazonSocialReceptor, ModEnums.FieldType.SqlChar));
                Values.Add(new CLS_FieldValues(FieldName.RFCEmisor, gMaestraInfo.RFCEmisor, ModEnums.FieldType.SqlChar));
                Values.Add(new CLS_FieldValues(FieldName.RFCReceptor, gMaestraInfo.RFCReceptor, ModEnums.FieldType.SqlChar));
                Values.Add(new CLS_FieldValues(FieldName.Serie, gMaestraInfo.Serie, ModEnums.FieldType.SqlChar));
                Values.Add(new CLS_FieldValues(FieldName.Subtotal, gMaestraInfo.Subtotal.ToString(), ModEnums.FieldType.SqlMoney));
                Values.Add(new CLS_FieldValues(FieldName.Total, gMaestraInfo.Total.ToString(), ModEnums.FieldType.SqlMoney));
                Values.Add(new CLS_FieldValues(FieldName.XML, gMaestraInfo.XML, ModEnums.FieldType.SqlChar));
                // The record's ID is both a column value here and the row key passed to
                // UpdateinBook below.
                Values.Add(new CLS_FieldValues(FieldName.ID, gMaestraInfo.ID.ToString(), ModEnums.FieldType.SqlInt));
                Values.Add(new CLS_FieldValues(FieldName.TipoComprobante, gMaestraInfo.TipoComprobante, ModEnums.FieldType.SqlChar));
                Values.Add(new CLS_FieldValues(FieldName.AgrupacionId, gMaestraInfo.AgrupacionId.ToString(), ModEnums.FieldType.SqlMoney));
                Values.Add(new CLS_FieldValues(FieldName.Año, gMaestraInfo.Año.ToString(), ModEnums.FieldType.SqlMoney));
                Values.Add(new CLS_FieldValues(FieldName.Mes, gMaestraInfo.Mes, ModEnums.FieldType.SqlChar));
                // Booleans become "1" or "0" and are tagged SqlMoney, like the other numeric
                // fields.
                Values.Add(new CLS_FieldValues(FieldName.Cancelado, (gMaestraInfo.Cancelado ? 1 : 0).ToString(), ModEnums.FieldType.SqlMoney));
                Values.Add(new CLS_FieldValues(FieldName.Moneda, gMaestraInfo.Moneda, ModEnums.FieldType.SqlChar));
                Values.Add(new CLS_FieldValues(FieldName.TipoDeCambio, gMaestraInfo.TipoDeCambio.ToString(), ModEnums.FieldType.SqlMoney));
                Values.Add(new CLS_FieldValues(FieldName.Informacion, gMaestraInfo.Informacion, ModEnums.FieldType.SqlChar));
                Values.Add(new CLS_FieldValues(FieldName.IsValid, (gMaestraInfo.IsValid ? 1 : 0).ToString(), ModEnums.FieldType.SqlMoney));
                Values.Add(new CLS_FieldValues(FieldName.ClaveNomina, gMaestraInfo.ClaveNomina, ModEnums.FieldType.SqlChar));
                Values.Add(new CLS_FieldValues(FieldName.TipoNomina, gMaestraInfo.TipoNomina, ModEnums.FieldType.SqlChar));
                Values.Add(new CLS_FieldValues(FieldName.PeriodicidadPago, gMaestraInfo.PeriodicidadPago, ModEnums.FieldType.SqlChar));
                // Dates with year 1900 or earlier, including a default DateTime whose Year is 1,
                // are left out of the field list entirely rather than sent as values.
                if (gMaestraInfo.FechaPago.Year > 1900)
                    Values.Add(new CLS_FieldValues(FieldName.FechaPago, gMaestraInfo.FechaPago.ToString(), ModEnums.FieldType.SqlDateTime));
                if (gMaestraInfo.FechaFacturacion.Year > 1900)
                    Values.Add(new CLS_FieldValues(FieldName.FechaFacturacion, gMaestraInfo.FechaFacturacion.ToString(), ModEnums.FieldType.SqlDateTime));
                Values.Add(new CLS_FieldValues(FieldName.CanceladoContabilizado, (gMaestraInfo.CanceladoContabilizado ? 1 : 0).ToString(), ModEnums.FieldType.SqlMoney));
                Values.Add(new CLS_FieldValues(FieldName.Descuento, gMaestraInfo.Descuento.ToString(), ModEnums.FieldType.SqlMoney));
                Values.Add(new CLS_FieldValues(FieldName.ISHPorcentaje, gMaestraInfo.ISHPorcentaje.ToString(), ModEnums.FieldType.SqlMoney));
                Values.Add(new CLS_FieldValues(FieldName.ISHImporte, gMaestraInfo.ISHImporte.ToString(), ModEnums.FieldType.SqlMoney));
                // Only this field is guarded against null, and null becomes an empty string; the
                // other string fields are passed as they are.
                Values.Add(new CLS_FieldValues(FieldName.LugarExpedicion, gMaestraInfo.LugarExpedicion != null ? gMaestraInfo.LugarExpedicion.ToString() : string.Empty, ModEnums.FieldType.SqlChar));

                /// Obtenemos el nombre de la tabla de encabezados del libro
                CLS_MAESTRA oMaestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                // The lookup runs after the list is built, so the field list is assembled even
                // when nothing ends up being written.
                HeaderTableName = oMaestra.GetHeaderTableName(BookName);

                // A null, empty or whitespace-only header table name skips the write and falls
                // through to return 0.
                if (!string.IsNullOrWhiteSpace(HeaderTableName))
                    return Functions.UpdateinBook(BookName, Values, null, gMaestraInfo.ID, ConnectionString);
            }
            return 0;
        }
        #endregion

        #region *** METODOS PROPIOS ***      
        /// <summary>
        /// Annual summary for one year and origin; it passes 900 as the extra last argument to
        /// SqlHelper, which the monthly queries omit.
        /// </summary>
        public DataTable GetResumenAnual(int Anio, string Origen)
        {
            System.Collections.Hashtable Params = new System.Collections.Hashtable();
            Params.Add("@Anio", Anio);
            Params.Add("@Origen", Origen);
            // gUsuario.Iniciales is read at call time, so the global user must be set before any
            // report method runs.
            Params.Add("@Iniciales", gUsuario.Iniciales);
            return SqlHelper.GetTableFromStoredProcedure("usp_RPT_AuditaNet_ResumenAnual", Params, CONFIG.SystemConnectionString, 900);
        }

        /// <summary>
        /// Same parameters as the annual summary plus FechaPago, which is forwarded as an unparsed
        /// string.
        /// </summary>
        public DataTable GetResumenAnualPagos(int Anio, string Origen, string FechaPago)
        {
            System.Collections.Hashtable Params = new System.Collections.Hashtable();
            Params.Add("@Anio", Anio);
            Params.Add("@Origen", Origen);
            Params.Add("@Iniciales", gUsuario.Iniciales);
            Params.Add("@FechaPago", FechaPago);
            return SqlHelper.GetTableFromStoredProcedure("usp_RPT_AuditaNet_ResumenAnualPagos", Params, CONFIG.SystemConnectionString, 900);
        }

        /// <summary>
        /// Identical parameter set to GetResumenAnualPagos; only the stored procedure name differs.
        /// </summary>
        public DataTable GetResumenAnualPagos2(int Anio, string Origen, string FechaPago)
        {
            System.Collections.Hashtable Params = new System.Collections.Hashtable();
            Params.Add("@Anio", Anio);
            Params.Add("@Origen", Origen);
            Params.Add("@Iniciales", gUsuario.Iniciales);
            Params.Add("@FechaPago", FechaPago);
            return SqlHelper.GetTableFromStoredProcedure("usp_RPT_AuditaNet_ResumenAnualPagos2", Params, CONFIG.SystemConnectionString, 900);
        }

        public DataTable GetResumenMensual(int Anio, int Mes, bool MostrarCancelados, string Origen)
        {
            System.Collections.Hashtable Params = new System.Collections.Hashtable();
            Params.Add("@Anio", Anio);
            Params.Add("@Mes", Mes);
            Params.Add("@Cancelados", (MostrarCancelados ? 1 : 0));
            Params.Add("@Origen", Origen);
            Params.Add("@Iniciales", gUsuario.Iniciales);
            return SqlHelper.GetTableFromStoredProcedure("usp_RPT_AuditaNet_ResumenMensual", Params, CONFIG.SystemConnectionString);
        }

        /// <summary>
        /// The procedure name is composed from NombreReporte; for example, "Cancelados" yields
        /// "USP_RPT_Cancelados", so the caller picks which procedure runs.
        /// </summary>
        public DataTable GetResumenMensualCancelados(int Anio, int Mes, string Origen, string NombreReporte)
        {
            System.Collections.Hashtable Params = new System.Collections.Hashtable();
            Params.Add("@Anio", Anio);
            Params.Add("@Mes", Mes);
            Params.Add("@Origen", Origen);
            Params.Add("@Iniciales", gUsuario.Iniciales);
            return SqlHelper.GetTableFromStoredProcedure(string.Format("USP_RPT_{0}", NombreReporte), Params, CONFIG.SystemConnectionString);
        }
        #endregion
    }
}
