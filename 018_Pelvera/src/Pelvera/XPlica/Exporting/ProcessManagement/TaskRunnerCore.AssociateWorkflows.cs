/*
 * Recreates workflow associations on the destination SharePoint site through the client object
 * model, one WorkflowDetails entry at a time, and returns the user-facing error text gathered
 * along the way. For each entry it finds the destination workflow template by Id. When the source
 * and destination edition values fall on either side of 2, it may swap that template for one found
 * by name. It then branches on the association type: site, site content type, list content type or
 * list. The site and list branches make sure history and task lists with the right base template
 * exist, renaming on clashes with a " Modified" suffix, may copy those lists through ProcessList,
 * and queue the association. A shared tail applies the entry's settings and commits them in one
 * ExecuteQuery; failures are logged per entry and the loop moves on.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Microsoft.SharePoint;

using Pelvera.DMS;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.Properties;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Workflow;


namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region WORKFLOW MIGRATION
        /// <summary>
        /// Returns text built from resource strings in three cases: a site content type was not
        /// found, a list for a list content type entry was not found, or the final commit failed.
        /// The text is empty when none of these happened. Entries skipped for other reasons add
        /// nothing here and are only written to the error log, or not logged at all. Examples are
        /// an unknown template Id, an association that already exists, or a failed list lookup.
        /// </summary>
        string AssociateWorkflows(List<WorkflowDetails> details, Web targetWeb)
        {
            // errorMessage is shared by all entries. It is returned even after the outer catch
            // fires, so the caller still sees the messages from entries handled before the
            // failure.
            string errorMessage = string.Empty;
            // Declared outside the loop, so it keeps its value from one entry to the next. It is
            // only assigned inside the edition check.
            string workflowBaseName = string.Empty;
            try
            {
                // The context is opened once for the web that holds _destinationList. Every query,
                // list creation and association in the loop is batched on it. Nothing reaches the
                // server until an ExecuteQuery call runs, and each such call sends all the work
                // queued since the previous one.
                using (ClientContext ccontext = _destinationRequestManager.GetClientContext(_destinationList.Url.GetWebUrl()))
                {                    
                    // These variables live outside the foreach and carry over between entries;
                    // only workflowAssociation is reset for each entry. The tail after the switch
                    // reads targetContenType and workflowList only when this entry queued an
                    // association, and every path that does so assigns the one it needs first.
                    WorkflowAssociation workflowAssociation = null;
                    ContentType targetContenType = null;                    
                    WorkflowAssociationCreationInformation wfInformation = null;                   
                    Microsoft.SharePoint.Client.List historyList = null;
                    Microsoft.SharePoint.Client.List taskList = null;
                    Microsoft.SharePoint.Client.List workflowList = null;
                    // Shared by all branches; each branch sets it from its own final lookups
                    // before reading it.
                    bool workflowCreationFlag = false;

                    // web refers to the same Web as ccontext.Web; the site branch adds its
                    // association through it.
                    Web web = ccontext.Web;
                    string workflowName = string.Empty;
                    foreach (WorkflowDetails workflowdetails in details)
                    {
                        // Reset so that the tail after the switch only touches an association
                        // created for this entry. Without it, an entry that is skipped would apply
                        // its settings to the previous entry's association and commit it again.
                        workflowAssociation = null;
                        string historyListTitle = workflowdetails.HistoryListTitle;
                        string tasklistTitle = workflowdetails.TaskListTitle;
                        Guid workflowBaseId = workflowdetails.TemplateId;
                        // Matches the template by Id on the destination web. The filtered result
                        // is only populated after ExecuteQuery, and this call sits outside the
                        // per-entry try, so a failure here ends the whole run through the outer
                        // catch.
                        IEnumerable<WorkflowTemplate> workflowTemplateCollection = ccontext.LoadQuery(ccontext.Web.WorkflowTemplates.Include
                                        (wfb => wfb.Name, wfb => wfb.Id).Where(wfb => workflowBaseId == wfb.Id));
                        ccontext.ExecuteQuery();
                        // An entry whose template Id is not found on the destination is skipped
                        // with no log entry and no error text.
                        if (workflowTemplateCollection != null && workflowTemplateCollection.Count() != 0)
                        {
                            // The three listed base templates are mapped to replacement templates
                            // by name only when the source edition value is 2 or less and the
                            // destination's is above 2. Both editions are detected again for every
                            // entry, and these calls are also outside the per-entry try.
                            if ((int)_sourceRequestManager.DetectCurrentSharePointEdition() <= 2 && (int)_destinationRequestManager.DetectCurrentSharePointEdition() > 2)
                            {
                                // For example, an entry whose BaseTemplateName is "Approval -
                                // SharePoint 2013" is pointed at the destination template named
                                // "Serial Approval". Any other base template name keeps the
                                // template matched by Id.
                                if (string.Equals(workflowdetails.BaseTemplateName, "Approval - SharePoint 2010",StringComparison.InvariantCultureIgnoreCase) ||
                                    string.Equals(workflowdetails.BaseTemplateName, "Approval - SharePoint 2013", StringComparison.InvariantCultureIgnoreCase) ||
                                    string.Equals(workflowdetails.BaseTemplateName, "Collect Feedback - SharePoint 2013", StringComparison.InvariantCultureIgnoreCase)
                                    )
                                {
                                    if (workflowdetails.BaseTemplateName == "Approval - SharePoint 2010")
                                    {
                                        workflowBaseName = "Three State Workflow";
                                    }
                                    else if (workflowdetails.BaseTemplateName == "Approval - SharePoint 2013")
                                    {
                                        workflowBaseName = "Serial Approval";
                                    }
                                    else if (workflowdetails.BaseTemplateName == "Collect Feedback - SharePoint 2013")
                                    {
                                        workflowBaseName = "Collect Feedback";
                                    }
                                    // The by-name result replaces the collection matched by Id. If
                                    // no template has that name, the collection comes back empty
                                    // and the entry ends in the per-entry catch below.
                                    workflowTemplateCollection = ccontext.LoadQuery(ccontext.Web.WorkflowTemplates.Include
                                                (wfb => wfb.Name, wfb => wfb.Id).Where(wfb => workflowBaseName == wfb.Name));
                                    ccontext.ExecuteQuery();
                                    // The replacement is logged before anything checks whether a
                                    // template of that name exists.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                        Resources.EXPORTING_WORKFLOW_REPLACEMENT, workflowBaseName, workflowdetails.Name);
                                }
                            }
                            // Declared for each entry. The list content type path also reads it
                            // when deciding whether to create the association, so a content type
                            // it did not find blocks creation there.
                            IEnumerable<ContentType> targetContentTypes = null;
                            // Any exception thrown by First() below, inside the switch or during
                            // the commit is caught per entry, so the foreach moves on to the next
                            // workflow.
                            try
                            {
                                // Load only queues the request for the template's Name and Id. The
                                // request is sent with the next ExecuteQuery in the chosen branch,
                                // which makes Template.Name readable when workflowName is
                                // reassigned after Add.
                                ccontext.Load(workflowTemplateCollection.First(), wfb => wfb.Name, wfb => wfb.Id);
                                // If Type matches none of the cases, the entry passes straight to
                                // the tail with workflowAssociation still null, so nothing is done
                                // for it.
                                switch (workflowdetails.Type)
                                {
                                    case AssociationType.Site:
                                        {
                                            // workflowName first holds the entry's own name for
                                            // the duplicate check. It is replaced by the template
                                            // name once an association is added.
                                            workflowName = workflowdetails.Name;
                                            // These copies may gain " Modified" suffixes below
                                            // while workflowdetails keeps the original titles. The
                                            // original titles are still used for the descriptions
                                            // of new lists.
                                            string localHistoryListTitle = workflowdetails.HistoryListTitle;
                                            string localTaskListTitle = workflowdetails.TaskListTitle;
                                            // Looks for an existing site-level association with
                                            // the entry's name; a match means the entry is already
                                            // present.
                                            IEnumerable<WorkflowAssociation> waCollection = ccontext.LoadQuery(ccontext.Web.WorkflowAssociations.Include
                                                    (wf => wf.Name).Where(wf => wf.Name == workflowName));
                                            try
                                            {
                                                ccontext.ExecuteQuery();
                                            }
                                            catch (Exception exp)
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                                    Resources.EXPORTING_WORKFLOW_ASSOCIATE_FAILED, workflowName, exp.Message);
                                                // continue here leaves the switch and moves the
                                                // foreach to the next entry. The break statements in
                                                // other failure paths leave only the switch, and the
                                                // null workflowAssociation then means nothing is
                                                // committed for the entry.
                                                continue;
                                            }
                                            if (waCollection.Count() > 0)
                                            {
                                                // An existing association with the same name is left
                                                // untouched; the entry is logged and skipped.
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                                    Resources.EXPORTING_WORKFLOW_ASSOCIATE_ALREADY_PRESENT, workflowName + " already present in destination");
                                                continue;
                                            }
                                            #region Lists And LookLists ***********
                                            // Both title lookups go to the server in one round
                                            // trip.
                                            IEnumerable<Microsoft.SharePoint.Client.List> lists = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                        (l => l.Title).Where(l => l.Title == localHistoryListTitle));
                                            IEnumerable<Microsoft.SharePoint.Client.List> targetTaskLists = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                        (l => l.Title).Where(l => l.Title == localTaskListTitle));
                                            ccontext.ExecuteQuery();
                                            // When no list has the history title, a workflow
                                            // history list with that title is queued for creation.
                                            // It is hidden, kept off the quick launch, and gets as
                                            // its description the plain text of the source web's
                                            // value for the same title. The server creates it at
                                            // the next ExecuteQuery.
                                            if (lists == null || (lists != null && lists.Count() == 0))
                                            {
                                                ListCreationInformation listInformation = new ListCreationInformation();
                                                listInformation.Title = workflowdetails.HistoryListTitle;
                                                listInformation.TemplateType = (int)ListTemplateType.WorkflowHistory;
                                                listInformation.QuickLaunchOption = QuickLaunchOptions.Off;
                                                listInformation.Description = _sourceWeb.GetSafeWebPartValue(workflowdetails.HistoryListTitle).GetPlainTextFromRichText();
                                                Microsoft.SharePoint.Client.List hiddenList = ccontext.Web.Lists.Add(listInformation);
                                                hiddenList.Hidden = true;
                                                //hidden list for history
                                            }
                                            else
                                            {
                                                // A list with the wanted title exists, so its base
                                                // template is checked. If it is not a workflow
                                                // history list, " Modified" is appended and the new
                                                // title is tried. This repeats until a free title
                                                // gets a new history list or an existing history
                                                // list is found. For example, a custom list called
                                                // "Workflow History" moves the search to "Workflow
                                                // History Modified", then to "Workflow History
                                                // Modified Modified" if that one is also not a
                                                // history list.
                                                bool exitLoop = true;
                                                try
                                                {
                                                    do
                                                    {
                                                        // Each time the loop runs, lists holds the non-empty
                                                        // result of the latest title query, so First()
                                                        // inspects the list that currently holds
                                                        // localHistoryListTitle.
                                                        Microsoft.SharePoint.Client.List existingList = lists.First();
                                                        ccontext.Load(existingList, l => l.BaseTemplate);
                                                        ccontext.ExecuteQuery();
                                                        if (existingList.BaseTemplate != (int)ListTemplateType.WorkflowHistory)
                                                        {
                                                            // localHistoryListTitle keeps the suffix for the
                                                            // rest of the entry, so the final lookup and the
                                                            // association use the renamed list.
                                                            localHistoryListTitle = localHistoryListTitle + " Modified";
                                                            lists = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                                (l => l.Title).Where(l => l.Title == localHistoryListTitle));
                                                            ccontext.ExecuteQuery();
                                                            if (lists == null || (lists != null && lists.Count() == 0))
                                                            {
                                                                ListCreationInformation listInformation = new ListCreationInformation();
                                                                listInformation.Title = localHistoryListTitle;
                                                                listInformation.TemplateType = (int)ListTemplateType.WorkflowHistory;
                                                                listInformation.QuickLaunchOption = QuickLaunchOptions.Off;
                                                                // The description still comes from the original
                                                                // history title, not the suffixed one.
                                                                listInformation.Description = _sourceWeb.GetSafeWebPartValue(workflowdetails.HistoryListTitle).GetPlainTextFromRichText();
                                                                Microsoft.SharePoint.Client.List hiddenList = ccontext.Web.Lists.Add(listInformation);
                                                                hiddenList.Hidden = true;
                                                                exitLoop = true;
                                                            }
                                                            else
                                                            {
                                                                exitLoop = false;
                                                            }
                                                        }
                                                        else
                                                        {
                                                            exitLoop = true;
                                                        }
                                                    }
                                                    while (!exitLoop);
                                                }
                                                catch (Exception exp)
                                                {
                                                    // A failure while probing or creating the history
                                                    // list is logged. break then leaves the switch
                                                    // rather than the foreach, so no association is
                                                    // created for this entry and the next entry follows.
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                                        Resources.EXPORTING_WORKFLOW_HISTORY_LIST, workflowdetails.Name, exp.Message);
                                                    break;
                                                }
                                            }

                                            // Task list handling mirrors the history list but
                                            // requires the WorkflowTask base template. Unlike the
                                            // history list, a newly created task list is not
                                            // marked hidden.
                                            if (targetTaskLists == null || (targetTaskLists != null && targetTaskLists.Count() == 0))
                                            {
                                                ListCreationInformation listInformation = new ListCreationInformation();
                                                listInformation.Title = workflowdetails.TaskListTitle;
                                                listInformation.TemplateType = (int)ListTemplateType.WorkflowTask;
                                                listInformation.QuickLaunchOption = QuickLaunchOptions.Off;
                                                listInformation.Description = _sourceWeb.GetSafeWebPartValue(workflowdetails.TaskListTitle).GetPlainTextFromRichText();
                                                ccontext.Web.Lists.Add(listInformation);

                                            }
                                            else
                                            {
                                                bool exitLoop = true;
                                                try
                                                {
                                                    do
                                                    {
                                                        // As with the history loop, First() always sees the
                                                        // latest non-empty match for localTaskListTitle.
                                                        Microsoft.SharePoint.Client.List existingList = targetTaskLists.First();
                                                        ccontext.Load(existingList, l => l.BaseTemplate);
                                                        ccontext.ExecuteQuery();
                                                        if (existingList.BaseTemplate != (int)ListTemplateType.WorkflowTask)
                                                        {
                                                            // The suffix goes into localTaskListTitle, which the
                                                            // final lookup below uses to choose the task list
                                                            // the association will point to.
                                                            localTaskListTitle = localTaskListTitle + " Modified";
                                                            targetTaskLists = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                                (l => l.Title).Where(l => l.Title == localTaskListTitle));
                                                            ccontext.ExecuteQuery();
                                                            if (targetTaskLists == null || (targetTaskLists != null && targetTaskLists.Count() == 0))
                                                            {
                                                                ListCreationInformation listInformation = new ListCreationInformation();
                                                                listInformation.Title = localTaskListTitle;
                                                                listInformation.TemplateType = (int)ListTemplateType.WorkflowTask;
                                                                listInformation.QuickLaunchOption = QuickLaunchOptions.Off;
                                                                listInformation.Description = _sourceWeb.GetSafeWebPartValue(workflowdetails.TaskListTitle).GetPlainTextFromRichText();
                                                                ccontext.Web.Lists.Add(listInformation);
                                                                exitLoop = true;
                                                            }
                                                            else
                                                            {
                                                                exitLoop = false;
                                                            }
                                                        }
                                                        else
                                                        {
                                                            exitLoop = true;
                                                        }
                                                    }
                                                    while (!exitLoop);
                                                }
                                                catch (Exception exp)
                                                {
                                                    // Logged against the entry name; break leaves the
                                                    // switch, so the entry ends without an association.
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                                        Resources.EXPORTING_WORKFLOW_TASK_LIST, workflowdetails.Name, exp.Message);
                                                    break;
                                                }
                                            }
                                            #endregion
                                            // Looks both lists up again by their final titles;
                                            // allTaskLists is filtered by the history title. Any
                                            // list creations queued above go to the server ahead
                                            // of these queries in the same batch, so a list
                                            // created in this pass is found here.
                                            IEnumerable<Microsoft.SharePoint.Client.List> allTaskLists = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                    (l => l.Title).Where(l => l.Title == localHistoryListTitle));
                                            IEnumerable<Microsoft.SharePoint.Client.List> targetTaskList = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                        (l => l.Title).Where(l => l.Title == localTaskListTitle));
                                            ccontext.ExecuteQuery();
                                            // The association is only added when both lists exist
                                            // under their final titles; otherwise the entry ends
                                            // quietly after the switch.
                                            if (allTaskLists != null && allTaskLists.Count() > 0 && targetTaskList != null && targetTaskList.Count() > 0)
                                            {
                                                workflowCreationFlag = true;

                                            }
                                            else
                                            {
                                                workflowCreationFlag = false;
                                            }

                                            if (workflowCreationFlag)
                                            {
                                                // historyList and taskList are outer variables,
                                                // overwritten here for this entry.
                                                historyList = allTaskLists.First();
                                                taskList = targetTaskList.First();
                                                wfInformation = new WorkflowAssociationCreationInformation();
                                                wfInformation.Name = workflowdetails.Name;
                                                wfInformation.Template = workflowTemplateCollection.First();
                                                wfInformation.HistoryList = historyList;
                                                wfInformation.TaskList = taskList;
                                                // Queues the association on the site itself. It is
                                                // created together with its settings by the commit
                                                // in the tail.
                                                workflowAssociation = web.WorkflowAssociations.Add(wfInformation);
                                                // From here on workflowName holds the template name,
                                                // and that is what ProcessWorkflowData receives in
                                                // the tail. When the template was replaced by name,
                                                // this is the replacement's name.
                                                workflowName = wfInformation.Template.Name;
                                            }
                                        }
                                        break;
                                    case AssociationType.SiteContentType:
                                        {
                                            // This branch looks the content type up among the
                                            // destination web's AvailableContentTypes. It neither
                                            // creates nor checks history or task lists.
                                            string cTypeName = workflowdetails.ContentTypeName;                                        
                                            workflowName = workflowdetails.Name;

                                            targetContentTypes = ccontext.LoadQuery(
                                            ccontext.Web.AvailableContentTypes.Include
                                                    (ct => ct.Name).Where(ct => ct.Name == cTypeName));
                                            ccontext.ExecuteQuery();
                                            if (targetContentTypes != null && targetContentTypes.Count() > 0)
                                            {
                                                // Duplicate check: an association with the entry's
                                                // name on this content type means the entry is
                                                // already present.
                                                targetContenType = targetContentTypes.First();
                                                //Check for duplication
                                                IEnumerable<WorkflowAssociation> waCollection = ccontext.LoadQuery(targetContenType.WorkflowAssociations.Include
                                                    (wf => wf.Name).Where(wf => wf.Name == workflowName));

                                                try
                                                {
                                                    // A failed duplicate query is logged and continue
                                                    // skips to the next entry.
                                                    ccontext.ExecuteQuery();
                                                }
                                                catch (Exception exp)
                                                {
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                                        Resources.EXPORTING_WORKFLOW_ASSOCIATE_FAILED, workflowName, exp.Message);
                                                    continue;
                                                }
                                                if (waCollection.Count() > 0)
                                                {
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                                        Resources.EXPORTING_WORKFLOW_ASSOCIATE_ALREADY_PRESENT, workflowName + " already present in destination");
                                                    continue;
                                                }
                                                wfInformation = new WorkflowAssociationCreationInformation();
                                                wfInformation.Name = workflowdetails.Name;
                                                wfInformation.Template = workflowTemplateCollection.First();
                                                // The history and task lists are passed by name
                                                // only, using the entry's original titles with no
                                                // existence check or " Modified" handling.
                                                wfInformation.ContentTypeAssociationHistoryListName = workflowdetails.HistoryListTitle;
                                                wfInformation.ContentTypeAssociationTaskListName = workflowdetails.TaskListTitle;
                                                // Queued on the site content type; the tail later
                                                // updates it with children included.
                                                workflowAssociation = targetContenType.WorkflowAssociations.Add(wfInformation); 
                                                workflowName = wfInformation.Template.Name;
                                            }
                                            else
                                            {
                                                // A missing content type adds a message to the
                                                // returned text instead of the error log. No
                                                // association is created and the entry ends after
                                                // the switch.
                                                errorMessage = errorMessage + Resources.EXPORTING_WORKFLOW_CONTENT_TYPE_NOT_FOUND +
                                                    workflowdetails.ContentTypeName + Resources.EXPORTING_ASSIGN_WORKFLOW;
                                            }                            
                                        }
                                        break;
                                    // List and list content type entries share this block, and the
                                    // Type check below chooses the path.
                                    case AssociationType.List:
                                    case AssociationType.ListContentType:
                                        {
                                            string listName = workflowdetails.AssociatedListName;
                                            string cTypeName = workflowdetails.ContentTypeName;
                                            workflowName = workflowdetails.Name;
                                            // List content type path: the list is found by title
                                            // together with its WorkflowAssociations. If it is
                                            // missing, a message is added to the returned text and
                                            // break leaves the switch.
                                            if (workflowdetails.Type == AssociationType.ListContentType)
                                            {
                                                IEnumerable<Microsoft.SharePoint.Client.List> localListCollection = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                        (l => l.Title,l=>l.WorkflowAssociations).Where(l => l.Title == listName));
                                                ccontext.ExecuteQuery();

                                                if (localListCollection != null && localListCollection.Count() > 0)
                                                {
                                                    workflowList = localListCollection.First();
                                                }
                                                else
                                                {
                                                    errorMessage = errorMessage + Resources.EXPORTING_WORKFLOW_LIST_NOT_FOUND +
                                                    workflowdetails.AssociatedListName + Resources.EXPORTING_ASSIGN_WORKFLOW;
                                                    break;
                                                }
                                                // The content type is searched among the list's own
                                                // content types. If it is not found, the history and
                                                // task list handling below still runs, so lists can
                                                // be created or renamed even though no association
                                                // follows.
                                                targetContentTypes = ccontext.LoadQuery(workflowList.ContentTypes.Include
                                                        (ct => ct.Name).Where(ct => ct.Name == cTypeName));
                                                ccontext.ExecuteQuery();
                                                if (targetContentTypes != null && targetContentTypes.Count() > 0)
                                                {
                                                    targetContenType = targetContentTypes.First();
                                                    IEnumerable<WorkflowAssociation> targetwa = ccontext.LoadQuery(targetContenType.WorkflowAssociations.Include(wf => wf.Name).Where(wf => wf.Name == workflowName));
                                                    try
                                                    {
                                                        ccontext.ExecuteQuery();
                                                    }
                                                    catch (Exception exp)
                                                    {
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                                            Resources.EXPORTING_WORKFLOW_ASSOCIATE_FAILED, workflowName, exp.Message);
                                                        // A failed duplicate query here leaves the switch
                                                        // with break rather than skipping with continue, so
                                                        // the entry reaches the tail with no association and
                                                        // ends.
                                                        break;
                                                    }
                                                    if (targetwa.Count() > 0)
                                                    {
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                                            Resources.EXPORTING_WORKFLOW_ASSOCIATE_ALREADY_PRESENT, workflowName + " already present in destination");
                                                        continue;
                                                    }
                                                }

                                                #region Lists And LookLists ***********
                                                // These lookups use the entry-level historyListTitle
                                                // and tasklistTitle, which the suffix loops below
                                                // change in place.
                                                IEnumerable<Microsoft.SharePoint.Client.List> lists = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                            (l => l.Title).Where(l => l.Title == historyListTitle));
                                                IEnumerable<Microsoft.SharePoint.Client.List> targetTaskLists = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                            (l => l.Title).Where(l => l.Title == tasklistTitle));
                                                ccontext.ExecuteQuery();
                                                // Same rules as the site branch: a missing history
                                                // list is queued as a hidden workflow history list
                                                // with the original title.
                                                if (lists == null || (lists != null && lists.Count() == 0))
                                                {
                                                    ListCreationInformation listInformation = new ListCreationInformation();
                                                    listInformation.Title = workflowdetails.HistoryListTitle;
                                                    listInformation.TemplateType = (int)ListTemplateType.WorkflowHistory;
                                                    listInformation.QuickLaunchOption = QuickLaunchOptions.Off;
                                                    listInformation.Description = _sourceWeb.GetSafeWebPartValue(workflowdetails.HistoryListTitle).GetPlainTextFromRichText();
                                                    Microsoft.SharePoint.Client.List hiddenList = ccontext.Web.Lists.Add(listInformation);
                                                    hiddenList.Hidden = true;
                                                    //hidden list for history
                                                }
                                                else
                                                {
                                                    bool exitLoop = true;
                                                    try
                                                    {
                                                        do
                                                        {
                                                            Microsoft.SharePoint.Client.List existingList = lists.First();
                                                            ccontext.Load(existingList, l => l.BaseTemplate);
                                                            ccontext.ExecuteQuery();
                                                            if (existingList.BaseTemplate != (int)ListTemplateType.WorkflowHistory)
                                                            {
                                                                // The suffixed title carries through to the final
                                                                // lookup and to the association.
                                                                historyListTitle = historyListTitle + " Modified";
                                                                lists = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                                    (l => l.Title).Where(l => l.Title == historyListTitle));
                                                                ccontext.ExecuteQuery();
                                                                if (lists == null || (lists != null && lists.Count() == 0))
                                                                {
                                                                    ListCreationInformation listInformation = new ListCreationInformation();
                                                                    listInformation.Title = historyListTitle;
                                                                    listInformation.TemplateType = (int)ListTemplateType.WorkflowHistory;
                                                                    listInformation.QuickLaunchOption = QuickLaunchOptions.Off;
                                                                    listInformation.Description = _sourceWeb.GetSafeWebPartValue(workflowdetails.HistoryListTitle).GetPlainTextFromRichText();
                                                                    Microsoft.SharePoint.Client.List hiddenList = ccontext.Web.Lists.Add(listInformation);
                                                                    hiddenList.Hidden = true;
                                                                    exitLoop = true;
                                                                }
                                                                else
                                                                {
                                                                    exitLoop = false;
                                                                }
                                                            }
                                                            else
                                                            {
                                                                exitLoop = true;
                                                            }
                                                        }
                                                        while (!exitLoop);
                                                    }
                                                    catch (Exception exp)
                                                    {
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                                            Resources.EXPORTING_WORKFLOW_HISTORY_LIST, workflowdetails.Name, exp.Message);
                                                        break;
                                                    }
                                                }

                                                // A missing task list is queued as a workflow task
                                                // list; it is not hidden.
                                                if (targetTaskLists == null || (targetTaskLists != null && targetTaskLists.Count() == 0))
                                                {
                                                    ListCreationInformation taskInformation = new ListCreationInformation();
                                                    taskInformation.Title = workflowdetails.TaskListTitle;
                                                    taskInformation.TemplateType = (int)ListTemplateType.WorkflowTask;
                                                    taskInformation.QuickLaunchOption = QuickLaunchOptions.Off;
                                                    taskInformation.Description = _sourceWeb.GetSafeWebPartValue(workflowdetails.TaskListTitle).GetPlainTextFromRichText();
                                                    ccontext.Web.Lists.Add(taskInformation);

                                                }
                                                else
                                                {
                                                    bool exitLoop = true;
                                                    try
                                                    {
                                                        do
                                                        {
                                                            Microsoft.SharePoint.Client.List existingList = targetTaskLists.First();
                                                            ccontext.Load(existingList, l => l.BaseTemplate);
                                                            ccontext.ExecuteQuery();
                                                            if (existingList.BaseTemplate != (int)ListTemplateType.WorkflowTask)
                                                            {
                                                                // The suffixed task list title carries through to
                                                                // the final lookup and to the association.
                                                                tasklistTitle = tasklistTitle + " Modified";
                                                                targetTaskLists = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                                    (l => l.Title).Where(l => l.Title == tasklistTitle));
                                                                ccontext.ExecuteQuery();
                                                                if (targetTaskLists == null || (targetTaskLists != null && targetTaskLists.Count() == 0))
                                                                {
                                                                    ListCreationInformation taskInformation = new ListCreationInformation();
                                                                    taskInformation.Title = tasklistTitle;
                                                                    taskInformation.TemplateType = (int)ListTemplateType.WorkflowTask;
                                                                    taskInformation.QuickLaunchOption = QuickLaunchOptions.Off;
                                                                    taskInformation.Description = _sourceWeb.GetSafeWebPartValue(workflowdetails.TaskListTitle).GetPlainTextFromRichText();
                                                                    ccontext.Web.Lists.Add(taskInformation);
                                                                    exitLoop = true;
                                                                }
                                                                else
                                                                {
                                                                    exitLoop = false;
                                                                }
                                                            }
                                                            else
                                                            {
                                                                exitLoop = true;
                                                            }
                                                        }
                                                        while (!exitLoop);
                                                    }
                                                    catch (Exception exp)
                                                    {
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                                            Resources.EXPORTING_WORKFLOW_TASK_LIST, workflowdetails.Name, exp.Message);
                                                        break;
                                                    }
                                                }
                                                #endregion
                                                // The final lookups also load DefaultViewUrl, which
                                                // serves as the key in the set of lists that have
                                                // already been copied.
                                                IEnumerable<Microsoft.SharePoint.Client.List> allTaskLists = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                        (l => l.Title, l => l.DefaultViewUrl).Where(l => l.Title == historyListTitle));
                                                IEnumerable<Microsoft.SharePoint.Client.List> targetTaskList = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                            (l => l.Title, l => l.DefaultViewUrl).Where(l => l.Title == tasklistTitle));
                                                ccontext.ExecuteQuery();
                                                // Creation also needs the list content type to have
                                                // been found. If targetContentTypes is empty, the
                                                // flag is false and any lists queued above remain
                                                // without an association.
                                                if (allTaskLists != null && allTaskLists.Count() > 0 && targetTaskList != null && targetTaskList.Count() > 0
                                                    && targetContentTypes != null && targetContentTypes.Count() > 0)
                                                {
                                                    workflowCreationFlag = true;
                                                }
                                                else
                                                {
                                                    workflowCreationFlag = false;
                                                }

                                                if (workflowCreationFlag)
                                                {
                                                    #region Lists And LookLists ***********
                                                    historyList = allTaskLists.First();
                                                    taskList = targetTaskList.First();
                                                    // Before the association is added, the task list and
                                                    // then the history list may be copied with
                                                    // ProcessList. Three conditions apply: the source
                                                    // web lookup of the list's title has a value or
                                                    // isWebLevelMigration is false; its DefaultViewUrl
                                                    // is not yet in
                                                    // _processedWorkflowTaskListCollection; and
                                                    // ListWorkflowHistory is on. Recording the URL stops
                                                    // a list shared by several associations from being
                                                    // copied twice.
                                                    if (taskList != null)
                                                    {
                                                        if (_sourceWeb.GetSafeWebPartValue(taskList.Title).HasValue() || !isWebLevelMigration)
                                                        {
                                                            if (!_processedWorkflowTaskListCollection.Contains(taskList.DefaultViewUrl) && _taskSettings.SharePointContentOptions.ListWorkflowHistory)
                                                            {
                                                                // _destinationList is set to null for the
                                                                // ProcessList call and put back afterwards, so later
                                                                // entries see the same value as before. The client
                                                                // context was built from its URL at the start and is
                                                                // not affected.
                                                                var tempDestinationList = _destinationList;
                                                                _destinationList = null;
                                                                ProcessList(_sourceWeb.GetSafeWebPartValue(taskList.Title), _destinationWeb, _sourceWeb, false, false, true);
                                                                _processedWorkflowTaskListCollection.Add(taskList.DefaultViewUrl);
                                                                _destinationList = tempDestinationList;
                                                            }
                                                        }
                                                    }
                                                    // The history list follows the same rules and shares
                                                    // the same set of processed URLs.
                                                    if (historyList != null)
                                                    {
                                                        if (_sourceWeb.GetSafeWebPartValue(historyList.Title).HasValue() || !isWebLevelMigration)
                                                        {
                                                            if (!_processedWorkflowTaskListCollection.Contains(historyList.DefaultViewUrl) && _taskSettings.SharePointContentOptions.ListWorkflowHistory)
                                                            {
                                                                var tempDestinationList = _destinationList;
                                                                _destinationList = null;
                                                                ProcessList(_sourceWeb.GetSafeWebPartValue(historyList.Title), _destinationWeb, _sourceWeb, false, false, true);
                                                                _processedWorkflowTaskListCollection.Add(historyList.DefaultViewUrl);
                                                                _destinationList = tempDestinationList;
                                                            }
                                                        }
                                                    }
                                                    // Add only queues the request, so this catch covers
                                                    // errors raised while building it. A server-side
                                                    // rejection of the association shows up at the
                                                    // commit in the tail.
                                                    try
                                                    {
                                                        wfInformation = new WorkflowAssociationCreationInformation();
                                                        wfInformation.Name = workflowdetails.Name;
                                                        wfInformation.Template = workflowTemplateCollection.First();
                                                        wfInformation.HistoryList = historyList;
                                                        wfInformation.TaskList = taskList;
                                                        // Attached to the list's content type rather than to
                                                        // the list; the tail updates that content type
                                                        // without children.
                                                        workflowAssociation = targetContenType.WorkflowAssociations.Add(wfInformation);
                                                        workflowName = wfInformation.Template.Name; 
                                                    }
                                                    catch (Exception exp)
                                                    {
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                                                Resources.EXPORTING_WORKFLOW_ASSOCIATION_3, workflowdetails.Name, exp.Message);
                                                        workflowAssociation = null;
                                                    }
                                                    #endregion
                                                }
                                            }
                                            else
                                            {
                                                // List path: the three results are declared outside
                                                // the try so that they can still be read after it.
                                                IEnumerable<Microsoft.SharePoint.Client.List> lists = null;
                                                IEnumerable<Microsoft.SharePoint.Client.List> targetTaskLists = null;
                                                IEnumerable<Microsoft.SharePoint.Client.List> workflowListCollection = null;
                                                try
                                                {
                                                    lists = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                                (l => l.Title).Where(l => l.Title == historyListTitle));
                                                    targetTaskLists = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                                (l => l.Title).Where(l => l.Title == tasklistTitle));
                                                    // The history, task and target list lookups go out
                                                    // in one round trip; the target list is loaded with
                                                    // its WorkflowAssociations.
                                                    workflowListCollection = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                                (l => l.Title, l => l.WorkflowAssociations).Where(l => l.Title == listName));
                                                    ccontext.ExecuteQuery();

                                                    // If the target list is missing, the duplicate check
                                                    // is skipped but the history and task lists are
                                                    // still handled. The final flag then stays false, so
                                                    // no association is created and nothing is logged.
                                                    if (workflowListCollection != null && workflowListCollection.Count() > 0)
                                                    {
                                                        workflowList = workflowListCollection.First();
                                                        //Check for duplication
                                                        IEnumerable<WorkflowAssociation> waCollection = ccontext.LoadQuery(workflowList.WorkflowAssociations.Include
                                                            (wf => wf.Name).Where(wf => wf.Name == workflowName));
                                                        // This query has no catch of its own. A failure
                                                        // reaches the catch at the end of this try, which
                                                        // logs it with the list name and leaves the switch.
                                                        ccontext.ExecuteQuery();
                                                        if (waCollection.Count() > 0)
                                                        {
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                                                Resources.ALREADY_ASSIGNED, workflowName + " already present in destination");
                                                            // An association with the same name already on the
                                                            // list is logged and the entry skipped.
                                                            continue;
                                                        }
                                                    }

                                                    #region Lists And LookLists ***********
                                                    if (lists == null || (lists != null && lists.Count() == 0))
                                                    {
                                                        ListCreationInformation listInformation = new ListCreationInformation();
                                                        listInformation.Title = workflowdetails.HistoryListTitle;
                                                        listInformation.TemplateType = (int)ListTemplateType.WorkflowHistory;
                                                        listInformation.QuickLaunchOption = QuickLaunchOptions.Off;
                                                        listInformation.Description = _sourceWeb.GetSafeWebPartValue(workflowdetails.HistoryListTitle).GetPlainTextFromRichText();
                                                        // Here the new history list is assigned to
                                                        // historyList, but that value is replaced by the
                                                        // final lookup result before any use.
                                                        historyList = ccontext.Web.Lists.Add(listInformation);
                                                        historyList.Hidden = true;
                                                        //hidden list for history
                                                    }
                                                    else
                                                    {
                                                        bool exitLoop = true;
                                                        try
                                                        {
                                                            do
                                                            {
                                                                Microsoft.SharePoint.Client.List existingList = lists.First();
                                                                ccontext.Load(existingList, l => l.BaseTemplate);
                                                                ccontext.ExecuteQuery();
                                                                if (existingList.BaseTemplate != (int)ListTemplateType.WorkflowHistory)
                                                                {
                                                                    // As in the other branches, the suffixed history
                                                                    // title is kept for the final lookup.
                                                                    historyListTitle = historyListTitle + " Modified";
                                                                    lists = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                                        (l => l.Title).Where(l => l.Title == historyListTitle));
                                                                    ccontext.ExecuteQuery();
                                                                    if (lists == null || (lists != null && lists.Count() == 0))
                                                                    {
                                                                        ListCreationInformation listInformation = new ListCreationInformation();
                                                                        listInformation.Title = historyListTitle;
                                                                        listInformation.TemplateType = (int)ListTemplateType.WorkflowHistory;
                                                                        listInformation.QuickLaunchOption = QuickLaunchOptions.Off;
                                                                        listInformation.Description = _sourceWeb.GetSafeWebPartValue(workflowdetails.HistoryListTitle).GetPlainTextFromRichText();
                                                                        historyList = ccontext.Web.Lists.Add(listInformation);
                                                                        historyList.Hidden = true;
                                                                        exitLoop = true;
                                                                    }
                                                                    else
                                                                    {
                                                                        exitLoop = false;
                                                                    }
                                                                }
                                                                else
                                                                {
                                                                    exitLoop = true;
                                                                }
                                                            }
                                                            while (!exitLoop);
                                                        }
                                                        catch (Exception exp)
                                                        {
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                                                Resources.EXPORTING_WORKFLOW_HISTORY_LIST, workflowdetails.Name, exp.Message);
                                                            break;
                                                        }
                                                    }

                                                    // A missing task list is queued as a workflow task
                                                    // list that is not hidden.
                                                    if (targetTaskLists == null || (targetTaskLists != null && targetTaskLists.Count() == 0))
                                                    {
                                                        ListCreationInformation taskInformation = new ListCreationInformation();
                                                        taskInformation.Title = workflowdetails.TaskListTitle;
                                                        taskInformation.TemplateType = (int)ListTemplateType.WorkflowTask;
                                                        taskInformation.QuickLaunchOption = QuickLaunchOptions.Off;
                                                        taskInformation.Description = _sourceWeb.GetSafeWebPartValue(workflowdetails.TaskListTitle).GetPlainTextFromRichText();
                                                        ccontext.Web.Lists.Add(taskInformation);

                                                    }
                                                    else
                                                    {
                                                        bool exitLoop = true;
                                                        try
                                                        {
                                                            do
                                                            {
                                                                Microsoft.SharePoint.Client.List existingList = targetTaskLists.First();
                                                                ccontext.Load(existingList, l => l.BaseTemplate);
                                                                ccontext.ExecuteQuery();
                                                                if (existingList.BaseTemplate != (int)ListTemplateType.WorkflowTask)
                                                                {
                                                                    // The suffixed task title is kept for the final
                                                                    // lookup.
                                                                    tasklistTitle = tasklistTitle + " Modified";
                                                                    targetTaskLists = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                                        (l => l.Title).Where(l => l.Title == tasklistTitle));
                                                                    ccontext.ExecuteQuery();
                                                                    if (targetTaskLists == null || (targetTaskLists != null && targetTaskLists.Count() == 0))
                                                                    {
                                                                        ListCreationInformation taskInformation = new ListCreationInformation();
                                                                        taskInformation.Title = tasklistTitle;
                                                                        taskInformation.TemplateType = (int)ListTemplateType.WorkflowTask;
                                                                        taskInformation.QuickLaunchOption = QuickLaunchOptions.Off;
                                                                        taskInformation.Description = _sourceWeb.GetSafeWebPartValue(workflowdetails.TaskListTitle).GetPlainTextFromRichText();
                                                                        ccontext.Web.Lists.Add(taskInformation);
                                                                        exitLoop = true;
                                                                    }
                                                                    else
                                                                    {
                                                                        exitLoop = false;
                                                                    }
                                                                }
                                                                else
                                                                {
                                                                    exitLoop = true;
                                                                }
                                                            }
                                                            while (!exitLoop);
                                                        }
                                                        catch (Exception exp)
                                                        {
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                                                Resources.EXPORTING_WORKFLOW_TASK_LIST, workflowdetails.Name, exp.Message);
                                                            break;
                                                        }
                                                    }
                                                    #endregion
                                                    lists = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                            (l => l.Title, l => l.DefaultViewUrl).Where(l => l.Title == historyListTitle));
                                                    targetTaskLists = ccontext.LoadQuery(ccontext.Web.Lists.Include
                                                                (l => l.Title, l => l.DefaultViewUrl).Where(l => l.Title == tasklistTitle));
                                                    ccontext.ExecuteQuery();
                                                    // The target list, the history list and the task
                                                    // list must all exist under their final titles
                                                    // before an association is created.
                                                    if (workflowListCollection != null && workflowListCollection.Count() > 0 && lists != null && lists.Count() > 0 && targetTaskLists != null && targetTaskLists.Count() > 0)
                                                    {
                                                        workflowCreationFlag = true;
                                                    }
                                                    else
                                                    {
                                                        workflowCreationFlag = false;
                                                    }
                                                }
                                                catch (Exception exp)
                                                {
                                                    // Any failure in this path's lookups, duplicate
                                                    // check or list handling is logged with the list
                                                    // name. break then leaves the switch without an
                                                    // association.
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                                        Resources.EXPORTING_WORKFLOW_ASSOCIATION_FAILED, listName, exp.Message);
                                                    break;
                                                }

                                                if (workflowCreationFlag)
                                                {
                                                    #region Lists And LookLists ***********
                                                    historyList = lists.First();
                                                    taskList = targetTaskLists.First();
                                                    // Same copy rules as the list content type path:
                                                    // ProcessList runs once for each DefaultViewUrl when
                                                    // the source title has a value or the run is not
                                                    // web-level, and the option is on.
                                                    if (taskList != null)
                                                    {
                                                        if (_sourceWeb.GetSafeWebPartValue(taskList.Title).HasValue() || !isWebLevelMigration)
                                                        {
                                                            if (!_processedWorkflowTaskListCollection.Contains(taskList.DefaultViewUrl) && _taskSettings.SharePointContentOptions.ListWorkflowHistory)
                                                            {
                                                                var tempDestinationList = _destinationList;
                                                                _destinationList = null;
                                                                ProcessList(_sourceWeb.GetSafeWebPartValue(taskList.Title), _destinationWeb, _sourceWeb, false, false, true);
                                                                _processedWorkflowTaskListCollection.Add(taskList.DefaultViewUrl);
                                                                _destinationList = tempDestinationList;
                                                            }
                                                        }
                                                    }
                                                    if (historyList != null)
                                                    {
                                                        if (_sourceWeb.GetSafeWebPartValue(historyList.Title).HasValue() || !isWebLevelMigration)
                                                        {
                                                            if (!_processedWorkflowTaskListCollection.Contains(historyList.DefaultViewUrl) && _taskSettings.SharePointContentOptions.ListWorkflowHistory)
                                                            {
                                                                var tempDestinationList = _destinationList;
                                                                _destinationList = null;
                                                                ProcessList(_sourceWeb.GetSafeWebPartValue(historyList.Title), _destinationWeb, _sourceWeb, false, false, true);
                                                                _processedWorkflowTaskListCollection.Add(historyList.DefaultViewUrl);
                                                                _destinationList = tempDestinationList;
                                                            }
                                                        }
                                                    }
                                                    // Add only queues the request; a server-side failure
                                                    // surfaces at the commit in the tail instead of in
                                                    // this catch.
                                                    try
                                                    {
                                                        wfInformation = new WorkflowAssociationCreationInformation();
                                                        wfInformation.Name = workflowdetails.Name;
                                                        wfInformation.Template = workflowTemplateCollection.First();
                                                        wfInformation.HistoryList = historyList;
                                                        wfInformation.TaskList = taskList;
                                                        // Attached directly to the list, which the tail then
                                                        // updates.
                                                        workflowAssociation = workflowList.WorkflowAssociations.Add(wfInformation);
                                                        workflowName = wfInformation.Template.Name; 
                                                    }
                                                    catch (Exception exp)
                                                    {
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                                                Resources.EXPORTING_WORKFLOW_ASSOCIATION_2, workflowdetails.Name, exp.Message);
                                                        workflowAssociation = null;
                                                    }
                                                    #endregion
                                                }
                                            }
                                        }
                                        break;
                                }
                                // Shared tail, reached only when a branch queued an association
                                // for this entry.
                                if (workflowAssociation != null)
                                {
                                    workflowAssociation.AllowManual = workflowdetails.AllowManual;                                
                                    // ProcessWorkflowData receives the template name now held in
                                    // workflowName, together with the entry's list and content
                                    // type names. Its return value becomes the association data.
                                    workflowAssociation.AssociationData = ProcessWorkflowData(workflowdetails.AssociationData, workflowName, workflowdetails.AssociatedListName, workflowdetails.ContentTypeName);
                                    workflowAssociation.AutoStartChange = workflowdetails.AutoStartChange;
                                    workflowAssociation.AutoStartCreate = workflowdetails.AutoStartCreate;
                                    workflowAssociation.Description = workflowdetails.Description;                                
                                    workflowAssociation.Enabled = workflowdetails.Enabled;                              
                                    // Update only queues the settings; they are sent with the
                                    // commit below.
                                    workflowAssociation.Update();

                                    // The content type holding the association is updated as well.
                                    // A list content type uses Update(false). A site content type
                                    // uses Update(true), whose argument in the client object model
                                    // pushes the change down to child content types.
                                    if (workflowdetails.Type == AssociationType.ListContentType || workflowdetails.Type == AssociationType.SiteContentType)
                                    {
                                        if (targetContenType != null)
                                        {
                                            if (workflowdetails.Type == AssociationType.ListContentType)
                                                targetContenType.Update(false);
                                            else
                                                targetContenType.Update(true);
                                        }
                                    }
                                    // For list and list content type entries the list itself is
                                    // updated too.
                                    if (workflowdetails.Type == AssociationType.List || workflowdetails.Type == AssociationType.ListContentType)
                                    {
                                        if (workflowList != null)
                                        {
                                            workflowList.Update();
                                        }
                                    }
                                    try
                                    {
                                        // This single ExecuteQuery sends the association creation,
                                        // its settings and the content type or list updates
                                        // together.
                                        ccontext.ExecuteQuery();
                                    }
                                    catch (Exception exp)
                                    {
                                        // A failed commit adds the entry's name and a resource
                                        // message to the returned text and is logged; the loop
                                        // then continues.
                                        errorMessage = errorMessage + workflowdetails.Name + Resources.EXPORTING_WORKFLOW_INVALID_SSUBSCRIPTION;
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                                    Resources.EXPORTING_WORKFLOW_EXECUTE_QUERY_FAILED, workflowdetails.Name, exp.Message);
                                    }
                                }
                            }
                            catch (Exception exp)
                            {
                                // Failures that reach this catch are only logged and add nothing
                                // to the returned text.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                                    Resources.EXPORTING_WORKFLOW_MIGRATION_ERROR, workflowdetails.Name, exp.Message);
                            }
                        }
                    }
                }
            }
            catch (Exception exp)
            {
                // Reached for errors outside the per-entry try, such as opening the context, the
                // template lookups or the edition checks. Any remaining entries are not processed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.StrID0015,
                        Resources.EXPORTING_WORKFLOW_MIGRATION, exp.Message);
            }
            // Holds the messages from every entry handled before a return or a failure; it is
            // empty when none were added.
            return errorMessage; 
        }

        #endregion
    }
}
