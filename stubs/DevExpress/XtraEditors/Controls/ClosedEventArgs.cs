// Stand-in for DevExpress DevExpress.XtraEditors.Controls.ClosedEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraEditors.Controls
{
    public class ClosedEventArgs : EventArgs
    {
    }
}
