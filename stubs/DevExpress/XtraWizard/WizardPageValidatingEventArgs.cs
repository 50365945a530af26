// Stand-in for DevExpress DevExpress.XtraWizard.WizardPageValidatingEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraWizard
{
    public class WizardPageValidatingEventArgs : EventArgs
    {
        public WizardPageValidatingEventArgs(Direction direction) { Direction = direction; }
        public Direction Direction { get; private set; }
        public bool Valid { get; set; } = true;
        public string ErrorText { get; set; }
    }
}
