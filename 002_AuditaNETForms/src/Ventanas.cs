// Windows that AuditaNET's options and screens open and whose content stands nowhere in the repository,
// written from their callers: each holds the members its callers set and read. Where the callers show
// what the window does with them (a list to show, a value to give back), it does that; the others open
// as empty AuditaNET windows.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.WinForms;

namespace AuditaNET.Forms
{
    /// <summary>Shared layout of the small dialogs below: a grid or fields above, Aceptar/Cancelar below.</summary>
    internal static class DialogLayout
    {
        internal static GridControl AddGrid(Control parent)
        {
            GridControl grid = new GridControl() { Dock = DockStyle.Fill };
            grid.MainView = new GridView(grid);
            parent.Controls.Add(grid);
            // in front of the ribbon window's client panel, which fills the same space
            grid.BringToFront();
            return grid;
        }

        internal static void AddButtons(Form form, bool withCancel, DialogResult acceptResult = DialogResult.OK)
        {
            Panel buttons = new Panel() { Dock = DockStyle.Bottom, Height = 32 };
            SimpleButton accept = new SimpleButton() { Text = "Aceptar", DialogResult = acceptResult, Dock = DockStyle.Right };
            buttons.Controls.Add(accept);
            form.AcceptButton = accept;
            if (withCancel)
            {
                SimpleButton cancel = new SimpleButton() { Text = "Cancelar", DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };
                buttons.Controls.Add(cancel);
                form.CancelButton = cancel;
            }
            form.Controls.Add(buttons);
        }

        internal static T AddField<T>(Control parent, string caption, T editor) where T : Control
        {
            Panel row = new Panel() { Dock = DockStyle.Top, Height = 26 };
            editor.Dock = DockStyle.Fill;
            row.Controls.Add(editor);
            row.Controls.Add(new Label() { Text = caption, Dock = DockStyle.Left, Width = 130 });
            parent.Controls.Add(row);
            row.BringToFront();
            return editor;
        }
    }

    /// <summary>RFC selection of the SAT import by RFC (ANCB): the clients' or suppliers' RFCs chosen, comma separated.</summary>
    public class xANC250010 : eBookGeneralRibbonForm
    {
        public enum SatelliteType { Guardata, AuditaNET }
        public SatelliteType CurrentSatellite { get; set; }
        /// <summary>"Clientes" or "Proveedores".</summary>
        public string SourceType { get; set; }
        public string CurrentRFCs { get; set; }
    }

    /// <summary>Report format of a SAT classification (the classifications window).</summary>
    public class xANC310010 : eBookGeneralRibbonForm
    {
        public List<LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_AgrupacionesInfo> AgrupacionInfo { get; set; }
    }

    /// <summary>A report button of a classification: the report chosen from the list and the button's caption.</summary>
    public class xANC330010 : XtraForm
    {
        public DataTable dtReports { get; set; }
        public decimal ReportId { get; set; }
        public LookUpEdit ReportLookUpEdit;
        public TextEdit ButtonNameTextEdit;

        public xANC330010()
        {
            Text = "Reporte";
            Width = 420;
            Height = 140;
            StartPosition = FormStartPosition.CenterParent;
            ButtonNameTextEdit = DialogLayout.AddField(this, "Nombre del botón", new TextEdit());
            ReportLookUpEdit = DialogLayout.AddField(this, "Reporte", new LookUpEdit());
            DialogLayout.AddButtons(this, true);
            Load += (s, e) =>
            {
                if (dtReports != null && dtReports.Columns.Count > 0)
                {
                    ReportLookUpEdit.Properties.DataSource = dtReports;
                    ReportLookUpEdit.Properties.ValueMember = dtReports.Columns[0].ColumnName;
                    ReportLookUpEdit.Properties.DisplayMember = dtReports.Columns[dtReports.Columns.Count > 1 ? 1 : 0].ColumnName;
                }
                if (ReportId != 0)
                {
                    ReportLookUpEdit.EditValue = ReportId;
                }
            };
        }
    }

    /// <summary>Grouping of the CFDI selected in the CFDI windows (their grouping button): opens with the selection.</summary>
    public class xANC140010 : eBookGeneralRibbonForm
    {
        public List<CLS_gMaestraInfo> gMaestraInfoList { get; set; }
        public xANC110012.GeneralSettings CurrentSettings { get; set; }
        public xANC110010_MISATIX.GeneralSettings CurrentSettings_Misatix { get; set; }
    }

    /// <summary>
    /// Monitor of the SAT web-service requests (ANCN): the monitor xANC350011 (ANFB), which the option opens with the
    /// same members and under the same instance name; it lists the pending requests and verifies them with the SAT.
    /// </summary>
    public class xANC350010 : AuditaNET.Forms.SATWSProcess.xANC350011
    {
    }

    /// <summary>ANCV.</summary>
    public class xANC410010 : eBookGeneralRibbonForm
    {
    }

    /// <summary>Multi-company monitor of the SAT web-service requests (ANCZ).</summary>
    public class xANC450010 : eBookGeneralRibbonForm
    {
        public bool LoadByUser { get; set; }
        public bool AutoStart { get; set; }
        public int BusquedaCancelado { get; set; }
    }

    /// <summary>Configuration of the requests' monitor (ANRF).</summary>
    public class xANC460010 : eBookGeneralRibbonForm
    {
    }

    /// <summary>
    /// Metadata against downloaded CFDI (ANDJ, ANRK), also for one user request's dates: the SAT's metadata counted day
    /// by day beside the CFDI downloaded (CLS_MetadatosSAT_BAL.GetListDiariobyFechas), on the project's database when
    /// its caller names a project. Without dates from its caller it shows the current month; a user request's dates
    /// stay as given.
    /// </summary>
    public class xANC510010 : eBookGeneralRibbonForm
    {
        public DateTime FechaInicial { get; set; }
        public DateTime FechaFinal { get; set; }
        public bool isSolicitudUsuario { get; set; }
        public int idProject { get; set; }

        private readonly GridControl grid;

        public xANC510010()
        {
            Text = "Análisis Metadatos vs Descargados";
            DateEdit inicial = DialogLayout.AddField(this, "Fecha inicial", new DateEdit());
            DateEdit final = DialogLayout.AddField(this, "Fecha final", new DateEdit());
            SimpleButton consultar = new SimpleButton() { Text = "Consultar", Dock = DockStyle.Top };
            Controls.Add(consultar);
            consultar.BringToFront();
            grid = DialogLayout.AddGrid(this);
            grid.BringToFront();
            consultar.Click += (s, e) =>
            {
                FechaInicial = inicial.DateTime;
                FechaFinal = final.DateTime;
                Consultar();
            };
            Load += (s, e) =>
            {
                if (FechaInicial == DateTime.MinValue)
                    FechaInicial = new DateTime(DateTime.Today.Year, DateTime.Today.Month, 1);
                if (FechaFinal == DateTime.MinValue)
                    FechaFinal = DateTime.Today;
                inicial.EditValue = FechaInicial;
                final.EditValue = FechaFinal;
                inicial.Enabled = final.Enabled = consultar.Enabled = !isSolicitudUsuario;
                Consultar();
            };
        }

        private void Consultar()
        {
            try
            {
                string connection = idProject > 0 ? SATProcessCore.BusinessLayer.SATWSProcess.CLS_Solicitud_BAL.getConneccion(idProject) : GLOBAL.CONFIG.SystemConnectionString;
                grid.DataSource = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_MetadatosSAT_BAL(connection).GetListDiariobyFechas(FechaInicial, FechaFinal,
                    connection, new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack(), SATProcessCore.EntityObjects.Enums.Search.FindBy.Both);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
    }

    /// <summary>FenreVik (ANDZ).</summary>
    public class xANC520010 : eBookGeneralRibbonForm
    {
    }

    /// <summary>Report of the SAT documents of a date range, over the rows its caller hands on.</summary>
    public class xANC580010 : eBookGeneralRibbonForm
    {
        public DateTime DateStart { get; set; }
        public DateTime DateEnd { get; set; }
        public DataTable Datos { get; set; }

        public xANC580010()
        {
            GridControl grid = DialogLayout.AddGrid(this);
            Load += (s, e) =>
            {
                Text = string.Format("{0:d} - {1:d}", DateStart, DateEnd);
                grid.DataSource = Datos;
            };
        }
    }

    /// <summary>
    /// The SAT web-service requests of one internal id (the user request a request window split into several), with
    /// their date range: those its caller counted, from the project's database in multi-company mode.
    /// </summary>
    public class xANC700011 : eBookGeneralRibbonForm
    {
        public string idGenerico { get; set; }
        public DateTime fechaInicial { get; set; }
        public DateTime fechaFinal { get; set; }
        public int idProject { get; set; }

        public xANC700011()
        {
            GridControl grid = DialogLayout.AddGrid(this);
            Load += (s, e) =>
            {
                Text = string.Format("{0}: {1:d} - {2:d}", idGenerico, fechaInicial, fechaFinal);
                try
                {
                    var requests = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_Solicitud_BAL(
                        idProject > 0 ? LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_Solicitud_BAL.getConneccion(idProject) : string.Empty);
                    grid.DataSource = requests.GetSolicitudesSATByIdInterno(idGenerico);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("xANC700011_Load: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            };
        }
    }

    /// <summary>Cancellation check of the SAT web service (ANBQWS).</summary>
    public class xANC770010 : eBookGeneralRibbonForm
    {
        public bool IsAuto { get; set; }
        public int Emitidos { get; set; }
        public int Recibidos { get; set; }
        public short MesesAtras { get; set; }
        public short DivisionMes { get; set; }
    }

    /// <summary>Result of a global reconciliation: the vouchers it handed back, whether it completed, and its message.</summary>
    public class xANP200010 : eBookGeneralRibbonForm
    {
        public DataTable dtComprobantes { get; set; }
        public bool Complete { get; set; }
        public string Mensaje { get; set; }

        public xANP200010()
        {
            GridControl grid = DialogLayout.AddGrid(this);
            Label message = new Label() { Dock = DockStyle.Top, Height = 40 };
            Controls.Add(message);
            Load += (s, e) =>
            {
                message.Text = Mensaje;
                grid.DataSource = dtComprobantes;
            };
        }
    }

    /// <summary>Import results (ANBK).</summary>
    public class xANR130010 : eBookGeneralRibbonForm
    {
    }

    /// <summary>ANDI.</summary>
    public class xANU100011 : eBookGeneralRibbonForm
    {
    }
}

namespace AuditaNET.Forms.Paper
{
    /// <summary>Paper's configuration (CANBG).</summary>
    public class xANP100011 : eBookGeneralRibbonForm
    {
    }

    /// <summary>Paper's reports (CANBH).</summary>
    public class xANP100012 : eBookGeneralRibbonForm
    {
    }

    /// <summary>CANBR.</summary>
    public class xANP100022 : eBookGeneralRibbonForm
    {
    }

    /// <summary>Summary of a Paper import: documents read, errors, and the rows registered.</summary>
    public class xANP100023 : XtraForm
    {
        public TextEdit textEditTotal;
        public TextEdit textEditErrores;
        public GridControl gridControl1;

        public xANP100023()
        {
            Text = "Resumen";
            Width = 640;
            Height = 420;
            StartPosition = FormStartPosition.CenterParent;
            gridControl1 = DialogLayout.AddGrid(this);
            textEditErrores = DialogLayout.AddField(this, "Errores", new TextEdit());
            textEditTotal = DialogLayout.AddField(this, "Total", new TextEdit());
            textEditErrores.Properties.ReadOnly = true;
            textEditTotal.Properties.ReadOnly = true;
            DialogLayout.AddButtons(this, false);
        }
    }

    /// <summary>CANBS.</summary>
    public class xANP100024 : eBookGeneralRibbonForm
    {
    }

    /// <summary>Summary of the payments of a Paper check: one row per document, month and definition, beside the full rows.</summary>
    public class xANP100027 : eBookGeneralRibbonForm
    {
        public DevExpress.XtraSplashScreen.SplashScreenManager SP { get; set; }
        public DataTable DtAux1 { get; set; }
        public DataTable DtPrin { get; set; }

        public xANP100027()
        {
            GridControl grid = DialogLayout.AddGrid(this);
            Load += (s, e) => grid.DataSource = DtPrin;
        }
    }

    /// <summary>ANDK.</summary>
    public class xANP100030 : eBookGeneralRibbonForm
    {
    }

    /// <summary>ANDL.</summary>
    public class xANP100032 : eBookGeneralRibbonForm
    {
    }

    /// <summary>ANDO.</summary>
    public class xANP100034 : eBookGeneralRibbonForm
    {
    }

    /// <summary>A supplier added to Paper's directory (from xANP100036).</summary>
    public class xANP100037 : eBookGeneralRibbonForm
    {
    }

    /// <summary>ANDQ.</summary>
    public class xANP100038 : eBookGeneralRibbonForm
    {
    }
}

namespace AuditaNET.Forms.SATWSProcess
{
    /// <summary>Quantities of the SAT web-service requests.</summary>
    public class xANC420010 : eBookGeneralRibbonForm
    {
    }

    /// <summary>The earlier requests whose dates a new SAT web-service request overlaps: issued (Tipo 0) or received (1).</summary>
    public class xANC440010 : eBookGeneralRibbonForm
    {
        public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo SolicitudInfo { get; set; }
        public int Tipo { get; set; }
    }

    /// <summary>Configuration of the SAT viewers' download (from the viewer of issued and received CFDI).</summary>
    public class xANC460011 : eBookGeneralRibbonForm
    {
    }

    /// <summary>Search of missing documents on the SAT portal (ANEC).</summary>
    public class xANC560010 : eBookGeneralRibbonForm
    {
        public bool IsAuto { get; set; }
    }

    /// <summary>The companies' settings that xANC990010 opens (its "Configurar Empresas").</summary>
    public class xANC980010 : eBookGeneralRibbonForm
    {
    }

    /// <summary>The sending settings that xANC990010 opens (its "Configurar Envío").</summary>
    public class xANC980011 : eBookGeneralRibbonForm
    {
    }
}

namespace AuditaNET.Forms.ERP
{
    /// <summary>ANDW.</summary>
    public class xERP100010 : eBookGeneralRibbonForm
    {
    }

    /// <summary>
    /// Payment complements (ANDD): the payments of the SAT CFDI of clients (Tipo C) or suppliers (P), by payment date,
    /// from the dates chosen (this month when it opens), as the payments window xANC660010 queries them.
    /// </summary>
    public class xERP130010 : eBookGeneralRibbonForm
    {
        public string Tipo { get; set; }
        public bool isAuto { get; set; }
        private readonly GridControl PagosGridControl;
        private readonly DateEdit FechaInicialDateEdit;
        private readonly DateEdit FechaFinalDateEdit;

        public xERP130010()
        {
            PagosGridControl = DialogLayout.AddGrid(this);
            Panel filters = new Panel() { Dock = DockStyle.Top, Height = 52 };
            FechaFinalDateEdit = DialogLayout.AddField(filters, "Fecha final", new DateEdit());
            FechaInicialDateEdit = DialogLayout.AddField(filters, "Fecha inicial", new DateEdit());
            SimpleButton search = new SimpleButton() { Text = "Buscar", Dock = DockStyle.Right };
            search.Click += (s, e) => LoadData();
            filters.Controls.Add(search);
            Controls.Add(filters);
            // below the ribbon, above the grid
            Controls.SetChildIndex(filters, 1);
            Load += (s, e) =>
            {
                Text = Tipo == "C" ? "Complementos de pago de clientes" : "Complementos de pago de proveedores";
                FechaInicialDateEdit.DateTime = new DateTime(DateTime.Today.Year, DateTime.Today.Month, 1);
                FechaFinalDateEdit.DateTime = DateTime.Today;
                LoadData();
            };
        }

        private void LoadData()
        {
            try
            {
                PagosGridControl.DataSource = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ComplementosPagosSATBAL()
                    .GetPagos(FechaInicialDateEdit.DateTime, FechaFinalDateEdit.DateTime, true, Tipo == "C" ? "Clientes" : "Proveedores");
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("LoadData: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }

    /// <summary>Report of the payment complements (ANFF): the payments of xERP130010, C for clients, P for suppliers, with automatic reconciliation.</summary>
    public class xERP130011 : xERP130010
    {
        public bool AutoConciliacion { get; set; }
    }

    /// <summary>Values typed one per line (RFCs of a filter); gives them back in RFCList.</summary>
    public class xERP160010 : XtraForm
    {
        public string[] RFCList { get; set; }
        public string Title { get => Text; set => Text = value; }
        private readonly MemoEdit ValuesMemoEdit = new MemoEdit() { Dock = DockStyle.Fill };

        public xERP160010()
        {
            Width = 360;
            Height = 320;
            StartPosition = FormStartPosition.CenterParent;
            Controls.Add(ValuesMemoEdit);
            DialogLayout.AddButtons(this, true);
            Load += (s, e) => ValuesMemoEdit.Text = RFCList == null ? string.Empty : string.Join(Environment.NewLine, RFCList);
            FormClosing += (s, e) =>
            {
                if (DialogResult == DialogResult.OK)
                {
                    RFCList = ValuesMemoEdit.Text.Split(new[] { '\r', '\n', ',' }, StringSplitOptions.RemoveEmptyEntries)
                        .Select(v => v.Trim()).Where(v => v.Length > 0).ToArray();
                }
            };
        }
    }

    /// <summary>Link of a supplier's payment (from the manual reconciliation): found by RFC, document number and payment date.</summary>
    public class xERP180010 : eBookGeneralRibbonForm
    {
        public string Origen { get; set; }
        public string RFC { get; set; }
        public string NoDocumento { get; set; }
        public string FPago { get; set; }
        public bool AutoFind { get; set; }
    }

    /// <summary>The reason of a forced reconciliation; Aceptar answers Yes.</summary>
    public class xERP190010 : XtraForm
    {
        private readonly MemoEdit ReasonMemoEdit = new MemoEdit() { Dock = DockStyle.Fill };
        public string descripcion { get { return ReasonMemoEdit.Text; } }

        public xERP190010()
        {
            Text = "Motivo";
            Width = 360;
            Height = 200;
            StartPosition = FormStartPosition.CenterParent;
            Controls.Add(ReasonMemoEdit);
            DialogLayout.AddButtons(this, true, DialogResult.Yes);
        }
    }

    /// <summary>History of a reconciliation: the tables of the data set its caller hands on.</summary>
    public class xERP200010 : eBookGeneralRibbonForm
    {
        public DataSet dsGeneral { get; set; }

        public xERP200010()
        {
            GridControl grid = DialogLayout.AddGrid(this);
            Load += (s, e) =>
            {
                if (dsGeneral != null && dsGeneral.Tables.Count > 0)
                {
                    grid.DataSource = dsGeneral.Tables[0];
                }
            };
        }
    }

    /// <summary>
    /// Import of the ERP's payments (ANRD), run without showing the window: the program's CLS_ImportarPagosERP, whose
    /// loadimport, Multiempresa and IsAutomatic are the members its caller uses, under the name its caller gives it.
    /// </summary>
    internal class xERP210010 : AuditaNET.Classes.CLS_ImportarPagosERP
    {
    }

    /// <summary>ANFK.</summary>
    public class xERP220010 : eBookGeneralRibbonForm
    {
    }
}

namespace AuditaNET.Forms.Articulo69
{
    /// <summary>A company's branch, added or changed: its fields, given back as nRow (null when cancelled).</summary>
    public class xANP200115 : XtraForm
    {
        public TextEdit TextEditID;
        public TextEdit textEditEmpresa;
        public TextEdit textEditIDSucursal;
        private readonly TextEdit SucursalTextEdit;
        private readonly TextEdit ProyectoTextEdit;
        private readonly TextEdit DivisionTextEdit;
        public DataRow nRow;
        public int ID_Empresa_Actual { get; set; }
        public int ID_Sucursal_Actual { get; set; }
        public string Sucursal_Actual { get; set; }
        public string Proyecto_Actual { get; set; }
        public string Division_Actual { get; set; }

        public xANP200115()
        {
            Width = 420;
            Height = 230;
            StartPosition = FormStartPosition.CenterParent;
            DivisionTextEdit = DialogLayout.AddField(this, "División", new TextEdit());
            ProyectoTextEdit = DialogLayout.AddField(this, "Proyecto", new TextEdit());
            SucursalTextEdit = DialogLayout.AddField(this, "Sucursal", new TextEdit());
            textEditIDSucursal = DialogLayout.AddField(this, "Id sucursal", new TextEdit());
            textEditEmpresa = DialogLayout.AddField(this, "Empresa", new TextEdit());
            TextEditID = DialogLayout.AddField(this, "Id empresa", new TextEdit());
            TextEditID.Properties.ReadOnly = true;
            textEditEmpresa.Properties.ReadOnly = true;
            DialogLayout.AddButtons(this, true);
            Load += (s, e) =>
            {
                if (ID_Empresa_Actual != 0)
                {
                    TextEditID.Text = ID_Empresa_Actual.ToString();
                    textEditIDSucursal.Text = ID_Sucursal_Actual.ToString();
                    SucursalTextEdit.Text = Sucursal_Actual;
                    ProyectoTextEdit.Text = Proyecto_Actual;
                    DivisionTextEdit.Text = Division_Actual;
                }
            };
            FormClosing += (s, e) =>
            {
                if (DialogResult != DialogResult.OK)
                {
                    return;
                }
                DataTable row = new DataTable();
                row.Columns.Add("ID_Empresa", typeof(int));
                row.Columns.Add("ID_Sucursal", typeof(int));
                row.Columns.Add("Sucursal");
                row.Columns.Add("Proyecto");
                row.Columns.Add("Division");
                nRow = row.Rows.Add(Convert.ToInt32(TextEditID.Text), Convert.ToInt32(textEditIDSucursal.Text), SucursalTextEdit.Text, ProyectoTextEdit.Text, DivisionTextEdit.Text);
            };
        }
    }
}

namespace AuditaNET.Forms.Articulo69.Digitalizador
{
    /// <summary>A document of the Article 69 digitizer for one RFC.</summary>
    public class xAND110010 : eBookGeneralRibbonForm
    {
        public int DocId { get; set; }
        public int BookId { get; set; }
        public string Articulo { get; set; }
        public string RFC { get; set; }
    }
}

namespace AuditaNET.Forms.Grupos
{
    /// <summary>Grouping of the CFDI selected in a viewer, for the month and year processed.</summary>
    public class xANC300010 : eBookGeneralRibbonForm
    {
        public xANC110012.SatelliteType CurrentSatellite { get; set; }
        public xANC110012.GeneralSettings CurrentSettings { get; set; }
        public xANC110010_MISATIX.SatelliteType CurrentSatellite_Misatix { get; set; }
        public xANC110010_MISATIX.GeneralSettings CurrentSettings_Misatix { get; set; }
        public List<LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo> gMaestraList { get; set; }
        public int MesProceso { get; set; }
        public int AnioProceso { get; set; }
        public string Origen { get; set; }
        public string TipoComprobante { get; set; }
        public LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_AgrupacionesInfo AgrupacionInfo { get; set; }
    }
}

namespace AuditaNET.Forms.Talvatec
{
    /// <summary>A SAT web-service request of the Talvatec screens, for AuditaNET's or Guardata's data.</summary>
    public class xANC730010 : eBookGeneralRibbonForm
    {
        public enum SatelliteType { Guardata, AuditaNET }
        public SatelliteType CurrentSatellite { get; set; }
    }
}

namespace AuditaNET.Forms.Graficas
{
    /// <summary>ANCY.</summary>
    public class xANR150010 : eBookGeneralRibbonForm
    {
    }
}

namespace AuditaNET.Forms.Clasificaciones
{
    /// <summary>
    /// Deleting a classification that still has invoices (the classifications window): Yes releases its invoices,
    /// then the classification is deleted.
    /// </summary>
    public class xANC340010 : XtraForm
    {
        public LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_AgrupacionesInfo AgrupacionInfo { get; set; }

        public xANC340010()
        {
            Text = "Eliminar agrupación";
            Width = 420;
            Height = 120;
            StartPosition = FormStartPosition.CenterParent;
            Label message = new Label() { Dock = DockStyle.Fill, TextAlign = System.Drawing.ContentAlignment.MiddleCenter };
            Controls.Add(message);
            DialogLayout.AddButtons(this, true, DialogResult.Yes);
            Load += (s, e) => message.Text = string.Format("La agrupación {0} tiene comprobantes asignados. ¿Liberarlos y eliminarla?", AgrupacionInfo?.Nombre);
        }
    }
}
