// Stand-in for DevExpress DevExpress.XtraWizard.WizardPageChangingEventArgs, written from this project's callers.
using System.ComponentModel;

namespace DevExpress.XtraWizard
{
    /// <summary>The wizard is about to show Page instead of PrevPage; Cancel keeps PrevPage.</summary>
    public class WizardPageChangingEventArgs : CancelEventArgs
    {
        public WizardPageChangingEventArgs(BaseWizardPage prevPage, BaseWizardPage page, Direction direction) { PrevPage = prevPage; Page = page; Direction = direction; }
        public BaseWizardPage PrevPage { get; private set; }
        public BaseWizardPage Page { get; private set; }
        public Direction Direction { get; private set; }
    }

    public delegate void WizardPageChangingEventHandler(object sender, WizardPageChangingEventArgs e);

    public delegate void WizardCommandButtonClickEventHandler(object sender, WizardCommandButtonClickEventArgs e);
}
