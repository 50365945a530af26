/*
 * Lists, for a chosen month and year, the invoices and payroll receipts from the origins the user
 * may see, with their payment complements and credit notes as detail rows, and offers viewing,
 * downloading, printing and cancelling of the checked rows. The search button copies the form's
 * settings into locals and starts LoadCFDIs on a worker thread through CLS_BackgroundCallBack.
 * LoadCFDIs reports each step as a StepCustom code, and EventCallBackGral turns each code into a
 * grid, splash or message update. The Load handler picks field maps, business objects and report
 * names for the current satellite, Guardata or AuditaNET, and the ribbon actions read checked rows
 * back through GetMaestraFromGrid. Most handlers share the inherited bEnableEvents flag as a busy
 * guard: they run only while it is true, clear it while working and set it again in finally.
 */
using DevExpress.XtraLayout.Customization;
using DevExpress.XtraLayout;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Base;
using static LORVAVEX.EVRERA.GLOBAL;
using System.IO;
using System.Diagnostics;
using System.Data.SqlClient;
using LORVAVEX.EVRERA.Classes;
using System.Threading;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using DevExpress.Utils;
using System.Globalization;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.WinForms.eBook;
using System.Linq;
using DevExpress.XtraGrid.Columns;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.EVRERA.BackgroundTask;
using System.IO.Compression;
using DevExpress.XtraGrid.Views.Layout;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using System.Xml;
using System.Text.RegularExpressions;
using System.Text;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;
using AuditaNET.Properties;
using System.Security.Cryptography;
using LORVAVEX.MINETRA.WinForms.Common.Classes;

namespace AuditaNET.Forms
{
    /// <summary>
    /// A ribbon form whose behaviour depends on CurrentSatellite. It has to be set before the form
    /// loads, because the Load handler reads it to choose data sources; left at its default value
    /// it behaves as Guardata.
    /// </summary>
    public class xANC260011 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        DataTable dtImpuestos = new DataTable();
        /// <summary>
        /// Per-tax amounts read by ImportGrid1View_CustomUnboundColumnData, which filters this
        /// table by its ID and IMP columns and reads IMPORTE from the first match.
        /// </summary>
        DataTable dtFacturasImpuestos = new DataTable();
        /// <summary>
        /// Field names of the unbound tax columns. The unbound-data handler answers only for
        /// columns listed here, so with an empty list every unbound cell is left without a value.
        /// </summary>
        List<string> columnasNuevas = new List<string>();

        /// <summary>
        /// Master-record business object. Load replaces it with the Guardata or the AuditaNET
        /// variant, and the search, XML, PDF, cancel and move actions all go through whichever
        /// instance is current.
        /// </summary>
        private CLS_gMaestraBAL m_gMaestraBAL;
        /// <summary>
        /// Payment-complement business object, chosen per satellite in Load and handed to LoadCFDIs
        /// by the search button.
        /// </summary>
        private CLS_ComplementosPagosBAL PagosBAL;

        /// <summary>
        /// Checkbox selector over ImportGrid1View, created on the first Load only. The actions read
        /// the checked rows from it by index, from 0 to SelectedCount - 1, and several of them
        /// clear the checks when done.
        /// </summary>
        private GridCheckBoxRowSelector TempGridCheckMarkSelection;

        public int SesionId { get; set; }

        /// <summary>
        /// When true, the search also asks for cancelled documents; the ShowCancelled button flips
        /// it and every Load resets it to false.
        /// </summary>
        public bool m_IsCancelledVisible { get; set; }

        public bool ExisteConexion;

        public bool BaseVacia;

        /// <summary>
        /// Output file-name pattern read from the satellite's general configuration in Load and
        /// passed to GetMaestraOutputFileName for every downloaded XML and PDF.
        /// </summary>
        private string OutputNameFormat = string.Empty;

        /// <summary>
        /// Report names looked up through CLS_ReportBAL. Load fills them with the Guardata or the
        /// SAT names, and the print and PDF actions use the Recibo report for payroll rows and the
        /// Comprobante report for all other rows.
        /// </summary>
        private string ReportNameComprobante = string.Empty;
        private string ReportNameRecibo = string.Empty;
        private string ReportNameGenericPayments = string.Empty;

        /// <summary>
        /// Field-name maps for master, payment, related-document and voucher data. Load assigns
        /// either the base classes or the SAT subclasses, and the search hands them unchanged to
        /// the business-layer queries.
        /// </summary>
        private LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames FieldsMaestra;
        private LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago.FieldNames FieldsPago;
        private LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DoctoRelacionado.FieldNames FieldsDocto;
        private LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo.FieldNames FieldsComprobante;

        /// <summary>
        /// Background runner and loading splash, created together on the first Load only, so the
        /// step handler is subscribed once even though reloadData runs Load again.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        private CTRL_LoadingSplash LoadingSplash;

        /// <summary>
        /// ReportInfo holds the generic-payments report that Load fetches for the current
        /// satellite; the search passes it to LoadCFDIs together with ReportBal.
        /// </summary>
        private CLS_ReportBAL ReportBal = new CLS_ReportBAL();
        CLS_ReportInfo ReportInfo;

        public SatelliteType CurrentSatellite { get; set; }

        /// <summary>
        /// The numbers are part of the contract. Their text, 0 or 1, keys the saved grid layout,
        /// and the change-period form receives this value cast by number to its own enum.
        /// </summary>
        public enum SatelliteType
        {
            Guardata = 0,
            AuditaNET = 1
        }
        /// <summary>
        /// Only builds the controls; data sources, satellite choices and permissions are set up
        /// later by the Load handler.
        /// </summary>
        public xANC260011()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Sets the period to the current month and year. The month list holds Enero to Diciembre
        /// at indexes 0 to 11, so month 3 selects index 2.
        /// </summary>
        private void loadActualDate()
        {
            AnioSpinEdit.EditValue = DateTime.Now.Year;
            MonthComboBoxEdit.SelectedIndex = DateTime.Now.Month - 1;
        }

        /// <summary>
        /// Reruns the whole Load setup and then the search, while keeping the period the user had
        /// chosen. Month and year are saved first because Load resets them to today, and they are
        /// restored before the search reads them. bEnableEvents is forced on so the guarded Load
        /// and search handlers run when called from inside another handler. It is left off at the
        /// end so that the caller's finally turns it back on.
        /// </summary>
        private void reloadData()
        {
            bEnableEvents = true;

            string month = MonthComboBoxEdit.SelectedItem.ToString();
            int year = Convert.ToInt32(AnioSpinEdit.EditValue);

            xANC110010_Load(this, new EventArgs());

            AnioSpinEdit.EditValue = year;
            MonthComboBoxEdit.SelectedItem = month;
            SearchSimpleButton.PerformClick();
            bEnableEvents = false;
        }

        /// <summary>
        /// Restores ImportGrid1View from a layout XML file in the working directory. When the file
        /// does not exist yet, it is first written from an embedded resource, so later calls load
        /// the saved copy instead of the resource. Payroll receipts enable the export button; any
        /// other origin disables it.
        /// </summary>
        private void verifyGridLayout(string origen, string tipoComprobante)
        {
            string currentPath = Environment.CurrentDirectory;
            string xmlLayoutFileNameMasterPayrollIngreso = Path.Combine(currentPath, "Recibo1.xml");
            string xmlLayoutFileNameMasterInvoiceEgreso = Path.Combine(currentPath, "Factura1.xml");

            string xmlLayoutFileNameMasterPayrollEgreso = Path.Combine(currentPath, "Recibo11.xml");
            string xmlLayoutFileNameMasterInvoiceIngreso = Path.Combine(currentPath, "Factura11.xml");
            string xmlLayoutFileNameMasterPayrollIngresoNew = Path.Combine(currentPath, "Recibo11.xml");
            string xmlLayoutFileNameMasterInvoiceIngresoNew = Path.Combine(currentPath, "Factura11.xml");

            XmlDocument xmlLayout = new XmlDocument();
            // Origin is trimmed because it is compared as exact text; stray spaces would send
            // payroll rows down the invoice branch.
            if (string.Equals(origen.Trim(), "Recibos de Nómina"))
            {
                ExportarZalbenobarButtonItem.Enabled = true;

                if (string.Equals(tipoComprobante, "INGRESO"))
                {
                    if (!File.Exists(xmlLayoutFileNameMasterPayrollIngreso))
                    {
                        xmlLayout.LoadXml(Properties.Resources.Recibo);
                        xmlLayout.Save(xmlLayoutFileNameMasterPayrollIngreso);
                    }
                    ImportGrid1View.RestoreLayoutFromXml(xmlLayoutFileNameMasterPayrollIngreso);
                }
                else
                {
                    if (!File.Exists(xmlLayoutFileNameMasterPayrollIngreso))
                    {
                        xmlLayout.LoadXml(Properties.Resources.Recibo);
                        xmlLayout.Save(xmlLayoutFileNameMasterPayrollIngreso);
                    }
                    ImportGrid1View.RestoreLayoutFromXml(xmlLayoutFileNameMasterPayrollIngreso);
                }
            }
            else
            {
                ExportarZalbenobarButtonItem.Enabled = false;
                if (string.Equals(tipoComprobante, "INGRESO"))
                {
                    if (!File.Exists(xmlLayoutFileNameMasterInvoiceIngreso))
                    {
                        xmlLayout.LoadXml(Properties.Resources.FacturaEgreso);
                        xmlLayout.Save(xmlLayoutFileNameMasterInvoiceIngreso);
                    }
                    ImportGrid1View.RestoreLayoutFromXml(xmlLayoutFileNameMasterInvoiceIngreso);
                }
                else
                {
                    if (!File.Exists(xmlLayoutFileNameMasterInvoiceIngresoNew))
                    {
                        xmlLayout.LoadXml(Properties.Resources.FacturaIngreso);
                        xmlLayout.Save(xmlLayoutFileNameMasterInvoiceIngresoNew);
                    }
                    ImportGrid1View.RestoreLayoutFromXml(xmlLayoutFileNameMasterInvoiceIngresoNew);
                }
            }
        }

        /// <summary>
        /// Variant that uses no files. Payroll receipts load their layout from the embedded
        /// resource on every call. Clientes shows only the receiver columns and Proveedores only
        /// the issuer columns, and any other text leaves the column visibility as it was.
        /// </summary>
        private void verifyGridLayout(string origen)
        {
            if (string.Equals(origen, "Recibos de Nómina"))
            {
                MemoryStream schemaMemoryStream = new MemoryStream(System.Text.Encoding.UTF8.GetBytes(Properties.Resources.Recibo));
                schemaMemoryStream.Seek(0, SeekOrigin.Begin);
                ImportGrid1View.RestoreLayoutFromStream(schemaMemoryStream);
            }
            else
            {
                if (string.Equals(origen, "Clientes"))
                {
                    RFCEmisorGridColumn.Visible = false;
                    RazonSocialEmisorGridColumn.Visible = false;
                    RFCReceptorGridColumn.Visible = true;
                    RazonSocialReceptorGridColumn.Visible = true;
                }
                else
                {
                    if (string.Equals(origen, "Proveedores"))
                    {
                        RFCEmisorGridColumn.Visible = true;
                        RazonSocialEmisorGridColumn.Visible = true;
                        RFCReceptorGridColumn.Visible = false;
                        RazonSocialReceptorGridColumn.Visible = false;
                    }
                }
            }
        }

        /// <summary>
        /// Builds the origin list that the search sends to the queries. It appends one
        /// single-quoted name per granted permission to OrigenlabelControl, separated by commas;
        /// for example, client and payroll rights give 'Clientes','Recibos de Nómina'. It only
        /// appends, so the caller must clear the label first. A failure is shown and swallowed, so
        /// Load carries on, and an empty label later stops the search with a permissions message.
        /// </summary>
        private void LoadUserPermissions()
        {
            try
            {
                //Revisando permisos de AuditaNET
                CLS_PermissionBAL PermissionsBAL = new CLS_PermissionBAL();
                if (this.CurrentSatellite == SatelliteType.AuditaNET)
                {
                    // AuditaNET takes its rights from slots 0, 1 and 2 of its permission set.
                    CLS_PERMISOS auditanetPermissions = PermissionsBAL.GetUserPermissionsOverAuditaNet();
                    if (auditanetPermissions != null)
                    {
                        //Clientes
                        if (auditanetPermissions[0])
                        {
                            // The ternary adds a comma only when a name is already present, so the
                            // list never starts with a separator.
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Clientes'" : "'Clientes'";
                        }
                        //Proveedores
                        if (auditanetPermissions[1])
                        {
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Proveedores'" : "'Proveedores'";
                        }
                        //Nomina
                        if (auditanetPermissions[2])
                        {
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                        }
                    }
                }
                //Revisando permisos de Guardata
                if (this.CurrentSatellite == SatelliteType.Guardata)
                {
                    // Guardata reads the same three rights from slots 2, 3 and 4 instead.
                    CLS_PERMISOS guardataPermissions = PermissionsBAL.GetUserPermissionsOverGuardata();
                    if (guardataPermissions != null)
                    {
                        //Clientes
                        if (guardataPermissions[2])
                        {
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Clientes'" : "'Clientes'";
                        }
                        //Proveedores
                        if (guardataPermissions[3])
                        {
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Proveedores'" : "'Proveedores'";
                        }
                        //Nomina
                        if (guardataPermissions[4])
                        {
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The error is shown with the method name as a prefix and not rethrown, so the
                // caller does not know that permissions are incomplete.
                MessageBox.Show(string.Format("LoadUserPermissions: {0}", ex.Message));
            }
        }

        #region"IC00003540"

        /// <summary>
        /// Runs on the worker thread started by the search button and touches no control directly.
        /// Every visible effect goes through CallBack.FireEvent with a StepCustom code that
        /// EventCallBackGral handles. It clears the grid, marks it busy, runs four queries on one
        /// connection while updating the splash, joins three result tables in a DataSet and hands
        /// the master table to the grid. Whether it succeeds or fails, finally closes the
        /// connection, hides the splash and sends NOWAITGRID, which sets bEnableEvents back to
        /// true.
        /// </summary>
        private void LoadCFDIs(int _anio, string _mes, int _mesNumero, string _origen, bool _showCancelled, CLS_gMaestraInfo.FieldNames _FieldsMaestra, CLS_Pago.FieldNames _FieldsPago, CLS_DoctoRelacionado.FieldNames _FieldsDocto, CLS_gComprobanteInfo.FieldNames _FieldsComprobante, CLS_ReportInfo _ReportInfo, CLS_ReportBAL _ReportBAL, CLS_gMaestraBAL _m_gMaestraBAL, CLS_ComplementosPagosBAL _PagosBAL, string _ReportNameGenericPayments)
        {
            // The connection is opened inside the try, so an open failure is reported through the
            // message callback. Each BAL query below takes
            // it by ref and reuses the same open connection.
            SqlConnection cnBook = new SqlConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK);
            try
            {
                cnBook.Open();
                // Times the whole load; the elapsed time is reported as a status message on
                // success only.
                Stopwatch myLoadTime = new Stopwatch();
                myLoadTime.Start();

                //Limpiando el objeto para el grid
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID", TableValue = null });

                //Bloqueando las tablas para que no se actualice el objeto del grid ni las agrupaciones
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "WAITGRID" });

                //Mostrando una splash que si tarde en carga el direccionamiento
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = @"Espere un momento porfavor...", MssgDet = @"Obteniendo datos del mes seleccionado" });

                // The result of this call is not kept here. The following queries receive neither
                // the period nor the origin, only field maps and the same open connection, so this
                // call stays ahead of them on that connection.
                _m_gMaestraBAL.GetDTbyMesAñoCalculado(_mes, _anio, _showCancelled, _origen, _FieldsMaestra, ref cnBook);

                ////Mostrando una splash que si tarde en carga el direccionamiento
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = @"Espere un momento porfavor...", MssgDet = @"Obteniendo los complementos de pagos" });

                //Obteniendo los complementos de pagos
                DataTable PagosDT = _PagosBAL.GetPagosDtByUUIDsCalculado(_FieldsMaestra, _FieldsPago, _FieldsDocto, ref cnBook);

                ////Mostrando una splash que si tarde en carga el direccionamiento
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = @"Espere un momento porfavor...", MssgDet = @"Obteniendo las notas de crédito" });

                ////Obteniendo las notas de crédito
                DataTable NCDT = _m_gMaestraBAL.GetNCDtByUUIDsCalculado(_anio, _mesNumero, _FieldsMaestra, _FieldsComprobante, ref cnBook);

                //Mostrando una splash que si tarde en carga el direccionamiento
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = @"Espere un momento porfavor...", MssgDet = @"Obteniendo saldos" });

                //Obteniendo los totales
                DataTable TotalesDT = _m_gMaestraBAL.GetDtTotalesCalculado(ref cnBook);

                //Mostrando una splash que si tarde en carga el direccionamiento
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = @"Espere un momento porfavor...", MssgDet = @"Estableciendo origen de datos" });

                DataSet MasterDS = new DataSet();
                // The master table is renamed gMaestra so it can be fetched back from the set by
                // that name when it is handed to the grid.
                TotalesDT.TableName = "gMaestra";
                PagosDT.TableName = "Pag";
                NCDT.TableName = "NC";
                MasterDS.Tables.Add(TotalesDT);
                MasterDS.Tables.Add(PagosDT);
                MasterDS.Tables.Add(NCDT);
                //relacion de las tablas de pagos y notas de credito
                DataRelation rel_Pagos = new DataRelation("Pagos", TotalesDT.Columns["uuid"], PagosDT.Columns["UUIDDoctoRel"], false);
                // Both relations link the master uuid to the related-document UUID of the child
                // rows. Their names match the RelationName of the grid's level nodes, so the Pagos
                // and Notas de Crédito detail views show the linked rows. createConstraints is
                // false, so no unique key is forced on uuid and child rows without a parent raise
                // no error.
                DataRelation rel_NC = new DataRelation("Notas de Crédito", TotalesDT.Columns["uuid"], NCDT.Columns["UUIDDoctoRelNC"], false);
                MasterDS.Relations.Add(rel_Pagos);
                MasterDS.Relations.Add(rel_NC);
                // Only the master table is sent. The grid reaches Pag and NC through the relations
                // of that table's DataSet, so the table has to stay in this set.
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADGRID", TableValue = MasterDS.Tables["gMaestra"] });
                myLoadTime.Stop();
                // Duration() gives the absolute elapsed time, shown in the TimeSpan text form
                // hours:minutes:seconds with a fraction.
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE", MssgGral = @"Tiempo: " + myLoadTime.Elapsed.Duration().ToString() });
            }
            catch (Exception ex)
            {
                // Any failure in the steps above ends the load here and is shown as a message box;
                // the grid keeps the empty source set by the first LOADGRID step.
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWMSSG", MssgGral = ex.Message });
            }
            finally
            {
                // Close in finally releases the connection on every path; SqlConnection allows
                // Close even when Open never succeeded.
                cnBook.Close();
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDESPLASH" });
                //Desbloqueando mi objeto gMaestraBAL para poder hacer agrupaciones y recargar gMaestraBAL.gMaestraDV
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "NOWAITGRID", MssgGral = string.Empty });
            }
        }

        #endregion"IC00003540"

        /// <summary>
        /// Replaces the display text of Total, Subtotal and Iva with en-US currency at two
        /// decimals, so these columns show a dollar sign and comma grouping whatever the machine
        /// culture; for example, 1234.5 shows as $1,234.50. The other money columns keep the
        /// designer's C format, which follows the current culture.
        /// </summary>
        private void ImportGrid1View_CustomColumnDisplayText(object sender, CustomColumnDisplayTextEventArgs e)
        {
            // A new formatter is built for every cell the event fires for, from a copy of the
            // en-US number format with its own negative-amount pattern.
            NumberFormatInfo nfi = (NumberFormatInfo)CultureInfo.CreateSpecificCulture("en-US").NumberFormat.Clone();
            nfi.CurrencyNegativePattern = 14;

            // The text is built before the field check, so it is formatted for every column but
            // used only for the three money columns.
            string res = string.Format(nfi, "{0:c2}", e.Value);

            if (e.Column.FieldName == "Total" || e.Column.FieldName == "Subtotal" || e.Column.FieldName == "Iva")
            {
                e.DisplayText = res;
            }

        }

        #region "EventosDeFormulario"
        /// <summary>
        /// Saves the layout of ImportGrid1View under the form name plus the satellite number, the
        /// same key Load restores from, so Guardata and AuditaNET keep separate layouts. A failure
        /// is shown but does not stop the form from closing, because e.Cancel is never set.
        /// </summary>
        private void xANC110010_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    this.Cursor = Cursors.WaitCursor;
                    this.SetProgramMessage(@"Guardando el layout del grid principal...");
                    new CLS_xtraGridControl().SaveDevexpressLayout(base.Name, ((int)CurrentSatellite).ToString(), ImportGrid1View);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    this.SetProgramMessage(@"");
                }
            }
        }

        /// <summary>
        /// Prepares the form for the current satellite; reloadData also calls it again. Order
        /// matters. The selector must exist before any action reads checked rows, the saved layout
        /// is restored before data arrives, the label is cleared before LoadUserPermissions appends
        /// to it, and the background runner is created only once. The satellite branch then picks
        /// field maps, business objects, the output-name format and the report names. Anything
        /// thrown is shown, and the flag is restored in finally.
        /// </summary>
        private void xANC110010_Load(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    // Each load starts with cancelled documents hidden.
                    m_IsCancelledVisible = false;
                    //Solo Guardata
                    ExportarZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;

                    this.SetProgramMessage(@"Cargando información");

                    //IDX: [IC00004399]
                    if (TempGridCheckMarkSelection == null)
                        TempGridCheckMarkSelection = new GridCheckBoxRowSelector(ImportGrid1View);

                    FormNameBarStaticItem.Caption = this.Name;
                    loadActualDate();
                    ActDesButton();
                    // Restore key: the form name plus the satellite number as text, matching what
                    // FormClosing saves.
                    new CLS_xtraGridControl().RestoreDevexpressLayout(base.Name, ((int)CurrentSatellite).ToString(), ImportGrid1View);

                    // Cleared because LoadUserPermissions only appends and reloadData runs Load
                    // again; without this step the origin names would repeat.
                    OrigenlabelControl.Text = string.Empty;
                    LoadUserPermissions();

                    // Created once, because subscribing on every Load would run each step handler
                    // twice after a reload.
                    if (CallBack == null)
                    {
                        CallBack = new CLS_BackgroundCallBack();
                        CallBack.GralCallBack += new System.EventHandler<CLS_BackgroundResponse>(EventCallBackGral);
                        LoadingSplash = new CTRL_LoadingSplash(this);
                    }

                    // Guardata uses the base field maps and business objects and its own report
                    // names. The report lookup at the end has to come after
                    // ReportNameGenericPayments is set.
                    if (CurrentSatellite == SatelliteType.Guardata)
                    {
                        this.Text = "Comprobantes con Pagos";
                        //Instanciando los fieldnames
                        FieldsComprobante = new CLS_gComprobanteInfo.FieldNames();
                        FieldsMaestra = new CLS_gMaestraInfo.FieldNames();
                        FieldsPago = new CLS_Pago.FieldNames();
                        FieldsDocto = new CLS_DoctoRelacionado.FieldNames();
                        //Instanciando los objetos
                        m_gMaestraBAL = new CLS_gMaestraBAL();
                        PagosBAL = new CLS_ComplementosPagosBAL();

                        CLS_GeneralConfigInfo generalConfigInfo = new CLS_GeneralConfigBAL().GetGeneralConfig();
                        this.OutputNameFormat = generalConfigInfo.ExportNameFormat;

                        this.ReportNameComprobante = "GetComprobantes";
                        this.ReportNameRecibo = "GetRecibos";
                        this.ReportNameGenericPayments = "Guardata_GetGenericPayments";

                        this.ReportInfo = this.ReportBal.GetReport(this.ReportNameGenericPayments);
                    }
                    // The AuditaNET branch uses the SAT subclasses, the SAT configuration's output
                    // format and the SAT report names. For a satellite value other than these two,
                    // neither branch runs.
                    if (CurrentSatellite == SatelliteType.AuditaNET)
                    {
                        this.Text = "Comprobantes con Pagos [SAT]";
                        //Instanciando los fieldnames
                        FieldsComprobante = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gComprobanteSATFieldNames();
                        FieldsMaestra = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gMaestraSATFieldNames();
                        FieldsPago = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATFieldsName();
                        FieldsDocto = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_DoctoRelacionadoSATFieldsName();
                        //Instanciando los objetos
                        m_gMaestraBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();
                        PagosBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ComplementosPagosSATBAL();

                        SATProcessCore.EntityObjects.CLS_GeneralConfig_Info generalConfigInfo = new SATProcessCore.BusinessLayer.CLS_GeneralConfig_BAL().GetGeneralConfigInfo();
                        this.OutputNameFormat = generalConfigInfo.FormatOutputName;

                        this.ReportNameComprobante = "GetComprobantesSAT";
                        this.ReportNameRecibo = "GetRecibosSAT";
                        this.ReportNameGenericPayments = "AuditaNET_GetGenericPayments";

                        this.ReportInfo = this.ReportBal.GetReport(this.ReportNameGenericPayments);
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.SetProgramMessage(@"");
                }
            }
        }

        private void xANC110010_Activated(object sender, EventArgs e)
        {
            if (bStart)
            {
                bStart = false;

                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    try
                    {

                    }
                    finally
                    {
                        bStart = false;
                        bEnableEvents = true;
                    }
                }
            }
        }

        /// <summary>
        /// Validates the inputs, clears the grid and starts LoadCFDIs on a new thread. Every value
        /// the worker needs is first copied into locals, so the lambda captures fixed values and
        /// the worker never reads controls or fields that later clicks could change. bEnableEvents
        /// is cleared just before the start. It comes back on through the NOWAITGRID step when the
        /// load ends, or in the catch if validation or the start fails.
        /// </summary>
        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    // An empty label means LoadUserPermissions found no granted origin for this
                    // satellite.
                    if (string.IsNullOrEmpty(this.OrigenlabelControl.Text))
                        throw new Exception(String.Format("Para poder visualizar los datos, debe tener al menos uno de los siguientes permisos en {0}: \n-Clientes \n-Proveedores \n-Recibos de nómina", this.CurrentSatellite.ToString()));

                    // Years before 2011 are rejected; for example, 2010 stops here with a message.
                    if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
                        throw new Exception("Debe establecer un año superior al 2010");

                    if (string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))
                        throw new Exception("Debe establecer un mes");

                    //limpiando el grid
                    ImportGrid2Control1.DataSource = null;
                    // The grid is emptied here on the UI thread before the worker starts, besides
                    // the worker's own LOADGRID step with no table.
                    ImportGrid2Control1.RefreshDataSource();
                    ImportGrid1View.BestFitColumns();

                    //variables que necesita LoadCFDIs
                    int anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                    string mes = MonthComboBoxEdit.SelectedItem.ToString();
                    // Month number from the list position: Marzo at index 2 gives 3. The month
                    // name is passed separately as mes.
                    int _mesNumero = MonthComboBoxEdit.SelectedIndex + 1;
                    string origen = OrigenlabelControl.Text;
                    bool showCancelled = this.m_IsCancelledVisible;

                    CLS_gMaestraInfo.FieldNames _FieldsMaestra = this.FieldsMaestra;
                    CLS_Pago.FieldNames _FieldsPago = this.FieldsPago;
                    CLS_DoctoRelacionado.FieldNames _FieldsDocto = this.FieldsDocto;
                    CLS_gComprobanteInfo.FieldNames _FieldsComprobante = this.FieldsComprobante;
                    CLS_ReportInfo _ReportInfo = this.ReportInfo;
                    CLS_ReportBAL _ReportBAL = this.ReportBal;
                    CLS_gMaestraBAL _m_gMaestraBAL = m_gMaestraBAL;
                    CLS_ComplementosPagosBAL _PagosBAL = PagosBAL;
                    string _ReportNameGenericPayments = this.ReportNameGenericPayments;

                    bEnableEvents = false;
                    CallBack.RunMethod(new Thread(() => LoadCFDIs(anio, mes, _mesNumero, origen, showCancelled, _FieldsMaestra, _FieldsPago, _FieldsDocto, _FieldsComprobante, _ReportInfo, _ReportBAL, _m_gMaestraBAL, _PagosBAL, _ReportNameGenericPayments)));
                }
                catch (Exception ex)
                {
                    bEnableEvents = true;
                    MessageBox.Show(@"SearchSimpleButton_Click: " + ex.Message, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }
        #endregion

        #region"EventosCallBacks"
        /// <summary>
        /// Receives the step messages fired by LoadCFDIs and maps each StepCustom code to one UI
        /// action; a response with no payload or an unknown code is ignored. WAITGRID and
        /// NOWAITGRID set the same bEnableEvents flag that the handlers use as their busy guard, so
        /// the other guarded actions are blocked while a load runs.
        /// </summary>
        private void EventCallBackGral(object sender, CLS_BackgroundResponse e)
        {
            if (e.Response != null)
            {
                switch (e.Response.StepCustom)
                {
                    case "LOADGRID":
                        {
                            // A null TableValue empties the grid; a table binds it, and the grid
                            // follows that table's relations for the detail levels.
                            ImportGrid2Control1.DataSource = e.Response.TableValue;
                            break;
                        }
                    case "WAITGRID":
                        {
                            bEnableEvents = false;
                            break;
                        }
                    case "NOWAITGRID":
                        {
                            bEnableEvents = true;
                            break;
                        }
                    case "CLEARSELECTION":
                        {
                            //IDX: [IC00004399]
                            TempGridCheckMarkSelection.ClearSelection();
                            break;
                        }
                    case "PROGRAMMESSAGE":
                        {
                            SetProgramMessage(e.Response.MssgGral);
                            break;
                        }
                    case "SHOWMSSG":
                        {
                            SetProgramMessage(e.Response.MssgGral);
                            // The text also goes to the status bar before the box blocks the UI
                            // thread.
                            MessageBox.Show(e.Response.MssgGral, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            break;
                        }
                    case "SHOWSPLASH":
                        {
                            LoadingSplash.Show(e.Response.MssgGral, e.Response.MssgDet);
                            break;
                        }
                    case "HIDESPLASH":
                        {
                            LoadingSplash.Hide();
                            break;
                        }
                }
            }
        }
        #endregion

        #region "Eventos de RibbonPage Principal"
        /// <summary>
        /// Opens the XML viewer for the first checked row only, after fetching that row's XML by
        /// UUID. An empty XML stops with a message that points the user to the SAT taxpayer portal.
        /// The checks are cleared in finally, whatever happened.
        /// </summary>
        private void VerXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        using (xANV100010 myxANV100010 = new xANV100010())
                        {
                            CLS_gMaestraInfo myMaestraInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(0));
                            myMaestraInfo.XML = m_gMaestraBAL.GetGenericXML(myMaestraInfo.uuid);
                            // The second test catches XML that is only whitespace, which
                            // IsNullOrEmpty alone lets through.
                            if (string.IsNullOrEmpty(myMaestraInfo.XML) || string.Compare(myMaestraInfo.XML.Trim(), string.Empty, true) == 0)
                                throw new Exception(@"El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verique el UUID seleccionado en el portal de contribuyente del SAT.");
                            myxANV100010.gMaestraInfo = myMaestraInfo;
                            myxANV100010.ShowDialog();
                        }
                    }
                    else
                        MessageBox.Show(@"Favor de seleccionar un xml para visualizar.", @"Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    //IDX: [IC00004399]
                    TempGridCheckMarkSelection.ClearSelection();
                }
            }
        }

        /// <summary>
        /// Supplies values for unbound tax columns. For a column listed in columnasNuevas it
        /// filters dtFacturasImpuestos by the row's ID and the column's field name, and takes
        /// IMPORTE of the first match as a decimal. For example, ID 15 and column ISR give the
        /// filter ID= 15 AND IMP='ISR'. With no match the cell gets no value.
        /// </summary>
        private void ImportGrid1View_CustomUnboundColumnData(object sender, CustomColumnDataEventArgs e)
        {
            if (columnasNuevas.Contains(e.Column.FieldName))
            {
                if (e.IsGetData)
                {
                    CLS_gMaestraInfo info = (CLS_gMaestraInfo)e.Row;
                    if (info != null)
                    {
                        DataRow[] resultados = dtFacturasImpuestos.Select("ID= " + info.ID + " AND IMP='" + e.Column.FieldName.Trim() + "'");

                        if (resultados.Count() > 0)
                        {
                            e.Value = Convert.ToDecimal(resultados[0]["IMPORTE"].ToString());
                        }
                    }
                }

            }
        }

        /// <summary>
        /// Prints all checked rows in one report run. The report is picked from the first row's
        /// origin: payroll rows use the Recibo report and other rows the Comprobante report. All
        /// checked IDs go in as one comma-separated parameter; rows 12, 15 and 20 give 12,15,20. A
        /// QR code record is built for the first checked row, under table id 99 for AuditaNET or 98
        /// for Guardata, and deleted in finally, so it never outlives the report run.
        /// </summary>
        private void VerPrintFormatBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    //IDX: [IC00004399]
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        CLS_gMaestraInfo myMaestraInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(0));
                        CLS_ReportInfo myReportBal;
                        if (string.Equals(myMaestraInfo.Origen.Trim(), "Recibos de Nómina"))
                            myReportBal = new CLS_ReportBAL().GetReport(ReportNameRecibo);
                        else
                            myReportBal = new CLS_ReportBAL().GetReport(ReportNameComprobante);

                        // GetReport found nothing under the chosen name, so there is no report to
                        // run.
                        if (myReportBal == null)
                            throw new Exception(@"No se ha encontrado el reporte.");

                        ArrayList myParameters = new ArrayList();
                        string myQRCodeIds = string.Empty;
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            //IDX: [IC00004399]
                            myMaestraInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(i));
                            // The first ID starts the list, and each later ID is appended after a
                            // comma.
                            if (string.IsNullOrEmpty(myQRCodeIds))
                                myQRCodeIds = myMaestraInfo.ID.ToString();
                            else
                                myQRCodeIds = String.Format(@"{0},{1}", myQRCodeIds, myMaestraInfo.ID);
                        }
                        myParameters.Add(myQRCodeIds);
                        CLS_Report myReport = new CLS_Report();
                        myReport.connectionString = CONFIG.SystemConnectionString;

                        //Creando los QRCodes
                        CLS_QRCodeBAL myQRCodeBAL = new CLS_QRCodeBAL();
                        // Points back at the first checked row, because the loop left the variable
                        // on the last one.
                        myMaestraInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(0));
                        int myQRCodeTableId;
                        LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo gComprobanteInfo;
                        if (CurrentSatellite == SatelliteType.AuditaNET)
                        {
                            myQRCodeTableId = 99;
                            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL gcomprobanteSAT_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gComproanteSAT_BAL();
                            gComprobanteInfo = gcomprobanteSAT_BAL.GetEntityObject(myMaestraInfo.ID);
                        }
                        else
                        {
                            myQRCodeTableId = 98;
                            LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL gcomprobanteSAT_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL();
                            gComprobanteInfo = gcomprobanteSAT_BAL.GetEntityObject(myMaestraInfo.ID);
                        }
                        // Without a voucher record no QR code is built, but the report still runs
                        // and the delete in finally still executes.
                        if (gComprobanteInfo != null)
                        {
                            myQRCodeBAL.BuildAndInsertQRCode(myQRCodeTableId, myMaestraInfo.ID, myMaestraInfo.Total, myMaestraInfo.TipoDeCambio, myMaestraInfo.VersionCFDI, gComprobanteInfo.SelloCFD, myMaestraInfo.RFCEmisor, myMaestraInfo.RFCReceptor, myMaestraInfo.uuid, 2);
                        }

                        try
                        {
                            myReport.PerformReport(myReportBal.Id, myParameters, 0);
                        }
                        finally
                        {
                            myQRCodeBAL.DeleteQRCode(myQRCodeTableId, myMaestraInfo.ID);
                        }

                        // The checks are cleared only after a successful run; after an error they
                        // stay, so the user can retry.
                        TempGridCheckMarkSelection.ClearSelection();
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Writes the XML of each checked row into a folder the user picks. The save dialog serves
        /// as a folder picker: only the directory of the chosen name is kept, and cancelling leaves
        /// the path empty, so nothing happens and no message is shown. A failure on one row is
        /// caught and the loop carries on. Each failure overwrites the message, so after the loop
        /// it names the last failing UUID and is shown instead of the success box.
        /// </summary>
        private void DownloadXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    string xcptMssg = "";
                    CLS_gMaestraSAT_BAL MaestraSATBAL = new CLS_gMaestraSAT_BAL();

                    //IDX: [IC00004399]
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        //si se selecciono por lo menos una fila para descargar
                        string strBoxedBillQty = "";

                        SaveFileDialog FolderBrowser_Dialog = new SaveFileDialog();
                        FolderBrowser_Dialog.FileName = @"Save Here";

                        if (FolderBrowser_Dialog.ShowDialog() == DialogResult.OK)
                        {
                            //Se escojio una ruta para descargar
                            strBoxedBillQty = Path.GetDirectoryName(FolderBrowser_Dialog.FileName);
                        }

                        if (!string.IsNullOrEmpty(strBoxedBillQty))
                        {
                            //genera los xmls
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo aux = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(i));
                                if (aux != null)
                                {
                                    try
                                    {
                                        // A null XML makes the Trim below throw, and that row's
                                        // catch turns it into the missing-XML message.
                                        aux.XML = m_gMaestraBAL.GetGenericXML(aux.uuid);

                                        XmlDocument xmlDoc = new XmlDocument();
                                        String strXml = aux.XML.Trim();
                                        // Removes the whitespace between adjacent tags, so a
                                        // closing tag followed by a line break and indentation
                                        // collapses to >< and the file is written as one line.
                                        strXml = Regex.Replace(strXml, @">\s+<", @"><", RegexOptions.None);

                                        // The file name comes from GetMaestraOutputFileName with
                                        // the configured format plus .xml; two rows that produce
                                        // the same name overwrite each other's file.
                                        using (var writer = new StreamWriter(Path.Combine(strBoxedBillQty, string.Format(@"{0}.xml", m_gMaestraBAL.GetMaestraOutputFileName(aux, this.OutputNameFormat)))))
                                        {
                                            writer.Write(strXml);
                                        }

                                        // The log entry is written only after the file is saved; a
                                        // failed row leaves no entry.
                                        CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format(@"{0}-{1}.xml", aux.Serie, aux.Folio), "", 0, "Descarga OK", aux.Origen, "");
                                    }
                                    catch (Exception ex)
                                    {
                                        xcptMssg = String.Format("La factura con UUID [{0}] no contiene XML. Algunas veces el SAT no devuelve el XML de las facturas. Favor de revisar en el portal de contribuyente del SAT. {1}", aux.uuid, ex.Message);
                                    }
                                }
                            }
                            //IDX:[IC00000212]
                            //Revisar el xcptMssg
                            if (string.IsNullOrEmpty(xcptMssg))
                                MessageBox.Show(@"Archivos descargados correctamente.", @"Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            else
                                throw new Exception(xcptMssg);
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        private void DownLoadPDFbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor.Current = Cursors.WaitCursor;
                try
                {
                    string xcptMssg = "";

                    //IDX: [IC00004399]
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        //si se selecciono por lo menos una fila para descargar
                        string strBoxedBillQty = "";

                        SaveFileDialog FolderBrowser_Dialog = new SaveFileDialog();
                        FolderBrowser_Dialog.FileName = @"Save Here";

                        if (FolderBrowser_Dialog.ShowDialog() == DialogResult.OK)
                        {
                            //Se escojio una ruta para descargar
                            strBoxedBillQty = Path.GetDirectoryName(FolderBrowser_Dialog.FileName);
                        }

                        if (!string.IsNullOrEmpty(strBoxedBillQty))
                        {
                            // The wait form is shown only if it is not already visible; the outer
                            // finally closes it on every path.
                            if (!splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.ShowWaitForm();
                                splashScreenManager1.SetWaitFormCaption("Exportando PDF");
                                splashScreenManager1.SetWaitFormDescription("...");
                            }

                            CLS_gMaestraSAT_BAL gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                            CLS_ReportBAL ReportBAL = new CLS_ReportBAL();
                            CLS_ReportInfo ReportInfoComprobante = ReportBAL.GetReport(this.ReportNameComprobante);
                            CLS_ReportInfo ReportInfoRecibo = ReportBAL.GetReport(this.ReportNameRecibo);


                            // Each report's file path is resolved by report id under the RPT
                            // folder of the working directory.
                            string RPTpathRecibo = ReportBAL.GetRPTFilePath(Path.Combine(System.Environment.CurrentDirectory, "RPT"), ReportInfoRecibo.Id);
                            string RPTpathComprobante = ReportBAL.GetRPTFilePath(Path.Combine(System.Environment.CurrentDirectory, "RPT"), ReportInfoComprobante.Id);

                            ReportDocument rd_Recibo = CLS_Report.LoadRPT(RPTpathRecibo, null);
                            ReportDocument rd_Comrpbante = CLS_Report.LoadRPT(RPTpathComprobante, null);
                            try
                            {


                            //for function - descargar pdf
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                // Progress text such as 3 de 10 for the third of ten rows.
                                splashScreenManager1.SetWaitFormDescription(String.Format("{0} de {1}", (i + 1), TempGridCheckMarkSelection.SelectedCount));
                                CLS_gMaestraInfo myMaestraInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(i));

                                string myPDFFileName = string.Format(@"{0}.PDF", m_gMaestraBAL.GetMaestraOutputFileName(myMaestraInfo, this.OutputNameFormat));
                                string myPDFFilePath = Path.Combine(strBoxedBillQty, myPDFFileName);

                                //Creando los QRCodes
                                CLS_QRCodeBAL myQrCodeBAL = new CLS_QRCodeBAL();
                                int myQRCodeTableId;
                                LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo gComprobanteInfo;
                                if (CurrentSatellite == SatelliteType.AuditaNET)
                                {
                                    myQRCodeTableId = 99;
                                    LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL gcomprobanteSAT_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gComproanteSAT_BAL();
                                    gComprobanteInfo = gcomprobanteSAT_BAL.GetEntityObject(myMaestraInfo.ID);
                                }
                                else
                                {
                                    myQRCodeTableId = 98;
                                    LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL gcomprobanteSAT_BAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL();
                                    gComprobanteInfo = gcomprobanteSAT_BAL.GetEntityObject(myMaestraInfo.ID);
                                }
                                if (gComprobanteInfo != null)
                                {
                                    myQrCodeBAL.BuildAndInsertQRCode(myQRCodeTableId, myMaestraInfo.ID, myMaestraInfo.Total, myMaestraInfo.TipoDeCambio, myMaestraInfo.VersionCFDI, gComprobanteInfo.SelloCFD, myMaestraInfo.RFCEmisor, myMaestraInfo.RFCReceptor, myMaestraInfo.uuid, 2);
                                }

                                try
                                {
                                // A stored PDF takes precedence over rendering. When IdPDF is
                                // positive the loaded reports are not used for this row, and if
                                // the attachment is not found nothing is written for it.
                                if (myMaestraInfo.IdPDF > 0)
                                {
                                    CLS_FileAttachInfo myFileInfo = new CLS_FileAttachInfo();
                                    CLS_FileAttach myFileProxy = new CLS_FileAttach();
                                    myFileInfo = myFileProxy.GetFileAttach(myMaestraInfo.IdPDF, true);
                                    if (myFileInfo != null)
                                    {
                                        if (myFileInfo.Id > 0)
                                        {
                                            //crea el pdf y lo descarga
                                            LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(myPDFFilePath, myFileInfo.FileData);
                                            CLS_BitacoraBAL.PushBitacora("Descargas de PDF", string.Format(@"{0}{1}.pdf", myMaestraInfo.Serie, myMaestraInfo.Folio), "", 0, "Descarga OK", myMaestraInfo.Origen, "");
                                        }
                                    }
                                }
                                else
                                {
                                    ReportDocument report;
                                    // Payroll rows use the receipt report; every other origin uses
                                    // the voucher report.
                                    if (string.Equals(myMaestraInfo.Origen.Trim(), "Recibos de Nómina"))
                                    {
                                        report = rd_Recibo;
                                    }
                                    else
                                    {
                                        report = rd_Comrpbante;
                                    }
                                    // The parameter holds only this row's ID, so each exported
                                    // file contains one document.
                                    report.SetParameterValue("@gMaestraIds", myMaestraInfo.ID.ToString());
                                    report.ExportToDisk(ExportFormatType.PortableDocFormat, myPDFFilePath);
                                }
                                }
                                finally
                                {
                                //Eliminando los QRCodes
                                myQrCodeBAL.DeleteQRCode(myQRCodeTableId, myMaestraInfo.ID);
                                }
                            }
                            }
                            finally
                            {
                            // The reports are released even when a row fails, so the loaded files
                            // are not held open after the action.
                            rd_Recibo.Close();
                            rd_Recibo.Dispose();
                            rd_Recibo = null;

                            rd_Comrpbante.Close();
                            rd_Comrpbante.Dispose();
                            rd_Comrpbante = null;
                            }

                            // Closed before the result box so the wait form does not cover it.
                            if (splashScreenManager1.IsSplashFormVisible)
                                splashScreenManager1.CloseWaitForm();

                            //IDX:[IC00000212]
                            //Revisar el xcptMssg
                            if (string.IsNullOrEmpty(xcptMssg))
                                MessageBox.Show(@"Archivos descargados correctamente.", @"Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            else
                                throw new Exception(xcptMssg);
                        }
                    }
                }
                catch (Exception x)
                {
                    MessageBox.Show(x.Message + "\n" + x.StackTrace, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;

                    if (splashScreenManager1.IsSplashFormVisible)
                        splashScreenManager1.CloseWaitForm();
                }
            }
        }
        #endregion

        #region"RibbonPage_Visores"
        private void ExpandbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            ImportGrid1View.ExpandAllGroups();
        }

        private void ColapsebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            ImportGrid1View.CollapseAllGroups();
        }

        /// <summary>
        /// Toggles the auto-filter row above the columns of the main view.
        /// </summary>
        private void FilterbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            ImportGrid1View.OptionsView.ShowAutoFilterRow = !this.ImportGrid1View.OptionsView.ShowAutoFilterRow;
        }

        private void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (ImportGrid1View.IsFindPanelVisible)
                ImportGrid1View.HideFindPanel();
            else
                ImportGrid1View.ShowFindPanel();
        }

        /// <summary>
        /// Exports the whole grid control, as currently bound, to a spreadsheet and opens it;
        /// errors are shown with the method name.
        /// </summary>
        private void ExportExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    CLS_Excel.ExportAndOpenExcelFile(ImportGrid2Control1);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(String.Format(@"ExportExcelbarButtonItem_ItemClick: {0}", ex.Message), @"Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void PrintPreviewbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    ImportGrid1View.ShowPrintPreview();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(String.Format(@"PrintPreviewbarButtonItem_ItemClick: {0}", ex.Message), @"Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }
        #endregion

        #region"RibbonPage_Herramientas"
        /// <summary>
        /// Opens the grouping dialog for the checked rows and then reloads the period whatever the
        /// dialog returned, so the grid reflects any change it made. Toggling the flag here is the
        /// same as clearing it, because the guard has just seen it true.
        /// </summary>
        private void AgrupacionBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    //IDX: [IC00004399]
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        List<CLS_gMaestraInfo> myList = new List<CLS_gMaestraInfo>();
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            //IDX: [IC00004399]
                            myList.Add(GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(i)));
                        }
                        if (myList.Count > 0)
                        {
                            using (xANC140010 myCFDIMoveForm = new xANC140010())
                            {
                                myCFDIMoveForm.gMaestraInfoList = myList;
                                myCFDIMoveForm.ShowDialog();
                            }
                            // reloadData switches the flag on to run Load and the search, then
                            // leaves it off for this method's finally.
                            this.reloadData();
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Asks for confirmation, then opens the move-period dialog with the checked rows, the
        /// current master business object and the satellite, and reloads the period after the
        /// dialog closes.
        /// </summary>
        private void CambiarañoBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    //IDX: [IC00004399]
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        if (MessageBox.Show(@"Confirma que desea mover los registros seleccionados a otro ejercicio?", @"Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            List<CLS_gMaestraInfo> myList = new List<CLS_gMaestraInfo>();
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                //IDX: [IC00004399]
                                myList.Add(GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(i)));
                            }
                            if (myList.Count > 0)
                            {
                                using (xANC150010 myCFDIMoveForm = new xANC150010())
                                {
                                    myCFDIMoveForm.gMaestraInfoList = myList;
                                    myCFDIMoveForm.gMaestraBal = m_gMaestraBAL;
                                    // The cast keeps the underlying number, so it maps correctly
                                    // only while the other enum uses the same numbers for Guardata
                                    // and AuditaNET.
                                    myCFDIMoveForm.CurrentSatellite = (xANC110012.SatelliteType)CurrentSatellite;
                                    myCFDIMoveForm.ShowDialog();
                                }
                                this.reloadData();
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        private void ShowInfobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (ImportGrid1View.OptionsView.ShowPreview)
                ImportGrid1View.OptionsView.ShowPreview = false;
            else
                ImportGrid1View.OptionsView.ShowPreview = true;
        }

        /// <summary>
        /// Marks each checked document as cancelled and invalid, saves it and logs it, then reruns
        /// the search. The action does nothing when every row is selected, and it asks for
        /// confirmation before changing anything. Each row is rebuilt from the grid through
        /// GetMaestraFromGrid, so the saved object carries the values shown on screen plus the
        /// three changed fields.
        /// </summary>
        private void CancelarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    //IDX: [IC00004399]
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0 && !TempGridCheckMarkSelection.IsSelectedAll)
                    {
                        CLS_gMaestraSAT_BAL gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                        if (MessageBox.Show(@"Confirma que desea cancelar los documentos seleccionados?", @"Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo list = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(i));
                                if (list != null)
                                {
                                    list.IsValid = false;
                                    list.Cancelado = true;
                                    list.Informacion = "Cancelado";
                                    // Saved with both extra arguments null.
                                    m_gMaestraBAL.Save(list, null, null);
                                    CLS_BitacoraBAL.PushBitacora("Canceladas", string.Format(@"{0}{1}.xml", list.Serie, list.Folio), "", 0, "Cancelada OK", list.Origen, "");
                                }
                            }
                            // The search handler checks bEnableEvents, so the flag is switched on
                            // only for this click and off again before the finally below.
                            bEnableEvents = true;
                            SearchSimpleButton.PerformClick();
                            bEnableEvents = false;
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Infromación", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Flips the cancelled filter, updates the caption to Ocultar or Mostrar canceladas and
        /// reruns the search. It leaves bEnableEvents on, because the search it clicks checks that
        /// flag.
        /// </summary>
        private void ShowCancelledbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    m_IsCancelledVisible = !m_IsCancelledVisible;
                    ShowCancelledbarButtonItem.Caption = (m_IsCancelledVisible ? @"Ocultar" : @"Mostrar") + @" canceladas";
                    SearchSimpleButton.PerformClick();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(String.Format(@"ShowCancelledbarButtonItem_ItemClick: {0}", ex.Message), @"Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }
        #endregion

        #region "Eventos de gManaestraGridView"
        /// <summary>
        /// Paints cancelled master rows with a salmon-to-seashell gradient. Negative handles belong
        /// to group rows and other non-data rows, which have no Cancelado value, so they are
        /// skipped.
        /// </summary>
        private void ImportGrid1View_RowStyle(object sender, RowStyleEventArgs e)
        {
            if (e.RowHandle >= 0)
            {
                bool canceladoval = Convert.ToBoolean(ImportGrid1View.GetRowCellValue(e.RowHandle, ImportGrid1View.Columns["Cancelado"]));
                if (canceladoval == true)
                {
                    e.Appearance.BackColor = System.Drawing.Color.Salmon;
                    e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
                }
            }
        }

        /// <summary>
        /// Uses sender instead of PagosGridView because each expanded detail is a copy of that
        /// pattern view, and the event fires on the copy that holds the rows.
        /// </summary>
        private void PagosGridView_RowStyle(object sender, RowStyleEventArgs e)
        {
            GridView view = (GridView)sender;
            if (e.RowHandle >= 0)
            {
                bool canceladoval = Convert.ToBoolean(view.GetRowCellValue(e.RowHandle, CanceladoPagoGridColumn));
                if (canceladoval == true)
                {
                    e.Appearance.BackColor = System.Drawing.Color.Salmon;
                    e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
                }
            }
        }

        /// <summary>
        /// Same as the payments view, for credit-note rows flagged in CanceladoNC.
        /// </summary>
        private void NotasDeCreditoGridView_RowStyle(object sender, RowStyleEventArgs e)
        {
            GridView view = (GridView)sender;
            if (e.RowHandle >= 0)
            {
                bool canceladoval = Convert.ToBoolean(view.GetRowCellValue(e.RowHandle, CanceladoNCGridColumn));
                if (canceladoval == true)
                {
                    e.Appearance.BackColor = System.Drawing.Color.Salmon;
                    e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
                }
            }
        }

        /// <summary>
        /// Same pattern for the generic-payment detail level, keyed on CANCELADOGENERICO.
        /// </summary>
        private void PagosERPGridView_RowStyle(object sender, RowStyleEventArgs e)
        {
            GridView view = (GridView)sender;
            if (e.RowHandle >= 0)
            {
                bool canceladoval = Convert.ToBoolean(view.GetRowCellValue(e.RowHandle, CanceladoGenericoGridColumn));
                if (canceladoval == true)
                {
                    e.Appearance.BackColor = System.Drawing.Color.Salmon;
                    e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
                }
            }
        }
        #endregion

        #region "Eventos e Información del Bar de Exportar a Zalbeno"
        private void ExportarZalbenobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
        }

        /// <summary>
        /// Activates the license service, finds the project with the given id and returns its
        /// system connection string, or an empty string when the service returns no project. Any
        /// error is rethrown as a new exception that carries only the original message.
        /// </summary>
        private string BuscaConexionZalbeno(int IDproy)
        {
            try
            {
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project Project_1BAL = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy LicenseService = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy();
                LicenseService.LicenseServiceActive();
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo ProjeInfo = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                ProjeInfo = LicenseService.GetProject(IDproy);
                if (ProjeInfo != null)
                {
                    LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 objConfig99 = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99();
                    var myConnections = Project_1BAL.GetConnectionStringsObject(ProjeInfo);
                    return myConnections.SystemConnectionString;
                }

                else
                    return "";

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Both helpers create a new CLS_ExportarZalbeno_BAL for each call and return its answer
        /// for the given connection string.
        /// </summary>
        private bool VerificaConexionZalbeno(String StringConexionZalbeno)
        {
            return new CLS_ExportarZalbeno_BAL().VerificaConexionZalbeno(StringConexionZalbeno);
        }

        private bool CompruebaBaseVaciaZalbeno(String StringConexionZalbeno)
        {
            return new CLS_ExportarZalbeno_BAL().CompruebaBaseVaciaZalbeno(StringConexionZalbeno);
        }

        #endregion

        #region "Botones Desactivados en caso de estar conetado a SAT"
        /// <summary>
        /// Disables the XML view, the XML and PDF downloads and the print-format button when the
        /// configured import source is not 0. It never enables them, so with source 0, or with no
        /// configuration, they keep whatever state they already had.
        /// </summary>
        private void ActDesButton()
        {
            CLS_GeneralConfigBAL generalconfig = new CLS_GeneralConfigBAL();
            CLS_GeneralConfigInfo generalconfiginfo = generalconfig.GetGeneralConfig();
            if (generalconfiginfo != null)
            {
                int sat = generalconfiginfo.ImportSource;
                if (generalconfiginfo.ImportSource != 0)
                {
                    //ver XML
                    VerXMLbarButtonItem.Enabled = false;
                    //Descargar PDF
                    DownLoadPDFbarButtonItem.Enabled = false;
                    //Descargar XML
                    DownloadXMLbarButtonItem.Enabled = false;
                    //Ver Formato
                    VerPrintFormatBarButtonItem.Enabled = false;
                }
            }
        }
        #endregion

        #region"Función para cargar la información del grid invoiceslAUDITAnet + GetInvoicesByTban"

        /// <summary>
        /// Rebuilds a CLS_gMaestraInfo from a checked grid row, which must be a DataRowView. The ID
        /// comes from the row's first item, and every other field is then read from the row that
        /// the same table returns for the filter ID={id}, for example ID=57. Money and date columns
        /// are unboxed directly, so they must hold double and DateTime values. Cancelado and
        /// IsValid are true only when their text is exactly 1. Any failure, including a filter that
        /// matches no row, is rethrown with only its message.
        /// </summary>
        private LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo GetMaestraFromGrid(Object RowObject)
        {
            try
            {
                CLS_gMaestraInfo myMaestra = new CLS_gMaestraInfo();

                DataRowView RowValue = (DataRowView)RowObject;
                // Relies on ID being the first column of the bound table.
                myMaestra.ID = Convert.ToInt32(RowValue.Row.ItemArray[0].ToString());

                string strCurrentRowFilter = String.Format("ID={0}", myMaestra.ID);

                myMaestra.uuid = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["UUID"].ToString();
                myMaestra.Serie = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["Serie"].ToString();
                myMaestra.Folio = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["Folio"].ToString();
                myMaestra.RFCEmisor = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["RFCEmisor"].ToString();
                myMaestra.RazonSocialEmisor = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["RazonSocialEmisor"].ToString();
                myMaestra.RFCReceptor = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["RFCReceptor"].ToString();
                myMaestra.RazonSocialReceptor = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["RazonSocialReceptor"].ToString();
                myMaestra.Origen = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["Origen"].ToString();
                myMaestra.TipoComprobante = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["TipoComprobante"].ToString();
                myMaestra.FechaFacturacion = (DateTime)RowValue.Row.Table.Select(strCurrentRowFilter)[0]["FechaFacturacion"];
                myMaestra.FechaTimbrado = (DateTime)RowValue.Row.Table.Select(strCurrentRowFilter)[0]["FechaTimbrado"];
                myMaestra.FormaDePago = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["FormaDePago"].ToString();
                myMaestra.MetodoDePago = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["MetodoDePago"].ToString();
                myMaestra.Moneda = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["Moneda"].ToString();
                myMaestra.TipoDeCambio = (double)RowValue.Row.Table.Select(strCurrentRowFilter)[0]["TipoCambio"];
                myMaestra.Subtotal = (double)RowValue.Row.Table.Select(strCurrentRowFilter)[0]["Subtotal"];
                myMaestra.Iva = (double)RowValue.Row.Table.Select(strCurrentRowFilter)[0]["Iva"];
                myMaestra.Total = (double)RowValue.Row.Table.Select(strCurrentRowFilter)[0]["Total"];
                myMaestra.Año = Convert.ToInt32(RowValue.Row.Table.Select(strCurrentRowFilter)[0]["Anio"].ToString());
                myMaestra.Mes = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["Mes"].ToString();
                DateTime tmpFecha;
                // TryParse leaves DateTime.MinValue when FechaPago is null or not a date, so a
                // missing payment date does not stop the read.
                DateTime.TryParse(Convert.ToString(RowValue.Row.Table.Select(strCurrentRowFilter)[0]["FechaPago"]), out tmpFecha);
                myMaestra.FechaPago = tmpFecha;
                myMaestra.ClaveNomina = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["ClaveNomina"].ToString();
                myMaestra.TipoNomina = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["TipoNomina"].ToString();
                myMaestra.PeriodicidadPago = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["PeriodicidadPago"].ToString();
                myMaestra.VersionCFDI = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["Version"].ToString();
                myMaestra.AgrupacionId = Convert.ToInt32(RowValue.Row.Table.Select(strCurrentRowFilter)[0]["AgrupacionId"].ToString());
                string CanceladoQuery = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["Cancelado"].ToString();
                myMaestra.Cancelado = CanceladoQuery != "1" ? false : true;
                myMaestra.Descuento = (double)RowValue.Row.Table.Select(strCurrentRowFilter)[0]["Descuento"];
                myMaestra.IdPDF = Convert.ToInt32(RowValue.Row.Table.Select(strCurrentRowFilter)[0]["IdPDF"].ToString());
                myMaestra.ISHImporte = (double)RowValue.Row.Table.Select(strCurrentRowFilter)[0]["ISHImporte"];
                myMaestra.ISHPorcentaje = (double)RowValue.Row.Table.Select(strCurrentRowFilter)[0]["ISHPorcentaje"];
                string IsValidQuery = RowValue.Row.Table.Select(strCurrentRowFilter)[0]["IsValid"].ToString();
                myMaestra.IsValid = IsValidQuery != "1" ? false : true;

                return myMaestra;

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region "Exportacion Lineal"
        /// <summary>
        /// Runs the linear payments report for the year and month shown on screen; a search must
        /// have filled the grid first. The satellite's master business object fetches or creates
        /// the report id, and 0 means no report is available. Parameters go in as year, then month,
        /// the month taken from the list position plus one, so Marzo gives 3.
        /// </summary>
        private void ExportacionLineal_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    Int32 myReportId = 0;
                    if (ImportGrid1View.RowCount <= 0)
                    {
                        throw new Exception("Primero debe seleccionar el periodo a utilizar y hacer click sobre el botón buscar.");
                    }
                    if (this.CurrentSatellite == SatelliteType.AuditaNET)
                    {
                        LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL gmaestra = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();
                        myReportId = gmaestra.GetOrCreateReporteComprobantesConPagoLineal();
                    }
                    else
                    {
                        LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL gmaestra = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
                        myReportId = gmaestra.GetOrCreateReporteComprobantesConPagoLineal();

                    }
                    if (myReportId == 0)
                    {
                        throw new Exception("No tengo el id del reporte Comprobantes Con Pago Lineal.");
                    }
                    int myYear = Convert.ToInt32(this.AnioSpinEdit.EditValue);
                    int myMonth = this.MonthComboBoxEdit.SelectedIndex + 1;
                    System.Collections.ArrayList myParameters = new System.Collections.ArrayList();
                    myParameters.Add(myYear);
                    myParameters.Add(myMonth);
                    CLS_Report myReport = new CLS_Report();
                    myReport.PerformReport(myReportId, myParameters, 0);
                }
                catch (Exception ex)
                {

                    MessageBox.Show(ex.Message, "Información");
                }
                finally
                {
                    // Closes a wait form only if one is still open; this method opens none itself.
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }
        #endregion

        #region "Windows Form Designer generated code"
        private System.ComponentModel.IContainer components;
        internal DevExpress.XtraBars.Ribbon.RibbonPage RibbonPage1;
        private DevExpress.XtraEditors.SplitContainerControl splitContainerControl1;
        /// <summary>
        /// Grid control that the LOADGRID step binds. Its level tree shows payments, credit notes
        /// and generic payments under each master row, through relations named Pagos, Notas de
        /// Crédito and PagosERP.
        /// </summary>
        internal DevExpress.XtraGrid.GridControl ImportGrid2Control1;
        /// <summary>
        /// Main view, grouped through its four sorted columns by origin, voucher type, payment
        /// method and currency; the checkbox selector and the saved layouts belong to this view.
        /// </summary>
        internal DevExpress.XtraGrid.Views.Grid.GridView ImportGrid1View;
        internal DevExpress.XtraGrid.Columns.GridColumn IdGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn OrigenGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn SerieGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn FolioGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn FechaTimbradoGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn RFCEmisorGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn RFCReceptorGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn TotalGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn AgrupacionGridColumn;
        internal DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit AgrupacionRepositoryItemLookUpEdit;
        internal DevExpress.XtraGrid.Columns.GridColumn TipoComprobanteGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn RazonSocialEmisorGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn RazonSocialReceptorGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn UUIDGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn SubTotalGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn IvaGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn MonedaGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn IsCancelledGridColumn;
        internal DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit IsCancelledRepositoryItemCheckEdit;
        internal DevExpress.XtraGrid.Columns.GridColumn MessageGridColumn;
        internal DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit RepositoryItemMemoEdit1;
        internal DevExpress.XtraGrid.Columns.GridColumn IsValidGridColumn;
        internal DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit IsValidRepositoryItemCheckEdit;
        internal DevExpress.XtraGrid.Columns.GridColumn TipoNominaGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn PeriodicidadGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn PolizaGeneradaGridColumn;
        internal DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit PolizaGeneradaRepositoryItemCheckEdit;
        internal DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit RPTRepositoryItemLookUpEdit;
        /// <summary>
        /// Holds Enero to Diciembre. Its index plus one is the month number, and its text is the
        /// month name sent to the first query.
        /// </summary>
        internal DevExpress.XtraEditors.ComboBoxEdit MonthComboBoxEdit;
        internal DevExpress.XtraEditors.LabelControl LabelControl2;
        internal DevExpress.XtraEditors.LabelControl LabelControl1;
        /// <summary>
        /// Year entered as an integer; the search rejects values below 2011.
        /// </summary>
        internal DevExpress.XtraEditors.SpinEdit AnioSpinEdit;
        private DevExpress.XtraBars.Ribbon.RibbonPage OpcionesribbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup VisoresribbonPageGroup;
        private DevExpress.XtraBars.BarButtonItem SeleccionarSINFbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem VerXMLbarButtonItem;
        private DevExpress.Utils.ImageCollection Largeimage;
        private DevExpress.XtraBars.BarButtonItem VerPrintFormatBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DownloadXMLbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem AgrupacionBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem CambiarañoBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem CancelarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ShowCancelledbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ShowInfobarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExpandbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ColapsebarButtonItem;
        private DevExpress.XtraBars.BarButtonItem FilterbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem SearchbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExportExcelbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem PrintPreviewbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup DownloadsribbonPageGroup;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ToolsribbonPageGroup;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup OptionsribbonPageGroup;
        private DevExpress.XtraGrid.Columns.GridColumn FechaEmisiongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DescuentoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn PorcentajeISHGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn ImporteISHGridColumn;
        /// <summary>
        /// More than a label: its text is the quoted origin list that LoadUserPermissions builds
        /// and the search passes to the queries.
        /// </summary>
        private DevExpress.XtraEditors.LabelControl OrigenlabelControl;
        private DevExpress.XtraBars.BarButtonItem DownLoadPDFbarButtonItem;
        internal DevExpress.XtraGrid.Columns.GridColumn VersionGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn FormaDePagoGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn MetodoDePagoGridColumn;
        private DevExpress.XtraBars.BarButtonItem ExportarZalbenobarButtonItem;
        internal DevExpress.XtraEditors.SimpleButton SearchSimpleButton;
        private DevExpress.XtraGrid.Columns.GridColumn AddendagridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private DevExpress.XtraGrid.Views.Grid.GridView PagosGridView;
        private DevExpress.XtraGrid.Columns.GridColumn FechaPagoPagoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDPagoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SeriePagoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FolioPagoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ParcialidadPagoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImportePagoColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SaldoAntGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SaldoActGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImportePagadoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDDoctoRelGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn CanceladoPagoGridColumn;
        internal DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit2;
        private DevExpress.XtraGrid.Columns.GridColumn MonedaPagoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoCambioPagoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalPagadoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn PagadoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoDocumentoGridColumn;
        private DevExpress.XtraGrid.Views.Grid.GridView NotasDeCreditoGridView;
        private DevExpress.XtraGrid.Columns.GridColumn FechaPagoNCGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDNCGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SerieNCGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FolioNCGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MonedaNCGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoCambioNCGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImporteNCColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImporteNCPagadoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn CanceladoNCGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDDoctoRelNCGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalDePagosGridColumn;
        private DevExpress.XtraGrid.Views.Grid.GridView PagosERPGridView;
        private DevExpress.XtraGrid.Columns.GridColumn FechaPagoGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SerieGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FolioGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MonedaGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoCambioGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImporteGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImportePagadoGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn CanceladoGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDDoctoRelGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalDePagosGenericosGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn PolizaGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ReferenciaGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn InfoAdicionalGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalDeNotasGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SaldoGridColumn;
        /// <summary>
        /// Wait form shown during the PDF export; the PDF and linear-export actions close it in
        /// finally.
        /// </summary>
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private DevExpress.XtraBars.BarButtonItem ExportacionLineal;

        /// <summary>
        /// Disposes the designer's component container, then lets the base form release everything
        /// else.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer-built layout. The RelationName of each level node has to match a relation name
        /// in the DataSet bound to the grid. The form's Load, Activated and FormClosing handlers
        /// and the main view's row-style and display-text handlers are wired here.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            DevExpress.XtraGrid.GridLevelNode gridLevelNode1 = new DevExpress.XtraGrid.GridLevelNode();
            DevExpress.XtraGrid.GridLevelNode gridLevelNode2 = new DevExpress.XtraGrid.GridLevelNode();
            DevExpress.XtraGrid.GridLevelNode gridLevelNode3 = new DevExpress.XtraGrid.GridLevelNode();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC260011));
            this.PagosGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.TipoDocumentoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaPagoPagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDPagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SeriePagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FolioPagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MonedaPagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoCambioPagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ParcialidadPagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImportePagoColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImportePagadoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SaldoAntGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SaldoActGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CanceladoPagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.UUIDDoctoRelGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImportGrid2Control1 = new DevExpress.XtraGrid.GridControl();
            this.NotasDeCreditoGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.FechaPagoNCGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDNCGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SerieNCGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FolioNCGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MonedaNCGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoCambioNCGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImporteNCColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImporteNCPagadoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CanceladoNCGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDDoctoRelNCGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PagosERPGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.FechaPagoGenericoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDGenericoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SerieGenericoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FolioGenericoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MonedaGenericoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoCambioGenericoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImporteGenericoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImportePagadoGenericoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CanceladoGenericoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDDoctoRelGenericoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PolizaGenericoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ReferenciaGenericoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.InfoAdicionalGenericoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImportGrid1View = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.IdGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.OrigenGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SerieGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FolioGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaEmisiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaTimbradoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCEmisorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCReceptorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DescuentoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.AgrupacionGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.AgrupacionRepositoryItemLookUpEdit = new DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit();
            this.TipoComprobanteGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RazonSocialEmisorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RazonSocialReceptorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SubTotalGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IvaGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MonedaGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IsCancelledGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IsCancelledRepositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.MessageGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RepositoryItemMemoEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit();
            this.IsValidGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IsValidRepositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.TipoNominaGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PeriodicidadGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PolizaGeneradaGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PolizaGeneradaRepositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.PorcentajeISHGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImporteISHGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.VersionGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FormaDePagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MetodoDePagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.AddendagridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.TotalDePagosGenericosGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalDePagosGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalDeNotasGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalPagadoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SaldoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PagadoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RPTRepositoryItemLookUpEdit = new DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit();
            this.RibbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.MonthComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.LabelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.LabelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.AnioSpinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.splitContainerControl1 = new DevExpress.XtraEditors.SplitContainerControl();
            this.OpcionesribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.VisoresribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.VerXMLbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.VerPrintFormatBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DownloadsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.DownloadXMLbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DownLoadPDFbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ToolsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.AgrupacionBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.CambiarañoBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.CancelarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ShowCancelledbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ShowInfobarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExportarZalbenobarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.OptionsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ExpandbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ColapsebarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.FilterbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.SearchbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExportExcelbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.PrintPreviewbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.SeleccionarSINFbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.Largeimage = new DevExpress.Utils.ImageCollection(this.components);
            this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), true, true);
            this.OrigenlabelControl = new DevExpress.XtraEditors.LabelControl();
            this.SearchSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.ExportacionLineal = new DevExpress.XtraBars.BarButtonItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PagosGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ImportGrid2Control1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NotasDeCreditoGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PagosERPGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ImportGrid1View)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AgrupacionRepositoryItemLookUpEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.IsCancelledRepositoryItemCheckEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemMemoEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.IsValidRepositoryItemCheckEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PolizaGeneradaRepositoryItemCheckEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RPTRepositoryItemLookUpEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerControl1)).BeginInit();
            this.splitContainerControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.Largeimage)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.SeleccionarSINFbarButtonItem,
            this.VerXMLbarButtonItem,
            this.VerPrintFormatBarButtonItem,
            this.DownloadXMLbarButtonItem,
            this.AgrupacionBarButtonItem,
            this.CambiarañoBarButtonItem,
            this.CancelarbarButtonItem,
            this.ShowCancelledbarButtonItem,
            this.ShowInfobarButtonItem,
            this.ExpandbarButtonItem,
            this.ColapsebarButtonItem,
            this.FilterbarButtonItem,
            this.SearchbarButtonItem,
            this.ExportExcelbarButtonItem,
            this.PrintPreviewbarButtonItem,
            this.DownLoadPDFbarButtonItem,
            this.ExportarZalbenobarButtonItem,
            this.ExportacionLineal});
            this.RibbonControl.LargeImages = this.Largeimage;
            this.RibbonControl.MaxItemId = 29;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.OpcionesribbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(1018, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.OrigenlabelControl);
            this.ClientPanel.Controls.Add(this.splitContainerControl1);
            this.ClientPanel.Controls.Add(this.MonthComboBoxEdit);
            this.ClientPanel.Controls.Add(this.LabelControl2);
            this.ClientPanel.Controls.Add(this.LabelControl1);
            this.ClientPanel.Controls.Add(this.SearchSimpleButton);
            this.ClientPanel.Controls.Add(this.AnioSpinEdit);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(1018, 417);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(5, "filter.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(6, "toggle_collapse_alt.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(7, "toggle_expand_alt.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(8, "download.png");
            // 
            // PagosGridView
            // 
            this.PagosGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.TipoDocumentoGridColumn,
            this.FechaPagoPagoGridColumn,
            this.UUIDPagoGridColumn,
            this.SeriePagoGridColumn,
            this.FolioPagoGridColumn,
            this.MonedaPagoGridColumn,
            this.TipoCambioPagoGridColumn,
            this.ParcialidadPagoGridColumn,
            this.ImportePagoColumn,
            this.ImportePagadoGridColumn,
            this.SaldoAntGridColumn,
            this.SaldoActGridColumn,
            this.CanceladoPagoGridColumn,
            this.UUIDDoctoRelGridColumn});
            this.PagosGridView.GridControl = this.ImportGrid2Control1;
            this.PagosGridView.Name = "PagosGridView";
            this.PagosGridView.OptionsView.ShowGroupPanel = false;
            this.PagosGridView.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler(this.PagosGridView_RowStyle);
            // 
            // TipoDocumentoGridColumn
            // 
            this.TipoDocumentoGridColumn.Caption = "Documento";
            this.TipoDocumentoGridColumn.FieldName = "TipoDocumento";
            this.TipoDocumentoGridColumn.Name = "TipoDocumentoGridColumn";
            // 
            // FechaPagoPagoGridColumn
            // 
            this.FechaPagoPagoGridColumn.Caption = "Fecha de Pago";
            this.FechaPagoPagoGridColumn.FieldName = "FechaPagoPago";
            this.FechaPagoPagoGridColumn.Name = "FechaPagoPagoGridColumn";
            this.FechaPagoPagoGridColumn.OptionsColumn.AllowEdit = false;
            this.FechaPagoPagoGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaPagoPagoGridColumn.Visible = true;
            this.FechaPagoPagoGridColumn.VisibleIndex = 0;
            // 
            // UUIDPagoGridColumn
            // 
            this.UUIDPagoGridColumn.Caption = "UUID de Pago";
            this.UUIDPagoGridColumn.FieldName = "UUIDPago";
            this.UUIDPagoGridColumn.MinWidth = 50;
            this.UUIDPagoGridColumn.Name = "UUIDPagoGridColumn";
            this.UUIDPagoGridColumn.OptionsColumn.AllowEdit = false;
            this.UUIDPagoGridColumn.OptionsColumn.ReadOnly = true;
            this.UUIDPagoGridColumn.Visible = true;
            this.UUIDPagoGridColumn.VisibleIndex = 1;
            // 
            // SeriePagoGridColumn
            // 
            this.SeriePagoGridColumn.Caption = "Serie";
            this.SeriePagoGridColumn.FieldName = "SeriePago";
            this.SeriePagoGridColumn.Name = "SeriePagoGridColumn";
            this.SeriePagoGridColumn.OptionsColumn.AllowEdit = false;
            this.SeriePagoGridColumn.OptionsColumn.ReadOnly = true;
            this.SeriePagoGridColumn.Visible = true;
            this.SeriePagoGridColumn.VisibleIndex = 2;
            // 
            // FolioPagoGridColumn
            // 
            this.FolioPagoGridColumn.Caption = "Folio";
            this.FolioPagoGridColumn.FieldName = "FolioPago";
            this.FolioPagoGridColumn.Name = "FolioPagoGridColumn";
            this.FolioPagoGridColumn.OptionsColumn.AllowEdit = false;
            this.FolioPagoGridColumn.OptionsColumn.ReadOnly = true;
            this.FolioPagoGridColumn.Visible = true;
            this.FolioPagoGridColumn.VisibleIndex = 3;
            // 
            // MonedaPagoGridColumn
            // 
            this.MonedaPagoGridColumn.Caption = "Moneda";
            this.MonedaPagoGridColumn.FieldName = "MonedaPago";
            this.MonedaPagoGridColumn.Name = "MonedaPagoGridColumn";
            this.MonedaPagoGridColumn.Visible = true;
            this.MonedaPagoGridColumn.VisibleIndex = 4;
            // 
            // TipoCambioPagoGridColumn
            // 
            this.TipoCambioPagoGridColumn.Caption = "Tipo de Cambio";
            this.TipoCambioPagoGridColumn.FieldName = "TipoCambioPago";
            this.TipoCambioPagoGridColumn.Name = "TipoCambioPagoGridColumn";
            this.TipoCambioPagoGridColumn.OptionsColumn.AllowEdit = false;
            this.TipoCambioPagoGridColumn.OptionsColumn.ReadOnly = true;
            this.TipoCambioPagoGridColumn.Visible = true;
            this.TipoCambioPagoGridColumn.VisibleIndex = 5;
            // 
            // ParcialidadPagoGridColumn
            // 
            this.ParcialidadPagoGridColumn.Caption = "Num. Parcialidad";
            this.ParcialidadPagoGridColumn.FieldName = "ParcialidadPago";
            this.ParcialidadPagoGridColumn.Name = "ParcialidadPagoGridColumn";
            this.ParcialidadPagoGridColumn.OptionsColumn.AllowEdit = false;
            this.ParcialidadPagoGridColumn.OptionsColumn.ReadOnly = true;
            this.ParcialidadPagoGridColumn.Visible = true;
            this.ParcialidadPagoGridColumn.VisibleIndex = 6;
            // 
            // ImportePagoColumn
            // 
            this.ImportePagoColumn.Caption = "Total del Pago";
            this.ImportePagoColumn.DisplayFormat.FormatString = "C";
            this.ImportePagoColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.ImportePagoColumn.FieldName = "ImportePago";
            this.ImportePagoColumn.Name = "ImportePagoColumn";
            this.ImportePagoColumn.OptionsColumn.AllowEdit = false;
            this.ImportePagoColumn.OptionsColumn.ReadOnly = true;
            this.ImportePagoColumn.Visible = true;
            this.ImportePagoColumn.VisibleIndex = 7;
            // 
            // ImportePagadoGridColumn
            // 
            this.ImportePagadoGridColumn.Caption = "Importe Pagado";
            this.ImportePagadoGridColumn.DisplayFormat.FormatString = "C";
            this.ImportePagadoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.ImportePagadoGridColumn.FieldName = "ImportePagado";
            this.ImportePagadoGridColumn.Name = "ImportePagadoGridColumn";
            this.ImportePagadoGridColumn.OptionsColumn.AllowEdit = false;
            this.ImportePagadoGridColumn.OptionsColumn.ReadOnly = true;
            this.ImportePagadoGridColumn.Visible = true;
            this.ImportePagadoGridColumn.VisibleIndex = 8;
            // 
            // SaldoAntGridColumn
            // 
            this.SaldoAntGridColumn.Caption = "Saldo Anterior";
            this.SaldoAntGridColumn.DisplayFormat.FormatString = "C";
            this.SaldoAntGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.SaldoAntGridColumn.FieldName = "SaldoAnterior";
            this.SaldoAntGridColumn.Name = "SaldoAntGridColumn";
            this.SaldoAntGridColumn.OptionsColumn.AllowEdit = false;
            this.SaldoAntGridColumn.OptionsColumn.ReadOnly = true;
            this.SaldoAntGridColumn.Visible = true;
            this.SaldoAntGridColumn.VisibleIndex = 9;
            // 
            // SaldoActGridColumn
            // 
            this.SaldoActGridColumn.Caption = "Saldo Actual";
            this.SaldoActGridColumn.DisplayFormat.FormatString = "C";
            this.SaldoActGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.SaldoActGridColumn.FieldName = "SaldoActual";
            this.SaldoActGridColumn.Name = "SaldoActGridColumn";
            this.SaldoActGridColumn.OptionsColumn.AllowEdit = false;
            this.SaldoActGridColumn.OptionsColumn.ReadOnly = true;
            this.SaldoActGridColumn.Visible = true;
            this.SaldoActGridColumn.VisibleIndex = 10;
            // 
            // CanceladoPagoGridColumn
            // 
            this.CanceladoPagoGridColumn.Caption = "Cancelado";
            this.CanceladoPagoGridColumn.ColumnEdit = this.repositoryItemCheckEdit2;
            this.CanceladoPagoGridColumn.FieldName = "CanceladoPago";
            this.CanceladoPagoGridColumn.Name = "CanceladoPagoGridColumn";
            // 
            // repositoryItemCheckEdit2
            // 
            this.repositoryItemCheckEdit2.AutoHeight = false;
            this.repositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14;
            this.repositoryItemCheckEdit2.Name = "repositoryItemCheckEdit2";
            this.repositoryItemCheckEdit2.ReadOnly = true;
            // 
            // UUIDDoctoRelGridColumn
            // 
            this.UUIDDoctoRelGridColumn.Caption = "UUIDDoctoRel";
            this.UUIDDoctoRelGridColumn.FieldName = "UUIDDoctoRel";
            this.UUIDDoctoRelGridColumn.Name = "UUIDDoctoRelGridColumn";
            // 
            // ImportGrid2Control1
            // 
            this.ImportGrid2Control1.Dock = System.Windows.Forms.DockStyle.Fill;
            gridLevelNode1.LevelTemplate = this.PagosGridView;
            gridLevelNode1.RelationName = "Pagos";
            gridLevelNode2.LevelTemplate = this.NotasDeCreditoGridView;
            gridLevelNode2.RelationName = "Notas de Crédito";
            gridLevelNode3.LevelTemplate = this.PagosERPGridView;
            gridLevelNode3.RelationName = "PagosERP";
            this.ImportGrid2Control1.LevelTree.Nodes.AddRange(new DevExpress.XtraGrid.GridLevelNode[] {
            gridLevelNode1,
            gridLevelNode2,
            gridLevelNode3});
            this.ImportGrid2Control1.Location = new System.Drawing.Point(0, 0);
            this.ImportGrid2Control1.MainView = this.ImportGrid1View;
            this.ImportGrid2Control1.MenuManager = this.RibbonControl;
            this.ImportGrid2Control1.Name = "ImportGrid2Control1";
            this.ImportGrid2Control1.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.AgrupacionRepositoryItemLookUpEdit,
            this.RPTRepositoryItemLookUpEdit,
            this.IsCancelledRepositoryItemCheckEdit,
            this.RepositoryItemMemoEdit1,
            this.IsValidRepositoryItemCheckEdit,
            this.PolizaGeneradaRepositoryItemCheckEdit,
            this.repositoryItemCheckEdit1,
            this.repositoryItemCheckEdit2});
            this.ImportGrid2Control1.Size = new System.Drawing.Size(1013, 382);
            this.ImportGrid2Control1.TabIndex = 16;
            this.ImportGrid2Control1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.NotasDeCreditoGridView,
            this.PagosERPGridView,
            this.ImportGrid1View,
            this.PagosGridView});
            // 
            // NotasDeCreditoGridView
            // 
            this.NotasDeCreditoGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.FechaPagoNCGridColumn,
            this.UUIDNCGridColumn,
            this.SerieNCGridColumn,
            this.FolioNCGridColumn,
            this.MonedaNCGridColumn,
            this.TipoCambioNCGridColumn,
            this.ImporteNCColumn,
            this.ImporteNCPagadoGridColumn,
            this.CanceladoNCGridColumn,
            this.UUIDDoctoRelNCGridColumn});
            this.NotasDeCreditoGridView.GridControl = this.ImportGrid2Control1;
            this.NotasDeCreditoGridView.Name = "NotasDeCreditoGridView";
            this.NotasDeCreditoGridView.OptionsView.ShowGroupPanel = false;
            this.NotasDeCreditoGridView.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler(this.NotasDeCreditoGridView_RowStyle);
            // 
            // FechaPagoNCGridColumn
            // 
            this.FechaPagoNCGridColumn.Caption = "Fecha de Pago";
            this.FechaPagoNCGridColumn.FieldName = "FechaPagoNC";
            this.FechaPagoNCGridColumn.Name = "FechaPagoNCGridColumn";
            this.FechaPagoNCGridColumn.OptionsColumn.AllowEdit = false;
            this.FechaPagoNCGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaPagoNCGridColumn.Visible = true;
            this.FechaPagoNCGridColumn.VisibleIndex = 0;
            // 
            // UUIDNCGridColumn
            // 
            this.UUIDNCGridColumn.Caption = "UUID de Nota de Crédito";
            this.UUIDNCGridColumn.FieldName = "UUIDNC";
            this.UUIDNCGridColumn.Name = "UUIDNCGridColumn";
            this.UUIDNCGridColumn.OptionsColumn.AllowEdit = false;
            this.UUIDNCGridColumn.OptionsColumn.ReadOnly = true;
            this.UUIDNCGridColumn.Visible = true;
            this.UUIDNCGridColumn.VisibleIndex = 1;
            // 
            // SerieNCGridColumn
            // 
            this.SerieNCGridColumn.Caption = "Serie";
            this.SerieNCGridColumn.FieldName = "SerieNC";
            this.SerieNCGridColumn.Name = "SerieNCGridColumn";
            this.SerieNCGridColumn.OptionsColumn.AllowEdit = false;
            this.SerieNCGridColumn.OptionsColumn.ReadOnly = true;
            this.SerieNCGridColumn.Visible = true;
            this.SerieNCGridColumn.VisibleIndex = 2;
            // 
            // FolioNCGridColumn
            // 
            this.FolioNCGridColumn.Caption = "Folio";
            this.FolioNCGridColumn.FieldName = "FolioNC";
            this.FolioNCGridColumn.Name = "FolioNCGridColumn";
            this.FolioNCGridColumn.OptionsColumn.AllowEdit = false;
            this.FolioNCGridColumn.OptionsColumn.ReadOnly = true;
            this.FolioNCGridColumn.Visible = true;
            this.FolioNCGridColumn.VisibleIndex = 3;
            // 
            // MonedaNCGridColumn
            // 
            this.MonedaNCGridColumn.Caption = "Moneda";
            this.MonedaNCGridColumn.FieldName = "MonedaNC";
            this.MonedaNCGridColumn.Name = "MonedaNCGridColumn";
            this.MonedaNCGridColumn.OptionsColumn.AllowEdit = false;
            this.MonedaNCGridColumn.OptionsColumn.ReadOnly = true;
            this.MonedaNCGridColumn.Visible = true;
            this.MonedaNCGridColumn.VisibleIndex = 4;
            // 
            // TipoCambioNCGridColumn
            // 
            this.TipoCambioNCGridColumn.Caption = "Tipo de Cambio";
            this.TipoCambioNCGridColumn.FieldName = "TipoCambioNC";
            this.TipoCambioNCGridColumn.Name = "TipoCambioNCGridColumn";
            this.TipoCambioNCGridColumn.OptionsColumn.AllowEdit = false;
            this.TipoCambioNCGridColumn.OptionsColumn.ReadOnly = true;
            this.TipoCambioNCGridColumn.Visible = true;
            this.TipoCambioNCGridColumn.VisibleIndex = 5;
            // 
            // ImporteNCColumn
            // 
            this.ImporteNCColumn.Caption = "Total del Pago";
            this.ImporteNCColumn.DisplayFormat.FormatString = "C";
            this.ImporteNCColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.ImporteNCColumn.FieldName = "ImporteNC";
            this.ImporteNCColumn.Name = "ImporteNCColumn";
            this.ImporteNCColumn.OptionsColumn.AllowEdit = false;
            this.ImporteNCColumn.OptionsColumn.ReadOnly = true;
            this.ImporteNCColumn.Visible = true;
            this.ImporteNCColumn.VisibleIndex = 6;
            // 
            // ImporteNCPagadoGridColumn
            // 
            this.ImporteNCPagadoGridColumn.Caption = "Importe Pagado";
            this.ImporteNCPagadoGridColumn.DisplayFormat.FormatString = "C";
            this.ImporteNCPagadoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.ImporteNCPagadoGridColumn.FieldName = "ImporteNCPagado";
            this.ImporteNCPagadoGridColumn.Name = "ImporteNCPagadoGridColumn";
            this.ImporteNCPagadoGridColumn.OptionsColumn.AllowEdit = false;
            this.ImporteNCPagadoGridColumn.OptionsColumn.ReadOnly = true;
            this.ImporteNCPagadoGridColumn.Visible = true;
            this.ImporteNCPagadoGridColumn.VisibleIndex = 7;
            // 
            // CanceladoNCGridColumn
            // 
            this.CanceladoNCGridColumn.Caption = "Cancelado";
            this.CanceladoNCGridColumn.FieldName = "CanceladoNC";
            this.CanceladoNCGridColumn.Name = "CanceladoNCGridColumn";
            this.CanceladoNCGridColumn.OptionsColumn.AllowEdit = false;
            this.CanceladoNCGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // UUIDDoctoRelNCGridColumn
            // 
            this.UUIDDoctoRelNCGridColumn.Caption = "UUIDDoctoRelNC";
            this.UUIDDoctoRelNCGridColumn.FieldName = "UUIDDoctoRelNC";
            this.UUIDDoctoRelNCGridColumn.Name = "UUIDDoctoRelNCGridColumn";
            this.UUIDDoctoRelNCGridColumn.OptionsColumn.AllowEdit = false;
            this.UUIDDoctoRelNCGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // PagosERPGridView
            // 
            this.PagosERPGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.FechaPagoGenericoGridColumn,
            this.UUIDGenericoGridColumn,
            this.SerieGenericoGridColumn,
            this.FolioGenericoGridColumn,
            this.MonedaGenericoGridColumn,
            this.TipoCambioGenericoGridColumn,
            this.ImporteGenericoGridColumn,
            this.ImportePagadoGenericoGridColumn,
            this.CanceladoGenericoGridColumn,
            this.UUIDDoctoRelGenericoGridColumn,
            this.PolizaGenericoGridColumn,
            this.ReferenciaGenericoGridColumn,
            this.InfoAdicionalGenericoGridColumn});
            this.PagosERPGridView.GridControl = this.ImportGrid2Control1;
            this.PagosERPGridView.Name = "PagosERPGridView";
            this.PagosERPGridView.OptionsView.ShowGroupPanel = false;
            this.PagosERPGridView.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler(this.PagosERPGridView_RowStyle);
            // 
            // FechaPagoGenericoGridColumn
            // 
            this.FechaPagoGenericoGridColumn.Caption = "Fecha de Pago";
            this.FechaPagoGenericoGridColumn.FieldName = "FECHAPAGOGENERICO";
            this.FechaPagoGenericoGridColumn.Name = "FechaPagoGenericoGridColumn";
            this.FechaPagoGenericoGridColumn.OptionsColumn.AllowEdit = false;
            this.FechaPagoGenericoGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaPagoGenericoGridColumn.Visible = true;
            this.FechaPagoGenericoGridColumn.VisibleIndex = 0;
            // 
            // UUIDGenericoGridColumn
            // 
            this.UUIDGenericoGridColumn.Caption = "UUID de Pago";
            this.UUIDGenericoGridColumn.FieldName = "UUIDGENERICO";
            this.UUIDGenericoGridColumn.Name = "UUIDGenericoGridColumn";
            this.UUIDGenericoGridColumn.OptionsColumn.AllowEdit = false;
            this.UUIDGenericoGridColumn.OptionsColumn.ReadOnly = true;
            this.UUIDGenericoGridColumn.Visible = true;
            this.UUIDGenericoGridColumn.VisibleIndex = 1;
            // 
            // SerieGenericoGridColumn
            // 
            this.SerieGenericoGridColumn.Caption = "Serie";
            this.SerieGenericoGridColumn.FieldName = "SERIEGENERICO";
            this.SerieGenericoGridColumn.Name = "SerieGenericoGridColumn";
            this.SerieGenericoGridColumn.OptionsColumn.AllowEdit = false;
            this.SerieGenericoGridColumn.OptionsColumn.ReadOnly = true;
            this.SerieGenericoGridColumn.Visible = true;
            this.SerieGenericoGridColumn.VisibleIndex = 2;
            // 
            // FolioGenericoGridColumn
            // 
            this.FolioGenericoGridColumn.Caption = "Folio";
            this.FolioGenericoGridColumn.FieldName = "FOLIOGENERICO";
            this.FolioGenericoGridColumn.Name = "FolioGenericoGridColumn";
            this.FolioGenericoGridColumn.OptionsColumn.AllowEdit = false;
            this.FolioGenericoGridColumn.OptionsColumn.ReadOnly = true;
            this.FolioGenericoGridColumn.Visible = true;
            this.FolioGenericoGridColumn.VisibleIndex = 3;
            // 
            // MonedaGenericoGridColumn
            // 
            this.MonedaGenericoGridColumn.Caption = "Moneda";
            this.MonedaGenericoGridColumn.FieldName = "MONEDAGENERICO";
            this.MonedaGenericoGridColumn.Name = "MonedaGenericoGridColumn";
            this.MonedaGenericoGridColumn.OptionsColumn.AllowEdit = false;
            this.MonedaGenericoGridColumn.OptionsColumn.ReadOnly = true;
            this.MonedaGenericoGridColumn.Visible = true;
            this.MonedaGenericoGridColumn.VisibleIndex = 4;
            // 
            // TipoCambioGenericoGridColumn
            // 
            this.TipoCambioGenericoGridColumn.Caption = "Tipo de Cambio";
            this.TipoCambioGenericoGridColumn.FieldName = "TIPOCAMBIOGENERICO";
            this.TipoCambioGenericoGridColumn.Name = "TipoCambioGenericoGridColumn";
            this.TipoCambioGenericoGridColumn.OptionsColumn.AllowEdit = false;
            this.TipoCambioGenericoGridColumn.OptionsColumn.ReadOnly = true;
            this.TipoCambioGenericoGridColumn.Visible = true;
            this.TipoCambioGenericoGridColumn.VisibleIndex = 5;
            // 
            // ImporteGenericoGridColumn
            // 
            this.ImporteGenericoGridColumn.Caption = "Total del Pago";
            this.ImporteGenericoGridColumn.DisplayFormat.FormatString = "C";
            this.ImporteGenericoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.ImporteGenericoGridColumn.FieldName = "IMPORTEGENERICO";
            this.ImporteGenericoGridColumn.Name = "ImporteGenericoGridColumn";
            this.ImporteGenericoGridColumn.OptionsColumn.AllowEdit = false;
            this.ImporteGenericoGridColumn.OptionsColumn.ReadOnly = true;
            this.ImporteGenericoGridColumn.Visible = true;
            this.ImporteGenericoGridColumn.VisibleIndex = 6;
            // 
            // ImportePagadoGenericoGridColumn
            // 
            this.ImportePagadoGenericoGridColumn.Caption = "Importe Pagado";
            this.ImportePagadoGenericoGridColumn.DisplayFormat.FormatString = "C";
            this.ImportePagadoGenericoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.ImportePagadoGenericoGridColumn.FieldName = "IMPORTEPAGADOGENERICO";
            this.ImportePagadoGenericoGridColumn.Name = "ImportePagadoGenericoGridColumn";
            this.ImportePagadoGenericoGridColumn.OptionsColumn.AllowEdit = false;
            this.ImportePagadoGenericoGridColumn.OptionsColumn.ReadOnly = true;
            this.ImportePagadoGenericoGridColumn.Visible = true;
            this.ImportePagadoGenericoGridColumn.VisibleIndex = 7;
            // 
            // CanceladoGenericoGridColumn
            // 
            this.CanceladoGenericoGridColumn.Caption = "Cancelado";
            this.CanceladoGenericoGridColumn.FieldName = "CANCELADOGENERICO";
            this.CanceladoGenericoGridColumn.Name = "CanceladoGenericoGridColumn";
            this.CanceladoGenericoGridColumn.OptionsColumn.AllowEdit = false;
            this.CanceladoGenericoGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // UUIDDoctoRelGenericoGridColumn
            // 
            this.UUIDDoctoRelGenericoGridColumn.Caption = "UUIDDoctoRelGenerico";
            this.UUIDDoctoRelGenericoGridColumn.FieldName = "UUIDDOCTORELGENERICO";
            this.UUIDDoctoRelGenericoGridColumn.Name = "UUIDDoctoRelGenericoGridColumn";
            this.UUIDDoctoRelGenericoGridColumn.OptionsColumn.AllowEdit = false;
            this.UUIDDoctoRelGenericoGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // PolizaGenericoGridColumn
            // 
            this.PolizaGenericoGridColumn.Caption = "Poliza";
            this.PolizaGenericoGridColumn.FieldName = "POLIZAGENERICO";
            this.PolizaGenericoGridColumn.Name = "PolizaGenericoGridColumn";
            this.PolizaGenericoGridColumn.OptionsColumn.AllowEdit = false;
            this.PolizaGenericoGridColumn.OptionsColumn.ReadOnly = true;
            this.PolizaGenericoGridColumn.Visible = true;
            this.PolizaGenericoGridColumn.VisibleIndex = 8;
            // 
            // ReferenciaGenericoGridColumn
            // 
            this.ReferenciaGenericoGridColumn.Caption = "Referencia";
            this.ReferenciaGenericoGridColumn.FieldName = "REFERENCIAGENERICO";
            this.ReferenciaGenericoGridColumn.Name = "ReferenciaGenericoGridColumn";
            this.ReferenciaGenericoGridColumn.OptionsColumn.AllowEdit = false;
            this.ReferenciaGenericoGridColumn.OptionsColumn.ReadOnly = true;
            this.ReferenciaGenericoGridColumn.Visible = true;
            this.ReferenciaGenericoGridColumn.VisibleIndex = 9;
            // 
            // InfoAdicionalGenericoGridColumn
            // 
            this.InfoAdicionalGenericoGridColumn.Caption = "InfoAdicional";
            this.InfoAdicionalGenericoGridColumn.FieldName = "INFOADICIONALGENERICO";
            this.InfoAdicionalGenericoGridColumn.Name = "InfoAdicionalGenericoGridColumn";
            this.InfoAdicionalGenericoGridColumn.OptionsColumn.AllowEdit = false;
            this.InfoAdicionalGenericoGridColumn.OptionsColumn.ReadOnly = true;
            this.InfoAdicionalGenericoGridColumn.Visible = true;
            this.InfoAdicionalGenericoGridColumn.VisibleIndex = 10;
            // 
            // ImportGrid1View
            // 
            this.ImportGrid1View.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.IdGridColumn,
            this.OrigenGridColumn,
            this.SerieGridColumn,
            this.FolioGridColumn,
            this.FechaEmisiongridColumn,
            this.FechaTimbradoGridColumn,
            this.RFCEmisorGridColumn,
            this.RFCReceptorGridColumn,
            this.DescuentoGridColumn,
            this.TotalGridColumn,
            this.AgrupacionGridColumn,
            this.TipoComprobanteGridColumn,
            this.RazonSocialEmisorGridColumn,
            this.RazonSocialReceptorGridColumn,
            this.UUIDGridColumn,
            this.SubTotalGridColumn,
            this.IvaGridColumn,
            this.MonedaGridColumn,
            this.IsCancelledGridColumn,
            this.MessageGridColumn,
            this.IsValidGridColumn,
            this.TipoNominaGridColumn,
            this.PeriodicidadGridColumn,
            this.PolizaGeneradaGridColumn,
            this.PorcentajeISHGridColumn,
            this.ImporteISHGridColumn,
            this.VersionGridColumn,
            this.FormaDePagoGridColumn,
            this.MetodoDePagoGridColumn,
            this.AddendagridColumn,
            this.TotalDePagosGenericosGridColumn,
            this.TotalDePagosGridColumn,
            this.TotalDeNotasGridColumn,
            this.TotalPagadoGridColumn,
            this.SaldoGridColumn,
            this.PagadoGridColumn});
            this.ImportGrid1View.CustomizationFormBounds = new System.Drawing.Rectangle(816, 516, 208, 168);
            this.ImportGrid1View.GridControl = this.ImportGrid2Control1;
            this.ImportGrid1View.GroupCount = 4;
            this.ImportGrid1View.GroupSummary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", this.TotalGridColumn, "{0:C}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "Id", this.IdGridColumn, "{0} Registros"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Subtotal", this.SubTotalGridColumn, "{0:C}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Iva", this.IvaGridColumn, "{0:C}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TotalDePagosGenericos", this.TotalDePagosGenericosGridColumn, "{0:C2}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TotalDePagos", this.TotalDePagosGridColumn, "{0:C2}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TotalDeNotas", this.TotalDeNotasGridColumn, "{0:C2}")});
            this.ImportGrid1View.Name = "ImportGrid1View";
            this.ImportGrid1View.OptionsBehavior.Editable = false;
            this.ImportGrid1View.OptionsBehavior.ReadOnly = true;
            this.ImportGrid1View.OptionsView.ColumnAutoWidth = false;
            this.ImportGrid1View.OptionsView.ShowFooter = true;
            this.ImportGrid1View.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.OrigenGridColumn, DevExpress.Data.ColumnSortOrder.Ascending),
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.TipoComprobanteGridColumn, DevExpress.Data.ColumnSortOrder.Ascending),
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.MetodoDePagoGridColumn, DevExpress.Data.ColumnSortOrder.Ascending),
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.MonedaGridColumn, DevExpress.Data.ColumnSortOrder.Ascending)});
            this.ImportGrid1View.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler(this.ImportGrid1View_RowStyle);
            this.ImportGrid1View.CustomColumnDisplayText += new DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventHandler(this.ImportGrid1View_CustomColumnDisplayText);
            // 
            // IdGridColumn
            // 
            this.IdGridColumn.Caption = "Id";
            this.IdGridColumn.FieldName = "ID";
            this.IdGridColumn.Name = "IdGridColumn";
            this.IdGridColumn.OptionsColumn.ReadOnly = true;
            this.IdGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "ID", "{0} Registros")});
            this.IdGridColumn.Visible = true;
            this.IdGridColumn.VisibleIndex = 0;
            this.IdGridColumn.Width = 104;
            // 
            // OrigenGridColumn
            // 
            this.OrigenGridColumn.Caption = "Origen";
            this.OrigenGridColumn.FieldName = "Origen";
            this.OrigenGridColumn.Name = "OrigenGridColumn";
            this.OrigenGridColumn.OptionsColumn.ReadOnly = true;
            this.OrigenGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like;
            this.OrigenGridColumn.Visible = true;
            this.OrigenGridColumn.VisibleIndex = 0;
            // 
            // SerieGridColumn
            // 
            this.SerieGridColumn.Caption = "Serie";
            this.SerieGridColumn.FieldName = "Serie";
            this.SerieGridColumn.Name = "SerieGridColumn";
            this.SerieGridColumn.OptionsColumn.ReadOnly = true;
            this.SerieGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like;
            this.SerieGridColumn.Visible = true;
            this.SerieGridColumn.VisibleIndex = 1;
            this.SerieGridColumn.Width = 31;
            // 
            // FolioGridColumn
            // 
            this.FolioGridColumn.Caption = "Folio";
            this.FolioGridColumn.FieldName = "Folio";
            this.FolioGridColumn.Name = "FolioGridColumn";
            this.FolioGridColumn.OptionsColumn.ReadOnly = true;
            this.FolioGridColumn.Visible = true;
            this.FolioGridColumn.VisibleIndex = 2;
            this.FolioGridColumn.Width = 28;
            // 
            // FechaEmisiongridColumn
            // 
            this.FechaEmisiongridColumn.Caption = "Fecha Emisión";
            this.FechaEmisiongridColumn.DisplayFormat.FormatString = "G";
            this.FechaEmisiongridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaEmisiongridColumn.FieldName = "FechaFacturacion";
            this.FechaEmisiongridColumn.Name = "FechaEmisiongridColumn";
            this.FechaEmisiongridColumn.OptionsColumn.ReadOnly = true;
            this.FechaEmisiongridColumn.Visible = true;
            this.FechaEmisiongridColumn.VisibleIndex = 3;
            this.FechaEmisiongridColumn.Width = 29;
            // 
            // FechaTimbradoGridColumn
            // 
            this.FechaTimbradoGridColumn.Caption = "Fecha Timbrado";
            this.FechaTimbradoGridColumn.DisplayFormat.FormatString = "G";
            this.FechaTimbradoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaTimbradoGridColumn.FieldName = "FechaTimbrado";
            this.FechaTimbradoGridColumn.Name = "FechaTimbradoGridColumn";
            this.FechaTimbradoGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaTimbradoGridColumn.Visible = true;
            this.FechaTimbradoGridColumn.VisibleIndex = 4;
            this.FechaTimbradoGridColumn.Width = 28;
            // 
            // RFCEmisorGridColumn
            // 
            this.RFCEmisorGridColumn.Caption = "RFC Emisor";
            this.RFCEmisorGridColumn.FieldName = "RFCEmisor";
            this.RFCEmisorGridColumn.Name = "RFCEmisorGridColumn";
            this.RFCEmisorGridColumn.OptionsColumn.ReadOnly = true;
            this.RFCEmisorGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like;
            this.RFCEmisorGridColumn.Visible = true;
            this.RFCEmisorGridColumn.VisibleIndex = 5;
            this.RFCEmisorGridColumn.Width = 28;
            // 
            // RFCReceptorGridColumn
            // 
            this.RFCReceptorGridColumn.Caption = "RFC Receptor";
            this.RFCReceptorGridColumn.FieldName = "RFCReceptor";
            this.RFCReceptorGridColumn.Name = "RFCReceptorGridColumn";
            this.RFCReceptorGridColumn.OptionsColumn.ReadOnly = true;
            this.RFCReceptorGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like;
            this.RFCReceptorGridColumn.Visible = true;
            this.RFCReceptorGridColumn.VisibleIndex = 7;
            this.RFCReceptorGridColumn.Width = 28;
            // 
            // DescuentoGridColumn
            // 
            this.DescuentoGridColumn.Caption = "Descuento";
            this.DescuentoGridColumn.DisplayFormat.FormatString = "C";
            this.DescuentoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.DescuentoGridColumn.FieldName = "Descuento";
            this.DescuentoGridColumn.Name = "DescuentoGridColumn";
            this.DescuentoGridColumn.OptionsColumn.ReadOnly = true;
            this.DescuentoGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Descuento", "{0:C}")});
            this.DescuentoGridColumn.Visible = true;
            this.DescuentoGridColumn.VisibleIndex = 10;
            this.DescuentoGridColumn.Width = 29;
            // 
            // TotalGridColumn
            // 
            this.TotalGridColumn.Caption = "Total Factura";
            this.TotalGridColumn.DisplayFormat.FormatString = "C";
            this.TotalGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.TotalGridColumn.FieldName = "Total";
            this.TotalGridColumn.Name = "TotalGridColumn";
            this.TotalGridColumn.OptionsColumn.ReadOnly = true;
            this.TotalGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:C}")});
            this.TotalGridColumn.Visible = true;
            this.TotalGridColumn.VisibleIndex = 11;
            this.TotalGridColumn.Width = 29;
            // 
            // AgrupacionGridColumn
            // 
            this.AgrupacionGridColumn.Caption = "Agrupación";
            this.AgrupacionGridColumn.ColumnEdit = this.AgrupacionRepositoryItemLookUpEdit;
            this.AgrupacionGridColumn.FieldName = "AgrupacionId";
            this.AgrupacionGridColumn.Name = "AgrupacionGridColumn";
            this.AgrupacionGridColumn.OptionsColumn.AllowEdit = false;
            this.AgrupacionGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like;
            // 
            // AgrupacionRepositoryItemLookUpEdit
            // 
            this.AgrupacionRepositoryItemLookUpEdit.AutoHeight = false;
            this.AgrupacionRepositoryItemLookUpEdit.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.AgrupacionRepositoryItemLookUpEdit.Columns.AddRange(new DevExpress.XtraEditors.Controls.LookUpColumnInfo[] {
            new DevExpress.XtraEditors.Controls.LookUpColumnInfo("Nombre", "Nombre")});
            this.AgrupacionRepositoryItemLookUpEdit.Name = "AgrupacionRepositoryItemLookUpEdit";
            this.AgrupacionRepositoryItemLookUpEdit.NullText = " ";
            this.AgrupacionRepositoryItemLookUpEdit.ReadOnly = true;
            // 
            // TipoComprobanteGridColumn
            // 
            this.TipoComprobanteGridColumn.Caption = "Tipo comprobante";
            this.TipoComprobanteGridColumn.FieldName = "TipoComprobante";
            this.TipoComprobanteGridColumn.Name = "TipoComprobanteGridColumn";
            this.TipoComprobanteGridColumn.OptionsColumn.ReadOnly = true;
            this.TipoComprobanteGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like;
            this.TipoComprobanteGridColumn.Visible = true;
            this.TipoComprobanteGridColumn.VisibleIndex = 1;
            // 
            // RazonSocialEmisorGridColumn
            // 
            this.RazonSocialEmisorGridColumn.Caption = "Razon Social Emisor";
            this.RazonSocialEmisorGridColumn.FieldName = "RazonSocialEmisor";
            this.RazonSocialEmisorGridColumn.Name = "RazonSocialEmisorGridColumn";
            this.RazonSocialEmisorGridColumn.Visible = true;
            this.RazonSocialEmisorGridColumn.VisibleIndex = 6;
            this.RazonSocialEmisorGridColumn.Width = 27;
            // 
            // RazonSocialReceptorGridColumn
            // 
            this.RazonSocialReceptorGridColumn.Caption = "Razon Social Receptor";
            this.RazonSocialReceptorGridColumn.FieldName = "RazonSocialReceptor";
            this.RazonSocialReceptorGridColumn.Name = "RazonSocialReceptorGridColumn";
            this.RazonSocialReceptorGridColumn.OptionsColumn.AllowEdit = false;
            this.RazonSocialReceptorGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like;
            this.RazonSocialReceptorGridColumn.Visible = true;
            this.RazonSocialReceptorGridColumn.VisibleIndex = 8;
            this.RazonSocialReceptorGridColumn.Width = 28;
            // 
            // UUIDGridColumn
            // 
            this.UUIDGridColumn.Caption = "UUID";
            this.UUIDGridColumn.FieldName = "uuid";
            this.UUIDGridColumn.Name = "UUIDGridColumn";
            this.UUIDGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like;
            this.UUIDGridColumn.Visible = true;
            this.UUIDGridColumn.VisibleIndex = 9;
            this.UUIDGridColumn.Width = 28;
            // 
            // SubTotalGridColumn
            // 
            this.SubTotalGridColumn.Caption = "Subtotal";
            this.SubTotalGridColumn.DisplayFormat.FormatString = "C";
            this.SubTotalGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.SubTotalGridColumn.FieldName = "Subtotal";
            this.SubTotalGridColumn.Name = "SubTotalGridColumn";
            this.SubTotalGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Subtotal", "{0:C}")});
            // 
            // IvaGridColumn
            // 
            this.IvaGridColumn.Caption = "IVA";
            this.IvaGridColumn.DisplayFormat.FormatString = "C";
            this.IvaGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.IvaGridColumn.FieldName = "Iva";
            this.IvaGridColumn.Name = "IvaGridColumn";
            this.IvaGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Iva", "{0:C}")});
            // 
            // MonedaGridColumn
            // 
            this.MonedaGridColumn.Caption = "Moneda";
            this.MonedaGridColumn.FieldName = "Moneda";
            this.MonedaGridColumn.Name = "MonedaGridColumn";
            this.MonedaGridColumn.OptionsColumn.AllowEdit = false;
            this.MonedaGridColumn.OptionsColumn.ReadOnly = true;
            this.MonedaGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like;
            this.MonedaGridColumn.Visible = true;
            this.MonedaGridColumn.VisibleIndex = 12;
            this.MonedaGridColumn.Width = 29;
            // 
            // IsCancelledGridColumn
            // 
            this.IsCancelledGridColumn.Caption = "Cancelada";
            this.IsCancelledGridColumn.ColumnEdit = this.IsCancelledRepositoryItemCheckEdit;
            this.IsCancelledGridColumn.FieldName = "Cancelado";
            this.IsCancelledGridColumn.Name = "IsCancelledGridColumn";
            // 
            // IsCancelledRepositoryItemCheckEdit
            // 
            this.IsCancelledRepositoryItemCheckEdit.AutoHeight = false;
            this.IsCancelledRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14;
            this.IsCancelledRepositoryItemCheckEdit.Name = "IsCancelledRepositoryItemCheckEdit";
            // 
            // MessageGridColumn
            // 
            this.MessageGridColumn.Caption = "Información";
            this.MessageGridColumn.ColumnEdit = this.RepositoryItemMemoEdit1;
            this.MessageGridColumn.FieldName = "Informacion";
            this.MessageGridColumn.Name = "MessageGridColumn";
            this.MessageGridColumn.OptionsColumn.AllowEdit = false;
            this.MessageGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // RepositoryItemMemoEdit1
            // 
            this.RepositoryItemMemoEdit1.Name = "RepositoryItemMemoEdit1";
            // 
            // IsValidGridColumn
            // 
            this.IsValidGridColumn.Caption = "Es Valida";
            this.IsValidGridColumn.ColumnEdit = this.IsValidRepositoryItemCheckEdit;
            this.IsValidGridColumn.FieldName = "IsValid";
            this.IsValidGridColumn.Name = "IsValidGridColumn";
            this.IsValidGridColumn.OptionsColumn.AllowEdit = false;
            this.IsValidGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // IsValidRepositoryItemCheckEdit
            // 
            this.IsValidRepositoryItemCheckEdit.AutoHeight = false;
            this.IsValidRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14;
            this.IsValidRepositoryItemCheckEdit.Name = "IsValidRepositoryItemCheckEdit";
            // 
            // TipoNominaGridColumn
            // 
            this.TipoNominaGridColumn.Caption = "Tipo Nomina";
            this.TipoNominaGridColumn.FieldName = "TipoNomina";
            this.TipoNominaGridColumn.Name = "TipoNominaGridColumn";
            // 
            // PeriodicidadGridColumn
            // 
            this.PeriodicidadGridColumn.Caption = "Periodicidad";
            this.PeriodicidadGridColumn.FieldName = "PeriodicidadPago";
            this.PeriodicidadGridColumn.Name = "PeriodicidadGridColumn";
            // 
            // PolizaGeneradaGridColumn
            // 
            this.PolizaGeneradaGridColumn.Caption = "¿Poliza Generada?";
            this.PolizaGeneradaGridColumn.ColumnEdit = this.PolizaGeneradaRepositoryItemCheckEdit;
            this.PolizaGeneradaGridColumn.FieldName = "PolizaGenerada";
            this.PolizaGeneradaGridColumn.Name = "PolizaGeneradaGridColumn";
            this.PolizaGeneradaGridColumn.OptionsColumn.AllowEdit = false;
            this.PolizaGeneradaGridColumn.OptionsColumn.AllowFocus = false;
            this.PolizaGeneradaGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // PolizaGeneradaRepositoryItemCheckEdit
            // 
            this.PolizaGeneradaRepositoryItemCheckEdit.AutoHeight = false;
            this.PolizaGeneradaRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14;
            this.PolizaGeneradaRepositoryItemCheckEdit.Name = "PolizaGeneradaRepositoryItemCheckEdit";
            // 
            // PorcentajeISHGridColumn
            // 
            this.PorcentajeISHGridColumn.Caption = "Porcentaje ISH";
            this.PorcentajeISHGridColumn.FieldName = "ISHPorcentaje";
            this.PorcentajeISHGridColumn.Name = "PorcentajeISHGridColumn";
            this.PorcentajeISHGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // ImporteISHGridColumn
            // 
            this.ImporteISHGridColumn.Caption = "Importe ISH";
            this.ImporteISHGridColumn.DisplayFormat.FormatString = "C";
            this.ImporteISHGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.ImporteISHGridColumn.FieldName = "ISHImporte";
            this.ImporteISHGridColumn.Name = "ImporteISHGridColumn";
            this.ImporteISHGridColumn.OptionsColumn.ReadOnly = true;
            this.ImporteISHGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "ISHImporte", "{0:C}")});
            // 
            // VersionGridColumn
            // 
            this.VersionGridColumn.Caption = "Versión";
            this.VersionGridColumn.FieldName = "Version";
            this.VersionGridColumn.Name = "VersionGridColumn";
            this.VersionGridColumn.OptionsColumn.ReadOnly = true;
            this.VersionGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like;
            this.VersionGridColumn.Visible = true;
            this.VersionGridColumn.VisibleIndex = 12;
            this.VersionGridColumn.Width = 29;
            // 
            // FormaDePagoGridColumn
            // 
            this.FormaDePagoGridColumn.Caption = "Forma de Pago";
            this.FormaDePagoGridColumn.FieldName = "FormaDePago";
            this.FormaDePagoGridColumn.Name = "FormaDePagoGridColumn";
            this.FormaDePagoGridColumn.OptionsColumn.ReadOnly = true;
            this.FormaDePagoGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like;
            this.FormaDePagoGridColumn.Visible = true;
            this.FormaDePagoGridColumn.VisibleIndex = 13;
            this.FormaDePagoGridColumn.Width = 40;
            // 
            // MetodoDePagoGridColumn
            // 
            this.MetodoDePagoGridColumn.Caption = "Método De Pago";
            this.MetodoDePagoGridColumn.FieldName = "MetodoDePago";
            this.MetodoDePagoGridColumn.Name = "MetodoDePagoGridColumn";
            this.MetodoDePagoGridColumn.OptionsColumn.ReadOnly = true;
            this.MetodoDePagoGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like;
            this.MetodoDePagoGridColumn.Visible = true;
            this.MetodoDePagoGridColumn.VisibleIndex = 14;
            this.MetodoDePagoGridColumn.Width = 40;
            // 
            // AddendagridColumn
            // 
            this.AddendagridColumn.Caption = "Addenda";
            this.AddendagridColumn.ColumnEdit = this.repositoryItemCheckEdit1;
            this.AddendagridColumn.FieldName = "Addenda";
            this.AddendagridColumn.Name = "AddendagridColumn";
            // 
            // repositoryItemCheckEdit1
            // 
            this.repositoryItemCheckEdit1.AutoHeight = false;
            this.repositoryItemCheckEdit1.Name = "repositoryItemCheckEdit1";
            // 
            // TotalDePagosGenericosGridColumn
            // 
            this.TotalDePagosGenericosGridColumn.Caption = "Total Pagos";
            this.TotalDePagosGenericosGridColumn.DisplayFormat.FormatString = "C";
            this.TotalDePagosGenericosGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.TotalDePagosGenericosGridColumn.FieldName = "TotalDePagosGenericos";
            this.TotalDePagosGenericosGridColumn.Name = "TotalDePagosGenericosGridColumn";
            this.TotalDePagosGenericosGridColumn.OptionsColumn.AllowEdit = false;
            this.TotalDePagosGenericosGridColumn.OptionsColumn.ReadOnly = true;
            this.TotalDePagosGenericosGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TotalDePagosGenericos", "{0:C}")});
            this.TotalDePagosGenericosGridColumn.Visible = true;
            this.TotalDePagosGenericosGridColumn.VisibleIndex = 14;
            // 
            // TotalDePagosGridColumn
            // 
            this.TotalDePagosGridColumn.Caption = "Total Complementos";
            this.TotalDePagosGridColumn.DisplayFormat.FormatString = "C";
            this.TotalDePagosGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.TotalDePagosGridColumn.FieldName = "TotalDePagos";
            this.TotalDePagosGridColumn.Name = "TotalDePagosGridColumn";
            this.TotalDePagosGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TotalDePagos", "{0:C}")});
            this.TotalDePagosGridColumn.Visible = true;
            this.TotalDePagosGridColumn.VisibleIndex = 15;
            // 
            // TotalDeNotasGridColumn
            // 
            this.TotalDeNotasGridColumn.Caption = "Total Notas";
            this.TotalDeNotasGridColumn.DisplayFormat.FormatString = "C";
            this.TotalDeNotasGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.TotalDeNotasGridColumn.FieldName = "TotalDeNotas";
            this.TotalDeNotasGridColumn.Name = "TotalDeNotasGridColumn";
            this.TotalDeNotasGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TotalDeNotas", "{0:C}")});
            this.TotalDeNotasGridColumn.Visible = true;
            this.TotalDeNotasGridColumn.VisibleIndex = 16;
            // 
            // TotalPagadoGridColumn
            // 
            this.TotalPagadoGridColumn.Caption = "Total Pagado";
            this.TotalPagadoGridColumn.DisplayFormat.FormatString = "C";
            this.TotalPagadoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.TotalPagadoGridColumn.FieldName = "TotalPagado";
            this.TotalPagadoGridColumn.Name = "TotalPagadoGridColumn";
            this.TotalPagadoGridColumn.OptionsColumn.AllowEdit = false;
            this.TotalPagadoGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // SaldoGridColumn
            // 
            this.SaldoGridColumn.Caption = "Saldo";
            this.SaldoGridColumn.DisplayFormat.FormatString = "C";
            this.SaldoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.SaldoGridColumn.FieldName = "Saldo";
            this.SaldoGridColumn.Name = "SaldoGridColumn";
            this.SaldoGridColumn.OptionsColumn.AllowEdit = false;
            this.SaldoGridColumn.OptionsColumn.ReadOnly = true;
            this.SaldoGridColumn.Visible = true;
            this.SaldoGridColumn.VisibleIndex = 17;
            // 
            // PagadoGridColumn
            // 
            this.PagadoGridColumn.Caption = "Pagado";
            this.PagadoGridColumn.FieldName = "Pagado";
            this.PagadoGridColumn.Name = "PagadoGridColumn";
            this.PagadoGridColumn.OptionsColumn.AllowEdit = false;
            this.PagadoGridColumn.OptionsColumn.ReadOnly = true;
            this.PagadoGridColumn.Visible = true;
            this.PagadoGridColumn.VisibleIndex = 18;
            // 
            // RPTRepositoryItemLookUpEdit
            // 
            this.RPTRepositoryItemLookUpEdit.Name = "RPTRepositoryItemLookUpEdit";
            // 
            // RibbonPage1
            // 
            this.RibbonPage1.Name = "RibbonPage1";
            this.RibbonPage1.Text = "Opciones";
            // 
            // MonthComboBoxEdit
            // 
            this.MonthComboBoxEdit.Location = new System.Drawing.Point(192, 6);
            this.MonthComboBoxEdit.MenuManager = this.RibbonControl;
            this.MonthComboBoxEdit.Name = "MonthComboBoxEdit";
            this.MonthComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MonthComboBoxEdit.Properties.Items.AddRange(new object[] {
            "Enero",
            "Febrero",
            "Marzo",
            "Abril",
            "Mayo",
            "Junio",
            "Julio",
            "Agosto",
            "Septiembre",
            "Octubre",
            "Noviembre",
            "Diciembre"});
            this.MonthComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor;
            this.MonthComboBoxEdit.Size = new System.Drawing.Size(100, 20);
            this.MonthComboBoxEdit.TabIndex = 17;
            // 
            // LabelControl2
            // 
            this.LabelControl2.Location = new System.Drawing.Point(163, 9);
            this.LabelControl2.Name = "LabelControl2";
            this.LabelControl2.Size = new System.Drawing.Size(23, 13);
            this.LabelControl2.TabIndex = 16;
            this.LabelControl2.Text = "Mes:";
            // 
            // LabelControl1
            // 
            this.LabelControl1.Location = new System.Drawing.Point(9, 9);
            this.LabelControl1.Name = "LabelControl1";
            this.LabelControl1.Size = new System.Drawing.Size(23, 13);
            this.LabelControl1.TabIndex = 15;
            this.LabelControl1.Text = "Año:";
            // 
            // AnioSpinEdit
            // 
            this.AnioSpinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.AnioSpinEdit.Location = new System.Drawing.Point(41, 6);
            this.AnioSpinEdit.MenuManager = this.RibbonControl;
            this.AnioSpinEdit.Name = "AnioSpinEdit";
            this.AnioSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.AnioSpinEdit.Properties.DisplayFormat.FormatString = "{0:F0}";
            this.AnioSpinEdit.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.AnioSpinEdit.Properties.IsFloatValue = false;
            this.AnioSpinEdit.Properties.Mask.EditMask = "F00";
            this.AnioSpinEdit.Size = new System.Drawing.Size(100, 20);
            this.AnioSpinEdit.TabIndex = 13;
            // 
            // splitContainerControl1
            // 
            this.splitContainerControl1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.splitContainerControl1.Location = new System.Drawing.Point(0, 32);
            this.splitContainerControl1.Name = "splitContainerControl1";
            this.splitContainerControl1.Panel1.Text = "Panel1";
            this.splitContainerControl1.Panel2.Controls.Add(this.ImportGrid2Control1);
            this.splitContainerControl1.Panel2.Text = "Panel2";
            this.splitContainerControl1.Size = new System.Drawing.Size(1018, 382);
            this.splitContainerControl1.SplitterPosition = 0;
            this.splitContainerControl1.TabIndex = 18;
            this.splitContainerControl1.Text = "splitContainerControl1";
            // 
            // OpcionesribbonPage
            // 
            this.OpcionesribbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.VisoresribbonPageGroup,
            this.DownloadsribbonPageGroup,
            this.ToolsribbonPageGroup,
            this.OptionsribbonPageGroup});
            this.OpcionesribbonPage.Name = "OpcionesribbonPage";
            this.OpcionesribbonPage.Text = "Opcciones";
            // 
            // VisoresribbonPageGroup
            // 
            this.VisoresribbonPageGroup.ItemLinks.Add(this.VerXMLbarButtonItem);
            this.VisoresribbonPageGroup.ItemLinks.Add(this.VerPrintFormatBarButtonItem);
            this.VisoresribbonPageGroup.Name = "VisoresribbonPageGroup";
            this.VisoresribbonPageGroup.Text = "Visores";
            // 
            // VerXMLbarButtonItem
            // 
            this.VerXMLbarButtonItem.Caption = "Ver XML";
            this.VerXMLbarButtonItem.Id = 10;
            this.VerXMLbarButtonItem.ImageOptions.LargeImageIndex = 0;
            this.VerXMLbarButtonItem.Name = "VerXMLbarButtonItem";
            this.VerXMLbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VerXMLbarButtonItem_ItemClick);
            // 
            // VerPrintFormatBarButtonItem
            // 
            this.VerPrintFormatBarButtonItem.Caption = "Ver Formato";
            this.VerPrintFormatBarButtonItem.Id = 11;
            this.VerPrintFormatBarButtonItem.ImageOptions.LargeImageIndex = 9;
            this.VerPrintFormatBarButtonItem.Name = "VerPrintFormatBarButtonItem";
            this.VerPrintFormatBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VerPrintFormatBarButtonItem_ItemClick);
            // 
            // DownloadsribbonPageGroup
            // 
            this.DownloadsribbonPageGroup.ItemLinks.Add(this.DownloadXMLbarButtonItem);
            this.DownloadsribbonPageGroup.ItemLinks.Add(this.DownLoadPDFbarButtonItem);
            this.DownloadsribbonPageGroup.Name = "DownloadsribbonPageGroup";
            this.DownloadsribbonPageGroup.Text = "Descargas";
            // 
            // DownloadXMLbarButtonItem
            // 
            this.DownloadXMLbarButtonItem.Caption = "Descargar XML";
            this.DownloadXMLbarButtonItem.Id = 12;
            this.DownloadXMLbarButtonItem.ImageOptions.ImageIndex = 8;
            this.DownloadXMLbarButtonItem.Name = "DownloadXMLbarButtonItem";
            this.DownloadXMLbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DownloadXMLbarButtonItem_ItemClick);
            // 
            // DownLoadPDFbarButtonItem
            // 
            this.DownLoadPDFbarButtonItem.Caption = "Descargar PDF";
            this.DownLoadPDFbarButtonItem.Id = 25;
            this.DownLoadPDFbarButtonItem.ImageOptions.ImageIndex = 8;
            this.DownLoadPDFbarButtonItem.Name = "DownLoadPDFbarButtonItem";
            this.DownLoadPDFbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DownLoadPDFbarButtonItem_ItemClick);
            // 
            // ToolsribbonPageGroup
            // 
            this.ToolsribbonPageGroup.ItemLinks.Add(this.AgrupacionBarButtonItem);
            this.ToolsribbonPageGroup.ItemLinks.Add(this.CambiarañoBarButtonItem);
            this.ToolsribbonPageGroup.ItemLinks.Add(this.CancelarbarButtonItem);
            this.ToolsribbonPageGroup.ItemLinks.Add(this.ShowCancelledbarButtonItem);
            this.ToolsribbonPageGroup.ItemLinks.Add(this.ShowInfobarButtonItem);
            this.ToolsribbonPageGroup.ItemLinks.Add(this.ExportarZalbenobarButtonItem);
            this.ToolsribbonPageGroup.Name = "ToolsribbonPageGroup";
            this.ToolsribbonPageGroup.Text = "Herramientas";
            // 
            // AgrupacionBarButtonItem
            // 
            this.AgrupacionBarButtonItem.Caption = "Cambiar Agrupación";
            this.AgrupacionBarButtonItem.Id = 13;
            this.AgrupacionBarButtonItem.ImageOptions.LargeImageIndex = 7;
            this.AgrupacionBarButtonItem.Name = "AgrupacionBarButtonItem";
            this.AgrupacionBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.AgrupacionBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.AgrupacionBarButtonItem_ItemClick);
            // 
            // CambiarañoBarButtonItem
            // 
            this.CambiarañoBarButtonItem.Caption = "Cambiar Mes o Año";
            this.CambiarañoBarButtonItem.Id = 14;
            this.CambiarañoBarButtonItem.ImageOptions.LargeImageIndex = 8;
            this.CambiarañoBarButtonItem.Name = "CambiarañoBarButtonItem";
            this.CambiarañoBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInCustomizing;
            this.CambiarañoBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.CambiarañoBarButtonItem_ItemClick);
            // 
            // CancelarbarButtonItem
            // 
            this.CancelarbarButtonItem.Caption = "Cancelar";
            this.CancelarbarButtonItem.Id = 15;
            this.CancelarbarButtonItem.ImageOptions.LargeImageIndex = 5;
            this.CancelarbarButtonItem.Name = "CancelarbarButtonItem";
            this.CancelarbarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.CancelarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.CancelarbarButtonItem_ItemClick);
            // 
            // ShowCancelledbarButtonItem
            // 
            this.ShowCancelledbarButtonItem.Caption = "Mostrar Canceladas";
            this.ShowCancelledbarButtonItem.Id = 16;
            this.ShowCancelledbarButtonItem.ImageOptions.LargeImageIndex = 6;
            this.ShowCancelledbarButtonItem.Name = "ShowCancelledbarButtonItem";
            this.ShowCancelledbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ShowCancelledbarButtonItem_ItemClick);
            // 
            // ShowInfobarButtonItem
            // 
            this.ShowInfobarButtonItem.Caption = "Mostrar Información";
            this.ShowInfobarButtonItem.Id = 17;
            this.ShowInfobarButtonItem.ImageOptions.LargeImageIndex = 4;
            this.ShowInfobarButtonItem.Name = "ShowInfobarButtonItem";
            this.ShowInfobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.ShowInfobarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ShowInfobarButtonItem_ItemClick);
            // 
            // ExportarZalbenobarButtonItem
            // 
            this.ExportarZalbenobarButtonItem.Caption = "Exportar Zalbeno";
            this.ExportarZalbenobarButtonItem.Id = 27;
            this.ExportarZalbenobarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("ExportarZalbenobarButtonItem.ImageOptions.Image")));
            this.ExportarZalbenobarButtonItem.Name = "ExportarZalbenobarButtonItem";
            this.ExportarZalbenobarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportarZalbenobarButtonItem_ItemClick);
            // 
            // OptionsribbonPageGroup
            // 
            this.OptionsribbonPageGroup.ItemLinks.Add(this.ExpandbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.ColapsebarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.FilterbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.SearchbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.ExportExcelbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.PrintPreviewbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.ExportacionLineal);
            this.OptionsribbonPageGroup.Name = "OptionsribbonPageGroup";
            this.OptionsribbonPageGroup.Text = "Opciones Grid";
            // 
            // ExpandbarButtonItem
            // 
            this.ExpandbarButtonItem.Caption = "Expandir";
            this.ExpandbarButtonItem.Id = 19;
            this.ExpandbarButtonItem.ImageOptions.ImageIndex = 7;
            this.ExpandbarButtonItem.Name = "ExpandbarButtonItem";
            this.ExpandbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExpandbarButtonItem_ItemClick);
            // 
            // ColapsebarButtonItem
            // 
            this.ColapsebarButtonItem.Caption = "Colapsar";
            this.ColapsebarButtonItem.Id = 20;
            this.ColapsebarButtonItem.ImageOptions.ImageIndex = 6;
            this.ColapsebarButtonItem.Name = "ColapsebarButtonItem";
            this.ColapsebarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ColapsebarButtonItem_ItemClick);
            // 
            // FilterbarButtonItem
            // 
            this.FilterbarButtonItem.Caption = "Filtrar";
            this.FilterbarButtonItem.Id = 21;
            this.FilterbarButtonItem.ImageOptions.ImageIndex = 5;
            this.FilterbarButtonItem.Name = "FilterbarButtonItem";
            this.FilterbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.FilterbarButtonItem_ItemClick);
            // 
            // SearchbarButtonItem
            // 
            this.SearchbarButtonItem.Caption = "Buscar";
            this.SearchbarButtonItem.Id = 22;
            this.SearchbarButtonItem.ImageOptions.LargeImageIndex = 3;
            this.SearchbarButtonItem.Name = "SearchbarButtonItem";
            this.SearchbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SearchbarButtonItem_ItemClick);
            // 
            // ExportExcelbarButtonItem
            // 
            this.ExportExcelbarButtonItem.Caption = "Exportar a Excel";
            this.ExportExcelbarButtonItem.Id = 23;
            this.ExportExcelbarButtonItem.ImageOptions.LargeImageIndex = 2;
            this.ExportExcelbarButtonItem.Name = "ExportExcelbarButtonItem";
            this.ExportExcelbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportExcelbarButtonItem_ItemClick);
            // 
            // PrintPreviewbarButtonItem
            // 
            this.PrintPreviewbarButtonItem.Caption = "Vista Previa";
            this.PrintPreviewbarButtonItem.Id = 24;
            this.PrintPreviewbarButtonItem.ImageOptions.LargeImageIndex = 1;
            this.PrintPreviewbarButtonItem.Name = "PrintPreviewbarButtonItem";
            this.PrintPreviewbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.PrintPreviewbarButtonItem_ItemClick);
            // 
            // SeleccionarSINFbarButtonItem
            // 
            this.SeleccionarSINFbarButtonItem.Caption = "Seleccionar";
            this.SeleccionarSINFbarButtonItem.Id = 9;
            this.SeleccionarSINFbarButtonItem.Name = "SeleccionarSINFbarButtonItem";
            // 
            // Largeimage
            // 
            this.Largeimage.ImageSize = new System.Drawing.Size(32, 32);
            this.Largeimage.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("Largeimage.ImageStream")));
            this.Largeimage.Images.SetKeyName(0, "xml.png");
            this.Largeimage.Images.SetKeyName(1, "document_print_preview.png");
            this.Largeimage.Images.SetKeyName(2, "excel.png");
            this.Largeimage.Images.SetKeyName(3, "search.png");
            this.Largeimage.Images.SetKeyName(4, "messages-icon.png");
            this.Largeimage.Images.SetKeyName(5, "cancel.png");
            this.Largeimage.Images.SetKeyName(6, "document_cancel.png");
            this.Largeimage.Images.SetKeyName(7, "Apps-file-manager-icon.png");
            this.Largeimage.Images.SetKeyName(8, "calendar_month.png");
            this.Largeimage.Images.SetKeyName(9, "report-icon.png");
            // 
            // OrigenlabelControl
            // 
            this.OrigenlabelControl.Location = new System.Drawing.Point(463, 9);
            this.OrigenlabelControl.Name = "OrigenlabelControl";
            this.OrigenlabelControl.Size = new System.Drawing.Size(0, 13);
            this.OrigenlabelControl.TabIndex = 19;
            // 
            // SearchSimpleButton
            // 
            this.SearchSimpleButton.Location = new System.Drawing.Point(318, 5);
            this.SearchSimpleButton.Name = "SearchSimpleButton";
            this.SearchSimpleButton.Size = new System.Drawing.Size(75, 23);
            this.SearchSimpleButton.TabIndex = 14;
            this.SearchSimpleButton.Text = "Buscar";
            this.SearchSimpleButton.Click += new System.EventHandler(this.SearchSimpleButton_Click);
            // 
            // ExportacionLineal
            // 
            this.ExportacionLineal.Caption = "Exportación Lineal";
            this.ExportacionLineal.Id = 28;
            this.ExportacionLineal.ImageOptions.LargeImageIndex = 2;
            this.ExportacionLineal.Name = "ExportacionLineal";
            this.ExportacionLineal.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportacionLineal_ItemClick);
            // 
            // xANC260011
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1018, 578);
            this.DescripcionFormulario = "Este formulario obtiene los comprobantes con Pagos";
            this.FechaCreacionFormulario = new System.DateTime(2019, 6, 6, 0, 0, 0, 0);
            this.KeyPreview = true;
            this.Name = "xANC260011";
            this.ProgramadorAutor = "Juan Pérez López";
            this.Text = "Comprobantes Importados";
            this.Activated += new System.EventHandler(this.xANC110010_Activated);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.xANC110010_FormClosing);
            this.Load += new System.EventHandler(this.xANC110010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            this.ClientPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PagosGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ImportGrid2Control1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NotasDeCreditoGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PagosERPGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ImportGrid1View)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AgrupacionRepositoryItemLookUpEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.IsCancelledRepositoryItemCheckEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemMemoEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.IsValidRepositoryItemCheckEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PolizaGeneradaRepositoryItemCheckEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RPTRepositoryItemLookUpEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerControl1)).EndInit();
            this.splitContainerControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.Largeimage)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
