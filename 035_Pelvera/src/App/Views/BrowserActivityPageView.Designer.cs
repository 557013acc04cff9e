namespace App.Views
{
    partial class BrowserActivityPageView
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">Defines the flag denotes that the resources should be disposed</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null)) components.Dispose();
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.ContentBrowserView = new System.Windows.Forms.WebBrowser();
            this.NoteLabel = new System.Windows.Forms.Label();
            this.ContentBanner = new System.Windows.Forms.Label();
            this.ContainerPanel = new System.Windows.Forms.Panel();
            this.ContainerPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // ContentBrowserView
            // 
            this.ContentBrowserView.AllowWebBrowserDrop = false;
            this.ContentBrowserView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ContentBrowserView.IsWebBrowserContextMenuEnabled = false;
            this.ContentBrowserView.Location = new System.Drawing.Point(0, 0);
            this.ContentBrowserView.MinimumSize = new System.Drawing.Size(20, 20);
            this.ContentBrowserView.Name = "ContentBrowserView";
            this.ContentBrowserView.Size = new System.Drawing.Size(451, 169);
            this.ContentBrowserView.TabIndex = 0;
            // 
            // NoteLabel
            // 
            this.NoteLabel.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.NoteLabel.Location = new System.Drawing.Point(3, 211);
            this.NoteLabel.Name = "NoteLabel";
            this.NoteLabel.Size = new System.Drawing.Size(453, 17);
            this.NoteLabel.TabIndex = 5;
            this.NoteLabel.Text = "Note:";
            this.NoteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.NoteLabel.Visible = false;
            // 
            // ContentBanner
            // 
            this.ContentBanner.Dock = System.Windows.Forms.DockStyle.Top;
            this.ContentBanner.Location = new System.Drawing.Point(3, 3);
            this.ContentBanner.Name = "ContentBanner";
            this.ContentBanner.Size = new System.Drawing.Size(453, 37);
            this.ContentBanner.TabIndex = 4;
            this.ContentBanner.Text = "banner description";
            // 
            // ContainerPanel
            // 
            this.ContainerPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ContainerPanel.Controls.Add(this.ContentBrowserView);
            this.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ContainerPanel.Location = new System.Drawing.Point(3, 40);
            this.ContainerPanel.Name = "ContainerPanel";
            this.ContainerPanel.Size = new System.Drawing.Size(453, 171);
            this.ContainerPanel.TabIndex = 6;
            // 
            // BrowserActivityPageView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.ContainerPanel);
            this.Controls.Add(this.NoteLabel);
            this.Controls.Add(this.ContentBanner);
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "ActivityPageBrowserView";
            this.Padding = new System.Windows.Forms.Padding(3);
            this.Size = new System.Drawing.Size(459, 231);
            this.ContainerPanel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.WebBrowser ContentBrowserView;
        private System.Windows.Forms.Label NoteLabel;
        private System.Windows.Forms.Label ContentBanner;
        private System.Windows.Forms.Panel ContainerPanel;

    }
}
