using System;
using System.IO;
using System.Xml.Serialization;
using SATProcessCore.EntityObjects.Configuration.Service;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.Properties;

namespace SATProcessCore.DataLayer.Configuration.Service
{
    /// <summary>
    /// The service configuration file (Settings.ServiceConfigurationFileName, beside the program
    /// unless a path is given), kept as the XML of CLS_Configuration_Info.
    /// </summary>
    public class CLS_Configuration_DAL
    {
        public string PathFile { get; private set; }

        public CLS_Configuration_DAL()
            : this(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Settings.Default.ServiceConfigurationFileName))
        {
        }

        public CLS_Configuration_DAL(string pathFile)
        {
            PathFile = pathFile;
        }

        /// <summary>
        /// Configuration of a first installation: the wizard's automatic tasks (same keys) at
        /// night hours, the ServerZero port of the settings, one process of each kind at a time.
        /// </summary>
        public CLS_Configuration_Info DEFAULT_CONFIGURATION
        {
            get
            {
                CLS_Configuration_Info configuration = new CLS_Configuration_Info
                {
                    InstallationPath = AppDomain.CurrentDomain.BaseDirectory,
                    ServiceType = eServiceType.TaskScheduler,
                    Port = Settings.Default.ServerZeroPort,
                    ExpirationHours = 24,
                    ParallelDownloads = 1,
                    ParallelExtractions = 1,
                    ParallelImportations = 1
                };
                configuration.Tasks.Add(Task("Repaso diario", 2, eProcessType.Repaso_diario, "7753e986-a80f-4cfb-bbac-32e81e1356d4"));
                configuration.Tasks.Add(Task("Cuadre diario", 4, eProcessType.Cuadre_diario, "6e81c2a4-b7af-4e5d-b055-de8f9f4ac8ff"));
                configuration.Tasks.Add(Task("Verificacion Cancelados", 5, eProcessType.Verificacion_Cancelados, "c9ec27dc-3a6c-40af-a06f-813041d5fd6c"));
                configuration.Tasks.Add(Task("Cuadres Globales", 3, eProcessType.Cuadres_Globales, "178cb3b0-9b6c-41d0-bd45-da5d8a59c301"));
                CLS_Task_Info closings = Task("Cierres Mensuales", 0, eProcessType.Cierres_Mensuales, "d900bd82-811d-49dc-8684-5a23b4abcaae");
                closings.DaysOfMonth = new[] { 5 };
                configuration.Tasks.Add(closings);
                configuration.Tasks.Add(Task("Parametros descarga WS", 1, eProcessType.Parametros_descarga_WS, "8255b18d-66da-40cf-94f2-2e8e6f87539b"));
                return configuration;
            }
        }

        private static CLS_Task_Info Task(string name, int hour, eProcessType processType, string key)
        {
            return new CLS_Task_Info(name, new DateTime(2000, 1, 1, hour, 0, 0), processType) { Key = key, Retries = 3, RetryTime = 60 };
        }

        /// <summary>
        /// The saved configuration, or the default one when no file was saved yet.
        /// </summary>
        public CLS_Configuration_Info GetConfiguration()
        {
            return File.Exists(PathFile) ? LoadFromFile() : DEFAULT_CONFIGURATION;
        }

        /// <summary>The saved configuration; null when none was saved yet (a first installation).</summary>
        public CLS_Configuration_Info LoadFromFile()
        {
            try
            {
                if (!File.Exists(PathFile)) return null;
                using (FileStream stream = File.OpenRead(PathFile))
                    return (CLS_Configuration_Info)new XmlSerializer(typeof(CLS_Configuration_Info)).Deserialize(stream);
            }
            catch (Exception ex)
            {
                throw new Exception("LoadFromFile: " + ex.Message, ex);
            }
        }

        public void SaveToFile(CLS_Configuration_Info configuration)
        {
            try
            {
                string folder = Path.GetDirectoryName(PathFile);
                if (!string.IsNullOrEmpty(folder))
                    Directory.CreateDirectory(folder);
                using (FileStream stream = File.Create(PathFile))
                    new XmlSerializer(typeof(CLS_Configuration_Info)).Serialize(stream, configuration);
            }
            catch (Exception ex)
            {
                throw new Exception("SaveToFile: " + ex.Message, ex);
            }
        }
    }
}
