/*
 * Reads SharePoint workflow definitions and subscriptions through the client object model, and
 * starts workflows on list items. Each method opens its own client context for the current site
 * and loads a WorkflowServicesManager. It goes on only when that manager reports IsConnected,
 * queuing requests with Load and sending them with ExecuteQuery. The site and list readers turn
 * definitions and their subscription settings into WorkflowInfo objects.
 * GetItemActiveWorkflowNames returns a list of subscription names in the same form
 * StartListItemWorkflows takes to start matching subscriptions on an item, and errors are logged
 * through ExportLogger rather than rethrown.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.SharePoint.Client.WorkflowServices;
using Microsoft.SharePoint.Client;
using Logging;
using Model;

namespace App.Migration
{
    /// <summary>
    /// class that reads workflow definitions and starts workflows on items
    /// </summary>
    public class MetadataImporter : RemoteRequestBase, Contracts.IExportHandler
    {
        #region interface methods

        /// <summary>
        /// get list workflow associated with the site
        /// </summary>
        /// <returns>List<WorkflowInfo></returns>
        public List<WorkflowInfo> GetSiteWorkflows(out string errorMessage)
        {
            // workflows stays null until the manager reports a connection, so callers get null
            // rather than an empty list when the workflow service is unavailable or an exception
            // is thrown before the list is created; a later failure returns the partly filled list
            // together with the error text.
            List<WorkflowInfo> workflows = null;
            WorkflowInfo workflow = null;
            // errorMessage stays empty on success and on the not-connected path, which is only
            // logged; it carries ex.Message only when the outer catch runs.
            errorMessage = string.Empty;
            try
            {
                using (ClientContext context = ClientContextFactory.GetClientContext(ConnectionSettings.GetCurrentSite()))
                {
                    Microsoft.SharePoint.Client.Web web = context.Web;
                    WorkflowServicesManager manager =
             new WorkflowServicesManager(context, web);
                    // The manager's properties, IsConnected included, are not filled until this
                    // first round trip, so the check below depends on it.
                    context.Load(manager);
                    context.ExecuteQuery();
                    if (manager.IsConnected)
                    {
                        workflows = new List<WorkflowInfo>();
                        WorkflowSubscriptionService subsService =
              manager.GetWorkflowSubscriptionService();
                        WorkflowDeploymentService defService =
                    manager.GetWorkflowDeploymentService();
                        WorkflowDefinitionCollection definitions =
                               defService.EnumerateDefinitions(true);
                        context.Load(subsService);
                        context.Load(defService);
                        context.Load(definitions);
                        context.ExecuteQuery();
                        foreach (WorkflowDefinition definition in definitions)
                        {
                            // Definitions whose RestrictToType is not the site scope are skipped
                            // here, compared without regard to case; item-scoped ones are read by
                            // GetListWorkflows.
                            if (definition.RestrictToType.Equals(Strings.SiteWorkflowScope(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                workflow = new WorkflowInfo();
                                workflow.Description = definition.Description;
                                workflow.Name = definition.DisplayName;
                                workflow.Id = definition.Id;
                                //workflow parameters
                                if (definition.Properties.ContainsKey(Strings.AllowAssociationProperty()) && (definition.Properties[Strings.AllowAssociationProperty()] != null))
                                {
                                    // Each flag is set only when its key exists with a non-null
                                    // value, otherwise the WorkflowInfo default is kept;
                                    // Convert.ToBoolean accepts "True" or "false" in any case and
                                    // throws FormatException for other text, which reaches the
                                    // outer catch and ends the whole scan.
                                    workflow.AllowAssociation = Convert.ToBoolean(definition.Properties[Strings.AllowAssociationProperty()]);
                                }
                                if (definition.Properties.ContainsKey(Strings.StaticInstanceProperty()) && (definition.Properties[Strings.StaticInstanceProperty()] != null))
                                {
                                    workflow.AllowStaticInstance =
                                    Convert.ToBoolean(definition.Properties[Strings.StaticInstanceProperty()]);
                                }
                                if (definition.Properties.ContainsKey(Strings.PreserveRevisionProperty()) && (definition.Properties[Strings.PreserveRevisionProperty()] != null))
                                {
                                    workflow.AllowPreserveRevision =
                                    Convert.ToBoolean(definition.Properties[Strings.PreserveRevisionProperty()]);
                                }
                                workflow.Xaml = definition.Xaml;
                                workflow.FlowType = WorkflowInfo.WorkflowType.Site;

                                //subscriptions are enumerated per definition
                                WorkflowSubscriptionCollection subs =
                                    subsService.EnumerateSubscriptionsByDefinition(definition.Id);
                                // Subscriptions are requested per definition, so every site-scoped
                                // definition costs one extra round trip.
                                context.Load(subs);
                                context.ExecuteQuery();
                                // Only the first subscription is read; a definition with no
                                // subscription is still added, with IsEnabled, SubscriptionName,
                                // EventTypes and both list ids left at their defaults.
                                if (subs != null && subs.Count > 0)
                                {
                                    workflow.IsEnabled = subs.First().Enabled;
                                    workflow.SubscriptionName = subs.First().Name;

                                    // The subscription's event types are copied one by one into a
                                    // new List<string> before being stored on the WorkflowInfo.
                                    List<string> eventTypes = new List<string>();
                                    foreach (string eventType in subs.First().EventTypes)
                                    {
                                        eventTypes.Add(eventType);
                                    }
                                    workflow.EventTypes = eventTypes;
                                    if (subs.First().PropertyDefinitions.ContainsKey(Strings.TaskListIdProperty()) && (subs.First().PropertyDefinitions[Strings.TaskListIdProperty()]) != null)
                                    {
                                        // The stored value is parsed as a GUID; text that is not a
                                        // valid GUID makes the constructor throw, and the outer
                                        // catch turns that into errorMessage.
                                        workflow.TaskListId = new Guid(subs.First().PropertyDefinitions[Strings.TaskListIdProperty()]);
                                    }
                                    if (subs.First().PropertyDefinitions.ContainsKey(Strings.HistoryListIdProperty()) && (subs.First().PropertyDefinitions[Strings.HistoryListIdProperty()]) != null)
                                    {
                                        workflow.HistoryListId = new Guid(subs.First().PropertyDefinitions[Strings.HistoryListIdProperty()]);
                                    }
                                }
                                workflows.Add(workflow);
                            }
                        }
                    }
                    else
                    {
                        // Not connected: nothing is read, workflows stays null and only a log
                        // entry records it.
                        ExportLogger.Instance().WriteToLog(Strings.WorkflowLogCategory(), Strings.SiteWorkflowSubModule(), Strings.WorkflowManagerNotConnected());
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure is both logged and handed back through errorMessage; nothing is
                // rethrown to the caller.
                ExportLogger.Instance().WriteToLog(Strings.WorkflowLogCategory(), Strings.SiteWorkflowSubModule(), ex.Message);
                errorMessage = ex.Message;
            }
            return workflows;
        }

        /// <summary>
        /// get list of active worklfows on the item
        /// </summary>
        /// <returns>List<string></string></returns>
        public List<string> GetItemActiveWorkflowNames(FileItem listItem)
        {
            // The list starts empty and is returned as is on failure or when the manager is not
            // connected, so an empty result can mean no active workflows or an error that was only
            // logged.
            List<string> workflowSubNames = new List<string>();
            try
            {
                using (ClientContext context = ClientContextFactory.GetClientContext(ConnectionSettings.GetCurrentSite()))
                {
                    Microsoft.SharePoint.Client.Web web = context.Web;
                    WorkflowServicesManager manager = new WorkflowServicesManager(context, web);
                    context.Load(manager);
                    context.ExecuteQuery();
                    if (manager.IsConnected)
                    {
                        WorkflowInstanceService instService = manager.GetWorkflowInstanceService();
                        WorkflowSubscriptionService subsService = manager.GetWorkflowSubscriptionService();
                        // Instances for this item and the subscriptions of its parent list are
                        // queued together and fetched in one ExecuteQuery; listItem.Parent().Id()
                        // supplies the list id for both requests.
                        WorkflowInstanceCollection instances =
                            instService.EnumerateInstancesForListItem(listItem.Parent().Id(), listItem.Id());
                        WorkflowSubscriptionCollection subs = subsService.EnumerateSubscriptionsByList(listItem.Parent().Id());
                        context.Load(subs);
                        context.Load(instances);
                        context.ExecuteQuery();
                        foreach (WorkflowInstance inst in instances)
                        {
                            // Only NotStarted and Started instances count as active; an instance
                            // in any other status adds nothing.
                            if (inst.Status == WorkflowStatus.NotStarted || inst.Status == WorkflowStatus.Started)
                            {
                                // Each active instance is matched to its subscription by id,
                                // stopping at the first match; two active instances of one
                                // subscription add its name twice, for example instances A and B
                                // of "Approval" give ["Approval", "Approval"].
                                foreach (WorkflowSubscription sub in subs)
                                {
                                    if (inst.WorkflowSubscriptionId == sub.Id)
                                    {
                                        workflowSubNames.Add(sub.Name);
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // This method has no error output, so the exception is only logged and the names
                // gathered so far are returned.
                ExportLogger.Instance().WriteToLog(Strings.WorkflowLogCategory(), Strings.ActiveWorkflowSubModule(), ex.Message);
            }
            return workflowSubNames;
        }

        /// <summary>
        /// execute list workflow on the item
        /// </summary>
        /// <param name="listItem"></param>
        /// <param name="workflowSubNames"></param>
        public void StartListItemWorkflows(FileItem listItem, List<string> workflowSubNames)
        {
            try
            {
                using (ClientContext context = ClientContextFactory2.GetClientContext(SiteSettings.Instance().GetCurrentSite()))
                {
                    Microsoft.SharePoint.Client.Web web = context.Web;
                    WorkflowServicesManager manager = new WorkflowServicesManager(context, web);
                    context.Load(manager);
                    context.ExecuteQuery();
                    // When the manager is not connected nothing is started and nothing is logged.
                    if (manager.IsConnected)
                    {
                        WorkflowInstanceService instService = manager.GetWorkflowInstanceService();
                        WorkflowSubscriptionService subsService = manager.GetWorkflowSubscriptionService();
                        // Subscriptions are fetched once for the item's parent list and reused for
                        // every requested name.
                        WorkflowSubscriptionCollection subs = subsService.EnumerateSubscriptionsByList(listItem.Parent().Id());
                        context.Load(subs);
                        context.ExecuteQuery();
                        // Names are handled in the order given; a name listed twice is looked up
                        // and started twice, once per occurrence.
                        foreach (string subName in workflowSubNames)
                        {
                            foreach (WorkflowSubscription sub in subs)
                            {
                                // Names are matched by exact, case-sensitive string equality; a
                                // name with no matching subscription is passed over without a log
                                // entry.
                                if (sub.Name == subName)
                                {
                                    try
                                    {
                                        // An empty parameter dictionary starts the workflow with
                                        // no initiation values.
                                        Dictionary<string, object> parameters = new Dictionary<string, object>();
                                        instService.StartWorkflowOnListItem(sub, listItem.Id(), parameters);
                                        // Each start is sent in its own ExecuteQuery, so a failure
                                        // can be tied to one subscription name.
                                        context.ExecuteQuery();
                                        // Breaking after a successful start means only the first
                                        // subscription with this name is started; if the start
                                        // throws, the break is skipped and the next subscription
                                        // with the same name, if any, is tried.
                                        break;
                                    }
                                    catch (Exception ex)
                                    {
                                        // A failed start is logged with the subscription name and
                                        // the loops carry on with the remaining subscriptions and
                                        // names.
                                        ExportLogger.Instance().WriteToLog(Strings.WorkflowLogCategory(),
                                            Strings.ListItemWorkflowSubModule(), Strings.WorkflowStartError(), subName,ex.Message);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // This catch covers the connection and subscription loading; once it is reached no
                // further names are tried.
                ExportLogger.Instance().WriteToLog(Strings.WorkflowLogCategory(), Strings.ListItemWorkflowSubModule(), ex.Message);
            }
        }
        /// <summary>
        ///  get list of list workflow on list
        /// </summary>
        /// <param name="guid"></param>
        /// <param name="errorMessage"></param>
        public List<WorkflowInfo> GetListWorkflows(string guid, out string errorMessage)
        {
            // As in GetSiteWorkflows, workflows stays null unless the manager is connected and the
            // list id resolves.
            List<WorkflowInfo> workflows = null;
            WorkflowInfo workflow = null;
            errorMessage = string.Empty;
            // The guid string is resolved to a list before any context is opened; a null result
            // skips the scan and leaves workflows null.
            DocumentSetRef list = ConnectionSettings.FindList(guid);
            try
            {
                using (ClientContext context = ClientContextFactory.GetClientContext(ConnectionSettings.GetCurrentSite()))
                {
                    Microsoft.SharePoint.Client.Web web = context.Web;
                    WorkflowServicesManager manager = new WorkflowServicesManager(context, web);
                    context.Load(manager);
                    context.ExecuteQuery();
                    if (manager.IsConnected && list != null)
                    {
                        workflows = new List<WorkflowInfo>();
                        WorkflowSubscriptionService subsService = manager.GetWorkflowSubscriptionService();
                        WorkflowDeploymentService defService = manager.GetWorkflowDeploymentService();
                        // Published definitions only, loaded in one batch with both services.
                        WorkflowDefinitionCollection definitions = defService.EnumerateDefinitions(true);
                        context.Load(subsService);
                        context.Load(defService);
                        context.Load(definitions);
                        context.ExecuteQuery();

                        foreach (WorkflowDefinition definition in definitions)
                        {
                            // Only item-scoped definitions are considered here; among them the
                            // reusable property below tells reusable definitions from list ones.
                            if (definition.RestrictToType.Equals(Strings.ItemScope(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // A failure while reading one definition's subscriptions is logged
                                // and the loop moves on to the next definition; entries already
                                // added stay in the result.
                                try
                                {
                                    // The list's subscriptions are fetched again for every
                                    // item-scoped definition and filtered by DefinitionId, so a
                                    // definition attached twice to the list yields two entries and
                                    // one with no subscription on this list yields none.
                                    WorkflowSubscriptionCollection subs = subsService.EnumerateSubscriptionsByList(list.Id());
                                    context.Load(subs);
                                    context.ExecuteQuery();
                                    foreach (WorkflowSubscription sub in subs)
                                    {
                                        if (sub.DefinitionId == definition.Id)
                                        {
                                            workflow = new WorkflowInfo();
                                            workflow.Description = definition.Description;
                                            workflow.Name = definition.DisplayName;
                                            workflow.SubscriptionName = sub.Name;
                                            if (sub.PropertyDefinitions.ContainsKey(Strings.TaskListIdProperty()) && (sub.PropertyDefinitions[Strings.TaskListIdProperty()]) != null)
                                            {
                                                // The task and history list ids are parsed as GUIDs
                                                // only when their keys exist with non-null values;
                                                // otherwise the defaults remain.
                                                workflow.TaskListId = new Guid(sub.PropertyDefinitions[Strings.TaskListIdProperty()]);
                                            }
                                            if (sub.PropertyDefinitions.ContainsKey(Strings.HistoryListIdProperty()) && (sub.PropertyDefinitions[Strings.HistoryListIdProperty()]) != null)
                                            {
                                                workflow.HistoryListId = new Guid(sub.PropertyDefinitions[Strings.HistoryListIdProperty()]);
                                            }
                                            workflow.Id = definition.Id;
                                            // The reusable flag chooses which set of property keys
                                            // feeds the three Allow settings and whether FlowType
                                            // becomes Reusable or List.
                                            if (Convert.ToBoolean(definition.Properties[Strings.IsReusableProperty()]))
                                            {
                                                if (definition.Properties.ContainsKey(Strings.ReusableAllowAssociationProperty()) && (definition.Properties[Strings.ReusableAllowAssociationProperty()] != null))
                                                {
                                                    workflow.AllowAssociation = Convert.ToBoolean(definition.Properties[Strings.ReusableAllowAssociationProperty()]);
                                                }
                                                if (definition.Properties.ContainsKey(Strings.ReusableStaticInstanceProperty()) && (definition.Properties[Strings.ReusableStaticInstanceProperty()] != null))
                                                {
                                                    workflow.AllowStaticInstance =
                                                    Convert.ToBoolean(definition.Properties[Strings.ReusableStaticInstanceProperty()]);
                                                }
                                                if (definition.Properties.ContainsKey(Strings.ReusablePreserveRevisionProperty()) && (definition.Properties[Strings.ReusablePreserveRevisionProperty()] != null))
                                                {
                                                    workflow.AllowPreserveRevision =
                                                    Convert.ToBoolean(definition.Properties[Strings.ReusablePreserveRevisionProperty()]);
                                                }
                                                workflow.FlowType = WorkflowInfo.WorkflowType.Reusable;
                                            }
                                            else
                                            {
                                                if (definition.Properties.ContainsKey(Strings.AllowAssociationProperty()) && (definition.Properties[Strings.AllowAssociationProperty()] != null))
                                                {
                                                    workflow.AllowAssociation = Convert.ToBoolean(definition.Properties[Strings.AllowAssociationProperty()]);
                                                }
                                                if (definition.Properties.ContainsKey(Strings.StaticInstanceProperty()) && (definition.Properties[Strings.StaticInstanceProperty()] != null))
                                                {
                                                    workflow.AllowStaticInstance =
                                                    Convert.ToBoolean(definition.Properties[Strings.StaticInstanceProperty()]);
                                                }
                                                if (definition.Properties.ContainsKey(Strings.PreserveRevisionProperty()) && (definition.Properties[Strings.PreserveRevisionProperty()] != null))
                                                {
                                                    workflow.AllowPreserveRevision =
                                                    Convert.ToBoolean(definition.Properties[Strings.PreserveRevisionProperty()]);
                                                }
                                                workflow.FlowType = WorkflowInfo.WorkflowType.List;
                                            }
                                            workflow.Xaml = definition.Xaml;
                                            // Unlike the site path, IsEnabled and EventTypes come
                                            // from each matching subscription rather than from the
                                            // first one.
                                            workflow.IsEnabled = sub.Enabled;

                                            List<string> eventTypes = new List<string>();
                                            foreach (string eventType in sub.EventTypes)
                                            {
                                                eventTypes.Add(eventType);
                                            }
                                            workflow.EventTypes = eventTypes;
                                            workflows.Add(workflow);
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    ExportLogger.Instance().WriteToLog(Strings.WorkflowLogCategory(),
                                        Strings.ListWorkflowSubModule(), Strings.DefinitionReadError(), ex.Message);
                                }
                            }
                        }

                    }
                    else
                    {
                        // Reached when the manager is not connected or the list was not found; the
                        // same not-connected message is logged in both cases.
                        ExportLogger.Instance().WriteToLog(Strings.WorkflowLogCategory(), Strings.ListWorkflowSubModule(), Strings.WorkflowManagerNotConnected());
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures outside the per-definition catch end the scan here and are only logged;
                // any entries already added are still returned.
                ExportLogger.Instance().WriteToLog(Strings.WorkflowLogCategory(), Strings.ListWorkflowSubModule(), ex.Message);
            }
            return workflows;
        }

        #endregion

    }
}
