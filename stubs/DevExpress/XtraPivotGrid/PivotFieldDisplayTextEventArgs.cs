// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotFieldDisplayTextEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraPivotGrid
{
    /// <summary>Lets a handler replace the text of a row or column header value.</summary>
    public class PivotFieldDisplayTextEventArgs : EventArgs
    {
        public PivotFieldDisplayTextEventArgs(PivotGridField field, object value, string displayText, bool isColumn)
        {
            Field = field; Value = value; DisplayText = displayText; IsColumn = isColumn;
        }
        public PivotGridField Field { get; private set; }
        public object Value { get; private set; }
        public string DisplayText { get; set; }
        public bool IsColumn { get; private set; }
        public PivotGridValueType ValueType { get; set; }
    }
}
