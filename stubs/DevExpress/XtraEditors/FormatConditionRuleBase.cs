// Stand-in for DevExpress DevExpress.XtraEditors.FormatConditionRuleBase, written from this project's callers.
namespace DevExpress.XtraEditors
{
    /// <summary>A conditional-format rule: whether a value matches it.</summary>
    public class FormatConditionRuleBase
    {
        internal virtual bool Matches(object value) { return false; }

        /// <summary>Whether the rule holds for a cell's value in a data row (a DataRowView, DataRow or object).</summary>
        internal virtual bool Matches(object value, object row) { return Matches(value); }
        internal virtual DevExpress.Utils.AppearanceObject Look { get { return null; } }
    }
}
