/*
 * Supplies the metadata side of the export task runner: it keeps one remote metadata updater per
 * SharePoint environment, decides which item versions are exported, and turns audience and
 * business data (LOB) values into the encoded forms written to destination files, folders and list
 * items. AssociateUpdater must run for the destination before the audience and LOB methods do
 * anything, since they skip their remote work when _x64updater is null or cannot update system
 * metadata. LoadGlobalAudience fills _globalAudiences, which the second pass of
 * GetAudienceCompiledValue reads. GetPropertyIDCompiledValue splits content through
 * GetLobFilterAndQueryValue and keeps successful lookups in _lobIDCacheHandler across calls. Most
 * failures are logged and swallowed, so callers get empty or partial values instead of exceptions.
 */
using System;
using System.Collections.Generic;
using System.Web.Services;
using System.Web;
using Pelvera.DMS;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Model;
using static Pelvera.XPlica.Exporting.Model.FileOptions;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.Windows.Application.Text;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.XPlica.Exporting.BdcResolveManagement;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.InstanceManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.ProcessManagement;


namespace Pelvera.XPlica.Exporting.ProcessManagement
{
	/// <summary>
	/// Represents the task runner class that need to be filled with 
	/// required content (operative part) by the developer.
	/// </summary>
	public partial class TaskRunnerCore : TaskRunnerBase, Pelvera.DMS.ITaskRunner
	{

		#region "Methods"

		/// <summary>
		/// Associate an instance of Updater to get the metadata details
		/// </summary>
		private void AssociateUpdater(SPWeb destinationWeb, SharePointEnvironment targetEnvironment)
		{
			// The version family is read before anything is disposed, so if reading it throws,
			// both existing updaters stay as they were, and the catch only logs.
			try
			{
				SPVersionFamily spVersion = destinationWeb.GetWebVersion().GetVersionFamily();

				// Only the updater for the requested environment is disposed and cleared, so
				// associating the source never disturbs the destination updater and the other way
				// round.
				if (_x64updater != null && targetEnvironment == SharePointEnvironment.DestinationSharePoint)
				{
					_x64updater.Dispose();
					_x64updater = null;
				}
				if (_x64updaterSource != null && targetEnvironment == SharePointEnvironment.SourceSharePoint)
				{
					_x64updaterSource.Dispose();
					_x64updaterSource = null;
				}

				// On webs older than the 2013 family nothing is created after the disposal above,
				// and the field stays null; the methods that check _x64updater then skip their
				// remote work.
				if (spVersion >= SPVersionFamily.SPVersion2013 && targetEnvironment == SharePointEnvironment.DestinationSharePoint)
				{
					_x64updater = new Pelvera.XPlica.Exporting.SOM.SPMetadataRemoteUpdater(
					destinationWeb.GetUrl(), destinationWeb.GetVirtualWebName(),
						destinationWeb.RequestManager, destinationWeb.GetWebVersion());
				}

				// Both branches build from the same destinationWeb argument; only the field that
				// receives the new updater differs.
				if (spVersion >= SPVersionFamily.SPVersion2013 && targetEnvironment == SharePointEnvironment.SourceSharePoint)
				{
					_x64updaterSource = new Pelvera.XPlica.Exporting.SOM.SPMetadataRemoteUpdater(
					destinationWeb.GetUrl(), destinationWeb.GetVirtualWebName(),
						destinationWeb.RequestManager, destinationWeb.GetWebVersion());
				}

			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(LogModule.PR.GetValue(),
				LogCategory.E.GetValue(), ex.Message);
			}
		}

		/// <summary>
		/// Decides whether one version of an item is exported: an optional audit check first
		/// rejects versions already migrated, then the task's version type decides; versionCount is
		/// read only for LastNVersions and modified only by the audit check and LastNDaysVersions.
		/// </summary>
		internal bool CanExportFile(int versionCount, Version versionIndex, DateTime modified)
		{

			//Check the condition query for audit
			if (_itemConditionQuery.Contains(Constants.USE_ALTERNATE_MIGRATION))
			{
				//Compare modified with the last audit date
				int isModifiedLater = DateTime.Compare(modified, _itemAuditDate);
				// DateTime.Compare gives zero or less when modified is at or before
				// _itemAuditDate; only such items go through the migrated-version check, while
				// anything modified later goes straight to the version type.
				if (isModifiedLater <= 0)
				{
					System.Version versionFromItemsMigrated = new System.Version(0, 0);

					//First time _versionFromItemsMigrated will be null
					if (!string.IsNullOrEmpty(_versionFromItemsMigrated))
						versionFromItemsMigrated = System.Version.Parse(_versionFromItemsMigrated);

					System.Version versionFromSPListItemVersion = versionIndex;

					// Versions are compared as versions: if "3.0" was migrated, 2.0 and 3.0 are
					// skipped and 3.10 and 4.0 continue. With no migrated version recorded, the
					// baseline is 0.0, so only versions above 0.0 continue.
					if (versionFromItemsMigrated >= versionFromSPListItemVersion)
					{
						//Skip version - already migrated
						return false;
					}
				}
			}

			Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType versionType = _taskSettings.FileOptions.VersionType;

			// AllVersions, NewVersions and LatestVersion return true without looking at the
			// arguments, so for them only the audit check above can reject a version.
			switch (versionType)
			{
				case Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.AllVersions:
					return true;

				case Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.NewVersions:
					return true;

				case Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.SpecificVersions:
					//Get start range and end range
					Version startVersion = VersionHelper.GetVersion(_taskSettings.FileOptions.VersionStartRange);
					Version endVersion = VersionHelper.GetVersion(_taskSettings.FileOptions.VersionEndRange);
					bool decision = false;
					if (startVersion != VersionHelper.GetVersion("0.0.0.0") && endVersion != VersionHelper.GetVersion("0.0.0.0"))
					{
						return versionIndex >= VersionHelper.GetVersion(startVersion.ToString()) && versionIndex <= VersionHelper.GetVersion(endVersion.ToString());
					}
					else
					{
						// With one bound unset the range is open on that side: start unset and end
						// 3.0 accept 1.0 and 3.0 and reject 4.0; with both unset decision stays
						// false and nothing is exported.
						if (startVersion != VersionHelper.GetVersion("0.0.0.0") && versionIndex >= VersionHelper.GetVersion(startVersion.ToString()))
						{
							decision = true;
						}
						if (endVersion != VersionHelper.GetVersion("0.0.0.0") && versionIndex <= VersionHelper.GetVersion(endVersion.ToString()))
						{
							decision = true;
						}
						return decision;
					}


				case Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LastNVersions:
					// LastNVersions returns true only when the caller passes a negative
					// versionCount.
					return (versionCount < 0);

				case Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LastNDaysVersions:
					// The cutoff is VersionNRange days before the current UTC time, and a version
					// passes when modified is at or after it: with a range of 30, a version
					// modified 10 days ago gives 20 days and passes, one modified 31 days ago
					// gives -1 and fails.
					DateTime compareDate = DateTime.UtcNow.AddDays(_taskSettings.FileOptions.VersionNRange * -1);
					TimeSpan sp = modified.Subtract(compareDate);
					return (sp.TotalDays >= 0);

				case Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LatestVersion:
					return true;

				// Any version type not listed here is not exported.
				default:
					return false;
			}
		}

		#endregion

		/// <summary>
		/// Returns the dictionary LoadGlobalAudience built, not a copy; each load replaces the
		/// instance, so a reference kept from an earlier read still holds the older set.
		/// </summary>
		public Dictionary<string, XPlicaListManagement12.SPGlobalAudience> GlobalAudiences
		{
			get { return _globalAudiences; }
		}

		/// <summary>
		/// Load the global audiences
		/// </summary>
		internal void LoadGlobalAudience()
		{
			// When the destination updater is missing or cannot update system metadata,
			// _globalAudiences is left as it was, so an earlier load stays in effect.
			if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
			{
				// The dictionary is replaced before the remote call, so a call that throws leaves
				// it empty or partly filled instead of keeping the previous audiences.
				_globalAudiences = new Dictionary<string, XPlicaListManagement12.SPGlobalAudience>();
				try
				{
					SPGlobalAudience[] spGlobalAudiences = null;
					spGlobalAudiences = _x64updater.LoadGlobalAudience();

					if (spGlobalAudiences != null)
					{
						foreach (SPGlobalAudience audience in spGlobalAudiences)
						{
							// Keys are lower-cased names so GetAudienceCompiledValue can match
							// without regard to case; two names that differ only in case make Add
							// throw, and the catch keeps the audiences added before that point.
							_globalAudiences.Add(audience.AudienceName.ToLowerInvariant(), audience);
						}
					}
				}
				catch (Exception ex)
				{
					// The failure is logged with the destination web URL and swallowed, and the
					// method returns normally.
					string message = Constants.GLOBAL_AUDIENCE_LOG_TEXT + _destinationList.GetWeb().GetUrl() + Constants.WSS30_COMPATIBILE;
					//Log exception message... ignore and proceed
					ErrorLog.ActiveErrorLogWriter.WriteToLog(LogModule.MH.GetValue(), LogCategory.X.GetValue(), message, ex.Message);
				}
			}
		}

		/// <summary>
		/// Get the compiled value of audience value
		/// </summary>
		/// <param name="value"></param>
		/// <param name="compiledValue"></param>
		internal string GetAudienceCompiledValue(string value, out string compiledValue)
		{
			// Each entry of value is checked in three passes: first as a user login, then as a
			// global audience name, then as a directory path from the updater. A resolved entry
			// leaves valueInventory, so later passes see only what is still unresolved; resolved
			// entries go into compiledValue and unresolved ones are returned.
			string returnValue = string.Empty;

			//Extract the values in Global Audiences
			string adSearchValues = string.Empty;
			string spGlobalValues = string.Empty;
			List<string> valueInventory = new List<string>();
			List<string> notValid = new List<string>();
			try
			{
				// A value wrapped in double quotes is split as an RPC multi-value string, any
				// other value on semicolons; a null value throws here, the catch logs it, and with
				// an empty inventory the return is empty and compiledValue holds only the two
				// separators.
				if (value.StartsWith("\"") && value.EndsWith("\""))
				{
					valueInventory.AddRange(
					RpcText.SplitRpcMultiValueString(value));
				}
				else
				{
					valueInventory.AddRange(
					value.Split(';'));
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(LogModule.MH.GetValue(),
				LogCategory.Y.GetValue(), new object[] {
					Constants.OPERATION_SPLIT_AUDIENCE,
					ex.Message
				});
			}

			string userQuery = string.Empty;
			try
			{
				// Looping over a ToArray copy lets the body remove entries from valueInventory
				// without breaking the enumeration; the later passes use the same pattern.
				foreach (string pValue in valueInventory.ToArray())
				{
					// userQuery is reset to the placeholder each round, so a null lookup result
					// counts as not a user.
					userQuery = Constants.EMPTY_PLACEHOLDER;
					if (pValue.Trim() != string.Empty)
					{
						Dictionary<string, string> returnTable = _destinationList.GetWeb().GetUserInfo(pValue.Trim(), UserIDQueryType.LoginName, true);
						if (returnTable != null)
						{
							// If the returned table lacks OUT_PARA the indexer throws, the catch
							// ends this pass, and the remaining entries reach the later passes
							// without a user check.
							userQuery = returnTable[Constants.OUT_PARA].ToString();
						}

						// Each user match is appended with a trailing MULTI_VALUE_SPLIT_CHAR, so
						// users a and b give a, separator, b, separator.
						if (userQuery != Constants.EMPTY_PLACEHOLDER)
						{
							//Remove value
							valueInventory.Remove(pValue);

							//Add an item for extended property
							adSearchValues += pValue.Trim() + Constants.MULTI_VALUE_SPLIT_CHAR;
						}
						else
						{
							// An entry recorded here can still be resolved by a later pass, which
							// then takes it out of notValid again.
							notValid.Add(pValue);
						}
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(LogModule.MH.GetValue(), LogCategory.Y.GetValue(), new object[] {
					Constants.OPERATION_AUDIENCE_AS_USER,
					ex.Message
				});
			}

			try
			{
				//Loop through global audience settings to see if any 
				//match
				if (_globalAudiences != null)
				{
					foreach (string pValue in valueInventory.ToArray())
					{
						string groupAccountName = Constants.EMPTY_PLACEHOLDER;
						if (pValue.Trim() != string.Empty)
						{
							// The lookup uses the trimmed, lower-cased entry to match the keys
							// LoadGlobalAudience stores, while notValid and valueInventory are
							// updated with the untrimmed pValue.
							string lookValue = pValue.ToLowerInvariant().Trim();
							if (_globalAudiences.ContainsKey(lookValue))
							{
								//Global Spwide Audience found
								groupAccountName = _globalAudiences[lookValue].AudienceID;
							}

							if (groupAccountName != Constants.EMPTY_PLACEHOLDER)
							{
								//Remove the item
								if (notValid.Contains(pValue))
								{
									notValid.Remove(pValue);
								}

								//Remove value
								valueInventory.Remove(pValue);

								// Audience IDs are joined with MULTI_VALUE_SPLIT_CHAR and, unlike
								// user matches, get no trailing separator.
								if (string.IsNullOrEmpty(spGlobalValues))
								{
									spGlobalValues = groupAccountName.Trim();
								}
								else
								{
									spGlobalValues = spGlobalValues + Constants.MULTI_VALUE_SPLIT_CHAR + groupAccountName.Trim();
								}
							}
							else if (!notValid.Contains(pValue))
							{
								// The Contains check stops an entry that already failed the user
								// pass from being listed twice.
								notValid.Add(pValue);
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(LogModule.MH.GetValue(), LogCategory.Y.GetValue(), new object[] {
					Constants.OPERATION_AUDIENCE_AS_GLOBAL,
					ex.Message
				});
			}

			#region "getadspath"

			string spGlobalValues2010 = string.Empty;
			try
			{
				// The third pass runs only with a usable destination updater; without one, any
				// entry left after the audience pass stays unresolved.
				if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
				{
					foreach (string pValue in valueInventory.ToArray())
					{
						string groupAccountName = Constants.EMPTY_PLACEHOLDER;
						if (pValue.Trim() != string.Empty)
						{
							groupAccountName = _x64updater.GetADsPath(pValue.Trim());
							if (!string.IsNullOrEmpty(groupAccountName))
							{
								if (groupAccountName.StartsWith(Constants.WINNT_APPEND, StringComparison.InvariantCultureIgnoreCase))
								{
									// A path that starts with WINNT_APPEND, compared without
									// regard to case, loses its first seven characters before it
									// is stored.
									groupAccountName = groupAccountName.Substring(7);
								}

								//Remove the item
								if (notValid.Contains(pValue))
								{
									notValid.Remove(pValue);
								}

								//Remove value
								valueInventory.Remove(pValue);

								if (string.IsNullOrEmpty(spGlobalValues2010))
								{
									spGlobalValues2010 = groupAccountName.Trim();
								}
								else
								{
									// Directory paths are joined with CSV_SEP_CHAR, unlike the
									// other two groups.
									spGlobalValues2010 = spGlobalValues2010 + Constants.CSV_SEP_CHAR + groupAccountName.Trim();
								}
							}
							else if (!notValid.Contains(pValue))
							{
								notValid.Add(pValue);
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(LogModule.MH.GetValue(), LogCategory.Y.GetValue(), new object[] {
					Constants.AUDIENCE_AS_ADS,
					ex.Message
				});
			}
			#endregion

			//Reset the value
			returnValue = string.Empty;

			//Delimitation to categorise the values based on settings
			if (!string.IsNullOrEmpty(spGlobalValues))
			{
				returnValue += spGlobalValues;
			}
			// Both CSV_SEP_CHAR separators are appended even when a group is empty, so
			// compiledValue always has three positions: audience IDs, directory paths, user
			// logins. Example: user a, audience b with ID G1 and entry c resolving to path P give
			// G1, separator, P, separator, then a and its trailing split char.
			returnValue += Constants.CSV_SEP_CHAR;

			if (!string.IsNullOrEmpty(spGlobalValues2010))
			{
				returnValue += spGlobalValues2010;
			}
			returnValue += Constants.CSV_SEP_CHAR;

			if (!string.IsNullOrEmpty(adSearchValues))
			{
				returnValue += adSearchValues;
			}

			compiledValue = returnValue;
			// Unresolved entries are joined with MULTI_VALUE_SPLIT_SEP; an empty string means no
			// entry was recorded as unresolved, and blank entries are never recorded.
			return string.Join(Constants.MULTI_VALUE_SPLIT_SEP, notValid.ToArray());
		}

		/// <summary>
		/// SET THE METADATA VALUE FOR THE BUSINESS DATA
		/// </summary>
		/// <param name="remoteObject"></param>
		/// <param name="field"></param>
		/// <param name="value"></param>
		/// <param name="compiledValue"></param>
		internal string SetMetadataValueForBDC(IRemoteObjectBase remoteObject, SPField field, string value, out string compiledValue)
		{
			//Reset message
			string returnMessage = string.Empty;
			// Writes a business data value twice: the raw value under the field's own internal
			// name, then the value converted by GetActualValue under the primary field's internal
			// name; compiledValue returns that converted value for reporting.
			string actualInternalName = null;
			compiledValue = string.Empty;

			LobSystemDetails lobDetails = null;

			#region "Business Data"

			#region "is not mms"

			if (lobDetails == null)
			{
				//Business data processing (Prefix with LOB or MMSLink or NLB
				SetBusinessDataValue(remoteObject, field.GetInternalName(), value);

				//Compiled value for only reporting purpose
				compiledValue = field.GetActualValue(value);

				//for primary field
				actualInternalName = field.GetPrimaryFieldInternalName();

				// Update mode 1 switches the primary field name to its RPC internal name form; any
				// other mode, or an unset _destinationList, keeps the plain primary field name.
				if (_destinationList != null && _destinationList.GetUpdateMode() == 1)
				{
					actualInternalName = Pelvera.Windows.Application.Text.RpcText.GetRpcInternalName(field.GetPrimaryFieldInternalName());
				}
				//MMS and LOB, for special case
				SetBusinessDataValue(remoteObject, actualInternalName, compiledValue);

			}

			#endregion

			#region "is mms"

			else if (lobDetails != null)
			{
				//Business data processing (Prefix with LOB or MMSLink or NLB
				try
				{

					if (typeof(Pelvera.SharePoint.Remoting.SPListItem).Equals(remoteObject.GetType()))
					{
						value = compiledValue;
					}
					else
					{
						value = Constants.COLON + compiledValue;
					}

					//for primary field
					actualInternalName = field.GetPrimaryFieldInternalName();

					if (_destinationList != null && _destinationList.GetUpdateMode() == 1)
					{
						actualInternalName = Pelvera.Windows.Application.Text.RpcText.GetRpcInternalName(field.GetPrimaryFieldInternalName());
					}
					//MMS and LOB, for special case
					SetBusinessDataValue(remoteObject, actualInternalName, value);
					value = null;

					foreach (var secondaryValue in lobDetails.SecondaryBdcValues)
					{
						if (string.Equals(secondaryValue.SecondaryBdcFieldName, field.GetBdcFieldName(), StringComparison.InvariantCultureIgnoreCase))
						{
							//Business data processing (Prefix with LOB or MMSLink or NLB
							compiledValue = secondaryValue.SecondaryBdcFieldValue;
							if (typeof(Pelvera.SharePoint.Remoting.SPListItem).Equals(remoteObject.GetType()))
							{
								value = compiledValue;
							}
							else
							{
								value = Constants.COLON + compiledValue;
							}

							//for primary field
							SetBusinessDataValue(remoteObject, field.GetInternalName(), value);
						}

						//SET SECONDARY METADATA AS WELL
						string secondaryBDCFieldName = HttpUtility.UrlEncode(secondaryValue.SecondaryBdcFieldName);
						if (field.GetSecondaryFieldNames().ContainsKey(secondaryBDCFieldName))
						{
							//For Secondary Metadata
							string errorMessage = string.Empty;
							string bdcIdentifier = string.Empty;
							bdcIdentifier = field.GetSecondaryFieldNames()[secondaryBDCFieldName];
							//GET THE LOB FIELD FROM SOURCE METADATASET
							if (_destinationList != null)
							{
								foreach (SPField metadataType in _destinationList.GetFieldMetadataCollection())
								{
									try
									{
										if ((!metadataType.Equals(field)) && (string.Equals(bdcIdentifier, metadataType.GetInternalName(), StringComparison.InvariantCultureIgnoreCase)))
										{
											//WE GOT A HIT
											SetMetadata(remoteObject, metadataType, secondaryValue.SecondaryBdcFieldValue, out errorMessage);
											break;
										}
									}
									catch (Exception exc)
									{
										ErrorLog.ActiveErrorLogWriter.WriteToLog(LogModule.PR.GetValue(), LogCategory.C.GetValue(), new object[] {
											Constants.OPERATION_BDC_SECONDARY,
											exc.Message
										});
									}
								}
							}
						}
					}

				}
				catch (Exception ex)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(LogModule.PR.GetValue(), LogCategory.C.GetValue(), ex.Message);
				}
			}
			#endregion

			#endregion

			return returnMessage;
		}

		/// <summary>
		/// Filter the business data values
		/// </summary>
		/// <param name="remoteObject"></param>
		/// <param name="internalName"></param>
		/// <param name="compiledValue"></param>
		internal void SetBusinessDataValue(IRemoteObjectBase remoteObject, string internalName, string compiledValue)
		{
			// The type checks use exact GetType equality, so only SPFile, SPFolder and SPListItem
			// themselves are written; a subclass or any other IRemoteObjectBase is passed over
			// without a write or a log entry, and a null remoteObject throws from GetType.
			if (typeof(Pelvera.SharePoint.Remoting.SPFile).Equals(remoteObject.GetType()))
			{
				((Pelvera.SharePoint.Remoting.SPFile)remoteObject).SetFieldValue(internalName, compiledValue);
			}
			else if (typeof(Pelvera.SharePoint.Remoting.SPFolder).Equals(remoteObject.GetType()))
			{
				((Pelvera.SharePoint.Remoting.SPFolder)remoteObject).SetFieldValue(internalName, compiledValue);
			}
			else if (typeof(Pelvera.SharePoint.Remoting.SPListItem).Equals(remoteObject.GetType()))
			{
				((Pelvera.SharePoint.Remoting.SPListItem)remoteObject).SetFieldValue(internalName, compiledValue);
			}
		}

		/// <summary>
		/// Check whether content meets the criteria for filter
		/// </summary>
		/// <param name="content"></param>
		/// <param name="filter"></param>
		/// <param name="queryValue"></param>
		internal static bool GetLobFilterAndQueryValue(string content, out string filter, out string queryValue)
		{
			// Returns true only when content was split; both outs start empty, so a false return
			// normally leaves them empty.
			bool returnValue = false;
			filter = string.Empty;
			queryValue = string.Empty;

			// content must not be null, since StartsWith runs outside any try; this branch is
			// taken only when content starts with the opening tag and contains the closing tag
			// somewhere.
			if (content.StartsWith(Constants.OPENING_FILTER_TAG, StringComparison.InvariantCultureIgnoreCase) && content.LastIndexOf(Constants.CLOSING_FILTER_TAG, StringComparison.InvariantCultureIgnoreCase) >= 0)
			{
				try
				{
					// Both tags are taken as seven characters long: the filter is the text from
					// position 7 up to the last closing tag and the query value is everything
					// after it. If that tag starts before position 7, Substring throws after
					// queryValue is set, and the method returns false with queryValue filled.
					int index = content.LastIndexOf(Constants.CLOSING_FILTER_TAG, StringComparison.InvariantCultureIgnoreCase);
					queryValue = content.Substring(index + 7);
					filter = content.Substring(7, index - 7);
					returnValue = true;
				}
				catch (Exception ex)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Windows.Application.Logging.LogModule.HU.GetValue(), Pelvera.Windows.Application.Logging.LogCategory.HC.GetValue(), new object[] {
						Constants.CHECK_FOR_FILTER,
						ex.Message
					});
				}
			}
			else
			{
				try
				{
					// Untagged content splits at the first colon, so "Name:42:x" gives filter
					// "Name" and query value "42:x"; content without a colon returns false with
					// both outs empty.
					int index = content.IndexOf(':');
					if (index > -1)
					{
						filter = content.Substring(0, index);
						queryValue = content.Substring(index + 1);
						returnValue = true;
					}
				}
				catch (Exception ex)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Windows.Application.Logging.LogModule.HU.GetValue(), Pelvera.Windows.Application.Logging.LogCategory.HC.GetValue(), new object[] {
						Constants.CHECK_FOR_QUERY_VALUE,
						ex.Message
					});
				}
			}

			return returnValue;
		}

		/// <summary>
		/// Get the compiled value of LOB value (use caching for performance enhancement)
		/// </summary>
		/// <param name="field"></param>
		/// <param name="content"></param>
		/// <param name="compiledValue"></param>
		/// <param name="details"></param>
		internal string GetPropertyIDCompiledValue(SPField field, string content, out string compiledValue, out LobSystemDetails details)
		{
			// Returns an error message, empty on success, and through the outs the encoded key and
			// LOB details; null or blank content, or no usable updater, gives empty strings and
			// null details.
			string returnMessage = string.Empty;
			string filter = string.Empty;
			string queryValue = string.Empty;
			LobIDCache cachedLobValue = null;
			compiledValue = string.Empty;
			details = null;

			try
			{
				if (content != null && content.Trim() != string.Empty)
				{
					if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
					{
						// The cache is keyed by web, list, field and the raw content string, which is
						// case-sensitive and not trimmed, so "A:x" and "a:x" resolve separately.
						string cacheKey = _destinationList.GetWeb().GetUrl() + "\n" + _destinationList.GetListID().ToString() + "\n" + field.GetInternalName() + "\n" + content;
						// A cache hit returns the stored compiled value and details with an empty
						// message and makes no remote call.
						if (_lobIDCacheHandler != null && _lobIDCacheHandler.ContainsKey(cacheKey))
						{
							//Get it from the cache itself and return
							cachedLobValue = _lobIDCacheHandler[cacheKey];
							compiledValue = cachedLobValue.CompiledValue;
							details = cachedLobValue.Details;
							Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Windows.Application.Logging.LogModule.HU.GetValue(), Pelvera.Windows.Application.Logging.LogCategory.G.GetValue(), new object[] {
								Constants.FETCH_FROM_CACHE,
								content
							});
						}
						else
						{
							//First time validation
							if (content.IndexOf(':') >= 0)
							{
								// Content with a colon must parse into a filter and a query value;
								// if parsing fails, a message is set here, details stays null, and
								// the failure text below wraps that message again.
								if (GetLobFilterAndQueryValue(content, out filter, out queryValue))
								{
									details = _x64updater.GetPropertyID(_destinationList.GetWeb().GetUrl(), _destinationList.GetListID().ToString(), field.GetInternalName(), filter, queryValue, out returnMessage);
								}
								else
								{
									returnMessage = Constants.INDEED_FILETER + field.GetDisplayName() + Constants.INDEED_BRACKET_ENDING;
								}
							}
							else
							{
								//Proceed normally... since it has no COLON
								details = _x64updater.GetPropertyID(_destinationList.GetWeb().GetUrl(), _destinationList.GetListID().ToString(), field.GetInternalName(), content, out returnMessage);
							}
							// Only successful lookups are cached, so content that failed is looked
							// up remotely again on the next call.
							if (details != null)
							{
								//reset the value
								compiledValue = details.EncodedPropertyFieldKey;
								//Handle caching
								if (_lobIDCacheHandler == null)
								{
									_lobIDCacheHandler = new Dictionary<string, LobIDCache>();
								}
								if (_lobIDCacheHandler != null && !(_lobIDCacheHandler.ContainsKey(cacheKey)))
								{
									_lobIDCacheHandler.Add(cacheKey, new LobIDCache(compiledValue, details));
								}
							}
							else
							{
								// The updater's message, or the parse message above, is placed
								// between the FAILED_LOB_VALUE texts together with the field's
								// display name.
								returnMessage = Constants.FAILED_LOB_VALUE_OPENING + field.GetDisplayName() + Constants.FAILED_LOB_VALUE_INTERIM + returnMessage + Constants.FAILED_LOB_VALUE_ENDING;
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				// On an exception compiledValue is cleared, but details keeps whatever the updater
				// returned before the throw.
				compiledValue = string.Empty;
				returnMessage = ex.Message;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(LogModule.PR.GetValue(), LogCategory.G.GetValue(), new object[] {
					Constants.OPERATION_LOB_VALUE,
					ex.Message
				});
			}
			return returnMessage;
		}

		/// <summary>
		/// Get the encoded property ID
		/// </summary>
		/// <param name="propertyID"></param>
		internal string GetEncodedPropertyID(string propertyID)
		{
			// Returns an empty string when the destination updater is missing, cannot update
			// system metadata, or throws.
			string compiledValue = string.Empty;
			try
			{
				if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
				{
					compiledValue = _x64updater.GetEncodedPropertyID(propertyID);
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(LogModule.PR.GetValue(), LogCategory.E.GetValue(), new object[] {
					Constants.GET_ENCODED_PROPERTY_ID,
					ex.Message
				});
			}
			return compiledValue;
		}

		/// <summary>
		/// Resolve execution method
		/// </summary>
		/// <param name="field"></param>
		/// <param name="fieldName"></param>
		/// <param name="queryValue"></param>
		internal string Resolve(SPField field, string fieldName, string queryValue)
		{
			BDCFieldsResolver bdcResolver = null;
			ResolveResult resolveResult = null;
			string returnValue = string.Empty;
			try
			{
				// A new resolver is created on each call, pointed at BDC_RESOLVER_PATH under the
				// destination web with the destination request manager's credentials, and the
				// finally block disposes it whatever the outcome.
				bdcResolver = new BDCFieldsResolver();

				//Set the url
				bdcResolver.Url = _destinationList.GetWeb().GetUrl() + Constants.BDC_RESOLVER_PATH;
				bdcResolver.Credentials = _destinationList.RequestManager.GetCredentials();
				resolveResult = bdcResolver.Resolve(field.GetSystemInstanceName(), field.GetEntityName(), queryValue, fieldName);

				// A unique match and a multiple match both return the identifier the result
				// carries; any other status, a null result or an exception gives an empty string.
				if (resolveResult.Status == ResolveStatus.UniqueMatch || resolveResult.Status == ResolveStatus.MultipleMatch)
				{
					returnValue = resolveResult.Identifier.Value;
				}

			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(LogModule.PR.GetValue(),
				LogCategory.F.GetValue(), ex.Message);
			}
			finally
			{
				if (bdcResolver != null)
				{
					bdcResolver.Dispose();
					bdcResolver = null;
				}
			}

			return returnValue;
		}
	}
}
