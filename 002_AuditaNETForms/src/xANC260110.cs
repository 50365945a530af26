/*
 * Shows, for a chosen month and year, the invoices the user may see together with their payment
 * receipts, credit notes and ERP payments, and works out how much of each invoice is paid and how
 * much is still owed. Load chooses the field-name objects, data-access objects and report names
 * for the current satellite. It also builds the quoted origin list from the user's permissions.
 * The search button copies those choices into locals and runs LoadCFDIs on a worker thread, which
 * fetches the master rows and the three kinds of related documents, computes the totals and joins
 * everything in a DataSet through relations whose names match the grid's detail levels. The worker
 * sends every step back as a string code, and EventCallBackGral turns each code into a splash,
 * message or grid update. The inherited bEnableEvents flag works as a reentrancy guard: each
 * handler runs only while it is true and clears it while working, and a load keeps it false from
 * WAITGRID until NOWAITGRID.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using AuditaNET.Classes;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;

namespace AuditaNET.Forms
{
    public class xANC260110 : global::LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {

        /// <summary>
        /// Selects which data source the form works against. Load branches on it to pick field
        /// names, data-access objects, the export name format and report names, and its integer
        /// value is part of the saved grid-layout key. The numeric values matter because
        /// CambiarañoBarButtonItem_ItemClick passes it to another form's enum by casting the value.
        /// </summary>
        public enum SatelliteType : int
        {
            Guardata = 0,
            AuditaNET = 1
        }

        #region Variables Globales

        /// <summary>
        /// Master-record data access. Load assigns either the base class or its SAT subclass, so
        /// the month query, GetXML, Save and the output file names all follow the current
        /// satellite. It stays null until Load has run, so nothing that uses it may run before the
        /// form loads.
        /// </summary>
        private LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL m_gMaestraBAL;
        /// <summary>
        /// Payment-receipt data access, assigned in Load alongside m_gMaestraBAL and used by
        /// getPagos to read the payment complements for the UUIDs placed in the temporary table.
        /// </summary>
        private LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ComplementosPagosBAL PagosBAL;
        /// <summary>
        /// Check-box row selector over the main grid view, created once on the first Load and kept
        /// across reloads. Every ribbon action reads the checked rows through it, and
        /// GetSelectedRow returns the DataRowView that GetMaestraFromGrid expects.
        /// </summary>
        private GridCheckBoxRowSelector TempGridCheckMarkSelection;
        public int SesionId { get; set; }
        public Boolean ExisteConexion = false;
        public Boolean BaseVacia = false;
        /// <summary>
        /// When true, the master query in LoadCFDIs also returns cancelled records.
        /// ShowCancelledbarButtonItem flips it, and Load sets it back to false every time it runs,
        /// including when reloadData calls Load.
        /// </summary>
        public bool m_IsCancelledVisible { get; set; }

        /// <summary>
        /// Column-name sets for the master, payment, related-document and voucher tables. Load
        /// replaces them with SAT subclasses when CurrentSatellite is 1, and the search copies them
        /// into locals before handing them to the worker.
        /// </summary>
        private CLS_gMaestraInfo.FieldNames FieldsMaestra;
        private CLS_Pago.FieldNames FieldsPago;
        private CLS_DoctoRelacionado.FieldNames FieldsDocto;
        private CLS_gComprobanteInfo.FieldNames FieldsComprobante;

        /// <summary>
        /// Load reads this value, so it has to be set before the form loads. If it is never set it
        /// stays 0, the first enum value, and Load takes that branch.
        /// </summary>
        public SatelliteType CurrentSatellite { get; set; }

        /// <summary>
        /// Channel between the worker thread and the form: LoadCFDIs fires step codes through it
        /// and EventCallBackGral receives them. It is created together with LoadingSplash on the
        /// first Load only.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        private CTRL_LoadingSplash LoadingSplash;

        private DataTable dtImpuestos = new DataTable();
        /// <summary>
        /// dtFacturasImpuestos and columnasNuevas feed ImportGrid1View_CustomUnboundColumnData.
        /// That handler fills a grid column only when the column's field name is listed in
        /// columnasNuevas, and it reads the amount from dtFacturasImpuestos.
        /// </summary>
        private DataTable dtFacturasImpuestos = new DataTable();
        private List<string> columnasNuevas = new List<string>();

        /// <summary>
        /// Export file-name format from the satellite's general configuration. Load sets it, and it
        /// is passed to GetMaestraOutputFileName for every downloaded XML and PDF.
        /// </summary>
        private string OutputNameFormat = string.Empty;
        /// <summary>
        /// Reports are looked up by name. When printing or rendering PDFs, each row's origin
        /// chooses between the voucher report and the payroll-receipt report. The generic-payments
        /// report is resolved once in Load into ReportInfo, and LoadCFDIs runs it as a stored
        /// procedure.
        /// </summary>
        private string ReportNameComprobante = string.Empty;
        private string ReportNameRecibo = string.Empty;
        private string ReportNameGenericPayments = string.Empty;
        private CLS_ReportInfo ReportInfo;
        private CLS_ReportBAL ReportBal = new CLS_ReportBAL();

        #endregion

        /// <summary>
        /// Only builds the designer controls. All setup that depends on the satellite waits for
        /// Load.
        /// </summary>
        public xANC260110()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Carga la fecha del sistema o la última fecha establecida
        /// </summary>
        /// <remarks></remarks>
        private void loadActualDate()
        {
            // The month list starts with Enero at index 0, so month 1 maps to index 0. The search
            // reverses this with SelectedIndex + 1.
            AnioSpinEdit.EditValue = DateTime.Now.Year;
            MonthComboBoxEdit.SelectedIndex = DateTime.Now.Month - 1;
        }

        private void reloadData()
        {
            // Reruns the whole setup and search for the period currently on screen. Load only runs
            // while bEnableEvents is true, and it calls loadActualDate, which would reset the
            // selectors to today. So the month and year are saved first, restored after Load, and
            // the search button is then clicked in code. Handlers call this after a modal dialog
            // has changed records.
            bEnableEvents = true;
            string mes = MonthComboBoxEdit.SelectedItem.ToString();
            int anio = Convert.ToInt32(AnioSpinEdit.EditValue);
            xANC110010_Load(this, new EventArgs());
            AnioSpinEdit.EditValue = anio;
            MonthComboBoxEdit.SelectedItem = mes;
            // PerformClick goes through SearchSimpleButton_Click, which also checks bEnableEvents.
            // That is why the flag is still true here and only cleared afterwards.
            SearchSimpleButton.PerformClick();
            bEnableEvents = false;
        }

        /// <summary>
        /// Restores the main grid layout from an XML file in the current working directory, first
        /// writing the file from an embedded resource when it is missing. For payroll receipts the
        /// export button is enabled and Recibo1.xml is used for either voucher type. For other
        /// origins the export button is disabled and the voucher type picks which resource seeds
        /// Factura11.xml. Once a file exists it is never rewritten, so later changes to a resource
        /// do not reach a machine that already has the file.
        /// </summary>
        private void verifyGridLayout(string origen, string tipoComprobante)
        {
            string documents = Environment.CurrentDirectory;
            string pathRecibo = Path.Combine(documents, "Recibo1.xml");
            string pathFactura = Path.Combine(documents, "Factura1.xml");

            string pathReciboEgreso = Path.Combine(documents, "Recibo11.xml");
            string pathFacturaEgreso = Path.Combine(documents, "Factura11.xml");

            string pathReciboIngreso = Path.Combine(documents, "Recibo11.xml");
            string pathFacturaIngreso = Path.Combine(documents, "Factura11.xml");

            XmlDocument doc = new XmlDocument();

            // Only the passed origin is trimmed. The comparison is exact and case-sensitive, so
            // any other spelling or casing falls into the else branch. The voucher type below must
            // be the uppercase word INGRESO to match.
            if (string.Equals(origen.Trim(), "Recibos de Nómina".Trim()))
            {
                ExportarZalbenobarButtonItem.Enabled = true;

                if (string.Equals(tipoComprobante, "INGRESO"))
                {
                    if (!File.Exists(pathRecibo))
                    {
                        doc.LoadXml(Properties.Resources.Recibo);
                        doc.Save(pathRecibo);
                    }
                    ImportGrid1View.RestoreLayoutFromXml(pathRecibo);
                }
                else
                {
                    if (!File.Exists(pathRecibo))
                    {
                        doc.LoadXml(Properties.Resources.Recibo);
                        doc.Save(pathRecibo);
                    }
                    ImportGrid1View.RestoreLayoutFromXml(pathRecibo);
                }

            }
            else
            {
                ExportarZalbenobarButtonItem.Enabled = false;

                if (string.Equals(tipoComprobante, "INGRESO"))
                {
                    if (!File.Exists(pathFacturaEgreso))
                    {
                        doc.LoadXml(Properties.Resources.FacturaEgreso);
                        doc.Save(pathFacturaEgreso);
                    }
                    ImportGrid1View.RestoreLayoutFromXml(pathFacturaEgreso);
                }
                else
                {
                    if (!File.Exists(pathFacturaIngreso))
                    {
                        doc.LoadXml(Properties.Resources.FacturaIngreso);
                        doc.Save(pathFacturaIngreso);
                    }
                    ImportGrid1View.RestoreLayoutFromXml(pathFacturaIngreso);
                }
            }

        }

        /// <summary>
        /// Adjusts the main grid for one origin without touching the disk. Payroll receipts load
        /// the embedded Recibo layout through a memory stream. Clientes shows the receiver columns
        /// and hides the issuer columns, and Proveedores does the reverse. Any other value,
        /// including the combined quoted list kept in OrigenlabelControl, leaves the grid
        /// unchanged.
        /// </summary>
        private void verifyGridLayout(string origen)
        {
            if (string.Equals(origen, "Recibos de Nómina".Trim()))
            {
                MemoryStream stream = new MemoryStream(System.Text.Encoding.UTF8.GetBytes(Properties.Resources.Recibo));
                stream.Seek(0, SeekOrigin.Begin);
                ImportGrid1View.RestoreLayoutFromStream(stream);
            }
            else
            {
                if (string.Equals(origen, "Clientes".Trim()))
                {
                    RFCEmisorGridColumn.Visible = false;
                    RazonSocialEmisorGridColumn.Visible = false;

                    RFCReceptorGridColumn.Visible = true;
                    RazonSocialReceptorGridColumn.Visible = true;
                }
                else if (string.Equals(origen, "Proveedores".Trim()))
                {
                    RFCEmisorGridColumn.Visible = true;
                    RazonSocialEmisorGridColumn.Visible = true;

                    RFCReceptorGridColumn.Visible = false;
                    RazonSocialReceptorGridColumn.Visible = false;
                }
            }
        }

        /// <summary>
        /// Appends each origin the user may see to OrigenlabelControl.Text as a single-quoted,
        /// comma-separated list. The search passes that text unchanged as the origin filter to
        /// GetDTbyMesAño. Permission positions differ per satellite: indices 0, 1 and 2 for
        /// CurrentSatellite 1, and 2, 3 and 4 for 0, in the order Clientes, Proveedores, Recibos de
        /// Nómina. Example: only the first and third allowed gives 'Clientes','Recibos de Nómina'.
        /// The method only appends, so the label must be cleared beforehand, as Load does.
        /// </summary>
        private void LoadUserPermissions()
        {
            try
            {
                CLS_PermissionBAL m_permissionBal = new CLS_PermissionBAL();

                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    CLS_PERMISOS PERMISOS = m_permissionBal.GetUserPermissionsOverAuditaNet();

                    if (PERMISOS != null)
                    {
                        if ((bool)PERMISOS[0] == true)
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'";

                        if ((bool)PERMISOS[1] == true)
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'";

                        if ((bool)PERMISOS[2] == true)
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                    }
                }

                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    CLS_PERMISOS PERMISOS = m_permissionBal.GetUserPermissionsOverGuardata();

                    if (PERMISOS != null)
                    {
                        if ((bool)PERMISOS[2] == true)
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'";

                        if ((bool)PERMISOS[3] == true)
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'";

                        if ((bool)PERMISOS[4] == true)
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                    }
                }
            }
            catch (Exception exc)
            {
                // A failure, such as a permission entry that is not a bool, is only shown. The
                // label keeps whatever was appended before the error, and later searches use that
                // partial list.
                MessageBox.Show($"LoadUserPermissions: {exc.Message}");
            }
           
        }

        //Funcion para llenar el grid

        private void LoadCFDIs(int _anio, string _mes, int _mesNumero, string _origen,
            bool _showCancelled,
            CLS_gMaestraInfo.FieldNames _FieldsMaestra, CLS_Pago.FieldNames _FieldsPago, CLS_DoctoRelacionado.FieldNames _FieldsDocto, CLS_gComprobanteInfo.FieldNames _FieldsComprobante,
            CLS_ReportInfo _ReportInfo, CLS_ReportBAL _ReportBAL, CLS_gMaestraBAL _m_gMaestraBAL, CLS_ComplementosPagosBAL _PagosBAL,
            string _ReportNameGenericPayments)
        {
            // Runs on the worker thread started by the search and reads no controls: every input
            // arrives as a parameter and every UI change leaves as a FireEvent step code. The
            // finally block always hides the splash, clears the status text and fires NOWAITGRID,
            // which re-enables the form's handlers whether the load succeeded or failed. Any
            // exception is turned into a SHOWMSSG message so it does not escape the thread.
            try
            {
                Stopwatch sp = new Stopwatch();
                sp.Start();

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento porfavor...",
                    MssgDet = "Obteniendo datos del mes seleccionado"
                });

                // Binding null first means the previous month's rows are gone before the new query
                // starts. WAITGRID then keeps bEnableEvents false for the whole load, so ribbon
                // clicks during the load do nothing.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "LOADGRID",
                    TableValue = null
                });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "WAITGRID"
                });

                // The master query returns the month's records for the origin list. The six
                // computed columns are added here and filled by the totals loop below, and the
                // grid columns and group summaries bind to them by these exact names.
                DataTable dtSQL = _m_gMaestraBAL.GetDTbyMesAño(_mes, _anio, _showCancelled, _FieldsMaestra, _origen);
                dtSQL.Columns.Add("TotalDePagosGenericos", typeof(decimal));
                dtSQL.Columns.Add("TotalDePagos", typeof(decimal));
                dtSQL.Columns.Add("TotalDeNotas", typeof(decimal));
                dtSQL.Columns.Add("TotalPagado", typeof(decimal));
                dtSQL.Columns.Add("Saldo", typeof(decimal));
                dtSQL.Columns.Add("Pagado", typeof(bool));

                List<StringBuilder> builders = new List<StringBuilder>();
                StringBuilder builder = new StringBuilder();

                DataTable dtUUIDS = new DataTable { TableName = "#TEMPUUIDS" };
                dtUUIDS.Columns.Add(_FieldsComprobante.UUID, typeof(string));

                DataTable dtUUIDSPAGOS = new DataTable { TableName = "#TEMPUUIDSPAGOS" };
                dtUUIDSPAGOS.Columns.Add(_FieldsComprobante.UUID, typeof(string));

                // Invoices of any type other than pago or egreso are collected in three ways. All
                // of them go into dtUUIDS for the credit-note query. Only those whose Version is
                // 3.3 go into dtUUIDSPAGOS for the payment-receipt query. They are also gathered
                // into quoted, comma-separated strings of at most limit UUIDs for the
                // generic-payments stored procedure. Example: 25000 such rows give builders
                // holding 10000, 10000 and 5000 UUIDs.
                bool first = true;
                int step = 0;
                int limit = 10000;

                for (int i = 0; i < dtSQL.Rows.Count; i++)
                {
                    // The type test ignores case. Rows of these two types get no related documents
                    // looked up, but they still receive values in the computed columns during the
                    // totals loop.
                    if (dtSQL.Rows[i]["TipoComprobante"].ToString().ToLower() != "pago"
                        && dtSQL.Rows[i]["TipoComprobante"].ToString().ToLower() != "egreso")
                    {
                        dtUUIDS.Rows.Add((string)dtSQL.Rows[i]["uuid"].ToString());

                        if (dtSQL.Rows[i]["Version"].ToString().ToLower() == "3.3")
                            dtUUIDSPAGOS.Rows.Add((string)dtSQL.Rows[i]["uuid"].ToString());

                        // A new builder starts only when a qualifying row arrives after a full
                        // chunk, so an empty string is never added. first is reset together with
                        // step, so each chunk begins without a leading comma.
                        if (step == 0)
                            builder = new StringBuilder();

                        if (!first)
                            builder.Append($",'{dtSQL.Rows[i]["uuid"].ToString()}'");
                        else
                        {
                            builder.Append($"'{dtSQL.Rows[i]["uuid"].ToString()}'");
                            first = false;
                        }

                        step++;

                        if (step == limit)
                        {
                            builders.Add(builder);
                            step = 0;
                            first = true;
                        }
                    }
                }

                // Adds the last partial chunk. With an exact multiple of limit rows, step is 0
                // here and nothing more is added. With no qualifying rows, builders stays empty
                // and only the structure call below runs.
                if (step > 0)
                    builders.Add(builder);

                // ReportInfo comes from Load. A missing generic-payments report stops the load
                // here, after the master query has already run, and the message reaches the user
                // through SHOWMSSG.
                if (_ReportInfo == null)
                    throw new Exception($"No encuentro el reporte: {_ReportNameGenericPayments}");

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento porfavor...",
                    MssgDet = "Obteniendo estructuras"
                });

                // Called with an empty UUID list, this returns the table that each chunk's result
                // is merged into. So dtGenericPayments and its columns exist for the relation
                // below even when builders is empty.
                DataTable dtGenericPayments = _ReportBAL.GetReportTableFromStoredProcedure(_ReportInfo, new Hashtable { { "@UUIDs", string.Empty } });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento porfavor...",
                    MssgDet = "Obteniendo los complementos de pagos"
                });

                // getPagos and getNotasCredito each open their own connection and send the UUIDs
                // through a temporary table instead of an inline list.
                DataTable dt = getPagos(dtUUIDSPAGOS, _FieldsMaestra, _FieldsPago, _FieldsDocto, _PagosBAL);

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento porfavor...",
                    MssgDet = "Obteniendo las notas de crédito"
                });

                DataTable dt2 = getNotasCredito(_anio, _mesNumero, dtUUIDS, _FieldsMaestra, _FieldsComprobante);

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento porfavor...",
                    MssgDet = "Obteniendo los pagos ERP"
                });

                // One stored-procedure call per chunk of up to 10000 quoted UUIDs. Merge appends
                // each result's rows to the structure table.
                foreach (StringBuilder item in builders)
                    dtGenericPayments.Merge(_ReportBAL.GetReportTableFromStoredProcedure(_ReportInfo, new Hashtable { { "@UUIDs", item.ToString() } }));

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento porfavor...",
                    MssgDet = "Obteniendo las facturas relacionadas"
                });

                // These arrays let the totals loop skip a detail table entirely for invoices that
                // have no entry in it. When an invoice does appear, its matching rows are still
                // found by walking the whole table.
                var UUIDPagos = dt.Rows.OfType<DataRow>().Select(k => k["UUIDDoctoRel"].ToString()).ToArray();
                var UUIDNC = dt2.Rows.OfType<DataRow>().Select(k => k["UUIDDoctoRelNC"].ToString()).ToArray();
                var UUIDGenericos = dtGenericPayments.Rows.OfType<DataRow>().Select(k => k["UUIDDoctoRelGenerico"].ToString()).ToArray();

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento porfavor...",
                    MssgDet = "Calculando totales"
                });

                // Rows are processed in batches of limiteTotales, and AcceptChanges runs after
                // each batch. Example: 25000 rows give 25000 / 10000 = 2, plus 1 for the
                // remainder, so three batches of 10000, 10000 and 5000.
                int limiteTotales = 10000;
                int totalTotales = dtSQL.Rows.Count;
                int repTotales = totalTotales / limiteTotales;
                if (totalTotales % limiteTotales > 0) repTotales++;

                for (int totales = 0; totales < repTotales; totales++)
                {
                    foreach (var row in dtSQL.AsEnumerable().Skip(totales * limiteTotales).Take(limiteTotales))
                    {
                        decimal PagosSAT = 0M;
                        decimal PagosNC = 0M;
                        decimal PagosERP = 0M;
                        decimal TotalPagado = 0M;
                        decimal Saldo = 0M;
                        bool Pagado = false;

                        // The case labels include a leading space and must match the stored text
                        // exactly. Any other payment method, including an empty one, leaves all
                        // totals at zero and Pagado false. PUE rows count as fully paid without
                        // reading any detail table.
                        switch (row["MetodoDePago"].ToString())
                        {
                            case " PUE - Pago en una sola Exhibición":
                                {
                                    TotalPagado = Convert.ToDecimal((row["Total"].ToString()));
                                    Pagado = true;
                                    Saldo = 0M;
                                    break;
                                }
                            case " PPD - Pago Parcial o Diferido":
                                {
                                    if (UUIDPagos.Contains(row["uuid"].ToString()))
                                    {
                                        foreach (DataRow mm in dt.Rows)
                                        {
                                            // Only receipts whose CanceladoPago text is 0 are
                                            // counted. The direct decimal cast requires
                                            // ImportePagado to come back as a decimal column.
                                            if (mm["UUIDDoctoRel"].ToString() == row["uuid"].ToString() && mm["CanceladoPago"].ToString() == "0")
                                                PagosSAT += (decimal)mm["ImportePagado"];
                                        }
                                    }

                                    if (UUIDNC.Contains(row["uuid"].ToString()))
                                    {
                                        foreach (DataRow mm in dt2.Rows)
                                        {
                                            // Credit notes follow the same rule: only rows with
                                            // CanceladoNC equal to 0 count, and ImporteNCPagado
                                            // must be a decimal column.
                                            if (mm["UUIDDoctoRelNC"].ToString() == row["uuid"].ToString() && mm["CanceladoNC"].ToString() == "0")
                                                PagosNC += (decimal)mm["ImporteNCPagado"];
                                        }
                                    }

                                    if (UUIDGenericos.Contains(row["uuid"].ToString()))
                                    {
                                        foreach (DataRow mm in dtGenericPayments.Rows)
                                        {
                                            // ERP payments are summed the same way, but the sum
                                            // only reaches the TotalDePagosGenericos column.
                                            if (mm["UUIDDoctoRelGenerico"].ToString() == row["uuid"].ToString() && mm["CanceladoGenerico"].ToString() == "0")
                                                PagosERP += (decimal)mm["ImportePagadoGenerico"];
                                        }
                                    }

                                    // For PPD invoices, the paid amount is the invoice total
                                    // whenever the credit notes are larger than the payment
                                    // receipts. Otherwise it is receipts plus notes. ERP
                                    // payments are shown in their own column but never count
                                    // toward this figure. Example: Total 1000, receipts 300 and
                                    // notes 100 give TotalPagado 400, Pagado false and Saldo 600.
                                    TotalPagado = PagosNC > PagosSAT ? Convert.ToDecimal(row["Total"].ToString()) : (PagosSAT + PagosNC);

                                    // Pagado becomes true once TotalPagado reaches the invoice
                                    // total. When the notes exceed the receipts, TotalPagado
                                    // equals the total, so Pagado is always true in that case.
                                    Pagado = Convert.ToDecimal(row["Total"].ToString()) <= TotalPagado ? true : false;

                                    // Saldo never goes negative; an overpayment gives 0. Example:
                                    // Total 1000, receipts 900 and notes 200 give TotalPagado
                                    // 1100, Pagado true and Saldo 0.
                                    Saldo = TotalPagado <= Convert.ToDecimal(row["Total"].ToString())
                                        ? Convert.ToDecimal(row["Total"].ToString()) - TotalPagado : 0M;

                                    break;
                                }
                        }

                        row["TotalDePagosGenericos"] = PagosERP;
                        row["TotalDePagos"] = PagosSAT;
                        row["TotalDeNotas"] = PagosNC;
                        row["TotalPagado"] = TotalPagado;
                        row["Pagado"] = Pagado;
                        row["Saldo"] = Saldo;
                    }

                    // AcceptChanges marks the computed values as the rows' original values, so the
                    // bound table holds no pending changes. It runs once per batch, not once per
                    // row.
                    dtSQL.AcceptChanges();
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento porfavor...",
                    MssgDet = "Estableciendo origen de datos"
                });

                // The relations and the grid levels refer to these table names. gMaestra is the
                // table sent back to the form for binding.
                DataSet ds = new DataSet();

                // name the table and add to set
                dtSQL.TableName = "gMaestra";
                dt.TableName = "Pag";
                dt2.TableName = "NC";
                dtGenericPayments.TableName = "PagGenericos";

                ds.Tables.Add(dtSQL);
                ds.Tables.Add(dt);
                ds.Tables.Add(dt2);
                ds.Tables.Add(dtGenericPayments);

                // Relation names must equal the RelationName of the three grid level nodes in
                // InitializeComponent, or the detail views do not attach. The false argument
                // creates no constraints, so uuid need not be unique and detail rows without a
                // matching invoice are allowed.
                DataRelation relationPagos = new DataRelation("Pagos", dtSQL.Columns["uuid"], dt.Columns["UUIDDoctoRel"], false);
                DataRelation relationNotasCredito = new DataRelation("Notas de Crédito", dtSQL.Columns["uuid"], dt2.Columns["UUIDDoctoRelNC"], false);
                DataRelation relationPagosGenericos = new DataRelation("PagosERP", dtSQL.Columns["uuid"], dtGenericPayments.Columns["UUIDDoctoRelGenerico"], false);

                ds.Relations.Add(relationPagos);
                ds.Relations.Add(relationNotasCredito);
                ds.Relations.Add(relationPagosGenericos);

                // Only the master table is bound. The grid reaches the three detail tables through
                // the DataSet relations of that table.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "LOADGRID",
                    TableValue = ds.Tables["gMaestra"]
                });

                sp.Stop();
            }
            catch (Exception exc)
            {
                // Errors from any step, including the wrapped exceptions from the two helpers, end
                // the load here. The grid keeps whatever was last bound, which is empty when the
                // failure came before the final LOADGRID.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWMSSG",
                    MssgGral = exc.Message
                });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "HIDESPLASH"
                });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "PROGRAMMESSAGE",
                    MssgGral = string.Empty
                });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "NOWAITGRID",
                    MssgGral = string.Empty
                });
            }
        }



        /// <summary>
        /// Shows Total, Subtotal and Iva with en-US currency formatting and two decimals, whatever
        /// the machine culture. Negative pattern 14 puts negative amounts in parentheses. The
        /// string is built for every cell, but it is only assigned for those three fields.
        /// </summary>
        private void ImportGrid1View_CustomColumnDisplayText(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs e)
        {
            System.Globalization.NumberFormatInfo numberInfo = (System.Globalization.NumberFormatInfo)System.Globalization.CultureInfo.CreateSpecificCulture("en-US").NumberFormat.Clone();
            numberInfo.CurrencyNegativePattern = 14;
            string importeEnString = string.Format(numberInfo, "{0:c2}", e.Value);
            if (e.Column.FieldName == "Total" || e.Column.FieldName == "Subtotal" || e.Column.FieldName == "Iva")
            {
                e.DisplayText = importeEnString;                
            }
        }

        /// <summary>
        /// Saves the main grid layout under the same key Load restores from: the form name, the
        /// satellite's integer value and the user's initials. So each user keeps one layout per
        /// satellite. Errors are shown but do not cancel the close.
        /// </summary>
        private void xANC110010_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    Cursor = Cursors.WaitCursor;
                    SetProgramMessage("Guardando el layout del grid principal...");

                    // Guardar Layout de Grid
                    new CLS_xtraGridControl().SaveDevexpressLayout($"{Name}{(int)CurrentSatellite}{LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales}", ImportGrid1View);
                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                    SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// Sets up the form for CurrentSatellite; reloadData runs it again. Order matters here. The
        /// row selector must exist before any ribbon action. The saved layout is restored before
        /// the satellite branch. The origin label is cleared before LoadUserPermissions appends to
        /// it. The field-name objects, data-access objects and ReportInfo assigned at the end are
        /// what the search copies into its locals. Errors are shown, and every assignment made
        /// before the failure stays in place.
        /// </summary>
        private void xANC110010_Load(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    this.m_IsCancelledVisible = false;
                    // The export button is hidden here, whatever verifyGridLayout later does to
                    // its Enabled state.
                    ExportarZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                    SetProgramMessage("Cargando información");
                    if (TempGridCheckMarkSelection == null)
                        TempGridCheckMarkSelection = new GridCheckBoxRowSelector(ImportGrid1View);
                    FormNameBarStaticItem.Caption = this.Name;
                    this.loadActualDate();
                    // May disable the XML viewer, both download buttons and the print-format
                    // button, depending on the general configuration.
                    ActDesButton();
                    // Restores the layout that FormClosing saved under the per-user, per-satellite
                    // key, before the columns are used by any search.
                    new CLS_xtraGridControl().RestoreDevexpressLayout($"{Name}{(int)CurrentSatellite}{LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales}", ImportGrid1View);
                    OrigenlabelControl.Text = string.Empty;
                    LoadUserPermissions();

                    // The callback and splash objects are created on the first Load only;
                    // reloadData calls Load again.
                    if (CallBack == null)
                    {
                        CallBack = new CLS_BackgroundCallBack();
                        CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(EventCallBackGral);
                        LoadingSplash = new CTRL_LoadingSplash(this);
                    }

                    if (CurrentSatellite == SatelliteType.Guardata)
                    {
                        this.Text = $"Comprobantes con Pagos";

                        // Establecer Campos a Utilizar
                        FieldsComprobante = new CLS_gComprobanteInfo.FieldNames();
                        FieldsMaestra = new CLS_gMaestraInfo.FieldNames();
                        FieldsPago = new CLS_Pago.FieldNames();
                        FieldsDocto = new CLS_DoctoRelacionado.FieldNames();

                        // Establecer BALs
                        m_gMaestraBAL = new CLS_gMaestraBAL();
                        PagosBAL = new CLS_ComplementosPagosBAL();

                        // Nombre del Formato de Exportación
                        LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GeneralConfigInfo genConfig = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_GeneralConfigBAL().GetGeneralConfig();
                        // The two branches read the export name format from different
                        // configuration sources, each with its own property name.
                        OutputNameFormat = genConfig.ExportNameFormat;

                        // Establecer Reportes a Utilizar
                        ReportNameComprobante = "GetComprobantes";
                        ReportNameRecibo = "GetRecibos";
                        ReportNameGenericPayments = "Guardata_GetGenericPayments";
                        ReportInfo = ReportBal.GetReport(ReportNameGenericPayments);
                    }

                    if (CurrentSatellite == SatelliteType.AuditaNET)
                    {
                        this.Text = $"Comprobantes con Pagos [SAT]";

                        // Establecer Campos a Utilizar
                        FieldsComprobante = new CLS_gComprobanteSATFieldNames();
                        FieldsMaestra = new CLS_gMaestraSATFieldNames();
                        FieldsPago = new CLS_PagoSATFieldsName();
                        FieldsDocto = new CLS_DoctoRelacionadoSATFieldsName();

                        // Establecer BALs
                        m_gMaestraBAL = new CLS_gMaestraSAT_BAL();
                        PagosBAL = new CLS_ComplementosPagosSATBAL();

                        // Nombre del Formato de Exportación
                        SATProcessCore.EntityObjects.CLS_GeneralConfig_Info auditaConfig = new SATProcessCore.BusinessLayer.CLS_GeneralConfig_BAL().GetGeneralConfigInfo();
                        OutputNameFormat = auditaConfig.FormatOutputName;

                        // Establecer Reportes a Utilizar
                        ReportNameComprobante = "GetComprobantesSAT";
                        ReportNameRecibo = "GetRecibosSAT";
                        ReportNameGenericPayments = "AuditaNET_GetGenericPayments";
                        ReportInfo = ReportBal.GetReport(ReportNameGenericPayments);
                    }
                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// On the first activation, clears bStart and sets bEnableEvents back to true. Nothing else
        /// is loaded on activation; setup happens in Load.
        /// </summary>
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
                        this.bStart = false;
                        this.bEnableEvents = true;
                    }
                }
            }
        }

        /// <summary>
        /// Validates the period, clears the grid and starts LoadCFDIs on a new thread through
        /// CallBack.RunMethod. Every value the worker needs is first copied into a local. The
        /// thread therefore uses the values of this moment and never reads controls, or fields that
        /// a later Load could replace. bEnableEvents is cleared before the thread starts;
        /// NOWAITGRID sets it back when the load ends, or the catch does if starting fails.
        /// </summary>
        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    // Years before 2011 are rejected before anything in the grid is cleared.
                    if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
                        throw new Exception("Debe establecer un año superior al 2010");

                    if (string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))
                        throw new Exception("Debe establecer un mes");

                    ImportGrid2Control1.DataSource = null;
                    ImportGrid2Control1.RefreshDataSource();
                    ImportGrid1View.BestFitColumns();

                    int anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                    string mes = MonthComboBoxEdit.SelectedItem.ToString();
                    // Month number for the credit-note query: Enero at index 0 gives 1 and
                    // Diciembre gives 12. The month name itself goes to the master query.
                    int _mesNumero = MonthComboBoxEdit.SelectedIndex + 1;
                    string origen = OrigenlabelControl.Text;
                    bool showCancelled = m_IsCancelledVisible;
                    CLS_gMaestraInfo.FieldNames _FieldsMaestra = FieldsMaestra;
                    CLS_Pago.FieldNames _FieldsPago = FieldsPago;
                    CLS_DoctoRelacionado.FieldNames _FieldsDocto = FieldsDocto;
                    CLS_gComprobanteInfo.FieldNames _FieldsComprobante = FieldsComprobante;
                    CLS_ReportInfo _ReportInfo = ReportInfo;
                    CLS_ReportBAL _ReportBAL = ReportBal;
                    CLS_gMaestraBAL _m_gMaestraBAL = m_gMaestraBAL;
                    CLS_ComplementosPagosBAL _PagosBAL = PagosBAL;
                    string _ReportNameGenericPayments = ReportNameGenericPayments;

                    bEnableEvents = false;
                    CallBack.RunMethod(new Thread(() =>
                    {
                        LoadCFDIs(anio, mes, _mesNumero, origen, showCancelled, _FieldsMaestra, _FieldsPago, _FieldsDocto, _FieldsComprobante, _ReportInfo, _ReportBAL, _m_gMaestraBAL, _PagosBAL, _ReportNameGenericPayments);
                    }));
                }
                catch (Exception exc)
                {
                    bEnableEvents = true;
                    MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
        }

        /// <summary>
        /// Turns the worker's step codes into UI actions. A response without a Response object, or
        /// with an unknown code, is ignored. WAITGRID and NOWAITGRID switch the reentrancy guard,
        /// so every guarded handler on the form does nothing while a load runs. LOADGRID with a
        /// null table empties the grid.
        /// </summary>
        private void EventCallBackGral(object sender, CLS_BackgroundResponse e)
        {
            if (e.Response != null)
            {
                switch (e.Response.StepCustom)
                {
                    case "LOADGRID":
                        ImportGrid2Control1.DataSource = e.Response.TableValue;
                        break;

                    case "WAITGRID":
                        bEnableEvents = false;
                        break;

                    case "NOWAITGRID":
                        bEnableEvents = true;
                        break;

                    case "CLEARSELECTION":
                        TempGridCheckMarkSelection.ClearSelection();
                        break;

                    case "PROGRAMMESSAGE":
                        SetProgramMessage(e.Response.MssgGral);
                        break;

                    case "SHOWMSSG":
                        SetProgramMessage(e.Response.MssgGral);
                        MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        break;

                    case "SHOWSPLASH":
                        // The splash shows MssgGral as its caption and MssgDet as its detail line;
                        // each SHOWSPLASH step in LoadCFDIs sends both.
                        this.LoadingSplash.Show(e.Response.MssgGral, e.Response.MssgDet);
                        break;

                    case "HIDESPLASH":
                        LoadingSplash.Hide();
                        break;
                }
            }
        }

        /// <summary>
        /// Opens the viewer for exactly one checked row; zero rows, several rows or select-all
        /// raise a message instead. The XML is fetched from the database by record ID rather than
        /// taken from the grid, and empty or whitespace-only XML is refused. The selection is
        /// cleared in finally, so it is lost even after an error.
        /// </summary>
        private void VerXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount == 1 && !TempGridCheckMarkSelection.IsSelectedAll)
                    {
                        using (xANV100010 frm = new xANV100010())
                        {
                            LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo newmaestrainfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(0));
                            newmaestrainfo.XML = m_gMaestraBAL.GetXML(newmaestrainfo.ID);

                            if (string.IsNullOrEmpty(newmaestrainfo.XML) || string.Compare(newmaestrainfo.XML.Trim(), string.Empty, true) == 0)
                                throw new Exception($"El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verique el UUID seleccionado en el portal de contribuyente del SAT.");

                            frm.gMaestraInfo = newmaestrainfo;
                            frm.ShowDialog();
                        }
                    }
                    else
                        throw new Exception($"Solo debe seleccionar un xml para poder visualizarlo.");
                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                    TempGridCheckMarkSelection.ClearSelection();
                }
            }
        }

        /// <summary>
        /// Fills unbound columns whose field name is in columnasNuevas. It looks up the row's ID
        /// and the column name as the IMP value in dtFacturasImpuestos and takes IMPORTE from the
        /// first match. Example: for ID 42 and a column named X, the filter is ID= 42 AND IMP='X'.
        /// A row with no match keeps the grid's default value. The cast expects the grid row to be
        /// a CLS_gMaestraInfo object.
        /// </summary>
        private void ImportGrid1View_CustomUnboundColumnData(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs e)
        {
            if (columnasNuevas.Contains(e.Column.FieldName) && e.IsGetData)
            {
                CLS_gMaestraInfo AuditaRow = (CLS_gMaestraInfo)e.Row;
                if (AuditaRow != null)
                {
                    //Campos dinámicos
                    DataRow[] rows = dtFacturasImpuestos.Select(string.Format("ID= {0} AND IMP='{1}'", AuditaRow.ID, e.Column.FieldName.Trim()));
                    if (rows.Count() > 0)
                    {
                        e.Value = Convert.ToDecimal(rows[0]["IMPORTE"].ToString());
                    }

                }
            }
        }

        /// <summary>
        /// Prints one report for all checked rows. The report is chosen from the origin of the
        /// first checked row, and the IDs of all checked rows are joined as, for example, 12,15,20
        /// and passed as the single element of the parameter list to PerformReport. A selection
        /// with mixed origins therefore uses the first row's report for every row. The selection is
        /// cleared only when the report call returns without error.
        /// </summary>
        private void VerPrintFormatBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        CLS_gMaestraInfo info = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(0));
                        CLS_ReportBAL reportBal = new CLS_ReportBAL();
                        CLS_ReportInfo reportInfo;

                        if (string.Equals(info.Origen.Trim(), "Recibos de Nómina".Trim()))
                            reportInfo = reportBal.GetReport(ReportNameRecibo);
                        else
                            reportInfo = reportBal.GetReport(ReportNameComprobante);

                        if (reportInfo == null)
                            throw new Exception("No se ha encontrado el reporte.");

                        ArrayList gMaestraIdsAL = new ArrayList();
                        string gMaestraIds = string.Empty;

                        for (int row = 0; row < TempGridCheckMarkSelection.SelectedCount; row++)
                        {
                            info = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(row));

                            if (string.IsNullOrEmpty(gMaestraIds))
                                gMaestraIds = info.ID.ToString();
                            else
                                gMaestraIds = $"{gMaestraIds},{info.ID}";
                        }

                        gMaestraIdsAL.Add(gMaestraIds);

                        CLS_Report reportManager = new CLS_Report();
                        reportManager.connectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                        reportManager.PerformReport(reportInfo.Id, gMaestraIdsAL, 0);

                        TempGridCheckMarkSelection.ClearSelection();
                    }
                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Writes one XML file per checked row into the folder of the path chosen in the save
        /// dialog. The typed file name is ignored, and cancelling the dialog writes nothing. Each
        /// file is named by GetMaestraOutputFileName with OutputNameFormat. A row that fails is
        /// skipped and the loop goes on. exceptionError keeps only the latest failure, and when it
        /// is set that one error is shown instead of the success message.
        /// </summary>
        private void DownloadXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;

                try
                {
                    string exceptionError = "";

                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        string FilePath = "";
                        SaveFileDialog sfd = new SaveFileDialog();
                        sfd.FileName = "Save Here";
                        if (sfd.ShowDialog() == DialogResult.OK)
                            FilePath = Path.GetDirectoryName(sfd.FileName);

                        if (!string.IsNullOrEmpty(FilePath))
                        {
                            //Guardamos los archivos en esta ruta.
                            for (int row = 0; row < TempGridCheckMarkSelection.SelectedCount; row++)
                            {
                                CLS_gMaestraInfo info = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(row));
                                if (info != null)
                                {
                                    try
                                    {
                                        info.XML = m_gMaestraBAL.GetXML(info.ID);

                                        XmlDocument xml = new XmlDocument();

                                        string newXML = info.XML.Trim();
                                        // Removes whitespace between adjacent tags, so the file is
                                        // written compact. Example: <a> followed by a line break
                                        // and spaces, then <b/>, becomes <a><b/>. Text content
                                        // that contains anything besides whitespace is left as it
                                        // is.
                                        newXML = System.Text.RegularExpressions.Regex.Replace(newXML, ">\\s+<", "><");

                                        using (StreamWriter sw = new StreamWriter(System.IO.Path.Combine(FilePath, $"{m_gMaestraBAL.GetMaestraOutputFileName(info, OutputNameFormat)}.xml")))
                                        {
                                            sw.Write(newXML);
                                        }

                                        // The log entry is written only after the file has been
                                        // saved. It uses serie and folio, not the output file
                                        // name.
                                        CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", info.Serie, info.Folio), "", 0, "Descarga OK", info.Origen, "");
                                    }
                                    catch (Exception exc)
                                    {
                                        exceptionError = $"La factura con UUID [{info.uuid}] no contiene XML. Algunas veces el SAT no devuelve el XML de las facturas. Favor de revisar en el portal de contribuyente del SAT. {exc.Message}";
                                    }
                                }
                            }

                            if (!string.IsNullOrEmpty(exceptionError))
                                throw new Exception(exceptionError);

                            MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Writes one PDF per checked row into the chosen folder and shows progress as n de N in
        /// the wait form. A row with IdPDF above 0 gets its stored attachment written as is; if
        /// that attachment is not found, nothing is written for the row and no error is raised.
        /// Other rows are rendered from the RPT file of the report for their origin, with that
        /// single ID, and exported. A missing report throws and stops the remaining rows.
        /// </summary>
        private void DownLoadPDFbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor.Current = Cursors.WaitCursor;

                try
                {
                    string exceptionError = "";

                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        string FilePath = "";
                        SaveFileDialog sfd = new SaveFileDialog();
                        sfd.FileName = "Save Here";
                        if (sfd.ShowDialog() == DialogResult.OK)
                            FilePath = Path.GetDirectoryName(sfd.FileName);

                        if (!string.IsNullOrEmpty(FilePath))
                        {
                            if (!this.splashScreenManager1.IsSplashFormVisible)
                            {
                                this.splashScreenManager1.ShowWaitForm();
                                this.splashScreenManager1.SetWaitFormCaption("Exportando PDF");
                                this.splashScreenManager1.SetWaitFormDescription($"...");
                            }

                            //Guardamos los archivos en esta ruta.
                            for (int row = 0; row < TempGridCheckMarkSelection.SelectedCount; row++)
                            {
                                this.splashScreenManager1.SetWaitFormDescription($"{row + 1} de {TempGridCheckMarkSelection.SelectedCount}");

                                CLS_gMaestraInfo info = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(row));
                                string filename = $"{m_gMaestraBAL.GetMaestraOutputFileName(info, OutputNameFormat)}.PDF";
                                string finalpath = Path.Combine(FilePath, filename);

                                bool hasPDFForPrinting = info.IdPDF > 0;

                                if (hasPDFForPrinting)
                                {
                                    CLS_FileAttachInfo fileAttachInfo = new CLS_FileAttachInfo();
                                    fileAttachInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach().GetFileAttach(info.IdPDF, true);

                                    if (fileAttachInfo != null && fileAttachInfo.Id > 0)
                                    {
                                        LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(finalpath, fileAttachInfo.FileData);
                                        CLS_BitacoraBAL.PushBitacora("Descargas de PDF", $"{info.Serie}{info.Folio}.pdf", "", 0, "Descarga OK", info.Origen, "");
                                    }
                                }
                                else
                                {
                                    CLS_ReportBAL reportBal = new CLS_ReportBAL();
                                    // The origin is trimmed and compared exactly. Only Recibos de
                                    // Nómina selects the payroll report; every other origin uses
                                    // the voucher report.
                                    CLS_ReportInfo reportInfo = string.Compare(info.Origen.Trim(), "Recibos de Nómina") == 0 ? reportBal.GetReport(ReportNameRecibo) : reportBal.GetReport(ReportNameComprobante);
                                    if (reportInfo == null)
                                        throw new Exception("No se encuentra el reporte");

                                    // The RPT file is looked up under an RPT folder in the current
                                    // working directory, so the working directory at run time
                                    // decides which file is used.
                                    var rptFilePath = reportBal.GetRPTFilePath(Path.Combine(System.Environment.CurrentDirectory, "RPT"), reportInfo.Id);

                                    Hashtable rptActParams = new Hashtable();
                                    rptActParams.Add("@gMaestraIds", info.ID.ToString());

                                    // The using block disposes each ReportDocument right after its
                                    // export, before the next row is rendered.
                                    using (ReportDocument reportDocument = CLS_Report.LoadRPT(rptFilePath, rptActParams))
                                        reportDocument.ExportToDisk(ExportFormatType.PortableDocFormat, finalpath);

                                }
                            }

                            if (this.splashScreenManager1.IsSplashFormVisible)
                                this.splashScreenManager1.CloseWaitForm();

                            if (!string.IsNullOrEmpty(exceptionError))
                                throw new Exception(exceptionError);

                            MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                }
                catch (Exception exc)
                {
                    MessageBox.Show($"{exc.Message}\n{exc.StackTrace}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;

                    if (this.splashScreenManager1.IsSplashFormVisible)
                        this.splashScreenManager1.CloseWaitForm();
                }
            }
        }

        private void ExpandbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            ImportGrid1View.ExpandAllGroups();
        }

        private void ColapsebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            ImportGrid1View.CollapseAllGroups();
        }

        private void FilterbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Toggles the auto-filter row. There, each column uses the AutoFilterCondition set in
            // the designer, Like for most text columns.
            ImportGrid1View.OptionsView.ShowAutoFilterRow = !ImportGrid1View.OptionsView.ShowAutoFilterRow;
        }

        private void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (ImportGrid1View.IsFindPanelVisible)
                ImportGrid1View.HideFindPanel();
            else
                ImportGrid1View.ShowFindPanel();
        }

        /// <summary>
        /// Passes the whole grid control to the shared Excel helper, which exports the grid and
        /// opens the file. The guard keeps a second click from starting another export in the
        /// meantime.
        /// </summary>
        private void ExportExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(ImportGrid2Control1);
                }
                catch (Exception exc)
                {
                    MessageBox.Show(string.Format("ExportExcelbarButtonItem_ItemClick: {0}", exc.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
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
                catch (Exception exc)
                {
                    MessageBox.Show(string.Format("PrintPreviewbarButtonItem_ItemClick: {0}", exc.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Gathers every checked row into objects, lets the grouping dialog change them and then
        /// reloads the period so the grid shows the result. The dialog is modal, so reloadData runs
        /// only after it closes. reloadData turns events back on itself, so Load and the search run
        /// even though this handler cleared the flag.
        /// </summary>
        private void AgrupacionBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        System.Collections.Generic.List<CLS_gMaestraInfo> Infos = new System.Collections.Generic.List<CLS_gMaestraInfo>();
                        for (int row = 0; row < TempGridCheckMarkSelection.SelectedCount; row++)
                            Infos.Add(GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(row)));

                        if (Infos.Count > 0)
                        {
                            using (xANC140010 frm = new xANC140010())
                            {
                                frm.gMaestraInfoList = Infos;
                                frm.ShowDialog();
                            }
                            reloadData();
                        }
                    }
                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// After the user confirms, passes the checked rows and the current master data-access
        /// object to the move dialog, then reloads the period. The satellite is passed by casting
        /// through its integer value, so both enums must keep the same numbering.
        /// </summary>
        private void CambiarañoBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0 && MessageBox.Show("Confirma que desea mover los registros seleccionados a otro ejercicio?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
                    {
                        System.Collections.Generic.List<CLS_gMaestraInfo> Infos = new System.Collections.Generic.List<CLS_gMaestraInfo>();
                        for (int row = 0; row < TempGridCheckMarkSelection.SelectedCount; row++)
                            Infos.Add(GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(row)));

                        if (Infos.Count > 0)
                        {
                            using (xANC150010 frm = new xANC150010())
                            {
                                frm.gMaestraInfoList = Infos;
                                frm.gMaestraBal = m_gMaestraBAL;
                                frm.CurrentSatellite = (xANC110012.SatelliteType)CurrentSatellite;
                                frm.ShowDialog();
                            }

                            reloadData();
                        }
                    }
                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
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
        /// Marks each checked row as invalid and cancelled, saves it, logs the cancellation and
        /// then reruns the search. Select-all is refused, as in the XML viewer. The guard is set to
        /// true only around PerformClick, because SearchSimpleButton_Click does nothing while it is
        /// false, and cleared again until finally restores it.
        /// </summary>
        private void CancelarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0 && !TempGridCheckMarkSelection.IsSelectedAll)
                    {
                        if (MessageBox.Show("Confirma que desea cancelar los documentos seleccionados?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
                        {
                            for (int row = 0; row < TempGridCheckMarkSelection.SelectedCount; row++)
                            {
                                CLS_gMaestraInfo info = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(row));
                                if (info != null)
                                {
                                    // Only these three fields change. The rest of the object is
                                    // what GetMaestraFromGrid read from the grid row, and Save
                                    // receives the whole object.
                                    info.IsValid = false;
                                    info.Cancelado = true;
                                    info.Informacion = "Cancelado";
                                    m_gMaestraBAL.Save(info);
                                    CLS_BitacoraBAL.PushBitacora("Canceladas", string.Format("{0}{1}.xml", info.Serie, info.Folio), "", 0, "Cancelada OK", info.Origen, "");
                                }
                            }

                            bEnableEvents = true;

                            SearchSimpleButton.PerformClick();
                            bEnableEvents = false;
                        }
                    }
                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Infromación", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Flips whether cancelled records are included, changes the caption to the opposite action
        /// and reruns the search, which reads m_IsCancelledVisible when it copies its inputs. This
        /// handler does not clear the guard itself, because the search checks and clears it.
        /// </summary>
        private void ShowCancelledbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    m_IsCancelledVisible = !m_IsCancelledVisible;
                    ShowCancelledbarButtonItem.Caption = (m_IsCancelledVisible ? "Ocultar" : "Mostrar") + " canceladas";
                    SearchSimpleButton.PerformClick();
                }
                catch (Exception exc)
                {
                    MessageBox.Show(string.Format("ShowCancelledbarButtonItem_ItemClick: {0}", exc.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>
        /// Paints cancelled invoices with a salmon-to-seashell gradient. Negative row handles, such
        /// as group rows, are skipped because they have no data row.
        /// </summary>
        private void ImportGrid1View_RowStyle(object sender, RowStyleEventArgs e)
        {
            if (e.RowHandle >= 0)
            {
                if (Convert.ToBoolean(ImportGrid1View.GetRowCellValue(e.RowHandle, ImportGrid1View.Columns["Cancelado"])))
                {
                    e.Appearance.BackColor = Color.Salmon;
                    e.Appearance.BackColor2 = Color.SeaShell;
                }
            }
        }

        /// <summary>
        /// Each master row gets its own detail view, so the view is taken from sender instead of
        /// the designer field. The same styling marks cancelled payment receipts.
        /// </summary>
        private void PagosGridView_RowStyle(object sender, RowStyleEventArgs e)
        {
            GridView gridView = (GridView)sender;
            if (e.RowHandle >= 0)
            {
                if (Convert.ToBoolean(gridView.GetRowCellValue(e.RowHandle, CanceladoPagoGridColumn)))
                {
                    e.Appearance.BackColor = Color.Salmon;
                    e.Appearance.BackColor2 = Color.SeaShell;
                }
            }
        }

        /// <summary>
        /// Same styling for cancelled credit notes, read from the CanceladoNC column.
        /// </summary>
        private void NotasDeCreditoGridView_RowStyle(object sender, RowStyleEventArgs e)
        {
            GridView gridView = (GridView)sender;
            if (e.RowHandle >= 0)
            {
                if (Convert.ToBoolean(gridView.GetRowCellValue(e.RowHandle, CanceladoNCGridColumn)))
                {
                    e.Appearance.BackColor = Color.Salmon;
                    e.Appearance.BackColor2 = Color.SeaShell;
                }
            }
        }

        /// <summary>
        /// Same styling for cancelled ERP payments, read from the CanceladoGenerico column.
        /// </summary>
        private void PagosERPGridView_RowStyle(object sender, RowStyleEventArgs e)
        {
            GridView gridView = (GridView)sender;
            if (e.RowHandle >= 0)
            {
                if (Convert.ToBoolean(gridView.GetRowCellValue(e.RowHandle, CanceladoGenericoGridColumn)))
                {
                    e.Appearance.BackColor = Color.Salmon;
                    e.Appearance.BackColor2 = Color.SeaShell;
                }
            }
        }

        private void ExportarZalbenobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
        }



        //Se busca la cadena de conexion al zalbeno que corresponda a la base de datos utilizada y que este relacionada por medio del ID
        //del proyecto en la tabla [Chk_Net].[dbo].[CORE_PROYECTO]


        private string BuscaConexionZalbeno(int IDproy)
        {
            // Activates the license service, looks up the project by ID through its proxy and
            // returns the project's system connection string. It returns an empty string when the
            // service gives back no project. Any failure is rethrown as a new Exception that
            // carries only the original message.
            try
            {
                CLS_Project oProyecto = new CLS_Project();
                CLS_LicenseServiceProxy oLicenseProxy = new CLS_LicenseServiceProxy();
                oLicenseProxy.LicenseServiceActive();
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo info = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                info = oLicenseProxy.GetProject(IDproy);
                if (info != null)
                {
                    return oProyecto.GetConnectionStringsObject(info).SystemConnectionString;

                }
                else return "";
            }catch(Exception e)
            {
                throw new Exception(e.Message);
            }
        }
        // Se le manda a llamar una función al CLS_ExportarZalbeno_BAL que verifica si existe conexion en la BD de el zalbeno
        private bool VerificaConexionZalbeno(string StringConexionZalbeno)
        {
            // Thin wrappers over CLS_ExportarZalbeno_BAL: each call creates a new instance and
            // returns its answer unchanged.
            return new CLS_ExportarZalbeno_BAL().VerificaConexionZalbeno(StringConexionZalbeno);
        }
        // Se le manda a llamar una función al CLS_ExportarZalbeno_BAL que comprueba si esta vacia la BD
        private bool CompruebaBaseVaciaZalbeno(string StringConexionZalbeno)
        {
            return new CLS_ExportarZalbeno_BAL().CompruebaBaseVaciaZalbeno(StringConexionZalbeno);
        }

        // este se encarga de  checar los valores de la tabla CLS_GeneralConfigInfo y depende de los valores que estan en esa tabla se
        //habilitan los botones o se deshabilitan.
        private void ActDesButton()
        {
           // When the general configuration reports an ImportSource other than 0, disables the XML
           // viewer, the PDF and XML downloads and the print-format button. The method only
           // disables; a missing configuration leaves the buttons as they are.
           CLS_GeneralConfigBAL under = new CLS_GeneralConfigBAL();
            CLS_GeneralConfigInfo tops = under.GetGeneralConfig();
            if(tops != null)
            {
                if(tops.ImportSource != 0)
                {
                    this.VerXMLbarButtonItem.Enabled = false;
                    this.DownLoadPDFbarButtonItem.Enabled = false;
                    this.DownloadXMLbarButtonItem.Enabled = false;
                    this.VerPrintFormatBarButtonItem.Enabled = false;
                }
            }
        }



        /// <summary>
        /// Obtiene la información de la factura seleccionada en el grid
        /// </summary>
        /// <param name="RowObject">Fila del grid servicios</param>
        /// <returns>Info</returns>
        /// <remarks></remarks>
        private CLS_gMaestraInfo GetMaestraFromGrid(object RowObject)
        {
            // Expects a DataRowView whose first column is the record ID. That ID re-selects the
            // row in its own table for each field, taking the first match, so duplicate IDs
            // resolve to the first row. Direct casts require DateTime and double columns and throw
            // on nulls. FechaPago uses TryParse and becomes DateTime.MinValue when it does not
            // parse. Cancelado and IsValid are true only when their text is exactly 1. Any error
            // is rethrown with just its message.
            try
            {
                CLS_gMaestraInfo maestrainfo = new CLS_gMaestraInfo();
                System.Data.DataRowView rowView = (System.Data.DataRowView)RowObject;
                maestrainfo.ID = System.Convert.ToInt32(rowView.Row.ItemArray[0].ToString());

                string filter = string.Format("ID={0}", maestrainfo.ID);
                maestrainfo.uuid = rowView.Row.Table.Select(filter)[0]["UUID"].ToString();
                maestrainfo.Serie = rowView.Row.Table.Select(filter)[0]["Serie"].ToString();
                maestrainfo.Folio = rowView.Row.Table.Select(filter)[0]["Folio"].ToString();
                maestrainfo.RFCEmisor = rowView.Row.Table.Select(filter)[0]["RFCEmisor"].ToString();
                maestrainfo.RazonSocialEmisor = rowView.Row.Table.Select(filter)[0]["RazonSocialEmisor"].ToString();
                maestrainfo.RFCReceptor = rowView.Row.Table.Select(filter)[0]["RFCReceptor"].ToString();
                maestrainfo.RazonSocialReceptor = rowView.Row.Table.Select(filter)[0]["RazonSocialReceptor"].ToString();
                maestrainfo.Origen = rowView.Row.Table.Select(filter)[0]["Origen"].ToString();
                maestrainfo.TipoComprobante = rowView.Row.Table.Select(filter)[0]["TipoComprobante"].ToString();
                maestrainfo.FechaFacturacion = (DateTime)rowView.Row.Table.Select(filter)[0]["FechaFacturacion"];
                maestrainfo.FechaTimbrado = (DateTime)rowView.Row.Table.Select(filter)[0]["FechaTimbrado"];
                maestrainfo.FormaDePago = rowView.Row.Table.Select(filter)[0]["FormaDePago"].ToString();
                maestrainfo.MetodoDePago = rowView.Row.Table.Select(filter)[0]["MetodoDePago"].ToString();
                maestrainfo.Moneda = rowView.Row.Table.Select(filter)[0]["Moneda"].ToString();
                maestrainfo.TipoDeCambio = (double)rowView.Row.Table.Select(filter)[0]["TipoCambio"];
                maestrainfo.Subtotal = (double)rowView.Row.Table.Select(filter)[0]["Subtotal"];
                maestrainfo.Iva = (double)rowView.Row.Table.Select(filter)[0]["Iva"];
                maestrainfo.Total = (double)rowView.Row.Table.Select(filter)[0]["Total"];
                maestrainfo.Año = Convert.ToInt32(rowView.Row.Table.Select(filter)[0]["Anio"].ToString());
                maestrainfo.Mes = rowView.Row.Table.Select(filter)[0]["Mes"].ToString();

                DateTime.TryParse(Convert.ToString(rowView.Row.Table.Select(filter)[0]["FechaPago"]), out DateTime dt);
                maestrainfo.FechaPago = dt;
                maestrainfo.ClaveNomina = rowView.Row.Table.Select(filter)[0]["ClaveNomina"].ToString();
                maestrainfo.TipoNomina = rowView.Row.Table.Select(filter)[0]["TipoNomina"].ToString();
                maestrainfo.PeriodicidadPago = rowView.Row.Table.Select(filter)[0]["PeriodicidadPago"].ToString();
                maestrainfo.VersionCFDI = rowView.Row.Table.Select(filter)[0]["Version"].ToString();
                maestrainfo.AgrupacionId = Convert.ToInt32(rowView.Row.Table.Select(filter)[0]["AgrupacionId"].ToString());

                string cancelado = rowView.Row.Table.Select(filter)[0]["Cancelado"].ToString();
                maestrainfo.Cancelado = cancelado == "1" ? true : false;

                maestrainfo.Descuento = (double)rowView.Row.Table.Select(filter)[0]["Descuento"];
                maestrainfo.IdPDF = Convert.ToInt32(rowView.Row.Table.Select(filter)[0]["IdPDF"].ToString());
                maestrainfo.ISHImporte = (double)rowView.Row.Table.Select(filter)[0]["ISHImporte"];
                maestrainfo.ISHPorcentaje = (double)rowView.Row.Table.Select(filter)[0]["ISHPorcentaje"];

                string valido = rowView.Row.Table.Select(filter)[0]["IsValid"].ToString();
                maestrainfo.IsValid = valido == "1" ? true : false;

                return maestrainfo;
            }
            catch (Exception exc)
            {
                throw new Exception(exc.Message);
            }
        }

        /// <summary>
        /// Opens its own connection to the book database. When there are UUIDs, it creates the
        /// temporary table named after dtUUIDS on that connection and fills it, then runs the
        /// credit-note query for the year and month on the same connection. A local temporary table
        /// exists only in the session that created it, which is why the connection is passed by ref
        /// and closed only after the query. With no UUIDs, an empty table name is passed instead.
        /// Errors are rethrown prefixed with getNotasCredito.
        /// </summary>
        private DataTable getNotasCredito(int anio, int mes, DataTable dtUUIDS, CLS_gMaestraInfo.FieldNames FieldsgMaestra, CLS_gComprobanteInfo.FieldNames FieldsgComprobante)
        {
            SqlConnection DbConnection = new SqlConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK);
            DbConnection.Open();

            try
            {
                CLS_UtilImport UTILIMPORT = new CLS_UtilImport();

                //Definimos las columnas para la tabla temporal
                string[] columnsTemp = new string[]
                {
                    $"{FieldsComprobante.UUID} NVARCHAR(50)"
                };

                //Se organiza la información de los UUID para la consulta
                string tempUUIDS = string.Empty;
                if (dtUUIDS.Rows.Count > 0)
                {
                    UTILIMPORT.CreateTableTemp(dtUUIDS.TableName, columnsTemp, ref DbConnection);
                    UTILIMPORT.InsertDataTable(dtUUIDS, ref DbConnection);
                    tempUUIDS = dtUUIDS.TableName;
                }
                return m_gMaestraBAL.GetNCDtByUUIDs2(anio, mes, tempUUIDS, FieldsgMaestra, FieldsgComprobante, ref DbConnection);
            }
            catch (Exception exc)
            {
                throw new Exception($"getNotasCredito: {exc.Message}");
            }
            finally
            {
                // Closing here ends the session that owns the temporary table, after success or
                // failure alike.
                DbConnection.Close();
            }
        }

        /// <summary>
        /// Same temporary-table pattern for payment receipts, except that the table is created and
        /// filled even when dtUUIDS has no rows. The UUIDs passed in are only the version 3.3
        /// invoices collected by LoadCFDIs. Errors are rethrown prefixed with getPagos.
        /// </summary>
        private DataTable getPagos(DataTable dtUUIDS, CLS_gMaestraInfo.FieldNames FieldsgMaestra, CLS_Pago.FieldNames FieldsPago, CLS_DoctoRelacionado.FieldNames FieldsDocto, CLS_ComplementosPagosBAL _PagosBAL)
        {
            SqlConnection DbConnection = new SqlConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK);
            DbConnection.Open();

            try
            {
                CLS_UtilImport UTILIMPORT = new CLS_UtilImport();

                //Definimos las columnas para la tabla temporal
                string[] columnsTemp = new string[]
                {
                    $"{FieldsComprobante.UUID} NVARCHAR(50)"
                };

                //Se organiza la información de los UUID para la consulta
                UTILIMPORT.CreateTableTemp(dtUUIDS.TableName, columnsTemp, ref DbConnection);
                UTILIMPORT.InsertDataTable(dtUUIDS, ref DbConnection);
                return PagosBAL.GetPagosDtByUUIDs2(FieldsgMaestra, FieldsPago, FieldsDocto, dtUUIDS.TableName, ref DbConnection);
            }
            catch (Exception exc)
            {
                throw new Exception($"getPagos: {exc.Message}");
            }
            finally
            {
                DbConnection.Close();
            }
        }

        #region Diseñador

        private System.ComponentModel.IContainer components;
        internal DevExpress.XtraBars.Ribbon.RibbonPage RibbonPage1;
        private DevExpress.XtraEditors.SplitContainerControl splitContainerControl1;
        internal DevExpress.XtraGrid.GridControl ImportGrid2Control1;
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
        internal DevExpress.XtraEditors.ComboBoxEdit MonthComboBoxEdit;
        internal DevExpress.XtraEditors.LabelControl LabelControl2;
        internal DevExpress.XtraEditors.LabelControl LabelControl1;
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
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;

        /// <summary>
        /// Disposes the designer's component container before the base form cleanup.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer-built layout. The three level nodes attach the detail views by relation name,
        /// and those names must stay equal to the DataRelation names created in LoadCFDIs. Field
        /// names such as TotalPagado, Saldo and Pagado must match the computed columns. The main
        /// view is read-only and grouped on its four sort columns: origin, voucher type, payment
        /// method and currency. Load, FormClosing and Activated are wired to the xANC110010
        /// handlers. AnioSpinEdit starts at 0 until loadActualDate sets the year.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            DevExpress.XtraGrid.GridLevelNode gridLevelNode1 = new DevExpress.XtraGrid.GridLevelNode();
            DevExpress.XtraGrid.GridLevelNode gridLevelNode2 = new DevExpress.XtraGrid.GridLevelNode();
            DevExpress.XtraGrid.GridLevelNode gridLevelNode3 = new DevExpress.XtraGrid.GridLevelNode();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC260110));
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
            this.ExportarZalbenobarButtonItem});
            this.RibbonControl.LargeImages = this.Largeimage;
            this.RibbonControl.MaxItemId = 28;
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
            this.repositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style15;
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
            this.IsCancelledRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style15;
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
            this.IsValidRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style15;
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
            this.PolizaGeneradaRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style15;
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
            this.splitContainerControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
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
            // xANC260110
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1018, 578);
            this.DescripcionFormulario = "Este formulario obtiene los comprobantes con Pagos";
            this.FechaCreacionFormulario = new System.DateTime(2019, 5, 29, 0, 0, 0, 0);
            this.KeyPreview = true;
            this.Name = "xANC260110";
            this.ProgramadorAutor = "Ing. Carlos Ruiz Moreno";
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
