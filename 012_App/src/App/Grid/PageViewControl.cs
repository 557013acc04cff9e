/*
 * Provides a page of the interface holding two grids that fill the same padded area: a visible,
 * read-only DataGridView and an EditableGridView that starts hidden and can only be edited from
 * code. The explicit IPageView members read and write the public name, description and loaded
 * fields. GridControl, EditGrid and ControlHost return the grids and the control itself typed as
 * object. Both constructors must call InitializeComponent before anything touches the grids,
 * because that is where the grids are created.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.ComponentModel;
using App.Core;
using App.Events;

namespace App.Grid
{
    /// <summary>
    /// Class:          PageViewControl
    /// 
    /// Description:    A page view that hosts a read-only grid and a hidden
    ///                 editable grid.
    /// 
    /// </summary>
    public class PageViewControl : System.Windows.Forms.UserControl, IPageView
    {
        /// <summary>
        /// Name of the page view
        /// </summary>
        public string pageViewName;

        /// <summary>
        /// Description of the page view
        /// </summary>
        public string description;

        /// <summary>
        /// Indicates whether the view is loaded
        /// </summary>
        public bool isLoaded;

        /// <summary>
        /// Container of the components
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Read-only grid of the view
        /// </summary>
        public System.Windows.Forms.DataGridView gridView;

        /// <summary>
        /// Editable grid of the view
        /// </summary>
        public EditableGridView editGrid;

        /// <summary>
        /// Default class constructor.
        /// </summary>
        public PageViewControl()
        {
            // Runs first because it creates both grids; the name then defaults to empty, while the
            // other constructor takes it from the caller.
            InitializeComponent();

            pageViewName = string.Empty;
            description = string.Empty;
            isLoaded = false;
        }

        /// <summary>
        /// Overloaded class constructor
        /// </summary>
        /// <param name="strViewName">
        /// Name of the view
        /// </param>
        public PageViewControl(string strViewName)
        {
            InitializeComponent();

            this.pageViewName = strViewName;
            description = string.Empty;
            isLoaded = false;
        }

        /// <summary>
        /// Retrieves the view name
        /// </summary>
        string IPageView.PageViewName
        {
            get
            {
                return this.pageViewName;
            }
        }

        /// <summary>
        /// Gets and Sets the description
        /// </summary>
        string IPageView.Description
        {
            get
            {
                return this.description;
            }
            set
            {
                this.description = value;
            }
        }

        /// <summary>
        /// Gets or Sets the loaded state
        /// </summary>
        bool IPageView.IsLoaded
        {
            get
            {
                return this.isLoaded;
            }
            set
            {
                this.isLoaded = value;
            }
        }

        public object GridControl
        {
            get
            {
                return this.gridView;
            }
        }

        public object EditGrid
        {
            get
            {
                return this.editGrid;
            }
            set
            {
                // The cast throws InvalidCastException for any object other than an
                // EditableGridView, and null is accepted. The new grid is not added to Controls,
                // so the grid created in InitializeComponent stays hosted.
                this.editGrid = (EditableGridView)value;
            }
        }

        public object ControlHost
        {
            get
            {
                // Returns the control itself, typed as object.
                return this;
            }
        }

        /// <summary>
        /// Releases the resources used by the control
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components is never assigned in this class, so it stays null and only the base
            // disposal runs; the base control disposes the child grids held in Controls.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the layout of the control
        /// </summary>
        private void InitializeComponent()
        {
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            this.gridView = new System.Windows.Forms.DataGridView();
            this.editGrid = new EditableGridView();
            ((System.ComponentModel.ISupportInitialize)(this.gridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.editGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // gridView
            // 
            this.gridView.AllowUserToAddRows = false;
            this.gridView.AllowUserToDeleteRows = false;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke;
            this.gridView.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            this.gridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders;
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle2.Font = new System.Drawing.Font(StringTable.GridFontName(), 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.MenuBar;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.gridView.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle2;
            this.gridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle3.Font = new System.Drawing.Font(StringTable.GridFontName(), 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle3.Padding = new System.Windows.Forms.Padding(3, 2, 3, 2);
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.MenuBar;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.gridView.DefaultCellStyle = dataGridViewCellStyle3;
            this.gridView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridView.GridColor = System.Drawing.SystemColors.Control;
            this.gridView.Location = new System.Drawing.Point(3, 3);
            this.gridView.MultiSelect = false;
            this.gridView.Name = StringTable.GridViewName();
            this.gridView.ReadOnly = true;
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle4.Font = new System.Drawing.Font(StringTable.GridFontName(), 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.gridView.RowHeadersDefaultCellStyle = dataGridViewCellStyle4;
            this.gridView.RowHeadersVisible = false;
            this.gridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;
            dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft;
            dataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.gridView.RowsDefaultCellStyle = dataGridViewCellStyle5;
            this.gridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.gridView.Size = new System.Drawing.Size(453, 225);
            this.gridView.StandardTab = true;
            this.gridView.TabIndex = 0;
            // 
            // editGrid
            // 
            this.editGrid.AllowUserToAddRows = false;
            this.editGrid.AllowUserToDeleteRows = false;
            this.editGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.editGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.editGrid.ImageList = null;
            this.editGrid.Location = new System.Drawing.Point(3, 3);
            this.editGrid.Name = StringTable.EditGridName();
            this.editGrid.Size = new System.Drawing.Size(453, 225);
            this.editGrid.TabIndex = 2;
            this.editGrid.Visible = false;
            // 
            // PageViewControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.editGrid);
            this.Controls.Add(this.gridView);
            this.Name = StringTable.PageViewControlName();
            this.Padding = new System.Windows.Forms.Padding(3);
            this.Size = new System.Drawing.Size(459, 231);
            ((System.ComponentModel.ISupportInitialize)(this.gridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.editGrid)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
