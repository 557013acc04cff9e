using System;
using System.Threading.Tasks;
using System.Threading.Tasks.Dataflow;
using App.Resources;
using Diagnostics2;
using ExportApi;

namespace ExportTasks
{
    /// <summary>
    /// Process buffer class
    /// </summary>
    /// <typeparam name="T"></typeparam>
    internal abstract partial class BufferedProcessor<T>
    {
        /// <summary>
        /// save custom properties
        /// </summary>
        private BufferBlock<T> bufferBlock;
        private ActionBlock<T> actionBlock;
        private int maxCapacity, maxDegreeOfParallelism, maxMessagesCapacity;
        private string buffersName;
        private Guid guidID = Guid.NewGuid();

        /// <summary>
        /// Executes a buffered item
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        protected abstract Task OnBufferedExecution(T data);

        /// <summary>
        /// Class constructor
        /// </summary>
        /// <param name="buffersName"></param>
        internal BufferedProcessor(string buffersName) : this(buffersName, Environment.ProcessorCount, Environment.ProcessorCount, 32)
        {

        }

        /// <summary>
        /// Class constructor
        /// </summary>
        /// <param name="buffersName"></param>
        /// <param name="maxCapacity"></param>
        /// <param name="maxMessagesCapacity"></param>
        internal BufferedProcessor(string buffersName, int maxCapacity, int maxMessagesCapacity) : this(buffersName, maxCapacity, maxCapacity, maxMessagesCapacity)
        {

        }

        /// <summary>
        /// Class constructor
        /// </summary>
        /// <param name="buffersName"></param>
        /// <param name="maxCapacity"></param>
        /// <param name="maxDegreeOfParallelism"></param>
        /// <param name="maxMessagesCapacity"></param>
        internal BufferedProcessor(string buffersName, int maxCapacity, int maxDegreeOfParallelism, int maxMessagesCapacity)
        {
            // This overwrites the GUID made by the field initialiser, so each instance gets one id
            // that tags all its diagnostics.
            this.guidID = Guid.NewGuid();
            this.buffersName = buffersName;
            this.maxDegreeOfParallelism = maxDegreeOfParallelism;
            this.maxCapacity = maxCapacity;
            this.maxMessagesCapacity = maxMessagesCapacity;

            // The buffer's bound is maxCapacity; once full, SendAsync waits instead of queueing
            // more, which throttles the producer.
            this.bufferBlock = new BufferBlock<T>(new DataflowBlockOptions { BoundedCapacity = this.maxCapacity });
            // The arguments are crossed: maxDegreeOfParallelism sets the action block's bound and
            // maxMessagesCapacity sets its parallelism. With the default constructor that gives a
            // bound of ProcessorCount and a parallelism of 32, but running items can never exceed
            // the bound.
            this.actionBlock = new ActionBlock<T>(new Func<T, Task>(this.ExecuteAsync),
                                                  new ExecutionDataflowBlockOptions
                                                  {
                                                      BoundedCapacity = maxDegreeOfParallelism,
                                                      MaxDegreeOfParallelism = maxMessagesCapacity
                                                  });

            // PropagateCompletion lets completing the buffer also complete the action block once
            // it drains, which CompleteAsync depends on.
            this.bufferBlock.LinkTo(this.actionBlock, new DataflowLinkOptions { PropagateCompletion = true });
        }

        /// <summary>
        /// Decides whether a data item is accepted for processing
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        protected virtual bool ValidateBuffering(T data)
        {
            return true;
        }

        /// <summary>
        /// Add buffer data to processing
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        internal async Task PostAsync(T data)
        {
            try
            {
                // Items a subclass rejects are dropped silently, with no log entry.
                bool _buffer = this.ValidateBuffering(data);

                if (_buffer)
                {
                    // SendAsync returns false when the block has completed or declines the item,
                    // for example after CompleteAsync; that item is logged and lost.
                    if (!await this.bufferBlock.SendAsync(data))
                    {
                        DiagnosticLogger.GetLogService().WriteError(this.guidID, StringTable.DecodeAt18402Len48(), StringTable.DecodeAt15304Len16(), new string[] { StringTable.DecodeAt29280Len106(), data.ToString() });
                    }
                }
            }
            catch (Exception ex)
            {
                // A null data value makes data.ToString() throw here again, inside the catch.
                DiagnosticLogger.GetLogService().WriteError(this.guidID, this.buffersName, StringTable.DecodeAt18402Len48(), new string[] { StringTable.ReadText315(), StringTable.DecodeAt27034Len72(), data.ToString(), ex.Message });
            }
        }

        /// <summary>
        /// Wait for all buffer to completed
        /// </summary>
        /// <returns></returns>
        public async Task CompleteAsync()
        {
            try
            {
                //wait for the all the messages to get processed
                this.bufferBlock.Complete();
                // Awaiting both completions waits until every accepted item has finished; a
                // faulted block rethrows here and is logged.
                await Task.WhenAll(bufferBlock.Completion, this.actionBlock.Completion);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetLogService().WriteError(this.guidID, this.buffersName, StringTable.DecodeAt18402Len48(), new string[] { StringTable.DecodeAt25438Len32(), ex.Message });
            }
        }

        /// <summary>
        /// Runs the buffered execution for an item
        /// </summary>
        /// <param name="service"></param>
        /// <returns></returns>
        private async Task ExecuteAsync(T service)
        {
            // The hook runs on the worker before each item, so it must tolerate concurrent calls.
            ExportHooks.BeforeExecution();
            await this.OnBufferedExecution(service);
        }
    }
}
