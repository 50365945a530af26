/*
 * Builds a user control for entering UUIDs into a multi-line memo, with a paste button that
 * replaces the memo text with the clipboard text and a clear button that empties it. The
 * constructor creates the child controls and arranges them in a layout control that fills this
 * control. Callers read the entered text through the public memo field.
 */
using DevExpress.Utils;
using DevExpress.XtraEditors;
using DevExpress.XtraLayout;
using System;
using System.ComponentModel;
using System.Windows.Forms;
using AuditaNET;

namespace AuditaNET.Forms
{
    public class TextDialog : DevExpress.XtraEditors.XtraUserControl
    {
        /// <summary>
        /// Public so the hosting form can read or set the entered text; both button handlers write
        /// only to this editor.
        /// </summary>
        public MemoEdit TextMemoEdit = new MemoEdit();
        private DevExpress.Utils.ImageCollection ImagesCollection = new DevExpress.Utils.ImageCollection();
        /// <summary>
        /// Resources are looked up under the named form type, so the image stream key read in the
        /// constructor must exist among that type's resources for the buttons to get images.
        /// </summary>
        private readonly ComponentResourceManager Resources = new System.ComponentModel.ComponentResourceManager(typeof(AuditaNET.Forms.Dalnolio.xANC730010));
        private LayoutControl RootLayoutControl = new LayoutControl();
        public TextDialog()
        {
            this.RootLayoutControl.Name = "RootLayoutControl";
            this.RootLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Controls.Add(this.RootLayoutControl);
            // The buttons refer to this collection by index 0 and 1, so the stream must hold at
            // least two images for both buttons to show one.
            this.ImagesCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(this.Resources.GetObject("smallimageCollection.ImageStream")));

            LabelControl UUIDLabelControl = new DevExpress.XtraEditors.LabelControl() { Name = "UUIDLabelControl", Text = "Ingresar UUID's" };

            SimpleButton CleanButton = new DevExpress.XtraEditors.SimpleButton() { Name = "CleanButton", Text = "Limpiar", Width = 100, AutoWidthInLayoutControl = false};
            CleanButton.Click += CleanButton_Click;
            CleanButton.ImageOptions.ImageList = this.ImagesCollection;
            CleanButton.ImageOptions.ImageIndex = 0;

            SimpleButton PasteButton = new DevExpress.XtraEditors.SimpleButton() { Name = "PasteButton", Text = "Pegar", Width = 100, AutoWidthInLayoutControl = false};
            PasteButton.Click += PasteButton_Click;
            PasteButton.ImageOptions.ImageList = this.ImagesCollection;
            PasteButton.ImageOptions.ImageIndex = 1;

            // The paste item is added to the root group first and the clean item is then moved
            // relative to it, keeping the two buttons together, each with 10 pixels of bottom
            // padding.
            LayoutControlItem PasteButtonLayotItem = this.RootLayoutControl.Root.AddItem();
            PasteButtonLayotItem.Name = "Paste";
            PasteButtonLayotItem.Control = PasteButton;
            PasteButtonLayotItem.TextVisible = false;
            PasteButtonLayotItem.Padding = new DevExpress.XtraLayout.Utils.Padding(2, 2, 2, 10);

            LayoutControlItem CleanButtonLayotItem = new LayoutControlItem(this.RootLayoutControl, CleanButton);
            CleanButtonLayotItem.Name = "Clean";
            CleanButtonLayotItem.TextVisible = false;
            CleanButtonLayotItem.Padding = new DevExpress.XtraLayout.Utils.Padding(2, 2, 2, 10);
            CleanButtonLayotItem.Move(PasteButtonLayotItem, (DevExpress.XtraLayout.Utils.InsertType)1);

            LayoutControlItem LabelTextLayoutItem = new LayoutControlItem(this.RootLayoutControl, UUIDLabelControl);
            LabelTextLayoutItem.Name = "LabelText";
            LabelTextLayoutItem.TextVisible = false;

            LayoutControlItem MemoEditLayoutItem = new LayoutControlItem(this.RootLayoutControl, this.TextMemoEdit);
            MemoEditLayoutItem.Name = "memoEditText";
            MemoEditLayoutItem.TextVisible = false;

            // With top docking and a fixed height, the control takes 500 pixels at the top of its
            // parent, and the inner layout fills that area.
            this.Height = 500;
            this.Dock = System.Windows.Forms.DockStyle.Top;
        }

        private void PasteButton_Click(object sender, EventArgs e)
        {
            // This replaces the memo text rather than appending to it; when the clipboard holds no
            // text, GetText returns an empty string, so pasting then clears the memo.
            this.TextMemoEdit.Text = Clipboard.GetText();
        }

        private void CleanButton_Click(object sender, EventArgs e)
        {
            // Clears only the memo; the clipboard is left unchanged.
            this.TextMemoEdit.Text = string.Empty;
        }
    }
}
