/*
 * Extends an activity log entry with next and previous moves, each with a Can check, and an unread
 * count.
 */
using System;

namespace App.Core
{
	public interface IActivityLogNavigator : IActivityLogEntry, ITaskInfo
	{
		Boolean CanMoveNext();
		Boolean CanMovePrevious();
		Boolean DoNext();
		Boolean DoPrevious();
		void SetFlagAsRead();
		Int32 UnreadItemCount { get; }
	}
}
