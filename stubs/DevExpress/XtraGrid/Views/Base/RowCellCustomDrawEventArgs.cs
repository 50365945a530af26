// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraGrid.Views.Base
{
    public class RowCellCustomDrawEventArgs : EventArgs
    {
        public RowCellCustomDrawEventArgs(int rowHandle, DevExpress.XtraGrid.Columns.GridColumn column, object cellValue, string displayText, DevExpress.Utils.AppearanceObject appearance)
        { RowHandle = rowHandle; Column = column; CellValue = cellValue; DisplayText = displayText; Appearance = appearance; }
        public int RowHandle { get; private set; }
        public DevExpress.XtraGrid.Columns.GridColumn Column { get; private set; }
        public object CellValue { get; private set; }
        public string DisplayText { get; set; }
        public DevExpress.Utils.AppearanceObject Appearance { get; private set; }
        public bool Handled { get; set; }
        public DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo Cell { get { return cell ?? (cell = new DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo(RowHandle, Column)); } }
        DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo cell;
    }
}
