// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraGrid.Views.Grid
{
    /// <summary>Lets a handler choose the editor of one cell; the project's handler does nothing with it.</summary>
    public class CustomRowCellEditEventArgs : EventArgs
    {
    }
}
