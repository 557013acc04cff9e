/*
 * Reads workflow definitions and subscriptions through the SharePoint client object model's
 * workflow services, turns them into Workflow2013 objects, lists the workflows running on an item,
 * and starts workflows on an item by name. Each method opens its own client context: reads use the
 * source request manager and source web, and starting uses the destination request manager and the
 * destination list's parent web. Each method also builds a WorkflowServicesManager and runs
 * ExecuteQuery before reading IsConnected, because that property is only filled in after the round
 * trip. GetWorkflowInstances2013 returns subscription names, and StartWorkflow2013 matches names
 * against subscription names. Errors inside the try blocks are written to the active error log
 * instead of being thrown, so callers get null, empty or partial lists.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.WorkflowServices;
using Pelvera.DMS;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting;
using File = Microsoft.SharePoint.Client.File;
using ListItem = Microsoft.SharePoint.Client.ListItem;
using Microsoft.SharePoint.Client.Taxonomy;


namespace Pelvera.XPlica.Exporting.ProcessManagement
{
	public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
	{
		/// <summary>
		/// Builds a Workflow2013 for each definition scoped with SharePoint2013ScopeAttr. Its
		/// trigger flags and XAML come from the definition, and its enabled state, name, event
		/// types and list ids come from the definition's first subscription.
		/// </summary>
		public List<Workflow2013> GetSiteWorkflows2013(out string errors)
		{
			// Stays null unless the service connects, so null means no connection or a failure
			// before the check. An empty list means the service connected but no definition
			// matched.
			List<Workflow2013> result = null;
			Workflow2013 workflow2013 = null;
			errors = string.Empty;

			try
			{
				using (var ctx = _sourceRequestManager.GetClientContext(_sourceWeb.Url))
				{
					Web web = ctx.Web;
					WorkflowServicesManager wfServicesManager =
						new WorkflowServicesManager(ctx, web);
					ctx.Load(wfServicesManager);
					// Without this round trip IsConnected has not been fetched yet, and reading it
					// would fail.
					ctx.ExecuteQuery();
					if (wfServicesManager.IsConnected)
					{
						result = new List<Workflow2013>();

						WorkflowSubscriptionService subService =
							wfServicesManager.GetWorkflowSubscriptionService();
						WorkflowDeploymentService depService =
							wfServicesManager.GetWorkflowDeploymentService();

						// The argument true asks for published definitions only. The collection
						// stays empty until the ExecuteQuery below.
						WorkflowDefinitionCollection definitionCollection =
							depService.EnumerateDefinitions(true);

						ctx.Load(subService);
						ctx.Load(depService);
						ctx.Load(definitionCollection);
						ctx.ExecuteQuery();

						foreach (WorkflowDefinition wfDefinition in definitionCollection)
						{
							// The scope comparison ignores case. Definitions with any other
							// RestrictToType are skipped entirely.
							if (wfDefinition.RestrictToType.Equals(
								WorkflowConstants.SharePoint2013ScopeAttr,
								StringComparison.InvariantCultureIgnoreCase))
							{
								workflow2013 = new Workflow2013();
								workflow2013.Description = wfDefinition.Description;
								workflow2013.TemplateName = wfDefinition.DisplayName;
								workflow2013.Id = wfDefinition.Id;
								// A flag is set only when its key exists and its value is
								// non-null, so missing flags keep the default false. A non-boolean
								// string makes Convert.ToBoolean throw FormatException. The outer
								// catch then ends the whole scan and the method returns the
								// entries added so far.
								if (wfDefinition.Properties.ContainsKey(
									WorkflowConstants.StartManuallyAttr) &&
								    wfDefinition.Properties[
										WorkflowConstants.StartManuallyAttr] != null)
								{
									workflow2013.StartManually =
										Convert.ToBoolean(
											wfDefinition.Properties[
												WorkflowConstants.StartManuallyAttr]);
								}
								if (wfDefinition.Properties.ContainsKey(
									WorkflowConstants.StartOnChangeAttr) &&
								    wfDefinition.Properties[
										WorkflowConstants.StartOnChangeAttr] != null)
								{
									workflow2013.StartOnChange =
										Convert.ToBoolean(
											wfDefinition.Properties[
												WorkflowConstants.StartOnChangeAttr]);
								}
								if (wfDefinition.Properties.ContainsKey(
									WorkflowConstants.StartOnCreateAttr) &&
								    wfDefinition.Properties[
										WorkflowConstants.StartOnCreateAttr] != null)
								{
									workflow2013.StartOnCreate =
										Convert.ToBoolean(
											wfDefinition.Properties[
												WorkflowConstants.StartOnCreateAttr]);
								}
								workflow2013.Xaml = wfDefinition.Xaml;
								workflow2013.Type = Workflow2013.WorkflowType.Site;

								// Subscriptions are fetched with a separate round trip for each
								// matching definition.
								WorkflowSubscriptionCollection subscriptionCollection =
									subService.EnumerateSubscriptionsByDefinition(
										wfDefinition.Id);
								ctx.Load(subscriptionCollection);
								ctx.ExecuteQuery();

								// Only the first subscription is read. A definition with no
								// subscription is still added, with Enabled, WorkflowName,
								// EventTypes and the list ids left at their defaults.
								if (subscriptionCollection != null && subscriptionCollection.Count > 0)
								{
									workflow2013.Enabled =
										subscriptionCollection.First().Enabled;
									workflow2013.WorkflowName = subscriptionCollection.First()
									                                                   .Name;
									List<string> eventTypeList =
										new List<string>();
									foreach (string eventType in
										subscriptionCollection.First().EventTypes)
									{
										eventTypeList.Add(eventType);
									}
									workflow2013.EventTypes = eventTypeList;
									if (subscriptionCollection.First().PropertyDefinitions.ContainsKey(
										    WorkflowConstants.HistoryListIdAttr) &&
									    subscriptionCollection.First().PropertyDefinitions[
										    WorkflowConstants.HistoryListIdAttr]
									    != null)
									{
										// new Guid throws FormatException on a malformed id, which
										// aborts the scan through the outer catch.
										workflow2013.HistoryListId =
											new Guid(
												subscriptionCollection.First()
												                      .PropertyDefinitions[
													                      WorkflowConstants
														                      .HistoryListIdAttr]);
									}
									if (subscriptionCollection.First().PropertyDefinitions.ContainsKey(
										    WorkflowConstants.TaskListIdAttr) &&
									    subscriptionCollection.First().PropertyDefinitions[
										    WorkflowConstants.TaskListIdAttr]
									    != null)
									{
										workflow2013.TaskListId =
											new Guid(
												subscriptionCollection.First()
												                      .PropertyDefinitions[
													                      WorkflowConstants
														                      .TaskListIdAttr]);
									}
								}
								result.Add(workflow2013);
							}
						}
					}
					else
					{
						// result is still null here, so the caller receives null.
						ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunnerCore", "GetSiteWorkflows2013", "Unable To connect To Workflow Service");
					}
				}
			}
			catch (Exception ex)
			{
				// A failure partway through returns the definitions already collected, not null.
				ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunnerCore", "GetSiteWorkflows2013", ex.Message);
			}

			return result;
		}


		/// <summary>
		/// Returns the subscription name for each instance on the item that is not started or is
		/// running, looked up among the subscriptions on the item's list.
		/// </summary>
		public List<string> GetWorkflowInstances2013(SPListItem sourceItem)
		{
			// Created before the try, so this method returns an empty list, never null, on failure
			// or when the service is not connected.
			var result = new List<string>();
			try
			{
				using (var ctx = _sourceRequestManager.GetClientContext(_sourceWeb.Url))
				{
					Web web = ctx.Web;
					WorkflowServicesManager wfServicesManager =
						new WorkflowServicesManager(ctx, web);
					ctx.Load(wfServicesManager);
					ctx.ExecuteQuery();
					if (wfServicesManager.IsConnected)
					{
						WorkflowInstanceService instService =
							wfServicesManager.GetWorkflowInstanceService();

						WorkflowSubscriptionService subService =
							wfServicesManager.GetWorkflowSubscriptionService();

						// Both enumerations are queued and then sent together in the single
						// ExecuteQuery below.
						WorkflowInstanceCollection instanceCollection =
							instService.EnumerateInstancesForListItem(sourceItem.List.Id,
								                                      sourceItem.Id);
						WorkflowSubscriptionCollection subscriptionCollection =
							subService.EnumerateSubscriptionsByList(sourceItem.List.Id);
						ctx.Load(subscriptionCollection);
						ctx.Load(instanceCollection);
						ctx.ExecuteQuery();

						foreach (WorkflowInstance instance in instanceCollection)
						{
							// Instances with any other status are ignored.
							if (instance.Status ==
							    WorkflowStatus.NotStarted ||
							    instance.Status ==
							    WorkflowStatus.Started)
							{
								// Links an instance to its subscription by id. An instance whose
								// subscription is not on this list adds nothing. Two live
								// instances of the same subscription add its name twice.
								foreach (WorkflowSubscription subscription in subscriptionCollection)
								{
									if (instance.WorkflowSubscriptionId ==
									    subscription.Id)
									{
										result.Add(subscription.Name);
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
				ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunnerCore", "GetWorkflowInstances2013", ex.Message);
			}

			return result;
		}

		/// <summary>
		/// Starts each named workflow on destinationItem by finding a subscription on the item's
		/// list whose Name equals the given name.
		/// </summary>
		public void StartWorkflow2013(SPListItem destinationItem,
		                              List<string> workflows)
		{
			try
			{
				// Runs against the destination side. destinationItem.List.Id must identify a list
				// in this web for the subscriptions to be found.
				using (var ctx = _destinationRequestManager.GetClientContext(_destinationList.ParentWeb.Url))
				{
					Web web = ctx.Web;
					WorkflowServicesManager wfServicesManager =
						new WorkflowServicesManager(ctx, web);
					ctx.Load(wfServicesManager);
					ctx.ExecuteQuery();
					if (wfServicesManager.IsConnected)
					{
						WorkflowInstanceService instService =
							wfServicesManager.GetWorkflowInstanceService();

						WorkflowSubscriptionService subService =
							wfServicesManager.GetWorkflowSubscriptionService();

						WorkflowSubscriptionCollection subscriptionCollection =
							subService.EnumerateSubscriptionsByList(
								destinationItem.List.Id);
						ctx.Load(subscriptionCollection);
						ctx.ExecuteQuery();

						// Names are compared with ==, so the match is ordinal and case-sensitive.
						// A name with no matching subscription is silently skipped.
						foreach (string workflow in workflows)
						{
							foreach (WorkflowSubscription subscription in
								subscriptionCollection)
							{
								if (subscription.Name == workflow)
								{
									try
									{
										// No initiation parameters are passed, so the workflow
										// starts with an empty input set.
										IDictionary<string, object> initData =
											new Dictionary<string, object>();
										instService.StartWorkflowOnListItem(
											subscription,
											destinationItem.Id, initData);
										// Each start is sent in its own round trip, so a failed
										// start does not affect the others. break runs only after
										// success. If a start fails, the loop goes on to any
										// further subscription with the same name.
										ctx.ExecuteQuery();
										break;
									}
									catch (Exception e)
									{
										// The failure is logged with the workflow name, and
										// processing continues with the next subscription.
										ErrorLog.ActiveErrorLogWriter.
										         WriteToLog("TaskRunnerCore", "StartWorkflow2013",
										                    WindowMessages.
											                    FailedToStartWorkflow,
										                    workflow, e.Message);
									}
								}
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunnerCore", "StartWorkflow2013", ex.Message);
			}
		}

		/// <summary>
		/// Returns one Workflow2013 for each subscription on the named source list whose definition
		/// is scoped with SharePoint2010ScopeAttr. Its Type is set to Reusable or List depending on
		/// the definition's reusable flag.
		/// </summary>
		public List<Workflow2013> GetListWorkflows2013(string listName,
		                                               out string errors)
		{
			List<Workflow2013> result = null;
			Workflow2013 workflow2013 = null;
			errors = string.Empty;

			// This lookup is outside the try block, so an exception from GetListByTitle reaches
			// the caller.
			var SPList = _sourceWeb.GetListByTitle(listName);

			try
			{
				using (var ctx = _sourceRequestManager.GetClientContext(_sourceWeb.Url))
				{
					Web web = ctx.Web;
					WorkflowServicesManager wfServicesManager =
						new WorkflowServicesManager(ctx, web);
					ctx.Load(wfServicesManager);
					ctx.ExecuteQuery();
					// A missing list takes the same else branch as a failed connection. It logs
					// the connection message and returns null.
					if (wfServicesManager.IsConnected && SPList != null)
					{
						result = new List<Workflow2013>();

						WorkflowSubscriptionService subService =
							wfServicesManager.GetWorkflowSubscriptionService();
						WorkflowDeploymentService depService =
							wfServicesManager.GetWorkflowDeploymentService();

						WorkflowDefinitionCollection definitionCollection =
							depService.EnumerateDefinitions(true);

						ctx.Load(subService);
						ctx.Load(depService);
						ctx.Load(definitionCollection);
						ctx.ExecuteQuery();

						foreach (WorkflowDefinition wfDefinition in definitionCollection)
						{
							if (wfDefinition.RestrictToType.Equals(
								WorkflowConstants.SharePoint2010ScopeAttr,
								StringComparison.InvariantCultureIgnoreCase))
							{
								// The try wraps each definition separately, so a failure skips
								// only that definition and the scan moves on to the next one.
								try
								{
									// The same list's subscriptions are re-fetched for every
									// matching definition.
									WorkflowSubscriptionCollection
										subscriptionCollection =
											subService.
											           EnumerateSubscriptionsByList(SPList.Id);
									ctx.Load(subscriptionCollection);
									ctx.ExecuteQuery();
									foreach (WorkflowSubscription subscription in
										subscriptionCollection)
									{
										// Only subscriptions bound to the current definition are
										// kept. A definition with two subscriptions on this list
										// produces two entries.
										if (subscription.DefinitionId != wfDefinition.Id)
											continue;

										workflow2013 = new Workflow2013();
										workflow2013.Description =
											wfDefinition.Description;
										workflow2013.TemplateName =
											wfDefinition.DisplayName;
										workflow2013.WorkflowName =
											subscription.Name;
										if (subscription.PropertyDefinitions.ContainsKey(
											    WorkflowConstants.HistoryListIdAttr) &&
										    subscription.PropertyDefinitions[
											    WorkflowConstants.HistoryListIdAttr]
										    != null)
										{
											workflow2013.HistoryListId =
												new Guid(
													subscription
														.PropertyDefinitions[
															WorkflowConstants
																.HistoryListIdAttr]);
										}
										if (subscription.PropertyDefinitions.ContainsKey(
											    WorkflowConstants.TaskListIdAttr) &&
										    subscription.PropertyDefinitions[
											    WorkflowConstants.TaskListIdAttr]
										    != null)
										{
											workflow2013.TaskListId =
												new Guid(
													subscription
														.PropertyDefinitions[
															WorkflowConstants
																.TaskListIdAttr]);
										}
										workflow2013.Id = wfDefinition.Id;
										// Convert.ToBoolean(null) returns false, so a null
										// reusable flag takes the List branch. A reusable
										// definition reads its trigger flags from the Reusable*
										// keys instead of the standard ones.
										if (wfDefinition.Properties.ContainsKey(
											    WorkflowConstants.ReusableDefinitionAttr) &&
										    Convert.ToBoolean(
											wfDefinition.Properties[
												WorkflowConstants
													.ReusableDefinitionAttr]))
										{
											if (wfDefinition.Properties.ContainsKey(
												WorkflowConstants.ReusableStartManuallyAttr) &&
											    wfDefinition.Properties[
													WorkflowConstants.ReusableStartManuallyAttr] != null)
											{
												workflow2013.StartManually =
													Convert.ToBoolean(
														wfDefinition.Properties[
															WorkflowConstants.ReusableStartManuallyAttr]);
											}
											if (wfDefinition.Properties.ContainsKey(
												WorkflowConstants.ReusableStartOnChangeAttr) &&
											    wfDefinition.Properties[
													WorkflowConstants.ReusableStartOnChangeAttr] != null)
											{
												workflow2013.StartOnChange =
													Convert.ToBoolean(
														wfDefinition.Properties[
															WorkflowConstants.ReusableStartOnChangeAttr]);
											}
											if (wfDefinition.Properties.ContainsKey(
												WorkflowConstants.ReusableStartOnCreateAttr) &&
											    wfDefinition.Properties[
													WorkflowConstants.ReusableStartOnCreateAttr] != null)
											{
												workflow2013.StartOnCreate =
													Convert.ToBoolean(
														wfDefinition.Properties[
															WorkflowConstants.ReusableStartOnCreateAttr]);
											}
											workflow2013.Type =
												Workflow2013.WorkflowType.Reusable;
										}
										else
										{
											// Same presence and non-null checks as the reusable
											// branch, but using the standard trigger keys.
											if (wfDefinition.Properties.ContainsKey(
												WorkflowConstants.StartManuallyAttr) &&
											    wfDefinition.Properties[
													WorkflowConstants.StartManuallyAttr] != null)
											{
												workflow2013.StartManually =
													Convert.ToBoolean(
														wfDefinition.Properties[
															WorkflowConstants.StartManuallyAttr]);
											}
											if (wfDefinition.Properties.ContainsKey(
												WorkflowConstants.StartOnChangeAttr) &&
											    wfDefinition.Properties[
													WorkflowConstants.StartOnChangeAttr] != null)
											{
												workflow2013.StartOnChange =
													Convert.ToBoolean(
														wfDefinition.Properties[
															WorkflowConstants.StartOnChangeAttr]);
											}
											if (wfDefinition.Properties.ContainsKey(
												WorkflowConstants.StartOnCreateAttr) &&
											    wfDefinition.Properties[
													WorkflowConstants.StartOnCreateAttr] != null)
											{
												workflow2013.StartOnCreate =
													Convert.ToBoolean(
														wfDefinition.Properties[
															WorkflowConstants.StartOnCreateAttr]);
											}
											workflow2013.Type =
												Workflow2013.WorkflowType.List;
										}
										workflow2013.Xaml = wfDefinition.Xaml;
										// Unlike GetSiteWorkflows2013, Enabled and EventTypes come
										// from the matched subscription, not from the definition's
										// first subscription.
										workflow2013.Enabled = subscription.Enabled;
										List<string> eventTypeList =
											new List<string>();
										foreach (string eventType in
											subscription.EventTypes)
										{
											eventTypeList.Add(eventType);
										}
										workflow2013.EventTypes = eventTypeList;
										result.Add(workflow2013);
									}
								}
								catch (Exception e)
								{
									// The error is logged and the outer loop continues with the
									// next definition. Entries already added for earlier
									// definitions are kept.
									ErrorLog.ActiveErrorLogWriter.WriteToLog(
										"TaskRunnerCore",
										"GetListWorkflows2013",
										WindowMessages.UnableToLoadSubscription,
										e.Message);
								}
							}
						}
					}
					else
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunnerCore", "GetListWorkflows2013", "Unable To connect To Workflow Service");
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunnerCore", "GetListWorkflows2013", ex.Message);
			}

			// null here means no connection, a missing list, or a failure before the list was
			// created. Otherwise the list may be partial if an outer failure occurred.
			return result;
		}
	}
}
