/*
 * Declares writing a named page view's tasks to a file, using a string-to-boolean selection map.
 */
using System;
using System.Collections.Generic;

namespace App.Core
{
	public interface ITaskSerializer
	{
		void Serialize(String pageViewName, String fileName, Dictionary<String, Boolean> selectedTasks);
	}
}
