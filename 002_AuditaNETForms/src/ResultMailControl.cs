/*
 * A user control, docked to the top of its parent, with a fixed caption above one public multiline
 * text box. A caller fills that box's Text with the items the caption refers to.
 */
using DevExpress.XtraEditors;
using DevExpress.XtraLayout;
using System.Windows.Forms;

namespace AuditaNET.Forms
{
	public class ResultMailControl : XtraUserControl
	{
		public TextBox textBody = new TextBox();
		public ResultMailControl()
		{
			textBody.Multiline = true;
			LayoutControl lcControle = new LayoutControl();
			lcControle.Dock = DockStyle.Fill;
			LabelControl __errors = new LabelControl() { Text = "Los siguentes comprobantes no lograrón ser enviados" };
			textBody.Multiline = true;
			LayoutControlGroup lGroup = lcControle.AddGroup("Comprobantes");
			// Items stack in the order they are added, so the caption sits above the box.
			lGroup.AddItem(string.Empty, __errors).TextVisible = false;
			lGroup.AddItem(string.Empty, textBody).TextVisible = false;
			this.Controls.Add(lcControle);
			this.Height = 500;
			this.Dock = DockStyle.Top;
		}
	}
}
