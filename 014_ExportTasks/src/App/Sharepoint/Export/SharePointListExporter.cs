/*
 * Runs the export of one SharePoint list through the engine object held in listEngine.
 * EnumerateAsync starts two passes at once. The statistics pass builds a context from the list
 * options, title and target, resolves its info through the engine, and posts it to the engine's
 * record queue. The export pass goes on only when the engine reports metadata rules for the list.
 * It then posts a metadata exporter and has the engine process a new context. Each pass catches
 * and logs its own exceptions, so one failing does not stop the other.
 */
using System;
using App.Resources;
using Diagnostics2;
using ExportApi;

namespace App.Sharepoint.Export
{
    internal partial class SharePointListExporter : ItemEnumerator
    {
        // Fields
        private ExportApi.ExportContext apiContext;
        private string listTitle;
        private readonly ExportTarget target;

        // Methods
        public SharePointListExporter(ExportTasks.SharePointListExporter exporter, ExportApi.ExportContext context, ExportOptions options, string title, ExportTarget target)
        {
            this.listTitle = string.Empty;
            this.listEngine = exporter;
            this.apiContext = context;
            this.currentList = options;
            this.listTitle = title;
            this.target = target;
        }

        public async System.Threading.Tasks.Task CalculateSharePointListStatisticsAsync()
        {
            try
            {
                ExportTasks.ExportContext context = new ExportTasks.ExportContext();
                context.TargetList = this.currentList;
                context.title = this.listTitle;
                context.definition = this.target;
                // The info must be resolved before posting, because the queued context carries it
                // to whatever consumes RecordQueue.
                context.info = await this.listEngine.ResolveItemAsync(context);
                await this.listEngine.RecordQueue.PostItemAsync(context);
            }
            catch (Exception exception)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.Д(), StringTable.З(), new string[] { exception.Message });
            }
        }

        public async System.Threading.Tasks.Task ExportSharePointListAsync()
        {
            try
            {
                // When there are no metadata rules, this pass does nothing and logs nothing.
                if (await this.listEngine.HasMetadataRulesAsync(this.currentList))
                {
                    // ConfigureAwait(false) lets the rest of this method resume on any thread-pool
                    // thread, not the caller's context.
                    await this.listEngine.MetadataHandler.PostItemAsync(new ExportTasks.MetadataExporter(this.listEngine, this.currentList)).ConfigureAwait(false);
                    // The statistics pass builds its own context object, so the two concurrent
                    // passes never share one.
                    ExportTasks.ExportContext context = new ExportTasks.ExportContext() { TargetList = this.currentList, title = this.listTitle, definition = this.target };
                    await this.listEngine.ProcessQueueItemAsync(context);
                }
            }
            catch (Exception exception)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.Д(), StringTable.Ж(), new string[] { exception.Message });
            }
        }

        async System.Threading.Tasks.Task ItemEnumerator.EnumerateAsync()
        {
            try
            {
                // Both tasks are created before either is awaited, so the passes run concurrently.
                // Because each catches its own exceptions, their tasks complete normally even when
                // a pass fails.
                await System.Threading.Tasks.Task.WhenAll(new System.Threading.Tasks.Task[] { this.CalculateSharePointListStatisticsAsync(), this.ExportSharePointListAsync() }).ConfigureAwait(false);
            }
            catch (Exception exception)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.Д(), StringTable.Е(), new string[] { exception.Message });
            }
        }
    }
}
