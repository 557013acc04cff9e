namespace App.Views
{
    /// <summary>
    /// A page of the activity log viewer, addressed by its view name.
    /// </summary>
    public interface IPageView
    {
        string PageViewName { get; }
        string Description { get; set; }
        bool IsLoaded { get; set; }
    }

    /// <summary>
    /// A page with a banner and a footer text.
    /// </summary>
    public interface IBannerPage
    {
        string BannerText { get; set; }
        string FooterText { get; set; }
    }

    /// <summary>
    /// A page whose rows can be filtered by result and grouped, with a resolution tip browser.
    /// </summary>
    public interface IAdvancedPageView
    {
        object FilterControl { get; }
        object ErrorControl { get; }
        object IgnoredControl { get; }
        object WarningControl { get; }
        object SuccessControl { get; }
        object StatusControl { get; }
        object GroupByControl { get; }
        object ResolutionTipBrowserControl { get; }
        object ShowResolutionTipControl { get; }
        object SimpleViewControl { get; }
        object AdvancedViewControl { get; }
        object ViewByControl { get; }
        object ViewFilterControl { get; }
    }
}
