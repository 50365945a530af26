// Stand-in for DevExpress DevExpress.XtraWaitForm.WaitForm, written from this project's callers.
using System;
using DevExpress.XtraEditors;

namespace DevExpress.XtraWaitForm
{
    /// <summary>A "please wait" form that SplashScreenManager shows; subclasses show the caption and description.</summary>
    public class WaitForm : XtraForm
    {
        public WaitForm()
        {
            ShowInTaskbar = false;
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
        }

        public virtual void SetCaption(string caption) { }
        public virtual void SetDescription(string description) { }
        internal virtual void ProcessCommand(Enum cmd, object arg) { }
    }
}
