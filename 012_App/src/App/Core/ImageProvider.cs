/*
 * Declares a task status event delegate that passes MessageEventArgs.
 */
namespace App.Core
{
	public delegate void TaskStatusEventHandler(object sender, MessageEventArgs e);

}
