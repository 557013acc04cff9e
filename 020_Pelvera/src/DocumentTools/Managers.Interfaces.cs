/*
 * Declares the contracts the task management code works through: a permission mapping view,
 * navigators that step through activity log entries or field mappings, task settings, running,
 * upgrading, and a host that adds and removes a panel control. ITaskInfo supplies a task's name
 * and type. IActivityLogEntry builds on it with times, remarks and read and lock flags, and
 * IActivityLogNavigator adds stepping and an unread count on top of an entry.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.DirectoryServices;
using System.Data.SqlClient;


using System.Windows.Forms;
using System.Data;
using System.Data.OleDb;
using Pelvera.DocKIT;





using ITaskBase = Pelvera.DocKIT.TaskBase;

namespace DocumentTools
{
    public interface IPermissionMappingView
    {
        void ModifyPermissionGridView(string sourcePermission, string destinationPermission);
        DataTable PermissionMappingTable { get; set; }
    }
    /// <summary>
    /// IActivityLogEntry already extends ITaskInfo, so naming ITaskInfo again here adds no members.
    /// </summary>
    public interface IActivityLogNavigator:IActivityLogEntry,ITaskInfo
    {
        bool CanMoveNext();
        bool CanMovePrevious();
        bool DoNext();
        bool DoPrevious();
        void SetFlagAsRead();
        int UnreadItemCount { get; }
    }
    public interface ITaskSettings
    {
        string TaskName { get; set; }
        string TaskType { get; set; }
        string TaskSettingsPath { get; set; }      
        List<TaskDialogProperty> TaskPropertyList { get; }
        void LoadProperties();
    }

    public interface ITaskRunner 
    {
        WizardEvents TaskRunnerEventSource { get; }
        bool IsTaskSoftCancelSignaled { get; }
        bool CreateTaskActivityPersistance(string activityLogPath);
        
        /// <summary>
        /// RunTask and ValidateTaskSettings both return a RunTaskResult. Alias members such as
        /// Success, Complete and Succeeded share the value of Completed, so comparisons by value
        /// treat them as one result.
        /// </summary>
        Pelvera.DocKIT.RunTaskResult RunTask(string taskName,bool isScheduledRun);
        
        /// <summary>
        /// ITaskBase here is a using alias for the class Pelvera.DocKIT.TaskBase, not an interface.
        /// </summary>
        Pelvera.DocKIT.RunTaskResult ValidateTaskSettings(ITaskBase taskBase);
        
        bool CloseTaskActivityPersistance();
        bool CancelTask();
    }
    public interface ITaskInfo
    {
        String TaskName { get; }
        String TaskType { get; }
        bool IsManagementTaskType { get;}
    }

   
    public interface ITaskUpgrader
    {
        bool UpgradeTask(string sourceTaskName, string destinationTaskName,string sourcetaskPath);
        bool UpgradeLatestVersionTask(string sourceTaskName, string destinationTaskName, string sourcetaskPath, string sourcePath);
        bool UpgradeTaskNamingRule(string configfolderpath);
    }
  

    /// <summary>
    /// A field mapping navigator carries the current mapping's IFieldMapping fields, alongside
    /// stepping, selection by destination, list view edits and two content approval checks.
    /// </summary>
    public interface IFieldMappingNavigator:IFieldMapping
    {
        bool CanMoveNext();
        bool CanMovePrevious();
        bool DoNext();
        bool DoPrevious();
        bool IsFileContentApprovalEnabled();
        bool IsFolderContentApprovalEnabled();
        bool DoSelect(string destination);
        void ModifyListView(string destination, string sourcetype, string source, string defaultvalue, bool isItemExists);
    }

    public interface IActivityLogEntry:ITaskInfo
    {
        string StartTime{ get; }
        string EndTime { get; }   
        string ElapsedTime { get; }
        string Remarks { get; }
        string DomainUserName { get; }
        string ActivityLogPath { get; }
        bool Unread{get;set;}
        bool Unlock { get; set; }
    }
     
    public interface IPanelControlHost
    {
        void AddControltoPanel();
        void RemoveControltoPanel();
    }
}
