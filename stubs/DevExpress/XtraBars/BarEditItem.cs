// Stand-in for DevExpress DevExpress.XtraBars.BarEditItem, written from this project's callers.
using System;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraBars
{
    /// <summary>An editor in a bar: its value (EditValue) is edited with the kind of editor Edit names.</summary>
    public class BarEditItem : BarItem
    {
        object editValue;
        RepositoryItem edit;

        public RepositoryItem Edit { get { return edit; } set { edit = value; OnChanged(); } }

        public object EditValue
        {
            get { return editValue; }
            set
            {
                if (Equals(editValue, value)) return;
                editValue = value;
                OnChanged();
                EditValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public int EditWidth { get; set; } = 100;

        /// <summary>Width of the editor in the bar.</summary>
        public int Width { get { return EditWidth; } set { EditWidth = value; OnChanged(); } }

        public event EventHandler EditValueChanged;

    }
}
