namespace SATProcessCore.EntityObjects
{
    /// <summary>
    /// Info object for table: GeneralConfig 
    /// </summary>
    public class CLS_GeneralConfig_Info
    {
        /// <summary>
        /// Stored in the descargaAutomatica column as an integer, so changing these values changes
        /// the meaning of rows already saved.
        /// </summary>
        public enum TipoDescarga
        {
            Preguntar = 0,
            Automatica = 1,
            Manual = 2
        }
        /// <summary>
        /// Stored as an integer in the ImportacionAutomatica column; the numbers must stay stable.
        /// </summary>
        public enum TipoImportacion
        {
            Automatica = 0,
            Manual = 1
        }
        public enum TipoMonitor
        {
            Automatico = 0,
            Manual = 1
        }
        /// <summary>
        /// Stored as an integer in TypeBackupZip; Ambas means both Local and Centralizada.
        /// </summary>
        public enum TipoRespaldo
        {
            Ninguna = 0,
            Local = 1,
            Centralizada = 2,
            Ambas = 3
        }
        /// <summary>
        /// Gets or sets column value Id found in table GeneralConfig
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// Gets or sets column value TipoFecha found in table GeneralConfig
        /// </summary>
        public string TipoFecha { get; set; }

        /// <summary>
        /// Gets or sets column value FolderFacturasEmitidas found in table GeneralConfig
        /// </summary>
        public string FolderFacturasEmitidas { get; set; }

        /// <summary>
        /// Gets or sets column value FolderFacturasRecibidas found in table GeneralConfig
        /// </summary>
        public string FolderFacturasRecibidas { get; set; }

        /// <summary>
        /// Gets or sets column value FolderRetencionesEmitidas found in table GeneralConfig
        /// </summary>
        public string FolderRetencionesEmitidas { get; set; }

        /// <summary>
        /// Gets or sets column value FolderRetencionesRecibidas found in table GeneralConfig
        /// </summary>
        public string FolderRetencionesRecibidas { get; set; }

        /// <summary>
        /// Gets or sets column value ImportXMLPath found in table GeneralConfig
        /// </summary>
        public string ImportXMLPath { get; set; }

        /// <summary>
        /// Gets or sets column value ImportErrorPath found in table GeneralConfig
        /// </summary>
        public string ImportErrorPath { get; set; }

        /// <summary>
        /// Gets or sets column value ImportProcessedPath found in table GeneralConfig
        /// </summary>
        public string ImportProcessedPath { get; set; }

        /// <summary>
        /// Gets or sets column value AutoImmportClient found in table GeneralConfig
        /// </summary>
        public bool AutoImmportClient { get; set; }

        /// <summary>
        /// Gets or sets column value AutoImmportSupplier found in table GeneralConfig
        /// </summary>
        public bool AutoImmportSupplier { get; set; }

        /// <summary>
        /// Gets or sets column value AutoImmportTrabajador found in table GeneralConfig
        /// </summary>
        public bool AutoImmportTrabajador { get; set; }

        /// <summary>
        /// Gets or sets column value AutoImmportProduct found in table GeneralConfig
        /// </summary>
        public bool AutoImmportProduct { get; set; }

        /// <summary>
        /// Gets or sets column value AutoImportSupplierProduct found in table GeneralConfig
        /// </summary>
        public bool AutoImportSupplierProduct { get; set; }

        /// <summary>
        /// Gets or sets column value AutoImportTrabajadorProduct found in table GeneralConfig
        /// </summary>
        public bool AutoImportTrabajadorProduct { get; set; }

        /// <summary>
        /// These three tax-display flags map to the MostrarImpuestos, MostrarImpuestosSum and
        /// MostrarImpuestosDet columns.
        /// </summary>
        public bool MostrarImpuestos { get; set; }
        public bool MostrarImpuestosSum { get; set; }
        public bool MostrarImpuestosDet { get; set; }

        /// <summary>
        /// Gets or sets column value ImportarZalbeno found in table GeneralConfig
        /// </summary>
        public bool ImportarZalbeno { get; set; }

        /// <summary>
        /// Gets or sets column value IDProyZalbeno found in table GeneralConfig
        /// </summary>
        public string IDProyZalbeno { get; set; }

        /// <summary>
        /// Gets or sets column value ContrasenaSAT found in table GeneralConfig
        /// </summary>
        public string ContrasenaSAT { get; set; }

        /// <summary>
        /// Gets or sets column value FormatOutputName found in table GeneralConfig
        /// </summary>
        public string FormatOutputName { get; set; }

        /// <summary>
        /// Gets or sets column value IntervalDays found in table GeneralConfig
        /// </summary>
        public int IntervalDays { get; set; }

        /// <summary>
        /// Gets or sets column value TryMonth found in table GeneralConfig
        /// </summary>
        public bool TryMonth { get; set; }

        /// <summary>
        /// Gets or sets column value PartDay1 found in table GeneralConfig
        /// </summary>
        public int PartDay1 { get; set; }

        /// <summary>
        /// Gets or sets column value PartDay2 found in table GeneralConfig
        /// </summary>
        public int PartDay2 { get; set; }

        /// <summary>
        /// Gets or sets column value frecuenciaDescarga found in table GeneralConfig
        /// </summary>
        public int frecuenciaDescarga { get; set; }

        /// <summary>
        /// Gets or sets column value descargaAutomatica found in table GeneralConfig
        /// </summary>
        public TipoDescarga descargaAutomatica { get; set; }

        /// <summary>
        /// Enum-typed settings are kept in the database as their integer values.
        /// </summary>
        public TipoImportacion ImportacionAutomatica { get; set; }

        public TipoMonitor MonitorAutomatico { get; set; }

        public bool VisualizarInmediatamente { get; set; }

        /// <summary>
        /// Must be non-empty, together with both invoice folders, for VerifyResources to mark the
        /// project path as configured.
        /// </summary>
        public string DownloadZipPath { get; set; }

        public TipoRespaldo TypeBackupZip { get; set; }

        public bool ForceAnalysis { get; set; }

        public bool LimpiarBitacora { get; set; }

        public int DiasAntiguedad { get; set; }

        public string OutputPath { get; set; }

        public bool VisualizarResumen { get; set; }
        /// <summary>
        /// Has no entry in FieldNames below.
        /// </summary>
        public int TipoMigracion { get; set; }
        /// <summary>
        /// Whether fuel account statements are imported; like TipoMigracion, it has no entry in FieldNames below.
        /// </summary>
        public bool EstadoDeCuentaCombustible { get; set; }
        public bool EsDemo { get; set; }

        /// <summary>
        /// Column names found in table GeneralConfig
        /// </summary>
        public class FieldNames
        {
            /// <summary>
            /// Gets the name of the column Id found in table GeneralConfig
            /// </summary>
            public const string Id = "NUM_DOC";
            /// <summary>
            /// Gets the name of the column FolderFacturasRecibidas found in table GeneralConfig
            /// </summary>
            public const string FolderFacturasRecibidas = "dirfacRecibidas";
            /// <summary>
            /// Gets the name of the column FolderFacturasEmitidas found in table GeneralConfig
            /// </summary>
            public const string FolderFacturasEmitidas = "dirfacEmitidas";
            /// <summary>
            /// Gets the name of the column FolderRetencionesRecibidas found in table GeneralConfig
            /// </summary>
            public const string FolderRetencionesRecibidas = "dirRetRecibidas";
            /// <summary>
            /// Gets the name of the column FolderRetencionesEmitidas found in table GeneralConfig
            /// </summary>
            public const string FolderRetencionesEmitidas = "dirRetEmitidas";
            /// <summary>
            /// Gets the name of the column TipoFecha found in table GeneralConfig
            /// </summary>
            public const string TipoFecha = "TipoFecha";
            /// <summary>
            /// Gets the name of the column ImportXMLPath found in table GeneralConfig
            /// </summary>
            public const string ImportXMLPath = "dirImport";
            /// <summary>
            /// Gets the name of the column ImportErrorPath found in table GeneralConfig
            /// </summary>
            public const string ImportErrorPath = "dirError";
            /// <summary>
            /// Gets the name of the column ImportProcessedPath found in table GeneralConfig
            /// </summary>
            public const string ImportProcessedPath = "dirProcessed";
            /// <summary>
            /// Gets the name of the column AutoImportClient found in table GeneralConfig
            /// </summary>
            public const string AutoImportClient = "importClient";
            /// <summary>
            /// Gets the name of the column AutoImportSupplier found in table GeneralConfig
            /// </summary>
            public const string AutoImportSupplier = "importSupplier";
            /// <summary>
            /// Gets the name of the column AutoImportTrabajador found in table GeneralConfig
            /// </summary>
            public const string AutoImportTrabajador = "importTrabajador";
            /// <summary>
            /// Gets the name of the column AutoImportProducts found in table GeneralConfig
            /// </summary>
            public const string AutoImportProducts = "importProduct";
            /// <summary>
            /// Gets the name of the column AutoImportSupplierProducts found in table GeneralConfig
            /// </summary>
            public const string AutoImportSupplierProducts = "importSupplierProduct";
            /// <summary>
            /// Gets the name of the column AutoImportTrabajadorProducts found in table GeneralConfig
            /// </summary>
            public const string AutoImportTrabajadorProducts = "importTrabajadorProduct";
            /// <summary>
            /// Gets the name of the column MostrarImpuestosSum found in table GeneralConfig
            /// </summary>
            public const string MostrarImpuestosSum = "MostrarImpuestosSum";
            public const string MostrarImpuestosDet = "MostrarImpuestosDet";
            public const string MostrarImpuestos = "MostrarImpuestos";
            public const string ImportarZalbeno = "ImportarZalbeno";
            /// <summary>
            /// Gets the name of the column IDProyZalbeno found in table GeneralConfig
            /// </summary>
            public const string IDProyZalbeno = "IDProyZalbeno";
            /// <summary>
            /// Gets the name of the column ContrasenaSAT found in table GeneralConfig
            /// </summary>
            public const string ContrasenaSAT = "ContrasenaSAT";
            /// <summary>
            /// Gets the name of the column FormatOutputName found in table GeneralConfig
            /// </summary>
            public const string FormatOutputName = "FormatOutputName";
            /// <summary>
            /// Gets the name of the column IntervalDays found in table GeneralConfig
            /// </summary>
            public const string IntervalDays = "IntervalDays";
            /// <summary>
            /// Gets the name of the column TryMonth found in table GeneralConfig
            /// </summary>
            public const string TryMonth = "TryMonth";
            /// <summary>
            /// Gets the name of the column PartDay1 found in table GeneralConfig
            /// </summary>
            public const string PartDay1 = "PartDay1";
            /// <summary>
            /// Gets the name of the column PartDay2 found in table GeneralConfig
            /// </summary>
            public const string PartDay2 = "PartDay2";
            /// <summary>
            /// Gets the name of the column frecuenciaDescarga found in table GeneralConfig
            /// </summary>
            public const string frecuenciaDescarga = "frecuenciaDescarga";
            /// <summary>
            /// Gets the name of the column descargaAutomatica found in table GeneralConfig
            /// </summary>
            public const string descargaAutomatica = "descargaAutomatica";
            public const string ImportacionAutomatica = "ImportacionAutomatica";
            public const string MonitorAutomatico = "MonitorAutomatico";
            public const string VisualizarInmediatamente = "VisualizarInmediatamente";
            public const string DownloadZipPath = "DownloadZipPath";
            public const string TypeBackupZip = "TypeBackupZip";
            public const string ForceAnalysis = "ForceAnalysis";
            public const string LimpiarBitacora = "LimpiarBitacora";
            public const string DiasAntiguedad = "DiasAntiguedad";
            public const string OutputPath = "OutputPath";
            public const string VisualizarResumen = "VisualizarResumen";
            public const string EsDemo = "EsDemo";
        }
    }
}
