using System;
using System.Data;
using System.Data.SqlClient;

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
                SqlConnection con = new SqlConnection(this.ConnectionString);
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
            catch (Exception ex)
            {
                throw new System.Exception(ex.Message);
            }

            return dt;

        }
    }
}
