using System;
using System.IO;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using NorlaTix.Tests;
using Xunit;

// Windows Forms under Mono keeps one toolkit thread, and the programs keep their configuration
// and user in GLOBAL: the tests run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace SATProcessCore.Tests
{
    /// <summary>
    /// A program folder whose Lorvavex.config names the SQL Server stand-in's System, Pass and
    /// Estuder databases (first user admin/admin), as the menu rows' programs read it.
    /// </summary>
    public sealed class Project : IDisposable
    {
        public SqlServerStandIn Sql { get; } = new SqlServerStandIn();
        public string Folder { get; } = Path.Combine(Path.GetTempPath(), "satproc-" + Guid.NewGuid().ToString("N"));

        public Project()
        {
            Directory.CreateDirectory(Folder);
            string server = "127.0.0.1," + Sql.Port;
            var config = new CLS_Config99("Lorvavex", Folder)
            {
                Server = server, Username = "sa", Password = "StandIn#1", DbSystem = "System",
                ServerPassword = server, UsernamePassword = "sa", PasswordPassword = "StandIn#1", DbPass = "Pass",
                ServerEstuder = server, UsernameEstuder = "sa", PasswordEstuder = "StandIn#1", DbEstuder = "Estuder",
                ProjectCode = "1"
            };
            config.Read();
            config.ProjectName = "Demo";
            config.Save();
            // The installation's marker file, which the project permissions (Permisos.cfg) require beside the program.
            File.WriteAllText(Path.Combine(SATProcessCore.DataLayer.Permissions.CLS_ProjectPermissionFile_DAL.Directory, "Lorvavex.sys"), "");
        }

        /// <summary>Forgets the configuration and user a previous test left in GLOBAL.</summary>
        public void Reset()
        {
            GLOBAL.CONFIG = null;
            GLOBAL.gUsuario = null;
        }

        public string System => Sql.ConnectionString("System");

        public void Dispose()
        {
            Sql.Dispose();
            try { Directory.Delete(Folder, true); } catch { }
        }
    }
}
