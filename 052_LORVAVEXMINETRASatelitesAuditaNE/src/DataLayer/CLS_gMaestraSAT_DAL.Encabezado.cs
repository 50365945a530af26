using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>The vouchers' headers of a period (procedure SP_ENCABEZADO_COMPROBANTES_SAT), from 005's copy of this class.</summary>
    public partial class CLS_gMaestraSAT_DAL
    {
        public DataTable GetEncabezadoComprobantesSAT(DateTime Fecha_inicial, DateTime fecha_final, string origen, string TDocumento, string RFCEmisor, string RFCReceptor)
        {
            DataTable dt;
            try
            {
                using (SqlConnection con = new SqlConnection(this.ConnectionString))
                {
                    SqlCommand cmd = new SqlCommand("SP_ENCABEZADO_COMPROBANTES_SAT", con);
                    DataSet ds = new DataSet();
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;
                    // The timeout is in seconds, so 99999 is about 27.8 hours.
                    cmd.CommandTimeout = 99999;
                    con.Open();
                    cmd.Parameters.Clear();
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@FECHA_I", Fecha_inicial.ToString("MM-dd-yyyy"));
                    cmd.Parameters.AddWithValue("@FECHA_F", fecha_final.ToString("MM-dd-yyyy"));
                    cmd.Parameters.AddWithValue("@ORIGEN", origen);
                    cmd.Parameters.AddWithValue("@TDocumento", TDocumento);
                    cmd.Parameters.AddWithValue("@RFCEmisor", RFCEmisor);
                    cmd.Parameters.AddWithValue("@RFCReceptor", RFCReceptor);
                    SqlDataAdapter adp = new SqlDataAdapter(cmd);
                    adp.Fill(ds);
                    con.Close();
                    if (ds != null && ds.Tables.Count > 0)
                    {
                        dt = ds.Tables[0];
                    }
                    else
                    {
                        dt = null;
                    }
                }
            }
            catch (Exception ex)
            {
                throw new System.Exception(ex.Message);
            }

            return dt;

        }
        /// <summary>
        /// The headers of the vouchers whose UUIDs are given, separated by commas (Talvatec's xANC710010 exports by UUID):
        /// every column of the SAT master book's header table, one parameter a UUID.
        /// </summary>
        public DataTable GetEncabezadoComprobantesSATByUuid(string UuidList)
        {
            try
            {
                string[] uuids = (UuidList ?? string.Empty).Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
                List<string> names = new List<string>();
                using (SqlConnection con = new SqlConnection(this.ConnectionString))
                using (SqlCommand cmd = new SqlCommand { Connection = con, CommandTimeout = 99999 })
                {
                    foreach (string uuid in uuids)
                    {
                        if (string.IsNullOrWhiteSpace(uuid)) continue;
                        names.Add("@UUID" + names.Count);
                        cmd.Parameters.AddWithValue(names[names.Count - 1], uuid.Trim());
                    }
                    if (names.Count == 0) return null;
                    string table = new CLS_MAESTRA { ConnectionString = this.ConnectionString }.GetHeaderTableName("gMaestraSAT");
                    cmd.CommandText = string.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND UUIDSAT IN ({1})", table, string.Join(",", names));
                    DataTable dt = new DataTable();
                    new SqlDataAdapter(cmd).Fill(dt);
                    return dt;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("GetEncabezadoComprobantesSATByUuid: " + ex.Message);
            }
        }

        /// <summary>
        /// The payroll receipts' lines whose vouchers were issued in the period (Talvatec's xANC740010 with "issue date"
        /// checked; its own query does the same by payment date): the SAT master book (M), its payroll vouchers
        /// (gComprobanteSATENC) and their receipt lines (gRecibosSAT, R), joined as that query joins them, only
        /// 'RECIBOS DE NÓMINA'; EntFed, when given, keeps one state (R.ClaveEntFedSAT). FhaPago is what the callers pass
        /// ("1"); nothing else of it is known, so it is not read.
        /// </summary>
        public DataTable GetNominaSAT(DateTime Fecha_inicial, DateTime fecha_final, string EntFed, string FhaPago)
        {
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA { ConnectionString = this.ConnectionString };
                StringBuilder sql = new StringBuilder();
                sql.AppendLine("SELECT CASE M.CanceladoSAT WHEN 1 THEN 'Cancelado' WHEN 0 THEN 'Vigente' END AS Estatus, M.FechaCancelacionSAT, R.VersionSAT AS Compl, M.VersionSAT, M.OrigenSAT,");
                sql.AppendLine(" R.TipoNominaSAT, M.UUIDSAT, M.SerieSAT, M.FolioSAT, M.FechaFacturacionSAT, R.FechaInicialPagoSAT, R.FechaFinalPagoSAT, R.FechaPagoSAT, M.FechaTimbradoSAT,");
                sql.AppendLine(" M.RFCEmisorSAT, M.RazonSocialEmisorSAT, M.RFCReceptorSAT, R.RazonSocialSAT, R.NumEmpleadoSAT, R.CURPSAT, R.NumSeguridadSocialSAT, R.ClaveEntFedSAT,");
                sql.AppendLine(" R.TipoRegimenSAT, R.PeriodicidadPagoSAT, R.TipoMovimientoSAT, R.TipoPercepcion_DeduccionSAT, R.ClaveSAT, ISNULL(R.ImporteGravadoSAT, 0) AS ImporteGravadoSAT,");
                sql.AppendLine(" ISNULL(R.ImporteExentoSAT, 0) AS ImporteExentoSAT, ISNULL(R.DeduccionImporteSAT, 0) AS DeduccionImporteSAT, M.SubtotalSAT, M.TotalSAT");
                sql.AppendLine(string.Format(" FROM {0} M INNER JOIN {1} DT ON DT.IDgMAESTRASAT = M.NUM_DOC INNER JOIN {2} R ON R.ComprobanteIdSAT = DT.NUM_DOC",
                    maestra.GetHeaderTableName("gMaestraSAT"), maestra.GetHeaderTableName("gComprobanteSATENC"), maestra.GetHeaderTableName("gRecibosSAT")));
                sql.AppendLine(" WHERE M.NUM_DOC > 0 AND M.OrigenSAT = 'RECIBOS DE NÓMINA' AND CAST(M.FechaFacturacionSAT AS DATE) BETWEEN @FechaInicial AND @FechaFinal");
                if (!string.IsNullOrEmpty(EntFed))
                    sql.AppendLine(" AND R.ClaveEntFedSAT = @EntFed");
                using (SqlConnection con = new SqlConnection(this.ConnectionString))
                using (SqlCommand cmd = new SqlCommand(sql.ToString(), con) { CommandTimeout = 99999 })
                {
                    cmd.Parameters.AddWithValue("@FechaInicial", Fecha_inicial.Date);
                    cmd.Parameters.AddWithValue("@FechaFinal", fecha_final.Date);
                    if (!string.IsNullOrEmpty(EntFed))
                        cmd.Parameters.AddWithValue("@EntFed", EntFed);
                    DataTable dt = new DataTable();
                    new SqlDataAdapter(cmd).Fill(dt);
                    return dt;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("GetNominaSAT: " + ex.Message);
            }
        }
    }
}
