using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The file-count report of the XML import window (xANU310010).</summary>
    public class FileCountTests : IClassFixture<InstalledProgram>
    {
        private readonly InstalledProgram program;

        public FileCountTests(InstalledProgram program)
        {
            this.program = program;
        }

        [Fact]
        public void CountOfAFolderThatIsNotThere_ShowsTheErrorAlone()
        {
            AuditaNETTests.Within(120, () =>
            {
                program.SignIn();
                using (var closer = new DialogCloser())
                {
                    var window = new AuditaNET.Forms.Utilerias.xANU310010 { Ruta = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) };
                    window.Show();
                    Application.DoEvents();
                    // the count as the hidden button's thread runs it, here on the window's thread
                    typeof(AuditaNET.Forms.Utilerias.xANU310010).GetMethod("ConteoArchivos", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(window, null);
                    for (int i = 0; i < 20; i++)
                    {
                        Application.DoEvents();
                        System.Threading.Thread.Sleep(100);
                    }
                    // the error's message, and no "finished" message after it on the closed window
                    Assert.Equal(new[] { "Error" }, closer.Titles);
                }
            });
        }
    }
}
