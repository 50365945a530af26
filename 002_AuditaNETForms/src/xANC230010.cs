/*
 * Lets the user edit an output format string while listing the available column names as bracketed
 * upper-case tokens. On load, LoadFields fills the list from the columns of the table named by
 * GetHeaderTableName, and LoadOutputFormat copies FormatOutput into the text box. Double-clicking
 * a list item copies it to the clipboard for pasting into the format. Aceptar writes the text back
 * to FormatOutput and closes the form, so callers set FormatOutput before showing the form and
 * read it afterwards.
 */
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using System;
using System.Resources;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraBars;
using System.ServiceModel;
using System.Data;
using DevExpress.XtraGrid.Localization;
using LORVAVEX.MINETRA.WinForms;
using ClosedXML.Excel;

namespace AuditaNET.Forms
{
	// -------------------------------------------------------------------------
	// Public Class
	// -------------------------------------------------------------------------
	public partial class xANC230010 : eBookGeneralRibbonForm
	{
        public string FormatOutput { get; set; }

		// -------------------------------------------------------------------------
		// Constructor
		// -------------------------------------------------------------------------
		public xANC230010()
		{
			InitializeComponent();
		}

        #region Load
        new private void LoadFields()
        {
            DataTable oDataTable;
            string TableName = string.Format("{0}SAT", "gMaestra");
            oDataTable = SqlHelper.GetTableWithNoData(new CLS_MAESTRA().GetHeaderTableName(TableName), CONFIG.CONN_STRING_BOOK);

            // If no table comes back, the list is left as it was, not cleared.
            if (oDataTable != null)
            {
                FieldsListBoxControl.Items.Clear();

                foreach (DataColumn oDataColumn in oDataTable.Columns)
                {
                    // A column named Fecha is listed as [FECHA].
                    FieldsListBoxControl.Items.Add(string.Format("[{0}]", oDataColumn.ColumnName.ToUpper()));
                }
            }
        }

        private void LoadOutputFormat()
        {
            FormatTextEdit.Text = this.FormatOutput;
        }
        #endregion

        #region Events
        private void xANC230010_Load(object sender, EventArgs e)
        {
            LoadFields();
            LoadOutputFormat();
        }
        #endregion

        #region Buttons
        private void AceptarBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Closing the form any other way leaves FormatOutput unchanged.
            this.FormatOutput = FormatTextEdit.Text;
            this.Close();
        }
        #endregion

        private void FieldsListBoxControl_DoubleClick(object sender, EventArgs e)
        {
            // When no item is selected, nothing is copied.
            if (FieldsListBoxControl.SelectedValue != null)
            {
                Clipboard.SetText(FieldsListBoxControl.SelectedValue.ToString());
            }
        }
	}
}
