/*
 * A Windows Forms user control that fills itself with a read-only, single-selection,
 * full-row-select data grid and presents itself to a wizard through IWizardPage. The interface
 * members are implemented explicitly: they read or write the public name, description and
 * loaded-flag fields, View returns the control itself and ContentView returns the grid. A caller
 * holding only an IWizardPage can therefore reach both without casting to this class.
 */
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Pelvera.Windows.Application.Logging;

namespace ActivityViews
{
    #region ActivityPageView

    public class ActivityPageView : UserControl, IWizardPage
    {
        #region Dispose Override

        /// <summary>
        /// Releases the component container only on an explicit dispose and only when one exists;
        /// the base call then handles the control and its child controls, including the grid.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }
        #endregion

        #region Constructors

        /// <summary>
        /// Both constructors run InitializeComponent first so ContentGrid exists before any
        /// property hands it out; this one leaves the page name empty.
        /// </summary>
        public ActivityPageView()
        {
            InitializeComponent();

            viewName = string.Empty;
            viewDescription = string.Empty;
            isContentLoaded = false;
        }

        /// <summary>
        /// The given name is stored as-is and returned by IWizardPage.PageViewName; a null argument
        /// stays null.
        /// </summary>
        public ActivityPageView(string name)
        {
            InitializeComponent();

            viewName = name;
            viewDescription = string.Empty;
            isContentLoaded = false;
        }
        #endregion

        #region Interface Implementation
        /// <summary>
        /// A readonly property for storing the name of the pageview.
        /// </summary>
        string IWizardPage.PageViewName
        {
            get { return viewName; }
        }

        string IWizardPage.Description
        {
            get { return viewDescription; }
            set { viewDescription = value; }
        }

        /// <summary>
        /// Only stores a flag for callers; nothing in this class reads or changes it after
        /// construction.
        /// </summary>
        bool IWizardPage.IsLoaded
        {
            get { return isContentLoaded; }
            set { isContentLoaded = value; }
        }
        #endregion

        #region Properties

        /// <summary>
        /// A property to specify the data grid object that has to be displayed in this page.
        /// </summary>
        public object GridControl
        {
            get { return ContentGrid; }
        }

        /// <summary>
        /// A readonly property for storing the desired control.
        /// </summary>
        public object PageView
        {
            get { return this; }
        }

        object IWizardPage.View => PageView;

        object IWizardPage.ContentView => GridControl;

        #endregion

        #region Data Grid View Management

        /// <summary>
        /// A container instance.
        /// </summary>
        private IContainer components;

        /// <summary>
        /// A Data grid view instance.
        /// </summary>
        public DataGridView ContentGrid;

        /// <summary>
        /// A string instance for the page view name.
        /// </summary>
        public string viewName;

        /// <summary>
        /// A string instance for the page view description.
        /// </summary>
        public string viewDescription;

        /// <summary>
        /// A boolean instance to check whether the content has been loaded.
        /// </summary>
        public bool isContentLoaded;

        #endregion

        #region Control Initialization

        /// <summary>
        /// Initializes the contents for the usercontrol. 
        /// </summary>
        private void InitializeComponent()
        {
            DataGridViewCellStyle dataGridViewCellStyle1 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle2 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle3 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle4 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle5 = new DataGridViewCellStyle();

            this.ContentGrid = new DataGridView();
            ((System.ComponentModel.ISupportInitialize)(this.ContentGrid)).BeginInit();
            this.SuspendLayout();

            this.ContentGrid.AllowUserToAddRows = false;
            this.ContentGrid.AllowUserToDeleteRows = false;
            dataGridViewCellStyle1.BackColor = Color.WhiteSmoke;
            this.ContentGrid.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            this.ContentGrid.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders;
            dataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.TopLeft;
            dataGridViewCellStyle2.BackColor = SystemColors.Control;
            dataGridViewCellStyle2.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            dataGridViewCellStyle2.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle2.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = DataGridViewTriState.True;
            this.ContentGrid.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle2;
            this.ContentGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.TopLeft;
            dataGridViewCellStyle3.BackColor = SystemColors.Window;
            dataGridViewCellStyle3.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            dataGridViewCellStyle3.ForeColor = SystemColors.ControlText;
            dataGridViewCellStyle3.Padding = new Padding(3, 2, 3, 2);
            dataGridViewCellStyle3.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = DataGridViewTriState.True;
            this.ContentGrid.DefaultCellStyle = dataGridViewCellStyle3;
            this.ContentGrid.Dock = DockStyle.Fill;
            this.ContentGrid.GridColor = SystemColors.Control;
            this.ContentGrid.Location = new Point(3, 3);
            this.ContentGrid.MultiSelect = false;
            this.ContentGrid.Name = "ContentGridView";
            this.ContentGrid.ReadOnly = true;
            dataGridViewCellStyle4.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle4.BackColor = SystemColors.Control;
            dataGridViewCellStyle4.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            dataGridViewCellStyle4.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle4.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle4.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle4.WrapMode = DataGridViewTriState.True;
            this.ContentGrid.RowHeadersDefaultCellStyle = dataGridViewCellStyle4;
            this.ContentGrid.RowHeadersVisible = false;
            this.ContentGrid.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;
            dataGridViewCellStyle5.Alignment = DataGridViewContentAlignment.TopLeft;
            dataGridViewCellStyle5.WrapMode = DataGridViewTriState.True;
            this.ContentGrid.RowsDefaultCellStyle = dataGridViewCellStyle5;
            this.ContentGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.ContentGrid.Size = new Size(453, 225);
            this.ContentGrid.StandardTab = true;
            this.ContentGrid.TabIndex = 0;

            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.ContentGrid);
            this.Name = "ActivityPageView";
            this.Padding = new Padding(3);
            this.Size = new Size(459, 231);
            ((System.ComponentModel.ISupportInitialize)(this.ContentGrid)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

    }
    #endregion
}
