// Stand-in for DevExpress DevExpress.XtraWizard.WelcomeWizardPage, written from this project's callers.
namespace DevExpress.XtraWizard
{
    public class WelcomeWizardPage : BaseWizardPage
    {
        public string IntroductionText { get; set; }
    }
}
