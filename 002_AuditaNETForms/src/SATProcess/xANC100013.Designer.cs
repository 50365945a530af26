namespace AuditaNET.Forms.SATProcess
{
    partial class xANC100013
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.SATwebBrowser = new System.Windows.Forms.WebBrowser();
            this.SuspendLayout();
            // 
            // SATwebBrowser
            // 
            this.SATwebBrowser.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SATwebBrowser.Location = new System.Drawing.Point(0, 0);
            this.SATwebBrowser.MinimumSize = new System.Drawing.Size(20, 20);
            this.SATwebBrowser.Name = "SATwebBrowser";
            this.SATwebBrowser.Size = new System.Drawing.Size(757, 504);
            this.SATwebBrowser.TabIndex = 0;
            this.SATwebBrowser.DocumentCompleted += new System.Windows.Forms.WebBrowserDocumentCompletedEventHandler(this.SATwebBrowser_DocumentCompleted);
            // 
            // xANC100013
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(757, 504);
            this.Controls.Add(this.SATwebBrowser);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "xANC100013";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Portal SAT";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.xANC100012_FormClosing);
            this.Load += new System.EventHandler(this.frmSATBrowser_Load);
            this.ResumeLayout(false);

        }
        #endregion
        private System.Windows.Forms.WebBrowser SATwebBrowser;
    }
}
