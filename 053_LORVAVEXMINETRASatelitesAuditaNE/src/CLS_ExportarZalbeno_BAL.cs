using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Checks for the external Zalbeno database. A new DAL is made on every call, so no connection
    /// state is kept between calls.
    /// </summary>
    public class CLS_ExportarZalbeno_BAL
    {

        public bool VerificaConexionZalbeno(string StringConexionZalbeno)
        {
            CLS_ExportarZalbeno_DAL DAL = new CLS_ExportarZalbeno_DAL
            {
            };

            return DAL.VerificaConexionZalbeno(StringConexionZalbeno);
        }

        public bool CompruebaBaseVaciaZalbeno(string StringConexionZalbeno)
        {
            CLS_ExportarZalbeno_DAL DAL = new CLS_ExportarZalbeno_DAL
            {
            };

            return DAL.CompruebaBaseVaciaZalbeno(StringConexionZalbeno);
        }

    }

}
