// Stand-in for Crystal Reports CrystalDecisions.Shared.ParameterFields, written from this project's callers.
using System;
using System.Collections.Generic;

namespace CrystalDecisions.Shared
{
    public class ParameterFields : List<IParameterField>
    {
        /// <summary>The parameter of that name, or Nothing when the report declares none.</summary>
        public IParameterField this[string name]
        {
            get { return Find(p => string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase)); }
        }
    }
}
