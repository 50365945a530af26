using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace SATProcessCore.Tests
{
    /// <summary>
    /// The menu rows "SATProcessWinForm.dll &amp;USR &amp;PASS &lt;code&gt;": the host calls
    /// CLS_Execute.ExecuteOption(id, "user password code", folder), which signs the user in and
    /// opens the form the code names.
    /// </summary>
    public class DispatcherTests : IClassFixture<Project>
    {
        private readonly Project _project;

        public DispatcherTests(Project project)
        {
            _project = project;
            _project.Reset();
        }

        /// <summary>Runs the option, closing every window it opens; returns its result and the windows seen.</summary>
        private (object Result, List<string> Windows) Run(string args)
        {
            return Closing(() => new SATProcessWinForm.Classes.CLS_Execute().ExecuteOption("1", args, _project.Folder));
        }

        private static (object Result, List<string> Windows) Closing(Func<object> job)
        {
            var seen = new List<string>();
            var closer = new Timer { Interval = 200 };
            closer.Tick += (s, e) =>
            {
                foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
                {
                    string name = form.GetType().Name + ":" + form.Text;
                    if (!seen.Contains(name)) seen.Add(name);
                    form.Close();
                }
            };
            closer.Start();
            try
            {
                return (job(), seen);
            }
            finally
            {
                closer.Stop();
                closer.Dispose();
            }
        }

        [Fact]
        public void Install_OpensTheConfigurationWizard()
        {
            var (result, windows) = Run("admin admin INSTALL");
            Assert.Equal(1, result);
            Assert.Contains(windows, w => w.StartsWith("xSPC500012:"));
        }

        [Fact]
        public void DownloadCenter_OpensItsWindow()
        {
            var (result, windows) = Run("admin admin ANSH");
            Assert.Equal(1, result);
            Assert.Contains(windows, w => w.StartsWith("xSPP120010:"));
        }

        [Fact]
        public void DownloadCenterFields_RefuseAYearWithLetters()
        {
            using (var fields = new SATProcessWinForm.Controls.Ctrl_DownloadCenterTemplateFields())
            {
                fields.Controls.Find("EjercicioTextEdit", true)[0].Text = "ejercicio 2021";
                var (result, windows) = Closing(() => fields.GetDownloadCenterTemplateFields("DiotPorPeriodo"));

                Assert.Null(result);
                Assert.Single(windows);
            }
        }

        [Fact]
        public void UnknownCode_OpensNothing()
        {
            var (result, windows) = Run("admin admin NOPE");

            Assert.Equal(0, result);
            Assert.Empty(windows);
        }
    }
}
