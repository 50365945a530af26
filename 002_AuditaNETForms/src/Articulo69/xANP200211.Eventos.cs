/*
 * Handles the ribbon, button and grid events of a WinForms form that checks lists of RFCs under
 * either Article 69 or Article 69B, and loads and validates the data behind it. CurrentArticle
 * decides whether each lookup goes to CLS_Articulo69BAL or CLS_Articulo69B_BAL. The selected tab
 * decides which grid pair is used: gridControl1 with its master and detail views, or gridControl2.
 * Shared state is dtRFCsInternos, kept in dsVALIDATIONS as the "RFCInternos" table. InitData, the
 * RFC search and ValidateGeneralArticulo69B each rebuild that table, and the e-mail, digitizer and
 * history actions later read it.
 */
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Controls;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Threading;
using System.Windows.Forms;

namespace AuditaNET.Forms.Articulo69
{
    /// <summary>
    /// Clase que maneja la verificación de proveedores involucrados en el articulo 69 del CFF
    /// </summary>
    public partial class xANP200211 : eBookGeneralRibbonForm
    {
        #region Métodos privados

        /// <summary>
        /// Checks that the master view of the current tab has rows before it opens the save dialog.
        /// A grid with zero rows shows a message and returns without asking for a file name. The
        /// Excel button passes true as the last ExportToExcel argument, where the e-mail path
        /// passes false.
        /// </summary>
        private void ExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Only xtraTabPage1 uses gridViewBoletinados; any other selected tab is treated as
                // the RFC search tab.
                if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
                {
                    if (gridViewBoletinados.RowCount <= 0)
                    {
                        MessageBox.Show("El GridControl esta Vacio.", "Exportar a Excel", MessageBoxButtons.OK);
                        return;
                    }
                }
                else
                {
                    if (RFCSgridView.RowCount <= 0)
                    {
                        MessageBox.Show("El GridControl esta Vacio.", "Exportar a Excel", MessageBoxButtons.OK);
                        return;
                    }
                }
                using (SaveFileDialog dlg = new SaveFileDialog())
                {
                    dlg.Filter = "Excel (2010) (.xls)|*.xls";
                    // Only Cancel stops the export. Any other dialog result writes to
                    // dlg.FileName.
                    if (dlg.ShowDialog() != DialogResult.Cancel)
                    {
                        if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
                        {
                            ExportToExcel(dlg.FileName, gridViewBoletinados, gridViewFacturas, gridControl1, false, true);
                        }
                        else
                        {
                            ExportToExcel(dlg.FileName, RFCSgridView, FacturasgridView, gridControl2, false, true);
                        }
                    }
                }
            }
            catch
            {
                // The catch keeps no exception, so any failure in the dialog or in ExportToExcel
                // ends in this one generic message.
                MessageBox.Show("Error al Guardar archivo de excel.", "Exportar a Excel", MessageBoxButtons.OK);
            }

        }

        /// <summary>
        /// Shared by ribbon items whose caption is a status name. It scans dtEstatus and calls
        /// ActualizarEstatus once for each row whose Estatus equals the clicked caption. A status
        /// that appears twice in the table therefore gets applied twice, and a caption with no
        /// match does nothing.
        /// </summary>
        private void ButtonTEMP_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            this.RibbonControl.Focus();
            CLS_EstatusInvestigacionBAL BAL = new CLS_EstatusInvestigacionBAL();
            foreach (DataRow row in dtEstatus.Rows)
            {
                if (e.Item.Caption == row["Estatus"].ToString())
                {
                    ActualizarEstatus(row["Estatus"].ToString());
                }
            }
        }

        /// <summary>
        /// Sends the current tab as an e-mailed spreadsheet. It reloads the company info because
        /// its Rfc names the file, reads the mail configuration, picks the body template and
        /// subject from CurrentArticle, and exports the grids to a temporary .xls. It then sends
        /// that file as the only attachment and deletes it afterward.
        /// </summary>
        private void EnviarxCorreobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            string BODY = string.Empty;
            string SUBJECT = string.Empty;
            try
            {
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                this.CompanyInfo = CompaniaBAL.GetCompaniaInfo();
                DialogResult messageResult = DialogResult.Yes;

                // Unless AutoVerify is No, messageResult stays Yes. In that case the mail goes out
                // with no prompt and no final confirmation.
                if (AutoVerify == xANP200211.AutoStart.No)
                {
                    messageResult = MessageBox.Show("¿Desea Enviar el Correo Electronico?", "Envio Correo", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                }

                if (messageResult == DialogResult.Yes)
                {
                    CLS_EstuderConfigurationInfo info = new CLS_EstuderConfigurationInfo();
                    CLS_ClientConfiguration config = new CLS_ClientConfiguration();
                    // This configuration is used for the login check and for the recipients. A
                    // second read at the next step supplies the server, port, credentials and SSL
                    // flag that are actually used to send.
                    info = config.GetConfig();

                    CLS_Articulo69BAL ArticuloBAL = new CLS_Articulo69BAL();
                    CLS_Articulo69B_BAL ArticuloBBAL = new CLS_Articulo69B_BAL();

                    // Sending needs an SmtpLogin that is non-empty and differs from the fixed
                    // value compared here. Any other case falls to the message telling the user to
                    // configure mail with F5.
                    if (info.SmtpLogin != "sin.configurar@correo.example" && !string.IsNullOrEmpty(info.SmtpLogin))
                    {
                        ProgramMessageBarStaticItem.Caption = "Enviando Correo...................";

                        CLS_ClientConfiguration objConfig = new CLS_ClientConfiguration();
                        CLS_EstuderConfigurationInfo EstuderConfigurationInfo = objConfig.GetConfig();

                        BODY = string.Empty;
                        // Both templates are built from dtRFCsInternos, so the body reflects
                        // whichever load last filled that table: InitData, the RFC search or the
                        // 69B validation.
                        BODY = CurrentArticle == ArticleType.Articulo69 ? ArticuloBAL.GetPlantillaArticulo69(dtRFCsInternos): ArticuloBBAL.GetPlantillaArticulo69B(dtRFCsInternos);
                        
                        SUBJECT = CurrentArticle == ArticleType.Articulo69 ? "Reporte de Estados de RFCs bajo el Articulo 69" : "Reporte de Estados de RFCs bajo el Articulo 69B";

                        // The date and time parts are written without zero padding. Month 1 with
                        // day 12 and month 11 with day 2 both produce the digits "112", so only
                        // the full timestamp together with the RFC keeps names apart. The file
                        // goes under a Temp folder beneath the current working directory.
                        string nombreArchivo = String.Format("{0}{1}{2}_{3}{4}{5}{6}{7}{8}.xls", Environment.CurrentDirectory, @"\Temp\", this.CompanyInfo.Rfc, DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day,DateTime.Now.Hour,DateTime.Now.Minute,DateTime.Now.Second);

                        if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
                        {
                            // The first tab exports the same views as the Excel button, but with
                            // false as the last argument.
                            ExportToExcel(nombreArchivo, gridViewBoletinados, gridViewFacturas, gridControl1, false, false);
                        }
                        else
                        {
                            // On the second tab the detail view passed is FacturasgridView, as
                            // the Excel button passes for the same tab.
                            ExportToExcel(nombreArchivo, RFCSgridView, FacturasgridView, gridControl2, false, false);
                        }

                        List<string> Archivos = new List<string>();

                        Archivos.Add(nombreArchivo);

                        List<string> Correos = new List<string>();
                        // Each ';'-separated piece is added as written. An address list that ends
                        // in ';' therefore adds an empty string as its last recipient.
                        if (!string.IsNullOrEmpty(info.AdministratorEmail.ToString()))
                        {
                            foreach (string correo in info.AdministratorEmail.ToString().Split(';'))
                            {
                                Correos.Add(correo);
                            }
                        }
                        else
                        {
                            // With no administrator address configured, the mail goes to the SMTP
                            // login itself.
                            Correos.Add(info.SmtpLogin.ToString());
                        }

                        // The SMTP login is used both to authenticate and as the sender. SUBJECT
                        // is passed twice: once before the recipient list and once before the
                        // body.
                        CLS_Email.SendEmailMessage(
                            EstuderConfigurationInfo.SmtpServer,
                            EstuderConfigurationInfo.SmtpPort,
                            EstuderConfigurationInfo.SmtpLogin,
                            EstuderConfigurationInfo.SmtpPass,

                            EstuderConfigurationInfo.SmtpLogin,
                            SUBJECT,
                            Correos,
                            SUBJECT, BODY, false, true, Archivos, EstuderConfigurationInfo.SmtpSSL);


                        // Deletion errors are swallowed so that a temp file still held open does
                        // not turn a mail that was already sent into an error message.
                        try
                        {
                            if (File.Exists(nombreArchivo))
                            {
                                File.Delete(nombreArchivo);
                            }

                        }
                        catch
                        {
                        }

                        ProgramMessageBarStaticItem.Caption = "";

                        // Confirms only in interactive mode, matching the prompt at the start.
                        if (AutoVerify == xANP200211.AutoStart.No)
                            MessageBox.Show("Correo Enviado", " Envio Correo", MessageBoxButtons.OK);
                    }
                    else
                    {
                        MessageBox.Show("No hay Correo Configurado. Favor de configurarlo presionando F5", " Envio Correo", MessageBoxButtons.OK);
                    }
                }
            }
            catch (Exception ex)
            {
                // Shows ex.ToString(), so the user sees the exception type and stack trace, not
                // only the message.
                MessageBox.Show(ex.ToString(), "Error de Envio de Correo", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Records the Num_doc of the focused row, but only when the event comes from a detail
        /// (child) view; focus changes in the master view are ignored. A null focused row or a
        /// DBNull Num_doc throws inside the try. The empty catch then leaves IDSeleccionada at its
        /// previous value.
        /// </summary>
        private void gridViewFacturas_FocusedRowChanged(object sender, DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs e)
        {
            try
            {
                if ((sender as GridView).IsDetailView)
                {
                    DataRow row = (sender as GridView).GetFocusedDataRow();
                    IDSeleccionada = Convert.ToInt32(row["Num_doc"]);
                }
            }
            catch
            {

            }
        }
        /// <summary>
        /// Does the same for the second tab's detail view and stores the value in
        /// IDSeleccionadaIndividual. The column is named "num_doc" here. DataRow column lookup
        /// falls back to a case-insensitive match, so this still finds a column named "Num_doc" as
        /// long as the name is unambiguous.
        /// </summary>
        private void FacturasgridView_FocusedRowChanged(object sender, FocusedRowChangedEventArgs e)
        {
            try
            {
                if ((sender as GridView).IsDetailView)
                {
                    DataRow row = (sender as GridView).GetFocusedDataRow();
                    IDSeleccionadaIndividual = Convert.ToInt32(row["num_doc"]);
                }
            }
            catch
            {

            }
        }

        /// <summary>
        /// Looks up the RFCs typed in textBoxListaEFC, one per line. It builds a SQL-style quoted
        /// list, fills dtRFCsInternos from the BAL for CurrentArticle, stores the table in
        /// dsVALIDATIONS as "RFCInternos" and binds it to gridControl2. The first-tab grid is
        /// unbound at the start of the search.
        /// </summary>
        private void simpleButton1_Click_1(object sender, EventArgs e)
        {
            DataTable dtTempRFCS = new DataTable();
            CLS_Articulo69BAL listasNegrasArt69IndividualBAL = new CLS_Articulo69BAL();
            CLS_Articulo69B_BAL listasNegrasArt69bBAL = new CLS_Articulo69B_BAL();
            this.gridControl1.DataSource = null;
            string strListaRFCs = string.Empty;
            string[] valorstemporales = null;
            string[] valoresSeparados = { "\r\n" };
            // Only "\r\n" separates values, so a bare "\n" stays inside a value. An empty line
            // becomes an empty quoted entry ''.
            valorstemporales = textBoxListaEFC.Text.Split(valoresSeparados, StringSplitOptions.None);

            if (!(string.IsNullOrEmpty(this.textBoxListaEFC.Text)))
            {
                if (valorstemporales != null && valorstemporales.Length > 0)
                {
                    foreach (string tmpValue in valorstemporales)
                    {
                        if (string.IsNullOrEmpty(strListaRFCs))
                        {
                            // Single quotes are doubled inside each value. The lines AAA and B'B
                            // produce 'AAA','B''B'.
                            strListaRFCs = "'" + tmpValue.Replace("'", "''") + "'";
                        }
                        else
                        {
                            strListaRFCs = strListaRFCs + ",'" + tmpValue.Replace("'", "''") + "'";
                        }
                    }

                    // When both the type and origin combos are at index 0, only the RFC list is
                    // sent. Any other choice also sends the date range and the two combo texts.
                    if (comboBoxEditTipoIndividual.SelectedIndex == 0 && comboBoxEditorigenindividual.SelectedIndex == 0)
                    {
                        dtRFCsInternos = CurrentArticle == ArticleType.Articulo69 ? listasNegrasArt69IndividualBAL.GetListaRFC(strListaRFCs) : listasNegrasArt69bBAL.GetListaRFC(strListaRFCs);
                        ValidarDatatable = true;
                    }
                    else
                    {
                        dtRFCsInternos = CurrentArticle == ArticleType.Articulo69 ? listasNegrasArt69IndividualBAL.GetListaRFC(Convert.ToDateTime(dateEditFHAINI.EditValue).ToString("yyyy-MM-dd"), Convert.ToDateTime(dateEditFHAFINAL.EditValue).ToString("yyyy-MM-dd"), comboBoxEditTipoIndividual.Text, comboBoxEditorigenindividual.Text, strListaRFCs) : listasNegrasArt69bBAL.GetListaRFC(Convert.ToDateTime(dateEditFHAINI.EditValue).ToString("yyyy-MM-dd"), Convert.ToDateTime(dateEditFHAFINAL.EditValue).ToString("yyyy-MM-dd"), comboBoxEditTipoIndividual.Text, comboBoxEditorigenindividual.Text, strListaRFCs);
                        ValidarDatatable = true;
                    }

                    // Removes any earlier "RFCInternos" table first, because adding a second table
                    // with the same name to the DataSet throws. Renaming the new table before
                    // adding it keeps the name the grid binding uses.
                    if (dsVALIDATIONS.Tables.Contains("RFCInternos"))
                    {
                        dsVALIDATIONS.Tables.Remove("RFCInternos");
                    }
                    dtRFCsInternos.TableName = "RFCInternos";
                    dsVALIDATIONS.Tables.Add(dtRFCsInternos);

                    if (!ValidarDatatable)
                        ValidarDatatable = true;

                    // The grid binds to the "RFCInternos" table by name.
                    gridControl2.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
                    gridControl2.RefreshDataSource();
                }
                else
                {
                    MessageBox.Show("No hay RFCs en la lista de Buscar RFCs", " Buscar", MessageBoxButtons.OK);
                }
            }
            else
            {
                MessageBox.Show("No hay RFCs en la lista de Buscar RFCs", " Buscar", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Clears only the input text. The results already bound to gridControl2 stay as they are.
        /// </summary>
        private void btnLimpiar_Click_1(object sender, EventArgs e)
        {
            this.textBoxListaEFC.Text = string.Empty;
        }


        /// <summary>
        /// Tracks the ID and RFC of the focused first-tab row for later actions. If no row is
        /// focused, or ID is DBNull, the exception is swallowed and the previous selection is kept.
        /// </summary>
        private void gridViewBoletinados_FocusedRowChanged_1(object sender, FocusedRowChangedEventArgs e)
        {
            try
            {
                DataRow DataRow = ((sender as GridView).GetFocusedDataRow());
                this.ProveedoresSeleccionados = Convert.ToInt32(DataRow["ID"]);
                this.RFCProveedor = DataRow["RFC"].ToString();
            }
            catch
            {

            }
           
        }

        /// <summary>
        /// Does the same for the second tab and stores the values in the Individual fields.
        /// </summary>
        private void RFCSgridView_FocusedRowChanged_1(object sender, FocusedRowChangedEventArgs e)
        {
            try
            {
                DataRow DataRow = ((sender as GridView).GetFocusedDataRow());
                this.ProveedoresSeleccionadosIndividual = Convert.ToInt32(DataRow["ID"]);
                this.RFCProveedorIndividual = DataRow["RFC"].ToString();
            }
            catch
            {
            }
        }

        /// <summary>
        /// Only raises CancelarVerificacion and disables the button. ValidateGeneralArticulo69B
        /// checks the flag after its loading work has finished.
        /// </summary>
        private void CancelarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (MessageBox.Show("¿Desea Cancelar la Verificacion", "Cancelar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                this.CancelarVerificacion = true;
                CancelarbarButtonItem.Enabled = false;
            }
        }

        private void TipoFiltrocomboBoxEdit_SelectedValueChanged_1(object sender, EventArgs e)
        {
            if (TipoFiltrocomboBoxEdit.EditValue .ToString() != "Todos" )
            {
                dateEdit1.Visible = true;
                dateEdit2.Visible = true;
            }
            else
            {
                dateEdit1.Visible = false;
                dateEdit2.Visible = false;
            }
        }

        /// <summary>
        /// Applies the same rule to the search tab's date edits. Those values are still read by the
        /// search even while they are hidden.
        /// </summary>
        private void comboBoxEditTipoIndividual_SelectedValueChanged_1(object sender, EventArgs e)
        {
            if (comboBoxEditTipoIndividual.EditValue.ToString() != "Todos")
            {
                dateEditFHAINI.Visible = true;
                dateEditFHAFINAL.Visible = true;
            }
            else
            {
                dateEditFHAINI.Visible = false;
                dateEditFHAFINAL.Visible = false;
            }
        }

        /// <summary>
        /// Opens the document digitizer for the one row of dtRFCsInternos marked in the Marcar
        /// column. The filter is built by formatting true, giving the DataTable expression "Marcar
        /// = True". Zero marked rows, or more than one, only show a message.
        /// </summary>
        private void DigitalizadorbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                this.RibbonControl.Focus();
                DataRow[] foundRows;
                
                string consulta = string.Format("Marcar = {0}", true);

                foundRows = dtRFCsInternos.Select(consulta);
                if (foundRows.Length == 0)
                {
                    MessageBox.Show("No se ha seleccionado un contribuyente de a lista", "Digitalizar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return;
                }
                else  if (foundRows.Length > 0 && foundRows.Length <= 1)
                {
                    Digitalizador.xAND100010 digitalizador = new Digitalizador.xAND100010();
                    digitalizador.RFC = foundRows[0]["RFC"].ToString();
                    digitalizador.Origen = foundRows[0]["Origen"].ToString();
                    if (this.CurrentArticle == ArticleType.Articulo69)
                    {
                        // The digitizer receives 0 for Article 69 and 1 for any other article.
                        digitalizador.Articulo = 0;
                    }
                    else
                    {
                        digitalizador.Articulo = 1;
                    }
                    digitalizador.ShowDialog();
                    // A form shown with ShowDialog is not disposed when it closes, so it is
                    // disposed here explicitly.
                    digitalizador.Dispose();
                }
                else
                {
                    MessageBox.Show("Solo se puede seleccionar un proveedor ala vez para adjuntar documentos", "Digitalizar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("ActualizarEstatus: " + ex.Message);
            }
        }

        /// <summary>
        /// Double-clicking a cell in the "Adjuntos" column opens the digitizer for the focused row
        /// of the first tab, without needing a row to be marked. There is no try block here, so
        /// this handler expects a focused data row.
        /// </summary>
        private void gridViewBoletinados_DoubleClick_1(object sender, EventArgs e)
        {
            if (gridViewBoletinados.FocusedColumn.FieldName == "Adjuntos")
            {
                DataRow dataRow = gridViewBoletinados.GetFocusedDataRow();
                Digitalizador.xAND100010 digitalizador = new Digitalizador.xAND100010();
                digitalizador.RFC = dataRow["RFC"].ToString();
                digitalizador.Origen = dataRow["Origen"].ToString();
                if (this.CurrentArticle == ArticleType.Articulo69)
                {
                    digitalizador.Articulo = 0;
                }
                else
                {
                    digitalizador.Articulo = 1;
                }
                digitalizador.ShowDialog();
                digitalizador.Dispose();
            }
        }

        /// <summary>
        /// Opens the invoice history for the single marked row of the first tab. It reads whatever
        /// table gridControl1 is bound to. Any other tab returns at once, and the finally still
        /// clears the status message.
        /// </summary>
        private void HistorialDocumentosbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                SetProgramMessage("Abriendo los comprobantes del contribuyente...");
                this.RibbonControl.Focus();
                DataTable vTable;
                if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
                {
                    // The cast yields null when gridControl1 is unbound, as it is after a search.
                    // The Select call then throws, and the catch below shows the message.
                    vTable = gridControl1.DataSource as DataTable;
                }
                else
                {
                    return;
                }

                DataRow[] foundRows;

                string consulta = string.Format("Marcar = {0}", true);

                foundRows = vTable.Select(consulta);
                if (foundRows.Length == 0)
                {
                    MessageBox.Show("No se ha seleccionado un contribuyente de a lista", "Historial de Comprobantes", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return;
                }
                else if (foundRows.Length > 0 && foundRows.Length <= 1)
                {
                    // The using block disposes the modal history form. CurrentArticle is mapped
                    // onto the history form's own ArticleType enum, and anything other than 69B
                    // becomes Article 69.
                    using (xANR180010 historial = new xANR180010 { RFC = foundRows[0]["RFC"].ToString() })
                    {
                        historial.CurrentArticle = CurrentArticle == ArticleType.Articulo69B ? xANR180010.ArticleType.Articulo69B : xANR180010.ArticleType.Articulo69;
                        historial.ShowDialog();
                    }
                }
                else
                {
                    MessageBox.Show("Solo se puede seleccionar un contribuyente para ver su historial.", "Digitalizar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                return;
            }
            catch (Exception ex)
            {
                MessageBox.Show("HistorialDocumentosbarButtonItem_ItemClick: " + ex.Message);
            }
            finally
            {
                SetProgramMessage("");
            }
        }

        /// <summary>
        /// bEnableEvents works as a re-entry guard: it is cleared for the whole run and always
        /// restored in the finally. Confirmation is skipped when ActualizarListasNegrasAutomatico
        /// is set. The download runs on a new thread started through CallBack, which also receives
        /// CallBack. It always uses CLS_Articulo69BAL, whatever CurrentArticle is.
        /// </summary>
        private void DownloadBLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                SetProgramMessage("Actualizando las listas...");
                this.Cursor = Cursors.WaitCursor;
                CLS_Articulo69BAL listasNegras;

                try
                {
                    if (this.ActualizarListasNegrasAutomatico || MessageBox.Show("¿Confirma que desea ejecutar el proceso de descarga e importacion del Articulo 69?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                    {
                        listasNegras = new CLS_Articulo69BAL();
                        LoadingSplash.Show("Actualizando Listas", "Espere un momento por favor...");
                        CallBack.RunMethod(new System.Threading.Thread(() => listasNegras.LoadBlacklistIndividual(CallBack)));
                    }
                }
                catch (Exception Ex)
                {
                    // Both the catch and the finally check IsSplashFormVisible before closing, so
                    // the wait form is closed at most once.
                    if (splashScreenManager1.IsSplashFormVisible)
                        splashScreenManager1.CloseWaitForm();
                    MessageBox.Show(Ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                finally
                {
                    if (splashScreenManager1.IsSplashFormVisible)
                        splashScreenManager1.CloseWaitForm();
                    
                    SetProgramMessage("");
                    this.Cursor = Cursors.Default;

                    bEnableEvents = true;
                }
            }
        }

        #endregion
        #region Métodos Kardex

        /// <summary>
        /// Prepares the form's data for CurrentArticle. It loads the stored RFC list, creates a
        /// fresh dsVALIDATIONS named "ARTICULO69" and the default result and invoice table
        /// structures. gridControl1 is bound to "RFCInternos" only when rows came back, and
        /// gridControl2 gets an empty result-structure table. A wait form is shown throughout and
        /// closed in both the error and the normal path.
        /// </summary>
        private void InitData()
        {
            DataTable dtRFCS;
            CLS_Articulo69BAL BAL = new CLS_Articulo69BAL();
            CLS_Articulo69B_BAL BAL69b = new CLS_Articulo69B_BAL();
            try
            {
                this.Cursor = Cursors.WaitCursor;
                SetProgramMessage("Cargando datos previos...");

                if (!this.splashScreenManager1.IsSplashFormVisible)
                    splashScreenManager1.ShowWaitForm();

                splashScreenManager1.SetWaitFormDescription("Cargando datos previos....");
                
                BAL = new CLS_Articulo69BAL();

                dtRFCsInternos = CurrentArticle == ArticleType.Articulo69 ? BAL.GetListaRFC() : BAL69b.GetListaRFC();

                this.dsVALIDATIONS = new DataSet("ARTICULO69");
                this.dtBOLETINADOS = CurrentArticle == ArticleType.Articulo69 ? BAL.CreateDefaultResultTableStructureArticulo69() : BAL69b.CreateDefaultResultTableStructureArticulo69B();
                // The invoice table structure always comes from the Article 69 BAL, for both
                // articles.
                this.dtFACTURAS = BAL.CreateDefaultResultTableStructureRelatedInvoices();

                // With a null or empty list, the table is not added to the dataset and
                // gridControl1 keeps its previous binding.
                if (dtRFCsInternos != null && dtRFCsInternos.Rows.Count > 0)
                {
                    dtRFCsInternos.TableName = "RFCInternos";
                    this.dsVALIDATIONS.Tables.Add(dtRFCsInternos);
                    this.gridControl1.DataSource = dsVALIDATIONS.Tables["RFCInternos"];

                    // From here dtBOLETINADOS and dtRFCsInternos are the same table instance, and
                    // the structure built above is discarded. Clearing either one later empties
                    // the table bound to gridControl1.
                    dtBOLETINADOS = dtRFCsInternos;

                    this.gridControl1.DataSource = dsVALIDATIONS.Tables["RFCInternos"];

                    this.gridControl1.RefreshDataSource();
                }

                // gridControl2 shows an empty table with result columns until a search binds
                // "RFCInternos" to it.
                dtRFCS = CurrentArticle == ArticleType.Articulo69 ? BAL.CreateDefaultResultTableStructureArticulo69() : BAL69b.CreateDefaultResultTableStructureArticulo69B();
                gridControl2.DataSource = dtRFCS;
            }
            catch (Exception Ex)
            {
                if (splashScreenManager1.IsSplashFormVisible)
                    splashScreenManager1.CloseWaitForm();
                MessageBox.Show("InitData: " + Ex.Message);
            }
            finally
            {
                this.Cursor = Cursors.Default;
                SetProgramMessage("");
                if (splashScreenManager1.IsSplashFormVisible)
                    splashScreenManager1.CloseWaitForm();
            }
        }

        /// <summary>
        /// For each grid, adds check-edit repository items and sets the first one to draw the
        /// Symbol_Check picture through the UserDefined check style. That item is then assigned to
        /// the "IsArticulo69" column. Both views must already have that column, or the column
        /// lookup returns null and the assignment throws.
        /// </summary>
        private void CreateImageColumn()
        {
            // checkbox column for grid one
            RepositoryItemCheckEdit riPictureEdit = gridControl1.RepositoryItems.Add("CheckEdit") as RepositoryItemCheckEdit;
            RepositoryItemCheckEdit riCheckEdit = gridControl1.RepositoryItems.Add("CheckEdit") as RepositoryItemCheckEdit;

            riPictureEdit.PictureChecked = Properties.Resources.Symbol_Check;
            riPictureEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            GridColumn pictureEdit_Column = gridViewBoletinados.Columns["IsArticulo69"];
            pictureEdit_Column.ColumnEdit = riPictureEdit;
            // Replaces a null caption with an empty string and keeps any existing caption.
            pictureEdit_Column.Caption = pictureEdit_Column.Caption ?? "";

            // checkbox column for grid two
            riPictureEdit = gridControl2.RepositoryItems.Add("CheckEdit") as RepositoryItemCheckEdit;
            riCheckEdit = gridControl2.RepositoryItems.Add("CheckEdit") as RepositoryItemCheckEdit;

            riPictureEdit.PictureChecked = Properties.Resources.Symbol_Check;
            riPictureEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            pictureEdit_Column = RFCSgridView.Columns["IsArticulo69"];
            pictureEdit_Column.ColumnEdit = riPictureEdit;
            pictureEdit_Column.Caption = pictureEdit_Column.Caption ?? "";
        }

        /// <summary>
        /// Runs the general Article 69B check. It clears the current tables, fetches the listed
        /// RFCs for the chosen origin, builds a quoted RFC list and counts them. It then reloads
        /// "RFCInternos" from the 69B list, logs the run with status "OK" and marks the
        /// verification finished. An empty or null result marks the run both cancelled and
        /// finished, and nothing is logged.
        /// </summary>
        private void ValidateGeneralArticulo69B()
        {
            int index = 0;
            int maxValue = 0;
            DataTable dtFACTURAS = new DataTable();
            CLS_Articulo69B_BAL BAL;
            string listaRFCs = string.Empty;
            string status = "OK";
            CLS_gMaestraSAT_BAL catalogoBAL = new CLS_gMaestraSAT_BAL();

            try
            {
                BAL = new CLS_Articulo69B_BAL();

                if (dtBOLETINADOS != null)
                {
                    // Because InitData can leave dtBOLETINADOS and dtRFCsInternos as one shared
                    // instance, these Clear calls empty the rows shown in gridControl1 before the
                    // reload.
                    dtBOLETINADOS.Clear();
                }

                if (dtRFCsInternos != null)
                {
                    dtRFCsInternos.Clear();
                }

                // The origin combo's SelectedIndex is passed as-is to select which listed RFCs to
                // fetch.
                dtBOLETINADOS = BAL.GetBoletinados(this.comboBoxEditOrigen.SelectedIndex);

                
                if (dtBOLETINADOS != null)
                {
                    if (dtBOLETINADOS.Rows.Count > 0)
                    {
                        this.Total_A_Verificar = dtBOLETINADOS.Rows.Count;

                        index = 0;
                        foreach (DataRow row in dtBOLETINADOS.Rows)
                        {
                            // Total_Encontrado is incremented once per row, but it is overwritten
                            // with Total_A_Verificar after the loop.
                            Total_Encontrado++;

                            if (string.IsNullOrEmpty(listaRFCs))
                            {
                                // RFCs are joined with quotes and commas. The rows AAA and BBB
                                // give 'AAA','BBB'.
                                listaRFCs = "'" + row["RFC"].ToString() + "'";
                            }
                            else
                            {
                                listaRFCs = listaRFCs + ",'" + row["RFC"].ToString() + "'";
                            }
                        }

                        CLS_HistorialVerificacionArticulo69Info infoVerificacion = new CLS_HistorialVerificacionArticulo69Info();

                        // This reload uses the same argument-free list call as InitData for 69B,
                        // not the RFC list built above.
                        dtRFCsInternos = BAL.GetListaRFC();

                        if (dsVALIDATIONS.Tables.Contains("RFCInternos"))
                        {
                            dsVALIDATIONS.Tables.Remove("RFCInternos");
                        }
                        dtRFCsInternos.TableName = "RFCInternos";
                        // Replaces the table by name in the same way as the search, so the dataset
                        // never holds two "RFCInternos" tables.
                        dsVALIDATIONS.Tables.Add(dtRFCsInternos);

                        if (!ValidarDatatable)
                            ValidarDatatable = true;

                        this.Total_Encontrado = this.Total_A_Verificar;
                        // index and maxValue are both still 0 at this point. The log receives 0,
                        // 0, the RFC list, "OK" and "Verificacion".
                        GuardarBitacoraVerificacion(index, Convert.ToInt32(maxValue), listaRFCs, status, "Verificacion");

                        VerificarbarButtonItem.Enabled = true;
                        VerificacionFinalizada = true;

                        // CancelarVerificacion is checked only after all the loading and logging
                        // above is done. The notice appears only if the Abort call raises
                        // ThreadAbortException in this method. The runtime re-raises that
                        // exception when the catch block ends.
                        if (CancelarVerificacion)
                        {
                            try
                            {
                                hilo1.Abort();
                            }
                            catch (ThreadAbortException ex)
                            {
                                MessageBox.Show("La verificación a sido cancelado", "Cancelar", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            }
                        }

                    }
                    else
                    {
                        CancelarVerificacion = true;
                        VerificacionFinalizada = true;
                    }
                }
                else
                {
                    CancelarVerificacion = true;
                    VerificacionFinalizada = true;
                }
            }
            catch (Exception Ex)
            {
                // Any failure in the load, log or abort steps is shown with this fixed prefix. The
                // verification flags keep whatever values they had reached.
                MessageBox.Show("bbtnConsultar_ItemClick: " + Ex.Message);
            }
        }

        #endregion

    }
}
