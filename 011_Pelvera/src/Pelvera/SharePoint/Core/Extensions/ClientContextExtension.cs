using Microsoft.SharePoint.Client;
using System;
using System.Net;

namespace Pelvera.SharePoint.Core.Extensions
{
    /// <summary>
    /// Custom exception class to indicate the loop stopped due to maximum allowed retries were already reached
    /// </summary>
    [Serializable]
    public class MaximumRetryAttemptedException : Exception
    {
        public MaximumRetryAttemptedException(string message) : base(message) { }
    }

    /// <summary>
    /// Extension methods for ClientContext class
    /// </summary>
    public static class ClientContextExtension
    {
        /// <summary>
        /// Executes the specified client context. This method is an extended version of ExecuteQuery which automatically handles the retry attempts when
        /// SharePoint servers are demanding more time (wait) per http requests.
        /// </summary>
        /// <param name="retryCount">Maximum number of retries. Default is 4</param>
        /// <param name="delay">Delay in seconds before retry. Default is 80 seconds</param>
        public static void ExecuteQueryWithIncrementalRetry(this ClientContext clientContext, int retryCount = 4, int delay = 80)
        {
            // Counts both throttled attempts and unsuccessful replays; the loop ends when it
            // reaches retryCount.
            int retryAttempts = 0;
            // Starts at the caller's delay and doubles after each throttled attempt, e.g. 80, 160,
            // 320, 640 seconds.
            int backoffInterval = delay;
            int retryAfterHeaderDelay = 0;

            // True only after a throttled request left a replayable client request on the
            // exception.
            bool retry = false;
            ClientRequestWrapper retryRequest = null;

            // One tracker id per call, so every log line of this call's retries can be grouped.
            var tracker = Guid.NewGuid();

            // With zero retries the loop body would never run and the method would throw
            // MaximumRetryAttemptedException without executing the query.
            if (retryCount <= 0)
                throw new ArgumentException("Provide a retry count greater than zero.");

            if (delay <= 0)
                throw new ArgumentException("Provide a delay greater than zero.");

            // Do while retry attempt is less than retry count
            while (retryAttempts < retryCount)
            {
                try
                {
                    // After a throttled call that left no replayable request, retry stays false
                    // and the whole query is executed again here.
                    if (!retry)
                    {
                        // Proceed with normal execution
                        clientContext.ExecuteQuery();
                        // Returns on the first success; exceptions other than 429 or 503 leave the
                        // loop.
                        return;
                    }

                    // Otherwise we are looping because we're being throttled
                    // First, see if this was caused by a write operation by checking for our stashed client request object
                    if (retryRequest != null && retryRequest.Value != null)
                    {
                        // Retry the previous client query 
                        clientContext.RetryQuery(retryRequest.Value);

                        // Reaching this line means RetryQuery did not throw; a throttled replay
                        // lands in the catch again.
                        Logger.WriteLine(tracker, nameof(ClientContextExtension), nameof(ExecuteQueryWithIncrementalRetry), "Reattempt succeeded");
                        return;
                    }
                    else
                    {
                        // This was a normal query

                        Logger.WriteWarning(tracker, nameof(ClientContextExtension), nameof(ExecuteQueryWithIncrementalRetry), "Retry Query was unsuccessful. Will attempt to execute the query again if required");

                        // the query will be performed again when ExecuteQuery is called again in while loop
                        retryAttempts++;
                        // Falls back to a full ExecuteQuery on the next pass.
                        retry = false;
                    }
                }
                catch (WebException wex)
                {
                    // A WebException with no HTTP response, such as a connection failure, cannot
                    // carry a status code.
                    HttpWebResponse response = wex.Response as HttpWebResponse;

                    if (response == null)
                        throw;

                    // Check if request was throttled - http status code 429
                    // Check is request failed due to server unavailable - http status code 503
                    if (response.StatusCode == (HttpStatusCode)429 || response.StatusCode == HttpStatusCode.ServiceUnavailable)
                    {
                        // First, see if this was a write operation by checking the data attached to the exception
                        retryRequest = (ClientRequestWrapper)wex.Data["ClientRequest"];
                        // The stashed request is kept in retryRequest so the next pass replays it
                        // instead of rebuilding the query.
                        if (retryRequest != null && retryRequest.Value != null)
                        {
                            // This was a throttled write operation. Perform a retry by setting the flag.
                            retry = true;
                            Logger.WriteError(tracker, nameof(ClientContextExtension), nameof(ExecuteQueryWithIncrementalRetry), response.StatusCode.ToString());
                        }
                        else
                        {
                            Logger.WriteWarning(tracker, nameof(ClientContextExtension), nameof(ExecuteQueryWithIncrementalRetry), response.StatusCode.ToString(), "Unable to fetch the retry query information from the exception source. Will execute the full query again");
                        }

                        // Get the next retry delay from header retry-after - this will return the exact specified value in the header and if we exceed the max retires then the method will throw MaximumRetryAttemptedException
                        string retryAfterHeader = response.GetResponseHeader("Retry-After");

                        // Retry-After is read only as whole seconds; a value the parse rejects,
                        // such as an HTTP date, falls back to the backoff interval.
                        if (!string.IsNullOrEmpty(retryAfterHeader))
                        {
                            // Convert retry-after to int, if it fails then set the retry wait time based on the back off value
                            if (!int.TryParse(retryAfterHeader, out retryAfterHeaderDelay))
                                retryAfterHeaderDelay = backoffInterval;
                        }
                        else
                        {
                            // Use the pre-defined value
                            retryAfterHeaderDelay = backoffInterval;
                        }
                        // Blocks the calling thread for the whole wait, e.g. 80 seconds on the
                        // first attempt without a header.
                        System.Threading.Thread.Sleep(retryAfterHeaderDelay * 1000);

                        // Increment backoff and attempt counters.
                        retryAttempts++;
                        // Doubles even when the header decided this wait, so later fallbacks still
                        // grow.
                        backoffInterval *= 2;
                    }
                    else
                    {
                        // We aren't being throttled, rethrow
                        throw;
                    }

                }
            }

            // If this ever executes, then we didn't succeed with the retries.
            throw new MaximumRetryAttemptedException($"Maximum retry attempts {retryCount}, has be attempted.");
        }
    }
}
