/*
 * Sends three kinds of per-folder rule exports to the remote side and checks, list by list,
 * whether the source web's lists can be migrated to their destination lists. Each export method
 * fills shared instance fields (exportAction, the source and destination URLs,
 * itemModifiedRulesXML and the rule-XML flags), refreshes progress, builds a FolderRequest around
 * this manager and sends it, then clears the rule XML in finally. ChangeMigratableSettings first
 * rebuilds the content-type DAOs through LoadContentTypeSettings. It then walks the source web's
 * lists and afterwards the lists keyed in lstRelatedWeb, pairing each with a destination list.
 * Versioning and content-type problems are reported by setting errorRow, currentError and
 * rulesErrorMessage and then calling ShowErrors. The walk stops before the next list once
 * tempStoreSourceDataFlag is cleared.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Web.Services.Protocols;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.SharePointCommon;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.Model;

namespace Pelvera.XPlica.Exporting.Migration
{
	public partial class ListMigrationManager : ListMigrationBase, IListMigration
	{
		/// <summary>
		/// Exports the rules of a folder.
		/// </summary>
		/// <param name="sourceSPFolder">The source SP folder.
		///
		///                             - including its absolute URL and ServerRelativeURL</param>
		/// <param name="parentUrl">The parent URL.</param>
		/// <param name="destSPFolder">The dest SP folder.</param>
		/// <param name="percentage">The percentage.</param>
		internal void ExportFolderRules(SPFolder sourceSPFolder, string parentUrl, SPFolder destSPFolder, double percentage)
		{
			// Nothing is sent when only the folder structure is imported, or when
			// tempStoreSourceDataFlag is false.
			if (!exportData.FolderOptions.ImportFolderStructureOnly && tempStoreSourceDataFlag)
			{
				FolderRequest<FolderRulesExport> l = null;
				exportAction = QueryAction.RULES_EXPORT;

				// These four URL fields are shared instance state. They are filled before the
				// progress refresh and keep their values for the error logging below until another
				// export overwrites them.
				sourceItemAbsoluteUrl = sourceSPFolder.AbsoluteUrl;
				sourceItemRefAbsoluteUrl = sourceSPFolder.ContainingList.AbsoluteUrl;
				destItemAbsoluteUrl = destSPFolder.AbsoluteUrl;
				destItemRefAbsoluteUrl = destSPFolder.ContainingList.AbsoluteUrl;

				ProcessUpdateProgressLabels();

				// With exactly one item rule, MigrateIfRuleSatisfied is forced to true in
				// exportData itself, and it stays true for later calls. For example, one rule with
				// ApplyMigrationCondition true reaches the rule-data step even if the setting had
				// been false.
				if (exportData.ItemMetadataRules.Count == 1)
					exportData.ItemRuleSettings.MigrateIfRuleSatisfied = true;

				if (exportData.ItemRuleSettings.ApplyMigrationCondition && exportData.ItemMetadataRules.Count > 0 && exportData.ItemRuleSettings.MigrateIfRuleSatisfied)
				{
					// Rule data is applied only when conditions are switched on, at least one rule
					// exists and MigrateIfRuleSatisfied holds. The false argument selects item
					// rules, while the folder metadata export passes true.
					List<MigrationRules> miRules = TransformMigrationrules(exportData.ItemMetadataRules);

					ApplyMetadataRuleData(miRules, currentSPList.Fields, false);

					// isRuleMigratedAsXML becomes true only when ApplyMetadataRuleData has left a
					// non-empty itemModifiedRulesXML.
					isRuleMigratedAsXML = (!string.IsNullOrEmpty(itemModifiedRulesXML));

					// Version is not supported for "Migration Conditions" (i.e) To migrate metadatarules
					if (currentSPList.ParentWeb.Version.Family == SPVersionFamily.SP2003 && currentSPList.ServerTemplate != 101)
					{
						// For SP2003-family source webs whose list template is not 101, any
						// prepared rule XML is dropped, so the request is built without it.
						itemModifiedRulesXML = string.Empty;
						isRuleMigratedAsXML = false;
					}
				}
				try
				{
					// The request is created after the rule XML and flag are final, and it
					// receives this manager instance together with both folders, the parent URL
					// and the progress percentage.
					l = new FolderRequest<FolderRulesExport>(this, sourceSPFolder, parentUrl, destSPFolder, percentage);
					WinInetWrapper.SendRequest(RequestType.S3_1_7, l, false);
				}
				catch (SoapException ex)
				{
					// A SOAP fault logs its Detail inner text when present and its Message
					// otherwise. Neither exception is rethrown, so the caller carries on with its
					// next folder.
					LogManager.GetInstance().WriteToLog(XPlicaLogType.CurrentLogType.errorlog, ConfigurationManager.ExportFolderRuleDataFailed, new object[]
				    {
				        ex.Detail != null ? ex.Detail.InnerText : ex.Message,
				        currentSPList.ParentWeb.Url,
				        sourceSPFolder.AbsoluteUrl,
				        destSPFolder.AbsoluteUrl
				    });
				}
				catch (Exception ex2)
				{
					LogManager.GetInstance().WriteToLog(XPlicaLogType.CurrentLogType.errorlog, ConfigurationManager.ExportFolderRuleDataFailed, new object[]
				    {
				        ex2.Message,
				        currentSPList.ParentWeb.Url,
				        sourceSPFolder.AbsoluteUrl,
				        destSPFolder.AbsoluteUrl
				    });
				}
				finally
				{
					// The rule XML and flag are cleared on every path, so the next folder's export
					// cannot pick up rules prepared for this one.
					l = null;
					itemModifiedRulesXML = String.Empty;
					isRuleMigratedAsXML = false;
				}
			}
		}

		/// <summary>
		/// Follows the same steps as ExportFolderRules, with four differences. It is not skipped
		/// when only the folder structure is imported. It uses the folder rule collection and
		/// settings. It passes true to ApplyMetadataRuleData and records the result in
		/// isFolderRuleMigratedAsXML. It sends request type S3_1_6.
		/// </summary>
		internal void ExportFolderMetadataRules(SPFolder sourceSPFolder, string parentUrl, SPFolder destSPFolder, double percentage)
		{
			if (tempStoreSourceDataFlag)
			{
				FolderRequest<FolderMetadataRulesExport> l = null;
				exportAction = QueryAction.FOLDER_METADATARULES_EXPORT;

				sourceItemAbsoluteUrl = sourceSPFolder.AbsoluteUrl;
				sourceItemRefAbsoluteUrl = sourceSPFolder.ContainingList.AbsoluteUrl;
				destItemAbsoluteUrl = destSPFolder.AbsoluteUrl;
				destItemRefAbsoluteUrl = destSPFolder.ContainingList.AbsoluteUrl;

				ProcessUpdateProgressLabels();

				// A single folder rule forces FolderRuleSettings.MigrateIfRuleSatisfied to true,
				// in the same way that one item rule does for item settings.
				if (exportData.FolderMetadataRules.Count == 1)
					exportData.FolderRuleSettings.MigrateIfRuleSatisfied = true;

				if (exportData.FolderRuleSettings.ApplyMigrationCondition && exportData.FolderMetadataRules.Count > 0 && exportData.FolderRuleSettings.MigrateIfRuleSatisfied)
				{
					List<MigrationRules> miRules = TransformMigrationrules(exportData.FolderMetadataRules);

					ApplyMetadataRuleData(miRules, currentSPList.Fields, true);

					// isFolderRuleMigratedAsXML is still derived from itemModifiedRulesXML, which
					// ApplyMetadataRuleData filled with the folder rules.
					isFolderRuleMigratedAsXML = (!string.IsNullOrEmpty(itemModifiedRulesXML));

    				// Version is not supported for "Migration Conditions" (i.e) To migrate metadatarules
					if (currentSPList.ParentWeb.Version.Family == SPVersionFamily.SP2003 && currentSPList.ServerTemplate != 101)
					{
						itemModifiedRulesXML = String.Empty;
						isFolderRuleMigratedAsXML = false;
					}
				}
				try
				{
					l = new FolderRequest<FolderMetadataRulesExport>(this, sourceSPFolder, parentUrl, destSPFolder, percentage);
					WinInetWrapper.SendRequest(RequestType.S3_1_6, l, false);
				}
				catch (SoapException ex)
				{
					LogManager.GetInstance().WriteToLog(XPlicaLogType.CurrentLogType.errorlog, ConfigurationManager.ExportFolderMetadataRuleDataFailed, new object[]
				    {
				        ex.Detail != null ? ex.Detail.InnerText : ex.Message,
				        currentSPList.ParentWeb.Url,
				        sourceSPFolder.AbsoluteUrl,
				        destSPFolder.AbsoluteUrl
				    });
				}
				catch (Exception ex2)
				{
					LogManager.GetInstance().WriteToLog(XPlicaLogType.CurrentLogType.errorlog, ConfigurationManager.ExportFolderMetadataRuleDataFailed, new object[]
				    {
				        ex2.Message,
				        currentSPList.ParentWeb.Url,
				        sourceSPFolder.AbsoluteUrl,
				        destSPFolder.AbsoluteUrl
				    });
				}
				finally
				{
					l = null;
					// Only the rule XML is cleared here.
					itemModifiedRulesXML = String.Empty;
				}
			}
		}

		/// <summary>
		/// Uses the same guard, the same item rule collection and settings, the same false argument
		/// and the same request type as ExportFolderRules. It differs only in its ItemRulesExport
		/// request payload and its log message.
		/// </summary>
		internal void ExportItemRules(SPFolder sourceSPFolder, string parentUrl, SPFolder destSPFolder, double percentage)
		{
			if (!exportData.FolderOptions.ImportFolderStructureOnly && tempStoreSourceDataFlag)
			{
				FolderRequest<ItemRulesExport> l = null;
				exportAction = QueryAction.ITEMRULES_EXPORT;

				sourceItemAbsoluteUrl = sourceSPFolder.AbsoluteUrl;
				sourceItemRefAbsoluteUrl = sourceSPFolder.ContainingList.AbsoluteUrl;
				destItemAbsoluteUrl = destSPFolder.AbsoluteUrl;
				destItemRefAbsoluteUrl = destSPFolder.ContainingList.AbsoluteUrl;

				ProcessUpdateProgressLabels();

				// Forces MigrateIfRuleSatisfied for a single item rule, exactly as
				// ExportFolderRules does. The change persists in exportData.
				if (exportData.ItemMetadataRules.Count == 1)
					exportData.ItemRuleSettings.MigrateIfRuleSatisfied = true;

				if (exportData.ItemRuleSettings.ApplyMigrationCondition && exportData.ItemMetadataRules.Count > 0 && exportData.ItemRuleSettings.MigrateIfRuleSatisfied)
				{
					List<MigrationRules> miRules = TransformMigrationrules(exportData.ItemMetadataRules);

					ApplyMetadataRuleData(miRules, currentSPList.Fields, false);

					isRuleMigratedAsXML = (!string.IsNullOrEmpty(itemModifiedRulesXML));

    				// Version is not supported for "Migration Conditions" (i.e) To migrate metadatarules
					if (currentSPList.ParentWeb.Version.Family == SPVersionFamily.SP2003 && currentSPList.ServerTemplate != 101)
					{
						itemModifiedRulesXML = String.Empty;
						isRuleMigratedAsXML = false;
					}
				}
				try
				{
					// The FolderRequest is typed to ItemRulesExport but gets the same folder, URL
					// and percentage arguments as the folder-rule request.
					l = new FolderRequest<ItemRulesExport>(this, sourceSPFolder, parentUrl, destSPFolder, percentage);
					WinInetWrapper.SendRequest(RequestType.S3_1_7, l, false);
				}
				catch (SoapException ex)
				{
					LogManager.GetInstance().WriteToLog(XPlicaLogType.CurrentLogType.errorlog, ConfigurationManager.ExportItemRulesDataFailed, new object[]
				    {
				        ex.Detail != null ? ex.Detail.InnerText : ex.Message,
				        currentSPList.ParentWeb.Url,
				        sourceSPFolder.AbsoluteUrl,
				        destSPFolder.AbsoluteUrl
				    });
				}
				catch (Exception ex2)
				{
					LogManager.GetInstance().WriteToLog(XPlicaLogType.CurrentLogType.errorlog, ConfigurationManager.ExportItemRulesDataFailed, new object[]
				    {
				        ex2.Message,
				        currentSPList.ParentWeb.Url,
				        sourceSPFolder.AbsoluteUrl,
				        destSPFolder.AbsoluteUrl
				    });
				}
				finally
				{
					// Clears the rule XML and flag so that later exports start without them.
					l = null;
					itemModifiedRulesXML = String.Empty;
					isRuleMigratedAsXML = false;
				}
			}
		}

		/// <summary>
		/// Returns ProcessState.None on every path and reports problems only through ShowErrors and
		/// the log. exportExceptionMessage is copied into currentError when a source list is null.
		/// importExceptionMessage and destSPListUrl are set to empty in the null-list branches.
		/// </summary>
		private ProcessState ChangeMigratableSettings(SPWeb sourceWeb, SPWeb destWeb, ref string exportExceptionMessage, ref string importExceptionMessage, ref string sourceSPListUrl, ref string destSPListUrl)
		{
			try
			{
				// flag is true until the first paired list passes through the one-time settings
				// block. itemFound receives GetDestinationSPList's out value and chooses the
				// errorRow when no destination list is returned.
				bool flag = true;
				bool itemFound = false;
				// A source web with no lists skips everything, including the DAO rebuild, and
				// falls through to return None.
				if (sourceWeb.Lists.Count > 0)
				{
					// Source and destination content-type objects are rebuilt before the loop. The
					// destination object must be in place before any list is checked, because
					// later code reads gCTMigrationDao.
					LoadContentTypeSettings(sourceWeb, SharePointEnvironment.SourceSharePoint);
					// After this call gCTMigrationDao is null for destinations older than SP2007.
					// The checks below test for null and then skip their content-type work.
					LoadContentTypeSettings(destWeb, SharePointEnvironment.DestinationSharePoint);
					foreach (SPList sourceList in sourceWeb.Lists)
					{
						// The flag is read before each list, so clearing it elsewhere stops the
						// walk at the next list.
						if (!tempStoreSourceDataFlag)
						{
							break;
						}
						try
						{
							// Per-list reporting state is reset here, so messages from the
							// previous list do not reach this list's ShowErrors.
							currentSPList = sourceList;
							exportAction = QueryAction.LISTMIGRATION;
							errorRow = 0;
							sourceItemAbsoluteUrl = currentSPList.AbsoluteUrl;
							sourceItemName = currentSPList.Title;
							destItemAbsoluteUrl = destWeb.Url;
							currentError = "";
							currentWarning = "";
							rulesErrorMessage = "";

							ProcessUpdateProgressLabels();

							exportAfterImport = false;

							// Returns the matching destination list or null. The null case is
							// handled in the else branch below.
							destinationSPList = GetDestinationSPList(destWeb, sourceList, out itemFound);

							if (currentSPList != null && destinationSPList != null)
							{
								// The versioning comparison runs only when source and destination
								// lists are different lists.
								if (!foldersInSameList)
								{
									sourceItemRefAbsoluteUrl = currentSPList.ParentWeb.Url;
									sourceItemName = currentSPList.Title;
									destItemRefAbsoluteUrl = destinationSPList.ParentWeb.Url;
									currentItemName = currentSPList.Title;
									rulesErrorMessage = ConfigurationManager.ListWithTheNameAlreadyExist;
									if (currentSPList.EnableVersioning && !destinationSPList.EnableVersioning)
									{
										// Versioned source with an unversioned destination is
										// skipped when non-latest versions are exported or either
										// existing-content option is CreateNewVersion. The
										// continue jumps to the next list, but the finally block
										// still runs App_ExportData. If only latest versions are
										// exported and neither option is CreateNewVersion, nothing
										// is set here and errorRow stays 0.
										if (exportData.FileOptions.VersionType != FileOptions.ExportVersionType.LatestVersion ||
                                            exportData.FileOptions.Option == FileOptions.ExistingFileSettingsOptions.CreateNewVersion ||
                                            exportData.ItemOptions.Option == ItemOptions.ExistingItemSettingsOptions.CreateNewVersion)
										{
											currentError = ConfigurationManager.VersioningIsEnabledOriginAlready;
											errorRow = -1;
											rulesErrorMessage = ConfigurationManager.MigrationSkipped;
											continue;
										}
									}
									else
									{
										// This branch covers both lists versioned, neither
										// versioned, or only the destination versioned. Only the
										// last case carries an error text, and errorRow is 2 in
										// all three.
										if (!currentSPList.EnableVersioning && destinationSPList.EnableVersioning)
										{
											currentError = ConfigurationManager.VersioningIsEnabledDestination;
											errorRow = 2;
										}
										else
										{
											currentError = "";
											errorRow = 2;
										}
									}
									ShowErrors();
								}
								// Both lists get the same user-value handling and the same
								// date-time mask. For example, DateFormat yyyy-MM-dd and
								// TimeFormat HH:mm give yyyy-MM-dd, then StringSeperator, then
								// HH:mm.
								sourceItemListAbsoluteUrl = currentSPList.AbsoluteUrl;
								destItemListAbsoluteUrl = destinationSPList.AbsoluteUrl;
								currentSPList.UserValueType = UserIDQueryType.HandlesFQDNAndMultiValueString;
								destinationSPList.UserValueType = UserIDQueryType.HandlesFQDNAndMultiValueString;
								currentSPList.DateTimeMask = this.exportData.Lookup.DateFormat + ConfigurationManager.StringSeperator + this.exportData.Lookup.TimeFormat;
								destinationSPList.DateTimeMask = this.exportData.Lookup.DateFormat + ConfigurationManager.StringSeperator + this.exportData.Lookup.TimeFormat;
								// These are static fields on XPlicaListMigration, so they hold the
								// values of the last source list processed here.
								XPlicaListMigration.xPlicaWeb = currentSPList.ParentWeb;
								XPlicaListMigration.baseType = currentSPList.BaseType;
								XPlicaListMigration.sourceTimeZone = currentSPList.TimeZone;
								if (exportAfterImport && this.exportData.Metadata.ExportSharePointColumns != GroupDetails.SharePointExportType.DoNotExport)
								{
									try
									{
										InsertMetaDataInChildWebLists();
									}
									catch(Exception ex)
                            		{
										LogManager.GetInstance().WriteToLog(XPlicaLogType.CurrentLogType.errorlog, ConfigurationManager.ErrorWhileExportingMetadata, ex.Message);
                            		}
								}
								// True when either the file or the folder content-type option is
								// IncludeTheOriginalFolder.
								bool contentTypeOption = currentListSettings.MetadataSettings.FileContentTypeOption == ContentTypeOptions.IncludeTheOriginalFolder || currentListSettings.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.IncludeTheOriginalFolder;
								// Runs only for the first list that reaches this point, because
								// flag is cleared at the end of the block and the first loop never
								// sets it again.
								if (flag)
								{
									SetMigrationSettings(exportData, gCTMigrationDao, true);
									if (MigrationConfiguration.SrcApplyContentTypes)
									{
										// The content-type support check needs a destination DAO
										// with content types enabled and a source web at SP2007 or
										// later.
										if (gCTMigrationDao != null && gCTMigrationDao.isContentTypeEnabled && currentSPList.ParentWeb.Version.Family >= SPVersionFamily.SP2007)
										{
											if (contentTypeOption && currentSPList.ContentTypes.Count > 0)
											{
												exportAction = ConfigurationManager.ApplyingContentType;
												ProcessUpdateProgressLabels();
												// The comparison method depends on the destination
												// version. SP2007 compares using details read
												// through the source DAO. SP2010 and SP2013 compare
												// using the source web's content-type XML against
												// the destination URL. Other families get no check.
												SPVersionFamily family = destinationSPList.ParentWeb.Version.Family;
												if (family == SPVersionFamily.SP2007)
												{
													string[] array = null;
													XPlicaListManagement12.ContentTypeDetails[] contentTypesDetails = null;
													// Created here when LoadContentTypeSettings did not
													// create it, which it does only for SP2007 sources
													// with permission migration switched on.
													if (gSPExportDAO == null)
													{
														gSPExportDAO = new ContentTypeDao(currentSPList.ParentWeb.Url, currentSPList.ParentWeb.RequestManager, currentSPList.ParentWeb.Version);
													}
													if (gSPExportDAO != null && gSPExportDAO.isContentTypeEnabled)
													{
														contentTypesDetails = gSPExportDAO.GetContentTypesDetails(out array);
													}
													else
													{
														errorRow = -1;
														currentItemName = "";
														currentItemAuthor = "";
														sourceItemName = "";
														sourceItemAuthor = "";
														rulesErrorMessage = ConfigurationManager.ContentType;
														currentError = ConfigurationManager.NotSupported;
														ShowErrors();
													}
													if (contentTypesDetails != null)
													{
														// Every returned message becomes one line of a
														// single error. For example, messages A and B give
														// A, newline, B, newline, reported through one
														// ShowErrors call.
														string[] array2 = gCTMigrationDao.GetContentTypesSupported(contentTypesDetails);
														if (array2.Count() > 0)
														{
															errorRow = -1;
															currentItemName = "";
															currentItemAuthor = "";
															sourceItemName = "";
															sourceItemAuthor = "";
															rulesErrorMessage = ConfigurationManager.ContentType;
															StringBuilder stringBuilder = new StringBuilder();
															foreach (string value in array2)
															{
																stringBuilder.AppendLine(value);
															}
															this.currentError = stringBuilder.ToString();
															ShowErrors();
														}
													}
												}
												else if (family == SPVersionFamily.SP2010 || family == SPVersionFamily.SP2013)
												{
													// The null check guards this call's result before
													// any messages are joined.
													string[] array3 = gCTMigrationDao.GetContentTypesSupported(currentSPList.ParentWeb.ContentTypes.ContentTypesXML, destinationSPList.ParentWeb.Url);
													if (array3 != null && array3.Count() > 0)
													{
														errorRow = -1;
														currentItemName = "";
														currentItemAuthor = "";
														sourceItemName = "";
														sourceItemAuthor = "";
														rulesErrorMessage = ConfigurationManager.ContentType;
														StringBuilder stringBuilder2 = new StringBuilder();
														foreach (string value2 in array3)
														{
															stringBuilder2.Append(value2);
															stringBuilder2.AppendLine();
														}
														this.currentError = stringBuilder2.ToString();
														ShowErrors();
													}
												}
											}
										}
										else if (listWeb.Version.Family > SPVersionFamily.SP2003 && !sPListTypeExclusionList.Contains(currentSPList.ServerTemplate))
										{
											// Reached when the DAO is missing or disabled, or the
											// source web is older than SP2007. It is reported only
											// when listWeb is newer than SP2003 and the list
											// template is not in sPListTypeExclusionList. The
											// message depends on whether the destination is
											// SharePoint Online.
											errorRow = -1;
											currentItemName = "";
											currentItemAuthor = "";
											sourceItemName = "";
											sourceItemAuthor = "";
											rulesErrorMessage = ConfigurationManager.ContentType;
											if (destinationSPList.RequestManager.SharepointType != SharePointType.SharePointOnline)
											{
												currentError = ConfigurationManager.NotEnabled;
												ShowErrors();
											}
											else
											{
												currentError = ConfigurationManager.Support2007;
												ShowErrors();
											}
										}
									}
									else
									{
										// When source content types are not applied, only an
										// information entry is written and no error row is shown.
										LogManager.GetInstance().WriteToLog(XPlicaLogType.CurrentLogType.informationlog, ConfigurationManager.Source, ConfigurationManager.ContentTypesAreUnavailable);
									}
									// Cleared so the one-time block is skipped for every later
									// list in this loop.
									flag = false;
								}
								// Builds the content-type names to prepare on the destination,
								// folder types first and then file types. SelectContentTypes adds
								// the one configured name. IncludeTheOriginalFolder adds every
								// source content type that has a Parent, split by whether its ID
								// starts with the folder prefix. For example, a folder-prefixed
								// type F and another type D, both with parents and both options
								// set, give F, D.
								if (gCTMigrationDao != null && gCTMigrationDao.isContentTypeEnabled && currentSPList.ParentWeb.Version.Family >= SPVersionFamily.SP2007)
								{
									if (currentListSettings.MetadataSettings.FileContentTypeOption != ContentTypeOptions.Default || currentListSettings.MetadataSettings.FolderContentTypeOption != ContentTypeOptions.Default)
									{
										List<string> list = new List<string>();
										if (currentListSettings.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.SelectContentTypes)
										{
											list.Add(currentListSettings.MetadataSettings.FolderContentType);
										}
										else if (currentListSettings.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.IncludeTheOriginalFolder)
										{
											foreach (SPContentType item in currentSPList.ContentTypes)
											{
												if (item.ID.StartsWith(Constants.SystemContentTypeIDPrefix.folderContentTypeId) && item.Parent != null)
												{
													list.Add(item.Name);
												}
											}
										}
										if (currentListSettings.MetadataSettings.FileContentTypeOption == ContentTypeOptions.SelectContentTypes)
										{
											list.Add(currentListSettings.MetadataSettings.FileContentType);
										}
										else if (currentListSettings.MetadataSettings.FileContentTypeOption == ContentTypeOptions.IncludeTheOriginalFolder)
										{
											foreach (SPContentType item2 in currentSPList.ContentTypes)
											{
												if (!item2.ID.StartsWith(Constants.SystemContentTypeIDPrefix.folderContentTypeId) && item2.Parent != null)
												{
													list.Add(item2.Name);
												}
											}
										}
										// Starts as an empty array, so when no names were
										// collected nothing is reported below.
										string[] array4 = new string[0];
										exportAction = ConfigurationManager.GettingDestinationContentTypes;
										ProcessUpdateProgressLabels();
										if (list.Count > 0)
										{
											if (destinationSPList.ParentWeb.Version.Family > SPVersionFamily.SP2007)
											{
												// For destinations newer than SP2007 these
												// configured names are removed. List.Remove drops
												// only the first match, so a name present twice
												// keeps one copy.
												list.Remove(ConfigurationManager.FolderContentTypeId);
												list.Remove(ConfigurationManager.RootOfListContentTypeId);
												list.Remove(ConfigurationManager.UnknownContentTypeId);
												list.Remove(ConfigurationManager.EventContentTypeId);
											}
											// Returns error messages for the names that could not
											// be prepared. The destination list's field collection
											// is reset only when this call was made.
											array4 = gCTMigrationDao.GetSourceContentTypes(list.ToArray(), destinationSPList.Title);
											destinationSPList.ResetFieldCollection();
										}
										// Each returned message becomes one line of a single
										// ErrorWhilePreparingContentTypes error.
										if (array4 != null && array4.Count() > 0)
										{
											errorRow = -1;
											rulesErrorMessage = ConfigurationManager.ErrorWhilePreparingContentTypes;
											StringBuilder stringBuilder3 = new StringBuilder();
											foreach (string value3 in array4)
											{
												stringBuilder3.Append(value3);
												stringBuilder3.AppendLine();
											}
											this.currentError = stringBuilder3.ToString();
											ShowErrors();
										}
									}
								}
								else if (gCTMigrationDao != null && !gCTMigrationDao.isContentTypeEnabled && currentSPList.ParentWeb.Version.Family > SPVersionFamily.SP2003 && (currentListSettings.MetadataSettings.FileContentTypeOption == ContentTypeOptions.IncludeTheOriginalFolder || currentListSettings.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.IncludeTheOriginalFolder) && currentSPList.ContentTypes.Count > 2)
								{
									// Reported when the DAO exists but content types are disabled,
									// the source web is newer than SP2003, an
									// IncludeTheOriginalFolder option is set and the list has more
									// than two content types. The message depends on the source
									// request manager's SharepointType.
									errorRow = -1;
									sourceItemRefAbsoluteUrl = currentSPList.AbsoluteUrl;
									destItemRefAbsoluteUrl = destinationSPList.AbsoluteUrl;
									rulesErrorMessage = ConfigurationManager.ListHasMoreContentTypes;
									if (sourceRequestManager.SharepointType != SharePointType.SharePointOnline)
									{
										currentError = ConfigurationManager.NotEnabled;
									}
									else
									{
										currentError = ConfigurationManager.Support2007;
									}
									ShowErrors();
								}
								// In this first pass, quarantine mode is disabled after each
								// paired list's email-settings check.
								CheckEmailSettingsExportedOrNot(true, destWeb);
								MigrationConfiguration.DisableQuarantineMode();
								// When the list is a template-102 destination that does not allow
								// multiple responses, AllowMultiResponses is switched on only for
								// the survey copy and then switched back off. flag2 records
								// whether it was changed, so a list that already allowed multiple
								// responses keeps that setting.
								if (this._AddRelatedWeb != null && this._AddRelatedWeb.Enabled)
								{
									AddRelationFromListForList();
									bool flag2 = false;
									if (destinationSPList.ServerTemplate == 102 && !destinationSPList.AllowMultiResponses)
									{
										destinationSPList.AllowMultiResponses = true;
										flag2 = true;
									}
									CopySurveyQuestionsAndResponses();
									if (destinationSPList != null)
									{
										if (flag2)
										{
											destinationSPList.AllowMultiResponses = !flag2;
											flag2 = false;
										}
									}
								}
								else if (exportAfterImport)
								{
									destinationSPList.ParentWeb.DeleteList(destinationSPList.AbsoluteUrl, destinationSPList.Title, destinationSPList.ParentWeb.Url);
								}
							}
							else
							{
								if (currentSPList == null)
								{
									// A null source list is reported with errorRow -700 and
									// exportExceptionMessage as the error text. The
									// service-catalog and CMS progress steps then run with their
									// own rulesErrorMessage values.
									importExceptionMessage = string.Empty;
									errorRow = -700;
									currentError = exportExceptionMessage;
									rulesErrorMessage = ConfigurationManager.NoListsInSource;
									ShowErrors();
									ProgressListForServiceCatalogApps();
									rulesErrorMessage = ConfigurationManager.NoCMSListsInSource;
									ProgressListForCMS();
									continue;
								}
								if (destinationSPList == null)
								{
									// Hidden source lists without a destination list are skipped
									// silently.
									if (currentSPList != null && !currentSPList.IsHidden)
									{
										destSPListUrl = string.Empty;
										sourceItemRefAbsoluteUrl = currentSPList.AbsoluteUrl;
										sourceItemAbsoluteUrl = currentSPList.AbsoluteUrl;
										sourceItemName = currentSPList.Title;
										sourceItemAuthor = ConfigurationManager.NotApplicable;
										currentItemName = "";
										destItemRefAbsoluteUrl = destWeb.Url;
										currentItemAuthor = ConfigurationManager.NotApplicable;
										// When the list is found, errorRow is -1 and the message
										// says the list is not available. Otherwise errorRow is 2
										// and the earlier message is kept. currentError stays
										// empty unless the destination is SharePoint Online or the
										// DAO has content types disabled.
										if (itemFound)
										{
											errorRow = -1;
											rulesErrorMessage = ConfigurationManager.ListNotAvailableInDestination;
										}
										else
										{
											errorRow = 2;
										}
										currentItemName = "";
										if (destWeb.RequestManager.SharepointType == SharePointType.SharePointOnline)
										{
											currentError = ConfigurationManager.Support2007;
										}
										else if (gCTMigrationDao != null && !gCTMigrationDao.isContentTypeEnabled)
										{
											currentError = ConfigurationManager.NotEnabled;
										}
										ShowErrors();
										ProgressListForServiceCatalogApps();
										ProgressListForCMS();
									}
									continue;
								}
							}
						}
						catch (Exception ex2)
						{
							// A failure for one list is logged and the loop moves on to the next
							// list.
							LogManager.GetInstance().WriteToLog(XPlicaLogType.CurrentLogType.errorlog, ConfigurationManager.ErrorWhileChangingMigratableSettings, new object[]
							{
								ConfigurationManager.ExportImportCanceled,
								ex2.Message
							});
						}
						finally
						{
							// Runs after every list, including those left through continue.
							App_ExportData();
						}
					}

					// The second pass runs only if tempStoreSourceDataFlag is still set at this
					// point. It is checked once here rather than before each related list.
					itemFound = false;
					if (lstRelatedWeb != null && lstRelatedWeb.Count > 0 && tempStoreSourceDataFlag)
					{
						foreach (SPList spList in lstRelatedWeb.Keys)
						{
							try
							{
								currentSPList = spList;
								exportAction = QueryAction.LISTMIGRATION;
								errorRow = 0;
								sourceItemAbsoluteUrl = currentSPList.AbsoluteUrl;
								sourceItemName = currentSPList.Title;
								destItemAbsoluteUrl = destWeb.Url;
								destinationSPList = GetDestinationSPList(destWeb, spList, out itemFound);

								// flag is set back to true for each related list.
								// SetMigrationSettings therefore runs for every related list that
								// has at least one content type.
								flag = true;

								if (currentSPList != null && destinationSPList != null)
								{
									// This pass skips the versioning comparison and applies the
									// same per-list formatting and static fields as the first
									// pass.
									sourceItemListAbsoluteUrl = currentSPList.AbsoluteUrl;
									destItemListAbsoluteUrl = destinationSPList.AbsoluteUrl;
									currentSPList.UserValueType = UserIDQueryType.HandlesFQDNAndMultiValueString;
									destinationSPList.UserValueType = UserIDQueryType.HandlesFQDNAndMultiValueString;
									currentSPList.DateTimeMask = this.exportData.Lookup.DateFormat + ConfigurationManager.StringSeperator + this.exportData.Lookup.TimeFormat;
									destinationSPList.DateTimeMask = this.exportData.Lookup.DateFormat + ConfigurationManager.StringSeperator + this.exportData.Lookup.TimeFormat;
									XPlicaListMigration.xPlicaWeb = currentSPList.ParentWeb;
									XPlicaListMigration.baseType = currentSPList.BaseType;
									XPlicaListMigration.sourceTimeZone = currentSPList.TimeZone;

									if (flag && currentSPList.ContentTypes.Count > 0)
									{
										SetMigrationSettings(exportData, gCTMigrationDao, true);
										flag = false;
									}
									// Unlike the first pass, templates in sPListTypeExclusionList
									// are left out of content-type preparation here.
									if (gCTMigrationDao != null && gCTMigrationDao.isContentTypeEnabled && currentSPList.ParentWeb.Version.Family >= SPVersionFamily.SP2007 && !sPListTypeExclusionList.Contains(currentSPList.ServerTemplate))
									{
										if (currentListSettings.MetadataSettings.FileContentTypeOption != ContentTypeOptions.Default || currentListSettings.MetadataSettings.FolderContentTypeOption != ContentTypeOptions.Default)
										{
											List<string> list = new List<string>();
											if (currentListSettings.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.SelectContentTypes)
											{
												list.Add(currentListSettings.MetadataSettings.FolderContentType);
											}
											else if (currentListSettings.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.IncludeTheOriginalFolder)
											{
												foreach (SPContentType item in currentSPList.ContentTypes)
												{
													if (item.ID.StartsWith(Constants.SystemContentTypeIDPrefix.folderContentTypeId) && item.Parent != null)
													{
														list.Add(item.Name);
													}
												}
											}
											if (currentListSettings.MetadataSettings.FileContentTypeOption == ContentTypeOptions.SelectContentTypes)
											{
												list.Add(currentListSettings.MetadataSettings.FileContentType);
											}
											else if (currentListSettings.MetadataSettings.FileContentTypeOption == ContentTypeOptions.IncludeTheOriginalFolder)
											{
												foreach (SPContentType item2 in currentSPList.ContentTypes)
												{
													if (!item2.ID.StartsWith(Constants.SystemContentTypeIDPrefix.folderContentTypeId) && item2.Parent != null)
													{
														list.Add(item2.Name);
													}
												}
											}
											string[] array4 = new string[0];
											exportAction = ConfigurationManager.GettingDestinationContentTypes;
											ProcessUpdateProgressLabels();
											if (list.Count > 0)
											{
												if (destinationSPList.ParentWeb.Version.Family > SPVersionFamily.SP2007)
												{
													list.Remove(ConfigurationManager.FolderContentTypeId);
													list.Remove(ConfigurationManager.RootOfListContentTypeId);
													list.Remove(ConfigurationManager.UnknownContentTypeId);
													list.Remove(ConfigurationManager.EventContentTypeId);
												}
												array4 = gCTMigrationDao.GetSourceContentTypes(list.ToArray(), destinationSPList.Title);
												destinationSPList.ResetFieldCollection();
											}
											if (array4 != null && array4.Count() > 0)
											{
												errorRow = -1;
												rulesErrorMessage = ConfigurationManager.ErrorWhilePreparingContentTypes;
												StringBuilder stringBuilder3 = new StringBuilder();
												foreach (string value3 in array4)
												{
													stringBuilder3.Append(value3);
													stringBuilder3.AppendLine();
												}
												this.currentError = stringBuilder3.ToString();
												ShowErrors();
											}
										}
									}
									else if (gCTMigrationDao != null && !gCTMigrationDao.isContentTypeEnabled && currentSPList.ParentWeb.Version.Family > SPVersionFamily.SP2003 && (currentListSettings.MetadataSettings.FileContentTypeOption == ContentTypeOptions.IncludeTheOriginalFolder || currentListSettings.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.IncludeTheOriginalFolder) && currentSPList.ContentTypes.Count > 2)
									{
										errorRow = -1;
										sourceItemRefAbsoluteUrl = currentSPList.AbsoluteUrl;
										destItemRefAbsoluteUrl = destinationSPList.AbsoluteUrl;
										rulesErrorMessage = ConfigurationManager.ListHasMoreContentTypes;
										if (sourceRequestManager.SharepointType != SharePointType.SharePointOnline)
										{
											currentError = ConfigurationManager.NotEnabled;
										}
										else
										{
											currentError = ConfigurationManager.Support2007;
										}
										ShowErrors();
									}

									CheckEmailSettingsExportedOrNot(true, destWeb);
									if (this._AddRelatedWeb != null && this._AddRelatedWeb.Enabled)
									{
										AddRelationFromListForList();
										bool flag2 = false;
										// Changes AllowMultiResponses around the survey copy and
										// restores it afterwards, the same way the first pass
										// does.
										if (destinationSPList.ServerTemplate == 102 && !destinationSPList.AllowMultiResponses)
										{
											destinationSPList.AllowMultiResponses = true;
											flag2 = true;
										}
										CopySurveyQuestionsAndResponses();
										if (destinationSPList != null)
										{
											if (flag2)
											{
												destinationSPList.AllowMultiResponses = !flag2;
												flag2 = false;
											}
										}
									}
									else if (exportAfterImport)
									{
										destinationSPList.ParentWeb.DeleteList(destinationSPList.AbsoluteUrl, destinationSPList.Title, destinationSPList.ParentWeb.Url);
									}
								}
								else
								{
									if (currentSPList == null)
									{
										importExceptionMessage = string.Empty;
										errorRow = -700;
										currentError = exportExceptionMessage;
										rulesErrorMessage = ConfigurationManager.NoListsInSource;
										ShowErrors();
										ProgressListForServiceCatalogApps();
										rulesErrorMessage = ConfigurationManager.NoCMSListsInSource;
										ProgressListForCMS();
										continue;
									}
									// Unlike the first pass, hidden lists are also reported here.
									// rulesErrorMessage is ListNotAvailableInDestination whatever
									// the value of itemFound, and itemFound still chooses errorRow
									// -1 or 2.
									if (destinationSPList == null)
									{
										destSPListUrl = string.Empty;
										sourceItemRefAbsoluteUrl = currentSPList.AbsoluteUrl;
										sourceItemAbsoluteUrl = currentSPList.AbsoluteUrl;
										sourceItemName = currentSPList.Title;
										sourceItemAuthor = ConfigurationManager.NotApplicable;
										currentItemName = "";
										destItemRefAbsoluteUrl = destWeb.Url;
										currentItemAuthor = ConfigurationManager.NotApplicable;
										if (itemFound)
										{
											errorRow = -1;
										}
										else
										{
											errorRow = 2;
										}
										rulesErrorMessage = ConfigurationManager.ListNotAvailableInDestination;
										if (destWeb.RequestManager.SharepointType == SharePointType.SharePointOnline)
										{
											currentError = ConfigurationManager.Support2007;
										}
										else if (gCTMigrationDao != null && !gCTMigrationDao.isContentTypeEnabled)
										{
											currentError = ConfigurationManager.NotEnabled;
										}
										ShowErrors();
										ProgressListForServiceCatalogApps();
										ProgressListForCMS();
										continue;
									}
								}
							}
							catch (Exception ex2)
							{
								LogManager.GetInstance().WriteToLog(XPlicaLogType.CurrentLogType.errorlog, ConfigurationManager.ErrorWhileChangingMigratableSettings, new object[]
								{
									ConfigurationManager.ExportImportCanceled,
									ex2.Message
								});
							}
							finally
							{
								App_ExportData();
							}
						}
					}
				}
			}
			catch (Exception ex3)
			{
				// Catches failures outside the per-list blocks, such as during the DAO rebuild.
				// The method still returns None.
				LogManager.GetInstance().WriteToLog(XPlicaLogType.CurrentLogType.errorlog, ConfigurationManager.ErrorWhileChangingMigratableSettings, ex3.Message);
			}

			return ProcessState.None;
		}

		/// <summary>
		/// Rebuilds one side's content-type DAO and leaves the other side's untouched. It disposes
		/// the existing DAO for the given environment, then creates a destination DAO for SP2007
		/// and later, or a source DAO only for SP2007 when permissions are migrated. For example,
		/// an SP2003 destination leaves gCTMigrationDao null. An exception after the disposal
		/// leaves that side's DAO null and is logged only as information.
		/// </summary>
		private void LoadContentTypeSettings(SPWeb spWeb, SharePointEnvironment spEnv)
		{
			try
			{
				SPVersionFamily family = spWeb.Version.Family;
				if (this.gCTMigrationDao != null && spEnv == SharePointEnvironment.DestinationSharePoint)
				{
					this.gCTMigrationDao.Dispose();
					this.gCTMigrationDao = null;
				}
				if (this.gSPExportDAO != null && spEnv == SharePointEnvironment.SourceSharePoint)
				{
					this.gSPExportDAO.Dispose();
					this.gSPExportDAO = null;
				}
				if (family >= SPVersionFamily.SP2007 && spEnv == SharePointEnvironment.DestinationSharePoint)
				{
					this.gCTMigrationDao = new ContentTypeDao(spWeb.Url, spWeb.RequestManager, spWeb.Version);
				}
				if (family == SPVersionFamily.SP2007 && spEnv == SharePointEnvironment.SourceSharePoint && this.exportData.PermissionSettings.option != SPPermissionSettings.PermissionOption.DoNotMigrate)
				{
					this.gSPExportDAO = new ContentTypeDao(spWeb.Url, spWeb.RequestManager, spWeb.Version);
				}
			}
			catch (Exception ex)
			{
				LogManager.GetInstance().WriteToLog(XPlicaLogType.CurrentLogType.informationlog, ConfigurationManager.ErrorWhileLoadingContentTypeSettings, ex.Message);
			}
		}
	}
}
