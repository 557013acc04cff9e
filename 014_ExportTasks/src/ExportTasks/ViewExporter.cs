/*
 * Exports a list's views according to the task's view option: the default view, every visible
 * view, or views picked by name. Each chosen view is loaded and then passed to ProcessItemAsync,
 * which runs ItemExporter6 on it. Only the first view exported in a run gets includeHidden set to
 * true. After the views are exported, RunAsync records an overall result from the exporter's state
 * flags.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using App.Resources;
using App.Sharepoint.Export;
using DiagnosticLogger = Diagnostics2.DiagnosticLogger;
using EvalLimitGuard = Metrics.EvalLimitGuard;
using ExportViewOption = Pelvera.SPListX.Exporting.Model.ViewOptions.ExportViewOption;
using IListItem = ExportApi.IListItem;

namespace ExportTasks
{
  internal partial class ViewExporter
  {
    private readonly string exportPath;
    private readonly ExportTarget definition;
    private readonly ExportContext context;

    internal ViewExporter(SharePointListExporter exporter, ExportContext context, string exportPath)
    {
      this.exportPath = string.Empty;
      this.exporter = exporter;
      this.source = context.source;
      this.exportPath = exportPath;
      this.definition = context.definition;
      this.context = context;
    }

    internal async Task RunAsync()
    {
      // If the option matches none of these cases, nothing is exported, but a result is still
      // recorded below.
      switch (SharePointListExporter.TaskSettings.ViewOptions.ViewColumnOptionType)
      {
        case ExportViewOption.DefaultView:
          await this.ExportDefaultViewAsync();
          break;
        case ExportViewOption.AllViews:
          await this.ExportAllViewsAsync();
          break;
        case ExportViewOption.SpecificViews:
          await this.ExportNamedViewsAsync();
          break;
      }
      // The checks run in priority order: a halted export outranks cancellation, which outranks
      // the evaluation limit. Complete is recorded only when none of them apply.
      if (!this.exporter.CanProceed)
        this.exporter.Result = SharePointListExporter.ExportResult.CouldntContinue;
      else if (this.exporter.IsCancelled)
        this.exporter.Result = SharePointListExporter.ExportResult.InCompleteByCancellation;
      else if (!EvalLimitGuard.IsWithinLimit())
        this.exporter.Result = SharePointListExporter.ExportResult.InCompleteByEvalLimit;
      else
        this.exporter.Result = SharePointListExporter.ExportResult.Complete;
    }

    /// <summary>
    /// Exceptions are caught and logged here, so a failing view does not stop the views after it.
    /// </summary>
    internal async Task ProcessItemAsync(IListItem item, bool includeHidden)
    {
      try
      {
        ItemExporter6 itemExporter = new ItemExporter6(this.exporter, this.context, item, this.exportPath, includeHidden);
        await itemExporter.ExportAsync();
        // The counter rises only for RootSite, SubSite or List targets. A null context or
        // definition gives a null type and no count. Interlocked keeps the increment atomic.
        SharePointListExporter.ItemType? itemType = this.context?.definition?.ItemType;
        if (itemType == SharePointListExporter.ItemType.RootSite
            || itemType == SharePointListExporter.ItemType.SubSite
            || itemType == SharePointListExporter.ItemType.List)
          Interlocked.Increment(ref this.exporter.Counters.ExportedViews);
      }
      catch (Exception ex)
      {
        DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.ReadText241(), StringTable.ReadText244(), new string[1]
        {
          ex.Message
        });
      }
    }

    private async Task ExportNamedViewsAsync()
    {
      try
      {
        IList<IListItem> views = await this.source.GetViewsAsync();
        List<string> viewNames = SharePointListExporter.TaskSettings.ViewOptions.ViewNames;
        bool isFirst = true;
        // Views are exported in the order of the configured names. A repeated name exports its
        // view again. isFirst flips only when a name matches a view.
        foreach (string viewName in viewNames)
        {
          // Names match case-insensitively, and hidden views never match.
          IListItem view = views.FirstOrDefault<IListItem>(item =>
          {
            if (string.Equals(item.GetName(), viewName, StringComparison.InvariantCultureIgnoreCase))
              return !item.IsHidden();
            return false;
          });
          if (view != null)
          {
            await view.LoadAsync();
            await this.ProcessItemAsync(view, isFirst);
            isFirst = false;
          }
        }
      }
      catch (Exception ex)
      {
        // The try covers the whole loop, so one exception skips all remaining names. A null source
        // title is replaced with fallback text.
        DiagnosticLogger.GetInstance().WriteError(this.source.GetId(), StringTable.ReadText241(), StringTable.ReadText242(), new string[2]
        {
          this.source?.GetTitle() ?? StringTable.ReadText243(),
          ex.Message
        });
      }
    }

    private async Task ExportDefaultViewAsync()
    {
      IList<IListItem> views = await this.source.GetViewsAsync();
      // If no view reports IsDefault, nothing is exported.
      IListItem defaultView = views.Where<IListItem>(item => item.IsDefault()).FirstOrDefault<IListItem>();
      if (defaultView != null)
      {
        await defaultView.LoadAsync();
        await this.ProcessItemAsync(defaultView, true);
      }
    }

    private async Task ExportAllViewsAsync()
    {
      IList<IListItem> views = await this.source.GetViewsAsync();
      bool isFirst = true;
      foreach (IListItem current in views)
      {
        // Null, unnamed and hidden views are skipped. For example, with views [hidden A, B, C], B
        // gets includeHidden true and C gets false.
        if (current != null && !string.IsNullOrEmpty(current.GetName()) && !current.IsHidden())
        {
          await current.LoadAsync();
          await this.ProcessItemAsync(current, isFirst);
          isFirst = false;
        }
      }
    }
  }
}
