/*
 * Builds a top-docked, 210-pixel-high user control holding one multiline text box inside a layout
 * group titled "Ingrese los correos", with the item caption hidden.
 */
using System;
using System.Windows.Forms;

namespace AuditaNET.Forms
{
    public class ResultControl : DevExpress.XtraEditors.XtraUserControl
    {
        /// <summary>
        /// Public, so code outside the control can read or set the entered text directly.
        /// </summary>
        public TextBox texto = new TextBox();
        public ResultControl()
        {
            DevExpress.XtraLayout.LayoutControl layoutControl = new DevExpress.XtraLayout.LayoutControl();
            layoutControl.Dock = DockStyle.Fill;
            texto.Multiline = true;
            var item = layoutControl.AddGroup("Ingrese los correos").AddItem(String.Empty, texto);
            item.TextVisible = false;
            
            this.Controls.Add(layoutControl);
            this.Height = 210;
            this.Dock = DockStyle.Top;
        }
    }
}
