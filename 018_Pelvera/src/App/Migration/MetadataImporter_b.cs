/*
 * Migrates one SharePoint list from a source web to a destination web and writes a report entry at
 * each stage. MigrateItem resets the shared per-list fields and resolves the destination list. It
 * then checks versioning, queues and creates missing columns and content types, and associates
 * content types. After that it copies the content and items, then moves alerts, site and list
 * workflows, item permissions and pending item workflows. Each stage hands its outcome to
 * WriteReportEntry through instance fields such as resultCode, resultMessage, resultDetails,
 * canContinue and failureDetails, so those fields must be set before each call. A stage that
 * clears canContinue blocks the content copy, and a destination list created during this call is
 * then deleted.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.Web;
using System.Xml;
using Encryption;
using Logging;
using RemoteObjects;
using SheetReading;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace App.Migration;

public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
{
	/// <summary>
	/// Returns false in three cases: a versioning mismatch that cannot be reconciled, a missing
	/// source list, or a missing destination list. Every other path returns true, including one
	/// where an exception is caught and logged by the outer handler. Complete runs in the finally
	/// block on every path, including the early returns.
	/// </summary>
	private bool MigrateItem(DocumentSetRef list, RemoteObjects.ExportRequest destinationRequest, RemoteObjects.ExportRequest sourceRequest)
	{
		// ResolveDestinationList sets this flag. It is read only when no destination list comes
		// back: in that case a partly made list is deleted by the source title and the list is
		// reported as failed, not skipped.
		bool partiallyCreated = false;
		try
		{
			// Report fields are instance state that WriteReportEntry reads. They are reset here so
			// that the first entries for this list do not carry codes or text from an earlier
			// call.
			sourceList = list;
			currentActivity = Strings.ActivityPreparingList();
			resultCode = 0;
			sourceUrl = sourceList.GetListUrl();
			sourceName = sourceList.GetTitle();
			destinationUrl = destinationRequest.GetWebUrl();
			resultDetails = "";
			resultComments = "";
			resultMessage = "";
			RefreshProgress();
			canContinue = true;
			// Each collection starts empty for this list. Later steps read them: alertItemIdMap
			// retargets alert item ids, itemPermissions reapplies roles, and pendingItemWorkflows
			// starts workflows on items once the copy has finished.
			alertItemIdMap = new Dictionary<int, int>();
			itemPermissions = new Dictionary<FileItem, List<PermissionEntry2>>();
			pendingItemWorkflows = new Dictionary<FileItem, List<string>>();
			// listCreated decides two things later. When it is true, SharePoint columns are
			// exported, and a failed migration deletes the destination list. It starts false here,
			// so it is true only if it is set while the destination is resolved or afterwards.
			listCreated = false;
			pendingVersionNotes = new List<ExportParameters>();
			versionNotes = new List<ExportParameters>();
			// Resolves the destination list, or creates it, from the source list's definition. It
			// returns null when that fails, and the else branch near the end then reports the
			// failure.
			destinationList = ResolveDestinationList(destinationRequest, list, out partiallyCreated);
			// The main path needs both lists. If either one is null, the else branch reports it
			// and the method returns false.
			if (sourceList != null && destinationList != null)
			{
				// Mappings are set up from both list URLs before any column, content type or item
				// work that could depend on them.
				InitializeMappings(sourceRequest, destinationRequest, sourceList.GetListUrl(), destinationList.GetListUrl());
				// When skipListStatus is true, the versioning check and its report entry are
				// skipped entirely, so a versioning mismatch can never stop the list.
				if (!skipListStatus)
				{
					sourceSiteUrl = sourceList.GetWeb().GetWebUrl();
					sourceName = sourceList.GetTitle();
					destinationSiteUrl = destinationList.GetWeb().GetWebUrl();
					destinationName = sourceList.GetTitle();
					resultMessage = Strings.MessageVersioningSettings();
					// Source versioned and destination not: the code enables versioning only when
					// syncVersioning is on and the destination is newer than 2007. Otherwise it
					// aborts if the settings need history at the destination. That means keeping
					// more than the latest version, or CreateNewVersion for base type 1 (files) or
					// base type 0 (items). Example: a 2007 destination with LatestVersion and no
					// CreateNewVersion aborts nothing, and the entry below is written with code 0.
					if (sourceList.IsVersioningEnabled() && !destinationList.IsVersioningEnabled())
					{
						// Versioning can be switched on remotely only for destination families
						// above SharePoint2007.
						if (syncVersioning && destinationList.GetWeb().GetServerVersion().GetFamily() > SPVersionFamily.SharePoint2007)
						{
							EnableVersioning(sourceList, destinationList);
						}
						else if (config.FileOptions.VersionType != FileOptions.ExportVersionType.LatestVersion || (destinationList.GetBaseType() == 1 && config.FileOptions.Option == FileOptions.ExistingFileSettingsOptions.CreateNewVersion) || (destinationList.GetBaseType() == 0 && config.ItemOptions.Option == Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions.CreateNewVersion))
						{
							resultDetails = Strings.DetailsVersioningDisabled();
							resultCode = -1;
							resultMessage = Strings.MessageVersioningMismatch();
							WriteReportEntry();
							// The mismatch entry is already written here. Returning false still
							// runs Complete through the finally block.
							return false;
						}
					}
					else if (!sourceList.IsVersioningEnabled() && destinationList.IsVersioningEnabled())
					{
						resultDetails = Strings.DetailsVersioningEnabledAtDestination();
						resultCode = 2;
					}
					else
					{
						// Versioning matches on both sides, so the entry carries code 2 and empty
						// details.
						resultDetails = "";
						resultCode = 2;
					}
					WriteReportEntry();
				}
				sourceListUrl = sourceList.GetListUrl();
				destinationListUrl = destinationList.GetListUrl();
				// Both lists identify users by login name and use the configured date and time
				// formats. Values read from the source and written to the destination then share
				// the same user and date representation.
				sourceList.SetUserQueryType(UserIDQueryType.USER_LOGINNAME);
				destinationList.SetUserQueryType(UserIDQueryType.USER_LOGINNAME);
				sourceList.SetDateFormat(config.Lookup.DateFormat);
				sourceList.SetTimeFormat(config.Lookup.TimeFormat);
				destinationList.SetDateFormat(config.Lookup.DateFormat);
				destinationList.SetTimeFormat(config.Lookup.TimeFormat);
				// CamlUtil is static. It holds the source web, base type and list id of the list
				// most recently prepared by this method.
				CamlUtil.Web = sourceList.GetWeb();
				CamlUtil.BaseType = sourceList.GetBaseType();
				CamlUtil.ListId = sourceList.GetId();
				// Columns are exported only for a list created during this call and only when the
				// column export option is non-zero. A failure is logged and does not stop the
				// list.
				if (listCreated && config.Metadata.ExportSharePointColumns != 0)
				{
					try
					{
						ExportColumns();
					}
					catch (Exception ex)
					{
						ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogColumnExport(), ex.Message);
					}
				}
				// customContentTypes is true when either the file or the folder content type
				// option is Custom. It later decides whether missing content types are created at
				// the destination.
				bool customContentTypes = columnTemplate.MetadataSettings.FileContentTypeOption == ContentTypeOptions.Custom || columnTemplate.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.Custom;
				currentActivity = Strings.ActivityCheckingContentTypes();
				sourceSiteUrl = sourceList.GetWeb().GetWebUrl();
				destinationSiteUrl = destinationWeb.GetWebUrl();
				RefreshProgress();
				List<ContentTypeNode> missingContentTypes = new List<ContentTypeNode>();
				// Collects content types the destination lacks. Each source list type not found by
				// name in the destination web is examined; a type with no parent is skipped. A
				// type named like its parent starts the climb at the parent, otherwise at the type
				// itself. Every ancestor missing from destinationWeb is added, with its field ids
				// that exist in the source site queued once by id in pendingColumns. The climb
				// stops at the first ancestor the destination has, or at the root. Example:
				// Contract → Legal Doc → Document, with Document present, gives [Contract, Legal
				// Doc].
				if (sourceList.GetWeb().GetServerVersion().GetFamily() >= SPVersionFamily.SharePoint2007)
				{
					IEnumerable<ContentTypeNode> candidates = from ct in sourceList.GetContentTypes().Cast<ContentTypeNode>()
						where destinationList.GetWeb().GetContentTypes().Find(ct.Name) == null
						select ct;
					ContentTypeNode current = null;
					try
					{
						foreach (ContentTypeNode contentType in candidates)
						{
							if (contentType.GetParent() == null)
							{
								continue;
							}
							if (contentType.Name == contentType.GetParent().Name)
							{
								current = contentType.GetParent();
							}
							else
							{
								current = contentType;
							}
							// Climbs one parent per pass and stops as soon as destinationWeb
							// already has the current type by name.
							while (destinationWeb.GetContentTypes().Find(current.Name) == null)
							{
								foreach (string fieldId in current.FieldIds)
								{
									// The Guid constructor throws on a malformed field id. The
									// catch below then logs it and stops the whole collection
									// loop, so the remaining candidate types are not examined.
									Guid id = new Guid(fieldId);
									if (sourceSite.GetFields().Find(id) != null)
									{
										IEnumerable<ColumnDefinition> existingColumns = from fs in pendingColumns.Cast<ColumnDefinition>()
											where fs.GetId() == id
											select fs;
										if (existingColumns.Count() == 0)
										{
											pendingColumns.Add(sourceSite.GetFields().Find(id));
										}
									}
								}
								missingContentTypes.Add(current);
								if (current.GetParent() == null)
								{
									break;
								}
								current = current.GetParent();
							}
						}
					}
					catch (Exception ex)
					{
						ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogContentTypeCollection(), ex.Message);
					}
					// Reversing puts ancestors ahead of descendants: [Contract, Legal Doc] becomes
					// [Legal Doc, Contract]. Each parent is therefore created before the types
					// derived from it.
					missingContentTypes.Reverse();
					try
					{
						// Also queues every custom field of the source list whose internal name is
						// not already in pendingColumns. The name comparison ignores case.
						foreach (ColumnDefinition column in sourceList.GetFields())
						{
							IEnumerable<ColumnDefinition> matchingColumns = from fs in pendingColumns.Cast<ColumnDefinition>()
								where string.Equals(fs.GetInternalName(), column.GetInternalName(), StringComparison.CurrentCultureIgnoreCase)
								select fs;
							if (column.IsCustom() && matchingColumns.Count() == 0)
							{
								pendingColumns.Add(column);
							}
						}
					}
					catch (Exception ex)
					{
						ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogColumnCollection(), ex.Message);
					}
				}
				// Creates every queued column at the destination before content types refer to
				// them. The queue is then cleared so these columns are not created again for the
				// next list.
				CreateColumns(config, destinationClient, false);
				pendingColumns.Clear();
				currentActivity = Strings.ActivityLoadingAlerts();
				RefreshProgress();
				// The source client is built only if none exists yet. Alerts are read only when
				// the client is connected and the alert option is Migrate.
				if (sourceClient == null)
				{
					sourceClient = new SharePointListClient(sourceRequest.GetWebUrl(), sourceRequest.GetCredentials(), sourceRequest.RequestManager, sourceRequest.GetServerVersion());
				}
				if (sourceClient != null && sourceClient.IsConnected && config.SharePointContentOptions.AlertOption == Pelvera.XPlica.Exporting.Model.SPContentOptions.AlertOptions.Migrate)
				{
					Pelvera.XPlica.Exporting.XPlicaListManagement12.AlertDetail[] alerts = sourceClient.GetAlerts();
					if (alerts != null)
					{
						sourceAlerts = alerts.ToList();
					}
					// The item id map is emptied again just before the copy stage that fills it.
					// Alert ids remapped later therefore refer only to items copied for this list.
					alertItemIdMap = new Dictionary<int, int>();
				}
				// Content type creation and association apply only when the source family is above
				// the enum's zero value.
				if (sourceList.GetWeb().GetServerVersion().GetFamily() > 0)
				{
					// Without a metadata session, creation is skipped and only logged. The
					// association stage below can still run.
					if (!metadataSession.IsAvailable)
					{
						ExportLogger.Instance().WriteToLog(Strings.LogMetadataSource(), Strings.LogLicense(), Strings.MessageContentTypesNotSupported());
					}
					else if ((destinationClient != null && destinationClient.IsConnected) || destinationList.GetWeb().GetServerVersion().GetFamily() > SPVersionFamily.SharePoint2007)
					{
						if (customContentTypes)
						{
							currentActivity = Strings.ActivityCreatingContentTypes();
							RefreshProgress();
							// The destination family picks the creation route. For a 2007
							// destination, a details record is built for each type: name, parent
							// name or null, description (empty when null), group, and the Name of
							// each FieldRef. A type that throws while being built is logged and
							// left out. All types are then sent in one CreateContentTypes call,
							// and its errors are joined line by line into the log. canContinue is
							// not changed on this route.
							switch (destinationList.GetWeb().GetServerVersion().GetFamily())
							{
							case SPVersionFamily.SharePoint2007:
							{
								List<ContentTypeDetails> contentTypeDetails = new List<ContentTypeDetails>();
								foreach (ContentTypeNode contentType in missingContentTypes)
								{
									try
									{
										ContentTypeDetails detail = new ContentTypeDetails();
										detail.Name = contentType.Name;
										if (contentType.GetParent() != null)
										{
											detail.Parent = contentType.GetParent().Name;
										}
										else
										{
											detail.Parent = null;
										}
										if (contentType.Description != null)
										{
											detail.Description = contentType.Description;
										}
										else
										{
											detail.Description = string.Empty;
										}
										detail.Group = contentType.Group;
										List<string> fieldNames = new List<string>();
										XmlElement fieldRefs = contentType.SchemaElement[Strings.FieldRefsElement()];
										if (fieldRefs != null)
										{
											foreach (XmlElement fieldRef in fieldRefs)
											{
												if (fieldRef.HasAttribute(Strings.NameAttribute()))
												{
													fieldNames.Add(fieldRef.Attributes[Strings.NameAttribute()].Value);
												}
											}
										}
										detail.fieldNames = fieldNames.ToArray();
										contentTypeDetails.Add(detail);
									}
									catch (Exception ex)
									{
										ExportLogger.Instance().WriteToLog(Strings.LogMetadataSource(), Strings.LogError(), Strings.FormatContentTypeError(), ex.Message);
									}
								}
								if (contentTypeDetails != null && contentTypeDetails.Count > 0)
								{
									string[] creationErrors = destinationClient.CreateContentTypes(contentTypeDetails.ToArray());
									if (creationErrors != null && creationErrors.Count() > 0)
									{
										StringBuilder errorText = new StringBuilder();
										foreach (string error in creationErrors)
										{
											errorText.AppendLine(error);
										}
										ExportLogger.Instance().WriteToLog(Strings.LogContentTypeSource(), Strings.LogError(), Strings.FormatContentTypeCreationErrors(), errorText.ToString());
									}
								}
								break;
							}
							// For 2010 and 2013 destinations the types are created in one call on
							// destinationWeb's collection. A non-empty error is recorded as
							// failureDetails and clears canContinue. Success reports the created
							// names with any leading comma removed: ",Legal Doc,Contract" becomes
							// "Legal Doc,Contract".
							case SPVersionFamily.SharePoint2010:
							case SPVersionFamily.SharePoint2013:
								if (missingContentTypes.Count > 0)
								{
									string createdNames = "";
									string creationError = destinationWeb.GetContentTypes().CreateContentTypes(missingContentTypes, ref createdNames);
									if (creationError != null && creationError != string.Empty)
									{
										resultCode = -1;
										sourceName = "";
										sourceObjectType = "";
										destinationName = "";
										destinationObjectType = "";
										resultMessage = Strings.MessageContentTypeCreationFailed();
										resultDetails = creationError;
										canContinue = false;
										WriteReportEntry();
										failureDetails = creationError;
									}
									else
									{
										resultCode = 1;
										resultMessage = Strings.MessageContentTypesCreated();
										resultDetails = createdNames.TrimStart(',');
										WriteReportEntry();
									}
								}
								break;
							}
						}
					}
					else if (sourceSite.GetServerVersion().GetFamily() == SPVersionFamily.SharePoint2007)
					{
						resultCode = -1;
						sourceName = "";
						sourceObjectType = "";
						destinationName = "";
						destinationObjectType = "";
						resultMessage = Strings.MessageContentTypeCreationFailed();
						if (destinationList.GetWeb().GetServerVersion().GetFamily() == SPVersionFamily.SharePoint2007)
						{
							canContinue = false;
							resultDetails = Strings.DetailsRemoteServiceRequired();
							failureDetails = Strings.DetailsRemoteServiceRequired();
							WriteReportEntry();
						}
					}
				}
				// Association runs under the same connection-or-version rule as creation, and only
				// while no earlier stage has cleared canContinue.
				if (((destinationClient != null && destinationClient.IsConnected) || destinationList.GetWeb().GetServerVersion().GetFamily() > SPVersionFamily.SharePoint2007) && canContinue)
				{
					ExportLogger.Instance().WriteToLog(Strings.LogMetadataSource(), Strings.LogInformation(), Strings.MessageAssociatingContentTypes());
					// Nothing is associated unless at least one of the file and folder content
					// type options is non-zero.
					if (columnTemplate.MetadataSettings.FileContentTypeOption != 0 || columnTemplate.MetadataSettings.FolderContentTypeOption != 0)
					{
						List<ContentTypeNode> listContentTypes = new List<ContentTypeNode>();
						// Single adds one named folder type. Custom adds every source list type
						// that has a parent and whose id starts with the folder prefix. The file
						// branch below uses the same rule with the prefix test inverted, so
						// together the two branches split the list's derived types between folders
						// and files.
						if (columnTemplate.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.Single)
						{
							listContentTypes.Add(sourceList.GetContentTypes().Find(columnTemplate.MetadataSettings.FolderContentType));
						}
						else if (columnTemplate.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.Custom && sourceList.GetWeb().GetServerVersion().GetFamily() >= SPVersionFamily.SharePoint2007)
						{
							foreach (ContentTypeNode folderContentType in sourceList.GetContentTypes())
							{
								if (folderContentType.Id.StartsWith(Strings.FolderContentTypeIdPrefix()) && folderContentType.GetParent() != null)
								{
									listContentTypes.Add(folderContentType);
								}
							}
						}
						if (columnTemplate.MetadataSettings.FileContentTypeOption == ContentTypeOptions.Single)
						{
							listContentTypes.Add(sourceList.GetContentTypes().Find(columnTemplate.MetadataSettings.FileContentType));
						}
						else if (columnTemplate.MetadataSettings.FileContentTypeOption == ContentTypeOptions.Custom && sourceList.GetWeb().GetServerVersion().GetFamily() >= SPVersionFamily.SharePoint2007)
						{
							foreach (ContentTypeNode fileContentType in sourceList.GetContentTypes())
							{
								if (!fileContentType.Id.StartsWith(Strings.FolderContentTypeIdPrefix()) && fileContentType.GetParent() != null)
								{
									listContentTypes.Add(fileContentType);
								}
							}
						}
						// The error list starts empty. If nothing is selected, the success entry
						// below is still written, with empty details.
						string[] associationErrors = new string[0];
						string associatedNames = "";
						currentActivity = Strings.ActivityAssociatingContentTypes();
						RefreshProgress();
						if (listContentTypes.Count > 0)
						{
							// On destinations newer than 2007, four system types are dropped by
							// name and the rest are added to the list's collection in one call;
							// one non-empty error string becomes a single error. On 2007, only the
							// type names are sent through the remote client.
							if (destinationList.GetWeb().GetServerVersion().GetFamily() > SPVersionFamily.SharePoint2007)
							{
								listContentTypes.Remove(sourceList.GetContentTypes().Find(Strings.SystemContentType1()));
								listContentTypes.Remove(sourceList.GetContentTypes().Find(Strings.SystemContentType2()));
								listContentTypes.Remove(sourceList.GetContentTypes().Find(Strings.SystemContentType3()));
								listContentTypes.Remove(sourceList.GetContentTypes().Find(Strings.SystemContentType4()));
								string associationError = destinationList.GetContentTypes().AddContentTypes(listContentTypes, ref associatedNames);
								if (associationError != string.Empty)
								{
									associationErrors = new string[1] { associationError };
								}
							}
							else
							{
								List<string> contentTypeNames = new List<string>();
								foreach (ContentTypeNode contentType in listContentTypes)
								{
									contentTypeNames.Add(contentType.Name);
								}
								associationErrors = destinationClient.AssociateContentTypes(contentTypeNames.ToArray(), destinationList.GetTitle());
							}
							// The destination's cached content types are reset and the list
							// reloaded, so later stages see the new associations.
							destinationList.ResetContentTypes();
							destinationList.Reload();
						}
						// Any association error clears canContinue. The joined errors go into both
						// resultDetails and failureDetails, and failureDetails becomes the detail
						// reported if a created list is deleted later.
						if (associationErrors != null && associationErrors.Count() > 0)
						{
							resultCode = -1;
							resultMessage = Strings.MessageContentTypeAssociationFailed();
							canContinue = false;
							StringBuilder stringBuilder = new StringBuilder();
							string[] errors = associationErrors;
							foreach (string value in errors)
							{
								stringBuilder.Append(value);
								stringBuilder.AppendLine();
							}
							resultDetails = stringBuilder.ToString();
							failureDetails = stringBuilder.ToString();
							WriteReportEntry();
						}
						else
						{
							resultCode = 1;
							resultMessage = Strings.MessageContentTypesAssociated();
							resultDetails = associatedNames.TrimStart(',');
							WriteReportEntry();
						}
						// Before the copy, running workflows are disabled on newer destinations.
						// On 2007 they are paused and their names kept in pausedWorkflows. Either
						// way they must be restored after the copy, which happens on both the
						// success branch and the existing-list failure branch below.
						if (config.SharePointContentOptions.WorkflowOption == Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowSettings.Migrate && canContinue)
						{
							if (destinationList.GetWeb().GetServerVersion().GetFamily() > SPVersionFamily.SharePoint2007)
							{
								DisableActiveWorkflows();
							}
							else if (destinationList.GetWeb().GetServerVersion().GetFamily() == SPVersionFamily.SharePoint2007)
							{
								string pauseError = string.Empty;
								string[] paused = destinationClient.PauseWorkflows(destinationList.GetTitle(), out pauseError);
								if (paused != null && paused.Count() >= 0)
								{
									pausedWorkflows = paused.ToList();
								}
								if (pauseError != string.Empty)
								{
									ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogError(), Strings.FormatPauseWorkflowsError(), pauseError);
								}
							}
						}
					}
				}
				else if (destinationClient != null && !destinationClient.IsConnected && sourceList.GetWeb().GetServerVersion().GetFamily() == SPVersionFamily.SharePoint2007 && canContinue && (columnTemplate.MetadataSettings.FileContentTypeOption == ContentTypeOptions.Custom || columnTemplate.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.Custom) && sourceList.GetContentTypes().Count > 2)
				{
					resultCode = -1;
					sourceSiteUrl = sourceList.GetListUrl();
					destinationSiteUrl = destinationList.GetListUrl();
					resultMessage = Strings.MessageCustomContentTypesUnsupported();
					canContinue = false;
					if (destinationList.GetWeb().GetServerVersion().GetFamily() == SPVersionFamily.SharePoint2007 && destinationClient != null && !destinationClient.IsConnected)
					{
						resultDetails = Strings.DetailsRemoteServiceRequired();
						failureDetails = Strings.DetailsRemoteServiceRequired();
					}
					else
					{
						resultDetails = "";
						failureDetails = "";
					}
					WriteReportEntry();
				}
				// The previous copy object is disposed and nulled before the copy. If canContinue
				// is false, the copy does not run, contentMigration stays null, and neither the
				// success branch nor the item-failure branch can fire; only deletion of a created
				// list remains.
				if (contentMigration != null)
				{
					contentMigration.Dispose();
					contentMigration = null;
				}
				if (canContinue)
				{
					MigrateContent(true, destinationRequest, false);
				}
				// The metadata session is closed after the copy step, whether or not the copy ran.
				if (metadataSession != null)
				{
					metadataSession.Close();
				}
				// The post-copy stages run only after a successful copy, with canContinue still
				// true.
				if (contentMigration != null && contentMigration.Succeeded && canContinue)
				{
					if (listCreated)
					{
						resultMessage = Strings.MessageListCreated();
						sourceName = sourceList.GetTitle();
						destinationName = destinationList.GetTitle();
						resultCode = 1;
						sourceUrl = sourceList.GetListUrl();
						destinationUrl = destinationList.GetListUrl();
						WriteReportEntry();
					}
					// A whole-list pairing, with empty folder paths on both sides, is recorded in
					// migrationGroups before items are migrated.
					MigrationGroup group = new MigrationGroup();
					group.Source = sourceList;
					group.Destination = destinationList;
					group.SourceFolder = string.Empty;
					group.DestinationFolder = string.Empty;
					migrationGroups.Add(group);
					ApplyApprovalSettings();
					bool multipleResponsesEnabled = false;
					// A list with template id 102 that disallows multiple responses is switched to
					// allow them only while MigrateItems runs, and switched back afterwards.
					if (destinationList.GetTemplateId() == 102 && !destinationList.GetAllowMultipleResponses())
					{
						destinationList.SetAllowMultipleResponses(true);
						multipleResponsesEnabled = true;
					}
					MigrateItems(null, RemoteObjectType.RO_UNKNOWN);
					if (destinationList != null && multipleResponsesEnabled)
					{
						destinationList.SetAllowMultipleResponses(!multipleResponsesEnabled);
						multipleResponsesEnabled = false;
					}
					// Alerts are migrated only when the alert option is Migrate and a destination
					// client exists. That client later decides between direct creation and a
					// single remote batch.
					if (config.SharePointContentOptions.AlertOption == Pelvera.XPlica.Exporting.Model.SPContentOptions.AlertOptions.Migrate && destinationClient != null)
					{
						string[] failedAlerts = null;
						string alertError = string.Empty;
						string[] alertWarnings = null;
						List<Pelvera.XPlica.Exporting.XPlicaListManagement12.AlertDetail> remoteAlerts = new List<Pelvera.XPlica.Exporting.XPlicaListManagement12.AlertDetail>();
						if (sourceAlerts != null)
						{
							currentActivity = Strings.ActivityMigratingAlerts();
							RefreshProgress();
							// Only alerts whose ListName equals the source list title, ignoring
							// case, are handled. Each alert's item id is rewritten through
							// alertItemIdMap when the copied item received a new id.
							foreach (Pelvera.XPlica.Exporting.XPlicaListManagement12.AlertDetail alert in sourceAlerts)
							{
								if (!string.Equals(alert.ListName, sourceList.GetTitle(), StringComparison.InvariantCultureIgnoreCase))
								{
									continue;
								}
								bool userMapped = false;
								if (alertItemIdMap.Count > 0 && alertItemIdMap.ContainsKey(alert.ItemID))
								{
									alertItemIdMap.TryGetValue(alert.ItemID, out var newItemId);
									alert.ItemID = newItemId;
								}
								// ExistingAlerts value 0 maps to Skip and Merge maps to Merge; any
								// other value maps to Replace.
								if (config.SharePointContentOptions.ExistingAlerts == 0)
								{
									alert.Conflict = Pelvera.XPlica.Exporting.XPlicaListManagement12.ConflictType.Skip;
								}
								else if (config.SharePointContentOptions.ExistingAlerts == Pelvera.XPlica.Exporting.Model.SPContentOptions.AlertsConflict.Merge)
								{
									alert.Conflict = Pelvera.XPlica.Exporting.XPlicaListManagement12.ConflictType.Merge;
								}
								else
								{
									alert.Conflict = Pelvera.XPlica.Exporting.XPlicaListManagement12.ConflictType.Replace;
								}
								try
								{
									string resolveError = string.Empty;
									string loginName = string.Empty;
									string displayName = string.Empty;
									string email = string.Empty;
									string accountName = string.Empty;
									// The alert owner is resolved in the source web. When
									// resolved, the login, email and display name come from the
									// user row. When unresolved or invalid, the raw alert user
									// name becomes the login, and email and display name stay
									// empty.
									string userId = sourceList.GetWeb().ResolveUser(alert.UserName, UserIDQueryType.USER_LOGINNAME, ref resolveError);
									if (userId != Strings.UnresolvedUser() && userId != Strings.InvalidUser())
									{
										DataRow userRow = sourceList.GetWeb().GetUserInfo(userId, UserIDQueryType.USER_ID, false);
										if (userRow != null)
										{
											loginName = userRow[Strings.UserLoginColumn()].ToString();
											email = userRow[Strings.UserEmailColumn()].ToString();
											displayName = userRow[Strings.UserNameColumn()].ToString();
										}
									}
									else
									{
										loginName = alert.UserName;
									}
									accountName = GetAccountName(loginName);
									// User mapping runs only when a user template is configured
									// and has entries. mappedUserId starts as the alert user
									// resolved at the destination. A mapping matches when its
									// Source equals the alert user, login, email, account or
									// display name, ignoring case. A matching mapping whose
									// Destination exists there replaces alert.UserName. The loop
									// does not break, so a later match overrides an earlier one.
									if (!string.IsNullOrEmpty(config.Lookup.UserTemplateName) && userTemplate != null && userTemplate.PermissionsMapping.UsersList.Count > 0)
									{
										List<MappingUsers> usersList = userTemplate.PermissionsMapping.UsersList;
										string mappedUserId = Strings.UnresolvedUser();
										mappedUserId = ResolveUserId(alert.UserName, config.Metadata.SystemUserIDQueryType);
										foreach (MappingUsers mapping in usersList)
										{
											if (string.Equals(alert.UserName, mapping.Source, StringComparison.InvariantCultureIgnoreCase) || string.Equals(loginName, mapping.Source, StringComparison.InvariantCultureIgnoreCase) || string.Equals(email, mapping.Source, StringComparison.InvariantCultureIgnoreCase) || string.Equals(accountName, mapping.Source, StringComparison.InvariantCultureIgnoreCase) || string.Equals(displayName, mapping.Source, StringComparison.InvariantCultureIgnoreCase))
											{
												mappedUserId = ResolveUserId(mapping.Destination, config.Metadata.SystemUserIDQueryType);
												string mappedLogin = string.Empty;
												if (mappedUserId != Strings.UnresolvedUser() && mappedUserId != Strings.InvalidUser())
												{
													DataRow mappedRow = destinationList.GetWeb().GetUserInfo(mappedUserId, UserIDQueryType.USER_ID, false);
													if (mappedRow != null)
													{
														mappedLogin = mappedRow[Strings.UserLoginColumn()].ToString();
														alert.UserName = mappedLogin;
														ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogInformation(), Strings.FormatUserMapped(), loginName, mappedLogin);
														userMapped = true;
													}
												}
											}
										}
										// The wildcard mapping is used only if the last resolution
										// failed. Its key is the first entry whose trimmed Source
										// equals AnyUserKey. Example: no mapping matches and the
										// alert user also fails to resolve at the destination, so
										// the alert goes to the wildcard's Destination.
										if (mappedUserId == Strings.UnresolvedUser() || mappedUserId == Strings.InvalidUser())
										{
											IEnumerable<MappingUsers> defaultMappings = from user in usersList.Cast<MappingUsers>()
												where string.Equals(user.Source.Trim(), Strings.AnyUserKey(), StringComparison.InvariantCultureIgnoreCase)
												select user;
											if (defaultMappings != null && defaultMappings.Count() > 0)
											{
												MappingUsers defaultMapping = defaultMappings.FirstOrDefault();
												mappedUserId = ResolveUserId(defaultMapping.Destination, config.Metadata.SystemUserIDQueryType);
												string defaultLogin = string.Empty;
												if (mappedUserId != Strings.UnresolvedUser() && mappedUserId != Strings.InvalidUser())
												{
													DataRow defaultRow = destinationList.GetWeb().GetUserInfo(mappedUserId, UserIDQueryType.USER_ID, false);
													if (defaultRow != null)
													{
														defaultLogin = defaultRow[Strings.UserLoginColumn()].ToString();
														alert.UserName = defaultLogin;
														ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogInformation(), Strings.FormatUserMapped(), loginName, defaultLogin);
														userMapped = true;
													}
												}
											}
										}
									}
									// Domain mapping runs only if user mapping changed nothing.
									// Each mapping's Source is a comma-separated domain list
									// compared after trimming, ignoring case. A hit builds the new
									// account: if Destination contains the suffix marker, the
									// account name comes first, otherwise Destination comes first.
									// The break ends only the inner loop, so a later mapping that
									// also matches overrides the account.
									if (!userMapped && domainTemplate != null && domainTemplate.PermissionsMapping.DomainsList.Count > 0)
									{
										List<MappingDomains> domainsList = domainTemplate.PermissionsMapping.DomainsList;
										string domainName = GetDomainName(loginName);
										string domainAccount = GetAccountName(loginName);
										string mappedAccount = string.Empty;
										string mappedDomainUserId = string.Empty;
										foreach (MappingDomains mapping in domainsList)
										{
											string[] sourceDomains = mapping.Source.Split(',');
											foreach (string sourceDomain in sourceDomains)
											{
												if (string.Equals(sourceDomain.Trim(), domainName.Trim(), StringComparison.InvariantCultureIgnoreCase))
												{
													if (mapping.Destination.Contains(Strings.DomainSuffixMarker()))
													{
														mappedAccount = domainAccount + Strings.UserDomainSeparator() + mapping.Destination;
													}
													else
													{
														mappedAccount = mapping.Destination + Strings.DomainUserSeparator() + domainAccount;
													}
													mappedDomainUserId = ResolveUserId(mappedAccount, config.Metadata.SystemUserIDQueryType);
													break;
												}
											}
										}
										if (mappedDomainUserId != Strings.UnresolvedUser() && mappedDomainUserId != Strings.InvalidUser())
										{
											DataRow domainRow = destinationList.GetWeb().GetUserInfo(mappedDomainUserId, UserIDQueryType.USER_ID, false);
											if (domainRow != null)
											{
												mappedAccount = domainRow[Strings.UserLoginColumn()].ToString();
												alert.UserName = mappedAccount;
												userMapped = true;
												ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogInformation(), Strings.FormatDomainMapped(), loginName, mappedAccount);
											}
										}
									}
								}
								catch (Exception ex)
								{
									ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogInformation(), Strings.FormatUserMappingError(), ex.Message);
								}
								// Without a connection, each alert is created directly in the
								// destination web and needs the user to exist there by login name.
								// With a connection, alerts are queued and sent in one
								// CreateAlerts call after the loop.
								if (!destinationClient.IsConnected)
								{
									DataRow destinationUser = destinationList.GetWeb().GetUserInfo(alert.UserName, UserIDQueryType.USER_LOGINNAME, false);
									if (destinationUser != null)
									{
										// An empty or unparsable AlertTime leaves alertTime at
										// DateTime.MinValue, because TryParse sets that value when
										// it fails. CreateAlert then gets the default day and
										// time. A parsed Wednesday gives day "3", the DayOfWeek
										// number.
										string alertTimeText = alert.AlertTime;
										DateTime alertTime = DateTime.MinValue;
										if (!string.IsNullOrEmpty(alertTimeText))
										{
											DateTime.TryParse(alertTimeText, out alertTime);
										}
										// The source filter is rebuilt by its first recognised
										// term, checked in the order A, B, C, D. The rebuilt query
										// is URL-encoded and then has one encoded sequence
										// replaced. An empty filter, or one with none of the
										// terms, gets the default filter.
										string filter = alert.Filter;
										if (string.IsNullOrEmpty(filter))
										{
											filter = Strings.DefaultAlertFilter();
										}
										else if (filter.Contains(Strings.FilterTermA()))
										{
											filter = HttpUtility.UrlEncode(Strings.FilterQueryStartA() + TokenEncoder.FormatHelper.Escape(Strings.FilterFieldName()) + Strings.FilterValueSeparator() + TokenEncoder.FormatHelper.Escape(Strings.FilterTermA()) + Strings.FilterQueryMiddleA() + TokenEncoder.FormatHelper.Escape(Strings.FilterFieldName()) + Strings.FilterValueSeparator() + TokenEncoder.FormatHelper.Escape(Strings.FilterValueA2()) + Strings.FilterQueryMiddleB() + TokenEncoder.FormatHelper.Escape(Strings.FilterFieldName()) + Strings.FilterValueSeparator() + TokenEncoder.FormatHelper.Escape(Strings.FilterTermD()) + Strings.FilterQueryEnd()).Replace(Strings.EncodedSearchText(), Strings.EncodedReplaceText());
										}
										else if (filter.Contains(Strings.FilterTermB()))
										{
											filter = HttpUtility.UrlEncode(Strings.FilterQueryStartB() + TokenEncoder.FormatHelper.Escape(Strings.FilterFieldName()) + Strings.FilterValueSeparator() + TokenEncoder.FormatHelper.Escape(Strings.FilterTermB()) + Strings.FilterQueryMiddleC() + TokenEncoder.FormatHelper.Escape(Strings.FilterFieldName()) + Strings.FilterValueSeparator() + TokenEncoder.FormatHelper.Escape(Strings.FilterTermD()) + Strings.FilterQueryEnd()).Replace(Strings.EncodedSearchText(), Strings.EncodedReplaceText());
										}
										else if (filter.Contains(Strings.FilterTermC()))
										{
											filter = HttpUtility.UrlEncode(Strings.FilterQueryStartC() + TokenEncoder.FormatHelper.Escape(Strings.FilterTermC()) + Strings.FilterQueryMiddleD() + TokenEncoder.FormatHelper.Escape(Strings.FilterValueC2()) + Strings.FilterQueryEndC()).Replace(Strings.EncodedSearchText(), Strings.EncodedReplaceText());
										}
										else if (filter.Contains(Strings.FilterTermD()))
										{
											filter = HttpUtility.UrlEncode(Strings.FilterQueryStartD() + TokenEncoder.FormatHelper.Escape(Strings.FilterFieldName()) + Strings.FilterValueSeparator() + TokenEncoder.FormatHelper.Escape(Strings.FilterTermD()) + Strings.FilterQueryEndD()).Replace(Strings.EncodedSearchText(), Strings.EncodedReplaceText());
										}
										else
										{
											filter = Strings.DefaultAlertFilter();
										}
										// DeliveryChannel 1 selects the email channel, and any
										// other value passes an empty string. Event type,
										// always-notify and frequency are passed as their string
										// forms.
										destinationList.GetWeb().CreateAlert(Strings.AlertListUrlPrefix() + destinationList.GetId().ToString() + Strings.AlertListUrlSuffix(), destinationUser, alert.Title, (alert.DeliveryChannel == 1) ? Strings.EmailChannel() : "", alert.EventType.ToString(), filter, alert.AlwaysNotify.ToString(), alert.AlertFrequency.ToString(), (alertTime == DateTime.MinValue) ? Strings.DefaultAlertDay() : ((int)alertTime.DayOfWeek).ToString(), (alertTime == DateTime.MinValue) ? Strings.DefaultAlertTime() : alertTime.ToString(Strings.AlertTimeFormat()));
									}
									else
									{
										ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogWarning(), Strings.FormatAlertUserNotFound(), Strings.AlertUserNotFoundDetail());
									}
								}
								else
								{
									remoteAlerts.Add(alert);
								}
							}
						}
						// The queued alerts go out in one remote call. An error string is logged
						// as a warning. Failed alerts and warnings produce two separate entries,
						// codes -1 and 0, and both can be written.
						if (remoteAlerts.Count > 0)
						{
							failedAlerts = destinationClient.CreateAlerts(remoteAlerts.ToArray(), out alertError, out alertWarnings);
						}
						if (alertError != string.Empty)
						{
							ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogWarning(), Strings.FormatAlertCreationError(), alertError);
						}
						if (failedAlerts != null && failedAlerts.Count() > 0)
						{
							resultCode = -1;
							sourceSiteUrl = sourceList.GetListUrl();
							destinationSiteUrl = destinationList.GetListUrl();
							resultMessage = Strings.MessageAlertsFailed();
							StringBuilder failedAlertText = new StringBuilder();
							foreach (string value in failedAlerts)
							{
								failedAlertText.Append(value);
								failedAlertText.AppendLine();
							}
							resultDetails = failedAlertText.ToString();
							WriteReportEntry();
						}
						if (alertWarnings != null && alertWarnings.Count() > 0)
						{
							resultCode = 0;
							sourceSiteUrl = sourceList.GetListUrl();
							destinationSiteUrl = destinationList.GetListUrl();
							StringBuilder warningText = new StringBuilder();
							foreach (string value in alertWarnings)
							{
								warningText.Append(value);
								warningText.AppendLine();
							}
							resultMessage = warningText.ToString();
							resultDetails = "";
							WriteReportEntry();
						}
					}
					// Workflow migration runs only under the Migrate option, and only here on the
					// success branch. Site-level steps need a source family above zero, a workflow
					// type other than List, and siteWorkflowsMigrated still false.
					if (config.SharePointContentOptions.WorkflowOption == Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowSettings.Migrate)
					{
						if (sourceList.GetWeb().GetServerVersion().GetFamily() > 0 && !siteWorkflowsMigrated && config.SharePointContentOptions.WorkflowType != Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowTypes.List)
						{
							List<WorkflowDetails> siteWorkflows = null;
							string readError = string.Empty;
							// A 2007 source needs a new remote client, which replaces
							// sourceClient, to read its content type workflows. Newer sources are
							// read through GetWorkflowDetails.
							if (sourceList.GetWeb().GetServerVersion().GetFamily() == SPVersionFamily.SharePoint2007)
							{
								sourceClient = new SharePointListClient(sourceList.GetWeb().GetWebUrl(), sourceList.GetWeb().GetCredentials(), sourceList.GetWeb().RequestManager, sourceList.GetWeb().GetServerVersion());
								if (sourceClient != null && sourceClient.IsConnected)
								{
									WorkflowDetails[] workflowDetails = sourceClient.GetContentTypeWorkflows(out readError);
									if (workflowDetails != null && workflowDetails.Count() > 0)
									{
										siteWorkflows = workflowDetails.ToList();
									}
								}
							}
							else
							{
								siteWorkflows = GetWorkflowDetails(out readError);
							}
							string[] siteWorkflowErrors = null;
							// Newer destinations receive the remapped workflows through
							// ExportAssociations; its error text becomes one error with trailing
							// commas and spaces removed. A 2007 destination needs a connected
							// client: association data and list references are remapped first,
							// then associated remotely. Without a connection a remote-service
							// entry is written instead.
							if (siteWorkflows != null && readError.Equals(string.Empty) && destinationList.GetWeb().GetServerVersion().GetFamily() > SPVersionFamily.SharePoint2007)
							{
								currentActivity = Strings.ActivityMigratingSiteWorkflows();
								RefreshProgress();
								RemapWorkflowLists(ref siteWorkflows, destinationRequest, true);
								string associationError = ExportAssociations(siteWorkflows, destinationList.GetWeb());
								if (associationError != string.Empty)
								{
									siteWorkflowErrors = new string[1] { associationError.TrimEnd(',', ' ') };
								}
							}
							else if (siteWorkflows != null && readError.Equals(string.Empty) && destinationList.GetWeb().GetServerVersion().GetFamily() == SPVersionFamily.SharePoint2007)
							{
								currentActivity = Strings.ActivityMigratingSiteWorkflows();
								RefreshProgress();
								if (destinationClient != null && destinationClient.IsConnected)
								{
									string associationError = string.Empty;
									foreach (WorkflowDetails workflow in siteWorkflows)
									{
										workflow.AssociationData = RemapAssociationData(workflow.AssociationData, workflow.BaseTemplateName, workflow.AssociatedListName, workflow.ContentTypeName);
									}
									RemapWorkflowLists(ref siteWorkflows, destinationRequest, true);
									siteWorkflowErrors = destinationClient.AssociateWorkflows(siteWorkflows, out associationError);
									if (associationError != string.Empty)
									{
										ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogError(), Strings.FormatWorkflowAssociationError(), associationError);
									}
								}
								else if (destinationClient != null && !destinationClient.IsConnected)
								{
									resultCode = -1;
									sourceSiteUrl = sourceList.GetListUrl();
									destinationSiteUrl = destinationList.GetListUrl();
									resultMessage = Strings.MessageWorkflowsNeedRemoteService();
									resultDetails = Strings.DetailsRemoteServiceRequired();
									WriteReportEntry();
								}
							}
							else if (readError != string.Empty)
							{
								ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogError(), Strings.FormatSiteWorkflowReadError(), readError);
							}
							if (siteWorkflowErrors != null && siteWorkflowErrors.Count() > 0)
							{
								resultCode = -1;
								sourceSiteUrl = sourceList.GetListUrl();
								destinationSiteUrl = destinationList.GetListUrl();
								resultMessage = Strings.MessageSiteWorkflowsFailed();
								StringBuilder siteWorkflowText = new StringBuilder();
								foreach (string value in siteWorkflowErrors)
								{
									siteWorkflowText.Append(value);
									siteWorkflowText.AppendLine();
								}
								resultDetails = siteWorkflowText.ToString();
								WriteReportEntry();
							}
						}
						// Only between two SharePoint2013 webs are site workflow definitions read,
						// deployed to the destination and then subscribed, in that order.
						if (sourceList.GetWeb().GetServerVersion().GetFamily() == SPVersionFamily.SharePoint2013 && destinationList.GetWeb().GetServerVersion().GetFamily() == SPVersionFamily.SharePoint2013 && !siteWorkflowsMigrated && config.SharePointContentOptions.WorkflowType != Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowTypes.List)
						{
							List<WorkflowInfo> siteDefinitions = null;
							string definitionError = string.Empty;
							siteDefinitions = GetSiteWorkflows(out definitionError);
							if (siteDefinitions != null && definitionError.Equals(string.Empty))
							{
								currentActivity = Strings.ActivityMigratingSiteWorkflows();
								RefreshProgress();
								DeployWorkflowDefinitions(siteDefinitions);
								SubscribeWorkflows(siteDefinitions, destinationRequest);
							}
							else if (definitionError != string.Empty)
							{
								ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogWarning(), Strings.FormatWorkflowDefinitionReadError(), definitionError);
							}
						}
						// The flag is set whether the site steps succeeded or not. Later calls on
						// this instance skip the site-level steps while it stays true.
						siteWorkflowsMigrated = true;
						// List workflows run when WorkflowType is non-zero. A 2007 destination is
						// served only from a 2007 source through a new remote client. 2010 and
						// 2013 destinations read from a 2007 source by client, or from a newer
						// source with GetWorkflows using the destination title, and associate
						// through ExportAssociations. Any other destination family gets nothing
						// here.
						if (sourceList.GetWeb().GetServerVersion().GetFamily() > 0 && config.SharePointContentOptions.WorkflowType != 0)
						{
							string[] listWorkflowErrors = null;
							switch (destinationList.GetWeb().GetServerVersion().GetFamily())
							{
							case SPVersionFamily.SharePoint2007:
							{
								if (sourceList.GetWeb().GetServerVersion().GetFamily() != SPVersionFamily.SharePoint2007)
								{
									break;
								}
								List<WorkflowDetails> listWorkflows = null;
								string listReadError = string.Empty;
								sourceClient = new SharePointListClient(sourceList.GetWeb().GetWebUrl(), sourceList.GetWeb().GetCredentials(), sourceList.GetWeb().RequestManager, sourceList.GetWeb().GetServerVersion());
								if (sourceClient != null && sourceClient.IsConnected)
								{
									string[] listNames = new string[1] { sourceList.GetTitle() };
									WorkflowDetails[] workflowDetails = sourceClient.GetListWorkflows(listNames, out listReadError);
									if (workflowDetails != null && workflowDetails.Count() > 0)
									{
										listWorkflows = workflowDetails.ToList();
									}
								}
								if (listWorkflows != null && listReadError.Equals(string.Empty))
								{
									currentActivity = Strings.ActivityMigratingListWorkflows();
									RefreshProgress();
									if (destinationClient != null && destinationClient.IsConnected)
									{
										string associationError = string.Empty;
										foreach (WorkflowDetails workflow in listWorkflows)
										{
											workflow.AssociationData = RemapAssociationData(workflow.AssociationData, workflow.BaseTemplateName, workflow.AssociatedListName, workflow.ContentTypeName);
										}
										RemapWorkflowLists(ref listWorkflows, destinationRequest, true);
										listWorkflowErrors = destinationClient.AssociateWorkflows(listWorkflows, out associationError);
										if (associationError != string.Empty)
										{
											ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogError(), Strings.FormatListWorkflowAssociationError(), associationError);
										}
									}
									else if (destinationClient != null && !destinationClient.IsConnected)
									{
										resultCode = -1;
										sourceSiteUrl = sourceList.GetListUrl();
										destinationSiteUrl = destinationList.GetListUrl();
										resultMessage = Strings.MessageListWorkflowsNeedRemoteService();
										resultDetails = Strings.DetailsRemoteServiceRequired();
										WriteReportEntry();
									}
								}
								else if (listReadError != string.Empty)
								{
									ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogError(), Strings.FormatListWorkflowReadError(), listReadError);
								}
								break;
							}
							case SPVersionFamily.SharePoint2010:
							case SPVersionFamily.SharePoint2013:
								if (sourceList.GetWeb().GetServerVersion().GetFamily() == SPVersionFamily.SharePoint2007)
								{
									List<WorkflowDetails> listWorkflows = null;
									string listReadError = string.Empty;
									sourceClient = new SharePointListClient(sourceList.GetWeb().GetWebUrl(), sourceList.GetWeb().GetCredentials(), sourceList.GetWeb().RequestManager, sourceList.GetWeb().GetServerVersion());
									if (sourceClient != null && sourceClient.IsConnected)
									{
										string[] listNames = new string[1] { sourceList.GetTitle() };
										WorkflowDetails[] workflowDetails = sourceClient.GetListWorkflows(listNames, out listReadError);
										if (workflowDetails != null && workflowDetails.Count() > 0)
										{
											listWorkflows = workflowDetails.ToList();
										}
									}
									if (listWorkflows != null && listReadError.Equals(string.Empty))
									{
										currentActivity = Strings.ActivityMigratingListWorkflows();
										RefreshProgress();
										RemapWorkflowLists(ref listWorkflows, destinationRequest, true);
										string associationError = ExportAssociations(listWorkflows, destinationList.GetWeb());
										if (associationError != string.Empty)
										{
											listWorkflowErrors = new string[1] { associationError.TrimEnd(',', ' ') };
										}
									}
									else if (listReadError != string.Empty)
									{
										ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogError(), Strings.FormatSourceListWorkflowReadError(), listReadError);
									}
								}
								else if (sourceList.GetWeb().GetServerVersion().GetFamily() > SPVersionFamily.SharePoint2007)
								{
									List<WorkflowDetails> listWorkflows = null;
									string listReadError = string.Empty;
									listWorkflows = GetWorkflows(destinationList.GetTitle(), out listReadError);
									if (listWorkflows != null && listReadError.Equals(string.Empty))
									{
										currentActivity = Strings.ActivityMigratingListWorkflows();
										RefreshProgress();
										RemapWorkflowLists(ref listWorkflows, destinationRequest, true);
										string associationError = ExportAssociations(listWorkflows, destinationList.GetWeb());
										if (associationError != string.Empty)
										{
											listWorkflowErrors = new string[1] { associationError.TrimEnd(',', ' ') };
										}
									}
								}
								break;
							}
							// Errors from whichever branch ran are joined one per line into a
							// single failed entry for the list's workflows.
							if (listWorkflowErrors != null && listWorkflowErrors.Count() > 0)
							{
								resultCode = -1;
								sourceSiteUrl = sourceList.GetListUrl();
								destinationSiteUrl = destinationList.GetListUrl();
								resultMessage = Strings.MessageListWorkflowsFailed();
								StringBuilder listWorkflowText = new StringBuilder();
								foreach (string value in listWorkflowErrors)
								{
									listWorkflowText.Append(value);
									listWorkflowText.AppendLine();
								}
								resultDetails = listWorkflowText.ToString();
								WriteReportEntry();
							}
						}
						// Only between two SharePoint2013 webs are list workflow definitions,
						// looked up by the destination list title, deployed and then subscribed.
						if (sourceList.GetWeb().GetServerVersion().GetFamily() == SPVersionFamily.SharePoint2013 && destinationList.GetWeb().GetServerVersion().GetFamily() == SPVersionFamily.SharePoint2013 && config.SharePointContentOptions.WorkflowType != 0)
						{
							List<WorkflowInfo> listDefinitions = null;
							string definitionError = string.Empty;
							listDefinitions = GetListWorkflows(destinationList.GetTitle(), out definitionError);
							if (listDefinitions != null && definitionError.Equals(string.Empty))
							{
								currentActivity = Strings.ActivityMigratingListWorkflows();
								RefreshProgress();
								DeployWorkflowDefinitions(listDefinitions);
								SubscribeWorkflows(listDefinitions, destinationRequest);
							}
						}
						// Restores what was disabled or paused before the copy. On 2007 the paused
						// names are resumed through the connected client, and the list is then
						// emptied so they are not resumed twice.
						if (destinationList.GetWeb().GetServerVersion().GetFamily() > SPVersionFamily.SharePoint2007)
						{
							RestoreActiveWorkflows();
						}
						else if (destinationList.GetWeb().GetServerVersion().GetFamily() == SPVersionFamily.SharePoint2007 && destinationClient != null && destinationClient.IsConnected)
						{
							string resumeError = destinationClient.ResumeWorkflows(pausedWorkflows, destinationList.GetTitle());
							pausedWorkflows = new List<string>();
							if (resumeError != string.Empty)
							{
								ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogError(), Strings.FormatResumeWorkflowsError(), resumeError);
							}
						}
						// Roles recorded during the item copy are reapplied here, only for entries
						// whose principal type is 2 or 1026 and whose item has permissions. The
						// item's own entry for the same principal id supplies the role XML, which
						// is parsed with XmlResolver off. Blank XML falls back to an empty role
						// document. Only the first matching entry is applied.
						if (itemPermissions.Count > 0)
						{
							foreach (KeyValuePair<FileItem, List<PermissionEntry2>> itemEntry in itemPermissions)
							{
								foreach (PermissionEntry2 permission in itemEntry.Value)
								{
									if ((permission.GetPrincipalType() != 2 && permission.GetPrincipalType() != 1026) || itemEntry.Key.GetPermissions().Count <= 0)
									{
										continue;
									}
									foreach (PermissionEntry2 existingPermission in itemEntry.Key.GetPermissions())
									{
										XmlNode roleNode = null;
										if (existingPermission.GetPrincipalId() == permission.GetPrincipalId())
										{
											if (!string.IsNullOrWhiteSpace(existingPermission.GetRoleXml()))
											{
												XmlDocument roleDocument = new XmlDocument();
												roleDocument.XmlResolver = null;
												roleDocument.LoadXml(existingPermission.GetRoleXml());
												roleNode = roleDocument.DocumentElement;
											}
											if (roleNode == null)
											{
												XmlDocument emptyRoleDocument = new XmlDocument();
												emptyRoleDocument.LoadXml(Strings.EmptyRoleXml());
												roleNode = emptyRoleDocument.DocumentElement;
											}
											AclWriter.ApplyRoles(itemEntry.Key, existingPermission.GetPrincipalName(), roleNode);
											break;
										}
									}
								}
							}
						}
						// Workflows are started on each recorded item only now, after permissions,
						// alerts and workflow associations are in place.
						if (pendingItemWorkflows.Count > 0)
						{
							foreach (KeyValuePair<FileItem, List<string>> workflowEntry in pendingItemWorkflows)
							{
								StartListItemWorkflows(workflowEntry.Key, workflowEntry.Value);
							}
						}
					}
				}
				else if (listCreated)
				{
					listDeleted = destinationList.GetWeb().DeleteList(destinationList.GetListUrl(), destinationList.GetTitle(), destinationList.GetWeb().GetWebUrl());
					if (listDeleted)
					{
						destinationRequest.ReloadLists();
						if (contentMigration != null && !contentMigration.Succeeded)
						{
							resultMessage = Strings.MessageListMigrationFailed();
							resultDetails = contentMigration.ErrorText;
							sourceName = "";
							destinationName = "";
							resultCode = -1;
							sourceUrl = sourceList.GetListUrl();
							destinationUrl = destinationList.GetListUrl();
							WriteReportEntry();
						}
						else if (!canContinue)
						{
							resultMessage = Strings.MessageListCreationFailed();
							resultDetails = failureDetails;
							sourceName = "";
							destinationName = "";
							resultCode = -1;
							sourceUrl = sourceList.GetListUrl();
							destinationUrl = destinationList.GetListUrl();
							WriteReportEntry();
						}
					}
					else
					{
						ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogWarning(), Strings.MessageListDeleteFailed());
					}
				}
				else if (contentMigration != null && !contentMigration.Succeeded)
				{
					// Workflows paused or disabled before the copy are restored on failure too.
					if (config.SharePointContentOptions.WorkflowOption == Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowSettings.Migrate)
					{
						if (destinationList.GetWeb().GetServerVersion().GetFamily() > SPVersionFamily.SharePoint2007)
						{
							RestoreActiveWorkflows();
						}
						else if (destinationList.GetWeb().GetServerVersion().GetFamily() == SPVersionFamily.SharePoint2007 && destinationClient != null && destinationClient.IsConnected)
						{
							string resumeError = destinationClient.ResumeWorkflows(pausedWorkflows, destinationList.GetTitle());
							pausedWorkflows = new List<string>();
							if (resumeError != string.Empty)
							{
								ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogError(), Strings.FormatResumeWorkflowsError(), resumeError);
							}
						}
					}
					resultMessage = Strings.MessageItemsMigrationFailed();
					resultDetails = contentMigration.ErrorText;
					sourceName = "";
					destinationName = "";
					resultCode = -1;
					sourceUrl = sourceList.GetListUrl();
					destinationUrl = destinationList.GetListUrl();
					WriteReportEntry();
				}
			}
			else
			{
				// A missing source is reported with code -700. A summary and a closing "skipped"
				// message finish the report before returning false.
				if (sourceList == null)
				{
					resultCode = -700;
					resultMessage = Strings.MessageSourceListNotFound();
					WriteReportEntry();
					WriteSummary();
					resultMessage = Strings.MessageListSkipped();
					FinishReport();
					return false;
				}
				// A missing destination is reported as a failure only when a partial list was
				// made, and that list is deleted by the source title. Otherwise the list counts as
				// skipped with code 2. A 2007 destination without a connected client adds a
				// remote-service detail.
				if (destinationList == null)
				{
					if (sourceList != null)
					{
						sourceSiteUrl = sourceList.GetListUrl();
						sourceUrl = sourceList.GetListUrl();
						sourceName = sourceList.GetTitle();
						sourceObjectType = Strings.ObjectTypeList();
						destinationName = "";
						destinationSiteUrl = destinationRequest.GetWebUrl();
						destinationObjectType = Strings.ObjectTypeList();
						if (partiallyCreated)
						{
							destinationRequest.DeleteList("", sourceList.GetTitle(), destinationRequest.GetWebUrl());
							resultCode = -1;
							resultMessage = Strings.MessageListCreationFailed();
						}
						else
						{
							resultCode = 2;
						}
						destinationName = "";
						if (destinationClient != null && !destinationClient.IsConnected && destinationRequest.GetServerVersion().GetFamily() == SPVersionFamily.SharePoint2007)
						{
							resultDetails = Strings.DetailsRemoteServiceMissing();
						}
						WriteReportEntry();
						WriteSummary();
						FinishReport();
					}
					return false;
				}
			}
			try
			{
				// Columns listed in readOnlyFieldIds are marked read-only again on the destination
				// list. Any exception is swallowed, and because Clear comes after the loop, a
				// failure leaves every id still listed.
				if (readOnlyFieldIds != null && readOnlyFieldIds.Count > 0 && destinationList != null)
				{
					ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogError(), Strings.MessageRestoringReadOnlyColumns());
					foreach (string fieldId in readOnlyFieldIds)
					{
						ColumnDefinition column = destinationList.GetFields().Find(new Guid(fieldId));
						column.SetReadOnly(true);
					}
					readOnlyFieldIds.Clear();
				}
			}
			catch (Exception)
			{
			}
			try
			{
				// The pendingVersionNotes count gates a pass over versionNotes. For each note, the
				// other entries whose trimmed Suffix differs, ignoring case, have their Note text
				// joined, each followed by NoteSeparator. Example: with suffixes 1.0, 1.0 and 2.0,
				// a 1.0 note collects only the 2.0 text. A note with nothing to join is skipped.
				if (pendingVersionNotes.Count > 0)
				{
					currentActivity = Strings.ActivityUpdatingVersionNotes();
					RefreshProgress();
					foreach (ExportParameters note in versionNotes)
					{
						IEnumerable<ExportParameters> relatedNotes = from entry in versionNotes.Cast<ExportParameters>()
							where !string.Equals(entry.Suffix.Trim(), note.Suffix.Trim(), StringComparison.InvariantCultureIgnoreCase)
							select entry;
						bool hasNotes = false;
						string notes = string.Empty;
						string formattedNotes = string.Empty;
						string formattedText = string.Empty;
						string userError = string.Empty;
						foreach (ExportParameters relatedNote in relatedNotes)
						{
							if (!string.Equals(relatedNote.Suffix.Trim(), note.Suffix.Trim(), StringComparison.InvariantCultureIgnoreCase))
							{
								notes = notes + relatedNote.Note + Strings.NoteSeparator();
								hasNotes = true;
							}
						}
						if (!hasNotes)
						{
							continue;
						}
						// The joined text is formatted through the notes column, and the item is
						// found by matching the path column to the note's SourcePath. The item's
						// current author is resolved by name and written back with the notes in
						// the same Update.
						ColumnDefinition notesColumn = destinationList.GetFields().Find(Strings.NotesColumnName());
						notesColumn.FormatValue(notes, ref formattedNotes, ref formattedText, false);
						FileItem item = destinationList.GetItem(destinationList.GetFields().Find(Strings.PathColumnName()), note.SourcePath);
						string author = destinationWeb.ResolveUser(item.GetAuthor(), UserIDQueryType.USER_NAME, ref userError);
						item.SetValue(Strings.AuthorColumnName(), author);
						item.SetValue(Strings.NotesColumnName(), formattedNotes);
						item.Update();
					}
					ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogError(), Strings.MessageVersionNotesUpdated());
					pendingVersionNotes.Clear();
				}
			}
			catch (Exception ex)
			{
				ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogError(), Strings.FormatVersionNotesError(), ex.Message);
			}
		}
		catch (Exception ex)
		{
			ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.LogError(), Strings.FormatListMigrationError(), ex.Message, destinationList.GetTitle());
		}
		finally
		{
			// Complete runs on every exit, after a normal finish, after any early return and after
			// a caught exception.
			Complete();
		}
		return true;
	}
}
