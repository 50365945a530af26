// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.BaseView, written from this project's callers.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace DevExpress.XtraGrid.Views.Base
{
    /// <summary>A way of showing a GridControl's data; the grid's hosted DataGridView does the showing.</summary>
    public class BaseView : Component, ISupportInitialize
    {
        GridControl gridControl;
        int updating;

        public GridControl GridControl
        {
            get { return gridControl; }
            set { gridControl = value; }
        }

        public string Name { get; set; }

        /// <summary>The list the view shows.</summary>
        public virtual object DataSource { get { return null; } }

        /// <summary>The hosted DataGridView while this view is the grid's main view.</summary>
        internal DataGridView Table { get { return gridControl != null && gridControl.MainView == this ? gridControl.Table : null; } }

        /// <summary>Binds the grid's data to its DataGridView (called when the view or the data changes).</summary>
        internal virtual void Bind() { }

        internal bool Updating { get { return updating > 0; } }

        public void BeginUpdate() { updating++; }

        public void EndUpdate()
        {
            if (updating > 0) updating--;
            if (updating == 0) Bind();
        }

        public void BeginInit() { updating++; }

        public void EndInit() { EndUpdate(); }

        public virtual void RefreshData() { Bind(); }

        public event EventHandler Click;
        public event EventHandler DoubleClick;
        public event KeyEventHandler KeyDown;
        internal event KeyEventHandler KeyUp;
        public event KeyPressEventHandler KeyPress;
        public event MouseEventHandler MouseDown;
        public event MouseEventHandler MouseUp;

        internal void RaiseClick(EventArgs e) { Click?.Invoke(this, e); }
        internal void RaiseDoubleClick(EventArgs e) { DoubleClick?.Invoke(this, e); }
        internal void RaiseKeyDown(KeyEventArgs e) { KeyDown?.Invoke(this, e); }
        internal void RaiseKeyUp(KeyEventArgs e) { KeyUp?.Invoke(this, e); }
        internal void RaiseKeyPress(KeyPressEventArgs e) { KeyPress?.Invoke(this, e); }
        internal void RaiseMouseDown(MouseEventArgs e) { MouseDown?.Invoke(this, e); }
        internal void RaiseMouseUp(MouseEventArgs e) { MouseUp?.Invoke(this, e); }
    }
}
