using System;

namespace App.Core
{
	/// <summary>
	/// Copies one named task to a new name using the supplied credentials, reporting success as a
	/// Boolean.
	/// </summary>
	public interface ITaskCopier
	{
		/// <summary>
		/// Gets the value indicating whether the specified 
		/// task is copied to a new task.
		/// </summary>
		/// <param name="sourceTaskName">Name of the source task.</param>
		/// <param name="destinationTaskName">Name of the destination task.</param>
		/// <returns><b>true</b>, if the specified task is copied to a new task.</returns>
		Boolean CopyTask(String sourceTaskName, String destinationTaskName, String userName, String password);
	}
}
