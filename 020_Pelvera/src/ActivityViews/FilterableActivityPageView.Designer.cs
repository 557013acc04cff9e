namespace ActivityViews
{
    public partial class FilterableActivityPageView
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

        #region Component Designer generated code
        private void InitializeComponent()
        {
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            this.topPanel = new System.Windows.Forms.Panel();
            this.doNotShowIgnoredFilesCheckbox = new System.Windows.Forms.CheckBox();
            this.contentBanner = new System.Windows.Forms.Label();
            this.toolStrip = new System.Windows.Forms.ToolStrip();
            this.errorsCheckBox = new System.Windows.Forms.ToolStripButton();
            this.warningsCheckbox = new System.Windows.Forms.ToolStripButton();
            this.ignoresCheckbox = new System.Windows.Forms.ToolStripButton();
            this.successCheckbox = new System.Windows.Forms.ToolStripButton();
            this.contentFilterCombo = new System.Windows.Forms.ToolStripComboBox();
            this.groupByLabel = new System.Windows.Forms.ToolStripLabel();
            this.contentGridView = new System.Windows.Forms.DataGridView();
            this.topPanel.SuspendLayout();
            this.toolStrip.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.contentGridView)).BeginInit();
            this.SuspendLayout();
            // 
            // TopPanel
            // 
            this.topPanel.Controls.Add(this.doNotShowIgnoredFilesCheckbox);
            this.topPanel.Controls.Add(this.contentBanner);
            this.topPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.topPanel.Location = new System.Drawing.Point(3, 3);
            this.topPanel.Name = "TopPanel";
            this.topPanel.Padding = new System.Windows.Forms.Padding(0, 2, 0, 0);
            this.topPanel.Size = new System.Drawing.Size(453, 48);
            this.topPanel.TabIndex = 0;
            // 
            // DoNotShowIgnoredFilesCheckbox
            // 
            this.doNotShowIgnoredFilesCheckbox.AutoSize = true;
            this.doNotShowIgnoredFilesCheckbox.Location = new System.Drawing.Point(6, 23);
            this.doNotShowIgnoredFilesCheckbox.Name = "DoNotShowIgnoredFilesCheckbox";
            this.doNotShowIgnoredFilesCheckbox.Size = new System.Drawing.Size(205, 17);
            this.doNotShowIgnoredFilesCheckbox.TabIndex = 3;
            this.doNotShowIgnoredFilesCheckbox.Text = "&Do not show the files that are ignored.";
            this.doNotShowIgnoredFilesCheckbox.UseVisualStyleBackColor = true;
            this.doNotShowIgnoredFilesCheckbox.Visible = false;
            // 
            // ContentBanner
            // 
            this.contentBanner.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
            this.contentBanner.Location = new System.Drawing.Point(3, 2);
            this.contentBanner.Name = "ContentBanner";
            this.contentBanner.Size = new System.Drawing.Size(447, 15);
            this.contentBanner.TabIndex = 0;
            this.contentBanner.Text = "banner descriptions";
            // 
            // toolStrip1
            // 
            this.toolStrip.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
            this.toolStrip.AutoSize = false;
            this.toolStrip.Dock = System.Windows.Forms.DockStyle.None;
            this.toolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.errorsCheckBox,
            this.warningsCheckbox,
            this.ignoresCheckbox,
            this.successCheckbox,
            this.contentFilterCombo,
            this.groupByLabel});
            this.toolStrip.Location = new System.Drawing.Point(3, 25);
            this.toolStrip.Name = "toolStrip1";
            this.toolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            this.toolStrip.Size = new System.Drawing.Size(453, 25);
            this.toolStrip.TabIndex = 3;
            this.toolStrip.Text = "toolStrip1";
            // 
            // ErrorsCheckBox
            // 
            this.errorsCheckBox.Checked = true;
            this.errorsCheckBox.CheckOnClick = true;
            this.errorsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked;
            this.errorsCheckBox.Image = global::Pelvera.DocKIT.Properties.Resources.ErrorIcon;
            this.errorsCheckBox.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.errorsCheckBox.Name = "ErrorsCheckBox";
            this.errorsCheckBox.Size = new System.Drawing.Size(57, 22);
            this.errorsCheckBox.Text = "Errors";
            // 
            // WarningsCheckbox
            // 
            this.warningsCheckbox.Checked = true;
            this.warningsCheckbox.CheckOnClick = true;
            this.warningsCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
            this.warningsCheckbox.Image = global::Pelvera.DocKIT.Properties.Resources.WarningIcon;
            this.warningsCheckbox.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.warningsCheckbox.Name = "WarningsCheckbox";
            this.warningsCheckbox.Size = new System.Drawing.Size(77, 22);
            this.warningsCheckbox.Text = "Warnings";
            // 
            // IgnoresCheckbox
            // 
            this.ignoresCheckbox.Checked = true;
            this.ignoresCheckbox.CheckOnClick = true;
            this.ignoresCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
            this.ignoresCheckbox.Image = global::Pelvera.DocKIT.Properties.Resources.IgnoreIcon;
            this.ignoresCheckbox.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.ignoresCheckbox.Name = "IgnoresCheckbox";
            this.ignoresCheckbox.Size = new System.Drawing.Size(68, 22);
            this.ignoresCheckbox.Text = "Ignored";
            // 
            // SuccessCheckbox
            // 
            this.successCheckbox.Checked = true;
            this.successCheckbox.CheckOnClick = true;
            this.successCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
            this.successCheckbox.Image = global::Pelvera.DocKIT.Properties.Resources.Done;
            this.successCheckbox.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.successCheckbox.Name = "SuccessCheckbox";
            this.successCheckbox.Size = new System.Drawing.Size(86, 22);
            this.successCheckbox.Text = "Completed";
            // 
            // ContentFilterCombo
            // 
            this.contentFilterCombo.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.contentFilterCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.contentFilterCombo.FlatStyle = System.Windows.Forms.FlatStyle.Standard;
            this.contentFilterCombo.Items.AddRange(new object[] {
            "Destination URL",
            "Source Path"});
            this.contentFilterCombo.Name = "ContentFilterCombo";
            this.contentFilterCombo.Size = new System.Drawing.Size(121, 25);
            // 
            // toolStripLabel1
            // 
            this.groupByLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.groupByLabel.Name = "toolStripLabel1";
            this.groupByLabel.Size = new System.Drawing.Size(59, 15);
            this.groupByLabel.Text = "Group by:";
            // 
            // ContentGridView
            // 
            this.contentGridView.AllowUserToAddRows = false;
            this.contentGridView.AllowUserToDeleteRows = false;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke;
            this.contentGridView.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            this.contentGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders;
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.contentGridView.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle2;
            this.contentGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle3.Padding = new System.Windows.Forms.Padding(3, 2, 3, 2);
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.contentGridView.DefaultCellStyle = dataGridViewCellStyle3;
            this.contentGridView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.contentGridView.GridColor = System.Drawing.SystemColors.Control;
            this.contentGridView.Location = new System.Drawing.Point(3, 51);
            this.contentGridView.MultiSelect = false;
            this.contentGridView.Name = "ContentGridView";
            this.contentGridView.ReadOnly = true;
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.contentGridView.RowHeadersDefaultCellStyle = dataGridViewCellStyle4;
            this.contentGridView.RowHeadersVisible = false;
            this.contentGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;
            dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft;
            dataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.contentGridView.RowsDefaultCellStyle = dataGridViewCellStyle5;
            this.contentGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.contentGridView.Size = new System.Drawing.Size(453, 177);
            this.contentGridView.StandardTab = true;
            this.contentGridView.TabIndex = 2;
            // 
            // FilterableActivityPageView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.toolStrip);
            this.Controls.Add(this.contentGridView);
            this.Controls.Add(this.topPanel);
            this.Name = "FilterableActivityPageView";
            this.Padding = new System.Windows.Forms.Padding(3);
            this.Size = new System.Drawing.Size(459, 231);
            this.topPanel.ResumeLayout(false);
            this.topPanel.PerformLayout();
            this.toolStrip.ResumeLayout(false);
            this.toolStrip.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.contentGridView)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        private System.Windows.Forms.Panel topPanel;
        private System.Windows.Forms.Label contentBanner;
        /// <summary>
        /// Allows you to programmatically retrieve the content grid ...
        /// </summary>
        public System.Windows.Forms.DataGridView contentGridView;
        private System.Windows.Forms.CheckBox doNotShowIgnoredFilesCheckbox;
        private System.Windows.Forms.ToolStrip toolStrip;
        private System.Windows.Forms.ToolStripButton errorsCheckBox;
        private System.Windows.Forms.ToolStripButton warningsCheckbox;
        private System.Windows.Forms.ToolStripButton ignoresCheckbox;
        private System.Windows.Forms.ToolStripButton successCheckbox;
        private System.Windows.Forms.ToolStripComboBox contentFilterCombo;
        private System.Windows.Forms.ToolStripLabel groupByLabel;
    }
}
