/*
 * Reads stored values from a master document table whose physical name is resolved at run time,
 * and builds a daily listing of SAT vouchers. Each query method creates a CLS_MAESTRA with this
 * instance's connection string and asks it for the header table mapped to the "gMaestra" book. It
 * stores that name in HeaderTableName, then formats a SQL statement and runs it through SqlHelper.
 * Column names come from the FieldNames object created in the constructor. The connection string
 * defaults from CONFIG and can be replaced before any call. Failures reach the caller as a new
 * Exception that carries only the original message.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using Microsoft.VisualBasic.CompilerServices;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using System.Text.RegularExpressions;
namespace LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
{
    public partial class CLS_gMaestraDAL
    {
        /// <summary>
        /// Book key passed to GetHeaderTableName by every lookup below to find the physical header
        /// table.
        /// </summary>
        public const string m_BookName = "gMaestra";
        public const string m_BookNameOperacion = "gMaestraOperacion";
        public const string m_BookNameOperacionENC = "gOperacionENC";
        /// <summary>
        /// Overwritten by each query method before it builds its SQL, so it holds the table
        /// resolved by the most recent call. A null or empty value makes that method return null
        /// without querying.
        /// </summary>
        private string HeaderTableName;
        /// <summary>
        /// Stored as object and cast back to CLS_gMaestraInfo.FieldNames by FieldName. That object
        /// supplies the column names written into the SQL text.
        /// </summary>
        private object m_fieldName;
        private string m_ConnectionString;
        /// <summary>
        /// Reachable both directly and through ColumnasImpuestos. Nothing here assigns it, so it
        /// stays null until a caller sets a list.
        /// </summary>
        public List<string> m_ColumnasImpuestos;

        #region " Propiedades"

        public virtual string BookName
        {
            get
            {
                return m_BookName;
            }
        }

        public virtual string BookNameOperacion
        {
            get
            {
                return m_BookNameOperacion;
            }
        }
        public virtual string BookNameOperacionENC
        {
            get
            {
                return m_BookNameOperacionENC;
            }
        }


        /// <summary>
        /// Starts with an empty table name and the default field names. The connection string is
        /// copied from CONFIG only when that value is not null, empty or whitespace; otherwise it
        /// stays null until ConnectionString is set.
        /// </summary>
        public CLS_gMaestraDAL()
            : base()
        {
            HeaderTableName = string.Empty;
            m_fieldName = new CLS_gMaestraInfo.FieldNames();

            if (!string.IsNullOrWhiteSpace(CONFIG.SystemConnectionString)) ConnectionString = CONFIG.SystemConnectionString;


        }

        /// <summary>
        /// Passed to every CLS_MAESTRA and every SqlHelper call below, so it must be set before any
        /// query runs.
        /// </summary>
        public string ConnectionString
        {
            get
            {
                return m_ConnectionString;
            }
            set
            {
                m_ConnectionString = value;
            }
        }


        /// <summary>
        /// Performs an unchecked cast on each read, which succeeds because the constructor stores a
        /// FieldNames instance.
        /// </summary>
        public virtual CLS_gMaestraInfo.FieldNames FieldName
        {
            get
            {
                return (CLS_gMaestraInfo.FieldNames)this.m_fieldName;
            }
        }

        public List<string> ColumnasImpuestos
        {
            get
            {
                return m_ColumnasImpuestos;
            }
            set
            {
                m_ColumnasImpuestos = value;
            }
        }

        #endregion " Propiedades"

        /// <summary>
        /// DebuggerBrowsable(Never) hides each backing field from debugger windows so only the
        /// matching property shows. None of the methods below read these values.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private bool _IsMisatix;
        public bool IsMisatix { get => _IsMisatix; set => _IsMisatix = value; }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private List<GuardataBooks> _BooksList;
        public List<GuardataBooks> BooksList { get => _BooksList; set => _BooksList = value; }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdMaestra;
        public int IdMaestra { get => _IdMaestra; set => _IdMaestra = value; }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdComprobante;
        public int IdComprobante { get => _IdComprobante; set => _IdComprobante = value; }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdImpuestoTras;
        public int IdImpuestoTras { get => _IdImpuestoTras; set => _IdImpuestoTras = value; }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdImpuestoRet;
        public int IdImpuestoRet { get => _IdImpuestoRet; set => _IdImpuestoRet = value; }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdPago;
        public int IdPago { get => _IdPago; set => _IdPago = value; }

       

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdPagoDocto;
        public int IdPagoDocto { get => _IdPagoDocto; set => _IdPagoDocto = value; }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdPagoImpuesto;
        public int IdPagoImpuesto { get => _IdPagoImpuesto; set => _IdPagoImpuesto = value; }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdPagoTras;
        public int IdPagoTras { get => _IdPagoTras; set => _IdPagoTras = value; }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdPagoRet;
        public int IdPagoRet { get => _IdPagoRet; set => _IdPagoRet = value; }


        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdRecibo;
        public int IdRecibo { get => _IdRecibo; set => _IdRecibo = value; }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdBitacora;
        public int IdBitacora { get => _IdBitacora; set => _IdBitacora = value; }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdComercioExterior;
        public int IdComercioExterior { get => _IdComercioExterior; set => _IdComercioExterior = value; }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdComercioExteriorMercancia;
        public int IdComercioExteriorMercancia { get => _IdComercioExteriorMercancia; set => _IdComercioExteriorMercancia = value; }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdMercanciaDescripcionEspecifica;
        public int IdMercanciaDescripcionEspecifica { get => _IdMercanciaDescripcionEspecifica; set => _IdMercanciaDescripcionEspecifica = value; }


        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdImpuestoProducto;
        public int IdImpuestoProducto { get => _IdImpuestoProducto; set => _IdImpuestoProducto = value; }


        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdDetalleComprobante;
        public int IdDetalleComprobante { get => _IdDetalleComprobante; set => _IdDetalleComprobante = value; }


        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdFileAttach;
        public int IdFileAttach { get => _IdFileAttach; set => _IdFileAttach = value; }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdAddendanumOrden;
        public int IdAddendanumOrden { get => _IdAddendanumOrden; set => _IdAddendanumOrden = value; }


        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdValesDeDespensa;
        public int IdValesDeDespensa { get => _IdValesDeDespensa; set => _IdValesDeDespensa = value; }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _IdValesDeDespensaDET;
        public int IdValesDeDespensaDET { get => _IdValesDeDespensaDET; set => _IdValesDeDespensaDET = value; }



        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _Cve_ImpuestoProducto;
        public int Cve_ImpuestoProducto { get => _Cve_ImpuestoProducto; set => _Cve_ImpuestoProducto = value; }


        /// <summary>
        /// Doubles every single quote so the value can sit inside a T-SQL string literal, e.g. A'B
        /// becomes A''B. Null passes through as null, which string.Format then renders as empty
        /// text.
        /// </summary>
        private static string EscapeSqlLiteral(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Returns the XML column of the header row whose NUM_DOC equals gMaestraID. Because of
        /// NUM_DOC &gt; 0, an ID of zero or less matches nothing. A null or DBNull scalar comes
        /// back as an empty string, since DBNull.ToString() is empty. A null return means the book
        /// had no mapped header table.
        /// </summary>
        public string GetXML(int gMaestraID)
        {
            try
            {

                CLS_MAESTRA oCLS_MAESTRA = new CLS_MAESTRA
                {
                    ConnectionString = m_ConnectionString
                };


                this.HeaderTableName = oCLS_MAESTRA.GetHeaderTableName(BookName);


                if (!string.IsNullOrEmpty(this.HeaderTableName))
                {
                    string Sql;

                    // The placeholders are out of order: {0} is the table, {1} the ID and {2} the
                    // column. The int ID is written unquoted.
                    Sql = string.Format("SELECT {2} FROM {0} WHERE (NUM_DOC > 0) AND (NUM_DOC = {1}) ", this.HeaderTableName, gMaestraID, FieldName.XML);

                    object oResult = SqlHelper.ExecuteScalar(Sql, this.ConnectionString);
                    return (oResult != null) ? oResult.ToString() : string.Empty;
                }
            }
            catch (Exception ex)
            {
                // SetProjectError records the exception in the Visual Basic runtime's error state.
                // The new Exception keeps only the message, so callers cannot catch the original
                // exception type.
                ProjectData.SetProjectError(ex);
                Exception excepcion_a = ex;
                throw new Exception(excepcion_a.Message);
            }


            // Reached only when the header table name came back null or empty.
            return null;

        }

        public DataTable GetComprobantesSAT(DateTime DayDate, string Origenes,string Sellos)
        {
            try
            {
                StringBuilder Sql = new StringBuilder();
                CLS_MAESTRA oCLS_MAESTRA = new CLS_MAESTRA()
                {
                    ConnectionString = m_ConnectionString
                };
                // Physical name of the table joined as CP. It is written into the dynamic text
                // without quoting.
                string gComprobanteSATENCName = oCLS_MAESTRA.GetHeaderTableName("gComprobanteSATENC");
                DataTable oDataTable = new DataTable();

                Sql.AppendLine("DECLARE @SQL NVARCHAR(MAX) ");
                // Opens the @SQL literal. The column list ends with a trailing comma so that
                // either the optional seal columns or CP.SATNOCERTIFICADOSAT can follow and the
                // list stays valid.
                Sql.AppendLine("SET @SQL=N'SELECT GM.ORIGENSAT,GM.TIPOCOMPROBANTESAT,");
                Sql.AppendLine("CP.SERIESAT,CP.FOLIOSAT,CP.UUIDSAT,GM.FECHAPAGOSAT,GM.FECHAFACTURACIONSAT,GM.FECHATIMBRADOSAT,");
                Sql.AppendLine("CP.DESCUENTOSAT,CP.IVASAT,CP.SUBTOTALSAT,CP.TOTALSAT ,");
                Sql.AppendLine("GM.ISHPORCENTAJESAT,GM.ISHIMPORTESAT,GM.MONTOPAGOSAT,GM.MONEDASAT,GM.TIPOCAMBIOSAT,");
                Sql.AppendLine("CP.EMISORRFCSAT,CP.EMISORRAZONSOCIALSAT,CP.EMISORNOEXTERIORSAT,CP.EMISORCALLESAT,CP.EMISORCODIGOPOSTALSAT,");
                Sql.AppendLine("CP.EMISORCOLONIASAT,CP.EMISORESTADOSAT,CP.EMISORMUNICIPIOSAT,CP.EMISORPAISSAT,");
                Sql.AppendLine("CP.RECEPTORRFCSAT,CP.RECEPTORRAZONSOCIALSAT,CP.RECEPTORNOEXTERIORSAT,CP.RECEPTORCALLESAT,");
                Sql.AppendLine("CP.RECEPTORCODIGOPOSTALSAT,CP.RECEPTORCOLONIASAT,CP.RECEPTORESTADOSAT,CP.RECEPTORMUNICIPIOSAT,CP.RECEPTORPAISSAT,");
                Sql.AppendLine("GM.VERSIONSAT,GM.METODODEPAGOSAT,CP.CONDICIONESDEPAGOSAT,CP.FORMADEPAGOSAT,");
                Sql.AppendLine("GM.MESSAT,GM.ANIOSAT,");
                Sql.AppendLine("CP.CFDIRELACIONADOUUIDSAT,CP.TIPORELACIONSAT,CP.RECEPTORRESIDENCIAFISCALSAT,");
                Sql.AppendLine("CP.RECEPTORNUMREGIDTRIBSAT,CP.RECEPTORUSOCFDISAT,CP.CANTIDADCONLETRASAT,");
                Sql.AppendLine("GM.INFORMACIONSAT,GM.CLAVENOMINASAT,GM.TIPONOMINASAT,GM.PERIODICIDADPAGOSAT,GM.ACUSECANCELADOSAT,'");
                // Sellos is compared in the outer batch, not inside @SQL, so one level of quote
                // escaping suffices. Any value that does not equal S under the server's collation
                // leaves the seal columns out.
                Sql.AppendLine(string.Format("IF ('{0}'='S') BEGIN ", EscapeSqlLiteral(Sellos)));
                Sql.AppendLine("SET @SQL=@SQL +'CP.SELLOCFDSAT,CP.SATSELLOSAT,' ");
                Sql.AppendLine("END ");
                // This literal stays open across the JOIN and WHERE text. It is closed by the
                // quote after ORDER BY GM.FECHAFACTURACIONSAT, just before EXEC.
                Sql.AppendLine("SET @SQL = @SQL + 'CP.SATNOCERTIFICADOSAT FROM GMAESTRASAT GM ");
                Sql.AppendFormat("LEFT OUTER JOIN {0} CP ON GM.NUM_DOC=CP.IDGMAESTRASAT ", gComprobanteSATENCName);
                // Only the Day, Month and Year of DayDate are used, so its time of day has no
                // effect. Applying DATEPART to the column matches every time within that day.
                Sql.AppendLine(string.Format(" WHERE DATEPART (DAY,GM.FECHAFACTURACIONSAT) = {0} AND DATEPART (MONTH,GM.FECHAFACTURACIONSAT) = {1} AND DATEPART (YEAR,GM.FECHAFACTURACIONSAT) = {2} ",
                    DayDate.Date.Day, DayDate.Date.Month, DayDate.Date.Year));
                // Origenes is escaped twice because it passes through two literals: the outer SET
                // statement and the string inside @SQL. For example, A'B becomes A''''B in the
                // batch, A''B in @SQL, and A'B when EXEC runs. The ''' runs around {0} close and
                // reopen the outer literal, so @SQL reads UTILFN_SPLIT('value',','). Rows whose
                // CANCELADOSAT is 1 are dropped, and NULL counts as 0.
                Sql.AppendLine(string.Format(" AND GM.ORIGENSAT IN (SELECT [VALUE] FROM UTILFN_SPLIT('''+'{0}'+''','','')) AND ISNULL(GM.CANCELADOSAT,0)<>1 ORDER BY GM.FECHAFACTURACIONSAT' ", EscapeSqlLiteral(EscapeSqlLiteral(Origenes))));
                Sql.AppendLine("EXEC (@SQL)");

                // The DataTable holds whatever the final EXEC returns. Its columns depend on
                // Sellos.
                oDataTable = SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString);
                return oDataTable;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception excepcion_c = ex;
                throw new Exception(excepcion_c.Message);
            }
        }


        /// <summary>
        /// Finds the XML by UUID instead of document number. A value longer than 36 characters
        /// loses a trailing hyphen plus 1 to 5 digits. For example, a 36-character UUID followed by
        /// -12 (39 characters) becomes the bare UUID, while a longer digit suffix or any other tail
        /// is kept. A null UUID throws on Length and surfaces as a plain Exception.
        /// </summary>
        public string GetGenericXML(string gMaestraUUID)
        {
            try
            {

                CLS_MAESTRA oCLS_MAESTRA = new CLS_MAESTRA
                {
                    ConnectionString = m_ConnectionString
                };

                this.HeaderTableName = oCLS_MAESTRA.GetHeaderTableName(BookName);


                if (!string.IsNullOrEmpty(this.HeaderTableName))
                {
                    //Se eliminan los últimos caracteres si es necesario
                    if(gMaestraUUID.Length>36) gMaestraUUID = Regex.Replace(gMaestraUUID, @"-[0-9]{1,5}$", "");

                    string Sql;

                    // The placeholders are {0} table, {1} the escaped UUID, {2} the XML column and
                    // {3} the UUID column.
                    Sql = string.Format("SELECT {2} FROM {0} WHERE (NUM_DOC > 0) AND ({3} = '{1}') ", this.HeaderTableName, EscapeSqlLiteral(gMaestraUUID), FieldName.XML, FieldName.uuid);

                    object oResult = SqlHelper.ExecuteScalar(Sql, this.ConnectionString);
                    return (oResult != null) ? oResult.ToString() : string.Empty;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception excepcion_a = ex;
                throw new Exception(excepcion_a.Message);
            }


            return null;
        }

        /// <summary>
        /// Same lookup as GetGenericXML but without suffix trimming, so UUID must match the stored
        /// value as the column's collation compares it. A null UUID is formatted as empty text and
        /// compared with ''.
        /// </summary>
        public string GetXML(string UUID)
        {
            try
            {

                CLS_MAESTRA oCLS_MAESTRA = new CLS_MAESTRA
                {
                    ConnectionString = m_ConnectionString
                };


                this.HeaderTableName = oCLS_MAESTRA.GetHeaderTableName(BookName);


                if (!string.IsNullOrEmpty(this.HeaderTableName))
                {
                    string Sql;

                    Sql = string.Format("SELECT {0} FROM {1} WHERE (NUM_DOC > 0) AND ({2} = '{3}') ", FieldName.XML, this.HeaderTableName, FieldName.uuid, EscapeSqlLiteral(UUID));

                    object oResult = SqlHelper.ExecuteScalar(Sql, this.ConnectionString);
                    return (oResult != null) ? oResult.ToString() : string.Empty;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception excepcion_a = ex;
                throw new Exception(excepcion_a.Message);
            }


            return null;

        }

        /// <summary>
        /// Reads the cancellation acknowledgement by document number. The scalar is converted with
        /// Conversions.ToString rather than with the null check used by GetXML.
        /// </summary>
        public string GetAcuseCancelado(int gMaestraID)
        {
            try
            {

                CLS_MAESTRA oCLS_MAESTRA = new CLS_MAESTRA
                {
                    ConnectionString = m_ConnectionString
                };


                this.HeaderTableName = oCLS_MAESTRA.GetHeaderTableName(BookName);


                if (!string.IsNullOrEmpty(this.HeaderTableName))
                {
                    string Sql;

                    Sql = string.Format("SELECT {2} FROM {0} WHERE (NUM_DOC > 0) AND (NUM_DOC = {1}) ", this.HeaderTableName, gMaestraID, FieldName.AcuseCancelado);

                    return Conversions.ToString(SqlHelper.ExecuteScalar(Sql, this.ConnectionString));
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception excepcion_a = ex;
                throw new Exception(excepcion_a.Message);
            }


            return null;

        }

        /// <summary>
        /// Reverses the UUID lookups: returns the UUID of the row whose ID column equals ID,
        /// compared as quoted text.
        /// </summary>
        public string GetUUIDByID(string ID)
        {
            try
            {

                CLS_MAESTRA oCLS_MAESTRA = new CLS_MAESTRA
                {
                    ConnectionString = m_ConnectionString
                };


                this.HeaderTableName = oCLS_MAESTRA.GetHeaderTableName(BookName);


                if (!string.IsNullOrEmpty(this.HeaderTableName))
                {
                    string Sql;

                    Sql = string.Format("SELECT {0} FROM {1} WHERE (NUM_DOC > 0) AND ({2} = '{3}') ", FieldName.uuid, this.HeaderTableName, FieldName.ID, EscapeSqlLiteral(ID));

                    object oResult = SqlHelper.ExecuteScalar(Sql, this.ConnectionString);
                    return (oResult != null) ? oResult.ToString() : string.Empty;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception excepcion_a = ex;
                throw new Exception(excepcion_a.Message);
            }


            return null;

        }


        /// <summary>
        /// TOP 1 keeps a single value when several rows share the UUID. ISNULL turns a NULL
        /// acknowledgement into an empty string before conversion.
        /// </summary>
        public string GetAcuseCancelado(string UUID)
        {
            try
            {

                CLS_MAESTRA oCLS_MAESTRA = new CLS_MAESTRA
                {
                    ConnectionString = m_ConnectionString
                };


                this.HeaderTableName = oCLS_MAESTRA.GetHeaderTableName(BookName);


                if (!string.IsNullOrEmpty(this.HeaderTableName))
                {
                    string Sql;
                    Sql = string.Format("SELECT TOP 1 ISNULL({0},'') FROM {1} WHERE (NUM_DOC > 0) AND ({2} = '{3}') ", FieldName.AcuseCancelado, this.HeaderTableName, FieldName.uuid, EscapeSqlLiteral(UUID));

                    return Conversions.ToString(SqlHelper.ExecuteScalar(Sql, this.ConnectionString));
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception excepcion_a = ex;
                throw new Exception(excepcion_a.Message);
            }


            return null;

        }

        /// <summary>
        /// Same as GetXML(int) but takes the column name from the supplied FieldNames instead of
        /// this instance's FieldName. The table still comes from this instance's book.
        /// </summary>
        public string GetXML(int gMaestraID, CLS_gMaestraInfo.FieldNames fieldName)
        {
            try
            {

                CLS_MAESTRA oCLS_MAESTRA = new CLS_MAESTRA
                {
                    ConnectionString = m_ConnectionString
                };


                this.HeaderTableName = oCLS_MAESTRA.GetHeaderTableName(BookName);


                if (!string.IsNullOrEmpty(this.HeaderTableName))
                {
                    string Sql;

                    // fieldName is dereferenced while building the SQL, so passing null throws
                    // inside the try and surfaces as a plain Exception.
                    Sql = string.Format("SELECT {2} FROM {0} WHERE (NUM_DOC > 0) AND (NUM_DOC = {1}) ", this.HeaderTableName, gMaestraID, fieldName.XML);

                    return Conversions.ToString(SqlHelper.ExecuteScalar(Sql, this.ConnectionString));
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception excepcion_a = ex;
                throw new Exception(excepcion_a.Message);
            }


            return null;

        }

    }
}
