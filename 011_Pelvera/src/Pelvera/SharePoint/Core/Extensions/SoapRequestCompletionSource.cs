/*
 * A TaskCompletionSource that also carries a settable ReissueAttemptCount integer.
 */
using System.Threading.Tasks;

namespace Pelvera.SharePoint.Core.Extensions
{

    public sealed class SoapRequestCompletionSource<T> : TaskCompletionSource<T>
    {
        public int ReissueAttemptCount { get; set; }
    }
}
