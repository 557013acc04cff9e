/*
 * Declares the delegate for task cancelled events, which passes TaskCancelledEventArgs.
 */
using System;

namespace App.Events
{
	public delegate void TaskCancelledHandler(Object sender, TaskCancelledEventArgs e);

}
