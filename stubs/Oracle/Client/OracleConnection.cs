// Stand-in for ODP.NET's Oracle.ManagedDataAccess.Client.OracleConnection, written from this project's callers.
// No Oracle server can be had here: the "Oracle" database is a database of the SQL Server stand-in on this
// machine, reached through System.Data.SqlClient. The connection string is read as the driver reads it
// (key=value pairs; anything else, such as a JDBC "tcp:thin:@host:port:SID", is refused with ArgumentException)
// and mapped so:
//   Data Source=host:port/SERVICE  (EZ Connect, "//" and port optional, port 1521 by default)
//   Data Source=(DESCRIPTION=(ADDRESS=(PROTOCOL=TCP)(HOST=host)(PORT=port))(CONNECT_DATA=(SERVICE_NAME=SERVICE)))
//     -> Data Source=127.0.0.1,port; Initial Catalog=SERVICE (or the SID)
//   User Id -> User ID, Password -> Password, Connection Timeout -> Connect Timeout.
// The host is never reached: whatever server the code names, the SQL Server stand-in on this machine answers
// on the given port, with its own login (e.g. User Id=sa; Password=StandIn#1).
using System;
using System.Data.Common;
using System.Data.SqlClient;
using System.Text.RegularExpressions;

namespace Oracle.ManagedDataAccess.Client
{
    public sealed class OracleConnection : IDisposable
    {
        string connectionString = string.Empty;

        internal SqlConnection Sql { get; private set; } = new SqlConnection();

        public OracleConnection() { }

        public OracleConnection(string connectionString) { ConnectionString = connectionString; }

        public string ConnectionString
        {
            get { return connectionString; }
            set
            {
                Sql.Dispose();
                Sql = new SqlConnection(ToSqlServer(value ?? string.Empty));
                connectionString = value ?? string.Empty;
            }
        }

        public void Open() { Sql.Open(); }

        public void Close() { Sql.Close(); }

        public OracleTransaction BeginTransaction(System.Data.IsolationLevel isolationLevel)
        {
            return new OracleTransaction(Sql.BeginTransaction(isolationLevel));
        }

        public void Dispose() { Sql.Dispose(); }

        /// <summary>The SqlClient connection string of the stand-in database that an Oracle connection string names.</summary>
        static string ToSqlServer(string oracle)
        {
            var given = new DbConnectionStringBuilder { ConnectionString = oracle };
            var sql = new SqlConnectionStringBuilder();
            if (given.TryGetValue("Data Source", out object source))
            {
                string text = source.ToString().Trim(), port, service;
                if (text.StartsWith("("))
                {
                    port = Part(text, "PORT");
                    service = Part(text, "SERVICE_NAME") ?? Part(text, "SID");
                }
                else
                {
                    var ez = Regex.Match(text, @"^(?://)?[^:/]+(?::(\d+))?(?:/([^:/]+))?");
                    if (!ez.Success) throw new ArgumentException($"Data Source '{text}' is not an Oracle address.");
                    port = ez.Groups[1].Success ? ez.Groups[1].Value : null;
                    service = ez.Groups[2].Success ? ez.Groups[2].Value : null;
                }
                sql.DataSource = "127.0.0.1," + (port ?? "1521");
                if (!string.IsNullOrEmpty(service)) sql.InitialCatalog = service;
            }
            if (given.TryGetValue("User Id", out object user)) sql.UserID = user.ToString();
            if (given.TryGetValue("Password", out object password)) sql.Password = password.ToString();
            if (given.TryGetValue("Connection Timeout", out object timeout)) sql.ConnectTimeout = Convert.ToInt32(timeout);
            return sql.ConnectionString;
        }

        /// <summary>The value of "(KEY=value)" in a connect descriptor.</summary>
        static string Part(string descriptor, string key)
        {
            var m = Regex.Match(descriptor, @"\(\s*" + key + @"\s*=\s*([^)\s]+)\s*\)", RegexOptions.IgnoreCase);
            return m.Success ? m.Groups[1].Value : null;
        }
    }
}
