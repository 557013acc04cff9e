/*
 * Reads the workflow associations of one named list on the source site through the SharePoint
 * client object model and turns each one into a WorkflowDetails record. Associations on the list
 * itself are added first, then those on each of the list's content types, which also carry the
 * content type name. Each batch of loads is sent with its own ExecuteQuery, so every content type
 * costs one extra server round trip. Errors are written to the error log instead of being thrown.
 */
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Linq;
    using System.Web;
    using System.Windows.Forms;
    using System.Xml.Serialization;
    using Microsoft.SharePoint.Client;

    using Pelvera.SharePoint.Remoting;
    using Pelvera.Utils;
    using WorkflowServices = Microsoft.SharePoint.Client.WorkflowServices;
    using Microsoft.SharePoint.Client.Taxonomy;

    using ServicesLogging = Pelvera.SharePoint.Remoting.Logging;

    using Pelvera.XPlica.Exporting.SiteManagement12;
    using Pelvera.XPlica.Exporting.SiteManagement15;
    using Pelvera.XPlica.Exporting.SiteManagement16;
    using Pelvera.XPlica.Exporting.SiteManagement2012;
    using Pelvera.XPlica.Exporting.SiteManagement2013;
    using Pelvera.XPlica.Exporting.XPlicaListManagement15;
    using Pelvera.XPlica.Exporting.XPlicaListManagement2012;
    using Pelvera.XPlica.Exporting.XPlicaListManagement2013;
    using Pelvera.XPlica.Exporting.XPlicaListManagement16;
    using DocumentFormat.OpenXml.Wordprocessing;
    using System.Data.SqlClient;
    using System.Data.Common;
    using WorkflowDetails = Pelvera.XPlica.Exporting.XPlicaListManagement12.WorkflowDetails;

    public partial class TaskRunnerCore : TaskRunnerBase, Pelvera.DMS.ITaskRunner
    {
        /// <summary>
        /// Returns null when the connection or the first query fails, and an empty list when no
        /// list has the given title. Otherwise it returns every association gathered before any
        /// later failure.
        /// </summary>
        public List<Pelvera.XPlica.Exporting.XPlicaListManagement12.WorkflowDetails> GetListWorkflows(string ListName, out string errorMessage)
        {
            // Stays null until the first query succeeds, so callers can tell a failed lookup from
            // a list that has no workflows.
            List<WorkflowDetails> _workflowDetails = null;

            WorkflowDetails _wf = null;
            // Cleared at the start; failures are reported through the error log and the return
            // value, not through this parameter.
            errorMessage = string.Empty;
            try
            {
                // The context is disposed when this block ends, so all loading must happen inside
                // it.
                using (ClientContext _clientContext = _sourceRequestManager.GetClientContext(_sourceWeb.FullUrl))
                {
                    var spWeb = _clientContext.Web;
                    // The title filter and the association check are sent to the server as part of
                    // the query. Include requests the associations and content types so they can
                    // be read after execution.
                    var list = _clientContext.LoadQuery(spWeb.Lists.Include(t => t.Title, t => t.WorkflowAssociations, t => t.ContentTypes).Where(l => l.Title == ListName && l.WorkflowAssociations != null));
                    _clientContext.ExecuteQuery();

                    _workflowDetails = new List<WorkflowDetails>();
                    // When several lists match, only the first is used; when none match, the empty
                    // list is returned.
                    if (list.FirstOrDefault() != null)
                    {
                        var ls = list.First();


                        // List WorkFlows

                        var workflows = _clientContext.LoadQuery(ls.WorkflowAssociations.Include(w => w.AllowManual, w => w.AssociationData, w => w.AutoStartChange, w => w.AutoStartCreate, w => w.BaseId, w => w.Description, w => w.Enabled, w => w.HistoryListTitle, w => w.Name, w => w.TaskListTitle).Select(wf => wf));
                        // Only the properties named in the Include above are loaded. Any new field
                        // copied below must be added there too, because reading a property that
                        // was not loaded throws.
                        _clientContext.ExecuteQuery();

                        foreach (var listWorkflow in workflows)
                        {
                            _wf = new WorkflowDetails();
                            _wf.AssociatedListName = ls.Title;
                            _wf.Name = listWorkflow.Name;
                            _wf.AllowManual = listWorkflow.AllowManual;
                            _wf.AssociationData = listWorkflow.AssociationData;
                            _wf.AutoStartChange = listWorkflow.AutoStartChange;
                            _wf.AutoStartCreate = listWorkflow.AutoStartCreate;
                            _wf.Description = listWorkflow.Description;
                            _wf.Enabled = listWorkflow.Enabled;
                            _wf.HistoryListTitle = listWorkflow.HistoryListTitle;
                            _wf.TaskListTitle = listWorkflow.TaskListTitle;
                            // The association's BaseId is stored as the template identifier.
                            _wf.TemplateId = listWorkflow.BaseId;
                            _wf.Type = XPlicaListManagement12.AssociationType.List;
                            _workflowDetails.Add(_wf);
                        }


                        // Only each content type's name and its association collection are
                        // requested here; the associations' own properties are loaded per content
                        // type below.
                        var contentTypes = _clientContext.LoadQuery(ls.ContentTypes.Include(t => t.WorkflowAssociations, t => t.Name).Where(c => c.WorkflowAssociations != null));
                        _clientContext.ExecuteQuery();

                        // Skips the loop when no content type with associations came back; the
                        // foreach alone would behave the same on an empty result.
                        if (contentTypes.FirstOrDefault() != null)
                        {
                            foreach (var ct in contentTypes)
                            {
                                // Runs one query per content type, so a list with five content
                                // types makes five more round trips after the two above.
                                var cWorkFlows = _clientContext.LoadQuery(ct.WorkflowAssociations.Include(w => w.AllowManual, w => w.AssociationData, w => w.AutoStartChange, w => w.AutoStartCreate, w => w.BaseId, w => w.Description, w => w.Enabled, w => w.HistoryListTitle, w => w.Name, w => w.TaskListTitle).Select(wf => wf));
                                _clientContext.ExecuteQuery();

                                foreach (var workflow in cWorkFlows)
                                {
                                    _wf = new WorkflowDetails();
                                    _wf.AssociatedListName = ls.Title;
                                    // ContentTypeName is set only on these entries, which,
                                    // together with Type, separates them from list-level ones.
                                    _wf.ContentTypeName = ct.Name;
                                    _wf.Name = workflow.Name;
                                    _wf.AllowManual = workflow.AllowManual;
                                    _wf.AssociationData = workflow.AssociationData;
                                    _wf.AutoStartChange = workflow.AutoStartChange;
                                    _wf.AutoStartCreate = workflow.AutoStartCreate;
                                    _wf.Description = workflow.Description;
                                    _wf.Enabled = workflow.Enabled;
                                    _wf.HistoryListTitle = workflow.HistoryListTitle;
                                    _wf.TaskListTitle = workflow.TaskListTitle;
                                    _wf.TemplateId = workflow.BaseId;
                                    _wf.Type = XPlicaListManagement12.AssociationType.ListContentType;
                                    _workflowDetails.Add(_wf);
                                }


                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the stack trace and message are logged; the exception is swallowed and
                // execution continues to the return.
                Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonMessages.ERROR, ex.StackTrace, ex.Message);
            }
            // If the failure came after the list was created, the entries added so far are
            // returned as a partial result.
            return _workflowDetails;
        }


    }
}
