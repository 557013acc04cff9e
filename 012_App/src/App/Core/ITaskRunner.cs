/*
 * Declares running a task by name, opening and closing persistence at a log path, and cancelling.
 * isScheduleRun is passed by ref.
 */
using System;

namespace App.Core
{
	public interface ITaskRunner
	{
		EventPublisher TaskRunnerEventSource { get;}
		Boolean CreateTaskActivityPersistance(String activityLogPath);
		Pelvera.SPListX.RunTaskResult RunTask(String taskName, ref Boolean isScheduleRun);
		Boolean CloseTaskActivityPersistance();
		Boolean CancelTask();
	}
}
