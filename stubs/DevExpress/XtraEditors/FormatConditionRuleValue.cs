// Stand-in for DevExpress DevExpress.XtraEditors.FormatConditionRuleValue, written from this project's callers.
using System;
using DevExpress.Utils;

namespace DevExpress.XtraEditors
{
    /// <summary>Colours a cell (or row) whose value compares to Value1 (and Value2) as Condition says.</summary>
    public class FormatConditionRuleValue : FormatConditionRuleBase
    {
        public FormatCondition Condition { get; set; }
        public object Value1 { get; set; }
        public object Value2 { get; set; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();

        internal override AppearanceObject Look { get { return Appearance; } }

        static int Compare(object a, object b)
        {
            if (a == null || a is DBNull || b == null || b is DBNull) return (a == null || a is DBNull ? 0 : 1) - (b == null || b is DBNull ? 0 : 1);
            try { return Convert.ToDecimal(a).CompareTo(Convert.ToDecimal(b)); }
            catch (Exception) { return string.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.CurrentCulture); }
        }

        internal override bool Matches(object value)
        {
            switch (Condition)
            {
                case FormatCondition.Equal: return ListSource.SameValue(value, Value1);
                case FormatCondition.Less: return Compare(value, Value1) < 0;
                case FormatCondition.Greater: return Compare(value, Value1) > 0;
                case FormatCondition.Between: return Compare(value, Value1) >= 0 && Compare(value, Value2) <= 0;
                default: return false;
            }
        }
    }
}
