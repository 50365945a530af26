/*
 * Thin business wrapper over the Zalbeno data layer: each method creates a new data-access object,
 * passes the connection string through and returns its boolean unchanged.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using System.Data.Odbc;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_ExportarZalbeno_BAL
    {

        public bool VerificaConexionZalbeno(string StringConexionZalbeno)
        {
            CLS_ExportarZalbeno_DAL ObjZALBENO = new CLS_ExportarZalbeno_DAL();
            bool booVerificaConexion = ObjZALBENO.VerificaConexionZalbeno(StringConexionZalbeno);
            return booVerificaConexion;
        }

        /// <summary>
        /// Keeps no state between calls, so the two checks can run in any order.
        /// </summary>
        public bool CompruebaBaseVaciaZalbeno(string StringConexionZalbeno)
        {
            CLS_ExportarZalbeno_DAL ObjZALBENO = new CLS_ExportarZalbeno_DAL();
            bool booCompruebaBaseVacia = ObjZALBENO.CompruebaBaseVaciaZalbeno(StringConexionZalbeno);
            return booCompruebaBaseVacia;

        }

}
}
