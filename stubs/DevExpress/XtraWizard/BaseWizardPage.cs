// Stand-in for DevExpress DevExpress.XtraWizard.BaseWizardPage, written from this project's callers.
using System.Windows.Forms;

namespace DevExpress.XtraWizard
{
    /// <summary>A page of a WizardControl: a panel with a title (Text) and a description.</summary>
    public class BaseWizardPage : Panel
    {
        public string DescriptionText { get; set; }

        public event WizardPageValidatingEventHandler PageValidating;

        /// <summary>Asks the PageValidating handlers whether the wizard may leave this page.</summary>
        internal bool Validate(Direction direction)
        {
            if (PageValidating == null) return true;
            var e = new WizardPageValidatingEventArgs(direction);
            PageValidating(this, e);
            if (!e.Valid && !string.IsNullOrEmpty(e.ErrorText)) MessageBox.Show(e.ErrorText, Text);
            return e.Valid;
        }

        bool allowNext = true, allowBack = true, allowCancel = true;

        internal WizardControl Wizard { get; set; }

        public bool AllowNext { get { return allowNext; } set { allowNext = value; if (Wizard != null) Wizard.ShowPage(); } }
        public bool AllowBack { get { return allowBack; } set { allowBack = value; if (Wizard != null) Wizard.ShowPage(); } }
        public bool AllowCancel { get { return allowCancel; } set { allowCancel = value; if (Wizard != null) Wizard.ShowPage(); } }

    }
}
