using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using F = LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.CLS_HistorialVerificacionArticulo69Info.FieldNames;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer
{
    /// <summary>
    /// The history of the list verifications (one record a verification: counts found and totals
    /// of the invoices involved), tagged by list: "769" article 69, "769B" article 69-B.
    /// </summary>
    public class CLS_HistorialVerificacionArticulo69BAL
    {
        public const string BookName = "HistorialVerificacionArticulo69";
        private static readonly string[] Numbers = { F.TotalVericacion, F.CantidadEncontrados, F.CantidadRFCProveedores, F.TotalComprobantesProveedores_GDA, F.MontoTotalProveedores_GDA,
            F.TotalComprobantesProveedores_AUD, F.MontoTotalProveedores_AUD, F.CantidadRFCClientes, F.TotalComprobantesClientes_GDA, F.MontoTotalClientes_GDA, F.TotalComprobantesClientes_AUD,
            F.MontoTotalClientes_AUD, F.TotalComprobantes_GDA, F.MontoTotalComprobantes_GDA, F.TotalComprobantes_AUD, F.MontoTotalComprobantes_AUD };

        public string ConnectionString { get; set; } = LORVAVEX.EVRERA.GLOBAL.CONFIG?.SystemConnectionString;

        private string TableName(string Connection)
        {
            return new CLS_MAESTRA { ConnectionString = Connection }.GetHeaderTableName(BookName);
        }

        private DataTable Query(string Connection, string Sql, params SqlParameter[] Parameters)
        {
            using (SqlConnection conn = new SqlConnection(Connection))
            using (SqlCommand cmd = new SqlCommand(Sql, conn))
            {
                cmd.Parameters.AddRange(Parameters);
                DataTable dt = new DataTable();
                new SqlDataAdapter(cmd).Fill(dt);
                return dt;
            }
        }

        private CLS_HistorialVerificacionArticulo69Info ToInfo(DataRow row)
        {
            CLS_HistorialVerificacionArticulo69Info info = new CLS_HistorialVerificacionArticulo69Info();
            info.Id = Convert.ToInt32(row["Id"]);
            if (row[F.FechaVerificacion] != DBNull.Value) info.FechaVerificacion = Convert.ToDateTime(row[F.FechaVerificacion]);
            foreach (string name in Numbers)
                if (row[name] != DBNull.Value) typeof(CLS_HistorialVerificacionArticulo69Info).GetProperty(name).SetValue(info, Convert.ToDouble(row[name]));
            info.Articulo = row[F.Articulo].ToString();
            info.Message = row[F.Message].ToString();
            info.Accion = row[F.Accion].ToString();
            return info;
        }

        public CLS_HistorialVerificacionArticulo69Info GetEntityObject(int Id)
        {
            string table = TableName(ConnectionString);
            if (string.IsNullOrEmpty(table)) return null;
            DataTable dt = Query(ConnectionString, string.Format("SELECT * FROM [{0}] WHERE Id = @Id", table), new SqlParameter("@Id", Id));
            return dt.Rows.Count > 0 ? ToInfo(dt.Rows[0]) : null;
        }

        /// <summary>The latest verification of a list ("769", "769B"), or null.</summary>
        public CLS_HistorialVerificacionArticulo69Info GetLasHistorial(string Articulo)
        {
            string table = TableName(ConnectionString);
            if (string.IsNullOrEmpty(table)) return null;
            DataTable dt = Query(ConnectionString, string.Format("SELECT * FROM [{0}] WHERE {1} = @Articulo ORDER BY Id DESC", table, F.Articulo), new SqlParameter("@Articulo", Articulo));
            return dt.Rows.Count > 0 ? ToInfo(dt.Rows[0]) : null;
        }

        /// <summary>The latest verification of an article done in the given way (general or individual).</summary>
        public CLS_HistorialVerificacionArticulo69Info GetLastHistorial(CLS_Enums_Info.ArticleType Article, CLS_Enums_Info.GeneralOrIndividual Style)
        {
            string table = TableName(ConnectionString);
            if (string.IsNullOrEmpty(table)) return null;
            DataTable dt = Query(ConnectionString, string.Format("SELECT * FROM [{0}] WHERE {1} = @Articulo AND {2} = @Accion ORDER BY Id DESC", table, F.Articulo, F.Accion),
                new SqlParameter("@Articulo", Article == CLS_Enums_Info.ArticleType.Articulo69 ? "769" : "769B"), new SqlParameter("@Accion", Style.ToString()));
            return dt.Rows.Count > 0 ? ToInfo(dt.Rows[0]) : null;
        }

        /// <summary>
        /// The verifications of a list kept in a branch's database from a date on; null when there
        /// are none.
        /// </summary>
        public DataTable GetHistorialSucursales(string Connection, string Empresa, string FechaInicio, string Articulo)
        {
            string table = TableName(Connection);
            if (string.IsNullOrEmpty(table)) return null;
            DataTable dt = Query(Connection, string.Format("SELECT * FROM [{0}] WHERE {1} = @Articulo AND {2} >= @Fecha ORDER BY Id", table, F.Articulo, F.FechaVerificacion),
                new SqlParameter("@Articulo", Articulo), new SqlParameter("@Fecha", Convert.ToDateTime(FechaInicio)));
            if (dt.Rows.Count == 0) return null;
            dt.TableName = Empresa;
            return dt;
        }

        public int Save(CLS_HistorialVerificacionArticulo69Info Info)
        {
            List<CLS_FieldValues> values = new List<CLS_FieldValues>
            {
                new CLS_FieldValues(F.FechaVerificacion, Info.FechaVerificacion.ToString("yyyy-MM-dd HH:mm:ss"), ModEnums.FieldType.Date),
                new CLS_FieldValues(F.Articulo, Info.Articulo ?? string.Empty, ModEnums.FieldType.STRING),
                new CLS_FieldValues(F.Message, Info.Message ?? string.Empty, ModEnums.FieldType.STRING),
                new CLS_FieldValues(F.Accion, Info.Accion ?? string.Empty, ModEnums.FieldType.STRING)
            };
            foreach (string name in Numbers)
                values.Add(new CLS_FieldValues(name, Convert.ToString(typeof(CLS_HistorialVerificacionArticulo69Info).GetProperty(name).GetValue(Info), System.Globalization.CultureInfo.InvariantCulture), ModEnums.FieldType.Number));
            if (Info.Id > 0)
                return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, values, null, Info.Id, ConnectionString);
            Info.Id = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, values, null, ConnectionString);
            return Info.Id;
        }

        /// <summary>Adds to the book's table the columns an older install lacks.</summary>
        public int AlaterBookHistorial()
        {
            string table = TableName(ConnectionString);
            if (string.IsNullOrEmpty(table)) return 0;
            int added = 0;
            foreach (string name in new[] { F.Articulo, F.Message, F.Accion })
                added += SqlHelper.ExecuteNonQuery(string.Format("IF COL_LENGTH('{0}', '{1}') IS NULL ALTER TABLE [{0}] ADD [{1}] NVARCHAR(MAX) NULL", table, name), ConnectionString) > 0 ? 1 : 0;
            return added;
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            List<string[]> fields = new List<string[]> { new[] { F.FechaVerificacion, "FECHA" }, new[] { F.Articulo }, new[] { F.Message }, new[] { F.Accion } };
            foreach (string name in Numbers) fields.Add(new[] { name, "NUMERO" });
            return CLS_BookStructureBuilder.Build(AssemblyName, BookName, "Historial de verificaciones de las listas negras", "1.0.0.0", fields);
        }
    }
}
