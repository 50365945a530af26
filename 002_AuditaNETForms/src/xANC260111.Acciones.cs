/*
 * Ribbon and button handlers for the document grid form. They move selected records to another
 * year, mark records cancelled, toggle the preview text and the cancelled rows, colour cancelled
 * rows, page through results and export a month of detail rows to a spreadsheet. Several handlers
 * share the bEnableEvents flag as a re-entrancy guard: they skip work while it is false, clear it
 * while they run under a wait cursor, and set it back in finally. Selected grid rows are turned
 * into CLS_gMaestraInfo entities by GetMaestraFromGrid before they are saved or handed to the year
 * dialog, and after a change the grid is refreshed through reloadData or the search button. The
 * export runs in two parts: ExportacionLineal checks the period, gets the report id and asks for a
 * file name on the UI thread, then ExportToExcel runs on the thread started by CallBack and
 * reports its steps as strings.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using System.IO;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using System.Windows.Forms;
using System.Threading;
using SpreadsheetGear;
using DevExpress.XtraBars;
using SpreadsheetGear.Data;

namespace AuditaNET.Forms
{
    public partial class xANC260111 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region Members
        /// <summary>
        /// Actualiza el ejercicio
        /// </summary>
        private void CambiarañoBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // The flag works as a re-entrancy guard, so a click that arrives while another guarded
            // action is running is ignored.
            if (bEnableEvents)
            {
                // The flag is cleared before any work, so events raised while the dialog is open
                // or the grid reloads are ignored; finally sets it back to true, even after an
                // error.
                bEnableEvents = !bEnableEvents;
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                try
                {
                    #region Algoritmo

                    // Nothing happens without a check-mark selection, and the user must confirm
                    // before any row is read.
                    if (this.TempGridCheckMarkSelection != null && this.TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        if (System.Windows.Forms.MessageBox.Show("Confirma que desea mover los registros seleccionados a otro ejercicio?", "Información", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                        {
                            List<CLS_gMaestraInfo> L = new List<CLS_gMaestraInfo>();
                            // GetSelectedRow(i) gives the row object behind each checked row, and
                            // each one is converted into an entity. A conversion error stops the
                            // whole move and goes to the catch below.
                            for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                L.Add(this.GetMaestraFromGrid(this.TempGridCheckMarkSelection.GetSelectedRow(i)));
                            }
                            if (L.Count > 0)
                            {
                                // The dialog gets the entity list, the shared m_gMaestraBAL and
                                // the current satellite cast to the dialog's own enum type; the
                                // using block disposes it when it closes.
                                using (xANC150010 msgBoxForm = new xANC150010())
                                {
                                    // Variables globales
                                    msgBoxForm.gMaestraInfoList = L;
                                    msgBoxForm.gMaestraBal = m_gMaestraBAL;
                                    msgBoxForm.CurrentSatellite = (xANC110012.SatelliteType)CurrentSatellite;


                                    msgBoxForm.ShowDialog();
                                }

                                // The grid is reloaded once the dialog closes, whatever the dialog
                                // result was.
                                this.reloadData();
                            }
                        }
                    }
                    #endregion
                }
                catch (Exception exception)
                {
                    // Errors are shown with their message and stack trace, and the guard and
                    // cursor are restored in finally.
                    System.Windows.Forms.MessageBox.Show(exception.Message + System.Environment.NewLine + exception.StackTrace, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Muestra u oculta los mensajes de la preivisualización de información
        /// </summary>
        private void ShowInfobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Toggles the DevExpress preview section that is drawn under each row of
            // ImportGrid1View.
            if (this.ImportGrid1View.OptionsView.ShowPreview)
                this.ImportGrid1View.OptionsView.ShowPreview = false;
            else
                this.ImportGrid1View.OptionsView.ShowPreview = true;
        }

        /// <summary>
        /// Cancela los documentos seleccionados
        /// </summary>
        private void CancelarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                try
                {
                    // Nothing is cancelled when every row is checked (IsSelectedAll), so a
                    // select-all check cannot cancel the whole result set at once.
                    if (this.TempGridCheckMarkSelection != null && this.TempGridCheckMarkSelection.SelectedCount > 0 && !this.TempGridCheckMarkSelection.IsSelectedAll)
                    {
                        LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL ClsMaestraSat = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();
                        if (System.Windows.Forms.MessageBox.Show("Confirma que desea cancelar los documentos seleccionados?", "Información", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                        {
                            // Each selected row is saved on its own, so a failure part way through
                            // leaves the earlier rows already cancelled and logged.
                            for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                // Actualiza la información
                                CLS_gMaestraInfo m_gMaestraInfo = this.GetMaestraFromGrid(this.TempGridCheckMarkSelection.GetSelectedRow(i));
                                if (m_gMaestraInfo != null)
                                {
                                    // A cancelled document is also marked invalid, and its
                                    // Informacion text is replaced with "Cancelado".
                                    m_gMaestraInfo.IsValid = false;
                                    m_gMaestraInfo.Cancelado = true;
                                    m_gMaestraInfo.Informacion = "Cancelado";
                                    // The record is saved through the shared m_gMaestraBAL, with
                                    // null passed for the two extra arguments.
                                    m_gMaestraBAL.Save(m_gMaestraInfo, null, null);
                                    // One log entry is pushed per document, using Serie plus Folio
                                    // plus ".xml" as the file name and the document's Origen.
                                    CLS_BitacoraBAL.PushBitacora("Canceladas", m_gMaestraInfo.Serie + m_gMaestraInfo.Folio + ".xml", "", 0, "Cancelada OK", m_gMaestraInfo.Origen, "");
                                }
                            }
                            // The guard is raised only for the PerformClick call, so the search
                            // handler is not skipped if it checks the same flag. It is then
                            // cleared again until finally restores it.
                            bEnableEvents = true;
                            this.SearchSimpleButton.PerformClick();
                            bEnableEvents = false;
                        }
                    }

                }
                catch (Exception exception)
                {
                    System.Windows.Forms.MessageBox.Show(exception.Message + Environment.NewLine + exception.StackTrace, "Infromación", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Permite mostrar u ocultar los documentos cancelados
        /// </summary>
        private void ShowCancelledbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // This handler checks the guard but leaves it set, so the search started below is not
            // blocked by it.
            if (bEnableEvents)
            {
                try
                {
#pragma warning disable CS3008 // El identificador no está en conformidad de CLS
                    // The visibility flag is flipped, and the caption then offers the opposite
                    // action: after cancelled rows are shown, it reads "Ocultar canceladas".
                    this.m_IsCancelledVisible = !this.m_IsCancelledVisible;
#pragma warning restore CS3008 // El identificador no está en conformidad de CLS
                    this.ShowCancelledbarButtonItem.Caption = (this.m_IsCancelledVisible ? "Ocultar" : "Mostrar") + " canceladas";
                    // Running the search again refreshes the grid with the new flag value.
                    this.SearchSimpleButton.PerformClick();
                }
                catch (Exception exception)
                {
                    System.Windows.Forms.MessageBox.Show(string.Format("ShowCancelledbarButtonItem_ItemClick: {0}", exception.Message), "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                }

            }
        }

        /// <summary>
        /// Pinta de color diferente los documentos cancelados
        /// </summary>
        private void ImportGrid1View_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            // DevExpress gives negative handles to group rows and other special rows, so only real
            // data rows are examined.
            if (e.RowHandle >= 0)
            {
                // The Cancelado column is read by name from this view. A true value paints the row
                // with a salmon-to-seashell gradient.
                bool Cancelado = Convert.ToBoolean(ImportGrid1View.GetRowCellValue(e.RowHandle, ImportGrid1View.Columns["Cancelado"]));
                if (Cancelado == true)
                {
                    e.Appearance.BackColor = System.Drawing.Color.Salmon;
                    e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
                }
            }
        }

        /// <summary>
        /// This uses the same colouring as ImportGrid1View_RowStyle, but it takes the view from
        /// sender and reads the flag from CanceladoPagoGridColumn.
        /// </summary>
        private void PagosGridView_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            GridView View = (GridView)sender;
            if (e.RowHandle >= 0)
            {
                bool Cancelado = Convert.ToBoolean(View.GetRowCellValue(e.RowHandle, this.CanceladoPagoGridColumn));
                if (Cancelado == true)
                {
                    e.Appearance.BackColor = System.Drawing.Color.Salmon;
                    e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
                }
            }
        }

        /// <summary>
        /// Credit-note rows are coloured the same way, with the cancelled flag read from
        /// CanceladoNCGridColumn.
        /// </summary>
        private void NotasDeCreditoGridView_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            GridView View = (GridView)sender;
            if (e.RowHandle >= 0)
            {
                bool Cancelado = Convert.ToBoolean(View.GetRowCellValue(e.RowHandle, this.CanceladoNCGridColumn));
                if (Cancelado == true)
                {
                    e.Appearance.BackColor = System.Drawing.Color.Salmon;
                    e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
                }
            }
        }

        /// <summary>
        /// Generic payment rows are coloured the same way, with the flag read from
        /// CanceladoGenericoGridColumn.
        /// </summary>
        private void PagosERPGridView_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            GridView View = (GridView)sender;
            if (e.RowHandle >= 0)
            {
                bool Cancelado = Convert.ToBoolean(View.GetRowCellValue(e.RowHandle, this.CanceladoGenericoGridColumn));
                if (Cancelado == true)
                {
                    e.Appearance.BackColor = System.Drawing.Color.Salmon;
                    e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
                }
            }
        }

        private void ExportarZalbenobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
        }
        /// <summary>
        /// Looks up the project IDproy through the license service proxy and returns its
        /// SystemConnectionString, or an empty string when the proxy returns no project. The
        /// service is probed first, so a service that cannot be reached fails before the lookup.
        /// </summary>
        private string BuscaConexionZalbeno(int IDproy)
        {
            try
            {
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project m_ProjectBAL = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy m_Proxy = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy();
                // Probar el servcio
                m_Proxy.LicenseServiceActive();
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo ProyecInfo = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                ProyecInfo = m_Proxy.GetProject(IDproy);
                if (ProyecInfo != null)
                {
                    LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 ClsConf99 = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99();
                    ClsConf99 = m_ProjectBAL.GetConnectionStringsObject(ProyecInfo);
                    return ClsConf99.SystemConnectionString;
                }
                else
                    return "";
            }
            catch (Exception E)
            {
                // Any failure is rethrown as a plain Exception carrying only the original message,
                // so callers get the text but not the original exception type or stack trace.
                throw new Exception(E.Message);
            }

        }
        /// <summary>
        /// A new CLS_ExportarZalbeno_BAL is created for each call, and its result is returned
        /// unchanged.
        /// </summary>
        private bool VerificaConexionZalbeno(string StringConexionZalbeno)//Verifica la exitencia de la conexión con la base de datos de zalbeno
        {

            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ExportarZalbeno_BAL ClsZalbeno = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ExportarZalbeno_BAL();
            return ClsZalbeno.VerificaConexionZalbeno(StringConexionZalbeno);

        }
        /// <summary>
        /// This works like VerificaConexionZalbeno: a new business object per call, with its answer
        /// returned as is.
        /// </summary>
        private bool CompruebaBaseVaciaZalbeno(string StringConexionZalbeno)//Verifica la existencia de la configuración en zalbeno
        {

            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ExportarZalbeno_BAL ClsZalbeno = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ExportarZalbeno_BAL();
            return ClsZalbeno.CompruebaBaseVaciaZalbeno(StringConexionZalbeno);

        }
        /// <summary>
        /// Reads the general configuration and, when ImportSource is non-zero, disables four
        /// buttons: view XML, download PDF, download XML and view print format. A null
        /// configuration or an ImportSource of 0 leaves the buttons as they are, and nothing here
        /// turns them back on.
        /// </summary>
        private void ActDesButton()
        {
            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_GeneralConfigBAL m_GeneConfigBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_GeneralConfigBAL();
            LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GeneralConfigInfo ConfigEnt = m_GeneConfigBAL.GetGeneralConfig();
            if (ConfigEnt != null)
            {
                if (ConfigEnt.ImportSource != 0)
                {
                    this.VerXMLbarButtonItem.Enabled = false;
                    this.DownLoadPDFbarButtonItem.Enabled = false;
                    this.DownloadXMLbarButtonItem.Enabled = false;
                    this.VerPrintFormatBarButtonItem.Enabled = false;
                }
            }

        }
        /// <summary>
        /// Convierten un objeto de un Row en un obejto de Entidad
        /// </summary>
        private CLS_gMaestraInfo GetMaestraFromGrid(object RowObject)
        {
            try
            {
                CLS_gMaestraInfo ClsgMaestraInfo = new CLS_gMaestraInfo();
                // The row object must be a DataRowView; any other type throws an
                // InvalidCastException, which the catch wraps again.
                var RowView = (System.Data.DataRowView)RowObject;
                // The ID is taken from the first item of the row's ItemArray, so the data table
                // must keep ID as column 0.
                ClsgMaestraInfo.ID = Convert.ToInt32(RowView.Row.ItemArray[0].ToString());
                DateTime dt;
                
                // Every field below runs Table.Select again with this filter, for example "ID=42",
                // and reads the first match. If no row matches, indexing [0] throws.
                string strFilter = "ID=" + ClsgMaestraInfo.ID;
                ClsgMaestraInfo.uuid = RowView.Row.Table.Select(strFilter)[0]["UUID"].ToString();
                ClsgMaestraInfo.Serie = RowView.Row.Table.Select(strFilter)[0]["Serie"].ToString();
                ClsgMaestraInfo.Folio = RowView.Row.Table.Select(strFilter)[0]["Folio"].ToString();
                ClsgMaestraInfo.RFCEmisor = RowView.Row.Table.Select(strFilter)[0]["RFCEmisor"].ToString();
                ClsgMaestraInfo.RazonSocialEmisor = RowView.Row.Table.Select(strFilter)[0]["RazonSocialEmisor"].ToString();
                ClsgMaestraInfo.RFCReceptor = RowView.Row.Table.Select(strFilter)[0]["RFCReceptor"].ToString();
                ClsgMaestraInfo.RazonSocialReceptor = RowView.Row.Table.Select(strFilter)[0]["RazonSocialReceptor"].ToString();
                ClsgMaestraInfo.Origen = RowView.Row.Table.Select(strFilter)[0]["Origen"].ToString();
                ClsgMaestraInfo.TipoComprobante = RowView.Row.Table.Select(strFilter)[0]["TipoComprobante"].ToString();
                // Direct casts need the cell to hold exactly that type: DateTime here and double
                // for the amount columns below. A DBNull or decimal cell throws an
                // InvalidCastException.
                ClsgMaestraInfo.FechaFacturacion = (DateTime)RowView.Row.Table.Select(strFilter)[0]["FechaFacturacion"];
                ClsgMaestraInfo.FechaTimbrado = (DateTime)RowView.Row.Table.Select(strFilter)[0]["FechaTimbrado"];
                ClsgMaestraInfo.FormaDePago = RowView.Row.Table.Select(strFilter)[0]["FormaDePago"].ToString();
                ClsgMaestraInfo.MetodoDePago = RowView.Row.Table.Select(strFilter)[0]["MetodoDePago"].ToString();
                ClsgMaestraInfo.Moneda = RowView.Row.Table.Select(strFilter)[0]["Moneda"].ToString();
                ClsgMaestraInfo.TipoDeCambio = (double)RowView.Row.Table.Select(strFilter)[0]["TipoCambio"];
                ClsgMaestraInfo.Subtotal = (double)RowView.Row.Table.Select(strFilter)[0]["Subtotal"];
                ClsgMaestraInfo.Iva = (double)RowView.Row.Table.Select(strFilter)[0]["Iva"];
                ClsgMaestraInfo.Total = (double)RowView.Row.Table.Select(strFilter)[0]["Total"];
                // Anio, AgrupacionId and IdPDF go through ToString and Convert.ToInt32, so an
                // empty or DBNull cell throws a FormatException.
                ClsgMaestraInfo.Año = Convert.ToInt32(RowView.Row.Table.Select(strFilter)[0]["Anio"].ToString());
                ClsgMaestraInfo.Mes = RowView.Row.Table.Select(strFilter)[0]["Mes"].ToString();
                // An empty or unparsable FechaPago does not throw; TryParse leaves dt at
                // DateTime.MinValue.
                DateTime.TryParse(Convert.ToString(RowView.Row.Table.Select(strFilter)[0]["FechaPago"]), out dt);
                ClsgMaestraInfo.FechaPago = dt;
                ClsgMaestraInfo.ClaveNomina = RowView.Row.Table.Select(strFilter)[0]["ClaveNomina"].ToString();
                ClsgMaestraInfo.TipoNomina = RowView.Row.Table.Select(strFilter)[0]["TipoNomina"].ToString();
                ClsgMaestraInfo.PeriodicidadPago = RowView.Row.Table.Select(strFilter)[0]["PeriodicidadPago"].ToString();
                ClsgMaestraInfo.VersionCFDI = RowView.Row.Table.Select(strFilter)[0]["Version"].ToString();
                ClsgMaestraInfo.AgrupacionId = Convert.ToInt32(RowView.Row.Table.Select(strFilter)[0]["AgrupacionId"].ToString());
                string Cancelado = RowView.Row.Table.Select(strFilter)[0]["Cancelado"].ToString();
                // The flag is true only when the cell text is exactly "1"; any other text,
                // including an empty string, gives false. IsValid below follows the same rule.
                ClsgMaestraInfo.Cancelado = Cancelado == "1";
                ClsgMaestraInfo.Descuento = (double)RowView.Row.Table.Select(strFilter)[0]["Descuento"];
                ClsgMaestraInfo.IdPDF = Convert.ToInt32(RowView.Row.Table.Select(strFilter)[0]["IdPDF"].ToString());
                ClsgMaestraInfo.ISHImporte = (double)RowView.Row.Table.Select(strFilter)[0]["ISHImporte"];
                ClsgMaestraInfo.ISHPorcentaje = (double)RowView.Row.Table.Select(strFilter)[0]["ISHPorcentaje"];
                string IsValid = RowView.Row.Table.Select(strFilter)[0]["IsValid"].ToString();
                ClsgMaestraInfo.IsValid = IsValid == "1";
                return ClsgMaestraInfo;
            }
            catch (Exception E)
            {
                throw new Exception(E.Message);
            }
        }
        private void ExportacionLineal_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Returns at once while another guarded action or a running export holds the flag.
            if (!bEnableEvents) return;
            bEnableEvents = false;
            this.Cursor = Cursors.WaitCursor;
            try
            {
                //Reporte Comprobantes Con Pago Lineal
                int idReporteComprobantesConPagoLineal = 0;

                // A year and a month must be chosen first; a SelectedIndex below 0 means no month
                // is selected.
                if (this.AnioSpinEdit.EditValue == null || this.MonthComboBoxEdit.SelectedIndex < 0)
                    throw new Exception("Primero debe seleccionar el periodo a utilizar y hacer click sobre el botón buscar.");

                // The report id comes from the AuditaNET business layer for that satellite and
                // from the Guardata one otherwise. Both get or create the report, and an id of 0
                // is treated as a failure below.
                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    CLS_gMaestraSAT_BAL _ClsMaestraSatBal = new CLS_gMaestraSAT_BAL();
                    idReporteComprobantesConPagoLineal = _ClsMaestraSatBal.GetOrCreateReporteComprobantesConPagoLineal();
                }
                else
                {
                    LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL _ClsMaestraBal = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
                    idReporteComprobantesConPagoLineal = _ClsMaestraBal.GetOrCreateReporteComprobantesConPagoLineal();
                }


                if (idReporteComprobantesConPagoLineal != 0)
                {
                    int Anio = Convert.ToInt32(this.AnioSpinEdit.EditValue);
                    // Index 0 maps to month 1, so FirstDate is day 1 of the chosen month and
                    // LastDate is its last day; index 1 in a leap year gives days 1 to 29.
                    int Mes = this.MonthComboBoxEdit.SelectedIndex + 1;

                    DateTime FirstDate = new DateTime(Anio, Mes, 1);
                    DateTime LastDate = this.LastDay(FirstDate);

                    string FinalFileName = this.CreateNameAndSelectPathFile();
                    // A blank name means the save dialog was cancelled. Otherwise the lambda
                    // captures the period and file name and passes them as arguments to
                    // ExportToExcel on the background thread.
                    if (!string.IsNullOrWhiteSpace(FinalFileName))
                        CallBack.RunMethod(new System.Threading.Thread(() => ExportToExcel(CallBack, Mes, Anio, FirstDate, LastDate, FinalFileName)));
                    else
                    {
                        bEnableEvents = true;
                        this.Cursor = Cursors.Default;
                    }
                }
                else
                {
                    throw new Exception("No tengo el id del reporte Comprobantes Con Pago Lineal.");
                }
            }
            catch (Exception E)
            {
                // The guard and cursor are reset here when setting up the export fails, and above
                // when the dialog is cancelled. The export itself runs on the background thread
                // through CallBack.
                bEnableEvents = true;
                this.SetProgramMessage("");
                this.Cursor = Cursors.Default;
                MessageBox.Show(E.Message, "Información");
            }
            finally
            {
                // Closes the wait form if one is still open, on every path out of the handler.
                if (splashScreenManager1.IsSplashFormVisible)
                    splashScreenManager1.CloseWaitForm();
            }
        }
        /// <summary>
        /// Builds one workbook for the month by calling GetComprobantesDetails for each day from
        /// DateInicio to DateFin inclusive. Each non-empty day is written to its own sheet or
        /// sheets without a header row. Progress and state go to CallBack as StepCustom strings,
        /// ending with HIDESPLASH in finally.
        /// </summary>
        private void ExportToExcel(CLS_BackgroundCallBack CallBack, int Mes, int Anio, DateTime DateInicio, DateTime DateFin, string FinalFileName)
        {
            string msj = string.Empty;
            try
            {
                int contadorHojas = 0;
                // contadorHojas counts the sheets written so far. It picks the next sheet index
                // and, at the end, shows whether anything was found.
                IWorkbook workbook = Factory.GetWorkbook();

                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });

                CLS_gMaestraSAT_BAL _ClsMaestraSatBal = new CLS_gMaestraSAT_BAL();

                // The loop steps one day at a time and includes the last day, so a 31-day month
                // makes 31 queries.
                for (DateTime FechaMesBucle = DateInicio; FechaMesBucle <= DateFin; FechaMesBucle = FechaMesBucle.AddDays(1))
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRESS", StrValue = FechaMesBucle.Date.Day + "-" + FechaMesBucle.ToString("MMMM") + "-" + FechaMesBucle.Date.Year });

                    // Only the AuditaNET business layer is queried here, whichever satellite
                    // supplied the report id.
                    DataTable dtComprobantesDetails = _ClsMaestraSatBal.GetComprobantesDetails(Anio, Mes, FechaMesBucle.Date);
                    int contador = 0;
                    int filaReco = 1;
                    int parte = 1;
                    int contadorDataTableREg = 0;
                    if (dtComprobantesDetails != null)
                    {
                        if (dtComprobantesDetails.Rows.Count > 0)
                        {
                            // A day with more than 50000 rows is split into parts of at most 50000
                            // rows. For example, 120000 rows give Parte1 and Parte2 with 50000
                            // rows each and Parte3 with 20000; a day with exactly 50000 rows takes
                            // the single-sheet branch.
                            int limite = 50000;


                            // auxDt is an empty copy of the schema that collects the rows of the
                            // current part.
                            DataTable auxDt = dtComprobantesDetails.Clone();
                            DataTable auxDt2 = new DataTable();
                            auxDt2 = dtComprobantesDetails.Clone();
                            contadorDataTableREg = dtComprobantesDetails.Rows.Count;
                            if (contadorDataTableREg > limite)
                            {
                                dtComprobantesDetails.AsEnumerable().ToList().ForEach(dtrow =>
                                {
                                    auxDt.ImportRow(dtrow);
                                    contador++;
                                    // A part is written when it reaches the limit or when
                                    // filaReco, the 1-based position of the current row, reaches
                                    // the last row, so the final short part is also written.
                                    if (contador == limite || filaReco == dtComprobantesDetails.Rows.Count)
                                    {
                                        // The first sheet written uses the workbook's existing
                                        // sheet at index 0. Each later one adds a sheet first and
                                        // then reaches it through the running count.
                                        if (contadorHojas != 0)
                                        {
                                            workbook.Worksheets.Add();
                                        }

                                        IWorksheet worksheet = workbook.Worksheets[contadorHojas];
                                        IRange range = worksheet.Cells["A1"];
                                        range.CopyFromDataTable(auxDt, SpreadsheetGear.Data.SetDataFlags.NoColumnHeaders);
                                        worksheet.UsedRange.Columns.AutoFit();
                                        // The sheet name is the day, the full month name in the
                                        // current culture and the part number, for example
                                        // "5-enero_Parte2" under a Spanish culture.
                                        worksheet.Name = FechaMesBucle.Day + "-" + FechaMesBucle.ToString("MMMM") + "_" + "Parte" + parte;
                                        // A fresh empty copy of the schema starts the next part,
                                        // and the part and sheet counters move on.
                                        auxDt = new DataTable();
                                        auxDt = dtComprobantesDetails.Clone();
                                        contador = 0;
                                        parte++;
                                        contadorHojas++;
                                    }
                                    filaReco++;
                                });
                                contadorDataTableREg = 0;
                            }
                            else
                            {
                                if (contadorHojas != 0)
                                {
                                    workbook.Worksheets.Add();
                                }

                                IWorksheet worksheet = workbook.Worksheets[contadorHojas];
                                IRange range = worksheet.Cells["A1"];
                                range.CopyFromDataTable(dtComprobantesDetails, SpreadsheetGear.Data.SetDataFlags.NoColumnHeaders);
                                worksheet.UsedRange.Columns.AutoFit();
                                worksheet.Name = FechaMesBucle.Day + "-" + FechaMesBucle.ToString("MMMM");

                                contadorHojas++;
                            }
                        }
                    }

                    dtComprobantesDetails = new DataTable();
                }

                // If no day produced a sheet, the period had no rows; the message is kept until
                // after saving.
                if (contadorHojas == 0)
                {
                    msj = "No se encontró información en el periodo seleccionado.";
                }

                // Any existing file at the chosen path is removed first. A failed delete is
                // ignored, and saving is still attempted.
                if (File.Exists(FinalFileName))
                {
                    try
                    {
                        File.Delete(FinalFileName);
                    }
                    catch (Exception)
                    {
                    }
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRESS", StrValue = "Guardando Información" });
                // The file is saved in the Open XML (.xlsx) format when that extension was chosen
                // in the dialog, and in the Excel 97 (.xls) format otherwise.
                workbook.SaveAs(FinalFileName, FinalFileName.EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase) ? SpreadsheetGear.FileFormat.OpenXMLWorkbook : SpreadsheetGear.FileFormat.Excel8);
                workbook.Close();
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });

                // When nothing was found, the empty workbook just saved is deleted again, so
                // ShowFileExport normally finds no file to offer.
                if (contadorHojas == 0) //Eliminamos el archivo si no se encontraron registros
                {
                    if (File.Exists(FinalFileName))
                    {
                        try
                        {
                            File.Delete(FinalFileName);
                        }
                        catch (Exception)
                        {
                        }
                    }
                    MessageBox.Show(msj, "Información");
                }
            }
            catch (Exception E)
            {
                // Errors are not shown here; they go to CallBack as an ERROR step carrying the
                // message.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", StrValue = string.Format("ExportToExcel: {0}", E.Message) });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDESPLASH" });
                // This runs on every path, after HIDESPLASH, and prompts only when a file exists
                // at FinalFileName.
                ShowFileExport(FinalFileName);
            }
        }
        public void ShowFileExport(string FileName)
        {
            // The user is asked only when the file exists, and any failure to open it is ignored.
            if (File.Exists(FileName))
            {
                if (MessageBox.Show($"Información exportada, ¿Desea abrir el archivo Excel?\n", "Seleccione una opción", System.Windows.Forms.MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    try
                    {
                        CLS_Excel.OpenExcelFile(FileName);
                    }
                    catch (Exception)
                    {
                    }

                }
            }
        }
        /// <summary>
        /// Goes to day 1 of the month, adds one month and steps back one day. Any day in month 4
        /// gives day 30; in month 12 the addition rolls into month 1 of the next year, and stepping
        /// back gives day 31 of month 12.
        /// </summary>
        public DateTime LastDay(DateTime dateTime)
        {
            var first = new DateTime(dateTime.Year, dateTime.Month, 1);
            return first.AddMonths(1).AddDays(-1);
        }
        public string CreateNameAndSelectPathFile()
        {
            // Offers .xls, preselected by FilterIndex 1, or .xlsx. The dialog result is not
            // checked, so after a cancel FileName stays empty for a new dialog, and the caller
            // treats a blank name as a cancel.
            SaveFileDialog saveFileDialog = new SaveFileDialog();
            saveFileDialog.Filter = "Documentos de Excel 97(*.xls)|*.xls|Documentos de Excel(*.xlsx)|*.xlsx";
            saveFileDialog.FilterIndex = 1;
            saveFileDialog.RestoreDirectory = true;
            saveFileDialog.Title = "Ingrese el nombre del archivo";
            saveFileDialog.ShowDialog();
            return saveFileDialog.FileName;
        }
        private void simpleButtonNext_Click(object sender, EventArgs e)
        {
            if (!bEnableEvents) return;
            try
            {
                // The page number is read from PagActual's text, so non-numeric text throws a
                // FormatException that the catch shows; SEACH is then called with the updated
                // text.
                int actual = Convert.ToInt32(PagActual.Text);
                actual++;
                PagActual.Text = actual.ToString();
                bEnableEvents = true;
                SEACH();


            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información");
            }
            finally
            {
                if (splashScreenManager1.IsSplashFormVisible)
                    splashScreenManager1.CloseWaitForm();

                // finally closes any wait form and restores the flag and cursor, even when SEACH
                // fails.
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }

        private void simpleButtonAnt_Click(object sender, EventArgs e)
        {
            if (!bEnableEvents) return;
            try
            {
                // This works like the next-page handler but decrements the number in PagActual
                // before calling SEACH.
                int actual = Convert.ToInt32(PagActual.Text);
                actual--;
                PagActual.Text = actual.ToString();
                SEACH();

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información");
            }
            finally
            {
                if (splashScreenManager1.IsSplashFormVisible)
                    splashScreenManager1.CloseWaitForm();

                bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }

        protected override void Dispose(bool disposing)
        {
            // The components container is disposed, if it was created, before the base form
            // disposes itself.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }


        #endregion
    }
}
