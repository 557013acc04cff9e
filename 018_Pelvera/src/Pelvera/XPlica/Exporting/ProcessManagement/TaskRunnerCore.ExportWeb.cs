/*
 * Exports one source web to a destination web in a fixed order of stages: navigation capture,
 * solution package sync, feature activation, copying of documents linked from the start page,
 * templates, permissions and lists, home page and quick launch navigation, four kinds of web part
 * migration, and finally a hand-off for child webs. State moves mostly through the partial class's
 * fields. The per-web collections are reset on entry and again before the child-web hand-off. The
 * webpart lists are read only after EnumerateList has run. Each TrackImportProcess call records
 * one report row from whatever the _action* fields hold at that moment. CanProceed is checked
 * between stages, and nearly every stage logs its own exceptions so that later stages still run.
 */
#region

using System;
using Pelvera.XPlica.Exporting.Utilities;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Text;
using System.Linq;
using DocumentFormat.OpenXml.Packaging;
using Microsoft.SharePoint.Client;
using Feature = Pelvera.XPlica.Exporting.Model.Feature;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.SiteContentTypes;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.XPlica.Exporting.Model;
using static Pelvera.XPlica.Exporting.Model.WebParts;
using Pelvera.XPlica.Exporting.XPlicaFileManagement16;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.XPlica.Exporting.XPlicaListManagement8;
using Pelvera.XPlica.Exporting.XPlicaListManagement9;

#endregion


namespace Pelvera.XPlica.Exporting.ProcessManagement
{
	public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
	{
		#region Private methods

		/// <summary>
		/// isWebCreated is stored in a field and also passed on to EnumerateList and to the
		/// child-web handlers, so all of them see the same flag. Every exception that no inner
		/// block catches is logged by the outer catch and the method returns normally, so callers
		/// cannot tell a partial export from a full one by the return path.
		/// </summary>
		private void ExportWeb(
			SPWeb sourceWeb, SPWeb destinationWeb, bool isWebCreated)
		{
			try
			{
				// The collections below hold per-web state, so they are rebuilt here. Without
				// that, lookup columns and webpart pages found in an earlier web would be replayed
				// against this destination.
				_isWebCreated = isWebCreated;
				_listWithLookupColumns = new Dictionary<IXPlicaList, SPField>();
				_processedLookuplists = new List<string>();
				_webPartDetails = new List<WebPartManager>();
				_formPageWebparts = new List<WebPartManager>();
				_filePageWebparts = new List<WebPartManager>();

				// Both flags are set before any permission or list step runs, so those steps
				// behave as web-level migration for the rest of this call.
				isWebLevelMigration = true;
				_isWebLevelPermission = true;

				_sourceWeb = sourceWeb;

				// The source updater is built from the source web's URL, id, request manager and
				// parent. It is used for the quick-link and top-link reads and the solution sync
				// below.
				_x64updaterSource = new SPMetadataRemoteUpdater(_sourceWeb.WebUrl, _sourceWeb.WebId,
					_sourceWeb.RequestManager, _sourceWeb.Parent);

				// Navigation is captured in one of two ways. For online sources it is read through
				// the source updater. For families ordered after SPOnline it is taken from the
				// source web's own node collection. Other families capture nothing here.
				if (sourceWeb.Parent.VersionFamily == SPVersionFamily.SPOnline && _x64updaterSource != null)
				{
					try
					{
						// Builds a two-level tree: each top node keeps its title, URL and order,
						// and its children are created with no child list of their own, so any
						// deeper levels are dropped.
						List<NavigationNode> quickLaunchTree =
							new List<NavigationNode>();
						var sourceList = _x64updaterSource.GetQuickLinks(sourceWeb.WebId, sourceWeb.WebUrl);
						foreach (var nodes in sourceList)
						{
							var childNode = new List<NavigationNode>();
							if (nodes.ChildNodes != null)
							{
								foreach (var childs in nodes.ChildNodes)
								{
									childNode.Add(new NavigationNode(childs.Title, childs.Url,
										null, childs.Order));
								}
							}
							var node = new NavigationNode(nodes.Title, nodes.Url, childNode,
								nodes.Order);
							quickLaunchTree.Add(node);
						}
						// The tree is stored under the destination web URL only when at least one
						// node was read, so an empty quick launch leaves no entry to apply later.
						if (quickLaunchTree.Count > 0)
						{
							_quickLaunchNodes.Add(destinationWeb.WebUrl, quickLaunchTree);
						}
					}
					catch (Exception ex)
					{
						// A failure to read quick links is logged and the export goes on without
						// quick launch data for this web.
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
							Constants.JobCategory, Constants.ErrorWhileGettingQuickLinksMessage, ex.Message);
					}
				}
				else if (sourceWeb.Parent.VersionFamily > SPVersionFamily.SPOnline)
				{
					// For these families the source web's node collection is stored directly,
					// without being copied into new NavigationNode objects.
					_quickLaunchNodes.Add(destinationWeb.WebUrl, sourceWeb.QuickLaunchNodes);
				}
				// CanProceed is checked between stages so that a stop request ends the export
				// before the next remote calls start.
				if (!CanProceed)
					return;
				// Top link (global navigation) capture is skipped entirely when the source web
				// reports IsMasterPage.
				if (!sourceWeb.IsMasterPage)
				{
					if (sourceWeb.Parent.VersionFamily == SPVersionFamily.SPOnline && _x64updaterSource != null)
					{
						try
						{
							// Same two-level copy as the quick launch tree above, read from the
							// top links instead: children keep title, URL and order, and deeper
							// levels are not kept.
							List<NavigationNode> globalNavigationTree =
								new List<NavigationNode>();
							var sourceList = _x64updaterSource.GetTopLinks(sourceWeb.WebId, sourceWeb.WebUrl);
							foreach (var nodes in sourceList)
							{
								var childNode = new List<NavigationNode>();
								if (nodes.ChildNodes != null)
								{
									foreach (var childs in nodes.ChildNodes)
									{
										childNode.Add(new NavigationNode(childs.Title,
											childs.Url, null, childs.Order));
									}
								}
								var node = new NavigationNode(nodes.Title, nodes.Url, childNode,
									nodes.Order);
								globalNavigationTree.Add(node);
							}
							if (globalNavigationTree.Count > 0)
							{
								// As with the quick launch, an empty result stores nothing under
								// the destination URL.
								_topLinkNodes.Add(destinationWeb.WebUrl, globalNavigationTree);
							}
						}
						catch (Exception ex)
						{
							ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
								Constants.JobCategory, Constants.ErrorWhileGettingCategories, ex.Message);
						}
					}
					else if (sourceWeb.Parent.VersionFamily > SPVersionFamily.SPOnline)
					{
						// The source web's TopLinkNodes collection is stored as it is, keyed by
						// the destination web URL.
						_topLinkNodes.Add(destinationWeb.WebUrl, sourceWeb.TopLinkNodes);
					}
				}
				//Updates the Top Link Settings (Tree)
				UpdateNavigationLink(sourceWeb, destinationWeb, sourceWeb.WebUrl, destinationWeb.WebUrl);
				//MOSS2007 already appends the CAML Where clause
				if (sourceWeb.Parent.VersionFamily == SPVersionFamily.MOSS2007)
				{
					// For every other family the flag is turned on, so later list enumeration
					// appends the custom CAML condition itself.
					_taskSettings.appendCustomCamlQuery = false;
				}
				else
				{
					_taskSettings.appendCustomCamlQuery = true;
				}
				// This runs after the CAML flag is set, so the query setup for folder and item
				// enumeration starts from the flag chosen above.
				RemoveStandardQueryForFolderAndItemEnumerationProcess();
				// Workflow, user-group and hidden lookup-list trackers are per-web. They are reset
				// here so that names collected for a previous web do not mark this web's lists as
				// already handled.
				_hasAssociatedSiteWorkflows = false;
				_hasSiteUserGroupMigrated = false;
				_skipCustomListWorkflows = new List<string>();
				_workflowFilesChanged = new List<string>();
				_updatedReusableWorkflowTemplates = new List<string>();
				_migratedLookUpHiddenLists = new List<string>();
				_dependentLookUpHiddenLists = new List<string>();
				try
				{
					// Solution packages are copied only when both the source and the destination
					// updaters exist and report that they can update system metadata.
					if (_x64updaterSource != null && _x64updaterSource.CanUpdateSystemMetadata && _x64updater != null &&
					    _x64updater.CanUpdateSystemMetadata)
					{
						// For each feature the source updater lists, its package is fetched and
						// saved through the destination updater in that order. The first exception
						// stops the rest of the sync.
						foreach (var feature in _x64updaterSource.GetFeaturesList())
						{
							var wsp = _x64updaterSource.GetWSP(feature);
							_x64updater.SaveWSP(wsp, feature);
						}
					}
				}
				catch (Exception ex)
				{
					// A sync failure is logged only; feature activation below still runs and may
					// then fail for features whose packages were not copied.
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
						Constants.ErrorWhileSynchronizingSolutionsMessage, ex.Message);
				}
				if (!CanProceed)
					return;

				// result stays true unless a feature activation fails with error text for a
				// feature that ExcludeManager does not contain. A false value ends the export
				// right after the root page stage.
				var result = true;

				// The whole feature stage runs only when the ActivateFeature site option is set.
				// Otherwise no feature is touched and result stays true.
				if (_taskSettings.SiteOptions.ActivateFeature)
				{
					#region Migrates Site Features

					try
					{
						// Feature ids come back as strings and are parsed with new Guid(feature)
						// before activation, so an id that is not a GUID throws and is handled by
						// the catch at the end of this region.
						List<string> sourceSiteCollectionFeatures = sourceWeb.GetSiteCollectionFeatures();
						List<string> sourceWebFeatures = sourceWeb.GetWebFeatures();

						// The feature reader is prepared once and used only to turn feature ids
						// into display names for log entries and report rows.
						var sourceSPFeatureDef = new SPFeatureReader(sourceWeb.Parent.VersionFamily);

						sourceSPFeatureDef.PrepareSiteFeature();

						// When both source lists are empty, only a no-action message is logged.
						if (sourceSiteCollectionFeatures.Count > 0 || sourceWebFeatures.Count > 0)
						{
							var isSuccess = false;

							// Three modes follow. When exclusion is on, features found in
							// ExcludeManager are skipped. When exclusion is off but the list is
							// non-empty, only listed features are activated. When the list is
							// empty, every source feature is processed.
							if (_taskSettings.ExcludeManager.ExcludeFeatures.Count > 0 &&
							    _taskSettings.ExcludeManager.doesExclude)
							{
								foreach (var feature in sourceWebFeatures)
								{
									// In this mode a feature is handled only when its id is not a
									// key of ExcludeManager. Matching is by id, not by display
									// name.
									if (!_taskSettings.ExcludeManager.ContainsKey(feature))
									{
										foreach (Feature excludeFeature in _taskSettings.ExcludeManager.ExcludeFeatures)
										{
											if (String.IsNullOrEmpty(excludeFeature.ID))
											{
												destinationWeb.GetWebFeatureIdByDisplayname(
													excludeFeature.DisplayName).Equals(new Guid(feature));
											}
										}
										// Features that are already active on the destination are
										// not activated again. Only a log entry is written for
										// them.
										if (!destinationWeb.IsFeatureActivated(feature, destinationWeb.WebUrl))
										{
											var returnError = string.Empty;

											// Destinations ordered after SP2010 are activated
											// through the destination web with the force flag set
											// to true. Older destinations fall back to the
											// metadata updater, and only when it exists and can
											// update system metadata.
											if (destinationWeb.Parent.VersionFamily > SPVersionFamily.SP2010)
												isSuccess = destinationWeb.ActivateSiteCollectionFeature(
													new Guid(feature), true, out returnError);
											else if (
												(_x64updater != null && _x64updater.CanUpdateSystemMetadata))
												isSuccess = _x64updater.ActivateSiteCollectionFeature(feature);

											// A success writes both a log entry and a Completed
											// report row that carries the feature's display name
											// as the destination item name.
											if (isSuccess)
											{
												ErrorLog.ActiveErrorLogWriter.WriteToLog(
													Constants.ExportingAssemblyConstants,
													Constants.JobCategory,
													Constants.SuccessWhileMigratingSiteCollectionFeatureMessage,
													sourceSPFeatureDef.TryGeFeatureDisplayname(feature));
												// Source and destination URLs here are web URLs, not
												// feature URLs, so every feature row for this web
												// points at the same pair of sites.
												_actionSource = sourceWeb.WebUrl;
												_actionSourceBaseURL = sourceWeb.WebUrl;
												_actionDestinationItemName =
													sourceSPFeatureDef.TryGeFeatureDisplayname(feature);
												_actionSourceItemName = "";
												_actionDestinationBaseURL = destinationWeb.WebUrl;
												_actionDestination = destinationWeb.WebUrl;
												_actionResult = (int) TaskRunner.MigrationState.Completed;
												_actionStatus = Constants.MigratedSiteCollectionFeatureMessage;
												_actionRemarks = "";
												TrackImportProcess();
											}
											else if ((returnError != null) && (returnError != string.Empty))
											{
												_actionSource = sourceWeb.WebUrl;
												_actionSourceBaseURL = sourceWeb.WebUrl;
												_actionDestinationItemName =
													sourceSPFeatureDef.TryGeFeatureDisplayname(feature);
												_actionSourceItemName = "";
												_actionDestinationBaseURL = destinationWeb.WebUrl;
												_actionDestination = destinationWeb.WebUrl;
												_actionResult = (int) TaskRunner.MigrationState.Failure;
												_actionStatus = Constants.FailedSiteCollectionFeatureMessage;
												// The display name is inserted after the fixed
												// phrase so that the remark names the feature. For
												// example, "... the following error occurred"
												// becomes "... the following error : Publishing -
												// occurred". When the phrase is absent the text is
												// left unchanged.
												returnError = returnError.Replace("the following error",
													"the following error : " + _actionDestinationItemName + " -");
												_actionRemarks = returnError;
												TrackImportProcess();
												ErrorLog.ActiveErrorLogWriter.WriteToLog(
													Constants.ExportingAssemblyConstants,
													Constants.JobCategory, Constants.ErrorWhileMigratingFeatureMessage,
													returnError, _actionDestinationItemName);
												// Only a failure of a feature that ExcludeManager
												// does not contain clears result, so failures of
												// listed features are reported without stopping the
												// export.
												if (_taskSettings != null)
												{
													if (!_taskSettings.ExcludeManager.ContainsKey(feature))
													{
														result = false;
													}
												}
											}
										}
										else //Feature is already activated in the destination web, hence no action carried out
										{
											// Already-active features produce no report row, only
											// this log entry.
											ErrorLog.ActiveErrorLogWriter.WriteToLog(
												Constants.ExportingAssemblyConstants,
												Constants.JobCategory,
												Constants.FeatureAlreadyActivatedWhileMigratingSiteCollectionFeatureMessage,
												sourceSPFeatureDef.TryGeFeatureDisplayname(feature));
										}
									}
								}
								// The second source list runs through the same exclusion check and
								// activation sequence as the first. It differs in using the
								// web-feature activation calls, the web-feature success status and
								// the web-feature already-active message.
								foreach (var feature in sourceSiteCollectionFeatures)
								{
									if (!_taskSettings.ExcludeManager.ContainsKey(feature))
									{
										foreach (Feature excludeFeature in _taskSettings.ExcludeManager.ExcludeFeatures)
										{
											if (String.IsNullOrEmpty(excludeFeature.ID))
											{
												destinationWeb.GetWebFeatureIdByDisplayname(
													excludeFeature.DisplayName).Equals(new Guid(feature));
											}
										}
										if (!destinationWeb.IsFeatureActivated(feature, destinationWeb.WebUrl))
										{
											var returnError = string.Empty;

											// In the fallback path the updater call also returns
											// error text through returnError, so failures here can
											// produce a report row.
											if (destinationWeb.Parent.VersionFamily > SPVersionFamily.SP2010)
												isSuccess = destinationWeb.ActivateWebFeature(new Guid(feature), true,
													out returnError);
											else if (
												(_x64updater != null && _x64updater.CanUpdateSystemMetadata))
												isSuccess = _x64updater.ActivateWebFeature(feature, out returnError);

											if (isSuccess)
											{
												ErrorLog.ActiveErrorLogWriter.WriteToLog(
													Constants.ExportingAssemblyConstants,
													Constants.JobCategory,
													Constants.SuccessWhileMigratingSiteCollectionFeatureMessage,
													sourceSPFeatureDef.TryGeFeatureDisplayname(feature));
												_actionSource = sourceWeb.WebUrl;
												_actionSourceBaseURL = sourceWeb.WebUrl;
												_actionDestinationItemName =
													sourceSPFeatureDef.TryGeFeatureDisplayname(feature);
												_actionSourceItemName = "";
												_actionDestinationBaseURL = destinationWeb.WebUrl;
												_actionDestination = destinationWeb.WebUrl;
												_actionResult = (int) TaskRunner.MigrationState.Completed;
												_actionStatus = Constants.MigratedWebFeatureMessage;
												_actionRemarks = "";
												TrackImportProcess();
											}
											else if ((returnError != null) && (returnError != string.Empty))
											{
												_actionSource = sourceWeb.WebUrl;
												_actionSourceBaseURL = sourceWeb.WebUrl;
												_actionDestinationItemName =
													sourceSPFeatureDef.TryGeFeatureDisplayname(feature);
												_actionSourceItemName = "";
												_actionDestinationBaseURL = destinationWeb.WebUrl;
												_actionDestination = destinationWeb.WebUrl;
												_actionResult = (int) TaskRunner.MigrationState.Failure;
												_actionStatus = Constants.FailedSiteCollectionFeatureMessage;
												returnError = returnError.Replace("the following error",
													"the following error : " + _actionDestinationItemName + " -");
												_actionRemarks = returnError;
												TrackImportProcess();
												ErrorLog.ActiveErrorLogWriter.WriteToLog(
													Constants.ExportingAssemblyConstants,
													Constants.JobCategory, Constants.ErrorWhileMigratingFeatureMessage,
													returnError, _actionDestinationItemName);
												if (_taskSettings != null)
												{
													if (!_taskSettings.ExcludeManager.ContainsKey(feature))
													{
														result = false;
													}
												}
											}
										}
										else
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(
												Constants.ExportingAssemblyConstants,
												Constants.JobCategory,
												Constants.FeatureAlreadyActivatedWhileMigratingWebFeatureMessage);
										}
									}
								}
							} //End of-- Actual Condition
							else if (_taskSettings.ExcludeManager.ExcludeFeatures.Count > 0 &&
							         !_taskSettings.ExcludeManager.doesExclude)
							{
								// In this mode the exclude list works as an include list: a
								// feature is activated only when it is found in ExcludeManager.
								foreach (var feature in sourceWebFeatures)
								{
									// A feature counts as found when its id is a key of
									// ExcludeManager, or when an entry without an ID resolves by
									// display name to the same GUID on the destination.
									bool foundAndExclude = false;
									if (_taskSettings.ExcludeManager.ContainsKey(feature))
									{
										foundAndExclude = true;
									}
									// Entries that carry an ID are skipped in this loop, because
									// they can only match through the key check above. Entries
									// with a blank ID are looked up by display name on the
									// destination, and the first GUID match ends the loop.
									foreach (Feature excludeFeature in _taskSettings.ExcludeManager.ExcludeFeatures)
									{
										if (String.IsNullOrEmpty(excludeFeature.ID))
										{
											Guid excludeFeatureId = destinationWeb.GetWebFeatureIdByDisplayname(
												excludeFeature.DisplayName);
											Guid featureId = new Guid(feature);
											if (excludeFeatureId.Equals(featureId))
											{
												foundAndExclude = true;
												break;
											}
										}
									}
									// Features that are not found are skipped without any log
									// entry or report row.
									if (foundAndExclude)
									{
										if (!destinationWeb.IsFeatureActivated(feature, destinationWeb.WebUrl))
										{
											var returnError = string.Empty;

											if (destinationWeb.Parent.VersionFamily > SPVersionFamily.SP2010)
												isSuccess = destinationWeb.ActivateSiteCollectionFeature(
													new Guid(feature), true, out returnError);
											else if (
												(_x64updater != null && _x64updater.CanUpdateSystemMetadata))
												isSuccess = _x64updater.ActivateSiteCollectionFeature(feature);

											if (isSuccess)
											{
												ErrorLog.ActiveErrorLogWriter.WriteToLog(
													Constants.ExportingAssemblyConstants,
													Constants.JobCategory,
													Constants.SuccessWhileMigratingSiteCollectionFeatureMessage,
													sourceSPFeatureDef.TryGeFeatureDisplayname(feature));
												_actionSource = sourceWeb.WebUrl;
												_actionSourceBaseURL = sourceWeb.WebUrl;
												_actionDestinationItemName =
													sourceSPFeatureDef.TryGeFeatureDisplayname(feature);
												_actionSourceItemName = "";
												_actionDestinationBaseURL = destinationWeb.WebUrl;
												_actionDestination = destinationWeb.WebUrl;
												_actionResult = (int) TaskRunner.MigrationState.Completed;
												_actionStatus = Constants.MigratedSiteCollectionFeatureMessage;
												_actionRemarks = "";
												TrackImportProcess();
											}
											else if ((returnError != null) && (returnError != string.Empty))
											{
												_actionSource = sourceWeb.WebUrl;
												_actionSourceBaseURL = sourceWeb.WebUrl;
												_actionDestinationItemName =
													sourceSPFeatureDef.TryGeFeatureDisplayname(feature);
												_actionSourceItemName = "";
												_actionDestinationBaseURL = destinationWeb.WebUrl;
												_actionDestination = destinationWeb.WebUrl;
												_actionResult = (int) TaskRunner.MigrationState.Failure;
												_actionStatus = Constants.FailedSiteCollectionFeatureMessage;
												returnError = returnError.Replace("the following error",
													"the following error : " + _actionDestinationItemName + " -");
												_actionRemarks = returnError;
												TrackImportProcess();
												ErrorLog.ActiveErrorLogWriter.WriteToLog(
													Constants.ExportingAssemblyConstants,
													Constants.JobCategory, Constants.ErrorWhileMigratingFeatureMessage,
													returnError, _actionDestinationItemName);
												if (_taskSettings != null)
												{
													if (!_taskSettings.ExcludeManager.ContainsKey(feature))
													{
														result = false;
													}
												}
											}
										}
										else //Feature is already activated in the destination web, hence no action carried out
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(
												Constants.ExportingAssemblyConstants,
												Constants.JobCategory,
												Constants.FeatureAlreadyActivatedWhileMigratingSiteCollectionFeatureMessage);
										}
									}
								}
								// The site collection list goes through the same include-list
								// matching, followed by the web-feature activation path used in
								// the other modes.
								foreach (var feature in sourceSiteCollectionFeatures)
								{
									bool foundAndExclude = false;
									if (_taskSettings.ExcludeManager.ContainsKey(feature))
									{
										foundAndExclude = true;
									}
									foreach (Feature excludeFeature in _taskSettings.ExcludeManager.ExcludeFeatures)
									{
										if (String.IsNullOrEmpty(excludeFeature.ID))
										{
											Guid excludeFeatureId = destinationWeb.GetWebFeatureIdByDisplayname(
												excludeFeature.DisplayName);
											Guid featureId = new Guid(feature);
											if (excludeFeatureId.Equals(featureId))
											{
												foundAndExclude = true;
												break;
											}
										}
									}
									if (foundAndExclude)
									{
										if (!destinationWeb.IsFeatureActivated(feature, destinationWeb.WebUrl))
										{
											var returnError = string.Empty;

											if (destinationWeb.Parent.VersionFamily > SPVersionFamily.SP2010)
												isSuccess = destinationWeb.ActivateWebFeature(new Guid(feature), true,
													out returnError);
											else if (
												(_x64updater != null && _x64updater.CanUpdateSystemMetadata))
												isSuccess = _x64updater.ActivateWebFeature(feature, out returnError);

											if (isSuccess)
											{
												ErrorLog.ActiveErrorLogWriter.WriteToLog(
													Constants.ExportingAssemblyConstants,
													Constants.JobCategory,
													Constants.SuccessWhileMigratingSiteCollectionFeatureMessage,
													sourceSPFeatureDef.TryGeFeatureDisplayname(feature));
												_actionSource = sourceWeb.WebUrl;
												_actionSourceBaseURL = sourceWeb.WebUrl;
												_actionDestinationItemName =
													sourceSPFeatureDef.TryGeFeatureDisplayname(feature);
												_actionSourceItemName = "";
												_actionDestinationBaseURL = destinationWeb.WebUrl;
												_actionDestination = destinationWeb.WebUrl;
												_actionResult = (int) TaskRunner.MigrationState.Completed;
												_actionStatus = Constants.MigratedWebFeatureMessage;
												_actionRemarks = "";
												TrackImportProcess();
											}
											else if ((returnError != null) && (returnError != string.Empty))
											{
												_actionSource = sourceWeb.WebUrl;
												_actionSourceBaseURL = sourceWeb.WebUrl;
												_actionDestinationItemName =
													sourceSPFeatureDef.TryGeFeatureDisplayname(feature);
												_actionSourceItemName = "";
												_actionDestinationBaseURL = destinationWeb.WebUrl;
												_actionDestination = destinationWeb.WebUrl;
												_actionResult = (int) TaskRunner.MigrationState.Failure;
												_actionStatus = Constants.FailedSiteCollectionFeatureMessage;
												returnError = returnError.Replace("the following error",
													"the following error : " + _actionDestinationItemName + " -");
												_actionRemarks = returnError;
												TrackImportProcess();
												ErrorLog.ActiveErrorLogWriter.WriteToLog(
													Constants.ExportingAssemblyConstants,
													Constants.JobCategory, Constants.ErrorWhileMigratingFeatureMessage,
													returnError, _actionDestinationItemName);
												if (_taskSettings != null)
												{
													if (!_taskSettings.ExcludeManager.ContainsKey(feature))
													{
														result = false;
													}
												}
											}
										}
										else
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(
												Constants.ExportingAssemblyConstants,
												Constants.JobCategory,
												Constants.FeatureAlreadyActivatedWhileMigratingWebFeatureMessage);
										}
									}
								}
							} //End of-- FeatureExcludeII
							else
							{
								// With no exclude entries, every feature in both lists is checked
								// on the destination and activated when it is not already active.
								foreach (var feature in sourceWebFeatures)
								{
									if (!destinationWeb.IsFeatureActivated(feature, destinationWeb.WebUrl))
									{
										var returnError = string.Empty;

										if (destinationWeb.Parent.VersionFamily > SPVersionFamily.SP2010)
											isSuccess = destinationWeb.ActivateSiteCollectionFeature(new Guid(feature),
												true, out returnError);
										else if ((_x64updater != null && _x64updater.CanUpdateSystemMetadata))
											isSuccess = _x64updater.ActivateSiteCollectionFeature(feature);

										if (isSuccess)
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
												Constants.JobCategory,
												Constants.SuccessWhileMigratingSiteCollectionFeatureMessage,
												sourceSPFeatureDef.TryGeFeatureDisplayname(feature));
											_actionSource = sourceWeb.WebUrl;
											_actionSourceBaseURL = sourceWeb.WebUrl;
											_actionDestinationItemName =
												sourceSPFeatureDef.TryGeFeatureDisplayname(feature);
											_actionSourceItemName = "";
											_actionDestinationBaseURL = destinationWeb.WebUrl;
											_actionDestination = destinationWeb.WebUrl;
											_actionResult = (int) TaskRunner.MigrationState.Completed;
											_actionStatus = Constants.MigratedSiteCollectionFeatureMessage;
											_actionRemarks = "";
											TrackImportProcess();
										}
										else if ((returnError != null) && (returnError != string.Empty))
										{
											_actionSource = sourceWeb.WebUrl;
											_actionSourceBaseURL = sourceWeb.WebUrl;
											_actionDestinationItemName =
												sourceSPFeatureDef.TryGeFeatureDisplayname(feature);
											_actionSourceItemName = "";
											_actionDestinationBaseURL = destinationWeb.WebUrl;
											_actionDestination = destinationWeb.WebUrl;
											_actionResult = (int) TaskRunner.MigrationState.Failure;
											_actionStatus = Constants.FailedSiteCollectionFeatureMessage;
											returnError = returnError.Replace("the following error",
												"the following error : " + _actionDestinationItemName + " -");
											_actionRemarks = returnError;
											TrackImportProcess();
											ErrorLog.ActiveErrorLogWriter.WriteToLog(
												Constants.ExportingAssemblyConstants,
												Constants.JobCategory, Constants.ErrorWhileMigratingFeatureMessage,
												returnError, _actionDestinationItemName);
											if (_taskSettings != null)
											{
												if (!_taskSettings.ExcludeManager.ContainsKey(feature))
												{
													result = false;
												}
											}
										}
									}
									else
									{
										ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
											Constants.JobCategory,
											Constants.FeatureAlreadyActivatedWhileMigratingSiteCollectionFeatureMessage);
									}
								}
								// Second pass of the no-exclusion mode, using the web-feature
								// activation calls and the web-feature status message.
								foreach (var feature in sourceSiteCollectionFeatures)
								{
									if (!destinationWeb.IsFeatureActivated(feature, destinationWeb.WebUrl))
									{
										var returnError = string.Empty;

										if (destinationWeb.Parent.VersionFamily > SPVersionFamily.SP2010)
											isSuccess = destinationWeb.ActivateWebFeature(new Guid(feature), true,
												out returnError);
										else if ((_x64updater != null && _x64updater.CanUpdateSystemMetadata))
											isSuccess = _x64updater.ActivateWebFeature(feature, out returnError);

										if (isSuccess)
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
												Constants.JobCategory,
												Constants.SuccessWhileMigratingSiteCollectionFeatureMessage,
												sourceSPFeatureDef.TryGeFeatureDisplayname(feature));
											_actionSource = sourceWeb.WebUrl;
											_actionSourceBaseURL = sourceWeb.WebUrl;
											_actionDestinationItemName =
												sourceSPFeatureDef.TryGeFeatureDisplayname(feature);
											_actionSourceItemName = "";
											_actionDestinationBaseURL = destinationWeb.WebUrl;
											_actionDestination = destinationWeb.WebUrl;
											_actionResult = (int) TaskRunner.MigrationState.Completed;
											_actionStatus = Constants.MigratedWebFeatureMessage;
											_actionRemarks = "";
											TrackImportProcess();
										}
										else if ((returnError != null) && (returnError != string.Empty))
										{
											_actionSource = sourceWeb.WebUrl;
											_actionSourceBaseURL = sourceWeb.WebUrl;
											_actionDestinationItemName =
												sourceSPFeatureDef.TryGeFeatureDisplayname(feature);
											_actionSourceItemName = "";
											_actionDestinationBaseURL = destinationWeb.WebUrl;
											_actionDestination = destinationWeb.WebUrl;
											_actionResult = (int) TaskRunner.MigrationState.Failure;
											_actionStatus = Constants.FailedSiteCollectionFeatureMessage;
											returnError = returnError.Replace("the following error",
												"the following error : " + _actionDestinationItemName + " -");
											_actionRemarks = returnError;
											TrackImportProcess();
											ErrorLog.ActiveErrorLogWriter.WriteToLog(
												Constants.ExportingAssemblyConstants,
												Constants.JobCategory, Constants.ErrorWhileMigratingFeatureMessage,
												returnError, _actionDestinationItemName);
											if (_taskSettings != null)
											{
												if (!_taskSettings.ExcludeManager.ContainsKey(feature))
												{
													result = false;
												}
											}
										}
									}
									else
									{
										ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
											Constants.JobCategory,
											Constants.FeatureAlreadyActivatedWhileMigratingWebFeatureMessage);
									}
								}
							}
						}
						else
						{
							ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
								Constants.JobCategory, Constants.NoNeedForActivatingSiteCollectionFeatureMessage);
						}
					}
					catch (Exception ex)
					{
						// Any exception thrown in the feature stage, such as a bad GUID or a
						// failed remote call, stops the rest of that stage. It is recorded as one
						// Failure row for the whole web, with the exception message as the remark
						// and an empty item name.
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
							Constants.JobCategory, Constants.ErrorWhileMigratingSWebCollectionFeatureMessage,
							ex.Message);
						_actionSource = sourceWeb.WebUrl;
						_actionSourceBaseURL = sourceWeb.WebUrl;
						_actionDestinationItemName = "";
						_actionSourceItemName = "";
						_actionDestinationBaseURL = destinationWeb.WebUrl;
						_actionDestination = destinationWeb.WebUrl;
						_actionResult = (int) TaskRunner.MigrationState.Failure;
						_actionStatus = Constants.FailedSiteCollectionFeatureMessage;
						_actionRemarks = ex.Message;
						TrackImportProcess();
					}

					#endregion
				}

				// Migrating root page webparts
				#region Migrating Root Web Page

				try
				{
					// Documents linked from the source start page are copied only when
					// MigrateRootDocuments is set. Each file is handled on its own, so one failure
					// does not stop the others.
					if (_taskSettings.WebPageOption.MigrateRootDocuments)
					{
						if (sourceWeb != null)
						{
							var rootPage = sourceWeb.StartPageUrl;

							// The parser reads the start page URL and returns file names. Each
							// name is later combined with the source web URL to form the file's
							// address.
							var parser = new ParseHTML();
							var webpartDoc = parser.doParsing(rootPage);

							foreach (var fileName in webpartDoc)
							{
								var fileData = new FileData();
								#region read value
								try
								{
                                    // The file URL is built from the source web URL, trimmed and
                                    // stripped of trailing separator characters, then the
                                    // separator constant, then the file name. This avoids a
                                    // doubled separator when WebUrl ends with one.
                                    using (Stream readStream = fileData.ReadFile(String.Concat(sourceWeb.WebUrl.Trim().TrimEnd(XPlicaConstants.UrlSepratorCharacterArray), XPlicaConstants.UrlSeparatorCharacter,
                                        fileName), fileName, sourceWeb))
                                    {
                                        #region copy file
                                        // The copy reads from the stream opened above. The stream
                                        // is disposed when the using block ends, after the webpart
                                        // bookkeeping and the report row.
                                        destinationWeb.CopyFilesByUsingStream(sourceWeb, fileName, readStream);
                                        #endregion
                                        #region Webpart
                                        // Only .aspx files other than the default file name are
                                        // recorded for later webpart work; other files are copied
                                        // and reported only.
                                        if (fileName.EndsWith(XPlicaConstants.AspNetExtension,
                                            StringComparison.InvariantCultureIgnoreCase)
                                            && !(String.Equals(fileName.ToString(),
                                                XPlicaConstants.DefaultFileName,
                                                StringComparison.InvariantCultureIgnoreCase)))
                                        {
                                            #region Webpart
                                            // Root page entries are grouped by source page URL and
                                            // target web. A matching manager gets the new file
                                            // detail appended; otherwise a new manager is created
                                            // and added.
                                            var filteredCollection =
                                                from WebPartManager mgr in _rootPageWebparts
                                                where String.Equals(mgr.SourceURl,
                                                    String.Concat(sourceWeb.WebUrl.Trim().TrimEnd(XPlicaConstants.UrlSepratorCharacterArray), XPlicaConstants.UrlSeparatorCharacter,
                                                        fileName),
                                                    StringComparison.InvariantCultureIgnoreCase) &&
                                                      String.Equals(mgr.TargetList.WebUrl,
                                                          _destinationList.WebUrl,
                                                          StringComparison.InvariantCultureIgnoreCase)
                                                select mgr;
                                            var fileWebPart = new FileWebParts();
                                            fileWebPart.SourceFileName = fileName;
                                            fileWebPart.TargetFileName = fileName;

                                            // The query is deferred, so each Count() call runs the
                                            // filter over _rootPageWebparts again.
                                            if (filteredCollection.Count() == 0)
                                            {
                                                var webPartDetail = new WebPartManager();
                                                webPartDetail.SourceURl = String.Concat(sourceWeb.WebUrl.Trim().TrimEnd(XPlicaConstants.UrlSepratorCharacterArray), XPlicaConstants.UrlSeparatorCharacter,
                                                    fileName);
                                                webPartDetail.TargetList = _destinationList;
                                                webPartDetail.FileWebPartDetails.Add(fileWebPart);
                                                _rootPageWebparts.Add(webPartDetail);
                                            }
                                            else if (filteredCollection.Count() > 0)
                                            {
                                                var webPartDetail = new WebPartManager();
                                                webPartDetail = filteredCollection.FirstOrDefault();
                                                webPartDetail.FileWebPartDetails.Add(fileWebPart);
                                            }
                                            #endregion
                                        }
                                        #endregion
                                        // A successful copy writes a Success row whose source and
                                        // destination are the file URLs built the same way on each
                                        // web.
                                        _actionStatus = Constants.SuccessWhileMigratingRootDocumentMessage;
                                        _actionRemarks = "";
                                        _actionSourceItemName = fileName;
                                        _actionDestinationItemName = fileName;
                                        _actionResult = (int) TaskRunner.MigrationState.Success;
                                        _actionSource = String.Concat(sourceWeb.WebUrl.Trim().TrimEnd(XPlicaConstants.UrlSepratorCharacterArray), XPlicaConstants.UrlSeparatorCharacter,
                                            fileName);
                                        _actionDestination =
                                            String.Concat(destinationWeb.WebUrl.Trim().TrimEnd(XPlicaConstants.UrlSepratorCharacterArray), XPlicaConstants.UrlSeparatorCharacter,
                                                fileName);
                                        TrackImportProcess();
                                    }
								}
								catch (Exception ex)
								{
									// A failed file is both logged and recorded as a Failure row
									// with the exception message, and the loop moves to the next
									// file name.
									ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
										Constants.JobCategory, Constants.FailedWhileMigratingRootDocumentMessage,
										fileName, ex.Message);
									_actionStatus = Constants.FailedMigratingRootDocumentMessage;
									_actionRemarks = ex.Message;
									_actionSourceItemName = fileName;
									_actionDestinationItemName = fileName;
									_actionResult = (int) TaskRunner.MigrationState.Failure;
									_actionSource = String.Concat(sourceWeb.WebUrl.Trim().TrimEnd(XPlicaConstants.UrlSepratorCharacterArray), XPlicaConstants.UrlSeparatorCharacter,
										fileName);
									_actionDestination = String.Concat(destinationWeb.WebUrl.Trim().TrimEnd(XPlicaConstants.UrlSepratorCharacterArray), XPlicaConstants.UrlSeparatorCharacter, fileName);
									TrackImportProcess();
								}

								#endregion
							}
						}
					}
				}
				catch (Exception ex)
				{
					// Only exceptions thrown outside the per-file try reach this catch, such as a
					// parse failure. They end the root document stage with a log entry and no
					// report row.
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants, Constants.JobCategory,
						Constants.FailedMigratingRootDocumentMessage, ex.Message);
				}

				#endregion

				// A failed, non-excluded feature activation stops the export here. Root documents
				// have been copied by then, but lists, permissions and webparts have not.
				if (!result)
					return;

				#region Enumerates Lookup Lists

				if (!CanProceed)
					return;

				if (destinationWeb != null)
				{
					// Templates of both webs are cached in fields before permissions and lists are
					// handled, so those steps can compare source and target templates without
					// fetching them again.
					_targetWebTemplates = destinationWeb.GetWebTemplates();
					_targetListTemplates = destinationWeb.GetListTemplates();
				}

				if (sourceWeb != null)
				{
					_sourceWebTemplates = sourceWeb.GetWebTemplates();
					_sourceListTemplates = sourceWeb.GetListTemplates();
				}
				// _destinationWeb has to be set before MigrateSitePermissions, which takes no
				// arguments and works from the class fields.
				_destinationWeb = destinationWeb;
				//Migrates Site Permissions
				MigrateSitePermissions();

				if (!CanProceed)
					return;

				//Migrates Lists (Name, Description, Master Page, Default Page Layout, Search Configuration, Categories)
				if (_taskSettings.SiteOptions.ImportList || (_taskSettings.WebPageOption.MasterPageOption == 0) || (_taskSettings.WebPageOption.ThemeOption == 0))
				{
					// List enumeration runs when lists are imported or when the master page or
					// theme option is 0. A Break result ends the whole export for this web,
					// including the webpart and child-web stages.
					if (EnumerateList(sourceWeb, destinationWeb, isWebCreated) == ProcessState.Break)
						return;
				}
				else
				{
					// When lists are not enumerated, permissions are migrated through this branch.
					_destinationWeb = destinationWeb;

					MigrateSitePermissions();
				}
				#endregion
				if (!CanProceed)
					return;

				ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants, Constants.JobCategory,
					Constants.StartingProfilesMappingMessage);

				// Home page and global navigation are set only for sources after MOSS2007 and
				// destinations after SPOnline, and only when HomePageOption is 0.
				if ((sourceWeb.Parent.VersionFamily > SPVersionFamily.MOSS2007) &&
				    (destinationWeb.Parent.VersionFamily > SPVersionFamily.SPOnline) &&
				    (_taskSettings.WebPageOption.HomePageOption == 0))
				{
					SetHomePageAndGlobalNavigation(sourceWeb, destinationWeb);
				}
				//Quick Launch
				if ((sourceWeb != null) && (destinationWeb != null) && (sourceWeb.Parent.VersionFamily > SPVersionFamily.MOSS2007 &&
				    destinationWeb.Parent.VersionFamily > SPVersionFamily.SPOnline))
				{
					// Quick launch is applied under the same version rule as the home page but
					// without the option check. It uses the destination request manager and the
					// nodes stored earlier under the destination URL.
					SetQuickLaunchNavigation(destinationWeb.RequestManager, sourceWeb, destinationWeb);
				}
				// All four webpart stages depend on webpart option 0. Each of them also has its
				// own Migrate setting, checked separately.
				if (_taskSettings.Webparts.option == 0)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants, Constants.JobCategory,
						Constants.MigratingListViewWebpartsInListViewPagesMessage);

					//Migrates webpart that are part of the List View Pages (LVWP)
					if (_taskSettings.Webparts.listViewWebparts == WebpartOptions.Migrate)
					{
						try
						{
							ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
								Constants.JobCategory, Constants.MigratingListViewWebPartsMessage);
							_actionName = Constants.MigratingListViewWebPartsMessage;
							UpdateRunnerUI(Constants.MigratingListViewWebPartsMessage, _index,
								UIUpdateState.Migration);
							// _webPartDetails holds the list view pages found during list
							// enumeration, each with a source list, target list and page URLs.
							if (_webPartDetails != null)
							{
								foreach (var webpartDetail in _webPartDetails)
								{
									try
									{
										//ignore the rootWeb Document
										if (String.Equals(webpartDetail.SourceURl,String.Concat(sourceWeb.WebUrl,"/Default.aspx"),StringComparison.InvariantCultureIgnoreCase))
											continue;

										// The page is read as an XML node tree. Web parts are
										// imported only when the node has more than one child, so
										// a page whose tree has one child or none is skipped
										// without a report row.
										var node = webpartDetail.SourceList.GetFileXmlNode(webpartDetail.SourceURl);//this is the page url
										_actionName = webpartDetail.SourceList.ListName + "'s Pages";
										_actionSource = webpartDetail.SourceURl;
										_actionDestination = webpartDetail.TargetUrl;
										UpdateRunnerUI(webpartDetail.SourceList.ListName + "'s Pages", _index,
											UIUpdateState.Migration);
										if (node.HasChildNodes && (node.ChildNodes.Count > 1))
										{
											var destinationWebParts = new List<ImportResult>();
											var destinationPageUrl = string.Empty;
											destinationPageUrl = webpartDetail.TargetUrl.Replace(
												webpartDetail.TargetList.ParentListWeb.WebUrl, "");
											ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants, Constants.JobCategory,
													Constants.DestinationPage, destinationPageUrl);

											var importStatus= new List<string>();
									
											string outputUrl = string.Empty;
											// With Retain, an empty return from FileCheckIn is
											// treated as a successful check-in. Any other return
											// value is kept as a URL in the status text.
											if (_taskSettings.Webparts.webPartAction == ExistingWebpartSettings.Retain)
											{
												// check is destination page is checkedout by admin if yes checkined the page
												outputUrl = destinationWeb.FileCheckIn(destinationPageUrl);
												if (string.IsNullOrEmpty(outputUrl))
													importStatus.Add(
														Constants.FileSucessfullyCheckedInMessage);
												else
													importStatus.Add(Constants.FileCheckedInURLMessage +
													                 outputUrl);
											}
											else if (_taskSettings.Webparts.webPartAction ==
											         ExistingWebpartSettings.Replace)
											{
												if (string.IsNullOrEmpty(outputUrl))
													importStatus.Add(
														Constants.FileSucessfullyCheckedInMessage);
												else
													importStatus.Add(Constants.FileCheckedInURLMessage +
													                 outputUrl);
												ErrorLog.ActiveErrorLogWriter.WriteToLog(
													Constants.ExportingAssemblyConstants, Constants.JobCategory,
													Constants.ListPropertyParameter);

											}
											// importResult holds error messages. The out list of
											// imported web parts is not used further in this
											// stage.
											var importResult = webpartDetail.TargetList.ModifyWebPartProperties(
												webpartDetail.SourceList.ParentListWeb, destinationWeb,
												webpartDetail.SourceURl, webpartDetail.TargetUrl, node,
												out destinationWebParts);

											// Errors take priority: when importResult has entries,
											// the row is a Failure whose remark lists every
											// message on its own line, and importStatus is not
											// reported.
											if (importResult != null && importResult.Count() > 0)
											{
												_actionResult = (int) TaskRunner.MigrationState.Failure;
												_actionSourceBaseURL = webpartDetail.SourceList.WebUrl;
												_actionDestinationBaseURL = webpartDetail.TargetList.WebUrl;
												_actionSource = webpartDetail.SourceURl;
												_actionDestination = webpartDetail.TargetUrl;
												_actionSourceItemName = "";
												_actionDestinationItemName = "";
												_actionSourceFileVersion = Constants.NotApplicableMessage;
												_actionDestinationFileVersion = Constants.NotApplicableMessage;
												_actionFileSize = Constants.NotApplicableMessage;
												_actionStatus = Constants.ErrorWebPartMigrationMessage;
												var statusBuilder = new StringBuilder();
												foreach (string message in importResult)
												{
													statusBuilder.Append(message);
													statusBuilder.AppendLine();
												}
												_actionRemarks = statusBuilder.ToString();
												TrackImportProcess();
											}
											else if (importStatus != null && importStatus.Count() > 0)
											{
												// Status messages are joined with a line break after
												// each one, so the success test below only checks
												// the first message.
												var statusBuilder = new StringBuilder();
												foreach (var message in importStatus)
												{
													statusBuilder.Append(message);
													statusBuilder.AppendLine();
												}
												// For example, statuses [checked-in message, "X"]
												// give text that starts with the checked-in message.
												// The row becomes Success with that message removed
												// from the remark, an empty status and an Undefined
												// status index. Replace removes every occurrence,
												// not only the first.
												var successResult = false;
												var importStatusString = statusBuilder.ToString();
												if (
													importStatusString.StartsWith(
														Constants.FileSucessfullyCheckedInMessage,
														StringComparison.InvariantCultureIgnoreCase))
												{
													successResult = true;
												}
												// Both branches record Success. They differ only in
												// whether the text goes to the remark or to the
												// status column.
												if (successResult)
												{
													_actionResult = (int) TaskRunner.MigrationState.Success;
													_actionRemarks =
														statusBuilder.ToString()
															.Replace(Constants.FileSucessfullyCheckedInMessage,
																"");
													_actionStatus = "";
													_actionStatusIndex = (int) UIUpdateState.Undefined;
												}
												else
												{
													_actionResult = (int) TaskRunner.MigrationState.Success;
													_actionStatus = statusBuilder.ToString();
													_actionRemarks = "";
												}
												_actionSourceBaseURL = webpartDetail.SourceList.WebUrl;
												_actionDestinationBaseURL = webpartDetail.TargetList.WebUrl;
												_actionSource = webpartDetail.SourceURl;
												_actionDestination = webpartDetail.TargetUrl;
												_actionSourceItemName = "";
												_actionDestinationItemName = "";
												_actionSourceFileVersion = Constants.NotApplicableMessage;
												_actionDestinationFileVersion = Constants.NotApplicableMessage;
												_actionFileSize = Constants.NotApplicableMessage;
												TrackImportProcess();
											}
											ErrorLog.ActiveErrorLogWriter.WriteToLog(
												Constants.ExportingAssemblyConstants, Constants.JobCategory,
												Constants.SuccessMigratingWebpartMessage);


											try
											{
												// Link rewriting needs an updater that can update
												// system metadata. Without one, the page is left
												// with its imported links.
												if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
												{
													string sourceWebAppUrl = string.Empty;
													var webappurilist = new Uri(webpartDetail.SourceList.ParentListWeb.WebUrl);
													sourceWebAppUrl = webappurilist.LocalPath;
													if (string.IsNullOrEmpty(sourceWebAppUrl.Trim()))
													{
														sourceWebAppUrl = XPlicaConstants.UrlSeparatorCharacter;
													}
													if (sourceWebAppUrl != null && sourceWebAppUrl != string.Empty)
													{
														try
														{
															// Links that use the source web path are rewritten
															// against the target page URL. A failure here is
															// logged and does not affect the report row already
															// written.
															_x64updater.ReplaceLinks(sourceWebAppUrl,
																webpartDetail.TargetUrl);
															ErrorLog.ActiveErrorLogWriter.WriteToLog(
																Constants.ExportingAssemblyConstants,
																Constants.JobCategory,
																Constants.SuccessMigratingWebpartMessage,
																Constants.LinkUpdated);
														}
														catch (Exception ex)
														{
															ErrorLog.ActiveErrorLogWriter.WriteToLog(
																Constants.AssemblyName,
																Constants.ErrorWhileUpdatingLinksMessage, ex.Message);
														}
													}
												}
											}
											catch (Exception ex)
											{
												ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssemblyName,
													Constants.ErrorWhileGettingLinksMessage, ex.Message);
											}
										}
									}
									catch (Exception ex)
									{
										// A failure on one page is logged with both page URLs and
										// the loop moves to the next webpart detail. No report row
										// is written for it.
										ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssemblyName,
											Constants.ErrorWebpartMigrationMessage , ex.Message,webpartDetail.SourceURl, webpartDetail.TargetUrl);
									}
								}
							}
							else
							{
								ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssemblyName, Constants.ARConstants,
									Constants.NoListViewWebpartsFoundMessage);
							}
						}
						catch (Exception ex)
						{
							ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
								Constants.ErrorLogEntryWhileExportingListViewWebpartsStepMessage, ex.Message);
						}
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
							Constants.JobCategory,
							Constants.CompletedListViewWebpartsInListViewPagesProcessStepMessage);
					}
					//Form WebParts - Appending to the existing destination list form webparts.
					if (_taskSettings.Webparts.formWebparts == WebpartOptions.Migrate)
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
							Constants.JobCategory, Constants.MigratingFormWebPartsMessage);
						_actionName = Constants.MigratingFormWebPartsMessage;
						UpdateRunnerUI(Constants.MigratingFormWebPartsMessage, _index, UIUpdateState.Migration);
						_actionName = Constants.MigratingFormWebPartsMessage;
						UpdateRunnerUI(Constants.MigratingFormWebPartsMessage, _index, UIUpdateState.Migration);
						// _formPageWebparts holds one entry per list whose form pages need web
						// parts appended to the destination forms.
						foreach (var webpartDetail in _formPageWebparts)
						{
							try
							{
							_actionSource = webpartDetail.SourceList.WebUrl;
							_actionDestination = webpartDetail.TargetList.WebUrl;
							UpdateRunnerUI(Constants.MigratingFormWebPartsMessage, _index, UIUpdateState.Migration);
							webpartDetail.TargetList.ParentListWeb.RequestManager.ExecuteLayoutModeOnly(true);

							// Form URLs are collected per content type for both lists. A source
							// form is handled only when the target list has the same key.
							var sourceFormPageUrl = webpartDetail.SourceList.RetrieveFormUrlsByContentType();
							var targetFormPageUrl = webpartDetail.TargetList.RetrieveFormUrlsByContentType();

							foreach (string formKey in sourceFormPageUrl)
							{
								try
								{
								// Form URLs are built as list WebUrl + "/" + key on each side, so
								// the source and target forms share the same relative key.
								var formSourceUrl = webpartDetail.SourceList.WebUrl + "/" + formKey;
								if (targetFormPageUrl.Contains(formKey))
								{
									var formTargetUrl = webpartDetail.TargetList.WebUrl + "/" +
									                    formKey;
									_actionSource = formSourceUrl;
									_actionDestination = formTargetUrl;
									UpdateRunnerUI(Constants.MigratingFormWebPartsMessage, _index,
										UIUpdateState.Migration);
									var node = webpartDetail.SourceList.GetFileXmlNode(formSourceUrl);

									// As with list view pages, forms whose node tree has one child
									// or none are skipped.
									if (node != null && node.HasChildNodes && node.ChildNodes.Count > 1)
									{
										ErrorLog.ActiveErrorLogWriter.WriteToLog(
											Constants.ExportingAssemblyConstants, Constants.JobCategory,
											Constants.MigratingFormWebPartsMessage);
										// The relative path here is derived from the detail's
										// TargetUrl, not from the form URL, and is used only in
										// the log entry.
										var destinationPageUrl = webpartDetail.TargetUrl.Replace(
											webpartDetail.TargetList.ParentListWeb.WebUrl, "");
										ErrorLog.ActiveErrorLogWriter.WriteToLog(
											Constants.ExportingAssemblyConstants, Constants.JobCategory,
											Constants.DestinationPage, destinationPageUrl);

										var destinationWebParts = new List<ImportResult>();

										// Source and target parent webs are passed here. The list
										// view stage passes the destination web passed to this
										// method instead.
										var importResult =
											webpartDetail.TargetList.ModifyWebPartProperties(
												webpartDetail.SourceList.ParentListWeb,
												webpartDetail.TargetList.ParentListWeb,
												formSourceUrl, formTargetUrl, node,
												out destinationWebParts);
										// Only failures produce a report row in the form stage.
										// Success is logged but not tracked.
										if (importResult != null && importResult.Count() > 0)
										{
											_actionResult = (int) TaskRunner.MigrationState.Failure;
											_actionSourceBaseURL = webpartDetail.SourceList.WebUrl;
											_actionDestinationBaseURL = webpartDetail.TargetList.WebUrl;
											_actionSource = formSourceUrl;
											_actionDestination = formTargetUrl;
											_actionSourceItemName = "";
											_actionDestinationItemName = "";
											_actionSourceFileVersion = Constants.NotApplicableMessage;
											_actionDestinationFileVersion = Constants.NotApplicableMessage;
											_actionFileSize = Constants.NotApplicableMessage;
											_actionStatus = Constants.ErrorWebPartMigrationMessage;
											var statusBuilder = new StringBuilder();
											foreach (string message in importResult)
											{
												statusBuilder.Append(message);
												statusBuilder.AppendLine();
											}
											_actionRemarks = statusBuilder.ToString();
											TrackImportProcess();
										}
										ErrorLog.ActiveErrorLogWriter.WriteToLog(
											Constants.ExportingAssemblyConstants, Constants.JobCategory,
											Constants.SuccessMigratingWebpartMessage);
										try
										{
											// Form links are rewritten from the source web's local
											// path to the target form URL, under the same updater
											// condition as the list view stage.
											if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
											{
												var sourceWebAppUrl = string.Empty;
												var webappurilist = new Uri(webpartDetail.SourceList.ParentListWeb.WebUrl);
												sourceWebAppUrl = webappurilist.LocalPath;
												if (string.IsNullOrEmpty(sourceWebAppUrl.Trim()))
												{
													sourceWebAppUrl = XPlicaConstants.UrlSeparatorCharacter;
												}
												if (sourceWebAppUrl != null && sourceWebAppUrl != string.Empty)
												{
													try
													{
														_x64updater.ReplaceLinks(sourceWebAppUrl, formTargetUrl);
														ErrorLog.ActiveErrorLogWriter.WriteToLog(
															Constants.ExportingAssemblyConstants,
															Constants.JobCategory,
															Constants.FormWebPartLinksUpdatedMessage);
													} catch (Exception ex)
													{
														ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssemblyName,
														Constants.ErrorWhileUpdatingLinksMessage, ex.Message);
													}
												}
											}
										}
										catch (Exception ex)
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssemblyName,
													Constants.ErrorWhileUpdatingLinksMessage, ex.Message);
										}
									}
								}
								}
								catch (Exception ex)
								{
									// A failed form key is logged with both form URLs and the loop
									// continues with the next key of the same list.
									ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssemblyName,
										Constants.ErrorWebpartMigrationMessage, ex.Message, webpartDetail.SourceList.WebUrl + "/" + formKey, webpartDetail.TargetList.WebUrl + "/" + formKey);
								}
							}
							}
							catch (Exception ex)
							{
								// An exception outside the per-key loop, such as while reading the
								// form URLs, skips the rest of that list's forms and moves to the
								// next list.
								ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssemblyName,
									Constants.ErrorWebpartMigrationMessage, ex.Message, webpartDetail.SourceURl, webpartDetail.TargetUrl);
							}
						}
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
							Constants.JobCategory,
							Constants.CompletedMigratingXSLTListViewWebpartsInListViewPagesMessage);
					}

					//Landing Page - Migrating the web pages which are assigned as the landing page of the list.
					if (_taskSettings.Webparts.landingPage == WebpartOptions.Migrate &&
					    !String.Equals(_destinationWeb.GetWelcomePageUrl(), XPlicaConstants.NotApplicableMessage,
						    StringComparison.InvariantCultureIgnoreCase))
					{
						// The landing page stage runs only when the destination's welcome page URL
						// is not the not-applicable marker. It works on the web's default or home
						// file rather than on the lists collected above.
						try
						{
							ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
								Constants.JobCategory, Constants.MigratingLandingPageWebpartsMessage);
							var destinationWebParts = new List<ImportResult>();
							List<string> importStatus;
							List<string> importResult;
							try
							{
								// Only UI state is set here. A failure is logged and the stage
								// continues.
								_actionName = "Home Page";
								_actionSource = sourceWeb.WebUrl + XPlicaConstants.DefaultFileName;
								_actionDestination = destinationWeb.WebUrl + XPlicaConstants.DefaultFileName;
								UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
							}
							catch (Exception ex)
							{
								ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssemblyName,
									Constants.ErrorWhileMigratingLandingPageWebpartMessage, ex.Message);
							}
							// Both lists start empty, so when no file pair matches below, nothing
							// is reported for the landing page and the stage goes straight to link
							// rewriting.
							importStatus = new List<string>();
							importResult = new List<string>();

							// File pairs are tried in order: default on both sides, then home on
							// both sides, then default on the source with home on the destination.
							// The first pair present on both webs is used.
							if (destinationWeb.ExistFile(XPlicaConstants.DefaultFileName) &&
							    sourceWeb.ExistFile(XPlicaConstants.DefaultFileName))
							{
								// The page URLs are built as web URL + file name constant, and the
								// action URLs set after the call use the same strings.
								importResult = destinationWeb.ModifyPageWebParts(sourceWeb,
									sourceWeb.WebUrl + XPlicaConstants.DefaultFileName,
									destinationWeb.WebUrl + XPlicaConstants.DefaultFileName, 0,
									out destinationWebParts, out importStatus);
								_actionSource = sourceWeb.WebUrl + XPlicaConstants.DefaultFileName;
								_actionDestination = destinationWeb.WebUrl + XPlicaConstants.DefaultFileName;
							}
							else if (destinationWeb.ExistFile(XPlicaConstants.HomeFileName) &&
							         sourceWeb.ExistFile(XPlicaConstants.HomeFileName))
							{
								importResult = destinationWeb.ModifyPageWebParts(sourceWeb,
									sourceWeb.WebUrl + XPlicaConstants.HomeFileName,
									destinationWeb.WebUrl + XPlicaConstants.HomeFileName, 0,
									out destinationWebParts, out importStatus);
								_actionSource = sourceWeb.WebUrl + XPlicaConstants.HomeFileName;
								_actionDestination = destinationWeb.WebUrl + XPlicaConstants.HomeFileName;
							}
							else if (destinationWeb.ExistFile(XPlicaConstants.HomeFileName) &&
							         sourceWeb.ExistFile(XPlicaConstants.DefaultFileName))
							{
								importResult = destinationWeb.ModifyPageWebParts(sourceWeb,
									sourceWeb.WebUrl + XPlicaConstants.DefaultFileName,
									destinationWeb.WebUrl + XPlicaConstants.HomeFileName, 0,
									out destinationWebParts, out importStatus);
								_actionSource = sourceWeb.WebUrl + XPlicaConstants.DefaultFileName;
								_actionDestination = destinationWeb.WebUrl + XPlicaConstants.HomeFileName;
							}

							// Reporting follows the same rules as list view pages: any error
							// message makes a Failure row, otherwise the status text decides which
							// column gets the message.
							if (importResult != null && importResult.Count() > 0)
							{
								_actionResult = (int) TaskRunner.MigrationState.Failure;
								_actionSourceBaseURL = sourceWeb.WebUrl;
								_actionDestinationBaseURL = destinationWeb.WebUrl;
								_actionSourceItemName = "";
								_actionDestinationItemName = "";
								_actionSourceFileVersion = Constants.NotApplicableMessage;
								_actionDestinationFileVersion = Constants.NotApplicableMessage;
								_actionFileSize = Constants.NotApplicableMessage;
								_actionStatus = Constants.ErrorWebPartMigrationMessage;
								var statusBuilder = new StringBuilder();
								foreach (string message in importResult)
								{
									statusBuilder.Append(message);
									statusBuilder.AppendLine();
								}
								_actionRemarks = statusBuilder.ToString();
								TrackImportProcess();
							}
							else if (importStatus != null && importStatus.Count() > 0)
							{
								var statusBuilder = new StringBuilder();
								foreach (string message in importStatus)
								{
									statusBuilder.Append(message);
									statusBuilder.AppendLine();
								}
								var successResult = false;
								var importStatusString = statusBuilder.ToString();
								if (
									importStatusString.StartsWith(
										Constants.FileSucessfullyCheckedInMessage,
										StringComparison.InvariantCultureIgnoreCase))
								{
									successResult = true;
								}
								if (successResult)
								{
									_actionResult = (int) TaskRunner.MigrationState.Success;
									_actionRemarks =
										statusBuilder.ToString()
											.Replace(Constants.FileSucessfullyCheckedInMessage, "");
									_actionStatus = "";
									_actionStatusIndex = (int) UIUpdateState.Undefined;
								}
								else
								{
									_actionResult = (int) TaskRunner.MigrationState.Success;
									_actionStatus = statusBuilder.ToString();
									_actionRemarks = "";
								}
								_actionSourceBaseURL = sourceWeb.WebUrl;
								_actionDestinationBaseURL = destinationWeb.WebUrl;
								_actionSourceItemName = "";
								_actionDestinationItemName = "";
								_actionSourceFileVersion = Constants.NotApplicableMessage;
								_actionDestinationFileVersion = Constants.NotApplicableMessage;
								_actionFileSize = Constants.NotApplicableMessage;
								TrackImportProcess();
							}

							try
							{
								if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
								{
									var sourceWebAppUrl = string.Empty;
									// The link rewrite target is always the destination web URL +
									// default file name, even when the home file pair was the one
									// migrated.
									var webappurilist = new Uri(sourceWeb.WebUrl);
									sourceWebAppUrl = webappurilist.LocalPath;
									if (string.IsNullOrEmpty(sourceWebAppUrl.Trim()))
									{
										sourceWebAppUrl = XPlicaConstants.UrlSeparatorCharacter;
									}
									if (sourceWebAppUrl != null && sourceWebAppUrl != string.Empty)
									{
										try
										{
											_x64updater.ReplaceLinks(sourceWebAppUrl,
												destinationWeb.WebUrl + XPlicaConstants.DefaultFileName);
											ErrorLog.ActiveErrorLogWriter.WriteToLog(
												Constants.ExportingAssemblyConstants,
												Constants.SuccessMigratingWebpartMessage, Constants.LinkUpdated);
										}
										catch (Exception ex)
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssemblyName,
												Constants.ErrorWhileUpdatingLinksMessage, ex.Message);
										}
									}
								}
							}
							catch (Exception ex)
							{
								ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssemblyName,
									Constants.ErrorWhileUpdatingLinksMessage, ex.Message);
							}
						}
						catch (Exception ex)
						{
							ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
								Constants.ErrorWhileMigratingLandingPageWebpartMessage,
								ex.Message);
						}

						ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
							Constants.JobCategory,
							Constants.CompletedLandingPageWebpartsInListViewPagesMessage);
					}

					//Page Webparts
					if (_taskSettings.Webparts.pageWebparts == WebpartOptions.Migrate)
					{
						// _filePageWebparts holds, per list, the pages stored in document
						// libraries together with the file details captured when they were copied.
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
							Constants.JobCategory, Constants.MigratingAllPagesWebpartsMessage);
						// Migrates page existing in the document library.
                        foreach (var webpartDetail in _filePageWebparts)
                        {
                            foreach (var fileWebPart in webpartDetail.FileWebPartDetails)
                            {
                                try
                                {
                                    // Each file is looked up by name and by its parent folder URL
                                    // + separator + name, on the source list and on the target
                                    // list.
                                    var sourceFile = webpartDetail.SourceList.GetFileByContentType(
                                        fileWebPart.SourceFileName, String.Concat(fileWebPart.SourceParentFolderUrl, XPlicaConstants.UrlSeparatorCharacter, fileWebPart.SourceFileName), true);
                                    var destFile = webpartDetail.TargetList.GetFileByContentType(
                                        fileWebPart.TargetFileName, String.Concat(fileWebPart.TargetParentFolderUrl, XPlicaConstants.UrlSeparatorCharacter, fileWebPart.TargetFileName), true);

                                    // Populating the workflow information in global variables.
                                    _sourceList = webpartDetail.SourceList;
                                    // These fields are copied from the stored file detail before
                                    // the web part import, so PersistSystemData and the
                                    // publish-state handling below see this file's approval,
                                    // check-in and timestamp values.
                                    _destinationList = webpartDetail.TargetList;
                                    _contentApprovalStatus = fileWebPart.ContentApprovalStatus;
                                    _contentApprovalStatusComment = fileWebPart.ContentApprovalStatusComment;
                                    _fileCheckInComment = fileWebPart.FileCheckInComment;
                                    _fileCreatedById = fileWebPart.FileCreatedById;
                                    _fileModifiedById = fileWebPart.FileModifiedById;
                                    _fileTimeCreated = fileWebPart.FileTimeCreated;
                                    _fileTimeCreatedUtc = fileWebPart.FileTimeCreatedUtc;
                                    _fileTimeLastModified = fileWebPart.FileTimeLastModified;
                                    _fileTimeLastModifiedUtc = fileWebPart.FileTimeLastModifiedUtc;
                                    _isFilePublishNeeded = fileWebPart.IsFilePublishNeeded;
                                    // Web parts are imported only when the source file was found
                                    // and has an XML node. Link rewriting, check-in and metadata
                                    // persistence run for every file.
                                    if (sourceFile != null &&
                                        sourceFile.HasFileXmlNode())
                                    {
                                        //Whether list asset datetime fields inheritance breaked
                                        bool breakListAssetDatetimeFieldsInheritance =
                                                                     sourceFile.IsListAssetDatetimeFieldsInheritanceBroken();
                                        // The date-fields value stays empty unless the destination
                                        // is after SPOnline, the source file's inheritance for
                                        // those fields is broken, and the property exists with a
                                        // non-null value.
                                        string listAssetDatetimeFieldsValue = String.Empty;
                                        //Check whether list asset datetime fields inheritance breaked and only for the MOSS version higher than 2007
                                        if (
                                            (webpartDetail.TargetList.ParentListWeb.RequestManager.
                                                                            VersionFamily > SPVersionFamily.SPOnline) &&
                                            breakListAssetDatetimeFieldsInheritance && sourceFile.ContentTypeProperties.ContainsKey(Constants.ListAssetDatetimeFields) &&
                                            (sourceFile.ContentTypeProperties[Constants.ListAssetDatetimeFields] != null))
                                        {
                                            listAssetDatetimeFieldsValue =
                                                sourceFile.ContentTypeProperties[Constants.ListAssetDatetimeFields].ToString();
                                        }
                                        #region Changes
                                        var webpartsImportResults = new List<ImportResult>();
                                        var importStatus = new List<string>();
                                        _actionName = Constants.MigratingAllPagesWebpartsMessage;
                                        UpdateRunnerUI(Constants.MigratingWebPartsMessage,
                                            _index, UIUpdateState.Migration);
                                        //Migrates Webparts
                                        ExistingWebpartSettings actionFlag = _taskSettings.Webparts.webPartAction;
                                        // The captured date-fields value is passed by ref, so the
                                        // import can change it before it is written back below.
                                        // The action flag is the integer value of the configured
                                        // webPartAction.
                                        var importErrors = destFile.ModifyWebPartProperties(sourceFile,
                                            out webpartsImportResults, ref listAssetDatetimeFieldsValue,
                                            (int)actionFlag, out importStatus);

                                        // If the destination web version is greater than 2007 and content type inheritance is broken, re-set list asset values
                                        if (webpartDetail.TargetList.ParentListWeb.RequestManager.
                                                                VersionFamily > SPVersionFamily.SPOnline &&
                                            breakListAssetDatetimeFieldsInheritance)
                                        {
                                            //Save the file with updated values
                                            using (var destinationClientContext = _destinationRequestManager.CreateContext(webpartDetail.TargetList.ParentListWeb.WebUrl))
                                            {
                                                // A separate client context is opened for the target
                                                // web to read the list's versioning settings and to
                                                // write the date-fields value onto the file's list
                                                // item.
                                                destinationClientContext.Load(destinationClientContext.Web);
                                                var destinationList =
                                                destinationClientContext.Web.Lists.GetById(webpartDetail.TargetList.ListId);
                                                destinationClientContext.Load(destinationList);
                                                destinationClientContext.ExecuteQuery();
                                                // The original settings are kept in locals so the
                                                // finally block can put them back after the item
                                                // update.
                                                bool enableVersioning = false;
                                                bool enableMinorVersions = false;
                                                enableVersioning = destinationList.EnableVersioning;
                                                enableMinorVersions = destinationList.EnableMinorVersions;

                                                // Versioning is switched off while the date fields
                                                // are written so that the item update does not add a
                                                // version. The original settings are restored in
                                                // finally, also when the write fails.
                                                if (enableVersioning == true || enableMinorVersions == true)
                                                {
                                                    destinationList.EnableVersioning = false;
                                                    destinationList.EnableMinorVersions = false;
                                                    destinationList.Update();
                                                    destinationClientContext.ExecuteQuery();
                                                }
                                                try
                                                {
                                                    // The file is looked up by destFile.FileFullName as
                                                    // a server-relative URL, and its list item is loaded
                                                    // in the same query.
                                                    var file = destinationClientContext.Web.GetFileByServerRelativeUrl(destFile.FileFullName); //FileLeafRef
                                                    destinationClientContext.Load(file);
                                                    destinationClientContext.Load(file.ListItemAllFields);
                                                    destinationClientContext.ExecuteQuery();
                                                    var item = file.ListItemAllFields;
                                                    item[Constants.ListAssetDatetimeFields] = listAssetDatetimeFieldsValue;
                                                    item.Update();
                                                    destinationClientContext.ExecuteQuery();
                                                }
                                                finally
                                                {
                                                    if (enableVersioning == true || enableMinorVersions == true)
                                                    {
                                                        destinationList.EnableVersioning = enableVersioning;
                                                        destinationList.EnableMinorVersions = enableMinorVersions;
                                                        destinationList.Update();
                                                        destinationClientContext.ExecuteQuery();
                                                    }
                                                }
                                            }
                                        }

                                        // Merging webparts migration errors for a particular page, else write the whole status as success
                                        if (importErrors != null && importErrors.Count() > 0)
                                        {
                                            // Import errors produce a Failure row whose remark
                                            // lists every error on its own line. The publish state
                                            // is not changed in this branch.
                                            _actionResult = (int) TaskRunner.MigrationState.Failure;
                                            _actionSource = sourceFile.WebUrl;
                                            _actionDestination = destFile.WebUrl;
                                            _actionSourceBaseURL = sourceFile.ParentListWeb.WebUrl;
                                            _actionDestinationBaseURL = destFile.ParentListWeb.WebUrl;
                                            _actionSourceItemName = fileWebPart.SourceFileName;
                                            _actionDestinationItemName = fileWebPart.TargetFileName;
                                            _actionSourceFileVersion = Constants.NotApplicableMessage;
                                            _actionDestinationFileVersion = Constants.NotApplicableMessage;
                                            _actionFileSize = Constants.NotApplicableMessage;
                                            _actionStatus = Constants.ErrorWebPartMigrationMessage;
                                            var statusBuilder = new StringBuilder();
                                            foreach (string message in importErrors)
                                            {
                                                statusBuilder.Append(message);
                                                statusBuilder.AppendLine();
                                            }
                                            _actionRemarks = statusBuilder.ToString();
                                            TrackImportProcess();
                                        }
                                        else if (importStatus != null && importStatus.Count() > 0)
                                        {
                                            // The status text is handled as in the earlier stages.
                                            // After it, the published state of the destination
                                            // file is brought in line with the source.
                                            var successResult = false;
                                            var statusBuilder = new StringBuilder();
                                            foreach (string message in importStatus)
                                            {
                                                statusBuilder.Append(message);
                                                statusBuilder.AppendLine();
                                            }
                                            successResult = false;
                                            if (
                                                statusBuilder.ToString().StartsWith(
                                                    Constants.FileSucessfullyCheckedInMessage,
                                                    StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                successResult = true;
                                            }
                                            if (successResult)
                                            {
                                                _actionResult = (int) TaskRunner.MigrationState.Success;
                                                _actionRemarks =
                                                    statusBuilder.ToString()
                                                        .Replace(Constants.FileSucessfullyCheckedInMessage, "");
                                                _actionStatus = "";
                                                _actionStatusIndex = (int) UIUpdateState.Undefined;
                                            }
                                            else
                                            {
                                                _actionResult = (int) TaskRunner.MigrationState.Success;
                                                _actionStatus = statusBuilder.ToString();
                                                _actionRemarks = "";
                                            }
                                            var fileStatus = string.Empty;
                                            // When setting the published state fails, the returned
                                            // status is appended to the remark. For example, an
                                            // empty remark becomes "Error while setting page
                                            // status to : Draft" followed by the newline markup.
                                            // The row is still recorded as Success.
                                            if (!destFile.ModifyFilePublishedState(sourceFile, out fileStatus))
                                            {
                                                _actionRemarks = string.IsNullOrEmpty(_actionRemarks.Trim())
                                                    ? "Error while setting page status to : " + fileStatus +
                                                      Constants.NewLineMarkup
                                                    : _actionRemarks + Constants.NewLineMarkup + "Error while setting page status to : " + fileStatus +
                                                      Constants.NewLineMarkup;
                                            }
                                            _actionSource = sourceFile.WebUrl;
                                            _actionDestination = destFile.WebUrl;
                                            _actionSourceBaseURL = sourceFile.ParentListWeb.WebUrl;
                                            _actionDestinationBaseURL = destFile.ParentListWeb.WebUrl;
                                            _actionSourceItemName = fileWebPart.SourceFileName;
                                            _actionDestinationItemName = fileWebPart.TargetFileName;
                                            _actionSourceFileVersion = Constants.NotApplicableMessage;
                                            _actionDestinationFileVersion = Constants.NotApplicableMessage;
                                            _actionFileSize = Constants.NotApplicableMessage;
                                            TrackImportProcess();
                                        }
                                        #endregion End of changes

                                    }
                                    try
                                    {
                                        // Links are rewritten only in files with the aspx
                                        // extension, from the source web's local path to the
                                        // destination file URL.
                                        if (sourceFile.FileExtention.Equals(SPFileExtensions.Aspx, StringComparison.InvariantCultureIgnoreCase))
                                        {

                                            if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
                                            {
                                                string sourcePath = string.Empty;
                                                var uri = new Uri(webpartDetail.SourceList.ParentListWeb.WebUrl);
                                                sourcePath = uri.LocalPath;
                                                if (string.IsNullOrEmpty(sourcePath.Trim()))
                                                {
                                                    sourcePath = XPlicaConstants.UrlSeparatorCharacter;
                                                }
                                                if (sourcePath != null && sourcePath != string.Empty)
                                                {
                                                        try
                                                        { 
                                                        _x64updater.ReplaceLinks(sourcePath, destFile.WebUrl);
                                                        }
                                                        catch (Exception ex)
                                                        {
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssemblyName, Constants.ErrorWhileUpdatingLinksMessage, ex.Message);
                                                        }
                                                }
                                            }
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
                                            Constants.ErrorWhileUpdatingLinksMessage, ex.Message);
                                    }
                                    //Since the recent edit is migration content pertaining to the pages, OOB techniques of checkcin and check out is used.
                                    try
                                    {
                                        ((SPObject) destFile).ResetStatus();
                                        // The status is reset before the check-out test, so the
                                        // decision uses current state. An OverwriteCheckIn with an
                                        // empty comment leaves the page checked in.
                                        if (destFile.IsNeedToCheckOutPage())
                                        {
                                            destFile.CheckInOrCheckOutFile("", CheckInType.OverwriteCheckIn);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssemblyName,
                                            Constants.ErrorWhileCheckingOutFileTheCheckinMessage, ex.Message);
                                    }
                                    try
                                    {
                                        // System metadata such as authors and timestamps is
                                        // written only when the destination file reports that it
                                        // can take file and folder metadata. It uses the fields
                                        // set from the file detail above.
                                        if (destFile.IsAbleToMigrateFileAndFolderMetaData())
                                        {
                                            PersistSystemData(destFile);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AssemblyName,
                                            Constants.ErrorWhileUpdatingFileMetaDataMessage, ex.Message);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Any other failure for this file is logged, and the loop
                                    // moves to the next file detail.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
                                        Constants.ErrorWhileMigratingWebpartMessage, ex.Message);
                                }
                            }
                        }
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
							Constants.JobCategory, Constants.CompletedMigratingAllPagesWebpartsMessage);
					}
				}
				// The webpart collections are emptied once all stages are done, so child webs
				// exported next start without this web's pages.
				_webPartDetails = new List<WebPartManager>();
				_formPageWebparts = new List<WebPartManager>();
				_filePageWebparts = new List<WebPartManager>();
                _rootPageWebparts = new List<WebPartManager>();
                
				// Child webs are handed off only when ImportAllSitesAndSites is set and the export
				// has not been stopped.
				if (_taskSettings.SiteOptions.ImportAllSitesAndSites && CanProceed)
				{
					// Web version 0 - REST still not supported
					if (sourceWeb.LoadWebDetails() != null && sourceWeb.Parent.VersionFamily ==
						SPVersionFamily.MOSS2007)
					{
						// MOSS2007 sources with web details go through the area details request,
						// and the handler receives the loaded details. LoadWebDetails is called
						// again here, separately from the call in the condition.
						var areaExportHandler = new AreaExportHandler(this, sourceWeb.LoadWebDetails(),
							sourceWeb, destinationWeb, isWebCreated);
						sourceWeb.RequestManager.ExecuteRequest(RequestType.LoadAreaDetails, areaExportHandler,
							false, string.Empty);
					}
					else
					{
						// All other sources are handed to WebExportHandler through the web details
						// request, with the same webs and isWebCreated flag.
						var webExportHandler = new WebExportHandler(this, sourceWeb, destinationWeb, isWebCreated);
						sourceWeb.RequestManager.ExecuteRequest(RequestType.LoadWebDetails, webExportHandler, false,
							string.Empty);
					}
				}
			}
			catch (Exception ex)
			{
				// Any exception not handled above ends the export of this web. It is logged with
				// the list-export error message, and no report row is written.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingAssemblyConstants,
					Constants.ErrorWhileExportingListMessage, ex.Message);
			}
		}

		#endregion
	}
}
