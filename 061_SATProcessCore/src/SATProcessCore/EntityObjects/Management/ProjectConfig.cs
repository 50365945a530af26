using System.Data;

namespace SATProcessCore.EntityObjects.Management
{
    /// <summary>
    /// Connection settings for the central project and the current one, plus the table of all
    /// projects with their connection strings.
    /// </summary>
    public class ProjectConfig
    {
        /// <summary>
        /// Tabla con los proyectos y su connectionstring
        /// </summary>
        public DataTable ProjectsTable { get; set; }

        /// <summary>
        /// Proyecto central
        /// </summary>
        public string CentralConnectionString { get; set; }

        /// <summary>
        /// Proyecto de la conexion actual
        /// </summary>
        public string CurrentConnectionString { get; set; }

        /// <summary>
        /// ID del proyecto central
        /// </summary>
        public int CentralProjectId { get; set; }

        /// <summary>
        /// ID del proyecto de la conexion actual
        /// </summary>
        public int CurrentProjectId { get; set; }

        public bool Monitored { get; set; }

        /// <summary>
        /// Indica si el proyecto es el monitor central
        /// </summary>
        public bool IsCentral { get; set; }

        /// <summary>
        /// Indica si el proyecto tiene el modulo SAT Process
        /// </summary>
        public bool HasSatProcess { get; set; }

        /// <summary>
        /// License
        /// </summary>
        public string License { get; set; }

        /// <summary>
        /// Constructor de clase
        /// </summary>
        public ProjectConfig()
        {
            // Creates the table with its three columns so rows can be added by these names.
            ProjectsTable = new DataTable();
            ProjectsTable.Columns.Add(new DataColumn("PROJECTID"));
            ProjectsTable.Columns.Add(new DataColumn("PROJECTNAME"));
            ProjectsTable.Columns.Add(new DataColumn("ConnectionString"));
            // The table is new, so this leaves it empty as before.
            ProjectsTable.Rows.Clear();
        }
    }
}
