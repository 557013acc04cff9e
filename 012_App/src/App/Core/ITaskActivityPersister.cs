/*
 * Declares a delegate for activity log events that carry PairEventArgs.
 */
namespace App.Core
{
	public delegate void ActivityLogEventHandler(object sender, PairEventArgs e);

}
