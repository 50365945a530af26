namespace AuditaNET.Forms.SATProcess
{
    partial class xANC100012
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.SATwebBrowser = new System.Windows.Forms.WebBrowser();
            this.groupControl1 = new DevExpress.XtraEditors.GroupControl();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).BeginInit();
            this.groupControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // SATwebBrowser
            // 
            this.SATwebBrowser.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SATwebBrowser.Location = new System.Drawing.Point(2, 21);
            this.SATwebBrowser.MinimumSize = new System.Drawing.Size(20, 20);
            this.SATwebBrowser.Name = "SATwebBrowser";
            this.SATwebBrowser.Size = new System.Drawing.Size(780, 538);
            this.SATwebBrowser.TabIndex = 0;
            this.SATwebBrowser.DocumentCompleted += new System.Windows.Forms.WebBrowserDocumentCompletedEventHandler(this.SATwebBrowser_DocumentCompleted);
            // 
            // groupControl1
            // 
            this.groupControl1.Controls.Add(this.SATwebBrowser);
            this.groupControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupControl1.Location = new System.Drawing.Point(0, 0);
            this.groupControl1.Name = "groupControl1";
            this.groupControl1.Size = new System.Drawing.Size(784, 561);
            this.groupControl1.TabIndex = 2;
            this.groupControl1.Text = "Proceso automático. Espere un momento...";
            // 
            // xANC100012
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(784, 561);
            this.Controls.Add(this.groupControl1);
            this.Name = "xANC100012";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Portal SAT";
            this.TopMost = true;
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.xANC100012_FormClosing);
            this.Load += new System.EventHandler(this.frmSATBrowser_Load);
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).EndInit();
            this.groupControl1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.WebBrowser SATwebBrowser;
        private DevExpress.XtraEditors.GroupControl groupControl1;
    }
}
