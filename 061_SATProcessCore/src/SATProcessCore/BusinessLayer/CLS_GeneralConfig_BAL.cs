using SATProcessCore.DataLayer;
using SATProcessCore.EntityObjects;

namespace SATProcessCore.BusinessLayer
{
    /// <summary>
    /// General configuration of a project's SAT downloads (book SATBrowserConfig), over
    /// CLS_GeneralConfig_DAL.
    /// </summary>
    public class CLS_GeneralConfig_BAL
    {
        private readonly CLS_GeneralConfig_DAL GeneralConfigDAL;

        /// <summary>
        /// An empty or absent connection string reads the system database.
        /// </summary>
        public CLS_GeneralConfig_BAL(string ConnectionString = null)
        {
            GeneralConfigDAL = new CLS_GeneralConfig_DAL();
            if (!string.IsNullOrEmpty(ConnectionString))
                GeneralConfigDAL.ConnectionString = ConnectionString;
        }

        /// <summary>
        /// Connection of the book; empty reads the system database.
        /// </summary>
        public string ConnectionString
        {
            get { return GeneralConfigDAL.ConnectionString; }
            set { if (!string.IsNullOrEmpty(value)) GeneralConfigDAL.ConnectionString = value; }
        }

        /// <summary>
        /// The book of the CFDI master downloaded from the SAT, which the SAT master's data class works on.
        /// </summary>
        public string MaestraSatBookName
        {
            get { return "gMaestraSAT"; }
        }

        /// <summary>
        /// Stores the configuration: a new one (Id 0) is inserted, an existing one updated.
        /// </summary>
        public int Save(CLS_GeneralConfig_Info GeneralConfigInfo)
        {
            return GeneralConfigInfo.Id > 0 ? GeneralConfigDAL.Update(GeneralConfigInfo) : GeneralConfigDAL.Insert(GeneralConfigInfo);
        }

        public CLS_GeneralConfig_Info GetGeneralConfigInfo()
        {
            return GeneralConfigDAL.GetGeneralConfigInfo(GeneralConfigDAL.ConnectionString);
        }

        public CLS_GeneralConfig_Info GetGeneralConfigInfo(string ConnectionString)
        {
            return GeneralConfigDAL.GetGeneralConfigInfo(ConnectionString);
        }

        /// <summary>
        /// The structure of the configuration book (SATBrowserConfig) with the columns the data class reads and
        /// writes, for the installers that create the books.
        /// </summary>
        public LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            string[] texts = { "dirfacEmitidas", "dirfacRecibidas", "dirRetEmitidas", "dirRetRecibidas", "TipoFecha", "dirImport", "dirProcessed", "dirError", "FormatOutputName", "IDProyZalbeno", "DownloadZipPath", "OutputPath" };
            string[] flags = { "importClient", "importProduct", "importSupplier", "importSupplierProduct", "importTrabajador", "importTrabajadorProduct", "MostrarImpuestos", "MostrarImpuestosSum", "MostrarImpuestosDet", "ImportarZalbeno", "TryMonth", "VisualizarInmediatamente", "ForceAnalysis", "LimpiarBitacora", "VisualizarResumen" };
            string[] numbers = { "IntervalDays", "PartDay1", "PartDay2", "frecuenciaDescarga", "descargaAutomatica", "ImportacionAutomatica", "MonitorAutomatico", "TypeBackupZip", "DiasAntiguedad" };
            var fields = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection();
            void AddFields(string[] names, string type, int length)
            {
                foreach (string name in names)
                    fields.Add(new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields { Coord_X = 5, Coord_Y = 5 + 20 * fields.Count, Description = name, FieldName = name, FieldType = type, Length = length, Width = 300, SectionType = 'E', TabIndex = fields.Count + 1 });
            }
            AddFields(texts, "TEXTO", 4000);
            // as the data class reads them: a flag through Convert.ToBoolean (a number), a number through int.Parse of its text
            AddFields(flags, "NUMERO", 10);
            AddFields(numbers, "TEXTO", 10);
            AddFields(new[] { "ContrasenaSAT" }, "CLAVE", 250);
            var book = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo { Name = CLS_GeneralConfig_DAL.BookName, Description = "Configuración general de AuditaNET.", HeaderTableName = CLS_GeneralConfig_DAL.BookName, ActualFolio = 1, InitialFolio = 1, Status = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Active };
            var template = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template { Description = CLS_GeneralConfig_DAL.BookName, Version = "1.0.0.0", Fields = fields };
            return new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, book, "", template);
        }

        /// <summary>
        /// Stores the first configuration (the readers' defaults, with the folders under the program's folder) when
        /// the book holds none.
        /// </summary>
        public int FillDefaultDAtabase()
        {
            if (!GeneralConfigDAL.IsGeneralConfigEmpty())
                return 0;
            string root = System.IO.Path.Combine(System.Environment.CurrentDirectory, "AuditaNET");
            return GeneralConfigDAL.Insert(new CLS_GeneralConfig_Info
            {
                TipoFecha = "FECHA", FolderFacturasEmitidas = System.IO.Path.Combine(root, "Emitidas"), FolderFacturasRecibidas = System.IO.Path.Combine(root, "Recibidas"),
                FolderRetencionesEmitidas = System.IO.Path.Combine(root, "RetencionesEmitidas"), FolderRetencionesRecibidas = System.IO.Path.Combine(root, "RetencionesRecibidas"),
                ImportXMLPath = System.IO.Path.Combine(root, "Importar"), ImportProcessedPath = System.IO.Path.Combine(root, "Procesados"), ImportErrorPath = System.IO.Path.Combine(root, "Errores"),
                ContrasenaSAT = string.Empty, FormatOutputName = string.Empty, IDProyZalbeno = string.Empty, DownloadZipPath = string.Empty, OutputPath = string.Empty,
                IntervalDays = 1, PartDay1 = 0, PartDay2 = 0, descargaAutomatica = CLS_GeneralConfig_Info.TipoDescarga.Preguntar,
                ImportacionAutomatica = CLS_GeneralConfig_Info.TipoImportacion.Automatica, MonitorAutomatico = CLS_GeneralConfig_Info.TipoMonitor.Automatico,
                TypeBackupZip = CLS_GeneralConfig_Info.TipoRespaldo.Ninguna, VisualizarResumen = true
            });
        }

        /// <summary>Turns on the summary view where the stored configuration has never set it.</summary>
        public int UpdateFieldVisualizarResumen(bool Enabled)
        {
            return GeneralConfigDAL.UpdateFieldVisualizarResumen(Enabled);
        }
    }
}
