// The activity-log dialog of the importer's other version (027's SharePointConnection.ActivityLogDialog) shows each page
// of its viewer that is a WizardFramework.GridContainer, and the viewer's pages are these three pages of part 020
// (the grid page with its banner, the filterable page, the browser page). GridContainer is that common type: an
// activity page (Pelvera.DocKIT.Controls.IActivityPageView) under the name the dialog casts to; each page answers it
// with what it answers as IWizardPage.
namespace WizardFramework
{
    public interface GridContainer : Pelvera.DocKIT.Controls.IActivityPageView
    {
    }
}

namespace ActivityViews
{
    public partial class ActivityPageView2 : WizardFramework.GridContainer
    {
        string Pelvera.DocKIT.Controls.IActivityPageView.Description
        {
            get { return ((IWizardPage)this).Description; }
            set { ((IWizardPage)this).Description = value; }
        }
        bool Pelvera.DocKIT.Controls.IActivityPageView.IsLoaded
        {
            get { return ((IWizardPage)this).IsLoaded; }
            set { ((IWizardPage)this).IsLoaded = value; }
        }
        string Pelvera.DocKIT.Controls.IActivityPageView.PageViewName => ((IWizardPage)this).PageViewName;
        object Pelvera.DocKIT.Controls.IActivityPageView.View => ((IWizardPage)this).View;
        object Pelvera.DocKIT.Controls.IActivityPageView.ContentView => ((IWizardPage)this).ContentView;
    }

    public partial class FilterableActivityPageView : WizardFramework.GridContainer
    {
        string Pelvera.DocKIT.Controls.IActivityPageView.Description
        {
            get { return ((IWizardPage)this).Description; }
            set { ((IWizardPage)this).Description = value; }
        }
        bool Pelvera.DocKIT.Controls.IActivityPageView.IsLoaded
        {
            get { return ((IWizardPage)this).IsLoaded; }
            set { ((IWizardPage)this).IsLoaded = value; }
        }
        string Pelvera.DocKIT.Controls.IActivityPageView.PageViewName => ((IWizardPage)this).PageViewName;
        object Pelvera.DocKIT.Controls.IActivityPageView.View => ((IWizardPage)this).View;
        object Pelvera.DocKIT.Controls.IActivityPageView.ContentView => ((IWizardPage)this).ContentView;
    }

    public partial class ActivityPageBrowserView : WizardFramework.GridContainer
    {
        string Pelvera.DocKIT.Controls.IActivityPageView.Description
        {
            get { return ((IWizardPage)this).Description; }
            set { ((IWizardPage)this).Description = value; }
        }
        bool Pelvera.DocKIT.Controls.IActivityPageView.IsLoaded
        {
            get { return ((IWizardPage)this).IsLoaded; }
            set { ((IWizardPage)this).IsLoaded = value; }
        }
        string Pelvera.DocKIT.Controls.IActivityPageView.PageViewName => ((IWizardPage)this).PageViewName;
        object Pelvera.DocKIT.Controls.IActivityPageView.View => ((IWizardPage)this).View;
        object Pelvera.DocKIT.Controls.IActivityPageView.ContentView => ((IWizardPage)this).ContentView;
    }
}
