// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItem, written from this project's callers.
using System;
using System.ComponentModel;
using DevExpress.Utils;

namespace DevExpress.XtraEditors.Repository
{
    /// <summary>The settings of an editor (its Properties), or an editor kind a grid column edits with.</summary>
    public class RepositoryItem : Component, ISupportInitialize
    {
        readonly AppearanceObject appearance = new AppearanceObject();
        bool readOnly;
        string nullText = "";

        public RepositoryItem()
        {
            appearance.Changed += (s, e) => { if (OwnerEdit != null) appearance.ApplyTo(OwnerEdit); };
        }

        /// <summary>The editor whose Properties these are; null for a grid column's editor.</summary>
        internal BaseEdit OwnerEdit { get; set; }

        /// <summary>Called when a setting the editor shows has changed.</summary>
        protected void Refresh()
        {
            if (OwnerEdit != null) OwnerEdit.OnPropertiesChanged();
        }

        public AppearanceObject Appearance { get { return appearance; } }

        public bool ReadOnly { get { return readOnly; } set { readOnly = value; Refresh(); } }

        public string NullText { get { return nullText; } set { nullText = value; Refresh(); } }

        public bool AutoHeight { get; set; } = true;

        public string Name { get; set; }
        public DevExpress.XtraEditors.Controls.EditValueChangedFiringMode EditValueChangedFiringMode { get; set; }

        public event EventHandler EditValueChanged;

        /// <summary>Raised when the editor, or a grid cell edited with this kind, is clicked.</summary>
        public event EventHandler Click;

        internal void RaiseClick(object sender) { Click?.Invoke(sender, EventArgs.Empty); }

        public event EventHandler DoubleClick;
        public event System.Windows.Forms.KeyEventHandler KeyDown;
        public event System.Windows.Forms.KeyPressEventHandler KeyPress;

        internal void RaiseDoubleClick(object sender) { DoubleClick?.Invoke(sender, EventArgs.Empty); }
        internal void RaiseKeyDown(object sender, System.Windows.Forms.KeyEventArgs e) { KeyDown?.Invoke(sender, e); }
        internal void RaiseKeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e) { KeyPress?.Invoke(sender, e); }

        internal void RaiseEditValueChanged(object sender) { EditValueChanged?.Invoke(sender, EventArgs.Empty); }

        public void BeginInit() { }

        public void EndInit() { Refresh(); }

        public object Tag { get; set; }
        public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new DevExpress.LookAndFeel.UserLookAndFeel();
        public AppearanceObject AppearanceReadOnly { get; } = new AppearanceObject();
        public AppearanceObject AppearanceFocused { get; } = new AppearanceObject();
        public FormatInfo DisplayFormat { get; } = new FormatInfo();
        public FormatInfo EditFormat { get; } = new FormatInfo();
    }
}
