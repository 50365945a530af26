// Stand-in for DevExpress DevExpress.XtraGrid.Views.Printing.CancelPrintRowEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraGrid.Views.Printing
{
    public class CancelPrintRowEventArgs : EventArgs
    {
        public int RowHandle { get; set; }
        public int Level { get; set; }
        public bool Cancel { get; set; }
        public DevExpress.XtraPrinting.PrintingSystemBase PS { get; set; }
        public object PrintingSystem { get; set; }
        public int Y { get; set; }
    }
}
