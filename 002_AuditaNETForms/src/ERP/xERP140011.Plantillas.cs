/*
 * Drives a report grid of payment-complement rows bound to the first table of dsGeneral. The load
 * handler binds that table, relabels columns when Origen is "C" and restores a saved grid layout;
 * the ribbon handlers then act on the selected rows, the focused row or all rows. Rows with
 * Notificar = "SI" and a non-empty CorreoProveedor are mailed one at a time through EnviarCorreo.
 * Selected UUIDPagoSAT values are joined into one comma list for the PDF and XML export menu
 * options, and a single focused UUID opens a payment view or an XML viewer form. Six Plantilla
 * check columns act as three linked pairs (1 with 4, 2 with 5, 3 with 6), kept consistent by
 * SeleccionarPlantilla, and the shared bEnableEvents flag is cleared while a guarded handler runs
 * and restored in its finally block.
 */
using System.Data;
using AuditaNET.Classes;
using DevExpress.Utils;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using static LORVAVEX.EVRERA.GLOBAL;
using Oracle.ManagedDataAccess.Client;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net.Mail;
using System.Net.Mime;
using System.Windows.Forms;
using System.Xml.Linq;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraPrinting;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;

namespace AuditaNET.Forms.ERP
{
	public partial class xERP140011 : eBookGeneralRibbonForm
	{
        /// <summary>
        /// Applies a template choice to the first selected grid row: every Plantilla column except
        /// the chosen one is cleared, and if the chosen one is checked its pair partner is checked
        /// too. Example: Plantilla = 5 with Plantilla5 true clears columns 1, 2, 3, 4 and 6, then
        /// sets Plantilla2, leaving 2 and 5 on. The six check-edit handlers below are its callers.
        /// </summary>
        private void SeleccionarPlantilla(int Plantilla)
        {
            try
            {
                int[] selectedRow = ReportegridView.GetSelectedRows();
                // A selection is required because every later read and write targets
                // selectedRow[0]; only that first selected row changes even when several rows are
                // selected.
                if (selectedRow.Length == 0)
                    throw new Exception("Se esperaba que se seleccionara una fila");

                // When both validation columns read "V" the row takes no template: Plantilla is
                // forced to 0 and Notificar is turned off, so all six tests below clear their
                // columns and no switch case matches.
                if (ReportegridView.GetRowCellValue(selectedRow[0], "ValidarExistencia").ToString() == "V"
                    && ReportegridView.GetRowCellValue(selectedRow[0], "ValidarDatos").ToString() == "V")
                {
                    Plantilla = 0;
                    ReportegridView.SetRowCellValue(selectedRow[0], "Notificar", false);
                }
                
                // These six tests clear every template column except the chosen one; with
                // Plantilla = 0 all six are cleared.
                if (Plantilla != 1)
                    ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla1", false);

                if (Plantilla != 2)
                    ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla2", false);

                if (Plantilla != 3)
                    ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla3", false);

                if (Plantilla != 4)
                    ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla4", false);

                if (Plantilla != 5)
                    ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla5", false);

                if (Plantilla != 6)
                    ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla6", false);

                // Pairs are mirrored in both directions (1 and 4, 2 and 5, 3 and 6). The partner
                // is only ever set here; if the chosen column reads false, its partner stays
                // cleared by the steps above.
                switch (Plantilla)
                {
                    case 1:
                        if (Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla1")))
                            ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla4", true);
                        break;
                    case 2:
                        if (Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla2")))
                            ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla5", true);
                        break;
                    case 3:
                        if (Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla3")))
                            ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla6", true);
                        break;
                    case 4:
                        if (Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla4")))
                            ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla1", true);
                        break;
                    case 5:
                        if (Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla5")))
                            ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla2", true);
                        break;
                    case 6:
                        if (Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla6")))
                            ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla3", true);
                        break;
                }

            }
            catch (Exception exc)
            {
                // Any failure is rethrown with the method name prefixed to the message; the
                // check-edit handlers have no catch of their own, so it leaves through the grid
                // event.
                throw new Exception(String.Format("SeleccionarPlantilla: {0}", exc.Message));
            }
        }

        /// <summary>
        /// Writes the given string into Notificar on every row of the bound DataTable. It walks the
        /// table, not the view, so rows hidden by a filter or a find-panel search change too; the
        /// send handler later picks rows whose Notificar is "SI".
        /// </summary>
        private void SelectUnselect(string value)
        {
            try
            {
            
                // The cast relies on DataSource still being the DataTable set at load; any other
                // source makes the cast throw, reported with this method's name.
                foreach (DataRow dr in ((DataTable) ReportegridControl.DataSource).Rows)
                {
                    dr["Notificar"] = value;
                }                
            }
            catch (Exception exc)
            {
                throw new Exception(String.Format("SelectUnselect: {0}", exc.Message));
            }
        }
        
        /// <summary>
        /// Load handler: wires the background callback and loading splash, binds the data, adjusts
        /// captions and restores the saved layout. Errors are shown in a message box instead of
        /// being thrown.
        /// </summary>
        private void xERP140010_Load(object sender, EventArgs e)
        {   
            try
            {
                FormNameBarStaticItem.Caption = Name;
                
                CallBack = new CLS_BackgroundCallBack();
                CallBack.GralCallBack += CallBack_GralCallBack;
                LoadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Always, HorzAlignment.Default);
                
                // Only the first table of dsGeneral is shown; later handlers cast DataSource back
                // to DataTable and depend on this binding.
                ReportegridControl.DataSource = dsGeneral.Tables[0];

                // Groups start expanded so data rows are visible; the download handlers skip
                // group-row handles explicitly.
                ReportegridView.ExpandAllGroups();

                // For origin "C" the party columns are captioned as client fields, and the SAT
                // emitter and receiver captions are exchanged: RFCEmisorSAT is shown as receiver
                // and RFCReceptorSAT as emitter. Only captions change; the field names used
                // elsewhere stay the same.
                if (Origen == "C")
                {
                    ReportegridView.Columns["Clave"].Caption="Clave [Cliente]";
                    ReportegridView.Columns["RFC"].Caption="RFC [Cliente]";
                    ReportegridView.Columns["RazonSocial"].Caption="Razon Social [Cliente]";
                    ReportegridView.Columns["RFCEmisorSAT"].Caption = "RFC Receptor [SAT]";
                    ReportegridView.Columns["RFCReceptorSAT"].Caption = "RFC Emisor [SAT]";
                    ReportegridView.Columns["NombreEmisorSAT"].Caption = "Nombre Receptor [SAT]";
                    ALLgridView.Columns["Clave"].Caption = "Clave [Cliente]";
                    ALLgridView.Columns["RFC"].Caption = "RFC [Cliente]";
                    ALLgridView.Columns["RazonSocial"].Caption = "Razon Social [Cliente]";
                }
                
                // StoreAppearance makes the restore apply stored appearance settings as well as
                // the column layout.
                options = new OptionsLayoutGrid();
                options.StoreAppearance = true;

                // The layout file name carries the project code and is a relative path, so it is
                // looked up in the process's current directory; when the file is absent the
                // designer layout is kept.
                fileNameConfig = string.Format("ConfigReportComplementosPagos_{0}.xml", CONFIG.ProjectCode);
                if (File.Exists(fileNameConfig))
                {
                    ReportegridView.RestoreLayoutFromXml(fileNameConfig, options);  
                }
                
            }
            catch (Exception exc)
            {
                MessageBox.Show(String.Format("xERP140010_Load: {0}", exc.Message));
            }
        }


        private void NotificarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
        }

        private void NotificarbarButtonItem_ItemClick_1(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Re-entry guard: a click that arrives while another guarded handler has cleared
            // bEnableEvents is ignored.
            if (!bEnableEvents)
                return;

            try
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                
                {
                    //verifica que el correo del remitente de la empresa debe de estar configurado
                    CLS_EstuderConfigurationInfo finfo = new CLS_EstuderConfigurationInfo();
                    CLS_ClientConfiguration fbusiness = new CLS_ClientConfiguration();

                    // Mail is sent only when the configured SmtpLogin differs from the literal
                    // address here; otherwise the user is told the company sender is not
                    // configured and nothing is sent.
                    if (fbusiness.GetConfig().SmtpLogin != "remitente@correo.example")
                    {
                        // The wait form is opened only if it is not already visible, and DoEvents
                        // lets it paint before the sends run on the UI thread.
                        if (!splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.ShowWaitForm();
                            splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                            Application.DoEvents();
                        }

                        DataTable tbl = (DataTable) ReportegridControl.DataSource;
                        
                        // CorreoEnviado is added only when missing, so a second click reuses the
                        // column instead of failing on a duplicate name.
                        if(!tbl.Columns.Contains("CorreoEnviado"))
                            tbl.Columns.Add("CorreoEnviado", typeof(bool));

                        // Rows qualify when Notificar holds the string "SI", as written by
                        // SelectUnselect, and CorreoProveedor is not empty.
                        DataRow[] Notificar = tbl.Select(string.Format("Notificar ='SI' AND CorreoProveedor<>''"));
                        
                        Console.WriteLine(Notificar);
                        if (Notificar != null && Notificar.Length > 0)
                        {
                            // The counter starts at 1 so the wait form reads as position out of
                            // total; the second of three rows shows "Enviando correo 2 de 3".
                            int i = 1;

                            foreach (DataRow row in Notificar)
                            {
                                splashScreenManager1.SetWaitFormDescription(string.Format("Enviando correo {0} de {1}", i, Notificar.Length));
                                // Rows are mailed one after another. An exception from
                                // EnviarCorreo stops the loop, skips the remaining rows and is
                                // shown by the catch below, while finally still closes the wait
                                // form.
                                EnviarCorreo(row);
                                i++;
                            }
                        }

                        // Setting DataSource to null and back rebinds the table so the view picks
                        // up the added CorreoEnviado column before that column is made visible.
                        ReportegridControl.DataSource = null;
                        ReportegridControl.DataSource = tbl;
                        ReportegridView.Columns["CorreoEnviado"].Visible = true;
                        Notificar = null;
                        tbl = null;

                        Application.DoEvents();
                    }
                    else
                    {
                        MessageBox.Show("El Email Remitente de la empresa no esta Configurado", "Notificaciones", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }
                }
            }
            catch (Exception exc)
            {
                MessageBox.Show(string.Format("NotificarbarButtonItem_ItemClick: {0}", exc.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally
            {
                // This finally runs on every path, including the configuration message and any
                // error, so the flag, the cursor and the wait form are reset each time.
                bEnableEvents = true;
                Cursor = Cursors.Default;

                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                    Application.DoEvents();
                }
            }
        }

        #region Seleccionar/Deseleccionar
        /// <summary>
        /// The select and unselect buttons write "SI" or "NO", the same strings the send filter
        /// compares against.
        /// </summary>
        private void SelectButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            SelectUnselect("SI");
        }
        
        private void UnselectButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            SelectUnselect("NO");
        }
        #endregion

        /// <summary>
        /// Exports the grid to an .xlsx file chosen by the user; a cancelled dialog exports
        /// nothing.
        /// </summary>
        private void ExportarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    
                    using (SaveFileDialog saveFileDialog1 = new SaveFileDialog())
                    {
                        saveFileDialog1.Filter = "Excel (2010) (.xlsx)|*.xlsx";
                        if (saveFileDialog1.ShowDialog() != DialogResult.Cancel)
                        {
                            //Visible un campo para cambiar el orden antes de exportar
                            int ftemporal = ReportegridView.Columns["EstatusPagoSAT"].VisibleIndex;
                            // The status column is moved to a fixed position for the export only.
                            // Its earlier index is restored afterwards, so the on-screen layout
                            // stays the same. The restore also runs if the export throws.
                            ReportegridView.Columns["EstatusPagoSAT"].VisibleIndex = 41;
                            
                            try
                            {
                                ExportToExceltoPdf(saveFileDialog1.FileName, ReportegridView, ReportegridControl,false);
                            }
                            finally
                            {
                                ReportegridView.Columns["EstatusPagoSAT"].VisibleIndex = ftemporal;
                            }
                        }
                    }
                }
            }
            
            catch (Exception exc)
            {
                MessageBox.Show(string.Format("ExportarbarButtonItem_ItemClick: {0}", exc.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Colors status cells and marks error columns for each cell the view styles. The guard
        /// flag is cleared during the work so any style event raised meanwhile returns at once.
        /// </summary>
        private void ReportegridView1_RowCellStyle(object sender, RowCellStyleEventArgs e)
        {
            if (!bEnableEvents)
                return;

            try
            {
                bEnableEvents = false;
                // PostEditor commits a value still held in an open editor, so the reads below see
                // what the user typed.
                ReportegridView.PostEditor();

                GridView view = sender as GridView;

                // The filter row and invalid handles have no data row to read; returning here
                // still restores the flag in finally.
                if (view.IsFilterRow(e.RowHandle) || !view.IsValidRowHandle(e.RowHandle))
                    return;
                
                // ExisteSAT has three outcomes: "EXISTE" is green, "SOLO SAT" orange and anything
                // else red. DatosCorrectos and ExisteEmpresa below use "SI" for green and anything
                // else for red.
                if(e.Column.FieldName=="ExisteSAT")
                {
                    // A null cell value makes ToString throw; the empty catch at the end absorbs
                    // it, so that cell skips the rest of its styling.
                    string r = ReportegridView.GetRowCellValue(e.RowHandle, view.Columns["ExisteSAT"]).ToString();

                    if (r == "EXISTE")
                    {
                        ValidarStatusColores(e, Color.Green);
                    }
                    else if (r == "SOLO SAT")
                    {
                        ValidarStatusColores(e, Color.Orange);
                    }
                    else
                    {
                        ValidarStatusColores(e, Color.Red);
                    }
                }
                
                if(e.Column.FieldName=="DatosCorrectos")
                {
                    string r = ReportegridView.GetRowCellValue(e.RowHandle, view.Columns["DatosCorrectos"]).ToString();

                    if (r == "SI")
                    {
                        ValidarStatusColores(e, Color.Green);
                    }
                    else
                    {
                        ValidarStatusColores(e, Color.Red);
                    }
                }
                
                if(e.Column.FieldName=="ExisteEmpresa")
                {
                    string r = ReportegridView.GetRowCellValue(e.RowHandle, view.Columns["ExisteEmpresa"]).ToString();

                    if (r == "SI")
                    {
                        ValidarStatusColores(e, Color.Green);
                    }
                    else
                    {
                        ValidarStatusColores(e, Color.Red);
                    }
                }

                if (view.IsFilterRow(e.RowHandle))
                    return;

                // TipoError is read as one string, and each error column is matched against it by
                // substring.
                string TipoError = ReportegridView.GetRowCellValue(e.RowHandle, view.Columns["TipoError"]).ToString();

                switch (e.Column.FieldName)
                {
                    case "Moneda":
                    case "MonedaSAT":
                        // Because this is a substring test, a TipoError containing "MonedaSAT"
                        // also marks the Moneda column, and one containing "RFCEmisorSAT" also
                        // marks RFC, since each longer name contains the shorter one.
                        if (TipoError.Contains(e.Column.FieldName))
                            MarcarErrores(e, Color.Turquoise);
                        break;
                    case "RFC":
                    case "RFCEmisorSAT":
                        if (TipoError.Contains(e.Column.FieldName))
                            MarcarErrores(e, Color.Thistle);
                        break;
                }

            }
            
            
            catch (Exception exc) { }
            finally { bEnableEvents = true; }
        }
		#region Plantilla Checks
        /// <summary>
        /// The six check handlers each act on the first selected row. Handlers 1 and 4 both test
        /// the 1/4 pair, 2 and 5 the 2/5 pair, and 3 and 6 the 3/6 pair: if either member reads
        /// true, SeleccionarPlantilla runs with the handler's own number, otherwise only that
        /// handler's column is cleared.
        /// </summary>
        private void repositoryItemCheckEdit1_CheckedChanged(object sender, EventArgs e)
        {
            int[] selectedRow = ReportegridView.GetSelectedRows();
            if (Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla1")) || Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla4")))
                SeleccionarPlantilla(1);
            else
                ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla1", false);
        }

        private void repositoryItemCheckEdit2_CheckedChanged(object sender, EventArgs e)
        {
            int[] selectedRow = ReportegridView.GetSelectedRows();
            if (Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla2")) || Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla5")))
                SeleccionarPlantilla(2);
            else
                ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla2", false);
        }

        private void repositoryItemCheckEdit3_CheckedChanged(object sender, EventArgs e)
        {
            int[] selectedRow = ReportegridView.GetSelectedRows();
            if (Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla3")) || Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla6")))
                SeleccionarPlantilla(3);
            else
                ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla3", false);
        }

        private void repositoryItemCheckEdit4_CheckedChanged(object sender, EventArgs e)
        {
            int[] selectedRow = ReportegridView.GetSelectedRows();
            // Example: checking Plantilla4 on a row with nothing set, once the cell reads true,
            // calls SeleccionarPlantilla(4), which clears the other columns and then checks
            // Plantilla1, leaving 1 and 4 on.
            if (Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla1")) || Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla4")))
                SeleccionarPlantilla(4);
            else
                ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla4", false);
        }

        private void repositoryItemCheckEdit5_CheckedChanged(object sender, EventArgs e)
        {
            int[] selectedRow = ReportegridView.GetSelectedRows();
            if (Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla2")) || Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla5")))
                SeleccionarPlantilla(5);
            else
                ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla5", false);
        }

        private void repositoryItemCheckEdit6_CheckedChanged(object sender, EventArgs e)
        {
            int[] selectedRow = ReportegridView.GetSelectedRows();
            if (Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla3")) || Convert.ToBoolean(ReportegridView.GetRowCellValue(selectedRow[0], "Plantilla6")))
                SeleccionarPlantilla(6);
            else
                ReportegridView.SetRowCellValue(selectedRow[0], "Plantilla6", false);
        }

        /// <summary>
        /// Collects UUIDPagoSAT from each selected data row into one comma-separated string and
        /// passes it as a single parameter to the EXPORTARPDFPAGOS menu option.
        /// </summary>
        private void DescargarPDFBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                int[] rows = ReportegridView.GetSelectedRows();
                if (rows.Length>0)
                {
                    string uuids = string.Empty;
                    foreach (int row in rows)
                    {
                        // Group rows have no data row behind them, so they are skipped before
                        // GetDataRow is indexed.
                        if (!ReportegridView.IsGroupRow(row))
                        {
                            // Only DBNull is excluded here, so an empty string value still adds an
                            // element; the XML handler below trims values and skips blank ones
                            // instead.
                            if (ReportegridView.GetDataRow(row)["UUIDPagoSAT"] != DBNull.Value)
                            {
                                uuids +=
                                    string.Format("{0},", ReportegridView.GetDataRow(row)["UUIDPagoSAT"]);
                            }
                        }
                    }

                    if (!string.IsNullOrEmpty(uuids))
                    {
                        CLS_MenuOptions compania = new CLS_MenuOptions("EXPORTARPDFPAGOS");
                        // Each UUID is appended with a trailing comma, and the last character is
                        // then removed: "A1," grows to "A1,B2," and is sent as "A1,B2".
                        compania.ParameterList.Add(uuids.Trim().Remove(uuids.Length - 1,1));
                        compania.PerformOption();
                    }
                }
            }
            catch (Exception exc)
            {
                MessageBox.Show(string.Format("DescargarPDFBarButtonItem_ItemClick: {0}", exc.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            
        }

        /// <summary>
        /// Same collection as the PDF download, sent to EXPORTARXMLPAGOS. Here DBNull becomes an
        /// empty string through ToString, so blank and null values are both skipped.
        /// </summary>
        private void DescargarXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                int[] rows = ReportegridView.GetSelectedRows();
                if (rows.Length>0)
                {
                    string uuids = string.Empty;
                    foreach (int row in rows)
                    {
                        if (!ReportegridView.IsGroupRow(row))
                        {
                            string uuid = Convert.ToString(ReportegridView.GetDataRow(row)["UUIDPagoSAT"].ToString().Trim());
                            if (!string.IsNullOrEmpty(uuid))
                            {
                                uuids += string.Format("{0},", uuid);
                            }
                        }
                    }
                    
                    if (!string.IsNullOrEmpty(uuids))
                    {
                        CLS_MenuOptions compania = new CLS_MenuOptions("EXPORTARXMLPAGOS");
                        compania.ParameterList.Add(uuids.Trim().Remove(uuids.Length-1,1));
                        compania.PerformOption();
                    }

                }

            }
            catch (Exception exc)
            {
                MessageBox.Show(string.Format("DescargarXMLbarButtonItem_ItemClick: {0}", exc.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }
		#endregion

        /// <summary>
        /// Opens the VERPAGO option for the focused row only, and only when its UUIDPagoSAT is
        /// neither DBNull nor empty; otherwise the click does nothing.
        /// </summary>
        private void VerFormatoBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                DataRow drow = ReportegridView.GetFocusedDataRow();
                if (drow!=null && drow["UUIDPagoSAT"] != DBNull.Value && !string.IsNullOrEmpty(drow["UUIDPagoSAT"].ToString()))
                {
                    CLS_MenuOptions compania = new CLS_MenuOptions("VERPAGO");
                    compania.ParameterList.Add(Convert.ToString(drow["UUIDPagoSAT"]));
                    compania.PerformOption();
                }
                    

            }
            catch (Exception exc)
            {
                MessageBox.Show(string.Format("VerFormatoBarButtonItem_ItemClick: {0}", exc.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Opens the grid's find panel for searching the rows.
        /// </summary>
        private void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                ReportegridView.ShowFindPanel();
            }
            catch (Exception exc)
            {
                MessageBox.Show(String.Format("SearchbarButtonItem_ItemClick: {0}", exc.Message));
            }
        }

        /// <summary>
        /// Shows the XML of the focused row's payment in the xANV100010 form, loaded by UUID
        /// through CLS_gMaestraSAT_BAL.GetXML.
        /// </summary>
        private void XMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;

                    // Without a focused data row, the else branch raises an exception that the
                    // catch shows as a message.
                    DataRow drow = ReportegridView.GetFocusedDataRow();
                    if (drow != null)
                    {
                        // The form is created in a using block, so it is disposed after the modal
                        // dialog returns and also when an exception leaves the block.
                        using (xANV100010 form = new xANV100010())
                        {
                            // A DBNull UUID passes the null test, but its ToString is empty, so it
                            // falls through to the not-found message.
                            if (drow["UUIDPagoSAT"] != null && !string.IsNullOrEmpty(drow["UUIDPagoSAT"].ToString().Trim()))
                            {
                                string uuid = Convert.ToString(drow["UUIDPagoSAT"].ToString().Trim());
                                if (!string.IsNullOrEmpty(uuid))
                                {
                                    CLS_gMaestraInfo info = new CLS_gMaestraInfo();
                                    CLS_gMaestraSAT_BAL business = new CLS_gMaestraSAT_BAL();

                                    info.XML = business.GetXML(uuid.ToString());

                                    // Blank or whitespace-only XML raises an exception that the
                                    // catch shows as a message, so the viewer never opens without
                                    // content.
                                    if (string.IsNullOrEmpty(info.XML) || string.Compare(info.XML.Trim(), string.Empty, true) == 0)
                                        throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verifique el UUID seleccionado en el portal de contribuyente del SAT.");

                                    // gMaestraInfo is assigned before ShowDialog so the form holds
                                    // the XML when it is shown.
                                    form.gMaestraInfo = info;
                                    form.ShowDialog();
                                }
                            }
                            else
                            {
                                MessageBox.Show("No se encontro el complemento de pago del registro que trata de visualizar.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

                            }
                        }
                    }
                    else
                        throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
                        

                }
            }
            catch (Exception exc)
            {
                MessageBox.Show(string.Format("SearchbarButtonItem_ItemClick: {0}", exc.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }
        
        private void ReportegridView_CustomRowCellEdit(object sender, CustomRowCellEditEventArgs e)
        {
         
        }

        
	}
}
