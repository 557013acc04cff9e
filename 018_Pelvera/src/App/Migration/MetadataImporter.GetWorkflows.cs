/*
 * Reads the workflow associations of one named SharePoint list through the client object model and
 * turns each into a WorkflowDetails record. GetWorkflows opens a client context, finds the list by
 * title, then collects workflows bound to the list itself and workflows bound to each of its
 * content types. The two kinds are told apart by the Type field and by ContentTypeName being set
 * only for content-type entries. Any failure is logged and swallowed, so callers receive whatever
 * list was built before it.
 */
using System;
using System.Linq;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Workflow;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace App.Migration
{
    /// <summary>
    /// Used to export the details workflow details
    /// </summary>
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
    /// <summary>
    /// Returns null if the failure happens before the result list is created, an empty list if no
    /// list has the given title, otherwise one entry per association found.
    /// </summary>
    public System.Collections.Generic.List<WorkflowDetails> GetWorkflows(string listName, out string templateId)
    {
        System.Collections.Generic.List<WorkflowDetails> oWorkflowDetails = null;
        WorkflowDetails workflowDetails = null;
        // The out templateId is set to empty here and is not assigned again, so callers always
        // receive an empty string.
        templateId = string.Empty;
            try
            {
                // The using block disposes the context once all queries have run, including on the
                // exception path.
                using (ClientContext xPlicaContext = ClientContextFactory.GetContext(ConnectionSettings.GetConnection()))
                {
                    Web spWeb = xPlicaContext.Web;
                    // Include limits the load to title, workflow associations and content types;
                    // nothing is fetched until ExecuteQuery sends the batched request.
                    var spLists = xPlicaContext.LoadQuery(from spList in spWeb.Lists.Include(spList => spList.Title, spList => spList.WorkflowAssociations, spList => spList.ContentTypes)
                                   where spList.Title == listName && spList.WorkflowAssociations != null
                                   select spList);
                    xPlicaContext.ExecuteQuery();

                    oWorkflowDetails = new System.Collections.Generic.List<WorkflowDetails>();

                    // With no list of that title, the method skips straight to returning the empty
                    // list created above.
                    if (spLists.FirstOrDefault() != null)
                    {
                        // If several lists matched the title, only the first is used.
                        List spList = spLists.First();
                        // This second round trip needs the list object resolved by the first
                        // query, which is why the loads cannot be batched together.
                        var spWorkflows = xPlicaContext.LoadQuery(from spWorkflow in spList.WorkflowAssociations.Include(spWorkflow1 => spWorkflow1.AllowManual, spWorkflow1 => spWorkflow1.AssociationData, spWorkflow1 => spWorkflow1.AutoStartChange,
                            spWorkflow1 => spWorkflow1.AutoStartCreate, spWorkflow1 => spWorkflow1.BaseId, spWorkflow1 => spWorkflow1.Description, spWorkflow1 => spWorkflow1.Enabled, spWorkflow1 => spWorkflow1.HistoryListTitle,
                                               spWorkflow1 => spWorkflow1.Name, spWorkflow1 => spWorkflow1.TaskListTitle)
                                           select spWorkflow);
                        xPlicaContext.ExecuteQuery();

                        foreach (var oWorkflow in spWorkflows)
                        {
                            workflowDetails = new WorkflowDetails();
                            workflowDetails.AssociatedListName = spList.Title;
                            workflowDetails.Name = oWorkflow.Name;
                            workflowDetails.AllowManual = oWorkflow.AllowManual;
                            workflowDetails.AssociationData = oWorkflow.AssociationData;
                            workflowDetails.AutoStartChange = oWorkflow.AutoStartChange;
                            workflowDetails.AutoStartCreate = oWorkflow.AutoStartCreate;
                            workflowDetails.Description = oWorkflow.Description;
                            workflowDetails.Enabled = oWorkflow.Enabled;
                            workflowDetails.HistoryListTitle = oWorkflow.HistoryListTitle;
                            workflowDetails.TaskListTitle = oWorkflow.TaskListTitle;
                            // BaseId is stored as the template identifier of each association.
                            workflowDetails.TemplateId = oWorkflow.BaseId;
                            workflowDetails.Type = AssociationType.List;
                            oWorkflowDetails.Add(workflowDetails);
                        }

                        // Content types are loaded in a third round trip, with their names so each
                        // entry can record which content type owns the workflow.
                        var spContTypes = xPlicaContext.LoadQuery(from spContType in spList.ContentTypes.Include(spContType1 => spContType1.WorkflowAssociations, spContType1 => spContType1.Name)
                                           where spContType.WorkflowAssociations != null
                                           select spContType);
                        xPlicaContext.ExecuteQuery();

                        if (spContTypes.FirstOrDefault() != null)
                        {
                            foreach (var spContType in spContTypes)
                            {
                                // Each content type costs its own ExecuteQuery, so a list with 4
                                // content types makes 3 + 4 = 7 server calls in total.
                                var workflows = xPlicaContext.LoadQuery(from wf in spContType.WorkflowAssociations.Include(spWorkflow1 => spWorkflow1.AllowManual, spWorkflow1 => spWorkflow1.AssociationData, spWorkflow1 => spWorkflow1.AutoStartChange,
                                spWorkflow1 => spWorkflow1.AutoStartCreate, spWorkflow1 => spWorkflow1.BaseId, spWorkflow1 => spWorkflow1.Description, spWorkflow1 => spWorkflow1.Enabled, spWorkflow1 => spWorkflow1.HistoryListTitle,
                                                    spWorkflow1 => spWorkflow1.Name, spWorkflow1 => spWorkflow1.TaskListTitle) select wf);
                                xPlicaContext.ExecuteQuery();

                                foreach (var oWorkflow in workflows)
                                {
                                    workflowDetails = new WorkflowDetails();
                                    workflowDetails.AssociatedListName = spList.Title;
                                    // For example, a list with 2 list workflows and content types
                                    // A with 1 workflow and B with none yields 3 entries, the last
                                    // one with ContentTypeName A.
                                    workflowDetails.ContentTypeName = spContType.Name;
                                    workflowDetails.Name = oWorkflow.Name;
                                    workflowDetails.AllowManual = oWorkflow.AllowManual;
                                    workflowDetails.AssociationData = oWorkflow.AssociationData;
                                    workflowDetails.AutoStartChange = oWorkflow.AutoStartChange;
                                    workflowDetails.AutoStartCreate = oWorkflow.AutoStartCreate;
                                    workflowDetails.Description = oWorkflow.Description;
                                    workflowDetails.Enabled = oWorkflow.Enabled;
                                    workflowDetails.HistoryListTitle = oWorkflow.HistoryListTitle;
                                    workflowDetails.TaskListTitle = oWorkflow.TaskListTitle;
                                    workflowDetails.TemplateId = oWorkflow.BaseId;
                                    // ListContentType marks entries added in this loop,
                                    // distinguishing them from the AssociationType.List entries
                                    // added earlier.
                                    workflowDetails.Type = AssociationType.ListContentType;
                                    oWorkflowDetails.Add(workflowDetails);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the exception message is written to the export log; the exception itself is
                // not rethrown.
                Logging.ExportLogger.GetInstance().WriteToLog(Strings.ErrorSeverity(), Strings.ExportGeneralLog(), ex.Message);
            }
            // Entries added before a failure are still returned, so a partial list does not signal
            // that an error occurred.
            return oWorkflowDetails;
    }
    }
}
