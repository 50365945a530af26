// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridField, written from this project's callers.
using System.ComponentModel;
using DevExpress.Utils;

namespace DevExpress.XtraPivotGrid
{
    /// <summary>A field of a pivot grid: the data field it reads and the area (rows, columns, data) it is in.</summary>
    public class PivotGridField : Component
    {
        string caption;

        public PivotGridField() { }
        public PivotGridField(string fieldName, PivotArea area) { FieldName = fieldName; Area = area; }

        public string Name { get; set; }
        public string FieldName { get; set; } = "";
        public string Caption { get { return string.IsNullOrEmpty(caption) ? FieldName : caption; } set { caption = value; } }
        public PivotArea Area { get; set; }
        public int AreaIndex { get; set; } = -1;
        public bool Visible { get; set; } = true;
        public int Width { get; set; } = 100;
        public PivotSortOrder SortOrder { get; set; }
        DevExpress.Data.PivotGrid.PivotSummaryType summaryType = DevExpress.Data.PivotGrid.PivotSummaryType.Sum;

        public DevExpress.Data.PivotGrid.PivotSummaryType SummaryType
        {
            get { return summaryType; }
            set
            {
                if (summaryType == value) return;
                summaryType = value;
                SummaryTypeChanged?.Invoke(this, System.EventArgs.Empty);
            }
        }

        public event System.EventHandler SummaryTypeChanged;
        public PivotGridFieldOptions Options { get; } = new PivotGridFieldOptions();
        public FormatInfo CellFormat { get; } = new FormatInfo();
        public FormatInfo TotalCellFormat { get; } = new FormatInfo();
        public FormatInfo ValueFormat { get; } = new FormatInfo();
        public FormatInfo TotalValueFormat { get; } = new FormatInfo();

        public DevExpress.Data.PivotGrid.PivotSummaryDisplayType SummaryDisplayType { get; set; }
        public PivotGridFieldSortBySummaryInfo SortBySummaryInfo { get; } = new PivotGridFieldSortBySummaryInfo();

    }
}
