using System;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.GeneralConfig;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.GeneralConfig;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.GeneralConfig
{
    /// <summary>
    /// The settings of the list downloads (ConfiguracionLN book), through CLS_ConfiguracionLNDAL.
    /// </summary>
    public class CLS_ConfiguracionLNBAL
    {
        private readonly CLS_ConfiguracionLNDAL DAL = new CLS_ConfiguracionLNDAL();

        public string ConnectionString { get { return DAL.ConnectionString; } set { DAL.ConnectionString = value; } }

        public bool ValidateBook()
        {
            return DAL.ValidateBook();
        }

        public int Save(CLS_ConfiguracionLNInfo Info)
        {
            return Info.Id > 0 ? DAL.Update(Info) : DAL.Insert(Info);
        }

        public CLS_ConfiguracionLNInfo GetGeneralConfigInfo()
        {
            return DAL.GetGeneralConfigInfo();
        }

        /// <summary>
        /// Writes the first settings record when the book has none: the download folders under the
        /// program's folder and the project of the loaded configuration.
        /// </summary>
        public int InsertDefaultConfig()
        {
            if (DAL.GetGeneralConfigInfo() != null)
                return 0;
            string root = AppDomain.CurrentDomain.BaseDirectory;
            CLS_ConfiguracionLNInfo info = new CLS_ConfiguracionLNInfo
            {
                DirDescargaXML = System.IO.Path.Combine(root, "ListasNegras", "XML") + System.IO.Path.DirectorySeparatorChar,
                DirDescargaCSV = System.IO.Path.Combine(root, "ListasNegras", "CSV") + System.IO.Path.DirectorySeparatorChar,
                Proyecto = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode ?? string.Empty
            };
            int project;
            if (int.TryParse(info.Proyecto, out project))
                info.IdProject = project;
            return DAL.Insert(info);
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookStructureBuilder.Build(AssemblyName, CLS_ConfiguracionLNDAL.BookName, "Configuración de las listas negras", "1.0.0.0",
                CLS_BookStructureBuilder.Texts("CONF_DIRDESCARGAXML", "CONF_DIRDESCARGACSV", "IdProject", "CONF_PROJECTCODE"));
        }
    }
}
