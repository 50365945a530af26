/*
 * Probes a separate database, reached through a connection string the caller passes in, by
 * querying its dbCAT_GRUPOS table. VerificaConexionZalbeno reports whether that table can be read
 * at all. CompruebaBaseVaciaZalbeno reports whether the database counts as empty and keeps that
 * answer in EsVacia. Neither method uses the ConnectionString property that the constructor fills
 * from configuration.
 */
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public class CLS_ExportarZalbeno_DAL
    {
        /// <summary>
        /// Cadena de conexión
        /// </summary>
        public string ConnectionString { get; set; }

        /// <summary>
        /// Keeps the last result of CompruebaBaseVaciaZalbeno so callers can read it later.
        /// </summary>
        public bool EsVacia = new bool();

        /// <summary>
        /// Constructor
        /// </summary>
        public CLS_ExportarZalbeno_DAL()
        {
            // When the configured system connection string is empty, ConnectionString stays null.
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                this.ConnectionString = CONFIG.SystemConnectionString;
            }
        }

        public bool VerificaConexionZalbeno(string StringConexionZalbeno)
        {
            try
            {
                SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM dbCAT_GRUPOS;"), StringConexionZalbeno);
            }
            catch (Exception)
            {
                // Any failure, whether in opening the connection or in running the query, is
                // reported as false instead of being thrown.
                return false;
            }
            return true;
        }

        public bool CompruebaBaseVaciaZalbeno(string StringConexionZalbeno)
        {
            try
            {
                DataTable dtReaded = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM dbCAT_GRUPOS;"), StringConexionZalbeno);
                // Traced cases: a null result or a table with no rows gives true. Rows that
                // include CLAVE 'XML001' also give true. Rows without that key give false.
                if (dtReaded != null && dtReaded.Rows.Count > 0)
                {
                    DataTable dtReaded2 = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM dbCAT_GRUPOS WHERE (CLAVE = 'XML001');"), StringConexionZalbeno);
                    if (dtReaded2 != null && dtReaded2.Rows.Count > 0)
                    {
                        EsVacia = true;
                    }
                    else
                    {
                        EsVacia = false;
                    }
                }
                else
                {
                    EsVacia = true;
                }
            }
            catch (Exception)
            {
                // An error gives false, the same answer as a populated database, and EsVacia keeps
                // that value.
                EsVacia = false;
            }
            return EsVacia;
        }

    }
}
