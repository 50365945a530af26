// Stand-in for DevExpress DevExpress.XtraEditors.FormatConditionRuleExpression, written from this project's callers.
using System;
using System.Collections.Generic;
using System.Data;
using DevExpress.Utils;

namespace DevExpress.XtraEditors
{
    /// <summary>Colours the rows for which Expression holds. The expression is evaluated by DataTable.Select
    /// on the row's table (the criteria the callers write, such as "[Cancelado] = 1", are in its syntax).</summary>
    public class FormatConditionRuleExpression : FormatConditionRuleBase
    {
        string expression;
        DataTable table;
        HashSet<DataRow> matching;

        public string Expression { get { return expression; } set { expression = value; matching = null; } }
        public AppearanceObject Appearance { get; } = new AppearanceObject();

        internal override AppearanceObject Look { get { return Appearance; } }

        internal override bool Matches(object value, object row)
        {
            var dr = ListSource.DataRow(row);
            if (dr == null || string.IsNullOrEmpty(expression)) return false;
            if (!ReferenceEquals(table, dr.Table) || matching == null)
            {
                if (table != null) { table.RowChanged -= Reset; table.RowDeleted -= Reset; }
                table = dr.Table;
                table.RowChanged += Reset;
                table.RowDeleted += Reset;
                try { matching = new HashSet<DataRow>(table.Select(expression)); }
                catch (Exception ex) when (ex is EvaluateException || ex is SyntaxErrorException) { matching = new HashSet<DataRow>(); }
            }
            return matching.Contains(dr);
        }

        void Reset(object sender, DataRowChangeEventArgs e) { matching = null; }
    }
}
