/*
 * Recreates exported workflow associations on a SharePoint site through the client object model.
 * For each exported entry it looks up the workflow template by id, then, by association kind
 * (site, site content type, list or list content type), finds the web, content type or list the
 * association belongs to. Where needed it makes sure a history list and a task list of the right
 * base template exist, and it adds the association unless one with the same name is already there.
 * All requests go through one ClientContext, so anything queued with Add is only sent at the next
 * ExecuteQuery. Errors are logged per entry, while messages for a missing content type, a missing
 * list or a failed final update are joined into the returned string.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Workflow;
using Logging;

namespace App.Migration
{
	public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
	{

        /// <summary>
        /// Walks the exported associations in order and recreates each one on the site. Returns the
        /// user-facing messages gathered along the way, or an empty string when none arose; most
        /// failures only reach the log. An entry whose template id matches no template on the web
        /// is skipped without a message. Each switch case only builds and queues the association,
        /// and the shared block after the switch sets its properties and sends everything.
        /// </summary>
        private string ExportAssociations(List<Pelvera.XPlica.Exporting.XPlicaListManagement12.WorkflowDetails> workflowAssociations, global::ExportRequest fileDetails)
        {
            // Messages from all entries are appended with += and nothing is inserted between them,
            // so each message carries its own closing period.
            string functionReturnValue = string.Empty;
            try
            {


                // One client context serves every entry. It is disposed when the loop ends or when
                // an exception escapes to the outer catch.
                using (ClientContext clientContext = ClientContextFactory2.CreateContext(SiteSettings.Instance().GetSharePointCredential()))
                {

                    // These locals are declared once, outside the loop, so contentType, thisList,
                    // execFlowFound and the query results keep their values from one entry to the
                    // next. Only wa1 is reset at the start of each pass, and the block after the
                    // switch acts only when wa1 is set.
                    WorkflowAssociation wa1 = null;
                    ContentType contentType = null;
                    WorkflowAssociationCreationInformation waInfo = null;
                    Microsoft.SharePoint.Client.List thisList = null;
                    Microsoft.SharePoint.Client.List historyList = null;
                    Microsoft.SharePoint.Client.List task = null;
                    // Set in each branch to whether every object the association needs was found.
                    // Because it is not reset per entry, a branch left early by break keeps the
                    // previous entry's value; the block after the switch tests wa1, not this flag.
                    bool execFlowFound = false;
                    Web web = clientContext.Web;

                    // Template name of the association just added, passed to AssociationData after
                    // the switch. It is assigned only when an association is built.
                    string workflowName = string.Empty;
                    IEnumerable<Microsoft.SharePoint.Client.Workflow.WorkflowTemplate> getWorkflow;
                    IEnumerable<ContentType> ct;
                    IEnumerable<Microsoft.SharePoint.Client.Workflow.WorkflowAssociation> peer;
                    IEnumerable<Microsoft.SharePoint.Client.List> targets;
                    IEnumerable<Microsoft.SharePoint.Client.List> sources;
                    ListCreationInformation listCreation;
                    bool repeatTemp;
                    bool createList;
                    Microsoft.SharePoint.Client.List thisList2;
                    ListCreationInformation listCreation2;
                    ListCreationInformation listCreation3;
                    bool repeatTemp2;
                    bool createList2;
                    Microsoft.SharePoint.Client.List task2;
                    ListCreationInformation listCreation4;
                    IEnumerable<Microsoft.SharePoint.Client.Workflow.WorkflowAssociation> peer2;
                    IEnumerable<Microsoft.SharePoint.Client.List> targets3;
                    IEnumerable<Microsoft.SharePoint.Client.Workflow.WorkflowAssociation> peer4;
                    ListCreationInformation listCreation5;
                    bool repeatTemp3;
                    bool createList3;
                    Microsoft.SharePoint.Client.List thisList3;
                    ListCreationInformation listCreation6;
                    ListCreationInformation listCreation7;
                    bool repeatTemp4;
                    bool createList4;
                    Microsoft.SharePoint.Client.List task3;
                    ListCreationInformation listCreation8;
                    IEnumerable<Microsoft.SharePoint.Client.List> targets2;
                    IEnumerable<Microsoft.SharePoint.Client.Workflow.WorkflowAssociation> peer3;
                    ListCreationInformation listCreation9;
                    bool repeatTemp5;
                    bool createList5;
                    Microsoft.SharePoint.Client.List thisList4;
                    ListCreationInformation listCreation10;
                    ListCreationInformation listCreation11;
                    bool repeatTemp6;
                    bool createList6;
                    Microsoft.SharePoint.Client.List task4;
                    ListCreationInformation listCreation12;

                    // Each entry is handled on its own. continue moves to the next entry when an
                    // association with the same name already exists or cannot be checked. break
                    // inside the switch leaves only the switch and lands on the wa1 check, which
                    // finds wa1 null unless an association was built.
                    foreach (WorkflowDetails workflowInstance in workflowAssociations)
                    {
                        // Cleared so that the block after the switch only updates an association
                        // created for this entry; branches that find nothing leave it null.
                        wa1 = null;

                        Guid templateId = workflowInstance.TemplateId;


                        // Looks up the template by id and fetches its Name and Id, so the name can
                        // be read once the association is built. This round trip sits outside the
                        // per-entry try, so an exception here ends the whole loop and is handled
                        // by the outermost catch.
                        getWorkflow = clientContext.LoadQuery(web.WorkflowTemplates.Include(w => w.Name, w => w.Id)
                                                .Where(w => w.Id == templateId));
                        clientContext.ExecuteQuery();

                        // A count of zero means this template id does not exist on the web, and
                        // the entry is skipped without a log line or message.
                        if (getWorkflow != null && getWorkflow.Count() > 0)
                        {
                            // Queues a second load of the template's Name and Id; it runs with the
                            // next ExecuteQuery.
                            clientContext.Load(getWorkflow.First(), w => w.Name, w => w.Id);
                            ct = null;
                            // Any exception not caught inside a branch is logged with the entry
                            // name at the bottom of this try, and the loop goes on with the next
                            // entry.
                            try
                            {
                                string associationName = null;
                                string historyListName = null;
                                string taskListName = null;
                                string contentTypeName = null;
                                string associatedListName = null;

                                // Each case resolves the object that will own the association and,
                                // where list objects are required, the history and task lists.
                                // List and ListContentType share one case and branch on Type
                                // inside it.
                                switch (workflowInstance.Type)
                                {
                                    case Pelvera.XPlica.Exporting.XPlicaListManagement12.AssociationType.Site:
                                        associationName = workflowInstance.Name;
                                        historyListName = workflowInstance.HistoryListTitle;
                                        taskListName = workflowInstance.TaskListTitle;
                                        // Looks for a web-level association with the same name. If
                                        // that query throws, the entry is logged and skipped. If a
                                        // match exists, it is logged as existing and left
                                        // unchanged, so running the import again does not
                                        // duplicate it.
                                        peer = clientContext.LoadQuery(web.WorkflowAssociations.Include(l => l.Name)
                                                                            .Where(l => l.Name == associationName));
                                        try
                                        {

                                            clientContext.ExecuteQuery();
                                        }
                                        catch (Exception e1)
                                        {

                                            ExportLogger.GetLogger().WriteToLog("initWorkflows", "peerExists", associationName, e1.Message);
                                            continue;
                                        }
                                        if (peer.Count() > 0)
                                        {
                                            ExportLogger.GetLogger().WriteToLog("initWorkflows", "exists", associationName + " exists.");
                                            continue;
                                        }


                                        // Both list lookups go out in one batch. They use the
                                        // local historyListName and taskListName, which the loops
                                        // below may extend with _changed suffixes.
                                        targets = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                            .Where(l => l.Title == historyListName));
                                        sources = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                            .Where(l => l.Title == taskListName));
                                        clientContext.ExecuteQuery();

                                        // No list has the history title, so a hidden list is
                                        // queued with template 140
                                        // (ListTemplateType.WorkflowHistory in the client object
                                        // model). It is kept off the quick launch and takes its
                                        // description from ConnectionSettings. The list is only
                                        // created on the server by the next ExecuteQuery.
                                        if ((targets == null) || ((targets != null) && (targets.Count() == 0)))
                                        {

                                            listCreation = new ListCreationInformation();
                                            listCreation.Title = workflowInstance.HistoryListTitle;
                                            listCreation.TemplateType = 140;
                                            listCreation.QuickLaunchOption = QuickLaunchOptions.Off;
                                            listCreation.Description = ConnectionSettings.FromTitle(workflowInstance.HistoryListTitle).GetDescription();
                                            web.Lists.Add(listCreation).Hidden = true;

                                        }
                                        else
                                        {
                                            // A list with the history title exists, so its base
                                            // template is checked. If it is 140, the loop ends and
                                            // that list is used. Otherwise _changed is appended
                                            // and the new title is looked up. If that title is
                                            // free, a history list is queued under it and the loop
                                            // ends; if taken, the loop checks that list in turn.
                                            // Example: History is a custom list and
                                            // History_changed is a history list, so the name
                                            // becomes History_changed and that list is reused.
                                            repeatTemp = true;
                                            createList = false;
                                            try
                                            {
                                                do
                                                {
                                                    thisList2 = targets.First();

                                                    // BaseTemplate was not part of the Include above, so
                                                    // it is loaded separately, with one round trip per
                                                    // pass of the loop.
                                                    clientContext.Load(thisList2, i => i.BaseTemplate);
                                                    clientContext.ExecuteQuery();
                                                    if (thisList2.BaseTemplate != 140)
                                                    {
                                                        historyListName += "_changed";
                                                        targets = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                            .Where(l => l.Title == historyListName));
                                                        clientContext.ExecuteQuery();
                                                        if ((targets == null) || ((targets != null) && (targets.Count() == 0)))
                                                        {

                                                            listCreation2 = new ListCreationInformation();
                                                            listCreation2.Title = historyListName;
                                                            listCreation2.TemplateType = 140;
                                                            listCreation2.QuickLaunchOption = QuickLaunchOptions.Off;
                                                            listCreation2.Description = ConnectionSettings.FromTitle(workflowInstance.HistoryListTitle).GetDescription();
                                                            web.Lists.Add(listCreation2).Hidden = true;
                                                            repeatTemp = true;

                                                        }
                                                        else
                                                        {
                                                            // The suffixed title already belongs to a list, so
                                                            // the loop goes round again to check that list's
                                                            // template, possibly appending a further _changed.
                                                            repeatTemp = false;
                                                        }
                                                        createList = true;
                                                    }
                                                    else
                                                    {
                                                        repeatTemp = true;
                                                    }
                                                } while (!repeatTemp);
                                            }
                                            catch (Exception e1)
                                            {

                                                // This break leaves the switch, not the do loop, so
                                                // the task list step and the association for this
                                                // entry are skipped.
                                                ExportLogger.GetLogger().WriteToLog("initWorkflows", "createHistoryList", workflowInstance.Name, e1.Message);
                                                break;

                                            }

                                        }
                                        // The same steps for the task list, using template 107
                                        // (ListTemplateType.Tasks). Unlike the history list, the
                                        // task list is not hidden.
                                        if ((sources == null) || ((sources != null) && (sources.Count() == 0)))
                                        {

                                            listCreation3 = new ListCreationInformation();
                                            listCreation3.Title = workflowInstance.TaskListTitle;
                                            listCreation3.TemplateType = 107;
                                            listCreation3.QuickLaunchOption = QuickLaunchOptions.Off;
                                            listCreation3.Description = ConnectionSettings.FromTitle(workflowInstance.TaskListTitle).GetDescription();
                                            web.Lists.Add(listCreation3);

                                        }
                                        else
                                        {
                                            // Same search as the history loop: a title held by a
                                            // list with another base template gets _changed
                                            // appended until a tasks list or a free title is
                                            // found. Example: Tasks is a custom list and
                                            // Tasks_changed is free, so Tasks_changed is queued as
                                            // a new tasks list.
                                            repeatTemp2 = true;
                                            createList2 = false;
                                            try
                                            {

                                                do
                                                {
                                                    task2 = sources.First();

                                                    clientContext.Load(task2, i => i.BaseTemplate);
                                                    clientContext.ExecuteQuery();

                                                    if (task2.BaseTemplate != 107)
                                                    {
                                                        taskListName += "_changed";

                                                        sources = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                            .Where(l => l.Title == taskListName));
                                                        clientContext.ExecuteQuery();


                                                        if ((sources == null) || ((sources != null) && (sources.Count() == 0)))
                                                        {

                                                            listCreation4 = new ListCreationInformation();
                                                            listCreation4.Title = taskListName;
                                                            listCreation4.TemplateType = 107;
                                                            listCreation4.QuickLaunchOption = QuickLaunchOptions.Off;
                                                            listCreation4.Description = ConnectionSettings.FromTitle(workflowInstance.TaskListTitle).GetDescription();
                                                            web.Lists.Add(listCreation4);
                                                            repeatTemp2 = true;

                                                        }
                                                        else
                                                        {
                                                            repeatTemp2 = false;
                                                        }
                                                        createList2 = true;
                                                    }
                                                    else
                                                    {
                                                        repeatTemp2 = true;
                                                    }
                                                } while (!repeatTemp2);
                                            }
                                            catch (Exception e1)
                                            {

                                                // As with the history list, break skips the rest of
                                                // this entry.
                                                ExportLogger.GetLogger().WriteToLog("initWorkflows", "createTaskList", workflowInstance.Name, e1.Message);
                                                break;

                                            }
                                        }

                                        // Re-queries both lists under their final names. Any Add
                                        // calls still pending in the context go out in the same
                                        // batch ahead of these queries, so lists queued above can
                                        // be found here.
                                        targets = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                            .Where(l => l.Title == historyListName));
                                        sources = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                            .Where(l => l.Title == taskListName));
                                        clientContext.ExecuteQuery();

                                        // The association is added only when both lists resolve;
                                        // otherwise the entry ends with wa1 null and no message.
                                        execFlowFound = (((targets != null) && (targets.Count() > 0)) && ((sources != null)
                                            && (sources.Count() > 0)));


                                        if (execFlowFound)
                                        {
                                            historyList = targets.First();
                                            task = sources.First();

                                            // Site association: the history and task lists are
                                            // passed as list objects. Add only queues the request,
                                            // which is sent with the property updates after the
                                            // switch.
                                            waInfo = new WorkflowAssociationCreationInformation();
                                            waInfo.Name = workflowInstance.Name;
                                            waInfo.Template = getWorkflow.First();
                                            waInfo.HistoryList = historyList;
                                            waInfo.TaskList = task;


                                            wa1 = web.WorkflowAssociations.Add(waInfo);

                                            // The template's Name was fetched by the id query's
                                            // Include, so it can be read here.
                                            workflowName = waInfo.Template.Name;
                                        }


                                        break;
                                    // A site content type is matched by name among the web's
                                    // content types. History and task lists are given only by
                                    // title here, so this branch neither checks nor creates them.
                                    case Pelvera.XPlica.Exporting.XPlicaListManagement12.AssociationType.SiteContentType:

                                        contentTypeName = workflowInstance.ContentTypeName;
                                        associationName = workflowInstance.Name;
                                        ct = clientContext.LoadQuery(web.ContentTypes.Include(c => c.Name)
                                                                                    .Where(c => c.Name == contentTypeName));

                                        clientContext.ExecuteQuery();
                                        execFlowFound = (ct != null && ct.Count() > 0);

                                        if (execFlowFound)
                                        {
                                            contentType = ct.First();

                                            // Looks for an association with the same name already
                                            // on the content type. A failed query logs the entry
                                            // and skips it, and an existing match is left
                                            // unchanged.
                                            peer2 = clientContext.LoadQuery(contentType.WorkflowAssociations.Include(l => l.Name)
                                                        .Where(l => l.Name == associationName));

                                            try
                                            {

                                                clientContext.ExecuteQuery();
                                            }
                                            catch (Exception e1)
                                            {
                                                ExportLogger.GetLogger().WriteToLog("initWorkflows", "noPeer", associationName, e1.Message);
                                                continue;
                                            }
                                            if (peer2.Count() > 0)
                                            {
                                                ExportLogger.GetLogger().WriteToLog("initWorkflows", "exists", associationName + " exists.");
                                                continue;
                                            }

                                            waInfo = new WorkflowAssociationCreationInformation();
                                            waInfo.Name = workflowInstance.Name;
                                            waInfo.Template = getWorkflow.First();
                                            waInfo.ContentTypeAssociationHistoryListName = workflowInstance.HistoryListTitle;
                                            waInfo.ContentTypeAssociationTaskListName = workflowInstance.TaskListTitle;
                                            // Queued on the content type's collection; it is sent
                                            // together with the property updates and
                                            // contentType.Update(true) after the switch.
                                            wa1 = contentType.WorkflowAssociations.Add(waInfo);

                                            workflowName = waInfo.Template.Name;
                                        }
                                        else
                                        {
                                            // A missing site content type is reported in the
                                            // returned text rather than the log.
                                            functionReturnValue += "无法找到内容类型 [" + workflowInstance.ContentTypeName + "].";

                                        }
                                        break;
                                    // List and ListContentType share the history and task list
                                    // handling below. They differ in where the association is
                                    // added: to the list itself or to a content type on that list.
                                    case Pelvera.XPlica.Exporting.XPlicaListManagement12.AssociationType.List:
                                    case Pelvera.XPlica.Exporting.XPlicaListManagement12.AssociationType.ListContentType:

                                        associatedListName = workflowInstance.AssociatedListName;
                                        historyListName = workflowInstance.HistoryListTitle;
                                        taskListName = workflowInstance.TaskListTitle;
                                        associationName = workflowInstance.Name;

                                        // The list is found first because the content type is then
                                        // looked up among the list's own content types. The list
                                        // is loaded together with its WorkflowAssociations.
                                        if (workflowInstance.Type == Pelvera.XPlica.Exporting.XPlicaListManagement12.AssociationType.ListContentType)
                                        {

                                            targets3 = clientContext.LoadQuery(web.Lists.Include(l => l.Title, l => l.WorkflowAssociations)
                                                        .Where(l => l.Title == associatedListName));
                                            clientContext.ExecuteQuery();

                                            if ((targets3 != null) && (targets3.Count() > 0))
                                            {
                                                thisList = targets3.First();
                                            }
                                            else
                                            {
                                                // A missing list is reported in the returned text,
                                                // and break leaves the switch with wa1 still null.
                                                functionReturnValue += "无法找到列表[" + workflowInstance.AssociatedListName + "].";
                                                break;
                                            }
                                            contentTypeName = workflowInstance.ContentTypeName;
                                            ct = clientContext.LoadQuery(thisList.ContentTypes.Include(c => c.Name)
                                                                                        .Where(c => c.Name == contentTypeName));
                                            clientContext.ExecuteQuery();
                                            // If the content type is missing, the code still goes
                                            // on to make sure the history and task lists exist. No
                                            // association is added in that case, because the final
                                            // check also requires ct to have a match.
                                            if (ct != null && ct.Count() > 0)
                                            {
                                                contentType = ct.First();

                                                peer4 = clientContext.LoadQuery(contentType.WorkflowAssociations.Include(l => l.Name)
                                                                                    .Where(l => l.Name == associationName));
                                                try
                                                {
                                                    clientContext.ExecuteQuery();
                                                }
                                                catch (Exception e1)
                                                {
                                                    // Here a failed lookup leaves with break instead of
                                                    // continue. In both cases wa1 is null, so the entry
                                                    // ends without an association.
                                                    ExportLogger.GetLogger().WriteToLog("initWorkflows", "createPeer", associationName, e1.Message);
                                                    break;
                                                }
                                                if (peer4.Count() > 0)
                                                {
                                                    ExportLogger.GetLogger().WriteToLog("initWorkflows", "exists", associationName + " exists.");
                                                    continue;
                                                }
                                            }

                                            // From here on the history and task handling matches
                                            // the site case: look up by title, create when
                                            // missing, and step through _changed titles when the
                                            // existing list has the wrong base template.
                                            targets = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                                .Where(l => l.Title == historyListName));
                                            sources = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                                .Where(l => l.Title == taskListName));
                                            clientContext.ExecuteQuery();

                                            // No history list has this title, so a hidden list is
                                            // queued with template 140, kept off the quick launch.
                                            if ((targets == null) || ((targets != null) && (targets.Count() == 0)))
                                            {

                                                listCreation5 = new ListCreationInformation();
                                                listCreation5.Title = workflowInstance.HistoryListTitle;
                                                listCreation5.TemplateType = 140;
                                                listCreation5.QuickLaunchOption = QuickLaunchOptions.Off;
                                                listCreation5.Description = ConnectionSettings.FromTitle(workflowInstance.HistoryListTitle).GetDescription();
                                                web.Lists.Add(listCreation5).Hidden = true;

                                            }
                                            else
                                            {
                                                // Same template check and _changed search as the
                                                // site history loop, using the local
                                                // historyListName.
                                                repeatTemp3 = true;
                                                createList3 = false;
                                                try
                                                {

                                                    do
                                                    {
                                                        thisList3 = targets.First();

                                                        clientContext.Load(thisList3, i => i.BaseTemplate);
                                                        clientContext.ExecuteQuery();

                                                        if (thisList3.BaseTemplate != 140)
                                                        {
                                                            historyListName += "_changed";
                                                            targets = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                                .Where(l => l.Title == historyListName));
                                                            clientContext.ExecuteQuery();

                                                            if ((targets == null) || ((targets != null) && (targets.Count() == 0)))
                                                            {

                                                                listCreation6 = new ListCreationInformation();
                                                                listCreation6.Title = historyListName;
                                                                listCreation6.TemplateType = 140;
                                                                listCreation6.QuickLaunchOption = QuickLaunchOptions.Off;
                                                                listCreation6.Description = ConnectionSettings.FromTitle(workflowInstance.HistoryListTitle).GetDescription();
                                                                web.Lists.Add(listCreation6).Hidden = true;
                                                                repeatTemp3 = true;

                                                            }
                                                            else
                                                            {
                                                                repeatTemp3 = false;
                                                            }
                                                            createList3 = true;
                                                        }
                                                        else
                                                        {
                                                            repeatTemp3 = true;
                                                        }
                                                    } while (!repeatTemp3);
                                                }
                                                catch (Exception e1)
                                                {
                                                    ExportLogger.GetLogger().WriteToLog("initWorkflows", "createHistoryList", workflowInstance.Name, e1.Message);
                                                    break;

                                                }
                                            }
                                            // No task list has this title, so a visible list is
                                            // queued with template 107.
                                            if ((sources == null) || ((sources != null) && (sources.Count() == 0)))
                                            {

                                                listCreation7 = new ListCreationInformation();
                                                listCreation7.Title = workflowInstance.TaskListTitle;
                                                listCreation7.TemplateType = 107;
                                                listCreation7.QuickLaunchOption = QuickLaunchOptions.Off;
                                                listCreation7.Description = ConnectionSettings.FromTitle(workflowInstance.TaskListTitle).GetDescription();
                                                web.Lists.Add(listCreation7);


                                            }
                                            else
                                            {
                                                // Same template check and _changed search for the
                                                // task list, using the local taskListName.
                                                repeatTemp4 = true;
                                                createList4 = false;
                                                try
                                                {

                                                    do
                                                    {
                                                        task3 = sources.First();

                                                        clientContext.Load(task3, i => i.BaseTemplate);
                                                        clientContext.ExecuteQuery();

                                                        if (task3.BaseTemplate != 107)
                                                        {
                                                            taskListName += "_changed";
                                                            sources = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                                .Where(l => l.Title == taskListName));
                                                            clientContext.ExecuteQuery();

                                                            if ((sources == null) || ((sources != null) && (sources.Count() == 0)))
                                                            {

                                                                listCreation8 = new ListCreationInformation();
                                                                listCreation8.Title = taskListName;
                                                                listCreation8.TemplateType = 107;
                                                                listCreation8.QuickLaunchOption = QuickLaunchOptions.Off;
                                                                listCreation8.Description = ConnectionSettings.FromTitle(workflowInstance.TaskListTitle).GetDescription();
                                                                web.Lists.Add(listCreation8);
                                                                repeatTemp4 = true;

                                                            }
                                                            else
                                                            {
                                                                repeatTemp4 = false;
                                                            }
                                                            createList4 = true;
                                                        }
                                                        else
                                                        {
                                                            repeatTemp4 = true;
                                                        }
                                                    } while (!repeatTemp4);
                                                }
                                                catch (Exception e1)
                                                {

                                                    ExportLogger.GetLogger().WriteToLog("initWorkflows", "createTaskList", workflowInstance.Name, e1.Message);
                                                    break;

                                                }
                                            }


                                            // Re-queries both lists under their final names, in
                                            // the same batch as any pending Add calls, so lists
                                            // queued above are found.
                                            targets = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                                .Where(l => l.Title == historyListName));
                                            sources = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                                .Where(l => l.Title == taskListName));

                                            clientContext.ExecuteQuery();


                                            // Adds the ct test to the site-case condition.
                                            // contentType is assigned for this entry only when ct
                                            // had a match; otherwise it may still hold an earlier
                                            // entry's content type.
                                            execFlowFound = (((targets != null) && (targets.Count() > 0)) && ((sources != null)
                                                && (sources.Count() > 0))) && ((ct != null) && (ct.Count() > 0));


                                            if (execFlowFound)
                                            {
                                                historyList = targets.First();
                                                task = sources.First();
                                                // Add only queues the request, so this catch sees
                                                // errors raised on the client while it is built. wa1
                                                // is cleared so the block after the switch skips
                                                // this entry.
                                                try
                                                {
                                                    waInfo = new WorkflowAssociationCreationInformation();
                                                    waInfo.Name = workflowInstance.Name;
                                                    waInfo.Template = getWorkflow.First();
                                                    waInfo.HistoryList = historyList;
                                                    waInfo.TaskList = task;


                                                    wa1 = contentType.WorkflowAssociations.Add(waInfo);
                                                    workflowName = waInfo.Template.Name;
                                                }
                                                catch (Exception e1)
                                                {

                                                    ExportLogger.GetLogger().WriteToLog("initWorkflows", "contentType", associationName, e1.Message);
                                                    wa1 = null;
                                                }
                                            }
                                        }
                                        else
                                        {
                                            // One try covers the whole list branch. Any exception
                                            // not handled by the inner catches is logged under
                                            // peerList with the list name and leaves the switch.
                                            try
                                            {
                                                // The history, task and associated list lookups
                                                // share one batch, and the associated list is loaded
                                                // with its WorkflowAssociations.
                                                targets = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                            .Where(l => l.Title == historyListName));
                                                sources = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                            .Where(l => l.Title == taskListName));

                                                targets2 = clientContext.LoadQuery(web.Lists.Include(l => l.Title, l => l.WorkflowAssociations)
                                                                            .Where(l => l.Title == associatedListName));
                                                clientContext.ExecuteQuery();

                                                // If the associated list is not found, nothing is
                                                // reported, but the history and task lists are still
                                                // ensured. The final condition then comes out false
                                                // because targets2 is empty.
                                                if ((targets2 != null) && (targets2.Count() > 0))
                                                {
                                                    thisList = targets2.First();

                                                    peer3 = clientContext.LoadQuery(thisList.WorkflowAssociations.Include(l => l.Name)
                                                                .Where(l => l.Name == associationName));

                                                    clientContext.ExecuteQuery();



                                                    // An association with the same name already on the
                                                    // list is logged as existing and left unchanged.
                                                    // continue inside this try moves on to the next
                                                    // entry.
                                                    if (peer3.Count() > 0)
                                                    {
                                                        ExportLogger.GetLogger().WriteToLog("initWorkflows", "exists", associationName + " exists.");
                                                        continue;
                                                    }
                                                }



                                                // Missing history list: a hidden list is queued with
                                                // template 140, kept off the quick launch.
                                                if ((targets == null) || ((targets != null) && (targets.Count() == 0)))
                                                {

                                                    listCreation9 = new ListCreationInformation();
                                                    listCreation9.Title = workflowInstance.HistoryListTitle;
                                                    listCreation9.TemplateType = 140;
                                                    listCreation9.QuickLaunchOption = QuickLaunchOptions.Off;
                                                    listCreation9.Description = ConnectionSettings.FromTitle(workflowInstance.HistoryListTitle).GetDescription();
                                                    historyList = web.Lists.Add(listCreation9);
                                                    historyList.Hidden = true;


                                                }
                                                else
                                                {
                                                    // Same template check and _changed search as the
                                                    // other history loops.
                                                    repeatTemp5 = true;
                                                    createList5 = false;
                                                    try
                                                    {
                                                        do
                                                        {
                                                            thisList4 = targets.First();

                                                            clientContext.Load(thisList4, i => i.BaseTemplate);
                                                            clientContext.ExecuteQuery();
                                                            if (thisList4.BaseTemplate != 140)
                                                            {
                                                                historyListName += "_changed";

                                                                targets = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                                    .Where(l => l.Title == historyListName));
                                                                clientContext.ExecuteQuery();

                                                                if ((targets == null) || ((targets != null) && (targets.Count() == 0)))
                                                                {

                                                                    listCreation10 = new ListCreationInformation();
                                                                    listCreation10.Title = historyListName;
                                                                    listCreation10.TemplateType = 140;
                                                                    listCreation10.QuickLaunchOption = QuickLaunchOptions.Off;
                                                                    listCreation10.Description = ConnectionSettings.FromTitle(workflowInstance.HistoryListTitle).GetDescription();
                                                                    historyList = web.Lists.Add(listCreation10);
                                                                    historyList.Hidden = true;
                                                                    repeatTemp5 = true;

                                                                }
                                                                else
                                                                {
                                                                    repeatTemp5 = false;
                                                                }
                                                                createList5 = true;
                                                            }
                                                            else
                                                            {
                                                                repeatTemp5 = true;
                                                            }
                                                        } while (!repeatTemp5);
                                                    }
                                                    catch (Exception e1)
                                                    {
                                                        ExportLogger.GetLogger().WriteToLog("initWorkflows", "createHistoryList", workflowInstance.Name, e1.Message);
                                                        break;

                                                    }
                                                }
                                                // Missing task list: a visible list is queued with
                                                // template 107.
                                                if ((sources == null) || ((sources != null) && (sources.Count() == 0)))
                                                {

                                                    listCreation11 = new ListCreationInformation();
                                                    listCreation11.Title = workflowInstance.TaskListTitle;
                                                    listCreation11.TemplateType = 107;
                                                    listCreation11.QuickLaunchOption = QuickLaunchOptions.Off;
                                                    listCreation11.Description = ConnectionSettings.FromTitle(workflowInstance.TaskListTitle).GetDescription();
                                                    web.Lists.Add(listCreation11);


                                                }
                                                else
                                                {
                                                    // Same template check and _changed search as the
                                                    // other task loops.
                                                    repeatTemp6 = true;
                                                    createList6 = false;
                                                    try
                                                    {
                                                        do
                                                        {
                                                            task4 = sources.First();

                                                            clientContext.Load(task4, i => i.BaseTemplate);
                                                            clientContext.ExecuteQuery();

                                                            if (task4.BaseTemplate != 107)
                                                            {
                                                                taskListName += "_changed";
                                                                sources = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                                    .Where(l => l.Title == taskListName));
                                                                clientContext.ExecuteQuery();
                                                                if ((sources == null) || ((sources != null) && (sources.Count() == 0)))
                                                                {

                                                                    listCreation12 = new ListCreationInformation();
                                                                    listCreation12.Title = taskListName;
                                                                    listCreation12.TemplateType = 107;
                                                                    listCreation12.QuickLaunchOption = QuickLaunchOptions.Off;
                                                                    listCreation12.Description = ConnectionSettings.FromTitle(workflowInstance.TaskListTitle).GetDescription();
                                                                    web.Lists.Add(listCreation12);
                                                                    repeatTemp6 = true;

                                                                }
                                                                else
                                                                {
                                                                    repeatTemp6 = false;
                                                                }
                                                                createList6 = true;
                                                            }
                                                            else
                                                            {
                                                                repeatTemp6 = true;
                                                            }
                                                        } while (!repeatTemp6);
                                                    }
                                                    catch (Exception e1)
                                                    {
                                                        ExportLogger.GetLogger().WriteToLog("initWorkflows", "createTaskList", workflowInstance.Name, e1.Message);
                                                        break;

                                                    }
                                                }


                                                // Re-queries both lists under their final names
                                                // after any pending creations in the same batch.
                                                targets = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                                    .Where(l => l.Title == historyListName));
                                                sources = clientContext.LoadQuery(web.Lists.Include(l => l.Title)
                                                                                    .Where(l => l.Title == taskListName));
                                                clientContext.ExecuteQuery();

                                                // Requires the associated list as well as both
                                                // lists. thisList is assigned for this entry only
                                                // when targets2 had a match.
                                                execFlowFound = ((targets2 != null) && (targets2.Count() > 0)) && (((targets != null) && (targets.Count() > 0)) && ((sources != null)
                                                    && (sources.Count() > 0)));

                                            }
                                            catch (Exception e1)
                                            {
                                                ExportLogger.GetLogger().WriteToLog("initWorkflows", "peerList", associatedListName, e1.Message);
                                                break;

                                            }

                                            if (execFlowFound)
                                            {
                                                historyList = targets.First();
                                                task = sources.First();
                                                try
                                                {
                                                    waInfo = new WorkflowAssociationCreationInformation();
                                                    waInfo.Name = workflowInstance.Name;
                                                    waInfo.Template = getWorkflow.First();
                                                    waInfo.HistoryList = historyList;
                                                    waInfo.TaskList = task;


                                                    // The list association is queued on the list's own
                                                    // WorkflowAssociations and sent after the switch
                                                    // together with thisList.Update().
                                                    wa1 = thisList.WorkflowAssociations.Add(waInfo);
                                                    workflowName = waInfo.Template.Name;
                                                }
                                                catch (Exception e1)
                                                {
                                                    // As in the content type branch, wa1 is cleared on
                                                    // error so the entry is skipped after logging.
                                                    ExportLogger.GetLogger().WriteToLog("initWorkflows", Strings.ListAssociationFailed(), associationName, e1.Message);
                                                    wa1 = null;
                                                }
                                            }
                                        }
                                        break;
                                }



                                // Runs only when a branch queued an association for this entry. It
                                // copies the exported settings onto the association and updates
                                // its owner, then sends everything in one request.
                                if (wa1 != null)
                                {

                                    wa1.AllowManual = workflowInstance.AllowManual;
                                    // The association data is rebuilt by AssociationData from the
                                    // exported value together with the template name, the
                                    // associated list name and the content type name.
                                    wa1.AssociationData = AssociationData(workflowInstance.AssociationData, workflowName, workflowInstance.AssociatedListName, workflowInstance.ContentTypeName);
                                    wa1.AutoStartChange = workflowInstance.AutoStartChange;
                                    wa1.AutoStartCreate = workflowInstance.AutoStartCreate;
                                    wa1.Description = workflowInstance.Description;
                                    wa1.Enabled = workflowInstance.Enabled;
                                    wa1.Update();


                                    // The owning content type is updated as well. For a site
                                    // content type, Update(true) also pushes the change to content
                                    // types that inherit from it; for a list content type, false
                                    // is passed, so only that content type is updated.
                                    if ((workflowInstance.Type == Pelvera.XPlica.Exporting.XPlicaListManagement12.AssociationType.ListContentType) || (workflowInstance.Type == Pelvera.XPlica.Exporting.XPlicaListManagement12.AssociationType.SiteContentType))
                                    {
                                        if (contentType != null)
                                        {
                                            if (workflowInstance.Type == Pelvera.XPlica.Exporting.XPlicaListManagement12.AssociationType.ListContentType)
                                            {
                                                contentType.Update(false);
                                            }
                                            else
                                            {
                                                contentType.Update(true);
                                            }
                                        }
                                    }
                                    // Both list kinds update the list. A ListContentType entry
                                    // therefore updates both its content type and the list that
                                    // holds it.
                                    if ((workflowInstance.Type == Pelvera.XPlica.Exporting.XPlicaListManagement12.AssociationType.List) || (workflowInstance.Type == Pelvera.XPlica.Exporting.XPlicaListManagement12.AssociationType.ListContentType))
                                    {
                                        if (thisList != null)
                                        {
                                            thisList.Update();
                                        }

                                    }
                                    // Sends the queued Add, the property settings and the owner
                                    // updates in one batch. A failure here appends a warning
                                    // naming the workflow to the returned text and logs it, and
                                    // the loop continues with the next entry.
                                    try
                                    {
                                        clientContext.ExecuteQuery();
                                    }
                                    catch (Exception ee)
                                    {
                                        functionReturnValue += workflowInstance.Name + " 注意: 请确认工作流是否已进入下一个阶段， 工作流模板可能发生变化.";
                                        ExportLogger.GetLogger().WriteToLog("initWorkflows", "updateTemplate", workflowInstance.Name, ee.Message);

                                    }
                                }
                            }
                            catch (Exception e2)
                            {
                                // Logged under the shared AssociationFailed text with the entry
                                // name. Nothing is added to the returned string for these errors.
                                ExportLogger.GetLogger().WriteToLog("initWorkflows", Strings.AssociationFailed(), workflowInstance.Name, e2.Message);
                            }
                        }

                    }
                }
            }
            catch (Exception e)
            {
                // Only the exception message is logged here. The loop stops, and the messages
                // gathered so far are still returned.
                ExportLogger.GetLogger().WriteToLog("initWorkflows", "excetpion", e.Message);

            }

            // Empty when every entry either succeeded or failed in ways that are only logged.
            return functionReturnValue;
        }
	}
}
