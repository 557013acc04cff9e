// 027's results viewer (Pelvera/Dockit/UIManagement/TaskActivityViewer) creates these pages by the same names and reads
// them through this part's own page contracts (Pelvera.DocKIT.Controls, as its ITaskActivityViewer): each page answers
// them with the members it already has (IActivityPageView's own members: WizardFramework.GridContainer.cs).
namespace ActivityViews
{
    public partial class ActivityPageView2 : Pelvera.DocKIT.Controls.IAdvancedActivityPageView
    {
        string Pelvera.DocKIT.Controls.IAdvancedActivityPageView.BannerText
        {
            get { return ((IBannerPage)this).BannerText; }
            set { ((IBannerPage)this).BannerText = value; }
        }
        string Pelvera.DocKIT.Controls.IAdvancedActivityPageView.FooterText
        {
            get { return ((IBannerPage)this).FooterText; }
            set { ((IBannerPage)this).FooterText = value; }
        }
    }

    public partial class FilterableActivityPageView : Pelvera.DocKIT.Controls.IFilterableActivityPageView
    {
        string Pelvera.DocKIT.Controls.IAdvancedActivityPageView.BannerText
        {
            get { return ((IBannerPage)this).BannerText; }
            set { ((IBannerPage)this).BannerText = value; }
        }
        string Pelvera.DocKIT.Controls.IAdvancedActivityPageView.FooterText
        {
            get { return ((IBannerPage)this).FooterText; }
            set { ((IBannerPage)this).FooterText = value; }
        }
        object Pelvera.DocKIT.Controls.IFilterableActivityPageView.FilterControl { get { return ((IValidationPage)this).FilterControl; } }
        object Pelvera.DocKIT.Controls.IFilterableActivityPageView.ErrorControl { get { return ((IValidationPage)this).ErrorControl; } }
        object Pelvera.DocKIT.Controls.IFilterableActivityPageView.WarningControl { get { return ((IValidationPage)this).WarningControl; } }
        object Pelvera.DocKIT.Controls.IFilterableActivityPageView.IgnoredControl { get { return ((IValidationPage)this).IgnoredControl; } }
        object Pelvera.DocKIT.Controls.IFilterableActivityPageView.SuccessControl { get { return ((IValidationPage)this).SuccessControl; } }
    }

    public partial class ActivityPageBrowserView : Pelvera.DocKIT.Controls.IAdvancedActivityPageView
    {
        string Pelvera.DocKIT.Controls.IAdvancedActivityPageView.BannerText
        {
            get { return ((IBannerPage)this).BannerText; }
            set { ((IBannerPage)this).BannerText = value; }
        }
        string Pelvera.DocKIT.Controls.IAdvancedActivityPageView.FooterText
        {
            get { return ((IBannerPage)this).FooterText; }
            set { ((IBannerPage)this).FooterText = value; }
        }
    }
}
