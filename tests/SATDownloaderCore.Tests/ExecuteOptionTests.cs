using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using LORVAVEX.EVRERA.BusinessLayer;
using SATDownloaderCore.Classes;
using SATDownloaderCore.Entities;
using SATDownloaderCore.Entities.Enums;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace SATDownloaderCore.Tests
{
    /// <summary>
    /// The ServerZero option "A" and the PHP runner, with a php\php.exe that prints its arguments
    /// and the text the test gives it, in a folder of its own that holds the program's Lorvavex.sys.
    /// </summary>
    public class ExecuteOptionTests : IDisposable
    {
        private readonly string _currentDirectory = Environment.CurrentDirectory;
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "satdl-" + Guid.NewGuid().ToString("N"));

        public ExecuteOptionTests()
        {
            Directory.CreateDirectory(Path.Combine(_folder, "php"));
            string sys = "<config><settings>" + string.Concat(new[]
            {
                ("Server", "127.0.0.1,14330"), ("Username", "sa"), ("Password", "clave"), ("DbSystem", "SistemaPrueba"),
                ("ServerPassword", "127.0.0.1,14330"), ("UsernamePassword", "sa"), ("PasswordPassword", "clave"), ("DbPassword", "PassPrueba"),
                ("ProjectCode", "7"), ("ProjectName", "Prueba")
            }.Select(x => "<add key=\"" + x.Item1 + "\" value=\"" + CLS_Encryption.Encrypt(x.Item2) + "\" />")) + "</settings></config>";
            File.WriteAllText(Path.Combine(_folder, "Lorvavex.sys"), sys);
        }

        private void FakePhp(string output)
        {
            string php = Path.Combine(_folder, "php", "php.exe");
            File.WriteAllText(php, "#!/bin/sh\nfor a in \"$@\"; do echo \"ARG[$a]\"; done\necho \"" + output + "\"\n");
            Process.Start("chmod", "+x \"" + php + "\"").WaitForExit();
        }

        private ServerZeroResponse Execute(string args)
        {
            return (ServerZeroResponse)new CLS_Execute().ExecuteOption("1", args + " path=" + _folder, _folder);
        }

        [Fact]
        public void OptionA_RunsTheDownloadScriptForThePeriodAndAnswersWithItsOutput()
        {
            FakePhp("TOTAL FOUND: 2");
            string output = Path.Combine(_folder, "xml");

            ServerZeroResponse response = Execute("A 2024-01-01 2024-01-31 1 2 0 " + output + " " + Path.Combine(_folder, "fiel"));

            Assert.True(response.OK, response.Description);
            Assert.Contains("ARG[01-01-2024 00:00:00]", response.Description);
            Assert.Contains("ARG[31-01-2024 00:00:00]", response.Description);
            Assert.Contains("ARG[" + output + "]", response.Description);
            Assert.Contains("ARG[AMBOS]", response.Description);
            Assert.EndsWith("TOTAL FOUND: 2", response.Description);
            Assert.True(Directory.Exists(output));
            Assert.Equal(7, SysFunctions.Global.ProjectId);
            Assert.Contains("Initial Catalog=SistemaPrueba", SysFunctions.Global.EbookConnectionString);
            var data = new DataSet();
            data.ReadXml(new StringReader(response.Data));
            Assert.Equal("1", data.Tables["Response"].Rows[0]["Campo1"]);
        }

        [Fact]
        public void OptionA_WithLastDaysAsksFromThatManyDaysAgoToYesterday()
        {
            FakePhp("TOTAL FOUND: 0");

            ServerZeroResponse response = Execute("A 2024-01-01 2024-01-31 0 2 3 " + Path.Combine(_folder, "xml") + " " + Path.Combine(_folder, "fiel"));

            Assert.True(response.OK, response.Description);
            Assert.Contains("ARG[" + DateTime.Today.AddDays(-3).ToString("dd-MM-yyyy HH:mm:ss") + "]", response.Description);
            Assert.Contains("ARG[" + DateTime.Today.AddSeconds(-1).ToString("dd-MM-yyyy HH:mm:ss") + "]", response.Description);
        }

        [Fact]
        public void OptionA_AnErrorInTheOutputOrAMissingParameterIsAFailedResponse()
        {
            FakePhp("ERROR: Connection error when try to login using FIEL");

            ServerZeroResponse failed = Execute("A 2024-01-01 2024-01-31 1 2 0 " + Path.Combine(_folder, "xml") + " " + Path.Combine(_folder, "fiel"));
            ServerZeroResponse missing = Execute("A 2024-01-01 2024-01-31");
            ServerZeroResponse unknown = Execute("Z");

            Assert.False(failed.OK);
            Assert.Contains("ERROR: Connection error", failed.Description);
            Assert.False(missing.OK);
            Assert.Equal("Hacen falta parámetros", missing.Description);
            Assert.False(unknown.OK);
            Assert.Equal("La opción especificada [Z] no existe", unknown.Description);
        }

        [Fact]
        public void OptionA_WithoutLorvavexSysFails()
        {
            File.Delete(Path.Combine(_folder, "Lorvavex.sys"));

            ServerZeroResponse response = Execute("A 2024-01-01 2024-01-31 1 2 0");

            Assert.False(response.OK);
            Assert.Equal("No se encontró el archivo Lorvavex.sys", response.Description);
        }

        [Fact]
        public void PhpProcess_RunsTheUuidScriptUnderItsExecutionPathWithTheDownloadType()
        {
            FakePhp("TOTAL DOWNLOADED: 1");
            var php = new PhpProcess(_folder);
            string uuids = Path.Combine(_folder, "uuids.txt");

            string parameters = php.GetUUIDParameters(uuids, true, Path.Combine(_folder, "xml"), Path.Combine(_folder, "fiel"), DownloadType.OnlyCanceled);
            string result = php.RunProcess(parameters, 1);

            Assert.Contains("ARG[" + uuids + "]", result);
            Assert.Contains("ARG[1]", result);
            Assert.Contains("ARG[OnlyCanceled]", result);
            Assert.Contains("uuid.php]", result);
            Assert.EndsWith("TOTAL DOWNLOADED: 1\n", result);
        }

        public void Dispose()
        {
            Environment.CurrentDirectory = _currentDirectory;
            try { Directory.Delete(_folder, true); } catch { }
        }
    }
}
