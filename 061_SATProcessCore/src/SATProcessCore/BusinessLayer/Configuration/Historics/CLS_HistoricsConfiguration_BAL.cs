using System;
using System.IO;
using System.Xml.Serialization;
using SATProcessCore.BusinessLayer.Service;
using SATProcessCore.EntityObjects.Configuration.Historics;
using static LORVAVEX.EVRERA.GLOBAL;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global.Authorization;

namespace SATProcessCore.BusinessLayer.Configuration.Historics
{
    /// <summary>
    /// Configuration of the historic analyses: the one saved beside the program
    /// (HistoricsConfiguration.xml), else the one the SATProcess web service keeps for the
    /// licence and project (ByWS), else a default, inactive one.
    /// </summary>
    public class CLS_HistoricsConfiguration_BAL
    {
        public string PathFile { get; set; } = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HistoricsConfiguration.xml");

        public CLS_HistoricsConfiguration_Info GetConfiguration()
        {
            if (File.Exists(PathFile))
            {
                using (FileStream stream = File.OpenRead(PathFile))
                {
                    var configuration = (CLS_HistoricsConfiguration_Info)new XmlSerializer(typeof(CLS_HistoricsConfiguration_Info)).Deserialize(stream);
                    configuration.ByWS = false;
                    return configuration;
                }
            }

            var credentials = new SATProcessWSCredentials();
            var wsConfiguration = new CLS_SATProcessWS(credentials.Username, credentials.Password)
                .GetHistoricalConfigurationByLicenseAndProjectID(CONFIG?.LicenseSerial, Convert.ToInt32(CONFIG?.ProjectCode ?? "0"));
            if (wsConfiguration != null && wsConfiguration.Projects != null)
            {
                var configuration = (CLS_HistoricsConfiguration_Info)wsConfiguration;
                configuration.ByWS = true;
                return configuration;
            }
            return new CLS_HistoricsConfiguration_Info();
        }

        public void SaveToFile(CLS_HistoricsConfiguration_Info configuration)
        {
            using (FileStream stream = File.Create(PathFile))
                new XmlSerializer(typeof(CLS_HistoricsConfiguration_Info)).Serialize(stream, configuration);
        }
    }
}
