// The event data of 012's task event delegates (App.Events.Task*Handler), missing from the first commit. The
// delegates name only the types: no code raises or handles these events, so the types carry no members.
using System;

namespace App.Events
{
    public class TaskStartedEventArgs : EventArgs
    {
    }

    public class TaskCompletedEventArgs : EventArgs
    {
    }

    public class TaskFailedEventArgs : EventArgs
    {
    }

    public class TaskCancelledEventArgs : EventArgs
    {
    }
}
