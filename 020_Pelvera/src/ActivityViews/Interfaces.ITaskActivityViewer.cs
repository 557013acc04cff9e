/*
 * Defines the contracts for wizard pages and the delegate signatures for page events. IWizardPage
 * is the base every page has: a view name, a description, a load flag and two view objects.
 * IBannerPage adds banner and footer text, and IValidationPage adds five result-category controls
 * on top of a banner page.
 */
using System;
namespace ActivityViews
{
    public interface IValidationPage:IBannerPage,IWizardPage
    {
        object FilterControl { get; }
        object ErrorControl { get; }
        object WarningControl { get; }
        object IgnoredControl { get; }
        object SuccessControl { get; }
    }

    public interface IBannerPage:IWizardPage
    {
        String BannerText { get; set; }
        string FooterText { get; set; }
    }

    public delegate void SectionEventHandler(object sender, PageLeaveArgs e);

    public delegate void StepEventHandler(object sender, PageCancelValidationArgs e);

    public delegate void ItemChangedHandler(object sender, PageCancelArgs e);

    public delegate void PageSelectedHandler(ITaskActivityLog Sender);

    public interface IWizardPage
    {
        string PageViewName { get; }
        string Description { get; set; }
        bool IsLoaded { get; set; }
        Object View { get; }
        Object ContentView { get; }
    }

    public delegate void PageCompletedHandler(object sender, PageEnterArgs e);
}
