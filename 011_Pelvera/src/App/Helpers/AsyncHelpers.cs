/*
 * Routes the completion event of an asynchronous SOAP request into a completion source.
 * RunConfiguredAsync sets the result, cancellation or error, and on failure may retry through the
 * caller's retryAction or refresh the session through ClaimsContext.GlobalRefresher. The source's
 * ReissueAttemptCount is the state shared across those reissues, so the same source must be passed
 * back in when the retried request completes. RefreshSitesAsync runs the session refresh on its
 * own and returns false instead of throwing.
 */
using System;
using System.Threading;
using System.Threading.Tasks;
using App.Principals;
using Diagnostics2;
using Pelvera.SharePoint.Core;
using Pelvera.SharePoint.Core.Extensions;

namespace App.Helpers
{
    public static class AsyncHelpers
    {
        /// <summary>
        /// ایجاد منبع تسک
        /// </summary>
        /// <typeparam name="TResult">تایپ داده خواسته شده</typeparam>
        public static SoapRequestCompletionSource<TResult> CreateCompletionSource<TResult>()
        {
            return new SoapRequestCompletionSource<TResult>();
        }

        /// <summary>
        /// اجرا کردن تسک
        /// </summary>
        /// <param name="completion">منبع تسک</param>
        /// <param name="args">نتیجه اجرا شدن به صورت آماده</param>
        public static async Task RunConfiguredAsync<T>(SoapRequestCompletionSource<T> completion, System.ComponentModel.AsyncCompletedEventArgs args, ISoapRequestConfigurator configurator, Func<T> resultFactory, Action onDone, Action retryAction)
        {
            // Events for a different request carry another UserState and are ignored entirely,
            // including onDone; this reference check ties the handler to one completion source.
            if (args.UserState == completion)
            {
                if (args.Cancelled)
                {
                    completion.TrySetCanceled();
                }
                else if (args.Error != null)
                {
                    // Throttling-type errors are retried up to five times, with ReissueAttemptCount going
                    // from 0 to 5, before the error is passed on.
                    if (args.Error.Message.Contains(ResourceStrings.ezj()) || args.Error.Message.Contains(ResourceStrings.ezk()))
                    {
                        if (completion.ReissueAttemptCount <= 4 && retryAction != null)
                        {
                            LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.ezh(), ResourceStrings.ezl(), new string[] { ResourceStrings.ezm(), args.Error.Message });

                            completion.ReissueAttemptCount++;
                            // The wait grows linearly with the incremented count: 80 s, 160 s, 240
                            // s, 320 s, then 400 s. It blocks the calling thread, not just this
                            // task.
                            Thread.Sleep(80 * completion.ReissueAttemptCount * 1000);

                            retryAction.Invoke();

                            // Returning here leaves the completion unset and skips onDone, because
                            // this method runs again for the reissued request.
                            return;
                        }
                        else
                        {
                            completion.TrySetException(args.Error);
                        }
                    }
                    else
                    {
                        // Any other error gets a single session refresh. ReissueAttemptCount is raised
                        // first so a second failure goes to the exception branch below.
                        if (completion.ReissueAttemptCount == 0)
                        {
                            completion.ReissueAttemptCount++;
                            if (await ClaimsContext.GlobalRefresher.RefreshAsync(configurator as ISoapWebRequestConfigurator, retryAction))
                            {
                                // A successful refresh also returns before onDone and leaves the
                                // completion unset, as the throttling retry does.
                                return;
                            }
                            else
                            {
                                completion.TrySetException(args.Error);
                            }
                        }
                        else
                        {
                            completion.TrySetException(args.Error);
                            LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.ezh(), ResourceStrings.ezl(), new string[] { ResourceStrings.ezn(), args.Error?.Message ?? ResourceStrings.ezo() });
                        }
                    }
                }
                else
                {
                    // resultFactory is called only on this path, never for cancelled or failed
                    // requests.
                    completion.TrySetResult(resultFactory());
                }
                // Runs after every final outcome: result, cancellation or exception.
                onDone?.Invoke();
            }
        }

        /// <summary>
        /// Returns false for a null configurator or when the refresh throws; the exception is
        /// logged and not rethrown.
        /// </summary>
        public static async Task<bool> RefreshSitesAsync(ISoapRequestConfigurator configurator)
        {
            if (configurator != null)
            {
                try
                {
                    return await ClaimsContext.GlobalRefresher.RefreshAsync(configurator as ISoapWebRequestConfigurator);
                }
                catch (Exception e)
                {
                    LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.ezh(), ResourceStrings.ezi(), new string[] { e.Message });
                }
            }

            return false;
        }
    }

    /// <summary>
    /// A TaskCompletionSource that carries a mutable retry counter starting at zero.
    /// </summary>
    public sealed class RetryTaskSource<T> : TaskCompletionSource<T>
    {
        public int RetryCount { get; set; } = 0;
    }
}
