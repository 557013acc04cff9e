/*
 * Declares the task name and type that the activity log entry contract inherits.
 */
using System;

namespace App.Core
{
	public interface ITaskInfo
	{
		String TaskName { get; }
		String TaskType { get; }
	}
}
