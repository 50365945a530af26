// Stand-in for ODP.NET's Oracle.ManagedDataAccess.Client.OracleParameterCollection, written from this project's callers.
using System.Collections.Generic;

namespace Oracle.ManagedDataAccess.Client
{
    public sealed class OracleParameterCollection : List<OracleParameter>
    {
        public new OracleParameter Add(OracleParameter parameter)
        {
            base.Add(parameter);
            return parameter;
        }

        public OracleParameter Add(string parameterName, OracleDbType type) { return Add(new OracleParameter(parameterName, type)); }
    }
}
