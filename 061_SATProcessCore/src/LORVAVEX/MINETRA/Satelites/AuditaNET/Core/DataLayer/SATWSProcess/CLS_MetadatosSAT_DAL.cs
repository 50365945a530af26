/*
 * Reads and writes the header table of the gMetadatosSAT book and compares its rows with the
 * gMaestraSAT table. The instance connection string decides the database, and setting it resolves
 * HeaderTableName through CLS_MAESTRA. Most read methods depend on that name. Inserts and updates
 * go through the eBOOK Functions helpers using field/value lists. Reads go through SqlHelper,
 * returning DataTables, counts, UUID lists or entity lists built by GetEntityObject(DataRow).
 * Delete negates NUM_DOC, and many queries keep only NUM_DOC > 0 rows. Several methods take their
 * own connection string or look up the table name again, independent of the instance state.
 */
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.DataAccess;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.SATWSProcess;
using SATProcessCore.Properties;
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    /// <summary>
    /// Holds one connection string and the header table name resolved from it; the public methods
    /// build SQL text per call, so an instance carries no other state between calls.
    /// </summary>
    public class CLS_MetadatosSAT_DAL
    {
        /// <summary>
        /// Rebuilt whenever the connection string is set, so the table lookup and the queries use
        /// the same database.
        /// </summary>
        CLS_MAESTRA MaestraDal;

        /// <summary>
        /// Book key passed to GetHeaderTableName and to the eBOOK insert and update helpers; the
        /// physical table name comes from that lookup, not from this constant.
        /// </summary>
        public const string BookName = "gMetadatosSAT";

        private string _ConnectionString;

        public string ConnectionString
        {
            get { return _ConnectionString; }
            // Setting a new connection string also re-resolves HeaderTableName against the new
            // database. Changing the database later therefore needs no other call to keep the two
            // in step.
            set
            {
                _ConnectionString = value;
                MaestraDal = new CLS_MAESTRA() { ConnectionString = _ConnectionString };
                // Runs on every assignment, so each set costs one lookup round trip.
                HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
            }
        }

        /// <summary>
        /// Empty until a lookup succeeds. GetEntityObject(int), Insert and Update check it and
        /// return null or 0 while it is empty. Methods that splice it straight into SQL do not
        /// check it.
        /// </summary>
        public string HeaderTableName = string.Empty;
        /// <summary>
        /// Passed as the timeout argument to the SqlHelper calls that accept one; calls that omit
        /// it use whatever default SqlHelper applies.
        /// </summary>
        readonly int CommandTimeOut = 900;

        /// <summary>
        /// An empty, null or whitespace argument falls back to
        /// PROCNASA.GLOBAL.CONFIG.SystemConnectionString, so a parameterless instance still points
        /// at a database.
        /// </summary>
        public CLS_MetadatosSAT_DAL(string ConnectionString = "")
        {
            if (string.IsNullOrWhiteSpace(ConnectionString))
            {
                // Writes the backing field directly, so the property setter's lookup does not run
                // here; the two lines below repeat that lookup once.
                _ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            }
            else
            {
                _ConnectionString = ConnectionString;
            }
            // Reads the property, which by now returns the field chosen above.
            MaestraDal = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
            HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
        }

        /// <summary>
        /// Doubles each single quote so the value stays inside a quoted SQL literal. For example,
        /// A'B becomes A''B. A null input gives null, and concatenating null into the query leaves
        /// an empty literal ''.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Looks up one row by NUM_DOC. It returns null when the header table is unknown or no row
        /// matches. Because Delete negates NUM_DOC, a deleted row is not found by its original
        /// positive Id.
        /// </summary>
        public CLS_MetadatoSAT_Info GetEntityObject(int Id)
        {
            if (!string.IsNullOrEmpty(HeaderTableName))
            {
                // Id is an int, so the formatted text is only digits and an optional minus sign;
                // only the first row returned is used.
                DataTable Data = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC = {1};", HeaderTableName, Id), ConnectionString, CommandTimeOut);
                if (Data != null && Data.Rows.Count > 0)
                {
                    return GetEntityObject(Data.Rows[0]);
                }
            }
            // Null covers both an empty HeaderTableName and a lookup with no match; callers cannot
            // tell which.
            return null;
        }

        /// <summary>
        /// Copies each column into CLS_MetadatoSAT_Info and leaves a property at its default when
        /// the column is DBNull. The row must contain every column named here; the DataRow indexer
        /// throws for a column that is absent.
        /// </summary>
        public CLS_MetadatoSAT_Info GetEntityObject(DataRow row)
        {
            if (row != null)
            {
                CLS_MetadatoSAT_Info NewMetadato = new CLS_MetadatoSAT_Info();
                // Convert.ToInt32 accepts any numeric column type here, so a decimal or bigint
                // NUM_DOC also converts, provided it fits in Int32.
                if (row["NUM_DOC"] != DBNull.Value)
                {
                    NewMetadato.Id = Convert.ToInt32(row["NUM_DOC"]);
                }
                if (row["UUID"] != DBNull.Value)
                {
                    NewMetadato.UUID = row["UUID"].ToString();
                }
                if (row["RFCEmisor"] != DBNull.Value)
                {
                    NewMetadato.RFCEmisor = row["RFCEmisor"].ToString();
                }
                if (row["NombreEmisor"] != DBNull.Value)
                {
                    NewMetadato.NombreEmisor = row["NombreEmisor"].ToString();
                }
                if (row["RfcReceptor"] != DBNull.Value)
                {
                    NewMetadato.RfcReceptor = row["RfcReceptor"].ToString();
                }
                if (row["NombreReceptor"] != DBNull.Value)
                {
                    NewMetadato.NombreReceptor = row["NombreReceptor"].ToString();
                }
                if (row["RfcPac"] != DBNull.Value)
                {
                    NewMetadato.RfcPac = row["RfcPac"].ToString();
                }
                if (row["FechaCertificacionSat"] != DBNull.Value)
                {
                    NewMetadato.FechaCertificacion = Convert.ToDateTime(row["FechaCertificacionSat"]);
                }
                if (row["FechaEmision"] != DBNull.Value)
                {
                    NewMetadato.FechaEmision = Convert.ToDateTime(row["FechaEmision"]);
                }
                if (row["Monto"] != DBNull.Value)
                {
                    NewMetadato.Monto = row["Monto"].ToString();
                }
                if (row["EfectoComprobante"] != DBNull.Value)
                {
                    NewMetadato.EfectoComprobante = row["EfectoComprobante"].ToString();
                }
                if (row["Estatus"] != DBNull.Value)
                {
                    NewMetadato.Estatus = row["Estatus"].ToString();
                }
                if (row["FechaCancelacion"] != DBNull.Value)
                {
                    // Unlike the two dates above, this value goes through ToString before
                    // conversion, so it is parsed as text under the current culture.
                    NewMetadato.FechaCancelacion = Convert.ToDateTime(row["FechaCancelacion"].ToString());
                }
                return NewMetadato;
            }
            // Only reached when row is null. The Spanish text is passed as the exception's
            // constructor argument.
            throw new ArgumentNullException("El Valor del registro especificado está vacio.");
        }

        /// <summary>
        /// Builds the column list from the entity and hands it to InsertinBook. The helper's result
        /// is returned as is. A null entity or an unknown header table returns 0 without touching
        /// the database.
        /// </summary>
        public int Insert(CLS_MetadatoSAT_Info MetadatoSAT)
        {
            try
            {
                if (MetadatoSAT 
                    != null)
                {
                    // The column names must match the book's fields. Dates are written with
                    // DateTime.ToString, so their text follows the current culture. The FechaHora
                    // tag marks a field as a date-time for the eBOOK helper.
                    List<CLS_FieldValues> FieldValues = new List<CLS_FieldValues>()
                    {
                         new CLS_FieldValues("UUID",MetadatoSAT.UUID)
                        ,new CLS_FieldValues("RFCEmisor",MetadatoSAT.RFCEmisor)
                        ,new CLS_FieldValues("NombreEmisor",MetadatoSAT.NombreEmisor)
                        ,new CLS_FieldValues("RfcReceptor",MetadatoSAT.RfcReceptor)
                        ,new CLS_FieldValues("NombreReceptor",MetadatoSAT.NombreReceptor)
                        ,new CLS_FieldValues("RfcPac",MetadatoSAT.RfcPac)
                        ,new CLS_FieldValues("FechaCertificacionSat",MetadatoSAT.FechaCertificacion.ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FechaHora)
                        ,new CLS_FieldValues("FechaEmision",MetadatoSAT.FechaEmision.ToString().Trim(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FechaHora)
                        ,new CLS_FieldValues("Monto",MetadatoSAT.Monto)
                        ,new CLS_FieldValues("EfectoComprobante",MetadatoSAT.EfectoComprobante)
                        ,new CLS_FieldValues("Estatus",MetadatoSAT.Estatus)
                        ,new CLS_FieldValues("FechaCancelacion",MetadatoSAT.FechaCancelacion.ToString())
                    };

                    // The list is built before this check, so an unknown table only costs the
                    // allocation.
                    if(!string.IsNullOrEmpty(HeaderTableName))
                    {
                        return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, FieldValues, null, ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                // Callers receive a plain Exception carrying only the message text; the original
                // exception type and stack trace are not attached.
                throw new Exception(ex.Message);
            }
            // Also returned when the entity is null, so 0 means nothing was written.
            return 0;
        }

        /// <summary>
        /// Same column list as Insert; the row to change is chosen by MetadatoSAT.Id. Returns
        /// UpdateinBook's result, or 0 when the entity is null or the table is unknown.
        /// </summary>
        public int Update(CLS_MetadatoSAT_Info MetadatoSAT)
        {
            try
            {
                if (MetadatoSAT != null)
                {
                    List<CLS_FieldValues> FieldValues = new List<CLS_FieldValues>()
                    {
                         new CLS_FieldValues("UUID",MetadatoSAT.UUID)
                        ,new CLS_FieldValues("RFCEmisor",MetadatoSAT.RFCEmisor)
                        ,new CLS_FieldValues("NombreEmisor",MetadatoSAT.NombreEmisor)
                        ,new CLS_FieldValues("RfcReceptor",MetadatoSAT.RfcReceptor)
                        ,new CLS_FieldValues("NombreReceptor",MetadatoSAT.NombreReceptor)
                        ,new CLS_FieldValues("RfcPac",MetadatoSAT.RfcPac)
                        ,new CLS_FieldValues("FechaCertificacionSat",MetadatoSAT.FechaCertificacion.ToString())
                        ,new CLS_FieldValues("FechaEmision",MetadatoSAT.FechaEmision.ToString().Trim(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FechaHora)
                        ,new CLS_FieldValues("Monto",MetadatoSAT.Monto)
                        ,new CLS_FieldValues("EfectoComprobante",MetadatoSAT.EfectoComprobante)
                        ,new CLS_FieldValues("Estatus",MetadatoSAT.Estatus)
                        ,new CLS_FieldValues("FechaCancelacion",MetadatoSAT.FechaCancelacion.ToString())
                    };
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        // Id must hold the positive NUM_DOC of a live row; an Id read back after
                        // Delete would be negative.
                        return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, FieldValues, null, MetadatoSAT.Id, ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {

                throw new Exception(ex.Message);
            }
            // Zero here means the update was not attempted.
            return 0;
        }

        /// <summary>
        /// Soft delete: the row stays in the table but its NUM_DOC turns negative. For example, 42
        /// becomes -42. Queries that filter NUM_DOC &gt; 0 then skip it. Running it twice with 42
        /// finds nothing the second time, because the row now holds -42.
        /// </summary>
        public int Delete(int Id)
        {
            // Uses HeaderTableName without checking it, so an empty name produces invalid SQL and
            // the error comes from the database.
            return Convert.ToInt32(SqlHelper.ExecuteNonQuery(string.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id), ConnectionString));
        }

        /// <summary>
        /// Counts metadata rows whose UUID also appears in gMaestraSAT, split by OrigenSAT. Both
        /// sides must be live (NUM_DOC &gt; 0). TipoComprobante 0 selects Clientes, 1 selects
        /// Proveedores, and any other value throws before any query runs.
        /// </summary>
        public int GetCountImportedMetadata(DateTime FechaInicial, DateTime FechaFinal, int TipoComprobante)
        {
            try
            {
                // Resolves both table names on each call rather than using HeaderTableName.
                CLS_MAESTRA Maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                string EbookMetadata = Maestra.GetHeaderTableName(BookName);
                string EbookMaestraSAT = Maestra.GetHeaderTableName("gMaestraSAT");

                // The NUM_DOC conditions sit in the ON clause; with an INNER JOIN this filters the
                // same as putting them in WHERE. The trailing WHERE is completed by the switch
                // below.
                string Query = "SELECT COUNT(M.UUID) AS REGISTROS FROM " + EbookMetadata + " AS M INNER JOIN " + EbookMaestraSAT + " AS MA ON M.UUID = MA.UUIDSAT AND M.NUM_DOC > 0 AND MA.NUM_DOC > 0 WHERE ";

                // The thrown exception is caught below and rethrown with the method name as
                // prefix.
                switch (TipoComprobante)
                {
                    case 0: Query += "MA.OrigenSAT = 'Clientes' "; break;
                    case 1: Query += "MA.OrigenSAT = 'Proveedores' "; break;
                    default: throw new Exception("Tipo de comprobante no valido.");
                }

                // BETWEEN includes both ends. The dates are written in the sortable "s" format,
                // so the text does not depend on the current culture.
                Query += string.Format("AND M.FechaEmision BETWEEN '{0}' AND '{1}'", FechaInicial.ToString("s"), FechaFinal.ToString("s"));

                DataTable Data = SqlHelper.ExecuteDatatable(Query, ConnectionString);

                // COUNT with no GROUP BY always yields exactly one row, so Rows[0] exists even
                // when nothing matches; the value is then 0.
                return Convert.ToInt32(Data.Rows[0]["REGISTROS"]);
            }
            catch (Exception ex)
            {
                throw new Exception("GetCountImportedMetadata: " + ex.Message);
            }
        }

        /// <summary>
        /// Connection string of the project's eBook database, from its row in the corporate
        /// database (DBPROJECTS).
        /// </summary>
        public String getConnectionMinetraCorp(Int32 projectID) {
            try {
                // The project ID is passed as a parameter, not spliced into the text. When no
                // project row exists, Rows[0] throws, and the catch below rewraps it with the
                // method name.
                var table = SqlHelper.ExecuteDatatable("SELECT * FROM DBPROJECTS WHERE PROJECTID = @projectID", new System.Collections.Hashtable { { "@projectID", projectID } }, LORVAVEX.EVRERA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, 999);

                var bl = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                // The row is turned into a project object by GetEntityObjectDecrypt, and its Ebook
                // server, user, password and database feed the connection string builder.
                var projectInfo = bl.GetEntityObjectDecrypt(table.Rows[0]);
                return SqlHelper.BuildSQLConnectionString(projectInfo.EbookServer, projectInfo.EbookUser, projectInfo.EbookPassword, projectInfo.EbookDatabase);
            }
            catch (Exception ex) {
                throw new Exception("getConnectionMinetraCorp: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns UUID, FechaEmision and FechaCancelacion of rows issued by rfc whose Estatus is
        /// 0, with FechaEmision inside the range inclusive at both ends. A null rfc fails on Trim,
        /// and the catch wraps it with the original as inner exception.
        /// </summary>
        public DataTable GetCanceledEmited(DateTime initialDate, DateTime finalDate, string rfc)
        {
            try
            {
                StringBuilder builder = new StringBuilder();
                builder.AppendLine("SELECT");
                builder.AppendLine("UUID");
                builder.AppendLine(",FechaEmision");
                builder.AppendLine(",FechaCancelacion");
                builder.AppendLine("FROM " + HeaderTableName);
                builder.AppendLine("WHERE ");
                // Estatus is compared with the number 0, so the stored column must convert to a
                // number for this comparison to succeed.
                builder.AppendLine("Estatus = 0");
                // The rfc is trimmed before escaping, but the RFCEmisor column is compared as
                // stored, untrimmed.
                builder.AppendLine("AND RFCEmisor = '" + EscapeSql(rfc.Trim()) + "'");
                builder.AppendLine("AND FechaEmision BETWEEN");
                // Seconds precision: a finalDate of 23:59:59.900 becomes 23:59:59, so rows in that
                // last fraction of a second fall outside BETWEEN.
                builder.AppendLine(string.Format("'{0:yyyy-MM-dd HH:mm:ss}' AND '{1:yyyy-MM-dd HH:mm:ss}'", initialDate, finalDate));


                return SqlHelper.ExecuteDatatable(builder.ToString(), ConnectionString, CommandTimeOut);
            }
            catch (Exception ex)
            {
                throw new Exception("GetCanceledReceived: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Same columns and date rule as GetCanceledEmited, for rows received by rfc.
        /// </summary>
        public DataTable GetCanceledReceived(DateTime initialDate, DateTime finalDate, string rfc)
        {
            try
            {
                StringBuilder builder = new StringBuilder();
                builder.AppendLine("SELECT");
                builder.AppendLine("UUID");
                builder.AppendLine(",FechaEmision");
                builder.AppendLine(",FechaCancelacion");
                builder.AppendLine("FROM " + HeaderTableName);
                builder.AppendLine("WHERE ");
                builder.AppendLine("Estatus = 0");
                builder.AppendLine("AND RfcReceptor = '" + EscapeSql(rfc.Trim()) + "'");
                // Excludes rows the company issued to itself, so such a row is reported by
                // GetCanceledEmited and not also here.
                builder.AppendLine("AND RFCEmisor <> '" + EscapeSql(rfc.Trim()) + "'");
                builder.AppendLine("AND FechaEmision BETWEEN");
                builder.AppendLine(string.Format("'{0:yyyy-MM-dd HH:mm:ss}' AND '{1:yyyy-MM-dd HH:mm:ss}'", initialDate, finalDate));

                return SqlHelper.ExecuteDatatable(builder.ToString(), ConnectionString, CommandTimeOut);
            }
            catch (Exception ex)
            {
                throw new Exception("GetCanceledReceived: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Earliest FechaFacturacionSAT in gMaestraSAT, or DateTime.MinValue when there is none.
        /// The table name is literal here, not looked up from a book.
        /// </summary>
        public DateTime GetFirstInvoice()
        {
            try
            {
                // MIN without GROUP BY returns one row even on an empty table, holding NULL, so
                // TOP 1 does not change the result.
                DataTable Data = SqlHelper.ExecuteDatatable("SELECT TOP 1 MIN(FechaFacturacionSAT) as FechaFacturacionSAT FROM gMaestraSAT;", ConnectionString, 900);

                if (Data != null && Data.Rows.Count > 0)
                {
                    // A NULL comes back as DBNull, whose ToString is empty, so an empty table maps
                    // to DateTime.MinValue instead of failing in Convert.ToDateTime.
                    return string.IsNullOrWhiteSpace(Data.Rows[0]["FechaFacturacionSAT"].ToString()) ? DateTime.MinValue : Convert.ToDateTime(Data.Rows[0]["FechaFacturacionSAT"].ToString());
                }
                return DateTime.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception("GetFirstInvoice: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Same steps as getConnectionMinetraCorp, but against the corporate connection string in
        /// PROCNASA.GLOBAL.CONFIG_CORP.
        /// </summary>
        public string getConnectionConsoftCorp(int projectID)
        {
            try
            {
                // projectID is an int, so the formatted text holds only digits and an optional
                // sign.
                DataTable dtable_proj = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM DBPROJECTS WHERE PROJECTID={0}", projectID), PROCNASA.GLOBAL.CONFIG_CORP.DbConsoftConnectionString, 999);

                CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo _project_ = new CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetEntityObjectDecrypt(dtable_proj.Rows[0]);

                return SqlHelper.BuildSQLConnectionString(_project_.EbookServer, _project_.EbookUser, _project_.EbookPassword, _project_.EbookDatabase);

            }
            catch (Exception ex)
            {
                throw new Exception("getConnectionConsoftCorp: " + ex.Message);
            }

        }

        /// <summary>
        /// Loads full entities for a day range from the database given by builderconnection. That
        /// string is used both to find the table and to run the query, so the instance connection
        /// plays no part. Throws when the book has no header table there.
        /// </summary>
        public List<CLS_MetadatoSAT_Info> GetEntityObjectByRankandproject(DateTime InitialDate, DateTime FinalDate, string builderconnection)
        {
            try
            {
                List<CLS_MetadatoSAT_Info> MetadatosList = new List<CLS_MetadatoSAT_Info>();
                CLS_MAESTRA Maestra = new CLS_MAESTRA()
                {
                    ConnectionString = builderconnection
                };
                // Any empty result from the lookup leads to the exception in the else branch,
                // which the catch rewraps.
                string TableName = Maestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(TableName))
                {
                    // The bounds form a half-open range over whole days, with time parts dropped.
                    // For example, InitialDate of day 5 at 14:00 and FinalDate of day 7 at 09:00
                    // give FechaEmision >= day 5 00:00 and < day 8 00:00, so all of days 5 to 7
                    // are included. Rows without Monto and soft-deleted rows are left out.
                    string Consulta = string.Format("SELECT * FROM {0} WHERE {1}>='{2}' AND {1}<'{3}' AND NUM_DOC>0 AND {4} is not null"
                        , TableName
                        , "FechaEmision"
                        , InitialDate.ToString("yyyy-MM-dd")
                        , FinalDate.AddDays(1).ToString("yyyy-MM-dd")
                        , "Monto");

                    // Called without a timeout argument, unlike the instance-connection variant
                    // below.
                    DataTable Data = SqlHelper.ExecuteDatatable(Consulta, builderconnection);
                    if (Data != null && Data.Rows.Count > 0)
                    {
                        foreach (DataRow row in Data.Rows)
                        {
                            MetadatosList.Add(GetEntityObject(row));
                        }
                    }
                    return MetadatosList;
                }
                else
                {
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same query and day rule as GetEntityObjectByRankandproject, run on the instance
        /// connection with CommandTimeOut. The error prefix names GetEntityObjectByRank, as the
        /// other two range methods do.
        /// </summary>
        public List<CLS_MetadatoSAT_Info> GetEntityObjectByRankFechas( DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                List<CLS_MetadatoSAT_Info> MetadatosList = new List<CLS_MetadatoSAT_Info>();
                CLS_MAESTRA Maestra = new CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString
                };
                string TableName = Maestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    string Consulta = string.Format("SELECT * FROM {0} WHERE {1}>='{2}' AND {1}<'{3}' AND NUM_DOC>0 AND {4} is not null"
                        , TableName
                        , "FechaEmision"
                        , InitialDate.ToString("yyyy-MM-dd")
                        , FinalDate.AddDays(1).ToString("yyyy-MM-dd")
                        , "Monto");

                    // Each row goes through GetEntityObject(DataRow), so every selected column it
                    // reads must exist in the table.
                    DataTable Data = SqlHelper.ExecuteDatatable(Consulta, ConnectionString, CommandTimeOut);
                    if (Data != null && Data.Rows.Count > 0)
                    {
                        foreach (DataRow row in Data.Rows)
                        {
                            MetadatosList.Add(GetEntityObject(row));
                        }
                    }
                    return MetadatosList;
                }
                else
                {
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds per-day counts for the company: one Emitidos entry per day, then one Recibidos
        /// entry per day. All entries are marked Existente with IdSolicitud 0. For a three-day
        /// range the list holds six entries, the three emitted days first in date order. When the
        /// fetch returns no rows at all, the list is empty rather than filled with zero counts.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRank(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                CLS_MAESTRA Maestra = new CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString
                };
                string nameTable = Maestra.GetHeaderTableName(BookName);
                List<CLS_SatCfdiDiarioInfo> list = new List<CLS_SatCfdiDiarioInfo>();
                // The company record supplies the RFC used to split rows into emitted and
                // received.
                CLS_CompaniaInfo Company = new CLS_CompaniaBAL() { ConnectionString = ConnectionString }.GetCompaniaInfo();

                if (!string.IsNullOrEmpty(nameTable))
                {
                    StringBuilder QuerySelect = new StringBuilder();
                    QuerySelect.AppendLine("SELECT * FROM " + nameTable + " WHERE FechaEmision >= '" + InitialDate.ToString("yyyy-MM-dd") + "'");
                    // FechaEmision < the day after FinalDate, so the SQL fetch keeps the whole of
                    // that day. The per-day filters below then work only on what was fetched.
                    QuerySelect.AppendLine("AND FechaEmision < '" + FinalDate.AddDays(1).ToString("yyyy-MM-dd") + "' AND NUM_DOC > 0");
                    QuerySelect.AppendLine("ORDER BY FechaEmision");


                    DataTable Data = SqlHelper.ExecuteDatatable(QuerySelect.ToString(), ConnectionString);
                    // The per-day counting below runs only when at least one row was fetched.
                    if (Data != null && Data.Rows.Count > 0)
                    {
                        List<string> strings = new List<string>();

                        // Walks every calendar day from InitialDate to FinalDate inclusive,
                        // ignoring time parts. When FinalDate is earlier than InitialDate no day
                        // is produced, so the result is empty. The Contains check keeps each day
                        // once.
                        for (DateTime day = InitialDate.Date; day <= FinalDate.Date; day = day.AddDays(1))
                        {
                            string auxdate = day.ToString("yyyy-MM-dd");
                            if (!strings.Contains(auxdate))
                            {
                                strings.Add(auxdate);
                            }
                        }

                        // DataTable.Select filters the already-fetched rows in memory, so these
                        // loops issue no further queries.
                        for (int i = 0; i < strings.Count; i++)
                        {
                            // The bounds stop at 23:59:59, so a row stamped later within that
                            // final second of the day is not counted.
                            DataRow[] dataRows = Data.Select("RFCEmisor = '" + Company.Rfc + "' AND FechaEmision >= '" + strings[i] + " 00:00:00' AND FechaEmision <= '" + strings[i] + " 23:59:59'");
                            CLS_SatCfdiDiarioInfo entity = new CLS_SatCfdiDiarioInfo();
                            entity.MasQuinientos = false;
                            entity.Fecha = Convert.ToDateTime(strings[i]);
                            entity.Estatus = CLS_SatCfdiDiarioInfo.TEstatus.Existente;
                            entity.TipoComprobante = SATProcessCore.EntityObjects.SATWSProcess.CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
                            entity.Cantidad = dataRows.Length;
                            entity.IdSolicitud = 0;
                            list.Add(entity);
                        }

                        // Matches only on the receiver, so a row the company issued to itself is
                        // counted in both passes.
                        for (int i = 0; i < strings.Count; i++)
                        {
                            DataRow[] dataRows = Data.Select("RfcReceptor = '" + Company.Rfc + "' AND FechaEmision >= '" + strings[i] + " 00:00:00' AND FechaEmision <= '" + strings[i] + " 23:59:59' ");
                            CLS_SatCfdiDiarioInfo entity = new CLS_SatCfdiDiarioInfo();
                            entity.MasQuinientos = false;
                            entity.Fecha = Convert.ToDateTime(strings[i]);
                            entity.Estatus = CLS_SatCfdiDiarioInfo.TEstatus.Existente;
                            entity.TipoComprobante = SATProcessCore.EntityObjects.SATWSProcess.CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
                            entity.Cantidad = dataRows.Length;
                            entity.IdSolicitud = 0;
                            list.Add(entity);
                        }
                    }
                    // The list is returned, possibly empty; only a missing header table raises an
                    // exception.
                    return list;
                }
                else
                {
                    throw new Exception("No encontré la tabla de encabezado del book [gMetadatosSAT].");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }

        /// <summary>
        /// All live rows issued by RFC with a Monto, over a range measured to the second. It throws
        /// when the header table name cannot be resolved for the instance connection.
        /// </summary>
        public DataTable GetEmitedMetadataByDates(DateTime StartDate, DateTime EndDate, string RFC)
        {
            try
            {
                string headerTable = new CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);

                // The table name is looked up again here instead of reusing HeaderTableName.
                if (string.IsNullOrWhiteSpace(headerTable))
                {
                    throw new Exception("No se cargo el nombre del encabezado del book");
                }

                StringBuilder builder = new StringBuilder();
                builder.AppendLine("SELECT * FROM " + headerTable + " WHERE NUM_DOC > 0 AND");
                builder.AppendLine("FechaEmision >= '" + StartDate.ToString("s") + "' AND");
                // Adding one second and using < turns the end into an inclusive bound at seconds
                // precision. For example, an EndDate of 23:59:59 gives < next day 00:00:00, so the
                // whole last second is included. The "s" format drops fractions of a second.
                builder.AppendLine("FechaEmision < '" + EndDate.AddSeconds(1).ToString("s") + "' AND");
                builder.AppendLine("Monto IS NOT NULL AND");
                // RFC is escaped but not trimmed, so surrounding spaces must match the stored
                // value exactly.
                builder.AppendLine("RFCEmisor = '" + EscapeSql(RFC) + "'");

                return SqlHelper.ExecuteDatatable(builder.ToString(), ConnectionString, CommandTimeOut);
            }
            catch (Exception ex)
            {
                throw new Exception("GetMetadatosByFechas: " + ex.Message);
            }
        }

        /// <summary>
        /// Same as GetEmitedMetadataByDates, for rows received by RFC.
        /// </summary>
        public DataTable GetReceivedMetadataByDates(DateTime StartDate, DateTime EndDate, string RFC)
        {
            try
            {
                string headerTable = new CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);

                if (string.IsNullOrWhiteSpace(headerTable))
                {
                    throw new Exception("No se cargo el nombre del encabezado del book");
                }

                StringBuilder query = new StringBuilder();
                query.AppendLine("SELECT * FROM " + headerTable + " WHERE NUM_DOC > 0 AND");
                query.AppendLine("FechaEmision >= '" + StartDate.ToString("s") + "' AND");
                query.AppendLine("FechaEmision < '" + EndDate.AddSeconds(1).ToString("s") + "' AND");
                query.AppendLine("Monto IS NOT NULL AND");
                query.AppendLine("RfcReceptor = '" + EscapeSql(RFC) + "' AND");
                // Leaves out rows the company issued to itself, which the emitted query already
                // returns.
                query.AppendLine("RFCEmisor <> '" + EscapeSql(RFC) + "'");

                return SqlHelper.ExecuteDatatable(query.ToString(), ConnectionString, CommandTimeOut);
            }
            catch (Exception ex)
            {
                throw new Exception("GetMetadatosByFechas: " + ex.Message);
            }
        }

        /// <summary>
        /// Counts live rows issued by RFCEmisor on the single day named in Fecha, against the table
        /// and database of the Connection argument. The rows are fetched and counted in memory, not
        /// counted in SQL.
        /// </summary>
        public int ConteoMetadatosEmitidos(string Fecha, string RFCEmisor, string Connection)
        {
            try
            {
                string nameTable = new CLS_MAESTRA { ConnectionString = Connection }.GetHeaderTableName(BookName);
                // Fecha is parsed with the current culture. Any time part is later dropped by the
                // day-only format, so the whole calendar day is counted.
                DateTime date = Convert.ToDateTime(Fecha);
                // Placeholders {3} to {5} hold values and {1}, {2} hold column names. The range is
                // half-open: from the day at midnight to the next day at midnight.
                DataTable Data = SqlHelper.ExecuteDatatable(string.Format(" select * FROM {0} where NUM_DOC > 0 AND {1}= '{3}' and {2} >= '{4}' and {2} < '{5}'", nameTable, "RFCEmisor", "FechaEmision", EscapeSql(RFCEmisor), date.ToString("yyyy/MM/dd"), date.AddDays(1).ToString("yyyy/MM/dd")), Connection);
                // Every matching row is transferred to count it, so the cost grows with the day's
                // volume.
                return Data.Rows.Count;
            }
            catch (Exception ex)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + ex.Message);
            }
        }

        /// <summary>
        /// Same as ConteoMetadatosEmitidos but matches on RfcReceptor and does not exclude rows the
        /// company issued to itself. The error prefix names ConteoMetadatosEmitidos.
        /// </summary>
        public int ConteoMetadatosRecibidos(string Fecha, string RFCReceptor, string Connection)
        {
            try
            {
                DateTime date = Convert.ToDateTime(Fecha);
                string nameTable = new CLS_MAESTRA { ConnectionString = Connection }.GetHeaderTableName(BookName);
                DataTable Data = SqlHelper.ExecuteDatatable(string.Format(" select * FROM {0} where NUM_DOC > 0 AND {1}= '{3}' and {2} >= '{4}' and {2} < '{5}'", nameTable, "RfcReceptor", "FechaEmision", EscapeSql(RFCReceptor), date.ToString("yyyy/MM/dd"), date.AddDays(1).ToString("yyyy/MM/dd")), Connection);
                return Data.Rows.Count;
            }
            catch (Exception ex)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + ex.Message);
            }
        }

        /// <summary>
        /// Per-day counts of live gMaestraSAT rows issued by CompanyRFC, grouped by the date part
        /// of FechaFacturacionSAT. The columns are Fecha and Cantidad. Days with no rows do not
        /// appear. Runs on the Connection argument.
        /// </summary>
        public DataTable ConsultarEmitidosBD(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC, string Connection)
        {
            try
            {
                StringBuilder Query = new StringBuilder();
                Query.AppendLine("SELECT");
                Query.AppendLine("    CONVERT(DATE,FechaFacturacionSAT) as Fecha");
                Query.AppendLine("    ,COUNT(NUM_DOC) AS Cantidad");
                Query.AppendLine("FROM gMaestraSAT");
                Query.AppendLine("WHERE NUM_DOC > 0");
                // Comparing DATE values makes both ends inclusive whole days, whatever the time
                // parts of FechaInicial and FechaFinal.
                Query.AppendLine(string.Format("AND CONVERT(DATE,FechaFacturacionSAT) >= '{0:yyyy-MM-dd}'", FechaInicial));
                Query.AppendLine(string.Format("AND CONVERT(DATE,FechaFacturacionSAT) <= '{0:yyyy-MM-dd}'", FechaFinal));
                // Keeps only UUIDSAT values of exactly 36 characters, the length of a UUID written
                // with hyphens; blank or shorter values are left out.
                Query.AppendLine("AND LEN(UUIDSAT) = 36");
                // Both sides are trimmed, so padded RFC values in the column still match.
                Query.AppendLine("AND LTRIM(RTRIM(RFCEmisorSAT)) = '" + EscapeSql(CompanyRFC.Trim()) + "'");
                Query.AppendLine("GROUP BY CONVERT(DATE,FechaFacturacionSAT)");
                Query.AppendLine("ORDER BY Fecha");

                return SqlHelper.ExecuteDatatable(Query.ToString(), Connection, CommandTimeOut);
            }
            catch (Exception ex)
            {
                throw new Exception("ConsultarEmitidosBD: " + ex.Message);
            }
        }

        /// <summary>
        /// Same per-day grouping as ConsultarEmitidosBD, for rows received by CompanyRFC.
        /// </summary>
        public DataTable ConsultarRecibidosBD(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC, string Connection)
        {
            try
            {
                StringBuilder Query = new StringBuilder();
                Query.AppendLine("SELECT");
                Query.AppendLine("    CONVERT(DATE,FechaFacturacionSAT) AS Fecha");
                Query.AppendLine("    ,COUNT(NUM_DOC) AS Cantidad");
                Query.AppendLine("FROM gMaestraSAT");
                Query.AppendLine("WHERE NUM_DOC > 0");
                Query.AppendLine(string.Format("AND CONVERT(DATE,FechaFacturacionSAT) >= '{0:yyyy-MM-dd}'", FechaInicial));
                Query.AppendLine(string.Format("AND CONVERT(DATE,FechaFacturacionSAT) <= '{0:yyyy-MM-dd}'", FechaFinal));
                Query.AppendLine("AND LEN(UUIDSAT) = 36");
                Query.AppendLine("AND LTRIM(RTRIM(RFCReceptorSAT)) = '" + EscapeSql(CompanyRFC.Trim()) + "'");
                // Self-issued rows are excluded so they are counted only by ConsultarEmitidosBD.
                Query.AppendLine("AND LTRIM(RTRIM(RFCEmisorSAT)) <> '" + EscapeSql(CompanyRFC.Trim()) + "'");
                Query.AppendLine("GROUP BY CONVERT(DATE,FechaFacturacionSAT)");
                Query.AppendLine("ORDER BY Fecha");

                return SqlHelper.ExecuteDatatable(Query.ToString(), Connection, CommandTimeOut);
            }
            catch (Exception ex)
            {
                throw new Exception("ConsultarRecibidosBD: " + ex.Message);
            }
        }

        /// <summary>
        /// One total for a range, inclusive at both ends at seconds precision. Emitidos matches the
        /// issuer. Every other TipoComprobante value matches the receiver, without excluding
        /// self-issued rows.
        /// </summary>
        public int GetTotalComprobantes(DateTime FechaInicial, DateTime FechaFinal, string RFC, CLS_SolicitudUsuario_Info.Tipo_Comprobante TipoComprobante)
        {
            try
            {
                string nameTable = new CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
                StringBuilder Query = new StringBuilder();
                Query.AppendLine("SELECT Count(NUM_DOC) AS Cantidad");
                Query.AppendLine("FROM " + nameTable);
                Query.AppendLine("WHERE NUM_DOC > 0");
                Query.AppendLine("AND FechaEmision >= '" + FechaInicial.ToString("s") + "'");
                // "s" drops fractions, so a FechaFinal of 23:59:59.500 stops at 23:59:59.
                Query.AppendLine("AND FechaEmision <= '" + FechaFinal.ToString("s") + "'");
                // Both branches require a 36-character UUID; only the RFC column differs.
                if (TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos)
                {
                    Query.AppendLine("AND Len(UUID) = 36");
                    Query.AppendLine("AND RfcEmisor = LTRIM(RTRIM('" + EscapeSql(RFC) + "'))");
                }
                else
                {
                    // LTRIM/RTRIM apply to the literal, not to the column, so stored values with
                    // padding do not match.
                    Query.AppendLine("AND Len(UUID) = 36");
                    Query.AppendLine("AND RfcReceptor = LTRIM(RTRIM('" + EscapeSql(RFC) + "'))");
                }

                DataTable Data = SqlHelper.ExecuteDatatable(Query.ToString(), ConnectionString);

                // COUNT always returns one row, so the fallback 0 below is reached only if the
                // DataTable comes back null or empty.
                if (Data != null && Data.Rows.Count > 0)
                {
                    return Convert.ToInt32(Data.Rows[0]["Cantidad"]);
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception("GetTotalComprobantes: " + ex.Message);
            }
        }

        /// <summary>
        /// Per-day counts from the metadata header table, grouped by the date part of FechaEmision.
        /// It returns Fecha and Cantidad columns, the same names ConsultarEmitidosBD returns from
        /// gMaestraSAT.
        /// </summary>
        public DataTable GetTableEmitidos(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC)
        {
            try
            {
                StringBuilder Query = new StringBuilder();
                Query.AppendLine("SELECT");
                Query.AppendLine("    CONVERT(date,FechaEmision) as Fecha,");
                Query.AppendLine("    COUNT(NUM_DOC) as Cantidad");
                Query.AppendLine("FROM " + HeaderTableName);
                Query.AppendLine("WHERE NUM_DOC > 0");
                Query.AppendLine("AND LTRIM(RTRIM(RFCEmisor)) = '" + EscapeSql(CompanyRFC.Trim()) + "'");
                // This line and the next form one BETWEEN on date values, so both days are
                // inclusive.
                Query.AppendLine(string.Format("AND (Convert(date,{0})) BETWEEN '{1:yyyy-MM-dd}'", "FechaEmision", FechaInicial));
                Query.AppendLine(string.Format("AND '{0:yyyy-MM-dd}'", FechaFinal));
                // Same 36-character rule as the gMaestraSAT queries, so the two sides count
                // comparable rows.
                Query.AppendLine("AND LEN(UUID) = 36");
                Query.AppendLine("GROUP BY (Convert(date,FechaEmision))");
                Query.AppendLine("ORDER BY Fecha");

                return SqlHelper.ExecuteDatatable(Query.ToString(), ConnectionString, CommandTimeOut);
            }
            catch (Exception ex)
            {
                throw new Exception("ConsultarEmitidosBD: " + ex.Message);
            }
        }

        /// <summary>
        /// Per-day counts of received rows from the metadata header table, in the shape of
        /// ConsultarRecibidosBD.
        /// </summary>
        public DataTable GetTableRecibidos(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC)
        {
            try
            {
                StringBuilder Query = new StringBuilder();
                Query.AppendLine("SELECT");
                Query.AppendLine("    CONVERT(date,FechaEmision) as Fecha,");
                Query.AppendLine("    COUNT(NUM_DOC) as Cantidad");
                Query.AppendLine("FROM " + HeaderTableName);
                Query.AppendLine("WHERE NUM_DOC > 0");
                Query.AppendLine("AND LTRIM(RTRIM(RfcReceptor)) = '" + EscapeSql(CompanyRFC.Trim()) + "'");
                // Self-issued rows are excluded, matching the received rule used on gMaestraSAT.
                Query.AppendLine("AND LTRIM(RTRIM(RFCEmisor)) <> '" + EscapeSql(CompanyRFC.Trim()) + "'");
                Query.AppendLine(string.Format("AND (Convert(date,{0})) BETWEEN '{1:yyyy-MM-dd}'", "FechaEmision", FechaInicial));
                Query.AppendLine(string.Format("AND '{0:yyyy-MM-dd}'", FechaFinal));
                Query.AppendLine("AND LEN(UUID) = 36");
                Query.AppendLine("GROUP BY (Convert(date,FechaEmision))");
                Query.AppendLine("ORDER BY Fecha");

                return SqlHelper.ExecuteDatatable(Query.ToString(), ConnectionString, CommandTimeOut);
            }
            catch (Exception ex)
            {
                throw new Exception("GetTableRecibidosBD: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns the UUIDs issued by CompanyRFC that are in the metadata table within the range
        /// but not among gMaestraSAT's live rows of the same range. For example, metadata holding
        /// A, B, C against gMaestraSAT holding A and C yields B. Both sides use the same window, so
        /// an invoice whose FechaFacturacionSAT lies outside it is reported as missing.
        /// </summary>
        public DataTable GetMissingEmitedUUIDs(DateTime StartDate, DateTime EndDate, string CompanyRFC)
        {
            try
            {
                StringBuilder Query = new StringBuilder();

                // The batch runs as one command. Temporary tables left in the session by an
                // earlier run are dropped before being created again.
                Query.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#METADATA')) IS NOT NULL");
                Query.AppendLine("	DROP TABLE #METADATA");
                Query.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#GMASTERSAT')) IS NOT NULL");
                Query.AppendLine("	DROP TABLE #MASTERSAT");
                Query.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#RESULT')) IS NOT NULL");
                Query.AppendLine("	DROP TABLE #RESULT");
                Query.AppendLine("");
                // SELECT INTO creates #METADATA with just the UUID column.
                Query.AppendLine("SELECT M.UUID INTO #METADATA FROM " + HeaderTableName + " M");
                Query.AppendLine(string.Format("WHERE M.{0} BETWEEN '{1:yyyy-MM-dd HH:mm:ss}' AND '{2:yyyy-MM-dd HH:mm:ss}'",
                    "FechaEmision",
                    StartDate,
                    EndDate));
                Query.AppendLine("AND M.RFCEmisor = '" + EscapeSql(CompanyRFC) + "'");
                Query.AppendLine("");
                // Only well-formed, live gMaestraSAT UUIDs for the company go into the comparison
                // set.
                Query.AppendLine(string.Format("SELECT G.UUIDSAT INTO #MASTERSAT FROM gMaestraSAT G WHERE G.FECHAFACTURACIONSAT BETWEEN '{0:yyyy-MM-dd HH:mm:ss}' AND '{1:yyyy-MM-dd HH:mm:ss}'",
                    StartDate,
                    EndDate));
                Query.AppendLine("AND G.NUM_DOC > 0 AND LEN(G.UUIDSAT) = 36 AND G.RFCEMISORSAT = '" + EscapeSql(CompanyRFC) + "'");
                Query.AppendLine("");
                // Anti-join: the LEFT JOIN keeps every metadata UUID, and the IS NULL test keeps
                // only those without a partner.
                Query.AppendLine("SELECT M.UUID INTO #RESULT FROM #METADATA M LEFT JOIN #MASTERSAT G ON M.UUID = G.UUIDSAT WHERE G.UUIDSAT IS NULL");
                Query.AppendLine("");
                Query.AppendLine("SELECT * FROM #RESULT");
                Query.AppendLine("");
                // Dropped after the final SELECT, so the result set is already produced before
                // cleanup.
                Query.AppendLine("DROP TABLE #METADATA");
                Query.AppendLine("DROP TABLE #MASTERSAT");
                Query.AppendLine("DROP TABLE #RESULT");

                return SqlHelper.ExecuteDatatable(Query.ToString(), ConnectionString, CommandTimeOut);
            }
            catch (Exception ex)
            {
                throw new Exception("GetMissingEmitedUUIDs: " + ex.Message);
            }
        }

        /// <summary>
        /// Same anti-join as GetMissingEmitedUUIDs, for UUIDs received by CompanyRFC from other
        /// issuers.
        /// </summary>
        public DataTable GetMissingReceivedUUIDs(DateTime StartDate, DateTime EndDate, string CompanyRFC)
        {
            try
            {
                StringBuilder Query = new StringBuilder();

                Query.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#METADATA')) IS NOT NULL");
                Query.AppendLine(" DROP TABLE #METADATA");
                Query.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#GMASTERSAT')) IS NOT NULL");
                Query.AppendLine("	DROP TABLE #MASTERSAT");
                Query.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#RESULT')) IS NOT NULL");
                Query.AppendLine("	DROP TABLE #RESULT");
                Query.AppendLine("");
                Query.AppendLine("SELECT M.UUID INTO #METADATA FROM " + HeaderTableName + " M");
                Query.AppendLine(string.Format("WHERE M.{0} BETWEEN '{1:yyyy-MM-dd HH:mm:ss}' AND '{2:yyyy-MM-dd HH:mm:ss}'",
                    "FechaEmision",
                    StartDate,
                    EndDate));
                // Metadata side: receiver is the company and the issuer is someone else.
                Query.AppendLine("AND M.RfcReceptor = '" + EscapeSql(CompanyRFC) + "' AND M.RFCEmisor <> '" + EscapeSql(CompanyRFC) + "'");
                Query.AppendLine("");
                Query.AppendLine(string.Format("SELECT G.UUIDSAT INTO #MASTERSAT FROM gMaestraSAT G WHERE G.FECHAFACTURACIONSAT BETWEEN '{0:yyyy-MM-dd HH:mm:ss}' AND '{1:yyyy-MM-dd HH:mm:ss}'",
                    StartDate,
                    EndDate));
                // The gMaestraSAT side applies the same receiver and issuer rule, so both sets
                // cover the same kind of invoice.
                Query.AppendLine("AND G.NUM_DOC > 0 AND LEN(G.UUIDSAT) = 36 AND G.RFCRECEPTORSAT = '" + EscapeSql(CompanyRFC) + "' AND G.RFCEMISORSAT <> '" + EscapeSql(CompanyRFC) + "'");
                Query.AppendLine("");
                Query.AppendLine("SELECT M.UUID INTO #RESULT FROM #METADATA M LEFT JOIN #MASTERSAT G ON M.UUID = G.UUIDSAT WHERE G.UUIDSAT IS NULL");
                Query.AppendLine("");
                Query.AppendLine("SELECT * FROM #RESULT");
                Query.AppendLine("");
                Query.AppendLine("DROP TABLE #METADATA");
                Query.AppendLine("DROP TABLE #MASTERSAT");
                Query.AppendLine("DROP TABLE #RESULT");

                return SqlHelper.ExecuteDatatable(Query.ToString(), ConnectionString, CommandTimeOut);
            }
            catch (Exception ex)
            {
                throw new Exception("GetMissingReceivedUUIDs: " + ex.Message);
            }
        }

        /// <summary>
        /// Installs the bulk-insert stored procedure from the SP_BulkInsertMetadata resource text,
        /// filled in for this book and project. It creates the procedure the first time and alters
        /// it on later runs, so calling it repeatedly is expected.
        /// </summary>
        public void CreateSPToBulkMetadata(int ProjectID)
        {
            try
            {
                // The resource text must contain the @HEADERTABLE and @TEMPTABLENAME placeholders
                // and the words CREATE PROCEDURE for the replacements below to take effect.
                string spText = Resources.SP_BulkInsertMetadata;
                string table = new CLS_MAESTRA().GetHeaderTableName(BookName);

                // String.Replace changes every occurrence, including any inside comments in the
                // script.
                spText = spText.Replace("@HEADERTABLE", table);
                // For example, ProjectID 12 gives #TEMP_gMetadatosSAT_12.
                spText = spText.Replace("@TEMPTABLENAME", string.Format("#TEMP_{0}_{1}", BookName, ProjectID));

                // Switching to ALTER avoids the error from creating an object that already exists.
                if (SqlHelper.StoreProcedureExists("SP_BulkInsertMetadata"))
                {
                    spText = spText.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
                }
                SqlHelper.ExecuteNonQuery(spText, ConnectionString, CommandTimeOut);
            }
            catch (Exception)
            {
                // A bare throw keeps the original exception and stack trace, unlike the
                // message-only rewraps elsewhere.
                throw;
            }

        }

        /// <summary>
        /// Returns the metadata rows in the range that have no matching live UUIDSAT in gMaestraSAT
        /// for the same range, with display-style column names. by picks the RFC filter: Emited
        /// matches the issuer, Received matches the receiver but not the issuer, and Both applies
        /// no RFC filter, so RFC is then ignored.
        /// </summary>
        public DataTable GetDBMissingInvoicesByDates(DateTime startDate, DateTime endDate, string RFC, Search.FindBy by = Search.FindBy.Both)
        {
            try
            {
                string masterSatFilter = string.Empty;
                string metadataFilter = string.Empty;

                // Each filter ends in a line break and begins with AND, so it extends the WHERE
                // clause it is appended after.
                switch (by)
                {
                    case Search.FindBy.Emited:
                        {
                            masterSatFilter = "AND GM.RFCEMISORSAT = '" + EscapeSql(RFC) + "'\r\n";
                            metadataFilter = "AND M.RFCEMISOR = '" + EscapeSql(RFC) + "'\r\n";
                            break;
                        }
                    case Search.FindBy.Received:
                        {
                            masterSatFilter = "AND GM.RFCRECEPTORSAT = '" + EscapeSql(RFC) + "' AND GM.RFCEMISORSAT <> '" + EscapeSql(RFC) + "'\r\n";
                            metadataFilter = "AND M.RFCRECEPTOR = '" + EscapeSql(RFC) + "' AND M.RFCEMISOR <> '" + EscapeSql(RFC) + "'\r\n";
                            break;
                        }
                    // Leaves both filters empty; the AppendLine calls then add only blank lines.
                    case Search.FindBy.Both:
                        {
                            break;
                        }
                }

                // The drops, SELECT INTO steps and final SELECT run as one batch on the instance
                // connection.
                StringBuilder Query = new StringBuilder();
                Query.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#RESULTADOS')) IS NOT NULL");
                Query.AppendLine("DROP TABLE #RESULTADOS");
                Query.AppendLine("IF(OBJECT_ID('TEMPDB.DBO.#GMAESTRA')) IS NOT NULL");
                Query.AppendLine("    DROP TABLE #GMAESTRA");
                Query.AppendLine("IF(OBJECT_ID('TEMPDB.DBO.#METADATOS')) IS NOT NULL");
                Query.AppendLine("    DROP TABLE #METADATOS");
                Query.AppendLine("");
                Query.AppendLine("-- SE OBTIENEN LOS REGISTROS DE LAS TABLAS Y SE ASIGNAN A TABLAS TEMPORALES");
                Query.AppendLine("SELECT GM.UUIDSAT, GM.MESSAT, GM.FECHATIMBRADOSAT, GM.FECHAFACTURACIONSAT, GM.ANIOSAT");
                Query.AppendLine("INTO #GMAESTRA FROM gMaestraSAT GM ");
                // Inclusive at both ends to the second; live rows with 36-character UUIDs only.
                Query.AppendLine(string.Format("WHERE GM.FECHAFACTURACIONSAT BETWEEN '{0:yyyy-MM-dd HH:mm:ss}' AND '{1:yyyy-MM-dd HH:mm:ss}' AND GM.NUM_DOC > 0 AND LEN(GM.UUIDSAT) = 36", startDate, endDate));
                Query.AppendLine(masterSatFilter ?? "");
                Query.AppendLine("SELECT M.UUID, M.RFCEMISOR, M.NOMBREEMISOR, M.RFCRECEPTOR, M.NOMBRERECEPTOR, M.RFCPAC, M.EFECTOCOMPROBANTE, M.ESTATUS,");
                Query.AppendLine("M.FECHAEMISION, M.FECHACANCELACION, M.MONTO, M.FECHACERTIFICACIONSAT");
                Query.AppendLine("INTO #METADATOS FROM " + HeaderTableName + " M");
                // The metadata side uses the same window on FechaEmision and keeps only live rows.
                Query.AppendLine(string.Format("WHERE M.FECHAEMISION BETWEEN '{0:yyyy-MM-dd HH:mm:ss}' AND '{1:yyyy-MM-dd HH:mm:ss}' AND M.NUM_DOC > 0", startDate, endDate));
                Query.AppendLine(metadataFilter ?? "");
                Query.AppendLine("-- COMBINA LOS RESULTADOS EN UNA TABLA");
                Query.AppendLine("SELECT META.UUID AS [UUID], META.RFCEMISOR AS [RFC EMISOR], META.NOMBREEMISOR AS [NOMBRE DEL EMISOR], META.RFCRECEPTOR AS [RFC RECEPTOR],");
                Query.AppendLine("META.NOMBRERECEPTOR AS [NOMBRE DEL RECEPTOR], META.RFCPAC AS [RFC PAC], META.EFECTOCOMPROBANTE AS [EFECTO COMPROBANTE],");
                Query.AppendLine("META.ESTATUS AS [ESTATUS], META.FECHAEMISION AS [FECHA DE EMISION], META.FECHACANCELACION AS [FECHA DE CANCELACION],");
                Query.AppendLine("META.FECHACERTIFICACIONSAT AS [FECHA DE CERTIFICACION SAT], META.MONTO AS [MONTO]");
                Query.AppendLine("INTO #RESULTADOS");
                Query.AppendLine("FROM #METADATOS META");
                // Rows with no partner get NULL for GM.UUIDSAT. ISNULL turns that into an empty
                // string, so the test keeps exactly the unmatched metadata rows.
                Query.AppendLine("LEFT JOIN #GMAESTRA GM ON GM.UUIDSAT = META.UUID");
                Query.AppendLine("WHERE ISNULL(GM.UUIDSAT, '') = ''");
                Query.AppendLine("");
                Query.AppendLine("SELECT * FROM #RESULTADOS");
                Query.AppendLine("");
                Query.AppendLine("-- SE ELIMINAN LAS TABLAS TEMPORALES");
                Query.AppendLine("DROP TABLE #GMAESTRA");
                Query.AppendLine("DROP TABLE #METADATOS");
                Query.AppendLine("DROP TABLE #RESULTADOS");

                return SqlHelper.ExecuteDatatable(Query.ToString(), ConnectionString, CommandTimeOut);
            }
            catch (Exception ex)
            {
                throw new Exception("GetDBMissingInvoicesByDates: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// UUIDs of gMaestraSAT rows issued by companyRfc with CANCELADOSAT = 1 in the range,
        /// inclusive to the second. Errors are swallowed, so callers cannot tell a failure from an
        /// empty result.
        /// </summary>
        public List<string> GetCanceledEmitedOnDb(DateTime startDate, DateTime endDate, string companyRfc)
        {
            List<string> UUIDS = new List<string>();
            try
            {
                StringBuilder cmd = new StringBuilder();
                // Requires live rows with 36-character UUIDs, as the other gMaestraSAT queries do.
                cmd.AppendLine("SELECT UUIDSAT FROM gMaestraSAT WHERE CANCELADOSAT = 1 AND");
                cmd.AppendLine("RFCEMISORSAT = '" + EscapeSql(companyRfc.Trim()) + "' AND FECHAFACTURACIONSAT BETWEEN");
                cmd.AppendLine(string.Format("'{0:yyyy-MM-dd HH:mm:ss}' AND '{1:yyyy-MM-dd HH:mm:ss}' AND", startDate, endDate));
                cmd.AppendLine("LEN(UUIDSAT) = 36 AND NUM_DOC > 0");

                DataTable dataTable = SqlHelper.ExecuteDatatable(cmd.ToString(), ConnectionString, CommandTimeOut);

                foreach (DataRow row in dataTable.Rows)
                {
                    UUIDS.Add(row["UUIDSAT"].ToString());
                }
                return UUIDS;
            }
            catch (Exception)
            {
                // Returns the list as filled so far, which is empty when the query itself fails or
                // companyRfc is null.
                return UUIDS;
            }
        }

        /// <summary>
        /// Same as GetCanceledEmitedOnDb for rows received by companyRfc from other issuers.
        /// </summary>
        public List<string> GetCanceledReceivedOnDb(DateTime startDate, DateTime endDate, string companyRfc)
        {
            List<string> UUIDS = new List<string>();
            try
            {
                StringBuilder cmd = new StringBuilder();
                cmd.AppendLine("SELECT UUIDSAT FROM gMaestraSAT WHERE CANCELADOSAT = 1 AND");
                cmd.AppendLine("RFCRECEPTORSAT = '" + EscapeSql(companyRfc.Trim()) + "' AND RFCEMISORSAT <> '" + EscapeSql(companyRfc.Trim()) + "' AND");
                cmd.AppendLine(string.Format("FECHAFACTURACIONSAT BETWEEN '{0:yyyy-MM-dd HH:mm:ss}' AND '{1:yyyy-MM-dd HH:mm:ss}' AND", startDate, endDate));
                cmd.AppendLine("LEN(UUIDSAT) = 36 AND NUM_DOC > 0");

                DataTable dataTable = SqlHelper.ExecuteDatatable(cmd.ToString(), ConnectionString, CommandTimeOut);

                foreach (DataRow row in dataTable.Rows)
                {
                    UUIDS.Add(row["UUIDSAT"].ToString());
                }
                return UUIDS;
            }
            catch (Exception)
            {
                // Same swallowing as GetCanceledEmitedOnDb: a failed query yields an empty list.
                return UUIDS;
            }
        }


    }
}
