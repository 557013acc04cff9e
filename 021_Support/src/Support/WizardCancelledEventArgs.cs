using System;

namespace Support
{
    /// <summary>
    /// Event data of <see cref="WizardStateHandler"/>: raised when a task wizard is cancelled.
    /// </summary>
    public class WizardCancelledEventArgs : EventArgs
    {
    }
}
