using System;
using System.IO;
using SATProcessCore.DataLayer.Configuration.Service;
using SATProcessCore.EntityObjects.Enums;
using Xunit;

namespace SATProcessCore.Tests
{
    /// <summary>
    /// The service's configuration file, which the installation wizard writes and the service
    /// reads at start.
    /// </summary>
    public class ConfigurationFileTests : IDisposable
    {
        private readonly string _file = Path.Combine(Path.GetTempPath(), "satproc-cfg-" + Guid.NewGuid().ToString("N"), "DownloadServiceSettings.xml");

        [Fact]
        public void SavedConfiguration_ReadsBack_AndNoneIsSavedAtFirst()
        {
            var dal = new CLS_Configuration_DAL(_file);
            Assert.Null(dal.LoadFromFile());

            var configuration = dal.GetConfiguration();
            configuration.WindowsUser = "svc";
            configuration.Port = 5050;
            dal.SaveToFile(configuration);

            var read = dal.LoadFromFile();
            Assert.Equal("svc", read.WindowsUser);
            Assert.Equal(5050, read.Port);
            Assert.Contains(read.Tasks, t => t.ProcessType == eProcessType.Cierres_Mensuales && t.DaysOfMonth[0] == 5);
        }

        public void Dispose()
        {
            try { Directory.Delete(Path.GetDirectoryName(_file), true); } catch { }
        }
    }
}
