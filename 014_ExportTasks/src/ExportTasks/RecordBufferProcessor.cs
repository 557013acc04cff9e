/*
 * Hands each buffered export context to the exporter's skip step and logs any failure instead of
 * letting it escape.
 */
using System;
using System.Threading.Tasks;
using App.Resources;
using Diagnostics2;

namespace ExportTasks {
    internal class RecordBufferProcessor : BufferedProcessor<ExportContext> {
        private readonly SharePointListExporter exporter;

        internal RecordBufferProcessor(SharePointListExporter exporter, string name) : base(name, 1, 1) {
            this.exporter = exporter;
        }

        protected override async Task OnBufferedExecution(ExportContext data) {
            try {
                // A null data throws here, inside the try, so it is logged like an exporter
                // failure.
                _ = data.info;
                await exporter.SkipItemAsync(data);
            } catch (Exception m) {
                // Only the message is logged, and the exception is not rethrown.
                DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.DecodeAt31514Len60(), StringTable.ReadText246(), m.Message);
            }
        }
    }
}
