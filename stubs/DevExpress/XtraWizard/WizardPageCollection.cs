// Stand-in for DevExpress DevExpress.XtraWizard.WizardPageCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraWizard
{
    public class WizardPageCollection : Collection<BaseWizardPage>
    {
        readonly WizardControl owner;
        internal WizardPageCollection(WizardControl owner) { this.owner = owner; }

        public void AddRange(BaseWizardPage[] pages)
        {
            foreach (var p in pages) Add(p);
        }

        protected override void InsertItem(int index, BaseWizardPage item) { base.InsertItem(index, item); item.Wizard = owner; owner.ShowPage(); }
    }
}
