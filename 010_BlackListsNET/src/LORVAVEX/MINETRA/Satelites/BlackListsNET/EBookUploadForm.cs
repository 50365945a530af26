/*
 * Lets the user pick a PDF file and enter a description, then saves them through the digitizer
 * business class along with ids, an RFC and an article type that the caller supplies. The caller
 * sets DocId, BookId, ArticleType and Rfc before showing the form. The browse button fills the
 * file box, and Save checks the inputs, builds the info record, calls Save and closes with
 * DialogResult.OK on success. Any failure is shown in a message box and leaves the form open for
 * another try.
 */
namespace LORVAVEX.MINETRA.Satelites.BlackListsNET
{
    public sealed class EBookUploadForm : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// These four values are only stored here and copied into the info record on save, so they
        /// must be set before the user presses Save.
        /// </summary>
        int docId;
        int bookId;
        Core.EntityObjects.CLS_Enums_Info.ArticleType articleType;
        string rfc;
        private System.ComponentModel.IContainer components;
        private DevExpress.XtraLayout.LayoutControl layoutControlMain;
        private DevExpress.XtraLayout.LayoutControlGroup layoutRoot;
        private DevExpress.XtraEditors.SimpleButton cancelButton;
        private DevExpress.XtraEditors.SimpleButton saveButton;
        private DevExpress.XtraEditors.ButtonEdit fileButtonEdit;
        private DevExpress.XtraEditors.TextEdit descriptionTextEdit;
        private DevExpress.XtraEditors.PanelControl imagePanel;
        private DevExpress.XtraLayout.LayoutControlItem imagePanelItem;
        private DevExpress.XtraLayout.LayoutControlItem descriptionItem;
        private DevExpress.XtraLayout.LayoutControlItem fileItem;
        private DevExpress.XtraLayout.LayoutControlItem saveItem;
        private DevExpress.XtraLayout.LayoutControlItem cancelItem;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem;
        private DevExpress.XtraEditors.LabelControl progressLabel;
        private DevExpress.XtraLayout.LayoutControlItem progressItem;

        public EBookUploadForm()
        {
            InitializeComponent();
        }

        public int DocId
        {
            get { return docId; }
            set { docId = value; }
        }

        public int BookId
        {
            get { return bookId; }
            set { bookId = value; }
        }

        public Core.EntityObjects.CLS_Enums_Info.ArticleType ArticleType
        {
            get { return articleType; }
            set { articleType = value; }
        }

        public string Rfc
        {
            get { return rfc; }
            set { rfc = value; }
        }

        private void Form_Load(object sender, System.EventArgs e)
        {
            // Copies the form's Name, which InitializeComponent sets, onto the name bar item.
            FormNameBarStaticItem.Name = this.Name;
        }

        /// <summary>
        /// Checks the file box first, then the description, and stops at the first empty one with a
        /// message. Only null or empty text fails, so text made of spaces passes.
        /// </summary>
        bool ValidateInput()
        {
            if (string.IsNullOrEmpty(fileButtonEdit.Text))
            {
                System.Windows.Forms.MessageBox.Show("Seleccione un archivo PDF.", "Información");
                return false;
            }

            if (string.IsNullOrEmpty(descriptionTextEdit.Text))
            {
                System.Windows.Forms.MessageBox.Show("Ingrese descripción del articulo.", "Información");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Returns the size rounded to two decimals, in MB above 1024 KB and in KB otherwise, or an
        /// empty string if the file is missing. The number is formatted with the current culture.
        /// </summary>
        string GetFileSize(string path)
        {
            System.IO.FileInfo fileInfo = new System.IO.FileInfo(path);

            if (fileInfo.Exists)
            {
                // The test uses integer division. For 1,048,576 bytes it gives 1024, which is not
                // greater than 1024, so the result is 1024 KB. For 1,572,864 bytes it gives 1536,
                // so the result is 1.5 MB.
                if ((fileInfo.Length / 1024) > 1024)
                {
                    return System.Math.Round(System.Convert.ToDecimal(fileInfo.Length) / 1024m / 1024m, 2).ToString() + " MB";
                }
                else
                {
                    return System.Math.Round(System.Convert.ToDecimal(fileInfo.Length) / 1024m, 2).ToString() + " KB";
                }
            }
            else
            {
                return string.Empty;
            }
        }

        private void SaveButton_Click(object sender, System.EventArgs e)
        {
            try
            {
                // bEnableEvents works as a guard. While it is false, further clicks do nothing, so
                // one save cannot start while another is still running.
                if (bEnableEvents)
                {
                    bEnableEvents = false;

                    this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                    if (ValidateInput())
                    {
                        this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                        this.progressLabel.Text = "Guardando Articulo";
                        this.progressLabel.ForeColor = System.Drawing.Color.Green;
                        // Lets the label and cursor repaint before the save call blocks the UI
                        // thread.
                        System.Windows.Forms.Application.DoEvents();

                        Core.BusinessLayer.Digitalizador.CLS_Digitalizador_BAL digitizer = new Core.BusinessLayer.Digitalizador.CLS_Digitalizador_BAL();
                        Core.EntityObjects.Digitalizador.CLS_Digitalizador_Info info = new Core.EntityObjects.Digitalizador.CLS_Digitalizador_Info();

                        string fileName = this.fileButtonEdit.Text;
                        // The file is checked again here because the path may have been typed by
                        // hand or removed after it was picked.
                        if ((new System.IO.FileInfo(fileName)).Exists)
                        {
                            try
                            {
                                info.BookId = BookId;
                                info.DocId = DocId;
                                info.Descripcion = descriptionTextEdit.Text.Trim();
                                info.FileFullName = fileName;
                                info.FileSizeDoc = GetFileSize(fileName);
                                info.RFC = Rfc;
                                info.FileName = System.IO.Path.GetFileNameWithoutExtension(fileName);
                                // TipoArticulo is true only for the Slider article type and false
                                // for every other value.
                                info.TipoArticulo = (ArticleType == Core.EntityObjects.CLS_Enums_Info.ArticleType.Slider) ? true : false;
                                info.FileType = System.IO.Path.GetExtension(fileName);

                                digitizer.Save(info);
                                progressLabel.Text = string.Empty;
                                System.Windows.Forms.MessageBox.Show("Documento guardado satisfactoriamente.", "Documento digitalizado", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);

                                // Setting DialogResult tells a caller using ShowDialog that the
                                // save succeeded. Cancel leaves the default result.
                                this.DialogResult = System.Windows.Forms.DialogResult.OK;
                                this.Close();
                            }
                            catch (System.Exception ex)
                            {
                                // A failed save leaves the form open with its inputs kept, so the
                                // user can retry.
                                System.Windows.Forms.MessageBox.Show(ex.Message);
                                bEnableEvents = true;
                                this.Cursor = System.Windows.Forms.Cursors.Default;
                            }
                        }
                        else
                        {
                            System.Windows.Forms.MessageBox.Show("No existe el archivo a digitalizar", "Información");
                            bEnableEvents = true;
                            this.Cursor = System.Windows.Forms.Cursors.Default;
                        }
                    }

                    // This runs on every path through the guarded block, including after a
                    // successful Close, so the guard and cursor are always restored.
                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
            }
            catch (System.Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
                bEnableEvents = true;
                this.Cursor = System.Windows.Forms.Cursors.Default;
            }
        }

        /// <summary>
        /// The filter limits the dialog to .pdf files. The chosen path is written to the file box
        /// only when the user confirms, so cancelling keeps the old text.
        /// </summary>
        private void FileButtonEdit_ButtonPressed(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            System.Windows.Forms.OpenFileDialog dialog = new System.Windows.Forms.OpenFileDialog();
            dialog.Multiselect = false;
            dialog.Title = "Buscar Archivo PDF";
            dialog.Filter = "Archivos PDF (*.pdf)| *.pdf";
            if (dialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                fileButtonEdit.Text = dialog.FileName;
            }
            dialog.Dispose();
        }

        private void CancelButton_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Frees the designer's component container before the base class cleanup.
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
        /// Builds the layout: a panel on top, the description and file rows, then a bottom row with
        /// the progress label and the Save and Cancel buttons. It also wires the Click,
        /// ButtonPressed and Load handlers.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EBookUploadForm));
            this.layoutControlMain = new DevExpress.XtraLayout.LayoutControl();
            this.progressLabel = new DevExpress.XtraEditors.LabelControl();
            this.cancelButton = new DevExpress.XtraEditors.SimpleButton();
            this.saveButton = new DevExpress.XtraEditors.SimpleButton();
            this.fileButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.descriptionTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.imagePanel = new DevExpress.XtraEditors.PanelControl();
            this.layoutRoot = new DevExpress.XtraLayout.LayoutControlGroup();
            this.imagePanelItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.descriptionItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.fileItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.saveItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.cancelItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem = new DevExpress.XtraLayout.EmptySpaceItem();
            this.progressItem = new DevExpress.XtraLayout.LayoutControlItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlMain)).BeginInit();
            this.layoutControlMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.fileButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.descriptionTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imagePanel)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutRoot)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imagePanelItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.descriptionItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.fileItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.saveItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cancelItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.progressItem)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Size = new System.Drawing.Size(465, 27);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControlMain);
            this.ClientPanel.Location = new System.Drawing.Point(0, 27);
            this.ClientPanel.Size = new System.Drawing.Size(465, 123);
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "Wizard_24x24.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "generate_24x24.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "apply_24x24.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "DeleteFolder.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "Customers_32x32.png");
            // 
            // layoutControlMain
            // 
            this.layoutControlMain.Controls.Add(this.progressLabel);
            this.layoutControlMain.Controls.Add(this.cancelButton);
            this.layoutControlMain.Controls.Add(this.saveButton);
            this.layoutControlMain.Controls.Add(this.fileButtonEdit);
            this.layoutControlMain.Controls.Add(this.descriptionTextEdit);
            this.layoutControlMain.Controls.Add(this.imagePanel);
            this.layoutControlMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControlMain.Location = new System.Drawing.Point(0, 0);
            this.layoutControlMain.Name = "LCTR_Principal";
            this.layoutControlMain.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(360, 354, 650, 400);
            this.layoutControlMain.Root = this.layoutRoot;
            this.layoutControlMain.Size = new System.Drawing.Size(465, 123);
            this.layoutControlMain.TabIndex = 0;
            this.layoutControlMain.Text = "LCTR_Principal";
            // 
            // progressLabel
            // 
            this.progressLabel.Appearance.ForeColor = System.Drawing.SystemColors.ButtonFace;
            this.progressLabel.Appearance.Options.UseForeColor = true;
            this.progressLabel.Location = new System.Drawing.Point(81, 94);
            this.progressLabel.Name = "LBL_Progreso";
            this.progressLabel.Size = new System.Drawing.Size(205, 13);
            this.progressLabel.StyleController = this.layoutControlMain;
            this.progressLabel.TabIndex = 6;
            this.progressLabel.Text = "Estado de registro de objetos en BD";
            // 
            // cancelButton
            // 
            this.cancelButton.Location = new System.Drawing.Point(382, 94);
            this.cancelButton.Name = "BTN_Cancelar";
            this.cancelButton.Size = new System.Drawing.Size(76, 22);
            this.cancelButton.StyleController = this.layoutControlMain;
            this.cancelButton.TabIndex = 3;
            this.cancelButton.Text = "Cancelar";
            this.cancelButton.Click += new System.EventHandler(this.CancelButton_Click);
            // 
            // saveButton
            // 
            this.saveButton.Location = new System.Drawing.Point(290, 94);
            this.saveButton.Name = "BTN_Guardar";
            this.saveButton.Size = new System.Drawing.Size(88, 22);
            this.saveButton.StyleController = this.layoutControlMain;
            this.saveButton.TabIndex = 2;
            this.saveButton.Text = "Guardar";
            this.saveButton.Click += new System.EventHandler(this.SaveButton_Click);
            // 
            // fileButtonEdit
            // 
            this.fileButtonEdit.Location = new System.Drawing.Point(78, 70);
            this.fileButtonEdit.Name = "FBE_Archivo";
            this.fileButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.fileButtonEdit.Size = new System.Drawing.Size(380, 20);
            this.fileButtonEdit.StyleController = this.layoutControlMain;
            this.fileButtonEdit.TabIndex = 1;
            this.fileButtonEdit.ButtonPressed += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.FileButtonEdit_ButtonPressed);
            // 
            // descriptionTextEdit
            // 
            this.descriptionTextEdit.Location = new System.Drawing.Point(78, 46);
            this.descriptionTextEdit.Name = "TXT_Descripcion";
            this.descriptionTextEdit.Size = new System.Drawing.Size(380, 20);
            this.descriptionTextEdit.StyleController = this.layoutControlMain;
            this.descriptionTextEdit.TabIndex = 0;
            // 
            // imagePanel
            // 
            this.imagePanel.Appearance.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.imagePanel.Appearance.Options.UseBackColor = true;
            this.imagePanel.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;
            this.imagePanel.Location = new System.Drawing.Point(7, 7);
            this.imagePanel.Name = "PNL_Imgen";
            this.imagePanel.Size = new System.Drawing.Size(451, 35);
            this.imagePanel.TabIndex = 5;
            // 
            // layoutRoot
            // 
            this.layoutRoot.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.False;
            this.layoutRoot.GroupBordersVisible = false;
            this.layoutRoot.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.imagePanelItem,
            this.descriptionItem,
            this.fileItem,
            this.saveItem,
            this.cancelItem,
            this.emptySpaceItem,
            this.progressItem});
            this.layoutRoot.Name = "Root";
            this.layoutRoot.Padding = new DevExpress.XtraLayout.Utils.Padding(5, 5, 5, 5);
            this.layoutRoot.Size = new System.Drawing.Size(465, 123);
            this.layoutRoot.TextVisible = false;
            // 
            // imagePanelItem
            // 
            this.imagePanelItem.Control = this.imagePanel;
            this.imagePanelItem.Location = new System.Drawing.Point(0, 0);
            this.imagePanelItem.Name = "ICTR_Principal";
            this.imagePanelItem.Size = new System.Drawing.Size(455, 39);
            this.imagePanelItem.TextSize = new System.Drawing.Size(0, 0);
            this.imagePanelItem.TextVisible = false;
            // 
            // descriptionItem
            // 
            this.descriptionItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.descriptionItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.descriptionItem.AppearanceItemCaption.Options.UseFont = true;
            this.descriptionItem.AppearanceItemCaption.Options.UseForeColor = true;
            this.descriptionItem.Control = this.descriptionTextEdit;
            this.descriptionItem.Location = new System.Drawing.Point(0, 39);
            this.descriptionItem.Name = "ICTR_Descripcion";
            this.descriptionItem.Size = new System.Drawing.Size(455, 24);
            this.descriptionItem.Text = "Descripcion";
            this.descriptionItem.TextSize = new System.Drawing.Size(68, 13);
            // 
            // fileItem
            // 
            this.fileItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.fileItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.fileItem.AppearanceItemCaption.Options.UseFont = true;
            this.fileItem.AppearanceItemCaption.Options.UseForeColor = true;
            this.fileItem.Control = this.fileButtonEdit;
            this.fileItem.Location = new System.Drawing.Point(0, 63);
            this.fileItem.Name = "ICTR_Archivo";
            this.fileItem.Size = new System.Drawing.Size(455, 24);
            this.fileItem.Text = "Archivo PDF";
            this.fileItem.TextSize = new System.Drawing.Size(68, 13);
            // 
            // saveItem
            // 
            this.saveItem.Control = this.saveButton;
            this.saveItem.Location = new System.Drawing.Point(283, 87);
            this.saveItem.MaxSize = new System.Drawing.Size(92, 26);
            this.saveItem.MinSize = new System.Drawing.Size(92, 26);
            this.saveItem.Name = "BTN_Guardar";
            this.saveItem.Size = new System.Drawing.Size(92, 26);
            this.saveItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.saveItem.TextSize = new System.Drawing.Size(0, 0);
            this.saveItem.TextVisible = false;
            // 
            // cancelItem
            // 
            this.cancelItem.Control = this.cancelButton;
            this.cancelItem.Location = new System.Drawing.Point(375, 87);
            this.cancelItem.MaxSize = new System.Drawing.Size(80, 26);
            this.cancelItem.MinSize = new System.Drawing.Size(80, 26);
            this.cancelItem.Name = "BTN_Cancelar";
            this.cancelItem.Size = new System.Drawing.Size(80, 26);
            this.cancelItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.cancelItem.TextSize = new System.Drawing.Size(0, 0);
            this.cancelItem.TextVisible = false;
            // 
            // emptySpaceItem
            // 
            this.emptySpaceItem.AllowHotTrack = false;
            this.emptySpaceItem.Location = new System.Drawing.Point(0, 87);
            this.emptySpaceItem.Name = "ISFL_VL1";
            this.emptySpaceItem.Size = new System.Drawing.Size(74, 26);
            this.emptySpaceItem.TextSize = new System.Drawing.Size(0, 0);
            // 
            // progressItem
            // 
            this.progressItem.Control = this.progressLabel;
            this.progressItem.Location = new System.Drawing.Point(74, 87);
            this.progressItem.Name = "ICTR_Progreso";
            this.progressItem.Size = new System.Drawing.Size(209, 26);
            this.progressItem.TextSize = new System.Drawing.Size(0, 0);
            this.progressItem.TextVisible = false;
            // 
            // EBookUploadForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(465, 181);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "k";
            this.Text = "Digitalizar Articulo";
            this.Load += new System.EventHandler(this.Form_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlMain)).EndInit();
            this.layoutControlMain.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.fileButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.descriptionTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imagePanel)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutRoot)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imagePanelItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.descriptionItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.fileItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.saveItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cancelItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.progressItem)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
