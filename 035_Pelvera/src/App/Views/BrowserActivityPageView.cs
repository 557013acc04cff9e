/*
 * Hosts a browser control inside a bordered panel, between a banner label and a note label. These
 * are exposed through IBannerPage and IPageView. The name, summary and loaded flag are public
 * fields, so code can change them directly as well as through IPageView. PageViewName has no
 * setter, so only the ViewName field can change it after construction.
 */
using System.ComponentModel;
using System.Windows.Forms;

namespace App.Views
{
    public partial class BrowserActivityPageView : UserControl, IBannerPage, IPageView
    {
        public BrowserActivityPageView()
        {
            InitializeComponent();
            this.ViewName = string.Empty;
            this.Summary = string.Empty;
            this.Loaded = false;
        }

        public BrowserActivityPageView(string PageViewName)
        {
            InitializeComponent();
            this.ViewName = PageViewName;
            this.Summary = string.Empty;
            this.Loaded = false;
        }

        string IPageView.PageViewName
        {
            get { return ViewName; }
        }

        string IPageView.Description
        {
            get { return Summary; }
            set { Summary = value; }
        }

        bool IPageView.IsLoaded
        {
            get { return Loaded; }
            set { Loaded = value; }
        }

        /// <summary>
        /// Returns the browser typed as object, so callers must cast it to WebBrowser before use.
        /// </summary>
        public object Content
        {
            get { return ContentBrowserView; }
        }

        public object Page
        {
            get { return this; }
        }

        ///<summary>Gets or sets the text for the content banner.</summary>
        string IBannerPage.BannerText
        {
            get { return ContentBanner.Text; }
            set { ContentBanner.Text = value; }
        }

        ///<summary>Gets or sets the text displayed in the bottom of the content grid.</summary>
        string IBannerPage.FooterText
        {
            get { return NoteLabel.Text; }
            set
            {
                // The footer is hidden by the designer, and any assignment shows it, even an empty
                // string.
                NoteLabel.Visible = true;
                NoteLabel.Text = value;
            }
        }

        public string ViewName;
        public string Summary;
        public bool Loaded;
    }
}
