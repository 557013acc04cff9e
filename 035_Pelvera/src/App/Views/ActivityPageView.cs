/*
 * A user control that hosts one read-only, full-row-select DataGridView docked to fill it, and
 * exposes it through IPageView. Grid returns the grid and Host returns the control itself, both
 * typed as object, so callers must cast them. The name, description and loaded flag are public
 * fields that explicit interface properties mirror, so both routes read the same value.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
namespace App.Views
{
    public class ActivityPageView : UserControl, IPageView
    {
        public string viewName;
        public string descriptionText;
        public bool loadedFlag;
        private IContainer components;
        public DataGridView ContentGridView;

        // constructor methods

        public ActivityPageView()
        {
            InitializeComponent();
            viewName = string.Empty; descriptionText = string.Empty; loadedFlag = false;
        }

        /// <summary>
        /// Chains to the default constructor first, so the grid exists and the fields are reset
        /// before the name is set.
        /// </summary>
        public ActivityPageView(string __view) : this()
        {
            viewName = __view;
        }

        string IPageView.PageViewName
        {
            get
            {
                return viewName;
            }
        }

        string IPageView.Description
        {
            get
            {
                return descriptionText;
            }
            set
            {
                descriptionText = value;
            }
        }

        bool IPageView.IsLoaded
        {
            get
            {
                return loadedFlag;
            }
            set
            {
                loadedFlag = value;
            }
        }

        #region interfaceImp
        public object Grid
        {
            get
            {
                return ContentGridView;
            }
        }

        public object Host
        {
            get
            {
                return this;
            }
        }

        #endregion

        protected override void Dispose(bool _dispose)

        {
            // Disposes components only when a container exists; base.Dispose handles the control
            // itself.
            if (_dispose && components != null)
            {
                components.Dispose();
            }
            base.Dispose(_dispose);
        }

        //designer methods not to be modified
        private void InitializeComponent()

        {
            DataGridViewCellStyle _dataGridViewCellStyle1 = new DataGridViewCellStyle();
            DataGridViewCellStyle _dataGridViewCellStyle2 = new DataGridViewCellStyle();
            DataGridViewCellStyle _dataGridViewCellStyle3 = new DataGridViewCellStyle();
            DataGridViewCellStyle _dataGridViewCellStyle4 = new DataGridViewCellStyle();
            DataGridViewCellStyle _dataGridViewCellStyle5 = new DataGridViewCellStyle();
            ContentGridView = new DataGridView();
            ((ISupportInitialize)(this.ContentGridView)).BeginInit();
            this.SuspendLayout();
            // 
            // ContentGridView
            // 
            this.ContentGridView.AllowUserToAddRows = false;
            this.ContentGridView.AllowUserToDeleteRows = false;
            _dataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke;
            this.ContentGridView.AlternatingRowsDefaultCellStyle = _dataGridViewCellStyle1;

            // autosize row mode
            this.ContentGridView.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders;
            _dataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.TopLeft;
            _dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control;
            _dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif",
            8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,
            0);
            _dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText;
            _dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            _dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            _dataGridViewCellStyle2.WrapMode = DataGridViewTriState.True;
            this.ContentGridView.ColumnHeadersDefaultCellStyle = _dataGridViewCellStyle2;

            // autosize column header height
            this.ContentGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            _dataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.TopLeft;
            _dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window;
            _dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif",
            8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,
            0);
            _dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText;
            _dataGridViewCellStyle3.Padding = new Padding(3, 2, 3, 2);
            _dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.MenuBar;
            _dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            _dataGridViewCellStyle3.WrapMode = DataGridViewTriState.True;
            this.ContentGridView.DefaultCellStyle = _dataGridViewCellStyle3;
            this.ContentGridView.Dock = DockStyle.Fill;
            this.ContentGridView.GridColor = System.Drawing.SystemColors.Control;
            this.ContentGridView.Location = new System.Drawing.Point(3, 3);
            this.ContentGridView.MultiSelect = false;
            this.ContentGridView.Name = "ContentGridView";
            this.ContentGridView.ReadOnly = true;
            _dataGridViewCellStyle4.Alignment = DataGridViewContentAlignment.MiddleLeft;
            _dataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control;
            _dataGridViewCellStyle4.Font = new System.Drawing.Font("Microsoft Sans Serif",
            8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,
            0);
            _dataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText;
            _dataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            _dataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            _dataGridViewCellStyle4.WrapMode = DataGridViewTriState.True;
            this.ContentGridView.RowHeadersDefaultCellStyle = _dataGridViewCellStyle4;
            this.ContentGridView.RowHeadersVisible = false;
            // fit to all row headers
            this.ContentGridView.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;
            _dataGridViewCellStyle5.Alignment = DataGridViewContentAlignment.TopLeft;
            _dataGridViewCellStyle5.WrapMode = DataGridViewTriState.True;
            this.ContentGridView.RowsDefaultCellStyle = _dataGridViewCellStyle5;
            this.ContentGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.ContentGridView.Size = new System.Drawing.Size(453, 225);
            this.ContentGridView.StandardTab = true;
            this.ContentGridView.TabIndex = 0;
            // 
            // ActivityPageView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.ContentGridView);
            this.Name = "ActivityPageView";
            this.Padding = new System.Windows.Forms.Padding(3);
            this.Size = new System.Drawing.Size(459, 231);
            ((System.ComponentModel.ISupportInitialize)(this.ContentGridView)).EndInit();
            this.ResumeLayout(false);

        }

    }
}
