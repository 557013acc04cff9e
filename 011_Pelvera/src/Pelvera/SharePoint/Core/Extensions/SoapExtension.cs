/*
 * Bridges event-style asynchronous completion onto a TaskCompletionSource: a completed handler
 * passes its event args here, the task ends as cancelled, faulted or with its result, and the
 * handler can then be detached.
 */
using System;
using System.Threading.Tasks;

namespace Pelvera.SharePoint.Core.Extensions
{
    public static partial class SoapExtension
    {
        public static SoapRequestCompletionSource<T> CreateSource<T>()
        {
            return new SoapRequestCompletionSource<T>();
        }

        /// <summary>
        /// Cancellation wins over an error, and getResult runs only on success; the Try* calls
        /// leave an already finished task unchanged.
        /// </summary>
        public static void TransferCompletion<T>(
        TaskCompletionSource<T> tcs, System.ComponentModel.AsyncCompletedEventArgs e,
        Func<T> getResult, Action unregisterHandler)
        {
            // Events whose UserState is another source are ignored, so one handler can serve
            // several pending calls.
            if (e.UserState == tcs)
            {
                if (e.Cancelled)
                    tcs.TrySetCanceled();
                else if (e.Error != null)
                    tcs.TrySetException(e.Error);
                else
                    tcs.TrySetResult(getResult());
                if (unregisterHandler != null)
                    unregisterHandler();
            }
        }
    }
}
