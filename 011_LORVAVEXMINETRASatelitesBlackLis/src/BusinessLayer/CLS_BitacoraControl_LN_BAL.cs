using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer
{
    /// <summary>
    /// The log of the list downloads (BitacoraControl_LN book), through CLS_BitacoraControl_LN_DAL.
    /// </summary>
    public class CLS_BitacoraControl_LN_BAL
    {
        private readonly CLS_BitacoraControl_LN_DAL DAL = new CLS_BitacoraControl_LN_DAL();

        public CLS_BitacoraControl_LN_Info GetEntityObject(int Id)
        {
            return DAL.GetEntityObject(Id);
        }

        /// <summary>Inserts a new entry (its id is set) or updates an existing one.</summary>
        public int Save(CLS_BitacoraControl_LN_Info Info)
        {
            if (Info.Id > 0)
                return DAL.Update(Info);
            Info.Id = DAL.Insert(Info);
            return Info.Id;
        }

        public int UpdateResul(CLS_BitacoraControl_LN_Info Info)
        {
            return DAL.UpdateResul(Info);
        }

        public int UpdateEnvioCorreo(CLS_BitacoraControl_LN_Info Info)
        {
            return DAL.UpdateEnvioCorreo(Info);
        }

        public DataTable GetLastBitacora()
        {
            return DAL.GetLastBitacora();
        }

        public int GetIdLastBitacora()
        {
            return DAL.GetIdLastBitacora();
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookStructureBuilder.Build(AssemblyName, CLS_BitacoraControl_LN_DAL.BookName, "Bitácora de descargas de las listas negras", "1.0.0.0",
                CLS_BookStructureBuilder.Texts("NoControl", "Articulo", "TipoAccion", "Evento", "FHA_INICIO", "FHA_FIN", "Estatus", "Mensaje", "CorreoEnviado",
                    "FHA_CAMBIO_SAT_69", "FHA_CAMBIO_SAT_69B", "FHA_CAMBIO_DOC_69", "FHA_CAMBIO_DOC_69B", "ArticuloLocal", "TipoLocal", "GranTotalLocal", "TOT_DescargadosLocal", "TOT_EliminadosLocal"));
        }
    }
}
