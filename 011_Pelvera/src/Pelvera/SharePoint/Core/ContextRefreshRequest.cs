/*
 * Bundles what one context refresh needs: the refreshable context, the core context it exposed at
 * construction, an optional reissue action, and a task source whose Task lets a caller await a
 * true or false outcome. Every field is read-only, so only the task source's completion can change
 * later.
 */
using System;
using System.Threading.Tasks;

namespace Pelvera.SharePoint.Core
{
    internal sealed class ContextRefreshRequest
    {
        private readonly Action reissueHandler;
        private readonly TaskCompletionSource<bool> refreshResult;
        private readonly IContextRefreshable context;
        private readonly IContextCore coreContext;

        internal ContextRefreshRequest(IContextRefreshable context)
        {
            this.context = context;
            // CoreContext is read once here, so later changes to context.CoreContext are not seen,
            // and a null context gives a null core context instead of throwing.
            this.coreContext = context?.CoreContext;
            // With this constructor ReissueHandler is always null, so callers must check for null
            // before invoking it.
            this.reissueHandler = null;
            // Each request gets its own task source, so awaiting one request's Task never observes
            // another request's result.
            this.refreshResult = new TaskCompletionSource<bool>();
        }

        internal ContextRefreshRequest(IContextRefreshable context, Action reissueHandler)
        {
            this.context = context;
            this.coreContext = context?.CoreContext;
            this.reissueHandler = reissueHandler;
            this.refreshResult = new TaskCompletionSource<bool>();
        }

        internal IContextRefreshable Context
        {
            get { return context; }
        }

        internal IContextCore CoreContext
        {
            get { return coreContext; }
        }

        internal Action ReissueHandler
        {
            get { return reissueHandler; }
        }

        internal TaskCompletionSource<bool> RefreshResult
        {
            get { return refreshResult; }
        }
    }
}
