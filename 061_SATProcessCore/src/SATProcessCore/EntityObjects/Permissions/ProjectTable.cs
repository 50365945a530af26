using System.Data;

namespace SATProcessCore.EntityObjects.Permissions
{
    /// <summary>
    /// Shared empty table layout for listing projects.
    /// </summary>
    public class ProjectTable
    {
        private static DataTable TABLE_PROJECTS;
        public static DataTable GetStructure()
        {
            // Built once and then reused, so every caller gets the same instance.
            if (TABLE_PROJECTS == null)
            {
                TABLE_PROJECTS = new DataTable();
                TABLE_PROJECTS.Columns.Add(new DataColumn("PROJECTID"));
                TABLE_PROJECTS.Columns.Add(new DataColumn("PROJECTNAME"));
                TABLE_PROJECTS.Columns.Add(new DataColumn("ConnectionString"));
            }

            // Rows are cleared on every call, which also empties a table an earlier caller still
            // holds.
            TABLE_PROJECTS.Rows.Clear();
            return TABLE_PROJECTS;
        }
    }
}
