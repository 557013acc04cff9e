/*
 * Resolves each buffered ExportContext through the list exporter and stores the result in its info
 * field. It then posts the same object to PrimaryQueue and, after that completes, to
 * SecondaryQueue. Both consumers therefore receive one shared instance. An exception, including
 * one from the first post, skips the remaining steps and is only logged.
 */
using System;
using System.Threading.Tasks;
using static App.Resources.StringTable;
using static Diagnostics2.DiagnosticLogger;

namespace ExportTasks
{
    internal partial class ServiceDataWorker : BufferedProcessor<ExportContext>
    {
        internal ServiceDataWorker(SharePointListExporter exporter, string blockName) : base(blockName, Environment.ProcessorCount, 1, 1)
        {
            listExporter = exporter;
        }
        protected override async Task OnBufferedExecution(ExportContext serviceData)
        {
            try
            {
                serviceData.info = await listExporter.ResolveItemAsync(serviceData);
                await listExporter.PrimaryQueue.PostAsync(serviceData);
                await listExporter.SecondaryQueue.PostAsync(serviceData);
            }
            catch (Exception exception)
            {
                GetWriter().WriteError(Guid.Empty, ReadText245(), ReadText246(), new string[] { exception.Message });
            }
        }
    }
}
