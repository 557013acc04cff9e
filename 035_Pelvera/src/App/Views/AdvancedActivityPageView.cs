/*
 * Shows a read-only grid between a banner label on top and a note label at the bottom, and exposes
 * them only through explicitly implemented page interfaces. Callers set the banner and footer text
 * through IBannerPage, and the description and loaded flag through IPageView. Both constructors
 * start the loaded flag as false.
 */
using System.ComponentModel;
using System.Windows.Forms;

namespace App.Views
{
    public partial class AdvancedActivityPageView : UserControl, IBannerPage, IPageView
    {
        public AdvancedActivityPageView()
        {
            InitializeComponent();
            this.ContentPageViewName = string.Empty;
            this.Description = string.Empty;
            this.Loaded = false;
        }

        /// <summary>
        /// The name given here is what IPageView.PageViewName returns. The parameterless
        /// constructor leaves it empty, and no other member sets it.
        /// </summary>
        public AdvancedActivityPageView(string PageViewName)
        {
            InitializeComponent();
            this.ContentPageViewName = PageViewName;
            this.Description = string.Empty;
            this.Loaded = false;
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
                // The note label is hidden by the designer until the first set, and then stays
                // visible even if the text is empty.
                NoteLabel.Visible = true;
                NoteLabel.Text = value;
            }
        }

        string IPageView.PageViewName
        {
            get { return ContentPageViewName; }
        }

        string IPageView.Description
        {
            get { return Description; }
            set { Description = value; }
        }

        bool IPageView.IsLoaded
        {
            get { return Loaded; }
            set { Loaded = value; }
        }

        public object PageView
        {
            get { return this; }
        }

        /// <summary>
        /// Hands out the grid typed as object, so callers must cast it to DataGridView before use.
        /// </summary>
        public object Grid
        {
            get { return ContentGrid; }
        }

        private string ContentPageViewName;
        private string Description;
        private bool Loaded;
    }
}
