/*
 * Event handlers for a form that checks taxpayer RFCs against the Article 69 or Article 69B lists,
 * with CurrentArticle choosing which business layer is used. The handlers load the internal RFCs,
 * run a general or an individual verification, show the results in two grids, open an attachment
 * dialog for one RFC and email an Excel export. All results are kept in dsVALIDATIONS under the
 * table names "RFCInternos" and "RFCExternos", and each table is replaced by name. The
 * verification methods write to the shared counters Total_A_Verificar and Total_Encontrado and to
 * the flags VerificacionFinalizada and CancelarVerificacion. timer1_Tick polls these values to
 * update the wait form, close it, rebind the grids and reset the state for the next run.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using AuditaNET.Properties;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.EVRERA.BusinessLayer;

namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP201111 : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Exports the grid on the active tab to an Excel file and emails it, with an HTML template
        /// as the body, to the configured administrator addresses. When AutoVerify is Yes, both
        /// prompts are skipped, so timer1_Tick can trigger this handler without user input. Any
        /// exception is shown in a message box with its full text, including the stack trace.
        /// </summary>
        private void bbEnviarMail_ItemClick(Object sender, ItemClickEventArgs e)
        {
            try
            {
                // The company info is loaded first because its RFC becomes part of the attachment
                // file name.
                CLS_CompaniaBAL compania = new CLS_CompaniaBAL();
                //Consultar la informacion de la empresa
                CompanyInfo = compania.GetCompaniaInfo();
                // The default is Yes, so an automatic run sends without asking.
                DialogResult SendMail = DialogResult.Yes;
                if (AutoVerify == AutoStart.No)
                {
                    SendMail = MessageBox.Show("¿Desea Enviar el Correo Electronico?", "Envio Correo",
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                }
                if (SendMail == DialogResult.Yes)
                {
                    // Empresas supplies the login check and the recipients. EmailConfigure, read
                    // below from the same configuration class, supplies the SMTP server settings
                    // used for the send.
                    var Empresas = new CLS_EstuderConfigurationInfo();
                    CLS_ClientConfiguration BALClient = new CLS_ClientConfiguration();
                    Empresas = BALClient.GetConfig();
                    var A69 = new CLS_Articulo69BAL();
                    var A69B = new CLS_Articulo69B_BAL();
                    // Sending goes ahead only when an SMTP login is set and differs from a fixed
                    // default login value. In every other case the user is told to configure mail
                    // with F5.
                    if (Empresas.SmtpLogin != "cuenta.predeterminada@correo.example" && !string.IsNullOrEmpty(Empresas.SmtpLogin))
                    {
                        ProgramMessageBarStaticItem.Caption = "Enviando Correo...................";
                        var EmailManage = new CLS_ClientConfiguration();
                        //Consultar La Configuracion de Envio
                        var EmailConfigure = EmailManage.GetConfig();
                        //Obtener la plantilla de Envio
                        string xhtmlContent = (CurrentArticle == ArticleType.Articulo69)
                            ? A69.GetPlantillaArticulo69(dtRFCsInternos)
                            : A69B.GetPlantillaArticulo69B(dtRFCsInternos);
                        //Recoger el titulo del reporte
                        var ArticuloTitulo = (CurrentArticle == ArticleType.Articulo69)
                            ? "Reporte de Estados de RFCs bajo el Articulo 69"
                            : "Reporte de Estados de RFCs bajo el Articulo 69B";
                        // The file is written to a Temp folder under the current directory and
                        // named as the RFC, an underscore, then the year, month, day, hour, minute
                        // and second with no zero padding. For example, month 3, day 7, hour 9,
                        // minute 5 and second 2 give the digits "37952" after the year, followed
                        // by ".xls".
                        var NombreArchivo = string.Format("{0}{1}{2}_{3}{4}{5}{6}{7}{8}.xls",
                            Environment.CurrentDirectory, "\\Temp\\", CompanyInfo.Rfc, DateTime.Now.Year,
                            DateTime.Now.Month,
                            DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second);
                        //Exportar
                        if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
                        {
                            // The first tab exports the Boletinados view of gridControl1 and any
                            // other tab exports RFCSgridView of gridControl2. gridViewFacturas is
                            // passed in both cases.
                            ExportToExcel(NombreArchivo, gridViewBoletinados, gridViewFacturas, gridControl1, false,
                                false);
                        }
                        else
                        {
                            ExportToExcel(NombreArchivo, RFCSgridView, gridViewFacturas, gridControl2, false, false);
                        }
                        List<string> AttachPath = new List<string>();
                        AttachPath.Add(NombreArchivo);
                        List<string> CorreosDestino = new List<string>();
                        // AdministratorEmail is split on semicolons and each entry is added
                        // exactly as split, with no trimming. When the value is empty, the SMTP
                        // login itself receives the report.
                        if (!string.IsNullOrEmpty(Empresas.AdministratorEmail.ToString()))
                        {
                            var CorreosDestinoArray = Empresas.AdministratorEmail.ToString().Split(';');
                            foreach (var Correo in CorreosDestinoArray)
                            {
                                CorreosDestino.Add(Correo);
                            }
                        }
                        else
                        {
                            CorreosDestino.Add(Empresas.SmtpLogin.ToString());
                        }
                        // The SMTP login serves as both the credential and the sender address. The
                        // report title fills two of the arguments, and the template HTML is the
                        // body.
                        CLS_Email.SendEmailMessage(EmailConfigure.SmtpServer, EmailConfigure.SmtpPort,
                            EmailConfigure.SmtpLogin, EmailConfigure.SmtpPass,
                            EmailConfigure.SmtpLogin,
                            ArticuloTitulo, CorreosDestino, ArticuloTitulo, xhtmlContent, false, true,
                            AttachPath, EmailConfigure.SmtpSSL);
                        // The temporary export is removed after sending. A failure to delete is
                        // swallowed, so it cannot turn a completed send into an error message.
                        try
                        {
                            if (File.Exists(NombreArchivo))
                            {
                                File.Delete(NombreArchivo);
                            }
                        }
                        catch
                        {
                            // ignored
                        }

                        ProgramMessageBarStaticItem.Caption = "";
                        if (AutoVerify == AutoStart.No)
                        {
                            MessageBox.Show("Correo Enviado", " Envio Correo", MessageBoxButtons.OK);
                        }
                    }
                    else
                    {
                        // Reached when the login is empty or still the default value. No export is
                        // produced in this case.
                        MessageBox.Show("No hay Correo Configurado. Favor de configurarlo presionando F5", " Envio Correo",
                            MessageBoxButtons.OK);
                    }
                }
            }
            catch (Exception exception)
            {
                MessageBox.Show(exception.ToString(), "Error de Envio de Correo", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        /// <summary>
        /// Only a detail (child) view updates IDSeleccionada, which it takes from the Num_doc
        /// column of the focused row, so focus changes on the master view are ignored. Any failure,
        /// such as a null sender, a null row or a missing column, only writes a debug line.
        /// </summary>
        private void gridViewFacturas_FocusedRowChanged(Object sender, DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs e)
        {
            try
            {
                if ((sender as DevExpress.XtraGrid.Views.Grid.GridView).IsDetailView)
                {
                    DataRow row = (sender as DevExpress.XtraGrid.Views.Grid.GridView).GetFocusedDataRow();
                    this.IDSeleccionada = Convert.ToInt32(row["Num_doc"]);
                }
            }
            catch
            {
                Debug.WriteLine("No se puede hacer referencia a la columna 'IDProcesador' porque no existe o bien por estar ocultada por diseño gráfico.");
            }
        }

        /// <summary>
        /// Works like the handler above for the individual tab, storing the focused detail row's
        /// document number in IDSeleccionadaIndividual.
        /// </summary>
        private void FacturasgridView_FocusedRowChanged(Object sender, DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs e)
        {
            try
            {
                if ((sender as DevExpress.XtraGrid.Views.Grid.GridView).IsDetailView)
                {
                    DataRow row = (sender as DevExpress.XtraGrid.Views.Grid.GridView).GetFocusedDataRow();
                    this.IDSeleccionadaIndividual = Convert.ToInt32(row["num_doc"]);
                }
            }
            catch
            {
                Debug.WriteLine(
                    "No se puede hacer referencia a la columna 'IDProcesador' porque no existe o bien por estar ocultada por diseño gráfico.");
            }
        }

        /// <summary>
        /// Looks up the RFCs typed one per line in textBoxListaEFC and shows the matching internal
        /// records in gridControl2 as the "RFCInternos" table. gridControl1 is unbound first, while
        /// the new result is bound only to gridControl2.
        /// </summary>
        private void simpleButton1_Click(Object sender, EventArgs e)
        {
            var TAXPAYER = new CLS_Articulo69BAL();
            var TAXPAYERB = new CLS_Articulo69B_BAL();
            gridControl1.DataSource = null;
            String strListaRFC = string.Empty;
            String[] RFCsArray;
            // The split on CRLF with None keeps empty entries, so a blank line or a trailing
            // newline becomes '' in the list. For example, "AAA\r\nB'B" becomes 'AAA','B''B'.
            String[] separator = new String[] { "\r\n" };
            RFCsArray = textBoxListaEFC.Text.Split(separator, StringSplitOptions.None);
            if (!string.IsNullOrEmpty(textBoxListaEFC.Text) && RFCsArray != null && RFCsArray.Length > 0)
            {
                foreach (String RFC in RFCsArray)
                {
                    if (string.IsNullOrEmpty(strListaRFC))
                    {
                        // Each RFC is wrapped in single quotes with any inner quote doubled, which
                        // produces a comma-separated list of SQL-style quoted literals.
                        strListaRFC = "'" + RFC.Replace("'", "''") + "'";
                    }
                    else
                    {
                        strListaRFC = strListaRFC + ",'" + RFC.Replace("'", "''") + "'";
                    }
                }
                // When the type and origin combos are both at index 0, only the RFC list is
                // passed. Otherwise the start and end dates, formatted as yyyy-MM-dd, and the
                // combo texts are passed as extra filters. The dates are read even when their
                // editors are hidden.
                if (comboBoxEditTipoIndividual.SelectedIndex == 0 && comboBoxEditorigenindividual.SelectedIndex == 0)
                {
                    dtRFCsInternos = (CurrentArticle == ArticleType.Articulo69)
                        ? TAXPAYER.GetListaRFC(strListaRFC)
                        : TAXPAYERB.GetListaRFC(strListaRFC);
                    this.ValidarDatatable = true;
                }
                else
                {
                    dtRFCsInternos = (CurrentArticle == ArticleType.Articulo69)
                        ? TAXPAYER.GetListaRFC(Convert.ToDateTime(dateEditFHAINI.EditValue).ToString("yyyy-MM-dd"),
                            Convert.ToDateTime(dateEditFHAFINAL.EditValue).ToString("yyyy-MM-dd"),
                            comboBoxEditTipoIndividual.Text, comboBoxEditorigenindividual.Text, strListaRFC)
                        : TAXPAYERB.GetListaRFC(
                            Convert.ToDateTime(dateEditFHAINI.EditValue).ToString("yyyy-MM-dd"),
                            Convert.ToDateTime(dateEditFHAFINAL.EditValue).ToString("yyyy-MM-dd"),
                            comboBoxEditTipoIndividual.Text, comboBoxEditorigenindividual.Text, strListaRFC);
                    this.ValidarDatatable = true;
                }
                // A DataSet rejects a second table with the same name, so the previous
                // "RFCInternos" table is removed before the new result is added under that name.
                if (dsVALIDATIONS.Tables.Contains("RFCInternos"))
                {
                    dsVALIDATIONS.Tables.Remove("RFCInternos");
                }
                dtRFCsInternos.TableName = "RFCInternos";
                dsVALIDATIONS.Tables.Add(dtRFCsInternos);
                if (!this.ValidarDatatable)
                {
                    this.ValidarDatatable = true;
                }
                // The table is bound by name, so the new "RFCInternos" is shown wherever it sits
                // in the set.
                gridControl2.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
                gridControl2.RefreshDataSource();
            }
            else
            {
                MessageBox.Show("No hay RFCs en la lista de Buscar RFCs", " Buscar", MessageBoxButtons.OK);
            }
        }

        private void btnLimpiar_Click(Object sender, EventArgs e)
        {
            textBoxListaEFC.Text = string.Empty;
        }

        /// <summary>
        /// Stores the ID and RFC of the focused Boletinados row for later actions. There is no
        /// detail-view check here, and a null row or a missing column only writes a debug line.
        /// </summary>
        private void gridViewBoletinados_FocusedRowChanged(Object sender,
            DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs e)
        {
            try
            {
                DataRow row = (sender as DevExpress.XtraGrid.Views.Grid.GridView).GetFocusedDataRow();
                this.ProveedoresSeleccionados = Convert.ToInt32(row["ID"]);
                RFCProveedor = row["RFC"].ToString();
            }
            catch
            {
                Debug.WriteLine("No se puede hacer referencia a la columna 'IDProcesador' porque no existe o bien por estar ocultada por diseño gráfico.");
            }
        }

        /// <summary>
        /// Does the same for the individual tab, storing the focused row's ID and RFC in the
        /// Individual fields.
        /// </summary>
        private void RFCSgridView_FocusedRowChanged(Object sender,
            DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs e)
        {
            try
            {
                DataRow row = (sender as DevExpress.XtraGrid.Views.Grid.GridView).GetFocusedDataRow();
                this.ProveedoresSeleccionadosIndividual = Convert.ToInt32(row["ID"]);
                RFCProveedorIndividual = row["RFC"].ToString();
            }
            catch
            {
                Debug.WriteLine("No se puede hacer referencia a la columna 'IDProcesador' porque no existe o bien por estar ocultada por diseño gráfico.");
            }
        }

        /// <summary>
        /// Only raises the cancel flag. The verification methods read CancelarVerificacion, and
        /// timer1_Tick closes the wait form once VerificacionFinalizada is also set. This handler
        /// never re-enables the button.
        /// </summary>
        private void barLargeButtonItemCancelar_ItemClick(Object sender, ItemClickEventArgs e)
        {
            if (MessageBox.Show("¿Desea Cancelar la Verificacion", "Cancelar", MessageBoxButtons.YesNo,
                    MessageBoxIcon.Question) == DialogResult.Yes)
            {
                this.CancelarVerificacion = true;
                barLargeButtonItemCancelar.Enabled = false;
            }
        }

        /// <summary>
        /// Polls the shared progress state on each tick. Once a run is over, it closes the wait
        /// form, rebinds both grids from dsVALIDATIONS by table name and resets the counters and
        /// flags.
        /// </summary>
        private void timer1_Tick(Object sender, EventArgs e)
        {
            try
            {
                if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
                {
                    // On the first tab the progress text shows the found count against the total.
                    // On any other tab it shows only the total.
                    splashScreenManager1.SetWaitFormDescription("Procesando......" +
                                                                Convert.ToString(Total_Encontrado) + " de " +
                                                                Convert.ToString(Total_A_Verificar));
                }
                else
                {
                    splashScreenManager1.SetWaitFormDescription("Procesando " +
                                                                Convert.ToString(Total_A_Verificar) + " RFCs.");
                }
                // The wait form closes when every RFC has been counted and the worker has marked
                // itself finished, or when a cancel was requested and the worker has finished. A
                // run with zero RFCs to check closes once the worker has marked itself finished.
                if ((Total_Encontrado == Total_A_Verificar &&
                     VerificacionFinalizada) || (CancelarVerificacion && VerificacionFinalizada))
                {
                    // The form is closed only when it is visible, so a tick that arrives after it
                    // has already closed does not try to close it again.
                    if (splashScreenManager1.IsSplashFormVisible)
                        splashScreenManager1.CloseWaitForm();
                    bbtnConsultar.Enabled = true;
                    if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
                    {
                        gridControl1.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
                        gridControl1.RefreshDataSource();
                        gridControl2.DataSource = dsVALIDATIONS.Tables["RFCExternos"];
                        gridControl2.RefreshDataSource();
                        // In automatic mode on the first tab, once the results are bound, the mail
                        // is sent and the form closes. Invoke runs both steps on the form's
                        // thread, in that order.
                        if (AutoVerify == AutoStart.Yes)
                        {
                            Invoke(new Action(() =>
                            {
                                bbEnviarMail.PerformClick();
                                Close();
                            }));
                        }
                    }
                    else
                    {
                        gridControl1.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
                        gridControl1.RefreshDataSource();
                        gridControl2.DataSource = dsVALIDATIONS.Tables["RFCExternos"];
                        gridControl2.RefreshDataSource();
                    }
                    // The timer is stopped and all counters and flags return to zero or false, so
                    // the next run starts clean. After this the timer stays stopped until
                    // something enables it again.
                    timer1.Enabled = false;
                    timer1.Stop();
                    Total_Encontrado = 0;
                    Total_A_Verificar = 0;
                    VerificacionFinalizada = false;
                    CancelarVerificacion = false;
                }
            }
            catch
            {
                // ignored
            }
        }

        private void TipoFiltrocomboBoxEdit_SelectedValueChanged(Object sender, EventArgs e)
        {
            if (TipoFiltrocomboBoxEdit.EditValue.ToString() != "Todos")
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
        /// The individual-tab date editors follow the same rule. simpleButton1_Click reads them
        /// only when a combo is not at index 0.
        /// </summary>
        private void comboBoxEditTipoIndividual_SelectedValueChanged(Object sender, EventArgs e)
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
        /// Opens the attachment dialog for the one internal RFC row whose Marcar column is true.
        /// When no row is marked, or more than one is, a warning is shown instead.
        /// </summary>
        private void DigitalizacionbarLargeButtonItem_ItemClick(Object sender, ItemClickEventArgs e)
        {
            try
            {
                DataRow[] RFCs;
                // string.Format renders the boolean as "True", so the filter string is "Marcar =
                // True".
                String filter = string.Format("Marcar = {0}", true);
                RFCs = dtRFCsInternos.Select(filter);
                if (RFCs.Length == 0)
                {
                    MessageBox.Show("No se ha seleccionado un proveedor", "Digitalizar", MessageBoxButtons.OK,
                        MessageBoxIcon.Warning);
                }
                else
                {
                    // Together with the check above, this branch is taken only when exactly one
                    // row is marked.
                    if (RFCs.Length > 0 && RFCs.Length <= 1)
                    {
                        var T69 = new AuditaNET.Forms.Articulo69.Digitalizador.xAND100010();
                        T69.RFC = RFCs[0]["RFC"].ToString();
                        T69.Origen = RFCs[0]["Origen"].ToString();
                        if (CurrentArticle == ArticleType.Articulo69)
                        {
                            // The dialog receives 0 for Article 69 and 1 for Article 69B, along
                            // with the RFC and Origen of the row.
                            T69.Articulo = 0;
                        }
                        else
                        {
                            T69.Articulo = 1;
                        }
                        T69.ShowDialog();
                    }
                    else
                    {
                        MessageBox.Show("Solo se puede seleccionar un proveedor ala vez para adjuntar documentos",
                            "Digitalizar", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }
            }
            catch (Exception exception)
            {
                MessageBox.Show("ActualizarEstatus: " + exception.Message);
            }
        }

        /// <summary>
        /// Double-clicking a cell in the Adjuntos column opens the same dialog directly for the
        /// focused row, without looking at Marcar.
        /// </summary>
        private void gridViewBoletinados_DoubleClick(Object sender, EventArgs e)
        {
            if (gridViewBoletinados.FocusedColumn.FieldName == "Adjuntos")
            {
                DataRow row = gridViewBoletinados.GetFocusedDataRow();
                var T69 = new AuditaNET.Forms.Articulo69.Digitalizador.xAND100010();
                T69.RFC = row["RFC"].ToString();
                T69.Origen = row["Origen"].ToString();
                if (CurrentArticle == ArticleType.Articulo69)
                {
                    T69.Articulo = 0;
                }
                else
                {
                    T69.Articulo = 1;
                }
                T69.ShowDialog();
            }
        }

        /// <summary>
        /// Creates dsVALIDATIONS as a new DataSet named "ARTICULO69" and loads all internal RFCs
        /// for the current article. It also builds the empty result structure dtBOLETINADOS and
        /// binds gridControl2 to a second, separate empty structure. The internal table is added to
        /// the set and bound to gridControl1 only when it has rows, so an empty load leaves
        /// dsVALIDATIONS without "RFCInternos". ValidateIndividualArticulo69B clones dtBOLETINADOS,
        /// so that method depends on this one having run first.
        /// </summary>
        private void InitData()
        {
            var TAXPAYER = new CLS_Articulo69BAL();
            var TAXPAYERB = new CLS_Articulo69B_BAL();
            DataTable dtLISTING_B;
            try
            {
                TAXPAYER = new CLS_Articulo69BAL();
                dtRFCsInternos = (CurrentArticle == ArticleType.Articulo69)
                    ? TAXPAYER.GetListaRFC()
                    : TAXPAYERB.GetListaRFC();
                dsVALIDATIONS = new DataSet("ARTICULO69");
                dtBOLETINADOS = (CurrentArticle == ArticleType.Articulo69)
                    ? TAXPAYER.CreateDefaultResultTableStructureArticulo69()
                    : TAXPAYERB.CreateDefaultResultTableStructureArticulo69B();
                if (dtRFCsInternos != null && dtRFCsInternos.Rows.Count > 0)
                {
                    dtRFCsInternos.TableName = "RFCInternos";
                    dsVALIDATIONS.Tables.Add(dtRFCsInternos);
                    gridControl1.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
                    gridControl1.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
                    gridControl1.RefreshDataSource();
                }
                dtLISTING_B = (CurrentArticle == ArticleType.Articulo69)
                    ? TAXPAYER.CreateDefaultResultTableStructureArticulo69()
                    : TAXPAYERB.CreateDefaultResultTableStructureArticulo69B();
                gridControl2.DataSource = dtLISTING_B;
            }
            catch (Exception exception)
            {
                MessageBox.Show("InitData: " + exception.Message);
            }
        }

        /// <summary>
        /// Gives the IsArticulo69 column of gridViewBoletinados, under gridControl1, and of
        /// RFCSgridView, under gridControl2, a check editor that draws Symbol_Check when the value
        /// is checked. Each check editor is registered in the repository of its own grid control.
        /// The ?? operator keeps an existing caption and only replaces a null caption with an empty
        /// one.
        /// </summary>
        private void CreateImageColumn()
        {
            RepositoryItemCheckEdit Listing_A;

            Listing_A = (RepositoryItemCheckEdit)gridControl1.RepositoryItems.Add("CheckEdit");
            RepositoryItemCheckEdit Listing_B = (RepositoryItemCheckEdit) gridControl1.RepositoryItems.Add("CheckEdit");
            Listing_A.PictureChecked = Resources.Symbol_Check;
            Listing_A.CheckStyle = CheckStyles.Style15;
            GridColumn Listing_A_GridColumn = gridViewBoletinados.Columns["IsArticulo69"];
            Listing_A_GridColumn.ColumnEdit = Listing_A;
            Listing_A_GridColumn.Caption = Listing_A_GridColumn.Caption ?? ("");
            Listing_A = (RepositoryItemCheckEdit)gridControl2.RepositoryItems.Add("CheckEdit");
            RepositoryItemCheckEdit Listing_B_GridColumn = (RepositoryItemCheckEdit) gridControl2.RepositoryItems.Add("CheckEdit");
            Listing_A.PictureChecked = Resources.Symbol_Check;
            Listing_A.CheckStyle = CheckStyles.Style15;
            GridColumn RFCSCol = RFCSgridView.Columns["IsArticulo69"];
            RFCSCol.ColumnEdit = Listing_A;
            RFCSCol.Caption = RFCSCol.Caption ?? ("");
        }

        /// <summary>
        /// Fetches the listed RFCs for the selected origin index and builds a quoted list of their
        /// RFCs. It then reloads the matching internal records into "RFCInternos" and logs the run
        /// with zero counts and the status "OK". Total_A_Verificar is set to the row count and
        /// Total_Encontrado rises once per row, so timer1_Tick sees matching counts once
        /// VerificacionFinalizada is set.
        /// </summary>
        private void ValidateGeneralArticulo69B()
        {
            Int32 actualizados = 0;
            Int32 editados = 0;
            var TAXPAYERB = new CLS_Articulo69B_BAL();
            String strListaRFC = String.Empty;
            String Bitacora = "OK";
            var GMaestraSatBAL = new CLS_gMaestraSAT_BAL();
            try
            {
                TAXPAYERB = new CLS_Articulo69B_BAL();
                // The old result and internal tables are emptied before their fields are
                // reassigned to the new tables.
                if (dtBOLETINADOS != null)
                {
                    dtBOLETINADOS.Clear();
                }
                if (dtRFCsInternos != null)
                {
                    dtRFCsInternos.Clear();
                }
                dtBOLETINADOS = TAXPAYERB.GetBoletinados(comboBoxEditOrigen.SelectedIndex);
                if (dtBOLETINADOS != null && dtBOLETINADOS.Rows.Count > 0)
                {
                    this.Total_A_Verificar = dtBOLETINADOS.Rows.Count;
                    actualizados = 0;
                    foreach (DataRow row in dtBOLETINADOS.Rows)
                    {

                        this.Total_Encontrado++;
                        if (String.IsNullOrEmpty(strListaRFC))
                        {
                            strListaRFC = "'" + row["RFC"] + "'";
                        }
                        else
                        {
                            strListaRFC = strListaRFC + ",'" + row["RFC"] + "'";
                        }
                    }
                    CLS_HistorialVerificacionArticulo69Info ConfiguracionInfo = new CLS_HistorialVerificacionArticulo69Info();
                    dtRFCsInternos = TAXPAYERB.GetListaRFC(strListaRFC);
                    // The old "RFCInternos" table is removed by name first, because the set cannot
                    // hold two tables with that name.
                    if (dsVALIDATIONS.Tables.Contains("RFCInternos"))
                    {
                        dsVALIDATIONS.Tables.Remove("RFCInternos");
                    }
                    dtRFCsInternos.TableName = "RFCInternos";
                    dsVALIDATIONS.Tables.Add(dtRFCsInternos);
                    if (this.ValidarDatatable == false)
                    {
                        this.ValidarDatatable = true;
                    }
                    // The counts are made equal so that the closing condition in timer1_Tick is
                    // met.
                    this.Total_Encontrado = this.Total_A_Verificar;
                    GuardarBitacoraVerificacion(actualizados, editados, strListaRFC, Bitacora, "Verificacion");
                    bbtnConsultar.Enabled = true;
                    VerificacionFinalizada = true;
                    // When a cancel was requested, hilo1 is aborted. If hilo1 is the thread
                    // running this code, the abort raises ThreadAbortException here and the cancel
                    // message is shown.
                    if (this.CancelarVerificacion)
                    {
                        try
                        {
                            this.hilo1.Abort();
                        }
                        catch (ThreadAbortException)
                        {
                            MessageBox.Show("La verificación a sido cancelado", "Cancelar", MessageBoxButtons.OK,
                                MessageBoxIcon.Information);
                        }
                    }
                }
                else
                {
                    // When no listed rows come back, only the finished flag is set. The counters
                    // keep their current values, which are zero after a timer reset, so the wait
                    // form can still close.
                    VerificacionFinalizada = true;
                }
            }
            catch (Exception exception)
            {
                MessageBox.Show("bbtnConsultar_ItemClick: " + exception.Message);
            }
        }

        /// <summary>
        /// Verifies the RFCs typed in textBoxListaEFC against the Article 69B data. Each returned
        /// row flagged IsArticulo69 is inserted or updated in storage, and any other row is deleted
        /// by its RFC. The rows are then shown as "RFCExternos" and the run is logged. Every path,
        /// including an exception, ends with VerificacionFinalizada set to true.
        /// </summary>
        private void ValidateIndividualArticulo69B()
        {
            String strListaRFC = string.Empty;
            Int32 editados = 0;
            var TAXPAYERB = new CLS_Articulo69B_BAL();
            String strListaRFC_ = string.Empty;
            String Bitacora = "OK";
            try
            {
                TAXPAYERB = new CLS_Articulo69B_BAL();
                String[] separator = new String[] { "\r\n" };
                // RemoveEmptyEntries drops blank lines here, unlike the search in
                // simpleButton1_Click, so a trailing newline adds nothing to the list.
                String[] RFC = textBoxListaEFC.Text.Split(separator, StringSplitOptions.RemoveEmptyEntries);
                foreach (String Item in RFC)
                {
                    if (string.IsNullOrEmpty(strListaRFC))
                    {
                        strListaRFC += string.Format("'{0}'", Item.Replace("'", "''"));
                    }
                    else
                    {
                        strListaRFC += string.Format(",'{0}'", Item.Replace("'", "''"));
                    }
                }
                // The table bound to gridControl2 is emptied in place. Clone copies only the
                // schema of dtBOLETINADOS, so dtBOLETINADOS must already exist, as InitData
                // ensures.
                DataTable dt_HOLERS = (DataTable)gridControl2.DataSource;
                dtBOLETINADOSIndividual = dtBOLETINADOS.Clone();
                if (dt_HOLERS != null)
                {
                    dt_HOLERS.Clear();
                }
                if (dtBOLETINADOSIndividual != null)
                {
                    dtBOLETINADOSIndividual.Clear();
                }
                if (!string.IsNullOrEmpty(strListaRFC))
                {
                    // The total is the number of comma-separated entries. For example, 'AAA','BBB'
                    // gives 2.
                    Total_A_Verificar = strListaRFC.Split(',').Length;
                    Int32 actualizados = 0;
                    dtBOLETINADOSIndividual = TAXPAYERB.GetBoletinadosRFC(strListaRFC);
                    foreach (DataRow row in dtBOLETINADOSIndividual.Rows)
                    {
                        this.Total_Encontrado++;
                        if (Convert.ToBoolean(row["IsArticulo69"]) == true)
                        {
                            // An ID of 0 means the row has no known stored record. ValidarRFC
                            // looks one up by RFC and Tipo and writes the result into the row. If
                            // the result is still 0, the row is inserted, and otherwise it is
                            // updated under the found ID.
                            if (Convert.ToInt32(row["ID"]) == 0)
                            {
                                row["ID"] = TAXPAYERB.ValidarRFC(row["RFC"].ToString(), row["Tipo"].ToString());
                                if (Convert.ToInt32(row["ID"]) == 0)
                                {
                                    TAXPAYERB.Insertar(row);
                                }
                                else
                                {
                                    TAXPAYERB.Update(row);
                                }
                            }
                            else
                            {
                                TAXPAYERB.Update(row);
                            }
                            // Only flagged RFCs are collected into the list that is passed to the
                            // log.
                            if (string.IsNullOrEmpty(strListaRFC_))
                            {
                                strListaRFC_ = "'" + row["RFC"] + "'";
                            }
                            else
                            {
                                strListaRFC_ = strListaRFC_ + ",'" + row["RFC"] + "'";
                            }
                        }
                        else
                        {
                            // Rows not flagged IsArticulo69 have their stored records removed by
                            // RFC.
                            TAXPAYERB.DeleteByRFC(row["RFC"].ToString());
                        }
                    }
                    // The cancel flag is checked only after the loop, so every row has already
                    // been processed. The cancel is recorded in the log as the status "Cancelado".
                    if (this.CancelarVerificacion)
                    {
                        Bitacora = "Cancelado";
                    }
                    // The previous "RFCExternos" table is replaced by name. timer1_Tick binds it
                    // to gridControl2.
                    if (dsVALIDATIONS.Tables.Contains("RFCExternos"))
                    {
                        dsVALIDATIONS.Tables.Remove("RFCExternos");
                    }
                    dtBOLETINADOSIndividual.TableName = "RFCExternos";
                    dsVALIDATIONS.Tables.Add(dtBOLETINADOSIndividual);
                    if (this.ValidarDatatable == true)
                    {
                        this.ValidarDatatable = true;
                    }
                    // Both actualizados and editados are still 0 at this point, so the log entry
                    // carries zero counts along with the list of flagged RFCs.
                    GuardarBitacoraVerificacion(actualizados, editados, strListaRFC_, Bitacora, "Verificacion");
                    this.Total_Encontrado = this.Total_A_Verificar;
                    this.bbtnConsultar.Enabled = true;
                    this.VerificacionFinalizada = true;
                    if (this.CancelarVerificacion)
                    {
                        try
                        {
                            this.hilo1.Abort();
                        }
                        catch (ThreadAbortException)
                        {
                            MessageBox.Show("La verificación a sido cancelado", "Cancelar", MessageBoxButtons.OK,
                                MessageBoxIcon.Information);
                        }
                    }
                }
                else
                {
                    this.VerificacionFinalizada = true;
                }
            }
            catch (Exception exception)
            {
                // ThreadAbortException is raised again automatically at the end of the inner
                // catch, so it is filtered out here to avoid showing a second message. On any
                // failure the counts are made equal and the run is marked finished, so timer1_Tick
                // can still close the wait form.
                if (!(exception is ThreadAbortException))
                {
                    MessageBox.Show("bbtnConsultar_ItemClick: " + exception.Message);
                }
                this.Total_Encontrado = this.Total_A_Verificar;
                this.VerificacionFinalizada = true;
            }
        }
    }
}
