// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.CustomMasterRowEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraGrid.Views.Grid
{
    public class CustomMasterRowEventArgs : EventArgs
    {
        public CustomMasterRowEventArgs(int rowHandle) { RowHandle = rowHandle; }
        public int RowHandle { get; private set; }
        public int RelationIndex { get; set; }
    }
}
