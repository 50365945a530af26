/*
 * Event handlers for a ribbon form that reloads data, fills the issuer or receiver field with the
 * company RFC, and opens other forms as modal dialogs. The dialog-opening handlers share the
 * bEnableEvents flag and the wait cursor, and both are reset in a finally block. Most other
 * handlers re-check one or more controls and then call either DisableObjects or EnableObjects with
 * a group tag. Each handler tests the full set of related controls, so the outcome does not depend
 * on which control changed last.
 */
using System;
using System.Windows.Forms;
using DevExpress.Utils;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using Ionic.Zip;
using DevExpress.XtraEditors;
using System.Net.Mail;
using LORVAVEX.MINETRA.CoreFoundation.Common;
using CrystalDecisions.CrystalReports.Engine;
using DevExpress.XtraPivotGrid;

namespace AuditaNET.Forms.SATWSProcess
{
    public partial class xANC340112 : eBookGeneralRibbonForm
    {
        private void ActualizarbarButtonItem1_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Any exception from LoadData is caught and shown as an information message that
                // starts with the handler name, so a failed refresh leaves the form open.
                LoadData();
            }
            catch (Exception ex)
            {
                MessageBox.Show("ActualizarbarButtonItem1_ItemClick: " + ex.Message, "Información",
                    MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }


        private void TypeRadioGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            RadioGroup radioGroup = sender as RadioGroup;

            // Index 0 puts the company RFC in the issuer field and clears the receiver field;
            // index 1 does the reverse. Any other index leaves both fields unchanged.
            if (radioGroup.SelectedIndex == 0)
            {
                EmisorTextEdit.Text = this.CompanyInfo.Rfc;
                ReceptorTextEdit.Text = string.Empty;
            }
            else if (radioGroup.SelectedIndex == 1)
            {
                EmisorTextEdit.Text = string.Empty;
                ReceptorTextEdit.Text = this.CompanyInfo.Rfc;
            }
        }

        private void ConsultadasEbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // The flag is cleared while the modal dialog is open, so a second click during
                // that time skips the body. The finally block sets the flag back to true and
                // restores the cursor even if the dialog throws.
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    xANC440010 xsft = new xANC440010();
                    // Tipo 0 matches the " [Emitidos]" caption; the received-documents handler
                    // below opens the same form with Tipo 1 and " [Recibidos]".
                    xsft.Tipo = 0;
                    xsft.Text += " [Emitidos]";
                    xsft.ShowDialog();
                    // ShowDialog does not dispose the form when it closes, so it is disposed here
                    // by hand.
                    xsft.Dispose();

                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("ConsultadasbarButtonItem_ItemClick: " + ex.Message);
            }
            finally { bEnableEvents = true; this.Cursor = Cursors.Default; }
        }

        private void CantidadesbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    xANC420010 xancs = new xANC420010();
                    xancs.ShowDialog();
                    xancs.Dispose();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("CantidadesbarButtonItem_ItemClick: " + ex.Message);
            }
            finally { bEnableEvents = true; this.Cursor = Cursors.Default; }
        }

        private void ConsultadasRbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    xANC440010 xsft = new xANC440010();
                    xsft.Tipo = 1;
                    xsft.Text += " [Recibidos]";
                    xsft.ShowDialog();
                    xsft.Dispose();
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show("ConsultadasRbarButtonItem_ItemClick: " + ex.Message);
            }
            finally { bEnableEvents = true; this.Cursor = Cursors.Default; }
        }
        private void Num_SolitudescomboBoxEdit_EditValueChanged(object sender, EventArgs e)
        {
            // Convert.ToInt32 turns a null EditValue into 0, which re-enables the group; a text
            // value that is not a number throws FormatException. For example, a value of 3
            // disables "ANFA3".
            if (Convert.ToInt32(Num_SolitudescomboBoxEdit.EditValue) > 0)
            {
                DisableObjects("ANFA3");
                return;
            }
            EnableObjects("ANFA3");
        }

        private void SegundosSpinEdit_EditValueChanged(object sender, EventArgs e)
        {
            // Same rule as the request count: any positive number of seconds disables "ANFA4", and
            // zero or null enables it.
            if (Convert.ToInt32(SegundosSpinEdit.EditValue) > 0)
            {
                DisableObjects("ANFA4");
                return;
            }
            EnableObjects("ANFA4");
        }

        private void HoraCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            // The same five-checkbox test appears in each of these handlers. The "ANFA5" group is
            // enabled only when all five boxes are cleared, so clearing one box while another
            // stays checked keeps the group disabled.
            if (HoraCheckEdit.Checked || MinCheckEdit.Checked || SegCheckEdit.Checked || RFCCheckEdit.Checked || GlobalesCheckEdit2.Checked)
            {
                DisableObjects("ANFA5");
                return;
            }
            EnableObjects("ANFA5");
        }

        private void MinCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            if (HoraCheckEdit.Checked || MinCheckEdit.Checked || SegCheckEdit.Checked || RFCCheckEdit.Checked || GlobalesCheckEdit2.Checked)
            {
                DisableObjects("ANFA5");
                return;
            }
            EnableObjects("ANFA5");
        }

        private void SegCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            if (HoraCheckEdit.Checked || MinCheckEdit.Checked || SegCheckEdit.Checked || RFCCheckEdit.Checked || GlobalesCheckEdit2.Checked)
            {
                DisableObjects("ANFA5");
                return;
            }
            EnableObjects("ANFA5");
        }

        private void RFCCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            if (HoraCheckEdit.Checked || MinCheckEdit.Checked || SegCheckEdit.Checked || RFCCheckEdit.Checked || GlobalesCheckEdit2.Checked)
            {
                DisableObjects("ANFA5");
                return;
            }
            EnableObjects("ANFA5");
        }

        private void GlobalesCheckEdit2_CheckedChanged(object sender, EventArgs e)
        {
            if (HoraCheckEdit.Checked || MinCheckEdit.Checked || SegCheckEdit.Checked || RFCCheckEdit.Checked || GlobalesCheckEdit2.Checked)
            {
                DisableObjects("ANFA5");
                return;
            }
            EnableObjects("ANFA5");
        }

        private void XMetadatosCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            // Text in the UUID field counts the same as a checked metadata box: the "ANFAUUID"
            // group is disabled and the field is cleared and locked. Otherwise the field is
            // unlocked, but the group is re-enabled only when GlobalesCheckEdit is also unchecked.
            if (XMetadatosCheckEdit.Checked || UUIDTextEdit.Text != string.Empty)
            {
                DisableObjects("ANFAUUID");
                UUIDTextEdit.Text = string.Empty;
                UUIDTextEdit.Enabled = false;
                return;
            }
            else if (GlobalesCheckEdit.Checked == false)
            { 
                EnableObjects("ANFAUUID");
                UUIDTextEdit.Text = string.Empty;
                UUIDTextEdit.Enabled = true;
            }else {
                UUIDTextEdit.Text = string.Empty;
                UUIDTextEdit.Enabled = true;
            }
        }

        private void GlobalesCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            // When disabling, this path leaves the UUID field's text and enabled state unchanged;
            // the UUID field is cleared and unlocked only when the group is enabled again.
            if (XMetadatosCheckEdit.Checked || GlobalesCheckEdit.Checked || UUIDTextEdit.Text != string.Empty)
            {
                DisableObjects("ANFAUUID");
                return;
            }
            EnableObjects("ANFAUUID");
            UUIDTextEdit.Text = string.Empty;
            UUIDTextEdit.Enabled = true;
        }

        private void UUIDTextEdit_EditValueChanging(object sender, DevExpress.XtraEditors.Controls.ChangingEventArgs e)
        {
            // EditValueChanging fires before the new value is applied, so Text still holds the
            // previous value here; the incoming value is read from e.NewValue instead.
            if (XMetadatosCheckEdit.Checked || GlobalesCheckEdit.Checked || Convert.ToString(e.NewValue) != string.Empty)
            {
                // Typing any character disables the group. Clearing the field enables it again
                // only if neither checkbox is checked.
                DisableObjects("ANFAUUID");
                return;
            }
            EnableObjects("ANFAUUID");

        }

        private void ComplementoNominacomboBoxEdit_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The test compares the displayed text exactly, case included, against the "No
            // seleccionado" entry; every other selection disables "ANFANOMINA".
            if (ComplementoNominacomboBoxEdit.Text != "No seleccionado")
            {
                DisableObjects("ANFANOMINA");
                return;
            }
            EnableObjects("ANFANOMINA");
        }

        private void RibbonControl_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // The components container is disposed only on the explicit-dispose path, where
            // disposing is true. The base class is still called in every case so it can release
            // its own resources.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
