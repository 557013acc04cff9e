/*
 * Raises ProcessStatusUpdate events carrying a status text and a completion percentage that is
 * remembered between calls. The two-argument overload stores the percentage only when it lies
 * between 0 and 100. The one-argument overload always reuses the stored value, which starts at 0.
 */
using System.Runtime.CompilerServices;

namespace Pelvera.Office.Application.UI
{
    internal class ProcessStatusUpdateEventSource : IProcessStatusUpdatable
    {
        private int previousPercentageCompleted;
        private IProcessStatusUpdatable.ProcessStatusUpdateEventHandler ProcessStatusUpdateEvent;

        public ProcessStatusUpdateEventSource()
        {
            previousPercentageCompleted = 0;
        }

        public event IProcessStatusUpdatable.ProcessStatusUpdateEventHandler ProcessStatusUpdate
        {
            // Add and remove lock the instance, so concurrent subscriptions cannot overwrite each
            // other's handler lists.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ProcessStatusUpdateEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ProcessStatusUpdateEvent -= value;
            }
        }
        public void OnProcessStatusUpdate(string statusText)
        {
            // The local copy keeps an unsubscribe on another thread from nulling the delegate
            // between the check and the call.
            IProcessStatusUpdatable.ProcessStatusUpdateEventHandler handler = ProcessStatusUpdateEvent;
            if (handler != null)
            {
                handler(this, new ProcessStatusUpdateEventArgs(statusText, previousPercentageCompleted));
            }
        }
        public void OnProcessStatusUpdate(string statusText, int percentageCompleted)
        {
            // Out-of-range values are dropped, not clamped: after 50, a call with 150 still
            // reports 50.
            if (percentageCompleted >= 0 & percentageCompleted <= 100)
            {
                previousPercentageCompleted = percentageCompleted;
            }
            IProcessStatusUpdatable.ProcessStatusUpdateEventHandler handler = ProcessStatusUpdateEvent;
            if (handler != null)
            {
                handler(this, new ProcessStatusUpdateEventArgs(statusText, previousPercentageCompleted));
            }
        }
    }
}
