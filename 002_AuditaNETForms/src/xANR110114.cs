/*
 * Loads one month of comprobantes from the stored procedure usp_RPT_AUDITANET_AUDITORIA3 into a
 * read-only grid and compares each row's EstatusSAT with its EstatusEmpresa. On Load the form
 * reads the general configuration, presets the current year and month, attaches a check-mark
 * selection to gridView1 and builds the quoted origin list in OrigenLabelControl; the search
 * button then passes the year, month, date mode and that list to the query. getData masks RFC and
 * RazonSocial with "*****" for origins the user may not see, and the viewer, report and download
 * handlers refuse rows that carry that mask. Row colours, the five summary counts and the
 * radio-group filters all classify rows by the same two status columns. Each handler is guarded by
 * the inherited bEnableEvents flag, which is cleared while the handler runs and restored in its
 * finally block.
 */
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraSplashScreen;
using LORVAVEX.EVRERA.Classes;
using System;
using System.Collections;
using System.Data;
using System.Drawing;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace AuditaNET.Forms
{
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
    using LORVAVEX.EVRERA.DataAccess;
    using static LORVAVEX.EVRERA.GLOBAL;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
    using LORVAVEX.MINETRA.WinForms;
    using LORVAVEX.MINETRA.WinForms.eBook;
    using LORVAVEX.MINETRA.WinForms.Common;
    using LORVAVEX.MINETRA.WinForms.Common.Classes;
    using DevExpress.XtraBars;
    using System.Data.Common;

    /// <summary>
    /// Formulario xANR110114.
    /// </summary>
    public partial class xANR110114 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL m_gMaestraBAL;
        /// <summary>
        /// Check-mark selection over gridView1, created in Load. The XML, report and download
        /// handlers read the checked rows from it by index and clear it in their finally blocks, so
        /// it must exist before any of them runs.
        /// </summary>
        GridCheckMarksSelection TempGridCheckMarkSelection;
        /// <summary>
        /// General configuration read once in Load. getData reads its TipoFecha to choose between
        /// stamping date and issue date, so a search relies on Load having set it.
        /// </summary>
        CLS_GeneralConfig_Info GeneralConfigInfo;

        public xANR110114()
        {
            InitializeComponent();
        }

        public int SesionId { get; set; }

        public bool m_IsCancelledVisible { get; set; }
        /// <summary>
        /// Actualiza el año y el mes de la fecha actual en las cajas de texto.
        /// </summary>
        void loadActualDate()
        {
            // The spin edit starts at 0 in the designer, which getData would reject as below 2011,
            // so the current year is written here.
            AnioSpinEdit.EditValue = DateTime.Now.Year;
            // The month index is zero-based over the Enero..Diciembre items, so for March 3 - 1 =
            // 2 selects "Marzo".
            MonthComboBoxEdit.SelectedIndex = DateTime.Now.Month - 1;
            // Load restores bEnableEvents to true in its finally block after this method returns,
            // whatever value is left here.
            bEnableEvents = true;
            bEnableEvents = false;
        }


        /// <summary>
        /// Validates the year and month, runs the audit query, binds the resulting table to the
        /// grid, masks restricted origins and refreshes the summary counts. Exceptions propagate to
        /// SearchSimpleButton_Click, which shows them.
        /// </summary>
        void getData()
        {

            // Years up to 2010 are rejected: 2010 throws and 2011 passes.
            if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
                throw new Exception("Debe establecer un año superior al 2010");

            if (string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))
                throw new Exception("Debe establecer un mes");

            string mes = MonthComboBoxEdit.SelectedItem.ToString();

            int anio = Convert.ToInt32(AnioSpinEdit.EditValue);
            splashScreenManager1.SetWaitFormDescription("Obteniendo los datos de comprobantes...");

            // @MES is the one-based month, so SelectedIndex 0 gives 1. @PORFECHATIMBRADO is 1 only
            // when TipoFecha is exactly "Fecha de Timbrado" and 0 otherwise. @ORIGEN is the
            // quoted, comma-separated list built by LoadUserPermissions.
            System.Collections.Hashtable ht = new System.Collections.Hashtable();
            ht.Add("@ANIO", anio);
            ht.Add("@MES", MonthComboBoxEdit.SelectedIndex + 1);
            ht.Add("@PORFECHATIMBRADO", GeneralConfigInfo.TipoFecha == "Fecha de Timbrado" ? 1 : 0);
            ht.Add("@ORIGEN", OrigenLabelControl.Text);
            DataTable dTable = SqlHelper.GetTableFromStoredProcedure("usp_RPT_AUDITANET_AUDITORIA3", ht, CONFIG.SystemConnectionString);


            gridControl1.DataSource = dTable;

            CLS_PermissionBAL permission = new CLS_PermissionBAL();
            CLS_PERMISOS ClientesPermission = permission.GetUserPermissionsOverAuditaNet();
            // A null permission object skips the masking and also skips GetTotals below, so the
            // counters keep their earlier text.
            if (ClientesPermission != null)
            {
                // The row loop runs only when at least one of the three flags is false. Flag 0
                // covers "Clientes", flag 1 "Proveedores" and flag 2 "Recibos de Nómina".
                if (!ClientesPermission[0] || !ClientesPermission[1] || !ClientesPermission[2])
                {
                    foreach (DataRow oDr in dTable.Rows)
                    {
                        string Origen = oDr["Origen"].ToString();

                        if (!ClientesPermission[0] && Origen == "Clientes")
                        {
                            // "*****" is the marker that the viewer, report and download handlers
                            // test to refuse a row, so the same text must be used here and there.
                            oDr["RFC"] = "*****";
                            oDr["RazonSocial"] = "*****";
                        }
                        if (!ClientesPermission[1] && Origen == "Proveedores")
                        {
                            oDr["RFC"] = "*****";
                            oDr["RazonSocial"] = "*****";
                        }
                        if (!ClientesPermission[2] && Origen == "Recibos de Nómina")
                        {
                            oDr["RFC"] = "*****";
                            oDr["RazonSocial"] = "*****";
                        }
                    }
                }
            }
            // Counts are refreshed only if at least one origin flag is true. With all three false,
            // the labels keep their previous values, which is "0" at first.
            if (ClientesPermission != null && (ClientesPermission[0] || ClientesPermission[1] || ClientesPermission[2]))
                GetTotals();

        }

        /// <summary>
        /// Wraps the layout text as UTF-8 bytes in a MemoryStream, positions it at the start, and
        /// lets the view restore its layout from it.
        /// </summary>
        private void restoreFromStream(string resource, DevExpress.XtraGrid.Views.Grid.GridView view)
        {
            Stream stream = new MemoryStream(Encoding.UTF8.GetBytes(resource));
                stream.Seek(0, SeekOrigin.Begin);
                view.RestoreLayoutFromStream(stream);
        }

       

        private void GetTotals()
        {
            // Counts come from the bound DataTable itself, not from the filtered view, so the
            // numbers do not change when the radio filter changes. Each Compute counts non-null
            // uuid values, and a DBNull result leaves that label unchanged.
            DataTable oDtTemp = (DataTable)gridControl1.DataSource;
            object sumObject;
            // A comparison with a null status is not true, so a row missing either status is not
            // counted as correct. For example, SAT "A" with company "A" counts here, SAT "A" with
            // company null counts only in the next query, and SAT "A" with company "B" counts only
            // in the fourth.
            sumObject = oDtTemp.Compute("count(uuid)", "EstatusSAT = EstatusEmpresa");
            if (sumObject != null && sumObject != DBNull.Value)
                CorrectoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(sumObject));

            sumObject = oDtTemp.Compute("Count(uuid)", "EstatusSAT is not null and EstatusEmpresa is null");
            if (sumObject != null && sumObject != DBNull.Value)
                SoloSATlabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(sumObject));

            sumObject = oDtTemp.Compute("Count(uuid)", "EstatusSAT is null and EstatusEmpresa is not null");
            if (sumObject != null && sumObject != DBNull.Value)
                SoloEmpresalabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(sumObject));

            sumObject = oDtTemp.Compute("Count(uuid)", "EstatusSAT is not null and EstatusEmpresa is not null and EstatusSAT <> EstatusEmpresa");
            if (sumObject != null && sumObject != DBNull.Value)
                DiferenteslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(sumObject));

            // The empty filter counts every row that has a uuid.
            sumObject = oDtTemp.Compute("Count(uuid)", "");
            if (sumObject != null && sumObject != DBNull.Value)
                TodoslabelControl.Text = string.Format("{0:N0}", Convert.ToInt32(sumObject));
        }

        void LoadUserPermissions()
        {
            try
            {
                CLS_PermissionBAL permission = new CLS_PermissionBAL();
                CLS_PERMISOS ClientesPermission = permission.GetUserPermissionsOverAuditaNet();
                if (ClientesPermission != null)
                {
                    OrigenLabelControl.Text +=  OrigenLabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'";
                    OrigenLabelControl.Text +=  OrigenLabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'";
                    OrigenLabelControl.Text +=  OrigenLabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                }
            }
            catch (Exception ex)
            {
                // A failure is reported and swallowed, leaving the origin list as far as it was
                // built.
                MessageBox.Show(string.Format("LoadUserPermissions: {0}", ex.Message));
            }
        }

        #region Eventos

        /// <summary>
        /// Evento Load.
        /// </summary>
        private void xANR110012_Load(object sender, EventArgs e)
        {
            // Existe para saber si el evento actual
            // fue activado por el usuario.
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {

                    FormNameBarStaticItem.Caption = Name;
                    this.SetProgramMessage("Cargando información");

                    CLS_GeneralConfig_BAL bConfig = new CLS_GeneralConfig_BAL();
                    // Configuration is loaded first because getData reads
                    // GeneralConfigInfo.TipoFecha.
                    GeneralConfigInfo = bConfig.GetGeneralConfigInfo();

                    loadActualDate();
                    // The check-mark selection is attached here, before any ribbon button can read
                    // the checked rows.
                    TempGridCheckMarkSelection = new GridCheckMarksSelection(gridView1);



                    LoadUserPermissions();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información",
                                                MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    // Re-enabling the flag in finally lets later handlers run even if loading
                    // failed, and it also replaces the false value left by loadActualDate.
                    bEnableEvents = true;

                    this.SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// Evento Click del botón SearchSimpleButton.
        /// </summary>
        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;



                try
                {
                    ResumenradioGroup.SelectedIndex = 4;
                    // Mostrar splash
                    if (!splashScreenManager1.IsSplashFormVisible)
                        splashScreenManager1.ShowWaitForm();
                    splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                    splashScreenManager1.SetWaitFormDescription("Recuperando información de los comprobantes.");


                    // Pumps pending messages so the wait form paints before the blocking query in
                    // getData.
                    Application.DoEvents();

                    getData();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información",
                                                MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    // The wait form is closed whether getData succeeded or threw.
                    if (splashScreenManager1.IsSplashFormVisible)
                        splashScreenManager1.CloseWaitForm();
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Evento Click del botón SearchbarButtonItem.
        /// </summary>
        private void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (gridView1.IsFindPanelVisible)
                gridView1.HideFindPanel();
            else
                gridView1.ShowFindPanel();
        }

        /// <summary>
        /// Evento Click del botón PrintPreviewbarButtonItem.
        /// </summary>
        private void PrintPreviewbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            gridView1.ShowPrintPreview();
        }

        /// <summary>
        /// Evento Click del botón ExcelbarButtonItem.
        /// </summary>
        private void ExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {

            CLS_Excel.ExportAndOpenExcelFile(gridControl1);
        }

        /// <summary>
        /// Evento Click del botón RPTbarButtonItem.
        /// </summary>
        private void RPTbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    // At least one row must be checked; with none, only the cleanup in finally
                    // runs.
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        string origen = null;
                        // This first pass validates every checked row. Any masked row, or any row
                        // whose Origen differs from the first one ignoring case, aborts the whole
                        // report. A return here still runs the finally block, which clears the
                        // checks and restores bEnableEvents.
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            DataRowView item = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);
                            if (item["RFC"].ToString() == "*****")
                            {
                                MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                return;
                            }
                            if (string.IsNullOrEmpty(origen))
                                origen = item["Origen"].ToString();
                            else
                            if (string.Compare(origen, item["Origen"].ToString(), true) != 0)
                            {
                                MessageBox.Show("Unicamente debe seleccionar comprobantes del mismo origen.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                return;
                            }

                        }

                        CLS_ReportBAL report = new CLS_ReportBAL();
                        CLS_gMaestraInfo gMaestraInfo = null;
                        CLS_ReportInfo reportInfo = null;
                        // The book and report are chosen from the first checked row only. A
                        // non-empty EstatusSAT reads the SAT master and any other value reads the
                        // company master. An Origen of "Recibos de Nómina" picks the payroll
                        // report, for example GetRecibosSAT rather than GetComprobantesSAT.
                        DataRowView row = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0);
                        if (!string.IsNullOrEmpty(row["EstatusSAT"].ToString()))
                        {
                            CLS_gMaestraSAT_BAL gMaestraSATBAL = new CLS_gMaestraSAT_BAL();
                            gMaestraInfo = gMaestraSATBAL.GetEntityObjects(Convert.ToInt32(row["IdgMaestra"]));
                            if (string.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                reportInfo = report.GetReport("GetRecibosSAT");
                            else
                                reportInfo = report.GetReport("GetComprobantesSAT");
                        }
                        else
                        {
                            CLS_gMaestraBAL gMaestraBAL = new CLS_gMaestraBAL();
                            gMaestraInfo = gMaestraBAL.GetEntityObjects(Convert.ToInt32(row["IdgMaestra"]));
                            if (string.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                reportInfo = report.GetReport("GetRecibos");
                            else
                                reportInfo = report.GetReport("GetComprobantes");


                        }
                        // A report name that is not found surfaces as an exception, which the
                        // catch below shows.
                        if (reportInfo == null)
                            throw new Exception("No se ha encontrado el reporte.");
                        ArrayList values = new ArrayList();
                        string idgMaestra = string.Empty;
                        // All checked IdgMaestra values are joined into one comma-separated
                        // string, passed as the single report value. For example, rows 5, 9 and 12
                        // give "5,9,12".
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {

                            DataRowView item = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);
                            idgMaestra = string.IsNullOrEmpty(idgMaestra) ? item["IdgMaestra"].ToString() : string.Format("{0},{1}", idgMaestra, item["IdgMaestra"].ToString());

                        }
                        values.Add(idgMaestra);


                        CLS_QRCodeBAL qrCodeBAL = new CLS_QRCodeBAL();
                        CLS_gComprobanteInfo gComprobante = new CLS_gComprobanteInfo();
                        gComprobante = (new CLS_gComproanteSAT_BAL()).GetEntityObject(gMaestraInfo.ID);

                        // A QR code is built only for the first row's ID, before the report runs.
                        // It is removed again after PerformReport returns. It is stored under the SAT
                        // book's key (99), as the other SAT master windows store it.
                        if (gComprobante != null)
                            qrCodeBAL.BuildAndInsertQRCode(99, gMaestraInfo.ID, gMaestraInfo.Total, gMaestraInfo.TipoDeCambio, gMaestraInfo.VersionCFDI, gComprobante.SelloCFD, gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor, gMaestraInfo.uuid, 2);

                            CLS_Report cReport = new CLS_Report()
                        {
                            connectionString = CONFIG.SystemConnectionString
                        };
                        cReport.PerformReport(reportInfo.Id, values, 0);

                        qrCodeBAL.DeleteQRCode(99, gMaestraInfo.ID);
                        
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información",
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    // Checks are cleared after every attempt, including aborted ones, so rows must
                    // be checked again for the next action.
                    TempGridCheckMarkSelection.ClearSelection();

                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Evento Click del botón VewXmlbarButtonItem.
        /// </summary>
        private void VewXmlbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    // Only the first checked row is shown, even when several are checked.
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        CLS_gMaestraInfo oInfo = null;
                        DataRowView row = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0);
                        if (row["RFC"].ToString() != "*****")
                        {
                            // A non-empty EstatusSAT reads the master record from the SAT book;
                            // any other value reads it from the company book.
                            if (!string.IsNullOrEmpty(row["EstatusSAT"].ToString()))
                            {
                                CLS_gMaestraSAT_BAL gMaestraSATBAL = new CLS_gMaestraSAT_BAL();
                                oInfo = gMaestraSATBAL.GetEntityObjects(Convert.ToInt32(row["IdgMaestra"]));
                                // A standard UUID text is 36 characters long. Only a longer
                                // identifier triggers a separate GetGenericXML fetch; otherwise
                                // XML stays as GetEntityObjects returned it.
                                if (oInfo != null && oInfo.uuid.Length > 36)
                                    oInfo.XML = gMaestraSATBAL.GetGenericXML(oInfo.uuid);
                            }
                            else
                            {
                                CLS_gMaestraBAL gMaestraBAL = new CLS_gMaestraBAL();
                                oInfo = gMaestraBAL.GetEntityObjects(Convert.ToInt32(row["IdgMaestra"]));
                                if (oInfo != null && oInfo.uuid.Length > 36)
                                    oInfo.XML = gMaestraBAL.GetGenericXML(oInfo.uuid);
                            }
                            // The viewer dialog is modal and is disposed by the using block when
                            // it closes.
                            if (oInfo != null)
                                using (xANV100010 frmParametro = new xANV100010())
                                {
                                    frmParametro.gMaestraInfo = oInfo;
                                    frmParametro.ShowDialog();
                                }
                        }
                        else
                            MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información",
                                                MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        private void gridView1_RowCellStyle(object sender, RowCellStyleEventArgs e)
        {

        }

        private void gridView1_RowStyle(object sender, RowStyleEventArgs e)
        {
            // Any error while reading a cell is swallowed, so painting continues with the default
            // colours.
            try
            {
                // Negative row handles are group rows, which keep the default style.
                if (e.RowHandle >= 0)
                {
                    // Colours match the legend panels beside the radio group. LightSkyBlue means a
                    // blank SAT status (company only), SpringGreen a blank company status (SAT
                    // only), and Silver means both exist but differ ignoring case. Matching rows
                    // keep the default white. A DBNull cell becomes an empty string here, so null
                    // and blank are treated alike.
                    if (string.IsNullOrEmpty(gridView1.GetRowCellValue(e.RowHandle, EstatusSATgridColumn).ToString().Trim()))
                        e.Appearance.BackColor = Color.LightSkyBlue;
                    else if (string.IsNullOrEmpty(gridView1.GetRowCellValue(e.RowHandle, EstatusEmpresagridColumn).ToString().Trim()))
                            e.Appearance.BackColor = Color.SpringGreen;
                    else if (string.Compare(gridView1.GetRowCellValue(e.RowHandle, EstatusEmpresagridColumn).ToString(), gridView1.GetRowCellValue(e.RowHandle, EstatusSATgridColumn).ToString(), true) != 0)
                        e.Appearance.BackColor = Color.Silver;
                }
            }
            catch (Exception) { }
            
           
        }

        private void XMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        // The dialog result is not checked. An empty SelectedPath, as after
                        // cancelling, skips the loop.
                        FolderBrowserDialog folder = new FolderBrowserDialog();
                        folder.ShowDialog();
                        if (!string.IsNullOrEmpty(folder.SelectedPath))
                        {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo oInfo = null;
                                DataRowView row = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);
                                // A masked row stops the loop, and files already written for
                                // earlier rows remain.
                                if (row["RFC"].ToString() == "*****")
                                {
                                    MessageBox.Show("Documento protegido por permisivos, no podrá ser visualizado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    return;
                                }
                                      
                                if (!string.IsNullOrEmpty(row["EstatusSAT"].ToString()))
                                {
                                    CLS_gMaestraSAT_BAL gMaestraSATBAL = new CLS_gMaestraSAT_BAL();
                                    oInfo = gMaestraSATBAL.GetEntityObjects(Convert.ToInt32(row["IdgMaestra"]));
                                    if (oInfo != null && oInfo.uuid.Length > 36)
                                        oInfo.XML = gMaestraSATBAL.GetGenericXML(oInfo.uuid);
                                }
                                else
                                {
                                    CLS_gMaestraBAL gMaestraBAL = new CLS_gMaestraBAL();
                                    oInfo = gMaestraBAL.GetEntityObjects(Convert.ToInt32(row["IdgMaestra"]));
                                    if (oInfo != null && oInfo.uuid.Length > 36)
                                        oInfo.XML = gMaestraBAL.GetGenericXML(oInfo.uuid);
                                }
                                if (oInfo != null)
                                {

                                    string stringWriter = oInfo.XML.Trim();
                                    // Whitespace between tags is removed; for example "<a>\n  <b>"
                                    // becomes "<a><b>".
                                    stringWriter = Regex.Replace(stringWriter, @">\s+<", "><");
                                    // Each file is named after the uuid, so downloading the same
                                    // row again writes to the same path.
                                    StreamWriter sw = new StreamWriter(Path.Combine(folder.SelectedPath, string.Format("{0}.xml", oInfo.uuid)));
                                    sw.Write(stringWriter);
                                    sw.Close();

                                    // Each written file is logged to the SAT bitácora under a
                                    // Serie-Folio name. For example, Serie A and Folio 100 give
                                    // "A-100.xml".
                                    CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", oInfo.Serie, oInfo.Folio), "", 0, "Descarga OK", oInfo.Origen, "");
                                }
                            }
                        }
                        MessageBox.Show("Archivos descargados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información",
                                                MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        private void ResumenradioGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    this.Cursor = Cursors.WaitCursor;
                    this.SetProgramMessage("Guardando los datos modificados...");
                    // Mostrar el Splash.
                    DataView oDvTemp = (DataView)gridView1.DataSource;

                    // The grid's DataSource is the DataView of the bound table, so the filter
                    // applies only to that view, and GetTotals keeps counting the whole table.
                    // With no rows, nothing is filtered.
                    if (oDvTemp != null && oDvTemp.Table.Rows.Count > 0)
                    {
                        if (!splashScreenManager1.IsSplashFormVisible)
                            splashScreenManager1.ShowWaitForm();

                        splashScreenManager1.SetWaitFormDescription("Filtrando los datos...");
                        // Indexes follow the order of the radio items. Cases 1 and 2 test only one
                        // column, so a row with both statuses null passes both of them, whereas
                        // the matching counts in GetTotals also require the other status to be
                        // present.
                        switch (ResumenradioGroup.SelectedIndex)
                        {

                            case 0: // Correctos.
                                oDvTemp.RowFilter = "EstatusSAT = EstatusEmpresa";
                                break;
                            case 1:// Solo SAT.
                                oDvTemp.RowFilter = "EstatusEmpresa is null";
                                break;
                            case 2:// Solo Empresa
                                oDvTemp.RowFilter = "EstatusSAT is null";
                                break;
                            case 3:// Diferentes en Estatus
                                oDvTemp.RowFilter = "EstatusEmpresa is not null and EstatusSAT is not null and EstatusEmpresa <> EstatusSAT";
                                break;
                            case 4:// Todos
                                oDvTemp.RowFilter = "";
                                break;
                            default:
                                oDvTemp.RowFilter = "";
                                break;

                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    this.SetProgramMessage("");
                    // The wait form is closed last, after the flag, cursor and message are
                    // restored.
                    if (splashScreenManager1.IsSplashFormVisible)
                        splashScreenManager1.CloseWaitForm();
                }
            }

        }
        #endregion
    }
}
