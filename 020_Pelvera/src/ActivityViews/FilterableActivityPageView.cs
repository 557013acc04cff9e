/*
 * A WinForms user control that hands its designer-built banner label, filter toolbar and read-only
 * grid to callers through three page interfaces, as plain objects they must cast. It keeps a page
 * name, description and loaded flag that callers set and read through IWizardPage. The default
 * constructor selects item 1 of the group-by combo, "Source Path". The two-argument constructor
 * leaves the combo without a selection and shows or hides the "Group by:" label based on selId.
 */
using System.Windows.Forms;

namespace ActivityViews
{
    public partial class FilterableActivityPageView : UserControl, IValidationPage, IBannerPage, IWizardPage
    {
        private string pageViewName;
        private string description;
        private bool isLoaded;

        public FilterableActivityPageView()
        {
            InitializeComponent();
            this.pageViewName = string.Empty;
            this.description = string.Empty;
            this.isLoaded = false;
            this.contentFilterCombo.SelectedIndex = 1;
        }

        public FilterableActivityPageView(string nameOfTheClass,string selId)
        {
            InitializeComponent();
            this.pageViewName = nameOfTheClass;
            this.description = string.Empty;
            this.isLoaded = false;
            // The label is hidden only for the exact value "T301"; any other selId, null included,
            // shows it.
            if (selId=="T301")
                this.groupByLabel.Visible = false;
            else
                this.groupByLabel.Visible = true;
        }


        /// <summary>
        /// Each returns the live toolbar item, so checking state and selection read through these
        /// match what the user sees.
        /// </summary>
        object IValidationPage.FilterControl { get { return this.contentFilterCombo; } }
        object IValidationPage.ErrorControl { get { return this.errorsCheckBox; } }
        object IValidationPage.IgnoredControl { get { return this.ignoresCheckbox; } }
        object IValidationPage.WarningControl { get { return this.warningsCheckbox; } }
        object IValidationPage.SuccessControl { get { return this.successCheckbox; } }

        string IBannerPage.BannerText 
        {
            get { return this.contentBanner.Text; }
            set 
            {
                this.contentBanner.Text = value;
            }
        }

        string IWizardPage.PageViewName  { get { return this.pageViewName; } }
        string IWizardPage.Description
        {
            get { return this.description; }
            set { this.description = value; }
        }
        bool IWizardPage.IsLoaded
        {
            get { return this.isLoaded; }
            set { this.isLoaded = value; }
        }

        /// <summary>
        /// These public members also back IWizardPage.View and ContentView below, so both routes
        /// reach the same instances.
        /// </summary>
        public object ContentGridControl { get { return this.contentGridView; } }
        public object ViewHost { get { return this; } }
        object IWizardPage.View => ViewHost;
        object IWizardPage.ContentView => ContentGridControl;

        /// <summary>
        /// Reads always give an empty string and assignments are discarded; only BannerText is
        /// stored, in the label.
        /// </summary>
        string IBannerPage.FooterText
        {
            get
            {
                return "";
            }
            set
            {
            }
        }
    }
}
