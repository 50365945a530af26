using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace AuditaNET.Forms.SATProcess
{
    /// <summary>
    /// Manual import of the XML files of a folder (ANRI): shows the folder and how many XML it holds, and imports them
    /// through CLS_ImportarCFDISATv2 with the caller's request (its catalogue options, overwrite and keep files) on a
    /// background worker, its progress read by a timer, when the user starts it or at once when AutoStart is set.
    /// </summary>
    public class xANC710010 : eBookGeneralRibbonForm
    {
        #region Propiedades
        public string Path { get; set; }
        public CLS_SolicitudInfo solicitud { get; set; }
        public bool AutoStart { get; set; }
        #endregion

        #region Variables Globales
        private CLS_ImportarCFDISATv2 ImportBAL;
        private string MssgImport = string.Empty;
        private int NoXMLs = 0;
        private bool Processing = false;
        private readonly System.Windows.Forms.Timer ImportTimer = new System.Windows.Forms.Timer();
        private readonly BackgroundWorker ImportBackgroundWorker = new BackgroundWorker();
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.BarButtonItem ImportarBarButtonItem;
        private DevExpress.XtraEditors.LabelControl RutaLabelControl;
        private DevExpress.XtraEditors.LabelControl ArchivosLabelControl;
        private DevExpress.XtraEditors.ProgressBarControl ImportProgressBarControl;
        private DevExpress.XtraEditors.LabelControl ResultadoLabelControl;
        #endregion

        #region Constructor
        public xANC710010()
        {
            InitializeComponent();
        }
        #endregion

        #region Eventos
        private void xANC710010_Load(object sender, EventArgs e)
        {
            try
            {
                ImportTimer.Interval = 100;
                ImportTimer.Tick += ImportTimer_Tick;
                ImportBackgroundWorker.DoWork += ImportBackgroundWorker_DoWork;
                ImportBackgroundWorker.RunWorkerCompleted += ImportBackgroundWorker_RunWorkerCompleted;

                RutaLabelControl.Text = string.Format("Ruta : {0}", Path);
                NoXMLs = Directory.Exists(Path) ? new DirectoryInfo(Path).GetFiles("*.xml").Length : 0;
                if (NoXMLs > 0)
                {
                    ArchivosLabelControl.Text = string.Format("Se Encontraron: {0} XML ", NoXMLs);
                }
                else
                {
                    ArchivosLabelControl.Text = "No se encontraron archivos XML";
                }
                if (AutoStart)
                {
                    BeginInvoke(new MethodInvoker(Execute_Importacion));
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("xANC710010_Load: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        private void ImportarBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            Execute_Importacion();
        }

        private void ImportBackgroundWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                e.Result = ImportBAL.StartImport();
            }
            catch (Exception ex)
            {
                e.Result = ex.Message;
            }
        }

        private void ImportBackgroundWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            ImportTimer.Stop();
            Processing = false;
            SetProgramMessage(string.Empty);
            MssgImport = e.Error != null ? e.Error.Message : Convert.ToString(e.Result);
            if (string.IsNullOrEmpty(MssgImport))
            {
                ImportProgressBarControl.Position = 100;
                ResultadoLabelControl.Text = string.Format("Importación terminada: {0} XML", NoXMLs);
            }
            else
            {
                ResultadoLabelControl.Text = string.Format("El proceso termino con errores: {0}", MssgImport);
            }
            if (!AutoStart)
            {
                MessageBox.Show(ResultadoLabelControl.Text, "Información", MessageBoxButtons.OK, string.IsNullOrEmpty(MssgImport) ? MessageBoxIcon.Asterisk : MessageBoxIcon.Exclamation);
            }
            Close();
        }

        private void ImportTimer_Tick(object sender, EventArgs e)
        {
            try
            {
                ImportProgressBarControl.Position = ImportBAL.Message.Progress;
                ResultadoLabelControl.Text = ImportBAL.Message.Content;
                SetProgramMessage(ImportBAL.Message.Title);
                if (ImportBAL.Message.Progress == 100)
                {
                    ImportTimer.Stop();
                }
            }
            catch
            {
            }
        }

        private void xANC710010_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (Processing)
            {
                MessageBox.Show("El proceso de importación está ejecutándose, no puede cerrarlo en este momento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                e.Cancel = true;
            }
        }
        #endregion

        #region Metodos
        /// <summary>
        /// Imports the folder's XML with the caller's request; an empty folder is answered in the window (and the
        /// window closes when it started by itself).
        /// </summary>
        private void Execute_Importacion()
        {
            if (Processing)
                return;
            if (NoXMLs == 0)
            {
                if (AutoStart)
                    Close();
                else
                    MessageBox.Show("No se encontraron archivos XML", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return;
            }
            Processing = true;
            ImportarBarButtonItem.Enabled = false;
            ResultadoLabelControl.Text = "Importando...";
            ImportBAL = new CLS_ImportarCFDISATv2("");
            ImportBAL.PathXMLs = Path;
            ImportBAL.ProgressImport = 0;
            ImportBAL.WSSolicitudInfo = solicitud ?? new CLS_SolicitudInfo();
            ImportTimer.Start();
            ImportBackgroundWorker.RunWorkerAsync();
        }

        private void InitializeComponent()
        {
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ImportarBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.RutaLabelControl = new DevExpress.XtraEditors.LabelControl();
            this.ArchivosLabelControl = new DevExpress.XtraEditors.LabelControl();
            this.ImportProgressBarControl = new DevExpress.XtraEditors.ProgressBarControl();
            this.ResultadoLabelControl = new DevExpress.XtraEditors.LabelControl();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ImportarBarButtonItem});
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Herramientas";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.ImportarBarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Importar";
            // 
            // ImportarBarButtonItem
            // 
            this.ImportarBarButtonItem.Caption = "Importación";
            this.ImportarBarButtonItem.Name = "ImportarBarButtonItem";
            this.ImportarBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ImportarBarButtonItem_ItemClick);
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.ResultadoLabelControl);
            this.ClientPanel.Controls.Add(this.ImportProgressBarControl);
            this.ClientPanel.Controls.Add(this.ArchivosLabelControl);
            this.ClientPanel.Controls.Add(this.RutaLabelControl);
            // 
            // RutaLabelControl
            // 
            this.RutaLabelControl.Location = new System.Drawing.Point(12, 12);
            this.RutaLabelControl.Name = "RutaLabelControl";
            this.RutaLabelControl.Size = new System.Drawing.Size(740, 13);
            // 
            // ArchivosLabelControl
            // 
            this.ArchivosLabelControl.Location = new System.Drawing.Point(12, 36);
            this.ArchivosLabelControl.Name = "ArchivosLabelControl";
            this.ArchivosLabelControl.Size = new System.Drawing.Size(740, 13);
            // 
            // ImportProgressBarControl
            // 
            this.ImportProgressBarControl.Location = new System.Drawing.Point(12, 60);
            this.ImportProgressBarControl.Name = "ImportProgressBarControl";
            this.ImportProgressBarControl.Size = new System.Drawing.Size(740, 18);
            // 
            // ResultadoLabelControl
            // 
            this.ResultadoLabelControl.Location = new System.Drawing.Point(12, 88);
            this.ResultadoLabelControl.Name = "ResultadoLabelControl";
            this.ResultadoLabelControl.Size = new System.Drawing.Size(740, 13);
            // 
            // xANC710010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.ClientSize = new System.Drawing.Size(780, 295);
            this.Name = "xANC710010";
            this.Text = "Importación manual de XML";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.xANC710010_FormClosing);
            this.Load += new System.EventHandler(this.xANC710010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
