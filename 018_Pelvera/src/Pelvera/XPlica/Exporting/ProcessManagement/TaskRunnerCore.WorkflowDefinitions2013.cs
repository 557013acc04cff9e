/*
 * Copies SharePoint 2013-style workflow definitions to the destination site through the
 * client-side workflow deployment service. SaveWorkflowDefinition2013 opens a destination client
 * context for each definition and checks whether a definition with the same id already exists
 * there. Depending on the conflict setting, it then writes and publishes a new definition. The
 * shared _updatedReusableWorkflowTemplates set stops the same template key from being written
 * twice while this runner lives. When replacing, the old definition is deleted before the new one
 * is saved, and RestoreWorkflowDefinition2013 writes the loaded copy back if the save or publish
 * throws.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Pelvera.XPlica.Exporting.Model;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using TermStoreTerm = Microsoft.SharePoint.Client.Taxonomy.Term;
using TermStore = Microsoft.SharePoint.Client.Taxonomy.TermStore;
using TermSet = Microsoft.SharePoint.Client.Taxonomy.TermSet;
using TermGroup = Microsoft.SharePoint.Client.Taxonomy.TermGroup;
using Pelvera.XPlica.Exporting.IO;
using Pelvera.XPlica.Exporting.CustomActions;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Microsoft.SharePoint.Client.WorkflowServices;
using Pelvera.SharePoint.Remoting;
using Pelvera.XPlica.Exporting.mscomm;
using RemotingCLT = Pelvera.SharePoint.Remoting.RemotingCLT;
using Pelvera.DMS;
using System.Collections.Concurrent;
using Pelvera.XPlica.Exporting.ActivityLogging;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.XPlica.Exporting.XPlicaListManagement15.Exporting;
using Pelvera.XPlica.Exporting.Compress;
using Pelvera.XPlica.Exporting.Export;


namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// An error on a single definition is logged and the loop moves on. Any exception that
        /// escapes that inner handler, such as a failed connection or query, is caught by the outer
        /// handler and ends processing of all remaining entries.
        /// </summary>
        private void SaveWorkflowDefinition2013(List<Workflow2013> details)
        {
            try
            {
                foreach (var die in details)
                {
                    // A fresh context is created and disposed for each entry, always against the
                    // destination list's site URL, so every definition goes to the same web.
                    using (var et = _destinationRequestManager.GetDestinationClientContext(this._destinationList.GetSiteInfo().GetSiteUrl()))
                    {
                        var workflowBaseId = die.Id;
                        // The key recorded in the shared set is the id's string form with that
                        // fixed suffix removed. The id itself, not this key, is used for the
                        // server lookup, delete and save.
                        var wfb = workflowBaseId.ToString().Replace("_AsyncProcessEvent&c=7", "");
                        Microsoft.SharePoint.Client.Web web = et.Web;
                        WorkflowServicesManager servicesManager = new WorkflowServicesManager(et, web);
                        et.Load(servicesManager);
                        et.ExecuteQuery();
                        // If the workflow service is not connected for this web, the entry is
                        // skipped and nothing is logged.
                        if (servicesManager.IsConnected)
                        {
                            WorkflowDeploymentService deploymentService = servicesManager.GetWorkflowDeploymentService();
                            // The true argument limits the enumeration to published definitions,
                            // so an unpublished definition with the same id does not count as
                            // existing here.
                            WorkflowDefinitionCollection definitionCollection = deploymentService.EnumerateDefinitions(true);
                            et.Load(deploymentService);

                            // Only the Id property is requested and the filter is applied in the
                            // query, so only a definition matching this id comes back, not the
                            // full collection.
                            var existingWorkflowDefs = et.LoadQuery(definitionCollection.Include(wd => wd.Id).Where(wd => wd.Id == workflowBaseId)); 
                            et.ExecuteQuery();
                            // anyItems is true when a published definition with this id already
                            // exists on the destination.
                            var anyItems = existingWorkflowDefs != null && (existingWorkflowDefs != null && existingWorkflowDefs.Count() != 0);
                            // A definition is written when none exists. An existing one is
                            // overwritten only when the conflict option is Replace; with any other
                            // option the entry is left as it is.
                            if (!anyItems || this._taskSettings.SharePointContentOptions.ExistingWorkflows == SPContentOptions.WorkflowsConflict.Replace)
                            {
                                if (!this._updatedReusableWorkflowTemplates.Contains(wfb))
                                {
                                    // The key is recorded before the save is attempted, so a later
                                    // entry with the same key is skipped even if this save fails.
                                    this._updatedReusableWorkflowTemplates.Add(wfb);
                                    WorkflowDefinition previousDefinition = null;
                                    try
                                    {
                                        if (anyItems)
                                        {
                                            // The delete is committed on its own. The old
                                            // definition is loaded first so that, once deleted,
                                            // it can be saved again if the save below fails.
                                            WorkflowDefinition existingDefinition = deploymentService.GetDefinition(workflowBaseId);
                                            et.Load(existingDefinition);
                                            et.ExecuteQuery();
                                            deploymentService.DeleteDefinition(workflowBaseId);
                                            et.ExecuteQuery();
                                            // previousDefinition is set only after the delete has
                                            // committed, so the catch restores only when something
                                            // was actually removed.
                                            previousDefinition = existingDefinition;
                                        }
                                        WorkflowDefinition workflowDefinition = new WorkflowDefinition(et);
                                        workflowDefinition.Description = die.Description;
                                        workflowDefinition.DisplayName = die.TemplateName;
                                        workflowDefinition.Id = die.Id;
                                        // Site workflows are bound to the site type with shared
                                        // scope. Other types are bound to lists: Reusable gets
                                        // shared scope and any remaining type gets list scope. For
                                        // example, a Reusable entry ends up with the list type and
                                        // shared scope.
                                        if (die.Type == Workflow2013.WorkflowType.Site)
                                        {
                                            workflowDefinition.RestrictToType = WorkflowRestrictTypes.SiteType();
                                            workflowDefinition.SetProperty(this.PropertyRestrictToScope, WorkflowRestrictScopes.SharedScope());
                                        }
                                        else
                                        {
                                            workflowDefinition.RestrictToType = WorkflowRestrictTypes.ListType();
                                            if (die.Type == Workflow2013.WorkflowType.Reusable)
                                            {
                                                workflowDefinition.SetProperty(this.PropertyRestrictToScope, WorkflowRestrictScopes.SharedScope());
                                            }
                                            else
                                            {
                                                workflowDefinition.SetProperty(this.PropertyRestrictToScope, WorkflowRestrictScopes.ListScope());
                                            }
                                        }
                                        workflowDefinition.Xaml = die.Xaml;
                                        // Reusable definitions store the start options under the
                                        // plain property names. Every other type, Site included,
                                        // uses the list property names. Each flag is stored as its
                                        // bool string, "True" or "False".
                                        if (die.Type == Workflow2013.WorkflowType.Reusable)
                                        {
                                            workflowDefinition.SetProperty(this.PropertyStartOnChange, die.StartOnChange.ToString());
                                            workflowDefinition.SetProperty(this.PropertyStartManually, die.StartManually.ToString());
                                            workflowDefinition.SetProperty(this.PropertyStartOnCreate, die.StartOnCreate.ToString());
                                        }
                                        else
                                        {
                                            workflowDefinition.SetProperty(this.PropertyListStartOnChange, die.StartOnChange.ToString());
                                            workflowDefinition.SetProperty(this.PropertyListStartManually, die.StartManually.ToString());
                                            workflowDefinition.SetProperty(this.PropertyListStartOnCreate, die.StartOnCreate.ToString());
                                        }
                                        // The save must execute before the publish because
                                        // result.Value, the id returned by the server, is only
                                        // filled after ExecuteQuery. The publish call then uses
                                        // that id.
                                        Microsoft.SharePoint.Client.ClientResult<Guid> result = deploymentService.SaveDefinition(workflowDefinition);
                                        et.ExecuteQuery();
                                        deploymentService.PublishDefinition(result.Value);
                                        et.ExecuteQuery();
                                    }
                                    catch (Exception ex)
                                    {
                                        // With no previous definition, a failure is only logged.
                                        // If there is one, the old definition is written back
                                        // before logging, because its delete has already been
                                        // committed.
                                        if (previousDefinition != null)
                                        {
                                            this.RestoreWorkflowDefinition2013(et, deploymentService, previousDefinition);
                                        }
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Saving the ", "'workflow definition failed", new object[]
                                        {
                                        this.WorkflowDefinitionLabel,
                                        ex.Message
                                        });
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex3)
            {
                // Reached when something outside the per-definition handler throws. Only the
                // message is logged, and no further entries are processed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Saving the ", "'workflow definition failed", ex3.Message);
            }
        }

        /// <summary>
        /// Rebuilds a definition on the same context from one that was loaded before deletion. It
        /// copies the description, name, id, restrict type, XAML and every property entry, saves
        /// the result, and republishes it only if it was published before.
        /// </summary>
        private void RestoreWorkflowDefinition2013(ClientRuntimeContext et, WorkflowDeploymentService deploymentService, WorkflowDefinition previous)
        {
            try
            {
                WorkflowDefinition restored = new WorkflowDefinition(et);
                restored.Description = previous.Description;
                restored.DisplayName = previous.DisplayName;
                restored.Id = previous.Id;
                restored.RestrictToType = previous.RestrictToType;
                restored.Xaml = previous.Xaml;
                // The property bag holds the scope and start-option settings, so copying every
                // entry restores those along with the fields set above.
                foreach (var property in previous.Properties)
                {
                    restored.SetProperty(property.Key, property.Value);
                }
                Microsoft.SharePoint.Client.ClientResult<Guid> result = deploymentService.SaveDefinition(restored);
                et.ExecuteQuery();
                // A previous definition that was not published is saved but left unpublished.
                if (previous.Published)
                {
                    deploymentService.PublishDefinition(result.Value);
                    et.ExecuteQuery();
                }
            }
            catch (Exception ex)
            {
                // A failed restore is logged and swallowed, and the caller then logs the original
                // save error as well.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Saving the ", "'workflow definition failed", new object[]
                {
                this.WorkflowDefinitionLabel,
                ex.Message
                });
            }
        }
    }
}
