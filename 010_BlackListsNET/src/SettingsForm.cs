/*
 * Shows a fixed dialog with an e-mail box, a user-name box and a "Recuperar" button, arranged by a
 * DevExpress LayoutControl inside the ribbon form's ClientPanel. On load, the form puts its own
 * Name in the ribbon caption item and fills the e-mail box from the client configuration. The
 * button closes the dialog with DialogResult.OK only when the e-mail box is not empty. The
 * user-name box is not checked. The callers read both editors through their public fields.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Collections.Generic;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.WinForms;

public sealed class SettingsForm : eBookGeneralRibbonForm
{
    private IContainer components;

    private DevExpress.XtraLayout.LayoutControl layoutControl;

    private DevExpress.XtraEditors.SimpleButton recoverButton;
    
    private DevExpress.XtraLayout.LayoutControlGroup layoutRoot;
    private DevExpress.XtraLayout.LayoutControlItem emailLayoutItem;
    private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
    private DevExpress.XtraLayout.LayoutControlItem confirmLayoutItem;
    private DevExpress.XtraLayout.LayoutControlItem recoverButtonLayoutItem;
    private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem2;
    /// <summary>
    /// These editors are public so that the caller can read what was entered after the dialog
    /// returns OK.
    /// </summary>
    public DevExpress.XtraEditors.TextEdit confirmEdit;
    public DevExpress.XtraEditors.TextEdit emailEdit;
    protected override void Dispose(bool disposing)
    {
        if (disposing && components != null)
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    public SettingsForm()
    {
        this.InitializeComponent();
    }

    private void SettingsForm_Load(object sender, EventArgs e)
    {
        // InitializeComponent sets Name to "_FrmForgotPassword", so that text is what appears in
        // the ribbon item.
        FormNameBarStaticItem.Caption = Name;
        CLS_EstuderConfigurationInfo config = new CLS_EstuderConfigurationInfo();

        // The e-mail box is filled again from AdministratorEmail each time the form loads, which
        // replaces any earlier text.
        config = new CLS_ClientConfiguration().GetConfig();
        
        emailEdit.Text = config.AdministratorEmail;

    }

    private void RecoverButton_Click(object sender, EventArgs e)
    {
        // A blank e-mail keeps the dialog open. Text made only of spaces passes this check, and
        // the dialog closes, answering OK; closed any other way it answers Cancel.
        if (string.IsNullOrEmpty(emailEdit.Text))
        {
            MessageBox.Show("Debe de llenar el campo E-mail antes de recuperar su información.", "Recuperar información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            return;
        }
        DialogResult = DialogResult.OK;
        Close();
    }

    /// <summary>
    /// Each BeginInit and SuspendLayout call here has a matching EndInit or ResumeLayout at the
    /// end, so layout runs once after every property has been set.
    /// </summary>
    private void InitializeComponent()
    {
        DevExpress.Utils.SuperToolTip superToolTip = new DevExpress.Utils.SuperToolTip();
        DevExpress.Utils.ToolTipTitleItem toolTipTitleItem = new DevExpress.Utils.ToolTipTitleItem();
        DevExpress.Utils.ToolTipItem toolTipItem = new DevExpress.Utils.ToolTipItem();
        DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem = new DevExpress.Utils.ToolTipSeparatorItem();
        DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
        DevExpress.Utils.SuperToolTip superToolTip2 = new DevExpress.Utils.SuperToolTip();
        DevExpress.Utils.ToolTipTitleItem toolTipTitleItem3 = new DevExpress.Utils.ToolTipTitleItem();
        DevExpress.Utils.ToolTipItem toolTipItem2 = new DevExpress.Utils.ToolTipItem();
        DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem2 = new DevExpress.Utils.ToolTipSeparatorItem();
        DevExpress.Utils.ToolTipTitleItem toolTipTitleItem4 = new DevExpress.Utils.ToolTipTitleItem();
        System.ComponentModel.ComponentResourceManager componentResourceManager = new System.ComponentModel.ComponentResourceManager(typeof(SettingsForm));
        this.layoutControl = new DevExpress.XtraLayout.LayoutControl();
        this.recoverButton = new DevExpress.XtraEditors.SimpleButton();
        this.confirmEdit = new DevExpress.XtraEditors.TextEdit();
        this.emailEdit = new DevExpress.XtraEditors.TextEdit();
        this.layoutRoot = new DevExpress.XtraLayout.LayoutControlGroup();
        this.emailLayoutItem = new DevExpress.XtraLayout.LayoutControlItem();
        this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
        this.confirmLayoutItem = new DevExpress.XtraLayout.LayoutControlItem();
        this.recoverButtonLayoutItem = new DevExpress.XtraLayout.LayoutControlItem();
        this.emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
        ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
        this.ClientPanel.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.layoutControl)).BeginInit();
        this.layoutControl.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.confirmEdit.Properties)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.emailEdit.Properties)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.layoutRoot)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.emailLayoutItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.confirmLayoutItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.recoverButtonLayoutItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).BeginInit();
        base.SuspendLayout();
        this.RibbonControl.ExpandCollapseItem.Id = 0;
        this.RibbonControl.Size = new System.Drawing.Size(391, 27);
        this.RibbonControl.Toolbar.ShowCustomizeItem = false;
        this.ClientPanel.Controls.Add(this.layoutControl);
        this.ClientPanel.Location = new System.Drawing.Point(0, 27);
        this.ClientPanel.Size = new System.Drawing.Size(391, 101);
        this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(componentResourceManager.GetObject("GeneralSmallImageCollection.ImageStream")));
        this.GeneralSmallImageCollection.Images.SetKeyName(0, "new_16.png");
        this.GeneralSmallImageCollection.Images.SetKeyName(1, "edit_16.png");
        this.GeneralSmallImageCollection.Images.SetKeyName(2, "save_16.png");
        this.GeneralSmallImageCollection.Images.SetKeyName(3, "delete_16.png");
        this.GeneralSmallImageCollection.Images.SetKeyName(4, "search_16.png");
        this.layoutControl.Controls.Add(this.recoverButton);
        this.layoutControl.Controls.Add(this.confirmEdit);
        this.layoutControl.Controls.Add(this.emailEdit);
        this.layoutControl.Dock = System.Windows.Forms.DockStyle.Fill;
        this.layoutControl.Location = new System.Drawing.Point(0, 0);
        this.layoutControl.Name = "layoutControl1";
        this.layoutControl.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(373, 410, 650, 400);
        this.layoutControl.Root = this.layoutRoot;
        this.layoutControl.Size = new System.Drawing.Size(391, 101);
        this.layoutControl.TabIndex = 0;
        this.layoutControl.Text = "layoutControl1";
        this.layoutRoot.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
        this.layoutRoot.GroupBordersVisible = false;
        this.layoutRoot.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.emailLayoutItem,
            this.emptySpaceItem1,
            this.confirmLayoutItem,
            this.recoverButtonLayoutItem,
            this.emptySpaceItem2});
        this.layoutRoot.Name = "Root";
        this.layoutRoot.Size = new System.Drawing.Size(391, 96);
        this.layoutRoot.TextVisible = false;
        this.emailEdit.Location = new System.Drawing.Point(45, 12);
        this.emailEdit.MenuManager = this.RibbonControl;
        this.emailEdit.Name = "_TxtEmail";
        this.emailEdit.Size = new System.Drawing.Size(334, 20);
        this.emailEdit.StyleController = this.layoutControl;
        toolTipTitleItem.Text = "Correo electrónico";
        toolTipItem.LeftIndent = 6;
        toolTipItem.Text = "Indique el correo electrónico registrado en el sistema";
        toolTipTitleItem2.LeftIndent = 6;
        toolTipTitleItem2.Text = "Escriba su Correo electrónico";
        superToolTip.Items.Add(toolTipTitleItem);
        superToolTip.Items.Add(toolTipItem);
        superToolTip.Items.Add(toolTipSeparatorItem);
        superToolTip.Items.Add(toolTipTitleItem2);
        this.emailEdit.SuperTip = superToolTip;
        this.emailEdit.TabIndex = 4;
        this.emailLayoutItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.emailLayoutItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
        this.emailLayoutItem.AppearanceItemCaption.Options.UseFont = true;
        this.emailLayoutItem.AppearanceItemCaption.Options.UseForeColor = true;
        this.emailLayoutItem.Control = this.emailEdit;
        this.emailLayoutItem.Location = new System.Drawing.Point(0, 0);
        this.emailLayoutItem.Name = "layoutControlItem2";
        this.emailLayoutItem.Size = new System.Drawing.Size(371, 24);
        this.emailLayoutItem.Text = "Correo electrónico";
        this.emailLayoutItem.TextSize = new System.Drawing.Size(29, 13);
        this.emptySpaceItem1.AllowHotTrack = false;
        this.emptySpaceItem1.Location = new System.Drawing.Point(353, 48);
        this.emptySpaceItem1.Name = "emptySpaceItem1";
        this.emptySpaceItem1.Size = new System.Drawing.Size(18, 28);
        this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
        this.confirmEdit.Location = new System.Drawing.Point(45, 36);
        this.confirmEdit.MenuManager = this.RibbonControl;
        this.confirmEdit.Name = "_TxtUserName";
        this.confirmEdit.Size = new System.Drawing.Size(334, 20);
        this.confirmEdit.StyleController = this.layoutControl;
        toolTipTitleItem3.Text = "Nombre de usuario";
        toolTipItem2.LeftIndent = 6;
        toolTipItem2.Text = "Indique el nombre de usuario del sistema";
        toolTipTitleItem4.LeftIndent = 6;
        toolTipTitleItem4.Text = "Escriba su Correo electrónico";
        superToolTip2.Items.Add(toolTipTitleItem3);
        superToolTip2.Items.Add(toolTipItem2);
        superToolTip2.Items.Add(toolTipSeparatorItem2);
        superToolTip2.Items.Add(toolTipTitleItem4);
        this.confirmEdit.SuperTip = superToolTip2;
        this.confirmEdit.TabIndex = 5;
        this.confirmLayoutItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
        this.confirmLayoutItem.AppearanceItemCaption.Options.UseFont = true;
        this.confirmLayoutItem.Control = this.confirmEdit;
        this.confirmLayoutItem.Location = new System.Drawing.Point(0, 24);
        this.confirmLayoutItem.Name = "layoutControlItem1";
        this.confirmLayoutItem.Size = new System.Drawing.Size(371, 24);
        this.confirmLayoutItem.Text = "Nombre de usuario";
        this.confirmLayoutItem.TextSize = new System.Drawing.Size(29, 13);
        this.recoverButton.Location = new System.Drawing.Point(285, 60);
        this.recoverButton.Name = "_btn_cancelar";
        this.recoverButton.Size = new System.Drawing.Size(76, 22);
        this.recoverButton.StyleController = this.layoutControl;
        this.recoverButton.TabIndex = 6;
        this.recoverButton.Text = "Recuperar";
        this.recoverButton.Click += new System.EventHandler(this.RecoverButton_Click);
        this.recoverButtonLayoutItem.Control = this.recoverButton;
        this.recoverButtonLayoutItem.Location = new System.Drawing.Point(273, 48);
        this.recoverButtonLayoutItem.Name = "layoutControlItem3";
        this.recoverButtonLayoutItem.Size = new System.Drawing.Size(80, 33);
        this.recoverButtonLayoutItem.TextSize = new System.Drawing.Size(0, 0);
        this.recoverButtonLayoutItem.TextVisible = false;
        this.emptySpaceItem2.AllowHotTrack = false;
        this.emptySpaceItem2.Location = new System.Drawing.Point(0, 48);
        this.emptySpaceItem2.Name = "emptySpaceItem2";
        this.emptySpaceItem2.Size = new System.Drawing.Size(273, 28);
        this.emptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
        base.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
        base.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        base.ClientSize = new System.Drawing.Size(391, 159);
        base.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
        base.MaximizeBox = false;
        base.Name = "_FrmForgotPassword";
        this.Text = "Recuperar contraseña";
        base.Load += new System.EventHandler(this.SettingsForm_Load);
        ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
        this.ClientPanel.ResumeLayout(false);
        ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.layoutControl)).EndInit();
        this.layoutControl.ResumeLayout(false);
        ((System.ComponentModel.ISupportInitialize)(this.confirmEdit.Properties)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.emailEdit.Properties)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.layoutRoot)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.emailLayoutItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.confirmLayoutItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.recoverButtonLayoutItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).EndInit();
        base.ResumeLayout(false);
        this.PerformLayout();
    }
}
