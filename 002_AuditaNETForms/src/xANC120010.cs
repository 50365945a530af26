/*
 * Ribbon form showing a grouped grid titled for format assignment. Its load handler only sets the
 * inherited status item caption.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using System;
using System.Windows.Forms;
using DevExpress.XtraGrid.Columns;


namespace AuditaNET.Forms
{
    public partial class xANC120010 : eBookGeneralRibbonForm
    {
        public xANC120010()
        {
            InitializeComponent();
        }
        private void xANC120010_Load(object sender, EventArgs e)
        {
            // Uses the runtime type name rather than the designer-set Name.
            this.FormNameBarStaticItem.Caption = this.GetType().Name;
        }
    }
}
