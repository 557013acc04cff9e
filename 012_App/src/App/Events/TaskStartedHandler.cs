/*
 * Declares the delegate for task started events, which passes TaskStartedEventArgs.
 */
using System;

namespace App.Events
{

	public delegate void TaskStartedHandler(Object sender, TaskStartedEventArgs e);



}
