using System;
using System.Collections.Generic;
using System.Windows.Forms;
using SATProcessCore.DataLayer.Customers;
using SATProcessCore.EntityObjects.Customers;

namespace SATProcessWinForm.Forms.Volumenes
{
    /// <summary>
    /// Invoicing volume of the companies: the configured daily averages of issued and received
    /// invoices and whether the configured (2) or the calculated (1) average applies.
    /// </summary>
    public class xSPC900010 : DevExpress.XtraEditors.XtraForm
    {
        private readonly DataGridView CustomersGrid = new DataGridView { Dock = DockStyle.Fill, AutoGenerateColumns = false, AllowUserToAddRows = false };
        private readonly Button SaveButton = new Button { Text = "Guardar", Dock = DockStyle.Bottom };
        private readonly ICustomerDAL CustomerDAL = new CLS_Customer_DAL();
        private List<ICustomerWithAverage> Customers = new List<ICustomerWithAverage>();

        public xSPC900010()
        {
            Text = "Volumen de facturación";
            Width = 720;
            Height = 420;
            StartPosition = FormStartPosition.CenterParent;
            CustomersGrid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(ICustomerWithAverage.Nombre), HeaderText = "Empresa", ReadOnly = true, Width = 200 });
            CustomersGrid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(ICustomerWithAverage.Rfc), HeaderText = "RFC", ReadOnly = true });
            CustomersGrid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(ICustomerWithAverage.PromedioConfiguradoEmitido), HeaderText = "Promedio emitidos" });
            CustomersGrid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(ICustomerWithAverage.PromedioConfiguradoRecibido), HeaderText = "Promedio recibidos" });
            CustomersGrid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(ICustomerWithAverage.TipoPromedio), HeaderText = "Tipo de promedio" });
            Controls.Add(CustomersGrid);
            Controls.Add(SaveButton);
            SaveButton.Click += SaveButton_Click;
            Load += xSPC900010_Load;
        }

        private void xSPC900010_Load(object sender, EventArgs e)
        {
            try
            {
                Customers = CustomerDAL.findAll();
                CustomersGrid.DataSource = Customers;
            }
            catch (Exception ex)
            {
                MessageBox.Show("xSPC900010_Load: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void SaveButton_Click(object sender, EventArgs e)
        {
            try
            {
                CustomersGrid.EndEdit();
                foreach (ICustomerWithAverage customer in Customers)
                    CustomerDAL.update(customer.Id, customer);
                DialogResult = DialogResult.OK;
                Close();
            }
            catch (Exception ex)
            {
                MessageBox.Show("Guardar: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
    }
}
