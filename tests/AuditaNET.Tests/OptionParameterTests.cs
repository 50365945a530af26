using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using AuditaNET.Classes;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>Options run with fewer parameters than their fullest command line: the window still opens.</summary>
    public class OptionParameterTests : IClassFixture<ProgramDatabase>
    {
        private readonly ProgramDatabase db;

        public OptionParameterTests(ProgramDatabase db)
        {
            this.db = db;
        }

        private List<string> RunOption(string option, params string[] parameters)
        {
            LORVAVEX.EVRERA.GLOBAL.CONFIG = null;
            Assert.Equal(string.Empty, new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Execute().Login(new[] { "admin", "admin", option }, db.Folder));
            var menuOption = new CLS_MenuOptions(option);
            menuOption.ParameterList.AddRange(parameters);
            using (var closer = new DialogCloser())
            {
                menuOption.PerformOption();
                Application.DoEvents();
                return closer.Windows;
            }
        }

        [Fact]
        public void OptionsWithoutTheirOptionalLastParameter_OpenTheirWindow()
        {
            AuditaNETTests.Within(60, () =>
            {
                // ANAI2 with only the auto-mail flag, no day count
                Assert.Contains("AuditaNET.Forms.xANR110015", RunOption("ANAI2", "0"));
                // ANBQWS with issued, received and months back, no month division
                Assert.Contains("AuditaNET.Forms.xANC770010", RunOption("ANBQWS", "1", "1", "3"));
            });
        }
    }
}
