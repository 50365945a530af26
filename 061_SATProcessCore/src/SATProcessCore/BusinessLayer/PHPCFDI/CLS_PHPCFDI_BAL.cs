using System;
using System.IO;
using System.Net;
using Ionic.Zip;
using SATProcessCore.Properties;

namespace SATProcessCore.BusinessLayer.PHPCFDI
{
    /// <summary>
    /// The PHP runtime and download scripts the SAT portal downloads run with (php\php.exe and
    /// scripts\*.php under the installation folder, as SATDownloaderCore's PhpProcess runs them).
    /// The bundle PHPCFDI.zip is published beside the default catalogs
    /// (Settings.AuditaNetBookDefaultUrl); scripts\version.txt records the version of
    /// SATProcessCore that installed the scripts.
    /// </summary>
    public class CLS_PHPCFDI_BAL
    {
        public const string ZipName = "PHPCFDI.zip";

        public string InstallationPath { get; private set; }

        /// <summary>
        /// Files already in the installation folder are replaced when extracting.
        /// </summary>
        public bool Overwrite { get; private set; }

        private string PhpFile => Path.Combine(InstallationPath, "php", "php.exe");
        private string ScriptsFolder => Path.Combine(InstallationPath, "scripts");
        private string VersionFile => Path.Combine(ScriptsFolder, "version.txt");
        private static string CurrentVersion => typeof(CLS_PHPCFDI_BAL).Assembly.GetName().Version.ToString();

        public CLS_PHPCFDI_BAL(string installationPath, bool overwrite)
        {
            InstallationPath = installationPath;
            Overwrite = overwrite;
        }

        public bool VerifyIfPhpAndScriptsExist()
        {
            return File.Exists(PhpFile)
                && File.Exists(Path.Combine(ScriptsFolder, "download.php"))
                && File.Exists(Path.Combine(ScriptsFolder, "cancellated.php"))
                && File.Exists(Path.Combine(ScriptsFolder, "uuid.php"));
        }

        /// <summary>
        /// Downloads the bundle to the temporary folder and returns its path.
        /// </summary>
        public string DownloadZipResource()
        {
            string zipFile = Path.Combine(Path.GetTempPath(), ZipName);
            using (WebClient client = new WebClient())
                client.DownloadFile(Settings.Default.AuditaNetBookDefaultUrl + ZipName, zipFile);
            return zipFile;
        }

        public void DescompressZip(string zipFile)
        {
            Directory.CreateDirectory(InstallationPath);
            using (ZipFile zip = ZipFile.Read(zipFile))
                zip.ExtractAll(InstallationPath, Overwrite ? ExtractExistingFileAction.OverwriteSilently : ExtractExistingFileAction.DoNotOverwrite);
        }

        public void CreateScriptsVersion()
        {
            Directory.CreateDirectory(ScriptsFolder);
            File.WriteAllText(VersionFile, CurrentVersion);
        }

        /// <summary>
        /// Replaces the scripts with the published ones when they were installed by another
        /// version of SATProcessCore.
        /// </summary>
        public void UpdateScripts()
        {
            if (File.Exists(VersionFile) && File.ReadAllText(VersionFile).Trim() == CurrentVersion)
                return;
            string zipFile = DownloadZipResource();
            using (ZipFile zip = ZipFile.Read(zipFile))
            {
                foreach (ZipEntry entry in zip)
                {
                    if (entry.FileName.StartsWith("scripts/", StringComparison.OrdinalIgnoreCase))
                        entry.Extract(InstallationPath, ExtractExistingFileAction.OverwriteSilently);
                }
            }
            CreateScriptsVersion();
        }

        /// <summary>
        /// php.exe needs the Visual C++ runtime (vcruntime140.dll); a message when it is not
        /// installed, else an empty text.
        /// </summary>
        public string VerifyIfPHPNeedRedistPackage()
        {
            string system = Environment.GetFolderPath(Environment.SpecialFolder.System);
            if (File.Exists(Path.Combine(system, "vcruntime140.dll")) || File.Exists(Path.Combine(Path.GetDirectoryName(PhpFile), "vcruntime140.dll")))
                return string.Empty;
            return "Es necesario instalar el paquete redistribuible de Visual C++ (x86/x64) para que PHP pueda ejecutarse.";
        }
    }
}
