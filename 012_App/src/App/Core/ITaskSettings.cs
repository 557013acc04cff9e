/*
 * Declares task settings with a settable name, type and path, a read-only text-pair list, and
 * LoadProperties.
 */
using System;
using System.Collections.Generic;

namespace App.Core
{
	public interface ITaskSettings
	{
		String TaskName { get; set; }
		String TaskType { get; set; }
		String TaskSettingsPath { get; set; }
		List<TextPair> TaskPropertyList { get; }
		void LoadProperties();
	}
}
