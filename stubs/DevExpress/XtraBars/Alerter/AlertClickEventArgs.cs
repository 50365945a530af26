// Stand-in for DevExpress DevExpress.XtraBars.Alerter.AlertClickEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraBars.Alerter
{
    public class AlertClickEventArgs : EventArgs
    {
        public AlertClickEventArgs(AlertInfo info) { Info = info; }
        public AlertInfo Info { get; private set; }
    }
}
