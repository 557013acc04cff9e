/*
 * Declares a wizard that takes a task name, application path and type, and whose ShowWizard
 * returns a DialogResult.
 */
using System;
using System.Windows.Forms;

namespace App.Core
{
	public interface ITaskWizard
	{
		String TaskName { get; set;}
		String ApplicationPath { get; set;}
		String TaskType { get; set; }

		DialogResult ShowWizard();
 	}
}
