using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The projects that use AuditaNET, written from AuditaNET's callers: the procedure check run on each project's eBook
    /// database (VerifySp) and the projects of a multi-company search (xANC110014).
    /// </summary>
    public class CLS_VerifyProyectsBAL
    {
        /// <summary>A project of a multi-company search: its connection, name and the search's pages it holds.</summary>
        public class Business
        {
            public string Conexion { get; set; }

            public string Rfc { get; set; }

            public string IdProyecto { get; set; }

            public string RazonSocial { get; set; }

            /// <summary>The number of pages the project's search returns.</summary>
            public string Paginas { get; set; }

            /// <summary>The search's page numbers that fall in this project, each followed by a comma.</summary>
            public string NumPaginas { get; set; }
        }

        /// <summary>
        /// Creates in the project's eBook database the procedures of this library that it lacks (the one the library
        /// installs on demand: the expense report's).
        /// </summary>
        public void ValidExistProcedures(string ConnectionString)
        {
            new CLS_Reportes_EvveTra_DAL { ConnectionString = ConnectionString }.VerifyStoreProcedureEgresos();
        }
    }
}
