/*
 * Declares two event delegates, each passing the sender and one boolean flag.
 */
namespace App.Core 
{
	public delegate void MarqueeChangedHandler(object sender, bool marquee);

	public delegate void CancelAllowedChangedHandler(object sender, bool canAllowCancel);
}
