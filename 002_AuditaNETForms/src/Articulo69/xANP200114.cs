/*
 * Dialog that collects a company ID and name and returns them through nRow. Loading sets the
 * status captions and builds the two-column Empresas schema. Accept checks both inputs, fills a
 * new row from that schema and closes the form. Cancel clears nRow.
 */
using System;
using System.Data;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.WinForms;
using static LORVAVEX.EVRERA.GLOBAL;

namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP200114 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Stays null until Accept succeeds, and Cancel sets it back to null, so callers must check
        /// for null.
        /// </summary>
        public DataRow nRow { get; set; }
        DataTable dtSucursales = new DataTable();
        DataTable dtEmpresas = new DataTable();

        public xANP200114()
        {
            InitializeComponent();
        }

        private void xANP200114_Load(object sender, EventArgs e)
        {
            ProgramMessageBarStaticItem.Caption = CONFIG.ProjectName;
            // Must run before Accept, because the field initializer leaves dtEmpresas without
            // columns and nRow[0] would fail.
            CreateTableEmpresas();
            FormNameBarStaticItem.Caption = Name;
        }

        private void AcceptSimpleButton_Click(object sender, EventArgs e)
        {
            if (string.IsNullOrEmpty(textEditEmpresa.Text.Trim()))
            {
                MessageBox.Show("Favor de capturar El nombre de la empresa.", "", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            int idEmpresa;
            // TextEditID is read-only, so its text must be set by the caller through the public
            // field; for example "12" parses, while "" or "A1" stops here.
            if (!int.TryParse(TextEditID.Text, out idEmpresa))
            {
                MessageBox.Show("Favor de capturar un ID numérico.", "", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            // The row is created from dtEmpresas but never added to it; callers get a detached row
            // with ID_Empresa typed int, so the ID is parsed before it is stored.
            this.nRow = dtEmpresas.NewRow();
            this.nRow[0] = idEmpresa;
            this.nRow[1] = textEditEmpresa.Text;
            this.Close();
        }

        private void CancelSimpleButton_Click(object sender, EventArgs e)
        {
            // The button's DialogResult.Cancel closes the form when it is shown with ShowDialog.
            nRow = null;
        }

        public void CreateTableEmpresas()
        {
            this.dtEmpresas = new DataTable("Empresas");
            dtEmpresas.Columns.Add("ID_Empresa", typeof(int));
            dtEmpresas.Columns.Add("Empresa", typeof(string));
        }

        private void RibbonControl_Click(object sender, EventArgs e)
        {
        }

        private void textEditEmpresa_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {

        }
    }
}
