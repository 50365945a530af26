// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.InitNewRowEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraGrid.Views.Grid
{
    public class InitNewRowEventArgs : EventArgs
    {
        public InitNewRowEventArgs(int rowHandle) { RowHandle = rowHandle; }
        public int RowHandle { get; private set; }
    }
}
