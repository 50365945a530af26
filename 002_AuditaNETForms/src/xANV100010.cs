/*
 * A ribbon form that shows the XML in its gMaestraInfo property in an embedded browser. On load it
 * sets the form-name caption and calls StartXMLView. That method parses the XML, saves it to a
 * file in the current directory, points the browser at the file and deletes it when the form
 * closes. gMaestraInfo must be set before loading, and any failure is shown in a message box.
 */
using System;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using System.Xml;
using System.IO;
using LORVAVEX.MINETRA.WinForms;

namespace AuditaNET.Forms {
    public partial class xANV100010 : eBookGeneralRibbonForm {
        public xANV100010() {
            InitializeComponent();
        }

        public CLS_gMaestraInfo gMaestraInfo { get; set; }

        private void StartXMLView() {
            try {
                XmlDocument __doc = new XmlDocument();
                string __dir = "";
                __doc.LoadXml(gMaestraInfo.XML.Trim());
                // With Serie "A" and ID 15 the file is A-15.xml.
                __dir = string.Format("{0}-{1}.xml", gMaestraInfo.Serie, gMaestraInfo.ID);
                __dir = Path.Combine(Environment.CurrentDirectory, __dir);
                __doc.Save(__dir);
                webBrowser1.Navigate(__dir);
                this.FormClosed += (s, args) => {
                    try {
                        // Failure to remove the temporary file when the form closes is ignored.
                        File.Delete(__dir);
                    } catch (Exception) { }
                };
            } catch (Exception ex) {
                throw new Exception(ex.Message);
            }
        }

        private void xANV100010_Load(object sender, EventArgs e) {
            try {
                FormNameBarStaticItem.Caption = Name;

                StartXMLView();
            } catch (Exception ex) {
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
    }
}
