// Stand-in for ODP.NET's Oracle.ManagedDataAccess.Client.OracleDbType, written from this project's callers.
namespace Oracle.ManagedDataAccess.Client
{
    /// <summary>A parameter's Oracle type. A RefCursor is the result set that the SQL Server procedure returns.</summary>
    public enum OracleDbType { Decimal, RefCursor }
}
