using LORVAVEX.EVRERA.BusinessLayer;
using Xunit;

namespace SATProcessCore.Tests
{
    /// <summary>
    /// The service's options run through CLS_Execute.ExecuteOption(id, "user password option
    /// [parameters]", program folder), as the service host and the menu rows call it.
    /// </summary>
    public class ExecuteOptionTests : IClassFixture<Project>
    {
        private readonly Project _project;

        public ExecuteOptionTests(Project project)
        {
            _project = project;
            _project.Reset();
        }

        private CLS_ServerZeroClient.Response Run(string args)
        {
            return (CLS_ServerZeroClient.Response)new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Execute().ExecuteOption("1", args, _project.Folder);
        }

        [Fact]
        public void WrongPassword_IsRefusedBeforeAnyOption()
        {
            var response = Run("admin wrong CHK");

            Assert.False(response.OK);
            Assert.Equal("El usuario especificado no existe, favor de verificar los datos.", response.Description);
        }

        [Fact]
        public void UnknownOption_IsReported()
        {
            var response = Run("admin admin XYZ");

            Assert.False(response.OK);
            Assert.Equal("La opción especificada [XYZ] no existe", response.Description);
        }
    }
}
