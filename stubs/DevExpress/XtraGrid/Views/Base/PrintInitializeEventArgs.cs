// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.PrintInitializeEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraGrid.Views.Base
{
    public class PrintInitializeEventArgs : EventArgs
    {
        public object PrintingSystem { get; set; }
    }
}
