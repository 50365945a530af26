namespace AuditaNET.Forms
{
    public partial class xANC130010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void MostrarImpuestoscheckEdit_CheckedChanged_1(object sender, System.EventArgs e)
        {
            if (this.MostrarImpuestoscheckEdit.Checked == true)
            {
                ImpSumRadioButton.Enabled = true;
                impDetRadioButton.Enabled = true;
            }
            else
            {
                ImpSumRadioButton.Enabled = false;
                impDetRadioButton.Enabled = false;
            }

            if (MostrarImpuestoscheckEdit.Checked == true && ImpSumRadioButton.Checked == false && impDetRadioButton.Checked == false)
            {
                ImpSumRadioButton.Checked = true;
            }

        }
        private void FormatOutputButtonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            ShowFormCustom();
        }
        private void FormatOutputButtonEdit_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (e.KeyCode == System.Windows.Forms.Keys.F4)
            {
                ShowFormCustom();
            }
        }
        private void FormatOutputButtonEdit_DoubleClick(object sender, System.EventArgs e)
        {
            ShowFormCustom();
        }
        private void DescargaDirectoriobuttonEdit1_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            SetPath(this.DescargaDirectoriobuttonEdit);
        }
        private void RespaldocomboBoxEdit_SelectedIndexChanged(object sender, System.EventArgs e)
        {
        }
        private void PathOutputbuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            SetPath(this.PathOutputbuttonEdit);
        }
    }
}
