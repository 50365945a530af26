// Stand-in for DevExpress DevExpress.XtraWizard.WizardCommandButtonClickEventArgs, written from this project's callers.
using System.ComponentModel;

namespace DevExpress.XtraWizard
{
    public class WizardCommandButtonClickEventArgs : CancelEventArgs
    {
        public WizardCommandButtonClickEventArgs(BaseWizardPage page) { Page = page; }
        public BaseWizardPage Page { get; private set; }
        public bool Handled { get; set; }
    }
}
