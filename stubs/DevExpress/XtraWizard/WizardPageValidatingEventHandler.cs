// Stand-in for DevExpress DevExpress.XtraWizard.WizardPageValidatingEventHandler, written from this project's callers.
namespace DevExpress.XtraWizard
{
    public delegate void WizardPageValidatingEventHandler(object sender, WizardPageValidatingEventArgs e);
}
