// Stand-in for DevExpress DevExpress.XtraLayout.LayoutControl, written from this project's callers.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace DevExpress.XtraLayout
{
    /// <summary>A container that places its child controls by the items of its Root group.</summary>
    public class LayoutControl : ContainerControl, ISupportInitialize, IStyleController
    {
        LayoutControlGroup root;
        int initializing;

        public LayoutControl()
        {
            // Like the real control, it takes a transparent background (a form's layout shows through).
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            Root = new LayoutControlGroup { GroupBordersVisible = false, Name = "Root" };
        }

        public LayoutControlGroup Root
        {
            get { return root; }
            set
            {
                if (root != null) root.RootOwner = null;
                root = value;
                if (root != null) root.RootOwner = this;
                PerformLayout();
            }
        }

        public OptionsView OptionsView { get; } = new OptionsView();

        public LayoutControlItem AddItem(string text, Control control) { return root.AddItem(text, control); }

        /// <summary>Controls that keep their own height in a taller cell (one-line editors, buttons, labels).</summary>
        internal static bool KeepsHeight(Control c)
        {
            return c is TextEdit && !(c is MemoEdit) || c is SimpleButton || c is LabelControl || c is CheckEdit || c is BaseProgressBarControl;
        }

        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout(e);
            if (initializing > 0 || root == null) return;
            root.ArrangeItems(this, new Rectangle(root.Padding.Left, root.Padding.Top,
                ClientSize.Width - root.Padding.Left - root.Padding.Right, ClientSize.Height - root.Padding.Top - root.Padding.Bottom), true);
        }

        public void BeginInit() { initializing++; }

        public void EndInit()
        {
            if (initializing > 0) initializing--;
            PerformLayout();
        }

        public OptionsCustomizationForm OptionsCustomizationForm { get; } = new OptionsCustomizationForm();

        /// <summary>Items hidden from the layout (offered in the customization form, which the stand-in lacks).</summary>
        public System.Collections.Generic.List<BaseLayoutItem> HiddenItems { get; } = new System.Collections.Generic.List<BaseLayoutItem>();

        public LayoutControlGroup AddGroup(string text)
        {
            var g = new LayoutControlGroup { Text = text };
            root.Items.Add(g);
            return g;
        }


        public OptionsFocus OptionsFocus { get; } = new OptionsFocus();

        public void BeginUpdate() { BeginInit(); }
        public void EndUpdate() { EndInit(); }

    }
}
