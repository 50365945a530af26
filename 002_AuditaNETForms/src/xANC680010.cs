/*
 * Lists payroll receipts for a chosen month and year from one of two sources, picked by the public
 * Satellite field, and lets the user view, print or export the check-marked rows. The caller must
 * set Satellite before the form loads, because Load switches on it to fill CurrentSettings and to
 * read the user's query permission; left unset, it is Guardata, the enum's zero value. A search
 * copies the inputs and runs LoadCFDIs on a thread through callback. LoadCFDIs reports back only
 * through named step events, which EventCallBackGral turns into grid, loading-panel and
 * bEnableEvents changes. The ribbon actions read rows from TempGridCheckMarksSelection and clear
 * it when done. The grid layout is restored at load and saved at close, keyed by form name,
 * satellite number and user initials.
 */
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Classes;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Data;
using System.IO;
using System.Windows.Forms;

namespace AuditaNET.Forms
{
    public partial class xANC680010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Year from the last search. It is reset from AnioTimeEdit on each click and used in the
        /// grid caption and the query.
        /// </summary>
        int Anio;
        /// <summary>
        /// Month name, as shown in MesComboBoxEdit, from the last search. The lowercased text goes
        /// into the grid caption.
        /// </summary>
        private string Mes = string.Empty;


        /// <summary>
        /// Filled once in Load by the satellite switch. The view and export handlers read the
        /// report name, book id, data-access objects and output name format from it.
        /// </summary>
        public GeneralSettings CurrentSettings { get; set; }

        //Guardata , Auditanet

        public enum SatelliteId
        {
            /// <summary>
            /// Cast to int in the layout file names and keys, so Guardata puts 0 and AuditaNet puts
            /// 1 into those names.
            /// </summary>
            Guardata = 0,
            AuditaNet = 1
        }


        public enum TypeDate
        {
            /// <summary>
            /// The values 1 and 2 match the short values of the two TypeDateRadioGroup items. The
            /// search handler compares the parsed radio value against FechaPago and treats any
            /// other value as FechaFacturacion.
            /// </summary>
            FechaPago = 1,
            FechaFacturacion = 2
        }

        /// <summary>
        /// Being a struct, assigning it to CurrentSettings copies the fields, while the data-access
        /// members inside still refer to the same objects. Each satellite fills a different subset:
        /// Guardata sets m_gMaestraBAL and ComprobanteInfo, and AuditaNet sets m_gMaestraSATBAL.
        /// The handlers therefore branch on Satellite before choosing which member to call.
        /// </summary>
        public struct GeneralSettings
        {
            public CLS_ComprobanteInfo ComprobanteInfo;
            public CLS_gComprobanteBAL ComprobanteBAL;
            public CLS_gMaestraBAL m_gMaestraBAL;
            public CLS_gMaestraSAT_BAL m_gMaestraSATBAL;
            public string reporName;
            /// <summary>
            /// Passed as the first argument when QR codes are built before a report or PDF and
            /// deleted after it. Load sets 98 for Guardata and 99 for AuditaNet.
            /// </summary>
            public int BookId;
            public string BookRecibos;
            /// <summary>
            /// Pattern handed to GetMaestraOutputFileName to name the exported PDF and XML files.
            /// The PDF export adds ".PDF" to the result and the XML export adds ".xml".
            /// </summary>
            public string OutputNameFormat;
        }
         /// <summary>
         /// Built in Load over NominasGridView. Its checked rows are the input of every ribbon
         /// action, and each action clears it in its finally block.
         /// </summary>
         GridCheckBoxRowSelector TempGridCheckMarksSelection;
        CLS_ReciboBAL ReciboBal;
        private CLS_PERMISOS SatellitePermissions;
        /// <summary>
        /// Starts false and is set only by LoadUserPermissions. While it is false, the search
        /// refuses to run, and so does any re-query started by the cancelled toggle.
        /// </summary>
        private bool CanQuery;
        /// <summary>
        /// Toggled by the "Mostrar/Ocultar Cancelados" button. It is passed to the queries and read
        /// by the custom row filter.
        /// </summary>
        private bool IsCancelledVisible;
        /// <summary>
        /// Records whether the last search was run with cancelled receipts included. Showing
        /// cancelled rows can then skip a new query when they are already in the table.
        /// </summary>
        private bool CancelledLoaded;
        /// <summary>
        /// Created near the end of Load's try block, after the layout, settings and column steps.
        /// Searches run through it, and its events come back to EventCallBackGral.
        /// </summary>
        private CLS_BackgroundCallBack callback = null;
        /// <summary>
        /// Holds the record of the row being processed, reloaded by UUID for each selected row in
        /// every action.
        /// </summary>
        private CLS_gMaestraInfo gMaestraInfo = null;
        /// <summary>
        /// Reloaded for each row. When it is null, the QR code step is skipped for that row.
        /// </summary>
        private CLS_gComprobanteInfo ComprobanteInfo = null;
        private CLS_ReportInfo ReportInfo;
        DataRow Rows;
        /// <summary>
        /// Guardata default name pattern. Load replaces it with the configured format when that
        /// format is not empty.
        /// </summary>
        string ExportNameFormat = string.Empty;
        /// <summary>
        /// Selects the data source, the settings, the permission index and the layout key. Set it
        /// before the form loads.
        /// </summary>
        public SatelliteId Satellite;

        public xANC680010()
        {
            InitializeComponent();
        }

        private void xANC680010_Load(object sender, EventArgs e)
        {
            // Shows the form's own name in the ribbon status item.
            FormNameBarStaticItem.Caption = this.Name;
            ReciboBal = new CLS_ReciboBAL();
            // Adds check-box row selection to the grid. The column loop below looks for a column
            // with FieldName CheckMarkSelection.
            TempGridCheckMarksSelection = new GridCheckBoxRowSelector(this.NominasGridView);
            // Defaults the search to the current year and month. Month - 1 turns 1 to 12 into the
            // combo index, so January maps to index 0, "Enero".
            AnioTimeEdit.Time = DateTime.Now;
            MesComboBoxEdit.SelectedIndex = DateTime.Now.Month - 1;
            CLS_xtraGridControl xtraGridHelper = new CLS_xtraGridControl();
            try
            {

                // The first time this form, satellite and user run, no layout file exists yet. The
                // designer layout is saved first so that the restore below has something to read.
                if (!File.Exists($"{GetPathFileLayout()}"))
                {
                    xtraGridHelper.SaveDevexpressLayout(GetNameLayout(), this.NominasGridView);
                }

                // Applies the saved column layout, then BestFitColumns resizes columns to their
                // content.
                xtraGridHelper.RestoreDevexpressLayout(GetNameLayout(), this.NominasGridView);
                this.NominasGridView.BestFitColumns();

                switch (Satellite)
                {
                    case SatelliteId.Guardata:
                        ExportNameFormat = "[RFCRECEPTOR]_[SERIE][FOLIO]";
                        CLS_GeneralConfigBAL GeneralConfigBal = new CLS_GeneralConfigBAL();
                        CLS_GeneralConfigInfo generalConfigInfo = new CLS_GeneralConfigInfo();
                        generalConfigInfo = GeneralConfigBal.GetGeneralConfig();
                        // A null config, a null format or an empty format all keep the default
                        // pattern above.
                        if (generalConfigInfo != null && generalConfigInfo.ExportNameFormat != null && !string.IsNullOrEmpty(generalConfigInfo.ExportNameFormat.ToString()))
                        {
                            ExportNameFormat = generalConfigInfo.ExportNameFormat;
                        }

                        // Guardata settings: records come from the gMaestra book through
                        // m_gMaestraBAL, and reports use "GetRecibos".
                        GeneralSettings structGeneralSettingsGuardata = new GeneralSettings
                        {
                            BookRecibos = "gMaestra",
                            ComprobanteBAL = new CLS_gComprobanteBAL(),
                            ComprobanteInfo = new CLS_ComprobanteInfo(),
                            m_gMaestraBAL = new CLS_gMaestraBAL(),
                            reporName = "GetRecibos",
                            BookId = 98,
                            OutputNameFormat = ExportNameFormat
                        };
                        // Copies the struct into the property. Later changes to the local variable
                        // do not reach CurrentSettings.
                        CurrentSettings = structGeneralSettingsGuardata;


                        LoadUserPermissions(SatelliteId.Guardata);

                        break;

                    case SatelliteId.AuditaNet:
                        // For AuditaNet the output format is taken as is from this config, with no
                        // default fallback as in the Guardata case.
                        CLS_GeneralConfig_Info generalConfigInfoSat = new CLS_GeneralConfig_BAL().GetGeneralConfigInfo();

                        // Appends " SAT" to the title, for example "Nóminas Importadas SAT".
                        Text = $"{Text} SAT";
                        // AuditaNet settings: records come from m_gMaestraSATBAL and reports use
                        // "GetRecibosSAT". m_gMaestraBAL and ComprobanteInfo stay null.
                        GeneralSettings structGeneralSettingsAuditanet = new GeneralSettings
                        {
                            BookRecibos = "gMaestraSAT",
                            m_gMaestraSATBAL = new CLS_gMaestraSAT_BAL(),
                            ComprobanteBAL = new CLS_gComproanteSAT_BAL(),
                            reporName = "GetRecibosSAT",
                            BookId = 99,
                            OutputNameFormat = generalConfigInfoSat.FormatOutputName
                        };
                        CurrentSettings = structGeneralSettingsAuditanet;

                        LoadUserPermissions(SatelliteId.AuditaNet);

                        break;
                }

                // Puts the check-mark column first and moves every other visible column one place
                // to the right. Hidden columns have VisibleIndex -1 and are skipped by the >= 0
                // test.
                foreach (GridColumn col in NominasGridView.Columns)
                {
                    if (col.FieldName == "CheckMarkSelection")
                    {
                        col.VisibleIndex = 0;
                    }
                    else if (col.VisibleIndex >= 0)
                    {
                        col.VisibleIndex = col.VisibleIndex + 1;
                    }
                }

                // Hooks the background events last. An exception earlier in the try block leaves
                // callback unset.
                callback = new CLS_BackgroundCallBack();
                callback.GralCallBack += new EventHandler<CLS_BackgroundResponse>(EventCallBackGral);
            }
            catch (Exception ex)
            {
                // Any failure in Load is shown once. The form stays open with whatever state was
                // set before the failure.
                MessageBox.Show(string.Format("xANC680010_Load: {0}", ex.Message));
            }
        }

        private void SearchSimpleButton_Click_1(object sender, EventArgs e)
        {
            int _Anio;
            string _Mes;
            int MouthNumber;
            bool _IsCancelledVisible;
            SatelliteId _Satellite;
            TypeDate _TypeDate;

            // The permission check runs before the event guard and before any input is read.
            if (!CanQuery)
            {
                MessageBox.Show("Este usuario no tiene permisos para ver recibos de nómina", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            // bEnableEvents is false while a background load or another action is running. Clicks
            // during that time do nothing.
            if (this.bEnableEvents)
            {
                try
                {
                    Anio = AnioTimeEdit.Time.Year;
                    // With no month selected, SelectedItem is null, so ToString throws and the
                    // catch below shows the message.
                    Mes = MesComboBoxEdit.SelectedItem.ToString();
                    // Month number from 1 to 12, used by the queries that filter on payment date.
                    MouthNumber = MesComboBoxEdit.SelectedIndex + 1;

                    // Years 2008 and earlier are rejected before any query runs.
                    if (Anio <= 2008)
                    {
                        MessageBox.Show("Especifique un año válido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return;
                    }

                    if (MesComboBoxEdit.SelectedIndex < 0)
                    {
                        MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return;
                    }

                    // The caption uses the lowercased month name and the year, for example
                    // "Recibos de nómina de marzo del" followed by the year.
                    NominasGridView.ViewCaption = string.Format("Recibos de nómina de {0} del {1}", Mes.ToLower(), Anio);
                    NominasGridView.BestFitColumns();

                    // Remembers whether this query includes cancelled receipts, so the cancelled
                    // toggle can decide later whether it must query again.
                    CancelledLoaded = IsCancelledVisible;
                    // Copies the inputs into locals so the thread's closure keeps the values from
                    // the moment of the click, even if the fields change while the query runs.
                    _Anio = Anio;
                    _Mes = Mes;
                    _IsCancelledVisible = IsCancelledVisible;
                    _Satellite = Satellite;
                    // EditValue holds a short, 1 or 2. Parsing its text gives the TypeDate value,
                    // and anything other than 1 picks FechaFacturacion.
                    if (int.Parse(TypeDateRadioGroup.EditValue.ToString()) == (int)TypeDate.FechaPago)
                    {
                        _TypeDate = TypeDate.FechaPago;
                    }
                    else
                    {
                        _TypeDate = TypeDate.FechaFacturacion;
                    }
                    // Hands LoadCFDIs to callback on a new Thread and returns at once. From here
                    // on the grid and form state change only through the events LoadCFDIs fires.
                    callback.RunMethod(new System.Threading.Thread(delegate ()
                    {
                        LoadCFDIs(_Anio, _Mes, MouthNumber, _IsCancelledVisible, _Satellite, _TypeDate);
                    }));
                }
                catch (Exception ex)
                {
                    MessageBox.Show($"SearchSimpleButton_Click: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
            }
        }

        private void VisualizarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                // Blocks other handlers and re-entry until the finally block sets the flag back.
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (this.TempGridCheckMarksSelection != null)
                    {
                        if (this.TempGridCheckMarksSelection.SelectedCount == 0)
                        {
                            // Returning here still runs the finally block, which clears the
                            // selection and unblocks the form.
                            MessageBox.Show("No se ha seleccionado ninguna Factura para visualizar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            return;
                        }

                        if (this.TempGridCheckMarksSelection.SelectedCount > 0)
                        {
                            CLS_ReportBAL ReportBal = new CLS_ReportBAL();
                            CLS_ReportInfo reportInfo = null;
                            // The report is found by the name in CurrentSettings. A missing report
                            // becomes an exception shown by the catch.
                            reportInfo = ReportBal.GetReport(CurrentSettings.reporName);

                            if (reportInfo == null)
                            {
                                throw new Exception("No se ha encontrado el reporte.");
                            }

                            CLS_QRCodeBAL qrCodeBal = new CLS_QRCodeBAL();

                            System.Collections.ArrayList FilterNames = new System.Collections.ArrayList();
                            string gMaestraIds = string.Empty;
                            // For each checked row, loads the record by UUID, fetches its XML when
                            // the stored XML is blank, and appends its ID to a comma list. For
                            // example, IDs 5 and 9 give "5,9".
                            for (int i = 0; i <= this.TempGridCheckMarksSelection.SelectedCount - 1; i++)
                            {
                                DataRowView view = (DataRowView)this.TempGridCheckMarksSelection.GetSelectedRow(i);
                                if (Satellite == SatelliteId.Guardata)
                                {
                                    gMaestraInfo = CurrentSettings.m_gMaestraBAL.GetEntityObjectByUUID(view.Row["UUID"].ToString(), CONFIG.SystemConnectionString);

                                    CLS_gMaestraBAL gMaestra = new CLS_gMaestraBAL();
                                    if (string.IsNullOrWhiteSpace(gMaestraInfo.XML))
                                    {
                                        gMaestraInfo.XML = gMaestra.GetXML(gMaestraInfo.ID);
                                    }
                                }
                                else
                                {
                                    gMaestraInfo = CurrentSettings.m_gMaestraSATBAL.GetEntityObjectByUUID(view.Row["UUID"].ToString(), CONFIG.SystemConnectionString);

                                    CLS_gMaestraSAT_BAL gMaestraSAT = new CLS_gMaestraSAT_BAL();
                                    if (string.IsNullOrWhiteSpace(gMaestraInfo.XML))
                                    {
                                        gMaestraInfo.XML = gMaestraSAT.GetXML(gMaestraInfo.ID);
                                    }
                                }



                                if (string.IsNullOrEmpty(gMaestraIds))
                                {
                                    gMaestraIds = gMaestraInfo.ID.ToString();
                                }
                                else
                                {
                                    gMaestraIds = string.Format("{0},{1}", gMaestraIds, gMaestraInfo.ID.ToString());
                                }

                                // Builds and stores a QR code for each row that has a comprobante
                                // record. The report run below uses the whole set of IDs at once.
                                ComprobanteInfo = CurrentSettings.ComprobanteBAL.GetEntityObject(gMaestraInfo.ID);
                                if (ComprobanteInfo != null)
                                {
                                    qrCodeBal.BuildAndInsertQRCode(CurrentSettings.BookId, gMaestraInfo.ID, gMaestraInfo.Total,
                                        gMaestraInfo.TipoDeCambio, gMaestraInfo.VersionCFDI, ComprobanteInfo.SelloCFD,
                                        gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor, gMaestraInfo.uuid, 2);
                                }
                            }
                            // The whole comma list becomes one filter value for the report.
                            FilterNames.Add(gMaestraIds);
                            try
                            {
                                // The finally block deletes the QR codes for every ID in the list,
                                // even when the report throws.
                                new CLS_Report().PerformReport(reportInfo.Id, FilterNames, 0);
                            }
                            finally
                            {
                                qrCodeBal.DeleteQRCode(CurrentSettings.BookId, gMaestraIds);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show($"VisualizarButtonItem_ItemClick: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    TempGridCheckMarksSelection.ClearSelection();
                    SetProgramMessage(string.Empty);
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        private void ExportarPDFBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                // Sets Cursor.Current here, while the finally block resets the form's Cursor
                // property.
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

                try
                {
                    string mssgErrors = string.Empty;

                    // A local wait form with no startup display. It is shown only after a folder
                    // is chosen.
                    SplashScreenManager splashScreenManager1 = new SplashScreenManager(this, typeof(LORVAVEX.MINETRA.WinForms.WaitForm1), false, false);

                    if (TempGridCheckMarksSelection != null && TempGridCheckMarksSelection.SelectedCount > 0)
                    {
                        string FullNamePath = string.Empty;
                        int currentIndex = 0;

                        FolderBrowserDialog folderBrowserDialog = new FolderBrowserDialog();
                        // Cancelling the dialog leaves SelectedPath empty. Nothing is exported
                        // then, but the finally block still clears the selection.
                        folderBrowserDialog.ShowDialog();
                        FullNamePath = folderBrowserDialog.SelectedPath;

                        if (!string.IsNullOrEmpty(FullNamePath))
                        {
                            splashScreenManager1.ShowWaitForm();
                            splashScreenManager1.SetWaitFormCaption("Exportando PDF(s)");
                            splashScreenManager1.SetWaitFormDescription("...");

                            CLS_ReportBAL ReportBal = new CLS_ReportBAL();
                            CLS_ReportInfo reportInfo = ReportBal.GetReport(CurrentSettings.reporName);
                            // The report file is found in the RPT folder under the current
                            // directory and loaded once. The same document is reused for each row
                            // that is not stored as a PDF.
                            CrystalDecisions.CrystalReports.Engine.ReportDocument rpt = CLS_Report.LoadRPT(ReportBal.GetRPTFilePath(System.IO.Path.Combine(System.Environment.CurrentDirectory, "RPT"),
                            reportInfo.Id), null);

                            try
                            {
                            // This loop has no per-row try block. A thrown exception ends the
                            // export at that row, and the finally below still closes the report
                            // and the wait form.
                            for (int i = 0; i < this.TempGridCheckMarksSelection.SelectedCount; i++)
                            {
                                currentIndex = currentIndex + 1;
                                // Progress text such as "3 de 10".
                                splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1}", currentIndex, this.TempGridCheckMarksSelection.SelectedCount));
                                DataRowView view = (DataRowView)this.TempGridCheckMarksSelection.GetSelectedRow(i);
                                string filename;
                                if (Satellite == SatelliteId.Guardata)
                                {
                                    gMaestraInfo = CurrentSettings.m_gMaestraBAL.GetEntityObjectByUUID(view.Row["UUID"].ToString(), CONFIG.SystemConnectionString);
                                    // The file name comes from the record and OutputNameFormat,
                                    // with ".PDF" appended. Combining it with the chosen folder
                                    // gives the output path.
                                    filename = $"{CurrentSettings.m_gMaestraBAL.GetMaestraOutputFileName(gMaestraInfo, CurrentSettings.OutputNameFormat)}.PDF";
                                }

                                else
                                {
                                    gMaestraInfo = CurrentSettings.m_gMaestraSATBAL.GetEntityObjectByUUID(view.Row["UUID"].ToString(), CONFIG.SystemConnectionString);
                                    filename = $"{((CLS_gMaestraBAL)CurrentSettings.m_gMaestraSATBAL).GetMaestraOutputFileName(gMaestraInfo, CurrentSettings.OutputNameFormat)}.PDF";
                                }

                                string Archivo = System.IO.Path.Combine(FullNamePath, filename);
                                CLS_QRCodeBAL qrCodeBal = new CLS_QRCodeBAL();
                                // The QR code is built only when a comprobante record exists for
                                // the ID. It is deleted again at the end of the row.
                                ComprobanteInfo = CurrentSettings.ComprobanteBAL.GetEntityObject(gMaestraInfo.ID);
                                if (ComprobanteInfo != null)
                                {
                                    qrCodeBal.BuildAndInsertQRCode(CurrentSettings.BookId, gMaestraInfo.ID, gMaestraInfo.Total,
                                        gMaestraInfo.TipoDeCambio, gMaestraInfo.VersionCFDI, ComprobanteInfo.SelloCFD,
                                        gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor, gMaestraInfo.uuid, 2);
                                }

                                // A positive IdPDF means a stored PDF attachment exists. Its bytes
                                // are written straight to disk and logged, and the report is not
                                // rendered.
                                if (gMaestraInfo.IdPDF > 0)
                                {
                                    CLS_FileAttachInfo FileAttachInfo = new CLS_FileAttachInfo();
                                    FileAttachInfo = new CLS_FileAttach().GetFileAttach(gMaestraInfo.IdPDF, true);
                                    if (FileAttachInfo != null && FileAttachInfo.Id > 0)
                                    {
                                        LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(Archivo, FileAttachInfo.FileData);

                                        // Logs the download under a name made of Serie and Folio
                                        // plus ".pdf", which may differ from the exported file
                                        // name.
                                        CLS_BitacoraBAL.PushBitacora("Descargas de PDF", string.Format("{0}{1}.pdf", gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0, "Descarga OK", gMaestraInfo.Origen, "");
                                    }
                                }
                                else
                                {
                                    CrystalDecisions.CrystalReports.Engine.ReportDocument tempRpt = null;

                                    // tempRpt is assigned only when Origen equals "Recibos de
                                    // Nómina". In every other case it stays null and the receipt
                                    // is listed in the error message.
                                    if (string.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                    {
                                        tempRpt = rpt;
                                    }

                                    if (tempRpt != null)
                                    {
                                        // The report is filtered to this single record ID before
                                        // being exported to the output path.
                                        tempRpt.SetParameterValue("@gMaestraIds", gMaestraInfo.ID.ToString());
                                        tempRpt.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, Archivo);
                                    }
                                    else
                                    {
                                        // Rows whose Origen has no report are collected here and
                                        // the loop goes on.
                                        mssgErrors += string.Format("La factura con UUID [{0}] no tiene un reporte para el origen [{1}].{2}", gMaestraInfo.uuid, gMaestraInfo.Origen, Environment.NewLine);
                                    }
                                }

                                qrCodeBal.DeleteQRCode(CurrentSettings.BookId, gMaestraInfo.ID);
                            }
                            }
                            finally
                            {
                            // Always closes and disposes the shared report and hides the wait
                            // form, whether the loop ended normally or threw.
                            rpt.Close();
                            rpt.Dispose();
                            rpt = null;

                            if (splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.CloseWaitForm();
                            }
                            }

                            // Collected errors are thrown as one exception after the other files
                            // are written, so the catch shows them instead of the success message.
                            if (!string.IsNullOrEmpty(mssgErrors))
                            {
                                throw new Exception(mssgErrors);
                            }

                            MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Shows both the message and the stack trace.
                    MessageBox.Show($"{ex.Message}\n{ex.StackTrace}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    TempGridCheckMarksSelection.ClearSelection();
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        private void VerXMLBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                try
                {
                    // Exactly one checked row is required. Zero or several rows throw the message
                    // below.
                    if (this.TempGridCheckMarksSelection != null && this.TempGridCheckMarksSelection.SelectedCount == 1)
                    {


                        // The viewer form is disposed by the using block when its dialog closes.
                        using (xANV100010 _xANV1000010 = new xANV100010())
                        {
                            DataRowView view = (DataRowView)this.TempGridCheckMarksSelection.GetSelectedRow(0);
                            if (Satellite == SatelliteId.Guardata)
                            {
                                gMaestraInfo = CurrentSettings.m_gMaestraBAL.GetEntityObjectByUUID(view.Row["UUID"].ToString(), CONFIG.SystemConnectionString);
                            }

                            else
                            {
                                gMaestraInfo = CurrentSettings.m_gMaestraSATBAL.GetEntityObjectByUUID(view.Row["UUID"].ToString(), CONFIG.SystemConnectionString);
                            }
                            // No GetXML fallback is tried here. A record whose XML field is empty
                            // or whitespace only is rejected with the message below.
                            if (string.IsNullOrEmpty(gMaestraInfo.XML) || string.Compare(gMaestraInfo.XML.Trim(), string.Empty, true) == 0)
                            {
                                throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verifique el UUID seleccionado en el portal de contribuyente del SAT.");
                            }

                            // Hands the loaded record to the viewer before showing it modally.
                            _xANV1000010.gMaestraInfo = gMaestraInfo;
                            _xANV1000010.ShowDialog();
                        }
                    }
                    else
                    {
                        throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.TempGridCheckMarksSelection.ClearSelection();
                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                    this.TempGridCheckMarksSelection.ClearSelection();
                }
            }
        }

        /// <summary>
        /// This writes one .xml file per checked receipt. A failure on one receipt is caught inside
        /// the loop and does not stop the rest. The messages of all failures are kept and
        /// shown when the loop ends.
        /// </summary>
        private void ExportarXMLBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                try
                {
                    string mssgErrors = string.Empty;
                    // The wait form is created here but shown only after a folder is chosen.
                    SplashScreenManager splashScreenManager1 = new SplashScreenManager(this, typeof(LORVAVEX.MINETRA.WinForms.WaitForm1), false, false);
                    if (this.TempGridCheckMarksSelection != null && this.TempGridCheckMarksSelection.SelectedCount > 0)
                    {
                        string FullNamePath = string.Empty;
                        FolderBrowserDialog folderBrowserDialog = new FolderBrowserDialog();
                        folderBrowserDialog.ShowDialog();
                        FullNamePath = folderBrowserDialog.SelectedPath;
                        if (!string.IsNullOrEmpty(FullNamePath))
                        {
                            splashScreenManager1.ShowWaitForm();
                            splashScreenManager1.SetWaitFormCaption("Exportando XML(s)");
                            splashScreenManager1.SetWaitFormDescription("...");


                            for (int i = 0; i < this.TempGridCheckMarksSelection.SelectedCount; i++)
                            {
                                try
                                {
                                    DataRowView view = (DataRowView)this.TempGridCheckMarksSelection.GetSelectedRow(i);
                                    // The caption shows the position, for example "Exportando [2
                                    // de 5]", and the description shows the UUID.
                                    splashScreenManager1.SetWaitFormCaption(string.Format("Exportando [{0} de {1}]", i + 1, this.TempGridCheckMarksSelection.SelectedCount));
                                    splashScreenManager1.SetWaitFormDescription(string.Format("Exportando [{0}] ...", view.Row["UUID"].ToString()));

                                    string filename;
                                    if (Satellite == SatelliteId.Guardata)
                                    {
                                        gMaestraInfo = CurrentSettings.m_gMaestraBAL.GetEntityObjectByUUID(view.Row["UUID"].ToString(), CONFIG.SystemConnectionString);
                                        // A blank XML field is filled from GetXML for the record
                                        // ID before writing.
                                        if (string.IsNullOrWhiteSpace(gMaestraInfo.XML))
                                        {
                                            CLS_gMaestraBAL gMaestra = new CLS_gMaestraBAL();
                                            gMaestraInfo.XML = gMaestra.GetXML(gMaestraInfo.ID);
                                        }
                                        filename = CurrentSettings.m_gMaestraBAL.GetMaestraOutputFileName(gMaestraInfo, CurrentSettings.OutputNameFormat);
                                    }
                                    else
                                    {
                                        gMaestraInfo = CurrentSettings.m_gMaestraSATBAL.GetEntityObjectByUUID(view.Row["UUID"].ToString(), CONFIG.SystemConnectionString);
                                        if (string.IsNullOrWhiteSpace(gMaestraInfo.XML))
                                        {
                                            CLS_gMaestraSAT_BAL gMaestraSAT = new CLS_gMaestraSAT_BAL();
                                            gMaestraInfo.XML = gMaestraSAT.GetXML(gMaestraInfo.ID);
                                        }
                                        filename = ((CLS_gMaestraBAL)CurrentSettings.m_gMaestraSATBAL).GetMaestraOutputFileName(gMaestraInfo, CurrentSettings.OutputNameFormat);
                                    }

                                    if (!string.IsNullOrWhiteSpace(gMaestraInfo.XML))
                                    {
                                        // Removes whitespace between a closing and an opening tag,
                                        // so ">\n  <" becomes "><". Whitespace inside text content
                                        // is kept.
                                        gMaestraInfo.XML = System.Text.RegularExpressions.Regex.Replace(gMaestraInfo.XML, @">\s+<", "><", System.Text.RegularExpressions.RegexOptions.None);
                                    }

                                    // StreamWriter with only a path creates or overwrites the file
                                    // and writes UTF-8 without a byte order mark.
                                    using (StreamWriter sw = new StreamWriter(System.IO.Path.Combine(FullNamePath, $"{filename}.xml")))
                                    {


                                        sw.Write(gMaestraInfo.XML);
                                        sw.Close();
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Records the UUID, message and stack trace of the failed row
                                    // and moves on to the next one.
                                    mssgErrors += string.Format("La factura con UUID [{0}] no se pudo exportar. {1} {2}{3}",
                                        gMaestraInfo.uuid, ex.Message, ex.StackTrace, Environment.NewLine);
                                }
                            }

                            // Hides the wait form before any error is raised, so it does not stay
                            // open behind the message box.
                            if (splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.CloseWaitForm();
                            }

                            if (!string.IsNullOrEmpty(mssgErrors))
                            {
                                throw new Exception(mssgErrors);
                            }

                            MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    TempGridCheckMarksSelection.ClearSelection();
                    this.bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
            }
        }

        private void ShowCancelledBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Hiding cancelled receipts always queries again without them.
            if (IsCancelledVisible)
            {
                ShowCancelledBarButtonItem.Caption = "Mostrar Cancelados";
                IsCancelledVisible = false;
                SearchSimpleButton.PerformClick();
            }
            else
            {
                ShowCancelledBarButtonItem.Caption = "Ocultar Cancelados";
                IsCancelledVisible = true;
                // Showing cancelled receipts queries again only when the last search left them
                // out. Both paths go through the search click, so its permission and bEnableEvents
                // checks apply.
                if (!CancelledLoaded)
                {
                    SearchSimpleButton.PerformClick();
                }
            }

            // Refreshing the data source makes the grid apply the row filter again with the new
            // IsCancelledVisible value.
            TempGridCheckMarksSelection.ClearSelection();
            NominasGridControl.RefreshDataSource();
        }

        private void barButtonItem6_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Toggles the find panel by switching AlwaysVisible off when the panel is visible
                // and on when it is hidden.
                if (this.NominasGridView.IsFindPanelVisible)
                {
                    this.NominasGridView.OptionsFind.AlwaysVisible = false;
                }
                else
                {
                    this.NominasGridView.OptionsFind.AlwaysVisible = true;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        private void barButtonItem7_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Exports only when the grid is bound to data. With no data source, nothing
                // happens.
                if (this.NominasGridControl.DataSource != null)
                {
                    LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(NominasGridControl);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        private void NominasGridView_RowStyle(object sender, RowStyleEventArgs e)
        {
            try
            {
                // Non-negative handles are data rows, so group rows are skipped. A true Cancelado
                // cell paints the row salmon fading to seashell, and any error is shown in a
                // message box.
                if (this.NominasGridControl.DataSource != null && e.RowHandle >= 0 && Convert.ToBoolean(NominasGridView.GetRowCellValue(e.RowHandle, NominasGridView.Columns["Cancelado"])))
                {
                    e.Appearance.BackColor = System.Drawing.Color.Salmon;
                    e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        private void NominasGridView_CustomRowFilter(object sender, RowFilterEventArgs e)
        {
            try
            {
                GridView view = sender as GridView;
                if (view != null)
                {
                    // e.ListSourceRow indexes the source DataView. A cancelled row is hidden while
                    // IsCancelledVisible is false, and Handled makes that decision override the
                    // grid's own filtering.
                    DataView dv = (DataView)view.DataSource;
                    if (dv != null && Convert.ToBoolean(dv[e.ListSourceRow]["Cancelado"]) && !IsCancelledVisible)
                    {
                        e.Visible = false;
                        e.Handled = true;
                    }
                }
            }
            catch
            {
                // Any exception leaves the row's visibility to the grid.
                return;
            }
        }

        private void EventCallBackGral(object sender, LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponse e)
        {
            if (e.Response != null)
            {
                // Each step name fired by LoadCFDIs maps to one UI change. Names not listed here
                // are ignored.
                switch (e.Response.StepCustom)
                {
                    case "LOADGRID":
                        // A null TableValue, as sent at the start of a load, empties the grid.
                        this.NominasGridControl.DataSource = e.Response.TableValue;
                        break;
                    case "WAITGRID":
                        // Blocks the form's handlers and shows the loading panel while the query
                        // runs. NOWAITGRID reverses both.
                        this.bEnableEvents = false;
                        this.NominasGridView.ShowLoadingPanel();
                        break;
                    case "NOWAITGRID":

                        this.bEnableEvents = true;
                        this.NominasGridView.HideLoadingPanel();
                        break;
                    case "CLEARSELECTION":

                        TempGridCheckMarksSelection.ClearSelection();
                        break;
                    case "PROGRAMMESSAGE":
                        this.SetProgramMessage(e.Response.MssgGral);
                        break;
                    case "SHOWMSSG":
                        this.SetProgramMessage(e.Response.MssgGral);
                        // Writes the message to the status bar and also shows it in a message box.
                        MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    default:
                        break;
                }
            }
        }

        private string GetPathFileLayout()
        {
            string Result = string.Empty;

            // Builds the path of the layout file. For a form named "xANC680010", the AuditaNet
            // satellite and initials "ABC", it gives the current directory followed by
            // "\Temp\vxANC6800101ABC.xml".
            Result = string.Format("{0}{1}v{2}{3}{4}.xml", Environment.CurrentDirectory, @"\Temp\", this.Name, Convert.ToInt32(Satellite), LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
            return Result;
        }

        private string GetNameLayout()
        {
            string Result = string.Empty;

            // The layout key without folder or "v": for the same example it gives
            // "xANC6800101ABC". Save and restore use this key, while Load tests the file path
            // above.
            Result = string.Format("{0}{1}{2}", this.Name, Convert.ToInt32(Satellite), LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
            return Result;
        }

        /// <summary>
        /// The parameter hides the Satellite field, so the argument decides which permission set is
        /// read.
        /// </summary>
        private void LoadUserPermissions(SatelliteId Satellite)
        {
            try
            {
                CLS_PermissionBAL SatellitePermissionBal = new CLS_PermissionBAL();

                if (Satellite == SatelliteId.Guardata)
                {
                    SatellitePermissions = SatellitePermissionBal.GetUserPermissionsOverGuardata();

                    if (SatellitePermissions != null)
                    {
                        // Only the flag at this index of the Guardata permissions decides
                        // CanQuery. A null result leaves CanQuery false.
                        CanQuery = SatellitePermissions[4];
                    }
                }

                if (Satellite == SatelliteId.AuditaNet)
                {
                    SatellitePermissions = SatellitePermissionBal.GetUserPermissionsOverAuditaNet();

                    if (SatellitePermissions != null)
                    {
                        // For AuditaNet the flag at index 2 decides CanQuery instead.
                        CanQuery = SatellitePermissions[2];
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure here leaves CanQuery at its previous value, false after Load.
                MessageBox.Show(string.Format("LoadUserPermissions: {0}", ex.Message));
            }
        }

        private void LoadCFDIs(int _anio, string _mes, int MouthNumber, bool _IsCancelledVisible, SatelliteId _Satellite, TypeDate _TypeDate)
        {
            try
            {
                // The order of events matters. Setting the grid to null and showing the loading
                // panel come before the query, and NOWAITGRID comes last because it sets
                // bEnableEvents back to true. If the query throws, SHOWMSSG is fired and
                // then NOWAITGRID, so the form is unlocked on that path too.
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = "Obteniendo los comprobantes..." });
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = null });
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "WAITGRID" });

                // A new data-access object is created on the background thread for each search.
                CLS_ReciboBAL ReciboBal = new CLS_ReciboBAL();
                DataTable RecibosTable = null;

                switch (_Satellite)
                {
                    case SatelliteId.Guardata:
                        // The billing-date queries take the month name, while the payment-date
                        // queries take the month number from 1 to 12.
                        if (_TypeDate == TypeDate.FechaFacturacion)
                        {
                            // These calls pass the _IsCancelledVisible value captured at
                            // click time, not the IsCancelledVisible field.
                            RecibosTable = ReciboBal.GetRecibosNominas(_anio, _mes, _IsCancelledVisible);
                        }
                        else
                        {
                            int NumeroMes = MouthNumber;
                            RecibosTable = ReciboBal.GetRecibosNominasByFechaPago(_anio, NumeroMes, _IsCancelledVisible);
                        }
                        break;
                    case SatelliteId.AuditaNet:
                        if (_TypeDate == TypeDate.FechaFacturacion)
                        {
                            RecibosTable = ReciboBal.GetRecibosNominasSAT(_anio, _mes, _IsCancelledVisible);
                        }
                        else
                        {
                            int NumeroMes = MouthNumber;
                            RecibosTable = ReciboBal.GetRecibosNominasSATByFechaPago(_anio, NumeroMes, _IsCancelledVisible);
                        }

                        break;
                    default:
                        break;
                }

                // An empty or null result shows a message, but the table is still bound below, so
                // the grid shows no rows.
                if (RecibosTable == null || RecibosTable != null && RecibosTable.Rows.Count <= 0)
                {
                    callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWMSSG", MssgGral = @"No se encontraron recibos en el año y mes seleccionado." });
                }

                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = RecibosTable });

                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "NOWAITGRID" });
            }
            catch (Exception ex)
            {
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWMSSG", MssgGral = ex.Message });
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "NOWAITGRID" });
            }
            finally
            {
                // Clears the status text on every path, after the success or error events above.
                callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = string.Empty });
            }
        }
        private void xANC680010_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            // Closing during a search or another action finds bEnableEvents false, so the layout
            // is not saved that time.
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                try
                {
                    SetProgramMessage("Guardando el layout del grid principal...");
                    CLS_xtraGridControl xtraGridHelper = new CLS_xtraGridControl();
                    // Saves the current column layout under the same key that Load restores.
                    xtraGridHelper.SaveDevexpressLayout(GetNameLayout(), NominasGridView);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    SetProgramMessage(string.Empty);
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                    this.bEnableEvents = true;
                }
            }
        }
    }

}
