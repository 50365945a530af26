using System.Data;

namespace ServerZeroCore
{
    /// <summary>
    /// Configuration of a ServerZero installation as its CONFIG\ServerZeroConfig.xml keeps it: a
    /// data set with one GeneralConfig row (client alias, host and port, whether it can be
    /// monitored, service port, Windows user).
    /// </summary>
    public class DS_Configuration : DataSet
    {
        public DS_Configuration()
        {
            DataSetName = "DS_Configuration";
            Tables.Add(new GeneralConfigDataTable());
        }

        public GeneralConfigDataTable GeneralConfig
        {
            get { return (GeneralConfigDataTable)Tables["GeneralConfig"]; }
        }

        public class GeneralConfigDataTable : TypedTableBase<DataRow>
        {
            public GeneralConfigDataTable()
            {
                TableName = "GeneralConfig";
                foreach (string column in new[] { "ClientAlias", "ClientHostName", "ClientPort", "IsMonitorable", "ServicePort", "WinUser" })
                    Columns.Add(column, typeof(string));
            }

            public int Count { get { return Rows.Count; } }
        }
    }
}
