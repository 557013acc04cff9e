/*
 * Publishes SharePoint 2013-style workflow subscriptions in the destination, one attempt per entry
 * in the given details. A client context is opened on the destination list's default view URL. For
 * each entry it does the following in order: connect the workflow services manager, find the
 * published definition with the entry's Id, and skip the entry if a subscription of the same name
 * exists. It then resolves the history and task lists, matching the source lists in the
 * destination or creating them there, and finally publishes the subscription. The shared fields
 * _destinationRequestManager, _destinationList, _sourceWeb and _destinationWeb must be set before
 * the call, and failures go to the error log instead of being thrown.
 */
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.WorkflowServices;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Xml.Serialization;
using Pelvera.DMS;
using Pelvera.DMS.Contracts;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Net;
using Pelvera.Windows.Application.Threading;
using Pelvera.Windows.Application.Uri;
using WorkflowDefinition = Microsoft.SharePoint.Client.WorkflowServices.WorkflowDefinition;




namespace Pelvera.XPlica.Exporting.ProcessManagement
{
		public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
		{
						/// <summary>
						/// Each entry's Type chooses between a subscription bound to a workflow
						/// definition (Site) and one bound to _destinationList (List or Reusable);
						/// targetWeb is only passed to CreateList when a history or task list is
						/// missing.
						/// </summary>
						private string AssociateWorkflows2013(List<Workflow2013> details, ClientSide targetWeb)

						{

								string sMessage = string.Empty;

								try
								{
										// One context serves every entry, so each Load or method
										// call below is only queued until the next ExecuteQuery on
										// it; the using block disposes it once the loop ends or an
										// outer exception escapes.
										using (ClientContext destinationClientContext15 = _destinationRequestManager.CreateClientContext(_destinationList.DefaultViewUrl.AbsoluteUri))
										{
												// These locals live outside the loop, so each case
												// clears the IDs and lists itself to keep a previous
												// entry's task or history list from leaking into the
												// next subscription.
												WorkflowSubscription wfSubscription = null;
												ClientSideList historyList = null;
												ClientSideList taskList = null;
												string HistoryListId = "";
												string TaskListId = "";
												historyList = null;
												taskList = null;

													Web web = destinationClientContext15.Web;
													foreach (var wfItem in details)
													{
																// A fresh subscription object per entry means an
																// entry skipped with continue leaves nothing
																// half-filled for the next one.
																wfSubscription = new WorkflowSubscription(destinationClientContext15);
																Guid workflowBaseId = wfItem.Id;
																WorkflowServicesManager wfManager = new WorkflowServicesManager(destinationClientContext15, web);
																// Loading the manager and running the query is
																// needed before IsConnected can be read; when it is
																// false the entry is skipped with no log entry.
																destinationClientContext15.Load(wfManager);
																destinationClientContext15.ExecuteQuery();
																if (wfManager.IsConnected)
																{
																		WorkflowSubscriptionService subService = wfManager.GetWorkflowSubscriptionService();
																		WorkflowDeploymentService deploymentService = wfManager.GetWorkflowDeploymentService();
																		// The true argument asks for published definitions
																		// only, so a definition that exists but is
																		// unpublished is not found and the entry is skipped.
																		WorkflowDefinitionCollection wfDefCol = deploymentService.EnumerateDefinitions(true);
																		destinationClientContext15.Load(subService);
																		destinationClientContext15.Load(deploymentService);
																		// The Where filter is part of the query sent by the
																		// next ExecuteQuery, so only definitions whose Id
																		// equals the entry's Id come back, not the whole
																		// collection.
																		var definitions = destinationClientContext15.LoadQuery(wfDefCol.Include(d => d.Id).Where(d => d.Id == workflowBaseId));
																		destinationClientContext15.ExecuteQuery();
																		// In effect this goes on only when the query
																		// returned at least one definition; an empty result
																		// skips the entry without logging.
																		if (definitions != null && (definitions == null || definitions.Count() != 0))
																		{
																				destinationClientContext15.Load(definitions.First(), d => d.Id);
																				destinationClientContext15.ExecuteQuery();
																				// Any exception thrown while handling one entry is
																				// caught here and logged with its workflow name, and
																				// the loop moves on to the next entry.
																				try
																				{
																						switch (wfItem.Type)
																						{
																								case Workflow2013.WorkflowType.Site:
																										var workflowName = wfItem.WorkflowName;
																										Guid historyListGuid = wfItem.HistoryListId;
																										Guid taskListGuid = wfItem.TaskListId;
																										// Inside a switch, continue applies to the enclosing
																										// foreach, so an entry without a name is dropped and
																										// the next entry starts.
																										if (string.IsNullOrEmpty(workflowName))
																												continue;
																											HistoryListId = "";
																										TaskListId = "";
																										historyList = null;
																										taskList = null;
																										// Site subscriptions are checked for duplicates
																										// against every subscription of this definition,
																										// wherever it is attached.
																										WorkflowSubscriptionCollection wfSubscriptions = subService.EnumerateSubscriptionsByDefinition(definitions.First().Id);
																										destinationClientContext15.Load(wfSubscriptions);
																										destinationClientContext15.ExecuteQuery();
																										bool _checkWorkflowExists = false;
																										foreach (WorkflowSubscription item in wfSubscriptions)
																										{

																												// The string == comparison is ordinal and
																												// case-sensitive, so "Approval" and "approval" are
																												// treated as different workflows and both would be
																												// published.
																												if (item.Name == workflowName)
																												{
																														ErrorLog.ActiveErrorLogWriter.WriteToLog("Workflow Processing", "EDOCXARMSpecialCharacters", workflowName +(" Already exists in Destination."));
																														_checkWorkflowExists = true;
																														break;
																												}
																										}
																										if (_checkWorkflowExists)
																												continue;
																										// An empty GUID means the entry has no history list,
																										// and HistoryListId stays empty so the property is
																										// not set below.
																										if (historyListGuid != System.Guid.Empty)
																										{
																												// The source list is read by its GUID and its
																												// exported XML is used to look up the matching list
																												// in the destination, since the destination copy has
																												// its own GUID.
																												ClientSideList hList = _sourceWeb.GetList(historyListGuid.ToString());
																												historyList = _destinationWeb.GetList(hList.ExportListXml());
																												if (historyList != null)
																														HistoryListId = historyList.Id.ToString().ToUpper();
																												else
																												{
																														// When no match is found the list is created on
																														// targetWeb; only if that also returns null is the
																														// whole entry abandoned.
																														historyList = CreateList(targetWeb, hList);
																														if (historyList != null)
																																HistoryListId = historyList.Id.ToString().ToUpper();
																														else
																														{
																																ErrorLog.ActiveErrorLogWriter.WriteToLog("Workflow Processing", "EDOCXARMAssociateWorkflowsError", new object[] {"History List is not ",wfItem.WorkflowName,". Because " + "List does not exist in Destination Site " + hList.ExportListXml()});
																																continue;
																														}
																												}
																										}
																										// Same lookup, create and abandon sequence as for
																										// the history list, applied to the task list.
																										if (taskListGuid != System.Guid.Empty)
																										{
																												ClientSideList tList = _sourceWeb.GetList(taskListGuid.ToString());
																												taskList = _destinationWeb.GetList(tList.ExportListXml());
																												if (taskList != null)
																														TaskListId = taskList.Id.ToString().ToUpper();
																												else
																												{
																														taskList = CreateList(targetWeb, tList);
																														if (taskList != null)
																																TaskListId = taskList.Id.ToString().ToUpper();
																														else
																														{
																																ErrorLog.ActiveErrorLogWriter.WriteToLog("Workflow Processing", "EDOCXARMAssociateWorkflowsError", new object[] {"Task List is not  ",wfItem.WorkflowName,". Because " + "List does not exist in Destination Site " + tList.ExportListXml()});
																																continue;
																														}
																												}
																										}
																										// DefinitionId comes straight from the entry, which
																										// equals the Id of the definition found above
																										// because the query filtered on it.
																										wfSubscription.DefinitionId = wfItem.Id;
																										wfSubscription.Name = wfItem.WorkflowName;
																										wfSubscription.Enabled = wfItem.Enabled;
																										wfSubscription.EventTypes = wfItem.EventTypes;
																										// IDs are stored as uppercase GUID strings, so hex
																										// letters a–f in the list GUID are written as A–F.
																										if (!string.IsNullOrEmpty(TaskListId))
																												wfSubscription.SetProperty("TaskListId", TaskListId);
																										if (!string.IsNullOrEmpty(HistoryListId))
																												wfSubscription.SetProperty("HistoryListId", HistoryListId);
																										// Publishing is only queued; the ExecuteQuery below
																										// sends it, and a server error there is logged under
																										// the entry's name instead of stopping the loop.
																										subService.PublishSubscription(wfSubscription);
																										try
																										{
																												destinationClientContext15.ExecuteQuery();
																										}
																										catch (Exception ex)
																										{
																												ErrorLog.ActiveErrorLogWriter.WriteToLog("Workflow Processing", "EDOCXARMAssociateWorkflowsError", new object[] {"Products", wfItem.WorkflowName, ex.Message});
																										}
																										break;
																								// List and Reusable entries share one path that
																								// attaches the subscription to _destinationList
																								// rather than to the site.
																								case Workflow2013.WorkflowType.List:
																								case Workflow2013.WorkflowType.Reusable:
																										// The destination list's name is kept so that a
																										// failure while resolving lists can be logged under
																										// it.
																										string title=_destinationList.Name;
																										historyListGuid = wfItem.HistoryListId;
																										taskListGuid = wfItem.TaskListId;
																									
																										workflowName = wfItem.WorkflowName;
																										// If a lookup or creation in this block throws, the
																										// error is logged under the list title and the
																										// workflow is skipped, so nothing is published
																										// with partly resolved IDs.
																										try
																										{
																												HistoryListId = "";
																												TaskListId = "";
																												historyList = null;
																												taskList = null;
																												// Here duplicates are looked for only among
																												// subscriptions already on the destination list, so
																												// a same-named workflow on another list does not
																												// block this one.
																												WorkflowSubscriptionCollection listSubscriptions = subService.EnumerateSubscriptionsByList(_destinationList.Id);
																												destinationClientContext15.Load(listSubscriptions);
																												destinationClientContext15.ExecuteQuery();
																												bool _checkListWorkflowExists = false;
																												foreach (WorkflowSubscription item in listSubscriptions)
																												{
																														if (item.Name == workflowName)
																														{
																																ErrorLog.ActiveErrorLogWriter.WriteToLog("Workflow Processing", "EDOCXARMSpecialCharacters", workflowName +(" Already exists in Destination."));
																																_checkListWorkflowExists = true;
																																break;
																														}
																												}
																												if (_checkListWorkflowExists)
																														continue;
																												// History and task lists are resolved exactly as in
																												// the Site case, with the same skip when neither
																												// lookup nor creation yields a list.
																												if (historyListGuid != System.Guid.Empty)
																												{
																														ClientSideList hList = _sourceWeb.GetList(historyListGuid.ToString());
																														historyList = _destinationWeb.GetList(hList.ExportListXml());
																														if (historyList != null)
																																HistoryListId = historyList.Id.ToString().ToUpper();
																														else
																														{
																																historyList = CreateList(targetWeb, hList);
																																if (historyList != null)
																																		HistoryListId = historyList.Id.ToString().ToUpper();
																																else
																																{
																																		ErrorLog.ActiveErrorLogWriter.WriteToLog("Workflow Processing", "EDOCXARMAssociateWorkflowsError", new object[] {"History List is not ",wfItem.WorkflowName,". Because " + "List does not exist in Destination Site " + hList.ExportListXml()});
																																		continue;
																																}
																														}
																												}
																												if (taskListGuid != System.Guid.Empty)
																												{
																														ClientSideList tList = _sourceWeb.GetList(taskListGuid.ToString());
																														taskList = _destinationWeb.GetList(tList.ExportListXml());
																														if (taskList != null)
																																TaskListId = taskList.Id.ToString().ToUpper();
																														else
																														{
																																taskList = CreateList(targetWeb, tList);
																																if (taskList != null)
																																		TaskListId = taskList.Id.ToString().ToUpper();
																																else
																																{
																																		ErrorLog.ActiveErrorLogWriter.WriteToLog("Workflow Processing", "EDOCXARMAssociateWorkflowsError", new object[] {"Task List is not  ",wfItem.WorkflowName,". Because " + "List does not exist in Destination Site " + tList.ExportListXml()});
																																		continue;
																																}
																														}
																												}
																										}
																									catch(Exception ex)
																										{
																								
																												// Logging with the list title rather than the
																												// workflow name identifies which destination list
																												// the failed lookup belonged to.
																												ErrorLog.ActiveErrorLogWriter.WriteToLog("Workflow Processing", "EDOCXARMAttachWorkflowsReusableError", new object[] {title, ex.Message});
																												continue;
																												}
																										try
																										{
																												// Besides the fields set in the Site case, the
																												// ListId property records the destination list the
																												// subscription belongs to.
																												wfSubscription.DefinitionId = wfItem.Id;
																												wfSubscription.Name = wfItem.WorkflowName;
																												wfSubscription.Enabled = wfItem.Enabled;
																												wfSubscription.EventTypes = wfItem.EventTypes;
																												wfSubscription.SetProperty("ListId", _destinationList.Id.ToString());
																												if (!string.IsNullOrEmpty(TaskListId))
																														wfSubscription.SetProperty("TaskListId", TaskListId);
																												if (!string.IsNullOrEmpty(HistoryListId))
																														wfSubscription.SetProperty("HistoryListId", HistoryListId);
																												// PublishSubscriptionForList binds the subscription
																												// to the list by its Id, and like the site case it
																												// is sent by the ExecuteQuery that follows.
																												subService.PublishSubscriptionForList(wfSubscription, _destinationList.Id);
																												try
																												{
																														destinationClientContext15.ExecuteQuery();
																												}
																												catch (Exception ex)
																												{
																														ErrorLog.ActiveErrorLogWriter.WriteToLog("Workflow Processing", "EDOCXARMAssociateWorkflowsError", new object[] {"Products", wfItem.WorkflowName, ex.Message});
																												}
																										}
																										catch (Exception ex)
																										{
																												// This catches failures while filling or queuing the
																												// subscription, as distinct from server errors on
																												// execution, which the inner catch logs.
																												ErrorLog.ActiveErrorLogWriter.WriteToLog("Workflow Processing", "EDOCXARMAttachWorkflowsReusableError", new object[] {workflowName, ex.Message});
																										}
																										break;
																						}
																				}

																				catch (Exception ex)
																				{
																						// Reaching this handler means an entry failed
																						// outside the narrower catches; the loop still
																						// continues with the next entry.
																						ErrorLog.ActiveErrorLogWriter.WriteToLog("Workflow Processing", "EDOCXARMAttachWorkflowsError", new object[]
																																		{
																																				wfItem.WorkflowName,
																																				ex.Message
																																		});
																				}
																		}
																}
													}


										}

								}
								catch (Exception ex)
								{
										// Failures outside the per-entry handling, such as
										// creating the context or connecting the manager, end the
										// whole loop, and any remaining entries are not attempted.
										ErrorLog.ActiveErrorLogWriter.WriteToLog("Workflow Processing", "EDOCXARMAssociateWorkflowsError", ex.Message);
								}
								// Results and failures are reported only through the error log,
								// not through the returned string.
								return sMessage;

						}
		}
}
