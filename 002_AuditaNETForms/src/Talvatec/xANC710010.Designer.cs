namespace AuditaNET.Forms.Talvatec
{
    partial class xANC710010
    {
        private void barButtonItem3_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                try
                {
                    if (this.FirstDate.EditValue == null || this.LastDate.EditValue == null)
                    {
                        System.Windows.Forms.MessageBox.Show("Debe seleccionar un periodo valido.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                        return;
                    }

                    if (this.TempGridCheckMarkSelection2.SelectedCount == 0)
                    {
                        System.Windows.Forms.MessageBox.Show((string.Format("Es necesario tener al menos una columna seleccionada", new object[0])), "Información");
                        return;
                    }
                    if (this.FormIsValid())
                    {
                        LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL BalGeneral = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                        LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo oCompaniaInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo();
                        oCompaniaInfo = BalGeneral.GetCompaniaInfo();
                        string RFC = oCompaniaInfo.Rfc;
                        string selectedPath;
                        using (System.Windows.Forms.FolderBrowserDialog dialog = new System.Windows.Forms.FolderBrowserDialog())
                        {
                            if (dialog.ShowDialog() != System.Windows.Forms.DialogResult.OK || string.IsNullOrWhiteSpace(dialog.SelectedPath))
                                return;
                            selectedPath = dialog.SelectedPath;
                        }
                        string FinalFileName = System.IO.Path.Combine(selectedPath, RFC);
                        if (!string.IsNullOrWhiteSpace(FinalFileName))
                        {
                            System.DateTime _F_Inicial = this.FirstDate.DateTime;
                            System.DateTime _F_Final = this.LastDate.DateTime;
                            string origen = OrigenbuttonEdit.Text;
                            string tipoDocumento = TipoDocumentobuttonEdit.Text;
                            string RFCEmisor = RFCEmisortextEdit.Text;
                            string RFCReceptor = RFCReceptortextEdit.Text;
                            if (string.IsNullOrWhiteSpace(tipoDocumento)) 
                                CallBack.RunMethod(new System.Threading.Thread(() => this.exportTodosTiposComprobantesA(FinalFileName, _F_Inicial, _F_Final, origen, RFCEmisor, RFCReceptor, RFC)));
                            else
                                CallBack.RunMethod(new System.Threading.Thread(() => this.ExportToExcelA(FinalFileName, _F_Inicial, _F_Final, origen, tipoDocumento, RFCEmisor, RFCReceptor, RFC, false, false, 0)));
                        }
                    }
                }
                catch (System.Exception err)
                {
                    System.Windows.Forms.MessageBox.Show(err.Message, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                    base.SetProgramMessage("");
                    this.bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
            }
        }

        private void ByUUIDcheckEdit_CheckedChanged(object sender, System.EventArgs e)
        {
            this.FirstDate.Enabled = !this.ByUUIDcheckEdit.Checked;
            this.LastDate.Enabled = !this.ByUUIDcheckEdit.Checked;
            this.OrigenbuttonEdit.Enabled = !this.ByUUIDcheckEdit.Checked;
            this.TipoDocumentobuttonEdit.Enabled = !this.ByUUIDcheckEdit.Checked;
            this.RFCReceptortextEdit.Enabled = !this.ByUUIDcheckEdit.Checked;
            this.RFCEmisortextEdit.Enabled = !this.ByUUIDcheckEdit.Checked;
            this.CleanUuidsimpleButton.Enabled = this.ByUUIDcheckEdit.Checked;
            this.UUIDRIEmemoEdit.Enabled = this.ByUUIDcheckEdit.Checked;
        }

        private void CleanUuidsimpleButton_Click(object sender, System.EventArgs e)
        {
            this.UUIDRIEmemoEdit.Text = string.Empty;
        }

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

    }
}
