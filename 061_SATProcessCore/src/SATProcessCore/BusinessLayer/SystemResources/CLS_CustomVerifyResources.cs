using System.Collections.Generic;

namespace SATProcessCore.BusinessLayer.SystemResources
{
    /// <summary>
    /// Resource verification of the service: the database check connects to every monitored
    /// project's database.
    /// </summary>
    public class CLS_CustomVerifyResources : CLS_VerifyResources
    {
        public List<string> ConnectionStrings { get; set; } = new List<string>();

        protected override void VerifyDataBase()
        {
            foreach (string connectionString in ConnectionStrings)
                VerifyDataBaseConnection(connectionString);
        }
    }
}
