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
            // The layout is built once and then reused as a template for every caller.
            if (TABLE_PROJECTS == null)
            {
                DataTable table = new DataTable();
                table.Columns.Add(new DataColumn("PROJECTID"));
                table.Columns.Add(new DataColumn("PROJECTNAME"));
                table.Columns.Add(new DataColumn("ConnectionString"));
                TABLE_PROJECTS = table;
            }

            // Each call returns its own empty copy of the layout.
            return TABLE_PROJECTS.Clone();
        }
    }
}
