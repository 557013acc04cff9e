using System.Windows.Forms;
namespace App.Views
{
    partial class FilterableActivityPageView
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FilterableActivityPageView));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            this.TopPanel = new System.Windows.Forms.Panel();
            this.ContentBanner = new System.Windows.Forms.Label();
            this.ContentGrid = new System.Windows.Forms.DataGridView();
            this.WebBrowser = new System.Windows.Forms.WebBrowser();
            this.panel1 = new System.Windows.Forms.Panel();
            this.DetailedtoolStrip = new System.Windows.Forms.ToolStrip();
            this.toolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
            this.ErrorstoolStripButton = new System.Windows.Forms.ToolStripButton();
            this.WarningstoolStripButton = new System.Windows.Forms.ToolStripButton();
            this.IgnorestoolStripButton = new System.Windows.Forms.ToolStripButton();
            this.SuccessestoolStripButton = new System.Windows.Forms.ToolStripButton();
            this.ContentFiltertoolStripComboBox = new System.Windows.Forms.ToolStripComboBox();
            this.GroupBYtoolStripLabel = new System.Windows.Forms.ToolStripLabel();
            this.ContentViewByToolStripComboBox = new System.Windows.Forms.ToolStripComboBox();
            this.ContentViewByToolStripLabel = new System.Windows.Forms.ToolStripLabel();
            this.SimpleViewToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.AdvancedViewToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.ResolutionTiptoolStripButton = new System.Windows.Forms.ToolStripButton();
            this.TopPanel.SuspendLayout();
            this.panel1.SuspendLayout();
            this.DetailedtoolStrip.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ContentGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // TopPanel
            // 
            this.TopPanel.Controls.Add(this.ContentBanner);
            this.TopPanel.Controls.Add(this.panel1);
            this.TopPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.TopPanel.Location = new System.Drawing.Point(3, 3);
            this.TopPanel.Name = "TopPanel";
            this.TopPanel.Padding = new System.Windows.Forms.Padding(0, 2, 0, 0);
            this.TopPanel.Size = new System.Drawing.Size(700, 52);
            this.TopPanel.TabIndex = 0;
            // 
            // ContentBanner
            // 
            this.ContentBanner.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.ContentBanner.Location = new System.Drawing.Point(3, 2);
            this.ContentBanner.Name = "ContentBanner";
            this.ContentBanner.Size = new System.Drawing.Size(694, 15);
            this.ContentBanner.TabIndex = 0;
            this.ContentBanner.Text = "banner descriptions";
            // 
            // ContentGrid
            // 
            this.ContentGrid.AllowUserToAddRows = false;
            this.ContentGrid.AllowUserToDeleteRows = false;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke;
            this.ContentGrid.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            this.ContentGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders;
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.ContentGrid.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle2;
            this.ContentGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle3.Padding = new System.Windows.Forms.Padding(3, 2, 3, 2);
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.MenuBar;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.ContentGrid.DefaultCellStyle = dataGridViewCellStyle3;
            this.ContentGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ContentGrid.GridColor = System.Drawing.SystemColors.Control;
            this.ContentGrid.Location = new System.Drawing.Point(3, 55);
            this.ContentGrid.MultiSelect = false;
            this.ContentGrid.Name = "ContentGridView";
            this.ContentGrid.ReadOnly = true;
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.ContentGrid.RowHeadersDefaultCellStyle = dataGridViewCellStyle4;
            this.ContentGrid.RowHeadersVisible = false;
            this.ContentGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;
            dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft;
            dataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.ContentGrid.RowsDefaultCellStyle = dataGridViewCellStyle5;
            this.ContentGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.ContentGrid.Size = new System.Drawing.Size(700, 320);
            this.ContentGrid.StandardTab = true;
            this.ContentGrid.TabIndex = 2;
            // 
            // WebBrowser
            // 
            this.WebBrowser.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.WebBrowser.Location = new System.Drawing.Point(3, 282);
            this.WebBrowser.MinimumSize = new System.Drawing.Size(20, 20);
            this.WebBrowser.Name = "ResolutionTipwebBrowser";
            this.WebBrowser.ScriptErrorsSuppressed = true;
            this.WebBrowser.Size = new System.Drawing.Size(700, 93);
            this.WebBrowser.TabIndex = 4;
            // 
            // panel1
            // 
            this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel1.Controls.Add(this.DetailedtoolStrip);
            this.panel1.Location = new System.Drawing.Point(0, 24);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(704, 25);
            this.panel1.TabIndex = 4;
            // 
            // DetailedtoolStrip
            // 
            this.DetailedtoolStrip.Dock = System.Windows.Forms.DockStyle.Fill;
            this.DetailedtoolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.DetailedtoolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripLabel1,
            this.ErrorstoolStripButton,
            this.WarningstoolStripButton,
            this.IgnorestoolStripButton,
            this.SuccessestoolStripButton,
            this.ContentFiltertoolStripComboBox,
            this.GroupBYtoolStripLabel,
            this.ContentViewByToolStripComboBox,
            this.ContentViewByToolStripLabel,
            this.SimpleViewToolStripButton,
            this.AdvancedViewToolStripButton,
            this.ResolutionTiptoolStripButton});
            this.DetailedtoolStrip.Location = new System.Drawing.Point(0, 0);
            this.DetailedtoolStrip.Name = "DetailedtoolStrip";
            this.DetailedtoolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            this.DetailedtoolStrip.Size = new System.Drawing.Size(704, 25);
            this.DetailedtoolStrip.TabIndex = 3;
            this.DetailedtoolStrip.Text = "toolStrip1";
            // 
            // toolStripLabel1
            // 
            this.toolStripLabel1.Name = "toolStripLabel1";
            this.toolStripLabel1.Size = new System.Drawing.Size(71, 22);
            this.toolStripLabel1.Text = "Status Filter:";
            // 
            // ErrorstoolStripButton
            // 
            this.ErrorstoolStripButton.Checked = true;
            this.ErrorstoolStripButton.CheckOnClick = true;
            this.ErrorstoolStripButton.CheckState = System.Windows.Forms.CheckState.Checked;
            this.ErrorstoolStripButton.Image = Pelvera.XPlica.Properties.Resources.ErrorIcon1;
            this.ErrorstoolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.ErrorstoolStripButton.Margin = new System.Windows.Forms.Padding(0, 1, 2, 2);
            this.ErrorstoolStripButton.Name = "ErrorstoolStripButton";
            this.ErrorstoolStripButton.Size = new System.Drawing.Size(57, 22);
            this.ErrorstoolStripButton.Text = "Errors";
            // 
            // WarningstoolStripButton
            // 
            this.WarningstoolStripButton.Checked = true;
            this.WarningstoolStripButton.CheckOnClick = true;
            this.WarningstoolStripButton.CheckState = System.Windows.Forms.CheckState.Checked;
            this.WarningstoolStripButton.Image = Pelvera.XPlica.Properties.Resources.WarningIcon;
            this.WarningstoolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WarningstoolStripButton.Margin = new System.Windows.Forms.Padding(0, 1, 2, 2);
            this.WarningstoolStripButton.Name = "WarningstoolStripButton";
            this.WarningstoolStripButton.Size = new System.Drawing.Size(77, 22);
            this.WarningstoolStripButton.Text = "Warnings";
            // 
            // IgnorestoolStripButton
            // 
            this.IgnorestoolStripButton.Checked = true;
            this.IgnorestoolStripButton.CheckOnClick = true;
            this.IgnorestoolStripButton.CheckState = System.Windows.Forms.CheckState.Checked;
            this.IgnorestoolStripButton.Image = Pelvera.XPlica.Properties.Resources.IgnoreIcon;
            this.IgnorestoolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.IgnorestoolStripButton.Margin = new System.Windows.Forms.Padding(0, 1, 2, 2);
            this.IgnorestoolStripButton.Name = "IgnorestoolStripButton";
            this.IgnorestoolStripButton.Size = new System.Drawing.Size(68, 22);
            this.IgnorestoolStripButton.Text = "Ignored";
            // 
            // SuccessestoolStripButton
            // 
            this.SuccessestoolStripButton.Checked = true;
            this.SuccessestoolStripButton.CheckOnClick = true;
            this.SuccessestoolStripButton.CheckState = System.Windows.Forms.CheckState.Checked;
            this.SuccessestoolStripButton.Image = ((System.Drawing.Image)(resources.GetObject("SuccessestoolStripButton.Image")));
            this.SuccessestoolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.SuccessestoolStripButton.Margin = new System.Windows.Forms.Padding(0, 1, 2, 2);
            this.SuccessestoolStripButton.Name = "SuccessestoolStripButton";
            this.SuccessestoolStripButton.Size = new System.Drawing.Size(79, 22);
            this.SuccessestoolStripButton.Text = "Complete";
            // 
            // ContentFiltertoolStripComboBox
            // 
            this.ContentFiltertoolStripComboBox.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.ContentFiltertoolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ContentFiltertoolStripComboBox.Items.AddRange(new object[] {
            "Source Path",
            "Destination Path"});
            this.ContentFiltertoolStripComboBox.Name = "ContentFiltertoolStripComboBox";
            this.ContentFiltertoolStripComboBox.Size = new System.Drawing.Size(121, 25);
            // 
            // GroupBYtoolStripLabel
            // 
            this.GroupBYtoolStripLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.GroupBYtoolStripLabel.Name = "GroupBYtoolStripLabel";
            this.GroupBYtoolStripLabel.Size = new System.Drawing.Size(59, 22);
            this.GroupBYtoolStripLabel.Text = "Group By:";
            // 
            // ContentViewByToolStripComboBox
            // 
            this.ContentViewByToolStripComboBox.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.ContentViewByToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ContentViewByToolStripComboBox.Items.AddRange(new object[] {
            "Basic",
            "Advanced"});
            this.ContentViewByToolStripComboBox.Name = "ContentViewByToolStripComboBox";
            this.ContentViewByToolStripComboBox.Size = new System.Drawing.Size(121, 25);
            this.ContentViewByToolStripComboBox.VisibleChanged += new System.EventHandler(this.ContentViewByToolStripComboBoxVisibleChanged);
            // 
            // ContentViewByToolStripLabel
            // 
            this.ContentViewByToolStripLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.ContentViewByToolStripLabel.Name = "ContentViewByToolStripLabel";
            this.ContentViewByToolStripLabel.Size = new System.Drawing.Size(35, 15);
            this.ContentViewByToolStripLabel.Text = "View:";
            // 
            // SimpleViewToolStripButton
            // 
            this.SimpleViewToolStripButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.SimpleViewToolStripButton.Checked = true;
            this.SimpleViewToolStripButton.CheckOnClick = true;
            this.SimpleViewToolStripButton.CheckState = System.Windows.Forms.CheckState.Checked;
            this.SimpleViewToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.SimpleViewToolStripButton.Image = ((System.Drawing.Image)(resources.GetObject("SimpleViewToolStripButton.Image")));
            this.SimpleViewToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.SimpleViewToolStripButton.Name = "SimpleViewToolStripButton";
            this.SimpleViewToolStripButton.Size = new System.Drawing.Size(47, 19);
            this.SimpleViewToolStripButton.Text = "&Simple";
            this.SimpleViewToolStripButton.ToolTipText = "Simple";
            this.SimpleViewToolStripButton.Visible = false;
            // 
            // AdvancedViewToolStripButton
            // 
            this.AdvancedViewToolStripButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.AdvancedViewToolStripButton.CheckOnClick = true;
            this.AdvancedViewToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.AdvancedViewToolStripButton.Image = ((System.Drawing.Image)(resources.GetObject("AdvancedViewToolStripButton.Image")));
            this.AdvancedViewToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.AdvancedViewToolStripButton.Name = "AdvancedViewToolStripButton";
            this.AdvancedViewToolStripButton.Size = new System.Drawing.Size(64, 19);
            this.AdvancedViewToolStripButton.Text = "Advanced";
            this.AdvancedViewToolStripButton.ToolTipText = "Advanced";
            this.AdvancedViewToolStripButton.Visible = false;
            // 
            // ResolutionTiptoolStripButton
            // 
            this.ResolutionTiptoolStripButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.ResolutionTiptoolStripButton.CheckOnClick = true;
            this.ResolutionTiptoolStripButton.Image = Pelvera.XPlica.Properties.Resources.Tip_Icon;
            this.ResolutionTiptoolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.ResolutionTiptoolStripButton.Name = "ResolutionTiptoolStripButton";
            this.ResolutionTiptoolStripButton.Size = new System.Drawing.Size(44, 20);
            this.ResolutionTiptoolStripButton.Text = "Tip";
            // 
            // FilterableActivityPageView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.WebBrowser);
            this.Controls.Add(this.ContentGrid);
            this.Controls.Add(this.TopPanel);
            this.Name = "FilterableActivityPageView";
            this.Padding = new System.Windows.Forms.Padding(3);
            this.Size = new System.Drawing.Size(706, 378);
            this.TopPanel.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.DetailedtoolStrip.ResumeLayout(false);
            this.DetailedtoolStrip.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ContentGrid)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel TopPanel;
        public System.Windows.Forms.DataGridView ContentGrid;
        private System.Windows.Forms.Label ContentBanner;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.ToolStrip DetailedtoolStrip;
        private System.Windows.Forms.ToolStripLabel toolStripLabel1;
        private System.Windows.Forms.ToolStripButton ErrorstoolStripButton;
        private System.Windows.Forms.ToolStripButton WarningstoolStripButton;
        private System.Windows.Forms.ToolStripButton IgnorestoolStripButton;
        private System.Windows.Forms.ToolStripButton SuccessestoolStripButton;
        private System.Windows.Forms.ToolStripComboBox ContentFiltertoolStripComboBox;
        private System.Windows.Forms.ToolStripLabel GroupBYtoolStripLabel;
        private System.Windows.Forms.ToolStripButton ResolutionTiptoolStripButton;
        private System.Windows.Forms.WebBrowser WebBrowser;
        private System.Windows.Forms.ToolStripButton SimpleViewToolStripButton;
        private System.Windows.Forms.ToolStripButton AdvancedViewToolStripButton;
        private ToolStripComboBox ContentViewByToolStripComboBox;
        private ToolStripLabel ContentViewByToolStripLabel;

    }
}
