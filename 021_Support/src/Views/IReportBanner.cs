/*
 * Declares report views with banner and footer text, and a summary view exposing its filter,
 * error, warning, ignored and success controls as untyped objects.
 */
using System.Windows.Forms;

namespace Views
{
    public interface IReportBanner : IPageView
    {
        string BannerText { get; set; }

        string FooterText { get; set; }
    }

    public interface IReportSummary : IReportBanner, IPageView
    {
        object FilterControl { get; }

        object ErrorControl { get; }

        object WarningControl { get; }

        object IgnoredControl { get; }

        object SuccessControl { get; }
    }
}
