/*
 * Searches imported SAT receipts for one project by date range, origin, date type and optional
 * UUID or RFC lists, and shows the headers and their detail rows in a master-detail grid. It can
 * view the XML or format of the focused row, download or mail the checked rows, and export the
 * whole last result to Excel. Slow work runs on threads started through callback.RunMethod; they
 * report progress by firing CLS_BackgroundResponseInfo events whose StepCustom value (BEGIN,
 * SHOWSPLASH, UPDATETABLE, LOADUUIDS, FINISHED, ERROR) CallBack_GralCallBack turns into splash,
 * grid and message changes. The shared filter text box feeds FilterUUID or FilterRFC, depending on
 * which button last opened it, and getInvoices turns those line lists into quoted lists for the
 * query. getInvoices also rebinds gMaestraBAL to the project's connection and stores the result in
 * dsAllTables, which both Excel exports read. Callers must set TypeData and Multiempresa before
 * the form loads, because loadConfig reads them once.
 */
namespace AuditaNET.Forms
{
    using AuditaNET.Classes;
    using ClosedXML.Excel;
    using DevExpress.Utils;
    using DevExpress.XtraBars;
    using DevExpress.XtraEditors;
    using DevExpress.XtraGrid;
    using DevExpress.XtraGrid.Columns;
    using DevExpress.XtraGrid.Views.Grid;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
    using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
    using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
    using LORVAVEX.MINETRA.WinForms;
    using LORVAVEX.MINETRA.WinForms.Common.Classes;
    using LORVAVEX.MINETRA.WinForms.eBook;
    using LORVAVEX.EVRERA.BackgroundTask;
    using LORVAVEX.EVRERA.BusinessLayer;
    using LORVAVEX.EVRERA.Controls;
    using static LORVAVEX.EVRERA.GLOBAL;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.OleDb;
    using System.Diagnostics;
    using System.IO;
    using System.Linq;
    using System.Threading;
    using System.Windows.Forms;
    using System.Xml;
    /// <summary>
    /// Clase xANR190010
    /// </summary>
    public partial class xANR190010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region Atributos
        /// <summary>
        /// Created in loadConfig and wired to CallBack_GralCallBack; every background method
        /// reports through it, so it is null until the form has loaded.
        /// </summary>
        private CLS_BackgroundCallBack callback;
        /// <summary>
        /// Splash owned by this form; the BEGIN step shows it and the FINISHED or ERROR step hides
        /// it.
        /// </summary>
        private CTRL_LoadingSplash loadingSplash;

        /// <summary>
        /// Receipt entity used as scratch: the XML viewer and the mail loop each overwrite it with
        /// the receipt they are handling.
        /// </summary>
        private CLS_gMaestraInfo gMaestraInfo;
        /// <summary>
        /// Receipt data access. loadConfig creates one with default settings; getInvoices replaces
        /// it with one whose ConnectionString points at the searched project, so XML lookups after
        /// a search read that project's data.
        /// </summary>
        private CLS_gMaestraSAT_BAL gMaestraBAL;

        /// <summary>
        /// Mail and general settings, read at the end of loadConfig; it stays null if an earlier
        /// step of loadConfig throws.
        /// </summary>
        private CLS_EstuderConfigurationInfo GeneralConfigInfo;
        private CLS_ClientConfiguration GeneralConfigBAL;

        /// <summary>
        /// Raw text of the UUID list, one value per line as typed or loaded; written by
        /// UUIDTextBox_TextChanged while the filter mode is UUID and split by getUUIDs at search
        /// time.
        /// </summary>
        private string FilterUUID = string.Empty;
        /// <summary>
        /// Same as FilterUUID for the RFC list, written while the filter mode is RFC.
        /// </summary>
        private string FilterRFC = string.Empty;
        /// <summary>
        /// Result of the last search: the exports read Tables[0] as headers, Tables[1] as details
        /// and Relations[0] to pair them. It is null before the first search.
        /// </summary>
        private DataSet dsAllTables; 
        /// <summary>
        /// Which list the shared FilterValueTextBox is currently editing.
        /// </summary>
        public enum TypeFilter
        {
            UUID,RFC
        }

        /// <summary>
        /// Kind of receipt the form shows; it chooses the title, the extra Pago date type and the
        /// FACTURAS or PAGOS argument of the query.
        /// </summary>
        public enum TypeCFDI
        {
            Facturas,
            ComplementosDePago
        }

        /// <summary>
        /// new TypeCFDI() is the zero value, Facturas, so the form shows invoices unless the caller
        /// sets ComplementosDePago before loading.
        /// </summary>
        public TypeCFDI TypeData = new TypeCFDI();

        /// <summary>
        /// When true, loadConfig shows the project selector, and each search takes ProjectID from
        /// it instead of the configured code.
        /// </summary>
        public bool Multiempresa = false;

        /// <summary>
        /// Starts as UUID, the zero value, so text typed before either button is clicked goes into
        /// FilterUUID.
        /// </summary>
        TypeFilter filter = new TypeFilter();

        /// <summary>
        /// Created in loadConfig; it supplies the project list for the selector and the per-project
        /// connection string used in getInvoices.
        /// </summary>
        private CLS_Proyectos Proyectos;

        /// <summary>
        /// Project used by the search, by isSpecialProject and in the [ProjectId=...] parameter of
        /// the PDF and download options. In multi-company mode each search overwrites it with the
        /// selected project.
        /// </summary>
        private string ProjectID = CONFIG.ProjectCode;
        #endregion

        ///<summary>
        /// Constructor default
        ///</summary>
        public xANR190010()
        {
            // Builds the controls only; everything that depends on TypeData and Multiempresa is
            // set up later by the Load handler.
            InitializeComponent();
        }

        ///<summary>
        /// LOAD
        ///</summary>
        /// <param name="sender">object sender.</param>
        /// <param name="e">EventArgs e.</param>
        private void xANR190010_Load(object sender, EventArgs e)
        {
            try
            {
                // Any loadConfig failure arrives here wrapped with that method's prefix and is
                // shown once. The form stays open with whatever was set up before the failure.
                loadConfig();
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("xANR190010_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Evento click buscar
        /// </summary>
        /// <param name="sender">object sender.</param>
        /// <param name="e">ItemClickEventArgs e.</param>
        private void SearchBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(this.FilterValueTextBox.Text))
                {
                    this.callback.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWSPLASH",
                        MssgGral = "Por favor, espere un momento...",
                        MssgDet = "Obteniendo facturas"
                    });

                    Thread.Sleep(5000);

                    this.callback.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWSPLASH",
                        MssgGral = "Por favor, espere un momento...",
                        MssgDet = "Calculando totales facturas"
                    });

                    Thread.Sleep(5000);

                    MessageBox.Show("FINALIZADO", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                } 
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("SearchBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Evento click collapsar o mostrar filtro
        /// </summary>
        /// <param name="sender">object sender.</param>
        /// <param name="e">ItemClickEventArgs e.</param>
        private void FilterBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Toggles the filter panel by writing the opposite of its current state; the designer
            // starts it collapsed.
            this.DataSplitContainerControl.Collapsed = !this.DataSplitContainerControl.IsPanelCollapsed;
        }

        /// <summary>
        /// Evento click buscar UUIDs
        /// </summary>
        /// <param name="sender">object sender.</param>
        /// <param name="e">EventArgs e.</param>
        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                // Editor values are read here on the UI thread and held in locals, so the worker
                // does not touch these controls.
                string origin = OriginComboBoxEdit.Text;
                string typeDate = DateTypeComboBoxEdit.Text;
                DateTime startDate = this.StartDateDateEdit.DateTime;
                DateTime endDate = this.EndDateDateEdit.DateTime;
                if (this.Multiempresa)
                {
                    // The selector's ValueMember is the project Id column, so EditValue is the Id.
                    // With nothing selected, Convert.ToString gives an empty string and the
                    // Convert.ToInt32 below throws, which the catch shows.
                    ProjectID = Convert.ToString(ProjectsGridLookUpEdit.EditValue);
                }
                int idProject = Convert.ToInt32(this.ProjectID);
                // The lambda reads FilterUUID and FilterRFC when the thread runs, not at the
                // click; the dates, origin, date type and project are the values captured above.
                this.callback.RunMethod(new Thread(() => getInvoices(startDate, endDate, origin, typeDate, this.FilterUUID, this.FilterRFC, idProject)));
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("SearchSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Evento click mostrar xml
        /// </summary>
        /// <param name="sender">object sender.</param>
        /// <param name="e">ItemClickEventArgs e.</param>
        private void XMLBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {

                // bEnableEvents blocks re-entry while events are disabled. The finally block sets
                // it back to true on every exit path, including the early returns inside the try.
                if (!bEnableEvents) return;
                bEnableEvents = false;

                Cursor = Cursors.WaitCursor;

                // Uses the focused row, not the checked rows, so only one receipt is shown.
                DataRow drData = this.EncabezadoGridView.GetFocusedDataRow();

                if (drData == null)
                {
                    MessageBox.Show("Debe seleccionar un xml para poder visualizarlo.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }

                using (xANV100010 frmXMLViewer = new xANV100010())
                {
                    // DBNull converts to an empty string, so this check also rejects rows whose
                    // UUIDSAT is DBNull.
                    if (drData["UUIDSAT"] == null || string.IsNullOrEmpty(drData["UUIDSAT"].ToString().Trim()))
                    {
                        MessageBox.Show("No se encontró el UUID", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }
                    string uuid = Convert.ToString(drData["UUIDSAT"].ToString().Trim());
                    if (!string.IsNullOrEmpty(uuid))
                    {
                        this.gMaestraInfo = new CLS_gMaestraInfo();
                        // The XML is fetched by UUID through gMaestraBAL, which after a search is
                        // bound to the searched project's connection.
                        gMaestraInfo.XML = this.gMaestraBAL.GetXML(uuid);

                        // An empty or all-blank XML is raised as an exception, so the catch shows
                        // it with the same prefix as other failures.
                        if (string.IsNullOrEmpty(gMaestraInfo.XML) || string.Compare(gMaestraInfo.XML.Trim(), string.Empty, true) == 0)
                        {
                            throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verifique el UUID seleccionado en el portal de contribuyente del SAT.");
                        }

                        frmXMLViewer.gMaestraInfo = gMaestraInfo;
                        // Shown modally inside the using block, so the viewer is disposed once it
                        // closes.
                        frmXMLViewer.ShowDialog();
                    }
                }
            }
            catch (Exception ex)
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
        /// Evento click mostrar PDF
        /// </summary>
        /// <param name="sender">object sender.</param>
        /// <param name="e">ItemClickEventArgs e.</param>
        private void PDFBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // Like the XML view, this works on the focused row only.
                DataRow drData = this.EncabezadoGridView.GetFocusedDataRow();

                if (drData == null)
                {
                    MessageBox.Show("Debe seleccionar un xml para poder visualizarlo.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }

                if (drData["UUIDSAT"] == DBNull.Value || string.IsNullOrEmpty(drData["UUIDSAT"].ToString()))
                {
                    throw new Exception("No se encontró el UUID");
                }

                // The VERPAGO option receives two parameters in this order: the UUID, then a
                // project marker; a ProjectID of 12 gives [ProjectId=12].
                CLS_MenuOptions Option = new CLS_MenuOptions("VERPAGO");
                Option.ParameterList.Add(Convert.ToString(drData["UUIDSAT"]));
                Option.ParameterList.Add("[ProjectId=" + ProjectID + "]");
                Option.PerformOption();

            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("VerFormatoBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Evento click descargar xml
        /// </summary>
        /// <param name="sender">object sender.</param>
        /// <param name="e">ItemClickEventArgs e.</param>
        private void DownloadXMLBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // With the checkbox row selection that UPDATETABLE turns on, this returns the
                // checked rows. Group rows can be among them and are skipped below.
                int[] listaChecados = this.EncabezadoGridView.GetSelectedRows();

                if (listaChecados.Length == 0)
                {
                    MessageBox.Show("Debe seleccionar por lo menos un registro");
                    return;
                }

                var UUIDs = string.Empty;

                foreach (var i in listaChecados)
                {
                    if (!this.EncabezadoGridView.IsGroupRow(i))
                    {
                        string uuid = Convert.ToString(this.EncabezadoGridView.GetDataRow(i)["UUIDSAT"].ToString().Trim());
                        if (!string.IsNullOrEmpty(uuid))
                        {
                            // Each UUID is followed by a comma, so A and B build A,B, before the
                            // last comma is cut.
                            UUIDs = UUIDs + string.Format("{0},", uuid);
                        }
                    }
                }

                // If no usable UUID is among the selection, the action ends without a message.
                if (string.IsNullOrEmpty(UUIDs)) return;

                // Drops the trailing comma, turning A,B, into A,B for the option.
                var list = UUIDs.Trim().Remove(UUIDs.Length - 1, 1);

                // EXPORTARXMLPAGOS gets the comma-separated list first and the project marker
                // second.
                CLS_MenuOptions Option = new CLS_MenuOptions("EXPORTARXMLPAGOS");
                Option.ParameterList.Add(list);
                Option.ParameterList.Add("[ProjectId=" + ProjectID + "]");
                Option.PerformOption();
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("DownloadXMLBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Evento click descargar pdf
        /// </summary>
        /// <param name="sender">object sender.</param>
        /// <param name="e">ItemClickEventArgs e.</param>
        private void DownloadPDFBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                int[] listaChecados = this.EncabezadoGridView.GetSelectedRows();

                if (listaChecados.Length == 0)
                {
                    MessageBox.Show("Debe seleccionar por lo menos un registro", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);

                    return;
                }

                var UUIDs = string.Empty;

                foreach (var i in listaChecados)
                {
                    // Here only DBNull values are skipped and each value is used as stored,
                    // without the trimming the XML download applies.
                    if (!this.EncabezadoGridView.IsGroupRow(i) && this.EncabezadoGridView.GetDataRow(i)["UUIDSAT"] != DBNull.Value)
                    {
                        UUIDs = UUIDs + string.Format("{0},", this.EncabezadoGridView.GetDataRow(i)["UUIDSAT"]);
                    }
                }

                if (string.IsNullOrEmpty(UUIDs)) return;

                // Same trailing-comma removal as the XML download; EXPORTARPDFPAGOS then gets the
                // list and the project marker in the same order.
                var list = UUIDs.Trim().Remove(UUIDs.Length - 1, 1);

                CLS_MenuOptions Option = new CLS_MenuOptions("EXPORTARPDFPAGOS");
                Option.ParameterList.Add(list);
                Option.ParameterList.Add("[ProjectId=" + ProjectID + "]");
                Option.PerformOption();

            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("DownloadPDFBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Exportar a Excel registros checados
        /// </summary>
        /// <param name="sender">object sender.</param>
        /// <param name="e">ItemClickEventArgs e.</param>
        private void ExportExcelBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            string path;

            try
            {
                // An empty path means the dialog was cancelled, and nothing runs.
                path = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_FileAccess.PerformSaveFileDialog("Guardar Excel", "Excel (2010) (.xls)|*.xls", ".xls");

                if (!string.IsNullOrEmpty(path))
                {
                    // The export reads dsAllTables, not the grid selection, so every row of the
                    // last search is written.
                    callback.RunMethod(new Thread(() => ExportToExcel(path)));
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ExportExcelBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Exportar a Excel registros checados
        /// </summary>
        /// <param name="sender">object sender.</param>
        /// <param name="e">ItemClickEventArgs e.</param>
        private void ExportExcelSolsaraBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            string path;

            try
            {
                path = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_FileAccess.PerformSaveFileDialog("Guardar Excel", "Excel (2010) (.xls)|*.xls", ".xls");

                if (!string.IsNullOrEmpty(path))
                {
                    // Same flow as the standard export, but the columns are ordered by
                    // ExportToExcelSolsara; loadConfig leaves only one of the two buttons visible.
                    callback.RunMethod(new Thread(() => ExportToExcelSolsara(path)));
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ExportExcelBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Evento click Enviar por correo
        /// </summary>
        /// <param name="sender">object sender.</param>
        /// <param name="e">ItemClickEventArgs e.</param>
        private void SendByMailBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            int[] indexRow;

            try
            {
                // The handles are captured now and resolved to UUIDs later by the worker, one by
                // one through Invoke.
                indexRow = this.EncabezadoGridView.GetSelectedRows();

                // If nothing is checked, no dialog opens and no message is shown.
                if (indexRow == null || indexRow.Length == 0) return;

                EmailControl EmailControl = new EmailControl();
                EmailControl.Width = 300;
                EmailControl.Size = new System.Drawing.Size(300, 300);
            
                // This placeholder login marks a mail server that has not been configured, so the
                // action stops before the dialog opens.
                if (this.GeneralConfigInfo.SmtpLogin == "sinconfigurar@correo.example")
                {
                    throw new Exception("No se ha configurado un servidor de correo. Favor de configurarlo en la configuración Inicial");
                }

                // The recipient box is pre-filled with the administrator address and then the SMTP
                // login, each ending in a semicolon, as in admin@x;login@x;. The login is skipped
                // if the box already contains it.
                if (!string.IsNullOrWhiteSpace(this.GeneralConfigInfo.AdministratorEmail))
                {
                    EmailControl.textEmail.Text += string.Format("{0};", this.GeneralConfigInfo.AdministratorEmail);
                }

                if (!EmailControl.textEmail.Text.Contains(this.GeneralConfigInfo.SmtpLogin))
                {
                    EmailControl.textEmail.Text += string.Format("{0};", this.GeneralConfigInfo.SmtpLogin);
                }

                // Only the OK result goes on. The subject must also be non-empty, while the body
                // may be empty.
                if (XtraDialog.Show(EmailControl, "Enviar Email", MessageBoxButtons.OK) == DialogResult.OK)
                {
                    var emails = EmailControl.textEmail.Text;
                    var asunto = EmailControl.textAsunto.Text;
                    var mensaje = EmailControl.textBody.Text;

                    if (!string.IsNullOrEmpty(emails) && !string.IsNullOrEmpty(asunto))
                    {
                        // Recipients, subject and body are copied out of the dialog here, so the
                        // worker does not read the control.
                        callback.RunMethod(new Thread(() => sendXMLtoMail(indexRow, emails, asunto, mensaje)));
                    }
                    else
                    {
                        MessageBox.Show("Ingrese un email válido", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("SendByMailBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }   
        }

        /// <summary>
        /// Evento de clic en el buttonEdit de los UUIDs
        /// </summary>
        /// <param name="sender">object sender.</param>
        /// <param name="e">EventArgs e.</param>
        private void UUIDsButtonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            // The filter mode is set before the box is refilled on purpose: assigning Text fires
            // UUIDTextBox_TextChanged, which stores the text in the list of the current mode, so
            // the reverse order would copy the UUID list into FilterRFC.
            FilterValuesLayoutControlItem.Text = "Lista de UUID";
            filter = TypeFilter.UUID;
            this.FilterValueTextBox.Text = this.FilterUUID;
            // Expands the filter panel and focuses the box, so the list can be typed at once.
            this.DataSplitContainerControl.Collapsed = false;
            this.FilterValueTextBox.Focus();
        }

        /// <summary>
        /// Evento de cambio de texto de UUIDs
        /// </summary>
        /// <param name="sender">object sender.</param>
        /// <param name="e">EventArgs e.</param>
        private void UUIDTextBox_TextChanged(object sender, EventArgs e)
        {
            // Every edit, including assignments from code such as Clear and the LOADUUIDS step,
            // lands in the list of the mode set by the last UUID or RFC button.
            switch (filter)
            {
                case TypeFilter.UUID:
                    this.FilterUUID = this.FilterValueTextBox.Text;
                    break;
                case TypeFilter.RFC:
                    this.FilterRFC = this.FilterValueTextBox.Text;
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Evento de clic en el buttonEdit de RFCs
        /// </summary>
        /// <param name="sender">object sender.</param>
        /// <param name="e">EventArgs e.</param>
        private void RFCbuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            // Same order as the UUID button: mode first, then text, so the RFC list is not written
            // into FilterUUID.
            FilterValuesLayoutControlItem.Text = "Lista de RFC";
            filter = TypeFilter.RFC;
            this.FilterValueTextBox.Text = this.FilterRFC;
            this.DataSplitContainerControl.Collapsed = false;
            this.FilterValueTextBox.Focus();
        }

        /// <summary>
        /// Evento para limpiar los UUIDs o RFCs
        /// </summary>
        /// <param name="sender">object sender.</param>
        /// <param name="e">EventArgs e.</param>
        private void clearSimpleButton_Click(object sender, EventArgs e)
        {
            // Clearing fires TextChanged, so only the list of the active mode is emptied; the
            // other list keeps its values.
            this.FilterValueTextBox.Clear();
        }

        /// <summary>
        /// Evento para ocultar el Panel de los UUIDs o RFCs
        /// </summary>
        /// <param name="sender">object sender.</param>
        /// <param name="e">EventArgs e.</param>
        private void HideSimpleButton_Click(object sender, EventArgs e)
        {
            // Only hides the panel; both lists keep their text and still apply to the next search.
            this.DataSplitContainerControl.Collapsed = true;
        }

        /// <summary>
        /// Splits a line list into values. Only \r\n separates entries and empty entries are
        /// dropped, so A\r\n\r\nB gives [A, B], while values joined by a bare \n stay one entry.
        /// Null or whitespace-only text gives an empty array. It is used for both UUID and RFC
        /// lists.
        /// </summary>
        private string[] getUUIDs(string UUIDs)
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(UUIDs))
                {
                    return UUIDs.Split(new string[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries);
                }
                return new string[] { };
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("getUUIDs: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Enviar XML por correo
        /// </summary>
        /// <param name="indexRow">Index de las filas</param>
        /// <param name="strEmails">Correos</param>
        /// <param name="asunto">Asunto</param>
        /// <param name="mensaje">Mensaje</param>
        private void sendXMLtoMail(int[] indexRow, string strEmails, string asunto, string mensaje)
        {
            try
            {
                // Collects the UUIDs of receipts whose data could not be read or whose mail
                // failed; they are reported to the user through the FINISHED step.
                List<string> listaNoSendUUIDs = new List<string>();
                this.callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN", MssgGral = "Por favor, espere un momento", MssgDet = "Obteniendo comprobates" }); 
                // Relative path, so it resolves under the process's current directory. It is wiped
                // first, so files from an earlier run are never attached.
                string dir = @"Temp/SendMailXML";

                if (Directory.Exists(dir))
                {
                    Directory.Delete(dir, true);
                }

                if (!Directory.Exists(dir))
                {
                    Directory.CreateDirectory(dir);
                }

                // An empty recipient string fails the whole run before any row is read.
                if (string.IsNullOrEmpty(strEmails))
                {
                    throw new Exception("No se ha configurado un correo administrador");
                }

                List<string> listaCorreos = new List<string>();
                // Recipients are split on semicolons, trimmed and stripped of blanks, so a@x;
                // ;b@y; gives [a@x, b@y]. This one list receives a message for each receipt.
                foreach (var cliente in strEmails.Split(';'))
                {
                    if (!string.IsNullOrWhiteSpace(cliente.Trim()))
                    {
                        listaCorreos.Add(cliente.Trim());
                    }
                }

                if (!string.IsNullOrEmpty(dir))
                {
                    // i runs over every checked handle, so the progress counts also include rows
                    // skipped for having no UUID.
                    for (int i = 0; i < indexRow.Length; i++)
                    {
                        CLS_ReportBAL reportBAL = new CLS_ReportBAL();   
                        // The value is read by row handle from the grid on the UI thread. Rows
                        // without a UUID are skipped silently.
                        int rowHandle = indexRow[i];
                        string UUID = Convert.ToString(this.Invoke((Func<object>)(() => this.EncabezadoGridView.GetRowCellValue(rowHandle, "UUIDSAT"))));
                        if (!string.IsNullOrWhiteSpace(UUID))
                        {
                            try
                            {
                                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Descargando comprobantes", MssgDet = $"Descargando XML {i + 1} de {indexRow.Length}" });

                                CLS_gMaestraSATFieldNames gMaestras = new CLS_gMaestraSATFieldNames();

                                // The loaded entity supplies the ID passed to the report below. If
                                // this lookup or GetXML throws, the outer catch lists the receipt
                                // as not sent, without mailing it.
                                this.gMaestraInfo = this.gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(UUID, gMaestras); 

                                gMaestraInfo.XML = this.gMaestraBAL.GetXML(UUID);

                                XmlDocument doc = new XmlDocument();
                                // A null XML makes Trim throw, and the per-row catch then lists
                                // the receipt as not sent.
                                string xml = gMaestraInfo.XML.Trim();

                                //Strip the useless spaces
                                xml = System.Text.RegularExpressions.Regex.Replace(xml, @">\s+<", "><");
                                // Each receipt gets {UUID}.xml in the fresh temporary folder.
                                string filePath = Path.Combine(dir, string.Format("{0}.xml", UUID));
                                StreamWriter sw = new StreamWriter(filePath);
                                sw.Write(xml);
                                sw.Close();


                                // If the report step fails, this stays empty. File.Exists on an
                                // empty path is false, so the mail then carries only the XML.
                                string PDFpath = string.Empty;

                                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Descargando comprobantes", MssgDet = $"Descargando PDF {i + 1} de {indexRow.Length}" });
                                try
                                {

                                    // The report definition is looked up by name for each receipt.
                                    // A missing one is thrown and swallowed by the empty catch
                                    // below, like any other PDF failure.
                                    CLS_ReportInfo reportInfo = (CLS_ReportInfo)reportBAL.GetReport("GetComprobantesSAT");

                                    if (reportInfo == null)
                                    {
                                        throw new Exception("No se ha encontrado el reporte.");
                                    }

                                    PDFpath = Path.Combine(dir, string.Format("{0}.PDF", UUID));
                                    // The .rpt file is located under the RPT folder of the current
                                    // directory, using the report's Id.
                                    string ReportPath = reportBAL.GetRPTFilePath(Path.Combine(Environment.CurrentDirectory, "RPT"), reportInfo.Id);

                                    // The report takes the receipt's entity ID, loaded above by
                                    // UUID, as its @gMaestraIds parameter, passed as a string.
                                    Hashtable htParameters = new Hashtable() { { "@gMaestraIds", this.gMaestraInfo.ID.ToString() } };

                                    // The report runs on the system connection string, not on the
                                    // project connection that the search set on gMaestraBAL.
                                    using (var report = CLS_Report.LoadRPT(ReportPath, htParameters, CONFIG.SystemConnectionString))
                                    {
                                        report.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, PDFpath);
                                    }
                                }
                                catch
                                {
                                }  
                                
                                
                                try
                                {
                                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Enviando comprobantes", MssgDet = $"Enviando {i + 1} de {indexRow.Length}" });

                                    // Only files that exist are attached, so a failed PDF leaves
                                    // just the XML.
                                    List<string> ListaAdjuntar = new List<string>();

                                    if (System.IO.File.Exists(filePath))
                                    {
                                        ListaAdjuntar.Add(filePath);
                                    }

                                    if (System.IO.File.Exists(PDFpath))
                                    {
                                        ListaAdjuntar.Add(PDFpath);
                                    }

                                    // Each receipt is sent as its own message to the whole
                                    // recipient list, using the configured server, port, login,
                                    // password and SSL setting.
                                    LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(this.GeneralConfigInfo.SmtpServer, this.GeneralConfigInfo.SmtpPort, this.GeneralConfigInfo.SmtpLogin, this.GeneralConfigInfo.SmtpPass, this.GeneralConfigInfo.SmtpLogin, $"InfoSAT", listaCorreos, asunto, mensaje, false, false, ListaAdjuntar, this.GeneralConfigInfo.SmtpSSL);
                                }
                                catch (Exception ex)
                                {
                                    // Send failures are collected for the final report, as are
                                    // receipts skipped for missing XML.
                                    listaNoSendUUIDs.Add(UUID);
                                    Console.WriteLine(ex.Message);
                                }
                            }
                            catch
                            {
                                // Reached when loading the entity, reading the XML or writing the
                                // file fails. The receipt is listed as not sent and the loop goes
                                // on to the next row.
                                listaNoSendUUIDs.Add(UUID);
                                Console.WriteLine($"El comprobate con UUID [{UUID}] no contiene XML. Algunas veces el SAT no devuelve el XML de las facturas. Favor de revisar en el portal de contribuyente del SAT: {UUID}");
                            }
                        }
                    }

                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor, espere un momento", MssgDet = "Eliminando archivos temporales" });
                    // A failure to delete the temporary folder is ignored, so it cannot turn a
                    // finished run into an error.
                    try
                    {
                        if (Directory.Exists(dir))
                        {
                            Directory.Delete(dir, true);
                        }
                    }
                    catch { }

                    // Obj carries the unsent list only when it has entries; CallBack_GralCallBack
                    // then shows that list instead of the success message.
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED", MssgGral = "Comprobantes Enviados Correctamente", Obj = (listaNoSendUUIDs.Count > 0 ? listaNoSendUUIDs : null) });
                }
                else
                {
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED", MssgGral = "No se encontró los comprobantes descargados" });
                }
            }
            catch (Exception ex)
            {
                // Any failure outside the per-row handling, such as preparing the folder or an
                // empty recipient string, ends the run through ERROR.
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("DownloadXMLBarButtonItem_ItemClick: {0}", ex.Message) });
            }
        }

        /// <summary>
        /// Exportar registros checados a un exel
        /// </summary>
        private void ExportToExcelSolsara(string path)
        {
            try
            {
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN", MssgGral = "Por favor, espere un momento", MssgDet = "Obteniendo información a exportar" });

                // Builds a flat table with one row for each detail line and the tax columns moved
                // to the end.
                DataTable tmpDataTableEncabezados = new DataTable();
                DataTable tmpDataTableredt = new DataTable();

                foreach (DataColumn col in dsAllTables.Tables[0].Columns)
                {
                    string columnName = col.ColumnName;
                    // Header columns whose names contain _Retenido or _Traslado are held aside in
                    // tmpDataTableredt, so they can be appended after the detail columns.
                    if (columnName.Contains("_Retenido") || columnName.Contains("_Traslado"))
                    {
                        tmpDataTableredt.Columns.Add(columnName, col.DataType);
                    }
                    else
                    {
                        tmpDataTableEncabezados.Columns.Add(columnName, col.DataType);
                    }

                }


                tmpDataTableEncabezados.Constraints.Clear();
                List<string> repetidos = new List<string>();
                // A detail column is added only when the header table lacks that name; a shared
                // name keeps one column, which the detail row fills later.
                foreach (DataColumn col in dsAllTables.Tables[1].Columns)
                {
                    string columnName = col.ColumnName;
                    if (!tmpDataTableEncabezados.Columns.Contains(columnName))
                    {
                        tmpDataTableEncabezados.Columns.Add(columnName, col.DataType);
                    }
                    else
                    {
                        repetidos.Add(columnName);
                    }
                }

                // Merge appends the held-aside tax columns after the detail ones. Header columns
                // UUIDSAT, Total and IVA_Traslado with detail columns UUIDSAT and Cantidad give
                // UUIDSAT, Total, Cantidad, IVA_Traslado.
                tmpDataTableEncabezados.Merge(tmpDataTableredt);

                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor, espere un momento", MssgDet = "Preparando Información" });


                // Each header row is repeated once for each of its child rows through
                // Relations[0]; a header without detail rows does not appear in the file.
                foreach (DataRow row1 in dsAllTables.Tables[0].Rows)
                {
                    foreach (DataRow row2 in row1.GetChildRows(dsAllTables.Relations[0]))
                    {
                        // The splash text is set again for every detail row.
                        callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor, espere un momento", MssgDet = "Uniendo Encabezado y detalle" });

                        DataRow newRow = tmpDataTableEncabezados.NewRow();

                        foreach (DataColumn col in row1.Table.Columns)
                        {
                            // Header values are copied by column name, so tax values still land in
                            // their moved columns.
                            newRow[col.ColumnName] = row1[col.ColumnName];
                        }

                        // Detail values are written second, so on a shared column name the detail
                        // value replaces the header value.
                        foreach (DataColumn col in row2.Table.Columns)
                        {
                            if (tmpDataTableEncabezados.Columns.Contains(col.ColumnName))
                            {
                                newRow[col.ColumnName] = row2[col.ColumnName];
                            }
                        }

                        tmpDataTableEncabezados.Rows.Add(newRow);
                    }
                }

                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor, espere un momento", MssgDet = "Exportando registros" });

                LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.Save2ExcelFile(tmpDataTableEncabezados, path);

                // FINISHED is fired without MssgGral, so the handler only hides the splash; the
                // outcome messages below come from this method itself.
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });

                if (File.Exists(path))
                {
                    try
                    {
                        // Tries to open the saved file; a failure only shows a message.
                        Process.Start(path);
                    }
                    catch
                    {
                        MessageBox.Show("El archivo no se pudo abrir." + Environment.NewLine + Environment.NewLine + "Path: " + path, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                else
                {
                    MessageBox.Show("El archivo no se pudo guardar." + Environment.NewLine + Environment.NewLine + "Path: " + path, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }

                // This message is shown whether or not the file could be saved or opened.
                MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            catch (Exception ex)
            {
                // A search that has not run leaves dsAllTables null, and the resulting exception
                // ends here as an ERROR step.
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("{0}", ex.Message) });
            }
        }

        /// <summary>
        /// Exportar registros checados a un exel
        /// </summary>
        private void ExportToExcel(string path)
        {
            try
            {
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN", MssgGral = "Por favor, espere un momento", MssgDet = "Obteniendo información a exportar" });

                // The header table's clone keeps its column order and types, but none of its rows.
                DataTable tmpDataTableEncabezados = dsAllTables.Tables[0].Clone();
                // Constraints copied with the clone, such as a key on the header, are removed
                // because each header is repeated once per detail row and would collide.
                tmpDataTableEncabezados.Constraints.Clear();

                List<string> repetidos = new List<string>();
                // Detail columns with a new name are appended after the header columns; shared
                // names reuse the header column.
                foreach (DataColumn col in dsAllTables.Tables[1].Columns)
                {
                    string columnName = col.ColumnName;
                    if (!tmpDataTableEncabezados.Columns.Contains(columnName))
                    {
                        tmpDataTableEncabezados.Columns.Add(columnName, col.DataType);
                    }
                    else
                    {
                        repetidos.Add(columnName);
                    }
                }


                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor, espere un momento", MssgDet = "Preparando Información" });


                // Same flattening as ExportToExcelSolsara: header values first, then detail values
                // overwrite shared names, and headers without detail rows are left out.
                foreach (DataRow row1 in dsAllTables.Tables[0].Rows)
                {
                    foreach (DataRow row2 in row1.GetChildRows(dsAllTables.Relations[0]))
                    {
                        callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor, espere un momento", MssgDet = "Uniendo Encabezado y detalle" });

                        DataRow newRow = tmpDataTableEncabezados.NewRow();

                        foreach (DataColumn col in row1.Table.Columns)
                        {
                            newRow[col.ColumnName] = row1[col.ColumnName];
                        }

                        foreach (DataColumn col in row2.Table.Columns)
                        {
                            if (tmpDataTableEncabezados.Columns.Contains(col.ColumnName))
                            {
                                newRow[col.ColumnName] = row2[col.ColumnName];
                            }
                        }

                        tmpDataTableEncabezados.Rows.Add(newRow);
                    }
                }

                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor, espere un momento", MssgDet = "Exportando registros" });

                LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.Save2ExcelFile(tmpDataTableEncabezados, path);

                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });


                if (File.Exists(path))
                {
                    try
                    {
                        Process.Start(path);
                    }
                    catch
                    {
                        MessageBox.Show("El archivo no se pudo abrir." + Environment.NewLine + Environment.NewLine + "Path: " + path, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                else
                {
                    MessageBox.Show("El archivo no se pudo guardar." + Environment.NewLine + Environment.NewLine + "Path: " + path, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }

                MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            catch (Exception ex)
            {
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("{0}", ex.Message) });
            }
        }

        /// <summary>
        /// Join off two datatable's columns by coloum name.
        /// </summary>
        /// <param name="baseTable">First your table.</param>
        /// <param name="additionalTables">Other tables to merge into first table.</param>
        /// <returns>Initial table with additional tables joined by coloum name..</returns>
        public static DataTable MergeTables(DataTable baseTable, params DataTable[] additionalTables)
        {
            // Folds the extra tables into the base one at a time, each step producing a new table
            // through AddTable. With no extra tables, the base table itself is returned.
            DataTable finalTable = baseTable;
            foreach (DataTable table in additionalTables)
            {
                // Constraints on each extra table are cleared first, which changes the caller's
                // table, so AddTable can remove its duplicate columns without a key blocking the
                // removal.
                table.Constraints.Clear();
                finalTable = AddTable(finalTable, table);
            }
            return finalTable;
        }


        public static DataTable AddTable(DataTable baseTable, DataTable additionalTable)
        {
            // The result starts as the base schema with no rows; the base table is not changed.
            var resultTable = baseTable.Clone();
            var repetidos = new List<string>();
            foreach (DataColumn col in additionalTable.Columns)
            {
                string columnName = col.ColumnName;
                // Names that already exist are collected here and then removed from
                // additionalTable itself, so the caller's table loses those columns.
                if (!resultTable.Columns.Contains(columnName))
                {
                    resultTable.Columns.Add(columnName, col.DataType);
                }
                else
                {
                    repetidos.Add(columnName);
                }
            }

            foreach (var repetido in repetidos)
            {
                // Removing the duplicates makes each extra row's ItemArray line up with the
                // columns appended to the result.
                additionalTable.Columns.Remove(repetido);
            }

            // let's get the row collections
            var rows = baseTable.AsEnumerable();
            // Rows are paired by position, not by key, and Zip stops at the shorter table: 3 base
            // rows and 2 extra rows give 2 result rows, each holding the base values followed by
            // the extra values.
            var additionalRows = additionalTable.AsEnumerable();

            // You can directly zip rows together now
            foreach (var rowData in rows.Zip(additionalRows, (r1, r2) => r1.ItemArray.Concat(r2.ItemArray).ToArray()))
            {
                resultTable.Rows.Add(rowData);
            }

            return resultTable;
        }

        /// <summary>
        /// Cargar archivo.
        /// </summary>
        /// <param name="path">Path del archivo</param>
        private void LoadFile(string path)
        {
            try
            {
                // BEGIN collapses the filter panel and shows the splash; LOADUUIDS later reopens
                // the panel with the loaded text.
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });

                int index = 1;

                // The extension check ignores case. Anything other than ".txt" is read as
                // Excel.
                if (string.Equals(new FileInfo(path).Extension, ".txt", StringComparison.OrdinalIgnoreCase))
                {
                    // Each non-blank line is kept and followed by Environment.NewLine, which
                    // getUUIDs later splits on, so the file's blank lines disappear.
                    StreamReader file = new StreamReader(path);
                    string uuids = string.Empty;
                    string line;
                    while ((line = file.ReadLine()) != null)
                    {
                        callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = $"Procesando archivos...{index} ", MssgDet = new FileInfo(path).Name });

                        if (!string.IsNullOrWhiteSpace(line))
                        {
                            uuids += string.Format("{0}{1}", line, Environment.NewLine);
                        }
                    }
                    file.Close();
                    // The handler puts this text into FilterValueTextBox, so it is stored in
                    // whichever list, UUID or RFC, is the current filter mode.
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADUUIDS", StrValue = uuids });
                }
                else
                {
                    // Only the first column of the first returned table is read, one value per
                    // row; blank cells give empty lines, which getUUIDs drops.
                    var excelData = LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.GetExcelData(path);
                    // A null or empty result sends no LOADUUIDS, so the box keeps its previous
                    // text.
                    if (excelData != null && excelData.Tables.Count > 0)
                    {
                        string uuids = string.Empty;

                        foreach (DataRow row in excelData.Tables[0].Rows)
                        {
                            uuids += string.Format("{0}{1}", row[0], Environment.NewLine);
                        }

                        callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADUUIDS", StrValue = uuids });
                    }
                }

                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            }
            catch (Exception ex)
            {
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("TextToRow: {0}", ex.Message) });
            }
        }

        /// <summary>
        /// Método para cargar proyectos en GrindLookUp.
        /// </summary>
        private void loadProjectsOnGrid()
        {
            try
            {
                DataTable projects = new DataTable();
                // Only a non-empty list is bound. Otherwise the selector stays empty, and a
                // multi-company search fails when converting the empty selection to a project
                // number.
                projects = Proyectos.GetProjectsCorpByUser();
                if (projects != null && projects.Rows.Count > 0)
                {
                    ProjectsGridLookUpEdit.Properties.DataSource = projects;
                    ProjectsGridLookUpEdit.Properties.DisplayMember = "Proyecto";
                    // ValueMember Id makes EditValue the project's Id, which
                    // SearchSimpleButton_Click converts to the project number.
                    ProjectsGridLookUpEdit.Properties.ValueMember = "Id";
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("LoadProjectsOnGrid: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Cargar informacion inicial
        /// </summary>
        private void loadConfig()
        {
            try
            {
                // TypeData is read only here, so changing it after load does not retitle the form
                // or change the date types.
                this.Text = this.TypeData == TypeCFDI.ComplementosDePago ? "Complementos de Pagos Importados SAT" : "Facturas Importadas SAT";

                FormNameBarStaticItem.Caption = this.Name;
                ProgramMessageBarStaticItem.Caption = CONFIG.ProjectName;

                Proyectos = new CLS_Proyectos();
                // Multiempresa is likewise read once here, to fill and show the project selector
                // or to hide it.
                if (this.Multiempresa)
                {
                    loadProjectsOnGrid();
                    this.ProjectsLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always;
                }
                else
                {
                    this.ProjectsLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
                }

                // The callback and splash are created before any background action can start,
                // since every such action goes through them.
                this.callback = new CLS_BackgroundCallBack();
                this.callback.GralCallBack += this.CallBack_GralCallBack;
        
                this.loadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.WaitAnimation);

                // The default range runs from the first day of the current month to the current
                // moment; a form opened on the 17th covers the 1st through the 17th.
                StartDateDateEdit.DateTime = new DateTime(DateTime.Now.Year, DateTime.Now.Month, 1);
                EndDateDateEdit.DateTime = DateTime.Now;

                this.gMaestraBAL = new CLS_gMaestraSAT_BAL();

                // The date types are added here because the designer leaves the list empty; index
                // 0 then selects Facturación.
                DateTypeComboBoxEdit.Properties.Items.Add("Facturación");
                DateTypeComboBoxEdit.Properties.Items.Add("Timbrado");
                if (this.TypeData == TypeCFDI.ComplementosDePago)
                {
                    // The third date type exists only for payment complements.
                    DateTypeComboBoxEdit.Properties.Items.Add("Pago");
                }
                DateTypeComboBoxEdit.SelectedIndex = 0;

                // A project code in this list swaps the standard Excel button for the alternative
                // export; every other project sees only the standard one. The check uses ProjectID
                // as it stands at load, before any selection in multi-company mode.
                List<string> ListProjectsCloseXML = new List<string>() { "233440" };
                if (this.isSpecialProject(ListProjectsCloseXML))
                {
                    // Links[0] is the button's single link, in the Herramientas group.
                    this.ExportExcelBarButtonItem.Links[0].Visible = false;
                    this.ExportExcelSolsaraBarButtonItem.Links[0].Visible = true;
                }
                else
                {
                    this.ExportExcelSolsaraBarButtonItem.Links[0].Visible = false;
                }

                this.GeneralConfigInfo = new CLS_EstuderConfigurationInfo();
                this.GeneralConfigBAL = new CLS_ClientConfiguration();
                // The empty configuration object is replaced by the one GetConfig returns, which
                // the mail action reads.
                this.GeneralConfigInfo = this.GeneralConfigBAL.GetConfig();                
            }
            catch (Exception exc)
            {
                // Wrapped with the method name and rethrown for the Load handler to show.
                throw new Exception(string.Format("loadConfig: {0}", exc.Message));
            }
        }

        /// <summary>
        /// Obtener los totales
        /// </summary>
        private void getInvoices(DateTime startDate, DateTime endDate, string origin, string typeDate, string UUIDs, string RFCs, int idProject)
        {
            try
            {
                string InFilter = string.Empty;
                // The list becomes a quoted, comma-separated value: each entry has its single
                // quotes doubled, is wrapped in quotes and joined to the others with commas, and
                // then every space is removed. A1\r\nB'2 gives 'A1','B''2', and A 1 gives 'A1'.
                if (!string.IsNullOrWhiteSpace(UUIDs))
                {
                    InFilter = string.Format("'{0}'", string.Join("','", getUUIDs(UUIDs).Select(value => value.Replace("'", "''"))));
                    InFilter = InFilter.Replace(" ", "");
                }

                string InFilterRFC = string.Empty;
                if (!string.IsNullOrWhiteSpace(RFCs))
                {
                    // RFCs go through the same split, escaping and space removal, using getUUIDs
                    // as a general line splitter.
                    InFilterRFC = string.Format("'{0}'", string.Join("','", getUUIDs(RFCs).Select(value => value.Replace("'", "''"))));
                    InFilterRFC = InFilterRFC.Replace(" ", "");
                }

                // The lists are formatted before BEGIN, so a failure there reaches ERROR without
                // the splash having been shown.
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor, espere un momento...", MssgDet = "Obteniendo comprobantes" });


                // The connection string is looked up for the chosen project, and a new gMaestraBAL
                // bound to it is kept in the field, so the XML view and the mail action use the
                // same project afterwards.
                string connectionString = Proyectos.GetConnectionStringOfProject(idProject);

                this.gMaestraBAL = new CLS_gMaestraSAT_BAL();
                gMaestraBAL.ConnectionString = connectionString;



                // Kept in dsAllTables for the exports; a UUID or RFC filter left empty is passed
                // on as an empty string.
                dsAllTables = gMaestraBAL.ObtenerComprobatesSAT(startDate, endDate, origin, typeDate, InFilter, InFilterRFC, TypeData == TypeCFDI.Facturas ? "FACTURAS" : "PAGOS");

                // Only the header table is sent to the grid. It stays inside dsAllTables, and the
                // designer's detail level expects a relation named Detalles.
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "UPDATETABLE", TableValue = dsAllTables.Tables[0] });

                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED", MssgGral = "Proceso finalizado correctamente" });
            }
            catch (Exception ex)
            {
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("getInvoices: {0}", ex.Message) });
            }
        }

        private bool isSpecialProject(List<string> lista)
        {
            // Compares ProjectID with each listed code exactly and with case; an empty list gives
            // false.
            foreach (var item in lista)
            {
                if (ProjectID == item) { return true; }
            }

            return false;
        }

        /// <summary>
        /// Eventos de params recibidos.
        /// </summary>
        /// <param name="sender">object sender.</param>
        /// <param name="e">CLS_BackgroundResponse e.</param>
        private void CallBack_GralCallBack(Object sender, CLS_BackgroundResponse e)
        {

            try
            {
                // Dispatches on StepCustom; an unknown step does nothing.
                switch (e.Response.StepCustom)
                {
                    case "BEGIN":
                        // BEGIN turns off bEnableEvents, which the XML view checks, and collapses
                        // the filter panel while the work runs.
                        bEnableEvents = false;
                        Cursor = Cursors.WaitCursor;

                        loadingSplash.Show();
                        loadingSplash.SetCaption(e.Response.MssgGral);
                        loadingSplash.SetDescription(e.Response.MssgDet);

                        this.DataSplitContainerControl.Collapsed = true;
                        break;
                    case "SHOWSPLASH":
                        loadingSplash.SetCaption(e.Response.MssgGral);
                        loadingSplash.SetDescription(e.Response.MssgDet);
                        break;
                    case "UPDATETABLE":
                        if (e.Response.TableValue == null) break;
                        // Checkbox row selection is turned on when the first result arrives, which
                        // makes GetSelectedRows return the checked rows for the downloads and the
                        // mail.
                        this.EncabezadoGridView.OptionsSelection.MultiSelect = true;
                        this.EncabezadoGridView.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CheckBoxRowSelect;
                        this.EncabezadoGridControl.DataSource = e.Response.TableValue;
                        this.EncabezadoGridControl.RefreshDataSource();
                        this.EncabezadoGridView.BestFitColumns();

                        this.DetalleGridView.OptionsView.ColumnAutoWidth = false;
                        this.DetalleGridView.BestFitColumns();

                        // Every double column gets currency format and a footer sum, made visible
                        // by the designer's ShowFooter setting. Detail views get the same
                        // treatment when a master row is expanded.
                        foreach (GridColumn col in this.EncabezadoGridView.Columns)
                        {
                            if (col.ColumnType == typeof(System.Double))
                            {
                                col.DisplayFormat.FormatType = FormatType.Custom;
                                col.DisplayFormat.FormatString = "C2";
                                col.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum;
                                col.SummaryItem.DisplayFormat = "{0:C}";
                            }
                        }
                        break;
                    case "ERROR":
                        // ERROR and FINISHED both restore events, cursor and splash; the
                        // background methods end by firing one of them.
                        bEnableEvents = true;
                        Cursor = Cursors.Default;
                        loadingSplash.Hide();
                        MessageBox.Show(e.Response.MssgError, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "LOADUUIDS":
                        // Assigning the text fires UUIDTextBox_TextChanged, which stores it in the
                        // list of the current filter mode.
                        FilterValueTextBox.Text = e.Response.StrValue;
                        this.DataSplitContainerControl.Collapsed = false;
                        break;
                    case "FINISHED":
                        bEnableEvents = true;
                        Cursor = Cursors.Default;
                        loadingSplash.Hide();

                        // A non-empty Obj is the list of unsent UUIDs from the mail run, shown one
                        // per line in its own dialog.
                        if (e.Response.Obj != null)
                        {
                            List<string> uuids = (List<string>)e.Response.Obj;
                            if (uuids.Count > 0)
                            {
                                ResultMailControl countrol = new ResultMailControl();
                                countrol.Size = new System.Drawing.Size(300, 300);
                                countrol.textBody.Text = string.Join(Environment.NewLine, uuids.ToArray());
                                XtraDialog.Show(countrol, "Enviar Email", MessageBoxButtons.OK);
                            }
                        }

                        // The success message is left out when a list was shown, and steps fired
                        // without MssgGral show no message at all.
                        if (!string.IsNullOrWhiteSpace(e.Response.MssgGral) && e.Response.Obj == null)
                        {
                            MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                        break;
                }
            }
            catch (Exception exc)
            {
                MessageBox.Show(string.Format("CallBack_GralCallBack: {0}", exc.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void OriginComboBoxEdit_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        private void DateTypeComboBoxEdit_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        private void FileUploadBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // Both .txt and .xls files are offered, with .txt as the default; LoadFile reads
                // any extension other than .txt as Excel.
                string FilePath = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_FileAccess.PerformOpenFileDialog("Cargar archivos", "Archivo txt (*.txt)|*.txt|Archivo Excel (*.xls)|*.xls", ".txt");

                // A cancelled dialog gives an empty path and nothing runs; any exception in this
                // handler is dropped without a message.
                if (!string.IsNullOrWhiteSpace(FilePath))
                {
                    callback.RunMethod(new Thread(() => LoadFile(FilePath)));
                }
            }
            catch { }
        }

        private void EncabezadoGridView_MasterRowExpanded(object sender, CustomMasterRowEventArgs e)
        {
            try
            {
                // GetDetailView returns the view shown for this expanded row. The formatting that
                // UPDATETABLE applies to the master columns does not reach it, so it is applied
                // here on each expansion.
                GridView view = (GridView)((GridView)sender).GetDetailView(e.RowHandle, e.RelationIndex);

                foreach (GridColumn col in view.Columns)
                {
                    if (col.ColumnType == typeof(System.Double))
                    {
                        col.DisplayFormat.FormatType = FormatType.Custom;
                        col.DisplayFormat.FormatString = "C2";
                        col.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum;
                        col.SummaryItem.DisplayFormat = "{0:C}";
                    }
                }
                
                // Columns are fitted after formatting, so the widths account for the currency
                // text.
                view.BestFitColumns();
            }
            catch(Exception ex) 
            {
                // Errors are only written to the console, so a failure leaves the detail
                // unformatted without any message.
                Console.WriteLine(ex.Message);
            }
        }
    }
}
