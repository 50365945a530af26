// Stand-in for DevExpress DevExpress.XtraEditors.Controls.ConvertEditValueEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraEditors.Controls
{
    public class ConvertEditValueEventArgs : EventArgs
    {
        public ConvertEditValueEventArgs(object value) { Value = value; }
        public object Value { get; set; }
        public bool Handled { get; set; }
    }
}
