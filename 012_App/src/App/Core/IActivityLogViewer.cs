/*
 * Describes a viewer that holds the task name and type, a log path, a list of page views and a
 * form. Initialize, Load and CancelLoad each take a page view name.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using App.Grid;


namespace App.Core
{
    public interface IActivityLogViewer
	{
		String TaskName { get; set;}
		String TaskType { get; set; }
		String ActivityLogPath { get; set;}
		List<IPageView> TaskActivityPages{get;set;}
		void Initialize(String pageViewName);
		void Load(String pageViewName);
		Form ActivityDialog { get; set; }
		Boolean CancelLoad(String pageViewName);
 	}
}
