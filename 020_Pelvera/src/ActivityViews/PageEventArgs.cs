using Pelvera.DocKIT;

using ActivityPage = Pelvera.DocKIT.Controls.Page;

namespace ActivityViews {
  /// <summary>
  /// Carries the activity page an event refers to.
  /// </summary>
  public class PageEventArgs {
    private ActivityPage page;

    public PageEventArgs(ActivityPage activityPage) {
      page = activityPage;
    }

    public ActivityPage Page {
      get {
        return page;
      }
    }
  }

  /// <summary>
  /// Lets a handler set Cancel to stop the page action; the private constructor forces callers to
  /// give a page.
  /// </summary>
  public class PageCancelArgs : System.ComponentModel.CancelEventArgs {
    private ActivityPage page;

    private PageCancelArgs() : base() { }

    public PageCancelArgs(ActivityPage activityPage) {
      page = activityPage;
    }

    public ActivityPage Page {
      get {
        return page;
      }
    }
  }

  public class PageEnterArgs : PageEventArgs {
    public PageEnterArgs(ActivityPage activityPage) : base(activityPage) {
    }
  }

  /// <summary>
  /// Cancel form used during page validation; its only public constructor also requires a page.
  /// </summary>
  public class PageCancelValidationArgs : System.ComponentModel.CancelEventArgs {
    private ActivityPage page;

    private PageCancelValidationArgs() : base()    {
    }

    public PageCancelValidationArgs(ActivityPage activityPage) {
      page = activityPage;
    }

    public ActivityPage Page {
      get {
        return page;
      }
    }
  }

  /// <summary>
  /// Raised when leaving a page; adds nothing to PageEventArgs except the type, which tells leaving
  /// apart from entering.
  /// </summary>
  public class PageLeaveArgs : PageEventArgs {
    public PageLeaveArgs(ActivityPage activityPage) 
      : base(activityPage) {
    }

  }

}
