using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Linq;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The projects' settings window (xANC740010) and the file it saves in the working folder (EmpresasProyectosConfig.xml).</summary>
    public class ProjectsConfigTests
    {
        [Fact]
        public void SavingALoadedFile_KeepsTheProjectKeyAndAnAmpersandInTheName()
        {
            string folder = Path.Combine(Path.GetTempPath(), "auditanet-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            string file = Path.Combine(folder, "EmpresasProyectosConfig.xml");
            File.WriteAllText(file, "<?xml version=\"1.0\" encoding=\"UTF-8\"?><Empresas><Empresa Licencia=\"ABCD-1234-EFGH-5678\">" +
                "<Sucursal Id=\"7\" Proyecto=\"López &amp; Hijos\" Active=\"1\" EbookDatabase=\"Ebook7\" UserDatabase=\"Pass7\" EstuderDatabase=\"Estuder7\" CveProyecto=\"LOPEZ01\" />" +
                "</Empresa></Empresas>");
            string previous = Environment.CurrentDirectory;
            try
            {
                Environment.CurrentDirectory = folder;
                AuditaNETTests.Within(60, () =>
                {
                    using (var ticker = new Timer { Interval = 200 })
                    using (var window = new AuditaNET.Forms.Dalnolio.xANC740010())
                    {
                        // closes the "Datos Guardados" message
                        ticker.Tick += (s, e) => Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name.Contains("MessageBox")).ToList().ForEach(f => f.Close());
                        ticker.Start();
                        window.Show();
                        for (DateTime end = DateTime.Now.AddSeconds(2); DateTime.Now < end; System.Threading.Thread.Sleep(50))
                            Application.DoEvents();
                        typeof(AuditaNET.Forms.Dalnolio.xANC740010).GetMethod("SaveButton_ItemClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(window, new object[] { null, null });
                        Application.DoEvents();
                        window.Close();
                    }
                });
            }
            finally
            {
                Environment.CurrentDirectory = previous;
            }
            XElement saved = XDocument.Parse(File.ReadAllText(file)).Root.Descendants("Sucursal").Single();
            try { Directory.Delete(folder, true); } catch { }
            Assert.Equal("LOPEZ01", (string)saved.Attribute("CveProyecto"));
            Assert.Equal("López & Hijos", (string)saved.Attribute("Proyecto"));
        }
    }
}
