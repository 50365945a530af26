/*
 * Shows the SAT CFDI portal in an embedded browser and collects vouchers from it into a table.
 * Load builds the table with CLS_SATBot.FormatTable and navigates to portalSAT, and the ribbon
 * button passes the browser and that table to CLS_SATBot.getResultsDataTable. Comprobantes stays
 * null until Load has run.
 */
using System;
using System.Data;
using LORVAVEX.MINETRA.WinForms;
using AuditaNET.Properties;
using AuditaNET.Classes;

namespace AuditaNET.Forms
{
    public partial class xANC170010 : eBookGeneralRibbonForm
    {
        public const string portalSAT = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
        DataTable dt;

        public xANC170010()
        {
            InitializeComponent();
        }

        public DataTable Comprobantes
        {
            get => dt;
        }

        private void xANC170010_Load(object sender, EventArgs e)
        {
            FormNameBarStaticItem.Caption = GetType().Name;
            dt = CLS_SATBot.FormatTable();
            SATwebBrowser.Navigate(portalSAT);
        }

        private void getVoucherbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            CLS_SATBot sat = new CLS_SATBot();
            sat.getResultsDataTable(SATwebBrowser, dt);
        }
    }
}
