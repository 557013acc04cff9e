/*
 * Deploys workflow definitions and then subscribes them on the target site through SharePoint's
 * client-side workflow services. DeployWorkflowDefinitions opens a fresh ClientContext for each
 * workflow and looks up the definition by its Id. It deploys when the Id is absent, or when
 * ExistingWorkflows is set to Replace, in which case it first deletes the existing copy; it then
 * saves and publishes a WorkflowDefinition built from the WorkflowInfo. SubscribeWorkflows uses
 * one ClientContext for the whole list and acts only on definitions it can already find by Id, so
 * the definitions must be deployed first. It skips workflows whose subscription name already
 * exists, resolves up to two referenced lists into id strings, and publishes either a site
 * subscription or a list subscription. Problems are written to the error log instead of being
 * thrown to the caller.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using RemoteSiteModel;
using Logging;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.WorkflowServices;
using Pelvera.XPlica.Exporting.Model;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        /// <summary>
        /// Creates subscriptions for workflows whose definitions are already published on the
        /// target web. For each workflow it runs a chain of ExecuteQuery round trips on the shared
        /// clientContext. These load the services manager, find the definition, list the existing
        /// subscriptions, and then publish the new subscription, so each batch is sent before the
        /// next step reads its results.
        /// </summary>
        private string SubscribeWorkflows(List<WorkflowInfo> workflows, RemoteSiteModel.ExportRequest request)
        {
            string result = string.Empty;
            try
            {
                // A single context serves every workflow in the loop. This is why the per-workflow
                // state declared below must be reset before it is reused.
                using (ClientContext clientContext = ClientContextFactory2.GetNewClientContext(SiteSettings.GetWeb().GetObjectUrl()))
                {
                    // These variables live outside the loop, so the values from one workflow stay
                    // in them until a branch clears or replaces them.
                    WorkflowSubscription workflowSubscription = null;
                    DocumentSetRef firstRef = null;
                    DocumentSetRef secondRef = null;
                    string firstValue = string.Empty;
                    string secondValue = string.Empty;
                    Web web = clientContext.Web;
                    foreach (WorkflowInfo workflow in workflows)
                    {
                        Guid definitionId = workflow.DefinitionId;
                        // A new subscription object is created for each workflow, so names,
                        // properties and event types set for an earlier workflow are not carried
                        // into this one.
                        workflowSubscription = new WorkflowSubscription(clientContext);
                        // The manager is built and loaded again for every workflow, which costs
                        // one round trip each. If it reports it is not connected, the workflow is
                        // skipped with no log entry.
                        WorkflowServicesManager wsm = new WorkflowServicesManager(clientContext, web);
                        clientContext.Load(wsm);
                        clientContext.ExecuteQuery();
                        if (wsm.IsConnected)
                        {
                            WorkflowSubscriptionService workflowSubscriptionService = wsm.GetWorkflowSubscriptionService();
                            WorkflowDeploymentService workflowDeploymentService = wsm.GetWorkflowDeploymentService();
                            // EnumerateDefinitions(true) covers only published definitions. A
                            // definition that was saved but never published is therefore not found
                            // here, and the workflow gets no subscription.
                            WorkflowDefinitionCollection allDefinitions = workflowDeploymentService.EnumerateDefinitions(true);
                            clientContext.Load(workflowSubscriptionService);
                            clientContext.Load(workflowDeploymentService);
                            // The Where filter is part of the server query and Include limits the
                            // load to the Id property. The returned enumerable stays empty until
                            // the ExecuteQuery below runs.
                            IEnumerable<WorkflowDefinition> definitions = clientContext.LoadQuery(allDefinitions.Include(d => d.Id).Where(d => definitionId == d.Id));
                            clientContext.ExecuteQuery();
                            // When no published definition matches the workflow's DefinitionId,
                            // nothing is logged and the loop moves on to the next workflow.
                            if (definitions != null && definitions.Count() != 0)
                            {
                                clientContext.Load(definitions.First(), d => d.Id);
                                clientContext.ExecuteQuery();
                                try
                                {
                                    string name;
                                    Guid firstId;
                                    Guid secondId;
                                    // The switch is on workflow.dyl. Only the Site, List and
                                    // Reusable values publish anything; any other value falls
                                    // through the switch and nothing is created.
                                    switch (workflow.dyl)
                                    {
                                        case WorkflowInfo.WorkflowType.Site:
                                            name = workflow.ZB6zO;
                                            firstId = workflow.HNwMsZ;
                                            secondId = workflow.POVDs;
                                            // A Site workflow with a null or empty name is skipped
                                            // before any server call. Because continue sits inside
                                            // the switch, it moves the foreach on to the next
                                            // workflow.
                                            if (string.IsNullOrEmpty(name))
                                            {
                                                continue;
                                            }
                                            // These resets keep an id string found for a previous
                                            // workflow from being written into this workflow's
                                            // subscription properties.
                                            firstValue = string.Empty;
                                            secondValue = string.Empty;
                                            firstRef = null;
                                            secondRef = null;
                                            // For a site workflow the duplicate check covers only
                                            // the subscriptions of this definition. The match is
                                            // by exact, case-sensitive name equality.
                                            WorkflowSubscriptionCollection definitionSubscriptions = workflowSubscriptionService.EnumerateSubscriptionsByDefinition(definitions.First().Id);
                                            clientContext.Load(definitionSubscriptions);
                                            clientContext.ExecuteQuery();
                                            bool siteSubscriptionExists = false;
                                            foreach (WorkflowSubscription existing in definitionSubscriptions)
                                            {
                                                if (existing.Name == name)
                                                {
                                                    ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bhs(), Strings.bsh(), name + Strings.bsi());
                                                    siteSubscriptionExists = true;
                                                    break;
                                                }
                                            }
                                            // An existing subscription with the same name is
                                            // logged and left unchanged, so running this again
                                            // does not create a duplicate.
                                            if (siteSubscriptionExists)
                                            {
                                                continue;
                                            }
                                            // Guid.Empty means there is no first reference. In
                                            // that case firstValue stays empty and the matching
                                            // property is not set on the subscription.
                                            if (firstId != Guid.Empty)
                                            {
                                                // The source list is resolved in two steps.
                                                // ItemLookup is tried first, and QIpLJ with the
                                                // request is used only when that returns null.
                                                DocumentSetRef firstSource = ConnectionSettings.GetListById(firstId.ToString());
                                                firstRef = ItemLookup.__n998eff0a2a508766b4abd925(firstSource.BYp5WZ());
                                                if (firstRef != null)
                                                {
                                                    firstValue = firstRef.GetObjectId().ToString().ToUpper();
                                                }
                                                else
                                                {
                                                    // QIpLJ is the fallback when ItemLookup finds
                                                    // nothing. If it also returns null, the failure is
                                                    // logged and the whole workflow is skipped, so no
                                                    // subscription is published with a missing
                                                    // reference.
                                                    firstRef = QIpLJ(request, firstSource);
                                                    if (firstRef != null)
                                                    {
                                                        firstValue = firstRef.GetObjectId().ToString().ToUpper();
                                                    }
                                                    else
                                                    {
                                                        ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.bsj(), new object[]
                                                        {
                                                            Strings.bsk(),
                                                            workflow.ZB6zO,
                                                            Strings.bsl() + firstSource.BYp5WZ()
                                                        });
                                                        continue;
                                                    }
                                                }
                                            }
                                            // The second reference follows the same rules as the
                                            // first. Guid.Empty leaves secondValue empty, and an
                                            // unresolved source skips the workflow after a log
                                            // entry.
                                            if (secondId != Guid.Empty)
                                            {
                                                DocumentSetRef secondSource = ConnectionSettings.GetListById(secondId.ToString());
                                                secondRef = ItemLookup.__n998eff0a2a508766b4abd925(secondSource.BYp5WZ());
                                                if (secondRef != null)
                                                {
                                                    secondValue = secondRef.GetObjectId().ToString().ToUpper();
                                                }
                                                else
                                                {
                                                    secondRef = QIpLJ(request, secondSource);
                                                    if (secondRef != null)
                                                    {
                                                        secondValue = secondRef.GetObjectId().ToString().ToUpper();
                                                    }
                                                    else
                                                    {
                                                        ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.bsj(), new object[]
                                                        {
                                                            Strings.bsm(),
                                                            workflow.ZB6zO,
                                                            Strings.bsl() + secondSource.BYp5WZ()
                                                        });
                                                        continue;
                                                    }
                                                }
                                            }
                                            // The subscription takes its definition id, name,
                                            // enabled flag and event types directly from the
                                            // WorkflowInfo.
                                            workflowSubscription.DefinitionId = workflow.DefinitionId;
                                            workflowSubscription.Name = workflow.ZB6zO;
                                            workflowSubscription.Enabled = workflow.QResx;
                                            workflowSubscription.EventTypes = workflow.D388Z;
                                            // A property is written only when its id string was
                                            // resolved. If a reference Guid was empty, the
                                            // subscription simply lacks that key.
                                            if (!string.IsNullOrEmpty(secondValue))
                                            {
                                                workflowSubscription.SetProperty(Strings.brl(), secondValue);
                                            }
                                            if (!string.IsNullOrEmpty(firstValue))
                                            {
                                                workflowSubscription.SetProperty(Strings.brk(), firstValue);
                                            }
                                            // PublishSubscription only queues the request, and the
                                            // ExecuteQuery that follows sends it. A failure there
                                            // is logged with the workflow name and does not stop
                                            // the loop.
                                            workflowSubscriptionService.PublishSubscription(workflowSubscription);
                                            try
                                            {
                                                clientContext.ExecuteQuery();
                                            }
                                            catch (Exception ex)
                                            {
                                                ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.bsj(), new object[]
                                                {
                                                    Strings.bsn(),
                                                    workflow.ZB6zO,
                                                    ex.Message
                                                });
                                            }
                                            // The break leaves the switch, and the foreach goes on
                                            // with the next workflow.
                                            break;
                                        // List and Reusable workflows share this branch. Unlike
                                        // the Site branch, it has no check for an empty name
                                        // before the server calls.
                                        case WorkflowInfo.WorkflowType.List:
                                        case WorkflowInfo.WorkflowType.Reusable:
                                            // siteName is read only so it can be included in the
                                            // log entry if the lookups fail.
                                            string siteName = SiteSettings.RpBinZ();
                                            firstId = workflow.HNwMsZ;
                                            secondId = workflow.POVDs;
                                            name = workflow.ZB6zO;
                                            try
                                            {
                                                firstValue = string.Empty;
                                                secondValue = string.Empty;
                                                firstRef = null;
                                                secondRef = null;
                                                // For list and reusable workflows the duplicate
                                                // check covers every subscription on the list
                                                // identified by SiteSettings.GetObjectId(), whatever
                                                // definition those subscriptions belong to.
                                                WorkflowSubscriptionCollection listSubscriptions = workflowSubscriptionService.EnumerateSubscriptionsByList(SiteSettings.GetObjectId());
                                                clientContext.Load(listSubscriptions);
                                                clientContext.ExecuteQuery();
                                                bool listSubscriptionExists = false;
                                                foreach (WorkflowSubscription existing in listSubscriptions)
                                                {
                                                    if (existing.Name == name)
                                                    {
                                                        ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bhs(), Strings.bso(), name + Strings.bsi());
                                                        listSubscriptionExists = true;
                                                        break;
                                                    }
                                                }
                                                if (listSubscriptionExists)
                                                {
                                                    continue;
                                                }
                                                // The reference resolution matches the Site branch:
                                                // ItemLookup first, then QIpLJ, and on failure a log
                                                // entry and a skip. Here it sits in its own try, so
                                                // an exception also skips the workflow.
                                                if (firstId != Guid.Empty)
                                                {
                                                    DocumentSetRef firstSource = ConnectionSettings.GetListById(firstId.ToString());
                                                    firstRef = ItemLookup.__n998eff0a2a508766b4abd925(firstSource.BYp5WZ());
                                                    if (firstRef != null)
                                                    {
                                                        firstValue = firstRef.GetObjectId().ToString().ToUpper();
                                                    }
                                                    else
                                                    {
                                                        firstRef = QIpLJ(request, firstSource);
                                                        if (firstRef != null)
                                                        {
                                                            firstValue = firstRef.GetObjectId().ToString().ToUpper();
                                                        }
                                                        else
                                                        {
                                                            ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.bsj(), new object[]
                                                            {
                                                                Strings.bsk(),
                                                                workflow.ZB6zO,
                                                                Strings.bsl() + firstSource.BYp5WZ()
                                                            });
                                                            continue;
                                                        }
                                                    }
                                                }
                                                if (secondId != Guid.Empty)
                                                {
                                                    DocumentSetRef secondSource = ConnectionSettings.GetListById(secondId.ToString());
                                                    secondRef = ItemLookup.__n998eff0a2a508766b4abd925(secondSource.BYp5WZ());
                                                    if (secondRef != null)
                                                    {
                                                        secondValue = secondRef.GetObjectId().ToString().ToUpper();
                                                    }
                                                    else
                                                    {
                                                        secondRef = QIpLJ(request, secondSource);
                                                        if (secondRef != null)
                                                        {
                                                            secondValue = secondRef.GetObjectId().ToString().ToUpper();
                                                        }
                                                        else
                                                        {
                                                            ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.bsj(), new object[]
                                                            {
                                                                Strings.bsm(),
                                                                workflow.ZB6zO,
                                                                Strings.bsl() + secondSource.BYp5WZ()
                                                            });
                                                            continue;
                                                        }
                                                    }
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                // An exception in the check or the lookups is logged
                                                // with siteName. The workflow is then skipped and
                                                // nothing is published for it.
                                                ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bhs(), Strings.bsp(), new object[]
                                                {
                                                    siteName,
                                                    ex.Message
                                                });
                                                continue;
                                            }
                                            // This try is separate from the lookup try. Errors
                                            // raised while building or queuing the list
                                            // subscription are therefore logged with the workflow
                                            // name through Strings.bss().
                                            try
                                            {
                                                workflowSubscription.DefinitionId = workflow.DefinitionId;
                                                workflowSubscription.Name = workflow.ZB6zO;
                                                workflowSubscription.Enabled = workflow.QResx;
                                                workflowSubscription.EventTypes = workflow.D388Z;
                                                // The list id is stored as a property under
                                                // Strings.bsq(), and the same id is passed to
                                                // PublishSubscriptionForList below.
                                                workflowSubscription.SetProperty(Strings.bsq(), SiteSettings.GetObjectId().ToString());
                                                if (!string.IsNullOrEmpty(secondValue))
                                                {
                                                    workflowSubscription.SetProperty(Strings.brl(), secondValue);
                                                }
                                                if (!string.IsNullOrEmpty(firstValue))
                                                {
                                                    workflowSubscription.SetProperty(Strings.brk(), firstValue);
                                                }
                                                // Only the queued publish request is sent by the
                                                // next ExecuteQuery. An error there is caught by the
                                                // inner catch, so ex3 covers only failures from
                                                // building and queuing the subscription.
                                                workflowSubscriptionService.PublishSubscriptionForList(workflowSubscription, SiteSettings.GetObjectId());
                                                try
                                                {
                                                    clientContext.ExecuteQuery();
                                                }
                                                catch (Exception ex2)
                                                {
                                                    ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.bsj(), new object[]
                                                    {
                                                        Strings.bsr(),
                                                        workflow.ZB6zO,
                                                        ex2.Message
                                                    });
                                                }
                                            }
                                            catch (Exception ex3)
                                            {
                                                ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bhs(), Strings.bss(), new object[]
                                                {
                                                    name,
                                                    ex3.Message
                                                });
                                            }
                                            // The break leaves the switch after the list
                                            // subscription has been attempted, whether or not it
                                            // succeeded.
                                            break;
                                    }
                                }
                                catch (Exception ex5)
                                {
                                    // The per-workflow catch sits inside the loop. An exception
                                    // thrown in the Site branch outside its publish try, such as
                                    // during the subscription enumeration or the lookups, is
                                    // logged here and the next workflow is still processed.
                                    ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bhs(), Strings.bst(), new object[]
                                    {
                                        workflow.ZB6zO,
                                        ex5.Message
                                    });
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex6)
            {
                // Exceptions thrown before the per-workflow try land here and end the loop. This
                // covers creating the context, loading the manager and querying definitions, and
                // any workflows not yet handled are left without subscriptions.
                ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bhs(), Strings.bsj(), ex6.Message);
            }
            return result;
        }

        /// <summary>
        /// Saves and publishes one workflow definition for each WorkflowInfo, keeping the source
        /// DefinitionId on the target. Each workflow gets its own ClientContext, which is disposed
        /// at the end of its iteration.
        /// </summary>
        private void DeployWorkflowDefinitions(List<WorkflowInfo> workflows)
        {
            try
            {
                foreach (WorkflowInfo workflow in workflows)
                {
                    // The context is created inside the loop, so the requests for one workflow are
                    // never batched with those of another.
                    using (ClientContext clientContext = ClientContextFactory2.GetNewClientContext(SiteSettings.GetWeb().GetObjectUrl()))
                    {
                        Web web = clientContext.Web;
                        Guid definitionId = workflow.DefinitionId;
                        // The key is the definition id text with every occurrence of Strings.bsc()
                        // removed. It is checked against jx below.
                        string key = definitionId.ToString().Replace(Strings.bsc(), string.Empty);
                        WorkflowServicesManager wsm = new WorkflowServicesManager(clientContext, web);
                        clientContext.Load(wsm);
                        clientContext.ExecuteQuery();
                        // If the manager reports it is not connected, this workflow is skipped
                        // with no log entry.
                        if (wsm.IsConnected)
                        {
                            WorkflowDeploymentService workflowDeploymentService = wsm.GetWorkflowDeploymentService();
                            WorkflowDefinitionCollection allDefinitions = workflowDeploymentService.EnumerateDefinitions(true);
                            clientContext.Load(workflowDeploymentService);
                            // The same published-only, Id-filtered query used in
                            // SubscribeWorkflows is used here. The result is read after the
                            // ExecuteQuery that follows.
                            IEnumerable<WorkflowDefinition> definitions = clientContext.LoadQuery(allDefinitions.Include(d => d.Id).Where(d => definitionId == d.Id));
                            clientContext.ExecuteQuery();
                            // exists is true only when a published definition with this Id is
                            // already on the target.
                            bool exists = definitions != null && definitions.Count() != 0;
                            // A missing definition is always deployed. An existing one is replaced
                            // only when ExistingWorkflows is Replace; with any other setting it is
                            // left untouched.
                            if (!exists || ExportConfig.SharePointContentOptions.ExistingWorkflows == SPContentOptions.WorkflowsConflict.Replace)
                            {
                                // The deployment goes ahead only when jx does not already contain
                                // key. The key is added before the attempt, so it stays in jx even
                                // if the deployment in the try fails.
                                if (!jx.Contains(key))
                                {
                                    jx.Add(key);
                                    try
                                    {
                                        // When replacing, the delete is sent in its own round
                                        // trip. This way it finishes on the server before the new
                                        // definition with the same Id is saved.
                                        if (exists)
                                        {
                                            workflowDeploymentService.DeleteDefinition(definitionId);
                                            clientContext.ExecuteQuery();
                                        }
                                        // The new definition reuses workflow.DefinitionId. That is
                                        // the Id SubscribeWorkflows later searches for when it
                                        // publishes subscriptions.
                                        WorkflowDefinition workflowDefinition = new WorkflowDefinition(clientContext);
                                        workflowDefinition.Description = workflow.dyi;
                                        workflowDefinition.DisplayName = workflow.dyh;
                                        workflowDefinition.Id = workflow.DefinitionId;
                                        // The type decides RestrictToType and the Strings.brm()
                                        // property. Site uses brz() with bsd(), List uses bkc()
                                        // with bsd(), and Reusable uses bkc() with bse().
                                        if (workflow.dyl == WorkflowInfo.WorkflowType.Site)
                                        {
                                            workflowDefinition.RestrictToType = Strings.brz();
                                            workflowDefinition.SetProperty(Strings.brm(), Strings.bsd());
                                        }
                                        else
                                        {
                                            workflowDefinition.RestrictToType = Strings.bkc();
                                            if (workflow.dyl == WorkflowInfo.WorkflowType.List)
                                            {
                                                workflowDefinition.SetProperty(Strings.brm(), Strings.bsd());
                                            }
                                            else
                                            {
                                                workflowDefinition.SetProperty(Strings.brm(), Strings.bse());
                                            }
                                        }
                                        // Xaml carries the workflow body from workflow.hpExUZ
                                        // without any change.
                                        workflowDefinition.Xaml = workflow.hpExUZ;
                                        // The three values dyj, gOUtB and dyk are written as text
                                        // in both cases. Reusable workflows store them under the
                                        // keys bro(), brn() and brp(), and all other types under
                                        // brr(), brq() and brs().
                                        if (workflow.dyl == WorkflowInfo.WorkflowType.Reusable)
                                        {
                                            workflowDefinition.SetProperty(Strings.bro(), workflow.dyj.ToString());
                                            workflowDefinition.SetProperty(Strings.brn(), workflow.gOUtB.ToString());
                                            workflowDefinition.SetProperty(Strings.brp(), workflow.dyk.ToString());
                                        }
                                        else
                                        {
                                            workflowDefinition.SetProperty(Strings.brr(), workflow.dyj.ToString());
                                            workflowDefinition.SetProperty(Strings.brq(), workflow.gOUtB.ToString());
                                            workflowDefinition.SetProperty(Strings.brs(), workflow.dyk.ToString());
                                        }
                                        // SaveDefinition returns a ClientResult whose Value is
                                        // filled in only after ExecuteQuery. The query therefore
                                        // has to run before PublishDefinition reads
                                        // clientResult.Value.
                                        ClientResult<Guid> clientResult = workflowDeploymentService.SaveDefinition(workflowDefinition);
                                        clientContext.ExecuteQuery();
                                        // Publishing is a second round trip that uses the id the
                                        // server returned from the save. Without it, the
                                        // definition would not appear in the published-only
                                        // queries.
                                        workflowDeploymentService.PublishDefinition(clientResult.Value);
                                        clientContext.ExecuteQuery();
                                    }
                                    catch (Exception ex)
                                    {
                                        // A failed delete, save or publish is logged and the loop
                                        // continues with the next workflow. The key added to jx
                                        // above is kept.
                                        ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bng(), Strings.bsf(), new object[]
                                        {
                                            Strings.bsg(),
                                            ex.Message
                                        });
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex2)
            {
                // Exceptions thrown outside the per-workflow try, such as while creating the
                // context or querying definitions, end the loop here. Any remaining workflows are
                // not deployed.
                ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bng(), Strings.bsf(), ex2.Message);
            }
        }
    }
}
