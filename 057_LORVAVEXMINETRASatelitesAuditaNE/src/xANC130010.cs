#region USINGS
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Process;
using SATProcessCore.EntityObjects.Procesos;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.Controls;

#endregion

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms.Forms.VisoresSAT
{
    public class xANC130010 : eBookGeneralRibbonForm

    {
        public int EjercicioMinYear { get; set; }
        /// <summary>
        /// Set only by the "SESION" callback and passed to every sync start, so the first click
        /// always sends false.
        /// </summary>
        bool SessionStarted;
        CTRL_LoadingSplash splash;

        CLS_LorvavexProcess_Info SyncVisoresProcess;
        /// <summary>
        /// This instance is replaced in Load by one built from the process descriptor, and only
        /// that one is subscribed to callbacks.
        /// </summary>
        CLS_RPTVisor_BAL RPTVisorBAL = new CLS_RPTVisor_BAL();

        private IContainer components;
        private TableLayoutPanel tableLayoutPanel1;
        private ComboBox EjerciciosComboBox;
        private Button SyncVisoresButton;
        private BackgroundWorker backgroundWorker1;
        private FlowLayoutPanel flowLayoutPanel1;
        
        public xANC130010()
        {
            InitializeComponent();
        }
        void LoadEjercicios()
        {
            EjerciciosComboBox.Items.Add("Todos");
            int ejMinAux = EjercicioMinYear == 0 ? 2022 : EjercicioMinYear;

            for (int i = ejMinAux; i <= DateTime.Now.Year; i++)
            {
                EjerciciosComboBox.Items.Add(i);
            }

            EjerciciosComboBox.SelectedIndex = 0;
        }

        private CLS_LorvavexProcess_Info GetProcess()
        {
            // A new GUID on each call gives each form its own PROCESSID.
            Guid processId = Guid.NewGuid();

            return new CLS_LorvavexProcess_Info()
            {
                Id = 1,
                PROCESSID = processId.ToString(),
                MODULE = "AUDITANET",
                NAME = "SYNC_VISORES_SAT",
                DESCRIPTION = "Descargar Visores SAT del regimen simplificado de confianza",
                ISAUTO = false,
                SERVER0 = false,
                FORM = true,
                SERVER0IP = "localhost",
                SERVER0PORT = 3578
            };
        }

        void General_OnCallback(object sender, CLS_BackgroundResponseInfo e)
        {
            try
            {
                // Step codes not listed here are ignored.
                switch (e.StepCustom)
                {
                    case "SHOWLOADING":
                        {
                            // While the splash is shown, the click handler returns at once.
                            bEnableEvents = false;

                            splash.Show(e.MssgGral, e.MssgDet);
                            break;
                        }
                    case "HIDELOADING":
                        {
                            bEnableEvents = true;
                            splash.Hide();
                            break;
                        }
                    case "SESION":
                        {
                            SessionStarted = e.BoolValue;
                            SyncVisoresButton.Enabled = true;
                            break;
                        }
                    case "EXIT":
                        {
                            bEnableEvents = true;
                            Close();
                            break;
                        }
                    case "SHOWMSSG":
                        {
                            MessageBox.Show(e.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            break;
                        }
                    case "SHOWERROR":
                        {
                            SyncVisoresButton.Enabled = true;
                            MessageBox.Show(e.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

        }

        #region FORM EVENTS

        private void xANC130010_Load(object sender, EventArgs e)
        {
            // The splash is created before the callback is attached, so a SHOWLOADING step always
            // has a splash to show.
            splash = new CTRL_LoadingSplash(this);
            SyncVisoresProcess = GetProcess();
            RPTVisorBAL = new CLS_RPTVisor_BAL(SyncVisoresProcess, "");
            RPTVisorBAL.OnCallback += General_OnCallback;
            FormNameBarStaticItem.Caption = Name;

            LoadEjercicios();
        }

        private void SyncVisoresButton_Click(object sender, EventArgs e)
        {
            // This guard drops clicks while the splash is up; finally turns events back on even
            // when the start fails.
            if (!bEnableEvents) return;
            bEnableEvents = false;

            try
            {
                int ejAux = 0;
                RPTVisorBAL.SetIsAuto(false);
                RPTVisorBAL.SetWithForm(true);
                RPTVisorBAL.SetWithServer0(false);

                if (EjerciciosComboBox.Text != "Todos") { int.TryParse(EjerciciosComboBox.Text, out ejAux); }

                RPTVisorBAL.StartSyncVisoresSAT(ejAux, SessionStarted);

                // The button stays disabled until a SESION or SHOWERROR callback enables it again;
                // if StartSyncVisoresSAT throws, this line is skipped and the button stays
                // enabled.
                SyncVisoresButton.Enabled = false;
            }
            catch (Exception ex) { MessageBox.Show(ex.Message); }
            finally { bEnableEvents = true; }
        }

        #endregion

        private void xANC130010_FormClosing(object sender, FormClosingEventArgs e)
        {

        }

        protected override void Dispose(bool disposing)
        {
            // Disposes only the designer container; the splash and the callback subscription are
            // not released here.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(xANC130010));
            tableLayoutPanel1 = new TableLayoutPanel();
            SyncVisoresButton = new Button();
            EjerciciosComboBox = new ComboBox();
            backgroundWorker1 = new BackgroundWorker();
            flowLayoutPanel1 = new FlowLayoutPanel();
            ((ISupportInitialize)RibbonControl).BeginInit();
            ((ISupportInitialize)ClientPanel).BeginInit();
            ClientPanel.SuspendLayout();
            ((ISupportInitialize)GeneralSmallImageCollection).BeginInit();
            ((ISupportInitialize)RepositoryItemProgressBar1).BeginInit();
            tableLayoutPanel1.SuspendLayout();
            flowLayoutPanel1.SuspendLayout();
            SuspendLayout();

            RibbonControl.ApplicationButtonImageOptions.Image = (Image)resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image");
            RibbonControl.ExpandCollapseItem.Id = 0;
            RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            RibbonControl.SearchEditItem.EditWidth = 150;
            RibbonControl.SearchEditItem.Id = -5000;
            RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            RibbonControl.Size = new Size(376, 27);
            RibbonControl.Toolbar.ShowCustomizeItem = false;

            ClientPanel.Controls.Add(flowLayoutPanel1);
            ClientPanel.Location = new Point(0, 27);
            ClientPanel.Size = new Size(376, 86);

            GeneralSmallImageCollection.ImageStream = (DevExpress.Utils.ImageCollectionStreamer)resources.GetObject("GeneralSmallImageCollection.ImageStream");
            GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");

            tableLayoutPanel1.ColumnCount = 3;
            tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 15F));
            tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 70F));
            tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 15F));
            tableLayoutPanel1.Controls.Add(SyncVisoresButton, 1, 1);
            tableLayoutPanel1.Controls.Add(EjerciciosComboBox, 1, 0);
            tableLayoutPanel1.Location = new Point(3, 3);
            tableLayoutPanel1.Name = "tableLayoutPanel1";
            tableLayoutPanel1.RowCount = 2;
            tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 50F));
            tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 50F));
            tableLayoutPanel1.Size = new Size(367, 78);
            tableLayoutPanel1.TabIndex = 0;

            SyncVisoresButton.BackColor = Color.DarkSeaGreen;
            SyncVisoresButton.Font = new Font("Tahoma", 8.25F, FontStyle.Bold);
            SyncVisoresButton.Location = new Point(58, 42);
            SyncVisoresButton.Name = "SyncVisoresButton";
            SyncVisoresButton.Size = new Size(250, 33);
            SyncVisoresButton.TabIndex = 1;
            SyncVisoresButton.Text = "SINCRONIZAR";
            SyncVisoresButton.UseVisualStyleBackColor = false;
            SyncVisoresButton.Click += new EventHandler(SyncVisoresButton_Click);

            EjerciciosComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            EjerciciosComboBox.FormattingEnabled = true;
            EjerciciosComboBox.Location = new Point(58, 3);
            EjerciciosComboBox.Name = "EjerciciosComboBox";
            EjerciciosComboBox.Size = new Size(250, 21);
            EjerciciosComboBox.TabIndex = 0;

            flowLayoutPanel1.Controls.Add(tableLayoutPanel1);
            flowLayoutPanel1.Dock = DockStyle.Fill;
            flowLayoutPanel1.Location = new Point(0, 0);
            flowLayoutPanel1.Margin = new Padding(30);
            flowLayoutPanel1.Name = "flowLayoutPanel1";
            flowLayoutPanel1.Size = new Size(376, 86);
            flowLayoutPanel1.TabIndex = 1;

            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(376, 144);
            IconOptions.Icon = (Icon)resources.GetObject("xANC130010.IconOptions.Icon");
            MaximizeBox = false;
            Name = "xANC130010";
            Text = "Consulta de Visores del Regimen Simplificado";
            FormClosing += new FormClosingEventHandler(xANC130010_FormClosing);
            Load += new EventHandler(xANC130010_Load);

            ((ISupportInitialize)RibbonControl).EndInit();
            ((ISupportInitialize)ClientPanel).EndInit();
            ClientPanel.ResumeLayout(false);
            ((ISupportInitialize)GeneralSmallImageCollection).EndInit();
            ((ISupportInitialize)RepositoryItemProgressBar1).EndInit();
            tableLayoutPanel1.ResumeLayout(false);
            flowLayoutPanel1.ResumeLayout(false);
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
