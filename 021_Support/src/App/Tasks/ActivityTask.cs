/*
 * Exposes a task's name, type, log folder path and activity pages as properties over inherited
 * fields, and maps IsEnabled and IsVerbose onto differently named flags. Initialize, Load and
 * Serialize do nothing here and are virtual so they can be overridden.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Diagnostics;
using System.Xml.Serialization;

namespace App.Tasks
{
	public class ActivityTask : TaskBase, ITask
	{
		public string TaskName
		{
			get { return _TName; }
			set { _TName=value; }
		}

		public string TaskType
		{
			get { return _TType; }
			set { _TType=value; }
		}

		public string ActivityLogPath
		{
			get { return _ActivityLogPath; }
			set { _ActivityLogPath=value; }
		}

		public List<ActivityPage> TaskActivityPages
		{
			get { return _TaskActivityPages; }
			set
			{
				_TaskActivityPages=value;
			}
		}

		public virtual void Initialize(string pageViewName)
		{
		}

		public virtual void Load(string pageViewName)
		{
		}

		/// <summary>
		/// Sets the cancel flag and always returns false, whether or not a load was running.
		/// </summary>
		public virtual bool CancelLoad(string pageViewName)
		{
			_Cancel=true;
			return false;
		}

		public void OpenLogFolder()
		{
			try
			{
				// Any failure to open the path lands in the warning dialog below instead of
				// propagating to the caller.
				System.Diagnostics.Process.Start(ActivityLogPath);
			}
			catch(Exception te)
			{
				MessageBox.Show("Unable to open the log folder "+ValueFormatter.Format(ActivityLogPath)+"\n\n"+te.Message,"Open Log Folder",MessageBoxButtons.OK,MessageBoxIcon.Warning);
			}
		}

		public bool IsEnabled
		{
			get { return _TSelected; }
			set { _TSelected=value; }
		}

		public bool IsVerbose
		{
			// IsVerbose reads and writes _SchedApply, so it shares that flag with any other code
			// using the field.
			get { return _SchedApply; }
			set { _SchedApply=value; }
		}

		public void AttachContext(TaskContext component)
		{
			// Stores the context in Host without checking for null.
			Host=component;
		}

		public virtual void Serialize(string pageViewName,string fileName)
		{
		}
	}
}
