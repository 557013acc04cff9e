/*
 * Declares the delegate for task failed events, which passes TaskFailedEventArgs.
 */
using System;

namespace App.Events
{
	public delegate void TaskFailedHandler(Object sender, TaskFailedEventArgs e);

}
