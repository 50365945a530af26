using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The high-volume CFDI window xANC110012_AltoVolumen.</summary>
    public class xANC110012_AltoVolumenTests : IClassFixture<WindowJobProgram>
    {
        private readonly WindowJobProgram program;

        public xANC110012_AltoVolumenTests(WindowJobProgram program)
        {
            this.program = program;
        }

        [Fact]
        public void AGroupSelectedBeforeAnyMonthlySearch_LeavesTheWindowUsable()
        {
            AuditaNETTests.Within(120, () =>
            {
                program.SignIn();
                var flags = BindingFlags.NonPublic | BindingFlags.Instance;
                Func<object, string, object> field = (o, name) => typeof(AuditaNET.Forms.xANC110012_AltoVolumen).GetField(name, flags).GetValue(o);
                using (var closer = new DialogCloser())
                using (var window = new AuditaNET.Forms.xANC110012_AltoVolumen { CurrentSatellite = AuditaNET.Forms.xANC110012_AltoVolumen.SatelliteType.AuditaNET })
                {
                    // shown and loaded (its Load handler, which no designer wires, run as its reload runs it)
                    window.Show();
                    typeof(AuditaNET.Forms.xANC110012_AltoVolumen).GetMethod("xANC110012_AltoVolumen_Load", flags).Invoke(window, new object[] { window, EventArgs.Empty });
                    Application.DoEvents();
                    int shown = closer.Windows.Count;
                    // group 5 chosen in the pivot while no month has been searched
                    var groups = (AuditaNET.Controls.CTRL_GeneralAgrupacion)field(window, "ctrL_GeneralAgrupacion1");
                    groups.AgrupacionIdList = new List<int> { 5 };
                    typeof(AuditaNET.Forms.xANC110012_AltoVolumen).GetMethod("ctrL_GeneralAgrupacion1_FocuserRowChanged", flags).Invoke(window, new object[] { groups, EventArgs.Empty });
                    // the failure is told, and the window is left to search
                    Assert.Equal(shown + 1, closer.Windows.Count);
                    Assert.False(((Control)field(window, "LoadingSplash")).Visible);
                    Assert.True(groups.pivot.Enabled);
                    Assert.True(((Control)field(window, "NextsimpleButton")).Enabled);
                    Assert.True(((Control)field(window, "PrevsimpleButton")).Enabled);
                    window.Close();
                }
            });
        }
    }
}
