using System;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.DataLayer.SATWSProcess;
using SATProcessCore.EntityObjects.SATWSProcess;

namespace SATProcessCore.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Reviews (repasos) of the metadata of a period, over CLS_Repaso_DAL.
    /// </summary>
    public class CLS_Repaso_BAL
    {
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_Repaso_DAL RepasoDAL;

        public CLS_Repaso_BAL(string ConnectionString = "")
        {
            RepasoDAL = new CLS_Repaso_DAL(ConnectionString);
        }

        public CLS_Repaso_Info GetEntityObject(int ID)
        {
            return RepasoDAL.GetEntityObject(ID);
        }

        public CLS_Repaso_Info GetEntityObjectByDatesTypeAndProjectID(DateTime InitialDate, DateTime EndDate, CLS_Repaso_Info.Tipo_Repaso Tipo, int IDProyecto)
        {
            return RepasoDAL.GetEntityObjectByDatesTypeAndProjectID(InitialDate, EndDate, Tipo, IDProyecto);
        }

        /// <summary>
        /// ID 0 inserts; any other ID updates. Returns the review's ID.
        /// </summary>
        public int Save(CLS_Repaso_Info RepasoInfo)
        {
            if (RepasoInfo == null)
                throw new ArgumentNullException(nameof(RepasoInfo));
            if (RepasoInfo.ID == 0)
                return RepasoInfo.ID = RepasoDAL.Insert(RepasoInfo);
            RepasoDAL.Update(RepasoInfo);
            return RepasoInfo.ID;
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, CLS_Repaso_DAL.BookName, TemplateVersion,
                "IDINTERNO,TEXTO,100", "FECHA,FECHA,0", "FECHAINICIAL,FECHA,0", "FECHAFINAL,FECHA,0", "TIPOREPASO,NUMERO,0",
                "MODOENVIO,NUMERO,0", "ESTATUS,NUMERO,0", "TIPOCFDI,NUMERO,0", "IDPROYECTO,NUMERO,0");
        }
    }
}
