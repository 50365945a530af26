/*
 * A user control, docked to the top of its parent, that builds one layout group holding three
 * captioned text boxes: recipient addresses, a subject and a message body. The subject and body
 * start with default text. The boxes are public fields, so a caller reads or changes their Text
 * directly after construction.
 */
using DevExpress.XtraLayout;
using System.Windows.Forms;

namespace AuditaNET.Forms
{
	public class EmailControl : DevExpress.XtraEditors.XtraUserControl
	{
		public TextBox textEmail = new TextBox();
		public TextBox textAsunto = new TextBox();
		public TextBox textBody = new TextBox();
		public EmailControl()
		{
			// The address box is multiline, so more than one line of addresses can be typed.
			textEmail.Multiline = true;
			LayoutControl lcControle = new LayoutControl();
			lcControle.Dock = DockStyle.Fill;
			DevExpress.XtraEditors.LabelControl __email = new DevExpress.XtraEditors.LabelControl() { Text = "Correo(s)" };
			DevExpress.XtraEditors.LabelControl __asunto = new DevExpress.XtraEditors.LabelControl() { Text = "Asunto" };
			DevExpress.XtraEditors.LabelControl __body = new DevExpress.XtraEditors.LabelControl() { Text = "Mensaje" };

			textBody.Multiline = true;

			textAsunto.Text = "InfoSAT: Envio de CFDI";
			textBody.Text = "CFDI Enviado desde InfoSAT";

			LayoutControlGroup lGroup = lcControle.AddGroup("Envio de XML a Email");
			// Each layout item's own caption is hidden because a separate label, added just before
			// each box, carries the caption.
			lGroup.AddItem(string.Empty, __email).TextVisible = false;
			lGroup.AddItem(string.Empty, textEmail).TextVisible = false;
			lGroup.AddItem(string.Empty, __asunto).TextVisible = false;
			lGroup.AddItem(string.Empty, textAsunto).TextVisible = false;
			lGroup.AddItem(string.Empty, __body).TextVisible = false;
			lGroup.AddItem(string.Empty, textBody).TextVisible = false;
			this.Controls.Add(lcControle);
			this.Height = 500;
			this.Dock = DockStyle.Top;
		}
	}
}
