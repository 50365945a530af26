// Stand-in for DevExpress DevExpress.XtraEditors.SearchLookUpEdit, written from this project's callers.
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    public class SearchLookUpEdit : LookUpEditBase
    {
        protected override RepositoryItem CreateProperties() { return new RepositoryItemSearchLookUpEdit(); }

        public new RepositoryItemSearchLookUpEdit Properties { get { return (RepositoryItemSearchLookUpEdit)base.Properties; } }
    }
}
