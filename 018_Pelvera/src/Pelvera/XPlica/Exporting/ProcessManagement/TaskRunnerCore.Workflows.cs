/*
 * Reads the workflow associations of the source web through the SharePoint client object model and
 * flattens them into WorkflowDetails records. Associations bound directly to the web are collected
 * first and tagged Site. Then each site content type's associations are loaded one content type at
 * a time and tagged SiteContentType, together with the content type's name. The class's
 * _sourceRequestManager and _sourceWeb supply the client context and the web URL. Failures are
 * reported through the out string rather than thrown.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Linq.Expressions;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.FormsManagement;

using Pelvera.XPlica.Exporting.Enums;


using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Utilities;
using Microsoft.SharePoint.Client.Workflow;
using Microsoft.SharePoint.Client.WorkflowServices;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.BusinessObjects;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Class methods

        #region Read

       
        /// <summary>
        /// Returns the flattened list, with site-level entries ahead of content-type entries. On
        /// success errors is empty. On failure errors holds the exception message, and the list is
        /// null if the first round trip failed or partly filled if a later one did.
        /// </summary>
        public List<WorkflowDetails> GetSiteWorkflows(out String errors)
        {
            // Stays null until the first query has executed, which is what lets a caller tell an
            // early failure apart from an empty list.
            List<WorkflowDetails> siteWorkflows = null;
            WorkflowDetails siteWorkflow = null;
            errors = String.Empty;

            try
            {
                // Every query and every read of loaded properties happens inside this block,
                // before the context is disposed.
                using (ClientContext ctx = _sourceRequestManager.GetClientContext(_sourceWeb.WebUrl))
                {
                    Web rootWeb = ctx.Web;
                    WorkflowAssociationCollection siteWorkflowCollection = rootWeb.WorkflowAssociations;
                    // Include names the association properties to fetch, and only these are read
                    // below because other properties are not loaded. The query returns nothing
                    // usable until ExecuteQuery runs.
                    IEnumerable<WorkflowAssociation> siteWorkflowResults = ctx.LoadQuery(siteWorkflowCollection.Include(
                                                            w => w.AllowManual,
                                                            w => w.AssociationData,
                                                            w => w.AutoStartChange,
                                                            w => w.AutoStartCreate,
                                                            w => w.BaseId,
                                                            w => w.Description,
                                                            w => w.Enabled,
                                                            w => w.HistoryListTitle,
                                                            w => w.Name,
                                                            w => w.TaskListTitle).Select(wc => wc));
                    // This is the first server round trip. Enumerating siteWorkflowResults before
                    // it would yield no loaded data.
                    ctx.ExecuteQuery();
                    // The list is created only after the first query succeeds, so a failure here
                    // leaves siteWorkflows null.
                    siteWorkflows = new List<WorkflowDetails>();

                    foreach (WorkflowAssociation siteWF in siteWorkflowResults)
                    {
                        siteWorkflow = new WorkflowDetails();
                        siteWorkflow.Name = siteWF.Name;
                        siteWorkflow.AllowManual = siteWF.AllowManual;
                        siteWorkflow.AssociationData = siteWF.AssociationData;
                        siteWorkflow.AutoStartChange = siteWF.AutoStartChange;
                        siteWorkflow.AutoStartCreate = siteWF.AutoStartCreate;
                        siteWorkflow.Description = siteWF.Description;
                        siteWorkflow.Enabled = siteWF.Enabled;
                        siteWorkflow.HistoryListTitle = siteWF.HistoryListTitle;
                        siteWorkflow.TaskListTitle = siteWF.TaskListTitle;
                        // The association's BaseId is stored as the record's TemplateId.
                        siteWorkflow.TemplateId = siteWF.BaseId;
                        siteWorkflow.Type = AssociationType.Site;

                        siteWorkflows.Add(siteWorkflow);
                    }

                    // The content types loaded here are those of the same web object used for the
                    // site-level associations.
                    ContentTypeCollection siteContentTypeCollection = rootWeb.ContentTypes;
                    //Query
                    var contentTypeResults = ctx.LoadQuery(siteContentTypeCollection.Include(c => c.Name, c => c.WorkflowAssociations).Where(ctc => ctc.WorkflowAssociations != null));
                    //Execute the query to the server.
                    ctx.ExecuteQuery();

                    // Each content type costs one more ExecuteQuery. For example, with 5 content
                    // types the method makes 2 + 5 = 7 round trips in all.
                    foreach (ContentType contentType in contentTypeResults)
                    {
                        WorkflowAssociationCollection contentTypeWorkflowCollection = contentType.WorkflowAssociations;
                        // The collection was loaded with the content type, but its items'
                        // properties are requested separately here. This mirrors the same Include
                        // list as the site-level query.
                        IEnumerable<WorkflowAssociation> contentTypeWorkflowResults = ctx.LoadQuery(contentTypeWorkflowCollection.Include(
                                                                            w => w.AllowManual,
                                                                            w => w.AssociationData,
                                                                            w => w.AutoStartChange,
                                                                            w => w.AutoStartCreate,
                                                                            w => w.BaseId,
                                                                            w => w.Description,
                                                                            w => w.Enabled,
                                                                            w => w.HistoryListTitle,
                                                                            w => w.Name,
                                                                            w => w.TaskListTitle).Select(wc => wc));
                        ctx.ExecuteQuery();

                        foreach (WorkflowAssociation contentTypeWF in contentTypeWorkflowResults)
                        {
                            siteWorkflow = new WorkflowDetails();
                            // Only content-type entries set ContentTypeName. Site-level records
                            // leave it at its default.
                            siteWorkflow.ContentTypeName = contentType.Name;
                            siteWorkflow.Name = contentTypeWF.Name;
                            siteWorkflow.AllowManual = contentTypeWF.AllowManual;
                            siteWorkflow.AssociationData = contentTypeWF.AssociationData;
                            siteWorkflow.AutoStartChange = contentTypeWF.AutoStartChange;
                            siteWorkflow.AutoStartCreate = contentTypeWF.AutoStartCreate;
                            siteWorkflow.Description = contentTypeWF.Description;
                            siteWorkflow.Enabled = contentTypeWF.Enabled;
                            siteWorkflow.HistoryListTitle = contentTypeWF.HistoryListTitle;
                            siteWorkflow.TaskListTitle = contentTypeWF.TaskListTitle;
                            siteWorkflow.TemplateId = contentTypeWF.BaseId;
                            siteWorkflow.Type = AssociationType.SiteContentType;

                            siteWorkflows.Add(siteWorkflow);
                        }
                    }

                    
                }
            }
            catch (Exception exc)
            {
                // The failure is logged and its message returned in errors, so the caller does
                // not take a partial or null result for a complete one.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ErrorSourceName, _sourceWeb.WebUrl, exc.Message);
                errors = exc.Message;
            }

            // If an exception occurred after some entries were added, the partial list is still
            // returned alongside the message in errors.
            return siteWorkflows;
        }
        #endregion

        #endregion
    }
}
