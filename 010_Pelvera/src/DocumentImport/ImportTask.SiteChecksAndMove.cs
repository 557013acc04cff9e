/*
 * Archives imported source folders and runs the SharePoint permission checks used during import.
 * RunMoveProcess (entered through MoveProcess) checks or creates the archive folder and records
 * the outcome in the export log. It then reads a folder list XML file and, for each folder, pulls
 * its rows from an activity workbook. Those rows drive MoveRecursive, and the source folder is
 * deleted once it is empty. The permission helpers cache their verdicts per user name in shared
 * lists, so each principal is resolved against the site at most once per result. The activity
 * reader field is opened once and read forward across all folders.
 */
namespace DocumentImport
{
	using Resources;
	using Pelvera.Dockit.Importing.ProcessManagement;
	using Pelvera.Dockit.Importing.UserGroupManagement;
	using Pelvera.SharePoint.Remoting.RequestManagement;
	using Pelvera.Windows.Application.Logging;
	using RemoteSiteModel;
	using ExportContracts;
	using Microsoft.SharePoint.Client;
	using System;
	using System.Collections.Generic;
	using System.Data.OleDb;
	using System.Linq;
	using System.Text;
	using System.Xml;

	public partial class ImportTask : AssignerBase, IImportHandler, IColumnWriter, IAssignmentProvider
	{
		/// <summary>
		/// Role definition id compared against the single binding in HasEffectiveRole; a principal
		/// whose only binding has this id counts as having no effective role.
		/// </summary>
		private const int LimitedAccessRoleId = 1073741825;

		/// <summary>
		/// Looks up a site group by name and returns true whenever the provider returns a group,
		/// even if its id is not numeric. In that case Int32.TryParse leaves groupId at 0. On an
		/// exception it logs, returns false and groupId stays -1.
		/// </summary>
		private bool TryGetGroupId(string name, ISiteContextProvider provider, out int groupId)
		{
			bool found = false;
			int id = -1;
			try
			{
				UserRecord group = provider.GetGroup(name);
				if (group != null)
				{
					Int32.TryParse(group.GetId(), out id);
					found = true;
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TryGetGroupIdMethod(), ex.Message);
				found = false;
			}
			groupId = id;
			return found;
		}

		/// <summary>
		/// Resolves a user name through the provider and caches the verdict in validUsers or
		/// invalidUsers, so repeated names skip the remote lookup.
		/// </summary>
		private bool IsValidUser(ISiteContextProvider provider, string userName)
		{
			bool isValid = false;
			try
			{
				string userId = Messages.NoUserId();
				string userInfo = string.Empty;
				// The caches are checked before any remote call, so a name once judged is never
				// re-resolved for the life of these lists.
				if (validUsers.Contains(userName)) return true;
				if (invalidUsers.Contains(userName)) return false;
				userId = provider.ResolveUserId(userName, UserIDQueryType.FilteredInformation, ref userInfo);
				// The provider signals failure with either of two sentinel ids; any other returned
				// id counts as a valid user.
				if (userId != Messages.NoUserId() && userId != Messages.UnknownUserId())
				{
					if (!validUsers.Contains(userName))
						validUsers.Add(userName);
					isValid = true;
				}
				else
				{
					// The "principal not found" message is logged only the first time a name is
					// added to invalidUsers.
					if (!invalidUsers.Contains(userName))
					{ ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.IsValidUserMethod(), Messages.PrincipalNotFound(), userName); invalidUsers.Add(userName); }
					isValid = false;
				}
			}
			catch (System.Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.IsValidUserMethod(), ex.Message);
				isValid = false;
			}
			return isValid;
		}

		/// <summary>
		/// Decides whether a user or group has a real (not limited-access) role on the site's root
		/// web. It checks the principal's own role assignment first, then the root web groups it
		/// belongs to. The principal is always returned for the caller. When PermissionCheck is
		/// None, the result is true without any role query.
		/// </summary>
		private bool HasSitePermission(ISiteContextProvider provider, string userName, out Principal principal)
		{
			bool hasPermission = true;
			int groupId = -1;
			ClientContext context = provider.GetClientContext();
			// A name that resolves to a site group is bound as that group; otherwise EnsureUser is
			// used, so the name is treated as a user login.
			if (TryGetGroupId(userName, provider, out groupId))
			{
				principal = context.Web.SiteGroups.GetById(groupId);
			}
			else
			{
				principal = context.Web.EnsureUser(userName);
			}

			// This only queues the load; when permission checking is off, no ExecuteQuery runs
			// here and the principal is left to the caller to fetch.
			context.Load(principal);
			if (ImportSettings.Connection.PermissionCheck != PermissionCheckMode.None)
			{
				// Cached verdicts short-circuit the remote calls; both lists are keyed by the name
				// passed in, not by the resolved login.
				if (permittedPrincipals.Contains(userName)) return true;
				if (deniedPrincipals.Contains(userName)) return false;

				RoleDefinitionBindingCollection bindings = null;
				Site site = context.Site;

				try
				{
					// GetByPrincipal throws at ExecuteQuery when the principal has no direct
					// assignment on the root web. The catch then logs and falls through to the
					// group search below.
					RoleAssignment assignment = site.RootWeb.RoleAssignments.GetByPrincipal(principal);
					bindings = assignment.RoleDefinitionBindings;
					context.Load(bindings);
					context.ExecuteQuery();
					if (bindings != null)
						hasPermission = HasEffectiveRole(bindings, principal.LoginName);
					else
						hasPermission = false;
				}
				catch (System.Exception ex)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.HasSitePermissionMethod(), Messages.RoleCheckFailed(), Messages.RootWebRoleLookup(), ex.Message);
					hasPermission = false;
				}

				// Fallback: a user with no usable direct role may still get one through membership
				// in a root web group, so each group's role bindings are tested until one grants
				// access.
				if (!hasPermission)
				{
					try
					{
						GroupCollection groups = site.RootWeb.SiteGroups;
						// The principal and groups are fetched here so that principal.Id and each
						// group's Id and Title are available inside the loop.
						context.Load(principal);
						context.Load(groups);
						context.ExecuteQuery();
						RoleAssignment groupAssignment;
						foreach (Group group in groups)
						{
							// Any exception while checking one group is swallowed and the next
							// group is tried. hasPermission keeps the value from the last group
							// checked.
							try
							{
								User member = group.Users.GetById(principal.Id);
								context.Load(member);
								Principal groupPrincipal = site.RootWeb.SiteGroups.GetById(group.Id);
								groupAssignment = site.RootWeb.RoleAssignments.GetByPrincipal(groupPrincipal);
								bindings = groupAssignment.RoleDefinitionBindings;
								context.Load(bindings);
								context.ExecuteQuery();
								if (bindings != null)
									hasPermission = HasEffectiveRole(bindings, group.Title);
								else
									hasPermission = false;

								if (hasPermission)
									break;
							}
							catch
							{ }
						}
					}
					catch (System.Exception ex)
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.HasSitePermissionMethod(), ex.Message);
						hasPermission = false;
					}
				}

				// The final verdict is cached by name, and a denial is logged once, when the name
				// is first added to deniedPrincipals.
				if (hasPermission)
				{
					if (!permittedPrincipals.Contains(userName))
						permittedPrincipals.Add(userName);
				}
				else
				{
					if (!deniedPrincipals.Contains(userName))
					{ ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.HasSitePermissionMethod(), Messages.PrincipalNotFound(), userName); deniedPrincipals.Add(userName); }
				}
			}
			return hasPermission;
		}

		/// <summary>
		/// Judges a set of role bindings. Two or more bindings count as access, and none counts as
		/// no access. With exactly one binding, access depends on whether it is the limited-access
		/// role. For example, bindings {Read} give true, {LimitedAccess} give false and
		/// {LimitedAccess, Read} give true.
		/// </summary>
		private bool HasEffectiveRole(RoleDefinitionBindingCollection bindings, string principalName)
		{
			bool hasRole = true;

			try
			{
				// With several bindings, the ids are not inspected at all; only the single-binding
				// case looks at the role id.
				if (bindings.Count > 1)
				{
					hasRole = true;
				}
				else if (bindings.Count == 0)
				{
					hasRole = false;
				}
				else
				{
					foreach (RoleDefinition roleDefinition in bindings)
					{
						if (roleDefinition.Id == LimitedAccessRoleId)
							hasRole = false;
						else
							hasRole = true;
					}
				}
			}
			catch (System.Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.HasEffectiveRoleMethod(), ex.Message);
				hasRole = false;
			}

			return hasRole;
		}

		/// <summary>
		/// Reports whether the current credentials hold ManageLists on the target list, identified
		/// by ResultStream.GetId().
		/// </summary>
		private bool CanManageList()
		{
			ClientContext context;
			List list;

			try
			{
				// The check is made only in request modes at or above Proxy. Lower modes log that
				// the mode is unsupported and return false.
				if (ResultStream.GetSiteProvider().RequestManager.GetRequestMode() >= RequestMode.Proxy)
				{
					context = ResultStream.GetSiteProvider().RequestManager.CreateClientContext(ResultStream.GetSiteProvider().GetSiteUrl());
					list = context.Web.Lists.GetById(ResultStream.GetId());
					// Only EffectiveBasePermissions is requested, so the query fetches that one
					// property of the list.
					context.Load(list, item => item.EffectiveBasePermissions);
					context.ExecuteQuery();

					if (list.EffectiveBasePermissions.Has(PermissionKind.ManageLists))
						return true;
					else
						return false;
				}
				else
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.CanManageListMethod(), Messages.RequestModeNotSupported());
				}
			}
			catch (System.Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.CanManageListMethod(), ex.Message);
				return false;
			}

			return false;
		}

		/// <summary>
		/// Asks the site's UserGroup web service for all site users and returns true only when a
		/// user matching the name has the site-admin attribute set. A null ResultStream, an empty
		/// reply or a missing users element all yield false.
		/// </summary>
		private bool IsSiteAdmin(string userName)
		{
			UserGroup service = null;
			XmlNode usersNode = null;
			XmlElement usersElement = null;

			try
			{
				if (ResultStream != null)
				{
					service = new UserGroup();
					service.Url = ResultStream.GetSiteProvider().GetSiteUrl() + Messages.UserGroupServicePath();
					service.Credentials = ResultStream.GetSiteProvider().RequestManager.GetCredentials();
					// The service uses the same credentials and proxy settings as the request
					// manager, so it reaches the site the same way the client context does.
					ResultStream.GetSiteProvider().RequestManager.ConfigureProxy(service, ResultStream.GetSiteProvider().GetSiteUrl());
					usersNode = service.GetUserCollectionFromSite();

					if ((usersNode != null) && usersNode.HasChildNodes)
					{
						usersElement = usersNode[Messages.UsersElement()];
						if (usersElement != null)
						{
							foreach (XmlNode userNode in usersElement)
							{
								try
								{
									// A user matches on either login name or e-mail, ignoring
									// case. A matching user without the admin flag does not end
									// the loop; later nodes are still checked.
									if (string.Equals(userNode.Attributes[Messages.LoginNameAttribute()].Value, userName, StringComparison.InvariantCultureIgnoreCase) || string.Equals(userNode.Attributes[Messages.EmailAttribute()].Value, userName, StringComparison.InvariantCultureIgnoreCase))
									{
										if (string.Equals(userNode.Attributes[Messages.IsSiteAdminAttribute()].Value, Messages.TrueValue(), StringComparison.InvariantCultureIgnoreCase))
											return true;
									}
								}
								catch (System.Exception ex)
								{
									// A node that lacks one of the read attributes throws, is
									// logged and skipped, and the scan goes on to the next user.
									ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.IsSiteAdminMethod(), ex.Message);
								}
							}
							return false;
						}
						else
							return false;
					}
					else
						return false;
				}
				else
					return false;
			}
			catch (System.Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.IsSiteAdminMethod(), ex.Message);
				return false;
			}
		}

		/// <summary>
		/// Gets the output log path.
		/// </summary>
		public string OutputLogPath
		{
			// Built by appending a fixed suffix to ErrorLogPath, so it changes whenever
			// MoveProcess sets a new log path.
			get { return string.Concat(ErrorLogPath, Messages.OutputLogSuffix()); }
		}

		/// <summary>
		/// Moves the source folders recorded in the specified activity log to the archive folder.
		/// </summary>
		/// <param name="activityLogPath">The specified log file path.</param>
		/// <returns></returns>
		public MoveProcessResult MoveProcess(string activityLogPath)
		{
			// RunMoveProcess reads ErrorLogPath for the export header, workbook and folder list,
			// so the path must be set before it runs.
			ErrorLogPath = activityLogPath;
			try
			{
				RunMoveProcess();
			}
			catch (System.Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ImportModuleName(), Messages.MoveProcessMethod(), ex.Message);
			}
			// Returns the MoveResult field as RunMoveProcess left it. If RunMoveProcess throws
			// before setting it, the value from an earlier run or the default is returned.
			return MoveResult;
		}

		/// <summary>
		/// Moves the source folders recorded in the current activity log to the archive folder.
		/// </summary>
		/// <returns></returns>
		public MoveProcessResult RunMoveProcess()
		{
			string logPath = string.Empty;

			try
			{
				logPath = ErrorLogPath;

				// Moving happens only when a move mode is configured and the task is not a
				// preview. Otherwise only a "move not enabled" message is logged.
				if (ImportSettings.Current.MoveMode != LogMoveMode.None && TaskType != Messages.PreviewTaskType())
				{
					try
					{
						// The main writer is closed before the export header is created at
						// logPath. A failure here is logged and the move still goes ahead.
						CloseMainWriter();
						CreateExportHeader(logPath);
					}
					catch (System.Exception ex)
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.ExecuteMoveMethod(), Messages.ExportHeaderFailed(), ex.Message);
					}
					// One activity record captures the archive folder check. Status 1 means the
					// folder exists or was created, and -1 means it is missing or could not be
					// created.
					ActivityRecord record = new ActivityRecord();
					try
					{
						record.StartTime = DateTime.Now;
						record.LogActivity = ImportSettings.Current.ArchiveFolder;
						if (!System.IO.Directory.Exists(ImportSettings.Current.ArchiveFolder))
						{
							if (ImportSettings.Current.CreateArchiveFolder)
							{
								System.IO.Directory.CreateDirectory(ImportSettings.Current.ArchiveFolder);
								record.Status = 1;
								record.ActivityDetails = Messages.FolderCreated();
							}
							else
							{
								MoveResult = MoveProcessResult.Incomplete;
								record.Status = -1;
								record.ActivityDetails = Messages.ArchiveFolderMissing();
							}
						}
						else
						{
							record.Status = 1;
							record.ActivityDetails = Messages.ArchiveFolderExists();
						}
					}
					catch (System.Exception ex)
					{
						MoveResult = MoveProcessResult.Incomplete;
						record.Status = -1;
						record.Message = ex.Message;
						record.ActivityDetails = Messages.FolderCreateFailed();
					}
					// The record is written whatever the outcome of the check above.
					WriteExportEntry(record);

					// The folder is tested again rather than relying on the record, so a missing
					// archive folder skips all moves and leaves MoveResult as Incomplete.
					if (System.IO.Directory.Exists(ImportSettings.Current.ArchiveFolder))
					{
						string archivePath = string.Empty;
						string timestampFormat = Messages.TimestampFormat();

						try
						{
							// A separator is appended only when missing, so folder names can be
							// concatenated directly onto archivePath.
							archivePath = ImportSettings.Current.ArchiveFolder.Trim().EndsWith(Messages.PathSeparator()) ? ImportSettings.Current.ArchiveFolder.Trim() : ImportSettings.Current.ArchiveFolder.Trim() + Messages.PathSeparator();
							try
							{
								if (ImportSettings.Current.UseTimestampFolder)
								{
									// With UseTimestampFolder on, each run archives into its own
									// subfolder named by the current time in
									// Messages.TimestampFormat(). If creating it fails, the moves
									// go ahead into that path anyway.
									archivePath = archivePath + DateTime.Now.ToString(timestampFormat) + Messages.PathSeparator();
									if (!System.IO.Directory.Exists(archivePath))
										System.IO.Directory.CreateDirectory(archivePath);
								}
							}
							catch (System.Exception ex)
							{ ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.PrepareArchiveMethod(), Messages.TimestampFolderFailed(), ex.Message); }

							ReportProgress(Messages.ReadingActivityLog(), UIUpdateState.Calculation);
							try
							{
								XmlReader reader = null;
								XmlReaderSettings readerSettings = new XmlReaderSettings();
								readerSettings.IgnoreWhitespace = true;
								// The workbook reader must be opened before the folder list is
								// read, because GetActivityEntries pulls rows from it forward as
								// each folder element is reached.
								OpenActivityReader(ErrorLogPath + Messages.ActivityWorkbookName());
								reader = XmlReader.Create(ErrorLogPath + Messages.ActivityFolderListName(), readerSettings);
								try
								{
									// Only folder elements that carry attributes are processed;
									// every other node is read past.
									while (reader.Read())
									{
										if ((reader.NodeType == XmlNodeType.Element) && string.Equals(reader.Name, Messages.FolderElement(), StringComparison.InvariantCultureIgnoreCase))
										{
											if (reader.HasAttributes)
											{
												int activityId = 0;
												string folderName = string.Empty, sourcePath = string.Empty, targetPath = string.Empty;
												List<ActivityLogEntry> entries = null;
												FolderTraversalOption traversalOption = FolderTraversalOption.AllFilesAndFolders;

												try
												{
													// If the attributes cannot be read, activityId stays
													// 0, sourcePath stays empty and traversal keeps
													// AllFilesAndFolders. The folder then usually finds
													// no entries and is skipped.
													activityId = int.Parse(reader.GetAttribute(Messages.IdAttribute()));
													sourcePath = reader.GetAttribute(Messages.PathAttribute());
													traversalOption = ParseTraversalOption(reader.GetAttribute(Messages.TraversalAttribute()));
												}
												catch (System.Exception ex)
												{ ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.ExecuteMoveMethod(), Messages.ReadFolderAttributesFailed(), ex.Message); }

												try
												{
													// The target is the last backslash segment of the
													// source under archivePath. For example, source
													// "C:\In\Batch7" gives folderName "Batch7" and
													// targetPath archivePath + "Batch7". A path with no
													// backslash is used whole, since LastIndexOf returns
													// -1.
													sourcePath = sourcePath.Trim().EndsWith(Messages.PathSeparator()) ? sourcePath.Trim().TrimEnd('\\') : sourcePath.Trim();
													folderName = sourcePath.Substring(sourcePath.LastIndexOf('\\') + 1);
													targetPath = archivePath + folderName;
													ReportProgress(Messages.CollectingActivityEntries(), UIUpdateState.Calculation);
													entries = GetActivityEntries(activityId);
												}
												catch (System.Exception ex)
												{ ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.ExecuteMoveMethod(), Messages.PrepareTargetFailed(), ex.Message); }

												// A folder is moved only when it has at least one
												// activity row. The source folder is considered for
												// deletion only when MoveRecursive reports success.
												if (entries != null && entries.Count() > 0 && MoveRecursive(entries, activityId, sourcePath, targetPath, traversalOption, true))
												{
													try
													{
														// The source is deleted only if it still exists and
														// is empty, so files left behind by the move keep
														// the folder in place.
														if (System.IO.Directory.Exists(sourcePath) && IsDirectoryEmpty(sourcePath))
														{
															DeleteSourceFolder(activityId, sourcePath, targetPath);
														}
													}
													catch (System.Exception ex)
													{ ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.PrepareArchiveMethod(), Messages.DeleteSourceFolderFailed(), sourcePath, ex.Message); }
												}
											}
										}
									}
								}
								finally
								{
									if (reader != null)
										reader.Dispose();
								}
								CloseActivityReader();
							}
							catch (System.Exception ex)
							{ ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.ReadActivityLogMethod(), Messages.ReadActivityLogFailed(), ex.Message); }

							// This is set even when reading the activity log failed above, since
							// that failure is caught and logged inside. Only exceptions outside
							// it, such as while building archivePath, lead to Terminated.
							MoveResult = MoveProcessResult.Complete;
						}
						catch (System.Exception ex)
						{
							MoveResult = MoveProcessResult.Terminated;
							ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.ExecuteMoveMethod(), ex.Message);
						}
					}
				}
				else
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.ExecuteMoveMethod(), Messages.MoveNotEnabled());
				}
			}
			catch (System.Exception ex)
			{
				MoveResult = MoveProcessResult.Incomplete;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.ExecuteMoveMethod(), ex.Message);
			}
			// The export writer is closed on every path out of the method, including the disabled
			// and failed cases.
			CloseExportWriter();
			return MoveResult;
		}

		/// <summary>
		/// Collects the workbook rows whose id equals activityId by reading the shared
		/// activityReader forward. This relies on rows and folder elements both being ordered by
		/// ascending id. Rows with a smaller id are passed over. The first row with a larger id
		/// stops the read and is kept for the next call. On error, the rows gathered so far are
		/// returned.
		/// </summary>
		private List<ActivityLogEntry> GetActivityEntries(int activityId)
		{
			List<ActivityLogEntry> entries = null;
			try
			{
				entries = new List<ActivityLogEntry>();
				// A row read ahead by the previous call belongs to this folder only if its id
				// matches. Otherwise it is left out of this list.
				if (activityId == pendingEntryId)
					entries.Add(pendingEntry);
				while (activityReader.Read())
				{
					ActivityLogEntry entry = null;
					int entryId = 0, status = 0;
					string entryPath = string.Empty, source = string.Empty, target = string.Empty, details = string.Empty;
					try
					{
						int.TryParse(activityReader[Messages.IdColumn()].ToString(), out entryId);
						entryPath = activityReader[Messages.PathAttribute()].ToString();
						int.TryParse(activityReader[Messages.StatusColumn()].ToString(), out status);
						source = activityReader[Messages.SourceColumn()].ToString();
						target = activityReader[Messages.TargetColumn()].ToString();
						details = activityReader[Messages.DetailsColumn()].ToString();

						if (entryId == activityId)
						{
							// Rows with the same path replace earlier ones, so the last row for a
							// path wins. For example, two rows for "a.doc" with status 0 then 1
							// leave one entry with status 1.
							IEnumerable<ActivityLogEntry> duplicates = entries.Cast<ActivityLogEntry>().Where(item => item.Path == entryPath);

							if (duplicates != null && duplicates.Count() > 0)
							{
								entries.Remove(duplicates.First());
							}

							entry = null;
							entry = new ActivityLogEntry();
							entry.Id = entryId;
							entry.Path = entryPath;
							entry.Status = status;
							entry.Source = source;
							entry.Target = target;
							entry.Details = details;
							entries.Add(entry);
						}
						else if (entryId > activityId)
						{
							pendingEntry = new ActivityLogEntry();
							pendingEntry.Id = entryId;
							pendingEntry.Path = entryPath;
							pendingEntry.Status = status;
							pendingEntry.Source = source;
							pendingEntry.Target = target;
							pendingEntry.Details = details;
							pendingEntryId = entryId;
							break;
						}
					}
					catch (System.Exception ex)
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.GetActivityEntriesMethod(), Messages.ReadActivityEntryFailed(), ex.Message);
					}
				}
			}
			catch (System.Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.GetActivityEntriesMethod(), Messages.ReadActivityEntriesFailed(), ex.Message);
			}
			return entries;
		}

		/// <summary>
		/// The reader was opened with CloseConnection, so closing it also closes the OleDb
		/// connection behind it.
		/// </summary>
		private void CloseActivityReader()
		{
			try
			{
				if (activityReader != null)
				{
					activityReader.Close();
					activityReader.Dispose();
				}
			}
			catch (System.Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.CloseActivityReaderMethod(), ex.Message);
			}
		}

		/// <summary>
		/// Opens the activity workbook through OleDb and leaves a forward-only reader in
		/// activityReader. If the file is missing or opening fails, it only logs, and
		/// activityReader keeps its previous value.
		/// </summary>
		private void OpenActivityReader(string filePath)
		{
			try
			{
				if (!System.IO.File.Exists(filePath))
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ActivityReaderModuleName(), Messages.OpenActivityReaderMethod(), Messages.ActivityLogMissing(), string.Format(Messages.FileNotFoundFormat(), filePath));
				else if (filePath != null)
				{
					OleDbConnection connection = null;
					OleDbCommand command = null;
					StringBuilder connectionString = null;
					string fileType = Messages.WorkbookFileType(), query = string.Empty;
					connectionString = new StringBuilder(FileConnectionBuilder.BuildConnectionString(filePath, ref fileType));
					connection = new OleDbConnection(connectionString.ToString());
					connection.Open();
					query = Messages.ActivitySelectQuery();
					command = new OleDbCommand(query, connection);
					// CommandBehavior.CloseConnection ties the connection's lifetime to the
					// reader, so no separate reference to the connection needs to be kept.
					activityReader = command.ExecuteReader(System.Data.CommandBehavior.CloseConnection);
				}
			}
			catch (System.Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ActivityReaderModuleName(), Messages.OpenActivityReaderMethod(), ex.Message);
			}
		}
	}
}
