using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_ExportarZalbeno_BAL
    {
        /// <summary>
        /// Checks whether a connection can be made to the Zalbeno database with the given string.
        /// </summary>
        public bool VerificaConexionZalbeno(string StringConexionZalbeno)
        {
            CLS_ExportarZalbeno_DAL ExportarZalbenoDAL = new CLS_ExportarZalbeno_DAL();
            return ExportarZalbenoDAL.VerificaConexionZalbeno(StringConexionZalbeno);
        }

        /// <summary>
        /// Reports whether the Zalbeno database has no data, through the data layer.
        /// </summary>
        public bool CompruebaBaseVaciaZalbeno(string StringConexionZalbeno)
        {
            CLS_ExportarZalbeno_DAL ExportarZalbenoDAL = new CLS_ExportarZalbeno_DAL();
            return ExportarZalbenoDAL.CompruebaBaseVaciaZalbeno(StringConexionZalbeno);
        }



    }
}
