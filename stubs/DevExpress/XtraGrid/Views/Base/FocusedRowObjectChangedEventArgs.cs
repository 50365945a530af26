// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.FocusedRowObjectChangedEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraGrid.Views.Base
{
    public class FocusedRowObjectChangedEventArgs : EventArgs
    {
        public FocusedRowObjectChangedEventArgs(int rowHandle, object row) { RowHandle = rowHandle; Row = row; }
        public int RowHandle { get; private set; }
        public object Row { get; private set; }
    }
}
