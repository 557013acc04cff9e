using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Pelvera.DocKIT;
using Pelvera.Windows.Application.Logging;
using ActivityViews;

using WizardPage = Pelvera.DocKIT.Controls.Page;

namespace DocumentTools {
  public class PageChangingEventArgs {
    private WizardPage targetPage;
    private WizardPage currentPage;
    private bool cancel;

    internal PageChangingEventArgs(WizardPage current, WizardPage target) {
      currentPage = current;
      targetPage = target;
      cancel = false;
    }

    public WizardPage TargetPage {
      get {
        return targetPage;
      }
    }

    public WizardPage CurrentPage {
      get {
        return currentPage;
      }
    }

    public bool Cancel {
      get {
        return cancel;
      }

      set {
        cancel = value;
      }
    }
  }

  public class PageChangedEventArgs {
    private WizardPage oldPage;
    private WizardPage newPage;

    internal PageChangedEventArgs(WizardPage previous, WizardPage next) {
      oldPage = previous;
      newPage = next;
    }

    public WizardPage OldPage {
      get {
        return oldPage;
      }
    }

    public WizardPage NewPage {
      get {
        return newPage;
      }
    }
  }

  /// <summary>
  /// Hosts wizard pages one at a time in a filling panel and moves between them; subclasses add
  /// pages in Initialize.
  /// </summary>
  public abstract partial class WizardNavigator : IDisposable {
    private Panel hostPanel;
    private List<WizardPage> pages;
    private ITaskWizard options;

    public event TaskProgressEventHandler PageChanging;

    public event ItemSelectedHandler PageChanged;

    public abstract void Initialize();

    public WizardNavigator() {
      hostPanel = new Panel();
      hostPanel.Dock = System.Windows.Forms.DockStyle.Fill;
      hostPanel.Padding = new System.Windows.Forms.Padding(5);

      pages = new List<WizardPage>();
    }

    public int PageCount {
      get {
        return pages.Count;
      }
    }

    public WizardPage CurrentPage {
      get {
        if (hostPanel.Controls.Count == 0) {
          return null;
        }
        else {
          // The page currently shown is the panel's first child.
          return (WizardPage)hostPanel.Controls[0];
        }
      }
    }

    public Control HostControl {
      get {
        return hostPanel.Parent;
      }

      set {
        hostPanel.Parent = value;

        if ((value != null)) {
          hostPanel.Dock = System.Windows.Forms.DockStyle.Fill;
          // Attaching to a host shows the first page, because with no current page Navigate always
          // chooses pages[0].
          Navigate(Pelvera.DocKIT.PageNavigation.NextPage);
        }
      }
    }

    public ITaskWizard Options {
      get {
        return options;
      }

      set {
        options = value;
      }
    }

    /// <summary>
    /// Links the previous last page forward to this one; PreviousPage is not set here.
    /// </summary>
    protected void AddPage(WizardPage page) {
      page.Navigator = this;
      if (pages.Count != 0) {
        pages[pages.Count - 1].NextPage = page;
      }
      pages.Add(page);
    }

    public bool Navigate(PageNavigation navigation) {
      WizardPage current = CurrentPage;
      WizardPage target = null;
      PageChangingEventArgs args;
      try {
        if (current == null) {
          // With no pages added, pages[0] throws before any event fires.
          target = pages[0];
        }
        else {
          switch (navigation) {
            case PageNavigation.PreviousPage:
              if (!current.CanMoveBack()) {
                return false;
              }

              if (current.IsDirty) {
                current.Update();
              }
              target = current.PreviousPage;
              break;
            case PageNavigation.NextPage:
              if (!current.CanMoveNext()) {
                return false;
              }

              if (current.IsDirty) {
                current.Update();
              }
              target = current.NextPage;
              break;
            case PageNavigation.FinishWizard:
              if (!current.DoesPageContainValidData()) {
                return false;
              }

              if (current.IsDirty) {
                current.Update();
              }
              // Finish saves the current page and returns without changing pages or raising
              // events.
              return true;
          }
        }
        // Freezes painting of the form while pages swap to avoid flicker; the finally block always
        // unlocks it and repaints.
        RichTextRedrawHelper.LockWindowUpdate(hostPanel.FindForm().Handle);
        if (PageChanging != null) {
          args = new PageChangingEventArgs(current, target);
          PageChanging(this, args);

          if (args.Cancel) {
            // Cancelling leaves the current page in place, but the finally block still unlocks and
            // refreshes.
            return false;
          }
        }

        if (current != null) {
          // Removes the old page from the panel, so CurrentPage returns the target afterwards.
          current.Parent = null;
        }

        if (target != null) {
          target.Parent = hostPanel;
          target.Dock = System.Windows.Forms.DockStyle.Fill;
          if (target.HasDataChanged) {
            target.UpdateView();
          }
          if (target.CanFocus) {
            target.Focus();
          }
        }

        if (PageChanged != null) {
          PageChanged(this, new PageChangedEventArgs(current, target));
        }
      }
      finally {
        RichTextRedrawHelper.LockWindowUpdate(IntPtr.Zero);

        hostPanel.FindForm().Refresh();
      }
      return true;
    }

    internal int IndexOfPage(WizardPage page) {
      return pages.IndexOf(page);
    }

    public virtual void SetDirty(WizardPage page) {
    }

    #region IDisposable Members

    public void Dispose() {
      try {
        if (pages != null) {
          // Disposes pages in reverse order and logs each failure, so one failing page does not
          // stop the rest.
          for (int index = pages.Count - 1; index >= 0; --index) {
            try {
              WizardPage page = pages[index];
              if (null != page) {
                page.Dispose();
                page = null;
              }
            }
            catch (Exception ex) {
              ErrorLog.ActiveErrorLogWriter.WriteToLog("Navigator", "Dispose - in loop", ex.Message);
            }
          }

          pages.Clear();
        }
      }
      catch (Exception ex) {
        ErrorLog.ActiveErrorLogWriter.WriteToLog("Navigator", "Dispose", ex.Message);
      }
    }
    #endregion
  }
}
