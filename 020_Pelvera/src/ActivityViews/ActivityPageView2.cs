/*
 * Hosts a read-only, full-row-select grid between a banner label and a footer note label that
 * starts hidden, and exposes them through IBannerPage and IWizardPage. Banner and footer text read
 * and write the labels directly. The page name, description and loaded flag are plain fields, View
 * returns the control itself and ContentView returns the grid.
 */
using ActivityViews;
using System.ComponentModel;
using System.Windows.Forms;

namespace ActivityViews {
    public partial class ActivityPageView2 : UserControl, IBannerPage, IWizardPage {
        public ActivityPageView2() {
            InitializeComponent();
            pageViewName = string.Empty;
            description = string.Empty;
            isLoaded = false;
        }

        /// <summary>
        /// viewName is what IWizardPage.PageViewName returns; the parameterless constructor leaves
        /// it empty.
        /// </summary>
        public ActivityPageView2(string viewName) {
            InitializeComponent();
            pageViewName = viewName;
            description = string.Empty;
            isLoaded = false;
        }

        string IBannerPage.BannerText {
            get { return bannerLabel.Text; }
            set { bannerLabel.Text = value; }
        }

        string IWizardPage.PageViewName {
            get { return pageViewName; }
        }

        string IWizardPage.Description {
            get { return description; }
            set { description = value; }
        }

        bool IWizardPage.IsLoaded {
            get { return isLoaded; }
            set { isLoaded = value; }
        }

        public object GridControl {
            get { return ContentGrid; }
        }

        public object PageView {
            get { return this; }
        }

        object IWizardPage.View => PageView;

        object IWizardPage.ContentView => GridControl;

        /// <summary>
        /// Setting footer text also makes the note label visible, and it stays visible even if the
        /// text is later set to an empty string.
        /// </summary>
        string IBannerPage.FooterText {
            get { return noteLabel.Text; }
            set { noteLabel.Visible = true; noteLabel.Text = value; }
        }

        private string pageViewName;
        private string description;
        private bool isLoaded;
    }
}
