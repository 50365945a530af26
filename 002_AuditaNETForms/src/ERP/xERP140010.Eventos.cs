/*
 * Event handlers for a payments audit report form: ribbon buttons send notification emails, export
 * grids to Excel, open related forms and pass UUID lists to menu options, while grid events colour
 * status and error cells and keep template checkboxes paired. Most long-running handlers share the
 * bEnableEvents flag, clearing it on entry and restoring it in finally so repeated clicks or
 * cascading events are ignored while one operation runs. The report grid's DataSource is treated
 * as a DataTable by the email and comparison handlers. Errors are caught per handler and shown in
 * a message box, except in the invoice cell-style handler, which swallows them.
 */
#pragma warning disable IDE1006
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;

namespace AuditaNET.Forms.ERP
{
    public partial class xERP140010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Sends a notification email for each report row whose Notificar flag is set, after
        /// checking the company's SMTP configuration, and shows progress in a wait form. The method
        /// returns before the try block when events are disabled, so the finally block that
        /// restores the cursor and the flag only runs for calls that actually took ownership of the
        /// flag.
        /// </summary>
        private void NotificarbarButtonItem_ItemClick_1(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if(!bEnableEvents) return;
            try
            {
                if(bEnableEvents)
                {
                    // Cleared here and restored in finally, so the flag is released even when
                    // sending throws part-way through the rows.
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    //Consulta la informacion de la empresa
                    LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo configEmpresa = new LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo();
                    LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration clsConfig = new LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration();
                    // The returned configuration replaces the empty instance created above; only
                    // its SmtpLogin is used by this handler.
                    configEmpresa = clsConfig.GetConfig();

                    // Sending only proceeds when the configured SMTP login differs from the fixed
                    // address compared here; when it is equal, the user is told the company's
                    // sender email is not configured and no rows are touched.
                    if(configEmpresa.SmtpLogin != "notificaciones@mail.example")
                    {
                        //Creamos el splash para que muestre que se estan enviando los correos
                        if(!splashScreenManager1.IsSplashFormVisible)
                        {
                            // The visibility check keeps a second ShowWaitForm from being issued
                            // when a wait form is already open.
                            splashScreenManager1.ShowWaitForm();
                            splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                            // Pumps pending messages so the wait form paints before the send loop
                            // blocks the UI thread.
                            Application.DoEvents();
                        }
                        //Obtenemos el datasource del control
                        DataTable dtReporte = (DataTable)ReportegridControl.DataSource;
                        //Verificamos si tiene la columna CorreoEnviado la agregamos
                        if(!dtReporte.Columns.Contains("CorreoEnviado"))
                        {
                            // Added as a Boolean column when missing, so every existing row starts
                            // with DBNull in it; the column must exist before rows are handed to
                            // EnviarCorreo and before the grid column is made visible below.
                            dtReporte.Columns.Add("CorreoEnviado", typeof(Boolean));
                        }
                        // FILTRO PARA SELECCIONAR Y ENVIAR
                        DataRow[] drSelected = dtReporte.Select(string.Format("Notificar = 1"));
                        Console.WriteLine(drSelected);
                        if(drSelected != null && drSelected.Length > 0)
                        {
                            int count = 1;
                            foreach(DataRow dr in drSelected)
                            {
                                // The row is checked again through its string form; count only
                                // advances for rows that are sent, so with 3 selected rows the
                                // description reads 1 of 3, 2 of 3 and 3 of 3.
                                if(Convert.ToBoolean(dr["Notificar"].ToString()))
                                {
                                    // The total shown comes from drSelected.Length, the number of
                                    // rows the filter returned, not from how many are actually
                                    // sent.
                                    splashScreenManager1.SetWaitFormDescription(string.Format("Enviando correo {0} de {1}", count, drSelected.Length));
                                    EnviarCorreo(dr);
                                    count++;
                                }
                            }
                        }
                        //Actualizamos el control para que refleje el cambio de "Correo Enviado"
                        ReportegridControl.DataSource = null;
                        ReportegridControl.DataSource = dtReporte;
                        ReportegridView.Columns["CorreoEnviado"].Visible = true;
                        drSelected = null;
                        dtReporte = null;
                        // Lets the rebound grid repaint before the wait form is closed in finally.
                        Application.DoEvents();
                    }
                    else
                    {
                        MessageBox.Show("El Email Remitente de la empresa no esta Configurado", "Notificaciones", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
            }
            catch(Exception ex)
            {
                // Any exception, including one from a single EnviarCorreo call, ends the whole
                // loop; rows after the failing one are not processed.
                MessageBox.Show(string.Format("NotificarbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
                // Closes the wait form even on the error path, since it may have been opened
                // before the exception.
                if(splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                    Application.DoEvents();
                }
            }
        }
        private void SelectButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // The same helper handles both buttons; true selects and false unselects.
            SelectUnselect(true);
        }
        private void UnselectButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            SelectUnselect(false);
        }
        /// <summary>
        /// Exports the report grid to an .xlsx file chosen by the user, guarded by bEnableEvents so
        /// a second click during the export is ignored.
        /// </summary>
        private void ExportarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if(bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    using(SaveFileDialog dialog = new SaveFileDialog())
                    {
                        dialog.Filter = "Excel (2010) (.xlsx)|*.xlsx";

                        var result = dialog.ShowDialog();
                        // Any result other than Cancel counts as confirmation, so the export runs
                        // with whatever file name the dialog returned.
                        if(result != DialogResult.Cancel)
                        {
                            // REALIZAR EXPORTACION A EXCEL
                            ExportToExceltoPdf(dialog.FileName, ReportegridView, ReportegridControl, false);
                        }
                    }
                }
            }
            catch(Exception ex)
            {
                MessageBox.Show(string.Format("ExportarbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Colours the three validation status cells of the report grid: a value of 1 is styled
        /// green and 0 red through ValidarStatusColores, and any other value leaves the cell's
        /// default style.
        /// </summary>
        private void ReportegridView1_RowCellStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs e)
        {
            // Commits any pending in-cell edit first, so the value read below reflects what the
            // user just typed or checked.
            ReportegridView.PostEditor();
            GridView view = sender as GridView;
            // The filter row and invalid handles carry no data row, so styling stops before
            // reading cell values for them.
            if(view.IsFilterRow(e.RowHandle)) return;
            if(!view.IsValidRowHandle(e.RowHandle)) return;
            if(e.Column.FieldName == "ValidarExistencia")
            {
                // The cell value is converted through its string form, so it must hold a number
                // that fits in a short; with no try block here, anything else raises out of the
                // style event.
                short status = Convert.ToInt16(ReportegridView.GetRowCellValue(e.RowHandle, view.Columns["ValidarExistencia"]).ToString());
                if(status == 1)
                {
                    ValidarStatusColores(e, Color.Green);
                }
                if(status == 0)
                {
                    ValidarStatusColores(e, Color.Red);
                }
            }
            if(e.Column.FieldName == "ValidarDatos")
            {
                short status = Convert.ToInt16(ReportegridView.GetRowCellValue(e.RowHandle, view.Columns["ValidarDatos"]).ToString());
                if(status == 1)
                {
                    ValidarStatusColores(e, Color.Green);
                }
                if(status == 0)
                {
                    ValidarStatusColores(e, Color.Red);
                }
            }

            if(e.Column.FieldName == "Satellite")
            {
                short status = Convert.ToInt16(ReportegridView.GetRowCellValue(e.RowHandle, view.Columns["Satellite"]).ToString());
                if(status == 1)
                {
                    ValidarStatusColores(e, Color.Green);
                }
                if(status == 0)
                {
                    ValidarStatusColores(e, Color.Red);
                }
            }
        }

        /// <summary>
        /// Template checkboxes are handled in pairs, 1 with 4, 2 with 5 and 3 with 6: each handler
        /// reads both columns of its pair on the first selected row and calls SeleccionarPlantilla
        /// with its own number when either is checked, otherwise it clears its own column. For
        /// example, checking Plantilla1 while Plantilla4 is unchecked calls
        /// SeleccionarPlantilla(1).
        /// </summary>
        private void repositoryItemCheckEdit1_CheckedChanged(object sender, EventArgs e)
        {
            int[] selectedRows = ReportegridView.GetSelectedRows();
            if(Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRows[0], "Plantilla1")) || Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRows[0], "Plantilla4")))
            {
                SeleccionarPlantilla(1);
            }
            else
                ReportegridView.SetRowCellValue(selectedRows[0], "Plantilla1", false);
        }

        /// <summary>
        /// Same rule as the first handler for the pair Plantilla2 and Plantilla5; when neither is
        /// checked only Plantilla2 is cleared.
        /// </summary>
        private void repositoryItemCheckEdit2_CheckedChanged(object sender, EventArgs e)
        {
            int[] selectedRows = ReportegridView.GetSelectedRows();
            if(Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRows[0], "Plantilla2")) || Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRows[0], "Plantilla5")))
            {
                SeleccionarPlantilla(2);
            }
            else
                ReportegridView.SetRowCellValue(selectedRows[0], "Plantilla2", false);
        }

        /// <summary>
        /// Same rule for the pair Plantilla3 and Plantilla6, passing 3 when either is checked.
        /// </summary>
        private void repositoryItemCheckEdit3_CheckedChanged(object sender, EventArgs e)
        {
            int[] selectedRows = ReportegridView.GetSelectedRows();
            if(Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRows[0], "Plantilla3")) || Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRows[0], "Plantilla6")))
            {
                SeleccionarPlantilla(3);
            }
            else
                ReportegridView.SetRowCellValue(selectedRows[0], "Plantilla3", false);
        }

        /// <summary>
        /// Same pair as the first handler, Plantilla1 and Plantilla4, but passes 4 and clears
        /// Plantilla4 when neither is checked.
        /// </summary>
        private void repositoryItemCheckEdit4_CheckedChanged(object sender, EventArgs e)
        {
            int[] selectedRows = ReportegridView.GetSelectedRows();
            if(Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRows[0], "Plantilla1")) || Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRows[0], "Plantilla4")))
            {
                SeleccionarPlantilla(4);
            }
            else
                ReportegridView.SetRowCellValue(selectedRows[0], "Plantilla4", false);
        }

        /// <summary>
        /// Pair Plantilla2 and Plantilla5, passing 5 and clearing Plantilla5 otherwise.
        /// </summary>
        private void repositoryItemCheckEdit5_CheckedChanged(object sender, EventArgs e)
        {
            int[] selectedRows = ReportegridView.GetSelectedRows();
            if(Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRows[0], "Plantilla2")) || Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRows[0], "Plantilla5")))
            {
                SeleccionarPlantilla(5);
            }
            else
                ReportegridView.SetRowCellValue(selectedRows[0], "Plantilla5", false);
        }

        /// <summary>
        /// Pair Plantilla3 and Plantilla6, passing 6 and clearing Plantilla6 otherwise.
        /// </summary>
        private void repositoryItemCheckEdit6_CheckedChanged(object sender, EventArgs e)
        {
            int[] selectedRows = ReportegridView.GetSelectedRows();
            if(Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRows[0], "Plantilla3")) || Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRows[0], "Plantilla6")))
            {
                SeleccionarPlantilla(6);
            }
            else
                ReportegridView.SetRowCellValue(selectedRows[0], "Plantilla6", false);
        }

        /// <summary>
        /// Gathers the UUIDComplementoSAT values of the selected data rows into one comma-separated
        /// string and hands it to the EXPORTARPDFPAGOS menu option.
        /// </summary>
        private void DescargarPDFBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                int[] selectedRows = ReportegridView.GetSelectedRows();
                if(selectedRows.Length > 0)
                {
                    string uuids = string.Empty;
                    foreach(int item in selectedRows)
                    {
                        // Group rows have no underlying DataRow, so they are skipped before
                        // GetDataRow is called.
                        if(!ReportegridView.IsGroupRow(item))
                        {
                            // Rows whose UUID is DBNull are left out, so a selection with no UUIDs
                            // at all produces an empty string and no option is run.
                            if(ReportegridView.GetDataRow(item)["UUIDComplementoSAT"] != System.DBNull.Value)
                                uuids += string.Format("{0},", ReportegridView.GetDataRow(item)["UUIDComplementoSAT"]);
                        }
                    }
                    if(!string.IsNullOrEmpty(uuids))
                    {
                        Classes.CLS_MenuOptions o = new Classes.CLS_MenuOptions("EXPORTARPDFPAGOS");
                        // Every UUID is appended with a trailing comma, so the last character is
                        // dropped; selected UUIDs A and B build "A,B," and the parameter passed is
                        // "A,B".
                        o.ParameterList.Add(uuids.Trim().Remove(uuids.Length - 1, 1));
                        o.PerformOption();
                    }
                }
            }
            catch(Exception ex)
            {
                MessageBox.Show(string.Format("DescargarPDFBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Like the PDF download, but each UUID comes from the master record loaded by idMaestra
        /// instead of from the grid column, and the list goes to the EXPORTARXMLPAGOS option.
        /// </summary>
        private void DescargarXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                int[] selectedRows = ReportegridView.GetSelectedRows();
                if(selectedRows.Length > 0)
                {
                    string uuids = string.Empty;
                    CLS_gMaestraSAT_BAL o = new CLS_gMaestraSAT_BAL();
                    CLS_gMaestraInfo maestra;
                    foreach(int r in selectedRows)
                    {
                        if(!ReportegridView.IsGroupRow(r))
                        {
                            // idMaestra must parse as an integer; if one row fails, the exception
                            // ends the loop and no option is run for any row.
                            int idMaestra = Convert.ToInt32(ReportegridView.GetDataRow(r)["idMaestra"].ToString().Trim());
                            maestra = o.GetEntityObjects(idMaestra);
                            // A null master record or one without a uuid is skipped rather than
                            // stopping the export.
                            if(maestra != null && !string.IsNullOrEmpty(maestra.uuid))
                                uuids += string.Format("{0},", maestra.uuid);
                        }
                    }
                    if(!string.IsNullOrEmpty(uuids))
                    {
                        Classes.CLS_MenuOptions oo = new Classes.CLS_MenuOptions("EXPORTARXMLPAGOS");
                        // The trailing comma is removed in the same way as for the PDF list.
                        oo.ParameterList.Add(uuids.Trim().Remove(uuids.Length - 1, 1));
                        oo.PerformOption();
                    }
                }
            }
            catch(Exception ex)
            {
                MessageBox.Show(string.Format("DescargarXMLbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Opens the VERPAGO option for exactly one selected data row; group rows do not count
        /// towards the selection.
        /// </summary>
        private void VerFormatoBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                List<int> rowsHandle = new List<int>();
                foreach(int r in ReportegridView.GetSelectedRows())
                {
                    if(!ReportegridView.IsGroupRow(r))
                        rowsHandle.Add(r);
                }

                // Zero and several data rows are rejected with different messages before any row
                // is read.
                if(rowsHandle.Count <= 0)
                {
                    MessageBox.Show("Debe seleccionar un registro.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                if(rowsHandle.Count > 1)
                {
                    MessageBox.Show("Debe seleccionar solo un registro.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }

                // When the single row has no UUID, the handler returns without running the option
                // or showing a message.
                if(ReportegridView.GetDataRow(rowsHandle[0])["UUIDComplementoSAT"] != System.DBNull.Value)
                {
                    Classes.CLS_MenuOptions o = new Classes.CLS_MenuOptions("VERPAGO");
                    o.ParameterList.Add(ReportegridView.GetDataRow(rowsHandle[0])["UUIDComplementoSAT"].ToString());
                    o.PerformOption();
                }
            }
            catch(Exception ex)
            {
                MessageBox.Show(string.Format("VerFormatoBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        private void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Opens the grid's built-in find panel for searching within the report rows.
                ReportegridView.ShowFindPanel();
            }
            catch(Exception ex)
            {
                MessageBox.Show(string.Format("SearchbarButtonItem_ItemClick: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Shows the stored XML of the focused row's master record in a modal xANV100010 dialog,
        /// looked up by idMaestra.
        /// </summary>
        private void XMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if(bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    DataRow drPagos = ReportegridView.GetFocusedDataRow();
                    // A null focused row is reported by throwing, so the catch block below
                    // displays the message.
                    if(drPagos != null)
                    {
                        using(xANV100010 form = new xANV100010())
                        {
                            // DBNull converts to an empty string, so rows without idMaestra take
                            // the else branch and get the not-found message.
                            if(drPagos["idMaestra"] != null && !string.IsNullOrEmpty(drPagos["idMaestra"].ToString().Trim()))
                            {
                                int idMaestra = Convert.ToInt32(drPagos["idMaestra"].ToString().Trim());
                                // An idMaestra of zero or less is ignored silently: no dialog and
                                // no message.
                                if(idMaestra > 0)
                                {
                                    CLS_gMaestraInfo maestraInfo = new CLS_gMaestraInfo();
                                    CLS_gMaestraSAT_BAL maestraBALL = new CLS_gMaestraSAT_BAL();
                                    maestraInfo.XML = maestraBALL.GetXML(idMaestra);
                                    // An empty or whitespace-only XML is treated as missing and
                                    // raised as an exception for the catch block to show.
                                    if(string.IsNullOrEmpty(maestraInfo.XML) || string.Compare(maestraInfo.XML.Trim(), string.Empty, true) == 0)
                                    {
                                        throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verifique el UUID seleccionado en el portal de contribuyente del SAT.");
                                    }
                                    form.gMaestraInfo = maestraInfo;
                                    // ShowDialog blocks until the user closes the viewer; the
                                    // using block then disposes the form.
                                    form.ShowDialog();
                                }
                            }
                            else
                            {
                                MessageBox.Show("No se encontro el complemento de pago del registro que trata de visualizar.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                        }
                    }
                    else
                    {
                        throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
                    }
                }
            }
            catch(Exception ex)
            {
                MessageBox.Show(string.Format("SearchbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Highlights invoice cells whose field name appears in the row's Errores text, colouring
        /// each own/SAT pair of columns the same: currency turquoise, paid amount thistle, invoice
        /// amount medium aquamarine, invoice UUID yellow-green and payment method khaki.
        /// </summary>
        private void FacturasgridView_RowCellStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs e)
        {
            try
            {

                GridView view = sender as GridView;
                if(view.IsFilterRow(e.RowHandle)) return;

                switch(e.Column.FieldName)
                {
                    case "MonedaDR":
                    case "MonedaDRSAT":
                        // The match is a substring test, so an Errores value containing
                        // ImportePagadoSAT also contains ImportePagado and marks both cells of
                        // that pair.
                        if(view.GetRowCellValue(e.RowHandle, view.Columns["Errores"]).ToString().Contains(e.Column.FieldName))
                            MarcarErrores(e, Color.Turquoise);
                        break;
                    case "ImportePagado":
                    case "ImportePagadoSAT":
                        if(view.GetRowCellValue(e.RowHandle, view.Columns["Errores"]).ToString().Contains(e.Column.FieldName))
                            MarcarErrores(e, Color.Thistle);
                        break;
                    case "ImporteFactura":
                    case "ImporteFacturaSAT":
                        if(view.GetRowCellValue(e.RowHandle, view.Columns["Errores"]).ToString().Contains(e.Column.FieldName))
                            MarcarErrores(e, Color.MediumAquamarine);
                        break;
                    case "UUIDFactura":
                    case "UUIDFacturaSAT":
                        if(view.GetRowCellValue(e.RowHandle, view.Columns["Errores"]).ToString().Contains(e.Column.FieldName))
                            MarcarErrores(e, Color.YellowGreen);
                        break;
                    default:
                        // Payment method columns are matched in the default branch with an
                        // explicit name test rather than their own case labels; every other column
                        // falls through unstyled.
                        if(e.Column.FieldName == "MetodoPago" || e.Column.FieldName == "MetodoPagoSAT")
                            if(view.GetRowCellValue(e.RowHandle, view.Columns["Errores"]).ToString().Contains(e.Column.FieldName))
                                MarcarErrores(e, Color.Khaki);
                        break;
                }
            }
            catch(Exception) { }
        }

        /// <summary>
        /// Reads the current footer summary values of three report columns and shows them in a
        /// ResultControl dialog.
        /// </summary>
        private void ResumenbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Convert.ToInt32 turns a null summary value into 0, so an empty or unsummarised
                // grid shows zeros instead of failing.
                int countNotExist = Convert.ToInt32(NoDocumentoPagoColumn.SummaryItem.SummaryValue);
                int countExist = Convert.ToInt32(ValidarExistencia.SummaryItem.SummaryValue);
                int countExistEmpresa = Convert.ToInt32(ExistEmpresaColumn.SummaryItem.SummaryValue);

                XtraDialog.Show(new ResultControl(countNotExist, countExist, countExistEmpresa), "Resultados", MessageBoxButtons.OK);
            }
            catch(Exception ex)
            {
                MessageBox.Show(string.Format("ResumenbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Exports the detailed ALLgridView grid to .xlsx using the same flow as the report export,
        /// doing nothing when the detailed grid control has not been created.
        /// </summary>
        private void ExcelDetalladobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if(bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    if(ALLgridControl != null)
                    {
                        using(SaveFileDialog dialog = new SaveFileDialog())
                        {
                            dialog.Filter = "Excel (2010) (.xlsx)|*.xlsx";
                            var result = dialog.ShowDialog();
                            if(result != DialogResult.Cancel)
                            {
                                // REALIZAR EXPORTACION A EXCEL
                                ExportToExceltoPdf(dialog.FileName, ALLgridView, ALLgridControl, false);
                            }
                        }
                    }
                }
            }
            catch(Exception ex)
            {
                MessageBox.Show(string.Format("ExcelDetalladobarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Opens the xERP150010 comparison form non-modally with this form's date range and, when
        /// the report has rows, a copy of its table.
        /// </summary>
        private void CompararAuditbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                DataTable dt = (DataTable)ReportegridControl.DataSource;
                xERP150010 xComparar = new xERP150010();
                xComparar.FInicio = FInicio;
                xComparar.FFin = FFin;
                if(dt != null && dt.Rows.Count > 0)
                {
                    // Copy gives the comparison form its own table, so edits there do not change
                    // the rows bound to this grid; with no rows dtPagos is left unset.
                    xComparar.dtPagos = dt.Copy();
                    dt = null;
                }
                xComparar.Show();
            }
            catch(Exception ex)
            {
                MessageBox.Show(string.Format("barButtonItem1_ItemClick:{0}", ex.Message));
            }
        }

        /// <summary>
        /// Opens the xANC660010 payment comparison form non-modally; FInicio and FFin are converted
        /// to DateTime, and a value that fails conversion is reported by the catch block.
        /// </summary>
        private void VerPagosBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                xANC660010 xcompararPagos = new xANC660010() { FechaInicio = Convert.ToDateTime(FInicio), FechaFin = Convert.ToDateTime(FFin) };
                xcompararPagos.Show();
            }
            catch(Exception ex)
            {
                MessageBox.Show(string.Format("barButtonItem1_ItemClick:{0}", ex.Message));
            }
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
            // The designer's components container is disposed only on explicit disposal;
            // base.Dispose runs in both cases.
            if(disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
