/*
 * Runs the ribbon buttons for export, the Excel output folder and clearing the specific search on
 * this form. Four of the export handlers repeat the same steps: they read the grouping ids
 * selected in ctrL_GeneralAgrupacion1 and check them against AgrupacionesList for the origins
 * Clientes, Proveedores and Recibos de Nómina. They then edit the origin label text with
 * RemoveOrigen, reduce it to one origin or to empty, and take TipoComprobante from
 * dtdataResumenMensual when exactly one grouping is selected. Each handler stores the chosen month
 * and year in the form fields MesSeleccionado and AnioSeleccionado and passes them, with origin
 * and type, to a modal export dialog. The RF variant skips the grouping logic and always sends an
 * empty origin and an empty type.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using System.IO;

namespace AuditaNET.Forms
{
    public partial class xANC110012_AltoVolumen : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Opens the xANU100010EEAV dialog for the current grouping selection, month and year, and
        /// disposes it when the dialog closes.
        /// </summary>
        private void ExporExcelDetbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            using (Utilerias.xANU100010EEAV frmEEAV = new Utilerias.xANU100010EEAV())
            {
                // Each flag becomes true only if at least one selected grouping id belongs to that
                // origin in AgrupacionesList.
                bool cli = false, pro = false, nom = false;
                string _frmOrigen = string.Empty, _frmTipoComprobante = string.Empty;
                var Agrupaciones = new List<int>();
                // The new empty list is replaced at once by the control's own list, so the loop
                // below walks the ids currently selected there.
                Agrupaciones = ctrL_GeneralAgrupacion1.AgrupacionIdList;
                _frmOrigen = this.OrigenlabelControl.Text;
                // Each id is tested against all three origins, so one id can set several flags if
                // AgrupacionesList has entries for it under more than one origin.
                foreach (var Agrupacion in Agrupaciones)
                {
                    if (AgrupacionesList.Exists(x => x.Origen == "Clientes" && x.Id == Agrupacion)) cli = true;
                    if (AgrupacionesList.Exists(x => x.Origen == "Proveedores" && x.Id == Agrupacion)) pro = true;
                    if (AgrupacionesList.Exists(x => x.Origen == "Recibos de Nómina" && x.Id == Agrupacion)) nom = true;
                }
                // An origin with no selected grouping is passed to RemoveOrigen, and the returned
                // text replaces _frmOrigen. AddOrigen is called without reassigning _frmOrigen, so
                // in this method only RemoveOrigen changes the string.
                if (!cli) _frmOrigen = RemoveOrigen(_frmOrigen, "Clientes");
                else AddOrigen("Clientes");
                if (!pro) _frmOrigen = RemoveOrigen(_frmOrigen, "Proveedores");
                else AddOrigen("Proveedores");
                if (!nom) _frmOrigen = RemoveOrigen(_frmOrigen, "Recibos de Nómina");
                else AddOrigen("Recibos de Nómina");

                // A single origin is passed on only when the text has no comma. For example,
                // "'Clientes'" splits into one element and becomes Clientes, while
                // "'Clientes','Proveedores'" splits into two and becomes empty. String.Split never
                // returns null, so an empty text also yields one element.
                string[] aOrigen = _frmOrigen.Split(',');
                if (aOrigen != null && aOrigen.Count() == 1)
                {
                    _frmOrigen = aOrigen[0].Replace("'", "");
                }
                else
                {
                    _frmOrigen = string.Empty;
                }
                // TipoComprobante is only meaningful for one grouping. With zero or several
                // selected ids the dialog gets an empty type.
                if (Agrupaciones != null && Agrupaciones.Count == 1)
                {
                    // DataTable.Select uses a filter expression built from the integer id, and
                    // only the first matching row's TipoComprobante is used, with single quotes
                    // removed.
                    DataRow[] dataRow = dtdataResumenMensual.Select($"AgrupacionId={Agrupaciones[0]}");
                    _frmTipoComprobante = dataRow[0]["TipoComprobante"].ToString().Replace("'", "");
                }
                else
                {
                    _frmTipoComprobante = string.Empty;
                }

                // These form fields are overwritten on every export, so later code that reads them
                // sees the last month and year sent to a dialog.
                MesSeleccionado = MonthComboBoxEdit.SelectedItem.ToString();
                AnioSeleccionado = Convert.ToInt32(AnioSpinEdit.EditValue);

                int anio = AnioSeleccionado;
                // The month number is its one-based position in the combo box items, for example
                // the third item gives 3.
                int MesId = this.MonthComboBoxEdit.Properties.Items.IndexOf(MesSeleccionado) + 1;

                var frmOrigen = this.OrigenlabelControl.Text;
                // The dialog's values are set before ShowDialog, which blocks until the user
                // closes it. The using block then disposes the dialog.
                frmEEAV.anio = anio;
                frmEEAV.mes = MesSeleccionado;
                frmEEAV.frmOrigen = _frmOrigen.Trim();
                frmEEAV.frmTipoComprobante = _frmTipoComprobante.Trim();
                frmEEAV.ShowDialog();
            }
        }

        /// <summary>
        /// Any exception from opening the folder is shown prefixed with this handler's name.
        /// </summary>
        private void VerCarpDetExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                OpenExcelOutDirectory();
            }
            catch (Exception ex)
            {
                MessageBox.Show("VerCarpDetExcelbarButtonItem_ItemClick: " + ex.Message);
            }
        }

        /// <summary>
        /// Opens the Auditanet_XLSDet folder under the application's startup directory in Windows
        /// Explorer and creates it first if needed.
        /// </summary>
        private void OpenExcelOutDirectory()
        {
            // Ruta del directorio a abrir
            String path = "";
            path = Path.Combine(Application.StartupPath, "Auditanet_XLSDet");

            try
            {
                // The folder is created on first use so Explorer is never asked to open a path
                // that does not exist yet.
                if (!Directory.Exists(path)) Directory.CreateDirectory(path);
                // explorer.exe receives the folder path as its argument and runs as a separate
                // process, so this method returns without waiting for it.
                System.Diagnostics.Process.Start("explorer.exe", path);
            }
            catch (Exception ex)
            {
                // A failure to create the folder or to start Explorer is reported here and not
                // rethrown, so the caller's catch only sees exceptions raised outside this block.
                MessageBox.Show("OpenExcelOutDirectory: " + ex.Message);
            }
        }

        private void lblBusquedaEspeciflabelControl_TextChanged(object sender, EventArgs e)
        {
            // The clear-filters button shows only while the search label has text that is not
            // whitespace, so clearing the label below also hides the button.
            this.QuitFilterssimpleButton.Visible = !string.IsNullOrWhiteSpace(this.lblBusquedaEspeciflabelControl.Text);
        }

        private void QuitFilterssimpleButton_Click(object sender, EventArgs e)
        {
            // _isOrigLoad is set and the RFC and UUID search values are emptied before the refresh
            // call, so the refresh sees no specific-search filter.
            _isOrigLoad = true;
            _glbRFCReceptor = string.Empty;
            _glbRFCEmisor = string.Empty;
            _glbUUID = string.Empty;
            // Setting the label to empty raises its TextChanged event, which hides
            // QuitFilterssimpleButton.
            this.lblBusquedaEspeciflabelControl.Text = string.Empty;
            // Called last so the grouping control acts on the already-cleared filter fields.
            ctrL_GeneralAgrupacion1.FocusedCellChanged();
        }

        /// <summary>
        /// Same derivation of origin, TipoComprobante, month and year as
        /// ExporExcelDetbarButtonItem_ItemClick, but it also sets day4File on the xANU100010EEAV
        /// dialog.
        /// </summary>
        private void Export2Excelday4FilebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            using (Utilerias.xANU100010EEAV frmEEAV = new Utilerias.xANU100010EEAV())
            {
                bool cli = false, pro = false, nom = false;
                string _frmOrigen = string.Empty, _frmTipoComprobante = string.Empty;
                var Agrupaciones = new List<int>();
                Agrupaciones = ctrL_GeneralAgrupacion1.AgrupacionIdList;
                _frmOrigen = this.OrigenlabelControl.Text;
                foreach (var Agrupacion in Agrupaciones)
                {
                    if (AgrupacionesList.Exists(x => x.Origen == "Clientes" && x.Id == Agrupacion)) cli = true;
                    if (AgrupacionesList.Exists(x => x.Origen == "Proveedores" && x.Id == Agrupacion)) pro = true;
                    if (AgrupacionesList.Exists(x => x.Origen == "Recibos de Nómina" && x.Id == Agrupacion)) nom = true;
                }
                if (!cli) _frmOrigen = RemoveOrigen(_frmOrigen, "Clientes");
                else AddOrigen("Clientes");
                if (!pro) _frmOrigen = RemoveOrigen(_frmOrigen, "Proveedores");
                else AddOrigen("Proveedores");
                if (!nom) _frmOrigen = RemoveOrigen(_frmOrigen, "Recibos de Nómina");
                else AddOrigen("Recibos de Nómina");

                string[] aOrigen = _frmOrigen.Split(',');
                if (aOrigen != null && aOrigen.Count() == 1)
                {
                    _frmOrigen = aOrigen[0].Replace("'", "");
                }
                else
                {
                    _frmOrigen = string.Empty;
                }
                if (Agrupaciones != null && Agrupaciones.Count == 1)
                {
                    // If no row in dtdataResumenMensual has this AgrupacionId, Select returns an
                    // empty array.
                    DataRow[] dataRow = dtdataResumenMensual.Select($"AgrupacionId={Agrupaciones[0]}");
                    _frmTipoComprobante = dataRow[0]["TipoComprobante"].ToString().Replace("'", "");
                }
                else
                {
                    _frmTipoComprobante = string.Empty;
                }

                MesSeleccionado = MonthComboBoxEdit.SelectedItem.ToString();
                AnioSeleccionado = Convert.ToInt32(AnioSpinEdit.EditValue);

                int anio = AnioSeleccionado;
                int MesId = this.MonthComboBoxEdit.Properties.Items.IndexOf(MesSeleccionado) + 1;

                var frmOrigen = this.OrigenlabelControl.Text;
                frmEEAV.anio = anio;
                frmEEAV.mes = MesSeleccionado;
                frmEEAV.frmOrigen = _frmOrigen.Trim();
                frmEEAV.frmTipoComprobante = _frmTipoComprobante.Trim();
                // day4File is the only value this handler sends that the plain detail export does
                // not set.
                frmEEAV.day4File = true;
                frmEEAV.ShowDialog();
            }
        }

        /// <summary>
        /// Uses the xANU100010EM dialog and passes it the same origin, TipoComprobante, month and
        /// year values as the detail exports.
        /// </summary>
        private void MasiveExportationbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            using (Utilerias.xANU100010EM frmEEM = new Utilerias.xANU100010EM())
            {
                bool cli = false, pro = false, nom = false;
                string _frmOrigen = string.Empty, _frmTipoComprobante = string.Empty;
                var Agrupaciones = new List<int>();
                Agrupaciones = ctrL_GeneralAgrupacion1.AgrupacionIdList;
                _frmOrigen = this.OrigenlabelControl.Text;
                foreach (var Agrupacion in Agrupaciones)
                {
                    if (AgrupacionesList.Exists(x => x.Origen == "Clientes" && x.Id == Agrupacion)) cli = true;
                    if (AgrupacionesList.Exists(x => x.Origen == "Proveedores" && x.Id == Agrupacion)) pro = true;
                    if (AgrupacionesList.Exists(x => x.Origen == "Recibos de Nómina" && x.Id == Agrupacion)) nom = true;
                }
                if (!cli) _frmOrigen = RemoveOrigen(_frmOrigen, "Clientes");
                else AddOrigen("Clientes");
                if (!pro) _frmOrigen = RemoveOrigen(_frmOrigen, "Proveedores");
                else AddOrigen("Proveedores");
                if (!nom) _frmOrigen = RemoveOrigen(_frmOrigen, "Recibos de Nómina");
                else AddOrigen("Recibos de Nómina");

                string[] aOrigen = _frmOrigen.Split(',');
                if (aOrigen != null && aOrigen.Count() == 1)
                {
                    _frmOrigen = aOrigen[0].Replace("'", "");
                }
                else
                {
                    _frmOrigen = string.Empty;
                }
                if (Agrupaciones != null && Agrupaciones.Count == 1)
                {
                    DataRow[] dataRow = dtdataResumenMensual.Select($"AgrupacionId={Agrupaciones[0]}");
                    _frmTipoComprobante = dataRow[0]["TipoComprobante"].ToString().Replace("'", "");
                }
                else
                {
                    _frmTipoComprobante = string.Empty;
                }

                MesSeleccionado = MonthComboBoxEdit.SelectedItem.ToString();
                AnioSeleccionado = Convert.ToInt32(AnioSpinEdit.EditValue);

                int anio = AnioSeleccionado;
                int MesId = this.MonthComboBoxEdit.Properties.Items.IndexOf(MesSeleccionado) + 1;

                var frmOrigen = this.OrigenlabelControl.Text;
                frmEEM.anio = anio;
                frmEEM.mes = MesSeleccionado;
                frmEEM.frmOrigen = _frmOrigen.Trim();
                frmEEM.frmTipoComprobante = _frmTipoComprobante.Trim();
                frmEEM.ShowDialog();
            }
        }

        /// <summary>
        /// Its body matches MasiveExportationbarButtonItem_ItemClick: it derives the same values
        /// and opens the same xANU100010EM dialog.
        /// </summary>
        private void MasiveExportation2barButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            using (Utilerias.xANU100010EM frmEEM = new Utilerias.xANU100010EM())
            {
                bool cli = false, pro = false, nom = false;
                string _frmOrigen = string.Empty, _frmTipoComprobante = string.Empty;
                var Agrupaciones = new List<int>();
                Agrupaciones = ctrL_GeneralAgrupacion1.AgrupacionIdList;
                _frmOrigen = this.OrigenlabelControl.Text;
                foreach (var Agrupacion in Agrupaciones)
                {
                    if (AgrupacionesList.Exists(x => x.Origen == "Clientes" && x.Id == Agrupacion)) cli = true;
                    if (AgrupacionesList.Exists(x => x.Origen == "Proveedores" && x.Id == Agrupacion)) pro = true;
                    if (AgrupacionesList.Exists(x => x.Origen == "Recibos de Nómina" && x.Id == Agrupacion)) nom = true;
                }
                if (!cli) _frmOrigen = RemoveOrigen(_frmOrigen, "Clientes");
                else AddOrigen("Clientes");
                if (!pro) _frmOrigen = RemoveOrigen(_frmOrigen, "Proveedores");
                else AddOrigen("Proveedores");
                if (!nom) _frmOrigen = RemoveOrigen(_frmOrigen, "Recibos de Nómina");
                else AddOrigen("Recibos de Nómina");

                string[] aOrigen = _frmOrigen.Split(',');
                if (aOrigen != null && aOrigen.Count() == 1)
                {
                    _frmOrigen = aOrigen[0].Replace("'", "");
                }
                else
                {
                    _frmOrigen = string.Empty;
                }
                if (Agrupaciones != null && Agrupaciones.Count == 1)
                {
                    DataRow[] dataRow = dtdataResumenMensual.Select($"AgrupacionId={Agrupaciones[0]}");
                    _frmTipoComprobante = dataRow[0]["TipoComprobante"].ToString().Replace("'", "");
                }
                else
                {
                    _frmTipoComprobante = string.Empty;
                }

                MesSeleccionado = MonthComboBoxEdit.SelectedItem.ToString();
                AnioSeleccionado = Convert.ToInt32(AnioSpinEdit.EditValue);

                int anio = AnioSeleccionado;
                int MesId = this.MonthComboBoxEdit.Properties.Items.IndexOf(MesSeleccionado) + 1;

                var frmOrigen = this.OrigenlabelControl.Text;
                frmEEM.anio = anio;
                frmEEM.mes = MesSeleccionado;
                frmEEM.frmOrigen = _frmOrigen.Trim();
                frmEEM.frmTipoComprobante = _frmTipoComprobante.Trim();
                frmEEM.ShowDialog();

            }
        }

        /// <summary>
        /// Opens xANU100010EM with only the selected month and year. The grouping selection and the
        /// origin label are not read, and the flags declared here stay unused.
        /// </summary>
        private void MasiveExportationRFbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            using (Utilerias.xANU100010EM frmEEM = new Utilerias.xANU100010EM())
            {
                bool cli = false, pro = false, nom = false;
                string _frmOrigen = string.Empty, _frmTipoComprobante = string.Empty;

                // Both values stay empty, so after Trim the dialog always receives empty origin
                // and type from this handler.
                _frmOrigen = string.Empty;
                _frmTipoComprobante = string.Empty;

                // Month and year are still written to the shared form fields, the same as in the
                // other export handlers.
                MesSeleccionado = MonthComboBoxEdit.SelectedItem.ToString();
                AnioSeleccionado = Convert.ToInt32(AnioSpinEdit.EditValue);

                int anio = AnioSeleccionado;
                int MesId = this.MonthComboBoxEdit.Properties.Items.IndexOf(MesSeleccionado) + 1;

                var frmOrigen = this.OrigenlabelControl.Text;
                frmEEM.anio = anio;
                frmEEM.mes = MesSeleccionado;
                
                frmEEM.frmOrigen = _frmOrigen.Trim();
                frmEEM.frmTipoComprobante = _frmTipoComprobante.Trim();
                frmEEM.ShowDialog();

            }
        }

        /// <summary>
        /// Limpiar los recursos que se estén usando.
        /// </summary>
        /// <param name="disposing">true si los recursos administrados se deben desechar; false en caso contrario.</param>
        protected override void Dispose(bool disposing)
        {
            // Designer components are disposed only on an explicit Dispose call, not during
            // finalization, and base.Dispose always runs afterward.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
