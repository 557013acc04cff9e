/*
 * Prepares workflows on the destination SharePoint site during an export.
 * CreateUnavailableWorkflows checks each workflow template against the destination. It uses a CSOM
 * query for versions newer than SP2010 and _x64updater for SP2010. It calls EnableWorkflowFeature
 * when needed, then removes the details that call marked as processed from the caller's list.
 * PauseWorkflows disables enabled workflow associations on the destination list and its content
 * types, and records their names in _pausedWorkflows. Errors are written to the export log rather
 * than thrown, so processing moves on to the next item.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

using Pelvera.XPlica.FriendLayer;

using Pelvera.XPlica;

using Microsoft.SharePoint;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Workflow;
using Microsoft.SharePoint.Client.WorkflowServices;
using Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.DMS;
using System.Xml.Linq;
using System.Linq;
using Pelvera.XPlica.Exporting.SOM;
using System.Collections;
using DocumentFormat.OpenXml.Drawing;

using Pelvera.XPlica.Exporting.ContentDeployment12;
using Pelvera.XPlica.Exporting.ContentDeploymentEntityDeployment12;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.XPlicaSearch12;
using Pelvera.XPlica.Exporting.XPlicaWorkflow12;
using Pelvera.Windows.Application.Logging;
using System.Web;
using Pelvera.XPlica.Export.TermManagement15;
using Pelvera.SharePoint.Remoting;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.XPlica.Exporting.XPlicaListManagementNAC14;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// The caller's list is changed in place: entries handled by EnableWorkflowFeature are
        /// removed from it after the loop.
        /// </summary>
        private void CreateUnavailableWorkflows(ref List<WorkflowDetails> details, CSOMWeb targetWeb, bool isSiteLevel = false)
        {
            // EnableWorkflowFeature fills this through its ref parameter. Removal waits until
            // enumeration of details ends, because removing inside the foreach would throw
            // InvalidOperationException.
            List<WorkflowDetails> listProcessedDetails = new List<WorkflowDetails>();
            foreach (WorkflowDetails wfDetail in details)
            {
                if ((int)_destinationList.GetSharePointVersion().MajorVersion > (int)SPVersionFamily.SP2010)
                {
                    try
                    {
                        // A new client context is opened for each detail and disposed at the end
                        // of that iteration.
                        using (ClientContext destinationContext = _destinationRequestManager.GetClientContext(_destinationList.GetServerControlDetails()))
                        {
                            #region Get Throught CSOM

                            Guid workflowBaseId = wfDetail.TemplateId;
                            // Loads only Name and Id for templates whose Id matches the detail's
                            // TemplateId.
                            IEnumerable<WorkflowTemplate> existingTemplates = destinationContext.LoadQuery(destinationContext.Web.WorkflowTemplates.Include(wt => wt.Name, wt => wt.Id).Where(a => a.Id == workflowBaseId));
                            destinationContext.ExecuteQuery();

                            // True when the query returned at least one matching template.
                            bool hasInDestinationWeb = existingTemplates != null && existingTemplates.Count() > 0;

                            // Enabling runs when the id is not a value in the source web's type
                            // map, or when the template is absent from the destination. For
                            // example, an id found in both the map and the destination is skipped.
                            if (!_sourceWeb.GetWFTypesMap().ContainsValue(workflowBaseId.ToString()) || !hasInDestinationWeb)
                            {
                                string existingName = string.Empty;
                                if (hasInDestinationWeb)
                                {
                                    // Passes the destination's name for the template; it stays
                                    // empty when no template was found.
                                    existingName = existingTemplates.First().Name;
                                }
                                EnableWorkflowFeature(workflowBaseId.ToString(), isSiteLevel, targetWeb, wfDetail, hasInDestinationWeb, existingName, ref listProcessedDetails);
                            }
                            #endregion
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failure only skips this detail; the loop continues with the next one.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Utils.GetExportLogPath(), "{0}", ex.Message);
                    }
                }
                // On SP2010 the existence check is delegated to _x64updater, which returns the
                // flag and fills the message and name.
                if (_destinationList.GetSharePointVersion().MajorVersion == SPVersionFamily.SP2010)
                {
                    try
                    {
                        string x64Message = string.Empty;
                        string existingName = string.Empty;
                        bool hasInDestinationWeb = _x64updater.CreateUnavailableWorkflows(wfDetail.TemplateId, out x64Message, out existingName);
                        // A non-empty message blocks feature enabling for this detail; the message
                        // is logged just below.
                        if (string.IsNullOrEmpty(x64Message))
                        {
                            if (!_sourceWeb.GetWFTypesMap().ContainsValue(wfDetail.TemplateId.ToString()) || !hasInDestinationWeb)
                            {
                                EnableWorkflowFeature(wfDetail.TemplateId.ToString(), isSiteLevel, targetWeb, wfDetail, hasInDestinationWeb, existingName, ref listProcessedDetails);
                            }
                        }
                        if (x64Message != string.Empty)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Utils.GetExportLogPath(), "{0}", x64Message);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Utils.GetExportLogPath(), "{0}", ex.Message);
                    }
                }
            }

            // Runs only after every detail has been examined, so the removals do not disturb the
            // first loop.
            foreach (WorkflowDetails wfDetail in listProcessedDetails)
            {
                try
                {
                    // Contains and Remove rely on WorkflowDetails equality, and Remove drops only
                    // the first matching entry.
                    if (details.Contains(wfDetail))
                    {
                        details.Remove(wfDetail);
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Utils.GetExportLogPath(), "{0} : {1}", "OperationFailedWfMissingInTargetListCSOMCollection", ex.Message);
                }
            }
        }

        /// <summary>
        /// _pausedWorkflows is replaced on each call, so it holds only the names paused by the
        /// latest run.
        /// </summary>
        private void PauseWorkflows()
        {
            _pausedWorkflows = new List<string>();
            using (ClientContext destinationContext = _destinationRequestManager.GetClientContext(_destinationList.GetServerControlDetails()))
            {
                string listName = _destinationList.GetName();

                // Selects the destination list by Title equal to its configured name, with content
                // types included.
                IEnumerable<Microsoft.SharePoint.Client.List> destinationLists = destinationContext.LoadQuery(destinationContext.Web.Lists.Include(n => n.Title, n => n.ContentTypes).Where(n => n.Title == listName));

                try
                {
                    // A failure here is logged and execution carries on to the queries below.
                    destinationContext.ExecuteQuery();
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Utils.GetExportLogPath(), "{0}", ex.Message);
                }

                // Null when no list matched. The property access in the next block would then
                // throw, and the outer catch at the end would log it.
                Microsoft.SharePoint.Client.List destinationListReference = destinationLists.FirstOrDefault();

                try
                {
                    // This query and the content type query are sent together by the single
                    // ExecuteQuery below.
                    IEnumerable<Microsoft.SharePoint.Client.Workflow.WorkflowAssociation> legacyWorkflowAssociations = destinationContext.LoadQuery(
                    destinationListReference.WorkflowAssociations.Include(n => n.Enabled, n => n.Name).Where(n => n.Enabled == true));


                    IEnumerable<Microsoft.SharePoint.Client.ContentType> contentTypes = destinationContext.LoadQuery(
                        destinationListReference.ContentTypes.Include(n => n.Name, n => n.WorkflowAssociations).Where(n => n.WorkflowAssociations != null));

                    destinationContext.ExecuteQuery();

                    foreach (Microsoft.SharePoint.Client.ContentType destinationContentType in contentTypes)
                    {
                        // Each content type's associations need their own round trip to the
                        // server.
                        IEnumerable<Microsoft.SharePoint.Client.Workflow.WorkflowAssociation> contentTypeWorkflowAssociations = destinationContext.LoadQuery(
                            destinationContentType.WorkflowAssociations.Include(n => n.Enabled, n => n.Name).Where(n => n.Enabled == true));
                        destinationContext.ExecuteQuery();

                        foreach (Microsoft.SharePoint.Client.Workflow.WorkflowAssociation contentTypewfAssociation in contentTypeWorkflowAssociations)
                        {
                            if (contentTypewfAssociation.Enabled)
                            {
                                // Each association is updated with its own ExecuteQuery, so one
                                // failed update is logged without stopping the rest. The name is
                                // added before that query runs, so it is recorded even if the
                                // update fails.
                                contentTypewfAssociation.Enabled = false;
                                contentTypewfAssociation.Update();
                                _pausedWorkflows.Add(contentTypewfAssociation.Name);
                                try
                                {
                                    destinationContext.ExecuteQuery();
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Utils.GetExportLogPath(), "{0}", ex.Message);
                                }
                            }
                        }
                    }

                    // List-level associations are handled after the content type ones. A name used
                    // in both places appears twice in _pausedWorkflows.
                    foreach (Microsoft.SharePoint.Client.Workflow.WorkflowAssociation legacyWfAssociation in legacyWorkflowAssociations)
                    {
                        if (legacyWfAssociation.Enabled)
                        {
                            legacyWfAssociation.Enabled = false;
                            legacyWfAssociation.Update();
                            _pausedWorkflows.Add(legacyWfAssociation.Name);
                            try
                            {
                                destinationContext.ExecuteQuery();
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Utils.GetExportLogPath(), "{0}", ex.Message);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Utils.GetExportLogPath(), "{0}", ex.Message);
                }
            }

        }

    }
}
