/*
 * Tracks which supplier row is focused, toggles the Marcar flags in the supplier and invoice
 * tables, and watches a running verification. The focused-row handler stores the supplier ID and
 * RFC, and the individual check handler uses them to find the matching rows in dtRFCsInternos and
 * dtFACTURAS. A timer updates the wait form and waits for VerificacionFinalizada; then it rebinds
 * the grids, may send mail and close, and resets the counters and flags. The digitize button works
 * only when exactly one supplier is marked.
 */
using AuditaNET.Forms.Articulo69.Digitalizador;
using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraLayout.Utils;
using System;
using System.Data;
using System.Windows.Forms;

namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP200111 : DevExpress.XtraEditors.XtraForm
    {
        private void RFCSgridView_FocusedRowChanged(object sender, DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs e)
        {
            try
            {
                // Both values are cleared first, so a missing row or a null ID leaves no earlier
                // supplier selected.
                ProveedoresSeleccionadosIndividual = 0;
                RFCProveedorIndividual = string.Empty;
                // The null check covers the case where the view has no focused data row.
                DataRow row = (sender as DevExpress.XtraGrid.Views.Grid.GridView).GetFocusedDataRow();
                if (row != null)
                {
                    if (row["ID"] != DBNull.Value)
                    {
                        // Any non-blank ID passes this test. An ID of 0 is stored as well, but the
                        // marking handler acts only on IDs above 0.
                        if (!string.IsNullOrWhiteSpace(row["ID"].ToString().Trim()) || Convert.ToInt32(row["ID"]) == 0)
                        {
                            // For example, a row with ID 15 and RFC ABC010101XYZ sets these fields
                            // to 15 and "ABC010101XYZ".
                            ProveedoresSeleccionadosIndividual = Convert.ToInt32(row["ID"]);
                            RFCProveedorIndividual = row["RFC"].ToString();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
            }
        }

        private void gridViewFacturas_ValidatingEditor(object sender, DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs e)
        {
        }

        private void repositoryItemCheckEdit4_Click(object sender, EventArgs e)
        {
        }

        private void repositoryItemCheckEdit7_CheckedChanged(object sender, EventArgs e)
        {
        }

        private void repositoryItemCheckEditMarcarIndividual_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                // Runs only when the focused row gave a positive supplier ID.
                if (ProveedoresSeleccionadosIndividual > 0)
                {
                    DataRow[] rows;
                    string filter = $"ID = {ProveedoresSeleccionadosIndividual}";
                    bool value = false;
                    // The filter reads, for example, "ID = 15". If no row matches, rows[0] throws,
                    // the empty catch swallows it, and nothing is toggled.
                    rows = dtRFCsInternos.Select(filter);
                    // The stored flag is flipped rather than copied from the editor, and the new
                    // state is kept in value for the invoices.
                    if ((bool)rows[0]["Marcar"])
                    {
                        rows[0]["Marcar"] = false;
                        value = false;
                    }
                    else
                    {
                        rows[0]["Marcar"] = true;
                        value = true;
                    }
                    // Single quotes are doubled so the filter literal stays valid; for example,
                    // O'NEIL becomes 'O''NEIL'.
                    filter = $"RFC = '{RFCProveedorIndividual?.Replace("'", "''")}'";
                    DataRow[] a = dtFACTURAS.Select(filter);
                    // Every invoice with that RFC takes the supplier's new Marcar state.
                    foreach (DataRow r in a) { r["Marcar"] = value; }
                }
                // Then the editor's Checked state is written to the focused grid row. This step
                // also runs when no supplier was selected.
                RFCSgridView.GetFocusedDataRow()["Marcar"] = ((DevExpress.XtraEditors.CheckEdit)sender).Checked;
            }
            catch { }
        }

        private void repositoryItemCheckEditMarcarFactura_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                DataRow[] rows;
                // Only the first invoice whose Num_doc matches is flipped. An empty result throws
                // at rows[0], and the empty catch swallows it.
                string filter = $"Num_doc = {IDSeleccionadaIndividual}";
                rows = dtFACTURAS.Select(filter);
                if ((bool)rows[0]["Marcar"])
                {
                    rows[0]["Marcar"] = false;
                }
                else
                {
                    rows[0]["Marcar"] = true;
                }
            }
            catch { }
        }

        private void barLargeButtonItemCancelar_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // The flag is set only after a Yes answer, and the timer reads it. Disabling the
            // button stops repeated cancel requests.
            if (MessageBox.Show("¿Desea Cancelar la Verificacion", "Cancelar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                CancelarVerificacion = true;
                barLargeButtonItemCancelar.Enabled = false;
            }
        }

        private void timer1_Tick(object sender, EventArgs e)
        {
            try
            {
                // On the first tab the text shows progress, such as "Procesando......12 de 40". On
                // any other tab it shows the RFC being checked.
                if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
                {
                    splashScreenManager1.SetWaitFormDescription("Procesando......" + Total_Encontrado.ToString() + " de " + Total_A_Verificar.ToString());
                }
                else
                {
                    splashScreenManager1.SetWaitFormDescription("Procesando......RFC: " + RFC_Activo);
                }

                // The finish block runs when the check has ended and either every item was counted
                // (for example 40 of 40, or 0 of 0 when there was nothing to check) or the user
                // cancelled.
                if (((Total_Encontrado == Total_A_Verificar) && VerificacionFinalizada) || CancelarVerificacion && VerificacionFinalizada)
                {
                    // The wait form is closed only if it is showing.
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }

                    bbtnConsultar.Enabled = true;
                    // Cancelar stays on while the check runs and is turned off when it ends.
                    barLargeButtonItemCancelar.Enabled = false;

                    if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
                    {
                        gridControl1.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
                        gridControl1.RefreshDataSource();

                        gridControl2.DataSource = dsVALIDATIONS.Tables["RFCExternos"];
                        gridControl2.RefreshDataSource();

                        // In automatic mode the form closes after rebinding. With SendMail, the
                        // mail button's click runs first, in the same invoked delegate as Close.
                        if (AutoVerify == AutoStart.Yes)
                        {
                            if (SendMail)
                            {
                                this.Invoke(new Action(() =>
                                {
                                    bbEnviarMail.PerformClick();

                                    Close();
                                }));
                            }
                            else
                            {
                                Close();
                            }
                        }
                    }
                    else
                    {
                        // The other tab rebinds the same two tables but never closes the form on
                        // its own.
                        gridControl1.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
                        gridControl1.RefreshDataSource();

                        gridControl2.DataSource = dsVALIDATIONS.Tables["RFCExternos"];
                        gridControl2.RefreshDataSource();
                    }


                    // New columns go to gridViewBoletinados on the first tab and to RFCSgridView
                    // otherwise.
                    if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
                    {
                        CreateNewColumnsInGrid(gridViewBoletinados);
                    }
                    else
                    {
                        CreateNewColumnsInGrid(RFCSgridView);
                    }



                    // Stopping the timer makes the finish block run once for each check.
                    timer1.Enabled = false;
                    timer1.Stop();

                    //Reset
                    Total_Encontrado = 0;
                    // The counters and flags are reset so the next check starts at 0 of 0. Without
                    // this, the old VerificacionFinalizada would end the next check at once.
                    Total_A_Verificar = 0;

                    VerificacionFinalizada = false;
                    CancelarVerificacion = false;
                }
            }
            catch
            {
            }
        }

        private void TipoFiltrocomboBoxEdit_SelectedValueChanged(object sender, EventArgs e)
        {
            switch (TipoFiltrocomboBoxEdit.EditValue.ToString())
            {
                case "Todos":
                    dateEdit1.Visible = false;
                    dateEdit2.Visible = false;
                    break;

                default:
                    dateEdit1.Visible = true;
                    dateEdit2.Visible = true;
                    break;
            }
        }

        private void comboBoxEditTipoIndividual_SelectedValueChanged(object sender, EventArgs e)
        {
            // Same rule for the individual tab's start and end dates.
            switch (comboBoxEditTipoIndividual.EditValue.ToString())
            {
                case "Todos":
                    dateEditFHAINI.Visible = false;
                    dateEditFHAFINAL.Visible = false;
                    break;

                default:
                    dateEditFHAINI.Visible = true;
                    dateEditFHAFINAL.Visible = true;
                    break;
            }
        }

        private void DigitalizacionbarLargeButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                DataRow[] rows;
                // The bool interpolates as True, so the filter reads "Marcar = True".
                string filter = $"Marcar = {true}";
                rows = dtRFCsInternos.Select(filter);

                if (rows.Length == 0)
                {
                    MessageBox.Show("No se ha seleccionado un proveedor", "Digitalizar", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }

                // This branch runs for exactly one marked supplier. Two or more marked suppliers
                // fall to the warning below.
                if (rows.Length != 0 && rows.Length <= 1)
                {
                    xAND100010 formDigitalizador = new xAND100010();
                    formDigitalizador.RFC = rows[0]["RFC"].ToString();
                    formDigitalizador.Origen = rows[0]["Origen"].ToString();
                    // The digitizer receives 0 for Articulo69 and 1 for any other article type.
                    if (CurrentArticle == ArticleType.Articulo69)
                    {
                        formDigitalizador.Articulo = 0;
                    }
                    else
                    {
                        formDigitalizador.Articulo = 1;
                    }
                    // The digitizer opens modally and is disposed once it closes.
                    formDigitalizador.ShowDialog();
                    formDigitalizador.Dispose();
                }
                else
                {
                    MessageBox.Show("Solo se puede seleccionar un proveedor ala vez para adjuntar documentos", "Digitalizar", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            catch (Exception ex)
            {
                // Any failure while opening the digitizer is shown with the prefix
                // "ActualizarEstatus".
                MessageBox.Show("ActualizarEstatus: " + ex.Message);
            }
        }
    }
}
