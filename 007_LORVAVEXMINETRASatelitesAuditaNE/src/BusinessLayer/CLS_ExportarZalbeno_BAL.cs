/*
 * Thin business wrapper that asks the data layer about a connection string given by the caller.
 * Each call builds a fresh CLS_ExportarZalbeno_DAL, passes the string unchanged and returns that
 * object's boolean answer, and no state is kept between calls.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_ExportarZalbeno_BAL
    {
        public CLS_ExportarZalbeno_BAL()
        {

        }

        public bool VerificaConexionZalbeno(string StringConexionZalbeno)
        {
            CLS_ExportarZalbeno_DAL exportarDAL = new CLS_ExportarZalbeno_DAL();
            return exportarDAL.VerificaConexionZalbeno(StringConexionZalbeno);
        }

        public bool CompruebaBaseVaciaZalbeno(string StringConexionZalbeno)
        {
            CLS_ExportarZalbeno_DAL exportarDAL = new CLS_ExportarZalbeno_DAL();
            return exportarDAL.CompruebaBaseVaciaZalbeno(StringConexionZalbeno);
        }
    }
}
