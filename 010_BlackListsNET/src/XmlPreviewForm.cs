/*
 * Renders the XML held in a CLS_ResultInfo inside an embedded browser. The caller sets the result
 * with SetResultInfo before the form loads. The Load handler then parses the XML, writes it to a
 * file named from the result's Serie and Folio, and navigates the browser to that file, which is
 * deleted when the form closes. Failures surface as a message box from the Load handler.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;

public class XmlPreviewForm : eBookGeneralRibbonForm
{
    CLS_ResultInfo RResultInfo;
    private IContainer components;
    private WebBrowser webBrowser;

    public CLS_ResultInfo GetResultInfo()
    {
        return RResultInfo;
    }

    public void SetResultInfo(CLS_ResultInfo value)
    {
        RResultInfo = value;
    }

    public XmlPreviewForm()
    {
        InitializeComponent();
    }

    private void FRM_BlackLists_Load(Object sender, EventArgs e)
    {
        try
        {
            FormNameBarStaticItem.Caption = Name;
            GetXML();
        }
        catch (Exception ex)
        {
            MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
    }

    /// <summary>
    /// If SetResultInfo was never called, GetResultInfo returns null and this throws. Every error
    /// is rethrown with its message only and shown by the Load handler.
    /// </summary>
    private void GetXML()
    {
        string VFilePath = null;
        try
        {
            XmlDocument VXMLDocumentResult = new XmlDocument();
            string VXMLSource = string.Empty;
            VFilePath = VXMLSource;

            // Malformed XML throws here, before any file is written or any close handler is
            // attached.
            VXMLDocumentResult.LoadXml(GetResultInfo().XML.Trim());
            string VTemp = string.Format("C:\\ServiceCancelaCFDI.V.1.0.0.1\\{0}_{1}_temp.html", GetResultInfo().Serie, GetResultInfo().Folio);
            VFilePath = VTemp;

            if (!Directory.Exists(Application.StartupPath + @"\BlackLists"))
            {
                Directory.CreateDirectory(Application.StartupPath + @"\BlackLists");
            }

            // VFilePath is already rooted at this point, so Path.Combine returns it unchanged and
            // the startup path is not prepended.
            VFilePath = Path.Combine(Application.StartupPath, @"ServiceCancelaCFDI.V.1.0.0.1", VFilePath);
            VXMLDocumentResult.Save(VFilePath);
            webBrowser.Navigate(VFilePath);

            // The browser reads the file after Navigate returns, so it is removed when the form
            // closes.
            FormClosed += (s, args) =>
            {
                try
                {
                    File.Delete(VFilePath);
                }
                catch (Exception) { }
            };
        }
        catch (Exception VFileEx)
        {
            throw new Exception(VFileEx.Message);
        }
    }

    protected override void Dispose(bool disposing)
    {
        if (disposing && components != null)
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
        ComponentResourceManager resources = new ComponentResourceManager(typeof(XmlPreviewForm));
        this.webBrowser = new WebBrowser();
        ((ISupportInitialize)(this.RibbonControl)).BeginInit();
        ((ISupportInitialize)(this.ClientPanel)).BeginInit();
        this.ClientPanel.SuspendLayout();
        ((ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
        ((ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
        this.SuspendLayout();
        // 
        // RibbonControl
        // 
        this.RibbonControl.ExpandCollapseItem.Id = 0;
        this.RibbonControl.Size = new Size(790, 49);
        this.RibbonControl.Toolbar.ShowCustomizeItem = false;
        // 
        // ClientPanel
        // 
        this.ClientPanel.Controls.Add(this.webBrowser);
        this.ClientPanel.Size = new Size(790, 519);
        // 
        // GeneralSmallImageCollection
        // 
        this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject(LocalizedText.a(966359491))));
        this.GeneralSmallImageCollection.Images.SetKeyName(0, LocalizedText.a(966359469));
        this.GeneralSmallImageCollection.Images.SetKeyName(1, LocalizedText.a(966359431));
        this.GeneralSmallImageCollection.Images.SetKeyName(2, LocalizedText.a(966359445));
        this.GeneralSmallImageCollection.Images.SetKeyName(3, LocalizedText.a(966359400));
        this.GeneralSmallImageCollection.Images.SetKeyName(4, LocalizedText.a(966359417));
        // 
        // webBrowser
        // 
        this.webBrowser.Dock = DockStyle.Fill;
        this.webBrowser.Location = new Point(0, 0);
        this.webBrowser.MinimumSize = new Size(20, 20);
        this.webBrowser.Name = LocalizedText.a(966336600);
        this.webBrowser.Size = new Size(790, 519);
        this.webBrowser.TabIndex = 0;
        // 
        // XmlPreviewForm
        // 
        this.AutoScaleDimensions = new SizeF(6F, 13F);
        this.AutoScaleMode = AutoScaleMode.Font;
        this.ClientSize = new Size(790, 599);
        this.Name = LocalizedText.a(966336558);
        this.Text = LocalizedText.a(966336574);
        this.Load += new EventHandler(this.FRM_BlackLists_Load);
        ((ISupportInitialize)(this.RibbonControl)).EndInit();
        ((ISupportInitialize)(this.ClientPanel)).EndInit();
        this.ClientPanel.ResumeLayout(false);
        ((ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
        ((ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
        this.ResumeLayout(false);
        this.PerformLayout();
    }
}
