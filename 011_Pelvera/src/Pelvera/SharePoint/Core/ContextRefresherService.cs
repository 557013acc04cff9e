/*
 * Runs context refreshes one at a time through a TPL Dataflow pipeline: callers wrap a context in
 * a ContextRefreshRequest, post it to an unbounded BufferBlock, and await the request's
 * RefreshResult task. The linked ActionBlock takes one request at a time and hands it to
 * RefreshAction. RefreshAction refreshes the context when the context's current CoreContext Id
 * matches the request's CoreContext Id, and otherwise only runs the request's reissue handler. The
 * result is always set in a finally block, so awaiting callers resume. Failures are logged and
 * reported as false rather than thrown.
 */
using Pelvera.SharePoint.Core.Internal;
using System;
using System.Threading.Tasks;
using System.Threading.Tasks.Dataflow;

namespace Pelvera.SharePoint.Core
{
    public sealed class ContextRefresherService
    {
        internal ContextRefresherService()
        {
            this.requestQueue = new BufferBlock<ContextRefreshRequest>();
            // With one degree of parallelism and a capacity of one, the action block holds a
            // single request. The link offers the next buffered request only after the current
            // RefreshAction task finishes, so queued requests wait in the unbounded buffer.
            this.refreshAction = new ActionBlock<ContextRefreshRequest>(this.RefreshAction, new ExecutionDataflowBlockOptions() { MaxDegreeOfParallelism = 1, BoundedCapacity = 1 });
            // Completion propagation means completing the queue would also complete the action
            // block once the buffered requests drain.
            this.requestQueue.LinkTo(this.refreshAction, new DataflowLinkOptions() { PropagateCompletion = true });
        }

        /// <summary>
        /// Returns false without queuing when the context is null, does not support refresh, or the
        /// send is declined; any exception is logged and also gives false.
        /// </summary>
        public async Task<bool> RefreshAsync(IContextRefreshable context)
        {
            try
            {
                ContextRefreshRequest request = new ContextRefreshRequest(context);
                if (request.Context != null && request.Context.IsRefreshSupported)
                {
                    // SendAsync completes with false only when the buffer declines the request; in
                    // that case nothing would ever complete RefreshResult, so it is not awaited.
                    if (await this.requestQueue.SendAsync(request))
                    {
                        // Completes when RefreshAction calls TrySetResult in its finally block.
                        return await request.RefreshResult.Task;
                    }
                }
            }
            catch (Exception ex)
            {
                LogFactory.Default().WriteError(Guid.Empty, "ContextRefresherService", "RefreshAsync", ex.Message);
            }
            return false;
        }

        /// <summary>
        /// A configurator that does not implement IContextRefreshable casts to null, and the
        /// overload above then returns false.
        /// </summary>
        public Task<bool> RefreshAsync(ISoapWebRequestConfigurator configurator)
        {
            IContextRefreshable context = configurator as IContextRefreshable;
            return this.RefreshAsync(context);
        }

        /// <summary>
        /// Carries a reissue handler with the request. Unlike the first overload there is no
        /// try/catch, so exceptions from building or sending the request reach the caller.
        /// </summary>
        public async Task<bool> RefreshAsync(ISoapWebRequestConfigurator configurator, Action reissueHandler)
        {
            IContextRefreshable context = configurator as IContextRefreshable;
            ContextRefreshRequest request = new ContextRefreshRequest(context, reissueHandler);
            if ((request.Context != null) && request.Context.IsRefreshSupported)
            {
                if (!await this.requestQueue.SendAsync(request))
                {
                    // A declined request never reaches RefreshAction, so it is completed with
                    // false here to keep the following await from hanging.
                    request.RefreshResult.TrySetResult(false);
                }
                return await request.RefreshResult.Task;
            }
            return false;
        }

        /// <summary>
        /// True only when the context and the request's CoreContext are non-null and both Ids are
        /// equal. An exception, such as the context's own CoreContext being null, is logged and
        /// gives false.
        /// </summary>
        private bool CanProcessRequest(ContextRefreshRequest contextRequest)
        {
            try
            {
                if ((contextRequest.Context != null) && (contextRequest.CoreContext != null))
                {
                    Guid activeContextID = contextRequest.Context.CoreContext.Id;
                    Guid requestContextID = contextRequest.CoreContext.Id;
                    return activeContextID.Equals(requestContextID);
                }
            }
            catch (Exception ex)
            {
                LogFactory.Default().WriteError(Guid.Empty, "ContextRefreshService", "CanProcessRequest", ex.Message);
            }
            return false;
        }

        /// <summary>
        /// The reissue handler runs only after a successful refresh. With no handler the result is
        /// still true, but a handler that throws makes the result false even though the refresh
        /// happened.
        /// </summary>
        private async Task<bool> RefreshAndReissueAsync(ContextRefreshRequest request)
        {
            try
            {
                if (await this.RefreshContextAsync(request.Context))
                {
                    if (request.ReissueHandler != null)
                    {
                        request.ReissueHandler();
                    }
                    return true;
                }
            }
            catch(Exception ex)
            {
                LogFactory.Default().WriteError(Guid.Empty, "ContextRefreshService", "RefreshAndReissueAsync", ex.Message);
            }
            return false;
        }

        /// <summary>
        /// False when there is no handler or the handler throws; true once the handler has run.
        /// </summary>
        private bool ReissueRequest(ContextRefreshRequest request)
        {
            try
            {
                if (request.ReissueHandler != null)
                {
                    request.ReissueHandler();
                    return true;
                }
            }
            catch(Exception ex)
            {
                LogFactory.Default().WriteError(Guid.Empty, "ContextRefreshService", "Reissue", ex.Message);
            }
            return false;
        }

        /// <summary>
        /// Null context gives false without calling refresh; the outcome of a real call is logged
        /// as a warning, either "Refreshed" or "Faulted".
        /// </summary>
        private async Task<bool> RefreshContextAsync(IContextRefreshable context)
        {
            try
            {
                if (context != null)
                {
                    bool refresh = await context.RefreshContextAsync();
                    LogFactory.Default().WriteWarning(Guid.Empty, "ContextRefreshService", "RefreshContextAsync", (refresh) ? "Refreshed" : "Faulted");
                    return refresh;
                }
            }
            catch (Exception ex)
            {
                LogFactory.Default().WriteError(Guid.Empty, "ContextRefreshService", "RefreshContextAsync", ex.Message);
            }
            return false;
        }

        /// <summary>
        /// Example: a request whose Ids match and has no handler is refreshed only; matching Ids
        /// with a handler are refreshed and then reissued; mismatched or null Ids skip the refresh
        /// and only reissue.
        /// </summary>
        private async Task RefreshAction(ContextRefreshRequest request)
        {
            bool result = false;
            try
            {
                if (this.CanProcessRequest(request))
                {
                    if (request.ReissueHandler == null)
                    {
                        result = await this.RefreshContextAsync(request.Context);
                        LogFactory.Default().WriteLine(Guid.Empty, "ContextRefresherService", "RefreshAction", (result) ? "Context refreshed" : "Context refresh not happened");
                    }
                    else
                    {
                        result = await this.RefreshAndReissueAsync(request);
                        LogFactory.Default().WriteLine(Guid.Empty, "ContextRefresherService", "RefreshAction", (result) ? "Reissued" : "Reissue not happened");
                    }
                }
                else
                {
                    result = this.ReissueRequest(request);
                    LogFactory.Default().WriteLine(Guid.Empty, "ContextRefresherService", "RefreshAction", "Refreshed already, only retry HTTP request.");
                }
            }
            catch (Exception ex)
            {
                LogFactory.Default().WriteError(Guid.Empty, "ContextRefresherService", "RefreshAction", ex.Message);
            }
            finally
            {
                // TrySetResult does not throw if the result was already set, and running in
                // finally means every dequeued request releases its awaiting caller.
                request.RefreshResult.TrySetResult(result);
            }
        }

        private readonly BufferBlock<ContextRefreshRequest> requestQueue;

        private readonly ActionBlock<ContextRefreshRequest> refreshAction;
    }
}
