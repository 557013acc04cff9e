/*
 * Extends task info with string-valued times, remarks, log path and user name, plus settable
 * Unread and Unlock flags.
 */
using System;

namespace App.Core
{
	public interface IActivityLogEntry : ITaskInfo
	{
		String StartTime { get; }
		String EndTime { get;}
		String ElapsedTime { get; }
		String Remarks {get;}
		String ActivityLogPath { get;} 
		String SourceDomainUserName { get; }
		Boolean Unread { get; set; }
		Boolean Unlock { get; set; }
	}
}
