/*
 * Declares handler delegates for marquee and cancel-allowed toggles, for task progress and for
 * item selection. The last two take page-changing and page-changed event args.
 */
using System;

namespace DocumentTools
{
    public delegate void MarqueeChangedHandler(Object sender, Boolean marquee);
    public delegate void CancelAllowedHandler(Object sender, Boolean canAllowCancel);
    public delegate void TaskProgressEventHandler(Object Sender, PageChangingEventArgs e);
    

    

    public delegate void ItemSelectedHandler(object Sender, PageChangedEventArgs e);

   
}
