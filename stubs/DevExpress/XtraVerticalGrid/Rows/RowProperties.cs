// Stand-in for DevExpress DevExpress.XtraVerticalGrid.Rows.RowProperties, written from this project's callers.
namespace DevExpress.XtraVerticalGrid.Rows
{
    /// <summary>What a row of a vertical grid shows: a caption and the value of a field (or a set Value).</summary>
    public class RowProperties
    {
        internal System.Action Changed;
        string caption, fieldName;
        object value;

        public string Caption { get { return caption; } set { caption = value; Changed?.Invoke(); } }
        public string FieldName { get { return fieldName; } set { fieldName = value; Changed?.Invoke(); } }
        public object Value { get { return value; } set { this.value = value; Changed?.Invoke(); } }
        public bool ReadOnly { get; set; }
    }
}
