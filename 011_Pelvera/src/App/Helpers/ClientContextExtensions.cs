/*
 * Runs a SharePoint CSOM query and, when the server throttles it with 429 or 503, waits and
 * replays the captured request instead of rebuilding it. The first pass calls ExecuteQuery. A
 * throttled WebException supplies a ClientRequestWrapper from its Data, and the next pass hands
 * that wrapper to RetryQuery. Any other failure is rethrown unchanged, and running out of attempts
 * ends in MaximumRetryAttemptedException.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Net;
using System.Threading;
using Diagnostics2;

namespace App.Helpers
{
    /// <summary>
    /// Extensions for ClientContext
    /// </summary>
    public static class ClientContextExtensions
    {
        /// <summary>
        /// Executes the query and retries it when the server answers with HTTP 429 Too Many Requests
        /// or 503 Service Unavailable, waiting for the delay given in the Retry-After header.
        /// </summary>
        /// <param name="clientContext"></param>
        public static void ExecuteQueryWithRetry(this ClientContext clientContext, int retryCount = 4, int delay = 80)
        {
            int attempts = 0;
            // pDelay is the fallback wait in seconds and is doubled after each throttled attempt.
            int pDelay = delay;
            int retryAfter = 0;
            bool needToRetry = false;
            ClientRequestWrapper clientRequestWrapper = null;
            Guid operationGuid = Guid.NewGuid();

            // Both limits must be positive; zero or negative values throw before any request is
            // sent.
            if (retryCount <= 0)
            {
                throw new ArgumentException(ResourceStrings.fqv());
            }
            if (delay <= 0)
            {
                throw new ArgumentException(ResourceStrings.fqw());
            }
            // attempts counts throttled failures. With the default of 4, a request throttled every
            // time is sent four times, with a wait after each, before the exception.
            while (attempts < retryCount)
            {
                try
                {
                    if (!needToRetry)
                    {
                        clientContext.ExecuteQuery();
                        return;
                    }
                    else
                    {
                        if (clientRequestWrapper != null && clientRequestWrapper.Value != null)
                        {
                            // RetryQuery replays the request captured by the failed execution; if
                            // it is throttled again, the catch below runs once more.
                            clientContext.RetryQuery(clientRequestWrapper.Value);
                            LogHost.GetActiveLogWriter().WriteLine(operationGuid, ResourceStrings.fqx(), ResourceStrings.fqy(), new string[] { ResourceStrings.fmk() });
                            return;
                        }
                        else
                        {
                            LogHost.GetActiveLogWriter().WriteWarning(operationGuid, ResourceStrings.fqx(), ResourceStrings.fqy(), new string[] { ResourceStrings.fqz() });
                        }
                    }
                    attempts++;
                    needToRetry = false;
                }
                catch (WebException we)
                {
                    HttpWebResponse response = we.Response as HttpWebResponse;

                    if (response != null)
                    {
                        if (response.StatusCode == (HttpStatusCode)429 || response.StatusCode == HttpStatusCode.ServiceUnavailable)
                        {
                            clientRequestWrapper = we.Data[ResourceStrings.fra()] as ClientRequestWrapper;
                            // A missing wrapper only logs a warning, and needToRetry is left as it
                            // was.
                            if (clientRequestWrapper != null && clientRequestWrapper.Value != null)
                            {
                                needToRetry = true;
                                LogHost.GetActiveLogWriter().WriteError(operationGuid, ResourceStrings.fqx(), ResourceStrings.fqy(), new string[] { response.StatusCode.ToString() });
                            }
                            else
                            {
                                LogHost.GetActiveLogWriter().WriteWarning(operationGuid, ResourceStrings.fqx(), ResourceStrings.fqy(), new string[] { response.StatusCode.ToString(), ResourceStrings.frb() });
                            }

                            string retryAfterHeader = response.GetResponseHeader(ResourceStrings.frc());
                            if (!string.IsNullOrEmpty(retryAfterHeader))
                            {
                                // The header is read as whole seconds. A missing header or a value
                                // that is not an integer falls back to pDelay, so with the
                                // defaults the waits are 80, 160, 320 and 640 seconds.
                                if (!Int32.TryParse(retryAfterHeader, out retryAfter))
                                {
                                    retryAfter = pDelay;
                                }
                            }
                            else
                            {
                                retryAfter = pDelay;
                            }

                            System.Threading.Thread.Sleep(retryAfter * 1000);
                            attempts++;
                            pDelay *= 2;
                        }
                        else throw;
                    }
                    else
                    {
                        // A WebException with no HTTP response, such as a failed connection,
                        // propagates unchanged.
                        throw;
                    }
                }
            }
            // Reached once attempts reaches retryCount without a successful call; the message is
            // formatted with retryCount.
            throw new Pelvera.SharePoint.Core.Extensions.MaximumRetryAttemptedException(string.Format(ResourceStrings.frd(), retryCount));
        }
    }
}
