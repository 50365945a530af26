/*
 * Runs one of two payment report scripts for a given year and month and returns the rows as a
 * DataTable. The constructor takes the connection string from the global configuration when one is
 * set. GetStoredProcedurePagAnt then picks the received or the emitted payments script by the
 * length of its issuer argument, fills the year and month placeholders with digits only, and
 * executes the script on that connection.
 */
using System;
using System.Linq;
using System.Xml.Serialization;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.Pagos
{
    class CLS_RecepcionPagosDAO
    {
        #region "Variables y Atributos"
        // Parameters
        private string m_ConnectionString;

        /// <summary>
        /// Cadena de conexion al proceso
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
        #endregion

        #region "Constructores y destructores"
        public CLS_RecepcionPagosDAO()
        {
            // ConnectionString stays null when the global configuration is missing or its system
            // connection string is null or empty, unless a caller assigns the property afterwards.
            if (LORVAVEX.EVRERA.GLOBAL.CONFIG != null)
            {
                if (!String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
                {
                    ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                }
            }
        }
        #endregion

        #region "Métodos públicos"
        /// <summary>
        ///Metodo que selecciona la informacion de la base de datos
        /// </summary>
        /// <param name="Anio"></param>
        /// <param name="Mes"></param>
        /// <param name="rfcemisor"></param>
        /// <param name="porfechapago"></param>
        /// <param name="vercancelados"></param>
        /// <returns></returns>
        public System.Data.DataTable GetStoredProcedurePagAnt(string Anio, string Mes,string  rfcemisor, string porfechapago = null, string vercancelados = null)
        {
            try
            {
                // The issuer argument only selects the script. A value longer than 10 characters
                // (e.g. 12) runs the received-payments script, and 10 or fewer runs the emitted
                // one. A null value throws here and the exception reaches the caller.
                if (rfcemisor.Length > 10)
                {
                    // MessageBox.Show is modal, so the query does not start until the user closes
                    // this notice.
                    System.Windows.Forms.MessageBox.Show("Exportando Pagos Recibidos");
                    System.Data.DataTable oDataTable = null;
                    string sCommandText = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.SP_RPT_PAGOSRECIBIDOSEXCEL_AUDITANET.ToString();
                    LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA oMaestro = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                    // Placeholders are replaced as plain text, after SoloDigitos has kept only the
                    // digits: "2024" stays "2024" and " 07" becomes "07". A null year or month
                    // comes back null, and String.Replace with a null replacement removes the
                    // placeholder altogether.
                    sCommandText = sCommandText.Replace("@AN_ACT", SoloDigitos(Anio));
                    sCommandText = sCommandText.Replace("@MES", SoloDigitos(Mes));
                    oDataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sCommandText, this.ConnectionString);
                    return oDataTable;
                }
                    System.Windows.Forms.MessageBox.Show("Exportando Pagos Emitidos");
                    System.Data.DataTable oDataTable1 = null;
                    string sCommandText1 = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.SP_RPT_PAGOSAUDITANET.ToString();
                    LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA oMaestro1 = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                    sCommandText1 = sCommandText1.Replace("@AN_ACT", SoloDigitos(Anio));
                    sCommandText1 = sCommandText1.Replace("@MES", SoloDigitos(Mes));
                    oDataTable1 = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sCommandText1, this.ConnectionString);
                    return oDataTable1;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        #endregion

        /// <summary>
        /// Filters a string down to its digit characters; for example, "2024-A" gives "2024" and
        /// "abc" gives an empty string, while null comes back as null.
        /// </summary>
        private static string SoloDigitos(string valor)
        {
            if (valor == null)
            {
                return null;
            }
            return new string(valor.Where(char.IsDigit).ToArray());
        }
    }
}
