/*
 * Shows a yearly payment summary in a pivot grid for one of two satellites, chosen by
 * CurrentSatellite. On load the form sets the year editor to the current year, sets its title,
 * builds a comma-separated list of quoted origin names from the user's permissions into
 * OrigenlabelControl, and restores the saved pivot layout; closing the form saves that layout.
 * Clicking the year editor's button passes the year, the origin list and a date-column name to the
 * business layer, then binds the result to the grid. Ribbon buttons run monthly-view menu options
 * by code, open a print preview or export to Excel. CurrentSatellite should be set before the form
 * loads, because Load and the permission step read it.
 */
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraEditors.Controls;
using AuditaNET.Classes;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.EVRERA.Classes;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace AuditaNET.Forms
{
    public partial class xANR140010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// The value selects which queries, permission set and option codes the form uses; an unset
        /// CurrentSatellite is Guardata because that member is 0.
        /// </summary>
        public enum SatelliteType
        {
            Guardata = 0,
            AuditaNET = 1,
        }

        /// <summary>
        /// Every handler reads this property when it runs, so changing it after load changes later
        /// queries and option codes but not the title or origin list built in Load.
        /// </summary>
        public SatelliteType CurrentSatellite { get; set; }

        public xANR140010()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Runs the issued-documents monthly view through a menu option code that differs per
        /// satellite; only one branch can match because the property holds a single value.
        /// </summary>
        private void ShowMonthViewbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (CurrentSatellite == SatelliteType.AuditaNET)
            {
                ExcecuteOption("ANBY");
            }

            if (CurrentSatellite == SatelliteType.Guardata)
            {
                ExcecuteOption("ANCD");
            }
        }

        /// <summary>
        /// Same pattern as the issued view, with its own pair of codes for received documents.
        /// </summary>
        private void ShowMonthViewReceivedBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (CurrentSatellite == SatelliteType.AuditaNET)
            {
                ExcecuteOption("ANBX");
            }

            if (CurrentSatellite == SatelliteType.Guardata)
            {
                ExcecuteOption("ANCE");
            }
        }

        private void ShowbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
        }

        /// <summary>
        /// The year default and title are set first, and LoadUserPermissions runs before any query
        /// can be made, because the query reads the origin list that step builds; the inner try
        /// keeps a layout-restore failure from reaching the outer message box.
        /// </summary>
        private void xANR100010_Load(object sender, EventArgs e)
        {
            try
            {
                Año2ButtonEdit.EditValue = DateTime.Now.Year;

                FormNameBarStaticItem.Caption = this.Name;
                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    this.Text = "Resumen de pagos anual SAT";
                }

                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    this.Text = " Resumen de pagos anual";
                }
                LoadUserPermissions();
                try
                {
                    CLS_xtraPivotGridControl lCLSxtraPivotGridControl = new CLS_xtraPivotGridControl();
                    lCLSxtraPivotGridControl.RestoreDevexpressLayout(this.Name, null, this.ResultpivotGridControl);
                }
                catch
                {
                }
            }
            catch (Exception x)
            {
                MessageBox.Show(x.Message + System.Environment.NewLine + x.StackTrace,
                       "Información",
                       MessageBoxButtons.OK,
                       MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Convert.ToInt32 throws on a non-numeric year, which ends in the message box while
        /// finally still resets the cursor; with "Fecha Emisión" checked the date-column argument
        /// is an empty string, and the payment-date column name differs per satellite.
        /// </summary>
        private void Año2ButtonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            try
            {
                this.Cursor = Cursors.WaitCursor;
                // DoEvents lets the wait cursor paint before the query blocks the UI thread.
                Application.DoEvents();
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL lCLSgMaestraBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();

                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    ResultpivotGridControl.DataSource = lCLSgMaestraBAL.GetResumenAnualPagos(Convert.ToInt32(Año2ButtonEdit.EditValue), OrigenlabelControl.Text, FhaPagoRadioButton.Checked ? "FechaPagoSAT" : String.Empty);
                }

                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    ResultpivotGridControl.DataSource = lCLSgMaestraBAL.GetResumenAnualPagosG(Convert.ToInt32(Año2ButtonEdit.EditValue), OrigenlabelControl.Text, FhaPagoRadioButton.Checked ? "FechaPago" : String.Empty);
                }
            }
            catch (Exception x)
            {
                MessageBox.Show(x.Message,
                       "Información",
                       MessageBoxButtons.OK,
                       MessageBoxIcon.Information);
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }
        }

        private void PrintPreviewbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ResultpivotGridControl.ShowPrintPreview();
        }

        private void Export2ExcelbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            CLS_Excel.ExportAndOpenExcelFile(ResultpivotGridControl);
        }

        /// <summary>
        /// Fields are matched by caption ignoring case, so the "IVA" caption matches "Iva";
        /// renaming any of the three captions in the designer stops the red highlighting for that
        /// field.
        /// </summary>
        private void ResultpivotGridControl_CustomDrawCell(object sender, DevExpress.XtraPivotGrid.PivotCustomDrawCellEventArgs e)
        {
            if (e != null)
            {
                if ((string.Compare(e.DataField.Caption, "Total", true) == 0) || (string.Compare(e.DataField.Caption, "Iva", true) == 0) || (string.Compare(e.DataField.Caption, "SubTotal", true) == 0))
                {
                    // Values are converted to Decimal for the sign test, so any negative amount
                    // is shown in red.
                    if ((e.Value != null) && (e.Value != DBNull.Value) && (Convert.ToDecimal(e.Value) < 0))
                    {
                        e.Appearance.ForeColor = Color.Red;
                    }
                }
            }
        }

        /// <summary>
        /// The layout is saved under the form's Name, the same key Load restores from, so renaming
        /// the form starts from the default layout.
        /// </summary>
        private void xANR140010_FormClosing(object sender, FormClosingEventArgs e)
        {
            CLS_xtraPivotGridControl lCLSxtraPivotGridControl = new CLS_xtraPivotGridControl();
            lCLSxtraPivotGridControl.SaveDevexpressLayout(this.Name, null, this.ResultpivotGridControl);
        }

        /// <summary>
        /// Appends single-quoted origin names to OrigenlabelControl.Text, a zero-width label that
        /// only holds the list; for example, permissions allowing Clientes and Recibos de Nómina
        /// give 'Clientes','Recibos de Nómina'. AuditaNET reads permission indexes 0 to 2 and
        /// Guardata reads 2 to 4, and since the text is appended rather than reset, a second call
        /// would repeat entries.
        /// </summary>
        private void LoadUserPermissions()
        {
            try
            {
                CLS_PermissionBAL lCLSPermissionBAL = new CLS_PermissionBAL();
                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    CLS_PERMISOS lPermisos = lCLSPermissionBAL.GetUserPermissionsOverAuditaNet();
                    if (lPermisos != null)
                    {
                        if (lPermisos[0])
                        {
                            // A comma is added only when an entry is already present, so the list
                            // never starts with a comma.
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'");
                        }

                        if (lPermisos[1])
                        {
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'");
                        }

                        if (lPermisos[2])
                        {
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'");
                        }
                    }
                }

                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    CLS_PERMISOS lPermisos = lCLSPermissionBAL.GetUserPermissionsOverGuardata();
                    if (lPermisos != null)
                    {
                        if (lPermisos[2])
                        {
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'");
                        }

                        if (lPermisos[3])
                        {
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'");
                        }

                        if (lPermisos[4])
                        {
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'");
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("LoadUserPermissions: {0}", ex.Message));
            }
        }

        /// <summary>
        /// bEnableEvents is cleared while an option runs, so clicks during that time are ignored;
        /// finally clears the program message, restores the flag and resets the cursor even when
        /// PerformOption throws.
        /// </summary>
        private void ExcecuteOption(string Option)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    CLS_MenuOptions loMenuOptions = new CLS_MenuOptions(Option);
                    loMenuOptions.ParentForm = this;
                    loMenuOptions.PerformOption();
                }

                catch (Exception x)
                {
                    System.Windows.Forms.MessageBox.Show(x.Message,
                                                        "Información",
                                                        MessageBoxButtons.OK,
                                                       MessageBoxIcon.Information);
                }

                finally
                {
                    SetProgramMessage("");
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }
    }

}
