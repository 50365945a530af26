// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemLookUpEditBase, written from this project's callers.
using System.Collections;

namespace DevExpress.XtraEditors.Repository
{
    /// <summary>The list a lookup editor offers: rows of DataSource, shown by DisplayMember, valued by ValueMember.</summary>
    public class RepositoryItemLookUpEditBase : RepositoryItemPopupBase
    {
        object dataSource;
        string displayMember = "", valueMember = "";

        public object DataSource { get { return dataSource; } set { dataSource = value; Refresh(); } }
        public string DisplayMember { get { return displayMember; } set { displayMember = value ?? ""; Refresh(); } }
        public string ValueMember { get { return valueMember; } set { valueMember = value ?? ""; Refresh(); } }

        internal IList Rows() { return ListSource.Rows(dataSource, null); }

        internal object KeyOf(object row) { return ListSource.Field(row, valueMember); }

        internal string DisplayOf(object row)
        {
            object v = ListSource.Field(row, displayMember);
            return v == null || v is System.DBNull ? "" : v.ToString();
        }

        /// <summary>The row whose ValueMember equals the value, or null.</summary>
        internal object GetDataSourceRowByKeyValue(object keyValue)
        {
            foreach (object row in Rows())
                if (ListSource.SameValue(KeyOf(row), keyValue)) return row;
            return null;
        }

    }
}
