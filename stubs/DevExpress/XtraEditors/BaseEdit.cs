// Stand-in for DevExpress DevExpress.XtraEditors.BaseEdit, written from this project's callers.
using System;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>An editor: a value (EditValue) shown by a hosted WinForms control, with its settings in Properties.</summary>
    public class BaseEdit : BaseControl
    {
        readonly RepositoryItem properties;
        object editValue;
        bool showing;

        public BaseEdit()
        {
            properties = CreateProperties();
            properties.OwnerEdit = this;
        }

        /// <summary>The settings object of this editor kind.</summary>
        protected virtual RepositoryItem CreateProperties() { return new RepositoryItem(); }

        public RepositoryItem Properties { get { return properties; } }

        public event EventHandler EditValueChanged;
        public event DevExpress.XtraEditors.Controls.ConvertEditValueEventHandler FormatEditValue;

        public event DevExpress.XtraEditors.Controls.ChangingEventHandler EditValueChanging;

        /// <summary>Asks EditValueChanging handlers; false when one cancels.</summary>
        protected bool Allow(ref object value)
        {
            if (EditValueChanging == null) return true;
            var e = new DevExpress.XtraEditors.Controls.ChangingEventArgs(editValue, value);
            EditValueChanging(this, e);
            value = e.NewValue;
            return !e.Cancel;
        }

        public virtual object EditValue
        {
            get { return editValue; }
            set
            {
                if (Equals(editValue, value) || !Allow(ref value)) return;
                editValue = value;
                ShowValue();
                OnEditValueChanged();
            }
        }

        /// <summary>Takes a value the user entered in the hosted control.</summary>
        protected void SetValueFromUser(object value)
        {
            if (showing || Equals(editValue, value)) return;
            if (!Allow(ref value)) { ShowValue(); return; }
            editValue = value;
            IsModified = true;
            OnEditValueChanged();
        }

        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);
            properties.RaiseDoubleClick(this);
        }

        protected override void OnKeyDown(System.Windows.Forms.KeyEventArgs e)
        {
            base.OnKeyDown(e);
            properties.RaiseKeyDown(this, e);
        }

        protected override void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            properties.RaiseKeyPress(this, e);
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            properties.RaiseClick(this);
        }

        protected virtual void OnEditValueChanged()
        {
            base.OnTextChanged(EventArgs.Empty);
            EditValueChanged?.Invoke(this, EventArgs.Empty);
            properties.RaiseEditValueChanged(this);
        }

        /// <summary>Puts EditValue into the hosted control.</summary>
        protected void ShowValue()
        {
            showing = true;
            try { ShowValueCore(editValue); }
            finally { showing = false; }
        }

        protected virtual void ShowValueCore(object value) { }

        protected internal virtual void OnPropertiesChanged() { ShowValue(); }

        /// <summary>The text the editor shows for its value.</summary>
        protected virtual string DisplayText(object value)
        {
            if (FormatEditValue != null)
            {
                var e = new DevExpress.XtraEditors.Controls.ConvertEditValueEventArgs(value);
                FormatEditValue(this, e);
                if (e.Handled) return Convert.ToString(e.Value);
            }
            if (value == null || value is DBNull) return "";
            return string.IsNullOrEmpty(properties.DisplayFormat.FormatString) ? Convert.ToString(value) : properties.DisplayFormat.GetDisplayText(value);
        }

        public override string Text
        {
            get { return DisplayText(editValue); }
            set { EditValue = value; }
        }

        internal bool IsModified { get; set; }

        public bool ReadOnly { get { return properties.ReadOnly; } set { properties.ReadOnly = value; } }
    }
}
