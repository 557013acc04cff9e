// The list updater's results viewer (022's UpdateTaskActivityViewer) keeps all its pages, the browser pages
// (settings, resolution) too, as banner pages and gives each a banner and footer text. A browser page has no
// banner label: it keeps the texts for whoever reads them.
namespace ActivityViews
{
    public partial class ActivityPageBrowserView : IBannerPage
    {
        private string bannerText = string.Empty;
        private string footerText = string.Empty;

        string IBannerPage.BannerText
        {
            get { return bannerText; }
            set { bannerText = value; }
        }

        string IBannerPage.FooterText
        {
            get { return footerText; }
            set { footerText = value; }
        }
    }
}
