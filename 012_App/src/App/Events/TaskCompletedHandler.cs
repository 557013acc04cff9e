/*
 * Declares the delegate for task completed events, which passes TaskCompletedEventArgs.
 */
using System;

namespace App.Events
{
	public delegate void TaskCompletedHandler(Object sender, TaskCompletedEventArgs e);

}
