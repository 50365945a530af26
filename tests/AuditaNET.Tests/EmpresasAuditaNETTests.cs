using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The company dialog (xANP200114) of the article 69 companies' configuration (xANP200113).</summary>
    public class EmpresasAuditaNETTests : IClassFixture<InstalledProgram>
    {
        private readonly InstalledProgram program;

        public EmpresasAuditaNETTests(InstalledProgram program)
        {
            this.program = program;
        }

        [Fact]
        public void AcceptWithANonNumericId_AsksForTheIdInsteadOfThrowing()
        {
            AuditaNETTests.Within(120, () =>
            {
                program.SignIn();
                using (new DialogCloser())
                using (var window = new AuditaNET.Forms.Articulo69.xANP200114())
                {
                    window.Show();
                    Application.DoEvents();
                    window.TextEditID.Text = "A1";
                    window.textEditEmpresa.Text = "Empresa Norte";
                    typeof(AuditaNET.Forms.Articulo69.xANP200114).GetMethod("AcceptSimpleButton_Click", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(window, new object[] { null, null });
                    Assert.Null(window.nRow);
                    window.Close();
                }
            });
        }
    }
}
