// Stand-in for DevExpress DevExpress.XtraWizard.WizardPage, written from this project's callers.
namespace DevExpress.XtraWizard
{
    public class WizardPage : BaseWizardPage
    {

    }
}
