/*
 * Passes each buffered ExportContext to the exporter given at construction. For each item it first
 * logs the parent URL, the item name and the current local time, then awaits ProcessQueueItemAsync
 * on that exporter. An exception from either step is logged through WriteError with its message
 * and is not rethrown to the caller.
 */
using System;
using System.Threading.Tasks;
using static App.Resources.StringTable;
using static Diagnostics2.DiagnosticLogger;

namespace ExportTasks
{
    internal partial class BufferedExportWorker : BufferedProcessor<ExportContext>
    {
        internal BufferedExportWorker(SharePointListExporter exporter, string blockName) : base(blockName, Environment.ProcessorCount, Environment.ProcessorCount, exporter.BufferCapacity)
        {
            ExportContext = exporter;
        }
        protected override async Task OnBufferedExecution(ExportContext data)
        {
            try
            {
                GetWriter().WriteLine(Guid.Empty, WorkerLogText(), ReadText340(), new string[]
                {
                          data.Item.GetParent().GetUrl(),
                              data.Item.GetName(),
                              DateTime.Now.ToString(ReadText341())
                });
                await ExportContext.ProcessQueueItemAsync(data);
            }
            catch (Exception exception)
            {
                GetWriter().WriteError(Guid.Empty, ReadText342(), ReadText246(), new string[] { exception.Message });
            }
        }
    }
}
