// Stand-in for DevExpress DevExpress.XtraWizard.CompletionWizardPage, written from this project's callers.
namespace DevExpress.XtraWizard
{
    public class CompletionWizardPage : BaseWizardPage
    {
        public string IntroductionText { get; set; }
    }
}
