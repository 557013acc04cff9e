/*
 * Turns raw exported field values into the forms written onto exported items: audience targets,
 * BDC/LOB lookups and managed-metadata terms, plus the choice of which file versions to export.
 * RefreshClients sets up the remote list clients. The destination client, ViewUpdater, is then
 * shared by audience loading, distribution-list lookup, LOB resolution, property encoding and term
 * search, so it has to be created before those methods can do remote work. LoadGlobalAudiences
 * fills _globalAudiences for ResolveTargetNames, and ResolveLobFieldValue caches its lookups in
 * _crawledBdcValues for reuse across items. Most failures are logged through ExportLogger and
 * turned into empty or message results rather than thrown.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Web;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.BdcResolveManagement;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using AuthModels;
using Encryption;
using Logging;
namespace App.Migration
{
	public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
	{
		/// <summary>
		/// Rebuilds only the client for the given environment: destination replaces ViewUpdater and
		/// source replaces GroupResolver. A new client is created only when the site's version
		/// family is SP12 or later, so for older sites the field stays null after disposal and the
		/// methods that check ViewUpdater skip their remote work. If anything throws, the error is
		/// logged and the field may be left null.
		/// </summary>
		private void RefreshClients(ExportRequest sourceSiteDetails, SharePointEnvironment sharePointEnvironment)
		{
			try
			{
				// The version is read before anything is disposed, so a failure here leaves the
				// existing clients untouched.
				SPVersionFamily vForType = sourceSiteDetails.GetVersionInfo().GetSPSiteVersionType();
				if (ViewUpdater != null && sharePointEnvironment == SharePointEnvironment.DestinationSharePoint)
				{
					// The old client is disposed and nulled first, so a failed or skipped
					// re-creation below cannot leave a disposed client in the field.
					ViewUpdater.Dispose();
					ViewUpdater = null;					
				}
				if(GroupResolver!= null && sharePointEnvironment == SharePointEnvironment.SourceSharePoint)
				{
					GroupResolver.Dispose();
					GroupResolver = null;					
				}
				if (vForType >= SPVersionFamily.SP12 && sharePointEnvironment == SharePointEnvironment.DestinationSharePoint)
				{
					ViewUpdater = new SharePointListClient(sourceSiteDetails.GetUrl(), sourceSiteDetails.GetCredentials(),sourceSiteDetails.RequestManager, sourceSiteDetails.GetVersionInfo());
				}
				if (vForType >= SPVersionFamily.SP12 && sharePointEnvironment == SharePointEnvironment.SourceSharePoint)
				{
					GroupResolver = new SharePointListClient(sourceSiteDetails.GetUrl(), sourceSiteDetails.GetCredentials(),sourceSiteDetails.RequestManager, sourceSiteDetails.GetVersionInfo());
				}
				
			}
			catch (Exception ex)
			{
				ExportLogger.Instance().WriteToLog(Strings.ExportLogModule(), Strings.LoadClientsFailed(), ex.Message);
			}

		}

		/// <summary>
		/// Decides whether a file version is exported. An item rule containing the default version
		/// key first skips versions that are dated on or before the last exported date and numbered
		/// at or below the version currently being exported: with the current version "3.0", an
		/// older version 2.0 returns false. Otherwise the configured version type decides.
		/// </summary>
		internal bool ShouldExportVersion(int dataRowCount, Version version, DateTime versionDate)
		{
			if (itemRuleField.Contains(Strings.DefaultVersionKey()))
			{
				int numberCheck = DateTime.Compare(versionDate, _topVersionHtmlArtifactsExportExportedDate);
				// Equivalent to numberCheck <= 0, meaning the version date is not later than the
				// exported date.
				if (numberCheck < 0 || numberCheck == 0)
				{
					double fileVersionNumberInDouble = 0;
					// An empty current-version string leaves the threshold at 0, so no version
					// number is skipped by this check.
					if (!string.IsNullOrEmpty(_currentFileExportingVersionNumber))
					{
						fileVersionNumberInDouble = Convert.ToDouble(_currentFileExportingVersionNumber);
					}
					string tempcurrentversion = version.ToString();
					double currnetVersion = Convert.ToDouble(tempcurrentversion);
					if (fileVersionNumberInDouble >= currnetVersion)
					{
						return false;
					}
				}
			}
			// AllVersions, NewVersions and LatestVersion are all accepted at this level; any type
			// not listed falls through to false.
			switch (ExportConfig.FileOptions.VersionType)
			{
				case FileOptions.ExportVersionType.AllVersions:
					return true;
				case FileOptions.ExportVersionType.NewVersions:
					return true;
				case FileOptions.ExportVersionType.SpecificVersions:
					// Both bounds are normalised to comparable Version values. A bound equal to
					// the normalised default version counts as unset.
					Version startRange = VersionNumbers.GetVersionComparerFormat(ExportConfig.FileOptions.VersionStartRange);
					Version endRange = VersionNumbers.GetVersionComparerFormat(ExportConfig.FileOptions.VersionEndRange);
					bool result = false;
					if (startRange != VersionNumbers.GetVersionComparerFormat(Strings.DefaultVersion()) && endRange != VersionNumbers.GetVersionComparerFormat(Strings.DefaultVersion()))
					{
						// With both bounds set, the range is inclusive: start 1.0 and end 3.0
						// accept 2.0 and 3.0 but reject 4.0.
						return version >= VersionNumbers.GetVersionComparerFormat(startRange.ToString()) && version <= VersionNumbers.GetVersionComparerFormat(endRange.ToString());
					}
					else
					{
						// With at most one bound set, the version passes when it satisfies
						// whichever bound is set. With neither set, result stays false.
						if (startRange != VersionNumbers.GetVersionComparerFormat(Strings.DefaultVersion()) && version >= VersionNumbers.GetVersionComparerFormat(startRange.ToString()))
						{
							result = true;
						}
						if (endRange != VersionNumbers.GetVersionComparerFormat(Strings.DefaultVersion()) && version <= VersionNumbers.GetVersionComparerFormat(endRange.ToString()))
						{
							result = true;
						}
						return result;
					}
				case FileOptions.ExportVersionType.LastNVersions:
					// For LastNVersions the decision rests only on dataRowCount, which must be
					// negative for the version to pass.
					return dataRowCount < 0;
				case FileOptions.ExportVersionType.LastNDaysVersions:
					// The cutoff is VersionNRange days before the current UTC time. With a range
					// of 30, a version dated 10 days ago passes and one dated 31 days ago does
					// not.
					DateTime versionLastNDate = DateTime.UtcNow.AddDays(ExportConfig.FileOptions.VersionNRange * -1);
					TimeSpan ts = versionDate.Subtract(versionLastNDate);
					return ts.TotalDays >= 0;
				case FileOptions.ExportVersionType.LatestVersion:
					return true;
			}
			return false;
		}

		/// <summary>
		/// Null until LoadGlobalAudiences runs with a connected ViewUpdater. Keys are audience
		/// names lowercased with the invariant culture.
		/// </summary>
		public Dictionary<string, SPGlobalAudience> GlobalAudiences
		{
			get
			{
				return _globalAudiences;
			}
		}

		/// <summary>
		/// Replaces the audience map only when ViewUpdater is connected; otherwise any earlier map
		/// is kept. Names are lowercased so ResolveTargetNames can match them without regard to
		/// case.
		/// </summary>
		internal void LoadGlobalAudiences()
		{
			if (ViewUpdater != null && ViewUpdater.IsConnected)
			{
				_globalAudiences = new Dictionary<string, SPGlobalAudience>();
				SPGlobalAudience[] aus = null;
				try
				{
					aus = ViewUpdater.GetGlobalAudiences();
					if (aus != null)
					{
						foreach (SPGlobalAudience gl in aus)
						{
							// Dictionary.Add throws on a repeated lowercased name. The catch below
							// logs it, and the audiences added before it are kept.
							_globalAudiences.Add(gl.AudienceName.ToLowerInvariant(),gl);
						}
					}
				}
				catch (Exception ex)
				{
					// The log entry names the audience service address, built from the site URL,
					// along with the error.
					string site = string.Concat(Strings.AudienceServicePrefix(), SiteSettings.GetSite().GetUrl(), Strings.AudienceServiceSuffix());
					ExportLogger.Instance().WriteToLog(Strings.ExecutionModule(), Strings.LoadAudiencesFailed(), new object[] { site, ex.Message });
					
				}
				
			}

		}

		/// <summary>
		/// Resolves each target token in three passes, in order: site users, then global audiences,
		/// then distribution lists. A match removes the token from resolveValues, so later passes
		/// see only leftovers, and unResolveValues tracks the tokens still unmatched. fieldValue
		/// gets audience IDs, distribution lists and users joined by the section separator; the
		/// return value lists the unresolved tokens. Example: "alice;Sales", where alice is a user
		/// and Sales an audience with ID A1, gives "A1", separator, nothing, separator, "alice;",
		/// and returns an empty string.
		/// </summary>
		internal string ResolveTargetNames(string globalValue, out string fieldValue)
		{
			string resolvedUsers = string.Empty;
			string resolvedGroups = string.Empty;
			string resolvedDL = string.Empty;
			string resolvedGlobalAudience =string.Empty;

			List<string> resolveValues = new List<string>();
			List<string> unResolveValues = new List<string>();
			try
			{
				// A value wrapped in the value separator at both ends is parsed as an array;
				// anything else is split on semicolons. If parsing fails, the error is logged and
				// the list may stay empty, which leaves every section empty.
				if (globalValue.StartsWith(Strings.ValueSeparator()) && globalValue.EndsWith(Strings.ValueSeparator()))
				{
					resolveValues.AddRange(TokenEncoder.ValueParser.ParseArray(globalValue));
				}
				else
				{
					resolveValues.AddRange(globalValue.Split(new char[] { ';' }));
				}				
			}
			catch(Exception ex)
			{
				ExportLogger.Instance().WriteToLog(Strings.ExecutionModule(), Strings.ResolveTargetsFailed(), new object[] { Strings.ParseTargetsError(), ex.Message });
			}
			string[] resolveCollection = null;
			try
			{
				// The loop walks a copy because resolveValues is modified inside it.
				resolveCollection = resolveValues.ToArray();
				foreach (string nextObject in resolveCollection)
				{
					string userData = Strings.NotFoundMarker();
					if (nextObject.Trim() != string.Empty)
					{
						DataRow userDR = null;
						// A token counts as a user when a row comes back whose first column
						// differs from the not-found marker.
						userDR = SiteSettings.GetSite().ResolveUser(nextObject.Trim(), UserIDQueryType.LoginNameWithOutDomain, true);
						if (userDR != null)
						{
							userData = userDR[0].ToString();
						}
						if (userData != Strings.NotFoundMarker())
						{
							resolveValues.Remove(nextObject);
							// Each user keeps a trailing semicolon, unlike the audience and
							// distribution-list sections, which only separate entries.
							resolvedUsers = resolvedUsers + nextObject.Trim() + Strings.Semicolon();						
						}
						else
						{
							// Tokens that are not users are recorded here; the later passes remove
							// them again if they match.
							unResolveValues.Add(nextObject);
						}
					}
				}
			}
			catch (Exception ex)
			{
				ExportLogger.Instance().WriteToLog(Strings.ExecutionModule(), Strings.ResolveTargetsFailed(), new object[] { Strings.ResolveUsersError(), ex.Message });
			}
			finally
			{
				resolveCollection = null;
			}
			try
			{
				// Skipped when LoadGlobalAudiences never built the map, so the remaining tokens go
				// straight on to the distribution-list pass.
				if (_globalAudiences != null)
				{
					resolveCollection = resolveValues.ToArray();
					foreach (string nextObject in resolveCollection)
					{
						string groupID = Strings.NotFoundMarker();
						if (nextObject.Trim() != string.Empty)
						{
							// Lowercased and trimmed to match the keys built by
							// LoadGlobalAudiences.
							string lookUpValue = nextObject.ToLowerInvariant().Trim();
							if (_globalAudiences.ContainsKey(lookUpValue))
							{
								groupID = _globalAudiences[lookUpValue].AudienceID;
							}
							if (groupID != Strings.NotFoundMarker())
							{
								if (unResolveValues.Contains(nextObject))
								{
									unResolveValues.Remove(nextObject);
								}
								resolveValues.Remove(nextObject);
								if (string.IsNullOrEmpty(resolvedGroups))
								{
									resolvedGroups = groupID.Trim();
								}
								else
								{
									resolvedGroups = resolvedGroups + Strings.Semicolon() + groupID.Trim();
								}
							}
							else
							{
								// The check avoids adding a token a second time when the user pass
								// already listed it.
								if (!unResolveValues.Contains(nextObject))
								{
									unResolveValues.Add(nextObject);
								}
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				ExportLogger.Instance().WriteToLog(Strings.ExecutionModule(), Strings.ResolveTargetsFailed(), new object[] { Strings.ResolveAudiencesError(), ex.Message });
			}
			finally
			{
				resolveCollection = null;
			}
			try
			{
				// Distribution lists need a connected ViewUpdater; without one, the leftover
				// tokens stay as they are.
				if (ViewUpdater != null && ViewUpdater.IsConnected)
				{
					resolveCollection = resolveValues.ToArray();
					foreach (string nextObject in resolveCollection)
					{
						string distributionListID = Strings.NotFoundMarker();
						if (nextObject.Trim() != string.Empty)
						{
							// Any non-empty path returned counts as a match.
							distributionListID = ViewUpdater.GetAdsPath(nextObject.Trim());
							if (!string.IsNullOrEmpty(distributionListID))
							{
								if (distributionListID.StartsWith(Strings.DistributionListPrefix(), StringComparison.InvariantCultureIgnoreCase))
								{
									// Once the prefix is detected, the first seven characters are
									// dropped before the ID is stored.
									distributionListID = distributionListID.Substring(7);
								}
								if (unResolveValues.Contains(nextObject))
								{
									unResolveValues.Remove(nextObject);
								}
								resolveValues.Remove(nextObject);
								if (string.IsNullOrEmpty(resolvedDL))
								{
									resolvedDL = distributionListID.Trim();
								}
								else
								{
									// Distribution lists are joined with commas, while audience
									// IDs are joined with semicolons.
									resolvedDL = resolvedDL + Strings.Comma() + distributionListID.Trim();
								}
							}
							else
							{
								if (!unResolveValues.Contains(nextObject))
								{
									unResolveValues.Add(nextObject);
								}
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				ExportLogger.Instance().WriteToLog(Strings.ExecutionModule(), Strings.ResolveTargetsFailed(), new object[] { Strings.ResolveDistributionListsError(), ex.Message });
			}
			finally
			{
				resolveCollection = null;
			}
			// Both section separators are always appended, even for empty sections. A single
			// distribution list "X" therefore gives separator, "X", separator.
			resolvedGlobalAudience =string.Empty;
			
			if(!string.IsNullOrEmpty(resolvedGroups))
            {
				resolvedGlobalAudience += resolvedGroups;
			}
            resolvedGlobalAudience += Strings.SectionSeparator();
            if (!string.IsNullOrEmpty(resolvedDL))
            {
                resolvedGlobalAudience += resolvedDL;				
            }
			resolvedGlobalAudience += Strings.SectionSeparator();
            if (!string.IsNullOrEmpty(resolvedUsers))
            {
                resolvedGlobalAudience += resolvedUsers;				
            }

			fieldValue = resolvedGlobalAudience;
			// Unresolved tokens are returned as split, untrimmed, one per line separator.
			return string.Join(Strings.LineSeparator(), unResolveValues.ToArray());
		}

		/// <summary>
		/// Resolves the primary LOB value and writes it under the column name. For each secondary
		/// BDC value, it then writes the value whose name matches this column's metadata field
		/// name, and passes values to other columns named in this column's attributes. Nothing is
		/// written when the lookup returns no LOB details. The return value is the lookup's message
		/// text, which is empty on success.
		/// </summary>
		internal string ResolveSecondaryBdcFields(PermissionTarget contentFieldData, ColumnDefinition fid, string crawlFieldValues, out string resolvedFieldValue)
		{
			string resolveValue = null;
			string fieldValue = null;
			LobSystemDetails lobSystemDetails = null;
			resolveValue = ResolveLobFieldValue(fid, crawlFieldValues, out resolvedFieldValue, out lobSystemDetails);
			crawlFieldValues = string.Empty;
			if (lobSystemDetails != null)
			{
				try
				{
					// The check is on the exact type: only a FileItem gets the bare value, and
					// every other target, including any subclass of FileItem, gets
					// FieldValuePrefix prepended.
					if (contentFieldData.GetType().Equals(typeof(FileItem)))
					{
						fieldValue = resolvedFieldValue;
					}
					else
					{
						fieldValue = Strings.FieldValuePrefix() + resolvedFieldValue;
					}
					string newFieldName = fid.GetColumnName();

					// When the export format equals 1, the column name is XML-encoded before it is
					// used as the field key.
					if (SiteSettings != null && SiteSettings.GetExportFormat() == 1)
					{
						newFieldName = TokenEncoder.ValueParser.XmlEncode(fid.GetColumnName());
					}
					
					SetItemFieldValue(contentFieldData, newFieldName, fieldValue);
					fieldValue = null;
					foreach (SecondaryBdcDetails secondaryBdcDetails in lobSystemDetails.SecondaryBdcValues)
					{
						// A matching secondary entry overwrites the resolvedFieldValue out
						// parameter, so the caller sees the last matching secondary value rather
						// than the primary one.
						if ( string.Equals(secondaryBdcDetails.SecondaryBdcFieldName, fid.GetMetadataFieldName(), StringComparison.InvariantCultureIgnoreCase))
						{
							resolvedFieldValue = secondaryBdcDetails.SecondaryBdcFieldValue;
							if (contentFieldData.GetType().Equals(typeof(FileItem)))
							{
								fieldValue = resolvedFieldValue;
							}
							else
							{
								fieldValue = Strings.FieldValuePrefix() + resolvedFieldValue;
							}
							SetItemFieldValue(contentFieldData, fid.GetInternalName(), fieldValue);
						}
						// Attribute keys are URL-encoded field names, so the secondary name is
						// encoded before the lookup.
						string mostFouterFieldName = HttpUtility.UrlEncode(secondaryBdcDetails.SecondaryBdcFieldName);
						if (fid.GetAttributes().ContainsKey(mostFouterFieldName))
						{
							string isInternalName = string.Empty;
							string internalFieldName = string.Empty;
							internalFieldName = fid.GetAttributes()[mostFouterFieldName];
							if (SiteSettings != null)
							{
								foreach (ColumnDefinition sourceFID in SiteSettings.GetColumnDefinitions())
								{
									try
									{
										// Only the first other column whose internal name matches
										// receives the value; excluding fid keeps the value from
										// being written back onto this same column. A failure on
										// one column is logged and the search moves on.
										if (!sourceFID.Equals(fid) && string.Equals(internalFieldName, sourceFID.GetInternalName(), StringComparison.InvariantCultureIgnoreCase))
										{
											DispatchFieldValue(contentFieldData, sourceFID, secondaryBdcDetails.SecondaryBdcFieldValue, out isInternalName);
											break;
										}
									}
									catch (Exception ex)
									{
										ExportLogger.Instance().WriteToLog(Strings.ExportLogModule(), Strings.ExportWarning(), new object[] { Strings.SecondaryBdcUpdateError(), ex.Message });
									}									
								}
							}							
						}
					}

				}
				catch (Exception ex)
				{
					ExportLogger.Instance().WriteToLog(Strings.ExportLogModule(), Strings.ExportWarning(), ex.Message);
				}
			}			
			return resolveValue;
		}

		/// <summary>
		/// Writes the value only when the runtime type is exactly DocumentFile, ExportItem or
		/// FileItem. Any other type, including subclasses, is ignored without a message.
		/// </summary>
		internal void SetItemFieldValue(PermissionTarget contentFieldData, string fieldName, string fieldValue)
		{
			if (contentFieldData.GetType().Equals(typeof(DocumentFile)))
			{
				DocumentFile documentFile = null;
				documentFile = contentFieldData as DocumentFile;
				documentFile.SetFieldContents(fieldName, fieldValue);
                documentFile = null;
                return;

			}
			if (contentFieldData.GetType().Equals(typeof(ExportItem)))
			{
				ExportItem exportItem = null;
				exportItem = contentFieldData as ExportItem;
				exportItem.SetFieldContents(fieldName, fieldValue);
                exportItem = null;
                return;

			}
			if (contentFieldData.GetType().Equals(typeof(FileItem)))
			{
				FileItem fileItem = null;
				fileItem = contentFieldData as FileItem;
				fileItem.SetFieldContents(fieldName, fieldValue);
                fileItem = null;
			}

		}

		/// <summary>
		/// Splits a LOB key into a service part and an ID part. A value with the truncated-type
		/// prefix that contains the separator is cut around the last separator, using a fixed
		/// seven-character offset on both sides. Any other value is split at its first colon:
		/// "svc:123" gives "svc" and "123". Returns false when no split applies. fieldValue must
		/// not be null, because StartsWith runs outside the try blocks.
		/// </summary>
		internal static bool TrySplitFieldKey(string fieldValue, out string serviceValue, out string truncatedFieldValue)
		{
			bool result = false;
			serviceValue = string.Empty;
			truncatedFieldValue = string.Empty;
			if (fieldValue.StartsWith(Strings.TruncatedTypePrefix(), StringComparison.InvariantCultureIgnoreCase) && fieldValue.LastIndexOf(Strings.TruncatedTypeSeparator(), StringComparison.InvariantCultureIgnoreCase) >= 0)
			{
				try
				{
					int idIndex = fieldValue.LastIndexOf(Strings.TruncatedTypeSeparator(), StringComparison.InvariantCultureIgnoreCase);
					// If the last separator lies too close to the start, Substring throws. The
					// catch logs it and result stays false, though truncatedFieldValue may already
					// have been set.
					truncatedFieldValue = fieldValue.Substring(idIndex + 7);
					serviceValue = fieldValue.Substring(7, idIndex - 7);
					result = true;
					
				}
				catch (Exception ex)
				{
					ExportLogger.Instance().WriteToLog(Strings.LobModule(), Strings.LobSplitFailed(), new object[] { Strings.TruncatedKeyError(), ex.Message });
				}
			}
			else
			{
				try
				{
					// Only the first colon splits the value, so "a:b:c" gives "a" and "b:c".
					int idIndex = fieldValue.IndexOf(':');
					if (idIndex > -1)
					{
						serviceValue = fieldValue.Substring(0, idIndex);
						truncatedFieldValue = fieldValue.Substring(idIndex + 1);
						result = true;
					}
				}
				catch (Exception ex)
				{
					ExportLogger.Instance().WriteToLog(Strings.LobModule(), Strings.LobSplitFailed(), new object[] { Strings.FieldKeyError(), ex.Message });
				}
			}
			return result;
		}

		/// <summary>
		/// Looks up a BDC/LOB record for a crawled value and returns message text, which is empty
		/// on success. A blank input returns empty outputs with no message, and a missing or
		/// disconnected ViewUpdater gives an unavailable message. Results are cached by the exact
		/// crawled string, so a repeated value skips the remote call. Values containing a colon are
		/// split and resolved by property; other values are resolved by record ID.
		/// </summary>
		internal string ResolveLobFieldValue(ColumnDefinition fid, string crawlFieldValues, out string fieldValue, out LobSystemDetails lobSystemDetails)
		{
			string result = string.Empty;
			string serviceValue;
			string truncatedFieldValue;
			CachedFieldInfo lOBDetails = null;
			fieldValue = string.Empty;
			lobSystemDetails = null;
			try
			{
				if (crawlFieldValues != null && crawlFieldValues.Trim() != string.Empty)
				{
					if (ViewUpdater != null && ViewUpdater.IsConnected)
					{
						// A cache hit reuses both the transformed value and the LOB details and
						// logs that the value came from the cache.
						if (_crawledBdcValues != null && _crawledBdcValues.ContainsKey(crawlFieldValues))
						{
							lOBDetails = _crawledBdcValues[crawlFieldValues];
							fieldValue = lOBDetails.TransformedFieldContent;
							lobSystemDetails = lOBDetails.LobSystemDetails;
							ExportLogger.Instance().WriteToLog(Strings.LobModule(), Strings.LobResolution(), new object[] { Strings.LobResolvedFromCache(), crawlFieldValues });
						}
						else
						{							
							if (crawlFieldValues.IndexOf(':') >= 0)
							{
								if (TrySplitFieldKey(crawlFieldValues, out serviceValue, out truncatedFieldValue))
								{
									// The out parameter result carries the service's message,
									// which is folded into the error text below if no details come
									// back.
									lobSystemDetails = ViewUpdater.GetPropertyId(SiteSettings.GetSite().GetUrl(), SiteSettings.GetId().ToString(), fid.GetInternalName(), serviceValue, truncatedFieldValue, out result);
								}
								else
								{
									// lobSystemDetails stays null here, so this message is then
									// wrapped again by the service-error text below.
									result = string.Concat(Strings.FieldErrorPrefix(), fid.GetFieldRefName(), Strings.BdcFieldErrorSuffix());
								}
							}
							else
							{
								lobSystemDetails = ViewUpdater.GetLobRecordById(SiteSettings.GetSite().GetUrl(), SiteSettings.GetId().ToString(), fid.GetInternalName(), crawlFieldValues, out result);
							}
							if (lobSystemDetails != null)
							{
								// The cache stores the encoded property key as the transformed
								// content, so a later hit returns the same fieldValue as this
								// call.
								fieldValue = lobSystemDetails.EncodedPropertyFieldKey;
								if (_crawledBdcValues == null)
								{
									_crawledBdcValues = new Dictionary<string, CachedFieldInfo>();
								}
								if (_crawledBdcValues != null && !_crawledBdcValues.ContainsKey(crawlFieldValues))
								{
									_crawledBdcValues.Add(crawlFieldValues, new CachedFieldInfo(fieldValue, lobSystemDetails));
								}
							}
							else
							{
								result = string.Concat(Strings.FieldServiceErrorPrefix(), fid.GetFieldRefName(), Strings.BdcServiceErrorSeparator(), result, Strings.BdcServiceErrorSuffix());
							}
						}
					}
					else
					{
						result = string.Concat(Strings.FieldUnavailablePrefix(), fid.GetFieldRefName(), Strings.BdcFieldErrorSuffix());
					}
				}
			}
			catch (Exception ex)
			{
				// On an exception, fieldValue is cleared and the exception message becomes the
				// return value; lobSystemDetails keeps whatever was assigned before the failure.
				fieldValue = string.Empty;
				result = ex.Message;
				ExportLogger.Instance().WriteToLog(Strings.ExportLogModule(), Strings.LobResolution(), new object[] { Strings.LobResolveError(), ex.Message });
			}
			return result;
		}

		/// <summary>
		/// Returns an empty string both when ViewUpdater is not connected and when encoding fails,
		/// so callers cannot tell these cases from an empty encoding.
		/// </summary>
		internal string EncodeFieldValue(string value)
		{
			string encodedValue = string.Empty;
			try
			{
				if (ViewUpdater != null && ViewUpdater.IsConnected)
				{
					encodedValue = ViewUpdater.GetEncodedPropertyIdForVersion(value);
				}
			}
			catch (Exception ex)
			{
				ExportLogger.Instance().WriteToLog(Strings.ExportLogModule(), Strings.Utilities(), new object[] { Strings.EncodePropertyError(), ex.Message });
			}
			return encodedValue;
		}
        /// <summary>
        /// Builds a resolver proxy at the site URL plus the resolver path, using the request
        /// manager's credentials, and resolves the value against the column's root entity and
        /// namespace. It returns the identifier on a unique or multiple match and an empty string
        /// otherwise or on error. The proxy is disposed in the finally block whether or not the
        /// call succeeds.
        /// </summary>
        internal string ResolveBdcIdentifier(ColumnDefinition currentFID, string lobSystemInstance, string fieldValue)
        {
            BDCFieldsResolver bdcFieldsResolver = null;
            ResolveResult resolveResult = null;
            string id = string.Empty;
            try
            {
				bdcFieldsResolver = new BDCFieldsResolver();
				bdcFieldsResolver.Url = string.Concat(SiteSettings.GetSite().GetUrl(), Strings.BdcResolverServicePath());
				bdcFieldsResolver.Credentials = SiteSettings.RequestManager.GetCredentials();
                resolveResult = bdcFieldsResolver.Resolve(currentFID.GetRootMetadataEntityName(), currentFID.GetMetadataNamespace(), fieldValue, lobSystemInstance);
                if (resolveResult.Status == ResolveStatus.UniqueMatch || resolveResult.Status == ResolveStatus.MultipleMatch)
                {
                    id = resolveResult.Identifier.Value;
                }                        
            }
            catch (Exception ex)
            {
                ExportLogger.Instance().WriteToLog(Strings.ExportLogModule(), Strings.BdcResolveWarning(), ex.Message);              
            }
            finally
            {
                if (bdcFieldsResolver != null)
                {
                    bdcFieldsResolver.Dispose();
                    bdcFieldsResolver = null;
                }
            }
            return id;
        }
		/// <summary>
		/// Handles single and multi-value managed-metadata columns; any other field type returns an
		/// empty string and writes nothing. The return value is error text, empty when everything
		/// resolved. fieldValue receives the label and GUID text that is also written to the
		/// invisible companion field.
		/// </summary>
		internal string ResolveFieldValue(PermissionTarget contentFieldData, ColumnDefinition fid, string processedFieldValue, out string fieldValue)
		{
			// This starting value is replaced from the column's schema position before it is used;
			// it only feeds the term search by label.
			int startPosition = 100;
			string outPutValue = string.Empty;
			string taxonomyValue = string.Empty;
			string taxonomyInvisibleIdValue = string.Empty;
			fieldValue = string.Empty;
			string resolveTokenInput = string.Empty;
			string termInput = string.Empty;
			string isInternalName = string.Empty;
			string fieldType = fid.GetFieldType();
			if (fieldType == Strings.TaxonomyFieldType())
			{
				if (!string.IsNullOrEmpty(processedFieldValue))
				{
					string termSetID = string.Empty;
					int customStampValue = -1;
					try
					{
						startPosition = fid.GetSchemaPosition().GetStartPosition();
						termSetID = processedFieldValue.Trim();
						processedFieldValue = string.Empty;
						// A semicolon after the first character means several terms were given to
						// a single-value column, which is reported as an error. A semicolon at
						// position 0 is not caught by this check.
						if (termSetID.IndexOf(';') > 0)
						{
							outPutValue = string.Concat(Strings.MultipleTermsError(), fid.GetFieldRefName(), Strings.FieldErrorSuffix());
						}
						else if(fid != null)
						{
							// The column's own term lookup runs first, then a path lookup when
							// CheckTaxonomyType allows it. An invalid path gives the
							// unresolved-taxonomy message, and any other exception's message
							// becomes the error.
							ResolvedItem termValue = fid.FetchTaxonomyTermValue(termSetID);
							if(termValue == null && fid.CheckTaxonomyType())
							{
								try
								{
									termValue = ResolveItemByPath(fid, termSetID);
								}
								catch (InvalidPathException)
								{
									termValue = null;
									outPutValue = string.Concat(Strings.UnresolvedTaxonomyPrefix() ,termSetID,Strings.UnresolvedTaxonomySuffix());
								}
								catch(Exception ex)
								{
									termValue = null;
									outPutValue = ex.Message;
								}
							}
							if(termValue != null)
							{
								// The value is built as Label + TermSeparator + GUID. The
								// invisible value puts customStampValue and the value separator in
								// front of it.
								fieldValue = termValue.Label + Strings.TermSeparator() + termValue.TermGuid;
								taxonomyInvisibleIdValue = customStampValue + Strings.ValueSeparator() + fieldValue;
							}
							else
							{
								if (string.IsNullOrEmpty(outPutValue))
								{
									resolveTokenInput = termSetID;
									outPutValue = string.Concat(Strings.ManagedTermPrefix(), resolveTokenInput, Strings.ManagedTermBeforeField(), fid.GetFieldRefName(), Strings.ManagedTermAfterField());
								}
							}
							// The values are written only when no error text was produced. The
							// stamped value goes to the internal column and the label/GUID text to
							// the invisible column.
							if (string.IsNullOrEmpty(outPutValue) && !string.IsNullOrEmpty(taxonomyInvisibleIdValue))
							{
								try
								{
									taxonomyValue = taxonomyInvisibleIdValue;
									isInternalName = fieldValue;
									// customStampValue is always -1 at this point, so the column
									// is added to fieldMappingList once, the first time it
									// resolves.
									if (customStampValue == -1 && !fieldMappingList.Contains(fid))
									{
										fieldMappingList.Add(fid);
									}
									SetFieldValue(contentFieldData, fid.GetInternalName(), taxonomyValue);
									SetFieldValue(contentFieldData, fid.GetInvisibleFieldName(), isInternalName);
								}
								catch (Exception ex)
								{
									ExportLogger.Instance().WriteToLog(Strings.TaxonomyModule(), Strings.TaxonomyLog(), new object[] { Strings.TaxonomyFieldError(), fid.GetFieldRefName(), ex.Message });
								}
							}
						}
						else
						{
							outPutValue = string.Concat(Strings.ContentFieldMissing(), fid.GetFieldRefName(), Strings.FieldErrorSuffix());
						}
					}
					catch (Exception ex)
					{
						ExportLogger.Instance().WriteToLog(Strings.ExportLogModule(), Strings.TaxonomyResolveError(), ex.Message);
					}
				}
				else
				{
					// An empty input still writes the column. Required columns, and columns listed
					// as multi-valued, take the stored default for the column and then the
					// column's own default; an empty default is logged as a warning, and the empty
					// value is written anyway.
					string defaultTaxonomyValue = string.Empty;
					if (fid.IsRequired() || (_multivaluedTaxonomyFIDs != null && _multivaluedTaxonomyFIDs.LoadInternalColumns.Contains(fid.GetInternalName())))
					{
						if (_defaultTaxonomyValues != null && _defaultTaxonomyValues.ContainsKey(fid.GetInternalName()))
						{
							defaultTaxonomyValue = _defaultTaxonomyValues[fid.GetInternalName()];
						}
						else
						{
							defaultTaxonomyValue = fid.GetDefaultTaxonomyValue();
						}
						if (string.IsNullOrEmpty(defaultTaxonomyValue))
						{
							ExportLogger.Instance().WriteToLog(Strings.TaxonomyWarningModule(), Strings.ManagedMetadataInvalid(), new object[] { fid.GetFieldRefName(), Strings.EmptyValueWarning() });
						}
					}
					SetFieldValue(contentFieldData, fid.GetInternalName(), defaultTaxonomyValue);
				}
			}
			else if (fieldType == Strings.MultiTaxonomyFieldType())
			{
				if (!string.IsNullOrEmpty(processedFieldValue))
				{
					string termSetIDs = string.Empty;
					string termLabel = string.Empty;
					int customStampValue = -1;
					try
					{
						startPosition = fid.GetSchemaPosition().GetStartPosition();
						termSetIDs = processedFieldValue.Trim();
						processedFieldValue = string.Empty;
						if (fid != null)
						{
							string[] termSetIDArray = null;
							// Empty entries are dropped, so "a;;b" yields two terms.
							termSetIDArray = termSetIDs.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
							if (termSetIDArray != null)
							{
								foreach (string nextObject in termSetIDArray)
								{
									ResolvedItem termValue = null;
									// For the display-form column, terms come from the site's
									// taxonomy lookup. If that finds nothing, a label search
									// through a connected ViewUpdater is tried. A site ID that is
									// not a valid GUID throws here, and the outer catch logs it
									// for the whole column.
									if (string.Equals(fid.GetInternalName(), Strings.DisplayFormField(), StringComparison.InvariantCultureIgnoreCase))
									{
										
										termValue = fid.GetWebSite().GetSite().GetTaxonomyFieldValue(fid.GetFieldGroupIDName(), nextObject, new Guid(fid.GetSiteID()));
										if (termValue == null && ViewUpdater != null && ViewUpdater.IsConnected)
										{
											Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails[] termDetails = ViewUpdater.GetTermsByLabel(fid.GetSchemaPosition().GetId(), fid.GetFieldGroupIDName(), termLabel, startPosition);
											Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails matchedTermDetails = null;
											if (termDetails != null && termDetails.Length > 0)
											{
												// A value containing the term separator is compared
												// with each term path after its path separators are
												// replaced by the term separator; otherwise it is
												// compared with the term label. In both cases the
												// first case-insensitive match wins.
												if (nextObject.Contains(Strings.TermSeparator()))
												{
													foreach (Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails termDetail in termDetails)
													{
														if (string.Equals(termDetail.TermPath.Replace(Strings.PathSeparator(), Strings.TermSeparator()).Trim(), nextObject.Trim(), StringComparison.InvariantCultureIgnoreCase))
														{
															matchedTermDetails = termDetail;
															break;
														}
													}
												}
												else
												{
													foreach (Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails termDetail in termDetails)
													{
														if (string.Equals(termDetail.TermLabel.Trim(), nextObject.Trim(), StringComparison.InvariantCultureIgnoreCase))
														{
															matchedTermDetails = termDetail;
															break;
														}
													}
												}																			
											}
											if(matchedTermDetails != null)
											{
												termValue = new ResolvedItem(matchedTermDetails.TermLabel, matchedTermDetails.TermGUID, matchedTermDetails.TermPath);
											}
										}
									}
									else
									{
										termValue = fid.FetchTaxonomyTermValue(nextObject);
										if(termValue == null && fid.CheckTaxonomyType())
										{
											try
											{
												termValue = ResolveItemByPath(fid, nextObject);
											}
											catch (InvalidPathException)
											{
												termValue = null;
												// Values whose paths fail are collected in
												// termInput, which takes precedence over other
												// unresolved terms in the final message.
												termInput = termInput + nextObject + Strings.PathSeparator();	
											}
											catch(Exception ex)
											{
												termValue = null;
												outPutValue = ex.Message;
											}
										}
									}
									
									if(termValue != null)
									{
										// The first term gets an empty separator argument and each
										// later one gets PathSeparator in fieldValue and
										// ValueSeparator in the invisible list, so neither starts
										// with a separator.
										fieldValue = fieldValue + string.Format(Strings.MergeTermFormat(), (string.IsNullOrWhiteSpace(fieldValue) ? "" : Strings.PathSeparator()), termValue.Label, termValue.TermGuid);
										taxonomyInvisibleIdValue = taxonomyInvisibleIdValue + string.Format(Strings.InvisibleTermFormat(), string.IsNullOrWhiteSpace(taxonomyInvisibleIdValue) ? "" : Strings.ValueSeparator(), customStampValue, termValue.Label, termValue.TermGuid);	
									}
									else if(string.IsNullOrEmpty(outPutValue))
									{
										// Unresolved values are listed only while no exception
										// message has been captured.
										resolveTokenInput = resolveTokenInput + nextObject + Strings.PathSeparator();
									}
								}
							}
							// Resolved terms are written even when some others failed, as long as
							// no exception message was captured; the missing terms are reported in
							// the return value below.
							if (string.IsNullOrEmpty(outPutValue) && !string.IsNullOrEmpty(taxonomyInvisibleIdValue))
							{
								try
								{
									taxonomyValue = taxonomyInvisibleIdValue;
									isInternalName = fieldValue;
									if (customStampValue == -1 && !fieldMappingList.Contains(fid))
									{
										fieldMappingList.Add(fid);
									}
									SetFieldValue(contentFieldData, fid.GetInternalName(), taxonomyValue);
									SetFieldValue(contentFieldData, fid.GetInvisibleFieldName(), isInternalName);
								}
								catch (Exception ex)
								{
									ExportLogger.Instance().WriteToLog(Strings.TaxonomyModule(), Strings.TaxonomyLog(), new object[] { Strings.MultiTaxonomyFieldError(), fid.GetFieldRefName(), ex.Message });
								}
							}
							// Path failures are reported in preference to unresolved terms when
							// both occur.
							if(!string.IsNullOrEmpty(termInput))
							{
								outPutValue = string.Concat(Strings.ManagedMetadataTerm(), fid.GetFieldRefName() , Strings.PathTermsMissing(), termInput);
							}
							else if(!string.IsNullOrEmpty(resolveTokenInput))
							{ 
								outPutValue = string.Concat(Strings.ManagedMetadataTerm(), fid.GetFieldRefName(), Strings.UnresolvedTermsMissing(), resolveTokenInput);
							}
						}
						else
						{
							outPutValue = string.Concat(Strings.ContentFieldMissing(), fid.GetFieldRefName(), Strings.FieldErrorSuffix());
						}
					}
					catch (Exception ex)
					{
						ExportLogger.Instance().WriteToLog(Strings.ExportLogModule(), Strings.TaxonomyResolveError(), ex.Message);
					}
				}
				else
				{
					// Same default handling as the single-value column, with its own warning text.
					string defaultTaxonomyValue = string.Empty;
					if (fid.IsRequired() || (_multivaluedTaxonomyFIDs != null && _multivaluedTaxonomyFIDs.LoadInternalColumns.Contains(fid.GetInternalName())))
					{
						if (_defaultTaxonomyValues != null && _defaultTaxonomyValues.ContainsKey(fid.GetInternalName()))
						{
							defaultTaxonomyValue = _defaultTaxonomyValues[fid.GetInternalName()];
						}
						else
						{
							defaultTaxonomyValue = fid.GetDefaultTaxonomyValue();
						}
						if (string.IsNullOrEmpty(defaultTaxonomyValue))
						{
							ExportLogger.Instance().WriteToLog(Strings.ExportLogModule(), Strings.MultiManagedMetadataInvalid(), new object[] { fid.GetFieldRefName(), Strings.EmptyValueWarning() });
						}
					}
					SetFieldValue(contentFieldData, fid.GetInternalName(), defaultTaxonomyValue);
				}
			}
			return outPutValue;
		}

    }
}
