/*
 * Runs each ExportContext2 that the buffered pipeline delivers through the export job's Execute,
 * and logs any failure instead of letting it propagate.
 */
using System;
using System.Threading.Tasks;
using App.Resources;
using Diagnostics2;

namespace ExportTasks
{
    /// <summary>
    /// Processes export items through the buffer
    /// </summary>
    internal sealed class ActionProcessor : BufferedProcessor<ExportContext2>
    {
        /// <summary>
        /// Export job
        /// </summary>
        private ExportJob exportJob;
        internal ActionProcessor(string buffersName) : base(buffersName)
        {

        }
        /// <summary>
        /// Passes maxCapacity for both the capacity argument and the parallelism argument of the
        /// base constructor.
        /// </summary>
        internal ActionProcessor(ExportJob exportJob, string buffersName, int maxCapacity, int maxMessagesCapacity)
            : base(buffersName, maxCapacity, maxCapacity, maxMessagesCapacity)
        {
            this.exportJob = exportJob;
        }

        protected override async Task OnBufferedExecution(ExportContext2 data)
        {
            // Catching here stops an exception from faulting the dataflow ActionBlock that calls
            // this method, which would halt the remaining items.
            try
            {
                await this.exportJob.Execute(data);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetLogService().WriteError(Guid.Empty, StringTable.DecodeAt34244Len54(), StringTable.ReadText246(), new string[] { ex.Message });
            }
        }
    }
}
